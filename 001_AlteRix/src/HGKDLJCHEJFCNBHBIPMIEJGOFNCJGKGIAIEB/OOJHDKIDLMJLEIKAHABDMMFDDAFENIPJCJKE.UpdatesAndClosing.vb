' Handles language switching, update checks and window shutdown for the main form. A language
' change sets the new UI culture on the thread first, so that every later My.Resources lookup
' returns text in that language; it then re-labels group tabs, group buttons and history-list
' columns, and rebuilds the ribbon parts. An update check is started on a background worker whose
' argument marks the check as silent. The handler taking DoWorkEventArgs fetches the result and
' records that flag, and the completion handler picks an error toast, an update window or a marked
' version button. Closing first shuts any open slide-panel content, then cancels the other worker,
' saves pending comments and persists list layouts.
Imports System.Globalization
Imports System.Threading
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports AlteRix

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
    Partial Public Class OOJHDKIDLMJLEIKAHABDMMFDDAFENIPJCJKE
        Inherits DevComponents.DotNetBar.Metro.MetroAppForm

        ''' <summary>
        ''' Stored as the Tag of the timer that the timer handler below stops.
        ''' </summary>
        Private EFOJMAKHIFHDGEFGCDIAICFAANJCDLHOALGJ As SmartyApp
        ''' <summary>
        ''' Double-click action code: 1 after the force button is chosen, 0 after the uninstall
        ''' button.
        ''' </summary>
        Private CDCEIPBKOEEIJOCMLNCLNPFGJKGNOGLLLHCH As Short
        ''' <summary>
        ''' Worker that the closing handler cancels if it is still busy.
        ''' </summary>
        Private NMOJJHAJJJBNONMFJIIHJCBDJHICNJPAGANG As System.ComponentModel.BackgroundWorker
        ''' <summary>
        ''' Update-check worker, started only when it is not already busy.
        ''' </summary>
        Private ILPOCHFJLJHDNIFNFFDBBLDMFPMBDDNLMLBK As System.ComponentModel.BackgroundWorker
        ''' <summary>
        ''' Copied from the worker argument. When True, a failed check shows no toast and a found
        ''' update marks the version button instead of opening the update window.
        ''' </summary>
        Private MNKJBIFFOFOCMJHFINELFPMCEIOLBACDBKFN As Boolean
        ''' <summary>
        ''' Comments are saved on close only while this is True and the lookup in the save routine
        ''' returns an object.
        ''' </summary>
        Private MPMHJJFHOKCAELIKPDGDFEHBLJMNHJEAGPON As Boolean
        ''' <summary>
        ''' When True, closing also persists the layout of the history list, not only the main list.
        ''' </summary>
        Private BGELJKIBMBDKPOPIECIMPKACMAIBGCFAGKCJ As Boolean
        ''' <summary>
        ''' Supplies the sort column and order applied to the main list on close when the "recent"
        ''' tab is selected.
        ''' </summary>
        Private HFCHDEKEMLGJLLLKLJCPMDOGIEOCELFCCNNL As GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.LGBKMBANDNNBFGGNNFCHHIGOPFEBCHCCMEEI

        ''' <summary>
        ''' Both double-click buttons share this handler, and the sender's Name picks the code. The
        ''' force button gives 1 and any other sender gives 0; the code is written to settings under
        ''' "DoubleClickAction" and kept in the field.
        ''' </summary>
        Private Sub IACJFADGDBIPNNJKEIDCELIPONBOACNJICNF(a As Object, b As EventArgs) Handles buttonDblClickForce.Click, buttonDblClickUninstall.Click
            Try
                Dim doubleClickAction As ButtonItem = DirectCast(a, ButtonItem)
                Dim action As Short = 0
                If doubleClickAction.Name = buttonDblClickForce.Name Then action = 1
                HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.LCNNLGEFEBGDMMPLOLKFMANGEDKLJMACJJGP(HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.PPGDLFOOADMDPHOKINCIPLPGFGDHPHMEOGOI.DoubleClickAction, "DoubleClickAction", action)
                CDCEIPBKOEEIJOCMLNCLNPFGJKGNOGLLLHCH = action
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Does nothing unless the form flag tested first is True. It also does nothing when the
        ''' selected culture equals the one already returned as current, so reselecting the same
        ''' language causes no rebuild.
        ''' </summary>
        Private Sub EPAKMEDEADHLDMOOKNFICKNDCAIGNLHPNHNA(a As Object, b As EventArgs) Handles comboLanguage.SelectedIndexChanged
            Try
                If EOPMLCFJBHENEACFBKAEKAPBFGCFMHJGJCDK Then
                    ' The selected item's Tag must hold a culture name. An unknown name makes
                    ' GetCultureInfo throw, which lands in the Catch below.
                    Dim newLang As CultureInfo = CultureInfo.GetCultureInfo(DirectCast(comboLanguage.SelectedItem, ComboBoxItem).Tag.ToString)
                    If Not newLang.Equals(MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.PMOHDJAANPBHEPMDJJLGIJPNMBDENHBJELGC()) Then
                        ' Set before any relabelling so that My.Resources calls in the following
                        ' steps resolve in the new language.
                        Thread.CurrentThread.CurrentUICulture = newLang
                        AEEFCMMHHJHIKEFIICCAFDPCNCOACAONLGIC.PNDCHELIAIGBDKHLPJLHIJGDLFDPIHHJOIOF(newLang)
                        MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.KKLAHPFBIMNNICDJPACBMAIDKMOMIIAPFCGK(True)
                        MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.KHEOIJKIGAFJNCMJLONDPMJBNHEKOONBDGOD(newLang)
                        PBOFPKPDENFOLCMECDFOFECNGLCENKCNFBOJ()
                        startlist.AllColumns.Clear()
                        ' For each group, the lookup by Id supplies a localized title and name.
                        ' Tabs, group buttons and move-to-group buttons are matched by Name, so
                        ' they must be found under the new name. SingleOrDefault throws if two
                        ' items share that name.
                        For Each group As SmartyGroup In EBKGLOGBJDFKPEADMKAFFIIPEFIBCADOAJIO.Groups
                            Dim groupInfo As PIPEACFHIMGMOBLIPHIKAHHJOIKECFLEDCMC = EBKGLOGBJDFKPEADMKAFFIIPEFIBCADOAJIO.DBPOPCOOBKINMBFBPJCIOPKJAKFJBMBLMNDB(group.Id)
                            ' A group whose lookup returns a null or empty name keeps all its
                            ' current labels.
                            If Not String.IsNullOrEmpty(groupInfo.Name) Then
                                group.Title = groupInfo.HADIONHODKLIEBOHPNNDIMNDFKDHKLIBCPBD()
                                group.Name = groupInfo.Name
                                Dim groupTab = superTab.Tabs.OfType(Of SuperTabItem).SingleOrDefault(Function(t) t.Name = group.Name)
                                If groupTab IsNot Nothing Then
                                    groupTab.Text = group.Name
                                End If
                                Dim btnGroup = btnGroups.SubItems.OfType(Of ButtonItem).SingleOrDefault(Function(t) t.Name = group.Name)
                                If btnGroup IsNot Nothing Then
                                    btnGroup.Text = group.Name
                                End If
                                Dim btnMovegroup = btnCMoveToGroup.SubItems.OfType(Of ButtonItem).SingleOrDefault(Function(t) t.Name = group.Name)
                                If btnMovegroup IsNot Nothing Then
                                    btnMovegroup.Text = group.Name
                                End If
                            End If
                        Next

                        KGACJHHPJNHPFMKGEFHONHAFFLNEGCPODCCN()
                        HAPIBJBDMAMHCHCOCOCCCDKCDAAHECCLINAF()
                        OABLGMOGOFFPANDKNKCIKKLBNDLECHLIALBM(False, False, Nothing)
                        DOBEKBCEEIIHOMIPFJPIBHCHDEHMMLFMFIEE()
                        NLDPFCPKFDPKENCEJFMKNEANNIICCGEHMHCE(True)
                        ribbonPromo.Visible = False
                        ribbonSettings.PerformLayout()
                        ribbonGeneral.PerformLayout()
                        topRibbon.Refresh()
                    End If
                End If
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            Finally
                ' Restores the default cursor on every path, including a skipped change or an
                ' exception.
                System.Windows.Forms.Cursor.Current = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Re-labels history-list columns from resources after a culture change. Each column is
        ''' found by AspectName, ignoring case, and a column that is absent is simply skipped. Two
        ''' columns with the same AspectName make SingleOrDefault throw, which the Catch handles.
        ''' </summary>
        Private Sub PBOFPKPDENFOLCMECDFOFECNGLCENKCNFBOJ()
            Try
                Dim nameColumn As OLVColumn = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("Name", StringComparison.InvariantCultureIgnoreCase))
                If nameColumn IsNot Nothing Then
                    nameColumn.Text = My.Resources.Name
                End If
                Dim uninstallDateColumn As OLVColumn = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("UninstallDate", StringComparison.InvariantCultureIgnoreCase))
                If uninstallDateColumn IsNot Nothing Then
                    uninstallDateColumn.Text = My.Resources.UninstallDate
                End If
                Dim publisherColumn As OLVColumn = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("Publisher", StringComparison.InvariantCultureIgnoreCase))
                If publisherColumn IsNot Nothing Then
                    publisherColumn.Text = My.Resources.Publisher
                End If
                Dim webSiteColumn As OLVColumn = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("WebInformationLink", StringComparison.InvariantCultureIgnoreCase))
                If webSiteColumn IsNot Nothing Then
                    webSiteColumn.Text = My.Resources.Web_site
                End If
                Dim versionColumn As OLVColumn = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("Version", StringComparison.InvariantCultureIgnoreCase))
                If versionColumn IsNot Nothing Then
                    versionColumn.Text = My.Resources.Version
                End If
                Dim installedColumn As OLVColumn = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("InstalledDate", StringComparison.InvariantCultureIgnoreCase))
                If installedColumn IsNot Nothing Then
                    installedColumn.Text = My.Resources.Installed
                End If
                Dim locationColumn As OLVColumn = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("InstallLocation", StringComparison.InvariantCultureIgnoreCase))
                If locationColumn IsNot Nothing Then
                    locationColumn.Text = My.Resources.Install_Location
                End If
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Starts an update check only when the worker is idle, so repeated clicks cannot queue a
        ''' second run. Both version buttons stay disabled until the completion handler re-enables
        ''' them. The value of checkFirst travels to the worker as its argument.
        ''' </summary>
        Private Sub PIJLOBDFKALEBLBJBIJNPIOKNMJLPCABLIOP(Optional ByVal checkFirst As Boolean = False)
            If ILPOCHFJLJHDNIFNFFDBBLDMFPMBDDNLMLBK Is Nothing OrElse Not ILPOCHFJLJHDNIFNFFDBBLDMFPMBDDNLMLBK.IsBusy Then
                buttonVersion.Enabled = False
                buttonCheckUpdate.Enabled = False
                ILPOCHFJLJHDNIFNFFDBBLDMFPMBDDNLMLBK.RunWorkerAsync(checkFirst)
            End If
        End Sub

        ''' <summary>
        ''' Runs on the worker thread. The fetched update info becomes b.Result, and the boolean
        ''' argument is stored for the completion handler to read.
        ''' </summary>
        Private Sub DBLMAHGAKLHMLFNGNBFDLOBAGKELBPKIAEGG(ByVal a As Object, ByVal b As System.ComponentModel.DoWorkEventArgs)
            Dim result As KHCIELGOHJFMCBGPIKGNKGPBNONHHHJIIHKN = ADFHHKLMNGNLABFFLGHDKENNNBMOILPBLPMM.GMMBAHDIFCNHCLOALNOFNIECHKDFBKIAIOKC.PIJLOBDFKALEBLBJBIJNPIOKNMJLPCABLIOP()
            b.Result = result
            ' Completion runs only after this method returns, so the completion handler always
            ' sees the flag from the same run.
            MNKJBIFFOFOCMJHFINELFPMCEIOLBACDBKFN = CBool(b.Argument)
        End Sub

        ''' <summary>
        ''' Restores the stored UI culture so the toast and button texts built from resources use
        ''' the chosen language.
        ''' </summary>
        Private Sub PNBPKBFOFLPHBCBODGIALLHAHDJLAMDKKDFC(ByVal a As Object, ByVal b As System.ComponentModel.RunWorkerCompletedEventArgs)
            Try
                Thread.CurrentThread.CurrentUICulture = MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.PMOHDJAANPBHEPMDJJLGIJPNMBDENHBJELGC()
                Dim updateEnabled As Action =
                        Sub()
                            buttonVersion.Enabled = True
                            buttonCheckUpdate.Enabled = True
                        End Sub
                ' A run counts as an error when the worker threw, returned Nothing, or the
                ' result's own check returns False. For example, a non-Nothing result whose check
                ' fails still takes the error branch.
                Dim isError As Boolean = b.Error IsNot Nothing OrElse b.Result Is Nothing
                Dim updateInfo As KHCIELGOHJFMCBGPIKGNKGPBNONHHHJIIHKN = Nothing
                If Not isError Then
                    updateInfo = DirectCast(b.Result, KHCIELGOHJFMCBGPIKGNKGPBNONHHHJIIHKN)
                    isError = Not updateInfo.ALOFAJLHCMADKMPBKDJGNKEBDKAKBKKDPNNB()
                End If

                If isError Then
                    ' A silent check that fails shows nothing, but the buttons are still
                    ' re-enabled.
                    If Not MNKJBIFFOFOCMJHFINELFPMCEIOLBACDBKFN Then
                        HHPFDFOCCEIOPENCHOIAJKGPMFFFAJBNODCK.NLCICAODJICPFDHHNJDCBOILECBOKLLMEJJL(ulist, My.Resources.No_updates_available_Please_ch, eToastPosition.MiddleCenter, eToastGlowColor.None, Nothing, 3000)
                    End If
                    updateEnabled()
                Else
                    ' For example, with the silent flag False and the slide panel closed, the
                    ' update window opens in the slide panel. If either condition fails, the
                    ' buttons are relabelled instead; that branch also re-enables the buttons,
                    ' while the window branch leaves that to the window.
                    If Not MNKJBIFFOFOCMJHFINELFPMCEIOLBACDBKFN AndAlso Not SlidePanel.IsOpen Then
                        Dim updateWindow As FGLOPHAEDGFHMHGICIOGPHGGJMJPBGGNCDJM = New FGLOPHAEDGFHMHGICIOGPHGGJMJPBGGNCDJM(updateInfo)
                        LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK(updateWindow, False, 700)
                    Else
                        Dim toastText As String = My.Resources.New_version_is_available & System.Environment.NewLine & String.Format(My.Resources.Click_Check_for_Update_button, My.Resources.Update)
                        HHPFDFOCCEIOPENCHOIAJKGPMFFFAJBNODCK.NLCICAODJICPFDHHNJDCBOILECBOKLLMEJJL(ulist, toastText, eToastPosition.MiddleCenter, eToastGlowColor.None, Nothing, 3000)
                        updateEnabled()
                        buttonVersion.Text = My.Resources.New_version_is_available & " " & My.Resources.Click_here_to_update
                        buttonCheckUpdate.Text = My.Resources.Update
                        ' Tag True marks the version button as pointing at an available update.
                        buttonVersion.Tag = True
                        buttonVersion.Refresh()
                    End If
                End If
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try
        End Sub

        ''' <summary>
        ''' A manual check always passes False, so its result is reported to the user.
        ''' </summary>
        Private Sub PFKOBDOOEBDPFEIGADJHMDIPBMGOJKDGCGMP(a As Object, b As EventArgs) Handles buttonCheckUpdate.Click
            Try
                PIJLOBDFKALEBLBJBIJNPIOKNMJLPCABLIOP(False)
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Closing order: the first call runs, then the form flag is set, open slide content is
        ''' closed, the other worker is cancelled and pending comments are saved. Only then are the
        ''' sort settings and layouts persisted, so the saved layout reflects the final state.
        ''' </summary>
        Private Sub GANMLDCKGACMOKDPFMKJHILMEMKBJFEGPNJA(a As Object, b As FormClosingEventArgs)
            Try
                CKGHHOCHELLBMCMBMPACOBGKMGGLNCKMPNEI.LKLMHGHNJJCNPBPJCHNLAFPKEKNFGPDCFNLP()
                HNDMCKFJCDEGFINFDLNPEDNEBEOOILDKKGPB = True

                ONPEONDCCPNIECNOOEGFFIGOKGIFLKAPDHAB()
                ' CancelAsync only requests cancellation and does not wait for the worker to stop.
                If NMOJJHAJJJBNONMFJIIHJCBDJHICNJPAGANG IsNot Nothing AndAlso NMOJJHAJJJBNONMFJIIHJCBDJHICNJPAGANG.IsBusy Then NMOJJHAJJJBNONMFJIIHJCBDJHICNJPAGANG.CancelAsync()
                DJJBKGEKKMDHCEMIAAJANAFAAGAHCGDFIAHM()
                Dim selectedTab As SuperTabItem = superTab.SelectedTab
                ' The stored sort column and order are restored only when the selected tab's name
                ' matches "recent" under the comparer. The layout saved next therefore keeps them.
                If selectedTab IsNot Nothing AndAlso AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BLJGCCEDINPDOHOIJAGEMPAICAJOFMCDENDA(selectedTab.Name, "recent") Then
                    ulist.PrimarySortColumn = HFCHDEKEMLGJLLLKLJCPMDOGIEOCELFCCNNL.PLKHOCGKNHHLMFOJIKCPMJNGJMOKOFAHOHBD()
                    ulist.PrimarySortOrder = HFCHDEKEMLGJLLLKLJCPMDOGIEOCELFCCNNL.PLFJALLOPELOBCIMDEEBKGFHFICANBHIDBOE()
                End If
                EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.BMFMBOGNNDBMGDILBPCKNMBMAHHCLBGAABNI(ulist)
                If BGELJKIBMBDKPOPIECIMPKACMAIBGCFAGKCJ Then EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.BMFMBOGNNDBMGDILBPCKNMBMAHHCLBGAABNI(uhistorylist)
                EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.BIHOBFABLPFKBCCKIANACKPKGMHBCJIANDII(Me)
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Returns at once when the slide panel is closed. A hosted settings control is preferred;
        ''' otherwise a hosted Form is closed through the helper. SingleOrDefault throws if more
        ''' than one of either kind is present, and the Catch handles it.
        ''' </summary>
        Private Sub ONPEONDCCPNIECNOOEGFFIGOKGIFLKAPDHAB()
            Try
                If Not SlidePanel.IsOpen Then Return
                Dim slidepanelSettings As BBCJKFAPLLKGPMINNFOEHEJACDAJAKFHEGJB = SlidePanel.Controls.OfType(Of BBCJKFAPLLKGPMINNFOEHEJACDAJAKFHEGJB)().SingleOrDefault
                If slidepanelSettings IsNot Nothing Then
                    slidepanelSettings.ABCGPFHPHMDINBEDKJDNCCMEBGOKANJNFIEF(True)
                Else
                    Dim slideForm As System.Windows.Forms.Form = SlidePanel.Controls.OfType(Of System.Windows.Forms.Form)().SingleOrDefault
                    If slideForm IsNot Nothing Then
                        MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.GKMKJPMFDMIHGFGGHBKBHIAIKDGBGPNKBDPO(slideForm, True)
                    End If
                End If
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Stops the timer returned by the accessor, stores the app field in its Tag, then calls
        ''' the refresh routine with True.
        ''' </summary>
        Private Sub CEOBLGINLLHMOBIBBEGIBOGPNPIKAFNBFKMM(a As Object, b As EventArgs)
            GHGOCHCGGOCFFMJJEKCKJMBPOFAAJDJAPHGA().Stop()
            GHGOCHCGGOCFFMJJEKCKJMBPOFAAJDJAPHGA().Tag = EFOJMAKHIFHDGEFGCDIAICFAANJCDLHOALGJ
            NLDPFCPKFDPKENCEJFMKNEANNIICCGEHMHCE(True)
        End Sub

        ''' <summary>
        ''' Raises the comments handler as if textComments had changed, but only when the lookup
        ''' returns an object and the save flag is True.
        ''' </summary>
        Private Sub DJJBKGEKKMDHCEMIAAJANAFAAGAHCGDFIAHM()
            If AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP() IsNot Nothing AndAlso MPMHJJFHOKCAELIKPDGDFEHBLJMNHJEAGPON Then
                OIBMHBGALJPLCCBCJIGHJMOIKFHNOHCAJILP(textComments, New EventArgs())
            End If
        End Sub

        ''' <summary>
        ''' Opens the excluded-items window with checkFirst, using the same slide-panel helper and
        ''' arguments as the update window.
        ''' </summary>
        Private Sub KECOIIMFBDEFBILBODMLKNHDEMNOAMMAEBBO(Optional ByVal checkFirst As Boolean = False)
            LIMFCJJMCOFMJHPIDIBAHMOCJANNDHIPBGNK(New MJIBFDBDLPFMJMAGJMLPFKAGCJIAFDFGHBHE(checkFirst), False, 700)
        End Sub

        Private Sub DPFNMOOHKOEANFHFPLJPBBBIGGMMDIFFBDNA(a As Object, b As EventArgs) Handles btnExcluded.Click
            Try
                KECOIIMFBDEFBILBODMLKNHDEMNOAMMAEBBO(False)
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Opens the bundled help document when the check on that file succeeds; otherwise opens
        ''' the support web page.
        ''' </summary>
        Private Sub HFIDGBNNBMGILEOFNGFDLKEBLCAHBOLOHEAL(a As Object, b As EventArgs) Handles buttonHelpTopics.Click
            If NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG("AlteRix4.pdf") Then
                NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.HHELCKCMJAELEJKPEDJAOEKKGAGMOJOBMMMJ("AlteRix4.pdf")
            Else
                HFJLHGOCDPIJNBIPMMPHKBBJFKDKHMCDLFKA.PBIIGIFFDCPLNMCNAMIDDLAOHNMIMNEKHEDL("http://www.product-support.example/support.html")
            End If
        End Sub

        ''' <summary>
        ''' The label's own text is passed as the target to open, so that text must be a usable
        ''' address.
        ''' </summary>
        Private Sub KAKDMIHGNPHOAADCKPDDIMJDMOBDACJDLPMC(a As Object, b As LinkLabelLinkClickedEventArgs) Handles lblWebLink.LinkClicked
            HFJLHGOCDPIJNBIPMMPHKBBJFKDKHMCDLFKA.PBIIGIFFDCPLNMCNAMIDDLAOHNMIMNEKHEDL(lblWebLink.Text)
        End Sub

    End Class
End Namespace
