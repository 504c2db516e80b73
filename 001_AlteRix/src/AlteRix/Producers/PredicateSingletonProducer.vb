Imports System.Windows.Forms
Imports BrightIdeasSoftware
Imports AlteRix.Consumers

Namespace AlteRix.Producers
''' <summary>
''' Pairs a list column with a sort direction, and the constructor only stores both without checking
''' for a null column.
''' </summary>
Public Class PredicateSingletonProducer
    Public Property Column As OLVColumn
    Public Property SortOrder As SortOrder

    Public Sub New(column As OLVColumn, order As SortOrder)
        RequestSingletonConsumer.SetPublisher()
        Me.Column = column
        Me.SortOrder = order
    End Sub

End Class
End Namespace
