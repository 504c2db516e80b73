Imports Pelletix.Tools
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Xml

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB


  Friend Class PromotionManager
#Region "Methods"

    ''' <summary>
    ''' Downloads the promotion XML, uses the child of the root "promotions" element named after the
    ''' current language's three-letter ISO code if its "active" text is exactly "true", and
    ''' otherwise falls back to the "default" child. Any exception, such as a timeout or a missing
    ''' child element making Item(...) return Nothing, is logged and the caller gets Nothing.
    ''' </summary>
    Friend Shared Function ReadPromotions() As Promotion
      Try
        Dim request As HttpWebRequest = DirectCast(WebRequest.Create("http://www.updates-site.example/promo/promo.xml"), HttpWebRequest)
        request.Method = "GET"
        ' The timeout is in milliseconds, so GetResponse throws after five seconds without a
        ' reply, and the Catch below turns that into Nothing.
        request.Timeout = 5000

        Dim XMLString As String
        Using response As WebResponse = request.GetResponse()
          Using reader As New StreamReader(response.GetResponseStream())
            XMLString = reader.ReadToEnd()
          End Using
        End Using

        Dim XMLDoc As New XmlDocument()
        ' With no resolver, the document cannot pull in external DTDs or entities while loading.
        XMLDoc.XmlResolver = Nothing
        XMLDoc.LoadXml(XMLString)

        ' Only the top-level nodes are searched and the name match is case-sensitive, so a root
        ' element with any other name yields Nothing.
        Dim promotions = XMLDoc.ChildNodes.OfType(Of XmlNode)().FirstOrDefault(Function(node) node.Name.Equals("promotions"))
        If promotions Is Nothing Then Return Nothing

        'Check if selected language is active first.
        Dim promotionLanguage = promotions.ChildNodes.OfType(Of XmlNode)().FirstOrDefault(Function(node) node.Name.Equals(CurrentLanguage.ThreeLetterISOLanguageName))
        Dim promotion As XmlNode
        ' The comparison is exact, so "True" or " true" counts as inactive and sends the lookup to
        ' the default node.
        If Not promotionLanguage Is Nothing AndAlso promotionLanguage.Item("active").InnerText = "true" Then
          promotion = promotionLanguage
        Else 'fallback to default
          promotion = promotions.ChildNodes.OfType(Of XmlNode)().FirstOrDefault(Function(node) node.Name.Equals("default"))
        End If


        ' The default node has to pass the same "active" check, so an inactive language entry
        ' never revives an inactive default.
        If promotion Is Nothing OrElse promotion.Item("active").InnerText <> "true" Then Return Nothing 'only if promotion is active
        Dim linkToSite As String = promotion.Item("link").InnerText
        Dim discountLevel As Integer = ParseInteger(promotion.Item("discount").InnerText)
        Dim message1 As String = promotion.Item("message1").InnerText
        Dim message2 As String = promotion.Item("message2").InnerText
        Dim title As String = promotion.Item("title").InnerText
        Dim inuse As Integer = ParseInteger(promotion.Item("inuse").InnerText)

        Dim Result As New Promotion(discountLevel, linkToSite)
        Result.Title = title
        Result.Message1 = message1
        Result.Message2 = message2
        Result.InUse = inuse
        ' A missing or malformed date becomes Nothing, which the window check below treats as
        ' unbounded on that side.
        Result.StartDate = ParseDate(promotion.Item("startdate").InnerText)
        Result.EndDate = ParseDate(promotion.Item("enddate").InnerText)

        ' The range and link checks run only after the object is built, so for example a discount
        ' of 150 or an empty link discards it.
        If discountLevel < 0 OrElse discountLevel > 100 OrElse String.IsNullOrEmpty(linkToSite) Then
          Return Nothing
        End If
        ' AndAlso binds tighter than OrElse, so the offer is rejected if it has a start time later
        ' than now or an end time earlier than now.
        If Not Result.StartDate Is Nothing AndAlso Result.StartDate > DateTime.Now OrElse
           Not Result.EndDate Is Nothing AndAlso Result.EndDate < DateTime.Now Then Return Nothing
        Return Result

      Catch ex As Exception
        ExceptionLogger.Handle(ex)
      End Try
      Return Nothing
    End Function

    ''' <summary>
    ''' A value only parses if it matches "MM/dd/yyyy HH:mm" exactly with a 24-hour clock, so added
    ''' seconds or an AM/PM suffix give Nothing.
    ''' </summary>
    Private Shared Function ParseDate(value As String) As Date?
      Dim result As Date
      If Not String.IsNullOrEmpty(value) AndAlso DateTime.TryParseExact(value, "MM/dd/yyyy HH:mm", New CultureInfo("en-US"), Nothing, result) Then Return result
      Return Nothing
    End Function

    ''' <summary>
    ''' Returns the raw response body, including any trailing newline, or an empty string when the
    ''' request or read fails.
    ''' </summary>
    Friend Shared Function ReadPromoLink() As String
      Dim Result As String = String.Empty

      Try
        Dim request As HttpWebRequest = DirectCast(WebRequest.Create("http://www.updates-site.example/promo/upgradelink.dat"), HttpWebRequest)
        request.Method = "GET"
        request.Timeout = 5000

        Using response As WebResponse = request.GetResponse()
          Using reader As New StreamReader(response.GetResponseStream())
            Result = reader.ReadToEnd()
          End Using
        End Using

      Catch ex As Exception
        ExceptionLogger.Handle(ex)
      End Try

      Return Result
    End Function

#End Region

  End Class

End Namespace
