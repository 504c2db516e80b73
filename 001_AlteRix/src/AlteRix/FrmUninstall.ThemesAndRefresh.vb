' Handles the uninstall form's visual style, colour tints and theme menu, plus the background
' refresh of app sizes and install dates. LoadStyle applies the saved or default style, then calls
' LoadMetroTints to rebuild the metro theme menu and SetControlColors to copy the resolved colours
' onto panels and lists. The two theme command handlers apply a choice, save it to the
' current-scope settings that LoadStyle reads back, and reapply colours. A refresh starts on a
' BackgroundWorker running RefreshDatesAndSizes and ends in AfterRefreshDatesAndSizes, which
' updates the list, restores the buttons and reselects an app. Shared state includes
' _snapshotWorker, _hasChanges, _colorParameters and _syncLock.
Imports System.Diagnostics.CodeAnalysis
Imports Microsoft.Win32
Imports Microsoft.WindowsAPICodePack.Shell
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.DotNetBar.Metro.ColorTables
Imports DevComponents.DotNetBar.Metro.Rendering
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Rendering
Imports AlteRix.Models
Imports AlteRix.Data
Imports BrightIdeasSoftware
Imports System.ComponentModel
Imports System.Text
Imports System.IO
Imports System.Security.Principal
Imports System.Management
Imports ErrorHandling
Imports ReportExport
Imports Bootstrap
Imports AppCore

Namespace AlteRix
Partial Public Class FrmUninstall
    Inherits MetroAppForm

