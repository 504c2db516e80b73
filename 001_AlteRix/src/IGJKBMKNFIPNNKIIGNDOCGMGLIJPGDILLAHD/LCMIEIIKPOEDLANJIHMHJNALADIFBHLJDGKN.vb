' Searches the Windows registry for entries tied to a set of applications and file paths, and
' returns them as one combined list of RegistryResult records. The single method runs its stages
' in order: Windows Installer product and upgrade-code keys, then COM type libraries and CLSIDs
' searched in parallel, interfaces, classes and file associations, shell extensions, installer
' folders, shared DLLs, scheduled tasks, event logs, startup and compatibility keys, uninstall
' keys, and finally a broad search of each SOFTWARE hive. Later stages reuse what earlier ones
' found, mainly the collected COM keys and a path set held on a per-call state object, and several
' stages grow or shrink that set. The cancellation token is stored on the instance and checked
' between stages. On cancellation or any exception the caller gets an empty list, not partial
' results.
Imports System.Collections.Concurrent
Imports System.Threading
Imports AlteRix

Namespace IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD

    Partial Friend Class LCMIEIIKPOEDLANJIHMHJNALADIFBHLJDGKN

        ''' <summary>
        ''' Takes the apps, the file paths to match and a token. On success the paths list is
        ''' rewritten in place to hold the final path set, so callers read it back after the call.
        ''' </summary>
        Public Function FMLKJPPECPAAOFLFLJNNPCOMKIDKNNMAAEMD(apps As List(Of AlteRix.SmartyApp), paths As List(Of String), cancelToken As CancellationToken) As List(Of RegistryResult)
            ' The token is stored on the instance, not passed along, so every helper called below
            ' sees the same one. Each check below returns the shared empty list and drops whatever
            ' was gathered so far.
            Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB = cancelToken

            Try
                ' A fresh state object is made for each call. It carries the path set, filtered
                ' keys and result collections between stages, and into the delegates handed to
                ' LINQ and Parallel.ForEach.
                Dim scanState As New ac(Nothing)
                scanState.ma = Me
                ' Null and empty paths are dropped and matching ignores case, so "C:\App" and
                ' "c:\app" count once. Later stages search with this set and modify it.
                scanState.lv = New HashSet(Of String)(paths.Where(Function(l) Not String.IsNullOrEmpty(l)), StringComparer.OrdinalIgnoreCase)
                ' Fetched once and reused for every per-user root below. Each string becomes the
                ' first segment of an HKEY_USERS path, or a folder name under Installer\UserData.
                Dim userSids As List(Of String) = Me.GAKADCFHGIPIECFNKONEPDBMJJMPJHDJBDMD()
                ' Only apps whose Key passes the predicate are kept. Each Key is upper-cased with
                ' the invariant culture before conversion, so the result does not depend on the
                ' input casing or the current culture.
                scanState.lt = apps.Where(Function(k) HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.ODJIHIADLLKGEOFNBCJPJAMABIANEKCGJEHB(k.Key)).Select(Function(app) JADPMMJFNLLINGLGFHBDMCPFCNHLGBHHANCP.FCKFDAEEDJEPJEDJNDDOBPMLPEHBEGLBLJLC(app.Key.ToUpperInvariant())).ToList()
                Dim installerResults As New List(Of RegistryResult)
                Dim installerRoots As New List(Of KeyValuePair(Of RegistryClasses, String)) From {
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Installer\Products"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Installer\Features")
                }
                ' The per-user installer product roots all live under HKEY_LOCAL_MACHINE, one per
                ' SID. With no SIDs, only the two Classes\Installer roots are searched.
                installerRoots.AddRange(userSids.Select(Function(userSid) New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, $"SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\{userSid}\Products")))
                If scanState.lt.Any() Then
                    ' Empty codes are skipped. Each remaining code is looked up under every
                    ' installer root and under both UpgradeCodes locations, using a one-element
                    ' case-insensitive set so that only this code is matched.
                    For Each upgradeCode As String In scanState.lt.Where(Function(k) Not String.IsNullOrEmpty(k))
                        If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                            Exit For
                        End If
                        installerResults.AddRange(Me.GNLMOLHPNLNMMJELOLOOMNNOAKNNEIALGFMC(installerRoots, upgradeCode))
                        installerResults.AddRange(Me.NGIIADJNNFKBAMCHCOFAGDLAFCAODNDNEKDM(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UpgradeCodes", New HashSet(Of String)(New String() {upgradeCode}, StringComparer.OrdinalIgnoreCase), True, False, True, True))
                        installerResults.AddRange(Me.NGIIADJNNFKBAMCHCOFAGDLAFCAODNDNEKDM(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Installer\UpgradeCodes", New HashSet(Of String)(New String() {upgradeCode}, StringComparer.OrdinalIgnoreCase), True, False, True, True))
                    Next
                End If
                ' One shared empty list serves every cancellation exit, so a cancelled scan never
                ' returns partial results.
                Dim emptyResults As New List(Of RegistryResult)
                If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                    Return emptyResults
                End If
                ' Computed before the upgrade-code pass because both the component matching and
                ' the path step after it read these entries.
                Dim productEntries As List(Of RegistryResult) = Me.JBONKDDMPGMPNEHDPBPBGJHGLJDHFCDCCOGF(scanState.lt)
                scanState.lu = New List(Of String)()
                Dim componentKeys As New List(Of String)()
                Dim upgradeState As ab = Nothing
                For Each upgradeEntry As RegistryResult In installerResults.Where(Function(r) Not String.IsNullOrEmpty(r.ValueName) AndAlso HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BLJGCCEDINPDOHOIJAGEMPAICAJOFMCDENDA(r.SubKey, "installer\upgradecodes"))
                    ' A new state instance is made for every entry, so the filter delegate created
                    ' below is bound to this entry and not to a later one.
                    upgradeState = New ab(upgradeState)
                    upgradeState.lr = upgradeEntry
                    If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                        Return emptyResults
                    End If
                    ' Lists the names under this entry's own key and keeps those the per-entry
                    ' filter accepts. Names from all entries are pooled before deduplication.
                    componentKeys.AddRange(HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.KAMHEOPBLACFGNHOJBEINCKDHIGCOAHLJBMM(upgradeState.lr.Hkey, upgradeState.lr.SubKey).Where(New Func(Of String, Boolean)(AddressOf upgradeState.ls)))
                Next
                If componentKeys.Any() Then
                    ' Duplicates are removed before filtering, so a key reached through several
                    ' upgrade codes is checked only once.
                    componentKeys = componentKeys.Distinct().Where(New Func(Of String, Boolean)(AddressOf scanState.mb)).ToList()
                    Dim componentEntries As List(Of RegistryResult) = Me.JBONKDDMPGMPNEHDPBPBGJHGLJDHFCDCCOGF(componentKeys)
                    Dim productState As ad = Nothing
                    For Each componentEntry As RegistryResult In componentEntries
                        productState = New ad(productState)
                        productState.mi = componentEntry
                        If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                            Return emptyResults
                        End If
                        ' A component's value is recorded only if at least one product entry
                        ' satisfies the per-component predicate. With no product entries, nothing
                        ' is added.
                        If productEntries.Any(New Func(Of RegistryResult, Boolean)(AddressOf productState.mj)) Then
                            scanState.lu.Add(productState.mi.ValueValue)
                        End If
                    Next
                End If
                If productEntries.Any() Then
                    ' Values from product entries are filtered and then handed to the state object
                    ' shortest first. For example, "C:\App" is processed before "C:\App\Bin".
                    productEntries.Select(Function(bbt) bbt.ValueValue).Where(New Func(Of String, Boolean)(AddressOf scanState.mc)).OrderBy(Function(bbu) bbu.Length).ToList().ForEach(AddressOf scanState.md)
                Else
                    ' With no product entries, no paths and no apps there is nothing to search for,
                    ' so the scan ends with an empty result.
                    If Not scanState.lv.Any() AndAlso Not apps.Any() Then
                        Return New List(Of RegistryResult)()
                    End If
                End If
                If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                    Return emptyResults
                End If
                ' A concurrent dictionary is used because up to four roots are processed at once.
                ' Only its keys are read afterwards.
                scanState.lw = New ConcurrentDictionary(Of RegistryResult, Byte)()
                Dim typeLibRoots As New List(Of KeyValuePair(Of RegistryClasses, String)) From {
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\TypeLib")
                }
                typeLibRoots.AddRange(userSids.Select(Function(userSid) New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS, $"{userSid}\SOFTWARE\Classes\TypeLib")))
                ' Each type-library root (the machine root plus one per user) goes to the state
                ' object's callback, with at most four running at a time. The call returns only
                ' after every root has finished.
                Parallel.ForEach(typeLibRoots, New ParallelOptions With {
                    .MaxDegreeOfParallelism = 4
                }, New Action(Of KeyValuePair(Of RegistryClasses, String), ParallelLoopState)(AddressOf scanState.mf))
                ' The parallel loop fills the dictionary in no fixed order, so sorting by Key
                ' makes the output order repeatable between runs.
                Dim typeLibResults As List(Of RegistryResult) = scanState.lw.Keys.OrderBy(Function(r) r.Key).ToList()
                ' The type-library keys are kept on the state object and merged into the COM key
                ' set below.
                scanState.lx = typeLibResults.Select(Function(bbv) bbv.Key).ToList()
                Dim clsidRoots As New List(Of KeyValuePair(Of RegistryClasses, String)) From {
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\CLSID"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Wow6432Node\CLSID")
                }
                ' Both the native and the Wow6432Node CLSID roots are searched for the machine and
                ' for each user, which gives 2 + 2×N roots for N SIDs.
                clsidRoots.AddRange(userSids.Select(Function(userSid) New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS, $"{userSid}\SOFTWARE\Classes\CLSID")))
                clsidRoots.AddRange(userSids.Select(Function(userSid) New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS, $"{userSid}\SOFTWARE\Classes\Wow6432Node\CLSID")))
                scanState.ly = New ConcurrentDictionary(Of RegistryResult, Byte)()
                Parallel.ForEach(clsidRoots, New ParallelOptions With {
                    .MaxDegreeOfParallelism = 4
                }, New Action(Of KeyValuePair(Of RegistryClasses, String), ParallelLoopState)(AddressOf scanState.mg))
                ' Sorted by SubKey, again because the parallel loop gives no order.
                Dim clsidResults As List(Of RegistryResult) = scanState.ly.Keys.OrderBy(Function(k) k.SubKey).ToList()
                ' The COM key set is the union of CLSID keys and type-library keys, compared
                ' ignoring case. It drives the interface, class, shell-extension and search-term
                ' steps below.
                Dim comKeys As New HashSet(Of String)(clsidResults.Select(Function(bbw) bbw.Key).Union(scanState.lx), StringComparer.OrdinalIgnoreCase)
                Dim interfaceResults As List(Of RegistryResult) = Me.JIBIONMIIFJMANANEKOGOKNMCENKPKLHHHNN(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Interface", comKeys)
                If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                    Return emptyResults
                End If
                If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                    Return emptyResults
                End If
                ' The Applications key is matched against paths only, while the class searches
                ' below take both the COM keys and the paths.
                Dim applicationResults As List(Of RegistryResult) = Me.MONJOFGPNGHHILFAEGKHNGIOMLEPODHNAHDA(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Applications", scanState.lv, False)
                Dim classResults As List(Of RegistryResult) = Me.MPEMOJFBBNAFACMPLGIHGAPCOCLJOJCNLEMI(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes", comKeys, scanState.lv)
                For Each userSid As String In userSids
                    If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                        Return emptyResults
                    End If
                    classResults.AddRange(Me.MPEMOJFBBNAFACMPLGIHGAPCOCLJOJCNLEMI(RegistryClasses.HKEY_USERS, $"{userSid}\SOFTWARE\Classes", comKeys, scanState.lv))
                Next
                ' Sorts with RegistryResult's default comparer, so the type needs its own
                ' ordering. Without one, sorting two or more results throws, and the handler at
                ' the end returns an empty list.
                classResults = classResults.OrderBy(Function(bbx) bbx).ToList()
                ' Application results come first, then class results. The file-association
                ' searches below look through this combined list.
                Dim classAndApplicationResults As New List(Of RegistryResult)
                classAndApplicationResults.AddRange(applicationResults)
                classAndApplicationResults.AddRange(classResults)
                Dim appNames As New List(Of String)
                For Each app As AlteRix.SmartyApp In apps
                    ' One derived name per app, built from its name and publisher. Empty names can
                    ' result; they are filtered out only when they become search terms.
                    appNames.Add(JADPMMJFNLLINGLGFHBDMCPFCNHLGBHHANCP.BFCIDPPECGNKHJKABHBIPMGPKAKOICCJLFJJ(app.Name, False, app.Publisher))
                Next
                Dim fileAssociationResults As List(Of RegistryResult) = Me.AGENGHNEGEIIECMGAADGDGKMPJGIFIOAPLGL(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes", classAndApplicationResults, appNames)
                For Each userSid As String In userSids
                    If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                        Return emptyResults
                    End If
                    fileAssociationResults.AddRange(Me.AGENGHNEGEIIECMGAADGDGKMPJGIFIOAPLGL(RegistryClasses.HKEY_USERS, $"{userSid}\SOFTWARE\Classes", classAndApplicationResults, appNames))
                    ' For each user, both the Classes key and Explorer's FileExts key are
                    ' searched, so per-user associations stored in either place are found.
                    fileAssociationResults.AddRange(Me.AGENGHNEGEIIECMGAADGDGKMPJGIFIOAPLGL(RegistryClasses.HKEY_USERS, $"{userSid}\Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts", classAndApplicationResults, appNames))
                Next
                If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                    Return emptyResults
                End If
                ' The shellex key for all file types and the Directory key are searched with the
                ' same arguments, matched against the COM key set.
                Dim shellExResults As List(Of RegistryResult) = Me.ACEEJOPPHLBFOHKACJIBMDCEJBPPANAKKCOE(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\*\shellex", comKeys, "", True, False)
                shellExResults.AddRange(Me.ACEEJOPPHLBFOHKACJIBMDCEJBPPANAKKCOE(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Directory", comKeys, "", True, False))
                If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                    Return emptyResults
                End If
                Dim foldersHive As RegistryClasses = RegistryClasses.HKEY_LOCAL_MACHINE
                Dim foldersKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\Folders"
                ' Paths of six characters or fewer and shortcut files are left out. For example,
                ' "C:\a" (4 characters) and "C:\Tools\x.lnk" are both skipped, while
                ' "C:\Tools\App" stays.
                Dim folderCandidates As IEnumerable(Of String) = scanState.lv.Where(Function(s) s.Length > 6 AndAlso Not s.EndsWith(".lnk", StringComparison.InvariantCultureIgnoreCase))
                Dim folderPaths As IEnumerable(Of String) = folderCandidates.Select(Function(s) HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.CPNLDNKBAKEJHNHEKCAPPBKAFIJNJAMHPNOG(s, True))
                ' The candidates are transformed, those for which the excluding predicate holds
                ' are dropped, and the rest are matched under Installer\Folders.
                Dim installerFolderResults As List(Of RegistryResult) = Me.NGIIADJNNFKBAMCHCOFAGDLAFCAODNDNEKDM(foldersHive, foldersKey, New HashSet(Of String)(folderPaths.Where(Function(path) Not HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD.PNHHEONJFMMKFHHFMLLNPFJHJHCIAJNJAOCK(path, True, False)), StringComparer.OrdinalIgnoreCase), False, True, False, False)
                ' Ordered by value name so the output order is stable.
                installerFolderResults = installerFolderResults.OrderBy(Function(f) f.ValueName).ToList()
                If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                    Return emptyResults
                End If
                ' Both the native and the Wow6432Node SharedDlls keys are searched for the path
                ' set. The combined list is kept on the state object and later added to the final
                ' results.
                scanState.lz = Me.NGIIADJNNFKBAMCHCOFAGDLAFCAODNDNEKDM(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\SharedDlls", scanState.lv, False, True, False, False)
                scanState.lz.AddRange(Me.NGIIADJNNFKBAMCHCOFAGDLAFCAODNDNEKDM(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\SharedDlls", scanState.lv, False, True, False, False))
                Dim sharedDllsInUse As New List(Of RegistryResult)
                For Each sharedDll As RegistryResult In scanState.lz
                    ' Reads the value's data, converts it with the helper and compares the result
                    ' to 1. A result of 2 or more puts the entry in the in-use list and removes
                    ' its path from the set, so later stages stop searching for that file. A
                    ' result of 1 or less leaves the path in place.
                    If HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.KJLBNMHCHGANJHMKMBIKKIDCOALENEPBBNOD(HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.AIALKDHMBIDMIFPNAGMGJAFIMFELEFMAHDLK(sharedDll.Hkey, sharedDll.SubKey, sharedDll.ValueName, "", False)) > 1 Then
                        sharedDllsInUse.Add(sharedDll)
                        scanState.lv.Remove(sharedDll.ValueName)
                    End If
                Next
                ' Runs only after the loop over the shared-DLL list has finished, once per in-use
                ' entry.
                sharedDllsInUse.ForEach(AddressOf scanState.mh)
                Dim shellExtensionResults As List(Of RegistryResult) = Me.NGIIADJNNFKBAMCHCOFAGDLAFCAODNDNEKDM(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Shell Extensions", comKeys, True, False, False, False)
                ' Task entries are found by matching the path set against their Actions data.
                Dim taskResults As List(Of RegistryResult) = Me.ACEEJOPPHLBFOHKACJIBMDCEJBPPANAKKCOE(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Tasks", scanState.lv, "Actions", True, True)
                ' Each matched task's Path value is read, and empty ones are skipped.
                For Each taskPath As String In taskResults.Select(Function(taskEntry) HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.AIALKDHMBIDMIFPNAGMGJAFIMFELEFMAHDLK(taskEntry.Hkey, taskEntry.SubKey, "Path", "", False)).Where(Function(path) Not String.IsNullOrEmpty(path))
                    ' The Path value is appended right after "Tasks" with no separator, so it must
                    ' begin with a backslash. For example, "\Vendor\Update" gives
                    ' "<folder>\Tasks\Vendor\Update".
                    Dim taskFile As String = $"{FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.KADHHIMJDPGJBPNEMFIILMKPOKKBOMAJEGEN.DEEHLDLDLCCJFMOMLPFNOJHKDIMAEGCDOLKD()}\Tasks{taskPath}"
                    If HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG(taskFile) Then
                        ' Qualifying task files join the path set, so the later event-log, startup
                        ' and SOFTWARE searches also look for them. The set ignores repeats.
                        scanState.lv.Add(taskFile)
                    End If
                Next
                ' The keys of the tasks found feed the Boot, Logon and Plain lookups by key name
                ' and the Tree lookup by its id value. This ties each task to its other TaskCache
                ' entries.
                Dim taskKeys As New HashSet(Of String)(taskResults.Select(Function(t) t.Key), StringComparer.OrdinalIgnoreCase)
                taskResults.AddRange(Me.NIHOAHCKPKPLKCEJBBPLMDOCGBCBBJGGNEGP(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Boot", taskKeys, False, True))
                taskResults.AddRange(Me.NIHOAHCKPKPLKCEJBBPLMDOCGBCBBJGGNEGP(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Logon", taskKeys, False, True))
                taskResults.AddRange(Me.NIHOAHCKPKPLKCEJBBPLMDOCGBCBBJGGNEGP(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Plain", taskKeys, False, True))
                taskResults.AddRange(Me.ACEEJOPPHLBFOHKACJIBMDCEJBPPANAKKCOE(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Tree", taskKeys, "id", True, True))
                Dim eventLogKey As String = "SYSTEM\CurrentControlSet\Services\EventLog"
                ' Uses the path set as it stands after the shared-DLL removals and the task
                ' additions above.
                Dim eventLogResults As List(Of RegistryResult) = Me.ACEEJOPPHLBFOHKACJIBMDCEJBPPANAKKCOE(RegistryClasses.HKEY_LOCAL_MACHINE, eventLogKey, scanState.lv, "EventMessageFile", True, True)
                If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                    Return emptyResults
                End If
                Dim runRoots As New List(Of KeyValuePair(Of RegistryClasses, String)) From {
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Control Panel\Cpls"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Services\SharedAccess\Parameters\FirewallPolicy\FirewallRules"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Services\SharedAccess\Parameters\FirewallPolicy\RestrictedServices\AppIso\FirewallRules"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Services\SharedAccess\Parameters\FirewallPolicy\StandardProfile\AuthorizedApplications\List")
                }
                ' Holds roots whose values are searched one root at a time with the value-search
                ' helper, unlike the run roots, which go to a single call. It is filled per user
                ' below.
                Dim valueRoots As New List(Of KeyValuePair(Of RegistryClasses, String))
                For Each userSid As String In userSids
                    If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                        Return emptyResults
                    End If
                    runRoots.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS, $"{userSid}\SOFTWARE\Microsoft\Windows\CurrentVersion\Run"))
                    runRoots.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS, $"{userSid}\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run"))
                    valueRoots.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS, $"{userSid}\SOFTWARE\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Compatibility Assistant\Persisted"))
                    valueRoots.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS, $"{userSid}\SOFTWARE\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Compatibility Assistant\Store"))
                    valueRoots.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS, $"{userSid}\SOFTWARE\Classes\Local Settings\Software\Microsoft\Windows\Shell\MuiCache"))
                Next
                ' All run-type roots are matched against any value ("*") using the path set. App
                ' Paths is searched the same way except for the last flag.
                Dim miscResults As List(Of RegistryResult) = Me.ACEEJOPPHLBFOHKACJIBMDCEJBPPANAKKCOE(runRoots, scanState.lv, "*", False, True, False)
                Dim appPathRoots As New List(Of KeyValuePair(Of RegistryClasses, String)) From {
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths")
                }
                miscResults.AddRange(Me.ACEEJOPPHLBFOHKACJIBMDCEJBPPANAKKCOE(appPathRoots, scanState.lv, "*", False, True, True))
                ' Installer\Assemblies names use "|" where a path has "\", so the paths are
                ' rewritten first. For example, "C:\App\x.dll" becomes "C:|App|x.dll".
                miscResults.AddRange(Me.NIHOAHCKPKPLKCEJBBPLMDOCGBCBBJGGNEGP(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Installer\Assemblies", New HashSet(Of String)(scanState.lv.Select(Function(bby) bby.Replace("\", "|")), StringComparer.OrdinalIgnoreCase), False, True))
                For Each valueRoot As KeyValuePair(Of RegistryClasses, String) In valueRoots
                    miscResults.AddRange(Me.NGIIADJNNFKBAMCHCOFAGDLAFCAODNDNEKDM(valueRoot.Key, valueRoot.Value, scanState.lv, False, True, False, False))
                Next
                ' Uninstall entries are matched by each app's Key, in both the native and the
                ' Wow6432Node views.
                Dim uninstallKeys As New HashSet(Of String)(apps.Select(Function(bbz) bbz.Key), StringComparer.OrdinalIgnoreCase)
                miscResults.AddRange(Me.NIHOAHCKPKPLKCEJBBPLMDOCGBCBBJGGNEGP(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall", uninstallKeys, False, True))
                miscResults.AddRange(Me.NIHOAHCKPKPLKCEJBBPLMDOCGBCBBJGGNEGP(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall", uninstallKeys, False, True))
                ' AppIDs come from the CLSID results. The AppID lookup runs only when at least one
                ' distinct, non-empty AppID exists.
                Dim appIds As List(Of String) = clsidResults.Where(Function(clsid) Not String.IsNullOrEmpty(clsid.AppId)).Select(Function(clsid) clsid.AppId).Distinct().ToList()
                If appIds.Any() Then
                    miscResults.AddRange(Me.PKIHDIPAIHCDMGLCBJKLKKCKEIADOEFLLAOC(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\AppID", "AppID", appIds, New HashSet(Of String)(StringComparer.OrdinalIgnoreCase), False, Nothing))
                End If
                If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                    Return emptyResults
                End If
                ' This is a list, so terms may repeat. It combines COM keys, class keys, the
                ' caller's paths, non-empty derived names, and each app's raw name and key.
                Dim searchTerms As New List(Of String)
                searchTerms.AddRange(comKeys)
                searchTerms.AddRange(classResults.Select(Function(bca) bca.Key).ToList())
                ' paths still holds the caller's original contents here; it is replaced only at
                ' the end.
                searchTerms.AddRange(paths)
                searchTerms.AddRange(appNames.Where(Function(bcb) Not String.IsNullOrEmpty(bcb)))
                For Each app As AlteRix.SmartyApp In apps
                    searchTerms.Add(app.Name)
                    searchTerms.Add(app.Key)
                Next
                ' The path set is replaced by the helper's result before the broad searches. This
                ' replaced set, not the earlier one, is what ends up in paths.
                scanState.lv = Me.LMIHLALIGJBHEIMOKIGNFBEPMCICKNFPCLKE(scanState.lv)
                ' The widest search: values under the machine SOFTWARE key, and then under each
                ' user's SOFTWARE key, are checked against all search terms and the path set.
                miscResults.AddRange(Me.PKIHDIPAIHCDMGLCBJKLKKCKEIADOEFLLAOC(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE", "*", searchTerms, scanState.lv, True, Me.KABHIBHPEBFGPHMLEDGIGOHCPLEKENHLKBMM))
                For Each userSid As String In userSids
                    If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                        Return emptyResults
                    End If
                    miscResults.AddRange(Me.PKIHDIPAIHCDMGLCBJKLKKCKEIADOEFLLAOC(RegistryClasses.HKEY_USERS, $"{userSid}\SOFTWARE", "*", searchTerms, scanState.lv, True, Me.KABHIBHPEBFGPHMLEDGIGOHCPLEKENHLKBMM))
                Next
                If Me.NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                    Return emptyResults
                End If
                ' The per-user search takes the final path set and the SID list.
                Dim userResults As List(Of RegistryResult) = Me.GMNBIDDFCFBOPGFJONFONENMFMAIEPIJODCD(scanState.lv, userSids)
                Dim allResults As New List(Of RegistryResult)()
                ' Each product entry is copied as a bare key with empty value fields and
                ' DeleteEntireFolder set, ordered by Key, so the whole key is marked rather than
                ' single values.
                allResults.AddRange(productEntries.Select(Function(bcc) New RegistryResult(bcc.Hkey, bcc.SubKey, bcc.Key, "", "", False, "") With {
                    .DeleteEntireFolder = True
                }).OrderBy(Function(bcd) bcd.Key).ToList())
                ' Categories are appended in a fixed order. Within each category, the order set by
                ' the earlier sorting holds.
                allResults.AddRange(typeLibResults)
                allResults.AddRange(interfaceResults)
                allResults.AddRange(clsidResults)
                allResults.AddRange(classResults)
                allResults.AddRange(fileAssociationResults)
                allResults.AddRange(shellExResults)
                allResults.AddRange(applicationResults)
                allResults.AddRange(installerFolderResults)
                allResults.AddRange(scanState.lz)
                allResults.AddRange(taskResults)
                allResults.AddRange(installerResults)
                allResults.AddRange(miscResults)
                allResults.AddRange(userResults)
                allResults.AddRange(shellExtensionResults)
                allResults.AddRange(eventLogResults)
                ' The caller's list receives the final path set before the state set is cleared.
                ' Doing these steps in the reverse order would hand back an empty list.
                paths.Clear()
                paths.AddRange(scanState.lv)
                scanState.lv.Clear()
                Return allResults
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try

            Return New List(Of RegistryResult)()
        End Function

    End Class

End Namespace
