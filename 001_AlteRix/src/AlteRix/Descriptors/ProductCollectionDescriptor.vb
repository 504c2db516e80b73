' Runs the clean-up of an analysed application's leftovers in a dialog and reports its progress,
' results and final status. When the form is shown, it starts a 10 ms UI timer that polls the
' AlgoWrapperProperty for the current item and percentage. It registers AfterResultCleanup and
' CleanupFinished as callbacks and starts a BackgroundWorker that may create a restore point
' before calling Cleanup. Per-item results go into the log tree, and CleanupFinished turns the
' Cancel button into Close, picks the final colour and title, and may auto-close in unattended
' mode. Two flags record the outcome (_ParameterMethod for a finished run, _InitializerMethod for
' a cancelled one) and decide whether Close exits or first asks to stop.
Imports System.ComponentModel
Imports System.Threading
Imports System.Reflection
Imports System.Timers
Imports Sentry
Imports System.Runtime.InteropServices
Imports DevComponents.AdvTree
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix.Consumers
Imports AlteRix.Producers
Imports AlteRix.Serialization
Imports AlteRix.Strategies
Imports AlteRix.Common
Imports AlteRix.Properties
Namespace AlteRix.Descriptors
Friend Class ProductCollectionDescriptor
    ''' <summary>
    ''' Starts as the createRestorePoint argument; it is cleared when the user chooses to continue
    ''' after a failed restore point, so the restarted worker skips that step.
    ''' </summary>
    Private customerMethod As Boolean
    Private ReadOnly paramMethod As Boolean = False
    Private ReadOnly _PolicyMethod As SmartyApp

    Private ReadOnly systemMethod As SmartyResults
    ''' <summary>
    ''' Log file path taken from ResetSingleton when clean-up ends, and opened by the log link.
    ''' </summary>
    Private m_ValueMethod As String = String.Empty
    Private _ParserMethod As AlteRix.Properties.AlgoWrapperProperty
    ''' <summary>
    ''' Set in CleanupFinished for every non-cancelled run; it lets Close exit directly, shows the
    ''' log link and enables the resize-driven restart notice.
    ''' </summary>
    Private _ParameterMethod As Boolean = False
    ''' <summary>
    ''' Last item text shown in labelCurrentItem, so the timer only rewrites the label when the text
    ''' changes.
    ''' </summary>
    Private m_RulesMethod As String = String.Empty
    Private m_RoleMethod As System.Timers.Timer
    ''' <summary>
    ''' One-shot 300 ms timer that is restarted on every width change, so the restart notice is
    ''' re-shown only once resizing pauses.
    ''' </summary>
    Private ReadOnly _RequestMethod As New System.Timers.Timer(300)
    Private ReadOnly dicMethod As Boolean
    ''' <summary>
    ''' Set only when clean-up ends as cancelled; like _ParameterMethod, it makes the Close button
    ''' close instead of asking to stop.
    ''' </summary>
    Private _InitializerMethod As Boolean
    ''' <summary>
    ''' Width seen on the previous SizeChanged, starting at 0, so only width changes restart the
    ''' resize timer.
    ''' </summary>
    Private setterMethod As Integer = 0
    Private m_StatusMethod As BackgroundWorker = Nothing

#Region "CleanUp logic"
    ''' <summary>
    ''' Parameterless constructor kept for the designer; the public one below supplies the
    ''' application, the analysis results and the two mode flags.
    ''' </summary>
    Private Sub New()
        MyBase.New()

        'This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Only stores its arguments; the clean-up object and the worker are created later in the Shown
    ''' handler, after the window is visible.
    ''' </summary>
    Public Sub New(app As SmartyApp, analyzeResults As SmartyResults, unttended As Boolean, createRestorePoint As Boolean)
        MyBase.New()

        'This call is required by the designer.
        InitializeComponent()
        customerMethod = createRestorePoint
        dicMethod = unttended
        _PolicyMethod = app
        ' Load replaces this caption with the title from ViewSpecification.Info.
        Text = Application.ProductName
        systemMethod = analyzeResults
    End Sub

    ''' <summary>
    ''' Used both by FormClosing and when the user confirms stopping. It requests cancellation of
    ''' the worker only while it is busy, and calls StopCleanUp on the clean-up object only when its
    ''' StopSingleton returns True.
    ''' </summary>
    Private Sub StopCleanUp()
        If Not (m_StatusMethod Is Nothing) AndAlso m_StatusMethod.IsBusy Then m_StatusMethod.CancelAsync()
        If Not (_ParserMethod Is Nothing) AndAlso _ParserMethod.StopSingleton() Then
            _ParserMethod.StopCleanUp()
        End If
    End Sub

    ''' <summary>  When user decides to cancel clean up process and closes dialog window - stop the actual clean up process.</summary>    
    Private Sub DialogFormClosed(sender As Object, e As FormClosedEventArgs) Handles MyClass.FormClosed
        ' Wired to this form's FormClosed and passed as the close callback of the
        ' stop-confirmation dialog shown in panelStop, so sender is whichever of the two forms
        ' closed.
        Try
            ' Once clean-up has finished, closing needs no stop handling.
            If _ParameterMethod Then Return
            If panelStop.Visible Then
                panelStop.Visible = False
                ' Closes any prompt still hosted in the panel so it does not outlive the request.
                panelStop.Controls.OfType(Of Form).ToList().ForEach(Sub(f) f.Close())
            End If
            If DirectCast(sender, Form).DialogResult = DialogResult.Yes Then
                ItemPanel1.Hide()
                labelTitle.Text = My.Resources.Please_wait
                labelCurrentItem.Hide()
                StopCleanUp()
                ' The button stays disabled until the worker is no longer busy.
                buttonClose.Enabled = m_StatusMethod.IsBusy = False
            Else
                buttonClose.Enabled = True
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub CloseMe()
        ' Callbacks may arrive from the worker thread, so the call is re-posted to the UI thread
        ' before the form is touched.
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(Sub() CloseMe()))
            Return
        End If
        StateItemStrategy.SetState(TaskbarProgressBarState.NoProgress)

        ' A finished or cancelled run closes with DialogResult.OK; otherwise the form closes with
        ' whatever result is already set.
        If _ParameterMethod OrElse _InitializerMethod Then
            DialogResult = DialogResult.OK
        End If
        Close()
    End Sub

    ''' <summary> Handles clicks on Cancel or Close button. If clean up is completed - close dialog with OK status, otherwise show user dialog for stopping clean up process. </summary>    
    Private Sub CmdCloseClick(eventSender As Object, eventArgs As EventArgs) Handles buttonClose.Click
        Try
            ' While clean-up is still running, the button does not close the form: it is disabled
            ' and a Yes/No prompt is hosted in panelStop, and DialogFormClosed handles the answer.
            If Not _ParameterMethod AndAlso Not _InitializerMethod Then
                buttonClose.Enabled = False
                panelStop.BringToFront()
                GlobalCollectionDescriptor.ShowFormInsidePanel(New ValWrapperProperty(TrackingMergeState.Exclamation,
                                                   My.Resources.Would_you_like_to_stop_the_cle, ThreadWrapper.YesNoButton, False, Nothing), panelStop, AddressOf DialogFormClosed)
            Else
                CloseMe()
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#Region "Form events"

