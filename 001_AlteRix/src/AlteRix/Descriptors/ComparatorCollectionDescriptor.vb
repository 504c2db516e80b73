Imports AlteRix.Consumers

Namespace AlteRix.Descriptors
Friend Class ComparatorCollectionDescriptor
    Public Property DiscountPercents As Integer
    Public Property Title As String
    Public Property Message1 As String
    Public Property Link As String
    Public Property Message2 As String
    Public Property inUse As Integer
    ''' <summary>
    ''' Nothing means the bound is absent, and ProxyWrapperProperty.CheckForPromo treats an absent
    ''' bound as open.
    ''' </summary>
    Public Property StartDate As Date?
    Public Property EndDate As Date?

    Public Sub New(discountPercents As Integer, linkToPromo As String)
        RequestSingletonConsumer.SetPublisher()
        ' Title and both messages start empty rather than Nothing, and the discount and link are
        ' stored with no range check here.
        Title = String.Empty
        Message1 = String.Empty
        Message2 = String.Empty

        Me.DiscountPercents = discountPercents
        Me.Link = linkToPromo
    End Sub
End Class
End Namespace
