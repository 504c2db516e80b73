' A modal warning dialog offering Continue or Cancel, with a switch to stop it showing again. On
' load it sets an image, picks readable text colour from the background brightness, then fills
' localized captions. Continue saves the switch and closes with OK; Cancel closes without saving.
Imports AlteRix.Serialization

Namespace AlteRix.Common
Partial Friend Class FrmForceUninstallWarning
	Inherits System.Windows.Forms.Form

	Public Sub New()
		AlteRix.Consumers.RequestSingletonConsumer.SetPublisher()
		InitializeComponent()
	End Sub

	Private Sub cmdClose_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles buttonOk.Click
        ' The switch is saved only on Continue, so cancelling leaves the stored preference
        ' unchanged.
        Descriptors.ServiceCollectionDescriptor.SaveSetting(0, "DoNotShowUnattendedWarning", switchDontShowAgain.Value)
        DialogResult = DialogResult.OK
		MethodSerializer.CloseForm(Me, False)
	End Sub

	Private Sub frmForceUninstallWarning_Load(eventSender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Load
		Image1.Image = ThreadDeSerializer.GetImage("broken", 32)

		' Brightness runs from 0 to 1, so a dark background of 0.3 gets white text and a light one
		' of 0.8 gets black.
		Dim textColor As Color = If(BackColor.GetBrightness() < 0.6, Color.White, Color.Black)

		labelDontShowAgain.ForeColor = textColor
		lblWarning.ForeColor = textColor
		Icon = My.Resources.smarty3d

		LoadLanguage()
	End Sub
	Private Sub LoadLanguage()
		Try
			Text = Application.ProductName
            lblWarning.Text = My.Resources.Warning_You_are_about_to_Force
            buttonOk.Text = My.Resources.ContinueText
            labelDontShowAgain.Text = My.Resources.Do_not_show_this_window_again
			switchDontShowAgain.OnText = My.Resources.Yes
            switchDontShowAgain.OffText = My.Resources.No
            ' This second title assignment replaces the product name set above.
            Text = My.Resources.Force_Uninstall_Unattended_Mod
            buttonCancel.Text = My.Resources.Cancel

        Catch ex As Exception
            ' Caption errors are handed to the handler so the form still opens.
            AlteRix.Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

	Private Sub lblWarning_Click(sender As System.Object, e As System.EventArgs) Handles lblWarning.Click
	End Sub

	Private Sub SwitchButton1_ValueChanged(sender As System.Object, e As System.EventArgs) Handles switchDontShowAgain.ValueChanged

    End Sub

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        DialogResult = DialogResult.Cancel
        MethodSerializer.CloseForm(Me, False)
    End Sub
End Class
End Namespace
