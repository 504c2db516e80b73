' Downloads, verifies and launches an application update. CheckForUpdate fetches update info from
' a fixed URL and wraps it in an UpdateInfo. An Updater built from that object runs UpdateAsync,
' which downloads the installer to a temp file. WebClient_DownloadFileCompleted then renames the
' file, checks its MD5 and its Authenticode signature and signer thumbprint, and only then starts
' it through InstallUpdate. Progress and outcome go out through four events, and IsBusy blocks a
' second update until a failure, a cancellation or OnInstalled clears it.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates

Namespace AlteRix.Tools
Public Class Updater
    Private Shared ReadOnly UpdateInfoUrl As String = "https://updates.example/downloads/version.dat"
    Public Shared WhatsNewUrlPrefix As String = "https://updates.example/downloads/whatsnew_"
    ''' <summary>
    ''' Built once from the prefix's initial value when the class initializes, so a later assignment
    ''' to the public WhatsNewUrlPrefix does not change it; {0} is a format placeholder.
    ''' </summary>
    Private Shared ReadOnly WhatsNewUrl As String = WhatsNewUrlPrefix & "{0}.html"

    Private ReadOnly _updateFilePath As String
    Private ReadOnly _tempUpdateFilePath As String

    Public Event DownloadProgressChanged As EventHandler(Of ProgressChangedEventArgs)
    Public Event DownloadCompleted As EventHandler(Of AsyncCompletedEventArgs)
    Public Event Installing As EventHandler(Of EventArgs)
    Public Event Installed As EventHandler(Of AsyncCompletedEventArgs)

    ''' <summary>
    ''' Passed into the download as its user state, so the completion handler reads the expected
    ''' checksum back from e.UserState.
    ''' </summary>
    Private ReadOnly _update As UpdateInfo
    Private _updateProcess As Process
    Private _webClient As WebClient
    Private _isBusy As Boolean
    Public Shared Property LastError As String = String.Empty

    Private Shared ReadOnly AlternativeThumbprint As String = ""

    ' Deprecated, but still supported pActionID
    Private Shared ReadOnly WintrustActionGenericVerifyV2 As New Guid("00AAC56B-CD44-11d0-8CC2-00C04FC295EE")

    Public Property IsBusy() As Boolean
        Get
            Return _isBusy
        End Get
        Set(ByVal value As Boolean)
            _isBusy = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when the response body is empty or any exception occurs. Web failures leave
    ''' their message in LastError, while other exceptions go to the error log. The body is handed
    ''' to UpdateInfo together with the running version and release date.
    ''' </summary>
    Public Shared Function CheckForUpdate() As UpdateInfo
        Try
            ' Check for new version
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(UpdateInfoUrl), HttpWebRequest)
            request.Method = "GET"
            request.Timeout = 5000

            Dim str As String
            Using response As WebResponse = request.GetResponse
                Using reader As New StreamReader(response.GetResponseStream)
                    str = reader.ReadToEnd
                End Using
            End Using

            If String.IsNullOrEmpty(str) Then
                Return Nothing
            End If
            Return New UpdateInfo(str, String.Empty, VersionInfo.Version, VersionInfo.ReleaseDate)
        Catch ex As System.Net.WebException
            LastError = ex.Message
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Keeps only release notes newer than a fixed version. The text is split at each "&lt;!--". A
    ''' chunk like "ver4.4.0--&gt;Fixed X" yields version 4.4.0, which is greater than 4.3.3, so
    ''' "Fixed X" is kept, while "ver4.3.0--&gt;..." is dropped. Untagged comment chunks keep only
    ''' what follows "--&gt;", and plain chunks are kept whole.
    ''' </summary>
    Private Shared Function ParseWhatsNewVersionText(documentText As String) As String
        If String.IsNullOrEmpty(documentText) Then
            Return documentText
        End If

        Dim appVer As New Version("4.3.3")
        Dim whatsNewText As New Text.StringBuilder

        Dim blocks As String() = documentText.Split(New String() {"<!--"}, StringSplitOptions.RemoveEmptyEntries)
        For Each block In blocks
            If block.StartsWith("ver", StringComparison.InvariantCultureIgnoreCase) Then
                Dim sVer As String = block.Substring(0, block.IndexOf("-->", StringComparison.Ordinal)).Replace("ver", String.Empty)
                Dim ver As New Version(sVer)
                If appVer < ver Then
                    whatsNewText.Append(block.Substring(block.IndexOf("-->", StringComparison.Ordinal) + 3))
                End If
            ElseIf block.Contains("-->") Then
                whatsNewText.Append(block.Substring(block.IndexOf("-->", StringComparison.Ordinal) + 3))
            ElseIf Not String.IsNullOrEmpty(block) Then
                whatsNewText.Append(block)
            End If
        Next

        Return whatsNewText.ToString
    End Function

    ''' <summary>
    ''' Sends a HEAD request with a two-second timeout. An exception, such as an error status or a
    ''' timeout, leaves statusCode at its default of zero, so only a 200 OK reply yields True.
    ''' </summary>
    Public Shared Function LinkExist(ByVal link As String) As Boolean
        Dim statusCode As HttpStatusCode
        Try
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(link), HttpWebRequest)
            request.Timeout = 2000
            request.Method = "HEAD"
            Using response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
                statusCode = response.StatusCode
            End Using
        Catch ex As Exception
            'nothing to do
        End Try
        Return statusCode = HttpStatusCode.OK
    End Function

    Public Sub New(ByVal update As UpdateInfo)
        _update = update
        _updateFilePath = SmartySettings.SmartyAppDataDirectory & "\update.exe"
        _tempUpdateFilePath = SmartySettings.SmartyAppDataDirectory & "\update.tmp"
    End Sub

    ''' <summary>
    ''' Throws if an update is already running. Old installer and temp files are deleted first so
    ''' that the later File.Move, which fails when its destination exists, can succeed. Results
    ''' arrive through the two handlers attached here.
    ''' </summary>
    Public Sub UpdateAsync()
        If IsBusy Then
            Throw New InvalidOperationException("Updater is busy")
        End If

        IsBusy = True
        _webClient = New WebClient()
        AddHandler _webClient.DownloadProgressChanged, AddressOf webClient_DownloadProgressChanged
        AddHandler _webClient.DownloadFileCompleted, AddressOf WebClient_DownloadFileCompleted

        'Delete update file if it exists
        If File.Exists(_updateFilePath) Then
            File.Delete(_updateFilePath)
        End If
        If File.Exists(_tempUpdateFilePath) Then
            File.Delete(_tempUpdateFilePath)
        End If
        _webClient.DownloadFileAsync(New Uri(_update.Url), _tempUpdateFilePath, _update)
    End Sub

    Public Sub CancelAsync()
        ' While downloading, cancellation is left to WebClient, whose completion handler reports
        ' the cancelled result and clears IsBusy, hence the early Return. Otherwise a running
        ' installer is killed, and the cancellation is reported through DownloadCompleted rather
        ' than Installed.
        If _webClient IsNot Nothing AndAlso _webClient.IsBusy Then
            _webClient.CancelAsync()
            Return
        ElseIf _updateProcess IsNot Nothing AndAlso Not _updateProcess.HasExited Then
            _updateProcess.Kill()
            OnDownloadCompleted(New AsyncCompletedEventArgs(New Exception(My.Resources.Update_install_cancelled), True, _update))
        End If
        IsBusy = False
    End Sub

    ''' <summary>
    ''' Started after a successful download; o is the UpdateInfo, which is passed back as user
    ''' state. /VERYSILENT is used when the caller waits for setup and /SILENT otherwise. Without
    ''' waiting, the method ends after Installing and raises no Installed event.
    ''' </summary>
    Private Async Sub InstallUpdate(ByVal o As Object)
        Try
            _updateProcess = New Process
            Dim si As ProcessStartInfo = _updateProcess.StartInfo
            si.FileName = _updateFilePath
            si.Arguments = If(_update.WaitForUpdateSetup, "/VERYSILENT", "/SILENT")
            _updateProcess.Start()
            OnInstalling()
            If _update.WaitForUpdateSetup Then
                Dim proc As Process = _updateProcess
                ' Waits up to ten minutes off the calling thread. If the installer is still
                ' running then, reading ExitCode throws, and the catch reports that exception
                ' through Installed.
                Await Task.Run(Sub() proc.WaitForExit(600000))
                If _updateProcess.ExitCode = 0 Then
                    OnInstalled(New AsyncCompletedEventArgs(Nothing, False, o))
                Else
                    OnInstalled(New AsyncCompletedEventArgs(New ApplicationException(String.Format("Update error. Code {0}", _updateProcess.ExitCode)), False, o))
                End If
                _updateProcess.Dispose()
            End If
        Catch ex As Exception
            OnInstalled(New AsyncCompletedEventArgs(ex, False, o))
        End Try
    End Sub

    Private Sub webClient_DownloadProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs)
        OnDownloadProgressChanged(New ProgressChangedEventArgs(e.ProgressPercentage, Nothing))
    End Sub

    Protected Overridable Sub OnDownloadProgressChanged(ByVal e As ProgressChangedEventArgs)
        RaiseEvent DownloadProgressChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Clears IsBusy only on failure or cancellation, because a successful download goes on into
    ''' installation and OnInstalled clears it there.
    ''' </summary>
    Protected Overridable Sub OnDownloadCompleted(ByVal e As AsyncCompletedEventArgs)
        If e.Error IsNot Nothing Then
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

    ''' <summary>
    ''' Returns the hash as uppercase hex without separators; for example, bytes AB 01 become
    ''' "AB-01" and then "AB01". The caller compares it ignoring case.
    ''' </summary>
    Public Shared Function CalculateMd5(pathToFile As String) As String
        Using hasher = MD5.Create
            Using stream = File.OpenRead(pathToFile)
                Dim hash As Byte() = hasher.ComputeHash(stream)
                Return BitConverter.ToString(hash).Replace("-", "")
            End Using
        End Using
    End Function

    ' Check whether file has valid Authenticode signature
    Private Shared Function HasValidAuthenticodeSignature(filePath As String) As Boolean
        ' Prepare data structures for API call
        Dim fileInfo As New WintrustFileInfo With {
            .CbStruct = CType(Marshal.SizeOf(GetType(WintrustFileInfo)), UInteger),
            .FilePath = filePath
        }

        ' Allocate unmanaged memory
        Dim pWVTData As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(WintrustFileInfo)))

        Try
            Marshal.StructureToPtr(fileInfo, pWVTData, False)
            Dim data As New WintrustData With {
                .CbStruct = CType(Marshal.SizeOf(GetType(WintrustData)), UInteger),
                .UiChoice = 2, '   WTD_UI_NONE ( UI=None )
                .RevocationChecks = 0, '   WTD_REVOKE_NONE (No revocation checking)
                .UnionChoice = 1, '   WTD_CHOICE_FILE
                .FileHandle = pWVTData,
                .StateAction = 1, '   WTD_STATEACTION_VERIFY
                .ProvFlags = &H20 '   0x00000020 ( WTD_REVOCATION_CHECK_END_CERT )
            }

            Dim actionId As Guid = WintrustActionGenericVerifyV2

            ' Check file against trusted signing authorities
            Dim ret = WinVerifyTrust(IntPtr.Zero, actionId, data)

            ' Clean up
            data.StateAction = 2 '   WTD_STATEACTION_CLOSE
            ' The close action releases the state data that the verify call stored through the
            ' ByRef structure; the verify result was already captured in ret.
            WinVerifyTrust(IntPtr.Zero, actionId, data)

            Return (ret = 0)
        Finally
            ' DestroyStructure frees the unmanaged copy of FilePath made by StructureToPtr before
            ' the block itself is freed.
            Marshal.DestroyStructure(pWVTData, GetType(WintrustFileInfo))
            Marshal.FreeHGlobal(pWVTData)
        End Try
    End Function

    ''' <summary>
    ''' Compares the thumbprint of the certificate that signed the running executable with that of
    ''' the downloaded file, and also accepts the alternative thumbprint when it is non-empty. Any
    ''' exception, for example when either file carries no signature, yields False.
    ''' </summary>
    Private Shared Function IsSignedByUs(filePath As String) As Boolean
        Try
            Dim signature1 = Application.ExecutablePath
            Using x1 As X509Certificate2 = New X509Certificate2(X509Certificate.CreateFromSignedFile(signature1))
                Using x2 As X509Certificate2 = New X509Certificate2(X509Certificate.CreateFromSignedFile(filePath))
                    Dim thumbprint = x2.Thumbprint
                    If String.Equals(thumbprint, x1.Thumbprint, StringComparison.OrdinalIgnoreCase) Then
                        Return True
                    End If
                    Dim alternativeThumb = AlternativeThumbprint.Replace(" ", "").Trim()
                    If alternativeThumb.Length > 0 AndAlso String.Equals(thumbprint, alternativeThumb, StringComparison.OrdinalIgnoreCase) Then
                        Return True
                    End If
                    Return False
                End Using
            End Using
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks run in order: cancellation, download error, rename, existence, MD5, then signature.
    ''' Each failure raises DownloadCompleted with an error and stops. Only when every check passes
    ''' is success reported and the installer started.
    ''' </summary>
    Private Async Sub WebClient_DownloadFileCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs)
        Try
            _webClient.Dispose()
            If e.Cancelled Then
                OnDownloadCompleted(New AsyncCompletedEventArgs(New Exception(My.Resources.Update_install_cancelled), True, _update))
                Return
            End If

            If e.Error IsNot Nothing Then
                OnDownloadCompleted(New AsyncCompletedEventArgs(e.Error, False, e.UserState))
                Return
            End If

            File.Move(_tempUpdateFilePath, _updateFilePath)

            If Not File.Exists(_updateFilePath) Then
                OnDownloadCompleted(New AsyncCompletedEventArgs(New FileNotFoundException(My.Resources.Update_file_was_not_found), False, e.UserState))
                Return
            End If
            Dim md5 As String = CalculateMd5(_updateFilePath)
            Dim update = DirectCast(e.UserState, UpdateInfo)
            ' An empty expected checksum fails like a mismatch, so an update without a checksum is
            ' never installed.
            If String.IsNullOrEmpty(update.Md5CheckSum) OrElse
                    String.IsNullOrEmpty(md5) OrElse
                    Not update.Md5CheckSum.Equals(md5, StringComparison.InvariantCultureIgnoreCase) Then
                OnDownloadCompleted(New AsyncCompletedEventArgs(New Exception(My.Resources.Update_file_is_corrupted), False, e.UserState))
                Return
            End If

            ' Check file against trusted signing authorities
            Dim tmpPath = _updateFilePath
            ' Both checks run on a thread pool thread, and AndAlso skips the thumbprint check once
            ' Authenticode verification fails. tmpPath is a local copy captured by the lambda.
            Dim verifyResult = Await Task.Run(Function() HasValidAuthenticodeSignature(tmpPath) AndAlso IsSignedByUs(tmpPath))
            If Not verifyResult Then
                OnDownloadCompleted(New AsyncCompletedEventArgs(New Exception(My.Resources.Update_file_is_corrupted), False, e.UserState))
                Return
            End If

            OnDownloadCompleted(New AsyncCompletedEventArgs(Nothing, False, e.UserState))
            InstallUpdate(update)

        Catch ex As Exception
            OnDownloadCompleted(New AsyncCompletedEventArgs(ex, False, e.UserState))
        End Try
    End Sub

#Region "WinVerifyTrust related structures"

    ''' <summary>
    ''' Field order and types mirror the native layout read by WinVerifyTrust; the Unicode charset
    ''' marshals FilePath as a wide-character string pointer.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Private Structure WintrustFileInfo
        Public CbStruct As UInteger
        Public FilePath As String
        Public FileHandle As IntPtr
        Public KnownSubject As IntPtr
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Private Structure WintrustData
        Public CbStruct As UInteger
        Public PolicyCallbackData As IntPtr
        Public SipClientData As IntPtr
        Public UiChoice As UInteger
        Public RevocationChecks As UInteger
        Public UnionChoice As UInteger
        Public FileHandle As IntPtr
        Public StateAction As UInteger
        Public StateData As IntPtr
        Public UrlReference As String
        Public ProvFlags As UInteger
        Public UiContext As UInteger
        Public SignatureSettings As IntPtr
    End Structure

    ' P/Invoke declaration
    <DllImport("wintrust.dll", ExactSpelling:=True, SetLastError:=False, CharSet:=CharSet.Unicode)>
    Private Shared Function WinVerifyTrust(
                                        hwnd As IntPtr,
                                        <MarshalAs(UnmanagedType.LPStruct)> pgActionID As Guid,
                                        ByRef pWVTData As WintrustData
    ) As Integer
    End Function

#End Region

End Class
End Namespace
