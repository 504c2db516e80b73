Namespace AlteRix.Producers
    ''' <summary>
    ''' Pairs a large and a small icon. Both are set once in the constructor and never replaced
    ''' afterward.
    ''' </summary>
    Public Class Connection
        Public Function CountSpecification() As System.Drawing.Icon
            Return m_BigIcon
        End Function
        Private ReadOnly m_BigIcon As System.Drawing.Icon
        Public Function ChangeSpecification() As System.Drawing.Icon
            Return m_SmallIcon
        End Function
        Private ReadOnly m_SmallIcon As System.Drawing.Icon

        Public Sub New(bigIcon As System.Drawing.Icon, smallIcon As System.Drawing.Icon)
            Consumers.RequestSingletonConsumer.SetPublisher()
            Me.m_BigIcon = bigIcon
            Me.m_SmallIcon = smallIcon
        End Sub
    End Class
End Namespace
