' Asks the user to confirm a forced uninstall or a leftover cleanup for the program named by the
' title, with switches for using the Recycle Bin and for creating a system restore point first. On
' load the switches are filled from saved settings, and each toggle writes its value straight
' back. Pressing Yes with the restore-point switch on locks both buttons, shows a progress panel
' and creates the restore point on a worker thread. Success closes the form with OK. Failure
' unlocks the buttons and asks whether to continue.
Imports System.Threading
Imports DevComponents.DotNetBar
Imports AlteRix

Namespace UninstallConfirmation
Friend Partial Class ConfirmUninstallForm
    Private Sub cmdNo_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdNo.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub cmdYes_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdYes.Click
        ' Checking panelBackup.Visible means a second press, after a failed restore point, skips
        ' the backup and goes straight to OK.
        If Not panelBackup.Visible AndAlso switchCreateRestorePoint.Value Then
            cmdYes.Enabled = False
            cmdNo.Enabled = False
            panelBackup.Visible = True
            CircularProgress1.IsRunning = True
            ' The worker gets the shell's UI culture so that resource strings read on that thread
            ' use the same language as the form.
            Dim t = New Thread(AddressOf CreateBackup) With {.CurrentUICulture = AppCore.ShellHelper.CurrentUiCulture}
            t.Start()
            Return
        End If
        DialogResult = DialogResult.OK
        ' A modal dialog closes as soon as DialogResult is set, so Close is only needed when the
        ' form is shown modeless.
        If Me.Modal = False Then
            Me.Close()
        End If
    End Sub
    Private Sub CreateBackup()
        ' This runs off the UI thread, so the form and its controls are changed here only through
        ' the SmartyCallbacks helpers.
        If SystemRestore.RestorePointService.CreateRestorePoint($"{My.Resources.Uninstall}: {_title}", True) Then
            SmartyCallbacks.CloseForm(Me, DialogResult.OK)
            Exit Sub
        End If
        ' The panel stays visible after a failure, so the next Yes press takes the OK path in
        ' cmdYes_Click.
        SmartyCallbacks.SetControlVisible(CircularProgress1, False)
        SmartyCallbacks.SetControlText(labelProcess, String.Format("<div>{0} <b>{1}</b></div>", My.Resources.Unable_to_create_Restore_Point, My.Resources.Would_you_like_to_continue), Nothing)
        SmartyCallbacks.SetControlEnabled(cmdYes, True)
        SmartyCallbacks.SetControlEnabled(cmdNo, True)
    End Sub

    Private ReadOnly _title As String = String.Empty

    Public Sub New(ByVal title As String, ByVal afterUninstall As Boolean)
        ' This call is required by the designer.
        Try
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            Text = Application.ProductName
            labelTitle.Text = String.Format(If(afterUninstall, My.Resources.This_action_will_cleanup, My.Resources.This_action_will_force_uninsta), title)
            ' Kept to label the restore point created in CreateBackup.
            _title = title
            panelBackup.Dock = DockStyle.Fill
            ' Picks a text colour that contrasts with the form background: a brightness of 0.3
            ' gives white, and 0.8 gives black.
            Dim textColor = If(Me.BackColor.GetBrightness() < 0.6, Color.White, Color.Black)
            labelTitle.ForeColor = textColor
            lblRecycleBin.ForeColor = textColor
            labelCreateRestore.ForeColor = textColor
            labelProcess.ForeColor = textColor
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub frmConfirm_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Try
            Icon = My.Resources.smarty
            LoadLanguage()
            Text = My.Application.Info.Title

            Dim createRestorePoint = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "RestorPointOnUninstall") _
                .ToLowerInvariant()

            ' A missing or empty setting counts as on. Any other text except "true" in any case
            ' turns it off, so "False" becomes "false" and the switch is off.
            switchCreateRestorePoint.Value = createRestorePoint = "true" OrElse
                                             String.IsNullOrEmpty(createRestorePoint)

            switchRecycleBin.Value = SmartyFiles.DeleteToRecycleBin

            imageRecycleBin.Image = DisplayHelpers.DpiScaler.GetImage("actions_uninstall", UI.UiImageSize.Regular_32)
            imageCreateRestorePoint.Image = DisplayHelpers.DpiScaler.GetImage("tools_backup_system", UI.UiImageSize.Regular_32)
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub LoadLanguage()
        Try
            switchRecycleBin.OnText = My.Resources.Yes
            switchRecycleBin.OffText = My.Resources.No


            switchCreateRestorePoint.OnText = My.Resources.Yes
            switchCreateRestorePoint.OffText = My.Resources.No

            labelCreateRestore.Text = My.Resources.Restore_point
            lblRecycleBin.Text = My.Resources.Use_Recycle_Bin
            cmdYes.Text = My.Resources.Yes
            cmdNo.Text = My.Resources.No

            labelProcess.Text = My.Resources.Restore_point_is_beign_created & Environment.NewLine & My.Resources.Please_wait

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub switchRecycleBin_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles switchRecycleBin.ValueChanged
        ' Saves the choice and also updates the flag that SmartyFiles reads during deletion.
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "UseRecycleBin",
                                   switchRecycleBin.Value)
        SmartyFiles.DeleteToRecycleBin = switchRecycleBin.Value
    End Sub

    Private Sub switchCreateRestorePoint_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles switchCreateRestorePoint.ValueChanged

        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "RestorPointOnUninstall",
                                   switchCreateRestorePoint.Value)
    End Sub

    Private Sub TimerCloseTick(ByVal sender As Object, ByVal e As EventArgs) _
        Handles timerClose.Tick
        ' The timer is stopped first so it fires only once. The simulated click then follows the
        ' full Yes path, including the restore point.
        timerClose.Stop()
        cmdYes.PerformClick()
    End Sub

    Private Sub FrmConfirm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Gives Yes the focus, so pressing Enter confirms the dialog.
        cmdYes.Focus()
    End Sub
End Class

End Namespace
