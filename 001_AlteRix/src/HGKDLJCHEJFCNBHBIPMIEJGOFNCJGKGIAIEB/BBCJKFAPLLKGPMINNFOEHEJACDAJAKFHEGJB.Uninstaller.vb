' The form works through a queue of applications to uninstall, and the queue's first entry is
' treated as the current app. HDLBCFAOGLAOLKJFDEHELCNKHGALBBDCGCOM sets up the UI for that entry.
' HEAMGKHCMLOJMKKKCGNAMIPOJJABLDPICHCK then runs its uninstall command on a BackgroundWorker,
' which waits for the launched process and its related processes to exit before choosing a
' follow-up step. Dialogs opened from the worker are posted to the UI thread with BeginInvoke, and
' their FormClosed handlers pick the next step from the dialog's Name and result. When results are
' removed, the tree, the list and a side collection are kept in step.
Imports System.ComponentModel
Imports System.Threading
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Friend Class BBCJKFAPLLKGPMINNFOEHEJACDAJAKFHEGJB
    Inherits Form

    ''' <summary>
    ''' A new worker is created for every uninstall run rather than reused, so handlers and state
    ''' from an earlier run do not carry over.
    ''' </summary>
    Private PKOOMHAMLOOFBHHINKEKJDNDDLPIFDHNOAKM As BackgroundWorker
    ''' <summary>
    ''' Holds the force argument of the last run. When True, a system component is uninstalled
    ''' without asking for confirmation first.
    ''' </summary>
    Private EOEHIDHKCJBBKBEMKFODMNEIGEIOLICDBGLD As Boolean
    Private GNKPNAEMKHHLLHPNILAADDBLEDCOHFPFAMHG As Boolean
    ''' <summary>
    ''' Reset to False before each run. While it is True, the wait loop in the worker stops waiting
    ''' for the uninstaller processes.
    ''' </summary>
    Private FKEGHJEHAPDCEJADFKGLIGHHAAHGHOLMMCDM As Boolean

