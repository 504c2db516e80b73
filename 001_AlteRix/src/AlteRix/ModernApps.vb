' Finds the packaged apps installed for the current user and turns each into a SmartyApp. GetApps
' lists the package keys under the HKCU AppModel repository, locates each package folder and
' passes it to ParseManifest, which reads AppxManifest.xml. ParseManifest builds one SmartyApp per
' Application node. It resolves ms-resource names through resources.pri with SHLoadIndirectString,
' collects startup tasks, and loads an icon from the path chosen by GetLogoFilePath. The first
' Application becomes the returned parent and later ones become its sub-apps. A failing package is
' logged and skipped, so the rest of the enumeration still runs.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Win32
Imports AlteRix.Library

Namespace AlteRix
    Public Class ModernApps
#Region "Variables"
        ''' <summary>
        ''' Shared default images are assigned by reference to every app whose logo can't be loaded,
        ''' so all those apps hold the same Image instances.
        ''' </summary>
        Private Shared ReadOnly _defaultIcon32 As Image = DisplayHelpers.DpiScaler.GetImage("win_store", UI.UiImageSize.Regular_32)
        Private Shared ReadOnly _defaultIcon16 As Image = DisplayHelpers.DpiScaler.GetImage("win_store", UI.UiImageSize.Small_24)
        ''' <summary>
        ''' A package folder whose path contains any of these substrings, matched with
        ''' ContainsNoCase, is skipped by GetApps before its manifest is read.
        ''' </summary>
        Private Shared ReadOnly PathsToIgnore As List(Of String) = New List(Of String) From {"SystemApps", "Windows\vpnplugins", "ImmersiveControlPanel"}
        ''' <summary>
        ''' Separator used to split a package key into segments when ParseManifest builds its
        ''' first-and-last-segment fallback resource key.
        ''' </summary>
        Private Shared ReadOnly SplitChar() As String = {"_"}
#End Region

#Region "Win32 API Functions"

        ''' <summary>
        ''' Returns an HRESULT that is zero on success; ExtractStringFromPriFile treats any nonzero
        ''' result as failure.
        ''' </summary>
        <Runtime.InteropServices.DllImport("shlwapi.dll", EntryPoint:="SHLoadIndirectString", BestFitMapping:=False, CharSet:=Runtime.InteropServices.CharSet.Unicode, ExactSpelling:=True, ThrowOnUnmappableChar:=True)>
        Private Shared Function SHLoadIndirectString(pszSource As String, pszOutBuf As Text.StringBuilder, cchOutBuf As Integer, ppvReserved As IntPtr) As Integer
        End Function

#End Region

