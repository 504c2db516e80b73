' Shows a closing window whose text depends on SmartyIo.IsEvaluationEnabled: in evaluation mode it
' shows a ring of remaining evaluation days and an order prompt, and otherwise a support-us
' message. The order button opens the support link and closes the form. Toggling the checkbox
' saves a per-version do-not-show flag plus a timestamp.
Imports SmartyApp
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Serialization

Namespace AlteRix.Strategies
Public Class [Global]

    Public Sub New()

        ' RequestSingletonConsumer.SetPublisher runs before InitializeComponent, so it runs before
        ' any designer controls exist.
        RequestSingletonConsumer.SetPublisher()

        InitializeComponent()

    End Sub


    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles buttonClose.Click

        Me.Close()

    End Sub

    Private Sub FormThankYou_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        CircularProgress1.Maximum = SmartyIo.GetEvaulationTotalDays()
        CircularProgress1.Value = SmartyIo.GetEvaulationDaysLeft()

        ' The ring is hidden when evaluation is off or no days remain, e.g. Value 0 with Maximum
        ' 30.
        CircularProgress1.Visible = SmartyIo.IsEvaluationEnabled AndAlso CircularProgress1.Value > 0

        Me.Text = Application.ProductName

        Me.buttonClose.Text = My.Resources.Close

        If SmartyIo.IsEvaluationEnabled Then

            buttonOrder.Text = My.Resources.Order_Now

            labelThankYou.Text = My.Resources.If_you_wish_to_continue_using_

        Else

            labelThankYou.Text = My.Resources.Support_us_detail

            buttonOrder.Text = My.Resources.Support_us

        End If


        checkDontShow.Text = My.Resources.Do_not_show_this_window_again


    End Sub

    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles buttonOrder.Click


        IndexerItem.ExecuteSupportUsLink()

        Me.Close()

    End Sub

    Private Sub checkDontShow_CheckedChanged(sender As Object, e As EventArgs) Handles checkDontShow.CheckedChanged


        ' Both keys embed Application.ProductVersion, so each product version gets its own pair of
        ' settings.
        ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.Default,
        $"DoNotShowThankYou_{Application.ProductVersion}",
        checkDontShow.Checked)

        ' Dont show thank you again for 20 days!
        Dim key As String = $"DoNotShowThankYou_{Application.ProductVersion}_Date"

        ' Written on every toggle, checked or unchecked: UTC now plus 1,728,000 seconds (20 days)
        ' as Unix seconds.
        ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.Default, key,
        DateTimeOffset.UtcNow.AddDays(20).ToUnixTimeSeconds)


    End Sub

    Private Sub FormThankYou_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Me.buttonOrder.Pulse(5)

    End Sub

End Class
End Namespace
