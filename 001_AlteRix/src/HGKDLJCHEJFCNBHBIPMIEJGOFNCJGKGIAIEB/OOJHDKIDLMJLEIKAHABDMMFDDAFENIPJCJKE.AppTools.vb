' Handles the ribbon, context-menu and quick-button actions for the list entry returned by
' AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP(): copying rows or single columns to the clipboard, picking
' a new icon, opening or correcting the install location, deleting the entry, and opening its web
' links. Most actions read the current entry afresh on each call and send any exception to
' FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle instead of
' letting it reach the event caller. Changes to an entry follow one order: the stored settings
' under its key are written or cleared, then the entry is dropped from ulist and from the
' collection returned by JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB(), then a reload or redraw is
' requested by key. Questions to the user go through LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK as named
' dialog forms, and no answer is processed inside the method that shows them.
Imports DevComponents.DotNetBar
Imports AlteRix

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
    Partial Public Class OOJHDKIDLMJLEIKAHABDMMFDDAFENIPJCJKE
        Inherits DevComponents.DotNetBar.Metro.MetroAppForm

#Region "Copy columns to clipboard"

        ''' <summary>
        ''' Buttons whose names start with neither btnCP nor btnCopy return at once, so one
        ''' ItemClick handler can serve the whole ribbon.
        ''' </summary>
        Private Sub EMDPDLKLKEEBPOCENCMPCOFMLLKPAJKOMBIC(ByVal sender As Object, ByVal e As EventArgs) Handles ribbonInfo.ItemClick
            Try
                Dim appbutton = DirectCast(sender, ButtonItem)
                If Not (appbutton.Name.StartsWith("btnCP") OrElse appbutton.Name.StartsWith("btnCopy")) Then
                    Return
                End If
                ' The clipboard is cleared before anything is built, so a column that yields no
                ' text leaves the clipboard empty rather than holding older data.
                My.Computer.Clipboard.Clear()
                ' Copy complete lists to clipboard
                If appbutton.Name = "btnCPAll" OrElse appbutton.Name = "btnCopy" OrElse appbutton.Name = "btnCPCAll" Then
                    ' btnCPAll, btnCopy and btnCPCAll copy whole rows: the selected objects when
                    ' at least one is selected, otherwise every object in ulist.
                    ulist.CopyObjectsToClipboard(CType(If(ulist.SelectedObjects.Count > 0, ulist.SelectedObjects, ulist.Objects), IList))
                    ' Copy column to clipboard
                ElseIf HFCKKJIHANCONPFDIAHJBNHPFIHFBKHECLPB().Any() Then
                    ' Removing btnCPC before btnCP matters because btnCP is contained in btnCPC;
                    ' for example btnCPCVersion gives Version and btnCPName gives Name, and the
                    ' match below ignores case.
                    Dim columnName As String = appbutton.Name.Replace("btnCPC", String.Empty).Replace("btnCP", String.Empty)
                    Dim textToCopy As String = String.Empty
                    ' Each item from HFCKKJIHANCONPFDIAHJBNHPFIHFBKHECLPB() becomes one line
                    ' joined with Environment.NewLine; dates use their default ToString form and
                    ' size uses FormattedSize. A name that matches no case leaves textToCopy
                    ' empty, so nothing is copied.
                    Select Case columnName.ToLowerInvariant()
                        Case "name"
                            textToCopy = String.Join(Environment.NewLine, HFCKKJIHANCONPFDIAHJBNHPFIHFBKHECLPB().Select(Function(i) i.Name).ToArray())
                        Case "publisher"
                            textToCopy = String.Join(Environment.NewLine, HFCKKJIHANCONPFDIAHJBNHPFIHFBKHECLPB().Select(Function(i) i.Publisher).ToArray())
                        Case "version"
                            textToCopy = String.Join(Environment.NewLine, HFCKKJIHANCONPFDIAHJBNHPFIHFBKHECLPB().Select(Function(i) i.Version).ToArray())
                        Case "size"
                            textToCopy = String.Join(Environment.NewLine, HFCKKJIHANCONPFDIAHJBNHPFIHFBKHECLPB().Select(Function(i) i.FormattedSize).ToArray())
                        Case "installdate"
                            textToCopy = String.Join(Environment.NewLine, HFCKKJIHANCONPFDIAHJBNHPFIHFBKHECLPB().Select(Function(i) i.InstalledDate.ToString()).ToArray())
                        Case "accessdate"
                            textToCopy = String.Join(Environment.NewLine, HFCKKJIHANCONPFDIAHJBNHPFIHFBKHECLPB().Select(Function(i) i.AccessedDate.ToString()).ToArray())
                        Case "installlocation"
                            textToCopy = String.Join(Environment.NewLine, HFCKKJIHANCONPFDIAHJBNHPFIHFBKHECLPB().Select(Function(i) i.InstallLocation).ToArray())
                    End Select
                    If Not String.IsNullOrEmpty(textToCopy) Then My.Computer.Clipboard.SetText(textToCopy)
                End If
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try
        End Sub

