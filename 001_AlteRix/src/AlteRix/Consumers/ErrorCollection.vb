' A two-step dialog that takes a system snapshot before and after a setup runs, compares the two,
' and reports whether an installation was detected. btnOK_Click drives the sequence: the first
' click starts a BackgroundWorker for the pre-install snapshot, the second click starts another
' for the post-install snapshot and the comparison, and a later click closes the form. While a
' worker runs, a timer shows the elapsed time and a count taken from m_Snapshot. After a
' successful comparison, the results are copied into properties whose setters are private, and
' DialogResult is set to OK. Exceptions are passed to AlgoSingletonProducer.Handle instead of
' being rethrown.
Namespace AlteRix.Consumers
Friend Class ErrorCollection

    ''' <summary>
    ''' These fields double as step markers: btnOK_Click checks which one is still Nothing to pick
    ''' the next step, and neither is ever reset, so each worker runs at most once per form
    ''' instance.
    ''' </summary>
    Private m_First As System.ComponentModel.BackgroundWorker
    Private m_Second As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' This is the base time for the elapsed display; it is also reset when the second snapshot
    ''' starts and again after it finishes.
    ''' </summary>
    Private m_FirstSnapshotCreated As Date

    ''' <summary>
    ''' It is created in the Load handler; CloseMe and the timer tick dereference it.
    ''' </summary>
    Public m_Snapshot As AlteRix.Properties.VisitorWrapperProperty

    ''' <summary>
    ''' It is set on the first worker's thread and read in FirstSnapshotDoWorkCompleted, where it
    ''' closes the form instead of offering the second step.
    ''' </summary>
    Private m_PreSnapshotFailed As Boolean

    Public Sub New()

        RequestSingletonConsumer.SetPublisher()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = Application.ProductName
    End Sub

#Region " Properties "

    Private m_Success As Boolean
    ''' <summary>
    ''' This becomes True only when the comparison finishes with CallRecord False; btnCancel_Click
    ''' can clear it again.
    ''' </summary>
    Public Property HasInstalled() As Boolean
        Get
            Return m_Success
        End Get
        Private Set(value As Boolean)
            m_Success = value
        End Set
    End Property

    Private m_InstallLocation As String = ""
    Public Property InstallLocation() As String
        Get
            Return m_InstallLocation
        End Get
        Private Set(value As String)
            m_InstallLocation = value
        End Set
    End Property

    Private m_DisplayName As String = ""
    Public Property DisplayName() As String
        Get
            Return m_DisplayName
        End Get
        Private Set(value As String)
            m_DisplayName = value
        End Set
    End Property

    ''' <summary>
    ''' These are localized prefixes filled by LoadLanguage and joined into labelProgress by the
    ''' timer tick.
    ''' </summary>
    Private m_ProgresstimeElapsed As String = ""

    Private m_ProgressKeysProcessed As String = ""

    Private m_DisplayVersion As String
    Public Property DisplayVersion() As String
        Get
            Return m_DisplayVersion
        End Get
        Private Set(value As String)
            m_DisplayVersion = value
        End Set
    End Property

    Private m_Reg_SnapshotEntries As RegistryClasses
    Public Property Reg_SnapshotEntries As RegistryClasses
        Get
            Return m_Reg_SnapshotEntries
        End Get
        Private Set(value As RegistryClasses)
            m_Reg_SnapshotEntries = value
        End Set
    End Property


#End Region

