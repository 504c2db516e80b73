' A wizard-style dialog that takes a "before" and an "after" registry snapshot through a shared
' SnapshotComparer and reports the application it detects. Each OK click does the next step. Which
' step runs depends on which of the two worker fields is still Nothing: first snapshot plus
' monitoring, then second snapshot plus comparison, then close. While a worker runs, a timer shows
' the elapsed time and the comparer's processed-key count. On a detected install, the comparer's
' app key, name and registry keys are copied into read-only properties. Cancel may delete the
' snapshot file, then CloseMe cancels busy workers, stops the timer and terminates the comparer.
Imports DevComponents.DotNetBar
Imports RegistrySnapshots

Namespace SnapshotUi
    Friend Class FrmSnapshot

        ''' <summary>
        ''' The timer measures from here. It is reset when each worker starts and again before
        ''' comparison, so the shown time restarts for the compare phase.
        ''' </summary>
        Private startTime As Date
        ''' <summary>
        ''' Set only by SecondSnapshotDoWorkCompleted. While True, btnCancel_Click deletes the
        ''' snapshot file before closing.
        ''' </summary>
        Private _snapshotSuccessfull As Boolean
        Private _appKey As String = ""
        Private _appName As String = ""
        ''' <summary>
        ''' This field and the next stay Nothing until a comparison detects an install.
        ''' </summary>
        Private _appRegKey As String
        Private _appRootRegKey As AlteRix.RegistryClasses

        Public Property SnapshotSuccessfull As Boolean
            Get
                Return _snapshotSuccessfull
            End Get
            Private Set(value As Boolean)
                _snapshotSuccessfull = value
            End Set
        End Property

        Public Property AppKey As String
            Get
                Return _appKey
            End Get
            Private Set(value As String)
                _appKey = value
            End Set
        End Property

        Public Property AppName As String
            Get
                Return _appName
            End Get
            Private Set(value As String)
                _appName = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing means the step has not started. The first worker is reset to Nothing on failure
        ''' so the next OK click retries it.
        ''' </summary>
        Private firstSnapshotWorker As System.ComponentModel.BackgroundWorker
        Private secondSnapshotWorker As System.ComponentModel.BackgroundWorker
        Public Snapshotter As SnapshotComparer
        ''' <summary>
        ''' Filled by LoadLanguage and used by tmrSnapshot_Tick to build the progress line.
        ''' </summary>
        Dim timeElapsedText As String = "", processedKeysText As String = ""

        Public Property AppRegKey As String
            Get
                Return _appRegKey
            End Get
            Private Set(value As String)
                _appRegKey = value
            End Set
        End Property

        Public Property AppRootRegKey As AlteRix.RegistryClasses
            Get
                Return _appRootRegKey
            End Get
            Private Set(value As AlteRix.RegistryClasses)
                _appRootRegKey = value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
            InitializeComponent()
            Me.Text = Application.ProductName
        End Sub


        Private Sub frmSnapshot_Load(sender As Object, e As EventArgs) _
            Handles MyBase.Load

            Try
                Me.Icon = My.Resources.smarty

                ' set font color
                With Me
                    ' GetBrightness returns 0 to 1, so a dark background (e.g. black, 0) gets
                    ' white text, and a light one (e.g. white, 1) gets black.
                    Dim fontColor As Color = If(.BackColor.GetBrightness < 0.6, Color.White, Color.Black)
                    .labelProgress.ForeColor = fontColor
                    .lblAction.ForeColor = fontColor

                    ' The progress colour is changed only on dark backgrounds; otherwise the bar
                    ' keeps its own colour.
                    If fontColor = Color.White Then
                        .ProgressBar.ProgressColor = fontColor
                    End If


                End With

                LoadLanguage()

                ' Created after the language load. The timer, Cancel and CloseMe all read this
                ' field.
                Snapshotter = New SnapshotComparer

            Catch ex As Exception
                ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Unlike the two methods below, this rethrows. FirstSnapshotWorkerDoWork then logs the
        ''' error and skips setting e.Result, which the completion handler treats as failure.
        ''' </summary>
        Private Sub MakePreSnapshot()
            Try
                Snapshotter.MakeSnapshot1()
                Snapshotter.StartMonitor()
            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Errors here and in Compare are logged and not passed on, so the second worker carries on
        ''' to its next step.
        ''' </summary>
        Private Sub MakeAfterSnapshot()
            Try
                Snapshotter.MakeSnapshot2()

            Catch ex As Exception
                ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub Compare()
            Try
                Snapshotter.CompareShots()

            Catch ex As Exception
                ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub btnOK_Click(sender As Object,
                                e As EventArgs) _
            Handles btnOK.Click

            Try
                ' The worker fields act as the step counter: first click, second click, then any
                ' later click closes.
                If firstSnapshotWorker Is Nothing Then
                    ProgressBar.Visible = True
                    ProgressBar.IsRunning = True
                    startTime = Now

                    lblAction.Text = My.Resources.Please_wait_Creating_pre_insta
                    btnOK.Enabled = False
                    ' The timer starts before the worker so the progress line updates while the
                    ' snapshot runs.
                    tmrSnapshot.Start()

                    firstSnapshotWorker = New System.ComponentModel.BackgroundWorker
                    firstSnapshotWorker.WorkerSupportsCancellation = True

                    ' Handlers are attached to a new instance each time, so a retried first step
                    ' never gets duplicate handlers.
                    AddHandler firstSnapshotWorker.DoWork,
                        AddressOf FirstSnapshotWorkerDoWork

                    AddHandler firstSnapshotWorker.RunWorkerCompleted, AddressOf FirstSnapshotDoWorkCompleted

                    firstSnapshotWorker.RunWorkerAsync()

                ElseIf secondSnapshotWorker Is Nothing Then
                    ' IsRunning is not set here. Showing the bar again (it was hidden after the
                    ' first step) fires ProgressBar_VisibleChanged, which starts it.
                    startTime = Now
                    ProgressBar.Visible = True
                    lblAction.Text = My.Resources.Please_wait_Creating_post_inst
                    btnOK.Enabled = False
                    tmrSnapshot.Start()

                    secondSnapshotWorker = New System.ComponentModel.BackgroundWorker
                    secondSnapshotWorker.WorkerSupportsCancellation = True

                    AddHandler secondSnapshotWorker.DoWork,
                        AddressOf SecondSnapshotWorkerDoWork

                    AddHandler secondSnapshotWorker.RunWorkerCompleted, AddressOf SecondSnapshotDoWorkCompleted

                    secondSnapshotWorker.RunWorkerAsync()

                Else
                    CloseMe()
                End If
            Catch ex As Exception
                ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub FirstSnapshotWorkerDoWork(sender As Object,
                                              e As System.ComponentModel.DoWorkEventArgs)

            Try
                Dim bw = DirectCast(sender, System.ComponentModel.BackgroundWorker)
                ' Gives the worker thread the UI culture, so resource strings read on it match the
                ' interface language.
                Threading.Thread.CurrentThread.CurrentUICulture = AppCore.ShellHelper.CurrentUiCulture
                MakePreSnapshot()
                ' Reached only when MakePreSnapshot did not throw; a missing Result later marks
                ' the step as failed.
                e.Result = True

                ' CancelAsync only sets this flag, and it is read only after the snapshot has
                ' finished.
                If bw.CancellationPending Then
                    e.Cancel = True
                End If
            Catch ex As Exception
                ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try

        End Sub

        ''' <summary>
        ''' Runs whether the worker finished or was cancelled. It re-enables OK so the next click
        ''' can start the post-install snapshot, or start the pre-install one again if it failed.
        ''' </summary>
        Private Sub FirstSnapshotDoWorkCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
            tmrSnapshot.Stop()
            ' Not e.Cancelled is tested before e.Result because reading Result after an error or
            ' cancellation throws. OrElse and AndAlso short-circuit that read.
            If e.Error IsNot Nothing OrElse (Not e.Cancelled AndAlso e.Result Is Nothing) Then
                ' Clearing the worker makes the next OK click start the first snapshot again
                ' instead of the second.
                firstSnapshotWorker = Nothing
                AlteRix.SmartyCallbacks.SetControlText(lblAction, My.Resources.Welcome_to_Smarty_Snapshot_Cli, Nothing)
            Else
                AlteRix.SmartyCallbacks.SetControlText(lblAction, My.Resources.Pre_install_system_snapshot_cr, Nothing)
            End If
            AlteRix.SmartyCallbacks.SetControlEnabled(btnOK,
                              True)
            AlteRix.SmartyCallbacks.SetControlVisible(ProgressBar, False)
        End Sub

        Private Sub SecondSnapshotWorkerDoWork(sender As Object,
                                               e As System.ComponentModel.DoWorkEventArgs)

            Try
                Dim bw = DirectCast(sender, System.ComponentModel.BackgroundWorker)
                Threading.Thread.CurrentThread.CurrentUICulture = AppCore.ShellHelper.CurrentUiCulture
                MakeAfterSnapshot()

                ' Checked between the snapshot and the comparison, so a closing form skips
                ' Compare.
                If bw.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
                ' The timer is still running, so the elapsed display restarts from zero for the
                ' comparison.
                startTime = Now
                ' This runs on the worker thread and goes through SmartyCallbacks. The completion
                ' handler is raised on the UI thread and assigns label text directly.
                AlteRix.SmartyCallbacks.SetControlText(lblAction, My.Resources.Post_install_snapshot_created_, Nothing)

                Compare()
                If bw.CancellationPending Then
                    e.Cancel = True

                End If

            Catch ex As Exception
                ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try

        End Sub

        Private Sub SecondSnapshotDoWorkCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)

            Try
                ' A cancelled run comes from CloseMe, which is already closing the form, so the
                ' controls are left alone.
                If e.Cancelled Then Exit Sub

                AlteRix.SmartyCallbacks.SetControlVisible(ProgressBar, False)
                AlteRix.SmartyCallbacks.SetControlVisible(btnCancel, True)
                AlteRix.SmartyCallbacks.SetControlVisible(lblAction, True)


                tmrSnapshot.Stop()
                If Snapshotter.AppInstallIsNotDetected Then
                    lblAction.Text = My.Resources.Application_setup_is_not_detec
                    lblAction.Image = DisplayHelpers.DpiScaler.GetImage("broken",
                                                                   AlteRix.UI.UiImageSize.Regular_32)
                    ' OK stays disabled from the second click, so Cancel is the only way out here,
                    ' and it deletes nothing because the flag is False.
                    SnapshotSuccessfull = False
                    btnCancel.Focus()

                Else
                    tmrSnapshot.Stop()
                    AppKey = Snapshotter.SnapshotAppKey
                    AppName = Snapshotter.SnapshotAppName
                    AppRegKey = Snapshotter.SnapshotAppRegKey
                    AppRootRegKey = Snapshotter.SnapshotAppRootRegKey
                    SnapshotSuccessfull = True
                    ' Callers read DialogResult and the App* properties to get the detected
                    ' application.
                    DialogResult = DialogResult.OK

                    ' AppName fills the format placeholder of the detection message, followed by
                    ' the continue prompt on its own line.
                    lblAction.Text = String.Format(
                        My.Resources.AlteRix_has_detecte, AppName) _
                                     & Environment.NewLine & "<br>" _
                                     & My.Resources.Click_OK_button_to_continue & "</br>"

                    lblAction.Image = DisplayHelpers.DpiScaler.GetImage("newly_installed",
                                                                   AlteRix.UI.UiImageSize.Regular_32)


                    ' Both worker fields are now set, so this OK click reaches the Else branch and
                    ' calls CloseMe.
                    btnOK.Visible = True
                    btnOK.Enabled = True
                    btnOK.Focus()
                End If
            Catch ex As Exception
                ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try

        End Sub

        Private Sub tmrSnapshot_Tick(sender As Object, e As EventArgs) Handles tmrSnapshot.Tick
            Try
                ' The difference is split into hours, minutes and seconds; days are not shown. For
                ' example, 75 s gives "Processed keys: 1200, Time elapsed: 00:01:15" when 1200
                ' keys are processed.
                Dim elapsedTime As TimeSpan = Now - startTime
                Dim elapsedTimeString As String =
                        String.Format(", {3}: {0:00}:{1:00}:{2:00}",
                                      elapsedTime.Hours, elapsedTime.Minutes,
                                      elapsedTime.Seconds, timeElapsedText)
                labelProgress.Text = processedKeysText & ": " & Snapshotter.KeysProccessed.ToString _
                                     & elapsedTimeString


            Catch ex As Exception
                ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub btnCancel_Click(sender As System.Object,
                                    e As System.EventArgs) _
            Handles btnCancel.Click
            Try
                ' The file is removed only after a successful snapshot, so cancelling at the final
                ' step discards that result. The flag is cleared first, and any removal error is
                ' returned in out and not inspected.
                If SnapshotSuccessfull Then
                    If AlteRix.SmartyFiles.PathExists(Snapshotter.SnapshotFile) Then
                        SnapshotSuccessfull = False

                        Dim out As Exception = Nothing
                        AlteRix.SmartyFiles.RemoveFile(
                            Snapshotter.SnapshotFile, out)


                    End If
                End If

            Catch ex As Exception
                ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            Finally
                ' Finally closes the form even when the deletion or the check throws.
                CloseMe()
            End Try
        End Sub


        Public Sub CloseMe()
            ' CancelAsync only requests a stop; each worker sees it at its CancellationPending
            ' checks.
            If firstSnapshotWorker IsNot Nothing AndAlso firstSnapshotWorker.IsBusy Then
                firstSnapshotWorker.CancelAsync()
            End If
            If secondSnapshotWorker IsNot Nothing AndAlso secondSnapshotWorker.IsBusy Then
                secondSnapshotWorker.CancelAsync()
            End If

            tmrSnapshot.Stop()
            ' Called whether or not a worker was busy, including when no snapshot was ever
            ' started.
            Snapshotter.TerminateOperation()
            AppCore.ShellHelper.CloseForm(Me, False)

        End Sub

        Private Sub LoadLanguage()
            Try
                Me.Text = Application.ProductName
                lblAction.Text = My.Resources.Welcome_to_Smarty_Snapshot_Cli
                timeElapsedText = My.Resources.Time_elapsed
                processedKeysText = My.Resources.Processed_keys

                btnCancel.Text = My.Resources.Cancel
                btnOK.Text = My.Resources.OK
            Catch ex As Exception
                ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub ProgressBar_VisibleChanged(sender As Object,
                                               e As EventArgs) _
            Handles ProgressBar.VisibleChanged

            ' The bar's animation and the progress label follow the bar's visibility, which is how
            ' the second step starts the animation.
            ProgressBar.IsRunning = ProgressBar.Visible
            labelProgress.Visible = ProgressBar.Visible
        End Sub
    End Class
End Namespace
