Imports System.Diagnostics.CodeAnalysis

Namespace AlteRix.Properties
    ''' <summary>
    ''' Two service results count as one when their delete-folder flags match and both key name and
    ''' image path match, ignoring case.
    ''' </summary>
    Friend Class FieldWrapperProperty
        Implements IEqualityComparer(Of ServiceResult)

        Public Sub New()
            Consumers.RequestSingletonConsumer.SetPublisher()
        End Sub

        Public Overloads Function Equals(x As ServiceResult, y As ServiceResult) As Boolean Implements IEqualityComparer(Of ServiceResult).Equals
            If Object.ReferenceEquals(x, y) Then
                Return True
            ElseIf x Is Nothing Or y Is Nothing Then
                Return False
            ElseIf x.DeleteEntireFolder <> y.DeleteEntireFolder Then
                Return False
            Else
                ' Both RegKeyName and ImagePath must be non-null here, because Equals is called on
                ' the instance.
                Return x.RegKeyName.Equals(y.RegKeyName, StringComparison.InvariantCultureIgnoreCase) AndAlso x.ImagePath.Equals(y.ImagePath, StringComparison.InvariantCultureIgnoreCase)
            End If
        End Function

        <SuppressMessage("ReSharper", "NonReadonlyMemberInGetHashCode")>
        Public Overloads Function GetHashCode(obj As ServiceResult) As Integer Implements IEqualityComparer(Of ServiceResult).GetHashCode
            ' Lowercasing both parts keeps the hash in step with the case-insensitive Equals. For
            ' example, "Svc" and "SVC" hash alike.
            Return (obj.RegKeyName.ToLowerInvariant() & obj.ImagePath.ToLowerInvariant()).GetHashCode()
        End Function
    End Class
End Namespace