#End Region

#Region "ChangeAppIcon"

        ''' <summary>
        ''' Lets the user pick an icon for the current entry and, on success, stores the file path
        ''' and index under the entry's key in the InstalledIcons and InstalledIconsIndexes
        ''' sections, replaces Icon32 and Icon16, sets NeedsRefresh and asks
        ''' CHMGOFFNDMPNHCCGGNBBBADKCCDLFLNGHEMD to redraw by that key.
        ''' </summary>
        Private Sub KPPAIGGDKENEIIMDJEHPMIACKNFFFMFJBIIL()
            Try
                If AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP() Is Nothing Then Return
                Dim iconIndex As Integer = 0
                Dim key As String = AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().Key
                Dim iconPath = AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().PathToIcon
                ' An empty stored icon path, or one that OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG
                ' rejects, is replaced by shell32.dll under the folder read from the SYSTEMROOT
                ' environment variable, so the picker opens on that file.
                If String.IsNullOrEmpty(iconPath) OrElse Not NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG(iconPath) Then iconPath = Environ("SYSTEMROOT") & "\system32\shell32.dll"
                ' Any result other than DialogResult.OK ends the method with no setting or entry
                ' changed.
                If OHNMAEJAIOLEOBCDKJCBJPKLJIFFJEGEHLOL.LHPGENCGIDGFPPKAGACAFOKFJKELLEANKICC(Handle, iconPath, iconIndex) <> DialogResult.OK Then Return
                Dim icon16 As Image = Nothing
                Dim icon32 As Image = Nothing
                If iconPath <> String.Empty Then
                    ' Settings and the entry change only when HKIBDLINEOGPFJEBGKHDHLHOANCIGJCPCNBJ
                    ' returns True for the chosen path and index; the settings are written before
                    ' the entry's icons.
                    If IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD.JADPMMJFNLLINGLGFHBDMCPFCNHLGBHHANCP.HKIBDLINEOGPFJEBGKHDHLHOANCIGJCPCNBJ(iconPath, icon32, icon16, iconIndex) Then
                        HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.LCNNLGEFEBGDMMPLOLKFMANGEDKLJMACJJGP("InstalledIcons", key, iconPath)
                        HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.LCNNLGEFEBGDMMPLOLKFMANGEDKLJMACJJGP("InstalledIconsIndexes", key, iconIndex)
                        AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().Icon32 = icon32
                        AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().Icon16 = icon16
                        AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().NeedsRefresh = True
                        CHMGOFFNDMPNHCCGGNBBBADKCCDLFLNGHEMD(False, If(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP() IsNot Nothing, AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().Key, String.Empty), False)
                    End If
                End If
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try
        End Sub

        Private Sub ADAJIJLEGEPBBKAHAOPJBJJKNEPPJFNOFEBL(ByVal sender As Object, ByVal e As EventArgs) Handles btnChangeAppIcon.Click
            KPPAIGGDKENEIIMDJEHPMIACKNFFFMFJBIIL()
        End Sub

#End Region

