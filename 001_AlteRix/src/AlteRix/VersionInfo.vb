' Holds the application's version and release date as shared state filled by InitVersion, which
' must run first, since until then Version and ReleaseDate are Nothing. CurrentVersion instead
' formats the assembly version directly.
Imports System.Globalization
Imports System.IO

Namespace AlteRix
Public Class VersionInfo
    Private Shared _version As System.Version
    Private Shared _releaseDate As DateTime?

    Public Shared ReadOnly Property CurrentVersion As String
        Get
            Return String.Format("{0}.{1}.{2}",
                                 My.Application.Info.Version.Major,
                                 My.Application.Info.Version.Minor,
                                 My.Application.Info.Version.Build)
        End Get
    End Property

    Public Shared Property Version As System.Version
        Get
            Return _version
        End Get
        Private Set(value As System.Version)
            _version = value
        End Set
    End Property

    Public Shared Property ReleaseDate As DateTime?
        Get
            Return _releaseDate
        End Get
        Private Set(value As DateTime?)
            _releaseDate = value
        End Set
    End Property

    Public Shared Sub InitVersion()
        Try
            ' The relative name resolves against the current working directory; when no such file
            ' exists, the version falls back to 5.0.0.0.
            If Not File.Exists("AlteRix.exe") Then
                Version = New System.Version(5, 0, 0, 0)
            Else
                Version = New System.Version(FileVersionInfo.GetVersionInfo("AlteRix.exe").ProductVersion)
            End If

            Dim timestampFile = SmartySettings.SmartyAppDataDirectory & "\timestamp.dat"
            If Not File.Exists(timestampFile) Then
                Return
            End If
            ' Only the first line is parsed. An empty file makes the index throw, which the catch
            ' logs, and a missing file leaves ReleaseDate as Nothing.
            ReleaseDate = ParseReleaseDate(File.ReadAllLines(timestampFile)(0))
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Shared Function ParseReleaseDate(dateString As String) As DateTime?
        If Not String.IsNullOrEmpty(dateString) Then
            Dim parsed As DateTime
            ' Expects abbreviated weekday and month, day, 24-hour time, the literal UTC followed
            ' by an offset, then the year. The parsed value is local time, converted to UTC on
            ' return; any other text yields Nothing.
            If DateTime.TryParseExact(dateString, "ddd MMM d HH:mm:ss UTCzzzz yyyy",
                                      CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
                Return parsed.ToUniversalTime()
            End If
        End If
        Return Nothing
    End Function
End Class
End Namespace
