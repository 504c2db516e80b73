Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Security.Cryptography
Imports AppCore
Imports Diagnostic

Namespace Updater
Public Class UpdaterManager

#Region " Static Fields "

    ''' <summary>
    ''' Url of the file that describes the latest version.
    ''' </summary>
    Private Shared ReadOnly VersionUrl As String = "https://updates.example/downloads/version.dat"

    ''' <summary>
    ''' Url to download the What's new page.
    ''' </summary>
    Public Shared WhatsNewBaseUrl As String = "http://updates.example/downloads/whatsnew_"

    ''' <summary>
    ''' Format of the What's new page url, the language code goes in place of {0}.
    ''' </summary>
    Private Shared ReadOnly WhatsNewUrlFormat As String = WhatsNewBaseUrl & "{0}.html"

#End Region

#Region " Fields "

    Private ReadOnly TargetFileName As String
    Private ReadOnly TemporaryFileName As String

    Public Event ProgressChanged As EventHandler(Of ProgressChangedEventArgs)
    Public Event InstallationCompleted As EventHandler(Of AsyncCompletedEventArgs)
    Public Event UpdateStarted As EventHandler(Of EventArgs)
    Public Event DownloadCompleted As EventHandler(Of AsyncCompletedEventArgs)
    Private ReadOnly ChangesArgs As Changes

    ''' <summary>
    ''' The process of the running update.
    ''' </summary>
    Private ProcessR As Process

    ''' <summary>
    ''' The client that downloads the update.
    ''' </summary>
    Private UpdateClient As WebClient

    ''' <summary>
    ''' Whether the updater is working.
    ''' </summary>
    Private _isWorking As Boolean

    ''' <summary>
    ''' Gets or sets the reason for last update error.
    ''' </summary>
    ''' <value>The reason for last update error.</value>
    Public Shared Property LastUpdateError As String = String.Empty

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Creates a new instance of the updater class.
    ''' </summary>
    ''' <param name="changes">The available update.</param>
    Public Sub New(ByVal changes As Changes)
        ChangesArgs = changes
        Me.TargetFileName = IO.Path.Combine(IOPath.GlobalSettings, "update.exe")
        Me.TemporaryFileName = IO.Path.Combine(IOPath.GlobalSettings, "update.tmp")
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets a value indicating whether the updater is working.
    ''' </summary>
    ''' <value>
    ''' true if the updater is working; otherwise, false.
    ''' </value>
    Public Property IsWorking() As Boolean
        Get
            Return _isWorking
        End Get
        Set(ByVal value As Boolean)
            _isWorking = value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Gets the new version from web.
    ''' </summary>
    ''' <returns>The <see cref="Changes" />, otherwise nothing.</returns>
    Public Shared Function GetNewVersion() As Changes
        Try
            Dim request = DirectCast(HttpWebRequest.Create(VersionUrl), HttpWebRequest)

            request.Method = "GET"
            request.Timeout = 5000

            Dim updates As String

            Using response = request.GetResponse
                Using reader = New StreamReader(response.GetResponseStream)
                    updates = reader.ReadToEnd
                End Using
            End Using

            If String.IsNullOrEmpty(updates) Then
                Return Nothing
            End If

            Dim whatsNewUrl = String.Format(WhatsNewUrlFormat, LanguageInfo.Culture.ThreeLetterISOLanguageName)

            If Not PageExists(whatsNewUrl) Then
                ' Open url in english Whats New page.
                whatsNewUrl = String.Format(WhatsNewUrlFormat, "eng")
            End If

            If Not PageExists(whatsNewUrl) Then
                ' The english page is not found either, leave the url empty.
                whatsNewUrl = String.Empty
            End If

            Return New Changes(updates, whatsNewUrl, GlobalInfo.Version, GlobalInfo.Edition)
        Catch ex As WebException
            LastUpdateError = ex.Message
        Catch ex As Exception
            ExceptionHandler.Handle(ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Keeps the parts of the whats new page that are newer than version 4.3.3 and removes the comment markers.
    ''' </summary>
    ''' <param name="whatsNew">The whats new page.</param>
    ''' <returns>The cleared whats new page.</returns>
    Private Shared Function ClearWhatsNew(ByVal whatsNew As String) As String
        If String.IsNullOrEmpty(whatsNew) Then
            Return whatsNew
        End If
        Dim clr As New Version("4.3.3")
        Dim nVer As Version
        Dim sb As New StringBuilder
        Dim lines() As String = whatsNew.Split(New String() {"<!--"}, StringSplitOptions.RemoveEmptyEntries)
        For Each line As String In lines
            If line.StartsWith("ver", StringComparison.InvariantCultureIgnoreCase) Then
                Dim verStr As String = line.Substring(0, line.IndexOf("-->", StringComparison.Ordinal)).Replace("ver", String.Empty)
                nVer = New Version(verStr)
                If clr < nVer Then
                    sb.Append(line.Substring(line.IndexOf("-->", StringComparison.Ordinal) + 3))
                End If
            ElseIf line.Contains("-->") Then
                sb.Append(line.Substring(line.IndexOf("-->", StringComparison.Ordinal) + 3))
            ElseIf Not String.IsNullOrEmpty(line) Then
                sb.Append(line)
            End If
        Next

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Check if provided web-page exists.
    ''' </summary>
    ''' <param name="url">Url of requested web-page.</param>
    ''' <returns>True if web-page exists.</returns>
    Public Shared Function PageExists(ByVal url As String) As Boolean
        Dim StatusCode As HttpStatusCode = Nothing
        Try
            Dim request = DirectCast(HttpWebRequest.Create(url), HttpWebRequest)
            ' 2 sec timeout
            request.Timeout = 2000
            ' Not interested in downloading content of page required by GET request - therefore, using HEAD request.
            request.Method = "HEAD"
            Using response = DirectCast(request.GetResponse, HttpWebResponse)
                ' Page exists if status code - "OK" 
                StatusCode = response.StatusCode
            End Using
        Catch ex As Exception
        End Try
        Return StatusCode = HttpStatusCode.OK
    End Function

    ''' <summary>
    ''' Starts to update process.
    ''' </summary>
    Public Sub StartUpdate()
        If IsWorking Then
            Throw New InvalidOperationException("Updater is busy")
        End If
        IsWorking = True

        If UpdateClient IsNot Nothing Then
            RemoveHandler Me.UpdateClient.DownloadProgressChanged, AddressOf Me.UpdateClient_DownloadProgressChanged
            RemoveHandler Me.UpdateClient.DownloadFileCompleted, AddressOf Me.UpdateClient_DownloadFileCompleted
            UpdateClient.Dispose()
        End If

        If ProcessR IsNot Nothing Then
            ProcessR.Dispose()
            ProcessR = Nothing
        End If

        UpdateClient = New WebClient

        AddHandler Me.UpdateClient.DownloadProgressChanged, AddressOf Me.UpdateClient_DownloadProgressChanged
        AddHandler Me.UpdateClient.DownloadFileCompleted, AddressOf Me.UpdateClient_DownloadFileCompleted

        'Make sure update.exe and update.tmp are deleted beforce starting a new update.
        If File.Exists(Me.TargetFileName) Then
            File.Delete(Me.TargetFileName)
        End If

        If File.Exists(Me.TemporaryFileName) Then
            File.Delete(Me.TemporaryFileName)
        End If

        UpdateClient.DownloadFileAsync(New Uri(Me.ChangesArgs.DownloadUrl), Me.TemporaryFileName, Me.ChangesArgs)
    End Sub

    ''' <summary>
    ''' Cancels the download or stops the running update.
    ''' </summary>
    Public Sub CancelUpdate()
        Dim uninstallerProcess = Me.ProcessR

        If Me.UpdateClient IsNot Nothing AndAlso Me.UpdateClient.IsBusy Then
            Me.UpdateClient.CancelAsync()
            Return
        ElseIf uninstallerProcess IsNot Nothing AndAlso Not uninstallerProcess.HasExited Then
            uninstallerProcess.Kill()
            Me.OnDownloadCompleted(New AsyncCompletedEventArgs(New Exception(My.Resources.Resources.Update_install_cancelled), True, Me.ChangesArgs))
        End If
        Me.IsWorking = False
    End Sub

#End Region

#Region " Private methods "

    ''' <summary>
    ''' Handles the DownloadFileCompleted event of the updateclient control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.ComponentModel.AsyncCompletedEventArgs" /> instance containing the event data.</param>
    Private Sub UpdateClient_DownloadFileCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs)
        Try
            If e.Cancelled Then
                Me.OnDownloadCompleted(New AsyncCompletedEventArgs(New Exception(My.Resources.Resources.Update_install_cancelled), True, Me.ChangesArgs))
                Return
            End If

            If e.Error IsNot Nothing Then
                Me.OnDownloadCompleted(New AsyncCompletedEventArgs(e.Error, False, e.UserState))
                Return
            End If

            File.Move(Me.TemporaryFileName, Me.TargetFileName)

            If Not File.Exists(Me.TargetFileName) Then
                Me.OnDownloadCompleted(New AsyncCompletedEventArgs(New FileNotFoundException(My.Resources.Resources.Update_file_was_not_found), False, e.UserState))
                Return
            End If

            Dim uninstallerHash = GetFileHash(Me.TargetFileName)
            Dim changes = DirectCast(e.UserState, Changes)

            If Not String.IsNullOrEmpty(uninstallerHash) AndAlso Not changes.Hash.Equals(uninstallerHash, StringComparison.InvariantCultureIgnoreCase) Then
                Me.OnDownloadCompleted(New AsyncCompletedEventArgs(New Exception(My.Resources.Resources.Update_file_is_corrupted), False, e.UserState))
                Return
            End If

            Me.OnDownloadCompleted(New AsyncCompletedEventArgs(Nothing, False, e.UserState))

            Me.StartUpdater(changes)
        Catch ex As Exception
            Me.OnDownloadCompleted(New AsyncCompletedEventArgs(ex, False, e.UserState))
        End Try
    End Sub

    ''' <summary>
    ''' Runs the downloaded update.
    ''' </summary>
    ''' <param name="args">The state passed on to the completion event.</param>
    Private Sub StartUpdater(ByVal args As Object)
        Try
            Dim uninstallerProcess = New Process
            Me.ProcessR = uninstallerProcess
            With uninstallerProcess.StartInfo
                .FileName = Me.TargetFileName
                .Arguments = If(Not Me.ChangesArgs.IsSilent, "/SILENT", "/VERYSILENT")
            End With
            uninstallerProcess.Start()
            Me.OnUpdateStarted()
            If Not Me.ChangesArgs.IsSilent Then
                Return
            End If
            uninstallerProcess.WaitForExit(600000)

            If uninstallerProcess.ExitCode <> 0 Then
                Me.OnInstallationCompleted(New AsyncCompletedEventArgs(New ApplicationException(String.Format("Update error. Code {0}", uninstallerProcess.ExitCode)), False, args))
                Return
            End If

            Me.OnInstallationCompleted(New AsyncCompletedEventArgs(Nothing, False, args))
        Catch ex As Exception
            Me.OnInstallationCompleted(New AsyncCompletedEventArgs(ex, False, args))
        End Try
    End Sub

    ''' <summary>
    ''' Handles the ProgressChanged event of the <see cref="UpdateClient" /> control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.Net.DownloadProgressChangedEventArgs" /> instance containing the event data.</param>
    Private Sub UpdateClient_DownloadProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs)
        Me.OnProgressChanged(New ProgressChangedEventArgs(e.ProgressPercentage, Nothing))
    End Sub

    ''' <summary>
    ''' Raises the <see cref="ProgressChanged" /> event.
    ''' </summary>
    ''' <param name="e">The <see cref="System.ComponentModel.ProgressChangedEventArgs" /> instance containing the event data.</param>
    Protected Overridable Sub OnProgressChanged(ByVal e As ProgressChangedEventArgs)
        RaiseEvent ProgressChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Raises the <see cref="DownloadCompleted" /> event.
    ''' </summary>
    ''' <param name="e">The <see cref="AsyncCompletedEventArgs" /> instance containing the event data.</param>
    Protected Overridable Sub OnDownloadCompleted(ByVal e As AsyncCompletedEventArgs)
        If e.Error IsNot Nothing Then
            Me.IsWorking = False
        End If
        RaiseEvent DownloadCompleted(Me, e)
    End Sub

    ''' <summary>
    ''' Raises the <see cref="UpdateStarted" /> event.
    ''' </summary>
    Protected Overridable Sub OnUpdateStarted()
        RaiseEvent UpdateStarted(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Raises the <see cref="InstallationCompleted" /> event.
    ''' </summary>
    ''' <param name="e">The <see cref="AsyncCompletedEventArgs" /> instance containing the event data.</param>
    Protected Overridable Sub OnInstallationCompleted(ByVal e As AsyncCompletedEventArgs)
        Me.IsWorking = False
        RaiseEvent InstallationCompleted(Me, e)
    End Sub

    ''' <summary>
    ''' Computes the MD5 checksum of a file.
    ''' </summary>
    ''' <param name="fileName">The file to hash.</param>
    ''' <returns>The checksum as hexadecimal text.</returns>
    Public Shared Function GetFileHash(ByVal fileName As String) As String
        Using hasher = System.Security.Cryptography.MD5.Create
            Using stream = File.OpenRead(fileName)
                Dim hash = hasher.ComputeHash(stream)
                Return BitConverter.ToString(hash).Replace("-", "")
            End Using
        End Using
    End Function

#End Region

End Class

End Namespace
