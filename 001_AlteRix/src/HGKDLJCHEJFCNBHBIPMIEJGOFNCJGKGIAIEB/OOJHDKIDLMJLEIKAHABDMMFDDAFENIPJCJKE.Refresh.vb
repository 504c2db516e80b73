' Keeps this form's installed-applications list in step with the shared app collection. A parallel
' pass either captures registry data for each app or restores its saved state, and marks each app
' it handles with NeedsRefresh. EJMKFICNNLBMFNJLFCCBFEJOKONCLFBDONMO later updates those rows,
' clears the flag, rebuilds the model filter and reselects an app by key.
' LLFCEOLOPHHJKFDHAILOPJJJNAENKCHHFOCI drops apps that no longer appear in the registry.
' NeedsRefresh is the hand-off between these methods.
Imports HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JCDBJPMPKBIFCIBEDKMNGAMKFEBLNKHNODMEHCP.FBAFMLAPKDGFMGGENKHOIDJIBPMAIAEIAFKP.PGIJHGOKMLDEGACCIMNNNNBBHOPJDKMIEMODA.EDKAKANPPFLOAIBALPLANMCJKEANDPAIGINLM
Imports HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JCDBJPMPKBIFCIBEDKMNGAMKFEBLNKHNODMEHCP.AOMCOBDAJHEKFNKPFAPEFOMOIKKFMLIHIAEO
Imports HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JCDBJPMPKBIFCIBEDKMNGAMKFEBLNKHNODMEHCP.MCANNILGNEOJHKLCBBGIJCDKAJCJENDELOKN
Imports System.ComponentModel
Imports System.IO
Imports HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JCDBJPMPKBIFCIBEDKMNGAMKFEBLNKHNODMEHCP.IEEDKFEGLDCFDENJNOJMAEFDJMMBCJLBKFKL
Imports Microsoft.WindowsAPICodePack
Imports AlteRix
Imports FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Public Class OOJHDKIDLMJLEIKAHABDMMFDDAFENIPJCJKE
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

