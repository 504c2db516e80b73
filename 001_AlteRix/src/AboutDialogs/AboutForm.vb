' Fills the about dialog when it loads. It tints the header for Metro styles, then sets localized
' captions and the translator credit, loads a license RTF that matches the UI culture, and builds
' an HTML registration summary from the license fields. LoadLanguage and LoadLicenseText each
' catch and log their own exceptions, so a failure in either does not stop the rest of the load.
' Link clicks go to SmartyNet.ExecuteLink, and OK closes the form through ShellHelper.
Imports DevComponents.DotNetBar
Imports SmartyApp
Imports AlteRix
Imports AppCore
Imports ErrorHandling

Namespace AboutDialogs
Friend Class AboutForm

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' Disabling the button first stops a second click from asking to close the form again
        ' while it is already closing.
        cmdOK.Enabled = false
        ShellHelper.CloseForm(Me, False)
    End Sub

    Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            If StyleManager.IsMetro(StyleManager.Style) Then
                ReflectionImage1.BackColor = StyleManager.MetroColorGeneratorParameters.BaseColor
                labelTitle.BackColor = StyleManager.MetroColorGeneratorParameters.BaseColor
            End If
            ' Any exception in this step is handled inside LoadLanguage, so the title, license
            ' text and registration details still load.
            LoadLanguage()
            Me.Text = My.Resources.About & " " & My.Application.Info.Title
            LoadLicenseText()

            labelOs.Text = ShellHelper.OsName

            labelTitle.Text = VersionInfo.CurrentVersion
            ' When the license check fails, none of the advanced fields are read and the label
            ' shows only the free-user text.
            If SmartyIo.IsValid() Then
                Dim licenseName As String
                ' Any license type other than Standard or Lifetime is shown with the trial
                ' caption.
                Select Case SmartyIo.Type
                    Case LicenseType.Standard
                        licenseName = My.Resources.Standard
                    Case LicenseType.Lifetime
                        licenseName = My.Resources.Lifetime
                    Case Else
                        licenseName = My.Resources.Trial_Version
                End Select
                ' Each optional field becomes an empty string or is wrapped with its own
                ' separator, so missing values leave no stray commas. For example, Quantity "5",
                ' OrderId "A1", Date "D" and an empty Seller give "Licensed to: Standard / 5, A1,
                ' D".
                Dim um As String = SmartyIo.GetAdvancedInfo("Quantity")
                Dim uemail As String = SmartyIo.GetAdvancedInfo("Email")
                Dim uorderid = SmartyIo.GetAdvancedInfo("OrderId")
                If String.IsNullOrEmpty(uorderid)
                    uorderid= ""
                Else
                    uorderid= uorderid & ", "
                End If
                Dim useller = SmartyIo.GetAdvancedInfo("Seller")
                If String.IsNullOrEmpty(useller)
                    useller= ""
                Else
                    useller= ", " & useller
                End If
                Dim uCompany As String = SmartyIo.GetAdvancedInfo("Company")
                Dim udate As String = SmartyIo.GetAdvancedInfo("Date")
                Dim umv As String = $"{uemail}<br>{My.Resources.Licensed_to}: {licenseName}{If(String.IsNullOrEmpty(um), "", " / " & um)}, {uorderid}{udate}{useller}</br>"
                ' With an empty Company, the name is followed directly by ", " and then the email
                ' and license line.
                Dim ucompanyHtml As String = $"{If(String.IsNullOrEmpty(uCompany), "", " (" & uCompany & ")")}, {umv}"
                labelTo.Text = $"<b>{SmartyIo.GetAdvancedInfo("RegName")}</b>{ucompanyHtml}"
            Else
                labelTo.Text = My.Resources.FreeUser
            End If
            ' The year comes from the current clock, so it is the year in which the dialog is
            ' opened.
            labelCopyrights.Text = String.Format(My.Resources.Copyright_c_0_by_1, DateTime.Now.Year, My.Application.Info.CompanyName)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub frmAbout_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
    End Sub

    Private Sub LoadLanguage()
        Try
            cmdOK.Text = My.Resources.OK
            lableLanguage.Text = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(Globalization.CultureInfo.CurrentUICulture.NativeName)
            ' This writes the not-available message back into SmartyLang, so later readers of
            ' TranslatorName also see the replacement.
            If SmartyLang.TranslatorName = "" Then
                SmartyLang.TranslatorName = SmartyLang.NaMessage
            End If
            labelTranslator.Text = My.Resources.Translated_by & ": " & SmartyLang.TranslatorName
            ' The label is hidden only when the name exactly equals "Default Translator".
            labelTranslator.Visible = (Not SmartyLang.TranslatorName.Equals("Default Translator"))
            labelTranslator.SymbolColor = Color.Black

            LabelX1.Text = String.Format(My.Resources.SpecialThanks, "Jordan Sample")

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub textLegal_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles textLegal.LinkClicked
        SmartyNet.ExecuteLink(e.LinkText)
    End Sub

    Private Sub labelLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles labelLink.LinkClicked
        SmartyNet.ExecuteLink("http://www.vendor-home.example")
    End Sub

    Private Sub LoadLicenseText()
        Try
            textLegal.BackColor = Me.BackColor
            textLegal.BackColorRichTextBox = Me.BackColor
            ' Looks first for a culture-specific file such as License_de.rtf for a German UI, then
            ' falls back to License.rtf. If neither file exists, the legal text box is hidden.
            Dim licensePath = SmartySettings.AppDirectory & "\License_" & ShellHelper.CurrentUiCulture.TwoLetterISOLanguageName & ".rtf"
            If Not SmartyFiles.PathExists(licensePath) Then
                licensePath = SmartySettings.AppDirectory & "\License.rtf"
            End If
            If SmartyFiles.PathExists(licensePath) Then
                textLegal.Rtf = IO.File.ReadAllText(licensePath)
            Else
                textLegal.hide()
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

End Class
End Namespace
