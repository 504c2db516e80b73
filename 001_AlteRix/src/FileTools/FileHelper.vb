Imports System.IO

Namespace FileTools
Public Class FileHelper

    Private Sub New()
    End Sub

    Public Shared Function GetFiles(path As String, searchPattern As String, searchOption As SearchOption) As List(Of String)
        Return Directory.GetFiles(path, searchPattern, searchOption).ToList()
    End Function

    ''' <summary>
    ''' Clears read-only, hidden and system, so the file can be moved and deleted.
    ''' </summary>
    Public Shared Sub ResetAttributes(pathToFile As String)
        File.SetAttributes(pathToFile, FileAttributes.Normal)
    End Sub

    Public Shared Sub DeleteFile(pathToFile As String)
        File.Delete(pathToFile)
    End Sub

End Class
End Namespace
