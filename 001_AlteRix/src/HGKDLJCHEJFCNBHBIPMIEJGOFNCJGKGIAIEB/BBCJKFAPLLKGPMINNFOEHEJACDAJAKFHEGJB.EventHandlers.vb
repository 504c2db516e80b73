' Handlers and helpers for a form that shows analysis results in two views, the list alist and the
' tree myAdvTree, and keeps their check marks and selection in step.
' HMMKOIPILPFPPFILGBJDCGPCIILDGAKJIGLA runs when an analysis finishes: it sets the status, elapsed
' time and progress colour, then shows either the uninstall options or the "no remnants" panel.
' The start-time field is shared by both elapsed-time routines, and the string fields are label
' prefixes joined with counts. Methods that may be called off the UI thread re-post themselves
' with BeginInvoke before touching controls.
Imports HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.EPDMCAPMLNEHBDHIMMAOBNDOEEODLNFPAABG
Imports Microsoft.WindowsAPICodePack.Taskbar


Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Class BBCJKFAPLLKGPMINNFOEHEJACDAJAKFHEGJB
    Inherits Form
#Region "Variables"

    ''' <summary>
    ''' Start time that both elapsed routines subtract from Now(); until it is assigned it holds
    ''' DateTime.MinValue, so the difference would be huge.
    ''' </summary>
    Private BPBGOHIOFMMKFJHHJHINLNHPDFHOAODPAFKK As DateTime

    ''' <summary>
    ''' Label prefixes: these three go before the registry, file and service counts in
    ''' PAJNLAALAKBGBPBMLBDMPABIHLDHBJJANHEF, and the fourth goes before the elapsed-time text.
    ''' </summary>
    Private ECMNMOAJBBNMBNJDPBFDIAGGEGCAKNJEIGKH As String
    Private HBCANJKCDJNCBMLKMBJHCBEPNFNODBFEFECJ As String
    Private INMFBJLDIAPAFMPPFFFEIIOOEFFKJJHDNAMI As String
    Private GPOHEBPBKADEOKBAGHGOKNBIGFLOLHNPIGFL As String
#End Region

