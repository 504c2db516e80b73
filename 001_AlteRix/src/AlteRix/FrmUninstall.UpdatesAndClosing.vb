' Handles the form's UI-language switch, the background update check, what is saved and shown when
' the form closes, the bottom-bar summary of the selected apps, and the menu and list fonts. A
' language change sets the thread UI culture first, so that every later My.Resources lookup
' (column titles, group names, toasts) returns text in the new language. An update check runs on
' _refreshWorker: CheckForUpdate disables the update controls, UpdateWorkerDoWork fetches the
' update info and stores the automatic flag in _isRefreshing, and UpdateWorkerDoWorkCompleted uses
' both to choose a silent result, a toast, or the updater form. SetBottomBarText rebuilds
' ExpandablePanel from the current selection of ulist, and it runs again when the panel is
' expanded or collapsed, because each state lays the details out differently.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Management
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports Microsoft.Win32
Imports Sentry
Imports SmartyApp
Imports SmartyLang
Imports AlteRix.SmartySettings
Imports AlteRix.Junction
Imports AlteRix.Tools
Imports AppCore
Imports ErrorHandling
Imports Notifications
Imports DisplayHelpers
Imports UninstallerUi

Namespace AlteRix
Partial Public Class FrmUninstall
    Inherits MetroAppForm

