Imports AlteRix.Consumers
Imports AlteRix.Producers

Namespace AlteRix.Strategies
''' <summary>
''' Parses one pipe-delimited update record and compares it against the running version.
''' </summary>
Public Class ParamSerializer
    Private _version As System.Version
    Private _releaseDate As DateTime?
    Private _downloadUrl As String
    Private _isNewer As Boolean
    Private _md5Hash As String
    Private _whatsNewLink As String
    Private _silent As Boolean

    Public Property Version As System.Version
        Get
            Return _version
        End Get
        Private Set(ByVal value As System.Version)
            _version = value
        End Set
    End Property

    ''' <summary>
    ''' Set only to an empty string here, before the parse, so it is never Nothing.
    ''' </summary>
    Public Property Notes As String

    Public Property ReleaseDate As DateTime?
        Get
            Return _releaseDate
        End Get
        Private Set(ByVal value As DateTime?)
            _releaseDate = value
        End Set
    End Property

    Public Property DownloadUrl As String
        Get
            Return _downloadUrl
        End Get
        Private Set(ByVal value As String)
            _downloadUrl = value
        End Set
    End Property

    Public Property IsNewer As Boolean
        Get
            Return _isNewer
        End Get
        Private Set(ByVal value As Boolean)
            _isNewer = value
        End Set
    End Property

    Public Property Md5Hash As String
        Get
            Return _md5Hash
        End Get
        Private Set(ByVal value As String)
            _md5Hash = value
        End Set
    End Property

    Public Property Silent As Boolean
        Get
            Return _silent
        End Get
        Private Set(ByVal value As Boolean)
            _silent = value
        End Set
    End Property

    Public Property WhatsNewLink As String
        Get
            Return _whatsNewLink
        End Get
        Private Set(ByVal value As String)
            _whatsNewLink = value
        End Set
    End Property

    ''' <summary>
    ''' Order: version|release date|download URL|MD5|silent flag; for example,
    ''' "4.4.0|...|url|hash|true" gives Silent True and, against 4.3.3, IsNewer True.
    ''' </summary>
    Public Sub New(versionString As String, whatsNewLink As String, currentVersion As System.Version, Optional currentReleaseDate As DateTime? = Nothing)
        RequestSingletonConsumer.SetPublisher()
        Notes = String.Empty
        Try
            ' With fewer than five parts the indexing throws, and the fields already set stay set
            ' while the rest keep their defaults.
            Dim parts = versionString.Split("|"c)
            Version = New System.Version(parts(0))
            ' An empty or unmatched date gives Nothing rather than an error.
            ReleaseDate = Serialization.RecordWrapperDeSerializer.ParseReleaseDate(parts(1))
            DownloadUrl = parts(2)
            Me.WhatsNewLink = whatsNewLink
            Md5Hash = parts(3)
            ' Any text other than "true" (in any case) counts as not silent.
            Silent = parts(4).Equals("True", StringComparison.InvariantCultureIgnoreCase)
            ' System.Version.CompareTo returns 1 for Nothing, so a missing current version makes
            ' IsNewer True.
            Dim comparison = Version.CompareTo(currentVersion)
            IsNewer = comparison > 0
        Catch ex As Exception
            ' Errors are reported and swallowed, so the caller always gets an object, possibly
            ' with Version and DownloadUrl unset.
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
End Class
End Namespace
