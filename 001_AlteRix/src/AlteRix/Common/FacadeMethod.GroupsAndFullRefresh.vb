' Keeps the form's group tabs and two group menus in step with the app-to-group bindings held by
' TestCollectionDescriptor, and also runs a background validation check and a full rescan. Each
' group appears under three item names: "TABGRP"+Id for a tab, "GRP"+Id in btnGroups and "GRPC"+Id
' in btnCMoveToGroup. Removal, visibility and click routing all look items up by these prefixes.
' LoadGroups must run before the other group methods, because it fills comparatorListener and
' m_RepositoryListener, which they use as the fallback tab and to skip built-in tabs. Moving apps
' rebinds them, saves the bindings, then hides tabs of groups left empty and shows the target tab.
#Region " Imports "

Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports SmartyApp
Imports AlteRix.Descriptors
Imports AlteRix.Serialization
Imports AlteRix.Producers
Imports BrightIdeasSoftware

#End Region
Namespace AlteRix.Common
Partial Public Class FacadeMethod
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

#Region " Private consts & vars "

    ''' <summary>
    ''' Set after SmartyIo.Init succeeds, so each later ShowDays call skips the initialisation.
    ''' </summary>
    Private m_ErrorListener As Boolean


    ''' <summary>
    ''' Current validation worker; ShowDays replaces it on each call but refuses to start while it
    ''' is still busy.
    ''' </summary>
    Private m_ClassListener As BackgroundWorker


    ''' <summary>
    ''' Built-in "tabgrpinstalled" tab, set by LoadGroups; whenever a selected group tab is hidden
    ''' or items leave all groups, selection falls back here.
    ''' </summary>
    Private comparatorListener As SuperTabItem

    ''' <summary>
    ''' Built-in "tabgrpautostart" tab, set by LoadGroups; HideUnusedGroups skips it so it is never
    ''' hidden for having no bound apps.
    ''' </summary>
    Private m_RepositoryListener As SuperTabItem


    ''' <summary>
    ''' Used to determine expired validation method
    ''' </summary>
    Private _WorkerListener As Boolean

    ''' <summary>
    ''' Used to determine days exceeded validation method
    ''' </summary>
    Private _MessageListener As Boolean

    ''' <summary>
    ''' This field is used for storing last trial check date
    ''' </summary>
    Private m_ServerListener As DateTime?

#End Region

