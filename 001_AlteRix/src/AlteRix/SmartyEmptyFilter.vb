' Rejects every model, so any list filtered with it shows no rows.
Namespace AlteRix
Public Class SmartyEmptyFilter
    Implements BrightIdeasSoftware.IModelFilter

    Public Function Filter(modelObject As Object) As Boolean Implements BrightIdeasSoftware.IModelFilter.Filter
        Return False
    End Function
End Class
End Namespace
