' A dialog that lets the user pick either a folder on a fixed local drive or a registry key by
' walking a breadcrumb bar. On load the bar gets one root item whose children are the drives or
' the two hives. When the user moves to an item that has no children yet, the changing handler
' fills in its subfolders or subkeys just before it is shown, so the tree is built lazily. Items
' below the root carry a FileResult or RegistryResult in their Tag, which OK copies into
' SelectedItem before closing with DialogResult.OK.
Imports System.IO
Imports DevComponents.DotNetBar
Imports Microsoft.WindowsAPICodePack.Shell
Imports Microsoft.WindowsAPICodePack.Shell.PropertySystem
Imports AlteRix.UI

Namespace AlteRix
Public Class FormBrowser

    Private ReadOnly _browserType As BrowserType
    Private ReadOnly _title As String = ""
    Private ReadOnly _onslide As Boolean
    Private ReadOnly _app As SmartyApp
    ''' <summary>
    ''' Stays Nothing until OK is accepted, so callers read SelectedItem only after an OK result.
    ''' </summary>
    Private _selection As AnalyzeResult = Nothing
    ''' <summary>
    ''' Loaded only in registry mode and reused for every key item, including those added later by
    ''' the changing handler.
    ''' </summary>
    Private _registryImage As Image

    Public ReadOnly Property App As SmartyApp
        Get
            Return _app
        End Get
    End Property

    Public Sub New(browserType As BrowserType, _
                   Optional app As SmartyApp = Nothing,
                   Optional title As String = "",
                   Optional onSlide As Boolean = False)

        InitializeComponent()
        _browserType = browserType
        _app = app
        _title = title
        _onslide = onSlide
    End Sub

    Public ReadOnly Property SelectedItem As AnalyzeResult
        Get
            Return _selection
        End Get
    End Property

    Public ReadOnly Property BrowserType As BrowserType
        Get
            Return _browserType
        End Get
    End Property

    Private Sub frmRegistryBrowser_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub

    Private Sub frmRegistryBrowser_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ' A background brightness of 0.5 gives white label text, while 0.8 gives black, so the
            ' label stays readable on dark and light themes.
            Dim labelColor As Color = If(BackColor.GetBrightness() < 0.6, Color.White, Color.Black)
            _lblEdit_1.ForeColor = labelColor
            Icon = My.Resources.smarty
            LoadLanguage()

            If Me.BrowserType = BrowserType.File Then

                Dim crumbBarItem As CrumbBarItem = New CrumbBarItem()
                crumbBarItem.Text = My.Resources.My_Computer
                crumbBarItem.Image = DisplayHelpers.DpiScaler.GetImage("computer", UiImageSize.Tiny_16)
                CrumbBar.Items.Add(crumbBarItem)
                ' Only fixed drives are listed. A drive named "C:\" is shown as "C:" but keeps
                ' "C:\" in its FileResult, which is the path later passed to
                ' Directory.GetDirectories.
                Dim drives = IO.DriveInfo.GetDrives()

                For Each drive As IO.DriveInfo In drives

                    If drive.DriveType <> DriveType.Fixed Then
                        Continue For
                    End If

                    Dim it = New CrumbBarItem()
                    it.Tag = New FileResult(drive.Name)
                    it.Text = My.Resources.Local_Disk + " " + drive.Name.Replace("\", "")
                    it.Image = DisplayHelpers.DpiScaler.GetImage("drive", UiImageSize.Tiny_16)
                    crumbBarItem.SubItems.Add(it)
                Next
                ' The root already has children, so the changing handler does not enumerate it.
                ' Its Nothing Tag leaves OK disabled.
                CrumbBar.SelectedItem = crumbBarItem

            Else

                _registryImage = DisplayHelpers.DpiScaler.GetImage("tools_reg_backup", UiImageSize.Tiny_16)
                Dim crumbBarItem As CrumbBarItem = New CrumbBarItem()
                crumbBarItem.Text = My.Resources.Registry
                ' The marker string "Registry" lets the other handlers tell the root apart from
                ' real keys and refuse it as a selection.
                crumbBarItem.Tag = "Registry"
                crumbBarItem.Image = _registryImage
                CrumbBar.Items.Add(crumbBarItem)
                Dim crumbBarItem2 As CrumbBarItem = New CrumbBarItem()
                ' An empty subkey stands for the hive itself, so the first expansion lists the
                ' hive's top-level keys.
                crumbBarItem2.Tag = New RegistryResult(RegistryClasses.HKEY_LOCAL_MACHINE, String.Empty, Nothing, "", "", False, "")
                crumbBarItem2.Text = "HKEY_LOCAL_MACHINE"
                crumbBarItem2.Image = _registryImage
                crumbBarItem.SubItems.Add(crumbBarItem2)
                crumbBarItem2 = New CrumbBarItem()
                crumbBarItem2.Tag = New RegistryResult(RegistryClasses.HKEY_USERS, String.Empty, Nothing, "", "", False, "")
                crumbBarItem2.Text = "HKEY_USERS"
                crumbBarItem2.Image = _registryImage
                crumbBarItem.SubItems.Add(crumbBarItem2)
                CrumbBar.SelectedItem = crumbBarItem

            End If
            ' OK starts disabled and is turned on only by the selection-changed handler once a
            ' real result is selected.
            btnOK.Enabled = False

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub LoadLanguage()

        Try

            Text = Application.ProductName
            _lblEdit_1.Text = If(String.IsNullOrEmpty(_title), My.Resources.Path_or_registry_entry_to_add_, _title)
            btnOK.Text = My.Resources.OK
            btnCancel.Text = My.Resources.Cancel

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub CrumbBar_SelectedItemChanged(sender As Object, e As CrumbBarSelectionEventArgs) Handles CrumbBar.SelectedItemChanged
        Try
            ' The file root has a Nothing Tag and the registry root has the "Registry" marker, so
            ' both keep OK disabled. Any drive, folder, hive or key enables it.
            btnOK.Enabled = CrumbBar.SelectedItem.Tag IsNot Nothing AndAlso CrumbBar.SelectedItem.Tag.ToString() <> "Registry"

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    Private Sub CrumbBar_SelectedItemChanging(sender As Object, e As CrumbBarSelectionEventArgs) Handles CrumbBar.SelectedItemChanging

        Dim newSelectedItem = e.NewSelectedItem
        ' Items that already have children are not enumerated again, so their contents are kept
        ' for the life of the dialog. An empty folder or a key with no subkeys still has zero
        ' children, so it is re-enumerated each time it is selected and gains nothing.
        If newSelectedItem Is Nothing OrElse newSelectedItem.SubItems.Count > 0 Then Return

        Try

            If Me.BrowserType = BrowserType.File Then

                ' If listing throws, for example on a folder that cannot be read, the catch below
                ' hands the exception to the error handler and the item stays without children.
                For Each folder As String In Directory.GetDirectories(CType(newSelectedItem.Tag, FileResult).PathToFile)
                    Dim it = New CrumbBarItem()
                    it.Tag = New FileResult(folder)
                    it.Text = Path.GetFileName(folder)
                    it.Image = DisplayHelpers.DpiScaler.GetImage("analyze_folder", UiImageSize.Tiny_16)
                    newSelectedItem.SubItems.Add(it)
                Next

            Else

                ' Guards against the registry root, whose Tag is a string rather than a
                ' RegistryResult, so the TryCast below is not left with Nothing.
                If newSelectedItem.Tag Is Nothing OrElse (newSelectedItem.Tag IsNot Nothing AndAlso newSelectedItem.Tag.ToString() = "Registry") Then Exit Sub

                Dim selectedRegistryItem = TryCast(newSelectedItem.Tag, RegistryResult)

                Dim subKey = selectedRegistryItem.SubKey
                Dim hkey = selectedRegistryItem.Hkey

                Dim list = SmartyRegistry.EnumRegKeys(hkey, subKey)
                ' A Nothing list leaves the item without children, and it is tried again the next
                ' time it is selected.
                If list Is Nothing Then Return

                For Each regKey As String In list
                    Dim reg As String
                    Dim item = New CrumbBarItem()

                    ' Builds the full subkey path. Under a hive, "SOFTWARE" stays "SOFTWARE";
                    ' under "SOFTWARE", the key "Classes" becomes "SOFTWARE\Classes".
                    If subKey = String.Empty Then
                        reg = regKey
                    Else
                        reg = subKey + "\" + regKey
                    End If
                    item.Image = _registryImage
                    item.Tag = New RegistryResult(hkey, reg, Nothing, "", "", False, "")
                    item.Text = regKey
                    newSelectedItem.SubItems.Add(item)
                Next

            End If

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try


    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Try

            Me.DialogResult = DialogResult.Cancel
            ' On-slide forms are closed through the shell helper; otherwise the form closes
            ' normally. DialogResult is set first either way.
            If _onslide Then
                AppCore.ShellHelper.CloseForm(Me, False)
            Else
                Me.Close()
            End If

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        Try

            If CrumbBar.SelectedItem.Tag Is Nothing Then Return
            ' Both FileResult and RegistryResult are stored in Tag and cast here to the
            ' AnalyzeResult that SelectedItem exposes.
            _selection = CType(CrumbBar.SelectedItem.Tag, AnalyzeResult)

            DialogResult = DialogResult.OK
            If _onslide Then
                AppCore.ShellHelper.CloseForm(Me, False)
            Else
                Close()
            End If

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

End Class
End Namespace