#Region "EventHandlers"

    ''' <summary>
    ''' Applies a newly chosen UI language to everything already on screen. The steps run in order:
    ''' culture, saved setting, column titles, group names, counters and fonts. Any exception stops
    ''' the remaining steps, and Finally always restores the default cursor.
    ''' </summary>
    Private Sub comboLanguage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboLanguage.SelectedIndexChanged
        Try
            ' While the form is still being set up, filling the combo raises this event, so those
            ' changes are ignored.
            If Not _isInitialized Then
                Return
            End If

            ' The item's Tag holds a culture name, so a Tag that is not a valid culture throws
            ' here and is logged by the Catch.
            Dim ci = CultureInfo.GetCultureInfo(CType(comboLanguage.SelectedItem, ComboBoxItem).Tag.ToString())

            ' Choosing the language already in use does nothing, which avoids a full relabel.
            If ci.Equals(ShellHelper.CurrentUiCulture) Then Return

            'Set current and new thread UI culture
            System.Threading.Thread.CurrentThread.CurrentUICulture = ci
            ' The new language is persisted only after the thread culture has been set.
            SaveUiLanguage(ci)

            ShellHelper.AddUninstallCommandToContextMenu(True)

            'Change the phrases and sentences
            ShellHelper.CurrentUiCulture = ci

            'Change the column headers of the Uninstall History list
            SetUninstallHistoryListColumnTitles()

            'Change the group names in Appearance menu
            startlist.AllColumns.Clear()

            ' Each group takes its localized title and name by id. A group whose localized Name is
            ' empty keeps its old captions everywhere.
            For Each group In SmartyGroups.Groups
                Dim localizedGroupName = SmartyGroups.GetGroupTitleById(group.Id)

                If Not String.IsNullOrEmpty(localizedGroupName.Name) Then
                    group.Title = localizedGroupName.Title
                    group.Name = localizedGroupName.Name

                    ' The tab, the group submenu item and the move-to-group item are each matched
                    ' to the group id, ignoring case. SingleOrDefault throws if two of them share
                    ' an id, and the outer Catch then ends the whole language change.
                    Dim groupTab = superTab.Tabs.OfType(Of SuperTabItem)().SingleOrDefault(Function(t) String.Equals(t.GlobalName, group.Id, StringComparison.InvariantCultureIgnoreCase))
                    If groupTab IsNot Nothing Then
                        groupTab.Text = group.Name
                    End If
                    Dim groupSubmenu = btnGroups.SubItems.OfType(Of ButtonItem)().SingleOrDefault(Function(t) t.Tag IsNot Nothing AndAlso CType(t.Tag, String).Equals(group.Id, StringComparison.InvariantCultureIgnoreCase))
                    If groupSubmenu IsNot Nothing Then
                        groupSubmenu.Text = group.Name
                    End If
                    Dim groupSubmenuRibbon = btnCMoveToGroup.SubItems.OfType(Of ButtonItem)().SingleOrDefault(Function(t) t.Tag IsNot Nothing AndAlso CType(t.Tag, String).Equals(group.Id, StringComparison.InvariantCultureIgnoreCase))
                    If groupSubmenuRibbon IsNot Nothing Then
                        groupSubmenuRibbon.Text = group.Name
                    End If
                End If
            Next

            ' Runs after the group captions are updated so that it sees the renamed groups.
            CheckIfAllGroupsAreVisible()

            ' Runs after the relabelling to apply the newly saved language setting.
            LoadUiLanguage()

            'Change "x days ago..." to other ui language
            ShowDays(False, False, Nothing)
            ' Counters and the default filter are rebuilt so their text is produced under the new
            ' culture.
            UpdateCounters()
            SetDefaultFilter(True)

            ' After a language change the view always returns to the installed-apps tab.
            superTab.SelectedTab = _installedTab

            'Fix ribbon layout after language change
            ribbonSettings.PerformLayout()
            ' Captions change width between languages, so both ribbons are laid out again and the
            ' top ribbon repaints.
            ribbonGeneral.PerformLayout()
            topRibbon.Refresh()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#Region "Context Menu Coding"

    ''' <summary>
    ''' Renames the uninstall-history columns to the current UI language. Columns are found by
    ''' AspectName, ignoring case. A column missing from AllColumns is simply skipped, and two
    ''' columns with the same AspectName make SingleOrDefault throw, which is logged.
    ''' </summary>
    Private Sub SetUninstallHistoryListColumnTitles()
        Try
            ' My.Resources strings follow the thread's CurrentUICulture, so this method must run
            ' after that culture is set.
            Dim nameColumn = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("Name", StringComparison.InvariantCultureIgnoreCase))
            If nameColumn IsNot Nothing Then
                nameColumn.Text = My.Resources.Resources.Name
            End If

            Dim dateColumn = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("UninstallDate", StringComparison.InvariantCultureIgnoreCase))
            If dateColumn IsNot Nothing Then
                dateColumn.Text = My.Resources.Resources.UninstallDate
            End If

            Dim publisherColumn = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("Publisher", StringComparison.InvariantCultureIgnoreCase))
            If publisherColumn IsNot Nothing Then
                publisherColumn.Text = My.Resources.Resources.Publisher
            End If

            Dim webColumn = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("WebInformationLink", StringComparison.InvariantCultureIgnoreCase))
            If webColumn IsNot Nothing Then
                webColumn.Text = My.Resources.Resources.Web_site
            End If

            Dim versionColumn = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("Version", StringComparison.InvariantCultureIgnoreCase))
            If versionColumn IsNot Nothing Then
                versionColumn.Text = My.Resources.Resources.Version
            End If

            Dim installedDateColumn = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("InstalledDate", StringComparison.InvariantCultureIgnoreCase))
            If installedDateColumn IsNot Nothing Then
                installedDateColumn.Text = My.Resources.Resources.Installed
            End If

            Dim installLocationColumn = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("InstallLocation", StringComparison.InvariantCultureIgnoreCase))
            If installLocationColumn IsNot Nothing Then
                installLocationColumn.Text = My.Resources.Resources.Install_Location
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Starts an update check in the background. isAutomaticCheck travels as the worker argument
    ''' and decides later whether a "no update" result is shown to the user.
    ''' </summary>
    Private Sub CheckForUpdate(Optional isAutomaticCheck As Boolean = False)
        ' A missing or busy worker makes the call a silent no-op. This guard is what stops
        ' RunWorkerAsync from throwing when a check is already running.
        If _refreshWorker Is Nothing OrElse _refreshWorker.IsBusy Then Return

        ' These three controls stay disabled until the completed handler runs resetButtons.
        buttonVersion.Enabled = False
        buttonCheckUpdate.Enabled = False
        switchCheckUpdates.Enabled = False
        _refreshWorker.RunWorkerAsync(isAutomaticCheck)
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. A Nothing result counts as "no update" in the completed handler.
    ''' </summary>
    Private Sub UpdateWorkerDoWork(sender As Object, e As DoWorkEventArgs)
        Dim update As UpdateInfo = Updater.CheckForUpdate()
        e.Result = update
        ' The automatic flag is copied into form state here, so the completed handler reads it
        ' from _isRefreshing rather than from e.
        _isRefreshing = CBool(e.Argument)
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after the check finishes. If DoWork threw, reading e.Result throws as
    ''' well, and that exception is logged by the Catch.
    ''' </summary>
    Private Sub UpdateWorkerDoWorkCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        Try
            ' Restores the chosen language on this thread so the toast and button texts below are
            ' localized.
            System.Threading.Thread.CurrentThread.CurrentUICulture = ShellHelper.CurrentUiCulture
            Dim resetButtons As Action = Sub()
                                             buttonVersion.Enabled = True
                                             buttonCheckUpdate.Enabled = True
                                             switchCheckUpdates.Enabled = True
                                         End Sub

            ' A result of Nothing or one with IsNewer = False both count as no update.
            Dim noUpdates = e.Result Is Nothing
            Dim update As UpdateInfo = Nothing

            If Not noUpdates Then
                update = CType(e.Result, UpdateInfo)
                noUpdates = Not update.IsNewer
            End If

            If noUpdates Then
                ' An automatic check with no update stays silent; only a manual check shows the
                ' "no updates" toast.
                If Not _isRefreshing Then
                    ToastHelper.ShowInfoToast(ulist, My.Resources.Resources.No_updates_available_Please_ch, eToastPosition.MiddleCenter, eToastGlowColor.None, Nothing, 3000)
                End If

                resetButtons()
                Return
            End If

            ' An automatic check, or one made while another form already fills the slide panel,
            ' does not open the updater. Instead it relabels the version and update buttons and
            ' sets buttonVersion.Tag to True to mark that an update is waiting.
            If _isRefreshing OrElse SlidePanel.IsOpen Then
                ToastHelper.ShowInfoToast(ulist, My.Resources.Resources.New_version_is_available & Environment.NewLine & String.Format(My.Resources.Resources.Click_Check_for_Update_button, My.Resources.Resources.Update), eToastPosition.MiddleCenter, eToastGlowColor.None, Nothing, 3000)
                resetButtons()
                buttonVersion.Text = My.Resources.Resources.New_version_is_available & " " & My.Resources.Resources.Click_here_to_update
                buttonCheckUpdate.Text = My.Resources.Resources.Update
                buttonVersion.Tag = True
                buttonVersion.Refresh()
                Return
            End If

            ' Only a manual check with the slide panel free reaches this line and opens the
            ' updater with the UpdateInfo it found.
            ShowFormInsideSlide(New FormUpdater(update), False, 700)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub buttonCheckUpdate_Click(sender As Object, e As EventArgs) Handles buttonCheckUpdate.Click
        Try
            ' Passes False, so this is treated as a manual check and a "no updates" result is
            ' still reported.
            CheckForUpdate(False)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the form state and optionally shows the thank-you dialog while the form closes. The
    ''' registry watch stops first, and any open analysis or slide form is closed before list and
    ''' form state are saved. Every path through here leaves e.Cancel unchanged, so the close always
    ''' goes ahead.
    ''' </summary>
    Private Sub frmUninstall_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            _registryWatcherService?.StopWatch()

            _hasChanges = True

            ForceCloseOfAnalysisWindow()
            CancelAnalysis()

            CheckSaveComments()

            ' On a tab whose name contains "recent", the list's sort is put back to _listSortState
            ' before saving. This makes the stored state carry that sort instead of the one shown
            ' right now.
            If superTab.SelectedTab IsNot Nothing AndAlso SmartyUtils.ContainsNoCase(superTab.SelectedTab.Name, "recent") Then
                ulist.PrimarySortColumn = _listSortState.Column
                ulist.PrimarySortOrder = _listSortState.Order
            End If

            Call SmartyFormStyles.SaveListViewState(ulist)

            ' The history list's state is saved only while it is expanded.
            If _isExpanded Then
                Call SmartyFormStyles.SaveListViewState(uhistorylist)
            End If

            SmartyFormStyles.SaveFormState(Me)

            ' The thank-you dialog is only for a close the user starts. Closes with another
            ' reason, or in a licensed copy (_isLicensed), skip it, though the state above is still
            ' saved.
            If e.CloseReason = CloseReason.UserClosing AndAlso Not _isLicensed Then
                If topRibbon.SelectedRibbonTabItem IsNot tabTrial Then
                    ' Both settings are keyed by Application.ProductVersion, so a new version
                    ' shows the dialog again. The date setting is read as Unix seconds.
                    Dim releaseDate = GetSetting(SettingScope.Current, $"DoNotShowThankYou_{Application.ProductVersion}_Date")
                    Dim ts As Long
                    Dim doNotShowAgainUntil As DateTimeOffset? = Nothing

                    If Long.TryParse(releaseDate, ts) Then
                        doNotShowAgainUntil = DateTimeOffset.FromUnixTimeSeconds(ts)
                    End If

                    Dim doNotShow = (GetSetting(SettingScope.Current, $"DoNotShowThankYou_{Application.ProductVersion}") = "True")

                    ' The dialog is skipped only when the flag is "True" and the stored time is
                    ' still in the future. With a flag but no date, an unparseable date or an
                    ' expired date, the flag is reset to False and the dialog is shown.
                    If doNotShow AndAlso doNotShowAgainUntil.HasValue AndAlso doNotShowAgainUntil.Value > DateTimeOffset.UtcNow Then
                        Return
                    ElseIf doNotShow Then
                        Call SaveSetting(SettingScope.Current, $"DoNotShowThankYou_{Application.ProductVersion}", False)
                    End If

                    Using ty = New FormThankYou
                        ty.ShowDialog(Me)
                    End Using
                End If
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Closes whatever form is shown in the slide panel. An analysis form is ended through its own
    ''' EndAnalyzeCloseWindow(True); any other form goes through ShellHelper.CloseForm. More than
    ''' one form of a kind makes SingleOrDefault throw, which is logged, and nothing is closed.
    ''' </summary>
    Private Sub ForceCloseOfAnalysisWindow()
        Try
            If Not SlidePanel.IsOpen Then
                Return
            End If

            Dim analyzeWindow = SlidePanel.Controls.OfType(Of AnalyzeForm).SingleOrDefault()

            If analyzeWindow IsNot Nothing Then
                analyzeWindow.EndAnalyzeCloseWindow(True)
            Else
                Dim formOnSlide = SlidePanel.Controls.OfType(Of Form).SingleOrDefault()
                If formOnSlide IsNot Nothing Then
                    ShellHelper.CloseForm(formOnSlide, True)
                End If
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#End Region

