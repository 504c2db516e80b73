' Checks for an application update on a background worker, then offers it to the user, starts it
' at once in unattended mode, or reports that none is available. The check result lives in
' singletonCollection; a result passed to the constructor skips the background check. Once an
' update starts, a ContainerWrapperProperty built from that result downloads and installs it and
' reports back through four handlers. These are registered in StartUpdate and handed to the
' updater's paired methods again when the form closes. Status text and colour all go through
' SetProgressTitle, which moves the call onto the UI thread, so handlers can call it from any
' thread.
Imports System.ComponentModel
Imports System.Threading
Imports DevComponents.DotNetBar
Imports PrivavioApp
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Properties
Imports AlteRix.Serialization
Imports AlteRix.Strategies

Namespace AlteRix.Descriptors
Public Class PrototypeCollectionDescriptor
    ''' <summary>
    ''' Update information; Nothing means the check has not run or produced nothing, which the
    ''' completion handler reports as a failed check.
    ''' </summary>
    Private singletonCollection As ParamSerializer

#Region "Initialization"

    Private _MethodCollection As ContainerWrapperProperty
    ''' <summary>
    ''' Fixed at construction; when True, a found update starts without a click and every failure
    ''' path closes the form.
    ''' </summary>
    Private ReadOnly _RecordCollection As Boolean

    ''' <summary>
    ''' Supplying updateInf makes CheckForUpdateDoWork skip its own check and use this result.
    ''' </summary>
    Public Sub New(Optional updateInf As ParamSerializer = Nothing)
        RequestSingletonConsumer.SetPublisher()
        InitializeComponent()
        _RecordCollection = IsUnattended()
        singletonCollection = updateInf
    End Sub

    Public Shared Function IsUnattended() As Boolean
        ' True only when a command-line argument equals "/U", ignoring case.
        Return Environment.GetCommandLineArgs().SingleOrDefault(Function(parameter) parameter.Equals("/U", StringComparison.InvariantCultureIgnoreCase)) IsNot Nothing
    End Function


#End Region

#Region "Check for Update"

    Private listenerCollection As BackgroundWorker

    ''' <summary>
    ''' The update button stays hidden until the check finds a newer version, and the spinner runs
    ''' without a percentage until download progress arrives.
    ''' </summary>
    Private Sub FormUpdater_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        WrapperWrapperDeSerializer.SetButtonColorTable(buttonUpdate)
        buttonUpdate.Visible = False
        buttonUpdate.Text = My.Resources.Update
        buttonClose.Text = My.Resources.Cancel
        circularProgress.IsRunning = True
        circularProgress.Show()
        listenerCollection = New BackgroundWorker()
        AddHandler listenerCollection.DoWork, AddressOf CheckForUpdateDoWork
        AddHandler listenerCollection.RunWorkerCompleted, AddressOf CheckForUpdateWorkerCompleted
        listenerCollection.RunWorkerAsync()
        BackColor = Color.FromArgb(249, 249, 251)
    End Sub

    ''' <summary>
    ''' Runs on the worker thread; any exception except a thread abort closes the form.
    ''' </summary>
    Private Sub CheckForUpdateDoWork(sender As Object, e As DoWorkEventArgs)
        Try
            If singletonCollection Is Nothing Then
                singletonCollection = ContainerWrapperProperty.CheckForUpdate()
            End If
        Catch ex As Exception
            If TypeOf ex Is ThreadAbortException Then
                Return
            End If
            SafeClose()
        End Try
    End Sub

    Private Sub CheckForUpdateWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        Try
            buttonClose.Enabled = True
            circularProgress.IsRunning = False
            circularProgress.Hide()
            circularProgress.Value = 100
            ' Nothing shows the unable-to-check message in crimson; a result whose StopRecord
            ' returns False shows the no-updates message in gold. Either way the form closes only
            ' in unattended mode.
            If singletonCollection Is Nothing OrElse Not singletonCollection.StopRecord() Then
                SetProgressTitle(If(singletonCollection Is Nothing,
                                    My.Resources.Unable_to_check_for_update,
                                    My.Resources.No_updates_available_Please_ch), If(singletonCollection Is Nothing, Color.Crimson, Color.Gold))
                CloseIfUnattended()
                Return
            End If
            ' Unattended runs go straight to the download without showing the button or version.
            If _RecordCollection Then
                StartUpdate()
                Return
            End If
            buttonUpdate.Visible = True
            SetProgressTitle(My.Resources.New_version_is_available)
            linkVersion.Text = singletonCollection.Version.ToString
            linkVersion.Show()
            ' The license note is shown only when QueryRecord has a value and that value requires
            ' a new license.
            If singletonCollection.QueryRecord().HasValue Then
                If PrivavioApp.PrivavioIo.IsNewLicenseRequired(singletonCollection.QueryRecord().Value) Then
                    PoolCollectionDescriptor.ShowWarningToast(Me, String.Format(My.Resources.Note_For_the_update_to_version, singletonCollection.Version), eToastPosition.TopCenter, eToastGlowColor.None, 0)
                End If
            End If
        Catch ex As Exception
            If TypeOf ex Is ThreadAbortException Then
                Return
            End If
            SafeClose()
        End Try
    End Sub

    Private Sub SafeClose()
        MethodSerializer.CloseForm(Me, False)
    End Sub

    Private Sub CloseIfUnattended()
        If Not _RecordCollection Then
            Return
        End If
        MethodSerializer.CloseForm(Me, False)
    End Sub

