' Pairs a sidebar display name with a filter string; the one-argument constructor leaves the
' filter empty.
Namespace AlteRix.Listing
Public Class SidebarItem
    Public ReadOnly Property Name As String = String.Empty
    Public ReadOnly Property Filter As String = String.Empty

    Public Sub New(a As String, b As String)
        Name = a
        Filter = b
    End Sub

    Public Sub New(a As String)
        Name = a
        Filter = String.Empty
    End Sub
End Class
End Namespace
