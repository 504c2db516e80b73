Imports System.Collections.Generic
Imports System.Xml
Imports System.Xml.XPath

Namespace AlteRix.Library

''' <summary>
''' Provides utility methods for working with XML files, including namespace management 
''' and other XML-related operations.
''' </summary>
Public Class XmlTools

    ''' <summary>
    ''' Retrieves an XML Namespace Manager for the given XML document, ensuring that all namespaces
    ''' including default ones are registered.
    ''' </summary>
    ''' <param name="xDoc">The XML document for which to retrieve the namespace manager.</param>
    ''' <returns>An <see cref="XmlNamespaceManager"/> instance with all namespaces registered.</returns>
    Public Shared Function GetNameSpaceManager(xDoc As XmlDocument) As XmlNamespaceManager
        Dim ns As New XmlNamespaceManager(xDoc.NameTable)

        Dim xNav As XPathNavigator = xDoc.CreateNavigator()
        ' Only namespaces in scope at the first element, the document element, are collected.
        xNav.MoveToFollowing(XPathNodeType.Element)
        Dim prefixes As IDictionary(Of String, String) = xNav.GetNamespacesInScope(XmlNamespaceScope.All)
        For Each prefix As KeyValuePair(Of String, String) In prefixes
            Dim s As String = prefix.Key
            ' XPath has no syntax for the default namespace, so the empty prefix is registered as
            ' "root" and queried as, e.g., "//root:item".
            If String.IsNullOrEmpty(s) Then s = "root"
            ns.AddNamespace(s, prefix.Value)
        Next

        ' Without a default declaration, "root" maps to the document element's own namespace. For
        ' <p:doc xmlns:p="urn:a"> that is "urn:a", and it is an empty string when there is no
        ' element.
        If Not ns.HasNamespace("root") Then
            Dim defaultNamespaceUrl = If(xDoc.DocumentElement Is Nothing, String.Empty, xDoc.DocumentElement.NamespaceURI)
            ns.AddNamespace("root", defaultNamespaceUrl)
        End If
        Return ns
    End Function
End Class

End Namespace
