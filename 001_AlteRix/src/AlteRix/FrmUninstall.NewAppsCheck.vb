' Refreshes the form's application list by scanning the registry for desktop apps, and on Windows
' 8 or later for modern apps, on a background worker, then applying the result to the list view on
' the UI thread. StartCheckForNewAppsWorker chooses between a full rebuild and an incremental
' check, prepares the controls and wires the worker's progress, work and completion handlers. The
' work handler fills the repository and hands back an AppRefreshResult of new and removed apps.
' The completion handler merges or reloads the list, restores the controls and, on first run,
' creates the registry watcher that triggers later silent refreshes. Watcher events stay disabled
' from the start of a run until the completion handler's Finally.
Imports System.ComponentModel
Imports System.Collections.Concurrent
Imports System.Threading
Imports System.Threading.Tasks
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix.Data
Imports AlteRix.Models
Imports AlteRix.Registry
Imports AlteRix.UI
Imports ErrorHandling
Imports AppCore
Imports Bootstrap
Imports DisplayHelpers
Imports Notifications
Imports ExclusionRules
Imports TaskbarProgress

Namespace AlteRix
Partial Public Class FrmUninstall
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    ''' <summary>
    ''' Created once, on the first completion; its callback starts a silent incremental refresh that
    ''' keeps the currently selected app's key.
    ''' </summary>
    Private _registryWatcherService As RegistryWatcherService

    ''' <summary>
    ''' appKeyToSelect is handed through to the completion handler, showNoNewAppsMessage allows the
    ''' "no new apps" toast, and silentRefresh keeps the search, list visibility and icon access as
    ''' they are.
    ''' </summary>
    Private Sub StartCheckForNewAppsWorker(Optional appKeyToSelect As String = "", Optional showNoNewAppsMessage As Boolean = True, Optional silentRefresh As Boolean = False)
        ' The lock only covers setting up and starting the worker; the scan itself runs after the
        ' lock is released.
        SyncLock _cacheLock
            Try
                ' A request that arrives while a scan is still running is ignored, not queued.
                If (_historyWorker IsNot Nothing) AndAlso _historyWorker.IsBusy Then Return

                SetRegistryWatcherEventEnabled(False)

                ' Full when the form is not initialized and the data file could not be loaded, or
                ' when the data file is missing; because of AndAlso the file is only loaded before
                ' initialization.
                Dim isFullRefresh As Boolean = (Not _isInitialized AndAlso Not ApplicationsRepository.LoadAppsFromDataFile()) OrElse Not SmartyFiles.PathExists(ApplicationsRepository.ApplicationDataFile)

                ' The search is kept only for a silent refresh of an already initialized, non-full
                ' list.
                If (Not silentRefresh) OrElse isFullRefresh OrElse Not _isInitialized Then
                    ClearSearch()
                End If

                If isFullRefresh OrElse (Not _isInitialized) Then
                    ' A first load from cached data still becomes a full rebuild when the DPI
                    ' scaler reports a change.
                    If Not isFullRefresh Then isFullRefresh = DpiScaler.DpiHasChanged

                    SetIconAccess(False, False)
                    ClearSelection()
                    TaskbarHelper.SetState(TaskbarProgressBarState.Normal)
                    ulist.Visible = False
                    CircularProgress.Visible = True
                    ' A full scan starts the ring empty and fills it from progress reports; a load
                    ' from cache shows it full, since its work handler returns at once.
                    CircularProgress.Value = If(isFullRefresh, 0, 100)
                    CircularProgress.AnimationSpeed = 40
                    txtCommand.Text = String.Empty
                    lblApplicationsInstalled.Visible = False
                    lblWindowsUpdates.Visible = False
                    lblPossibleBroken.Visible = False
                    lblSystemComponents.Visible = False
                    labelSnapshotsCount.Visible = False
                    picAppLogo.Visible = isFullRefresh
                Else
                    ' An incremental check keeps the list on screen and only blocks the refresh
                    ' buttons until completion re-enables them.
                    btnRefresh.Enabled = False
                    btnFullRefresh.Enabled = False
                    btnCRefresh.Enabled = False
                End If

                barStatus.Text = If(ApplicationsRepository.AllApps Is Nothing OrElse ApplicationsRepository.AllApps.Count = 0, My.Resources.Analyzing_installed_programs, My.Resources.Checking_for_new_applications)

                ' A new worker is built for every run, so handlers never accumulate on one
                ' instance.
                _historyWorker = New BackgroundWorker() With {.WorkerReportsProgress = True}
                AddHandler _historyWorker.ProgressChanged, Sub(sender, args)
                                                               Dim appImage As Image = TryCast(args.UserState, Image)

                                                               ' The "percentage" is really a step count against
                                                               ' _progressCount, which is also the ring's maximum;
                                                               ' reports of 0 are skipped, and image-only reports
                                                               ' have no effect here.
                                                               If args.ProgressPercentage > 0 Then
                                                                   CircularProgress.Maximum = _progressCount
                                                                   CircularProgress.Value = args.ProgressPercentage
                                                                   TaskbarHelper.ShowProgress(args.ProgressPercentage, _progressCount)
                                                               End If

                                                               If appImage IsNot Nothing Then
                                                                   ' The image is cloned before it is assigned to the
                                                                   ' picture box.
                                                                   picAppLogo.Image = ImageTools.TryCloneImage(appImage)
                                                               End If
                                                           End Sub

                ' isFullRefresh is captured after any DPI promotion, so the worker and completion
                ' handler agree on the mode.
                AddHandler _historyWorker.DoWork, Sub(sender, args) OnCheckForNewAppsWorkerDoWork(sender, args, isFullRefresh)
                AddHandler _historyWorker.RunWorkerCompleted, Sub(sender, args) OnCheckForNewAppsWorkerCompleted(sender, args, appKeyToSelect, isFullRefresh, showNoNewAppsMessage, silentRefresh)

                _historyWorker.RunWorkerAsync()
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and leaves args.Result as Nothing when it returns early or fails.
    ''' </summary>
    Private Sub OnCheckForNewAppsWorkerDoWork(sender As Object, args As DoWorkEventArgs, isFullRefresh As Boolean)
        Try
            Dim footerWorker As BackgroundWorker = DirectCast(sender, BackgroundWorker)

            ' Resource strings looked up on this thread follow the application's UI culture.
            Thread.CurrentThread.CurrentUICulture = ShellHelper.CurrentUiCulture

            ' Exclusions are loaded once, before the first scan; a failure is logged and the scan
            ' goes on.
            If Not _isInitialized Then
                Try
                    ExceptionChecker.InitExclusions()
                Catch ex As Exception
                    ErrorLog.Handle(ex, Nothing, True, Nothing)
                End Try
            End If

            ' A first, non-full load returns with no result; the completion handler then shows the
            ' cached apps and chains an incremental check.
            If isFullRefresh Then
                ApplicationsRepository.ClearAll()
            ElseIf Not _isInitialized Then
                Return
            End If

            ' Removed apps are found first, because the modern-app pass needs the removed modern
            ' apps.
            Dim removedApps As List(Of SmartyApp) = RemoveDeletedApps(isFullRefresh)
            Dim newDesktopApps As HashSet(Of SmartyApp) = GetNewDesktopApps(isFullRefresh, footerWorker)

            ' When _hasChanges is set the scan is abandoned with no result, so the completion
            ' handler changes nothing in the list.
            If _hasChanges Then Return

            Dim newApps As New List(Of SmartyApp)

            If ShellHelper.IsWindows8OrBetter Then
                Dim newModernApps As List(Of SmartyApp) = GetModernApps(isFullRefresh, removedApps.Where(Function(a) a.IsModernApp).ToList())
                ' Every modern app found is stamped before the IsUpdated filter is applied.
                newModernApps.ForEach(Sub(a) a.StoreLastUpdated())
                newApps.AddRange(newModernApps.Where(Function(a) a.IsUpdated))
            End If

            ' New desktop apps join the repository here, on the worker thread, before the result
            ' is sent to the UI.
            For Each app In newDesktopApps
                ApplicationsRepository.Add(app)
            Next

            ' The last step equals the ring's maximum, so the ring ends full with the confirmation
            ' image.
            footerWorker.ReportProgress(_progressCount, DpiScaler.GetImage("green_confirm", UiImageSize.Regular_32))

            args.Result = New AppRefreshResult(newDesktopApps.ToList(), removedApps)

            ' Only on an incremental check are the updated and broken flags recomputed for desktop
            ' apps that are neither system components nor Windows updates; ToList snapshots the
            ' set before it is changed.
            If Not isFullRefresh Then
                For Each app In ApplicationsRepository.AllApps.Where(Function(a) Not a.IsModernApp AndAlso Not a.IsSystemComponent AndAlso Not a.IsWindowsUpdate).ToList()
                    AppDiscovery.SetAppUpdated(app)
                    app.CheckIfBroken()
                Next
            End If

            ' Only removed modern apps are recorded in the history, and only when _isSortAscending
            ' is set.
            If (Not isFullRefresh) AndAlso _isSortAscending AndAlso removedApps.Any() Then
                AddAppsToUninstallHistory(removedApps.Where(Function(a) a.IsModernApp).ToList())
            End If

            If Not isFullRefresh Then
                ' Runs after the broken flags above are refreshed, so it rereads only apps that
                ' are still broken.
                RecheckBrokenApps()
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the set of desktop apps found in the registry, reading one uninstall key per parallel
    ''' step and reporting progress as it goes.
    ''' </summary>
    Private Function GetNewDesktopApps(isFullRefresh As Boolean, worker As BackgroundWorker) As HashSet(Of SmartyApp)
        Dim newDesktopApps As New ConcurrentDictionary(Of String, SmartyApp)

        Try
            ' An incremental check passes the known app keys; a full refresh passes an empty list.
            Dim customKeysToCheck As List(Of String) = If(isFullRefresh, New List(Of String), ApplicationsRepository.AllApps.Select(Function(a) a.Key).ToList())
            ' Each group is flattened into one entry per key, so a group with three keys gives
            ' three independent work items.
            Dim appKeysFromRegistryForSearch As List(Of AppRegistryKeys) = AppDiscovery.GetAppKeysFromRegistry(Not isFullRefresh, customKeysToCheck).SelectMany(Function(g) g.Keys.Select(Function(k) New AppRegistryKeys(g.RootKey, g.SubKey, {k}))).ToList()

            AppDiscovery.ClearProgramFilesCachedDirList()

            ' One step per key plus one for the final confirmation report; for 10 keys,
            ' _progressCount is 11 and reports run 1 to 11.
            _progressCount = appKeysFromRegistryForSearch.Count + 1

            Dim progressIndex As Integer = 1
            worker.ReportProgress(progressIndex, Nothing)

            ' At most four keys are read at once; once _hasChanges is set, each remaining
            ' iteration returns without reading.
            Parallel.ForEach(appKeysFromRegistryForSearch, New ParallelOptions() With {.MaxDegreeOfParallelism = 4}, Sub(appKeys, loopState)
                                                                                                                        If _hasChanges Then Exit Sub

                                                                                                                        ' System components are read too; their switch hides or shows them.
                                                                                                                        Dim app As SmartyApp = AppDiscovery.GetAppData(appKeys.RegHive, appKeys.Key, appKeys.CustomName, isFullRefresh, True)

                                                                                                                        If app IsNot Nothing Then
                                                                                                                            ' Keyed by UniqueKey, so a duplicate app found under
                                                                                                                            ' two keys is kept once, first add wins.
                                                                                                                            newDesktopApps.TryAdd(app.UniqueKey, app)
                                                                                                                        End If

                                                                                                                        ' Interlocked keeps the shared counter exact across
                                                                                                                        ' the parallel iterations.
                                                                                                                        worker.ReportProgress(Interlocked.Increment(progressIndex))
                                                                                                                    End Sub)
        Catch ex As Exception
            ' An error from the parallel loop is logged, and whatever was collected so far is
            ' still returned.
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

        Return New HashSet(Of SmartyApp)(newDesktopApps.Values)
    End Function

    ''' <summary>
    ''' Rereads each broken desktop app's uninstall entry and, if it no longer looks broken, copies
    ''' its location, size and icons into the existing object; entries that are still broken or
    ''' unreadable stay as they were.
    ''' </summary>
    Private Shared Sub RecheckBrokenApps()
        Try
            For Each app In ApplicationsRepository.AllApps.Where(Function(a) (Not a.IsModernApp) AndAlso a.IsBroken)
                Dim newApp As SmartyApp = AppDiscovery.GetAppData(app.HKey, app.UninstallSubKey, app.Key, False, False)

                If (newApp IsNot Nothing) AndAlso Not newApp.IsBroken Then
                    app.InstallLocation = newApp.InstallLocation
                    app.Size = newApp.Size
                    app.Icon16 = newApp.Icon16
                    app.Icon32 = newApp.Icon32
                    app.CheckIfBroken()
                End If
            Next
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after the work handler, whether it produced a result or not.
    ''' </summary>
    Private Sub OnCheckForNewAppsWorkerCompleted(sender As Object, args As RunWorkerCompletedEventArgs, appKeyToSelect As String, isFullRefresh As Boolean, showNoNewAppsMessage As Boolean, silentRefresh As Boolean)
        Try
            Dim refreshResult As AppRefreshResult = TryCast(args.Result, AppRefreshResult)

            ' Only an initialized, non-full run merges differences; a first load or full refresh
            ' replaces all the list's objects.
            If _isInitialized AndAlso Not isFullRefresh Then
                If (refreshResult IsNot Nothing) AndAlso ((refreshResult.NewApps IsNot Nothing AndAlso refreshResult.NewApps.Any()) OrElse (refreshResult.RemovedApps IsNot Nothing AndAlso refreshResult.RemovedApps.Any())) Then
                    AddNewAppsRemoveDeleted(refreshResult)
                    ShowIncompleteButtonNotification(AppDiscovery.CountIncompleteUninstalls())
                ElseIf _isInitialized And (Not isFullRefresh) Then
                    ' The toast appears only when allowed and no app is both updated and in need
                    ' of a refresh; it lasts 3000 ms.
                    If showNoNewAppsMessage AndAlso Not ApplicationsRepository.AllApps.Any(Function(a) a.IsUpdated AndAlso a.NeedsRefresh) Then
                        ToastHelper.ShowInfoToast(ulist, My.Resources.New_apps_have_not_been_found, eToastPosition.MiddleCenter, eToastGlowColor.None, Nothing, 3000)
                    End If
                End If
            Else
                ShowAppsInList()
            End If

            TaskbarHelper.SetState(TaskbarProgressBarState.NoProgress)
            CircularProgress.IsRunning = False
            CircularProgress.Visible = False
            CircularProgress.Value = 0
            picAppLogo.Visible = False
            btnRefresh.Enabled = True
            btnFullRefresh.Enabled = True
            btnCRefresh.Enabled = True
            barStatus.Text = String.Empty

            ' A silent refresh leaves icon access and list visibility unchanged.
            If Not silentRefresh Then
                SetIconAccess(True, False)
                ulist.Visible = True
            End If

            UpdateCounters()

            ' First-run setup: tabs, search, the stored panel state, post-load tasks and the
            ' registry watcher.
            If Not _isInitialized Then
                SetDefaultFilter(False)
                _installedTab.Visible = True
                _analysisTab.Visible = True
                cmbSearch.Visible = True
                switchSize.Visible = True
                itemPanelSearch.Refresh()

                Dim panelExpanded As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "ExpandablePanel")
                ' An empty setting counts as expanded.
                ExpandablePanel.Expanded = String.IsNullOrEmpty(panelExpanded) OrElse SmartyUtils.ToBool(panelExpanded)

                StartPostLoadTasks()

                ' The callback runs through _uiContext and starts a silent refresh without the
                ' toast.
                _registryWatcherService = New RegistryWatcherService(
                    Sub(eventArgs As RegistryWatcherEventArgs)
                        Dim selectedApp As SmartyApp = SelectedApps.FirstOrDefault()
                        Dim appKey As String = String.Empty

                        If selectedApp IsNot Nothing Then
                            appKey = selectedApp.Key
                        End If

                        StartCheckForNewAppsWorker(appKey, False, True)
                    End Sub, _uiContext)

                ' The watcher only starts watching when _isBackingUp is set.
                If _isBackingUp Then _registryWatcherService.StartWatch()

                SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "Dpi", DpiScaler.ScalePercents)
            End If

            If silentRefresh = False Then
                superTab.Enabled = True
                superTab.SelectedTab = _installedTab
            End If

            LoadUserAssistData(ApplicationsRepository.AllApps.ToList())

            ' A first, non-full load falls to Else, marks the form initialized and starts an
            ' incremental, non-silent check without the toast.
            If _isInitialized OrElse isFullRefresh Then
                Dim appToSelect As SmartyApp = Nothing

                ' An app is picked automatically only after a user-started incremental check that
                ' found something and was given no key.
                If (Not silentRefresh) AndAlso (Not isFullRefresh) AndAlso _isInitialized AndAlso String.IsNullOrEmpty(appKeyToSelect) AndAlso (refreshResult IsNot Nothing) Then
                    If ShellHelper.IsWindows7OrBetter AndAlso (ulist.OLVGroups IsNot Nothing) AndAlso ulist.OLVGroups.Any() Then
                        Dim newAppsGroup As OLVGroup = ulist.OLVGroups.Where(Function(g) g.Key IsNot Nothing).SingleOrDefault(Function(g) g.Key.Equals("new"))

                        If (newAppsGroup IsNot Nothing) AndAlso newAppsGroup.Created AndAlso newAppsGroup.Items.Any(Function(item) item.RowObject IsNot Nothing) Then
                            ' The first item in the list's "new" group that is neither a system
                            ' component nor an update is preferred; otherwise the first such app
                            ' in the result.
                            appToSelect = newAppsGroup.Items.Select(Function(item) item.RowObject).OfType(Of SmartyApp).FirstOrDefault(Function(app) (Not app.IsSystemComponent) AndAlso (Not app.IsWindowsUpdate))
                        End If
                    End If

                    If appToSelect Is Nothing Then
                        appToSelect = refreshResult.NewApps.FirstOrDefault(Function(app) (Not app.IsSystemComponent) AndAlso (Not app.IsWindowsUpdate))
                    End If

                    If appToSelect IsNot Nothing Then
                        appKeyToSelect = appToSelect.Key
                    End If
                End If

                ' Set before the sizes worker starts, so later refreshes take the incremental
                ' path.
                _isInitialized = True
                StartGetSizesAndSaveInstalledWorker(isFullRefresh, appKeyToSelect, silentRefresh)

                ' If the current filter shows no apps at all, the search is cleared.
                If (ulist.FilteredObjects IsNot Nothing) AndAlso Not ulist.FilteredObjects.OfType(Of SmartyApp).Any() Then ClearSearch()
            Else
                _isInitialized = True
                StartCheckForNewAppsWorker("", False, False)
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            ' Watcher events come back even when this handler fails.
            SetRegistryWatcherEventEnabled(True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the differences without rebuilding the list: when nothing was selected it scrolls to
    ''' the first new app, otherwise it restores the old scroll offset; for a Y of 300 that became
    ''' 0, it scrolls by 300.
    ''' </summary>
    Private Sub AddNewAppsRemoveDeleted(refreshResult As AppRefreshResult)
        Try
            Dim topItemIndex As Integer = ulist.TopItemIndex
            Dim scrollPosition As Point = ulist.LowLevelScrollPosition

            Dim anySelected As Boolean = (ulist.SelectedObjects.Count > 0)

            ' BeginUpdate suspends redrawing while objects are added and removed.
            ulist.BeginUpdate()
            Try
                If refreshResult.NewApps.Any() Then
                    ulist.UpdateObjects(refreshResult.NewApps)
                End If

                If refreshResult.RemovedApps.Any() Then
                    ulist.RemoveObjects(refreshResult.RemovedApps)
                End If
            Finally
                ' Also after an error, or the list would stay suspended and never redraw.
                ulist.EndUpdate()
            End Try

            If (Not anySelected) AndAlso refreshResult.NewApps.Any() Then
                ulist.EnsureModelVisible(refreshResult.NewApps.First())
            Else
                Dim newScrollPosition As Point = ulist.LowLevelScrollPosition
                ulist.LowLevelScroll(scrollPosition.X - newScrollPosition.X, scrollPosition.Y - newScrollPosition.Y)
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the list's objects with the whole repository.
    ''' </summary>
    Private Sub ShowAppsInList()
        Try
            ulist.SetObjects(ApplicationsRepository.AllApps)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' An incremental check passes the current modern apps and the removed ones; a full refresh
    ''' passes empty lists. On an error the returned list is empty.
    ''' </summary>
    Private Function GetModernApps(isFullRefresh As Boolean, recentlyRemovedApps As List(Of SmartyApp)) As List(Of SmartyApp)
        Dim newModernApps As New List(Of SmartyApp)

        Try
            Dim modernApps As List(Of SmartyApp) = ApplicationsRepository.AllApps.Where(Function(a) a.IsModernApp).ToList()

            newModernApps.AddRange(Global.AlteRix.ModernApps.GetApps(If(isFullRefresh, New List(Of SmartyApp), modernApps), If(isFullRefresh, New List(Of SmartyApp), recentlyRemovedApps), isFullRefresh))
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

        Return newModernApps
    End Function

End Class
End Namespace
