' Checks for an application update on a background worker, shows the result with release notes,
' and drives the download and install through an update manager, reporting each stage as a colored
' status. Load starts the worker. The worker fills latestUpdate unless the constructor already
' supplied one, and its completion handler chooses between reporting, starting at once or offering
' the Update button. StartUpdate creates the manager and subscribes to its events, and FormClosing
' detaches them. With "/U" on the command line, the update starts without asking, and the form
' closes itself when the check or update fails or no newer version exists.
Imports SmartyApp
Imports System.Threading

Namespace Ui
Partial Public Class FormUpdater
    Private latestUpdate As UpdateInfo
    Private updater As Updates.UpdateManager
    ''' <summary>
    ''' Read once at construction, so the mode cannot change while the form is open.
    ''' </summary>
    Private ReadOnly autoUpdate As Boolean
    Private worker As ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Passing an update skips the network check, because the worker only queries when latestUpdate
    ''' is Nothing.
    ''' </summary>
    Sub New(Optional update As UpdateInfo = Nothing)
        InitializeComponent()
        autoUpdate = IsAutoUpdate()
        latestUpdate = update
    End Sub

    Public Shared Function IsAutoUpdate() As Boolean
        ' Matches a whole argument ignoring case, so "/u" counts but "/U1" does not; if the switch
        ' appears twice, SingleOrDefault throws instead of returning True.
        Return Environment.GetCommandLineArgs().SingleOrDefault(Function(parameter) parameter.Equals("/U", StringComparison.InvariantCultureIgnoreCase)) IsNot Nothing
    End Function

    Private Sub FormUpdater_Load(sender As Object, e As EventArgs) Handles Me.Load
        UiStyle.ApplyButtonStyle(buttonUpdate)
        UiStyle.ApplyButtonStyle(buttonClose)
        ' Hidden until the check confirms a newer version.
        buttonUpdate.Visible = False
        buttonUpdate.Text = My.Resources.Update
        buttonClose.Text = My.Resources.Cancel
        ' Spinner stays indeterminate while the check runs.
        circularProgress.IsRunning = True
        worker = New ComponentModel.BackgroundWorker()
        AddHandler worker.DoWork, AddressOf Worker_DoWork
        AddHandler worker.RunWorkerCompleted, AddressOf Worker_RunWorkerCompleted
        worker.RunWorkerAsync()
        BackColor = Color.FromArgb(249, 249, 251)
    End Sub

    Private Sub Worker_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs)
        Try
            ' Exceptions from the check are caught here; ThreadAbortException is ignored and any
            ' other closes the form.
            If latestUpdate Is Nothing Then latestUpdate = Updates.UpdateManager.CheckForUpdate()
        Catch ex As Exception
            If TypeOf ex Is System.Threading.ThreadAbortException Then Return
            CloseForm()
        End Try
    End Sub

    Private Sub Worker_RunWorkerCompleted(sender As Object, e As ComponentModel.RunWorkerCompletedEventArgs)
        Try
            buttonClose.Enabled = True
            circularProgress.IsRunning = False
            circularProgress.Value = 100
            ' Nothing means the check failed and shows crimson; an update that is not newer shows
            ' gold, which ShowStatus pairs with black text.
            If latestUpdate Is Nothing OrElse Not latestUpdate.IsNewerVersion() Then
                ShowStatus(If(latestUpdate Is Nothing, My.Resources.Unable_to_check_for_update, My.Resources.No_updates_available_Please_ch), If(latestUpdate Is Nothing, Color.Crimson, Color.Gold))
                CloseIfAutoUpdate()
                Return
            End If
            ' In auto mode the Update button is never shown.
            If autoUpdate Then
                StartUpdate()
                Return
            End If
            buttonUpdate.Visible = True
            ShowStatus(String.Format(My.Resources.New_version_is_available + " {0}", latestUpdate.Version))
            ' Inline HTML notes take priority, and the URL is only used when no HTML is given.
            If Not String.IsNullOrEmpty(latestUpdate.GetReleaseNotesHtml()) Then
                WebBrowser.Visible = True
                WebBrowser.DocumentText = latestUpdate.GetReleaseNotesHtml()
            ElseIf Not String.IsNullOrEmpty(latestUpdate.GetReleaseNotesUrl()) Then
                WebBrowser.Visible = True
                ' The random GUID makes each request URL distinct, so the browser fetches the
                ' notes again instead of reusing a cached page.
                WebBrowser.Navigate(New Uri(latestUpdate.GetReleaseNotesUrl() + "?refreshToken=" + Guid.NewGuid.ToString))
            End If
            ' The toast appears only when a license date is present and IsNewLicenseRequired
            ' returns True for it.
            If latestUpdate.GetLicenseDate().HasValue Then
                If SmartyApp.SmartyIo.IsNewLicenseRequired(latestUpdate.GetLicenseDate().Value) Then
                    ToastHelper.ShowToast(Me, String.Format(My.Resources.Note_For_the_update_to_version, latestUpdate.Version), DevComponents.DotNetBar.eToastPosition.TopCenter, DevComponents.DotNetBar.eToastGlowColor.None, 0)
                End If
            End If
        Catch ex As Exception
            If TypeOf ex Is System.Threading.ThreadAbortException Then Return
            CloseForm()
        End Try
    End Sub

    Private Sub CloseForm()
        FormHelper.CloseForm(Me, False)
    End Sub

    Private Sub CloseIfAutoUpdate()
        If autoUpdate Then FormHelper.CloseForm(Me, False)
    End Sub

    Private Sub buttonUpdate_Click(sender As Object, e As EventArgs) Handles buttonUpdate.Click
        StartUpdate()
    End Sub

    Private Sub StartUpdate()
        buttonUpdate.Visible = False
        circularProgress.IsRunning = True
        ' Each start builds a new manager, and FormClosing detaches these four handlers from it.
        updater = New Updates.UpdateManager(latestUpdate)
        AddHandler updater.ProgressChanged, AddressOf Updater_ProgressChanged
        AddHandler updater.DownloadCompleted, AddressOf Updater_DownloadCompleted
        AddHandler updater.InstallStarted, AddressOf Updater_InstallStarted
        AddHandler updater.InstallCompleted, AddressOf Updater_InstallCompleted
        updater.StartAsync()
        ShowStatus(My.Resources.Downloading_update)
    End Sub

    Private Sub Updater_InstallCompleted(sender As Object, e As ComponentModel.AsyncCompletedEventArgs)
        buttonClose.Enabled = True
        ' Only failures close the form in auto mode; on success it stays open with the green
        ' message.
        If e.Error IsNot Nothing Then
            ShowStatus(My.Resources.Error_installing_update + vbNewLine + e.Error.Message, Color.Crimson)
            CloseIfAutoUpdate()
        Else
            ShowStatus(My.Resources.Update_installed_successfully)
        End If
    End Sub

    Private Sub Updater_InstallStarted(sender As Object, e As EventArgs)
        ShowStatus(My.Resources.Installing_update)
        ' Unless the update asks to keep the app running, the whole application exits as soon as
        ' installation begins.
        If Not latestUpdate.KeepAppRunning() Then Application.Exit()
    End Sub

    Private Sub ShowStatus(message As String, Optional statusColor As Color? = Nothing)
        ' Updater events can arrive off the UI thread; BeginInvoke re-posts the same call to the
        ' UI thread and returns without waiting.
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(Sub()
                                              ShowStatus(message, statusColor)
                                          End Sub))
            Return
        End If
        labelUpdateInfo.Text = message
        ' With no color given, the background is green and the text white; for example, Gold gives
        ' black text and Crimson gives white.
        Dim backgroundColor = If(statusColor.HasValue, statusColor.Value, Color.MediumSeaGreen)
        Dim textColor = If(backgroundColor = Color.Gold, Color.Black, Color.White)
        circularProgress.BackColor = backgroundColor
        labelUpdateInfo.BackColor = backgroundColor
        labelUpdateInfo.ForeColor = textColor
        circularProgress.ProgressColor = textColor
    End Sub

    Private Sub Updater_ProgressChanged(sender As Object, e As ComponentModel.ProgressChangedEventArgs)
        ' The first progress report switches the spinner from indeterminate to a percentage.
        If circularProgress.IsRunning Then circularProgress.IsRunning = False
        circularProgress.Value = e.ProgressPercentage
    End Sub

    Private Sub Updater_DownloadCompleted(sender As Object, e As ComponentModel.AsyncCompletedEventArgs)
        If circularProgress.IsRunning Then circularProgress.IsRunning = False
        ' Set to 100 even when the download failed, so the ring looks finished either way.
        circularProgress.Value = 100
        buttonClose.Enabled = True
        If e.Error IsNot Nothing Then
            ShowStatus(My.Resources.Download_failed + vbNewLine + e.Error.Message, Color.Crimson)
            CloseIfAutoUpdate()
            Return
        End If
        ShowStatus(My.Resources.Update_downloaded_successfully)
    End Sub

    Private Sub FormUpdater_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Nothing to detach if no update was ever started.
        If updater Is Nothing Then Return
        RemoveHandler updater.ProgressChanged, AddressOf Updater_ProgressChanged
        RemoveHandler updater.DownloadCompleted, AddressOf Updater_DownloadCompleted
        RemoveHandler updater.InstallStarted, AddressOf Updater_InstallStarted
        RemoveHandler updater.InstallCompleted, AddressOf Updater_InstallCompleted
    End Sub

    Private Sub buttonClose_Click(sender As Object, e As EventArgs) Handles buttonClose.Click
        buttonClose.Enabled = False
        ' While the manager is busy, a click only requests cancellation and the form stays open; a
        ' completion handler enables the button again, so a later click closes the form.
        If updater IsNot Nothing AndAlso updater.IsBusy() Then
            updater.CancelAsync()
            Return
        End If
        CloseForm()
    End Sub

    Private Sub WebBrowser_Navigated(sender As Object, e As WebBrowserNavigatedEventArgs) Handles WebBrowser.Navigated

    End Sub

    Private Sub WebBrowser_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser.DocumentCompleted

    End Sub
End Class
End Namespace
