Option Strict Off
Option Explicit On
Option Infer Off
Imports System.Environment
Imports System.Xml

Namespace AlteRix.Properties
Public Class ServerWrapperProperty
    Public Sub New()
        Consumers.RequestSingletonConsumer.SetPublisher()
    End Sub

    ''' <summary>
    ''' Registers every namespace in scope at the first element of the document. The default
    ''' namespace has an empty prefix, so it is registered as "root" to make it usable in XPath as
    ''' "root:".
    ''' </summary>
    Public Shared Function GetNameSpaceManager(ByVal xDoc As XmlDocument) As XmlNamespaceManager


        Dim nsMgr As New XmlNamespaceManager(xDoc.NameTable)
        Dim xn As Xml.XPath.XPathNavigator = xDoc.CreateNavigator()
        ' Only namespaces in scope at this first element are collected.
        xn.MoveToFollowing(Xml.XPath.XPathNodeType.Element)
        Dim nameSpaces As IDictionary(Of String, String) =
        xn.GetNamespacesInScope(XmlNamespaceScope.All)
        For Each kvp As KeyValuePair(Of String, String) In nameSpaces
            Dim key As String = kvp.Key

            If String.IsNullOrEmpty(key) Then
                key = "root"
            End If
            nsMgr.AddNamespace(key, kvp.Value)
        Next
        Return nsMgr

    End Function

End Class

End Namespace
