' Drives the form's analyse-and-uninstall flow for the queue of apps in m_ListenerAttr, where item
' 0 is always the current app. The load handler sets control sizes and images, picks theme
' colours, reads the saved uninstall options and starts TimerStart. InitAnalyzeForm resets the
' form for the head of the queue, then either loads data on a snapshot BackgroundWorker or goes on
' to LaunchUninstall or StartAnalysis. LaunchUninstall runs UninstallWorkerDoWork on a second
' worker. That worker starts the uninstall command and polls the process and its children until
' they exit, time runs out or the worker is cancelled, then moves on with the queue through
' UI-thread calls. The dialog-close handlers turn the user's answer into another LaunchUninstall,
' StartAnalysis, StartCleanup or EndAnalyzeCloseWindow, and _ErrorAttr decides between analysis
' and cleanup.
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports DevComponents.DotNetBar
Imports SmartyApp
Imports ObjectListView = BrightIdeasSoftware.ObjectListView
Imports OLVColumn = BrightIdeasSoftware.OLVColumn
Imports AdvTree = DevComponents.AdvTree
Imports Element = DevComponents.AdvTree.Node
Imports ElementStyle = DevComponents.DotNetBar.ElementStyle
Imports eTreeAction = DevComponents.AdvTree.eTreeAction
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.DotNetBar.Metro.ColorTables
Imports System.Drawing.Drawing2D
Imports System.ServiceProcess
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix.Classes
Imports AlteRix.Common
Imports AlteRix.Managers
Imports AlteRix.Templates

