' Orders SuperTabItem tabs by the SmartyGroup held in each CommandParameter, comparing GroupIndex
' and using an ordinal Name comparison only when both indexes are 99999.
Imports DevComponents.DotNetBar
Imports AlteRix

Namespace Common
Class GroupTabComparer : Implements IComparer

    ''' <summary>
    ''' Compares two <see cref="SuperTabItem"/>'s CommandParameter types (<see cref="SmartyGroup"/>) by 
    ''' GroupIndex ascending order (ie. Group1,Group2,Group3...)
    ''' </summary>
    Public Function Compare(x As Object,
                            y As Object) As Integer Implements IComparer.Compare

        Dim objectX As SuperTabItem = DirectCast(x, SuperTabItem)
        Dim objectY As SuperTabItem = DirectCast(y, SuperTabItem)
        ' Both tabs and their CommandParameter must be non-null SmartyGroup values, since nothing
        ' is checked before these casts.
        Dim smartyGroupX As SmartyGroup = DirectCast(objectX.CommandParameter, SmartyGroup)
        Dim smartyGroupY As SmartyGroup = DirectCast(objectY.CommandParameter, SmartyGroup)

        ' For indexes 3 and 99999 the index comparison returns a negative value, so the indexed
        ' group comes first.
        If smartyGroupX.GroupIndex <> 99999 OrElse
           smartyGroupY.GroupIndex <> 99999 Then
            Return smartyGroupX.GroupIndex.CompareTo(smartyGroupY.GroupIndex)
        Else
            Return String.Compare(smartyGroupX.Name, smartyGroupY.Name, StringComparison.Ordinal)
        End If
    End Function
End Class
End Namespace
