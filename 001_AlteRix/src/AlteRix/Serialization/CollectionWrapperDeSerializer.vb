' Provides a dialog for editing one string value under an application's uninstall registry key.
' The constructor that takes the app and a value name records the hive, the key path and the
' value's current text. Load copies these into the two text boxes, and their TextChanged handlers
' copy them into the "New" fields. Save compares the "New" fields with the originals and then
' writes the value, renames it, or does both, before closing. Cancel closes the dialog and clears
' all four fields.
Imports SmartyApp
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Properties


Namespace AlteRix.Serialization
Friend Class CollectionWrapperDeSerializer
    Inherits System.Windows.Forms.Form
    Public selectedOem_regBackupItemIndex As Short

    ''' <summary>
    ''' The original name and value are kept apart from the "New" fields, which hold the latest
    ''' non-empty text typed by the user, so Save can tell which of the two was changed.
    ''' </summary>
    Private _regBackupItemName As String = ""
    Dim regBackupItemValue As String = ""
    Dim regBackupItemNameNew As String = ""
    Dim regBackupItemValueNew As String = ""
    Dim registryHive As RegistryClasses
    Dim selectedOem_regBackupItemFullPath As String
    Private m_Collection As SmartyApp

    Public Sub New()
        MyBase.New()
        RequestSingletonConsumer.SetPublisher()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub New(app As SmartyApp, valueName As String)
        MyBase.New()
        RequestSingletonConsumer.SetPublisher()

        'This call is required by the Windows Form Designer.
        Try

            InitializeComponent()
            Text = Application.ProductName 'App Name
            m_Collection = app
            _regBackupItemName = valueName
            registryHive = app.Hkey
            selectedOem_regBackupItemFullPath = app.UninstallKeyPath
            ' The value is read with the same hive and key path stored above, so Save writes back
            ' to the place the value came from.
            regBackupItemValue = AlteRix.Properties.BridgeWrapperProperty.GetRegValue(app.Hkey, app.UninstallKeyPath, valueName, "", False).ToString()

        Catch ex As Exception
            ' A failure here goes to the shared handler and the form is still constructed, with
            ' any field not yet set left at its initial "".
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    Private Sub frmAdd_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Try

            'Set Image
            Image1.Image = ThreadDeSerializer.GetImage("tools_reg_backup", OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)

            'Load Language
            LoadLanguage()

            'Load Values
            txtName.Text = _regBackupItemName
            ' Assigning both boxes raises their TextChanged handlers, which copy the loaded name
            ' and value into the "New" fields; an untouched dialog then compares equal on Save and
            ' writes nothing.
            txtValue.Text = regBackupItemValue
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub frmAdd_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
    End Sub

    Private Sub txtName_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles txtName.TextChanged
        Try
            ' An empty box is ignored, so clearing the name keeps the last non-empty name rather
            ' than saving an empty one.
            If Not txtName.Text = "" Then
                regBackupItemNameNew = txtName.Text
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub txtName_KeyDown(eventSender As Object, eventArgs As KeyEventArgs) Handles txtName.KeyDown
        Try
            If eventArgs.KeyCode = Keys.Enter Then
                ' Enter in either box acts as the Save button.
                _cmdEdit_0.PerformClick()
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub txtValue_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles txtValue.TextChanged
        Try
            If Not txtValue.Text = "" Then
                regBackupItemValueNew = txtValue.Text
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub txtValue_KeyDown(eventSender As Object, eventArgs As KeyEventArgs) Handles txtValue.KeyDown
        If eventArgs.KeyCode = Keys.Enter Then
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
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub _cmdEdit_1_Click(sender As Object, e As EventArgs) Handles _cmdEdit_1.Click

        Try
            ' The fields are cleared after Close is requested, so nothing from this edit lingers
            ' in the form's state.
            Close()

            regBackupItemValue = ""
            regBackupItemValueNew = ""
            _regBackupItemName = ""
            regBackupItemNameNew = ""
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try


    End Sub

    Private Sub _cmdEdit_0_Click(sender As Object, e As EventArgs) Handles _cmdEdit_0.Click
        Try

            ' Example with original "A"="1": changing only the value to "2" writes A="2"; renaming
            ' only to "B" writes B="1" and deletes A; changing both writes B="2" and deletes A; if
            ' nothing changed, no branch runs.
            If Not regBackupItemValueNew = regBackupItemValue And regBackupItemNameNew = _regBackupItemName Then
                BridgeWrapperProperty.SetRegValue(registryHive, selectedOem_regBackupItemFullPath, _regBackupItemName, regBackupItemValueNew, BridgeWrapperProperty.REG_SZ)
            ElseIf Not regBackupItemNameNew = _regBackupItemName And Not regBackupItemNameNew = "" And regBackupItemValueNew = regBackupItemValue Then
                BridgeWrapperProperty.SetRegValue(registryHive, selectedOem_regBackupItemFullPath, regBackupItemNameNew, regBackupItemValue, BridgeWrapperProperty.REG_SZ)
                ' A rename is done by writing under the new name first and then deleting the old
                ' one, so the old entry is removed only after the new write has run.
                BridgeWrapperProperty.DeleteValue(registryHive, selectedOem_regBackupItemFullPath, _regBackupItemName)
            ElseIf Not regBackupItemNameNew = _regBackupItemName And Not regBackupItemValueNew = regBackupItemValue Then
                BridgeWrapperProperty.SetRegValue(registryHive, selectedOem_regBackupItemFullPath, regBackupItemNameNew, regBackupItemValueNew, BridgeWrapperProperty.REG_SZ)
                BridgeWrapperProperty.DeleteValue(registryHive, selectedOem_regBackupItemFullPath, _regBackupItemName)
            End If

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
        ' Close sits outside the Try, so the dialog closes even when a registry call throws.
        Close()



    End Sub

    Private Sub frmAdd_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        txtValue.Focus()
    End Sub


End Class
End Namespace
