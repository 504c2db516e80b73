' Loads preferences from the encrypted settings file into fields and ribbon switches, and wires
' ribbon and context-menu clicks to shared actions. Most handlers serve a ribbon button and its
' context-menu twin. The fields set in LoadOptionsSet steer later events: ulist_DoubleClick reads
' DoubleClickAction to pick a plain or forced uninstall. SetView switches the list between tile
' and details layouts and saves the choice. PopulateGroups rebuilds the group tabs and menu items
' from GroupManager and then looks up the installed and autostart tabs by name.
Imports DevComponents.DotNetBar
Imports AlteRix

Namespace Forms

Partial Public Class MainForm
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

#Region "Members and properties"
    ''' <summary>
    ''' Value 0 means double-click uninstalls and 1 means it force-uninstalls. Any other value makes
    ''' double-click do nothing. Until LoadOptionsSet runs, the field holds 0.
    ''' </summary>
    Private DoubleClickAction As Short
    ''' <summary>
    ''' Set by LoadOptionsSet. It is True when the NoWinUpdates key is missing or empty, so updates
    ''' count as disabled by default.
    ''' </summary>
    Public IsWinUpdatesDisabled As Boolean
    ''' <summary>
    ''' It is True when the NoHiddenApps key is missing or empty. The hidden-apps switch shows the
    ''' inverse value.
    ''' </summary>
    Public HideHiddenApps As Boolean
    ''' <summary>
    ''' Assigned in PopulateGroups by looking up the tab named "tabgrpinstalled", ignoring case.
    ''' </summary>
    Private InstalledTab As SuperTabItem
    Private AutostartTab As SuperTabItem
    ''' <summary>
    ''' These three flags follow the same rule: a missing or empty key means True.
    ''' </summary>
    Private ShowUninstallHistory As Boolean
    Private AutoCheckUpdates As Boolean
    Private AutoSearchForNewApps As Boolean
#End Region

