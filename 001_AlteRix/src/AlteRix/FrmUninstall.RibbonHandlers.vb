' Event handlers for the main uninstaller form's ribbon, lists and setting switches, plus the DPI
' layout of the ribbon. Handlers read shared form state such as SelectedApp, _isInitialized and
' the registry watcher, save switch values through SmartySettings.SaveSetting under the Current
' scope, and then refresh list or button state. Most handlers wrap their work in Try/Catch and
' send failures to ErrorLog.Handle. LoadRibbonIcons scales ribbon images, switches and sizes,
' stores the hidden-components panel's auto-size height in _pendingOperations, and then calls
' SetRibbonHeight, which needs that stored value, so the two must run in that order.
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro.ColorTables
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports AlteRix.Data
Imports AlteRix.Models
Imports AlteRix.StartupManager
Imports AlteRix.UI
Imports ErrorHandling
Imports DisplayHelpers
Imports MoveApplication

Namespace AlteRix
Partial Public Class FrmUninstall
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    Private Sub superTab_Click(sender As Object, e As EventArgs) Handles superTab.Click
        ' Clicking anywhere on the tab control clears any active search.
        ClearSearch()
    End Sub

    Private Sub FrmUninstall_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Raises the application-wide flag that main form loading has finished once the form is
        ' first displayed.
        My.MyApplication.MainFormLoadingComplete = True
    End Sub

    Private Sub buttonChange_Click(sender As Object, e As EventArgs) Handles buttonChange.Click
        Try
            ' Shell starts the modify command and returns at once (Wait is False), so the form
            ' stays responsive; an empty or invalid command raises an exception that the catch
            ' logs.
            Shell(Me.SelectedApp.ModifyCommand, AppWinStyle.NormalFocus, False, -1)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub buttonRepair_Click(sender As Object, e As EventArgs) Handles buttonRepair.Click
        Try
            ' Same pattern as the Change button, but it runs the repair command.
            Shell(Me.SelectedApp.RepairCommand, AppWinStyle.NormalFocus, False, -1)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub itemPanelSelectedApps_ItemClick(sender As Object, e As EventArgs) Handles itemPanelSelectedApps.ItemClick
        Try
            Dim item = TryCast(sender, LabelItem)
            If item Is Nothing Then Return
            ' The clicked label's Name carries the app key; SingleOrDefault gives Nothing when no
            ' app matches and throws if two apps share the key, which the catch logs.
            Me.ulist.SelectedObject = ApplicationsRepository.AllApps.SingleOrDefault(Function(a As SmartyApp) a.Key.Equals(item.Name))
            ' Scrolls the list so the newly selected row is on screen.
            Me.ulist.EnsureModelVisible(Me.ulist.SelectedObject)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub switchAutosizeColumns_ValueChanged(sender As Object, e As EventArgs) Handles switchAutosizeColumns.ValueChanged
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "AutoFitColumns", Me.switchAutosizeColumns.Value)
        ' The saved value is applied to both the main list and the history list, so their column
        ' sizing stays the same.
        Me.SetColumnsAutosize(Me.ulist, Me.switchAutosizeColumns.Value)
        Me.SetColumnsAutosize(Me.uhistorylist, Me.switchAutosizeColumns.Value)
    End Sub

    Private Sub uhistorylist_SelectionChanged(sender As Object, e As EventArgs) Handles uhistorylist.SelectionChanged
        Me.SetUninstallHistoryButtonsState()
    End Sub

    Private Sub SetUninstallHistoryButtonsState()
        ' Delete and Copy need at least one selected row, while Search Online needs exactly one
        ' because it uses a single name; e.g. with two rows selected, Delete and Copy are enabled
        ' and Search is not.
        Dim ok = (Me.uhistorylist.SelectedObjects.Count > 0)
        Me.buttonUhistoryDeleteSelected.Enabled = ok
        Me.buttonCopyUlist.Enabled = ok
        Me.buttonSearchOnlineUList.Enabled = Me.uhistorylist.SelectedObjects.Count = 1
        ' The report button depends only on whether the list holds any history entries, not on the
        ' selection.
        Me.buttonHistoryReport.Enabled = Me.uhistorylist.Objects.OfType(Of UninstallHistoryEntry).Any
    End Sub

    Private Sub buttonHistoryReport_Click(sender As Object, e As EventArgs) Handles buttonHistoryReport.Click
        ' The report covers only the currently filtered rows that are IApp, newest uninstall date
        ' first.
        Me.StartReport(My.Resources.UninstallHistory, Me.uhistorylist, Me.uhistorylist.FilteredObjects.OfType(Of IApp).OrderByDescending(Function(a) a.UninstallDate).ToList, "UninstallHistoryReport")
    End Sub

    Private Sub buttonUhistoryDeleteSelected_Click(sender As Object, e As EventArgs) Handles buttonUhistoryDeleteSelected.Click
        ' Nothing is deleted here; this only slides in a Yes/No confirmation dialog with the fixed
        ' Name DialogFormDeleteFromUninstallHistory.
        Me.ShowFormInsideSlide(New DialogForm(IconType.Exclamation, My.Resources.Would_you_like_to_delete_this_, DialogButtons.YesNo, True, Nothing) With {.Name = "DialogFormDeleteFromUninstallHistory"}, False, 700)
    End Sub

    Private Sub btnAdvancedDetailsView_Click(sender As Object, e As EventArgs) Handles btnAdvancedDetailsView.Click
    End Sub

    Private Sub buttonMove_Click(sender As Object, e As EventArgs) Handles buttonMove.Click, buttonMoveCm.Click
        Try
            ' Shared by the ribbon and context-menu Move buttons; with no app selected it does
            ' nothing.
            If Me.SelectedApp Is Nothing Then Return
            Me.ShowFormInsideSlide(New MoveAppForm(Me.SelectedApp), False, 700)

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub buttonCopyUlist_Click(sender As Object, e As EventArgs) Handles buttonCopyUlist.Click
        ' Copies the selected rows, or every row in the list when nothing is selected.
        Me.uhistorylist.CopyObjectsToClipboard(If(Me.uhistorylist.SelectedObjects.Count > 0, Me.uhistorylist.SelectedObjects, Me.uhistorylist.Objects))
    End Sub

    Private Sub buttonSearchOnlineUList_Click(sender As Object, e As EventArgs) Handles buttonSearchOnlineUList.Click
        Dim item = TryCast(Me.uhistorylist.SelectedObject, UninstallHistoryEntry)
        ' Searches only when the single selection is a history entry.
        If item IsNot Nothing Then SmartyNet.SearchOnline(item.Name)
    End Sub

    Private Sub switchUninstallHistory_ValueChanged(sender As Object, e As EventArgs) Handles switchUninstallHistory.ValueChanged
        ' Changes raised before _isInitialized is set are ignored, so nothing is saved or toggled
        ' then.
        If Not Me._isInitialized Then Return
        ' The switch value goes into _isSortAscending and is saved under the "UninstallHistory"
        ' key before the history tab's visibility is updated.
        Me._isSortAscending = Me.switchUninstallHistory.Value
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "UninstallHistory", Me._isSortAscending)
        Me.SetUninstallHistoryTabVisibility()
    End Sub

    Private Sub ulist_AfterSorting(sender As Object, e As AfterSortingEventArgs) Handles ulist.AfterSorting
        ' Sorts made while the Recent or History tab is active are not remembered; if no tab is
        ' selected, the null-conditional yields Nothing, which If treats as False, so the sort is
        ' recorded.
        If Me.superTab.SelectedTab?.Name.Equals("TABGRPrecent", StringComparison.InvariantCultureIgnoreCase) Then Return
        If Me.superTab.SelectedTab?.Name.Equals("TABGRPhistory", StringComparison.InvariantCultureIgnoreCase) Then Return

        ' The first recorded sort creates the state object; later sorts update the same object in
        ' place.
        If Me._listSortState Is Nothing Then
            Me._listSortState = New ListSortState(Me.ulist.PrimarySortColumn, Me.ulist.PrimarySortOrder)
        Else
            Me._listSortState.Column = Me.ulist.PrimarySortColumn
            Me._listSortState.Order = Me.ulist.PrimarySortOrder
        End If
    End Sub

    Private Sub ulist_BeforeCreatingGroups(sender As Object, e As CreateGroupsEventArgs) Handles ulist.BeforeCreatingGroups
        Try
            ' Version and Size groups keep their incoming primary order, InstalledDate groups show
            ' the newest first, and every other column groups in ascending order.
            Select Case e.Parameters.GroupByColumn.AspectName
                Case "Version", "Size"
                Case "InstalledDate"
                    e.Parameters.PrimarySortOrder = SortOrder.Descending
                Case Else
                    e.Parameters.PrimarySortOrder = SortOrder.Ascending
            End Select
            e.Parameters.SecondarySortOrder = SortOrder.Ascending
            ' Within each group, rows are sorted by Name ascending; Single throws unless exactly
            ' one column has the aspect name "Name", and the catch logs that.
            e.Parameters.SecondarySort = Me.ulist.AllColumns.Single(Function(c) c.AspectName = "Name")
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub switchDetectNewApps_ValueChanged(sender As Object, e As EventArgs) Handles switchDetectNewApps.ValueChanged, switchCheckUpdates.ValueChanged
        Try
            If Not Me._isInitialized Then Return
            ' One handler serves both switches and tells them apart by sender.
            If sender Is Me.switchDetectNewApps Then
                SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "DetectApps", Me.switchDetectNewApps.Value)
                ' _isBackingUp mirrors the detect switch and starts or stops the registry watcher;
                ' if the watcher has not been created yet, the value is only saved.
                Me._isBackingUp = Me.switchDetectNewApps.Value
                If Me._registryWatcherService Is Nothing Then Return
                If Not Me._isBackingUp Then
                    Me._registryWatcherService.StopWatch()
                ElseIf Me._isBackingUp Then
                    Me._registryWatcherService.StartWatch()
                End If

            ElseIf sender Is Me.switchCheckUpdates Then
                SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "CheckUpdates", Me.switchCheckUpdates.Value)
                ' Only the flag is stored here; it has no immediate effect.
                Me._checkUpdatesOnStart = Me.switchCheckUpdates.Value
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub LoadRibbonIcons()
        Try
            DpiScaler.SetImagesOnButtonsInRibbonPanel(Me.ribbonGeneral)
            DpiScaler.SetImagesOnButtonsInRibbonPanel(Me.ribbonSettings)
            DpiScaler.SetImagesOnButtonsInRibbonPanel(Me.RibbonTools)
            DpiScaler.SetImagesOnButtonsInRibbonPanel(Me.ribbonHistory)
            DpiScaler.SetImagesOnButtonsInRibbonPanel(Me.ribbonStartup)
            DpiScaler.SetImagesOnButtonsInRibbonPanel(Me.ribbonTrial)
            DpiScaler.SetImagesOnButtonsInRibbonPanel(Me.ribbonHelp)

            Me.btnCreateNewGroup.Image = DpiScaler.GetImage("actions_group_add", UiImageSize.Smaller_20)
            Me.btnCreateNewGroup.ImageFixedSize = Size.Empty

            Me.btnRemoveGroup.Image = DpiScaler.GetImage("actions_group__close", UiImageSize.Smaller_20)
            Me.btnRemoveGroup.ImageFixedSize = Size.Empty

            Me.btnGroups.Image = DpiScaler.GetImage("actions_group__next", UiImageSize.Smaller_20)
            Me.btnGroups.ImageFixedSize = Size.Empty

            ' Context-menu buttons get 20-pixel images without the extra option the last argument
            ' controls.
            DpiScaler.SetImagesOnButtonsInContainer(Me.buttonContext.SubItems.OfType(Of ButtonItem), UiImageSize.Smaller_20, False)

            DpiScaler.ScaleSwitchSize(Me.switchWinUpdates)
            DpiScaler.ScaleSwitchSize(Me.switchDetectNewApps)
            DpiScaler.ScaleSwitchSize(Me.switchCheckUpdates)
            DpiScaler.ScaleSwitchSize(Me.switchAutosizeColumns)
            DpiScaler.ScaleSwitchSize(Me.switchHiddenComponents)
            DpiScaler.ScaleSwitchSize(Me.switchUninstallHistory)

            ' Sizes are given at 100% scale and converted to the current DPI, e.g. a width of 170
            ' at 150% scaling becomes about 255.
            Me.comboLanguage.ComboWidth = DpiScaler.ScaleIntToCurrentDpi(170)
            Me.comboLanguage.DropDownHeight = DpiScaler.ScaleIntToCurrentDpi(206)
            Me.comboLanguage.ItemHeight = DpiScaler.ScaleIntToCurrentDpi(18)
            Me.ribbonHiddenComponents.ItemSpacing = DpiScaler.ScaleIntToCurrentDpi(3)

            Me.btnIncomplete.NotificationMarkOffset = New Point(DpiScaler.ScaleIntToCurrentDpi(1), DpiScaler.ScaleIntToCurrentDpi(1))
            Me.btnIncomplete.NotificationMarkSize = DpiScaler.ScaleIntToCurrentDpi(16)

            Me.ExpandablePanel.TitleHeight = DpiScaler.ScaleIntToCurrentDpi(24)
            Me.ExpandablePanel.TitleStyle.MarginLeft = DpiScaler.ScaleIntToCurrentDpi(25)

            ' Saves the hidden-components panel's natural height, which SetRibbonHeight adds to
            ' the ribbon height.
            Me._pendingOperations = Me.ribbonHiddenComponents.GetAutoSizeHeight
            Me.SetRibbonHeight()

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub SetRibbonHeight()
        Try
            ' RecalcLayout runs first so that TabGroupHeight and RibbonStripIndent reflect the
            ' current layout.
            Me.topRibbon.RecalcLayout()
            ' Height is the panel height plus the tab-group height plus the strip indent, minus a
            ' correction: 2 for Metro or 9 for other styles at 100% scale, or 2 scaled to DPI
            ' otherwise; e.g. 90 + 25 + 4 − 2 = 117 at 100% scale with Metro.
            Me.topRibbon.Height = Me._pendingOperations + Me.topRibbon.TabGroupHeight + Me.topRibbon.RibbonStripIndent - If(DpiScaler.ScalePercents = 100, If(StyleManager.IsMetro(StyleManager.Style), 2, 9), DpiScaler.ScaleIntToCurrentDpi(2))
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

End Class
End Namespace
