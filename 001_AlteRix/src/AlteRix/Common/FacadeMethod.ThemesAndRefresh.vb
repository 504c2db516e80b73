' Keeps the main window's look and its installed-program list in step. Theme and style commands
' change the DotNetBar StyleManager, persist the choice through ServiceCollectionDescriptor
' settings, and then call SetControlColors so panels, lists and tabs repaint in matching colors.
' LoadMetroTints builds the tint menu from the predefined Metro themes and restores the saved
' tint, which themeChange_Executed later writes back. Two BackgroundWorker pipelines refresh the
' program list: StartCheckForNewAppsWorker scans for added or removed programs and rebuilds
' labels, groups and selection when it completes. StartGetSizesAndSaveInstalledWorker refreshes
' dates and sizes in parallel and hands off to AfterRefreshDatesAndSizes, and each worker refuses
' to start while its previous run is busy.
Imports System.ComponentModel
Imports System.IO
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.DotNetBar.Metro.Rendering
Imports DevComponents.DotNetBar.Rendering
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports Sentry
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Serialization
Imports AlteRix.Strategies
Imports AlteRix.Consumers
Imports TaskDialog = DevComponents.DotNetBar.TaskDialog

Namespace AlteRix.Common
Partial Public Class FacadeMethod
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

#Region "METHODS"
    ''' <summary>
    ''' Picks the panel background for the current style, then copies that resolved color onto the
    ''' app, search and command areas and sets the progress, status and list-selection colors. Both
    ''' theme handlers call it after every change so the controls follow the new palette.
    ''' </summary>
    Private Sub SetControlColors()
        If StyleManager.IsMetro(StyleManager.Style) Then
            ' Only the Visual Studio 2012 Light Metro tint takes the form's own BackColor; every
            ' other Metro tint and every non-Metro style use the renderer's PanelBackground scheme
            ' part.
            If (StyleManager.MetroColorGeneratorParameters.Equals(ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light)) Then
                ExpandablePanel.Style.BackColor1.Color = Me.BackColor
            Else
                ExpandablePanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
            End If
        Else
            ExpandablePanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        End If

        ' The color is read back after the branch above, so a scheme-part assignment yields the
        ' color that the scheme resolves to, and the five controls below share exactly the panel's
        ' background.
        Dim bgcolor1 As Color = ExpandablePanel.Style.BackColor1.Color
        itemPanelSelectedApps.BackgroundStyle.BackColor = bgcolor1
        itemPanelSelectedApps.BackgroundStyle.BackColor2 = bgcolor1
        itemPanelSearch.BackColor = bgcolor1
        txtCommand.BackColor = bgcolor1
        textComments.BackColor = bgcolor1

        If (StyleManager.IsMetro(StyleManager.Style)) Then
            ' Under Metro the progress ring follows the tint's base color, and
            ' WrapperWrapperDeSerializer receives the status bar background, the tint base color
            ' and the tab text color.
            CircularProgress.ProgressColor = StyleManager.MetroColorGeneratorParameters.BaseColor
            WrapperWrapperDeSerializer.LogoutItem(MetroRender.GetColorTable().MetroStatusBar.BackgroundStyle.BackColor)
            WrapperWrapperDeSerializer.StartItem(StyleManager.MetroColorGeneratorParameters.BaseColor)
            WrapperWrapperDeSerializer.RateItem(superTab.BackgroundStyle.TextColor)
        Else
            ' Non-Metro styles are expected to be drawn by an Office2007Renderer; CType throws
            ' InvalidCastException if GlobalManager.Renderer is any other type.
            Dim metroColors As Office2007ColorTable = CType(GlobalManager.Renderer, Office2007Renderer).ColorTable
            WrapperWrapperDeSerializer.LogoutItem(metroColors.TabControl.TabBackground.Start)
            ' Without a Metro tint the ring gets a fixed RGB color, and StartItem is fed whatever
            ' AssetItem returns.
            CircularProgress.ProgressColor = Color.FromArgb(0, 122, 204)
            WrapperWrapperDeSerializer.StartItem(WrapperWrapperDeSerializer.AssetItem())
            WrapperWrapperDeSerializer.RateItem(metroColors.TabControl.[Default].Text)
        End If

        ' All three lists take the same pair of selection colors from WrapperWrapperDeSerializer,
        ' read after the calls above, so the installed, history and start lists highlight alike.
        ulist.SelectedBackColor = WrapperWrapperDeSerializer.SetupItem()
        ulist.SelectedForeColor = WrapperWrapperDeSerializer.SelectItem()
        uhistorylist.SelectedBackColor = WrapperWrapperDeSerializer.SetupItem()
        uhistorylist.SelectedForeColor = WrapperWrapperDeSerializer.SelectItem()
        startlist.SelectedBackColor = WrapperWrapperDeSerializer.SetupItem()
        startlist.SelectedForeColor = WrapperWrapperDeSerializer.SelectItem()
    End Sub

    ''' <summary>
    ''' Builds one entry of the tint menu. The tint travels as CommandParameter so
    ''' themeChange_Executed can apply it, and the shared option group with AutoCheckOnClick keeps a
    ''' single entry checked. Only the entry labelled "Light Blue" sets BeginGroup, which draws a
    ''' separator before it.
    ''' </summary>
    Private Function GetThemeButtonItem(ByVal metroTint As ColorTables.MetroColorGeneratorParameters, ByVal buttonText As String, ByVal isChecked As Boolean) As ButtonItem
        Return New ButtonItem(metroTint.ThemeName, buttonText) With {.BeginGroup = buttonText = "Light Blue", .Checked = isChecked, .Command = themeChange, .CommandParameter = metroTint, .OptionGroup = "themes", .AutoCheckOnClick = True}
    End Function

    ''' <summary>
    ''' Rebuilds the tint submenu with the Visual Studio 2012 Light entry first, followed by the
    ''' remaining non-black predefined themes, and applies the checked tint to StyleManager as it
    ''' goes. With no argument it restores the saved MetroStyleTint setting; a caller can pass
    ''' customTheme to check a specific tint instead.
    ''' </summary>
    Private Sub LoadMetroTints(Optional ByVal customTheme As Nullable(Of ColorTables.MetroColorGeneratorParameters) = Nothing)
        Dim metroTintString As String = Nothing
        Dim metroTints As ColorTables.MetroColorGeneratorParameters() = ColorTables.MetroColorGeneratorParameters.GetAllPredefinedThemes()
        ' Themes whose name ContainsNoCase reports as containing "black" are dropped, and the
        ' filtered array is kept in m_TemplateListener for the lookup below.
        m_TemplateListener = metroTints.Where(Function(t) Not MappingItemStrategy.ContainsNoCase(t.ThemeName.ToString, "black")).ToArray
        ' The default entry is labelled with the DefaultText resource rather than the theme name,
        ' and it starts checked only when the caller passed that exact tint.
        Dim defaultItem As DevComponents.DotNetBar.ButtonItem = GetThemeButtonItem(DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light, My.Resources.DefaultText, (customTheme.HasValue AndAlso customTheme.Value.Equals(DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light)))
        If Not customTheme.HasValue Then
            ' The setting holds a ThemeName as written by themeChange_Executed; an empty value
            ' falls back to the theme named "Default".
            metroTintString = ServiceCollectionDescriptor.GetSetting(0, "MetroStyleTint")
            If String.IsNullOrEmpty(metroTintString) Then
                metroTintString = "Default"
            End If
            If Not String.IsNullOrEmpty(metroTintString) Then
                ' A stored name may carry an "alterix" prefix, which is stripped before the
                ' case-insensitive match. For example, "AlteRixDefault" lowercases to
                ' "alterixdefault", loses its first seven characters, and matches the theme whose
                ' lowercased name is "default".
                customTheme = m_TemplateListener.SingleOrDefault(Function(t) t.ThemeName.ToLower = If(metroTintString.ToLower.StartsWith("alterix"), metroTintString.ToLower.Substring("alterix".Length), metroTintString.ToLower))
                defaultItem.Checked = customTheme.Value.Equals(DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light)
            Else
                defaultItem.Checked = True
            End If
        End If
        ' Clearing first means each call rebuilds the submenu rather than appending to it. The
        ' default entry is added before the loop, so it is always SubItems(0), which
        ' AppCommandTheme_Executed relies on.
        customMetroTheme.SubItems.Clear()
        If defaultItem.Checked Then
            StyleManager.MetroColorGeneratorParameters = ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light
        End If
        customMetroTheme.SubItems.Add(defaultItem)
        For Each metroTint As ColorTables.MetroColorGeneratorParameters In m_TemplateListener
            Dim metroItemText As String = metroTint.ThemeName
            ' Visual Studio themes get no entry of their own; the Visual Studio 2012 Light tint is
            ' already present as the first, default entry.
            If metroTint.ThemeName.Contains("Visual Studio") Then Continue For
            ' The predefined theme named "Default" is shown as "Light Blue", which is also the
            ' text GetThemeButtonItem uses to start a new group.
            If metroItemText = "Default" Then
                metroItemText = "Light Blue"
            End If
            ' Entries are compared with customTheme by Equals; a matching entry is checked and
            ' also becomes the active StyleManager tint.
            Dim isChecked As Boolean = (customTheme.HasValue AndAlso metroTint.Equals(customTheme.Value))
            Dim themeButton As DevComponents.DotNetBar.ButtonItem = GetThemeButtonItem(metroTint, metroItemText, isChecked)
            If isChecked Then
                StyleManager.MetroColorGeneratorParameters = metroTint
            End If
            customMetroTheme.SubItems.Add(themeButton)
        Next
    End Sub

    ''' <summary>
    ''' Handles a click on any tint entry, whose CommandParameter carries the tint set in
    ''' GetThemeButtonItem. The tint's name is saved so LoadMetroTints can restore it, and its base
    ''' color is saved as an ARGB integer. Colors and tab style are then reapplied.
    ''' </summary>
    Private Sub themeChange_Executed(ByVal sender As Object, ByVal e As EventArgs) Handles themeChange.Executed
        Dim commandSource As DevComponents.DotNetBar.ICommandSource = CType(sender, DevComponents.DotNetBar.ICommandSource)
        Dim newTheme As ColorTables.MetroColorGeneratorParameters = CType(commandSource.CommandParameter, ColorTables.MetroColorGeneratorParameters)
        StyleManager.MetroColorGeneratorParameters = newTheme
        ServiceCollectionDescriptor.SaveSetting(0, "MetroStyleTint", newTheme.ThemeName)
        ServiceCollectionDescriptor.SaveSetting(0, "MetroStyleTintBase", newTheme.BaseColor.ToArgb())
        SetControlColors()
        WrapperWrapperDeSerializer.SetTabStyle(superTab)
    End Sub

    ''' <summary>
    ''' Handles style and color-tint commands. A String parameter must be an eStyle member name;
    ''' Enum.Parse throws on any other text, and the exception reaches AlgoSingletonProducer.Handle
    ''' before any repaint runs. A Color parameter changes only the global tint.
    ''' </summary>
    Private Sub AppCommandTheme_Executed(ByVal sender As Object, ByVal e As EventArgs) Handles AppCommandTheme.Executed
        Try
            Dim commandSource As ICommandSource = CType(sender, ICommandSource)
            If TypeOf commandSource.CommandParameter Is String Then
                ' The custom-color command returns here without saving anything or repainting.
                If commandSource.CommandParameter.ToString().Equals("settings_custom_color", StringComparison.InvariantCultureIgnoreCase) Then
                    Return
                End If
                Dim style As eStyle = CType(System.Enum.Parse(GetType(eStyle), commandSource.CommandParameter.ToString()), eStyle)
                StyleManager.Style = style
                ' Switching to Metro or OfficeMobile2014 resets the tint to Visual Studio 2012
                ' Light and checks the first submenu entry, which LoadMetroTints fills with that
                ' tint's default item.
                If style = eStyle.Metro OrElse style = eStyle.OfficeMobile2014 Then
                    StyleManager.MetroColorGeneratorParameters = ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light
                    If customMetroTheme.SubItems.Count > 0 Then
                        CType(customMetroTheme.SubItems(0), DevComponents.DotNetBar.ButtonItem).Checked = True
                    End If
                End If
                ' A new style wipes both saved tints, with the base color stored as zero and the
                ' tint names as empty strings, so a later restore starts from the style alone.
                ServiceCollectionDescriptor.SaveSetting(0, "Style", style.ToString())
                ServiceCollectionDescriptor.SaveSetting(0, "StyleTint", String.Empty)
                ServiceCollectionDescriptor.SaveSetting(0, "MetroStyleTintBase", 0)
                ServiceCollectionDescriptor.SaveSetting(0, "MetroStyleTint", String.Empty)
                ' The tint submenu is offered only for Metro styles other than
                ' VisualStudio2012Light. The custom-color button shows only when that submenu is
                ' hidden and the style is not VisualStudio2012Light. A non-Metro style therefore
                ' shows just the custom-color button, and VisualStudio2012Light shows neither.
                customMetroTheme.Visible = (style <> eStyle.VisualStudio2012Light AndAlso StyleManager.IsMetro(style))
                buttonStyleCustom.Visible = (style <> eStyle.VisualStudio2012Light AndAlso Not customMetroTheme.Visible)
            ElseIf TypeOf commandSource.CommandParameter Is Color Then
                StyleManager.ColorTint = CType(commandSource.CommandParameter, Color)
                ServiceCollectionDescriptor.SaveSetting(0, "StyleTint", StyleManager.ColorTint.ToArgb())
            End If
            ' These steps run for both String and Color parameters. The ribbon is laid out again
            ' before SetRibbonHeight measures it.
            SetControlColors()
            WrapperWrapperDeSerializer.SetTabStyle(superTab)
            RibbonThemes.RecalcLayout()
            RibbonThemes.PerformLayout()
            ribbonSettings.PerformLayout()
            SetRibbonHeight()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the checked state of the large-icons button and the five advanced-details view
    ''' buttons. The cursor returns to Default in Finally whether or not a step fails.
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
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private ReadOnly Property SelectedApp As SmartyApp
        Get
            ' Returns Nothing when no row is selected or when the selected model is not a
            ' SmartyApp.
            Return TryCast(ulist.SelectedObject, SmartyApp)
        End Get
    End Property

    Private ReadOnly Property OrderedApps As IEnumerable(Of SmartyApp)
        Get
            ' Returns the current selection sorted by Name and materialised as a list; Cast throws
            ' if any selected model is not a SmartyApp.
            Return ulist.SelectedObjects.Cast(Of SmartyApp).OrderBy(Function(a) a.Name).ToList()
        End Get
    End Property

    ''' <summary>
    ''' Asks for an HTML destination and writes the given entries with the list view's full
    ''' AllColumns set, hidden columns included. An empty path from GetPathToSaveFile ends the
    ''' method without writing anything.
    ''' </summary>
    Private Sub StartReport(ByVal title As String, ByVal listView As ObjectListView, ByVal entries As List(Of StatusWrapper), ByVal fileName As String)
        Try
            Dim path As String = ListenerSingletonConsumer.GetPathToSaveFile(Me, fileName, "HTML|*.html")
            If String.IsNullOrEmpty(path) Then Return
            IdentifierSerializer.AppsToHtmlFile(path, title, listView.AllColumns.ToArray(), entries)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            ' The cursor goes back to Default on every exit, including the early return for an
            ' empty path.
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Starts a background pass that refreshes the dates and sizes of every app. A call made while
    ''' the previous worker is still busy is ignored. Each pass gets a fresh BackgroundWorker, so
    ''' handlers from earlier runs never fire twice.
    ''' </summary>
    Private Sub StartGetSizesAndSaveInstalledWorker(ByVal isFullRefresh As Boolean, Optional ByVal appKeyToSelect As String = "", Optional ByVal silentRefresh As Boolean = False)
        Try
            If (helperListener IsNot Nothing) AndAlso (helperListener.IsBusy) Then
                Return
            End If
            helperListener = New BackgroundWorker()
            ' The refresh buttons and the hidden-components ribbon stay disabled until
            ' AfterRefreshDatesAndSizes enables them again, and the taskbar shows indeterminate
            ' progress in the meantime.
            btnRefresh.Enabled = False
            btnFullRefresh.Enabled = False
            btnCRefresh.Enabled = False
            ribbonHiddenComponents.Enabled = False
            StateItemStrategy.SetState(Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState.Indeterminate)
            ' DoWork runs RefreshDatesAndSizes on a thread-pool thread. RunWorkerCompleted then
            ' runs AfterRefreshDatesAndSizes with the parameters captured by these lambdas; it
            ' runs on the UI thread when the worker was started from that thread.
            AddHandler helperListener.DoWork, Sub()
                                                  RefreshDatesAndSizes(isFullRefresh)
                                              End Sub
            AddHandler helperListener.RunWorkerCompleted, Sub()
                                                              AfterRefreshDatesAndSizes(isFullRefresh, silentRefresh, appKeyToSelect)
                                                          End Sub
            helperListener.RunWorkerAsync()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Finishes a dates-and-sizes pass. It updates the rows of changed apps, clears their
    ''' NeedsRefresh flags, chooses which app to select, and enables the controls that
    ''' StartGetSizesAndSaveInstalledWorker disabled.
    ''' </summary>
    Private Sub AfterRefreshDatesAndSizes(ByVal isFullRefresh As Boolean, ByVal silentRefresh As Boolean, ByVal appKeyToSelect As String)
        Try
            If (readerListener) Then
                Return
            End If
            ' The selection is captured before any rows change, so it can be restored as a
            ' fallback at the end.
            Dim keyToSelect As String = If(SelectedApp Is Nothing, String.Empty, SelectedApp.Key)
            StateItemStrategy.SetState(Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState.NoProgress)
            If Not (isFullRefresh OrElse silentRefresh) Then
                ' On an ordinary refresh, changed apps that are not system components have their
                ' groups updated before their flags are cleared below.
                UpdateGroupsForItems(Struct.MapSpecification().Where(Function(a) (a.NeedsRefresh AndAlso Not a.IsSystemComponent)).ToList())
            End If
            Dim refreshNeeded As Boolean = False
            ' Recovered apps are revisited even without NeedsRefresh. On a normal refresh with no
            ' key from the caller, the first changed app that is not recovered, a system component
            ' or a Windows update becomes the selection target. Once that key is set, the
            ' non-empty check stops later apps from replacing it.
            For Each app In Struct.MapSpecification().Where(Function(a) (a.NeedsRefresh OrElse a.IsRecovered)).ToList()
                If Not isFullRefresh Then
                    ulist.UpdateObject(app)
                End If
                app.NeedsRefresh = False
                If Not (app.IsRecovered OrElse silentRefresh OrElse isFullRefresh OrElse (Not String.IsNullOrEmpty(appKeyToSelect))) AndAlso (Not app.IsSystemComponent) AndAlso (Not app.IsWindowsUpdate) Then
                    appKeyToSelect = app.Key
                End If
                ' Any changed app forces a filter rebuild unless the refresh is silent; when no
                ' app has changed, refreshNeeded stays False.
                refreshNeeded = Not silentRefresh
            Next
            If (refreshNeeded) Then
                ' With no new target, the app that was selected before the pass is selected again.
                If (String.IsNullOrEmpty(appKeyToSelect) AndAlso (Not String.IsNullOrEmpty(keyToSelect))) Then
                    appKeyToSelect = keyToSelect
                End If
                ' Forcing a new filter makes the list re-evaluate every model against the current
                ' display flags.
                SetDefaultFilter(True)
            End If
            btnRefresh.Enabled = True
            btnFullRefresh.Enabled = True
            btnCRefresh.Enabled = True
            ribbonHiddenComponents.Enabled = True
            CheckIfAllGroupsAreVisible()
            HideUnusedGroups()
            If Not (String.IsNullOrEmpty(appKeyToSelect)) Then
                ' SingleOrDefault throws if two apps share the key, and the handler below catches
                ' it; an unknown key leaves the selection as it is.
                Dim appToSelect As SmartyApp = (Struct.MapSpecification().SingleOrDefault(Function(a) (a.Key.Equals(appKeyToSelect))))
                If (appToSelect IsNot Nothing) Then
                    ' The selection is replaced rather than extended, and the row is scrolled into
                    ' view.
                    ulist.DeselectAll()
                    ulist.SelectObject(appToSelect)
                    ulist.EnsureModelVisible(appToSelect)
                End If
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Parallel.ForEach refreshes apps concurrently, and the two flags
    ''' are always opposite: a full refresh passes (False, True) and a normal one passes (True,
    ''' False). The save runs only after ForEach returns, once every app has been refreshed.
    ''' </summary>
    Private Sub RefreshDatesAndSizes(ByVal isFullRefresh As Boolean)
        Try
            Parallel.ForEach(Struct.MapSpecification(),
                Sub(app, loopState)
                    app.Refresh(Not isFullRefresh, isFullRefresh)
                End Sub)
            Struct.SaveAppsToDataFile()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies the search filter under a lock on descriptorListener, so overlapping triggers run
    ''' one at a time. The current app is deselected first, even when m_CandidateListener is False
    ''' and the filter step is skipped.
    ''' </summary>
    Private Sub SearchForApp()
        SyncLock descriptorListener
            Try
                DeselectApp()
                If (m_CandidateListener = False) Then
                    Return
                End If
                ' The clear-search button shows when there is search text, or when the size switch
                ' is on with a size above zero; with the switch on and a size of zero it stays
                ' hidden.
                buttonClearSearch.Visible = (Not String.IsNullOrEmpty(cmbSearch.Text)) OrElse (switchSize.Value AndAlso textTabSearchSize.Value > 0)
                SetSearchFilter()
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Installs an IndexerSingletonConsumer filter on the installed list. Without force, a new
    ''' filter is built only when none is present or when its MoveMethod and CancelMethod results no
    ''' longer match the negated m_IssuerListener and m_ListListener flags.
    ''' </summary>
    Private Sub SetDefaultFilter(Optional ByVal force As Boolean = False)
        Dim filter As IndexerSingletonConsumer = TryCast(ulist.ModelFilter, IndexerSingletonConsumer)
        If (force OrElse filter Is Nothing OrElse filter.MoveMethod() <> (Not m_IssuerListener) OrElse filter.CancelMethod() <> (Not m_ListListener)) Then
            ulist.ModelFilter = New IndexerSingletonConsumer(Not m_ListListener, Not m_IssuerListener)
        End If
    End Sub

    ''' <summary>
    ''' The menu font is applied before the list font; a failure in either is reported once and
    ''' skips any step left.
    ''' </summary>
    Private Sub LoadFonts()
        Try
            ApplyMenuFont()
            ApplyListFont()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Drops every app whose IsInRegistry is False from the collection and from its stored records,
    ''' and returns the dropped apps for the caller to update groups and history. A full refresh, a
    ''' missing collection or an empty one returns an empty list without touching anything, as does
    ''' an exception once it is reported.
    ''' </summary>
    Public Function RemoveDeletedApps(ByVal isFullRefresh As Boolean) As List(Of SmartyApp)
        Try
            If (isFullRefresh OrElse Struct.MapSpecification() Is Nothing OrElse Struct.MapSpecification().Any = False) Then
                Return New List(Of SmartyApp)
            End If
            ' ToList takes a snapshot, so removing apps from MapSpecification inside the loop does
            ' not disturb this enumeration.
            Dim appsToRemove As List(Of SmartyApp) = Struct.MapSpecification().Where(Function(app) (app.IsInRegistry = False)).ToList()
            If Not appsToRemove.Any Then
                Return New List(Of SmartyApp)
            End If
            Dim wereAppsUnbound As Boolean = False
            For Each app In appsToRemove
                ' Group bindings are saved once after the loop, and only if at least one app was
                ' actually unbound.
                If (TestCollectionDescriptor.UnBoundAppFromGroup(app.Key)) Then
                    wereAppsUnbound = True
                End If
                ' Each vanished app has its cached icon setting and its smarty registry entry
                ' removed before it leaves the collection.
                ServiceCollectionDescriptor.RemoveSetting("InstalledIcons", app.Key)
                DeleteFromSmartyRegistry(app.Key)
                Struct.MapSpecification().Remove(app)
                ProxySingletonProducer.CountIncompleteUninstalls()
            Next
            If (wereAppsUnbound) Then
                TestCollectionDescriptor.SaveAppToGroupsBounds()
            End If
            Return appsToRemove
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
        Return New List(Of SmartyApp)
    End Function

    ''' <summary>
    ''' Does nothing unless a watcher exists and m_FieldListener is True. StartCheckForNewAppsWorker
    ''' turns watcher events off before a scan and back on when the scan completes.
    ''' </summary>
    Private Sub SetRegistryWatcherEventEnabled(ByVal state As Boolean)
        If m_AttrListener IsNot Nothing AndAlso m_FieldListener Then
            m_AttrListener.CheckCollection(state)
        End If
    End Sub

    ''' <summary>
    ''' Scans for added and removed programs on a BackgroundWorker, under a lock on
    ''' _ComposerListener, and refuses to start while the previous scan is busy. Setup chooses
    ''' between a full rebuild, with the list hidden behind a progress ring, and an incremental
    ''' check that only disables the refresh buttons. Completion recounts programs, refreshes
    ''' labels, groups and history, and restores a selection.
    ''' </summary>
    Private Sub StartCheckForNewAppsWorker(Optional ByVal appKeyToSelect As String = "", Optional ByVal showNoNewAppsMessage As Boolean = True, Optional ByVal silentRefresh As Boolean = False)
        SyncLock _ComposerListener
            Try
                Dim shouldPerformFullRefresh As Boolean
                If (_CallbackListener IsNot Nothing) AndAlso (_CallbackListener.IsBusy) Then
                    Return
                End If
                SetRegistryWatcherEventEnabled(False)
                ' AndAlso binds tighter than OrElse, so this reads as (m_CandidateListener is
                ' False and the data file fails to load) or the Struct.m_Queue path is missing.
                ' For example, m_CandidateListener False, a file that loads and a path that exists
                ' give False here, and CloneCollection then decides below.
                shouldPerformFullRefresh = (m_CandidateListener = False AndAlso Not Struct.LoadAppsFromDataFile() OrElse (Not ListenerSingletonConsumer.PathExists(Struct.m_Queue)))
                ' The search is kept only for a silent refresh that is neither full nor run with
                ' m_CandidateListener False.
                If (Not silentRefresh OrElse shouldPerformFullRefresh OrElse (m_CandidateListener = False)) Then
                    ClearSearch()
                End If
                ' This is the first-load path. The list is hidden behind the progress ring,
                ' selection and icons are disabled, and the counters are hidden. The ring starts
                ' at 0 for a full rebuild and at 100 otherwise, and the app logo shows only during
                ' a full rebuild.
                If (shouldPerformFullRefresh OrElse (m_CandidateListener = False)) Then
                    If (Not shouldPerformFullRefresh) Then
                        shouldPerformFullRefresh = ThreadDeSerializer.CloneCollection()
                    End If
                    SetIconAccess(False, False)
                    ClearSelection()
                    StateItemStrategy.SetState(Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState.Normal)
                    ulist.Visible = False
                    CircularProgress.Visible = True
                    CircularProgress.Value = If(shouldPerformFullRefresh, 0, 100)
                    CircularProgress.AnimationSpeed = 40
                    txtCommand.Text = String.Empty
                    lblApplicationsInstalled.Visible = False
                    lblWindowsUpdates.Visible = False
                    lblPossibleBroken.Visible = False
                    lblSystemComponents.Visible = False
                    labelSnapshotsCount.Visible = False
                    picAppLogo.Visible = shouldPerformFullRefresh
                Else
                    ' An incremental check keeps the list visible and only blocks the refresh
                    ' buttons.
                    btnRefresh.Enabled = False
                    btnFullRefresh.Enabled = False
                    btnCRefresh.Enabled = False
                End If
                ' The status text distinguishes a first analysis, when there are no apps yet, from
                ' a check for new ones.
                barStatus.Text = If(Struct.MapSpecification() Is Nothing OrElse Struct.MapSpecification().Count = 0, My.Resources.Analyzing_installed_programs, My.Resources.Checking_for_new_applications)
                _CallbackListener = New BackgroundWorker() With {.WorkerReportsProgress = True}
                AddHandler _CallbackListener.ProgressChanged, Sub(sender, args)
                                                                  Dim img As Image = TryCast(args.UserState, Image)
                                                                  ' The reported value is treated as a position out of
                                                                  ' _AttributeListener, which becomes the ring's
                                                                  ' maximum; for example, 100 with _AttributeListener
                                                                  ' at 250 draws the ring at 100 of 250. Zero leaves
                                                                  ' the ring alone, and an Image in UserState replaces
                                                                  ' the logo.
                                                                  If args.ProgressPercentage > 0 Then
                                                                      CircularProgress.Maximum = _AttributeListener
                                                                      CircularProgress.Value = args.ProgressPercentage
                                                                      StateItemStrategy.ShowProgress(args.ProgressPercentage, _AttributeListener)
                                                                  End If
                                                                  If (img IsNot Nothing) Then
                                                                      picAppLogo.Image = img
                                                                  End If
                                                              End Sub
                AddHandler _CallbackListener.DoWork, Sub()
                                                         ' An incremental check reports 100 at once, before
                                                         ' UpdateInstalledApps makes its own reports.
                                                         If Not shouldPerformFullRefresh AndAlso m_CandidateListener Then
                                                             _CallbackListener.ReportProgress(100)
                                                         End If
                                                         ' The search is cleared only when
                                                         ' UpdateInstalledApps returns at least one new app.
                                                         Dim newApps As List(Of SmartyApp) = UpdateInstalledApps(_CallbackListener, shouldPerformFullRefresh)
                                                         If Not newApps.Any Then
                                                             Return
                                                         End If
                                                         ClearSearch()
                                                     End Sub
                AddHandler _CallbackListener.RunWorkerCompleted, Sub()
                                                                     ' Watcher events and icon access are enabled first,
                                                                     ' then the default filter is applied and the ring is
                                                                     ' hidden before the counts are rebuilt.
                                                                     SetRegistryWatcherEventEnabled(True)
                                                                     Dim foundSelected As Boolean = False
                                                                     SetIconAccess(True, False)
                                                                     StateItemStrategy.SetState(Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState.NoProgress)
                                                                     SetDefaultFilter()
                                                                     ulist.Visible = True
                                                                     CircularProgress.Value = 0
                                                                     CircularProgress.Visible = False
                                                                     ' A full refresh must reload the data file before
                                                                     ' any results are shown; if that load fails, the
                                                                     ' Else branch empties the collection and the list
                                                                     ' instead.
                                                                     If (shouldPerformFullRefresh = False) OrElse Struct.LoadAppsFromDataFile() Then
                                                                         Dim applicationsInstalled As Integer = Struct.MapSpecification().Count(Function(a) (Not a.IsWindowsUpdate AndAlso Not a.IsSystemComponent))
                                                                         lblApplicationsInstalled.Visible = True
                                                                         ' The singular text is used only for exactly one
                                                                         ' application; zero and larger counts take the
                                                                         ' plural form. System components and Windows updates
                                                                         ' are counted separately, and their labels are
                                                                         ' hidden at zero.
                                                                         lblApplicationsInstalled.Text = String.Format("{0} {1}", applicationsInstalled, If(applicationsInstalled = 1, My.Resources.Application_installed_text, My.Resources.Applications_installed_text))
                                                                         Dim systemComponentsNum As Integer = Struct.MapSpecification().Count(Function(a) (a.IsSystemComponent))
                                                                         lblSystemComponents.Text = BuildSystemComponentsText(systemComponentsNum)
                                                                         lblSystemComponents.Visible = (systemComponentsNum > 0)
                                                                         Dim windowsUpdates As Integer = Struct.MapSpecification().Count(Function(a) (a.IsWindowsUpdate))
                                                                         lblWindowsUpdates.Visible = (windowsUpdates > 0)
                                                                         lblWindowsUpdates.Text = BuildWindowsUpdatesText(windowsUpdates)
                                                                         ' Apps with an empty folder that are not Windows
                                                                         ' apps count as possibly broken: 1 uses
                                                                         ' Possible_One, and 2 or more use Possible_All.
                                                                         Dim possibleBroken As Integer = Struct.MapSpecification().Count(Function(a) a.IsEmptyFolder AndAlso Not a.IsWindowsApp)
                                                                         lblPossibleBroken.Visible = (possibleBroken > 0)
                                                                         lblPossibleBroken.Text = If(possibleBroken > 1, String.Format(My.Resources.Possible_All, possibleBroken), String.Format(My.Resources.Possible_One, possibleBroken))
                                                                         PrepareCommandsForApps(ulist.SelectedObjects.Cast(Of SmartyApp)())
                                                                         If msgName.Visible Then
                                                                             msgName.Close()
                                                                         End If
                                                                         Dim selected As Boolean = False
                                                                         ' When the list holds exactly one row, that row is
                                                                         ' selected and focused directly.
                                                                         If (ulist.GetItemCount = 1) Then
                                                                             Dim listItem As ListViewItem = ulist.GetItem(0)
                                                                             If (listItem IsNot Nothing) Then
                                                                                 If (Not listItem.Selected) Then
                                                                                     listItem.Selected = True
                                                                                     ulist.FocusedItem = listItem
                                                                                     selected = True
                                                                                 End If
                                                                             End If
                                                                         End If
                                                                         If (selected = False) Then
                                                                             ' Otherwise the fallback key comes from OrderedApps,
                                                                             ' which is the alphabetically first of the currently
                                                                             ' selected apps; with nothing selected there is no
                                                                             ' fallback.
                                                                             If appKeyToSelect = String.Empty AndAlso (Struct.MapSpecification().Count > 0) AndAlso OrderedApps.Any() Then
                                                                                 appKeyToSelect = OrderedApps(0).Key
                                                                             End If
                                                                             If Not String.IsNullOrEmpty(appKeyToSelect) Then
                                                                                 Dim appToSelect As SmartyApp = Struct.MapSpecification().SingleOrDefault(Function(a) a.Key.Equals(appKeyToSelect))
                                                                                 If (appToSelect IsNot Nothing) Then
                                                                                     ulist.SelectObject(appToSelect, True)
                                                                                 End If
                                                                             End If
                                                                         End If
                                                                     Else
                                                                         Struct.MapSpecification().Clear()
                                                                         ulist.ClearObjects()
                                                                         lblApplicationsInstalled.Visible = False
                                                                         lblSystemComponents.Visible = False
                                                                         lblWindowsUpdates.Visible = False
                                                                         lblPossibleBroken.Visible = False
                                                                         PrepareCommandsForApps(Nothing)
                                                                     End If
                                                                     ' RemoveDeletedApps returns an empty list on a full
                                                                     ' refresh, so this block only handles apps that
                                                                     ' vanished during an incremental check, updating
                                                                     ' their groups, history entries and
                                                                     ' incomplete-uninstall count.
                                                                     Dim unseenApps As List(Of SmartyApp) = RemoveDeletedApps(shouldPerformFullRefresh)
                                                                     If unseenApps.Any Then
                                                                         UpdateGroupsForItems(unseenApps)
                                                                         foundSelected = (unseenApps.Contains(ulist.SelectedObject))
                                                                         UpdateHistoryForApps(unseenApps, uhistorylist, False)
                                                                         ProxySingletonProducer.CountIncompleteUninstalls()
                                                                     End If
                                                                     ' Apps flagged NeedsRefresh are taken out of the
                                                                     ' list. When a removed app has the same publisher,
                                                                     ' its groups are copied onto the changed app.
                                                                     For Each alteredApp In Struct.MapSpecification().Where(Function(a) (a.NeedsRefresh))
                                                                         ulist.RemoveObject(alteredApp)
                                                                         foundSelected = (alteredApp.Equals(ulist.SelectedObject))
                                                                         Dim similarApp As SmartyApp = unseenApps.SingleOrDefault(Function(a) (a.PublisherName.Equals(alteredApp.PublisherName)))
                                                                         If (similarApp IsNot Nothing) Then
                                                                             CopyGroupsForApp(similarApp, alteredApp)
                                                                             HideCircularAndLabel(alteredApp)
                                                                         End If
                                                                     Next
                                                                     CheckIfAllGroupsAreVisible()
                                                                     HideUnusedGroups()
                                                                     PerformPostWorkerOperations()
                                                                     ' If no row is selected, focus moves to the first
                                                                     ' row in display order.
                                                                     If (foundSelected = False) AndAlso (ulist.SelectedObject Is Nothing) Then
                                                                         ulist.FocusedItem = ulist.GetNthItemInDisplayOrder(0)
                                                                     End If
                                                                     ' Only a full refresh records a Sentry breadcrumb
                                                                     ' and an info-level program_loaded message.
                                                                     If shouldPerformFullRefresh Then
                                                                         Const actionName As String = "program_loaded"
                                                                         SentrySdk.AddBreadcrumb("All programs are loaded.", "events", actionName)
                                                                         SentrySdk.CaptureMessage(actionName, SentryLevel.Info)
                                                                     End If
                                                                 End Sub
                _CallbackListener.RunWorkerAsync()
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End SyncLock
    End Sub
#End Region

End Class
End Namespace
