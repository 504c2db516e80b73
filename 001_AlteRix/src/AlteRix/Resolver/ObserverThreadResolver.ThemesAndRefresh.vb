' Restores, applies and saves the form's visual style and Metro colour tint, and keeps the panels,
' lists and progress colours in step with whichever style is active. LoadStyle reads the "Style"
' and "StyleTint" settings and calls LoadMetroTints to build the tint submenu and pick the active
' tint, then SetControlColors. The two command handlers write "Style", "StyleTint",
' "MetroStyleTint" and "MetroStyleTintBase" back so the next LoadStyle restores the same look. The
' refresh path runs RemoveDeletedApps and the date/size refresh on a BackgroundWorker, marking
' changed apps with NeedsRefresh. AfterRefreshDatesAndSizes then consumes and clears those flags
' on completion, refilters the list, restores a selection and re-enables the refresh buttons.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports Microsoft.Win32
Imports AlteRix.Common
Imports System.ComponentModel
Imports BrightIdeasSoftware
Imports AlteRix.Templates
Imports AlteRix.Managers
Imports System.Runtime.InteropServices
Imports System.Threading.Tasks
Imports System.Management
Imports SmartyApp
Imports AlteRix.Classes

Namespace AlteRix.Resolver
Partial Public Class ObserverThreadResolver
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    ''' <summary>
    ''' Any exception is swallowed silently, so a saved style name that Enum.Parse rejects also
    ''' skips the tint menu, the control colours and the tab style below.
    ''' </summary>
    Private Sub LoadStyle()
        Try
            Dim wasSaved = TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.General, "Style")

            Dim tint = MessageAnnotationClass.ToInt(TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.General, "StyleTint"))
            Dim settingStyle As eStyle
            Dim customTheme As Nullable(Of Metro.ColorTables.MetroColorGeneratorParameters) = Nothing
            ' Names containing "2007" are treated like no saved value and fall through to the
            ' default style branch.
            If Not String.IsNullOrEmpty(wasSaved) AndAlso Not wasSaved.Contains("2007") Then

                Dim menuButton = "btn" & wasSaved
                ' Checks the style menu entry named "btn" plus the saved style, so the saved style
                ' name and the menu item name must match for the check mark to appear.
                If buttonChangeStyle.SubItems.Contains(menuButton) Then
                    Dim btnStyleName As ButtonItem = CType(buttonChangeStyle.SubItems(menuButton), ButtonItem)
                    btnStyleName.Checked = True
                End If

                settingStyle = DirectCast([Enum].Parse(GetType(eStyle), wasSaved), eStyle)
                StyleManager.ChangeStyle(settingStyle, Color.Empty)
            Else
                ' On a first run the default depends on FlushCallback: OfficeMobile2014 with the
                ' default Metro parameters, or Office2010Blue. The choice is saved at once so
                ' later loads take the first branch.
                If AuthenticationAnnotationManager.FlushCallback() Then
                    settingStyle = eStyle.OfficeMobile2014
                    ' Only this branch passes a concrete theme to LoadMetroTints; otherwise
                    ' customTheme stays Nothing and LoadMetroTints falls back to the
                    ' "MetroStyleTint" setting.
                    customTheme = Metro.ColorTables.MetroColorGeneratorParameters.Default
                    btnOfficeMobile2014.Checked = True
                Else
                    settingStyle = eStyle.Office2010Blue
                    btnOffice2010Blue.Checked = True
                End If
                TokenAnnotationManager.SaveSetting(TokenAnnotationManager.OperationType.General, "Style", settingStyle.ToString())
                StyleManager.ChangeStyle(settingStyle, Color.Empty)
            End If
            Dim isMetro = StyleManager.IsMetro(settingStyle)
            ' VisualStudio2012Light hides both the Metro tint submenu and the custom colour
            ' button; other Metro styles show only the tint submenu, and non-Metro styles only the
            ' custom button.
            customMetroTheme.Visible = If(settingStyle = eStyle.VisualStudio2012Light, False, isMetro)
            buttonStyleCustom.Visible = settingStyle <> eStyle.VisualStudio2012Light AndAlso Not isMetro
            ' A stored tint is applied only to non-Metro styles, and zero means no tint, so saved
            ' tints are ignored under Metro.
            If Not isMetro AndAlso tint <> 0 Then StyleManager.ColorTint = Color.FromArgb(tint)

            LoadMetroTints(customTheme)
            SetControlColors()
            ServerThread.SetTabStyle(superTab)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub SetControlColors()
        ' With the plain VisualStudio2012Light Metro parameters the panel takes the form's own
        ' BackColor; every other case uses the theme's PanelBackground colour.
        If StyleManager.IsMetro(StyleManager.Style) AndAlso StyleManager.MetroColorGeneratorParameters.Equals(Metro.ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light) Then
            ExpandablePanel.Style.BackColor1.Color = BackColor
        Else
            ExpandablePanel.Style.BackColor1.ColorSchemePart = eColorSchemePart.PanelBackground
        End If

        ' The resolved panel colour is copied to the item panels and text boxes so they blend with
        ' the expandable panel.
        Dim panelColor = ExpandablePanel.Style.BackColor1.Color
        itemPanelSelectedApps.BackgroundStyle.BackColor = panelColor
        itemPanelSelectedApps.BackgroundStyle.BackColor2 = panelColor

        itemPanelSearch.BackColor = panelColor
        txtCommand.BackColor = panelColor
        textComments.BackColor = panelColor

        If StyleManager.IsMetro(StyleManager.Style) Then
            CircularProgress.ProgressColor = StyleManager.MetroColorGeneratorParameters.BaseColor
            ServerThread.RestartFactory(Metro.Rendering.MetroRender.GetColorTable().MetroStatusBar.BackgroundStyle.BackColor)
            ServerThread.LoginFactory(StyleManager.MetroColorGeneratorParameters.BaseColor)
            ServerThread.DefineFactory(superTab.BackgroundStyle.TextColor)
        Else
            ' Outside Metro, colours are taken from the global renderer cast to
            ' Office2007Renderer, so this line throws if that renderer is of another type.
            Dim colorTable = DirectCast(Rendering.GlobalManager.Renderer, Rendering.Office2007Renderer).ColorTable
            ServerThread.RestartFactory(colorTable.TabControl.TabBackground.Start)
            CircularProgress.ProgressColor = Color.FromArgb(0, 122, 204)
            ServerThread.LoginFactory(ServerThread.InsertFactory())
            ServerThread.DefineFactory(colorTable.TabControl.Default.Text)
        End If

        ' The selection colours of the three lists are read from ServerThread after the factory
        ' calls above, so these lines must stay after them.
        ulist.SelectedBackColor = ServerThread.OrderFactory()
        ulist.SelectedForeColor = ServerThread.RunFactory()

        uhistorylist.SelectedBackColor = ServerThread.OrderFactory()
        uhistorylist.SelectedForeColor = ServerThread.RunFactory()

        startlist.SelectedBackColor = ServerThread.OrderFactory()
        startlist.SelectedForeColor = ServerThread.RunFactory()
    End Sub


    Private Function GetThemeButtonItem(metroTint As Metro.ColorTables.MetroColorGeneratorParameters, buttonText As String, isChecked As Boolean) As ButtonItem
        ' Every tint button shares the themeChange command and carries its theme as
        ' CommandParameter. The "themes" option group keeps one checked at a time, and BeginGroup
        ' puts a separator before the "Light Blue" entry.
        Dim btnColor As New ButtonItem(metroTint.ThemeName, buttonText) With {.BeginGroup = (buttonText = "Light Blue"), .Checked = isChecked, .Command = themeChange, .CommandParameter = metroTint, .OptionGroup = "themes", .AutoCheckOnClick = True}
        Return btnColor
    End Function

    ''' <summary>
    ''' Rebuilds the Metro tint submenu and sets StyleManager.MetroColorGeneratorParameters to
    ''' whichever entry ends up checked. customTheme, when given, overrides the saved
    ''' "MetroStyleTint" setting.
    ''' </summary>
    Private Sub LoadMetroTints(Optional customTheme As Nullable(Of Metro.ColorTables.MetroColorGeneratorParameters) = Nothing)

        ' Keeps the predefined themes whose names do not match "black"; the resulting array is
        ' stored in m_ObserverConfiguration.
        m_ObserverConfiguration = Metro.ColorTables.MetroColorGeneratorParameters.GetAllPredefinedThemes().Where(Function(t) MessageAnnotationClass.ContainsNoCase(t.ThemeName.ToString(), "black") = False).ToArray()

        Dim defaultColor = GetThemeButtonItem(Metro.ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light, My.Resources.DefaultText, customTheme IsNot Nothing AndAlso customTheme.Value.Equals(Metro.ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light))
        If customTheme Is Nothing Then

            ' An empty saved tint is read as "Default". For example, after
            ' AppCommandTheme_Executed clears "MetroStyleTint", this picks the theme named
            ' "Default", shown below as "Light Blue".
            Dim tintName = TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.General, "MetroStyleTint")
            If String.IsNullOrEmpty(tintName) Then
                tintName = "Default"
            End If

            If Not String.IsNullOrEmpty(tintName) Then
                ' SingleOrDefault matches the theme name exactly and case-sensitively, and would
                ' throw if two predefined themes shared the saved name.
                customTheme = m_ObserverConfiguration.SingleOrDefault(Function(t) t.ThemeName.Equals(tintName))
                defaultColor.Checked = customTheme IsNot Nothing AndAlso customTheme.Value.Equals(Metro.ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light)
            Else
                defaultColor.Checked = True
            End If
        End If


        ' Clearing first lets repeated calls rebuild the menu without duplicate entries. The
        ' default button is added first, which AppCommandTheme_Executed relies on when it checks
        ' SubItems(0).
        customMetroTheme.SubItems.Clear()
        If defaultColor.Checked Then StyleManager.MetroColorGeneratorParameters = Metro.ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light
        customMetroTheme.SubItems.Add(defaultColor)
        'Add buttons for tints
        For Each tint In m_ObserverConfiguration
            Dim metroTintVal = tint.ThemeName
            ' Visual Studio themes are skipped here because VisualStudio2012Light is already
            ' represented by the default button added above.
            If tint.ThemeName.Contains("Visual Studio") Then Continue For

            If metroTintVal = "Default" Then
                metroTintVal = "Light Blue"
            End If
            ' The theme equal to customTheme is both checked and made active, so the menu and the
            ' applied colours agree after loading.
            Dim adjustColorChecked = customTheme IsNot Nothing AndAlso tint.Equals(customTheme.Value)
            Dim btncolor = GetThemeButtonItem(tint, metroTintVal, adjustColorChecked)
            If adjustColorChecked Then StyleManager.MetroColorGeneratorParameters = tint
            customMetroTheme.SubItems.Add(btncolor)
        Next
    End Sub

    ''' <summary>
    ''' Applies the tint carried by the clicked button and saves its name and base colour. A button
    ''' without a parameter applies freshly constructed default parameters.
    ''' </summary>
    Private Sub themeChange_Executed(sender As Object, e As EventArgs) Handles themeChange.Executed
        Dim transformedValue As Metro.ColorTables.MetroColorGeneratorParameters
        Dim commandValue = CType(sender, ICommandSource).CommandParameter
        transformedValue = If(commandValue Is Nothing, New Metro.ColorTables.MetroColorGeneratorParameters(), CType(commandValue, Metro.ColorTables.MetroColorGeneratorParameters))

        StyleManager.MetroColorGeneratorParameters = transformedValue
        TokenAnnotationManager.SaveSetting(TokenAnnotationManager.OperationType.General, "MetroStyleTint", transformedValue.ThemeName)
        ' The base colour is stored as an ARGB integer.
        TokenAnnotationManager.SaveSetting(TokenAnnotationManager.OperationType.General, "MetroStyleTintBase", transformedValue.BaseColor.ToArgb())
        SetControlColors()
        ServerThread.SetTabStyle(superTab)
    End Sub


    ''' <summary>
    ''' Handles style and tint commands: a String parameter selects a whole style by enum name, and
    ''' a Color parameter sets a tint for the current style.
    ''' </summary>
    Private Sub AppCommandTheme_Executed(sender As Object, e As EventArgs) Handles AppCommandTheme.Executed
        Try
            Dim command As ICommandSource = CType(sender, ICommandSource)
            If TypeOf command.CommandParameter Is String Then
                ' The "settings_custom_color" entry returns before anything is saved or
                ' recoloured.
                If command.CommandParameter.ToString().Equals(
                        "settings_custom_color", StringComparison.InvariantCultureIgnoreCase) Then
                    Return
                End If
                Dim selectedStyle As eStyle =
                        DirectCast(
                            [Enum].Parse(GetType(eStyle), command.CommandParameter.ToString()),
                            eStyle)
                StyleManager.Style = selectedStyle

                ' Switching to Metro or OfficeMobile2014 resets the tint to VisualStudio2012Light
                ' and checks the first tint button, the default one LoadMetroTints adds first.
                If selectedStyle = eStyle.Metro OrElse selectedStyle = eStyle.OfficeMobile2014 Then
                    StyleManager.MetroColorGeneratorParameters = DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light
                    If customMetroTheme.SubItems.Count > 0 Then CType(customMetroTheme.SubItems(0), ButtonItem).Checked = True
                End If

                TokenAnnotationManager.SaveSetting(TokenAnnotationManager.OperationType.General, "Style", selectedStyle.ToString())
                ' A style change clears every stored tint, so the next LoadStyle applies no colour
                ' tint and treats the Metro tint as "Default".
                TokenAnnotationManager.SaveSetting(TokenAnnotationManager.OperationType.General, "StyleTint", String.Empty)
                TokenAnnotationManager.SaveSetting(TokenAnnotationManager.OperationType.General, "MetroStyleTintBase", 0)
                TokenAnnotationManager.SaveSetting(TokenAnnotationManager.OperationType.General, "MetroStyleTint", String.Empty)

                customMetroTheme.Visible = If(selectedStyle = eStyle.VisualStudio2012Light, False, StyleManager.IsMetro(selectedStyle))
                buttonStyleCustom.Visible = selectedStyle <> eStyle.VisualStudio2012Light AndAlso customMetroTheme.Visible = False
            ElseIf TypeOf command.CommandParameter Is Color Then
                StyleManager.ColorTint = CType(command.CommandParameter, Color)
                ' The tint is stored as ARGB, which LoadStyle reads back through
                ' MessageAnnotationClass.ToInt and applies only for non-Metro styles.
                TokenAnnotationManager.SaveSetting(TokenAnnotationManager.OperationType.General, "StyleTint", StyleManager.ColorTint.ToArgb())
            End If
            SetControlColors()
            ServerThread.SetTabStyle(superTab)
            ' Recolouring and relayout run for both parameter kinds, and SetRibbonHeight runs
            ' after the layout passes.
            RibbonThemes.RecalcLayout()
            RibbonThemes.PerformLayout()
            ribbonSettings.PerformLayout()

            SetRibbonHeight()
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#Region " Background view workers "


    ''' <summary>
    ''' Clears the check mark on all six view buttons, with the wait cursor shown meanwhile and
    ''' restored in Finally even on error.
    ''' </summary>
    Private Sub UncheckAllViews()
        Try
            Cursor = Cursors.WaitCursor
            btnLargeIconsView.Checked = False
            btnAdvancedDetailsView.Checked = False

            btnAdvancedDetailsView1.Checked = False
            btnAdvancedDetailsView2.Checked = False
            btnAdvancedDetailsView3.Checked = False
            btnAdvancedDetailsView4.Checked = False

        Catch ex As Exception

            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private ReadOnly Property ViewCallback As SmartyApp
        Get
            ' Returns the list's single selected object as a SmartyApp, or Nothing when there is
            ' no selection or it is of another type.
            Return TryCast(ulist.SelectedObject, SmartyApp)
        End Get
    End Property

    Private ReadOnly Property DisableCallback As IEnumerable(Of SmartyApp)
        Get
            ' Casts every selected object to SmartyApp, so a non-SmartyApp selection would throw.
            ' The result is a list copy sorted by Name.
            Return ulist.SelectedObjects.Cast(Of SmartyApp)().OrderBy(Function(a) a.Name).ToList()
        End Get
    End Property

    ''' <summary>
    ''' Writes the given entries to an HTML file using every column of listView, hidden ones
    ''' included, since AllColumns is passed rather than the visible columns.
    ''' </summary>
    Private Sub StartReport(title As String, listView As ObjectListView, entries As List(Of InitializerAnnotation), fileName As String)
        Try

            Dim reportPath As String = CollectionThread.GetPathToSaveFile(Me, fileName, "HTML|*.html")
            ' An empty path means the save dialog was cancelled. The Finally block still resets
            ' the cursor.
            If String.IsNullOrEmpty(reportPath) Then Return
            FacadeGlobal.AppsToHtmlFile(reportPath, title, listView.AllColumns.ToArray(), entries)

        Catch ex As Exception

            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub


    Private Sub StartGetSizesAndSaveInstalledWorker(isFullRefresh As Boolean, Optional appKeyToSelect As String = "", Optional silentRefresh As Boolean = False)
        Try
            ' Only one refresh runs at a time: a call made while the previous worker is busy is
            ' dropped, including its appKeyToSelect.
            If m_VisitorConfiguration IsNot Nothing AndAlso m_VisitorConfiguration.IsBusy Then Return
            m_VisitorConfiguration = New BackgroundWorker()

            ' These controls stay disabled until AfterRefreshDatesAndSizes re-enables them from
            ' the completion handler.
            btnRefresh.Enabled = False
            btnFullRefresh.Enabled = False
            btnCRefresh.Enabled = False
            ribbonHiddenComponents.Enabled = False
            ListAnnotationClass.SetState(Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState.Indeterminate)
            AddHandler m_VisitorConfiguration.DoWork,
                Sub()

                    ' Removed apps are regrouped before the installed list is fetched, so the
                    ' registry and size refresh below only sees apps that are still present.
                    Dim changedApps = RemoveDeletedApps(isFullRefresh)
                    UpdateGroupsForItems(changedApps)

                    Dim installedApps = TemplateManager.StartProxy()
                    ' Registry data is refreshed one app at a time against the current-user root
                    ' resolved once. Only the date and size step runs in parallel.
                    Dim curretRoot = WindowsInstallerClass.GetCurrentUserRegRoot()
                    For Each app In installedApps
                        app.RefreshAppDataFromRegistry(curretRoot)
                    Next

                    ' Each app's NeedsRefresh is set from the result of RefreshDatesAndSizes;
                    ' AfterRefreshDatesAndSizes later uses that flag to decide which rows to
                    ' update.
                    Parallel.ForEach(installedApps, Sub(app) app.NeedsRefresh = ListView1.RefreshDatesAndSizes(app))

                    TemplateManager.SaveAppsToDataFile()
                End Sub

            AddHandler m_VisitorConfiguration.RunWorkerCompleted,
                Sub(sender As Object, e As RunWorkerCompletedEventArgs)
                    ' A worker error is reported, but the completion step still runs, so the
                    ' buttons are re-enabled after a failed refresh as well.
                    If e.Error IsNot Nothing Then AnnotationAnnotationManager.Handle(e.Error, Nothing, True, Nothing)
                    AfterRefreshDatesAndSizes(isFullRefresh, silentRefresh, appKeyToSelect)
                End Sub


            m_VisitorConfiguration.RunWorkerAsync()
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Runs when the background refresh completes: updates changed rows, clears their NeedsRefresh
    ''' flags, reapplies the filter, re-enables the refresh controls and selects an app.
    ''' </summary>
    Private Sub AfterRefreshDatesAndSizes(isFullRefresh As Boolean, silentRefresh As Boolean, ByVal appKeyToSelect As String)
        Try
            ' When m_ParserConfiguration is set, everything below is skipped, including
            ' re-enabling the refresh buttons.
            If m_ParserConfiguration Then Return
            ' The current selection is captured before rows change, so it can be restored when no
            ' other app is chosen.
            Dim viewSelectedApp = If(ViewCallback Is Nothing, String.Empty, ViewCallback.Key)
            ListAnnotationClass.SetState(Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState.NoProgress)
            If Not isFullRefresh AndAlso Not silentRefresh Then
                UpdateGroupsForItems(TemplateManager.StartProxy().Where(Function(a) a.NeedsRefresh AndAlso a.IsSystemComponent = False).ToList())
            End If
            Dim isChanged = False
            ' The filtered list is copied with ToList before the loop clears NeedsRefresh on its
            ' members. Recovered apps are included even when not flagged.
            For Each app In TemplateManager.StartProxy().Where(Function(a) a.NeedsRefresh OrElse a.IsRecovered).ToList()

                If Not isFullRefresh Then
                    ulist.UpdateObject(app)
                End If
                app.NeedsRefresh = False
                ' Picks the first flagged app that is not recovered, not a system component and
                ' not a Windows update as the new selection. This applies only to a non-full,
                ' non-silent refresh with no key supplied. Example: if two such apps are flagged,
                ' the first one in list order is selected.
                If Not app.IsRecovered AndAlso Not silentRefresh AndAlso Not isFullRefresh AndAlso String.IsNullOrEmpty(appKeyToSelect) AndAlso Not app.IsSystemComponent AndAlso Not app.IsWindowsUpdate Then
                    appKeyToSelect = app.Key
                End If

                ' A non-silent refresh counts as changed as soon as one app is flagged or
                ' recovered; a silent refresh never does.
                isChanged = Not silentRefresh
            Next

            If isChanged Then
                If String.IsNullOrEmpty(appKeyToSelect) AndAlso Not String.IsNullOrEmpty(viewSelectedApp) Then
                    appKeyToSelect = viewSelectedApp
                End If

                ' Forcing a new ModelFilter makes the list re-filter the updated data even when
                ' the filter settings are unchanged.
                SetDefaultFilter(True)
            End If

            btnRefresh.Enabled = True
            btnFullRefresh.Enabled = True
            btnCRefresh.Enabled = True
            ribbonHiddenComponents.Enabled = True

            CheckIfAllGroupsAreVisible()
            HideUnusedGroups()

            If Not String.IsNullOrEmpty(appKeyToSelect) Then
                ' SingleOrDefault throws if two apps share the key; the exception is reported by
                ' the Catch below.
                Dim app = TemplateManager.StartProxy.SingleOrDefault(Function(a) a.Key = appKeyToSelect)
                If app IsNot Nothing Then
                    ulist.DeselectAll()
                    ulist.SelectObject(app)
                    ulist.EnsureModelVisible(app)

                End If

            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' A synchronous variant of the worker's date and size step. It skips the registry refresh and
    ''' RemoveDeletedApps, and saves the data file afterwards.
    ''' </summary>
    Private Sub RefreshDatesAndSizes(isFullRefresh As Boolean)
        Try
            Parallel.ForEach(TemplateManager.StartProxy(),
                Sub(app, loopState)
                    app.NeedsRefresh = ListView1.RefreshDatesAndSizes(app)
                End Sub)
            TemplateManager.SaveAppsToDataFile()
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

#End Region

#Region " Filtering, searching "


    Private Sub SearchForApp()
        ' Locking on m_SetterConfiguration serializes concurrent searches.
        SyncLock m_SetterConfiguration
            Try
                ' The selection is cleared even when filtering is disabled and the method returns
                ' early.
                DeselectApp()
                If filterConfiguration = False Then Return
                ' The clear button shows when there is search text, or when the size switch is on
                ' with a size above zero.
                buttonClearSearch.Visible = Not String.IsNullOrEmpty(cmbSearch.Text) OrElse (switchSize.Value AndAlso textTabSearchSize.Value > 0)
                SetSearchFilter()

            Catch ex As Exception
                AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End SyncLock
    End Sub

    Private Sub SetDefaultFilter(Optional force As Boolean = False)
        Dim existing As SerializerFactoryTemplate = TryCast(ulist.ModelFilter, SerializerFactoryTemplate)
        ' The current filter is reused unless forced, missing, of another type, or built from
        ' settings that no longer match the negated writerConfiguration and merchantConfiguration
        ' values.
        If force OrElse existing Is Nothing OrElse existing.CustomizeMethod() <> Not writerConfiguration OrElse existing.ReadMethod() <> Not merchantConfiguration Then
            ulist.ModelFilter = New SerializerFactoryTemplate(Not merchantConfiguration, Not writerConfiguration)
        End If
    End Sub

#End Region

#Region "Fonts "
    Private Sub LoadFonts()
        Try
            ' The menu font is applied before the list font; an error in either is reported and
            ' ends the method.
            ApplyMenuFont()
            ApplyListFont()

        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub


#End Region


    ''' <summary>
    ''' Deletes apps no longer marked as present in the registry and returns them so the caller can
    ''' regroup them. Returns an empty list for a full refresh, a missing or empty app list, or no
    ''' such apps.
    ''' </summary>
    Public Function RemoveDeletedApps(isFullRefresh As Boolean) As List(Of SmartyApp)
        Try
            If isFullRefresh OrElse TemplateManager.StartProxy() Is Nothing OrElse TemplateManager.StartProxy().Any = False Then Return New List(Of SmartyApp)()
            ' ToList takes a snapshot, so the loop can remove apps from the source collection
            ' without disturbing its own enumeration.
            Dim previouslyInstalled = TemplateManager.StartProxy().Where(Function(app) app.IsInRegistry = False).ToList()
            If previouslyInstalled.Any = False Then Return New List(Of SmartyApp)

            Dim hasChanged As Boolean = False
            For Each app In previouslyInstalled
                ' For each removed app, the group bindings, the saved "InstalledIcons" entry and
                ' its registry entry are removed, and it is dropped from the in-memory list.
                If IndexerFactory.UnBoundAppFromGroup(app.Key) Then hasChanged = True
                TokenAnnotationManager.RemoveSetting("InstalledIcons", app.Key)
                DeleteFromSmartyRegistry(app.Key)
                TemplateManager.StartProxy().Remove(app)
                StructManager.CountIncompleteUninstalls()
            Next
            ' Group bindings are saved once after the loop, and only if at least one unbinding
            ' reported a change.
            If hasChanged Then IndexerFactory.SaveAppToGroupsBounds()
            Return previouslyInstalled
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try

        ' Reached only after an exception, so apps already removed before the failure are not
        ' reported to the caller.
        Return New List(Of SmartyApp)()

    End Function

    Private Sub SetRegistryWatcherEventEnabled(state As Boolean)
        ' Does nothing unless exporterConfiguration exists and m_SingletonConfiguration is True.
        If exporterConfiguration IsNot Nothing AndAlso m_SingletonConfiguration Then
            exporterConfiguration.SetupThread(state)
        End If
    End Sub

End Class
End Namespace
