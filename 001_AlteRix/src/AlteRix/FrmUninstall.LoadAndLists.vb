' Builds the uninstall form when it loads, fills its three ObjectListViews, and keeps the
' uninstall history and startup list current. The Load handler captures the UI context and
' culture, then restores or discards saved form state depending on DPI. It initialises the helper
' subsystems and image lists, builds the uninstall and history columns, applies settings, and
' starts background work for new-app checks and the delete-later list. The startup list loads on a
' BackgroundWorker whose completion handler reads the shared StartupService.StartupItems.
' SetIconAccess and the completion handlers change controls, so they must run on the UI thread;
' SetIconAccess marshals itself there.
Imports System.ComponentModel
Imports System.Threading
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports Microsoft.WindowsAPICodePack.Shell
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports SmartyApp
Imports DisplayHelpers

Namespace AlteRix
Partial Public Class FrmUninstall
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    ''' <summary>
    ''' Records removed apps in the persistent uninstall history and, if the history panel is
    ''' expanded, shows them in the open list as well.
    ''' </summary>
    Private Sub AddAppsToUninstallHistory(removedApps As List(Of SmartyApp))
        Try
            ' Apps with a null or empty Name are dropped, so they reach neither the repository nor
            ' the visible list.
            Dim appsToAdd = removedApps.Where(Function(app) Not String.IsNullOrEmpty(app.Name)).ToList()

            appsToAdd.ForEach(Sub(a) Data.UninstallHistoryRepository.Add(Models.UninstallHistoryEntry.FromApp(a)))
            ' Save runs once after all adds rather than per app; if it throws, the Catch logs the
            ' error and the visible list is not updated.
            Data.UninstallHistoryRepository.Save()

            ' When the panel is collapsed, only the repository gets the entries; the list is not
            ' touched here.
            If _isExpanded Then
                uhistorylist.AddObjects(appsToAdd.Select(Function(a) Models.UninstallHistoryEntry.FromApp(a)).ToList())
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the UserAssist scan once; after _loadWorker is assigned, later calls start nothing.
    ''' </summary>
    Private Sub LoadUserAssistData(smartyApps As List(Of SmartyApp))
        Dim w As New UserAssistWorker(smartyApps)
        If _loadWorker Is Nothing Then
            _loadWorker = New BackgroundWorker With {.WorkerSupportsCancellation = True}
            ' DoWork runs on a thread-pool thread, so the handler must not touch controls
            ' directly.
            AddHandler _loadWorker.DoWork, AddressOf w.DoUserAssistWork
            AddHandler _loadWorker.RunWorkerCompleted,
                Sub(sender, e)
                    Try
                        ' A cancelled run leaves the rarely-used tab's visibility unchanged.
                        If e.Cancelled Then
                            Exit Sub
                        End If

                        ' The tab shows only if at least one app is not a system component, not a
                        ' Windows update, and flagged as rarely used. For example, if the only
                        ' rarely-used app is a Windows update, the tab stays hidden.
                        superTab.Tabs("TABGRPrare").Visible = Data.ApplicationsRepository.AllApps.ToList().Any(Function(app) Not app.IsSystemComponent AndAlso Not app.IsWindowsUpdate AndAlso app.IsRarelyUsed)
                    Catch ex As Exception
                        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
                    End Try
                End Sub
            _loadWorker.RunWorkerAsync()
        End If
    End Sub

    Private Sub StartupWorkerDoWorkCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
    End Sub

    ''' <summary>
    ''' Every step sits in one Try, so an exception in any call skips the rest of the
    ''' initialisation; the Catch only logs it.
    ''' </summary>
    Private Sub FrmUninstall_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Try
            ' Captured during Load on the UI thread, so later code can post work back to the form
            ' through this context.
            _uiContext = SynchronizationContext.Current

            ' Cached before the list views are built because the Version column's getter reads it
            ' to choose "→" or "-->".
            IsWindows7OrBetter = AppCore.ShellHelper.IsWindows7OrBetter

            AppCore.ShellHelper.UninstallForm = Me
            AppCore.ShellHelper.CurrentUiCulture = SmartyLang.GetCurrentUiCulture()
            ' The UI culture is set on the thread before languages, settings and list views load,
            ' so resource strings such as column headers use it.
            System.Threading.Thread.CurrentThread.CurrentUICulture = AppCore.ShellHelper.CurrentUiCulture

            ' If the DPI has changed, saved list state files are deleted instead of restoring form
            ' state, so layouts saved under another scale are not applied.
            If Not DpiScaler.DpiHasChanged Then
                SmartyFormStyles.LoadFormState(Me)
            Else
                SmartyFormStyles.DeleteListStateFiles()
            End If

            SlidePanel.IsOpen = False
            SlidePanel.UsesBlockingAnimation = True

            VersionInfo.InitVersion()
            SmartyFiles.InitSmartyFiles()
            AlteRix.Library.SpecialFolders.Init()
            Bootstrap.AppDiscovery.Init()

            ' Image lists are set up before InitListViews, which assigns imgGroups to ulist as its
            ' group image list.
            InitImageLists()
            LoadRibbonIcons()

            AppCore.ShellHelper.CheckOldSettings()
            AppCore.ShellHelper.CheckAssociationKey()
            AppCore.ShellHelper.AddToContextMenu()

            LoadStyle()
            ' Groups load before the list views are built; the uninstall list's group column
            ' formats its values through GroupColumnGroupFormatter.
            LoadGroups()
            InitListViews()
            LoadUiLanguage()
            LoadSettings()
            LoadFonts()
            SetBottomBarText()

            SmartyLang.LoadLanguages(comboLanguage)

            StartCheckForNewAppsWorker("", False, False)

            AddHandler ExpandablePanel.TitlePanel.MarkupLinkClick, AddressOf ExpandablePanel_MarkupLinkClick

            ' The delete-later check runs on a thread-pool task so Load does not wait for it;
            ' exceptions thrown inside the task are not seen by this method's Catch.
            Task.Factory.StartNew(Sub()
                                      SmartyDeleteLater.CheckDeleteLaterList()
                                  End Sub)

            ' The refresh worker is only created and wired here; nothing in this method starts it.
            _refreshWorker = New BackgroundWorker
            AddHandler _refreshWorker.DoWork, AddressOf UpdateWorkerDoWork
            AddHandler _refreshWorker.RunWorkerCompleted, AddressOf UpdateWorkerDoWorkCompleted

            buttonVersion.Image = DpiScaler.GetImage("logo", UI.UiImageSize.Tiny_16)
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables the main input controls together, for example while an operation is
    ''' running.
    ''' </summary>
    Public Sub SetIconAccess(isEnabled As Boolean, Optional exceptTrialBar As Boolean = False)
        If InvokeRequired Then
            ' When called from a worker thread, the same call is queued on the UI thread with
            ' BeginInvoke and this call returns at once, before the controls change.
            BeginInvoke(New VoidCallback(Sub() SetIconAccess(isEnabled, exceptTrialBar)))
            Exit Sub
        End If

        Try
            itemPanelSearch.Enabled = isEnabled
            tabHome.Enabled = isEnabled
            tabTools.Enabled = isEnabled
            tabHelp.Enabled = isEnabled
            tabView.Enabled = isEnabled
            buttonVersion.Enabled = isEnabled
            buttonVersion.Enabled = isEnabled
            ribbonGeneral.Enabled = isEnabled
            ribbonSettings.Enabled = isEnabled
            RibbonTools.Enabled = isEnabled
            textComments.Enabled = isEnabled
            txtCommand.Enabled = isEnabled
            ' With exceptTrialBar set, the license button keeps its current state while everything
            ' else is toggled.
            If Not exceptTrialBar Then
                buttonIhaveLicense.Enabled = isEnabled
            End If
            ribbonStartup.Enabled = isEnabled
            txtCommand.Enabled = isEnabled
            superTab.Enabled = isEnabled
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub


#Region "Startup"

    ''' <summary>
    ''' Disables the refresh button and, if no load is running, starts a fresh worker; the
    ''' completion handler re-enables the button.
    ''' </summary>
    Private Sub ReloadStartupList()
        buttonStartRefresh.Enabled = False
        ' While a previous load is still busy, no second worker starts. The button stays disabled
        ' until that load completes.
        If _exportWorker Is Nothing OrElse Not _exportWorker.IsBusy Then
            _exportWorker = New BackgroundWorker
            AddHandler _exportWorker.DoWork, AddressOf StartupListLoadWorkerDoWork
            AddHandler _exportWorker.RunWorkerCompleted, AddressOf StartupListLoadWorkerCompleted
            _exportWorker.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' GetItems fills the shared StartupService.StartupItems. The completion handler reads that
    ''' property, not e.Result.
    ''' </summary>
    Private Sub StartupListLoadWorkerDoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        StartupHelpers.StartupService.GetItems(Data.ApplicationsRepository.AllApps.ToList(), False)
    End Sub

    Private Sub StartupListLoadWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        ' On failure the error is logged and the button re-enabled, so the user can retry.
        If e.Error IsNot Nothing Then
            ErrorHandling.ErrorLog.Handle(e.Error, Nothing, True, Nothing)
            buttonStartRefresh.Enabled = True
            Return
        End If
        ' If no items were produced, the method returns here, before the button is re-enabled.
        If StartupHelpers.StartupService.StartupItems Is Nothing Then Exit Sub

        ' Entries with a null or empty Name are left out of the list.
        startlist.SetObjects(StartupHelpers.StartupService.StartupItems.Where(Function(item) Not String.IsNullOrEmpty(item.Name)))
        ' Any active filter is removed and the search box cleared, so a filter from the previous
        ' load does not hide the new items.
        If Not startlist.ModelFilter Is Nothing Then
            startlist.ModelFilter = Nothing
            ClearSearch()
        End If

        buttonStartRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Image getter for the startup list: it returns the item's Key as an image key and adds the
    ''' item's icons the first time that key is seen.
    ''' </summary>
    Private Function GetStartupAppImage(ByVal o As Object) As String
        Dim st As StartupManager.StartupItem = DirectCast(o, StartupManager.StartupItem)
        Dim imgIndex As String = st.Key
        ' Only imgStBig is checked, but both lists get the same key together, so they stay in
        ' step. A second item with the same Key reuses the icons added for the first.
        If Not imgStBig.Images.ContainsKey(imgIndex) Then
            Dim bigIcon As Image = st.Icon32
            Dim smallIcon As Image = st.Icon16
            imgStSmall.Images.Add(imgIndex, smallIcon)
            imgStBig.Images.Add(imgIndex, bigIcon)
        End If
        Return imgIndex
    End Function

#End Region

    ''' <summary>
    ''' Builds both app lists from settings, restores the uninstall list's saved state, then applies
    ''' the saved view.
    ''' </summary>
    Private Sub InitListViews()
        Try
            ' On Windows XP, all three lists get the custom header style.
            If AppCore.ShellHelper.IsWindowsXP Then
                SmartyFormStyles.SetCustomHeaderStyle(ulist)
                SmartyFormStyles.SetCustomHeaderStyle(uhistorylist)
                SmartyFormStyles.SetCustomHeaderStyle(startlist)
            End If

            ' The AutoFitColumns setting controls whether columns share free space by proportion;
            ' the switch is set to match it.
            Dim autoSizeColumns As Boolean = SmartyUtils.ToBool(SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "AutoFitColumns"))
            switchAutosizeColumns.Value = autoSizeColumns

            InitUninstallList(autoSizeColumns)
            InitUninstallHistoryList(autoSizeColumns)

            Dim currentView As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "View")
            Dim viewEnum As AppViews = AppViews.LargeIconsDetails
            Dim viewGroups As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "ViewGroups")
            ' An empty or missing ViewGroups setting turns grouping on; otherwise ToBool decides.
            Dim groups As Boolean = String.IsNullOrEmpty(viewGroups) OrElse SmartyUtils.ToBool(viewGroups)

            ' "0", "1" and "2" map to Icons, LargeIconsDetails and SmallIconsDetails. Any other
            ' value, or an empty one, keeps LargeIconsDetails.
            If Not String.IsNullOrEmpty(currentView) Then
                Select Case currentView
                    Case "0"
                        viewEnum = AppViews.Icons
                    Case "1"
                        viewEnum = AppViews.LargeIconsDetails
                    Case "2"
                        viewEnum = AppViews.SmallIconsDetails
                End Select
            End If
            ' Saved column state is restored before SetView applies the chosen view and grouping.
            SmartyFormStyles.RestoreListViewState(ulist)
            SetView(viewEnum, groups, False)

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            itemPanelSearch.BringToFront()
            ulist.BringToFront()
            uhistorylist.BringToFront()
            startlist.BringToFront()
            SlidePanel.BringToFront()
        End Try
    End Sub

    ''' <summary>
    ''' Defines the columns of the installed-apps list, with widths scaled to the current DPI.
    ''' </summary>
    Private Sub InitUninstallList(autosizeColumns As Boolean)
        With ulist
            ' Rows are four pixels taller than the system icon height.
            .RowHeight = SystemInformation.IconSize.Height + 4

            .AllColumns.Clear()

            .SortGroupItemsByPrimaryColumn = False

            Dim olvName As New OLVColumn(My.Resources.Resources.Name, "Name") With {.UseInitialLetterForGroup = True, .ImageGetter = AddressOf GetAppImage}
            olvName.IsTileViewColumn = True
            olvName.MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(150)
            olvName.Width = DpiScaler.ScaleIntToCurrentDpi(300)
            ' With auto-fit, free space is shared by FreeSpaceProportion. The proportions are 20,
            ' 10, 10, 8, 7, 7, 15 and 10, totalling 87. With 870 spare pixels, Name gains 200 and
            ' Publisher 100.
            If autosizeColumns Then
                olvName.FillsFreeSpace = True
                olvName.FreeSpaceProportion = 20
            End If
            .AllColumns.Add(olvName)

            Dim olvPublisher As OLVColumn = New OLVColumn(My.Resources.Resources.Publisher, "Publisher") With {.MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(20), .AspectToStringConverter = AddressOf ListViewFormatters.FormatString, .Width = DpiScaler.ScaleIntToCurrentDpi(150)}
            If autosizeColumns Then
                olvPublisher.FillsFreeSpace = True
                olvPublisher.FreeSpaceProportion = 10
            End If
            .AllColumns.Add(olvPublisher)


            Dim olvWeb As OLVColumn = New OLVColumn(My.Resources.Resources.Web_site, "WebInformationLink") With {
                .Width = DpiScaler.ScaleIntToCurrentDpi(150)
            }
            If autosizeColumns Then
                olvWeb.FillsFreeSpace = True
                olvWeb.FreeSpaceProportion = 10
            End If
            olvWeb.Hyperlink = True

            olvWeb.MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(50)

            .AllColumns.Add(olvWeb)

            Dim olvSize As OLVColumn = New OLVColumn(My.Resources.Resources.Size, "Size") With {
                .AspectToStringConverter = AddressOf ListViewFormatters.GetFormattedSize,
                .GroupKeyGetter = Function(a) ListViewFormatters.GetSize(a),
                .GroupKeyToTitleConverter = AddressOf ListViewFormatters.SizeGroupKeyToTitle,
                .Width = DpiScaler.ScaleIntToCurrentDpi(100)
            }

            If autosizeColumns Then
                olvSize.FillsFreeSpace = True
                olvSize.FreeSpaceProportion = 8
            End If

            olvSize.IsTileViewColumn = True
            olvSize.MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(40)
            .AllColumns.Add(olvSize)


            Dim olvVersion As OLVColumn = New OLVColumn(My.Resources.Resources.Version, "Version") With {
                .AspectToStringConverter = AddressOf ListViewFormatters.FormatString,
                .Width = DpiScaler.ScaleIntToCurrentDpi(100),
                .AspectGetter = Function(a)
                                    Dim app As SmartyApp = TryCast(a, SmartyApp)
                                    If app Is Nothing Then Return String.Empty
                                    Return If(String.IsNullOrEmpty(app.PreviousVersion), app.Version, app.PreviousVersion & " " & If(IsWindows7OrBetter, "→", "-->") & " " & app.Version)
                                End Function}

            If autosizeColumns Then
                olvVersion.FillsFreeSpace = True
                olvVersion.FreeSpaceProportion = 7
            End If
            ' Sorting and grouping are off because the displayed text can be a composite string,
            ' not a single version.
            olvVersion.Sortable = False
            olvVersion.Groupable = False

            olvVersion.MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(30)
            olvVersion.IsTileViewColumn = True
            .AllColumns.Add(olvVersion)

            ' Groups apps by installed month and year, with titles from DateGroupKeyToTitle.
            Dim olvDateIn As OLVColumn = New OLVColumn(My.Resources.Resources.Installed, "InstalledDate") With {
                .GroupKeyGetter = Function(a) ListViewFormatters.GetInstalledMonthAndYear(a),
                .GroupKeyToTitleConverter = AddressOf ListViewFormatters.DateGroupKeyToTitle,
                .Width = DpiScaler.ScaleIntToCurrentDpi(100)
            }

            If autosizeColumns Then
                olvDateIn.FillsFreeSpace = True
                olvDateIn.FreeSpaceProportion = 7
            End If
            ' With DataType Date, values show in the culture's short date format.
            olvDateIn.AspectToStringFormat = "{0:d}"
            olvDateIn.MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(50)
            olvDateIn.DataType = GetType(Date)
            .AllColumns.Add(olvDateIn)

            ' Kept in a field because it is also the primary sort column, and other code on the
            ' form can refer to it.
            _groupColumn = New OLVColumn(My.Resources.Resources.Group, "GroupId")

            If autosizeColumns Then
                _groupColumn.FillsFreeSpace = True
                _groupColumn.FreeSpaceProportion = 15
            End If
            _groupColumn.AspectToStringConverter = AddressOf ListViewFormatters.GroupKeyToTitle
            _groupColumn.GroupFormatter = AddressOf GroupColumnGroupFormatter

            _groupColumn.Width = DpiScaler.ScaleIntToCurrentDpi(150)
            .AllColumns.Add(_groupColumn)

            Dim olvInstallLocation As OLVColumn = New OLVColumn(My.Resources.Resources.Install_Location, "InstallLocation")

            If autosizeColumns Then
                olvInstallLocation.FillsFreeSpace = True
                olvInstallLocation.FreeSpaceProportion = 10
            End If

            olvInstallLocation.Hyperlink = True

            olvInstallLocation.GroupFormatter = AddressOf ListViewFormatters.InstallLocationColumnGroupFormatter
            ' Install locations are grouped by drive path, with titles and group formatting from
            ' ListViewFormatters.
            olvInstallLocation.GroupKeyGetter = AddressOf ListViewFormatters.GetDrivePath
            olvInstallLocation.GroupKeyToTitleConverter = AddressOf ListViewFormatters.InstallLocationGroupKeyToTitle

            olvInstallLocation.MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(40)
            olvInstallLocation.Width = DpiScaler.ScaleIntToCurrentDpi(160)
            .AllColumns.Add(olvInstallLocation)

            .TileSize = New Size(DpiScaler.ScaleIntToCurrentDpi(200), DpiScaler.ScaleIntToCurrentDpi(60))

            .GroupImageList = imgGroups
            .Dock = DockStyle.Fill

            ' The primary sort is the group column, and SortGroupItemsByPrimaryColumn is False, so
            ' items within a group are not re-sorted by it.
            .PrimarySortColumn = _groupColumn

            .RebuildColumns()
            ' Built hidden; this method does not make it visible.
            .Visible = False
        End With
    End Sub

    ''' <summary>
    ''' Defines the uninstall-history list. It shares most uninstall-list columns, but its columns
    ''' have no explicit widths and it adds an uninstall-date column.
    ''' </summary>
    Private Sub InitUninstallHistoryList(autosizeColumns As Boolean)
        With uhistorylist
            .RowHeight = SystemInformation.IconSize.Height + 4

            .AllColumns.Clear()

            .SortGroupItemsByPrimaryColumn = False

            Dim olvName As New OLVColumn(My.Resources.Resources.Name, "Name") With {.UseInitialLetterForGroup = True, .ImageGetter = AddressOf GetAppImage}
            olvName.IsTileViewColumn = True
            olvName.MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(150)
            If autosizeColumns Then
                olvName.FillsFreeSpace = True
                olvName.FreeSpaceProportion = 20
            End If
            .AllColumns.Add(olvName)


            ' Uninstall dates show through FormatString, not a date format string.
            Dim olvUninstallDate As OLVColumn = New OLVColumn(My.Resources.Resources.UninstallDate, "UninstallDate") With {.MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(20), .AspectToStringConverter = AddressOf ListViewFormatters.FormatString}
            If autosizeColumns Then
                olvUninstallDate.FillsFreeSpace = True
                olvUninstallDate.FreeSpaceProportion = 13
            End If
            .AllColumns.Add(olvUninstallDate)


            Dim olvPublisher As OLVColumn = New OLVColumn(My.Resources.Resources.Publisher, "Publisher") With {.MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(20), .AspectToStringConverter = AddressOf ListViewFormatters.FormatString}

            If autosizeColumns Then
                olvPublisher.FillsFreeSpace = True
                olvPublisher.FreeSpaceProportion = 10
            End If
            .AllColumns.Add(olvPublisher)


            Dim olvWeb As OLVColumn = New OLVColumn(My.Resources.Resources.Web_site, "WebInformationLink")
            If autosizeColumns Then
                olvWeb.FillsFreeSpace = True
                olvWeb.FreeSpaceProportion = 10
            End If
            olvWeb.Hyperlink = True

            olvWeb.MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(50)

            .AllColumns.Add(olvWeb)

            Dim olvVersion As OLVColumn = New OLVColumn(My.Resources.Resources.Version, "Version") With {.AspectToStringConverter = AddressOf ListViewFormatters.FormatString}

            If autosizeColumns Then
                olvVersion.FillsFreeSpace = True
                olvVersion.FreeSpaceProportion = 7
            End If
            olvVersion.Sortable = False
            olvVersion.Groupable = False

            olvVersion.MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(30)
            olvVersion.IsTileViewColumn = True
            .AllColumns.Add(olvVersion)

            Dim olvDateIn As OLVColumn = New OLVColumn(My.Resources.Resources.Installed, "InstalledDate") With {
                .GroupKeyGetter = Function(a) ListViewFormatters.GetInstalledMonthAndYear(a),
                .GroupKeyToTitleConverter = AddressOf ListViewFormatters.DateGroupKeyToTitle
            }

            If autosizeColumns Then
                olvDateIn.FillsFreeSpace = True
                olvDateIn.FreeSpaceProportion = 7
            End If
            olvDateIn.AspectToStringFormat = "{0:d}"

            olvDateIn.MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(50)
            olvDateIn.DataType = GetType(Date)

            .AllColumns.Add(olvDateIn)

            Dim olvInstallLocation As OLVColumn = New OLVColumn(My.Resources.Resources.Install_Location, "InstallLocation")

            If autosizeColumns Then
                olvInstallLocation.FillsFreeSpace = True
                olvInstallLocation.FreeSpaceProportion = 10
            End If

            olvInstallLocation.GroupFormatter = AddressOf ListViewFormatters.InstallLocationColumnGroupFormatter
            olvInstallLocation.GroupKeyGetter = AddressOf ListViewFormatters.GetDrivePath
            olvInstallLocation.GroupKeyToTitleConverter = AddressOf ListViewFormatters.InstallLocationGroupKeyToTitle

            olvInstallLocation.MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(40)
            .AllColumns.Add(olvInstallLocation)

            .LargeImageList = imageBigHistory
            .SmallImageList = imageSmallHistory
            .Dock = DockStyle.Fill
            ' Fixed to Details view with its own image lists, independent of the view setting
            ' applied to the uninstall list.
            .View = View.Details

            ' Sorted by uninstall date, newest first, with grouping off.
            .PrimarySortColumn = olvUninstallDate
            .Sorting = Windows.Forms.SortOrder.Descending
            .ShowGroups = False

            .TintSortColumn = True

            .RebuildColumns()
            .Visible = False
        End With
        ' _isHistoryLoaded is set to the inverse of RestoreListViewState's result, so it is True
        ' exactly when restoring saved state returns False.
        _isHistoryLoaded = Not SmartyFormStyles.RestoreListViewState(uhistorylist)
    End Sub

End Class
End Namespace
