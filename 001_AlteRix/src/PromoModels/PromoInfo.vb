' Holds one promotion: the discount percentage and link set at construction, display texts that
' default to empty, a minimum days-in-use count and an optional start and end date.
Namespace PromoModels
	Class PromoInfo
		Public Property DiscountPercents As Integer
		Public Property LinkToPromo As String
		Public Property Title As String = String.Empty
		Public Property Message1 As String = String.Empty
		Public Property Message2 As String = String.Empty

		Public Property MinimumDaysInUse As Integer
		Public Property StartDate As Date?
		Public Property EndDate As Date?

		Public Sub New(discountPercents As Integer, linkToPromo As String)
			Me.DiscountPercents = discountPercents
			Me.LinkToPromo = linkToPromo
		End Sub
	End Class
End Namespace
