' Thank-you window that localizes its captions on load, opens the support link and then closes
' when the order button is clicked, and saves a per-version "do not show again" flag with a
' timestamp whenever the checkbox changes.
Namespace AlteRix
Public Class FormThankYou

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles buttonClose.Click
        Me.Close()
    End Sub

    Private Sub FormThankYou_Load(sender As Object, e As EventArgs) Handles Me.Load
        Text = Application.ProductName
        Icon = My.Resources.Resources.smarty
        buttonClose.Text = My.Resources.Resources.Close
        labelThankYou.Text = My.Resources.Resources.Support_us_detail
        buttonOrder.Text = My.Resources.Resources.Support_us
        checkDontShow.Text = My.Resources.Resources.Do_not_show_this_window_again
        ' The progress indicator starts hidden, and nothing in this form shows it again.
        CircularProgress1.Visible = False
    End Sub

    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles buttonOrder.Click
        SmartyNet.ExecuteSupportUsLink()
        Me.Close()
    End Sub

    Private Sub checkDontShow_CheckedChanged(sender As Object, e As EventArgs) Handles checkDontShow.CheckedChanged
        ' The key includes the product version, so the saved choice applies only to the running
        ' version.
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, $"DoNotShowThankYou_{Application.ProductVersion}", checkDontShow.Checked)
        ' Saves the current time plus twenty days as Unix seconds, so a change at time T stores T
        ' + 1,728,000. This runs on every toggle, including unchecking.
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, $"DoNotShowThankYou_{Application.ProductVersion}_Date", CLng(DateTimeOffset.UtcNow.AddDays(20).ToUnixTimeSeconds()))
    End Sub

    Private Sub FormThankYou_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        buttonOrder.Pulse(5) ' Small animation over button
    End Sub
End Class
End Namespace
