' Records the registry keys, registry values, services and newly created files that appear between
' two points in time, and turns that difference into results and tree nodes. MakeSnapshot1 walks a
' fixed set of registry roots in parallel into a list of path strings. StartMonitor then attaches
' a FileSystemWatcher to each fixed drive, and its Created events go straight into Results.
' MakeSnapshot2 stops the watchers and walks the same roots again. CompareShots keeps the entries
' found only in the second list, picks the application from a new Uninstall key, saves the results
' and then calls TerminateOperation, which leaves _terminated set. The shared helpers convert
' older line-based snapshot logs and render result strings into AdvTree nodes under registry,
' files and services branches.
Imports System.Collections.Concurrent
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DisplayHelpers
Imports ErrorHandling
Imports ExclusionRules
Imports LeftoverScanning
Imports AlteRix
Imports AlteRix.UI

Namespace RegistrySnapshots
''' <summary>
''' Holds the two snapshot lists, the file watchers and the accumulated results for one before/after
''' cycle. Events are raised from whichever thread runs the work, which includes Parallel.ForEach
''' workers when a scan is cancelled.
''' </summary>
Friend Class SnapshotComparer

#Region "Events"

    Public Delegate Sub ComparisonStartedHandler(sender As Object)
    ''' <summary>
    ''' afterSnapshot is False when MakeSnapshot1 raises the event and True from MakeSnapshot2 on.
    ''' bTerminated is the value of _terminated when the event is raised.
    ''' </summary>
    Public Delegate Sub SnapshotTakenHandler(sender As Object, afterSnapshot As Boolean, bTerminated As Boolean)
    Public Delegate Sub ComparisonFinishedHandler(sender As Object, bTerminated As Boolean)

    Public Event SnapshotTaken As SnapshotTakenHandler
    Public Event ComparisonFinished As ComparisonFinishedHandler
    Public Event ComparisonStarted As ComparisonStartedHandler

#End Region

#Region "Properties"

    Private _snapshotAppRootRegKey As RegistryClasses
    Private _snapshotAppKey As String
    Private _snapshotFile As String
    Private _snapshotAppName As String
    ''' <summary>
    ''' Counts the subkeys seen in the current snapshot pass. Up to five roots are walked at once,
    ''' so it is incremented with Interlocked, and it is reset to zero at the start of each
    ''' snapshot.
    ''' </summary>
    Private _keysProccessed As Integer
    Private _comparedPercents As Integer
    Private _comparing As Boolean
    Private _appInstallIsNotDetected As Boolean
    ''' <summary>
    ''' Created once in the constructor with no application. It is filled by OnCreated while
    ''' monitoring and by CompareShots, and it gets its application only at the end of CompareShots.
    ''' </summary>
    Private ReadOnly _results As SmartyResults

    Public Property SnapshotAppKey As String
        Get
            Return _snapshotAppKey
        End Get
        Private Set(value As String)
            _snapshotAppKey = value
        End Set
    End Property

    Public Property SnapshotFile As String
        Get
            Return _snapshotFile
        End Get
        Private Set(value As String)
            _snapshotFile = value
        End Set
    End Property

    Public Property SnapshotAppName As String
        Get
            Return _snapshotAppName
        End Get
        Private Set(value As String)
            _snapshotAppName = value
        End Set
    End Property

    Public ReadOnly Property KeysProccessed As Integer
        Get
            Return _keysProccessed
        End Get
    End Property

    Public Property ComparedPercents As Integer
        Get
            Return _comparedPercents
        End Get
        Private Set(value As Integer)
            _comparedPercents = value
        End Set
    End Property

    ''' <summary>
    ''' True only while CompareShots runs its loop. It is set back to False before
    ''' ComparisonFinished on both the completed path and the cancelled path.
    ''' </summary>
    Public Property Comparing As Boolean
        Get
            Return _comparing
        End Get
        Private Set(value As Boolean)
            _comparing = value
        End Set
    End Property

    ''' <summary>
    ''' Set after the comparison loop. It is True when no new Uninstall key supplied SnapshotAppKey.
    ''' </summary>
    Public Property AppInstallIsNotDetected As Boolean
        Get
            Return _appInstallIsNotDetected
        End Get
        Private Set(value As Boolean)
            _appInstallIsNotDetected = value
        End Set
    End Property

    Public ReadOnly Property Results As SmartyResults
        Get
            Return _results
        End Get
    End Property

    ''' <summary>
    ''' Parent path of the detected Uninstall entry without the hive prefix, for example
    ''' SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall.
    ''' </summary>
    Public Property SnapshotAppRegKey As String = ""

#End Region

#Region "Public vars"

    ' Reg keys under these keys aren't scanned
    Private ReadOnly _noRegscanExceptionKeys As List(Of String) = New List(Of String) From {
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

    ''' <summary>
    ''' Holds paths added by AddResultToRootNode when a file result no longer exists on disk.
    ''' Duplicates are refused, and TerminateOperation empties the list.
    ''' </summary>
    Private excludeList As List(Of String)
    Private _newRegKeys As List(Of String)
    Private _newRegValues As List(Of String)
    ''' <summary>
    ''' Holds one watcher per fixed drive. StartMonitor allocates it with one spare slot, and
    ''' StopMonitor skips slots left empty.
    ''' </summary>
    Private _fsWatcher() As IO.FileSystemWatcher
    ''' <summary>
    ''' Set once StartMonitor has run, so TerminateOperation knows there are watchers to stop.
    ''' </summary>
    Private _anotherConfig As Boolean
    Private _rootNode As Node
    ''' <summary>
    ''' Maps a relative path to its hive. It is built on the first MakeSnapshot call and then
    ''' reused, so both snapshots walk the same roots and the set difference in CompareShots
    ''' compares like with like.
    ''' </summary>
    Private _registryEnumRoots As Dictionary(Of String, RegistryClasses)

    Public Property SnapshotAppRootRegKey As RegistryClasses
        Get
            Return _snapshotAppRootRegKey
        End Get
        Set(Value As RegistryClasses)
            _snapshotAppRootRegKey = Value
        End Set
    End Property

    ''' <summary>
    ''' Creates the list on first use and ignores an entry that is already present, so repeated
    ''' calls for the same path leave a single copy.
    ''' </summary>
    Public Sub AddToExcludeList(excludeString As String)
        Try
            If excludeList Is Nothing Then
                excludeList = New List(Of String)
            End If
            If Not excludeList.Contains(excludeString) Then
                excludeList.Add(excludeString)
            End If
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Sub RemoveFromExludeList(ExcludeString As String)
        Try
            If excludeList Is Nothing Then
                Return
            End If
            If excludeList.Contains(ExcludeString) Then
                excludeList.Remove(ExcludeString)
            End If
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Looks for &lt;snapshots directory&gt;\&lt;appKey&gt;.snp, the path SaveSnapshotLog stores in
    ''' SnapshotFile. If the check throws, the error is logged and the function falls through to its
    ''' default value, False.
    ''' </summary>
    Public Shared Function IsSnapshotAvailable(appKey As String) As Boolean
        Try
            Return IO.File.Exists(SmartySettings.SmartySnapshotsDirectory + "\" + appKey + ".snp")
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Function

#End Region

#Region "Node images"

    Private Shared _myComputerImage As Image
    Private Shared _fileSystemImage As Image
    Private Shared _registryImage As Image
    Private Shared _servicesImage As Image
    Private Shared _folderImage As Image
    Private Shared _folderDetectedImage As Image
    Private Shared _fileDetectedImage As Image
    Private Shared _driveImage As Image
    Private Shared _driveSystemImage As Image

#End Region

#Region "Initialize nodes"

    ''' <summary>
    ''' Builds a detached tree with registry at index 0, files at 1 and services at 2.
    ''' AddResultToRootNode addresses the category nodes by exactly these indices.
    ''' </summary>
    Public Sub InitRootNode()
        InitNodeImages()

        Try

            _rootNode = New Node With {.Text = My.Resources.My_Computer, .Expanded = True, .Image = _myComputerImage}
            Dim registryNode As New Node With {.Text = My.Resources.Registry, .Expanded = True, .Image = _registryImage}
            _rootNode.Nodes.Add(registryNode)
            Dim filesNode As New Node With {.Text = My.Resources.Files, .Expanded = True, .Image = _fileSystemImage}
            _rootNode.Nodes.Add(filesNode)
            Dim servicesNode As New Node With {.Text = My.Resources.Services, .Expanded = True, .Image = DpiScaler.GetImage("analyze_services", UiImageSize.Tiny_16)}
            _rootNode.Nodes.Add(servicesNode)

        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the node images once per process, guarded by _myComputerImage; later calls do nothing.
    ''' </summary>
    Private Shared Sub InitNodeImages()

        If _myComputerImage Is Nothing Then
            _myComputerImage = DpiScaler.GetImage("computer", UiImageSize.Tiny_16)
            _registryImage = DpiScaler.GetImage("tools_reg_backup", UiImageSize.Tiny_16)
            _fileSystemImage = DpiScaler.GetImage("file_system", UiImageSize.Tiny_16)
            _servicesImage = DpiScaler.GetImage("analyze_services", UiImageSize.Tiny_16)
            _folderImage = DpiScaler.GetImage("analyze_folder", UiImageSize.Tiny_16)
            _folderDetectedImage = DpiScaler.GetImage("analyze_folder_detected", UiImageSize.Tiny_16)
            _fileDetectedImage = DpiScaler.GetImage("analyze_file_detected", UiImageSize.Tiny_16)
            _driveImage = DpiScaler.GetImage("drive", UiImageSize.Tiny_16)
            _driveSystemImage = DpiScaler.GetImage("system_drive", UiImageSize.Tiny_16)
        End If
    End Sub

    ''' <summary>
    ''' Builds the AdvTree with two hidden columns sized 60/40, the second stretching to fill. The
    ''' root is named ROOT, and its children are files, registry and services in that order.
    ''' </summary>
    Public Shared Sub InitSnapshotTree(myAdvTree As AdvTree)
        Try
            InitNodeImages()
            myAdvTree.Nodes.Clear()
            myAdvTree.Columns.Clear()
            ' Add columns
            Dim col1 As New ColumnHeader(My.Resources.Detected_Changes)
            col1.Width.Relative = 60
            Dim col2 As New ColumnHeader(My.Resources.Value)
            col2.Width.Relative = 40
            col2.StretchToFill = True
            myAdvTree.Columns.Add(col1)
            myAdvTree.Columns.Add(col2)
            myAdvTree.ColumnsVisible = False
            ' Add root node
            Dim rootNode As New Node With {.Text = My.Resources.My_Computer, .Expanded = True, .Name = "ROOT", .Image = _myComputerImage}
            myAdvTree.Nodes.Add(rootNode)
            ' Add category nodes
            Dim filesNode As New Node With {.Text = My.Resources.Files, .Expanded = True, .Image = _fileSystemImage}
            myAdvTree.Nodes(0).Nodes.Add(filesNode)
            Dim regNode As New Node With {.Text = My.Resources.Registry, .Expanded = True, .Image = _registryImage}
            myAdvTree.Nodes(0).Nodes.Add(regNode)
            Dim servicesNode As New Node With {.Text = My.Resources.Services, .Expanded = True, .Image = _servicesImage}
            myAdvTree.Nodes(0).Nodes.Add(servicesNode)
            myAdvTree.Refresh()
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#Region "Old => New Snapshot LOG format conversion"

    ''' <summary>
    ''' Returns True if OLD snapshot log file format.
    ''' </summary>
    ''' <param name="snapshotLogFile">Snapshot log file to check.</param>
    Public Shared Function IsOldSnapshotFormat(snapshotLogFile As String) As Boolean
        ' Only the first line decides the format. An old log starts with a registry path (HKEY...)
        ' or with a drive path whose second character is the colon, as in C:\dir. There is no Try
        ' block here, so read errors reach the caller.
        Using sr = New IO.StreamReader(snapshotLogFile)
            Dim line = sr.ReadLine()
            Return line.StartsWith("HKEY") OrElse line.Substring(1, 1) = ":"
        End Using
    End Function

    ''' <summary>
    ''' The file is rewritten in place through ToFile only when the conversion produced results, so
    ''' an empty conversion leaves the old file as it was.
    ''' </summary>
    Public Shared Function ConvertToNewSnapshotFormat(snapshotLogFile As String, app As SmartyApp) As SmartyResults
        Dim res = OldSnapshotToSmartyResults(snapshotLogFile, app)
        If res IsNot Nothing AndAlso res.HasAnyResults Then
            res.ToFile(snapshotLogFile)
        End If
        Return res
    End Function

    ''' <summary>
    ''' Reads each non-empty line. File lines and most registry lines are added unchanged, while
    ''' lines under an existing service key are rewritten as service strings. Any exception ends the
    ''' loop, and whatever was gathered so far is returned.
    ''' </summary>
    Private Shared Function OldSnapshotToSmartyResults(snapshotLogFile As String, app As SmartyApp) As SmartyResults
        Dim res As New SmartyResults(app)
        Try
            For Each strEntry As String In IO.File.ReadAllLines(snapshotLogFile).Where(Function(strEntry1 As String) strEntry1 <> "")
                ' Characters 1 and 2 equal ":\" only for drive paths such as C:\dir, so these
                ' lines are file results.
                If strEntry.Substring(1, 2) = ":\" Then
                    res.AddSnapshotString(strEntry)
                    Continue For
                End If
                ' The value part is cut off so the service test and lookup use the key path. For
                ' example,
                ' HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\foo\VALUENEXT>Start becomes
                ' ...\Services\foo.
                Dim key = strEntry
                If key.Contains("\VALUENEXT>") Then
                    key = key.Substring(0, key.IndexOf("\VALUENEXT>", StringComparison.Ordinal))
                End If
                'HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\sypdrvmg
                If key.ToLower().Contains("SYSTEM\CurrentControlSet\Services".ToLower()) Then
                    Dim path = key
                    ' The registry calls take the hive and the relative path separately, so the
                    ' HKLM prefix is removed.
                    path = path.Replace("HKEY_LOCAL_MACHINE\", "")
                    If SmartyRegistry.KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, path) Then
                        Dim dispName As String = ""
                        Dim imgPath As String
                        ' A service key that has no DisplayName value is dropped altogether rather
                        ' than kept as a plain key.
                        If SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "DisplayName", "", False) Is Nothing Then
                            Continue For
                        End If
                        dispName = SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "DisplayName", "", False).ToString()
                        ' An empty DisplayName leaves the service node with the application's
                        ' name.
                        If dispName Is Nothing = True Or dispName = "" Then
                            dispName = app.Name
                        End If
                        imgPath = SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "ImagePath", "", False).ToString()
                        ' An entry with an empty ImagePath is dropped. Otherwise the line becomes,
                        ' for example, "Foo
                        ' Service[SRV]C:\foo.exe[SRVKEY]SYSTEM\CurrentControlSet\Services\foo",
                        ' the format AddResultToRootNode parses. If the key no longer exists, the
                        ' original line is kept.
                        If imgPath Is Nothing = True Or imgPath = "" Then
                            Continue For
                        Else
                            strEntry = dispName + "[SRV]" + imgPath + "[SRVKEY]" + path
                        End If
                    End If
                End If
                res.AddSnapshotString(strEntry)
            Next
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return res
    End Function

