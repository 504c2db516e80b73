' Reacts when the application list finishes loading. It either rebuilds every row, patches only
' the modified and removed apps, or tells the user that nothing new was found. After that it
' resets the progress indicators and buttons, runs one-time setup on the first load, and picks an
' app to focus before applying the filter. The shared flags _initialized, _showStartupItemsOnly
' and _showWindowsUpdatesOnly decide which path a load takes. Helper routines merge registry scans
' from both hives, record named apps in the uninstall history, and start a single background load
' of usage data that decides whether the rarely-used tab is shown.
Imports System.ComponentModel
Imports System.Threading
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.Metro
Imports BrightIdeasSoftware
Imports System.Management
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix.Models
Imports AlteRix.UI
Imports AlteRix.Extensions
Imports AlteRix.Helper
Namespace AlteRix
Partial Public Class MainForm
    Inherits MetroAppForm

#Region "Fields"

    ''' <summary>
    ''' Non-null while an uninstall is running; ResetUIState restarts the running toast after
    ''' rebuilding the list.
    ''' </summary>
    Private _uninstallProcess As SmartyApp
    ''' <summary>
    ''' Stays False until the first completed load; it selects one-time setup and separates a full
    ''' rebuild from an incremental update.
    ''' </summary>
    Private _initialized As Boolean
    ''' <summary>
    ''' Created lazily in LoadUsageData and never cleared here, so usage data loads at most once per
    ''' form instance.
    ''' </summary>
    Private _usageDataLoader As BackgroundWorker
    Private _settingsChangeNotifyer As NotifySettingsChange
    Private _allItemsTab As SuperTabItem
    Private _recentlyInstalledTab As SuperTabItem
    ''' <summary>
    ''' When this or _showWindowsUpdatesOnly is set, AppListLoaded reapplies the restricted view
    ''' after a load, unless the tab was just switched.
    ''' </summary>
    Private _showStartupItemsOnly As Boolean
    Private _showWindowsUpdatesOnly As Boolean
    ''' <summary>
    ''' Stops SaveInstalledApp from adding rows to the history list before that list has been
    ''' populated.
    ''' </summary>
    Private _historyListLoaded As Boolean
    ''' <summary>
    ''' When set, the settings notifier created on the first load starts checking for changes
    ''' automatically.
    ''' </summary>
    Private _detectingMonitor As Boolean
    Private _syncContext As SynchronizationContext

