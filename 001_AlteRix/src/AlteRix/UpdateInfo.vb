' Parses one pipe-separated update record into read-only properties and flags whether the record's
' version is newer than the running one. Every value except WhatsNewText is set only by the
' constructor, through private setters.
Namespace AlteRix
Public Class UpdateInfo
    Private _version As Version
    Private _releaseDate As Date?
    Private _url As String
    Private _isNewer As Boolean
    Private _md5CheckSum As String
    Private _waitForUpdateSetup As Boolean
    Private _whatsNewLink As String

    Public Property Version As Version
        Get
            Return _version
        End Get
        Private Set(value As Version)
            _version = value
        End Set
    End Property

    ''' <summary>
    ''' This is the only property with a public setter, and it stays empty unless a caller assigns
    ''' it.
    ''' </summary>
    Public Property WhatsNewText As String = String.Empty

    Public Property ReleaseDate As Date?
        Get
            Return _releaseDate
        End Get
        Private Set(value As Date?)
            _releaseDate = value
        End Set
    End Property

    Public Property Url As String
        Get
            Return _url
        End Get
        Private Set(value As String)
            _url = value
        End Set
    End Property

    Public Property IsNewer As Boolean
        Get
            Return _isNewer
        End Get
        Private Set(value As Boolean)
            _isNewer = value
        End Set
    End Property

    Public Property Md5CheckSum As String
        Get
            Return _md5CheckSum
        End Get
        Private Set(value As String)
            _md5CheckSum = value
        End Set
    End Property

    Public Property WaitForUpdateSetup As Boolean
        Get
            Return _waitForUpdateSetup
        End Get
        Private Set(value As Boolean)
            _waitForUpdateSetup = value
        End Set
    End Property

    Public Property WhatsNewLink As String
        Get
            Return _whatsNewLink
        End Get
        Private Set(value As String)
            _whatsNewLink = value
        End Set
    End Property

    Public Sub New(versionString As String,
                   whatsNewLink As String,
                   currentVersion As Version,
                   Optional currentReleaseDate As Date? = Nothing)
        ' Fields are read by position as version, release date, URL, checksum and wait flag; a
        ' record with fewer than five fields throws part-way, keeping the properties already
        ' assigned and defaults for the rest.
        Try
            Dim data = versionString.Split("|"c)

            Me.Version = New Version(data(0))
            Me.ReleaseDate = VersionInfo.ParseReleaseDate(data(1))
            Me.Url = data(2)
            Me.WhatsNewLink = whatsNewLink
            Me.Md5CheckSum = data(3)
            ' Any text other than a case-insensitive True, such as 1 or yes, gives False.
            Me.WaitForUpdateSetup = data(4).Equals("True", StringComparison.InvariantCultureIgnoreCase)
            Dim compare = Me.Version.CompareTo(currentVersion)

            ' The version must be strictly greater, so equal versions are not newer; because an
            ' unset build counts lower, 1.2 is older than 1.2.0.
            Me.IsNewer = compare > 0
        Catch ex As Exception
            ' The catch itself does not rethrow, so the object can come back only partly filled.
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
End Class
End Namespace
