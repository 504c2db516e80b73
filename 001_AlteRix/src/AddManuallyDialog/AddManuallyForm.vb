Imports AppCore
Imports DisplayHelpers
Imports ErrorHandling
Imports Notifications
Imports AlteRix
Imports AlteRix.UI


Namespace AddManuallyDialog
Friend Class AddManuallyForm

    Public Property SelectedExe As String = ""

    Private Sub CancelButton_Renamed_Click(eventSender As Object, eventArgs As EventArgs) Handles CancelButton_Renamed.Click
        CloseMe()
    End Sub

    Private Sub frmAddManually_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Try
            Me.buttonOpen.Image = DpiScaler.GetImage("analyze_folder", UiImageSize.Small_24)

            Dim Br As Color = If(Me.BackColor.GetBrightness < 0.6, Color.White, Color.Black)
            Me._lblT_0.ForeColor = Br


            LoadLanguage()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub frmAddManually_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed

    End Sub

    Private Sub txtPathToExe_KeyUp(eventSender As Object, eventArgs As KeyEventArgs)

        Try
            If eventArgs.KeyCode = Keys.Escape Then
                CloseMe()
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    Private Sub LoadLanguage()

        Try
            Me.Text = My.Resources.Add_Application_Manually    ' Adding application 
            Me._lblT_0.Text = My.Resources.Can_t_find_application_in_the_     ' Can't find application in the list?
            Me.buttonOpen.Text = My.Resources.Path_to_executable_exe_file      ' Path to executable .exe file:
            Me.CancelButton_Renamed.Text = My.Resources.Cancel            '"Cancel"
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub CloseMe()
        ShellHelper.CloseForm(Me, False)
    End Sub

    Private Sub frmAddManually_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Me.buttonOpen.Focus()
    End Sub

    Private Sub buttonOpen_Click(sender As Object, e As EventArgs) Handles buttonOpen.Click

        Try
            Using ofdOpenFile = New OpenFileDialog()
                ofdOpenFile.Filter = My.Resources.Program_file + "|*.exe"

                If ofdOpenFile.ShowDialog(Me) = DialogResult.OK Then
                    If System.Windows.Forms.Application.StartupPath.Equals(SmartyFiles.GetPath(ofdOpenFile.FileName, False)) Then
                        ToastHelper.ShowErrorToast(Me, My.Resources.Select_valid_path, DevComponents.DotNetBar.eToastPosition.TopCenter, DevComponents.DotNetBar.eToastGlowColor.None, 3000) ' "Wrong selection. Select valid path" 
                        Exit Sub
                    End If
                    Me.SelectedExe = ofdOpenFile.FileName
                    Me.DialogResult = DialogResult.OK
                End If
            End Using

            If Me.DialogResult = DialogResult.OK Then CloseMe()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub
End Class
End Namespace
