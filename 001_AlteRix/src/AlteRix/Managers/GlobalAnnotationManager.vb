' Opens web searches and links through the Windows shell, passing any exception to
' AnnotationAnnotationManager.Handle so callers never see it.
Imports AlteRix.Managers.GlobalAnnotationManager

Namespace AlteRix.Managers
Public Class GlobalAnnotationManager
    Sub New()
        AlteRix.Templates.MapFactoryTemplate.SetCollection()

    End Sub

    Public Shared Sub SearchOnline(ByVal textToSearch As String)
        Try
            ' A null text becomes an empty query, and escaping encodes spaces, so "a b" yields
            ' q=a%20b.
            ExecuteLink("http://www.google.com/search?q=" & Uri.EscapeDataString(If(textToSearch, "")))

        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
    Public Shared Sub ExecuteLink(ByVal sLinkTo As String)
        Try
            ' The "open" verb launches the target's default handler; the returned code is ignored.
            ShellExecute(0, "open", sLinkTo, "", 1, 1)

        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The alias binds the ANSI entry point, matching this declaration's default ANSI string
    ''' marshalling.
    ''' </summary>
    Public Declare Function ShellExecute Lib "shell32.dll" Alias _
        "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation _
        As String, ByVal lpFile As String, ByVal lpParameters As String,
        ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer


End Class
End Namespace
