' Handles ribbon, list and switch events for the main form, keeping button states in step with the
' installed-apps list `ulist` and the uninstall-history list `uhistorylist`. The `ulist` selection
' handler is the central step: it recomputes every app action's enabled or visible state from the
' selected apps' flags, and context-menu copies mirror their ribbon buttons. Other handlers run an
' app's modify or repair command, open dialogs, copy or report history rows and persist the
' column-autosize and uninstall-history switches. Each `ulist` sort made outside the recent and
' history tabs is recorded in a shared sort-state field. Grouping is given fixed sort orders
' before `ulist` builds its groups.
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports AlteRix
Imports AlteRix.Models

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Public Class OOJHDKIDLMJLEIKAHABDMMFDDAFENIPJCJKE
    Inherits MetroAppForm

    ''' <summary>
    ''' Holds the last value of `switchUninstallHistory` that passed the guard in its change
    ''' handler, and that value is what gets saved under "UninstallHistory".
    ''' </summary>
    Dim IMIAPFGJAJKFCIBKEAHHBBNDLGHGOKMDJMHO As Boolean

    Private Sub OAHJEOGPEAFEHFOEONAHKLGJOEEEBFIJLGEH(sender As Object, e As EventArgs) _
        Handles ulist.SelectionChanged
        Try


            ' The panel shows only while `ulist` itself is visible and at least one row is
            ' selected, so hiding the list also hides the panel.
            ExpandablePanel.Visible = ulist.Visible AndAlso ulist.SelectedObjects.Count > 0
            ECAMLDFIJBGNGIDEFJAKOKCKINKKKIJFMBHB()
            ' Resets the logo to the first image of `imgBig`, so a stale icon never lingers; it is
            ' replaced further down only when exactly one app is selected and has a 32-pixel icon.
            picLogo.Image = imgBig.Images(0)

            OOHLANLNNFMNHMFHLDHKMNEENJCCJALNPDFI()

            ' OfType drops any selected object that is not a `SmartyApp`, so the callee gets the
            ' tab name plus only the typed apps, and an empty list when nothing is selected.
            GFPPGDMBCEOGDHMNEGDCMMKMALPPGMAJPCCK(superTab.SelectedTab.Name, Linq.Enumerable.ToList(Linq.Enumerable.OfType(Of SmartyApp)(ulist.SelectedObjects)))

            ' With an empty selection the handler stops here, so none of the button states below
            ' are recomputed for that case.
            If ulist.SelectedObjects.Count = 0 Then
                BECGPHMPKJKCEOMBMCEGEGABCFNIHNJFMGEG()
                Return
            End If


            GLHCMIPPHJKPBJMHEEMHCJANBBOLGDCFLEIF(True)


            ' The two flags drive everything below: `selAppIsFine` needs the single-app accessor
            ' to return an object, and `manySelAppsIsFine` means more than one app is selected.
            ' Most single-app actions require the first true and the second false.
            Dim selAppIsFine As Boolean = AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP() IsNot Nothing
            Dim manySelAppsIsFine As Boolean = HFCKKJIHANCONPFDIAHJBNHPFIHFBKHECLPB().Count() > 1

            ' Example: with two apps selected `manySelAppsIsFine` is True, so the icon button is
            ' disabled whatever the accessor returns.
            CType(btnChangeAppIcon, BaseItem).Enabled = If(manySelAppsIsFine, False, selAppIsFine)
            ' Moving needs exactly one ordinary app with a known install location. System
            ' components, Windows updates, modern apps and ClickOnce apps are excluded, as is an
            ' empty InstallLocation.
            CType(buttonMove, BaseItem).Enabled = Not manySelAppsIsFine AndAlso selAppIsFine AndAlso _
                                                  Not AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().IsSystemComponent AndAlso _
                                                  Not AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().IsWindowsUpdate AndAlso _
                                                  Not AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().IsModernApp AndAlso _
                                                  Not AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().IsClickOnceApp _
                                                  AndAlso Not String.IsNullOrEmpty(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().InstallLocation)

            CType(buttonMoveCm, BaseItem).Enabled = CType(buttonMove, BaseItem).Enabled
            CType(buttonRepair, BaseItem).Visible = Not manySelAppsIsFine AndAlso selAppIsFine AndAlso _
                                                    AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().CanBeRepaired
            CType(buttonChange, BaseItem).Visible = Not manySelAppsIsFine AndAlso selAppIsFine AndAlso _
                                                    AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().CanBeModified


            ' Snapshot uninstall needs a single app that reports HasSnapshot, and the helper must
            ' also return true for its PathToSnapshot. The context copy follows through the
            ' EnabledChanged handler below.
            CType(btnSnapshotUninstall, BaseItem).Enabled = selAppIsFine AndAlso Not manySelAppsIsFine AndAlso _
                                                            AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().HasSnapshot AndAlso _
                                                            NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().PathToSnapshot)


            ' The panel listing selected apps appears only for a multi-selection; its items route
            ' back through the ItemClick handler.
            itemPanelSelectedApps.Visible = manySelAppsIsFine
            If selAppIsFine AndAlso Not manySelAppsIsFine Then
                CCBKFHIHLKIGDNCGFAMHJIDMFGONONCPLOJH(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP())
                If AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().Icon32 IsNot Nothing Then picLogo.Image = AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().Icon32
                ' Uninstall is offered only for an app that is not broken and has a non-empty
                ' UninstallCommand; the context-menu button copies the result.
                If Not AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().IsBroken AndAlso Not String.IsNullOrEmpty(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().UninstallCommand) Then

                    btnUninstall.Enabled = True
                Else : btnUninstall.Enabled = False
                End If
                CType(btnCUninstall, BaseItem).Enabled = CType(btnUninstall, BaseItem).Enabled

            End If


            CType(btnDelEntry, BaseItem).Enabled = selAppIsFine AndAlso Not manySelAppsIsFine AndAlso Not AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().IsModernApp
            CType(btnSearchOnline, BaseItem).Enabled = selAppIsFine AndAlso Not manySelAppsIsFine
            CType(btnCSearchOnline, BaseItem).Enabled = CType(btnSearchOnline, BaseItem).Enabled
            CType(btnAdvancedDetails, BaseItem).Enabled = selAppIsFine AndAlso Not manySelAppsIsFine
            CType(btnCAdvancedDetails, BaseItem).Enabled = CType(btnAdvancedDetails, BaseItem).Enabled
            CType(btnCQuickInstallLocation, BaseItem).Enabled = selAppIsFine AndAlso Not manySelAppsIsFine
            If CType(btnCQuickInstallLocation, BaseItem).Enabled Then
                ' An empty install location, or one the helper rejects, turns the button into a
                ' "broken" prompt to select a valid path. It then stays enabled only for apps that
                ' are neither Windows updates nor modern apps; otherwise it shows the normal
                ' install-location icon and text.
                If String.IsNullOrEmpty(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().InstallLocation) OrElse _
                   Not NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().InstallLocation) Then
                    btnCQuickInstallLocation.Image = GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("broken", GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.Size20)
                    btnCQuickInstallLocation.Text = My.Resources.Select_valid_path
                    CType(btnCQuickInstallLocation, BaseItem).Enabled = _
                        Not AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().IsWindowsUpdate AndAlso _
                        Not AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().IsModernApp
                Else
                    btnCQuickInstallLocation.Image = GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("analyze_folder", GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.Size20)
                    btnCQuickInstallLocation.Text = My.Resources.Install_Location
                End If
            End If


            CType(btnCQuickWeb, BaseItem).Enabled = selAppIsFine AndAlso Not manySelAppsIsFine AndAlso Not String.IsNullOrEmpty(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().WebInformationLink)
            ' The support link falls back to WebUpdatesLink when WebHelpLink is empty. For
            ' example, empty help and a non-empty updates link still enable the button, but both
            ' empty disable it.
            CType(btnCQuickSupport, BaseItem).Enabled = selAppIsFine AndAlso Not manySelAppsIsFine AndAlso _
                                                        Not String.IsNullOrEmpty( _
                                                            If(String.IsNullOrEmpty(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().WebHelpLink), AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().WebUpdatesLink, AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().WebHelpLink))


            ' For a single selection this is true when the app is a Windows update or system
            ' component. The next line recomputes it over all selected apps when several are
            ' selected.
            Dim selAppsContainsUpdate As Boolean = selAppIsFine AndAlso Not manySelAppsIsFine AndAlso (AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().IsWindowsUpdate OrElse AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().IsSystemComponent)


            If manySelAppsIsFine Then selAppsContainsUpdate = HFCKKJIHANCONPFDIAHJBNHPFIHFBKHECLPB().Any(Function(app) app.IsWindowsUpdate OrElse app.IsSystemComponent)
            ' Protected adds modern apps to updates and system components. Force uninstall,
            ' unattended or from the context menu, is disabled if any selected app is protected.
            ' Groups and the command box button are blocked only by updates and system components.
            Dim selAppsContainsProtected As Boolean = HFCKKJIHANCONPFDIAHJBNHPFIHFBKHECLPB().Any(Function(app) app.IsWindowsUpdate OrElse app.IsSystemComponent OrElse app.IsModernApp)
            CType(btnForceUninstall, BaseItem).Enabled = Not selAppsContainsUpdate AndAlso Not selAppsContainsProtected
            CType(btnForceUninstallUnatt, BaseItem).Enabled = Not selAppsContainsUpdate AndAlso Not selAppsContainsProtected
            btnGroups.Enabled = Not selAppsContainsUpdate
            CType(btnCForceUninstall, BaseItem).Enabled = Not selAppsContainsUpdate AndAlso Not selAppsContainsProtected
            CType(btnCMoveToGroup, BaseItem).Enabled = CType(btnGroups, BaseItem).Enabled
            txtCommand.ButtonCustom.Enabled = Not selAppsContainsUpdate

        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    Private Sub OBNBJJLEOIDNFJMLJIGIMFKPBCFDIOIKHCHM(sender As Object, e As EventArgs) _
        Handles itemPanelSelectedApps.Click
        ulist.Focus()
    End Sub

    Private Sub EDDGGFLJIBFKMHDKBDKMOPPKDNLCCGJKPPCN(sender As Object, e As EventArgs) _
        Handles btnSnapshotUninstall.EnabledChanged
        ' Because this runs on every EnabledChanged, any code that toggles the ribbon snapshot
        ' button also keeps the context-menu copy in step.
        CType(btnCSnapshotUninstall, BaseItem).Enabled = CType(btnSnapshotUninstall, BaseItem).Enabled
    End Sub

    ''' <summary>
    ''' Applies the fill setting to every column in AllColumns, hidden ones included, before
    ''' auto-sizing. The change therefore survives a column later being shown.
    ''' </summary>
    Private Sub KOPGBDLJAOHNHFADJHGEOLBKMKMMFGGDHPMC(listView As ObjectListView, fillFreeSpace As Boolean)

        Try

            For Each pColumn As OLVColumn In listView.AllColumns
                pColumn.FillsFreeSpace = fillFreeSpace
            Next

            listView.AutoSizeColumns()
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    Private Sub FKDLFMAAPLDKCFGADIECGLDCKIBKKLHKGEGH(sender As Object, e As EventArgs) _
        Handles superTab.Click
        DIENAFNIOGBBMGHHNMAAIFMFMDGKOFKGGBDE()
    End Sub

    ''' <summary>
    ''' Calls the shared helper with True; no Handles clause is attached, so it runs only if wired
    ''' elsewhere.
    ''' </summary>
    Private Sub MPCGJKCNBKHEFKEHOIGNMGNMOCNHEOEJNMIF(sender As Object, e As EventArgs)
        FBLONKPJKMMPLDOPMAOAIEFJDKLELJMAONHN.ODLKPHMBAAAOEGOGIKDHOGBLOEDCCCGGLEFL.CHJLDELPMEMPNFBHJMLNGBPJCOLONCHEAFML(True)
    End Sub

    Private Sub KKAECOIPBGCNIBFLNIFEGNBMNKCOIFNBMKOO(sender As Object, e As EventArgs) _
        Handles buttonChange.Click
        Try

            ' Shell launches ModifyCommand as given. If there is no single app, or the command is
            ' empty or cannot be started, the exception goes to the shared handler.
            Call Shell(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().ModifyCommand, AppWinStyle.NormalFocus)
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    Private Sub EOAAPLACNHPEKBJHMNGGIOBLIMCLMMMKDFDF(sender As Object, e As EventArgs) _
        Handles buttonRepair.Click
        Try

            ' Runs RepairCommand the same way; the button is visible only when the single app
            ' reports CanBeRepaired.
            Call Shell(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().RepairCommand, AppWinStyle.NormalFocus)
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub


    Private Sub PFIPPGKOOBKJELENPBMLCONCNHJHGCKBKPJN(sender As Object, e As EventArgs) _
        Handles itemPanelSelectedApps.ItemClick
        Try

            ' Only label items in the selected-apps panel carry an app name in their Text, so any
            ' other sender is ignored.
            Dim itm = TryCast(sender, LabelItem)
            If itm Is Nothing Then Return

            ' The app is matched by exact Name. No match selects nothing, and SingleOrDefault
            ' throws if two apps share the name, which ends up in the catch block.
            ulist.SelectedObject = ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB().SingleOrDefault(Function(app) app.Name = itm.Text)
            ulist.EnsureModelVisible(ulist.SelectedObject)
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    Private Sub DOHPIIGOBHJMFAHLEKECOGFOMJHFECOCJJKM(sender As Object, e As EventArgs) _
        Handles buttonPromo.Click
        ' The search text travels in the button's Tag; a Tag that is not a String leaves the click
        ' without effect.
        Dim SearchString = TryCast(buttonPromo.Tag, String)
        If SearchString IsNot Nothing Then HFJLHGOCDPIJNBIPMMPHKBBJFKDKHMCDLFKA.PBIIGIFFDCPLNMCNAMIDDLAOHNMIMNEKHEDL(SearchString)
    End Sub

    Private Sub ICLBLLPOHDELCDOCCGHMBOBDEJBKALPLMDMD(sender As Object, e As EventArgs) _
        Handles switchAutosizeColumns.ValueChanged
        ' Saves the setting under "AutoFitColumns" in the General section first, then applies it
        ' to both lists.
        HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.LCNNLGEFEBGDMMPLOLKFMANGEDKLJMACJJGP(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.PPGDLFOOADMDPHOKINCIPLPGFGDHPHMEOGOI.General, "AutoFitColumns", switchAutosizeColumns.Value)
        KOPGBDLJAOHNHFADJHGEOLBKMKMMFGGDHPMC(ulist, switchAutosizeColumns.Value)
        KOPGBDLJAOHNHFADJHGEOLBKMKMMFGGDHPMC(uhistorylist, switchAutosizeColumns.Value)

    End Sub

    Private Sub DCFOJJNKDAFPEHHLAOAKBDBJPELNBDGBKHOA(sender As Object, e As EventArgs) _
        Handles uhistorylist.SelectionChanged
        OBNGHEENFHDNBIOIBACFGBNCMKBMLAFIALBJ()
    End Sub

    Private Sub OBNGHEENFHDNBIOIBACFGBNCMKBMLAFIALBJ()
        ' Delete and copy need at least one selected history row, while online search needs
        ' exactly one. The report button depends only on whether the list holds any history
        ' entries at all.
        Dim isSelected As Boolean = uhistorylist.SelectedObjects.Count > 0
        CType(buttonUhistoryDeleteSelected, BaseItem).Enabled = isSelected
        CType(buttonCopyUlist, BaseItem).Enabled = isSelected
        CType(buttonSearchOnlineUList, BaseItem).Enabled = uhistorylist.SelectedObjects.Count = 1

        CType(buttonHistoryReport, BaseItem).Enabled = Linq.Enumerable.Any(Linq.Enumerable.OfType(Of UninstallHistoryEntry)(uhistorylist.Objects))
    End Sub


    Private Sub AJFILNHJCKBJGMKLOJKHNDKAFAKHLIIKIMBE(sender As Object, e As EventArgs) _
        Handles buttonHistoryReport.Click
        ' Reads FilteredObjects, so the report honours the current filter, and orders entries by
        ' UninstallDate with the newest first.
        KBPPFPALMKHLMCMKOOPHPNAGAGHHGMCHJCGJ(
            My.Resources.UninstallHistory, uhistorylist, Linq.Enumerable.OrderByDescending(Linq.Enumerable.OfType(Of EPJGMHMHNGFDFNACEOEOKHNMJILEHJIMIOCG.KJFHKCDJCGLIHNMMNFBGPHENPKKGNCIOHLPL)(uhistorylist.FilteredObjects), Function(i) i.UninstallDate).ToList(), "UninstallHistoryReport")
    End Sub


    Private Sub OIJGAALMGDIOOCAEKMLLAAIFCLDAOPKFAHBB(sender As Object, e As EventArgs) _
        Handles buttonUhistoryDeleteSelected.Click
        ' Asks for Yes/No confirmation before deleting the selected history rows; the dialog gets
        ' a fixed Name so it can be told apart from other dialogs.
        LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK(New LGODJGKEGGLNBIADECLGKLKINEHIKHMECEJJ(JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ.Question, My.Resources.Would_you_like_to_delete_this_, BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.YesNo, True, Nothing) With {.Name = "DialogFormDeleteFromUninstallHistory"}, False, 700)
    End Sub

    Private Sub MEDEPBANPMDLPENCMFMCKKHNOAJICHCEHNEP(sender As Object, e As EventArgs) _
        Handles btnAdvancedDetailsView.Click


    End Sub

    Private Sub NFDLNPCENOAHIGJGOAIILMDBGDAODLALOJEJ(sender As Object, e As EventArgs) _
        Handles buttonMove.Click, buttonMoveCm.Click
        Try


            ' With no single app the click does nothing; otherwise the move dialog is built for
            ' that app and shown.
            If AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP() Is Nothing Then Return
            LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK(New CFEHKGJJKKDIPMPBNOOELOIPLFMNIEKAHAHN(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP()), False, 700)


        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try

    End Sub

    Private Sub FHCCFHJOMOFPPCFPDEECFMKBKBAMEAHEOIOK(sender As Object, e As EventArgs) _
        Handles buttonCopyUlist.Click

        ' With no selection the whole list is copied, so the button acts as "copy all" when
        ' nothing is selected.
        uhistorylist.CopyObjectsToClipboard(If(uhistorylist.SelectedObjects.Count > 0, uhistorylist.SelectedObjects, uhistorylist.Objects))

    End Sub

    Private Sub GCGMPGBINPLMAOLBIJDLEFLMGDBIHHFEHMLM(sender As Object, e As EventArgs) _
        Handles buttonSearchOnlineUList.Click
        Dim pHistoryEntry = TryCast(uhistorylist.SelectedObject, UninstallHistoryEntry)
        If pHistoryEntry IsNot Nothing Then
            HFJLHGOCDPIJNBIPMMPHKBBJFKDKHMCDLFKA.DOOAOAGPAHHGDBGFMMBDIDOLEKAHLHHONDIH(pHistoryEntry.Name)
        End If
    End Sub

    Private Sub BJPPGFBMLMNOJPKAIAMCHBHFHFDDCDKNCGAI(sender As Object, e As EventArgs) _
        Handles switchUninstallHistory.ValueChanged
        ' The value is stored and saved only while the guard flag is true. Changes made while it
        ' is false are neither remembered nor written.
        If EOPMLCFJBHENEACFBKAEKAPBFGCFMHJGJCDK Then
            IMIAPFGJAJKFCIBKEAHHBBNDLGHGOKMDJMHO = switchUninstallHistory.Value
            HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.LCNNLGEFEBGDMMPLOLKFMANGEDKLJMACJJGP(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.PPGDLFOOADMDPHOKINCIPLPGFGDHPHMEOGOI.General, "UninstallHistory", IMIAPFGJAJKFCIBKEAHHBBNDLGHGOKMDJMHO)
            EPBMIDJFBNHNOGNCLGHIBANKOKIHFKMKENAM()
        End If

    End Sub

    Private Sub CHJIJPDHMPOHJLGHBHAFAMGOFLEFLFBLOHEI(sender As Object, e As AfterSortingEventArgs) _
        Handles ulist.AfterSorting
        ' A null SelectedTab makes both checks False, so the sort is still recorded; only the
        ' "TABGRPrecent" and "TABGRPhistory" tabs, matched case-insensitively, skip recording.
        If Not If(superTab.SelectedTab?.Name.Equals("TABGRPrecent", StringComparison.InvariantCultureIgnoreCase), False) AndAlso _
           Not If(superTab.SelectedTab?.Name.Equals("TABGRPhistory", StringComparison.InvariantCultureIgnoreCase), False) Then
            ' The sort-state object is created on the first qualifying sort and then updated in
            ' place with the new column and order.
            If HFCHDEKEMLGJLLLKLJCPMDOGIEOCELFCCNNL Is Nothing Then
                HFCHDEKEMLGJLLLKLJCPMDOGIEOCELFCCNNL = New GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.LGBKMBANDNNBFGGNNFCHHIGOPFEBCHCCMEEI(ulist.PrimarySortColumn, ulist.PrimarySortOrder)
            Else
                HFCHDEKEMLGJLLLKLJCPMDOGIEOCELFCCNNL.MMDOGGPFCAHFGGPFDDEPHFFBALPLACBBHIKO(ulist.PrimarySortColumn)
                HFCHDEKEMLGJLLLKLJCPMDOGIEOCELFCCNNL.PABAFEDLINLIDDKPLMAAHGBLMHBOOMMKGJOG(ulist.PrimarySortOrder)

            End If
        End If

    End Sub

    Private Sub MKIDJKCDOHAEHBDPBECHDAKFJPINKIMNNNLG(sender As Object, e As CreateGroupsEventArgs) _
        Handles ulist.BeforeCreatingGroups

        Try


            ' Grouping by Version or Size keeps the incoming primary order, InstalledDate puts the
            ' newest first, and any other column sorts ascending.
            Select Case e.Parameters.GroupByColumn.AspectName
                Case "Version", "Size"
                Case "InstalledDate" : e.Parameters.PrimarySortOrder = SortOrder.Descending
                Case Else : e.Parameters.PrimarySortOrder = SortOrder.Ascending
            End Select

            e.Parameters.SecondarySortOrder = SortOrder.Ascending
            ' Rows within each group are ordered by the Name column ascending. Single throws
            ' unless exactly one column has the aspect "Name", and that exception is passed to the
            ' shared handler.
            e.Parameters.SecondarySort = ulist.AllColumns.Single(Function(c) c.AspectName = "Name")

        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try

    End Sub


End Class
End Namespace
