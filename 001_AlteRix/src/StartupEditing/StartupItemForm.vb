' A dialog that adds a new startup entry or replaces an existing one. On load it fills the
' location combo, then either preselects index 0 or copies the edited item's name, target and
' location into the controls. OK deletes any edited original and builds a registry or
' startup-folder item from the combo index. It then enables that item, adds it to
' StartupHelpers.StartupService and exposes it through NewItem and RemovedItem. If that fails, it
' puts the original back.
Imports AlteRix
Imports AlteRix.Library
Namespace StartupEditing
Friend Class StartupItemForm
	''' <summary>
	''' Nothing means add mode; otherwise edit mode, which changes the title, the prefilled fields,
	''' the name lookup and whether OK deletes first.
	''' </summary>
	Private ReadOnly _item As StartupManager.StartupItem

    ''' <summary>
    ''' Set only once the replacement has been built, and cleared again by a successful rollback.
    ''' </summary>
    Public ReadOnly Property NewItem As StartupManager.StartupItem

    ''' <summary>
    ''' Holds the edited original once OK has started replacing it, so the caller can see both the
    ''' old and the new entry.
    ''' </summary>
    Public ReadOnly Property RemovedItem As StartupManager.StartupItem

	Public Sub New(ByVal item As StartupManager.StartupItem)
		MyBase.New()
		Me.InitializeComponent()
        Me._item = item
	End Sub

#Region "Form Events"
	Private Sub CancelButton_Renamed_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles buttonCancel.Click
		Me.Close(False)
	End Sub

	Private Sub OKButton_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles buttonOK.Click
		Try
			' Indices 0 and 1 are startup folders and 2 to 5 are registry keys, following the
			' order of the Add calls in LoadLanguage.
			Dim isRegistry = cmbStart.SelectedIndex >= 2 And cmbStart.SelectedIndex <= 5
			Dim mainKey As RegistryClasses
			If _item IsNot Nothing Then
				_RemovedItem = _item
				' The original is deleted before the replacement is built, so an exception after
				' this point writes it back in its state and clears RemovedItem.
				_item.Delete()
			End If
			If isRegistry Then
				Dim subKey = String.Empty
				' Indices 2 and 4 use the current-user hive and 3 and 5 the local-machine hive; 2
				' and 3 use Run, 4 and 5 RunOnce. For example, index 5 gives HKEY_LOCAL_MACHINE
				' with the RunOnce subkey.
				Select Case cmbStart.SelectedIndex
					Case 2
						mainKey = RegistryClasses.HKEY_CURRENT_USER
						subKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
					Case 3
						mainKey = RegistryClasses.HKEY_LOCAL_MACHINE
						subKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
					Case 4
						mainKey = RegistryClasses.HKEY_CURRENT_USER
						subKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce"
					Case 5
						mainKey = RegistryClasses.HKEY_LOCAL_MACHINE
						subKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce"
				End Select

                Dim name = txtItemName.Text
                _NewItem = New StartupManager.StartupRegistryItem(name, mainKey, subKey, txtPathToExe.Text, False, True) 'enabled
                NewItem.Enable()
			Else
				' Index 0 keeps the per-user Startup folder; index 1 switches to the all-users
				' folder.
				Dim location = SpecialFolders.StartUp 'user only
				If cmbStart.SelectedIndex = 1 Then location = SpecialFolders.CommonStartUp 'all users
				_NewItem = New StartupManager.StartupFolderItem(txtItemName.Text, location, txtPathToExe.Text, String.Empty, False, True)
                NewItem.Enable()
            End If
            ' Close(True) is reached only after Add returns, so an OK result means the new item
            ' was registered.
            StartupHelpers.StartupService.Add(NewItem)
            Close(True)
        Catch ee As Exception
			' Rollback runs only when an original was deleted and the dialog is not already OK.
			' The empty inner Catch swallows restore errors so the first exception is still logged
			' below.
			If _RemovedItem IsNot Nothing AndAlso Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then
				Try
					_item.Enable()
					StartupHelpers.StartupService.Add(_item)
					If Not _item.IsEnabled Then _item.IsEnabled = False
					_RemovedItem = Nothing
					_NewItem = Nothing
				Catch
				End Try
			End If
			ErrorHandling.ErrorLog.Handle(ee, Nothing, True, Nothing)
		End Try
	End Sub
#End Region
#Region "Methods"
    ''' <summary>
    ''' Sets DialogResult before passing the form to ShellHelper.CloseForm, so OK comes only from
    ''' the success path in OKButton_Click.
    ''' </summary>
    Private Sub Close(ByVal dialogOK As Boolean)
        If dialogOK = True Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If

        AppCore.ShellHelper.CloseForm(Me, False)
    End Sub

	''' <summary>
	''' Reverses the index mapping used by OKButton_Click, so the combo shows where the edited item
	''' currently lives.
	''' </summary>
	Private Sub ShowEditItemData()
		Try
			txtItemName.Text = _item.Name
			txtPathToExe.Text = _item.Target
            Dim rgItem As StartupManager.StartupRegistryItem = TryCast(_item, StartupManager.StartupRegistryItem)
            If rgItem IsNot Nothing Then
                ' Testing "Run" first works because a RunOnce subkey ends in "Once"; for
                ' HKEY_LOCAL_MACHINE with RunOnce the first test fails and the second picks 5.
                If rgItem.SubKey.EndsWith("Run", StringComparison.InvariantCultureIgnoreCase) Then
                    'run always
                    cmbStart.SelectedIndex = If(rgItem.RootKey = RegistryClasses.HKEY_LOCAL_MACHINE, 3, 2)
                ElseIf rgItem.SubKey.EndsWith("RunOnce", StringComparison.InvariantCultureIgnoreCase) Then
                    'run once
                    cmbStart.SelectedIndex = If(rgItem.RootKey = RegistryClasses.HKEY_LOCAL_MACHINE, 5, 4)
                End If
            Else
                Dim fItem As StartupManager.StartupFolderItem = TryCast(_item, StartupManager.StartupFolderItem)
                ' A folder item whose path begins with the per-user Startup folder gets 0; any
                ' other folder item gets 1.
                cmbStart.SelectedIndex = If(fItem.FullPath.StartsWith(SpecialFolders.StartUp, StringComparison.InvariantCultureIgnoreCase), 0, 1)
            End If
        Catch ee As Exception
			ErrorHandling.ErrorLog.Handle(ee, Nothing, True, Nothing)
		End Try
	End Sub
#End Region

	Private Sub cmdSelectManually_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtPathToExe.ButtonCustomClick
		Dim info As FileVersionInfo
		Try
			Using Dialog As New OpenFileDialog
				Dialog.InitialDirectory = SpecialFolders.ProgramFiles
				Dialog.Filter = My.Resources.Files + "|*.*"
				If Dialog.ShowDialog() <> DialogResult.OK Then
					Exit Sub
				End If
				If (Not (String.IsNullOrEmpty(Dialog.FileName))) Then
					Dim temp_Renamed = Dialog.FileName
					txtPathToExe.Text = temp_Renamed

					' Edit mode keeps the existing name; new items take the file's ProductName, or
					' an empty name when the file has none.
					If (_item Is Nothing) Then 'not an edit - try to fetch some information
						info = FileVersionInfo.GetVersionInfo(temp_Renamed)
						If Not (info.ProductName = "") Then
							txtItemName.Text = info.ProductName
						Else
							txtItemName.Text = String.Empty
						End If
					End If
					' Selects the whole name so typing replaces it.
					txtItemName.SelectionLength = txtItemName.Text.Length
					txtItemName.Focus()
				End If
			End Using
		Catch ee As Exception
			ErrorHandling.ErrorLog.Handle(ee, Nothing, True, Nothing)
		End Try
	End Sub

	Private Sub LoadLanguage()
        TitleLabel.Text = If(_item IsNot Nothing, My.Resources.Resources.Edit_startup_item, My.Resources.Resources.Add_new_startup_item)
        buttonOK.Text = My.Resources.Resources.OK
        buttonCancel.Text = My.Resources.Resources.Cancel

        TargetLabel.Text = My.Resources.Resources.Target
        StartFromLabel.Text = My.Resources.Resources.Start_from
        ItemNameLabel.Text = My.Resources.Resources.Item_Name

        ' The order of these six Add calls fixes the indices that OKButton_Click and
        ' ShowEditItemData rely on.
        cmbStart.Items.Add(My.Resources.Resources.Startup_Folder_Current_User)
        cmbStart.Items.Add(My.Resources.Resources.Startup_Folder_All_Users)
        cmbStart.Items.Add(My.Resources.Resources.Registry_Current_User)
        cmbStart.Items.Add(My.Resources.Resources.Registry_All_Users)
        cmbStart.Items.Add(My.Resources.Resources.Registry_Run_Once_Current_User)
        cmbStart.Items.Add(My.Resources.Resources.Registry_Run_Once_All_Users)

	End Sub

	''' <summary>
	''' LoadLanguage must run before any SelectedIndex is set, because the combo has no items until
	''' then.
	''' </summary>
	Private Sub frmNewStartup_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Try
			SmartyFormStyles.SetButtonColorTable(buttonOK)
			SmartyFormStyles.SetButtonColorTable(buttonCancel)
			LoadLanguage()
			If _item IsNot Nothing Then
				ShowEditItemData()
			Else
				cmbStart.SelectedIndex = 0
                cmbStart.Enabled = True
			End If

		Catch ee As Exception
			ErrorHandling.ErrorLog.Handle(ee, Nothing, True, Nothing)
		End Try
	End Sub

	''' <summary>
	''' Puts the cursor in the target box once the dialog is visible.
	''' </summary>
	Private Sub NewStartupItemForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
		txtPathToExe.Focus()
    End Sub
End Class
End Namespace