#Region "Initialization"

    ''' <summary>
    ''' Stops and disposes the polling timer, then passes the two callbacks that Shown gave to
    ''' FindMethod and CheckMethod to SortMethod and AddMethod before disposing the clean-up object.
    ''' </summary>
    Private Sub FrmCleanUpFormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If Not m_RoleMethod Is Nothing Then
            m_RoleMethod.Stop()
            m_RoleMethod.Dispose()
        End If
        _ParserMethod.SortMethod(AddressOf AfterResultCleanup)
        _ParserMethod.AddMethod(AddressOf CleanupFinished)
        _ParserMethod.Dispose()
    End Sub

    Private Sub FrmCleanUpFormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        StopCleanUp()
    End Sub

    ''' <summary>  Some of complex initialization are done in Load event instead of constructor to make GUI appear faster </summary>    
    Private Sub FrmCleanUpLoad(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Try
            logTree.Nodes.Clear()
            logTree.NodeStyle.BackColor = BackColor
            logTree.NodeStyle.BackColor2 = BackColor
            ' The 630×40 tile size is scaled for the current DPI, for example doubled at 200%
            ' scaling.
            logTree.TileSize = ScaleSizeToCurrentDpi(New Size(630, 40))
            Icon = My.Resources.smarty3d
            Text = AlteRix.Common.Status.ViewSpecification.Info.Title

            ' Picks text that contrasts with the background: a brightness of 0.3 gives white
            ' labels, and 0.8 gives black.
            Dim lblColor = If(BackColor.GetBrightness() < 0.6, Color.White, Color.Black)

            lblApplicationTitle.Text = _PolicyMethod.Name
            lblApplicationTitle.ForeColor = lblColor

            labelTitle.ForeColor = lblColor
            SwitchDetails.TextColor = lblColor
            linkLogFileOpen.ForeColor = lblColor

            ShowAppIcon(_PolicyMethod.Icon32)
            WrapperWrapperDeSerializer.SetButtonColorTable(buttonClose)
            LoadLanguage()
            CircularProgress.IsRunning = True
            ' Restores the saved "Show details" choice, which SwitchDetails_Click persists each
            ' time the switch is clicked.
            SwitchDetails.Value = MappingItemStrategy.ToBool(ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "ShowCleanupDetails"))
            ScaleSwitchSize(SwitchDetails)
            SwitchDetails.ButtonHeight = ScaleIntToCurrentDpi(28)
            SwitchDetails.ButtonWidth = ScaleIntToCurrentDpi(64)
            SwitchDetails.SwitchWidth = ScaleIntToCurrentDpi(28)
            ' One-shot and synchronised with the form, so OnResizeTimerEvent runs once on the UI
            ' thread after each pause in resizing.
            _RequestMethod.AutoReset = False
            _RequestMethod.SynchronizingObject = Me
            AddHandler _RequestMethod.Elapsed, AddressOf OnResizeTimerEvent
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ShowAppIcon(appImage As Image)
        Try
            If appImage Is Nothing Then
                ' Falls back to the generic 32-pixel "apps" image when the application has no icon
                ' of its own.
                picLogo.Image = GetImage("apps", OLECMDEXECOPT.Size32)
            Else
                picLogo.Image = appImage
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Safe to call from any thread: it re-posts itself to the UI thread. For example, 42 shows
    ''' "42%", and the colour changes only when one is passed, as CleanupFinished does at 100.
    ''' </summary>
    Private Sub ShowPercents(percents As Integer, Optional textColor As Color? = Nothing)
        If InvokeRequired Then
            BeginInvoke(Sub() ShowPercents(percents, textColor))
            Return
        End If
        labelPercents.Text = percents.ToString() & "%"
        If textColor.HasValue Then
            labelPercents.ForeColor = textColor.Value
        End If
    End Sub

    ''' <summary>  Every 10 ms updates shown log file path and percents of completeon. </summary>    
    Private Sub OnTimerEvent(sender As Object, e As ElapsedEventArgs)
        Try
            ' The timer starts in Shown just before the clean-up object is created, so early ticks
            ' can find it missing.
            If _ParserMethod Is Nothing Then Return
            ' CustomizeSingleton is called once to compare and once to store; the label is only
            ' updated when its text differs from the last value.
            If Not m_RulesMethod = _ParserMethod.CustomizeSingleton() Then
                m_RulesMethod = _ParserMethod.CustomizeSingleton()
                labelCurrentItem.Text = m_RulesMethod
            End If

            ' Percentages from TestSingleton are shown only after an item text has appeared.
            If Not m_RulesMethod = String.Empty Then
                ShowPercents(_ParserMethod.TestSingleton())
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>Translates form features.</summary>
    Private Sub LoadLanguage()
        Try
            buttonClose.Text = My.Resources.Cancel
            labelTitle.Text = My.Resources.Please_wait_Smarty_Clean_up_in
            linkLogFileOpen.Text = My.Resources.Open_Log_File
            SwitchDetails.OnText = My.Resources.Yes
            SwitchDetails.OffText = My.Resources.No
            ' The leading spaces separate the caption text from the switch graphic.
            SwitchDetails.Text = "   " & My.Resources.Show_Details

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

    Private Sub FrmCleanUpShown(sender As Object, e As EventArgs) Handles Me.Shown
        StateItemStrategy.SetState(TaskbarProgressBarState.Indeterminate)
        CircularProgress.Visible = True
        ' Auto-reset every 10 ms with the form as synchronising object, so OnTimerEvent runs on
        ' the UI thread. CleanupFinished stops it.
        m_RoleMethod = New System.Timers.Timer(10) With {.SynchronizingObject = Me, .AutoReset = True}
        AddHandler m_RoleMethod.Elapsed, AddressOf OnTimerEvent
        m_RoleMethod.Start()

        _ParserMethod = New AlgoWrapperProperty(systemMethod)
        ' Per-item results arrive through AfterResultCleanup and the end of the run through
        ' CleanupFinished, both possibly off the UI thread.
        _ParserMethod.FindMethod(AddressOf AfterResultCleanup)
        _ParserMethod.CheckMethod(AddressOf CleanupFinished)
        StartCleanupWorker()
        panelStop.BackColor = BackColor
    End Sub

    Private Sub StartCleanupWorker()
        ' A new worker is created on every call, because a failed restore point can lead
        ' StartCleanupWorker to be called again from its own completion handler.
        m_StatusMethod = New BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
        AddHandler m_StatusMethod.DoWork, Sub(o As Object, args As DoWorkEventArgs)
                                              Dim backGroundw As BackgroundWorker = DirectCast(o, BackgroundWorker)
                                              ' The worker thread gets the UI culture from
                                              ' AwakeRecord, so resource strings used during
                                              ' clean-up are in the form's language.
                                              Thread.CurrentThread.CurrentUICulture = AwakeRecord()
                                              Try
                                                  ' Progress reported here only carries a message for
                                                  ' labelCurrentItem; the percentage stays 0.
                                                  If customerMethod Then
                                                      backGroundw.ReportProgress(0, String.Format("{0} {1}", My.Resources.Restore_point_is_beign_created, My.Resources.Please_wait))
                                                      Dim bCreatedRestorePoint As Boolean = MethodWrapperDeSerializer.CreateRestorePoint(String.Format("{0} {1}", My.Resources.Uninstall, _PolicyMethod.Name), True)
                                                      ' A failed restore point ends the work with Result
                                                      ' False and Cancel left clear, which the completion
                                                      ' handler reads as a restore-point failure.
                                                      If Not bCreatedRestorePoint Then
                                                          args.Result = False
                                                          Return
                                                      End If
                                                  End If
                                                  ' Cancellation is only checked here, between the
                                                  ' restore point and Cleanup.
                                                  If backGroundw.CancellationPending Then
                                                      args.Cancel = True
                                                      args.Result = False
                                                      Return
                                                  End If
                                                  ' Exceptions from Cleanup are passed to the handler.
                                                  ' Only the two early returns above leave Result as
                                                  ' False.
                                                  _ParserMethod.Cleanup()
                                              Catch exc As Exception
                                                  AlgoSingletonProducer.Handle(exc, Nothing, True, Nothing)
                                              End Try
                                              args.Result = True
                                          End Sub

        AddHandler m_StatusMethod.ProgressChanged, Sub(o As Object, args As ProgressChangedEventArgs)
                                                       If Not args.UserState Is Nothing Then labelCurrentItem.Text = args.UserState.ToString()
                                                   End Sub

        AddHandler m_StatusMethod.RunWorkerCompleted, Sub(o As Object, args As RunWorkerCompletedEventArgs)
                                                          ' Three outcomes. Cancelled ends as cancelled.
                                                          ' Result False without cancellation means the
                                                          ' restore point failed, and the user is asked
                                                          ' whether to continue. Result True is handled by
                                                          ' CleanupFinished through the callback registered
                                                          ' with CheckMethod.
                                                          If args.Cancelled OrElse (Not args.Result Is Nothing AndAlso Not CBool(args.Result)) Then
                                                              If args.Cancelled Then
                                                                  CleanupFinished(True)
                                                              Else
                                                                  panelStop.BringToFront()
                                                                  GlobalCollectionDescriptor.ShowFormInsidePanel(New ValWrapperProperty(TrackingMergeState.Exclamation, String.Format("{0}{1}{2}{3}", My.Resources.Unable_to_create_Restore_Point, Environment.NewLine, Environment.NewLine, My.Resources.Would_you_like_to_continue), ThreadWrapper.YesNoButton, False, Nothing), panelStop,
                                                                      Sub(sender As Object, eventArgs As FormClosedEventArgs)
                                                                          If DirectCast(sender, Form).DialogResult = DialogResult.Yes Then
                                                                              ' The flag is cleared before restarting, so the
                                                                              ' second run goes straight to Cleanup without
                                                                              ' another restore point.
                                                                              customerMethod = False
                                                                              StartCleanupWorker()
                                                                          Else
                                                                              CleanupFinished(True)
                                                                          End If
                                                                      End Sub)
                                                              End If
                                                          End If
                                                      End Sub
        m_StatusMethod.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Called for each processed result. A failed deletion produces "ErrorText
    ''' DeleteExceptionsText", a line break, then the result text, because format slots 3, 1, 2 and
    ''' 0 are filled in that order.
    ''' </summary>
    Private Sub AfterResultCleanup(result As AnalyzeResult, processedPercent As Integer)
        ShowPercents(processedPercent)
        Dim msg As String
        Dim picture As Image = GetImage("green_confirm", OLECMDEXECOPT.Size24)
        If result.Deleted Then
            msg = String.Format("{0}", result.ToString())
        Else
            picture = GetImage("broken", OLECMDEXECOPT.Size24)
            msg = String.Format("{3} {1}{2}{0}", result.ToString(), result.DeleteExceptionsText, Environment.NewLine, My.Resources.ErrorText)
        End If
        ' Failed deletions get the "broken" image and are flagged as errors, so the tree styles
        ' them differently.
        AddEntryToLogTree(msg, Not result.Deleted, picture)
    End Sub

    Private Sub AddEntryToLogTree(logEntry As String, isError As Boolean, logEntryImage As Image)
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(Sub() AddEntryToLogTree(logEntry, isError, logEntryImage)))
            Return
        End If
        ' Entries are non-selectable full-row nodes; error entries take ElementStyle2, the same
        ' style whose text colour marks a partial result in CleanupFinished.
        Dim nd As New Node(logEntry) With {.Image = logEntryImage, .Selectable = False, .FullRowBackground = True}

        If isError Then
            nd.Style = ElementStyle2
        End If
        logTree.Nodes.Add(nd)
        ' Scrolls so the newest entry stays in view.
        nd.EnsureVisible()
    End Sub

    Private Sub LinkLogFileOpenLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkLogFileOpen.LinkClicked
        ListenerSingletonConsumer.RunFile(m_ValueMethod)
    End Sub

    ''' <summary>
    ''' Changes the button's symbol, colour and caption to Close once no stop prompt is needed.
    ''' </summary>
    Private Sub ChangeCancelButtonToClose()
        buttonClose.Symbol = ChrW(&HF00C)
        buttonClose.SymbolColor = Color.MediumSeaGreen
        buttonClose.Text = My.Resources.Close
        panelStop.Hide()
    End Sub

    ''' <summary>
    ''' Final step for every run, whether it completed, was cancelled or was declined after a
    ''' restore-point failure. It can be called from the worker thread, so it re-posts itself to the
    ''' UI thread.
    ''' </summary>
    Private Sub CleanupFinished(isCancelled As Boolean)
        If InvokeRequired Then
            BeginInvoke(Sub() CleanupFinished(isCancelled))
            Return
        End If

        'When cleanup is finished the dialog turns into a normal window and user can close it by clicking the Close button.
        panelStop.Hide()
        buttonClose.Enabled = True
        labelCurrentItem.Hide()
        m_RoleMethod.Stop()
        ChangeCancelButtonToClose()

        Dim textColor As Color

        ' Cancelled: crimson text and the taskbar shows a full red bar. Otherwise the title
        ' depends on whether CalcMethod reports leftovers.
        If isCancelled Then
            textColor = Color.Crimson
            StateItemStrategy.SetState(TaskbarProgressBarState.Error)
            StateItemStrategy.ShowProgress(100, 100)
            labelTitle.Text = My.Resources.Canceled
            _InitializerMethod = True
        Else
            If _ParserMethod.CalcMethod() Then
                ' Each path from PrintSingleton is recorded with
                ' SpecificationWrapperDeSerializer.Add under the application's Key.
                For Each location As String In _ParserMethod.PrintSingleton()
                    SpecificationWrapperDeSerializer.Add(_PolicyMethod.Key, location)
                Next

                _ParameterMethod = True
                textColor = ElementStyle2.TextColor
                labelTitle.Text = My.Resources.Some_files_can_not_be_removed_
            Else
                _ParameterMethod = True
                textColor = Color.MediumSeaGreen
                labelTitle.Text = My.Resources.All_traces_were_successfully_r
            End If
        End If

        labelTitle.ForeColor = textColor

        ' SearchSingleton decides whether the restart notice is shown; the resize handlers use the
        ' same check to show it again.
        If _ParserMethod.SearchSingleton() Then ShowRestartAlert()

        If Not isCancelled Then StateItemStrategy.SetState(TaskbarProgressBarState.NoProgress)
        ShowPercents(100, textColor)
        CircularProgress.Value = 100
        CircularProgress.IsRunning = False
        CircularProgress.ProgressColor = textColor

        ' The log link becomes visible only when a log path exists and details are switched on;
        ' SwitchDetails_ValueChanged keeps it in step later.
        If Not String.IsNullOrEmpty(_ParserMethod.ResetSingleton()) Then
            m_ValueMethod = _ParserMethod.ResetSingleton()
            linkLogFileOpen.Visible = SwitchDetails.Value
        End If

        ' In unattended mode a run that was not cancelled closes the dialog by itself; otherwise
        ' the Close button pulses 20 times to draw attention.
        If Not isCancelled AndAlso dicMethod Then
            CloseMe()
        Else
            buttonClose.Pulse(20)
        End If
    End Sub

    Private Sub SwitchDetails_ValueChanged(sender As Object, e As EventArgs) Handles SwitchDetails.ValueChanged
        logTree.Visible = SwitchDetails.Value
        ' The log link needs both details turned on and a finished, non-cancelled run.
        linkLogFileOpen.Visible = SwitchDetails.Value AndAlso _ParameterMethod
    End Sub

    Private Sub SwitchDetails_Click(sender As Object, e As EventArgs) Handles SwitchDetails.Click
        ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "ShowCleanupDetails", SwitchDetails.Value)
    End Sub

    ''' <summary> Shows notice about system restart alert if it is needed for complete uninstall </summary>    
    Private Sub ShowRestartAlert()
        ' Closes existing toasts first so that repeated calls from resizing do not stack notices.
        PoolCollectionDescriptor.CloseAllToasts(Me)
        PoolCollectionDescriptor.ShowWarningToast(Me, My.Resources.Please_restart_to_complete_the_uninstall, DevComponents.DotNetBar.eToastPosition.TopCenter, DevComponents.DotNetBar.eToastGlowColor.None, 0)
    End Sub

    ''' <summary> Shows the restart notice again when width of form is changed. </summary>    
    Private Sub FrmCleanUp_SizeChanged(sender As Object, e As EventArgs) Handles MyClass.SizeChanged
        ' Only changes in width, and only after a finished run that needs a restart, restart the
        ' debounce timer. The stored width is updated on every call.
        If _ParameterMethod AndAlso Not _ParserMethod Is Nothing AndAlso _ParserMethod.SearchSingleton() AndAlso Not Me.Width = setterMethod Then
            _RequestMethod.Stop()
            _RequestMethod.Start()
        End If
        setterMethod = Me.Width
    End Sub

    ''' <summary>
    ''' Fires once, 300 ms after the last qualifying width change, and checks the same conditions
    ''' again before re-showing the notice.
    ''' </summary>
    Private Sub OnResizeTimerEvent(sender As Object, e As ElapsedEventArgs)
        If _ParameterMethod AndAlso Not _ParserMethod Is Nothing AndAlso _ParserMethod.SearchSingleton() Then ShowRestartAlert()
    End Sub
#End Region

End Class
End Namespace
