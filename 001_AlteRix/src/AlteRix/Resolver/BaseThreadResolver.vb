' Holds a list of AnalyzeResult items and a list of ManagerAnnotation nodes, both passed to the
' constructor and exposed as settable properties.
Imports AlteRix.Managers
Imports AlteRix.Templates

Namespace AlteRix.Resolver
    Friend Class BaseThreadResolver

        Public Property ConnectProxy As List(Of AnalyzeResult)
        Public Property PatchProxy As List(Of ManagerAnnotation)

        Public Sub New(results As List(Of AnalyzeResult), nodes As List(Of ManagerAnnotation))
            ConnectProxy = results
            PatchProxy = nodes
        End Sub

    End Class
End Namespace
