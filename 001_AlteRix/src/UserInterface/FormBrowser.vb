' A picker dialog that lets the user drill through a breadcrumb bar, either into fixed drives and
' their folders or into two registry hives, and then hands back the chosen node. The constructor
' fixes the mode. FormLoad builds the root items for that mode. Each time an item with no children
' is about to be selected, CrumbBarSelectionChanging fills its children from disk or registry.
' Every selectable item's Tag holds a FileResult or RegistryResult, and the registry root holds a
' marker string instead. OK is enabled only for real results, and OKButtonClick casts the chosen
' Tag to AnalyzeResult for GetResult to return.
Imports System.IO
Imports DevComponents.DotNetBar
Imports AlteRix
Imports IconHelpers
Imports Logging

Namespace UserInterface
Public Class FormBrowser

#Region "Fields"
    Private ReadOnly _action As BrowseAction
    Private ReadOnly labelText As String = ""
    Private ReadOnly needInteraction As Boolean
    Private ReadOnly _choise As SmartyApp
    ''' <summary>
    ''' Stays Nothing unless OK is pressed while the selected item has a Tag, so callers must handle
    ''' Nothing after Cancel.
    ''' </summary>
    Private result As AnalyzeResult = Nothing
    ''' <summary>
    ''' Set only in registry mode and shared by every registry node, including the children added on
    ''' expansion.
    ''' </summary>
    Private _imageFolder As Image

#End Region

#Region " Public Methods "
    ''' <summary>
    ''' needInteraction only decides whether closing uses the slide animation; choise is only stored
    ''' and handed back by GetChoise.
    ''' </summary>
    Public Sub New(ByVal action As BrowseAction, Optional ByVal choise As SmartyApp = Nothing, Optional ByVal text As String = "", Optional ByVal needInteraction As Boolean = False)
        MyBase.new()
        InitializeComponent()
        Me._action = action
        Me._choise = choise
        Me.labelText = text
        Me.needInteraction = needInteraction
    End Sub

    Public Function GetResult() As AnalyzeResult
        Return result
    End Function

#End Region

