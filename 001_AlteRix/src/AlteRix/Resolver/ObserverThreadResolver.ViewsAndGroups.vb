' Drives the form's view modes, its group tabs and group menus, the moving of selected apps
' between groups, and the slide-in dialogs for uninstalling and for creating or removing groups.
' LoadGroups rebuilds the tabs and menu items from IndexerFactory.Groups through
' AddSmartyGroupButtons. Tabs are created hidden, shown later by CheckIfAllGroupsAreVisible and
' MoveSelectedItemsToGroup, and hidden by HideUnusedGroups. Tabs and buttons are tied to a group
' only by their names: "TABGRP", "GRP" or "GRPC" followed by the group Id, with the Id also kept
' in Tag or GlobalName. _AttributeConfiguration is the fallback tab whenever the selected tab is
' hidden, so LoadGroups must succeed before the methods that read it.
Imports System.ComponentModel
Imports System.ServiceProcess
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports SmartyApp
Imports AlteRix.Classes
Imports AlteRix.Common
Imports AlteRix.Managers
Imports AlteRix.Resolver
Imports AlteRix.Templates
Imports System.Management
Imports Microsoft.WindowsAPICodePack.Taskbar

Namespace AlteRix.Resolver
    Partial Public Class ObserverThreadResolver
        Inherits MetroAppForm

        ''' <summary>
        ''' Chooses what a double-click on the list does: 0 runs a regular uninstall of
        ''' DisableCallback, 1 runs ForceUninstallSelectedApps(False), and any other value does
        ''' nothing.
        ''' </summary>
        Private m_ResolverConfiguration As Short
        ''' <summary>
        ''' Set after SmartyIo.Init has run inside the ShowDays worker, so Init runs only on the
        ''' first check that gets that far without throwing.
        ''' </summary>
        Private m_InvocationConfiguration As Boolean
        ''' <summary>
        ''' Worker of the latest ShowDays run; it is kept so a new run can be refused while this one
        ''' is busy.
        ''' </summary>
        Private listenerConfiguration As BackgroundWorker
        ''' <summary>
        ''' Tab named "tabgrpinstalled" found by LoadGroups; it is selected by default and whenever
        ''' the selected tab is hidden, and HideUnusedGroups never hides it.
        ''' </summary>
        Private _AttributeConfiguration As SuperTabItem
        ''' <summary>
        ''' Tab named "tabgrpautostart" found by LoadGroups; HideUnusedGroups never hides it.
        ''' </summary>
        Private adapterConfiguration As SuperTabItem
        ''' <summary>
        ''' UpdateGroupsForItems refreshes moved items in the list only while this column is the
        ''' list's primary sort column.
        ''' </summary>
        Private m_ReponseConfiguration As OLVColumn
        ''' <summary>
        ''' Result of SmartyIo.IsValid, written on the ShowDays worker thread.
        ''' </summary>
        Private policyConfiguration As Boolean
        ''' <summary>
        ''' Result of SmartyIo.IsValidDays, written on the ShowDays worker thread.
        ''' </summary>
        Private listConfiguration As Boolean
        ''' <summary>
        ''' Time at which the last ShowDays check started; it is set before the worker is created.
        ''' </summary>
        Private databaseConfiguration As Date?

        Private Sub StartForceUninstallUnattended()
            Try
                ' The warning slide appears unless the stored "DoNotShowUnattendedWarning" setting
                ' converts to True; only then does the forced uninstall start directly, with True
                ' passed.
                Dim noWarning = MessageAnnotationClass.ToBool(TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.Observer, "DoNotShowUnattendedWarning"))

                If Not noWarning Then
                    ShowFormInsideSlide(New ErrorThreadResolver, False, 700)
                Else
                    ForceUninstallSelectedApps(True)
                End If
            Catch ex As Exception
                AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub btnForceUninstallUnatt_Click(sender As Object, e As EventArgs) Handles btnForceUninstallUnatt.Click
            StartForceUninstallUnattended()
        End Sub

        Private Sub btnAdvancedDetails_Click(sender As Object, e As EventArgs) Handles btnAdvancedDetails.Click, btnCAdvancedDetails.Click
            StartShowDetails()
        End Sub

        Private Sub btnSearchOnline_Click(sender As Object, e As EventArgs) Handles btnSearchOnline.Click, btnCSearchOnline.Click
            ' ViewCallback is called again inside the If, so the Nothing check guards a second
            ' call rather than a stored value.
            If ViewCallback() IsNot Nothing Then
                GlobalAnnotationManager.SearchOnline(ViewCallback.Name)
            End If
        End Sub

        Private Sub StartAddManually()
            Try
                ShowFormInsideSlide(New ConsumerAnnotationClass, False, 700)
            Catch ex As Exception
                AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub btnAddManually_Click(sender As Object, e As EventArgs) Handles btnAddManually.Click
            StartAddManually()
        End Sub

        Private Sub UninstallList_DoubleClick(sender As Object, e As EventArgs) Handles ulist.DoubleClick
            If ViewCallback Is Nothing Then
                Exit Sub
            End If

            Select Case m_ResolverConfiguration
                Case 0
                    StartRegularUninstall(DisableCallback)
                Case 1
                    ForceUninstallSelectedApps(False)
            End Select
        End Sub

        Private Sub btnLargeIconsView_Click(sender As Object, e As EventArgs) Handles btnLargeIconsView.Click
            SetView(ModelRelationshipCardinalityStyle.ModeColorConfiguration, True, True)
        End Sub

        ''' <summary>
        ''' Applies one of three list layouts. Tile with big images for large icons, Details with
        ''' big images for ScaleConfiguration, or Details with small images for TypeConfiguration.
        ''' It checks the matching ribbon buttons, optionally persists the choice, and then scrolls
        ''' the selection and the selected tab back into view.
        ''' </summary>
        Private Sub SetView(ByVal appView As ModelRelationshipCardinalityStyle, Optional ByVal showGroups As Boolean = True, Optional ByVal saveSettings As Boolean = True)
            ' Clearing every view button first keeps only the buttons of the chosen view checked.
            UncheckAllViews()

            ulist.ShowGroups = showGroups

            Select Case appView
                Case ModelRelationshipCardinalityStyle.ModeColorConfiguration
                    btnLargeIconsView.Checked = True
                    ulist.LargeImageList = imgBig
                    ulist.View = View.Tile

                    uhistorylist.SmallImageList = imageBigHistory
                Case ModelRelationshipCardinalityStyle.ScaleConfiguration
                    ' The grouped and ungrouped variants check different sub-buttons (1 or 3 here,
                    ' 2 or 4 below), while btnAdvancedDetailsView is checked in both because it is
                    ' the shared details entry.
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
                Case ModelRelationshipCardinalityStyle.TypeConfiguration
                    If showGroups Then
                        btnAdvancedDetailsView2.Checked = True
                        btnAdvancedDetailsView.Checked = True
                    Else
                        btnAdvancedDetailsView4.Checked = True
                        btnAdvancedDetailsView.Checked = True
                    End If
                    uhistorylist.SmallImageList = imageSmallHistory
                    ulist.SmallImageList = imgSmall
                    ulist.View = View.Details
            End Select
            ' Re-layouts the ribbon so the changed checked states are drawn at once.
            ribbonGeneral.PerformLayout()
            topRibbon.Refresh()

            If saveSettings Then
                ' The view is stored as its integer enum value and the grouping flag as "True" or
                ' "False" text.
                TokenAnnotationManager.SaveSetting(TokenAnnotationManager.OperationType.Observer, "View", CInt(appView).ToString)
                TokenAnnotationManager.SaveSetting(TokenAnnotationManager.OperationType.Observer, "ViewGroups", showGroups.ToString)
            End If

            ' A change of layout can scroll the list, so the first selected SmartyApp is brought
            ' back into view.
            If ulist.SelectedObjects.Count > 0 Then
                ulist.EnsureModelVisible(ulist.SelectedObjects.OfType(Of SmartyApp).FirstOrDefault)
            End If

            If superTab.SelectedTab IsNot Nothing Then
                EnsureTopItemVisible(superTab.SelectedTab.Name)
            End If
        End Sub

        ''' <summary>
        ''' One handler serves two buttons, and the sender picks grouping: clicking
        ''' btnAdvancedDetailsView3 calls SetView(ScaleConfiguration, False, True), and
        ''' btnAdvancedDetailsView1 passes True.
        ''' </summary>
        Private Sub btnAdvancedDetailsView1_Click(sender As Object, e As EventArgs) Handles btnAdvancedDetailsView1.Click, btnAdvancedDetailsView3.Click
            SetView(ModelRelationshipCardinalityStyle.ScaleConfiguration, Not sender Is btnAdvancedDetailsView3, True)
        End Sub

        Private Sub btnAdvancedDetailsView2_Click(sender As Object, e As EventArgs) Handles btnAdvancedDetailsView2.Click, btnAdvancedDetailsView4.Click
            SetView(ModelRelationshipCardinalityStyle.TypeConfiguration, Not sender Is btnAdvancedDetailsView4, True)
        End Sub

        Private Sub btnCreateNewGroup_Click(sender As Object, e As EventArgs) Handles btnCreateNewGroup.Click, buttonCreateGroup2.Click
            CreateNewGroup()
        End Sub

        ''' <summary>
        ''' Rebuilds all group UI from the group store. The menus start with a "Default" entry
        ''' tagged "$default$", the tabs are cleared and re-created per named group, the fixed tabs
        ''' are looked up, and everything is sorted. Any failure, including a missing fixed tab,
        ''' goes to the shared exception handler.
        ''' </summary>
        Public Sub LoadGroups()
            Try
                ' The store is reloaded before the UI is cleared so the rebuild reflects current
                ' data.
                IndexerFactory.LoadSmartyGroups()

                btnGroups.SubItems.Clear()
                btnCMoveToGroup.SubItems.Clear()

                Dim buttonItem = New ButtonItem("GRPDefaultGroup", My.Resources.DefaultText)
                buttonItem.Tag = "$default$"

                ' The context-menu default entry begins a separator group, while the ribbon entry
                ' does not.
                Dim buttonItem1 = New ButtonItem("GRPbtnCDefault", My.Resources.DefaultText)
                buttonItem1.Tag = "$default$"
                buttonItem1.BeginGroup = True

                btnGroups.SubItems.Add(buttonItem)
                btnCMoveToGroup.SubItems.Add(buttonItem1)

                superTab.Tabs.Clear()

                ' Groups with an empty or missing name get neither a tab nor menu items.
                For Each grp In IndexerFactory.Groups.Where(Function(g) Not String.IsNullOrEmpty(g.Name))
                    AddSmartyGroupButtons(grp)
                Next

                ' Single throws unless exactly one tab matches; after the Clear above, tabs come
                ' only from AddSmartyGroupButtons, so groups with Ids "installed" and "autostart"
                ' and ShowAsTab set must exist. The match ignores case, so "TABGRPinstalled"
                ' matches.
                _AttributeConfiguration = superTab.Tabs.OfType(Of SuperTabItem).Single(Function(t) t.Name.Equals("tabgrpinstalled", StringComparison.InvariantCultureIgnoreCase))
                adapterConfiguration = superTab.Tabs.OfType(Of SuperTabItem).Single(Function(t) t.Name.Equals("tabgrpautostart", StringComparison.InvariantCultureIgnoreCase))
                superTab.SelectedTab = _AttributeConfiguration

                ' Removing groups is possible only when at least one non-default group exists.
                btnRemoveGroup.Enabled = IndexerFactory.Groups.Any(Function(g) Not g.IsDefault)

                SortSmartyGroupTabs()
            Catch ex As Exception
                AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Sorting runs after every item is added, so tab and menu order does not depend on the
        ''' order groups were loaded.
        ''' </summary>
        Private Sub SortSmartyGroupTabs()
            Try
                superTab.Tabs.Sort(New AccountAnnotation)
                btnCMoveToGroup.SubItems.Sort(New RepositoryFactoryTemplate(False))
                btnGroups.SubItems.Sort(New RepositoryFactoryTemplate(True))
            Catch ex As Exception
                AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Builds the same three names as AddSmartyGroupButtons, so groupId "abc" targets
        ''' "TABGRPabc", "GRPabc" and "GRPCabc". Each item is removed only if present, so an unknown
        ''' Id does nothing.
        ''' </summary>
        Private Sub RemoveSmartyGroupButtons(groupId As String)
            Dim itmTabName = String.Format("TABGRP{0}", groupId)
            Dim itmGroupName = String.Format("GRP{0}", groupId)
            Dim itmContextGroupName = String.Format("GRPC{0}", groupId)

            If superTab.Tabs.Contains(itmTabName) Then
                superTab.Tabs.Remove(itmTabName)
            End If
            If btnGroups.SubItems.Contains(itmGroupName) Then
                btnGroups.SubItems.Remove(itmGroupName)
            End If
            If btnCMoveToGroup.SubItems.Contains(itmContextGroupName) Then
                btnCMoveToGroup.SubItems.Remove(itmContextGroupName)
            End If
        End Sub

        Private Sub AddSmartyGroupButtons(smartyGroup As SmartyGroup)
            'add tab per smarty group
            If smartyGroup.ShowAsTab Then
                Dim itmTabName = "TABGRP" & smartyGroup.Id

                ' An existing tab is just made visible again, and Exit Sub then ends the method
                ' before the menu items below are considered.
                If superTab.Tabs.Contains(itmTabName) Then
                    superTab.Tabs(itmTabName).Visible = True
                    Exit Sub
                End If

                Dim superTabItem = New SuperTabItem With {.Name = itmTabName, .Text = smartyGroup.Name}
                superTabItem.Image = smartyGroup.Image16
                superTabItem.GlobalName = smartyGroup.Id
                superTabItem.CommandParameter = smartyGroup
                superTab.Tabs.Add(superTabItem)
                ' New tabs start hidden; CheckIfAllGroupsAreVisible or SetSuperTabItemVisible
                ' shows them once an app belongs to the group.
                superTabItem.Visible = False
            End If

            ' Groups not allowed for use may still have a tab but get no menu items, so apps
            ' cannot be moved into them from the menus.
            If smartyGroup.IsAllowedForUse = False Then
                Exit Sub
            End If

            Dim itmGroupName = String.Format("GRP{0}", smartyGroup.Id)

            ' If the ribbon item already exists it is made visible and the context item is not
            ' checked or re-created.
            If btnGroups.SubItems.Contains(itmGroupName) Then
                btnGroups.SubItems(itmGroupName).Visible = True
                Exit Sub
            End If

            Dim itmContextGroupName = String.Format("GRPC{0}", smartyGroup.Id)

            Dim rItem, rItemContext As ButtonItem

            ' Tag holds the group Id that ribbonGroup_ItemClick uses to look the group up again.
            rItem = New ButtonItem(itmGroupName, smartyGroup.Name) With {.Tag = smartyGroup.Id}
            rItem.Image = smartyGroup.Image16
            rItem.GlobalName = smartyGroup.Id

            rItemContext = New ButtonItem(itmContextGroupName, smartyGroup.Name) With {.Tag = smartyGroup.Id}
            rItemContext.Image = smartyGroup.Image16
            rItemContext.GlobalName = smartyGroup.Id

            btnGroups.SubItems.Add(rItem)
            btnCMoveToGroup.SubItems.Add(rItemContext)
        End Sub

        ''' <summary>
        ''' Finds the tab for a group Id, ignoring case. Before hiding the selected tab, the
        ''' selection moves to _AttributeConfiguration so a hidden tab is never left selected. With
        ''' selectTab the tab is selected even if its visibility did not change.
        ''' </summary>
        Private Sub SetSuperTabItemVisible(groupName As String, Optional isVisible As Boolean = True, Optional selectTab As Boolean = False)
            Dim tab = superTab.Tabs.OfType(Of SuperTabItem).SingleOrDefault(Function(t) t.Name.Equals(String.Concat("TABGRP", groupName), StringComparison.InvariantCultureIgnoreCase))

            If tab IsNot Nothing Then
                If tab.Visible <> isVisible Then
                    If superTab.SelectedTab Is tab Then
                        superTab.SelectedTab = _AttributeConfiguration
                    End If

                    tab.Visible = isVisible
                End If

                If selectTab Then
                    superTab.SelectedTab = tab
                End If
            End If
        End Sub

        Private Sub CheckIfAllGroupsAreVisible()
            Try
                ' Called from other threads, it re-queues itself on the UI thread with BeginInvoke
                ' and returns without waiting.
                If InvokeRequired Then
                    BeginInvoke(New MethodInvoker(Sub() CheckIfAllGroupsAreVisible()))
                    Exit Sub
                End If

                ' With no apps loaded, tab visibility is left unchanged.
                If TemplateManager.StartProxy Is Nothing OrElse TemplateManager.StartProxy.Count = 0 Then Exit Sub

                ' Each app's group is resolved by Id and duplicates are removed, so each group's
                ' tab is set visible once. This method only shows group tabs and never hides them.
                Dim uniqueGroups As List(Of SmartyGroup) = (From app In TemplateManager.StartProxy Select IndexerFactory.GetById(app.GroupId)).Distinct.ToList

                uniqueGroups.Where(Function(group As SmartyGroup) group.ShowAsTab).ToList.ForEach(
                    Sub(group As SmartyGroup)
                        SetSuperTabItemVisible(group.Id, True, False)
                    End Sub)

                ' The "recent" and "rare" tabs are shown only if some app that is neither a system
                ' component nor a Windows update qualifies, and hidden otherwise.
                superTab.Tabs("TABGRPrecent").Visible = TemplateManager.StartProxy().ToList().Any(Function(app) Not app.IsSystemComponent AndAlso Not app.IsWindowsUpdate AndAlso app.IsRecentlyInstalled)
                superTab.Tabs("TABGRPrare").Visible = TemplateManager.StartProxy().ToList().Any(Function(app) Not app.IsSystemComponent AndAlso Not app.IsWindowsUpdate AndAlso app.IsRarelyUsed)
                SetUninstallHistoryTabVisibility()
            Catch ex As Exception
                AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub HideUnusedGroups()
            Try
                ' Unlike CheckIfAllGroupsAreVisible, this marshals with Invoke, so a background
                ' caller waits until the tabs are hidden.
                If InvokeRequired Then
                    Invoke(New MethodInvoker(Sub() HideUnusedGroups()))
                    Exit Sub
                End If

                ' The installed, autostart, recent, rare and history tabs are excluded, so only
                ' per-group tabs can be hidden here.
                For Each tab In superTab.Tabs.OfType(Of SuperTabItem).Where(Function(t) t.Name <> _AttributeConfiguration.Name AndAlso t.Name <> adapterConfiguration.Name AndAlso t.Name <> "TABGRPrecent" AndAlso t.Name <> "TABGRPrare" AndAlso t.Name <> "TABGRPhistory")

                    ' Substring(6) strips the 6-character "TABGRP" prefix, so "TABGRPgames" yields
                    ' "games"; the comparison with GroupId below is case-sensitive.
                    Dim groupName = tab.Name.Substring(6) 'TABGRP

                    If Not TemplateManager.StartProxy.Any(Function(app) app.GroupId = groupName) Then
                        If superTab.SelectedTab Is tab Then
                            superTab.SelectedTab = _AttributeConfiguration
                        End If

                        tab.Visible = False
                    End If
                Next

            Catch ex As Exception
                AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub CreateNewGroup()
            Try
                ' Opens the same slide form that RemoveGroup uses, but with False and an empty Id.
                ShowFormInsideSlide(New InterpreterAnnotationManager(False, ""), False, 700)
            Catch ex As Exception
                AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Chooses which group the removal form opens with. The selected group tab comes first,
        ''' then the group of ViewCallback. Default groups are never chosen, so groupId can stay
        ''' empty and the form still opens.
        ''' </summary>
        Private Sub RemoveGroup()
            Try
                Dim groupId = String.Empty
                If superTab.SelectedTab IsNot Nothing AndAlso superTab.SelectedTab.Name.StartsWith("TABGRP") Then
                    ' Replace drops the prefix from the tab name, so "TABGRPgames" looks up group
                    ' "games".
                    Dim group = IndexerFactory.GetById(superTab.SelectedTab.Name.Replace("TABGRP", String.Empty))

                    If group IsNot Nothing AndAlso Not group.IsDefault Then
                        groupId = group.Id
                    End If
                End If

                If String.IsNullOrEmpty(groupId) AndAlso ViewCallback() IsNot Nothing Then
                    Dim group = IndexerFactory.GetById(ViewCallback.GroupId)

                    If group IsNot Nothing AndAlso Not group.IsDefault Then
                        groupId = group.Id
                    End If
                End If

                ShowFormInsideSlide(New InterpreterAnnotationManager(True, groupId), False, 700)
            Catch ex As Exception
                AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub btnRemoveGroup_Click(sender As Object, e As EventArgs) Handles btnRemoveGroup.Click
            RemoveGroup()
        End Sub

        Private Sub ribbonGroup_ItemClick(sender As Object, e As EventArgs) Handles ribbonGroup.ItemClick
            Try
                Dim ribbonButton As ButtonItem
                ' Only ButtonItems with a Tag whose name starts with "GRP" act. That covers
                ' "GRP"+Id, "GRPC"+Id and the two default entries.
                If Not TypeOf sender Is ButtonItem Then Exit Sub

                ribbonButton = sender
                If ribbonButton.Tag Is Nothing Then Exit Sub

                If Not ribbonButton.Name.StartsWith("GRP") Then Exit Sub

                ' The default entries carry Tag "$default$", which matches no group Id unless a
                ' group uses that Id. SingleOrDefault then gives Nothing, and the move unbinds the
                ' apps from their groups; Nothing also results if Groups itself is Nothing.
                Dim updSmartyGroup = IndexerFactory.Groups?.SingleOrDefault(Function(g) String.Equals(g.Id, ribbonButton.Tag.ToString))

                '***MOVE ITEMS TO GROUP
                MoveSelectedItemsToGroup(updSmartyGroup)
            Catch ex As Exception
                AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Binds each app in DisableCallback to the group, or unbinds it when group is Nothing. It
        ''' saves the bindings once, refreshes the moved items, and hides tabs of groups left
        ''' without apps. It then shows and selects the target tab, or selects
        ''' _AttributeConfiguration, and reselects the moved apps.
        ''' </summary>
        Private Sub MoveSelectedItemsToGroup(group As SmartyGroup)
            Try
                If Not DisableCallback.Any Then Exit Sub

                ' The items are copied before rebinding, so the same apps can be refreshed and
                ' reselected afterwards.
                Dim extractedItems = New List(Of SmartyApp)
                ' The original group Ids are captured before rebinding; they are needed to find
                ' tabs that the move may leave empty.
                Dim beginGroups = (From app In DisableCallback Select app.GroupId).Distinct.ToList

                extractedItems.AddRange(DisableCallback)

                For Each app In DisableCallback
                    If group Is Nothing Then
                        IndexerFactory.UnBoundAppFromGroup(app.Key)
                    Else
                        IndexerFactory.BoundAppToGroup(app.Key, group.Id)
                    End If
                Next
                ' Bindings are saved once after the loop rather than per app.
                IndexerFactory.SaveAppToGroupsBounds()

                UpdateGroupsForItems(extractedItems)

                For Each oldGroupName In beginGroups
                    If Not TemplateManager.StartProxy.Any(Function(app) app.GroupId = oldGroupName) Then
                        SetSuperTabItemVisible(oldGroupName, False, False)
                    End If
                Next

                If group IsNot Nothing Then
                    SetSuperTabItemVisible(group.Id, True, True)
                Else
                    superTab.SelectedTab = _AttributeConfiguration
                End If

                ulist.SelectObjects(extractedItems)
                ' First cannot fail here, because the method exits early when DisableCallback is
                ' empty.
                ulist.EnsureModelVisible(extractedItems.First)
            Catch ex As Exception
                AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub UpdateGroupsForItems(apps As List(Of SmartyApp))
            ' Count is used as a Boolean here, so any non-zero count passes.
            If apps IsNot Nothing AndAlso apps.Count Then
                ' Objects are updated only when sorted by m_ReponseConfiguration, where a group
                ' change affects their position.
                If ulist.PrimarySortColumn Is m_ReponseConfiguration Then
                    ulist.UpdateObjects(apps)
                End If
            End If
        End Sub

        Private Sub ShowDays(Optional selectTrialTab As Boolean = False, Optional selectHomeTab As Boolean = True, Optional afterCheckAction As Action = Nothing)
            ' Overlapping checks are refused: a busy worker is reported through the exception
            ' handler and no new run starts.
            If listenerConfiguration IsNot Nothing AndAlso listenerConfiguration.IsBusy Then
                AnnotationAnnotationManager.Handle(New ApplicationException("Checkworker is busy"), Nothing, True, Nothing)
                Exit Sub
            End If

            databaseConfiguration = Date.Now
            ' A new worker is created for every run; the previous one is only replaced, not
            ' reused.
            listenerConfiguration = New BackgroundWorker()
            ' Runs on a worker thread. It initializes SmartyIo once per form and stores both
            ' validity results in fields. Exceptions are passed to the handler and do not reach
            ' RunWorkerCompleted.
            AddHandler listenerConfiguration.DoWork, Sub(sender, e)
                                                         Try
                                                             If Not m_InvocationConfiguration Then
                                                                 SmartyIo.Init()
                                                                 m_InvocationConfiguration = True
                                                             End If

                                                             policyConfiguration = SmartyIo.IsValid()
                                                             listConfiguration = SmartyIo.IsValidDays()
                                                         Catch ex As Exception
                                                             AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
                                                         End Try
                                                     End Sub
            AddHandler listenerConfiguration.RunWorkerCompleted, Sub(sender, e)
                                                                 End Sub

            listenerConfiguration.RunWorkerAsync()
        End Sub

        Private Sub btnFullRefresh_Click(sender As Object, e As EventArgs) Handles btnFullRefresh.Click
            PerformFullRefresh()
        End Sub

        ''' <summary>
        ''' The order matters: the "IgnoreList" setting and the data file are removed and the
        ''' in-memory data cleared before the image lists are rebuilt and StartCheckForNewAppsWorker
        ''' scans again, so nothing stale is reused.
        ''' </summary>
        Private Sub PerformFullRefresh()
            Try
                TokenAnnotationManager.RemoveSetting("IgnoreList")
                TemplateManager.DeleteDataFile()
                TemplateManager.ClearAll()

                InitImageLists()

                StartCheckForNewAppsWorker("", True, False)
            Catch ex As Exception
                AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub
    End Class
End Namespace
