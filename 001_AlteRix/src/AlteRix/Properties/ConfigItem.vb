Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Serialization
Imports DevComponents.DotNetBar

Namespace AlteRix.Properties
    Friend Class ConfigItem

        Public Sub New()
            RequestSingletonConsumer.SetPublisher()
            InitializeComponent()
        End Sub

        Private Sub cmdOK_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdOK.Click
            ' Disabled first so a second click cannot start another close while this one runs.
            cmdOK.Enabled = False
            MethodSerializer.CloseForm(Me, False)
        End Sub

        Private Sub frmAbout_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
            Try
                ' Under a metro style, the reflection image and title take the style's base colour
                ' so they blend with it.
                If StyleManager.IsMetro(StyleManager.Style) Then
                    ReflectionImage1.BackColor = StyleManager.MetroColorGeneratorParameters.BaseColor
                    labelTitle.BackColor = StyleManager.MetroColorGeneratorParameters.BaseColor
                End If
                LoadLanguage()
                Text = My.Resources.About + " " + Status.ViewSpecification.Info.Title
                LoadLicenseText()
                labelOs.Text = MethodSerializer.LoginRecord()
                labelTitle.Text = RecordWrapperDeSerializer.ReflectListener()

                ' With no valid licence, only the free-user text is shown and none of the licence
                ' fields are read.
                If Global.SmartyApp.SmartyIo.IsValid() Then
                    Dim licType As String
                    Select Case Global.SmartyApp.SmartyIo.Type
                        Case Global.SmartyApp.LicenseType.Standard
                            licType = My.Resources.Standard
                        Case Global.SmartyApp.LicenseType.Lifetime
                            licType = My.Resources.Lifetime
                        ' Any other licence type, including an unrecognised one, is shown as the
                        ' trial version.
                        Case Else
                            licType = My.Resources.Trial_Version
                    End Select
                    Dim licQuantity = Global.SmartyApp.SmartyIo.GetAdvancedInfo("Quantity")
                    Dim email = Global.SmartyApp.SmartyIo.GetAdvancedInfo("Email")
                    Dim orderId = Global.SmartyApp.SmartyIo.GetAdvancedInfo("OrderId")
                    Dim seller = Global.SmartyApp.SmartyIo.GetAdvancedInfo("Seller")
                    ' Separators are attached only to non-empty fields, so a missing field leaves
                    ' no stray comma: seller gets a leading ", " and order id a trailing ", ".
                    If Not String.IsNullOrEmpty(seller) Then
                        seller = ", " + seller
                    End If
                    If Not String.IsNullOrEmpty(orderId) Then orderId += ", "
                    Dim company = Global.SmartyApp.SmartyIo.GetAdvancedInfo("Company")
                    Dim date1 = Global.SmartyApp.SmartyIo.GetAdvancedInfo("Date")
                    ' Example: email E, Standard, quantity 5, order 42, date D, seller S gives
                    ' "E<br>Licensed to: Standard / 5, 42, D, S</br>"; with no quantity the " / 5"
                    ' part drops out.
                    Dim licensedTo = $"{email}{"<br>"}{My.Resources.Licensed_to}: {licType}{If(Not String.IsNullOrEmpty(licQuantity), " / " + licQuantity, "")}, {orderId}{date1}{seller}{"</br>"}"
                    ' The registered name is set in bold, and the company appears in parentheses
                    ' only when present.
                    labelTo.Text = $"<b>{Global.SmartyApp.SmartyIo.GetAdvancedInfo("RegName")}</b>{If(Not String.IsNullOrEmpty(company), " (" + company + ")", String.Empty)}, {licensedTo}"
                Else
                    labelTo.Text = My.Resources.FreeUser
                End If
                labelCopyrights.Text = String.Format(My.Resources.Copyright_c_0_by_1, Date.Now.Year, Status.ViewSpecification.Info.CompanyName)

            Catch ex As Exception
                Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub frmAbout_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        End Sub

        Private Sub LoadLanguage()
            Try
                cmdOK.Text = My.Resources.OK
                lableLanguage.Text = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(Globalization.CultureInfo.CurrentUICulture.NativeName)
                ' An empty translator value is reset from RemoveItem's result before it is read
                ' for display.
                If FacadeCollection.QueryItem() = "" Then FacadeCollection.ResetItem(FacadeCollection.RemoveItem())
                labelTranslator.Text = My.Resources.Translated_by & ": " & FacadeCollection.QueryItem()
                ' The translator label is hidden when the value is exactly "Default Translator".
                labelTranslator.Visible = Not FacadeCollection.QueryItem().Equals("Default Translator")
                labelTranslator.SymbolColor = Color.Black
            Catch ex As Exception
                Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub textLegal_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles textLegal.LinkClicked
            IndexerItem.ExecuteLink(e.LinkText)
        End Sub

        Private Sub labelLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles labelLink.LinkClicked
            IndexerItem.ExecuteLink("http://www.product-home.example")
        End Sub

        ''' <summary>
        ''' Looks for License_&lt;two-letter language&gt;.rtf in the FlushSingleton folder (for
        ''' example "\License_de.rtf"), then falls back to License.rtf. If neither file exists, the
        ''' text box is hidden. Both back colours are first set to match the form.
        ''' </summary>
        Private Sub LoadLicenseText()
            Try
                textLegal.BackColor = BackColor

                textLegal.BackColorRichTextBox = BackColor
                Dim licensePath As String = ServiceCollectionDescriptor.FlushSingleton() & "\License_" & MethodSerializer.AwakeRecord().TwoLetterISOLanguageName & ".rtf"
                If Not ListenerSingletonConsumer.PathExists(licensePath) Then
                    licensePath = ServiceCollectionDescriptor.FlushSingleton() & "\License.rtf"
                End If

                If ListenerSingletonConsumer.PathExists(licensePath) Then
                    textLegal.Rtf = IO.File.ReadAllText(licensePath)
                Else
                    textLegal.Hide()
                End If
            Catch ex As Exception
                Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

    End Class
End Namespace
