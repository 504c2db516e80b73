Imports System.IO
Imports System.Xml

Namespace Licensing
Partial Friend NotInheritable Class LicenseCodec

    ''' <summary>
    ''' The license, settings and machine documents: a root element holding named elements, each
    ''' with named text values. Written and read as XML, every element as
    ''' &lt;element name=".."&gt; and each of its values as &lt;value name=".."&gt;text&lt;/value&gt;.
    ''' A value whose text is Nothing is written as an empty tag and read back as Nothing.
    ''' </summary>
    Friend NotInheritable Class LicenseDocument
        Private ReadOnly _root As New LicenseElement("document")

        Public Function GetRoot() As LicenseElement
            Return _root
        End Function

        Public Function GetElements() As LicenseElementList
            Return _root.GetElements()
        End Function

        ''' <summary>
        ''' Writes the document and flushes the writer without closing it, because the callers read
        ''' the underlying MemoryStream right after this call.
        ''' </summary>
        Public Sub WriteToStream(ByVal writer As StreamWriter)
            Dim settings As New XmlWriterSettings()
            settings.Indent = True
            settings.NewLineHandling = NewLineHandling.Entitize
            Using xw As XmlWriter = XmlWriter.Create(writer, settings)
                _root.WriteTo(xw)
            End Using
            writer.Flush()
        End Sub

        ''' <summary>The plain-text form of the document.</summary>
        Public Sub SaveToFile(ByVal path As String)
            Using writer As New StreamWriter(path, False)
                WriteToStream(writer)
            End Using
        End Sub

        ''' <summary>Reads a document that WriteToStream wrote. Other input throws.</summary>
        Friend Shared Function FromBytes(ByVal bytes As Byte()) As LicenseDocument
            Dim xml As New XmlDocument()
            xml.PreserveWhitespace = True
            Using ms As New MemoryStream(bytes)
                xml.Load(ms)
            End Using
            Dim doc As New LicenseDocument()
            doc._root.ReadFrom(xml.DocumentElement)
            Return doc
        End Function
    End Class

    Friend NotInheritable Class LicenseElement
        Private ReadOnly _name As String
        Private ReadOnly _values As New List(Of LicenseValue)
        Private ReadOnly _elements As New LicenseElementList

        Public Sub New(ByVal name As String)
            _name = name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        ''' <summary>
        ''' Sets the value with this name, replacing an earlier one. Every caller passes "" as the
        ''' third argument; the document keeps nothing for it.
        ''' </summary>
        Public Sub SetValue(ByVal valueName As String, ByVal text As String, ByVal note As String)
            Dim index As Integer = _values.FindIndex(Function(v) v.Name = valueName)
            If index >= 0 Then
                _values(index) = New LicenseValue(valueName, text)
            Else
                _values.Add(New LicenseValue(valueName, text))
            End If
        End Sub

        Public Function GetValueCount() As Integer
            Return _values.Count
        End Function

        Public Function GetValue(ByVal index As Integer) As LicenseValue
            Return _values(index)
        End Function

        ''' <summary>The text of the value with this name; a missing value throws.</summary>
        Friend Function GetText(ByVal valueName As String) As String
            Return _values.First(Function(v) v.Name = valueName).GetText()
        End Function

        Public Sub AddElement(ByVal element As LicenseElement)
            _elements.Add(element)
        End Sub

        Friend Function GetElements() As LicenseElementList
            Return _elements
        End Function

        Friend Sub WriteTo(ByVal xw As XmlWriter)
            xw.WriteStartElement("element")
            xw.WriteAttributeString("name", _name)
            For Each v As LicenseValue In _values
                xw.WriteStartElement("value")
                xw.WriteAttributeString("name", v.Name)
                If v.GetText() Is Nothing Then
                    xw.WriteEndElement()
                Else
                    xw.WriteString(v.GetText())
                    xw.WriteFullEndElement()
                End If
            Next
            For Each element As LicenseElement In _elements
                element.WriteTo(xw)
            Next
            xw.WriteEndElement()
        End Sub

        Friend Sub ReadFrom(ByVal node As XmlElement)
            For Each child As XmlNode In node.ChildNodes
                Dim item As XmlElement = TryCast(child, XmlElement)
                If item Is Nothing Then Continue For
                If item.Name = "value" Then
                    _values.Add(New LicenseValue(item.GetAttribute("name"), If(item.IsEmpty, Nothing, item.InnerText)))
                ElseIf item.Name = "element" Then
                    Dim element As New LicenseElement(item.GetAttribute("name"))
                    element.ReadFrom(item)
                    _elements.Add(element)
                End If
            Next
        End Sub
    End Class

    Friend NotInheritable Class LicenseValue
        Private ReadOnly _name As String
        Private ReadOnly _text As String

        Public Sub New(ByVal name As String, ByVal text As String)
            _name = name
            _text = text
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        ''' <summary>The value's text; Nothing where none was set.</summary>
        Public Function GetText() As String
            Return _text
        End Function
    End Class

    ''' <summary>The elements of a document, by position (GetElement and GetItem are the same).</summary>
    Friend NotInheritable Class LicenseElementList
        Inherits List(Of LicenseElement)

        Public Function GetElement(ByVal index As Integer) As LicenseElement
            Return Me(index)
        End Function

        Public Function GetItem(ByVal index As Integer) As LicenseElement
            Return Me(index)
        End Function
    End Class

End Class
End Namespace