#Region "changing style and themes"

    Private Sub LoadStyle()
        Try
            Dim style = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "Style")
            Dim tint = SmartyUtils.ToInt(SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "StyleTint"))

            Dim appStyle As eStyle
            Dim customTheme As MetroColorGeneratorParameters? = Nothing
            ' An empty saved style, or one containing "2007", takes the default branch. For a
            ' saved "Office2010Silver", the sub-item "btnOffice2010Silver" is checked if present,
            ' and the name is parsed into eStyle.
            If String.IsNullOrEmpty(style) = False AndAlso style.Contains("2007") = False Then
                Dim demoButtonName = String.Concat("btn", style)
                If buttonChangeStyle.SubItems.Contains(demoButtonName) Then

                    Dim btnDemoStyle As ButtonItem = buttonChangeStyle.SubItems(demoButtonName)
                    btnDemoStyle.Checked = True
                End If

                ' Enum.Parse throws if the stored text is not an eStyle member; the Catch below
                ' logs it, and the remaining steps of this method are skipped.
                appStyle = CType([Enum].Parse(GetType(eStyle), style), eStyle)
                StyleManager.ChangeStyle(appStyle, Color.Empty)

            Else
                ' The default is chosen by OS version and then saved, so the next load takes the
                ' first branch. Only this branch passes a metro theme on to LoadMetroTints.
                If ShellHelper.IsWindows8OrBetter Then
                    appStyle = eStyle.OfficeMobile2014
                    customTheme = MetroColorGeneratorParameters.Default
                    btnOfficeMobile2014.Checked = True
                Else
                    appStyle = eStyle.Office2010Blue
                    btnOffice2010Blue.Checked = True
                End If
                SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "Style", appStyle.ToString())
                StyleManager.ChangeStyle(appStyle, Drawing.Color.Empty)
            End If

            Dim isMetro = StyleManager.IsMetro(appStyle)

            ' The metro theme menu shows only for metro styles and the tint button only for
            ' non-metro ones; VisualStudio2012Light hides both.
            customMetroTheme.Visible = appStyle <> eStyle.VisualStudio2012Light AndAlso isMetro
            buttonStyleCustom.Visible = appStyle <> eStyle.VisualStudio2012Light AndAlso Not isMetro

            ' A tint of 0 is treated as no saved tint; metro styles never take a ColorTint here.
            If isMetro = False AndAlso tint <> 0 Then
                StyleManager.ColorTint = Color.FromArgb(tint)
            End If

            ' customTheme is still Nothing after the first branch, so LoadMetroTints falls back to
            ' the saved "MetroStyleTint" name.
            LoadMetroTints(customTheme)
            SetControlColors()
            SmartyFormStyles.SetTabStyle(superTab)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub SetControlColors()
        ' The VisualStudio2012Light metro theme takes the form's own BackColor; every other case
        ' takes the scheme's panel background.
        If StyleManager.IsMetro(StyleManager.Style) Then
            If StyleManager.MetroColorGeneratorParameters.Equals(MetroColorGeneratorParameters.VisualStudio2012Light) Then
                ExpandablePanel.Style.BackColor1.Color = BackColor
            Else
                ExpandablePanel.Style.BackColor1.ColorSchemePart = eColorSchemePart.PanelBackground
            End If
        Else
            ExpandablePanel.Style.BackColor1.ColorSchemePart = eColorSchemePart.PanelBackground
        End If

        ' The colour is read back after the scheme part is assigned, so the controls below get the
        ' resolved colour rather than the scheme reference.
        Dim bg = ExpandablePanel.Style.BackColor1.Color
        itemPanelSelectedApps.BackgroundStyle.BackColor = bg
        itemPanelSelectedApps.BackgroundStyle.BackColor2 = bg
        itemPanelSearch.BackColor = bg
        txtCommand.BackColor = bg
        textComments.BackColor = bg

        ' Selection colours are stored in SmartyFormStyles and then applied to all three lists, so
        ' every list highlights the same way.
        If StyleManager.IsMetro(StyleManager.Style) Then
            CircularProgress.ProgressColor = StyleManager.MetroColorGeneratorParameters.BaseColor

            SmartyFormStyles.DialogBackColor = MetroRender.GetColorTable().MetroStatusBar.BackgroundStyle.BackColor
            SmartyFormStyles.ListSelectedItemBackColor = StyleManager.MetroColorGeneratorParameters.BaseColor
            SmartyFormStyles.ListSelectedItemForeColor = superTab.BackgroundStyle.TextColor

        Else
            ' Non-metro styles take their dialog and selection colours from the Office2007Renderer
            ' colour table of the global renderer.
            Dim colors = CType(GlobalManager.Renderer, Office2007Renderer).ColorTable
            SmartyFormStyles.DialogBackColor = colors.TabControl.TabBackground.Start
            CircularProgress.ProgressColor = Color.FromArgb(0, 122, 204)

            SmartyFormStyles.ListSelectedItemBackColor = SmartyFormStyles.DialogBackColor
            SmartyFormStyles.ListSelectedItemForeColor = colors.TabControl.Default.Text

        End If

        ulist.SelectedBackColor = SmartyFormStyles.ListSelectedItemBackColor
        ulist.SelectedForeColor = SmartyFormStyles.ListSelectedItemForeColor

        uhistorylist.SelectedBackColor = SmartyFormStyles.ListSelectedItemBackColor
        uhistorylist.SelectedForeColor = SmartyFormStyles.ListSelectedItemForeColor

        startlist.SelectedBackColor = SmartyFormStyles.ListSelectedItemBackColor
        startlist.SelectedForeColor = SmartyFormStyles.ListSelectedItemForeColor

    End Sub

    ''' <summary>
    ''' Every theme button shares the themeChange command and carries its own tint as
    ''' CommandParameter, which is how themeChange_Executed learns the choice. The "themes" option
    ''' group makes the buttons check like radio buttons, and the entry with text "Light Blue"
    ''' starts a new group.
    ''' </summary>
    Private Function GetThemeButtonItem(metroTint As MetroColorGeneratorParameters, buttonText As String, isChecked As Boolean) As ButtonItem
        Dim button = New ButtonItem(metroTint.ThemeName, buttonText)
        button.BeginGroup = buttonText = "Light Blue"
        button.Checked = isChecked
        button.Command = themeChange
        button.CommandParameter = metroTint
        button.OptionGroup = "themes"
        button.AutoCheckOnClick = True

        Return button
    End Function

    Private Sub LoadMetroTints(Optional customTheme As MetroColorGeneratorParameters? = Nothing)
        'Adds all available metro tints from color generator
        'apply color tints
        _colorParameters = (From t In MetroColorGeneratorParameters.GetAllPredefinedThemes Where Not SmartyUtils.ContainsNoCase(t.ThemeName.ToString, "black")).ToArray

        ' The default entry wraps VisualStudio2012Light. It starts checked only when the caller
        ' passed that same theme.
        Dim lightDefaultButton = GetThemeButtonItem(MetroColorGeneratorParameters.VisualStudio2012Light, My.Resources.DefaultText, customTheme.HasValue AndAlso customTheme.Value.Equals(MetroColorGeneratorParameters.VisualStudio2012Light))

        ' Without a passed theme, the saved tint name is looked up, with the localized default
        ' text as fallback.
        If customTheme Is Nothing Then
            Dim tint = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "MetroStyleTint")
            If String.IsNullOrEmpty(tint) Then
                tint = My.Resources.DefaultText
            End If

            If String.IsNullOrEmpty(tint) = False Then
                ' SingleOrDefault on this value type yields the type's default value when no name
                ' matches, so customTheme still has a value and .Value does not throw. Two themes
                ' with the same name would throw, which surfaces in LoadStyle's Catch.
                customTheme = _colorParameters.SingleOrDefault(Function(t) t.ThemeName = tint)
                lightDefaultButton.Checked = customTheme.Value.Equals(MetroColorGeneratorParameters.VisualStudio2012Light)
            Else
                lightDefaultButton.Checked = True
            End If
        End If

        ' Clearing first lets LoadStyle run again without duplicating menu entries.
        customMetroTheme.SubItems.Clear()
        If lightDefaultButton.Checked Then
            StyleManager.MetroColorGeneratorParameters = MetroColorGeneratorParameters.VisualStudio2012Light
        End If
        customMetroTheme.SubItems.Add(lightDefaultButton)

        For Each metroTint As MetroColorGeneratorParameters In _colorParameters
            ' Visual Studio and Office themes are skipped; VisualStudio2012Light is already
            ' covered by the default entry added above.
            If metroTint.ThemeName.Contains("Visual Studio") OrElse metroTint.ThemeName.StartsWith("Office") Then
                Continue For
            End If
            Dim tintname = GetLocalizedTintName(metroTint.ThemeName)
            ' The theme matching customTheme is both checked and applied to StyleManager, so the
            ' menu and the live colours agree.
            Dim newTint As Boolean = customTheme.HasValue AndAlso metroTint.Equals(customTheme.Value)
            Dim metroButton = GetThemeButtonItem(metroTint, tintname, newTint)

            If newTint Then
                StyleManager.MetroColorGeneratorParameters = metroTint
            End If

            customMetroTheme.SubItems.Add(metroButton)
        Next

    End Sub

    ''' <summary>
    ''' Builds a resource key from the theme name. "Dark Red" becomes "Tint_DarkRed", and "Default"
    ''' maps to "Tint_LightBlue". Without a non-empty resource, the raw theme name is returned.
    ''' </summary>
    Private Function GetLocalizedTintName(themeName As String) As String
        Dim key = themeName
        If key = "Default" Then key = "LightBlue"

        key = "Tint_" & key.Replace(" ", "")

        Dim name As String = My.Resources.ResourceManager.GetString(key)

        If String.IsNullOrEmpty(name) = False Then
            Return name

        End If

        Return themeName
    End Function

    Private Sub themeChange_Executed(sender As Object, e As EventArgs) Handles themeChange.Executed

        Dim args = CType(sender, ICommandSource)
        ' The tint comes from the CommandParameter set in GetThemeButtonItem.
        Dim metroTint As MetroColorGeneratorParameters = args.CommandParameter

        StyleManager.MetroColorGeneratorParameters = metroTint
        ' The name is saved for LoadMetroTints to match on the next load; the base colour is saved
        ' as an ARGB integer.
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "MetroStyleTint", metroTint.ThemeName)
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "MetroStyleTintBase", metroTint.BaseColor.ToArgb())

        SetControlColors()
        SmartyFormStyles.SetTabStyle(superTab)

    End Sub


    ''' <summary>
    ''' CommandParameter is either a style name string or a Color tint. Any other type skips both
    ''' branches and only refreshes colours and layout.
    ''' </summary>
    Private Sub AppCommandTheme_Executed(sender As Object, e As EventArgs) Handles AppCommandTheme.Executed
        Try
            Dim button = CType(sender, ICommandSource)
            If TypeOf button.CommandParameter Is String Then

                ' The custom colour entry is ignored here and returns before any colour or layout
                ' refresh.
                If button.CommandParameter.ToString.Equals("settings_custom_color", StringComparison.InvariantCultureIgnoreCase) Then
                    Return
                End If

                Dim style = CType([Enum].Parse(GetType(eStyle), button.CommandParameter.ToString()), eStyle)
                StyleManager.Style = style

                ' Switching to Metro or OfficeMobile2014 resets the tint to VisualStudio2012Light.
                ' It checks the first sub-item, which LoadMetroTints always adds as the default
                ' entry.
                If style = eStyle.Metro OrElse style = eStyle.OfficeMobile2014 Then
                    StyleManager.MetroColorGeneratorParameters = MetroColorGeneratorParameters.VisualStudio2012Light
                    If customMetroTheme.SubItems.Count > 0 Then
                        Dim lightBlue As ButtonItem = customMetroTheme.SubItems(0)
                        lightBlue.Checked = True
                    End If
                End If

                ' Saving a new style clears every stored tint, so LoadStyle will not reapply a
                ' tint chosen under the previous style.
                SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "Style", style.ToString())
                SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "StyleTint", String.Empty)
                SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "MetroStyleTintBase", 0)
                SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "MetroStyleTint", String.Empty)

                customMetroTheme.Visible = style <> eStyle.VisualStudio2012Light AndAlso StyleManager.IsMetro(style)
                ' The tint button is shown only when the metro theme menu is hidden, and never for
                ' VisualStudio2012Light.
                buttonStyleCustom.Visible = style <> eStyle.VisualStudio2012Light AndAlso Not customMetroTheme.Visible

            ElseIf TypeOf button.CommandParameter Is Color Then
                StyleManager.ColorTint = CType(button.CommandParameter, Color)
                ' The tint is stored as ARGB; LoadStyle converts it back with ToInt and applies it
                ' when the result is non-zero.
                SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "StyleTint", StyleManager.ColorTint.ToArgb())

            End If

            SetControlColors()
            SmartyFormStyles.SetTabStyle(superTab)

            ' The ribbon is laid out again because a style change can alter item sizes and the
            ' ribbon height.
            RibbonThemes.RecalcLayout()
            RibbonThemes.PerformLayout()
            ribbonSettings.PerformLayout()
            SetRibbonHeight()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try

    End Sub




