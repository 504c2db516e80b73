' Runs the uninstall cleanup for one application on a BackgroundWorker and shows its progress, a
' per-item log tree and the final outcome in this form. When the form is shown, a 10 ms UI timer
' starts polling the cleaner's current item and percentage. The UninstallCleaner is then created
' and its ItemProcessed and CleanupFinished events are hooked, and the worker starts; the worker
' may first create a restore point and then calls Cleanup. While the cleanup runs, the Close
' button asks for confirmation in panelStop instead of closing. CleanupFinished turns the form
' into its finished or cancelled state, queues entries that could not be removed, and closes
' itself when running unattended.
Option Explicit On

Imports System.ComponentModel
Imports System.ServiceProcess
Imports System.Threading
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports AlteRix
Imports ErrorHandling
Imports Cleanup
Imports DisplayHelpers

Namespace UninstallCleanupUi
Class CleanupProgressForm

#Region "Variables"

    ''' <summary>
    ''' Cleared when the user chooses to go on after a failed restore point, so the restarted worker
    ''' skips that step.
    ''' </summary>
    Private _createRestorePoint As Boolean
    Private ReadOnly _app As SmartyApp
    ''' <summary>
    ''' Copied from the cleaner when cleanup ends and opened by the log link.
    ''' </summary>
    Private logFile As String = String.Empty
    ''' <summary>
    ''' Set only when cleanup ends without cancellation; it lets Close shut the form without a
    ''' prompt, shows the log link and allows the restart toast to reappear.
    ''' </summary>
    Private _isFinished As Boolean = False
    Private ReadOnly _analyzeResults As SmartyResults
    Private _cleaner As UninstallCleaner
    Private _currentItem As String = String.Empty
    Private _progressTimer As System.Timers.Timer
    ''' <summary>
    ''' Debounce timer: each width change restarts it, so it fires once, 300 ms after resizing
    ''' stops.
    ''' </summary>
    Private ReadOnly _resizeTimer As New Timers.Timer(300)
    Private ReadOnly _cleanUnattended As Boolean
    ''' <summary>
    ''' Set when cleanup ends as cancelled; like _isFinished, it lets Close shut the form directly.
    ''' </summary>
    Private _isAborted As Boolean
    ''' <summary>
    ''' Last seen width, so height-only size changes do not trigger the restart toast again.
    ''' </summary>
    Private _lastResize As Integer = 0
    Private doCleanWorker As BackgroundWorker = Nothing

#End Region

#Region "Backup"

#Region "Helper Methods"

    ''' <summary>
    ''' Requests a stop on both the worker and the cleaner; each part is guarded, so calling this
    ''' when nothing runs does nothing.
    ''' </summary>
    Private Sub StopCleanUp()
        If doCleanWorker IsNot Nothing AndAlso doCleanWorker.IsBusy Then
            ' The worker checks CancellationPending only once, before Cleanup starts, so this only
            ' matters during the restore-point step.
            doCleanWorker.CancelAsync()
        End If

        If _cleaner IsNot Nothing AndAlso _cleaner.InProgress Then
            _cleaner.StopCleanUp()
        End If
    End Sub

#End Region

#Region "Form Handling"

    ''' <summary>
    ''' Handles this form's FormClosed and is also passed as the close callback of the
    ''' stop-confirmation dialog; the sender's DialogResult decides which branch runs.
    ''' </summary>
    Private Sub DialogFormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If _isFinished Then
                Exit Sub
            End If
            
            ' Closes any confirmation dialog still hosted in panelStop before acting on the
            ' answer.
            If panelStop.Visible Then
                panelStop.Visible = False
                Dim dialogs = panelStop.Controls.OfType(Of Form)().ToList
                dialogs.ForEach(Sub(f) f.Close())
            End If
            ' Yes means stop: the item view is swapped for a wait message, and Close stays
            ' disabled while the worker is busy until CleanupFinished re-enables it.
            If DirectCast(sender, Form).DialogResult = Windows.Forms.DialogResult.Yes Then
                ItemPanel1.Hide()
                labelTitle.Text = My.Resources.Please_wait
                labelCurrentItem.Hide()
                StopCleanUp()
                buttonClose.Enabled = Not doCleanWorker.IsBusy
            Else
                ' No means carry on: this re-enables the Close button that CmdCloseClick disabled.
                buttonClose.Enabled = True
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Can be called from any thread. DialogResult becomes OK only if cleanup finished or was
    ''' aborted, so the caller can tell a completed run from an early close.
    ''' </summary>
    Private Sub CloseMe()
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(Sub() CloseMe()))
            Exit Sub
        End If
        TaskbarProgress.TaskbarHelper.SetState(TaskbarProgressBarState.NoProgress)
        If _isFinished OrElse _isAborted Then
            DialogResult = Windows.Forms.DialogResult.OK
        End If
        Close()
    End Sub

    Private Sub CmdCloseClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) _
        Handles buttonClose.Click
        Try
            ' While cleanup is still running, Close disables itself and asks for confirmation
            ' inside panelStop instead of closing.
            If Not _isFinished AndAlso Not _isAborted Then
                buttonClose.Enabled = False
                panelStop.BringToFront()
                SmartyView.ShowFormInsidePanel(New DialogForm(IconType.Exclamation, My.Resources.Would_you_like_to_stop_the_cle, DialogButtons.YesNo, False, Nothing), panelStop, AddressOf DialogFormClosed)
            Else
                CloseMe()
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the progress timer, unhooks the cleaner events and disposes the cleaner once the
    ''' form is gone.
    ''' </summary>
    Private Sub FrmCleanUpFormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        _progressTimer?.Dispose()
        RemoveHandler _cleaner.ItemProcessed, AddressOf AfterResultCleanup
        RemoveHandler _cleaner.CleanupFinished, AddressOf CleanupFinished
        _cleaner.Dispose()
    End Sub

    ''' <summary>
    ''' Any way of closing the form requests a stop of work still in progress.
    ''' </summary>
    Private Sub FrmCleanUpFormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        StopCleanUp()
    End Sub

    Private Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Stores the inputs used later: the analysis results go to the cleaner, the unattended flag
    ''' enables auto-close and the restore-point flag is read by the worker.
    ''' </summary>
    Public Sub New(app As SmartyApp, analyzeResults As SmartyResults, unttended As Boolean, createRestorePoint As Boolean)
        InitializeComponent()
        _createRestorePoint = createRestorePoint
        _cleanUnattended = unttended
        _app = app
        Text = Application.ProductName
        _analyzeResults = analyzeResults
    End Sub

    Private Sub FrmCleanUpLoad(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Load
        Try
            logTree.Nodes.Clear()
            logTree.NodeStyle.BackColor = BackColor
            logTree.NodeStyle.BackColor2 = BackColor
            ' The 630x40 tile size is scaled to the current DPI.
            logTree.TileSize = DpiScaler.ScaleSizeToCurrentDpi(New Size(630, 40))
            Icon = My.Resources.smarty
            Text = My.Application.Info.Title
            ' Picks the label color from background brightness: for example 0.3 is below 0.6,
            ' giving white text, while 0.8 gives black.
            Dim labelscustomColor = If(BackColor.GetBrightness < 0.6, Color.White, Color.Black)
            lblApplicationTitle.Text = _app.Name
            lblApplicationTitle.ForeColor = labelscustomColor
            labelTitle.ForeColor = labelscustomColor
            SwitchDetails.TextColor = labelscustomColor
            linkLogFileOpen.ForeColor = labelscustomColor
            ShowAppIcon(_app.Icon32)
            SmartyFormStyles.SetButtonColorTable(buttonClose)
            LoadLanguage()

            CircularProgress.IsRunning = True
            ' Restores the user's last choice for showing details, saved by SwitchDetails_Click.
            SwitchDetails.Value = SmartyUtils.ToBool(SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "ShowCleanupDetails"))
            DpiScaler.ScaleSwitchSize(SwitchDetails)
            SwitchDetails.ButtonHeight = DpiScaler.ScaleIntToCurrentDpi(28)
            SwitchDetails.ButtonWidth = DpiScaler.ScaleIntToCurrentDpi(64)
            SwitchDetails.SwitchWidth = DpiScaler.ScaleIntToCurrentDpi(28)
            ' One-shot timer whose Elapsed runs on the UI thread because of SynchronizingObject.
            _resizeTimer.AutoReset = False
            _resizeTimer.SynchronizingObject = Me
            AddHandler _resizeTimer.Elapsed, AddressOf OnResizeTimerEvent
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ShowAppIcon(appImage As Image)
        Try
            ' Without an application icon, a generic 32-pixel image is shown.
            If appImage Is Nothing Then
                picLogo.Image = DpiScaler.GetImage("apps", UI.UiImageSize.Regular_32)
                Return
            End If
            picLogo.Image = ImageTools.TryCloneImage(appImage)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Marshals to the UI thread. The color changes only when one is given, so progress ticks keep
    ''' the color set at the end.
    ''' </summary>
    Private Sub ShowPercents(percents As Integer, Optional textColor As Color? = Nothing)
        If InvokeRequired Then
            BeginInvoke(Sub() ShowPercents(percents, textColor))
            Exit Sub
        End If
        labelPercents.Text = percents.ToString & "%"
        If textColor IsNot Nothing Then
            labelPercents.ForeColor = textColor.Value
        End If
    End Sub

    Private Sub OnTimerEvent(sender As Object, e As Timers.ElapsedEventArgs)
        Try
            ' The timer starts before the cleaner exists, so early ticks return here.
            If _cleaner Is Nothing Then Return
            ' The label is rewritten only when the cleaner reports a different item.
            If _currentItem <> _cleaner.CurrentItem Then
                _currentItem = _cleaner.CurrentItem
                labelCurrentItem.Text = _currentItem
            End If
            ' The percentage is shown only while an item is being processed.
            If _currentItem <> String.Empty Then
                ShowPercents(_cleaner.CurrentItemPercentsDone)
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub LoadLanguage()
        Try
            buttonClose.Text = My.Resources.Cancel
            labelTitle.Text = My.Resources.Please_wait_Smarty_Clean_up_in
            linkLogFileOpen.Text = My.Resources.Open_Log_File
            SwitchDetails.OnText = My.Resources.Yes
            SwitchDetails.OffText = My.Resources.No
            ' Leading spaces pad the text away from the switch button.
            SwitchDetails.Text = "   " & My.Resources.Show_Details
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters here. The progress timer starts first, then the cleaner is created and its
    ''' events are hooked before the worker starts, so no event from Cleanup is missed.
    ''' </summary>
    Private Sub FrmCleanUpShown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        TaskbarProgress.TaskbarHelper.SetState(TaskbarProgressBarState.Indeterminate)
        CircularProgress.Visible = True
        ' Ticks every 10 ms on the UI thread through SynchronizingObject, so OnTimerEvent can
        ' touch controls directly.
        _progressTimer = New Timers.Timer(10) With {
            .SynchronizingObject = Me,
            .AutoReset = True
        }
        AddHandler _progressTimer.Elapsed, AddressOf OnTimerEvent
        _progressTimer.Start()

        _cleaner = New UninstallCleaner(_analyzeResults)
        AddHandler _cleaner.ItemProcessed, AddressOf AfterResultCleanup
        AddHandler _cleaner.CleanupFinished, AddressOf CleanupFinished

        StartCleanupWorker()

        panelStop.BackColor = BackColor
    End Sub

    ''' <summary>
    ''' Creates a new worker on each call, because it runs again when the user continues after a
    ''' failed restore point.
    ''' </summary>
    Private Sub StartCleanupWorker()
        doCleanWorker = New BackgroundWorker With {
            .WorkerReportsProgress = True,
            .WorkerSupportsCancellation = True
        }

        AddHandler doCleanWorker.DoWork, Sub(o, args)
                                             With DirectCast(o, BackgroundWorker)
                                                 ' Gives the worker thread the UI culture so the
                                                 ' resource strings it reports match the interface
                                                 ' language.
                                                 Thread.CurrentThread.CurrentUICulture = AppCore.ShellHelper.CurrentUiCulture
                                                 Try
                                                     If _createRestorePoint Then
                                                         ' The message reaches ProgressChanged, which puts it
                                                         ' in labelCurrentItem.
                                                         .ReportProgress(0, String.Format("{0} {1}", My.Resources.Restore_point_is_beign_created, My.Resources.Please_wait))
                                                         ' A failed restore point ends the work with Result
                                                         ' False, and RunWorkerCompleted then asks whether to
                                                         ' continue.
                                                         If SystemRestore.RestorePointService.CreateRestorePoint($"{My.Resources.Uninstall} {_app.Name}", True) = False Then
                                                             args.Result = False
                                                             Exit Sub
                                                         End If
                                                     End If

                                                     ' The only cancellation check; once Cleanup is
                                                     ' running, stopping relies on _cleaner.StopCleanUp.
                                                     If .CancellationPending Then
                                                         args.Cancel = True
                                                         args.Result = False
                                                         Exit Sub
                                                     End If
                                                     ' Runs synchronously on the worker thread; per-item
                                                     ' progress arrives through the cleaner's events.
                                                     _cleaner.Cleanup()
                                                 Catch ex As Exception
                                                     ErrorLog.Handle(ex, Nothing, True, Nothing)
                                                 End Try
                                                 ' Reached also after an exception was logged, so
                                                 ' RunWorkerCompleted does nothing more and the
                                                 ' finish is left to the cleaner's CleanupFinished
                                                 ' event.
                                                 args.Result = True
                                             End With
                                         End Sub

        AddHandler doCleanWorker.ProgressChanged, Sub(o, args)
                                                      If args.UserState IsNot Nothing Then
                                                          labelCurrentItem.Text = args.UserState.ToString()
                                                      End If
                                                  End Sub

        AddHandler doCleanWorker.RunWorkerCompleted, Sub(o, args)
                                                         ' Only cancellation or a False result needs handling
                                                         ' here; a True result is ignored.
                                                         If args.Cancelled OrElse (args.Result IsNot Nothing AndAlso DirectCast(args.Result, Boolean) = False) Then
                                                             ' A cancelled worker goes straight to the cancelled
                                                             ' final state.
                                                             If args.Cancelled Then
                                                                 CleanupFinished(True)
                                                                 Exit Sub
                                                             End If
                                                             ' Otherwise the restore point failed, and the user
                                                             ' is asked in panelStop whether to clean without
                                                             ' one.
                                                             panelStop.BringToFront()
                                                             SmartyView.ShowFormInsidePanel(New DialogForm(IconType.Exclamation, $"{My.Resources.Unable_to_create_Restore_Point}{Environment.NewLine}{Environment.NewLine}{My.Resources.Would_you_like_to_continue}", DialogButtons.YesNo, False, Nothing), panelStop, Sub(sender As Object, eventArgs As FormClosedEventArgs)
                                                                                                                                                                                                                                                                                                                                                  If DirectCast(sender, Form).DialogResult = Windows.Forms.DialogResult.Yes Then
                                                                                                                                                                                                                                                                                                                                                      ' Continuing clears the flag and starts a new worker
                                                                                                                                                                                                                                                                                                                                                      ' that goes straight to Cleanup.
                                                                                                                                                                                                                                                                                                                                                      _createRestorePoint = False
                                                                                                                                                                                                                                                                                                                                                      StartCleanupWorker()
                                                                                                                                                                                                                                                                                                                                                  Else
                                                                                                                                                                                                                                                                                                                                                      ' Declining is shown the same as a cancellation.
                                                                                                                                                                                                                                                                                                                                                      CleanupFinished(True)
                                                                                                                                                                                                                                                                                                                                                  End If
                                                                                                                                                                                                                                                                                                                                              End Sub)
                                                         End If
                                                     End Sub

        doCleanWorker.RunWorkerAsync()
    End Sub

