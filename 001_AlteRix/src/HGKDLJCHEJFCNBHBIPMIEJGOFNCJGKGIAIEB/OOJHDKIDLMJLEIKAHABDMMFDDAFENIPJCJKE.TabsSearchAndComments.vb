' Drives the main form's tab switching, search filtering, comment editing and several ribbon and
' panel refreshes. When the selected tab changes, the tab handler picks which of three lists is
' visible: the application list, the startup list or the uninstall history list. It then selects
' the matching ribbon tab, rebuilds the model filter and points the application list at the apps
' for the new tab. The filter routine combines the search box text, an optional size limit and the
' tab-name prefix into one filter object. The two switch handlers save their setting for the
' current user and then reapply filtering, and most event handlers do nothing until a form-level
' Boolean flag is set.
Imports System.ComponentModel
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports Polenter.SharpSerializer
Imports AlteRix
Imports AlteRix.Models

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Public Class OOJHDKIDLMJLEIKAHABDMMFDDAFENIPJCJKE
    Inherits MetroAppForm

    ''' <summary>
    ''' When true, the history list goes through a regroup step around RebuildColumns each time its
    ''' objects are reloaded.
    ''' </summary>
    Dim CILKKLFOPNFLAFBPEPPGFMEJEBHMGHMDFEIK As Boolean 'Is Uninstall history grouped?

    ''' <summary>
    ''' Runs on every tab change. The startup tab shows only startlist, a tab named "TABGRPhistory"
    ''' shows only the history list, and any other tab shows ulist. The Finally block re-runs the
    ''' ulist handler whenever the flag is set, even after a caught exception.
    ''' </summary>
    Private Sub CBJCNIJIFDNKDNOJAIDHDHIIHLLEIFDGPNOA(sender As Object, e As SuperTabStripSelectedTabChangedEventArgs) Handles superTab.SelectedTabChanged
        Try
            If Not EOPMLCFJBHENEACFBKAEKAPBFGCFMHJGJCDK Then Return
            Dim isStartup = superTab.SelectedTab Is MNBDMDOJBDAIMIIPNBCFJKNEANNAOPKAMEHH
            ' Startup columns are built once, on the first visit, while startlist still has no
            ' columns.
            If isStartup AndAlso startlist.AllColumns.Count = 0 Then
                FDOMJNJGGFIGKIMMFMKFICHEKAJIIHKLLNDP.ACEAMGBGCKHKANKKJJCBKIDOMIFHIGGGHNBE.MBBEBKNICJDLOBPPNJJPNACCACHPIADIEEDO(startlist, imgStBig, AddressOf NMCGIHPONGGJONMHGLKGOCFEFODPKCIIPBLC)
            End If
            Dim isHistory = superTab.SelectedTab.Name.Equals("TABGRPhistory")
            ' Visibility must be set before the refresh steps below, because the filter routine
            ' checks uhistorylist.Visible to decide which list to filter.
            uhistorylist.Visible = isHistory
            tabUninstallHistory.Visible = isHistory
            ulist.Visible = Not (isStartup Or isHistory)
            startlist.Visible = isStartup
            ' These three steps run only for ordinary application tabs, in this order; the second
            ' one rebuilds the ulist filter for the newly selected tab.
            If Not (isStartup Or isHistory) Then
                DIENAFNIOGBBMGHHNMAAIFMFMDGKOFKGGBDE()
                MBOIFHKBHDHOIHIFDJCIJLAGKECNKJNANMBO()
                IHFFCICNKAEPGIHNKLNMKDIKOFPHKMDIPEFG()
            End If
            If isStartup Then
                topRibbon.SelectedRibbonTabItem = tabStartup
                startlist.Focus()
                GOHGBCJJDOCJNFMEIPNBEOIPDBOGLCNHAFEE()
            ElseIf isHistory Then
                topRibbon.SelectedRibbonTabItem = tabUninstallHistory
                ' The history list is reloaded on its first view, or when its entry count differs
                ' from the source's count. For example, 5 shown against 6 stored reloads all 6;
                ' otherwise only an existing filter is removed.
                If Not BGELJKIBMBDKPOPIECIMPKACMAIBGCFAGKCJ OrElse
                   uhistorylist.Objects.OfType(Of UninstallHistoryEntry).Count <> ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.EBJCCGJJJIHDCHBAJNHEMLFFLCLIIMFDCNAA.PJOEHGEJHBEMMFKPIIDILGDKGJBJBGADPPFO().Count Then
                    BGELJKIBMBDKPOPIECIMPKACMAIBGCFAGKCJ = True
                    uhistorylist.SetObjects(ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.EBJCCGJJJIHDCHBAJNHEMLFFLCLIIMFDCNAA.PJOEHGEJHBEMMFKPIIDILGDKGJBJBGADPPFO())
                    ' With grouping on, the same method is called with True before the column
                    ' rebuild and with False after it.
                    If CILKKLFOPNFLAFBPEPPGFMEJEBHMGHMDFEIK Then
                        KOPGBDLJAOHNHFADJHGEOLBKMKMMFGGDHPMC(uhistorylist, True)
                        uhistorylist.RebuildColumns() 'fix ObjectListView view not resetted
                        KOPGBDLJAOHNHFADJHGEOLBKMKMMFGGDHPMC(uhistorylist, False)
                    End If
                ElseIf uhistorylist.ModelFilter IsNot Nothing Then
                    uhistorylist.ModelFilter = Nothing
                End If
                uhistorylist.Focus()
                OBNGHEENFHDNBIOIBACFGBNCMKBMLAFIALBJ()
            Else
                ' Leaving the startup or history tab returns the ribbon to Home, but only if the
                ' ribbon was on one of those two tabs, so any other ribbon tab the user chose
                ' stays selected.
                If topRibbon.SelectedRibbonTabItem Is tabStartup OrElse topRibbon.SelectedRibbonTabItem Is tabUninstallHistory _
                    Then topRibbon.SelectedRibbonTabItem = tabHome
            End If
            tabStartup.Visible = isStartup
            ' The startup tab is skipped here because its items are not in ulist.
            If e.NewValue.Name <> MNBDMDOJBDAIMIIPNBCFJKNEANNAOPKAMEHH.Name Then KHPJNFILEDCDBOOCOPMBEDGDMLDMJPPGHBCB(e.NewValue.Name)
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        Finally
            If EOPMLCFJBHENEACFBKAEKAPBFGCFMHJGJCDK Then OAHJEOGPEAFEHFOEONAHKLGJOEEEBFIJLGEH(ulist, EventArgs.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the apps returned for the tab name, scrolls to the first one and focuses ulist. If
    ''' none are returned, it only scrolls the first item of the first group into view, leaving the
    ''' selection unchanged. It exits quietly when there are no groups or the first group is empty.
    ''' </summary>
    Private Sub KHPJNFILEDCDBOOCOPMBEDGDMLDMJPPGHBCB(ByVal tabName As String)
        Dim apps = ANDHANFOLMICGLNJDEBBFLKOIOHCOJCCJONI(tabName)
        If apps.Count > 0 Then
            ulist.SelectObjects(apps)
            ulist.EnsureModelVisible(apps.First)
            ulist.Focus()
        Else
            Dim firstGroup = ulist.Groups.OfType(Of ListViewGroup).FirstOrDefault()
            If firstGroup Is Nothing Then Exit Sub
            Dim firstItem = firstGroup.Items.OfType(Of OLVListItem).FirstOrDefault
            If firstItem Is Nothing Then Exit Sub
            firstItem.EnsureVisible()
        End If
    End Sub

    Private Sub MBOIFHKBHDHOIHIFDJCIJLAGKECNKJNANMBO()
        Dim searchText = cmbSearch.Text
        If uhistorylist.Visible Then
            ' Empty text with an existing filter clears it. Every other case installs a new filter
            ' with the text, including empty text when no filter exists.
            If String.IsNullOrEmpty(searchText) AndAlso uhistorylist.ModelFilter IsNot Nothing Then _
                uhistorylist.ModelFilter = Nothing Else _
                uhistorylist.ModelFilter = New KAEMAIBNICIODNMECBOONNFHFIMMGDKDKOBP(searchText)
            Exit Sub
        End If
        Dim lessOrMore = buttonLessOrMore.Checked
        Dim sizeFilter As Long? = Nothing
        ' The size box is in megabytes and is converted to bytes with 1048576 (1024 × 1024), so 50
        ' gives 52,428,800. It applies only when the value is positive and the size switch is on;
        ' otherwise sizeFilter stays Nothing.
        Dim sizeMb As Long = textTabSearchSize.Value
        Dim useSize = sizeMb > 0 AndAlso switchSize.Value
        If useSize Then sizeFilter = sizeMb * 1048576L
        ' Tab kinds come from case-insensitive prefixes of the tab name. "TABGRP" matches every
        ' group tab, including all the special ones above.
        Dim isSnapshots = superTab.SelectedTab.Name.StartsWith("TABGRPsnapshots", StringComparison.OrdinalIgnoreCase)
        Dim isBroken = superTab.SelectedTab.Name.StartsWith("TABGRPbroken", StringComparison.OrdinalIgnoreCase)
        Dim isRecent = superTab.SelectedTab.Name.StartsWith("TABGRPrecent", StringComparison.OrdinalIgnoreCase)
        Dim isNew = superTab.SelectedTab.Name.StartsWith("TABGRPnew", StringComparison.OrdinalIgnoreCase)
        Dim isRare = superTab.SelectedTab.Name.StartsWith("TABGRPrare", StringComparison.OrdinalIgnoreCase)
        Dim isInstalled = superTab.SelectedTab.Name.StartsWith("TABGRPInstalled", StringComparison.OrdinalIgnoreCase)
        Dim isGroup = superTab.SelectedTab.Name.StartsWith("TABGRP", StringComparison.OrdinalIgnoreCase)
        ' The "recent" tab sorts newest first by the column whose AspectName is "InstalledDate";
        ' Single throws unless exactly one such column exists. Every other tab uses the stored
        ' sort column and order.
        If Not isRecent Then
            ulist.PrimarySortColumn = HFCHDEKEMLGJLLLKLJCPMDOGIEOCELFCCNNL.PLKHOCGKNHHLMFOJIKCPMJNGJMOKOFAHOHBD()
            ulist.PrimarySortOrder = HFCHDEKEMLGJLLLKLJCPMDOGIEOCELFCCNNL.PLFJALLOPELOBCIMDEEBKGFHFICANBHIDBOE()
        Else
            ulist.PrimarySortColumn = ulist.AllColumns.Single(Function(col) col.AspectName = "InstalledDate")
            ulist.PrimarySortOrder = SortOrder.Descending
            ulist.SecondarySortOrder = SortOrder.Descending
        End If
        ' A filter is built on any group tab, whenever the size filter is active, or when there is
        ' search text; only a non-group tab with no criteria takes the Else branch.
        If isGroup OrElse useSize _
            OrElse Not String.IsNullOrEmpty(searchText) Then
            ulist.ModelFilter = New CLAACKNCNGPBEODMHDBIDDJGEDJAOGHDOCDM
            ' The category argument is the tab name minus "TABGRP", so "TABGRPGames" gives
            ' "Games". The installed, snapshots, broken, recent and rare tabs pass an empty string
            ' instead. The "new" tabs are not in that list, so they pass their stripped name.
            ulist.ModelFilter = New PLMEBCOBJCCMELDBEMMIOIFDFBFIBHAIFCOI(searchText,
                                                                          CPCKLKBHBJDLEKADGMOGMMJKEFBCNMOKEHGG,
                                                                          IELFMOFDFGDFPIFICGKNDGAJFJGAJKHLBKDO,
                                                                          sizeFilter,
                                                                          lessOrMore,
                                                                          isSnapshots,
                                                                          If(isInstalled OrElse
                                                                             isSnapshots OrElse
                                                                             isBroken OrElse
                                                                             isRecent OrElse
                                                                             isRare,
                                                                             String.Empty, superTab.SelectedTab.Name.Replace("TABGRP", String.Empty)),
                                                                          isBroken, isRecent,
                                                                          isRare, isNew)
        Else
            NLDPFCPKFDPKENCEJFMKNEANNIICCGEHMHCE(True)
        End If
    End Sub

    Private Sub GELIOKOMGLMFBEBFIEHOFJGDBAOJHECMLEAE(sender As Object, e As EventArgs)
        itemPanelSearch.Refresh()
    End Sub

    ''' <summary>
    ''' Shows the incomplete button only when the count is positive and writes the count into its
    ''' notification mark. Off the UI thread it posts the work with BeginInvoke, so the caller does
    ''' not wait.
    ''' </summary>
    Private Sub IDNIBMMDHIJDGPHCIPMOMGPKLNKAEINJAILL(ByVal count As Integer)
        If InvokeRequired Then
            BeginInvoke(Sub()
                            btnIncomplete.Visible = count > 0
                            btnIncomplete.NotificationMarkText = count.ToString()
                        End Sub)
        Else
            btnIncomplete.Visible = count > 0
            btnIncomplete.NotificationMarkText = count.ToString()
        End If
    End Sub

    ''' <summary>
    ''' Any visibility change on these four ribbon buttons re-lays out the ribbon, so the space they
    ''' use opens or closes.
    ''' </summary>
    Private Sub KENGDMIEFOPDOKKFEOCCCGCJODHCFLCKDOIJ(sender As Object, e As EventArgs) _
        Handles btnSnapshotUninstall.VisibleChanged, btnIncomplete.VisibleChanged,
                buttonChange.VisibleChanged, buttonRepair.VisibleChanged
        RibbonUninstall.RecalcLayout()
        ribbonGeneral.PerformLayout()
    End Sub

    Private Sub DHICKFFFPBAAMMOJFJNMKBGNPFPOKCMDJGAH(sender As Object, e As EventArgs) _
        Handles buttonStartSearchOnline.Click
        ' Acts only when the selection in startlist is a StartupItem, and passes its Description
        ' to the shared helper.
        Dim item = TryCast(startlist.SelectedObject, StartupManager.StartupItem)
        If item Is Nothing Then Exit Sub
        Call HFJLHGOCDPIJNBIPMMPHKBBJFKDKHMCDLFKA.DOOAOAGPAHHGDBGFMMBDIDOLEKAHLHHONDIH(item.Description)
    End Sub

    Private Sub BLAEMAFGLFBDHIHGHMOIDFFLBPPHIBEAALBN(sender As Object, e As EventArgs) _
        Handles buttonLessOrMore.CheckedChanged
        ' Checked shows the "less than" resource and unchecked shows "more than", each with a
        ' leading space. The panel refresh and the follow-up call then apply the new direction.
        buttonLessOrMore.Text = If(buttonLessOrMore.Checked, " " & My.Resources.less_than, " " & My.Resources.more_than)
        itemPanelSearch.Refresh()
        HBJNNLEJMPHHPNJCNNGHENOPEGJINMFJNPCO()
    End Sub

    Private Sub CPCLGCGEAMPBECMJOBCDLMAJBJENANBAIKLP()
        ' Assigns the tab only when it differs from the current one.
        If superTab.SelectedTab IsNot EAFFCOLGPHAHCMLLDEPNFNCFPNGIHJDOJJNL Then _
            superTab.SelectedTab = EAFFCOLGPHAHCMLLDEPNFNCFPNGIHJDOJJNL
    End Sub

    ''' <summary>
    ''' Each setting is stored inverted: the field is true when the switch is off. It is saved for
    ''' the current user under "NoHiddenApps" or "NoWinUpdates", so turning hidden components on
    ''' stores False.
    ''' </summary>
    Private Sub PDGBEKAFHPFKCKBLADNGNMJKACBPGJEECAGD(sender As Object, e As EventArgs) _
        Handles switchWinUpdates.ValueChanged, switchHiddenComponents.ValueChanged
        Try
            If Not EOPMLCFJBHENEACFBKAEKAPBFGCFMHJGJCDK Then Return
            IHFFCICNKAEPGIHNKLNMKDIKOFPHKMDIPEFG()
            Dim switchItem = DirectCast(sender, SwitchButtonItem)
            If switchItem Is switchHiddenComponents Then
                IELFMOFDFGDFPIFICGKNDGAJFJGAJKHLBKDO = Not switchHiddenComponents.Value
                HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.LCNNLGEFEBGDMMPLOLKFMANGEDKLJMACJJGP(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.PPGDLFOOADMDPHOKINCIPLPGFGDHPHMEOGOI.CurrentUser, "NoHiddenApps", IELFMOFDFGDFPIFICGKNDGAJFJGAJKHLBKDO)
            Else
                CPCKLKBHBJDLEKADGMOGMMJKEFBCNMOKEHGG = Not switchWinUpdates.Value
                HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.LCNNLGEFEBGDMMPLOLKFMANGEDKLJMACJJGP(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.PPGDLFOOADMDPHOKINCIPLPGFGDHPHMEOGOI.CurrentUser, "NoWinUpdates", CPCKLKBHBJDLEKADGMOGMMJKEFBCNMOKEHGG)
            End If
            CPCLGCGEAMPBECMJOBCDLMAJBJENANBAIKLP()
            ' Clears the search through the clear button when it is shown; otherwise it calls the
            ' list refresh with False directly.
            If buttonClearSearch.Visible Then
                buttonClearSearch.PerformClick()
            Else
                NLDPFCPKFDPKENCEJFMKNEANNIICCGEHMHCE(False)
            End If
            ' Further steps run only when a switch was turned on. The first method runs only for
            ' the hidden-components switch when the collection holds a SystemHiddenSmartyApp;
            ' every other case, including the Windows updates switch, runs the second method.
            If Not switchItem.Value Then Exit Sub
            If switchItem Is switchHiddenComponents _
                AndAlso ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB().OfType(Of SystemHiddenSmartyApp).Any Then
                FJICNIKCNOAIECFKOJBOOKFJGIPBADCCJBLG()
            Else
                DOBEKBCEEIIHOMIPFJPIBHCHDEHMMLFMFIEE()
            End If
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    Private Sub OIBMHBGALJPLCCBCJIGHJMOIKFHNOHCAJILP(sender As Object, e As EventArgs) Handles textComments.Leave
        ' Leaving the comments box saves its text under the current app's Key when an app is set,
        ' then resets the flag that KeyDown raises.
        If AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP IsNot Nothing Then
            NKLBIOJAHCNEHJBIIDHKNKHCAKIALDDFBCJI.EPPPFLMMAIDDIJPDECCEECCBBJABAMGHMKDM(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP.Key, textComments.Text)
            MPMHJJFHOKCAELIKPDGDFEHBLJMNHJEAGPON = False
        End If
    End Sub

    Private Sub FBGJANNLFLLGGBHLPJDPGHALOEEHEIHOHJCO(sender As Object, e As KeyEventArgs) Handles textComments.KeyDown
        ' Every key press in the comments box marks the comment as edited until the next save on
        ' Leave.
        MPMHJJFHOKCAELIKPDGDFEHBLJMNHJEAGPON = True
    End Sub

    Private Sub IABFFCOACIPGGJPLFEFMDGKNEBOKGMJAMLHG(sender As Object, e As KeyPressEventArgs) Handles textComments.KeyPress
        ' A typed pipe character is swallowed, so it never reaches the comment text from the
        ' keyboard.
        If e.KeyChar = "|" Then e.Handled = True
    End Sub

    Private Sub NCIKAFIHLDCMPLCIDKFKABJPDFBDIMFDCLNO(sender As Object, e As ExpandedChangeEventArgs) Handles ExpandablePanel.ExpandedChanging
        DJJBKGEKKMDHCEMIAAJANAFAAGAHCGDFIAHM()
    End Sub

    ''' <summary>
    ''' Rebuilds the selected-apps panel from scratch, with one label per app carrying its key, a
    ''' shortened name and an icon. Exceptions are swallowed, so a failure leaves the panel partly
    ''' filled.
    ''' </summary>
    Private Sub ECAMLDFIJBGNGIDEFJAKOKCKINKKKIJFMBHB()
        Try
            itemPanelSelectedApps.Items.Clear()
            For Each iApp In HFCKKJIHANCONPFDIAHJBNHPFIHFBKHECLPB()
                Dim iText = iApp.Name
                ' Names over 20 characters are cut to 17 plus "...", which makes them exactly 20;
                ' a 25-character name keeps its first 17. Shorter names go through a helper with
                ' the width 20.
                If iText.Length > 20 Then
                    iText = iText.Substring(0, 17) & "..."
                Else
                    iText = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.COELFGOBPJMKDCLPIMBJKPDOHGJIPPDHPPPL(iText, 20)
                End If
                Dim iLabel As New LabelItem(iApp.Key, iText)
                ' Apps without a 32-pixel icon fall back to the first image in imgBig.
                iLabel.Image = If(iApp.Icon32 Is Nothing, imgBig.Images(0), iApp.Icon32)
                iLabel.ImagePosition = eImagePosition.Top
                iLabel.WordWrap = True
                iLabel.BeginGroup = True
                itemPanelSelectedApps.Items.Add(iLabel)
            Next
            itemPanelSelectedApps.Refresh()
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