Namespace AlteRix.Resolver
Partial Class CodeAttr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The whole load runs inside one Try, so any exception while laying out controls goes to
    ''' AnnotationAnnotationManager.Handle and skips every later step, including starting
    ''' TimerStart.
    ''' </summary>
    Public Sub FrmAnalyzeLoad(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            If AuthenticationAnnotationManager.NewCallback() Then ServerThread.SetCustomHeaderStyle(alist)
            ' The top panel is the icon height plus a scaled 5 pixels, and the logo is given the
            ' icon's width, so the logo fits the panel.
            panelTop.Height = SystemInformation.IconSize.Height + ConfigAnnotation.ScaleIntToCurrentDpi(5)
            picLogo.Width = SystemInformation.IconSize.Width
            Icon = My.Resources.smarty3d
            Const size As Integer = 24
            ' scaledSize is kept because CircularProgress is sized from it further down. Images
            ' are requested at a fixed 24, and the ImageList then stretches each one to
            ' scaledSize.
            Dim scaledSize = ConfigAnnotation.ScaleIntToCurrentDpi(size)
            imgList.ImageSize = New Size(scaledSize, scaledSize)
            ' Clearing first lets the keyed Add calls run on an empty list. The string keys are
            ' how these images are found by name later, so renaming one changes how it is looked
            ' up.
            imgList.Images.Clear()
            imgList.Images.Add("reg", ConfigAnnotation.GetImage("tools_reg_backup", 24))
            imgList.Images.Add("file", ConfigAnnotation.GetImage("analyze_file", 24))
            imgList.Images.Add("folder", ConfigAnnotation.GetImage("analyze_folder", 24))
            imgList.Images.Add("service", ConfigAnnotation.GetImage("analyze_services", 24))
            Const size2 As Integer = 16
            Dim scaledsize2 = ConfigAnnotation.ScaleIntToCurrentDpi(size2)
            imageListState.ImageSize = New Size(scaledsize2, scaledsize2)
            imageListState.Images.Add("unchecked", ConfigAnnotation.GetImage("list_unchecked", 16))
            imageListState.Images.Add("checked", ConfigAnnotation.GetImage("list_checked", 16))
            labelFileCount.Image = ConfigAnnotation.GetImage("analyze_folder", 24)
            labelRegistryCount.Image = ConfigAnnotation.GetImage("tools_reg_backup", 24)
            labelServiceCount.Image = ConfigAnnotation.GetImage("analyze_services", 24)
            lblElapsedTotal.Image = ConfigAnnotation.GetImage("analyze_elapsed_time", 24)
            btnForceUninstall.Image = ConfigAnnotation.GetImage("actions_force_uninstall", 32)
            btnSaveSnapshot.Image = ConfigAnnotation.GetImage("save_snapshot", 32)
            btnTreeView.Image = ConfigAnnotation.GetImage("analyze_tree_view", 32)
            btnListView.Image = ConfigAnnotation.GetImage("view_list", 32)
            btnReport.Image = ConfigAnnotation.GetImage("tools_report", 32)
            btnStop.Image = ConfigAnnotation.GetImage("stop", 32)
            btnNextApp.Image = ConfigAnnotation.GetImage("analyze_next_app", 32)

            ' The container is placed one pixel under the bar and its height is taken from the
            ' bar's bottom, so the bar's height must already be set when these two lines run.
            barAnalyze.Height = ConfigAnnotation.ScaleIntToCurrentDpi(47)
            panelContainer.Top = barAnalyze.Bottom + 1
            panelContainer.Height = Height - barAnalyze.Bottom

            panelBottomInfo.Height = ConfigAnnotation.ScaleIntToCurrentDpi(35)

            labelRecycle.Image = ConfigAnnotation.GetImage("actions_uninstall", 24)
            labelSecureDelete.Image = ConfigAnnotation.GetImage("security", 24)
            labelSecureDeleteWarning.Image = ConfigAnnotation.GetImage("broken", 24)
            labelRestore.Image = ConfigAnnotation.GetImage("tools_backup_system", 24)
            itemPanelUninstallOptions.Height = ConfigAnnotation.ScaleIntToCurrentDpi(34)
            itemPanelUninstallOptions.ItemSpacing = ConfigAnnotation.ScaleIntToCurrentDpi(5)
            ConfigAnnotation.ScaleSwitchSize(switchSecureDelete)
            ConfigAnnotation.ScaleSwitchSize(switchCreateRestorePoint)
            ConfigAnnotation.ScaleSwitchSize(switchRecycleBin)
            CircularProgress.Size = New Size(scaledSize, scaledSize)

            labelActiveTask.PaddingTop = ConfigAnnotation.ScaleIntToCurrentDpi(5)
            labelFileCount.PaddingTop = ConfigAnnotation.ScaleIntToCurrentDpi(5)
            labelRegistryCount.PaddingTop = ConfigAnnotation.ScaleIntToCurrentDpi(5)
            labelServiceCount.PaddingTop = ConfigAnnotation.ScaleIntToCurrentDpi(5)
            lblElapsedTotal.PaddingTop = ConfigAnnotation.ScaleIntToCurrentDpi(3)

            'apply margins
            switchSecureDelete.Margin.Top = ConfigAnnotation.ScaleIntToCurrentDpi(6)
            switchCreateRestorePoint.Margin.Top = ConfigAnnotation.ScaleIntToCurrentDpi(6)
            switchRecycleBin.Margin.Top = ConfigAnnotation.ScaleIntToCurrentDpi(6)

            labelRecycle.Margin.Top = ConfigAnnotation.ScaleIntToCurrentDpi(4)
            labelSecureDelete.Margin.Top = ConfigAnnotation.ScaleIntToCurrentDpi(4)
            labelSecureDeleteWarning.PaddingLeft = ConfigAnnotation.ScaleIntToCurrentDpi(3)
            labelRestore.Margin.Top = ConfigAnnotation.ScaleIntToCurrentDpi(4)

            ' Secure delete is on only when the stored value is exactly "1". The restore-point
            ' value is lower-cased before the compare, so "True" and "TRUE" both turn it on. The
            ' result is also kept in exceptionAttr.
            switchSecureDelete.Value = TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.Shredder, "CheckSecureDel") = "1"
            Dim restorePointSetting = TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.Shredder, "RestorPointOnUninstall")
            exceptionAttr = restorePointSetting.ToLowerInvariant() = "true"
            switchCreateRestorePoint.Value = exceptionAttr
            switchRecycleBin.Value = CollectionThread.IncludeFactory()

            alist.SelectedBackColor = ServerThread.OrderFactory()
            alist.SelectedForeColor = ServerThread.RunFactory()

            ' Under the Metro style with the VisualStudio2012Light parameters, every surface gets
            ' m_CodeGlobal.BackColor. Under any other style, the panels copy panelContainer's own
            ' first style colour so they all match it.
            If StyleManager.Style = eStyle.Metro AndAlso StyleManager.MetroColorGeneratorParameters.Equals(ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light) Then
                BackColor = AuthenticationAnnotationManager.m_CodeGlobal.BackColor
                alist.BackColor = AuthenticationAnnotationManager.m_CodeGlobal.BackColor
                myAdvTree.BackgroundStyle.BackColor = AuthenticationAnnotationManager.m_CodeGlobal.BackColor
                myAdvTree.BackgroundStyle.BackColor2 = Color.Empty
                barAnalyze.BackColor = AuthenticationAnnotationManager.m_CodeGlobal.BackColor
                panelBottomInfo.BackColor = AuthenticationAnnotationManager.m_CodeGlobal.BackColor
                panelBottomFiller.BackColor = AuthenticationAnnotationManager.m_CodeGlobal.BackColor
                panelContainer.BackColor = AuthenticationAnnotationManager.m_CodeGlobal.BackColor
                panelContainer.Style.BackColor1.Color = AuthenticationAnnotationManager.m_CodeGlobal.BackColor
                panelContainer.Style.BackColor2.Color = AuthenticationAnnotationManager.m_CodeGlobal.BackColor
                panelTop.Style.BackColor1.Color = AuthenticationAnnotationManager.m_CodeGlobal.BackColor
                barAnalyze.BackgroundStyle.BackColor = AuthenticationAnnotationManager.m_CodeGlobal.BackColor
                itemPanelUninstallOptions.BackgroundStyle.BackColor = AuthenticationAnnotationManager.m_CodeGlobal.BackColor
                itemPanelUninstallOptions.BackgroundStyle.BackColor2 = AuthenticationAnnotationManager.m_CodeGlobal.BackColor
                panelWaitUninstall.Style.BackColor1.Color = AuthenticationAnnotationManager.m_CodeGlobal.BackColor
                panelWaitUninstall.Style.BackColor2.Color = AuthenticationAnnotationManager.m_CodeGlobal.BackColor
            Else
                BackColor = panelContainer.Style.BackColor1.Color
                panelTop.Style.BackColor1.Color = panelContainer.Style.BackColor1.Color
                barAnalyze.BackgroundStyle.BackColor = panelContainer.Style.BackColor1.Color
                panelBottomInfo.BackColor = panelContainer.Style.BackColor1.Color
                panelBottomFiller.BackColor = panelContainer.Style.BackColor1.Color
                itemPanelUninstallOptions.BackgroundStyle.BackColor = panelContainer.Style.BackColor1.Color
                itemPanelUninstallOptions.BackgroundStyle.BackColor2 = panelContainer.Style.BackColor1.Color
                ServerThread.SetPanelBackColor(panelWaitUninstall)
                ServerThread.SetPanelBackColor(pnlLoading)
                lblWait.ForeColor = panelWaitUninstall.ForeColor
            End If

            ' Language resources are loaded before the title is built, so the title uses the
            ' loaded strings. In unattended mode (m_TokenizerAttr) the title gets the
            ' force-uninstall suffix.
            LoadLanguage()
            If m_TokenizerAttr Then
                Text = System.Windows.Forms.Application.ProductName + " - " + My.Resources.Force_Uninstall + " (" +
                       My.Resources.Force_Uninstall_Unattended_Mod + ")"
            Else
                Text = System.Windows.Forms.Application.ProductName
            End If
            FacadeGlobal.m_AlgoGlobal = True
            ' The fonts are applied after the lists are set up, so the tree and the list both end
            ' up with the loaded font.
            InistLists()
            ApplyListFont()
            ApplyMenuFont()

            ' The Equals check is case-sensitive. Raising the button's click switches to the tree
            ' view through the button's own handler instead of repeating that logic here.
            If TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.Shredder, "AnalyzeView").Equals("tree") Then
                btnTreeView.RaiseClick()
            End If

            ' This line is reached only when every step above succeeded.
            TimerStart.Start()
        Catch ex As System.Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A null font from LoadFont leaves the designer font in place. The same font goes to both the
    ''' tree and the list, so the two views stay alike.
    ''' </summary>
    Private Sub ApplyListFont()
        Try
            Dim font = ServerThread.LoadFont("List")
            If font Is Nothing Then Return
            myAdvTree.Font = font
            alist.Font = font
        Catch ex As System.Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ApplyMenuFont()
        Try
            Dim font = ServerThread.LoadFont("Menu")
            If font Is Nothing Then Return
            barAnalyze.Font = font
        Catch ex As System.Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the icon and name of the current app (item 0), so m_ListenerAttr must hold at least
    ''' one entry or Item(0) throws.
    ''' </summary>
    Private Sub ShowAppIcon()

        ShowAppIcon(m_ListenerAttr.Item(0).Icon32)
        ConfigFactory.SetControlText(lblApplicationTitle, m_ListenerAttr.Item(0).Name, Nothing)

    End Sub

    ''' <summary>
    ''' The timer fires at once (due time 0) and then every 1000 ms on a thread-pool thread, so
    ''' ShowElapsedTime runs off the UI thread. The AutoResetEvent is passed as the state argument,
    ''' and ElapseTimerEvent ignores it.
    ''' </summary>
    Private Sub InitElapseTimer()
        Dim autoEvent As New AutoResetEvent(False)
        m_VisitorAttr = New Threading.Timer(AddressOf ElapseTimerEvent, autoEvent, 0, 1000)
    End Sub

    ''' <summary>
    ''' Stops the ticks by setting both the due time and the period to Infinite, without disposing
    ''' the timer, so Change can start it again. Nothing happens once the form is disposed or
    ''' disposing.
    ''' </summary>
    Private Sub DisposeElapseTimer()
        If Not (Me.IsDisposed) AndAlso Not (Me.Disposing) Then
            If Not (m_VisitorAttr Is Nothing) Then
                m_VisitorAttr.Change(Threading.Timeout.Infinite, Threading.Timeout.Infinite)
            End If
        End If
    End Sub

    Private Sub ElapseTimerEvent(ByVal info As [Object])
        ShowElapsedTime()
    End Sub

    ''' <summary>
    ''' A null image shows the generic "apps" picture instead, so the logo is never left empty.
    ''' </summary>
    Private Sub ShowAppIcon(ByVal appImage As Image)
        Try
            If appImage Is Nothing Then
                picLogo.Image = ConfigAnnotation.GetImage("apps", 32)
            Else
                picLogo.Image = appImage
            End If
        Catch ex As System.Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' This pair must stay balanced: calling AttachHandlers twice without a RemoveHandlers in
    ''' between subscribes each handler twice, and each tree event would then run it twice.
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
    ''' Can be called from a worker thread. It re-posts itself to the UI thread with the same
    ''' nextApp value and returns before that queued call runs, so the body below always runs on the
    ''' UI thread.
    ''' </summary>
    Private Sub InitAnalyzeForm(Optional ByVal nextApp As Boolean = False)
        Try
            If InvokeRequired Then
                BeginInvoke(New System.Windows.Forms.MethodInvoker(Sub()
                                                                       InitAnalyzeForm(nextApp)
                                                                   End Sub))
                Return
            End If
            ' The tree roots and earlier results are reset before any app is loaded, so nothing
            ' from the previous app carries over.
            workerAttr = False
            myAdvTree.InitRootNodes()
            ClearAnalyzeResults()

            ' When nextApp is True, the finished app is dropped from the head of the queue and its
            ' "NotCompleted" marker is removed (modern apps never had one). For example, a queue
            ' of [A, B, C] becomes [B, C], and the code below then shows B.
            If nextApp Then
                btnForceUninstall.StopPulse()
                alist.Objects = Nothing
                If Not analysisResults Is Nothing Then analysisResults.Clear()
                If Not m_ListenerAttr(0).IsModernApp Then _
                    TokenAnnotationManager.RemoveSetting("NotCompleted", m_ListenerAttr(0).Key)
                m_ListenerAttr.RemoveAt(0)
            End If
            ShowResultCount()
            RemoveHandlers() 'remove handlers to increase performance
            pnlLoading.Hide()
            SetProgressCircleVisible(False)

            ' The Next button is shown only when more than one app is queued and the form is not
            ' unattended. With a count of 2 it is visible; with 1 it is hidden.
            btnNextApp.Visible = (m_ListenerAttr.Count > 1) AndAlso Not m_TokenizerAttr
            btnSaveSnapshot.Enabled = False
            ShowAppIcon()
            m_MockAttr = False
            policyAttr = False
            ' The snapshot flag is passed on first, and FillMethod's result then chooses the path.
            ' False means uninstall or analysis right away. True means the data is loaded on the
            ' snapshot worker.
            ValidateMethod(m_ListenerAttr(0).HasSnapshot) 'next check if a snapshot of an app with the same name exists
            If Not FillMethod() Then

                ' LaunchUninstall runs here with uninstallSystem left False, so a system component
                ' still leads to the confirmation dialog in UninstallWorkerDoWork.
                If _ErrorAttr AndAlso Not m_ListenerAttr(0).IsBroken Then '2 cases here:
                    'error in analysis and force uninstall, no need to inform user again run uninstall
                    'the app to force uninstall is not broken, so just continue to uninstall the app

                    LaunchUninstall(m_ListenerAttr(0))

                Else
                    StartAnalysis()
                End If
            Else
                ' Puts the form into a loading state: both views are disabled and Stop reads Close
                ' while the snapshot worker runs.
                SetProgressCircleVisible(True)
                lblElapsedTotal.Hide()
                pnlLoading.Text = My.Resources.Loading
                pnlLoading.Show()
                btnReport.Enabled = False
                labelActiveTask.Text = My.Resources.Loading
                lblq.Text = My.Resources.Processing_application + " (" + m_ListenerAttr(0).Name + ")"
                btnStop.Text = My.Resources.Close
                alist.Enabled = False
                myAdvTree.Enabled = False

                ' A fresh worker is built on every call, so the handlers attached below are never
                ' doubled. Its progress goes to AnalysisWorkerProgress, the same handler the
                ' analysis uses.
                _AccountAttr = New BackgroundWorker() With {
                    .WorkerSupportsCancellation = True,
                    .WorkerReportsProgress = True
                    }
                AddHandler _AccountAttr.DoWork, AddressOf SnapshotWorkerDoWork
                AddHandler _AccountAttr.ProgressChanged, AddressOf AnalysisWorkerProgress
                AddHandler _AccountAttr.RunWorkerCompleted, AddressOf SnapshotWorkerCompleted

                _AccountAttr.RunWorkerAsync()
            End If
            ' Repaints the bar after the visibility and enabled changes above.
            barAnalyze.Refresh()
        Catch ex As System.Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)

        End Try

    End Sub


    ''' <summary>
    ''' m_ServerAttr must be reset before the worker starts, because the worker's wait loop runs
    ''' until it becomes True. If it were still True from an earlier app, the wait would be skipped.
    ''' mapperAttr records whether a system component may be removed without asking.
    ''' </summary>
    Sub LaunchUninstall(ByVal app As SmartyApp, Optional ByVal uninstallSystem As Boolean = False)
        mapperAttr = uninstallSystem
        _AdapterAttr = New BackgroundWorker() With {.WorkerSupportsCancellation = True}
        AddHandler _AdapterAttr.DoWork, AddressOf UninstallWorkerDoWork

        m_ServerAttr = False
        _AdapterAttr.RunWorkerAsync(app)
        CircularProgress.IsRunning = True

    End Sub

    ''' <summary>
    ''' Runs on the worker thread. It sets that thread's UI culture first, so the My.Resources
    ''' strings it reads come out in the chosen language.
    ''' </summary>
    Sub UninstallWorkerDoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Threading.Thread.CurrentThread.CurrentUICulture = AuthenticationAnnotationManager.VerifyCallback()

            Dim currentworker As BackgroundWorker = CType(sender, BackgroundWorker)
            Dim app As SmartyApp = CType(e.Argument, SmartyApp)

            ' The "NotCompleted" marker (key to name) is written before the uninstaller starts. It
            ' is removed when the uninstaller cannot be started, or when InitAnalyzeForm moves to
            ' the next app.
            If Not app.IsModernApp Then TokenAnnotationManager.SaveSetting("NotCompleted", app.Key, app.Name)
            ShowWaitWindow()
            ' The dialog is shown on the UI thread. Its Name is what DialogFormClosed matches on,
            ' and a Yes there calls LaunchUninstall with uninstallSystem True, so this branch is
            ' skipped the second time.
            If app.IsSystemComponent AndAlso Not mapperAttr Then  'user cant uninstall a system component, if uninstall button is clicked, inform user
                CloseWaitWindow()
                Me.BeginInvoke(DirectCast(Sub()
                                              ShowFormInsideMyParent(
                                              New ProcessFactoryTemplate(LibToolDispID.MyMessageBoxURLSystemComponent,
                                                                             My.Resources.System_components_It_s_not_rec _
                                                                             & Environment.NewLine _
                                                                             & My.Resources.Would_you_like_to_uninstall_it,
                                                                             SubEditorType.YesNo, False, Nothing) With {
                                                                             .Name = "DialogFormSystemComponent"
                                                                             },
                                             AddressOf DialogFormClosed, True)
                                          End Sub, Global.System.Windows.Forms.MethodInvoker))
                Return
            Else
                ' The quiet command is used only when it is non-empty and no debugger is attached.
                ' If it fails to start, the normal command is tried once. If the quiet command is
                ' empty, isValid is False from the start and there is no second try.
                Dim commandToExecute As String = app.QuietUninstallCommand
                Dim isValid As Boolean = Not String.IsNullOrEmpty(commandToExecute)
                If isValid AndAlso Debugger.IsAttached Then isValid = False 'use normal uninstall for debugging
                Dim toExecute = If(isValid, commandToExecute, app.UninstallCommand)
                ' The showWindow argument is Not IsModernApp, so modern apps run with a hidden
                ' window.
                Dim uninstallProcess = RunUninstaller(toExecute, Not app.IsModernApp)
                If uninstallProcess Is Nothing Then
                    If isValid Then _
                        uninstallProcess = RunUninstaller(app.UninstallCommand, Not app.IsModernApp)
                End If
                If Not uninstallProcess Is Nothing Then
                    Dim processes = New List(Of Process)
                    ' Failures while listing child processes are swallowed, so the uninstaller
                    ' process added first is still waited on.
                    Try
                        processes.Add(uninstallProcess)
                        processes.AddRange(ProcManager.GetChildProcesses(uninstallProcess))
                    Catch

                    End Try

                    'Example: for steam games uninstall process is the Launcher.exe
                    'therefore the uninstall returns succefully -> so we must check for childprocesses here too
                    If processes.Any Then
                        'waiting for process to exit
                        ListAnnotationClass.SetState(TaskbarProgressBarState.Indeterminate)
                        ' Polls every 300 ms until all processes have exited, and gives up after
                        ' 10 minutes. Elapsed.Minutes is only the minutes part of the time, but
                        ' the loop leaves when it reaches 10, so that part never wraps.
                        Dim sw As New Stopwatch()
                        sw.Start()
                        While Not m_ServerAttr
                            If sw.Elapsed.Minutes >= 10 Then Exit While
                            ' On cancel, every process still running is killed and all are
                            ' disposed before returning. The Finally block still resets the
                            ' taskbar state.
                            If currentworker.CancellationPending Then 'check if the cancel button is pressed
                                processes.ForEach(Sub(p) TryKill(p))
                                processes.ForEach(Sub(p) p.Dispose())
                                e.Cancel = True
                                Return
                            End If

                            ' CheckProcessExited counts an unreadable process as exited, so a
                            ' process whose state cannot be queried does not keep the loop alive.
                            m_ServerAttr = processes.All(Function(p) CheckProcessExited(p))

                            Thread.Sleep(300)
                        End While
                        sw.Stop()
                    End If
                    processes.ForEach(Sub(p) p.Dispose())
                    ' For Windows Update entries and modern apps, the flow either closes or moves
                    ' on. With a count of 1 the window closes. With a count of 3, the test 3 - 1 >
                    ' 0 holds and InitAnalyzeForm(True) moves to the next app.
                    If app.IsWindowsUpdate OrElse app.IsModernApp Then

                        CloseWaitWindow()
                        If Not m_ListenerAttr.Count - 1 > 0 Then
                            EndAnalyzeCloseWindow(False)

                        Else
                            SetButtonAccess(True)
                            InitAnalyzeForm(True)
                        End If

                    Else
                        ' All other apps go on to FinishUninstallClose, which is marshalled to the
                        ' UI thread.
                        CloseWaitWindow()
                        Me.BeginInvoke(DirectCast(AddressOf FinishUninstallClose, Global.System.Windows.Forms.MethodInvoker))
                    End If
                Else
                    ' The uninstaller could not be started at all. The marker is removed and the
                    ' same app is set up again (nextApp False), so the queue is left as it was.
                    CloseWaitWindow()
                    If Not app.IsModernApp Then TokenAnnotationManager.RemoveSetting("NotCompleted", app.Key)
                    Me.BeginInvoke(DirectCast(Sub()
                                                  InitAnalyzeForm(False)
                                              End Sub,
    Global.System.Windows.Forms.MethodInvoker))
                End If
            End If

            Return
        Catch ex As System.Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            Return
        Finally
            ' Runs on every exit path, including the system-component return and the cancel
            ' return, so the taskbar never stays in the indeterminate state.
            ListAnnotationClass.SetState(TaskbarProgressBarState.NoProgress)
        End Try
    End Sub

    ''' <summary>
    ''' Exceptions are ignored because the process may exit between the HasExited check and Kill.
    ''' </summary>
    Private Sub TryKill(ByVal p As Process)
        Try
            If p.HasExited = False Then p.Kill() 'kill to save time
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Returns True whenever HasExited throws, so the caller's wait loop treats that process as
    ''' finished.
    ''' </summary>
    Private Function CheckProcessExited(ByVal p As Process) As Boolean
        Try
            Return p.HasExited
        Catch
        End Try

        Return True
    End Function

    ''' <summary>
    ''' First tries splitting the command into a file and its arguments, and starts it only when the
    ''' file part is longer than 3 characters. If that part is empty or too short, or if the start
    ''' throws, the whole command line is run through Shell instead. Returns Nothing when both
    ''' attempts fail.
    ''' </summary>
    Private Function RunUninstaller(ByVal uninstallCommand As String, ByVal showWindow As Boolean) As Process
        Try
            Dim tuple = WriterThreadResolver.SplitCommandLine(uninstallCommand)
            If Not String.IsNullOrEmpty(tuple.Item1) AndAlso tuple.Item1.Length > 3 Then

                Dim myProcess As New Process With {.StartInfo = New ProcessStartInfo(tuple.Item1, tuple.Item2)}
                myProcess.StartInfo.WindowStyle = If(showWindow, ProcessWindowStyle.Normal, ProcessWindowStyle.Hidden)
                myProcess.Start()
                ' The half-second pause gives the new process time to start before the caller
                ' looks for its child processes.
                System.Threading.Thread.Sleep(500)
                Return myProcess
            End If
        Catch
        End Try

        Try
            Dim uninstallProcessId = Shell(uninstallCommand, If(showWindow, AppWinStyle.NormalFocus, AppWinStyle.Hide))
            ' Shell returns a process ID. GetProcessById throws if that process has already
            ' exited, and the method then returns Nothing.
            Return Process.GetProcessById(uninstallProcessId)
        Catch
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Re-shows and re-enables the bar and the top and bottom panels. Both dialog-close handlers
    ''' call it right after Show().
    ''' </summary>
    Private Sub ShowBars()
        barAnalyze.Show()
        barAnalyze.Enabled = True
        panelBottomInfo.Show()
        panelTop.Show()
    End Sub

    ''' <summary>
    ''' Chooses the next step from the closed dialog's Name. For the system-component dialog, Yes
    ''' retries the uninstall with uninstallSystem True. For the uninstall-error dialog, Yes runs
    ''' analysis when _ErrorAttr is set and cleanup otherwise. Any other answer closes the form, and
    ''' any other Name only shows the form again.
    ''' </summary>
    Public Sub DialogFormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs)
        Show()
        ShowBars()
        Dim f = DirectCast(eventSender, ProcessFactoryTemplate)
        Select Case f.Name
            Case "DialogFormSystemComponent"
                If f.DialogResult = DialogResult.Yes Then

                    LaunchUninstall(m_ListenerAttr(0), True)
                Else
                    EndAnalyzeCloseWindow(False)
                End If
            Case "DialogFormErrorUninstallError"
                'after uninstall error happened
                If f.DialogResult = DialogResult.Yes Then
                    If _ErrorAttr Then 'error during uninstall
                        StartAnalysis()
                    Else
                        StartCleanup()
                    End If
                Else
                    EndAnalyzeCloseWindow(False)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' OK applies the same _ErrorAttr choice between analysis and cleanup as the uninstall-error
    ''' dialog. Any other result closes the form.
    ''' </summary>
    Public Sub UnableToMonitorFormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs)

        Show()
        ShowBars()
        Dim f = DirectCast(eventSender, InvocationThread)
        If f.DialogResult = DialogResult.OK Then
            If _ErrorAttr Then 'error during uninstall
                StartAnalysis()
            Else
                StartCleanup()
            End If
        Else
            EndAnalyzeCloseWindow(False)
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of ShowWaitWindow: hides the wait panel and re-enables the buttons. Errors are
    ''' reported rather than thrown, so callers on the worker thread carry on.
    ''' </summary>
    Private Sub CloseWaitWindow()
        Try
            ConfigFactory.SetControlVisible(panelWaitUninstall, False)
            SetButtonAccess(True)
        Catch ex As System.Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The position shown is always 1, because the current app is always item 0; the total is the
    ''' queue count. A name longer than 25 characters is cut to its first 23 plus "...". A
    ''' 30-character name therefore shows as 26 characters.
    ''' </summary>
    Private Sub ShowWaitWindow()
        Dim appname = m_ListenerAttr(0).Name
        If appname.Length > 25 Then appname = appname.Substring(0, 23) & "..."
        ConfigFactory.SetControlText(labelActiveTask,
                               String.Format(My.Resources.Processing_application_0_of_1, 1, m_ListenerAttr.Count) + " (" +
                               appname + ")", Nothing)
        ConfigFactory.SetControlVisible(panelWaitUninstall, True)
        SetButtonAccess(False)
    End Sub

End Class
End Namespace
