' Equality comparer treating two ServiceResult objects as the same when their DeleteEntireFolder
' flags agree and both RegKeyName and ImagePath match ignoring case.
Imports AlteRix

Namespace ServiceResultComparers
    Friend Class ServiceResultComparer
        Implements IEqualityComparer(Of ServiceResult)


        Public Shadows Function Equals(x As ServiceResult, y As ServiceResult) As Boolean Implements IEqualityComparer(Of ServiceResult).Equals
            If Object.ReferenceEquals(x, y) Then Return True
            If x Is Nothing Or y Is Nothing Then Return False

            If x.DeleteEntireFolder <> y.DeleteEntireFolder Then Return False
            Return x.RegKeyName.Equals(y.RegKeyName, StringComparison.InvariantCultureIgnoreCase) AndAlso
                   x.ImagePath.Equals(y.ImagePath, StringComparison.InvariantCultureIgnoreCase)
        End Function

        ''' <summary>
        ''' Hashes the lowercased name and path so that case-only differences collide, as Equals
        ''' requires; the flag is not hashed, but Equals still separates results that differ only by
        ''' it.
        ''' </summary>
        Public Shadows Function GetHashCode(obj As ServiceResult) As Integer Implements IEqualityComparer(Of ServiceResult).GetHashCode
            Return (obj.RegKeyName.ToLowerInvariant() & obj.ImagePath.ToLowerInvariant()).GetHashCode()
        End Function
    End Class
End Namespace
