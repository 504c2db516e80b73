' Read-only pair of a group name and its display title; the one-argument constructor sets the
' title to an empty string.
Namespace AlteRix
Public Class LocalizedGroupName
    Public ReadOnly Property Name As String = String.Empty

    Public ReadOnly Property Title As String = String.Empty

    Public Sub New(name As String, description As String)
        Me.Name = name
        Me.Title = description
    End Sub

    Public Sub New(name As String)
        Me.Name = name
        Me.Title = String.Empty
    End Sub
End Class
End Namespace
