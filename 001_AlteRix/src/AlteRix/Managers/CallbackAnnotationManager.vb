' Runs a two-step system snapshot from a form and reports what setup, if any, was detected between
' the two snapshots. The first OK click starts a background worker that takes the pre-install
' snapshot and starts monitoring. The second click starts another worker that takes the
' post-install snapshot and compares the two. Any later click closes the form. The workers, the
' timer and the completion handlers all share one m_MerchantThread instance, created at load. On a
' detection, its results are copied into properties that only this class can set.
Imports System.Threading
Imports AlteRix.Common
Imports AlteRix.Templates
Namespace AlteRix.Managers
Friend Class CallbackAnnotationManager

#Region "Variables"

    ''' <summary>
    ''' Set when each worker starts, and reset again after the post snapshot. The timer therefore
    ''' shows the elapsed time of the current phase only.
    ''' </summary>
    Private _startTime As Date
    ''' <summary>
    ''' True only after the second phase finishes without PushCallback set. btnCancel_Click reads it
    ''' to decide whether to delete SearchCallback.
    ''' </summary>
    Private _isDetected As Boolean
    ''' <summary>
    ''' Stays Nothing until the first OK click. btnOK_Click picks the phase from which workers are
    ''' still Nothing, and neither is ever reset, so each phase runs at most once.
    ''' </summary>
    Private _firstWorker As System.ComponentModel.BackgroundWorker
    Private _secondWorker As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Created in the Load handler. Every snapshot, compare, tick and close step reads it, so it
    ''' must exist before OK is clicked.
    ''' </summary>
    Public m_MerchantThread As Classes.ServerAnnotationClass

    Private _detectedValue As String = String.Empty
    Private _detectedName As String = String.Empty
    ''' <summary>
    ''' Filled by LoadLanguage and joined into the progress text on each timer tick.
    ''' </summary>
    Private _timeElapsedText As String = String.Empty
    Private _processedKeysText As String = String.Empty
    Private _detectedExtra As String = String.Empty
    Private _detectedRegistry As RegistryClasses

#End Region

    Sub New()
        Call MapFactoryTemplate.SetCollection()
        InitializeComponent()
        Me.Text = Application.ProductName
    End Sub

#Region "Public Functions"
    ''' <summary>
    ''' Read-only from outside the class. It is set True only alongside the four result properties
    ''' below, and set False on a failed detection or after Cancel deletes the file.
    ''' </summary>
    Public Property CalcFactory() As Boolean
        Get
            Return _isDetected
        End Get
        Private Set(value As Boolean)
            _isDetected = value
        End Set
    End Property

    Public Property GetFactory() As String
        Get
            Return _detectedValue
        End Get
        Private Set(value As String)
            _detectedValue = value
        End Set
    End Property

    Public Property SetFactory() As String
        Get
            Return _detectedName
        End Get
        Private Set(value As String)
            _detectedName = value
        End Set
    End Property

#End Region

#Region "Private Function"

    Public Property ExcludeFactory() As String
        Get
            Return _detectedExtra
        End Get
        Private Set(value As String)
            _detectedExtra = value
        End Set
    End Property

    Public Property PrepareFactory() As RegistryClasses
        Get
            Return _detectedRegistry
        End Get
        Private Set(value As RegistryClasses)
            _detectedRegistry = value
        End Set
    End Property

#End Region

#Region "Form Functions"

    ''' <summary>
    ''' Chooses the label colour from the background brightness. A brightness of 0.7 gives black
    ''' text; 0.5 gives white text, and the progress bar is also tinted white.
    ''' </summary>
    Private Sub frmSnapshot_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            Me.Icon = My.Resources.smarty3d
            Dim ColorBrighness As Double = Me.BackColor.GetBrightness()
            Dim ForeColor As Color = If(ColorBrighness >= 0.6, Color.Black, Color.White)
            labelProgress.ForeColor = ForeColor
            lblAction.ForeColor = ForeColor
            If ForeColor = Color.White Then
                ProgressBar.ProgressColor = ForeColor
            End If
            LoadLanguage()
            m_MerchantThread = New Classes.ServerAnnotationClass
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#Region "Make Snapshot"

    ''' <summary>
    ''' Runs on the first worker's thread. The snapshot must be taken before monitoring starts.
    ''' Exceptions are handled here, so they never reach the worker's completion arguments.
    ''' </summary>
    Private Sub MakePreSnapshot()

        Try
            m_MerchantThread.MakeSnapshot1()
            m_MerchantThread.StartMonitor()
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub MakeAfterSnapshot()
        Try
            m_MerchantThread.MakeSnapshot2()

        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub Compare()

        Try
            m_MerchantThread.CompareShots()
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#Region "Form Events"

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click


        Try
            If _firstWorker Is Nothing Then

                ProgressBar.Visible = True
                ' Only this phase sets IsRunning directly. The VisibleChanged handler also keeps
                ' it matched to Visible.
                ProgressBar.IsRunning = True
                _startTime = Now
                lblAction.Text = My.Resources.Resources.Please_wait_Creating_pre_insta
                btnOK.Enabled = False
                tmrSnapshot.Start()
                _firstWorker = New System.ComponentModel.BackgroundWorker
                _firstWorker.WorkerSupportsCancellation = True
                AddHandler _firstWorker.DoWork, AddressOf FirstSnapshotWorkerDoWork
                AddHandler _firstWorker.RunWorkerCompleted, AddressOf FirstSnapshotDoWorkCompleted
                ' DoWork runs on a pool thread. RunWorkerCompleted is raised back on the UI thread
                ' because the worker was started from it.
                _firstWorker.RunWorkerAsync()

            ElseIf _secondWorker Is Nothing Then
                _startTime = Now
                ProgressBar.Visible = True
                lblAction.Text = My.Resources.Resources.Please_wait_Creating_post_inst
                btnOK.Enabled = False
                tmrSnapshot.Start()
                _secondWorker = New System.ComponentModel.BackgroundWorker
                _secondWorker.WorkerSupportsCancellation = True
                AddHandler _secondWorker.DoWork, AddressOf SecondSnapshotWorkerDoWork
                AddHandler _secondWorker.RunWorkerCompleted, AddressOf SecondSnapshotDoWorkCompleted
                _secondWorker.RunWorkerAsync()
            Else
                CloseMe()
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub FirstSnapshotWorkerDoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            Dim WorkThead As System.ComponentModel.BackgroundWorker = DirectCast(sender, System.ComponentModel.BackgroundWorker)
            ' Gives the worker thread the culture returned by VerifyCallback, so resource strings
            ' read on this thread match it.
            System.Threading.Thread.CurrentThread.CurrentUICulture = AuthenticationAnnotationManager.VerifyCallback()
            MakePreSnapshot()
            ' CancelAsync only sets a flag, so cancellation is noticed only after the snapshot
            ' call has returned.
            If WorkThead.CancellationPending Then
                e.Cancel = True
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub FirstSnapshotDoWorkCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        ' Does not check e.Cancelled. It always re-enables OK so the second phase can be started.
        tmrSnapshot.Stop()
        SetControlText(lblAction, My.Resources.Resources.Pre_install_system_snapshot_cr, Nothing)
        SetControlEnabled(btnOK, True)
        SetControlVisible(ProgressBar, False)
    End Sub

    Private Sub SecondSnapshotWorkerDoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            Dim WorkThead As System.ComponentModel.BackgroundWorker = DirectCast(sender, System.ComponentModel.BackgroundWorker)
            System.Threading.Thread.CurrentThread.CurrentUICulture = AuthenticationAnnotationManager.VerifyCallback()


            MakeAfterSnapshot()

            ' If cancellation was requested during the post snapshot, the compare step is skipped.
            If WorkThead.CancellationPending Then

                e.Cancel = True
                Exit Sub

            End If
            ' Restarts the timer's elapsed count for the compare step; the timer keeps running.
            _startTime = Now
            ' Called from the worker thread, so the label goes through SetControlText instead of
            ' being assigned directly.
            SetControlText(lblAction, My.Resources.Resources.Post_install_snapshot_created_, Nothing)

            Compare()

            If WorkThead.CancellationPending Then

                e.Cancel = True

            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub SecondSnapshotDoWorkCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            ' On cancellation the handler returns without touching the UI or the timer. CloseMe
            ' already stops the timer.
            If e.Cancelled Then
                Exit Sub
            End If

            SetControlVisible(Me.ProgressBar, False)
            SetControlVisible(btnCancel, True)
            SetControlVisible(Me.lblAction, True)


            tmrSnapshot.Stop()

            ' When PushCallback is set, the not-detected message and broken icon are shown, no
            ' results are stored, and focus moves to Cancel.
            If m_MerchantThread.PushCallback Then
                lblAction.Text = My.Resources.Resources.Application_setup_is_not_detec
                lblAction.Image = ConfigAnnotation.GetImage("broken", ReferenceUpdateType.Icon_32)

                CalcFactory = False
                btnCancel.Focus()

            Else
                tmrSnapshot.Stop()

                ' Copies the detection results out of the shared instance so they stay readable
                ' after the form closes.
                GetFactory = m_MerchantThread.MoveCallback
                SetFactory = m_MerchantThread.CompareCallback
                ExcludeFactory = m_MerchantThread.StartCallback
                PrepareFactory = m_MerchantThread.PrintCallback
                CalcFactory = True
                ' If the form was shown with ShowDialog, setting DialogResult closes it with OK.
                ' Otherwise the next OK click reaches CloseMe, because both workers now exist.
                DialogResult = DialogResult.OK

                ' The detected name is inserted into the localized message, followed by a line
                ' that contains br markup.
                lblAction.Text = String.Format(My.Resources.Resources.AlteRix_has_detecte, SetFactory) & Environment.NewLine & "<br>" & My.Resources.Resources.Click_OK_button_to_continue & "</br>"
                lblAction.Image = ConfigAnnotation.GetImage("newly_installed", ReferenceUpdateType.Icon_32)
                btnOK.Visible = True
                btnOK.Enabled = True
                btnOK.Focus()
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub tmrSnapshot_Tick(sender As System.Object, e As System.EventArgs) Handles tmrSnapshot.Tick
        Try
            ' Example: started 10:00:00, now 11:02:05, shows 01:02:05. Hours excludes whole days,
            ' so runs past 24 hours wrap around.
            Dim d As TimeSpan = Now - _startTime
            Dim Message As String = String.Format(", {3}: {0:00}:{1:00}:{2:00}", d.Hours, d.Minutes, d.Seconds, _timeElapsedText)
            ' Shows the running count from SetupCallback before the elapsed time.
            labelProgress.Text = _processedKeysText & ": " & m_MerchantThread.SetupCallback.ToString & Message
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            ' The file at SearchCallback is deleted only after a successful detection. The flag is
            ' cleared first, so callers see no result. Finally closes the form even if deletion
            ' throws.
            If CalcFactory = True Then
                If CollectionThread.PathExists(m_MerchantThread.SearchCallback) Then
                    CalcFactory = False
                    CollectionThread.RemoveFile(m_MerchantThread.SearchCallback, Nothing)
                End If
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        Finally
            CloseMe()
        End Try
    End Sub

    ''' <summary>
    ''' Only requests cancellation, so a busy worker finishes its current snapshot or compare call
    ''' first. The timer is stopped and TerminateOperation is called before the form closes.
    ''' </summary>
    Public Sub CloseMe()
        If Not _firstWorker Is Nothing Then
            If _firstWorker.IsBusy Then
                _firstWorker.CancelAsync()
            End If
        End If
        If Not _secondWorker Is Nothing Then
            If _secondWorker.IsBusy Then
                _secondWorker.CancelAsync()
            End If
        End If
        tmrSnapshot.Stop()
        m_MerchantThread.TerminateOperation()
        CloseForm(Me, False)
    End Sub

#End Region

    ''' <summary>
    ''' Must run before the timer first ticks, because the tick text uses the two strings stored
    ''' here.
    ''' </summary>
    Private Sub LoadLanguage()

        Try
            Me.Text = Application.ProductName
            lblAction.Text = My.Resources.Resources.Welcome_to_Smarty_Snapshot_Cli
            _timeElapsedText = My.Resources.Resources.Time_elapsed
            _processedKeysText = My.Resources.Resources.Processed_keys
            btnCancel.Text = My.Resources.Resources.Cancel
            btnOK.Text = My.Resources.Resources.OK
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Ties the animation and progress label to visibility. Hiding the bar through
    ''' SetControlVisible therefore also stops its animation and hides the label.
    ''' </summary>
    Private Sub ProgressBar_VisibleChanged(sender As Object, e As EventArgs) Handles ProgressBar.VisibleChanged
        ProgressBar.IsRunning = ProgressBar.Visible
        labelProgress.Visible = ProgressBar.Visible
    End Sub


End Class
End Namespace
