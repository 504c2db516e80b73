' Captures the registry before and after a change, keeps only the entries that appeared, and
' stores them in ResultSmartyRes together with files and folders created on fixed drives in the
' meantime, then saves the result as a .snp file. A capture runs MakeSnapshot1, then
' MakeSnapshot2, then CompareShots. File creations are recorded only while the watchers started by
' StartMonitor run, and MakeSnapshot2 stops them. The registry walks run in parallel and share the
' operationCanceled flag, the fetch counter and one concurrent set of entry strings of the form
' hive\key or hive\key\VALUENEXT>name. Result strings can also be rendered into an AdvTree, and
' snapshot files in the older line-per-entry format can be converted.
Imports System.ComponentModel
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Security.Permissions
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports AlteRix.Consumers
Imports AlteRix.Common
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Serialization
Imports AlteRix.Strategies
Namespace AlteRix.Properties
Friend Class VisitorWrapperProperty

#Region "Events"

    ''' <summary>
    ''' Raised once at the end of each snapshot, with afterSnapshot False for the first and True for
    ''' the second. It is also raised by the registry enumerators each time they see cancellation,
    ''' so it can fire several times and on thread-pool threads.
    ''' </summary>
    Public Event SnapshotModified(ByVal sender As Object, ByVal afterSnapshot As Boolean, ByVal bTerminated As Boolean)

    ''' <summary>
    ''' Raised only by CompareShots after the results have been saved; bTerminated carries the
    ''' cancellation flag at that moment.
    ''' </summary>
    Public Event SearchFinished(ByVal sender As Object, ByVal bTerminated As Boolean)

    ''' <summary>
    ''' Raised when CompareShots starts, after IsComparing has been set.
    ''' </summary>
    Public Event SnapshotStateChanged(ByVal sender As Object)

#End Region

