' Creates either a registry backup or a restore point on a background worker, depending on a
' switch, and then reports the result. Load styles the panels from the form's back colour, loads
' the texts and forces restore-point mode. The switch handler then shows or hides the name box and
' fills in a default name and wait message. Create, Enter in the name box, or showing the form
' with AutoCloseFormIfOkPressed set checks the name, locks the buttons, shows the wait panel and
' starts the worker. The completion handler turns the worker's Boolean result into status text,
' then closes the form or reveals the OK button.
Imports System.ComponentModel
Imports System.Threading
Imports AlteRix.Common
Imports AlteRix.Descriptors
Imports AlteRix.Serialization
Imports AlteRix.Producers
Imports AlteRix.Consumers
Imports DevComponents.DotNetBar

Namespace AlteRix.Properties
Partial Friend Class PredicateWrapperProperty
    ''' <summary>
    ''' When True, the operation starts as soon as the form is shown, and the form closes on
    ''' completion without waiting for OK.
    ''' </summary>
    Public Property AutoCloseFormIfOkPressed As Boolean

    Public Sub New()
        RequestSingletonConsumer.SetPublisher()
        InitializeComponent()
    End Sub

    Private Sub CmdCancelClick(eventSender As Object, eventArgs As EventArgs) Handles cmdCancel.Click, cmdCancel.Click
        CloseMe()
    End Sub

    Private Sub CmdCreateClick(eventSender As Object, eventArgs As EventArgs) Handles cmdCreate.Click
        Try
            ' In registry mode the name box is hidden but still holds a fixed default, so this
            ' check only stops an emptied restore-point name.
            If txtRName.Text = String.Empty Then
                PoolCollectionDescriptor.ShowErrorToast(Me, My.Resources.Please_enter_backup_name, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)

                Return
            End If
            ' A visible wait panel also keeps txtRName_TextChanged from re-enabling Create while
            ' the worker runs.
            panelWait.Visible = True
            cmdCancel.Enabled = False
            cmdCreate.Enabled = False
            CircularProgress1.IsRunning = True
            textPath.Hide()

            Dim backupWorker = New BackgroundWorker()
            AddHandler backupWorker.DoWork, AddressOf BackupWorkerDoWork
            AddHandler backupWorker.RunWorkerCompleted, AddressOf BackupWorkerCompleted
            ' The name is passed as the worker argument so DoWork reads it from e.Argument rather
            ' than from the text box.
            backupWorker.RunWorkerAsync(txtRName.Text)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub BackupWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        CircularProgress1.Hide()
        ' If DoWork caught an exception, e.Result stays Nothing and CBool turns it into False, so
        ' it is reported as a failure.
        Dim backupStatus As Boolean = CBool(e.Result)
        ' Registry mode shows the backup file path in textPath, while restore-point mode puts the
        ' entered name into the success message.
        If switchBackupType.Value Then
            labelProcess.Text = If(backupStatus, My.Resources.TheOperationCompletedSucessfully, My.Resources.TheOperationFailed)
            textPath.Text = ServiceCollectionDescriptor.PushSingleton()
            textPath.Show()
        Else
            labelProcess.Text = If(backupStatus, String.Format(My.Resources.Restore_point_0_were_successfu, txtRName.Text), My.Resources.Unable_to_create_Restore_Point)

        End If
        If AutoCloseFormIfOkPressed Then
            CloseMe()
        Else
            buttonClose.Show()
        End If
    End Sub

    Private Sub BackupWorkerDoWork(sender As Object, e As DoWorkEventArgs)
        Try
            ' The worker thread gets the UI culture returned by this call, so text produced during
            ' the work follows the same language.
            Thread.CurrentThread.CurrentUICulture = MethodSerializer.AwakeRecord()

            Dim backupName As String = e.Argument.ToString()
            If switchBackupType.Value Then
                ' Any existing file at the backup path is removed first, so the new registry
                ' backup takes its place.
                If ListenerSingletonConsumer.PathExists(ServiceCollectionDescriptor.PushSingleton()) Then ListenerSingletonConsumer.RemoveFile(ServiceCollectionDescriptor.PushSingleton(), Nothing)
                e.Result = MethodWrapperDeSerializer.CreateRegistryBackup(ServiceCollectionDescriptor.PushSingleton())
            Else
                e.Result = MethodWrapperDeSerializer.CreateRestorePoint(backupName, False)
            End If

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub FrmBackupLoad(eventSender As Object, eventArgs As EventArgs) Handles Me.Load
        Try
            ' Brightness below 0.6 counts as dark. A back colour with brightness 0.3 gives white
            ' text and a white progress ring, while a light background keeps the ring's own
            ' colour.
            Dim backgroundIsDark = BackColor.GetBrightness() < 0.6
            Dim textColor As Color = If(backgroundIsDark, Color.White, Color.Black)
            If textColor = Color.White Then
                CircularProgress1.ProgressColor = textColor
            End If
            panelWait.Style.BackColor1.Color = BackColor
            panelWait.Style.BackColor2.Color = BackColor
            panelTop.Style.BackColor1.Color = BackColor
            panelTop.Style.BackColor2.Color = BackColor
            labelProcess.ForeColor = textColor
            labelProcess.PaddingLeft = ThreadDeSerializer.ScaleIntToCurrentDpi(10)
            Icon = My.Resources.smarty3d
            LoadLanguage()
            switchBackupType.Value = False
            ' Assigning False raises no ValueChanged if the value is already False, so the handler
            ' is called directly to set the name box and wait text.
            switchBackupType_ValueChanged(switchBackupType, EventArgs.Empty)
            WrapperWrapperDeSerializer.SetButtonColorTable(buttonClose)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub TxtRnameKeyDown(eventSender As Object, eventArgs As KeyEventArgs) Handles txtRName.KeyDown
        Try
            ' Enter goes through the same path as clicking Create, including the empty-name check.
            If eventArgs.KeyCode = Keys.Enter Then
                cmdCreate.PerformClick()
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    Private Sub LoadLanguage()
        Try

            Text = Application.ProductName
            cmdCancel.Text = My.Resources.Cancel
            cmdCreate.Text = My.Resources.Create
            switchBackupType.OnText = My.Resources.Registry_Backup
            switchBackupType.OffText = My.Resources.Restore_point

            buttonClose.Text = My.Resources.OK
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub


    Private Sub FrmBackupShown(sender As Object, e As EventArgs) Handles Me.Shown
        If AutoCloseFormIfOkPressed Then
            ' Auto mode starts at once with the default restore-point name set during Load.
            cmdCreate.PerformClick()
        End If
    End Sub

    Private Sub CloseMe()
        MethodSerializer.CloseForm(Me, False)
    End Sub

    Private Sub ButtonCloseClick(sender As Object, e As EventArgs) Handles buttonClose.Click
        CloseMe()
    End Sub

    Private Sub textPath_ButtonCustomClick(sender As Object, e As EventArgs) Handles textPath.ButtonCustomClick
        ListenerSingletonConsumer.OpenFolderInExplorer(ServiceCollectionDescriptor.RegisterSingleton())
    End Sub

    Private Sub txtRName_TextChanged(sender As Object, e As EventArgs) Handles txtRName.TextChanged
        ' Create stays enabled only while a name is present and no operation is running.
        cmdCreate.Enabled = txtRName.Text <> String.Empty AndAlso Not panelWait.Visible
    End Sub

    Private Sub switchBackupType_ValueChanged(sender As Object, e As EventArgs) Handles switchBackupType.ValueChanged
        txtRName.Visible = Not switchBackupType.Value
        If switchBackupType.Value Then
            txtRName.Text = "SmartyRegistryBackup"
            labelProcess.Text = My.Resources.Registry_Backup & Environment.NewLine & My.Resources.Please_wait
        Else
            ' The default name joins a fixed prefix with the current date and time strings, so
            ' names made at different times differ.
            txtRName.Text = "AlteRix " & DateString & " " & TimeString
            labelProcess.Text = My.Resources.Restore_point_is_beign_created & Environment.NewLine & My.Resources.Please_wait
        End If
    End Sub
End Class
End Namespace
