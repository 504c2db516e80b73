' Partial form code that switches the uninstall list between tile and detail views, builds the
' group tabs and the two group menus from SmartyGroups, moves selected apps between groups, and
' starts dialogs, a background check and a full refresh. A group id is the shared key: it becomes
' a tab named "TABGRP" & id, a menu button "GRP" & id and a context button "GRPC" & id, and the
' remove, visibility and click handlers find items by rebuilding those names. LoadGroups must run
' before the visibility helpers, because it fills _installedTab and _analysisTab, which they use
' as the fallback selection and as exclusions. Group tabs are created hidden;
' CheckIfAllGroupsAreVisible shows them and HideUnusedGroups hides them, depending on which groups
' own apps in ApplicationsRepository.AllApps.
Imports System.ComponentModel
Imports System.Management
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports Microsoft.Win32
Imports Sentry
Imports SmartyApp
Imports AlteRix.Data
Imports ErrorHandling

Namespace AlteRix
Partial Public Class FrmUninstall
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm




    Private Sub StartForceUninstallUnattended()
        Try
            ' Unless the "DoNotShowUnattendedWarning" setting converts to True, the warning form
            ' is shown in the slide instead of starting the uninstall, so the first run goes
            ' through that dialog.
            If Not SmartyUtils.ToBool(SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "DoNotShowUnattendedWarning")) Then
                ShowFormInsideSlide(New ForceUninstallDialogs.ForceUninstallWarningForm(), False, 700)
            Else
                ForceUninstallSelectedApps(True)
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnForceUninstallUnatt_Click(sender As Object, e As EventArgs) Handles btnForceUninstallUnatt.Click
        StartForceUninstallUnattended()
    End Sub

    Private Sub btnAdvancedDetails_Click(sender As Object, e As EventArgs) Handles btnCAdvancedDetails.Click, btnAdvancedDetails.Click
        StartShowDetails()
    End Sub

    Private Sub btnSearchOnline_Click(sender As Object, e As EventArgs) Handles btnSearchOnline.Click, btnCSearchOnline.Click
        ' With no selection the click does nothing; otherwise only the app's display name is
        ' passed to the search.
        If SelectedApp IsNot Nothing Then
            SmartyNet.SearchOnline(SelectedApp.Name)
        End If
    End Sub

    Private Sub StartAddManually()
        Try
            ShowFormInsideSlide(New AddManuallyDialog.AddManuallyForm(), False, 700)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnAddManually_Click(sender As Object, e As EventArgs) Handles btnAddManually.Click
        StartAddManually()
    End Sub

    Private Sub UninstallList_DoubleClick(sender As Object, e As EventArgs) Handles ulist.DoubleClick
        If SelectedApp IsNot Nothing Then
            ' The branch depends on _sortColumnIndex, not on the clicked row: 0 runs the regular
            ' uninstall on the whole selection, 1 runs a non-unattended force uninstall, and any
            ' other value does nothing.
            Select Case _sortColumnIndex
                Case 0
                    StartRegularUninstall(SelectedApps)
                Case 1
                    ForceUninstallSelectedApps(False)
            End Select
        End If
    End Sub

    Private Sub btnLargeIconsView_Click(sender As Object, e As EventArgs) Handles btnLargeIconsView.Click
        SetView(AppViews.Icons, True, True)
    End Sub

    ''' <summary>
    ''' Only one view's buttons may stay checked, so everything is unchecked first. Then the image
    ''' lists and view mode for all three lists are switched together, and the choice is optionally
    ''' persisted.
    ''' </summary>
    Private Sub SetView(appView As AppViews, Optional showGroups As Boolean = True, Optional saveSettings As Boolean = True)
        UncheckAllViews()
        ulist.ShowGroups = showGroups

        Select Case appView
            ' The tile view uses LargeImageList and leaves the row heights as they were; only the
            ' two detail views set RowHeight.
            Case AppViews.Icons
                btnLargeIconsView.Checked = True
                ulist.LargeImageList = imgBig
                ulist.View = View.Tile
                uhistorylist.SmallImageList = imageBigHistory
                startlist.SmallImageList = imgStBig

            Case AppViews.LargeIconsDetails
                ' Grouping and the view both drive the checked button: View1 means large icons
                ' with groups and View3 means large icons without, while the parent
                ' btnAdvancedDetailsView is checked either way.
                If showGroups Then
                    btnAdvancedDetailsView.Checked = True
                    btnAdvancedDetailsView1.Checked = True
                Else
                    btnAdvancedDetailsView3.Checked = True
                    btnAdvancedDetailsView.Checked = True
                End If

                ulist.SmallImageList = imgBig
                ulist.View = View.Details
                uhistorylist.SmallImageList = imageBigHistory
                startlist.SmallImageList = imgStBig

                ' Rows get 4 pixels of padding over the system icon, e.g. a 32-pixel icon height
                ' gives 36-pixel rows in all three lists.
                Dim rowHeight As Integer = SystemInformation.IconSize.Height + 4
                ulist.RowHeight = rowHeight
                uhistorylist.RowHeight = rowHeight
                startlist.RowHeight = rowHeight

            Case AppViews.SmallIconsDetails
                If showGroups Then
                    btnAdvancedDetailsView2.Checked = True
                    btnAdvancedDetailsView.Checked = True
                Else
                    btnAdvancedDetailsView4.Checked = True
                    btnAdvancedDetailsView.Checked = True
                End If

                ' Same padding for small icons, e.g. a 16-pixel small icon gives 20-pixel rows.
                Dim rowHeight As Integer = SystemInformation.SmallIconSize.Height + 4
                ulist.RowHeight = rowHeight
                uhistorylist.RowHeight = rowHeight
                startlist.RowHeight = rowHeight

                uhistorylist.SmallImageList = imageSmallHistory
                startlist.SmallImageList = imgStSmall
                ulist.SmallImageList = imgSmall
                ulist.View = View.Details
        End Select

        ' The ribbon is laid out again and redrawn so the new check states show at once.
        ribbonGeneral.PerformLayout()
        topRibbon.Refresh()

        If saveSettings Then
            ' The enum is saved as its integer text and showGroups as "True" or "False", so
            ' whatever reads these settings back has to parse those forms.
            SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "View", CInt(appView).ToString())
            SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "ViewGroups", showGroups.ToString())
        End If

        ' Changing the view can scroll the selection away, so the first selected SmartyApp is
        ' brought back into view.
        If ulist.SelectedObjects.Count > 0 Then
            ulist.EnsureModelVisible(ulist.SelectedObjects.OfType(Of SmartyApp)().FirstOrDefault())
        End If

        If superTab.SelectedTab IsNot Nothing Then
            EnsureTopItemVisible(superTab.SelectedTab.Name)
        End If
    End Sub

    Private Sub btnAdvancedDetailsView1_Click(sender As Object, e As EventArgs) Handles btnAdvancedDetailsView1.Click, btnAdvancedDetailsView3.Click
        ' One handler serves both buttons; grouping is off only when the sender is
        ' btnAdvancedDetailsView3.
        SetView(AppViews.LargeIconsDetails, sender IsNot btnAdvancedDetailsView3, True)
    End Sub

    Private Sub btnAdvancedDetailsView2_Click(sender As Object, e As EventArgs) Handles btnAdvancedDetailsView2.Click, btnAdvancedDetailsView4.Click
        ' Same pattern for small icons: btnAdvancedDetailsView4 turns grouping off,
        ' btnAdvancedDetailsView2 keeps it on.
        SetView(AppViews.SmallIconsDetails, sender IsNot btnAdvancedDetailsView4, True)
    End Sub

    Private Sub btnCreateNewGroup_Click(sender As Object, e As EventArgs) Handles btnCreateNewGroup.Click, buttonCreateGroup2.Click
        CreateNewGroup()
    End Sub

    Public Sub LoadGroups()
        Try
            ' Load groups
            SmartyGroups.LoadSmartyGroups()

            Dim btnDefault, btnCDefault As ButtonItem

            ' First clear all buttons
            btnGroups.SubItems.Clear()
            btnCMoveToGroup.SubItems.Clear()

            ' Both menus get a default entry tagged "$default$". When it is clicked,
            ' ribbonGroup_ItemClick normally finds no group with that id and passes Nothing, which
            ' unbinds the apps from their groups.
            btnDefault = New ButtonItem("GRPDefaultGroup", My.Resources.DefaultText)
            btnDefault.Tag = "$default$"
            btnCDefault = New ButtonItem("GRPbtnCDefault", My.Resources.DefaultText)
            btnCDefault.Tag = "$default$"
            btnCDefault.BeginGroup = True

            btnGroups.SubItems.Add(btnDefault)
            btnCMoveToGroup.SubItems.Add(btnCDefault)

            ' All tabs are removed here, so every tab that exists afterwards comes from
            ' AddSmartyGroupButtons.
            superTab.Tabs.Clear()

            Dim smartyGroup As SmartyGroup
            ' Add all groups except empty group
            For Each smartyGroup In SmartyGroups.Groups.Where(Function(g) Not String.IsNullOrEmpty(g.Name))
                AddSmartyGroupButtons(smartyGroup)
            Next

            ' Get  Default tab 
            _installedTab = superTab.Tabs.OfType(Of SuperTabItem).Single(Function(t) t.Name.Equals("tabgrpinstalled",
                                                                             StringComparison.InvariantCultureIgnoreCase))
            ' Because the tabs were just rebuilt from groups, these lookups succeed only if
            ' exactly one tab each matches "tabgrpinstalled" and "tabgrpautostart", ignoring case.
            ' Otherwise Single throws, the handler logs it and the selection, button state and
            ' sorting below are skipped.
            _analysisTab = superTab.Tabs.OfType(Of SuperTabItem).Single(Function(t) t.Name.Equals("tabgrpautostart",
                                                                   StringComparison.InvariantCultureIgnoreCase))
            superTab.SelectedTab = _installedTab

            ' Removal is offered only while at least one non-default group exists.
            btnRemoveGroup.Enabled = SmartyGroups.Groups.Any(Function(g) Not g.IsDefault)

            SortSmartyGroupTabs()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub SortSmartyGroupTabs()
        Try
            ' Tabs are ordered by the group-index comparer, and both menus use a comparer that
            ' keeps the default entry on top; the two menus pass different flags to it.
            superTab.Tabs.Sort(New TabSorting.GroupIndexComparer())

            btnCMoveToGroup.SubItems.Sort(New ButtonSorting.DefaultOnTopComparer(False))
            btnGroups.SubItems.Sort(New ButtonSorting.DefaultOnTopComparer(True))
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The names mirror those built in AddSmartyGroupButtons. Each removal is guarded, so a group
    ''' missing a tab or a button is handled without error.
    ''' </summary>
    Private Sub RemoveSmartyGroupButtons(groupId As String)
        Dim tabName = String.Format("TABGRP{0}", groupId)
        Dim nBtnGroup As String = String.Format("GRP{0}", groupId)
        Dim nBtnCGroup As String = String.Format("GRPC{0}", groupId)

        If superTab.Tabs.Contains(tabName) Then
            superTab.Tabs.Remove(tabName)
        End If

        If btnGroups.SubItems.Contains(nBtnGroup) Then
            btnGroups.SubItems.Remove(nBtnGroup)
        End If

        If btnCMoveToGroup.SubItems.Contains(nBtnCGroup) Then
            btnCMoveToGroup.SubItems.Remove(nBtnCGroup)
        End If

    End Sub

    ''' <summary>
    ''' Tabs and buttons are decided separately: ShowAsTab controls the tab and IsAllowedForUse
    ''' controls the menu buttons.
    ''' </summary>
    Private Sub AddSmartyGroupButtons(smartyGroup As SmartyGroup)
        ' Add tab
        If smartyGroup.ShowAsTab Then

            Dim tabName = "TABGRP" & smartyGroup.Id

            ' An existing tab is only made visible, and Exit Sub then skips the button code for
            ' that group too.
            If superTab.Tabs.Contains(tabName) Then
                superTab.Tabs(tabName).Visible = True
                Exit Sub
            Else
                Dim groupTabItem As New SuperTabItem() With {
                    .Name = tabName,
                    .Text = smartyGroup.Name,
                    .Image = smartyGroup.Image16,
                    .GlobalName = smartyGroup.Id,
                    .CommandParameter = smartyGroup
                }

                superTab.Tabs.Add(groupTabItem)

                ' New tabs start hidden; CheckIfAllGroupsAreVisible or SetSuperTabItemVisible
                ' shows them once the group has apps.
                groupTabItem.Visible = False
            End If

        End If

        If smartyGroup.IsAllowedForUse Then
            Dim nBtnGroup As String = String.Format("GRP{0}", smartyGroup.Id)

            ' Only the main menu is checked for an existing button; if it exists, that button is
            ' made visible and no context button is added.
            If btnGroups.SubItems.Contains(nBtnGroup) Then
                btnGroups.SubItems(nBtnGroup).Visible = True
            Else
                Dim btnGroup As New ButtonItem(nBtnGroup, smartyGroup.Name) With {
                .Tag = smartyGroup.Id,
                .Image = smartyGroup.Image16,
                .GlobalName = smartyGroup.Id
           }

                ' The context-menu copy uses the "GRPC" prefix so its name differs from the
                ' main-menu button's name.
                Dim btnCGroup As New ButtonItem(String.Format("GRPC{0}", smartyGroup.Id), smartyGroup.Name) With {
                .Tag = smartyGroup.Id,
                .Image = smartyGroup.Image16,
                .GlobalName = smartyGroup.Id
                }

                btnGroups.SubItems.Add(btnGroup)
                btnCMoveToGroup.SubItems.Add(btnCGroup)

            End If
        End If
    End Sub

    Private Sub SetSuperTabItemVisible(groupName As String, Optional isVisible As Boolean = True,
                                       Optional selectTab As Boolean = False)
        ' SingleOrDefault throws if two tabs share a name. With no match, the method does nothing.
        ' The callers pass the group id; the tab is named "TABGRP" & id (AddSmartyGroupButtons).
        Dim tab = superTab.Tabs.OfType(Of SuperTabItem)() _
            .SingleOrDefault(Function(t) t.Name = "TABGRP" & groupName)

        If tab IsNot Nothing Then
            ' If the tab being shown or hidden is selected, the selection first moves to the
            ' installed tab, so a hidden tab is never left selected.
            If tab.Visible <> isVisible Then
                If superTab.SelectedTab Is tab Then
                    superTab.SelectedTab = _installedTab
                End If
                tab.Visible = isVisible
            End If

            ' Selection is applied even when the visibility did not change, which lets callers
            ' just bring an already visible tab forward.
            If selectTab Then
                superTab.SelectedTab = tab
            End If
        End If
    End Sub

    Private Sub CheckIfAllGroupsAreVisible()
        Try
            ' Work can be requested from another thread; BeginInvoke queues it on the UI thread
            ' without waiting.
            If InvokeRequired Then
                BeginInvoke(New MethodInvoker(Sub() CheckIfAllGroupsAreVisible()))
                Exit Sub
            End If

            If ApplicationsRepository.AllApps Is Nothing OrElse ApplicationsRepository.AllApps.Count = 0 Then
                Exit Sub
            End If

            Dim allApps As List(Of SmartyApp) = ApplicationsRepository.AllApps.ToList()

            ' Show groups with apps
            Dim allTabGroups As List(Of SmartyGroup) = allApps.Select(Function(app) SmartyGroups.GetById(app.GroupId)) _
                .Distinct() _
                .ToList

            ' The recent and rare tabs are looked up by fixed name, and each is visible only when
            ' a non-system, non-Windows-Update app matches its flag.
            allTabGroups.Where(Function(group) group.ShowAsTab). _
                ToList.ForEach(Sub(group) SetSuperTabItemVisible(group.Id))

            ' Show smart trees if has apps

            superTab.Tabs("TABGRPrecent").Visible = allApps.Any(Function(app) Not app.IsSystemComponent AndAlso
                                                                              Not app.IsWindowsUpdate AndAlso
                                                                              app.IsRecentlyInstalled)

            superTab.Tabs("TABGRPrare").Visible = allApps.Any(Function(app) Not app.IsSystemComponent AndAlso
                                                                            Not app.IsWindowsUpdate AndAlso
                                                                            app.IsRarelyUsed)

            SetUninstallHistoryTabVisibility()

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub HideUnusedGroups()
        Try
            If InvokeRequired Then
                ' Unlike CheckIfAllGroupsAreVisible, this uses Invoke, so the calling thread waits
                ' until the tabs are updated.
                Invoke(New MethodInvoker(Sub() HideUnusedGroups()))
                Exit Sub
            End If

            ' The fixed tabs (installed, auto-start, recent, rare, history) never hide here,
            ' whatever apps exist.
            For Each groupTab As SuperTabItem In superTab.Tabs.OfType(Of SuperTabItem) _
                .Where(Function(tab) tab.Name <> _installedTab.Name AndAlso
                           tab.Name <> _analysisTab.Name AndAlso
                           tab.Name <> "TABGRPrecent" AndAlso
                           tab.Name <> "TABGRPrare" AndAlso
                           tab.Name <> "TABGRPhistory")
                ' Substring(6) strips the six-character "TABGRP" prefix, e.g. "TABGRPgames" gives
                ' the group id "games".
                Dim groupId = groupTab.Name.Substring(6)

                ' The match is ordinal and case-sensitive, so an app's GroupId has to equal the id
                ' in the tab name exactly to keep that tab visible.
                If Not AlteRix.Data.ApplicationsRepository.AllApps.Any(Function(app) String.Equals(app.GroupId, groupId)) Then

                    If superTab.SelectedTab Is groupTab Then
                        superTab.SelectedTab = _installedTab
                    End If

                    groupTab.Visible = False

                End If
            Next
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub


    Private Sub CreateNewGroup()
        Try
            ' False with an empty id opens the group dialog for creating a group; RemoveGroup
            ' passes True with an id.
            ShowFormInsideSlide(New GroupDialogs.GroupDialog(False, ""), False, 700)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub RemoveGroup()
        Try
            Dim groupId As String = String.Empty

            ' The selected tab's group comes first; the selected app's group is used only if that
            ' gives no usable id. Default groups are never chosen, so the dialog may get an empty
            ' id.
            If superTab.SelectedTab IsNot Nothing AndAlso superTab.SelectedTab.Name.StartsWith("TABGRP") Then

                Dim group = SmartyGroups.GetById(superTab.SelectedTab.Name.Replace("TABGRP", String.Empty))

                If group IsNot Nothing AndAlso Not group.IsDefault Then
                    groupId = group.Id
                End If
            End If

            If String.IsNullOrEmpty(groupId) AndAlso SelectedApp IsNot Nothing Then
                Dim group = SmartyGroups.GetById(SelectedApp.GroupId)

                If group IsNot Nothing AndAlso Not group.IsDefault Then
                    groupId = group.Id
                End If
            End If

            ShowFormInsideSlide(New GroupDialogs.GroupDialog(True, groupId), False, 700)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnRemoveGroup_Click(sender As Object, e As EventArgs) Handles btnRemoveGroup.Click
        RemoveGroup()
    End Sub

    Private Sub ribbonGroup_ItemClick(sender As Object, e As EventArgs) Handles ribbonGroup.ItemClick
        Try
            Dim btnGroupItem As ButtonItem

            ' Sender type
            If TypeOf sender IsNot ButtonItem Then
                Exit Sub
            End If

            btnGroupItem = CType(sender, ButtonItem)

            ' Group id
            If btnGroupItem.Tag Is Nothing Then
                Exit Sub
            End If

            If Not btnGroupItem.Name.StartsWith("GRP") Then
                Exit Sub
            End If

            ' The lookup ignores case; no match yields Nothing, which MoveSelectedItemsToGroup
            ' treats as unbinding. Two groups whose ids differ only by case would make
            ' SingleOrDefault throw, and the handler would log it.
            Dim smartyGroup = SmartyGroups.Groups.SingleOrDefault(Function(g) String.Equals(g.Id, CStr(btnGroupItem.Tag), StringComparison.InvariantCultureIgnoreCase))

            MoveSelectedItemsToGroup(smartyGroup)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub MoveSelectedItemsToGroup(group As SmartyGroup)
        Try

            If Not SelectedApps.Any() Then
                Exit Sub
            End If

            Dim items As New List(Of SmartyApp)
            ' The old group ids are captured before rebinding, so the loop below can hide tabs
            ' left empty by the move.
            Dim groupNames As List(Of String) = SelectedApps.Select(Function(app) app.GroupId).Distinct().ToList

            ' Add to bind items
            items.AddRange(SelectedApps)

            For Each app As SmartyApp In SelectedApps
                If group Is Nothing Then
                    SmartyGroups.UnBoundAppFromGroup(app.Key)
                Else
                    SmartyGroups.BoundAppToGroup(app.Key, group.Id)
                End If
            Next

            ' All bindings are changed first and saved in one call after the loop.
            SmartyGroups.SaveAppToGroupsBounds()

            UpdateGroupsForItems(items)


            ' For each groups (old binds groups of selected items)

            For Each groupName As String In groupNames
                ' Each old group whose id no longer appears on any app in AllApps has its tab
                ' hidden.
                If Not AlteRix.Data.ApplicationsRepository.AllApps.Any(Function(app) String.Equals(app.GroupId, groupName)) Then
                    SetSuperTabItemVisible(groupName, isVisible:=False, selectTab:=False)
                End If
            Next

            ' The target tab is shown and selected; when unbinding, the view falls back to the
            ' installed tab.
            If group IsNot Nothing Then
                SetSuperTabItemVisible(group.Id, isVisible:=True, selectTab:=True)
            Else
                superTab.SelectedTab = _installedTab
            End If

            Me.ulist.SelectObjects(items)
            ' items is not empty here because the method exits when nothing is selected.
            Me.ulist.EnsureModelVisible(items.First())

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub UpdateGroupsForItems(apps As List(Of SmartyApp))
        ' Rows are refreshed only when the list is sorted by the group column, since only then
        ' does the grouping depend on GroupId.
        If apps Is Nothing OrElse apps.Count = 0 OrElse
           ulist.PrimarySortColumn IsNot _groupColumn Then
            Exit Sub
        End If

        ulist.UpdateObjects(apps)
    End Sub

    Dim _checkWorker As BackgroundWorker

    ''' <summary>
    ''' The group column; UpdateGroupsForItems compares it with ulist.PrimarySortColumn.
    ''' </summary>
    Dim _groupColumn As OLVColumn

    Dim _isValid As Boolean

    Private Sub ShowDays(Optional selectTrialTab As Boolean = False, Optional selectHomeTab As Boolean = True,
                         Optional afterCheckAction As Action = Nothing)
        ' Only one check runs at a time; a second request is logged as an error and dropped, and
        ' its afterCheckAction never runs.
        If _checkWorker IsNot Nothing AndAlso _checkWorker.IsBusy Then
            ErrorLog.Handle(New ApplicationException("Checkworker is busy"), Nothing, True, Nothing)
            Exit Sub
        End If

        ' The time is recorded when the check starts, not when it finishes.
        _lastCheckTime = DateTime.Now

        _checkWorker = New BackgroundWorker()

        ' DoWork runs on a background thread. SmartyIo.Init runs only before the first check that
        ' gets past it, guarded by _dayCheckDone, and both results are refreshed on every run.
        AddHandler _checkWorker.DoWork, Sub(s, e)
                                   Try

                                       If Not _dayCheckDone Then
                                           SmartyIo.Init()
                                           _dayCheckDone = True
                                       End If

                                       _isLicensed = SmartyIo.IsValid()
                                       _isFiltering = SmartyIo.IsValidDays()


                                   Catch ex As Exception
                                       ' Errors are caught inside DoWork, so the worker still
                                       ' completes normally and afterCheckAction still runs.
                                       ErrorLog.Handle(ex, Nothing, True, Nothing)
                                   End Try
                               End Sub

        ' When the worker is started from the UI thread, RunWorkerCompleted is raised back on that
        ' thread, so afterCheckAction can touch controls.
        AddHandler _checkWorker.RunWorkerCompleted, Sub(s, e)
                                                        If afterCheckAction IsNot Nothing Then afterCheckAction()
                                                    End Sub

        _checkWorker.RunWorkerAsync()

    End Sub

    Private Sub btnFullRefresh_Click(sender As Object, e As EventArgs) Handles btnFullRefresh.Click
        PerformFullRefresh()
    End Sub

    Private Sub PerformFullRefresh()
        Try

            ' Remove cache
            SmartySettings.RemoveSetting("IgnoreList")
            ApplicationsRepository.DeleteDataFile()
            ApplicationsRepository.ClearAll()

            InitImageLists()

            ' Start app check
            StartCheckForNewAppsWorker("", True, False)

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub
End Class

End Namespace
