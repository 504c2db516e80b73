Imports AlteRix.Producers

Namespace AlteRix.Serialization

	''' <summary>
	'''     Contains functions to execute links.
	''' </summary>
	Public Class IndexerItem

		''' <summary> Allows to execute a file or folder. </summary>
		Public Declare Ansi Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (
	  ByVal hwnd As Integer,
	  ByVal lpOperation As String,
	  ByVal lpFile As String,
	  ByVal lpParameters As String,
	  ByVal lpDirectory As String,
	  ByVal nShowCmd As Integer
	  ) As Integer

		''' <summary>
		'''     Search terms online.
		''' </summary>
		Public Shared Sub SearchOnline(textToSearch As String)

			Try

				' EscapeDataString percent-encodes the text, e.g. "a b&c" becomes "a%20b%26c";
				' Nothing searches for an empty string.
				ExecuteLink("http://www.google.com/search?q=" & Uri.EscapeDataString(If(textToSearch, String.Empty)))

			Catch ex As Exception
				ex.Handle(Nothing, True, Nothing)
			End Try
		End Sub

		''' <summary>
		'''     Opens a link with its default handler.
		''' </summary>
		Public Shared Sub ExecuteLink(sLinkTo As String)

			Try

				' ShellExecute reports failure through a return value of 32 or less, not an
				' exception; show command 1 opens the window normally.
				ShellExecute(0, "open", sLinkTo, "", 1, 1)

			Catch ex As Exception
				ex.Handle(Nothing, True, Nothing)
			End Try
		End Sub

		''' <summary>
		'''     Navigate to support page.
		''' </summary>
		Public Shared Sub ExecuteSupportUsLink()

			Try

				ShellExecute(0, "open", "https://www.product-site.example/support-us.html", "", 1, 1)

			Catch ex As Exception
				ex.Handle(Nothing, True, Nothing)
			End Try
		End Sub

	End Class
End Namespace
