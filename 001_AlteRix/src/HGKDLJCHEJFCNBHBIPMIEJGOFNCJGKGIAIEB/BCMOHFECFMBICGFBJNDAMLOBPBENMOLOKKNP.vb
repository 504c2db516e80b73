' Determines the application's product version and build timestamp and publishes them through
' shared, privately set properties. Version and Build stay Nothing until SetVersionAndBuildDate
' runs, and any failure there goes to the error handler instead of being thrown. VersionText reads
' the running assembly's version directly, so it needs no prior call.
Imports System.ComponentModel

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB

    Public Class AppVersionInfo

        Private Shared _version As System.Version
        Private Shared _build As Date?

        Public Sub New()
            RuntimeInit.Instance.Initialize()
        End Sub

        Public Shared ReadOnly Property VersionText As String
            Get
                Return String.Format("v {0}.{1}.{2}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)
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

        Public Shared Property Build As Date?
            Get
                Return _build
            End Get
            Private Set(value As Date?)
                _build = value
            End Set
        End Property

        Public Shared Sub SetVersionAndBuildDate()
            Try

                ' Path is taken from the application base directory, not the working directory; when it is
                ' absent, Version falls back to 5.0.0.0.
                Dim exePath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AlteRix.exe")
                If Not IO.File.Exists(exePath) Then
                    Version = New System.Version(5, 0, 0, 0)
                Else
                    ' The string constructor throws unless ProductVersion holds two to four
                    ' numeric parts; the catch then absorbs it and Build is never read.
                    Version = New System.Version(FileVersionInfo.GetVersionInfo(exePath).ProductVersion)
                End If

                Dim filePath As String = AppPaths.GetDataFolder() & "\timestamp.dat"

                If Not IO.File.Exists(filePath) Then
                    Return
                End If

                ' Only the first line is parsed. An empty file makes the index throw into the
                ' catch, and an unparsable line sets Build to Nothing.
                Build = ConvertStringToDateTime(IO.File.ReadAllLines(filePath)(0))

            Catch ex As Exception
                ErrorHandler.Instance.Handle(ex)
            End Try
        End Sub

        Public Shared Function ConvertStringToDateTime(timeStr As String) As Date?

            Dim result As DateTime
            ' The text must match the pattern exactly, including the literal "UTC" before the
            ' offset; any mismatch or empty input yields Nothing instead of throwing.
            If Not String.IsNullOrEmpty(timeStr) AndAlso DateTime.TryParseExact(timeStr, "ddd MMM d HH:mm:ss UTCzzzz yyyy", System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, result) Then
                Return result.ToUniversalTime()
            Else
                Return Nothing
            End If
        End Function

    End Class

    Public Class AppFactory

        Public Sub New()
            RuntimeInit.Instance.Initialize()
        End Sub

        Public Shared Function CreateSmartyApp() As AlteRix.SmartyApp
            Return Nothing
        End Function


    End Class
End Namespace
