Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Namespace AlteRix
''' <summary>
''' The results of one analysis or snapshot: files, registry entries and services. A result equal
''' to one already held (see the Equals of each result type) is not added twice.
''' A snapshot file (.snp) holds the whole set in binary serialized form. The application is not
''' stored with it; UpdateApp links it again after loading.
''' </summary>
<Serializable>
Friend Class SmartyResults

    ''' <summary>
    ''' Raised by RemoveNonExistentFileResults and RemoveNonExistentRegistryResults with the
    ''' results they removed.
    ''' </summary>
    <NonSerialized>
    Public Event ResultsRemoved As EventHandler(Of SmartyResultsEventArgs)

    <NonSerialized>
    Private _application As SmartyApp

    Public ReadOnly Property FileResults As New List(Of FileResult)
    Public ReadOnly Property RegistryResults As New List(Of RegistryResult)
    Public ReadOnly Property ServiceResults As New List(Of ServiceResult)

    Public Sub New(app As SmartyApp)
        _application = app
    End Sub

    Public Property Application As SmartyApp
        Get
            Return _application
        End Get
        Set(value As SmartyApp)
            _application = value
        End Set
    End Property

    Public ReadOnly Property HasAnyResults As Boolean
        Get
            Return FileResults.Any() OrElse RegistryResults.Any() OrElse ServiceResults.Any()
        End Get
    End Property

    ''' <summary>
    ''' True while any result has not been shown yet.
    ''' </summary>
    Public ReadOnly Property HasNewResults As Boolean
        Get
            Return AllResults.Any(Function(r) Not r.Shown)
        End Get
    End Property

    Private ReadOnly Property AllResults As IEnumerable(Of AnalyzeResult)
        Get
            Return FileResults.Cast(Of AnalyzeResult).Concat(RegistryResults).Concat(ServiceResults)
        End Get
    End Property

#Region "Add"

    ''' <summary>
    ''' Adds a file or folder. For a shortcut the caller passes its target as the description.
    ''' </summary>
    Public Sub Add(path As String, deleteEntireFolder As Boolean, ignore As Boolean, description As String)
        Add(New FileResult(path) With {.DeleteEntireFolder = deleteEntireFolder, .Ignore = ignore, .Description = description})
    End Sub

    ''' <summary>
    ''' Adds a whole key (wholeKey) or the value valueName under subKey. The key's own name is the
    ''' last part of subKey.
    ''' </summary>
    Public Sub Add(hkey As RegistryClasses, subKey As String, valueName As String, valueData As String, wholeKey As Boolean, isFileExtensionClass As Boolean)
        Dim keyName As String = subKey.Substring(subKey.LastIndexOf("\", StringComparison.Ordinal) + 1)
        Add(New RegistryResult(hkey, subKey, keyName, valueName, valueData, isFileExtensionClass, String.Empty) With {.DeleteEntireFolder = wholeKey})
    End Sub

    Public Sub Add(result As FileResult)
        If Not FileResults.Contains(result) Then FileResults.Add(result)
    End Sub

    Public Sub Add(result As RegistryResult)
        If Not RegistryResults.Contains(result) Then RegistryResults.Add(result)
    End Sub

    Public Sub Add(result As ServiceResult)
        If Not ServiceResults.Contains(result) Then ServiceResults.Add(result)
    End Sub

    Public Sub Add(results As List(Of RegistryResult))
        For Each result In results
            Add(result)
        Next
    End Sub

    Public Sub Add(results As List(Of ServiceResult))
        For Each result In results
            Add(result)
        Next
    End Sub

    ''' <summary>
    ''' Adds one line of a snapshot log in the old text format: a file system path, a registry
    ''' entry "HKEY_...\key" or "HKEY_...\key\VALUENEXT>valueName", or a service
    ''' "name[SRV]imagePath[SRVKEY]serviceKey".
    ''' </summary>
    Public Sub AddSnapshotString(entry As String)
        If String.IsNullOrEmpty(entry) Then Return
        If entry.Contains("[SRVKEY]") Then
            ' The service is read again from its key, which is the text after "[SRVKEY]".
            Add(New ServiceResult(entry.Substring(entry.IndexOf("[SRVKEY]", StringComparison.Ordinal) + 8)))
        ElseIf entry.StartsWith("HKEY", StringComparison.Ordinal) Then
            Dim hkey As RegistryClasses = SmartyRegistry.GetHKEYFromString(entry.Substring(0, entry.IndexOf("\", StringComparison.Ordinal)))
            Dim subKey As String = entry.Substring(entry.IndexOf("\", StringComparison.Ordinal) + 1)
            Dim valueIndex As Integer = subKey.IndexOf("\VALUENEXT>", StringComparison.Ordinal)
            If valueIndex < 0 Then
                Add(hkey, subKey, String.Empty, String.Empty, True, False)
            Else
                ' "\VALUENEXT>" is 11 characters long; the value name follows it.
                Dim valueName As String = subKey.Substring(valueIndex + 11)
                subKey = subKey.Substring(0, valueIndex)
                Add(hkey, subKey, valueName, SmartyRegistry.GetRegValue(hkey, subKey, valueName, "", False), False, False)
            End If
        Else
            Add(entry, SmartyFiles.IsDirectory(entry), False, String.Empty)
        End If
    End Sub

#End Region

    Public Sub Clear()
        FileResults.Clear()
        RegistryResults.Clear()
        ServiceResults.Clear()
    End Sub

    ''' <summary>
    ''' Links the results to the app, e.g. after they were loaded from its snapshot file.
    ''' </summary>
    Public Sub UpdateApp(app As SmartyApp)
        _application = app
    End Sub

    Public Function GetById(id As String) As AnalyzeResult
        Return AllResults.FirstOrDefault(Function(r) r.Id = id)
    End Function

    ''' <summary>
    ''' Removes the result with this Id and returns it, or returns Nothing when there is none.
    ''' ResultsRemoved is not raised; the caller updates its own views.
    ''' </summary>
    Public Function RemoveById(id As String) As AnalyzeResult
        Dim result As AnalyzeResult = GetById(id)
        If TypeOf result Is FileResult Then
            FileResults.Remove(CType(result, FileResult))
        ElseIf TypeOf result Is RegistryResult Then
            RegistryResults.Remove(CType(result, RegistryResult))
        ElseIf TypeOf result Is ServiceResult Then
            ServiceResults.Remove(CType(result, ServiceResult))
        End If
        Return result
    End Function

    Public Sub SetCheckForDelete(id As String, checkedToDelete As Boolean)
        Dim result As AnalyzeResult = GetById(id)
        If result IsNot Nothing Then result.CheckedToDelete = checkedToDelete
    End Sub

    ''' <summary>
    ''' Removes the files and folders that no longer exist. Returns True when any was removed.
    ''' </summary>
    Public Function RemoveNonExistentFileResults() As Boolean
        Dim removed As List(Of FileResult) = FileResults.Where(Function(f) Not SmartyFiles.PathExists(f.PathToFile)).ToList()
        removed.ForEach(Sub(f) FileResults.Remove(f))
        Return ReportRemoved(removed)
    End Function

    ''' <summary>
    ''' Removes the keys, and the values, that no longer exist. Returns True when any was removed.
    ''' </summary>
    Public Function RemoveNonExistentRegistryResults() As Boolean
        Dim removed As List(Of RegistryResult) = RegistryResults.Where(Function(r) Not If(r.DeleteEntireFolder, SmartyRegistry.KeyExists(r.Hkey, r.SubKey), SmartyRegistry.RegValueExists(r.Hkey, r.SubKey, r.ValueName))).ToList()
        removed.ForEach(Sub(r) RegistryResults.Remove(r))
        Return ReportRemoved(removed)
    End Function

    Private Function ReportRemoved(removed As IEnumerable(Of AnalyzeResult)) As Boolean
        If Not removed.Any() Then Return False
        RaiseEvent ResultsRemoved(Me, New SmartyResultsEventArgs(removed.ToArray()))
        Return True
    End Function

#Region "Snapshot file"

    ''' <summary>
    ''' Saves the results as the application's snapshot.
    ''' </summary>
    Public Sub SaveSnapshot()
        ToFile(_application.PathToSnapshot)
    End Sub

    ''' <summary>
    ''' Writes the results to a snapshot file. A bare file name is taken as a file in the snapshots
    ''' folder. The file starts with the binary serialization header, so
    ''' SnapshotComparer.IsOldSnapshotFormat does not take it for an old text log.
    ''' </summary>
    Public Sub ToFile(path As String)
        If Not IO.Path.IsPathRooted(path) Then path = SmartySettings.SmartySnapshotsDirectory & "\" & path
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        Using stream As New FileStream(path, FileMode.Create, FileAccess.Write)
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
        End Using
    End Sub

    ''' <summary>
    ''' Reads a snapshot file written by ToFile. A file that cannot be read is logged and gives
    ''' Nothing.
    ''' </summary>
    Public Shared Function FromFile(path As String) As SmartyResults
        Try
            Using stream As New FileStream(path, FileMode.Open, FileAccess.Read)
                Dim formatter As New BinaryFormatter()
                Return CType(formatter.Deserialize(stream), SmartyResults)
            End Using
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, New Dictionary(Of String, Object) From {{"Path", path}}, False, Nothing)
        End Try
        Return Nothing
    End Function

#End Region

End Class
End Namespace
