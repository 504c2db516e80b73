' Equality comparer that treats two FileResult objects as the same when their DeleteEntireFolder
' flags match and their PathToFile values match ignoring case.
Imports AlteRix

Namespace FileResultComparers
    Friend Class FileResultComparer
        Implements IEqualityComparer(Of FileResult)


        Public Shadows Function Equals(x As FileResult, y As FileResult) As Boolean Implements IEqualityComparer(Of FileResult).Equals
            If Object.ReferenceEquals(x, y) Then Return True
            If (x Is Nothing Or y Is Nothing) Then Return False
            If (x.DeleteEntireFolder <> y.DeleteEntireFolder) Then Return False

            Return String.Equals(x.PathToFile, y.PathToFile, StringComparison.InvariantCultureIgnoreCase)
        End Function

        ''' <summary>
        ''' Hashes the path case-insensitively with the flag XORed in, consistent with Equals; a
        ''' null path hashes as an empty string.
        ''' </summary>
        Public Shadows Function GetHashCode(obj As FileResult) As Integer Implements IEqualityComparer(Of FileResult).GetHashCode
            If obj Is Nothing Then Return 0

            Dim s As String = If(obj.PathToFile Is Nothing, String.Empty, obj.PathToFile)
            Return StringComparer.InvariantCultureIgnoreCase.GetHashCode(s) Xor obj.DeleteEntireFolder.GetHashCode()
        End Function
    End Class
End Namespace