#End Region

#Region "Public functions for result parsing"

    Public Function FormatEntry(entry As String) As String
        Try
            If entry.Contains(":\") And
               (entry.Contains("HKEY_LOCAL_MACHINE") Or entry.Contains("HKEY_CURRENT_USER") Or entry.Contains("HKEY_CLASSES_ROOT") Or entry.Contains("HKEY_USERS")) Then
                ' Everything from the character before the first ":\" to the end of the string is
                ' treated as the embedded path.
                Dim drive As String = entry.Substring(entry.IndexOf(":\", StringComparison.Ordinal) - 1)
                Dim newdrive As String = ""
                newdrive = drive.Replace(":\", "#").Replace("\", "@")
                entry = entry.Replace(drive, newdrive)
            End If

            ' For a value name that has backslashes but no drive, such as VALUENEXT>a\b, only the
            ' text from the marker onward is encoded, giving VALUENEXT>a@b. The key path before it
            ' keeps its real separators.
            If entry.Contains("VALUENEXT>") AndAlso entry.Substring(entry.IndexOf("VALUENEXT>", StringComparison.Ordinal)).Contains("\") Then
                entry = entry.Substring(0, entry.IndexOf("VALUENEXT>", StringComparison.Ordinal)) + entry.Substring(entry.IndexOf("VALUENEXT>", StringComparison.Ordinal)).Replace("\", "@")
            End If
            Return entry
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
            Return entry
        End Try
    End Function

    ''' <summary>
    ''' Expects the layout built by InitRootNode. A service string becomes one node under services.
    ''' Any other string is split on "\", and each segment becomes a node named by its accumulated
    ''' path. Existing nodes are reused so shared prefixes merge, and only the last segment gets a
    ''' checked box.
    ''' </summary>
    Public Sub AddResultToRootNode(ByVal rootNode As Node, ByVal ResultString As String, ByVal bFileSystemEntries As Boolean)
        Try
            If bFileSystemEntries Then
                ' A file-system result that no longer exists as a directory or a file is recorded
                ' in the exclude list and is not shown.
                If Not IO.Directory.Exists(ResultString) Then
                    If Not IO.File.Exists(ResultString) Then
                        AddToExcludeList(ResultString)
                        Return
                    End If
                End If
            End If
            If ResultString.Contains("[SRV]") Then
                Dim srvname As String = ResultString.Substring(0, ResultString.IndexOf("[SRV]", StringComparison.Ordinal))
                ' The offsets +8 and +5 skip the [SRVKEY] and [SRV] markers. For
                ' "Foo[SRV]C:\foo.exe[SRVKEY]SYSTEM\...\foo", srvname is Foo and RegKey is the
                ' text after [SRVKEY]. ImgPath is what follows [SRV] once [SRVKEY] and RegKey are
                ' removed, giving C:\foo.exe.
                Dim RegKey As String = ResultString.Substring(ResultString.IndexOf("[SRVKEY]", StringComparison.Ordinal) + 8)
                Dim ImgPath As String = ResultString.Substring(ResultString.IndexOf("[SRV]", StringComparison.Ordinal) + 5)
                ImgPath = ImgPath.Replace("[SRVKEY]" + RegKey, "")
                ' Service nodes are named display name plus [SRV], the same as in GetServiceNode,
                ' so a repeated display name is shown only once.
                If rootNode.Nodes(2).Nodes.Find(srvname + "[SRV]", True).Length > 0 Then
                    Return
                End If
                Dim imgPathCell = New Cell(ImgPath)
                Dim servicenode As New Node With {.Name = srvname + "[SRV]"}
                servicenode.Cells.Add(imgPathCell)
                servicenode.Image = _servicesImage
                servicenode.CheckBoxStyle = eCheckBoxStyle.CheckBox
                servicenode.CheckBoxVisible = True
                servicenode.Checked = True
                servicenode.Text = srvname
                rootNode.Nodes(2).Nodes.Add(servicenode)
                Return
            End If
            Dim arResultEntries() As String = ResultString.Split("\"c)
            Dim sCurRoot As String = String.Empty
            Dim entryIndex As Integer = -1
            For Each strEntry As String In arResultEntries
                entryIndex += 1
                ' Cancellation is checked for each segment, so a long path can stop partway; nodes
                ' already added stay in the tree.
                If _terminated Then
                    Return
                End If
                Dim bSkipEntry = False
                Dim bIsLastEntry = (entryIndex = arResultEntries.Length - 1)

                Dim newnode As New Node()
                Dim NodePath As String = String.Empty

                ' Node names hold decoded paths, with # turned into :\ and @ into \. For example,
                ' the segments C: and foo give the names C: and C:\foo.
                If sCurRoot = "" Then
                    NodePath = strEntry.Replace("#", ":\").Replace("@", "\")
                Else
                    NodePath = sCurRoot + "\" + strEntry.Replace("#", ":\").Replace("@", "\")
                End If

                Dim fullPath As String = String.Empty
                fullPath = NodePath
                ' In file entries a ">" is read as a path separator for the disk checks below,
                ' while the node name keeps it.
                If bFileSystemEntries AndAlso fullPath.Contains(">") Then
                    fullPath = fullPath.Replace(">", "\")
                End If

                newnode.Name = NodePath
                Dim entryCurNode As String = strEntry
                ' For a registry value segment, the node text is the value name, shown as
                ' (Default) when the name is empty. The second column shows the value's current
                ' data read from the live registry.
                If Not bFileSystemEntries And entryCurNode.Contains("VALUENEXT>") Then
                    Dim value As String = ""
                    Dim mydata As String = ""
                    value = entryCurNode.Substring(entryCurNode.IndexOf("VALUENEXT>", StringComparison.Ordinal))
                    value = value.Replace("VALUENEXT>", "")
                    If value = "" Then
                        value = "(Default)"
                    End If
                    ' The hive is parsed from the first segment of the whole result string, for
                    ' example HKEY_CURRENT_USER.
                    Dim RootKey As RegistryClasses = SmartyRegistry.GetHKEYFromString(ResultString.Substring(0,
                        ResultString.IndexOf("\", StringComparison.Ordinal)))
                    Dim SubKey As String = ""
                    SubKey = ResultString.Substring(ResultString.IndexOf("\", StringComparison.Ordinal) + 1)
                    SubKey = SubKey.Substring(0, SubKey.IndexOf("VALUENEXT>", StringComparison.Ordinal))
                    entryCurNode = value.Replace("#", ":\").Replace("@", "\")
                    ' (Default) is only a display label. The registry read uses the empty name
                    ' that denotes the default value.
                    If value = "(Default)" Then
                        value = ""
                    End If

                    mydata = SmartyUtils.ObjectToString(SmartyRegistry.GetRegValue(RootKey, SubKey, value, "", False))
                    Dim celregval As New Cell(mydata)
                    newnode.Cells.Add(celregval)
                    newnode.Image = _fileDetectedImage
                    newnode.CheckBoxStyle = eCheckBoxStyle.CheckBox
                    newnode.CheckBoxVisible = True
                    newnode.Checked = True
                ElseIf Not bFileSystemEntries Then
                    ' For registry key segments, only the last segment is the detected item with a
                    ' checked box; its ancestors get plain folder images.
                    If bIsLastEntry Then
                        newnode.CheckBoxStyle = eCheckBoxStyle.CheckBox
                        newnode.Checked = True
                        newnode.CheckBoxVisible = True
                        newnode.Image = _folderDetectedImage
                    Else
                        newnode.Image = _folderImage
                    End If
                ElseIf bFileSystemEntries Then
                    ' A segment containing a colon is the drive, for example C: from C:\foo. It
                    ' gets the system-drive image when it equals the first two characters of the
                    ' Windows folder path.
                    If entryCurNode.Contains(":") Then
                        Dim curdrive As String = Library.SpecialFolders.Windows
                        curdrive = curdrive.Substring(0, 2)
                        If entryCurNode = curdrive Then
                            newnode.Image = _driveSystemImage
                        Else
                            newnode.Image = _driveImage
                        End If
                    ElseIf IO.Directory.Exists(fullPath) Then
                        If bIsLastEntry Then
                            Dim dumCell As New Cell("...")
                            newnode.Cells.Add(dumCell)
                            newnode.CheckBoxStyle = eCheckBoxStyle.CheckBox
                            newnode.Checked = True
                            newnode.CheckBoxVisible = True
                            newnode.Image = _folderDetectedImage
                        Else
                            newnode.Image = _folderImage
                        End If
                    ElseIf IO.File.Exists(fullPath) Then
                        ' A file shows its size, formatted by SmartyFiles.FormatByteSize, in the
                        ' second column.
                        Dim fi As New IO.FileInfo(fullPath)
                        Dim filesize As Long = fi.Length
                        Dim formattedSize As String = ""
                        Dim sizeCell As New Cell(SmartyFiles.FormatByteSize(filesize, formattedSize))
                        newnode.Cells.Add(sizeCell)
                        If bIsLastEntry Then
                            newnode.Image = _fileDetectedImage
                            newnode.CheckBoxStyle = eCheckBoxStyle.CheckBox
                            newnode.Checked = True
                            newnode.CheckBoxVisible = True
                        Else
                            newnode.Image = _fileSystemImage
                        End If
                    Else
                        ' A segment that is neither a drive, a directory nor a file is skipped,
                        ' and sCurRoot is not extended with it.
                        bSkipEntry = True
                    End If
                End If
                If Not bSkipEntry Then
                    entryCurNode = entryCurNode.Replace("#", ":\").Replace("@", "\")
                    newnode.Text = entryCurNode

                    ' Nodes without a checkbox are ancestors, so they are expanded to keep the
                    ' detected items below them visible.
                    If Not newnode.CheckBoxVisible Then newnode.Expanded = True

                    Dim ReAddNode() As Node
                    ReAddNode = rootNode.Nodes.Find(NodePath, True)
                    Dim parentNodes() As Node
                    parentNodes = rootNode.Nodes.Find(sCurRoot, True)
                    ' A new node goes under the node named sCurRoot. For the first segment it goes
                    ' under the registry category (index 0) or the files category (index 1). It is
                    ' added only when that parent is found.
                    If ReAddNode.Length = 0 AndAlso parentNodes.Length > 0 Then
                        If sCurRoot <> "" Then
                            parentNodes(0).Nodes.Add(newnode)
                        Else
                            If Not bFileSystemEntries Then
                                rootNode.Nodes(0).Nodes.Add(newnode)
                            Else
                                rootNode.Nodes(1).Nodes.Add(newnode)
                            End If
                        End If
                    ElseIf ReAddNode.Length > 0 Then
                        If Not ReAddNode(0).CheckBoxVisible Then
                            If bIsLastEntry Then
                                If IO.Directory.Exists(fullPath) OrElse IO.File.Exists(fullPath) Then
                                    Dim dumCell As New Cell("...")
                                    ReAddNode(0).Cells.Add(dumCell)
                                End If
                                ReAddNode(0).CheckBoxStyle = eCheckBoxStyle.CheckBox
                                ReAddNode(0).Checked = True
                                ReAddNode(0).CheckBoxVisible = True
                                ReAddNode(0).Image = _fileDetectedImage
                            End If
                        End If
                    End If
                    ' sCurRoot accumulates the raw segments and serves as the parent's name when
                    ' the next segment is placed.
                    If sCurRoot = "" Then
                        sCurRoot = strEntry
                    Else
                        sCurRoot = sCurRoot + "\" + strEntry
                    End If
                End If
            Next
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a service node shaped like the one in AddResultToRootNode, with the image path column
    ''' and the same [SRV] name, plus a DataKey holding the result Id.
    ''' </summary>
    Private Shared Function GetServiceNode(result As ServiceResult) As Node
        Dim dispName As String = result.DisplayName
        Dim imagePath As String = result.ImagePath

        Dim imgPathCell = New Cell(imagePath)
        Dim serviceNode As New Node()
        With serviceNode
            .Name = dispName + "[SRV]"
            .Cells.Add(imgPathCell)
            .Image = _servicesImage
            .CheckBoxStyle = eCheckBoxStyle.CheckBox
            .CheckBoxVisible = True
            .Checked = True
            .Text = dispName
            .DataKey = result.Id
        End With
        Return serviceNode
    End Function

#End Region

#Region "Public functions for snapshot results parsing"

    ''' <summary>
    ''' Writes Results under the app key name and stores the full path in the snapshots directory in
    ''' SnapshotFile. Errors are only logged.
    ''' </summary>
    Public Sub SaveSnapshotLog()
        Try
            Results.ToFile(SnapshotAppKey + ".snp")
            SnapshotFile = SmartySettings.SmartySnapshotsDirectory + "\" + SnapshotAppKey + ".snp"

        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#Region "Public sub FULL process RegScan"

    ''' <summary>
    ''' Entry strings are hive\path for keys and hive\path\VALUENEXT&gt;name for values.
    ''' </summary>
    Private _snapshotFirst As List(Of String)
    Private _snapshotSecond As List(Of String)
    ''' <summary>
    ''' Set by TerminateOperation and checked by the scan loops and by CompareShots. Only the
    ''' constructor clears it, so one instance covers one snapshot-and-compare cycle.
    ''' </summary>
    Private _terminated As Boolean
    Private _afterUninstallSnapshotSuccess As Boolean

    Public Sub New()
        _comparedPercents = 0
        _snapshotAppName = String.Empty
        _snapshotAppKey = String.Empty
        _snapshotFile = String.Empty
        _appInstallIsNotDetected = False
        _afterUninstallSnapshotSuccess = False
        _anotherConfig = False
        _results = New SmartyResults(Nothing)
        _keysProccessed = 0
        excludeList = New List(Of String)
        _terminated = False
        ComparedPercents = 0
    End Sub

#Region "Comparing snapshots"

    ''' <summary>
    ''' Needs both snapshots. The results are the entries present only in the second list, meaning
    ''' keys and values created in between; entries that were deleted are not reported.
    ''' </summary>
    Public Sub CompareShots()
        Dim csResults As New List(Of String)
        Try
            Comparing = True
            ComparedPercents = 0

            RaiseEvent ComparisonStarted(Me)

            Try
                ' Except returns second minus first with duplicates removed. If a snapshot list is
                ' Nothing, the exception is swallowed and the comparison continues with no
                ' registry results.
                csResults = (_snapshotSecond.Except(_snapshotFirst)).ToList()
            Catch ex As Exception
                csResults = New List(Of String)
            End Try
            Dim addedServices As New List(Of String)
            For Each resultEntry As String In csResults
                If _terminated Then
                    Comparing = False
                    RaiseEvent ComparisonFinished(Me, _terminated)
                    Return
                End If
                ' The entry is split at its first backslash: the part before it is the hive name
                ' and the rest is the key path.
                Dim reg = SmartyRegistry.GetHKEYFromString(resultEntry.Substring(0, resultEntry.IndexOf("\", StringComparison.Ordinal)))
                Dim key = resultEntry.Substring(resultEntry.IndexOf("\", StringComparison.Ordinal) + 1)

                Dim bIsKey = Not key.Contains("\VALUENEXT>")
                Dim value As String = String.Empty
                Dim valueData As String = String.Empty

                If Not bIsKey Then
                    ' For example, SOFTWARE\Foo\VALUENEXT>Path gives the value Path and the key
                    ' SOFTWARE\Foo. The data is read now, so it reflects the registry at compare
                    ' time.
                    value = key.Substring(key.IndexOf("\VALUENEXT>", StringComparison.Ordinal)).Replace("\VALUENEXT>", String.Empty)
                    key = key.Substring(0, key.IndexOf("\VALUENEXT>", StringComparison.Ordinal))
                    valueData = SmartyUtils.ObjectToString(SmartyRegistry.GetRegValue(reg, key, value, "", False))
                End If

                'make services result
                If (key.StartsWith("SYSTEM\CurrentControlSet\Services", StringComparison.InvariantCultureIgnoreCase)) Then
                    ' arr(3) is the service name; SYSTEM\CurrentControlSet\Services\foo\Parameters
                    ' gives foo. Fewer than four parts means the Services key itself, which is
                    ' skipped.
                    Dim arr = key.Split(New String() {"\"}, StringSplitOptions.RemoveEmptyEntries)
                    If arr.Length < 4 Then Continue For
                    Dim serviceName = arr(3)
                    ' Each service is reported once, and later keys and values under it are
                    ' dropped.
                    If (addedServices.Contains(serviceName)) Then
                        'if it is a value contained by service
                        Continue For
                    End If
                    addedServices.Add(serviceName)
                    _results.Add(New ServiceResult("SYSTEM\CurrentControlSet\Services\" + serviceName))
                Else
                    _results.Add(reg, key, value, valueData, bIsKey, False)
                End If

                ' The first new Uninstall subkey (a key, not a value) met while SnapshotAppKey is
                ' still empty identifies the application. When several appear, the enumeration
                ' order of the difference decides which one wins.
                If (String.IsNullOrEmpty(SnapshotAppKey) AndAlso SmartyUtils.ContainsNoCase(resultEntry, "microsoft\windows\currentversion\uninstall\")) And
                Not resultEntry.Contains("\VALUENEXT>") Then
                    SnapshotAppRootRegKey = RegistryClasses.HKEY_LOCAL_MACHINE
                    If resultEntry.StartsWith("HKEY_CURRENT_USER", StringComparison.InvariantCultureIgnoreCase) Then SnapshotAppRootRegKey = RegistryClasses.HKEY_CURRENT_USER
                    If resultEntry.StartsWith("HKEY_USERS", StringComparison.InvariantCultureIgnoreCase) Then SnapshotAppRootRegKey = RegistryClasses.HKEY_USERS
                    ' For example,
                    ' HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\Foo
                    ' gives the root HKLM, SnapshotAppKey Foo and SnapshotAppRegKey
                    ' SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall.
                    SnapshotAppKey = resultEntry.Substring(resultEntry.LastIndexOf("\", StringComparison.Ordinal) + 1)
                    SnapshotAppRegKey = resultEntry.Substring(0, resultEntry.LastIndexOf("\", StringComparison.Ordinal)).Replace(SnapshotAppRootRegKey.ToString() + "\", String.Empty)
                    If Not String.IsNullOrEmpty(SnapshotAppKey) Then
                        SnapshotAppName = SmartyRegistry.GetRegValue(SnapshotAppRootRegKey, SnapshotAppRegKey + "\" + SnapshotAppKey, "DisplayName", "", False).ToString()
                        ' When the key has no display name, the key name itself is used as the
                        ' application name.
                        If String.IsNullOrEmpty(SnapshotAppName) Then
                            SnapshotAppName = SnapshotAppKey
                        End If
                    End If
                End If
            Next

            ' The application is attached only after the loop, because the Uninstall key can
            ' appear anywhere in the results.
            _results.Application = New SmartyApp(SnapshotAppRootRegKey, SnapshotAppRegKey, SnapshotAppKey, SnapshotAppName, String.Empty)
            AppInstallIsNotDetected = String.IsNullOrEmpty(SnapshotAppKey)
            Comparing = False
            SaveSnapshotLog()
            RaiseEvent ComparisonFinished(Me, _terminated)
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            csResults?.Clear()
            ' The Finally block runs on every path, including the cancelled return. It stops the
            ' watchers if they were started, empties the snapshot lists and sets _terminated.
            TerminateOperation()
            GC.Collect()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Can also be called from outside to cancel a running scan; the loops see _terminated at their
    ''' next key, value or segment.
    ''' </summary>
    Public Sub TerminateOperation()
        Try
            _terminated = True
            If _anotherConfig Then
                StopMonitor()
            End If
            _snapshotFirst?.Clear()
            _snapshotSecond?.Clear()
            excludeList?.Clear()
            _newRegKeys?.Clear()
            _newRegValues?.Clear()
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#Region "Registry scan methods"

    ''' <summary>
    ''' Raises SnapshotTaken with afterSnapshot False, unless a second snapshot has already run on
    ''' this instance.
    ''' </summary>
    Public Sub MakeSnapshot1()
        Try
            _keysProccessed = 0
            _snapshotFirst?.Clear()
            _snapshotFirst = MakeSnapshot()
            RaiseEvent SnapshotTaken(Me, _afterUninstallSnapshotSuccess, _terminated)
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Sub MakeSnapshot2()
        Try
            ' The watchers are stopped before the second pass, so file events come only from the
            ' time between the snapshots.
            StopMonitor()
            _afterUninstallSnapshotSuccess = True
            _keysProccessed = 0
            _snapshotSecond?.Clear()
            _snapshotSecond = MakeSnapshot()
            RaiseEvent SnapshotTaken(Me, _afterUninstallSnapshotSuccess, _terminated)
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Walks HKLM\SOFTWARE, HKLM\SYSTEM\CurrentControlSet\Services and HKU\&lt;sid&gt;\SOFTWARE for
    ''' each SID from LeftoverScanner.GetUserSids. The ConcurrentDictionary serves as a thread-safe
    ''' set: its Boolean values are never read, and TryAdd drops duplicates.
    ''' </summary>
    Private Function MakeSnapshot() As List(Of String)
        Dim res As ConcurrentDictionary(Of String, Boolean) = New ConcurrentDictionary(Of String, Boolean)()
        Try
            If (_registryEnumRoots Is Nothing OrElse Not _registryEnumRoots.Any()) Then
                _registryEnumRoots = New Dictionary(Of String, RegistryClasses) From {{"SOFTWARE", RegistryClasses.HKEY_LOCAL_MACHINE},
                                                                                      {"SYSTEM\CurrentControlSet\Services", RegistryClasses.HKEY_LOCAL_MACHINE}}
                For Each userSid In LeftoverScanner.GetUserSids()
                    _registryEnumRoots.Add(userSid + "\SOFTWARE", RegistryClasses.HKEY_USERS)
                Next
            End If

            ' Up to five roots are walked in parallel, and each root's recursion stays on one
            ' thread. Cancellation stops new roots from being scheduled.
            Parallel.ForEach(_registryEnumRoots, New ParallelOptions() With {.MaxDegreeOfParallelism = 5},
                Sub(keyValue, state)
                    If _terminated Then
                        state.Stop()
                        Return
                    End If
                    EnumRegKeys(keyValue.Value, keyValue.Key, res)
                End Sub)
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        ' The root keys themselves are not in the result, only their descendants.
        Dim res1 = res.Keys.ToList()
        res.Clear()
        GC.Collect()
        Return res1
    End Function

    ''' <summary>
    ''' Walks depth-first: each child key is added, then its values, then its subtree. Exclusions
    ''' are tested on the key being entered, so an excluded key still appears as an entry (added by
    ''' its parent), but none of its values or descendants do.
    ''' </summary>
    Private Sub EnumRegKeys(rootKey As RegistryClasses, subKey As String, regResults As ConcurrentDictionary(Of String, Boolean))
        Dim arSubKeys As List(Of String) = Nothing
        Try
            If ExceptionChecker.RegItemIsException(rootKey, subKey, False, False) Then
                Return
            End If
            'We know which keys could be skipped.
            If _noRegscanExceptionKeys.Any(Function(s) s.Equals(subKey, StringComparison.InvariantCultureIgnoreCase)) Then
                Return
            End If

            arSubKeys = SmartyRegistry.EnumRegKeys(rootKey, subKey)
            If arSubKeys Is Nothing Then
                Return
            End If

            For Each regKey As String In arSubKeys
                System.Threading.Interlocked.Increment(_keysProccessed)
                ' On cancellation SnapshotTaken is raised from the worker thread, and it can be
                ' raised more than once as the recursion unwinds.
                If _terminated Then
                    RaiseEvent SnapshotTaken(Me, _afterUninstallSnapshotSuccess, _terminated)
                    Return
                End If
                Dim childSubKey As String
                If subKey <> "" Then
                    childSubKey = subKey + "\" + regKey 'Add the sub path
                Else
                    childSubKey = regKey
                End If

                ' For example, HKEY_LOCAL_MACHINE\SOFTWARE\Foo, with the hive taken from the enum
                ' name.
                Dim fullChildSubKey As String = rootKey.ToString() + "\" + childSubKey

                regResults.TryAdd(fullChildSubKey, False)

                EnumRegValues(rootKey, childSubKey, regResults)

                EnumRegKeys(rootKey, childSubKey, regResults)
            Next
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            arSubKeys?.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Produces entries such as HKEY_LOCAL_MACHINE\SOFTWARE\Foo\VALUENEXT&gt;Version. A value with
    ''' an empty name gives an entry ending in VALUENEXT&gt;, which AddResultToRootNode shows as
    ''' (Default).
    ''' </summary>
    Private Sub EnumRegValues(rootKey As RegistryClasses, subKey As String, regResults As ConcurrentDictionary(Of String, Boolean))
        Dim arValueList As List(Of String) = Nothing
        Dim curValue As String
        Try
            arValueList = SmartyRegistry.EnumRegValues(rootKey, subKey)
            If arValueList Is Nothing Then
                Return
            End If

            For Each regValue As String In arValueList
                Dim strResult As String
                If _terminated Then
                    RaiseEvent SnapshotTaken(Me, _afterUninstallSnapshotSuccess, _terminated)
                    Return
                End If
                curValue = regValue
                strResult = rootKey.ToString + "\" + subKey.ToString + "\VALUENEXT>" + curValue.ToString 'Add the Value Entryname

                regResults.TryAdd(strResult, False)
            Next

        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            arValueList?.Clear()
        End Try
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Returns the names of the fixed drives, each followed by ";", for example "C:\;D:\;". The
    ''' result is empty when there are none or when an error occurs.
    ''' </summary>
    Public Shared Function GetFixedDrivesString() As String
        Dim drivesString As String = String.Empty
        Try
            Dim di = IO.DriveInfo.GetDrives()
            Dim discDrives As IEnumerable(Of IO.DriveInfo) = di.Where(Function(d) d.DriveType = IO.DriveType.Fixed)
            Return discDrives.Aggregate(drivesString, Function(current, driveInfo) current + driveInfo.Name + ";")
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return drivesString
    End Function

#Region "Start FULL process FileSystem scan (Monitor)"

    ''' <summary>
    ''' Meant to run between the two snapshots. It creates the lists for new keys and values and one
    ''' recursive watcher per fixed drive that raises only Created events.
    ''' </summary>
    Public Sub StartMonitor()
        Try
            Dim drivesString = GetFixedDrivesString()
            Dim indx As Integer = 0
            _newRegKeys = New List(Of String)
            _newRegValues = New List(Of String)
            ' The trailing ";" is removed so that Split gives one item per drive. With a single
            ' drive the string has no ";" and the single-watcher branch runs.
            If drivesString.EndsWith(";") Then
                drivesString = drivesString.Substring(0, drivesString.Length - 1)
            End If
            If drivesString.Contains(";") Then

                Dim numberOfDrives As Integer = drivesString.Split(";"c).Count
                ' An upper bound of numberOfDrives gives one slot more than there are drives; for
                ' example, two drives give three slots, and the last stays Nothing.
                _fsWatcher = New IO.FileSystemWatcher((numberOfDrives + 1) - 1) {}
                Dim arDrives() As String = drivesString.Split(";"c)
                For Each strDrive As String In arDrives
                    AddFileWatcher(indx, strDrive)
                    indx += 1
                Next
            Else
                _fsWatcher = New IO.FileSystemWatcher(1) {}
                AddFileWatcher(0, drivesString)
            End If
            _anotherConfig = True
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub AddFileWatcher(index As Integer, path As String)
        Try
            ' Watching file names, directory names and creation times with IncludeSubdirectories
            ' catches new items anywhere on the drive.
            _fsWatcher(index) = New IO.FileSystemWatcher(path) With {
                .IncludeSubdirectories = True,
                .NotifyFilter = (IO.NotifyFilters.FileName Or IO.NotifyFilters.DirectoryName Or IO.NotifyFilters.CreationTime)
            }
            AddHandler _fsWatcher(index).Created, AddressOf OnCreated
            _fsWatcher(index).EnableRaisingEvents = True
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Disables and disposes each watcher slot that is not empty.
    ''' </summary>
    Public Sub StopMonitor()
        Try
            Dim i As Integer
            For i = 0 To _fsWatcher.Length - 1
                If _fsWatcher(i) IsNot Nothing Then
                    _fsWatcher(i).EnableRaisingEvents = False
                    _fsWatcher(i).Dispose()
                End If
            Next
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#Region "Private functions & Subs"

    ''' <summary>
    ''' Runs on the watcher's thread for each created item and adds it to Results as a file or a
    ''' directory. Items are skipped when they are the snapshot's own temp files, are on the
    ''' exclusion list, or, for files, sit in an excluded parent folder.
    ''' </summary>
    Private Sub OnCreated(sender As Object, e As IO.FileSystemEventArgs)
        Try
            Dim isDir = SmartyFiles.IsDirectory(e.FullPath)

            If ExceptionChecker.IsSnapshotException(e.FullPath) OrElse ' file is temp files of snapshot itself
               ExceptionChecker.FileItemIsException(e.FullPath, True, False) OrElse ' file itself IS excluded
               (Not isDir And ExceptionChecker.FileItemIsException(SmartyFiles.GetPath(e.FullPath, False), True, False)) Then ' file itself NOT excluded, but whole PARENT FOLDER is excluded
                Return
            End If

            ' The second argument of Results.Add is True for directories.
            If Not SmartyFiles.IsDirectory(e.FullPath) Then
                Results.Add(e.FullPath, False, False, "")
            Else
                Results.Add(e.FullPath, True, False, "")
            End If

        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing) : End Try
    End Sub

    ''' <summary>
    ''' Stores the first snapshot list as regshot.snp in the current directory, replacing any
    ''' earlier copy, and records the time in the LastSnapshotTime setting.
    ''' </summary>
    Private Sub SavePreSnapshot()
        Try
            If IO.File.Exists("regshot.snp") Then
                IO.File.Delete("regshot.snp")
            End If
            Serializer.SerializeObject("regshot.snp", _snapshotFirst)
            SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "LastSnapshotTime", DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString())
        Catch ex As Exception : ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region
End Class

End Namespace
