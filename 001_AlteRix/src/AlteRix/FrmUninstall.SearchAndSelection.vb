' Drives the uninstaller window's search, tab switching and app selection, keeping the list
' filters, ribbon tabs and command buttons in step with what the user picks. Switching the strip
' tab shows one of three lists (apps, startup items or uninstall history), picks the matching
' ribbon tab, rebuilds the search filter and then reruns the app-selection handler.
' SetSearchFilter builds a filter from the search text, size controls and tab name, and the size
' switch, size box and less/more toggle all feed it. The selection handler enables each button
' from the selected apps and stores the selection per tab in _appsByGroup, and
' EnsureTopItemVisible later restores it. Comment edits, the hidden-component and Windows-update
' switches, and the upgrade prompt also live here, sharing _isInitialized as the guard against
' work before setup ends.
Imports System.ComponentModel
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports AlteRix.StartupManager
Imports AlteRix.UI
Imports AlteRix.Models
Imports AlteRix.Data

Namespace AlteRix
Partial Public Class FrmUninstall
    Inherits MetroAppForm

#Region "Upgrade"
    Private Sub ShowUpgradeMessage()
        ' The worker is created and started only the first time this runs, because later calls
        ' find _iconWorker already set. In the background it asks for a discount link and stores
        ' it as the upgrade link only when one comes back non-empty.
        If _iconWorker Is Nothing Then
            _iconWorker = New BackgroundWorker()
            AddHandler _iconWorker.DoWork, Sub(sender As Object, e As DoWorkEventArgs)
                                               Dim discountUrl = PromoServices.PromoChecker.GetUpgradeDiscountLink()
                                               If Not String.IsNullOrEmpty(discountUrl) Then
                                                   SmartySettings.UpgradeLink = discountUrl
                                               End If
                                           End Sub
            _iconWorker.RunWorkerAsync()
        End If


        Dim message = String.Format(String.Format(My.Resources.Your_license_has_expired_You_c, My.Resources.OK))

        ' The dialog's Name is set so this prompt can be told apart from other slide-in dialogs.
        ShowFormInsideSlide(New DialogForm(IconType.Info, message, DialogButtons.OkCancel, True, Nothing) With
            {.Name = "DialogFormUpgrade"}, New Boolean?(False), 700)
    End Sub

#End Region