#End Region
    ''' <summary>
    ''' Handles completion of the app list load. Branch order matters: an uninitialized form or a
    ''' full refresh always rebuilds every row. Otherwise only modified or removed apps are patched.
    ''' A manual refresh that finds no updated app needing refresh shows a three-second toast.
    ''' LoadModernApps(True) sits in Finally, so it runs even when an earlier step throws.
    ''' </summary>
    Private Sub AppListLoaded(sender As Object, e As RunWorkerCompletedEventArgs, lastInstalled As String, fullRefresh As Boolean, manualRefresh As Boolean, switchedTab As Boolean)
        Try
            Dim result As SmartyAppListLoader = TryCast(e.Result, SmartyAppListLoader)
            ' One path covers both the first load and a full refresh.
            If Not _initialized OrElse fullRefresh Then
                ResetUIState()
            ElseIf result IsNot Nothing AndAlso
               ((result.ModifiedApps IsNot Nothing AndAlso result.ModifiedApps.Any()) OrElse
               (result.RemovedApps IsNot Nothing AndAlso result.RemovedApps.Any())) Then
                UpdateObjects(result)
                UpdateStatusCount(AppStatistics.GetSummary())
            ElseIf Not fullRefresh And _initialized Then
                If manualRefresh Then
                    ' Only a manual refresh reports an empty outcome, so automatic refreshes stay
                    ' silent.
                    Dim newApps = AppManager.ApplicationsList.Where(Function(x) x.IsUpdated AndAlso x.NeedsRefresh)
                    If Not newApps.Any Then
                        Notifications.ShowToast(ulist, My.Resources.New_apps_have_not_been_found, eToastPosition.MiddleCenter, eToastGlowColor.None, Nothing, 3000)
                    End If
                End If
            End If

            ' Whichever branch ran, busy indicators are cleared and the refresh buttons are
            ' re-enabled.
            TaskbarHelper.SetProgressState(TaskbarProgressBarState.NoProgress)
            CircularProgress.Visible = False
            CircularProgress.Value = 0
            picAppLogo.Visible = False

            btnRefresh.Enabled = True
            btnFullRefresh.Enabled = True
            btnCRefresh.Enabled = True
            barStatus.Text = String.Empty
            ' After a tab switch, the current view and list visibility are left untouched.
            If Not switchedTab Then
                If _showStartupItemsOnly OrElse _showWindowsUpdatesOnly Then
                    DoShowStartupItemsOnly(True, False)
                End If
                ulist.Visible = True
            End If
            AdjustColumnsVisibility()
            ' First-load setup: reveals the tabs and search controls, restores the panel state and
            ' wires up the settings notifier.
            If Not _initialized Then
                EnableSearchControls(False)
                _allItemsTab.Visible = True
                _recentlyInstalledTab.Visible = True
                cmbSearch.Visible = True
                switchSize.Visible = True
                itemPanelSearch.Refresh()

                Dim strExpanded As String = SettingsStore.GetValue(SettingsStore.SettingsGroup.MainForm, "ExpandablePanel")
                ' A missing stored value counts as expanded; any other value is parsed as a
                ' boolean.
                ExpandablePanel.Expanded = String.IsNullOrEmpty(strExpanded) OrElse strExpanded.ParseBool()
                ShowNotification()
                ' On each settings change, the search is rerun keyed on the first recently
                ' installed item, or on an empty key when there is none.
                _settingsChangeNotifyer = New NotifySettingsChange(Sub(s)
                                                                       Dim recentItem = RecentlyInstalledItems.FirstOrDefault
                                                                       Dim recentKey As String = String.Empty
                                                                       If recentItem IsNot Nothing Then
                                                                           recentKey = recentItem.Key
                                                                       End If

                                                                       SearchKeyword(recentKey, False, True)
                                                                   End Sub, _syncContext)
                If _detectingMonitor Then
                    _settingsChangeNotifyer.AutoCheckChanges()
                End If
                ' Records the current horizontal DPI under the MainForm settings group.
                SettingsStore.SetValue(SettingsStore.SettingsGroup.MainForm, "Dpi", DisplayInfo.GetDpiX())
            End If
            If Not switchedTab Then

                superTab.Enabled = True
                superTab.SelectedTab = _allItemsTab
            End If

            LoadUsageData()

            ' From the second load onward, or on a full refresh, the filter is applied with a
            ' focus key. The very first load instead marks the form initialized and runs an empty
            ' search.
            If _initialized OrElse fullRefresh Then
                Dim focusApp As SmartyApp = Nothing
                ' A focus app is chosen only for a plain incremental refresh with no lastInstalled
                ' key supplied. The first choice is the first app in the "new" date group that is
                ' not a system component or update, which applies only when grouping by date. The
                ' fallback is the first such app among the modified apps.
                If Not switchedTab AndAlso Not fullRefresh AndAlso _initialized AndAlso String.IsNullOrEmpty(lastInstalled) AndAlso result IsNot Nothing Then
                    Dim groupedApps As OLVGroup = If(Settings.GroupByDate AndAlso ulist.OLVGroups IsNot Nothing AndAlso ulist.OLVGroups.Any(), ulist.OLVGroups.Where(Function(g) g.Key IsNot Nothing).SingleOrDefault(Function(g) g.Key.Equals("new")), Nothing)
                    If groupedApps IsNot Nothing AndAlso groupedApps.Created Then
                        If groupedApps.Items.Any(Function(item) item.RowObject IsNot Nothing) Then
                            focusApp = groupedApps.Items.Select(Function(item) item.RowObject).OfType(Of SmartyApp)().FirstOrDefault(Function(app) Not app.IsSystemComponent AndAlso Not app.IsWindowsUpdate)
                        End If
                    End If
                    If focusApp Is Nothing AndAlso result.ModifiedApps IsNot Nothing Then
                        focusApp = result.ModifiedApps.FirstOrDefault(Function(app) Not app.IsSystemComponent AndAlso Not app.IsWindowsUpdate)
                    End If

                    If focusApp IsNot Nothing Then
                        lastInstalled = focusApp.Key
                    End If
                End If
                _initialized = True
                SetFilter(fullRefresh, lastInstalled, switchedTab)
                ' Shows the empty-results state when filtering leaves no SmartyApp rows; a null
                ' filtered collection skips this check.
                If ulist.FilteredObjects IsNot Nothing AndAlso Not ulist.FilteredObjects.OfType(Of SmartyApp).Any Then
                    ShowNoResults()
                End If
            Else
                _initialized = True
                SearchKeyword("", False, False)
            End If

        Catch ex As Exception
            Log.Handle(ex)
        Finally
            LoadModernApps(True)
        End Try
    End Sub
    ''' <summary>
    ''' Wraps changes in BeginUpdate/EndUpdate so the list redraws once; EndUpdate is in Finally so
    ''' an error cannot leave the list frozen.
    ''' </summary>
    Private Sub UpdateObjects(a As SmartyAppListLoader)
        Try
            ulist.BeginUpdate()
            If a.ModifiedApps IsNot Nothing AndAlso a.ModifiedApps.Any Then
                ulist.UpdateObjects(a.ModifiedApps)
            End If

            If a.RemovedApps.Any Then
                ulist.RemoveObjects(a.RemovedApps)
            End If
        Catch ex As Exception
            Log.Handle(ex)
        Finally
            ulist.EndUpdate()
        End Try
    End Sub
    ''' <summary>
    ''' Replaces all rows with the manager's full list, then restarts the running toast if an
    ''' uninstall is still in progress.
    ''' </summary>
    Private Sub ResetUIState()
        Try
            ulist.SetObjects(AppManager.ApplicationsList)
            If _uninstallProcess IsNot Nothing Then
                GetRunningToast().Start()
            End If
        Catch ex As Exception
            Log.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Concatenates the HKEY_LOCAL_MACHINE results and then the HKEY_CURRENT_USER results, without
    ''' de-duplicating across hives. When includeSystemComponentsOnly is True, fresh empty lists
    ''' replace both the modern-app list and appsList for the scanner. If an error occurs, the apps
    ''' collected so far are returned.
    ''' </summary>
    Private Function GetAppsList(includeSystemComponentsOnly As Boolean, appsList As List(Of SmartyApp)) As List(Of SmartyApp)
        Dim foundApps As New List(Of SmartyApp)
        Try
            ' Only modern apps from the current application list are passed to the scanner.
            Dim allApps As List(Of SmartyApp) = AppManager.ApplicationsList.Where(Function(i) i.IsModernApp).ToList()

            foundApps.AddRange(RegistryScanner.GetAppsFromRegistry(RegistryClasses.HKEY_LOCAL_MACHINE,
                                                   If(includeSystemComponentsOnly, New List(Of SmartyApp), allApps),
                                                   If(includeSystemComponentsOnly, New List(Of SmartyApp), appsList),
                                                   includeSystemComponentsOnly))
            foundApps.AddRange(RegistryScanner.GetAppsFromRegistry(RegistryClasses.HKEY_CURRENT_USER,
                                                   If(includeSystemComponentsOnly, New List(Of SmartyApp), allApps),
                                                   If(includeSystemComponentsOnly, New List(Of SmartyApp), appsList),
                                                   includeSystemComponentsOnly))

        Catch ex As Exception
            Log.Handle(ex)
        End Try
        Return foundApps
    End Function

    ''' <summary>
    ''' Adds each app with a non-empty name to the uninstall history and saves once after all adds.
    ''' The visible history list gets separately built FromApp entries, and only once it has been
    ''' loaded.
    ''' </summary>
    Private Sub SaveInstalledApp(appsList As List(Of SmartyApp))
        Try
            Dim namedApps As List(Of SmartyApp) = appsList.Where(Function(a) Not String.IsNullOrEmpty(a.Name)).ToList()
            namedApps.ForEach(Sub(a) UninstallHistoryManager.Add(UninstallHistoryEntry.FromApp(a)))
            UninstallHistoryManager.Save()
            If _historyListLoaded Then
                uhistorylist.AddObjects(namedApps.Select(Function(o) UninstallHistoryEntry.FromApp(o)).ToList())
            End If
        Catch ex As Exception
            Log.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the first call starts the worker; later calls do nothing because the worker is kept.
    ''' </summary>
    Private Sub LoadUsageData()
        If _usageDataLoader Is Nothing Then
            _usageDataLoader = New BackgroundWorker
            _usageDataLoader.WorkerSupportsCancellation = True

            AddHandler _usageDataLoader.DoWork, New DoWorkEventHandler(Sub(sender, e)
                                                                           Try
                                                                               Dim worker As BackgroundWorker =
                                                                                   DirectCast(sender, BackgroundWorker)
                                                                               AppUsageTracker.LoadUsageData()
                                                                               ' Cancellation is checked only after loading
                                                                               ' finishes, so it can only suppress the completion
                                                                               ' step.
                                                                               If worker.CancellationPending Then
                                                                                   e.Cancel = True
                                                                               End If

                                                                           Catch ex As Exception
                                                                               Log.Handle(ex)
                                                                           End Try
                                                                       End Sub)

            AddHandler _usageDataLoader.RunWorkerCompleted, New RunWorkerCompletedEventHandler(Sub(sender, e)
                                                                                                   Try
                                                                                                       If e.Cancelled Then
                                                                                                           Exit Sub
                                                                                                       End If

                                                                                                       ' Shows the rarely-used tab only when some app is
                                                                                                       ' flagged as rarely used and is neither a system
                                                                                                       ' component nor a Windows update; ToList takes a
                                                                                                       ' snapshot before scanning.
                                                                                                       superTab.Tabs("TABGRPrare").Visible =
                                                                                                           AppManager.ApplicationsList.ToList().Any(
                                                                                                               Function(app) Not app.IsSystemComponent AndAlso
                                                                                                                             Not app.IsWindowsUpdate AndAlso
                                                                                                                             app.IsRarelyUsed)

                                                                                                   Catch ex As Exception
                                                                                                       Log.Handle(ex)
                                                                                                   End Try
                                                                                               End Sub)
            _usageDataLoader.RunWorkerAsync()
        End If
    End Sub
End Class

End Namespace
