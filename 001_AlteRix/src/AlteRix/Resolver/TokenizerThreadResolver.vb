' Confirmation dialog for an uninstall or cleanup action, offering switches for recycle bin use,
' secure delete and a restore point. Each switch's current value is read from settings on load,
' and every change is written back at once through TokenAnnotationManager. Pressing Yes with the
' restore point switch on shows a progress panel and runs CreateBackup on a worker thread. That
' thread either closes the form with OK or reports failure and re-enables the buttons. A timer can
' press Yes automatically.
Namespace AlteRix.Resolver
Friend Class TokenizerThreadResolver
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Cancel returns DialogResult.Cancel to the caller and closes the form, whether it was shown
    ''' modally or not.
    ''' </summary>
    Private Sub cmdNo_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdNo.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub cmdYes_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdYes.Click
        ' panelBackup.Visible doubles as a "backup already attempted" flag. After a failed restore
        ' point the panel stays visible, so the next Yes skips the backup and returns OK. Return
        ' keeps the dialog open while the worker thread runs.
        If Not panelBackup.Visible AndAlso switchCreateRestorePoint.Value Then
            cmdYes.Enabled = False
            cmdNo.Enabled = False
            panelBackup.Visible = True
            CircularProgress1.IsRunning = True
            Dim t1 As New Threading.Thread(AddressOf CreateBackup)
            ' My.Resources lookups inside CreateBackup use the thread's current UI culture, so it
            ' is set before Start.
            t1.CurrentUICulture = Managers.AuthenticationAnnotationManager.VerifyCallback
            t1.Start()
            Return
        End If
        DialogResult = DialogResult.OK
        ' On a modal form, setting DialogResult already closes it, so only a modeless form needs
        ' the explicit Close.
        If Modal Then Return
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so every control change goes through the ConfigFactory helpers
    ''' instead of setting control properties directly.
    ''' </summary>
    Private Sub CreateBackup()
        ' On failure the buttons come back and the panel stays shown. A second Yes then continues
        ' without a restore point.
        If Common.IssuerGlobal.CreateRestorePoint(My.Resources.Uninstall & ": " & _title, True) = False Then
            Common.ConfigFactory.SetControlVisible(CircularProgress1, False)
            Common.ConfigFactory.SetControlText(labelProcess, $"<div>{My.Resources.Unable_to_create_Restore_Point} <b>{My.Resources.Would_you_like_to_continue}</b></div>", Nothing)
            Common.ConfigFactory.SetControlEnabled(cmdYes, True)
            Common.ConfigFactory.SetControlEnabled(cmdNo, True)
        Else
            Common.ConfigFactory.CloseForm(Me, DialogResult.OK)
        End If

    End Sub

    ''' <summary>
    ''' Filled only by the parameterized constructor and stays empty when the designer constructor
    ''' is used.
    ''' </summary>
    Private ReadOnly _title As String = String.Empty

    Public Sub New(title As String, afterUninstall As Boolean)
        '' This call is required by the designer.
        Try
            InitializeComponent()
            Text = Application.ProductName
            ' afterUninstall picks the cleanup message template over the force-uninstall one, and
            ' title is the format argument.
            labelTitle.Text = String.Format(If(afterUninstall, My.Resources.This_action_will_cleanup, My.Resources.This_action_will_force_uninsta), title)
            _title = title

            ' Filling the form lets the progress panel cover the option switches once it becomes
            ' visible.
            panelBackup.Dock = DockStyle.Fill

            ' For example, a dark background with brightness 0.2 gets white labels, while 0.8 gets
            ' black.
            Dim labelColor As Color = If(BackColor.GetBrightness() < 0.6, Color.White, Color.Black)
            labelTitle.ForeColor = labelColor
            lblRecycleBin.ForeColor = labelColor
            lblSecureDelete.ForeColor = labelColor
            labelCreateRestore.ForeColor = labelColor
            labelProcess.ForeColor = labelColor
        Catch ex As Exception
            Managers.AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub frmConfirm_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Try
            Icon = My.Resources.smarty3d
            LoadLanguage()
            ' Replaces the ProductName caption set in the constructor.
            Text = Common.Algo.CheckProxy.Info.Title
            _checkSecureDelete = False
            Dim checkSecureDel As String = Managers.TokenAnnotationManager.GetSetting(Managers.TokenAnnotationManager.OperationType.RegHKLM, NameOf(My.Settings.CheckSecureDel))
            ' Only "1" or "true" in any letter case turns the switch on; an empty or other value
            ' leaves it off.
            switchSecureDelete.Value = checkSecureDel = "1" OrElse String.Equals(checkSecureDel, "True", StringComparison.OrdinalIgnoreCase)
            Dim restorPointOnUninstall As String = Managers.TokenAnnotationManager.GetSetting(Managers.TokenAnnotationManager.OperationType.RegHKLM, NameOf(My.Settings.RestorPointOnUninstall)).ToLowerInvariant
            ' An empty setting, such as one never saved, counts as on, so a restore point is
            ' created by default.
            switchCreateRestorePoint.Value = restorPointOnUninstall = "true" OrElse String.IsNullOrEmpty(restorPointOnUninstall)
            switchRecycleBin.Value = Common.CollectionThread.IncludeFactory
            imageRecycleBin.Image = Common.ConfigAnnotation.GetImage("actions_uninstall", Common.ReferenceUpdateType.Action32)
            imageSecureDelete.Image = Common.ConfigAnnotation.GetImage("security", Common.ReferenceUpdateType.Action32)
            imageCreateRestorePoint.Image = Common.ConfigAnnotation.GetImage("tools_backup_system", Common.ReferenceUpdateType.Action32)
        Catch ex As Exception
            Managers.AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the secure delete switch through its ValueChanged handler, so the caller can read
    ''' the choice after the dialog closes.
    ''' </summary>
    Public _checkSecureDelete As Boolean = False

    Private Sub LoadLanguage()
        Try
            switchRecycleBin.OnText = My.Resources.Yes
            switchRecycleBin.OffText = My.Resources.No
            switchSecureDelete.OnText = My.Resources.Yes
            switchSecureDelete.OffText = My.Resources.No
            switchCreateRestorePoint.OnText = My.Resources.Yes
            switchCreateRestorePoint.OffText = My.Resources.No
            lblSecureDelete.Text = My.Resources.Secure_Delete
            lblSecureDeleteDescr.Text = My.Resources.AlteRix_will_overwr
            labelCreateRestore.Text = My.Resources.Restore_point
            lblRecycleBin.Text = My.Resources.Use_Recycle_Bin

            cmdYes.Text = My.Resources.Yes
            cmdNo.Text = My.Resources.No
            labelProcess.Text = My.Resources.Restore_point_is_beign_created & Environment.NewLine & My.Resources.Please_wait
        Catch ex As Exception
            Managers.AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub switchSecureDelete_ValueChanged(sender As Object, e As EventArgs) Handles switchSecureDelete.ValueChanged
        _checkSecureDelete = switchSecureDelete.Value
        Managers.TokenAnnotationManager.SaveSetting(Managers.TokenAnnotationManager.OperationType.RegHKLM, NameOf(My.Settings.CheckSecureDel), switchSecureDelete.Value)
    End Sub

    Private Sub switchRecycleBin_ValueChanged(sender As Object, e As EventArgs) Handles switchRecycleBin.ValueChanged
        Managers.TokenAnnotationManager.SaveSetting(Managers.TokenAnnotationManager.OperationType.RegHKLM, NameOf(My.Settings.UseRecycleBin), switchRecycleBin.Value)
        ' The new value is passed on alongside the saved setting.
        Common.CollectionThread.FindFactory(switchRecycleBin.Value)
    End Sub

    Private Sub switchCreateRestorePoint_ValueChanged(sender As Object, e As EventArgs) Handles switchCreateRestorePoint.ValueChanged
        Managers.TokenAnnotationManager.SaveSetting(Managers.TokenAnnotationManager.OperationType.RegHKLM, NameOf(My.Settings.RestorPointOnUninstall), switchCreateRestorePoint.Value)
    End Sub

    Private Sub TimerCloseTick(sender As Object, e As EventArgs) Handles timerClose.Tick
        ' Stopping first makes the timer fire only once. The simulated click then follows the
        ' normal Yes path, including the backup.
        timerClose.Stop()
        cmdYes.PerformClick()
    End Sub

    Private Sub FrmConfirm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Focusing Yes lets Enter confirm straight away.
        cmdYes.Focus()
    End Sub
End Class
End Namespace
