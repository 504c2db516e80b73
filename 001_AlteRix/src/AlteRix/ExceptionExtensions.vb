Imports System.Runtime.CompilerServices

Namespace AlteRix
Public Module ExceptionExtensions

    ''' <summary>
    ''' Same as ErrorHandling.ErrorLog.Handle, called on the exception.
    ''' </summary>
    <Extension>
    Public Sub Handle(ex As Exception, Optional extra As Dictionary(Of String, Object) = Nothing, Optional sentry As Boolean = True, Optional sentryPathToFile As String = Nothing)
        ErrorHandling.ErrorLog.Handle(ex, extra, sentry, sentryPathToFile)
    End Sub

End Module
End Namespace
