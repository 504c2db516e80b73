' Keeps an in-memory list of uninstall history entries that is loaded lazily on first access and
' written back as JSON. InitHistory prefers a legacy XML history file, converting it with
' ConvertFromXml, saving the result as JSON and renaming the XML file aside; otherwise it reads
' the JSON file. Add and Remove initialize on demand and mark the list dirty, and nothing reaches
' disk until Save is called.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Xml
Imports Newtonsoft.Json
Imports AlteRix.Models

Namespace AlteRix.Data
    Public Module UninstallHistoryRepository

        Private ReadOnly UninstallHistoryFile As String = SmartySettings.UninstallHistoryJsonFile
        Private UninstallHistory As New List(Of UninstallHistoryEntry)
        Private _isInitialized As Boolean
        ''' <summary>
        ''' Set by Add, by a Remove that removed something, or by an XML migration; Save clears it
        ''' after writing.
        ''' </summary>
        Private _changesWereMade As Boolean
        ''' <summary>
        ''' Set when reading or parsing the JSON file throws, and cleared after a successful read.
        ''' </summary>
        Private _historyLoadFailed As Boolean

        Public ReadOnly Property IsInitialized As Boolean
            Get
                Return _isInitialized
            End Get
        End Property

        ''' <summary>
        ''' Triggers InitHistory on first read; the returned wrapper points at the current list, so
        ''' it no longer follows the list once Save trims and replaces it.
        ''' </summary>
        Public ReadOnly Property History As ReadOnlyCollection(Of UninstallHistoryEntry)
            Get
                If Not _isInitialized Then
                    InitHistory()
                End If
                Return UninstallHistory.AsReadOnly()
            End Get
        End Property


        ''' <summary>
        ''' Initializes the uninstall history.
        ''' </summary>
        Public Sub InitHistory()
            ' Legacy XML takes priority: if both files exist, the converted XML entries replace
            ' the list and overwrite the JSON file.
            If File.Exists(SmartySettings.UninstallHistoryFile) Then
                Try
                    UninstallHistory = ConvertFromXml(SmartySettings.UninstallHistoryFile)
                    ' Forces Save to write even though no Add or Remove happened, so the converted
                    ' entries reach the JSON file before the XML file is moved aside.
                    _changesWereMade = True
                    Save()
                    If File.Exists(SmartySettings.UninstallHistoryFileOld) Then
                        File.Delete(SmartySettings.UninstallHistoryFileOld)
                    End If
                    ' After the rename the next InitHistory takes the JSON branch instead of
                    ' migrating again; an earlier old-file copy is deleted first because File.Move
                    ' fails when the target exists.
                    File.Move(SmartySettings.UninstallHistoryFile, SmartySettings.UninstallHistoryFileOld)
                Catch ex As Exception
                    ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
                End Try

            ElseIf File.Exists(UninstallHistoryFile) Then
                Try
                    Dim historyJson = File.ReadAllText(UninstallHistoryFile)
                    ' An empty file leaves the current list unchanged and still counts as a
                    ' successful load.
                    If (Not String.IsNullOrEmpty(historyJson)) Then
                        UninstallHistory = JsonConvert.DeserializeObject(Of List(Of UninstallHistoryEntry))(historyJson)
                    End If
                    _historyLoadFailed = False
                Catch ex As Exception
                    _historyLoadFailed = True
                    ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
                End Try
            End If

            ' Deserializing the JSON text null yields Nothing, so this keeps the list non-null
            ' after initialization.
            If (UninstallHistory Is Nothing) Then
                UninstallHistory = New List(Of UninstallHistoryEntry)
            End If

            _isInitialized = True
        End Sub

        ''' <summary>
        ''' Matches Id ignoring case and removes every matching entry.
        ''' </summary>
        Public Sub Remove(ByVal id As String)
            If Not _isInitialized Then InitHistory()

            Dim removed = UninstallHistory.RemoveAll(Function(x) x.Id.Equals(id, StringComparison.InvariantCultureIgnoreCase))
            If removed > 0 Then
                _changesWereMade = True
            End If
        End Sub

        Public Sub Add(ByVal uninstallEntry As UninstallHistoryEntry)
            If uninstallEntry Is Nothing Then
                Throw New ArgumentNullException("uninstallEntry")
            End If
            If Not _isInitialized Then InitHistory()
            _changesWereMade = True
            UninstallHistory.Add(uninstallEntry)
        End Sub

        Public Sub Save()
            ' Skips the disk write when nothing changed since the last load or save, or when the
            ' existing file could not be loaded and would otherwise be overwritten.
            If Not _changesWereMade Then Return
            If _historyLoadFailed Then Return

            ' Keeps the 1000 entries with the latest UninstallDate; for example, 1003 entries lose
            ' the three oldest before writing.
            If UninstallHistory.Count > 1000 Then
                UninstallHistory = UninstallHistory.OrderByDescending(Function(e) e.UninstallDate).ToList().Take(1000).ToList()
            End If

            Dim s = JsonConvert.SerializeObject(UninstallHistory)
            File.WriteAllText(UninstallHistoryFile, s)
            _changesWereMade = False
        End Sub

        ''' <summary>
        ''' Decodes a Base64 icon string; empty input or invalid Base64 yields Nothing instead of an
        ''' exception.
        ''' </summary>
        Public Function GetImageBytes(propValue As String) As Byte()
            Try
                If Not String.IsNullOrEmpty(propValue) Then
                    Return Convert.FromBase64String(propValue)
                End If
            Catch
                'Ignore
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads each Properties element as one entry and each child as a name/value pair; unknown
        ''' names are ignored and entries without a Key are dropped.
        ''' </summary>
        Public Function ConvertFromXml(uninstallHistoryFilePath As String) As List(Of UninstallHistoryEntry)
            Dim result As New List(Of UninstallHistoryEntry)
            Using f As New FileStream(uninstallHistoryFilePath, FileMode.Open, FileAccess.Read)
                Dim xmlDoc As New XmlDocument()
                xmlDoc.Load(f)

                'Find all nodes for each App
                Dim appNodes = xmlDoc.GetElementsByTagName("Properties")

                'Loop through each AppNode and get the values of the properties we are loading
                For i = 0 To appNodes.Count - 1
                    Dim app As New UninstallHistoryEntry
                    Dim appFields = appNodes(i).ChildNodes.OfType(Of XmlNode)()
                    For Each field In appFields
                        ' A child with fewer than two attributes cannot carry both a name and a
                        ' value.
                        If (field.Attributes.Count < 2) Then
                            Continue For
                        End If
                        Dim propName = field.Attributes.OfType(Of XmlAttribute)().FirstOrDefault(Function(a) a.Name = "name")?.Value
                        Dim propValue = field.Attributes.OfType(Of XmlAttribute)().FirstOrDefault(Function(a) a.Name = "value")?.Value
                        ' Without an attribute called name, falls back to position: the first
                        ' attribute is the name, and the value is the third attribute when there
                        ' are three, otherwise the second.
                        If String.IsNullOrEmpty(propName) Then
                            propName = field.Attributes(0).Value
                            propValue = field.Attributes(If(field.Attributes.Count = 3, 2, 1)).Value
                        End If
                        If Not String.IsNullOrEmpty(propName) AndAlso Not String.IsNullOrEmpty(propValue) Then
                            Select Case propName
                                Case "Id" : app.Id = propValue
                                Case "Name" : app.Name = propValue
                                Case "Publisher" : app.Publisher = propValue
                                Case "Key" : app.Key = propValue
                                Case "Version" : app.Version = propValue
                                Case "InstalledDate"
                                    Dim dt As Date
                                    ' Parsed with the current culture; an unparsable date leaves
                                    ' the entry's default date.
                                    If Date.TryParse(propValue, dt) Then
                                        app.InstalledDate = dt
                                    End If
                                Case "UninstallDate"
                                    Dim dt As Date
                                    If Date.TryParse(propValue, dt) Then
                                        app.UninstallDate = dt
                                    End If
                                Case "InstallLocation" : app.InstallLocation = propValue
                                Case "WebInformationLink" : app.WebInformationLink = propValue
                                Case "UninstallCommand" : app.UninstallCommand = propValue
                                Case "SmallIconBytes" : app.SmallIconBytes = GetImageBytes(propValue)
                                Case "BigIconBytes" : app.BigIconBytes = GetImageBytes(propValue)
                            End Select
                        End If
                    Next

                    If Not String.IsNullOrEmpty(app.Key) Then
                        result.Add(app)
                    End If
                Next
            End Using
            Return result
        End Function
    End Module

End Namespace
