' Lets the user pick an executable by hand and hands its full path back through Path. On load, the
' form sets the button image, picks a readable label color for the background, and loads localized
' texts. When shown, the form focuses the open button. A chosen file that sits in the
' application's own startup folder is rejected. Any other file is stored, the dialog result is set
' to OK and the form closes.
Imports DevComponents.DotNetBar

Namespace AlteRix
Class frmAddManually

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Stays empty until a file outside the startup folder is accepted in buttonOpen_Click.
    ''' </summary>
    Public Property Path As String = ""

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton_Renamed.Click
        CloseMe()
    End Sub

    Private Sub frmAddManually_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            buttonOpen.Image = ImageManager.Current.GetImage("analyze_folder", ImageManager.ImageSize.Size24)
            Dim textColor As Color
            ' Brightness below 0.6 counts as a dark background, so brightness 0.3 gives white text
            ' and 0.8 gives black.
            textColor = If(BackColor.GetBrightness < 0.6, Color.White, Color.Black)
            _lblT_0.ForeColor = textColor
            LoadTexts()
        Catch ex As Exception
            ErrorHandler.Current.Handle(ex)
        End Try
    End Sub


    Private Sub frmProgressDetail_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub frmProgressDetail_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Try
            If e.KeyCode = Keys.Escape Then
                CloseMe()
            End If
        Catch ex As Exception
            ErrorHandler.Current.Handle(ex)
        End Try
    End Sub

    Private Sub LoadTexts()
        Try
            Me.Text = My.Resources.Add_Application_Manually
            _lblT_0.Text = My.Resources.Can_t_find_application_in_the_
            buttonOpen.Text = My.Resources.Path_to_executable_exe_file
            CancelButton_Renamed.Text = My.Resources.Cancel
        Catch ex As Exception
            ErrorHandler.Current.Handle(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Cancel, Escape and an accepted selection all close the form through this one method.
    ''' </summary>
    Private Sub CloseMe()
        FormHelper.CloseForm(Me, False)
    End Sub

    Private Sub frmProgressDetail_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        buttonOpen.Focus()
    End Sub

    Private Sub buttonOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonOpen.Click

        Try
            Using dlg As New OpenFileDialog
                dlg.Filter = My.Resources.Program_file & "|*.exe"
                If dlg.ShowDialog(Me) = DialogResult.OK Then
                    ' When the chosen file's folder equals the startup folder, a toast shows for
                    ' 3000 ms and the form stays open for another try.
                    If Application.StartupPath.Equals(PathHelper.GetDirectory(dlg.FileName, False)) Then
                        Toast.ShowToast(Me, My.Resources.Select_valid_path, eToastPosition.TopCenter, eToastGlowColor.None, 3000)
                        Exit Sub
                    End If
                    Path = dlg.FileName
                    DialogResult = DialogResult.OK

                End If
            End Using

            ' If the file dialog was cancelled, DialogResult was not set to OK here, so the form
            ' stays open.
            If DialogResult = DialogResult.OK Then
                CloseMe()
            End If

        Catch ex As Exception
            ErrorHandler.Current.Handle(ex)
        End Try

    End Sub
End Class
End Namespace