#Region " Groupping "

    ''' <summary>
    ''' Rebuilds every group tab and menu entry from freshly loaded groups, with a default entry
    ''' first in both menus; any exception is passed to AlgoSingletonProducer.Handle rather than
    ''' rethrown.
    ''' </summary>
    Public Sub LoadGroups()
        Try
            TestCollectionDescriptor.LoadSmartyGroups()
            btnGroups.SubItems.Clear()
            btnCMoveToGroup.SubItems.Clear()

            ' The "$default$" tag matches no group Id unless a group has that Id, so clicking
            ' these entries passes Nothing to MoveSelectedItemsToGroup and unbinds the selected
            ' apps.
            Dim bDefaultGrp As New ButtonItem("GRPDefaultGroup", My.Resources.DefaultText) With {.Tag = "$default$"}
            Dim bDefaultCmenu As New ButtonItem("GRPbtnCDefault", My.Resources.DefaultText) With {.Tag = "$default$", .BeginGroup = True}

            btnGroups.SubItems.Add(bDefaultGrp)
            btnCMoveToGroup.SubItems.Add(bDefaultCmenu)

            ' Tabs are cleared before the loop, so AddSmartyGroupButtons always creates new tabs
            ' here instead of reusing existing ones.
            superTab.Tabs.Clear()
            For Each g As SmartyGroup In TestCollectionDescriptor.Groups.Where(Function(g1) Not String.IsNullOrEmpty(g1.Name))
                AddSmartyGroupButtons(g)
            Next

            ' Single throws if the loaded groups do not produce exactly one tab of this name, and
            ' the handler below then catches it before selection and sorting run.
            comparatorListener = superTab.Tabs.OfType(Of SuperTabItem).Single(Function(t) t.Name.Equals("tabgrpinstalled", StringComparison.InvariantCultureIgnoreCase))
            m_RepositoryListener = superTab.Tabs.OfType(Of SuperTabItem).Single(Function(t) t.Name.Equals("tabgrpautostart", StringComparison.InvariantCultureIgnoreCase))

            superTab.SelectedTab = comparatorListener

            ' Removal is offered only while at least one non-default group exists.
            btnRemoveGroup.Enabled = TestCollectionDescriptor.Groups.Any(Function(g) Not g.IsDefault)

            SortSmartyGroupTabs()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sorts tabs and both menus in place; the two menus use AdapterWrapper with opposite flags.
    ''' </summary>
    Private Sub SortSmartyGroupTabs()
        Try
            superTab.Tabs.Sort(New AlteRix.Properties.ComposerWrapperProperty())

            btnCMoveToGroup.SubItems.Sort(New AdapterWrapper(False))
            btnGroups.SubItems.Sort(New AdapterWrapper(True))
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each lookup is checked with Contains first, so an Id with no tab or no menu entry is skipped
    ''' rather than failing.
    ''' </summary>
    Private Sub RemoveSmartyGroupButtons(groupId As String)
        Dim tsi = String.Format("TABGRP{0}", groupId)
        If superTab.Tabs.Contains(tsi) Then
            superTab.Tabs.Remove(tsi)
        End If

        Dim grp = String.Format("GRP{0}", groupId)
        If btnGroups.SubItems.Contains(grp) Then
            btnGroups.SubItems.Remove(grp)
        End If

        Dim grpc = String.Format("GRPC{0}", groupId)
        If btnCMoveToGroup.SubItems.Contains(grpc) Then
            btnCMoveToGroup.SubItems.Remove(grpc)
        End If
    End Sub

    ''' <summary>
    ''' New tabs are added hidden and are shown later by CheckIfAllGroupsAreVisible or
    ''' SetSuperTabItemVisible once apps are bound. If a tab or GRP button already exists, the
    ''' method only makes it visible and returns, so nothing after that point runs for this group.
    ''' </summary>
    Private Sub AddSmartyGroupButtons(smartyGroup As SmartyGroup)
        If smartyGroup.ShowAsTab Then
            Dim tsi = "TABGRP" & smartyGroup.Id
            If superTab.Tabs.Contains(tsi) Then
                superTab.Tabs(tsi).Visible = True
                Return
            Else
                Dim g = New SuperTabItem() With {.Name = tsi, _
                                                 .Text = smartyGroup.Name, _
                                                 .Image = smartyGroup.Image16, _
                                                 .GlobalName = smartyGroup.Id, _
                                                 .CommandParameter = smartyGroup}

                ' CommandParameter keeps the group object on the tab, and GlobalName keeps its Id.
                superTab.Tabs.Add(g)
                g.Visible = False
            End If
        End If

        If smartyGroup.IsAllowedForUse Then
            Dim grp = String.Format("GRP{0}", smartyGroup.Id)
            If btnGroups.SubItems.Contains(grp) Then
                btnGroups.SubItems(grp).Visible = True
                Return
            Else
                Dim g = New ButtonItem(grp, smartyGroup.Name) With {.Tag = smartyGroup.Id, _
                                                                    .Image = smartyGroup.Image16, _
                                                                    .GlobalName = smartyGroup.Id}
                btnGroups.SubItems.Add(g)
            End If

            ' The GRPC entry is created without a Contains check, so it relies on btnCMoveToGroup
            ' having been cleared, as LoadGroups does.
            Dim grpc = String.Format("GRPC{0}", smartyGroup.Id)
            Dim gc = New ButtonItem(grpc, smartyGroup.Name) With {.Tag = smartyGroup.Id, _
                                                                  .Image = smartyGroup.Image16, _
                                                                  .GlobalName = smartyGroup.Id}
            btnCMoveToGroup.SubItems.Add(gc)
        End If
    End Sub

    ''' <param name="groupName">group id of super tab. (not name)</param>
    ''' <param name="isVisible">true/false</param>
    ''' <param name="selectTab">Activate this tab or not</param>
    Private Sub SetSuperTabItemVisible(groupName As String, Optional isVisible As Boolean = True, Optional selectTab As Boolean = False)

        ' Matches by exact name, e.g. groupName "7" finds "TABGRP7"; SingleOrDefault returns
        ' Nothing when there is no tab and throws when there are duplicates.
        Dim tabItem = superTab.Tabs.OfType(Of SuperTabItem).SingleOrDefault(Function(t) t.Name = "TABGRP" & groupName)
        If tabItem IsNot Nothing Then
            If tabItem.Visible <> isVisible Then
                ' Selection is moved to the installed tab before a selected tab is hidden, so the
                ' strip is never left showing a hidden tab.
                If superTab.SelectedTab Is tabItem Then
                    superTab.SelectedTab = comparatorListener
                End If

                tabItem.Visible = isVisible
            End If

            ' Selection is applied even when visibility did not change, so an already visible tab
            ' can still be activated.
            If selectTab Then
                superTab.SelectedTab = tabItem
            End If
        End If

    End Sub

    ''' <summary>
    ''' Checks if you should show tab for each group
    ''' This checking was needed to set visibility for user's groups. method "HideUnusedGroups"
    ''' sets visibility to false for all groups what has no applications.
    ''' </summary>
    Private Sub CheckIfAllGroupsAreVisible()
        Try
            If InvokeRequired Then
                ' Work is posted to the UI thread without waiting, so a background caller returns
                ' before visibility changes.
                BeginInvoke(CType(Sub() CheckIfAllGroupsAreVisible(), MethodInvoker))
            Else
                ' With no apps nothing is shown, and the recent, rare and history tabs keep their
                ' current state.
                If Struct.MapSpecification() Is Nothing OrElse Struct.MapSpecification().Count = 0 Then
                    Return
                End If

                ' Each app's group is looked up by Id and duplicates are removed, so each group's
                ' tab is shown at most once.
                Dim distinctGroupIDsForApps = Struct.MapSpecification().Select(Function(app) TestCollectionDescriptor.GetById(app.GroupId)).Distinct().ToList()

                distinctGroupIDsForApps.Where(Function(group) group.ShowAsTab).ToList().ForEach(Sub(group)
                                                                                                    SetSuperTabItemVisible(group.Id)
                                                                                                End Sub)

                ' The recent and rare tabs show only when some app that is neither a system
                ' component nor a Windows update carries the flag.
                superTab.Tabs("TABGRPrecent").Visible = Struct.MapSpecification().ToList().Any(Function(app) Not app.IsSystemComponent AndAlso Not app.IsWindowsUpdate AndAlso app.IsRecentlyInstalled)
                superTab.Tabs("TABGRPrare").Visible = Struct.MapSpecification().ToList().Any(Function(app) Not app.IsSystemComponent AndAlso Not app.IsWindowsUpdate AndAlso app.IsRarelyUsed)

                SetUninstallHistoryTabVisibility()
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
    Private Sub HideUnusedGroups()
        Try
            If InvokeRequired Then
                ' Unlike CheckIfAllGroupsAreVisible, this waits on the UI thread, so callers
                ' continue only after tabs are hidden.
                Invoke(CType(Sub() HideUnusedGroups(), MethodInvoker))
            Else
                'for each SuperTabItem : check if it is user's group and if there no links to that group - hide SuperTabItem

                For Each tabItem As SuperTabItem In superTab.Tabs.OfType(Of SuperTabItem).Where(Function(tab) tab.Name <> comparatorListener.Name AndAlso tab.Name <> m_RepositoryListener.Name AndAlso tab.Name <> "TABGRPrecent" AndAlso tab.Name <> "TABGRPrare" AndAlso tab.Name <> "TABGRPhistory")
                    ' Strips the six-character "TABGRP" prefix, e.g. "TABGRP42" gives group Id
                    ' "42".
                    Dim groupId = tabItem.Name.Substring(6)

                    If Not Struct.MapSpecification().Any(Function(link) link.GroupId = groupId) Then
                        If superTab.SelectedTab Is tabItem Then
                            superTab.SelectedTab = comparatorListener
                        End If

                        tabItem.Visible = False
                    End If
                Next
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Shows StubMethod in a slide with False and an empty Id; RemoveGroup opens the same form with
    ''' True and a chosen Id.
    ''' </summary>
    Private Sub CreateNewGroup()
        Try
            ShowFormInsideSlide(New StubMethod(False, ""), False, 700)

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Removes group.
    ''' </summary>
    Private Sub RemoveGroup()
        Try

            Dim selectedGroupId As String = String.Empty

            ' The group to preselect comes first from the selected tab's Id, and only if that
            ' yields nothing from InterruptMethod's GroupId; default groups are never preselected.
            If superTab.SelectedTab IsNot Nothing AndAlso superTab.SelectedTab.Name.StartsWith("TABGRP") Then
                Dim sghab = TestCollectionDescriptor.GetById(superTab.SelectedTab.Name.Replace("TABGRP", String.Empty))

                If sghab IsNot Nothing AndAlso Not sghab.IsDefault Then
                    selectedGroupId = sghab.Id
                End If
            End If

            If String.IsNullOrEmpty(selectedGroupId) AndAlso Not InterruptMethod() Is Nothing Then

                Dim sg As SmartyGroup = TestCollectionDescriptor.GetById(InterruptMethod().GroupId)
                If sg IsNot Nothing AndAlso Not sg.IsDefault Then
                    selectedGroupId = sg.Id
                End If
            End If


            ' selectedGroupId may still be empty here, and the form is opened anyway.
            ShowFormInsideSlide(New StubMethod(True, selectedGroupId), False, 700)

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnRemoveGroup_Click(sender As Object, e As EventArgs) Handles btnRemoveGroup.Click
        RemoveGroup()
    End Sub

    Private Sub ribbonGroup_ItemClick(sender As Object, e As EventArgs) Handles ribbonGroup.ItemClick
        Try
            If TypeOf sender Is ButtonItem Then
                Dim btn = DirectCast(sender, ButtonItem)
                If btn.Tag IsNot Nothing Then
                    ' Both "GRP" and "GRPC" names start with "GRP", so clicks from either menu
                    ' reach MoveSelectedItemsToGroup.
                    If btn.Name.StartsWith("GRP") Then
                        ' A tag with no matching group gives Nothing, which unbinds the selection;
                        ' duplicate Ids throw and are handled below.
                        Dim grp = TestCollectionDescriptor.Groups.SingleOrDefault(Function(gr) gr.Id = btn.Tag.ToString())
                        MoveSelectedItemsToGroup(grp)
                    End If
                End If
            End If

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Moves selected items to group.
    ''' </summary>
    ''' <param name="group">The group.</param>
    Private Sub MoveSelectedItemsToGroup(group As SmartyGroup)
        Try
            If Not ComputeMethod().Any() Then
                Return
            End If

            ' The selection is copied before rebinding so the same apps can be refreshed,
            ' reselected and scrolled to afterwards.
            Dim collectionOfApps As New List(Of SmartyApp)()
            ' Old group Ids are taken before rebinding; e.g. moving apps out of "3" leaves "3"
            ' here so its tab can be hidden if no app remains in it.
            Dim previousGroups = ComputeMethod().[Select](Function(app) app.GroupId).Distinct().ToList()

            collectionOfApps.AddRange(ComputeMethod())

            For Each app In ComputeMethod()
                If group Is Nothing Then
                    TestCollectionDescriptor.UnBoundAppFromGroup(app.Key)
                Else
                    TestCollectionDescriptor.BoundAppToGroup(app.Key, group.Id)
                End If
            Next

            TestCollectionDescriptor.SaveAppToGroupsBounds()

            UpdateGroupsForItems(collectionOfApps)

            For Each oldGroup In previousGroups
                Dim gr = oldGroup

                If Not Struct.MapSpecification().Any(Function(link) link.GroupId = gr) Then
                    SetSuperTabItemVisible(gr, False)
                End If
            Next

            ' The target tab is shown and selected; unbinding selects the installed tab instead.
            If group IsNot Nothing Then
                SetSuperTabItemVisible(group.Id, True, True)
            Else
                superTab.SelectedTab = comparatorListener
            End If

            ulist.SelectObjects(collectionOfApps)
            ' First does not fail here because the Any check at the top returned early on an empty
            ' selection.
            ulist.EnsureModelVisible(collectionOfApps.First())

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes rows only when apps is non-empty and the list's primary sort column is
    ''' m_ConfigListener; otherwise the list is left unchanged.
    ''' </summary>
    Private Sub UpdateGroupsForItems(apps As List(Of SmartyApp))
        If apps Is Nothing OrElse apps.Count = 0 Then
            Return
        End If

        If Not ulist.PrimarySortColumn Is m_ConfigListener Then
            Return
        End If

        ulist.UpdateObjects(apps)
    End Sub

