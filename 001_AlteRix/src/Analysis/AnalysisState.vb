' Pairs the list of analysis results with the list of tree nodes so both travel together as one
' object.
Namespace Analysis
Friend Class AnalysisState

    Public Property Results() As List(Of AlteRix.AnalyzeResult)
    Public Property Nodes() As List(Of AnalysisTree.AnalysisNode)

    Public Sub New(ByVal results As List(Of AlteRix.AnalyzeResult), ByVal nodes As List(Of AnalysisTree.AnalysisNode))
        Me.Results = results
        Me.Nodes = nodes
    End Sub

End Class
End Namespace
