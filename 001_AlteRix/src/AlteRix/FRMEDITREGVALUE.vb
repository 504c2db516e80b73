Namespace AlteRix
Friend Class frmEditRegValue
	Inherits System.Windows.Forms.Form

	Public ItemIndex As Short

	Dim RegKeytoEdit As String
	''' <summary>
	''' Name of the registry value being edited; the save handler compares it with TheNewName to
	''' detect a rename.
	''' </summary>
	Dim WhatValue As String = ""
	Dim TheNewValue As String = ""
	Dim TheNewName As String = ""
    Dim Hkey As RegistryClasses
	''' <summary>
	''' Value text read when the form is built; the save handler compares it with TheNewValue to
	''' tell whether the data changed.
	''' </summary>
	Dim OrigValue As String = ""
	Dim SmartyApp As SmartyApp

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Reads the value named WhatValue under SmartyApp's uninstall key and root, and keeps the key,
    ''' root and original text for the save step. Any failure goes to frmMain.Handle and leaves only
    ''' the fields assigned before it.
    ''' </summary>
    Public Sub New(SmartyApp As SmartyApp, WhatValue As String)
        MyBase.New()

        Try
            InitializeComponent()
            Me.Text = Application.ProductName
            Me.SmartyApp = SmartyApp
            Me.WhatValue = WhatValue
            Me.Hkey = SmartyApp.Hkey
            Me.RegKeytoEdit = SmartyApp.UninstallKeyPath
            Me.OrigValue = Me.SmartyApp.GetRegValue(SmartyApp.Hkey, SmartyApp.UninstallKeyPath, WhatValue, "", False).ToString


        Catch ex As Exception
            frmMain.Handle(ex)
        End Try
    End Sub

    Private Sub frmEditRegValue_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            Image1.Image = My.Resources.tools_reg_backup
            Call LoadResStrings()

            ' Filling the boxes raises their TextChanged handlers when the text differs, so
            ' TheNewName and TheNewValue start equal to the original name and value, and a save
            ' with no edits writes nothing.
            Me.txtName.Text = WhatValue
            Me.txtValue.Text = OrigValue
        Catch ex As Exception
            frmMain.Handle(ex)
        End Try
    End Sub

    Private Sub frmEditRegValue_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub txtName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtName.TextChanged
        Try
            ' An empty name box leaves the last non-empty name in place, so clearing the box is
            ' never saved as a rename to an empty name.
            If txtName.Text <> "" Then
                TheNewName = txtName.Text
            End If


        Catch ex As Exception
            frmMain.Handle(ex)
        End Try
    End Sub

    Private Sub txtName_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtName.KeyDown
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)

        Try
            ' Enter in either text box acts as a click on Save.
            If KeyCode = System.Windows.Forms.Keys.Enter Then
                _cmdEdit_0.PerformClick()
            End If


        Catch ex As Exception
            frmMain.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' TheNewValue follows the text exactly, so an empty box stores an empty value.
    ''' </summary>
    Private Sub txtValue_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtValue.TextChanged
        Try
            TheNewValue = txtValue.Text


        Catch ex As Exception
            frmMain.Handle(ex)
        End Try
    End Sub

    Private Sub txtValue_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtValue.KeyDown
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)

        If KeyCode = System.Windows.Forms.Keys.Enter Then
            _cmdEdit_0.PerformClick()
        End If
    End Sub

    Private Sub LoadResStrings()
        Try
            _cmdEdit_1.Text = My.Resources.Cancel
            _cmdEdit_0.Text = My.Resources.Save_Changes
            Me.Text = My.Resources.Edit_Registry
            _lblEdit_1.Text = My.Resources.Name
            _lblEdit_0.Text = My.Resources.Value
        Catch ex As Exception
            frmMain.Handle(ex)
        End Try
    End Sub

    Private Sub _cmdEdit_1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _cmdEdit_1.Click
        Try
            'Reset everything so that it "thinks" that it never bothered.
            Me.Close()
            Me.OrigValue = ""
            Me.TheNewValue = ""
            Me.WhatValue = ""
            Me.TheNewName = ""
        Catch ex As Exception
            frmMain.Handle(ex)
        End Try

    End Sub

    Private Sub _cmdEdit_0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _cmdEdit_0.Click
        'SAVE CHANGES
        Try
            ' Value changed and name kept: overwrite the existing value in place as a string.
            If OrigValue <> TheNewValue And TheNewName = Me.WhatValue Then
                RegistryClasses.SetRegValue(Me.Hkey, Me.RegKeytoEdit, Me.WhatValue, TheNewValue, RegistryValueTypes.REG_SZ)

            ElseIf TheNewName <> Me.WhatValue And TheNewName <> "" And TheNewValue = Me.OrigValue Then
                RegistryClasses.SetRegValue(Me.Hkey, Me.RegKeytoEdit, TheNewName, Me.OrigValue, RegistryValueTypes.REG_SZ)
                ' Registry value names compare case-insensitively, so a rename that only changes
                ' case, such as DisplayName to displayname, has already replaced the old value in
                ' place. Deleting the old name here would remove the value just written.
                If Not String.Equals(TheNewName, Me.WhatValue, StringComparison.OrdinalIgnoreCase) Then
                    RegistryClasses.DeleteRegValue(Me.Hkey, Me.RegKeytoEdit, Me.WhatValue)
                End If

            ElseIf TheNewName <> Me.WhatValue And OrigValue <> TheNewValue Then
                RegistryClasses.SetRegValue(Me.Hkey, Me.RegKeytoEdit, TheNewName, TheNewValue, RegistryValueTypes.REG_SZ)
                RegistryClasses.DeleteRegValue(Me.Hkey, Me.RegKeytoEdit, Me.WhatValue)

            End If
        Catch ex As Exception
            frmMain.Handle(ex)

        End Try

        ' Outside the Try, so the form closes even when a write fails.
        Me.Close()
    End Sub

    Private Sub frmEditRegValue_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Shown
        ' Focus starts in the value box rather than the name box.
        Me.txtValue.Focus()
    End Sub

End Class
End Namespace
