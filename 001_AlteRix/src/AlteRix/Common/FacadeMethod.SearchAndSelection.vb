' Implements the main form's search, filtering and selection behaviour: the trial and upgrade
' prompts, the startup list, the uninstall history list and the installed-apps list (ulist).
' Changing the side tab in superTab_SelectedTabChanged decides which of the three lists is
' visible, then resets the search and either rebuilds the filter through SetSearchFilter or
' restores the tab's earlier selection. The search controls (size switch, size box and less/more
' toggle) all lead to SetSearchFilter, which turns their values and the tab name into a model
' filter. Each change of selection in ulist runs ulist_SelectionChanged, which saves the selection
' per tab in selectedTabs and enables or hides the action buttons from the selected apps' flags.
' m_isFormLoaded stops the tab and switch handlers from acting while the form is still loading.
Option Strict On

Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Linq
Imports System.Windows.Forms.ListView
Imports BrightIdeasSoftware
Imports Microsoft.Win32
Imports System.Drawing.Imaging
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Models
Imports AlteRix.Producers
Imports AlteRix.Properties
Imports AlteRix.Serialization
Imports AlteRix.Strategies

Namespace AlteRix.Common
Partial Public Class FacadeMethod
    Inherits MetroAppForm


#Region "Trial checks"

    Private Sub ShowUpgradeMessage()

        ' mapListener is created and started only while it is Nothing, so the discount lookup runs
        ' once per form instance; later calls just show the dialog.
        If mapListener Is Nothing Then
            mapListener = New BackgroundWorker()
            AddHandler mapListener.DoWork, Sub(s As Object, args As DoWorkEventArgs)
                                               ' The lookup runs on the worker thread, and only a
                                               ' non-empty result is passed on to PublishSingleton.
                                               Dim discountLink = ProxyWrapperProperty.GetUpgradeDiscountLink()
                                               If Not String.IsNullOrEmpty(discountLink) Then
                                                   ServiceCollectionDescriptor.PublishSingleton(discountLink)
                                               End If
                                           End Sub
            mapListener.RunWorkerAsync()
        End If

        ' The inner Format puts the text of the OK resource into the expiry message, so the
        ' message can refer to the dialog's button by its localized caption.
        Dim expMsg = String.Format(String.Format(My.Resources.Your_license_has_expired_You_c, My.Resources.OK))
        ShowFormInsideSlide(New ValWrapperProperty(TrackingMergeState.Information, expMsg, ThreadWrapper.OK, True, Nothing) With {.Name = "DialogFormUpgrade"}, False, 700)
    End Sub

#End Region


    ''' <summary>
    ''' Both the order button and the trial note label open the same support link.
    ''' </summary>
    Private Sub buttonOrderOnline_Click(sender As Object, e As EventArgs) Handles buttonOrderOnline.Click, labelTrialNote.Click
        IndexerItem.ExecuteSupportUsLink()
    End Sub

    ''' <summary>
    ''' Turning the size filter on or off shows or hides the size controls and runs the search again
    ''' at once, so the list matches the new state.
    ''' </summary>
    Private Sub switchSize_ValueChanged(sender As Object, e As EventArgs) Handles switchSize.ValueChanged
        Try
            buttonLessOrMore.Visible = switchSize.Value
            textTabSearchSize.Visible = switchSize.Value

            SearchForApp()

            itemPanelSearch.Refresh()

            ' When the size box is hidden, focus goes back to the search box. When it is shown
            ' empty, it is filled with "1", because SetSearchFilter uses the size only when its
            ' value is greater than zero.
            If textTabSearchSize.Visible = False Then
                cmbSearch.Focus()
            ElseIf textTabSearchSize.Text = String.Empty Then
                textTabSearchSize.Text = "1"
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub myRibbonControl_SelectedRibbonTabChanged(sender As Object, e As EventArgs) Handles topRibbon.SelectedRibbonTabChanged
        If m_isFormLoaded = False Then Exit Sub

        ' Leaving the Startup or Uninstall History ribbon tab while its list is visible moves the
        ' side tab back to Home, and superTab_SelectedTabChanged then shows ulist again.
        If ((topRibbon.SelectedRibbonTabItem IsNot tabStartup AndAlso startlist.Visible) OrElse (topRibbon.SelectedRibbonTabItem IsNot tabUninstallHistory AndAlso uhistorylist.Visible)) Then
            superTab.SelectedTab = sidebarPanelHome
        End If

        If topRibbon.SelectedRibbonTabItem Is tabTools Then
            ' The restore button state is checked again each time Tools is opened, so a backup
            ' folder made since the last visit is picked up.
            SetRegistryRestoreButtonState()
        ElseIf topRibbon.SelectedRibbonTabItem Is tabTrial Then
            ' trialLightCounter makes the order button pulse only the first time the trial tab is
            ' opened in this form instance.
            If trialLightCounter = False Then
                trialLightCounter = True
                buttonOrderOnline.Pulse(5)
            End If
        End If
    End Sub


    ''' <summary>
    ''' The restore-registry button is enabled only when the backup folder path from PushSingleton
    ''' exists on disk.
    ''' </summary>
    Private Sub SetRegistryRestoreButtonState()
        Dim regbkFolder = ServiceCollectionDescriptor.PushSingleton()
        buttonRestoreRegOnRibbon.Enabled = ListenerSingletonConsumer.PathExists(regbkFolder)
    End Sub


#Region "Startup tab"

    Private Sub startupList_SelectionChanged(sender As Object, e As EventArgs) Handles startlist.SelectionChanged
        Dim item = TryCast(startlist.SelectedObject, StartupManager.StartupItem)
        Dim hasSelection = item IsNot Nothing

        ' Startup tasks can be run and searched online, but Edit and Delete stay disabled for
        ' them.
        buttonStartEdit.Enabled = hasSelection AndAlso Not item.IsStartupTask
        buttonStartApp.Enabled = hasSelection
        buttonStartSearchOnline.Enabled = hasSelection
        buttonStartDelete.Enabled = hasSelection AndAlso Not item.IsStartupTask
    End Sub

    Private Sub buttonStartRefresh_Click(sender As Object, e As EventArgs) Handles buttonStartRefresh.Click
        ReloadStartupList()
        ' Calling the selection handler by hand after the reload makes the button states match the
        ' rebuilt list.
        startupList_SelectionChanged(startlist, New EventArgs())
    End Sub

    Private Sub RemoveSelectedItems()
        ' ToList takes a snapshot of the selection first. Each item deletes its own startup entry,
        ' and the rows are removed from the view only after the loop, so an exception from Delete
        ' leaves every row in place.
        For Each toDelete In startlist.SelectedObjects.OfType(Of StartupManager.StartupItem).ToList()
            toDelete.Delete()
        Next
        startlist.RemoveObjects(startlist.SelectedObjects)
    End Sub

    Private Sub buttonStartDelete_Click(sender As Object, e As EventArgs) Handles buttonStartDelete.Click
        ' Only asks the Yes/No question; the dialog is told apart by its Name.
        Dim dialog = New ValWrapperProperty(TrackingMergeState.Question, My.Resources.Would_you_like_to_delete_this_ & Environment.NewLine & My.Resources.Note_This_action_will_not_remo, ThreadWrapper.YesNo, True, Nothing) With {.Name = "DialogFormDeleteStartupItems"}
        ShowFormInsideSlide(dialog, False, 700)
    End Sub

    Private Sub buttonStartEdit_Click(sender As Object, e As EventArgs) Handles buttonStartAdd.Click, buttonStartEdit.Click
        ' Add and Edit share one handler: Edit passes the selected item, while Add passes Nothing
        ' so the dialog starts with a new entry.
        Dim startupAppToEdit = If(CType(sender, ButtonItem) Is buttonStartEdit, TryCast(startlist.SelectedObject, StartupManager.StartupItem), Nothing)

        Dim dialog = New AttrCollectionDescriptor(startupAppToEdit)

        ShowFormInsideSlide(dialog, False, 700)
    End Sub

    Private Sub buttonStartApp_Click(sender As Object, e As EventArgs) Handles buttonStartApp.Click
        Try
            Dim item = TryCast(startlist.SelectedObject, StartupManager.StartupItem)
            If item Is Nothing Then Return

            ' Any exception from Run is shown as an invalid-path message. With no selection, the
            ' method returns without a message.
            item.Run()
        Catch ex As Exception
            MessageBox.Show(Me, My.Resources.This_path_is_not_correct, My.Resources.ErrorText, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Super tab"

    Private Sub textTabSearchSize_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Allows only digits and control keys such as Backspace, so the size box holds a whole
        ' number of megabytes.
        If Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub textTabSearchSize_TextChanged(sender As Object, e As EventArgs) Handles textTabSearchSize.ValueChanged
        Try
            ' While the size switch is off, the value is not used, so no search is scheduled.
            If Not switchSize.Value Then Return

            ' Stopping and starting tmrSearch again makes its interval count from the latest
            ' change, so fast typing does not schedule one search per key.
            tmrSearch.Stop()
            tmrSearch.Start()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the details area back into its no-selection state; image 0 of imgBig is the default
    ''' logo used across this file.
    ''' </summary>
    Private Sub ClearSelection()
        buttonRepair.Visible = False
        buttonChange.Visible = False

        ulist.DeselectAll()
        ulist.SelectedObject = Nothing
        lblCommand.Text = UninstallSource
        txtCommand.Text = String.Empty
        txtCommand.Enabled = False
        lblWebLink.Text = String.Empty
        labelAppName.Text = String.Empty
        lblWebLink.Hide()
        textComments.Hide()
        itemPanelSelectedApps.Hide()
        ExpandablePanel.TitleText = SelectedApp & ": " & FacadeCollection.RemoveItem()
        picLogo.Image = imgBig.Images(0)
    End Sub

    ''' <summary>
    ''' selectedTabs maps a tab name to the apps last selected in that tab. An existing key gets the
    ''' new list, a new key is added, and an empty tab name is ignored.
    ''' </summary>
    Private Sub AddToSelectedTabItems(tabName As String, apps As List(Of SmartyApp))

        Try
            If String.IsNullOrEmpty(tabName) Then Return

            ' When no key matches, SingleOrDefault returns a default pair whose Key is Nothing,
            ' and the IsNullOrEmpty test below treats that as not found.
            Dim singleTab = selectedTabs.SingleOrDefault(Function(tp) tp.Key = tabName)

            If Not String.IsNullOrEmpty(singleTab.Key) Then
                selectedTabs(tabName) = apps
            Else
                selectedTabs.Add(tabName, apps)
            End If

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stored list for the tab, or a new empty list when the tab has no entry or the
    ''' lookup throws, so callers never get Nothing.
    ''' </summary>
    Private Function GetSelectedAppsInTab(tabName As String) As List(Of SmartyApp)

        Try
            Dim singleTab = selectedTabs.SingleOrDefault(Function(tp) tp.Key = tabName)
            If Not String.IsNullOrEmpty(singleTab.Key) Then
                Return singleTab.Value
            End If

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

        Return New List(Of SmartyApp)()
    End Function

    Private Sub superTab_SelectedTabChanged(sender As Object, e As SuperTabStripSelectedTabChangedEventArgs) Handles superTab.SelectedTabChanged
        Try
            If m_isFormLoaded = False Then Exit Sub

            Dim showStartup As Boolean = superTab.SelectedTab Is sidebarPanelStartup

            ' The startup list columns are created the first time that tab is shown, which is seen
            ' from AllColumns being empty.
            If showStartup AndAlso startlist.AllColumns.Count = 0 Then
                MessageWrapper.InitStartupList(startlist, AddressOf GetStartupAppImage)
            End If

            ' The history tab is recognised by its fixed name "TABGRPhistory" rather than by
            ' reference.
            Dim showUHistory As Boolean = superTab.SelectedTab.Name.Equals("TABGRPhistory")

            uhistorylist.Visible = showUHistory
            tabUninstallHistory.Visible = showUHistory

            ' Exactly one of the three lists ends up visible: startup, history, or ulist when
            ' neither of the others applies.
            ulist.Visible = Not showStartup And Not showUHistory
            startlist.Visible = showStartup

            ' Moving to an app tab clears the search text, builds the filter for the new tab and
            ' resets the details panel.
            If Not (showStartup Or showUHistory) Then
                ClearSearch()
                SetSearchFilter()
                ClearSelection()
            End If

            If showStartup Then
                topRibbon.SelectedRibbonTabItem = tabStartup
                startlist.Focus()
                ReloadStartupList()
            ElseIf showUHistory Then
                topRibbon.SelectedRibbonTabItem = tabUninstallHistory

                'verify how many items in history
                If collectionsLoaded = False OrElse uhistorylist.Objects.OfType(Of UninstallHistoryEntry)().Count <> Tokenizer.WriteSpecification().Count Then
                    collectionsLoaded = True

                    ' The wait cursor is shown only when CreateSpecification returns False, and
                    ' DoEvents lets it repaint before the blocking load.
                    If Not Tokenizer.CreateSpecification() Then
                        Cursor = Cursors.WaitCursor
                        Application.DoEvents()
                    End If

                    uhistorylist.SetObjects(Tokenizer.WriteSpecification())
                    Cursor = Cursors.Default

                    ' Autosize is turned on around RebuildColumns and off again afterwards, so the
                    ' columns fit the new rows once and are then left alone.
                    If columnsLoaded Then
                        SetColumnsAutosize(uhistorylist, True)
                        uhistorylist.RebuildColumns()
                        SetColumnsAutosize(uhistorylist, False)
                    End If
                ElseIf uhistorylist.ModelFilter IsNot Nothing Then
                    uhistorylist.ModelFilter = Nothing
                End If

                uhistorylist.Focus()
                SetUninstallHistoryButtonsState()
            ElseIf topRibbon.SelectedRibbonTabItem Is tabStartup OrElse topRibbon.SelectedRibbonTabItem Is tabUninstallHistory Then
                topRibbon.SelectedRibbonTabItem = tabHome
            End If

            tabStartup.Visible = showStartup

            ' The startup tab keeps no selection in selectedTabs, so restoring the selection is
            ' skipped for it.
            If e.NewValue.Name <> sidebarPanelStartup.Name Then
                EnsureTopItemVisible(e.NewValue.Name)
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            ' The Finally block runs the selection handler even after an exception, so the buttons
            ' and details panel always match the list now shown.
            If m_isFormLoaded Then
                ulist_SelectionChanged(ulist, EventArgs.Empty)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Selects and scrolls to the apps last selected in this tab. With no saved selection, it
    ''' scrolls to the first item of the first group without selecting it.
    ''' </summary>
    Private Sub EnsureTopItemVisible(tabName As String)
        Dim selectedApps = GetSelectedAppsInTab(tabName)

        If selectedApps.Count > 0 Then
            ulist.SelectObjects(selectedApps)
            ulist.EnsureModelVisible(selectedApps.First())
            ulist.Focus()
        Else
            Dim firstGroup = ulist.Groups.OfType(Of ListViewGroup)().FirstOrDefault()

            If firstGroup IsNot Nothing Then
                Dim firstItem = firstGroup.Items.OfType(Of OLVListItem)().FirstOrDefault()
                If firstItem IsNot Nothing Then
                    firstItem.EnsureVisible()
                End If
            End If
        End If
    End Sub

    Private Sub SetSearchFilter()
        Dim searchText = cmbSearch.Text

        ' The history and startup lists filter only on text, through their own filter types, and
        ' then return before the size and tab logic below.
        If uhistorylist.Visible Or startlist.Visible Then

            Dim currentList = If(uhistorylist.Visible, uhistorylist, startlist)

            If String.IsNullOrEmpty(searchText) AndAlso currentList.ModelFilter IsNot Nothing Then
                currentList.ModelFilter = Nothing
            Else
                If currentList Is uhistorylist Then
                    currentList.ModelFilter = New ProcessWrapperProperty(searchText)
                Else
                    currentList.ModelFilter = New QueueItemStrategy(searchText)
                End If
            End If

            Return
        End If

        Dim useLessOrMore As Boolean = buttonLessOrMore.Checked
        Dim sizeInBytes As Long? = Nothing
        Dim customSizeValue As Long = textTabSearchSize.Value
        Dim useSize As Boolean = customSizeValue > 0 AndAlso switchSize.Value
        If useSize Then
            ' The size box is in megabytes. For example, 5 becomes 5 × 1048576 = 5242880 bytes.
            ' sizeInBytes stays Nothing when the switch is off or the value is 0.
            sizeInBytes = customSizeValue * 1048576
        End If

        ' The tab kind comes from a case-insensitive prefix of the tab name. Every tab name
        ' starting with "TABGRP" uses the full filter below.
        Dim isElements As Boolean = superTab.SelectedTab.Name.StartsWith("TABGRPsnapshots", StringComparison.InvariantCultureIgnoreCase)
        Dim isUpdates As Boolean = superTab.SelectedTab.Name.StartsWith("TABGRPbroken", StringComparison.InvariantCultureIgnoreCase)
        Dim isRecent As Boolean = superTab.SelectedTab.Name.StartsWith("TABGRPrecent", StringComparison.InvariantCultureIgnoreCase)
        Dim isNew As Boolean = superTab.SelectedTab.Name.StartsWith("TABGRPnew", StringComparison.InvariantCultureIgnoreCase)
        Dim isRare As Boolean = superTab.SelectedTab.Name.StartsWith("TABGRPrare", StringComparison.InvariantCultureIgnoreCase)
        Dim isInstalled As Boolean = superTab.SelectedTab.Name.StartsWith("TABGRPInstalled", StringComparison.InvariantCultureIgnoreCase)

        Dim useNewFilter As Boolean = superTab.SelectedTab.Name.StartsWith("TABGRP", StringComparison.InvariantCultureIgnoreCase)

        ' The Recent tab sorts by InstalledDate, newest first. Single throws if that column is
        ' missing, and the exception goes to the caller. Other tabs use the sort column and order
        ' from _DictionaryGetter.
        If Not isRecent Then
            ulist.PrimarySortColumn = _DictionaryGetter.WriteCollection()
            ulist.PrimarySortOrder = _DictionaryGetter.EnableCollection()
        Else
            ulist.PrimarySortColumn = ulist.AllColumns.Single(Function(c) c.AspectName = "InstalledDate")
            ulist.PrimarySortOrder = SortOrder.Descending
            ulist.SecondarySortOrder = SortOrder.Descending
        End If

        If useNewFilter OrElse useSize OrElse Not String.IsNullOrEmpty(searchText) Then
            ulist.ModelFilter = New StrategyWrapperProperty()
            ' For a group tab, the group name is the tab name without its prefix, for example
            ' "TABGRPGames" becomes "Games". Built-in tabs (installed, snapshots, broken, recent,
            ' rare) pass an empty group.
            ulist.ModelFilter = New SerializerSingletonConsumer(searchText, m_InclusionFilter, m_ExclusionFilter, sizeInBytes, useLessOrMore, isElements,
                                                  If(isInstalled OrElse isElements OrElse isUpdates OrElse isRecent OrElse isRare, String.Empty, superTab.SelectedTab.Name.Replace("TABGRP", String.Empty)),
                                                  isUpdates, isRecent, isRare, isNew)
        Else
            ' Reached only when there is no tab prefix, no size and no search text.
            SetDefaultFilter(True)
        End If
    End Sub

    Private Sub buttonClearSearch_VisibleChanged(sender As Object, e As EventArgs)
        itemPanelSearch.Refresh()
    End Sub

    Private Sub ShowIncompleteButtonNotification(countIncomplete As Integer)
        If Me.InvokeRequired Then
            ' Can be called from a background thread; BeginInvoke sends the call back to the UI
            ' thread without waiting.
            Me.BeginInvoke(Sub() ShowIncompleteButtonNotification(countIncomplete))
        Else
            ' A count of 3 shows the button with the badge "3", and 0 hides it.
            btnIncomplete.Visible = countIncomplete > 0
            btnIncomplete.NotificationMarkText = countIncomplete.ToString()
        End If
    End Sub

    ''' <summary>
    ''' Showing or hiding these ribbon buttons changes the ribbon's width, so its layout is
    ''' recalculated each time.
    ''' </summary>
    Private Sub btnIncomplete_VisibleChanged(sender As Object, e As EventArgs) Handles btnSnapshotUninstall.VisibleChanged, btnIncomplete.VisibleChanged, buttonChange.VisibleChanged, buttonRepair.VisibleChanged
        RibbonUninstall.RecalcLayout()
        ribbonGeneral.PerformLayout()
    End Sub


#End Region

    Private Sub buttonStartSearchOnline_Click(sender As Object, e As EventArgs) Handles buttonStartSearchOnline.Click
        Dim selectedItemName = TryCast(startlist.SelectedObject, StartupManager.StartupItem)
        If selectedItemName Is Nothing Then Return

        IndexerItem.SearchOnline(selectedItemName.Description)
    End Sub

    Private Sub buttonLessOrMore_CheckedChanged(sender As Object, e As EventArgs) Handles buttonLessOrMore.CheckedChanged
        ' The caption switches between "less than" and "more than", and the search runs again
        ' because the size comparison has changed.
        buttonLessOrMore.Text = If(buttonLessOrMore.Checked, " " & My.Resources.less_than, " " & My.Resources.more_than)
        itemPanelSearch.Refresh()
        SearchForApp()
    End Sub

    Private Sub SelectHomeTab()
        If superTab.SelectedTab IsNot sidebarPanelHome Then
            superTab.SelectedTab = sidebarPanelHome
        End If
    End Sub

    Private Sub switchHiddenComponents_ValueChanged(sender As Object, e As EventArgs) Handles switchWinUpdates.ValueChanged, switchHiddenComponents.ValueChanged
        Try
            ' Values set on the switches while the form loads are ignored, so loading does not
            ' save settings or refresh.
            If Not m_isFormLoaded Then Return
            ClearSelection()

            Dim senderToggle = CType(sender, SwitchButtonItem)

            If senderToggle Is switchHiddenComponents Then
                ' The saved setting is the inverse of the switch. Turning "show hidden components"
                ' on sets m_ExclusionFilter to False and saves NoHiddenApps = False.
                m_ExclusionFilter = Not switchHiddenComponents.Value
                ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "NoHiddenApps", m_ExclusionFilter)
            Else
                m_InclusionFilter = Not switchWinUpdates.Value
                ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "NoWinUpdates", m_InclusionFilter)
            End If

            SelectHomeTab()

            ' When a search is active, clicking the clear button resets it. Otherwise only the
            ' default filter is applied again.
            If buttonClearSearch.Visible Then
                buttonClearSearch.PerformClick()
            Else
                SetDefaultFilter(False)
            End If

            If senderToggle.Value Then
                ' After a switch is turned on, a full refresh runs when the loaded apps include
                ' SystemHiddenSmartyApp entries. In every other case only the counters are
                ' updated.
                If senderToggle Is switchHiddenComponents AndAlso Struct.MapSpecification().OfType(Of SystemHiddenSmartyApp)().Any() Then
                    PerformFullRefresh()
                Else
                    UpdateCounters()
                End If
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub textComments_Leave(sender As Object, e As EventArgs) Handles textComments.Leave
        ' The comment is saved under the current app's Key when focus leaves the box, and
        ' CommentsChanged is cleared so it is not saved twice.
        If CurrentApp() IsNot Nothing Then
            AnnotationCollection.SaveComment(CurrentApp().Key, textComments.Text)
            CommentsChanged = False
        End If
    End Sub

    Private Sub textComments_KeyDown(sender As Object, e As KeyEventArgs) Handles textComments.KeyDown
        ' Any key press marks the comments as changed, including keys that do not edit the text.
        CommentsChanged = True
    End Sub

    Private Sub textComments_KeyPress(sender As Object, e As KeyPressEventArgs) Handles textComments.KeyPress
        ' The pipe character cannot be typed into comments.
        If e.KeyChar = "|" Then
            e.Handled = True
        End If
    End Sub

    Private Sub ExpandablePanel_ExpandedChanging(sender As Object, e As ExpandedChangeEventArgs) Handles ExpandablePanel.ExpandedChanging
        ' Pending comment edits are checked and saved before the details panel expands or
        ' collapses.
        CheckSaveComments()
    End Sub

    Private Sub ShowSelectedApps()
        Try
            itemPanelSelectedApps.Items.Clear()

            For Each app In SelectedApps()
                Dim appName = app.Name

                ' Labels are always 20 characters wide: longer names keep their first 17
                ' characters plus "..." (27 characters become 20), and shorter ones are padded on
                ' both sides.
                If appName.Length > 20 Then
                    appName = appName.Substring(0, 17) & "..."
                Else
                    appName = MappingItemStrategy.PadBoth(appName, 20)
                End If

                Dim appLabel = New LabelItem(app.Key, appName)
                appLabel.Image = If(app.Icon32 Is Nothing, imgBig.Images(0), app.Icon32)
                appLabel.ImagePosition = eImagePosition.Top
                appLabel.WordWrap = True
                appLabel.BeginGroup = True
                appLabel.PaddingTop = 8

                itemPanelSelectedApps.Items.Add(appLabel)
            Next

            itemPanelSelectedApps.Refresh()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ulist_SelectionChanged(sender As Object, e As EventArgs) Handles ulist.SelectionChanged
        Try

            ' The details panel is shown only when ulist is the visible list and something is
            ' selected.
            ExpandablePanel.Visible = ulist.Visible AndAlso ulist.SelectedObjects.Count > 0

            ShowSelectedApps()

            picLogo.Image = imgBig.Images(0)

            SetBottomBarText()

            If superTab.SelectedTab IsNot Nothing Then
                ' Saves the current selection for this tab, so EnsureTopItemVisible can restore it
                ' when the tab is selected again.
                AddToSelectedTabItems(superTab.SelectedTab.Name, ulist.SelectedObjects.OfType(Of SmartyApp).ToList())
            End If

            ' An empty selection stops here after DeselectApp, so the button logic below always
            ' has at least one selected app.
            If ulist.SelectedObjects.Count = 0 Then
                DeselectApp()
                Return
            End If

            SetButtonsAccess(True)
            Dim hasCurrent = CurrentApp() IsNot Nothing
            Dim isMulti As Boolean = SelectedApps.Count > 1

            btnChangeAppIcon.Enabled = If(isMulti, False, hasCurrent)
            ' Move is allowed only for one regular app that has an install location; system
            ' components, Windows updates, modern apps and ClickOnce apps are excluded.
            buttonMove.Enabled = Not isMulti AndAlso (hasCurrent AndAlso CurrentApp().IsSystemComponent = False AndAlso CurrentApp().IsWindowsUpdate = False AndAlso CurrentApp().IsModernApp = False AndAlso CurrentApp().IsClickOnceApp = False AndAlso Not String.IsNullOrEmpty(CurrentApp().InstallLocation))
            buttonMoveCm.Enabled = buttonMove.Enabled

            buttonRepair.Visible = Not isMulti AndAlso (hasCurrent AndAlso CurrentApp().CanBeRepaired)
            buttonChange.Visible = Not isMulti AndAlso (hasCurrent AndAlso CurrentApp().CanBeModified)

            ' Snapshot uninstall needs exactly one app whose snapshot file still exists on disk.
            btnSnapshotUninstall.Enabled = hasCurrent AndAlso Not isMulti AndAlso CurrentApp().HasSnapshot AndAlso ListenerSingletonConsumer.PathExists(CurrentApp().PathToSnapshot)

            itemPanelSelectedApps.Visible = isMulti

            If hasCurrent AndAlso Not isMulti Then
                UpdateCopyCommandText(CurrentApp())

                If CurrentApp().Icon32 IsNot Nothing Then
                    picLogo.Image = CurrentApp().Icon32
                End If

                ' Uninstall buttons are updated only for a single selection; they are disabled for
                ' broken apps and for apps with no uninstall command.
                btnUninstall.Enabled = Not CurrentApp().IsBroken AndAlso Not String.IsNullOrEmpty(CurrentApp().UninstallCommand)
                btnCUninstall.Enabled = btnUninstall.Enabled
            End If

            btnDelEntry.Enabled = hasCurrent AndAlso Not isMulti AndAlso Not CurrentApp().IsModernApp
            btnSearchOnline.Enabled = hasCurrent AndAlso Not isMulti
            btnCSearchOnline.Enabled = hasCurrent AndAlso Not isMulti
            btnAdvancedDetails.Enabled = hasCurrent AndAlso Not isMulti
            btnCAdvancedDetails.Enabled = hasCurrent AndAlso Not isMulti

            btnCQuickInstallLocation.Enabled = hasCurrent AndAlso Not isMulti

            If btnCQuickInstallLocation.Enabled Then
                ' A missing or non-existent install location switches the button to a "broken"
                ' image and a select-path caption. It stays enabled so a path can be chosen,
                ' except for Windows updates and modern apps.
                If String.IsNullOrEmpty(CurrentApp().InstallLocation) OrElse Not ListenerSingletonConsumer.PathExists(CurrentApp().InstallLocation) Then
                    btnCQuickInstallLocation.Image = ThreadDeSerializer.GetImage("broken", OLECMDEXECOPT.Size20)
                    btnCQuickInstallLocation.Text = My.Resources.Select_valid_path
                    btnCQuickInstallLocation.Enabled = Not CurrentApp().IsWindowsUpdate AndAlso Not CurrentApp().IsModernApp
                Else
                    btnCQuickInstallLocation.Image = ThreadDeSerializer.GetImage("analyze_folder", OLECMDEXECOPT.Size20)
                    btnCQuickInstallLocation.Text = My.Resources.Install_Location
                End If
            End If

            btnCQuickWeb.Enabled = hasCurrent AndAlso Not isMulti AndAlso Not String.IsNullOrEmpty(CurrentApp().WebInformationLink)
            ' The support button uses WebHelpLink when it is set and WebUpdatesLink otherwise; it
            ' is enabled when the link it uses is not empty.
            btnCQuickSupport.Enabled = hasCurrent AndAlso Not isMulti AndAlso Not String.IsNullOrEmpty(If(String.IsNullOrEmpty(CurrentApp().WebHelpLink), CurrentApp().WebUpdatesLink, CurrentApp().WebHelpLink))

            ' The "partial" set covers Windows updates and system components, and the full set
            ' also covers modern apps. A single selected modern app therefore blocks force
            ' uninstall but still allows moving it to a group.
            Dim containsPartialDangerousApps As Boolean = If((hasCurrent AndAlso Not isMulti) AndAlso (CurrentApp().IsWindowsUpdate OrElse CurrentApp().IsSystemComponent), True, If(isMulti, SelectedApps().Any(Function(app) app.IsWindowsUpdate OrElse app.IsSystemComponent), False))
            Dim containsDangerousApps As Boolean = SelectedApps().Any(Function(app) app.IsWindowsUpdate OrElse app.IsSystemComponent OrElse app.IsModernApp)
            btnForceUninstall.Enabled = Not containsPartialDangerousApps AndAlso Not containsDangerousApps
            btnForceUninstallUnatt.Enabled = Not containsPartialDangerousApps AndAlso Not containsDangerousApps
            btnGroups.Enabled = Not containsPartialDangerousApps
            btnCForceUninstall.Enabled = Not containsPartialDangerousApps AndAlso Not containsDangerousApps
            btnCMoveToGroup.Enabled = btnGroups.Enabled

            ' The command box's custom button follows the same rule as the group buttons.
            txtCommand.ButtonCustom.Enabled = Not containsPartialDangerousApps
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub itemPanelSelectedApps_Click(sender As Object, e As EventArgs) Handles itemPanelSelectedApps.Click
        ulist.Focus()
    End Sub

    Private Sub btnSnapshotUninstall_EnabledChanged(sender As Object, e As EventArgs) Handles btnSnapshotUninstall.EnabledChanged
        ' Keeps the context-menu snapshot uninstall item enabled exactly when the ribbon button
        ' is.
        btnCSnapshotUninstall.Enabled = btnSnapshotUninstall.Enabled
    End Sub
End Class
End Namespace
