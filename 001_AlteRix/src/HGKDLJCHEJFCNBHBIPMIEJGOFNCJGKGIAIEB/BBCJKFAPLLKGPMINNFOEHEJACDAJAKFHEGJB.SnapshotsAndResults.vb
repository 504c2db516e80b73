' Loads a saved snapshot of leftover files, registry entries and services into the form's list and
' tree views, and handles the UI around it. COFIGCMOPFMGNCGGEIMDEEJDLJKHMEBDJLPP starts the load
' by disabling both views and running a BackgroundWorker. Its DoWork handler reads the snapshot
' and hands the file, registry and service groups to the UI through ReportProgress, one group at a
' time. The completion handler then either reports failure and hides the views, or re-enables them
' and refreshes the display. The other handlers copy the selected item's text, mirror tree
' selection into the list, lock controls while the uninstall wait panel shows, and persist the
' uninstall option switches.
Imports DevComponents.AdvTree
Imports System.ComponentModel
Imports System.Threading
Imports System.Drawing
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix
Imports Microsoft.VisualBasic.FileIO
Imports System.ServiceProcess
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Class BBCJKFAPLLKGPMINNFOEHEJACDAJAKFHEGJB
    Inherits Form

#Region "Fields"

    ''' <summary>
    ''' Worker that loads the snapshot; a new one is created for each load, and
    ''' KHDKHBDONPGGIIBDJAJFLCPHPNJNFCHOAHPI polls its IsBusy before it lets its own wait finish.
    ''' </summary>
    Private BAKJEPHJCEOHKOFGGBAMNIGAJIGJDGFJICOP As BackgroundWorker

