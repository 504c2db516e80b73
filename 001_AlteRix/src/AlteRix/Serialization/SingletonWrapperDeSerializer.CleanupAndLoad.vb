' Runs an analyze-then-clean-up sequence for a queue of applications held in
' m_RepositorySingleton, where every method here works on item 0 as the current application.
' InitAnalyzeForm resets the window for that item and then does one of three things: it launches
' an uninstall, starts an analysis, or runs a snapshot BackgroundWorker. ReportResults pushes
' results not yet shown through a worker's progress channel, and AnalysisWorkerCompleted may open
' the clean-up form. Child forms are embedded by ShowFormInsideMyParent, and their FormClosed
' handlers decide whether to advance with InitAnalyzeForm(True) or close the window. Flags such as
' infoSingleton, _MockSingleton, creatorSingleton and processorSingleton carry decisions between
' these handlers.
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports SmartyApp
Imports System.IO
Imports System.Linq
Imports System.Threading
Imports Microsoft.Win32
Imports DevComponents.DotNetBar.Metro
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports System.ComponentModel

Namespace AlteRix.Serialization
Partial Friend Class SingletonWrapperDeSerializer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the file, registry and service results for the current application; each result's
    ''' Shown flag lets ReportResults send only what was added since its last call, and
    ''' InitAnalyzeForm clears it when moving to the next application.
    ''' </summary>
    Private Property analysisResults As SmartyResults


    ''' <summary>
    ''' Collects unshown results from all three lists, fills in file sizes, marks everything
    ''' collected as shown, then reports it with progress value 0 together with the tree node tuples
    ''' built from the same list.
    ''' </summary>
    Private Sub ReportResults(worker As BackgroundWorker, cancellation As CancellationToken)
        Try
            If analysisResults.HasNewResults Then
                Dim newResults As New List(Of AnalyzeResult)
                ' newfiles is a deferred query, enumerated once here via AddRange and again by the
                ' loop below; both passes see the same items because Shown is set only after the
                ' loop.
                Dim newfiles = analysisResults.FileResults.Where(Function(r) ((Not r.Shown)))
                newResults.AddRange(newfiles.OfType(Of AnalyzeResult).ToList())
                newResults.AddRange(analysisResults.RegistryResults.Where(Function(r) ((Not r.Shown))).OfType(Of AnalyzeResult).ToList())
                newResults.AddRange(analysisResults.ServiceResults.Where(Function(r) ((Not r.Shown))).OfType(Of AnalyzeResult).ToList())
                ' Cancellation is checked before each file; returning here skips the Shown update,
                ' so these results stay unshown and a later call picks them up again.
                For Each file In newfiles
                    If cancellation.IsCancellationRequested Then
                        Return
                    End If
                    Dim size = ListenerSingletonConsumer.GetSizeOf(file.PathToFile)
                    file.Size = size
                Next

                ' Marking shown after reporting is collected means, for example, 5 file results
                ' with 3 already shown yield 2 now, and if the list grows to 7 the next call
                ' yields only the 2 new ones.
                newResults.ForEach(Sub(r) r.Shown = True)
                worker.ReportProgress(0, New [Property](newResults, StructWrapper.GetNodeTuples(newResults, workerSingleton)))
            End If

        Catch ex As Exception
            ' Exceptions go to the shared handler instead of escaping the worker thread.
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A cancelled run does nothing here; a Nothing result counts as False for ShowEndAnalyze.
    ''' </summary>
    Private Sub AnalysisWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If Not e.Cancelled Then
            ShowEndAnalyze(e.Result IsNot Nothing AndAlso CBool(e.Result))
            ' The clean-up form opens automatically only when PushMethod() is True and
            ' processorSingleton is False.
            If PushMethod() AndAlso Not processorSingleton Then
                StartCleanup()
            End If
        End If
    End Sub

    Private Sub StartCleanup()
        ShowFormInsideMyParent(New ProductCollectionDescriptor(m_RepositorySingleton(0), analysisResults, creatorSingleton, _ClientSingleton), AddressOf CleanUpFormClosed, True)
    End Sub

    ''' <summary>
    ''' Turns a Form into a child control of this window. Full-window mode hides the bars and docks
    ''' the form into panelContainer; otherwise it disables barAnalyze and overlays the form across
    ''' the window's full width, vertically centered. The close handler is attached so that closing
    ''' the form routes control back here.
    ''' </summary>
    Private Sub ShowFormInsideMyParent(form As Form, closeHandler As FormClosedEventHandler, Optional fullWindow As Boolean = True)
        form.BackColor = panelContainer.Style.BackColor1.Color
        ' A Form must stop being top-level before it can be given a control Parent; WinForms
        ' rejects a top-level form as a child.
        form.TopLevel = False
        form.FormBorderStyle = FormBorderStyle.None
        If fullWindow Then
            barAnalyze.Hide()
            panelBottomInfo.Hide()
            itemPanelUninstallOptions.Hide()
            panelTop.Hide()
            form.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            form.Parent = panelContainer
            form.Dock = DockStyle.Fill
        Else
            barAnalyze.Enabled = False
            form.Anchor = AnchorStyles.None
            form.Parent = Me
            ' For example, Height 601 with a form of 200 gives 300.5 - 100 = 200.5, which CInt
            ' rounds to even, giving 200.
            form.Location = New Point(0, CInt(Me.Height / 2 - form.Height / 2))
            form.Width = Me.Width
            form.BackColor = AssetItem()
        End If
        AddHandler form.FormClosed, closeHandler
        form.BringToFront()
        form.Show()
    End Sub

    ''' <summary>
    ''' The sender must be a ContextSingletonProducer, otherwise the CType throws. An OK result is
    ''' remembered in _MockSingleton and proceeds as a confirmed uninstall; any other result
    ''' restores the bars and buttons.
    ''' </summary>
    Public Sub ConfirmFormClosed(eventSender As Object, eventArgs As FormClosedEventArgs)
        Dim frm = CType(eventSender, ContextSingletonProducer)
        _MockSingleton = frm.DialogResult = DialogResult.OK
        If Not _MockSingleton Then
            ShowBars()
            SetButtonAccess(True)
        Else
            ForceUninstallOrClose(_MockSingleton)
        End If
    End Sub

    ''' <summary>
    ''' Also called directly by ForceUninstallOrClose with Me as sender, in which case this window's
    ''' own DialogResult decides infoSingleton. On OK the current application's snapshot file is
    ''' deleted if present, and the application is added to _ServiceSingleton.
    ''' </summary>
    Public Sub CleanUpFormClosed(eventSender As Object, eventArgs As FormClosedEventArgs)
        Dim frm = CType(eventSender, Form)
        infoSingleton = frm.DialogResult = DialogResult.OK

        If infoSingleton Then
            Dim snapshot = m_RepositorySingleton(0).PathToSnapshot
            If (Not String.IsNullOrEmpty(snapshot)) AndAlso File.Exists(snapshot) Then
                File.Delete(snapshot)
            End If
            _ServiceSingleton.Add(m_RepositorySingleton(0))
        End If

        ' Count - 1 > 0 means another application follows the current one. For example, with Count
        ' 2 and infoSingleton True, InitAnalyzeForm(True) drops item 0 and starts the next
        ' application; with Count 1 the window closes.
        If m_RepositorySingleton.Count - 1 > 0 And (infoSingleton OrElse _MockSingleton OrElse creatorSingleton) Then
            SetButtonAccess(True)
            InitAnalyzeForm(True)
        Else
            EndAnalyzeCloseWindow(False)
        End If
    End Sub

    ''' <summary>
    ''' Buttons are disabled first; confirmation is shown as a centered overlay unless
    ''' creatorSingleton is set, in which case it is skipped as if confirmed.
    ''' </summary>
    Private Sub ConfirmForceUninstall()
        Try
            SetButtonAccess(False)
            If Not creatorSingleton Then
                ShowFormInsideMyParent(New ContextSingletonProducer(m_RepositorySingleton(0).Name, processorSingleton), AddressOf ConfirmFormClosed, False)
            Else
                ForceUninstallOrClose(True)
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' When not confirmed and processorSingleton is set, an application no longer found in the
    ''' registry by its Key is treated as finished through CleanUpFormClosed. Otherwise the window
    ''' is re-enabled and shown. When confirmed, processorSingleton opens the full-window clean-up
    ''' form; otherwise the current application is uninstalled.
    ''' </summary>
    Private Sub ForceUninstallOrClose(uninstallConfirmed As Boolean)
        If Not uninstallConfirmed Then
            If processorSingleton And Not ProxySingletonProducer.AppInRegistry(m_RepositorySingleton(0).Key) Then
                CleanUpFormClosed(Me, New FormClosedEventArgs(CloseReason.None))
            Else
                SetButtonAccess(True)
                MyBase.Show()
            End If
        Else
            If processorSingleton Then
                ShowFormInsideMyParent(New ProductCollectionDescriptor(m_RepositorySingleton(0), analysisResults, creatorSingleton, _ClientSingleton), AddressOf CleanUpFormClosed)
            Else
                LaunchUninstall(m_RepositorySingleton(0), False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False while _ComposerSingleton is Nothing, so it can be called before any analysis
    ''' worker exists.
    ''' </summary>
    Private Function IsAnalysisWorkerBusy() As Boolean
        Return Not (_ComposerSingleton Is Nothing) AndAlso _ComposerSingleton.IsBusy
    End Function


    ''' <summary>
    ''' Failures are only reported; e.Cancel is left untouched, so the window still closes.
    ''' </summary>
    Private Sub FrmAnalyzeFormClosing(sender As Object, e As FormClosingEventArgs)
        Try
            SaveListViewState(alist)
        Catch eX As Exception
            AlgoSingletonProducer.Handle(eX, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sizes controls from the current DPI, loads images, applies theme colors, loads language
    ''' text, then widens buttons and restores the saved view. Any exception aborts the remaining
    ''' steps, including TimerStart.
    ''' </summary>
    Public Sub FrmAnalyzeLoad(eventSender As Object, eventArgs As EventArgs)
        Try
            If MethodSerializer.PatchRecord() Then
                SetCustomHeaderStyle(alist)
            End If
            panelTop.Height = SystemInformation.IconSize.Height + ScaleIntToCurrentDpi(10)
            picLogo.Width = SystemInformation.IconSize.Width

            Icon = My.Resources.smarty3d

            Dim imageSize = ScaleIntToCurrentDpi(24)
            imgList.ImageSize = New Size(imageSize, imageSize)
            ' Cleared before adding so a repeated load does not collide with existing keys; images
            ' are looked up later by these exact key strings.
            imgList.Images.Clear()
            imgList.Images.Add("reg", GetImage("tools_reg_backup", OLECMDEXECOPT.Size24))
            imgList.Images.Add("file", GetImage("analyze_file", OLECMDEXECOPT.Size24))
            imgList.Images.Add("folder", GetImage("analyze_folder", OLECMDEXECOPT.Size24))
            imgList.Images.Add("service", GetImage("analyze_services", OLECMDEXECOPT.Size24))
            Dim stateImageSize = ScaleIntToCurrentDpi(16)
            imageListState.ImageSize = New Size(stateImageSize, stateImageSize)
            imageListState.Images.Add("unchecked", GetImage("list_unchecked", OLECMDEXECOPT.Size16))
            imageListState.Images.Add("checked", GetImage("list_checked", OLECMDEXECOPT.Size16))
            labelFileCount.Image = GetImage("analyze_folder", OLECMDEXECOPT.Size24)
            labelRegistryCount.Image = GetImage("tools_reg_backup", OLECMDEXECOPT.Size24)
            labelServiceCount.Image = GetImage("analyze_services", OLECMDEXECOPT.Size24)
            lblElapsedTotal.Image = GetImage("analyze_elapsed_time", OLECMDEXECOPT.Size24)
            btnForceUninstall.Image = GetImage("actions_force_uninstall", OLECMDEXECOPT.Size32)
            btnSaveSnapshot.Image = GetImage("save_snapshot", OLECMDEXECOPT.Size32)
            btnTreeView.Image = GetImage("analyze_tree_view", OLECMDEXECOPT.Size32)
            btnListView.Image = GetImage("view_list", OLECMDEXECOPT.Size32)
            btnReport.Image = GetImage("tools_report", OLECMDEXECOPT.Size32)
            btnStop.Image = GetImage("stop", OLECMDEXECOPT.Size32)
            btnNextApp.Image = GetImage("analyze_next_app", OLECMDEXECOPT.Size32)

            barAnalyze.Height = ScaleIntToCurrentDpi(50)
            ' The container starts 1 pixel below the bar, and its height is the form height minus
            ' the bar's bottom edge.
            panelContainer.Top = barAnalyze.Bottom + 1
            panelContainer.Height = Me.Height - barAnalyze.Bottom

            panelBottomInfo.Height = ScaleIntToCurrentDpi(35)
            labelRecycle.Image = GetImage("actions_uninstall", OLECMDEXECOPT.Size24)
            labelRestore.Image = GetImage("tools_backup_system", OLECMDEXECOPT.Size24)

            itemPanelUninstallOptions.Height = ScaleIntToCurrentDpi(34)
            itemPanelUninstallOptions.ItemSpacing = ScaleIntToCurrentDpi(5)

            ScaleSwitchSize(switchCreateRestorePoint)
            ScaleSwitchSize(switchRecycleBin)

            CircularProgress.Size = New Size(imageSize, imageSize)
            labelActiveTask.PaddingTop = ScaleIntToCurrentDpi(5)
            labelFileCount.PaddingTop = ScaleIntToCurrentDpi(5)
            labelRegistryCount.PaddingTop = ScaleIntToCurrentDpi(5)
            labelServiceCount.PaddingTop = ScaleIntToCurrentDpi(5)

            lblElapsedTotal.PaddingTop = ScaleIntToCurrentDpi(3)
            switchCreateRestorePoint.Margin.Top = ScaleIntToCurrentDpi(6)
            switchRecycleBin.Margin.Top = ScaleIntToCurrentDpi(6)
            labelRecycle.Margin.Top = ScaleIntToCurrentDpi(4)
            labelRestore.Margin.Top = ScaleIntToCurrentDpi(4)

            ' Any stored value other than "true", ignoring case, turns restore points off.
            _ClientSingleton = ServiceCollectionDescriptor.GetSetting(0, "RestorPointOnUninstall").ToLowerInvariant = "true"
            switchCreateRestorePoint.Value = _ClientSingleton
            switchRecycleBin.Value = ListenerSingletonConsumer.RestartItem()

            alist.SelectedBackColor = SetupItem()
            alist.SelectedForeColor = SelectItem()

            ' Only the Metro style with the VisualStudio2012Light palette uses
            ' listenerSerializer's BackColor for every panel; all other styles copy
            ' panelContainer's BackColor1 instead.
            If StyleManager.Style = DevComponents.DotNetBar.eStyle.Metro Then
                If StyleManager.MetroColorGeneratorParameters.Equals(DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light) Then
                    BackColor = MethodSerializer.listenerSerializer.BackColor
                    alist.BackColor = MethodSerializer.listenerSerializer.BackColor
                    myAdvTree.BackgroundStyle.BackColor = MethodSerializer.listenerSerializer.BackColor
                    myAdvTree.BackgroundStyle.BackColor2 = Color.Empty
                    barAnalyze.BackColor = MethodSerializer.listenerSerializer.BackColor
                    panelBottomInfo.BackColor = MethodSerializer.listenerSerializer.BackColor
                    panelBottomFiller.BackColor = MethodSerializer.listenerSerializer.BackColor
                    panelContainer.BackColor = MethodSerializer.listenerSerializer.BackColor
                    panelContainer.Style.BackColor1.Color = MethodSerializer.listenerSerializer.BackColor
                    panelContainer.Style.BackColor2.Color = MethodSerializer.listenerSerializer.BackColor
                    panelTop.Style.BackColor1.Color = MethodSerializer.listenerSerializer.BackColor
                    barAnalyze.BackgroundStyle.BackColor = MethodSerializer.listenerSerializer.BackColor
                    itemPanelUninstallOptions.BackgroundStyle.BackColor = MethodSerializer.listenerSerializer.BackColor
                    itemPanelUninstallOptions.BackgroundStyle.BackColor2 = MethodSerializer.listenerSerializer.BackColor
                    panelWaitUninstall.Style.BackColor1.Color = MethodSerializer.listenerSerializer.BackColor
                    panelWaitUninstall.Style.BackColor2.Color = MethodSerializer.listenerSerializer.BackColor

                    ' Jumps past the generic coloring block so both theme paths continue with
                    ' language loading and the rest of the setup.
                    GoTo LL_LanguageControl
                End If
            End If

            BackColor = panelContainer.Style.BackColor1.Color
            panelTop.Style.BackColor1.Color = panelContainer.Style.BackColor1.Color
            barAnalyze.BackgroundStyle.BackColor = panelContainer.Style.BackColor1.Color
            panelBottomInfo.BackColor = panelContainer.Style.BackColor1.Color
            panelBottomFiller.BackColor = panelContainer.Style.BackColor1.Color
            itemPanelUninstallOptions.BackgroundStyle.BackColor = panelContainer.Style.BackColor1.Color
            itemPanelUninstallOptions.BackgroundStyle.BackColor2 = panelContainer.Style.BackColor1.Color

            SetPanelBackColor(panelWaitUninstall)
            SetPanelBackColor(pnlLoading)
            lblWait.ForeColor = panelWaitUninstall.ForeColor
LL_LanguageControl:
            LoadLanguage()

            ' Runs after LoadLanguage, so the padding is added to whatever size each button has at
            ' this point.
            btnForceUninstall.FixedSize = AdjustButtonSize(btnForceUninstall)
            btnSaveSnapshot.FixedSize = AdjustButtonSize(btnSaveSnapshot)
            btnReport.FixedSize = AdjustButtonSize(btnReport)
            btnNextApp.FixedSize = AdjustButtonSize(btnNextApp)
            btnListView.FixedSize = AdjustButtonSize(btnListView)
            btnTreeView.FixedSize = AdjustButtonSize(btnTreeView)
            btnStop.FixedSize = AdjustButtonSize(btnStop)
            If (creatorSingleton) Then
                Me.Text = Application.ProductName & " - " & My.Resources.Resources.Force_Uninstall & " (" & My.Resources.Resources.Force_Uninstall_Unattended_Mod & ")"
            Else
                Me.Text = Application.ProductName
            End If
            IdentifierSerializer._CustomerSerializer = True
            InistLists()
            ApplyListFont()
            ApplyMenuFont()

            ' The comparison is case-sensitive; a "tree" setting switches views by raising the
            ' button's own click, reusing its handler.
            If ServiceCollectionDescriptor.GetSetting(0, "AnalyzeView").Equals("tree") Then
                btnTreeView.RaiseClick()
            End If
            TimerStart.Start()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Adds scaled padding to the width only; for example, if ScaleIntToCurrentDpi(5) returns 5, an
    ''' 80-pixel button becomes 85.
    ''' </summary>
    Private Function AdjustButtonSize(button As DevComponents.DotNetBar.ButtonItem) As Size
        Return New Size(button.Size.Width + ScaleIntToCurrentDpi(5), button.Size.Height)
    End Function

    ''' <summary>
    ''' A Nothing font leaves the current fonts in place; otherwise the tree and the list share the
    ''' same Font instance.
    ''' </summary>
    Private Sub ApplyListFont()
        Try
            Dim list = LoadFont("List")
            If list Is Nothing Then
                Return
            End If
            myAdvTree.Font = list
            alist.Font = list
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ApplyMenuFont()
        Try
            Dim f2 = LoadFont("Menu")
            If f2 Is Nothing Then
                Return
            End If
            barAnalyze.Font = f2
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the icon and title of the current application at item 0.
    ''' </summary>
    Private Sub ShowAppIcon()
        ShowAppIcon(m_RepositorySingleton(0).Icon32)
        ProductItem.SetControlText(lblApplicationTitle, m_RepositorySingleton(0).Name, Nothing)
    End Sub

    ''' <summary>
    ''' The System.Threading.Timer fires immediately (due time 0) and then every 1000 ms, with
    ''' callbacks on thread-pool threads, so ShowElapsedTime is entered off the UI thread.
    ''' </summary>
    Private Sub InitElapseTimer()
        Dim autoEvent As System.Threading.AutoResetEvent = New System.Threading.AutoResetEvent(False)
        prototypeSingleton = New System.Threading.Timer(AddressOf ElapseTimerEvent, autoEvent, 0, 1000)
    End Sub

    ''' <summary>
    ''' Stops the timer by setting both periods to Infinite rather than disposing it; skipped once
    ''' the form is disposed or disposing, and the ?. tolerates a timer never created.
    ''' </summary>
    Private Sub DisposeElapseTimer()
        If Not Me.IsDisposed AndAlso Not Disposing Then
            prototypeSingleton?.Change(Timeout.Infinite, Timeout.Infinite)
        End If
    End Sub

    Private Sub ElapseTimerEvent(info As Object)
        ShowElapsedTime()
    End Sub

    ''' <summary>
    ''' Falls back to the generic "apps" image when the application has no icon.
    ''' </summary>
    Private Sub ShowAppIcon(appImage As Image)
        Try
            If appImage Is Nothing Then
                picLogo.Image = GetImage("apps", OLECMDEXECOPT.Size32)
                Return
            End If
            picLogo.Image = appImage
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Must stay paired with AttachHandlers: each AddHandler adds one subscription and each
    ''' RemoveHandler removes one, so attaching twice would run the handlers twice per event.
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
    ''' Marshals itself onto the UI thread with BeginInvoke, which returns at once. It then resets
    ''' the views and, when nextApp is set, drops item 0. It then chooses an uninstall, an analysis,
    ''' or a snapshot load for the new item 0.
    ''' </summary>
    Private Sub InitAnalyzeForm(Optional nextApp As Boolean = False)
        Try
            If InvokeRequired Then
                BeginInvoke(New MethodInvoker(Sub() InitAnalyzeForm(nextApp)))
                Return
            End If
            expressionSingleton = False
            myAdvTree.InitRootNodes()
            ClearAnalyzeResults()
            If nextApp Then
                btnForceUninstall.StopPulse()
                alist.Objects = Nothing
                analysisResults?.Clear()
                If (Not m_RepositorySingleton(0).IsModernApp) Then
                    ' Must run before RemoveAt(0), because afterwards index 0 refers to a
                    ' different application.
                    ServiceCollectionDescriptor.RemoveSetting("NotCompleted", m_RepositorySingleton.Item(0).Key)
                End If
                ' CleanUpFormClosed advances only when more than one entry exists, so index 0 is
                ' still valid for the code below.
                m_RepositorySingleton.RemoveAt(0)
            End If
            ShowResultCount()
            RemoveHandlers()
            pnlLoading.Hide()
            SetProgressCircleVisible(False)
            ' For example, with three queued applications the button shows unless creatorSingleton
            ' is set; with one it is hidden.
            btnNextApp.Visible = m_RepositorySingleton.Count > 1 AndAlso Not creatorSingleton
            btnSaveSnapshot.Enabled = False
            ShowAppIcon()
            infoSingleton = False
            UpdateMethod(m_RepositorySingleton(0).HasSnapshot)
            If processorSingleton AndAlso Not m_RepositorySingleton(0).IsBroken Then
                LaunchUninstall(m_RepositorySingleton(0), False)
            ElseIf Not PushMethod() Then
                StartAnalysis()
            Else
                SetProgressCircleVisible(True)
                lblElapsedTotal.Hide()
                pnlLoading.Text = My.Resources.Resources.Loading
                pnlLoading.Show()
                btnReport.Enabled = False
                labelActiveTask.Text = My.Resources.Resources.Loading

                lblq.Text = My.Resources.Resources.Processing_application & " (" & m_RepositorySingleton(0).Name & ")"
                btnStop.Text = My.Resources.Resources.Close
                alist.Enabled = False
                myAdvTree.Enabled = False
                ' A new worker is created for each snapshot load, and its progress and completion
                ' events go to AnalysisWorkerProgress and SnapshotWorkerCompleted.
                resolverSingleton = New BackgroundWorker With {.WorkerSupportsCancellation = True, .WorkerReportsProgress = True}
                AddHandler resolverSingleton.DoWork, AddressOf SnapshotWorkerDoWork
                AddHandler resolverSingleton.ProgressChanged, AddressOf AnalysisWorkerProgress
                AddHandler resolverSingleton.RunWorkerCompleted, AddressOf SnapshotWorkerCompleted
                resolverSingleton.RunWorkerAsync()

            End If
            barAnalyze.Refresh()
        Catch eX As Exception
            AlgoSingletonProducer.Handle(eX, Nothing, True, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Stores the system-uninstall choice in modelSingleton, resets _ProcessSingleton, and runs
    ''' UninstallWorkerDoWork with the app as its argument. RunWorkerAsync returns immediately, so
    ''' the spinner starts while the work runs.
    ''' </summary>
    Public Sub LaunchUninstall(app As SmartyApp, Optional uninstallSystem As Boolean = False)
        modelSingleton = uninstallSystem
        _UtilsSingleton = New BackgroundWorker With {.WorkerSupportsCancellation = True}
        AddHandler _UtilsSingleton.DoWork, AddressOf UninstallWorkerDoWork
        _ProcessSingleton = False
        _UtilsSingleton.RunWorkerAsync(app)
        CircularProgress.IsRunning = True
    End Sub
End Class
End Namespace