#End Region

#Region "Data"

    ''' <summary>
    ''' Called once per processed item, possibly off the UI thread; ShowPercents and
    ''' AddEntryToLogTree marshal themselves.
    ''' </summary>
    Private Sub AfterResultCleanup(result As AnalyzeResult, processedPercent As Integer)
        ShowPercents(processedPercent)
        Dim logEntry As String
        Dim logEntryImage = DpiScaler.GetImage("green_confirm", UI.UiImageSize.Small_24)
        ' Removed items get the green check; failed ones get the broken image and the delete error
        ' text above the item text.
        If result.Deleted Then
            logEntry = $"{result.ToString()}"
        Else
            logEntryImage = DpiScaler.GetImage("broken", UI.UiImageSize.Small_24)
            logEntry = $"{My.Resources.ErrorText} {result.DeleteExceptionsText}{Environment.NewLine}{result.ToString()}"
        End If
        AddEntryToLogTree(logEntry, Not result.Deleted, logEntryImage)
    End Sub

    Private Sub AddEntryToLogTree(logEntry As String, isError As Boolean, logEntryImage As Image)
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(Sub() AddEntryToLogTree(logEntry, isError, logEntryImage)))
            Return
        End If
        ' Nodes are display-only; errors take ElementStyle2, whose text color also marks a partial
        ' result in CleanupFinished.
        Dim logNode = New Node(logEntry) With {.Image = logEntryImage, .Selectable = False, .FullRowBackground = True}
        If isError Then
            logNode.Style = ElementStyle2
        End If
        logTree.Nodes.Add(logNode)
        ' Scrolls so the newest entry stays in view.
        logNode.EnsureVisible()
    End Sub

    Private Sub LinkLogFileOpenLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) _
        Handles linkLogFileOpen.LinkClicked
        SmartyFiles.RunFile(logFile)
    End Sub

