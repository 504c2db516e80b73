Namespace AlteRix
Public Class AppRegistryKeys

    Public Property RootKey As RegistryClasses

    Public Property SubKey As String

    ''' <summary>
    ''' The sequence is kept as passed, so a lazy query runs again on each enumeration.
    ''' </summary>
    Public Property Keys As IEnumerable(Of String)

    Public Sub New(rootKey As RegistryClasses, subKey As String, keys As IEnumerable(Of String))
        Me.RootKey = rootKey
        Me.SubKey = subKey
        Me.Keys = keys
    End Sub

End Class
End Namespace