#Region "Fields"

    Private _isComparing As Boolean
    ''' <summary>
    ''' Set by TerminateOperation and polled by the parallel registry walk, CompareShots and
    ''' AddResultToRootNode, which stop at their next check. Only the constructor sets it to False,
    ''' and CompareShots always ends by calling TerminateOperation, so a further snapshot on the
    ''' same instance stops at once.
    ''' </summary>
    Private operationCanceled As Boolean
    ''' <summary>
    ''' Holds strings passed to AddToExcludeList, including file-system results that
    ''' AddResultToRootNode found neither as a folder nor as a file; TerminateOperation empties it.
    ''' </summary>
    Private excludeList As List(Of String)
    Private watchedFiles As List(Of String)
    Private watchedFolders As List(Of String)
    ''' <summary>
    ''' Entry strings from the before and after registry walks; CompareShots compares them as sets,
    ''' so their order does not matter.
    ''' </summary>
    Private preSnapshot As List(Of String)
    Private postSnapshot As List(Of String)
    ''' <summary>
    ''' One watcher per fixed drive, created by StartMonitor and disabled and disposed by
    ''' StopMonitor; slots can hold Nothing.
    ''' </summary>
    Private fileWatchers() As FileSystemWatcher
    Private _processedCount As Integer = 0
    Private _applicationName As String = String.Empty
    Private _applicationKey As String = String.Empty
    Private _snapshotFile As String = String.Empty
    Private _appNotFound As Boolean = False
    ''' <summary>
    ''' Switched to True by MakeSnapshot2 and passed out through SnapshotModified; it is never set
    ''' back to False.
    ''' </summary>
    Private isAfterSnapshot As Boolean = False
    ''' <summary>
    ''' Set by StartMonitor so that TerminateOperation calls StopMonitor only after watchers have
    ''' been created.
    ''' </summary>
    Private monitorRunning As Boolean = False
    Private resultRootNode As Node
    ''' <summary>
    ''' Registry roots to walk, mapped to their hive. MakeSnapshot builds it on first use and reuses
    ''' it, so both snapshots cover the same roots.
    ''' </summary>
    Private keyMap As Dictionary(Of String, RegistryClasses)

    ''' <summary>
    ''' Shared across all instances and loaded once by InitNodeImages.
    ''' </summary>
    Private Shared computerImage As Image
    Private Shared registryImage As Image
    Private Shared filesImage As Image
    Private Shared servicesImage As Image
    Private Shared folderDetectedImage As Image
    Private Shared folderImage As Image
    Private Shared fileDetectedImage As Image
    Private Shared driveImage As Image
    Private Shared systemDriveImage As Image

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Filled through its backing field by OnCreated with files and folders, and by CompareShots
    ''' with registry and service results; CompareShots sets its Application at the end, and
    ''' SaveSnapshotLog writes it to disk.
    ''' </summary>
    Public ReadOnly Property ResultSmartyRes() As SmartyResults = New SmartyResults(Nothing)

    ''' <summary>
    ''' Number of subkeys visited in the current snapshot. It is reset at the start of each snapshot
    ''' and incremented atomically by the parallel workers, so FetchCount can be read for progress
    ''' while a walk runs.
    ''' </summary>
    Private _fetchCount As Integer = 0

    ''' <summary>
    ''' Parent path of the detected uninstall key, without the hive prefix, for example
    ''' SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall.
    ''' </summary>
    Public Property ApplicationRegPath() As String = ""

    ''' <summary>
    ''' Key paths whose whole subtree EnumRegKeys does not walk. Each entry is compared
    ''' case-insensitively with the exact path handed to EnumRegKeys, so it matches only that path
    ''' and not its children. Under HKEY_USERS those paths begin with the SID, so these entries do
    ''' not match there.
    ''' </summary>
    Private ReadOnly skippedKeys As New List(Of String) From {
        "SOFTWARE\Wow6432Node\Classes",
        "SOFTWARE\Classes\Wow6432Node\AppId",
        "SOFTWARE\Classes\Wow6432Node\PROTOCOLS",
        "SOFTWARE\Classes\Wow6432Node\Typelib",
        "Software\Wow6432Node\Microsoft\Windows NT",
        "Software\Microsoft\Windows NT",
        "SOFTWARE\Classes\ActivatableClasses",
        "SOFTWARE\Microsoft\Windows\CurrentVersion\WINEVT",
        "SOFTWARE\Microsoft\Office\ClickToRun\AppVMachineRegistryStore",
        "SOFTWARE\Microsoft\Office\ClickToRun\REGISTRY"
    }

    Public Property ApplicationRootKey() As RegistryClasses

    ''' <summary>
    ''' Last path segment of the first new key found under an uninstall path; it stays empty until
    ''' CompareShots finds one and also names the saved .snp file.
    ''' </summary>
    Public Property ApplicationKey() As String
        Get
            Return _applicationKey
        End Get
        Private Set(ByVal value As String)
            _applicationKey = value
        End Set
    End Property

    ''' <summary>
    ''' Full path recorded by SaveSnapshotLog.
    ''' </summary>
    Public Property SnapshotFile() As String
        Get
            Return _snapshotFile
        End Get
        Private Set(ByVal value As String)
            _snapshotFile = value
        End Set
    End Property

    Public Property ApplicationName() As String
        Get
            Return _applicationName
        End Get
        Private Set(ByVal value As String)
            _applicationName = value
        End Set
    End Property

    Public ReadOnly Property FetchCount() As Integer
        Get
            Return _fetchCount
        End Get
    End Property

    ''' <summary>
    ''' Reset to zero at construction and at the start of CompareShots.
    ''' </summary>
    Public Property ProcessedCount() As Integer
        Get
            Return _processedCount
        End Get
        Private Set(ByVal value As Integer)
            _processedCount = value
        End Set
    End Property

    ''' <summary>
    ''' Set to True when CompareShots begins and back to False after its entry loop completes.
    ''' </summary>
    Public Property IsComparing() As Boolean
        Get
            Return _isComparing
        End Get
        Private Set(ByVal value As Boolean)
            _isComparing = value
        End Set
    End Property

    ''' <summary>
    ''' True when CompareShots found no uninstall key, that is when ApplicationKey is still empty.
    ''' </summary>
    Public Property AppNotFound() As Boolean
        Get
            Return _appNotFound
        End Get
        Private Set(ByVal value As Boolean)
            _appNotFound = value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Creates the list on first use and ignores an exact, case-sensitive duplicate.
    ''' </summary>
    Public Sub AddToExcludeList(ByVal excludeString As String)
        Try
            If excludeList Is Nothing Then excludeList = New List(Of String)
            If Not excludeList.Contains(excludeString) Then excludeList.Add(excludeString)
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when the list was never created or does not hold the exact string.
    ''' </summary>
    Public Sub RemoveFromExludeList(ByVal ExcludeString As String)
        Try
            If excludeList Is Nothing Then Exit Sub
            If excludeList.Contains(ExcludeString) Then excludeList.Remove(ExcludeString)
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Looks for &lt;appKey&gt;.snp directly inside the folder given by
    ''' ServiceCollectionDescriptor.AwakeSingleton.
    ''' </summary>
    Public Shared Function IsSnapshotAvailable(ByVal appKey As String) As Boolean
        Try
            Return File.Exists(ServiceCollectionDescriptor.AwakeSingleton + "\" + appKey + ".snp")
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Builds a detached tree in resultRootNode whose children are, in this order, Registry, Files
    ''' and Services. AddResultToRootNode addresses these children by position (0 registry, 1 files,
    ''' 2 services), which matches this order but not the Files-first order of InitSnapshotTree.
    ''' </summary>
    Public Sub InitRootNode()
        'Reset
        InitNodeImages()
        Try
            'Create and Add new RootNode Items
            resultRootNode = New Node() With {.Text = My.Resources.My_Computer, .Expanded = True, .Image = computerImage}

            Dim NewNode As New Node() With {.Text = My.Resources.Registry, .Expanded = True, .Image = registryImage}
            resultRootNode.Nodes.Add(NewNode)


            Dim ANode As New Node() With {.Text = My.Resources.Files, .Expanded = True, .Image = filesImage}
            resultRootNode.Nodes.Add(ANode)

            ' This node takes its image straight from ThreadDeSerializer instead of from the
            ' shared servicesImage field.
            Dim NewAnlyzsNode As New Node() With {.Text = My.Resources.Services, .Expanded = True, .Image = ThreadDeSerializer.GetImage("analyze_services", OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)}

            resultRootNode.Nodes.Add(NewAnlyzsNode)
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A single check on computerImage guards all nine images because they are always assigned
    ''' together.
    ''' </summary>
    Private Shared Sub InitNodeImages()
        If computerImage Is Nothing Then
            computerImage = ThreadDeSerializer.GetImage("computer", OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)
            registryImage = ThreadDeSerializer.GetImage("tools_reg_backup", OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)
            filesImage = ThreadDeSerializer.GetImage("file_system", OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)
            servicesImage = ThreadDeSerializer.GetImage("analyze_services", OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)
            folderImage = ThreadDeSerializer.GetImage("analyze_folder", OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)
            folderDetectedImage = ThreadDeSerializer.GetImage("analyze_folder_detected", OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)
            fileDetectedImage = ThreadDeSerializer.GetImage("analyze_file_detected", OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)

            driveImage = ThreadDeSerializer.GetImage("drive", OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)
            systemDriveImage = ThreadDeSerializer.GetImage("system_drive", OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)
        End If
    End Sub

    ''' <summary>
    ''' Clears the given control and rebuilds it with a 60/40 relative-width pair of columns and
    ''' hidden headers. It adds a root named ROOT whose children are Files, Registry and Services,
    ''' in that order.
    ''' </summary>
    Public Shared Sub InitSnapshotTree(ByVal myAdvTree As DevComponents.AdvTree.AdvTree)
        Try
            InitNodeImages()
            myAdvTree.Nodes.Clear()
            myAdvTree.Columns.Clear()
            Dim FileColumn As New DevComponents.AdvTree.ColumnHeader(My.Resources.Detected_Changes)
            FileColumn.Width.Relative = 60
            Dim ValueColumn As New DevComponents.AdvTree.ColumnHeader(My.Resources.Value)
            ValueColumn.Width.Relative = 40
            ValueColumn.StretchToFill = True
            myAdvTree.Columns.Add(FileColumn)
            myAdvTree.Columns.Add(ValueColumn)
            myAdvTree.ColumnsVisible = False

            Dim rootNode As New Node() With {.Text = My.Resources.My_Computer, .Expanded = True, .Name = "ROOT", .Image = computerImage}
            myAdvTree.Nodes.Add(rootNode)
            Dim filesNode As New Node() With {.Text = My.Resources.Files, .Expanded = True, .Image = filesImage}
            myAdvTree.Nodes(0).Nodes.Add(filesNode)
            Dim registryNode As New Node() With {.Text = My.Resources.Registry, .Expanded = True, .Image = registryImage}
            myAdvTree.Nodes(0).Nodes.Add(registryNode)
            Dim servicesNode As New Node() With {.Text = My.Resources.Services, .Expanded = True, .Image = servicesImage}
            myAdvTree.Nodes(0).Nodes.Add(servicesNode)
            myAdvTree.Refresh()

        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Only the first line is read. It counts as old format when it starts with HKEY or when its
    ''' second character is a colon: for C:\App\a.dll, Substring(1, 1) is ":", so the result is
    ''' True. An empty file, or a first line of one character, raises an exception, which this
    ''' method leaves to the caller.
    ''' </summary>
    Public Shared Function IsOldSnapshotFormat(ByVal snapshotLogFile As String) As Boolean
        Dim bResult As Boolean
        Using sr As New StreamReader(snapshotLogFile)
            Dim firstLine As String = sr.ReadLine()
            bResult = (firstLine.StartsWith("HKEY")) OrElse firstLine.Substring(1, 1) = ":"
        End Using

        Return bResult
    End Function

    ''' <summary>
    ''' The same file is overwritten in the new format only when the conversion produced results;
    ''' the converted object is returned either way.
    ''' </summary>
    Public Shared Function ConvertToNewSnapshotFormat(ByVal snapshotLogFile As String, ByVal app As SmartyApp) As SmartyResults
        Dim convertedSnapshot As SmartyResults = OldSnapshotToSmartyResults(snapshotLogFile, app)
        If convertedSnapshot IsNot Nothing AndAlso convertedSnapshot.HasAnyResults Then convertedSnapshot.ToFile(snapshotLogFile)

        Return convertedSnapshot
    End Function

    ''' <summary>
    ''' Each non-empty line becomes a snapshot string in a new SmartyResults for app. Drive paths
    ''' are added as they are. Registry lines that point at a service key still present in
    ''' HKEY_LOCAL_MACHINE are rewritten into the service form. An exception ends the loop, but the
    ''' entries added up to then are still returned.
    ''' </summary>
    Private Shared Function OldSnapshotToSmartyResults(ByVal snapshotLogFile As String, ByVal app As SmartyApp) As SmartyResults
        Dim rootResult As New SmartyResults(app)
        Try
            For Each strEntry As String In File.ReadAllLines(snapshotLogFile).Where(Function(strEntry1) strEntry1 <> "")
                ' Characters 1 and 2 being :\ marks a file-system path, as in C:\Temp; a line of
                ' one character makes Substring throw and ends the loop through the Catch.
                If strEntry.Substring(1, 2) = ":\" Then
                    rootResult.AddSnapshotString(strEntry)
                Else
                    Dim strEntryFixed As String = strEntry
                    ' Only the copy used for the service test loses its value part:
                    ' HKEY_LOCAL_MACHINE\SOFTWARE\App\VALUENEXT>Ver becomes
                    ' HKEY_LOCAL_MACHINE\SOFTWARE\App, while strEntry itself keeps the value part.
                    If strEntryFixed.Contains("\VALUENEXT>") Then strEntryFixed = strEntryFixed.Substring(0, strEntryFixed.IndexOf("\VALUENEXT>", StringComparison.Ordinal))
                    If strEntryFixed.ToLower.Contains("SYSTEM\CurrentControlSet\Services".ToLower) Then
                        Dim strEntrySub As String = strEntryFixed
                        ' Only the HKEY_LOCAL_MACHINE prefix is removed, because the key is then
                        ' looked up in that hive.
                        strEntrySub = strEntrySub.Replace("HKEY_LOCAL_MACHINE\", "")
                        If BridgeWrapperProperty.KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, strEntrySub) Then
                            Dim strDisplayName As String = ""
                            Dim displayNameValue As Object = BridgeWrapperProperty.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, strEntrySub, "DisplayName", "", False)
                            ' A service key with no DisplayName value is dropped from the result
                            ' altogether, as is one whose ImagePath is empty.
                            If displayNameValue Is Nothing Then Continue For
                            strDisplayName = displayNameValue.ToString
                            If strDisplayName Is Nothing Or strDisplayName = "" Then strDisplayName = app.Name
                            Dim strImagePath As String = BridgeWrapperProperty.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, strEntrySub, "ImagePath", "", False).ToString
                            If strImagePath Is Nothing Or strImagePath = "" Then Continue For
                            ' Produces the service form, for example MySvc
                            ' Name[SRV]C:\svc.exe[SRVKEY]SYSTEM\CurrentControlSet\Services\MySvc,
                            ' which AddResultToRootNode recognises by the [SRV] marker.
                            strEntry = String.Concat(strDisplayName, "[SRV]", strImagePath, "[SRVKEY]", strEntrySub)
                        End If
                    End If
                    ' When the service key no longer exists, and for every other registry line,
                    ' the original line is added unchanged.
                    rootResult.AddSnapshotString(strEntry)
                End If
            Next
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
        Return rootResult
    End Function

    ''' <summary>
    ''' Encodes backslashes that must not split tree levels. In a registry entry that also contains
    ''' a drive path, everything from the drive letter onward has :\ turned into # and \ into @. Any
    ''' backslash after VALUENEXT&gt; becomes @.
    ''' HKEY_CURRENT_USER\Software\App\VALUENEXT&gt;C:\Tools\x becomes
    ''' HKEY_CURRENT_USER\Software\App\VALUENEXT&gt;C#Tools@x, and AddResultToRootNode decodes # and
    ''' @ back. On an exception the entry is returned as it stood then.
    ''' </summary>
    Public Function FormatEntry(ByVal entry As String) As String
        Try
            If entry.Contains(":\") And (entry.Contains("HKEY_LOCAL_MACHINE") Or entry.Contains("HKEY_CURRENT_USER") Or entry.Contains("HKEY_CLASSES_ROOT") Or entry.Contains("HKEY_USERS")) Then
                Dim strDrive As String = entry.Substring(entry.IndexOf(":\", StringComparison.Ordinal) - 1)
                Dim strNewDrive As String = ""
                strNewDrive = strDrive.Replace(":\", "#").Replace("\", "@")
                entry = entry.Replace(strDrive, strNewDrive)
            End If

            If entry.Contains("VALUENEXT>") AndAlso entry.Substring(entry.IndexOf("VALUENEXT>", StringComparison.Ordinal)).Contains("\") Then entry = entry.Substring(0, entry.IndexOf("VALUENEXT>", StringComparison.Ordinal)) + entry.Substring(entry.IndexOf("VALUENEXT>", StringComparison.Ordinal)).Replace("\", "@")

            Return entry
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
            Return entry
        End Try
    End Function

    ''' <summary>
    ''' Adds one result string to a tree laid out like InitRootNode's. Service strings go under the
    ''' Services child, once per display name. Every other string is split on backslashes, and each
    ''' segment is placed as a node under the node found for the path before it. Nodes found by Name
    ''' are reused, and the final segment gets a checked box.
    ''' </summary>
    Public Sub AddResultToRootNode(ByVal rootNode As Node, ByVal ResultString As String, ByVal bFileSystemEntries As Boolean)
        Try
            If bFileSystemEntries Then
                ' A file-system result that is neither a folder nor a file on disk goes to the
                ' exclude list and adds nothing to the tree.
                If Not (Directory.Exists(ResultString)) Then

                    If File.Exists(ResultString) Then

                    Else
                        AddToExcludeList(ResultString)
                        Exit Sub
                    End If
                End If
            End If
            If ResultString.Contains("[SRV]") Then
                ' For A[SRV]B[SRVKEY]C, strDisplayName is A, strImagePath ends up holding C (the
                ' text after [SRVKEY]), and strSrvKey holds B, the text between the markers, which
                ' is what the node's cell shows.
                Dim strDisplayName As String = ResultString.Substring(0, ResultString.IndexOf("[SRV]", StringComparison.Ordinal))
                Dim strImagePath As String = ResultString.Substring(ResultString.IndexOf("[SRVKEY]", StringComparison.Ordinal) + 8)
                Dim strSrvKey As String = ResultString.Substring(ResultString.IndexOf("[SRV]", StringComparison.Ordinal) + 5)
                strSrvKey = strSrvKey.Replace("[SRVKEY]" + strImagePath, "")
                ' Search is recursive and by Name, so a second service with the same display name
                ' is not added.
                If rootNode.Nodes(2).Nodes.Find(strDisplayName + "[SRV]", True).Length > 0 Then Exit Sub
                Dim newC2 As New Cell(strSrvKey)
                Dim srvNode As New Node() With {.Name = strDisplayName + "[SRV]"}
                srvNode.Cells.Add(newC2)
                srvNode.Image = servicesImage
                srvNode.CheckBoxStyle = eCheckBoxStyle.CheckBox
                srvNode.CheckBoxVisible = True
                srvNode.Checked = True
                srvNode.Text = strDisplayName
                rootNode.Nodes(2).Nodes.Add(srvNode)
                Exit Sub
            End If

            ' Backslashes that FormatEntry turned into @ do not split here, so a drive path or
            ' value name stays in one segment.
            Dim subValues() As String = ResultString.Split(New Char() {"\"c})


            Dim baseNodeName As String = String.Empty
            Dim segmentIndex As Integer = -1

            For Each subValue As String In subValues


                If operationCanceled Then Exit Sub
                Dim bInvalidEntry As Boolean = False
                ' Compared by position, so only the final segment counts as last, even when an
                ' earlier one, like the first "a" in "a\b\a", has the same text.
                segmentIndex += 1
                Dim isLast As Boolean = (segmentIndex = subValues.Length - 1)
                Dim itemNode As New Node
                Dim nodeName As String = String.Empty
                ' nodeName is the decoded full path up to this segment and becomes the node's Name
                ' for later lookups, while baseNodeName accumulates the raw, undecoded segments.
                If baseNodeName = "" Then
                    nodeName = subValue.Replace("#", ":\").Replace("@", "\")
                Else
                    nodeName = baseNodeName + "\" + subValue.Replace("#", ":\").Replace("@", "\")
                End If

                Dim FileName As String = String.Empty
                FileName = nodeName

                ' For disk checks a > in a file path is read as a backslash; the node's Name keeps
                ' the original text.
                If bFileSystemEntries AndAlso FileName.Contains(">") Then FileName = FileName.Replace(">", "\")


                itemNode.Name = nodeName
                Dim subVal As String = subValue
                ' A registry value segment: the text after VALUENEXT> is the value name, and an
                ' empty name is shown as (Default) but queried as an empty name, so App\VALUENEXT>
                ' displays (Default).
                If Not bFileSystemEntries And subVal.Contains("VALUENEXT>") Then
                    Dim valName As String = ""
                    Dim valData As String = ""
                    valName = subVal.Substring(subVal.IndexOf("VALUENEXT>", StringComparison.Ordinal))
                    valName = valName.Replace("VALUENEXT>", "")


                    If valName = "" Then
                        valName = "(Default)"
                    End If
                    ' The hive is the text before the first backslash, and the subkey runs from
                    ' after it up to VALUENEXT>. HKEY_CURRENT_USER\Software\App\VALUENEXT>Ver
                    ' gives Software\App\ with its trailing backslash. The value data shown is
                    ' read live from the registry, not taken from the snapshot.
                    Dim regTypeValue As RegistryClasses = BridgeWrapperProperty.GetHKEYFromString(ResultString.Substring(0, ResultString.IndexOf("\", StringComparison.Ordinal)))
                    Dim strSubKey As String = ""
                    strSubKey = ResultString.Substring(ResultString.IndexOf("\", StringComparison.Ordinal) + 1)
                    strSubKey = strSubKey.Substring(0, strSubKey.IndexOf("VALUENEXT>", StringComparison.Ordinal))
                    subVal = valName.Replace("#", ":\").Replace("@", "\")
                    If valName = "(Default)" Then
                        valName = ""
                    End If
                    valData = MappingItemStrategy.ObjectToString(BridgeWrapperProperty.GetRegValue(regTypeValue, strSubKey, valName, "", False))
                    Dim subVal2 As New Cell(valData)
                    itemNode.Cells.Add(subVal2)
                    itemNode.Image = fileDetectedImage
                    itemNode.CheckBoxStyle = eCheckBoxStyle.CheckBox
                    itemNode.CheckBoxVisible = True
                    itemNode.Checked = True

                Else
                    ' Registry key segments: only the last one gets a checked box and the
                    ' detected-folder image, and the ones above it are plain folders.
                    If Not bFileSystemEntries Then
                        If isLast Then
                            itemNode.CheckBoxStyle = eCheckBoxStyle.CheckBox
                            itemNode.Checked = True
                            itemNode.CheckBoxVisible = True
                            itemNode.Image = folderDetectedImage
                        Else
                            itemNode.Image = folderImage
                        End If
                    ElseIf bFileSystemEntries Then
                        ' A segment containing a colon is a drive such as C:. It gets the
                        ' system-drive image when it equals the first two characters of the string
                        ' from StrategySingletonProducer.DefineWrapper().
                        If subVal.Contains(":") Then
                            Dim systemDrive As String = StrategySingletonProducer.DefineWrapper()
                            systemDrive = systemDrive.Substring(0, 2)
                            If subVal = systemDrive Then
                                itemNode.Image = systemDriveImage
                            Else
                                itemNode.Image = driveImage
                            End If
                        ElseIf Directory.Exists(FileName) Then
                            ' A detected folder carries a ... placeholder in its value column.
                            If isLast Then
                                Dim n2 As New Cell("...")
                                itemNode.Cells.Add(n2)
                                itemNode.CheckBoxStyle = eCheckBoxStyle.CheckBox
                                itemNode.Checked = True
                                itemNode.CheckBoxVisible = True
                                itemNode.Image = folderDetectedImage
                            Else
                                itemNode.Image = folderImage
                            End If

                        ElseIf File.Exists(FileName) Then
                            Dim newFileInfo As New FileInfo(FileName)
                            Dim fSize As Long = newFileInfo.Length
                            Dim sizeText As String = ""
                            ' The file's size, formatted by
                            ' ListenerSingletonConsumer.FormatByteSize, fills the value column
                            ' whether or not this is the last segment.
                            Dim sizeC As New Cell(ListenerSingletonConsumer.FormatByteSize(fSize, sizeText))
                            itemNode.Cells.Add(sizeC)
                            If isLast Then
                                itemNode.Image = fileDetectedImage
                                itemNode.CheckBoxStyle = eCheckBoxStyle.CheckBox
                                itemNode.Checked = True
                                itemNode.CheckBoxVisible = True
                            Else
                                itemNode.Image = filesImage
                            End If
                        Else
                            ' A path segment missing on disk is not added, and baseNodeName is not
                            ' extended, so the following segments are built and looked up without
                            ' it.
                            bInvalidEntry = True


                        End If
                    End If
                End If

                If Not bInvalidEntry Then

                    subVal = subVal.Replace("#", ":\").Replace("@", "\")
                    itemNode.Text = subVal
                    ' Only nodes without a checkbox, the intermediate levels, are expanded.
                    If Not itemNode.CheckBoxVisible Then itemNode.Expanded = True

                    Dim nestedNodes = rootNode.Nodes.Find(nodeName, True)
                    Dim parentNodes() = rootNode.Nodes.Find(baseNodeName, True)


                    ' A new node is added only when no node with this Name exists and a parent was
                    ' found. The first segment goes straight to the Registry or Files child by
                    ' position, and later segments go under the first parent match.
                    If nestedNodes.Length = 0 AndAlso parentNodes.Length > 0 Then

                        If baseNodeName <> "" Then
                            parentNodes(0).Nodes.Add(itemNode)
                        Else
                            If Not bFileSystemEntries Then
                                rootNode.Nodes(0).Nodes.Add(itemNode)
                            Else
                                rootNode.Nodes(1).Nodes.Add(itemNode)
                            End If
                        End If
                    ElseIf nestedNodes.Length > 0 Then
                        ' An existing node that already has a checkbox is already marked.
                        ' Otherwise, when this string ends at it, the intermediate node is
                        ' promoted. Adding HKEY_CURRENT_USER\Software\App after
                        ' HKEY_CURRENT_USER\Software\App\Sub turns the App node into a checked
                        ' entry.
                        If Not nestedNodes(0).CheckBoxVisible Then


                            If isLast Then
                                If Directory.Exists(FileName) OrElse File.Exists(FileName) Then
                                    Dim n2 As New Cell("...")
                                    nestedNodes(0).Cells.Add(n2)
                                End If

                                nestedNodes(0).CheckBoxStyle = eCheckBoxStyle.CheckBox
                                nestedNodes(0).Checked = True
                                nestedNodes(0).CheckBoxVisible = True
                                nestedNodes(0).Image = fileDetectedImage
                            End If
                        End If
                    End If

                    ' The raw segment is appended, so baseNodeName names the parent of the next
                    ' segment.
                    If baseNodeName = "" Then
                        baseNodeName = subValue
                    Else
                        baseNodeName = baseNodeName + "\" + subValue
                    End If
                End If
            Next
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Builds the same kind of node as the service branch of AddResultToRootNode, with Name set to
    ''' the display name plus [SRV] so that duplicate lookups match. The cell holds the image path
    ''' and DataKey holds the result's Id.
    ''' </summary>
    Private Shared Function GetServiceNode(result As ServiceResult) As Node
        Dim strDisplayName As String = result.DisplayName
        Dim strImagePath As String = result.ImagePath
        Dim newC2 As New Cell(strImagePath)
        Dim srvNode As New Node() With {.Name = strDisplayName + "[SRV]"}
        srvNode.Cells.Add(newC2)
        srvNode.Image = servicesImage
        srvNode.CheckBoxStyle = eCheckBoxStyle.CheckBox
        srvNode.CheckBoxVisible = True
        srvNode.Checked = True
        srvNode.Text = strDisplayName
        srvNode.DataKey = result.Id
        Return srvNode
    End Function

    ''' <summary>
    ''' The results are written to a relative file name, which resolves against the process's
    ''' current directory, and SnapshotFile then records the path under
    ''' ServiceCollectionDescriptor.AwakeSingleton.
    ''' </summary>
    Public Sub SaveSnapshotLog()
        Try


            ResultSmartyRes.ToFile(ApplicationKey + ".snp")
            SnapshotFile = ServiceCollectionDescriptor.AwakeSingleton + "\" + ApplicationKey + ".snp"
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#Region "Constructor/Destructor and shared Fields"

    ''' <summary>
    ''' The exclude list exists from construction, so AddToExcludeList and RemoveFromExludeList see
    ''' an empty list rather than Nothing.
    ''' </summary>
    Sub New()
        excludeList = New List(Of String)
        operationCanceled = False
        ProcessedCount = 0

    End Sub

    ''' <summary>
    ''' Reports only entries present after and not before, so removed keys and values are not
    ''' reported. Services collapse to one ServiceResult per service name, other entries become
    ''' registry results with their current value data, and the first new uninstall key names the
    ''' application. After saving and raising SearchFinished, the Finally block calls
    ''' TerminateOperation, which empties both snapshots.
    ''' </summary>
    Public Sub CompareShots()
        Dim createdList As New List(Of String)
        Try
            IsComparing = True
            ProcessedCount = 0

            RaiseEvent SnapshotStateChanged(Me)
            Try
                ' Except also removes duplicates. When either snapshot is Nothing the call throws,
                ' and the comparison goes on with an empty list.
                createdList = postSnapshot.Except(preSnapshot).ToList
            Catch generatorError As Exception
                createdList = New List(Of String)
            End Try

            Dim lstSrvs As New List(Of String)

            For Each strEntry As String In createdList
                ' Cancelling returns before saving and before SearchFinished, but the Finally
                ' block still runs.
                If operationCanceled Then Return
                ' Each entry starts with the hive text that EnumRegKeys wrote, so the text before
                ' the first backslash is converted back into the hive.
                Dim regTypeValue As RegistryClasses = BridgeWrapperProperty.GetHKEYFromString(strEntry.Substring(0, strEntry.IndexOf("\", StringComparison.Ordinal)))
                Dim strSubKey As String = strEntry.Substring(strEntry.IndexOf("\", StringComparison.Ordinal) + 1)
                ' A key entry has no \VALUENEXT> marker. For
                ' HKEY_LOCAL_MACHINE\SOFTWARE\App\VALUENEXT>Ver, strSubKey becomes SOFTWARE\App
                ' and strValueName becomes Ver, and the data is read now, after the change.
                Dim bKeyEntry As Boolean = Not strSubKey.Contains("\VALUENEXT>")
                Dim strValueName As String = String.Empty
                Dim strValueData As String = String.Empty
                If Not bKeyEntry Then
                    strValueName = strSubKey.Substring(strSubKey.IndexOf("\VALUENEXT>", StringComparison.Ordinal)).Replace("\VALUENEXT>", String.Empty)
                    strSubKey = strSubKey.Substring(0, strSubKey.IndexOf("\VALUENEXT>", StringComparison.Ordinal))
                    strValueData = MappingItemStrategy.ObjectToString(BridgeWrapperProperty.GetRegValue(regTypeValue, strSubKey, strValueName, "", False))
                End If
                If strSubKey.StartsWith("SYSTEM\CurrentControlSet\Services", StringComparison.InvariantCultureIgnoreCase) Then
                    ' SYSTEM\CurrentControlSet\Services\MySvc\Parameters splits into five parts,
                    ' and arrStr(3) is MySvc. The Services key itself has only three parts and is
                    ' skipped, and later entries of an already listed service are skipped too.
                    Dim arrStr() As String = strSubKey.Split(New String() {"\"}, StringSplitOptions.RemoveEmptyEntries)
                    If arrStr.Length < 4 Then Continue For
                    Dim cuSrv As String = arrStr(3)
                    If lstSrvs.Contains(cuSrv) Then Continue For
                    lstSrvs.Add(cuSrv)
                    _ResultSmartyRes.Add(New ServiceResult("SYSTEM\CurrentControlSet\Services\" + cuSrv))
                Else
                    _ResultSmartyRes.Add(regTypeValue, strSubKey, strValueName, strValueData, bKeyEntry, False)
                End If


                ' Runs only while no application key is known, and only for key entries under an
                ' uninstall path, so one entry sets the application. Which one wins depends on the
                ' list order, which comes from ConcurrentDictionary keys and is not defined.
                If String.IsNullOrEmpty(ApplicationKey) _
                    AndAlso MappingItemStrategy.ContainsNoCase(strEntry, "microsoft\windows\currentversion\uninstall\") _
                        And Not strEntry.Contains("\VALUENEXT>") Then
                    ApplicationRootKey = RegistryClasses.HKEY_LOCAL_MACHINE
                    ' Every hive other than HKEY_CURRENT_USER and HKEY_USERS is recorded as
                    ' HKEY_LOCAL_MACHINE.
                    If strEntry.StartsWith("HKEY_CURRENT_USER", StringComparison.InvariantCultureIgnoreCase) Then ApplicationRootKey = RegistryClasses.HKEY_CURRENT_USER
                    If strEntry.StartsWith("HKEY_USERS\", StringComparison.InvariantCultureIgnoreCase) Then ApplicationRootKey = RegistryClasses.HKEY_USERS
                    ' HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\MyApp
                    ' gives ApplicationKey MyApp. A deeper key such as ...\Uninstall\MyApp\Sub
                    ' would give Sub.
                    ApplicationKey = strEntry.Substring(strEntry.LastIndexOf("\", StringComparison.Ordinal) + 1)

                    ' Removing the hive prefix leaves the path relative to ApplicationRootKey;
                    ' under HKEY_USERS the SID stays at its start.
                    ApplicationRegPath = strEntry.Substring(0, strEntry.LastIndexOf("\", StringComparison.Ordinal)).Replace(ApplicationRootKey.ToString + "\", String.Empty)
                    If Not String.IsNullOrEmpty(ApplicationKey) Then
                        ' The display name is read from the key found; when it is empty, the key
                        ' name stands in.
                        ApplicationName = BridgeWrapperProperty.GetRegValue(ApplicationRootKey, ApplicationRegPath + "\" + ApplicationKey, "DisplayName", "", False).ToString
                        If String.IsNullOrEmpty(ApplicationName) Then ApplicationName = ApplicationKey
                    End If
                End If

            Next

            ' The application record is built even when nothing was found, and AppNotFound then
            ' reports that case.
            _ResultSmartyRes.Application = New SmartyApp(ApplicationRootKey, ApplicationRegPath, ApplicationKey, ApplicationName, String.Empty)
            AppNotFound = String.IsNullOrEmpty(ApplicationKey)
            IsComparing = False
            ' Saving before SearchFinished lets its handlers read SnapshotFile.
            SaveSnapshotLog()
            RaiseEvent SearchFinished(Me, operationCanceled)

        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        Finally

            ' TerminateOperation runs on every exit, including errors and cancellation, and leaves
            ' operationCanceled set.
            If createdList IsNot Nothing Then createdList.Clear()
            TerminateOperation()
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Running loops stop at their next check of the flag. The watchers are stopped only if they
    ''' were started, and the lists are emptied but kept, so later Nothing checks still pass.
    ''' </summary>
    Public Sub TerminateOperation()
        Try
            operationCanceled = True
            If monitorRunning Then StopMonitor()
            If preSnapshot IsNot Nothing Then preSnapshot.Clear()
            If postSnapshot IsNot Nothing Then postSnapshot.Clear()
            If excludeList IsNot Nothing Then excludeList.Clear()
            If watchedFiles IsNot Nothing Then watchedFiles.Clear()
            If watchedFolders IsNot Nothing Then watchedFolders.Clear()
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the before snapshot. The fetch counter restarts at zero so that progress reflects this
    ''' walk only.
    ''' </summary>
    Public Sub MakeSnapshot1()
        Try
            _fetchCount = 0
            If preSnapshot IsNot Nothing Then preSnapshot.Clear()
            preSnapshot = MakeSnapshot()

            RaiseEvent SnapshotModified(Me, isAfterSnapshot, operationCanceled)
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    Public Sub MakeSnapshot2()
        Try
            ' Stopping the watchers first ends the file capture window before the after snapshot
            ' is taken.
            StopMonitor()
            isAfterSnapshot = True
            _fetchCount = 0
            If postSnapshot IsNot Nothing Then postSnapshot.Clear()
            postSnapshot = MakeSnapshot()
            RaiseEvent SnapshotModified(Me, isAfterSnapshot, operationCanceled)
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The roots are HKEY_LOCAL_MACHINE SOFTWARE, the HKEY_LOCAL_MACHINE services key, and
    ''' &lt;sid&gt;\SOFTWARE under HKEY_USERS for each SID from
    ''' WrapperSingletonConsumer.GetUserSids. With three SIDs that makes five roots. Entries go into
    ''' a ConcurrentDictionary used as a set, and its Boolean values are not read.
    ''' </summary>
    Private Function MakeSnapshot() As List(Of String)
        Dim analyzeResults As New ConcurrentDictionary(Of String, Boolean)
        Try
            If keyMap Is Nothing OrElse keyMap.Any = False Then
                keyMap = New Dictionary(Of String, RegistryClasses) From {
                    {"SOFTWARE", RegistryClasses.HKEY_LOCAL_MACHINE},
                    {"SYSTEM\CurrentControlSet\Services", RegistryClasses.HKEY_LOCAL_MACHINE}
                }

                For Each sid As String In WrapperSingletonConsumer.GetUserSids

                    keyMap.Add(sid + "\SOFTWARE", RegistryClasses.HKEY_USERS)
                Next
            End If


            ' At most five roots are walked at once, each recursively on its own worker;
            ' state.Stop keeps further roots from starting after cancellation.
            Parallel.ForEach(keyMap, New ParallelOptions() With {.MaxDegreeOfParallelism = 5}, Sub(keyValue As KeyValuePair(Of String, RegistryClasses), state As ParallelLoopState)
                                                                                                  If operationCanceled Then
                                                                                                      state.Stop()
                                                                                                      Exit Sub
                                                                                                  End If

                                                                                                  EnumRegKeys(keyValue.Value, keyValue.Key, analyzeResults)
                                                                                              End Sub)
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
        ' The keys are copied out before the dictionary is cleared, and the copy is what gets
        ' returned.
        Dim resultList As List(Of String) = analyzeResults.Keys.ToList()
        analyzeResults.Clear()
        GC.Collect()
        Return resultList
    End Function

    ''' <summary>
    ''' Depth-first walk. For each child key it records hive\path, then that key's values, then
    ''' recurses, so the starting key itself is not recorded. Exception keys and skippedKeys entries
    ''' end the branch. For HKEY_LOCAL_MACHINE and SOFTWARE, child App yields
    ''' HKEY_LOCAL_MACHINE\SOFTWARE\App.
    ''' </summary>
    Private Sub EnumRegKeys(ByVal rootKey As RegistryClasses, ByVal subKey As String, ByVal regResults As ConcurrentDictionary(Of String, Boolean))
        Dim strSubKeys As List(Of String) = Nothing
        Try
            If GetterCollection.RegItemIsException(rootKey, subKey, False, False) Then Exit Sub
            If skippedKeys.Any(Function(s) s.Equals(subKey, StringComparison.InvariantCultureIgnoreCase)) Then Exit Sub
            strSubKeys = BridgeWrapperProperty.EnumRegKeys(rootKey, subKey)
            If strSubKeys Is Nothing Then Exit Sub
            For Each strKeyName As String In strSubKeys
                ' Interlocked is needed because several parallel workers share this counter.
                System.Threading.Interlocked.Increment(_fetchCount)
                If operationCanceled Then
                    RaiseEvent SnapshotModified(Me, isAfterSnapshot, operationCanceled)
                    Exit Sub
                End If

                Dim strKey As String

                If Not subKey = "" Then
                    strKey = subKey + "\" + strKeyName
                Else
                    strKey = strKeyName
                End If
                Dim strentry As String = rootKey.ToString + "\" + strKey
                ' TryAdd keeps the first copy and ignores duplicates.
                regResults.TryAdd(strentry, False)
                EnumRegValues(rootKey, strKey, regResults)
                EnumRegKeys(rootKey, strKey, regResults)
            Next
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        Finally
            If strSubKeys IsNot Nothing Then
                strSubKeys.Clear()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Records one entry per value name as hive\key\VALUENEXT&gt;name. Only names are stored, so a
    ''' value whose data changed between snapshots does not show up as new.
    ''' </summary>
    Private Sub EnumRegValues(ByVal rootKey As RegistryClasses, ByVal subKey As String, ByVal regResults As ConcurrentDictionary(Of String, Boolean))
        Dim strValues As List(Of String) = Nothing
        Try
            strValues = BridgeWrapperProperty.EnumRegValues(rootKey, subKey)
            If strValues Is Nothing Then Exit Sub
            For Each strValue As String In strValues
                If operationCanceled Then
                    RaiseEvent SnapshotModified(Me, isAfterSnapshot, operationCanceled)
                    Exit Sub
                End If
                Dim strEntry As String = rootKey.ToString + "\" + subKey.ToString + "\VALUENEXT>" + strValue.ToString
                regResults.TryAdd(strEntry, False)
            Next
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        Finally
            If strValues IsNot Nothing Then
                strValues.Clear()
            End If
        End Try
    End Sub

#End Region

#Region "Watcher"

    ''' <summary>
    ''' Returns the root of each fixed drive followed by a semicolon, such as C:\;D:\;, or an empty
    ''' string when listing the drives fails.
    ''' </summary>
    Public Shared Function GetFixedDrivesString() As String
        Dim fixedDrives As String = String.Empty
        Try
            Dim driveList As DriveInfo() = DriveInfo.GetDrives()
            Return driveList.Where(Function(d) d.DriveType = DriveType.Fixed).Aggregate(fixedDrives, Function(current, driveInfo) current + driveInfo.Name + ";")
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)

        End Try
        Return fixedDrives
    End Function

    ''' <summary>
    ''' The trailing semicolon is removed and one watcher is created per drive, so C:\;D:\; gives
    ''' watchers for C:\ and D:\. A string without a semicolon is taken as a single drive.
    ''' </summary>
    Public Sub StartMonitor()
        Try
            Dim strFixedDrives As String = GetFixedDrivesString()
            Dim CtrIndex As Integer = 0
            watchedFiles = New List(Of String)
            watchedFolders = New List(Of String)
            If strFixedDrives.EndsWith(";") Then strFixedDrives = strFixedDrives.Substring(0, strFixedDrives.Length - 1)
            If strFixedDrives.Contains(";") Then
                Dim cC = strFixedDrives.Split(";"c).Count
                ' A Visual Basic array size gives the upper bound, so cC drives get cC + 1 slots;
                ' the extra slot stays Nothing, which StopMonitor skips.
                fileWatchers = New FileSystemWatcher(cC) {}
                For Each drive As String In strFixedDrives.Split(";"c)
                    AddFileWatcher(CtrIndex, drive)
                    CtrIndex += 1
                Next
            Else
                fileWatchers = New FileSystemWatcher(1) {}
                AddFileWatcher(0, strFixedDrives)
            End If
            ' Set even when some watchers failed, because AddFileWatcher handles its own errors.
            monitorRunning = True
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub AddFileWatcher(index As Integer, path As String)
        Try
            ' Watches the whole drive tree, and only Created is handled, so renames, deletions and
            ' changes are not recorded. Events arrive on thread-pool threads.
            fileWatchers(index) = New FileSystemWatcher(path) With {.IncludeSubdirectories = True, .NotifyFilter = NotifyFilters.FileName Or NotifyFilters.DirectoryName Or NotifyFilters.CreationTime}

            AddHandler fileWatchers(index).Created, AddressOf OnCreated

            fileWatchers(index).EnableRaisingEvents = True
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Disables and disposes each watcher that was created; the array stays, and StartMonitor
    ''' replaces it.
    ''' </summary>
    Public Sub StopMonitor()
        Try
            For strI As Integer = 0 To fileWatchers.Length - 1
                If Not fileWatchers(strI) Is Nothing Then
                    fileWatchers(strI).EnableRaisingEvents = False
                    fileWatchers(strI).Dispose()
                End If
            Next
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try

    End Sub


    ''' <summary>
    ''' A created path is dropped when GetterCollection marks it as a snapshot exception or a file
    ''' exception. For a file, the path returned by ListenerSingletonConsumer.GetPath is checked as
    ''' well. Anything else is added to ResultSmartyRes, with the second argument True for a
    ''' directory.
    ''' </summary>
    Private Sub OnCreated(sender As Object, e As FileSystemEventArgs)
        Try
            Dim bIsDirectory As Boolean = ListenerSingletonConsumer.IsDirectory(e.FullPath)

            If GetterCollection.IsSnapshotException(e.FullPath) OrElse GetterCollection.FileItemIsException(e.FullPath, True, False) OrElse (Not bIsDirectory And GetterCollection.FileItemIsException(ListenerSingletonConsumer.GetPath(e.FullPath, False), True, False)) Then Return

            If ListenerSingletonConsumer.IsDirectory(e.FullPath) = False Then
                ResultSmartyRes.Add(e.FullPath, False, False, "")
            Else
                ResultSmartyRes.Add(e.FullPath, True, False, "")
            End If
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Replaces regshot.snp in the current directory with the serialized before snapshot and stores
    ''' the local short date and time as the LastSnapshotTime setting.
    ''' </summary>
    Private Sub SavePreSnapshot()
        Try
            If File.Exists("regshot.snp") Then File.Delete("regshot.snp")
            ObserverItem.SerializeObject("regshot.snp", preSnapshot)
            ServiceCollectionDescriptor.SaveSetting(0, "LastSnapshotTime", Date.Now.ToShortDateString + " " + Date.Now.ToShortTimeString)

        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub


#End Region

End Class

End Namespace
