' Deletes files or folders through the shell's SHFileOperation function, either to the Recycle Bin
' or permanently. Each method builds an SHFILEOPSTRUCT with a delete operation, a
' double-null-terminated path and option flags, and passes it by reference to the native call.
' Exceptions are caught and reported as False. The Recycle Bin methods judge success by checking
' the disk afterwards, while the permanent delete relies on the native return code.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace AlteRix
Partial Public Class FileOperationApiWrapper

#Region " Initialization "

    Sub New()

    End Sub

#End Region

#Region " Public Methods "

    Public Shared Function MoveToRecycleBin(path As String, flags As FILEOP_FLAGS) As Boolean
        Try
            Dim operation As New SHFILEOPSTRUCT
            operation.wFunc = FileFuncFlags.FO_DELETE
            ' pFrom is a list of null-separated names that ends with an extra null. Appending two
            ' nulls makes a one-item list; without the final terminator the shell would read past
            ' the string.
            operation.pFrom = path & vbNullChar & vbNullChar
            ' FOF_ALLOWUNDO is what sends the item to the Recycle Bin instead of deleting it. It
            ' is always added, whatever flags the caller passes.
            operation.fFlags = FILEOP_FLAGS.FOF_ALLOWUNDO Or flags
            SHFileOperation(operation)
            ' The native return value is ignored. The result is True when neither a directory nor
            ' a file exists at path afterwards, which is also the case if the path never existed.
            Return Not Directory.Exists(path) AndAlso Not File.Exists(path)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function MoveToRecycleBin(path As String) As Boolean
        ' No confirmation prompt, but the shell still warns when an item cannot be recycled and
        ' would be deleted permanently.
        Return MoveToRecycleBin(path, FILEOP_FLAGS.FOF_NOCONFIRMATION Or FILEOP_FLAGS.FOF_WANTNUKEWARNING)
    End Function

    Public Shared Function MoveToRecycleBinSilent(path As String) As Boolean
        Return MoveToRecycleBin(path, FILEOP_FLAGS.FOF_SILENT Or FILEOP_FLAGS.FOF_NOCONFIRMATION Or FILEOP_FLAGS.FOF_ALLOWUNDO Or FILEOP_FLAGS.FOF_NOERRORUI)
    End Function

    ''' <summary>
    ''' Without FOF_ALLOWUNDO the deletion is permanent. The result is True only when
    ''' SHFileOperation returns 0.
    ''' </summary>
    Private Shared Function Delete(path As String, flags As FILEOP_FLAGS) As Boolean
        Try
            Dim operation As New SHFILEOPSTRUCT
            operation.wFunc = FileFuncFlags.FO_DELETE
            operation.pFrom = path & vbNullChar & vbNullChar
            operation.fFlags = flags
            Return SHFileOperation(operation) = 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function DeleteSilent(path As String) As Boolean
        Return Delete(path, FILEOP_FLAGS.FOF_SILENT Or FILEOP_FLAGS.FOF_NOCONFIRMATION Or FILEOP_FLAGS.FOF_NOERRORUI)
    End Function

#End Region

#Region " Windows API "

    <DllImport("shell32.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function SHFileOperation(ByRef lpFileOp As SHFILEOPSTRUCT) As Integer
    End Function

    ''' <summary>
    ''' Field order and the marshaling sizes follow the native structure: wFunc is 32-bit and fFlags
    ''' is 16-bit. hwnd and pTo are left at their defaults, meaning no owner window and no
    ''' destination for a delete.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Public Structure SHFILEOPSTRUCT
        Public hwnd As IntPtr
        <MarshalAs(UnmanagedType.U4)> Public wFunc As FileFuncFlags
        <MarshalAs(UnmanagedType.LPWStr)> Public pFrom As String
        <MarshalAs(UnmanagedType.LPWStr)> Public pTo As String
        <MarshalAs(UnmanagedType.U2)> Public fFlags As FILEOP_FLAGS
        <MarshalAs(UnmanagedType.Bool)> Public fAnyOperationsAborted As Boolean
        Public hNameMappings As IntPtr
        <MarshalAs(UnmanagedType.LPWStr)> Public lpszProgressTitle As String
    End Structure

#End Region

End Class
End Namespace
