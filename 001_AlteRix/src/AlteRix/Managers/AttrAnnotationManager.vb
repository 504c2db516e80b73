' Lets the user add a new startup entry or replace an existing one, stored either as a registry
' value under a Run or RunOnce key or as a startup-folder item. The constructor takes the item to
' edit, or Nothing for a new entry. On Load, the combo box is filled in a fixed order and, when
' editing, preselected from the item's key or folder. OK deletes the edited item, saves the new
' one, passes it to CreatorThreadResolver.Add and closes with DialogResult.OK. VisitThread and
' ReadThread then expose the saved and the replaced items to the caller.
Imports DevComponents.DotNetBar
Imports AlteRix.Classes
Imports AlteRix.Classes.RegistryFunctions
Imports AlteRix.Resolver
Imports AlteRix.StartupManager
Imports AlteRix.Templates
Namespace AlteRix.Managers
Friend Class AttrAnnotationManager

    ''' <summary>
    ''' Item given to the constructor; Nothing means the dialog adds rather than edits, which
    ''' changes the title, the preselected start location and whether the name is filled from the
    ''' chosen file.
    ''' </summary>
    Private ReadOnly editItem As StartupItem
    ''' <summary>
    ''' Assigned only in OKButton_Click just before saving, so it stays Nothing after a cancel.
    ''' </summary>
    Private createdItem As StartupItem
    ''' <summary>
    ''' Holds the edited item once it has been deleted, so the caller can see which entry the new
    ''' one replaced.
    ''' </summary>
    Private replacedItem As StartupItem

    Public ReadOnly Property VisitThread As StartupItem
        Get
            Return createdItem
        End Get
    End Property

    Public ReadOnly Property ReadThread As StartupItem
        Get
            Return replacedItem
        End Get
    End Property

    Public Sub New(item As StartupItem)
        MapFactoryTemplate.SetCollection()
        InitializeComponent()
        Me.editItem = item
    End Sub

#Region "Event handlers"

    Private Sub CancelButton_Renamed_Click(eventSender As Object, eventArgs As EventArgs) Handles buttonCancel.Click
        Close(False)
    End Sub

    Private Sub OKButton_Click(eventSender As Object, eventArgs As EventArgs) Handles buttonOK.Click

        Try
            ' Indices 2 to 5 are the four registry choices added by LoadLanguage, and 0 and 1 are
            ' the two startup folders, so this test depends on that item order.
            Dim isRegistryItem As Boolean = cmbStart.SelectedIndex >= 2 And cmbStart.SelectedIndex <= 5
            Dim rootKeyEnum As RegistryClasses
            ' The old entry is deleted before the new one is saved; if saving throws, the inner
            ' catch saves the original back so a failed edit does not leave the entry removed.
            If editItem IsNot Nothing Then
                ' Edit
                replacedItem = editItem
                editItem.Delete()
            End If

            ' Save new item
            Try
            If isRegistryItem Then

                Dim subKey As String = String.Empty
                ' Example: index 4 gives HKEY_CURRENT_USER with the RunOnce subkey.
                ' ShowEditItemData maps the same root and subkey pairs back to these indices, so
                ' both places must change together.
                Select Case cmbStart.SelectedIndex
                    Case 2
                        rootKeyEnum = RegistryClasses.HKEY_CURRENT_USER
                        subKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
                    Case 3
                        rootKeyEnum = RegistryClasses.HKEY_LOCAL_MACHINE
                        subKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
                    Case 4
                        rootKeyEnum = RegistryClasses.HKEY_CURRENT_USER
                        subKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce"
                    Case 5
                        rootKeyEnum = RegistryClasses.HKEY_LOCAL_MACHINE
                        subKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce"
                End Select

                Dim name As String = txtItemName.Text
                createdItem = New StartupRegistryItem(name, rootKeyEnum, subKey, txtPathToExe.Text, False)
                createdItem.Save()

            Else

                ' Index 0 keeps the location from PrintAnnotation and index 1 replaces it with the
                ' one from AddProxy, matching the path-prefix test in ShowEditItemData.
                Dim gLocation As String = ProductFactoryTemplate.PrintAnnotation()
                If cmbStart.SelectedIndex = 1 Then gLocation = ProductFactoryTemplate.AddProxy()

                createdItem = New StartupFolderItem(txtItemName.Text, gLocation, txtPathToExe.Text, String.Empty, False)

                createdItem.Save()

            End If
            Catch
                ' Put the original entry back when the new one could not be saved.
                If editItem IsNot Nothing Then editItem.Save()
                ' Rethrowing hands the error to the outer handler, which reports it without
                ' closing the dialog, so CreatorThreadResolver.Add and Close are skipped.
                Throw
            End Try

            CreatorThreadResolver.Add(createdItem)

            Close(True)

        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

#End Region

