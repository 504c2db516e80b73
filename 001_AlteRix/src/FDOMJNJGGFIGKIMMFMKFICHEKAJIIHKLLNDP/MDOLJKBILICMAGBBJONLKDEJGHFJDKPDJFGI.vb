' Provides a dialog that creates or edits one startup entry, stored either as a value under a Run
' or RunOnce registry key or as an item in the current-user or all-users startup folder. The
' constructor keeps the item being edited, or Nothing for a new one. On Load, the labels and the
' six location choices are filled in, and then the edited item is copied into the fields. OK
' deletes the edited item, builds and saves a replacement from the fields, and exposes both
' through NewItem and DeletedItem. If that save fails, the old item is saved again.
Imports AlteRix

Namespace FDOMJNJGGFIGKIMMFMKFICHEKAJIIHKLLNDP
Friend Class MDOLJKBILICMAGBBJONLKDEJGHFJDKPDJFGI

    ''' <summary>
    ''' The item being edited, or Nothing when adding. It selects the title, decides whether a
    ''' browsed file may fill in the name, and decides whether OK replaces an existing entry.
    ''' </summary>
    Private ReadOnly EditingMode As StartupManager.StartupItem
    Private _newItem As StartupManager.StartupItem
    ''' <summary>
    ''' Set once the edited item has been removed, and cleared again if the old item is restored
    ''' after a failed save, so callers only see a deletion that stands.
    ''' </summary>
    Private _deletedItem As StartupManager.StartupItem

    Public ReadOnly Property NewItem As StartupManager.StartupItem
        Get
            Return _newItem
        End Get
    End Property

    Public ReadOnly Property DeletedItem As StartupManager.StartupItem
        Get
            Return _deletedItem
        End Get
    End Property

    Public Sub New(ByVal StartupItem As StartupManager.StartupItem)
        InitializeComponent()
        Me.EditingMode = StartupItem
    End Sub

    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        DialogResults(False)
    End Sub

    Private Sub buttonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles buttonOK.Click
        ' True only between deleting the edited item and saving its replacement. The catch block
        ' re-saves the old item only in that window.
        Dim restoreOld As Boolean = False
        Try
            Dim RootKey As RegistryClasses = Nothing
            Dim SubKey As String = String.Empty
            ' Indices 2 to 5 are the registry choices and 0 and 1 are the startup folders, in the
            ' order LoadLanguage adds them. For example, index 4 gives HKEY_CURRENT_USER with the
            ' RunOnce subkey.
            Dim UseRegistry As Boolean = cmbStart.SelectedIndex >= 2 And cmbStart.SelectedIndex <= 5

            ' The old item is deleted before the new one is saved, so moving or renaming an entry
            ' does not leave both behind.
            If EditingMode IsNot Nothing Then
                _deletedItem = EditingMode
                EditingMode.Delete()
                restoreOld = True
            End If


            If UseRegistry Then
                Select Case cmbStart.SelectedIndex
                    Case 2
                        RootKey = RegistryClasses.HKEY_CURRENT_USER
                        SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
                    Case 3
                        RootKey = RegistryClasses.HKEY_LOCAL_MACHINE
                        SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
                    Case 4
                        RootKey = RegistryClasses.HKEY_CURRENT_USER
                        SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce"
                    Case 5
                        RootKey = RegistryClasses.HKEY_LOCAL_MACHINE
                        SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce"
                End Select
                Dim ValueName As String = txtItemName.Text
                _newItem = New StartupManager.StartupRegistryItem(ValueName, RootKey, SubKey, txtPathToExe.Text, False)
                _newItem.Save()
            Else
                ' Index 0 keeps the current-user folder; only index 1 switches to the all-users
                ' folder.
                Dim StartupFolderPath As String = Tools.GetStartupFolderPathCurrentUser()
                If cmbStart.SelectedIndex = 1 Then
                    StartupFolderPath = Tools.GetStartupFolderPathAllUsers()
                End If
                _newItem = New StartupManager.StartupFolderItem(txtItemName.Text, StartupFolderPath, txtPathToExe.Text,
                                                               String.Empty, False)
                _newItem.Save()
            End If

            ' Cleared before notifying and closing, so an error raised after the save does not
            ' write the old item back beside the new one.
            restoreOld = False
            PercentageDisplay.InvokeAdded(_newItem)
            DialogResults(True)

        Catch ex As Exception
            ExceptionHandler.Handle(ex)
            If restoreOld Then
                Try
                    EditingMode.Save()
                    _deletedItem = Nothing
                Catch restoreEx As Exception
                    ExceptionHandler.Handle(restoreEx)
                End Try
            End If
        End Try
    End Sub

    Private Sub DialogResults(ByVal OK As Boolean)
        If OK Then
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        ' After setting DialogResult for the caller, control is handed back to the main window.
        frmMain.ShowMainWindow(Me, False)
    End Sub

    ''' <summary>
    ''' Maps the edited item back onto the combo indices that buttonOK uses. A RunOnce subkey does
    ''' not end with "Run", so for HKEY_LOCAL_MACHINE with RunOnce the first test fails and the
    ''' second picks 5. A subkey ending in neither leaves the selection unchanged.
    ''' </summary>
    Private Sub EditItem()
        Try
            With EditingMode
                txtItemName.Text = .Name
                txtPathToExe.Text = .Target
            End With

            Dim isRegistryStartup As StartupManager.StartupRegistryItem = TryCast(EditingMode, StartupManager.StartupRegistryItem)
            If (isRegistryStartup IsNot Nothing) Then
                If isRegistryStartup.SubKey.EndsWith("Run", StringComparison.InvariantCultureIgnoreCase) Then
                    cmbStart.SelectedIndex = If(isRegistryStartup.RootKey = RegistryClasses.HKEY_LOCAL_MACHINE, 3, 2)
                ElseIf isRegistryStartup.SubKey.EndsWith("RunOnce", StringComparison.InvariantCultureIgnoreCase) Then
                    cmbStart.SelectedIndex = If(isRegistryStartup.RootKey = RegistryClasses.HKEY_LOCAL_MACHINE, 5, 4)
                End If
            Else
                Dim folder As StartupManager.StartupFolderItem = TryCast(EditingMode, StartupManager.StartupFolderItem)
                ' A path starting with the current-user startup folder maps to index 0; any other
                ' path is treated as the all-users folder, index 1.
                cmbStart.SelectedIndex = If(folder.FullPath.StartsWith(Tools.GetStartupFolderPathCurrentUser(), StringComparison.InvariantCultureIgnoreCase), 0, 1)
            End If
        Catch ex As Exception
            ExceptionHandler.Handle(ex)
        End Try
    End Sub

    Private Sub BrowseForFile(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPathToExe.ButtonCustomClick
        Try
            Using fileDialog = New OpenFileDialog
                With fileDialog
                    .InitialDirectory = Tools.GetSystemDrive()
                    .Filter = My.Resources.Files & "|*.*"

                    If .ShowDialog <> DialogResult.OK Then Exit Sub
                End With

                If Not String.IsNullOrEmpty(fileDialog.FileName) Then
                    Dim filename As String = fileDialog.FileName
                    txtPathToExe.Text = filename

                    ' Only a new item takes its name from the file's product name, and an empty
                    ' product name clears the field. When editing, the existing name is kept.
                    If EditingMode Is Nothing Then
                        Dim fileInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(filename)
                        If fileInfo.ProductName <> "" Then
                            txtItemName.Text = fileInfo.ProductName
                        Else
                            txtItemName.Text = String.Empty
                        End If
                    End If

                    ' Sets the selection length to the whole name and focuses the field for review
                    ' or overwriting.
                    txtItemName.SelectionLength = txtItemName.Text.Length
                    txtItemName.Focus()
                End If
            End Using
        Catch ex As Exception
            ExceptionHandler.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The combo items are added in exactly the order that buttonOK and EditItem treat as indices 0
    ''' to 5, so reordering or inserting one shifts every mapping.
    ''' </summary>
    Private Sub LoadLanguage()
        _lblT_0.Text = If(EditingMode IsNot Nothing, My.Resources.Edit_startup_item, My.Resources.Add_new_startup_item)
        buttonOK.Text = My.Resources.OK
        buttonCancel.Text = My.Resources.Cancel

        _lblT_1.Text = My.Resources.Target
        _lblT_2.Text = My.Resources.Start_from
        _lblT_3.Text = My.Resources.Item_Name

        Me.cmbStart.Items.Add(My.Resources.Startup_Folder_Current_User)
        cmbStart.Items.Add(My.Resources.Startup_Folder_All_Users)
        cmbStart.Items.Add(My.Resources.Registry_Current_User)
        cmbStart.Items.Add(My.Resources.Registry_All_Users)
        cmbStart.Items.Add(My.Resources.Registry_Run_Once_Current_User)
        cmbStart.Items.Add(My.Resources.Registry_Run_Once_All_Users)
    End Sub

    Private Sub NewStartupItemForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load
        Try
            MainFormEffects.HighlightTextBox(buttonOK)
            MainFormEffects.HighlightTextBox(buttonCancel)

            ' Must run before any SelectedIndex is set, because the combo has no items until
            ' LoadLanguage adds them.
            LoadLanguage()

            If EditingMode IsNot Nothing Then
                EditItem()
            Else
                cmbStart.SelectedIndex = 0
                cmbStart.Enabled = True
            End If
        Catch ex As Exception
            ExceptionHandler.Handle(ex)
        End Try
    End Sub

    Private Sub NewStartupItemForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Runs after Load, once the form is visible, and puts focus on the target path field.
        txtPathToExe.Focus()
    End Sub
End Class
End Namespace
