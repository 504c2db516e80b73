Imports System.Diagnostics.CodeAnalysis

Namespace AlteRix.Properties
    ''' <summary>
    ''' File results match on path, ignoring case, and only when both carry the same delete-folder
    ''' flag.
    ''' </summary>
    Friend Class StubWrapperProperty
        Implements IEqualityComparer(Of FileResult)

        Public Sub New()
            Consumers.RequestSingletonConsumer.SetPublisher()
        End Sub

        Public Overloads Function Equals(x As FileResult, y As FileResult) As Boolean Implements IEqualityComparer(Of FileResult).Equals
            If Object.ReferenceEquals(x, y) Then
                Return True
            ElseIf x Is Nothing Or y Is Nothing Then
                Return False
            ElseIf x.DeleteEntireFolder <> y.DeleteEntireFolder Then
                Return False
            Else
                Return String.Equals(x.PathToFile, y.PathToFile, StringComparison.InvariantCultureIgnoreCase)
            End If
        End Function

        <SuppressMessage("ReSharper", "NonReadonlyMemberInGetHashCode")>
        Public Overloads Function GetHashCode(obj As FileResult) As Integer Implements IEqualityComparer(Of FileResult).GetHashCode
            Dim pathHash As Integer = If(obj.PathToFile Is Nothing, 0, StringComparer.InvariantCultureIgnoreCase.GetHashCode(obj.PathToFile))
            Return pathHash Xor obj.DeleteEntireFolder.GetHashCode()
        End Function
    End Class
End Namespace
