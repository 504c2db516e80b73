' Windows file-system helpers, all Shared except three instance methods, used for listing files
' and folders, measuring sizes, pulling an executable path out of command-like strings, finding
' icons and reading or writing shortcuts. InitSmartyFiles must run before SanitizePath or
' IsValidPath, because it fills the invalid-character list they read; it also sets the recycle-bin
' flag that RemoveFile checks, the system drive letter and the fixed-drive list. Every GetFiles
' and GetDirectories overload sends its work to the recursive GetFilesOrDirectories, which walks
' the tree with the Win32 FindFirstFile and FindNextFile calls. SearchForAppIcon chains
' CheckIfInstallPathIsValid, GetPath and GetFiles, then probes each candidate with ExtractIcon.
' Most methods catch their own exceptions and return an empty string, zero, Nothing or a plain
' boolean instead of throwing.
Option Explicit On
Imports System.IO
Imports System.Management
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.InteropServices
Imports System.Threading
Imports ErrorHandling

Namespace AlteRix
Public Class SmartyFiles
    ''' <summary>
    ''' Starts as True, but InitSmartyFiles overwrites it and leaves it True only when the
    ''' "UseRecycleBin" setting exists and converts to True.
    ''' </summary>
    Private Shared _deleteToRecycleBin As Boolean = True

#Region " Variables "

    ''' <summary>
    ''' Mirrors the native find-data record field by field, with fixed inline name buffers, so
    ''' FindFirstFile and FindNextFile can fill it ByRef. CharSet.Auto matches those two
    ''' declarations, so the string fields marshal with the same width the API uses.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
    Public Structure WIN32_FIND_DATA
        Public dwFileAttributes As UInteger
        Public ftCreationTime As ComTypes.FILETIME
        Public ftLastAccessTime As ComTypes.FILETIME
        Public ftLastWriteTime As ComTypes.FILETIME
        Public nFileSizeHigh As UInteger
        Public nFileSizeLow As UInteger
        Public dwReserved0 As UInteger
        Public dwReserved1 As UInteger
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
        Public cFileName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=14)>
        Public cAlternateFileName As String
    End Structure

    Public Structure tDirectory
        Public PathToDirectory As String
        Public IncludeSubDirectories As Boolean
    End Structure

    ''' <summary>
    ''' Filled by InitSmartyFiles with the root names of fixed drives only; the public setter lets
    ''' callers replace it.
    ''' </summary>
    Private Shared _rsLogicalDrives() As String
    ''' <summary>
    ''' Holds only the first character of the System folder path, for example "C" from
    ''' "C:\Windows\System32", without the colon.
    ''' </summary>
    Private Shared _rsSystemDrive As String = String.Empty
    ''' <summary>
    ''' Stays Nothing until InitSmartyFiles runs. SanitizePath calls IndexOfAny on it, so it must be
    ''' loaded first; IsValidPath returns False through its Catch while it is Nothing.
    ''' </summary>
    Private Shared _invalidChars As Char() = Nothing
    ''' <summary>
    ''' Divisors for FormatByteSize, ordered largest first so that the first one the size reaches
    ''' picks the unit index passed to SmartyLang.SizeUnits.
    ''' </summary>
    Private Shared ReadOnly DrmSize() As Integer = {1073741824, 1048576, 1024}

    Private Shared ReadOnly validPathCheck As New Regex("^(([a-zA-Z]\:)|(\\))(\\{1}|((\\{1})[^\\]([^/:*?<>""|]*))+)$")
    ''' <summary>
    ''' This enum shares its name with System.IO.DriveType, which is why InitSmartyFiles writes out
    ''' the full System.IO name when filtering drives.
    ''' </summary>
    Public Enum DriveType
        Unknown
        Removable
        Fixed
        Network
        CDRom
        Ram
    End Enum

    Public Enum SearchType
        Files
        Directories
    End Enum
    Public Shared IntPercents As Integer = 0

#End Region