#End Region

    ''' <summary>
    ''' Builds the clipboard text for the current selection. List view delegates to
    ''' HOPEFHOIPJAADNLMOADLILFPGPJEECNALMHF; otherwise the selected result is resolved, and with no
    ''' result the tree node's name is used. Registry results give the whole key path when the
    ''' folder is deleted or no value name exists, else the value name and value joined by a space,
    ''' so "Run" and "app.exe" become "Run app.exe".
    ''' </summary>
    Private Function HMFLFPHDHGAGAHAIBOIBHJNBLOMFJFGENCFP() As String
        Try
            If btnListView.Checked Then
                Return HOPEFHOIPJAADNLMOADLILFPGPJEECNALMHF()
            End If
            Dim nSSResult As AnalyzeResult = NBAOIJJAKPIFNOCLCPAOPLFOCGDAFBMICHHE(Nothing)
            If nSSResult Is Nothing Then
                Return myAdvTree.SelectedNode.Name
            Else
                Dim rrResult As RegistryResult = TryCast(nSSResult, RegistryResult)


                If rrResult IsNot Nothing Then
                    If rrResult.DeleteEntireFolder OrElse String.IsNullOrEmpty(rrResult.ValueName) Then
                        Return rrResult.RootKeyAndSubKey
                    Else
                        Dim text = rrResult.ValueName
                        If Not String.IsNullOrEmpty(rrResult.ValueValue) Then
                            text &= If(String.IsNullOrEmpty(text), rrResult.ValueValue, " " + rrResult.ValueValue)
                        End If
                        Return text
                    End If
                End If

                Dim rResult As FileResult = TryCast(nSSResult, FileResult)
                If rResult IsNot Nothing Then
                    Return rResult.PathToFile
                End If

                ' A service result gives its display name followed by its image path. When the
                ' display name is empty, only the image path is returned.
                Dim servResult As ServiceResult = TryCast(nSSResult, ServiceResult)
                If servResult IsNot Nothing Then
                    Dim text = servResult.DisplayName
                    If Not String.IsNullOrEmpty(servResult.ImagePath) Then
                        text &= If(String.IsNullOrEmpty(text), servResult.ImagePath, " " + servResult.ImagePath)
                    End If
                    Return text
                End If
            End If
        Catch ex As Exception
            ex.Handle()
        End Try
        ' Reached after a handled exception, or when the result is none of the three known result
        ' types.
        Return String.Empty
    End Function

    Private Sub KGOPHCDKOGAFCBINKLBGLHBOEKDDEBMBBGKH(sender As Object, e As EventArgs) Handles btnCopy.Click
        Try
            ' When the helper returns an empty string, Clipboard.SetText throws; the catch passes
            ' that to Handle and the clipboard stays cleared.
            Clipboard.Clear()
            Clipboard.SetText(HMFLFPHDHGAGAHAIBOIBHJNBLOMFJFGENCFP())
        Catch ex As Exception
            ex.Handle()
        End Try
    End Sub

#Region "AdvTree Basic Events"
    ''' <summary>
    ''' Every node removal and insertion re-runs NIPOFGFGJOLACEJGCIOKGJDFNKCKMBAKBCKG with True,
    ''' while the load-completion handler calls it with False.
    ''' </summary>
    Private Sub MCPLAKKIIHKJAFCJIEDBAMJGAAPNJLAFJPBH(sender As Object, e As TreeNodeCollectionEventArgs) Handles myAdvTree.AfterNodeRemove
        NIPOFGFGJOLACEJGCIOKGJDFNKCKMBAKBCKG(True)
    End Sub

    Private Sub OIAFALGDCAIELKHJMEKJDBIPMEMLPMODGIBK(sender As Object, e As TreeNodeCollectionEventArgs) Handles myAdvTree.AfterNodeInsert
        NIPOFGFGJOLACEJGCIOKGJDFNKCKMBAKBCKG(True)
    End Sub
    Private Sub DCNALHFPPMKHLPJOAMCGLPCDKOOJFNOPPBHP(sender As Object, e As EventArgs)
    End Sub
#End Region

    Private Sub AFKDAIHGLNIHPPALCIBONPIFCFFGFEAGIOCB(sender As Object, e As EventArgs) Handles CircularProgress.VisibleChanged
    End Sub

    ''' <summary>
    ''' Stops pending work before something else runs. It calls
    ''' OONFIMGFDCPFFPJPBFKCJAFJKDPJGMMFOEBJ, cancels CDAFJPFOONFKAKEJOGONBAPPMBKGKNECLAOJ when set,
    ''' and requests cancellation of IJMNAMCFAHCMIPNJBDNOBBGIMEMJFKONCJIK when
    ''' GPHDAGPMGOINONBBPBFDHPLKIPIFHOFIODNA reports true. It then starts a separate worker that
    ''' waits for everything to go idle, so the UI thread is not blocked.
    ''' </summary>
    Private Sub KHDKHBDONPGGIIBDJAJFLCPHPNJNFCHOAHPI(Optional ByVal currproc As Boolean = False, Optional cPoint As Boolean = False)
        Try
            OONFIMGFDCPFFPJPBFKCJAFJKDPJGMMFOEBJ()
            If CDAFJPFOONFKAKEJOGONBAPPMBKGKNECLAOJ IsNot Nothing Then
                CDAFJPFOONFKAKEJOGONBAPPMBKGKNECLAOJ.Cancel()
            End If

            If GPHDAGPMGOINONBBPBFDHPLKIPIFHOFIODNA() Then
                IJMNAMCFAHCMIPNJBDNOBBGIMEMJFKONCJIK.CancelAsync()
            End If
            Dim bgFoo As New BackgroundWorker
            AddHandler bgFoo.DoWork, Sub(workSender, workArgs)
                                         Try
                                             ' Gives the worker thread the application's UI
                                             ' culture, so the localized resource text it shows
                                             ' matches the rest of the form.
                                             Thread.CurrentThread.CurrentUICulture = MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.PMOHDJAANPBHEPMDJJLGIJPNMBDENHBJELGC()
                                             Dim ctr = 0
                                             Dim remtrig = False
                                             ' A worker that is Nothing counts as idle through the
                                             ' null-conditional check. The loop continues while
                                             ' either worker is busy or
                                             ' GPHDAGPMGOINONBBPBFDHPLKIPIFHOFIODNA stays true.
                                             Do While If(IJMNAMCFAHCMIPNJBDNOBBGIMEMJFKONCJIK?.IsBusy, False) OrElse If(BAKJEPHJCEOHKOFGGBAMNIGAJIGJDGFJICOP?.IsBusy, False) OrElse GPHDAGPMGOINONBBPBFDHPLKIPIFHOFIODNA()
                                                 ' After more than 200 polls, the "please wait" panel
                                                 ' is shown once, and remtrig stops it from being set
                                                 ' again on later polls.
                                                 If Not remtrig And ctr > 200 Then
                                                     remtrig = True
                                                     EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.AKNOKEBMGJPFFHCJICBNIKNPLJKCPEBLKEJF(pnlLoading, My.Resources.Resources.Please_wait, Nothing)
                                                     EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.EEHBFFKJMEMGMIIAPKGLBDNJBNCNIJAIEKGI(pnlLoading, True)
                                                 End If
                                                 Thread.Sleep(1)
                                                 ctr += 1
                                                 ' The bound is counted in polls, not time; each
                                                 ' Sleep(1) can last longer than a millisecond, so
                                                 ' 10000 polls take at least ten seconds before the
                                                 ' wait gives up.
                                                 If ctr >= 10000 Then
                                                     Exit Do
                                                 End If
                                             Loop
                                         Catch ex As Exception
                                             ex.Handle()
                                         End Try
                                     End Sub
            AddHandler bgFoo.RunWorkerCompleted, Sub(doneSender, doneArgs)
                                                 End Sub
            bgFoo.RunWorkerAsync()
        Catch ex As Exception
            ex.Handle()
        End Try
    End Sub
    ''' <summary>
    ''' Empties the loaded snapshot, when there is one, and the PBDAAICAAMDPPNPIHPHPOPBJEIGCBDMIIECG
    ''' collection.
    ''' </summary>
    Private Sub AGPIIPCKAGLDPFJGDDCGELEJDEJPODDIIEHI()

        If MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA() IsNot Nothing Then
            MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().Clear()
        End If
        PBDAAICAAMDPPNPIHPHPOPBJEIGCBDMIIECG.Clear()
    End Sub

