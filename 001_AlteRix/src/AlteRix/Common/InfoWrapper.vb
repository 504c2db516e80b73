Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports AlteRix.Consumers

Namespace AlteRix.Common
Module InfoWrapper
    Public Function GetFromResource(resourceName As String) As Image
        ' A missing resource name yields Nothing, but a resource that exists and is not an Image
        ' makes the cast throw.
        Return CType(My.Resources.ResourceManager.GetObject(resourceName), Image)
    End Function
End Module

Friend Class AdapterWrapper
    Implements IComparer

    ''' <summary>
    ''' When True, items tagged with the marker sort before all others; when False, they sort after
    ''' them.
    ''' </summary>
    Private ReadOnly m_DefaultOnTop As Boolean

    Public Sub New(Optional defaultOnTop As Boolean = True)
        RequestSingletonConsumer.SetPublisher()
        m_DefaultOnTop = defaultOnTop
    End Sub


    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim item1 = CType(x, DevComponents.DotNetBar.ButtonItem)
        Dim item2 = CType(y, DevComponents.DotNetBar.ButtonItem)
        ' A null on either side returns -1, so two nulls also compare as -1.
        If item1 Is Nothing Then
            Return -1
        End If
        If item2 Is Nothing Then
            Return -1
        End If

        Dim flag1 = item1.Tag?.ToString().Equals("$default$", StringComparison.CurrentCultureIgnoreCase)
        Dim flag2 = item2.Tag?.ToString().Equals("$default$", StringComparison.CurrentCultureIgnoreCase)

        ' The condition is true only when both tags exist and both equal the marker
        ' case-insensitively, so only two marker items compare as equal.
        If (flag1.HasValue AndAlso flag1.Value OrElse Not flag1.HasValue) AndAlso flag2 AndAlso flag1.HasValue Then
            Return 0
        End If

        ' A null Tag makes this nullable test Nothing, which If treats as false, so an untagged
        ' item counts as an ordinary item.
        If item1.Tag?.ToString().Equals("$default$", StringComparison.CurrentCultureIgnoreCase) Then
            Return If(m_DefaultOnTop, -1, 1)
        End If

        If item2.Tag?.ToString().Equals("$default$", StringComparison.CurrentCultureIgnoreCase) Then
            Return If(m_DefaultOnTop, 1, -1)
        End If

        ' Ordinal comparison is case-sensitive, so 'Zeta' sorts before 'alpha' because uppercase
        ' code points are lower.
        Return String.Compare(item1.Text, item2.Text, StringComparison.Ordinal)
    End Function
End Class

End Namespace
