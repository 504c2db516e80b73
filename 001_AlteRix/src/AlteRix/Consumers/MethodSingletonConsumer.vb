' Shows the user's incomplete uninstallations, read from the "NotCompleted" settings section, in a
' combo box and lets them resume or drop one. On load, the form colours its labels for contrast,
' sets localized texts and rebuilds the list, removing keys whose app no longer resolves. Each
' combo item carries its SmartyApp in Tag, which GetSelectedApp reads back for both actions.
' Resuming adds the app to _DatabaseCollection and closes the form. Cancelling deletes the app's
' setting and closes the form once the list is empty.
Option Explicit On

Imports AlteRix.Common
Imports AlteRix.Descriptors
Imports AlteRix.Serialization
Imports AlteRix.Producers
Namespace AlteRix.Consumers
Public Class MethodSingletonConsumer
    Public m_BaseCollection As Boolean = False
    ''' <summary>
    ''' Receives the app picked for resuming. ContinueIncomplete adds to it just before closing, so
    ''' it is how the choice leaves the form.
    ''' </summary>
    Public _DatabaseCollection As New List(Of SmartyApp)
    Public Sub New()
        ' SetPublisher runs before InitializeComponent and outside the Try, so an exception from
        ' it does not reach the handler.
        RequestSingletonConsumer.SetPublisher()
        Try
            InitializeComponent()
        Catch ex As System.Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    Private Sub frmIncomplete_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' GetBrightness returns 0 to 1. A dark background such as 0.4 gets white label text,
            ' and a light one such as 0.8 gets black.
            Dim titlecolor = If(Me.BackColor.GetBrightness() < 0.6, Color.White, Color.Black)
            labelTitle.ForeColor = titlecolor
            _lblRep_3.ForeColor = titlecolor
            Me.Icon = My.Resources.smarty3d

            comboIncomplete.BackColor = BackColor

            LoadLanguage()

            LoadIncomplete()


        Catch ex As System.Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
    Private Sub CancelIncomplete()
        Try
            Dim appl = GetSelectedApp()
            If appl Is Nothing Then Exit Sub
            ' The setting is deleted before the combo item is removed, so if RemoveSetting throws,
            ' the entry stays visible and can be cancelled again.
            ServiceCollectionDescriptor.RemoveSetting("NotCompleted", appl.Key)
            comboIncomplete.Items.RemoveAt(comboIncomplete.SelectedIndex)
            ' With three entries, cancelling one leaves two and selects the first; cancelling the
            ' last entry closes the form.
            If comboIncomplete.Items.Count = 0 Then
                CloseMe()
            Else
                comboIncomplete.SelectedIndex = 0
            End If

        Catch ex As System.Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
    Private Function GetSelectedApp() As SmartyApp
        ' No selection yields Nothing, which both actions treat as a no-op.
        If comboIncomplete.SelectedIndex < 0 Then Return Nothing
        Return CType(
            (DirectCast(comboIncomplete.SelectedItem, DevComponents.Editors.ComboItem)).Tag,
            SmartyApp)
    End Function
    Private Sub ContinueIncomplete()
        Try
            Dim appl = GetSelectedApp()
            If appl Is Nothing Then Exit Sub
            _DatabaseCollection.Add(appl)
            CloseMe()
        Catch ex As System.Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
    Private Sub LoadIncomplete()
        Try
            comboIncomplete.Items.Clear()
            ' A Nothing result means there are no entries, and the list stays empty.
            Dim mykeys As List(Of String) = ServiceCollectionDescriptor.GetAllKeys("NotCompleted")

            If mykeys IsNot Nothing Then
                For Each aLine In mykeys
                    Dim appl = ProxySingletonProducer.GetSmartyAppByKey(aLine)
                    If appl IsNot Nothing Then
                        Dim image = appl.Icon16
                        If image Is Nothing Then
                            ' Fallback icon used when the app has no Icon16 image.
                            image = ThreadDeSerializer.GetImage("apps", CType(16, OLECMDEXECOPT))
                        End If
                        Dim appitem = New DevComponents.Editors.ComboItem(appl.Name, image)
                        appitem.Tag = appl
                        comboIncomplete.Items.Add(appitem)
                    Else
                        ' Keys whose app can no longer be found are removed from settings, so they
                        ' do not appear again on the next load.
                        ServiceCollectionDescriptor.RemoveSetting("NotCompleted", aLine)
                    End If

                Next
            End If


            ' Setting the index to 0 raises SelectedIndexChanged, which enables both buttons.
            If comboIncomplete.Items.Count > 0 Then
                comboIncomplete.Focus()
                comboIncomplete.SelectedIndex = 0
            End If

        Catch ex As System.Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub _cmdContinue_1_Click(sender As System.Object, e As System.EventArgs) Handles buttonContinue.Click
        ContinueIncomplete()
    End Sub
    Private Sub _cmdCanAll_0_Click(sender As System.Object, e As System.EventArgs) Handles buttonCancelAll.Click
        CancelIncomplete()
    End Sub

    Private Sub cmdCloseNotCompleted_Click(sender As System.Object, e As System.EventArgs) Handles cmdCloseNotCompleted.Click
        CloseMe()
    End Sub
    Private Sub CloseMe()
        MethodSerializer.CloseForm(Me, False)
    End Sub

    Private Sub LoadLanguage()
        Try
            Me.Text = Application.ProductName
            cmdCloseNotCompleted.Text = My.Resources.Close
            buttonContinue.Text = My.Resources.Resume_selected
            _lblRep_3.Text = My.Resources.You_have_incomplete_uninstalla
            buttonCancelAll.Text = My.Resources.Cancel_Selected
            labelTitle.Text = My.Resources.Incomplete_Uninstallations
        Catch ex As System.Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub comboIncomplete_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboIncomplete.SelectedIndexChanged
        ' Both actions need a selection, because GetSelectedApp returns Nothing without one.
        buttonContinue.Enabled = (comboIncomplete.SelectedIndex >= 0)
        buttonCancelAll.Enabled = (comboIncomplete.SelectedIndex >= 0)
    End Sub
End Class
End Namespace
