' Closes forms hosted in the slide panel and acts on how each one was closed, and keeps the
' panel's size and the surrounding controls in step with whether it is open. The close method
' slides the panel shut, closes the form and then branches on the form's concrete type, usually
' acting only on DialogResult.OK. A form whose Name begins with "DialogForm" also falls through to
' the action switch, which uses the rest of its name as the action key. The IsOpenChanged handler
' turns the ribbon, buttons and both lists on or off, and the sizing routine picks one of three
' panel layouts. That routine is called again from the relayout handler, which can also start a
' daily call to OABLGMOGOFFPANDKNKCIKKLBNDLECHLIALBM.
Imports BrightIdeasSoftware
Imports AlteRix.Models
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Public Class OOJHDKIDLMJLEIKAHABDMMFDDAFENIPJCJKE : Inherits MetroAppForm

    Public Sub GCLCICDCLKANFIDCLGJCMKMIELMPOMPPDHFP(shownForm As Form, Optional skipSlide As Boolean = False)
        Try
            ' With skipSlide set to True, the panel is not animated shut and the form keeps its
            ' parent.
            If Not skipSlide Then
                SlidePanel.SlideSide = DevComponents.DotNetBar.Controls.eSlideSide.Right
                ' Each toggle waits for any running animation to finish first. The second wait
                ' means the form is detached only after the panel has fully closed.
                SlidePanel.WaitForCurrentAnimationFinish()
                SlidePanel.IsOpen = False
                SlidePanel.WaitForCurrentAnimationFinish()
                shownForm.Parent = Nothing
            End If
            ' Returns without closing the form when HNDMCKFJCDEGFINFDLNPEDNEBEOOILDKKGPB is set.
            ' It also returns when both HIGGEGPKAEFNCPEIFKHOGMBEFAAHABLNEEDJ and
            ' MMBKELDDNFGMMJJCACOJBBIOKINCDDJNNMLO are False, except for a form named
            ' "DialogFormUpgrade", which is still closed and handled.
            If HNDMCKFJCDEGFINFDLNPEDNEBEOOILDKKGPB OrElse (Not HIGGEGPKAEFNCPEIFKHOGMBEFAAHABLNEEDJ AndAlso Not MMBKELDDNFGMMJJCACOJBBIOKINCDDJNNMLO AndAlso shownForm.Name <> "DialogFormUpgrade") Then Return
            shownForm.Close()
            ' The form held at this shared reference is closed but gets no result handling, not
            ' even the "DialogForm" routing at the end.
            If shownForm Is FBLONKPJKMMPLDOPMAOAIEFJDKLELJMAONHN.MNBCOJMJNEAJAEMKOEPADAKCDPHAHABBKAGL.EOBGLAPLBDLLEKIAICNKFCEGLEJDFHDHGEEH.EHIPNCKNGFOODKMAHNKBJDANGBLGMNPJBPHN Then Return
            If TypeOf shownForm Is MABBPKHEAKBLGHODNNJDFLCMDGEHLIEDLGBM Then
                LNJNBMFJJPIHBOFECGBMLEFAJDMPLKKHLPKJ()
                Return
            ElseIf TypeOf shownForm Is EOELHIIDOFAANGDNEACJDGPPCFCNMIBCICKC Then
                ' Branches that do not Return, such as this one, fall through to the "DialogForm"
                ' name check after the type switch.
                If shownForm.DialogResult = DialogResult.OK Then
                    Dim frm As EOELHIIDOFAANGDNEACJDGPPCFCNMIBCICKC = DirectCast(shownForm, EOELHIIDOFAANGDNEACJDGPPCFCNMIBCICKC)
                    IGIPMJEOHNMHOKKKCIAMCAPJCHOCCOGNDIND(frm.GANINNOMMLHGPGNGFHMCMGGGJFHGCFCGNDNH(), DirectCast(frm.MNCGBEGEPMGBGJMPLEMBDANOBEBOMNJNMOGO(), AlteRix.FileResult).PathToFile)
                    OOHLANLNNFMNHMFHLDHKMNEENJCCJALNPDFI()
                End If
            ElseIf TypeOf shownForm Is CFEHKGJJKKDIPMPBNOOELOIPLFMNIEKAHAHN Then
                If shownForm.DialogResult = DialogResult.OK Then
                    Dim ss As CFEHKGJJKKDIPMPBNOOELOIPLFMNIEKAHAHN = DirectCast(shownForm, CFEHKGJJKKDIPMPBNOOELOIPLFMNIEKAHAHN)
                    ' Records whether IGIPMJEOHNMHOKKKCIAMCAPJCHOCCOGNDIND was called with a new
                    ' location. When it was, OOHLANLNNFMNHMFHLDHKMNEENJCCJALNPDFI is skipped.
                    Dim REINSTALL As Boolean = False
                    If Not ss.KPGNDPEDAKNMDLAKDEHNPCOHOAMGGGAPBDEA() Then
                        Dim newinstalllocation As String = ss.EHHOIBHOLBLDPEKFFIICNECJHIDCLMLOFOKJ()
                        Dim originallocation As AlteRix.SmartyApp = ss.ABGKBKMAKGFOCMFGHCIMABPOLODGOOHGMGPO()
                        ' A move needs a non-empty new location that differs from the current
                        ' InstallLocation, ignoring case. For example, "C:\Apps\X" and "c:\apps\x"
                        ' count as the same, so no move happens.
                        If Not String.IsNullOrEmpty(ss.EHHOIBHOLBLDPEKFFIICNECJHIDCLMLOFOKJ()) AndAlso Not originallocation.InstallLocation.Equals(newinstalllocation, StringComparison.OrdinalIgnoreCase) Then
                            IGIPMJEOHNMHOKKKCIAMCAPJCHOCCOGNDIND(originallocation, newinstalllocation)
                            REINSTALL = True
                        End If
                    End If
                    If Not REINSTALL Then OOHLANLNNFMNHMFHLDHKMNEENJCCJALNPDFI()
                End If
            ElseIf TypeOf shownForm Is MJIBFDBDLPFMJMAGJMLPFKAGCJIAFDFGHBHE Then
                If shownForm.DialogResult = DialogResult.OK Then
                    Dim sii As MJIBFDBDLPFMJMAGJMLPFKAGCJIAFDFGHBHE = DirectCast(shownForm, MJIBFDBDLPFMJMAGJMLPFKAGCJIAFDFGHBHE)
                    ' Only the first flag is passed on. When just the second flag is True, the
                    ' argument is False and the registry-exclusion prompt is shown.
                    If sii.DKGIJANDCDBJBIDOIHIJGDPBFHDLLOJJMCPM() OrElse sii.IDBHHMMNHJMMMMFAMCHFCBCJDCBCHBJBHBEO() Then
                        BNCPIHJLDGPIBEKCGPIJJJEJFJPDMLNJILNM(sii.DKGIJANDCDBJBIDOIHIJGDPBFHDLLOJJMCPM())
                    End If
                End If
            ElseIf TypeOf shownForm Is FDOMJNJGGFIGKIMMFMKFICHEKAJIIHKLLNDP.MDOLJKBILICMAGBBJONLKDEJGHFJDKPDJFGI Then
                If shownForm.DialogResult = DialogResult.OK Then
                    Dim ats As FDOMJNJGGFIGKIMMFMKFICHEKAJIIHKLLNDP.MDOLJKBILICMAGBBJONLKDEJGHFJDKPDJFGI = DirectCast(shownForm, FDOMJNJGGFIGKIMMFMKFICHEKAJIIHKLLNDP.MDOLJKBILICMAGBBJONLKDEJGHFJDKPDJFGI)
                    ' The added object goes in and the removed one comes out, then the selection
                    ' is cleared so that only the new object ends up selected.
                    If ats.EHPCIFIIMELODCEILJONPBNBAOEPNMNHHCKC() IsNot Nothing Then startlist.AddObject(ats.EHPCIFIIMELODCEILJONPBNBAOEPNMNHHCKC())
                    If ats.ALIFAPOOEINLPOONGLEJDIPCNCAONIMANMHL() IsNot Nothing Then startlist.RemoveObject(ats.ALIFAPOOEINLPOONGLEJDIPCNCAONIMANMHL())
                    startlist.SelectedObjects = Nothing
                    startlist.SelectObject(ats.EHPCIFIIMELODCEILJONPBNBAOEPNMNHHCKC())
                End If
                Return
            ElseIf TypeOf shownForm Is FAMEPAGCBFBFADACDOEPONCFHNJGOGKDGNKI Then
                Dim srd As FAMEPAGCBFBFADACDOEPONCFHNJGOGKDGNKI = DirectCast(shownForm, FAMEPAGCBFBFADACDOEPONCFHNJGOGKDGNKI)
                If srd.DialogResult = DialogResult.OK Then
                    Dim path As String = srd.NFLNPJDPEPJNAJAJCLCBEPBDKBJCIPCICCEA()
                    ' The new form is built from the chosen path and handed to
                    ' LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK with False and 700, the same arguments
                    ' the reset prompts use.
                    LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK(New AFOPCBKCGKGHIIABKBPCNCHBPFBFHGCBOIKB(path), False, 700)
                End If
                Return
            ElseIf TypeOf shownForm Is COCDFIIBCCFGMOLABINNEENFPDMEHCDANNLP Then
                Dim tab As COCDFIIBCCFGMOLABINNEENFPDMEHCDANNLP = DirectCast(shownForm, COCDFIIBCCFGMOLABINNEENFPDMEHCDANNLP)
                ' Runs whatever the DialogResult is.
                JGGNFDCCCGCCMIEOHPPMPBIILFJJJJJNDNNA(tab.CABFIFNGIOKMHJBHBHDENKBGAGGFDIBACBEL(), False, False)
                Return
            ElseIf TypeOf shownForm Is JPMDPLAEHBGIKHINFHAGLIJBLFLENIPPANDL Then
                Dim dlg As JPMDPLAEHBGIKHINFHAGLIJBLFLENIPPANDL = DirectCast(shownForm, JPMDPLAEHBGIKHINFHAGLIJBLFLENIPPANDL)
                If dlg.DialogResult = DialogResult.OK Then
                    If dlg.PCCLPKDDPPLACEFCABEPFOLCHEOPPNLCEMMK() Then
                        Dim sid As String = dlg.KNAABDEBODNDFBBDPILOICLCFNECFJMNBNBA().Id
                        ' ToList materializes the matching apps before the call on the next line
                        ' runs.
                        Dim startthese As List(Of AlteRix.SmartyApp) = ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB().Where(Function(x) x.Id = sid).ToList()
                        EBKGLOGBJDFKPEADMKAFFIIPEFIBCADOAJIO.AKNEPOIJGFJJDFCFFMBGKNGCNDGIDBDPJADB(dlg.KNAABDEBODNDFBBDPILOICLCFNECFJMNBNBA())
                        ' In a single-line If, both statements joined by the colon run only when
                        ' at least one app matched.
                        If startthese.Any() Then BLFEMJAPFMPJKENEANONGODNINBLEIDDFJBB(startthese) : ulist.SelectObject(startthese.First())
                        AAENJFNPBHIKOACKBHLCMHMEGNJANGHBHBHA(sid)
                        superTab.SelectedTab = EAFFCOLGPHAHCMLLDEPNFNCFPNGIHJDOJJNL
                    Else
                        NLNBNFLFGKCPDNKEGLPLJCMOBALJLPIKCGCA(dlg.KNAABDEBODNDFBBDPILOICLCFNECFJMNBNBA())
                        AHMNJLIGFIABOJDONHHACOCDPBABDCHBHAJC(dlg.KNAABDEBODNDFBBDPILOICLCFNECFJMNBNBA())
                        EJHJCHJLNLHKALLJEKIBIEDEKAKFPMDJLBEF()
                    End If
                End If
                Return
            ElseIf TypeOf shownForm Is MLABCNLCMHDCBOIOKGODENFEDANBJNKIJELA Then
                ' Called before the dialog's result is looked at, so it runs on every close of
                ' this form type.
                IDNIBMMDHIJDGPHCIPMOMGPKLNKAEINJAILL(IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD.JADPMMJFNLLINGLGFHBDMCPFCNHLGBHHANCP.IBLBOHEMOMFEEDELLGHIEPLOEAGDNCGIEOOL())
                Dim dlg As MLABCNLCMHDCBOIOKGODENFEDANBJNKIJELA = DirectCast(shownForm, MLABCNLCMHDCBOIOKGODENFEDANBJNKIJELA)
                ' When the dialog returns no items, nothing is passed on.
                If dlg.DDEINOMGHAOJFEGNILMDLLLOMLJNJKDPOPGA.Count > 0 Then HEAMGKHCMLOJMKKKCGNAMIPOJJABLDPICHCK(dlg.DDEINOMGHAOJFEGNILMDLLLOMLJNJKDPOPGA, False, False)
                Return
            ElseIf TypeOf shownForm Is GKHFHBDIGJGKCCGCAIOOHHKLALKNIJKIKKGJ Then
                If shownForm.DialogResult = DialogResult.OK Then OEHOILHKAMGBAJLAJKAGPFLHMAOEHIAEPHDD(True)
                Return
            ElseIf TypeOf shownForm Is DINIIAMNHFCHEADJPMDCFFKBHIDJKLCNFIIG Then
                Dim anyUpdated As Boolean
                For Each item As AlteRix.SmartyApp In ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB().Where(Function(x) x.NeedsRefresh)
                    ' The flag is cleared before the lookup, so an item whose lookup returns
                    ' Nothing is not tried again on the next pass.
                    item.NeedsRefresh = False
                    Dim updateditem As AlteRix.SmartyApp = IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD.JADPMMJFNLLINGLGFHBDMCPFCNHLGBHHANCP.HNAHLOFGDKKJGBILKJIFJLABOGKIEBBLILPM(item.Hkey, item.UninstallSubKey, item.Key, False, False)
                    If updateditem IsNot Nothing Then
                        item.Name = updateditem.Name
                        item.Publisher = updateditem.Publisher
                        item.Icon32 = updateditem.Icon32
                        item.Icon16 = updateditem.Icon16
                        item.InstallLocation = updateditem.InstallLocation
                        item.InstalledDate = updateditem.InstalledDate
                        item.UninstallCommand = updateditem.UninstallCommand
                        item.PathToIcon = updateditem.PathToIcon
                        item.PathToExe = updateditem.PathToExe
                        item.WebHelpLink = updateditem.WebHelpLink
                        item.WebInformationLink = updateditem.WebInformationLink
                        item.WebUpdatesLink = updateditem.WebUpdatesLink
                        item.Version = updateditem.Version
                        ' Each copied item is redrawn in the list right away. The collection is
                        ' saved only once, after the loop, and only if at least one lookup
                        ' succeeded.
                        ulist.UpdateObject(item)
                        anyUpdated = True
                    End If
                Next
                If anyUpdated Then
                    ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.LOBKBIDCICBODKIHHMLPCOLLOIHJDKHHGACJ()
                End If
            End If

            ' The action key is the name with "DialogForm" removed. For example,
            ' "DialogFormResetFileExclusions" becomes "ResetFileExclusions", which is lowercased
            ' to match a case below. The form must be of type
            ' LGODJGKEGGLNBIADECLGKLKINEHIKHMECEJJ; any other type throws InvalidCastException,
            ' which the Catch below handles.
            If shownForm.Name.StartsWith("DialogForm", StringComparison.OrdinalIgnoreCase) Then HMEMNCONLOALMNNDJMLBHLEHLELADLIMNLDO(DirectCast(shownForm, LGODJGKEGGLNBIADECLGKLKINEHIKHMECEJJ), shownForm.Name.Replace("DialogForm", String.Empty))
        Catch ex As Exception
            ' Exceptions from any branch go to this handler instead of reaching the caller.
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        Finally
            ' Runs on every path, including the early Returns inside the Try.
            barStatus.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Builds a Yes/No question whose Name carries the action. On close, the name routing leads
    ''' back to the matching reset case of the action switch.
    ''' </summary>
    Private Sub BNCPIHJLDGPIBEKCGPIJJJEJFJPDMLNJILNM(fileExclusions As Boolean)
        LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK(New LGODJGKEGGLNBIADECLGKLKINEHIKHMECEJJ(JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ.Question, If(fileExclusions, My.Resources.Resources.Would_you_like_to_reset_file_e, My.Resources.Resources.Would_you_like_to_reset_regist), BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.YesNo, True, Nothing) With {.Name = If(fileExclusions, "DialogFormResetFileExclusions", "DialogFormResetRegistryExclusions")}, False, 700)
    End Sub

    Private Sub HMEMNCONLOALMNNDJMLBHLEHLELADLIMNLDO(dialog As LGODJGKEGGLNBIADECLGKLKINEHIKHMECEJJ, action As String)
        Dim dr As DialogResult = dialog.DialogResult
        ' Only names listed here do anything; any other key falls through with no effect.
        Select Case action.ToLowerInvariant()
            Case "resetfileexclusions"
                OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD.DGMEOBANEOBNGBBDJNDLPNOKCACLMPIAKACO()
                ' The Boolean passed here matches the exclusion kind: True for file exclusions and
                ' False for registry exclusions.
                KECOIIMFBDEFBILBODMLKNHDEMNOAMMAEBBO(True)
            Case "resetregistryexclusions"
                OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD.ENBBDNEHGKEPMGLDBMIPBEPBLIEDCLICDHHL()
                KECOIIMFBDEFBILBODMLKNHDEMNOAMMAEBBO(False)
            Case "upgrade"
                ' This dialog is tested for OK, while the Yes/No prompts below are tested for Yes.
                ' OABLGMOGOFFPANDKNKCIKKLBNDLECHLIALBM runs whatever the result.
                If dr = DialogResult.OK Then HFJLHGOCDPIJNBIPMMPHKBBJFKDKHMCDLFKA.PBIIGIFFDCPLNMCNAMIDDLAOHNMIMNEKHEDL(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.JFMPPFIJFAKEIIMLELMIDFCGHJIJAIMMINIL())
                OABLGMOGOFFPANDKNKCIKKLBNDLECHLIALBM(False, True, Nothing)
            Case "changelocation"
                If dr = DialogResult.Yes Then
                    PDLCDANAHJNDJFIHIECKPNCFNJFDMGDKNPOL(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP())
                End If
            Case "deletefromlist"
                If dr = DialogResult.Yes Then GNPLGPBNBMHDBJPLIHCMIKHMEAKFBOCBDIDE(True)
            Case "deletestartupitems"
                If dr = DialogResult.Yes Then IPJBNGINAKEKGDNKFKFIFGEDKGOPBNGPPLFK()
            Case "deletefromuninstallhistory"
                If dr = DialogResult.Yes Then
                    ' Keeps only the selected objects that are UninstallHistoryEntry instances.
                    ' When none are selected, nothing is removed or saved.
                    Dim entries As List(Of UninstallHistoryEntry) = uhistorylist.SelectedObjects.OfType(Of UninstallHistoryEntry)().ToList()
                    If entries.Any Then
                        entries.ForEach(Sub(entry As UninstallHistoryEntry)
                                            ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.EBJCCGJJJIHDCHBAJNHEMLFFLCLIIMFDCNAA.AKNEPOIJGFJJDFCFFMBGKNGCNDGIDBDPJADB(entry.Id)
                                        End Sub)
                        ' Saves once after every entry has been removed by Id, then drops the same
                        ' entries from the list view.
                        ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.EBJCCGJJJIHDCHBAJNHEMLFFLCLIIMFDCNAA.Save()
                        uhistorylist.RemoveObjects(entries)
                        EPBMIDJFBNHNOGNCLGHIBANKOKIHFKMKENAM()
                    End If
                End If
            Case "windowsappsuninstall"
                ' Passes True as the second argument, where the other caller in this file passes
                ' False.
                If dr = DialogResult.Yes Then HEAMGKHCMLOJMKKKCGNAMIPOJJABLDPICHCK(dialog.EDNNANMKMBDNHFHOBPBBPICPECCLMHOIKMCG().ToList(), True, False)
        End Select
    End Sub

    Private Sub AKKDIEEAHDIPOADFKOHDIBANMFBDJIKOOLBI(sender As Object, e As EventArgs) Handles SlidePanel.IsOpenChanged
        ' While the panel is open, auto-expand, the update and about buttons and both lists are
        ' all turned off. Closing the panel turns them back on.
        topRibbon.AutoExpand = Not SlidePanel.IsOpen
        ' Passes True only when the panel is closed and at least one of the two flags is set.
        GHJAJACMDAENDNENOHOBFEHIJFILDLNKHOMG(Not SlidePanel.IsOpen AndAlso (MMBKELDDNFGMMJJCACOJBBIOKINCDDJNNMLO OrElse HIGGEGPKAEFNCPEIFKHOGMBEFAAHABLNEEDJ), False)
        buttonCheckUpdate.Enabled = Not SlidePanel.IsOpen
        buttonAbout.Enabled = Not SlidePanel.IsOpen
        ' The trial bar is enabled whenever the trial tab is selected, whether the panel is open
        ' or closed.
        If topRibbon.SelectedRibbonTabItem Is tabTrial Then trialBar.Enabled = True
        ulist.Enabled = Not SlidePanel.IsOpen
        startlist.Enabled = Not SlidePanel.IsOpen
        If Not SlidePanel.IsOpen Then
            ' Parks the closed panel just past the left edge. For example, a width of 400 puts it
            ' at x = -400, with its Y position unchanged.
            SlidePanel.Location = New Point(-1 * SlidePanel.Width, SlidePanel.Bounds.Y)
            NPFJFOJILHCOLKMFAMFCFAOAMGLHOJDLDAEK(False)
            ulist.Focus()
        Else
            ' Waits for the opening animation only when APBGCPALLDGLDCNCKLIAPOJOFPBALEHMHCHG
            ' returns True, and then calls NPFJFOJILHCOLKMFAMFCFAOAMGLHOJDLDAEK.
            If APBGCPALLDGLDCNCKLIAPOJOFPBALEHMHCHG() Then SlidePanel.WaitForCurrentAnimationFinish()
            NPFJFOJILHCOLKMFAMFCFAOAMGLHOJDLDAEK(True)
        End If
    End Sub

    ''' <summary>
    ''' Chooses the panel's open rectangle from three layouts. doubleheight spans from just below
    ''' the caption to the form's bottom. tripleheight is a full-width band centred on the list. The
    ''' default spans from the ribbon down to the bottom of the expandable panel or the list.
    ''' </summary>
    Private Sub HLILBOOHCBABNMFJMAIEGOPPBAKJPOJCMKOJ(Optional doubleheight As Boolean = False, Optional tripleheight As Boolean = False)
        If SlidePanel Is Nothing Then Return
        ' Measures against whichever list is showing, and prefers startlist when it is visible.
        Dim objlist As ObjectListView = If(startlist.Visible, startlist, ulist)
        ' For example, a caption height of 30 gives a top of 40 and a height of Height - 41.
        Dim ctop = topRibbon.CaptionHeight + 10
        Dim singleheight = New Rectangle(New Point(objlist.Bounds.X, ctop), New Size(objlist.Width, Height - ctop - 1))
        Dim ribbonheight = New Rectangle(New Point(objlist.Bounds.X, topRibbon.Bounds.Bottom), New Size(objlist.Width, (If(ExpandablePanel.Visible, ExpandablePanel.Bottom, objlist.Bottom)) - topRibbon.Bounds.Bottom))
        Dim xYfix = GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.IEIIKGOKNKIJDMPLGOEBOFFAHDJNFCGPMIPL(330)
        ' Centres the band on the list. For example, with list Y = 100, list height = 400 and
        ' xYfix = 330, the top is 100 + 200 - 165 = 135.
        Dim oot = New Rectangle(New Point(0, CInt(objlist.Bounds.Y + (objlist.Height / 2) - (xYfix / 2))), New Size(Width, xYfix))
        ' doubleheight takes precedence, so tripleheight matters only when doubleheight is False.
        Dim noot = If(doubleheight, singleheight, If(tripleheight, oot, ribbonheight))
        SlidePanel.OpenBounds = noot
        SlidePanel.Top = noot.Top
        SlidePanel.Size = noot.Size
        ' Tag records whether the double-height layout is in use.
        SlidePanel.Tag = doubleheight
        ' Lets pending window messages run before returning, including the layout and paint caused
        ' by the new size.
        Application.DoEvents()
    End Sub

    Private Sub NDJOHGEKPJAMCPICPJBJOICIJFAEBPMIHNCO(sender As Object, e As EventArgs)
        ' Centres both controls on the form. For example, a form width of 800 and a control width
        ' of 64 give x = 368. CInt rounds halves to the nearest even number.
        CircularProgress.Location = New Point(CInt((Width / 2) - (CircularProgress.Width / 2)), CInt((Height / 2) - (CircularProgress.Height / 2)))
        picAppLogo.Location = New Point(CInt((Width / 2) - (picAppLogo.Width / 2)), CInt((Height / 2) - (picAppLogo.Height / 2)))
        picAppLogo.BringToFront()
        If EOPMLCFJBHENEACFBKAEKAPBFGCFMHJGJCDK Then
            ' Chooses double height when the open panel hosts a
            ' BBCJKFAPLLKGPMINNFOEHEJACDAJAKFHEGJB control, and triple height when it hosts a Form
            ' for which CAACAAOHMKMPHBKMMFGNPECFAMGCGHAAPHHG returns True.
            HLILBOOHCBABNMFJMAIEGOPPBAKJPOJCMKOJ((SlidePanel.IsOpen AndAlso SlidePanel.Controls.OfType(Of BBCJKFAPLLKGPMINNFOEHEJACDAJAKFHEGJB)().Any), (SlidePanel.IsOpen AndAlso SlidePanel.Controls.OfType(Of Form)().Any(Function(e1) CAACAAOHMKMPHBKMMFGNPECFAMGCGHAAPHHG(e1))))
            If Not MMBKELDDNFGMMJJCACOJBBIOKINCDDJNNMLO AndAlso BGKCGKCNCOOHDIMANCDLJPBCFOFJGHBIHOMO.HasValue Then
                ' Days counts whole days and drops the remainder. A gap of 23 hours 59 minutes
                ' gives 0, so no call is made; a gap of 1 day 2 hours gives 1.
                If (Date.Now - BGKCGKCNCOOHDIMANCDLJPBCFOFJGHBIHOMO.Value).Days >= 1 Then
                    ' The flag is cleared before the call. Any exception from the call is handled
                    ' right here, so this handler still finishes.
                    HGAFDNJIHAFAOGJHOJCOMGLCBMJGFBJCDBIA = False
                    Try
                        OABLGMOGOFFPANDKNKCIKKLBNDLECHLIALBM(True, True, Nothing)
                    Catch ex As Exception
                        FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
                    End Try
                End If
            End If
        End If

    End Sub

End Class
End Namespace
