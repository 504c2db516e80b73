Imports DevComponents.DotNetBar

Namespace AlteRix.Managers
Friend Class InfoAnnotationManager
	Inherits System.Windows.Forms.Form

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' Disabling the button first stops a second click from raising another close request while
        ' CloseForm runs.
        cmdOK.Enabled = False
        AuthenticationAnnotationManager.CloseForm(Me, False)
    End Sub

    Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' Only a Metro style switches the image and title backgrounds to the Metro base color;
            ' other styles keep the colors they already have.
            If StyleManager.IsMetro(StyleManager.Style) Then
                ReflectionImage1.BackColor = StyleManager.MetroColorGeneratorParameters.BaseColor
                labelTitle.BackColor = StyleManager.MetroColorGeneratorParameters.BaseColor
            End If


            LoadLanguage()

            Text = My.Resources.About & " " & Common.Algo.CheckProxy.Info.Title

            LoadLicenseText()

            labelOs.Text = AuthenticationAnnotationManager.CloneCallback()

            labelTitle.Text = Templates.RefGlobal.StartConfiguration()


            ' Detailed owner text is built only when SmartyIo reports a valid license; otherwise
            ' the label shows just the trial caption.
            If SmartyApp.SmartyIo.IsValid() Then
                Dim licName As String
                ' Any license type other than Standard or Lifetime is labelled as the trial
                ' version.
                Select Case SmartyApp.SmartyIo.Type
                    Case SmartyApp.LicenseType.Standard
                        licName = My.Resources.Standard
                    Case SmartyApp.LicenseType.Lifetime
                        licName = My.Resources.Lifetime
                    Case Else
                        licName = My.Resources.Trial_Version
                End Select

                Dim quantity As String = SmartyApp.SmartyIo.GetAdvancedInfo("Quantity")
                Dim email As String = SmartyApp.SmartyIo.GetAdvancedInfo("Email")
                Dim order As String = SmartyApp.SmartyIo.GetAdvancedInfo("OrderId")
                Dim seller As String = SmartyApp.SmartyIo.GetAdvancedInfo("Seller")
                ' Separators are added only to non-empty values, so missing fields leave no stray
                ' commas: order "A1" and seller "Shop" give "A1, <date>, Shop", while both empty
                ' give just the date.
                If Not String.IsNullOrEmpty(seller) Then seller = ", " & seller
                If Not String.IsNullOrEmpty(order) Then order = order & ", "

                Dim company As String = SmartyApp.SmartyIo.GetAdvancedInfo("Company")
                Dim licdate As String = SmartyApp.SmartyIo.GetAdvancedInfo("Date")

                ' Quantity is appended after the license name only when present, e.g. "Standard /
                ' 2"; an empty quantity gives just "Standard".
                Dim authInfo As String = $"{email}{"<br>"}{My.Resources.Licensed_to}: {licName}{If(Not String.IsNullOrEmpty(quantity), " / " & quantity, "")}, {order}{licdate}{seller}{"</br>"}"
                ' Argument 2, the optional " (company)", is placed before argument 1, giving
                ' "<b>Name</b> (Co), email<br>...".
                labelTo.Text = String.Format("<b>{0}</b>{2}, {1}", SmartyApp.SmartyIo.GetAdvancedInfo("RegName"), authInfo, If(Not String.IsNullOrEmpty(company), " (" & company & ")", String.Empty))
            Else
                labelTo.Text = My.Resources.Trial_Version
            End If
            labelCopyrights.Text = String.Format(My.Resources.Copyright_c_0_by_1, DateTime.Now.Year, Common.Algo.CheckProxy.Info.CompanyName)

        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub frmAbout_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
    End Sub

    Private Sub LoadLanguage()
        Try
            cmdOK.Text = My.Resources.OK
            lableLanguage.Text = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(Globalization.CultureInfo.CurrentUICulture.NativeName)

            ' An empty translator name is first computed from ViewAttr(), so the reads below see
            ' the filled-in value.
            If ConfigurationAnnotationManager.InstantiateFactory() = "" Then ConfigurationAnnotationManager.ComputeFactory(ConfigurationAnnotationManager.ViewAttr())

            labelTranslator.Text = My.Resources.Translated_by & ": " & ConfigurationAnnotationManager.InstantiateFactory()

            ' The label is hidden only on an exact, case-sensitive match with "Default
            ' Translator".
            labelTranslator.Visible = Not ConfigurationAnnotationManager.InstantiateFactory().Equals("Default Translator")

            ' The symbol and its color depend on a case-insensitive match of "ukrainian" in the
            ' culture's English name; every other culture gets the other symbol in black.
            If Classes.MessageAnnotationClass.ContainsNoCase(AuthenticationAnnotationManager.VerifyCallback().EnglishName, "ukrainian") Then
                labelTranslator.Symbol = ChrW(61444)
                labelTranslator.SymbolColor = Color.Crimson
            Else
                labelTranslator.SymbolColor = Color.Black
                labelTranslator.Symbol = ChrW(61447)
            End If

        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub textLegal_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles textLegal.LinkClicked
        GlobalAnnotationManager.ExecuteLink(e.LinkText)
    End Sub

    Private Sub ReflectionImage1_Click(sender As Object, e As EventArgs) Handles ReflectionImage1.Click

    End Sub

    Private Sub labelLink_LocationChanged(sender As Object, e As EventArgs) Handles labelLink.LocationChanged

    End Sub

    Private Sub labelLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles labelLink.LinkClicked
        GlobalAnnotationManager.ExecuteLink("http://www.product.example")
    End Sub

    Private Sub LoadLicenseText()
        Try
            textLegal.BackColor = BackColor
            textLegal.BackColorRichTextBox = BackColor
            ' A language-specific file is preferred, e.g. "License_de.rtf" when the two-letter
            ' name is "de". If it is missing, the code falls back to "License.rtf", and if that is
            ' also missing the legal text control is hidden.
            Dim path As String = TokenAnnotationManager.AwakeAttr() & "\License_" & AuthenticationAnnotationManager.VerifyCallback().TwoLetterISOLanguageName & ".rtf"
            If Not Common.CollectionThread.PathExists(path) Then
                path = TokenAnnotationManager.AwakeAttr() & "\License.rtf"
            End If
            If Common.CollectionThread.PathExists(path) Then
                ' The whole file is assigned as RTF; content the control rejects raises an error
                ' that lands in the catch below.
                textLegal.Rtf = IO.File.ReadAllText(path)
            Else
                textLegal.Hide()
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
End Class
End Namespace
