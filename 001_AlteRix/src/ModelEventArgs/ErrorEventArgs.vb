' Event payload that carries one ErrorInfo, set once in the constructor and read back through the
' read-only Info property.
Namespace ModelEventArgs
    Public Class ErrorEventArgs
        Inherits EventArgs

        Public ReadOnly Property Info As ErrorInfo
            Get
                Return _info
            End Get
        End Property

        Public Sub New(ByVal errorDetails As ErrorInfo)
            _info = errorDetails
        End Sub

        Private ReadOnly _info As ErrorInfo
    End Class
End Namespace