#Region "Ribbon"

    ''' <summary>
    ''' The trial note label and the order button share this handler, so clicking either opens the
    ''' same support link.
    ''' </summary>
    Private Sub buttonOrderOnline_Click(ByVal sender As Object, ByVal e As EventArgs) Handles labelTrialNote.Click, _
        buttonOrderOnline.Click
        SmartyNet.ExecuteSupportUsLink()
    End Sub

    Private Sub switchSize_ValueChanged(sender As Object, e As EventArgs) Handles switchSize.ValueChanged
        Try
            ' The less/more toggle and the size box appear only while the size switch is on, and
            ' the search is rerun at once so the size limit is added or dropped.
            buttonLessOrMore.Visible = switchSize.Value
            textTabSearchSize.Visible = switchSize.Value
            SearchForApp()
            itemPanelSearch.Refresh()
            ' Turning the switch off sends focus back to the search box. Turning it on with an
            ' empty size box puts "1" in it, so the filter starts with a usable value.
            If (Not textTabSearchSize.Visible) Then
                cmbSearch.Focus()
            ElseIf textTabSearchSize.Text = String.Empty Then
                textTabSearchSize.Text = "1"
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub myRibbonControl_SelectedRibbonTabChanged(ByVal sender As Object,
            ByVal e As EventArgs) Handles topRibbon.SelectedRibbonTabChanged
        ' The ribbon can raise this while the form is still being built, so it does nothing until
        ' initialization has finished.
        If Not _isInitialized Then
            Return
        End If

        ' AndAlso binds tighter than OrElse. The app list comes back when the user leaves the
        ' startup ribbon tab while the startup list is showing, or leaves the history ribbon tab
        ' while the history list is showing.
        If topRibbon.SelectedRibbonTabItem IsNot tabStartup AndAlso startlist.Visible OrElse
           topRibbon.SelectedRibbonTabItem IsNot tabUninstallHistory AndAlso uhistorylist.Visible Then
            superTab.SelectedTab = _installedTab
        End If
        If topRibbon.SelectedRibbonTabItem Is tabTools Then
            SetRegistryRestoreButtonState()
        ElseIf topRibbon.SelectedRibbonTabItem Is tabTrial Then
            ' The order button pulses only on the first visit to the trial tab, because the flag
            ' is set to True right after.
            If Not _isLicenseValid Then
                _isLicenseValid = True
                buttonOrderOnline.Pulse(5)
            End If
        End If
    End Sub


    Private Sub SetRegistryRestoreButtonState()
        ' Restoring the registry is offered only when the backup file exists on disk.
        buttonRestoreRegOnRibbon.Enabled = SmartyFiles.PathExists(SmartySettings.SmartyBackupFileName)
    End Sub

    Private Sub startupList_SelectionChanged(sender As Object, e As EventArgs) Handles startlist.SelectionChanged
        Dim selected = TryCast(startlist.SelectedObject, StartupItem)
        Dim isItemSelected = selected IsNot Nothing
        ' Startup tasks can be run and searched online, but the edit and delete buttons stay
        ' disabled for them.
        buttonStartEdit.Enabled = isItemSelected AndAlso Not selected.IsStartupTask
        buttonStartApp.Enabled = isItemSelected
        buttonStartSearchOnline.Enabled = isItemSelected
        buttonStartDelete.Enabled = isItemSelected AndAlso Not selected.IsStartupTask
    End Sub

    Private Sub buttonStartRefresh_Click(sender As Object, e As EventArgs) Handles buttonStartRefresh.Click
        ReloadStartupList()
        ' The selection handler is called by hand after reloading, so the buttons match whatever
        ' is selected in the reloaded list.
        startupList_SelectionChanged(startlist, New EventArgs)
    End Sub

    Private Sub RemoveSelectedItems()
        ' The selected items are copied with ToList before deleting, so each item's Delete runs
        ' over a fixed snapshot. Only then are the rows removed from the view.
        For Each item In startlist.SelectedObjects.OfType(Of StartupItem)().ToList()
            item.Delete()
        Next
        startlist.RemoveObjects(startlist.SelectedObjects)
    End Sub

#Region "Section Startup"
    Private Sub buttonStartDelete_Click(sender As Object, e As EventArgs) Handles buttonStartDelete.Click
        ' This only shows a Yes/No confirmation named "DialogFormDeleteStartupItems". Nothing is
        ' deleted here.
        ShowFormInsideSlide(New DialogForm(IconType.Exclamation,
                                           My.Resources.Would_you_like_to_delete_this_ + Environment.NewLine +
                                           My.Resources.Note_This_action_will_not_remo, DialogButtons.YesNo, True,
                                           Nothing) _
            With {.Name = "DialogFormDeleteStartupItems"}, False, 700)
    End Sub

    Private Sub buttonStartEdit_Click(sender As Object, e As EventArgs) Handles buttonStartAdd.Click, buttonStartEdit.Click
        ' Add and Edit share this handler. Only the Edit button passes the selected item, so Add
        ' opens an empty editor with Nothing.
        Dim startup As StartupItem = If(DirectCast(sender, ButtonItem) Is buttonStartEdit,
                                        TryCast(startlist.SelectedObject, StartupItem), Nothing)

        ShowFormInsideSlide(New StartupEditing.StartupItemForm(startup), False, 700)
    End Sub

    Private Sub buttonStartApp_Click(sender As Object, e As EventArgs) Handles buttonStartApp.Click
        Try
            Dim startup = TryCast(startlist.SelectedObject, StartupItem)
            If startup Is Nothing Then
                Return
            End If
            ' Any exception from Run is reported to the user as an incorrect path, whatever its
            ' cause.
            startup.Run()
        Catch ex As Exception
            MessageBox.Show(Me, My.Resources.This_path_is_not_correct, My.Resources.ErrorText, MessageBoxButtons.OK,
                MessageBoxIcon.Error)
            Return
        End Try
    End Sub

#End Region

#End Region

