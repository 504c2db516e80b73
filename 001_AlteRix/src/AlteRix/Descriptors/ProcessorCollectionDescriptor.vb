Imports AlteRix.Consumers

Namespace AlteRix.Descriptors
''' <summary>
''' Immutable name and description pair.
''' </summary>
Public Class ProcessorCollectionDescriptor
    ''' <summary>
    ''' Both fields start empty and are set only by the constructors, so the read-only properties
    ''' return exactly what the caller passed.
    ''' </summary>
    Private _name As String = String.Empty
    Private _description As String = String.Empty

    Public ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return _description
        End Get
    End Property

    ''' <summary>
    ''' Arguments are stored as given, so a Nothing name or description stays Nothing here.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal description As String)
        ' Each constructor calls SetPublisher before assigning fields, so every new instance
        ' triggers it once.
        RequestSingletonConsumer.SetPublisher()
        Me._name = name
        Me._description = description
    End Sub

    ''' <summary>
    ''' The description is empty here, not Nothing.
    ''' </summary>
    Public Sub New(ByVal name As String)
        RequestSingletonConsumer.SetPublisher()
        Me._name = name
        Me._description = String.Empty
    End Sub
End Class
End Namespace
