Imports AlteRix
Imports IconLibrary
Imports AppCatalog
Imports ErrorHandling

Namespace Views
''' <summary>
'''     Diálogo de desinstalaciones no completadas
''' </summary>
Public Class FrmIncomplete

    ''' <summary>
    '''     Determina si va a continuar el proceso
    ''' </summary>
    ''' <value>Mayormente un Boolean</value>
    ''' <returns>Un Boolean</returns>
    Public ContinueProcess As Boolean = False

    ''' <summary>
    '''     Contiene los elementos que serán desinstalados
    ''' </summary>
    ''' <value>Mayormente un List(Of SmartyApp)</value>
    ''' <returns>Un List(Of SmartyApp)</returns>
    Public AppsToResume As New List(Of SmartyApp)

    ''' <summary>
    '''     Inicializa y llama al control 'InitializeComponent'
    ''' </summary>
    Sub New()

        Try
            ' This call is required by the designer.
            InitializeComponent()

        Catch ex As Exception
            ExceptionHandler.Handle(ex)
        End Try

    End Sub

    ''' <summary>
    '''     Handles the Load event of the frmIncomplete control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub frmIncomplete_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ' A brightness below 0.6 counts as a dark background. The designer color 252,252,252
            ' has a brightness of about 0.99, so the text is black.
            Dim fcolor As Color = If(BackColor.GetBrightness() < 0.6, Color.White, Color.Black)
            Me.labelTitle.ForeColor = fcolor
            Me._lblRep_3.ForeColor = fcolor

            Me.Icon = My.Resources.smarty3d
            Me.comboIncomplete.BackColor = Me.BackColor

            ' Traducir cadenas de texto
            TranslateStrings()

            'Rellena el combobox con los ficheros y aplicaciones recuperables
            FillIncompleteCombo()
        Catch ex As Exception
            ExceptionHandler.Handle(ex)
        End Try

    End Sub

    ''' <summary>
    '''     Remove the selected item from the list
    ''' </summary>
    Private Sub DoRemove()

        Try

            Dim selectedApp As SmartyApp = DoGetSelectedAppCBX()

            If selectedApp Is Nothing Then
                Return
            End If

            ' The stored entry is removed before the list item so that both stay in step.
            SettingsStore.RemoveValue("NotCompleted", selectedApp.Key)

            ' Removing the item drops the selection, so the index must still point at the app
            ' whose key was just removed from the store.
            comboIncomplete.Items.RemoveAt(comboIncomplete.SelectedIndex)

            ' The last entry is gone, so there is nothing left to resume or remove and the dialog
            ' closes.
            If comboIncomplete.Items.Count = 0 Then
                DoCloseTheDamnForm()
            Else
                comboIncomplete.SelectedIndex = 0
            End If

        Catch ex As Exception
            ExceptionHandler.Handle(ex)
        End Try

    End Sub

    ''' <summary>
    '''     Gets the app selected in the combo box.
    ''' </summary>
    ''' <returns>The selected app (if any)</returns>
    Private Function DoGetSelectedAppCBX() As SmartyApp

        If comboIncomplete.SelectedIndex < 0 Then
            Return Nothing
        End If

        ' Every item is a ComboItem whose Tag is a SmartyApp, because FillIncompleteCombo is the
        ' only place that adds items.
        Return DirectCast(DirectCast(comboIncomplete.SelectedItem, DevComponents.Editors.ComboItem).Tag, SmartyApp)

    End Function

    ''' <summary>
    '''     Recuperar
    ''' </summary>
    Private Sub DoResume()

        Try

            Dim selectedApp As SmartyApp = DoGetSelectedAppCBX()

            If selectedApp Is Nothing Then
                Return
            End If

            ' Only the selected app is queued, and the form closes straight away, so one resume
            ' call adds one entry.
            AppsToResume.Add(selectedApp)
            DoCloseTheDamnForm()

        Catch ex As Exception
            ExceptionHandler.Handle(ex)
        End Try

    End Sub

    ''' <summary>
    '''     Rellena el combobox con los ficheros y aplicaciones recuperables
    ''' </summary>
    Private Sub FillIncompleteCombo()

        Try

            ' Clearing first keeps a second fill from duplicating entries.
            Me.comboIncomplete.Items.Clear()
            Dim keys As List(Of String) = SettingsStore.GetValues("NotCompleted")

            ' The store may return Nothing when no unfinished uninstallations are recorded.
            If keys IsNot Nothing Then
                For Each key As String In keys

                    Dim app As SmartyApp = AppLookup.FindByKey(key)


                    If app IsNot Nothing Then
                        Dim icon As Image = app.Icon16

                        If icon Is Nothing Then
                            icon = IconProvider.GetIcon("apps", IconSize.Small)
                        End If

                        Dim tempItem As New DevComponents.Editors.ComboItem(app.Name, icon) With {
                            .Tag = app
                     }
                        Me.comboIncomplete.Items.Add(tempItem)
                    Else
                        ' A stored key whose program can no longer be found is removed for good,
                        ' so it is not offered again on the next load.
                        SettingsStore.RemoveValue("NotCompleted", key)
                    End If
                Next
            End If

            If Me.comboIncomplete.Items.Count > 0 Then
                Me.comboIncomplete.Focus()
                ' Selecting the first item raises SelectedIndexChanged, which enables the action
                ' buttons. With no items, nothing is selected and both actions return early.
                Me.comboIncomplete.SelectedIndex = 0
            End If

        Catch ex As Exception
            ExceptionHandler.Handle(ex)
        End Try

    End Sub

    Private Sub buttonContinue_Click(sender As Object, e As EventArgs) Handles buttonContinue.Click
        DoResume()
    End Sub

    Private Sub buttonCancelAll_Click(sender As Object, e As EventArgs) Handles buttonCancelAll.Click
        DoRemove()
    End Sub

    Private Sub cmdCloseNotCompleted_Click(sender As Object, e As EventArgs) Handles cmdCloseNotCompleted.Click
        DoCloseTheDamnForm()
    End Sub

    Private Sub DoCloseTheDamnForm()
        FormHelper.CloseForm(Me, False)
    End Sub

    ''' <summary>
    '''     Traducir cadenas en controles de texto
    ''' </summary>
    Private Sub TranslateStrings()

        Try

            'Traduciendo la ventana...
            Me.Text = Windows.Forms.Application.ProductName
            Me.cmdCloseNotCompleted.Text = My.Resources.Close
            Me.buttonContinue.Text = My.Resources.Resume_selected
            Me._lblRep_3.Text = My.Resources.You_have_incomplete_uninstalla
            Me.buttonCancelAll.Text = My.Resources.Cancel_Selected
            Me.labelTitle.Text = My.Resources.Incomplete_Uninstallations

        Catch ex As Exception
            ExceptionHandler.Handle(ex)
        End Try

    End Sub

    ''' <summary>
    '''     Handles the <see cref="E:SelectedIndexChanged" /> event.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    Private Sub comboIncomplete_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboIncomplete.SelectedIndexChanged

        ' Both actions need a selected app, so they are enabled only while an item is selected.
        buttonContinue.Enabled = (comboIncomplete.SelectedIndex >= 0)
        buttonCancelAll.Enabled = (comboIncomplete.SelectedIndex >= 0)

    End Sub

End Class
End Namespace
