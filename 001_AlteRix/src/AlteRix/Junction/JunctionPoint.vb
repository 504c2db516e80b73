' The directory link that JunctionPointService leaves where a folder was moved away from, written
' from its callers (the class was missing). A directory symbolic link does the junction's work:
' CreateSymbolicLinkW on Windows, symlink(2) where the program runs under Mono on Unix.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace AlteRix.Junction
Public Class JunctionPoint

    Private Const SYMBOLIC_LINK_FLAG_DIRECTORY As Integer = 1
    Private Const FILE_FLAG_BACKUP_SEMANTICS As Integer = &H2000000
    Private Const OPEN_EXISTING As Integer = 3
    Private Const FILE_SHARE_ALL As Integer = 7

    Private Shared ReadOnly IsUnix As Boolean = Environment.OSVersion.Platform = PlatformID.Unix

    Private Sub New()
    End Sub

    ''' <summary>
    ''' True when a link is found at the path, even one whose target is gone.
    ''' </summary>
    Public Shared Function Exists(path As String) As Boolean
        Return IsJunctionPoint(path)
    End Function

    Private Shared Function IsJunctionPoint(path As String) As Boolean
        If String.IsNullOrEmpty(path) Then Return False
        Try
            Return (File.GetAttributes(NativePath(path)) And FileAttributes.ReparsePoint) = FileAttributes.ReparsePoint
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Makes junctionPoint a link to targetDir, which must be an existing folder. An existing
    ''' link or empty folder at junctionPoint is replaced only when overwrite is set.
    ''' </summary>
    Public Shared Sub Create(junctionPoint As String, targetDir As String, overwrite As Boolean)
        Dim linkPath = NativePath(junctionPoint)
        Dim targetPath = System.IO.Path.GetFullPath(NativePath(targetDir))

        If Not Directory.Exists(targetPath) Then Throw New IOException($"Target path does not exist or is not a directory: {targetDir}")

        If Directory.Exists(linkPath) OrElse IsJunctionPoint(linkPath) Then
            If Not overwrite Then Throw New IOException($"Directory already exists and overwrite parameter is false: {junctionPoint}")
            Directory.Delete(linkPath)
        End If

        Dim created = If(IsUnix, symlink(targetPath, linkPath) = 0, CreateSymbolicLinkW(linkPath, targetPath, SYMBOLIC_LINK_FLAG_DIRECTORY))
        If Not created Then Throw New IOException($"Unable to create junction point at {junctionPoint}")
    End Sub

    ''' <summary>
    ''' Removes the link only; the folder it points to stays. A path that is no link is left alone.
    ''' </summary>
    Public Shared Sub Delete(junctionPoint As String)
        If IsJunctionPoint(junctionPoint) Then Directory.Delete(NativePath(junctionPoint))
    End Sub

    ''' <summary>
    ''' The folder the link points to, or an empty string when the path is no link.
    ''' </summary>
    Public Shared Function GetTarget(junctionPoint As String) As String
        If Not IsJunctionPoint(junctionPoint) Then Return String.Empty
        Dim linkPath = NativePath(junctionPoint)

        If IsUnix Then
            Dim buffer(4095) As Byte
            Dim length = readlink(linkPath, buffer, New IntPtr(buffer.Length)).ToInt32()
            Return If(length > 0, Encoding.UTF8.GetString(buffer, 0, length), String.Empty)
        End If

        Using handle = CreateFileW(linkPath, 0, FILE_SHARE_ALL, IntPtr.Zero, OPEN_EXISTING, FILE_FLAG_BACKUP_SEMANTICS, IntPtr.Zero)
            If handle.IsInvalid Then Return String.Empty
            Dim finalPath As New StringBuilder(1024)
            Dim length = GetFinalPathNameByHandleW(handle, finalPath, finalPath.Capacity, 0)
            If length <= 0 OrElse length >= finalPath.Capacity Then Return String.Empty
            ' The name comes back as "\\?\C:\dir" or "\\?\UNC\server\share\dir".
            Dim target = finalPath.ToString()
            If target.StartsWith("\\?\UNC\") Then Return "\" & target.Substring(7)
            If target.StartsWith("\\?\") Then Return target.Substring(4)
            Return target
        End Using
    End Function

    ''' <summary>
    ''' The program writes Windows paths; under Mono on Unix the native calls need "/", and the
    ''' drive letter is dropped as the Windows API stand-in does ("C:\Apps\x" is /Apps/x).
    ''' </summary>
    Private Shared Function NativePath(path As String) As String
        If IsUnix AndAlso path.Length > 2 AndAlso Char.IsLetter(path(0)) AndAlso path(1) = ":"c AndAlso (path(2) = "\"c OrElse path(2) = "/"c) Then path = path.Substring(2)
        Return If(IsUnix, path.Replace("\"c, "/"c), path).TrimEnd(System.IO.Path.DirectorySeparatorChar)
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function CreateSymbolicLinkW(symlinkFileName As String, targetFileName As String, flags As Integer) As <MarshalAs(UnmanagedType.I1)> Boolean
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function CreateFileW(fileName As String, desiredAccess As Integer, shareMode As Integer, securityAttributes As IntPtr, creationDisposition As Integer, flagsAndAttributes As Integer, templateFile As IntPtr) As Microsoft.Win32.SafeHandles.SafeFileHandle
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function GetFinalPathNameByHandleW(file As Microsoft.Win32.SafeHandles.SafeFileHandle, filePath As StringBuilder, filePathLength As Integer, flags As Integer) As Integer
    End Function

    <DllImport("libc", SetLastError:=True)>
    Private Shared Function symlink(target As String, linkPath As String) As Integer
    End Function

    <DllImport("libc", SetLastError:=True)>
    Private Shared Function readlink(path As String, buffer As Byte(), bufferSize As IntPtr) As IntPtr
    End Function

End Class
End Namespace
