' Opens web pages with the Windows shell's handler for the target through ShellExecute, and builds
' Google search URLs that it hands to the same opener.
Namespace Helpers
    Public Class WebHelper
        Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Binds to the ANSI entry point ShellExecuteA; VBByRefStr passes each string by reference
        ''' as an ANSI buffer.
        ''' </summary>
        <System.Runtime.InteropServices.DllImportAttribute("shell32.dll", EntryPoint:="ShellExecuteA", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
        Public Shared Function ShellExecute( _
          ByVal hwnd As Integer, _
          <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef operation As String, _
          <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef file As String, _
          <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef parameters As String, _
          <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef directory As String, _
          ByVal showCmd As Integer) As Integer
        End Function

        Public Shared Sub SearchGoogle(ByVal a As String)
            Try
                ' A null query becomes an empty string, and EscapeDataString percent-encodes it,
                ' so "a b" becomes "q=a%20b".
                OpenUrl("http://www.google.com/search?q=" & Uri.EscapeDataString(If(a, "")))
            Catch ex As Exception
                ' Errors go to the shared handler and are not rethrown to the caller.
                ErrorHandling.ExceptionHandler.Handle(ex)
            End Try
        End Sub

        Public Shared Sub OpenUrl(ByVal a As String)
            Try
                Dim zero As Integer = 0
                Dim open As String = "open"
                Dim nullParam As String = ""
                Dim directory As String = CStr(1)
                ' An hwnd of zero gives the launch no owner window, and the final 1 is
                ' SW_SHOWNORMAL.
                Call ShellExecute(zero, open, a, nullParam, directory, 1)
            Catch ex As Exception
                ErrorHandling.ExceptionHandler.Handle(ex)
            End Try
        End Sub

    End Class

End Namespace
