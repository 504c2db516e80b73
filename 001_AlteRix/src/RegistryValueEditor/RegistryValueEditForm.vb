' Lets the user edit the name and data of one registry value under an application's uninstall key.
' The constructor reads the value's current data, and the Load handler copies name and data into
' the text boxes. Text-changed handlers copy each edit into tracking fields, and Save compares
' these with the originals to update the data, rename the value, or both. Enter in either box
' triggers Save.
Imports AlteRix.UI

Namespace RegistryValueEditor
Friend Class RegistryValueEditForm

	Private ValuePath As String
	Public ActionCode As Short
	Private ValueTName As String = ""
	Private ValueTValue As String = ""
	Private ValueTHasChangedName As String = ""
	''' <summary>
	''' Both tracking fields start empty and are filled when the Load handler sets the boxes, so
	''' before any edit they equal the originals.
	''' </summary>
	Private ValueTHasChangedValue As String = ""
	Private Top0 As AlteRix.RegistryClasses
	Private App0 As AlteRix.SmartyApp

	Public Sub New(app As AlteRix.SmartyApp, valueName As String)
		MyBase.New()
		Try
			InitializeComponent()
			Me.Text = Application.ProductName
			App0 = app
			ValueTName = valueName
			Top0 = app.Hkey
			ValuePath = app.UninstallKeyPath
			' Save later writes with SmartyRegistry.LastValueType, not with a type kept by this
			' form.
			ValueTValue = AlteRix.SmartyRegistry.GetRegValue(app.Hkey, app.UninstallKeyPath, valueName, "", False).ToString
		Catch ex As Exception
			ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
		End Try
	End Sub

	Private Sub frmAdd_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Load
		Try
			Image1.Image = DisplayHelpers.DpiScaler.GetImage("tools_reg_backup", AlteRix.UI.UiImageSize.Big_48)
			LoadLanguage()

			' Setting Text raises TextChanged, which copies the original name and data into the
			' tracking fields; Save relies on this to see "unchanged".
			txtName.Text = ValueTName
			txtValue.Text = ValueTValue
		Catch ex As Exception
			ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
		End Try
	End Sub

	Private Sub frmAdd_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
	End Sub

	Private Sub txtName_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtName.TextChanged
		Try
			' A cleared name box is ignored, so the last non-empty text stays tracked.
			If txtName.Text <> "" Then
				ValueTHasChangedName = txtName.Text
			End If
		Catch ex As Exception
			ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
		End Try
	End Sub

	Private Sub txtName_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles txtName.KeyDown
		Try
			If eventArgs.KeyCode = System.Windows.Forms.Keys.Enter Then
				' Enter submits through the Save button, so Save's checks apply.
				_cmdEdit_0.PerformClick()
			End If
		Catch ex As Exception
			ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
		End Try
	End Sub

	Private Sub txtValue_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtValue.TextChanged
		Try
			' Unlike the name box, emptied data is tracked, so an empty value can be saved.
			ValueTHasChangedValue = txtValue.Text
		Catch ex As Exception
			ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
		End Try
	End Sub

	Private Sub txtValue_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles txtValue.KeyDown
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Enter Then
			_cmdEdit_0.PerformClick()
		End If
	End Sub

	Private Sub LoadLanguage()
		Try
			_cmdEdit_1.Text = My.Resources.Cancel
			_cmdEdit_0.Text = My.Resources.Save_Changes
			Text = My.Resources.Edit_Registry
			_lblEdit_1.Text = My.Resources.Name
			_lblEdit_0.Text = My.Resources.Value
		Catch ex As Exception
			ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
		End Try
	End Sub

	Private Sub _cmdEdit_1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _cmdEdit_1.Click
		Try
			' The fields are reset only after Close has been called.
			Close()
			ValueTValue = ""
			ValueTHasChangedValue = ""
			ValueTName = ""
			ValueTHasChangedName = ""
		Catch ex As Exception
			ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
		End Try
	End Sub

	Private Sub _cmdEdit_0_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _cmdEdit_0.Click
		Try
			' Example: name "Foo" with data "1". Changing only the data to "2" writes "2" under
			' Foo. Renaming only to "Bar" writes "1" under Bar and then deletes Foo. Changing both
			' writes the new data under Bar and then deletes Foo. Changing nothing writes nothing.
			If ValueTHasChangedValue <> ValueTValue And ValueTHasChangedName = ValueTName Then
				AlteRix.SmartyRegistry.SetRegValue(Top0, ValuePath, ValueTName, ValueTHasChangedValue, AlteRix.SmartyRegistry.LastValueType)
			ElseIf ValueTHasChangedName <> ValueTName And ValueTHasChangedName <> "" And ValueTHasChangedValue = ValueTValue Then
				AlteRix.SmartyRegistry.SetRegValue(Top0, ValuePath, ValueTHasChangedName, ValueTValue, AlteRix.SmartyRegistry.LastValueType)
				' Value names ignore case, so a new name differing only in case is the same value.
				If Not String.Equals(ValueTHasChangedName, ValueTName, StringComparison.OrdinalIgnoreCase) Then AlteRix.SmartyRegistry.DeleteValue(Top0, ValuePath, ValueTName)
			ElseIf ValueTHasChangedName <> ValueTName And ValueTHasChangedValue <> ValueTValue Then
				' The new value is written before the old one is deleted, so a failed write leaves
				' the original in place.
				AlteRix.SmartyRegistry.SetRegValue(Top0, ValuePath, ValueTHasChangedName, ValueTHasChangedValue, AlteRix.SmartyRegistry.LastValueType)
				AlteRix.SmartyRegistry.DeleteValue(Top0, ValuePath, ValueTName)
			End If
		Catch ex As Exception
			ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
		End Try
		' The form closes even if a write threw.
		Me.Close()
	End Sub

	Private Sub frmAdd_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
		' Focus starts in the data box.
		Call txtValue.Focus()
	End Sub
End Class
End Namespace
