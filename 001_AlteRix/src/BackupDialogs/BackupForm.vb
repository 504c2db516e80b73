' Creates either a Windows restore point or a registry backup file, chosen by a switch, and runs
' the work on a BackgroundWorker so the form stays responsive. Load styles the form, sets
' localized texts and resets the switch to restore-point mode. Shown starts creation at once when
' Automatic is set. The create click validates the name, locks the buttons and starts the worker
' with that name. DoWork calls the restore service, and the completed handler reports the result,
' then either closes the form or shows the close button.
Imports DevComponents.DotNetBar
Imports System.ComponentModel
Imports AlteRix

Namespace BackupDialogs
Partial Friend Class BackupForm
    ''' <summary>
    ''' When True, Shown starts creation without user input and the completed handler closes the
    ''' form instead of waiting for OK.
    ''' </summary>
    Public Property Automatic As Boolean

#Region "Form Events"

    Private Sub CmdCancelClick(eventSender As Object, eventArgs As EventArgs) Handles cmdCancel.Click, cmdCancel.Click
        CloseMe()
    End Sub

    Private Sub CmdCreateClick(eventSender As Object, eventArgs As EventArgs) Handles cmdCreate.Click
        Try

            'check for input
            If txtRName.Text = String.Empty Then

                ' An empty name shows a three-second toast and returns before any control is
                ' locked, so the form stays usable.
                Notifications.ToastHelper.ShowErrorToast(Me, My.Resources.Please_enter_backup_name, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
                Return
            End If

            'disable controls
            panelWait.Visible = True
            ' Locking both buttons stops a second worker from starting, and TextChanged keeps
            ' Create disabled while panelWait is visible.
            cmdCancel.Enabled = False
            cmdCreate.Enabled = False

            CircularProgress1.IsRunning = True

            textPath.Hide()

            Dim bw As New System.ComponentModel.BackgroundWorker
            AddHandler bw.DoWork, AddressOf Me.BackupWorkerDoWork
            AddHandler bw.RunWorkerCompleted, AddressOf Me.BackupWorkerCompleted
            ' The entered name travels as the worker argument and is read back through e.Argument
            ' in DoWork.
            bw.RunWorkerAsync(txtRName.Text)

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub BackupWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        CircularProgress1.Hide()


        ' If DoWork caught an exception, e.Result stays Nothing, and CType turns that into False,
        ' so the failure text is shown.
        Dim result As Boolean = CType(e.Result(), Boolean)

        If switchBackupType.Value Then

            labelProcess.Text = If(result, My.Resources.TheOperationCompletedSucessfully, My.Resources.TheOperationFailed)

            ' Only registry backups show the file path, and the text box's custom button opens the
            ' backup folder.
            textPath.Text = SmartySettings.SmartyBackupFileName
            textPath.Show()
        Else
            labelProcess.Text = If(result, String.Format(My.Resources.Restore_point_0_were_successfu, txtRName.Text), My.Resources.Unable_to_create_Restore_Point)

        End If

        'check if called automatically
        If Me.Automatic Then
            CloseMe()
        Else
            buttonClose.Show()
        End If
    End Sub
    Private Sub BackupWorkerDoWork(sender As Object, e As DoWorkEventArgs)
        Try

            ' The worker thread gets the application's UI culture so resource strings read there
            ' match the form's language.
            System.Threading.Thread.CurrentThread.CurrentUICulture = AppCore.ShellHelper.CurrentUiCulture


            Dim da = e.Argument.ToString

            If switchBackupType.Value Then

                ' Any existing backup file is removed first, so the new backup is written fresh to
                ' the same path.
                If AlteRix.SmartyFiles.PathExists(SmartySettings.SmartyBackupFileName) Then
                    AlteRix.SmartyFiles.RemoveFile(SmartySettings.SmartyBackupFileName, Nothing)
                End If


                e.Result = SystemRestore.RestorePointService.CreateRegistryBackup(SmartySettings.SmartyBackupFileName)

            Else
                ' In restore-point mode the text box content becomes the restore point
                ' description.
                e.Result = SystemRestore.RestorePointService.CreateRestorePoint(da, False)
            End If

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
    Private Sub FrmBackupLoad(eventSender As Object, eventArgs As EventArgs) Handles Me.Load
        Try
            ' Brightness below 0.6 counts as a dark background, giving white text; for example 0.3
            ' gives white and 0.8 gives black, leaving the progress color unchanged.
            Dim b = Me.BackColor.GetBrightness < 0.6

            Dim c = If(b = True, System.Drawing.Color.White, Drawing.Color.Black)

            If c = System.Drawing.Color.White Then
                CircularProgress1.ProgressColor = c
            End If


            panelWait.Style.BackColor1.Color = Me.BackColor
            panelWait.Style.BackColor2.Color = Me.BackColor

            panelTop.Style.BackColor1.Color = Me.BackColor
            panelTop.Style.BackColor2.Color = Me.BackColor

            labelProcess.ForeColor = c
            labelProcess.PaddingLeft = DisplayHelpers.DpiScaler.ScaleIntToCurrentDpi(10)

            Icon = My.Resources.smarty

            LoadLanguage()

            switchBackupType.Value = False
            ' The handler is called directly because setting a value that is already False may not
            ' raise ValueChanged, and the default name and wait text must still be filled.
            switchBackupType_ValueChanged(switchBackupType, EventArgs.Empty)

            AlteRix.SmartyFormStyles.SetButtonColorTable(buttonClose)

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#Region "Form Controls"

    Private Sub TxtRnameKeyDown(eventSender As Object, eventArgs As KeyEventArgs) Handles txtRName.KeyDown
        Try

            ' Enter goes through the same click path, so the empty-name check still applies.
            If eventArgs.KeyCode = Keys.Enter Then
                cmdCreate.PerformClick()
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
#End Region

#Region "Form Functions"

    Private Sub LoadLanguage()
        Try
            Text = Application.ProductName
            cmdCancel.Text = My.Resources.Cancel
            cmdCreate.Text = My.Resources.Create
            switchBackupType.OnText = My.Resources.Registry_Backup
            switchBackupType.OffText = My.Resources.Restore_point
            buttonClose.Text = My.Resources.OK

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

    Private Sub FrmBackupShown(sender As Object, e As EventArgs) Handles Me.Shown

        If Automatic = True Then
            ' Shown runs after Load has set restore-point mode and a timestamped name, so
            ' automatic runs create a restore point with that name.
            cmdCreate.PerformClick()
        End If
    End Sub

    Private Sub CloseMe()
        AppCore.ShellHelper.CloseForm(Me, False)
    End Sub

    Private Sub ButtonCloseClick(sender As Object, e As EventArgs) Handles buttonClose.Click
        CloseMe()
    End Sub

    Private Sub textPath_ButtonCustomClick(sender As Object, e As EventArgs) Handles textPath.ButtonCustomClick
        SmartyFiles.OpenFolderInExplorer(SmartySettings.SmartyBackupDirectory)
    End Sub

    Private Sub txtRName_TextChanged(sender As Object, e As EventArgs) Handles txtRName.TextChanged
        cmdCreate.Enabled = txtRName.Text <> String.Empty AndAlso Not panelWait.Visible
    End Sub

    Private Sub switchBackupType_ValueChanged(sender As Object, e As EventArgs) Handles switchBackupType.ValueChanged


        txtRName.Visible = Not switchBackupType.Value

        If switchBackupType.Value Then
            ' In registry mode the name box is hidden, so a fixed name fills it and lets the
            ' empty-name check pass.
            txtRName.Text = "SmartyRegistryBackup"
            labelProcess.Text = My.Resources.Registry_Backup + Environment.NewLine + My.Resources.Please_wait
        Else
            ' DateString and TimeString add the current date and time, so each default restore
            ' point name differs.
            txtRName.Text = "AlteRix " & DateString & " " & TimeString

            labelProcess.Text = My.Resources.Restore_point_is_beign_created + Environment.NewLine + My.Resources.Please_wait
        End If

    End Sub
End Class
End Namespace
