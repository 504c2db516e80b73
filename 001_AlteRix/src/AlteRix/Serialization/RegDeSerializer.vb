' Builds the list of packaged apps installed for the current user by enumerating the package
' repository keys under HKEY_CURRENT_USER, finding each package folder and parsing its
' AppxManifest.xml into a SmartyApp. GetApps drives the loop and calls ParseManifest once per
' package. ParseManifest resolves "ms-resource:" names through ExtractStringFromPriFile, which
' passes an indirect string to the shell's SHLoadIndirectString, and picks an icon file through
' GetLogoFilePath. An exception in one package goes to AlgoSingletonProducer.Handle and only that
' package is dropped. Shared fields hold the fallback icons and the folder fragments that exclude
' system packages.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports AlteRix.Properties
Imports System.Text.RegularExpressions
Imports AlteRix.Consumers
Imports AlteRix.Producers
Imports AlteRix.Strategies

Namespace AlteRix.Serialization
    Public Class RegDeSerializer
        ''' <summary>
        ''' Package keys are split on this separator in ParseManifest to derive a publisher id.
        ''' </summary>
        Private Shared ReadOnly keySeparator As String() = {"_"}
        ''' <summary>
        ''' Fallback icons, assigned in ParseManifest whenever no usable logo image was produced for
        ''' an app.
        ''' </summary>
        Private Shared ReadOnly defaultIconLarge As Image = ThreadDeSerializer.GetImage("win_store", OLECMDEXECOPT.OLECMDEXECOPT_SHOWHELP)
        Private Shared ReadOnly defaultIconSmall As Image = ThreadDeSerializer.GetImage("win_store", OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)
        ''' <summary>
        ''' A package whose folder contains any of these fragments, as tested by ContainsNoCase, is
        ''' skipped before its manifest is read.
        ''' </summary>
        Private Shared ReadOnly ignoredLocations As List(Of String) = New List(Of String) From {"SystemApps", "Windows\vpnplugins", "ImmersiveControlPanel"}

        ''' <summary>
        ''' Unicode P/Invoke into shlwapi; the function returns an HRESULT, where 0 means the string
        ''' was resolved into the buffer.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("shlwapi.dll", EntryPoint:="SHLoadIndirectString", ExactSpelling:=True,
                    CharSet:=System.Runtime.InteropServices.CharSet.Unicode, BestFitMapping:=False, ThrowOnUnmappableChar:=True)>
        Private Shared Function SHLoadIndirectString(pszSource As String, pszOutBuf As StringBuilder, cchOutBuf As Integer, ByVal ppvReserved As IntPtr) As Integer
        End Function

        ''' <summary>
        ''' Wraps the pri path and key in the indirect form "@{path?key}", e.g.
        ''' "@{D:\Pkg\resources.pri?ms-resource:AppName}", and returns the resolved text, or Nothing
        ''' when the shell call fails. The buffer holds at most 1024 characters.
        ''' </summary>
        Friend Shared Function ExtractStringFromPriFile(pathToPri As String, resourceKey As String) As String
            Dim constructedString = String.Format("@{{{0}?{1}}}", pathToPri, resourceKey)
            Dim sb As StringBuilder = New StringBuilder(1024)

            Dim result = SHLoadIndirectString(constructedString, sb, sb.Capacity, IntPtr.Zero)

            ' Any nonzero HRESULT counts as failure; callers treat Nothing or empty as "try the
            ' next key form".
            If result <> 0 Then
                Return Nothing
            End If

            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Strips every run of whitespace, so "a b\tc" becomes "abc".
        ''' </summary>
        Public Shared Function RemoveWhiteSpace(str As String) As String
            Return Regex.Replace(str, "\s+", String.Empty)
        End Function

        ''' <summary>
        ''' Returns one SmartyApp per package key not excluded. When isFullRefresh is False, apps
        ''' are flagged as new and matched against recently removed apps so updates can be
        ''' recognised.
        ''' </summary>
        Public Shared Function GetApps(ByVal appsToExclude As List(Of SmartyApp), ByVal recentlyRemovedApps As List(Of SmartyApp), isFullRefresh As Boolean) As IEnumerable(Of SmartyApp)
            Dim baseDirectory As String = Path.GetPathRoot(System.Environment.SystemDirectory)

            Dim appList As New List(Of SmartyApp)
            ' Only keys of modern apps in appsToExclude are filtered out; a Nothing list excludes
            ' nothing.
            Dim keysToExclude = If(appsToExclude IsNot Nothing, appsToExclude.Where(Function(a) a.IsModernApp).Select(Function(a) a.Key).ToList(), New List(Of String))

            ' Except also removes duplicate key names, so each package key is parsed at most once
            ' per call.
            For Each name In BridgeWrapperProperty.EnumerateSections(RegistryClasses.HKEY_CURRENT_USER, "Software\Classes\Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\Repository\Packages").Except(keysToExclude)
                Try
                    Dim readDirectory As String = BridgeWrapperProperty.GetRegValue(RegistryClasses.HKEY_CURRENT_USER,
                                                          String.Format("{0}\{1}",
                                                                        "Software\Classes\Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\Repository\Packages",
                                                                        name),
                                                          "PackageRootFolder", "", False)
                    ' An empty PackageRootFolder falls back to the default install folder on the
                    ' system drive, e.g. root "C:\" gives "C:\Program Files\WindowsApps\<key>".
                    Dim directory As String = If(String.IsNullOrEmpty(readDirectory), String.Format("{0}Program Files\WindowsApps\{1}", baseDirectory, name), readDirectory)

                    If String.IsNullOrEmpty(directory) OrElse ignoredLocations.Any(Function(ignoredLocation) MappingItemStrategy.ContainsNoCase(directory, ignoredLocation)) Then
                        Continue For
                    End If

                    ' The new-app flag is the inverse of isFullRefresh: a full rescan marks
                    ' nothing as new.
                    Dim parsedApp = ParseManifest(name, directory, Not isFullRefresh)

                    If parsedApp Is Nothing Then
                        Continue For
                    End If

                    ' On an incremental refresh, a parsed app whose identity name equals a
                    ' recently removed one (ignoring case) is handed to SetAppUpdated with that
                    ' earlier entry before it is added.
                    If Not isFullRefresh AndAlso recentlyRemovedApps.Any() Then
                        Dim matchedApp = recentlyRemovedApps.FirstOrDefault(Function(app) Not String.IsNullOrEmpty(app.ModernAppIdentityName) AndAlso app.ModernAppIdentityName.Equals(parsedApp.ModernAppIdentityName, StringComparison.InvariantCultureIgnoreCase))
                        If matchedApp IsNot Nothing Then
                            ProxySingletonProducer.SetAppUpdated(parsedApp, matchedApp)
                        End If
                    End If
                    appList.Add(parsedApp)
                Catch ex As Exception
                    ' The Try sits inside the loop, so a failure here skips only the current
                    ' package.
                    AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
                End Try
            Next
            Return appList
        End Function

        ''' <summary>
        ''' Reads the manifest in directory and builds a SmartyApp for its first Application
        ''' element; further Application elements with a different Name become SubApps. Returns
        ''' Nothing if the manifest is missing, lacks an Identity node, or parsing fails.
        ''' </summary>
        Private Shared Function ParseManifest(appKey As String, directory As String, setNewApp As Boolean) As SmartyApp
            Try
                Dim appxManifestPath As String = String.Concat(directory, "\AppxManifest.xml")
                If Not File.Exists(appxManifestPath) Then
                    Return Nothing
                End If

                Dim doc = New XmlDocument()
                doc.Load(appxManifestPath)

                ' The XPath queries below use the "root" prefix, so the returned manager must map
                ' it to the manifest's default namespace.
                Dim ns = ServerWrapperProperty.GetNameSpaceManager(doc)

                Dim appsNodes = doc.SelectNodes("//root:Package/root:Applications/root:Application", ns)
                Dim identityNode = doc.SelectSingleNode("//root:Package/root:Identity", ns)
                Dim resourcesNode = doc.SelectSingleNode("//root:Package/root:Resources", ns)
                Dim publisherDisplayNameNode = doc.SelectSingleNode("//root:Package/root:Properties/root:PublisherDisplayName", ns)

                If appsNodes Is Nothing OrElse identityNode Is Nothing Then
                    Return Nothing
                End If

                Dim attrVersion = identityNode.Attributes.GetNamedItem("Version")
                Dim version = If(attrVersion Is Nothing, String.Empty, attrVersion.Value.ToString())
                Dim publisher As String = If(publisherDisplayNameNode Is Nothing, String.Empty, publisherDisplayNameNode.InnerText)
                ' Name is read without a null check; a manifest lacking it throws and is handled
                ' by the outer Catch.
                Dim packageName = identityNode.Attributes("Name").Value

                Dim appKeySplit() As String = appKey.Split(keySeparator, StringSplitOptions.RemoveEmptyEntries)
                Dim publisherId As String = String.Empty
                If appKeySplit.Length = 4 Then
                    publisherId = String.Format("{0}_{1}", appKeySplit(0), appKeySplit(3))
                End If

                Dim currentApp As SmartyApp = Nothing

                'handle multiple app entries appx manifest files
                For Each node As XmlNode In appsNodes.OfType(Of XmlNode)()

                    Dim attrExecutable = node.Attributes.GetNamedItem("Executable")
                    Dim pathToExe As String = If(attrExecutable Is Nothing, String.Empty, attrExecutable.Value.ToString())

                    ' SingleOrDefault throws if more than one child name ends with VisualElements,
                    ' which drops the whole package through the outer Catch.
                    Dim visualElementsNode As XmlNode = node.ChildNodes.OfType(Of XmlNode).SingleOrDefault(Function(ByVal n As XmlNode) n.Name.EndsWith("VisualElements", StringComparison.InvariantCultureIgnoreCase))

                    Dim displayName As String = If((If(visualElementsNode.Attributes("DisplayName"), Nothing)?.Value), String.Empty)
                    Dim description As String = If((If(visualElementsNode.Attributes("Description"), Nothing)?.Value), String.Empty)
                    Dim pathToPri As String = String.Concat(directory, "\resources.pri")
                    ' Resolution order for a resource display name: the raw key, then a key built
                    ' from the package name, then one built from publisherId, then the Description
                    ' attribute; if all fail the raw "ms-resource:" text stays.
                    If displayName.StartsWith("ms-resource:", StringComparison.InvariantCultureIgnoreCase) AndAlso File.Exists(pathToPri) Then
                        Dim extractedDisplayName = ExtractStringFromPriFile(pathToPri, displayName)

                        If Not String.IsNullOrEmpty(extractedDisplayName) Then
                            displayName = extractedDisplayName
                        Else
                            ' 12 is the length of "ms-resource:", so "ms-resource:AppName" gives
                            ' suffix "AppName".
                            Dim suffix = displayName.Substring(12)
                            Dim constructedKey1 = If(MappingItemStrategy.ContainsNoCase(displayName, "resources"), displayName, String.Format("ms-resource://{0}{1}", packageName, If(suffix.StartsWith("/"), suffix, String.Format("/resources/{0}", suffix))))
                            extractedDisplayName = ExtractStringFromPriFile(pathToPri, constructedKey1)

                            ' The publisher-id form is tried only when the first two lookups
                            ' returned nothing and the key had four parts.
                            If String.IsNullOrEmpty(extractedDisplayName) AndAlso Not String.IsNullOrEmpty(publisherId) Then
                                Dim constructedKey2 = String.Format("ms-resource://{0}/resources/{1}", publisherId, suffix)
                                extractedDisplayName = ExtractStringFromPriFile(pathToPri, constructedKey2)
                            End If

                            If Not String.IsNullOrEmpty(extractedDisplayName) Then
                                displayName = extractedDisplayName
                            ElseIf Not String.IsNullOrEmpty(description) Then
                                displayName = description
                            End If
                        End If

                    End If

                    ' The publisher name gets a single lookup under the package name; on failure
                    ' the unresolved text is kept.
                    If publisher.StartsWith("ms-resource:", StringComparison.InvariantCultureIgnoreCase) AndAlso File.Exists(pathToPri) Then

                        Dim extractedPublisher = ExtractStringFromPriFile(pathToPri, String.Format("ms-resource://{0}/resources/{1}", packageName, publisher.Substring(12)))
                        If Not String.IsNullOrEmpty(extractedPublisher) Then
                            publisher = extractedPublisher
                        End If
                    End If
                    Dim extensionsNode As XmlNode = node.ChildNodes.OfType(Of XmlNode).SingleOrDefault(Function(ByVal n As XmlNode) n.Name.Equals("Extensions", StringComparison.InvariantCultureIgnoreCase))

                    Dim taskList As New List(Of ModernAppStartupTask)
                    If extensionsNode IsNot Nothing Then
                        For Each appNode In extensionsNode.ChildNodes.OfType(Of XmlNode)().Where(Function(ByVal n As XmlNode) n.Attributes IsNot Nothing AndAlso n.Attributes.Count > 0)
                            ' An extension counts as a startup task when any of its attributes has
                            ' exactly the value "windows.startupTask".
                            Dim isTask = appNode.Attributes.OfType(Of XmlAttribute)().ToList().Any(Function(ByVal a As XmlAttribute) a.Value = "windows.startupTask")
                            If isTask Then
                                ' The task details are read from the extension's first child node.
                                Dim startupTaskNode = appNode.ChildNodes(0)

                                Dim taskExecutable As String = appNode.Attributes.GetNamedItem("Executable")?.Value
                                Dim taskId As String = startupTaskNode.Attributes.GetNamedItem("TaskId")?.Value
                                Dim enabled As String = startupTaskNode.Attributes.GetNamedItem("Enabled")?.Value
                                Dim taskDisplayName As String = startupTaskNode.Attributes.GetNamedItem("DisplayName")?.Value

                                ' A missing DisplayName makes the condition Nothing, which If
                                ' treats as False. A failed lookup leaves Nothing, so the app
                                ' display name is used below.
                                If taskDisplayName?.StartsWith("ms-resource:") Then
                                    Dim suffix = taskDisplayName.Substring(12)
                                    Dim constructedKey = String.Format("ms-resource://{0}/resources/{1}", packageName, suffix)
                                    taskDisplayName = ExtractStringFromPriFile(pathToPri, constructedKey)
                                End If

                                ' Tasks without a TaskId are dropped. Enabled counts only for the
                                ' exact string "true", and a missing executable falls back to the
                                ' app's.
                                If Not String.IsNullOrEmpty(taskId) Then
                                    taskList.Add(New ModernAppStartupTask(taskId, If(taskDisplayName, displayName), If(taskExecutable, pathToExe), enabled = "true"))
                                End If
                            End If
                        Next
                    End If
                    ' PathToExe is set only when the combined folder and executable path exists;
                    ' otherwise it is empty, which also skips the install-date refresh below.
                    Dim currentIteratedApp = New SmartyApp(RegistryClasses.HKEY_CURRENT_USER, "Software\Classes\Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\Repository\Packages", appKey, displayName, directory) With {.ModernAppIdentityName = packageName,
                                .Version = version,
                                .Publisher = publisher,
                                .PathToExe = If(Not String.IsNullOrEmpty(pathToExe) AndAlso Not String.IsNullOrEmpty(directory) AndAlso ListenerSingletonConsumer.PathExists(String.Format("{0}\{1}", directory, pathToExe)), String.Format("{0}\{1}", directory, pathToExe), String.Empty),
                                .IsNew = setNewApp,
                                .StartupTasks = taskList
                    }


                    If Not String.IsNullOrEmpty(currentIteratedApp.PathToExe) Then
                        currentIteratedApp.RefreshInstallDate(True)
                    End If
                    ' Empty when no logo file could be found; the default icons are then used.
                    Dim iconPath As String = GetLogoFilePath(directory, resourcesNode, visualElementsNode)


                    If Not String.IsNullOrEmpty(iconPath) AndAlso ListenerSingletonConsumer.PathExists(iconPath) Then
                        Dim backgroundColorAttribute = visualElementsNode.Attributes.GetNamedItem("BackgroundColor")
                        ' Stays Nothing when the manifest gives no BackgroundColor, which
                        ' suppresses the fill step below.
                        Dim backgroundColor? As Color = Nothing
                        If backgroundColorAttribute IsNot Nothing Then
                            backgroundColor = ColorTranslator.FromHtml(backgroundColorAttribute.Value.ToString())
                        End If

                        Dim appLogoImage = TryCast(Image.FromFile(iconPath), Bitmap)
                        ' Logos not already at the system icon width are scaled to IconSize; the
                        ' original bitmap is disposed only when the resize returned a different
                        ' object.
                        If appLogoImage.Width <> SystemInformation.IconSize.Width Then
                            Dim resizedImage = TryCast(BridgeSingletonProducer.ResizeImage(appLogoImage, SystemInformation.IconSize), Bitmap)
                            If resizedImage IsNot appLogoImage Then
                                appLogoImage.Dispose()
                            End If
                            appLogoImage = resizedImage
                        End If

                        Dim backgroundColorCheck As Boolean = False
                        ' Pixel (1,1) is the probe: any alpha below 255 there marks the logo as
                        ' transparent and eligible for the background fill. Images of 1 pixel or
                        ' less in either dimension are never filled.
                        If appLogoImage IsNot Nothing AndAlso appLogoImage.Size.Width > 1 AndAlso appLogoImage.Size.Height > 1 Then
                            Dim picComparer As Color = appLogoImage.GetPixel(1, 1)
                            backgroundColorCheck = (picComparer.A <> 255)
                        End If

                        If appLogoImage IsNot Nothing Then
                            If backgroundColorCheck AndAlso backgroundColor.HasValue Then
                                Dim filledImage = BridgeSingletonProducer.ChangeBackColor(appLogoImage, backgroundColor.Value)
                                If filledImage IsNot appLogoImage Then
                                    appLogoImage.Dispose()
                                End If
                                appLogoImage = filledImage
                            End If
                        End If

                        If appLogoImage IsNot Nothing Then
                            currentIteratedApp.Icon32 = appLogoImage
                            ' The small icon is scaled down from the already adjusted large one,
                            ' so both share the same background treatment.
                            currentIteratedApp.Icon16 = BridgeSingletonProducer.ResizeImage(CType(appLogoImage, Bitmap), SystemInformation.SmallIconSize)
                        End If
                    End If

                    If currentIteratedApp.Icon32 Is Nothing Then
                        currentIteratedApp.Icon32 = defaultIconLarge
                        currentIteratedApp.Icon16 = defaultIconSmall
                    End If

                    ' The first Application becomes the returned app; later ones with the same
                    ' Name are discarded rather than added as sub-apps.
                    If currentApp IsNot Nothing Then
                        If Not currentApp.Name = currentIteratedApp.Name Then
                            currentApp.SubApps.Add(currentIteratedApp)
                        End If
                    Else
                        currentApp = currentIteratedApp
                    End If
                Next

                Return currentApp
            Catch unauthorizedEx As UnauthorizedAccessException
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Picks a logo path from the VisualElements attributes, preferring a scale variant named
        ''' by the Resources node, then searches the logo's folder for any scaled or same-named
        ''' file. Returns an empty string when nothing exists or an error is handled.
        ''' </summary>
        Private Shared Function GetLogoFilePath(directory As String, nodeReource As XmlNode, visualElementsNode As XmlNode) As String

            Dim assetsLogo As String = String.Empty
            Try
                Dim square150Logo As XmlNode = visualElementsNode.Attributes.GetNamedItem("Square150x150Logo")
                Dim square30Logo As XmlNode = visualElementsNode.Attributes.GetNamedItem("Square30x30Logo")
                Dim square44Logo As XmlNode = visualElementsNode.Attributes.GetNamedItem("Square44x44Logo")
                Dim logoNode As XmlNode = visualElementsNode.Attributes.GetNamedItem("Logo")
                Dim smallLogoNode As XmlNode = visualElementsNode.Attributes.GetNamedItem("SmallLogo")

                Dim iconFile As String

                ' Priority is Square44x44, Square30x30, SmallLogo, Logo and finally Square150x150,
                ' so the smallest declared tile wins.
                If square44Logo IsNot Nothing Then
                    iconFile = square44Logo.Value

                ElseIf square30Logo IsNot Nothing Then
                    iconFile = square30Logo.Value

                ElseIf smallLogoNode IsNot Nothing Then
                    iconFile = smallLogoNode.Value

                ElseIf logoNode IsNot Nothing Then
                    iconFile = logoNode.Value

                ElseIf square150Logo IsNot Nothing Then
                    iconFile = square150Logo.Value

                Else : iconFile = String.Empty
                End If

                If Not String.IsNullOrEmpty(iconFile) Then

                    If nodeReource IsNot Nothing AndAlso nodeReource.ChildNodes.Count > 0 Then
                        Dim nodes = nodeReource.ChildNodes.OfType(Of XmlNode).Where(Function(n) n.Attributes IsNot Nothing AndAlso n.Attributes.OfType(Of XmlAttribute).Any()).ToList()

                        ' The first Resources child with an attribute whose name contains "scale"
                        ' supplies the scale value.
                        Dim scaleNode = nodes.FirstOrDefault(Function(n) n.Attributes.OfType(Of XmlAttribute)().Any(Function(a) MappingItemStrategy.ContainsNoCase(a.Name, "scale")))

                        If scaleNode IsNot Nothing Then
                            Dim scaleAttr = scaleNode.Attributes.OfType(Of XmlAttribute)().FirstOrDefault(Function(a) MappingItemStrategy.ContainsNoCase(a.Name, "scale"))

                            If scaleAttr IsNot Nothing Then
                                ' For iconFile "Assets\Logo.png" and scale "200" this builds
                                ' "Assets\Logo.scale-200.png"; it replaces iconFile only if that
                                ' file exists under directory.
                                Dim modifiedIconFile As String = Path.GetDirectoryName(iconFile) & "\" & Path.GetFileNameWithoutExtension(iconFile) & ".scale-" & scaleAttr.Value & Path.GetExtension(iconFile)

                                If ListenerSingletonConsumer.PathExists(directory & "\" & modifiedIconFile) Then
                                    iconFile = modifiedIconFile

                                End If
                            End If
                        End If
                    End If

                    Dim localIconFile As String = String.Concat(directory, "\", iconFile)

                    If ListenerSingletonConsumer.PathExists(localIconFile) Then
                        assetsLogo = localIconFile
                    End If
                End If

                ' Reached when the declared logo file and its scale variant are both absent under
                ' directory.
                If String.IsNullOrEmpty(assetsLogo) Then

                    Dim iconFileName As String = ListenerSingletonConsumer.GetFileName(iconFile, False)
                    ' The split assumes a three-letter extension: "Logo.png" gives base "Logo" and
                    ' extension "png", and the scaled name becomes "Logo.scale-150.png".
                    Dim logoBaseFileName As String = iconFileName.Substring(0, iconFileName.Length - 4)
                    Dim fileExtension As String = iconFileName.Substring(iconFileName.Length - 3)
                    Dim logoFileNameWithBaseZoom As String = String.Format("{0}.scale-150.{1}", logoBaseFileName, fileExtension)
                    Dim logoSubDirName As String = ListenerSingletonConsumer.GetDirectoryName(iconFile)
                    Dim logoSubDir As String = String.Format("{0}\{1}", directory, logoSubDirName)

                    ' A relative folder not under Assets is retried beneath Assets when that
                    ' folder exists there.
                    If Not logoSubDirName.StartsWith("Assets") AndAlso
                            ListenerSingletonConsumer.PathExists(String.Format("{0}\Assets\{1}", directory, logoSubDirName)) Then
                        logoSubDir = String.Format("{0}\Assets\{1}", directory, logoSubDirName)
                    End If

                    If ListenerSingletonConsumer.PathExists(logoSubDir) Then
                        Dim targetZoom As Double = 100

                        While targetZoom <= 400
                            Dim logoFilePath = String.Format("{0}\{1}", logoSubDir, logoFileNameWithBaseZoom)
                            If ListenerSingletonConsumer.PathExists(logoFilePath) Then
                                Return logoFilePath
                            End If

                            targetZoom += 25
                        End While

                        ' Files with the logo's extension are collected recursively from the logo
                        ' folder and its subfolders.
                        Dim logoFiles = ListenerSingletonConsumer.GetFiles(logoSubDir, String.Format("*.{0}", fileExtension), SearchOption.AllDirectories)

                        ' Matches are tried in order: any "<base>.scale-" file, then
                        ' "<base>.targetsize-256", then a path ending with the full file name,
                        ' then any path containing the base name; the first hit in enumeration
                        ' order is returned.
                        Dim scaleLogoPath As String = logoFiles.FirstOrDefault(Function(f) MappingItemStrategy.ContainsNoCase(f, String.Format("{0}.scale-", logoBaseFileName))) 'search by scale-

                        If Not String.IsNullOrEmpty(scaleLogoPath) Then
                            Return scaleLogoPath
                        End If

                        scaleLogoPath = logoFiles.FirstOrDefault(Function(f) MappingItemStrategy.ContainsNoCase(f, String.Format("{0}.targetsize-256", logoBaseFileName))) 'search by targetsize-256 (win rt 8.1 logo extension settings)

                        If Not String.IsNullOrEmpty(scaleLogoPath) Then
                            Return scaleLogoPath
                        End If

                        scaleLogoPath = logoFiles.FirstOrDefault(Function(f) f.EndsWith(String.Format("{0}", iconFileName))) 'search by file name

                        If Not String.IsNullOrEmpty(scaleLogoPath) Then
                            Return scaleLogoPath
                        End If

                        scaleLogoPath = logoFiles.FirstOrDefault(Function(f) MappingItemStrategy.ContainsNoCase(f, String.Format("{0}", logoBaseFileName))) 'search by base filename

                        If Not String.IsNullOrEmpty(scaleLogoPath) Then
                            Return scaleLogoPath
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Errors are reported and the method falls through to return whatever assetsLogo
                ' held, often empty.
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try

            Return assetsLogo
        End Function

        ''' <summary>
        ''' Returns the first file that loads as an image whose pixel size equals targetSize; files
        ''' that fail to load are skipped, and the result is an empty string when none match.
        ''' </summary>
        Private Shared Function FindLogoBySize(logoFiles As IEnumerable(Of String), targetSize As Size) As String
            For Each logoFile As String In logoFiles
                Dim logoImage As Image = Nothing
                Try
                    logoImage = Image.FromFile(logoFile)
                Catch
                End Try

                If logoImage IsNot Nothing Then
                    If logoImage.Size.Equals(targetSize) Then
                        Return logoFile
                    End If
                End If
            Next
            Return String.Empty
        End Function
    End Class
End Namespace
