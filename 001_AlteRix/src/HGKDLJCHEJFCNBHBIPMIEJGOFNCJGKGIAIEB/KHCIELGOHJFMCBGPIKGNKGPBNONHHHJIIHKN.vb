' Turns one pipe-delimited version record into read-only properties and marks whether that version
' is newer than the locally installed one. All values are set once by the constructor through
' private setters, in field order. If parsing fails, the object keeps whatever was filled in
' before the error.
Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
    Public Class KHCIELGOHJFMCBGPIKGNKGPBNONHHHJIIHKN
        Private _version As Version
        Property Version As Version
            Get
                Return _version
            End Get
            Private Set(value As Version)
                _version = value
            End Set
        End Property

        ''' <summary>
        ''' Only property with a public setter, and the constructor never touches it, so it stays
        ''' empty unless a caller sets it.
        ''' </summary>
        Property CodeCommand As String = String.Empty

        Private _recordDateUtc As Date?
        Property RecordDateUtc As Date?
            Get
                Return _recordDateUtc
            End Get
            Private Set(value As Date?)
                _recordDateUtc = value
            End Set
        End Property

        Private _downloadLink As String
        Property DownloadLink As String
            Get
                Return _downloadLink
            End Get
            Private Set(value As String)
                _downloadLink = value
            End Set
        End Property

        Private _isNewVersion As Boolean
        Property IsNewVersion As Boolean
            Get
                Return _isNewVersion
            End Get
            Private Set(value As Boolean)
                _isNewVersion = value
            End Set
        End Property

        Private _changeLog As String
        Property ChangeLog As String
            Get
                Return _changeLog
            End Get
            Private Set(value As String)
                _changeLog = value
            End Set
        End Property

        Private _changeLogUrl As String
        Property ChangeLogUrl As String
            Get
                Return _changeLogUrl
            End Get
            Private Set(value As String)
                _changeLogUrl = value
            End Set
        End Property

        Private _installerEnabled As Boolean
        Property InstallerEnabled As Boolean
            Get
                Return _installerEnabled
            End Get
            Private Set(value As Boolean)
                _installerEnabled = value
            End Set
        End Property

        Sub New(verinfo As String, changeLogLink As String, localver As Version, Optional recordedUtc As Date? = Nothing)
            Try
                ' Expects at least five fields: version, record date, download link, change log
                ' text and installer flag; fewer fields make the indexing below throw.
                Dim parts As String() = verinfo.Split("|"c)
                Me.Version = New Version(parts(0))
                Me.RecordDateUtc = MCKNONJHCBHJPKMKNAJCPJIKIGLIJFKMMNOP.CMJJJPIENHCNMBAKPKJCIOFJFNBBKHAPBJDL(parts(1))
                Me.DownloadLink = parts(2)
                Me.ChangeLogUrl = changeLogLink
                Me.ChangeLog = parts(3)
                ' Compared case-insensitively, so "TRUE" counts as true, while any other text,
                ' including padded " True", gives False.
                Me.InstallerEnabled = parts(4).Equals("True", StringComparison.OrdinalIgnoreCase)
                ' For example, a record version of 2.1.0 against a local 2.0.5 gives a positive
                ' result, so IsNewVersion is True; equal versions give 0 and False, and a Nothing
                ' localver compares as older.
                Dim CO = Version.CompareTo(localver)
                If CO > 0 Then
                    Me.IsNewVersion = True
                Else
                    Me.IsNewVersion = False
                End If
            Catch ex As Exception
                FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
            End Try
        End Sub
    End Class
End Namespace
