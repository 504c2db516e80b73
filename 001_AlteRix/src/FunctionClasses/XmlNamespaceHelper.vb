' Builds an XmlNamespaceManager from the namespaces in scope on a document's first element, so
' XPath queries can use their prefixes.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml
Imports System.Xml.XPath
Namespace FunctionClasses
Public Class XmlNamespaceHelper
    Public Shared Function GetNamespaceManager(doc As XmlDocument) As XmlNamespaceManager
        Dim namespaceManager As New XmlNamespaceManager(doc.NameTable)
        Dim nav As XPathNavigator = doc.CreateNavigator()
        ' Only declarations in scope on this first element are collected.
        nav.MoveToFollowing(XPathNodeType.Element)
        Dim namespaces As System.Collections.Generic.IDictionary(Of String, String) = nav.GetNamespacesInScope(XmlNamespaceScope.All)

        For Each kvp As KeyValuePair(Of String, String) In namespaces
            Dim key As String = kvp.Key

            ' The default namespace has no prefix, so it is registered as root; xmlns="urn:x"
            ' makes its elements reachable as root:item.
            If [String].IsNullOrEmpty(key) Then
                key = "root"
            End If
            namespaceManager.AddNamespace(key, kvp.Value)


        Next
        Return namespaceManager
    End Function

End Class
End Namespace
