Option Explicit On
Option Strict On

Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Xml
Imports Newtonsoft.Json

Namespace AlteRix.Consumers
    ''' <summary>
    ''' Keeps the uninstall history in memory, loads it on first use and stores it as JSON.
    ''' </summary>
    Public Module Tokenizer

        Private ReadOnly _UninstallHistoryFilePath As String
        Private _UninstallHistory As List(Of Models.UninstallHistoryEntry)
        Private _isHistoryInitialized As Boolean
        Private _historyWasChanged As Boolean

        Sub New()
            RequestSingletonConsumer.SetPublisher()
            _UninstallHistoryFilePath = Descriptors.ServiceCollectionDescriptor.SetupSingleton()
            _UninstallHistory = New List(Of Models.UninstallHistoryEntry)()
        End Sub

        Public Function CreateSpecification() As Boolean
            Return _isHistoryInitialized
        End Function

        ''' <summary>
        ''' Gets the current uninstallation history.
        ''' </summary>
        Public Function WriteSpecification() As ReadOnlyCollection(Of Models.UninstallHistoryEntry)
            If Not _isHistoryInitialized Then
                InitHistory()
            End If
            Return _UninstallHistory.AsReadOnly()
        End Function

        ''' <summary>
        ''' Initializes the uninstallation history
        ''' </summary>
        Public Sub InitHistory()
            ' The XML file takes priority. If it exists, it is converted, saved as JSON and then
            ' moved aside, so later starts read the JSON file instead.
            If File.Exists(Descriptors.ServiceCollectionDescriptor.ResolveSingleton()) Then
                Try
                    _UninstallHistory = Tokenizer.ConvertFromXml(Descriptors.ServiceCollectionDescriptor.ResolveSingleton())
                    ' Forces Save to write, even though nothing has been added yet.
                    _historyWasChanged = True
                    Save()

                    'Move the old file
                    If File.Exists(Descriptors.ServiceCollectionDescriptor.VisitSingleton()) Then
                        File.Delete(Descriptors.ServiceCollectionDescriptor.VisitSingleton())
                    End If
                    File.Move(Descriptors.ServiceCollectionDescriptor.ResolveSingleton(), Descriptors.ServiceCollectionDescriptor.VisitSingleton())
                Catch ex As Exception
                    Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
                End Try
            ElseIf File.Exists(_UninstallHistoryFilePath) Then
                Try
                    Dim updateString As String = File.ReadAllText(_UninstallHistoryFilePath)
                    ' An empty file keeps the current list. JSON "null" yields Nothing, which the
                    ' check below replaces.
                    If Not String.IsNullOrEmpty(updateString) Then
                        _UninstallHistory = JsonConvert.DeserializeObject(Of List(Of Models.UninstallHistoryEntry))(updateString)
                    End If
                Catch ex As Exception
                    Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
                End Try
            End If

            If _UninstallHistory Is Nothing Then
                _UninstallHistory = New List(Of Models.UninstallHistoryEntry)()
            End If
            ' Marked as initialized even after a failed read, so the read is not retried and an
            ' empty history is used until restart.
            _isHistoryInitialized = True
        End Sub

        Public Sub Remove(id As String)
            If Not _isHistoryInitialized Then
                InitHistory()
            End If
            ' Id matching ignores case, and every matching entry is removed, not just the first.
            Dim removeCount = _UninstallHistory.RemoveAll(Function(e) e.Id.Equals(id, StringComparison.InvariantCultureIgnoreCase))
            If removeCount > 0 Then
                _historyWasChanged = True
            End If
        End Sub

        Public Sub Add(uninstallEntry As Models.UninstallHistoryEntry)
            If uninstallEntry Is Nothing Then
                Throw New ArgumentNullException("uninstallEntry")
            End If

            If Not _isHistoryInitialized Then
                InitHistory()
            End If

            _historyWasChanged = True
            _UninstallHistory.Add(uninstallEntry)
        End Sub

        ''' <summary>
        ''' Saves the uninstallation history to disk.
        ''' </summary>
        Public Sub Save()
            If _historyWasChanged Then
                ' The flag is cleared before writing, so if the write throws, these changes are
                ' not saved again until another change is made.
                _historyWasChanged = False
                ' Keeps the newest 1000 by UninstallDate. For example, with 1005 entries the 5
                ' oldest are dropped. Trimming also reorders the list newest first; shorter lists
                ' keep their order.
                If _UninstallHistory.Count > 1000 Then
                    _UninstallHistory = _UninstallHistory.OrderByDescending(Function(e) e.UninstallDate).ToList().Take(1000).ToList()
                End If
                Dim updateString = JsonConvert.SerializeObject(_UninstallHistory)
                File.WriteAllText(_UninstallHistoryFilePath, updateString)
            End If
        End Sub

        ''' <summary>
        ''' Returns Nothing instead of throwing for an empty or malformed base64 string.
        ''' </summary>
        Public Function GetImageBytes(propValue As String) As Byte()
            Try
                If Not String.IsNullOrEmpty(propValue) Then
                    Return Convert.FromBase64String(propValue)
                End If
            Catch
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads the XML history. Each "Properties" element becomes one entry, and its child nodes
        ''' supply named fields. Parse errors reach the caller after the stream is closed.
        ''' </summary>
        Public Function ConvertFromXml(uninstallHistoryFilePath As String) As List(Of Models.UninstallHistoryEntry)
            Dim result = New List(Of Models.UninstallHistoryEntry)()
            Dim i As Integer
            Dim oStreamReader As FileStream = Nothing

            Try
                oStreamReader = New FileStream(uninstallHistoryFilePath, FileMode.Open, FileAccess.Read)
                Dim xmlDoc As XmlDocument = New XmlDocument()
                ' With no resolver, loading cannot fetch external resources referenced by the
                ' file.
                xmlDoc.XmlResolver = Nothing
                xmlDoc.Load(oStreamReader)

                Dim lstNodes As XmlNodeList
                lstNodes = xmlDoc.GetElementsByTagName("Properties")
                Dim xmlElement As XmlNode

                For i = 0 To lstNodes.Count - 1
                    Dim uninstallHistoryEntry = New Models.UninstallHistoryEntry()
                    For Each xmlElement In lstNodes(i).ChildNodes.OfType(Of XmlNode)()
                        ' Child nodes with fewer than two attributes are skipped.
                        If xmlElement.Attributes.Count >= 2 Then
                            Dim attributeName = xmlElement.Attributes.OfType(Of XmlAttribute)().FirstOrDefault(Function(a) a.Name = "name")?.Value
                            Dim attributeValue = xmlElement.Attributes.OfType(Of XmlAttribute)().FirstOrDefault(Function(a) a.Name = "value")?.Value

                            ' Fallback when there is no "name" attribute: the first attribute
                            ' gives the field name, and the value comes from the third attribute
                            ' when there are three, otherwise the second.
                            If String.IsNullOrEmpty(attributeName) Then
                                attributeName = xmlElement.Attributes(0).Value
                                attributeValue = xmlElement.Attributes(If(xmlElement.Attributes.Count = 3, 2, 1)).Value
                            End If

                            If Not String.IsNullOrEmpty(attributeName) AndAlso Not String.IsNullOrEmpty(attributeValue) Then
                                Select Case attributeName
                                    Case "Id"
                                        uninstallHistoryEntry.Id = attributeValue
                                    Case "Name"
                                        uninstallHistoryEntry.Name = attributeValue
                                    Case "Publisher"
                                        uninstallHistoryEntry.Publisher = attributeValue
                                    Case "Key"
                                        uninstallHistoryEntry.Key = attributeValue
                                    Case "Version"
                                        uninstallHistoryEntry.Version = attributeValue
                                    Case "InstalledDate"
                                        Dim dtIDate As DateTime
                                        ' An unparseable date leaves the field at its default.
                                        If DateTime.TryParse(attributeValue, dtIDate) Then
                                            uninstallHistoryEntry.InstalledDate = dtIDate
                                        End If
                                    Case "UninstallDate"
                                        Dim dtUDate As DateTime
                                        If DateTime.TryParse(attributeValue, dtUDate) Then
                                            uninstallHistoryEntry.UninstallDate = dtUDate
                                        End If
                                    Case "InstallLocation"
                                        uninstallHistoryEntry.InstallLocation = attributeValue
                                    Case "WebInformationLink"
                                        uninstallHistoryEntry.WebInformationLink = attributeValue
                                    Case "UninstallCommand"
                                        uninstallHistoryEntry.UninstallCommand = attributeValue
                                    Case "SmallIconBytes"
                                        uninstallHistoryEntry.SmallIconBytes = GetImageBytes(attributeValue)
                                    Case "BigIconBytes"
                                        uninstallHistoryEntry.BigIconBytes = GetImageBytes(attributeValue)
                                End Select
                            End If
                        End If
                    Next

                    ' Entries without a Key are dropped.
                    If Not String.IsNullOrEmpty(uninstallHistoryEntry.Key) Then
                        result.Add(uninstallHistoryEntry)
                    End If
                Next
            Finally
                If (oStreamReader IsNot Nothing) Then
                    oStreamReader.Dispose()
                End If
            End Try

            Return result
        End Function
    End Module
End Namespace
