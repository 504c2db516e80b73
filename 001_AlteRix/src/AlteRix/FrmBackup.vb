' Creates either a registry backup or a system restore point without blocking the dialog. The
' creation runs on a BackgroundWorker started by cmdCreate, and a wait panel with a circular
' progress is shown meanwhile. The form's load sets restore-point mode, and the switch selects the
' mode. The completion handler reports the result and then either shows buttonClose or closes the
' form. When FullBackup is set, showing the form starts creation at once and the form closes
' itself when creation finishes.
Imports System.ComponentModel
Imports System.Threading
Imports SmartyApp

Namespace AlteRix
Partial Class FrmBackup

    ''' <summary>
    '''General variables
    ''' </summary>
    Private fullBackupValue As Boolean

    ''' <summary>
    ''' Must be set before the form is shown, because it is read in the Shown handler and again when
    ''' the worker completes.
    ''' </summary>
    Public Property FullBackup As Boolean
        Get
            Return fullBackupValue
        End Get
        Set(ByVal value As Boolean)
            fullBackupValue = value
        End Set
    End Property

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click, cmdCancel.Click
        CloseForm()
    End Sub

    Private Sub cmdCreate_Click(sender As Object, e As EventArgs) Handles cmdCreate.Click
        Try

            ' In registry mode the name box is hidden but holds a fixed name, so this check passes
            ' there.
            If txtRName.Text = String.Empty Then
                MessageBoxEx.Show(Me, My.Resources.Please_enter_backup_name, DevComponents.DotNetBar.eToastPosition.MiddleCenter, DevComponents.DotNetBar.eToastGlowColor.None, 3000)
                Return
            End If

            'Show the wait panel it will start to draw the circular progress
            panelWait.Visible = True
            'Disable close buttons
            cmdCancel.Enabled = False
            cmdCreate.Enabled = False

            ' The buttons stay disabled after the run; txtRName_TextChanged also keeps cmdCreate
            ' off while panelWait is visible, which prevents a second worker from starting.
            CircularProgress1.IsRunning = True
            textPath.Hide()
            ' A new worker is created for each click. The name is passed as the argument rather
            ' than read from the textbox on the background thread.
            Dim backgroundwWorker As New BackgroundWorker
            AddHandler backgroundwWorker.DoWork, AddressOf backgroundwWorker_DoWork
            AddHandler backgroundwWorker.RunWorkerCompleted, AddressOf backgroundwWorker_RunWorkerCompleted
            backgroundwWorker.RunWorkerAsync(txtRName.Text)

        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub backgroundwWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        CircularProgress1.Hide()

        ' If DoWork caught an exception, e.Result is still Nothing and CBool(Nothing) gives False,
        ' so the run is reported as failed.
        Dim backupResult As Boolean = CBool(e.Result)

        If switchBackupType.Value Then
            labelProcess.Text = If(backupResult, My.Resources.TheOperationCompletedSucessfully, My.Resources.TheOperationFailed)
            ' In registry mode the path box is shown, and its custom button opens the backup
            ' folder.
            textPath.Text = AppPaths.RegistryBackupPath
            textPath.Show()
        Else
            labelProcess.Text = If(backupResult, String.Format(My.Resources.Restore_point_0_were_successfu, Me.txtRName.Text), My.Resources.Unable_to_create_Restore_Point)
        End If


        ' In FullBackup mode the result label is replaced at once by the closing animation.
        If FullBackup Then
            CloseForm()
            Return
        End If

        buttonClose.Show()
    End Sub
 
    Private Sub backgroundwWorker_DoWork(sender As Object, e As DoWorkEventArgs)
        Try
            ' Copies the application culture to the worker thread so that culture-dependent
            ' lookups made here match the UI.
            System.Threading.Thread.CurrentThread.CurrentUICulture = SmartyCore.CurrentCulture

            Dim backupName As String = e.Argument.ToString

            'Backup registry
            If switchBackupType.Value Then
                ' Any earlier registry backup directory is removed first, so each registry backup
                ' replaces the previous one at the same path.
                If FileHelper.DirectoryExists(AppPaths.RegistryBackupPath) Then
                    Dim path As String = AppPaths.RegistryBackupPath
                    Dim ex As Exception = Nothing
                    FileHelper.DeleteDirectory(path, ex)
                End If

                e.Result = BackupManager.CreateRegistryBackup(AppPaths.RegistryBackupPath)

            Else
                e.Result = BackupManager.CreateRestorePoint(backupName, False)
            End If

        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub frmBackup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Picks a contrasting text color, so a dark background such as brightness 0.25 gets
            ' white text and a light one such as 0.8 gets black. The progress color is changed
            ' only for white.
            Dim sColor As Color = If(Me.BackColor.GetBrightness < 0.6, Color.White, Color.Black)

            If sColor = Color.White Then CircularProgress1.ProgressColor = sColor
            panelWait.Style.BackColor1.Color = Me.BackColor
            panelWait.Style.BackColor2.Color = Me.BackColor

            panelTop.Style.BackColor1.Color = Me.BackColor
            panelTop.Style.BackColor2.Color = Me.BackColor

            labelProcess.ForeColor = sColor

            ' Scales the 10-pixel padding with DPI.
            labelProcess.PaddingLeft = DPI(10I)

            Me.Icon = My.Resources.smarty3d

            'Assign language 
            ApplyLanguage()

            'Choose backup type
            switchBackupType.Value = False
            ' Assigning False raises no ValueChanged if the value was already False, so the
            ' handler is called directly to fill the default name and label.
            switchBackupType_ValueChanged(switchBackupType, EventArgs.Empty)

            TaskbarProgress.SetIndeterminate(Me.buttonClose)

        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub textFilter_KeyDown(sender As Object, e As KeyEventArgs) Handles txtRName.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then cmdCreate.PerformClick()

        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub ApplyLanguage()
        Try
            Me.Text = Application.ProductName

            cmdCancel.Text = My.Resources.Cancel
            cmdCreate.Text = My.Resources.Create

            switchBackupType.OnText = My.Resources.Registry_Backup
            switchBackupType.OffText = My.Resources.Restore_point
            buttonClose.Text = My.Resources.OK

        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub FrmBackup_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Load left the switch in restore-point mode, so a full backup creates a restore point
        ' with the timestamp name.
        If FullBackup Then cmdCreate.PerformClick()
    End Sub

    Private Sub CloseForm()
        SmartyCore.ShowFormWithAnimation(Me, False)
    End Sub

    Private Sub buttonClose_Click(sender As Object, e As EventArgs) Handles buttonClose.Click
        CloseForm()
    End Sub

    Private Sub textPath_ButtonCustomClick(sender As Object, e As EventArgs) Handles textPath.ButtonCustomClick
        FileHelper.OpenPath(AppPaths.BackupFolderPath)
    End Sub


    Private Sub txtRName_TextChanged(sender As Object, e As EventArgs) Handles txtRName.TextChanged
        ' Create stays enabled only when there is a name and no operation is running.
        cmdCreate.Enabled = Not txtRName.Text = String.Empty AndAlso Not panelWait.Visible
    End Sub

    Private Sub switchBackupType_ValueChanged(sender As Object, e As EventArgs) Handles switchBackupType.ValueChanged
        txtRName.Visible = Not switchBackupType.Value
        If switchBackupType.Value Then
            ' The fixed name keeps the empty-name check in cmdCreate_Click from failing while the
            ' box is hidden.
            txtRName.Text = "SmartyRegistryBackup"
            labelProcess.Text = My.Resources.Registry_Backup & Environment.NewLine & My.Resources.Please_wait
        Else

            'Create new restore point
            txtRName.Text = "AlteRix " & DateString & " " & TimeString
            labelProcess.Text = My.Resources.Restore_point_is_beign_created & Environment.NewLine & My.Resources.Please_wait
        End If
    End Sub

End Class
End Namespace
