' A modal-style dialog that records a system snapshot before and after a software installation,
' using one OK button that is pressed repeatedly. The first press starts a BackgroundWorker for
' the pre-install capture and the second press starts a second worker for the post-install
' capture. A third press resets the form. While a worker runs, a timer shows the provider's key
' count and the elapsed time. When the post-install phase succeeds, its results are copied into
' read-only properties and DialogResult is set to OK. Cancel can hand the detected application to
' a cancel routine before resetting.
Imports System.ComponentModel

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Class COCDFIIBCCFGMOLABINNEENFPDMEHCDANNLP

    ''' <summary>
    ''' Set when each phase starts and set again inside the post-install worker; the timer tick
    ''' computes elapsed time from it, so it is written on the worker thread and read on the UI
    ''' thread.
    ''' </summary>
    Private _startTime As Date
    ''' <summary>
    ''' Becomes True only when the post-install phase finds an application; btnCancel_Click uses it
    ''' as the gate for launching the cancel routine and then clears it.
    ''' </summary>
    Private _isCanceled As Boolean
    ''' <summary>
    ''' Stays Nothing until the first OK click; once it is non-null, the next OK click moves on to
    ''' the post-install branch.
    ''' </summary>
    Private _backgroundWorkerPreinstallSnapshot As System.ComponentModel.BackgroundWorker
    Private _backgroundWorkerPostinstallSnapshot As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Created at the end of Load, so it is Nothing if Load fails before that point or if these
    ''' members are used before Load runs.
    ''' </summary>
    Public SnapshotProvider As SnapshotManager
    Public Property IsCanceled() As Boolean
        Get
            Return _isCanceled
        End Get
        Private Set(ByVal value As Boolean)
            _isCanceled = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as an empty string and is only replaced when the post-install phase succeeds.
    ''' </summary>
    Private _applicationsInstalled As String = ""
    Public Property ApplicationsInstalled() As String
        Get
            Return _applicationsInstalled
        End Get
        Private Set(ByVal value As String)
            _applicationsInstalled = value
        End Set
    End Property
    Private _applicationInstalled As String = ""
    Public Property ApplicationInstalled() As String
        Get
            Return _applicationInstalled
        End Get
        Private Set(ByVal value As String)
            _applicationInstalled = value
        End Set
    End Property
    ''' <summary>
    ''' Filled from resources by setCustomStrings during Load and read by every timer tick.
    ''' </summary>
    Private _timeElapsedText As String = ""
    Private _processedKeysText As String = ""

    ''' <summary>
    ''' Initializes a new instance of the <see cref="COCDFIIBCCFGMOLABINNEENFPDMEHCDANNLP"/> class.
    ''' </summary>
    Public Sub New()
        ' The base constructor runs first, then the designer builds the controls before the
        ' caption is set.
        MyBase.New()

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = Application.ProductName

    End Sub

    Public Property KeysCount() As String
        Get
            Return _keysCount
        End Get
        Private Set(ByVal value As String)
            _keysCount = value
        End Set
    End Property
    ''' <summary>
    ''' Has no initializer, so it stays Nothing until a successful post-install phase, unlike the
    ''' two string properties above.
    ''' </summary>
    Private _keysCount As String

    Public Property RegistryClasses() As AlteRix.RegistryClasses
        Get
            Return _registryClasses
        End Get
        Private Set(ByVal value As AlteRix.RegistryClasses)
            _registryClasses = value
        End Set
    End Property
    Private _registryClasses As AlteRix.RegistryClasses


    ''' <summary>
    ''' Chooses a label color from the back color's brightness. For example, 0.4 is below 0.6, which
    ''' gives white labels and a white progress color. A value of 0.8 gives black labels and leaves
    ''' the progress color at its designer value.
    ''' </summary>
    Private Sub frmSnapshot_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            'set form icon
            Me.Icon = My.Resources.smarty3d

            'set main form custom controls' style 
            'and labels text's according to this parent form's background style
            Dim labels_custom_color As Color = If(Me.BackColor.GetBrightness < 0.6, Color.White, Color.Black)
            Me.labelProgress.ForeColor = labels_custom_color
            Me.lblAction.ForeColor = labels_custom_color
            If labels_custom_color = Color.White Then
                Me.ProgressBar.ProgressColor = labels_custom_color
            End If

            Me.setCustomStrings()

            ' Created last, so an exception in an earlier step leaves the provider unset.
            Me.SnapshotProvider = New SnapshotManager
        Catch ex As Exception
            getErrorManager().Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gets the preinstall snapshot.
    ''' </summary>
    Private Sub getPreinstallSnapshot()
        ' Runs on the pre-install worker thread; exceptions are handled here, so the worker still
        ' completes normally.
        Try
            Me.SnapshotProvider.getListOfInstalledProgramsBeforeInstallation()
            Me.SnapshotProvider.getExplorerReminatingOpenWindowTitles()
        Catch ex As Exception
            getErrorManager().Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gets the postinstall snapshot.
    ''' </summary>
    Private Sub getPostinstallSnapshot()
        Try

            Me.SnapshotProvider.getListOfInstalledProgramsAfterInstallation()
        Catch ex As Exception
            getErrorManager().Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs first in the post-install worker, before the post-install program list is taken.
    ''' </summary>
    Private Sub getOpenWindowsPostinstall()
        Try
            Me.SnapshotProvider.setPostinstallWindowTitles()
        Catch ex As Exception
            getErrorManager().Handle(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Gets the preinstall snapshot by calling private routine.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Acts as a three-step state machine keyed on which worker fields are still Nothing.
        ' Neither field is set back to Nothing, so once both exist, every later click resets the
        ' form.
        Try
            If _backgroundWorkerPreinstallSnapshot Is Nothing Then
                Me.ProgressBar.Visible = True
                Me.ProgressBar.IsRunning = True
                _startTime = Now()
                Me.lblAction.Text = My.Resources.Please_wait_Creating_pre_insta
                ' OK stays disabled while a worker runs so a click cannot start the next phase
                ' early. The completed handlers decide when it comes back.
                Me.btnOK.Enabled = False
                Me.tmrSnapshot.Start()

                _backgroundWorkerPreinstallSnapshot = New System.ComponentModel.BackgroundWorker
                ' Required because resetDialogForm calls CancelAsync, which throws when
                ' cancellation support is off.
                _backgroundWorkerPreinstallSnapshot.WorkerSupportsCancellation = True


                ' Both handlers are attached before RunWorkerAsync so neither event can be missed.
                AddHandler _backgroundWorkerPreinstallSnapshot.DoWork, AddressOf _backgroundWorkerPreinstallSnapshot_DoWork
                AddHandler _backgroundWorkerPreinstallSnapshot.RunWorkerCompleted, AddressOf _backgroundWorkerPreinstallSnapshot_RunWorkerCompleted
                _backgroundWorkerPreinstallSnapshot.RunWorkerAsync()
            ElseIf _backgroundWorkerPostinstallSnapshot Is Nothing Then
                _startTime = Now()
                ' Making the bar visible also starts its animation and shows the counter label
                ' through the VisibleChanged handler.
                Me.ProgressBar.Visible = True
                Me.lblAction.Text = My.Resources.Please_wait_Creating_post_inst
                Me.btnOK.Enabled = False
                Me.tmrSnapshot.Start()
                _backgroundWorkerPostinstallSnapshot = New System.ComponentModel.BackgroundWorker
                _backgroundWorkerPostinstallSnapshot.WorkerSupportsCancellation = True
                AddHandler _backgroundWorkerPostinstallSnapshot.DoWork, AddressOf _backgroundWorkerPostinstallSnapshot_DoWork
                AddHandler _backgroundWorkerPostinstallSnapshot.RunWorkerCompleted, AddressOf _backgroundWorkerPostinstallSnapshot_RunWorkerCompleted
                _backgroundWorkerPostinstallSnapshot.RunWorkerAsync()
            Else
                resetDialogForm()
            End If
        Catch ex As Exception
            getErrorManager().Handle(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread, so the UI culture is copied from the application to make
    ''' resource lookups match the UI. Cancellation is checked only after the capture finishes.
    ''' </summary>
    Private Sub _backgroundWorkerPreinstallSnapshot_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Try
            Dim worker As BackgroundWorker = DirectCast(sender, BackgroundWorker)
            System.Threading.Thread.CurrentThread.CurrentUICulture = getApplicationCulture()
            getPreinstallSnapshot()

            If worker.CancellationPending Then
                e.Cancel = True
            End If
        Catch ex As Exception
            getErrorManager().Handle(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Raised on the UI thread because RunWorkerAsync was called from it. It stops the timer,
    ''' restores OK and hides the progress bar.
    ''' </summary>
    Private Sub _backgroundWorkerPreinstallSnapshot_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        tmrSnapshot.Stop()

        SetTextDelegate(lblAction, My.Resources.Pre_install_system_snapshot_cr, Nothing)
        SetEnabledDelegate(Me.btnOK, True)
        SetVisibleDelegate(Me.ProgressBar, False)
    End Sub


    ''' <summary>
    ''' Has two steps with a cancellation checkpoint after each one, so a CancelAsync request skips
    ''' the second step if it arrives during the first.
    ''' </summary>
    Private Sub _backgroundWorkerPostinstallSnapshot_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Try
            Dim worker As BackgroundWorker = DirectCast(sender, BackgroundWorker)
            System.Threading.Thread.CurrentThread.CurrentUICulture = getApplicationCulture()
            getOpenWindowsPostinstall()
            If worker.CancellationPending Then
                e.Cancel = True
                Return
            End If
            ' Restarts the elapsed clock so the timer counts the second step from zero.
            _startTime = Now


            ' Uses the delegate helper because this code runs on the worker thread, not the UI
            ' thread.
            SetTextDelegate(lblAction, My.Resources.Post_install_snapshot_created_, Nothing)

            getPostinstallSnapshot()
            If worker.CancellationPending Then
                e.Cancel = True
            End If

        Catch ex As Exception
            getErrorManager().Handle(ex)
        End Try


    End Sub

    Private Sub _backgroundWorkerPostinstallSnapshot_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        Try
            ' A cancelled run leaves the form untouched; resetDialogForm, which requested the
            ' cancel, already stops the timer.
            If e.Cancelled Then
                Return
            End If

            SetVisibleDelegate(Me.ProgressBar, False)
            SetVisibleDelegate(Me.btnCancel, True)
            SetVisibleDelegate(Me.lblAction, True)

            tmrSnapshot.Stop()

            ' If no application is detected, OK stays disabled from when the phase began, so
            ' Cancel is the only button left to press.
            If Not Me.SnapshotProvider.isApplicationInstalled Then
                Me.lblAction.Text = My.Resources.Application_setup_is_not_detec
                Me.lblAction.Image = getSmartyStudioImageList.Item("broken", ImageSize.Size32)

                Me.IsCanceled = False
                Me.btnCancel.Focus()
            Else
                tmrSnapshot.Stop()
                ' The results are copied into the properties before DialogResult is set, so a
                ' caller reading them after OK sees the filled values.
                Me.ApplicationsInstalled = Me.SnapshotProvider.getApplicationsInstalled()
                Me.ApplicationInstalled = Me.SnapshotProvider.getApplicationInstalled()
                Me.KeysCount = Me.SnapshotProvider.getKeysCount()
                Me.RegistryClasses = Me.SnapshotProvider.getRegistryClassesInstalled()
                Me.IsCanceled = True
                Me.DialogResult = Windows.Forms.DialogResult.OK


                ' String.Format fills the resource's first placeholder with ApplicationInstalled,
                ' and the continue prompt is appended on a new line inside br markup.
                Me.lblAction.Text = String.Format(My.Resources.AlteRix_has_detecte, Me.ApplicationInstalled) & Environment.NewLine &
                    "<br>" & My.Resources.Click_OK_button_to_continue & "</br>"
                Me.lblAction.Image = getSmartyStudioImageList.Item("newly_installed", ImageSize.Size32)

                ' Re-enabled here; the next click finds both workers set and resets the form.
                Me.btnOK.Visible = True
                Me.btnOK.Enabled = True
                Me.btnOK.Focus()
            End If
        Catch ex As Exception
            getErrorManager().Handle(ex)
        End Try
    End Sub

    Private Sub FrmSnapshot_tmrSnapshot_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSnapshot.Tick
        Try


            Dim elapsed As System.TimeSpan
            ' Only Hours, Minutes and Seconds are shown, so Days are dropped. An elapsed time of
            ' 25 h 3 min 7 s displays as 01:03:07.
            elapsed = Now - _startTime
            Dim timeElapsed As String = String.Format(", {3}: {0:00}:{1:00}:{2:00}", elapsed.Hours, elapsed.Minutes, elapsed.Seconds,
                 Me._timeElapsedText)

            ' For example, a key count of 1500 and 65 seconds elapsed give the processed-keys
            ' text, ": 1500", then the elapsed text and ": 00:01:05".
            Me.labelProgress.Text = Me._processedKeysText & ": " & SnapshotProvider.getKeysCountLong().ToString & timeElapsed

        Catch ex As Exception
            getErrorManager().Handle(ex)
        End Try
    End Sub


    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' IsCanceled is True only after a successful detection, so this branch runs at most
            ' once per detection because it clears the flag.
            If IsCanceled AndAlso isProgramCancelable(Me.SnapshotProvider.getApplicationName) Then
                Me.IsCanceled = False
                Dim AppRemoved As String = Me.SnapshotProvider.getApplicationName
                Dim errState As System.Exception = Nothing
                LaunchProgramCancel(AppRemoved, errState)
            End If
        Catch ex As Exception
            getErrorManager().Handle(ex)
        Finally
            ' Runs whether or not the cancel routine throws, so the form is always reset.
            resetDialogForm()
        End Try

    End Sub
    ''' <summary>
    ''' CancelAsync only requests a stop; the workers honor it at their checkpoints. The worker
    ''' fields are not cleared here, so the OK button's step state is kept.
    ''' </summary>
    Public Sub resetDialogForm()
        If Not ((Me._backgroundWorkerPreinstallSnapshot Is Nothing)) Then
            If Me._backgroundWorkerPreinstallSnapshot.IsBusy Then
                Me._backgroundWorkerPreinstallSnapshot.CancelAsync()
            End If
        End If
        If Not ((Me._backgroundWorkerPostinstallSnapshot Is Nothing)) Then
            If Me._backgroundWorkerPostinstallSnapshot.IsBusy Then
                Me._backgroundWorkerPostinstallSnapshot.CancelAsync()
            End If
        End If
        tmrSnapshot.Stop()
        ' Relies on SnapshotProvider having been created in Load, because nothing here checks it
        ' for Nothing.
        Me.SnapshotProvider.clearKeyCount()
        setFormIsVisibleToTrue(Me, False)

    End Sub
    ''' <summary>
    ''' Caches the timer's two label fragments so each tick avoids a resource lookup.
    ''' </summary>
    Private Sub setCustomStrings()
        Try
            Me.Text = Application.ProductName
            Me.lblAction.Text = My.Resources.Welcome_to_Smarty_Snapshot_Cli
            Me._timeElapsedText = My.Resources.Time_elapsed
            Me._processedKeysText = My.Resources.Processed_keys
            Me.btnCancel.Text = My.Resources.Cancel
            Me.btnOK.Text = My.Resources.OK
        Catch ex As Exception
            getErrorManager().Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the bar's animation and the counter label tied to the bar's visibility, so hiding the
    ''' bar in the completed handlers also stops it and hides the counter.
    ''' </summary>
    Private Sub frmSnapshot_ProgressBar_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProgressBar.VisibleChanged
        ProgressBar.IsRunning = ProgressBar.Visible
        labelProgress.Visible = ProgressBar.Visible
    End Sub


End Class
End Namespace