#Region " Private Methods "

    Private Sub FormBrowserClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub
    Private Sub FormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Picks a label colour that contrasts with the background, e.g. brightness 0.2 is
            ' below 0.6 so the text becomes white.
            Dim color As System.Drawing.Color = If(BackColor.GetBrightness < 0.6, System.Drawing.Color.White, System.Drawing.Color.Black)
            _lblEdit_1.ForeColor = color
            Icon = My.Resources.smarty3d

            SetStrings()

            ' The "My Computer" root gets no Tag, so OK stays disabled while it is selected.
            If GetAction() = BrowseAction.File Then
                Dim explorer As CrumbBarItem = New CrumbBarItem
                explorer.Text = My.Resources.My_Computer
                explorer.Image = Icon_.GetIcoAsImage("computer", ICON_SIZE.Size16)
                CrumbBar.Items.Add(explorer)

                ' Only fixed drives are listed. The Tag keeps the full root such as "C:\", while
                ' the text drops the backslash, giving e.g. "Local Disk C:".
                Dim drives As DriveInfo() = DriveInfo.GetDrives()
                For Each drive As DriveInfo In drives
                    If drive.DriveType = DriveType.Fixed Then
                        Dim fixeddisk As CrumbBarItem = New CrumbBarItem
                        fixeddisk.Tag = New FileResult(drive.Name)
                        fixeddisk.Text = My.Resources.Local_Disk & " " & drive.Name.Replace("\", "")
                        fixeddisk.Image = Icon_.GetIcoAsImage("drive", ICON_SIZE.Size16)
                        explorer.SubItems.Add(fixeddisk)
                    End If
                Next
                CrumbBar.SelectedItem = explorer
            Else
                _imageFolder = Icon_.GetIcoAsImage("tools_reg_backup", ICON_SIZE.Size16)
                Dim reg As CrumbBarItem = New CrumbBarItem
                reg.Text = My.Resources.Registry
                reg.Tag = "Registry"
                reg.Image = _imageFolder
                CrumbBar.Items.Add(reg)
                Dim keyCurrentUser As CrumbBarItem = New CrumbBarItem
                ' Hive roots use an empty SubKey, which the expansion code treats as the start of
                ' the path. The variable is reused for HKEY_USERS.
                keyCurrentUser.Tag = New RegistryResult(RegistryClasses.HKEY_LOCAL_MACHINE, String.Empty, Nothing, "", "", False, "")
                keyCurrentUser.Text = "HKEY_LOCAL_MACHINE"
                keyCurrentUser.Image = _imageFolder
                reg.SubItems.Add(keyCurrentUser)

                keyCurrentUser = New CrumbBarItem
                keyCurrentUser.Tag = New RegistryResult(RegistryClasses.HKEY_USERS, String.Empty, Nothing, "", "", False, "")
                keyCurrentUser.Text = "HKEY_USERS"
                keyCurrentUser.Image = _imageFolder
                reg.SubItems.Add(keyCurrentUser)
                CrumbBar.SelectedItem = reg
            End If
            ' Stays off until SelectedItemChanged sees a selectable Tag.
            btnOK.Enabled = False
        Catch ex As Exception
            Log.Handle(ex)
        End Try
    End Sub
    Private Sub SetStrings()
        Try
            Text = Application.ProductName
            _lblEdit_1.Text = If(String.IsNullOrEmpty(Me.labelText), My.Resources.Path_or_registry_entry_to_add_, Me.labelText)
            btnOK.Text = My.Resources.OK
            btnCancel.Text = My.Resources.Cancel
        Catch ex As Exception
            Log.Handle(ex)
        End Try
    End Sub
    Private Sub CrumbBarSelectedItemChanged(ByVal Sender As System.Object, ByVal e As DevComponents.DotNetBar.CrumbBarSelectionEventArgs) Handles CrumbBar.SelectedItemChanged
        Try
            ' Disables OK for the untagged computer root and for the "Registry" marker root; every
            ' other tagged node can be confirmed.
            btnOK.Enabled = CrumbBar.SelectedItem.Tag IsNot Nothing AndAlso CrumbBar.SelectedItem.Tag.ToString() <> "Registry"
        Catch ex As Exception
            Log.Handle(ex)
        End Try
    End Sub
    Private Sub CrumbBarSelectionChanging(ByVal Sender As System.Object, ByVal e As DevComponents.DotNetBar.CrumbBarSelectionEventArgs) Handles CrumbBar.SelectedItemChanging
        Dim selectedItem As CrumbBarItem = e.NewSelectedItem
        ' Only items without children are filled, so a loaded branch is never refreshed. A folder
        ' or key with no children is queried again on each selection.
        If (selectedItem IsNot Nothing) AndAlso (selectedItem.SubItems.Count <= 0) Then
            Try
                If GetAction() = BrowseAction.File Then
                    For Each dirPath As String In Directory.GetDirectories(DirectCast(selectedItem.Tag, FileResult).PathToFile)
                        Dim item As CrumbBarItem = New CrumbBarItem
                        item.Tag = New FileResult(dirPath)
                        item.Text = Path.GetFileName(dirPath)
                        item.Image = Icon_.GetIcoAsImage("analyze_folder", ICON_SIZE.Size16)
                        selectedItem.SubItems.Add(item)
                    Next
                    ' Returning here keeps file mode out of the registry branch below.
                    Exit Sub
                End If

                ' Guards the registry root and any untagged item, which have no RegistryResult to
                ' expand.
                If (selectedItem.Tag Is Nothing) Then Exit Sub
                If (selectedItem.Tag IsNot Nothing) AndAlso selectedItem.Tag.ToString() = "Registry" Then Exit Sub

                Dim regResult As RegistryResult = TryCast(selectedItem.Tag, RegistryResult)
                Dim subKey As String = regResult.SubKey
                Dim hive As RegistryClasses = regResult.Hkey
                Dim subKeys As List(Of String) = Registry.GetSubKeys(hive, subKey)
                If (subKeys Is Nothing) Then Exit Sub
                For Each keyName As String In subKeys
                    Dim item As CrumbBarItem = New CrumbBarItem
                    Dim curSubKey As String
                    ' Builds the full subkey path, e.g. subKey "SOFTWARE" plus "Classes" gives
                    ' "SOFTWARE\Classes", while at a hive root the name is used alone.
                    If (subKey = String.Empty) Then
                        curSubKey = keyName
                    Else
                        curSubKey = subKey & "\" & keyName
                    End If
                    item.Image = _imageFolder
                    item.Tag = New RegistryResult(hive, curSubKey, Nothing, "", "", False, "")
                    item.Text = keyName
                    selectedItem.SubItems.Add(item)
                Next

            Catch ex As Exception
                Log.Handle(ex)
            End Try
        End If
    End Sub

    Private Sub CancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' DialogResult is set before closing so the caller reads Cancel whichever close path
            ' runs.
            DialogResult = System.Windows.Forms.DialogResult.Cancel
            If needInteraction Then
                SmartyFormInterator.FormCloseWithSlideAnimation(Me, False)
            Else
                Close()
            End If
        Catch ex As Exception
            Log.Handle(ex)
        End Try
    End Sub
    Private Sub OKButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' With no Tag, nothing happens and the dialog stays open. A Tag that is not an
            ' AnalyzeResult makes DirectCast throw, which is logged, and the form stays open.
            If CrumbBar.SelectedItem.Tag Is Nothing Then Exit Sub
            result = DirectCast(CrumbBar.SelectedItem.Tag, AnalyzeResult)
            DialogResult = System.Windows.Forms.DialogResult.OK
            If needInteraction Then
                SmartyFormInterator.FormCloseWithSlideAnimation(Me, False)
            Else
                Close()
            End If
        Catch ex As Exception
            Log.Handle(ex)
        End Try
    End Sub

    Public Function GetChoise() As SmartyApp
        Return _choise
    End Function

    Public Function GetAction() As BrowseAction
        Return _action
    End Function
#End Region

End Class
End Namespace
