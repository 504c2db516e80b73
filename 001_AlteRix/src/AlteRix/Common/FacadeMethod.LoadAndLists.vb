' Builds and fills the form's three ObjectListView lists: installed programs (ulist), uninstall
' history (uhistorylist) and startup entries (startlist). InitListViews reads the general settings
' and passes the auto-fit flag to InitUninstallList and InitUninstallHistoryList, which define the
' columns. It then restores the saved list state and applies the stored view. Row icons come from
' the ImageGetter callbacks GetAppImage and GetStartupAppImage, which cache images by key in
' paired small and large ImageLists. The startup list is loaded on a BackgroundWorker, and its
' completion handler fills the list. SetIconAccess switches the ribbon, tab and search controls on
' or off together.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.Editors
Imports Microsoft.Win32
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Models
Imports AlteRix.Producers
Imports AlteRix.Serialization
Imports AlteRix.StartupManager
Imports AlteRix.Strategies

Namespace AlteRix.Common
Partial Public Class FacadeMethod
    Inherits MetroAppForm

    ''' <summary>
    ''' Enables or disables the main interactive controls as one unit. When exceptTrialBar is True,
    ''' buttonIhaveLicense keeps its current state. When called from a non-UI thread, the work is
    ''' queued to SetListsEnable through BeginInvoke and the method returns at once, so nothing is
    ''' changed synchronously on that path.
    ''' </summary>
    Public Sub SetIconAccess(isEnabled As Boolean, Optional exceptTrialBar As Boolean = False)
        If InvokeRequired Then
            BeginInvoke(Sub()
                            SetListsEnable(isEnabled, exceptTrialBar)
                        End Sub)
            Return
        End If

        ' Any exception from setting a control property is passed to the shared handler rather
        ' than thrown to the caller.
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
            If Not exceptTrialBar Then
                buttonIhaveLicense.Enabled = isEnabled
            End If
            ribbonStartup.Enabled = isEnabled
            txtCommand.Enabled = isEnabled
            superTab.Enabled = isEnabled
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Worker for the startup-list load. The field is kept so that ReloadStartupList can see
    ''' whether a load is still running.
    ''' </summary>
    Private m_ResolverListener As BackgroundWorker

    ''' <summary>
    ''' Starts a background reload of the startup list. The refresh button is disabled first. If a
    ''' previous worker is still busy, the method returns and that running load re-enables the
    ''' button when it completes. Otherwise a fresh worker is created each time, with its handlers
    ''' attached, and then started.
    ''' </summary>
    Private Sub ReloadStartupList()
        buttonStartRefresh.Enabled = False
        If m_ResolverListener IsNot Nothing Then
            If m_ResolverListener.IsBusy Then
                Return
            End If
        End If
        m_ResolverListener = New System.ComponentModel.BackgroundWorker()
        AddHandler m_ResolverListener.DoWork, New System.ComponentModel.DoWorkEventHandler(AddressOf StartupListLoadWorkerDoWork)
        AddHandler m_ResolverListener.RunWorkerCompleted, New System.ComponentModel.RunWorkerCompletedEventHandler(AddressOf StartupListLoadWorkerCompleted)
        m_ResolverListener.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Runs on a worker thread. It materialises the items from Struct.MapSpecification into a list
    ''' and hands them to MessageWrapper.GetItems. The result is not returned through e; the
    ''' completion handler reads it back from MessageWrapper.ConnectCollection.
    ''' </summary>
    Private Sub StartupListLoadWorkerDoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim items = Struct.MapSpecification().ToList()
        MessageWrapper.GetItems(items, False)
    End Sub

    ''' <summary>
    ''' Fills startlist from MessageWrapper.ConnectCollection, skipping entries whose Name is null
    ''' or empty. If the collection is Nothing, the list is not touched and the refresh button stays
    ''' disabled.
    ''' </summary>
    Private Sub StartupListLoadWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If MessageWrapper.ConnectCollection() IsNot Nothing Then
            startlist.SetObjects(MessageWrapper.ConnectCollection().Where(Function(item)
                                                                              Return Not String.IsNullOrEmpty(item.Name)
                                                                          End Function))
            ' An active filter is dropped and the search box cleared, so that newly loaded rows
            ' are not hidden by the old search text.
            If startlist.ModelFilter IsNot Nothing Then
                startlist.ModelFilter = Nothing
                ClearSearch()
            End If
            buttonStartRefresh.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' ImageGetter for the startup list. It uses the item's Key as the image key and adds the 16
    ''' and 32 pixel icons to the two startup ImageLists on first use only. Only the large list is
    ''' checked for the key, so the two lists are expected to stay in step.
    ''' </summary>
    Private Function GetStartupAppImage(ByVal o As Object) As String
        Dim item As StartupItem = o
        Dim dictKey As String = item.Key
        If Not imgStBig.Images.ContainsKey(dictKey) Then
            Dim big As Image = item.Icon32
            Dim small As Image = item.Icon16
            imgStSmall.Images.Add(dictKey, small)
            imgStBig.Images.Add(dictKey, big)
        End If
        Return dictKey
    End Function

    ''' <summary>
    ''' Sets up all list views once. The header style is applied when MethodSerializer.PatchRecord
    ''' returns True. The auto-fit setting then drives the column layout of both program lists.
    ''' After that, ulist's saved state is restored and the stored view and grouping are applied
    ''' through SetView.
    ''' </summary>
    Private Sub InitListViews()
        Try
            If MethodSerializer.PatchRecord() Then

                WrapperWrapperDeSerializer.SetCustomHeaderStyle(ulist)
                WrapperWrapperDeSerializer.SetCustomHeaderStyle(uhistorylist)
                WrapperWrapperDeSerializer.SetCustomHeaderStyle(startlist)
            End If
            Dim autosizeColumns As Boolean = MappingItemStrategy.ToBool(ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "AutoFitColumns"))

            switchAutosizeColumns.Value = autosizeColumns
            InitUninstallList(autosizeColumns)
            InitUninstallHistoryList(autosizeColumns)
            Dim settingsView = ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "View")
            Dim selectedView As StreamReadOperationOptimization = StreamReadOperationOptimization.Details
            Dim groups = ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "ViewGroups")
            ' Grouping is on by default. An empty ViewGroups setting counts as True, and only a
            ' stored value that converts to False turns it off.
            Dim groupsOn As Boolean = String.IsNullOrEmpty(groups) OrElse MappingItemStrategy.ToBool(groups)
            ' The stored View setting maps "0" to Simple, "1" to Details and "2" to Tile. An empty
            ' or unrecognised value keeps the Details default.
            If Not String.IsNullOrEmpty(settingsView) Then
                Select Case settingsView
                    Case "0"
                        selectedView = StreamReadOperationOptimization.Simple
                    Case "1"
                        selectedView = StreamReadOperationOptimization.Details
                    Case "2"
                        selectedView = StreamReadOperationOptimization.Tile
                End Select
            End If

            WrapperWrapperDeSerializer.RestoreListViewState(ulist)
            SetView(selectedView, groupsOn, False)

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            ' This runs even after an error. Each BringToFront moves that control to the top of
            ' the z-order, so the later calls win: SlidePanel ends on top, above startlist,
            ' uhistorylist, ulist and the search panel.
            itemPanelSearch.BringToFront()
            ulist.BringToFront()
            uhistorylist.BringToFront()
            startlist.BringToFront()
            SlidePanel.BringToFront()
        End Try
    End Sub

    ''' <summary>
    ''' Defines the columns of the installed-programs list. All widths pass through
    ''' ScaleIntToCurrentDpi so that they follow the display scaling. When autosizeColumns is set,
    ''' each column also gets a FreeSpaceProportion. ObjectListView shares spare width in those
    ''' ratios: the weights here total 87, so the name column receives 20/87 of any free space.
    ''' </summary>
    Private Sub InitUninstallList(ByVal autosizeColumns As Boolean)
        With ulist
            ' Rows are 4 pixels taller than the system icon size; with 32 pixel icons, a row is 36
            ' pixels high.
            .RowHeight = SystemInformation.IconSize.Height + 4

            .AllColumns.Clear()
            .SortGroupItemsByPrimaryColumn = False

            ' Groups by the first letter of the name, and also supplies each row's icon key
            ' through GetAppImage.
            Dim nameCol As New OLVColumn(My.Resources.Name, "Name") With {
                .UseInitialLetterForGroup = True,
                .ImageGetter = AddressOf GetAppImage,
                .IsTileViewColumn = True
            }
            nameCol.MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(150)
            nameCol.Width = ThreadDeSerializer.ScaleIntToCurrentDpi(300)
            If autosizeColumns Then
                nameCol.FillsFreeSpace = True
                nameCol.FreeSpaceProportion = 20
            End If
            .AllColumns.Add(nameCol)

            Dim publisherColumn As New OLVColumn(My.Resources.Publisher, "Publisher")
            publisherColumn.MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(20)
            publisherColumn.AspectToStringConverter = AddressOf PropertySingletonConsumer.FormatString
            publisherColumn.Width = ThreadDeSerializer.ScaleIntToCurrentDpi(150)
            If autosizeColumns Then
                publisherColumn.FillsFreeSpace = True
                publisherColumn.FreeSpaceProportion = 10
            End If
            .AllColumns.Add(publisherColumn)


            Dim linkColumn As New OLVColumn(My.Resources.Web_site, "WebInformationLink")
            linkColumn.Width = ThreadDeSerializer.ScaleIntToCurrentDpi(150)
            If autosizeColumns Then
                linkColumn.FillsFreeSpace = True
                linkColumn.FreeSpaceProportion = 10
            End If
            linkColumn.Hyperlink = True
            linkColumn.MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(50)
            .AllColumns.Add(linkColumn)
            ' Size values are shown through a formatter, and their group key and group title come
            ' from separate size-bucketing helpers.
            Dim sizeColumn As New OLVColumn(My.Resources.Size, "Size") With {
                 .AspectToStringConverter = AddressOf PropertySingletonConsumer.GetFormattedSize,
                                                                    .GroupKeyGetter = AddressOf PropertySingletonConsumer.GetSize
                                                                }
            sizeColumn.GroupKeyToTitleConverter = AddressOf PropertySingletonConsumer.SizeGroupKeyToTitle
            sizeColumn.Width = ThreadDeSerializer.ScaleIntToCurrentDpi(100)
            If autosizeColumns Then
                sizeColumn.FillsFreeSpace = True
                sizeColumn.FreeSpaceProportion = 8
            End If
            sizeColumn.IsTileViewColumn = True
            sizeColumn.MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(40)
            .AllColumns.Add(sizeColumn)
            Dim versionColumn As New OLVColumn(My.Resources.Version, "Version")
            versionColumn.AspectToStringConverter = AddressOf PropertySingletonConsumer.FormatString

            versionColumn.Width = ThreadDeSerializer.ScaleIntToCurrentDpi(100)
            ' Shows the version, or "previous → current" when PreviousVersion is set. For example,
            ' 1.2 updated to 1.3 gives "1.2 → 1.3", or "1.2 --> 1.3" when _DecoratorListener is
            ' False. Non-app rows get an empty string.
            versionColumn.AspectGetter = Function(a As Object) As Object
                                             Dim app = TryCast(a, SmartyApp)
                                             If app Is Nothing Then
                                                 Return String.Empty
                                             End If
                                             Return If(String.IsNullOrEmpty(app.PreviousVersion), app.Version, app.PreviousVersion & " " & If(_DecoratorListener, "→", "-->") & " " & app.Version)
                                         End Function
            If autosizeColumns Then
                versionColumn.FillsFreeSpace = True
                versionColumn.FreeSpaceProportion = 7
            End If

            ' The combined text would not sort or group meaningfully, so both sorting and grouping
            ' are turned off for this column.
            versionColumn.Sortable = False
            versionColumn.Groupable = False
            versionColumn.MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(30)
            versionColumn.IsTileViewColumn = True
            .AllColumns.Add(versionColumn)

            ' Declaring DateTime as the data type lets the "{0:d}" short-date format and the
            ' month-and-year grouping work on real dates.
            Dim installedOnColumn As New OLVColumn(My.Resources.Installed, "InstalledDate")
            If autosizeColumns Then
                installedOnColumn.FillsFreeSpace = True
                installedOnColumn.FreeSpaceProportion = 7
            End If
            installedOnColumn.Width = ThreadDeSerializer.ScaleIntToCurrentDpi(100)
            installedOnColumn.AspectToStringFormat = "{0:d}"
            installedOnColumn.GroupKeyGetter = AddressOf PropertySingletonConsumer.GetInstalledMonthAndYear
            installedOnColumn.GroupKeyToTitleConverter = AddressOf PropertySingletonConsumer.DateGroupKeyToTitle
            installedOnColumn.MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(50)
            installedOnColumn.DataType = GetType(DateTime)
            .AllColumns.Add(installedOnColumn)
            ' The group column is kept in a field because it is also the primary sort column
            ' below. Its group headers are built by GroupColumnGroupFormatter.
            m_ConfigListener = New OLVColumn(My.Resources.Group, "GroupId")
            If autosizeColumns Then
                m_ConfigListener.FillsFreeSpace = True
                m_ConfigListener.FreeSpaceProportion = 15
            End If
            m_ConfigListener.AspectToStringConverter = AddressOf PropertySingletonConsumer.GroupKeyToTitle
            m_ConfigListener.GroupFormatter = AddressOf GroupColumnGroupFormatter
            m_ConfigListener.Width = ThreadDeSerializer.ScaleIntToCurrentDpi(150)
            .AllColumns.Add(m_ConfigListener)

            Dim installLocationColumn As New OLVColumn(My.Resources.Install_Location, "InstallLocation")
            If autosizeColumns Then
                installLocationColumn.FillsFreeSpace = True
                installLocationColumn.FreeSpaceProportion = 10
            End If

            ' Install locations are grouped by drive path and rendered as hyperlinks.
            installLocationColumn.Hyperlink = True
            installLocationColumn.GroupFormatter = AddressOf PropertySingletonConsumer.InstallLocationColumnGroupFormatter
            installLocationColumn.GroupKeyGetter = AddressOf PropertySingletonConsumer.GetDrivePath
            installLocationColumn.GroupKeyToTitleConverter = AddressOf PropertySingletonConsumer.InstallLocationGroupKeyToTitle
            installLocationColumn.MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(40)
            installLocationColumn.Width = ThreadDeSerializer.ScaleIntToCurrentDpi(160)
            .AllColumns.Add(installLocationColumn)
            .TileSize = New Size(ThreadDeSerializer.ScaleIntToCurrentDpi(200), ThreadDeSerializer.ScaleIntToCurrentDpi(60))
            .GroupImageList = imgGroups
            .Dock = DockStyle.Fill
            ' RebuildColumns applies AllColumns to the visible column set. The list starts hidden
            ' and is shown later by the view logic.
            .PrimarySortColumn = m_ConfigListener
            .RebuildColumns()
            .Visible = False

        End With
    End Sub

    ''' <summary>
    ''' Group column of ulist and its primary sort column.
    ''' </summary>
    Private m_ConfigListener As OLVColumn
    ''' <summary>
    ''' Chooses the arrow glyph in the version column: "→" when True, "--&gt;" otherwise.
    ''' </summary>
    Private _DecoratorListener As Boolean
    ''' <summary>
    ''' Set to True when the saved uhistorylist state could not be restored.
    ''' </summary>
    Private _AdapterListener As Boolean

    ''' <summary>
    ''' Defines the columns of the uninstall-history list, using the same sizing scheme as the
    ''' installed-programs list. The auto-fit weights here total 77. Unlike ulist, this list fixes
    ''' its own view, sorting and images: Details view, no groups, and newest uninstall date first.
    ''' </summary>
    Private Sub InitUninstallHistoryList(ByVal autosizeColumns As Boolean)

        With uhistorylist

            .RowHeight = SystemInformation.IconSize.Height + 4

            .AllColumns.Clear()
            .SortGroupItemsByPrimaryColumn = False

            Dim nameCol As New OLVColumn(My.Resources.Name, "Name") With {
                .UseInitialLetterForGroup = True,
                .ImageGetter = AddressOf GetAppImage,
                .IsTileViewColumn = True
            }
            nameCol.MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(150)
            If autosizeColumns Then
                nameCol.FillsFreeSpace = True
                nameCol.FreeSpaceProportion = 20
            End If
            .AllColumns.Add(nameCol)

            Dim dateUninstalled As New OLVColumn(My.Resources.UninstallDate, "UninstallDate")
            dateUninstalled.MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(20)
            dateUninstalled.AspectToStringConverter = AddressOf PropertySingletonConsumer.FormatString
            If autosizeColumns Then
                dateUninstalled.FillsFreeSpace = True
                dateUninstalled.FreeSpaceProportion = 13
            End If
            .AllColumns.Add(dateUninstalled)
            Dim publisherColumn As New OLVColumn(My.Resources.Publisher, "Publisher")
            publisherColumn.MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(20)
            publisherColumn.AspectToStringConverter = AddressOf PropertySingletonConsumer.FormatString
            If autosizeColumns Then
                publisherColumn.FillsFreeSpace = True
                publisherColumn.FreeSpaceProportion = 10
            End If
            .AllColumns.Add(publisherColumn)

            Dim linkColumn As New OLVColumn(My.Resources.Web_site, "WebInformationLink")
            If autosizeColumns Then
                linkColumn.FillsFreeSpace = True
                linkColumn.FreeSpaceProportion = 10
            End If
            linkColumn.Hyperlink = True
            linkColumn.MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(50)
            .AllColumns.Add(linkColumn)

            Dim versionColumn As New OLVColumn(My.Resources.Version, "Version")
            versionColumn.AspectToStringConverter = AddressOf PropertySingletonConsumer.FormatString
            If autosizeColumns Then
                versionColumn.FillsFreeSpace = True
                versionColumn.FreeSpaceProportion = 7
            End If

            versionColumn.Sortable = False
            versionColumn.Groupable = False
            versionColumn.MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(30)
            versionColumn.IsTileViewColumn = True
            .AllColumns.Add(versionColumn)

            Dim installedOnColumn As New OLVColumn(My.Resources.Installed, "InstalledDate")
            If autosizeColumns Then
                installedOnColumn.FillsFreeSpace = True
                installedOnColumn.FreeSpaceProportion = 7
            End If

            installedOnColumn.AspectToStringFormat = "{0:d}"
            installedOnColumn.GroupKeyGetter = AddressOf PropertySingletonConsumer.GetInstalledMonthAndYear
            installedOnColumn.GroupKeyToTitleConverter = AddressOf PropertySingletonConsumer.DateGroupKeyToTitle
            installedOnColumn.MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(50)
            installedOnColumn.DataType = GetType(DateTime)
            .AllColumns.Add(installedOnColumn)

            Dim installLocationColumn As New OLVColumn(My.Resources.Install_Location, "InstallLocation")
            If autosizeColumns Then
                installLocationColumn.FillsFreeSpace = True
                installLocationColumn.FreeSpaceProportion = 10
            End If

            installLocationColumn.GroupFormatter = AddressOf PropertySingletonConsumer.InstallLocationColumnGroupFormatter
            installLocationColumn.GroupKeyGetter = AddressOf PropertySingletonConsumer.GetDrivePath
            installLocationColumn.GroupKeyToTitleConverter = AddressOf PropertySingletonConsumer.InstallLocationGroupKeyToTitle
            installLocationColumn.MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(40)
            .AllColumns.Add(installLocationColumn)

            ' History icons use their own ImageLists, which GetAppImage fills for
            ' UninstallHistoryEntry rows.
            .LargeImageList = imageBigHistory
            .SmallImageList = imageSmallHistory

            .Dock = DockStyle.Fill
            .View = View.Details
            .PrimarySortColumn = dateUninstalled
            .Sorting = SortOrder.Descending
            .ShowGroups = False
            .TintSortColumn = True
            .RebuildColumns()
            .Visible = False

            ' Restoring the saved state runs after RebuildColumns, so the stored layout replaces
            ' the defaults set above.
            _AdapterListener = Not WrapperWrapperDeSerializer.RestoreListViewState(uhistorylist)

        End With
    End Sub

    ''' <summary>
    ''' ImageGetter shared by both program lists; it returns an image key. History entries without
    ''' both icons get key "0". Their icons are added to the history lists once per Key. For apps,
    ''' the image is rebuilt when the key is missing or NeedsRefresh is set. At most one overlay is
    ''' drawn on the large icon, chosen in this order: broken, system component, new or updated,
    ''' snapshot. The same overlay becomes the small icon.
    ''' </summary>
    Private Function GetAppImage(ByVal o As Object) As String
        Dim app = TryCast(o, SmartyApp)
        Dim key As String
        If app Is Nothing Then
            Dim history = TryCast(o, UninstallHistoryEntry)
            If history Is Nothing OrElse history.Icon32 Is Nothing OrElse history.Icon16 Is Nothing Then
                Return "0"
            End If
            If Not imageBigHistory.Images.ContainsKey(history.Key) Then
                ' A failed add is reported to the handler, and the key is still returned.
                Try
                    imageSmallHistory.Images.Add(history.Key, history.Icon16)
                    imageBigHistory.Images.Add(history.Key, history.Icon32)
                Catch ex As Exception
                    AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
                End Try
            End If
            key = history.Key
        Else
            key = app.ImageKey
            If Not imgBig.Images.ContainsKey(key) OrElse app.NeedsRefresh Then
                Dim big As Image = app.Icon32
                Dim small As Image = app.Icon16
                ' An app without its own icon falls back to the images stored under key "0".
                If Not app.HasIcon Then
                    If app.IsWindowsUpdate Then
                        big = imgBig.Images("0")
                        small = imgSmall.Images("0")
                    Else
                        big = imgBig.Images("0")
                        small = imgSmall.Images("0")
                    End If

                End If
                ' Broken and system-component apps get a grayscale copy of the large icon with the
                ' marker drawn at a DPI-scaled offset. At 100% scaling that offset is (16,17) for
                ' broken and (16,16) for system components. Later states keep the icon in colour.
                If app.IsBroken Then
                    Dim brokenImg = ThreadDeSerializer.GetImage("broken", OLECMDEXECOPT.Size16)
                    big = BridgeSingletonProducer.DrawImageOnImage(ProcessorItem.GetGrayscaleCopy(big), brokenImg, New Point(
                                                                      ThreadDeSerializer.ScaleIntToCurrentDpi(16), ThreadDeSerializer.ScaleIntToCurrentDpi(17)))
                    small = brokenImg
                ElseIf app.IsSystemComponent Then
                    Dim brokenImg = ThreadDeSerializer.GetImage("system_hidden", OLECMDEXECOPT.Size16)
                    big = BridgeSingletonProducer.DrawImageOnImage(ProcessorItem.GetGrayscaleCopy(big), brokenImg, New Point(
                                                                      ThreadDeSerializer.ScaleIntToCurrentDpi(16), ThreadDeSerializer.ScaleIntToCurrentDpi(16)))
                    small = brokenImg

                ElseIf app.IsNew OrElse app.IsUpdated Then
                    Dim newlyInstalledImg = ThreadDeSerializer.GetImage("newly_installed", OLECMDEXECOPT.Size16)
                    big = BridgeSingletonProducer.DrawImageOnImage(big, newlyInstalledImg, New Point(
                                           ThreadDeSerializer.ScaleIntToCurrentDpi(18), ThreadDeSerializer.ScaleIntToCurrentDpi(18)))
                    small = newlyInstalledImg
                ElseIf app.HasSnapshot Then
                    Dim overlayDiscImg = ThreadDeSerializer.GetImage("snapshots", OLECMDEXECOPT.Size16)
                    big = BridgeSingletonProducer.DrawImageOnImage(big, overlayDiscImg, New Point(ThreadDeSerializer.ScaleIntToCurrentDpi(16), ThreadDeSerializer.ScaleIntToCurrentDpi(16)))
                    small = overlayDiscImg

                End If
                ' A refreshed key replaces the existing images at the same index in both lists, so
                ' rows that already point to that key pick up the new image. An unseen key is
                ' added to both lists.
                If imgBig.Images.ContainsKey(key) Then
                    imgBig.Images.Item(imgBig.Images.IndexOfKey(key)) = big
                    imgSmall.Images.Item(imgSmall.Images.IndexOfKey(key)) = small
                Else
                    imgSmall.Images.Add(key, small)
                    imgBig.Images.Add(key, big)
                End If

            End If
        End If


        Return key
    End Function

    ''' <summary>
    ''' Fills the header of each group in ulist's group column. The group key is matched to a
    ''' SmartyGroup by Id, ignoring groups with no Id. SingleOrDefault throws if two groups share
    ''' the same Id. Unknown keys and unnamed groups leave the header unchanged.
    ''' </summary>
    Private Sub GroupColumnGroupFormatter(ByVal groupOlv As OLVGroup,
                                                 ByVal params As GroupingParameters)
        If groupOlv.Key IsNot Nothing Then
            Dim keyId As String = groupOlv.Key.ToString()

            Dim group = TestCollectionDescriptor.Groups.Where(Function(s) s.Id IsNot Nothing).SingleOrDefault(Function(ByVal s As SmartyGroup) s.Id.Equals(keyId))

            If group IsNot Nothing AndAlso Not String.IsNullOrEmpty(group.Name) Then
                ' Uses SortValueAsc only when sorting ascending and that value is set; otherwise
                ' SortValueDesc is used. For example, an ascending sort with an empty SortValueAsc
                ' still sorts by SortValueDesc.
                If ulist.PrimarySortOrder = SortOrder.Ascending AndAlso Not String.IsNullOrEmpty(group.SortValueAsc) Then
                    groupOlv.SortValue = group.SortValueAsc
                ElseIf ulist.PrimarySortOrder = SortOrder.Descending AndAlso Not String.IsNullOrEmpty(group.SortValueDesc) Then
                    groupOlv.SortValue = group.SortValueDesc
                Else
                    groupOlv.SortValue = group.SortValueDesc
                End If
                ' Makes the matching super-tab item visible for every group that is displayed.
                SetSuperTabItemVisible(group.Id, True, False)
                Dim suffix As String = group.Title
                ' Each group's 32 pixel image is added to imgGroups once, under its Id, and the
                ' header refers to it by index.
                If Not imgGroups.Images.ContainsKey(group.Id) Then
                    imgGroups.Images.Add(group.Id, group.Image32)
                End If
                groupOlv.TitleImage = imgGroups.Images.IndexOfKey(group.Id)
                groupOlv.Subtitle = suffix
                groupOlv.Header = group.Name
                ' The stored collapsed state is applied only to groups that can collapse.
                If groupOlv.Collapsible Then
                    groupOlv.Collapsed = group.IsColapsed
                End If
            End If
        End If
    End Sub

End Class
End Namespace
