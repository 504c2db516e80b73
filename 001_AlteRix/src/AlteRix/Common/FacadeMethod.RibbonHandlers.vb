' Event handlers and helpers for a ribbon form with two ObjectListViews: the main list ulist and
' the history list uhistorylist. Switch handlers first save their value with
' ServiceCollectionDescriptor.SaveSetting under the General section and then apply it to a form
' field or list; most of them do nothing until mblnLoaded is True. List handlers set grouping and
' sort order, record sort changes and enable the history buttons. LoadRibbonIcons applies images
' and DPI scaling, then stores the measured panel height that SetRibbonHeight reads. Exceptions go
' to AlgoSingletonProducer.Handle instead of propagating.
Imports System.Runtime.CompilerServices
Imports BrightIdeasSoftware
Imports DevComponents.Collections
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.DotNetBar.Metro.ColorTables
Imports Microsoft
Imports AlteRix
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Models
Imports AlteRix.Producers
Imports AlteRix.Properties
Imports AlteRix.Serialization
Imports AlteRix.StartupManager
Imports AlteRix.Strategies

Namespace AlteRix.Common
Partial Public Class FacadeMethod
    Inherits MetroAppForm

    ''' <summary>
    ''' Sets FillsFreeSpace on every column in AllColumns, hidden ones included, so a column shown
    ''' later keeps the same mode; AutoSizeColumns then recomputes the widths.
    ''' </summary>
    Private Sub SetColumnsAutosize(list As ObjectListView, isEnabled As Boolean)
        Try

            For Each column In list.AllColumns
                column.FillsFreeSpace = isEnabled
            Next

            list.AutoSizeColumns()

        Catch ex As Exception

            ' Every handler in this class reports failures through this same call, so no exception
            ' leaves an event handler.
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub superTab_Click(sender As Object, e As System.EventArgs) Handles superTab.Click

        ' Clicking anywhere on the tab strip clears the current search.
        Call ClearSearch()
    End Sub

    Private Sub FrmUninstall_Shown(sender As Object, e As System.EventArgs)

        ParamsDeSerializer.PostSpecification(True)
    End Sub

    Private Sub buttonChange_Click(sender As Object, e As System.EventArgs) Handles buttonChange.Click

        Try

            ' Passing False for Wait makes Shell return as soon as the command starts, so the UI
            ' stays responsive. There is no Nothing check here, unlike buttonMove_Click; a Nothing
            ' result throws and is handled by the Catch below.
            Shell(InterruptMethod().ModifyCommand, AppWinStyle.NormalFocus, False, -1)
        Catch ex As Exception

            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub buttonRepair_Click(sender As Object, e As System.EventArgs) Handles buttonRepair.Click

        Try

            Shell(InterruptMethod().RepairCommand, AppWinStyle.NormalFocus, False, -1)
        Catch ex As Exception

            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub itemPanelSelectedApps_ItemClick(sender As Object, e As System.EventArgs) Handles itemPanelSelectedApps.ItemClick

        Try
            Dim btn As LabelItem = TryCast(sender, LabelItem)

            If btn Is Nothing Then Return

            ' Matches the clicked label's Name against each entry's Key. SingleOrDefault gives
            ' Nothing when there is no match and throws on duplicate keys; the Catch handles the
            ' throw.
            ulist.SelectedObject = Struct.MapSpecification().SingleOrDefault(Function(a) a.Key.Equals(btn.Name))
            ' Scrolls the list so the selected model is on screen.
            ulist.EnsureModelVisible(ulist.SelectedObject)
        Catch ex As Exception

            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub switchAutosizeColumns_ValueChanged(sender As Object, e As EventArgs) Handles switchAutosizeColumns.ValueChanged

        ' The one switch value is applied to both lists, so their column modes stay in step.
        ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "AutoFitColumns", switchAutosizeColumns.Value)
        SetColumnsAutosize(ulist, switchAutosizeColumns.Value)
        SetColumnsAutosize(uhistorylist, switchAutosizeColumns.Value)
    End Sub

    Private Sub uhistorylist_SelectionChanged(sender As Object, e As EventArgs) Handles uhistorylist.SelectionChanged

        Call SetUninstallHistoryButtonsState()
    End Sub

    Private Sub SetUninstallHistoryButtonsState()

        ' Delete and copy need at least one selected row, online search needs exactly one, and the
        ' report needs only a non-empty list. For example, with two rows selected, delete and copy
        ' are enabled and search is disabled.
        Dim selected = uhistorylist.SelectedObjects.Count > 0
        buttonUhistoryDeleteSelected.Enabled = selected
        buttonCopyUlist.Enabled = selected
        buttonSearchOnlineUList.Enabled = uhistorylist.SelectedObjects.Count = 1
        buttonHistoryReport.Enabled = uhistorylist.Objects.OfType(Of UninstallHistoryEntry).Any()
    End Sub

    Private Sub buttonHistoryReport_Click(sender As Object, e As EventArgs) Handles buttonHistoryReport.Click

        ' Uses FilteredObjects, so only rows that pass the current filter are reported, newest
        ' UninstallDate first.
        StartReport(My.Resources.UninstallHistory, uhistorylist, uhistorylist.FilteredObjects.OfType(Of StatusWrapper).OrderByDescending(Function(s) s.UninstallDate).ToList(), "UninstallHistoryReport")
    End Sub

    Private Sub buttonUhistoryDeleteSelected_Click(sender As Object, e As EventArgs) Handles buttonUhistoryDeleteSelected.Click

        ' Nothing is deleted here; this only shows a confirmation form inside the slide.
        ShowFormInsideSlide(New ValWrapperProperty(TrackingMergeState.Start, My.Resources.Would_you_like_to_delete_this_, ThreadWrapper.Normal, True, Nothing) With {.Name = "DialogFormDeleteFromUninstallHistory"}, False, 700)
    End Sub

    Private Sub btnAdvancedDetailsView_Click(sender As Object, e As EventArgs) Handles btnAdvancedDetailsView.Click

    End Sub


    ''' <summary>
    ''' Handles both the ribbon button and the context-menu button. It returns early when
    ''' InterruptMethod() gives Nothing, because the strategy form needs a value.
    ''' </summary>
    Private Sub buttonMove_Click(sender As Object, e As EventArgs) Handles buttonMove.Click, buttonMoveCm.Click

        Try

            If InterruptMethod() Is Nothing Then Return

            ShowFormInsideSlide(New ObjectItemStrategy(InterruptMethod()), False, 700)
        Catch ex As Exception

            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub buttonCopyUlist_Click(sender As Object, e As EventArgs) Handles buttonCopyUlist.Click

        ' Copies the selected rows, or the whole list when nothing is selected.
        uhistorylist.CopyObjectsToClipboard(If(uhistorylist.SelectedObjects.Count > 0, uhistorylist.SelectedObjects, uhistorylist.Objects))
    End Sub

    Private Sub buttonSearchOnlineUList_Click(sender As Object, e As EventArgs) Handles buttonSearchOnlineUList.Click

        ' TryCast gives Nothing when no single UninstallHistoryEntry is selected, and the handler
        ' then does nothing.
        Dim app = TryCast(uhistorylist.SelectedObject, UninstallHistoryEntry)

        If app Is Nothing Then Return

        IndexerItem.SearchOnline(app.Name)
    End Sub

    Private Sub switchUninstallHistory_ValueChanged(sender As Object, e As EventArgs) Handles switchUninstallHistory.ValueChanged

        ' While mblnLoaded is False, changes are ignored: nothing is saved and the tab's
        ' visibility is not updated.
        If Not mblnLoaded Then Return

        m_UninstallHistoryTabEnabled = switchUninstallHistory.Value

        ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "UninstallHistory", m_UninstallHistoryTabEnabled)
        SetUninstallHistoryTabVisibility()
    End Sub

    Private Sub ulist_AfterSorting(sender As Object, e As AfterSortingEventArgs) Handles ulist.AfterSorting

        ' Sorting is not recorded on the tabs named TABGRPrecent or TABGRPhistory; the name test
        ' ignores case. If SelectedTab is Nothing, ?. gives Nothing, which is not True, so the
        ' sort is recorded.
        If superTab.SelectedTab?.Name.Equals("TABGRPrecent", StringComparison.InvariantCultureIgnoreCase) = True OrElse superTab.SelectedTab?.Name.Equals("TABGRPhistory", StringComparison.InvariantCultureIgnoreCase) = True Then Return

        ' The first recorded sort only creates the producer with the current column and order.
        ' Every later sort passes the new column and then the new order to the existing producer.
        If m_PredicateSingletonProducer Is Nothing Then

            m_PredicateSingletonProducer = New PredicateSingletonProducer(ulist.PrimarySortColumn, ulist.PrimarySortOrder)
            Return
        End If

        m_PredicateSingletonProducer.CalculateCollection(ulist.PrimarySortColumn)
        m_PredicateSingletonProducer.DestroyCollection(ulist.PrimarySortOrder)
    End Sub

    Private Sub ulist_BeforeCreatingGroups(sender As Object, e As CreateGroupsEventArgs) Handles ulist.BeforeCreatingGroups

        Try
            Dim groupingParameters = e.Parameters
            Dim groupingParametersGroupByColumnAspectName = groupingParameters.GroupByColumn.AspectName

            ' Version and Size groups keep the incoming primary order. InstalledDate groups sort
            ' descending, so the newest come first, and every other column sorts ascending.
            If groupingParametersGroupByColumnAspectName <> "Version" AndAlso groupingParametersGroupByColumnAspectName <> "Size" Then

                If groupingParametersGroupByColumnAspectName = "InstalledDate" Then

                    groupingParameters.PrimarySortOrder = SortOrder.Descending
                Else
                    groupingParameters.PrimarySortOrder = SortOrder.Ascending
                End If
            End If

            ' Items within each group always sort by Name, ascending. Single throws unless exactly
            ' one column has AspectName "Name"; the Catch handles that.
            groupingParameters.SecondarySortOrder = SortOrder.Ascending
            groupingParameters.SecondarySort = ulist.AllColumns.Single(Function(c) c.AspectName = "Name")
        Catch ex As Exception

            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub switchDetectNewApps_ValueChanged(sender As Object, e As EventArgs) Handles switchDetectNewApps.ValueChanged, switchCheckUpdates.ValueChanged

        Try
            If Not mblnLoaded Then Return

            ' One handler serves both switches, and the sender decides which setting changes.
            If sender Is switchDetectNewApps Then

                ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "DetectApps", switchDetectNewApps.Value)
                m_DetectApps = switchDetectNewApps.Value

                ' The DetectApps setting is saved even when no watcher exists yet; the watcher is
                ' started or stopped only if it has been created.
                If m_FileWatcherSingletonProducer Is Nothing Then Return

                If m_DetectApps = False Then

                    m_FileWatcherSingletonProducer.StopWatch()
                ElseIf m_DetectApps Then

                    m_FileWatcherSingletonProducer.StartWatch()
                End If

            ElseIf sender Is switchCheckUpdates Then

                ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "CheckUpdates", switchCheckUpdates.Value)
                m_UpdateCheck = switchCheckUpdates.Value
            End If
        Catch ex As Exception

            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters here: item spacing on ribbonHiddenComponents is set before its auto-size
    ''' height is measured, and that height is stored before SetRibbonHeight reads it.
    ''' </summary>
    Private Sub LoadRibbonIcons()

        Try

            'Ribbon Panels
            ThreadDeSerializer.SetImagesOnButtonsInRibbonPanel(ribbonGeneral)
            ThreadDeSerializer.SetImagesOnButtonsInRibbonPanel(ribbonSettings)
            ThreadDeSerializer.SetImagesOnButtonsInRibbonPanel(RibbonTools)
            ThreadDeSerializer.SetImagesOnButtonsInRibbonPanel(ribbonHistory)
            ThreadDeSerializer.SetImagesOnButtonsInRibbonPanel(ribbonStartup)
            ThreadDeSerializer.SetImagesOnButtonsInRibbonPanel(ribbonTrial)
            ThreadDeSerializer.SetImagesOnButtonsInRibbonPanel(ribbonHelp)

            'Groups
            btnCreateNewGroup.Image = ThreadDeSerializer.GetImage("actions_group_add", OLECMDEXECOPT.Size20)
            ' Size.Empty removes the fixed image size, so the button uses the size of the image it
            ' was just given.
            btnCreateNewGroup.ImageFixedSize = Size.Empty
            btnRemoveGroup.Image = ThreadDeSerializer.GetImage("actions_group__close", OLECMDEXECOPT.Size20)
            btnRemoveGroup.ImageFixedSize = Size.Empty
            btnGroups.Image = ThreadDeSerializer.GetImage("actions_group__next", OLECMDEXECOPT.Size20)
            btnGroups.ImageFixedSize = Size.Empty

            'Items Context Menu
            Call ThreadDeSerializer.SetImagesOnButtonsInContainer(buttonContext.SubItems.OfType(Of ButtonItem), OLECMDEXECOPT.Size20, False)

            'Switch Toggle Buttons
            ThreadDeSerializer.ScaleSwitchSize(switchWinUpdates)

            ThreadDeSerializer.ScaleSwitchSize(switchDetectNewApps)

            ThreadDeSerializer.ScaleSwitchSize(switchCheckUpdates)

            ThreadDeSerializer.ScaleSwitchSize(switchAutosizeColumns)

            ThreadDeSerializer.ScaleSwitchSize(switchHiddenComponents)

            ThreadDeSerializer.ScaleSwitchSize(switchUninstallHistory)

            'Language Combobox
            comboLanguage.ComboWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(170)
            comboLanguage.DropDownHeight = ThreadDeSerializer.ScaleIntToCurrentDpi(206)
            comboLanguage.ItemHeight = ThreadDeSerializer.ScaleIntToCurrentDpi(18)

            'Ribbon
            ribbonHiddenComponents.ItemSpacing = ThreadDeSerializer.ScaleIntToCurrentDpi(3)

            btnIncomplete.NotificationMarkOffset = New Point(ThreadDeSerializer.ScaleIntToCurrentDpi(1), ThreadDeSerializer.ScaleIntToCurrentDpi(1))
            btnIncomplete.NotificationMarkSize = ThreadDeSerializer.ScaleIntToCurrentDpi(16)


            'ExpandablePanel
            ExpandablePanel.TitleHeight = ThreadDeSerializer.ScaleIntToCurrentDpi(24)

            ExpandablePanel.TitleStyle.MarginLeft = ThreadDeSerializer.ScaleIntToCurrentDpi(25)

            'Set Ribbon Height
            m_RibbonHeightVariable = ribbonHiddenComponents.GetAutoSizeHeight()

            Call SetRibbonHeight()
        Catch ex As Exception

            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub SetRibbonHeight()

        Try
            ' RecalcLayout runs first so that TabGroupHeight and RibbonStripIndent reflect the
            ' current layout before they are summed.
            topRibbon.RecalcLayout()
            ' Height is the measured panel height plus tab group height plus strip indent, minus a
            ' correction. When InvokeCollection() returns 100, the correction is 2 for Metro
            ' styles and 9 otherwise; for any other return value it is 2 scaled to DPI. Example:
            ' 90 + 20 + 5 − 2 = 113 under a Metro style.
            topRibbon.Height = m_RibbonHeightVariable + topRibbon.TabGroupHeight + topRibbon.RibbonStripIndent - If(ThreadDeSerializer.InvokeCollection() = 100, If(StyleManager.IsMetro(StyleManager.Style), 2, 9), ThreadDeSerializer.ScaleIntToCurrentDpi(2))
        Catch ex As Exception

            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

End Class
End Namespace
