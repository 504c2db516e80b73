' Finds registry entries left behind by a set of applications and returns them as RegistryResult
' items, each marking either a whole key or a single value. The inputs are the apps' Windows
' Installer product codes and a list of file-system locations. GetRegistryLeftovers drives the
' whole scan. It first expands the product codes into installer, upgrade-code and component keys,
' and turns the component paths into a set of locations. It then uses those locations, plus the
' type-library, CLSID and ProgID names it derives, to sweep COM, shell, file-extension, task,
' event-log, autorun and SOFTWARE keys through the recursive GetBy helpers. The token passed to
' GetRegistryLeftovers is stored in the parser field, which every helper polls, and several
' helpers fan out with Parallel.ForEach into ConcurrentDictionary keys or SyncLock-guarded lists.
' When the scan completes, the caller's location list is replaced with the filtered set of drive
' paths.
Imports System.Collections.Concurrent
Imports System.Threading
Imports AlteRix.Common
Imports AlteRix.Producers
Imports AlteRix.Properties
Imports AlteRix.Strategies

Namespace AlteRix.Consumers

    ''' <summary>
    ''' Holds only the skip-list built in the constructor and the cancellation token of the current
    ''' scan. The helpers read that token from the field instead of taking it as a parameter, so one
    ''' instance serves one GetRegistryLeftovers call at a time.
    ''' </summary>
    Friend Class WrapperSingletonConsumer

        ''' <summary>
        ''' Key-path prefixes that the recursive SOFTWARE sweep passes as keysToIgnored. When the
        ''' key being enumerated starts with one of them (ignoring case),
        ''' GetByKeyNameOrValueRecursive stops at that key. Machine-wide entries have no root
        ''' prefix. Per-user entries start with strings from GetterCollection.DisableItem(), so they
        ''' only take effect on HKEY_USERS paths whose first segment equals such a string.
        ''' </summary>
        Private ReadOnly policy As List(Of String)
        ''' <summary>
        ''' Cancellation token of the scan in progress, stored by GetRegistryLeftovers before any
        ''' helper runs. Every loop and Parallel.ForEach body below polls it. A helper called before
        ''' that assignment sees the default token, which is never cancelled.
        ''' </summary>
        Private parser As CancellationToken

        ''' <summary>
        ''' Builds the skip-list once per instance. Entries are matched as prefixes, so
        ''' 'SOFTWARE\Microsoft' already covers every key below it, including
        ''' 'SOFTWARE\Microsoft\Windows NT'.
        ''' </summary>
        Public Sub New()
            policy = New List(Of String)
            policy.Add("SOFTWARE\Wow6432Node\Classes")
            policy.Add("SOFTWARE\Classes")
            policy.Add("SOFTWARE\Microsoft\Windows NT")
            policy.Add("SOFTWARE\Wow6432Node\Microsoft\Windows NT")
            policy.Add("SOFTWARE\Microsoft")
            policy.Add("SOFTWARE\Wow6432Node\Microsoft")

            ' Four per-user prefixes are appended for each string GetterCollection.DisableItem()
            ' yields; an entry X adds, for example, 'X\SOFTWARE\Classes'. With no entries, the
            ' list keeps just the six machine-wide prefixes.
            For Each userSid In GetterCollection.DisableItem()
                policy.Add(userSid & "\SOFTWARE\Wow6432Node\Classes")
                policy.Add(userSid & "\SOFTWARE\Classes")
                policy.Add(userSid & "\SOFTWARE\Wow6432Node\Microsoft")
                policy.Add(userSid & "\SOFTWARE\Microsoft")
            Next
        End Sub

        ''' <summary>
        ''' Obtine user Sids
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function GetUserSids() As List(Of String)
            ' Lists the direct subkeys of HKEY_USERS and drops '.DEFAULT' and any name ending in
            ' '_Classes'. For subkeys 'S-1-5-18', 'S-1-5-21-1', 'S-1-5-21-1_Classes' and
            ' '.DEFAULT', the result is the first two. EndsWith here is case-sensitive.
            Return BridgeWrapperProperty.EnumerateSections(RegistryClasses.HKEY_USERS, "").Where(Function(k) k <> ".DEFAULT" AndAlso Not k.EndsWith("_Classes")).ToList()
        End Function

        ''' <summary>
        ''' Main entry point. It takes the apps to clean (their Key, Name and Publisher) and
        ''' locations already known to belong to them, and returns every leftover registry entry
        ''' found. The steps run in a fixed order because later sweeps match against names gathered
        ''' earlier: installer keys first, then component paths, type libraries, CLSIDs and ProgIDs,
        ''' and finally the broad SOFTWARE sweeps. Cancellation at any checkpoint returns an empty
        ''' list rather than partial results and leaves componentsLocations untouched. An exception
        ''' is reported through AlgoSingletonProducer.Handle and also yields an empty list.
        ''' </summary>
        Public Function GetRegistryLeftovers(ByVal apps As List(Of SmartyApp), ByVal componentsLocations As List(Of String), ByVal cancellationToken As CancellationToken) As List(Of RegistryResult)
            parser = cancellationToken
            Try
                ' Working set of locations, compared case-insensitively and without empty entries;
                ' duplicates from the input collapse here. It grows with component paths and task
                ' files, loses shared DLL paths, is filtered down to drive paths before the
                ' SOFTWARE sweep, and is finally copied back into componentsLocations.
                Dim componentsLocationCollection = New HashSet(Of String)(componentsLocations.Where(Function(l) Not String.IsNullOrEmpty(l)), StringComparer.OrdinalIgnoreCase)
                ' Profile hives under HKEY_USERS. Each per-user location below is built as sid
                ' followed by a path and searched under HKEY_USERS, except installer UserData,
                ' which is looked up under HKLM.
                Dim ownerSids = GetUserSids()
                ' Only apps whose Key passes MappingItemStrategy.IsGUID take part in the installer
                ' lookups. Each such key is upper-cased and passed through
                ' ProxySingletonProducer.CompressGuid, and the results are the names searched
                ' under Installer Products, Features, UpgradeCodes and Components. Apps with
                ' non-GUID keys still contribute their names and keys to the later sweeps.
                Dim compressedAppsKeys = apps.Where(Function(k) MappingItemStrategy.IsGUID(k.Key)).Select(Function(app) ProxySingletonProducer.CompressGuid(app.Key.ToUpperInvariant())).ToList()
                Dim registryResults = New List(Of RegistryResult)

                '//get HKLM and HKU InstallerUserData
                Dim classesInstallerKeys As New List(Of KeyValuePair(Of RegistryClasses, String)) From {
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Installer\Products"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Installer\Features")
                }

                ' Adds HKLM ...\Installer\UserData\<sid>\Products for every profile hive. A
                ' per-user installation registered under that user's UserData is then found by the
                ' same subkey-name lookup as the machine-wide Products and Features keys.
                classesInstallerKeys.AddRange(ownerSids.Select(Function(userSid) New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\" & userSid & "\Products")))

                ' For each compressed code, existing Products and Features subkeys named after it
                ' are recorded as whole keys. Both UpgradeCodes trees are also searched
                ' recursively for a value whose name equals the code. Because both whole-key flags
                ' are True, an upgrade-code key whose only value is this product is reported
                ' whole, while a key shared with other products yields just this value. A
                ' cancellation breaks the loop, and the check after it returns.
                If compressedAppsKeys.Any() Then
                    For Each compressedAppKey In compressedAppsKeys.Where(Function(k) Not String.IsNullOrEmpty(k))

                        If parser.IsCancellationRequested Then Exit For

                        registryResults.AddRange(GetRegistryResultFromPath(classesInstallerKeys, compressedAppKey))

                        registryResults.AddRange(GetByValueName(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UpgradeCodes", New HashSet(Of String)({compressedAppKey}, StringComparer.OrdinalIgnoreCase), True, False, True, True))
                        registryResults.AddRange(GetByValueName(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Installer\UpgradeCodes", New HashSet(Of String)({compressedAppKey}, StringComparer.OrdinalIgnoreCase), True, False, True, True))
                    Next
                End If

                ' Stays empty for the whole method. Each cancellation checkpoint returns it, so a
                ' cancelled scan reports nothing rather than a partial set.
                Dim componentsInstallerLeftovers As New List(Of RegistryResult)
                If parser.IsCancellationRequested Then
                    Return componentsInstallerLeftovers
                End If

                'Registry.LocalMachine SOFTWARE\Classes\Installer\Products\... = Hkey\SubKey
                'registry value name (61-63 char = GUID encoded, 60 = Product Name without Vendor) = ValueName
                '  registry value binary ("PackageCode") or MultiString (Feature?) = ValueValue path to installer files
                Dim processedComponents As List(Of RegistryResult) = GetComponents(compressedAppsKeys)

                ' Component paths that another product also registers. processedComponents, filled
                ' just above by GetComponents, holds this app's components with the path in
                ' ValueValue. Any path that a sibling product under the same upgrade code also
                ' uses is collected here and kept out of the location set.
                Dim appsComponentsLocations = New List(Of String) 'C:\Program files\...
                Dim localMachineComponentCodes = New List(Of String)

                ' Only value-level upgrade-code results are used. They appear when the
                ' upgrade-code key held more than one product, so the key's other values name
                ' sibling products. Whole-key results have an empty ValueName and are skipped,
                ' since that key held this product alone.
                Dim tempProcessedComponents = registryResults.Where(Function(r) Not String.IsNullOrEmpty(r.ValueName) AndAlso MappingItemStrategy.ContainsNoCase(r.SubKey, "installer\upgradecodes"))
                For Each upgrade In tempProcessedComponents

                    If parser.IsCancellationRequested Then
                        Return componentsInstallerLeftovers
                    End If

                    ' Collects the other entries of the upgrade-code key, excluding the app's own
                    ' code through a case-sensitive String.Equals. For a key holding A (this app),
                    ' B and C, the list gains B and C.
                    localMachineComponentCodes.AddRange(BridgeWrapperProperty.EnumRegValues(upgrade.Hkey, upgrade.SubKey).Where(Function(v) Not upgrade.ValueName.Equals(v)))
                Next

                If localMachineComponentCodes.Any() Then
                    '//remove duplicates
                    localMachineComponentCodes = localMachineComponentCodes.Distinct().Where(Function(code) Not compressedAppsKeys.Contains(code)).ToList()
                    '//don't use RegistryClasses.HKEY_CLASSES_ROOT it goes to \Software\Classes on 64bit (and so on 32bit OS!)
                    Dim processedComponent = GetComponents(localMachineComponentCodes)

                    ' A sibling component counts as shared when its path equals the path of one of
                    ' the app's own components, compared with String.Equals (case-sensitive). For
                    ' example, if both products register 'C:\Common\lib.dll', that path is put in
                    ' appsComponentsLocations.
                    For Each c In processedComponent
                        If parser.IsCancellationRequested Then
                            Return componentsInstallerLeftovers
                        End If

                        If processedComponents.Any(Function(component) c.ValueValue.Equals(component.ValueValue)) Then
                            appsComponentsLocations.Add(c.ValueValue)
                        End If
                    Next
                End If

                ' Adds each of the app's component paths that is non-empty, longer than five
                ' characters, not an exception per GetterCollection.FileItemIsException, and not
                ' shared with a sibling product. Values that start with a digit rather than a
                ' drive letter also pass this filter; GetRegistryLocationsFromComponents handles
                ' them later.
                If processedComponents.Any() Then
                    'Registry.ClassesRoot SOFTWARE\Classes\Installer\Components\6-chars-of-msi-file-or-numbers => ValueName
                    'Registry.LocalMachine SOFTWARE\Classes\Installer\Components\6-chars-of-msi-file => Possible MSI Cache package
                    processedComponents.Select(Function(c) c.ValueValue).Where(Function(c) Not String.IsNullOrEmpty(c) AndAlso c.Length > 5 AndAlso Not GetterCollection.FileItemIsException(c, True, False) AndAlso Not appsComponentsLocations.Contains(c)).OrderBy(Function(c) c.Length).ToList().ForEach(Sub(c) componentsLocationCollection.Add(c))
                ElseIf Not componentsLocationCollection.Any() Then
                    ' With no components and no supplied locations, the later sweeps have nothing
                    ' to match against, so the scan ends here with an empty list. The product keys
                    ' already gathered in registryResults are dropped as well.
                    Return New List(Of RegistryResult)
                End If

                If parser.IsCancellationRequested Then
                    Return componentsInstallerLeftovers
                End If

                'TypeLib Library
                Dim lmTypeLibClsids = New ConcurrentDictionary(Of RegistryResult, Byte)
                ' TypeLib roots: the machine key plus each profile's Classes\TypeLib under
                ' HKEY_USERS. lmTypeLibClsids is a ConcurrentDictionary used as a thread-safe set;
                ' its Byte values are ignored.
                Dim classesTypeLibKeys As New List(Of KeyValuePair(Of RegistryClasses, String)) From {
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\TypeLib")
                }

                classesTypeLibKeys.AddRange(ownerSids.Select(Function(userSid) New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS, userSid & "\SOFTWARE\Classes\TypeLib")))

                ' Up to four roots are scanned at once, and GetTypeLibKeys runs its own four-way
                ' loop inside, so up to sixteen library keys can be read concurrently.
                ' state.Stop() prevents new iterations after cancellation but lets running ones
                ' finish.
                Parallel.ForEach(classesTypeLibKeys, New ParallelOptions With {.MaxDegreeOfParallelism = 4}, Sub(keyValuePair, state)
                                                                                                                 If parser.IsCancellationRequested Then
                                                                                                                     state.Stop()
                                                                                                                     Return
                                                                                                                 End If

                                                                                                                 GetTypeLibKeys(keyValuePair.Key, keyValuePair.Value, componentsLocationCollection, lmTypeLibClsids)
                                                                                                             End Sub)
                ' Sorted by Key, the library's subkey name, so the output order does not depend on
                ' thread timing.
                Dim lmClsids As List(Of RegistryResult) = lmTypeLibClsids.Keys.OrderBy(Function(r) r.Key).ToList()
                ' Names of the matched type libraries. A CLSID key whose TypeLib default value is
                ' in this list is claimed in GetClsidKeys, and together with the CLSID names these
                ' form ProgId.
                Dim ns = lmClsids.Select(Function(c) c.Key).ToList()

                Dim classesClsidKeys As New List(Of KeyValuePair(Of RegistryClasses, String)) From {
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\CLSID"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Wow6432Node\CLSID")
                }

                ' Per-user CLSID keys in both the native and Wow6432Node views, mirroring the two
                ' machine-wide roots.
                classesClsidKeys.AddRange(ownerSids.Select(Function(userSid) New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS, userSid & "\SOFTWARE\Classes\CLSID")))
                classesClsidKeys.AddRange(ownerSids.Select(Function(userSid) New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS, userSid & "\SOFTWARE\Classes\Wow6432Node\CLSID")))

                Dim lmAppKeysVS80 = New ConcurrentDictionary(Of RegistryResult, Byte)
                ' Each CLSID root is scanned by GetClsidKeys. A class is claimed when its TypeLib
                ' is in ns, or when one of its server, icon, command or CodeBase paths starts with
                ' a location. All parallel root scans add to the shared lmAppKeysVS80 set.
                Parallel.ForEach(classesClsidKeys, New ParallelOptions With {.MaxDegreeOfParallelism = 4}, Sub(keyValuePair, state)
                                                                                                               If parser.IsCancellationRequested Then
                                                                                                                   state.Stop()
                                                                                                                   Return
                                                                                                               End If
                                                                                                               GetClsidKeys(keyValuePair.Key, keyValuePair.Value, ns, componentsLocationCollection, lmAppKeysVS80)
                                                                                                           End Sub)
                ' Sorted by SubKey for a stable order. Each entry also carries the CLSID's AppId
                ' value, used further down to find AppID keys.
                Dim cls = lmAppKeysVS80.Keys.OrderBy(Function(k) k.SubKey).ToList()

                ' Every claimed CLSID name plus every matched type-library name, compared
                ' case-insensitively. This set is the list of COM identifiers owned by the apps.
                ' It drives the interface, class, shellex, Shell Extensions and SOFTWARE sweeps.
                Dim ProgId = New HashSet(Of String)(cls.Select(Function(c) c.Key).Union(ns), StringComparer.OrdinalIgnoreCase)
                ' Interfaces are searched under HKLM alone. An interface is claimed when its
                ' TypeLib or ProxyStubClsid32 default value is in ProgId.
                Dim interfaces As List(Of RegistryResult) = GetInterfaces(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Interface", ProgId)

                If parser.IsCancellationRequested Then
                    Return componentsInstallerLeftovers
                End If

                If parser.IsCancellationRequested Then
                    Return componentsInstallerLeftovers
                End If

                ' An Applications subkey is reported whole when its shell\open\command, cleaned by
                ' GetValidPath, starts with a location. These results pass True as the sixth
                ' RegistryResult argument, like the other command-path matches.
                Dim uninstallOfCLICommand As List(Of RegistryResult) = GetByShellOpenCommandValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Applications", componentsLocationCollection)
                ' Class subkeys under Classes are claimed when their default value or their CLSID
                ' default is in ProgId, or when their open command or DefaultIcon path starts with
                ' a location. Machine-wide keys are scanned first, then each profile's.
                Dim uninstallOfMSIData As List(Of RegistryResult) = GetClasses(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes", ProgId, componentsLocationCollection)

                For Each ownerSid In ownerSids
                    If parser.IsCancellationRequested Then
                        Return componentsInstallerLeftovers
                    End If
                    uninstallOfMSIData.AddRange(GetClasses(RegistryClasses.HKEY_USERS, ownerSid & "\SOFTWARE\Classes", ProgId, componentsLocationCollection))
                Next

                ' Sorted after merging the per-user results so the order is stable. The sort
                ' relies on RegistryResult's default comparer.
                uninstallOfMSIData = uninstallOfMSIData.OrderBy(Function(c) c).ToList()

                ' Combines command-path matches and class matches solely as input to
                ' GetFileExtensions, which keeps only the entries flagged IsFileExtensionClass.
                ' Both lists are also added to the final result separately.
                Dim uninstallOfMSI = New List(Of RegistryResult)
                uninstallOfMSI.AddRange(uninstallOfCLICommand)
                uninstallOfMSI.AddRange(uninstallOfMSIData)

                ' Cleaned display names from ProxySingletonProducer.GetCleanAppName. They are
                ' passed to GetFileExtensions, and the non-empty ones join the name list of the
                ' SOFTWARE sweep.
                Dim appKeys = New List(Of String)
                For Each app In apps
                    appKeys.Add(ProxySingletonProducer.GetCleanAppName(app.Name, False, app.Publisher))
                Next
                ' Extension keys are examined in three places: HKLM Classes, each profile's
                ' Classes, and each profile's Explorer\FileExts, which holds the per-user
                ' OpenWithList and OpenWithProgids entries.
                Dim fileExts = GetFileExtensions(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes", uninstallOfMSI, appKeys)

                For Each ownerSid In ownerSids

                    If parser.IsCancellationRequested Then
                        Return componentsInstallerLeftovers
                    End If

                    fileExts.AddRange(GetFileExtensions(RegistryClasses.HKEY_USERS, ownerSid & "\SOFTWARE\Classes", uninstallOfMSI, appKeys))
                    fileExts.AddRange(GetFileExtensions(RegistryClasses.HKEY_USERS, ownerSid & "\Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts", uninstallOfMSI, appKeys))
                Next

                If parser.IsCancellationRequested Then
                    Return componentsInstallerLeftovers
                End If

                ' Default values anywhere below *\shellex and Directory are matched against ProgId
                ' with IsMatch2. A handler subkey whose default value contains one of the app's
                ' identifiers is reported whole, because GetFromValues treats a default-value
                ' match that way.
                Dim shellExt1 = GetByValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\*\shellex", ProgId)
                shellExt1.AddRange(GetByValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Directory", ProgId))

                If parser.IsCancellationRequested Then
                    Return componentsInstallerLeftovers
                End If

                ' Installer\Folders stores folders as value names. The match set starts from
                ' locations longer than six characters that are not .lnk shortcuts. These are
                ' mapped through ListenerSingletonConsumer.GetPath(s, True) and screened by
                ' FileItemIsException. A value name qualifies when it starts with one of the
                ' resulting paths, ignoring case.
                Dim shellFolders As List(Of RegistryResult) = GetByValueName(RegistryClasses.HKEY_LOCAL_MACHINE,
                                                                             "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\Folders",
                                                           New HashSet(Of String)(componentsLocationCollection.Where(Function(s) s.Length > 6 AndAlso Not s.EndsWith(".lnk", StringComparison.InvariantCultureIgnoreCase)).Select(Function(s) ListenerSingletonConsumer.GetPath(s, True)).Where(Function(path) Not GetterCollection.FileItemIsException(path, True, False)), StringComparer.OrdinalIgnoreCase))

                ' Sorted by folder path, so a parent folder comes before its subfolders in the
                ' output.
                shellFolders = shellFolders.OrderBy(Function(f) f.ValueName).ToList()

                If parser.IsCancellationRequested Then
                    Return componentsInstallerLeftovers
                End If

                ' SharedDlls value names are file paths and their data is a reference count. Both
                ' the native and the Wow6432Node lists are matched by location prefix.
                Dim shareDlls As List(Of RegistryResult) = GetByValueName(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\SharedDlls", componentsLocationCollection)
                shareDlls.AddRange(GetByValueName(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\SharedDlls", componentsLocationCollection))

                Dim deletedShareDll = New List(Of RegistryResult)

                For Each dll In shareDlls

                    ' A count above one means other installations still reference the file. The
                    ' entry is then kept out of the results, and its exact path is removed from
                    ' the location set so later sweeps ignore it. For example, a count of 3 is
                    ' kept and a count of 1 is reported. Because removal is by exact name, a
                    ' folder entry that contains the file stays in the set.
                    If MappingItemStrategy.ToInt(BridgeWrapperProperty.GetRegValue(dll.Hkey, dll.SubKey, dll.ValueName, "", False)) > 1 Then
                        deletedShareDll.Add(dll)
                        componentsLocationCollection.Remove(dll.ValueName)
                    End If
                Next

                ' Removal happens after the loop because a List cannot be modified while For Each
                ' enumerates it.
                deletedShareDll.ForEach(Sub(d) shareDlls.Remove(d))

                'COM objects
                Dim shellExtensions As List(Of RegistryResult) = GetByValueName(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Shell Extensions", ProgId, True, False)

                ' Task subkeys under TaskCache\Tasks whose 'Actions' value contains a location are
                ' reported whole. Each result's Key is the task's subkey name, which the other
                ' TaskCache lists use to refer to the task.
                Dim schedules As List(Of RegistryResult) = GetByValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Tasks", componentsLocationCollection, "Actions", True, True)
                ' For each matched task, its 'Path' value is appended to
                ' StrategySingletonProducer.CollectWrapper() & '\Tasks'. When that file exists, it
                ' joins the location set, so later sweeps and the caller treat it as the app's.
                For Each path In schedules.Select(Function(taskEntry) BridgeWrapperProperty.GetRegValue(taskEntry.Hkey, taskEntry.SubKey, "Path", "", False)).Where(Function(p) Not String.IsNullOrEmpty(p))

                    Dim taskEntryFile = StrategySingletonProducer.CollectWrapper() & "\Tasks" & path

                    If ListenerSingletonConsumer.PathExists(taskEntryFile) Then
                        componentsLocationCollection.Add(taskEntryFile)
                    End If
                Next

                ' Task subkey names found above. Boot, Logon and Plain are searched for subkeys
                ' whose names start with one of these IDs, and Tree for keys whose 'id' value
                ' contains one. This ties the task's other registrations to the same ID.
                Dim usedTaskIDs = New HashSet(Of String)(schedules.Select(Function(t) t.Key), StringComparer.OrdinalIgnoreCase)
                'EncryptedData only for other users
                schedules.AddRange(GetByKeyName(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Boot", usedTaskIDs))
                schedules.AddRange(GetByKeyName(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Logon", usedTaskIDs))
                schedules.AddRange(GetByKeyName(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Plain", usedTaskIDs))
                schedules.AddRange(GetByValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Tree", usedTaskIDs, "id", True, True))

                ' Event log sources anywhere below EventLog whose EventMessageFile contains a
                ' location are reported whole, keyed by the source's subkey name.
                Dim messageSources As List(Of RegistryResult) = GetByValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Services\EventLog", componentsLocationCollection, "EventMessageFile", True, True)

                If parser.IsCancellationRequested Then
                    Return componentsInstallerLeftovers
                End If

                ' Autorun, Control Panel and firewall keys, plus the per-user Run keys appended
                ' below. All are searched by GetByValue with valueName '*' and isRecursive False:
                ' every value of the key and of its immediate subkeys is read. A value whose data
                ' contains a location is reported on its own, except the unnamed default value,
                ' which marks its whole key.
                Dim startMenuAutoStartKeys = New List(Of KeyValuePair(Of RegistryClasses, String)) From {
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Control Panel\Cpls"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Services\SharedAccess\Parameters\FirewallPolicy\FirewallRules"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Services\SharedAccess\Parameters\FirewallPolicy\RestrictedServices\AppIso\FirewallRules"),
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Services\SharedAccess\Parameters\FirewallPolicy\StandardProfile\AuthorizedApplications\List")
                }

                ' Per-user stores (compatibility assistant and MuiCache) whose value names are
                ' file paths. They are matched by value-name prefix rather than by data, one
                ' location at a time and without recursion.
                Dim softwareMicrosoftValueLocations = New List(Of KeyValuePair(Of RegistryClasses, String))

                For Each ownerSid In ownerSids
                    If parser.IsCancellationRequested Then
                        Return componentsInstallerLeftovers
                    End If

                    'user HKLM, user Sid
                    startMenuAutoStartKeys.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS, ownerSid & "\SOFTWARE\Microsoft\Windows\CurrentVersion\Run"))
                    startMenuAutoStartKeys.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS, ownerSid & "\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run"))

                    softwareMicrosoftValueLocations.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS, ownerSid & "\SOFTWARE\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Compatibility Assistant\Persisted"))
                    softwareMicrosoftValueLocations.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS, ownerSid & "\SOFTWARE\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Compatibility Assistant\Store"))
                    softwareMicrosoftValueLocations.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_USERS, ownerSid & "\SOFTWARE\Classes\Local Settings\Software\Microsoft\Windows\Shell\MuiCache"))
                Next

                'default values
                Dim softwareMicrosoftValues As List(Of RegistryResult) = GetByValue(startMenuAutoStartKeys, componentsLocationCollection, "*", False, True)

                Dim appPathValueLocations = New List(Of KeyValuePair(Of RegistryClasses, String)) From {
                    New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths")
                }

                ' App Paths subkeys are read the same way but with resultIsWholeKey True, so any
                ' value containing a location reports its whole subkey.
                softwareMicrosoftValues.AddRange(GetByValue(appPathValueLocations, componentsLocationCollection, "*", False, True, True))  '//only default keys windows keep it

                ' Installer\Assemblies subkey names encode paths with '|' instead of '\'. The
                ' locations are converted the same way and matched as name prefixes; for example,
                ' 'C:\App\' becomes 'C:|App|'.
                softwareMicrosoftValues.AddRange(GetByKeyName(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\Installer\Assemblies", New HashSet(Of String)(componentsLocationCollection.Select(Function(c) c.Replace("\", "|")), StringComparer.OrdinalIgnoreCase)))

                For Each softwareMicrosoftValueLocation In softwareMicrosoftValueLocations
                    softwareMicrosoftValues.AddRange(GetByValueName(softwareMicrosoftValueLocation.Key, softwareMicrosoftValueLocation.Value, componentsLocationCollection))
                Next

                'only local machine here
                Dim softwareMicrosoftKeyNames = New HashSet(Of String)(apps.Select(Function(a) a.Key), StringComparer.OrdinalIgnoreCase)

                ' Uninstall subkeys in both views whose names start with an app's Key. The prefix
                ' test is case-sensitive even though the set ignores case, because StartsWith does
                ' not use the set's comparer.
                softwareMicrosoftValues.AddRange(GetByKeyName(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall", softwareMicrosoftKeyNames))
                softwareMicrosoftValues.AddRange(GetByKeyName(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall", softwareMicrosoftKeyNames))

                ' AppIDs recorded from the claimed CLSID keys. An AppID subkey named like one of
                ' them is reported whole (current culture, ignoring case), as is a subkey whose
                ' 'AppID' value equals one exactly. An empty location set is passed, so only these
                ' IDs can match.
                Dim appIds = cls.Where(Function(clsid) Not String.IsNullOrEmpty(clsid.AppId)).Select(Function(clsid) clsid.AppId).Distinct().ToList()
                If appIds.Any() Then
                    softwareMicrosoftValues.AddRange(GetByKeyNameOrValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\AppID", "AppID", appIds, New HashSet(Of String)(StringComparer.OrdinalIgnoreCase), False, Nothing))
                End If

                If parser.IsCancellationRequested Then
                    Return componentsInstallerLeftovers
                End If

                ' Names for the SOFTWARE sweep: ProgId, the matched class key names, the caller's
                ' original locations, the cleaned app names, and each app's Name and Key.
                Dim keyNameOrValueItems As List(Of String) = New List(Of String)
                keyNameOrValueItems.AddRange(ProgId)
                keyNameOrValueItems.AddRange(uninstallOfMSIData.Select(Function(c) c.Key).ToList())
                keyNameOrValueItems.AddRange(componentsLocations)
                keyNameOrValueItems.AddRange(appKeys.Where(Function(a) Not String.IsNullOrEmpty(a)))
                For Each app In apps
                    keyNameOrValueItems.Add(app.Name)
                    keyNameOrValueItems.Add(app.Key)
                Next

                ' Items shorter than five characters are dropped, which keeps short strings from
                ' matching unrelated keys. For example, 'Zip' is removed and 'Zipper' stays.
                keyNameOrValueItems = keyNameOrValueItems.Where(Function(m) m.Length >= 5).ToList()

                ' Must run after every prefix scan above and before the SOFTWARE sweep. From here
                ' on the sweeps match only the reduced drive-path set, which is also returned.
                Dim unfilteredComponentsLocations = componentsLocationCollection
                ' FilterComponents keeps only drive paths (second character ':') and collapses
                ' files into their folder. Entries starting with a two-digit registry code survive
                ' only in unfilteredComponentsLocations, which still refers to the original set
                ' object.
                componentsLocationCollection = FilterComponents(componentsLocationCollection)

                ' Recursive sweep of HKLM\SOFTWARE. A subkey whose name equals an item is reported
                ' whole. A value whose name or data equals an item, or whose data contains a
                ' filtered location, is also reported. Recursion stops at keys under the policy
                ' prefixes.
                softwareMicrosoftValues.AddRange(GetByKeyNameOrValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE", "*", keyNameOrValueItems, componentsLocationCollection, True, policy))

                For Each ownerSid In ownerSids
                    If parser.IsCancellationRequested Then
                        Return componentsInstallerLeftovers
                    End If
                    ' The same sweep over each profile's SOFTWARE. Here the policy entries take
                    ' effect only where the profile name matches a prefix added in the
                    ' constructor.
                    softwareMicrosoftValues.AddRange(GetByKeyNameOrValue(RegistryClasses.HKEY_USERS, ownerSid & "\SOFTWARE", "*", keyNameOrValueItems, componentsLocationCollection, True, policy))
                Next

                If parser.IsCancellationRequested Then
                    Return componentsInstallerLeftovers
                End If

                ' Locations written as registry paths (with a leading two-digit code) are resolved
                ' to existing keys or values and reported.
                Dim registryLocations As List(Of RegistryResult) = GetRegistryLocationsFromComponents(unfilteredComponentsLocations, ownerSids)

                Dim componentsLeftovers = New List(Of RegistryResult)
                ' Each of the app's component entries becomes a whole-key result for its component
                ' subkey; the value name and path are dropped, and the results are sorted by
                ' component code.
                componentsLeftovers.AddRange(processedComponents.Select(Function(c) New RegistryResult(c.Hkey, c.SubKey, c.Key, "", "", False, "") With {.DeleteEntireFolder = True}).OrderBy(Function(c) c.Key).ToList())

                ' The groups are concatenated in this order without de-duplication across groups,
                ' so an entry found by two searches appears twice.
                componentsLeftovers.AddRange(lmClsids)
                componentsLeftovers.AddRange(interfaces)
                componentsLeftovers.AddRange(cls)
                componentsLeftovers.AddRange(uninstallOfMSIData)
                componentsLeftovers.AddRange(fileExts)
                componentsLeftovers.AddRange(shellExt1)
                componentsLeftovers.AddRange(uninstallOfCLICommand)
                componentsLeftovers.AddRange(shellFolders)
                componentsLeftovers.AddRange(shareDlls)
                componentsLeftovers.AddRange(schedules)
                componentsLeftovers.AddRange(registryResults)
                componentsLeftovers.AddRange(softwareMicrosoftValues)
                componentsLeftovers.AddRange(registryLocations)
                componentsLeftovers.AddRange(shellExtensions)
                componentsLeftovers.AddRange(messageSources)
                ' componentsLocations also serves as an output: it is replaced with the filtered
                ' drive-path set, including task files found above. The working set is then
                ' cleared; unfilteredComponentsLocations refers to a different set object and is
                ' not affected.
                componentsLocations.Clear()
                componentsLocations.AddRange(componentsLocationCollection)
                componentsLocationCollection.Clear()

                Return componentsLeftovers

            Catch ex As Exception
                ' Any exception escaping the steps above is reported here, and the method falls
                ' through to return an empty list.
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
            Return New List(Of RegistryResult)
        End Function

        ''' <summary>
        ''' Collects the app's Windows Installer component entries. For each compressed product
        ''' code, it searches HKLM ...\Installer\UserData\&lt;entry&gt;\Components for every string
        ''' from GetterCollection.DisableItem(). These lookups use DisableItem() rather than the
        ''' HKEY_USERS hive list from GetUserSids.
        ''' </summary>
        Private Function GetComponents(ByVal appUninstallKeysCompressed As List(Of String)) As List(Of RegistryResult)

            Dim registryResults As New List(Of RegistryResult)

            Try

                If appUninstallKeysCompressed.Any() Then
                    For Each appUninstallKeyCompressed In appUninstallKeysCompressed.Where(Function(k) Not String.IsNullOrEmpty(k))
                        For Each userSid In GetterCollection.DisableItem()
                            registryResults.AddRange(GetComponents(appUninstallKeyCompressed, $"SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\{userSid}\Components"))
                        Next
                    Next
                End If
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try

            Return registryResults
        End Function

        ''' <summary>
        ''' Reduces a location set to non-overlapping drive paths. A folder is preferred over its
        ''' files when most of the folder belongs to the app. Returns a new case-insensitive set;
        ''' after an exception, the entries added so far are returned.
        ''' </summary>
        Private Function FilterComponents(ByVal componentsLocations As HashSet(Of String)) As HashSet(Of String)

            Dim filteredCollection As HashSet(Of String) = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

            Try
                ' Keeps only entries longer than five characters with ':' at index 1, so
                ' registry-code entries and relative names drop out. They are sorted by
                ' parent-folder length before insertion, so in practice shallower paths are
                ' visited first and become the prefixes that deeper ones are checked against.
                Dim componentsLocationCollection As HashSet(Of String) = New HashSet(Of String)(componentsLocations.Where(Function(dir) Not String.IsNullOrEmpty(dir) AndAlso dir.Length > 5 AndAlso dir.Substring(1, 1) = ":").OrderBy(Function(l) ListenerSingletonConsumer.GetDirectoryName(l).Length), StringComparer.OrdinalIgnoreCase)

                For Each location In componentsLocationCollection
                    ' The trailing backslash is removed so that 'C:\App\' and 'C:\App' compare and
                    ' prefix-match alike.
                    Dim realLocation = If(location.EndsWith("\", StringComparison.InvariantCulture), location.Substring(0, location.Length - 1), location)
                    Dim isDirectory = ListenerSingletonConsumer.IsDirectory(location)
                    ' filePath is the parent folder of a file, or the folder itself. If it is
                    ' already in the result, the location is covered and skipped.
                    Dim filePath = If(Not isDirectory, ListenerSingletonConsumer.GetDirectoryName(location), realLocation)

                    If String.IsNullOrEmpty(filePath) OrElse Not filteredCollection.Contains(filePath) Then
                        If Not isDirectory Then

                            ' For a file, the share of its folder's files that are also listed
                            ' decides what is kept. With four of five files listed, perc is 80 and
                            ' the folder replaces the file; with two of five (40), the file is
                            ' kept. A folder holding at most one file is taken instead of the
                            ' file.
                            Dim files As List(Of String) = ListenerSingletonConsumer.GetFiles(filePath).ToList()
                            Dim count = files.Where(Function(file) componentsLocationCollection.Contains(file)).Count()
                            Dim perc = If(count > 0, count / files.Count * 100.0, 0)
                            If (files.Count <= 1 OrElse perc > 60.0) <> isDirectory Then
                                realLocation = filePath
                            ElseIf isDirectory Then
                                Continue For
                            End If
                        End If

                        If String.IsNullOrEmpty(filePath) OrElse Not filteredCollection.Contains(filePath) Then
                            ' A candidate is added only if no kept entry is a case-insensitive
                            ' string prefix of it, and it is not an exception once '?' characters
                            ' are removed. For example, with 'C:\App' kept, 'C:\App\bin' is
                            ' skipped.
                            If Not filteredCollection.Any(Function(dir) realLocation.StartsWith(dir, StringComparison.InvariantCultureIgnoreCase)) AndAlso
                            Not GetterCollection.FileItemIsException(realLocation.Replace("?", String.Empty), True, False) Then
                                filteredCollection.Add(realLocation)
                            End If

                        End If

                    End If
                Next

            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try

            Return filteredCollection
        End Function

        ''' <summary>
        ''' Turns location strings that encode registry paths into RegistryResult entries. Only
        ''' strings whose first character is a digit are considered. The first two characters choose
        ''' the root, and the text after the fourth character is the key path, which CheckTargetKey
        ''' then adjusts to where it actually exists.
        ''' </summary>
        Private Function GetRegistryLocationsFromComponents(ByVal components As HashSet(Of String), ByVal userSids As List(Of String)) As List(Of RegistryResult)

            Dim registryResults As New List(Of RegistryResult)

            Try

                For Each component In components.Where(Function(c) Char.IsDigit(c.Take(1).First())) 'C:\\  or 00\  01\

                    Dim registryClass As Nullable(Of RegistryClasses) = GetRegistryClassFromComponentPath(component)

                    If registryClass.HasValue Then

                        ' For example, '02:\SOFTWARE\Vendor\App' gives root HKEY_LOCAL_MACHINE and
                        ' subKey 'SOFTWARE\Vendor\App'.
                        Dim subKey As String = component.Substring(4)
                        Dim valueName As String = String.Empty
                        Dim targetClass As RegistryClasses = registryClass.Value

                        ' CheckTargetKey updates targetClass, subKey and valueName in place. An
                        ' empty valueName leaves the result pointing at the key itself.
                        If CheckTargetKey(targetClass, subKey, valueName, userSids) Then

                            registryResults.Add(New RegistryResult(targetClass, subKey, Nothing, valueName, "", False, ""))
                        End If
                    End If
                Next

            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try

            Return registryResults
        End Function

        ''' <summary>
        ''' Checks that a decoded registry path exists and rewrites it, through the ByRef
        ''' parameters, into an HKLM or HKEY_USERS form. If the key is missing, its last segment is
        ''' treated as a value name under the parent key, also trying the Wow6432Node view for
        ''' SOFTWARE paths. HKEY_CLASSES_ROOT is redirected to HKLM Software\Classes when the key
        ''' exists there. HKEY_CURRENT_USER and other HKEY_CLASSES_ROOT paths go to the first
        ''' profile hive that contains them; if none does, the result is False.
        ''' </summary>
        Private Function CheckTargetKey(ByRef registryClass As RegistryClasses, ByRef subKey As String, ByRef valueName As String, ByVal userSids As List(Of String)) As Boolean

            Try
                Dim searchSubKey As String = subKey

                If Not BridgeWrapperProperty.KeyExists(registryClass, subKey) Then

                    If String.IsNullOrEmpty(subKey) Then Return False

                    Dim targetFound As Boolean = False
                    ' For example, subKey 'SOFTWARE\Vendor\Setting' splits into found = 'Setting'
                    ' and searchSubKey = 'SOFTWARE\Vendor'.
                    Dim found As String = searchSubKey.Substring(searchSubKey.LastIndexOf("\", StringComparison.Ordinal) + 1)
                    If searchSubKey.Contains("\") Then
                        searchSubKey = searchSubKey.Substring(0, searchSubKey.LastIndexOf("\", StringComparison.Ordinal))
                    End If

                    ' When the parent is missing too, the 32-bit view is tried. IndexOf finds the
                    ' first backslash of subKey (8 for 'SOFTWARE\...'), and the rest of
                    ' searchSubKey from there is appended, turning 'SOFTWARE\Vendor' into
                    ' 'SOFTWARE\Wow6432Node\Vendor'. The StartsWith test ignores case, so
                    ' 'Software\...' qualifies as well.
                    If Not BridgeWrapperProperty.KeyExists(registryClass, searchSubKey) AndAlso subKey.StartsWith("Software", StringComparison.InvariantCultureIgnoreCase) AndAlso subKey.Contains("\") Then
                        searchSubKey = "SOFTWARE\Wow6432Node" & searchSubKey.Substring(subKey.IndexOf("\", StringComparison.Ordinal))
                    End If

                    ' If the chosen parent exists, the last segment becomes the value name;
                    ' whether that value exists is not checked. Otherwise the path cannot be
                    ' resolved and False is returned.
                    If Not BridgeWrapperProperty.KeyExists(registryClass, searchSubKey) Then
                        searchSubKey = subKey
                    Else
                        valueName = found
                        targetFound = True
                    End If

                    If Not targetFound Then Return False
                End If

                ' searchSubKey equals subKey when the key existed at first, and the resolved
                ' parent otherwise.
                If registryClass = RegistryClasses.HKEY_CLASSES_ROOT AndAlso BridgeWrapperProperty.KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, "Software\Classes\" & searchSubKey) Then

                    registryClass = RegistryClasses.HKEY_LOCAL_MACHINE
                    searchSubKey = "Software\Classes\" & searchSubKey
                    subKey = searchSubKey
                    Return True
                Else

                    ' HKEY_CURRENT_USER and HKEY_CLASSES_ROOT paths are rebased onto the first
                    ' profile hive that has them; for example, HKCU 'Software\Vendor' becomes
                    ' HKEY_USERS '<sid>\Software\Vendor'. For HKEY_CLASSES_ROOT, the HKLM
                    ' Software\Classes check above takes precedence.
                    If registryClass = RegistryClasses.HKEY_CURRENT_USER OrElse registryClass = RegistryClasses.HKEY_CLASSES_ROOT Then

                        For Each userSid In userSids
                            If BridgeWrapperProperty.KeyExists(RegistryClasses.HKEY_USERS, userSid & "\" & searchSubKey) Then
                                registryClass = RegistryClasses.HKEY_USERS
                                searchSubKey = userSid & "\" & searchSubKey
                                subKey = searchSubKey
                                Return True
                            End If
                        Next

                        Return False
                    Else

                        ' HKLM and HKEY_USERS paths are kept as they are, or as shortened to the
                        ' parent or moved to Wow6432Node above.
                        subKey = searchSubKey
                        Return True
                    End If
                End If

            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Maps the two-character prefix of a registry location to its root, with both '22' and
        ''' '02' meaning HKEY_LOCAL_MACHINE. Unknown prefixes and strings shorter than two
        ''' characters give Nothing, and the caller skips those.
        ''' </summary>
        Private Function GetRegistryClassFromComponentPath(ByVal componentPath As String) As Nullable(Of RegistryClasses)

            If String.IsNullOrEmpty(componentPath) OrElse componentPath.Length < 2 Then Return Nothing

            Dim class_id = componentPath.Substring(0, 2)

            Select Case class_id
                Case "00" : Return RegistryClasses.HKEY_CLASSES_ROOT
                Case "01" : Return RegistryClasses.HKEY_CURRENT_USER
                Case "22", "02" : Return RegistryClasses.HKEY_LOCAL_MACHINE
                Case "03" : Return RegistryClasses.HKEY_USERS
                Case Else : Return Nothing
            End Select

        End Function

        ''' <summary>
        ''' For each (root, path) pair, reports root\path\keyName as a whole key when it exists.
        ''' Used to find the Products and Features subkeys named after a compressed product code.
        ''' </summary>
        Private Function GetRegistryResultFromPath(ByVal keyList As List(Of KeyValuePair(Of RegistryClasses, String)), ByVal keyName As String) As List(Of RegistryResult)
            Dim results As New List(Of RegistryResult)

            Try
                For Each keyPath In keyList
                    Dim joinedKey As String = keyPath.Value & "\" & keyName

                    If BridgeWrapperProperty.KeyExists(keyPath.Key, joinedKey) Then
                        Dim result As New RegistryResult(keyPath.Key, joinedKey, keyName, "", "", False, "") With {
                            .DeleteEntireFolder = True
                        }

                        results.Add(result)
                    End If
                Next
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try

            Return results
        End Function

        ''' <summary>
        ''' Collects the subkeys of subkey whose names match matchList into a new list. valueIsPath
        ''' selects a name-prefix test; otherwise the test is exact set membership.
        ''' </summary>
        Private Function GetByKeyName(ByVal rootKey As RegistryClasses, ByVal subkey As String, ByVal matchList As HashSet(Of String), Optional isRecursive As Boolean = False, Optional valueIsPath As Boolean = True) As List(Of RegistryResult)
            Dim results As List(Of RegistryResult) = New List(Of RegistryResult)

            GetByKeyNameRecursive(rootKey, subkey, matchList, results, isRecursive, valueIsPath)

            Return results
        End Function

        Private Sub GetByKeyNameRecursive(ByVal rootKey As RegistryClasses, ByVal subkey As String, ByVal matchList As HashSet(Of String),
                                              ByVal results As List(Of RegistryResult), Optional isRecursive As Boolean = False, Optional valueIsPath As Boolean = True)

            Try

                ' Keys that GetterCollection.RegItemIsException flags are not enumerated at all.
                If GetterCollection.RegItemIsException(rootKey, subkey, False, False) Then
                    Return
                End If

                For Each section In BridgeWrapperProperty.EnumerateSections(rootKey, subkey)

                    If parser.IsCancellationRequested Then
                        Exit Sub
                    End If

                    Dim valueKey As String = subkey & "\" & section

                    If Not String.IsNullOrEmpty(section) Then

                        ' With valueIsPath set, String.StartsWith(string) is culture-sensitive and
                        ' case-sensitive, whatever the set's comparer is; without it, Contains
                        ' uses the set's comparer. Every call in this class passes a
                        ' case-insensitive set.
                        If If(valueIsPath, matchList.Any(Function(l) section.StartsWith(l)), matchList.Contains(section)) Then
                            Dim result As New RegistryResult(rootKey, valueKey, section, "", "", False, "") With {
                                .DeleteEntireFolder = True
                            }

                            results.Add(result)
                        End If
                    End If

                    If isRecursive AndAlso BridgeWrapperProperty.HasKeys(rootKey, subkey) Then
                        For Each sub_section In BridgeWrapperProperty.EnumerateSections(rootKey, subkey)
                            If parser.IsCancellationRequested Then
                                Return
                            End If

                            Dim child As String = sub_section & "\" & section
                            GetByKeyNameRecursive(rootKey, child, matchList, results, isRecursive, valueIsPath)
                        Next
                    End If
                Next

            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Entry point for the name-or-value sweep; the recursive walk gathers its results in a new
        ''' list.
        ''' </summary>
        Private Function GetByKeyNameOrValue(ByVal rootKey As RegistryClasses, ByVal subkey As String, ByVal nameOfValue As String, ByVal matchListKeys As List(Of String), ByVal matchListLocations As HashSet(Of String), Optional isRecursive As Boolean = False, Optional keysToIgnored As List(Of String) = Nothing) As List(Of RegistryResult)
            Dim results As List(Of RegistryResult) = New List(Of RegistryResult)

            GetByKeyNameOrValueRecursive(rootKey, subkey, nameOfValue, matchListKeys, matchListLocations, results, isRecursive, keysToIgnored)

            Return results
        End Function

        ''' <summary>
        ''' AndAlso binds tighter than OrElse, so the test reads: either value is non-empty and
        ''' equals a listed key or location, or some location occurs in value (ignoring case) and
        ''' value contains exactly one ':'. The colon rule rejects strings holding several drive
        ''' paths: 'C:\App\a.exe' can match 'C:\App', but 'C:\App\a.exe;D:\x' cannot.
        ''' </summary>
        Private Function isMatch(ByVal value As String, ByVal matchListKeys As List(Of String), ByVal matchListLocations As HashSet(Of String)) As Boolean
            Return Not String.IsNullOrEmpty(value) AndAlso (matchListKeys.Contains(value) OrElse matchListLocations.Contains(value)) OrElse matchListLocations.Any(Function(l) MappingItemStrategy.ContainsNoCase(value, l) AndAlso value.Count(Function(c) c = ":") = 1)
        End Function

        ''' <summary>
        ''' Walks the subkeys of subkey, recursively when isRecursive is set. A subkey whose name
        ''' equals an item in matchListKeys is reported whole and not descended into. Otherwise,
        ''' with nameOfValue '*', each value is matched by name or by data. With a specific
        ''' nameOfValue, only that value's data is tested, and a match reports the whole subkey.
        ''' </summary>
        Private Sub GetByKeyNameOrValueRecursive(ByVal rootKey As RegistryClasses, ByVal subkey As String, ByVal nameOfValue As String, ByVal matchListKeys As List(Of String), ByVal matchListLocations As HashSet(Of String),
                                              ByVal results As List(Of RegistryResult), Optional isRecursive As Boolean = False, Optional keysToIgnored As List(Of String) = Nothing)

            Dim valueKey As String = subkey

            Try

                If GetterCollection.RegItemIsException(rootKey, valueKey, False, False) Then Return

                For Each sectionKeyName In BridgeWrapperProperty.EnumerateSections(rootKey, valueKey)

                    If parser.IsCancellationRequested Then
                        Return
                    End If

                    Dim stockSectionKey As String = valueKey & "\" & sectionKeyName

                    If Not GetterCollection.RegItemIsException(rootKey, stockSectionKey, False, False) Then

                        ' keysToIgnored is tested against the parent key, not the subkey. Once
                        ' recursion reaches a key under a skipped prefix, the first non-exception
                        ' subkey ends the whole level. For example, with 'SOFTWARE\Classes'
                        ' listed, the key SOFTWARE\Classes is still matched by name and values,
                        ' but its children are not.
                        If keysToIgnored IsNot Nothing AndAlso keysToIgnored.Any(Function(k) valueKey.StartsWith(k, StringComparison.InvariantCultureIgnoreCase)) Then
                            Return
                        End If

                        ' The name comparison uses the current culture and ignores case.
                        If Not String.IsNullOrEmpty(sectionKeyName) AndAlso matchListKeys.Any(Function(m) m.Equals(sectionKeyName, StringComparison.CurrentCultureIgnoreCase)) Then

                            Dim result As New RegistryResult(rootKey, stockSectionKey, sectionKeyName, "", "", False, "") With {
                                .DeleteEntireFolder = True
                            }

                            results.Add(result)
                            Continue For
                        Else
                            Dim values As List(Of String)
                            Dim singleValue As Boolean
                            Dim matched As Boolean 'match value name or value

                            If nameOfValue = "*" Then
                                values = BridgeWrapperProperty.EnumerateValues(rootKey, stockSectionKey).ToList()
                                ' A key counts as single-valued when it has one value, or two
                                ' values of which one is the unnamed default. A match then reports
                                ' the whole key and stops reading its values.
                                singleValue = values.Count = 1 OrElse (values.Count = 2 And values.Any(Function(v) String.IsNullOrEmpty(v)))
                                For Each valueName In values

                                    If parser.IsCancellationRequested Then
                                        Return
                                    End If
                                    Dim defaultvalue = String.Empty
                                    ' A value matches when its name equals an item. Failing that,
                                    ' it matches when its data equals an item. Failing that, data
                                    ' longer than five characters that contains a backslash is
                                    ' checked through isMatch against both the keys and the
                                    ' locations.
                                    matched = matchListKeys.Any(Function(m) m.Equals(valueName, StringComparison.CurrentCultureIgnoreCase))

                                    If Not matched Then
                                        defaultvalue = BridgeWrapperProperty.GetRegValue(rootKey, stockSectionKey, valueName, "", False).ToString()
                                        If Not String.IsNullOrEmpty(defaultvalue) Then
                                            matched = matchListKeys.Any(Function(m) m.Equals(defaultvalue, StringComparison.CurrentCultureIgnoreCase))
                                            If Not matched AndAlso defaultvalue.Length > 5 AndAlso defaultvalue.Contains("\") Then
                                                matched = isMatch(defaultvalue, matchListKeys, matchListLocations)
                                            End If
                                        End If
                                    End If

                                    If matched Then
                                        If singleValue Then
                                            Dim result As New RegistryResult(rootKey, stockSectionKey, sectionKeyName, "", "", False, "") With {
                                                .DeleteEntireFolder = True
                                            }
                                            results.Add(result)
                                            Exit For
                                        End If

                                        ' In a key with several values, each matching value is
                                        ' reported with its name and data. The subkey is still
                                        ' descended into afterwards, because no Continue For
                                        ' follows this branch.
                                        Dim result_ As New RegistryResult(rootKey, stockSectionKey, sectionKeyName, valueName, defaultvalue, False, "")
                                        results.Add(result_)
                                    End If

                                Next
                            Else

                                ' Only the data of the one named value is tested; a match reports
                                ' the whole subkey and skips its children.
                                Dim value As String = BridgeWrapperProperty.GetRegValue(rootKey, stockSectionKey, nameOfValue, "", False).ToString()
                                If isMatch(value, matchListKeys, matchListLocations) Then
                                    Dim result_ As New RegistryResult(rootKey, stockSectionKey, sectionKeyName, "", "", False, "") With {
                                        .DeleteEntireFolder = True
                                    }

                                    results.Add(result_)
                                    Continue For
                                End If
                            End If
                        End If

                        ' Recursion happens only into subkeys that have children; the same
                        ' skip-list and matchers are passed down.
                        If isRecursive AndAlso BridgeWrapperProperty.HasKeys(rootKey, stockSectionKey) Then
                            GetByKeyNameOrValueRecursive(rootKey, stockSectionKey, nameOfValue, matchListKeys, matchListLocations, results, isRecursive, keysToIgnored)
                        End If

                    End If
                Next

            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub


        ''' <summary>
        ''' Reports subkeys whose shell\open\command default value, cleaned by GetValidPath, starts
        ''' with a location (ignoring case). These results pass True as the sixth RegistryResult
        ''' argument. Its one caller leaves isRecursive False.
        ''' </summary>
        Private Function GetByShellOpenCommandValue(ByVal rootKey As RegistryClasses, ByVal subkey As String, ByVal matchList As HashSet(Of String), Optional isRecursive As Boolean = False) As List(Of RegistryResult)
            Dim results As List(Of RegistryResult) = New List(Of RegistryResult)

            GetByShellOpenCommandValueRecursive(rootKey, subkey, matchList, results, isRecursive)

            Return results
        End Function

        Private Sub GetByShellOpenCommandValueRecursive(ByVal rootKey As RegistryClasses, ByVal subkey As String, ByVal matchList As HashSet(Of String),
                                              ByVal results As List(Of RegistryResult), Optional isRecursive As Boolean = False)
            Dim valueKey As String

            Try

                For Each regSection In BridgeWrapperProperty.EnumerateSections(rootKey, subkey)

                    valueKey = subkey & "\" & regSection
                    Dim path As String = GetValidPath(BridgeWrapperProperty.GetRegValue(rootKey, valueKey & "\shell\open\command", "", "", False))
                    If Not String.IsNullOrEmpty(path) AndAlso matchList.Any(Function(l) path.StartsWith(l, StringComparison.InvariantCultureIgnoreCase)) Then
                        Dim result As New RegistryResult(rootKey, valueKey, regSection, "", "", True, "") With {.DeleteEntireFolder = True}

                        results.Add(result)
                    End If

                    If isRecursive AndAlso BridgeWrapperProperty.HasKeys(rootKey, subkey) Then
                        GetByShellOpenCommandValueRecursive(rootKey, subkey, matchList, results, isRecursive)
                    End If
                Next
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub


        ''' <summary>
        ''' Matches value names under subkey and returns them de-duplicated and sorted. Results go
        ''' into a ConcurrentDictionary because GetByValueNameRecurse adds them from parallel
        ''' iterations; TryAdd ignores entries already present as keys.
        ''' </summary>
        Private Function GetByValueName(ByVal rootKey As RegistryClasses, ByVal subkey As String, ByVal matchList As HashSet(Of String), Optional isRecursive As Boolean = False, Optional valueIsPath As Boolean = True, Optional resultIsWholeKey As Boolean = False, Optional resultIsWholeOnlyIfContainsSingleValue As Boolean = False) As List(Of RegistryResult)
            Dim results As ConcurrentDictionary(Of RegistryResult, Byte) = New ConcurrentDictionary(Of RegistryResult, Byte)

            GetByValueNameRecurse(rootKey, subkey, matchList, results, isRecursive, valueIsPath, resultIsWholeKey, resultIsWholeOnlyIfContainsSingleValue)
            Return results.Keys.OrderBy(Function(k) k).ToList()
        End Function

        Private Sub GetByValueNameRecurse(ByVal rootKey As RegistryClasses, ByVal subkey As String, ByVal matchList As HashSet(Of String),
                                              ByVal results As ConcurrentDictionary(Of RegistryResult, Byte), Optional isRecursive As Boolean = False, Optional valueIsPath As Boolean = True,
                                              Optional resultIsWholeKey As Boolean = False,
                                              Optional resultIsWholeOnlyIfContainsSingleValue As Boolean = False)

            Try
                ' Value names are listed once up front; values.Count then decides whether a match
                ' can stand for the whole key.
                Dim values = BridgeWrapperProperty.EnumerateValues(rootKey, subkey).ToList()
                'first level only retrieve value name
                Parallel.ForEach(values, New ParallelOptions With {.MaxDegreeOfParallelism = 5}, Sub(valueName, state)
                                                                                                     If parser.IsCancellationRequested Then
                                                                                                         state.Stop()
                                                                                                         Return
                                                                                                     End If

                                                                                                     If Not String.IsNullOrEmpty(valueName) Then
                                                                                                         ' With valueIsPath set, the test is a
                                                                                                         ' case-insensitive prefix match, for example value
                                                                                                         ' name 'C:\App\a.dll' against location 'C:\App'.
                                                                                                         ' Otherwise it is exact membership under the set's
                                                                                                         ' comparer, as used for compressed product codes and
                                                                                                         ' CLSIDs.
                                                                                                         If If(valueIsPath, matchList.Any(Function(l) valueName.StartsWith(l, StringComparison.InvariantCultureIgnoreCase)), matchList.Contains(valueName)) Then
                                                                                                             ' With both whole-key flags set, a key holding only
                                                                                                             ' the matched value is reported whole, with an empty
                                                                                                             ' value name. A key with other values gives just the
                                                                                                             ' matched value, so entries shared with other
                                                                                                             ' products remain. For example, an UpgradeCodes key
                                                                                                             ' with one value is removed whole, while one with
                                                                                                             ' three values loses one value.
                                                                                                             If resultIsWholeKey AndAlso resultIsWholeOnlyIfContainsSingleValue Then
                                                                                                                 If values.Count = 1 Then

                                                                                                                     results.TryAdd(New RegistryResult(rootKey, subkey, Nothing, String.Empty, "", False, "") With {.DeleteEntireFolder = resultIsWholeKey}, 0)
                                                                                                                 Else
                                                                                                                     results.TryAdd(New RegistryResult(rootKey, subkey, Nothing, valueName, "", False, ""), 0)
                                                                                                                 End If
                                                                                                             Else
                                                                                                                 ' Otherwise resultIsWholeKey alone decides: True
                                                                                                                 ' reports the containing key whole, False reports
                                                                                                                 ' the single value. A match on the unnamed default
                                                                                                                 ' value also gets an empty ValueName.
                                                                                                                 results.TryAdd(New RegistryResult(rootKey, subkey,
                                                                                                                Nothing, If(resultIsWholeKey OrElse valueName = "",
                                                                                                                String.Empty, valueName), "", False, "") With {.DeleteEntireFolder = resultIsWholeKey}, 0)
                                                                                                             End If
                                                                                                         End If
                                                                                                     End If
                                                                                                 End Sub)

                ' Subkeys are processed in parallel. Each recursion runs its own nested
                ' Parallel.ForEach, and all of them add to the shared dictionary.
                If isRecursive AndAlso BridgeWrapperProperty.HasKeys(rootKey, subkey) Then

                    Parallel.ForEach(BridgeWrapperProperty.EnumerateSections(rootKey, subkey), New ParallelOptions With {.MaxDegreeOfParallelism = 5}, Sub(key, state)
                                                                                                                                                        If parser.IsCancellationRequested Then
                                                                                                                                                            state.Stop()
                                                                                                                                                            Return
                                                                                                                                                        End If
                                                                                                                                                        Dim valueKey = subkey & "\" & key

                                                                                                                                                        GetByValueNameRecurse(rootKey, valueKey, matchList, results, isRecursive, valueIsPath, resultIsWholeKey, resultIsWholeOnlyIfContainsSingleValue)
                                                                                                                                                    End Sub)
                End If

            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Runs the single-root GetByValue over each (root, path) pair in order and concatenates
        ''' the results. valueName, isRecursive and resultIsWholeKey are forwarded to every root.
        ''' </summary>
        Private Function GetByValue(ByVal keyList As List(Of KeyValuePair(Of RegistryClasses, String)), ByVal matchList As HashSet(Of String), Optional ByVal valueName As String = "", Optional isRecursive As Boolean = True, Optional valueIsPath As Boolean = False, Optional resultIsWholeKey As Boolean = False) As List(Of RegistryResult)
            Dim results As List(Of RegistryResult) = New List(Of RegistryResult)

            For Each key In keyList

                If parser.IsCancellationRequested Then
                    Exit For
                End If

                results.AddRange(GetByValue(key.Key, key.Value, matchList, valueName, isRecursive, resultIsWholeKey))
            Next

            Return results
        End Function


        ''' <summary>
        ''' Searches the data of valueName in subkey and below ('' means the default value, '*'
        ''' means all values) and returns the matches in a new list.
        ''' </summary>
        Private Function GetByValue(ByVal rootKey As RegistryClasses, ByVal subkey As String, ByVal matchList As HashSet(Of String), Optional ByVal valueName As String = "", Optional isRecursive As Boolean = True, Optional resultIsWholeKey As Boolean = False) As List(Of RegistryResult)
            Dim results As List(Of RegistryResult) = New List(Of RegistryResult)

            GetByValueRecursive(rootKey, subkey, matchList, results, valueName, isRecursive, resultIsWholeKey)
            Return results
        End Function

        ''' <summary>
        ''' GetFromValues tests the chosen value's data for the key itself and then for each direct
        ''' subkey. Recursion into a subkey happens only when isRecursive is set and that subkey has
        ''' children. So even with isRecursive False, the key and one level of subkeys are examined.
        ''' </summary>
        Private Sub GetByValueRecursive(ByVal rootKey As RegistryClasses, ByVal subkey As String, ByVal matchList As HashSet(Of String),
                                              ByVal results As List(Of RegistryResult), Optional ByVal valueName As String = "", Optional isRecursive As Boolean = True, Optional resultIsWholeKey As Boolean = False)

            Try

                ' Keys flagged by RegItemIsException are skipped together with their whole
                ' subtree.
                If GetterCollection.RegItemIsException(rootKey, subkey, False, False) Then Return


                'Add standard value
                results.AddRange(GetFromValues(rootKey, subkey, String.Empty, matchList, resultIsWholeKey, valueName))

                For Each section In BridgeWrapperProperty.EnumerateSections(rootKey, subkey)

                    If parser.IsCancellationRequested Then
                        Exit For
                    End If
                    'delete all value all subkey that contains the pattern Major.Minor (since is searched with \ on standard value should be a rare case)
                    results.AddRange(GetFromValues(rootKey, subkey, section, matchList, resultIsWholeKey, valueName))

                    Dim child As String = subkey & "\" & section

                    If isRecursive AndAlso BridgeWrapperProperty.HasKeys(rootKey, child) Then
                        GetByValueRecursive(rootKey, child, matchList, results, valueName, isRecursive, resultIsWholeKey)
                    End If
                Next

            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Matches when the data equals a listed item under the set's comparer, or contains one
        ''' ignoring case via MappingItemStrategy.ContainsNoCase. For example, the data
        ''' "C:\App\app.exe" /start matches the location C:\App. Empty data does not match.
        ''' </summary>
        Private Function IsMatch2(ByVal defaultValue As String, ByVal matchList As HashSet(Of String)) As Boolean
            Return Not String.IsNullOrEmpty(defaultValue) AndAlso (matchList.Contains(defaultValue) OrElse matchList.Any(Function(l) MappingItemStrategy.ContainsNoCase(defaultValue, l)))
        End Function

        ''' <summary>
        ''' Tests the data of one value of subKey\key (or of all its values when valueName is '*')
        ''' and returns the matches. key is the subkey name and becomes each result's Key; it is
        ''' empty when the key tested is subKey itself.
        ''' </summary>
        Private Function GetFromValues(ByVal rootKey As RegistryClasses, subKey As String, ByVal key As String,
                                       ByVal matchList As HashSet(Of String), ByVal resultIsWholeKey As Boolean, ByVal valueName As String) As List(Of RegistryResult)

            Dim results As New List(Of RegistryResult)
            Dim FullSubKey As String = subKey & If(Not String.IsNullOrEmpty(key), "\" & key, String.Empty)

            ' All values are read in parallel, up to five at once. results is a plain List, so
            ' additions go through SyncLock.
            If valueName = "*" Then
                Parallel.ForEach(BridgeWrapperProperty.EnumerateValues(rootKey, FullSubKey), New ParallelOptions With {.MaxDegreeOfParallelism = 5}, Sub(name, state)
                                                                                                                                                     If parser.IsCancellationRequested Then
                                                                                                                                                         state.Stop()
                                                                                                                                                         Return
                                                                                                                                                     End If

                                                                                                                                                     Dim defaultValue As String = BridgeWrapperProperty.GetRegValue(rootKey, FullSubKey, name, "", False).ToString()

                                                                                                                                                     ' A match on a named value reports that value with
                                                                                                                                                     ' its data. A match on the unnamed default value, or
                                                                                                                                                     ' any match when resultIsWholeKey is set, reports
                                                                                                                                                     ' the whole key with an empty name and data.
                                                                                                                                                     If IsMatch2(defaultValue, matchList) Then 'FIRST START WITH default value - test String match
                                                                                                                                                         SyncLock results
                                                                                                                                                             results.Add(New RegistryResult(rootKey, FullSubKey, key, If(resultIsWholeKey OrElse name = "", String.Empty, name), If(resultIsWholeKey OrElse name = "", String.Empty, defaultValue), False, "") With {.DeleteEntireFolder = resultIsWholeKey OrElse name = ""})
                                                                                                                                                         End SyncLock
                                                                                                                                                     End If

                                                                                                                                                 End Sub)
            Else

                ' Single-value mode reads just valueName. For '' that is the default value, so a
                ' match there yields a whole-key result.
                Dim defaultValue As String = BridgeWrapperProperty.GetRegValue(rootKey, FullSubKey, valueName, "", False).ToString()

                If IsMatch2(defaultValue, matchList) Then 'FIRST START WITH default value - test String match

                    results.Add(New RegistryResult(rootKey, FullSubKey, key, If(resultIsWholeKey OrElse valueName = "", String.Empty, valueName), If(resultIsWholeKey OrElse valueName = "", String.Empty, defaultValue), False, "") With {.DeleteEntireFolder = resultIsWholeKey OrElse valueName = ""})
                End If

            End If

            Return results
        End Function

        ''' <summary>
        ''' Finds file-extension keys tied to matched classes, using only the inputs flagged
        ''' IsFileExtensionClass. For each '.ext' subkey of classesKey, a default value equal to
        ''' such a class's Key reports the whole extension key. Otherwise the extension's
        ''' OpenWithProgids and OpenWithList entries are checked.
        ''' </summary>
        Private Function GetFileExtensions(ByVal rootKey As RegistryClasses, ByVal classesKey As String, ByVal classesMachine As IEnumerable(Of RegistryResult), ByVal appNames As IEnumerable(Of String)) As List(Of RegistryResult)
            Dim results As New List(Of RegistryResult)
            Try

                Dim fileExtensionsClasses = classesMachine.Where(Function(r) r.IsFileExtensionClass).ToList()

                If fileExtensionsClasses.Count = 0 Then
                    Return results
                End If

                For Each subkey In BridgeWrapperProperty.EnumerateSections(rootKey, classesKey).Where(Function(k) k.StartsWith("."))

                    If parser.IsCancellationRequested Then
                        Exit For
                    End If

                    Dim valueKey = classesKey & "\" & subkey
                    Dim defaultValue As String = BridgeWrapperProperty.GetRegValue(rootKey, valueKey, "", "", False) '.vxd defaultValue progId

                    ' This Key comparison uses VB's '=' on strings, whereas the OpenWithProgids
                    ' and OpenWithList tests below ignore case explicitly.
                    If fileExtensionsClasses.Any(Function(r) r.Key = defaultValue) Then
                        results.Add(New RegistryResult(rootKey, valueKey, subkey, "", "", False, "") With {.DeleteEntireFolder = True})
                    Else
                        Dim openWithListKey = valueKey & "\OpenWithList"
                        Dim openWithProgIdsKey = valueKey & "\OpenWithProgids"

                        ' programFiles holds the OpenWithList value names, whose data are read
                        ' further down. paths holds the OpenWithProgids value names, which are
                        ' themselves ProgIDs.
                        Dim programFiles As IEnumerable(Of String) = BridgeWrapperProperty.EnumRegValues(rootKey, openWithListKey).Where(Function(f) Not String.IsNullOrEmpty(f))
                        Dim paths As IEnumerable(Of String) = BridgeWrapperProperty.EnumRegValues(rootKey, openWithProgIdsKey).Where(Function(p) Not String.IsNullOrEmpty(p))

                        Dim deleteEntireFolder = True

                        ' The first OpenWithProgids name equal to a matched class (ignoring case)
                        ' is chosen. If it is the only name there, the whole extension key is
                        ' reported; otherwise just that value is, leaving other programs'
                        ' associations intact. For example, '.abc' with App.File and Other.File
                        ' loses only App.File.
                        Dim fileExtFound = paths.FirstOrDefault(Function(progId) fileExtensionsClasses.Any(Function(r) r.Key.Equals(progId, StringComparison.InvariantCultureIgnoreCase)))
                        If Not String.IsNullOrEmpty(fileExtFound) Then
                            Dim fileExt As RegistryResult
                            If paths.LongCount() = 1 Then
                                fileExt = New RegistryResult(rootKey, valueKey, subkey, "", "", False, "") With {.DeleteEntireFolder = True}
                            Else
                                fileExt = New RegistryResult(rootKey, openWithProgIdsKey, "OpenWithProgids", fileExtFound, "", False, "") With {.DeleteEntireFolder = False}
                            End If
                            results.Add(fileExt)
                            ' After a whole-key result, OpenWithList is not examined, since the
                            ' whole extension key is already reported. After a single-value
                            ' result, or when OpenWithProgids had no match, it is examined.
                            deleteEntireFolder = Not fileExt.DeleteEntireFolder
                        End If

                        ' OpenWithList values whose data equals a matched class key are reported
                        ' one by one. They are read in parallel, with SyncLock around the shared
                        ' list.
                        If deleteEntireFolder AndAlso programFiles.Any() Then
                            Parallel.ForEach(programFiles, New ParallelOptions With {.MaxDegreeOfParallelism = 5}, Sub(valueName, state)
                                                                                                                      If parser.IsCancellationRequested Then
                                                                                                                          state.Stop()
                                                                                                                          Return
                                                                                                                      End If
                                                                                                                      Dim value As String = BridgeWrapperProperty.GetRegValue(rootKey, openWithListKey, valueName, "", False)
                                                                                                                      If Not String.IsNullOrEmpty(value) AndAlso fileExtensionsClasses.Any(Function(keyName) keyName.Key.Equals(value, StringComparison.InvariantCultureIgnoreCase)) Then
                                                                                                                          SyncLock results
                                                                                                                              results.Add(New RegistryResult(rootKey, openWithListKey, "OpenWithList", valueName, value, False, "") With {.DeleteEntireFolder = False})
                                                                                                                          End SyncLock
                                                                                                                      End If
                                                                                                                  End Sub)
                        End If
                    End If
                Next

            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try

            Return results
        End Function

        ''' <summary>
        ''' Matches class subkeys of classesKey against the identifiers in clsidKeys and against the
        ''' location prefixes, returning sorted whole-key results. When both inputs are empty,
        ''' nothing can match, so the enumeration is skipped.
        ''' </summary>
        Private Function GetClasses(ByVal rootKey As RegistryClasses, ByVal classesKey As String, ByVal clsidKeys As HashSet(Of String), ByVal componentsLocations As HashSet(Of String)) As List(Of RegistryResult)
            Dim classStrings As ConcurrentDictionary(Of RegistryResult, Byte) = New ConcurrentDictionary(Of RegistryResult, Byte)

            Try

                If clsidKeys.Count = 0 AndAlso componentsLocations.Count = 0 Then Return classStrings.Keys.ToList()

                ' Subkeys are checked in parallel, up to five at once. The tests run in this
                ' order, and the first hit adds the key and skips the remaining reads: default
                ' value in clsidKeys, then the CLSID subkey's default, then the open command path,
                ' then the DefaultIcon path.
                Parallel.ForEach(BridgeWrapperProperty.EnumerateSections(rootKey, classesKey), New ParallelOptions With {.MaxDegreeOfParallelism = 5}, Sub(classKey, state)
                                                                                                                                                          If parser.IsCancellationRequested Then
                                                                                                                                                              state.Stop()
                                                                                                                                                              Return
                                                                                                                                                          End If

                                                                                                                                                          Dim valueKey = classesKey & "\" & classKey
                                                                                                                                                          Dim defaultValue As String = BridgeWrapperProperty.GetRegValue(rootKey, valueKey, "", "", False)

                                                                                                                                                          ' Membership is tested with Any and '=' rather than
                                                                                                                                                          ' the set's own comparer, so VB's string rules for
                                                                                                                                                          ' '=' decide the match.
                                                                                                                                                          If Not String.IsNullOrEmpty(defaultValue) AndAlso clsidKeys.Any(Function(c) Not String.IsNullOrEmpty(c) AndAlso c = defaultValue) Then
                                                                                                                                                              classStrings.TryAdd(New RegistryResult(rootKey, valueKey, classKey, "", "", False, "") With {.DeleteEntireFolder = True}, 0)

                                                                                                                                                          Else
                                                                                                                                                              Dim clsid As String = BridgeWrapperProperty.GetRegValue(rootKey, classesKey & "\" & classKey & "\CLSID", "", "", False)

                                                                                                                                                              If Not String.IsNullOrEmpty(clsid) AndAlso clsidKeys.Any(Function(c) c = clsid) Then
                                                                                                                                                                  classStrings.TryAdd(New RegistryResult(rootKey, valueKey, classKey, "", "", False, "") With {.DeleteEntireFolder = True}, 0)
                                                                                                                                                              Else
                                                                                                                                                                  If componentsLocations.Count <> 0 Then
                                                                                                                                                                      ' The path tests run only when there are locations.
                                                                                                                                                                      ' GetValidPath first strips quotes, arguments from
                                                                                                                                                                      ' '%' on, and icon indexes. StartsWith(string) is
                                                                                                                                                                      ' case-sensitive here, and path matches pass True as
                                                                                                                                                                      ' the sixth RegistryResult argument.
                                                                                                                                                                      Dim shellOpenCommand As String = GetValidPath(BridgeWrapperProperty.GetRegValue(rootKey, classesKey & "\" & classKey & "\shell\open\command", "", "", False))

                                                                                                                                                                      If Not String.IsNullOrEmpty(shellOpenCommand) AndAlso componentsLocations.Any(Function(l) shellOpenCommand.StartsWith(l)) Then
                                                                                                                                                                          classStrings.TryAdd(New RegistryResult(rootKey, valueKey, classKey, "", "", True, "") With {.DeleteEntireFolder = True}, 0)
                                                                                                                                                                      Else
                                                                                                                                                                          Dim defaultIcon As String = GetValidPath(BridgeWrapperProperty.GetRegValue(rootKey, classesKey & "\" & classKey & "\DefaultIcon", "", "", False))

                                                                                                                                                                          If Not String.IsNullOrEmpty(defaultIcon) AndAlso componentsLocations.Any(Function(l) defaultIcon.StartsWith(l)) Then
                                                                                                                                                                              classStrings.TryAdd(New RegistryResult(rootKey, valueKey, classKey, "", "", True, "") With {.DeleteEntireFolder = True}, 0)
                                                                                                                                                                          End If
                                                                                                                                                                      End If
                                                                                                                                                                  End If

                                                                                                                                                              End If

                                                                                                                                                          End If

                                                                                                                                                      End Sub)

            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try

            Return classStrings.Keys.OrderBy(Function(k) k).ToList()
        End Function

        ''' <summary>
        ''' Reduces a command or icon string to its leading path. Quotes are removed, text after the
        ''' first comma is dropped, and when '%' occurs past index 5, everything from the character
        ''' before it is cut off; names containing '~' are expanded by
        ''' ListenerSingletonConsumer.ToLongPathName. For example, "C:\App\app.exe" "%1" becomes
        ''' C:\App\app.exe %1; the % is at index 15, so 14 characters remain: C:\App\app.exe.
        ''' Likewise C:\App\app.exe,0 becomes C:\App\app.exe. Arguments without '%' are kept, which
        ''' the prefix tests tolerate.
        ''' </summary>
        Private Function GetValidPath(ByVal s As String) As String

            Dim validPath As String = s

            Try

                If String.IsNullOrEmpty(s) Then Return s

                If validPath.Contains("""") Then
                    validPath = validPath.Replace("""", String.Empty)
                End If

                If validPath.Contains(",") Then
                    Dim validPaths = validPath.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
                    If validPaths.Length > 0 Then
                        validPath = validPaths(0)
                    End If
                End If

                'end arg
                If validPath.IndexOf("%", StringComparison.Ordinal) > 5 Then validPath = validPath.Substring(0, validPath.IndexOf("%", StringComparison.Ordinal) - 1)

                '//Solve short path
                If validPath.IndexOf("~", StringComparison.Ordinal) > 0 Then validPath = ListenerSingletonConsumer.ToLongPathName(validPath)

            Catch ex As Exception

                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try

            Return validPath
        End Function

        ''' <summary>
        ''' Claims CLSID subkeys of clsidSubKey, checked in parallel up to five at once. A key is
        ''' claimed when its TypeLib default is in typeLibKeys, or when one of these raw values
        ''' starts with a location (ignoring case), tested in order: InprocServer32, LocalServer32,
        ''' DefaultIcon, Shell\Open\command, then InprocServer32's CodeBase. A command match sets
        ''' isExe, which is passed as the sixth RegistryResult argument. Each claimed key is
        ''' reported whole, together with its AppId value.
        ''' </summary>
        Private Sub GetClsidKeys(ByVal rootKey As RegistryClasses, ByVal clsidSubKey As String, ByVal typeLibKeys As List(Of String), ByVal componentLocations As HashSet(Of String), ByVal results As ConcurrentDictionary(Of RegistryResult, Byte))
            Try
                ' Without type libraries or locations nothing can match, so the CLSID tree is not
                ' enumerated.
                If typeLibKeys.Count = 0 AndAlso componentLocations.Count = 0 Then Exit Sub

                ' The subkey list is materialized with ToList before the parallel loop starts.
                Parallel.ForEach(BridgeWrapperProperty.EnumerateSections(rootKey, clsidSubKey).ToList(),
                                     New ParallelOptions With {.MaxDegreeOfParallelism = 5}, Sub(clsidKey, state)
                                                                                                 If parser.IsCancellationRequested Then
                                                                                                     state.Stop()
                                                                                                     Return
                                                                                                 End If
                                                                                                 Dim isExe As Boolean = False
                                                                                                 Dim defaultValueDelete As Boolean = False
                                                                                                 Dim valueKey As String

                                                                                                 valueKey = clsidSubKey & "\" & clsidKey

                                                                                                 ' TypeLib membership uses List.Contains, which is
                                                                                                 ' ordinal and case-sensitive.
                                                                                                 If typeLibKeys.Count > 0 Then

                                                                                                     Dim typelib As String = BridgeWrapperProperty.GetRegValue(rootKey, valueKey & "\TypeLib", "", "", False)
                                                                                                     If Not String.IsNullOrEmpty(typelib) AndAlso typeLibKeys.Contains(typelib) Then defaultValueDelete = True
                                                                                                 End If

                                                                                                 If Not defaultValueDelete AndAlso componentLocations.Count > 0 Then

                                                                                                     Dim inprocServer32 As String = BridgeWrapperProperty.GetRegValue(rootKey, valueKey & "\InprocServer32", "", "", False)
                                                                                                     If Not String.IsNullOrEmpty(inprocServer32) AndAlso componentLocations.Any(Function(l) inprocServer32.StartsWith(l, StringComparison.InvariantCultureIgnoreCase)) Then defaultValueDelete = True
                                                                                                     If Not defaultValueDelete Then
                                                                                                         Dim localServer32 As String = BridgeWrapperProperty.GetRegValue(rootKey, valueKey & "\LocalServer32", "", "", False)
                                                                                                         If Not String.IsNullOrEmpty(localServer32) AndAlso componentLocations.Any(Function(l) localServer32.StartsWith(l, StringComparison.InvariantCultureIgnoreCase)) Then defaultValueDelete = True
                                                                                                     End If
                                                                                                     If Not defaultValueDelete Then
                                                                                                         Dim defaultIcon As String = BridgeWrapperProperty.GetRegValue(rootKey, valueKey & "\DefaultIcon", "", "", False)
                                                                                                         If Not String.IsNullOrEmpty(defaultIcon) AndAlso componentLocations.Any(Function(l) defaultIcon.StartsWith(l, StringComparison.InvariantCultureIgnoreCase)) Then defaultValueDelete = True
                                                                                                     End If

                                                                                                     If Not defaultValueDelete Then
                                                                                                         Dim base As String = BridgeWrapperProperty.GetRegValue(rootKey, valueKey & "\Shell\Open\command", "", "", False)

                                                                                                         If Not String.IsNullOrEmpty(base) AndAlso componentLocations.Any(Function(l) base.StartsWith(l, StringComparison.InvariantCultureIgnoreCase)) Then
                                                                                                             isExe = True
                                                                                                             defaultValueDelete = True
                                                                                                         End If
                                                                                                     End If

                                                                                                     If Not defaultValueDelete Then
                                                                                                         Dim codeBase As String = BridgeWrapperProperty.GetRegValue(rootKey, valueKey & "\InprocServer32", "CodeBase", "", False)
                                                                                                         If Not String.IsNullOrEmpty(codeBase) Then
                                                                                                             codeBase = codeBase.Substring(8).Replace("/", "\")
                                                                                                             If componentLocations.Any(Function(l) codeBase.StartsWith(l, StringComparison.InvariantCultureIgnoreCase)) Then defaultValueDelete = True
                                                                                                         End If
                                                                                                     End If
                                                                                                 End If

                                                                                                 If defaultValueDelete Then
                                                                                                     ' AppId is read from the CLSID key itself and stored
                                                                                                     ' on the result; GetRegistryLeftovers uses these
                                                                                                     ' values to find AppID keys.
                                                                                                     Dim appId As String = BridgeWrapperProperty.GetRegValue(rootKey, valueKey, "AppId", "", False)
                                                                                                     results.TryAdd(New RegistryResult(rootKey, valueKey, clsidKey, "", "", isExe, appId) With {.DeleteEntireFolder = True}, 0)
                                                                                                 End If
                                                                                             End Sub)
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Claims interface subkeys whose TypeLib or ProxyStubClsid32 default equals a name in
        ''' typeLibKeys, using the set's case-insensitive comparer. With an empty set nothing is
        ''' enumerated. Subkeys are processed one at a time, checking cancellation before each.
        ''' </summary>
        Private Function GetInterfaces(ByVal rootKey As RegistryClasses, ByVal interfacesSubKey As String, ByVal typeLibKeys As HashSet(Of String)) As List(Of RegistryResult)
            Dim results As New List(Of RegistryResult)

            Try
                If typeLibKeys.Count = 0 Then
                    Return results
                End If

                For Each iid In BridgeWrapperProperty.EnumerateSections(rootKey, interfacesSubKey)

                    If parser.IsCancellationRequested Then
                        Exit For
                    End If

                    Dim valueKey = interfacesSubKey & "\" & iid
                    Dim typeLib As String = BridgeWrapperProperty.GetRegValue(rootKey, valueKey & "\TypeLib", "", "", False)
                    Dim proxy As String = BridgeWrapperProperty.GetRegValue(rootKey, valueKey & "\ProxyStubClsid32", "", "", False)

                    If typeLibKeys.Contains(typeLib) OrElse typeLibKeys.Contains(proxy) Then
                        results.Add(New RegistryResult(rootKey, valueKey, iid, "", "", False, "") With {.DeleteEntireFolder = True})
                    End If
                Next
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try

            Return results
        End Function

        ''' <summary>
        ''' Claims type-library subkeys of typeLibs whose subtree holds any value containing a
        ''' location. GetByValue with '*' and its default recursion reads every value under the
        ''' library key, such as a version\0\win32 default that points into the app's folder. Up to
        ''' four subkeys run at once, adding whole-key results to the shared dictionary.
        ''' </summary>
        Private Sub GetTypeLibKeys(ByVal rootKey As RegistryClasses, ByVal typeLibs As String, ByVal componentLocations As HashSet(Of String), ByVal results As ConcurrentDictionary(Of RegistryResult, Byte))

            Try

                ' Without locations nothing can match, so the library keys are not enumerated.
                If componentLocations.Count = 0 Then
                    Return
                End If

                Parallel.ForEach(BridgeWrapperProperty.EnumerateSections(rootKey, typeLibs), New ParallelOptions With {.MaxDegreeOfParallelism = 4}, Sub(typeLibKey, state)
                                                                                                                                                     If parser.IsCancellationRequested Then
                                                                                                                                                         state.Stop()
                                                                                                                                                         Return
                                                                                                                                                     End If
                                                                                                                                                     Dim valueKey = typeLibs & "\" & typeLibKey
                                                                                                                                                     If GetByValue(rootKey, valueKey, componentLocations, "*").Any() Then
                                                                                                                                                         results.TryAdd(New RegistryResult(rootKey, valueKey, typeLibKey, "", "", False, "") With {.DeleteEntireFolder = True}, 0)
                                                                                                                                                     End If
                                                                                                                                                 End Sub)

            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Finds component keys under componentsKey that reference one compressed product code,
        ''' either as a value of that name or as a subkey of that name. Each match records the
        ''' component code as Key, the product code as ValueName, and the value's data with '?'
        ''' removed as ValueValue. That data is the component path GetRegistryLeftovers turns into
        ''' locations.
        ''' </summary>
        Private Function GetComponents(ByVal appUninstallKeyCompressed As String, ByVal componentsKey As String) As List(Of RegistryResult)
            Dim lmComponents = New ConcurrentDictionary(Of RegistryResult, Byte)

            Try
                Parallel.ForEach(BridgeWrapperProperty.EnumerateSections(RegistryClasses.HKEY_LOCAL_MACHINE, componentsKey), New ParallelOptions With {.MaxDegreeOfParallelism = 5}, Sub(componentCode, state)
                                                                                                                                                                                   If parser.IsCancellationRequested Then
                                                                                                                                                                                       state.Stop()
                                                                                                                                                                                       Return
                                                                                                                                                                                   End If

                                                                                                                                                                                   Dim valueKey = componentsKey & "\" & componentCode
                                                                                                                                                                                   ' The data is read before existence is checked. When
                                                                                                                                                                                   ' neither the value nor the subkey exists, no result
                                                                                                                                                                                   ' is added and the read is discarded.
                                                                                                                                                                                   Dim value As String = BridgeWrapperProperty.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, componentsKey & "\" & componentCode, appUninstallKeyCompressed, "", False)
                                                                                                                                                                                   Dim valueFound = BridgeWrapperProperty.RegValueExists(RegistryClasses.HKEY_LOCAL_MACHINE, componentsKey & "\" & componentCode, appUninstallKeyCompressed)
                                                                                                                                                                                   Dim keyFound = BridgeWrapperProperty.KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, componentsKey & "\" & componentCode & "\" & appUninstallKeyCompressed)

                                                                                                                                                                                   If valueFound OrElse keyFound Then
                                                                                                                                                                                       lmComponents.TryAdd(New RegistryResult(RegistryClasses.HKEY_LOCAL_MACHINE, valueKey, componentCode, appUninstallKeyCompressed, value.Replace("?", String.Empty), False, ""), 0)
                                                                                                                                                                                   End If
                                                                                                                                                                               End Sub)
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try

            ' Sorted so the output order does not depend on which thread finished first.
            Return lmComponents.Keys.OrderBy(Function(c) c).ToList()
        End Function

    End Class

End Namespace
