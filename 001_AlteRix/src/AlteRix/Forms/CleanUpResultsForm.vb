' Runs the cleanup of one application inside a progress window and lists each result as it
' arrives. When the form is shown, it starts a fast polling timer and creates an AnalysisUtil over
' the supplied results. It then starts a BackgroundWorker that may create a restore point before
' calling Cleanup. Item results come back through AnalysisComplete, and both CleanCanceled and a
' failed or cancelled worker end in CancelCleanup, which sets the final title, colours and taskbar
' state. The flags _mainStopped and _canceled decide whether the close button closes the form or
' first asks, through a toast hosted in panelStop, whether to stop.
Imports DevComponents.AdvTree
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports System.ComponentModel
Imports System.Threading
Imports SmartyApp
Imports SmartyApp.ServiceUtil

Namespace AlteRix.Forms
  Partial Friend Class CleanUpResultsForm
    ''' <summary>
    ''' Cleared when the user agrees to continue without a restore point, so the rebuilt worker
    ''' skips that step.
    ''' </summary>
    Private _createRestorePoint As Boolean
    Private ReadOnly _silent As Boolean = False
    Private ReadOnly _appToAnalyze As SmartyApp
    Private ReadOnly _myLog As SmartyResults
    Private _logFileName As String = String.Empty
    Private analysisUtil As AnalysisUtil

    ''' <summary>
    ''' Set once a run has finished, with or without skipped items, while _canceled marks a
    ''' cancelled run; either one makes the close button close the form directly.
    ''' </summary>
    Private _mainStopped As Boolean = False
    ''' <summary>
    ''' Last operation text read from analysisUtil, kept so the label is rewritten only when that
    ''' text changes.
    ''' </summary>
    Private _currentAction As String = String.Empty

    ''' <summary>
    ''' Created in Shown and ticking every 10 ms on the UI thread to mirror the engine's current
    ''' item and progress.
    ''' </summary>
    Private DeepThinkTimer As Timers.Timer
    ''' <summary>
    ''' One-shot 300 ms timer that is restarted on every width change, so the restart warning is
    ''' shown again only after resizing pauses.
    ''' </summary>
    Private ReadOnly VipsTimer As Timers.Timer = New Timers.Timer(300)
    Private ReadOnly _autoClose As Boolean
    Private _canceled As Boolean
    ''' <summary>
    ''' Last seen form width, which lets SizeChanged ignore size events where the width stayed the
    ''' same.
    ''' </summary>
    Private columnWidth As Integer = 0
    Private BackgroundCleanup As BackgroundWorker = Nothing

    ''' <summary>
    ''' Designer-only constructor; the fields the public constructor sets keep their defaults here.
    ''' </summary>
    Private Sub New()

      ' This call is required by the designer.
      InitializeComponent()

    End Sub

    ''' <summary>
    ''' Only stores the settings; no work starts until the Shown event.
    ''' </summary>
    Public Sub New(appToAnalyze As SmartyApp, silent As Boolean, myLog As SmartyResults, autoClose As Boolean, createRestorePoint As Boolean)

      ' This call is required by the designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.
      _createRestorePoint = createRestorePoint
      _autoClose = autoClose
      Me._appToAnalyze = appToAnalyze
      _silent = silent
      Text = Application.ProductName
      Me._myLog = myLog
    End Sub

    ''' <summary>
    ''' Each side is signalled only while it is still running, so a call after the work has ended
    ''' does nothing.
    ''' </summary>
    Private Sub StopClean()
      If BackgroundCleanup IsNot Nothing AndAlso BackgroundCleanup.IsBusy Then
        BackgroundCleanup.CancelAsync()
      End If
      If analysisUtil IsNot Nothing AndAlso analysisUtil.IsAlive Then
        analysisUtil.StopClean()
      End If
    End Sub

