' Sets up the ObjectListView columns for two lists on this form: the application list (ulist) and
' the uninstall history list (uhistorylist). Both builders clear AllColumns, add columns bound by
' aspect name, optionally give them free-space proportions, call RebuildColumns and leave the list
' hidden. ListImageGetter serves as the ImageGetter of both Name columns. It returns an image key
' and adds icons to the matching image lists the first time a key is seen. The class keeps the
' group column so ulist can sort by it. spDate records whether the history list's saved state
' failed to restore.
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar.Metro
Imports AlteRix
Imports AlteRix.Models
Imports HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG
Imports HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.KJOJDCDIFMKDKHFBMHKGGOGFBIILGIOFNKIC
Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Public Class OOJHDKIDLMJLEIKAHABDMMFDDAFENIPJCJKE
    Inherits MetroAppForm

    ''' <summary>
    ''' Replaced on every call to BuildListColumnsList and used there as ulist's PrimarySortColumn.
    ''' </summary>
    Private groupIdColumn As OLVColumn
    ''' <summary>
    ''' Read by the Version aspect getter each time it runs, so a change shows up the next time the
    ''' aspect is evaluated: "→" when True, "--&gt;" otherwise.
    ''' </summary>
    Private needsRtl As Boolean
    ''' <summary>
    ''' Set at the end of BuildHistoryColumnsList. It is True when ListStateStore.RestoreState
    ''' returned False for the history list.
    ''' </summary>
    Private spDate As Boolean

#Region "Methods: Public"
    ''' <summary>
    ''' Build list of columns for list activity
    ''' </summary>
    ''' <param name="includeDescription">Let the columns fill the free space</param>
    Private Sub BuildListColumnsList(includeDescription As Boolean)

        ' Clearing first lets this builder run again; without it, each call would append a second
        ' set of columns.
        With ulist
            .AllColumns.Clear()
            .SortGroupItemsByPrimaryColumn = False

            Dim columnName As New OLVColumn(My.Resources.Name, "Name")
            columnName.UseInitialLetterForGroup = True
            columnName.ImageGetter = AddressOf ListImageGetter
            columnName.IsTileViewColumn = True
            columnName.MinimumWidth = ScaleSize(150)
            columnName.Width = ScaleSize(300)
            ' With includeDescription the proportions are 20, 10, 10, 8, 7, 7, 15 and 10, which
            ' total 87. For 870 px of free space, Name gets 200 px, Publisher and Web site 100
            ' each, Size 80, Version and Installed 70 each, Group 150 and Location 100.
            If includeDescription Then
                columnName.FillsFreeSpace = True
                columnName.FreeSpaceProportion = 20
            End If

            .AllColumns.Add(columnName)

            Dim columnPublisher As New OLVColumn(My.Resources.Publisher, "Publisher")
            columnPublisher.MinimumWidth = ScaleSize(20)
            columnPublisher.AspectToStringConverter = AddressOf ObjectToEmptyString
            columnPublisher.Width = ScaleSize(150)
            If includeDescription Then
                columnPublisher.FillsFreeSpace = True
                columnPublisher.FreeSpaceProportion = 10
            End If
            .AllColumns.Add(columnPublisher)

            Dim columnWebSite As New OLVColumn(My.Resources.Web_site, "WebInformationLink")
            columnWebSite.Width = ScaleSize(150)
            If includeDescription Then
                columnWebSite.FillsFreeSpace = True
                columnWebSite.FreeSpaceProportion = 10
            End If
            ' ObjectListView draws these cells as clickable links.
            columnWebSite.Hyperlink = True
            columnWebSite.MinimumWidth = ScaleSize(50)

            .AllColumns.Add(columnWebSite)

            ' Display text comes from SizeFormat, while grouping uses the key from GetSizeGroupKey
            ' and its title from GetSizeGroupTitle. Groups can therefore be ranges that differ
            ' from the cell text.
            Dim columnSize As New OLVColumn(My.Resources.Size, "Size")
            columnSize.AspectToStringConverter = AddressOf SizeFormat
            columnSize.GroupKeyGetter = AddressOf GetSizeGroupKey
            columnSize.GroupKeyToTitleConverter = AddressOf GetSizeGroupTitle
            columnSize.Width = ScaleSize(100)
            If includeDescription Then
                columnSize.FillsFreeSpace = True
                columnSize.FreeSpaceProportion = 8
            End If
            columnSize.IsTileViewColumn = True
            columnSize.MinimumWidth = ScaleSize(40)

            .AllColumns.Add(columnSize)

            Dim columnVersion As New OLVColumn(My.Resources.Version, "Version")
            columnVersion.AspectToStringConverter = AddressOf ObjectToEmptyString
            columnVersion.Width = ScaleSize(100)
            ' Rows that are not SmartyApp show an empty string. An empty PreviousVersion shows
            ' Version alone. With PreviousVersion "1.0" and Version "1.2", the cell reads "1.0 -->
            ' 1.2", or "1.0 → 1.2" when needsRtl is True.
            columnVersion.AspectGetter = Function(x) As Object
                                             Dim rec = TryCast(x, SmartyApp)
                                             If rec Is Nothing Then Return String.Empty
                                             If String.IsNullOrEmpty(rec.PreviousVersion) Then Return rec.Version
                                             Return $"{rec.PreviousVersion} {If(needsRtl, "→", "-->")} {rec.Version}"
                                         End Function
            If includeDescription Then
                columnVersion.FillsFreeSpace = True
                columnVersion.FreeSpaceProportion = 7
            End If

            ' The cell holds a composed string, and this column can be neither sorted nor grouped
            ' on.
            columnVersion.Sortable = False
            columnVersion.Groupable = False
            columnVersion.MinimumWidth = ScaleSize(30)
            columnVersion.IsTileViewColumn = True

            .AllColumns.Add(columnVersion)


            Dim columnInstalledDate As New OLVColumn(My.Resources.Installed, "InstalledDate")
            If includeDescription Then
                columnInstalledDate.FillsFreeSpace = True
                columnInstalledDate.FreeSpaceProportion = 7
            End If
            columnInstalledDate.Width = ScaleSize(100)
            ' "{0:d}" uses the current culture's short date pattern. DataType Date tells
            ' ObjectListView the values are dates. Groups come from GetDateGroupKey rather than
            ' from the formatted text.
            columnInstalledDate.AspectToStringFormat = "{0:d}"
            columnInstalledDate.GroupKeyGetter = AddressOf GetDateGroupKey
            columnInstalledDate.GroupKeyToTitleConverter = AddressOf GetDateGroupTitle
            columnInstalledDate.MinimumWidth = ScaleSize(50)
            columnInstalledDate.DataType = GetType(Date)
            .AllColumns.Add(columnInstalledDate)

            ' Cell text comes from ListGroupName, and group headers are shaped by GroupFormatter.
            groupIdColumn = New OLVColumn(My.Resources.Group, "GroupId")
            If includeDescription Then
                groupIdColumn.FillsFreeSpace = True
                groupIdColumn.FreeSpaceProportion = 15
            End If
            groupIdColumn.AspectToStringConverter = AddressOf ListGroupName
            groupIdColumn.GroupFormatter = AddressOf GroupFormatter
            groupIdColumn.Width = ScaleSize(150)
            .AllColumns.Add(groupIdColumn)

            Dim columnLocation As New OLVColumn(My.Resources.Install_Location, "InstallLocation")
            If includeDescription Then
                columnLocation.FillsFreeSpace = True
                columnLocation.FreeSpaceProportion = 10
            End If
            columnLocation.Hyperlink = True
            columnLocation.GroupFormatter = AddressOf LocationGroupFormatter
            columnLocation.GroupKeyGetter = AddressOf GetLocationGroupKey
            columnLocation.GroupKeyToTitleConverter = AddressOf GetLocationGroupTitle
            columnLocation.MinimumWidth = ScaleSize(40)
            columnLocation.Width = ScaleSize(160)
            .AllColumns.Add(columnLocation)


            ' In tile view only columns flagged IsTileViewColumn appear; here those are Name, Size
            ' and Version.
            .TileSize = New Size(ScaleSize(200), ScaleSize(60))
            .GroupImageList = imgGroups

            .Dock = DockStyle.Fill
            ' Makes the group column the list's initial sort and group column.
            .PrimarySortColumn = groupIdColumn
            ' Only RebuildColumns turns AllColumns into the displayed columns. Without this call,
            ' none of the settings above would show.
            .RebuildColumns()
            .Visible = False
        End With
    End Sub

    ''' <summary>
    ''' Build list of columns for history activity
    ''' </summary>
    ''' <param name="includeSpecialInfo">Let the columns fill the free space</param>
    Private Sub BuildHistoryColumnsList(includeSpecialInfo As Boolean)
        ' Differs from the application list: no widths are set, so defaults apply. There is an
        ' uninstall-date column and no Size or Group column, and the list runs in details view
        ' without groups.
        With uhistorylist
            .AllColumns.Clear()
            .SortGroupItemsByPrimaryColumn = False
            Dim columnName As New OLVColumn(My.Resources.Name, "Name")
            columnName.UseInitialLetterForGroup = True
            columnName.ImageGetter = AddressOf ListImageGetter
            columnName.IsTileViewColumn = True
            columnName.MinimumWidth = ScaleSize(150)
            If includeSpecialInfo Then
                columnName.FillsFreeSpace = True
                columnName.FreeSpaceProportion = 20
            End If
            .AllColumns.Add(columnName)
            Dim columnUninstall As New OLVColumn(My.Resources.UninstallDate, "UninstallDate")
            columnUninstall.MinimumWidth = ScaleSize(20)
            columnUninstall.AspectToStringConverter = AddressOf ObjectToEmptyString
            If includeSpecialInfo Then
                columnUninstall.FillsFreeSpace = True
                ' With includeSpecialInfo the proportions are 20, 13, 10, 10, 7, 7 and 10, which
                ' total 77. Name takes 20/77 of the free space.
                columnUninstall.FreeSpaceProportion = 13
            End If
            .AllColumns.Add(columnUninstall)
            Dim columnPublisher As New OLVColumn(My.Resources.Publisher, "Publisher")
            columnPublisher.MinimumWidth = ScaleSize(20)
            columnPublisher.AspectToStringConverter = AddressOf ObjectToEmptyString
            If includeSpecialInfo Then
                columnPublisher.FillsFreeSpace = True
                columnPublisher.FreeSpaceProportion = 10
            End If
            .AllColumns.Add(columnPublisher)

            Dim columnWebSite As New OLVColumn(My.Resources.Web_site, "WebInformationLink")
            If includeSpecialInfo Then
                columnWebSite.FillsFreeSpace = True
                columnWebSite.FreeSpaceProportion = 10
            End If
            columnWebSite.Hyperlink = True
            columnWebSite.MinimumWidth = ScaleSize(50)

            .AllColumns.Add(columnWebSite)
            Dim columnVersion As New OLVColumn(My.Resources.Version, "Version")
            columnVersion.AspectToStringConverter = AddressOf ObjectToEmptyString
            If includeSpecialInfo Then
                columnVersion.FillsFreeSpace = True
                columnVersion.FreeSpaceProportion = 7
            End If

            columnVersion.Sortable = False
            columnVersion.Groupable = False
            columnVersion.MinimumWidth = ScaleSize(30)
            columnVersion.IsTileViewColumn = True
            .AllColumns.Add(columnVersion)

            Dim columnInstalledDate As New OLVColumn(My.Resources.Installed, "InstalledDate")
            ' In a single-line VB If, every colon-separated statement belongs to the Then part.
            ' FreeSpaceProportion is therefore set only when includeSpecialInfo is True.
            If includeSpecialInfo Then columnInstalledDate.FillsFreeSpace = True : columnInstalledDate.FreeSpaceProportion = 7
            columnInstalledDate.AspectToStringFormat = "{0:d}"
            columnInstalledDate.GroupKeyGetter = AddressOf GetDateGroupKey
            columnInstalledDate.GroupKeyToTitleConverter = AddressOf GetDateGroupTitle
            columnInstalledDate.MinimumWidth = ScaleSize(50)
            columnInstalledDate.DataType = GetType(Date)
            .AllColumns.Add(columnInstalledDate)


            Dim columnLocation As New OLVColumn(My.Resources.Install_Location, "InstallLocation")
            If includeSpecialInfo Then columnLocation.FillsFreeSpace = True : columnLocation.FreeSpaceProportion = 10
            columnLocation.GroupFormatter = AddressOf LocationGroupFormatter
            columnLocation.GroupKeyGetter = AddressOf GetLocationGroupKey
            columnLocation.GroupKeyToTitleConverter = AddressOf GetLocationGroupTitle
            columnLocation.MinimumWidth = ScaleSize(40)
            .AllColumns.Add(columnLocation)

            ' These are the same lists that ListImageGetter fills for UninstallHistoryEntry rows,
            ' so their keys match what it returns.
            .LargeImageList = imageBigHistory
            .SmallImageList = imageSmallHistory

            .Dock = DockStyle.Fill

            .View = View.Details

            ' Shows the most recently uninstalled entries first, with the sort column tinted.
            .PrimarySortColumn = columnUninstall
            .Sorting = SortOrder.Descending
            .ShowGroups = False
            .TintSortColumn = True
            .RebuildColumns()
            .Visible = False
            ' Runs after RebuildColumns, so any restored state is applied to the columns just
            ' built.
            spDate = Not ListStateStore.RestoreState(uhistorylist)
        End With
    End Sub

#Region "Delegates"

    ''' <summary>
    ''' The returned string is a key into the list's SmallImageList and LargeImageList. History rows
    ''' that lack either icon get key "0". Otherwise their icons are added under histRec.Key the
    ''' first time, and that key is returned.
    ''' </summary>
    Private Function ListImageGetter(rowObject As [Object]) As [String]
        Dim rec = TryCast(rowObject, SmartyApp)
        If rec Is Nothing Then
            Dim histRec = TryCast(rowObject, UninstallHistoryEntry)
            If histRec Is Nothing OrElse histRec.Icon32 Is Nothing OrElse histRec.Icon16 Is Nothing Then Return "0"
            ' Only the big list is checked because both lists are filled together. A failed add
            ' goes to the error handler, and the key is still returned.
            If Not imageBigHistory.Images.ContainsKey(histRec.Key) Then
                Try
                    imageSmallHistory.Images.Add(histRec.Key, histRec.Icon16)
                    imageBigHistory.Images.Add(histRec.Key, histRec.Icon32)
                Catch ex As Exception
                    FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.ErrorHandler.Handle(ex)
                End Try
            End If
            Return histRec.Key
        Else
            ' The image is rebuilt when the key is not cached yet, when the record asks for a
            ' refresh, or when the active navigation item has a Tag. In that last case the patch
            ' image is used at both sizes.
            Dim sKey = rec.ImageKey
            Dim needPatchLabel = GetActiveNavigationItem().Tag IsNot Nothing
            If Not imgBig.Images.ContainsKey(sKey) OrElse rec.NeedsRefresh OrElse needPatchLabel Then
                Dim img32 As Image = If(needPatchLabel, My.Resources.patch, rec.Icon32)
                Dim img16 As Image = If(needPatchLabel, My.Resources.patch, rec.Icon16)
                ' A record with no icon of its own and no patch image falls back to the image
                ' stored under key "0".
                If Not rec.HasIcon AndAlso Not needPatchLabel Then
                    If rec.IsWindowsUpdate Then

                        img32 = imgBig.Images("0")
                        img16 = imgSmall.Images("0")
                    Else
                        img32 = imgBig.Images("0")
                        img16 = imgSmall.Images("0")
                    End If
                End If
                ' Only the first matching state gets an overlay, in this order: broken, then
                ' system component, then new or updated, then snapshot. Broken and
                ' system-component icons are drawn on a disabled copy of the base image. In every
                ' overlay case, the small icon is replaced by the 16-pixel overlay glyph itself.
                If rec.IsBroken Then
                    Dim imgA = CreateImage("broken", IconSize.Size16)
                    img32 = CreateOverlayIcon(ImageEffects.ToDisabled(img32), imgA, New Point(ScaleSize(16), ScaleSize(17)))
                    img16 = imgA
                ElseIf rec.IsSystemComponent Then
                    Dim imgA = CreateImage("system_hidden", IconSize.Size16)
                    img32 = CreateOverlayIcon(ImageEffects.ToDisabled(img32), imgA, New Point(ScaleSize(16), ScaleSize(16)))
                    img16 = imgA
                ElseIf rec.IsNew OrElse rec.IsUpdated Then
                    Dim imgA = CreateImage("newly_installed", IconSize.Size16)
                    img32 = CreateOverlayIcon(img32, imgA, New Point(ScaleSize(18), ScaleSize(18)))
                    img16 = imgA
                ElseIf rec.HasSnapshot Then
                    Dim imgA = CreateImage("snapshots", IconSize.Size16)
                    img32 = CreateOverlayIcon(img32, imgA, New Point(ScaleSize(16), ScaleSize(16)))
                    img16 = imgA
                End If
                ' A cached key is overwritten at its index, so rows that already use the key show
                ' the new image. New keys are added to both lists.
                If imgBig.Images.ContainsKey(sKey) Then
                    imgBig.Images(imgBig.Images.IndexOfKey(sKey)) = img32
                    imgSmall.Images(imgSmall.Images.IndexOfKey(sKey)) = img16
                Else
                    imgSmall.Images.Add(sKey, img16)
                    imgBig.Images.Add(sKey, img32)
                End If

            End If
            ' Application rows always get their own ImageKey, whether or not the image was rebuilt
            ' on this call.
            Return sKey
        End If
    End Function

#End Region

#End Region

End Class
End Namespace
