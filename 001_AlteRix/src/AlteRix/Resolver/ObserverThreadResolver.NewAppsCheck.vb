' Refreshes the form's list of installed applications on a BackgroundWorker, choosing between a
' full rebuild and an incremental check for apps added or removed since the last pass.
' StartCheckForNewAppsWorker prepares the UI and wires three handlers. DoWork scans registry keys
' in parallel, merges modern apps and updates TemplateManager's collection, while ProgressChanged
' drives the circular progress and the taskbar. The completed handler applies the result to the
' list and restores controls; on the first load it also creates the registry watcher, which calls
' back into StartCheckForNewAppsWorker as a silent refresh. _isLoaded is set to True in the
' completed handler, so the first pass and later passes take different branches.
#Region "Imports"

Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Threading
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix.Classes
Imports AlteRix.Common
Imports AlteRix.Managers
Imports AlteRix.Models

#End Region

Namespace AlteRix.Resolver
Partial Public Class ObserverThreadResolver
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

#Region "Fields"

    Private _startupApp As SmartyApp
    Private _isLoaded As Boolean
    ''' <summary>
    ''' Checked after the registry scan and in every parallel iteration, so setting it stops a
    ''' running scan early.
    ''' </summary>
    Private _killSearchWorker As Boolean
    ''' <summary>
    ''' Written by GetNewDesktopApps on the worker thread as the key count plus one, and read by the
    ''' ProgressChanged handler as the progress bar maximum.
    ''' </summary>
    Private _progressMaximum As Integer
    Private _registryWatcher As FactoryAnnotationManager
    Private m_appsTabItem As DevComponents.DotNetBar.SuperTabItem
    Private m_UninstallHistoryTabItem As DevComponents.DotNetBar.SuperTabItem
    Private _isAdvancedMode As Boolean
    Private _hideSystemComponents As Boolean
    Private _historyLoaded As Boolean
    Private _saveHistory As Boolean
    ''' <summary>
    ''' Replaced on each start; its IsBusy state is what keeps a second refresh from overlapping a
    ''' running one.
    ''' </summary>
    Private _refresherWorker As BackgroundWorker
    Private _watchRegistryChanges As Boolean
    ''' <summary>
    ''' Handed to the registry watcher together with its callback.
    ''' </summary>
    Private m_syncContext As SynchronizationContext
    Private ReadOnly _syncLock As Object

#End Region


#Region "Private Methods"

    ''' <summary>
    ''' appKeyToSelect, showNoNewAppsMessage and silentRefresh are captured by the handler lambdas
    ''' and reach the completed handler unchanged; silentRefresh leaves the search, the list
    ''' visibility and the selected tab alone.
    ''' </summary>
    Private Sub StartCheckForNewAppsWorker(Optional ByVal appKeyToSelect As String = "",
                                           Optional ByVal showNoNewAppsMessage As Boolean = True,
                                           Optional ByVal silentRefresh As Boolean = False)
        ' A call made while a worker is busy is dropped, not queued, so registry events arriving
        ' during a refresh start nothing.
        SyncLock _syncLock
            Try
                If _refresherWorker IsNot Nothing AndAlso _refresherWorker.IsBusy Then
                    Return
                End If

                ' Watcher events stay off until the Finally block of the completed handler turns
                ' them back on.
                SetRegistryWatcherEventEnabled(False)
                ' AndAlso binds tighter than OrElse, so this is full when the form is not loaded
                ' and the data file failed to load, or when the serializer path is missing. For
                ' example, not loaded, data file loaded and path present gives False. The data
                ' file is read only while not loaded.
                Dim isFullRefresh = Not _isLoaded AndAlso Not TemplateManager.LoadAppsFromDataFile() OrElse
                                    Not CollectionThread.PathExists(TemplateManager.serializer)

                If Not silentRefresh OrElse isFullRefresh OrElse Not _isLoaded Then
                    ClearSearch()
                End If

                ' Both first loads and full refreshes hide the list behind the circular progress;
                ' on a first load from the data file, StartThread's result can still turn the pass
                ' into a full refresh.
                If isFullRefresh OrElse Not _isLoaded Then
                    If Not isFullRefresh Then
                        isFullRefresh = ConfigAnnotation.StartThread()
                    End If

                    SetIconAccess(False, False)
                    ClearSelection()
                    ListAnnotationClass.SetState(TaskbarProgressBarState.Normal)
                    ulist.Visible = False
                    CircularProgress.Visible = True
                    ' A full rebuild counts up from 0 and shows the logo; a cached first load
                    ' starts the bar at 100.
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
                    ' An incremental refresh of a loaded list keeps the list visible and only
                    ' locks the refresh buttons.
                    btnRefresh.Enabled = False
                    btnFullRefresh.Enabled = False
                    btnCRefresh.Enabled = False
                End If

                ' An empty or missing app collection means nothing is known yet, so the status
                ' reads as a first analysis.
                barStatus.Text =
                    If(TemplateManager.StartProxy() Is Nothing OrElse TemplateManager.StartProxy().Count = 0,
                       My.Resources.Analyzing_installed_programs,
                       My.Resources.Checking_for_new_applications)

                ' A fresh worker each time, so handlers from earlier runs are never attached to
                ' it.
                _refresherWorker = New BackgroundWorker With {.WorkerReportsProgress = True}

                AddHandler _refresherWorker.ProgressChanged,
                    Sub(sender As Object, args As ProgressChangedEventArgs)
                        Dim logo As Image = TryCast(args.UserState, Image)

                        ' Progress is applied only for positive values. UserState can be an app
                        ' object from the scan, and only an Image replaces the logo, such as the
                        ' final confirm image.
                        If args.ProgressPercentage > 0 Then
                            CircularProgress.Maximum = _progressMaximum
                            CircularProgress.Value = args.ProgressPercentage
                            ListAnnotationClass.ShowProgress(args.ProgressPercentage, _progressMaximum)
                        End If

                        If logo IsNot Nothing Then
                            picAppLogo.Image = logo
                        End If
                    End Sub

                AddHandler _refresherWorker.DoWork,
                    Sub(sender As Object, args As DoWorkEventArgs) _
                        OnCheckForNewAppsWorkerDoWork(sender, args, isFullRefresh)

                AddHandler _refresherWorker.RunWorkerCompleted,
                    Sub(sender As Object, args As RunWorkerCompletedEventArgs) _
                        OnCheckForNewAppsWorkerCompleted(sender,
                                                         args,
                                                         appKeyToSelect,
                                                         isFullRefresh,
                                                         showNoNewAppsMessage,
                                                         silentRefresh)

                _refresherWorker.RunWorkerAsync()
            Catch ex As Exception
                AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            End Try
        End SyncLock
    End Sub

    Private Sub OnCheckForNewAppsWorkerDoWork(ByVal sender As Object, ByVal args As DoWorkEventArgs,
                                              ByVal isFullRefresh As Boolean)
        Try
            Dim worker = CType(sender, BackgroundWorker)

            ' DoWork runs on a pool thread, so the UI culture is set here for text built during
            ' the scan.
            Thread.CurrentThread.CurrentUICulture = AuthenticationAnnotationManager.VerifyCallback()

            ' First-run setup failures are logged and the scan goes on without them.
            If Not _isLoaded Then
                Try
                    StubAnnotationClass.InitExclusions()
                    _startupApp = ServiceGlobal.CheckAppDirectory()
                Catch ex As Exception
                    AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
                End Try
            End If

            ' A cached first load returns here with no Result. The completed handler then shows
            ' the cached list, sets _isLoaded and starts a second, incremental pass.
            If isFullRefresh Then
                TemplateManager.ClearAll()
            ElseIf Not _isLoaded Then
                Return
            End If

            ' Removed apps are found first so the modern-app scan can be given the removed modern
            ' ones.
            Dim removedApps = RemoveDeletedApps(isFullRefresh)
            Dim newDesktopApps = GetNewDesktopApps(isFullRefresh, worker)

            If _killSearchWorker Then Return

            Dim updatedApps As New List(Of SmartyApp)

            ' Modern apps found here join newDesktopApps, so the result carries both kinds. Those
            ' flagged IsUpdated are remembered so they stay out of the uninstall history.
            If AuthenticationAnnotationManager.FlushCallback() Then
                Dim foundUpdatedApps =
                    GetModernApps(isFullRefresh, removedApps.Where(Function(a) a.IsModernApp).ToList())

                foundUpdatedApps.ForEach(Sub(app) newDesktopApps.Add(app))
                updatedApps.AddRange(foundUpdatedApps.Where(Function(a) a.IsUpdated))
            End If

            For Each app In newDesktopApps
                TemplateManager.Add(app)
            Next

            ' Reporting the maximum fills the bar and sends the confirm image to the logo box.
            worker.ReportProgress(_progressMaximum, ConfigAnnotation.GetImage("green_confirm", ReferenceUpdateType.VeryLarge))

            ' The control belongs to the UI thread, so the change is marshalled with Invoke.
            CircularProgress.Invoke(New Action(Sub() CircularProgress.IsRunning = False))
            args.Result = New ProccesorAnnotation(newDesktopApps.ToList(), removedApps)

            ' The result is already built; these update and broken flags change existing app
            ' objects in place.
            If Not isFullRefresh Then
                For Each app In TemplateManager.StartProxy().Where(Function(a) Not a.IsModernApp AndAlso Not a.IsSystemComponent AndAlso Not a.IsWindowsUpdate).ToList()
                    StructManager.SetAppUpdated(app)
                    app.CheckIfBroken()
                Next
            End If

            If Not isFullRefresh AndAlso _saveHistory AndAlso removedApps.Any() Then
                ' An updated app also shows up among the removed ones, so it is filtered out
                ' before history entries are written.
                AddAppsToUninstallHistory(removedApps.Where(Function(a) Not updatedApps.Contains(a)).ToList())
            End If

            If Not isFullRefresh Then
                RecheckBrokenApps()
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Function GetNewDesktopApps(ByVal isFullRefresh As Boolean,
                                       ByVal worker As BackgroundWorker) As HashSet(Of SmartyApp)
        ' Concurrent because up to four loop bodies add entries at once.
        Dim newApps As New ConcurrentDictionary(Of String, SmartyApp)
        Try
            ' A full refresh passes an empty list of known keys; otherwise the current keys are
            ' passed with the flag set to True.
            Dim installedApps = If(isFullRefresh, New List(Of String), TemplateManager.StartProxy().Select(Function(a) a.Key).ToList())
            Dim appKeys = StructManager.GetAppKeysFromRegistry(Not isFullRefresh, installedApps).ToList()
            StructManager.ClearProgramFilesCachedDirList()
            ' The counter starts at 1 for the first report, so with 50 keys the increments run 2
            ' through 51 and end exactly at the maximum of 51.
            _progressMaximum = appKeys.Count + 1
            Dim progressCounter = 1

            worker.ReportProgress(progressCounter, Nothing)

            Parallel.ForEach(
                appKeys,
                New ParallelOptions With {.MaxDegreeOfParallelism = 4},
                Sub(appKey As ObjectAnnotation, state As ParallelLoopState)
                    If _killSearchWorker Then
                        state.Stop()
                        Return
                    End If

                    Dim currentApp = StructManager.GetAppData(appKey)
                    Dim currentProgress = Interlocked.Increment(progressCounter)

                    ' Entries with no data, or with the same key or the same non-empty install
                    ' location as one already collected, are skipped. They still report progress
                    ' so the counter reaches the maximum.
                    If currentApp Is Nothing OrElse newApps.Values.AsEnumerable().Any(Function(batchApp) _
                        (Not String.IsNullOrEmpty(currentApp.InstallLocation) AndAlso batchApp.InstallLocation = currentApp.InstallLocation) OrElse batchApp.Key = currentApp.Key) Then

                        worker.ReportProgress(currentProgress, currentApp)

                        Return
                    End If

                    newApps.TryAdd(currentApp.Key, currentApp)

                    worker.ReportProgress(currentProgress, currentApp)
                End Sub)
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try

        ' Copies the dictionary values into the set the caller extends with modern apps.
        Return New HashSet(Of SmartyApp)(newApps.Values)
    End Function

    ''' <summary>
    ''' Re-reads each broken desktop app from its registry key. The stored app is changed only when
    ''' the fresh read is no longer broken: location, size and icons are copied, then the broken
    ''' check runs again.
    ''' </summary>
    Private Shared Sub RecheckBrokenApps()
        Try
            For Each brokenApp In TemplateManager.StartProxy().Where(Function(a) Not a.IsModernApp AndAlso a.IsBroken)
                Dim recheckedApp = StructManager.GetAppData(brokenApp.Hkey, brokenApp.UninstallSubKey, brokenApp.Key, False, False)

                If recheckedApp IsNot Nothing AndAlso Not recheckedApp.IsBroken Then
                    brokenApp.InstallLocation = recheckedApp.InstallLocation
                    brokenApp.Size = recheckedApp.Size
                    brokenApp.Icon16 = recheckedApp.Icon16
                    brokenApp.Icon32 = recheckedApp.Icon32
                    brokenApp.CheckIfBroken()
                End If
            Next
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub OnCheckForNewAppsWorkerCompleted(ByVal sender As Object,
                                                 ByVal args As RunWorkerCompletedEventArgs,
                                                 ByVal appKeyToSelect As String,
                                                 ByVal isFullRefresh As Boolean,
                                                 ByVal showNoNewAppsMessage As Boolean,
                                                 ByVal silentRefresh As Boolean)
        Try
            ' Nothing when DoWork returned early or failed before setting Result.
            Dim refreshResult = TryCast(args.Result, ProccesorAnnotation)

            ' First loads and full refreshes rebind the whole list; otherwise only the two result
            ' lists are applied, if either has entries.
            If Not _isLoaded OrElse isFullRefresh Then
                ShowAppsInList()
            ElseIf refreshResult IsNot Nothing AndAlso
                   ((refreshResult.CloneAnnotation() IsNot Nothing AndAlso refreshResult.CloneAnnotation().Any()) OrElse
                   (refreshResult.NewAnnotation() IsNot Nothing AndAlso refreshResult.NewAnnotation().Any())) Then

                AddNewAppsRemoveDeleted(refreshResult)
                ShowIncompleteButtonNotification(StructManager.CountIncompleteUninstalls())
            ElseIf Not isFullRefresh And _isLoaded AndAlso showNoNewAppsMessage AndAlso
                   Not TemplateManager.StartProxy().Any(Function(a) a.IsUpdated AndAlso a.NeedsRefresh) Then

                ConfigThreadResolver.ShowInfoToast(ulist, My.Resources.New_apps_have_not_been_found, eToastPosition.MiddleCenter, eToastGlowColor.None, Nothing, 3000)
            End If

            ListAnnotationClass.SetState(TaskbarProgressBarState.NoProgress)
            CircularProgress.Visible = False
            CircularProgress.Value = 0
            picAppLogo.Visible = False

            btnRefresh.Enabled = True
            btnFullRefresh.Enabled = True
            btnCRefresh.Enabled = True
            barStatus.Text = String.Empty

            ' A silent refresh leaves the list visibility and icon access as they were.
            If Not silentRefresh Then
                If _isAdvancedMode OrElse _hideSystemComponents Then
                    SetIconAccess(True, False)
                End If

                ulist.Visible = True
            End If

            UpdateCounters()

            ' One-time setup after the first list is shown; a missing panel setting counts as
            ' expanded.
            If Not _isLoaded Then
                SetDefaultFilter(False)
                m_appsTabItem.Visible = True
                m_UninstallHistoryTabItem.Visible = True
                cmbSearch.Visible = True
                switchSize.Visible = True
                itemPanelSearch.Refresh()

                Dim settingValue As String = TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.Main, NameOf(ExpandablePanel))
                ExpandablePanel.Expanded = String.IsNullOrEmpty(settingValue) OrElse MessageAnnotationClass.ToBool(settingValue)

                StartPostLoadTasks()

                ' Each registry change reselects the first app from DisableCallback, if any, and
                ' runs a silent refresh without the no-new-apps toast.
                _registryWatcher = New FactoryAnnotationManager(
                    Sub(eventArgs As RulesAnnotation)
                        Dim app = DisableCallback().FirstOrDefault()
                        Dim appKey = String.Empty

                        If app IsNot Nothing Then
                            appKey = app.Key
                        End If

                        StartCheckForNewAppsWorker(appKey, False, True)

                    End Sub, m_syncContext)

                If _watchRegistryChanges Then
                    _registryWatcher.StartWatch()
                End If

                TokenAnnotationManager.SaveSetting(TokenAnnotationManager.OperationType.Main, "Dpi", ConfigAnnotation.SetThread())
            End If

            If Not silentRefresh Then
                superTab.Enabled = True
                superTab.SelectedTab = m_appsTabItem
            End If

            LoadUserAssistData()

            ' The Else branch is the cached first load: it marks the form loaded and starts the
            ' incremental pass.
            If _isLoaded OrElse isFullRefresh Then

                Dim appToSelect As SmartyApp = Nothing

                ' With no key given after a visible incremental refresh, the first non-system,
                ' non-update app in the "new" group is chosen. If that group is absent, the first
                ' such app from the result is used.
                If Not silentRefresh AndAlso Not isFullRefresh AndAlso _isLoaded AndAlso
                   String.IsNullOrEmpty(appKeyToSelect) AndAlso refreshResult IsNot Nothing Then

                    If AuthenticationAnnotationManager.FindCallback() AndAlso ulist.OLVGroups IsNot Nothing AndAlso
                       ulist.OLVGroups.Any() Then

                        Dim newApps =
                            ulist.OLVGroups.Where(Function(g) g.Key IsNot Nothing).
                                SingleOrDefault(Function(g) g.Key.Equals("new"))

                        If newApps IsNot Nothing AndAlso newApps.Created AndAlso
                           newApps.Items.Any(Function(item) item.RowObject IsNot Nothing) Then

                            appToSelect =
                                newApps.Items.Select(Function(item) item.RowObject).OfType(Of SmartyApp).
                                    FirstOrDefault(
                                        Function(app) Not app.IsSystemComponent AndAlso Not app.IsWindowsUpdate)
                        End If
                    End If

                    If appToSelect Is Nothing Then
                        appToSelect =
                            refreshResult.CloneAnnotation().FirstOrDefault(
                                Function(app) Not app.IsSystemComponent AndAlso Not app.IsWindowsUpdate)
                    End If

                    If appToSelect IsNot Nothing Then appKeyToSelect = appToSelect.Key
                End If


                ' Set before the sizes worker starts, so any refresh it triggers takes the
                ' incremental path.
                _isLoaded = True
                StartGetSizesAndSaveInstalledWorker(isFullRefresh, appKeyToSelect, silentRefresh)

                ' When the current filter hides every app, the search is cleared so the list is
                ' not left empty.
                If ulist.FilteredObjects IsNot Nothing AndAlso Not ulist.FilteredObjects.OfType(Of SmartyApp).Any Then
                    ClearSearch()
                End If
            Else
                _isLoaded = True
                StartCheckForNewAppsWorker(showNoNewAppsMessage:=False, silentRefresh:=False)
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        Finally
            ' Runs even after an exception, so watcher events always come back on after the
            ' completed handler.
            SetRegistryWatcherEventEnabled(True)
        End Try
    End Sub

    Private Sub AddNewAppsRemoveDeleted(ByVal refreshResult As ProccesorAnnotation)
        Try
            ' Batches the updates and removals into a single repaint.
            ulist.BeginUpdate()

            If refreshResult.CloneAnnotation().Any() Then
                ulist.UpdateObjects(refreshResult.CloneAnnotation())
            End If

            If refreshResult.NewAnnotation().Any() Then
                ulist.RemoveObjects(refreshResult.NewAnnotation())
            End If

            ulist.EndUpdate()
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ShowAppsInList()
        Try
            ' Rebinds the list to the whole current collection; a known startup app then starts
            ' timerStart.
            ulist.SetObjects(TemplateManager.StartProxy())

            If _startupApp IsNot Nothing Then
                timerStart.Start()
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Function GetModernApps(ByVal isFullRefresh As Boolean,
                                   ByVal recentlyRemovedApps As List(Of SmartyApp)) As List(Of SmartyApp)

        Dim updatedApps As New List(Of SmartyApp)

        Try
            Dim modernApps = TemplateManager.StartProxy().Where(Function(a) a.IsModernApp).ToList()

            ' A full refresh hands over empty known and removed lists; otherwise the current
            ' modern apps and the recently removed ones are passed.
            updatedApps.AddRange(IndexerThreadResolver.GetApps(If(isFullRefresh, New List(Of SmartyApp), modernApps),
                                              If(isFullRefresh, New List(Of SmartyApp), recentlyRemovedApps),
                                              isFullRefresh))
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try

        Return updatedApps
    End Function

    Private Sub AddAppsToUninstallHistory(ByVal removedApps As List(Of SmartyApp))
        Try
            ' Apps without a name get no history entry.
            Dim appsWithName = removedApps.Where(Function(app) Not String.IsNullOrEmpty(app.Name)).ToList()

            appsWithName.ForEach(Sub(a) Param.Add(UninstallHistoryEntry.FromApp(a)))
            Param.Save()

            ' The history list view is appended only once it has been loaded; the persisted
            ' entries and the displayed entries are built separately from the same apps.
            If _historyLoaded Then
                uhistorylist.AddObjects(appsWithName.Select(Function(a) UninstallHistoryEntry.FromApp(a)).ToList())
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

End Class

End Namespace
