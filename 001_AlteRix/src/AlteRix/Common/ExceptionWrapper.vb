' Holds a registry location as a root value, a subkey path and a set of key names, all given
' through the constructor and still settable afterwards.
Imports Microsoft.Win32
Imports SmartyApp

Namespace AlteRix.Common
    Public Class ExceptionWrapper
        Public Sub New(ByVal rootKey As RegistryClasses, ByVal subKey As String, ByVal keys As IEnumerable(Of String))
            Me.RootKey = rootKey
            Me.SubKey = subKey
            Me.Keys = keys
        End Sub

        Public Property RootKey As RegistryClasses

        Public Property SubKey As String

        Public Property Keys As IEnumerable(Of String)
    End Class
End Namespace
