' Serializable pair of a path and an exception; the class does not itself derive from Exception.
Namespace AlteRix
<Serializable()>
Public Class PathDeleteException
    Public Property Path As String
    Public Property [Exception] As System.Exception

    Public Sub New(path As String, [exception] As System.Exception)
        Me.Path = path

        ' A missing exception becomes an empty IOException, so Exception is never Nothing.
        If [exception] Is Nothing Then
            [exception] = New System.IO.IOException("")
        End If

        Me.Exception = [exception]
    End Sub
End Class
End Namespace