#Region "Public Shared Functions"
        ''' <summary>
        ''' Builds an indirect string such as "@{C:\Pkg\resources.pri? ms-resource:AppName}" and
        ''' lets the shell resolve it, with a buffer of up to 1024 characters. Returning Nothing on
        ''' failure lets callers try the next candidate key.
        ''' </summary>
        Friend Shared Function ExtractStringFromPriFile(pathToPri As String, resourceKey As String) As String
            Dim pri = String.Format("@{{{0}? {1}}}", pathToPri, resourceKey)
            Dim destBuffer As New Text.StringBuilder(1024)
            If SHLoadIndirectString(pri, destBuffer, destBuffer.Capacity, IntPtr.Zero) <> 0 Then Return Nothing
            Return destBuffer.ToString()
        End Function
        ''' <summary>
        ''' Removes every whitespace run, so "My  App 2" becomes "MyApp2".
        ''' </summary>
        Public Shared Function RemoveWhiteSpace(str As String) As String
            Return Regex.Replace(str, "\s+", String.Empty)
        End Function
        ''' <summary>
        ''' Returns one parent SmartyApp per readable package, with its extra Application entries
        ''' held in SubApps. On an incremental refresh (isFullRefresh False), new apps are flagged
        ''' IsNew, and recentlyRemovedApps must be non-null because its Any is called.
        ''' </summary>
        Public Shared Function GetApps(appsToExclude As List(Of SmartyApp), recentlyRemovedApps As List(Of SmartyApp), isFullRefresh As Boolean) As IEnumerable(Of SmartyApp)
            Dim systemDrive = IO.Path.GetPathRoot(Environment.SystemDirectory)
            Dim modernApps As New List(Of SmartyApp)
            ' Only the keys of excluded apps marked IsModernApp are removed; a null exclusion list
            ' excludes nothing.
            Dim excludeAll = If(appsToExclude IsNot Nothing, appsToExclude.Where(Function(a) a.IsModernApp).Select(Function(a) a.Key).ToList, New List(Of String))

            ' Except uses default string equality, so exclusion keys must match the registry key
            ' names case-for-case, and any duplicate keys collapse to one.
            For Each appKey As String In SmartyRegistry.EnumerateSections(RegistryClasses.HKEY_CURRENT_USER, "Software\Classes\Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\Repository\Packages").Except(excludeAll)
                Try
                    Dim directory = SmartyRegistry.GetRegValue(RegistryClasses.HKEY_CURRENT_USER, String.Format("{0}\{1}", "Software\Classes\Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\Repository\Packages", appKey), "PackageRootFolder", "", False)
                    ' When PackageRootFolder is empty, the default WindowsApps folder is used.
                    ' GetPathRoot keeps the trailing backslash, so "C:\" gives "C:\Program
                    ' Files\WindowsApps\<key>".
                    Dim pathToSearch = If(String.IsNullOrEmpty(directory), String.Format("{0}Program Files\WindowsApps\{1}", systemDrive, appKey), directory)
                    If String.IsNullOrEmpty(pathToSearch) OrElse PathsToIgnore.Any(Function(ignoredLocation) pathToSearch.ContainsNoCase(ignoredLocation)) Then Continue For
                    ' The third argument is the IsNew flag, which is set only when this is not a
                    ' full refresh.
                    Dim newApp = ParseManifest(appKey, pathToSearch, Not isFullRefresh)
                    If newApp Is Nothing Then Continue For
                    ' A recently removed app whose identity name matches case-insensitively is
                    ' treated as updated rather than new.
                    If Not isFullRefresh AndAlso recentlyRemovedApps.Any Then
                        Dim previous = recentlyRemovedApps.FirstOrDefault(Function(app) Not String.IsNullOrEmpty(app.ModernAppIdentityName) AndAlso app.ModernAppIdentityName.Equals(newApp.ModernAppIdentityName, StringComparison.InvariantCultureIgnoreCase))
                        If previous IsNot Nothing Then Bootstrap.AppDiscovery.SetAppUpdated(newApp, previous)
                    End If
                    modernApps.Add(newApp)
                Catch ex As Exception
                    ' Catching here confines a failure to this package so the loop continues.
                    ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
                End Try
            Next
            Return modernApps
        End Function
#End Region

#Region "Private Shared Function"
        ''' <summary>
        ''' Reads the manifest in directory and returns the first Application as parent, or Nothing
        ''' when the manifest is missing, has no Application nodes, or parsing throws.
        ''' </summary>
        Private Shared Function ParseManifest(appKey As String, directory As String, setNewApp As Boolean) As SmartyApp
            Try
                ' A missing manifest yields Nothing without logging.
                Dim path As String = directory & "\AppxManifest.xml"
                If Not IO.File.Exists(path) Then Return Nothing
                Dim xml As New Xml.XmlDocument
                xml.Load(path)
                ' The XPath queries below depend on the "root" prefix that this manager registers.
                Dim manager As XmlNamespaceManager = XmlTools.GetNameSpaceManager(xml)
                ' Select all application nodes
                Dim nodeApplications As XmlNodeList = xml.SelectNodes("//root:Package/root:Applications/root:Application", manager)
                ' Select single nodes
                Dim nodeIdentity = xml.SelectSingleNode("//root:Package/root:Identity", manager)
                Dim nodeResource = xml.SelectSingleNode("//root:Package/root:Resources", manager)
                Dim nodePublisher = xml.SelectSingleNode("//root:Package/root:Properties/root:PublisherDisplayName", manager)
                ' SelectNodes yields an empty list rather than Nothing when nothing matches. In
                ' that case the loop body never runs and the method returns Nothing through
                ' parent.
                If nodeApplications Is Nothing OrElse nodeIdentity Is Nothing Then Return Nothing

                Dim nodeVersion As XmlNode = nodeIdentity.Attributes.GetNamedItem("Version")
                Dim vers As String = If(nodeVersion Is Nothing, String.Empty, nodeVersion.Value.ToString())
                Dim nodePublisherValue As XmlNode = If(nodePublisher Is Nothing, Nothing, nodePublisher)
                Dim pub As String = If(nodePublisherValue Is Nothing, String.Empty, nodePublisherValue.InnerText)
                ' The Name attribute must exist; if it is missing, the exception goes to the outer
                ' handler and the package is logged and dropped.
                Dim modernAppIdentityName As String = nodeIdentity.Attributes.Item("Name").Value

                Dim appKeySplit = appKey.Split(SplitChar, StringSplitOptions.RemoveEmptyEntries)
                Dim keyFirstAndLastSegment As String = String.Empty
                If appKeySplit.Length = 4 Then keyFirstAndLastSegment = String.Format("{0}_{1}", appKeySplit(0), appKeySplit(3))
                Dim parent As SmartyApp = Nothing
                For Each node As XmlNode In nodeApplications.OfType(Of XmlNode)

                    Dim nodeExecutable As XmlNode = node.Attributes.GetNamedItem("Executable")
                    Dim entryPoint As String = If(nodeExecutable Is Nothing, String.Empty, nodeExecutable.Value.ToString())
                    ' SingleOrDefault throws if several children end in VisualElements. A result
                    ' of Nothing is dereferenced on the next line, so either case ends the whole
                    ' package through the outer handler.
                    Dim nodeVisualElement As XmlNode = node.ChildNodes.OfType(Of XmlNode).SingleOrDefault(Function(n) n.Name.EndsWith("VisualElements", StringComparison.InvariantCultureIgnoreCase))
                    Dim dispName = If(nodeVisualElement.Attributes.Item("DisplayName")?.Value, String.Empty)
                    Dim description = If(nodeVisualElement.Attributes.Item("Description")?.Value, String.Empty)

#Region "Resolve .pri file"
                    Dim pathToPriFile = String.Concat(directory, "\resources.pri")
                    ' Lookups are tried in order: the raw key, then an identity-based key, then
                    ' the first-and-last-segment key. If all fail, the description is used, and
                    ' otherwise the raw ms-resource text remains.
                    If dispName.StartsWith("ms-resource:", StringComparison.InvariantCultureIgnoreCase) AndAlso IO.File.Exists(pathToPriFile) Then
                        Dim fromPriFile As String = ExtractStringFromPriFile(pathToPriFile, dispName)
                        If Not String.IsNullOrEmpty(fromPriFile) Then
                            dispName = fromPriFile
                        Else
                            ' 12 is the length of "ms-resource:", so "ms-resource:AppName" leaves
                            ' "AppName".
                            Dim dispNameAfterPrefix As String = dispName.Substring(12)
                            fromPriFile = ExtractStringFromPriFile(pathToPriFile, If(dispName.ContainsNoCase("resources"), dispName, String.Format("ms-resource://{0}{1}", modernAppIdentityName, If(dispNameAfterPrefix.StartsWith("/"), dispNameAfterPrefix, String.Format("/resources/{0}", dispNameAfterPrefix)))))
                            ' This last attempt runs only when the package key had exactly four
                            ' segments.
                            If String.IsNullOrEmpty(fromPriFile) AndAlso Not String.IsNullOrEmpty(keyFirstAndLastSegment) Then fromPriFile = ExtractStringFromPriFile(pathToPriFile, String.Format("ms-resource://{0}/resources/{1}", keyFirstAndLastSegment, dispNameAfterPrefix))
                            If Not String.IsNullOrEmpty(fromPriFile) Then
                                dispName = fromPriFile
                            ElseIf Not String.IsNullOrEmpty(description) Then
                                dispName = description
                            End If
                        End If
                    End If
                    ' pub is declared outside the loop, so once it is resolved the prefix no
                    ' longer matches and later Application entries reuse the same value.
                    If pub.StartsWith("ms-resource:", StringComparison.InvariantCultureIgnoreCase) AndAlso IO.File.Exists(pathToPriFile) Then
                        Dim fromPriFile As String = ExtractStringFromPriFile(pathToPriFile, String.Format("ms-resource://{0}/resources/{1}", modernAppIdentityName, pub.Substring(12)))
                        If Not String.IsNullOrEmpty(fromPriFile) Then pub = fromPriFile
                    End If
#End Region

                    ' The exact name match skips a child whose qualified name carries a prefix,
                    ' such as "uap:Extensions".
                    Dim nodeExtensions As XmlNode = node.ChildNodes.OfType(Of XmlNode).SingleOrDefault(Function(n) n.Name.Equals("Extensions", StringComparison.InvariantCultureIgnoreCase))
                    Dim modernAppStartupTasks = New List(Of ModernAppStartupTask)
                    If nodeExtensions IsNot Nothing Then
                        For Each nodeExtension In nodeExtensions.ChildNodes.OfType(Of XmlNode).Where(Function(n) n.Attributes IsNot Nothing AndAlso n.Attributes.Count > 0)
                            ' An extension counts as a startup task when any attribute value
                            ' equals "windows.startupTask" exactly; the check is case-sensitive.
                            If nodeExtension.Attributes.OfType(Of XmlAttribute).ToList.Any(Function(a) a.Value = "windows.startupTask") Then
                                ' The first child of the extension is taken to be the StartupTask
                                ' element that carries TaskId, Enabled and DisplayName.
                                Dim nodeStartupTask As XmlNode = nodeExtension.ChildNodes(0)
                                Dim startupTaskExecutable = nodeExtension.Attributes.GetNamedItem("Executable")?.Value
                                Dim startupTaskId = nodeStartupTask.Attributes.GetNamedItem("TaskId")?.Value
                                Dim startupTaskEnabled = nodeStartupTask.Attributes.GetNamedItem("Enabled")?.Value
                                Dim startupTaskDisplayName = nodeStartupTask.Attributes.GetNamedItem("DisplayName")?.Value
                                ' If DisplayName is absent, the condition is Nothing and counts as
                                ' False. If resolution fails, the name becomes Nothing and the
                                ' task later falls back to the app's display name.
                                If startupTaskDisplayName?.StartsWith("ms-resource:") Then
                                    Dim resourceKey = String.Format("ms-resource://{0}/resources/{1}", modernAppIdentityName, startupTaskDisplayName.Substring(12))
                                    startupTaskDisplayName = ExtractStringFromPriFile(pathToPriFile, resourceKey)
                                End If
                                ' A task without a TaskId is dropped. Enabled is True only for the
                                ' exact text "true", and a missing Executable falls back to the
                                ' application's entry point.
                                If Not String.IsNullOrEmpty(startupTaskId) Then modernAppStartupTasks.Add(New ModernAppStartupTask(startupTaskId, If(startupTaskDisplayName, dispName), If(startupTaskExecutable, entryPoint), startupTaskEnabled = "true"))
                            End If
                        Next
                    End If
                    ' PathToExe is set only when the entry point exists under the package folder;
                    ' otherwise it stays empty and the install date is not refreshed.
                    Dim newApp = New SmartyApp(RegistryClasses.HKEY_CURRENT_USER, "Software\Classes\Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\Repository\Packages", appKey, dispName, directory) With {.ModernAppIdentityName = modernAppIdentityName, .Version = vers, .Publisher = pub, .PathToExe = If(Not String.IsNullOrEmpty(entryPoint) AndAlso Not String.IsNullOrEmpty(directory) AndAlso SmartyFiles.PathExists(String.Format("{0}\{1}", directory, entryPoint)), String.Format("{0}\{1}", directory, entryPoint), String.Empty), .IsNew = setNewApp, .StartupTasks = modernAppStartupTasks}
                    If Not String.IsNullOrEmpty(newApp.PathToExe) Then newApp.RefreshInstallDate(True)

                    ' begin icon
                    Dim logoFilePath As String = GetLogoFilePath(directory, nodeResource, nodeVisualElement)
                    ' If the chosen logo file exists, it is loaded, resized to the system icon
                    ' size and given a background fill. A missing or unreadable logo drops through
                    ' to the default icons.
                    If Not String.IsNullOrEmpty(logoFilePath) AndAlso SmartyFiles.PathExists(logoFilePath) Then
                        Dim appToLogoColor = nodeVisualElement.Attributes.GetNamedItem("BackgroundColor")
                        Dim argb = If(appToLogoColor Is Nothing, Nothing, appToLogoColor.Value.ToString)
                        Dim backColor As Color? = Nothing
                        If argb IsNot Nothing Then
                            Dim hex = argb?.ToString()
                            ' FromHtml accepts forms such as "#0078D7" or named colors.
                            ' "transparent" leaves backColor Nothing, and an unparsable value
                            ' throws into the outer handler, dropping the package.
                            If Not hex.Equals("transparent", StringComparison.OrdinalIgnoreCase) Then backColor = Drawing.ColorTranslator.FromHtml(hex)
                        End If
                        Dim image As Bitmap = Nothing
                        Try
                            ' Copying into a new Bitmap and disposing the original releases the
                            ' file lock that FromFile holds.
                            Using original = CType(Bitmap.FromFile(logoFilePath), Bitmap)
                                image = New Bitmap(original)
                            End Using
                        Catch ex As OutOfMemoryException
                            ' file is not of an image format
                        Catch generic As Exception
                            ErrorHandling.ErrorLog.Handle(generic, Nothing, True, Nothing)
                        End Try

                        If image IsNot Nothing Then
                            ' Only the width is compared, so an image with the right width but
                            ' another height is kept as is.
                            If image.Width <> SystemInformation.IconSize.Width Then
                                Dim resized As Bitmap = TryCast(ImageTools.ResizeImage(image, SystemInformation.IconSize), Bitmap)
                                If resized IsNot Nothing Then
                                    image.Dispose()
                                    image = resized
                                End If
                            End If
                        End If

                        ' Pixel (1,1) is the transparency probe; any alpha below 255 there
                        ' triggers a background fill. Images of 1 pixel in either dimension are
                        ' never filled.
                        Dim pixel_1_1_Involved As Boolean = image IsNot Nothing AndAlso image.Size.Width > 1 AndAlso image.Size.Height > 1 AndAlso image.GetPixel(1, 1).A <> 255
                        If image IsNot Nothing Then
                            If pixel_1_1_Involved Then
                                ' Without a usable manifest color, light grey (232, 232, 232) is
                                ' used as the background.
                                Dim changed As Bitmap = ImageTools.ChangeBackColor(image, If(backColor Is Nothing, Color.FromArgb(232, 232, 232), CType(backColor, Color)))
                                If changed IsNot Nothing Then
                                    image.Dispose()
                                    image = changed
                                End If
                            End If
                        End If
                        If image IsNot Nothing Then
                            newApp.Icon32 = image
                            ' The small icon is scaled from the already processed large image, so
                            ' both share the same background.
                            newApp.Icon16 = ImageTools.ResizeImage(image, SystemInformation.SmallIconSize)
                        End If
                    End If
                    ' This also covers the case where a logo path was found but the image could
                    ' not be read.
                    If newApp.Icon32 Is Nothing Then
                        newApp.Icon32 = _defaultIcon32
                        newApp.Icon16 = _defaultIcon16
                    End If
                    ' end icon

                    If parent IsNot Nothing AndAlso parent.Name <> newApp.Name Then parent.SubApps.Add(newApp)
                    ' The first Application becomes the parent. Later entries whose Name differs
                    ' are added to its SubApps, and entries with the same Name as the parent are
                    ' discarded.
                    If parent Is Nothing Then parent = newApp
                Next
                Return parent
            Catch ex As UnauthorizedAccessException
                'No permission
            Catch generic As Exception
                ErrorHandling.ErrorLog.Handle(generic, Nothing, True, Nothing)
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Chooses the manifest logo attribute, then prefers a scaled variant named by the
        ''' Resources section. If that path doesn't exist, it searches the folder for a matching
        ''' file, and it returns an empty string when nothing is found or on error.
        ''' </summary>
        Private Shared Function GetLogoFilePath(directory As String, nodeReource As XmlNode, visualElementsNode As XmlNode) As String
            Dim returnValue As String = String.Empty
            Try
                Dim nodeLogo150 = visualElementsNode.Attributes.GetNamedItem("Square150x150Logo")
                Dim nodeLogo30 = visualElementsNode.Attributes.GetNamedItem("Square30x30Logo")
                Dim nodeLogo44 = visualElementsNode.Attributes.GetNamedItem("Square44x44Logo")
                Dim nodeLogo = visualElementsNode.Attributes.GetNamedItem("Logo")
                Dim nodeLogoSmall = visualElementsNode.Attributes.GetNamedItem("SmallLogo")
                Dim logo As String
                ' The preference order is 44x44, 30x30, SmallLogo, Logo and then 150x150,
                ' favouring the smallest declared size.
                If nodeLogo44 IsNot Nothing Then
                    logo = nodeLogo44.Value
                ElseIf nodeLogo30 IsNot Nothing Then
                    logo = nodeLogo30.Value
                ElseIf nodeLogoSmall IsNot Nothing Then
                    logo = nodeLogoSmall.Value
                ElseIf nodeLogo IsNot Nothing Then
                    logo = nodeLogo.Value
                ElseIf nodeLogo150 IsNot Nothing Then
                    logo = nodeLogo150.Value
                Else
                    logo = String.Empty
                End If
                If Not String.IsNullOrEmpty(logo) Then
                    ' The first resource child with an attribute whose name contains "scale"
                    ' supplies the scale. For example, "Assets\Logo.png" with scale 200 becomes
                    ' "Assets\Logo.scale-200.png", which is kept only if that file exists.
                    If nodeReource IsNot Nothing AndAlso nodeReource.ChildNodes.Count > 0 Then
                        Dim nodeResources As List(Of XmlNode) = nodeReource.ChildNodes.OfType(Of XmlNode).Where(Function(n) n.Attributes IsNot Nothing AndAlso n.Attributes.OfType(Of XmlAttribute).Any).ToList
                        Dim nodeResource150 As XmlNode = nodeResources.FirstOrDefault(Function(n) n.Attributes.OfType(Of XmlAttribute).Any(Function(a) a.Name.ContainsNoCase("scale")))
                        If nodeResource150 IsNot Nothing Then
                            Dim attr = nodeResource150.Attributes.OfType(Of XmlAttribute).FirstOrDefault(Function(a) a.Name.ContainsNoCase("scale"))
                            If attr IsNot Nothing Then
                                Dim logoNew = IO.Path.GetDirectoryName(logo) & "\" & IO.Path.GetFileNameWithoutExtension(logo) & ".scale-" & attr.Value & IO.Path.GetExtension(logo)
                                If SmartyFiles.PathExists(directory & "\" & logoNew) Then logo = logoNew
                            End If
                        End If
                    End If
                    ' The logo path is relative to the package folder, so it is joined onto
                    ' directory before the existence check.
                    Dim logo150 = directory & "\" & logo
                    If SmartyFiles.PathExists(logo150) Then returnValue = logo150
                End If
                If String.IsNullOrEmpty(returnValue) Then
#Region "Outdated File Retrieval"
                    Dim fileName As String = String.Empty
                    Dim fileExt As String = String.Empty
                    Dim base As String = String.Empty


                    fileName = SmartyFiles.GetFileName(logo, False)
                    ' This assumes a three-letter extension: "Logo.png" gives base "Logo" and ext
                    ' "png". A name shorter than four characters, including an empty logo, throws
                    ' here and ends in the catch with an empty result.
                    base = fileName.Substring(0, fileName.Length - 4)
                    fileExt = fileName.Substring(fileName.Length - 3)
                    Dim dir As String = SmartyFiles.GetDirectoryName(logo)
                    Dim dirNEW As String = String.Format("{0}\{1}", directory, dir)
                    ' A directory not already under Assets is retried beneath Assets when that
                    ' folder exists.
                    If Not dir.StartsWith("Assets") AndAlso SmartyFiles.PathExists(String.Format("{0}\Assets\{1}", directory, dir)) Then dirNEW = String.Format("{0}\Assets\{1}", directory, dir)
                    If SmartyFiles.PathExists(dirNEW) Then
                        ' Tries the scales 100, 125 and so on up to 400, thirteen names in all,
                        ' and returns the first file that exists.
                        For size As Double = 100 To 400 Step 25
                            Dim pLogoNew = String.Format("{0}\{1}.scale-{2}.{3}", dirNEW, base, CInt(size), fileExt)
                            If SmartyFiles.PathExists(pLogoNew) Then
                                Return pLogoNew
                            End If
                        Next
                        ' Searches recursively and returns the first match of four tests in turn:
                        ' any base.scale- name, then base.targetsize-256, then the exact file
                        ' name, then any path containing base.
                        Dim files = SmartyFiles.GetFiles(dirNEW, String.Format("*.{0}", fileExt), IO.SearchOption.AllDirectories)
                        Dim logoSearch_1 As String = files.FirstOrDefault(Function(f) f.ContainsNoCase(String.Format("{0}.scale-", base)))
                        If Not String.IsNullOrEmpty(logoSearch_1) Then
                            Return logoSearch_1
                        Else
                            Dim logoSearch_2 As String = files.FirstOrDefault(Function(f) f.ContainsNoCase(String.Format("{0}.targetsize-256", base)))
                            If Not String.IsNullOrEmpty(logoSearch_2) Then
                                Return logoSearch_2
                            Else
                                ' EndsWith here is case-sensitive, unlike the ContainsNoCase tests
                                ' around it.
                                Dim logoSearch_3 As String = files.FirstOrDefault(Function(f) f.EndsWith(String.Format("{0}", fileName)))
                                If Not String.IsNullOrEmpty(logoSearch_3) Then
                                    Return logoSearch_3
                                Else
                                    Dim logoSearch_4 = files.FirstOrDefault(Function(f) f.ContainsNoCase(String.Format("{0}", base)))
                                    If Not String.IsNullOrEmpty(logoSearch_4) Then
                                        Return logoSearch_4
                                    End If
                                End If
                            End If
                        End If
                    End If
#End Region
                End If
            Catch ex As Exception
                ' Errors are logged, and whatever returnValue holds, usually empty, is returned.
                ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
            Return returnValue
        End Function
        ''' <summary>
        ''' Returns the first file whose decoded pixel size equals targetSize. Files that aren't
        ''' images are skipped, and an empty string is returned when none match.
        ''' </summary>
        Private Shared Function FindLogoBySize(logoFiles As IEnumerable(Of String), targetSize As Size) As String
            For Each logoFile As String In logoFiles
                Try
                    ' Each image is disposed before the next is opened, so only one file is held
                    ' open at a time.
                    Using original As Image = Bitmap.FromFile(logoFile)
                        If original.Size.Equals(targetSize) Then Return logoFile
                    End Using
                Catch ex As OutOfMemoryException
                    ' file is not of an image format
                Catch generic As Exception
                    ErrorHandling.ErrorLog.Handle(generic, Nothing, True, Nothing)
                End Try
            Next
            Return String.Empty
        End Function
#End Region
    End Class
End Namespace
