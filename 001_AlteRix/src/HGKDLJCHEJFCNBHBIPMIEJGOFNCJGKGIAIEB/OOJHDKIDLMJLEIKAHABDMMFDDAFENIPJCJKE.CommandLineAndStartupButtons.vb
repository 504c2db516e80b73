' Code-behind for the main form that handles command-line input, license loading, search clearing,
' ribbon tab changes, the startup-items tab and a keyed cache of search results. At startup
' CheckStartupArguments stores the process arguments and defers, through
' OABLGMOGOFFPANDKNKCIKKLBNDLECHLIALBM, a step that first checks whether an upgrade is required,
' then passes the arguments to DHAIJNNDBFEACIGPHMJODEDDECMLCBBMAGBL, and otherwise runs the
' post-init branch. That parser either loads a license file or selects an installed app in ulist
' through SelectAppByPath. Confirmations and errors go through
' LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK, always with False and 700.
Imports System.ComponentModel
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP
Imports HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Imports SmartyApp
Imports AlteRix

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Public Class OOJHDKIDLMJLEIKAHABDMMFDDAFENIPJCJKE
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

#Region "Variables"
    ''' <summary>
    ''' Holds the full process argument array set in CheckStartupArguments; element 0 is the
    ''' executable path, so later code skips it.
    ''' </summary>
    Private EECBOEDOINJMGKOGINDJNIEGOELAIDMPLBCI() As String
    ''' <summary>
    ''' Search results dictionary used to create tabs with results (filtering)
    ''' </summary>
    Private ReadOnly HONOCOMDLGIFCBDEOKNJFDHHHEKDAEMCGKGE As Dictionary(Of String, List(Of AlteRix.SmartyApp))
    ''' <summary>
    ''' Prefix for the expandable panel title that ClearSelection rebuilds as "{0}: {1}".
    ''' </summary>
    Private NCNJHPHDHOHONMFJPJBDMCMKPFEKLGPMELPE As String
    ''' <summary>
    ''' Text that ClearSelection restores to lblCommand when nothing is selected.
    ''' </summary>
    Private KJOLHJDADPDLBJHDDLIPMFIMKBGBIJIOKFGI As String
    ''' <summary>
    ''' Worker created on the first ShowUpgradeDialog call and kept; later calls neither create nor
    ''' run it again.
    ''' </summary>
    Private PMFBCDENFBAKDBOFIJFKMPENEKCFIKMJOFIK As BackgroundWorker

    ''' <summary>
    ''' App is inited
    ''' </summary>
    Private HIJLKPBLHLMPCCOBMKBHCCCEGALHNLLMKOAA As Boolean
