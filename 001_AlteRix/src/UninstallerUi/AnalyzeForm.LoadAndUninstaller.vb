' Sets up and drives the uninstall window for a queue of applications, working on the entry at the
' head of _allApps. Load scales images and sizes for the current DPI, applies colors, language and
' fonts, and then starts TimerStart. InitAnalyzeForm resets the view for the head app and then
' does one of three things: it launches the uninstaller at once, loads the app's snapshot on a
' background worker, or calls StartAnalysis. UninstallWorkerDoWork runs on a BackgroundWorker
' thread: it starts the uninstaller, polls it and its child processes, and hands the next step
' back to the window's thread with BeginInvoke. When the uninstaller can't start or the app is a
' system component, a named DialogForm is shown, and DialogFormClosed picks the next step from
' that dialog's name and result.
Imports System.ComponentModel
Imports System.Threading
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix
Imports AlteRix.UI
Imports AlteRix.Library
Imports AlteRix.Analyzers
Imports AlteRix.Cleaner
Imports DevComponents.DotNetBar
Imports DevComponents.AdvTree
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports System.Drawing.Drawing2D
Imports AppCore
Imports DisplayHelpers

Namespace UninstallerUi
Partial Friend Class AnalyzeForm
    Inherits Form

    ''' <summary>
    ''' Runs once as the form loads, with every step inside one Try, so an exception is logged
    ''' through ErrorLog.Handle and all later steps are skipped, including LoadLanguage and
    ''' TimerStart.
    ''' </summary>
    Public Sub FrmAnalyzeLoad(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        Try
            If ShellHelper.IsWindowsXP Then
                SmartyFormStyles.SetCustomHeaderStyle(alist)
            End If
            ' The header height is the system icon height plus this scaled margin above and below;
            ' for example, with a margin of 8 and 32-pixel icons, panelTop and picLogo are 48
            ' pixels high and picLogo is 48 pixels wide.
            Dim marginTopBottom As Integer = DpiScaler.ScaleIntToCurrentDpi(8)
            panelTop.Height = SystemInformation.IconSize.Height + (marginTopBottom * 2)
            picLogo.Padding = New Padding(0, 0, 0, 0)
            picLogo.Width = SystemInformation.IconSize.Width + (marginTopBottom * 2)
            picLogo.Height = panelTop.Height
            picLogo.SizeMode = PictureBoxSizeMode.CenterImage
            Icon = My.Resources.smarty
            ' imageSize is reused further down for CircularProgress, so the spinner matches the
            ' 24-pixel list icons.
            Dim imageSize As Integer = DpiScaler.ScaleIntToCurrentDpi(24)
            imgList.ImageSize = New Size(imageSize, imageSize)
            imgList.Images.Clear()
            ' The images are stored under the keys reg, file, folder and service, so rows can
            ' refer to them by name rather than by index.
            imgList.Images.Add("reg", DpiScaler.GetImage("tools_reg_backup", UiImageSize.Small_24))
            imgList.Images.Add("file", DpiScaler.GetImage("analyze_file", UiImageSize.Small_24))
            imgList.Images.Add("folder", DpiScaler.GetImage("analyze_folder", UiImageSize.Small_24))
            imgList.Images.Add("service", DpiScaler.GetImage("analyze_services", UiImageSize.Small_24))

            Dim stateSz As Integer = DpiScaler.ScaleIntToCurrentDpi(16)
            imageListState.ImageSize = New Size(stateSz, stateSz)
            ' The unchecked and checked images make up the state list, again stored under names
            ' rather than indexes.
            imageListState.Images.Add("unchecked", DpiScaler.GetImage("list_unchecked", UiImageSize.Tiny_16))
            imageListState.Images.Add("checked", DpiScaler.GetImage("list_checked", UiImageSize.Tiny_16))

            labelFileCount.Image = DpiScaler.GetImage("analyze_folder", UiImageSize.Small_24)
            labelRegistryCount.Image = DpiScaler.GetImage("tools_reg_backup", UiImageSize.Small_24)
            labelServiceCount.Image = DpiScaler.GetImage("analyze_services", UiImageSize.Small_24)
            lblElapsedTotal.Image = DpiScaler.GetImage("analyze_elapsed_time", UiImageSize.Small_24)
            btnForceUninstall.Image = DpiScaler.GetImage("actions_force_uninstall", UiImageSize.Regular_32)
            btnSaveSnapshot.Image = DpiScaler.GetImage("save_snapshot", UiImageSize.Regular_32)
            btnTreeView.Image = DpiScaler.GetImage("analyze_tree_view", UiImageSize.Regular_32)
            btnListView.Image = DpiScaler.GetImage("view_list", UiImageSize.Regular_32)
            btnReport.Image = DpiScaler.GetImage("tools_report", UiImageSize.Regular_32)
            btnStop.Image = DpiScaler.GetImage("stop", UiImageSize.Regular_32)
            btnNextApp.Image = DpiScaler.GetImage("analyze_next_app", UiImageSize.Regular_32)

            ' panelContainer is placed one pixel below the toolbar and given the form's height
            ' minus the toolbar's bottom edge.
            barAnalyze.Height = DpiScaler.ScaleIntToCurrentDpi(50)
            panelContainer.Top = barAnalyze.Bottom + 1
            panelContainer.Height = Height - barAnalyze.Bottom
            panelBottomInfo.Height = DpiScaler.ScaleIntToCurrentDpi(35)

            labelRecycle.Image = DpiScaler.GetImage("actions_uninstall", UiImageSize.Small_24)
            labelRestore.Image = DpiScaler.GetImage("tools_backup_system", UiImageSize.Small_24)

            itemPanelUninstallOptions.Height = DpiScaler.ScaleIntToCurrentDpi(34)
            itemPanelUninstallOptions.ItemSpacing = DpiScaler.ScaleIntToCurrentDpi(5)
            DpiScaler.ScaleSwitchSize(switchCreateRestorePoint)
            DpiScaler.ScaleSwitchSize(switchRecycleBin)
            CircularProgress.Size = New Size(imageSize, imageSize)

            labelActiveTask.PaddingTop = DpiScaler.ScaleIntToCurrentDpi(5)
            labelFileCount.PaddingTop = DpiScaler.ScaleIntToCurrentDpi(5)
            labelRegistryCount.PaddingTop = DpiScaler.ScaleIntToCurrentDpi(5)
            labelServiceCount.PaddingTop = DpiScaler.ScaleIntToCurrentDpi(5)
            lblElapsedTotal.PaddingTop = DpiScaler.ScaleIntToCurrentDpi(3)

            switchCreateRestorePoint.Margin.Top = DpiScaler.ScaleIntToCurrentDpi(6)
            switchRecycleBin.Margin.Top = DpiScaler.ScaleIntToCurrentDpi(6)
            labelRecycle.Margin.Top = DpiScaler.ScaleIntToCurrentDpi(4)
            labelRestore.Margin.Top = DpiScaler.ScaleIntToCurrentDpi(4)

            'load restore point value and recycle bin value
            _isCancelRequested =
                SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "RestorPointOnUninstall").ToLowerInvariant = "true"
            ' The setting text is compared in lower case, so True, TRUE and true all turn the
            ' restore point switch on, and any other text leaves it off.
            switchCreateRestorePoint.Value = _isCancelRequested
            switchRecycleBin.Value = SmartyFiles.DeleteToRecycleBin

            alist.SelectedBackColor = SmartyFormStyles.ListSelectedItemBackColor
            alist.SelectedForeColor = SmartyFormStyles.ListSelectedItemForeColor

            'panels back colors
            If StyleManager.Style = eStyle.Metro Then
                ' Only the Metro style with the Visual Studio 2012 light color table copies the
                ' back color of ShellHelper.UninstallForm onto the form and its panels; GoTo
                ' EndMetro then skips the default coloring below, including the SetPanelBackColor
                ' calls and lblWait's fore color.
                If StyleManager.MetroColorGeneratorParameters.Equals(Metro.ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light) Then
                    BackColor = ShellHelper.UninstallForm.BackColor
                    alist.BackColor = ShellHelper.UninstallForm.BackColor
                    myAdvTree.BackgroundStyle.BackColor = ShellHelper.UninstallForm.BackColor
                    myAdvTree.BackgroundStyle.BackColor2 = Color.Empty
                    barAnalyze.BackColor = ShellHelper.UninstallForm.BackColor
                    panelBottomInfo.BackColor = ShellHelper.UninstallForm.BackColor
                    panelBottomFiller.BackColor = ShellHelper.UninstallForm.BackColor
                    panelContainer.BackColor = ShellHelper.UninstallForm.BackColor
                    panelContainer.Style.BackColor1.Color = ShellHelper.UninstallForm.BackColor
                    panelContainer.Style.BackColor2.Color = ShellHelper.UninstallForm.BackColor
                    panelTop.Style.BackColor1.Color = ShellHelper.UninstallForm.BackColor
                    barAnalyze.BackgroundStyle.BackColor = ShellHelper.UninstallForm.BackColor
                    itemPanelUninstallOptions.BackgroundStyle.BackColor = ShellHelper.UninstallForm.BackColor
                    itemPanelUninstallOptions.BackgroundStyle.BackColor2 = ShellHelper.UninstallForm.BackColor

                    panelWaitUninstall.Style.BackColor1.Color = ShellHelper.UninstallForm.BackColor
                    panelWaitUninstall.Style.BackColor2.Color = ShellHelper.UninstallForm.BackColor
                    GoTo EndMetro
                End If
            End If

            ' Every other style gives the form, top panel, toolbar, bottom panels and options
            ' panel the first back color of panelContainer, so they blend into the container.
            BackColor = panelContainer.Style.BackColor1.Color
            panelTop.Style.BackColor1.Color = panelContainer.Style.BackColor1.Color
            barAnalyze.BackgroundStyle.BackColor = panelContainer.Style.BackColor1.Color
            panelBottomInfo.BackColor = panelContainer.Style.BackColor1.Color
            panelBottomFiller.BackColor = panelContainer.Style.BackColor1.Color
            itemPanelUninstallOptions.BackgroundStyle.BackColor = panelContainer.Style.BackColor1.Color
            itemPanelUninstallOptions.BackgroundStyle.BackColor2 = panelContainer.Style.BackColor1.Color

            SmartyFormStyles.SetPanelBackColor(panelWaitUninstall)
            SmartyFormStyles.SetPanelBackColor(pnlLoading)
            lblWait.ForeColor = panelWaitUninstall.ForeColor
EndMetro:
            ' Each uninstall worker shows and hides the wait panel; its window is made here, on this
            ' window's thread, so that the workers' calls are passed to this thread.
            Dim waitPanelHandle = panelWaitUninstall.Handle

            LoadLanguage()

            ' These run after LoadLanguage, so each button is widened from the size it has at that
            ' point.
            btnForceUninstall.FixedSize = AdjustButtonSize(btnForceUninstall)
            btnSaveSnapshot.FixedSize = AdjustButtonSize(btnSaveSnapshot)
            btnReport.FixedSize = AdjustButtonSize(btnReport)
            btnNextApp.FixedSize = AdjustButtonSize(btnNextApp)
            btnListView.FixedSize = AdjustButtonSize(btnListView)
            btnTreeView.FixedSize = AdjustButtonSize(btnTreeView)
            btnStop.FixedSize = AdjustButtonSize(btnStop)
            ' Read-only mode adds the force-uninstall and unattended-mode labels to the title;
            ' otherwise the title is the bare product name.
            If _isReadOnlyMode Then
                Text = Application.ProductName & " - " & My.Resources.Force_Uninstall & " (" & My.Resources.Force_Uninstall_Unattended_Mod & ")"
            Else
                Text = Application.ProductName
            End If

            ReportExport.HtmlReportWriter.ExportInProgress = True

            InistLists()
            ApplyListFont()
            ApplyMenuFont()

            ' The tree view is chosen by raising the tree button's click, so the same handler runs
            ' as for a user click. Equals is case-sensitive, so only the exact text tree switches
            ' views.
            If SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "AnalyzeView").Equals("tree") Then
                btnTreeView.RaiseClick()
            End If

            ' TimerStart is started last, and only if every setup step above succeeded.
            TimerStart.Start()
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the height and adds a DPI-scaled 5 pixels to the current width; for example, an
    ''' 80-pixel button becomes 85 pixels wide where 5 scales to 5.
    ''' </summary>
    Private Function AdjustButtonSize(button As ButtonItem) As Size
        Return New Size(button.Size.Width + DpiScaler.ScaleIntToCurrentDpi(5), button.Size.Height)
    End Function

    ''' <summary>
    ''' Gives the tree and the list view the same saved List font, so switching views keeps the
    ''' font; when LoadFont returns Nothing, the designer fonts stay.
    ''' </summary>
    Private Sub ApplyListFont()
        Try
            Dim listFont As Font = SmartyFormStyles.LoadFont("List")
            If listFont IsNot Nothing Then
                myAdvTree.Font = listFont
                alist.Font = listFont
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The saved Menu font goes to the toolbar only; Nothing keeps its current font.
    ''' </summary>
    Private Sub ApplyMenuFont()
        Try
            Dim menuFont As Font = SmartyFormStyles.LoadFont("Menu")
            If menuFont IsNot Nothing Then
                barAnalyze.Font = menuFont
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the icon and name of the app at the head of _allApps, so the queue must not be empty
    ''' when this is called.
    ''' </summary>
    Private Sub ShowAppIcon()
        ShowAppIcon(_allApps(0).Icon32)
        SmartyCallbacks.SetControlText(lblApplicationTitle, _allApps(0).Name, Nothing)
    End Sub

    ''' <summary>
    ''' The timer fires at once and then every 1000 ms on a thread-pool thread, calling
    ''' ShowElapsedTime from there. The AutoResetEvent is only the callback's state and is not read
    ''' by ElapseTimerEvent.
    ''' </summary>
    Private Sub InitElapseTimer()
        Dim autoEvent As New AutoResetEvent(False)
        _workTimer = New Threading.Timer(AddressOf ElapseTimerEvent, autoEvent, 0, 1000)
    End Sub

    ''' <summary>
    ''' Change(-1, -1) stops further ticks without disposing the timer, and the call is skipped once
    ''' the form is disposed or disposing.
    ''' </summary>
    Private Sub DisposeElapseTimer()
        If Not IsDisposed Then
            If Not Disposing Then
                If _workTimer IsNot Nothing Then
                    _workTimer.Change(-1, -1)
                End If
            End If
        End If
    End Sub

    Private Sub ElapseTimerEvent(info As Object)
        ShowElapsedTime()
    End Sub

    ''' <summary>
    ''' A Nothing image falls back to the generic apps icon; otherwise a clone is shown, so picLogo
    ''' doesn't hold the app's own Image object.
    ''' </summary>
    Private Sub ShowAppIcon(appImage As Image)
        Try
            If appImage Is Nothing Then
                picLogo.Image = DpiScaler.GetImage("apps", UiImageSize.Regular_32)
            Else
                picLogo.Image = ImageTools.TryCloneImage(appImage)
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' RemoveHandler on a handler that isn't attached does nothing, whereas calling AttachHandlers
    ''' twice attaches each handler twice.
    ''' </summary>
    Private Sub RemoveHandlers()
        RemoveHandler myAdvTree.AfterNodeInsert, AddressOf MyAdvTreeAfterNodeInsert
        RemoveHandler myAdvTree.AfterNodeRemove, AddressOf MyAdvTreeAfterNodeRemove
    End Sub

    Private Sub AttachHandlers()
        AddHandler myAdvTree.AfterNodeInsert, AddressOf MyAdvTreeAfterNodeInsert
        AddHandler myAdvTree.AfterNodeRemove, AddressOf MyAdvTreeAfterNodeRemove
    End Sub

    ''' <summary>
    ''' When called from a worker thread, it reposts itself to the window's thread with BeginInvoke
    ''' and returns at once, so the reset below runs later on the UI thread.
    ''' </summary>
    Private Sub InitAnalyzeForm(Optional nextApp As Boolean = False)
        Try

            If InvokeRequired Then
                BeginInvoke(New MethodInvoker(Sub() InitAnalyzeForm(nextApp)))
            Else
                _isFirstRun = False
                StopDirectorySizeWorker()
                myAdvTree.InitRootNodes()
                ClearAnalyzeResults()
                ' With nextApp, the finished app's NotCompleted marker is removed (only non-modern
                ' apps have one) and the app leaves the queue, so _allApps(0) becomes the next
                ' app. The caller must make sure another app remains.
                If nextApp Then
                    btnForceUninstall.StopPulse()
                    alist.Objects = Nothing
                    If analysisResults IsNot Nothing Then
                        analysisResults.Clear()
                    End If
                    'clear previous uninst task
                    If Not _allApps(0).IsModernApp Then
                        SmartySettings.RemoveSetting("NotCompleted", _allApps(0).Key)
                    End If
                    _allApps.RemoveAt(0)
                End If
                ShowResultCount()
                RemoveHandlers()
                pnlLoading.Hide()
                SetProgressCircleVisible(False)
                ' The next-app button is shown only when at least two apps are queued and the form
                ' isn't in read-only mode.
                btnNextApp.Visible = _allApps.Count > 1 AndAlso Not _isReadOnlyMode
                btnSaveSnapshot.Enabled = False

                ShowAppIcon()
                _cleanupSucceeded = False
                SnapshotMode = _allApps(0).HasSnapshot


                ' In cleanup mode, an app that isn't broken goes straight to its uninstaller. A
                ' broken one, like any app outside cleanup mode, goes to snapshot loading or
                ' StartAnalysis.
                If _cleanupMode AndAlso Not _allApps(0).IsBroken Then
                    LaunchUninstall(_allApps(0))
                Else
                    ' For snapshot apps, the list and tree are disabled and the stop button reads
                    ' Close while SnapshotWorkerDoWork runs on _uninstallWorker. That worker
                    ' reports through AnalysisWorkerProgress and ends in SnapshotWorkerCompleted.
                    If SnapshotMode Then
                        SetProgressCircleVisible(True)

                        lblElapsedTotal.Hide()
                        pnlLoading.Text = My.Resources.Loading
                        pnlLoading.Show()
                        btnReport.Enabled = False
                        labelActiveTask.Text = My.Resources.Loading
                        lblq.Text = My.Resources.Processing_application & " (" & _allApps(0).Name & ")"
                        btnStop.Text = My.Resources.Close

                        alist.Enabled = False
                        myAdvTree.Enabled = False

                        _uninstallWorker = New BackgroundWorker With {.WorkerSupportsCancellation = True, .WorkerReportsProgress = True}
                        AddHandler _uninstallWorker.DoWork, AddressOf SnapshotWorkerDoWork
                        AddHandler _uninstallWorker.ProgressChanged, AddressOf AnalysisWorkerProgress
                        AddHandler _uninstallWorker.RunWorkerCompleted, AddressOf SnapshotWorkerCompleted
                        _uninstallWorker.RunWorkerAsync()
                    Else
                        StartAnalysis()
                    End If
                End If
                barAnalyze.Refresh()
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Each call creates a new BackgroundWorker and passes the app as its argument. SystemUninstall
    ''' is stored first because UninstallWorkerDoWork reads it to decide whether a system component
    ''' may go ahead. _isPaused is reset so the worker's polling loop runs.
    ''' </summary>
    Public Sub LaunchUninstall(app As SmartyApp, Optional uninstallSystem As Boolean = False)
        SystemUninstall = uninstallSystem
        _analysisWorker2 = New BackgroundWorker With {.WorkerSupportsCancellation = True}
        AddHandler _analysisWorker2.DoWork, AddressOf UninstallWorkerDoWork
        _isPaused = False
        _analysisWorker2.RunWorkerAsync(app)
        CircularProgress.IsRunning = True
    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so it sets the UI culture to make resource strings match the
    ''' window's language, and it reaches the window through BeginInvoke.
    ''' </summary>
    Public Sub UninstallWorkerDoWork(sender As Object, e As DoWorkEventArgs)
        Try
            Thread.CurrentThread.CurrentUICulture = ShellHelper.CurrentUiCulture
            Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
            Dim app = CType(e.Argument, SmartyApp)
            ' The NotCompleted marker, keyed by app.Key and holding the app's name, stays set
            ' while the uninstall is under way. It is removed when the uninstaller can't start, or
            ' when InitAnalyzeForm moves on to the next app.
            If Not app.IsModernApp Then
                SmartySettings.SaveSetting("NotCompleted", app.Key, app.Name)
            End If
            ShowWaitWindow()
            ' A system component stops here unless the user has already agreed; a Yes in the
            ' dialog calls LaunchUninstall again with uninstallSystem True, which passes this
            ' check.
            If app.IsSystemComponent AndAlso Not SystemUninstall Then
                CloseWaitWindow()
                BeginInvoke(New MethodInvoker(Sub()
                                                  ShowFormInsideMyParent(
                                                      New DialogForm(IconType.Exclamation,
                                                                     My.Resources.System_components_It_s_not_rec & Environment.NewLine &
                                                                     My.Resources.Would_you_like_to_uninstall_it,
                                                                     DialogButtons.YesNo, False, Nothing) With {.Name = "DialogFormSystemComponent"},
                                                      AddressOf DialogFormClosed, True)
                                              End Sub))
                Exit Sub
            End If
            Dim appSilentCommand As String = app.QuietUninstallCommand
            ' The quiet command is used only when it is non-empty and no debugger is attached, so
            ' a debug session sees the normal uninstaller.
            Dim isSilent As Boolean = Not String.IsNullOrEmpty(appSilentCommand) AndAlso Not Debugger.IsAttached
            Dim command = If(isSilent, appSilentCommand, app.UninstallCommand)
            ' Modern apps run with a hidden window, and all others with a normal one.
            Dim uninstProc As Process = RunUninstaller(command, Not app.IsModernApp)


            ' If the quiet command fails to start, the normal uninstall command is tried once
            ' before giving up.
            If uninstProc Is Nothing AndAlso isSilent Then
                uninstProc = RunUninstaller(app.UninstallCommand, Not app.IsModernApp)
            End If

            If uninstProc IsNot Nothing Then
                ' The list holds the uninstaller and its child processes. If listing the children
                ' fails, the error is ignored and the wait covers the uninstaller alone.
                Dim childs As New List(Of Process)
                Try
                    childs.Add(uninstProc)
                    childs.AddRange(ServiceManager.GetChildProcesses(uninstProc))
                Catch
                End Try
                If childs.Any Then
                    TaskbarProgress.TaskbarHelper.SetState(TaskbarProgressBarState.Indeterminate)
                    Dim sw As New Stopwatch
                    sw.Start()
                    ' Polls every 300 ms until every tracked process has exited, which sets
                    ' _isPaused, or until 10 minutes have passed. A cancel kills and disposes them
                    ' all and marks the work as cancelled.
                    While Not _isPaused
                        ' Elapsed.Minutes is the minutes part of the time span; it reaches 10 long
                        ' before it would wrap at 60, so the loop ends after about ten minutes.
                        If sw.Elapsed.Minutes >= 10 Then
                            Exit While
                        End If
                        If worker.CancellationPending Then
                            childs.ForEach(Sub(p As Process) TryKill(p))
                            childs.ForEach(Sub(p As Process) p.Dispose())
                            e.Cancel = True
                            Exit Sub
                        End If
                        _isPaused = childs.All(Function(p As Process)
                                                   Return CheckProcessExited(p)
                                               End Function)
                        Thread.Sleep(300)
                    End While
                    sw.Stop()
                End If
                childs.ForEach(Sub(p As Process) p.Dispose())
                ' Windows Update and modern apps get no leftover scan: with another app queued the
                ' form resets for it, otherwise the window closes.
                If app.IsWindowsUpdate OrElse app.IsModernApp Then
                    CloseWaitWindow()
                    ' _allApps.Count - 1 > 0 means at least one app follows the current one; for
                    ' example, with 2 queued apps the test is 1 > 0.
                    If _allApps.Count - 1 > 0 Then
                        SetButtonAccess(True)
                        InitAnalyzeForm(True)
                    Else
                        EndAnalyzeCloseWindow(False)
                    End If
                Else
                    CloseWaitWindow()
                    ' A regular uninstall scans for what the uninstaller left, and a snapshot
                    ' uninstall scans and then cleans up; a forced one cleans up what its scan
                    ' found before.
                    BeginInvoke(New MethodInvoker(Sub()
                                                      If _cleanupMode OrElse SnapshotMode Then StartAnalysis() Else StartCleanup()
                                                  End Sub))
                End If
            Else
                ' The uninstaller could not be started by either command.
                CloseWaitWindow()
                If Not app.IsModernApp Then
                    SmartySettings.RemoveSetting("NotCompleted", app.Key)
                End If
                ' Unattended mode asks nothing: it goes on as Yes does and cleans up what its scan found.
                If _isReadOnlyMode Then
                    BeginInvoke(New MethodInvoker(AddressOf StartCleanup))
                    Exit Sub
                End If
                BeginInvoke(New MethodInvoker(Sub()
                                                  ShowFormInsideMyParent(New DialogForm(IconType.Exclamation, My.Resources.Uninstal_can_not_be_started & Environment.NewLine & My.Resources.Would_you_like_to_continue,
                                                                                        DialogButtons.YesNo, False) With {.Name = "DialogFormErrorUninstallError"},
                                                                         AddressOf DialogFormClosed)
                                              End Sub))
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            ' Resets the taskbar progress on every exit path, including cancel, each early Exit
            ' Sub and logged exceptions.
            TaskbarProgress.TaskbarHelper.SetState(TaskbarProgressBarState.NoProgress)
        End Try
    End Sub

    ''' <summary>
    ''' HasExited or Kill throws for a process that has exited or can't be accessed; the error is
    ''' dropped so one process doesn't stop the rest from being killed.
    ''' </summary>
    Private Sub TryKill(p As Process)
        Try
            If Not p.HasExited Then
                p.Kill()
            End If
        Catch
            'throw when process already exited
        End Try
    End Sub

    ''' <summary>
    ''' When HasExited throws, the process counts as exited, so a process whose state can't be read
    ''' doesn't hold the wait loop for the full ten minutes.
    ''' </summary>
    Private Function CheckProcessExited(p As Process) As Boolean
        Try
            Return p.HasExited
        Catch
            'throw when process already exited
        End Try
        Return True
    End Function

    ''' <summary>
    ''' First tries Process.Start with the split file name and arguments. A file part of three
    ''' characters or fewer, or any exception, falls back to the VB Shell function, and the process
    ''' id it returns is looked up. Returns Nothing when both attempts fail.
    ''' </summary>
    Private Function RunUninstaller(uninstallCommand As String, showWindow As Boolean) As Process
        Try
            Dim split As (String, String) = ShellNative.CommandLineParser.SplitCommandLine(uninstallCommand)
            If Not String.IsNullOrEmpty(split.Item1) AndAlso split.Item1.Length > 3 Then
                Dim newProcess As New Process
                newProcess.StartInfo.FileName = split.Item1
                newProcess.StartInfo.Arguments = split.Item2
                newProcess.StartInfo.WindowStyle = If(showWindow, ProcessWindowStyle.Normal, ProcessWindowStyle.Hidden)
                newProcess.Start()
                ' The half-second pause gives the new process time to start before the caller
                ' lists its children.
                Thread.Sleep(500)
                Return newProcess
            End If
        Catch
        End Try

        Try
            Return Process.GetProcessById(Shell(uninstallCommand,
                                                If(showWindow, AppWinStyle.NormalFocus, AppWinStyle.Hide)))
        Catch
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Makes the toolbar, bottom info panel and top panel visible and enables the toolbar.
    ''' </summary>
    Private Sub ShowBars()
        barAnalyze.Show()
        barAnalyze.Enabled = True
        panelBottomInfo.Show()
        panelTop.Show()
    End Sub

    ''' <summary>
    ''' Called when a DialogForm opened by UninstallWorkerDoWork closes; the dialog's Name tells
    ''' which question was answered, and any other name only shows the window and its bars again.
    ''' </summary>
    Public Sub DialogFormClosed(eventSender As Object, eventArgs As System.Windows.Forms.FormClosedEventArgs)
        Show()
        ShowBars()
        Dim senderForm = CType(eventSender, DialogForm)
        Select Case senderForm.Name
            Case "DialogFormSystemComponent"
                If senderForm.DialogResult = DialogResult.Yes Then
                    LaunchUninstall(_allApps(0), True)
                Else
                    EndAnalyzeCloseWindow(False)
                End If
            ' After a failed start, Yes goes on without the uninstaller, calling StartAnalysis in
            ' cleanup mode and StartCleanup otherwise; No closes the window.
            Case "DialogFormErrorUninstallError"
                If senderForm.DialogResult = DialogResult.Yes Then
                    If _cleanupMode Then
                        StartAnalysis()
                    Else
                        StartCleanup()
                    End If
                Else
                    EndAnalyzeCloseWindow(False)
                End If
        End Select
    End Sub

End Class
End Namespace
