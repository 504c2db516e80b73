' Shows a warning before a forced unattended uninstall and reports the choice through
' DialogResult, OK or Cancel; only OK stores the "do not show again" switch as a default setting.
Namespace AlteRix
Partial Friend Class FrmForceUninstallWarning

    Private Sub buttonOk_Click(sender As Object, e As EventArgs) Handles buttonOk.Click
        ' The switch is saved only here, so toggling it and then cancelling leaves the stored
        ' preference unchanged.
        SettingsManager.SaveSetting(SettingsManager.SettingKind.Default, "DoNotShowUnattendedWarning", switchDontShowAgain.Value)
        DialogResult = DialogResult.OK
        FormHelper.CloseForm(Me, False)
    End Sub

    Private Sub FrmForceUninstallWarning_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Image1.Image = IconTools.IconLoader.GetIcon("broken", IconTools.IconSize.Size32)

        ' Label colour follows background brightness: 0.3 on a dark theme gives white text, while
        ' 0.6 or above gives black.
        Dim foreColor = If(BackColor.GetBrightness < 0.6, Color.White, Color.Black)
        labelDontShowAgain.ForeColor = foreColor
        lblWarning.ForeColor = foreColor

        Me.Icon = My.Resources.smarty3d
        UpdateLanguage()

    End Sub

    Private Sub UpdateLanguage()
        Try
            ' The product name stays as the title only if a resource lookup throws before the
            ' localized title is set.
            Me.Text = Application.ProductName

            lblWarning.Text = My.Resources.Warning_You_are_about_to_Force

            buttonOk.Text = My.Resources.ContinueText
            labelDontShowAgain.Text = My.Resources.Do_not_show_this_window_again
            switchDontShowAgain.OnText = My.Resources.Yes
            switchDontShowAgain.OffText = My.Resources.No
            Me.Text = My.Resources.Force_Uninstall_Unattended_Mod
            buttonCancel.Text = My.Resources.Cancel

        Catch ex As Exception
            ' After a failure, the remaining controls keep their designer texts.
            Logging.ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub LblRunApp_Click(sender As Object, e As EventArgs) Handles lblWarning.Click

    End Sub

    Private Sub DontShowAgain_click(sender As Object, e As EventArgs) Handles switchDontShowAgain.ValueChanged

    End Sub

    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        DialogResult = DialogResult.Cancel
        FormHelper.CloseForm(Me, False)

    End Sub

End Class
End Namespace