#Region "Change Location"

        ''' <summary>
        ''' When NPKAMNIDEFIOMEGFHNFCBPEANDANDJPDPEEG returns True for the entry, its
        ''' InstallLocation first goes through FMGEILNPKMMCJCPAMMOJDAGMLGHCONGBGGGL; otherwise it is
        ''' used as stored. A location that OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG accepts goes to
        ''' GHNMCBAFGOCMDKKDBIFNCOEOABKIKJMDIGPD, and any other only raises a Yes/No warning named
        ''' DialogFormChangeLocation.
        ''' </summary>
        Private Sub FLPJIHMFONPKAGEGFHLPDJDMFCLFINAEIPIJ()
            Try
                If AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP() Is Nothing Then Return
                Dim location As String = If(NPKAMNIDEFIOMEGFHNFCBPEANDANDJPDPEEG(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP()), OIMHMFBADDFOMPNFDPIELIPLNMFDADNEEBPH.NCPNJPNPJGLCGOINJJCHBPIPGODDHDHDJCDP.FMGEILNPKMMCJCPAMMOJDAGMLGHCONGBGGGL(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().InstallLocation), AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().InstallLocation)
                If NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG(location) Then
                    NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.GHNMCBAFGOCMDKKDBIFNCOEOABKIKJMDIGPD(location)
                Else
                    LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK(New LGODJGKEGGLNBIADECLGKLKINEHIKHMECEJJ(JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ.Warning, My.Resources.This_path_does_not_exists_Woul, BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.YesNo, True, Nothing) With {.Name = "DialogFormChangeLocation"}, False, 700)
                End If
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try
        End Sub

        ''' <summary>
        ''' The folder browser starts at My Computer and names the app in its description; only an
        ''' OK result passes the chosen folder on, and Using disposes the dialog either way.
        ''' </summary>
        Private Sub PDLCDANAHJNDJFIHIECKPNCFNJFDMGDKNPOL(ByVal app As SmartyApp)
            Using f As New FolderBrowserDialog()
                f.RootFolder = Environment.SpecialFolder.MyComputer
                f.Description = My.Resources.Select_the_correct_path_for_ap & " (" & app.Name & ")"
                If f.ShowDialog() = DialogResult.OK Then IGIPMJEOHNMHOKKKCIAMCAPJCHOCCOGNDIND(app, f.SelectedPath)
            End Using
        End Sub

        ''' <summary>
        ''' An empty path does nothing, not even the final OOHLANLNNFMNHMFHLDHKMNEENJCCJALNPDFI
        ''' call. A path is accepted when OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG accepts it and
        ''' PNHHEONJFMMKFHHFMLLNPFJHJHCIAJNJAOCK, called with both flags True, returns False.
        ''' </summary>
        Private Sub IGIPMJEOHNMHOKKKCIAMCAPJCHOCCOGNDIND(ByVal app As SmartyApp, ByVal newPath As String)
            If Not String.IsNullOrEmpty(newPath) Then
                ' The checks and the stored value both use the result of
                ' HIEKOCFBPOCNBPGDGGBELICNGNKBHHBNENCN, not the raw dialog selection.
                newPath = NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.HIEKOCFBPOCNBPGDGGBELICNGNKBHHBNENCN(newPath)
                If NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG(newPath) AndAlso Not OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD.PNHHEONJFMMKFHHFMLLNPFJHJHCIAJNJAOCK(newPath, True, True) Then
                    Dim key As String = app.Key
                    FAEMFAPNFJIFAGMDBEFMEPAGMGFDHIMANDMG(key)
                    ' The new path is written as a String value named InstallLocation under the
                    ' app's Hkey and UninstallKeyPath, after the icon and NotCompleted settings
                    ' for its key are cleared.
                    JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.IKPOCNEOCHFNKAMELAEELEEEJEKKBOHHHEKA(app.Hkey, app.UninstallKeyPath, "InstallLocation", newPath, JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.HMJHCAEOHFOGIANFGGJMEKMLIDGPLAENNJHF.String)
                    ulist.RemoveObject(app)
                    ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB().Remove(app)
                    ' The entry is removed from the list and the collection before
                    ' JGGNFDCCCGCCMIEOHPPMPBIILFJJJJJNDNNA is called with the key saved above.
                    JGGNFDCCCGCCMIEOHPPMPBIILFJJJJJNDNNA(key, False, False)
                Else
                    LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK(New LGODJGKEGGLNBIADECLGKLKINEHIKHMECEJJ(JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ.Error, My.Resources.This_path_is_not_correct, BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.OK, True, Nothing) With {.Name = "DialogFormError"}, False, 700)
                End If
                ' Runs after both the accepted and the rejected branch.
                OOHLANLNNFMNHMFHLDHKMNEENJCCJALNPDFI()
            End If
        End Sub

        Private Sub CKNAIHGNMFIHIGFNCDNJGAHDBFIMGJENNJAI(ByVal sender As Object, ByVal e As EventArgs) Handles txtCommand.ButtonCustomClick
            FLPJIHMFONPKAGEGFHLPDJDMFCLFINAEIPIJ()
        End Sub

