' Orders DotNetBar buttons so that those whose Tag reads "$default$" in any letter case come
' first, or last when the comparer is built with False. All other buttons are sorted by ordinal
' comparison of their Text.
Imports DevComponents.DotNetBar

Namespace ButtonSorting
Class DefaultOnTopComparer
	Implements IComparer

	Private ReadOnly _defaultOnTop As Boolean
	Sub New(Optional defaultOnTop As Boolean = True)
		_defaultOnTop = defaultOnTop
	End Sub
	Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
		Dim i1 As ButtonItem = CType(x, ButtonItem)
		Dim i2 As ButtonItem = CType(y, ButtonItem)
		' A Nothing item sorts first; two Nothing items are equal.
		If i1 Is Nothing Then
			Return If(i2 Is Nothing, 0, -1)
		End If
		If i2 Is Nothing Then
			Return 1
		End If
		Dim ip1 As Boolean? = i1.Tag?.ToString.Equals("$default$", StringComparison.CurrentCultureIgnoreCase)
		' Two default-tagged buttons compare equal; a missing Tag makes ip1 Nothing, which this
		' test treats as False, so the checks below decide.
		If ip1 AndAlso i2.Tag?.ToString.Equals("$default$", StringComparison.CurrentCultureIgnoreCase) Then Return 0
		If i1.Tag?.ToString.Equals("$default$", StringComparison.CurrentCultureIgnoreCase) = True Then
			Return If(_defaultOnTop, -1, 1)
		End If
		If i2.Tag?.ToString.Equals("$default$", StringComparison.CurrentCultureIgnoreCase) = True Then
			Return If(_defaultOnTop, 1, -1)
		End If

		Return String.Compare(i1.Text, i2.Text, StringComparison.Ordinal)
	End Function
End Class
End Namespace