#Region "AdvTree Options Events"
    Private Sub LMENHDLFBKNIMBAPOIGCICMHOAIFHPFNHGNI(sender As Object, e As EventArgs) Handles myAdvTree.SelectionChanged
        ' Nodes without a data key or without a visible checkbox are treated as group nodes. Their
        ' name goes to CKGADBJNPLODIPALFIHOHADGHBEBHNGHKFAE and the list selection is left alone.
        If myAdvTree.SelectedNode Is Nothing OrElse myAdvTree.SelectedNode.DataKey Is Nothing OrElse Not myAdvTree.SelectedNode.CheckBoxVisible Then
            If myAdvTree.SelectedNode IsNot Nothing Then
                CKGADBJNPLODIPALFIHOHADGHBEBHNGHKFAE(myAdvTree.SelectedNode.Name)
            End If

            Exit Sub

        End If
        Dim key As String = myAdvTree.SelectedNode.DataKeyString
        If String.IsNullOrEmpty(key) Then
            Exit Sub
        End If
        ' SingleOrDefault throws when two results share a key, and this handler has no Try, so
        ' result keys must be unique.
        Dim selection As AnalyzeResult = alist.Objects.Cast(Of AnalyzeResult).SingleOrDefault(Function(node) node.Key = key)
        If selection Is Nothing Then Exit Sub
        alist.SelectObject(selection)
        ' A result node passes an empty string, so CKGADBJNPLODIPALFIHOHADGHBEBHNGHKFAE never
        ' keeps the name of a group node that was chosen earlier.
        CKGADBJNPLODIPALFIHOHADGHBEBHNGHKFAE(String.Empty)
    End Sub
