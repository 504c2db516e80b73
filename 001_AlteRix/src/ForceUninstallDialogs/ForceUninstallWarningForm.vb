' A modal warning shown before an unattended force uninstall. On load it sets the image, picks
' text colors from the background brightness and fills its captions from resources. OK saves the
' do-not-show-again switch and returns DialogResult.OK, while Cancel returns DialogResult.Cancel
' without saving, and both close through the same shell helper.
Namespace ForceUninstallDialogs
Friend Class ForceUninstallWarningForm
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles buttonOk.Click
        ' The switch value is saved only on OK, so cancelling keeps the previous setting.
        AlteRix.SmartySettings.SaveSetting(AlteRix.SmartySettings.SettingScope.Current, "DoNotShowUnattendedWarning", switchDontShowAgain.Value)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        AppCore.ShellHelper.CloseForm(Me, False)
    End Sub

    Private Sub frmForceUninstallWarning_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Image1.Image = DisplayHelpers.DpiScaler.GetImage("broken", AlteRix.UI.UiImageSize.Regular_32)
        ' A background brightness below 0.6, such as 0.3, gives white text, and 0.6 or above gives
        ' black.
        Dim textColor As Color = If(Me.BackColor.GetBrightness < 0.6, Color.White, Color.Black)
        Me.labelDontShowAgain.ForeColor = textColor
        Me.lblWarning.ForeColor = textColor
        Me.Icon = My.Resources.smarty
        LoadLanguage()
    End Sub
    Private Sub LoadLanguage()
        Try
            Me.Text = Application.ProductName
            Me.lblWarning.Text = My.Resources.Warning_You_are_about_to_Force
            Me.buttonOk.Text = My.Resources.ContinueText
            Me.labelDontShowAgain.Text = My.Resources.Do_not_show_this_window_again
            Me.switchDontShowAgain.OnText = My.Resources.Yes
            Me.switchDontShowAgain.OffText = My.Resources.No
            ' This replaces the product-name title set earlier, unless a preceding assignment
            ' throws first.
            Me.Text = My.Resources.Force_Uninstall_Unattended_Mod
            Me.buttonCancel.Text = My.Resources.Cancel
        Catch ex As Exception
            ' After a failure, captions not yet assigned keep their designer text.
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub lblWarning_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblWarning.Click

    End Sub

    Private Sub SwitchButton1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles switchDontShowAgain.ValueChanged

    End Sub

    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        AppCore.ShellHelper.CloseForm(Me, False)
    End Sub
End Class
End Namespace
