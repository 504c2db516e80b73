' This partial form class handles uninstall requests and the layout of the application list views.
' Buttons, context-menu items and double-clicks route a selection through
' CanUninstallSelectedApps. StartRegularUninstall then shows a yes/no dialog carrying the
' selection plus its dependents, while LaunchUninstall opens an analysis form whose close handler
' refreshes the list and restores the UI. LoadSettings turns per-user settings into flags and
' switch states, and SetView swaps the image lists that InitImageLists prepares, then saves the
' chosen view. Most methods catch exceptions and pass them to AlgoSingletonProducer.Handle instead
' of letting them propagate.
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports SmartyApp
Imports AlteRix.Properties
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Serialization
Imports AlteRix.Strategies

Namespace AlteRix.Common
Partial Public Class FacadeMethod
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

#Region "Functions"
    ''' <summary>
    ''' Initializes the image lists.
    ''' </summary>
    Private Sub InitImageLists()
        ' Each image list is sized from the system icon metrics before any image is added, so the
        ' added images use the sizes the system reports for large and small icons.
        imgBig.ImageSize = SystemInformation.IconSize
        imgSmall.ImageSize = SystemInformation.SmallIconSize
        imageBigHistory.ImageSize = SystemInformation.IconSize
        imageSmallHistory.ImageSize = SystemInformation.SmallIconSize
        imgGroups.ImageSize = SystemInformation.IconSize
        imgStBig.ImageSize = SystemInformation.IconSize
        imgStSmall.ImageSize = SystemInformation.SmallIconSize

        ' Only the two main lists are cleared here; the history and group lists are only appended
        ' to.
        imgBig.Images.Clear()
        imgSmall.Images.Clear()

        ' Entries are keyed by string; the OLECMDEXECOPT_SHOWHELP variant always goes into the
        ' large lists and OLECMDEXECOPT_DONTPROMPTUSER into the small ones, each under the same
        ' key in both lists.
        imageBigHistory.Images.Add("0", ThreadDeSerializer.GetImage("apps", OLECMDEXECOPT.OLECMDEXECOPT_SHOWHELP))
        imageSmallHistory.Images.Add("0", ThreadDeSerializer.GetImage("apps", OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER))
        imgBig.Images.Add("0", ThreadDeSerializer.GetImage("apps", OLECMDEXECOPT.OLECMDEXECOPT_SHOWHELP))
        imgSmall.Images.Add("0", ThreadDeSerializer.GetImage("apps", OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER))
        imgBig.Images.Add("1", ThreadDeSerializer.GetImage("windows_update", OLECMDEXECOPT.OLECMDEXECOPT_SHOWHELP))
        imgSmall.Images.Add("1", ThreadDeSerializer.GetImage("windows_update", OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER))

        ' The group image list only gets large-size images, keyed by name rather than by number.
        imgGroups.Images.Add("HardDrive", ThreadDeSerializer.GetImage("drive", OLECMDEXECOPT.OLECMDEXECOPT_SHOWHELP))
        imgGroups.Images.Add("HardDriveWin", ThreadDeSerializer.GetImage("system_drive", OLECMDEXECOPT.OLECMDEXECOPT_SHOWHELP))
    End Sub

    ''' <summary>
    ''' Counts applications on a BackgroundWorker and updates the status-bar labels in
    ''' RunWorkerCompleted, which runs on the UI thread when the worker is started from it.
    ''' </summary>
    Private Sub UpdateCounters()
        Try
            ' With no application list, nothing runs and the labels keep their previous values.
            If Struct.MapSpecification() Is Nothing Then Return
            Dim bckWorker As New BackgroundWorker
            AddHandler bckWorker.DoWork, Sub(sender, args)
                                             ' The list is copied once so that every count below
                                             ' runs over the same set of entries.
                                             Dim __listSpec As List(Of SmartyApp) = Struct.MapSpecification().ToList
                                             ' Example: 10 entries, of which 3 are Windows updates
                                             ' and 2 are system components that are not updates,
                                             ' give 10 − 3 − 2 = 5 here, plus 3 for updates when
                                             ' switchWinUpdates is on, or 0 when it is off.
                                             mockListener = __listSpec.LongCount(Function(app) Not app.IsWindowsUpdate AndAlso Not app.IsSystemComponent)
                                             _TestsListener = If(switchWinUpdates.Value, __listSpec.LongCount(Function(app) app.IsWindowsUpdate), 0L)
                                             m_ClientListener =
                                                 If(m_WatcherRecord.Value,
                                                    __listSpec.LongCount(Function(app) app.IsSystemComponent AndAlso Not app.IsWindowsUpdate), 0L)
                                             importerListener = __listSpec.LongCount(Function(app) app.IsBroken)
                                             expressionListener = __listSpec.LongCount(Function(app) app.HasSnapshot)
                                         End Sub

            AddHandler bckWorker.RunWorkerCompleted, Sub(sender, args)
                                                         ' On a worker error the exception is handled and the
                                                         ' labels are left untouched.
                                                         If args.Error IsNot Nothing Then
                                                             AlgoSingletonProducer.Handle(args.Error, Nothing, True, Nothing)
                                                             Return
                                                         End If
                                                         lblApplicationsInstalled.Visible = True
                                                         lblApplicationsInstalled.Text = FacadeCollection.m_CollectionItem & ": " & mockListener.ToString
                                                         ' The updates label is hidden whenever the count is
                                                         ' zero, which includes the case where the switch
                                                         ' turned the count off.
                                                         lblWindowsUpdates.Visible = _TestsListener > 0
                                                         lblWindowsUpdates.Text = FacadeCollection._RegCollection & ": " &
                                                                                  _TestsListener.ToString
                                                         barStatus.Refresh()
                                                     End Sub
            bckWorker.RunWorkerAsync()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only for one to five entries; null or empty returns False silently, more than
    ''' five shows a warning dialog and returns False, and any exception returns False after being
    ''' handled.
    ''' </summary>
    Private Function CanUninstallSelectedApps(selectedApps As IEnumerable(Of SmartyApp)) As Boolean
        Try
            If selectedApps Is Nothing Then Return False
            ' The sequence is materialized once so that Any and Count do not enumerate it again.
            Dim list = selectedApps.ToList()
            If Not list.Any() Then Return False
            If list.Count > 5 Then
                ShowFormInsideSlide(
                    New ValWrapperProperty(TrackingMergeState.Warning,
                                       String.Format(
                                           My.Resources.You_can_t_select_more_than_0_a, 5), ThreadWrapper.OK, True, Nothing) With
                                               {.Name = "DialogFormError"},
                    False, 700)
                Return False
            End If

            Return True
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Builds the list to confirm but does not uninstall anything itself; the yes/no dialog
    ''' receives the list. Example: selecting A when B depends on A gives [A, B]. Dependents are
    ''' added after the five-item check, so the dialog list can hold more than five entries.
    ''' </summary>
    Public Sub StartRegularUninstall(selectedApps As IEnumerable(Of SmartyApp))
        Try
            If Not CanUninstallSelectedApps(selectedApps) Then Return

            If selectedApps.Any() Then
                Dim uninstallList As New List(Of SmartyApp)()
                uninstallList.AddRange(selectedApps)
                ' Except keeps the selected apps from being added twice; the other apps are
                ' matched by their IsDependentOn against the names of the selected apps.
                uninstallList.AddRange(
                        Struct.MapSpecification().Except(selectedApps).Where(Function(app) app.IsDependentOn.IsAny(selectedApps.
                                                                                                                                  Select(Function(a) a.Name))))
                ShowFormInsideSlide(
                    New ValWrapperProperty(TrackingMergeState.Notification,
                                       My.Resources.Would_you_like_to_uninstall_selected, ThreadWrapper.YesNo, True,
                                       uninstallList) With
                    {
                        .Name = "DialogFormWindowsAppsUninstall"
                    }, False, 700)
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the ExpandablePanel state; the Finally clears m_CandidateListener even when saving
    ''' fails.
    ''' </summary>
    Private Sub frmUninstall_FormClosed(sender As Object, e As FormClosedEventArgs)
        Try
            ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.CurrentUser, "ExpandablePanel", ExpandablePanel.Expanded)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            m_CandidateListener = False
        End Try
    End Sub

    ''' <summary>
    ''' Launches the uninstallation process (force uninstallation)
    ''' </summary>
    Public Sub LaunchUninstall(appsToAnalyze As List(Of SmartyApp), Optional useRegularUninstaller As Boolean = False,
                               Optional unattended As Boolean = False)
        Try

            ' A null or empty list returns before the registry watcher is touched, so the watcher
            ' stays as it was.
            If appsToAnalyze Is Nothing OrElse appsToAnalyze.Count <= 0 Then Return
            ' Registry watcher events are turned off before the analysis form opens.
            SetRegistryWatcherEventEnabled(False)
            Dim frmAnalyze As New SingletonWrapperDeSerializer(appsToAnalyze, unattended, useRegularUninstaller)
            ' The handler detaches itself in FrmAnalyzeFormClosed, so every form instance triggers
            ' it only once.
            AddHandler frmAnalyze.FormClosed, AddressOf FrmAnalyzeFormClosed
            ShowFormInsideSlide(frmAnalyze, False, 700)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: wait cursor, detach, pick a snapshot key, start the refresh worker, then
    ''' return early if readerListener is set; otherwise show the snapshots tab, update the
    ''' incomplete-uninstall notice and re-run the selection handler. The Finally still runs after
    ''' the early return.
    ''' </summary>
    Public Sub FrmAnalyzeFormClosed(sender As Object, e As FormClosedEventArgs)
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim frmAnalyze = CType(sender, SingletonWrapperDeSerializer)
            RemoveHandler frmAnalyze.FormClosed, AddressOf FrmAnalyzeFormClosed
            Dim newKey As String = String.Empty
            If frmAnalyze.ChangeMethod() Then
                ' Uses the key of the first app from ComputeMethod that has a snapshot, or an
                ' empty string when none has one or when the form reports no change.
                newKey = If(ComputeMethod().FirstOrDefault(Function(app) app.HasSnapshot)?.Key, String.Empty)
            End If
            ' Passes (newKey, False, True), whereas the refresh button passes ("", True, False).
            StartCheckForNewAppsWorker(newKey, False, True)
            ' When readerListener is set, the tab, notification and selection updates are skipped,
            ' and the Finally also skips SetIconAccess.
            If readerListener Then Return

            If frmAnalyze.ChangeMethod() Then
                ' SingleOrDefault throws if two tabs share this name; that exception is caught and
                ' handled below.
                Dim snapshotsTab = superTab.Tabs.OfType(Of SuperTabItem)().
                    SingleOrDefault(Function(t) t.Name = "TABGRPsnapshots")
                If Not snapshotsTab Is Nothing Then
                    If Not snapshotsTab.Visible Then snapshotsTab.Visible = True
                End If
            End If
            ShowIncompleteButtonNotification(ProxySingletonProducer.CountIncompleteUninstalls())
            ulist_SelectionChanged(ulist, EventArgs.Empty)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            ' Icon access is restored only when readerListener is not set; the cursor is reset in
            ' every case.
            If Not readerListener Then SetIconAccess(True, False)
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub SetUninstallHistoryTabVisibility()
        Try
            ' The history tab shows only if the UninstallHistory flag from LoadSettings is on and
            ' at least one of the two paths exists.
            superTab.Tabs("TABGRPhistory").Visible = _InfoListener AndAlso
                         (ListenerSingletonConsumer.PathExists(ServiceCollectionDescriptor.SetupSingleton()) _
                           OrElse ListenerSingletonConsumer.PathExists(ServiceCollectionDescriptor.ResolveSingleton()))
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, ServiceCollectionDescriptor.SetupSingleton())
        End Try
    End Sub

    ''' <summary>
    ''' Force uninstalls selected applications.
    ''' </summary>
    Public Sub ForceUninstallSelectedApps(Optional unattended As Boolean = False)
        Try
            ' ComputeMethod is called again for the launch, so the list that was checked and the
            ' list that is launched come from separate calls.
            If Not CanUninstallSelectedApps(ComputeMethod()) Then Return

            ' False selects the forced path rather than the regular uninstaller.
            LaunchUninstall(ComputeMethod().ToList(), False, unattended)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the registry backup file if it exists.
    ''' </summary>
    Public Sub RestoreRegBackup()
        Try
            ' If the file does not exist, nothing happens and no message is shown.
            If ListenerSingletonConsumer.PathExists(ServiceCollectionDescriptor.PushSingleton()) Then _
                ListenerSingletonConsumer.RunFile(ServiceCollectionDescriptor.PushSingleton())
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a form with app's properties.
    ''' </summary>
    Public Sub StartShowDetails()
        Try
            ' Nothing is shown when no item is returned; the returned item's Key identifies the
            ' app for the details form.
            If InterruptMethod() Is Nothing Then Return
            ShowFormInsideSlide(New  _
                BaseMethod(InterruptMethod().Key), False, 700)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the settings.
    ''' </summary>
    Public Sub LoadSettings()
        Try
            ' For NoWinUpdates, NoHiddenApps, RibbonExpanded, UninstallHistory, CheckUpdates and
            ' DetectApps, an empty or missing value counts as True. Example: NoWinUpdates unset
            ' gives m_ListListener True, so switchWinUpdates starts off.
            Dim _winUpdSetting As String = ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.CurrentUser, "NoWinUpdates")
            m_ListListener = String.IsNullOrEmpty(_winUpdSetting) OrElse MappingItemStrategy.ToBool(_winUpdSetting)
            Dim _hiddenAppsSetting As String = ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.CurrentUser, "NoHiddenApps")
            m_IssuerListener = String.IsNullOrEmpty(_hiddenAppsSetting) OrElse MappingItemStrategy.ToBool(_hiddenAppsSetting)
            ' The two No-prefixed settings are inverted for their switches: True hides the item,
            ' so the switch shows False.
            switchHiddenComponents.Value = Not m_IssuerListener
            ' The switch stays visible while hidden apps are shown, or when ShowHiddenAppsOption
            ' reads as true.
            switchHiddenComponents.Visible = Not m_IssuerListener OrElse
                                             MappingItemStrategy.ToBool(
                                                 ServiceCollectionDescriptor.GetSetting(
                                                     ServiceCollectionDescriptor.IndexerIndexer.CurrentUser, "ShowHiddenAppsOption"))
            switchWinUpdates.Value = Not m_ListListener

            m_DefinitionListener =
                MappingItemStrategy.ToShort(ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.CurrentUser, "DoubleClickAction"))
            Dim allowUnattendedForceUninstall =
                    MappingItemStrategy.ToBool(ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.CurrentUser, "AllowUnattendedForceUninstall"))
            btnForceUninstallUnatt.Visible = allowUnattendedForceUninstall
            ' Without permission for unattended runs, the force-uninstall button loses its
            ' drop-down items as well as the unattended button.
            If Not allowUnattendedForceUninstall Then
                btnForceUninstall.SubItems.Clear()
            End If
            ' 0 checks the regular double-click option and 1 the forced one; any other value
            ' checks neither, and the list double-click handler then does nothing.
            Select Case m_DefinitionListener
                Case 0
                    buttonDblClickUninstall.Checked = True
                Case 1
                    buttonDblClickForce.Checked = True
            End Select

            Dim _ribbonExpanded As String = ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.CurrentUser, "RibbonExpanded")
            topRibbon.Expanded = String.IsNullOrEmpty(_ribbonExpanded) OrElse MappingItemStrategy.ToBool(_ribbonExpanded)

            Dim uninstallHistory As String = ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.CurrentUser, "UninstallHistory")
            _InfoListener = String.IsNullOrEmpty(uninstallHistory) OrElse MappingItemStrategy.ToBool(uninstallHistory)
            switchUninstallHistory.Value = _InfoListener

            ' Both move buttons follow the same result and are not tied to a user setting.
            buttonMove.Visible = MethodSerializer.VisitRecord()
            buttonMoveCm.Visible = MethodSerializer.VisitRecord()

            Dim _checkUpdates As String = ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.CurrentUser, "CheckUpdates")
            m_StubListener = String.IsNullOrEmpty(_checkUpdates) OrElse MappingItemStrategy.ToBool(_checkUpdates)
            switchCheckUpdates.Value = m_StubListener

            Dim _detectApps As String = ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.CurrentUser, "DetectApps")
            m_FieldListener = String.IsNullOrEmpty(_detectApps) OrElse MappingItemStrategy.ToBool(_detectApps)
            switchDetectNewApps.Value = m_FieldListener
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the ribbon buttons, their context-menu counterparts and the command box together.
    ''' </summary>
    Private Sub SetButtonsAccess(acc As Boolean)
        Try
            buttonMove.Enabled = acc
            buttonMoveCm.Enabled = acc
            btnChangeAppIcon.Enabled = acc
            btnSearchOnline.Enabled = acc
            btnCopy.Enabled = acc
            btnAdvancedDetails.Enabled = acc
            btnGroups.Enabled = acc
            btnUninstall.Enabled = acc
            btnForceUninstall.Enabled = acc
            btnDelEntry.Enabled = acc
            ' Disabling hides Change and Repair, but enabling never makes them visible again; that
            ' is left to other code.
            If Not acc AndAlso buttonChange.Visible Then
                buttonChange.Visible = False
                buttonRepair.Visible = False
            End If
            buttonChange.Enabled = acc
            buttonRepair.Enabled = acc
            btnForceUninstallUnatt.Enabled = acc
            btnCQuickWeb.Enabled = acc
            btnCQuickSupport.Enabled = acc
            btnCSearchOnline.Enabled = acc
            btnCCopy.Enabled = acc
            btnCAdvancedDetails.Enabled = acc
            btnCMoveToGroup.Enabled = acc
            btnCUninstall.Enabled = acc
            btnCForceUninstall.Enabled = acc
            txtCommand.Enabled = acc
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' Handles the MouseUp event of the ulist control.
    ''' </summary>
    Private Sub UninstallList_MouseUp(sender As Object, e As MouseEventArgs) Handles ulist.MouseUp
        Try
            ' Clicking in the list moves the ribbon off tabTrial and back to tabHome; other tabs
            ' are left as they are.
            If topRibbon.SelectedRibbonTabItem Is tabTrial Then _
                topRibbon.SelectedRibbonTabItem = tabHome
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnRefresh control.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click, btnCRefresh.Click
        Try
            ' A manual refresh passes an empty key, so no particular app is targeted.
            StartCheckForNewAppsWorker("", True, False)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnUninstall control.
    ''' </summary>
    Private Sub btnUninstall_Click(sender As Object, e As EventArgs) Handles btnUninstall.Click, btnCUninstall.Click
        ' No Try is needed here because StartRegularUninstall handles its own exceptions.
        StartRegularUninstall(ComputeMethod())
    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnForceUninstall control.
    ''' </summary>
    Private Sub btnForceUninstall_Click(sender As Object, e As EventArgs) _
        Handles btnForceUninstall.Click, btnCForceUninstall.Click
        ForceUninstallSelectedApps(False)
    End Sub

    ''' <summary>
    ''' If the user has turned off the warning, the unattended forced uninstall starts at once;
    ''' otherwise the warning form is shown and nothing is launched here.
    ''' </summary>
    Private Sub StartForceUninstallUnattended()
        Try
            If MappingItemStrategy.ToBool(ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.CurrentUser, "DoNotShowUnattendedWarning")) Then
                ForceUninstallSelectedApps(True)
                Return
            End If
            ShowFormInsideSlide(New ExpressionMethod(), False, 700)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnForceUninstallUnatt control.
    ''' </summary>
    Private Sub btnForceUninstallUnatt_Click(sender As Object, e As EventArgs) Handles btnForceUninstallUnatt.Click
        StartForceUninstallUnattended()
    End Sub

    Private Sub btnAdvancedDetails_Click(sender As Object, e As EventArgs) _
        Handles btnCAdvancedDetails.Click, btnAdvancedDetails.Click
        StartShowDetails()
    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnSearchOnline control.
    ''' </summary>
    Private Sub btnSearchOnline_Click(sender As Object, e As EventArgs) _
        Handles btnSearchOnline.Click, btnCSearchOnline.Click
        ' Searches by the app's Name; nothing happens when no item is returned.
        If Not InterruptMethod() Is Nothing Then IndexerItem.SearchOnline(InterruptMethod().Name)
    End Sub

    Private Sub StartAddManually()
        Try
            ShowFormInsideSlide(New  _
                ItemWrapperDeSerializer(), False, 700)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnAddManually_Click(sender As Object, e As EventArgs) _
        Handles btnAddManually.Click
        StartAddManually()
    End Sub

    ''' <summary>
    ''' Handles the DoubleClick event of the ulist control.
    ''' </summary>
    Private Sub UninstallList_DoubleClick(sender As Object, e As EventArgs) Handles ulist.DoubleClick
        ' The action follows the DoubleClickAction value loaded in LoadSettings, and only when an
        ' item is returned.
        If Not InterruptMethod() Is Nothing Then
            Select Case m_DefinitionListener
                Case 0
                    StartRegularUninstall(ComputeMethod())
                Case 1
                    ForceUninstallSelectedApps(False)
            End Select
        End If
    End Sub

    Private Sub btnLargeIconsView_Click(sender As Object, e As EventArgs) Handles btnLargeIconsView.Click
        ' Large icons are always shown with groups, and the choice is saved.
        SetView(StreamReadOperationOptimization.LargeIcons, True, True)
    End Sub

    ''' <summary>
    ''' Clears all view checks, then sets grouping, the menu checks, image lists and row heights for
    ''' the chosen mode and relays out the ribbon. It optionally saves View as an integer and
    ''' ViewGroups as True or False, then scrolls to keep the selection and the tab's top item
    ''' visible.
    ''' </summary>
    Private Sub SetView(appView As StreamReadOperationOptimization, Optional showGroups As Boolean = True,
                        Optional saveSettings As Boolean = True)
        UncheckAllViews()
        ulist.ShowGroups = showGroups

        Select Case appView
            Case StreamReadOperationOptimization.LargeIcons
                btnLargeIconsView.Checked = True
                ulist.LargeImageList = imgBig
                ulist.View = View.Tile
                uhistorylist.SmallImageList = imageBigHistory
                startlist.SmallImageList = imgStBig
            Case StreamReadOperationOptimization.SmallIcons
                ' The parent menu item and one sub-item are both checked; View1 means grouped and
                ' View3 means ungrouped.
                If showGroups Then
                    btnAdvancedDetailsView.Checked = True
                    btnAdvancedDetailsView1.Checked = True
                Else
                    btnAdvancedDetailsView3.Checked = True
                    btnAdvancedDetailsView.Checked = True
                End If
                ' Small icons still use the large image list in Details view. The row height is
                ' the large icon height plus 4, for example 32 + 4 = 36 pixels.
                ulist.SmallImageList = imgBig
                ulist.View = View.Details
                uhistorylist.SmallImageList = imageBigHistory
                startlist.SmallImageList = imgStBig

                Dim rowHeight = SystemInformation.IconSize.Height + 4
                ulist.RowHeight = rowHeight
                uhistorylist.RowHeight = rowHeight
                startlist.RowHeight = rowHeight
            Case StreamReadOperationOptimization.Details
                If showGroups Then
                    btnAdvancedDetailsView2.Checked = True
                    btnAdvancedDetailsView.Checked = True
                Else
                    btnAdvancedDetailsView4.Checked = True
                    btnAdvancedDetailsView.Checked = True
                End If

                ' Details uses the small image lists, with rows at the small icon height plus 4,
                ' for example 16 + 4 = 20 pixels.
                Dim rowHeight = SystemInformation.SmallIconSize.Height + 4
                ulist.RowHeight = rowHeight
                uhistorylist.RowHeight = rowHeight
                startlist.RowHeight = rowHeight
                uhistorylist.SmallImageList = imageSmallHistory

                startlist.SmallImageList = imgStSmall
                ulist.SmallImageList = imgSmall
                ulist.View = View.Details
        End Select
        ribbonGeneral.PerformLayout()
        topRibbon.Refresh()
        If saveSettings Then
            ' The enum is stored as its integer value, so the saved value depends on the enum's
            ' numbering.
            ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.CurrentUser, "View", CType(appView, Integer).ToString())
            ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.CurrentUser, "ViewGroups", showGroups.ToString())
        End If

        ' After a layout change, the first selected app is scrolled back into view.
        If ulist.SelectedObjects.Count > 0 Then _
            ulist.EnsureModelVisible(ulist.SelectedObjects.OfType(Of SmartyApp).FirstOrDefault())
        If Not superTab.SelectedTab Is Nothing Then EnsureTopItemVisible(superTab.SelectedTab.Name)
    End Sub

    Private Sub btnAdvancedDetailsView1_Click(sender As Object, e As EventArgs) _
        Handles btnAdvancedDetailsView1.Click, btnAdvancedDetailsView3.Click
        ' View1 turns grouping on and View3 turns it off; the sender decides which.
        SetView(StreamReadOperationOptimization.SmallIcons, sender IsNot btnAdvancedDetailsView3, True)
    End Sub

    Private Sub btnAdvancedDetailsView2_Click(sender As Object, e As EventArgs) _
        Handles btnAdvancedDetailsView2.Click, btnAdvancedDetailsView4.Click
        ' View2 turns grouping on and View4 turns it off, the same way as for small icons.
        SetView(StreamReadOperationOptimization.Details, sender IsNot btnAdvancedDetailsView4, True)
    End Sub

    Private Sub btnCreateNewGroup_Click(sender As Object, e As EventArgs) _
        Handles btnCreateNewGroup.Click, buttonCreateGroup2.Click
        ' Both the ribbon button and the second create button lead to the same group creation.
        CreateNewGroup()
    End Sub

#End Region
End Class
End Namespace