#Region "Private methods"


    Private Sub Close(dialogOK As Boolean)
        If dialogOK Then
            DialogResult = DialogResult.OK
        Else
            DialogResult = DialogResult.Cancel
        End If

        ' DialogResult is set before CloseForm so the caller reads the outcome after the form
        ' closes.
        AuthenticationAnnotationManager.CloseForm(Me, False)
    End Sub


    Private Sub ShowEditItemData()

        Try

            txtItemName.Text = editItem.Name
            txtPathToExe.Text = editItem.Target

            Dim itm As StartupRegistryItem = TryCast(editItem, StartupRegistryItem)
            ' A subkey ending in Run selects 2 or 3 and one ending in RunOnce selects 4 or 5, with
            ' the odd index for HKEY_LOCAL_MACHINE; a subkey ending in neither leaves the combo
            ' box unselected.
            If itm IsNot Nothing Then

                ' Registry item

                If itm.SubKey.EndsWith("Run", StringComparison.InvariantCultureIgnoreCase) Then

                    If itm.RootKey = RegistryClasses.HKEY_LOCAL_MACHINE Then
                        cmbStart.SelectedIndex = 3
                    Else
                        cmbStart.SelectedIndex = 2
                    End If

                ElseIf itm.SubKey.EndsWith("RunOnce", StringComparison.InvariantCultureIgnoreCase) Then

                    If itm.RootKey = RegistryClasses.HKEY_LOCAL_MACHINE Then
                        cmbStart.SelectedIndex = 5
                    Else
                        cmbStart.SelectedIndex = 4
                    End If

                End If

            Else

                ' Startup Folder item
                Dim item As StartupFolderItem = TryCast(editItem, StartupFolderItem)

                ' A full path starting with the PrintAnnotation location selects index 0; any
                ' other folder path selects index 1.
                If item.FullPath.StartsWith(ProductFactoryTemplate.PrintAnnotation(), StringComparison.InvariantCultureIgnoreCase) Then
                    cmbStart.SelectedIndex = 0
                Else
                    cmbStart.SelectedIndex = 1
                End If

            End If


        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub


    Private Sub cmdSelectManually_Click(eventSender As Object, eventArgs As EventArgs) Handles txtPathToExe.ButtonCustomClick

        Try

            Using ofdAdd As New OpenFileDialog

                ' Set initial directory:
                ofdAdd.InitialDirectory = ProductFactoryTemplate.ManageProxy()
                ' The filter pairs the localized label with *.*, so any file type can be picked.
                ofdAdd.Filter = My.Resources.Files + "|*.*"

                If ofdAdd.ShowDialog <> DialogResult.OK Then Return

                If Not String.IsNullOrEmpty(ofdAdd.FileName) Then

                    Dim fileName = ofdAdd.FileName
                    Me.txtPathToExe.Text = fileName

                    ' Only for a new item is the name taken from the file's product name, and an
                    ' empty product name clears the box; when editing, the existing name stays.
                    If editItem Is Nothing Then

                        Dim info As FileVersionInfo = FileVersionInfo.GetVersionInfo(fileName)

                        ' Set product's name in textbox:
                        If info.ProductName <> "" Then
                            Me.txtItemName.Text = info.ProductName
                        Else
                            Me.txtItemName.Text = String.Empty
                        End If

                    End If

                    ' Selecting the name's full length before focusing lets the user type straight
                    ' over the suggested name.
                    Me.txtItemName.SelectionLength = Me.txtItemName.Text.Length

                    Me.txtItemName.Focus()
                End If

            End Using


        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try


    End Sub

    Private Sub LoadLanguage()

        ' The six items are added in the index order that OKButton_Click and ShowEditItemData rely
        ' on; nothing clears the list first, and this is called only from the Load handler.
        Me._lblT_0.Text = If(editItem IsNot Nothing, My.Resources.Edit_startup_item, My.Resources.Add_new_startup_item)
        Me.buttonOK.Text = My.Resources.OK
        Me.buttonCancel.Text = My.Resources.Cancel
        Me._lblT_1.Text = My.Resources.Target
        Me._lblT_2.Text = My.Resources.Start_from
        Me._lblT_3.Text = My.Resources.Item_Name

        Me.cmbStart.Items.Add(My.Resources.Startup_Folder_Current_User)
        Me.cmbStart.Items.Add(My.Resources.Startup_Folder_All_Users)
        Me.cmbStart.Items.Add(My.Resources.Registry_Current_User)
        Me.cmbStart.Items.Add(My.Resources.Registry_All_Users)
        Me.cmbStart.Items.Add(My.Resources.Registry_Run_Once_Current_User)
        Me.cmbStart.Items.Add(My.Resources.Registry_Run_Once_All_Users)

    End Sub


    Private Sub frmNewStartup_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load


        Try

            ServerThread.SetButtonColorTable(buttonOK)
            ServerThread.SetButtonColorTable(buttonCancel)

            LoadLanguage()

            If editItem IsNot Nothing Then

                ShowEditItemData()

            Else

                ' A new item defaults to index 0, while an edited item gets its index from
                ' ShowEditItemData.
                cmbStart.SelectedIndex = 0
                cmbStart.Enabled = True

            End If


        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

#End Region

    Private Sub NewStartupItemForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Focus is set on Shown because the control can only take focus once the form is visible.
        Me.txtPathToExe.Focus()
    End Sub
End Class
End Namespace
