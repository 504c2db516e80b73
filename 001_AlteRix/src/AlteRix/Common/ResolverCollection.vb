' Shows a dialog with an application's name and icon and a localized message saying it cannot be
' monitored, and lets the user continue or cancel through DialogResult. The constructor sets the
' title and icon. The Load handler then sets the window icon and localized texts, and picks a text
' color that contrasts with the background.
Imports AlteRix
Imports AlteRix.Consumers
Imports AlteRix.Serialization

Namespace AlteRix.Common
Public Class ResolverCollection
    Public Sub New(app As StatusWrapper)
        RequestSingletonConsumer.SetPublisher()

        ' This call is required by the designer.
        InitializeComponent()

        lblApplicationTitle.Text = app.Name
        ShowAppIcon(app.Icon32)
    End Sub

    Private Sub frmUnableToMonitor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.smarty3d
        LoadLanguage()
        ' A background brightness below 0.6 gets white text and a brighter one gets black; for
        ' example, a brightness of 0.3 gives white.
        Dim ForeColor As Color = If(Me.BackColor.GetBrightness < 0.6, Color.White, Color.Black)
        Me.labelTitle.ForeColor = ForeColor
        Me.lblApplicationTitle.ForeColor = ForeColor

        btnCancel.TextColor = ForeColor
        btnOK.TextColor = ForeColor
    End Sub

    Private Sub ShowAppIcon(appImage As Image)
        Try
            ' A null image falls back to the shared "apps" image and leaves the method early.
            If appImage Is Nothing Then
                picLogo.Image = ThreadDeSerializer.GetImage("apps", CType(32, OLECMDEXECOPT))
                Exit Sub
            End If

            picLogo.Image = appImage
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub LoadLanguage()
        ' When called from another thread, the method re-invokes itself on the UI thread and
        ' returns, so the controls are set only on their owning thread.
        If InvokeRequired Then
            Invoke(New MethodInvoker(Sub()
                                         LoadLanguage
                                     End Sub))
            Return
        End If

        btnCancel.Text = My.Resources.Cancel
        btnOK.Text = My.Resources.ContinueText
        ' The second sentence inserts the OK button's caption, so the text names the same button
        ' the user sees.
        labelTitle.Text = My.Resources.Unable_to_monitor_aplication_s & Environment.NewLine & String.Format(My.Resources.Click_Clean_Up_once_the_applic, My.Resources.ContinueText)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close
    End Sub
End Class
End Namespace