#End Region

    ''' <summary>
    ''' Clears the checked state of every view button. The wait cursor is reset in Finally even when
    ''' an exception is logged.
    ''' </summary>
    Private Sub UncheckAllViews()
        Try

            Me.Cursor = Cursors.WaitCursor

            btnLargeIconsView.Checked = False
            btnAdvancedDetailsView.Checked = False

            btnAdvancedDetailsView1.Checked = False

            btnAdvancedDetailsView2.Checked = False
            btnAdvancedDetailsView3.Checked = False

            btnAdvancedDetailsView4.Checked = False

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        Finally
            Me.Cursor = Cursors.Default

        End Try
    End Sub

#Region "Generically manipulate code"

    Private ReadOnly Property SelectedApp As SmartyApp
        Get
            ' Returns Nothing when nothing is selected or the selection is not a SmartyApp.
            Return TryCast(ulist.SelectedObject, SmartyApp)
        End Get
    End Property

    Private ReadOnly Property SelectedApps As IEnumerable(Of SmartyApp)
        Get
            ' Cast throws if any selected object is not a SmartyApp. The list is sorted by name
            ' and rebuilt on every access.
            Return ulist.SelectedObjects.Cast(Of SmartyApp).OrderBy(Function(a) a.Name).ToList()

        End Get
    End Property

    Private Sub StartReport(title As String, listView As ObjectListView, entries As List(Of IApp), fileName As String)
        Try

            ' An empty path means the save dialog returned nothing, so no report is written.
            Dim path = SmartyFiles.GetPathToSaveFile(Me, fileName, "HTML|*.html")
            If String.IsNullOrEmpty(path) Then Return

            ' AllColumns passes every column the list defines, including ones not currently shown.
            HtmlReportWriter.AppsToHtmlFile(path, title, listView.AllColumns.ToArray(), entries)

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        Finally
            Me.Cursor = Cursors.Default

        End Try
    End Sub


    Private Sub StartGetSizesAndSaveInstalledWorker(isFullRefresh As Boolean, Optional appKeyToSelect As String = "", Optional silentRefresh As Boolean = False)

        Try

            ' Only one refresh runs at a time; a call made while the worker is busy is dropped,
            ' including its selection key.
            If _snapshotWorker IsNot Nothing AndAlso _snapshotWorker.IsBusy Then
                Return
            End If

            ' A new worker is created on each run, so handlers from earlier runs never fire twice.
            _snapshotWorker = New BackgroundWorker()

            ' The refresh buttons stay disabled until AfterRefreshDatesAndSizes turns them back
            ' on.
            btnRefresh.Enabled = False
            btnFullRefresh.Enabled = False
            btnCRefresh.Enabled = False
            ribbonHiddenComponents.Enabled = False

            TaskbarProgress.TaskbarHelper.SetState(TaskbarProgressBarState.Indeterminate)
            ' The lambdas capture the call's arguments. DoWork runs on a pool thread, and
            ' RunWorkerCompleted returns to the UI thread when the worker is started from it.
            AddHandler _snapshotWorker.DoWork, Sub(w, workStep) RefreshDatesAndSizes(isFullRefresh)

            AddHandler _snapshotWorker.RunWorkerCompleted, Sub(w, workStep) AfterRefreshDatesAndSizes(isFullRefresh, silentRefresh, appKeyToSelect)

            _snapshotWorker.RunWorkerAsync()

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try
    End Sub

    Private Sub AfterRefreshDatesAndSizes(isFullRefresh As Boolean, silentRefresh As Boolean, appKeyToSelect As String)
        Try
            ' With pending changes, only the buttons and taskbar state are restored; the list is
            ' not updated or reselected.
            If _hasChanges Then
                TaskbarProgress.TaskbarHelper.SetState(TaskbarProgressBarState.NoProgress)
                btnRefresh.Enabled = True
                btnFullRefresh.Enabled = True
                btnCRefresh.Enabled = True
                ribbonHiddenComponents.Enabled = True
                Return
            End If

            ' The current selection is captured before the list changes, as a fallback target.
            Dim selectedKey = If(SelectedApp Is Nothing, String.Empty, SelectedApp.Key)

            TaskbarProgress.TaskbarHelper.SetState(TaskbarProgressBarState.NoProgress)

            ' Only apps flagged NeedsRefresh or IsRecovered are processed, and their NeedsRefresh
            ' flag is cleared below.
            Dim appsToUpdate = ApplicationsRepository.AllApps.Where(Function(a) a.NeedsRefresh OrElse a.IsRecovered).ToList()
            If isFullRefresh = False AndAlso silentRefresh = False Then
                ' Groups are updated only on a normal, non-silent refresh, and only for apps that
                ' are not system components.
                UpdateGroupsForItems(appsToUpdate.Where(Function(a) a.IsSystemComponent = False).ToList())
            End If

            Dim scrollIntoView As Boolean = False

            Dim updatesList As New List(Of SmartyApp)
            For Each app In appsToUpdate
                ' A full refresh changes no list rows here; only a partial refresh pushes updated
                ' objects to ulist.
                If isFullRefresh = False Then
                    updatesList.Add(app)
                End If

                app.NeedsRefresh = False

                ' The first ordinary app (not recovered, not a system component, not a Windows
                ' update) becomes the selection target when the caller gave none.
                If app.IsRecovered = False AndAlso silentRefresh = False AndAlso isFullRefresh = False AndAlso String.IsNullOrEmpty(appKeyToSelect) AndAlso app.IsSystemComponent = False AndAlso app.IsWindowsUpdate = False Then
                    appKeyToSelect = app.Key
                End If

                ' Becomes true whenever at least one app was processed and the refresh is not
                ' silent.
                scrollIntoView = silentRefresh = False
            Next

            If updatesList.Count > 0 Then
                ulist.BeginUpdate()
                ulist.UpdateObjects(updatesList)
                ulist.EndUpdate()
            End If

            If scrollIntoView Then
                If String.IsNullOrEmpty(appKeyToSelect) AndAlso String.IsNullOrEmpty(selectedKey) = False Then
                    appKeyToSelect = selectedKey
                End If

                ' The filter reset is posted to run after this handler, and it is forced so the
                ' rows are re-evaluated.
                BeginInvoke(New VoidCallback(Sub()
                                                 SetDefaultFilter(True)

                                             End Sub))
            End If

            btnRefresh.Enabled = True
            btnFullRefresh.Enabled = True
            btnCRefresh.Enabled = True
            ribbonHiddenComponents.Enabled = True

            CheckIfAllGroupsAreVisible()
            HideUnusedGroups()

            If String.IsNullOrEmpty(appKeyToSelect) = False Then
                ' Selection is matched by key; duplicate keys would make SingleOrDefault throw,
                ' and the Catch below logs it.
                Dim selectAppObject = ApplicationsRepository.AllApps.SingleOrDefault(Function(app) app.Key = appKeyToSelect)
                If selectAppObject IsNot Nothing Then
                    ulist.DeselectAll()
                    ulist.SelectObject(selectAppObject)
                    ulist.EnsureModelVisible(selectAppObject)
                End If
            End If

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try
    End Sub

    Private Sub RefreshDatesAndSizes(isFullRefresh As Boolean)

        Try

            ' Apps are processed in parallel. A full refresh recomputes every size and date;
            ' otherwise only sizes of 0 or less and dates still at Date.MinValue are filled in.
            Parallel.ForEach(ApplicationsRepository.AllApps, Sub(app, state)
                                                                 If isFullRefresh OrElse app.SizeInBytes <= 0 Then
                                                                     app.SizeInBytes = ApplicationMethods.GetAppSizeInBytesUsingRegistry(app)

                                                                 End If

                                                                 If isFullRefresh OrElse app.TimeInstalled = Date.MinValue Then
                                                                     app.TimeInstalled = ApplicationMethods.GetFolderLastModified(app)

                                                                 End If


                                                             End Sub)

            ' The data file is saved after every app is done; an error inside the loop stops the
            ' loop and skips the save.
            ApplicationsRepository.SaveAppsToDataFile()

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try
    End Sub


    Private Sub SearchForApp()
        ' The lock serializes searches. The selection is cleared even before initialization
        ' finishes.
        SyncLock _syncLock
            Try
                DeselectApp()
                If _isInitialized = False Then Return

                ' The clear button shows when there is search text, or when the size switch is on
                ' with a size above 0.
                buttonClearSearch.Visible = (String.IsNullOrEmpty(cmbSearch.Text) = False OrElse (switchSize.Value AndAlso textTabSearchSize.Value > 0))

                SetSearchFilter()

            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)

            Finally
                Cursor.Current = Cursors.Default
            End Try
        End SyncLock
    End Sub