#Region " Private members "

    ''' <summary>
    ''' Calling Change with -1 for both due time and period suspends a threading timer without
    ''' disposing it. This is skipped once the form is disposed or disposing, so teardown does not
    ''' touch the timer.
    ''' </summary>
    Private Sub OONFIMGFDCPFFPJPBFKCJAFJKDPJGMMFOEBJ()
        If Not IsDisposed AndAlso Not Disposing Then
            If IPJIOHONKHJHAOEGLFFFIGMBAHLKJJJALJLI IsNot Nothing Then
                IPJIOHONKHJHAOEGLFFFIGMBAHLKJJJALJLI.Change(-1, -1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The single Object parameter matches a timer callback signature. The state is ignored and the
    ''' call is simply forwarded.
    ''' </summary>
    Private Sub CMKFDPPDLNDPGNAIMCKINKLKMIIBCDMLICLA(state As Object)
        KLMLAFHBPBJDDICPMHBACHOMBPAJIPHADKCN()
    End Sub

    ''' <summary>
    ''' With no image given, the default "apps" icon at size 32 is shown. Any failure goes to
    ''' ex.Handle, and the logo is left as it was.
    ''' </summary>
    Private Sub FMJFOLEGFJGFJOJHDLJJNDLAFFGIJICFDGIJ(Optional image As Image = Nothing)
        Try
            If image Is Nothing Then
                picLogo.Image = GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("apps", 32)
            Else
                picLogo.Image = image
            End If
        Catch ex As Exception
            ex.Handle()
        End Try
    End Sub

#Region " Restore / Disable events handlers "
    ''' <summary>
    ''' Disables events handlers which triggers when a node is inserted or deleted
    ''' </summary>
    Private Sub PAPHBDANMEDEGOKGHNCAFOBPLJGKHDLIELLA()
        ' Pairs with the restore method below, so bulk tree changes can run without firing the
        ' insert and remove handlers. RemoveHandler on a handler that is not attached does
        ' nothing.
        RemoveHandler myAdvTree.AfterNodeInsert, AddressOf OIAFALGDCAIELKHJMEKJDBIPMEMLPMODGIBK
        RemoveHandler myAdvTree.AfterNodeRemove, AddressOf MCPLAKKIIHKJAFCJIEDBAMJGAAPNJLAFJPBH
    End Sub

    ''' <summary>
    ''' Restore events handlers which triggers when a node is inserted or deleted
    ''' </summary>
    Private Sub EJBHHECCIDFCFFNKFDBGJAEOBGEKHAAACAPL()
        ' AddHandler does not check for duplicates, so calling this twice without a matching
        ' disable makes each handler run twice per event.
        AddHandler myAdvTree.AfterNodeInsert, AddressOf OIAFALGDCAIELKHJMEKJDBIPMEMLPMODGIBK
        AddHandler myAdvTree.AfterNodeRemove, AddressOf MCPLAKKIIHKJAFCJIEDBAMJGAAPNJLAFJPBH
    End Sub
#End Region

    ''' <summary>
    ''' Mode gui for analyze program installed
    ''' </summary>
    Private Sub HDLBCFAOGLAOLKJFDEHELCNKHGALBBDCGCOM(Optional skipCurrent As Boolean = False)
        Try
            ' When called from the worker thread, the same call is posted to the UI thread
            ' asynchronously and this invocation returns at once.
            If InvokeRequired Then
                BeginInvoke(Sub()
                                HDLBCFAOGLAOLKJFDEHELCNKHGALBBDCGCOM(skipCurrent)
                            End Sub)
                Return
            End If
            GNKPNAEMKHHLLHPNILAADDBLEDCOHFPFAMHG = False
            myAdvTree.LJDLKBENALINKPBKHLCKHBBADKKODCDGCHOD()
            ' Skipping drops the current app from the head of the queue. Non-modern apps are first
            ' recorded as "NotCompleted" by key, and the list contents are cleared so the next app
            ' starts with an empty view.
            If skipCurrent Then
                btnForceUninstall.StopPulse()
                alist.Objects = Nothing
                If MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA() IsNot Nothing Then MMHLBABELMCAEBMNHMPGPAMIJAJHJNNIJAHA().Clear()
                If GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB.FirstOrDefault().IsModernApp = False Then
                    HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.MEPHJBMJCOMAHOGPPMEKPFIGMMGDIDOCPNON("NotCompleted", GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB.FirstOrDefault.Key)
                End If
                GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB.RemoveAt(0)
            End If
            PAJNLAALAKBGBPBMLBDMPABIHLDHBJJANHEF()
            PAPHBDANMEDEGOKGHNCAFOBPLJGKHDLIELLA()
            pnlLoading.EEHBFFKJMEMGMIIAPKGLBDNJBNCNIJAIEKGI(False)
            FOAIHOMPCHGCGEDOELJGAOLBFNFEMPDOOCHI(False)
            ' Next is enabled only when another app follows the current one and
            ' KDEIGJNMLFJPCEBMNALBPBBNAIDBFKENFMDB is False. For example, a queue of 3 enables it,
            ' while a queue of 1 does not.
            btnNextApp.OBMAGNIHJPLDGHDHNLPLNDENOMLBDNADMIAC(GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB.Count > 1 AndAlso Not KDEIGJNMLFJPCEBMNALBPBBNAIDBFKENFMDB)
            alist.ECJHCEOKPGCIAOFIHIHCBNIMJDBNJKPMADPH(True)
            myAdvTree.ECJHCEOKPGCIAOFIHIHCBNIMJDBNJKPMADPH(True)
            btnSaveSnapshot.KGKHOMPPPPDHBLINLCKHBOJPPPBJFECKMJNP(False)
            FMJFOLEGFJGFJOJHDLJJNDLAFFGIJICFDGIJ()
            NIBCFIBLCIMEDAKNKCCDNOCLHDOLLCBIBLOH = False
            FMPDFGFCIGHMIMEKMCFMJKHLGFDGPLODLPCA = False
            ' When this check passes, the form shows a loading state with the current app's name
            ' and the Stop button reads Close. Otherwise an uninstall starts or the flow moves to
            ' the next step.
            If EEIAMBFDKGFDNFAEDAFCIMODEAIOKGEEBLHJ() Then
                FOAIHOMPCHGCGEDOELJGAOLBFNFEMPDOOCHI(True)
                lblElapsedTotal.EEHBFFKJMEMGMIIAPKGLBDNJBNCNIJAIEKGI(False)
                btnNextApp.OBMAGNIHJPLDGHDHNLPLNDENOMLBDNADMIAC(False)
                pnlLoading.AKNOKEBMGJPFFHCJICBNIKNPLJKCPEBLKEJF(My.Resources.Loading)
                pnlLoading.EEHBFFKJMEMGMIIAPKGLBDNJBNCNIJAIEKGI(True)
                btnReport.KGKHOMPPPPDHBLINLCKHBOJPPPBJFECKMJNP(False)
                labelActiveTask.EEHBFFKJMEMGMIIAPKGLBDNJBNCNIJAIEKGI(False)
                lblq.AKNOKEBMGJPFFHCJICBNIKNPLJKCPEBLKEJF(My.Resources.Processing_application & " (" & GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB.FirstOrDefault.Name & ")")
                btnStop.LKINPGFJABHCJKHNPHPNMGIMHBPLOBMELMEC(My.Resources.Close)

            Else

                ' The uninstaller runs only when the HLHBFADIGOMPEOJJLEHHLIKKOONGLIKHBCAA flag is
                ' set and the head app is not broken. Otherwise
                ' DEPOGPGKBGNFLDBAKBPMOFHPEOPEGCEBNIHN runs directly.
                If HLHBFADIGOMPEOJJLEHHLIKKOONGLIKHBCAA AndAlso Not GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB.FirstOrDefault().IsBroken Then
                    HEAMGKHCMLOJMKKKCGNAMIPOJJABLDPICHCK(GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB.FirstOrDefault())
                Else
                    DEPOGPGKBGNFLDBAKBPMOFHPEOPEGCEBNIHN()
                End If
            End If

            barAnalyze.Refresh()
        Catch ex As Exception
            ex.Handle()
        End Try

    End Sub

    Public Sub HEAMGKHCMLOJMKKKCGNAMIPOJJABLDPICHCK(app As SmartyApp, Optional force As Boolean = False)
        EOEHIDHKCJBBKBEMKFODMNEIGEIOLICDBGLD = force
        ' Cancellation support is needed because the wait loop in the worker checks
        ' CancellationPending. The app travels to the worker as e.Argument.
        PKOOMHAMLOOFBHHINKEKJDNDDLPIFDHNOAKM = New BackgroundWorker With {.WorkerSupportsCancellation = True}
        AddHandler PKOOMHAMLOOFBHHINKEKJDNDDLPIFDHNOAKM.DoWork, AddressOf PPAALKBIJONPBLAABHMIGHMEIBBOHBGELJNP
        FKEGHJEHAPDCEJADFKGLIGHHAAHGHOLMMCDM = False
        PKOOMHAMLOOFBHHINKEKJDNDDLPIFDHNOAKM.RunWorkerAsync(app)
        CircularProgress.IsRunning = True
    End Sub

    Public Sub PPAALKBIJONPBLAABHMIGHMEIBBOHBGELJNP(sender As Object, e As DoWorkEventArgs)
        Try
            ' The worker thread gets the application's UI culture so resource strings read on this
            ' thread are localized the same way as on the UI thread.
            Thread.CurrentThread.CurrentUICulture = MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.PMOHDJAANPBHEPMDJJLGIJPNMBDENHBJELGC()
            Dim bw = CType(sender, BackgroundWorker)
            Dim app = CType(e.Argument, SmartyApp)

            If app.IsModernApp = False Then
                ' Non-modern apps are marked "NotCompleted" with key and name before anything is
                ' launched, so an interrupted run leaves that mark in place.
                HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.LCNNLGEFEBGDMMPLOLKFMANGEDKLJMACJJGP("NotCompleted", app.Key, app.Name)
            End If

            If app.IsBroken Then
                DEPOGPGKBGNFLDBAKBPMOFHPEOPEGCEBNIHN()
                Return
            End If

            POEDJJIHIIAPHOGPDNLICHPFKJANGPMLHCEH()
            ' A system component without force stops the wait UI and asks the user. If the user
            ' answers Yes, PLGJCBINOAIMABNNLAJLJMJODCDBKGEBNIPH calls
            ' HEAMGKHCMLOJMKKKCGNAMIPOJJABLDPICHCK again with force set to True, which passes this
            ' check.
            If app.IsSystemComponent AndAlso EOEHIDHKCJBBKBEMKFODMNEIGEIOLICDBGLD = False Then
                HLKNDCKNOCPDAIBDHHJIBODHAEKIHEMBLEOK()
                BeginInvoke(Sub()
                                AGCFEEBJICDCDELLMBKLCGHLBIHCAABCJDAD(New LGODJGKEGGLNBIADECLGKLKINEHIKHMECEJJ(JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ.IbuvI,
                                                                                                                My.Resources.System_components_It_s_not_rec & Environment.NewLine & My.Resources.Would_you_like_to_uninstall_it,
                                                                                                                BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.IgTZz, True, Nothing) With {.Name = "DialogFormSystemComponent"}, AddressOf PLGJCBINOAIMABNNLAJLJMJODCDBKGEBNIPH)
                            End Sub)
                Return
            End If

            Dim command = app.UninstallCommand
            ' The uninstaller window is shown for non-modern apps and hidden for modern ones. A
            ' result above zero means Shell started a process.
            Dim processId = FGAJBOFEOHMBGKIIDCJNMNPECFHBBGBJGPGE(command, Not app.IsModernApp)
            If processId > 0 Then
                Dim proc As Process

                Dim processes As List(Of Process) = New List(Of Process)

                ' GetProcessById throws if the process has already exited. The exception is
                ' caught, so the list can then hold only the related processes found by the
                ' helper.
                Try
                    proc = Process.GetProcessById(processId)
                    processes.Add(proc)
                Catch ex As Exception
                    ex.Handle()
                End Try

                processes.AddRange(DLJKGANPBONIEAMDEOANPHHJJDMIKBMMENPO.FCMHEJGPHNJBPFJKJFBBMHNCOEPNLKINANMC(processId))

                If processes.Any() Then
                    FDAHGFNKPNDLCJOLLLLOBGNMDCEGANOOFADM.MHMEOALHOOIMICCBIIECLLBHLMPFMKIDHEBK(TaskbarProgressBarState.Indeterminate)

                    Dim sw As Stopwatch = New Stopwatch()
                    sw.Start()
                    ' Polls every 400 ms until every tracked process has exited or the early-exit
                    ' flag is set. After 10 minutes the loop stops waiting. If cancellation is
                    ' requested, the processes still running are killed and the work is marked
                    ' cancelled.
                    Do Until processes.All(Function(process) process.HasExited) OrElse FKEGHJEHAPDCEJADFKGLIGHHAAHGHOLMMCDM
                        If sw.Elapsed.Minutes >= 10 Then Exit Do
                        If bw.CancellationPending = True Then
                            processes.Where(Function(process) Not process.HasExited).ToList().ForEach(Sub(process) process.Kill())
                            e.Cancel = True
                            Return
                        Else
                            Thread.Sleep(400)
                        End If
                    Loop
                    sw.Stop()
                End If

                ' For Windows Update or modern apps, Count - 1 > 0 means another app follows. For
                ' example, with Count 2, the call with True removes the head and prepares the next
                ' app, and that call marshals itself to the UI thread.
                If app.IsWindowsUpdate OrElse app.IsModernApp Then
                    HLKNDCKNOCPDAIBDHHJIBODHAEKIHEMBLEOK()
                    If GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB.Count - 1 > 0 Then
                        AKLIILFNKHHPNBOLPOCFBIBFMMOBPAALFBND(True)
                        HDLBCFAOGLAOLKJFDEHELCNKHGALBBDCGCOM(True)
                    Else
                        ABCGPFHPHMDINBEDKJDNCCMEBGOKANJNFIEF()
                    End If
                Else
                    HLKNDCKNOCPDAIBDHHJIBODHAEKIHEMBLEOK()
                    ' Registry-listed apps go to ABCGPFHPHMDINBEDKJDNCCMEBGOKANJNFIEF(True) and
                    ' all others to DEPOGPGKBGNFLDBAKBPMOFHPEOPEGCEBNIHN. Both are posted to the
                    ' UI thread.
                    If app.IsInRegistry Then
                        BeginInvoke(Sub() ABCGPFHPHMDINBEDKJDNCCMEBGOKANJNFIEF(True))
                    Else
                        BeginInvoke(Sub()
                                        DEPOGPGKBGNFLDBAKBPMOFHPEOPEGCEBNIHN()
                                    End Sub)
                    End If
                End If
            Else
                ' Reached when Shell failed (-1) or returned no process. The app is recorded by
                ' key only, and the user is shown the launch-error dialog.
                HLKNDCKNOCPDAIBDHHJIBODHAEKIHEMBLEOK()
                If app.IsModernApp = False Then
                    HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.MEPHJBMJCOMAHOGPPMEKPFIGMMGDIDOCPNON("NotCompleted", app.Key)
                End If
                BeginInvoke(Sub()

                                AGCFEEBJICDCDELLMBKLCGHLBIHCAABCJDAD(New LGODJGKEGGLNBIADECLGKLKINEHIKHMECEJJ(JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ.IbuvI, My.Resources.Error_launching_installer, BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.IgTZz, True, Nothing) With {.Name = "DialogFormErrorUninstallError"}, AddressOf PLGJCBINOAIMABNNLAJLJMJODCDBKGEBNIPH)
                            End Sub)
            End If

        Catch ex As Exception
            ex.Handle()
        Finally
            ' Runs on every path, including the early returns and cancellation, so the taskbar
            ' never stays in the indeterminate state.
            FDAHGFNKPNDLCJOLLLLOBGNMDCEGANOOFADM.MHMEOALHOOIMICCBIIECLLBHLMPFMKIDHEBK(TaskbarProgressBarState.NoProgress)
        End Try
    End Sub

    Public Function FGAJBOFEOHMBGKIIDCJNMNPECFHBBGBJGPGE(command As String, showWindow As Boolean) As Integer ' Returns the ID process
        Try
            ' Shell returns the started process's ID. Any exception, such as an unknown command,
            ' is swallowed, and -1 is returned instead.
            Dim id As Integer = Shell(command, If(showWindow, AppWinStyle.NormalFocus, AppWinStyle.Hide))
            Return id
        Catch
        End Try
        Return -1
    End Function

    Private Sub PNANLMABDFPPNFGJCCKOFKCKKHBKKDPDNPIC()
        barAnalyze.Show()
        panelBottomInfo.Show()
        panelTop.Show()
    End Sub

    Public Sub PLGJCBINOAIMABNNLAJLJMJODCDBKGEBNIPH(sender As Object, e As FormClosedEventArgs)
        Show()

        PNANLMABDFPPNFGJCCKOFKCKKHBKKDPDNPIC()
        Dim dialog = CType(sender, LGODJGKEGGLNBIADECLGKLKINEHIKHMECEJJ)

        ' Dialogs are told apart by the Name given when they were created. A Name that matches
        ' neither case does nothing beyond showing the form again.
        Select Case dialog.Name
            Case "DialogFormSystemComponent"
                If dialog.DialogResult = DialogResult.Yes Then
                    ' Yes retries the head app with force set to True, which skips the
                    ' system-component prompt. Any other answer takes the
                    ' ABCGPFHPHMDINBEDKJDNCCMEBGOKANJNFIEF path.
                    HEAMGKHCMLOJMKKKCGNAMIPOJJABLDPICHCK(GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB.FirstOrDefault(), True)
                Else
                    ABCGPFHPHMDINBEDKJDNCCMEBGOKANJNFIEF()
                End If
                Return
            Case "DialogFormErrorUninstallError"
                If dialog.DialogResult = DialogResult.Yes Then
                    DEPOGPGKBGNFLDBAKBPMOFHPEOPEGCEBNIHN()
                Else
                    ABCGPFHPHMDINBEDKJDNCCMEBGOKANJNFIEF()
                End If
                Return
        End Select
    End Sub

    Public Sub NFOIJGDHCOJFPEHIMOJNCDFHMHOJGDOACHJA(sender As Object, e As FormClosedEventArgs)
        Show()

        PNANLMABDFPPNFGJCCKOFKCKKHBKKDPDNPIC()
        Dim dialog = CType(sender, IMMNKCECAGMKLFOKGGPJEFIBPKDEFJOMOCFN)
        ' OK continues with DEPOGPGKBGNFLDBAKBPMOFHPEOPEGCEBNIHN, and any other result takes the
        ' ABCGPFHPHMDINBEDKJDNCCMEBGOKANJNFIEF path.
        If dialog.DialogResult = DialogResult.OK Then
            DEPOGPGKBGNFLDBAKBPMOFHPEOPEGCEBNIHN()
        Else
            ABCGPFHPHMDINBEDKJDNCCMEBGOKANJNFIEF()
        End If
    End Sub

    Private Sub HLKNDCKNOCPDAIBDHHJIBODHAEKIHEMBLEOK() 'Stop uninstall
        Try
            panelWaitUninstall.EEHBFFKJMEMGMIIAPKGLBDNJBNCNIJAIEKGI(False)
            ' The True argument undoes the False passed by the start method below, so the two
            ' calls bracket an uninstall run.
            AKLIILFNKHHPNBOLPOCFBIBFMMOBPAALFBND(True)
        Catch ex As Exception
            ex.Handle()
        End Try
    End Sub

    Private Sub POEDJJIHIIAPHOGPDNLICHPFKJANGPMLHCEH() 'Start uninstall
        ' The current app is always reported as item 1 of the queue count, because finished or
        ' skipped apps are removed from the head.
        labelActiveTask.AKNOKEBMGJPFFHCJICBNIKNPLJKCPEBLKEJF(String.Format(My.Resources.Processing_application_0_of_1, 1, GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB.Count) & " (" & GAJIGHKAPOOLPNNHNMAOPFLLCDLDGALCPCEB.FirstOrDefault.Name & ")")
        panelWaitUninstall.EEHBFFKJMEMGMIIAPKGLBDNJBNCNIJAIEKGI(True)
        AKLIILFNKHHPNBOLPOCFBIBFMMOBPAALFBND(False)
    End Sub

    Private Sub IEABKIPGJJCAFAJKNMPOODJJDOBILJKANHHE(sender As Object, e As ODOMEMFDIBECKJFHOBIFBAEHEFHILFGCNHMP)
        Try
            ' A null result set is ignored. Otherwise the call is marshalled synchronously with
            ' Invoke, so the removals finish before the raiser continues.
            If e.CGDCABPGKJJDCAEIGCPKOGBELMAOCMKHNCJE() Is Nothing Then Exit Sub

            If InvokeRequired Then
                Invoke(Sub()
                           IEABKIPGJJCAFAJKNMPOODJJDOBILJKANHHE(sender, e)
                       End Sub)
                Return
            End If

            For Each result In e.CGDCABPGKJJDCAEIGCPKOGBELMAOCMKHNCJE()
                Dim node = myAdvTree.FindNodeByDataKey(result.Id)
                If node IsNot Nothing Then

                    Dim parent = node.Parent
                    node.Remove()

                    ' Side-collection entries whose IZNwK equals the node's data key are dropped,
                    ' so that collection never refers to a removed node.
                    If PBDAAICAAMDPPNPIHPHPOPBJEIGCBDMIIECG.Any(Function(q) q.IZNwK = node.DataKey.ToString) Then
                        PBDAAICAAMDPPNPIHPHPOPBJEIGCBDMIIECG.RemoveAll(Function(q) q.IZNwK = node.DataKey.ToString)
                    End If

                    ' Walks upward and removes ancestors that are now empty and show no checkbox,
                    ' stopping below nodes whose parent is "smartyROOT". For example, removing the
                    ' only file in a folder under a category under the root removes the folder,
                    ' but the category stays.
                    While Not IsNothing(parent) AndAlso (parent.Parent.Name <> "smartyROOT") AndAlso (Not parent.CheckBoxVisible) AndAlso (Not parent.HasChildNodes)
                        Dim removed = parent
                        parent = parent.Parent
                        removed.Remove()
                        If PBDAAICAAMDPPNPIHPHPOPBJEIGCBDMIIECG.Any(Function(q) q.IZNwK = removed.DataKey.ToString) Then
                            PBDAAICAAMDPPNPIHPHPOPBJEIGCBDMIIECG.RemoveAll(Function(q) q.IZNwK = removed.DataKey.ToString)
                        End If
                    End While
                End If

                ' The result is unchecked before removal from the list, so it is no longer marked
                ' for deletion.
                result.CheckedToDelete = False
                alist.RemoveObject(result)
            Next
        Catch ex As Exception
            ex.Handle()
        End Try
    End Sub

    Private Sub PHBFIHLPJMECGHOFOAFIHOIBCADNPHIGLKPP(sender As Object, e As EventArgs)
        Try
            ' Centers the loading panel over the list. For example, a 400x300 list and a 100x50
            ' panel give a location of (150, 125).
            pnlLoading.Location = New Point(CInt(alist.Width / 2 - pnlLoading.Width / 2), CInt(alist.Height / 2 - pnlLoading.Height / 2))
        Catch ex As Exception
            ex.Handle()
        End Try
    End Sub

    Public Sub JNCFALIHBDEKAAICNGPAGGEMGKHJBFMHBLOF(sender As Object, e As FormClosedEventArgs)
        Try
            ' Clears both flags when the watched form closes, so later passes through
            ' HDLBCFAOGLAOLKJFDEHELCNKHGALBBDCGCOM take the non-uninstall branch.
            LJOAAHFLDHOEOOCDMNGJFLDMGAKBBKPDJLDD.LIBLKECILMCMOPEGMFGLLHFICNENKFDCCAOH = False
            HLHBFADIGOMPEOJJLEHHLIKKOONGLIKHBCAA = False
        Catch ex As Exception
            ex.Handle()
        End Try
    End Sub

#End Region
End Class
End Namespace
