' Orders ButtonItem objects for sorting: Nothing sorts first, then any item whose Tag text equals
' "$default$" (ignoring case) goes to the front when ascending or the back when descending, and
' all other pairs fall back to an ordinal comparison of Text.
Imports DevComponents.DotNetBar

Namespace Common
''' <summary>
''' Category/Item sorter, default category first
''' </summary>
Class CategoryComparer : Implements IComparer

    ''' <summary>
    ''' Sort direction
    ''' </summary>
    Private ReadOnly _ascending As Boolean

    Public Sub New(Optional ascending As Boolean = True)
        _ascending = ascending
    End Sub


    Public Function Compare(x As Object,
                            y As Object) As Integer Implements IComparer.Compare

        Dim objectX As ButtonItem = DirectCast(x, ButtonItem)
        Dim objectY As ButtonItem = DirectCast(y, ButtonItem)

        If (objectX Is Nothing) Then
            Return If(objectY Is Nothing, 0, -1)
        End If

        If (objectY Is Nothing) Then
            Return 1
        End If

        ' A Nothing Tag makes the null-conditional chain yield Nothing, which If treats as False,
        ' so untagged items count as non-default.
        If objectX.Tag?.ToString().Equals("$default$", StringComparison.CurrentCultureIgnoreCase) AndAlso
           objectY.Tag?.ToString().Equals("$default$", StringComparison.CurrentCultureIgnoreCase) Then
            Return 0
        End If

        If (objectX.Tag?.ToString().Equals("$default$", StringComparison.CurrentCultureIgnoreCase)) Then
            Return If(_ascending, -1, 1)
        End If

        If (objectY.Tag?.ToString().Equals("$default$", StringComparison.CurrentCultureIgnoreCase)) Then
            Return If(_ascending, 1, -1)
        End If

        ' The direction flag is not applied here, and ordinal order is case-sensitive, so "Zeta"
        ' sorts before "alpha".
        Return String.Compare(objectX.Text, objectY.Text, StringComparison.Ordinal)
    End Function
End Class
End Namespace