#End Region

    ''' <summary>
    ''' Parses args, returns true if some actions where made.
    ''' </summary>
    ''' <param name="args">Arguments array.</param>
    Public Function DHAIJNNDBFEACIGPHMJODEDDECMLCBBMAGBL(ByVal args() As String) As Boolean
        ' With one argument this value is used as it stands; the join below replaces it when there
        ' are more.
        Dim argument As String = If(args IsNot Nothing AndAlso args.Length > 0, args(0), String.Empty)

        If args IsNot Nothing AndAlso args.Length > 1 Then
            ' With two or more arguments the first one is dropped and the rest are joined with
            ' single spaces, so {"a", "b", "c"} gives "b c". A single argument is used as it is.
            ' The app lookup below takes all of them joined.
            argument = args.Skip(1).Aggregate(Function(x, y) x & " " & y)
        End If

        ' Only a non-empty argument counts; null, empty or single-empty-string input leads to the
        ' False return below.
        Dim isPath As Boolean = Not String.IsNullOrEmpty(argument)

        If Not isPath Then
            Return False
        End If

        ' The extension test ignores case, so "KEY.SMLICENSE" is also treated as a license file.
        If isPath AndAlso argument.EndsWith(".smlicense", System.StringComparison.InvariantCultureIgnoreCase) Then
            ' The file is loaded here, but its follow-up runs only when the deferred action below
            ' is invoked by OABLGMOGOFFPANDKNKCIKKLBNDLECHLIALBM.
            SmartyIo.LoadLicense(argument, False)

            ' The upgrade check comes first, so CCFCGEDMJMBNDFFPNJEFELHBDPPAKKAIBBIJ runs only
            ' when no upgrade is needed and the MMBKELDDNFGMMJJCACOJBBIOKINCDDJNNMLO flag is set.
            Dim action = New Action(Sub()
                                        If SmartyIo.IsUpgradeRequired Then
                                            ShowUpgradeDialog()
                                        ElseIf MMBKELDDNFGMMJJCACOJBBIOKINCDDJNNMLO Then
                                            CCFCGEDMJMBNDFFPNJEFELHBDPPAKKAIBBIJ()
                                        End If
                                    End Sub)

            OABLGMOGOFFPANDKNKCIKKLBNDLECHLIALBM(False, True, action)
        ElseIf MMBKELDDNFGMMJJCACOJBBIOKINCDDJNNMLO OrElse HIGGEGPKAEFNCPEIFKHOGMBEFAAHABLNEEDJ Then
            ' Unlike argument, this joins every element including the first, so {"a", "b"} looks
            ' up "a b", not "b".
            SelectAppByPath(String.Join(" ", args))
        End If

        ' True whenever the argument was non-empty, even when neither branch above acted.
        Return True
    End Function
    ''' <summary>
    ''' Check if some specified parameters are given for app, on app start up.
    ''' </summary>
    Private Sub CheckStartupArguments()
        Try
            ' Stored in the field so the deferred action below reads the same array when it
            ' eventually runs.
            Me.EECBOEDOINJMGKOGINDJNIEGOELAIDMPLBCI = Environment.GetCommandLineArgs
            Dim action = New Action(Sub()
                                        If SmartyIo.IsUpgradeRequired Then
                                            Me.ShowUpgradeDialog()
                                        ElseIf Me.EECBOEDOINJMGKOGINDJNIEGOELAIDMPLBCI IsNot Nothing AndAlso Me.EECBOEDOINJMGKOGINDJNIEGOELAIDMPLBCI.Length > 1 Then
                                            ' Skip(1) drops the executable path, so a launch with
                                            ' one extra argument passes a one-element array to the
                                            ' parser.
                                            Me.DHAIJNNDBFEACIGPHMJODEDDECMLCBBMAGBL(Me.EECBOEDOINJMGKOGINDJNIEGOELAIDMPLBCI.Skip(1).ToArray)
                                        ElseIf Me.HIJLKPBLHLMPCCOBMKBHCCCEGALHNLLMKOAA Then
                                            If Me.MMBKELDDNFGMMJJCACOJBBIOKINCDDJNNMLO OrElse Me.HIGGEGPKAEFNCPEIFKHOGMBEFAAHABLNEEDJ Then PIJLOBDFKALEBLBJBIJNPIOKNMJLPCABLIOP(True)
                                        End If
                                    End Sub)
            ' Unlike the parser's license path, this passes True as the first argument to the
            ' deferred runner.
            OABLGMOGOFFPANDKNKCIKKLBNDLECHLIALBM(True, True, action)
            Me.Focus()
        Catch ex As Exception
            ex.Handle
        End Try
    End Sub

    Private Sub SelectAppByPath(ByVal appPath As String)
        Dim app As AlteRix.SmartyApp
        ' The check is case-sensitive, so ".LNK" is not resolved by the helper below.
        If appPath.EndsWith(".lnk") Then
            appPath = NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.HADGLJNCMAEFPOCCHBCLDMJCLEMNFGDFPDJC(appPath, "")
        End If
        appPath = NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.CPNLDNKBAKEJHNHEKCAPPBKAFIJNJAMHPNOG(appPath, False)
        ' Paths of three characters or fewer are never looked up; otherwise the first app whose
        ' Location or Command equals the path exactly is chosen.
        app = If(Not String.IsNullOrEmpty(appPath) AndAlso appPath.Length > 3, ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB().FirstOrDefault(Function(z) z.Location = appPath OrElse z.Command = appPath), Nothing)
        If app Is Nothing Then
            ' An unmatched path shows an error dialog and leaves the list selection unchanged.
            Me.LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK(New HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.LGODJGKEGGLNBIADECLGKLKINEHIKHMECEJJ(HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ.Error, My.Resources.Unfortunately_Smarty_Uninstall, HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.Close, True, Nothing) With {.Name = "DialogFormError"}, False, 700)
            Exit Sub
        End If
        ' The row is scrolled into view before the one-item list is passed on for display.
        Me.ulist.EnsureModelVisible(app)
        Me.BALOBGGAEDKIIFGMLJBPCBMENACPHFDBDJCF(New List(Of AlteRix.SmartyApp) From {app})
    End Sub

    ''' <summary>
    ''' Clear search
    ''' </summary>
    Private Sub ClearSearch()
        ' Nothing is reset or focused when both the search text is empty and the size switch is
        ' already off.
        If Not String.IsNullOrEmpty(cmbSearch.Text) OrElse switchSize.Value Then
            cmbSearch.Text = String.Empty
            ' The switch goes off before the size text is cleared, so if clearing raises
            ' TextTabSearchSize_ValueChanged it exits at its first check.
            switchSize.Value = False
            textTabSearchSize.Text = String.Empty
            ulist.Focus()
        End If
    End Sub

    Private Sub ButtonClearSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonClearSearch.Click
        ClearSearch()
    End Sub

