' Keeps a lasting queue of paths to delete in an INI file, each path a key in the ToDelete section
' whose value is its app id. CheckDeleteLaterList walks the queue, removes paths whose app is not
' found by AppDiscovery.AppInRegistry, and drops each entry once handled.
Imports SmartyApp
Imports AlteRix.Library
Imports ErrorHandling
Imports Bootstrap

Namespace AlteRix
Public Module SmartyDeleteLater
    Private ReadOnly ini As New SmartyIni(SmartySettings.ToDeleteFile)

    Public Sub Add(appId As String, path As String)
        ini.WriteString("ToDelete", path, appId)
    End Sub

    Public Sub Remove(path As String)
        ini.DeleteKey("ToDelete", path)
    End Sub

    Public Function GetAppKey(path As String) As String
        Return ini.GetValue("ToDelete", path)
    End Function

    Public Function GetPaths() As IEnumerable(Of String)
        Return ini.GetKeyNames("ToDelete")
    End Function

    Public Sub CheckDeleteLaterList()
        Try
            For Each path As String In GetPaths()
                Dim appId = GetAppKey(path)
                Dim inRegistry = AppDiscovery.AppInRegistry(appId)

                Dim ok As Boolean

                ' Existing paths of unregistered apps are handled here: a directory is first tried
                ' with DirectoryDelete, and RemoveFile runs for files or when that fails.
                If Not inRegistry AndAlso Not String.IsNullOrEmpty(path) AndAlso SmartyFiles.PathExists(path) AndAlso
                   (IO.File.Exists(path) OrElse Not SmartyFiles.DirectoryDelete(path)) Then
                    ok = SmartyFiles.RemoveFile(path, Nothing)
                Else
                    ok = True
                End If

                ' An entry stays queued only when RemoveFile returns False; entries whose app is
                ' still registered are dropped without deleting anything.
                If ok Then Remove(path)
            Next
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
End Module
End Namespace