#End Region

    Private Sub SetDefaultFilter(Optional force As Boolean = False)
        Dim filter = TryCast(ulist.ModelFilter, SmartyDefaultFilter)
        ' The filter is rebuilt only when forced, missing, or out of step with the flags. For
        ' example, NoHiddenApps = True requires ShowSystemComponents = False.
        If force OrElse filter Is Nothing OrElse filter.ShowSystemComponents <> Not NoHiddenApps OrElse filter.ShowUpdates <> Not NoWinUpdates Then
            ulist.ModelFilter = New SmartyDefaultFilter(Not NoWinUpdates, Not NoHiddenApps)
        End If
    End Sub

    Private Sub LoadFonts()
        Try
            ApplyMenuFont()
            ApplyListFont()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try
    End Sub

    Public Function RemoveDeletedApps(isFullRefresh As Boolean) As List(Of SmartyApp)
        Try
            ' A full refresh, or an empty or missing repository, removes nothing and returns an
            ' empty list.
            If isFullRefresh OrElse ApplicationsRepository.AllApps Is Nothing OrElse ApplicationsRepository.AllApps.Any() = False Then Return New List(Of SmartyApp)()
            ' ToList copies the matches, so removing from AllApps inside the loop does not disturb
            ' this enumeration.
            Dim removedApps = ApplicationsRepository.AllApps.Where(Function(app) app.IsInRegistry = False).ToList()

            If removedApps.Any() = False Then Return New List(Of SmartyApp)()
            Dim hasChanges As Boolean = False
            For Each app In removedApps
                ' Group bindings are saved once after the loop, and only if at least one app was
                ' unbound.
                If SmartyGroups.UnBoundAppFromGroup(app.Key) Then
                    hasChanges = True
                End If

                SmartySettings.RemoveSetting("InstalledIcons", app.Key)
                DeleteFromSmartyRegistry(app.Key)
                ' The icon setting, the registry entry and the list entry are removed for each
                ' app, and incomplete uninstalls are recounted after every removal.
                ApplicationsRepository.AllApps.Remove(app)

                AppDiscovery.CountIncompleteUninstalls()

            Next

            If hasChanges Then
                SmartyGroups.SaveAppToGroupsBounds()
            End If

            Return removedApps
        Catch ex As Exception
            ' After an error the caller gets an empty list, even though apps handled before the
            ' failure are already removed.
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try

        Return New List(Of SmartyApp)()
    End Function

    Private Sub SetRegistryWatcherEventEnabled(state As Boolean)
        ' The watcher's event switch changes only while a backup is running and a watcher exists;
        ' otherwise the call does nothing.
        If _registryWatcherService IsNot Nothing AndAlso _isBackingUp Then
            _registryWatcherService.KeyChangedEventEnabled = state

        End If
    End Sub


End Class
End Namespace
