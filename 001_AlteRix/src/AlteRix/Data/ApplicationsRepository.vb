' Holds the known applications as a set in memory and persists them to applist.dat under the app
' data directory through Serializer. LoadAppsFromDataFile replaces the set with the file's
' contents and Add inserts into it. SaveAppsToDataFile deletes the old file and writes the whole
' set back. Add needs the set to exist first, through ClearAll or a load. Errors in load and save
' are logged through ErrorLog.Handle rather than thrown.
Imports System.IO
Imports AlteRix.Models

Namespace AlteRix.Data
    Public Module ApplicationsRepository

        Private _allApps As HashSet(Of SmartyApp)

        Public Property AllApps As HashSet(Of SmartyApp)
            Get
                Return _allApps
            End Get
            Set(value As HashSet(Of SmartyApp))
                _allApps = value
            End Set
        End Property

        ''' <summary>
        ''' Clears the existing set before replacing it with a new empty one, so any earlier
        ''' reference to the old set also sees it emptied.
        ''' </summary>
        Public Sub ClearAll()
            If (AllApps IsNot Nothing) Then
                AllApps.Clear()
            End If
            AllApps = New HashSet(Of SmartyApp)
        End Sub

        Public ReadOnly ApplicationDataFile As String = SmartySettings.SmartyAppDataDirectory & "\applist.dat"
        Private ReadOnly ApplicationDataBackupFile As String = SmartySettings.SmartyAppDataDirectory & "\applist_backup.dat"

        ''' <summary>
        ''' Null entries are removed from the shared set itself before serializing, not from a copy.
        ''' </summary>
        Public Sub SaveAppsToDataFile()
            Try
                If Not Directory.Exists(SmartySettings.SmartyAppDataDirectory) Then
                    Directory.CreateDirectory(SmartySettings.SmartyAppDataDirectory)
                End If

                If File.Exists(ApplicationDataFile) Then
                    File.Delete(ApplicationDataFile)
                End If

                AllApps.RemoveWhere(Function(a) a Is Nothing)
                Serializer.SerializeObject(ApplicationDataFile, AllApps)

            Catch ex As Exception
                ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Returns True only when the file deserializes into a set that still has entries after
        ''' nulls are removed; a missing file leaves an empty set and returns False.
        ''' </summary>
        Public Function LoadAppsFromDataFile() As Boolean
            Try
                AllApps = New HashSet(Of SmartyApp)
                If File.Exists(ApplicationDataFile) Then
                    Dim s As Object = Nothing
                    If Serializer.DeSerializeObject(ApplicationDataFile, s) Then
                        AllApps = s
                        AllApps.RemoveWhere(Function(a) a Is Nothing)
                        If AllApps IsNot Nothing AndAlso AllApps.Count > 0 Then
                            Return True
                        End If
                    End If
                End If
            Catch ex As Exception
                ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
            Return False
        End Function

        Public Sub DeleteDataFile()
            If SmartyFiles.PathExists(ApplicationDataFile) Then
                SmartyFiles.RemoveFile(ApplicationDataFile, Nothing)
            End If
        End Sub


        ''' <summary>
        ''' Null apps are ignored, and an app already in the set is not added twice.
        ''' </summary>
        Friend Sub Add(ByVal newApp As SmartyApp)
            If newApp Is Nothing Then Return
            AllApps.Add(newApp)
        End Sub

    End Module

End Namespace