#End Region

#Region "Cleanup Finished"

    ''' <summary>
    ''' Turns the Cancel button into a green-check Close button once there is nothing left to stop.
    ''' </summary>
    Private Sub ChangeCancelButtonToClose()
        buttonClose.Symbol = ChrW(&HF00C) 'check
        buttonClose.SymbolColor = Color.MediumSeaGreen 'checkcolor
        buttonClose.Text = My.Resources.Close
        panelStop.Hide()
    End Sub

    ''' <summary>
    ''' Reached from the cleaner's event, the worker's completion or the restore-point prompt, so it
    ''' marshals to the UI thread first.
    ''' </summary>
    Private Sub CleanupFinished(isCancelled As Boolean)
        If InvokeRequired Then
            BeginInvoke(Sub() CleanupFinished(isCancelled))
            Exit Sub
        End If
        panelStop.Hide()
        buttonClose.Enabled = True
        labelCurrentItem.Hide()
        ' Stops polling so a late tick cannot overwrite the final 100%.
        _progressTimer.Stop()
        ChangeCancelButtonToClose()
        Dim resultColor As Color
        If isCancelled Then
            resultColor = Color.Crimson
            ' A cancelled run shows a full taskbar bar in the error state.
            TaskbarProgress.TaskbarHelper.SetState(TaskbarProgressBarState.Error)
            TaskbarProgress.TaskbarHelper.ShowProgress(100, 100)
            labelTitle.Text = My.Resources.Canceled
            _isAborted = True
        Else
            ' Entries that could not be removed are queued per application key through
            ' SmartyDeleteLater, and the title uses the error style color.
            If _cleaner.HasNotRemovedEntries Then
                For Each entry In _cleaner.ListNotDeleted
                    SmartyDeleteLater.Add(_app.Key, entry)
                Next
                _isFinished = True
                resultColor = ElementStyle2.TextColor
                labelTitle.Text = My.Resources.Some_files_can_not_be_removed_
            Else
                _isFinished = True
                resultColor = Color.MediumSeaGreen
                labelTitle.Text = My.Resources.All_traces_were_successfully_r
            End If
        End If
        labelTitle.ForeColor = resultColor
        ' Shows the restart toast; SizeChanged shows it again after resizing.
        If _cleaner.IsRestartRequired Then
            ShowRestartAlert()
        End If
        If Not isCancelled Then
            TaskbarProgress.TaskbarHelper.SetState(TaskbarProgressBarState.NoProgress)
        End If
        ShowPercents(100, resultColor)
        CircularProgress.Value = 100
        CircularProgress.IsRunning = False
        CircularProgress.ProgressColor = resultColor

        ' The log link appears only when the cleaner wrote a log, and only while details are
        ' shown.
        If Not String.IsNullOrEmpty(_cleaner.LogFile) Then
            logFile = _cleaner.LogFile
            linkLogFileOpen.Visible = SwitchDetails.Value
        End If

        ' Auto-close happens only for an unattended run that was not cancelled; otherwise the
        ' Close button pulses for attention.
        If Not isCancelled AndAlso _cleanUnattended Then
            'close automatically 
            CloseMe()
        Else
            buttonClose.Pulse(20)
        End If
    End Sub

#End Region

#Region "Show or hide log"

    ''' <summary>
    ''' The log link also requires a finished run, because logFile is set only in CleanupFinished.
    ''' </summary>
    Private Sub SwitchDetails_ValueChanged(sender As Object, e As EventArgs) Handles SwitchDetails.ValueChanged
        logTree.Visible = SwitchDetails.Value
        linkLogFileOpen.Visible = SwitchDetails.Value AndAlso _isFinished
    End Sub

    Private Sub SwitchDetails_Click(sender As Object, e As EventArgs) Handles SwitchDetails.Click
        ' Saves the choice that FrmCleanUpLoad reads back on the next cleanup.
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "ShowCleanupDetails", SwitchDetails.Value)
    End Sub