#End Region

#Region " Validation / Ribbon "

    ''' <summary>
    ''' Shows the trial days dialog.
    ''' </summary>
    ''' <param name="selectTrialTab">if set to <c>true</c> [select trial tab].</param>
    ''' <param name="selectHomeTab">if set to <c>true</c> [select home tab].</param>
    ''' <param name="afterCheckAction">The after check action.</param>
    Private Sub ShowDays(Optional selectTrialTab As Boolean = False, Optional selectHomeTab As Boolean = True, Optional afterCheckAction As Action = Nothing)

        ' A busy worker is reported through the handler and the call returns, so two checks never
        ' run at once.
        If m_ClassListener IsNot Nothing AndAlso m_ClassListener.IsBusy Then
            AlgoSingletonProducer.Handle(New ApplicationException("Checkworker is busy"), Nothing, True, Nothing)
            Return
        End If

        ' Records the check time before the worker starts, whatever the result.
        m_ServerListener = DateTime.[Now]
        m_ClassListener = New BackgroundWorker()
        AddHandler m_ClassListener.DoWork, Sub(sender, e)
                                               Try
                                                   If Not m_ErrorListener Then
                                                       SmartyIo.Init()
                                                       m_ErrorListener = True
                                                   End If

                                                   ' Both validation results are written from the
                                                   ' worker thread into fields; if an exception occurs
                                                   ' they keep their earlier values.
                                                   _WorkerListener = SmartyIo.IsValid()
                                                   _MessageListener = SmartyIo.IsValidDays()

                                               Catch ex As Exception
                                                   AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
                                               End Try
                                           End Sub


        AddHandler m_ClassListener.RunWorkerCompleted, Sub(sender, e)
                                                       End Sub

        m_ClassListener.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnFullRefresh control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    Private Sub btnFullRefresh_Click(sender As Object, e As EventArgs) Handles btnFullRefresh.Click
        PerformFullRefresh()
    End Sub

    ''' <summary>
    ''' Steps run in order: clear the saved ignore list, delete the data file, clear memory, rebuild
    ''' image lists, then start a new scan, so the scan starts with no stored state. An exception
    ''' stops the remaining steps and goes to the handler.
    ''' </summary>
    Private Sub PerformFullRefresh()
        Try
            'Clear ignore list
            ServiceCollectionDescriptor.RemoveSetting("IgnoreList")

            'Clear data file
            Struct.DeleteDataFile()

            'Clear
            Struct.ClearAll()

            'Re-init imagelist
            InitImageLists()

            'Start full check
            StartCheckForNewAppsWorker("", True, False)

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region


End Class
End Namespace