#Region "Quick search textboxes"

    Private Sub textTabSearchSize_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Only digits and control keys such as Backspace get through, so the size box never
        ' receives letters or signs.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub textTabSearchSize_TextChanged(sender As Object, e As EventArgs) Handles textTabSearchSize.ValueChanged
        Try
            ' Size edits are ignored while the size switch is off.
            If Not switchSize.Value Then
                Return
            End If
            ' Stopping and restarting the timer resets its countdown, so a burst of keystrokes
            ' leads to one search after typing pauses, not one search per key.
            tmrSearch.Stop()
            tmrSearch.Start()
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Resets the detail area to its no-selection state: repair and change buttons hidden, command
    ''' box empty and disabled, default logo, and the panel title set to the last search text
    ''' followed by the not-available message.
    ''' </summary>
    Private Sub ClearSelection()
        buttonRepair.Visible = False
        buttonChange.Visible = False
        ulist.DeselectAll()
        ulist.SelectedObject = Nothing
        lblCommand.Text = _lastAppPath
        txtCommand.Text = String.Empty
        txtCommand.Enabled = False
        lblWebLink.Text = String.Empty
        labelAppName.Text = String.Empty
        lblWebLink.Hide()
        textComments.Hide()
        itemPanelSelectedApps.Hide()
        ExpandablePanel.TitleText = _lastSearchText & ": " & SmartyLang.NaMessage
        picLogo.Image = imgBig.Images(0)
    End Sub

    Private Sub AddToSelectedTabItems(tabName As String, apps As List(Of SmartyApp))
        Try
            If String.IsNullOrEmpty(tabName) Then
                Return
            End If
            ' A missing key yields a default pair whose Key is Nothing. IsNullOrEmpty therefore
            ' separates an existing entry, which is overwritten, from a new one, which is added.
            If Not String.IsNullOrEmpty(_appsByGroup.SingleOrDefault(Function(kvp) kvp.Key = tabName).Key) Then
                _appsByGroup(tabName) = apps
            Else
                _appsByGroup.Add(tabName, apps)
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    Private Function GetSelectedAppsInTab(tabName As String) As List(Of SmartyApp)
        Try
            ' Returns the list stored for the tab. If no entry exists or the lookup throws, a new
            ' empty list comes back, so callers can read Count without a null check.
            Dim appsInTab = _appsByGroup.SingleOrDefault(Function(kvp) kvp.Key = tabName)
            If Not String.IsNullOrEmpty(appsInTab.Key) Then
                Return appsInTab.Value
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return New List(Of SmartyApp)
    End Function

    Private Sub superTab_SelectedTabChanged(sender As Object, e As SuperTabStripSelectedTabChangedEventArgs) _
                                        Handles superTab.SelectedTabChanged
        Try
            If Not _isInitialized Then
                Return
            End If

            ' The analysis tab hosts the startup list. Its columns are built only the first time
            ' it is shown, while AllColumns is still empty.
            Dim isStartupSelected = superTab.SelectedTab Is _analysisTab
            If isStartupSelected AndAlso startlist.AllColumns.Count = 0 Then
                StartupHelpers.StartupService.InitStartupList(startlist, AddressOf GetStartupAppImage)
            End If
            ' The history tab is recognised by its exact name "TABGRPhistory", and the history
            ' ribbon tab is shown only while it is selected.
            Dim isUninstallHistorySelected = superTab.SelectedTab.Name.Equals("TABGRPhistory")
            uhistorylist.Visible = isUninstallHistorySelected
            tabUninstallHistory.Visible = isUninstallHistorySelected

            ulist.Visible = Not isStartupSelected And Not isUninstallHistorySelected
            startlist.Visible = isStartupSelected
            ' For any app tab, the search, filter and selection are reset so the new tab starts
            ' unfiltered apart from its own tab filter.
            If Not isStartupSelected And Not isUninstallHistorySelected Then
                ClearSearch()
                SetSearchFilter()
                ClearSelection()
            End If

            If isStartupSelected Then
                topRibbon.SelectedRibbonTabItem = tabStartup
                startlist.Focus()
                ReloadStartupList()
            ElseIf isUninstallHistorySelected Then
                topRibbon.SelectedRibbonTabItem = tabUninstallHistory
                ' The history list is reloaded on the first visit, or whenever its row count no
                ' longer matches the repository. Otherwise only a leftover filter is cleared.
                If Not _isExpanded OrElse uhistorylist.Objects.OfType(Of UninstallHistoryEntry)().Count <> UninstallHistoryRepository.History.Count Then
                    _isExpanded = True
                    ' A wait cursor is shown only when the repository still has to load. DoEvents
                    ' lets the cursor change paint before SetObjects blocks.
                    If Not UninstallHistoryRepository.IsInitialized Then
                        Cursor = Cursors.WaitCursor
                        Application.DoEvents()
                    End If
                    uhistorylist.SetObjects(UninstallHistoryRepository.History)
                    Cursor = Cursors.Default
                    ' Once history has loaded, columns are set to fill free space, rebuilt, and
                    ' then set back to fixed widths. This resizes them to fit the new rows.
                    If _isHistoryLoaded Then
                        SetColumnsAutosize(uhistorylist, True)
                        uhistorylist.RebuildColumns()
                        SetColumnsAutosize(uhistorylist, False)
                    End If
                Else
                    If uhistorylist.ModelFilter IsNot Nothing Then
                        uhistorylist.ModelFilter = Nothing
                    End If
                End If

                uhistorylist.Focus()
                SetUninstallHistoryButtonsState()
            ElseIf topRibbon.SelectedRibbonTabItem Is tabStartup OrElse topRibbon.SelectedRibbonTabItem Is tabUninstallHistory Then
                topRibbon.SelectedRibbonTabItem = tabHome
            End If

            tabStartup.Visible = isStartupSelected
            ' On every tab except the analysis tab, the selection remembered for that tab is
            ' restored or the list scrolls to its top.
            If e.NewValue.Name <> _analysisTab.Name Then
                EnsureTopItemVisible(e.NewValue.Name)
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            ' The finally block reruns the selection handler even after an error, so the buttons
            ' always match the list that ends up visible.
            If _isInitialized Then
                ulist_SelectionChanged(ulist, EventArgs.Empty)
            End If
        End Try
    End Sub

    Private Sub EnsureTopItemVisible(tabName As String)
        ' If this tab has a remembered selection, it is reselected and scrolled into view. If not,
        ' the first item of the first group is scrolled into view and nothing is selected.
        Dim topItems = GetSelectedAppsInTab(tabName)
        If topItems.Count > 0 Then
            ulist.SelectObjects(topItems)
            ulist.EnsureModelVisible(topItems.First())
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

#Region "Searching"

    Private Sub SetSearchFilter()
        Dim searchText As String = cmbSearch.Text

        ' The history and startup lists each get their own text filter. Empty text removes a
        ' filter that is already set. When no filter is set and the text is empty, the code goes
        ' on to install a filter built from the empty text.
        If uhistorylist.Visible Or startlist.Visible Then
            Dim list As ObjectListView = If(uhistorylist.Visible, uhistorylist, startlist)
            If String.IsNullOrEmpty(searchText) AndAlso list.ModelFilter IsNot Nothing Then
                list.ModelFilter = Nothing
                Return
            End If

            If list Is uhistorylist Then
                list.ModelFilter = New ListViewUninstallEntrySearchFilter(searchText)
            Else
                list.ModelFilter = New ListViewStartupItemSearchFilter(searchText)
            End If
        Else
            ' buttonLessOrMore.Checked means "less than", which matches the label set in its
            ' CheckedChanged handler.
            Dim useSizeFilter As Boolean = buttonLessOrMore.Checked
            Dim minSizeMegabytes As Long? = Nothing
            Dim userTypedSize As Long = textTabSearchSize.Value
            ' The size limit applies only when the switch is on and the typed value is above zero.
            ' It is the typed value times 1048576 (1024 × 1024), so typing 5 gives 5242880.
            Dim switchSizeIsOn = userTypedSize > 0 AndAlso switchSize.Value
            If switchSizeIsOn Then
                minSizeMegabytes = userTypedSize * 1048576
            End If
            ' Each tab kind is found by a case-insensitive prefix of the selected tab's name.
            ' Every app tab starts with "TABGRP", so isGroupTab is true for the built-in tabs as
            ' well.
            Dim isSnapshotsTab As Boolean = _
                    superTab.SelectedTab.Name.StartsWith("TABGRPsnapshots", StringComparison.InvariantCultureIgnoreCase)
            Dim isBrokenTab As Boolean = _
                    superTab.SelectedTab.Name.StartsWith("TABGRPbroken", StringComparison.InvariantCultureIgnoreCase)
            Dim isRecentTab As Boolean = _
                    superTab.SelectedTab.Name.StartsWith("TABGRPrecent", StringComparison.InvariantCultureIgnoreCase)
            Dim isNewTab As Boolean = _
                    superTab.SelectedTab.Name.StartsWith("TABGRPnew", StringComparison.InvariantCultureIgnoreCase)
            Dim isRareAppsTab As Boolean = _
                    superTab.SelectedTab.Name.StartsWith("TABGRPrare", StringComparison.InvariantCultureIgnoreCase)
            Dim isInstalledTab As Boolean = _
                    superTab.SelectedTab.Name.StartsWith("TABGRPInstalled", StringComparison.InvariantCultureIgnoreCase)
            Dim isGroupTab As Boolean = _
                    superTab.SelectedTab.Name.StartsWith("TABGRP", StringComparison.InvariantCultureIgnoreCase)


            ' The recent tab always sorts by installed date, newest first. Every other tab
            ' restores the saved sort column and order. Single needs exactly one column whose
            ' aspect is "InstalledDate".
            If Not isRecentTab Then
                ulist.PrimarySortColumn = _listSortState.Column
                ulist.PrimarySortOrder = _listSortState.Order
            Else
                ulist.PrimarySortColumn = ulist.AllColumns.[Single](Function(c) c.AspectName = "InstalledDate")
                ulist.PrimarySortOrder = SortOrder.Descending
                ulist.SecondarySortOrder = SortOrder.Descending
            End If

            ' A full filter is built whenever a group tab is selected, the size limit is active,
            ' or search text exists. Otherwise the default filter is used.
            If isGroupTab OrElse switchSizeIsOn OrElse Not String.IsNullOrEmpty(searchText) Then
                ulist.ModelFilter = New SmartyEmptyFilter
                ' The group argument is empty for the built-in tabs. For any other tab it is the
                ' tab name with "TABGRP" removed, so a tab named "TABGRPGames" filters on "Games".
                ulist.ModelFilter = New ListViewAppSearchFilter(searchText, NoWinUpdates, NoHiddenApps, minSizeMegabytes, useSizeFilter,
                    isSnapshotsTab, _
                                                                If(isInstalledTab OrElse isSnapshotsTab OrElse isBrokenTab OrElse isRecentTab OrElse isRareAppsTab, _
                                                                    String.Empty, _
                                                                    superTab.SelectedTab.Name.Replace("TABGRP", String.Empty)), _
                                                                isBrokenTab, _
                                                                isRecentTab,
                                                                isRareAppsTab, _
                                                                isNewTab _
                                                                )
            Else
                SetDefaultFilter(True)
            End If
        End If
    End Sub

    Private Sub buttonClearSearch_VisibleChanged(sender As Object, e As EventArgs)
        itemPanelSearch.Refresh()
    End Sub

#End Region

    Private Sub ShowIncompleteButtonNotification(countIncomplete As Integer)
        ' Can be called from a background thread. It then re-posts itself to the UI thread with
        ' BeginInvoke and returns, so the button is only touched on the UI thread.
        If Me.InvokeRequired Then
            Me.BeginInvoke(New VoidCallback(Sub() Me.ShowIncompleteButtonNotification(countIncomplete)))
            Return
        End If

        ' The incomplete button shows only for a positive count, and the count appears as its
        ' notification mark.
        btnIncomplete.Visible = countIncomplete > 0
        btnIncomplete.NotificationMarkText = countIncomplete.ToString()
    End Sub


    Private Sub btnIncomplete_VisibleChanged(sender As Object, e As EventArgs) Handles btnIncomplete.VisibleChanged, _
        buttonRepair.VisibleChanged, _
                                                         buttonChange.VisibleChanged, _
                                                         btnSnapshotUninstall.VisibleChanged

        ' Showing or hiding any of these ribbon buttons changes the width of the ribbon bar, so
        ' the layout is recalculated.
        RibbonUninstall.RecalcLayout()
        ribbonGeneral.PerformLayout()
    End Sub

    Private Sub buttonStartSearchOnline_Click(sender As Object, e As EventArgs) Handles buttonStartSearchOnline.Click
        Dim startup = TryCast(startlist.SelectedObject, StartupItem)
        If startup Is Nothing Then
            Return
        End If

        ' The online search uses the startup item's description as its query.
        SmartyNet.SearchOnline(startup.Description)
    End Sub

#Region "Header and logo pictures"


    Private Sub buttonLessOrMore_CheckedChanged(sender As Object, e As EventArgs) Handles buttonLessOrMore.CheckedChanged
        ' Checked shows the "less than" label and unchecked shows "more than". The search is rerun
        ' so the size comparison flips at once.
        buttonLessOrMore.Text =
            If(buttonLessOrMore.Checked,
               String.Format(" {0}", My.Resources.less_than),
               String.Format(" {0}", My.Resources.more_than))
        itemPanelSearch.Refresh()
        SearchForApp()
    End Sub

    Private Sub SelectHomeTab()
        If superTab.SelectedTab IsNot _installedTab Then
            ' Setting the tab raises SelectedTabChanged, whose handler resets the search and the
            ' selection.
            superTab.SelectedTab = _installedTab
        End If
    End Sub

    Private Sub switchHiddenComponents_ValueChanged(sender As Object, e As EventArgs) _
        Handles switchHiddenComponents.ValueChanged, switchWinUpdates.ValueChanged
        Try
            If Not _isInitialized Then
                Return
            End If
            ClearSelection()
            ' Both switches share this handler. The stored settings are the inverse of the switch,
            ' so a switch that is on (show these items) saves NoHiddenApps or NoWinUpdates as
            ' False.
            Dim switchButton As SwitchButtonItem = DirectCast(sender, SwitchButtonItem)
            If switchButton Is switchHiddenComponents Then
                NoHiddenApps = Not switchHiddenComponents.Value
                SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "NoHiddenApps", NoHiddenApps)
            Else
                NoWinUpdates = Not switchWinUpdates.Value
                SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "NoWinUpdates", NoWinUpdates)
            End If

            SelectHomeTab()
            ' Clicking the clear-search button when it is visible resets the search. Otherwise
            ' only the default filter is reapplied.
            If buttonClearSearch.Visible Then
                buttonClearSearch.PerformClick()
            Else
                SetDefaultFilter(False)
            End If
            ' Turning a switch off only hides items, so nothing needs reloading.
            If Not switchButton.Value Then
                Return
            End If

            ' Turning hidden components on needs a full refresh when the repository already holds
            ' hidden system apps. Every other case only recounts.
            If switchButton Is switchHiddenComponents AndAlso _
                ApplicationsRepository.AllApps.OfType(Of SystemHiddenSmartyApp)().Any() Then
                PerformFullRefresh()
            Else
                UpdateCounters()
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region
    Private Sub textComments_Leave(sender As Object, e As EventArgs) Handles textComments.Leave
        ' The comment text is saved under the selected app's key when the box loses focus.
        ' _isSorting, raised on each key press in the box, is cleared after the save.
        If SelectedApp Is Nothing Then
            Return
        End If
        CommentsRepository.SaveComment(SelectedApp.Key, textComments.Text)
        _isSorting = False
    End Sub

    Private Sub textComments_KeyDown(sender As Object, e As KeyEventArgs) Handles textComments.KeyDown
        _isSorting = True
    End Sub

    Private Sub textComments_KeyPress(sender As Object, e As KeyPressEventArgs) Handles textComments.KeyPress
        ' The pipe character is never accepted into comments.
        If e.KeyChar = "|" Then
            e.Handled = True
        End If
    End Sub

    Private Sub ExpandablePanel_ExpandedChanging(sender As Object, e As ExpandedChangeEventArgs) _
                                             Handles ExpandablePanel.ExpandedChanging
        ' Comments are saved before the details panel expands or collapses.
        CheckSaveComments()
    End Sub

#Region "Selected apps"

#Region "Section LIST"
    Private Sub ShowSelectedApps()
        Try
            itemPanelSelectedApps.Items.Clear()
            For Each app In SelectedApps
                Dim displayName = app.Name
                ' Each tile label is kept at 20 characters. A 25-character name becomes its first
                ' 17 characters plus "...", and shorter names are padded on both sides to 20.
                If displayName.Length > 20 Then
                    displayName = displayName.Substring(0, 17) + "..."
                Else
                    displayName = SmartyUtils.PadBoth(displayName, 20)
                End If
                Dim item As New LabelItem(app.Key, displayName)
                ' Apps without a 32-pixel icon show the first large default image.
                item.Image = If(app.Icon32 Is Nothing, imgBig.Images(0), app.Icon32)
                item.ImagePosition = eImagePosition.Top
                item.WordWrap = True
                item.BeginGroup = True
                item.PaddingTop = 8
                itemPanelSelectedApps.Items.Add(item)
            Next
            itemPanelSelectedApps.Refresh()
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ulist_SelectionChanged(sender As Object, e As EventArgs) Handles ulist.SelectionChanged
        Try
            ' The details panel shows only when the app list is visible and something is selected.
            ExpandablePanel.Visible = ulist.Visible AndAlso ulist.SelectedObjects.Count > 0

            ShowSelectedApps()

            picLogo.Image = imgBig.Images(0)
            SetBottomBarText()

            If superTab.SelectedTab IsNot Nothing Then
                ' The current selection is stored under the tab's name, even when it is empty, so
                ' EnsureTopItemVisible can restore it on the next visit.
                AddToSelectedTabItems(superTab.SelectedTab.Name,
                    ulist.SelectedObjects.OfType(Of SmartyApp)().ToList())
            End If


            ' With nothing selected, the app is deselected and no button is evaluated.
            If ulist.SelectedObjects.Count = 0 Then
                DeselectApp()
                Return
            End If

            SetButtonsAccess(True)
            Dim hasConcreteApp = SelectedApp IsNot Nothing
            Dim hasMultipleSelectedApp = SelectedApps.Count() > 1

            btnChangeAppIcon.Enabled = If(hasMultipleSelectedApp, False, hasConcreteApp)
            ' Moving an app needs a single selection that is not a system component, Windows
            ' update, modern app or ClickOnce app, and that has an install location.
            buttonMove.Enabled =
                Not hasMultipleSelectedApp AndAlso hasConcreteApp AndAlso Not SelectedApp.IsSystemComponent AndAlso
                Not SelectedApp.IsWindowsUpdate AndAlso
                Not SelectedApp.IsModernApp AndAlso
                Not SelectedApp.IsClickOnceApp AndAlso
                Not String.IsNullOrEmpty(SelectedApp.InstallLocation)
            buttonMoveCm.Enabled = buttonMove.Enabled
            buttonRepair.Visible = Not hasMultipleSelectedApp AndAlso hasConcreteApp AndAlso SelectedApp.CanBeRepaired
            buttonChange.Visible = Not hasMultipleSelectedApp AndAlso hasConcreteApp AndAlso SelectedApp.CanBeModified
            ' Snapshot uninstall needs a single app whose snapshot file still exists on disk.
            btnSnapshotUninstall.Enabled =
                hasConcreteApp AndAlso Not hasMultipleSelectedApp AndAlso SelectedApp.HasSnapshot AndAlso
                SmartyFiles.PathExists(SelectedApp.PathToSnapshot)

            itemPanelSelectedApps.Visible = hasMultipleSelectedApp
            ' LastSelectedApp, the logo and the uninstall buttons are updated only for a single
            ' selection. With several apps selected they keep their previous state.
            If hasConcreteApp AndAlso Not hasMultipleSelectedApp Then
                LastSelectedApp = SelectedApp

                If SelectedApp.Icon32 IsNot Nothing Then
                    picLogo.Image = ImageTools.TryCloneImage(SelectedApp.Icon32)
                End If

                btnUninstall.Enabled = Not SelectedApp.IsBroken _
                                       AndAlso Not String.IsNullOrEmpty(SelectedApp.UninstallCommand)
                btnCUninstall.Enabled = btnUninstall.Enabled
            End If
            btnDelEntry.Enabled = hasConcreteApp AndAlso Not hasMultipleSelectedApp AndAlso
                                  Not SelectedApp.IsModernApp
            btnSearchOnline.Enabled = hasConcreteApp AndAlso Not hasMultipleSelectedApp
            btnCSearchOnline.Enabled = hasConcreteApp AndAlso Not hasMultipleSelectedApp
            btnAdvancedDetails.Enabled = hasConcreteApp AndAlso Not hasMultipleSelectedApp
            btnCAdvancedDetails.Enabled = hasConcreteApp AndAlso Not hasMultipleSelectedApp
            btnCQuickInstallLocation.Enabled = hasConcreteApp AndAlso Not hasMultipleSelectedApp
            If btnCQuickInstallLocation.Enabled Then
                ' A missing or nonexistent install location turns the button into a "select valid
                ' path" prompt. It stays enabled except for Windows updates and modern apps, so
                ' the user can choose a path.
                If String.IsNullOrEmpty(SelectedApp.InstallLocation) OrElse
                   Not SmartyFiles.PathExists(SelectedApp.InstallLocation) Then
                    btnCQuickInstallLocation.Image = DisplayHelpers.DpiScaler.GetImage("broken",
                        UiImageSize.Smaller_20)
                    btnCQuickInstallLocation.Text = My.Resources.Select_valid_path
                    btnCQuickInstallLocation.Enabled = Not SelectedApp.IsWindowsUpdate AndAlso Not SelectedApp.IsModernApp
                Else
                    btnCQuickInstallLocation.Image = DisplayHelpers.DpiScaler.GetImage("analyze_folder",
                        UiImageSize.Smaller_20)
                    btnCQuickInstallLocation.Text = My.Resources.Install_Location
                End If
            End If
            btnCQuickWeb.Enabled = hasConcreteApp AndAlso Not hasMultipleSelectedApp AndAlso
                                   Not String.IsNullOrEmpty(SelectedApp.WebInformationLink)
            ' The support button uses WebHelpLink, falls back to WebUpdatesLink, and is enabled
            ' when either one is set.
            btnCQuickSupport.Enabled = hasConcreteApp AndAlso Not hasMultipleSelectedApp AndAlso
                                       Not String.IsNullOrEmpty(
                                           If(String.IsNullOrEmpty(SelectedApp.WebHelpLink), SelectedApp.WebUpdatesLink,
                                              SelectedApp.WebHelpLink))

            ' For several apps, the result is whether any of them is a Windows update or system
            ' component. For one app, it is True only if that app is one. It is False when there
            ' is no concrete app.
            Dim hasSystemApp = If((Not hasConcreteApp OrElse hasMultipleSelectedApp) OrElse
                                  Not SelectedApp.IsWindowsUpdate AndAlso
                                  Not SelectedApp.IsSystemComponent,
                                  If(hasMultipleSelectedApp,
                                     SelectedApps.Any(Function(app) app.IsWindowsUpdate OrElse app.IsSystemComponent),
                                     False),
                                  True)

            Dim hasSystemAppOrModern = SelectedApps _
                                        .Any(Function(app) app.IsWindowsUpdate OrElse app.IsSystemComponent _
                                             OrElse app.IsModernApp)

            ' Force uninstall is also blocked when any selected app is a modern app. Grouping and
            ' the custom command button are blocked only for system apps.
            btnForceUninstall.Enabled = Not hasSystemApp AndAlso Not hasSystemAppOrModern
            btnForceUninstallUnatt.Enabled = Not hasSystemApp AndAlso Not hasSystemAppOrModern
            btnGroups.Enabled = Not hasSystemApp
            btnCForceUninstall.Enabled = Not hasSystemApp AndAlso Not hasSystemAppOrModern
            btnCMoveToGroup.Enabled = btnGroups.Enabled

            txtCommand.ButtonCustom.Enabled = Not hasSystemApp
        Catch exp As Exception
            ErrorHandling.ErrorLog.Handle(exp, Nothing, True, Nothing)
        End Try

    End Sub

    Private Sub itemPanelSelectedApps_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles itemPanelSelectedApps.Click
        ulist.Focus()
    End Sub

#End Region
#End Region

    Private Sub btnSnapshotUninstall_EnabledChanged(sender As Object, e As EventArgs) _
        Handles btnSnapshotUninstall.EnabledChanged
        ' The context-menu snapshot button always mirrors the ribbon button's enabled state.
        btnCSnapshotUninstall.Enabled = btnSnapshotUninstall.Enabled
    End Sub

    Private Sub SetColumnsAutosize(list As ObjectListView, isEnabled As Boolean)
        Try
            For Each column In list.AllColumns
                ' When enabled, every column stretches to fill spare width before AutoSizeColumns
                ' runs. When disabled, the columns are sized to their content only.
                column.FillsFreeSpace = isEnabled
            Next
            list.AutoSizeColumns()
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
End Class
End Namespace
