' Equality comparer for RegistryResult. Two results match when their DeleteEntireFolder flags
' agree and their RootKeyAndSubKey values match ignoring case. For value entries, ValueName must
' also match.
Imports AlteRix

Namespace RegistryResultComparers
    Friend Class RegistryResultComparer
        Implements IEqualityComparer(Of RegistryResult)


        Public Shadows Function Equals(x As RegistryResult, y As RegistryResult) As Boolean Implements IEqualityComparer(Of RegistryResult).Equals
            If Object.ReferenceEquals(x, y) Then Return True
            If (x Is Nothing Or y Is Nothing) Then Return False
            If (x.DeleteEntireFolder <> y.DeleteEntireFolder) Then Return False

            ' A whole-key deletion covers every value under the key, so ValueName is not compared.
            If x.DeleteEntireFolder Then
                Return String.Equals(x.RootKeyAndSubKey, y.RootKeyAndSubKey, StringComparison.InvariantCultureIgnoreCase)
            End If

            Return (String.Equals(x.RootKeyAndSubKey, y.RootKeyAndSubKey, StringComparison.InvariantCultureIgnoreCase) AndAlso
                    String.Equals(x.ValueName, y.ValueName, StringComparison.InvariantCultureIgnoreCase))
        End Function

        ''' <summary>
        ''' Builds one string per result with a |KEY or |VAL suffix, so the flag affects the hash,
        ''' and includes ValueName only for value entries, as Equals does; for example, key
        ''' HKCU\Software\X with value Path hashes HKCU\Software\X|Path|VAL.
        ''' </summary>
        Public Shadows Function GetHashCode(obj As RegistryResult) As Integer Implements IEqualityComparer(Of RegistryResult).GetHashCode
            If obj Is Nothing Then Return 0
            Dim rootKeyAndSubKey As String = If(obj.RootKeyAndSubKey Is Nothing, String.Empty, obj.RootKeyAndSubKey)
            Dim separator As String = If(obj.DeleteEntireFolder, "|KEY", "|VAL")

            If obj.DeleteEntireFolder Then Return StringComparer.InvariantCultureIgnoreCase.GetHashCode(rootKeyAndSubKey & separator)

            Dim valueName As String = If(obj.ValueName Is Nothing, String.Empty, obj.ValueName)
            Return StringComparer.InvariantCultureIgnoreCase.GetHashCode(rootKeyAndSubKey & "|" & valueName & separator)
        End Function
    End Class
End Namespace
