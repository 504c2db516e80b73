' An immutable pair of a large and a small Icon, both set once by the constructor.
Imports System.Drawing

Namespace AlteRix
    Public Class Icons
        Public ReadOnly Property BigIcon As Icon

        Public ReadOnly Property SmallIcon As Icon
        Public Sub New(bigIcon As Icon, smallIcon As Icon)
            MyBase.New()

            Me.BigIcon = bigIcon
            Me.SmallIcon = smallIcon
        End Sub
    End Class
End Namespace
