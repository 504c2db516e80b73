' Runs an update dialog. On load, a background worker checks for an update unless one was passed
' to the constructor. The completion handler then reports the result, shows the update button or,
' in unattended mode, starts the update at once. Starting the update creates an Updater and
' subscribes to its download and install events, which drive the progress ring and status label
' through SetProgressTitle. Closing detaches those handlers. The close button first cancels a busy
' updater rather than closing. In unattended mode the form closes itself when no newer version
' exists or a step reports an error.
Imports System.ComponentModel
Imports System.ServiceProcess
Imports My.Resources
Imports AlteRix.Tools
Imports SmartyApp
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls

Namespace AlteRix
Public Class FormUpdater
    Private ReadOnly unattendedMode As Boolean
    Private currentUpdateInfo As UpdateInfo
    Private currentUpdater As Updater
    Private bgWorkerCheckForUpdates As BackgroundWorker
    Public Sub New(Optional ByVal updateInf As UpdateInfo = Nothing)
        ' This call is required by the designer.
        InitializeComponent()
        ' Read once from the process command line at construction, so the mode cannot change while
        ' the form is open.
        unattendedMode = IsUnattended()
        currentUpdateInfo = updateInf
    End Sub

    ''' <summary>
    ''' True when an argument equals /U, ignoring case. If /U is passed more than once,
    ''' SingleOrDefault throws instead of returning.
    ''' </summary>
    Public Shared Function IsUnattended() As Boolean
        Dim cArgs = Environment.GetCommandLineArgs()
        Return cArgs.SingleOrDefault(Function(parameter) parameter.Equals("/U", StringComparison.InvariantCultureIgnoreCase)) IsNot Nothing
    End Function

    Private Sub FormUpdater_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SmartyFormStyles.SetButtonColorTable(buttonUpdate)
        buttonUpdate.Visible = False
        buttonUpdate.Text = My.Resources.Update
        buttonClose.Text = Cancel
        circularProgress.IsRunning = True
        circularProgress.Show()

        ' The check runs off the UI thread so the spinning ring can animate meanwhile. Because the
        ' worker is started from the UI thread, RunWorkerCompleted is raised back on it.
        bgWorkerCheckForUpdates = New BackgroundWorker()
        AddHandler bgWorkerCheckForUpdates.DoWork, AddressOf CheckForUpdateDoWork
        AddHandler bgWorkerCheckForUpdates.RunWorkerCompleted, AddressOf CheckForUpdateWorkerCompleted
        bgWorkerCheckForUpdates.RunWorkerAsync()
        BackColor = Color.FromArgb(249, 249, 251)
    End Sub

    Private Sub CheckForUpdateDoWork(sender As Object, e As DoWorkEventArgs)
        Try
            ' A caller-supplied UpdateInfo skips the check entirely, so the worker does nothing.
            If currentUpdateInfo Is Nothing Then
                currentUpdateInfo = Updater.CheckForUpdate()
            End If
        Catch ex As Exception
            If TypeOf ex Is Threading.ThreadAbortException Then Return
            SafeClose()
        End Try
    End Sub

    Private Sub CheckForUpdateWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        Try
            buttonClose.Enabled = True
            circularProgress.IsRunning = False
            circularProgress.Hide()
            circularProgress.Value = 100
            ' Nothing means the check failed and is shown in crimson. A result that is not newer
            ' means the program is up to date and is shown in gold. Either way an unattended run
            ' ends here.
            If currentUpdateInfo Is Nothing OrElse currentUpdateInfo.IsNewer = False Then
                SetProgressTitle(If(currentUpdateInfo Is Nothing, Unable_to_check_for_update, No_updates_available_Please_ch), If(currentUpdateInfo Is Nothing, Color.Crimson, Color.Gold))
                CloseIfUnattended()
                Return
            End If

            ' Unattended runs never show the button or the version link; they go straight to
            ' download.
            If unattendedMode Then
                StartUpdate()
                Return
            End If

            buttonUpdate.Visible = True
            SetProgressTitle(New_version_is_available)

            linkVersion.Text = currentUpdateInfo.Version.ToString()
            linkVersion.Show()
            ' The release date is optional. Only when it is present is it checked for a new
            ' license requirement, which triggers a warning toast naming the version.
            If currentUpdateInfo.ReleaseDate.HasValue Then
                If SmartyIo.IsNewLicenseRequired(currentUpdateInfo.ReleaseDate.Value) Then _
                    Notifications.ToastHelper.ShowWarningToast(Me, String.Format(Note_For_the_update_to_version, currentUpdateInfo.Version), eToastPosition.TopCenter, eToastGlowColor.None, 0)
            End If
        Catch ex As Exception
            If TypeOf ex Is Threading.ThreadAbortException Then Return
            SafeClose()
        End Try
    End Sub

    Private Sub SafeClose()
        AppCore.ShellHelper.CloseForm(Me, False)
    End Sub

    Private Sub CloseIfUnattended()
        If unattendedMode Then
            AppCore.ShellHelper.CloseForm(Me, False)
        End If
    End Sub

    Private Sub buttonUpdate_Click(sender As Object, e As EventArgs) Handles buttonUpdate.Click
        StartUpdate()
    End Sub

    Private Sub StartUpdate()
        linkVersion.Hide()
        buttonUpdate.Visible = False
        circularProgress.IsRunning = True
        circularProgress.Show()
        currentUpdater = New Updater(currentUpdateInfo)

        ' Handlers are attached before UpdateAsync is called so that no event raised by the run is
        ' missed.
        AddHandler currentUpdater.DownloadProgressChanged, AddressOf updater_DownloadProgressChanged
        AddHandler currentUpdater.DownloadCompleted, AddressOf updater_UpdateDownloadCompleted
        AddHandler currentUpdater.Installing, AddressOf updater_Installing
        AddHandler currentUpdater.Installed, AddressOf updater_Installed

        currentUpdater.UpdateAsync()
        SetProgressTitle(Downloading_update)
    End Sub

    Private Sub updater_Installed(sender As Object, e As AsyncCompletedEventArgs)
        buttonClose.Enabled = True

        If e.Error IsNot Nothing Then
            SetProgressTitle(Error_installing_update & vbCrLf & e.Error.Message, Color.Crimson)
            CloseIfUnattended()
            Return
        End If

        SetProgressTitle(Update_installed_successfully)
    End Sub

    Private Sub updater_Installing(sender As Object, e As EventArgs)
        SetProgressTitle(Installing_update)
        ' When the setup is not to be awaited, the whole application exits as soon as installation
        ' begins.
        If currentUpdateInfo.WaitForUpdateSetup = False Then
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' Callable from any thread. Off the UI thread it reposts itself with BeginInvoke and returns
    ''' at once. A Nothing colour falls back to green (70, 136, 71), used for neutral and success
    ''' messages.
    ''' </summary>
    Private Sub SetProgressTitle(ByVal textToDisplay As String, Optional ByVal progressColor? As Color = Nothing)
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(Sub() SetProgressTitle(textToDisplay, progressColor)))
            Return
        End If

        labelUpdateInfo.Text = textToDisplay
        Dim f = If(progressColor, Color.FromArgb(70, 136, 71))
        labelUpdateInfo.ForeColor = f
        circularProgress.ProgressColor = f
    End Sub

    ''' <summary>
    ''' The first progress report stops the ring's indeterminate spinning so it shows the real
    ''' percentage; a report of 40 fills 40 percent.
    ''' </summary>
    Private Sub updater_DownloadProgressChanged(sender As Object, e As ProgressChangedEventArgs)
        If circularProgress.IsRunning Then
            circularProgress.IsRunning = False
        End If

        circularProgress.Value = e.ProgressPercentage
    End Sub

    ''' <summary>
    ''' The ring is set to 100 and hidden whether or not the download succeeded. Only the message
    ''' and its colour differ.
    ''' </summary>
    Private Sub updater_UpdateDownloadCompleted(sender As Object, e As AsyncCompletedEventArgs)
        If circularProgress.IsRunning Then
            circularProgress.IsRunning = False
        End If

        circularProgress.Value = 100
        circularProgress.Hide()

        buttonClose.Enabled = True

        If e.Error IsNot Nothing Then
            SetProgressTitle(Download_failed & vbCrLf & e.Error.Message, Color.Crimson)
            CloseIfUnattended()
            Return
        End If

        SetProgressTitle(Update_downloaded_successfully)
    End Sub

    ''' <summary>
    ''' Detaching keeps a still-running updater from calling back into a form that is closing.
    ''' </summary>
    Private Sub FormUpdater_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If currentUpdater IsNot Nothing Then
            RemoveHandler currentUpdater.DownloadProgressChanged, AddressOf updater_DownloadProgressChanged
            RemoveHandler currentUpdater.DownloadCompleted, AddressOf updater_UpdateDownloadCompleted
            RemoveHandler currentUpdater.Installing, AddressOf updater_Installing
            RemoveHandler currentUpdater.Installed, AddressOf updater_Installed
        End If
    End Sub

    Private Sub buttonClose_Click(sender As Object, e As EventArgs) Handles buttonClose.Click
        ' Disabled at once to block repeated clicks. A busy updater is only asked to cancel and
        ' the form stays open; the download or install handler later re-enables the button so a
        ' second click can close.
        buttonClose.Enabled = False
        If currentUpdater IsNot Nothing AndAlso currentUpdater.IsBusy Then
            currentUpdater.CancelAsync()
            Return
        End If

        SafeClose()
    End Sub

    Private Sub linkVersion_Click(sender As Object, e As EventArgs) Handles linkVersion.Click
        ' Opens a fixed download page rather than anything taken from UpdateInfo.
        SmartyNet.ExecuteLink("https://www.uninstaller-site.example/download_uninstaller.html")
    End Sub
End Class
End Namespace
