' Finds registry entries left behind by uninstalled applications and returns them as
' RegistryResult items, either whole keys (DeleteEntireFolder) or single values.
' GetRegistryLeftovers runs the scan in stages. It starts from the apps' Windows Installer product
' codes and the caller's paths and gathers components and upgrade codes. It then derives TypeLib,
' CLSID, interface, class, file-extension, scheduled-task, run-key, uninstall and broad SOFTWARE
' matches, and each stage feeds the keys or paths found so far into the next. The private helpers
' are recursive, often parallel, searches by key name, value name or value data that poll the
' cancellation token GetRegistryLeftovers keeps in a field. Errors inside the helpers are logged
' through ErrorLog and leave whatever was gathered before the error, and at the end the caller's
' path list is replaced with the filtered path set.
Imports System.Collections.Concurrent
Imports System.Threading
Imports Bootstrap
Imports ErrorHandling
Imports ExclusionRules
Imports AlteRix
Imports AlteRix.Library

Namespace LeftoverScanning
    ''' <summary>
    ''' Between calls the scanner holds only the ignore-prefix list and the current token; all scan
    ''' results live in locals of GetRegistryLeftovers and in the helpers' own collections.
    ''' </summary>
    Friend Class LeftoverScanner
        ''' <summary>
        ''' Key-path prefixes below which the broad SOFTWARE scan stops descending. Entries are
        ''' relative to the root passed to GetByKeyNameOrValue, so HKLM paths appear in plain form
        ''' and per-user paths start with the SID, matching the HKEY_USERS scans.
        ''' </summary>
        Private ReadOnly _ignoredKeys As List(Of String)
        ''' <summary>
        ''' Assigned at the start of each GetRegistryLeftovers call; the search helpers poll this
        ''' field instead of taking a token, so it must be set before any of them runs.
        ''' </summary>
        Private _cancellationToken As CancellationToken

        ''' <summary>
        ''' Builds the ignore list once, so it only covers users that ExceptionChecker.UserSids
        ''' lists at construction. A SID that GetUserSids finds later but that is absent from that
        ''' list gets no per-user prefixes.
        ''' </summary>
        Public Sub New()
            _ignoredKeys = New List(Of String)()
            _ignoredKeys.Add("SOFTWARE\Wow6432Node\Classes")
            _ignoredKeys.Add("SOFTWARE\Classes")
            _ignoredKeys.Add("SOFTWARE\Microsoft\Windows NT")
            _ignoredKeys.Add("SOFTWARE\Wow6432Node\Microsoft\Windows NT")
            ' Because matching is by prefix, this entry already covers SOFTWARE\Microsoft\Windows
            ' NT and every other key beneath it.
            _ignoredKeys.Add("SOFTWARE\Microsoft")
            _ignoredKeys.Add("SOFTWARE\Wow6432Node\Microsoft")

            ' The per-user forms start with the bare SID because the user scans pass subkeys such
            ' as SID\SOFTWARE under HKEY_USERS.
            For Each u As String In ExceptionChecker.UserSids
                _ignoredKeys.Add(u & "\SOFTWARE\Wow6432Node\Classes")
                _ignoredKeys.Add(u & "\SOFTWARE\Classes")
                _ignoredKeys.Add(u & "\SOFTWARE\Wow6432Node\Microsoft")
                _ignoredKeys.Add(u & "\SOFTWARE\Microsoft")
            Next
        End Sub

        ''' <summary>
        ''' Reports whether a .dll path has a SharedDlls reference count above 1 in either the
        ''' native or the Wow6432Node view. For example, a count of 2 returns True and a count of 1
        ''' returns False.
        ''' </summary>
        Private Function IsSharedDllWithReferenceCount(path As String) As Boolean
            ' Null, empty and non-DLL paths are never treated as shared, so folders and other file
            ' types pass this part of the component filter.
            If String.IsNullOrEmpty(path) Then Return False

            If Not path.EndsWith(".dll", StringComparison.OrdinalIgnoreCase) Then Return False

            ' A failed registry read is logged, and the path is then treated as not shared.
            Try
                ' Looks up the value whose name is the full file path itself; the native view is
                ' checked first and a hit there skips the Wow6432Node lookup.
                If SmartyUtils.ToInt(SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Microsoft\Windows\CurrentVersion\SharedDlls", path, "", False)) > 1 Then Return True

                If SmartyUtils.ToInt(SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\SharedDlls", path, "", False)) > 1 Then
                    Return True
                End If
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try

            Return False
        End Function

        ''' <summary>
        ''' Lists the hives under HKEY_USERS except .DEFAULT and the classes hives whose names end
        ''' in _Classes, so each entry is a profile root that can be extended to SID\SOFTWARE.
        ''' </summary>
        Public Shared Function GetUserSids() As List(Of String)
            Return SmartyRegistry.EnumerateSections(RegistryClasses.HKEY_USERS,
                "").Where(Function(k) k <> ".DEFAULT" AndAlso Not k.EndsWith("_Classes")).ToList()
        End Function

        ''' <summary>
        ''' Runs the whole scan for the given apps. componentsLocations is both input and output: it
        ''' is replaced by the filtered path set. A cancelled scan, or one that hits an exception,
        ''' returns an empty list, so partial stage results are never handed back.
        ''' </summary>
        Public Function GetRegistryLeftovers(apps As List(Of SmartyApp), componentsLocations As List(Of String),
                                             cancellationToken As CancellationToken) As List(Of RegistryResult)
            ' Must come first, because the upgrade-code and component searches just below already
            ' poll the field.
            _cancellationToken = cancellationToken

            Try
                ' Working path set, case-insensitive and without empty entries. It grows with
                ' component and task-file paths, shrinks by shared DLLs and FilterComponents, and
                ' is written back to componentsLocations at the end.
                Dim componentPaths As HashSet(Of String) = New HashSet(Of String)(
                    componentsLocations.Where(Function(l) Not String.IsNullOrEmpty(l)), StringComparer.OrdinalIgnoreCase)

                ' Read fresh from HKEY_USERS for this scan, unlike the ExceptionChecker SID list
                ' that the constructor and GetComponents use.
                Dim userSids As List(Of String) = GetUserSids()

                ' Get by app properties
                Dim appsKeys As List(Of String) = apps.Where(Function(k) SmartyUtils.IsGUID(k.Key)).Select(Function(app) AppDiscovery.CompressGuid(app.Key.ToUpperInvariant())).ToList()

                ' Collects product, feature and upgrade-code results for every GUID-keyed app; the
                ' sibling-product step below reads its value names.
                Dim upgradeCodesResults As New List(Of RegistryResult)()
                ' Locations where a product's compressed code appears as a subkey name; the
                ' per-user UserData entries are appended below.
                Dim extensions As New List(Of KeyValuePair(Of RegistryClasses, String)) From {
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Classes\Installer\Products"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Classes\Installer\Features")
                }

                ' Each user's UserData Products key lives under HKEY_LOCAL_MACHINE, so the root
                ' stays HKLM and the SID is embedded in the path.
                extensions.AddRange(userSids.Select(Function(userSid) _
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\" & userSid & "\Products")))

                ' Apps whose keys are not GUIDs contribute nothing here, since appsKeys only holds
                ' compressed GUID keys.
                If appsKeys.Any() Then
                    ' Remove leftovers from registry upgrade codes
                    For Each appKey As String In appsKeys.Where(Function(k) Not String.IsNullOrEmpty(k))
                        ' Exit For keeps the results gathered so far; the cancellation check after
                        ' the loop then returns the empty list anyway.
                        If _cancellationToken.IsCancellationRequested Then Exit For

                        ' Adds a whole-key result for each Products, Features or UserData location
                        ' that has a subkey named by the compressed code.
                        upgradeCodesResults.AddRange(GetRegistryResultFromPath(extensions, appKey))
                        ' Matches the value name exactly (valueIsPath False) and searches
                        ' recursively through the upgrade-code subkeys. With both whole-key flags
                        ' set, a subkey holding only this product's value becomes a whole-key
                        ' result; otherwise only the value is reported, and the sibling-product
                        ' step below relies on that difference.
                        upgradeCodesResults.AddRange(GetByValueName(RegistryClasses.HKEY_LOCAL_MACHINE,
                            "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UpgradeCodes",
                            New HashSet(Of String)({appKey}, StringComparer.OrdinalIgnoreCase), True, False, True, True))
                        ' Same search in the Classes view of the upgrade codes.
                        upgradeCodesResults.AddRange(GetByValueName(RegistryClasses.HKEY_LOCAL_MACHINE,
                            "SOFTWARE\Classes\Installer\UpgradeCodes",
                            New HashSet(Of String)({appKey}, StringComparer.OrdinalIgnoreCase), True, False, True, True))
                    Next
                End If

                ' Never filled; it is returned on every cancellation, so a cancelled scan yields
                ' no results.
                Dim resultsAux As New List(Of RegistryResult)()
                If _cancellationToken.IsCancellationRequested Then Return resultsAux

                ' Get components of installers
                Dim componentsRegLocations As List(Of RegistryResult) = GetComponents(appsKeys)

                ' Component paths that other products sharing an upgrade code also register; these
                ' are kept out of componentPaths.
                Dim matchedComponentValues As New List(Of String)()
                ' Compressed codes of those other products, read from upgrade-code keys that also
                ' list one of the apps.
                Dim appInfoOnRegistryLeftovers As New List(Of String)()

                ' Only value-level results qualify here. A non-empty ValueName means the
                ' upgrade-code key held more than one product, for example this app's code and
                ' another product's code, so the other product may still be installed.
                For Each folderComponent As RegistryResult In upgradeCodesResults.Where(Function(r) Not String.IsNullOrEmpty(r.ValueName) AndAlso SmartyUtils.ContainsNoCase(r.SubKey, "installer\upgradecodes"))

                    Dim folderComponentReal As RegistryResult = folderComponent

                    If _cancellationToken.IsCancellationRequested Then Return resultsAux

                    ' Adds every value name in that key except the app's own, which leaves the
                    ' compressed codes of the sibling products.
                    appInfoOnRegistryLeftovers.AddRange(SmartyRegistry.EnumRegValues(
                        folderComponentReal.Hkey, folderComponentReal.SubKey).Where(Function(v) _
                        Not folderComponentReal.ValueName.Equals(v)))
                Next

                If appInfoOnRegistryLeftovers.Any() Then
                    ' Removes duplicates and drops any code that belongs to an app being scanned,
                    ' so only outside products remain.
                    appInfoOnRegistryLeftovers = appInfoOnRegistryLeftovers.Distinct().Where(Function(c) _
                        Not appsKeys.Contains(c)).ToList()

                    ' Reads those products' components from the same UserData Components keys used
                    ' for the apps' own components.
                    Dim componentsFromCodeInfo As List(Of RegistryResult) = GetComponents(appInfoOnRegistryLeftovers)

                    ' A path registered both by the apps and by a sibling product is recorded. For
                    ' example, a DLL listed by this app and by another product lands in
                    ' matchedComponentValues and is therefore not added to componentPaths below.
                    For Each component As RegistryResult In componentsFromCodeInfo
                        If _cancellationToken.IsCancellationRequested Then Return resultsAux

                        ' If there is a component with the same value
                        If componentsRegLocations.Any(Function(c) component.ValueValue.Equals(c.ValueValue)) Then
                            matchedComponentValues.Add(component.ValueValue)
                        End If
                    Next
                End If

                ' Uncompressed app keys, compared case-insensitively; used for the vendor-folder
                ' check and for matching Uninstall subkey names.
                Dim appsKeysList As HashSet(Of String) = New HashSet(Of String)(apps.Select(Function(a) a.Key),
                                                                                StringComparer.OrdinalIgnoreCase)

                ' Adds the apps' own component paths, skipping short ones (five characters or
                ' fewer), exceptions, paths shared with sibling products, vendor-level folders and
                ' DLLs still referenced elsewhere. Sorting by length only affects the order in
                ' which paths are added to the set.
                If componentsRegLocations.Any() Then
                    ' Add components
                    componentsRegLocations.Select(Function(c) c.ValueValue).Where(Function(c) _
                        Not String.IsNullOrEmpty(c) AndAlso c.Length > 5 AndAlso
                        Not ExceptionChecker.FileItemIsException(c, True, False) AndAlso
                        Not matchedComponentValues.Contains(c) AndAlso
                        Not AppDiscovery.IsVendorLevelFolder(appsKeysList, c) AndAlso
                        Not IsSharedDllWithReferenceCount(c)).OrderBy(Function(c) c.Length).ToList().ForEach(
                        Sub(c) componentPaths.Add(c))
                ElseIf Not componentPaths.Any() AndAlso Not apps.Any() Then
                    ' With no components, no caller paths and no apps there is nothing to match
                    ' against, so the scan ends with no results.
                    Return New List(Of RegistryResult)()
                End If

                If _cancellationToken.IsCancellationRequested Then Return resultsAux

                ' Concurrent dictionary because it will be populated during Parallel execution
                Dim typeLibResults As New ConcurrentDictionary(Of RegistryResult, Byte)()
                ' TypeLib roots: the machine classes view plus each user's classes under
                ' HKEY_USERS.
                Dim typeLibsRecursive As New List(Of KeyValuePair(Of RegistryClasses, String)) From {
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Classes\TypeLib")
                }
                typeLibsRecursive.AddRange(userSids.Select(Function(userSid) _
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS,
                        userSid & "\SOFTWARE\Classes\TypeLib")))

                ' Roots run in parallel (up to four) and GetTypeLibKeys runs in parallel again
                ' inside each root, so results go into a ConcurrentDictionary used as a set.
                ' state.Stop only prevents further roots from starting.
                Parallel.ForEach(typeLibsRecursive, New ParallelOptions With {
                                     .MaxDegreeOfParallelism = 4
                                 },
                                 Sub(keyValuePair, state)
                                     If _cancellationToken.IsCancellationRequested Then
                                         state.Stop()
                                     Else
                                         ' Classes and ClassesForUser
                                         GetTypeLibKeys(keyValuePair.Key, keyValuePair.Value, componentPaths, typeLibResults)
                                     End If
                                 End Sub)

                ' Dictionary keys come out unordered, so the results are sorted by TypeLib subkey
                ' name to give a stable order.
                Dim filteredTypeLibs As List(Of RegistryResult) = typeLibResults.Keys.OrderBy(Function(r) r.Key).ToList()
                ' Plain TypeLib GUID names; GetClsidKeys compares each CLSID's TypeLib default
                ' value against this list.
                Dim typeLibKeyList As List(Of String) = filteredTypeLibs.Select(Function(c) c.Key).ToList()

                ' CLSID roots in both the native and the Wow6432Node classes views, for the
                ' machine and for each user.
                Dim clsidsRecursive As New List(Of KeyValuePair(Of RegistryClasses, String)) From {
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Classes\CLSID"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Classes\Wow6432Node\CLSID")
                }
                clsidsRecursive.AddRange(userSids.Select(Function(userSid) _
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS,
                        userSid & "\SOFTWARE\Classes\CLSID")))
                clsidsRecursive.AddRange(userSids.Select(Function(userSid) _
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS,
                        userSid & "\SOFTWARE\Classes\Wow6432Node\CLSID")))

                Dim clsidResults As New ConcurrentDictionary(Of RegistryResult, Byte)()

                ' Same parallel pattern as the TypeLib pass. It has to run second because
                ' GetClsidKeys needs typeLibKeyList.
                Parallel.ForEach(clsidsRecursive, New ParallelOptions With {
                                     .MaxDegreeOfParallelism = 4
                                 },
                                 Sub(keyValuePair, state)
                                     ' Classes
                                     If _cancellationToken.IsCancellationRequested Then
                                         state.Stop()
                                     Else
                                         GetClsidKeys(keyValuePair.Key, keyValuePair.Value,
                                                      typeLibKeyList, componentPaths, clsidResults)
                                     End If
                                 End Sub)

                ' Sorted by full subkey path for a stable order; this list is reused for the AppID
                ' lookup and for the final output.
                Dim filteredClsid As List(Of RegistryResult) = clsidResults.Keys.OrderBy(Function(k) k.SubKey).ToList()

                ' Holds the matched CLSID names together with the TypeLib names, compared
                ' case-insensitively. Interfaces, classes, shellex handlers and Shell Extensions
                ' values are all matched against it.
                Dim typeLibKeys As HashSet(Of String) = New HashSet(Of String)(filteredClsid.Select(Function(c) c.Key).Union(
                    typeLibKeyList), StringComparer.OrdinalIgnoreCase)

                ' Only the machine-wide Interface key is searched.
                Dim interfaces As List(Of RegistryResult) = GetInterfaces(RegistryClasses.HKEY_LOCAL_MACHINE,
                    "SOFTWARE\Classes\Interface", typeLibKeys)

                ' Cancellation is checked before the class scans, which walk every subkey of the
                ' Classes roots.
                If _cancellationToken.IsCancellationRequested Then Return resultsAux

                If _cancellationToken.IsCancellationRequested Then Return resultsAux

                ' Finds Applications subkeys whose open command starts with a component path; the
                ' call is non-recursive, so only direct subkeys are checked.
                Dim classesSecondaryResult As List(Of RegistryResult) = GetByShellOpenCommandValue(
                    RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Applications", componentPaths, False)

                ' Finds class keys tied to a matched CLSID or TypeLib, or whose open command or
                ' icon points into componentPaths. The same search is repeated below for each
                ' user's classes.
                Dim classesMain As List(Of RegistryResult) = GetClasses(RegistryClasses.HKEY_LOCAL_MACHINE,
                    "SOFTWARE\Classes", typeLibKeys, componentPaths)

                ' Each user's Classes root is scanned the same way, with cancellation checked
                ' between users.
                For Each userSid As String In userSids
                    If _cancellationToken.IsCancellationRequested Then Return resultsAux

                    classesMain.AddRange(GetClasses(RegistryClasses.HKEY_USERS,
                        userSid & "\SOFTWARE\Classes", typeLibKeys, componentPaths))
                Next

                ' Sorted with RegistryResult's own ordering, so the combined machine and user list
                ' has a stable order.
                classesMain = classesMain.OrderBy(Function(c) c).ToList()

                ' This combined list is used only for the file-extension search; its two parts are
                ' added to the output separately.
                Dim classes As List(Of RegistryResult) = New List(Of RegistryResult)()

                classes.AddRange(classesSecondaryResult)
                classes.AddRange(classesMain)

                ' Cleaned display names. They are passed to the extension search and also become
                ' exact subkey names for the broad SOFTWARE scan.
                Dim appNames As List(Of String) = New List(Of String)()

                For Each app As SmartyApp In apps
                    appNames.Add(AppDiscovery.GetCleanAppName(app.Name, False, app.Publisher))
                Next

                ' Finds extension keys under the machine classes that point at one of the found
                ' classes; each user's classes and Explorer FileExts keys follow.
                Dim extensionsMachine As List(Of RegistryResult) = GetFileExtensions(RegistryClasses.HKEY_LOCAL_MACHINE,
                    "SOFTWARE\Classes", classes, appNames)

                For Each userSid As String In userSids
                    If _cancellationToken.IsCancellationRequested Then Return resultsAux

                    extensionsMachine.AddRange(GetFileExtensions(RegistryClasses.HKEY_USERS,
                        userSid & "\SOFTWARE\Classes", classes, appNames))
                    extensionsMachine.AddRange(GetFileExtensions(RegistryClasses.HKEY_USERS,
                        userSid & "\Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts", classes, appNames))
                Next

                If _cancellationToken.IsCancellationRequested Then Return resultsAux

                ' Finds shellex handlers under * and Directory whose default value contains a
                ' matched CLSID or TypeLib name. Because the default value (empty name) is the one
                ' read, each hit becomes a whole-key result.
                Dim shellExt As List(Of RegistryResult) =
                        GetByValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\*\shellex", typeLibKeys, "",
                                   True, False)
                shellExt.AddRange(
                    GetByValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Directory", typeLibKeys, "", True, False))

                If _cancellationToken.IsCancellationRequested Then Return resultsAux

                ' Installer\Folders value names are folder paths, matched by prefix against
                ' component paths converted through SmartyFiles.GetPath. Short entries (six
                ' characters or fewer) and .lnk shortcuts are left out first, and exceptions are
                ' dropped after the conversion.
                Dim installerFolders As List(Of RegistryResult) = GetByValueName(
                    CType(Microsoft.Win32.RegistryHive.LocalMachine, RegistryClasses),
                    "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\Folders",
                    New HashSet(Of String)(componentPaths.Where(Function(s) _
                        s.Length > 6 AndAlso Not s.EndsWith(".lnk", StringComparison.InvariantCultureIgnoreCase)).Select(
                        Function(s) SmartyFiles.GetPath(s, True)).Where(
                        Function(path) Not ExceptionChecker.FileItemIsException(path, True, False)),
                        StringComparer.OrdinalIgnoreCase), False, True, False, False)

                ' Sorted by folder path for a stable output order.
                installerFolders = installerFolders.OrderBy(Function(f) f.ValueName).ToList()

                If _cancellationToken.IsCancellationRequested Then Return resultsAux

                ' Getting shared dlls
                ' Some of the shared dlls may be in use by other apps
                Dim sharedDllResults As List(Of RegistryResult) = GetByValueName(RegistryClasses.HKEY_LOCAL_MACHINE,
                    "SOFTWARE\Microsoft\Windows\CurrentVersion\SharedDlls", componentPaths, False, True, False, False)
                ' Both registry views of SharedDlls are searched by value-name prefix, and each
                ' hit is a single value rather than a whole key.
                sharedDllResults.AddRange(GetByValueName(RegistryClasses.HKEY_LOCAL_MACHINE,
                    "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\SharedDlls", componentPaths, False, True, False, False))

                Dim sharedDllsInUse As New List(Of RegistryResult)()

                ' A DLL whose reference count is still above 1 is used by another install. Its
                ' result is dropped and its path leaves componentPaths, so later stages and the
                ' caller's file list skip it. For example, a count of 3 keeps the DLL, while a
                ' count of 1 lets it be removed.
                For Each sharedDll As RegistryResult In sharedDllResults
                    If SmartyUtils.ToInt(SmartyRegistry.GetRegValue(sharedDll.Hkey, sharedDll.SubKey, sharedDll.ValueName, "", False)) > 1 Then
                        sharedDllsInUse.Add(sharedDll)
                        componentPaths.Remove(sharedDll.ValueName)
                    End If
                Next

                ' The results are removed after the loop because the list cannot change while it
                ' is being enumerated.
                sharedDllsInUse.ForEach(Sub(d) sharedDllResults.Remove(d))

                ' Value names here are matched exactly and case-insensitively against the CLSID
                ' and TypeLib names, through all subkeys; each hit is a single value.
                Dim sharedDllKeys As List(Of RegistryResult) = GetByValueName(RegistryClasses.HKEY_LOCAL_MACHINE,
                    "SOFTWARE\Microsoft\Windows\CurrentVersion\Shell Extensions", typeLibKeys, True, False, False, False)
                ' Finds task cache entries whose Actions data contains a component path, each
                ' reported as a whole task key. The task key name is the id used for the Boot,
                ' Logon, Plain and Tree lookups below.
                Dim tasks As List(Of RegistryResult) = GetByValue(RegistryClasses.HKEY_LOCAL_MACHINE,
                    "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Tasks", componentPaths, "Actions",
                    True, True)

                ' Each matched task's Path value names its file relative to
                ' SpecialFolders.WindowsSystem plus \Tasks; for example, Path \Vendor\Update maps
                ' to that folder's Tasks\Vendor\Update. Task files that exist join componentPaths.
                For Each task As String In tasks.Select(Function(taskEntry) SmartyRegistry.GetRegValue(
                    taskEntry.Hkey, taskEntry.SubKey, "Path", "", False)).Where(Function(path) Not String.IsNullOrEmpty(path))
                    Dim taskPath As String = SpecialFolders.WindowsSystem & "\Tasks" & task
                    If SmartyFiles.PathExists(taskPath) Then
                        componentPaths.Add(taskPath)
                    End If
                Next

                ' Ids of the matched tasks, used to find the same task in the other task cache
                ' indexes.
                Dim regKeysFromTasks As HashSet(Of String) = New HashSet(Of String)(tasks.Select(Function(t) t.Key),
                    StringComparer.OrdinalIgnoreCase)

                ' Whole subkeys in the Boot index whose name starts with a task id; the Logon and
                ' Plain indexes are searched the same way.
                tasks.AddRange(GetByKeyName(RegistryClasses.HKEY_LOCAL_MACHINE,
                    "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Boot", regKeysFromTasks, False, True))
                tasks.AddRange(GetByKeyName(RegistryClasses.HKEY_LOCAL_MACHINE,
                    "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Logon", regKeysFromTasks, False, True))
                tasks.AddRange(GetByKeyName(RegistryClasses.HKEY_LOCAL_MACHINE,
                    "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Plain", regKeysFromTasks, False, True))
                ' Tree entries are matched through an id value that contains a task id, searched
                ' recursively, with each hit reported as a whole key.
                tasks.AddRange(GetByValue(RegistryClasses.HKEY_LOCAL_MACHINE,
                    "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Tree", regKeysFromTasks, "id",
                    True, True))

                Dim evKeyPath As String = "SYSTEM\CurrentControlSet\Services\EventLog"
                ' Event log sources whose EventMessageFile contains a component path, searched
                ' recursively through every log, with each hit reported as a whole key.
                Dim eventMessageFile As List(Of RegistryResult) = GetByValue(RegistryClasses.HKEY_LOCAL_MACHINE,
                    evKeyPath, componentPaths, "EventMessageFile", True, True)

                If _cancellationToken.IsCancellationRequested Then Return resultsAux

                ' Keys whose value data can name a program path: control panel applets, Run
                ' entries and firewall rules. Per-user Run keys are appended below.
                Dim runKeys As New List(Of KeyValuePair(Of RegistryClasses, String)) From {
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Microsoft\Windows\CurrentVersion\Control Panel\Cpls"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SYSTEM\CurrentControlSet\Services\SharedAccess\Parameters\FirewallPolicy\FirewallRules"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SYSTEM\CurrentControlSet\Services\SharedAccess\Parameters\FirewallPolicy\RestrictedServices\AppIso\FirewallRules"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SYSTEM\CurrentControlSet\Services\SharedAccess\Parameters\FirewallPolicy\StandardProfile\AuthorizedApplications\List")
                }

                ' Per-user keys in which the value names, not the data, are program paths.
                Dim runUserKeys As New List(Of KeyValuePair(Of RegistryClasses, String))()

                For Each userSid As String In userSids
                    If _cancellationToken.IsCancellationRequested Then Return resultsAux

                    runKeys.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS,
                        userSid & "\SOFTWARE\Microsoft\Windows\CurrentVersion\Run"))
                    runKeys.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS,
                        userSid & "\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run"))

                    runUserKeys.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS,
                        userSid &
                        "\SOFTWARE\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Compatibility Assistant\Persisted"))
                    runUserKeys.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS,
                        userSid &
                        "\SOFTWARE\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Compatibility Assistant\Store"))
                    runUserKeys.Add(
                        New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS,
                            userSid &
                            "\SOFTWARE\Classes\Local Settings\Software\Microsoft\Windows\Shell\MuiCache"))
                Next

                ' Non-recursive value search: every value of each key and of its direct subkeys
                ' whose data contains a component path is reported as a single value.
                Dim appsLeftovers As List(Of RegistryResult) = GetByValue(runKeys, componentPaths, "*", False, True, False)
                Dim appPaths As New List(Of KeyValuePair(Of RegistryClasses, String)) From {
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths")
                }

                ' App Paths entries are reported as whole keys once any value in them contains a
                ' component path.
                appsLeftovers.AddRange(GetByValue(appPaths, componentPaths, "*", False, True, True))

                ' Installer\Assemblies subkey names are compared with component paths whose
                ' backslashes are turned into pipes, for example C:\App\x.dll becomes
                ' C:|App|x.dll, and are matched as name prefixes.
                appsLeftovers.AddRange(GetByKeyName(CType(Microsoft.Win32.RegistryHive.LocalMachine, RegistryClasses),
                     "SOFTWARE\Classes\Installer\Assemblies",
                     New HashSet(Of String)(componentPaths.Select(Function(c) c.Replace("\", "|")), StringComparer.OrdinalIgnoreCase),
                     False, True))

                ' Value names starting with a component path are reported one by one.
                For Each runUserKey As KeyValuePair(Of RegistryClasses, String) In runUserKeys
                    ' Valuenames match
                    appsLeftovers.AddRange(GetByValueName(runUserKey.Key, runUserKey.Value, componentPaths, False,
                                                        True, False, False))
                Next

                ' Get old uninstall hklm 32 and 64 bits
                appsLeftovers.AddRange(GetByKeyName(RegistryClasses.HKEY_LOCAL_MACHINE,
                    "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall", appsKeysList, False, True))
                ' Together with the native-view search above, this reports, as whole keys,
                ' Uninstall subkeys whose name starts with an app key, in both registry views.
                appsLeftovers.AddRange(GetByKeyName(RegistryClasses.HKEY_LOCAL_MACHINE,
                    "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall", appsKeysList, False, True))

                ' AppId values read from the matched CLSIDs, without empty entries or duplicates.
                Dim appCode As List(Of String) = filteredClsid.Where(Function(clsid) Not String.IsNullOrEmpty(clsid.AppId)).Select(Function(clsid) clsid.AppId).Distinct().ToList()

                If appCode.Any() Then
                    ' Finds AppID subkeys named by one of those ids, or whose AppID value matches
                    ' one. The empty location set limits matching to the ids themselves, and the
                    ' search is not recursive.
                    appsLeftovers.AddRange(GetByKeyNameOrValue(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Classes\AppID", "AppID", appCode,
                        New HashSet(Of String)(StringComparer.OrdinalIgnoreCase), False, Nothing))
                End If

                If _cancellationToken.IsCancellationRequested Then Return resultsAux

                ' Names for the broad SOFTWARE scan: TypeLib and CLSID names, class names, the
                ' caller's original paths, cleaned app names, and each app's raw name and key.
                Dim leftoversLocations As List(Of String) = New List(Of String)()

                leftoversLocations.AddRange(typeLibKeys)
                leftoversLocations.AddRange(classesMain.Select(Function(c) c.Key).ToList())
                leftoversLocations.AddRange(componentsLocations)
                leftoversLocations.AddRange(appNames.Where(Function(a) Not String.IsNullOrEmpty(a)))

                For Each app As SmartyApp In apps
                    leftoversLocations.Add(app.Name)
                    leftoversLocations.Add(app.Key)
                Next

                ' Entries shorter than five characters are dropped, so, for example, a
                ' three-letter app name never takes part in the scan.
                leftoversLocations = leftoversLocations.Where(Function(m) m.Length >= 5).ToList()

                ' This must run after the shared DLL and task steps, which edit componentPaths. It
                ' must also run before the broad SOFTWARE scans, which use the narrowed set.
                ' Registry-coded component paths are kept aside for
                ' GetRegistryLocationsFromComponents, since the filter keeps only drive paths.
                Dim registryComponentPaths As HashSet(Of String) = New HashSet(Of String)(
                    componentPaths.Where(Function(c) GetRegistryClassFromComponentPath(c).HasValue), StringComparer.OrdinalIgnoreCase)
                ' After this call, componentPaths holds only drive paths, with files folded into
                ' their folder when more than 60% of that folder's files are components. This
                ' narrowed set feeds the SOFTWARE scans and is what the caller gets back.
                componentPaths = FilterComponents(componentPaths)

                ' Recursive walk of HKLM\SOFTWARE that checks subkey names and all values, and
                ' stops descending below the _ignoredKeys prefixes.
                appsLeftovers.AddRange(
                    GetByKeyNameOrValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE", "*", leftoversLocations,
                                        componentPaths, True, _ignoredKeys))

                ' Same scan for each user's SOFTWARE key, where the SID-prefixed ignore entries
                ' take effect.
                For Each userSid As String In userSids
                    If _cancellationToken.IsCancellationRequested Then Return resultsAux

                    appsLeftovers.AddRange(
                        GetByKeyNameOrValue(RegistryClasses.HKEY_USERS, userSid & "\SOFTWARE", "*",
                                            leftoversLocations, componentPaths, True, _ignoredKeys))
                Next

                If _cancellationToken.IsCancellationRequested Then Return resultsAux

                ' Registry key paths recorded as installer components, resolved to keys or values
                ' that exist.
                Dim componentsRegLeftovers As List(Of RegistryResult) = GetRegistryLocationsFromComponents(
                    registryComponentPaths, userSids)

                Dim resultWithComponentsAndLeftovers As List(Of RegistryResult) = New List(Of RegistryResult)()

                ' Each component's own UserData Components key becomes a whole-key result; the
                ' path value used for matching is dropped here.
                resultWithComponentsAndLeftovers.AddRange(componentsRegLocations.Select(Function(c) _
                    New RegistryResult(c.Hkey, c.SubKey, c.Key, "", "", False, "") With {.DeleteEntireFolder = True}).OrderBy(Function(c) c.Key).ToList())
                ' The output order follows the stages, and no duplicates are removed across
                ' stages.
                resultWithComponentsAndLeftovers.AddRange(filteredTypeLibs)
                resultWithComponentsAndLeftovers.AddRange(interfaces)
                resultWithComponentsAndLeftovers.AddRange(filteredClsid)
                resultWithComponentsAndLeftovers.AddRange(classesMain)
                resultWithComponentsAndLeftovers.AddRange(extensionsMachine)
                resultWithComponentsAndLeftovers.AddRange(shellExt)
                resultWithComponentsAndLeftovers.AddRange(classesSecondaryResult)
                resultWithComponentsAndLeftovers.AddRange(installerFolders)
                resultWithComponentsAndLeftovers.AddRange(sharedDllResults)
                resultWithComponentsAndLeftovers.AddRange(tasks)
                resultWithComponentsAndLeftovers.AddRange(upgradeCodesResults)
                resultWithComponentsAndLeftovers.AddRange(appsLeftovers)
                resultWithComponentsAndLeftovers.AddRange(componentsRegLeftovers)
                resultWithComponentsAndLeftovers.AddRange(sharedDllKeys)
                resultWithComponentsAndLeftovers.AddRange(eventMessageFile)

                ' componentsLocations is rewritten so the caller works on the narrowed paths:
                ' minus shared DLLs still referenced elsewhere, plus any task files that survived
                ' filtering.
                componentsLocations.Clear()
                componentsLocations.AddRange(componentPaths)
                componentPaths.Clear()

                Return resultWithComponentsAndLeftovers
            Catch ex As Exception
                ' Any failure here discards everything found so far, and the method falls through
                ' to an empty list.
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try

            Return New List(Of RegistryResult)()
        End Function

        ''' <summary>
        ''' Gathers component entries for each compressed product code from every user's UserData
        ''' Components key, using ExceptionChecker's SID list. Empty codes are skipped, and an error
        ''' leaves the list as far as it got.
        ''' </summary>
        Private Function GetComponents(appUninstallKeysCompressed As List(Of String)) As List(Of RegistryResult)
            Dim components As New List(Of RegistryResult)()

            Try
                If appUninstallKeysCompressed.Any() Then

                    For Each appCode As String In appUninstallKeysCompressed.Where(Function(k) _
                        Not String.IsNullOrEmpty(k))

                        For Each sid As String In ExceptionChecker.UserSids
                            components.AddRange(GetComponents(appCode, String.Format(
                                "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\{0}\Components", sid)))
                        Next
                    Next
                End If

            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try

            Return components
        End Function

        ''' <summary>
        ''' Reduces a path set to drive paths. Files are folded into their folder when that folder
        ''' is mostly made of components, and paths inside an already kept folder or marked as
        ''' exceptions are dropped. Registry-coded paths starting with two digits never have a colon
        ''' as their second character, so they never pass.
        ''' </summary>
        Private Function FilterComponents(componentsLocations As HashSet(Of String)) As HashSet(Of String)
            ' Result set, compared case-insensitively; once a folder is added here, every later
            ' path that starts with it is skipped.
            Dim fixedLocations As HashSet(Of String) = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

            Try
                ' It MUST be a HashSet, as it removes duplicate entries.
                Dim filteredLocations As HashSet(Of String) = New HashSet(Of String)(componentsLocations.Where(Function(dir) _
                    Not String.IsNullOrEmpty(dir) AndAlso dir.Length > 5 AndAlso
                    dir.Substring(1, 1) = ":").OrderBy(Function(l) _
                    SmartyFiles.GetDirectoryName(l).Length), StringComparer.OrdinalIgnoreCase)

                ' The set was filled shortest parent folder first. The prefix check below only
                ' drops a path when a folder containing it was added earlier.
                For Each component As String In filteredLocations
                    ' A trailing backslash is trimmed so that C:\App\ and C:\App compare and
                    ' prefix-match the same way.
                    Dim fixedComponent As String = If(component.EndsWith("\", StringComparison.InvariantCulture), component.Substring(0, component.Length - 1), component)
                    Dim isDirectory As Boolean = SmartyFiles.IsDirectory(component)
                    ' For a directory the folder is the path itself; for a file it is the parent
                    ' folder.
                    Dim dirComponent As String = If(isDirectory, fixedComponent, SmartyFiles.GetDirectoryName(component))

                    ' If the dir of this component is not already on the list
                    If String.IsNullOrEmpty(dirComponent) OrElse Not fixedLocations.Contains(dirComponent) Then

                        ' If it is a file (not a key) and is the only file within a folder, remove the file and leave only the folder
                        If Not isDirectory Then
                            ' Counts how many files in the folder are also in the set. For
                            ' example, 4 of 5 gives a ratio of 80, which is above 60, so the
                            ' folder replaces the file; 3 of 5 gives exactly 60 and the file stays
                            ' on its own. A folder holding at most one file also replaces the file
                            ' when the file exists.
                            Dim filesInDir As List(Of String) = SmartyFiles.GetFiles(dirComponent).ToList()
                            Dim filesWithComponents As Integer = filesInDir.Where(Function(file) filteredLocations.Contains(file)).Count()
                            Dim ratio As Double = If(filesWithComponents > 0, filesWithComponents / filesInDir.Count * 100, 0)
                            Dim removeSubitems As Boolean = (filesInDir.Count <= 1 AndAlso SmartyFiles.PathExists(component)) OrElse ratio > 60

                            If Not isDirectory AndAlso removeSubitems Then
                                fixedComponent = dirComponent
                            ElseIf isDirectory AndAlso Not removeSubitems Then
                                Continue For
                            End If
                        End If

                        ' If the dir of this component is not already on the list
                        If String.IsNullOrEmpty(dirComponent) OrElse Not fixedLocations.Contains(dirComponent) Then

                            ' If this component is within a subfolder already added (that was a former component), ignore it
                            If Not fixedLocations.Any(Function(dir) _
                                       fixedComponent.StartsWith(dir, StringComparison.InvariantCultureIgnoreCase)) _
                                       AndAlso Not ExceptionChecker.FileItemIsException(
                                           fixedComponent.Replace("?", String.Empty), True, False) Then
                                ' Added only when no kept folder is a prefix of it and it is not
                                ' an exception, checked with every ? removed. For example, once
                                ' C:\App is kept, C:\App\bin\x.dll is skipped.
                                fixedLocations.Add(fixedComponent)
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
                ' On error, the paths accepted so far are returned.
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try

            Return fixedLocations
        End Function

        ''' <summary>
        ''' Turns registry-coded component paths into results. The leading two-digit code picks the
        ''' root, and the text after the first four characters is the key path; for example,
        ''' 02:\SOFTWARE\Vendor gives HKEY_LOCAL_MACHINE and SOFTWARE\Vendor. CheckTargetKey then
        ''' confirms the key or a value and may move it to another root, and entries it cannot
        ''' confirm are dropped.
        ''' </summary>
        Private Function GetRegistryLocationsFromComponents(components As HashSet(Of String), userSids As List(Of String)) _
            As List(Of RegistryResult)
            Dim componentRegLocations As New List(Of RegistryResult)()

            Try
                ' Only entries starting with a digit can carry a root code; all others are
                ' skipped.
                For Each component As String In components.Where(Function(c) Char.IsDigit(c.Take(1).First()))
                    Dim regClass As RegistryClasses? = GetRegistryClassFromComponentPath(component)

                    If Not regClass.HasValue Then Continue For

                    Dim tKey As String = component.Substring(4)
                    Dim valueName As String = String.Empty
                    Dim registryClass As RegistryClasses = regClass.Value

                    ' registryClass, tKey and valueName are passed by reference, so afterwards
                    ' they hold the resolved root, the key and the optional value name.
                    If CheckTargetKey(registryClass, tKey, valueName, userSids) Then componentRegLocations.Add(
                        New RegistryResult(registryClass, tKey, Nothing, valueName, "", False, ""))
                Next
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try

            Return componentRegLocations
        End Function

        ''' <summary>
        ''' Resolves a component registry path to something that exists, updating the root, key path
        ''' and value name through ByRef. A missing key is retried as parent key plus value name,
        ''' then in the Wow6432Node view. HKEY_CLASSES_ROOT paths move to HKLM\Software\Classes when
        ''' present there, and HKCU or remaining HKCR paths move to the first user hive that has
        ''' them. Returns False when nothing is found.
        ''' </summary>
        Private Function CheckTargetKey(ByRef registryClass As RegistryClasses, ByRef subKey As String,
                                        ByRef valueName As String, userSids As List(Of String)) As Boolean
            Try
                ' Standardized key for searching
                Dim tKey As String = subKey

                ' If key not found (maybe it is a value of a sibling key)
                If Not SmartyRegistry.KeyExists(registryClass, subKey) Then
                    ' Nothing to do
                    If String.IsNullOrEmpty(subKey) Then Return False

                    Dim keyWasFound As Boolean = False
                    ' Tries the last path segment as a value name of the parent key; for example,
                    ' SOFTWARE\Vendor\App\InstallDir becomes key SOFTWARE\Vendor\App with value
                    ' InstallDir.
                    Dim value As String = tKey.Substring(tKey.LastIndexOf("\", StringComparison.Ordinal) + 1)

                    If tKey.Contains("\") Then tKey = tKey.Substring(0, tKey.LastIndexOf("\", StringComparison.Ordinal))

                    ' If not found, try the 32-bit key
                    If Not SmartyRegistry.KeyExists(registryClass, tKey) AndAlso subKey.StartsWith("Software",
                                                                                                    StringComparison.InvariantCultureIgnoreCase) _
                                                                         AndAlso subKey.Contains("\") Then _
                        tKey = "SOFTWARE\Wow6432Node" & tKey.Substring(subKey.IndexOf("\", StringComparison.Ordinal))

                    ' Possible extension: has a value name
                    If Not SmartyRegistry.KeyExists(registryClass, tKey) Then
                        ' Neither view has the parent key, so the path is restored and the method
                        ' returns False just below.
                        tKey = subKey

                    Else
                        ' The last segment becomes the reported value name, and the key found is
                        ' the parent, possibly in the Wow6432Node view such as
                        ' SOFTWARE\Wow6432Node\Vendor\App.
                        valueName = value
                        keyWasFound = True
                    End If

                    ' If target key is not found
                    If Not keyWasFound Then Return False
                End If

                ' Convert HKCR/Classes registry keys to HKLM/SOFTWARE
                If registryClass = RegistryClasses.HKEY_CLASSES_ROOT AndAlso
                   SmartyRegistry.KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, "Software\Classes\" & tKey) Then

                    ' A class key that also exists under HKLM\Software\Classes is reported there,
                    ' and subKey is updated for the caller.
                    registryClass = RegistryClasses.HKEY_LOCAL_MACHINE
                    tKey = "Software\Classes\" & tKey
                    subKey = tKey

                    Return True
                End If

                ' Paths under HKCU, and HKCR paths not found in HKLM, are probed in each scanned
                ' user hive; the first hive that has the key wins, and the entry is dropped if
                ' none does.
                If registryClass = RegistryClasses.HKEY_CURRENT_USER OrElse registryClass =
                    RegistryClasses.HKEY_CLASSES_ROOT Then
                    For Each userSid As String In userSids
                        If SmartyRegistry.KeyExists(RegistryClasses.HKEY_USERS, userSid & "\" & tKey) Then
                            registryClass = RegistryClasses.HKEY_USERS
                            tKey = userSid & "\" & tKey
                            subKey = tKey

                            Return True
                        End If
                    Next

                    ' Key not found
                    Return False
                End If

                ' HKLM and HKEY_USERS paths are returned as resolved, including any parent-key
                ' fallback.
                subKey = tKey

                Return True
            Catch ex As Exception
                ' Errors are logged, and the entry is treated as not found.
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try

            Return False
        End Function

        ''' <summary>
        ''' Maps the two-digit prefix of a component path to a root. Short strings and unknown codes
        ''' give an empty Nullable, which callers treat as "not a registry path".
        ''' </summary>
        Private Function GetRegistryClassFromComponentPath(componentPath As String) As RegistryClasses?
            If String.IsNullOrEmpty(componentPath) OrElse componentPath.Length < 2 Then Return Nothing

            Select Case componentPath.Substring(0, 2)
                Case "00"
                    'This code represents HKEY_CLASSES_ROOT.
                    Return RegistryClasses.HKEY_CLASSES_ROOT

                Case "01"
                    'This code represents HKEY_CURRENT_USER.
                    Return RegistryClasses.HKEY_CURRENT_USER

                Case "22", "02"
                    'This code represents HKEY_LOCAL_MACHINE.
                    Return RegistryClasses.HKEY_LOCAL_MACHINE

                Case "03"
                    'This code represents HKEY_USERS.
                    Return RegistryClasses.HKEY_USERS

                Case Else
                    Return New RegistryClasses?
            End Select
        End Function

        ''' <summary>
        ''' Reports, as whole keys, each location in keyList that has a subkey named keyName.
        ''' </summary>
        Private Function GetRegistryResultFromPath(keyList As List(Of KeyValuePair(Of RegistryClasses, String)),
                                                   keyName As String) As List(Of RegistryResult)
            Dim results As New List(Of RegistryResult)()

            Try
                For Each keyValue As KeyValuePair(Of RegistryClasses, String) In keyList
                    Dim registryLocation As String = keyValue.Value & "\" & keyName

                    If SmartyRegistry.KeyExists(keyValue.Key, registryLocation) Then _
                        results.Add(New RegistryResult(keyValue.Key, registryLocation, keyName, "", "", False, "") With {.DeleteEntireFolder = True})
                Next
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try

            Return results
        End Function

        ''' <summary>
        ''' Collects subkeys of subkey whose name starts with (valueIsPath) or equals an entry of
        ''' matchList, each as a whole key. Every call in this class passes isRecursive False and
        ''' valueIsPath True, so only direct subkeys are examined and matching is by prefix.
        ''' </summary>
        Private Function GetByKeyName(rootKey As RegistryClasses, subkey As String, matchList As HashSet(Of String),
                                      Optional isRecursive As Boolean = False, Optional valueIsPath As Boolean = True) _
            As List(Of RegistryResult)
            Dim results As New List(Of RegistryResult)()

            GetByKeyNameRecursive(rootKey, subkey, matchList, results, isRecursive, valueIsPath)

            Return results
        End Function

        Private Sub GetByKeyNameRecursive(rootKey As RegistryClasses, subkey As String, matchList As HashSet(Of String),
                                          results As List(Of RegistryResult), Optional isRecursive As Boolean = False,
                                          Optional valueIsPath As Boolean = True)
            Try
                ' A key listed as an exception by ExceptionChecker is skipped together with
                ' everything under it.
                If ExceptionChecker.RegItemIsException(rootKey, subkey, False, False) Then Return

                For Each key As String In SmartyRegistry.EnumerateSections(rootKey, subkey)
                    If _cancellationToken.IsCancellationRequested Then Return

                    Dim keyAux As String = subkey & "\" & key

                    ' The prefix test uses String.StartsWith with its default culture-sensitive,
                    ' case-sensitive comparison; the set's case-insensitive comparer only applies
                    ' to the exact Contains test.
                    If Not String.IsNullOrEmpty(key) AndAlso If(valueIsPath, matchList.Any(
                        Function(l) key.StartsWith(l)), matchList.Contains(key)) Then
                        results.Add(New RegistryResult(rootKey, keyAux, key, "", "", False, "") _
                            With {.DeleteEntireFolder = True})
                    End If

                    If isRecursive AndAlso SmartyRegistry.HasKeys(rootKey, subkey) Then
                        For Each subKey2 As String In SmartyRegistry.EnumerateSections(rootKey, subkey)
                            If _cancellationToken.IsCancellationRequested Then Return

                            Dim keyAux2 As String = subKey2 & "\" & key
                            GetByKeyNameRecursive(rootKey, keyAux2, matchList, results, isRecursive, valueIsPath)
                        Next
                    End If
                Next
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' matchListKeys holds names compared exactly with subkey names, value names and value
        ''' data. matchListLocations holds paths searched for inside value data, and keysToIgnored
        ''' stops descent below the given prefixes.
        ''' </summary>
        Private Function GetByKeyNameOrValue(rootKey As RegistryClasses, subkey As String, nameOfValue As String,
                                             matchListKeys As List(Of String), matchListLocations As HashSet(Of String),
                                             Optional isRecursive As Boolean = False,
                                             Optional keysToIgnored As List(Of String) = Nothing) As List(Of RegistryResult)
            Dim results As New List(Of RegistryResult)()

            GetByKeyNameOrValueRecursive(rootKey, subkey, nameOfValue, matchListKeys, matchListLocations, results,
                                         isRecursive, keysToIgnored)

            Return results
        End Function

        ''' <summary>
        ''' True when value is non-empty and equals an entry of either list, or when it contains any
        ''' location and holds exactly one colon. For example, C:\App\tool.exe /run matches location
        ''' C:\App, while data naming two drive paths has two colons and is rejected by the
        ''' containment test.
        ''' </summary>
        Private Function isMatch(value As String, matchListKeys As List(Of String), matchListLocations As HashSet(Of String)) As Boolean
            Return Not String.IsNullOrEmpty(value) AndAlso (matchListKeys.Contains(value) OrElse matchListLocations.Contains(value)) OrElse
                   matchListLocations.Any(Function(l) SmartyUtils.ContainsNoCase(value, l) _
                                        AndAlso value.Count(Function(c) c = ":") = 1)
        End Function

        ''' <summary>
        ''' Walks the direct subkeys of subkey. A subkey whose name equals a leftover name is
        ''' reported whole and not descended into. Otherwise its values are checked and, unless a
        ''' hit on a named value ended it, recursion continues into it.
        ''' </summary>
        Private Sub GetByKeyNameOrValueRecursive(rootKey As RegistryClasses, subkey As String, nameOfValue As String,
                                                 matchListKeys As List(Of String), matchListLocations As HashSet(Of String),
                                                 results As List(Of RegistryResult), Optional isRecursive As Boolean = False,
                                                 Optional keysToIgnored As List(Of String) = Nothing)
            Dim subKeyAux As String = subkey
            Try
                ' An excepted starting key ends this level at once.
                If ExceptionChecker.RegItemIsException(rootKey, subKeyAux, False, False) Then Return

                For Each key As String In SmartyRegistry.EnumerateSections(rootKey, subKeyAux)
                    If _cancellationToken.IsCancellationRequested Then Return

                    Dim keyAux As String = subKeyAux & "\" & key

                    ' Filter invalid keys
                    If ExceptionChecker.RegItemIsException(rootKey, keyAux, False, False) Then Continue For

                    ' Ignored keys
                    If keysToIgnored IsNot Nothing AndAlso keysToIgnored.Any(
                        Function(k) subKeyAux.StartsWith(k, StringComparison.InvariantCultureIgnoreCase)) Then Return

                    ' The name comparison is case-insensitive under the current culture, and a hit
                    ' is reported as a whole key.
                    If Not String.IsNullOrEmpty(key) AndAlso matchListKeys.Any(
                        Function(k) k.Equals(key, StringComparison.CurrentCultureIgnoreCase)) Then
                        results.Add(New RegistryResult(rootKey, keyAux, key, "", "", False, "") _
                            With {.DeleteEntireFolder = True})
                    Else
                        ' With *, every value is checked: its name against the leftover names,
                        ' then its data exactly, then, for data longer than five characters that
                        ' contains a backslash, through isMatch.
                        If nameOfValue = "*" Then
                            Dim valuesInKey As List(Of String) = SmartyRegistry.EnumerateValues(rootKey, keyAux).ToList()

                            ' With default or in key is empty
                            Dim defaultIsUnique As Boolean = valuesInKey.Count = 1 _
                                                             OrElse valuesInKey.Count = 2 And valuesInKey.Any(
                                                                 Function(v) String.IsNullOrEmpty(v))

                            For Each value As String In valuesInKey
                                If _cancellationToken.IsCancellationRequested Then Return

                                Dim valueKey As String = String.Empty

                                Dim valueIsKey As Boolean = matchListKeys.Any(Function(k) k.Equals(value,
                                    StringComparison.CurrentCultureIgnoreCase))
                                If Not valueIsKey Then
                                    valueKey = SmartyRegistry.GetRegValue(rootKey, keyAux, value, "", False).ToString()

                                    If Not String.IsNullOrEmpty(valueKey) Then
                                        ' Could be a key path
                                        valueIsKey = matchListKeys.Any(Function(k) k.Equals(valueKey,
                                            StringComparison.CurrentCultureIgnoreCase))

                                        If Not valueIsKey AndAlso valueKey.Length > 5 AndAlso valueKey.Contains("\") _
                                            Then valueIsKey = isMatch(valueKey, matchListKeys, matchListLocations)
                                    End If
                                End If

                                If valueIsKey Then
                                    ' Once the key is reported whole, no further values are
                                    ' examined, but recursion into its subkeys still follows
                                    ' below.
                                    If defaultIsUnique Then
                                        results.Add(New RegistryResult(rootKey, keyAux, key, "", "", False, "") _
                                            With {.DeleteEntireFolder = True})

                                        Exit For
                                    Else
                                        ' A value-level result carries the value name and its
                                        ' data; the data is empty when the name itself matched.
                                        results.Add(New RegistryResult(rootKey, keyAux, key, value, valueKey, False, ""))
                                    End If
                                End If
                            Next
                        Else
                            ' With a named value, only that value's data is tested; a hit reports
                            ' the key whole and skips recursion into it.
                            Dim valueKey As String = SmartyRegistry.GetRegValue(rootKey, keyAux, nameOfValue, "", False).ToString()

                            If isMatch(valueKey, matchListKeys, matchListLocations) Then
                                results.Add(New RegistryResult(rootKey, keyAux, key, "", "", False, "") _
                                    With {.DeleteEntireFolder = True})

                                Continue For
                            End If
                        End If

                        If isRecursive AndAlso SmartyRegistry.HasKeys(rootKey, keyAux) _
                            Then GetByKeyNameOrValueRecursive(rootKey, keyAux, nameOfValue, matchListKeys,
                                                             matchListLocations, results, isRecursive, keysToIgnored)
                    End If
                Next
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Reports, as whole keys carrying the same command flag GetClsidKeys sets, the direct
        ''' subkeys whose shell\open\command default, cleaned by GetValidPath, starts with an entry
        ''' of matchList. Its only call passes isRecursive False.
        ''' </summary>
        Private Function GetByShellOpenCommandValue(rootKey As RegistryClasses, subkey As String,
                                                    matchList As HashSet(Of String), Optional isRecursive As Boolean = False
                                                   ) As List(Of RegistryResult)
            Dim results As New List(Of RegistryResult)()

            GetByShellOpenCommandValueRecursive(rootKey, subkey, matchList, results, isRecursive)

            Return results
        End Function

        Private Sub GetByShellOpenCommandValueRecursive(rootKey As RegistryClasses, subkey As String,
                                                        matchList As HashSet(Of String), results As List(Of RegistryResult),
                                                        Optional isRecursive As Boolean = False)
            Try
                For Each key As String In SmartyRegistry.EnumerateSections(rootKey, subkey)
                    Dim keyAux As String = subkey & "\" & key
                    Dim defaultValue As String = GetValidPath(SmartyRegistry.GetRegValue(rootKey,
                        keyAux & "\shell\open\command", "", "", False))

                    ' The prefix test is case-insensitive. For example, a command of
                    ' "C:\App\app.exe" "%1" cleans to C:\App\app.exe and matches C:\App.
                    If Not String.IsNullOrEmpty(defaultValue) AndAlso matchList.Any(
                        Function(c) defaultValue.StartsWith(c, StringComparison.InvariantCultureIgnoreCase)) Then
                        results.Add(New RegistryResult(rootKey, keyAux, key, "", "", True, "") _
                            With {.DeleteEntireFolder = True})
                    End If

                    If isRecursive AndAlso SmartyRegistry.HasKeys(rootKey, subkey) _
                        Then GetByShellOpenCommandValueRecursive(rootKey, subkey, matchList, results, isRecursive)
                Next
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Finds value names that start with (valueIsPath) or equal an entry of matchList,
        ''' optionally recursing. A ConcurrentDictionary serves as a set because the search runs in
        ''' parallel, and TryAdd drops results equal to ones already present; the output is sorted
        ''' for a stable order.
        ''' </summary>
        Private Function GetByValueName(rootKey As RegistryClasses, subkey As String, matchList As HashSet(Of String),
                                        Optional isRecursive As Boolean = False, Optional valueIsPath As Boolean = True,
                                        Optional resultIsWholeKey As Boolean = False,
                                        Optional resultIsWholeOnlyIfContainsSingleValue As Boolean = False) _
            As List(Of RegistryResult)

            Dim results As New ConcurrentDictionary(Of RegistryResult, Byte)()

            ' Semi parallel task
            GetByValueNameRecurse(rootKey, subkey, matchList, results, isRecursive, valueIsPath, resultIsWholeKey,
                                  resultIsWholeOnlyIfContainsSingleValue)

            Return results.Keys.OrderBy(Function(k) k).ToList()
        End Function

        ''' <summary>
        ''' resultIsWholeKey alone turns every hit into a whole-key result. Combined with
        ''' resultIsWholeOnlyIfContainsSingleValue, only a key whose single value matched is
        ''' reported whole, and other keys report the matching value.
        ''' </summary>
        Private Sub GetByValueNameRecurse(rootKey As RegistryClasses, subkey As String, matchList As HashSet(Of String),
                                          results As ConcurrentDictionary(Of RegistryResult, Byte),
                                          Optional isRecursive As Boolean = False, Optional valueIsPath As Boolean = True,
                                          Optional resultIsWholeKey As Boolean = False,
                                          Optional resultIsWholeOnlyIfContainsSingleValue As Boolean = False)
            Try
                ' Listed once up front, so values.Count gives this key's value count for the
                ' single-value rule.
                Dim values As List(Of String) = SmartyRegistry.EnumerateValues(rootKey, subkey).ToList()

                Parallel.ForEach(values, New ParallelOptions With {
                                     .MaxDegreeOfParallelism = 5
                                 },
                                 Sub(valueName, state)
                                     If _cancellationToken.IsCancellationRequested Then
                                         state.Stop()
                                     Else
                                         If Not String.IsNullOrEmpty(valueName) Then
                                             ' The prefix comparison ignores case using the
                                             ' invariant culture, while the exact test uses
                                             ' matchList's own comparer.
                                             If If(valueIsPath, matchList.Any(Function(l) _
                                                 valueName.StartsWith(l, StringComparison.InvariantCultureIgnoreCase)),
                                                  matchList.Contains(valueName)) Then
                                                 ' Delete/compare the whole key (default value)
                                                 If resultIsWholeKey AndAlso resultIsWholeOnlyIfContainsSingleValue Then
                                                     ' For example, an upgrade-code key holding only one
                                                     ' product's value is reported whole; with two
                                                     ' products, only this value is reported.
                                                     If values.Count = 1 Then
                                                         results.TryAdd(New RegistryResult(rootKey, subkey, Nothing, String.Empty, "", False, "") _
                                                             With {.DeleteEntireFolder = resultIsWholeKey}, 0)
                                                     Else
                                                         results.TryAdd(New RegistryResult(rootKey, subkey, Nothing, valueName, "", False, ""), 0)
                                                     End If
                                                 Else
                                                     ' A hit on the default value (empty name) is also
                                                     ' reported with an empty name; DeleteEntireFolder
                                                     ' follows resultIsWholeKey only.
                                                     results.TryAdd(New RegistryResult(
                                                         rootKey, subkey, Nothing, If(resultIsWholeKey OrElse
                                                                                      valueName = "", String.Empty,
                                                                                   valueName), "", False, "") _
                                                         With {.DeleteEntireFolder = resultIsWholeKey}, 0)
                                                 End If
                                             End If
                                         End If
                                     End If
                                 End Sub)

                ' Subkeys are searched in parallel as well, and each recursive call starts its own
                ' parallel value loop, so several loops run at once, all writing to the shared
                ' results dictionary.
                If isRecursive AndAlso SmartyRegistry.HasKeys(rootKey, subkey) Then
                    Parallel.ForEach(SmartyRegistry.EnumerateSections(rootKey, subkey), New ParallelOptions With {
                                         .MaxDegreeOfParallelism = 5
                                     },
                                     Sub(key, state)
                                         If _cancellationToken.IsCancellationRequested Then
                                             state.Stop()
                                         Else
                                             Dim subCurrentKey As String = subkey & "\" & key
                                             GetByValueNameRecurse(rootKey, subCurrentKey, matchList, results, isRecursive,
                                                                   valueIsPath, resultIsWholeKey,
                                                                   resultIsWholeOnlyIfContainsSingleValue)
                                         End If
                                     End Sub)
                End If
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Runs the single-root value search for each root in turn. Cancellation is checked between
        ''' roots, and the results found so far are returned.
        ''' </summary>
        Private Function GetByValue(keyList As List(Of KeyValuePair(Of RegistryClasses, String)), matchList As HashSet(
            Of String), Optional valueName As String = "", Optional isRecursive As Boolean = True, Optional valueIsPath As _
            Boolean = False, Optional resultIsWholeKey As Boolean = False) As List(Of RegistryResult)
            Dim results As New List(Of RegistryResult)()

            For Each keyValue As KeyValuePair(Of RegistryClasses, String) In keyList

                If _cancellationToken.IsCancellationRequested Then Return results

                results.AddRange(GetByValue(keyValue.Key, keyValue.Value, matchList, valueName, isRecursive,
                                            resultIsWholeKey))
            Next

            Return results
        End Function

        Private Function GetByValue(rootKey As RegistryClasses, subkey As String, matchList As HashSet(Of String),
                                    Optional valueName As String = "", Optional isRecursive As Boolean = True,
                                    Optional resultIsWholeKey As Boolean = False) As List(Of RegistryResult)
            Dim results As New List(Of RegistryResult)()

            GetByValueRecursive(rootKey, subkey, matchList, results, valueName, isRecursive, resultIsWholeKey)

            Return results
        End Function

        ''' <summary>
        ''' Checks the values of subkey itself, then of each direct subkey, and recurses into
        ''' subkeys that have children when isRecursive is set. With isRecursive False it still
        ''' looks one level down.
        ''' </summary>
        Private Sub GetByValueRecursive(rootKey As RegistryClasses, subkey As String, matchList As HashSet(Of String),
                                        results As List(Of RegistryResult), Optional valueName As String = "", Optional _
                                        isRecursive As Boolean = True, Optional resultIsWholeKey As Boolean = False)
            Try
                ' An excepted key is not searched, and neither is anything below it.
                If ExceptionChecker.RegItemIsException(rootKey, subkey, False, False) Then Return

                results.AddRange(GetFromValues(rootKey, subkey, String.Empty, matchList, resultIsWholeKey, valueName))

                For Each key As String In SmartyRegistry.EnumerateSections(rootKey, subkey)
                    ' Exit For on cancellation keeps the hits gathered so far.
                    If _cancellationToken.IsCancellationRequested Then Exit For

                    results.AddRange(GetFromValues(rootKey, subkey, key, matchList, resultIsWholeKey, valueName))

                    ' Recurse into subkeys
                    Dim subCurrentKey As String = subkey & "\" & key
                    If isRecursive AndAlso SmartyRegistry.HasKeys(rootKey, subCurrentKey) Then _
                        GetByValueRecursive(rootKey, subCurrentKey, matchList, results, valueName, isRecursive, resultIsWholeKey)
                Next
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' True when the text is non-empty and equals, or contains according to
        ''' SmartyUtils.ContainsNoCase, any entry of matchList. Unlike isMatch there is no colon
        ''' rule, so data naming several paths still matches.
        ''' </summary>
        Private Function IsMatch2(defaultValue As String, matchList As HashSet(Of String)) As Boolean
            Return Not String.IsNullOrEmpty(defaultValue) AndAlso (matchList.Contains(defaultValue) OrElse
                                                                   matchList.Any(Function(v) _
                                                                        SmartyUtils.ContainsNoCase(defaultValue, v)))
        End Function

        ''' <summary>
        ''' Tests the values of subKey or of its child key: with * every value is tested in
        ''' parallel, otherwise only valueName, where an empty name means the default value. A hit
        ''' on the default value, or with resultIsWholeKey set, gives a whole-key result without
        ''' name or data; any other hit gives a value-level result.
        ''' </summary>
        Private Function GetFromValues(rootKey As RegistryClasses, subKey As String, key As String, matchList As _
            HashSet(Of String), resultIsWholeKey As Boolean, ByVal valueName As String) As List(Of RegistryResult)
            Dim results As New List(Of RegistryResult)()
            ' key is empty for the root's own values; for example, subKey Run with key "" gives
            ' Run, and with key App gives Run\App.
            Dim keyAux As String = subKey & (If(Not String.IsNullOrEmpty(key), "\" & key, String.Empty))

            If valueName = "*" Then
                Parallel.ForEach(SmartyRegistry.EnumerateValues(rootKey, keyAux), New ParallelOptions With {
                                     .MaxDegreeOfParallelism = 5
                                 },
                                 Sub(name, state)
                                     If _cancellationToken.IsCancellationRequested Then
                                         state.Stop()
                                     Else
                                         Dim value As String = SmartyRegistry.GetRegValue(rootKey, keyAux, name, "", False).ToString()
                                         If IsMatch2(value, matchList) Then
                                             ' results is a plain List, so adds from the parallel
                                             ' loop are serialised with SyncLock.
                                             SyncLock results
                                                 results.Add(New RegistryResult(rootKey, keyAux, key,
                                                                   If(resultIsWholeKey OrElse name = "", String.Empty, name),
                                                                   If(resultIsWholeKey OrElse name = "", String.Empty, value),
                                                                   False, "") _
                                                     With {.DeleteEntireFolder = (resultIsWholeKey OrElse name = "")})
                                             End SyncLock
                                         End If
                                     End If
                                 End Sub)
            Else
                Dim value As String = SmartyRegistry.GetRegValue(rootKey, keyAux, valueName, "", False).ToString()

                If IsMatch2(value, matchList) Then results.Add(New RegistryResult(rootKey, keyAux, key,
                    If(resultIsWholeKey OrElse valueName = "", String.Empty, valueName),
                    If(resultIsWholeKey OrElse valueName = "", String.Empty, value), False, "") _
                    With {.DeleteEntireFolder = (resultIsWholeKey OrElse valueName = "")})
            End If

            Return results
        End Function

        ''' <summary>
        ''' Finds .ext keys tied to the matched classes flagged IsFileExtensionClass. The extension
        ''' key is reported whole when its default value names such a class, or when such a progId
        ''' is its only OpenWithProgids entry; otherwise only the matching OpenWithProgids or
        ''' OpenWithList values are reported.
        ''' </summary>
        Private Function GetFileExtensions(rootKey As RegistryClasses, classesKey As String,
                                           classesMachine As IEnumerable(Of RegistryResult), appNames As IEnumerable(Of String)) _
            As List(Of RegistryResult)
            Dim results As New List(Of RegistryResult)()

            Try
                Dim fileExtFromClasses As List(Of RegistryResult) = classesMachine.Where(
                    Function(r) r.IsFileExtensionClass).ToList()

                ' Without such classes no extension can match, so the subkey walk is skipped.
                If fileExtFromClasses.Count = 0 Then Return results

                ' Only subkeys starting with a dot are treated as extensions.
                For Each subKey As String In SmartyRegistry.EnumerateSections(rootKey, classesKey).Where(Function(k) k.StartsWith("."))
                    If _cancellationToken.IsCancellationRequested Then Exit For

                    Dim extensionKey As String = classesKey & "\" & subKey
                    Dim extensionDefault As String = SmartyRegistry.GetRegValue(rootKey, extensionKey, "", "", False)

                    ' If extension value is a progId as class
                    If fileExtFromClasses.Any(Function(r) r.Key = extensionDefault) Then
                        ' Compared with =, so the default value must equal the class key name as
                        ' written.
                        results.Add(New RegistryResult(rootKey, extensionKey, subKey, "", "", False, "") With {.DeleteEntireFolder = True})
                    Else
                        ' If extension is associated with a progId of a removed app
                        Dim openWithListKey As String = extensionKey & "\OpenWithList"
                        Dim openWithProgidsKey As String = extensionKey & "\OpenWithProgids"
                        Dim openWithList As IEnumerable(Of String) = SmartyRegistry.EnumRegValues(rootKey, openWithListKey).Where(Function(n) Not String.IsNullOrEmpty(n))
                        Dim openWithProgids As IEnumerable(Of String) = SmartyRegistry.EnumRegValues(rootKey, openWithProgidsKey).Where(Function(n) Not String.IsNullOrEmpty(n))
                        Dim checkOpenWithList As Boolean = True

                        ' Takes the first progId value name that matches a class, compared
                        ' case-insensitively; any further matches are ignored.
                        Dim progId As String = openWithProgids.FirstOrDefault(Function(openWithProgId) _
                            fileExtFromClasses.Any(Function(r) r.Key.Equals(openWithProgId, StringComparison.InvariantCultureIgnoreCase)))

                        If Not String.IsNullOrEmpty(progId) Then
                            Dim result As RegistryResult

                            ' For example, an OpenWithProgids key holding only App.Doc removes the
                            ' whole extension key, while one holding App.Doc and Other.Doc removes
                            ' just the App.Doc value.
                            If openWithProgids.LongCount() = 1 Then
                                result = New RegistryResult(rootKey, extensionKey, subKey, "", "", False, "") With {.DeleteEntireFolder = True}
                            Else
                                result = New RegistryResult(rootKey, openWithProgidsKey, "OpenWithProgids", progId, "", False, "") With {.DeleteEntireFolder = False}
                            End If

                            results.Add(result)
                            ' OpenWithList is searched only when the extension key was not already
                            ' reported whole.
                            checkOpenWithList = Not result.DeleteEntireFolder
                        End If

                        If checkOpenWithList AndAlso openWithList.Any() Then
                            ' OpenWithList values hold progIds as data, so each value is read and
                            ' compared case-insensitively; hits are added under SyncLock because
                            ' results is a plain List.
                            Parallel.ForEach(openWithList, New ParallelOptions With {
                                                 .MaxDegreeOfParallelism = 5
                                             },
                                             Sub(valueName, state)
                                                 If _cancellationToken.IsCancellationRequested Then
                                                     state.Stop()
                                                 Else
                                                     Dim progIdValue As String = SmartyRegistry.GetRegValue(rootKey, openWithListKey, valueName, "", False)

                                                     If Not String.IsNullOrEmpty(progIdValue) AndAlso fileExtFromClasses.Any(
                                                         Function(keyName) keyName.Key.Equals(progIdValue, StringComparison.InvariantCultureIgnoreCase)) Then
                                                         SyncLock results
                                                             results.Add(New RegistryResult(rootKey, openWithListKey, "OpenWithList", valueName, progIdValue, False, "") With {.DeleteEntireFolder = False})
                                                         End SyncLock
                                                     End If
                                                 End If
                                             End Sub)
                        End If
                    End If
                Next
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try

            Return results
        End Function

        ''' <summary>
        ''' Scans class subkeys in parallel. A class is reported whole when its default value, or
        ''' the default of its CLSID subkey, names an entry of clsidKeys. When paths are given, a
        ''' class also matches when its open command or default icon, cleaned by GetValidPath,
        ''' starts with a path. Checks run in that order, the first hit ends the iteration, and path
        ''' hits carry the command flag.
        ''' </summary>
        Private Function GetClasses(rootKey As RegistryClasses, classesKey As String, clsidKeys As HashSet(Of String),
                                    componentsLocations As HashSet(Of String)) As List(Of RegistryResult)
            Dim results As New ConcurrentDictionary(Of RegistryResult, Byte)()

            Try
                ' There is nothing to match against, so an empty list is returned without touching
                ' the registry.
                If clsidKeys.Count = 0 AndAlso componentsLocations.Count = 0 Then _
                    Return results.Keys.ToList()

                Parallel.ForEach(SmartyRegistry.EnumerateSections(rootKey, classesKey), New ParallelOptions With {
                                     .MaxDegreeOfParallelism = 5
                                 },
                                 Sub(classKey, state)
                                     If _cancellationToken.IsCancellationRequested Then
                                         state.Stop()
                                         ' Return inside the lambda ends only this iteration.
                                         Return
                                     End If

                                     Dim subKey As String = classesKey & "\" & classKey

                                     Dim defaultValue As String = SmartyRegistry.GetRegValue(rootKey, subKey, "", "", False)
                                     ' clsidKeys holds both the CLSID names and the TypeLib names
                                     ' from the earlier stages.
                                     If Not String.IsNullOrEmpty(defaultValue) AndAlso clsidKeys.Any(Function(c) Not String.IsNullOrEmpty(c) AndAlso c = defaultValue) Then
                                         results.TryAdd(New RegistryResult(rootKey, subKey, classKey, "", "", False, "") With {.DeleteEntireFolder = True}, 0)
                                         Return
                                     End If

                                     Dim clsidInClass As String = SmartyRegistry.GetRegValue(rootKey, classesKey & "\" & classKey & "\CLSID", "", "", False)
                                     If Not String.IsNullOrEmpty(clsidInClass) AndAlso clsidKeys.Any(Function(c) c = clsidInClass) Then
                                         results.TryAdd(New RegistryResult(rootKey, subKey, classKey, "", "", False, "") With {.DeleteEntireFolder = True}, 0)
                                         Return
                                     End If

                                     If componentsLocations.Count <> 0 Then
                                         Dim shellCommand As String = GetValidPath(SmartyRegistry.GetRegValue(rootKey, classesKey & "\" & classKey & "\shell\open\command", "", "", False))
                                         If Not String.IsNullOrEmpty(shellCommand) AndAlso componentsLocations.Any(Function(l) shellCommand.StartsWith(l, StringComparison.InvariantCultureIgnoreCase)) Then
                                             results.TryAdd(New RegistryResult(rootKey, subKey, classKey, "", "", True, "") With {.DeleteEntireFolder = True}, 0)
                                             Return
                                         End If

                                         Dim defaultIcon As String = GetValidPath(SmartyRegistry.GetRegValue(rootKey, classesKey & "\" & classKey & "\DefaultIcon", "", "", False))
                                         If Not String.IsNullOrEmpty(defaultIcon) AndAlso componentsLocations.Any(Function(l) defaultIcon.StartsWith(l, StringComparison.InvariantCultureIgnoreCase)) Then
                                             results.TryAdd(New RegistryResult(rootKey, subKey, classKey, "", "", True, "") With {.DeleteEntireFolder = True}, 0)
                                         End If
                                     End If
                                 End Sub)
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try

            Return results.Keys.OrderBy(Function(c) c).ToList()
        End Function

        ''' <summary>
        ''' Reduces a command or icon string to its leading path. Quotes are removed, text after the
        ''' first comma is dropped, text from a % past position 5 is cut along with the character
        ''' before it, and a path containing ~ is expanded with SmartyFiles.ToLongPathName. For
        ''' example, "C:\Program Files\App\app.exe",0 becomes C:\Program Files\App\app.exe.
        ''' </summary>
        Private Function GetValidPath(ByVal s As String) As String
            Dim newS = s
            Try
                If String.IsNullOrEmpty(s) Then Return s

                ' If path has quotes
                If newS.Contains("""") Then newS = newS.Replace("""", String.Empty)

                ' If path contains commas, keep the first part
                If newS.Contains(",") Then
                    ' RemoveEmptyEntries means a string that starts with a comma keeps its first
                    ' non-empty part rather than an empty one.
                    Dim parts As String() = newS.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)

                    If parts.Length > 0 Then newS = parts(0)
                End If

                ' For example, C:\App\a.exe %1 has % at index 13, so Substring(0, 12) leaves
                ' C:\App\a.exe. A % at index 5 or less, as in %SystemRoot%, is left alone.
                If newS.IndexOf("%", StringComparison.Ordinal) > 5 Then
                    newS = newS.Substring(0, newS.IndexOf("%", StringComparison.Ordinal) - 1)
                End If

                ' A ~ at position 0 is ignored, so only paths with a ~ later in the string are
                ' expanded.
                If newS.IndexOf("~", StringComparison.Ordinal) > 0 Then _
                    newS = SmartyFiles.ToLongPathName(newS)
            Catch ex As Exception
                ' On error, the string is returned as far as it was cleaned.
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try

            Return newS
        End Function

        ''' <summary>
        ''' For each CLSID under clsidSubKey, checked in parallel, decides whether it belongs to the
        ''' apps. It matches when its TypeLib default is in typeLibKeys, or else when
        ''' InprocServer32, LocalServer32, DefaultIcon, Shell\Open\command or the InprocServer32
        ''' CodeBase starts with a component path. A hit is stored whole with its AppId value, which
        ''' later drives the AppID search.
        ''' </summary>
        Private Sub GetClsidKeys(rootKey As RegistryClasses, clsidSubKey As String, typeLibKeys As List(Of String),
                                 componentLocations As HashSet(Of String),
                                 results As ConcurrentDictionary(Of RegistryResult, Byte))
            Try
                ' Both lists are empty, so nothing can match.
                If typeLibKeys.Count = 0 AndAlso componentLocations.Count = 0 Then Return

                ' The subkey names are materialised first, so the parallel loop works on a fixed
                ' list.
                Parallel.ForEach(SmartyRegistry.EnumerateSections(rootKey, clsidSubKey).ToList(), New ParallelOptions With {
                                     .MaxDegreeOfParallelism = 5
                                 },
                                 Sub(clsidKey, state)
                                     If _cancellationToken.IsCancellationRequested Then
                                         state.Stop()
                                         Return
                                     End If

                                     Dim isCommand As Boolean
                                     Dim found As Boolean = False
                                     Dim clsidKeyPath As String = clsidSubKey & "\" & clsidKey

                                     If typeLibKeys.Count > 0 Then
                                         Dim typeLib As String = SmartyRegistry.GetRegValue(rootKey, clsidKeyPath & "\TypeLib", "", "", False)
                                         ' List.Contains compares ordinally and case-sensitively,
                                         ' so the TypeLib GUID must match the stored name's case.
                                         If Not String.IsNullOrEmpty(typeLib) AndAlso typeLibKeys.Contains(typeLib) Then found = True
                                     End If

                                     If Not found AndAlso componentLocations.Count > 0 Then
                                         Dim inprocServer As String = SmartyRegistry.GetRegValue(rootKey, clsidKeyPath & "\InprocServer32", "", "", False)
                                         ' Server paths are compared as stored, by
                                         ' case-insensitive prefix; the checks stop at the first
                                         ' one that matches.
                                         If Not String.IsNullOrEmpty(inprocServer) AndAlso componentLocations.Any(Function(c) inprocServer.StartsWith(c, StringComparison.InvariantCultureIgnoreCase)) Then found = True

                                         If Not found Then
                                             Dim localServer As String = SmartyRegistry.GetRegValue(rootKey, clsidKeyPath & "\LocalServer32", "", "", False)
                                             If Not String.IsNullOrEmpty(localServer) AndAlso componentLocations.Any(Function(c) localServer.StartsWith(c, StringComparison.InvariantCultureIgnoreCase)) Then found = True
                                         End If

                                         If Not found Then
                                             Dim defaultIcon As String = SmartyRegistry.GetRegValue(rootKey, clsidKeyPath & "\DefaultIcon", "", "", False)
                                             If Not String.IsNullOrEmpty(defaultIcon) AndAlso componentLocations.Any(Function(c) defaultIcon.StartsWith(c, StringComparison.InvariantCultureIgnoreCase)) Then found = True
                                         End If

                                         If Not found Then
                                             Dim shellCommand As String = SmartyRegistry.GetRegValue(rootKey, clsidKeyPath & "\Shell\Open\command", "", "", False)
                                             If Not String.IsNullOrEmpty(shellCommand) AndAlso componentLocations.Any(Function(c) shellCommand.StartsWith(c, StringComparison.InvariantCultureIgnoreCase)) Then
                                                 ' Only this branch sets isCommand, which becomes the
                                                 ' result's sixth constructor argument.
                                                 isCommand = True
                                                 found = True
                                             End If
                                         End If

                                         If Not found Then
                                             Dim codeBase As String = SmartyRegistry.GetRegValue(rootKey, clsidKeyPath & "\InprocServer32", "CodeBase", "", False)
                                             If Not String.IsNullOrEmpty(codeBase) Then
                                                 codeBase = codeBase.Substring(8).Replace("/", "\")
                                                 If componentLocations.Any(Function(c) codeBase.StartsWith(c, StringComparison.InvariantCultureIgnoreCase)) Then found = True
                                             End If
                                         End If
                                     End If

                                     If found Then
                                         Dim appId As String = SmartyRegistry.GetRegValue(rootKey, clsidKeyPath, "AppId", "", False)
                                         ' TryAdd keeps a single entry when the same CLSID result
                                         ' is produced twice.
                                         results.TryAdd(New RegistryResult(rootKey, clsidKeyPath, clsidKey, "", "", isCommand, appId) With {.DeleteEntireFolder = True}, 0)
                                     End If
                                 End Sub)
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Reports, as whole keys, each interface whose TypeLib or ProxyStubClsid32 default value
        ''' is in typeLibKeys. Because that set also holds CLSIDs, interfaces tied to a matched
        ''' proxy-stub class are caught as well; an empty set returns at once.
        ''' </summary>
        Private Function GetInterfaces(rootKey As RegistryClasses, interfacesSubKey As String, typeLibKeys As HashSet(
            Of String)) As List(Of RegistryResult)
            Dim results As New List(Of RegistryResult)()

            Try
                If typeLibKeys.Count = 0 Then Return results

                For Each appInterface As String In SmartyRegistry.EnumerateSections(rootKey, interfacesSubKey)
                    If _cancellationToken.IsCancellationRequested Then Exit For

                    Dim interfaceKey As String = interfacesSubKey & "\" & appInterface
                    Dim interfaceTypeLib As String = SmartyRegistry.GetRegValue(rootKey, interfaceKey & "\TypeLib", "", "", False)
                    Dim interfaceProxyStubClsid32 As String = SmartyRegistry.GetRegValue(rootKey,
                        interfaceKey & "\ProxyStubClsid32", "", "", False)

                    ' There are interfaces that reference typelib keys
                    ' Other interfaces (legacy) reference apps with ProxyStubClsid32
                    If typeLibKeys.Contains(interfaceTypeLib) OrElse typeLibKeys.Contains(interfaceProxyStubClsid32) Then _
                        results.Add(New RegistryResult(rootKey, interfaceKey, appInterface, "", "", False, "") With {.DeleteEntireFolder = True})
                Next
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try

            Return results
        End Function

        ''' <summary>
        ''' Reports a TypeLib key whole when any value anywhere beneath it contains a component
        ''' path, using the recursive all-values search; an empty path set returns at once.
        ''' </summary>
        Private Sub GetTypeLibKeys(rootKey As RegistryClasses, typeLibs As String, componentLocations As HashSet(Of String),
                                   results As ConcurrentDictionary(Of RegistryResult, Byte))
            Try
                If componentLocations.Count = 0 Then Return

                ' Each parallel loop has its own limit: this loop (four) runs inside the root loop
                ' (four) and wraps the value loops (five).
                Parallel.ForEach(SmartyRegistry.EnumerateSections(rootKey, typeLibs), New ParallelOptions With {
                                     .MaxDegreeOfParallelism = 4
                                 },
                                 Sub(typeLibKey, state)
                                     If _cancellationToken.IsCancellationRequested Then
                                         state.Stop()
                                     Else
                                         Dim subKey As String = typeLibs & "\" & typeLibKey

                                         ' Any only needs one hit, but the full search of the key
                                         ' has already run by then.
                                         If Not GetByValue(rootKey, subKey, componentLocations, "*", True, False).Any() Then Return

                                         results.TryAdd(New RegistryResult(rootKey, subKey, typeLibKey, "", "", False, "") With {
                                                            .DeleteEntireFolder = True}, 0)
                                     End If
                                 End Sub)
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Lists component subkeys under componentsKey that register the product, either as a value
        ''' named by its compressed code or as a subkey with that name. Each result keeps the
        ''' component code as Key, the product code as value name, and the path data with every ?
        ''' removed as value data; GetRegistryLeftovers compares and filters these paths.
        ''' </summary>
        Private Function GetComponents(appUninstallKeyCompressed As String, componentsKey As String) As List(Of RegistryResult)
            Dim results As New ConcurrentDictionary(Of RegistryResult, Byte)()

            Try
                Parallel.ForEach(SmartyRegistry.EnumerateSections(RegistryClasses.HKEY_LOCAL_MACHINE, componentsKey), New ParallelOptions With {
                                     .MaxDegreeOfParallelism = 5
                                 },
                                 Sub(componentCode, state)
                                     If _cancellationToken.IsCancellationRequested Then
                                         state.Stop()
                                         Return
                                     End If

                                     Dim componentKey As String = componentsKey & "\" & componentCode
                                     ' Read before the existence checks; a missing value gives the
                                     ' empty default, so the Replace below works on an empty
                                     ' string.
                                     Dim componentValue As String = SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, componentsKey & "\" & componentCode, appUninstallKeyCompressed, "", False)
                                     Dim valueExists As Boolean = SmartyRegistry.RegValueExists(RegistryClasses.HKEY_LOCAL_MACHINE, componentsKey & "\" & componentCode, appUninstallKeyCompressed)
                                     Dim keyExists As Boolean = SmartyRegistry.KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, componentsKey & "\" & componentCode & "\" & appUninstallKeyCompressed)

                                     If valueExists OrElse keyExists Then
                                         results.TryAdd(New RegistryResult(RegistryClasses.HKEY_LOCAL_MACHINE, componentKey, componentCode, appUninstallKeyCompressed, componentValue.Replace("?", String.Empty), False, ""), 0)
                                     End If
                                 End Sub)
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try

            ' Sorted for a stable order, since dictionary keys come out unordered.
            Return results.Keys.OrderBy(Function(c) c).ToList()
        End Function
    End Class
End Namespace
