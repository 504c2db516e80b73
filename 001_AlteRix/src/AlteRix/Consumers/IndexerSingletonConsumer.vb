' Hides Windows updates and system-component entries among SmartyApp models unless the matching
' flag given to the constructor allows them; the flags cannot change afterwards, so showing a
' different set takes a new instance.
Imports BrightIdeasSoftware

Namespace AlteRix.Consumers
Public Class IndexerSingletonConsumer
    Implements IModelFilter

    Private _showUpdates As Boolean
    Private _showSystemComponents As Boolean

    Public ReadOnly Property ShowUpdates As Boolean
        Get
            Return _showUpdates
        End Get
    End Property

    Public ReadOnly Property ShowSystemComponents As Boolean
        Get
            Return _showSystemComponents
        End Get
    End Property

    Public Sub New(showUpdates As Boolean, showSystemComponents As Boolean)
        RequestSingletonConsumer.SetPublisher()
        _showUpdates = showUpdates
        _showSystemComponents = showSystemComponents
    End Sub

    Public Function Filter(modelObject As Object) As Boolean Implements IModelFilter.Filter
        Dim app As SmartyApp = DirectCast(modelObject, SmartyApp)
        ' An app that is both an update and a system component needs both flags set to pass.
        If app.IsWindowsUpdate AndAlso Not ShowUpdates Then Return False
        If app.IsSystemComponent AndAlso Not ShowSystemComponents Then Return False

        Return True
    End Function
End Class
End Namespace
