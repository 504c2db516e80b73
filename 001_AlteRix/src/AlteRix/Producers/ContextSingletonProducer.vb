' Asks the user to confirm an uninstall or forced cleanup, with two switches: one for Recycle Bin
' use and one for creating a restore point. Each switch change is saved as a setting right away.
' On Yes, if a restore point is wanted, the buttons are disabled and a worker thread creates it.
' On success the worker closes the form with OK. On failure it re-enables the buttons and asks
' whether to continue.
#Region " Imports "

Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports My.Resources
Imports AlteRix.Serialization

#End Region

Namespace AlteRix.Producers
Friend Class ContextSingletonProducer

    Private Const ImageKey As string = "actions_uninstall"
    Private Const ImageKeyRestore As string = "tools_backup_system"
    ''' <summary>
    ''' Only the titled constructor assigns this, so the parameterless form labels its restore point
    ''' with the Uninstall text followed by ": " and an empty name.
    ''' </summary>
    Private ReadOnly m_strName As String = String.Empty

    Public Sub New()
        RequestSingletonConsumer.SetPublisher()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Private Sub cmdNo_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdNo.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub cmdYes_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdYes.Click
        ' Checking panelBackup.Visible means a Yes click after a failed restore point falls
        ' through to OK instead of trying again.
        If Not panelBackup.Visible AndAlso switchCreateRestorePoint.Value Then
            cmdYes.Enabled = False
            cmdNo.Enabled = False
            panelBackup.Visible = True
            CircularProgress1.IsRunning = True
            ' The UI culture is assigned before Start, so resource text looked up on the worker
            ' follows it.
            Dim thread = New Threading.Thread(AddressOf CreateBackup) With {.CurrentUICulture = MethodSerializer.AwakeRecord()}
            thread.Start()
        Else
            DialogResult = DialogResult.OK
            ' A modal form closes once DialogResult is set, so Close is only needed when the form
            ' was shown modelessly.
            If Not Modal Then Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread started by cmdYes_Click. Every control change here goes through
    ''' ProductItem calls, with no direct property sets.
    ''' </summary>
    Private Sub CreateBackup()
        Dim result = MethodWrapperDeSerializer.CreateRestorePoint(String.Concat(Uninstall, ": ", m_strName), True)
        If Not result Then
            ProductItem.SetControlVisible(CircularProgress1, False)
            ProductItem.SetControlText(labelProcess, String.Format("<div>{0} <b>{1}</b></div>", Unable_to_create_Restore_Point, Would_you_like_to_continue), Nothing)
            ProductItem.SetControlEnabled(cmdYes, True)
            ProductItem.SetControlEnabled(cmdNo, True)
            Return
        End If
        ProductItem.CloseForm(Me, DialogResult.OK)
    End Sub

    Public Sub New(ByVal title As String, ByVal afterUninstall As Boolean)
        RequestSingletonConsumer.SetPublisher()

        Try
            ' This call is required by the designer.
            InitializeComponent()
            Text = Application.ProductName
            labelTitle.Text = String.Format(If(afterUninstall, This_action_will_cleanup, This_action_will_force_uninsta), title)
            m_strName = title
            panelBackup.Dock = DockStyle.Fill
            ' The threshold picks readable text, for example brightness 0.3 gives white and 0.8
            ' gives black.
            Dim fore = If(BackColor.GetBrightness() < 0.6, Color.White, Color.Black)
            labelTitle.ForeColor = fore
            lblRecycleBin.ForeColor = fore
            labelCreateRestore.ForeColor = fore
            labelProcess.ForeColor = fore
        Catch ex As Exception
            ' Errors are handed to the shared handler, and the form is still created in whatever
            ' state it reached.
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub frmConfirm_Load(eventSender As Object, eventArgs As EventArgs) Handles Me.Load
        Try
            Icon = My.Resources.smarty3d
            LoadLanguage()
            ' Load runs after the constructor, so this title replaces the ProductName set there.
            Text = Status.ViewSpecification.Info.Title
            Dim res = ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "RestorPointOnUninstall").ToLowerInvariant()
            ' A missing or empty setting counts as true, so restore points are on by default.
            ' Lowercasing lets "True" match.
            switchCreateRestorePoint.Value = res = "true" OrElse String.IsNullOrEmpty(res)
            switchRecycleBin.Value = ListenerSingletonConsumer.RestartItem()
            imageRecycleBin.Image = ThreadDeSerializer.GetImage(ImageKey, OLECMDEXECOPT.Size32)
            imageCreateRestorePoint.Image = ThreadDeSerializer.GetImage(ImageKeyRestore, OLECMDEXECOPT.Size32)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub LoadLanguage()
        Try
            switchRecycleBin.OnText = Yes
            switchRecycleBin.OffText = No
            switchCreateRestorePoint.OnText = Yes
            switchCreateRestorePoint.OffText = No
            labelCreateRestore.Text = Restore_point
            lblRecycleBin.Text = Use_Recycle_Bin
            cmdYes.Text = Yes
            cmdNo.Text = No
            labelProcess.Text = Restore_point_is_beign_created & Environment.NewLine & Please_wait
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub switchRecycleBin_ValueChanged(sender As Object, e As EventArgs) Handles switchRecycleBin.ValueChanged
        ' The choice is both persisted and passed on, while Load reads the current value back
        ' through RestartItem.
        ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "UseRecycleBin", switchRecycleBin.Value)
        ListenerSingletonConsumer.ResolveItem(switchRecycleBin.Value)
    End Sub

    Private Sub switchCreateRestorePoint_ValueChanged(sender As Object, e As EventArgs) Handles switchCreateRestorePoint.ValueChanged
        ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "RestorPointOnUninstall", switchCreateRestorePoint.Value)
    End Sub

    Private Sub TimerCloseTick(sender As Object, e As EventArgs) Handles timerClose.Tick
        ' Stopping first makes the timer confirm only once.
        timerClose.Stop()
        cmdYes.PerformClick()
    End Sub

    Private Sub FrmConfirm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Focusing Yes lets Enter confirm at once.
        cmdYes.Focus()
    End Sub
End Class
End Namespace
