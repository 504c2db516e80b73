Imports AlteRix

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Friend Class AnalyzeData
	Public Property Results() As List(Of AnalyzeResult)
	Public Property Entries() As List(Of ICCLDLDEOHJKFNAJLBEBJMLOAKHMENGMKFBO)

	''' <summary>
	''' Both lists are stored as passed. Null is not rejected.
	''' </summary>
	Public Sub New(ByVal resultList As List(Of AnalyzeResult), ByVal entryList As List(Of ICCLDLDEOHJKFNAJLBEBJMLOAKHMENGMKFBO))
		Me.Results = resultList
		Me.Entries = entryList
	End Sub
End Class
End Namespace
