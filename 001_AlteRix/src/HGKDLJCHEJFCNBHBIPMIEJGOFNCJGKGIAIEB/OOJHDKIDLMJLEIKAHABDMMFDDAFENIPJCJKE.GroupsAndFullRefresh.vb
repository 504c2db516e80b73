' Keeps the form's category tabs and group buttons in step with the apps' group assignments, and
' also runs a full reload and a background SmartyIo check. A tab's name is "TABGRP" followed by
' the group id, and a ribbon button's name is "GRP" followed by the id. Other methods rebuild the
' group id from these names, so the prefixes must stay as they are. ShowGroup creates each tab
' hidden. UpdateCategoryTabs then reveals tabs for groups that hold apps in
' Methods.SmartyStaticList, and HideEmptyCategoryTabs hides the rest. MoveSelectionToGroup
' reassigns the selected apps, saves the change, and hides or selects tabs by the same rules.
Imports DevComponents.DotNetBar
Imports AlteRix

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Public Class OOJHDKIDLMJLEIKAHABDMMFDDAFENIPJCJKE
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    ''' <summary>
    ''' Set only after SmartyApp.SmartyIo.Init() returns in the worker, so Init runs once per form.
    ''' If Init throws, the flag stays False and the next worker retries.
    ''' </summary>
    Private HGAFDNJIHAFAOGJHOJCOMGLCBMJGFBJCDBIA As Boolean
    ''' <summary>
    ''' Replaced on every started check. A worker that is still busy blocks a new start.
    ''' </summary>
    Private ABBHHNEAGGJBOLFPJFPLMLNPDGPDNDHMAHGL As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Fallback tab selected whenever a category tab is hidden or a group is deselected;
    ''' HideEmptyCategoryTabs never hides it.
    ''' </summary>
    Private EAFFCOLGPHAHCMLLDEPNFNCFPNGIHJDOJJNL As SuperTabItem
    Private MNBDMDOJBDAIMIIPNBCFJKNEANNAOPKAMEHH As SuperTabItem
    ''' <summary>
    ''' RefreshGroupedApps updates rows only when the list is sorted by this column.
    ''' </summary>
    Private ACNFOHPKIKLEJEIAPKHOFJHPCOHDILEDLDPD As BrightIdeasSoftware.OLVColumn
    ''' <summary>
    ''' Written on the worker thread from SmartyIo.IsValid(); IsValidDays() fills the next field the
    ''' same way.
    ''' </summary>
    Private MMBKELDDNFGMMJJCACOJBBIOKINCDDJNNMLO As Boolean
    Private HIGGEGPKAEFNCPEIFKHOGMBEFAAHABLNEEDJ As Boolean
    ''' <summary>
    ''' Stamped only when a worker actually starts, not when the busy check rejects the call.
    ''' </summary>
    Private BGKCGKCNCOOHDIMANCDLJPBCFOFJGHBIHOMO As DateTime?

    Private Sub ShowGroup(group As SmartyGroup)
        If group.ShowAsTab Then
            Dim smartyTabName = "TABGRP" & group.Id
            If superTab.Tabs.Contains(smartyTabName) Then
                superTab.Tabs.Item(smartyTabName).Visible = True
                ' Exit Sub leaves the whole method, so a group whose tab already exists skips the
                ' button block below on this call.
                Exit Sub
            Else
                Dim smartyTab = New SuperTabItem With {.Name = smartyTabName, .Text = group.Name, .Image = group.Image16, .GlobalName = group.Id, .CommandParameter = group}
                superTab.Tabs.Add(smartyTab)
                ' New tabs start hidden; they appear only once SetCategoryTabVisibility finds apps
                ' in the group.
                smartyTab.Visible = False
            End If
        End If

        If group.IsAllowedForUse Then
            Dim btnSmartyName = String.Format("GRP{0}", group.Id)
            If btnGroups.SubItems.Contains(btnSmartyName) Then
                btnGroups.SubItems(btnSmartyName).Visible = True
                Exit Sub
            Else
                Dim btnSmarty = New ButtonItem(btnSmartyName, group.Name) With {.Tag = group.Id, .Image = group.Image16, .GlobalName = group.Id}
                ' A second button with the "GRPC" prefix goes into the move-to-group menu, so both
                ' menus carry the same group id in Tag.
                Dim btnCSmarty = New ButtonItem(String.Format("GRPC{0}", group.Id), group.Name) With {.Tag = group.Id, .Image = group.Image16, .GlobalName = group.Id}
                btnGroups.SubItems.Add(btnSmarty)
                btnCMoveToGroup.SubItems.Add(btnCSmarty)
            End If
        End If
    End Sub

    Private Sub SetCategoryTabVisibility(CategoryName As String, Optional Visibility As Boolean = True, Optional GotoTab As Boolean = False)
        ' SingleOrDefault throws if two tabs share a name; ShowGroup's Contains check keeps names
        ' unique. An unknown category is ignored.
        Dim SmartyCategory = superTab.Tabs.OfType(Of SuperTabItem).SingleOrDefault(Function(a) a.Name = "TABGRP" & CategoryName)
        If SmartyCategory IsNot Nothing Then
            If SmartyCategory.Visible <> Visibility Then
                'make sure it is deselected
                If superTab.SelectedTab Is SmartyCategory Then superTab.SelectedTab = EAFFCOLGPHAHCMLLDEPNFNCFPNGIHJDOJJNL
                SmartyCategory.Visible = Visibility
            End If
            ' Selects the tab even when its visibility did not change.
            If GotoTab Then superTab.SelectedTab = SmartyCategory
        End If
    End Sub

    Private Sub UpdateCategoryTabs()
        Try
            ' BeginInvoke queues the call and returns at once, so callers on a worker thread do
            ' not wait for the tabs to update.
            If InvokeRequired Then BeginInvoke(New MethodInvoker(Sub() UpdateCategoryTabs())) : Return

            'make sure that the list is filled with at least some values
            If Methods.SmartyStaticList Is Nothing OrElse Methods.SmartyStaticList.Count = 0 Then Exit Sub
            Dim lst = Methods.SmartyStaticList
            ' Maps each app to its group and removes duplicates. For example, apps in "games",
            ' "games" and "tools" give two groups and two tabs to show.
            Dim temp = lst.Select(Function(app) SmartyGroups.GetGroupById(app.GroupId)).Distinct().ToList()

            ' Only shows tabs; hiding empty ones is left to HideEmptyCategoryTabs.
            temp.Where(Function(group) group.ShowAsTab).ToList().ForEach(Sub(a)
                                                                             SetCategoryTabVisibility(a.Id, True, False)
                                                                         End Sub)

            ' The recent and rare tabs must already exist, because indexing by a missing name
            ' throws and ends up in the handler below.
            Dim smartyTabRecent = superTab.Tabs("TABGRPrecent")
            Dim lstCRe = Methods.SmartyStaticList.ToList()
            ' Shown when at least one app that is neither a system component nor a Windows update
            ' counts as recently installed; the rare tab below uses the same filter.
            smartyTabRecent.Visible = lstCRe.Any(Function(app) Not app.IsSystemComponent AndAlso Not app.IsWindowsUpdate AndAlso app.IsRecentlyInstalled)

            Dim smartyTabRare = superTab.Tabs("TABGRPrare")
            Dim lstCRa = Methods.SmartyStaticList.ToList()
            smartyTabRare.Visible = lstCRa.Any(Function(app) Not app.IsSystemComponent AndAlso Not app.IsWindowsUpdate AndAlso app.IsRarelyUsed)
            RefreshGroupView()
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub HideEmptyCategoryTabs()
        Try
            ' Unlike UpdateCategoryTabs, this marshals with Invoke and blocks until the hiding is
            ' done.
            If InvokeRequired Then Invoke(New MethodInvoker(Sub() HideEmptyCategoryTabs())) : Return
            ' Skips the fixed tabs and the recent, rare and history tabs, because their contents
            ' do not come from an app's GroupId.
            For Each tab In superTab.Tabs.OfType(Of SuperTabItem).Where(Function(a) a.Name <> EAFFCOLGPHAHCMLLDEPNFNCFPNGIHJDOJJNL.Name AndAlso a.Name <> MNBDMDOJBDAIMIIPNBCFJKNEANNAOPKAMEHH.Name AndAlso
                                                                                   a.Name <> "TABGRPrecent" AndAlso a.Name <> "TABGRPrare" AndAlso a.Name <> "TABGRPhistory")
                ' Strips the six-character "TABGRP" prefix, so "TABGRPtools" becomes the group id
                ' "tools".
                Dim catName = tab.Name.Substring(6)
                If Not Methods.SmartyStaticList.Any(Function(app) app.GroupId = catName) Then
                    ' Moves the selection away first so the selected tab is never a hidden one.
                    If superTab.SelectedTab Is tab Then superTab.SelectedTab = EAFFCOLGPHAHCMLLDEPNFNCFPNGIHJDOJJNL
                    tab.Visible = False
                End If
            Next
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub AddGroup()
        Try
            ' Opens the group editor with a False flag and an empty id; RemoveGroup passes True
            ' and the group to remove.
            LaunchGroupEditor(New LaunchOptions(False, ""), False, 700)
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub RemoveGroup()
        Try
            Dim grp = String.Empty
            If superTab.SelectedTab IsNot Nothing AndAlso superTab.SelectedTab.Name.StartsWith("TABGRP") Then
                ' Turns the selected tab's name back into a group id, for example "TABGRPtools"
                ' becomes "tools".
                Dim smartyGroup = SmartyGroups.GetGroupById(superTab.SelectedTab.Name.Replace("TABGRP", String.Empty))
                ' Default groups are never offered for removal, so grp stays empty for them.
                If smartyGroup IsNot Nothing AndAlso Not smartyGroup.IsDefault Then grp = smartyGroup.Id
            End If
            'if no group was specified try to use the one from the info panel
            If String.IsNullOrEmpty(grp) AndAlso GetInfoPanelApp() IsNot Nothing Then
                Dim smartyGroup = SmartyGroups.GetGroupById(GetInfoPanelApp().GroupId)
                If smartyGroup IsNot Nothing AndAlso Not smartyGroup.IsDefault Then grp = smartyGroup.Id
            End If
            ' The editor opens even when no removable group was found, with an empty id.
            LaunchGroupEditor(New LaunchOptions(True, grp), False, 700)
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub btnRemoveGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveGroup.Click
        RemoveGroup()
    End Sub

    Private Sub ribbonGroup_ItemClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonGroup.ItemClick
        Try
            ' Only ButtonItems with a Tag and a "GRP" name prefix count; ShowGroup stores the
            ' group id in that Tag.
            If Not TypeOf (sender) Is ButtonItem Then Exit Sub
            Dim btn = CType(sender, ButtonItem) : If btn.Tag Is Nothing Then Exit Sub
            If Not btn.Name.StartsWith("GRP") Then Exit Sub
            ' If no group matches the id, grup is Nothing, and MoveSelectionToGroup then removes
            ' the apps from their category.
            Dim grup = SmartyGroups.Groups.SingleOrDefault(Function(igr) igr.Id = btn.Tag.ToString())
            MoveSelectionToGroup(grup)
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A Nothing group removes the selected apps from their category instead of assigning a new
    ''' one.
    ''' </summary>
    Private Sub MoveSelectionToGroup(group As SmartyGroup)
        Try
            Dim selapp = GetSelectedApps().ToList()
            If Not selapp.Any() Then Exit Sub
            Dim lstr = New List(Of AlteRix.SmartyApp)()

            ' The old group ids are captured before reassigning, so those groups can be checked
            ' for emptiness afterwards.
            Dim ids = GetSelectedApps().Select(Function(app) app.GroupId).Distinct().ToList()
            ' This snapshot is used to reselect the apps at the end. The calls here assume
            ' GetSelectedApps returns the same apps each time.
            lstr.AddRange(GetSelectedApps())

            For Each app In GetSelectedApps()
                If group Is Nothing Then
                    SmartyGroups.RemoveAppFromCategory(app.Key)
                Else
                    SmartyGroups.SetAppCategory(app.Key, group.Id)
                End If
            Next

            ' Saved once, after all apps have been reassigned.
            SmartyGroups.SaveGroupSettings()
            RefreshGroupedApps(lstr)

            For Each id In ids
                Dim grpId = id
                ' Keeps the tab if any app still has that group. Moving the only "tools" app to
                ' "games" hides "tools" and then shows and selects "games".
                If Methods.SmartyStaticList.Any(Function(ap) ap.GroupId = grpId) Then Continue For
                'no more apps in the category
                SetCategoryTabVisibility(grpId, False, False)
            Next

            If group IsNot Nothing Then
                'and select the new group
                SetCategoryTabVisibility(group.Id, True, True)
            Else
                'deselect the selected group which we probably deleted
                superTab.SelectedTab = EAFFCOLGPHAHCMLLDEPNFNCFPNGIHJDOJJNL
            End If

            'select the app and update the list
            ulist.SelectObjects(lstr)
            ' lstr is non-empty here because of the Any check at the start.
            ulist.EnsureModelVisible(lstr.First)
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub RefreshGroupedApps(aplist As List(Of AlteRix.SmartyApp))
        If aplist Is Nothing OrElse aplist.Count = 0 Then Exit Sub
        ' Under any other sort the rows are left unrefreshed; an empty or Nothing list is ignored.
        If ulist.PrimarySortColumn Is ACNFOHPKIKLEJEIAPKHOFJHPCOHDILEDLDPD Then ulist.UpdateObjects(aplist)
    End Sub

    Private Sub StartCheckWorker(Optional showMessage As Boolean = False, Optional silent As Boolean = True, Optional onCompleted As System.Action = Nothing)
        ' A second start while a check runs is reported through ErrorHandler and dropped, not
        ' queued.
        If ABBHHNEAGGJBOLFPJFPLMLNPDGPDNDHMAHGL IsNot Nothing AndAlso ABBHHNEAGGJBOLFPJFPLMLNPDGPDNDHMAHGL.IsBusy Then
            ErrorHandler.Handle(New ApplicationException("Checkworker is busy"))
            Exit Sub
        End If
        BGKCGKCNCOOHDIMANCDLJPBCFOFJGHBIHOMO = DateTime.Now
        ' A fresh worker per run means handlers attached to the old one never fire again.
        ABBHHNEAGGJBOLFPJFPLMLNPDGPDNDHMAHGL = New System.ComponentModel.BackgroundWorker()
        ' Runs on a thread-pool thread. Exceptions are caught here, so RunWorkerCompleted always
        ' fires without an error.
        AddHandler ABBHHNEAGGJBOLFPJFPLMLNPDGPDNDHMAHGL.DoWork, Sub(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
                                                                    Try
                                                                        If Not HGAFDNJIHAFAOGJHOJCOMGLCBMJGFBJCDBIA Then
                                                                            SmartyApp.SmartyIo.Init()
                                                                            HGAFDNJIHAFAOGJHOJCOMGLCBMJGFBJCDBIA = True
                                                                        End If
                                                                        MMBKELDDNFGMMJJCACOJBBIOKINCDDJNNMLO = SmartyApp.SmartyIo.IsValid()
                                                                        HIGGEGPKAEFNCPEIFKHOGMBEFAAHABLNEEDJ = SmartyApp.SmartyIo.IsValidDays()
                                                                    Catch ex As Exception
                                                                        ErrorHandler.Handle(ex)
                                                                    End Try
                                                                End Sub

        ' BackgroundWorker raises this on the UI thread when started from there, so LicenseStatus
        ' can touch controls.
        AddHandler ABBHHNEAGGJBOLFPJFPLMLNPDGPDNDHMAHGL.RunWorkerCompleted, Sub(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
                                                                                Try
                                                                                    LicenseStatus.Refresh()
                                                                                Catch ex As Exception
                                                                                    ErrorHandler.Handle(ex)
                                                                                End Try
                                                                            End Sub
        ABBHHNEAGGJBOLFPJFPLMLNPDGPDNDHMAHGL.RunWorkerAsync()
    End Sub

    Private Sub btnFullRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFullRefresh.Click
        FullRefresh()
    End Sub

    ''' <summary>
    ''' Order matters: the stored "IgnoreList" key and the cached static and ignored lists are
    ''' cleared, and the visible list emptied, before LoadApps rebuilds everything.
    ''' </summary>
    Private Sub FullRefresh()
        Try
            SettingsStore.RemoveKey("IgnoreList")
            Methods.ResetStaticList()
            Methods.ResetIgnoredApps()
            ClearAppList()
            LoadApps("", True, False)
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

End Class
End Namespace
