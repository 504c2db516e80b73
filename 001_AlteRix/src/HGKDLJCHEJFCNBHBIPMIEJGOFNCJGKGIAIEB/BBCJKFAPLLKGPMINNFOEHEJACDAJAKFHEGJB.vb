' Runs the leftover scan and removal flow for an app. A BackgroundWorker handler scans the primary
' app and related apps into one shared results object, and it pushes results the UI has not yet
' seen through ReportProgress as they build up. When the scan completes, control moves to a
' confirmation page and then a removal page, each embedded in panelContainer. Each page's
' FormClosed handler picks the next step from its DialogResult and from the flags stored in the
' fields.
Imports System.ComponentModel
Imports AlteRix

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Friend Class BBCJKFAPLLKGPMINNFOEHEJACDAJAKFHEGJB
    Inherits Form

    ''' <summary>
    ''' Apps to process; every step reads index 0 as the primary app, so the list must not be empty.
    ''' </summary>
    Private ReadOnly GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB As List(Of AlteRix.SmartyApp)
    ''' <summary>
    ''' Gets the primary app only after the removal page closes with OK.
    ''' </summary>
    Private ReadOnly BPJBOLNMINEHNHMGAMJFBLFMLBCMJDFOPNEJ As List(Of AlteRix.SmartyApp)
    ''' <summary>
    ''' When set, the confirmation page is skipped, and the removal page's close may continue even
    ''' if it was not confirmed.
    ''' </summary>
    Private ReadOnly KDEIGJNMLFJPCEBMNALBPBBNAIDBFKENFMDB As Boolean
    ''' <summary>
    ''' Passed to the confirmation page and also checked on the unconfirmed path in
    ''' MNHIOGHIHBOIILLNCLMOIFDJFGMHJONAMILJ.
    ''' </summary>
    Private HLHBFADIGOMPEOJJLEHHLIKKOONGLIKHBCAA As Boolean
    ''' <summary>
    ''' Passed with every batch of new results when the worker reports progress to the UI.
    ''' </summary>
    Private PBDAAICAAMDPPNPIHPHPOPBJEIGCBDMIIECG As List(Of ICCLDLDEOHJKFNAJLBEBJMLOAKHMENGMKFBO)
    ''' <summary>
    ''' Keep-settings choice copied from the confirmation page when it closes.
    ''' </summary>
    Private NIBCFIBLCIMEDAKNKCCDNOCLHDOLLCBIBLOH As Boolean
    ''' <summary>
    ''' True when the confirmation page closed with OK; also read later when the removal page
    ''' closes.
    ''' </summary>
    Private GJEOEGKENNPAJHDIBCHIJGKCBMFNNPCBPMKL As Boolean
    ''' <summary>
    ''' True when the removal page closed with OK.
    ''' </summary>
    Private FMPDFGFCIGHMIMEKMCFMJKHLGFDGPLODLPCA As Boolean
    ''' <summary>
    ''' File path deleted after a successful removal, but only if it is non-empty and exists.
    ''' </summary>
    Private ReadOnly LJMBAJAPMBDBJCAMJBGABJLGOOEBMPGCPDAO As String
    ''' <summary>
    ''' Text put into labelActiveTask before the LCMIEIIKPOEDLANJIHMHJNALADIFBHLJDGKN scan starts.
    ''' </summary>
    Private NPGHELNDPEFCJJHLOPDCEHOABDIIKFPNJOKD As String
    Private IJMNAMCFAHCMIPNJBDNOBBGIMEMJFKONCJIK As BackgroundWorker
    ''' <summary>
    ''' Replaced at the start of each scan; its token reaches every scanning call.
    ''' </summary>
    Private CDAFJPFOONFKAKEJOGONBAPPMBKGKNECLAOJ As Threading.CancellationTokenSource

    ''' <summary>
    ''' DoWork body. It checks for cancellation between stages and raises the progress value in
    ''' fixed steps of 10, 30, 40, 60, 90 and 100. Each early Return or exception still runs the
    ''' Finally call, and exceptions go to the handler instead of reaching the worker.
    ''' </summary>
    Private Sub LBGEFOLOHCGJJAECPNLDJFJEADOKGOBGNKFD(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            CDAFJPFOONFKAKEJOGONBAPPMBKGKNECLAOJ = New Threading.CancellationTokenSource
            FDAHGFNKPNDLCJOLLLLOBGNMDCEGANOOFADM.HFPGHBMIACKIMIFOJEGDLMMNBBNACPPIHNCN(10, 100)

            Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)

            ' If the app list is empty this throws, and the outer Catch handles it.
            Dim firstApp = GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB(0)
            Dim hasFiles = IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD.JADPMMJFNLLINGLGFHBDMCPFCNHLGBHHANCP.OANNEHIMDAIDCHGKLDPCDCHDJAGIGCDEACNA(firstApp, firstApp.InstallLocation)

            ' Related apps are visible apps whose key passes PathHasGotFiles against the primary
            ' app's install location; the primary app is first in the scan order.
            Dim relatedApps = ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB().Where(Function(app As AlteRix.SmartyApp) Not app.IsHidden AndAlso app.Key.PathHasGotFiles(firstApp.InstallLocation)).ToList
            Dim apps As New List(Of AlteRix.SmartyApp) From {firstApp}
            apps.AddRange(relatedApps)
            Dim leftoverFiles As New List(Of FileResult)
            Dim results As SmartyResults

            For Each currentApp In apps
                If worker.CancellationPending Then
                    e.Cancel = True
                    Return
                End If
                ' Each call returns the shared results object, so every app's findings build up in
                ' one place.
                results = MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA()
                IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD.JADPMMJFNLLINGLGFHBDMCPFCNHLGBHHANCP.POLLBMDJDMEJELOPALEMLLHPMMDJPECIHIGF(currentApp, hasFiles, results, CDAFJPFOONFKAKEJOGONBAPPMBKGKNECLAOJ.Token)
                IMOICMKIGFJAGIKBDDDDKBFFFCFDOPFLOBHK(results)
            Next

            FDAHGFNKPNDLCJOLLLLOBGNMDCEGANOOFADM.HFPGHBMIACKIMIFOJEGDLMMNBBNACPPIHNCN(30, 100)
            If worker.CancellationPending Then
                e.Cancel = True
                Return
            End If
            ' Shows the UI whatever the per-app scans found before the next stage begins.
            BAIHPJBHPPCDFFLBANKIBFOLHLOFLHGMPKGA(worker, CDAFJPFOONFKAKEJOGONBAPPMBKGKNECLAOJ.Token)

            FDAHGFNKPNDLCJOLLLLOBGNMDCEGANOOFADM.HFPGHBMIACKIMIFOJEGDLMMNBBNACPPIHNCN(40, 100)
            Dim installFiles As New List(Of String)
            ' Takes a snapshot of found file paths under the install location; the service scan
            ' and extra-file step below use this list.
            installFiles.AddRange(MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().FileResults.Where(Function(f) f.Key.PathHasGotFiles(firstApp.InstallLocation)).Select(Function(f) f.PathToFile).ToList)

            results = MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA()
            IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD.JADPMMJFNLLINGLGFHBDMCPFCNHLGBHHANCP.JJBGBHCDKCMMPEIBPGNGIHEJKDEDNFNDFCNB(firstApp, results)
            IMOICMKIGFJAGIKBDDDDKBFFFCFDOPFLOBHK(results)
            FDAHGFNKPNDLCJOLLLLOBGNMDCEGANOOFADM.HFPGHBMIACKIMIFOJEGDLMMNBBNACPPIHNCN(60, 100)

            BAIHPJBHPPCDFFLBANKIBFOLHLOFLHGMPKGA(worker, CDAFJPFOONFKAKEJOGONBAPPMBKGKNECLAOJ.Token)

            EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.AKNOKEBMGJPFFHCJICBNIKNPLJKCPEBLKEJF(labelActiveTask, NPGHELNDPEFCJJHLOPDCEHOABDIIKFPNJOKD, Nothing)

            MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA.Add(New IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD.LCMIEIIKPOEDLANJIHMHJNALADIFBHLJDGKN().FMLKJPPECPAAOFLFLJNNPCOMKIDKNNMAAEMD(apps, installFiles, CDAFJPFOONFKAKEJOGONBAPPMBKGKNECLAOJ.Token))

            If worker.CancellationPending Then
                e.Cancel = True
                Return
            End If
            BAIHPJBHPPCDFFLBANKIBFOLHLOFLHGMPKGA(worker, CDAFJPFOONFKAKEJOGONBAPPMBKGKNECLAOJ.Token)
            FDAHGFNKPNDLCJOLLLLOBGNMDCEGANOOFADM.HFPGHBMIACKIMIFOJEGDLMMNBBNACPPIHNCN(90, 100)

            Dim serviceResults = IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD.JADPMMJFNLLINGLGFHBDMCPFCNHLGBHHANCP.EFNHIHCBEOCMJGALDIBKJMDOKJCJONIDFMOI(firstApp, installFiles, CDAFJPFOONFKAKEJOGONBAPPMBKGKNECLAOJ.Token).ToList

            ' Keeps install paths that pass OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG, drops any path
            ' already held as a file result, and marks whole-folder deletion per path.
            Dim extraFiles = installFiles.Where(Function(f) NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG(f)).Except(MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().FileResults.Select(Function(f) f.PathToFile)).Select(Function(f) New FileResult(f) With {.DeleteEntireFolder = NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.BFHMPOKFJJKNOPPOGGBJMHIMHDFIFMMMAHKG(f)}).ToList

            For Each extraFile In extraFiles
                If worker.CancellationPending Then
                    e.Cancel = True
                    Return
                End If
                MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().Add(extraFile.PathToFile, extraFile.DeleteEntireFolder, False, "")
            Next

            MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().Add(serviceResults)

            ' Adds the uninstall key itself only when no registry result already refers to the
            ' install location and the check on that key returns True.
            If Not MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().RegistryResults.Any(Function(r) r.Key.PathOrFileHasGotStuff(firstApp.InstallLocation)) AndAlso JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.OECONOGLCJHOIGHIIBCKAFOCJGDMBACJAGIB(firstApp.Hkey, firstApp.UninstallKeyPath) Then
                MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA.Add(firstApp.Hkey, firstApp.UninstallKeyPath, String.Empty, String.Empty, True, False)
            End If

            Try
                ' Result is True when any lowercased name from that collection hashes to the fixed
                ' value; if anything throws, Result stays Nothing, which the completion handler
                ' reads as False.
                e.Result = IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD.JADPMMJFNLLINGLGFHBDMCPFCNHLGBHHANCP.GNBFFEBDOMGLBOCIGMNAABDEKIIOOJPMHDAN.Select(Function(f) NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.CKNJMNJNABNLAJAENBJOOENCAMCAIBEIILHP(f, False).ToLowerInvariant.GetHashCode()).Any(Function(n) n.Equals(1703095055))
            Catch
            End Try

            ' Final push, so results added after the 60% stage reach the UI.
            BAIHPJBHPPCDFFLBANKIBFOLHLOFLHGMPKGA(worker, CDAFJPFOONFKAKEJOGONBAPPMBKGKNECLAOJ.Token)
            If worker.CancellationPending Then
                e.Cancel = True
                Return
            End If

            FDAHGFNKPNDLCJOLLLLOBGNMDCEGANOOFADM.HFPGHBMIACKIMIFOJEGDLMMNBBNACPPIHNCN(100, 100)
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        Finally
            GMNJLDPINKJLBLAKJJNBBCKGHBGDKBPJMDOF()
        End Try
    End Sub

    ''' <summary>
    ''' Sends only results not yet marked Shown, and does nothing when HasNewResults is false.
    ''' Errors are handled here and do not stop the scan.
    ''' </summary>
    Private Sub BAIHPJBHPPCDFFLBANKIBFOLHLOFLHGMPKGA(worker As BackgroundWorker, token As Threading.CancellationToken)
        Try
            If MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().HasNewResults Then

                Dim newResults As New List(Of AnalyzeResult)

                ' A deferred query: the size loop below runs it again, so Shown must stay false
                ' until that loop ends or it would list nothing.
                Dim fileResults = MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().FileResults.Where(Function(r) Not r.Shown)
                newResults.AddRange(fileResults.OfType(Of AnalyzeResult).ToList())
                newResults.AddRange(MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().RegistryResults.Where(Function(r) Not r.Shown).OfType(Of AnalyzeResult).ToList())
                newResults.AddRange(MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().ServiceResults.Where(Function(r) Not r.Shown).OfType(Of AnalyzeResult).ToList())

                For Each fileResult In fileResults
                    If token.IsCancellationRequested Then
                        ' On cancellation nothing is marked Shown or reported, so these results
                        ' stay pending.
                        Return
                    End If
                    Dim size As Long = NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.PKMECNFJMKIGDNPONAEDLPOBIPPJAKAIAIIG(fileResult.PathToFile)
                    fileResult.Size = size
                Next

                newResults.ForEach(Sub(r) r.Shown = True)

                ' Progress percentage is always 0; the payload carries the batch and a value built
                ' from the batch and the shared list.
                worker.ReportProgress(0, New JMBFAOICFGEJBKJLHCFLNOLHGIDMNGIEJNNB(newResults, ICCLDLDEOHJKFNAJLBEBJMLOAKHMENGMKFBO.DCLAAKEEFHKPPDEMMAAFEOEPMHGCIEIFPGHJ(newResults, PBDAAICAAMDPPNPIHPHPOPBJEIGCBDMIIECG)))

            End If
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when not cancelled; a Nothing result counts as False, so a failed scan is treated
    ''' as a plain False.
    ''' </summary>
    Private Sub AMGOPOLGPCAOKKLAPMJBNNNCNJBEKHIHPIAP(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If Not e.Cancelled Then
            HMMKOIPILPFPPFILGBJDCGPCIILDGAKJIGLA(Not e.Result Is Nothing AndAlso CBool(e.Result))
        End If
    End Sub

    ''' <summary>
    ''' Hosts a form as a borderless child that fills panelContainer. TopLevel must be False before
    ''' Parent is set, because WinForms refuses to parent a top-level form. The handler is attached
    ''' before Show so the close always reaches it.
    ''' </summary>
    Private Sub AGCFEEBJICDCDELLMBKLCGHLBIHCAABCJDAD(page As Form, closedHandler As FormClosedEventHandler)
        barAnalyze.Hide()
        panelBottomInfo.Hide()
        itemPanelUninstallOptions.Hide()
        panelTop.Hide()
        page.BackColor = panelContainer.Style.BackColor1.Color
        page.TopLevel = False
        page.FormBorderStyle = FormBorderStyle.None
        page.Anchor = CType(AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Top, AnchorStyles)
        page.Parent = panelContainer
        page.Dock = DockStyle.Fill
        AddHandler page.FormClosed, closedHandler
        page.BringToFront()
        page.Show()
    End Sub

    ''' <summary>
    ''' Closing the confirmation page without OK resets the view and re-enables controls; OK goes on
    ''' to the removal page with the keep-settings choice.
    ''' </summary>
    Public Sub HBEBIFFNNMNKFMHHHOENOKHHEPHPOCJGNEKF(sender As Object, e As FormClosedEventArgs)
        Dim keepSettings As Boolean = CType(sender, MKLOGPHFEBEOBCBOFACMNBGLBEEFMODCNCLF).MIPPOOAJIGFOKFMCCHIOLBIDILOPIBMGLNGH
        NIBCFIBLCIMEDAKNKCCDNOCLHDOLLCBIBLOH = keepSettings
        GJEOEGKENNPAJHDIBCHIJGKCBMFNNPCBPMKL = CType(sender, MKLOGPHFEBEOBCBOFACMNBGLBEEFMODCNCLF).DialogResult = DialogResult.OK
        If Not GJEOEGKENNPAJHDIBCHIJGKCBMFNNPCBPMKL Then
            PNANLMABDFPPNFGJCCKOFKCKKHBKKDPDNPIC()
            AKLIILFNKHHPNBOLPOCFBIBFMMOBPAALFBND(True)
        Else
            MNHIOGHIHBOIILLNCLMOIFDJFGMHJONAMILJ(GJEOEGKENNPAJHDIBCHIJGKCBMFNNPCBPMKL, NIBCFIBLCIMEDAKNKCCDNOCLHDOLLCBIBLOH)
        End If
    End Sub

    ''' <summary>
    ''' After the removal page: with OK, the file is deleted and the primary app is recorded. With
    ''' at least two apps (Count 2 gives 1 &gt; 0) and either confirmation or the skip flag, the
    ''' chained path runs; otherwise ABCGPFHPHMDINBEDKJDNCCMEBGOKANJNFIEF(False) runs.
    ''' </summary>
    Public Sub BAOPLOOMJNBBMCLCBPBBBNPCBNCFGNLNLMLL(sender As Object, e As FormClosedEventArgs)
        FMPDFGFCIGHMIMEKMCFMJKHLGFDGPLODLPCA = CType(sender, Form).DialogResult = DialogResult.OK
        If FMPDFGFCIGHMIMEKMCFMJKHLGFDGPLODLPCA Then
            If Not String.IsNullOrEmpty(LJMBAJAPMBDBJCAMJBGABJLGOOEBMPGCPDAO) AndAlso System.IO.File.Exists(LJMBAJAPMBDBJCAMJBGABJLGOOEBMPGCPDAO) Then
                System.IO.File.Delete(LJMBAJAPMBDBJCAMJBGABJLGOOEBMPGCPDAO)
            End If
            BPJBOLNMINEHNHMGAMJFBLFMLBCMJDFOPNEJ.Add(GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB(0))
        End If
        If (GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB.Count - 1 > 0) And (GJEOEGKENNPAJHDIBCHIJGKCBMFNNPCBPMKL OrElse KDEIGJNMLFJPCEBMNALBPBBNAIDBFKENFMDB) Then
            AKLIILFNKHHPNBOLPOCFBIBFMMOBPAALFBND(True)
            HDLBCFAOGLAOLKJFDEHELCNKHGALBBDCGCOM(True)
        Else
            ABCGPFHPHMDINBEDKJDNCCMEBGOKANJNFIEF(False)
        End If
    End Sub

    ''' <summary>
    ''' Disables controls, then shows the confirmation page for the primary app, or goes straight to
    ''' removal when the skip flag is set.
    ''' </summary>
    Private Sub GHINDFFKGJLBNHNGDMGGHFJCDLPIMKMJIABJ()
        Try
            AKLIILFNKHHPNBOLPOCFBIBFMMOBPAALFBND(False)

            If Not KDEIGJNMLFJPCEBMNALBPBBNAIDBFKENFMDB Then
                AGCFEEBJICDCDELLMBKLCGHLBIHCAABCJDAD(New MKLOGPHFEBEOBCBOFACMNBGLBEEFMODCNCLF(GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB(0).Name, HLHBFADIGOMPEOJJLEHHLIKKOONGLIKHBCAA), AddressOf HBEBIFFNNMNKFMHHHOENOKHHEPHPOCJGNEKF)
            Else
                MNHIOGHIHBOIILLNCLMOIFDJFGMHJONAMILJ(True, False)
            End If
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    Private Sub MNHIOGHIHBOIILLNCLMOIFDJFGMHJONAMILJ(confirmed As Boolean, Optional keepSettings As Boolean = False)
        If Not confirmed Then
            ' With the flag set and the key check on the primary app returning False, the
            ' removal-page close logic runs with this form as sender, so its own DialogResult
            ' decides the OK branch.
            If HLHBFADIGOMPEOJJLEHHLIKKOONGLIKHBCAA And Not IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD.JADPMMJFNLLINGLGFHBDMCPFCNHLGBHHANCP.EOGONAGONGLLFFHJHDNGKGJCLPFNFPINDGCE(GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB(0).Key) Then
                BAOPLOOMJNBBMCLCBPBBBNPCBNCFGNLNLMLL(Me, New FormClosedEventArgs(CloseReason.None))
            Else
                AKLIILFNKHHPNBOLPOCFBIBFMMOBPAALFBND(True)
                Show()
            End If
        Else
            ' The removal page gets the shared results, the keep-settings choice, the skip flag
            ' and the restore-point switch value.
            AGCFEEBJICDCDELLMBKLCGHLBIHCAABCJDAD(New KLBIPKBKMHGIEFNHHEKAKKFDIHCJOGGINMFH(GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB(0), keepSettings, MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA(), KDEIGJNMLFJPCEBMNALBPBBNAIDBFKENFMDB, switchCreateRestorePoint.Value), AddressOf BAOPLOOMJNBBMCLCBPBBBNPCBNCFGNLNLMLL)
        End If
    End Sub

    Private Function GPHDAGPMGOINONBBPBFDHPLKIPIFHOFIODNA() As Boolean
        ' False when no worker has been created yet.
        Return If(IJMNAMCFAHCMIPNJBDNOBBGIMEMJFKONCJIK Is Nothing, False, IJMNAMCFAHCMIPNJBDNOBBGIMEMJFKONCJIK.IsBusy)
    End Function

    ''' <summary>
    ''' On closing, alist is passed to the helper; errors are handled and do not cancel the close.
    ''' </summary>
    Private Sub LALCOJKADCBLCDPNNFBEAKGOKIDCIELKOILN(sender As Object, e As FormClosingEventArgs)
        Try
            EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.BMFMBOGNNDBMGDILBPCKNMBMAHHCLBGAABNI(alist)
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

End Class
End Namespace
