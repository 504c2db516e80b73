' Sorts tab items by the GroupIndex of the SmartyGroup each holds in CommandParameter, lowest
' first.
Imports DevComponents.DotNetBar
Imports AlteRix

Namespace TabSorting
Class GroupIndexComparer
	Implements IComparer

	Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
		Dim i1 As SuperTabItem = CType(x, SuperTabItem)
		Dim i2 As SuperTabItem = CType(y, SuperTabItem)
		Dim g1 As SmartyGroup = CType(i1.CommandParameter, SmartyGroup)
		Dim g2 As SmartyGroup = CType(i2.CommandParameter, SmartyGroup)
		' Only when both groups have index 99999 are they ordered by name; 5 against 99999 still
		' puts 5 first.
		If g1.GroupIndex = 99999 AndAlso g2.GroupIndex = 99999 Then
			Return String.Compare(g1.Name, g2.Name, StringComparison.Ordinal)

		End If
		Return g1.GroupIndex.CompareTo(g2.GroupIndex)

	End Function
End Class
End Namespace