#Region " Form Events "

    Private Sub frmSnapshot_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            Me.Icon = My.Resources.smarty3d

            ' Assign a contrast color
            Dim BackColorIsNotWhite = Me.BackColor.GetBrightness() < 0.6
            Dim labelColor = If(BackColorIsNotWhite, Color.White, Color.Black)

            labelProgress.ForeColor = labelColor
            lblAction.ForeColor = labelColor

            ' The progress colour is changed only on dark backgrounds; otherwise it keeps its
            ' designer value.
            If labelColor = Color.White Then ProgressBar.ProgressColor = labelColor

            ' Localization
            LoadLanguage()

            m_Snapshot = New AlteRix.Properties.VisitorWrapperProperty
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' MakeSnapshot1 runs before StartMonitor. A failure sets m_PreSnapshotFailed so that the
    ''' completion handler closes the dialog.
    ''' </summary>
    Private Sub MakePreSnapshot()
        Try
            m_Snapshot.MakeSnapshot1()
            m_Snapshot.StartMonitor()
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            m_PreSnapshotFailed = True
        End Try
    End Sub

    ''' <summary>
    ''' Unlike MakePreSnapshot, a failure here sets no flag, so SecondSnapshotDoWorkCompleted still
    ''' reads the results.
    ''' </summary>
    Private Sub MakeAfterSnapshot()
        Try
            m_Snapshot.MakeSnapshot2()
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub Compare()
        Try
            m_Snapshot.CompareShots()
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Try

            If m_First Is Nothing Then
                ' Setting Visible also raises ProgressBar_VisibleChanged, which syncs IsRunning
                ' and shows labelProgress.
                ProgressBar.Visible = True
                ProgressBar.IsRunning = True

                m_FirstSnapshotCreated = Now
                lblAction.Text = My.Resources.Please_wait_Creating_pre_insta
                btnOK.Enabled = False
                ' The timer starts right after m_FirstSnapshotCreated is set, so the display
                ' counts from zero.
                tmrSnapshot.Start()

                m_First = New System.ComponentModel.BackgroundWorker
                m_First.WorkerSupportsCancellation = True
                ' Both handlers are attached before RunWorkerAsync, so the completion event cannot
                ' be missed.
                AddHandler m_First.DoWork, AddressOf FirstSnapshotWorkerDoWork
                AddHandler m_First.RunWorkerCompleted, AddressOf FirstSnapshotDoWorkCompleted
                m_First.RunWorkerAsync()
            ElseIf m_Second Is Nothing Then
                m_FirstSnapshotCreated = Now
                ProgressBar.Visible = True
                lblAction.Text = My.Resources.Please_wait_Creating_post_inst
                btnOK.Enabled = False
                tmrSnapshot.Start()

                m_Second = New System.ComponentModel.BackgroundWorker
                m_Second.WorkerSupportsCancellation = True
                AddHandler m_Second.DoWork, AddressOf SecondSnapshotWorkerDoWork
                AddHandler m_Second.RunWorkerCompleted, AddressOf SecondSnapshotDoWorkCompleted
                m_Second.RunWorkerAsync()
            Else
                CloseMe()
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub FirstSnapshotWorkerDoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)

        Try

            Dim w As System.ComponentModel.BackgroundWorker = DirectCast(sender, System.ComponentModel.BackgroundWorker)

            ' This gives the worker thread the UI culture from AwakeRecord, so resource strings
            ' read on this thread follow that culture.
            Threading.Thread.CurrentThread.CurrentUICulture = Common.MethodSerializer.AwakeRecord
            MakePreSnapshot()

            ' Cancellation is checked only after MakePreSnapshot returns; CancelAsync from CloseMe
            ' cannot interrupt the snapshot call itself.
            If w.CancellationPending Then
                e.Cancel = True
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    Private Sub FirstSnapshotDoWorkCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)

        tmrSnapshot.Stop()
        ' e.Cancelled is not read here; only m_PreSnapshotFailed decides between closing and
        ' re-enabling btnOK for the second step.
        If m_PreSnapshotFailed Then
            CloseMe()
            Exit Sub
        End If
        Common.ProductItem.SetControlText(lblAction, My.Resources.Pre_install_system_snapshot_cr, Nothing)
        ' Re-enabling btnOK is what lets the user reach the second branch of btnOK_Click.
        Common.ProductItem.SetControlEnabled(btnOK, True)
        Common.ProductItem.SetControlVisible(ProgressBar, False)

    End Sub

    ''' <summary>
    ''' This runs off the UI thread, so lblAction is updated through SetControlText. The two
    ''' cancellation checks surround Compare, so a CloseMe during MakeSnapshot2 skips the
    ''' comparison.
    ''' </summary>
    Private Sub SecondSnapshotWorkerDoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)

        Try

            Dim w As System.ComponentModel.BackgroundWorker = DirectCast(sender, System.ComponentModel.BackgroundWorker)

            Threading.Thread.CurrentThread.CurrentUICulture = Common.MethodSerializer.AwakeRecord
            MakeAfterSnapshot()

            If w.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If

            ' This restarts the elapsed display so it measures the comparison alone.
            m_FirstSnapshotCreated = Now

            Common.ProductItem.SetControlText(lblAction, My.Resources.Post_install_snapshot_created_, Nothing)

            Compare()

            If w.CancellationPending Then
                e.Cancel = True
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    Private Sub SecondSnapshotDoWorkCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)

        Try

            ' A cancelled run leaves the form untouched, because CloseMe already performs the
            ' shutdown.
            If e.Cancelled Then Exit Sub

            Common.ProductItem.SetControlVisible(ProgressBar, False)
            Common.ProductItem.SetControlVisible(btnCancel, True)
            Common.ProductItem.SetControlVisible(lblAction, True)

            tmrSnapshot.Stop()

            ' When CallRecord is True, no setup is reported and focus goes to Cancel. Otherwise
            ' the CalcRecord, ViewRecord, InvokeRecord and WriteRecord values are copied into the
            ' public properties.
            If m_Snapshot.CallRecord Then
                lblAction.Text = My.Resources.Application_setup_is_not_detec
                lblAction.Image = Serialization.ThreadDeSerializer.GetImage("broken")
                HasInstalled = False
                btnCancel.Focus()
            Else
                tmrSnapshot.Stop()

                InstallLocation = m_Snapshot.CalcRecord
                DisplayName = m_Snapshot.ViewRecord
                DisplayVersion = m_Snapshot.InvokeRecord
                Reg_SnapshotEntries = m_Snapshot.WriteRecord
                HasInstalled = True

                ' A caller can test for OK before reading the copied properties. Because both
                ' workers now exist, the next btnOK click reaches CloseMe.
                Me.DialogResult = DialogResult.OK
                lblAction.Text = String.Format(My.Resources.AlteRix_has_detecte, Me.DisplayName) & Environment.NewLine & "<br>" & My.Resources.Click_OK_button_to_continue & "</br>"
                lblAction.Image = Serialization.ThreadDeSerializer.GetImage("newly_installed")
                btnOK.Visible = True
                btnOK.Enabled = True
                btnOK.Focus()

            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    Private Sub tmrSnapshot_Tick(sender As Object, e As EventArgs) Handles tmrSnapshot.Tick
        Try
            Dim m_InstallDuration As TimeSpan
            ' For example, 65 seconds gives Hours 0, Minutes 1 and Seconds 5, which formats as
            ' "00:01:05" after the elapsed label; the keys label and AddRecord come first.
            m_InstallDuration = Now - m_FirstSnapshotCreated

            Dim newText As String
            newText = String.Format(", {3}: {0:00}:{1:00}:{2:00}", m_InstallDuration.Hours, m_InstallDuration.Minutes _
,          m_InstallDuration.Seconds, m_ProgresstimeElapsed)

            labelProgress.Text = m_ProgressKeysProcessed & ": " & m_Snapshot.AddRecord.ToString & newText
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try

            ' The SortRecord file is removed, and HasInstalled cleared, only after a successful
            ' detection and only if the path exists. The Finally block closes the form in every
            ' case.
            If HasInstalled AndAlso ListenerSingletonConsumer.PathExists(m_Snapshot.SortRecord) Then
                HasInstalled = False
                ListenerSingletonConsumer.RemoveFile(m_Snapshot.SortRecord, Nothing)
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            CloseMe()
        End Try
    End Sub

    ''' <summary>
    ''' Workers are cancelled cooperatively, since they check the flag only between steps. The
    ''' method then stops the timer, calls TerminateOperation and closes the form through CloseForm.
    ''' </summary>
    Public Sub CloseMe()
        If m_First IsNot Nothing AndAlso m_First.IsBusy Then
            m_First.CancelAsync()
        End If

        If m_Second IsNot Nothing AndAlso m_Second.IsBusy Then
            m_Second.CancelAsync()
        End If

        tmrSnapshot.Stop()
        m_Snapshot.TerminateOperation()
        Common.MethodSerializer.CloseForm(Me, False)
    End Sub

#End Region

#Region " System "

    Private Sub LoadLanguage()
        Try
            ' This repeats the title set in the constructor and caches the two progress prefixes
            ' used by the timer.
            Me.Text = Application.ProductName

            lblAction.Text = My.Resources.Welcome_to_Smarty_Snapshot_Cli

            m_ProgresstimeElapsed = My.Resources.Time_elapsed
            m_ProgressKeysProcessed = My.Resources.Processed_keys
            btnCancel.Text = My.Resources.Cancel
            btnOK.Text = My.Resources.OK
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ProgressBar_VisibleChanged(sender As Object, e As EventArgs) Handles ProgressBar.VisibleChanged
        ' This ties the animation and labelProgress to the bar's visibility, so hiding the bar
        ' through SetControlVisible also hides the progress text.
        ProgressBar.IsRunning = ProgressBar.Visible
        labelProgress.Visible = ProgressBar.Visible
    End Sub

#End Region

End Class
End Namespace