#End Region

#Region "Download Update"

    Private Sub buttonUpdate_Click(sender As Object, e As EventArgs) Handles buttonUpdate.Click
        StartUpdate()
    End Sub

    ''' <summary>
    ''' Handlers are attached before UpdateAsync, so no early progress or completion event is
    ''' missed.
    ''' </summary>
    Private Sub StartUpdate()
        linkVersion.Hide()
        buttonUpdate.Visible = False
        circularProgress.IsRunning = True
        circularProgress.Show()
        _MethodCollection = New ContainerWrapperProperty(singletonCollection)
        _MethodCollection.ForgotListener(AddressOf updater_DownloadProgressChanged)
        _MethodCollection.RunListener(AddressOf updater_UpdateDownloadCompleted)
        _MethodCollection.ConnectListener(AddressOf updater_Installing)
        _MethodCollection.FlushListener(AddressOf updater_Installed)
        _MethodCollection.UpdateAsync()
        SetProgressTitle(My.Resources.Downloading_update)
    End Sub

    Private Sub updater_Installed(sender As Object, e As AsyncCompletedEventArgs)
        buttonClose.Enabled = True
        If e.Error IsNot Nothing Then
            SetProgressTitle(My.Resources.Error_installing_update & vbCrLf & e.Error.Message, Color.Crimson)
            CloseIfUnattended()
            Return
        End If
        SetProgressTitle(My.Resources.Update_installed_successfully)
    End Sub

    Private Sub updater_Installing(sender As Object, e As EventArgs)
        SetProgressTitle(My.Resources.Installing_update)
        ' When CalcListener returns False the whole application exits while installing; otherwise
        ' it keeps running to receive updater_Installed.
        If Me.singletonCollection.CalcListener() Then
            Return
        End If
        Application.Exit()
    End Sub

    Private Sub SetProgressTitle(textToDisplay As String, Optional progressColor As Color? = Nothing)
        ' BeginInvoke queues the same call on the UI thread and returns at once, so a worker
        ' caller does not wait for the label to change.
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(Sub() SetProgressTitle(textToDisplay, progressColor)))
            Return
        End If
        labelUpdateInfo.Text = textToDisplay
        ' With no colour given the text is green; errors pass crimson and the no-update case
        ' passes gold.
        Dim displayColor = If(progressColor.HasValue, progressColor.Value, Color.FromArgb(70, 136, 71))
        labelUpdateInfo.ForeColor = displayColor
        circularProgress.ProgressColor = displayColor
    End Sub

    Private Sub updater_DownloadProgressChanged(sender As Object, e As ProgressChangedEventArgs)
        ' The first progress event switches the spinner to a determinate value, e.g. a 40 percent
        ' event shows 40.
        If circularProgress.IsRunning Then
            circularProgress.IsRunning = False
        End If
        circularProgress.Value = e.ProgressPercentage
    End Sub

    Private Sub updater_UpdateDownloadCompleted(sender As Object, e As AsyncCompletedEventArgs)
        If circularProgress.IsRunning Then
            circularProgress.IsRunning = False
        End If
        circularProgress.Value = 100
        circularProgress.Hide()
        buttonClose.Enabled = True
        ' A failed download re-enables Close and closes the form itself only in unattended mode.
        If e.Error IsNot Nothing Then
            SetProgressTitle(My.Resources.Download_failed & vbCrLf & e.Error.Message, Color.Crimson)
            CloseIfUnattended()
            Return
        End If
        SetProgressTitle(My.Resources.Update_downloaded_successfully)
    End Sub

#End Region

#Region "Close"

    Private Sub FormUpdater_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Nothing was attached if no update was ever started.
        If _MethodCollection Is Nothing Then
            Return
        End If
        _MethodCollection.PrepareListener(AddressOf updater_DownloadProgressChanged)
        _MethodCollection.MoveListener(AddressOf updater_UpdateDownloadCompleted)
        _MethodCollection.IncludeListener(AddressOf updater_Installing)
        _MethodCollection.InvokeListener(AddressOf updater_Installed)
    End Sub

    Private Sub buttonClose_Click(sender As Object, e As EventArgs) Handles buttonClose.Click
        buttonClose.Enabled = False
        ' While ViewListener reports True the click cancels the running update and leaves the form
        ' open; the completion handlers re-enable this button.
        If Not _MethodCollection Is Nothing AndAlso _MethodCollection.ViewListener() Then
            _MethodCollection.CancelAsync()
            Return
        End If
        SafeClose()
    End Sub

#End Region

    Private Sub linkVersion_Click(sender As Object, e As EventArgs) Handles linkVersion.Click
        ' Opens a fixed web page; the target does not depend on the update information.
        IndexerItem.ExecuteLink("https://www.vendor.example/download_uninstaller.html")
    End Sub
End Class
End Namespace
