' Model filter that hides Windows update entries and system components unless the matching flag,
' fixed at construction, allows them; every other SmartyApp passes.
Imports BrightIdeasSoftware

Namespace AlteRix.Templates
    Public Class SerializerFactoryTemplate : Implements IModelFilter
        Private m_ShowUpdates As Boolean
        Public ReadOnly Property ShowUpdatesEnabled As Boolean
            Get
                Return m_ShowUpdates
            End Get
        End Property

        Private m_ShowSystemComponents As Boolean
        Public ReadOnly Property ShowSystemComponentsEnabled As Boolean
            Get
                Return m_ShowSystemComponents
            End Get
        End Property

        Public Sub New(showUpdates As Boolean, showSystemComponents As Boolean)
            MapFactoryTemplate.SetCollection()
            m_ShowUpdates = showUpdates
            m_ShowSystemComponents = showSystemComponents
        End Sub

        Public Function Filter(modelObject As Object) As Boolean _
            Implements IModelFilter.Filter
            Dim app As SmartyApp = CType(modelObject, SmartyApp)

            ' An app that is both an update and a system component is hidden if either flag is
            ' off. Only apps matching neither test reach the final True.
            If app.IsWindowsUpdate AndAlso Not ShowUpdatesEnabled Then Return False
            If app.IsSystemComponent AndAlso Not ShowSystemComponentsEnabled Then _
                Return False

            Return True
        End Function
    End Class
End Namespace
