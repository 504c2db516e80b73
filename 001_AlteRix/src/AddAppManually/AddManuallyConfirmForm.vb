' A confirmation dialog for adding an application by hand: the constructor stores the chosen
' executable's path, and once the form is shown the name, publisher, version, install folder,
' uninstall program and icon are filled in from that file's version info. The user can edit the
' fields or browse for the folder and uninstaller. Every change to the install folder updates the
' size field. On OK the input is validated and checked against known applications, an Uninstall
' registry entry is written under HKEY_LOCAL_MACHINE, and the form closes with OK, exposing the
' new key's name through UninstallKey.
#Region "Imports"

Imports AlteRix
Imports DevComponents.DotNetBar.Controls
Imports System.IO
Imports DevComponents.DotNetBar
Imports ErrorHandling
Imports Notifications
Imports AppCore
#End Region

Namespace AddAppManually
Friend Class AddManuallyConfirmForm
#Region "Fields"

    ''' <summary>
    ''' Filled by LoadAppDetails from the executable's embedded version resource.
    ''' </summary>
    Private _info As FileVersionInfo
    ''' <summary>
    ''' Set only by the parameterized constructor; read when details load and written as DisplayIcon
    ''' on OK.
    ''' </summary>
    Private _pathToExec As String

    ''' <summary>
    ''' Empty until OK succeeds, then the title and version joined by an underscore; callers read it
    ''' after a DialogResult of OK.
    ''' </summary>
    Public Property UninstallKey As String = ""
#End Region

#Region "Constructors"

    Public Sub New()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Only stores the path; reading the file waits until the Shown event.
    ''' </summary>
    Public Sub New(ByVal pathToExecutable As String)

        Try
            InitializeComponent()

            ' set the class var to the path
            _pathToExec = pathToExecutable

            ' set the title
            Me.Text = Application.ProductName
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
#End Region

    Private Sub CancelButton_Renamed_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles buttonCancel.Click
        CloseMe()
    End Sub

    Private Sub LoadAppDetails()
        Try
            _info = FileVersionInfo.GetVersionInfo(_pathToExec)
            Dim exePath As String = _pathToExec
            txtTitle.Text = _info.ProductName
            Dim appIcons As AlteRix.Icons
            ' An executable without a ProductName falls back to its file name, so the title is not
            ' left blank.
            If txtTitle.Text = "" Then
                txtTitle.Text = SmartyFiles.GetFileName(exePath, True)
            End If
            txtPublisher.Text = _info.CompanyName
            txtVersion.Text = _info.ProductVersion
            ' The install folder is the executable's own folder; assigning it raises TextChanged,
            ' which fills in the size.
            txtInstallLocation.Text = SmartyFiles.GetPath(_pathToExec, False)
            ' The uninstaller is looked up inside that folder; the user can replace it with the
            ' button on this field.
            txtUninstall.Text = SmartyFiles.GetUninstallExe((txtInstallLocation.Text))
            appIcons = SmartyFiles.ExtractIcons(_pathToExec, 0)
            ' The heading icon is only set when extraction returns a result.
            If appIcons IsNot Nothing Then
                labelTitle.Image = appIcons.BigIcon.ToBitmap()
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub frmAddManuallyConfirm_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Load
        SmartyFormStyles.SetButtonColorTable(buttonOK)
        SmartyFormStyles.SetButtonColorTable(buttonCancel)
        txtSize.BackColor = BackColor
        LoadLanguage()
    End Sub

    Private Sub OKButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles buttonOK.Click
        Try
            Dim targetLocation As String
            ' If any validation rule fails, nothing is checked or written.
            If Not SuperValidator1.Validate() Then
                Return
            End If
            targetLocation = txtInstallLocation.Text
            ' Any known application with the same install folder, compared case-insensitively and
            ' skipping those with none, blocks the add; for example "c:\apps\tool" matches
            ' "C:\Apps\Tool".
            If AlteRix.Data.ApplicationsRepository.AllApps.Any(Function(app As SmartyApp) Not String.IsNullOrEmpty(app.InstallLocation) AndAlso app.InstallLocation.Equals(targetLocation, StringComparison.OrdinalIgnoreCase)) Then
                ToastHelper.ShowErrorToast(Me, My.Resources.This_application_already_exist, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
                Return
            End If
            ' Paths shorter than four characters are refused even if they exist, so a drive root
            ' such as "C:\" (three characters) cannot be chosen.
            If Not SmartyFiles.PathExists(targetLocation) OrElse txtInstallLocation.Text.Length < 4 Then
                ToastHelper.ShowErrorToast(Me, My.Resources.Select_the_correct_path_for_ap, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
                Return
            End If
            ' For example, title "Editor" and version "2.1" give the key "Editor_2.1", so two
            ' versions of one title get separate entries.
            UninstallKey = txtTitle.Text & "_" & txtVersion.Text
            Dim keyPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & UninstallKey
            ' The key is created before its values are set; every value is stored as REG_SZ.
            SmartyRegistry.CreateKey(RegistryClasses.HKEY_LOCAL_MACHINE, keyPath)
            SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, keyPath, "DisplayName", txtTitle.Text, SmartyRegistry.RegistryTypes.REG_SZ)
            SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, keyPath, "DisplayVersion", txtVersion.Text, SmartyRegistry.RegistryTypes.REG_SZ)
            SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, keyPath, "Publisher", txtPublisher.Text, SmartyRegistry.RegistryTypes.REG_SZ)
            SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, keyPath, "URLInfoAbout", txtWeb.Text, SmartyRegistry.RegistryTypes.REG_SZ)
            SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, keyPath, "DisplayIcon", _pathToExec, SmartyRegistry.RegistryTypes.REG_SZ)
            SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, keyPath, "InstallLocation", txtInstallLocation.Text, SmartyRegistry.RegistryTypes.REG_SZ)
            SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, keyPath, "UninstallString", txtUninstall.Text, SmartyRegistry.RegistryTypes.REG_SZ)
            ' DialogResult is set before closing so the caller sees OK; Cancel closes without
            ' setting it.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            CloseMe()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub CloseMe()
        ShellHelper.CloseForm(Me, False)
    End Sub

    Private Sub LoadLanguage()
        Try
            labelTitle.Text = My.Resources.Please_verify_the_information_
            _lblT_1.Text = My.Resources.Name
            _lblT_2.Text = My.Resources.Uninstall_Command
            _lblT_3.Text = My.Resources.Install_Location
            _lblT_4.Text = My.Resources.Publisher
            _lblT_5.Text = My.Resources.Version
            _lblT_6.Text = My.Resources.Size
            _lblT_7.Text = My.Resources.Web_site
            buttonOK.Text = My.Resources.OK
            buttonCancel.Text = My.Resources.Cancel
            Me.Text = My.Resources.Add_Application_Manually
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick the uninstall program, starting the file dialog in the current install
    ''' folder.
    ''' </summary>
    Private Sub _cmdSelectManually_0_Click(ByVal sender As Object, ByVal e As EventArgs) Handles txtUninstall.ButtonCustomClick
        Try
            Using fileDialog As New OpenFileDialog()
                fileDialog.InitialDirectory = txtInstallLocation.Text
                fileDialog.Filter = My.Resources.Program_file & "|*.exe"
                If fileDialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    txtUninstall.Text = fileDialog.FileName
                End If
            End Using
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A folder picked here is assigned to the text box, which raises TextChanged and recalculates
    ''' the size.
    ''' </summary>
    Private Sub _cmdSelectManually_1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles txtInstallLocation.ButtonCustomClick
        Try
            Using folderDialog As New FolderBrowserDialog()
                folderDialog.SelectedPath = txtInstallLocation.Text
                If folderDialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    txtInstallLocation.Text = folderDialog.SelectedPath
                End If
            End Using
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Details load in Shown, after Load has styled the buttons and applied the localized texts, so
    ''' the form is already visible while the file is read.
    ''' </summary>
    Private Sub frmAddManuallyConfirm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        LoadAppDetails()
        txtTitle.Focus()
    End Sub

    Private Sub txtInstallLocation_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtInstallLocation.TextChanged
        ' Under four characters the size is left as it is; an existing path shows its formatted
        ' byte size, and any other path shows the not-available message.
        If txtInstallLocation.Text.Length >= 4 Then
            If SmartyFiles.PathExists(txtInstallLocation.Text) Then
                txtSize.Text = SmartyFiles.FormatByteSize(SmartyFiles.GetSizeOf(txtInstallLocation.Text), "")
                Return
            End If
            txtSize.Text = SmartyLang.NaMessage
        End If
    End Sub

End Class
End Namespace