#End Region

#Region "Restart notification handling"

    Private Sub ShowRestartAlert()
        ' Closes earlier toasts first, so repeated calls after resizing do not stack warnings.
        Notifications.ToastHelper.CloseAllToasts(Me)
        Notifications.ToastHelper.ShowWarningToast(Me, My.Resources.Please_restart_to_complete_the_uninstall, eToastPosition.TopCenter, eToastGlowColor.None, 0)
    End Sub

    Private Sub FrmCleanUp_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' Only a width change after a finished run that needs a restart restarts the debounce
        ' timer.
        If _isFinished AndAlso _cleaner IsNot Nothing AndAlso _cleaner.IsRestartRequired AndAlso _lastResize <> Me.Width Then
            'Show the restart warning again once resizing of the window has stopped
            _resizeTimer.Stop()
            _resizeTimer.Start()
        End If
        _lastResize = Me.Width
    End Sub

    ''' <summary>
    ''' Fires once after resizing settles, on the UI thread, and checks the same conditions again
    ''' before showing the toast.
    ''' </summary>
    Private Sub OnResizeTimerEvent(sender As Object, e As Timers.ElapsedEventArgs)
        If _isFinished AndAlso _cleaner IsNot Nothing AndAlso _cleaner.IsRestartRequired Then
            ShowRestartAlert()
        End If
    End Sub

#End Region

#End Region

End Class
End Namespace
