' Fetches promotion data over HTTP and turns it into a PromoInfo, or into a plain upgrade link.
' CheckForPromo downloads an XML document, picks the entry for the current UI language or the
' default entry, and returns it only if it is active, its discount and link are valid and the
' current time falls within its date window. Both methods use a five-second timeout, log any
' failure and return an empty result instead of throwing.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Xml
Imports PromoModels
Imports AlteRix

Namespace PromoServices
Class PromoChecker

	Friend Shared Function CheckForPromo() As PromoInfo
		Try
			Dim request As HttpWebRequest = HttpWebRequest.Create("http://updates.example/promo/promo.xml")
			request.Method = "GET"
			request.Timeout = 5000
			Dim xml As String
			Using response = request.GetResponse
				Using dataStream = New StreamReader(response.GetResponseStream)
					xml = dataStream.ReadToEnd()
				End Using
			End Using
			Dim doc As New XmlDocument
			doc.LoadXml(xml)
			Dim promoNode As XmlNode = doc.ChildNodes.OfType(Of XmlNode).FirstOrDefault(Function(node) node.Name.Equals("promotions"))
			If promoNode Is Nothing Then Return Nothing
			Dim languageNode As XmlNode = promoNode.ChildNodes.OfType(Of XmlNode).FirstOrDefault(Function(node) node.Name.Equals(AppCore.ShellHelper.CurrentUiCulture.ThreeLetterISOLanguageName))
			' A language entry is used only if its active flag reads exactly "true"; otherwise the
			' "default" child is taken and must pass the same check below.
			Dim node1 As XmlNode = If(languageNode IsNot Nothing AndAlso languageNode("active").InnerText = "true", languageNode, promoNode.ChildNodes.OfType(Of XmlNode)().FirstOrDefault(Function(node) node.Name.Equals("default")))

			If node1 IsNot Nothing AndAlso node1("active").InnerText = "true" Then
				Dim url As String = node1("link").InnerText
				Dim discount As Integer = SmartyUtils.ToInt(node1("discount").InnerText)
				Dim msg1 As String = node1("message1").InnerText
				Dim msg2 As String = node1("message2").InnerText
				Dim title As String = node1("title").InnerText
				Dim inuse As Integer = SmartyUtils.ToInt(node1("inuse").InnerText)

				Dim p As New PromoInfo(discount, url) With {
					.Title = title,
			.Message1 = msg1,
			.Message2 = msg2,
				.MinimumDaysInUse = inuse,
				.StartDate = ParseDate(node1("startdate").InnerText),
				.EndDate = ParseDate(node1("enddate").InnerText)
				}

				If p.DiscountPercents < 0 OrElse p.DiscountPercents > 100 OrElse String.IsNullOrEmpty(p.LinkToPromo) Then
					Return Nothing
				End If
				' A missing or unparseable date is Nothing, which makes its comparison Nothing, so
				' an absent start or end date never rejects the promotion by itself.
				If p.StartDate > Date.Now OrElse p.EndDate < Date.Now Then
					Return Nothing
				End If
				Return p
			End If

		Catch ex As Exception
			ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
		End Try
		Return Nothing
	End Function
	Private Shared Function ParseDate(dateString As String) As Date?
		Dim d As Date
		' The text must match month/day/year hours:minutes under US culture; anything else, or an
		' empty string, gives Nothing.
		If Not String.IsNullOrEmpty(dateString) AndAlso Date.TryParseExact(dateString, "MM/dd/yyyy HH:mm", New CultureInfo("en-US"), DateTimeStyles.None, d) Then Return d
		Return Nothing
	End Function

	Friend Shared Function GetUpgradeDiscountLink() As String
		Dim link As String = String.Empty
		Try
			Dim request As HttpWebRequest = HttpWebRequest.Create("http://updates.example/promo/upgradelink.dat")
			request.Method = "GET"
			request.Timeout = 5000

			Using response = request.GetResponse
				Using dataStream = New StreamReader(response.GetResponseStream)
					link = dataStream.ReadToEnd()
				End Using
			End Using
		Catch ex As Exception
			ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
		End Try
		' Returns the whole response body as read, or an empty string if the request failed.
		Return link
	End Function

End Class
End Namespace
