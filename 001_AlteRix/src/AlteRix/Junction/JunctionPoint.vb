Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace AlteRix.Junction
Public Class JunctionPoint

    Private Const SYMBOLIC_LINK_FLAG_DIRECTORY As Integer = 1
    Private Const FILE_ATTRIBUTE_DIRECTORY As Integer = &H10
    Private Const FILE_ATTRIBUTE_REPARSE_POINT As Integer = &H400
    Private Const INVALID_FILE_ATTRIBUTES As Integer = -1
    Private Const FILE_FLAG_BACKUP_SEMANTICS As Integer = &H2000000
    Private Const OPEN_EXISTING As Integer = 3
    Private Const FILE_SHARE_ALL As Integer = 7
    Private Shared ReadOnly INVALID_HANDLE_VALUE As New IntPtr(-1)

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
        Dim attributes = GetFileAttributesW(path)
        Return attributes <> INVALID_FILE_ATTRIBUTES AndAlso (attributes And FILE_ATTRIBUTE_REPARSE_POINT) = FILE_ATTRIBUTE_REPARSE_POINT
    End Function

    ''' <summary>
    ''' Makes junctionPoint a link to targetDir, which must be an existing folder. An existing
    ''' link or empty folder at junctionPoint is replaced only when overwrite is set.
    ''' </summary>
    Public Shared Sub Create(junctionPoint As String, targetDir As String, overwrite As Boolean)
        Dim targetAttributes = GetFileAttributesW(targetDir)
        If targetAttributes = INVALID_FILE_ATTRIBUTES OrElse (targetAttributes And FILE_ATTRIBUTE_DIRECTORY) = 0 Then Throw New IOException($"Target path does not exist or is not a directory: {targetDir}")

        Dim linkAttributes = GetFileAttributesW(junctionPoint)
        If linkAttributes <> INVALID_FILE_ATTRIBUTES AndAlso (linkAttributes And (FILE_ATTRIBUTE_DIRECTORY Or FILE_ATTRIBUTE_REPARSE_POINT)) <> 0 Then
            If Not overwrite Then Throw New IOException($"Directory already exists and overwrite parameter is false: {junctionPoint}")
            If Not RemoveDirectoryW(junctionPoint) Then Throw New IOException($"Unable to remove {junctionPoint}")
        End If

        If Not CreateSymbolicLinkW(junctionPoint, targetDir, SYMBOLIC_LINK_FLAG_DIRECTORY) Then Throw New IOException($"Unable to create junction point at {junctionPoint}")
    End Sub

    ''' <summary>
    ''' Removes the link only; the folder it points to stays. A path that is no link is left alone.
    ''' </summary>
    Public Shared Sub Delete(junctionPoint As String)
        If IsJunctionPoint(junctionPoint) AndAlso Not RemoveDirectoryW(junctionPoint) Then Throw New IOException($"Unable to delete junction point at {junctionPoint}")
    End Sub

    ''' <summary>
    ''' The folder the link points to, or an empty string when the path is no link.
    ''' </summary>
    Public Shared Function GetTarget(junctionPoint As String) As String
        If Not IsJunctionPoint(junctionPoint) Then Return String.Empty

        Dim handle = CreateFileW(junctionPoint, 0, FILE_SHARE_ALL, IntPtr.Zero, OPEN_EXISTING, FILE_FLAG_BACKUP_SEMANTICS, IntPtr.Zero)
        If handle = INVALID_HANDLE_VALUE Then Return String.Empty
        Try
            Dim finalPath As New StringBuilder(1024)
            Dim length = GetFinalPathNameByHandleW(handle, finalPath, finalPath.Capacity, 0)
            If length <= 0 OrElse length >= finalPath.Capacity Then Return String.Empty
            ' The name comes back as "\\?\C:\dir" or "\\?\UNC\server\share\dir".
            Dim target = finalPath.ToString()
            If target.StartsWith("\\?\UNC\") Then Return "\" & target.Substring(7)
            If target.StartsWith("\\?\") Then Return target.Substring(4)
            Return target
        Finally
            CloseHandle(handle)
        End Try
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function GetFileAttributesW(fileName As String) As Integer
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function CreateSymbolicLinkW(symlinkFileName As String, targetFileName As String, flags As Integer) As <MarshalAs(UnmanagedType.I1)> Boolean
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function RemoveDirectoryW(pathName As String) As Boolean
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function CreateFileW(fileName As String, desiredAccess As Integer, shareMode As Integer, securityAttributes As IntPtr, creationDisposition As Integer, flagsAndAttributes As Integer, templateFile As IntPtr) As IntPtr
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function GetFinalPathNameByHandleW(file As IntPtr, filePath As StringBuilder, filePathLength As Integer, flags As Integer) As Integer
    End Function

    <DllImport("kernel32.dll", SetLastError:=True)>
    Private Shared Function CloseHandle(handle As IntPtr) As Boolean
    End Function

End Class
End Namespace