#Region " Win32 "
    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function GetFileAttributesW(lpFileName As String) As Integer
    End Function
    <DllImport("shell32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function ExtractIcon(hInst As IntPtr, lpszExeFileName As String, nIconIndex As Integer) As IntPtr
    End Function
    <DllImport("user32.dll", SetLastError:=True)>
    Private Shared Function DestroyIcon(hIcon As IntPtr) As Integer
    End Function
    <DllImport("shell32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function ExtractIconEx(szFileName As String, nIconIndex As Integer, phiconLarge() As IntPtr, phiconSmall() As IntPtr, nIcons As UInteger) As UInteger
    End Function
    <DllImport("shell32.dll")>
    Private Shared Function SHDefExtractIconW(
            <MarshalAs(UnmanagedType.LPTStr)> pszIconFile As String,
            iIndex As Integer,
            uFlags As UInteger,
            ByRef phiconLarge As IntPtr,
            ByRef phiconSmall As IntPtr,
            nIconSize As UInteger) As Integer
    End Function

    <DllImport("kernel32.dll")>
    Public Shared Function FindClose(ByVal hFindFile As IntPtr) As Boolean
    End Function
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function FindFirstFile(lpFileName As String, ByRef lpFindFileData As WIN32_FIND_DATA) As IntPtr
    End Function
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function FindNextFile(hFindFile As IntPtr, ByRef lpFindFileData As WIN32_FIND_DATA) As Boolean
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function GetLongPathNameW(lpszShortPath As String, lpszLongPath As StringBuilder, ByValcchBuffer As Integer) As Integer
    End Function

#End Region

#Region " Properties "

    Public Shared Property LogicalDrives() As String()
        Get
            Return _rsLogicalDrives
        End Get
        Set(value As String())
            _rsLogicalDrives = value
        End Set
    End Property
    Public Shared ReadOnly Property SystemDrive() As String
        Get
            Return _rsSystemDrive
        End Get
    End Property

    Public Shared Property DeleteToRecycleBin As Boolean
        Get
            Return _deleteToRecycleBin
        End Get
        Set(value As Boolean)
            _deleteToRecycleBin = value
        End Set
    End Property

#End Region

#Region " Methods "
    ''' <summary>
    ''' Loads the class's shared state and must run once before the path helpers that read the
    ''' invalid-character list. Calling it again refreshes the recycle-bin flag and the drive list
    ''' but leaves the invalid-character list as it is.
    ''' </summary>
    Public Shared Sub InitSmartyFiles()
        Dim sysDir As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
        ' An empty folder path leaves the system drive as an empty string.
        If sysDir <> String.Empty Then _rsSystemDrive = sysDir.Substring(0, 1)
        ' VB string equality treats Nothing and "" as equal, so this loads the invalid path
        ' characters when the array is still Nothing or empty, and skips the load once it holds
        ' characters.
        If If(_invalidChars IsNot Nothing, New String(_invalidChars), Nothing) = New String(CType(Nothing, Char())) Then _invalidChars = Path.GetInvalidPathChars()

        Dim useRecycleBinS = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "UseRecycleBin")
        ' A missing or empty setting turns recycle-bin deletion off, so File.Delete becomes the
        ' default after initialization.
        _deleteToRecycleBin = Not String.IsNullOrEmpty(useRecycleBinS) AndAlso ToBool(useRecycleBinS)

        ' Only fixed drives are kept; removable, network and optical drives are left out. The
        ' names come as roots such as "C:\".
        LogicalDrives = DriveInfo.GetDrives().Where(Function(d) d.DriveType = System.IO.DriveType.Fixed).[Select](Function(d) d.Name).ToArray()
    End Sub

    ''' <summary>
    ''' Asks ExtractIconEx for a single large and small icon at iconIndex and returns Nothing when
    ''' the file has none or when any exception occurs. Each icon is cloned from its native handle,
    ''' so the native handles can be destroyed below while the returned Icon objects stay usable.
    ''' </summary>
    Public Shared Function ExtractIcons(
            ByVal fileName As String,
            Optional ByVal iconIndex As Integer = 0) As Icons

        Dim icons As Icons = Nothing
        Dim largeIcon As Icon
        Dim smallIcon As Icon
        Dim ls() As IntPtr = {IntPtr.Zero}
        Dim ss() As IntPtr = {IntPtr.Zero}
        Try
            Dim result As UInt32

            ' The result counts the icons extracted; zero means no icon was produced and both
            ' handles are ignored.
            result = ExtractIconEx(fileName, iconIndex, ls, ss, 1)

            largeIcon = Nothing
            smallIcon = Nothing

            If result > 0 Then
                If (ls.Length > 0) AndAlso Not ls(0).Equals(IntPtr.Zero) Then
                    largeIcon = CType(Icon.FromHandle(ls(0)).Clone(), Icon)
                End If

                If (ss.Length > 0) AndAlso Not ss(0).Equals(IntPtr.Zero) Then
                    smallIcon = CType(Icon.FromHandle(ss(0)).Clone(), Icon)
                ElseIf largeIcon IsNot Nothing Then
                    smallIcon = largeIcon
                End If
                If largeIcon Is Nothing AndAlso smallIcon IsNot Nothing Then
                    largeIcon = smallIcon
                End If
                If largeIcon IsNot Nothing AndAlso smallIcon IsNot Nothing Then
                    icons = New Icons(largeIcon, smallIcon)
                End If
            End If

            ' Frees every non-zero native handle, whether or not it was used, so the clones above
            ' are the only icon resources that remain.
            If ls IsNot Nothing Then
                For Each i As IntPtr In ls
                    If Not i.Equals(IntPtr.Zero) Then DestroyIcon(i)
                Next
            End If
            If ss IsNot Nothing Then
                For Each i As IntPtr In ss
                    If Not i.Equals(IntPtr.Zero) Then DestroyIcon(i)
                Next
            End If
        Catch
        End Try
        Return icons
    End Function

    ''' <summary>
    ''' Packs two 16-bit values into one integer, high in the upper half and low in the lower half.
    ''' For example, low 32 and high 16 give (16 &lt;&lt; 16) Or 32 = 1048608.
    ''' </summary>
    Private Shared Function MAKEICONSIZE(ByVal low As Integer, ByVal high As Integer) As Integer
        Return ((high << 16) Or (low And &HFFFF))
    End Function

    ''' <summary>
    ''' Shows a save dialog that starts in the last directory saved under "LastReportDirectory", or
    ''' in Documents when that directory is unset or gone. It returns the chosen path, or an empty
    ''' string when the dialog is cancelled.
    ''' </summary>
    Public Shared Function GetPathToSaveFile(owner As Form, fileName As String, filter As String) As String
        Using saveFileDialog = New SaveFileDialog()
            saveFileDialog.OverwritePrompt = True
            saveFileDialog.FileName = fileName
            saveFileDialog.Filter = filter
            saveFileDialog.RestoreDirectory = True
            Dim lastReportDirectory = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "LastReportDirectory")
            If (Not String.IsNullOrEmpty(lastReportDirectory)) AndAlso Directory.Exists(lastReportDirectory) Then
                saveFileDialog.InitialDirectory = lastReportDirectory
            Else
                saveFileDialog.InitialDirectory = Library.SpecialFolders.Documents
            End If
            If saveFileDialog.ShowDialog(owner) = DialogResult.OK Then
                Dim filePath As String = saveFileDialog.FileName
                Dim directoryName As String
                directoryName = Path.GetDirectoryName(filePath)
                ' Only a confirmed choice updates the remembered directory, so cancelling leaves
                ' the next start folder unchanged.
                If Not String.IsNullOrEmpty(directoryName) Then SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "LastReportDirectory", directoryName)
                Return filePath
            End If
        End Using
        Return String.Empty
    End Function

    ''' <summary>
    ''' Tries to turn a possibly short ("~") path into a full one. Failures fall back to the input,
    ''' so callers always get a string and never an exception.
    ''' </summary>
    Public Shared Function ToLongPathName(shortName As String) As String
        Try
            If String.IsNullOrEmpty(shortName) Then Return String.Empty
            If shortName.Contains(",") Then
                Dim likePaths As List(Of String) = shortName.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries).ToList()
                If (Not likePaths.Any()) Then Return String.Empty
                ' For a comma-separated list, the first entry longer than four characters that has
                ' ":\" at index 1 is used. For example, "x,C:\App\a.exe" selects "C:\App\a.exe"; a
                ' list with no such entry returns "".
                shortName = likePaths.FirstOrDefault(Function(p) p.Length > 4 AndAlso p.Substring(1, 2) = ":\")
                If (String.IsNullOrEmpty(shortName)) Then Return String.Empty
            End If
            Dim longPathName As String = Path.GetFullPath(shortName)
            ' A "~" anywhere after the first character triggers the fallback. For
            ' "C:\App\foo~1.txt" the parent "C:\App" has no "~" and is returned; for
            ' "C:\PROGRA~1\a.exe" the parent still holds "~", so the selected input comes back as
            ' it was.
            If longPathName.IndexOf("~", StringComparison.CurrentCultureIgnoreCase) > 0 Then
                longPathName = Path.GetDirectoryName(longPathName)
                If (longPathName.IndexOf("~", StringComparison.CurrentCultureIgnoreCase) > 0) Then
                    Return shortName
                End If
            End If
            Return longPathName
        Catch ex As Exception
            'NOP
        End Try
        Return shortName
    End Function

    ''' <summary>
    ''' Rebuilds a rooted, existing path with the casing stored on disk. It recurses from the leaf
    ''' up to the drive root, then lists each parent to find the real name of the next element.
    ''' Relative or missing paths are returned unchanged.
    ''' </summary>
    Public Shared Function GetFileSystemCasing(pathToCheck As String) As String
        Try
            If Not Path.IsPathRooted(pathToCheck) OrElse Not PathExists(pathToCheck) Then
                Return pathToCheck
            End If
            ' Make things easier on ourselves by always stripping any trailing backslash(es)
            pathToCheck = pathToCheck.TrimEnd(Path.DirectorySeparatorChar)

            Dim lastElementName As String = Path.GetFileName(pathToCheck)
            ' After the trailing separator is trimmed, a root such as "c:" has no file name. It
            ' comes back as "C:\", which ends the recursion.
            If lastElementName = String.Empty Then
                ' If this is the root drive, the last element's name is the root drive letter as upper case.
                Return [String].Concat(pathToCheck.ToUpper(), Path.DirectorySeparatorChar)
            End If
            Dim parentDirectory As String = Path.GetDirectoryName(pathToCheck)
            parentDirectory = GetFileSystemCasing(parentDirectory)
            Dim parent = New DirectoryInfo(parentDirectory)
            ' The element name is used as a search pattern, and the first entry found supplies the
            ' on-disk FullName. For "c:\windows" this gives "C:\Windows" under the
            ' already-corrected parent.
            Dim fsInfo As FileSystemInfo() = parent.GetFileSystemInfos(lastElementName)
            If (fsInfo.Any()) Then Return fsInfo.First().FullName
            Return pathToCheck
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
            ErrorLog.Write(pathToCheck)
            Return pathToCheck
        End Try
    End Function

    ''' <summary>
    ''' Serializes the object graph with BinaryFormatter. The object and everything it references
    ''' must be serializable, otherwise the error is logged and Nothing is returned.
    ''' </summary>
    Public Shared Function ObjectToByteArray(_Object As Object) As Byte()
        Try
            ' create new MemoryStream object
            Dim _MemoryStream As New MemoryStream()
            ' create new BinaryFormatter
            Dim _BinaryFormatter As New BinaryFormatter()
            ' Serializes an object, or graph of connected objects, to the given stream.
            _BinaryFormatter.Serialize(_MemoryStream, _Object)
            ' convert stream to byte array and return
            Return _MemoryStream.ToArray()
        Catch _Exception As Exception
            ' Error
            ErrorLog.Handle(_Exception, Nothing, True, Nothing)
        End Try

        ' Error occured, return null
        Return Nothing
    End Function

    ''' <summary>
    ''' Joins the two 32-bit halves of a native file size into one 64-bit value. dmax is 2 *
    ''' Int32.MaxValue + 1 = 4294967295, so the high half is multiplied by 4294967296. For example,
    ''' high 1 and low 5 give 4294967301.
    ''' </summary>
    Private Shared Function Long2Size(longLow As Long, longHigh As Long) As Long
        Dim dmax As Long = Int32.MaxValue
        dmax += Int32.MaxValue
        dmax += 1
        Dim dfHigh As Long = (dmax + 1) * longHigh
        ' A negative low half is treated as a 32-bit value that wrapped: dmax + low + 1 adds
        ' 4294967296 back. Low -1 therefore becomes 4294967295.
        If (longLow < 0) Then
            Return dfHigh + (dmax + (longLow + 1))
        Else
            Return dfHigh + longLow
        End If
    End Function

    ''' <summary>
    ''' Adds the size of every file below the directory to outputSize, descending through
    ''' subdirectories. pathToDirectory must end in "\" because names are joined straight onto it.
    ''' </summary>
    Private Shared Sub GetDirectorySize(pathToDirectory As String, ByRef outputSize As Long)
        Dim FindData As New WIN32_FIND_DATA
        Dim handle As IntPtr = FindFirstFile(pathToDirectory + "*.*", FindData)
        If handle.ToInt64() <> -1 Then
            Do
                Try
                    If FindData.cFileName.ToString <> "." AndAlso FindData.cFileName.ToString <> ".." Then
                        ' Bit 16 of the attributes is the directory flag. Directories are recursed
                        ' into, and only files add to the total; "." and ".." are skipped to avoid
                        ' looping on the same or parent folder.
                        If (FindData.dwFileAttributes And 16UI) <> 0 Then
                            GetDirectorySize(pathToDirectory & FindData.cFileName.Trim & "\", outputSize)
                        Else
                            outputSize += Long2Size(FindData.nFileSizeLow, FindData.nFileSizeHigh)
                        End If
                    End If
                Catch
                End Try
            Loop While FindNextFile(handle, FindData)
        End If
        FindClose(handle)
    End Sub

    ''' <summary>
    ''' Core walker behind every GetFiles and GetDirectories overload. It appends matching full
    ''' paths to output, which the caller must supply. Masks are filters only: subdirectories are
    ''' always descended into when recurse is set, even if their own names don't match. Errors on a
    ''' single entry are ignored, and any other error is logged.
    ''' </summary>
    Public Shared Sub GetFilesOrDirectories(
            type As SearchType,
            path As String,
            mask() As String,
            recurse As Boolean,
            ByRef output As List(Of String),
            Optional cancellationToken As System.Threading.CancellationToken = Nothing,
            Optional currentDepth As Integer = 1,
            Optional depth As Integer = 0)
        Try
            If String.IsNullOrEmpty(path) Then Exit Sub
            ' Names found are joined straight onto path, so a trailing "\" is added first.
            If Not path.EndsWith("\", StringComparison.InvariantCultureIgnoreCase) Then path += "\"

            Dim FindData As New WIN32_FIND_DATA
            Dim handle As IntPtr = FindFirstFile(path + "*.*", FindData)
            Dim masksFits As Boolean
            Dim newFullPath As String
            If handle.ToInt64 <> -1 Then
                Do
                    Try
                        Dim tmpName = FindData.cFileName.Trim
                        If tmpName = "." OrElse tmpName = ".." Then Continue Do
                        ' VB's Like is case-sensitive under the default comparison, so both sides
                        ' are lower-cased. No masks, an empty array, or any "*.*" entry lets every
                        ' name through; otherwise one matching mask is enough, e.g. "Setup.EXE"
                        ' matches "*.exe".
                        masksFits = If(Not mask Is Nothing AndAlso mask.Length <> 0 AndAlso Not mask.Any(Function(m) m = "*.*"), mask.Any(Function(m) tmpName.ToLowerInvariant() Like m.ToLowerInvariant()), True)
                        If (FindData.dwFileAttributes And 16) <> 0 Then
                            newFullPath = path + tmpName
                            If type = SearchType.Directories Then
                                If masksFits Then output.Add(newFullPath)
                            End If
                            If recurse Then
                                ' A depth of 0 means unlimited. Otherwise a folder is entered only
                                ' while currentDepth < depth: starting at 1 with depth 2, the top
                                ' listing is level 1, its subfolders are listed at level 2, and
                                ' nothing goes deeper.
                                If (currentDepth < depth OrElse depth = 0) Then
                                    GetFilesOrDirectories(type, newFullPath, mask, recurse, output, cancellationToken, currentDepth + 1, depth)
                                End If
                            End If
                        ElseIf type = SearchType.Files Then
                            If masksFits Then output.Add(path + tmpName)
                        End If
                    Catch ex As Exception
                        ' ignore errors managing a file
                    End Try

                Loop While FindNextFile(handle, FindData) AndAlso (cancellationToken = Nothing OrElse Not cancellationToken.IsCancellationRequested)
            End If
            ' Runs even when FindFirstFile failed. Cancellation ends the loop at the current
            ' level; each parent level then checks the same token after its recursive call
            ' returns.
            FindClose(handle)
        Catch e As Exception
            ErrorLog.Handle(e, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A null, empty or "*.*" pattern becomes Nothing, which means no filtering. The depth is 0, so
    ''' AllDirectories searches without limit.
    ''' </summary>
    Public Shared Function GetFiles(path As String, pattern As String, searchOption As IO.SearchOption) As List(Of String)
        Return GetFiles(path, If(String.IsNullOrEmpty(pattern) OrElse pattern = "*.*", Nothing, {pattern}), searchOption, 0)
    End Function

    Public Shared Function GetDirectories(
            path As String,
            Optional searchOption As IO.SearchOption = IO.SearchOption.AllDirectories,
            Optional depthOfSearch As Integer = 0,
            Optional filter As String = Nothing,
            Optional cancellationToken As System.Threading.CancellationToken = Nothing) As List(Of String)
        Dim output As New List(Of String)
        ' Starts at currentDepth 0, unlike the file overloads, so depthOfSearch 2 lists one level
        ' deeper than GetFiles does with depth 2: the top level is 0, then levels 1 and 2 are
        ' entered.
        GetFilesOrDirectories(SearchType.Directories, path, If(String.IsNullOrEmpty(filter) OrElse filter = "*.*", Nothing, {filter}), searchOption = IO.SearchOption.AllDirectories, output, cancellationToken, 0, depthOfSearch)
        Return output
    End Function

    Public Shared Function GetFiles(path As String, pattern() As String, searchOption As IO.SearchOption, Optional depth As Integer = 0) As List(Of String)
        Dim output As New List(Of String)
        GetFilesOrDirectories(SearchType.Files, path, pattern, searchOption = IO.SearchOption.AllDirectories, output, depth:=depth)
        Return output
    End Function

    ''' <summary>
    ''' Lists the files of the top folder only, with no mask, no recursion and no cancellation.
    ''' </summary>
    Public Shared Function GetFiles(path As String) As List(Of String)
        Dim output As New List(Of String)
        GetFilesOrDirectories(SearchType.Files, path, Nothing, False, output)
        Return output
    End Function

    ''' <summary>
    ''' Returns the FolderNum-th folder name counted from the end of the path. Path is ByRef, so the
    ''' caller's variable loses its trailing "\". For "C:\a\b\c\" with FolderNum 2 the result is
    ''' "b"; a FolderNum of 0, or one larger than the number of folders, ends the loop and returns
    ''' the first folder, "a".
    ''' </summary>
    Public Shared Function GetFolderName(ByRef Path As String, ByRef FolderNum As Short) As String
        Dim count As Integer
        Try
            If Path = String.Empty Then Return String.Empty
            If Path.Substring(Path.Length - 1) = "\" Then
                Path = Path.Substring(0, Path.Length - 1)
            End If

            Dim tmpName As String = ""
            Dim tmpCol As New Collection
            Dim tmpV As Object
            ' Mid(Path, 4) skips the first three characters, such as "C:\", so the drive is never
            ' counted as a folder.
            Dim flName() As String = Split(Mid(Path, 4), "\")
            For Each tmpV In flName
                tmpCol.Add(tmpV)
            Next
            For i As Integer = tmpCol.Count To 1 Step -1
                count += 1
                tmpName = CStr(tmpCol(i))
                If count = FolderNum Then Exit For
            Next
            tmpCol.Clear()
            Return tmpName
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Takes the last "\"-separated part after removing one trailing "\"; "C:\a\b\" gives "b". A
    ''' Nothing path throws.
    ''' </summary>
    Public Shared Function GetLastFolderName(path As String) As String
        If path.EndsWith("\") Then path = path.Substring(0, path.Length - 1)
        Dim breakpath As String() = path.Split("\"c)
        Return breakpath(breakpath.Length - 1)
    End Function

    Public Shared Sub RunFile(fileName As String)
        Try
            Diagnostics.Process.Start(fileName)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a file's length, or the summed size of all files under a directory. Missing paths
    ''' and any exception both give 0.
    ''' </summary>
    Public Shared Function GetSizeOf(path As String) As Long
        Try
            Dim out As Long = 0
            If Not PathExists(path) Then Return 0
            If Not IsDirectory(path) Then
                Dim fileInformation As New FileInfo(path)
                out = fileInformation.Length
            Else
                If Not path.EndsWith("\") Then path += "\"
                GetDirectorySize(path, out)
            End If
            Return out
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Shared Function HasFiles(path As String) As Boolean
        Try
            Return (PathExists(path) AndAlso Directory.GetFiles(path, "*.*", SearchOption.AllDirectories).Length > 0)
        Catch ex As Exception
            ' Any exception while enumerating, such as an unreadable subfolder, returns True, so a
            ' folder that cannot be fully scanned counts as having files.
            Return True
        End Try
    End Function

    ''' <summary>
    ''' GetFileAttributesW returns -1 when the attributes cannot be read. That case and an empty
    ''' path give False; otherwise bit 16, the directory flag, decides. The ByRef path is never
    ''' changed.
    ''' </summary>
    Public Shared Function IsDirectory(ByRef path As String) As Boolean
        If String.IsNullOrEmpty(path) Then Return False
        Dim an As Integer = GetFileAttributesW(path)
        If an = -1 Then Return False
        Return ((an And 16) = 16)
    End Function

    ''' <summary>
    ''' Divides by the first DrmSize entry the size reaches and formats up to two decimals with that
    ''' unit's text. For example, 1536 passes neither of the first two divisors, reaches 1024 and
    ''' gives "1.5" with SizeUnits(2); 500 reaches none and gives "500" plus SmartyLang.ByteText.
    ''' </summary>
    Public Shared Function FormatByteSize(ByVal size As Long, Optional ByRef append As String = "") As String
        Try
            For i As Integer = 0 To DrmSize.Length - 1
                If size >= DrmSize(i) Then
                    Return String.Format("{0:#,##0.##} " + SmartyLang.SizeUnits(i), CDbl(size) / CDbl(DrmSize(i)))
                End If
            Next
        Catch
            Return CStr(size)
        End Try
        Return CStr(size) + " " + SmartyLang.ByteText
    End Function

    ''' <summary>
    ''' Removes every character from the invalid-path list that appears in the path. The list must
    ''' already be loaded by InitSmartyFiles.
    ''' </summary>
    Public Shared Function SanitizePath(path As String) As String
        Dim raw = path
        If path.IndexOfAny(_invalidChars) >= 0 Then
            ' Only characters actually present are replaced, one after another on a running copy;
            ' each Replace removes every occurrence of that character.
            Return _invalidChars.Where(Function(c) path.IndexOf(c) >= 0).Aggregate(raw, Function(current, c) current.Replace(c, String.Empty))
        End If
        Return path
    End Function

    ''' <summary>
    ''' For an existing directory, only the trailing slash is adjusted. Any other input is treated
    ''' as a file path: it is sanitized and cut back to its folder through GetPathFromFile.
    ''' </summary>
    Public Shared Function GetPath(pathToFile As String, Optional addSlash As Boolean = False) As String
        If String.IsNullOrEmpty(pathToFile) Then Return String.Empty
        If IsDirectory(pathToFile) Then Return AddRemoveSlash(pathToFile, addSlash)
        pathToFile = SanitizePath(pathToFile)
        Return AddRemoveSlash(GetPathFromFile(pathToFile), addSlash)
    End Function

    ''' <summary>
    ''' Makes the trailing separator match addSlash, adding one or removing a single one.
    ''' </summary>
    Private Shared Function AddRemoveSlash(pathToFolder As String, addSlash As Boolean) As String
        If Not pathToFolder.EndsWith("\") AndAlso addSlash Then
            pathToFolder += System.IO.Path.DirectorySeparatorChar
        ElseIf pathToFolder.EndsWith("\") AndAlso Not addSlash Then
            pathToFolder = pathToFolder.Substring(0, pathToFolder.Length - 1)
        End If
        Return pathToFolder
    End Function

    ''' <summary>
    ''' Instance method that splits a command line into an executable path and its arguments.
    ''' %ProgramFiles% is expanded case-insensitively first.
    ''' </summary>
    Public Function CheckForArguments(sPath As String, ByRef sArgumens As String) As String
        Dim t As String = sPath
        Try
            If t.ToLower.Contains("%programfiles%") Then
                t = Replace(t, "%ProgramFiles%", Library.SpecialFolders.ProgramFiles, 1, -1, CompareMethod.Text)
            End If

            If t.Contains(".exe") Then
                ' The split happens only when a space follows ".exe". The arguments start five
                ' characters after ".exe", skipping the extension and the separating space, so
                ' "C:\App\a.exe /s" gives the path "C:\App\a.exe" and the arguments "/s".
                If t.IndexOf(" ", t.IndexOf(".exe", StringComparison.Ordinal), StringComparison.Ordinal) > 0 Then
                    sArgumens = t.Substring(t.IndexOf(".exe", StringComparison.Ordinal) + 5)
                    t = t.Substring(0, t.IndexOf(".exe", StringComparison.Ordinal) + 4)
                End If
            ElseIf t.ToLower.Contains("msiexec") Then
                If t.IndexOf(" ", t.IndexOf("msiexec", StringComparison.Ordinal), StringComparison.Ordinal) > 0 Then
                    sArgumens = t.Substring(t.IndexOf("msiexec", StringComparison.Ordinal) + 8)
                    t = t.Substring(0, t.IndexOf("msiexec", StringComparison.Ordinal) + 7)
                End If
            End If
            Return t
        Catch ex As Exception
            Return t
        End Try
    End Function

    ''' <summary>
    ''' Returns a usable install path, or "" when the input has no ":\", is shorter than five
    ''' characters, or is matched by the exclusion rules. It strips braces and a trailing "\" on
    ''' directories, expands short names and %programfiles%.
    ''' </summary>
    Public Shared Function CheckIfInstallPathIsValid(path As String) As String
        If String.IsNullOrEmpty(path) OrElse Not path.Contains(":\") OrElse path.Length < 5 Then Return String.Empty
        If IsDirectory(path) Then
            If path.EndsWith("\") Then path = path.Substring(0, path.Length - 1)
        End If
        If path.StartsWith("{") Then
            path = path.Replace("{", "")
            path = path.Replace("}", "")
        End If
        If path.Contains("~") Then
            path = SmartyFiles.ToLongPathName(path)
        End If
        If path.ContainsNoCase("%programfiles%") Then path = Replace(path, "%programfiles%", Library.SpecialFolders.ProgramFiles, 1, -1, CompareMethod.Text)
        ' The exclusion check runs last, on the fully normalized path, so rules are applied to the
        ' expanded form.
        If (ExclusionRules.ExceptionChecker.FileItemIsException(path, True, False)) Then Return String.Empty

        Return path
    End Function

    ''' <summary>
    ''' Hands the path to Process.Start and silently ignores any failure.
    ''' </summary>
    Public Shared Sub OpenFolderInExplorer(pathToFolder As String)
        Try
            System.Diagnostics.Process.Start(pathToFolder)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' True when the attributes of the file or folder can be read; an empty path is False.
    ''' </summary>
    Public Shared Function PathExists(path As String) As Boolean
        Try
            If String.IsNullOrEmpty(path) Then Return False
            Dim rs = (Not (GetFileAttributesW(path) = -1))
            Return rs
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Extracts the folder part of a path that may be quoted or followed by more text. The start is
    ''' cstart when given; otherwise it is the drive letter, one character before ":\". Inputs
    ''' without ":\" and with no cstart return "".
    ''' </summary>
    Public Shared Function GetPathFromFile(path As String, Optional cstart As Short = 0) As String
        If path = Nothing OrElse path = String.Empty Then Return String.Empty
        path = path.Trim()
        ' A path with no "." is taken as a folder and gets a trailing "\", so its last element is
        ' kept. "C:\App" becomes "C:\App\" and returns "C:\App".
        If Not path.Contains(".") AndAlso Not path.EndsWith("\") Then path += "\"
        path = path.Trim(""""c)
        Dim str As Integer = If(cstart <> 0, cstart, path.IndexOf(":\", StringComparison.Ordinal) - 1)
        If str < 0 Then Return String.Empty
        ' GetLastPoint gives the last "\" relative to str, which serves as the substring length,
        ' so the final separator and file name are dropped. For "C:\a\b.exe D:\x\y" it only looks
        ' before the second drive and returns "C:\a".
        Dim tmpCount As Integer = SmartyFiles.GetLastPoint(str, path, "\")
        If tmpCount <= 0 Then tmpCount = path.Length
        Return path.Substring(str, tmpCount)
    End Function

    ''' <summary>
    ''' Peels a command-like string down to a file path: it cuts at the first "/" or " -" found past
    ''' index 5, strips quotes, and expands %programfiles% and %systemroot%. It returns as soon as a
    ''' candidate exists, otherwise the last candidate.
    ''' </summary>
    Public Shared Function GetFilePathFromComplexPath(path As String, Optional ByRef cstart As Short = 0) As String
        Try
            If String.IsNullOrEmpty(path) Then Return String.Empty
            If PathExists(path) Then Return path.Trim(""""c)
            If path.Contains("\\") Then path = path.Replace("\\", "\")
            Dim slshIndex = path.IndexOf("/", StringComparison.Ordinal)
            ' The cut must come after index 5, so a "/" or " -" near the drive prefix is kept.
            ' "C:\App\a.exe /S" becomes "C:\App\a.exe".
            If slshIndex > 5 Then
                path = path.Substring(0, slshIndex)
                path = path.Trim()
            End If
            Dim spaceMinusIndex = path.IndexOf(" -", StringComparison.Ordinal)
            If spaceMinusIndex > 5 Then
                path = path.Substring(0, spaceMinusIndex)
                path = path.Trim()
            End If

            path = path.Trim(""""c)
            If PathExists(path) Then Return path
            ' The token is 14 characters long and is assumed to start the string:
            ' "%ProgramFiles%\App\a.exe" becomes the Program Files folder followed by
            ' "\App\a.exe".
            If path.ToLower().Contains("%programfiles%") Then path = Library.SpecialFolders.ProgramFiles + path.Substring(14)
            If PathExists(path) Then Return path
            If path.ToLower().Contains("%systemroot%") Then path = Replace(path, "%systemroot%", Library.SpecialFolders.Windows, 1, -1, CompareMethod.Text)
            Return path.Trim(""""c)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the index of the last ":\" when the string holds more than one, otherwise 0. In
    ''' "C:\a\b.exe D:\x\y" it returns 12.
    ''' </summary>
    Public Shared Function IsMorePath(ByRef path As String) As Integer
        If path.IndexOf(":\", StringComparison.Ordinal) <> path.LastIndexOf(":\", StringComparison.Ordinal) Then
            Return path.LastIndexOf(":\", StringComparison.Ordinal)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns the last index of NotPoint (default ".") in the path after start, counted from start
    ''' and limited to the text before any second ":\". It returns 0 when start is past that text.
    ''' NotPoint is ByRef, so an empty caller variable becomes ".".
    ''' </summary>
    Public Shared Function GetLastPoint(start As Integer, ByRef Path As String, Optional ByRef NotPoint As String = "") As Integer
        Dim startpoint = start
        If NotPoint = "" Then NotPoint = "."
        Dim tmpnum As Integer
        tmpnum = SmartyFiles.IsMorePath(Path)
        Dim tmpstr As String
        tmpstr = Path
        ' Cutting at tmpnum - 1 drops the drive letter of the second path; the character before
        ' it, often a space, is kept.
        If tmpnum <> 0 Then tmpstr = Path.Substring(0, tmpnum - 1)
        If startpoint < tmpstr.Length Then
            Return tmpstr.Substring(startpoint).LastIndexOf(NotPoint, StringComparison.Ordinal)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Instance method returning everything up to and including the last "\". A name with no "\"
    ''' returns "".
    ''' </summary>
    Public Function FolderFromFileName(FileFullPath As String) As String
        Dim LSI As Integer
        LSI = FileFullPath.LastIndexOfAny("\".ToCharArray)
        LSI += 1
        Return FileFullPath.Substring(0, LSI)
    End Function

    Public Shared Function GetFileName(ByRef fullPath As String, Optional ByRef withoutExtension As Boolean = False) As String
        If withoutExtension Then
            Return Path.GetFileNameWithoutExtension(fullPath)
        Else
            Return Path.GetFileName(fullPath)
        End If
    End Function

    ''' <summary>
    ''' Kills every process reported as using the file, waits, then deletes it through RemoveFile,
    ''' so the recycle-bin setting applies. The result is whether the path is gone afterwards, even
    ''' if something failed.
    ''' </summary>
    Public Shared Function TryFindLockingProcessAndRemoveFile(pathToFile As String) As Boolean
        Try
            Dim usingProcesses As IList(Of System.Diagnostics.Process) = InUseDetection.GetProcessesUsingFiles(New String() {pathToFile})
            If (usingProcesses IsNot Nothing AndAlso usingProcesses.Any()) Then
                usingProcesses.ToList.ForEach(Sub(p) p.Kill())
            End If
            ' Gives the killed processes time to exit and release their handles before the delete
            ' is tried.
            Thread.Sleep(800)
            SmartyFiles.RemoveFile(pathToFile)
        Catch ex As Exception
            ErrorLog.Handle(ex, New Dictionary(Of String, Object) From {{"Path", pathToFile}}, False, Nothing)
        End Try
        Return Not PathExists(pathToFile)
    End Function

    Public Shared Function GetDirectoryName(pathToFile As String) As String
        Try
            Return Path.GetDirectoryName(pathToFile)
        Catch ex As Exception
            'NOP
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Deletes recursively and reports success by checking that the folder no longer exists, so a
    ''' missing folder also returns True.
    ''' </summary>
    Public Shared Function DirectoryDelete(pathToDirectory As String) As Boolean
        Try
            Directory.Delete(pathToDirectory, True)
        Catch ex As Exception
        End Try

        Return Not Directory.Exists(pathToDirectory)
    End Function

    ''' <summary>
    ''' Clears only the ReadOnly flag and keeps every other attribute, so a later delete is not
    ''' refused for that reason.
    ''' </summary>
    Public Shared Sub SetNormalFileAttribute(pathToFile As String)
        Try
            If String.IsNullOrEmpty(pathToFile) Then Return
            ' Set the file attribute to normal
            Dim attributes As FileAttributes = File.GetAttributes(pathToFile)
            If (attributes And FileAttributes.[ReadOnly]) = FileAttributes.[ReadOnly] Then
                File.SetAttributes(pathToFile, attributes And Not FileAttributes.[ReadOnly])
            End If
        Catch ex As UnauthorizedAccessException
            ' A UnauthorizedAccessException exception will be thrown if we do not have
            ' discovery permission on the file.
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True for a path that is already missing. The exception, if any, is passed out
    ''' through e. On the recycle-bin route the wrapper's own result is returned as is; on the
    ''' direct route the result is whether the path is gone afterwards.
    ''' </summary>
    Public Shared Function RemoveFile(filename As String, Optional ByRef e As Exception = Nothing) As Boolean
        Try
            If Not PathExists(filename) Then Return True
            SetNormalFileAttribute(filename)
            If Not _deleteToRecycleBin Then
                File.Delete(filename)
            Else
                Dim rs = FileOperationApiWrapper.MoveToRecycleBin(filename)
                Return rs
            End If
        Catch ex As Exception
            e = ex
        End Try
        Return Not PathExists(filename)
    End Function

    ''' <summary>
    ''' Picks a file under pathToApp to use as the app's icon source, trying in order: name matches
    ''' appName, same first letter, any top-level file with an icon, then files up to one subfolder
    ''' deep unless onlyTopDirectory. It returns "" when nothing yields an icon.
    ''' </summary>
    Shared Function SearchForAppIcon(ByRef appName As String, ByVal pathToApp As String, Optional onlyTopDirectory As Boolean = False) As String
        Dim files As New List(Of String)
        Dim icon As IntPtr
        Try
            If String.IsNullOrEmpty(appName) Then Return String.Empty
            If pathToApp Is Nothing Then Return String.Empty
            If Not PathExists(pathToApp) Then Return String.Empty
            If CheckIfInstallPathIsValid(pathToApp) = String.Empty Then Return String.Empty
            If pathToApp = String.Empty Then Return String.Empty
            pathToApp = GetPath(pathToApp)
            If Not pathToApp.EndsWith("\") Then pathToApp += "\"

            ' Sorting by extension in descending order puts lower-case ".ico" files before ".exe"
            ' and ".dll", so icon files are tried first within each stage.
            files = GetFiles(pathToApp, New String() {"*.exe", "*.ico", "*.dll"}, IO.SearchOption.TopDirectoryOnly).OrderByDescending(Function([file]) IO.Path.GetExtension([file])).ToList()
            Dim shortFileName As String
            For Each appFile As String In files
                shortFileName = GetFileName(appFile, True)
                ' A match means the file name without extension appears inside appName ignoring
                ' case, or FuzzySearch rates the two names similar at 0.6.
                If appName.ContainsNoCase(shortFileName) OrElse FuzzySearch.AreSimilar(appName, shortFileName, 0.6) Then
                    ' Each probe frees its icon handle right away; only the handle's value is then
                    ' tested, and any positive value counts as having an icon.
                    icon = ExtractIcon(IntPtr.Zero, appFile, 0)
                    If Not icon.Equals(IntPtr.Zero) Then DestroyIcon(icon)
                    If icon.ToInt64 > 0 Then
                        Return appFile
                    End If
                End If
            Next
            Dim firstLetterOriginal As String = appName.Substring(0, 1)
            For Each s In files.Where(Function(f) GetFileName(f, False).Substring(0, 1).Equals(firstLetterOriginal, StringComparison.InvariantCultureIgnoreCase))
                icon = ExtractIcon(IntPtr.Zero, s, 0)
                If Not icon.Equals(IntPtr.Zero) Then DestroyIcon(icon)
                If icon.ToInt64 > 0 Then
                    Return s
                End If
            Next
            For Each f As String In files
                icon = ExtractIcon(IntPtr.Zero, f, 0)
                If Not icon.Equals(IntPtr.Zero) Then DestroyIcon(icon)
                If icon.ToInt64 > 0 Then
                    Return f
                End If
            Next
            If onlyTopDirectory Then Return String.Empty
            ' Depth 2 with the default starting level 1 covers the top folder and its direct
            ' subfolders.
            files = GetFiles(pathToApp, New String() {"*.exe", "*.ico", "*.dll"}, IO.SearchOption.AllDirectories, 2)
            For Each f As String In files
                icon = ExtractIcon(IntPtr.Zero, f, 0)
                If Not icon.Equals(IntPtr.Zero) Then DestroyIcon(icon)
                If icon.ToInt64 > 0 Then
                    Return f
                End If
            Next
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            If files IsNot Nothing Then files.Clear()
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Removes every space, not just repeated ones.
    ''' </summary>
    Public Shared Function CompressSpaces(Txt As String) As String
        Return Txt.Replace(" ", "")
    End Function

    ''' <summary>
    ''' Instance method that turns each pair of hex digits into one character with Chr; "4142" gives
    ''' "AB". An odd length returns "", and a non-hex pair throws.
    ''' </summary>
    Public Function HexToStr(Data As String) As String
        Dim Pacote As String = ""

        If Data.Length Mod 2 <> 0 Then Return String.Empty

        For i As Integer = 0 To Data.Length - 1 Step 2
            Pacote += Chr(CInt("&H" + Data.Substring(i, 2)))
        Next

        Return Pacote
    End Function

    Public Shared Sub CreateShortcut(ByRef fileName As String,
                                     ByRef folder As String,
                                     ByRef target As String,
                                     Optional ByRef arguments As String = "",
                                     Optional ByRef iconfile As String = "")
        ' fileName is ByRef, so the caller's variable also gets ".lnk" appended.
        If Not fileName.EndsWith("lnk", StringComparison.InvariantCultureIgnoreCase) Then fileName += ".lnk"
        Try
            ' WScript.Shell is created late-bound, so every property below is resolved at run time
            ' through COM; the shortcut file is written only by Save.
            Dim file = CreateObject("WScript.Shell").CreateShortcut(folder + "\" + fileName)
            file.TargetPath = target
            file.WindowStyle = 1
            file.Description = String.Empty
            file.WorkingDirectory = folder
            ' Without an icon file, the shortcut takes its icon from the target.
            file.IconLocation = If(String.IsNullOrEmpty(iconfile), target, iconfile)
            file.Arguments = arguments
            file.Save()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads an existing shortcut through WScript.Shell and returns its target, passing its
    ''' arguments out through ByRef, with "" for none.
    ''' </summary>
    Public Shared Function GetTargetPath(
            pathToShortcut As String,
            Optional ByRef arguments As String = "") As String
        If String.IsNullOrEmpty(pathToShortcut) Then Return String.Empty
        Dim tshl = CreateObject("WScript.Shell")
        Dim tshlProperty = tshl.CreateShortcut(pathToShortcut)
        Dim shortcutLocation = tshlProperty.TargetPath
        arguments = tshlProperty.Arguments
        If String.IsNullOrEmpty(arguments) Then arguments = String.Empty
        ' A target under a " (x86)" folder that no longer exists is swapped for the same path
        ' without " (x86)" when that one exists. "C:\Program Files (x86)\App\a.exe" becomes
        ' "C:\Program Files\App\a.exe".
        If (shortcutLocation.Contains("(x86)") AndAlso Not PathExists(shortcutLocation)) AndAlso PathExists(shortcutLocation.Replace(" (x86)", "")) Then shortcutLocation = shortcutLocation.Replace(" (x86)", "")

        If shortcutLocation Is Nothing Then
            Return String.Empty
        Else
            Return shortcutLocation.ToString()
        End If
    End Function

    ''' <summary>
    ''' Reads a shortcut's working directory and passes it through CheckIfInstallPathIsValid, so
    ''' excluded or malformed folders come back as "".
    ''' </summary>
    Public Shared Function GetWorkingPath(fileName As String) As String
        If String.IsNullOrEmpty(fileName) Then Return String.Empty
        Dim shortcutProperty = CreateObject("WScript.Shell").CreateShortcut(fileName)
        Return CheckIfInstallPathIsValid(shortcutProperty.WorkingDirectory)
    End Function

    ''' <summary>
    ''' Returns the first top-level .exe whose name holds "UNIN" in any case, or "" when there is
    ''' none or the folder cannot be read.
    ''' </summary>
    Public Shared Function GetUninstallExe(ByRef path As String) As String
        Try
            For Each apath In IO.Directory.GetFiles(path, "*.exe", IO.SearchOption.TopDirectoryOnly)
                ' apath is a full path, so only its file name is matched, not the whole path.
                If IO.Path.GetFileName(apath).StartsWith("UNIN", StringComparison.InvariantCultureIgnoreCase) OrElse IO.Path.GetFileName(apath).ContainsNoCase("UNIN") Then Return apath
            Next
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' True for a non-empty rooted path with none of the loaded invalid characters.
    ''' </summary>
    Public Shared Function IsValidPath(pathToDirOrFile As String) As Boolean
        Try
            Return (Not String.IsNullOrEmpty(pathToDirOrFile)) AndAlso Path.IsPathRooted(pathToDirOrFile) AndAlso Not (pathToDirOrFile.Any(Function(c) _invalidChars.Contains(c)))
        Catch
            Return False
        End Try
    End Function

#End Region

End Class
End Namespace