#Region "Functions"
    ''' <summary>
    ''' Resets the results display: clears taskbar progress and the tree, detaches the
    ''' ResultsRemoved handler, then hands off to AGPIIPCKAGLDPFJGDDCGELEJDEJPODDIIEHI and
    ''' GKMKJPMFDMIHGFGGHBKBHIAIKDGBGPNKBDPO(Me, False).
    ''' </summary>
    Private Sub JLHOKGLGMHOIHFNEOPFCJGLDGFFEJGPDOJHA()
        ' c'est pas beau, c'est pas bien.. mais ça fait le taf
        If InvokeRequired Then
            ' From a worker thread the call is queued to the UI thread and returns at once, so the
            ' caller does not wait for the reset to happen.
            BeginInvoke(New MethodInvoker(Sub() JLHOKGLGMHOIHFNEOPFCJGLDGFFEJGPDOJHA()))
            Return
        End If

        FDAHGFNKPNDLCJOLLLLOBGNMDCEGANOOFADM.MHMEOALHOOIMICCBIIECLLBHLMPFMKIDHEBK(TaskbarProgressBarState.NoProgress)
        If myAdvTree IsNot Nothing Then myAdvTree.Nodes.Clear()
        If MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA() IsNot Nothing Then
            ' Detaching stops IEABKIPGJJCAFAJKNMPOODJJDOBILJKANHHE from receiving removals from
            ' this container after the reset; RemoveHandler does nothing if the handler was not
            ' attached.
            RemoveHandler MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().ResultsRemoved, AddressOf IEABKIPGJJCAFAJKNMPOODJJDOBILJKANHHE
        End If
        AGPIIPCKAGLDPFJGDDCGELEJDEJPODDIIEHI()
        MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.GKMKJPMFDMIHGFGGHBKBHIAIKDGBGPNKBDPO(Me, False)
    End Sub

    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStop.Click
        ABCGPFHPHMDINBEDKJDNCCMEBGOKANJNFIEF(False)
    End Sub

    ''' <summary>
    ''' The suggested file name comes from the first entry of GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB,
    ''' so an empty collection throws, and the Catch hands that to the shared handler.
    ''' </summary>
    Private Sub btnReport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReport.Click
        Try
            Dim fileName As String = NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.JJBANBICNFFBPLKJKJCBMEDPEOKJHDMELPLJ(Me, GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB(0).Name.Trim(), "HTML|*.html")
            ' An empty name means the save dialog produced no file, so nothing is exported.
            If String.IsNullOrEmpty(fileName) Then Return
            ' Exports every column and every row; Cast throws if any row object is not an
            ' AnalyzeResult.
            LJOAAHFLDHOEOOCDMNGJFLDMGAKBBKPDJLDD.PMGNKEABMBCBDHEKKNCMPAAIFOHMPDCGLHLA(fileName, GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB(0), alist.AllColumns.ToArray(), alist.Objects.Cast(Of AlteRix.AnalyzeResult)().ToArray())
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    Private Sub btnForceUninstall_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnForceUninstall.Click
        MNHIOGHIHBOIILLNCLMOIFDJFGMHJONAMILJ(True, NIBCFIBLCIMEDAKNKCCDNOCLHDOLLCBIBLOH)
    End Sub

    ''' <summary>
    ''' The button stays visible only while more than one entry exists, and it is disabled first so
    ''' a second click cannot start another pass while this one runs.
    ''' </summary>
    Private Sub btnNextApp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNextApp.Click
        Try
            btnNextApp.Visible = GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB.Count > 1
            btnNextApp.Enabled = False
            GNKPNAEMKHHLLHPNILAADDBLEDCOHFPFAMHG = True
            If GPHDAGPMGOINONBBPBFDHPLKIPIFHOFIODNA() Then
                ' The flag set just above is passed on, and GPHDAGPMGOINONBBPBFDHPLKIPIFHOFIODNA
                ' decides which of the two follow-up calls runs.
                KHDKHBDONPGGIIBDJAJFLCPHPNJNFCHOAHPI(GNKPNAEMKHHLLHPNILAADDBLEDCOHFPFAMHG, False)
            Else
                HDLBCFAOGLAOLKJFDEHELCNKHGALBBDCGCOM(True)
            End If
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the spinning progress indicator, queuing itself onto the UI thread when
    ''' needed; Visible and IsRunning always take the same value.
    ''' </summary>
    Private Sub FOAIHOMPCHGCGEDOELJGAOLBFNFEMPDOOCHI(ByVal show As Boolean)
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(Sub()
                                              FOAIHOMPCHGCGEDOELJGAOLBFNFEMPDOOCHI(show)
                                          End Sub))
            Return
        End If
        CircularProgress.Visible = show
        CircularProgress.IsRunning = show
    End Sub

    ''' <summary>
    ''' Final step of an analysis. The Finally block runs even when a step here throws, so
    ''' EJBHHECCIDFCFFNKFDBGJAEOBGEKHAAACAPL is still reached whenever
    ''' EEIAMBFDKGFDNFAEDAFCIMODEAIOKGEEBLHJ returns false.
    ''' </summary>
    Private Sub HMMKOIPILPFPPFILGBJDCGPCIILDGAKJIGLA(ByVal showError As Boolean)
        Try
            OONFIMGFDCPFFPJPBFKCJAFJKDPJGMMFOEBJ()
            LKINPGFJABHCJKHNPHPNMGIMHBPLOBMELMEC(btnStop, My.Resources.Close)
            AKNOKEBMGJPFFHCJICBNIKNPLJKCPEBLKEJF(Me.labelActiveTask, My.Resources.Successfully_analyzed, Nothing)
            IIKDEFKCJGLJKEHBFJHHOAGPPHAKNEAHLLMM(Me, CircularProgress, 100, Color.MediumSeaGreen)
            ' Hours is the hours component only, so a run of 25 hours 3 minutes shows as 01:03:00.
            Dim elapsed As TimeSpan = Now() - BPBGOHIOFMMKFJHHJHINLNHPDFHOAODPAFKK
            AKNOKEBMGJPFFHCJICBNIKNPLJKCPEBLKEJF(Me.lblElapsedTotal, String.Format("{3}: {0:00}:{1:00}:{2:00}",
                                                elapsed.Hours,
                                                elapsed.Minutes,
                                                elapsed.Seconds, GPOHEBPBKADEOKBAGHGOKNBIGFLOLHNPIGFL), Nothing)

            ' The snapshot button is enabled only when HLHBFADIGOMPEOJJLEHHLIKKOONGLIKHBCAA is
            ' false, and only when EEIAMBFDKGFDNFAEDAFCIMODEAIOKGEEBLHJ returns false; otherwise
            ' it keeps its current state.
            If Not EEIAMBFDKGFDNFAEDAFCIMODEAIOKGEEBLHJ() Then btnSaveSnapshot.Enabled = Not HLHBFADIGOMPEOJJLEHHLIKKOONGLIKHBCAA

            If MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().HasAnyResults Then
                IIKDEFKCJGLJKEHBFJHHOAGPPHAKNEAHLLMM(Me, CircularProgress, 100, Color.MediumSeaGreen)

                AKLIILFNKHHPNBOLPOCFBIBFMMOBPAALFBND(True)

                ' With results, KDEIGJNMLFJPCEBMNALBPBBNAIDBFKENFMDB chooses between calling
                ' GHINDFFKGJLBNHNGDMGGHFJCDLPIMKMJIABJ directly and showing the force-uninstall
                ' button and options panel for the user.
                If KDEIGJNMLFJPCEBMNALBPBBNAIDBFKENFMDB Then
                    GHINDFFKGJLBNHNGDMGGHFJCDLPIMKMJIABJ()
                Else
                    EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.AANMIFEFOOPMANJNMIIBNFFCJANHKLGPPFHI(btnForceUninstall)
                    HDLJNAHOJPNLKJOAFPMFHOKCKILPPEJDLIBB(btnForceUninstall, 50)
                    itemPanelUninstallOptions.Show()
                End If
            Else
                ' With no results, the bar still reaches 100 but in a pale yellow instead of
                ' green, both views are hidden and the loading panel shows the "no remnants" text.
                IIKDEFKCJGLJKEHBFJHHOAGPPHAKNEAHLLMM(Me, CircularProgress, 100, Color.FromArgb(242, 210, 132))

                AKNOKEBMGJPFFHCJICBNIKNPLJKCPEBLKEJF(Me.pnlLoading, My.Resources.No_remnants_were_found, Nothing)
                EEHBFFKJMEMGMIIAPKGLBDNJBNCNIJAIEKGI(Me.pnlLoading, True)
                ECJHCEOKPGCIAOFIHIHCBNIMJDBNJKPMADPH(alist, False)
                ECJHCEOKPGCIAOFIHIHCBNIMJDBNJKPMADPH(myAdvTree, False)

                ' If we have more than one app then allow to analyze next app
                If GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB.Count - 1 > 0 Then
                    ' The same pair of calls as in the results branch, so moving to the next app
                    ' is offered even when this one left nothing behind.
                    AKLIILFNKHHPNBOLPOCFBIBFMMOBPAALFBND(True)
                    Me.HDLBCFAOGLAOLKJFDEHELCNKHGALBBDCGCOM(True)
                End If
            End If

            If showError Then
                ' The error toast and the reset run only when no debugger is attached, so under a
                ' debugger the results stay on screen after an error.
                If Not Debugger.IsAttached Then
                    HHPFDFOCCEIOPENCHOIAJKGPMFFFAJBNODCK.IIFPCICHKPJHKOCDIHCNFHGNINKJMJNFICIP(MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.KKADOLAACAHBKEHDPICHCFDDAPKGBEIIPFPF, My.Resources.ErrorText, DevComponents.DotNetBar.eToastPosition.MiddleCenter, DevComponents.DotNetBar.eToastGlowColor.Default, 3000)
                    Me.JLHOKGLGMHOIHFNEOPFCJGLDGFFEJGPDOJHA()
                End If
            End If
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        Finally

            If Not EEIAMBFDKGFDNFAEDAFCIMODEAIOKGEEBLHJ() Then
                EJBHHECCIDFCFFNKFDBGJAEOBGEKHAAACAPL()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the three count labels; when no result container exists yet every count is 0, e.g.
    ''' a prefix of "Files" gives "Files (0)".
    ''' </summary>
    Private Sub PAJNLAALAKBGBPBMLBDMPABIHLDHBJJANHEF()
        Dim needToInit As Boolean = MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA() Is Nothing

        ' If/Then/Else here short-circuits, so the container's members are read only when it is
        ' not Nothing.
        Dim regCount As Integer = If(needToInit, 0, MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().RegistryResults.Count)
        Dim fileCount As Integer = If(needToInit, 0, MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().FileResults.Count)
        Dim servCount As Integer = If(needToInit, 0, MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().ServiceResults.Count)

        AKNOKEBMGJPFFHCJICBNIKNPLJKCPEBLKEJF(Me.labelRegistryCount, ECMNMOAJBBNMBNJDPBFDIAGGEGCAKNJEIGKH & " (" & regCount.ToString & ")", Nothing)
        AKNOKEBMGJPFFHCJICBNIKNPLJKCPEBLKEJF(Me.labelFileCount, HBCANJKCDJNCBMLKMBJHCBEPNFNODBFEFECJ & " (" & fileCount.ToString & ")", Nothing)
        AKNOKEBMGJPFFHCJICBNIKNPLJKCPEBLKEJF(Me.labelServiceCount, INMFBJLDIAPAFMPPFFFEIIOOEFFKJJHDNAMI & " (" & servCount.ToString & ")", Nothing)
    End Sub

    ''' <summary>
    ''' Rewrites the elapsed label from the shared start time; 1 h 2 min 5 s after the start gives
    ''' "prefix: 01:02:05".
    ''' </summary>
    Private Sub KLMLAFHBPBJDDICPMHBACHOMBPAJIPHADKCN()
        Dim elapsed As TimeSpan = Now() - BPBGOHIOFMMKFJHHJHINLNHPDFHOAODPAFKK
        AKNOKEBMGJPFFHCJICBNIKNPLJKCPEBLKEJF(Me.lblElapsedTotal, String.Format("{3}: {0:00}:{1:00}:{2:00}", elapsed.Hours, elapsed.Minutes, elapsed.Seconds, GPOHEBPBKADEOKBAGHGOKNBIGFLOLHNPIGFL), Nothing)
    End Sub


    ''' <summary>
    ''' Copies a list check onto the result's CheckedToDelete, calls
    ''' NIPOFGFGJOLACEJGCIOKGJDFNKCKMBAKBCKG(True) and mirrors the state onto the tree node whose
    ''' data key equals the result's Id.
    ''' </summary>
    Private Sub alist_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles alist.ItemChecked
        Try
            ' When GGFDOALCMGCAILHIPBDFMBMILPJBBHEFENNJ returns true the event is ignored, and
            ' neither the result nor the tree is changed.
            If GGFDOALCMGCAILHIPBDFMBMILPJBBHEFENNJ() Then Exit Sub
            Dim result As AlteRix.AnalyzeResult = CType(CType(e.Item, BrightIdeasSoftware.OLVListItem).RowObject, AlteRix.AnalyzeResult)
            result.CheckedToDelete = e.Item.Checked

            NIPOFGFGJOLACEJGCIOKGJDFNKCKMBAKBCKG(True)

            ' set current node checkbox state
            Dim node As DevComponents.AdvTree.Node = myAdvTree.FindNodeByDataKey(result.Id)


            ' A result with no matching node is skipped silently.
            If node IsNot Nothing Then node.Cells.Item(0).Checked = e.Item.Checked

        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Pushes a user's tree check to the result container by the node's data key.
    ''' </summary>
    Private Sub myAdvTree_AfterCheck(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeCellEventArgs) Handles myAdvTree.AfterCheck
        Try
            ' Changes raised from code are ignored, so only user actions update the results, and
            ' checks applied through code cannot echo back.
            If e.Action = DevComponents.AdvTree.eTreeAction.Code Then Exit Sub
            Dim isChecked As Boolean = e.Cell.Checked

            ' get node corresponding key value with e.Cell.Parent
            Dim nodeName As String = e.Cell.Parent.DataKeyString

            ' Nodes without a data key have no result to update.
            If String.IsNullOrEmpty(nodeName) Then Exit Sub
            MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().SetCheckForDelete(nodeName, isChecked)
            NIPOFGFGJOLACEJGCIOKGJDFNKCKMBAKBCKG(True)
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    Private Sub btnListView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnListView.Click
        Try
            alist.Visible = True
            myAdvTree.Visible = False
            ' Stores the chosen view as "list" under "AnalyzeView" in the General section; the
            ' tree button stores "tree".
            HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.LCNNLGEFEBGDMMPLOLKFMANGEDKLJMACJJGP(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.PPGDLFOOADMDPHOKINCIPLPGFGDHPHMEOGOI.General, "AnalyzeView", "list")
            alist.Focus()
            If alist.SelectedObjects.Count > 0 Then
                ' Scrolls the first selected row into view when the list is shown again.
                alist.EnsureModelVisible(alist.SelectedObjects(0))
            End If
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    Private Sub btnTreeView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTreeView.Click
        Try
            alist.Visible = False
            myAdvTree.Visible = True
            HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.LCNNLGEFEBGDMMPLOLKFMANGEDKLJMACJJGP(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.PPGDLFOOADMDPHOKINCIPLPGFGDHPHMEOGOI.General, "AnalyzeView", "tree")
            myAdvTree.Focus()
            If myAdvTree.SelectedNode IsNot Nothing Then
                myAdvTree.SelectedNode.EnsureVisible()
            End If
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the list selection onto the tree; the Code action marks the change as coming from
    ''' code rather than the user.
    ''' </summary>
    Private Sub alist_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles alist.SelectedIndexChanged
        If alist.SelectedObjects.Count <> 0 Then
            Dim result As AlteRix.AnalyzeResult = CType(alist.SelectedObjects(0), AlteRix.AnalyzeResult)
            Dim node As DevComponents.AdvTree.Node = myAdvTree.FindNodeByDataKey(result.Id)
            If node IsNot Nothing Then
                myAdvTree.SelectNode(node, DevComponents.AdvTree.eTreeAction.Code)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Display text for the selected result: empty when nothing is selected, the key path for
    ''' registry results, the display name for service results, otherwise ToString().
    ''' </summary>
    Private ReadOnly Property HOPEFHOIPJAADNLMOADLILFPGPJEECNALMHF As String
        Get
            If KCLHMEGEFFNFKIEEBLDJGAFOFJAHKMBMAOGM Is Nothing Then
                Return String.Empty
            End If
            If TypeOf KCLHMEGEFFNFKIEEBLDJGAFOFJAHKMBMAOGM Is AlteRix.RegistryResult Then
                Return CType(KCLHMEGEFFNFKIEEBLDJGAFOFJAHKMBMAOGM, AlteRix.RegistryResult).RootKeyAndSubKey
            ElseIf TypeOf KCLHMEGEFFNFKIEEBLDJGAFOFJAHKMBMAOGM Is AlteRix.ServiceResult Then
                Return CType(KCLHMEGEFFNFKIEEBLDJGAFOFJAHKMBMAOGM, AlteRix.ServiceResult).DisplayName
            Else
                Return KCLHMEGEFFNFKIEEBLDJGAFOFJAHKMBMAOGM.ToString()
            End If
        End Get
    End Property

    Private ReadOnly Property KCLHMEGEFFNFKIEEBLDJGAFOFJAHKMBMAOGM As AlteRix.AnalyzeResult
        Get
            ' TryCast gives Nothing when no row is selected or the row is not an AnalyzeResult.
            Return TryCast(alist.SelectedObject, AlteRix.AnalyzeResult)
        End Get
    End Property

    ''' <summary>
    ''' Works out the selected item's location and whether it is a registry key. btnListView.Checked
    ''' decides which view is read, not which control is visible.
    ''' </summary>
    Private Sub btnOpenLocation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpenLocation.Click
        Try
            Dim location As String
            Dim isRegistry As Boolean
            If btnListView.Checked Then
                If alist.SelectedObjects.Count = 0 Then Return
                isRegistry = TypeOf KCLHMEGEFFNFKIEEBLDJGAFOFJAHKMBMAOGM Is AlteRix.RegistryResult
                ' In list mode the location is the text of the first column for the selected
                ' result.
                location = alist.AllColumns(0).GetStringValue(KCLHMEGEFFNFKIEEBLDJGAFOFJAHKMBMAOGM)
            Else
                If myAdvTree.SelectedNode Is Nothing Then Return
                ' In tree mode a node counts as registry whenever its name contains "HKEY_".
                If myAdvTree.SelectedNode.Name.Contains("HKEY_") Then
                    isRegistry = True
                Else
                    isRegistry = False
                End If
                location = myAdvTree.SelectedNode.Name
                ' Everything from the first comma on is dropped, but only when
                ' BLJGCCEDINPDOHOIJAGEMPAICAJOFMCDENDA returns true for the comma.
                If AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BLJGCCEDINPDOHOIJAGEMPAICAJOFMCDENDA(location, ",") Then
                    location = location.Substring(0, location.IndexOf(",", StringComparison.Ordinal))
                End If
                If location.Contains("VALUENEXT>") Then
                    ' Cuts the name at the marker and then removes one trailing backslash, e.g.
                    ' "HKEY_A\B\VALUENEXT>x" becomes "HKEY_A\B".
                    location = location.Substring(0, location.IndexOf("VALUENEXT>", StringComparison.Ordinal))
                    If location.EndsWith("\") Then
                        location = location.Substring(0, location.Length - 1)
                    End If
                End If
            End If
            If isRegistry Then
                JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.HKKCOJOBNCHFOFMPHEHBMNFHBPKMNEIOHGOK(location)
            Else
                ' File locations pass through CPNLDNKBAKEJHNHEKCAPPBKAFIJNJAMHPNOG, and
                ' GHNMCBAFGOCMDKKDBIFNCOEOABKIKJMDIGPD runs only if
                ' OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG accepts the result.
                location = NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.CPNLDNKBAKEJHNHEKCAPPBKAFIJNJAMHPNOG(location, False)
                If NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG(location) Then
                    NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.GHNMCBAFGOCMDKKDBIFNCOEOABKIKJMDIGPD(location)
                End If
            End If
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub


#End Region


End Class
End Namespace