#Region "Public methods"
    ''' <summary>Loads preferences and initializes variables.</summary>
    Public Sub LoadOptionsSet() 'Load options
        Try 'Load the "no Windows Updates" option
            Dim noupdates As String = SettingsFileEncryptor.ReadKey(SettingsFileEncryptor.SettingsFile.Preferences, "NoWinUpdates")
            ' A missing or empty key short-circuits to True before BoolParse runs. For example, ""
            ' gives True, while a stored value is left to BoolParse.
            IsWinUpdatesDisabled = String.IsNullOrEmpty(noupdates) OrElse Parsers.BoolParse(noupdates)

            Dim nohidden As String = SettingsFileEncryptor.ReadKey(SettingsFileEncryptor.SettingsFile.Preferences, "NoHiddenApps")
            HideHiddenApps = String.IsNullOrEmpty(nohidden) OrElse Parsers.BoolParse(nohidden)
            switchHiddenComponents.Value = Not HideHiddenApps
            ' The switch is visible when hidden apps are shown, or when ShowHiddenAppsOption
            ' parses true. With default settings, hidden apps are hidden and the switch stays
            ' hidden unless that key is set.
            switchHiddenComponents.Visible = Not HideHiddenApps OrElse Parsers.BoolParse(SettingsFileEncryptor.ReadKey(SettingsFileEncryptor.SettingsFile.Preferences, "ShowHiddenAppsOption"))
            switchWinUpdates.Value = Not IsWinUpdatesDisabled

            DoubleClickAction = Parsers.ShortParse(SettingsFileEncryptor.ReadKey(SettingsFileEncryptor.SettingsFile.Preferences, "DoubleClickAction"))

            Dim unatt As Boolean = Parsers.BoolParse(SettingsFileEncryptor.ReadKey(SettingsFileEncryptor.SettingsFile.Preferences, "AllowUnattendedForceUninstall"))
            btnForceUninstallUnatt.Visible = unatt
            ' The force-uninstall dropdown entries are cleared here and nothing in this method
            ' adds them back.
            If Not unatt Then btnForceUninstall.SubItems.Clear()

            'Set double click option
            Select Case DoubleClickAction
                Case 0 : buttonDblClickUninstall.Checked = True
                Case 1 : buttonDblClickForce.Checked = True
            End Select

            'Load the "Expand ribbon" option
            Dim expanded As String = SettingsFileEncryptor.ReadKey(SettingsFileEncryptor.SettingsFile.Preferences, "RibbonExpanded")
            ' The ribbon starts expanded unless RibbonExpanded holds a value that BoolParse reads
            ' as false.
            topRibbon.Expanded = String.IsNullOrEmpty(expanded) OrElse Parsers.BoolParse(expanded)

            'Load uninstall history option
            Dim uho As String = SettingsFileEncryptor.ReadKey(SettingsFileEncryptor.SettingsFile.Preferences, "UninstallHistory")
            ShowUninstallHistory = String.IsNullOrEmpty(uho) OrElse Parsers.BoolParse(uho)
            switchUninstallHistory.Value = ShowUninstallHistory

            ' The ribbon and context-menu move buttons share one feature check.
            buttonMove.Visible = AppFeatures.MoveToChEnabled()
            buttonMoveCm.Visible = AppFeatures.MoveToChEnabled()

            Dim checkupdates As String = SettingsFileEncryptor.ReadKey(SettingsFileEncryptor.SettingsFile.Preferences, "CheckUpdates")
            AutoCheckUpdates = String.IsNullOrEmpty(checkupdates) OrElse Parsers.BoolParse(checkupdates)
            switchCheckUpdates.Value = AutoCheckUpdates

            Dim detectapps As String = SettingsFileEncryptor.ReadKey(SettingsFileEncryptor.SettingsFile.Preferences, "DetectApps")
            AutoSearchForNewApps = String.IsNullOrEmpty(detectapps) OrElse Parsers.BoolParse(detectapps)
            switchDetectNewApps.Value = AutoSearchForNewApps
        Catch ex As Exception
            ' An exception stops loading at that point. Any option not yet read keeps its field
            ' default: False for the flags and 0 for DoubleClickAction.
            Logging.ErrorHandler.Handle(ex)
        End Try
    End Sub
#End Region

#Region "Private methods"
    ''' <summary>Enables or disables several ribbon elements, depending on whether an object is selected or not.</summary>
    ''' <param name="v">Enable or disable?</param>
    Private Sub SetRibbonStatus(v As Boolean)
        ' Called with True when an item is selected and False when nothing is. Ribbon and
        ' context-menu copies of each command are toggled together.
        Try
            buttonMove.Enabled = v
            buttonMoveCm.Enabled = v
            btnChangeAppIcon.Enabled = v
            btnSearchOnline.Enabled = v
            btnCopy.Enabled = v
            btnAdvancedDetails.Enabled = v
            btnGroups.Enabled = v
            btnUninstall.Enabled = v
            btnForceUninstall.Enabled = v
            btnDelEntry.Enabled = v

            ' Both statements after Then belong to the If, so Change and Repair are hidden
            ' together, and only when disabling. Enabling never makes them visible again here.
            If Not v AndAlso buttonChange.Visible Then buttonChange.Visible = False : buttonRepair.Visible = False
            buttonChange.Enabled = v
            buttonRepair.Enabled = v

            btnForceUninstallUnatt.Enabled = v

            btnCQuickWeb.Enabled = v
            btnCQuickSupport.Enabled = v
            btnCSearchOnline.Enabled = v
            btnCCopy.Enabled = v
            btnCAdvancedDetails.Enabled = v
            btnCMoveToGroup.Enabled = v
            btnCUninstall.Enabled = v
            btnCForceUninstall.Enabled = v

            txtCommand.Enabled = v
        Catch ex As Exception
            Logging.ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub ulist_MouseUp(sender As System.Object, e As MouseEventArgs) Handles ulist.MouseUp
        Try
            ' Clicking in the list moves away from the trial tab to the home tab. Other tabs stay
            ' selected.
            If (topRibbon.SelectedRibbonTabItem Is tabTrial) Then topRibbon.SelectedRibbonTabItem = tabHome
        Catch ex As Exception
            Logging.ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As System.Object, e As System.EventArgs) Handles btnRefresh.Click, btnCRefresh.Click
        Try
            RefreshApps("", True, False)
        Catch ex As Exception
            Logging.ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub btnUninstall_Click(sender As System.Object, e As System.EventArgs) Handles btnUninstall.Click, btnCUninstall.Click
        ' Plain uninstall receives every selected item. ForceUninstall receives only the
        ' unattended flag.
        Uninstall(GetSelectedItems())
    End Sub

    Private Sub btnForceUninstall_Click(sender As System.Object, e As System.EventArgs) Handles btnForceUninstall.Click, btnCForceUninstall.Click
        ForceUninstall(False)
    End Sub

    Private Sub ForceUninstallUnattended()
        Try
            ' The warning dialog opens unless DoNotShowUnattendedWarning parses true. On that
            ' path, ForceUninstall is not called here.
            If Not Parsers.BoolParse(SettingsFileEncryptor.ReadKey(SettingsFileEncryptor.SettingsFile.Preferences, "DoNotShowUnattendedWarning")) Then
                ShowChildDialog(New UnattendedUninstallWarning, New Nullable(Of Boolean)(False), 700)
            Else
                ForceUninstall(True)
            End If
        Catch ex As Exception
            Logging.ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub btnForceUninstallUnatt_Click(sender As System.Object, e As System.EventArgs) Handles btnForceUninstallUnatt.Click
        ForceUninstallUnattended()
    End Sub

    Private Sub btnAdvancedDetails_Click(sender As System.Object, e As System.EventArgs) Handles btnAdvancedDetails.Click, btnCAdvancedDetails.Click
        ShowAdvancedDetails()
    End Sub

    Private Sub btnSearchOnline_Click(sender As System.Object, e As System.EventArgs) Handles btnSearchOnline.Click, btnCSearchOnline.Click
        ' GetSelectedApp is called again on the next line, so the guard assumes the selection does
        ' not change in between.
        If GetSelectedApp() IsNot Nothing Then
            Web.SearchOnline(GetSelectedApp().Name)
        End If
    End Sub

    Private Sub ShowAddManuallyWizard()
        Try
            ShowChildDialog(New DialogWizard, New Nullable(Of Boolean)(False), 700)
        Catch ex As Exception
            Logging.ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub btnAddManually_Click(sender As System.Object, e As System.EventArgs) Handles btnAddManually.Click
        ShowAddManuallyWizard()
    End Sub

    Private Sub ulist_DoubleClick(sender As System.Object, e As System.EventArgs) Handles ulist.DoubleClick
        ' Nothing happens when no app is selected.
        If GetSelectedApp() IsNot Nothing Then
            Select Case DoubleClickAction
                Case 0 : Uninstall(GetSelectedItems())
                Case 1 : ForceUninstall(False)
            End Select
        End If
    End Sub

    Private Sub btnLargeIconsView_Click(sender As System.Object, e As System.EventArgs) Handles btnLargeIconsView.Click
        SetView(ListViewMode.LargeIcons, True, True)
    End Sub

    ''' <summary>
    ''' PrepareViewChange runs before the list is reconfigured. After the mode switch, the ribbon is
    ''' laid out again and the choice is saved. Then the first selected app is scrolled into view
    ''' and the current tab filter is reapplied.
    ''' </summary>
    Private Sub SetView(c As ListViewMode, Optional groups As Boolean = True, Optional savepref As Boolean = True)
        PrepareViewChange()
        ulist.ShowGroups = groups
        Select Case c
            Case ListViewMode.LargeIcons
                btnLargeIconsView.Checked = True
                ulist.LargeImageList = imgBig
                ' Large icons use Tile view with the big image list. The history list also uses
                ' big images.
                ulist.View = View.Tile
                uhistorylist.SmallImageList = imageBigHistory
            Case ListViewMode.SmallIcons
                If groups Then
                    btnAdvancedDetailsView.Checked = True
                    btnAdvancedDetailsView1.Checked = True
                Else
                    btnAdvancedDetailsView3.Checked = True
                    btnAdvancedDetailsView.Checked = True
                End If
                ' Small-icon mode still uses Details view but with the big images. Only Details
                ' mode switches to the small image list.
                ulist.SmallImageList = imgBig
                ulist.View = View.Details
                uhistorylist.SmallImageList = imageBigHistory
            Case ListViewMode.Details
                If groups Then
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
        ribbonGeneral.PerformLayout()
        topRibbon.Refresh()
        If savepref Then
            ' The mode is stored as its enum integer and the grouping as the Boolean's text, for
            ' example "True".
            SettingsFileEncryptor.WriteKey(SettingsFileEncryptor.SettingsFile.Preferences, "View", CInt(c).ToString)
            SettingsFileEncryptor.WriteKey(SettingsFileEncryptor.SettingsFile.Preferences, "ViewGroups", groups.ToString)
        End If
        If ulist.SelectedObjects.Count > 0 Then ulist.EnsureModelVisible(ulist.SelectedObjects.OfType(Of SmartyApp).FirstOrDefault)
        If superTab.SelectedTab IsNot Nothing Then FilterByTab(superTab.SelectedTab.Name)
    End Sub

    Private Sub btnAdvancedDetailsView1_Click(sender As System.Object, e As System.EventArgs) Handles btnAdvancedDetailsView1.Click, btnAdvancedDetailsView3.Click
        ' One handler serves both buttons. A click from btnAdvancedDetailsView3 gives an ungrouped
        ' list and any other sender gives a grouped one.
        SetView(ListViewMode.SmallIcons, Not sender Is btnAdvancedDetailsView3)
    End Sub

    Private Sub btnAdvancedDetailsView2_Click(sender As System.Object, e As System.EventArgs) Handles btnAdvancedDetailsView2.Click, btnAdvancedDetailsView4.Click
        ' Same pattern: btnAdvancedDetailsView4 means ungrouped details.
        SetView(ListViewMode.Details, Not sender Is btnAdvancedDetailsView4)
    End Sub

    Private Sub btnCreateNewGroup_Click(sender As System.Object, e As System.EventArgs) Handles btnCreateNewGroup.Click, buttonCreateGroup2.Click
        CreateNewGroup()
    End Sub