#Region "Refresh"


    ''' <summary>
    ''' When False, HBJNNLEJMPHHPNJCNNGHENOPEGJINMFJNPCO still calls
    ''' BECGPHMPKJKCEOMBMCEGEGABCFNIHNJFMGEG but leaves the clear-search button alone.
    ''' </summary>
    Private EOPMLCFJBHENEACFBKAEKAPBFGCFMHJGJCDK As Boolean
    ''' <summary>
    ''' Lock object that makes calls to HBJNNLEJMPHHPNJCNNGHENOPEGJINMFJNPCO run one at a time.
    ''' </summary>
    Private ReadOnly HOKKNBKDBGGMEPPGAJENELAMFCIMBLCGBIGO As Object
    ''' <summary>
    ''' Passed negated to the filter constructor and compared with a filter getter to decide whether
    ''' the filter is rebuilt.
    ''' </summary>
    Public CPCKLKBHBJDLEKADGMOGMMJKEFBCNMOKEHGG As Boolean
    Public IELFMOFDFGDFPIFICGKNDGAJFJGAJKHLBKDO As Boolean
    ''' <summary>
    ''' When True, EJMKFICNNLBMFNJLFCCBFEJOKONCLFBDONMO returns at once and leaves the list, buttons
    ''' and selection as they are.
    ''' </summary>
    Private HNDMCKFJCDEGFINFDLNPEDNEBEOOILDKKGPB As Boolean
    Private GALMAAFDHNHJFGKIKLDIIKICMBDLNDCKBDFF As Integer
    Private CKGHHOCHELLBMCMBMPACOBGKMGGLNCKMPNEI As OFKKKDCPBEBGMIOHIMCNJJIODHGMAJMBDPKE.PLIDCHHOIKBGFHNNKBNLBKMOBFPPLPGNJLIG
    Private PGLNAEODLCDGBBCLGAJEKMMHONDBCDCOIOFL As BackgroundWorker
    ''' <summary>
    ''' Must be True, and CKGHHOCHELLBMCMBMPACOBGKMGGLNCKMPNEI must be set, before
    ''' KCGGFIHNIIMFHKIKJAJHGLHNKOAKGLHDJEKK forwards its argument.
    ''' </summary>
    Private EMEDIDEHJDBMKGJCDDBNFOFLMOPAHDIANNAG As Boolean
    Private ReadOnly MNOJDKLCCDMMOAHCGNCFNDOIAAPEEHOIDJMH As Object

    ''' <summary>
    ''' Applies pending app updates to the list and restores the selection.
    ''' </summary>
    Private Sub EJMKFICNNLBMFNJLFCCBFEJOKONCLFBDONMO(suppressListUpdate As Boolean, suppressFilterReset As Boolean, selectKey As String)
        Try
            If HNDMCKFJCDEGFINFDLNPEDNEBEOOILDKKGPB Then Return
            ' Read before any row changes so the old selection can be restored later; it is an
            ' empty string when nothing is selected.
            Dim previousKey = If(AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP() Is Nothing, String.Empty, AOHDELLLBBBHKIGOJMDGEEGAHLPNBNNAMGDP().Key)
            FDAHGFNKPNDLCJOLLLLOBGNMDCEGANOOFADM.MHMEOALHOOIMICCBIIECLLBHLMPFMKIDHEBK(Taskbar.TaskbarProgressBarState.NoProgress)
            ' The not-system-component apps flagged NeedsRefresh are passed on only when both
            ' suppress flags are False.
            If Not suppressListUpdate AndAlso Not suppressFilterReset Then
                Dim installedApps = ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB()
                Dim appsToRefresh = installedApps.Where(Function(x) x.NeedsRefresh AndAlso x.IsSystemComponent = False)
                BLFEMJAPFMPJKENEANONGODNINBLEIDDFJBB(appsToRefresh.ToList)
            End If
            Dim resetFilter = False
            ' Re-queries the collection after the call above. Recovered apps are processed here
            ' even when they are not flagged.
            For Each app In ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB().Where(Function(x) x.NeedsRefresh OrElse x.IsRecovered)
                If Not suppressListUpdate Then ulist.UpdateObject(app)
                app.NeedsRefresh = False
                If app.IsRecovered = False Then
                    ' selectKey is only set while it is still empty, so the first qualifying app
                    ' wins. Given a system app A and user apps B then C, selectKey ends as B's
                    ' key.
                    If Not suppressFilterReset AndAlso Not suppressListUpdate AndAlso String.IsNullOrEmpty(selectKey) AndAlso Not app.IsSystemComponent AndAlso Not app.IsWindowsUpdate Then
                        selectKey = app.Key
                    End If
                End If
                ' Becomes True as soon as one app is processed, unless filter resets are
                ' suppressed.
                resetFilter = Not suppressFilterReset
            Next
            If resetFilter Then
                ' Falls back to the selection captured at the start when no key was passed in and
                ' no new app was chosen.
                If String.IsNullOrEmpty(selectKey) AndAlso Not String.IsNullOrEmpty(previousKey) Then
                    selectKey = previousKey
                End If
                NLDPFCPKFDPKENCEJFMKNEANNIICCGEHMHCE(True)
            End If
            btnRefresh.Enabled = True
            btnFullRefresh.Enabled = True
            btnCRefresh.Enabled = True
            ribbonHiddenComponents.Enabled = True
            KGACJHHPJNHPFMKGEFHONHAFFLNEGCPODCCN()
            IOAAODGFLBDDKJHFPIJKLAMMEEMHGFLJPDKP()
            If Not String.IsNullOrEmpty(selectKey) Then
                ' SingleOrDefault throws if two apps share the key; the Catch below then handles
                ' it and no row is selected.
                Dim selectedApp = ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB().SingleOrDefault(
                    Function(x) x.Key = selectKey)
                If selectedApp IsNot Nothing Then
                    ulist.DeselectAll()
                    ulist.SelectObject(selectedApp)
                    ulist.EnsureModelVisible(selectedApp)
                End If
            End If
        Catch ex As Exception
            ex.Handle()
        End Try
    End Sub


    Private Sub NLDPFCPKFDPKENCEJFMKNEANNIICCGEHMHCE(Optional force As Boolean = False)
        Dim currentFilter = TryCast(ulist.ModelFilter, DBKDEHIFGGOOICHPNNIHOKFIPHNPACIBCKGN)
        ' The filter is rebuilt only when forced, when it is missing or of another type, or when
        ' either getter disagrees with the negated flag it is compared to.
        If force OrElse currentFilter Is Nothing OrElse currentFilter.MBIKJCPMBNKJBMFHMEFOGLIKEEEBLCCCGCBE() <> (Not IELFMOFDFGDFPIFICGKNDGAJFJGAJKHLBKDO) OrElse currentFilter.LJAPJKIGPLGIIABMIFELGHKKHPFDDIFGFNOG() <> (Not CPCKLKBHBJDLEKADGMOGMMJKEFBCNMOKEHGG) Then _
            ulist.ModelFilter = New DBKDEHIFGGOOICHPNNIHOKFIPHNPACIBCKGN(Not CPCKLKBHBJDLEKADGMOGMMJKEFBCNMOKEHGG, Not IELFMOFDFGDFPIFICGKNDGAJFJGAJKHLBKDO)
    End Sub


    ''' <summary>
    ''' Returns a list of applications that existed in the previous revision of the registry, but does not exist in the most recent revision.
    ''' </summary>
    ''' <param name="PreventUIChanges">If False applications which no longer appear in the registry will be removed from the installed apps list.</param>
    Public Function LLFCEOLOPHHJKFDHAILOPJJJNAENKCHHFOCI(PreventUIChanges As Boolean) As List(Of SmartyApp)
        Try
            ' Returns an empty list without touching the collection when changes are prevented or
            ' there are no apps.
            If PreventUIChanges OrElse ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB() Is Nothing OrElse Not ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB().Any Then Return New List(Of SmartyApp)
            Dim installedApps = ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB()
            ' ToList takes a copy first, so removing items from the collection inside the loop
            ' does not disturb this enumeration.
            Dim removedApps = installedApps.Where(Function(app) Not app.IsInRegistry).ToList
            If Not removedApps.Any Then Return New List(Of SmartyApp)
            Dim changed = False
            For Each removedApp In removedApps
                ' Records whether any removal call returned True, so the follow-up call after the
                ' loop runs at most once.
                If EBKGLOGBJDFKPEADMKAFFIIPEFIBCADOAJIO.DFGHLCFIIFOMIPEHDDAJNFNIIELFOLHOEMMN(removedApp.Key) Then changed = True
                HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.MEPHJBMJCOMAHOGPPMEKPFIGMMGDIDOCPNON("InstalledIcons", removedApp.Key)
                FAEMFAPNFJIFAGMDBEFMEPAGMGFDHIMANDMG(removedApp.Key)
                ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB().Remove(removedApp)
                ' Runs once for every removed app.
                IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD.JADPMMJFNLLINGLGFHBDMCPFCNHLGBHHANCP.IBLBOHEMOMFEEDELLGHIEPLOEAGDNCGIEOOL()
            Next
            If changed Then EBKGLOGBJDFKPEADMKAFFIIPEFIBCADOAJIO.CILFEPHPAHMGOBHICMODILEENAHCKOMPBEPP()
            Return removedApps
        Catch ex As Exception
            ex.Handle()
        End Try
        ' Reached only after an exception was handled.
        Return New List(Of SmartyApp)
    End Function

    Private Sub KCGGFIHNIIMFHKIKJAJHGLHNKOAKGLHDJEKK(enable As Boolean)
        If CKGHHOCHELLBMCMBMPACOBGKMGGLNCKMPNEI IsNot Nothing AndAlso EMEDIDEHJDBMKGJCDDBNFOFLMOPAHDIANNAG Then _
            CKGHHOCHELLBMCMBMPACOBGKMGGLNCKMPNEI.ACFICEKOIOBDOGLICMEGALHINCFKELILOCCC(enable)
    End Sub

    ''' <summary>
    ''' Shows or hides the clear searchbox button.
    ''' </summary>
    Private Sub HBJNNLEJMPHHPNJCNNGHENOPEGJINMFJNPCO()
        ' Concurrent callers wait here instead of interleaving their updates to the button and the
        ' cursor.
        SyncLock HOKKNBKDBGGMEPPGAJENELAMFCIMBLCGBIGO
            Try
                BECGPHMPKJKCEOMBMCEGEGABCFNIHNJFMGEG()
                If Not EOPMLCFJBHENEACFBKAEKAPBFGCFMHJGJCDK Then Return
                ' Example: empty search text with the size switch on and a size of 5 still shows
                ' the button.
                buttonClearSearch.Visible = Not String.IsNullOrEmpty(cmbSearch.Text) OrElse (switchSize.Value AndAlso textTabSearchSize.Value > 0)
                MBOIFHKBHDHOIHIFDJCIJLAGKECNKJNANMBO()
            Catch ex As Exception
                ex.Handle()
            Finally
                ' Runs on the early return and on exceptions too, so the cursor is always reset.
                Cursor.Current = Cursors.Default
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' If the first call throws, the second is skipped.
    ''' </summary>
    Private Sub EDECCDLBAJBMFNIAANCHFFEKMADIOFPBBFCA()
        Try
            NENMLFJLMLHPPDFHLJCLPOBACMGNKKDBGNNH()
            LLEJPHCCFJJIFAOEIBNPABKGEAHBNJFMJLCE()
        Catch ex As Exception
            ex.Handle()
        End Try
    End Sub

    Private Sub BLCODBHHFHOHAJFLHHLCJEEGKCMEBPNDDPFB(capture As Boolean)
        Try
            ' The lambda handles every exception, so one failing app does not stop the others.
            ' NeedsRefresh is read and set from several threads at once.
            Parallel.ForEach(ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.JJIGBMOPKFLKOJHPJIPCFPCIIHFFLJPEDFNB(),
                             Sub(app As SmartyApp, state As ParallelLoopState)
                                 Try
                                     ' Apps already flagged are skipped in both modes until
                                     ' EJMKFICNNLBMFNJLFCCBFEJOKONCLFBDONMO clears the flag.
                                     If app.NeedsRefresh Then Return
                                     Dim keyData As String = Nothing
                                     Dim keyPath As String = Nothing
                                     If capture Then
                                         If app.IsFrozen Then Return
                                         ' keyData is checked after this call; if it is still
                                         ' empty, the app stays unflagged.
                                         RegistryOperations.NLPPMAFPNBIHGFBACOGLAOCNLLFJADMKLJFJ(app.Key, keyPath, keyData)
                                         If Not String.IsNullOrEmpty(keyData) Then

                                             ' The .ini file, named after the app key under
                                             ' SmartyAppInfoPath, is written only when this check
                                             ' returns False.
                                             If Not CPBKMLLHOEBNCCOFPOAPECIJNPFMGFEHHKML(app.Key) Then

                                                 IALGMPABDGPFOIBABNBOLNMDEHJNLIMOALJO(app, Path.Combine(My.Resources.SmartyAppInfoPath, app.Key & ".ini"), keyData)

                                             End If

                                             ' This mark is what allows a later restore pass to
                                             ' act on the app.
                                             app.OffsetWasRecentlyUpdated = True
                                         End If
                                     Else
                                         ' Restore mode skips every app when
                                         ' let_me_decide_my_options_OneTimeMessage is set, and
                                         ' also skips apps with no capture mark.
                                         If let_me_decide_my_options_OneTimeMessage OrElse Not app.OffsetWasRecentlyUpdated Then Return
                                         ' The mark is cleared before the restore runs. If the
                                         ' restore throws, the app is neither retried nor flagged.
                                         app.OffsetWasRecentlyUpdated = False
                                         RestoreAppStateFromFTSnapshot(app.Key, False)
                                     End If
                                     ' Reached only when the branch above finishes without
                                     ' returning early or throwing.
                                     app.NeedsRefresh = True
                                 Catch ex As Exception
                                     ex.Handle()
                                 End Try
                             End Sub)
            ' Parallel.ForEach blocks until every app is done, so this runs once after all flags
            ' are set.
            ODAAAFBKMCGDGGNBCDJPHNBFFCKNEGDNMDGH.DENNCFPHDDAMAMKMCAOCODLCAILNEGPBNNAN.LOBKBIDCICBODKIHHMLPCOLLOIHJDKHHGACJ()
        Catch ex As Exception
            ex.Handle()
        End Try
    End Sub


#End Region


End Class
End Namespace
