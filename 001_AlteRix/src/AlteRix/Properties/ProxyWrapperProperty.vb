Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Xml
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Strategies

Namespace AlteRix.Properties
Friend Class ProxyWrapperProperty

    Public Sub New()
        RequestSingletonConsumer.SetPublisher()
    End Sub

    ''' <summary>
    ''' A descriptor is returned only for an active, complete promotion with a discount from 0 to
    ''' 100, a link, and the current time inside its date window. Every other outcome, including any
    ''' exception, gives Nothing.
    ''' </summary>
    Friend Shared Function CheckForPromo() As ComparatorCollectionDescriptor
        Dim promoXml = String.Empty

        Try
            Dim request = DirectCast(WebRequest.Create("http://www.promo-server.example/promo/promo.xml"), HttpWebRequest)
            request.Method = "GET"
            request.Timeout = 5000

            Using response = request.GetResponse()
                Using content = New StreamReader(response.GetResponseStream())
                    promoXml = content.ReadToEnd()
                End Using
            End Using

            Dim doc As New XmlDocument()
            doc.LoadXml(promoXml)

            ' Only a top-level element named exactly promotions is accepted, and the match is
            ' case-sensitive.
            Dim promoWrapper = doc.ChildNodes.OfType(Of XmlNode)().FirstOrDefault(Function(node) node.Name.Equals("promotions"))
            If promoWrapper Is Nothing Then
                Return Nothing
            End If

            ' Prefers the child named after the ThreeLetterISOLanguageName from
            ' MethodSerializer.AwakeRecord(); if that child is missing or inactive, the default
            ' child is used.
            Dim promoNode = promoWrapper.ChildNodes.OfType(Of XmlNode)().FirstOrDefault(Function(node) node.Name.Equals(MethodSerializer.AwakeRecord().ThreeLetterISOLanguageName))
            Dim usProdNode As XmlNode
            ' The active check is an exact string match, so True or a padded value counts as
            ' inactive.
            If promoNode IsNot Nothing AndAlso promoNode("active").InnerText = "true" Then
                usProdNode = promoNode
            Else
                usProdNode = promoWrapper.ChildNodes.OfType(Of XmlNode)().FirstOrDefault(Function(node) node.Name.Equals("default"))
            End If

            If usProdNode Is Nothing OrElse usProdNode("active").InnerText <> "true" Then
                Return Nothing
            End If

            ' The XmlNode indexer gives Nothing for a missing child element, so any absent field
            ' throws and the catch returns Nothing.
            Dim link = usProdNode("link").InnerText
            Dim discountPercents = usProdNode("discount").InnerText.ToInt()
            Dim message1 = usProdNode("message1").InnerText
            Dim message2 = usProdNode("message2").InnerText
            Dim title = usProdNode("title").InnerText
            Dim inUse = usProdNode("inuse").InnerText.ToInt()

            Dim descriptor = New ComparatorCollectionDescriptor(discountPercents, link) With {.Title = title, .Message1 = message1, .Message2 = message2, .inUse = inUse, .StartDate = ParseDate(usProdNode("startdate").InnerText), .EndDate = ParseDate(usProdNode("enddate").InnerText)}

            ' This runs after the descriptor is built, so a discount of 120 or an empty link still
            ' yields Nothing.
            If discountPercents < 0 OrElse discountPercents > 100 OrElse String.IsNullOrEmpty(link) Then
                Return Nothing
            End If

            ' Either bound may be absent, so a start bound with no end bound keeps the promotion
            ' valid from then on.
            If (descriptor.StartDate IsNot Nothing AndAlso descriptor.StartDate > Date.Now) OrElse (descriptor.EndDate IsNot Nothing AndAlso descriptor.EndDate < Date.Now) Then
                Return Nothing
            End If

            Return descriptor
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try

        Return Nothing
    End Function

    Private Shared Function ParseDate(dateString As String) As Date?
        Dim result As Date
        ' Only the exact pattern parses: two-digit month and day, four-digit year and 24-hour
        ' time. Text with seconds, or empty text, gives Nothing, which means no bound.
        If Not String.IsNullOrEmpty(dateString) AndAlso Date.TryParseExact(dateString, "MM/dd/yyyy HH:mm", New Globalization.CultureInfo("en-US"), Globalization.DateTimeStyles.None, result) Then
            Return result
        End If
        Return Nothing
    End Function

    Friend Shared Function GetUpgradeDiscountLink() As String
        ' Starts empty, so any failure returns an empty string; on success the whole response body
        ' is returned unchanged, including any trailing line break.
        Dim promoDiscountLink = String.Empty

        Try
            Dim request = DirectCast(WebRequest.Create("http://www.promo-server.example/promo/upgradelink.dat"), HttpWebRequest)
            request.Method = "GET"
            request.Timeout = 5000

            Using response = request.GetResponse()
                Using content = New StreamReader(response.GetResponseStream())
                    promoDiscountLink = content.ReadToEnd()
                End Using
            End Using
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try

        Return promoDiscountLink
    End Function
End Class
End Namespace
