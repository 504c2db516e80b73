Imports System.Diagnostics.CodeAnalysis

Namespace AlteRix.Consumers
    ''' <summary>
    ''' Two registry results count as one entry only when their delete-folder flags match. Whole-key
    ''' results then match on key path alone. Value results also need the same value name.
    ''' </summary>
    Friend Class Advisor
        Implements IEqualityComparer(Of RegistryResult)

        Public Sub New()
            RequestSingletonConsumer.SetPublisher()
        End Sub

        Public Overloads Function Equals(x As RegistryResult, y As RegistryResult) As Boolean Implements IEqualityComparer(Of RegistryResult).Equals
            If Object.ReferenceEquals(x, y) Then
                Return True
            ElseIf x Is Nothing Or y Is Nothing Then
                Return False
            ElseIf x.DeleteEntireFolder <> y.DeleteEntireFolder Then
                Return False
            ElseIf x.DeleteEntireFolder Then
                Return String.Equals(x.RootKeyAndSubKey, y.RootKeyAndSubKey, StringComparison.InvariantCultureIgnoreCase)
            Else
                ' The key path is compared without regard to case, but the value name is compared
                ' ordinally, so "Path" and "path" are different values.
                Return String.Equals(x.RootKeyAndSubKey, y.RootKeyAndSubKey, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Equals(x.ValueName, y.ValueName)
            End If
        End Function

        <SuppressMessage("ReSharper", "NonReadonlyMemberInGetHashCode")>
        Public Overloads Function GetHashCode(obj As RegistryResult) As Integer Implements IEqualityComparer(Of RegistryResult).GetHashCode
            Return StringComparer.InvariantCultureIgnoreCase.GetHashCode(If(obj.RootKeyAndSubKey, String.Empty)) Xor If(obj.DeleteEntireFolder, 0, If(obj.ValueName, String.Empty).GetHashCode())
        End Function
    End Class
End Namespace
