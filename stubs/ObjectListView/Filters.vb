' Stand-in for BrightIdeasSoftware's model filters (IModelFilter, AbstractModelFilter), written
' from the program's filters, which implement or inherit them, and from ObjectListView.ModelFilter.
Namespace BrightIdeasSoftware

    ''' <summary>Decides whether a model object is shown: True keeps its row, False hides it.</summary>
    Public Interface IModelFilter
        Function Filter(modelObject As Object) As Boolean
    End Interface

    ''' <summary>Base of the program's search filters; it keeps every object until overridden.</summary>
    Public MustInherit Class AbstractModelFilter
        Implements IModelFilter

        Public Overridable Function Filter(modelObject As Object) As Boolean Implements IModelFilter.Filter
            Return True
        End Function
    End Class

End Namespace
