' Shows a confirmation dialog before a program is force-uninstalled or cleaned up, and lets the
' user set recycle bin, secure delete and restore point options first. Load reads these options
' from the General config section, and each switch's ValueChanged handler writes its option back.
' Pressing Yes either returns OK at once or, with the restore point switch on, starts a background
' thread. That thread closes the dialog with OK on success, or asks the user whether to continue
' on failure.
Imports SmartyApp

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Friend Class FrmConfirm

    ''' <summary>
    ''' Load resets this to False, and after that it follows the secure delete switch each time that
    ''' switch's ValueChanged handler runs.
    ''' </summary>
    Public ForceDeletion As Boolean = False
    Private ReadOnly softwareName As String = String.Empty

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' isCleanup picks which resource format string fills the title. softwareName is kept so Loader
    ''' can use it in the restore point description.
    ''' </summary>
    Sub New(ByVal softwareName As String, ByVal isCleanup As Boolean)

        Try
            InitializeComponent()

            Me.Text = Application.ProductName
            ' The chosen resource string receives softwareName as its {0} argument.
            Me.labelTitle.Text = String.Format(If(isCleanup, My.Resources.This_action_will_cleanup, My.Resources.This_action_will_force_uninsta), softwareName)
            Me.softwareName = softwareName
            ' Fill docking lets the progress panel cover the whole form once cmdYes_Click makes it
            ' visible.
            Me.panelBackup.Dock = DockStyle.Fill

        Catch ex As Exception
            AppCore.LogError.Handle(ex)
        End Try

    End Sub

    Private Sub FrmConfirm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Try
            Me.Icon = My.Resources.smarty3d
            SetupLanguage()
            Me.Text = My.Application.Info.Title
            ForceDeletion = False

            ' The value "1" or "true", in any case, turns secure delete on.
            Dim secureDel As String = AppConfig.GetConfig(AppConfig.ConfigSection.General, "CheckSecureDel")
            Me.switchSecureDelete.Value = secureDel = "1" OrElse String.Equals(secureDel, "true", StringComparison.OrdinalIgnoreCase)

            Dim pick As String = AppConfig.GetConfig(AppConfig.ConfigSection.General, "RestorPointOnUninstall").ToLowerInvariant()
            ' An empty value turns the switch on, so restore points default to on. For example, ""
            ' gives True, "TRUE" lowers to "true" and gives True, and "0" gives False.
            Me.switchCreateRestorePoint.Value = pick = "true" OrElse String.IsNullOrEmpty(pick)

            Me.switchRecycleBin.Value = CommonUtilities.CheckUseRec()
            Me.imageRecycleBin.Image = ImagesUtilities.GetRasterizedImage("actions_uninstall", ImageSize.Size32)
            Me.imageSecureDelete.Image = ImagesUtilities.GetRasterizedImage("security", ImageSize.Size32)
            Me.imageCreateRestorePoint.Image = ImagesUtilities.GetRasterizedImage("tools_backup_system", ImageSize.Size32)

        Catch ex As Exception
            AppCore.LogError.Handle(ex)

        End Try

    End Sub

    Private Sub SetupLanguage()

        Try

            Me.switchRecycleBin.OnText = My.Resources.Yes
            Me.switchRecycleBin.OffText = My.Resources.No

            Me.switchSecureDelete.OnText = My.Resources.Yes
            Me.switchSecureDelete.OffText = My.Resources.No

            Me.switchCreateRestorePoint.OnText = My.Resources.Yes
            Me.switchCreateRestorePoint.OffText = My.Resources.No
            Me.lblSecureDelete.Text = My.Resources.Secure_Delete
            Me.lblSecureDeleteDescr.Text = My.Resources.AlteRix_will_overwr
            Me.labelCreateRestore.Text = My.Resources.Restore_point
            Me.lblRecycleBin.Text = My.Resources.Use_Recycle_Bin
            Me.cmdYes.Text = My.Resources.Yes
            Me.cmdNo.Text = My.Resources.No
            Me.labelProcess.Text = My.Resources.Restore_point_is_beign_created & Environment.NewLine & My.Resources.Please_wait

        Catch ex As Exception
            AppCore.LogError.Handle(ex)

        End Try

    End Sub

    Private Sub cmdNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNo.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub cmdYes_Click(sender As Object, e As EventArgs) Handles cmdYes.Click

        ' The Yes click works in two phases. The first click, with the restore point switch on,
        ' disables both buttons and starts Loader. If Loader fails, the panel stays visible, so a
        ' second click falls to Else and returns OK without a restore point.
        If Not Me.panelBackup.Visible AndAlso Me.switchCreateRestorePoint.Value Then
            Me.cmdYes.Enabled = False
            Me.cmdNo.Enabled = False
            Me.panelBackup.Visible = True
            CircularProgress1.IsRunning = True
            ' The thread gets the UI culture so that resource strings used in Loader come out in
            ' the current language.
            Dim t As New System.Threading.Thread(AddressOf Loader) With {.CurrentUICulture = LanguageManager.GetCurrentCulture()}
            t.Start()
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK

            ' On a modal dialog, setting DialogResult already closes it, so Close is only needed
            ' when the form is shown modelessly.
            If Not Me.Modal Then
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loader runs off the UI thread, so every control change goes through the ThreadingUtilities
    ''' Safe helpers.
    ''' </summary>
    Private Sub Loader()

        If Not SystemRestoreUtilities.CreateRestorePoint(My.Resources.Uninstall & ": " & Me.softwareName, True) Then

            ThreadingUtilities.SafeSetRunning(Me.CircularProgress1, False)
            ' The failure message is markup: the question appears in bold beneath the error, and
            ' the re-enabled buttons answer it.
            ThreadingUtilities.SafeSetText(Me.labelProcess, String.Format("<div>{0} <b>{1}</b></div>", My.Resources.Unable_to_create_Restore_Point, My.Resources.Would_you_like_to_continue), Nothing)
            ThreadingUtilities.SafeSetEnabled(Me.cmdYes, True)
            ThreadingUtilities.SafeSetEnabled(Me.cmdNo, True)

        Else
            ThreadingUtilities.SafeClose(Me, Windows.Forms.DialogResult.OK)
        End If

    End Sub

    Private Sub switchSecureDelete_ValueChanged(sender As Object, e As EventArgs) Handles switchSecureDelete.ValueChanged
        ' The setting is also saved so that the next Load starts from this choice.
        Me.ForceDeletion = switchSecureDelete.Value
        AppConfig.SetConfig(AppConfig.ConfigSection.General, "CheckSecureDel", Me.switchSecureDelete.Value)
    End Sub

    Private Sub switchRecycleBin_ValueChanged(sender As Object, e As EventArgs) Handles switchRecycleBin.ValueChanged
        AppConfig.SetConfig(AppConfig.ConfigSection.General, "UseRecycleBin", Me.switchRecycleBin.Value)
        CommonUtilities.SetUseRec(Me.switchRecycleBin.Value)
    End Sub

    Private Sub switchCreateRestorePoint_ValueChanged(sender As Object, e As EventArgs) Handles switchCreateRestorePoint.ValueChanged
        AppConfig.SetConfig(AppConfig.ConfigSection.General, "RestorPointOnUninstall", Me.switchCreateRestorePoint.Value)
    End Sub

    Private Sub timerClose_Tick(sender As Object, e As System.EventArgs) Handles timerClose.Tick
        ' The timer is stopped first so the automatic Yes click happens only once per start.
        Me.timerClose.Stop()
        Me.cmdYes.PerformClick()
    End Sub

    Private Sub FrmConfirm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' With focus on Yes, pressing Enter confirms straight away.
        Me.cmdYes.Focus()

    End Sub
End Class
End Namespace
