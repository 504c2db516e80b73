' Discovers installed applications from the Uninstall registry keys and, for one chosen app,
' gathers the folders, shortcuts, services and registry keys it left behind into a SmartyResults.
' GetAppKeysFromRegistry lists the Uninstall subkeys for each hive and view, and GetAppData turns
' each subkey into a SmartyApp, resolving its install location (through FindAppInstallLocation
' when needed) and its icon through GetIcons. SearchForFolders, SearchForService and
' CheckSimpleRegistryLocations then add leftover candidates, with GetCleanAppName, the packed-GUID
' helpers and the match predicates narrowing what counts. The module keeps shared state: the
' shortcut search tables need Init before any folder search, and the Program Files, Start Menu and
' App Paths caches need ClearProgramFilesCachedDirList before GetAppData and
' FindInstallLocationInStartMenuFiles can use them. Several searches run in parallel and collect
' hits in concurrent dictionaries before adding them to the results in one pass.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Security.Principal
Imports ErrorHandling
Imports AlteRix
Imports AlteRix.Data

Namespace Bootstrap

Friend Module AppDiscovery
    ''' <summary>
    ''' Holds every .lnk path under the all-users and per-user Start Menu Programs trees.
    ''' ClearProgramFilesCachedDirList clears and refills it, and
    ''' FindInstallLocationInStartMenuFiles only reads it, so until that refill runs the Start Menu
    ''' fallback in FindAppInstallLocation finds nothing.
    ''' </summary>
    Public ReadOnly StartMenuShortcuts As List(Of String) = New List(Of String)

    Private _registryApplicationPath As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Subkey names of the App Paths key from the machine and current-user hives, used by
    ''' FindAppInstallLocation as its last resort. ClearProgramFilesCachedDirList loads it only
    ''' while it is Nothing or empty, so once filled it is not reloaded by later calls; replacing it
    ''' through the setter changes what later lookups see.
    ''' </summary>
    Public Property RegistryApplicationPath() As List(Of String)
        Get
            Return _registryApplicationPath
        End Get
        Set(value As List(Of String))
            _registryApplicationPath = value
        End Set
    End Property

    ''' <summary>
    ''' Product codes that GetAppData drops before reading anything else. A key is excluded when it
    ''' starts with one of these strings, compared without regard to case, so a key with extra text
    ''' after the closing brace is excluded as well.
    ''' </summary>
    Public ReadOnly ExcludedProductGuids As List(Of String) = New List(Of String) From {"{C20A5184-E994-4CF4-A388-30236A94AD41}", "{8C93EE3B-3DC3-46A8-92D5-DE0B7F185722}", "{6E15BBA7-CFFD-4983-9189-C4D86D3DDD0C}"}

    ''' <summary>
    ''' Files of the program's own directory; SearchForFolders fills it on first use, only while it
    ''' is empty, and keeps the list for every later call.
    ''' </summary>
    Public AppDirectoryFiles As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Cached subfolders of both Program Files roots, filled by ClearProgramFilesCachedDirList and
    ''' searched by GetAppData for a folder ending with the app's name when every direct guess
    ''' fails. The read-only property returns this same list, so Clear and AddRange through it
    ''' change the cache in place.
    ''' </summary>
    Private _programFilesFolders As List(Of String) = New List(Of String)

    Private ReadOnly Property ProgramFilesFolders() As List(Of String)
        Get
            Return _programFilesFolders
        End Get
    End Property

    ''' <summary>
    ''' Maps each folder to scan for .lnk files to how deep the scan goes: whole trees for the Start
    ''' Menu roots and Quick Launch, the top level only for the desktops. As a dictionary it keeps
    ''' one entry per path, so if two special folders resolve to the same path the later assignment
    ''' in Init decides the depth.
    ''' </summary>
    Private _shortcutSearchLocations As Dictionary(Of String, SearchOption)
    ''' <summary>
    ''' Both Start Menu Programs roots, whose every subfolder SearchForShortcuts lists to find group
    ''' folders named after the app. It stays Nothing until Init runs.
    ''' </summary>
    Private _startMenuProgramFolders As List(Of String)

    ''' <summary>
    ''' Builds the two tables used by SearchForShortcuts. It must run before any call to
    ''' SearchForFolders, because the parallel loops there would otherwise get Nothing as their
    ''' source and throw; the catch logs that exception and the shortcut search is lost for that
    ''' app. Calling it again replaces both tables with fresh ones.
    ''' </summary>
    Public Sub Init()
        _startMenuProgramFolders = New List(Of String)() From {Library.SpecialFolders.CommonStartMenuPrograms, Library.SpecialFolders.StartMenuPrograms}
        ' A folder missing on this machine is empty; the empty ones share one entry, which
        ' SearchForShortcuts skips.
        _shortcutSearchLocations = New Dictionary(Of String, SearchOption)()
        _shortcutSearchLocations(Library.SpecialFolders.CommonStartMenu) = SearchOption.AllDirectories
        _shortcutSearchLocations(Library.SpecialFolders.StartMenu) = SearchOption.AllDirectories
        ' Per-user Quick Launch shortcuts sit below the roaming ApplicationData folder, and the
        ' whole tree under it is scanned.
        _shortcutSearchLocations(Library.SpecialFolders.ApplicationData & "\Microsoft\Internet Explorer\Quick Launch\") = SearchOption.AllDirectories
        _shortcutSearchLocations(Library.SpecialFolders.CommonDesktop) = SearchOption.TopDirectoryOnly
        _shortcutSearchLocations(Library.SpecialFolders.Desktop) = SearchOption.TopDirectoryOnly
    End Sub

    ''' <summary>
    ''' Guesses an app's folder when the registry's InstallLocation is missing or invalid, trying
    ''' sources in a fixed order and keeping the first that yields a path: Program Files folders
    ''' named after publisher and app, app name or clean display name; then the DisplayIcon path
    ''' when there is one; otherwise a folder named after the registry key, the possible icon file,
    ''' the uninstall command, the readme file and finally the Start Menu shortcut cache. If all of
    ''' that yields nothing, the App Paths registry entries are tried. An empty string means no
    ''' source matched.
    ''' </summary>
    Public Function FindAppInstallLocation(rootHkey As RegistryClasses, appKey As String, appName As String, uninstallCommand As String, appCompany As String, cleanDisplayName As String, pathToIcon As String, possibleIconFile As String, appReadme As String, bit32AppIn64BitOs As Boolean) As String
        Dim appDir As String

        ' A 32-bit app on 64-bit Windows installs under Program Files (x86), so every name-based
        ' probe below starts from that root; GetAppData sets the flag when the entry came from the
        ' WOW6432Node Uninstall key.
        If bit32AppIn64BitOs Then
            appDir = Library.SpecialFolders.ProgramFiles86 & "\"
        Else
            appDir = Library.SpecialFolders.ProgramFiles & "\"
        End If

        Dim appLoc = String.Empty
        Dim pathToUninstaller As String
        Dim pathToIconExe = String.Empty
        ' Existence is probed with the publisher segment in place; when the publisher is empty,
        ' appLoc is built from the app name alone so the result carries no empty segment. With
        ' publisher Acme and name Editor on a 64-bit app the candidate is the Program Files root
        ' followed by Acme\Editor.
        If Not String.IsNullOrEmpty(appName) AndAlso PathExists(appDir & appCompany & "\" & appName) Then
            If appCompany = String.Empty Then
                appLoc = appDir & appName
            Else
                appLoc = appDir & appCompany & "\" & appName
            End If
        ElseIf Not String.IsNullOrEmpty(appName) AndAlso PathExists(appDir & appName) Then
            appLoc = appDir & appName
        ElseIf Not String.IsNullOrEmpty(cleanDisplayName) AndAlso PathExists(appDir & cleanDisplayName) Then
            appLoc = appDir & cleanDisplayName
        Else
            ' Reached only when no Program Files folder matched by name. The DisplayIcon value may
            ' carry more than a bare file path, so GetFilePathFromComplexPath extracts the file
            ' part at index 0 before its folder is taken and validated.
            If pathToIcon IsNot Nothing AndAlso pathToIcon.Length <> 0 Then
                Dim pathToIcon1 As String = pathToIcon
                pathToIconExe = CheckIfInstallPathIsValid(GetPath(GetFilePathFromComplexPath(pathToIcon1, 0), False))
                If Not String.IsNullOrEmpty(pathToIconExe) Then
                    Dim uninstallExe0 As String = uninstallCommand
                    Dim pathToIconExeSecure As String = CheckIfInstallPathIsValid(GetPath(GetFilePathFromComplexPath(uninstallExe0, 0), False))

                    ' When both the icon folder and the uninstaller folder are valid, and the
                    ' uninstaller folder contains the icon folder as a longer path, the icon
                    ' folder is the shallower root and wins: an icon in C:\Apps\Foo with an
                    ' uninstaller in C:\Apps\Foo\Uninst gives C:\Apps\Foo. Otherwise GetPath is
                    ' applied once more to the uninstaller folder.
                    If Not String.IsNullOrEmpty(pathToIconExeSecure) AndAlso pathToIconExeSecure.Contains(pathToIconExe) AndAlso pathToIconExe.Length < pathToIconExeSecure.Length Then
                        appLoc = pathToIconExe
                    Else
                        appLoc = GetPath(pathToIconExeSecure, False)
                    End If
                Else
                    ' pathToIconExe is empty here, so the result stays empty and the App Paths
                    ' fallback after the cascade gets its turn.
                    appLoc = pathToIconExe
                End If
            Else
                ' Without a DisplayIcon, a Program Files folder named after the Uninstall subkey
                ' itself is tried next; this only finds something for keys that are plain names
                ' rather than product codes.
                If PathExists(appDir & appKey) Then
                    appLoc = appDir & appKey
                Else
                    ' The possible icon file's folder is accepted only when it validates, is
                    ' longer than four characters and is shorter than the uninstaller's folder, so
                    ' the shallower of the two wins here too.
                    If possibleIconFile IsNot Nothing AndAlso CheckIfInstallPathIsValid(GetPath(possibleIconFile, False)) <> "" AndAlso GetPath(possibleIconFile, False).Length > 4 AndAlso GetPath(possibleIconFile, False).Length < GetPath(GetFilePathFromComplexPath(uninstallCommand, 0), False).Length Then
                        appLoc = GetPath(possibleIconFile, False)
                    Else
                        ' Falls back to the uninstall command's folder. The file path at index 0
                        ' inside the command is tried first; if it does not validate and
                        ' IsMorePath reports more paths, the path at index IsMorePath minus one is
                        ' validated and used instead.
                        If CheckIfInstallPathIsValid(GetPath(uninstallCommand, False)) <> String.Empty Then
                            Dim uninstallExe As String = uninstallCommand
                            pathToUninstaller = CheckIfInstallPathIsValid(GetPath(GetFilePathFromComplexPath(uninstallExe, 0), False))
                            If CompressSpaces(pathToUninstaller) <> String.Empty Then
                                appLoc = pathToUninstaller
                            ElseIf IsMorePath(uninstallCommand) > 0 Then
                                Dim uninstallExe2 As String = uninstallCommand
                                pathToUninstaller = CheckIfInstallPathIsValid(GetPath(GetFilePathFromComplexPath(uninstallExe2, IsMorePath(uninstallCommand) - 1), False))
                                appLoc = pathToUninstaller
                            End If
                        ElseIf Not IsDirectory(appReadme) AndAlso PathExists(GetPath(appReadme, False)) AndAlso Not ExclusionRules.ExceptionChecker.FileItemIsException(GetPath(appReadme, False), True, False) Then
                            appLoc = GetPath(appReadme, False)
                        Else
                            ' No earlier step of this branch assigns appLoc, so it is still empty
                            ' and the Start Menu shortcut cache decides; that cache comes from
                            ' ClearProgramFilesCachedDirList and is empty if that has not run.
                            If String.IsNullOrEmpty(appLoc) Then
                                appLoc = FindInstallLocationInStartMenuFiles(appName, cleanDisplayName)
                            Else
                                If Not String.IsNullOrEmpty(pathToIconExe) AndAlso possibleIconFile.Length > 4 AndAlso Not ExclusionRules.ExceptionChecker.FileItemIsException(possibleIconFile, True, False) AndAlso GetPath(possibleIconFile, False) <> "" Then
                                    appLoc = GetPath(possibleIconFile, False)
                                ElseIf Not String.IsNullOrEmpty(pathToIcon) Then
                                    Dim pathToIcon1 As String = pathToIcon
                                    pathToIconExe = GetPath(GetFilePathFromComplexPath(pathToIcon1, 0), False)
                                    If PathExists(pathToIconExe) Then appLoc = pathToIconExe
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Final fallback when nothing above matched, skipped for app names containing microsoft in
        ' any case. Each App Paths subkey's default value (the empty value name) holds an
        ' executable path; the first one whose text contains the app name or the clean display
        ' name, and whose folder the exclusion rules do not protect, supplies the folder. Only
        ' rootHkey is read for every cached key name.
        If String.IsNullOrEmpty(appLoc) AndAlso Not ContainsNoCase(appName, "microsoft") Then
            For Each Key In RegistryApplicationPath
                Dim sPath As String = GetRegValue(rootHkey, "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\" & Key, "", "", False).ToString
                Dim sPath2 As String = GetPath(sPath, False)
                If Not String.IsNullOrEmpty(sPath) Then
                    If ContainsNoCase(sPath, appName) OrElse ContainsNoCase(sPath, cleanDisplayName) Then
                        If Not ExclusionRules.ExceptionChecker.FileItemIsException(sPath2, True, False) Then
                            appLoc = sPath2
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

        Return appLoc
    End Function

    ''' <summary>
    ''' True when sPath contains a backslash followed by any list item that has a dot and is longer
    ''' than three characters, so the entries behave as file names: C:\App\tool.exe matches the item
    ''' tool.exe, while an item without a dot never counts. Any exception is logged and gives False.
    ''' </summary>
    Private Function ContainsListItem(sPath As String, sList As IEnumerable(Of String)) As Boolean
        Try
            Return sList.Where(Function(sFile) sFile.Contains(".") And sFile.Length > 3).Any(Function(sFile) sPath.Contains("\" & sFile))
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Reduces a display name to its wordy core for matching: keeps letters, whitespace and
    ''' hyphens, accepts any character while the result is five characters or shorter, skips text
    ''' inside parentheses and strips version-like trailing pieces. Tracing Foo Bar 2.1 (x64):
    ''' letters and spaces build Foo Bar with spaces, the digits and dot are dropped, the bracketed
    ''' part is skipped, and trimming gives Foo Bar. Null or empty input returns an empty string; an
    ''' exception returns the name as cleaned so far.
    ''' </summary>
    Public Function GetCleanAppName(originalName As String, Optional removeShortWords As Boolean = False, Optional publisherName As String = "") As String
        Dim newName = String.Empty
        If String.IsNullOrEmpty(originalName) Then Return newName
        Try
            Dim ignore = False
            For Each c As Char In originalName
                ' While newName has five characters or fewer any character passes, so a leading
                ' digit such as the 7 in 7-Zip survives. A parenthesis met in that short prefix is
                ' kept as text and does not start the skipped section, because the else branch
                ' handling it is never reached.
                If Char.IsLetter(c) OrElse [Char].IsWhiteSpace(c) OrElse CStr(c) = "-" OrElse newName.Length <= 5 Then
                    If Not ignore Then newName += c
                Else
                    ' A digit arriving right after a lone letter that follows a space removes that
                    ' letter, which strips a version prefix: in Tool v2.0 the v goes when the 2
                    ' arrives, leaving Tool after trimming. The else branch only runs once newName
                    ' is longer than five characters, so both substrings are in range.
                    If [Char].IsDigit(c) AndAlso Char.IsLetter(CChar(newName.Substring(newName.Length - 1))) AndAlso newName.Substring(newName.Length - 2, 1) = " " Then newName = newName.Remove(newName.Length - 1)
                    If CStr(c) = "(" Then ignore = True
                    If CStr(c) = ")" And ignore Then ignore = False
                End If
            Next
            newName = newName.Trim
            ' Removes a trailing lone letter left by version text: a name ending in a space and v
            ' loses both, and any other final single letter after a space is cut the same way, so
            ' Foo Bar X becomes Foo Bar.
            If newName.EndsWith(" v") Then
                newName = newName.Substring(0, newName.Length - 2)
            ElseIf newName.Length > 2 AndAlso Char.IsLetter(CChar(newName.Substring(newName.Length - 1, 1))) AndAlso newName.Substring(newName.Length - 2, 1) = " " Then
                newName = newName.Remove(newName.Length - 2)
            End If
            ' Only names of four or more words are shortened, and then every word of three
            ' characters or fewer is dropped, so The Big Red Dog House becomes House; names of
            ' three words or fewer are left as they are.
            If removeShortWords Then
                Dim splittedName = newName.Split()
                If splittedName.Length > 3 Then newName = splittedName.Where(Function(s) s.Length > 3).Aggregate(Function(a, b) a + " " + b)
            End If
            ' Each publisher word is removed wherever it occurs in the name, and the result is
            ' kept only if more than three characters remain before trimming: name Acme Editor
            ' with publisher Acme Inc becomes Editor. Replacement is case-sensitive and works on
            ' substrings, so a publisher word inside a longer word is cut out too.
            If Not String.IsNullOrEmpty(publisherName) Then
                Dim splittedPublisher = publisherName.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries).ToList
                Dim cleanNameWithoutPublisher As String = newName
                For Each s In splittedPublisher
                    cleanNameWithoutPublisher = cleanNameWithoutPublisher.Replace(s, String.Empty)
                Next
                If cleanNameWithoutPublisher.Length > 3 Then newName = cleanNameWithoutPublisher
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return newName.Trim
    End Function

    ''' <summary>
    ''' Lists other registered apps, leaving out system components and Windows updates, that share
    ''' installLocation with app. One counts when, for an MSI app, its install location equals the
    ''' path or the path's Program Files (x86) twin, or when its install location starts with the
    ''' path and its name is not a variant of this app's clean name. An empty path, or any error,
    ''' gives an empty list; SearchForService uses the count to skip services in folders shared with
    ''' several apps.
    ''' </summary>
    Public Function GetOtherAppsOnPath(app As SmartyApp, installLocation As String) As List(Of SmartyApp)
        Try
            If String.IsNullOrEmpty(installLocation) Then Return New List(Of SmartyApp)
            Dim allApps = ApplicationsRepository.AllApps.Where(Function(a) a.Key <> app.Key AndAlso Not a.IsSystemComponent AndAlso Not a.IsWindowsUpdate).ToList
            Dim cleanName = GetCleanAppName(app.Name)
            Dim cleanNameSplit = cleanName.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)
            Dim alternateProgramFilesPath As String = String.Empty
            ' The x86 twin is made by textual replacement of the Program Files root, so C:\Program
            ' Files\Foo becomes C:\Program Files (x86)\Foo; paths outside that root leave the twin
            ' empty.
            If Not String.IsNullOrEmpty(installLocation) AndAlso installLocation.Contains(Library.SpecialFolders.ProgramFiles) Then
                alternateProgramFilesPath = installLocation.Replace(Library.SpecialFolders.ProgramFiles, Library.SpecialFolders.ProgramFiles86)
            End If
            Return allApps.Where(Function(a) InstallLocationMatch(app, installLocation, a) OrElse ProgramFilesMatch(app, a, alternateProgramFilesPath) OrElse NameMatch(a, cleanName, installLocation, cleanNameSplit)).ToList
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return New List(Of SmartyApp)
    End Function

    ''' <summary>
    ''' Counts an app as a separate product inside the folder: its install location must start with
    ''' the path (longer than five characters), its clean name must not contain this app's clean
    ''' name, and fewer than two of this app's name words may occur in it. For app Foo Studio at
    ''' C:\Apps, Bar Tools at C:\Apps\Bar matches, while Foo Studio Helper there does not.
    ''' </summary>
    Private Function NameMatch(otherApp As SmartyApp, appCleanName As String, installLocation As String, cleanNameSplit As String()) As Boolean
        Dim otherAppCleanName = GetCleanAppName(otherApp.Name)
        Return Not String.IsNullOrEmpty(otherAppCleanName) AndAlso Not String.IsNullOrEmpty(appCleanName) AndAlso Not String.IsNullOrEmpty(installLocation) AndAlso
               installLocation.Length > 5 AndAlso Not otherAppCleanName.Contains(appCleanName) AndAlso
               cleanNameSplit.Count(Function(p) GetCleanAppName(otherApp.Name).Contains(p)) < 2 AndAlso
               Not String.IsNullOrEmpty(otherApp.InstallLocation) AndAlso
               otherApp.InstallLocation.StartsWith(installLocation, StringComparison.InvariantCultureIgnoreCase)
    End Function

    ''' <summary>
    ''' Only MSI apps take part: the other app must be installed exactly at the x86 twin computed by
    ''' GetOtherAppsOnPath, compared without case, and an empty or very short twin never matches.
    ''' </summary>
    Private Function ProgramFilesMatch(app As SmartyApp, otherApp As SmartyApp, alternateProgramFilesPath As String) As Boolean
        Return Not String.IsNullOrEmpty(alternateProgramFilesPath) AndAlso alternateProgramFilesPath.Length > 5 AndAlso app.IsMsi AndAlso Not String.IsNullOrEmpty(alternateProgramFilesPath) AndAlso Not String.IsNullOrEmpty(otherApp.InstallLocation) AndAlso otherApp.InstallLocation.Equals(alternateProgramFilesPath, StringComparison.InvariantCultureIgnoreCase)
    End Function

    ''' <summary>
    ''' For MSI apps only, an exact case-insensitive match of the two install locations; paths of
    ''' five characters or fewer, such as a bare drive root, never match.
    ''' </summary>
    Private Function InstallLocationMatch(app As SmartyApp, installLocation As String, a As SmartyApp) As Boolean
        Return Not String.IsNullOrEmpty(installLocation) AndAlso installLocation.Length > 5 AndAlso app.IsMsi AndAlso Not String.IsNullOrEmpty(a.InstallLocation) AndAlso a.InstallLocation.Equals(installLocation, StringComparison.InvariantCultureIgnoreCase)
    End Function

    ''' <summary>
    ''' Checks if the given path is directly under Program Files or Program Files (x86),
    ''' matches the install location of any of the apps in ApplicationsRepository.AllApps.
    ''' </summary>
    ''' <param name="currentAppKey">The registry key name of the app being uninstalled</param>
    ''' <param name="path">The path to an existing folder ("C:\Program Files\Foo")</param>
    Friend Function IsVendorLevelFolder(currentAppKey As String, path As String) As Boolean
        ' Every app except the one being uninstalled counts, its key compared to currentAppKey
        ' without case.
        Return IsVendorLevelFolderInternal(path, Function(other) Not String.Equals(other.Key, currentAppKey, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Checks if the given path is directly under Program Files or Program Files (x86),
    ''' matches the install location of any of the apps in ApplicationsRepository.AllApps.
    ''' </summary>
    ''' <param name="appKeys">The registry key names of the apps being uninstalled</param>
    ''' <param name="path">The path to an existing folder ("C:\Program Files\Foo")</param>
    Friend Function IsVendorLevelFolder(appKeys As ICollection(Of String), path As String) As Boolean
        ' A HashSet passed in is reused with whatever comparer it was built with; any other
        ' collection is copied into a case-insensitive set, and Nothing excludes no app.
        Dim appKeyLookup As HashSet(Of String) = If(appKeys Is Nothing, New HashSet(Of String)(StringComparer.OrdinalIgnoreCase), If(TypeOf appKeys Is HashSet(Of String), CType(appKeys, HashSet(Of String)), New HashSet(Of String)(appKeys, StringComparer.OrdinalIgnoreCase)))

        Return IsVendorLevelFolderInternal(path, Function(other) Not appKeyLookup.Contains(other.Key))
    End Function

    ''' <summary>
    ''' First decides whether the path lies exactly one level below either Program Files root, then
    ''' whether any counted app lives in that folder or beneath it. For C:\Program Files\Acme the
    ''' relative part is Acme, one segment, so it qualifies, and an app at C:\Program
    ''' Files\Acme\Editor makes it a vendor folder. C:\Program Files\Acme\Editor itself has a
    ''' two-segment relative part and returns False at once.
    ''' </summary>
    Private Function IsVendorLevelFolderInternal(path As String, shouldCountApp As Func(Of SmartyApp, Boolean)) As Boolean
        If String.IsNullOrEmpty(path) Then Return False

        ' Trailing separators are trimmed here and from each app's location below, so C:\Program
        ' Files\Acme\ and C:\Program Files\Acme compare equal.
        Dim normalizedPath As String = path.TrimEnd(IO.Path.DirectorySeparatorChar)
        Dim belongsToPF = False
        For Each pf In {Library.SpecialFolders.ProgramFiles, Library.SpecialFolders.ProgramFiles86}
            If normalizedPath.StartsWith(pf, StringComparison.OrdinalIgnoreCase) Then
                Dim relative = normalizedPath.Substring(pf.Length).TrimStart(IO.Path.DirectorySeparatorChar)
                If Not String.IsNullOrEmpty(relative) AndAlso Not relative.Contains(IO.Path.DirectorySeparatorChar) Then
                    belongsToPF = True
                    Exit For
                End If
            End If
        Next

        If Not belongsToPF Then Return False
        If ApplicationsRepository.AllApps Is Nothing Then Return False
        ' Appending the separator keeps prefix matching to whole segments: C:\Program
        ' Files\Acme2\Tool does not start with C:\Program Files\Acme\.
        Dim prefix = normalizedPath & IO.Path.DirectorySeparatorChar
        Return ApplicationsRepository.AllApps.Any(Function(other) other IsNot Nothing AndAlso shouldCountApp(other) AndAlso Not String.IsNullOrEmpty(other.InstallLocation) AndAlso (other.InstallLocation.TrimEnd(IO.Path.DirectorySeparatorChar).Equals(normalizedPath, StringComparison.OrdinalIgnoreCase) OrElse other.InstallLocation.TrimEnd(IO.Path.DirectorySeparatorChar).StartsWith(prefix, StringComparison.OrdinalIgnoreCase)))
    End Function

    ''' <summary>
    ''' Lengths of the runs of the 32 hex digits that CompressGuid reverses in place: the first
    ''' three groups whole (8, 4, 4), then the remaining 16 digits in eight pairs, 32 in total.
    ''' </summary>
    Private ReadOnly GuidSegmentLengths As Integer() = {8, 4, 4, 2, 2, 2, 2, 2, 2, 2, 2}

    ''' <summary>
    ''' Turns a product code into the packed form Windows Installer uses for registry key names by
    ''' reversing each run listed in GuidSegmentLengths. For {12345678-ABCD-EF01-2345-6789ABCDEF01}
    ''' the digits 12345678abcdef0123456789abcdef01 become 87654321DCBA10FE32547698BADCFE10. Null,
    ''' empty or unparsable input, and any error, hand the input back unchanged, so a caller may get
    ''' a string that is not packed.
    ''' </summary>
    Public Function CompressGuid(input As String) As String
        Try
            If String.IsNullOrEmpty(input) Then Return input
            Dim guid As Guid
            If Not Guid.TryParse(input, guid) Then Return input
            Dim c As Char() = guid.ToString("N").ToCharArray()
            Dim index As Integer = 0
            Dim i As Integer = 0
            Do While i <= GuidSegmentLengths.Length - 1
                Array.Reverse(c, index, GuidSegmentLengths(i))
                index += GuidSegmentLengths(i)
                i += 1
            Loop
            Return New String(c).ToUpper()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

        Return input
    End Function

    ''' <summary>
    ''' Finds the paths Windows Installer recorded for an MSI product under the UserData tree of the
    ''' LocalSystem account (S-1-5-18). The packed code comes from the key when it starts with a
    ''' brace; otherwise the Products list is scanned for an entry whose uninstall string or display
    ''' name equals the app's, ignoring case. Each component key holding a value named by that code,
    ''' with a drive path as data, is then recorded. Both output lists are optional and filled in
    ''' place; no match leaves them untouched.
    ''' </summary>
    Public Sub GetMsiProductInstallLocation(appName As String, appKey As String, uninstallCommand As String, Optional ByRef registryKeys As List(Of String) = Nothing, Optional ByRef locations As List(Of String) = Nothing)
        Dim componentKeys = EnumRegKeys(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Components")

        ' Keys that do not start with a brace give an empty subKey, which triggers the Products
        ' scan; a key that starts with a brace but does not parse comes back unchanged from
        ' CompressGuid and is used as the value name as it stands.
        Dim subKey As String = If(appKey.StartsWith("{"), CompressGuid(appKey), String.Empty)

        Try
            If String.IsNullOrEmpty(subKey) Then
                Dim productKeys As List(Of String) = EnumRegKeys(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products")
                If productKeys IsNot Nothing Then
                    For Each Key In productKeys
                        Dim keyPath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products\" & Key & "\InstallProperties"
                        Dim pathUninstall As String = GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, keyPath, "UninstallString", "", False).ToString
                        Dim keyName As String = GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, keyPath, "DisplayName", "", False).ToString
                        ' Products subkey names are already packed codes, so a match supplies
                        ' subKey directly; its key path is recorded only when the caller passed a
                        ' registryKeys list, and the scan stops at the first match either way.
                        If (pathUninstall IsNot Nothing AndAlso uninstallCommand.ToLower = pathUninstall.ToLower) OrElse (keyName IsNot Nothing AndAlso keyName.ToLower = appName.ToLower) Then
                            subKey = Key
                            If registryKeys Is Nothing Then Exit For
                            registryKeys.Add("SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products\" & Key)
                            Exit For
                        End If
                    Next
                    productKeys.Clear()
                End If
            End If

            If Not String.IsNullOrEmpty(subKey) Then
                Dim productLocations = New List(Of String)
                For Each Key In componentKeys
                    Dim pathUninstall As String = GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Components\" & Key, subKey, "", False).ToString
                    ' Component values are accepted only when their data is longer than four
                    ' characters and its second and third characters are :\, a drive path such as
                    ' C:\App\file.dll; other values are passed over.
                    If pathUninstall IsNot Nothing AndAlso pathUninstall.Length > 4 AndAlso pathUninstall.Substring(1, 2) = ":\" Then
                        ' The component key is recorded even when its path is excluded; only the
                        ' location lists respect the exclusion rules.
                        If registryKeys IsNot Nothing Then registryKeys.Add("SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Components\" & Key)
                        If Not ExclusionRules.ExceptionChecker.FileItemIsException(pathUninstall, True, False) Then
                            If locations IsNot Nothing Then locations.Add(pathUninstall)
                            productLocations.Add(pathUninstall)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            If componentKeys IsNot Nothing Then componentKeys.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Names the Start Menu groups already found for the app: the last path segment of every
    ''' whole-folder result under either Start Menu Programs root. SearchForFolders takes the first
    ''' as the app's group name, so it relies on SearchForShortcuts having filled the results
    ''' beforehand.
    ''' </summary>
    Public Function GetStartProgramsGroups(analyzeResults As SmartyResults) As IEnumerable(Of String)
        Try
            Return analyzeResults.FileResults.Where(Function(f) f.DeleteEntireFolder AndAlso (f.PathToFile.StartsWith(Library.SpecialFolders.CommonStartMenuPrograms) OrElse f.PathToFile.StartsWith(Library.SpecialFolders.StartMenuPrograms))).Select(Function(f) Path.GetFileName(f.PathToFile))
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return New List(Of String)
    End Function

    ''' <summary>
    ''' Adds each service found by the function overload to analyzeResults one at a time.
    ''' </summary>
    Public Sub SearchForService(app As SmartyApp, ByRef analyzeResults As SmartyResults, listOfLocations As List(Of String), cancellationToken As Threading.CancellationToken)
        For Each serviceResult In SearchForService(app, listOfLocations, cancellationToken)
            analyzeResults.Add(serviceResult)
        Next
    End Sub

    ''' <summary>
    ''' Search for services installed by the app.
    ''' This uses strong matching (image path / reg key / description / display name).
    ''' </summary>
    Public Function SearchForService(app As SmartyApp, listOfLocations As List(Of String), cancellationToken As Threading.CancellationToken) As IEnumerable(Of ServiceResult)
        ' Results gather in serviceResults, which is returned as it stands on cancellation or
        ' error, so callers get the partial list. The location list feeds four lookup sets first;
        ' every service key is then tested against them and against the app's identity, each
        ' matched service's direct dependencies join it, and IsSystemService filters the whole
        ' list at the end.
        Dim serviceResults As New List(Of ServiceResult)()

        Try
            Dim targetExeFileNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim targetExeNameWithoutExtensions As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim targetPaths As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim targetDirectories As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

            ' Each location is sorted into the sets by shape: a full drive or UNC path feeds the
            ' path, file-name, name-without-extension and directory sets; a bare exe, dll or sys
            ' name feeds the two name sets; anything else counts only as an existing directory.
            ' C:\Apps\Foo\foosvc.exe yields the full path, foosvc.exe, foosvc and the folder
            ' GetPath gives for it.
            If listOfLocations IsNot Nothing Then
                For Each loc As String In listOfLocations.Where(Function(l) Not String.IsNullOrWhiteSpace(l))
                    If cancellationToken.IsCancellationRequested Then Return serviceResults

                    Dim normalizedPath As String = NormalizePathForMatching(loc)
                    If String.IsNullOrWhiteSpace(normalizedPath) Then Continue For

                    ' An index greater than zero requires at least one character, the drive
                    ' letter, before :\; a leading double backslash marks a UNC path.
                    If normalizedPath.IndexOf(":\", StringComparison.Ordinal) > 0 OrElse normalizedPath.StartsWith("\\", StringComparison.Ordinal) Then
                        targetPaths.Add(normalizedPath)
                        Try
                            targetExeFileNames.Add(Path.GetFileName(normalizedPath))
                            Dim nameWithoutExtension As String = Path.GetFileNameWithoutExtension(normalizedPath)
                            If Not String.IsNullOrEmpty(nameWithoutExtension) Then targetExeNameWithoutExtensions.Add(nameWithoutExtension)

                            targetDirectories.Add(GetPath(normalizedPath, False))
                        Catch
                            'ignore'
                        End Try
                    ElseIf normalizedPath.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) OrElse
                           normalizedPath.EndsWith(".dll", StringComparison.OrdinalIgnoreCase) OrElse
                           normalizedPath.EndsWith(".sys", StringComparison.OrdinalIgnoreCase) Then
                        targetExeFileNames.Add(normalizedPath)
                        Try
                            targetExeNameWithoutExtensions.Add(Path.GetFileNameWithoutExtension(normalizedPath))
                        Catch
                            'ignore'
                        End Try
                    Else
                        If Directory.Exists(normalizedPath) Then
                            targetDirectories.Add(normalizedPath.TrimEnd("\"c))
                        End If
                    End If
                Next
            End If

            ' The registered install location always joins the directory set, even when no
            ' location list is given.
            If Not String.IsNullOrEmpty(app.InstallLocation) Then targetDirectories.Add(app.InstallLocation.TrimEnd("\"c))

            Dim systemRootClean As String = Library.SpecialFolders.Windows.TrimEnd("\"c)
            Dim windowsPrefix As String = systemRootClean & "\"

            ' Folders equal to or inside the Windows directory are dropped from folder matching
            ' unless the app itself is installed inside Windows; otherwise any service whose image
            ' lives under Windows would match by folder alone. Each folder gets a trailing
            ' backslash, so C:\Apps\Foo\ does not match an image in C:\Apps\FooBar, and duplicates
            ' are removed without regard to case.
            Dim installRootClean As String = (If(app.InstallLocation, String.Empty)).TrimEnd("\"c)
            Dim installIsInsideWindows As Boolean = Not String.IsNullOrWhiteSpace(installRootClean) AndAlso installRootClean.StartsWith(windowsPrefix, StringComparison.OrdinalIgnoreCase)
            Dim tDirs = targetDirectories.Where(Function(d) Not String.IsNullOrWhiteSpace(d)).Select(Function(d) d.TrimEnd("\"c)).Where(Function(d) installIsInsideWindows OrElse (Not d.Equals(systemRootClean, StringComparison.OrdinalIgnoreCase) AndAlso Not d.StartsWith(windowsPrefix, StringComparison.OrdinalIgnoreCase))).Select(Function(d) d & "\").Distinct(StringComparer.OrdinalIgnoreCase).OrderByDescending(Function(d) d.Length).ToList()
            Dim uniqueRegKeys As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            ' Each subkey of the Services key is one service or driver; its ServiceResult supplies
            ' image path, display name, description and dependencies, and a subkey that cannot be
            ' loaded is skipped.
            Dim servicesRootKeys As List(Of String) = EnumRegKeys(RegistryClasses.HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Services")

            For Each currentServiceKey As String In servicesRootKeys
                If cancellationToken.IsCancellationRequested Then Return serviceResults

                Dim keyPath As String = "SYSTEM\CurrentControlSet\Services\" & currentServiceKey
                Dim service As ServiceResult
                Try
                    service = New ServiceResult(keyPath)
                Catch
                    Continue For
                End Try

                Dim isMatch As Boolean = False

                ' Matching runs in rounds from strongest to weakest, each only while nothing has
                ' matched yet: key equals a target file name; normalized image path equals a
                ' target path; key equals a target name without extension, which then also needs a
                ' publisher or app-name word in the display name or description; and finally
                ' identity checks against the app and folder checks on the image path.
                If targetExeFileNames.Contains(currentServiceKey) Then isMatch = True
                Dim normalizedImagePath = NormalizePathForMatching(service.ImagePath)

                If Not isMatch AndAlso Not String.IsNullOrEmpty(normalizedImagePath) AndAlso targetPaths.Contains(normalizedImagePath) Then isMatch = True

                ' Here the key alone is not enough: for key foosvc from foosvc.exe, some word of
                ' the publisher (commas removed) or of the app name must also appear in the
                ' service's display name or description, case ignored. If none does, isMatch ends
                ' False and the weaker checks below still get their turn.
                If Not isMatch AndAlso (targetExeNameWithoutExtensions.Contains(currentServiceKey)) Then
                    isMatch = True

                    Dim publisherMatch As Boolean = False
                    Dim displayName As String = If(service.DisplayName, String.Empty)
                    Dim description As String = If(service.Description, String.Empty)
                    Dim escapedPublisher As String = (If(app.Publisher, String.Empty)).Replace(",", "")

                    If Not String.IsNullOrWhiteSpace(app.Publisher) Then
                        For Each part As String In escapedPublisher.Split(" "c)
                            If String.IsNullOrEmpty(part) Then Continue For
                            If displayName.IndexOf(part, StringComparison.OrdinalIgnoreCase) >= 0 OrElse description.IndexOf(part, StringComparison.OrdinalIgnoreCase) >= 0 Then
                                publisherMatch = True
                                Exit For
                            End If
                        Next
                    End If

                    Dim appNameMatch As Boolean = False
                    If Not String.IsNullOrEmpty(app.Name) AndAlso Not String.IsNullOrEmpty(app.Name.Trim()) Then
                        escapedPublisher = app.Name.Replace(",", "")
                        For Each part As String In escapedPublisher.Split(" "c)
                            If String.IsNullOrEmpty(part) Then Continue For
                            If displayName.IndexOf(part, StringComparison.OrdinalIgnoreCase) >= 0 OrElse description.IndexOf(part, StringComparison.OrdinalIgnoreCase) >= 0 Then
                                appNameMatch = True
                                Exit For
                            End If
                        Next
                    End If

                    isMatch = publisherMatch OrElse appNameMatch
                End If

                If Not isMatch Then
                    ' Weaker identity checks in order: the service key equal to the app key,
                    ' publisher or name; the display name equal to or containing the app name; the
                    ' description containing it; and last, the image path starting with one of the
                    ' target folders.
                    If app.Key IsNot Nothing AndAlso currentServiceKey.Equals(app.Key, StringComparison.OrdinalIgnoreCase) Then
                        isMatch = True
                    ElseIf app.Publisher IsNot Nothing AndAlso currentServiceKey.Equals(app.Publisher, StringComparison.OrdinalIgnoreCase) Then
                        isMatch = True
                    ElseIf app.Name IsNot Nothing AndAlso currentServiceKey.Equals(app.Name, StringComparison.OrdinalIgnoreCase) Then
                        isMatch = True
                    ElseIf Not String.IsNullOrEmpty(service.DisplayName) AndAlso
                           Not String.IsNullOrEmpty(app.Name) AndAlso
                           service.DisplayName.Equals(app.Name, StringComparison.OrdinalIgnoreCase) Then
                        isMatch = True
                    ElseIf Not String.IsNullOrEmpty(service.DisplayName) AndAlso
                           Not String.IsNullOrEmpty(app.Name) AndAlso
                           service.DisplayName.IndexOf(app.Name, StringComparison.OrdinalIgnoreCase) >= 0 Then
                        isMatch = True
                    ElseIf Not String.IsNullOrEmpty(service.Description) AndAlso
                           Not String.IsNullOrEmpty(app.Name) AndAlso
                           service.Description.IndexOf(app.Name, StringComparison.OrdinalIgnoreCase) >= 0 Then
                        isMatch = True
                    ElseIf Not String.IsNullOrEmpty(normalizedImagePath) Then
                        For Each Dir As String In tDirs
                            If normalizedImagePath.StartsWith(Dir, StringComparison.OrdinalIgnoreCase) Then
                                isMatch = True
                                Exit For
                            End If
                        Next
                    End If
                End If

                If isMatch Then
                    ' A matched service whose image folder also hosts more than one other
                    ' registered app, as GetOtherAppsOnPath counts them, is dropped and the scan
                    ' moves on; the normalized image path is preferred, and services without an
                    ' image path skip this check.
                    If isMatch AndAlso Not String.IsNullOrEmpty(service.ImagePath) Then
                        Dim serviceLocation As String = If(String.IsNullOrEmpty(normalizedImagePath), service.ImagePath, normalizedImagePath)
                        Dim serviceDirectory As String = GetPath(serviceLocation, False)
                        If String.IsNullOrEmpty(serviceDirectory) Then serviceDirectory = serviceLocation

                        If GetOtherAppsOnPath(app, serviceDirectory).Count > 1 Then
                            ' Skip this service and continue searching for other services belonging to this app.
                            Continue For
                        End If
                    End If

                    ' uniqueRegKeys keeps a service listed once even when it matches on its own
                    ' and also as a dependency of another match.
                    If Not String.IsNullOrEmpty(service.RegKeyName) Then
                        If uniqueRegKeys.Add(service.RegKeyName) Then serviceResults.Add(service)
                    End If

                    ' DependOnService is a multi-string value delivered here joined by null
                    ' characters; each listed service whose key exists is added without any
                    ' matching of its own. A dependency's own dependencies are added only if it
                    ' matches by itself when the outer loop reaches it.
                    If Not String.IsNullOrEmpty(service.DependOnService) Then
                        Dim dependencies() As String = service.DependOnService.Split(New String() {vbNullChar}, StringSplitOptions.RemoveEmptyEntries)
                        For Each dependentServiceName As String In dependencies
                            If cancellationToken.IsCancellationRequested Then Return serviceResults

                            keyPath = "SYSTEM\CurrentControlSet\Services\" & dependentServiceName
                            If KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, keyPath) Then
                                Dim dependentService As ServiceResult
                                Try
                                    dependentService = New ServiceResult(keyPath)
                                Catch
                                    Continue For
                                End Try

                                If Not String.IsNullOrEmpty(dependentService.RegKeyName) Then
                                    If uniqueRegKeys.Add(dependentService.RegKeyName) Then serviceResults.Add(dependentService)
                                End If
                            End If
                        Next
                    End If
                End If
            Next

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

        ' The system-service filter runs last, so a dependency pulled in above is removed too if
        ' IsSystemService flags it; the filter is lazy and runs as the caller enumerates.
        Return serviceResults.Where(Function(srv) Not ExclusionRules.ExceptionChecker.IsSystemService(srv))
    End Function

    ''' <summary>
    ''' Turns a registry path value into a comparable file path: trims it, expands environment
    ''' variables such as %SystemRoot%, takes the file path at index 0 from
    ''' GetFilePathFromComplexPath, and strips surrounding quotes. If no file part is found the
    ''' expanded text is used whole; empty input or any error gives an empty string.
    ''' </summary>
    Private Function NormalizePathForMatching(path As String) As String
        Try
            If String.IsNullOrWhiteSpace(path) Then Return String.Empty

            Dim tmp As String = path.Trim()

            Try
                tmp = Environment.ExpandEnvironmentVariables(tmp)
            Catch
                'ignore'
            End Try

            Dim filePath As String = GetFilePathFromComplexPath(tmp, 0)
            If String.IsNullOrEmpty(filePath) Then filePath = tmp

            Return filePath.Trim().Trim(""""c)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Appends fromList to toList and returns that same instance, so the caller's list changes in
    ''' place. On an exception, such as a Nothing source, the error is logged and toList is returned
    ''' as it stands.
    ''' </summary>
    Public Function MergeLists(fromList As IEnumerable(Of String), toList As List(Of String)) As List(Of String)
        Try
            toList.AddRange(fromList)
            Return toList
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return toList
    End Function

    ''' <summary>
    ''' Probes Start Menu group folders under well-known candidate names before the general shortcut
    ''' search: the Inno Setup icon group from the uninstall key, publisher\name, the name, the
    ''' registry key, the names GetFolderName gives for levels 1 and 2 of the install path and their
    ''' combinations with the publisher, and the install folder's last segment. Each candidate is
    ''' checked in the per-user and then the all-users Programs folder, and each existing one is
    ''' added as a whole folder.
    ''' </summary>
    Private Sub AnalyzeStandardShortcustLocations(app As SmartyApp, ByRef analyzeResults As SmartyResults)
        Dim startProgramsGroup As String
        Dim pathToCheck As String
        Dim publisherFolder As String = String.Empty
        Dim productFolder As String
        Dim productSubFolder As String
        Dim rootFolder As String

        publisherFolder = app.Publisher
        productFolder = app.InstallLocation

        productSubFolder = GetFolderName(productFolder, 1)
        rootFolder = GetFolderName(productFolder, 2)

        ' Inno Setup records the Start Menu group it created under this value name in the
        ' uninstall key, so when present it points straight at the group folder; names of five
        ' characters or fewer are ignored.
        startProgramsGroup = GetRegValue(app.Hkey, app.UninstallKeyPath, "Inno Setup: Icon Group", "", False).ToString
        If startProgramsGroup <> String.Empty And Len(startProgramsGroup) > 5 Then
            pathToCheck = Library.SpecialFolders.StartMenuPrograms & "\" & startProgramsGroup & "\"
            If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
            pathToCheck = Library.SpecialFolders.CommonStartMenuPrograms & "\" & startProgramsGroup & "\"
            If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
        End If

        ' This candidate is never empty because of the separator, so the length test filters it:
        ' publisher plus backslash plus name must exceed five characters.
        startProgramsGroup = publisherFolder & "\" & app.Name
        If startProgramsGroup <> String.Empty And Len(startProgramsGroup) > 5 Then
            pathToCheck = Library.SpecialFolders.StartMenuPrograms & "\" & startProgramsGroup & "\"
            If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
            pathToCheck = Library.SpecialFolders.CommonStartMenuPrograms & "\" & publisherFolder & "\" & app.Name & "\"
            If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
        End If

        If app.Name <> String.Empty Then
            pathToCheck = Library.SpecialFolders.StartMenuPrograms & "\" & app.Name & "\"
            If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
            pathToCheck = Library.SpecialFolders.CommonStartMenuPrograms & "\" & app.Name & "\"
            If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
        End If

        If app.Key <> String.Empty Then
            pathToCheck = Library.SpecialFolders.StartMenuPrograms & "\" & app.Key & "\"
            If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
            pathToCheck = Library.SpecialFolders.CommonStartMenuPrograms & "\" & app.Key & "\"
            If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
        End If

        startProgramsGroup = productSubFolder
        If startProgramsGroup <> String.Empty And Len(startProgramsGroup) > 5 Then
            pathToCheck = Library.SpecialFolders.StartMenuPrograms & "\" & startProgramsGroup & "\"
            If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
            pathToCheck = Library.SpecialFolders.CommonStartMenuPrograms & "\" & startProgramsGroup & "\"
            If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
        End If

        If productSubFolder <> String.Empty AndAlso rootFolder <> String.Empty Then
            startProgramsGroup = rootFolder & "\" & productSubFolder
            If startProgramsGroup <> String.Empty And Len(startProgramsGroup) > 5 Then
                pathToCheck = Library.SpecialFolders.StartMenuPrograms & "\" & startProgramsGroup & "\"
                If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
                pathToCheck = Library.SpecialFolders.CommonStartMenuPrograms & "\" & startProgramsGroup & "\"
                If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
            End If
        End If

        If rootFolder <> String.Empty AndAlso productSubFolder <> String.Empty Then
            startProgramsGroup = publisherFolder & "\" & rootFolder & "\" & productSubFolder
            If startProgramsGroup <> String.Empty And Len(startProgramsGroup) > 5 Then
                pathToCheck = Library.SpecialFolders.StartMenuPrograms & "\" & startProgramsGroup & "\"
                If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
                pathToCheck = Library.SpecialFolders.CommonStartMenuPrograms & "\" & startProgramsGroup & "\"
                If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
            End If
        End If

        If publisherFolder <> String.Empty Then
            startProgramsGroup = publisherFolder
            If startProgramsGroup <> String.Empty And Len(startProgramsGroup) > 5 Then
                pathToCheck = Library.SpecialFolders.StartMenuPrograms & "\" & startProgramsGroup & "\"
                If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
                pathToCheck = Library.SpecialFolders.CommonStartMenuPrograms & "\" & startProgramsGroup & "\"
                If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
            End If
        End If

        startProgramsGroup = app.Key
        If startProgramsGroup <> String.Empty And Len(startProgramsGroup) > 5 Then
            pathToCheck = Library.SpecialFolders.StartMenuPrograms & "\" & startProgramsGroup & "\"
            If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
            pathToCheck = Library.SpecialFolders.CommonStartMenuPrograms & "\" & startProgramsGroup & "\"
            If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
        End If

        ' Takes the last segment of the install path by hand: C:\Program Files\Acme\Editor\ loses
        ' its trailing backslash and yields Editor. Install paths of five characters or fewer are
        ' skipped.
        If productFolder.Length > 5 Then
            startProgramsGroup = productFolder
            If startProgramsGroup.Substring(startProgramsGroup.Length - 1) = "\" Then startProgramsGroup = startProgramsGroup.Substring(0, startProgramsGroup.Length - 1)
            startProgramsGroup = startProgramsGroup.Substring(startProgramsGroup.LastIndexOf("\", StringComparison.Ordinal) + 1)
            If startProgramsGroup <> String.Empty Then
                pathToCheck = Library.SpecialFolders.StartMenuPrograms & "\" & startProgramsGroup & "\"
                If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
                pathToCheck = Library.SpecialFolders.CommonStartMenuPrograms & "\" & startProgramsGroup & "\"
                If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds Start Menu groups and shortcuts for the app after the standard-location probes: lists
    ''' every subfolder of both Programs roots and every .lnk in the search table, keeps folders
    ''' whose path ends with the app or clean name, then inspects each shortcut's name, target and
    ''' working folder. Parallel hits go into concurrent dictionaries and reach analyzeResults only
    ''' after the loops finish. Init must have built both tables first.
    ''' </summary>
    Private Sub SearchForShortcuts(app As SmartyApp, ignoreInstallLocation As Boolean, analyzeResults As SmartyResults, cancellationToken As Threading.CancellationToken)
        Dim lockUnseen As New ConcurrentDictionary(Of String, Byte)
        Dim processedFolders As New ConcurrentDictionary(Of String, Byte)
        Try
            'first check the standard folders'
            AnalyzeStandardShortcustLocations(app, analyzeResults)

            'then do normal shortcut search'
            Dim cleanAppName = GetCleanAppName(app.Name)
            ' With ignoreInstallLocation set, location is empty and the target checks below never
            ' match. A path containing ~ is expanded with ToLongPathName first, so substring tests
            ' against shortcut targets use its long form.
            Dim location As String = If(ignoreInstallLocation, String.Empty, app.InstallLocation)
            If location.Contains("~") Then location = ToLongPathName(location)

            'collect all possible folders that are to be checked for shortcut'
            Parallel.ForEach(_startMenuProgramFolders, Sub(item, state)
                                                           If cancellationToken.IsCancellationRequested Then
                                                               state.[Stop]()
                                                               Return
                                                           End If

                                                           If Not String.IsNullOrEmpty(item) Then
                                                               Dim tmpProcessedFolders = GetDirectories(item, SearchOption.AllDirectories, 0, Nothing, Nothing)
                                                               tmpProcessedFolders.ForEach(Sub(a) processedFolders.TryAdd(a, Nothing))
                                                           End If
                                                       End Sub)

            Parallel.ForEach(_shortcutSearchLocations, Sub(item, state)
                                                           If cancellationToken.IsCancellationRequested Then
                                                               state.[Stop]()
                                                               Return
                                                           End If

                                                           If Not String.IsNullOrEmpty(item.Key) Then
                                                               Dim tmpProcessedFolders = GetFiles(item.Key, "*.lnk", item.Value)
                                                               tmpProcessedFolders.ForEach(Sub(a) lockUnseen.TryAdd(a, Nothing))
                                                           End If
                                                       End Sub)

            ' A folder counts when its full path ends with the app name or clean name, ignoring
            ' case; for app Editor, ...\Programs\Acme\Editor matches, and so does
            ' ...\Programs\MyEditor, since only the end is compared. Matches are added as whole
            ' folders.
            If processedFolders.Any() Then
                Dim matchedFolders As New ConcurrentDictionary(Of String, Byte)
                Parallel.ForEach(processedFolders.Keys.Where(Function(dir) dir.EndsWith(app.Name, StringComparison.InvariantCultureIgnoreCase) OrElse dir.EndsWith(cleanAppName, StringComparison.InvariantCultureIgnoreCase)), Sub(folder, state)
                                                                                                                                                                                                         If cancellationToken.IsCancellationRequested Then
                                                                                                                                                                                                             state.[Stop]()
                                                                                                                                                                                                             Return
                                                                                                                                                                                                         End If

                                                                                                                                                                                                         matchedFolders.TryAdd(folder, Nothing)
                                                                                                                                                                                                     End Sub)
                matchedFolders.Keys.ToList.ForEach(Sub(a) analyzeResults.Add(a, True, False, ""))
            End If

            'check remaining folders for shortcuts'

            Dim lockWait As New ConcurrentDictionary(Of String, FileResult)

            Parallel.ForEach(lockUnseen.Keys.Where(Function(lnk) lnk.Length > 3 AndAlso lnk.EndsWith("lnk")), Sub(shortcutFileName As String, state As Threading.Tasks.ParallelLoopState)
                                                                                                                  If cancellationToken.IsCancellationRequested Then
                                                                                                                      state.[Stop]()
                                                                                                                      Return
                                                                                                                  End If
                                                                                                                  Dim targetPath As String = String.Empty
                                                                                                                  Dim location2 As String
                                                                                                                  location2 = GetTargetPath(shortcutFileName, targetPath)

                                                                                                                  If ContainsNoCase(targetPath, "http://") Then location2 = String.Empty
                                                                                                                  Dim pathToCheck As String = GetPath(shortcutFileName, False)
                                                                                                                  Dim pathToTarget As String = GetPath(GetFilePathFromComplexPath(location2, 0), False)
                                                                                                                  Dim pathToWork = GetWorkingPath(shortcutFileName)
                                                                                                                  For i As Short = 1 To 4
                                                                                                                      If app.Name.Equals(GetFolderName(GetPath(shortcutFileName, False), i), StringComparison.InvariantCultureIgnoreCase) Then Exit For
                                                                                                                  Next
                                                                                                                  ' For app Editor, ...\Programs\Editor\Editor.lnk
                                                                                                                  ' makes the group folder Editor the result, because
                                                                                                                  ' Editor is part of the app name, while
                                                                                                                  ' ...\Programs\Tools\Editor.lnk records only the
                                                                                                                  ' shortcut itself.
                                                                                                                  If shortcutFileName.EndsWith(app.Name & ".lnk", StringComparison.InvariantCultureIgnoreCase) Then
                                                                                                                      If pathToCheck.EndsWith("\", StringComparison.InvariantCultureIgnoreCase) Then pathToCheck = pathToCheck.Substring(0, pathToCheck.Length - 1)
                                                                                                                      Dim pathRoot = pathToCheck.Substring(pathToCheck.LastIndexOf("\", StringComparison.InvariantCultureIgnoreCase) + 1)
                                                                                                                      If app.Name.Contains(pathRoot) Then
                                                                                                                          lockWait.TryAdd(shortcutFileName, New FileResult With {.PathToFile = pathToCheck, .PathToTarget = pathToTarget, .DeleteEntireFolder = True})
                                                                                                                      Else
                                                                                                                          lockWait.TryAdd(shortcutFileName, New FileResult With {.PathToFile = shortcutFileName, .PathToTarget = pathToTarget, .DeleteEntireFolder = False})
                                                                                                                      End If
                                                                                                                  End If

                                                                                                                  ' A shortcut whose target folder contains the
                                                                                                                  ' install location belongs to the app: the whole
                                                                                                                  ' group folder when its name and the app name
                                                                                                                  ' contain one another, otherwise the shortcut alone.
                                                                                                                  ' Both strings must exceed four characters, which
                                                                                                                  ' keeps out bare drive roots like C:\ (three
                                                                                                                  ' characters).
                                                                                                                  If Not String.IsNullOrEmpty(pathToTarget) AndAlso Not String.IsNullOrEmpty(location) AndAlso
                                                                                                               pathToTarget.Contains(location) AndAlso pathToTarget.Length > 4 AndAlso location.Length > 4 Then
                                                                                                                      Dim pathToCheck2 As String = GetPath(shortcutFileName, False)
                                                                                                                      If app.Name.Contains(pathToCheck2.Substring(pathToCheck2.LastIndexOf("\", StringComparison.InvariantCultureIgnoreCase) + 1)) OrElse pathToCheck2.Substring(pathToCheck2.LastIndexOf("\", StringComparison.InvariantCultureIgnoreCase) + 1).Contains(app.Name) Then
                                                                                                                          lockWait.TryAdd(shortcutFileName, New FileResult With {.PathToFile = pathToCheck2, .DeleteEntireFolder = True})
                                                                                                                      Else
                                                                                                                          lockWait.TryAdd(shortcutFileName, New FileResult With {.PathToFile = shortcutFileName, .PathToTarget = pathToTarget, .DeleteEntireFolder = False})
                                                                                                                      End If

                                                                                                                      If location.Length > pathToTarget.Length Then location = pathToTarget
                                                                                                                      ' A shortcut whose working folder contains the
                                                                                                                      ' location is recorded as the shortcut alone, unless
                                                                                                                      ' an earlier rule already claimed it.
                                                                                                                      If pathToWork.Contains(location) AndAlso pathToWork.Length > 4 AndAlso location.Length > 4 Then lockWait.TryAdd(shortcutFileName, New FileResult With {.PathToFile = shortcutFileName, .PathToTarget = pathToTarget, .DeleteEntireFolder = False})
                                                                                                                  End If

                                                                                                              End Sub)
            ' The results are added once every worker has finished, so analyzeResults is only
            ' touched from the calling thread.
            lockWait.Values.ToList.ForEach(Sub(s) analyzeResults.Add(s.PathToFile, s.DeleteEntireFolder, False, s.PathToTarget))
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            'cleanup'
            lockUnseen.Clear()
            processedFolders.Clear()
        End Try

    End Sub

    ''' <summary>
    ''' Searches the given roots, in parallel per root and per subfolder, for folders named like the
    ''' app. In exact mode a folder name must start with the app name; otherwise
    ''' FuzzySearch.AreSimilar decides with 0.8, or with 0.5 when the app name has no digits and is
    ''' not similar to the publisher at 0.5. Either way the folder name must contain a space, so
    ''' single-word folder names never match. Missing roots are skipped, and results come back in no
    ''' set order.
    ''' </summary>
    Public Function FindAppFolders(dirs As IEnumerable(Of String), appName As String, appPublisher As String, recurseDirectories As Boolean, exactMatch As Boolean, cancellationToken As Threading.CancellationToken) As IEnumerable(Of String)
        Dim similarEnough As Boolean = If(exactMatch, True, If(appName.Any(Function(c) Char.IsNumber(c)), True, FuzzySearch.AreSimilar(appName, appPublisher, 0.5)))
        Dim found As New ConcurrentDictionary(Of String, Byte)
        Parallel.ForEach(dirs.Where(Function(d) PathExists(d)), Sub(rootDir, parentState)

                                                                    If cancellationToken.IsCancellationRequested Then
                                                                        parentState.[Stop]()
                                                                        Return
                                                                    End If

                                                                    Dim lst As List(Of String) = GetDirectories(rootDir, If(recurseDirectories, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly), 0, Nothing, cancellationToken)
                                                                    Parallel.ForEach(lst, Sub(directory, state)

                                                                                              If cancellationToken.IsCancellationRequested Then
                                                                                                  state.[Stop]()
                                                                                                  Return
                                                                                              End If
                                                                                              Dim folderName = directory.Split(New Char() {"\"c}, StringSplitOptions.RemoveEmptyEntries).Last()
                                                                                              If (If(exactMatch, folderName.StartsWith(appName, StringComparison.InvariantCultureIgnoreCase), FuzzySearch.AreSimilar(appName, folderName, If(similarEnough, 0.8, 0.5)))) AndAlso folderName.IndexOf(" ", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                                                                                                  found.TryAdd(directory, Nothing)
                                                                                              End If
                                                                                          End Sub)
                                                                End Sub)
        Return found.Keys.ToList
    End Function

    ''' <summary>
    ''' Probes one data root for the app's folder in a fixed order and stops at the first hit,
    ''' adding it as a whole folder and returning True: root\name, root\publisher\name,
    ''' root\publisher\clean name, then folders named from levels 2 and 1 of the install location,
    ''' then a search under the level-2 folder, and finally root\directoryName. Returns False when
    ''' nothing exists, on cancellation during the search, or on an error.
    ''' </summary>
    Public Function FindAppDataFolder(rootPath As String, directoryName As String, appName As String, cleanAppName As String, appPublisher As String, installLocation As String, ByRef analyzeResults As SmartyResults, cancellationToken As Threading.CancellationToken) As Boolean
        Try
            Dim pathToCheck As String
            Dim appDataSubSubDir = String.Empty

            'first check if AppName is present in AppData'
            'this will work for things like BCWipe, Groveler, etc.'
            pathToCheck = rootPath & "\" & appName
            If PathExists(pathToCheck) AndAlso Not String.IsNullOrEmpty(appName) Then
                analyzeResults.Add(pathToCheck, True, False, "")
                Return True
            End If

            ' Now see if AppName is present in AppData'
            ' This will work for things like WinZip'
            pathToCheck = rootPath & "\" & appPublisher & "\" & appName
            If PathExists(pathToCheck) AndAlso Not String.IsNullOrEmpty(appPublisher) AndAlso Not String.IsNullOrEmpty(appName) Then
                analyzeResults.Add(pathToCheck, True, False, "")
                Return True
            End If
            pathToCheck = rootPath & "\" & appPublisher & "\" & cleanAppName
            If PathExists(pathToCheck) AndAlso Not String.IsNullOrEmpty(appPublisher) AndAlso Not String.IsNullOrEmpty(cleanAppName) Then
                analyzeResults.Add(pathToCheck, True, False, "")
                Return True
            End If

            'if the AppPath check failed, try with the install location'
            If Not String.IsNullOrEmpty(installLocation) Then
                appDataSubSubDir = GetFolderName(installLocation, 2) & "\" & GetFolderName(installLocation, 1)
                pathToCheck = rootPath & "\" & appDataSubSubDir
                If PathExists(pathToCheck) AndAlso Not String.IsNullOrEmpty(appDataSubSubDir) Then
                    analyzeResults.Add(pathToCheck, True, False, "")
                    Return True
                End If

                appDataSubSubDir = GetFolderName(installLocation, 2)
                pathToCheck = rootPath & "\" & appDataSubSubDir
                ' When the level-2 folder exists and holds exactly one subfolder, the folder
                ' itself is taken; with several, FindAppFolders searches all its subfolders
                ' recursively for fuzzy matches of the app name and each hit is added.
                If PathExists(pathToCheck) Then
                    'if this contains a single folder, we assume it's the one we're looking for'
                    If Directory.GetDirectories(pathToCheck).Count() = 1 Then
                        analyzeResults.Add(pathToCheck, True, False, "")
                        Return True
                    End If
                    'if it contains multiple folders, try matching the appname'
                    Dim foundFolders As Integer = 0
                    For Each subDir As String In FindAppFolders({pathToCheck}, appName, appPublisher, True, False, cancellationToken)
                        If cancellationToken.IsCancellationRequested Then Return False
                        analyzeResults.Add(subDir, True, False, "")
                        foundFolders += 1
                    Next
                    If foundFolders > 0 Then Return True
                End If
            End If

            If Not String.IsNullOrEmpty(directoryName) Then
                pathToCheck = rootPath & "\" & directoryName
                ' appDataSubSubDir is still empty when no install location was given, so in that
                ' case this probe never adds anything.
                If PathExists(pathToCheck) AndAlso appDataSubSubDir <> "" Then
                    analyzeResults.Add(pathToCheck, True, False, "")
                    Return True
                End If
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Gathers the folders an app may leave behind into analyzeResults: Start Menu groups and
    ''' shortcuts first, then the install location unless it is a vendor-level folder other apps
    ''' still use, the Windows Installer cache folder named by the key, the install source,
    ''' ClickOnce data, Program Files folders named after the app, application-data and Documents
    ''' folders, and Common Files. Candidates are added only when they exist. Cancellation is
    ''' checked between the slower searches.
    ''' </summary>
    Public Sub SearchForFolders(app As SmartyApp, ignoreInstallLocation As Boolean, ByRef analyzeResults As SmartyResults, cancellationToken As Threading.CancellationToken)
        Try
            'first try shortcuts on desktop, etc'
            SearchForShortcuts(app, ignoreInstallLocation, analyzeResults, cancellationToken)

            ' Relies on the shortcut pass above: the first Start Menu group it added becomes a
            ' fallback name for the application-data search and drives the Common Files probes at
            ' the end.
            Dim startProgramsGroup As String = GetStartProgramsGroups(analyzeResults).FirstOrDefault

            Dim appName As String = app.Name
            Dim appKey As String = app.Key
            Dim appPublisher = app.Publisher
            Dim cleanAppName As String = GetCleanAppName(appName)

            Dim appInstallLocation As String = If(ignoreInstallLocation, String.Empty, app.InstallLocation)
            If Not String.IsNullOrEmpty(appInstallLocation) AndAlso appInstallLocation.Length > 4 Then
                ' A Program Files vendor folder that still contains another app's install location
                ' is not added as a whole folder, so that app's files are not swept up with this
                ' one.
                If Not IsVendorLevelFolder(app.Key, appInstallLocation) Then analyzeResults.Add(appInstallLocation, True, False, "")
            End If

            Dim pathToCheck = Library.SpecialFolders.Windows & "\Installer\" & appKey
            If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")

            ' The install source is added only if it exists and its first three characters, a
            ' drive root such as C:\, are listed in LogicalDrives.
            If Not String.IsNullOrEmpty(app.InstallSource) AndAlso PathExists(app.InstallSource) AndAlso LogicalDrives.Contains(app.InstallSource.Substring(0, 3)) Then
                analyzeResults.Add(app.InstallSource, True, False, "")
            End If

            If app.IsClickOnceApp Then
                ' ClickOnce data folders are matched by the app's ClickOnce token anywhere in
                ' their name, across the whole ClickOnce data tree.
                For Each d In GetDirectories(Library.SpecialFolders.ClickOnceAppData, SearchOption.AllDirectories, 0, $"*{app.ClickOnceToken}*", cancellationToken)
                    analyzeResults.Add(d, True, False, "")
                Next
            End If

            Dim appDataSearchSubDir As String = String.Empty
            Dim appFolderName = String.Empty
            Dim appSubFolder = String.Empty
            Dim appSubSubFolder = String.Empty
            If Not String.IsNullOrEmpty(appInstallLocation) Then
                Dim installPath As String = appInstallLocation
                appFolderName = GetFolderName(installPath, 1)
                appSubFolder = GetFolderName(installPath, 2)
                appSubSubFolder = appSubFolder & "\" & appFolderName
            End If

            ' appDataSearchSubDir starts as the install folder's level-1 name and is replaced by
            ' the Start Menu group, or failing that the clean name, when it and the clean name do
            ' not contain each other. With no install location, or one protected by the exclusion
            ' rules, it stays empty.
            If Not String.IsNullOrEmpty(appInstallLocation) AndAlso Not ExclusionRules.ExceptionChecker.FileItemIsException(appInstallLocation, True, False) Then
                'try akin to installlocation'
                appDataSearchSubDir = appFolderName
                If ContainsNoCase(cleanAppName, appDataSearchSubDir) = False And ContainsNoCase(appDataSearchSubDir, cleanAppName) = False Then
                    If Not String.IsNullOrEmpty(startProgramsGroup) Then appDataSearchSubDir = startProgramsGroup Else appDataSearchSubDir = cleanAppName
                End If
            End If

            ' Exact-mode search of both Program Files trees, recursively: any folder whose name
            ' starts with the app name and contains a space is added.
            For Each pathAppFiles In FindAppFolders({Library.SpecialFolders.ProgramFiles, Library.SpecialFolders.ProgramFiles86}, appName, appPublisher, True, True, cancellationToken)
                If cancellationToken.IsCancellationRequested Then Return
                analyzeResults.Add(pathAppFiles, True, False, "")
            Next

            pathToCheck = Library.SpecialFolders.ProgramFiles & "\" & appName
            If Not String.IsNullOrEmpty(appName) AndAlso PathExists(pathToCheck) Then
                analyzeResults.Add(pathToCheck, True, False, "")
            End If

            If Smarty64bit.Is64BitWindows() Then
                Dim appFiles86Folder = Library.SpecialFolders.ProgramFiles86 & "\" & appName
                If Not String.IsNullOrEmpty(appName) AndAlso PathExists(appFiles86Folder) Then analyzeResults.Add(appFiles86Folder, True, False, "")
            End If

            'show the appdata folders if found'
            'example: looking for Opera (webbrowser) so as to keep bookmarks, informations of the specific app'

            ' =- Check App Data directories -= '
            FindAppDataFolder(Library.SpecialFolders.ApplicationData, appDataSearchSubDir, appName, cleanAppName, appPublisher, appInstallLocation, analyzeResults, cancellationToken)

            'added after paint.net (Local Application Data)' 
            Dim localAppData = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)

            If Not String.IsNullOrEmpty(localAppData) Then FindAppDataFolder(localAppData, appDataSearchSubDir, appName, cleanAppName, appPublisher, appInstallLocation, analyzeResults, cancellationToken)
            FindAppDataFolder(Library.SpecialFolders.CommonApplicationData, appDataSearchSubDir, appName, cleanAppName, appPublisher, appInstallLocation, analyzeResults, cancellationToken)

            'look for AppName and CleanAppName folders'
            SearchForAppFolder({Library.SpecialFolders.ApplicationData, Library.SpecialFolders.CommonApplicationData}, cleanAppName, appName, appKey, analyzeResults, cancellationToken)

            pathToCheck = Library.SpecialFolders.ApplicationData & "\" & appName
            If PathExists(pathToCheck) And appName <> "" Then analyzeResults.Add(pathToCheck, True, False, "")
            pathToCheck = Library.SpecialFolders.ApplicationData & "\" & appPublisher & "\" & appName & "\"
            If PathExists(pathToCheck) And appPublisher <> "" And appName <> "" Then analyzeResults.Add(pathToCheck, True, False, "")

            'other folders specific to the App'
            If appInstallLocation <> String.Empty Then 'Check install folder
                pathToCheck = Library.SpecialFolders.ApplicationData & "\" & appSubSubFolder
                If PathExists(pathToCheck) And appSubSubFolder <> "" Then analyzeResults.Add(pathToCheck, True, False, "")
                pathToCheck = Library.SpecialFolders.ApplicationData & "\" & appFolderName
                If PathExists(pathToCheck) And appFolderName <> "" Then analyzeResults.Add(pathToCheck, True, False, "")
                pathToCheck = Library.SpecialFolders.ApplicationData & "\" & appSubFolder
                If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
            End If
            'check Documents folder'
            If appInstallLocation <> String.Empty Then
                pathToCheck = Library.SpecialFolders.Documents & "\" & appSubSubFolder
                If PathExists(pathToCheck) And appSubSubFolder <> "" Then analyzeResults.Add(pathToCheck, True, False, "")
                pathToCheck = Library.SpecialFolders.Documents & "\" & appFolderName
                If PathExists(pathToCheck) And appFolderName <> "" Then analyzeResults.Add(pathToCheck, True, False, "")
                pathToCheck = Library.SpecialFolders.Documents & "\" & appSubFolder
                If PathExists(pathToCheck) Then analyzeResults.Add(pathToCheck, True, False, "")
            End If

            ' The program's own folder listing is read once and kept in the module field for later
            ' calls.
            If AppDirectoryFiles.Count = 0 Then AppDirectoryFiles = GetFiles(SmartySettings.AppDirectory)

            pathToCheck = Library.SpecialFolders.Documents & "\" & appName
            If PathExists(pathToCheck) And appName <> "" Then analyzeResults.Add(pathToCheck, True, False, "")
            pathToCheck = Library.SpecialFolders.Documents & "\" & appPublisher & "\" & appName & "\"
            If PathExists(pathToCheck) And appPublisher <> "" And appName <> "" Then analyzeResults.Add(pathToCheck, True, False, "")

            ' The Common Files probes use the Start Menu group name; only if neither the native
            ' nor the x86 Common Files has that folder does the slower scan for folders named
            ' after the app, clean name or key run.
            If Not String.IsNullOrEmpty(startProgramsGroup) Then
                Dim foundFolder = False
                pathToCheck = Library.SpecialFolders.ProgramFiles & "\Common Files\" & startProgramsGroup
                If PathExists(pathToCheck) Then
                    analyzeResults.Add(pathToCheck, True, False, "")
                    foundFolder = True
                End If
                If Smarty64bit.Is64BitWindows() Then
                    pathToCheck = Library.SpecialFolders.ProgramFiles86 & "\Common Files\" & startProgramsGroup
                    If PathExists(pathToCheck) Then
                        analyzeResults.Add(pathToCheck, True, False, "")
                        foundFolder = True
                    End If
                End If

                If cancellationToken.IsCancellationRequested Then Return
                If foundFolder = False Then SearchForAppFolder({Library.SpecialFolders.ProgramFiles86 & "\Common Files\", Library.SpecialFolders.ProgramFiles & "\Common Files\"}, cleanAppName, appName, appKey, analyzeResults, cancellationToken)
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' Only other exceptions are logged; a ThreadAbortException is caught by the previous
            ' clause and ends the search without logging.
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Scans each existing root, in parallel, for folders whose own name equals the clean app name,
    ''' the app name or the registry key, ignoring case. Hits are gathered in a concurrent
    ''' dictionary first, so each folder is added once and analyzeResults is only touched after both
    ''' parallel loops finish.
    ''' </summary>
    Private Sub SearchForAppFolder(directories As IEnumerable(Of String), cleanAppName As String, appName As String, appKey As String, analyzeResults As SmartyResults, cancellationToken As Threading.CancellationToken)
        Try
            Dim childStates As New ConcurrentDictionary(Of String, Byte)
            Parallel.ForEach(Of String)(directories.Where(Function(d) PathExists(d)), Sub(dir, state)
                                                                                          If cancellationToken.IsCancellationRequested Then
                                                                                              state.[Stop]()
                                                                                              Return
                                                                                          End If

                                                                                          Dim lst As List(Of String) = GetDirectories(dir, SearchOption.AllDirectories, 2, Nothing, cancellationToken)
                                                                                          Parallel.ForEach(lst, Sub(directory, childState)
                                                                                                                    If cancellationToken.IsCancellationRequested Then
                                                                                                                        childState.[Stop]()
                                                                                                                        Return
                                                                                                                    End If
                                                                                                                    Dim folderName As String = Path.GetFileName(directory)
                                                                                                                    If folderName.Equals(cleanAppName, StringComparison.InvariantCultureIgnoreCase) Then
                                                                                                                        childStates.TryAdd(directory, Nothing)
                                                                                                                    ElseIf folderName.Equals(appName, StringComparison.InvariantCultureIgnoreCase) Then
                                                                                                                        childStates.TryAdd(directory, Nothing)
                                                                                                                    ElseIf folderName.Equals(appKey, StringComparison.InvariantCultureIgnoreCase) Then
                                                                                                                        childStates.TryAdd(directory, Nothing)
                                                                                                                    End If
                                                                                                                End Sub)
                                                                                      End Sub)
            childStates.Keys.ToList.ForEach(Sub(a) analyzeResults.Add(a, True, False, ""))
            'cleanup'
            childStates.Clear()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the single repository app with exactly this key, compared case-sensitively. No match
    ''' gives Nothing, and so does more than one, because SingleOrDefault throws and the catch logs
    ''' it.
    ''' </summary>
    Public Function GetSmartyAppByKey(appKey As String) As SmartyApp
        Try
            Return ApplicationsRepository.AllApps.SingleOrDefault(Function(a) a.Key = appKey)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds registry keys and Run values commonly left by an app, each only if it exists: its own
    ''' uninstall key, SOFTWARE\name, SOFTWARE with the name GetLastFolderName returns for the
    ''' install location, the ARP cache and Installer product entries named by the key, Run values
    ''' named after the app in the machine hive and the current user's hive, and
    ''' SOFTWARE\publisher\name.
    ''' </summary>
    Public Sub CheckSimpleRegistryLocations(app As SmartyApp, ByRef analyzeResults As SmartyResults)
        Try
            Dim regShortName As String = app.Key
            Dim pathToCheck As String
            If KeyExists(app.Hkey, app.UninstallKeyPath) Then
                If ExclusionRules.ExceptionChecker.RegItemIsException(app.Hkey, app.UninstallKeyPath, True, False) = False Then
                    analyzeResults.Add(app.Hkey, app.UninstallKeyPath, "", "", True, False)
                End If
            End If
            If app.Name <> String.Empty Then
                pathToCheck = "SOFTWARE\" & app.Name
                If KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, pathToCheck) AndAlso ExclusionRules.ExceptionChecker.RegItemIsException(RegistryClasses.HKEY_LOCAL_MACHINE, pathToCheck, True, False) = False Then analyzeResults.Add(RegistryClasses.HKEY_LOCAL_MACHINE, pathToCheck, "", "", True, False)
            End If
            Dim publisherFolder = GetLastFolderName(app.InstallLocation)
            If publisherFolder <> String.Empty Then
                pathToCheck = "SOFTWARE\" & publisherFolder
                If KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, pathToCheck) Then
                    analyzeResults.Add(RegistryClasses.HKEY_LOCAL_MACHINE, pathToCheck, "", "", True, False)
                End If
            End If

            If regShortName <> String.Empty Then
                pathToCheck = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Management\ARPCache\" & regShortName
                If KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, pathToCheck) Then
                    analyzeResults.Add(RegistryClasses.HKEY_LOCAL_MACHINE, pathToCheck, "", "", True, False)
                End If
            End If

            If regShortName <> String.Empty Then
                pathToCheck = "SOFTWARE\Classes\Installer\Products\" & app.Key
                If KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, pathToCheck) Then
                    analyzeResults.Add(RegistryClasses.HKEY_LOCAL_MACHINE, pathToCheck, "", "", True, False)
                End If
            End If

            If app.Name <> String.Empty Then
                'registry items in the Run key? such as Runonce to start the uninstall'
                If KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Run") Then
                    Dim valuesInRun As List(Of String) = EnumRegValues(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
                    ' Value names are compared without case; the data is then read under the app's
                    ' name and stored with the value, so the single Run entry, not the whole Run
                    ' key, becomes the result.
                    If valuesInRun IsNot Nothing AndAlso valuesInRun.Any(Function(v) String.Equals(v, app.Name, StringComparison.OrdinalIgnoreCase)) Then
                        Dim valueInRun As String = GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Run", app.Name, "", False).ToString
                        analyzeResults.Add(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Run", app.Name, valueInRun, False, False)
                    End If
                End If

                'registry items in the Run key? such as Runonce to start the uninstall'
                Dim currentUserSid As String = String.Empty
                ' HKEY_USERS\<SID> is the current user's own hive, so this reaches the user's Run
                ' key by SID; if the identity or its SID cannot be read, the per-user check is
                ' skipped.
                Try
                    Dim userIdentity As WindowsIdentity = WindowsIdentity.GetCurrent()
                    If userIdentity IsNot Nothing AndAlso userIdentity.[User] IsNot Nothing Then
                        currentUserSid = userIdentity.[User].Value
                    End If
                Catch
                    'ignore'
                End Try

                If Not String.IsNullOrEmpty(currentUserSid) Then
                    Dim userRunKey As String = currentUserSid & "\SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
                    If KeyExists(RegistryClasses.HKEY_USERS, userRunKey) Then
                        Dim valuesInUserRun As List(Of String) = EnumRegValues(RegistryClasses.HKEY_USERS, userRunKey)
                        If valuesInUserRun IsNot Nothing AndAlso valuesInUserRun.Any(Function(v) String.Equals(v, app.Name, StringComparison.OrdinalIgnoreCase)) Then
                            Dim valueInRun As String = GetRegValue(RegistryClasses.HKEY_USERS, userRunKey, app.Name, "", False).ToString
                            analyzeResults.Add(RegistryClasses.HKEY_USERS, userRunKey, app.Name, valueInRun, False, False)
                        End If
                    End If
                End If
            End If

            ' Skipped when the publisher is empty or equals SmartyLang.NaMessage.
            If app.Publisher <> String.Empty And app.Publisher <> SmartyLang.NaMessage Then
                pathToCheck = "SOFTWARE\" & app.Publisher & "\" & app.Name
                If KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, pathToCheck) Then
                    analyzeResults.Add(RegistryClasses.HKEY_LOCAL_MACHINE, pathToCheck, "", "", True, False)
                End If
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' On 64-bit Windows a repository app answers from its own Is64Bit flag; an unknown key is
    ''' 64-bit only if it sits under the native Uninstall key. Every other case, including 32-bit
    ''' Windows, an error or a key found nowhere, gives False. appKey is ByRef but never assigned.
    ''' </summary>
    Public Function Is64BitApp(ByRef appKey As String) As Boolean
        Try
            If Smarty64bit.Is64BitWindows() Then
                Dim app As SmartyApp = GetSmartyAppByKey(appKey)
                If app Is Nothing Then
                    If KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & appKey) Then
                        Return True
                    ElseIf KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall\" & appKey) Then
                        Return False
                    End If
                    Return False
                Else
                    Return app.Is64Bit
                End If
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Checks the native machine Uninstall key and, on 64-bit Windows, the WOW6432Node one; only
    ''' the machine hive is consulted, so entries that exist only per user report False.
    ''' </summary>
    Public Function AppInRegistry(appKey As String) As Boolean
        Try
            Dim isInRegistry As Boolean = KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & appKey)
            If isInRegistry = False AndAlso Smarty64bit.Is64BitWindows() Then
                isInRegistry = KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall\" & appKey)
            End If
            Return isInRegistry
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Clears the NotCompleted settings section that CountIncompleteUninstalls counts.
    ''' </summary>
    Public Sub RemoveAllNotCompleted()
        Try
            SmartySettings.RemoveSetting("NotCompleted")
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Counts the keys stored in the NotCompleted settings section; an absent section or an error
    ''' gives 0. GetAllKeys is read twice, and the count comes from the second read.
    ''' </summary>
    Public Function CountIncompleteUninstalls() As Integer
        Try
            If SmartySettings.GetAllKeys("NotCompleted") IsNot Nothing Then
                Return SmartySettings.GetAllKeys("NotCompleted").Count
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return 0
    End Function

    Public Function FindInstallLocationInStartMenuFiles(appName As String, cleanDisplayName As String) As String
        Dim path = String.Empty
        For Each shortcut In StartMenuShortcuts
            Dim targetPath As String = String.Empty
            Dim fileName = GetFileName(shortcut, True)

            If fileName.Equals(appName, StringComparison.InvariantCultureIgnoreCase) OrElse fileName.Equals(cleanDisplayName, StringComparison.InvariantCultureIgnoreCase) Then
                Dim location2 = GetTargetPath(shortcut, targetPath)
                If Not targetPath.Contains("http://") Then
                    path = GetPathFromFile(location2, 0)
                    Exit For
                End If
            End If
        Next
        Return path
    End Function

    ''' <summary>
    ''' Loads 32- and 16-pixel icons, scaled for the current DPI, from an icon reference,
    ''' normalising pathToIcon in place so the caller keeps the resolved path: environment variables
    ''' expanded, a ,index suffix split off into iconIndex, forward slashes after a drive turned
    ''' into backslashes, bare file names resolved against the system folder, quotes removed. Any
    ''' failure, including an exception, returns False.
    ''' </summary>
    Public Function GetIcons(ByRef pathToIcon As String, ByRef bigBitmap As Image, ByRef smallBitmap As Image, ByRef iconIndex As Integer) As Boolean
        Try
            If String.IsNullOrEmpty(pathToIcon) Then Return False
            If pathToIcon.Contains("%") Then pathToIcon = Environment.ExpandEnvironmentVariables(pathToIcon)
            If pathToIcon.Contains(",") Then
                'the path to a icon looks like, example: "C:\file.dll, 0"'
                'file.dll being the file, 0 the resource id'
                Dim iconResource As String() = pathToIcon.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                ' Exactly one comma is allowed: C:\App\app.dll,2 gives path C:\App\app.dll and
                ' index 2, while a reference with two commas, or one that splits into a single
                ' part such as C:\App\app.dll, returns False.
                If iconResource.Length > 2 OrElse iconResource.Length < 2 Then Return False
                pathToIcon = iconResource(0).Replace("""", "")
                iconIndex = ToInt(iconResource(1))
            End If
            If pathToIcon.Contains(":/") Then pathToIcon = pathToIcon.Replace("/", "\")
            ' A path without :\, such as a bare dll name, is accepted only if that file exists in
            ' the Windows system folder; otherwise the method returns False.
            If Not pathToIcon.Contains(":\") Then
                If PathExists(Library.SpecialFolders.WindowsSystem & "\" & pathToIcon) Then
                    pathToIcon = Library.SpecialFolders.WindowsSystem & "\" & pathToIcon
                Else
                    Return False
                End If
            End If
            If pathToIcon.Contains("""") Then pathToIcon = pathToIcon.Replace("""", "")
            ' Paths ending in ico are read as icon files and both sizes are resized from the
            ' associated icon's bitmap; anything else, such as an exe or dll, goes through
            ' ExtractIcons at iconIndex.
            If pathToIcon.EndsWith("ico", StringComparison.InvariantCultureIgnoreCase) AndAlso PathExists(pathToIcon) Then
                'load a app icon from a .ICO file'
                Using appIcon = Icon.ExtractAssociatedIcon(pathToIcon)
                    Using bigSource = appIcon.ToBitmap
                        bigBitmap = ImageTools.ResizeImage(bigSource, New Size(DisplayHelpers.DpiScaler.ScaleIntToCurrentDpi(32), DisplayHelpers.DpiScaler.ScaleIntToCurrentDpi(32)))
                    End Using
                    Using smallSource = appIcon.ToBitmap
                        smallBitmap = ImageTools.ResizeImage(smallSource, New Size(DisplayHelpers.DpiScaler.ScaleIntToCurrentDpi(16), DisplayHelpers.DpiScaler.ScaleIntToCurrentDpi(16)))
                    End Using
                End Using
            Else
                'load icon from file (exe, dll)'
                Dim icons = ExtractIcons(pathToIcon, iconIndex)
                If icons Is Nothing Then Return False
                bigBitmap = icons.BigIcon.ToBitmap
                smallBitmap = icons.SmallIcon.ToBitmap
            End If
            Return True
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Sets appVersion to the file's product version when one is recorded; missing files, paths
    ''' shorter than four characters and empty versions leave it unchanged, and errors are logged.
    ''' </summary>
    Private Sub GetAppProductNameAndDates(pathToProgramFile As String, ByRef appVersion As String)
        Try
            If pathToProgramFile.Length < 4 OrElse Not PathExists(pathToProgramFile) Then Return
            Dim versionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(pathToProgramFile)
            If versionInfo.ProductVersion <> String.Empty Then appVersion = versionInfo.ProductVersion
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the caches GetAppData and FindAppInstallLocation rely on: Program Files subfolders
    ''' (x86 first, then native) and the Start Menu shortcut list are rebuilt on every call, while
    ''' App Paths key names are loaded only when that list is empty. It must run before GetAppData
    ''' for those fallbacks to find anything.
    ''' </summary>
    Public Sub ClearProgramFilesCachedDirList()
        Try
            ProgramFilesFolders.Clear()
            ProgramFilesFolders.AddRange(GetDirectories(Library.SpecialFolders.ProgramFiles86, SearchOption.AllDirectories, 1, Nothing, Nothing))
            ProgramFilesFolders.AddRange(GetDirectories(Library.SpecialFolders.ProgramFiles, SearchOption.AllDirectories, 1, Nothing, Nothing))
            StartMenuShortcuts.Clear()
            StartMenuShortcuts.AddRange(GetFiles(Library.SpecialFolders.CommonStartMenuPrograms, "*.lnk", SearchOption.AllDirectories))
            StartMenuShortcuts.AddRange(GetFiles(Library.SpecialFolders.StartMenuPrograms, "*.lnk", SearchOption.AllDirectories))
            If RegistryApplicationPath Is Nothing OrElse RegistryApplicationPath.Any = False Then
                ' The list from EnumRegKeys becomes the cache itself and the user hive's names are
                ' appended to it; a name present in both hives appears twice.
                RegistryApplicationPath = EnumRegKeys(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths")
                RegistryApplicationPath.AddRange(EnumRegKeys(RegistryClasses.HKEY_CURRENT_USER, "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths"))
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a SmartyApp from one Uninstall subkey, a SystemHiddenSmartyApp for a system component.
    ''' It gives Nothing for excluded product codes, for system components unless
    ''' scanSystemComponents is set, for entries without a DisplayName, and on any error.
    ''' </summary>
    Public Function GetAppData(rootHkey As RegistryClasses, uninstallKey As String, appKey As String, Optional isFullRefresh As Boolean = False, Optional scanSystemComponents As Boolean = False) As SmartyApp
        Try
            If ExcludedProductGuids.Any(Function(item) appKey.StartsWith(item, StringComparison.InvariantCultureIgnoreCase)) Then Return Nothing
            Dim bValidIcon As Boolean = False
            Dim appIconPath = String.Empty
            Dim appIconBig As Image = Nothing
            Dim appIconSmall As Image = Nothing
            Dim appIconIndex As Integer = 0
            Dim appRegPath As String = uninstallKey & "\" & appKey
            Dim pathToIcon2 As String
            ' SystemComponent is compared as the text 1, the value an uninstall entry uses to hide
            ' itself from the installed-programs list.
            Dim isSystemComponent As Boolean = (GetRegValue(rootHkey, appRegPath, "SystemComponent", "", False).ToString = "1")

            Dim appName2 As String = GetRegValue(rootHkey, appRegPath, "DisplayName", "", False).ToString.Trim(""""c)

            If isSystemComponent AndAlso Not scanSystemComponents Then Return Nothing

            Dim cleanName As String
            If appName2 IsNot Nothing AndAlso appName2.Length > 0 Then
                cleanName = GetCleanAppName(appName2)
            ElseIf appIconPath <> String.Empty Then
                appName2 = appKey
                cleanName = appKey
            Else
                Return Nothing
            End If
            Dim uninstallerPath As String = GetRegValue(rootHkey, appRegPath, "UninstallString", "", False).ToString
            Dim appPublisher As String = GetRegValue(rootHkey, appRegPath, "Publisher", "", False).ToString
            Dim appLocation As String = GetRegValue(rootHkey, appRegPath, "InstallLocation", "", False).ToString.Trim(""""c)
            ' The stored InstallLocation is expanded and, if it is not a directory, validated and
            ' reduced with GetPath. When the folder has more than one subfolder and one is named
            ' after the display name or clean name, that subfolder is used: C:\Tools holding
            ' C:\Tools\Foo Bar becomes C:\Tools\Foo Bar for display name Foo Bar.
            If Not String.IsNullOrEmpty(appLocation) Then
                If appLocation.Contains("%") Then appLocation = Environment.ExpandEnvironmentVariables(appLocation)

                If Not IsDirectory(appLocation) Then
                    appLocation = GetPath(CheckIfInstallPathIsValid(appLocation), False)
                End If
                If PathExists(appLocation) Then
                    Dim pathSubDirs As List(Of String) = GetDirectories(appLocation, SearchOption.TopDirectoryOnly, 0, Nothing, Nothing)
                    If pathSubDirs.Count > 1 Then
                        Dim strPathTest As String = appLocation & "\" & appName2
                        If PathExists(strPathTest) Then
                            appLocation = strPathTest
                        ElseIf PathExists(appLocation & "\" & cleanName) Then
                            appLocation = appLocation & "\" & cleanName
                        End If
                        pathSubDirs.Clear()
                    End If
                End If
            End If
            Dim pathToIcon As String = GetRegValue(rootHkey, appRegPath, "DisplayIcon", "", False).ToString
            Dim appReadme As String = GetRegValue(rootHkey, appRegPath, "ReadMe", "", False).ToString
            Dim isMsi As Boolean = ContainsNoCase(uninstallerPath, "msiexec")
            ' An uninstall command containing both msedge and app-id sets isClickOnce here; such
            ' apps skip the Program Files guesses, the FindAppInstallLocation fallback and taking
            ' the location from the icon.
            Dim isClickOnce As Boolean = (ContainsNoCase(uninstallerPath, "msedge") AndAlso ContainsNoCase(uninstallerPath, "app-id"))
            If Not isClickOnce Then
                ' For other apps, a ClickOnce token combined with an unknown location supplies the
                ' ClickOnce install folder, and a DisplayIcon without a drive path is discarded.
                Dim clickOnceToken As String = ClickOnce.ClickOnceHelper.GetClickOnceToken(rootHkey, appRegPath)
                If Not String.IsNullOrEmpty(clickOnceToken) And String.IsNullOrEmpty(appLocation) Then
                    If Not pathToIcon.Contains(":\") Then pathToIcon = String.Empty
                    appLocation = ClickOnce.ClickOnceHelper.GetInstallLocation(clickOnceToken)
                End If
                ' Program Files guesses: the display name first, x86 root before native, then the
                ' clean name the same way, then the cached subfolder list for one ending with the
                ' display name or, failing that, the clean name.
                If String.IsNullOrEmpty(appLocation) Then
                    If Not String.IsNullOrEmpty(appName2) Then
                        Dim testPath As String = Library.SpecialFolders.ProgramFiles86 & "\" & appName2
                        If PathExists(testPath) Then
                            appLocation = testPath
                        Else
                            testPath = Library.SpecialFolders.ProgramFiles & "\" & appName2
                            If PathExists(testPath) Then appLocation = testPath
                        End If
                    End If

                    If String.IsNullOrEmpty(appLocation) AndAlso Not String.IsNullOrEmpty(cleanName) Then
                        Dim strTesPath = Library.SpecialFolders.ProgramFiles86 & "\" & cleanName
                        If PathExists(strTesPath) Then
                            appLocation = strTesPath
                        Else
                            strTesPath = Library.SpecialFolders.ProgramFiles & "\" & cleanName
                            If PathExists(strTesPath) Then appLocation = strTesPath
                        End If
                    End If
                    'last chance in program files folder(s)'
                    If String.IsNullOrEmpty(appLocation) Then
                        Dim path = ProgramFilesFolders.FirstOrDefault(Function(f) f.EndsWith(appName2, StringComparison.InvariantCultureIgnoreCase))
                        If Not String.IsNullOrEmpty(path) AndAlso Not String.IsNullOrEmpty(appName2) Then
                            appLocation = path
                        ElseIf Not String.IsNullOrEmpty(cleanName) Then
                            path = ProgramFilesFolders.FirstOrDefault(Function(f) f.EndsWith(cleanName, StringComparison.InvariantCultureIgnoreCase))
                            If Not String.IsNullOrEmpty(path) Then appLocation = path
                        End If
                    End If
                End If
            End If

            'if the displayicon value is null, trying to load it from saved changes'
            If String.IsNullOrEmpty(pathToIcon) Then pathToIcon = SmartySettings.GetSetting("InstalledIcons", appKey)

            ' MSI apps fall back to the ProductIcon recorded under their packed product code.
            If isMsi AndAlso String.IsNullOrEmpty(pathToIcon) Then pathToIcon = GetMsiIcon(appKey, uninstallerPath)

            If pathToIcon <> String.Empty Then
                'iconNumber represent the index in the specified file'
                bValidIcon = GetIcons(pathToIcon, appIconBig, appIconSmall, appIconIndex)
                ' An icon path that fails to load is cleared, so FindAppInstallLocation then
                ' receives an empty icon path.
                If bValidIcon = False Then pathToIcon = String.Empty
            End If

            ' The 32-bit flag is true exactly when the entry came from the WOW6432Node Uninstall
            ' key; pathToIcon is passed both as the DisplayIcon and as the possible icon file.
            If Not isClickOnce AndAlso String.IsNullOrEmpty(CheckIfInstallPathIsValid(appLocation)) Then appLocation = FindAppInstallLocation(rootHkey, appKey, appName2, uninstallerPath, appPublisher, cleanName, pathToIcon, pathToIcon, appReadme, uninstallKey = "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall")

            ' Icon fallbacks in order, stopping at the first that loads: an exe built from the
            ' install location and the clean name without spaces, SearchForAppIcon in the install
            ' location, the Windows Installer cache folder for MSI apps, the per-user Installer
            ' folder under ApplicationData, and the install location once more.
            If bValidIcon = False Then
                If PathExists(appLocation) Then
                    pathToIcon2 = appLocation & cleanName.Replace(" ", "") & ".exe"
                    If PathExists(pathToIcon2) Then
                        bValidIcon = GetIcons(pathToIcon2, appIconBig, appIconSmall, appIconIndex)
                        If bValidIcon Then pathToIcon = pathToIcon2
                    Else
                        pathToIcon2 = SearchForAppIcon(cleanName, appLocation, False)
                        bValidIcon = GetIcons(pathToIcon2, appIconBig, appIconSmall, appIconIndex)
                        If bValidIcon Then pathToIcon = pathToIcon2
                    End If
                End If
                If bValidIcon = False Then
                    Dim pathToIcon1 = Library.SpecialFolders.WindowsInstaller & "\" & appKey
                    If isMsi AndAlso PathExists(pathToIcon1) Then
                        pathToIcon2 = SearchForAppIcon(cleanName, pathToIcon1, False)
                        bValidIcon = GetIcons(pathToIcon2, appIconBig, appIconSmall, appIconIndex)
                        If bValidIcon Then pathToIcon = pathToIcon2
                    End If
                End If
                If bValidIcon = False Then
                    Dim pathToIcon1 = Library.SpecialFolders.ApplicationData & "\Microsoft\Installer\" & appKey
                    If PathExists(pathToIcon1) Then
                        pathToIcon2 = SearchForAppIcon(cleanName, pathToIcon1, False)
                        bValidIcon = GetIcons(pathToIcon2, appIconBig, appIconSmall, appIconIndex)
                        If bValidIcon Then pathToIcon = pathToIcon2
                    End If
                End If
                If bValidIcon = False AndAlso PathExists(appLocation) Then
                    pathToIcon2 = SearchForAppIcon(cleanName, appLocation, False)
                    bValidIcon = GetIcons(pathToIcon2, appIconBig, appIconSmall, appIconIndex)
                    If bValidIcon Then pathToIcon = pathToIcon2
                End If
            End If
            If Not isClickOnce Then
                ' When an icon loaded but no location is known, the icon's folder becomes the
                ' location, unless it lies under Windows\Installer or is protected by the
                ' exclusion rules.
                If bValidIcon AndAlso String.IsNullOrEmpty(appLocation) = True Then
                    If Not ContainsNoCase(pathToIcon, "Windows\Installer") AndAlso Not ExclusionRules.ExceptionChecker.FileItemIsException(GetPath(pathToIcon, False), True, False) Then appLocation = GetPath(pathToIcon, False)
                End If
            End If

            ' System components are built as SystemHiddenSmartyApp with the same arguments. IsNew
            ' is True unless isFullRefresh is set; the icon images stay unset when no icon loaded,
            ' while PathToIcon is always assigned, possibly empty.
            Dim appClass As SmartyApp = If(isSystemComponent, New SystemHiddenSmartyApp(rootHkey, uninstallKey, appKey, appName2, appLocation), New SmartyApp(rootHkey, uninstallKey, appKey, appName2, appLocation))
            With appClass
                .Publisher = appPublisher
                .UninstallCommand = uninstallerPath
                If bValidIcon Then
                    .Icon32 = appIconBig
                    .Icon16 = appIconSmall
                    .IconIndex = appIconIndex
                End If
                .PathToIcon = pathToIcon
                .IsNew = Not isFullRefresh
            End With
            Return appClass
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 38 is the length of a braced GUID. A key of another length is replaced by the text from the
    ''' first brace of the uninstall command, which must itself be exactly 38 characters, so a
    ''' command like MsiExec.exe /X{...} works only when the GUID ends it. The packed code then
    ''' names the HKEY_CLASSES_ROOT Installer\Products key whose ProductIcon is returned; a command
    ''' without a brace, or any error, gives an empty string.
    ''' </summary>
    Private Function GetMsiIcon(appKey As String, uninstallCommand As String) As String
        Try
            Dim compressedKey = String.Empty
            If appKey.Length <> 38 Then
                compressedKey = uninstallCommand.Substring(uninstallCommand.IndexOf("{"))
                If compressedKey.Length <> 38 Then Return String.Empty
            Else
                compressedKey = appKey
            End If
            Return GetRegValue(RegistryClasses.HKEY_CLASSES_ROOT, $"Installer\Products\{CompressGuid(compressedKey)}", "ProductIcon", "", False).ToString
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' check if the app is flagged as updated version of a previous one
    ''' </summary>
    ''' <param name="app">The updated SmartyApp object</param>
    ''' <returns>True if it's flagged as an update</returns>
    Public Function SetAppUpdated(app As SmartyApp) As Boolean
        ' Compares the live DisplayVersion with the stored version; when the registry has no
        ' DisplayVersion, a changed DisplayName counts instead. On a change the app is marked
        ' updated and due for refresh, its old version moves to PreviousVersion, and Version and
        ' Name take the registry values, so in the name-only case Version becomes empty. Nothing
        ' changes when no difference is found.
        If app Is Nothing Then Return False
        Dim displayVersion As String = GetRegValue(app.Hkey, app.UninstallKeyPath, "DisplayVersion", "", False).ToString
        Dim isUpdated As Boolean = Not String.IsNullOrEmpty(displayVersion) AndAlso Not String.IsNullOrEmpty(app.Version) AndAlso Not displayVersion.Equals(app.Version, StringComparison.InvariantCultureIgnoreCase)

        If String.IsNullOrEmpty(displayVersion) Then
            Dim displayName As String = GetRegValue(app.Hkey, app.UninstallKeyPath, "DisplayName", "", False).ToString
            isUpdated = Not String.IsNullOrEmpty(displayName) AndAlso Not String.IsNullOrEmpty(app.Name) AndAlso Not displayName.Equals(app.Name, StringComparison.InvariantCultureIgnoreCase)
        End If

        If Not isUpdated Then Return False
        Dim displayName1 = GetRegValue(app.Hkey, app.UninstallKeyPath, "DisplayName", "", False).ToString
        app.IsUpdated = True
        app.NeedsRefresh = True
        app.PreviousVersion = app.Version
        app.Version = displayVersion
        If Not String.IsNullOrEmpty(displayName1) Then app.Name = displayName1
        Return True
    End Function

    ''' <summary>
    ''' Marks app as an update of previousVersion and copies that app's version into
    ''' PreviousVersion; unlike the other overload it sets neither NeedsRefresh nor Version nor
    ''' Name. Either argument being Nothing returns False.
    ''' </summary>
    Public Function SetAppUpdated(ByVal app As SmartyApp, previousVersion As SmartyApp) As Boolean
        If app Is Nothing Then
            Return False
        ElseIf previousVersion Is Nothing Then
            Return False
        End If
        app.IsUpdated = True
        app.PreviousVersion = previousVersion.Version
        Return True
    End Function

    ''' <summary>
    ''' Yields three groups in fixed order: machine Uninstall, current-user Uninstall, machine
    ''' WOW6432Node Uninstall, each carrying its root and key path so GetAppData can read the
    ''' subkeys. On 32-bit Windows the last group is empty. As an iterator it does no registry work
    ''' until first enumerated. With onlyNewAppKeys, names in keysToIgnore are removed; Except also
    ''' drops repeated names and compares with the default case-sensitive string comparer.
    ''' </summary>
    Public Iterator Function GetAppKeysFromRegistry(onlyNewAppKeys As Boolean, keysToIgnore As IList(Of String)) As IEnumerable(Of AppRegistryKeys)
        Dim localMachineKeys As IEnumerable(Of String) = EnumRegKeys(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall")

        Dim currentUserKeys As IEnumerable(Of String) = EnumRegKeys(RegistryClasses.HKEY_CURRENT_USER, "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall")

        Dim localMacheWin64Keys As IEnumerable(Of String) = New List(Of String)()

        If Smarty64bit.Is64BitWindows Then localMacheWin64Keys = EnumRegKeys(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall")

        If onlyNewAppKeys Then
            localMachineKeys = localMachineKeys.Except(keysToIgnore)
            currentUserKeys = currentUserKeys.Except(keysToIgnore)
            localMacheWin64Keys = localMacheWin64Keys.Except(keysToIgnore)
        End If

        Yield New AppRegistryKeys(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall", localMachineKeys)

        Yield New AppRegistryKeys(RegistryClasses.HKEY_CURRENT_USER, "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall", currentUserKeys)

        Yield New AppRegistryKeys(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall", localMacheWin64Keys)
    End Function
End Module
End Namespace
