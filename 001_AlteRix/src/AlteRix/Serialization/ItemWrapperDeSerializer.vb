' Provides a dialog that lets the user pick a program's .exe file by hand. The Open button shows a
' file picker restricted to .exe files. If the picked file's path matches the application's own
' startup path, it shows an error toast and keeps the dialog open. Otherwise it stores the full
' path in RequestApp, sets DialogResult to OK and closes. The Cancel button and the Escape key
' close the dialog through CloseMe without setting a path.
Imports System.ComponentModel
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Producers

Namespace AlteRix.Serialization
Friend Class ItemWrapperDeSerializer
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' This holds the chosen file path once the dialog ends with OK, and stays "" otherwise.
    ''' </summary>
    Public Property RequestApp As String = ""

    Public Sub New()
        MyBase.New()
        RequestSingletonConsumer.SetPublisher()


        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub CancelButton_Renamed_Click(eventSender As Object, eventArgs As EventArgs) Handles CancelButton_Renamed.Click
        CloseMe()
    End Sub

    Private Sub frmAddManually_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Try
            'Set Images
            buttonOpen.Image = ThreadDeSerializer.GetImage("analyze_folder", OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER)

            Dim brightness As Double = BackColor.GetBrightness()
            ' A background brightness below 0.6 gets white text and anything lighter gets black,
            ' so a dark 0.2 background shows white and a light 0.9 background shows black.
            Dim foreForeColor As Color = If(brightness < 0.6, Color.White, Color.Black)
            _lblT_0.ForeColor = foreForeColor

            'Load Language
            LoadLanguage()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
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
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub LoadLanguage()
        Try
            Text = My.Resources.Add_Application_Manually
            _lblT_0.Text = My.Resources.Can_t_find_application_in_the_
            buttonOpen.Text = My.Resources.Path_to_executable_exe_file
            CancelButton_Renamed.Text = My.Resources.Cancel

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub CloseMe()
        ' Every close path in this dialog goes through this one call.
        MethodSerializer.CloseForm(Me, False)
    End Sub

    Private Sub frmAddManually_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        buttonOpen.Focus()
    End Sub

    Private Sub buttonOpen_Click(sender As Object, e As EventArgs) Handles buttonOpen.Click
        Try
            Using openFileDialog1 = New OpenFileDialog()
                openFileDialog1.Filter = My.Resources.Program_file + "|*.exe"

                'Show The Dialog and wait for user to close
                If openFileDialog1.ShowDialog(Me) = DialogResult.OK Then
                    ' The startup path is compared with what ListenerSingletonConsumer.GetPath
                    ' returns for the chosen file; on a match the toast shows for 3000 ms and the
                    ' dialog stays open for another try.
                    If Application.StartupPath.Equals(ListenerSingletonConsumer.GetPath(openFileDialog1.FileName, False)) Then
                        PoolCollectionDescriptor.ShowErrorToast(Me, My.Resources.Select_valid_path, DevComponents.DotNetBar.eToastPosition.TopCenter, DevComponents.DotNetBar.eToastGlowColor.None, 3000)
                        Exit Sub
                    Else

                        ' RequestApp is set before DialogResult, so a caller that sees OK can read
                        ' the path.
                        RequestApp = openFileDialog1.FileName
                        DialogResult = DialogResult.OK
                    End If
                End If
            End Using
            ' This check runs after the Using block, so the file picker is disposed before the
            ' form closes; if the picker was cancelled, DialogResult is unchanged and the dialog
            ' stays open.
            If DialogResult = DialogResult.OK Then CloseMe()

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub


End Class
End Namespace
