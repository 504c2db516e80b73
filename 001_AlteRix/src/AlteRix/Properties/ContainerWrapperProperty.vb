Option Strict On
Option Explicit On

Imports AlteRix.Consumers
Imports AlteRix.Serialization
Imports AlteRix.Producers
Imports AlteRix.Descriptors
Imports AlteRix.Strategies
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text

Namespace AlteRix.Properties
Public Class ContainerWrapperProperty
    ''' <summary>
    ''' Both paths sit in the same folder; the download lands in the .tmp file and only becomes the
    ''' .exe after it completes, so a partial download is never run.
    ''' </summary>
    Private ReadOnly _filePath As String
    Private ReadOnly _tempFilePath As String
    Private Shared ReadOnly _remoteVersionUrl As String
    Public Shared WhatsNewUrl As String
    Private Shared ReadOnly WhatsNewLocalUrl As String
    Public Event DownloadProgressChanged As EventHandler(Of ProgressChangedEventArgs)
    Public Event DownloadCompleted As EventHandler(Of AsyncCompletedEventArgs)
    Public Event Installing As EventHandler(Of EventArgs)
    Public Event Installed As EventHandler(Of AsyncCompletedEventArgs)
    ''' <summary>
    ''' Carries the download URL, expected hash and silent flag; it is also passed as the download's
    ''' user state.
    ''' </summary>
    Private ReadOnly _update As ParamSerializer
    Private _process As Process
    Private _webClient As WebClient
    ''' <summary>
    ''' Set by UpdateAsync and cleared only by a failed download, a finished install or CancelAsync.
    ''' </summary>
    Public Property IsBusy As Boolean
    Public Shared Property LastUpdateError As String

    Shared Sub New()
        RequestSingletonConsumer.SetPublisher()
        _remoteVersionUrl = "https://www.product-site.example/downloads/version.dat"
        WhatsNewUrl = "https://www.product-site.example/downloads/whatsnew_"
        WhatsNewLocalUrl = WhatsNewUrl & "{0}.html"
        LastUpdateError = String.Empty
    End Sub

    ''' <summary>
    ''' Fetches the remote version record and wraps it with the running version from
    ''' RecordWrapperDeSerializer, so InitVersion should run first; Nothing means no record or a
    ''' failure.
    ''' </summary>
    Public Shared Function CheckForUpdate() As ParamSerializer
        Try
            Dim request = CType(WebRequest.Create(_remoteVersionUrl), HttpWebRequest)
            request.Method = "GET"
            request.Timeout = 5000
            Dim content As String
            Using webResponse = request.GetResponse()
                Using reader = New StreamReader(webResponse.GetResponseStream())
                    'read to end
                    content = reader.ReadToEnd()
                End Using
            End Using
            ' An empty body means there is nothing to compare, so no update object is built.
            If (String.IsNullOrEmpty(content)) Then
                Return Nothing
            End If
            ' The body is the pipe-delimited record that ParamSerializer splits.
            Return New ParamSerializer(content, String.Empty, RecordWrapperDeSerializer.Version, RecordWrapperDeSerializer.ReleaseDate)
        Catch ex As WebException
            ' Network failures are only recorded for display; any other failure goes to the
            ' handler, and both paths return Nothing.
            LastUpdateError = ex.Message
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Keeps what-new sections newer than 4.3.3: a segment like "ver4.4.0--&gt;text" yields
    ''' "4.4.0", and because 4.3.3 &lt; 4.4.0 the text "text" is appended.
    ''' </summary>
    Private Shared Function ParseWhatsNewVersionText(ByVal documentText As String) As String
        If (String.IsNullOrEmpty(documentText)) Then
            Return documentText
        End If
        Dim appVersion As New System.Version("4.3.3")
        Dim sb As New StringBuilder()
        ' Splitting on the comment opener puts each marker's contents at the start of its own
        ' segment.
        For Each s In documentText.Split(New String() {"<!--"}, StringSplitOptions.RemoveEmptyEntries)
            If (s.StartsWith("ver", StringComparison.InvariantCultureIgnoreCase)) Then
                Dim vertext = s.Substring(0, s.IndexOf("-->", StringComparison.Ordinal)).Replace("ver", String.Empty)
                Dim vercur = New System.Version(vertext)
                If (appVersion < vercur) Then
                    sb.Append(s.Substring(s.IndexOf("-->", StringComparison.Ordinal) + 3))
                End If
            ElseIf (s.Contains("-->")) Then
                sb.Append(s.Substring(s.IndexOf("-->", StringComparison.Ordinal) + 3))
            ElseIf (Not String.IsNullOrEmpty(s)) Then
                sb.Append(s)
            End If
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Sends a HEAD request with a 2-second timeout; any exception leaves the status at its default
    ''' value 0, so the result is False.
    ''' </summary>
    Public Shared Function LinkExist(ByVal link As String) As Boolean
        Dim verificationUrlStatusCode As HttpStatusCode
        Try
            Dim verificationRequest = CType(WebRequest.Create(link), HttpWebRequest)
            verificationRequest.Timeout = 2000
            verificationRequest.Method = "HEAD"

            Using verificationResponse = CType(verificationRequest.GetResponse(), HttpWebResponse)
                verificationUrlStatusCode = verificationResponse.StatusCode
            End Using
        Catch ex As Exception
            'skip
        End Try
        Return verificationUrlStatusCode = HttpStatusCode.OK
    End Function

    Public Sub New(ByVal update As ParamSerializer)
        RequestSingletonConsumer.SetPublisher()
        _update = update
        _filePath = ServiceCollectionDescriptor.CountSingleton() & "\update.exe"
        _tempFilePath = ServiceCollectionDescriptor.CountSingleton() & "\update.tmp"
    End Sub

    Public Sub UpdateAsync()
        ' Rejects overlapping runs, because the temp and exe paths are shared.
        If (IsBusy) Then
            Throw New InvalidOperationException("Updater is busy")
        End If
        IsBusy = True
        _webClient = New WebClient()
        AddHandler _webClient.DownloadProgressChanged, AddressOf webClient_DownloadProgressChanged
        AddHandler _webClient.DownloadFileCompleted, AddressOf webClient_DownloadFileCompleted

        ' Clears leftovers first, because File.Move throws when the destination already exists.
        If File.Exists(_filePath) Then
            File.Delete(_filePath)
        End If
        If File.Exists(_tempFilePath) Then
            File.Delete(_tempFilePath)
        End If
        ' _update goes in as user state and returns as e.UserState in the completion handler.
        _webClient.DownloadFileAsync(New Uri(_update.DownloadUrl), _tempFilePath, _update)
    End Sub

    Public Sub CancelAsync()
        ' A running download is cancelled and IsBusy stays set until the completion handler
        ' reports the cancellation, which clears it.
        If (_webClient IsNot Nothing AndAlso _webClient.IsBusy) Then
            _webClient.CancelAsync()
            Return
        ElseIf (_process IsNot Nothing AndAlso _process.HasExited = False) Then
            _process.Kill()
            OnDownloadCompleted(New AsyncCompletedEventArgs(New Exception(My.Resources.Update_install_cancelled), True, _update))
        End If
        IsBusy = False
    End Sub

    ''' <summary>
    ''' Runs the steps in a fixed order: cancel or error, then rename, then hash check, then
    ''' install, and it reports the first failure it hits.
    ''' </summary>
    Private Sub webClient_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        Try
            If (e.Cancelled) Then
                OnDownloadCompleted(New AsyncCompletedEventArgs(New Exception(My.Resources.Update_install_cancelled), True, _update))
                Return
            End If
            If Not (e.Error Is Nothing) Then
                OnDownloadCompleted(New AsyncCompletedEventArgs(e.Error, False, e.UserState))
                Return
            End If
            ' The move happens only after a full, error-free download.
            File.Move(_tempFilePath, _filePath)
            If Not (File.Exists(_filePath)) Then
                OnDownloadCompleted(New AsyncCompletedEventArgs(New FileNotFoundException(My.Resources.Update_file_was_not_found), False, e.UserState))
                Return
            End If
            'verify md5sum
            Dim md5 = CalculateMd5(_filePath)
            Dim update = DirectCast(e.UserState, ParamSerializer)
            ' The comparison ignores case because CalculateMd5 returns uppercase hex.
            If (String.IsNullOrEmpty(md5) OrElse Not md5.Equals(update.Md5Hash, StringComparison.InvariantCultureIgnoreCase)) Then
                OnDownloadCompleted(New AsyncCompletedEventArgs(New Exception(My.Resources.Update_file_is_corrupted), False, e.UserState))
                Return
            End If
            ' A success carries no error, so IsBusy stays set through the install.
            OnDownloadCompleted(New AsyncCompletedEventArgs(Nothing, False, e.UserState))
            InstallUpdate(update)
        Catch ex As Exception
            OnDownloadCompleted(New AsyncCompletedEventArgs(ex, False, e.UserState))
        End Try
    End Sub

    Private Sub InstallUpdate(ByVal o As Object)
        Try
            _process = New Process()
            With _process.StartInfo
                .FileName = _filePath
                ' Passes the installer's quiet switch: full silence when the record asks for it.
                .Arguments = If(_update.Silent, "/VERYSILENT", "/SILENT")
            End With
            _process.Start()
            OnInstalling()
            ' Only silent installs are awaited, for up to 600000 ms (ten minutes); a non-silent
            ' install never raises Installed, so IsBusy stays set.
            If (_update.Silent) Then
                _process.WaitForExit(10 * 60 * 1000)
                ' If the process is still running after the wait, reading ExitCode throws, and the
                ' catch reports that through Installed.
                If (_process.ExitCode <> 0) Then
                    OnInstalled(New AsyncCompletedEventArgs(New ApplicationException($"Update error. Code {_process.ExitCode}"), False, o))
                    Return
                End If
                OnInstalled(New AsyncCompletedEventArgs(Nothing, False, o))
            End If
        Catch ex As Exception
            OnInstalled(New AsyncCompletedEventArgs(ex, False, o))
        End Try
    End Sub

    Private Sub webClient_DownloadProgressChanged(ByVal sender As Object, ByVal e As Net.DownloadProgressChangedEventArgs)
        OnDownloadProgressChanged(New ProgressChangedEventArgs(e.ProgressPercentage, Nothing))
    End Sub

    Protected Overridable Sub OnDownloadProgressChanged(ByVal e As ProgressChangedEventArgs)
        RaiseEvent DownloadProgressChanged(Me, e)
    End Sub

    Protected Overridable Sub OnDownloadCompleted(ByVal e As AsyncCompletedEventArgs)
        ' Only failures clear IsBusy here; a success leaves the flag set until the install reports
        ' back.
        If (e.Error IsNot Nothing) Then
            IsBusy = False
        End If
        RaiseEvent DownloadCompleted(Me, e)
    End Sub

    Protected Overridable Sub OnInstalling()
        RaiseEvent Installing(Me, EventArgs.Empty)
    End Sub

    Protected Overridable Sub OnInstalled(ByVal e As AsyncCompletedEventArgs)
        IsBusy = False
        RaiseEvent Installed(Me, e)
    End Sub

    Public Shared Function CalculateMd5(ByVal pathToFile As String) As String
        Using hasher = MD5.Create
            Using stream = File.OpenRead(pathToFile)
                Dim hash = hasher.ComputeHash(stream)
                ' BitConverter gives pairs like "AB-CD"; removing the dashes leaves 32 uppercase
                ' hex characters.
                Return BitConverter.ToString(hash).Replace("-", "")
            End Using
        End Using
    End Function
End Class
End Namespace
