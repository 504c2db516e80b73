Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Namespace AlteRix
Public Class Serializer

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Replaces the file. Errors are logged and give False.
    ''' </summary>
    Public Shared Function SerializeObject(pathToFile As String, objectToSave As Object) As Boolean
        Try
            Using stream As New FileStream(pathToFile, FileMode.Create, FileAccess.Write)
                Dim formatter As New BinaryFormatter()
                formatter.Serialize(stream, objectToSave)
            End Using
            Return True
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' loadedObject is set only when True is returned. A missing or unreadable file gives False.
    ''' </summary>
    Public Shared Function DeSerializeObject(pathToFile As String, ByRef loadedObject As Object) As Boolean
        If Not File.Exists(pathToFile) Then Return False
        Try
            Using stream As New FileStream(pathToFile, FileMode.Open, FileAccess.Read)
                Dim formatter As New BinaryFormatter()
                loadedObject = formatter.Deserialize(stream)
            End Using
            Return True
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return False
    End Function

End Class
End Namespace