#End Region

    Private Sub EIHFJNBIMHFBOJCHAAHPIAAKKLCKGFOLKEMD(sender As Object, e As EventArgs) Handles barAnalyze.ItemTextChanged
        barAnalyze.Refresh()
    End Sub

    Private Sub HOCDKLIHNCBJEBNIHPHCDKMDABNGLJGKOOOH(sender As Object, e As EventArgs) Handles panelContainer.Click
    End Sub

    ''' <summary>
    ''' BringToFront keeps the wait panel above the views. While it is visible, switching views is
    ''' disabled and the count and elapsed labels are hidden, then the bottom panel is repainted.
    ''' </summary>
    Private Sub OGKDJJFDDACGIHHGMJBENAOCFBOLMAMFMMBP(sender As Object, e As EventArgs) Handles panelWaitUninstall.VisibleChanged
        panelWaitUninstall.BringToFront()
        btnTreeView.Enabled = Not panelWaitUninstall.Visible
        btnListView.Enabled = Not panelWaitUninstall.Visible
        labelRegistryCount.Visible = Not panelWaitUninstall.Visible
        labelFileCount.Visible = Not panelWaitUninstall.Visible
        labelServiceCount.Visible = Not panelWaitUninstall.Visible
        lblElapsedTotal.Visible = Not panelWaitUninstall.Visible
        panelBottomInfo.Refresh()
    End Sub

    ''' <summary>
    ''' Starts loading the snapshot, but only when OOJHDKIDLMJLEIKAHABDMMFDDAFENIPJCJKE allows it.
    ''' The worker starts only when EEIAMBFDKGFDNFAEDAFCIMODEAIOKGEEBLHJ returns true.
    ''' </summary>
    Private Sub COFIGCMOPFMGNCGGEIMDEEJDLJKHMEBDJLPP(sender As Object, e As EventArgs)
        If Not OOJHDKIDLMJLEIKAHABDMMFDDAFENIPJCJKE.OGDGPELLOAIGMFIMNMFJABHEHGGAMPECLMPP() Then Exit Sub
        OOHGIDGGIIOKOFFCNKLJHNHMOELLJNHEFBLG().Stop()
        HDLBCFAOGLAOLKJFDEHELCNKHGALBBDCGCOM(False)
        If EEIAMBFDKGFDNFAEDAFCIMODEAIOKGEEBLHJ() Then
            ' Both views are passed False here, and the completion handler passes True again once
            ' loading succeeds.
            EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.ECJHCEOKPGCIAOFIHIHCBNIMJDBNJKPMADPH(alist, False)
            EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.ECJHCEOKPGCIAOFIHIHCBNIMJDBNJKPMADPH(myAdvTree, False)

            ' A fresh worker is built for each load. WorkerReportsProgress must be True, or the
            ' ReportProgress calls in the DoWork handler throw.
            BAKJEPHJCEOHKOFGGBAMNIGAJIGJDGFJICOP = New BackgroundWorker With {.WorkerSupportsCancellation = True, .WorkerReportsProgress = True}
            AddHandler BAKJEPHJCEOHKOFGGBAMNIGAJIGJDGFJICOP.DoWork, AddressOf KMHADNMAFALOBJDLFKKANHNPNJFOLNJNNFAD
            AddHandler BAKJEPHJCEOHKOFGGBAMNIGAJIGJDGFJICOP.ProgressChanged, AddressOf LKJLPEPLCGFJHCOIFOGIPMLMMEFKAFJECBEI
            AddHandler BAKJEPHJCEOHKOFGGBAMNIGAJIGJDGFJICOP.RunWorkerCompleted, AddressOf JEOPDCCPLKEDNPAFBIBGBFNHADHEMJLHJFBK
            BAKJEPHJCEOHKOFGGBAMNIGAJIGJDGFJICOP.RunWorkerAsync()

        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. The snapshot at LJMBAJAPMBDBJCAMJBGABJLGOOEBMPGCPDAO is read
    ''' directly with SmartyResults.FromFile unless NLPCNAJLIFGPMDGPMCEEAJLNEHKCOHHKCJFI reports
    ''' true for that path, in which case EEKFEFPNBGCNGHPKLHOKNNFCIOMPCNFNMDKJ builds it.
    ''' </summary>
    Private Sub KMHADNMAFALOBJDLFKKANHNPNJFOLNJNNFAD(sender As Object, e As DoWorkEventArgs)
        Thread.CurrentThread.CurrentUICulture = MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.PMOHDJAANPBHEPMDJJLGIJPNMBDENHBJELGC()
        Dim bw = DirectCast(sender, BackgroundWorker)

        Try
            If Not IDGPJOIJLJCMLFMLICIHEIEOMNBMJPOCAGBI.NLPCNAJLIFGPMDGPMCEEAJLNEHKCOHHKCJFI(LJMBAJAPMBDBJCAMJBGABJLGOOEBMPGCPDAO) Then
                IMOICMKIGFJAGIKBDDDDKBFFFCFDOPFLOBHK(SmartyResults.FromFile(LJMBAJAPMBDBJCAMJBGABJLGOOEBMPGCPDAO))
            Else
                IMOICMKIGFJAGIKBDDDDKBFFFCFDOPFLOBHK(IDGPJOIJLJCMLFMLICIHEIEOMNBMJPOCAGBI.EEKFEFPNBGCNGHPKLHOKNNFCIOMPCNFNMDKJ(LJMBAJAPMBDBJCAMJBGABJLGOOEBMPGCPDAO, GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB(0)))
            End If
            ' When nothing was loaded, the method returns early, and the completion handler reads
            ' the missing snapshot as a failure.
            If MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA() Is Nothing Then Exit Sub

            ' When entries for files that no longer exist are removed, the snapshot is saved again
            ' so the stored copy matches what is shown.
            If MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().RemoveNonExistentFileResults() Then
                MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().SaveSnapshot()
            End If
            ' File sizes are read again from disk on every load, not taken from the stored
            ' snapshot.
            For Each f In MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().FileResults
                f.Size = NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.PKMECNFJMKIGDNPONAEDLPOBIPPJAKAIAIIG(f.PathToFile)
            Next

            Dim fileResultsAnalyze As List(Of AnalyzeResult) = MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().FileResults.OfType(Of AnalyzeResult).ToList
            Dim fileListItems As List(Of ICCLDLDEOHJKFNAJLBEBJMLOAKHMENGMKFBO) = ICCLDLDEOHJKFNAJLBEBJMLOAKHMENGMKFBO.DCLAAKEEFHKPPDEMMAAFEOEPMHGCIEIFPGHJ(fileResultsAnalyze, New List(Of ICCLDLDEOHJKFNAJLBEBJMLOAKHMENGMKFBO))
            ' Each group reaches the UI through ReportProgress, whose handler runs on the thread
            ' that started the worker. The percentage stays 0 because only the payload matters,
            ' and groups arrive in the order files, registry, services.
            bw.ReportProgress(0, New JMBFAOICFGEJBKJLHCFLNOLHGIDMNGIEJNNB(fileResultsAnalyze, fileListItems))

            Dim regResultsAnalyze As List(Of AnalyzeResult) = MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().RegistryResults.OfType(Of AnalyzeResult).ToList
            Dim regListItems As List(Of ICCLDLDEOHJKFNAJLBEBJMLOAKHMENGMKFBO) = ICCLDLDEOHJKFNAJLBEBJMLOAKHMENGMKFBO.DCLAAKEEFHKPPDEMMAAFEOEPMHGCIEIFPGHJ(regResultsAnalyze, New List(Of ICCLDLDEOHJKFNAJLBEBJMLOAKHMENGMKFBO))
            bw.ReportProgress(0, New JMBFAOICFGEJBKJLHCFLNOLHGIDMNGIEJNNB(regResultsAnalyze, regListItems))


            Dim servResultsAnalyze As List(Of AnalyzeResult) = MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().ServiceResults.OfType(Of AnalyzeResult).ToList
            Dim servListItems As List(Of ICCLDLDEOHJKFNAJLBEBJMLOAKHMENGMKFBO) = ICCLDLDEOHJKFNAJLBEBJMLOAKHMENGMKFBO.DCLAAKEEFHKPPDEMMAAFEOEPMHGCIEIFPGHJ(servResultsAnalyze, New List(Of ICCLDLDEOHJKFNAJLBEBJMLOAKHMENGMKFBO))
            bw.ReportProgress(0, New JMBFAOICFGEJBKJLHCFLNOLHGIDMNGIEJNNB(servResultsAnalyze, servListItems))

        Catch ex As Exception
            ex.Handle()
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread after DoWork. Exceptions inside DoWork were already handled there, so
    ''' success is judged only by whether a snapshot exists.
    ''' </summary>
    Private Sub JEOPDCCPLKEDNPAFBIBGBFNHADHEMJLHJFBK(sender As Object, e As RunWorkerCompletedEventArgs)
        If MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA() Is Nothing Then
            ' On failure, the error text goes on the loading panel, the views, the task label and
            ' the bottom panel are hidden, and both view buttons are disabled.
            EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.AKNOKEBMGJPFFHCJICBNIKNPLJKCPEBLKEJF(pnlLoading, My.Resources.Resources.Unable_to_load_snapshot, Nothing)
            FOAIHOMPCHGCGEDOELJGAOLBFNFEMPDOOCHI(False)
            EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.EEHBFFKJMEMGMIIAPKGLBDNJBNCNIJAIEKGI(labelActiveTask, False)
            EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.EEHBFFKJMEMGMIIAPKGLBDNJBNCNIJAIEKGI(alist, False)
            EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.EEHBFFKJMEMGMIIAPKGLBDNJBNCNIJAIEKGI(panelBottomInfo, False)
            EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.EEHBFFKJMEMGMIIAPKGLBDNJBNCNIJAIEKGI(myAdvTree, False)
            EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.KGKHOMPPPPDHBLINLCKHBOJPPPBJFECKMJNP(btnTreeView, False)
            EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.KGKHOMPPPPDHBLINLCKHBOJPPPBJFECKMJNP(btnListView, False)
        Else
            EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.AANMIFEFOOPMANJNMIIBNFFCJANHKLGPPFHI(btnForceUninstall)
            EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.ECJHCEOKPGCIAOFIHIHCBNIMJDBNJKPMADPH(alist, True)
            EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.ECJHCEOKPGCIAOFIHIHCBNIMJDBNJKPMADPH(myAdvTree, True)
            EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.AKNOKEBMGJPFFHCJICBNIKNPLJKCPEBLKEJF(labelActiveTask, My.Resources.Resources.Successfully_analyzed, Nothing)
            EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.KGKHOMPPPPDHBLINLCKHBOJPPPBJFECKMJNP(btnReport, True)
            EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG.EEHBFFKJMEMGMIIAPKGLBDNJBNCNIJAIEKGI(pnlLoading, False)
            EJBHHECCIDFCFFNKFDBGJAEOBGEKHAAACAPL()
            FOAIHOMPCHGCGEDOELJGAOLBFNFEMPDOOCHI(False)
            NIPOFGFGJOLACEJGCIOKGJDFNKCKMBAKBCKG(False)
            PAJNLAALAKBGBPBMLBDMPABIHLDHBJJANHEF()
            ' The uninstall options panel appears only when the snapshot holds at least one
            ' result.
            itemPanelUninstallOptions.Visible = MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().HasAnyResults
        End If
    End Sub

#Region "Bottom Status Panel"

    Private Sub DEJEBAKGDCCJKEMCOKAHLLHIELNNNEBHLDNA(sender As Object, e As EventArgs)
    End Sub
#End Region

    Private Sub GPJLBKLIGNANDBJBGAFOONLMKFHBJIHHNGJC(sender As Object, e As EventArgs) Handles barAnalyze.ItemClick
        ' Clicking the analyze bar clears the taskbar progress indicator.
        FDAHGFNKPNDLCJOLLLLOBGNMDCEGANOOFADM.MHMEOALHOOIMICCBIIECLLBHLMPFMKIDHEBK(TaskbarProgressBarState.NoProgress)
    End Sub

    Private Sub HFLEHAMIHNFAEBBBMMMBMJBHKLIFMLNACHLL(sender As Object, e As EventArgs) Handles panelBottomInfo.Click
    End Sub

    ''' <summary>
    ''' The value is cached in NIBCFIBLCIMEDAKNKCCDNOCLHDOLLCBIBLOH and saved under General as
    ''' "CheckSecureDel", and the warning label follows the switch.
    ''' </summary>
    Private Sub JBLLMCJDEHHEJEGMGLFMIOJBNHKCGPPCEBFO(sender As Object, e As EventArgs) Handles switchSecureDelete.ValueChanged
        NIBCFIBLCIMEDAKNKCCDNOCLHDOLLCBIBLOH = switchSecureDelete.Value
        labelSecureDeleteWarning.Visible = NIBCFIBLCIMEDAKNKCCDNOCLHDOLLCBIBLOH
        itemPanelUninstallOptions.Refresh()
        HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.LCNNLGEFEBGDMMPLOLKFMANGEDKLJMACJJGP(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.PPGDLFOOADMDPHOKINCIPLPGFGDHPHMEOGOI.General, "CheckSecureDel", switchSecureDelete.Value)
    End Sub

    Private Sub CBGEOEEOKAKIOJFIHKPGHIIHLHENODIGKCDD(sender As Object, e As EventArgs) Handles switchRecycleBin.ValueChanged
        ' Saved under General as "UseRecycleBin", and the value is also passed to
        ' NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.
        HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.LCNNLGEFEBGDMMPLOLKFMANGEDKLJMACJJGP(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.PPGDLFOOADMDPHOKINCIPLPGFGDHPHMEOGOI.General, "UseRecycleBin", switchRecycleBin.Value)
        NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.HMJBFNNFLFHHDDCKHPFJIAOLPKOAFIKOADOJ(switchRecycleBin.Value)
    End Sub

    Private Sub LFMBECFGICCKIKMFKCNGPKLCPAEBJCFAAMOF(sender As Object, e As EventArgs) Handles switchCreateRestorePoint.ValueChanged
        HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.LCNNLGEFEBGDMMPLOLKFMANGEDKLJMACJJGP(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.PPGDLFOOADMDPHOKINCIPLPGFGDHPHMEOGOI.General, "RestorPointOnUninstall", switchCreateRestorePoint.Value)
    End Sub
    Private Sub GMJIJCLDJKIDLPFKDAIKLGMNMPMOCBINCLJC(sender As Object, e As EventArgs) Handles itemPanelUninstallOptions.VisibleChanged
        ' Hiding the options panel also hides the warning, and showing it again restores the
        ' warning only when secure delete is on.
        labelSecureDeleteWarning.Visible = itemPanelUninstallOptions.Visible AndAlso switchSecureDelete.Value
    End Sub

End Class
End Namespace
