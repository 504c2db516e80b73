' Shows a dialog telling the user that an installed application cannot be monitored, with the
' application's name and icon, and lets them continue or cancel. The constructor fills in the name
' and logo, and the Load handler sets the window icon and the localized texts. Each button sets
' DialogResult before closing, so a caller using ShowDialog gets OK or Cancel.
Namespace AlteRix
Public Class FrmUnableToMonitor
#Region " Public Properties and Methods "


#End Region

#Region " Initializaion "

    Sub New(installedApp As Applications.InstalledApplication)
        InitializeComponent()
        lblApplicationTitle.Text = installedApp.Name
        ' Icon32 may be Nothing, in which case SetLogo shows the generic "apps" icon instead.
        SetLogo(installedApp.Icon32)
    End Sub

    Private Sub FrmUnableToMonitor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Icon = My.Resources.smarty3d
        SetTexts()
    End Sub

#End Region

#Region " Private Methods "

    Private Sub SetLogo(logo As Image)
        Try
            If logo Is Nothing Then
                ' Any error while loading or assigning the image goes to the shared exception
                ' handler, so the dialog still opens.
                picLogo.Image = IconLibrary.IconProvider.GetIcon("apps", IconLibrary.IconSize.P32)
            Else
                picLogo.Image = logo
            End If
        Catch ex As Exception
            ErrorHandling.ExceptionHandler.Handle(ex)
        End Try
    End Sub

    Private Sub SetTexts()
        ' If called from a non-UI thread, the method re-enters itself through Invoke so the
        ' controls are only touched on the UI thread.
        If InvokeRequired Then
            Invoke(New MethodInvoker(Sub() SetTexts()))
        Else
            btnCancel.Text = My.Resources.Cancel
            btnOK.Text = My.Resources.ContinueText
            ' The second sentence inserts the OK button's caption into a format string, so the
            ' instruction names the same word the button shows.
            labelTitle.Text = My.Resources.Unable_to_monitor_aplication_s & Environment.NewLine &
                              String.Format(My.Resources.Click_Clean_Up_once_the_applic, My.Resources.ContinueText)
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

#End Region

End Class
End Namespace
