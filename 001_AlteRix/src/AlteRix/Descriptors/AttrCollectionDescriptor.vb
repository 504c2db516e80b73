' A dialog that adds a new startup entry, or replaces an existing one when the constructor
' receives an item. On load it fills the location combo box. In edit mode it also maps the
' existing item's registry key or folder path back to a combo index. On OK it deletes the old
' item, then builds and enables a registry or folder item from the chosen index and passes it to
' MessageWrapper.Add. After the dialog closes, the caller reads ValidateCollection for the created
' item and PrepareCollection for the replaced one. Both the OK handler and the edit mapping use
' fixed indexes 0 to 5, so the order in which LoadLanguage adds the combo entries must stay
' unchanged.
Imports AlteRix.StartupManager
Imports AlteRix.Serialization
Imports AlteRix.Common.MethodSerializer
Imports AlteRix.Localization
Imports AlteRix.Producers
Imports AlteRix.Consumers
Imports AlteRix.Strategies

Namespace AlteRix.Descriptors
Friend Partial Class AttrCollectionDescriptor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nothing means add mode. Otherwise this item is deleted on OK and enabled again if building
    ''' its replacement fails.
    ''' </summary>
    Private ReadOnly oldItem As StartupItem
    ''' <summary>
    ''' Stays Nothing until OK constructs a replacement; Cancel leaves it Nothing.
    ''' </summary>
    Private newItem As StartupItem
    ''' <summary>
    ''' Holds the deleted old item, but is cleared again when a failed replacement leads to the old
    ''' item being successfully re-enabled.
    ''' </summary>
    Private previousItem As StartupItem

    Public ReadOnly Property ValidateCollection As StartupItem
        Get
            Return newItem
        End Get
    End Property

    Public ReadOnly Property PrepareCollection As StartupItem
        Get
            Return previousItem
        End Get
    End Property

    Public Sub New(ByVal item As StartupItem)
        MyBase.New()
        RequestSingletonConsumer.SetPublisher()
        InitializeComponent()
        Me.oldItem = item
    End Sub

    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles buttonCancel.Click
        Close(False)
    End Sub

    Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles buttonOK.Click

        Dim restoreOld As Boolean = False
        Try

            ' Indexes 2 to 5 are registry locations and 0 to 1 are startup folders. For example,
            ' index 4 gives True and later maps to HKEY_CURRENT_USER with RunOnce.
            Dim isRegistryAutostart As Boolean = cmbStart.SelectedIndex >= 2 And cmbStart.SelectedIndex <= 5

            ' The old item is deleted before the new one is built. If building or enabling the new
            ' one throws, the old item is enabled again, the handler runs and the dialog stays
            ' open.
            If Me.oldItem IsNot Nothing Then
                Me.previousItem = Me.oldItem
                'Disable the previous one and delete it
                oldItem.Delete()
                ' Tells the Catch block that the old item no longer exists, so a failure past this
                ' point must enable it again.
                restoreOld = True
            End If

            'Add the new one
            If isRegistryAutostart Then
                ' Always overwritten below, because isRegistryAutostart limits the index to 2 to
                ' 5.
                Dim rootKey As RegistryClasses = Nothing
                Dim subKey As String = String.Empty

                Select Case cmbStart.SelectedIndex
                    Case 2
                        rootKey = RegistryClasses.HKEY_CURRENT_USER
                        subKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
                    Case 3
                        rootKey = RegistryClasses.HKEY_LOCAL_MACHINE
                        subKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
                    Case 4
                        rootKey = RegistryClasses.HKEY_CURRENT_USER
                        subKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce"
                    Case 5
                        rootKey = RegistryClasses.HKEY_LOCAL_MACHINE
                        subKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce"
                End Select

                Dim itemName As String = txtItemName.Text
                Me.newItem = New StartupRegistryItem(itemName, rootKey, subKey, txtPathToExe.Text, False, True)
                Me.newItem.Enable()
            Else
                ' ShowEditItemData treats paths under this folder as index 0, so index 1 switches
                ' to the other folder.
                Dim folderPath As String = StrategySingletonProducer.WriteWrapper()
                If cmbStart.SelectedIndex = 1 Then
                    folderPath = StrategySingletonProducer.SetSpecification()
                End If

                Me.newItem = New StartupFolderItem(txtItemName.Text, folderPath, txtPathToExe.Text, String.Empty, False, True)
                Me.newItem.Enable()
            End If

            ' Cleared before Add and Close, so a failure there cannot re-enable the old item while
            ' the new one is already enabled.
            restoreOld = False
            MessageWrapper.Add(Me.newItem)
            Close(True)
        Catch ex As Exception
            If restoreOld Then
                Try
                    Me.oldItem.Enable()
                    Me.previousItem = Nothing
                Catch restoreEx As Exception
                    AlgoSingletonProducer.Handle(restoreEx, Nothing, True, Nothing)
                End Try
            End If
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the flag to the form's DialogResult before closing, which lets the caller tell OK from
    ''' Cancel.
    ''' </summary>
    Private Sub Close(ByVal dialogOK As Boolean)

        If dialogOK Then
            DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If

        'We must close the form in main thread. 
        'That's why we send form's instance instead of Me to CloseForm at sub StartAndInvoke
        CloseForm(Me, False)
    End Sub

    Private Sub ShowEditItemData()

        Try
            txtItemName.Text = Me.oldItem.Name
            txtPathToExe.Text = Me.oldItem.Target

            ' Reverses the mapping used in OKButton_Click, turning the item's key and path back
            ' into a combo index.
            Dim regItem As StartupRegistryItem = TryCast(Me.oldItem, StartupRegistryItem)
            Dim folderItem As StartupFolderItem

            If regItem IsNot Nothing Then
                ' The two checks cannot overlap. For example, "...\RunOnce" does not end with
                ' "Run", so it falls through to the RunOnce branch below.
                If regItem.SubKey.EndsWith("Run", StringComparison.InvariantCultureIgnoreCase) Then
                    'Run
                    If regItem.RootKey = RegistryClasses.HKEY_LOCAL_MACHINE Then
                        'All Users Registry
                        cmbStart.SelectedIndex = 3
                    Else
                        cmbStart.SelectedIndex = 2
                    End If
                ElseIf regItem.SubKey.EndsWith("RunOnce", StringComparison.InvariantCultureIgnoreCase) Then
                    'RunOnce
                    If regItem.RootKey = RegistryClasses.HKEY_LOCAL_MACHINE Then
                        'All users
                        cmbStart.SelectedIndex = 5
                    Else
                        cmbStart.SelectedIndex = 4
                    End If
                End If
            Else
                folderItem = TryCast(Me.oldItem, StartupFolderItem)

                ' A folder item whose path starts with the folder from WriteWrapper maps to index
                ' 0, and any other folder path maps to index 1.
                If folderItem.FullPath.StartsWith(StrategySingletonProducer.WriteWrapper(), StringComparison.InvariantCultureIgnoreCase) Then
                    cmbStart.SelectedIndex = 0
                Else
                    cmbStart.SelectedIndex = 1
                End If
            End If

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    Private Sub cmdSelectManually_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPathToExe.ButtonCustomClick
        Dim pathToExe As String
        Dim versionInfo As FileVersionInfo

        Try
            ' The Using block disposes the file dialog on every exit path, including the early
            ' Exit Sub on cancel.
            Using o As New OpenFileDialog()

                o.InitialDirectory = StrategySingletonProducer.ReadSpecification()
                o.Filter = My.Resources.Files & "|*.*"

                If Not o.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If

                If Not String.IsNullOrEmpty(o.FileName) Then
                    pathToExe = o.FileName
                    Me.txtPathToExe.Text = pathToExe

                    ' The name is filled in from the file only in add mode, so editing an item
                    ' keeps its existing name. An empty ProductName clears the field.
                    If Me.oldItem Is Nothing Then
                        versionInfo = FileVersionInfo.GetVersionInfo(pathToExe)
                        If versionInfo.ProductName <> "" Then
                            Me.txtItemName.Text = versionInfo.ProductName
                        Else
                            Me.txtItemName.Text = String.Empty
                        End If
                    End If

                    ' Selects the whole name and focuses the field so the user can type over the
                    ' suggestion at once.
                    txtItemName.SelectionLength = txtItemName.Text.Length
                    txtItemName.Focus()
                End If


            End Using
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    Private Sub LoadLanguage()
        ' The title depends on the mode chosen by the constructor argument.
        _lblT_0.Text = If(Me.oldItem IsNot Nothing, My.Resources.Edit_startup_item, My.Resources.Add_new_startup_item)
        buttonOK.Text = My.Resources.OK
        buttonCancel.Text = My.Resources.Cancel
        _lblT_1.Text = My.Resources.Target
        _lblT_2.Text = My.Resources.Start_from
        _lblT_3.Text = My.Resources.Item_Name
        ' The order of these six additions defines indexes 0 to 5, which both OKButton_Click and
        ' ShowEditItemData rely on.
        cmbStart.Items.Add(My.Resources.Startup_Folder_Current_User)
        cmbStart.Items.Add(My.Resources.Startup_Folder_All_Users)
        cmbStart.Items.Add(My.Resources.Registry_Current_User)
        cmbStart.Items.Add(My.Resources.Registry_All_Users)
        cmbStart.Items.Add(My.Resources.Registry_Run_Once_Current_User)
        cmbStart.Items.Add(My.Resources.Registry_Run_Once_All_Users)
    End Sub

    Private Sub frmNewStartup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try

            WrapperWrapperDeSerializer.SetButtonColorTable(buttonOK)
            WrapperWrapperDeSerializer.SetButtonColorTable(buttonCancel)

            ' Must run before any SelectedIndex is set, because the combo box has no entries until
            ' LoadLanguage adds them.
            LoadLanguage()

            ' Add mode starts at index 0 (current user's startup folder), while edit mode lets
            ' ShowEditItemData choose the index from the existing item.
            If Me.oldItem Is Nothing Then
                cmbStart.SelectedIndex = 0
                cmbStart.Enabled = True
            Else
                ShowEditItemData()
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub NewStartupItemForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Runs after Load, so the target field receives the first input whether the dialog opens
        ' in add or edit mode.
        txtPathToExe.Focus()
    End Sub

End Class
End Namespace
