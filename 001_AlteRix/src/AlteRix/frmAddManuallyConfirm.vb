' Lets the user register an executable as an installed application by writing an uninstall entry
' under HKEY_LOCAL_MACHINE. The path constructor stores the executable, Load applies the localized
' texts, and Shown calls GetInfo to prefill the fields from the file's version resource and icon.
' Setting the install location, by code or by the user, raises TextChanged, which refreshes the
' size display. OK checks the data, writes the registry values under a key built from title and
' version, and sets DialogResult; both buttons return through AddManuallyModernMetroForm.ComeBack.
Imports AlteRix.RegistryStorage.Helpers
Imports AlteRix.RegistryStorage.Components

Imports DevComponents.DotNetBar

Namespace AlteRix
Friend Class frmAddManuallyConfirm

    Private fileInfo As FileVersionInfo
    ''' <summary>
    ''' Executable chosen by the caller; its version info prefills the fields and its path is stored
    ''' as DisplayIcon.
    ''' </summary>
    Private file As String

    ''' <summary>
    ''' Stays empty until OK succeeds, then holds the name of the uninstall key that was written.
    ''' </summary>
    Public Property ID As String = ""

    ''' <summary>
    ''' This constructor leaves file as Nothing, so GetVersionInfo in GetInfo throws and the error
    ''' goes to CrashReporter.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    Public Sub New(path As String)

        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            file = path

            ' SetLanguage runs later in Load and replaces this caption.
            Me.Text = Application.ProductName
        Catch exception As Exception
            CrashReporter.Handle(exception)
        End Try

    End Sub

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        CloseMe()
    End Sub

    Private Sub GetInfo()
        Try
            fileInfo = FileVersionInfo.GetVersionInfo(file)

            Dim path As String = file

            txtTitle.Text = fileInfo.ProductName

            ' Files with no ProductName fall back to a title taken from the file path.
            If txtTitle.Text = "" Then
                txtTitle.Text = GetFilename(path, True)
            End If

            txtPublisher.Text = fileInfo.CompanyName
            txtVersion.Text = fileInfo.ProductVersion
            ' Setting this text raises TextChanged, so the size field is filled here too.
            txtInstallLocation.Text = GetParent(file, False)
            txtUninstall.Text = GetPath((txtInstallLocation.Text))

            Dim icon = GetIcon(file, 0)

            If icon IsNot Nothing Then
                labelTitle.Image = icon.ToIcon().ToBitmap()
            End If

        Catch exception As Exception
            CrashReporter.Handle(exception)
        End Try
    End Sub

    Private Sub frmNewConfirm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ModernButtonExtender.AddDescription(buttonOK)
        ModernButtonExtender.AddDescription(buttonCancel)

        ' Gives txtSize the form's background so the size looks like plain text.
        txtSize.BackColor = BackColor

        SetLanguage()

    End Sub

    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click

        Try

            Dim location As String

            If Not SuperValidator1.Validate() Then Return

            location = txtInstallLocation.Text

            ' The match ignores case and skips apps with no InstallLocation, so "C:\Foo" matches
            ' "c:\foo".
            Dim exist As Boolean = SmartyApps.Any(Function(app) Not String.IsNullOrEmpty(app.InstallLocation) AndAlso app.InstallLocation.Equals(location, StringComparison.OrdinalIgnoreCase))

            If exist Then

                Toast.Show(Me, My.Resources.This_application_already_exist, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
                Return

            ElseIf Not IsDirectory(location) OrElse txtInstallLocation.Text.Length < 4 Then

                Toast.Show(Me, My.Resources.Select_the_correct_path_for_ap, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
                Return

            End If

            ' Title "Foo" and version "1.2" give the ID "Foo_1.2", which is also the key name
            ' below.
            ID = txtTitle.Text & "_" & txtVersion.Text

            Dim path As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & ID

            ' The key is created first so the SetValue calls below have a key to write to.
            CreateSubKey(RegistryClasses.HKEY_LOCAL_MACHINE, path)

            SetValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "DisplayName", txtTitle.Text, RegistryValueType.REG_SZ)
            SetValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "DisplayVersion", txtVersion.Text, RegistryValueType.REG_SZ)
            SetValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "Publisher", txtPublisher.Text, RegistryValueType.REG_SZ)
            SetValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "URLInfoAbout", txtWeb.Text, RegistryValueType.REG_SZ)
            SetValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "DisplayIcon", file, RegistryValueType.REG_SZ)
            SetValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "InstallLocation", txtInstallLocation.Text, RegistryValueType.REG_SZ)
            SetValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "UninstallString", txtUninstall.Text, RegistryValueType.REG_SZ)

            ' DialogResult is set before CloseMe so the caller can tell a save from a cancel,
            ' which leaves it unchanged.
            DialogResult = DialogResult.OK

            CloseMe()

        Catch exception As Exception
            CrashReporter.Handle(exception)
        End Try

    End Sub

    Private Sub CloseMe()

        AddManuallyModernMetroForm.ComeBack(Me, False)

    End Sub

    Private Sub SetLanguage()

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

            Text = My.Resources.Add_Application_Manually

        Catch exception As Exception
            CrashReporter.Handle(exception)
        End Try

    End Sub

    Private Sub buttonUninstall_Click(sender As Object, e As EventArgs) Handles txtUninstall.ButtonCustomClick
        Try
            Using openFileDialog = New OpenFileDialog()
                openFileDialog.InitialDirectory = txtInstallLocation.Text
                ' Joins the localized description with the "*.exe" pattern to make one filter
                ' entry.
                openFileDialog.Filter = My.Resources.Program_file & "|*.exe"

                If openFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    txtUninstall.Text = openFileDialog.FileName
                End If
            End Using
        Catch exception As Exception
            CrashReporter.Handle(exception)
        End Try
    End Sub

    Private Sub buttonTargetFolder_Click(sender As Object, e As EventArgs) Handles txtInstallLocation.ButtonCustomClick
        Try
            Using openFolderDialog = New FolderBrowserDialog()
                openFolderDialog.SelectedPath = txtInstallLocation.Text

                If openFolderDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    txtInstallLocation.Text = openFolderDialog.SelectedPath
                End If
            End Using
        Catch exception As Exception
            CrashReporter.Handle(exception)
        End Try
    End Sub

    Private Sub frmAddManuallyConfirm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Runs in Shown, after Load has set the labels, so the field values are filled in once the
        ' form is visible.
        GetInfo()
        txtTitle.Focus()
    End Sub

    Private Sub txtInstallLocation_TextChanged(sender As Object, e As EventArgs) Handles txtInstallLocation.TextChanged
        ' Uses the same 4-character limit as OK; shorter text leaves the size field unchanged.
        If txtInstallLocation.Text.Length >= 4 Then
            If IsDirectory(txtInstallLocation.Text) Then
                txtSize.Text = FormatSize(GetFolderSize(txtInstallLocation.Text), "")
            Else
                txtSize.Text = GetUnknownSize()
            End If
        End If
    End Sub
End Class
End Namespace
