' Static file-system helpers that locate, size, resolve and remove files and folders, and that
' look up icons and shortcuts. InitSmartyFiles must run first, because it sets the
' invalid-character set that SanitizePath and IsValidPath depend on, along with the system drive
' letter, the recycle-bin switch and the list of fixed drives. Directory walks use the Win32
' FindFirstFile/FindNextFile pair, which fills a ConnectionItemStrategy record.
' GetFilesOrDirectories is the shared engine behind GetFiles and GetDirectories, and
' GetDirectorySize does the work for GetSizeOf. Path text taken from installers or shortcuts is
' cleaned by GetFilePathFromComplexPath, GetPathFromFile and CheckIfInstallPathIsValid, while
' RemoveFile honours the recycle-bin switch and judges success by whether the path still exists.
Imports System.Runtime.InteropServices
Imports AlteRix.Common
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Properties
Imports AlteRix.Serialization
Imports AlteRix.Strategies

Namespace AlteRix.Consumers
    Partial Public Class ListenerSingletonConsumer

        ''' <summary>
        ''' Returns the attribute bits of a path, or -1 when the path cannot be read or does not
        ''' exist. PathExists and IsDirectory use it so that a missing path yields a value rather
        ''' than an exception.
        ''' </summary>
        Private Declare Unicode Function GetFileAttributesW Lib "kernel32.dll" (ByVal lpFileName As String) As Integer

        ''' <summary>
        ''' Returns a handle to the icon at nIconIndex in a file. SearchForAppIcon only tests
        ''' whether the handle is positive and frees it at once with DestroyIcon.
        ''' </summary>
        Private Declare Auto Function ExtractIcon Lib "shell32.dll" (hInst As IntPtr, lpszExeFileName As String, nIconIndex As Integer) As IntPtr

        Private Declare Function DestroyIcon Lib "user32.dll" (hIcon As IntPtr) As Integer
        ''' <summary>
        ''' With nIcons set to 1, this fills the first slot of each array with a large and a small
        ''' icon handle and returns how many icons it extracted. ExtractIcons treats zero as
        ''' failure.
        ''' </summary>
        Private Declare Auto Function ExtractIconEx Lib "shell32.dll" (szFileName As String, nIconIndex As Integer, phiconLarge() As IntPtr, phiconSmall() As IntPtr, nIcons As UInteger) As UInteger
        Private Declare Function SHDefExtractIconW Lib "shell32.dll" (<MarshalAs(UnmanagedType.LPTStr)> ByVal pszIconFile As String, ByVal iIndex As Integer, ByVal uFlags As UInteger, ByRef phiconLarge As IntPtr, ByRef phiconSmall As IntPtr, ByVal nIconSize As UInteger) As Integer

        Public Declare Function FindClose Lib "kernel32.dll" (ByVal hFindFile As IntPtr) As Boolean

        ''' <summary>
        ''' Begins a directory search for a wildcard pattern and returns -1 on failure. The record
        ''' passed ByRef receives the first entry, and FindNextFile refills that same record for
        ''' each later entry until it returns False.
        ''' </summary>
        Private Declare Auto Function FindFirstFile Lib "kernel32.dll" (ByVal lpFileName As String, ByRef lpFindFileData As ConnectionItemStrategy) As IntPtr

        Private Declare Auto Function FindNextFile Lib "kernel32.dll" (ByVal hFindFile As IntPtr, ByRef lpFindFileData As ConnectionItemStrategy) As Boolean

        ''' <summary>
        ''' The fields follow the Win32 WIN32_FIND_DATA layout, so their order, the FILETIME members
        ''' and the fixed string sizes must not change or the native call fills the wrong fields. By
        ''' that layout the first field holds the attribute bits, _ThreadSerializer and
        ''' m_SchemaSerializer hold the high and low halves of the size, and wrapperIndexer holds
        ''' the entry name.
        ''' </summary>
        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
        Public Structure ConnectionItemStrategy
            Public _WatcherSerializer As UInteger
            Public _ParamsSerializer As System.Runtime.InteropServices.ComTypes.FILETIME
            Public configurationSerializer As System.Runtime.InteropServices.ComTypes.FILETIME
            Public _RegSerializer As System.Runtime.InteropServices.ComTypes.FILETIME
            Public _ThreadSerializer As UInteger
            Public m_SchemaSerializer As UInteger
            Public _ProcSerializer As UInteger
            Public m_SpecificationIndexer As UInteger
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> _
            Public wrapperIndexer As String
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=14)> _
            Public _CollectionIndexer As String
        End Structure

        Public Structure ModelCollectionDescriptor
            Public m_ItemIndexer As String
            Public _SingletonIndexer As Boolean
        End Structure

        ''' <summary>
        ''' GetLongPathName function returns the long path
        ''' for the specified short (8.3) form path  (for AnyCPU applications)
        ''' </summary>
        Private Declare Auto Function GetLongPathNameW Lib "kernel32.dll" (ByVal lpszShortPath As String, ByVal lpszLongPath As System.Text.StringBuilder, ByVal ByValcchBuffer As Integer) As Integer

        ''' <summary>
        ''' Root names of fixed drives, such as "C:\", filled by InitSmartyFiles; the value stays
        ''' Nothing until that runs.
        ''' </summary>
        Public Shared Property AvalaibleDrives As String()

        ''' <summary>
        ''' Starts as True, but InitSmartyFiles overwrites it from the stored setting and sets it to
        ''' False when the setting is missing or empty.
        ''' </summary>
        Private Shared _useRecycleBin As Boolean = True

        ''' <summary>
        ''' Filled once by InitSmartyFiles. SanitizePath and IsValidPath read it, so they throw or
        ''' return False while it is still Nothing.
        ''' </summary>
        Private Shared invalidPathChars As Char() = Nothing

        ''' <summary>
        ''' A single drive letter without the colon, taken from the system folder path; empty until
        ''' InitSmartyFiles runs.
        ''' </summary>
        Private Shared _systemDrive As String = String.Empty

        ''' <summary>
        ''' 1 GiB, 1 MiB and 1 KiB in bytes, in descending order. FormatByteSize pairs index i with
        ''' the unit label at the same index in FacadeCollection.m_InterceptorCollection, so the two
        ''' lists must stay aligned.
        ''' </summary>
        Private Shared ReadOnly sizeThresholds As Integer() = New Integer() {1073741824, 1048576, 1024}

        ''' <summary>
        ''' Matches a path that starts with a drive letter and colon, or with a backslash, followed
        ''' by either a single backslash or one or more backslash-led segments that avoid / : * ?
        ''' &lt; &gt; " and |.
        ''' </summary>
        Private Shared ReadOnly pathRegex As New System.Text.RegularExpressions.Regex("^(([a-zA-Z]\:)|(\\))(\\{1}|((\\{1})[^\\]([^/:*?<>""|]*))+)$")

        Public Shared _ContextCollection As Integer = 0

        Public Shared ReadOnly Property SystemDrive As String
            Get
                Return _systemDrive
            End Get
        End Property

        Public Shared Property UseRecycleBin As Boolean
            Get
                Return _useRecycleBin
            End Get
            Set(value As Boolean)
                _useRecycleBin = value
            End Set
        End Property

        ''' <summary>
        ''' Must be called before the path helpers, since SystemDrive, SanitizePath, IsValidPath and
        ''' RemoveFile read what it sets. Calling it again refreshes everything except the
        ''' invalid-character set, which is kept once it has been filled.
        ''' </summary>
        Public Shared Sub InitSmartyFiles()
            Dim systemPath As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
            If systemPath <> String.Empty Then
                ' For "C:\Windows\System32", the first character gives "C".
                _systemDrive = systemPath.Substring(0, 1)
            End If
            If invalidPathChars = Nothing Then
                invalidPathChars = IO.Path.GetInvalidPathChars()
            End If
            Dim recBinFiles = ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "UseRecycleBin")
            ' A missing or empty setting disables the recycle bin; otherwise the ToBool result of
            ' the setting decides.
            _useRecycleBin = Not String.IsNullOrEmpty(recBinFiles) AndAlso recBinFiles.ToBool()
            Dim drives As IO.DriveInfo() = IO.DriveInfo.GetDrives()
            ' Only fixed drives are kept; removable, network and optical drives are left out.
            AvalaibleDrives = (From d In drives Where d.DriveType = IO.DriveType.Fixed Select d.Name).ToArray()
        End Sub

        ''' <summary>
        ''' Extracts the icons.
        ''' </summary>
        ''' <param name="fileName">Name of the file.</param>
        ''' <param name="iconIndex">Index of the icon.</param>
        ''' <returns>Connection.</returns>
        Public Shared Function ExtractIcons(fileName As String, Optional iconIndex As Integer = 0) As Connection
            ' Stays Nothing unless at least one icon is extracted, so callers must check for
            ' Nothing.
            Dim output As Connection = Nothing
            Dim largeIconPtr As IntPtr() = {IntPtr.Zero}
            Dim smallIconPtr As IntPtr() = {IntPtr.Zero}
            Dim hr As UInteger, largeicon As Icon = Nothing, smallicon As Icon = Nothing
            Try
                hr = ExtractIconEx(fileName, iconIndex, largeIconPtr, smallIconPtr, 1)
                If hr > 0 Then
                    If largeIconPtr.Length > 0 AndAlso Not largeIconPtr(0).Equals(IntPtr.Zero) Then
                        ' Icon.FromHandle does not own the native handle, so a clone is taken. The
                        ' clone stays usable after the handles are released with DestroyIcon
                        ' below.
                        largeicon = DirectCast(System.Drawing.Icon.FromHandle(largeIconPtr(0)).Clone(), System.Drawing.Icon)
                    End If
                    If smallIconPtr.Length > 0 AndAlso Not smallIconPtr(0).Equals(IntPtr.Zero) Then
                        smallicon = DirectCast(System.Drawing.Icon.FromHandle(smallIconPtr(0)).Clone(), System.Drawing.Icon)
                    ElseIf largeicon IsNot Nothing Then
                        smallicon = largeicon
                    End If
                    If largeicon Is Nothing AndAlso smallicon IsNot Nothing Then
                        largeicon = smallicon
                    End If
                    If largeicon IsNot Nothing AndAlso smallicon IsNot Nothing Then
                        output = New Connection(largeicon, smallicon)
                    End If
                End If
                ' Every non-zero native handle is destroyed here, whether or not an Icon was built
                ' from it.
                If largeIconPtr IsNot Nothing Then
                    For Each largeicnptr In largeIconPtr
                        If Not largeicnptr.Equals(IntPtr.Zero) Then
                            DestroyIcon(largeicnptr)
                        End If
                    Next
                End If
                If smallIconPtr IsNot Nothing Then
                    For Each smallicnptr In smallIconPtr
                        If Not smallicnptr.Equals(IntPtr.Zero) Then
                            DestroyIcon(smallicnptr)
                        End If
                    Next
                End If
            Catch
            End Try
            Return output
        End Function

        ''' <summary>
        ''' Packs two sizes into one integer, with high in the upper 16 bits and low in the lower
        ''' 16. For example, low 32 and high 16 give 16 &lt;&lt; 16 = 1048576, plus 32, which is
        ''' 1048608.
        ''' </summary>
        Private Shared Function MAKEICONSIZE(low As Integer, high As Integer) As Integer
            Return high << 16 Or low And 65535
        End Function

        ''' <summary>
        ''' Shows a save dialog owned by the form, with overwrite confirmation, starting in the
        ''' folder given by StrategySingletonProducer.CompareWrapper. Returns the chosen path, or an
        ''' empty string unless the user confirms with OK.
        ''' </summary>
        Public Shared Function GetPathToSaveFile(owner As Form, ByVal fileName As String, ByVal filter As String) As String
            Using sfd As New SaveFileDialog()
                sfd.OverwritePrompt = True
                sfd.FileName = fileName
                sfd.Filter = filter
                sfd.RestoreDirectory = True
                sfd.InitialDirectory = StrategySingletonProducer.CompareWrapper()
                If sfd.ShowDialog(owner) <> DialogResult.OK Then
                    Return String.Empty
                End If
                Return sfd.FileName
            End Using
        End Function


        ''' <summary>
        ''' Turns a short (8.3) or comma-decorated path into a full path. Empty input gives an empty
        ''' string, and any exception returns the input as it stood at that point.
        ''' </summary>
        Public Shared Function ToLongPathName(ByVal shortName As String) As String
            Try
                If String.IsNullOrEmpty(shortName) Then
                    Return String.Empty
                End If
                Dim longNameString As String
                ' Icon references such as "C:\PROGRA~1\App\app.exe,0" carry extra comma-separated
                ' parts. The first part longer than four characters with ":\" at positions 1 and 2
                ' is kept; if no part qualifies, an empty string is returned.
                If shortName.Contains(",") Then
                    Dim arr As List(Of String) = shortName.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries).ToList()
                    If Not arr.Any() Then
                        Return String.Empty
                    End If
                    shortName = arr.FirstOrDefault(Function(p) p.Length > 4 AndAlso p.Substring(1, 2) = ":\")
                    If String.IsNullOrEmpty(shortName) Then
                        Return String.Empty
                    End If
                End If
                longNameString = IO.Path.GetFullPath(shortName)
                ' If the full path still has "~" after its first character, the parent folder is
                ' used, so the result is then a directory rather than the file. If the parent also
                ' has "~", the input (possibly trimmed) is returned unchanged.
                If longNameString.IndexOf("~", StringComparison.CurrentCultureIgnoreCase) > 0 Then
                    longNameString = IO.Path.GetDirectoryName(longNameString)
                    If longNameString.IndexOf("~", StringComparison.CurrentCultureIgnoreCase) > 0 Then
                        Return shortName
                    End If
                End If
                Return longNameString
            Catch ex As Exception
            End Try
            Return shortName
        End Function

        ''' <summary>
        ''' Gets the file system casing.
        ''' </summary>
        ''' <param name="pathToCheck">The path to check.</param>
        ''' <returns>String.</returns>
        Public Shared Function GetFileSystemCasing(ByVal pathToCheck As String) As String
            Try
                If Not IO.Path.IsPathRooted(pathToCheck) OrElse Not PathExists(pathToCheck) Then
                    Return pathToCheck
                End If
                pathToCheck = pathToCheck.TrimEnd(IO.Path.DirectorySeparatorChar)
                Dim filename As String = IO.Path.GetFileName(pathToCheck)
                ' Only a root such as "c:" has no file name after trimming; roots are returned
                ' upper-cased with the separator restored.
                If filename = String.Empty Then
                    Return pathToCheck.ToUpper & IO.Path.DirectorySeparatorChar
                End If
                Dim directoryname = IO.Path.GetDirectoryName(pathToCheck)
                directoryname = GetFileSystemCasing(directoryname)
                Dim directory As New IO.DirectoryInfo(directoryname)
                ' The name is passed as a search pattern, so the entry found carries its stored
                ' casing in FullName. If nothing matches, the input path is returned.
                Dim fileOrDirectory As IO.FileSystemInfo() = directory.GetFileSystemInfos(filename)
                If Not fileOrDirectory.Any() Then
                    Return pathToCheck
                End If
                Return fileOrDirectory.First().FullName
            Catch ex As Exception
                ' On failure, both the error and the path are logged, and the path is returned as
                ' it stood.
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
                AlgoSingletonProducer.Write(pathToCheck)
            End Try
            Return pathToCheck
        End Function

        ''' <summary>
        ''' Objects to byte array.
        ''' </summary>
        ''' <param name="_Object">The object.</param>
        ''' <returns>System.Byte[].</returns>
        Public Shared Function ObjectToByteArray(_Object As [Object]) As Byte()
            ' Serializes the object graph with BinaryFormatter into a byte array. The graph must
            ' be serializable; any failure is logged and yields Nothing.
            Try
                Dim mstream As New IO.MemoryStream()
                Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
                bf.Serialize(mstream, _Object)
                Return mstream.ToArray()
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Combines the low and high 32-bit halves of a file size into one 64-bit value. For high 1
        ''' and low 5, the result is 4294967296 + 5 = 4294967301. A negative low is shifted up by
        ''' 4294967296, so low -1 becomes 4294967295.
        ''' </summary>
        Private Shared Function Long2Size(longLow As Long, longHigh As Long) As Long
            Dim intNewLow As Int64
            Dim intMAXINT As Int64 = Int32.MaxValue
            intMAXINT = intMAXINT + Int32.MaxValue
            intMAXINT = intMAXINT + 1
            ' intMAXINT works out to 2147483647 + 2147483647 + 1 = 4294967295, so the high word is
            ' multiplied by one more, 4294967296.
            intNewLow = (intMAXINT + 1) * longHigh
            If longLow < 0 Then
                Return intNewLow + (intMAXINT + (longLow + 1))
            End If
            Return intNewLow + longLow
        End Function

        ''' <summary>
        ''' Adds the sizes of all files under a folder to outputSize, recursing into every
        ''' subfolder. pathToDirectory must end with a backslash, because "*.*" and child names are
        ''' appended directly.
        ''' </summary>
        Private Shared Sub GetDirectorySize(ByVal pathToDirectory As String, ByRef outputSize As Long)
            Dim f = New ConnectionItemStrategy()
            Dim h = FindFirstFile((pathToDirectory + "*.*"), f)
            ' -1 is the invalid-handle result of FindFirstFile; in that case nothing is added.
            If h.ToInt64 <> -1 Then
                Do
                    ' Errors on a single entry are swallowed, so one unreadable child does not
                    ' stop the walk.
                    Try
                        ' "." and ".." are skipped, so the walk never revisits the folder itself
                        ' or climbs to its parent.
                        If f.wrapperIndexer.ToString <> "." AndAlso f.wrapperIndexer.ToString <> ".." Then
                            If (f._WatcherSerializer And IO.FileAttributes.Directory) <> 0 Then
                                GetDirectorySize((pathToDirectory + f.wrapperIndexer.Trim & "\"), outputSize)
                            Else
                                ' Passes the low half, then the high half, of the entry's size
                                ' from the find record.
                                outputSize += Long2Size(f.m_SchemaSerializer, f._ThreadSerializer)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Loop While FindNextFile(h, f)
            End If
            FindClose(h)
        End Sub

        ''' <summary>
        ''' Shared engine for GetFiles and GetDirectories; it adds full paths of files or
        ''' directories, as chosen by type, to output. A subfolder is walked when recurse is set and
        ''' either depth is 0 (no limit) or currentDepth is below depth. Subfolders are listed only
        ''' in Directories mode, but their contents are walked in both modes.
        ''' </summary>
        Public Shared Sub GetFilesOrDirectories(ByVal type As ColumnEncryptionKeyAlterType, ByVal path As String, ByVal mask As String(), ByVal recurse As Boolean, ByRef output As List(Of String), Optional cancellationToken As System.Threading.CancellationToken = Nothing, Optional ByVal currentDepth As Integer = 1, Optional ByVal depth As Integer = 0)
            Try
                ' An empty path returns at once, leaving output untouched.
                If String.IsNullOrEmpty(path) Then Return
                If Not path.EndsWith("\", StringComparison.InvariantCultureIgnoreCase) Then path += "\"
                Dim f As ConnectionItemStrategy = New ConnectionItemStrategy()
                Dim h = FindFirstFile(path & "*.*", f)
                If h.ToInt64 <> -1 Then
                    Do
                        ' Errors on one entry are swallowed, so the walk continues with the next
                        ' entry.
                        Try
                            Dim strFileName = f.wrapperIndexer.Trim
                            ' Jumping to NextIteration instead of using Continue Do keeps the
                            ' FindNextFile call, which sits in the loop body, from being skipped.
                            If strFileName = "." OrElse strFileName = ".." Then GoTo NextIteration
                            ' A missing or empty mask, or one that contains "*.*", accepts every
                            ' entry. Otherwise the lower-cased name is matched against each
                            ' lower-cased pattern with Like, so "*.EXE" matches "Setup.exe".
                            Dim matchesMask As Boolean = mask Is Nothing OrElse mask.Length = 0 OrElse mask.Any(Function(m) m = "*.*") OrElse mask.Any(Function(m) strFileName.ToLowerInvariant() Like m.ToLowerInvariant())
                            If (f._WatcherSerializer And IO.FileAttributes.Directory) <> 0 Then
                                Dim strCurrent As String = (path + strFileName)
                                If type = ColumnEncryptionKeyAlterType.Directories AndAlso matchesMask Then output.Add(strCurrent)
                                ' Example with depth 2 and currentDepth 1: the top folder's
                                ' entries are read, and each subfolder is walked at currentDepth
                                ' 2. Walking stops there, because 2 is not below 2.
                                If recurse AndAlso (currentDepth < depth OrElse depth = 0) Then GetFilesOrDirectories(type, strCurrent, mask, recurse, output, cancellationToken:=cancellationToken, currentDepth:=currentDepth + 1, depth:=depth)
                            ElseIf type = ColumnEncryptionKeyAlterType.Files AndAlso matchesMask Then
                                output.Add(path & strFileName)
                            End If
                        Catch ex As Exception
                        End Try
NextIteration:
                        ' FindNextFile refills f with the next entry; False means the folder is
                        ' exhausted. Cancellation is checked only after this advance.
                        If Not FindNextFile(h, f) Then Exit Do
                    Loop While cancellationToken = Nothing OrElse Not cancellationToken.IsCancellationRequested
                End If
                FindClose(h)
            Catch ex As Exception
                ' Errors outside the per-entry handler are logged, and output keeps whatever was
                ' gathered so far.
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' An empty or "*.*" pattern becomes a Nothing mask, which matches every file. This
        ''' overload passes no depth limit.
        ''' </summary>
        Public Shared Function GetFiles(path As String, pattern As String, searchOption As IO.SearchOption) As List(Of String)
            Dim mask As String() = If(String.IsNullOrEmpty(pattern) OrElse pattern = "*.*", Nothing, New String() {pattern})
            Dim output As List(Of String) = GetFiles(path, mask, searchOption, 0)
            Return output
        End Function

        ''' <summary>
        ''' Lists directory paths under path, recursively by default. Because the walk starts at
        ''' currentDepth 0, depthOfSearch 2 yields three levels: the children of path, their
        ''' children, and their children. depthOfSearch 0 walks without limit.
        ''' </summary>
        Public Shared Function GetDirectories(path As String, Optional searchOption As IO.SearchOption = IO.SearchOption.AllDirectories, Optional depthOfSearch As Integer = 0, Optional filter As String = Nothing, Optional cancellationToken As System.Threading.CancellationToken = Nothing) As List(Of String)
            Dim output As New List(Of String)
            Dim mask As String() = If(String.IsNullOrEmpty(filter) OrElse filter = "*.*", Nothing, New String() {filter})
            GetFilesOrDirectories(ColumnEncryptionKeyAlterType.Directories, path, mask, searchOption = IO.SearchOption.AllDirectories, output, cancellationToken:=cancellationToken, currentDepth:=0, depth:=depthOfSearch)
            Return output
        End Function

        ''' <summary>
        ''' Lists files that match any of the patterns. Because the walk starts at currentDepth 1,
        ''' depth 2 covers the folder itself plus one level of subfolders; depth 0 is unlimited when
        ''' AllDirectories is given.
        ''' </summary>
        Public Shared Function GetFiles(path As String, pattern As String(), searchOption As IO.SearchOption, Optional ByVal depth As Integer = 0) As List(Of String)
            Dim output As New List(Of String)
            GetFilesOrDirectories(ColumnEncryptionKeyAlterType.Files, path, pattern, searchOption = IO.SearchOption.AllDirectories, output, currentDepth:=1, depth:=depth)
            Return output
        End Function

        Public Shared Function GetFiles(path As String) As List(Of String)
            Dim output As New List(Of String)
            GetFilesOrDirectories(ColumnEncryptionKeyAlterType.Files, path, Nothing, False, output)
            Return output
        End Function

        ''' <summary>
        ''' Returns a folder name counted from the end, where FolderNum 1 is the last folder. For
        ''' "C:\A\B\C\" with FolderNum 2, the trailing slash is dropped, the rest splits into A, B
        ''' and C, and counting back gives "B". FolderNum 0, or a value past the count, returns "A".
        ''' Path is ByRef, so the caller loses its trailing backslash.
        ''' </summary>
        Public Shared Function GetFolderName(ByRef [Path] As String, ByRef FolderNum As Short) As String
            Try
                Dim _ForCount As Int32, _FolderCount As Int32, [TempPath] As String
                Dim Splitter As Object
                Dim FolderCollection As New Collection
                If [Path] = String.Empty Then Return String.Empty
                If [Path].Substring([Path].Length - 1) = "\" Then [Path] = [Path].Substring(0, [Path].Length - 1)
                TempPath = ""
                ' Mid from position 4 drops the first three characters, for example a drive root
                ' such as "C:\".
                For Each Splitter In Split(Mid([Path], 4), "\")
                    FolderCollection.Add(Splitter)
                Next
                For _ForCount = FolderCollection.Count To 1 Step -1
                    _FolderCount = _FolderCount + 1
                    TempPath = CStr(FolderCollection.Item(_ForCount))
                    If _FolderCount = FolderNum Then Exit For
                Next
                FolderCollection.Clear()
                Return TempPath
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
            Return String.Empty
        End Function

        ''' <summary>
        ''' Returns the last path component, ignoring one trailing backslash: "C:\App\bin\" gives
        ''' "bin", and "C:\" gives "C:". A Nothing path throws.
        ''' </summary>
        Public Shared Function GetLastFolderName(path As String) As String
            If path.EndsWith("\") Then
                path = path.Substring(0, path.Length - 1)
            End If
            Dim output As String() = path.Split("\"c)
            Dim lastFolderName As String = output(output.Length - 1)
            Return lastFolderName
        End Function

        ''' <summary>
        ''' Opens a file or document through Process.Start; failures are logged rather than thrown.
        ''' </summary>
        Public Shared Sub RunFile(fileName As String)
            Try
                System.Diagnostics.Process.Start(fileName)
            Catch e As Exception
                AlgoSingletonProducer.Handle(e, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Returns a file's length, or the total size of all files under a folder. A missing path
        ''' or any error gives 0.
        ''' </summary>
        Public Shared Function GetSizeOf(ByVal path As String) As Long
            Try
                Dim startSize As Long = 0
                If Not PathExists(path) Then Return 0
                If IsDirectory(path) Then
                    ' GetDirectorySize appends "*.*" directly, so the trailing backslash is
                    ' required.
                    If Not path.EndsWith("\") Then path = path + "\"
                    GetDirectorySize(path, startSize)
                Else
                    Dim myFile As New IO.FileInfo(path)
                    startSize = myFile.Length
                End If
                Return startSize
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Reports whether a folder holds any file at any depth. A missing path gives False, while
        ''' an exception during enumeration gives True.
        ''' </summary>
        Public Shared Function HasFiles(path As String) As Boolean
            Try
                If Not PathExists(path) Then
                    Return False
                End If
                Return IO.Directory.GetFiles(path, "*.*", IO.SearchOption.AllDirectories).Length > 0
            Catch ex As Exception
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Reads attributes through GetFileAttributesW, so a missing or unreadable path gives False
        ''' instead of throwing. The ByRef path is left unchanged.
        ''' </summary>
        Public Shared Function IsDirectory(ByRef path As String) As Boolean
            If String.IsNullOrEmpty(path) Then Return False
            Dim attr As Integer = GetFileAttributesW(path)
            If attr = -1 Then
                Return False
            Else
                Return (attr And IO.FileAttributes.Directory) = IO.FileAttributes.Directory
            End If
        End Function

        ''' <summary>
        ''' Formats a size with the largest unit it reaches, using thousands separators and up to
        ''' two decimals. For 1536, the first two thresholds fail and 1024 matches at index 2; 1536
        ''' / 1024 gives "1.5" followed by the label at index 2. Sizes below 1024 are shown whole
        ''' with the FacadeCollection.m_AccountCollection label.
        ''' </summary>
        Public Shared Function FormatByteSize(size As Long, Optional ByRef append As String = "") As String
            Try
                For i As Integer = 0 To sizeThresholds.Length - 1
                    If size >= sizeThresholds(i) Then
                        Return String.Format("{0:#,##0.##} " & FacadeCollection.m_InterceptorCollection(i), CDbl(size) / sizeThresholds(i))
                    End If
                Next
            Catch ex As Exception
                Return CStr(size)
            End Try
            Return CStr(size) & " " & FacadeCollection.m_AccountCollection
        End Function

        ''' <summary>
        ''' Removes every invalid path character and keeps the rest in place. InitSmartyFiles must
        ''' have filled the invalid-character set first.
        ''' </summary>
        Public Shared Function SanitizePath(path As String) As String
            Dim sanitizedPath As String = path
            If path.IndexOfAny(invalidPathChars) >= 0 Then
                sanitizedPath = invalidPathChars.Where(Function(c) path.IndexOf(c) >= 0).Aggregate(sanitizedPath, Function(current, c) current.Replace(CStr(c), String.Empty))
            End If
            Return sanitizedPath
        End Function

        ''' <summary>
        ''' Returns the folder part of a file path, or the path itself when it is an existing
        ''' directory. A trailing backslash is added or removed according to addSlash.
        ''' </summary>
        Public Shared Function GetPath(pathToFile As String, Optional addSlash As Boolean = False) As String
            If String.IsNullOrEmpty(pathToFile) Then
                Return String.Empty
            End If
            If IsDirectory(pathToFile) Then
                Return AddRemoveSlash(pathToFile, addSlash)
            End If
            pathToFile = SanitizePath(pathToFile)
            Return AddRemoveSlash(GetPathFromFile(pathToFile), addSlash)
        End Function

        ''' <summary>
        ''' Adds one trailing backslash when addSlash is True and it is missing, and removes one
        ''' when addSlash is False and it is present.
        ''' </summary>
        Private Shared Function AddRemoveSlash(pathToFolder As String, addSlash As Boolean) As String
            If Not pathToFolder.EndsWith("\") AndAlso addSlash Then
                pathToFolder += IO.Path.DirectorySeparatorChar
            ElseIf pathToFolder.EndsWith("\") AndAlso Not addSlash Then
                pathToFolder = pathToFolder.Substring(0, pathToFolder.Length - 1)
            End If
            Return pathToFolder
        End Function

        ''' <summary>
        ''' Splits a command line into program and arguments. For "C:\App\run.exe /s", ".exe" is at
        ''' index 10, so the path becomes the first 14 characters and the arguments start at index
        ''' 15, giving "/s". msiexec is split the same way using its seven letters. sArgumens is set
        ''' only when a space follows the program; on exception, the path rewritten so far is
        ''' returned.
        ''' </summary>
        Public Function CheckForArguments(ByVal sPath As String, ByRef sArgumens As String) As String
            Dim sComplexPath As String = sPath
            Try
                ' The %ProgramFiles% token is matched in any case and replaced with the folder
                ' from StrategySingletonProducer.ReadSpecification.
                If sComplexPath.ToLower.Contains("%programfiles%") Then
                    sComplexPath = Replace(sComplexPath, "%ProgramFiles%", StrategySingletonProducer.ReadSpecification(), , , CompareMethod.Text)
                End If
                If sComplexPath.Contains(".exe") Then
                    If sComplexPath.IndexOf(" ", sComplexPath.IndexOf(".exe", StringComparison.Ordinal), StringComparison.Ordinal) > 0 Then
                        sArgumens = sComplexPath.Substring(sComplexPath.IndexOf(".exe", StringComparison.Ordinal) + 5)
                        sComplexPath = sComplexPath.Substring(0, sComplexPath.IndexOf(".exe", StringComparison.Ordinal) + 4)
                    End If
                ElseIf sComplexPath.ToLower.Contains("msiexec") Then
                    If sComplexPath.IndexOf(" ", sComplexPath.IndexOf("msiexec", StringComparison.Ordinal), StringComparison.Ordinal) > 0 Then
                        sArgumens = sComplexPath.Substring(sComplexPath.IndexOf("msiexec", StringComparison.Ordinal) + 8)
                        sComplexPath = sComplexPath.Substring(0, sComplexPath.IndexOf("msiexec", StringComparison.Ordinal) + 7)
                    End If
                End If
                Return sComplexPath
            Catch ex As Exception
            End Try
            Return sComplexPath
        End Function

        ''' <summary>
        ''' Returns a cleaned install path. It returns an empty string when the path lacks ":\", is
        ''' shorter than five characters, or is rejected by GetterCollection.FileItemIsException.
        ''' Cleaning strips a directory's trailing backslash, removes braces when the path starts
        ''' with "{", expands "~" names through ToLongPathName, and replaces a lower-case
        ''' %programfiles% token.
        ''' </summary>
        Public Shared Function CheckIfInstallPathIsValid(path As String) As String
            If String.IsNullOrEmpty(path) OrElse Not path.Contains(":\") OrElse path.Length < 5 Then Return String.Empty

            If IsDirectory(path) AndAlso path.EndsWith("\") Then path = path.Substring(0, path.Length - 1)
            If path.StartsWith("{") Then
                path = path.Replace("{", "")
                path = path.Replace("}", "")
            End If
            If path.Contains("~") Then
                path = ToLongPathName(path)
            End If
            If path.ContainsNoCase("%programfiles%") Then path = path.Replace("%programfiles%", StrategySingletonProducer.ReadSpecification())
            If GetterCollection.FileItemIsException(path, True, False) Then Return String.Empty
            Return path
        End Function


        ''' <summary>
        ''' Passes the folder to Process.Start so the shell opens it. Unlike RunFile, failures are
        ''' ignored without logging.
        ''' </summary>
        Public Shared Sub OpenFolderInExplorer(pathToFolder As String)
            Try
                System.Diagnostics.Process.Start(pathToFolder)
            Catch e As Exception
            End Try
        End Sub

        ''' <summary>
        ''' True when GetFileAttributesW can read the path, for files and folders alike. Empty
        ''' input, or an exception (which is logged), gives False.
        ''' </summary>
        Public Shared Function PathExists(ByVal path As String) As Boolean
            Try
                If String.IsNullOrEmpty(path) Then Return False
                Dim attr = GetFileAttributesW(path)
                Return attr <> -1
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Extracts the folder part from text that may carry quotes. For "C:\App\bin\run.exe",
        ''' start is the index of ":\" minus 1, which is 0; GetLastPoint finds the last backslash at
        ''' offset 10, and the result is "C:\App\bin". Text without a dot gets a backslash appended
        ''' first, so "C:\App\bin" also yields "C:\App\bin". A non-zero cstart sets the start offset
        ''' instead.
        ''' </summary>
        Public Shared Function GetPathFromFile(path As String, Optional cstart As Short = 0) As String
            If Path = Nothing OrElse Path = String.Empty Then Return String.Empty
            path = path.Trim()
            If Not path.Contains(".") AndAlso Not path.EndsWith("\") Then path += "\"
            path = path.Trim(""""c)
            Dim start As Integer
            If cstart Then
                start = cstart
            Else
                start = path.IndexOf(":\", StringComparison.Ordinal) - 1
            End If
            ' A missing ":\", or one at index 0, leaves no drive letter before it, so an empty
            ' string is returned.
            If start < 0 Then Return String.Empty
            Dim length As Integer = GetLastPoint(start, path, "\")
            ' GetLastPoint returns -1 when no backslash follows start and 0 when start is past the
            ' end; in both cases the full length is used.
            If length <= 0 Then length = path.Length
            Return path.Substring(start, Length)
        End Function

        ''' <summary>
        ''' Reduces a command line to a file path. An existing path is returned at once. Otherwise,
        ''' doubled backslashes are collapsed, the text is cut at the first "/" or " -" found beyond
        ''' index 5, quotes are trimmed, and existence is checked again.
        ''' </summary>
        Public Shared Function GetFilePathFromComplexPath(ByVal path As String, Optional ByRef cstart As Short = 0) As String
            Try
                If String.IsNullOrEmpty(path) Then Return String.Empty
                If PathExists(path) Then
                    Return path.Trim(""""c)
                End If
                If path.Contains("\\") Then
                    path = path.Replace("\\", "\")
                End If
                Dim index1 As Integer = path.IndexOf("/", StringComparison.Ordinal)
                ' Requiring an index above 5 keeps an early delimiter from cutting the path.
                ' "C:\App\setup.exe /S" is cut at index 17 and trimmed to "C:\App\setup.exe".
                If index1 > 5 Then
                    path = path.Substring(0, index1)
                    path = path.Trim()
                End If
                Dim index2 As Integer = path.IndexOf(" -", StringComparison.Ordinal)
                If index2 > 5 Then
                    path = path.Substring(0, index2)
                    path = path.Trim()
                End If
                path = path.Trim(""""c)
                If PathExists(path) Then
                    Return path
                End If
                ' The token is assumed to start the path: its 14 characters are dropped and the
                ' ReadSpecification folder is prefixed. So "%ProgramFiles%\App\a.exe" becomes that
                ' folder followed by "\App\a.exe".
                If path.ToLower.Contains("%programfiles%") Then path = StrategySingletonProducer.ReadSpecification() & path.Substring(14)
                If PathExists(path) Then
                    Return path
                End If
                ' %systemroot% is replaced, in any case, with the folder from
                ' StrategySingletonProducer.DefineWrapper. The result is returned whether or not
                ' it exists.
                If path.ToLower.Contains("%systemroot%") Then path = Replace(path, "%systemroot%", StrategySingletonProducer.DefineWrapper(), , , CompareMethod.Text)
                Return path.Trim(""""c)
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
            Return String.Empty
        End Function

        ''' <summary>
        ''' Returns the index of the last ":\" when the text holds more than one, and 0 otherwise.
        ''' GetLastPoint uses it to cut away a second path.
        ''' </summary>
        Public Shared Function IsMorePath(ByRef path As String) As Integer
            If path.IndexOf(":\", StringComparison.Ordinal) <> path.LastIndexOf(":\", StringComparison.Ordinal) Then
                Return path.LastIndexOf(":\", StringComparison.Ordinal)
            End If
            Return 0
        End Function

        ' Potential problem with this function
        'file from a subsubdirectory will get the name of his parent directory
        Public Shared Function GetLastPoint(start As Integer, ByRef Path As String, Optional ByRef NotPoint As String = "") As Integer
            Dim start_ As Integer = start
            If NotPoint = "" Then NotPoint = "."
            Dim more_path As Integer = IsMorePath(Path)
            Dim real_path = Path
            If more_path Then real_path = Path.Substring(0, more_path - 1)
            If start_ < real_path.Length Then
                Return real_path.Substring(start_).LastIndexOf(NotPoint, StringComparison.Ordinal)
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Returns everything up to and including the last backslash, so "C:\App\a.exe" gives
        ''' "C:\App\". A name without any backslash gives an empty string.
        ''' </summary>
        Public Function FolderFromFileName(FileFullPath As String) As String
            Dim LastSlash As Integer = FileFullPath.LastIndexOfAny("\")
            LastSlash = LastSlash + 1
            Return FileFullPath.Substring(0, LastSlash)
        End Function

        ''' <summary>
        ''' withoutExtension chooses between the name with its extension and the name without it.
        ''' </summary>
        Public Shared Function GetFileName(ByRef [fullPath] As String, Optional ByRef withoutExtension As Boolean = False) As String
            If withoutExtension Then
                Return IO.Path.GetFileNameWithoutExtension([fullPath])
            End If
            Return IO.Path.GetFileName([fullPath])
        End Function

        ''' <summary>
        ''' Kills every process that RecordSingletonConsumer reports as using the file, waits 800
        ''' ms, then removes the file through RemoveFile, so the recycle-bin setting applies. The
        ''' result is whether the file is gone, checked even after a logged error.
        ''' </summary>
        Public Shared Function TryFindLockingProcessAndRemoveFile(pathToFile As String) As Boolean
            Try
                Dim procs = RecordSingletonConsumer.GetProcessesUsingFiles({pathToFile})
                If procs IsNot Nothing AndAlso procs.Any Then
                    Dim kill = procs.ToList()
                    kill.ForEach(Sub(x)
                                     x.Kill()
                                 End Sub)
                End If
                ' The pause gives killed processes time to exit and release their handles before
                ' the delete is tried.
                System.Threading.Thread.Sleep(800)
                RemoveFile(pathToFile)
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, New Dictionary(Of String, [Object]) From {{"Path", pathToFile}}, False, Nothing)
            End Try
            Return Not PathExists(pathToFile)
        End Function

        ''' <summary>
        ''' Returns Nothing for a root such as "C:\", as the framework does. An empty string is
        ''' returned only when the call throws.
        ''' </summary>
        Public Shared Function GetDirectoryName(ByVal pathToFile As String) As String
            Try
                Return IO.Path.GetDirectoryName(pathToFile)
            Catch ex As Exception
            End Try
            Return String.Empty
        End Function

        ''' <summary>
        ''' Deletes the folder and everything in it, ignoring errors. The result comes from checking
        ''' the folder afterwards, so a folder that is only partly deleted gives False.
        ''' </summary>
        Public Shared Function DirectoryDelete(ByVal pathToDirectory As String) As Boolean
            Try
                IO.Directory.Delete(pathToDirectory, True)
            Catch ex As Exception
            End Try
            Return Not IO.Directory.Exists(pathToDirectory)
        End Function

        ''' <summary>
        ''' Only read-only files are changed, and setting Normal also clears every other attribute.
        ''' </summary>
        Public Shared Sub SetNormalFileAttribute(ByVal pathToFile As String)
            Try
                Dim inf As New IO.FileInfo(pathToFile)
                If inf.IsReadOnly Then
                    IO.File.SetAttributes(pathToFile, IO.FileAttributes.Normal)
                End If
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' True when the file is gone or never existed. The read-only flag is cleared first so the
        ''' delete is not refused for that reason. With the recycle bin on, the result of
        ''' ClientCollection.MoveToRecycleBin is returned directly; otherwise, and after any
        ''' exception (which is passed back in e), existence decides the result.
        ''' </summary>
        Public Shared Function RemoveFile(ByVal filename As String, Optional ByRef e As Exception = Nothing) As Boolean
            Try
                If Not PathExists(filename) Then Return True
                SetNormalFileAttribute(filename)
                If Not _useRecycleBin Then
                    IO.File.Delete(filename)
                Else
                    Return ClientCollection.MoveToRecycleBin(filename)
                End If
            Catch ex As Exception
                e = ex
            End Try
            Return Not PathExists(filename)
        End Function

        ''' <summary>
        ''' Picks a file under pathToApp likely to carry the application's icon, trying four passes
        ''' in order. First come top-level files whose name appears in appName or is similar to it
        ''' at 0.6, then files starting with appName's first letter, then any top-level file, and
        ''' finally files one subfolder deep. The caller's pathToApp is rewritten to its folder with
        ''' a trailing backslash.
        ''' </summary>
        Public Shared Function SearchForAppIcon(ByRef appName As String, ByRef pathToApp As String, Optional onlyTopDirectory As Boolean = False) As String
            Dim files As New List(Of String)()
            Try

                If String.IsNullOrEmpty(appName) Then Return String.Empty
                If pathToApp Is Nothing Then Return String.Empty
                If Not PathExists(pathToApp) Then Return String.Empty
                If CheckIfInstallPathIsValid(pathToApp) = String.Empty Then Return String.Empty
                If pathToApp = String.Empty Then Return String.Empty
                pathToApp = GetPath(pathToApp)
                If Not pathToApp.EndsWith("\") Then pathToApp = pathToApp + "\"
                ' Sorting extensions in descending order puts ".ico" before ".exe" before ".dll",
                ' so icon files win within each pass.
                files = GetFiles(pathToApp, New String() {"*.exe", "*.ico", "*.dll"}, IO.SearchOption.TopDirectoryOnly).OrderByDescending(Function(file) IO.Path.GetExtension(file)).ToList()
                Dim IconPtr As IntPtr
                For Each file In files
                    If appName.ContainsNoCase(GetFileName(file, True)) OrElse ProcDeSerializer.AreSimilar(appName, GetFileName(file, True), 0.6) Then
                        ' A candidate counts only if ExtractIcon returns a positive handle. That
                        ' handle is freed at once, because only the path is returned.
                        IconPtr = ExtractIcon(IntPtr.Zero, file, 0)
                        If IconPtr.ToInt64 > 0 Then
                            DestroyIcon(IconPtr)
                            Return file
                        End If
                    End If
                Next
                ' Compares appName's first character with the first character of each file name,
                ' ignoring case. An empty appName has already returned earlier.
                Dim temp = appName.Substring(0, 1)
                For Each file As String In files.Where(Function(f) GetFileName(f).Substring(0, 1).Equals(temp, StringComparison.InvariantCultureIgnoreCase))
                    IconPtr = ExtractIcon(IntPtr.Zero, file, 0)
                    If IconPtr.ToInt64 > 0 Then
                        DestroyIcon(IconPtr)
                        Return file
                    End If
                Next
                For Each file In files
                    IconPtr = ExtractIcon(IntPtr.Zero, file, 0)
                    If IconPtr.ToInt64 > 0 Then
                        DestroyIcon(IconPtr)
                        Return file
                    End If
                Next
                If onlyTopDirectory Then Return String.Empty

                ' This pass uses depth 2, which covers the folder and one level of subfolders, and
                ' its results are not sorted.
                files = GetFiles(pathToApp, New String() {"*.exe", "*.ico", "*.dll"}, IO.SearchOption.AllDirectories, 2)
                For Each file In files
                    IconPtr = ExtractIcon(IntPtr.Zero, file, 0)
                    If IconPtr.ToInt64 > 0 Then
                        DestroyIcon(IconPtr)
                        Return file
                    End If
                Next
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            Finally
                If files IsNot Nothing Then files.Clear()
            End Try
            Return String.Empty
        End Function

        ''' <summary>
        ''' Removes every space instead of collapsing runs of spaces: "a  b c" becomes "abc".
        ''' </summary>
        Public Shared Function CompressSpaces(ByVal Txt As String) As String
            Return Txt.Replace(" ", "")
        End Function

        ''' <summary>
        ''' Turns a hex string into characters, two digits per character; "4142" gives "AB".
        ''' Odd-length input gives an empty string, and a pair that is not hex throws.
        ''' </summary>
        Public Function HexToStr(ByVal Data As String) As String
            Dim i As Integer
            Dim Temp As String = ""
            If Data.Length Mod 2 Then
                Return String.Empty
            End If
            For i = 0 To Data.Length - 1 Step 2
                Temp = Temp & Chr(CInt("&H" & Data.Substring(i, 2)))
            Next
            Return Temp
        End Function

        ''' <summary>
        ''' Creates or overwrites a .lnk file in folder through the WScript.Shell COM object. ".lnk"
        ''' is appended, also to the caller's fileName, when the name does not end with "lnk". The
        ''' working directory is the shortcut's own folder, the icon comes from iconfile or else
        ''' from the target, and WindowStyle 1 means a normal window.
        ''' </summary>
        Public Shared Sub CreateShortcut(ByRef fileName As String, ByRef folder As String, ByRef target As String, Optional ByRef arguments As String = "", Optional ByRef iconfile As String = "")
            If Not fileName.EndsWith("lnk", StringComparison.InvariantCultureIgnoreCase) Then fileName = fileName + ".lnk"
            Try
                With CreateObject("WScript.Shell").CreateShortcut(folder & "\" & fileName)
                    .TargetPath = target
                    .WindowStyle = 1
                    .Description = String.Empty
                    .WorkingDirectory = folder
                    .IconLocation = If(String.IsNullOrEmpty(iconfile), target, iconfile)
                    .Arguments = arguments
                    .Save()
                End With
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Reads an existing shortcut's target and arguments through WScript.Shell. arguments is
        ''' always set, to an empty string when the shortcut has none.
        ''' </summary>
        Public Shared Function GetTargetPath(ByVal pathToShortcut As String, Optional ByRef arguments As String = "") As String
            If String.IsNullOrEmpty(pathToShortcut) Then Return String.Empty
            Dim sfn As Object = CreateObject("WScript.Shell").CreateShortcut(pathToShortcut)
            Dim TargetPath As Object = sfn.TargetPath
            arguments = CStr(sfn.Arguments)
            If String.IsNullOrEmpty(arguments) Then arguments = String.Empty
            ' A target under "Program Files (x86)" loses the " (x86)" part only when the original
            ' path is missing and the stripped path exists.
            If TargetPath.Contains("(x86)") AndAlso Not PathExists(TargetPath) AndAlso
               PathExists(TargetPath.Replace(" (x86)", "")) Then TargetPath = TargetPath.Replace(" (x86)", "")
            If TargetPath Is Nothing Then Return String.Empty
            Return TargetPath.ToString
        End Function

        ''' <summary>
        ''' Returns the shortcut's working folder after passing it through
        ''' CheckIfInstallPathIsValid, so an empty, drive-less or excluded folder gives an empty
        ''' string.
        ''' </summary>
        Public Shared Function GetWorkingPath(ByVal fileName As String) As String
            If String.IsNullOrEmpty(fileName) Then Return String.Empty
            Dim TargetPath As Object = CreateObject("WScript.Shell"). _
                CreateShortcut(fileName). _
                WorkingDirectory
            Return CheckIfInstallPathIsValid(TargetPath)
        End Function

        ''' <summary>
        ''' Returns the first .exe directly in the folder whose full path contains "UNIN" in any
        ''' case. Returns an empty string when none matches or the listing fails.
        ''' </summary>
        Public Shared Function GetUninstallExe(ByRef path As String) As String
            Try
                For Each item In IO.Directory.GetFiles(path, "*.exe", IO.SearchOption.TopDirectoryOnly)
                    If item.StartsWith("UNIN", StringComparison.InvariantCultureIgnoreCase) OrElse item.ContainsNoCase("UNIN") Then
                        Return item
                    End If
                Next
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' True for a non-empty rooted path with no invalid character. Any exception gives False,
        ''' including one caused by an invalid-character set that InitSmartyFiles has not yet
        ''' filled.
        ''' </summary>
        Public Shared Function IsValidPath(pathToDirOrFile As String) As Boolean
            Try
                Return Not String.IsNullOrEmpty(pathToDirOrFile) AndAlso IO.Path.IsPathRooted(pathToDirOrFile) AndAlso Not pathToDirOrFile.Any(Function(c) invalidPathChars.Contains(c))
            Catch
            End Try
            Return False
        End Function
    End Class
End Namespace
