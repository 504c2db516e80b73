' Startup and startup-list code for the main Metro form. The Load handler records the UI
' SynchronizationContext and registers the form with a shared helper, then runs view setup on the
' UI thread. It then starts a BackgroundWorker whose DoWork does initialisation off the UI thread
' and whose completion handler finishes wiring the ribbon, panels and images back on the UI
' thread. The startup list is filled by a separate worker that can be re-run on demand, with the
' refresh button disabled while a run is in progress. All handlers route exceptions to one shared
' Handle method instead of letting them propagate.
Imports HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JOABIFFNPPOGHCOCBKJOLKPEIHPMEEMJHILCK
Imports HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.DACAIGDPFBBNAMLNNLFIKEACFONDLCDOJHJK
Imports HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.NIKACNLFBHFIFAIFKONCJGIOCEJMFDECKPHI
Imports BrightIdeasSoftware
Imports System.ComponentModel
Imports System.Threading
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Public Class OOJHDKIDLMJLEIKAHABDMMFDDAFENIPJCJKE
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    ''' <summary>
    ''' Main initialisation worker; it is created and started by the Load handler.
    ''' </summary>
    Private bw As BackgroundWorker
    Private _imageReset As Image
    Private worker2 As BackgroundWorker
    Private startupWorker As BackgroundWorker
    ''' <summary>
    ''' Set from the background initialisation run, so it only has a meaningful value after that
    ''' worker has reached this assignment.
    ''' </summary>
    Private isLoaded As Boolean
    ''' <summary>
    ''' Captured in the Load handler so code running on other threads can post back to the UI
    ''' thread.
    ''' </summary>
    Dim context As SynchronizationContext

    ''' <summary>
    ''' DoWork for the main initialisation; it runs on a thread-pool thread, so nothing here touches
    ''' controls.
    ''' </summary>
    Private Sub KEMMKPKKBIKEKJDIAKHNHELMPIHKNOCHDEOC(ByVal a As Object, ByVal b As DoWorkEventArgs)
        Try
            ' The worker thread does not inherit the UI thread's culture, so it is set again here
            ' before any localised work runs.
            Thread.CurrentThread.CurrentUICulture = MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.PMOHDJAANPBHEPMDJJLGIJPNMBDENHBJELGC()

            MCKNONJHCBHJPKMKNAJCPJIKIGLIJFKMMNOP.PCIFCGDNDLGFKNFDLINHPNAFLGMHKILBEIOE()
            NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.LIHPDFIOIELPBNFHAPKALAIMHNGJGABHDLMA()
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.KADHHIMJDPGJBPNEMFIILMKPOKKBOMAJEGEN.INODIOKOCILFIDJJNJGKHMHDFFKPJGDGGECP()
            IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD.JADPMMJFNLLINGLGFHBDMCPFCNHLGBHHANCP.INODIOKOCILFIDJJNJGKHMHDFFKPJGDGGECP()

            isLoaded = MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.COLBMGPIBHMKOMLJLNDEKKMJACHKEIGLIKEN()

            MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.APPOGELOHNGBECFGAFCICFFNHOOKFIBGHEIF()
            MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.EPMPEHBENBEJLLKJONDLKJIHHAGHLKMJFGIE()
            MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.DOFJFOHKOEFKOIHPLEEJEJBLEEDOIKLABDOG()
            MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.ENJPGPJPOBEKLHGJEKCCDFIFHMAMPHFPPGAO()
            EBKGLOGBJDFKPEADMKAFFIIPEFIBCADOAJIO.NJBOOFOIDPMEIEPCEFLHDLOOHAEJKLLHJHJP()
            IGCOHMIBCHNCINLOMLLCPFCLOJIIPHNIBDDP.ANCBOFBDLMOOKJAHNHOCIJJADFIOFIGFCMIN()
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' RunWorkerCompleted for the main worker; BackgroundWorker raises it on the thread that
    ''' started the worker, so controls can be changed directly.
    ''' </summary>
    Private Sub NADACILMHNDKFOOANFOGDJDOJDEDKBOJBIGH(ByVal a As Object, _
                                                     ByVal b As RunWorkerCompletedEventArgs)
        Try
            ONPHFMNFNIJBFKOGHFANDFICDICKOGABMEAI()
            ILABFNEDHBPMFBNGHJMJDJNBICJKIPCHABMG()
            PGNAFHGEMBHLOHGDPILPGKAAKMGPJNPAAPJP()
            EDECCDLBAJBMFNIAANCHFFEKMADIOFPBBFCA()

            topRibbon.SelectFirstVisibleRibbonTab()

            OOHLANLNNFMNHMFHLDHKMNEENJCCJALNPDFI()

            ' Leaves the main controls disabled after setup; with the second argument False, the
            ' license button is disabled as well.
            GHJAJACMDAENDNENOHOBFEHIJFILDLNKHOMG(False, False)

            ' The slide panel starts closed, and later open/close animations will block.
            SlidePanel.IsOpen = False
            SlidePanel.UsesBlockingAnimation = True

            AEEFCMMHHJHIKEFIICCAFDPCNCOACAONLGIC.JBPHHLIMNIFDMODJHLEGMAIOAOKLIPJLHJEB(comboLanguage)

            JGGNFDCCCGCCMIEOHPPMPBIILFJJJJJNDNNA("", False, False)

            _imageReset = OHNMAEJAIOLEOBCDKJCBJPKLJIFFJEGEHLOL.IKMCBNGHCPGNFAMLOKOHBIKNNBMIDKOFPAKF(GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("apps", GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.Size16), 5)

            AddHandler ExpandablePanel.TitlePanel.MarkupLinkClick, AddressOf GGFBDPJCLONDPLEFENIAEKCIJHCLOIECNPPI
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Form Load handler; it runs the UI-side setup first and only then starts the background work.
    ''' </summary>
    Private Sub DAFPAMNOAGMIPBBDGAMNBGNIFKPCBCPNBHJG(ByVal a As Object, ByVal b As EventArgs)
        Try
            ' Load runs on the UI thread, so this is the WinForms context that later posts should
            ' target.
            context = SynchronizationContext.Current
            MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.KKADOLAACAHBKEHDPICHCFDDAPKGBEIIPFPF = Me
            MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.KHEOIJKIGAFJNCMJLONDPMJBNHEKOONBDGOD(AEEFCMMHHJHIKEFIICCAFDPCNCOACAONLGIC.DOGLOIAGGJOCHLPAGDOKIDDNGNCHFCNKBOIO())

            ' Applies the configured UI culture to the UI thread before any control text is set.
            Thread.CurrentThread.CurrentUICulture = MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.PMOHDJAANPBHEPMDJJLGIJPNMBDENHBJELGC()
            If Not GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.LLABKFKFKMNLFMKCLIJKAHFCJOCEDNKLPHOF() Then

                EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.JCCHGLAHHFAMIPIDEMGKNKBGLPKNOFNFIPCK(Me)

            Else
                EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.BGPMDJOHHMHLLCMFGKPPNLEJMOBIOLIGNJJJ()

            End If

            LGNPJOKDHCKOGPHAJKNEIKBPIPPJEJEPJMHI()
            NHLGCLPDEJBCMNGHJNMDGAPBBFBMBLDGKIBN()
            HAPIBJBDMAMHCHCOCOCCCDKCDAAHECCLINAF()
            MLNKKIIGEGAKLDEFFJGMBMFBJLCJHAABEIKK()
            ' Handlers are attached before RunWorkerAsync so no event can be missed.
            bw = New System.ComponentModel.BackgroundWorker
            AddHandler bw.DoWork, AddressOf KEMMKPKKBIKEKJDIAKHNHELMPIHKNOCHDEOC
            AddHandler bw.RunWorkerCompleted, AddressOf NADACILMHNDKFOOANFOGDJDOJDEDKBOJBIGH

            ' This worker is only created and wired here; it is not started in this method.
            worker2 = New System.ComponentModel.BackgroundWorker
            AddHandler worker2.DoWork, AddressOf DBLMAHGAKLHMLFNGNBFDLOBAGKELBPKIAEGG
            AddHandler worker2.RunWorkerCompleted, AddressOf PNBPKBFOFLPHBCBODGIALLHAHDJLAMDKKDFC

            bw.RunWorkerAsync()

        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Enables or disables the main interactive controls together. a is the new state. When b is
    ''' True, the license button keeps its current state.
    ''' </summary>
    Public Sub GHJAJACMDAENDNENOHOBFEHIJFILDLNKHOMG(ByVal a As Boolean, _
                                                    Optional ByVal b As Boolean = False)
        ' When called from a worker thread, the call is queued onto the UI thread with BeginInvoke
        ' and this call returns at once, before the change is applied.
        If InvokeRequired Then
            BeginInvoke(Sub() GHJAJACMDAENDNENOHOBFEHIJFILDLNKHOMG(a, b))
            Return
        End If
        Try
            itemPanelSearch.Enabled = a
            tabHome.Enabled = a
            tabTools.Enabled = a
            tabHelp.Enabled = a
            tabView.Enabled = a
            buttonVersion.Enabled = a
            buttonVersion.Enabled = a
            ribbonGeneral.Enabled = a
            ribbonSettings.Enabled = a
            RibbonTools.Enabled = a
            textComments.Enabled = a
            txtCommand.Enabled = a
            If Not b Then
                buttonIhaveLicense.Enabled = a
            End If


            ribbonStartup.Enabled = a
            txtCommand.Enabled = a

            superTab.Enabled = a
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a refresh of the startup list. A second call while a run is busy starts nothing new.
    ''' </summary>
    Private Sub GOHGBCJJDOCJNFMEIPNBEOIPDBOGLCNHAFEE()
        ' The button is disabled first. It is enabled again when a run completes. If a worker is
        ' already busy, the button stays disabled until that run ends.
        buttonStartRefresh.Enabled = False
        ' A fresh worker is created for each run, so handlers are never attached twice to the same
        ' instance.
        If startupWorker Is Nothing OrElse Not startupWorker.IsBusy Then
            startupWorker = New System.ComponentModel.BackgroundWorker

            AddHandler startupWorker.DoWork, AddressOf FBAPKIIENOHFODGAFBHPOEKCLIKNDPBHJEIJ
            AddHandler startupWorker.RunWorkerCompleted, AddressOf OBCDIMPNJKLBMJKPAMHEDIMDNLDNKBGKIOPD
            startupWorker.RunWorkerAsync()
        End If

    End Sub

    ''' <summary>
    ''' Runs on a worker thread and only calls the loader; the loaded list is read afterwards in the
    ''' completion handler.
    ''' </summary>
    Private Sub FBAPKIIENOHFODGAFBHPOEKCLIKNDPBHJEIJ(ByVal a As Object, ByVal b As DoWorkEventArgs)
        FDOMJNJGGFIGKIMMFMKFICHEKAJIIHKLLNDP.ACEAMGBGCKHKANKKJJCBKIDOMIFHIGGGHNBE.BLCOOKKOGOEAAOFIJGFLCILMOPCBEEKFFPPO(False)
    End Sub

    Private Sub OBCDIMPNJKLBMJKPAMHEDIMDNLDNKBGKIOPD(ByVal a As Object, ByVal b As RunWorkerCompletedEventArgs)
        ' A failed load is reported and the button re-enabled, so the user can try again.
        If b.Error IsNot Nothing Then
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(b.Error)
            buttonStartRefresh.Enabled = True
            Return
        End If

        If (FDOMJNJGGFIGKIMMFMKFICHEKAJIIHKLLNDP.ACEAMGBGCKHKANKKJJCBKIDOMIFHIGGGHNBE.ICLDBGHJDKHBNPHJOBIBBCCGAPKAKNFIKMLA() IsNot Nothing) Then 'only if everything went well
            ' Items with a null or empty Name are filtered out before the list view is filled. For
            ' example, three loaded items, one without a name, show as two rows.
            startlist.SetObjects(FDOMJNJGGFIGKIMMFMKFICHEKAJIIHKLLNDP.ACEAMGBGCKHKANKKJJCBKIDOMIFHIGGGHNBE.ICLDBGHJDKHBNPHJOBIBBCCGAPKAKNFIKMLA().Where(Function(item) Not String.IsNullOrEmpty(item.Name)))
            buttonStartRefresh.Enabled = True
        End If
    End Sub



    ''' <summary>
    ''' Image getter for the startup list. It maps a StartupItem to an image key and fills both
    ''' image lists the first time a key is seen.
    ''' </summary>
    Private Function NMCGIHPONGGJONMHGLKGOCFEFODPKCIIPBLC(ByVal a As Object) As String
        Dim item As AlteRix.StartupManager.StartupItem = DirectCast(a, AlteRix.StartupManager.StartupItem)

        Dim key As String = item.Key

        ' Only the big list is checked, because both lists are always added to together under the
        ' same key. A repeated key reuses the cached icons instead of converting them again.
        If Not imgStBig.Images.ContainsKey(key) Then

            Dim big As Bitmap = item.Icon32.ToBitmap
            Dim small As Bitmap = item.Icon16.ToBitmap

            imgStSmall.Images.Add(key, small)
            imgStBig.Images.Add(key, big)
        End If


        Return key
    End Function

    ''' <summary>
    ''' Prepares the list views and restores the saved column and grouping settings.
    ''' </summary>
    Private Sub NHLGCLPDEJBCMNGHJNMDGAPBBFBMBLDGKIBN()



        Try
            'setup olv
            If MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.LONHHMOOJJIEJEDCNOLDBNCECFHCGJLIFIJN() Then

                EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.DGGFLPMPDCCHDCLGKBCECBNHOACKBOECDOLB(ulist)
                EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.DGGFLPMPDCCHDCLGKBCECBNHOACKBOECDOLB(uhistorylist)
                EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.DGGFLPMPDCCHDCLGKBCECBNHOACKBOECDOLB(startlist)
            End If

            'restore settings
            Dim autoFit As Boolean = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BGPNKDGDLLDLFAFKFGJBGJOLJJGMGHJOINFO(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.HLODONCCGMCFJDHIBIHNEKOAENPPGPEMEOMK(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.PPGDLFOOADMDPHOKINCIPLPGFGDHPHMEOGOI.General, "AutoFitColumns"))
            switchAutosizeColumns.Value = autoFit
            PDBKBHEIMBHGKDPHJOEPEHELBNBMJKEBEINB(autoFit)
            JBDAKFOIADCOHLKKLEHDJCLOKDCCELJIPNIP(autoFit)

            ' load view settings
            Dim viewBefore As String = HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.HLODONCCGMCFJDHIBIHNEKOAENPPGPEMEOMK(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.PPGDLFOOADMDPHOKINCIPLPGFGDHPHMEOGOI.General, "View")


            Dim groups As ICAKCPCMCOLIKBCBOIIGGBAIHDLCJCGEPIKJ = ICAKCPCMCOLIKBCBOIIGGBAIHDLCJCGEPIKJ.HideGroups

            Dim ViewGroupsString As String = HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.HLODONCCGMCFJDHIBIHNEKOAENPPGPEMEOMK(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.PPGDLFOOADMDPHOKINCIPLPGFGDHPHMEOGOI.General, "ViewGroups")
            ' Groups are shown when no ViewGroups setting is stored, or when the stored value
            ' parses to True.
            Dim ShowGroupsAfter As Boolean = (String.IsNullOrEmpty(ViewGroupsString) OrElse AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BGPNKDGDLLDLFAFKFGJBGJOLJJGMGHJOINFO(ViewGroupsString))


            If Not String.IsNullOrEmpty(viewBefore) Then


                ' Maps the stored View value to a grouping mode: "0" gives Collapsed, "1" gives
                ' HideGroups and "2" gives Expanded. Any other value keeps the HideGroups default.
                Select Case viewBefore
                    Case "0"
                        groups = ICAKCPCMCOLIKBCBOIIGGBAIHDLCJCGEPIKJ.Collapsed
                    Case "1"
                        groups = ICAKCPCMCOLIKBCBOIIGGBAIHDLCJCGEPIKJ.HideGroups
                    Case "2"
                        groups = ICAKCPCMCOLIKBCBOIIGGBAIHDLCJCGEPIKJ.Expanded

                End Select
            End If


            EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.AKCOKLPOLIAGPBPCGOABGGNFAEDCCPGAIDJG(ulist)


            BMFEBEOFKNJHGJHAEBDOPKLAIPLDLKGAHICO(groups, ShowGroupsAfter, False)

        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        Finally


            ' Runs even after an exception so the z-order is always set. Each call puts its
            ' control on top, so the slide panel ends up above the three lists, and startlist
            ' above the other two.
            itemPanelSearch.BringToFront()

            ulist.BringToFront()
            uhistorylist.BringToFront()
            startlist.BringToFront()
            SlidePanel.BringToFront()

        End Try
    End Sub


End Class
End Namespace
