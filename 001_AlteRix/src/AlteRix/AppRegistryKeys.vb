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

    ''' <summary>
    ''' The hive, RootKey.
    ''' </summary>
    Public ReadOnly Property RegHive As RegistryClasses
        Get
            Return RootKey
        End Get
    End Property

    ''' <summary>
    ''' The Uninstall key, SubKey.
    ''' </summary>
    Public ReadOnly Property Key As String
        Get
            Return SubKey
        End Get
    End Property

    ''' <summary>
    ''' The app key of an entry that stands for one app (Keys holds just that key). Of several keys
    ''' it is the first; an empty entry gives Nothing.
    ''' </summary>
    Public ReadOnly Property CustomName As String
        Get
            Return Keys.FirstOrDefault()
        End Get
    End Property

End Class
End Namespace
