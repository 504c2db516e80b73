' Dialog that shows an application's name and icon with localized message texts and reports the
' user's choice through DialogResult, OK or Cancel. The constructor fills in the name and icon
' from the IApp before the form loads, and the Load handler then sets the window icon and texts
' and picks a text colour that contrasts with the background.
Imports AlteRix.Models
Imports AlteRix.UI
Imports ErrorHandling
Imports DisplayHelpers

Namespace AlteRix
Public Class FrmUnableToMonitor

    Public Sub New(app As IApp)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Add code afterwards.

        lblApplicationTitle.Text = app.Name
        ShowAppIcon(app.Icon32)
    End Sub

    Private Sub frmUnableToMonitor_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Icon = My.Resources.smarty

        LoadLanguage()

        ' Brightness runs from 0 to 1; 0.3 gives white text, 0.8 black.
        Dim textColor As Color = If(Me.BackColor.GetBrightness() < 0.6, Color.White, Color.Black)

        labelTitle.ForeColor = textColor
        lblApplicationTitle.ForeColor = textColor
        btnCancel.TextColor = textColor
        btnOK.TextColor = textColor
    End Sub

    Private Sub ShowAppIcon(appImage As Image)
        Try
            ' Apps without an icon get the generic 32-pixel "apps" image.
            If appImage Is Nothing Then
                picLogo.Image = DpiScaler.GetImage("apps", UiImageSize.Regular_32)
            Else
                picLogo.Image = ImageTools.TryCloneImage(appImage)
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub LoadLanguage()
        ' Re-runs itself on the UI thread, since controls may only be changed from the thread that
        ' owns them.
        If InvokeRequired Then
            Invoke(New MethodInvoker(AddressOf LoadLanguage))
            Exit Sub
        End If

        btnCancel.Text = My.Resources.Cancel
        btnOK.Text = My.Resources.ContinueText

        ' The second line embeds the OK button's own caption, so the message names the button to
        ' press.
        labelTitle.Text = My.Resources.Unable_to_monitor_aplication_s & Environment.NewLine &
                          String.Format(My.Resources.Click_Clean_Up_once_the_applic, My.Resources.ContinueText)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
End Namespace
