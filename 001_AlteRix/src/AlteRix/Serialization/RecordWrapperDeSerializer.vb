Option Strict On
Option Explicit On

Imports AlteRix.Consumers
Imports AlteRix.Producers
Imports AlteRix.Common
Imports AlteRix.Descriptors
Imports System.Globalization
Imports System.IO

Namespace AlteRix.Serialization
Public Class RecordWrapperDeSerializer
    Private Shared _version As System.Version
    Private Shared _releaseDate As DateTime?

    Public Sub New()
        RequestSingletonConsumer.SetPublisher()
    End Sub

    Public Shared ReadOnly Property CurrentVersion As String
        Get
            ' Formats Major.Minor.Build with no revision, for example "v 4.3.3".
            Return $"v {Status.ViewSpecification.Info.Version.Major}.{Status.ViewSpecification.Info.Version.Minor}.{Status.ViewSpecification.Info.Version.Build}"
        End Get
    End Property

    Public Shared Property Version As System.Version
        Get
            Return _version
        End Get
        Private Set(ByVal value As System.Version)
            _version = value
        End Set
    End Property

    Public Shared Property ReleaseDate As DateTime?
        Get
            Return _releaseDate
        End Get
        Private Set(ByVal value As DateTime?)
            _releaseDate = value
        End Set
    End Property

    ''' <summary>
    ''' Must run before CheckForUpdate, which reads Version and ReleaseDate; both stay Nothing until
    ''' this runs.
    ''' </summary>
    Public Shared Sub InitVersion()
        Try
            ' The relative path is resolved against the current directory; if the file is absent
            ' there, the version falls back to 5.0.0.0.
            If Not (File.Exists("AlteRix.exe")) Then
                Version = New System.Version(5, 0, 0, 0)
            Else
                ' A ProductVersion that System.Version cannot parse throws, and the handler below
                ' deals with it.
                Version = New System.Version(FileVersionInfo.GetVersionInfo("AlteRix.exe").ProductVersion)
            End If
            Dim tsFilePath As String = ServiceCollectionDescriptor.CountSingleton() & "\timestamp.dat"
            If Not (File.Exists(tsFilePath)) Then
                Return
            End If
            ' Only the first line is used; an empty file makes index 0 throw, which is caught.
            ReleaseDate = ParseReleaseDate(System.IO.File.ReadAllLines(tsFilePath)(0))
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Shared Function ParseReleaseDate(ByVal dateString As String) As DateTime?
        If (String.IsNullOrEmpty(dateString)) Then
            Return Nothing
        End If
        Dim date_result As DateTime
        ' Expects the day name, month name, day, time, literal "UTC" plus an offset, then the
        ' year; a parsed value comes back as local time, so it is converted to UTC.
        If (DateTime.TryParseExact(dateString, "ddd MMM d HH:mm:ss UTCzzzz yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, date_result)) Then
            Return date_result.ToUniversalTime
        End If
        Return Nothing
    End Function
End Class
End Namespace