#Region "Events"

    ''' <summary>
    ''' Handles both the form's own FormClosed and the closing of the stop-confirmation toast, which
    ''' receives this method as its close handler in buttonClose_Click.
    ''' </summary>
    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
      Try

        ' After a finished run there is nothing left to stop, so any answer is ignored.
        If _mainStopped Then
          Exit Sub
        End If
        If panelStop.Visible Then

          panelStop.Visible = False
          ' Closes toast forms still hosted in the panel so they do not outlive it.
          panelStop.Controls.OfType(Of Form)().ToList().ForEach(Sub(f) f.Close())
        End If
        ' Yes means stop: the panel switches to a waiting state, and the button stays disabled
        ' while the worker is busy. Any other answer re-enables the button so the user can ask
        ' again.
        If DirectCast(sender, Form).DialogResult = DialogResult.Yes Then
          ItemPanel1.Hide()
          labelTitle.Text = My.Resources.Please_wait
          labelCurrentItem.Hide()
          StopClean()
          buttonClose.Enabled = Not BackgroundCleanup.IsBusy
        Else
          buttonClose.Enabled = True
        End If
      Catch ex As Exception
        ExceptionHandler.Handle(ex)
      End Try

    End Sub

    ''' <summary>
    ''' Re-invokes itself on the UI thread, because the completion path that calls it can run off
    ''' that thread.
    ''' </summary>
    Private Sub CloseForm()

      If InvokeRequired Then
        BeginInvoke(New MethodInvoker(AddressOf CloseForm))
        Return
      End If

      TaskbarExtensions.SetTaskbarProgressState(TaskbarProgressBarState.NoProgress)

      ' Only a finished or cancelled run sets OK as the form's result before closing.
      If _mainStopped OrElse _canceled Then
        DialogResult = DialogResult.OK
      End If

      Close()

    End Sub

    Private Sub buttonClose_Click(sender As Object, e As EventArgs) Handles buttonClose.Click
      Try
        ' A running cleanup is not stopped at once: the button is disabled and a warning toast
        ' asks for confirmation, and Form1_FormClosed handles the answer.
        If _canceled OrElse _mainStopped Then
          CloseForm()
        Else
          buttonClose.Enabled = False
          panelStop.BringToFront()
          NotificationUtil.SmartyToastNofitication(New ToastNotification(eNotifications.warning, My.Resources.Would_you_like_to_stop_the_cle, eToastPosition.BottomRight, False, Nothing), panelStop, New FormClosedEventHandler(AddressOf Form1_FormClosed))
        End If
      Catch ex As Exception
        ExceptionHandler.Handle(ex)
      End Try
    End Sub

    ''' <summary>
    ''' Stops the polling timer and detaches from the engine's events before disposing it, so no
    ''' late event reaches the closed form.
    ''' </summary>
    Private Sub CleanUpResultsForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
      If DeepThinkTimer IsNot Nothing Then
        DeepThinkTimer.Stop()
        DeepThinkTimer.Dispose()
      End If
      RemoveHandler analysisUtil.AnalysisComplete, AddressOf analysEngine_AnalysisComplete
      RemoveHandler analysisUtil.CleanCanceled, AddressOf CancelCleanup
      analysisUtil.Dispose()
    End Sub

    ''' <summary>
    ''' Any way of closing the window first asks the worker and the engine to stop.
    ''' </summary>
    Private Sub CleanUpResultsForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
      StopClean()
    End Sub

    ''' <summary>
    ''' Prepares visuals and the resize timer only, and leaves the cleanup itself to Shown so the
    ''' window is visible first.
    ''' </summary>
    Private Sub CleanUpResultsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
      Try
        logTree.Nodes.Clear()
        logTree.NodeStyle.BackColor = BackColor
        logTree.NodeStyle.BackColor2 = BackColor
        logTree.TileSize = New Size(630, 40).ScaleSize()
        Icon = My.Resources.smarty3d
        Text = My.Application.Info.Title
        lblApplicationTitle.Text = _appToAnalyze.Name
        InsertBackupLogo32(_appToAnalyze.Icon32)
        SkinStore.SetSmartyStyle(buttonClose)
        SetLanguage()
        CircularProgress.IsRunning = True
        ' Restores the user's last choice for showing details, which SwitchDetails_Click saves
        ' again.
        SwitchDetails.Value = ValueConverter.ToBoolean(SmartySettings.GetValue(SmartySettings.SettingsGroup.General, "ShowCleanupDetails"))
        SwitchDetails.ScaleSizes()
        VipsTimer.AutoReset = False
        ' With the form as SynchronizingObject, Elapsed runs on the UI thread, so
        ' VipsTimer_Elapsed can show a toast directly.
        VipsTimer.SynchronizingObject = Me
        AddHandler VipsTimer.Elapsed, AddressOf VipsTimer_Elapsed
      Catch ex As Exception

        ExceptionHandler.Handle(ex)

      End Try

    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' Inserts the backup logo 32.
    ''' </summary>
    ''' <param name="image">The image.</param>
    Private Sub InsertBackupLogo32(image As Image)
      Try
        ' An app without its own 32 px icon gets the generic "apps" resource.
        If image Is Nothing Then
          picLogo.Image = "apps".LoadFromSmartyResources(IconSize.Size32)
        Else
          picLogo.Image = image
        End If
      Catch ex As Exception
        ExceptionHandler.Handle(ex)
      End Try
    End Sub
#End Region

    ''' <summary>
    ''' Marshals to the UI thread when needed and applies color only when one is given. Progress
    ''' ticks therefore keep the current colour, while CancelCleanup's final call, for example
    ''' UpdateProgess(100, Color.Crimson), shows "100%" in crimson.
    ''' </summary>
    Private Sub UpdateProgess(percent As Integer, Optional color As Color? = Nothing)

      If Me.InvokeRequired Then
        Me.BeginInvoke(Sub() UpdateProgess(percent, color))
        Return
      End If

      labelPercents.Text = percent.ToString() & "%"
      If color IsNot Nothing Then
        labelPercents.ForeColor = color.Value
      End If

    End Sub

    ''' <summary>
    ''' Runs on the UI thread through the timer's SynchronizingObject and returns until Shown has
    ''' created analysisUtil.
    ''' </summary>
    Private Sub DeepThink(sender As Object, e As System.Timers.ElapsedEventArgs)
      Try
        If analysisUtil Is Nothing Then
          Return
        End If
        If _currentAction <> analysisUtil.GetCurrentOperationItem Then
          _currentAction = analysisUtil.GetCurrentOperationItem
          labelCurrentItem.Text = _currentAction
        End If

        ' A percentage is shown only once an operation name exists, so nothing appears before work
        ' starts.
        If _currentAction <> String.Empty Then
          UpdateProgess(analysisUtil.GetCurrentProgress)
        End If
      Catch ex As Exception
        ExceptionHandler.Handle(ex)
      End Try
    End Sub

    Private Sub SetLanguage()

      Try

        buttonClose.Text = My.Resources.Cancel
        labelTitle.Text = My.Resources.Please_wait_Smarty_Clean_up_in

        linkLogFileOpen.Text = My.Resources.Open_Log_File

        SwitchDetails.OnText = My.Resources.Yes
        SwitchDetails.OffText = My.Resources.No

        ' The leading spaces pad the caption away from the switch graphic.
        SwitchDetails.Text = "   " & My.Resources.Show_Details


      Catch ex As Exception
        ExceptionHandler.Handle(ex)
      End Try
    End Sub

    ''' <summary>
    ''' The engine is created and its events wired before the worker starts, because DoWork calls
    ''' analysisUtil.Cleanup.
    ''' </summary>
    Private Sub CleanUpResultsForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

      TaskbarExtensions.SetTaskbarProgressState(TaskbarProgressBarState.Indeterminate)
      CircularProgress.Visible = True
      ' AutoReset keeps the timer polling until CancelCleanup stops it.
      DeepThinkTimer = New Timers.Timer(10) With {.SynchronizingObject = Me, .AutoReset = True}
      AddHandler DeepThinkTimer.Elapsed, AddressOf DeepThink
      DeepThinkTimer.Start()
      analysisUtil = New AnalysisUtil(_myLog, _silent)
      AddHandler analysisUtil.AnalysisComplete, AddressOf analysEngine_AnalysisComplete
      AddHandler analysisUtil.CleanCanceled, AddressOf CancelCleanup

      Call CreateBackgroundworker()

      panelStop.BackColor = BackColor

    End Sub

    ''' <summary>
    ''' Builds a fresh worker on every call; the restore-point prompt calls this again to retry
    ''' without a restore point.
    ''' </summary>
    Private Sub CreateBackgroundworker()

      BackgroundCleanup = New BackgroundWorker() With {
              .WorkerReportsProgress = True,
              .WorkerSupportsCancellation = True
          }

      ' Define the events the BackgroundWorker object needs to handle.
      AddHandler BackgroundCleanup.DoWork, Sub(sender As Object, e As DoWorkEventArgs)
                                             Dim worker As BackgroundWorker = DirectCast(sender, BackgroundWorker)
                                             ' DoWork runs on a pool thread, so the UI culture is
                                             ' set there to keep resource strings in the user's
                                             ' chosen language.
                                             Thread.CurrentThread.CurrentUICulture = LanguageUtil.GetCurrentCulture()

                                             Try
                                               If _createRestorePoint Then
                                                 worker.ReportProgress(0, $"{My.Resources.Restore_point_is_beign_created} {My.Resources.Please_wait}")
                                                 ' With a False result, RunWorkerCompleted asks
                                                 ' whether to continue without a restore point.
                                                 If Not RestorePointProvider.CreateRestorePoint($"{My.Resources.Uninstall} {_appToAnalyze.Name}", True) Then
                                                   e.Result = False
                                                   Return
                                                 End If
                                               End If

                                               ' Cancellation is checked only here, between the
                                               ' restore point and the cleanup; once Cleanup runs,
                                               ' stopping depends on analysisUtil.StopClean.
                                               If worker.CancellationPending Then
                                                 e.Cancel = True
                                                 e.Result = False
                                                 Return
                                               End If
                                               analysisUtil.Cleanup()
                                             Catch ex As Exception
                                               ' Exceptions go to ExceptionHandler, and execution
                                               ' still falls through to a True result.
                                               ExceptionHandler.Handle(ex)
                                             End Try

                                             ' With True, RunWorkerCompleted takes no action.
                                             e.Result = True
                                           End Sub

      AddHandler BackgroundCleanup.ProgressChanged, Sub(sender As Object, e As ProgressChangedEventArgs)
                                                      ' Only the restore-point step passes a UserState, so
                                                      ' the label shows that message while the restore
                                                      ' point is created.
                                                      If e.UserState IsNot Nothing Then
                                                        labelCurrentItem.Text = e.UserState.ToString()
                                                      End If
                                                    End Sub

      AddHandler BackgroundCleanup.RunWorkerCompleted, Sub(sender As Object, e As RunWorkerCompletedEventArgs)
                                                         ' OrElse reads e.Result only when the worker was not
                                                         ' cancelled, because reading Result after a
                                                         ' cancellation throws. A False result comes from a
                                                         ' failed restore point or from the cancellation
                                                         ' check.
                                                         If e.Cancelled OrElse (e.Result IsNot Nothing AndAlso Not CType(e.Result, Boolean)) Then
                                                           If e.Cancelled Then
                                                             CancelCleanup(True)
                                                             Return
                                                           End If
                                                           panelStop.BringToFront()
                                                           ' Asks whether to continue without a restore point.
                                                           ' Yes clears _createRestorePoint and starts a new
                                                           ' worker that goes straight to cleanup, and any
                                                           ' other answer ends the run as cancelled.
                                                           NotificationUtil.SmartyToastNofitication(New ToastNotification(eNotifications.warning, $"{My.Resources.Unable_to_create_Restore_Point}{Environment.NewLine}{Environment.NewLine}{My.Resources.Would_you_like_to_continue}", eToastPosition.BottomRight, False, Nothing), panelStop, Sub(s As Object, ep As FormClosedEventArgs)
                                                                                                                                                                                                                                                                                                                              If DirectCast(s, Form).DialogResult = System.Windows.Forms.DialogResult.Yes Then
                                                                                                                                                                                                                                                                                                                                _createRestorePoint = False
                                                                                                                                                                                                                                                                                                                                CreateBackgroundworker()
                                                                                                                                                                                                                                                                                                                                Return
                                                                                                                                                                                                                                                                                                                              End If
                                                                                                                                                                                                                                                                                                                              CancelCleanup(True)
                                                                                                                                                                                                                                                                                                                            End Sub)
                                                         End If
                                                       End Sub
      BackgroundCleanup.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Called for each processed item with overall progress. Deleted items get a green check and
    ''' their text, and the others get the broken icon, an error prefix and the delete exception
    ''' text.
    ''' </summary>
    Private Sub analysEngine_AnalysisComplete(result As AnalyzeResult, percent As Integer)

      UpdateProgess(percent)
      Dim statusMessage As String
      Dim statusImage As Image = "green_confirm".LoadFromSmartyResources(IconSize.Size24)

      If result.Deleted Then
        statusMessage = $"{result.ToString()}"
      Else
        statusImage = "broken".LoadFromSmartyResources(IconSize.Size24)
        statusMessage = $"{My.Resources.ErrorText} {result.DeleteExceptionsText}{Environment.NewLine}{result.ToString()}"
      End If

      AddCustomNode(statusMessage, Not result.Deleted, statusImage)

    End Sub


    ''' <summary>
    ''' Can be reached off the UI thread, so it re-invokes itself. Error nodes use ElementStyle2,
    ''' whose text colour CancelCleanup also uses for the skipped-items title.
    ''' </summary>
    Private Sub AddCustomNode(text As String, isError As Boolean, nodeIcon As Image)
      If InvokeRequired Then
        BeginInvoke(New MethodInvoker(Sub() AddCustomNode(text, isError, nodeIcon)))
        Return
      End If

      Dim NewNode = New Node(text) With {
                                        .Image = nodeIcon,
                                        .Selectable = False,
                                        .FullRowBackground = True
                                    }
      If isError Then
        NewNode.Style = ElementStyle2
      End If
      logTree.Nodes.Add(NewNode)
      ' Scrolls the tree so the newest result stays visible.
      NewNode.EnsureVisible()
    End Sub

    Private Sub linkLogFileOpen_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkLogFileOpen.LinkClicked
      LogUtils.OpenSharedLog(_logFileName)
    End Sub

    ''' <summary>
    ''' Turns the cancel button into a close button once no more work remains.
    ''' </summary>
    Private Sub ShowStatusAsCompleted()
      buttonClose.Symbol = ChrW(&HF00C)
      buttonClose.SymbolColor = Color.MediumSeaGreen
      buttonClose.Text = My.Resources.Close
      panelStop.Hide()
    End Sub

    ''' <summary>
    ''' Sets the final state for every run end. cancel=True gives a crimson title, a full error bar
    ''' on the taskbar and _canceled. Otherwise, skipped items are recorded and the title takes
    ''' ElementStyle2's colour, and with none skipped the title turns green.
    ''' </summary>
    Private Sub CancelCleanup(cancel As Boolean)

      If InvokeRequired Then
        BeginInvoke(Sub() CancelCleanup(cancel))
        Return
      End If

      panelStop.Hide()
      buttonClose.Enabled = True
      labelCurrentItem.Hide()
      DeepThinkTimer.Stop()
      ShowStatusAsCompleted()

      Dim statusColor As Color

      If cancel Then
        statusColor = Color.Crimson
        TaskbarExtensions.SetTaskbarProgressState(TaskbarProgressBarState.Error)
        TaskbarExtensions.SetTaskbarProgressValue(100, 100)
        labelTitle.Text = My.Resources.Canceled
        _canceled = True
      ElseIf analysisUtil.HasSkippedItems Then
        ' Each skipped item is stored under the app's key through SkippedItemsStore.
        For Each skippedItem As String In analysisUtil.SkippedItemsNames()
          SkippedItemsStore.Add(_appToAnalyze.Key, skippedItem)
        Next
        _mainStopped = True
        statusColor = ElementStyle2.TextColor
        labelTitle.Text = My.Resources.Some_files_can_not_be_removed_
      Else
        _mainStopped = True
        statusColor = Color.MediumSeaGreen
        labelTitle.Text = My.Resources.All_traces_were_successfully_r
      End If

      labelTitle.ForeColor = statusColor
      ' The restart warning is shown for any outcome, including a cancelled one.
      If analysisUtil.RestartRequired Then
        ShowRestoreWarning()
      End If
      If Not cancel Then
        TaskbarExtensions.SetTaskbarProgressState(TaskbarProgressBarState.NoProgress)
      End If
      UpdateProgess(percent:=100, color:=statusColor)
      CircularProgress.Value = 100
      CircularProgress.IsRunning = False
      CircularProgress.ProgressColor = statusColor

      ' The log link gets a target only when the engine reports a log path, and it is visible only
      ' with details switched on.
      If Not String.IsNullOrEmpty(analysisUtil.LogFilePath) Then
        _logFileName = analysisUtil.LogFilePath
        linkLogFileOpen.Visible = SwitchDetails.Value
      End If

      ' Auto-close applies only to runs that were not cancelled; in all other cases the button
      ' pulses to draw attention.
      If Not cancel AndAlso _autoClose Then
        CloseForm()
      Else
        buttonClose.Pulse(20)
      End If

    End Sub

    Private Sub SwitchDetails_ValueChanged(sender As Object, e As EventArgs) Handles SwitchDetails.ValueChanged
      logTree.Visible = SwitchDetails.Value
      ' The log link appears only after a finished run, never after a cancelled one.
      linkLogFileOpen.Visible = SwitchDetails.Value AndAlso _mainStopped
    End Sub

    Private Sub SwitchDetails_Click(sender As Object, e As EventArgs) Handles SwitchDetails.Click
      SmartySettings.SetValue(SmartySettings.SettingsGroup.General, "ShowCleanupDetails", SwitchDetails.Value)
    End Sub

    ''' <summary>
    ''' Closes existing toasts first, so repeated calls leave a single warning on screen.
    ''' </summary>
    Private Sub ShowRestoreWarning()
      ToastUtil.CloseAll(Me)
      ToastUtil.Show(Me, My.Resources.Please_restart_to_complete_the_uninstall, DevComponents.DotNetBar.eToastPosition.TopCenter, DevComponents.DotNetBar.eToastGlowColor.None, 0)
    End Sub

    ''' <summary>
    ''' After a finished run that needs a restart, each width change restarts VipsTimer, so the
    ''' warning reappears 300 ms after the last change.
    ''' </summary>
    Private Sub CleanUpResultsForm_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged
      If _mainStopped AndAlso analysisUtil IsNot Nothing AndAlso analysisUtil.RestartRequired AndAlso columnWidth <> Width Then
        VipsTimer.Stop()
        VipsTimer.Start()
      End If
      columnWidth = Width
    End Sub

    ''' <summary>
    ''' Checks the same conditions again, since the elapsed tick comes after the size change that
    ''' started it.
    ''' </summary>
    Private Sub VipsTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs)
      If _mainStopped AndAlso analysisUtil IsNot Nothing AndAlso analysisUtil.RestartRequired Then
        ShowRestoreWarning()
      End If
    End Sub

  End Class
End Namespace
