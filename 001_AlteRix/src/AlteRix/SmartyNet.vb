' Opens links through the Windows shell, including a web search for given text. Failures are
' logged instead of reaching the caller.
Namespace AlteRix
Public Class SmartyNet

    ''' <summary>
    ''' ANSI entry point. A return value of 32 or less means failure, which the callers turn into a
    ''' logged exception.
    ''' </summary>
    Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    Public Shared Sub SearchOnline(ByVal textToSearch As String)
        Try
            ' Null text becomes an empty query, and the text is percent-escaped, so "a b&c"
            ' becomes "a%20b%26c".
            ExecuteLink("http://www.google.com/search?q=" & Uri.EscapeDataString(If(textToSearch, String.Empty)))
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Shared Sub ExecuteLink(ByVal sLinkTo As String)
        Try
            ' Uses no owner window, the "open" verb and a normal window, leaving the shell to pick
            ' the default handler for the link.
            Dim result As Integer = ShellExecute(0, "open", sLinkTo, "", Nothing, 1)
            If result <= 32 Then Throw New InvalidOperationException("ShellExecute failed with code " & result.ToString() & ".")
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Shared Sub ExecuteSupportUsLink()
        Try
            Dim result As Integer = ShellExecute(0, "open", "https://www.vendor.example/support-us.html", "", Nothing, 1)
            If result <= 32 Then Throw New InvalidOperationException("ShellExecute failed with code " & result.ToString() & ".")
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
End Class
End Namespace
