' List-view model filter whose Filter returns False for every object, so any list it is applied to
' shows no items.
Imports BrightIdeasSoftware

Namespace AlteRix.Classes
    Public Class InstanceAnnotationClass : Implements IModelFilter
        Public Sub New()
            AlteRix.Templates.MapFactoryTemplate.SetCollection()
        End Sub

        Public Function Filter(modelObject As Object) As Boolean _
            Implements IModelFilter.Filter
            Return False
        End Function
    End Class
End Namespace