#Region "Bottom Bar"

#Region "Event Handlers"

    ''' <summary>
    ''' Calls the comment box's Leave handler directly so that any pending comment for the selected
    ''' app is saved. It does this only while _isSorting is set, a flag that SetBottomBarText
    ''' clears.
    ''' </summary>
    Private Sub CheckSaveComments()
        If SelectedApp IsNot Nothing AndAlso _isSorting Then
            textComments_Leave(textComments, New EventArgs)
        End If
    End Sub

#Region "Exclude List form"

    ''' <summary>
    ''' Opens the exclusion list in the slide panel. showFileExclusions is passed on to
    ''' frmExcludeList unchanged.
    ''' </summary>
    Private Sub ShowExclusions(Optional ByVal showFileExclusions As Boolean = False)
        ShowFormInsideSlide(New frmExcludeList(showFileExclusions), False, 700)
    End Sub

    Private Sub btnExcluded_Click(sender As Object, e As EventArgs) Handles btnExcluded.Click
        Try
            ShowExclusions(False)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#Region "Help"

    Private Sub buttonHelpTopics_Click(sender As Object, e As EventArgs) Handles buttonHelpTopics.Click
        ' Opens the bundled PDF manual when the file exists, and otherwise opens the support web
        ' page.
        If SmartyFiles.PathExists("AlteRix4.pdf") Then
            Call SmartyFiles.RunFile("AlteRix4.pdf")
        Else
            Call SmartyNet.ExecuteLink("http://www.appremover.example/support.html")
        End If
    End Sub

    Private Sub lblWebLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblWebLink.LinkClicked
        ' The label's text is the selected app's WebInformationLink, which SetBottomBarText sets.
        Call SmartyNet.ExecuteLink(lblWebLink.Text)
    End Sub

#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' Rebuilds the bottom bar from ulist's selection. Exactly one app shows its details, several
    ''' apps show a count, and none shows NaMessage. The expanded panel spreads the details across
    ''' its own controls, while the collapsed panel packs them into one line of title markup.
    ''' </summary>
    Private Sub SetBottomBarText()
        _isSorting = False

        ' The comment, name, logo and path controls are shown only when exactly one app is
        ' selected.
        textComments.Visible = ulist.SelectedObjects.Count = 1
        labelAppName.Visible = textComments.Visible
        picLogo.Visible = textComments.Visible
        txtCommand.Visible = textComments.Visible

        textComments.Text = String.Empty
        txtCommand.ButtonCustom.Text = "..."

        labelAppName.Text = String.Empty

        If ulist.SelectedObjects.Count = 1 Then
            textComments.Text = SelectedApp.Comments

            If ExpandablePanel.Expanded Then
                ExpandablePanel.TitleStyle.MarginLeft = DpiScaler.ScaleIntToCurrentDpi(5)
                ExpandablePanel.TitleText = _lastSearchText
                labelAppName.Text = SelectedApp.Name

                ' Long names are cut to 60 characters plus "...", so a 75-character name becomes
                ' 63 characters.
                If labelAppName.Text.Length > 60 Then
                    labelAppName.Text = labelAppName.Text.Substring(0, 60) & "..."
                End If

                ExpandablePanel.TitleStyle.BackgroundImage = Nothing

                Dim movedApp = IsMovedApp(SelectedApp)

                ' A moved app shows both ends, for example "C:\App ➤ D:\App". The arrow form is
                ' used on Windows 7 or later (IsWindows7OrBetter) and "<-->" otherwise.
                txtCommand.Text = If(movedApp, SelectedApp.InstallLocation & If(IsWindows7OrBetter, " ➤ ", " <--> ") & JunctionPoint.GetTarget(SelectedApp.InstallLocation), SelectedApp.InstallLocation)
                lblWebLink.Text = SelectedApp.WebInformationLink
                lblWebLink.Visible = Not String.IsNullOrEmpty(SelectedApp.WebInformationLink)

                ' An empty path or a broken app relabels the path button. The button stays
                ' disabled for Windows updates and modern apps.
                If txtCommand.Text = String.Empty OrElse SelectedApp.IsBroken Then
                    txtCommand.ButtonCustom.Text = My.Resources.Resources.Select_valid_path
                    txtCommand.ButtonCustom.Enabled = Not SelectedApp.IsWindowsUpdate AndAlso Not SelectedApp.IsModernApp
                End If

            Else
                ' A 24-pixel margin leaves room for the icon drawn at the left of the title. The
                ' app's 16-pixel icon is shifted right by 5 scaled pixels, and _appIcon is used
                ' when the app has none.
                ExpandablePanel.TitleStyle.MarginLeft = DpiScaler.ScaleIntToCurrentDpi(24)
                ExpandablePanel.TitleStyle.BackgroundImage = If(SelectedApp.Icon16 Is Nothing, _appIcon, ImageTools.ShiftRight(SelectedApp.Icon16, DpiScaler.ScaleIntToCurrentDpi(5)))
                ExpandablePanel.TitleStyle.BackgroundImagePosition = eBackgroundImagePosition.CenterLeft

                ' The title is markup, so the name, version and comments are HTML-encoded to keep
                ' their text from being read as tags.
                Dim name = Net.WebUtility.HtmlEncode(SelectedApp.Name)
                Dim version = Net.WebUtility.HtmlEncode(SelectedApp.Version)
                Dim formattedSize = SelectedApp.FormattedSize
                Dim webLink As String = String.Empty

                If Not String.IsNullOrEmpty(SelectedApp.WebInformationLink) Then
                    ' The link's visible text is _lastCommand and the URL is used for both href
                    ' and title. Quotes and angle brackets in it are percent-encoded so they cannot
                    ' end the tag.
                    webLink = String.Format(CultureInfo.CurrentCulture, "<a href=""{0}"" title=""{0}"">{1}</a>", SelectedApp.WebInformationLink.Replace("""", "%22").Replace("<", "%3C").Replace(">", "%3E"), _lastCommand)
                End If

                ' The size is left out when it is empty or equals the n_a text. For name "Foo",
                ' size "12 MB" and version "1.0", the bold part reads Foo, three spaces, 12 MB,
                ' three spaces, 1.0.
                Dim title = String.Format(CultureInfo.CurrentUICulture, "<div><b>{0}&nbsp;&nbsp;&nbsp;{1}{2}</b>&nbsp;&nbsp;&nbsp;{3}", name, If(formattedSize <> String.Empty AndAlso formattedSize <> My.Resources.Resources.n_a, $"{formattedSize}&nbsp;&nbsp;&nbsp;", String.Empty), version, webLink)
                ExpandablePanel.TitleText = $"{title}&nbsp;&nbsp;&nbsp;{Net.WebUtility.HtmlEncode(SelectedApp.Comments)}</div>"
            End If
        ElseIf ulist.SelectedObjects.Count > 1 Then

            ' With several apps selected the title shows the count; for example, three selected
            ' apps give "(3)" after _lastGroupName.
            txtCommand.ButtonCustom.Enabled = False

            ExpandablePanel.TitleStyle.BackgroundImage = Nothing
            ExpandablePanel.TitleText = $"{_lastSearchText}: {_lastGroupName} ({ulist.SelectedObjects.Count})"
        Else
            ExpandablePanel.TitleStyle.BackgroundImage = Nothing
            ExpandablePanel.TitleText = $"{_lastSearchText}: {NaMessage}"
        End If

        ' Whenever the selection is not exactly one app, the path box shows NaMessage and the web
        ' link is hidden.
        If ulist.SelectedObjects.Count > 1 OrElse ulist.SelectedObjects.Count = 0 Then
            txtCommand.Text = NaMessage
            lblWebLink.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' An app counts as moved only when all three checks pass: its install location is not empty,
    ''' the "Junctions" setting for its Key is "1", and a junction exists at that location.
    ''' </summary>
    Private Function IsMovedApp(app As SmartyApp) As Boolean
        Return Not String.IsNullOrEmpty(app.InstallLocation) AndAlso GetSetting("Junctions", app.Key) = "1" AndAlso JunctionPoint.Exists(app.InstallLocation)
    End Function

    ''' <summary>
    ''' The expanded and collapsed layouts show different content, so the bar text is rebuilt on
    ''' each toggle once the form is initialized.
    ''' </summary>
    Private Sub ExpandablePanel_ExpandedChanged(sender As Object, e As ExpandedChangeEventArgs) Handles ExpandablePanel.ExpandedChanged
        Try
            If Not _isInitialized Then
                Return
            End If

            SetBottomBarText()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ExpandablePanel_MarkupLinkClick(sender As Object, e As MarkupLinkClickEventArgs) Handles ExpandablePanel.MarkupLinkClick
        ' The href comes from the link markup that SetBottomBarText puts into the collapsed title.
        Call SmartyNet.ExecuteLink(e.HRef)
    End Sub

    Private Sub UninstallList_VisibleChanged(sender As Object, e As EventArgs) Handles ulist.VisibleChanged
        If Not _isInitialized Then
            Return
        End If

        ' The bottom panel is shown only while the app list is visible and has a selection. The
        ' tabs stay enabled if the app list or the history list is visible, or if the analysis tab
        ' is selected.
        ExpandablePanel.Visible = ulist.Visible AndAlso ulist.SelectedObjects.Count > 0
        superTab.Enabled = ulist.Visible OrElse superTab.SelectedTab Is _analysisTab OrElse uhistorylist.Visible
        switchSize.Visible = ulist.Visible
        itemPanelSearch.Refresh()
    End Sub

#End Region

    Private Sub labelStatus_TextChanged(sender As Object, e As EventArgs) Handles labelStatus.TextChanged
        Try
            ' An emptied status text also drops its symbol. The Finally repaints the status bar in
            ' every case.
            If labelStatus.Text = "" Then
                labelStatus.Symbol = Nothing
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            barStatus.Refresh()
        End Try
    End Sub

    Private Sub btnIncomplete_Click(sender As Object, e As EventArgs) Handles btnIncomplete.Click
        Try
            StartIncomplete()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    'When changing appearance at runtime:
    'https://www.devcomponents.com/kb2/?p=540
    Private Sub ApplyMenuFont()
        ' Applies the saved menu font to the ribbon, tabs, status bar and search controls. If no
        ' font is saved, LoadFont returns Nothing and the defaults stay, but the Finally still
        ' matches the control heights.
        Try
            Dim menuFont = SmartyFormStyles.LoadFont("Menu")
            If menuFont Is Nothing Then
                Return
            End If

            topRibbon.Font = menuFont
            ribbonGroup.Font = menuFont
            ContextMenuBar.Font = menuFont
            ' The panel title and the search controls use one point more than the menu font, so a
            ' 9-point menu font gives them 10 points.
            ExpandablePanel.Font = New Drawing.Font(menuFont.Name, menuFont.Size + 1, menuFont.Style, menuFont.Unit, menuFont.GdiCharSet)
            superTab.TabFont = menuFont
            superTab.SelectedTabFont = New Drawing.Font(menuFont.Name, menuFont.Size, menuFont.Style, menuFont.Unit, menuFont.GdiCharSet)
            superTab.Font = menuFont
            barStatus.Font = menuFont
            textTabSearchSize.Font = menuFont
            labelTrialNote.Font = menuFont
            Dim cmbSearchFont = New Drawing.Font(menuFont.Name, menuFont.Size + 1, menuFont.Style, menuFont.Unit, menuFont.GdiCharSet)

            cmbSearch.Font = cmbSearchFont
            switchSize.Font = cmbSearchFont
            buttonLessOrMore.Font = cmbSearchFont
            textTabSearchSize.Font = cmbSearchFont

            barStatus.Refresh()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            ' Runs even after an error so the search-row controls keep the same height as
            ' cmbSearch, whose height follows its font.
            switchSize.Height = cmbSearch.Height
            buttonLessOrMore.Height = cmbSearch.Height
            textTabSearchSize.Height = cmbSearch.Height
            buttonClearSearch.Height = cmbSearch.Height
            buttonClearSearch.SymbolSize = 12
        End Try
    End Sub

    ''' <summary>
    ''' Gives all three lists the saved list font. When no list font is saved, LoadFont returns
    ''' Nothing and the current fonts stay.
    ''' </summary>
    Private Sub ApplyListFont()
        Try
            Dim listFont = SmartyFormStyles.LoadFont("List")
            If listFont Is Nothing Then
                Return
            End If

            ulist.Font = listFont
            startlist.Font = listFont
            uhistorylist.Font = listFont
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnMenuFont_Click(sender As Object, e As EventArgs) Handles btnMenuFont.Click
        Try
            ' The dialog opens on the current ribbon font and is capped at size 11. The chosen
            ' font is saved before ApplyMenuFont reloads it from the settings.
            FontDialog.MaxSize = 11
            FontDialog.Font = topRibbon.Font
            If FontDialog.ShowDialog(Me) = DialogResult.OK Then
                SmartyFormStyles.SaveFont(FontDialog.Font, "Menu")
                ApplyMenuFont()
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub


#End Region


End Class
End Namespace