#End Region

#Region "Delete Entry"

        ''' <summary>
        ''' Starts the unconfirmed path, which only asks the question.
        ''' </summary>
        Private Sub GNPLGPBNBMHDBJPLIHCMIKHMEAKFBOCBDIDE()
            GNPLGPBNBMHDBJPLIHCMIKHMEAKFBOCBDIDE(False)
        End Sub

        ''' <summary>
        ''' Clears the InstalledIcons and NotCompleted settings for one key; both the delete and the
        ''' location change call it.
        ''' </summary>
        Private Sub FAEMFAPNFJIFAGMDBEFMEPAGMGFDHIMANDMG(ByVal key As String)
            HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.MEPHJBMJCOMAHOGPPMEKPFIGMMGDIDOCPNON("InstalledIcons", key)
            HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.MEPHJBMJCOMAHOGPPMEKPFIGMMGDIDOCPNON("NotCompleted", key)
        End Sub

        Private Sub GNPLGPBNBMHDBJPLIHCMIKHMEAKFBOCBDIDE(ByVal confirmed As Boolean)
            ' KCGGFIHNIIMFHKIKJAJHGLHNKOAKGLHDJEKK(False) here and
            ' KCGGFIHNIIMFHKIKJAJHGLHNKOAKGLHDJEKK(True) in Finally bracket every path, including
            ' the early return after the question and any exception.
            KCGGFIHNIIMFHKIKJAJHGLHNKOAKGLHDJEKK(False)
            Try
                If Not confirmed Then
                    ' Without confirmation only a Yes/No warning named DialogFormDeleteFromList is
                    ' shown and nothing is removed.
                    LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK(New LGODJGKEGGLNBIADECLGKLKINEHIKHMECEJJ(JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ.Warning, My.Resources.Would_you_like_to_delete_this_ & Environment.NewLine & My.Resources.Note_This_action_will_not_remo, BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.YesNo, True, Nothing) With {.Name = "DialogFormDeleteFromList"}, False, 700)
                    Return
                End If
                ' The confirmed delete passes the entry's Hkey and UninstallKeyPath to
                ' FPFIOMAAMFJFFGCAMHKGNOHAHGNLLFOKDHKK, then clears the settings for its key, then
                ' removes it from the collection and finally from ulist, reading
                ' AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP() again at each step.
                JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.FPFIOMAAMFJFFGCAMHKGNOHAHGNLLFOKDHKK(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().Hkey, AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().UninstallKeyPath)
                FAEMFAPNFJIFAGMDBEFMEPAGMGFDHIMANDMG(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().Key)
                ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB().Remove(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP())
                ulist.RemoveObject(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP())
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            Finally
                KCGGFIHNIIMFHKIKJAJHGLHNKOAKGLHDJEKK(True)
            End Try
        End Sub

        Private Sub KJOGCJBDHOKKOMIIOFCBKAHOOCDKKDEFDMHD(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelEntry.Click
            GNPLGPBNBMHDBJPLIHCMIKHMEAKFBOCBDIDE()
        End Sub

#End Region

#Region "Web/Information"

        Private Sub FLCKCGIMFGGDPPLLMCHCFNDAMMPCCGLHLJBP()
            Try
                If String.IsNullOrEmpty(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().WebHelpLink) Then Return
                ' A WebHelpLink that contains an at sign is opened with a mailto: prefix; any
                ' other non-empty value is passed to PBIIGIFFDCPLNMCNAMIDDLAOHNMIMNEKHEDL
                ' unchanged.
                If AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().WebHelpLink.Contains("@") Then HFJLHGOCDPIJNBIPMMPHKBBJFKDKHMCDLFKA.PBIIGIFFDCPLNMCNAMIDDLAOHNMIMNEKHEDL("mailto:" & AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().WebHelpLink) Else HFJLHGOCDPIJNBIPMMPHKBBJFKDKHMCDLFKA.PBIIGIFFDCPLNMCNAMIDDLAOHNMIMNEKHEDL(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().WebHelpLink)
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try
        End Sub

        Private Sub LPLLBCFPALFGNHFOGMNKNOHGBAMBIJDCPNPE()
            Try
                ' An entry with no WebUpdatesLink opens nothing.
                If Not String.IsNullOrEmpty(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().WebUpdatesLink) Then HFJLHGOCDPIJNBIPMMPHKBBJFKDKHMCDLFKA.PBIIGIFFDCPLNMCNAMIDDLAOHNMIMNEKHEDL(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().WebUpdatesLink)
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try
        End Sub

        Private Sub HBCPNIDOLMBACIEGEMDLHBLFBHPJCJIKBFKP()
            Try
                ' An entry with no WebInformationLink opens nothing.
                If Not String.IsNullOrEmpty(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().WebInformationLink) Then HFJLHGOCDPIJNBIPMMPHKBBJFKDKHMCDLFKA.PBIIGIFFDCPLNMCNAMIDDLAOHNMIMNEKHEDL(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().WebInformationLink)
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try
        End Sub

#End Region

#Region "ContextMenu Buttons"

        Private Sub IGABFCMDHMHFBEBFLBOACENABLJCKEPGNIBB(ByVal sender As Object, ByVal e As EventArgs) Handles ContextMenuBar.ItemClick
            Try
                Dim btn As ButtonItem = DirectCast(sender, ButtonItem)
                ' Both name tests run: GRP-prefixed items go to
                ' OJNIENMNAOLDPBGEDJNOCDMFFHGJMBADDJPE, and names containing btnCP go to the copy
                ' handler, which repeats its own prefix check.
                If btn.Name.StartsWith("GRP") Then OJNIENMNAOLDPBGEDJNOCDMFFHGJMBADDJPE(sender, e)
                If btn.Name.Contains("btnCP") Then EMDPDLKLKEEBPOCENCMPCOFMLLKPAJKOMBIC(sender, e)
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try
        End Sub

#End Region

#Region "Quick Buttons"

        Private Sub EGOOMKOCNAABJJPKLLIOHIOGBDJGFMBOKONJ(ByVal sender As Object, ByVal e As EventArgs) Handles btnCQuickWeb.Click
            ' The quick web button opens WebInformationLink.
            HBCPNIDOLMBACIEGEMDLHBLFBHPJCJIKBFKP()
        End Sub

        Private Sub PHNOIPJAGFOPJBHBLPLHJBNFNDODCDABJEMD(ByVal sender As Object, ByVal e As EventArgs) Handles btnCQuickSupport.Click
            ' The quick support button opens WebUpdatesLink.
            LPLLBCFPALFGNHFOGMNKNOHGBAMBIJDCPNPE()
        End Sub

        Private Sub MHEMMCOMIADNFNCINKHKHAIHGNHHEOPKMLKA(ByVal sender As Object, ByVal e As EventArgs)
            ' Opens WebHelpLink, including the mailto: case.
            FLCKCGIMFGGDPPLLMCHCFNDAMMPCCGLHLJBP()
        End Sub

        Private Sub CHIDGBONMGPACOENEJIDJNBOBAFINBGDOAJP(ByVal sender As Object, ByVal e As EventArgs) Handles btnCQuickInstallLocation.Click
            FLPJIHMFONPKAGEGFHLPDJDMFCLFINAEIPIJ()
        End Sub

#End Region

        Private Sub NCFHAHJJALAONBEECLOBODOHCMOJABJBKEFF(ByVal sender As Object, ByVal e As EventArgs) Handles btnSnapshotInstall.Click
            Try
                ' KCGGFIHNIIMFHKIKJAJHGLHNKOAKGLHDJEKK(False) is called before
                ' COCDFIIBCCFGMOLABINNEENFPDMEHCDANNLP is shown with the flag True.
                KCGGFIHNIIMFHKIKJAJHGLHNKOAKGLHDJEKK(False)
                LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK(New COCDFIIBCCFGMOLABINNEENFPDMEHCDANNLP(), True, 700)
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try
        End Sub
    End Class
End Namespace