#Region "ulist Group Expand/Collapse events"

    Private Sub Ulist_GroupExpandingCollapsing(ByVal sender As Object, ByVal e As GroupExpandingCollapsingEventArgs) Handles ulist.GroupExpandingCollapsing
        ' Groups are resolved from the list group's key text; a key with no matching SmartyGroup
        ' is ignored on the next line.
        Dim group As SmartyGroup = EBKGLOGBJDFKPEADMKAFFIIPEFIBCADOAJIO.HJEJHEEDBCFPNNALICFKGKNEGNLFJMPACLBD(e.Group.Key.ToString())
        If group Is Nothing Then Return
        ' The stored flag is the opposite of the event's direction and is then saved under
        ' "CollapsedGroups" with the group id, keeping the state across sessions.
        group.IsColapsed = Not e.IsExpanding
        'Save settings
        HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.LCNNLGEFEBGDMMPLOLKFMANGEDKLJMACJJGP("CollapsedGroups", group.Id, group.IsColapsed)
    End Sub


#End Region

#Region "Buttons events"

    ''' <summary>
    ''' Load license file
    ''' </summary>
    Private Sub ButtonIhaveLicense_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonIhaveLicense.Click
        Try
            Dim openFD As New OpenFileDialog
            ' The filter offers both *.smlicense and *.license under one caption.
            openFD.Filter = My.Resources.Licensed_to & " (*.*)|*.smlicense;*.license"
            If openFD.ShowDialog(Me) = DialogResult.OK Then
                ' Here LoadLicense gets True, unlike the command-line path, and its result picks
                ' between the deferred follow-up and a re-init.
                If SmartyIo.LoadLicense(openFD.FileName, True) Then
                    Dim action = New Action(Sub() CCFCGEDMJMBNDFFPNJEFELHBDPPAKKAIBBIJ())
                    OABLGMOGOFFPANDKNKCIKKLBNDLECHLIALBM(False, True, action)
                Else
                    ' On a failed load the upgrade dialog is shown if needed, and SmartyIo.Init
                    ' runs in either case.
                    If SmartyIo.IsUpgradeRequired Then Me.ShowUpgradeDialog()
                    SmartyIo.Init()
                End If
            End If
        Catch ex As Exception
            ex.Handle()
        End Try
    End Sub
    ''' <summary>
    ''' Show license upgrade dialog
    ''' </summary>
    Private Sub ShowUpgradeDialog()
        If Me.PMFBCDENFBAKDBOFIJFKMPENEKCFIKMJOFIK Is Nothing Then
            Me.PMFBCDENFBAKDBOFIJFKMPENEKCFIKMJOFIK = New BackgroundWorker
            AddHandler Me.PMFBCDENFBAKDBOFIJFKMPENEKCFIKMJOFIK.DoWork, Sub(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
                                                                           ' Runs on the worker thread; an empty path from the
                                                                           ' helper skips the hand-off to the settings helper.
                                                                           Dim path As String = PAGFDPFFHHIOPOBENHCPNLCFCFHMMGGGEDGM.DCLEKHIDALIPJHDMOBALJKKAMPHEBALDLPCF()
                                                                           If String.IsNullOrEmpty(path) Then Exit Sub
                                                                           HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.FCMNPGCABNDFBMLBAHJMLLBJEBLCMINNABDO(path)
                                                                       End Sub
            Me.PMFBCDENFBAKDBOFIJFKMPENEKCFIKMJOFIK.RunWorkerAsync()
        End If
        ' The OK button caption is inserted into the expired-license resource text, and that text
        ' becomes the dialog message.
        Dim msgString As String = String.Format(String.Format(My.Resources.Your_license_has_expired_You_c, My.Resources.OK))
        Me.LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK(New HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.LGODJGKEGGLNBIADECLGKLKINEHIKHMECEJJ(HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ.Upgrade, msgString, HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.OK, True, Nothing) With {.Name = "DialogFormUpgrade"}, False, 700)
    End Sub


    Private Sub ButtonOrderOnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOrderOnline.Click
        Try
            ' The order link comes from the "sOrderLink" preference and overrides the default page
            ' when it is set.
            Dim price = HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.HLODONCCGMCFJDHIBIHNEKOAENPPGPEMEOMK(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.PPGDLFOOADMDPHOKINCIPLPGFGDHPHMEOGOI.SPreferences, "sOrderLink")
            ' A Polish UI culture with an evaluation period of exactly 60 days always gets the
            ' Polish order page, whatever the preference holds.
            If MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.PMOHDJAANPBHEPMDJJLGIJPNMBDENHBJELGC().TwoLetterISOLanguageName.ToUpperInvariant().Equals("PL") AndAlso SmartyIo.GetEvaulationTotalDays() = 60 Then
                HFJLHGOCDPIJNBIPMMPHKBBJFKDKHMCDLFKA.PBIIGIFFDCPLNMCNAMIDDLAOHNMIMNEKHEDL("https://shop.vendor.example/order-pl.html")
            Else
                ' Nothing and an empty string both fall back to the default order page.
                If price = Nothing Or price = "" Then
                    HFJLHGOCDPIJNBIPMMPHKBBJFKDKHMCDLFKA.PBIIGIFFDCPLNMCNAMIDDLAOHNMIMNEKHEDL("http://www.vendor.example/order.html")
                Else
                    HFJLHGOCDPIJNBIPMMPHKBBJFKDKHMCDLFKA.PBIIGIFFDCPLNMCNAMIDDLAOHNMIMNEKHEDL(price)
                End If
            End If
        Catch ex As Exception
            ex.Handle()
        End Try
    End Sub

#End Region

#Region "Tabs change events"

    Private Sub SwitchSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles switchSize.ValueChanged
        Try
            'Search by size
            Me.buttonLessOrMore.Visible = Me.switchSize.Value
            ' The size box, its unit label and the less/more button all follow the switch.
            Me.textTabSearchSize.Visible = Me.switchSize.Value
            Me.labelSearchMB.Visible = Me.switchSize.Value
            Me.HBJNNLEJMPHHPNJCNNGHENOPEGJINMFJNPCO()
            itemPanelSearch.Refresh()
            ' Focus goes to the size box when size search is on, and back to the text search box
            ' when it is off.
            If Me.textTabSearchSize.Visible Then
                Me.textTabSearchSize.Focus()
            Else
                Me.cmbSearch.Focus()
            End If
        Catch ex As Exception
            ex.Handle()
        End Try
    End Sub

    Private Sub TopRibbon_SelectedRibbonTabChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles topRibbon.SelectedRibbonTabChanged
        ' Tab changes are ignored until the EOPMLCFJBHENEACFBKAEKAPBFGCFMHJGJCDK flag is set.
        If Not Me.EOPMLCFJBHENEACFBKAEKAPBFGCFMHJGJCDK Then Exit Sub
        ' Leaving the startup or uninstall-history tab while its list is still shown switches
        ' superTab back to the EAFFCOLGPHAHCMLLDEPNFNCFPNGIHJDOJJNL tab.
        If ((topRibbon.SelectedRibbonTabItem IsNot tabStartup AndAlso startlist.Visible) OrElse (topRibbon.SelectedRibbonTabItem IsNot tabUninstallHistory AndAlso uhistorylist.Visible)) Then
            superTab.SelectedTab = Me.EAFFCOLGPHAHCMLLDEPNFNCFPNGIHJDOJJNL
        End If
        ' The restore button state is recomputed each time the tools tab is opened rather than
        ' kept current.
        If topRibbon.SelectedRibbonTabItem Is tabTools Then
            Me.UpdateRestoreRegButton()
        End If
    End Sub

    ''' <summary>
    ''' The button is enabled from the helper's result for the value read by the settings helper.
    ''' </summary>
    Private Sub UpdateRestoreRegButton()
        'Ribbon
        buttonRestoreRegOnRibbon.Enabled = NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.DJKHFOHLGJBNANHNLIAJKJGJLJKGCJHLIHPC())
    End Sub

#End Region

#Region "Startup tab events"
    ''' <summary>
    ''' Enable/disable  buttons of startup tab related of selected items
    ''' </summary>
    Private Sub Startlist_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles startlist.SelectionChanged
        ' The add button is left out, so adding stays possible with no selection.
        Dim haveAny As Boolean = startlist.SelectedObject IsNot Nothing
        buttonStartEdit.Enabled = haveAny
        buttonStartApp.Enabled = haveAny
        buttonStartSearchOnline.Enabled = haveAny
        buttonStartDelete.Enabled = haveAny
    End Sub
    ''' <summary>
    ''' Refresh
    ''' </summary>
    Private Sub ButtonStartRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonStartRefresh.Click
        Me.GOHGBCJJDOCJNFMEIPNBEOIPDBOGLCNHAFEE()
        ' Called after the refresh because reloading can drop the selection, and the buttons must
        ' follow.
        Me.Startlist_SelectionChanged(Me.startlist, New EventArgs)
    End Sub

    Private Sub DeleteSelectedStartupItems()
        ' The selection is copied with ToList before items are deleted, and only StartupItem
        ' objects are touched.
        For Each item In startlist.SelectedObjects.OfType(Of StartupManager.StartupItem).ToList
            item.Delete()
        Next
        ' Deleted items are then removed from the view so it matches without a full refresh.
        startlist.RemoveObjects(startlist.SelectedObjects)
    End Sub

    Private Sub ButtonStartDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonStartDelete.Click
        ' Only a Yes/No confirmation is opened here; no item is deleted in this handler.
        Me.LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK(New HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.LGODJGKEGGLNBIADECLGKLKINEHIKHMECEJJ(HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ.DeleteStatup, My.Resources.Would_you_like_to_delete_this_ & Environment.NewLine & My.Resources.Note_This_action_will_not_remo, HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.YesNo, True, Nothing) With {.Name = "DialogFormDeleteStartupItems"}, False, 700)
    End Sub

    Private Sub ButtonStartAddEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonStartAdd.Click, buttonStartEdit.Click
        ' Edit passes the selected item, while Add passes Nothing so the same dialog starts empty.
        Dim item As StartupManager.StartupItem = If(CType(sender, ButtonItem) Is buttonStartEdit, TryCast(startlist.SelectedObject, StartupManager.StartupItem), Nothing)
        Me.LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK(New FDOMJNJGGFIGKIMMFMKFICHEKAJIIHKLLNDP.MDOLJKBILICMAGBBJONLKDEJGHFJDKPDJFGI(item), False, 700)
    End Sub

    Private Sub ButtonStartApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonStartApp.Click
        Dim item = TryCast(startlist.SelectedObject, StartupManager.StartupItem)
        ' A selection that is not a StartupItem is silently ignored.
        If item IsNot Nothing Then item.Run()
    End Sub

#End Region

    ''' <summary>
    ''' Only digits
    ''' </summary>
    Private Sub OnlyDigits_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Control characters such as Backspace still pass, so editing works while letters and
        ' punctuation are blocked.
        If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then e.Handled = True
    End Sub

    Private Sub TextTabSearchSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles textTabSearchSize.ValueChanged
        Try
            ' Changes made while size search is off do nothing.
            If Not Me.switchSize.Value Then Exit Sub
            ' Stopping and then starting again restarts the returned object from the latest edit,
            ' so each keystroke restarts it instead of letting an earlier start run on.
            Me.MHPIFLJPMGKFAHFMACNKPOLNPOHEKFBPJNGB().Stop()
            Me.MHPIFLJPMGKFAHFMACNKPOLNPOHEKFBPJNGB().Start()
        Catch ex As Exception
            ex.Handle()
        End Try
    End Sub

    Private Sub ClearSelection()
        buttonRepair.Visible = False
        buttonChange.Visible = False
        ulist.DeselectAll()
        ' Setting SelectedObject to Nothing after DeselectAll makes sure no single selected model
        ' is left behind.
        ulist.SelectedObject = Nothing
        Me.lblCommand.Text = Me.KJOLHJDADPDLBJHDDLIPMFIMKBGBIJIOKFGI
        Me.txtCommand.Text = String.Empty
        txtCommand.Enabled = False
        Me.lblWebLink.Text = String.Empty
        Me.labelAppName.Text = String.Empty
        Me.lblWebLink.Hide()
        Me.textComments.Hide()
        itemPanelSelectedApps.Hide()
        ' The title is the stored prefix and the helper's value, for example "Apps: 42".
        Me.ExpandablePanel.TitleText = String.Format("{0}: {1}", Me.NCNJHPHDHOHONMFJPJBDMCMKPFEKLGPMELPE, AEEFCMMHHJHIKEFIICCAFDPCNCOACAONLGIC.PLLAHBILKCGGCPFFDOJMKAHAKKMFAKHFKPFJ())
        ' Image 0 of imgBig serves as the default logo when nothing is selected.
        picLogo.Image = imgBig.Images(0)
    End Sub

#Region "Appn search dictionary"

    Private Sub SetSearchResults(ByVal key As String, ByVal apps As List(Of AlteRix.SmartyApp))
        Try
            ' Empty or null keys are never stored.
            If String.IsNullOrEmpty(key) Then Exit Sub
            ' SingleOrDefault returns a default pair with a Nothing key when absent, so an empty
            ' key means "not found" and the entry is added instead.
            If Not String.IsNullOrEmpty(Me.HONOCOMDLGIFCBDEOKNJFDHHHEKDAEMCGKGE.SingleOrDefault(Function(k) k.Key = key).Key) Then
                Me.HONOCOMDLGIFCBDEOKNJFDHHHEKDAEMCGKGE.Item(key) = apps
            Else
                Me.HONOCOMDLGIFCBDEOKNJFDHHHEKDAEMCGKGE.Add(key, apps)
            End If
        Catch ex As Exception
            ex.Handle()
        End Try
    End Sub

    Private Function GetSearchResults(ByVal key As String) As List(Of AlteRix.SmartyApp)
        Try
            ' The same default-pair test as in SetSearchResults separates a stored key from a
            ' missing one.
            Dim v = Me.HONOCOMDLGIFCBDEOKNJFDHHHEKDAEMCGKGE.SingleOrDefault(Function(b) b.Key = key)
            If Not String.IsNullOrEmpty(v.Key) Then Return v.Value
        Catch ex As Exception
            ex.Handle()
        End Try
        ' Unknown keys and lookup errors both give a new empty list, never Nothing.
        Return New List(Of AlteRix.SmartyApp)
    End Function

#End Region

End Class
End Namespace
