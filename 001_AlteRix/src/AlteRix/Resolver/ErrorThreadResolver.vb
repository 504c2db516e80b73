' A warning dialog whose text, title and switch captions come from localized resources, with text
' colors picked to contrast with the form's background. Either button sets DialogResult and closes
' the form. Only the OK path first stores the "do not show again" switch value through
' TokenAnnotationManager.
Imports AlteRix.Common
Imports AlteRix.Managers
Imports My.Resources

Namespace AlteRix.Resolver
Friend Class ErrorThreadResolver

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        AlteRix.Templates.MapFactoryTemplate.SetCollection()
        InitializeComponent()
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles buttonOk.Click
        ' The switch value is saved only here, so cancelling leaves the stored setting unchanged.
        TokenAnnotationManager.SaveSetting(TokenAnnotationManager.OperationType.Update, "DoNotShowUnattendedWarning", switchDontShowAgain.Value)
        DialogResult = DialogResult.OK
        CloseForm(Me, False)
    End Sub

    Private Sub frmForceUninstallWarning_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        Image1.Image = GetImage("broken", ReferenceUpdateType.Size32)
        ' A brightness below 0.6 counts as a dark background and gets white text; for example, 0.3
        ' gives white and 0.8 gives black.
        Dim textColor = If(BackColor.GetBrightness < 0.6, Color.White, Color.Black)
        labelDontShowAgain.ForeColor = textColor
        lblWarning.ForeColor = textColor

        Icon = My.Resources.smarty3d
        LoadLanguage()
    End Sub

    Private Sub LoadLanguage()
        Try
            Text = Application.ProductName
            lblWarning.Text = Warning_You_are_about_to_Force
            buttonOk.Text = ContinueText
            labelDontShowAgain.Text = Do_not_show_this_window_again
            switchDontShowAgain.OnText = Yes
            switchDontShowAgain.OffText = Resources.No
            ' This replaces the product-name title set above, so the window shows the resource
            ' string.
            Text = Force_Uninstall_Unattended_Mod
            buttonCancel.Text = Cancel

        Catch ex As Exception
            ' A failure while assigning texts is passed to the handler, so the form still loads.
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub lblWarning_Click(sender As Object, e As EventArgs) Handles lblWarning.Click

    End Sub

    Private Sub SwitchButton1_ValueChanged(sender As Object, e As EventArgs) Handles switchDontShowAgain.ValueChanged

    End Sub

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        DialogResult = DialogResult.Cancel
        CloseForm(Me, False)
    End Sub
End Class
End Namespace