#End Region

#Region "Public methods that depend on objects from the UI"
    ''' <summary>
    ''' Populates groups UI lists.
    ''' </summary>
    Public Sub PopulateGroups() 'Populate groups
        Try
            btnGroups.SubItems.Clear()
            btnCMoveToGroup.SubItems.Clear()
            ' Both default entries carry the Tag "$default$". The context-menu copy starts a new
            ' group separator.
            Dim defgroup As New ButtonItem("GRPDefaultGroup", My.Resources.DefaultText) With {.Tag = "$default$"}
            Dim defgroupc As New ButtonItem("GRPbtnCDefault", My.Resources.DefaultText) With {.Tag = "$default$", .BeginGroup = True}
            btnGroups.SubItems.Add(defgroup)
            btnCMoveToGroup.SubItems.Add(defgroupc)
            ' All tabs are cleared and rebuilt from GroupManager, so this can be called again
            ' after groups change.
            superTab.Tabs.Clear()

            ' Groups with an empty or null name get no tab or menu items.
            For Each grp As SmartyGroup In GroupManager.Groups.Where(Function(g) Not String.IsNullOrEmpty(g.Name))
                AddGroupItems(grp)
            Next
            ' Single throws when zero or several tabs match. The handler below then catches it,
            ' and the selection, the remove-group button and the sorting are all skipped.
            InstalledTab = superTab.Tabs.OfType(Of SuperTabItem).Single(Function(t) t.Name.Equals("tabgrpinstalled", StringComparison.InvariantCultureIgnoreCase))
            AutostartTab = superTab.Tabs.OfType(Of SuperTabItem).Single(Function(t) t.Name.Equals("tabgrpautostart", StringComparison.InvariantCultureIgnoreCase))
            superTab.SelectedTab = InstalledTab

            ' Removing is allowed only while at least one non-default group exists.
            btnRemoveGroup.Enabled = GroupManager.Groups.Any(Function(g) Not g.IsDefault)
            SortGroupItems()
        Catch ex As Exception
            Logging.ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub SortGroupItems()
        Try
            ' Tabs, context entries and ribbon entries are sorted separately. The two menu
            ' comparers differ only by their Boolean argument.
            superTab.Tabs.Sort(New Comparers.TabComparer)
            btnCMoveToGroup.SubItems.Sort(New Comparers.GroupItemComparer(False))
            btnGroups.SubItems.Sort(New Comparers.GroupItemComparer(True))
        Catch ex As Exception
            Logging.ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub RemoveGroupItems(n As String)
        ' Names follow fixed prefixes. For n = "Games" this gives TABGRPGames, GRPGames and
        ' GRPCGames. Each removal is guarded by Contains, so a name that is absent is skipped.
        Dim tabname As String = String.Format("TABGRP{0}", n)
        If superTab.Tabs.Contains(tabname) Then superTab.Tabs.Remove(tabname)
        Dim btnname As String = String.Format("GRP{0}", n)
        If btnGroups.SubItems.Contains(btnname) Then btnGroups.SubItems.Remove(btnname)
        Dim btncname As String = String.Format("GRPC{0}", n)
        If btnCMoveToGroup.SubItems.Contains(btncname) Then btnCMoveToGroup.SubItems.Remove(btncname)
    End Sub

#End Region

End Class

End Namespace
