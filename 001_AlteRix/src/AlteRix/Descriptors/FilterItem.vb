' Lets the user register an executable as an installed application by writing an uninstall entry
' under HKEY_LOCAL_MACHINE. The constructor stores the executable path. When the form is first
' shown, the fields are filled from the file's version resource, its folder, an uninstaller found
' in that folder and its first icon. The user may edit the fields or use the browse buttons to
' pick the folder and uninstaller, and each change of folder refreshes the size text. OK validates
' the input, rejects a duplicate or missing install location, writes the registry values and
' closes with DialogResult OK.
Imports Microsoft.Win32
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Producers
Imports AlteRix.Serialization
Imports AlteRix.Properties

Namespace AlteRix.Descriptors
Friend Class FilterItem

    Private _version As FileVersionInfo
    ''' <summary>
    ''' Set only when OK succeeds, so a caller can read the key name after the dialog closes. For
    ''' example, title "Foo" and version "1.2" give "Foo_1.2".
    ''' </summary>
    Property UniqueApp As String = ""
    ''' <summary>
    ''' Only the second constructor sets this. LoadAppDetails reads it, and it is written as
    ''' DisplayIcon.
    ''' </summary>
    Private _pathExe As String

    Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Sub New(pathToExecutable As String)
        MyBase.New()
        
        Try
            InitializeComponent()
            _pathExe = pathToExecutable
            ' The Load handler runs later and calls LoadLanguage, which replaces this caption.
            Text = Application.ProductName
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles buttonCancel.Click
        CloseMe()
    End Sub

    Private Sub LoadAppDetails()
        Try

            ' Runs from Shown, after Load, so these values are filled in after LoadLanguage has
            ' set the labels.
            _version = FileVersionInfo.GetVersionInfo(_pathExe)
            Dim str_source As String = _pathExe
            txtTitle.Text = _version.ProductName
            ' An empty ProductName in the version resource falls back to a name taken from the
            ' executable path.
            If txtTitle.Text = "" Then
                txtTitle.Text = ListenerSingletonConsumer.GetFileName(str_source, True)
            End If
            txtPublisher.Text = _version.CompanyName
            txtVersion.Text = _version.ProductVersion
            ' Assigning this text raises TextChanged, which recomputes txtSize for the new folder.
            txtInstallLocation.Text = ListenerSingletonConsumer.GetPath(_pathExe, False)
            ' The uninstaller is looked up in the folder just derived from the executable path.
            ' The user can still change it through the browse button.
            txtUninstall.Text = ListenerSingletonConsumer.GetUninstallExe((txtInstallLocation.Text))
            ' Asks for the icon at index 0. When nothing is returned, the title image is left as
            ' it was.
            Dim result = ListenerSingletonConsumer.ExtractIcons(_pathExe, 0)
            If result IsNot Nothing Then
                labelTitle.Image = result.CountSpecification.ToBitmap
            End If

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub frmAddManuallyConfirm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        WrapperWrapperDeSerializer.SetButtonColorTable(buttonOK)
        WrapperWrapperDeSerializer.SetButtonColorTable(buttonCancel)
        ' Gives the size box the form's background colour.
        txtSize.BackColor = Me.BackColor
        LoadLanguage()
    End Sub

    Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles buttonOK.Click
        Try
            ' Validation runs first, so the duplicate and path checks below only see input that
            ' passed it.
            If SuperValidator1.Validate = False Then Exit Sub
            Dim installL As String = txtInstallLocation.Text
            ' Compares case-insensitively and skips entries with no install location. For example,
            ' "c:\apps\foo" matches an existing "C:\Apps\Foo" and stops the save.
            If (Struct.MapSpecification.Any(Function(app) Not String.IsNullOrEmpty(app.InstallLocation) AndAlso app.InstallLocation.Equals(installL, StringComparison.OrdinalIgnoreCase)) = True) Then
                Descriptors.PoolCollectionDescriptor.ShowErrorToast(Me, My.Resources.Resources.This_application_already_exist, DevComponents.DotNetBar.eToastPosition.MiddleCenter, DevComponents.DotNetBar.eToastGlowColor.None, 3000)
                Exit Sub
            End If
            ' A path must exist and be at least 4 characters long. For example, "C:\" has 3
            ' characters and is rejected even though it exists.
            If Not ListenerSingletonConsumer.PathExists(installL) OrElse txtInstallLocation.Text.Length < 4 Then
                Descriptors.PoolCollectionDescriptor.ShowErrorToast(Me, My.Resources.Resources.Select_the_correct_path_for_ap, DevComponents.DotNetBar.eToastPosition.MiddleCenter, DevComponents.DotNetBar.eToastGlowColor.None, 3000)
                Exit Sub
            End If

            UniqueApp = txtTitle.Text & "_" & txtVersion.Text

            ' The key name comes from the title and version. An entry with the same title and
            ' version reuses the same key.
            Dim RegKeyPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & UniqueApp
            BridgeWrapperProperty.CreateKey(RegistryClasses.HKEY_LOCAL_MACHINE, RegKeyPath)
            BridgeWrapperProperty.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, RegKeyPath, "DisplayName", txtTitle.Text, BridgeWrapperProperty.TextFlowDirection.REG_SZ)
            BridgeWrapperProperty.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, RegKeyPath, "DisplayVersion", txtVersion.Text, BridgeWrapperProperty.TextFlowDirection.REG_SZ)
            BridgeWrapperProperty.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, RegKeyPath, "Publisher", txtPublisher.Text, BridgeWrapperProperty.TextFlowDirection.REG_SZ)
            BridgeWrapperProperty.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, RegKeyPath, "URLInfoAbout", txtWeb.Text, BridgeWrapperProperty.TextFlowDirection.REG_SZ)
            BridgeWrapperProperty.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, RegKeyPath, "DisplayIcon", _pathExe, BridgeWrapperProperty.TextFlowDirection.REG_SZ)
            BridgeWrapperProperty.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, RegKeyPath, "InstallLocation", txtInstallLocation.Text, BridgeWrapperProperty.TextFlowDirection.REG_SZ)
            BridgeWrapperProperty.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, RegKeyPath, "UninstallString", txtUninstall.Text, BridgeWrapperProperty.TextFlowDirection.REG_SZ)
            ' DialogResult is set before closing so the caller sees OK. Cancel and error paths
            ' close without setting it here.
            DialogResult = Windows.Forms.DialogResult.OK
            CloseMe()

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub CloseMe()
        MethodSerializer.CloseForm(Me, False)
    End Sub

    Private Sub LoadLanguage()

        Try

            ' Fills every label and button from resources, and the caption set here replaces the
            ' one from the constructor.
            labelTitle.Text = My.Resources.Resources.Please_verify_the_information_
            _lblT_1.Text = My.Resources.Resources.Name
            _lblT_2.Text = My.Resources.Resources.Uninstall_Command
            _lblT_3.Text = My.Resources.Resources.Install_Location
            _lblT_4.Text = My.Resources.Resources.Publisher
            _lblT_5.Text = My.Resources.Resources.Version
            _lblT_6.Text = My.Resources.Resources.Size
            _lblT_7.Text = My.Resources.Resources.Web_site
            buttonOK.Text = My.Resources.Resources.OK
            buttonCancel.Text = My.Resources.Resources.Cancel
            Text = My.Resources.Resources.Add_Application_Manually
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub _cmdSelectManually_0_Click(ByVal sender As Object, ByVal e As EventArgs) Handles txtUninstall.ButtonCustomClick
        Try
            Using oOpen As New OpenFileDialog
                ' The dialog opens in the current install folder and lists only .exe files.
                oOpen.InitialDirectory = txtInstallLocation.Text
                oOpen.Filter = My.Resources.Resources.Program_file & "|" & "*.exe"
                If oOpen.ShowDialog(Me) = DialogResult.OK Then txtUninstall.Text = oOpen.FileName
            End Using
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub _cmdSelectManually_1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles txtInstallLocation.ButtonCustomClick
        Try
            Using oOpen As New FolderBrowserDialog
                ' The browser starts from the current text. Choosing a folder raises TextChanged,
                ' which updates the size.
                oOpen.SelectedPath = txtInstallLocation.Text
                If oOpen.ShowDialog(Me) = DialogResult.OK Then txtInstallLocation.Text = oOpen.SelectedPath
            End Using
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub frmAddManuallyConfirm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        LoadAppDetails()
        txtTitle.Focus()
    End Sub

    Private Sub txtInstallLocation_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtInstallLocation.TextChanged
        ' Text under 4 characters leaves the previous size text unchanged. This avoids measuring a
        ' partly typed path.
        If txtInstallLocation.Text.Length < 4
            Exit Sub
        End If
        If ListenerSingletonConsumer.PathExists(txtInstallLocation.Text)
            ' The size of the folder is formatted as text with an empty second argument.
            txtSize.Text = ListenerSingletonConsumer.FormatByteSize(ListenerSingletonConsumer.GetSizeOf(txtInstallLocation.Text), "")
        Else
            txtSize.Text = FacadeCollection.RemoveItem
        End If

    End Sub

End Class
End Namespace
