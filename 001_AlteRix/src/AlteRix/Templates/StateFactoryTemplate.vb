' Implements a form that checks for an application update, reports the result and can download and
' install it. On load, a BackgroundWorker calls ProcessGlobal.CheckForUpdate, unless update
' information was passed to the constructor. The completion handler then picks a failure,
' no-update or update-available state. When "/U" is on the command line, the update starts at once
' and the form closes itself on failure; otherwise the user gets an Update button and release
' notes. StartUpdate wires four ProcessGlobal event handlers, FormClosing passes the same four
' methods back, and SetProgressTitle marshals to the UI thread because those callbacks may arrive
' off it.
Imports System.ComponentModel
Imports System.Threading
Imports DevComponents.DotNetBar
Imports PrivavioApp
Imports AlteRix.Classes
Imports AlteRix.Managers
Imports AlteRix.Resolver

Namespace AlteRix.Templates
Public Class StateFactoryTemplate
    ''' <summary>
    ''' Update information, either given to the constructor or filled in by the background check;
    ''' Nothing afterwards means the check failed.
    ''' </summary>
    Private identifierAnnotation As SpecificationGlobal
    Private _ProcAnnotation As ProcessGlobal
    Const identifier As String = "/U"
    ''' <summary>
    ''' Unattended flag, fixed once in the constructor; it decides between auto-starting the update
    ''' and showing the Update button.
    ''' </summary>
    Private ReadOnly proxyThread As Boolean
    Private annotationThread As BackgroundWorker

    Public Sub New(Optional updateInf As SpecificationGlobal = Nothing)
        ' Called before InitializeComponent, so it runs before any designer controls exist.
        MapFactoryTemplate.SetCollection()
        ' This call is required by the designer.
        InitializeComponent()
        proxyThread = StateFactoryTemplate.IsUnattended()
        ' Add any initialization after the InitializeComponent() call.
        identifierAnnotation = updateInf
    End Sub

    Public Shared Function IsUnattended() As Boolean
        ' Matches each argument case-insensitively, so "/u" also counts; if the argument appears
        ' more than once, SingleOrDefault throws instead of returning.
        Return Environment.GetCommandLineArgs().SingleOrDefault(Function(parameter) parameter.Equals(identifier, StringComparison.InvariantCultureIgnoreCase)) IsNot Nothing
    End Function


    Private Sub FormUpdater_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ServerThread.SetButtonColorTable(buttonUpdate)
        buttonUpdate.Visible = False
        buttonUpdate.Text = My.Resources.Update
        buttonClose.Text = My.Resources.Cancel
        circularProgress.IsRunning = True
        ' The check runs off the UI thread so the spinner keeps animating; the completed handler
        ' runs back on the thread that started the worker.
        annotationThread = New BackgroundWorker()
        AddHandler annotationThread.DoWork, AddressOf CheckForUpdateDoWork
        AddHandler annotationThread.RunWorkerCompleted, AddressOf CheckForUpdateWorkerCompleted
        annotationThread.RunWorkerAsync()
        BackColor = Color.FromArgb(249, 249, 251)
    End Sub

    Private Sub CheckForUpdateDoWork(sender As Object, e As DoWorkEventArgs)
        Try
            ' Skips the network check when the constructor already received update information.
            If identifierAnnotation Is Nothing Then
                identifierAnnotation = ProcessGlobal.CheckForUpdate()
            End If
        Catch ex As ThreadAbortException
        Catch ex As Exception
            SafeClose()
        End Try
    End Sub

    Private Sub CheckForUpdateWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        Try
            buttonClose.Enabled = True
            circularProgress.IsRunning = False
            circularProgress.Value = 100
            ' Two outcomes stop here: Nothing shows the unable-to-check message on crimson, and a
            ' False DeleteCallback shows the no-updates message on gold. An unattended run then
            ' closes the form.
            If identifierAnnotation Is Nothing OrElse Not identifierAnnotation.DeleteCallback() Then
                SetProgressTitle(If(identifierAnnotation Is Nothing, My.Resources.Unable_to_check_for_update, My.Resources.No_updates_available_Please_ch), If(identifierAnnotation Is Nothing, Color.Crimson, Color.Gold))
                CloseIfUnattended()
                Exit Sub
            End If
            If proxyThread Then
                StartUpdate()
            Else
                buttonUpdate.Visible = True
                SetProgressTitle(String.Format(My.Resources.New_version_is_available & " {0}", identifierAnnotation.Version))
                ' Inline HTML from ForgotCallback wins over the address from CheckConfiguration;
                ' the address gets a fresh GUID query value, so each navigation uses a distinct
                ' URL.
                If Not String.IsNullOrEmpty(identifierAnnotation.ForgotCallback()) Then
                    WebBrowser.Visible = True
                    WebBrowser.DocumentText = identifierAnnotation.ForgotCallback()
                ElseIf Not String.IsNullOrEmpty(identifierAnnotation.CheckConfiguration()) Then
                    WebBrowser.Visible = True
                    WebBrowser.Navigate(New Uri(identifierAnnotation.CheckConfiguration() & "?refreshToken=" & Guid.NewGuid.ToString))
                End If
                ' The toast appears only when InitCallback has a value and IsNewLicenseRequired
                ' accepts it.
                If identifierAnnotation.InitCallback().HasValue AndAlso PrivavioIo.IsNewLicenseRequired(identifierAnnotation.InitCallback().Value) Then ConfigThreadResolver.ShowWarningToast(Me, String.Format(My.Resources.Note_For_the_update_to_version, identifierAnnotation.Version), eToastPosition.TopCenter, eToastGlowColor.None, 0)
            End If
        Catch ex As ThreadAbortException
        Catch ex As Exception
            SafeClose()
        End Try
    End Sub

    Private Sub SafeClose()
        AuthenticationAnnotationManager.CloseForm(Me, False)
    End Sub

    Private Sub CloseIfUnattended()
        If proxyThread Then
            AuthenticationAnnotationManager.CloseForm(Me, False)
        End If
    End Sub

    Private Sub buttonUpdate_Click(sender As Object, e As EventArgs) Handles buttonUpdate.Click
        StartUpdate()
    End Sub

    ''' <summary>
    ''' All four handlers are attached before UpdateAsync, so no progress or completion event can be
    ''' raised before it has a listener.
    ''' </summary>
    Private Sub StartUpdate()
        buttonUpdate.Visible = False
        circularProgress.IsRunning = True
        _ProcAnnotation = New ProcessGlobal(identifierAnnotation)
        _ProcAnnotation.ConcatConfiguration(New EventHandler(Of ProgressChangedEventArgs)(AddressOf updater_DownloadProgressChanged))
        _ProcAnnotation.VisitConfiguration(New EventHandler(Of AsyncCompletedEventArgs)(AddressOf updater_UpdateDownloadCompleted))
        _ProcAnnotation.CustomizeConfiguration(New EventHandler(Of EventArgs)(AddressOf updater_Installing))
        _ProcAnnotation.StopConfiguration(New EventHandler(Of AsyncCompletedEventArgs)(AddressOf updater_Installed))
        _ProcAnnotation.UpdateAsync()
        SetProgressTitle(My.Resources.Downloading_update)
    End Sub

    Private Sub updater_Installed(sender As Object, e As AsyncCompletedEventArgs)
        buttonClose.Enabled = True
        If e.Error IsNot Nothing Then
            SetProgressTitle($"{My.Resources.Error_installing_update}{vbNewLine}{e.Error.Message}", Color.Crimson)
            CloseIfUnattended()
            Exit Sub
        End If
        SetProgressTitle(My.Resources.Update_installed_successfully)
    End Sub

    Private Sub updater_Installing(sender As Object, e As EventArgs)
        SetProgressTitle(My.Resources.Installing_update)
        ' If DisableConfiguration returns False, the whole application exits while installation
        ' proceeds.
        If Not identifierAnnotation.DisableConfiguration() Then Application.Exit()
    End Sub

    ''' <summary>
    ''' Safe to call from any thread: off the UI thread it re-queues itself with BeginInvoke. With
    ''' no colour given, it uses green (70,136,71) with white text; Gold switches the text to black,
    ''' and Crimson keeps it white.
    ''' </summary>
    Private Sub SetProgressTitle(textToDisplay As String, Optional progressColor As Color? = Nothing)
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(Sub() SetProgressTitle(textToDisplay, progressColor)))
        Else
            labelUpdateInfo.Text = textToDisplay
            Dim actualProgressColor As Color = If(progressColor, Color.FromArgb(70, 136, 71))
            Dim foreColor As Color = If(actualProgressColor = Color.Gold, Color.Black, Color.White)
            circularProgress.BackColor = actualProgressColor
            labelUpdateInfo.BackColor = actualProgressColor
            labelUpdateInfo.ForeColor = foreColor
            circularProgress.ProgressColor = foreColor
        End If
    End Sub

    Private Sub updater_DownloadProgressChanged(sender As Object, e As ProgressChangedEventArgs)
        ' The first progress report turns the indeterminate spinner into a percentage display, so
        ' a report of 42 shows 42.
        If circularProgress.IsRunning Then
            circularProgress.IsRunning = False
        End If
        circularProgress.Value = e.ProgressPercentage
    End Sub

    Private Sub updater_UpdateDownloadCompleted(sender As Object, e As AsyncCompletedEventArgs)
        If circularProgress.IsRunning Then
            circularProgress.IsRunning = False
        End If
        ' Forced to 100 whether the download succeeded or failed, so the spinner never stays
        ' partly filled.
        circularProgress.Value = 100
        buttonClose.Enabled = True
        If e.Error IsNot Nothing Then
            SetProgressTitle($"{My.Resources.Download_failed}{vbNewLine}{e.Error.Message}", Color.Crimson)
            CloseIfUnattended()
            Exit Sub
        End If
        SetProgressTitle(My.Resources.Update_downloaded_successfully)
    End Sub

    Private Sub FormUpdater_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Passes delegates to the same four methods that StartUpdate registered, but only if an
        ' update was started.
        If _ProcAnnotation IsNot Nothing Then
            _ProcAnnotation.PatchConfiguration(New EventHandler(Of ProgressChangedEventArgs)(AddressOf updater_DownloadProgressChanged))
            _ProcAnnotation.ReadConfiguration(New EventHandler(Of AsyncCompletedEventArgs)(AddressOf updater_UpdateDownloadCompleted))
            _ProcAnnotation.PushConfiguration(New EventHandler(Of EventArgs)(AddressOf updater_Installing))
            _ProcAnnotation.AwakeConfiguration(New EventHandler(Of AsyncCompletedEventArgs)(AddressOf updater_Installed))
        End If
    End Sub

    Private Sub buttonClose_Click(sender As Object, e As EventArgs) Handles buttonClose.Click
        ' Disabled first to stop repeat clicks. When UpdateConfiguration is True, the running
        ' update is cancelled and the form stays open; the download-completed handler re-enables
        ' the button.
        buttonClose.Enabled = False
        If _ProcAnnotation IsNot Nothing AndAlso _ProcAnnotation.UpdateConfiguration() Then
            _ProcAnnotation.CancelAsync()
        Else
            SafeClose()
        End If
    End Sub

End Class
End Namespace
