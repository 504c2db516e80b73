' Fills an About dialog when it loads. It styles the controls, sets translated captions and the
' translator line, loads a license RTF file into the legal text box, and builds a licensee line
' from SmartyIo data. The Load handler drives this in order: ApplyTranslate runs before the window
' title is set, and LoadColorScheme runs before the OS, title and licensee labels are filled.
' Load, ApplyTranslate and LoadColorScheme each catch their own exceptions and pass them to the
' same Handle call, so a failure skips only the rest of that method.
Imports System.Globalization
Imports DevComponents.DotNetBar
Imports SmartyApp

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Class FrmAbout

    Public Sub New()
        ' NGBIPJODIDJKHKHDDGMADBJEPAEGOLKENBFK runs before InitializeComponent, so it runs before
        ' any control on the form exists.
        HDFDMLDMJFNNPJHAKPNFMPPGMGDMLLKJIKGP.LPDEOKAILADMOLJIJMOPNDLKFEHAGFPEKLHB.NGBIPJODIDJKHKHDDGMADBJEPAEGOLKENBFK()
        InitializeComponent()
    End Sub

#Region " Translation "
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' A disabled button raises no further Click events, so the form is handed to
        ' GKMKJPMFDMIHGFGGHBKBHIAIKDGBGPNKBDPO only once.
        Me.cmdOK.Enabled = False
        MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.GKMKJPMFDMIHGFGGHBKBHIAIKDGBGPNKBDPO(Me, False)
    End Sub

    Private Sub FrmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.AANMIFEFOOPMANJNMIIBNFFCJANHKLGPPFHI(cmdOK)
            ' Only Metro styles recolor the image and title to the Metro base color; other styles
            ' keep the colors set in the designer.
            If StyleManager.IsMetro(StyleManager.Style) Then
                Me.ReflectionImage1.BackColor = StyleManager.MetroColorGeneratorParameters.BaseColor
                Me.labelTitle.BackColor = StyleManager.MetroColorGeneratorParameters.BaseColor
            End If

            ApplyTranslate()
            Me.Text = My.Resources.About + " " + My.Application.Info.Title

            LoadColorScheme()
            labelOs.Text = MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.HFHACAHLMHGMFFBINDNGKJFAAGNAAKBIGCEC()
            labelTitle.Text = MCKNONJHCBHJPKMKNAJCPJIKIGLIJFKMMNOP.CADECOEEGCADKIJKGDCDAJAKPFFHNDJECAED()

            ' Without a valid license the label shows only the trial text, and none of the license
            ' fields are read.
            If SmartyIo.IsValid() Then
                Dim ticense As String
                ' Any license type other than Standard or Lifetime is shown as the trial version.
                Select Case SmartyIo.Type
                    Case LicenseType.Standard
                        ticense = My.Resources.Standard
                    Case LicenseType.Lifetime
                        ticense = My.Resources.Lifetime
                    Case Else
                        ticense = My.Resources.Trial_Version
                End Select

                Dim quantity As String = SmartyIo.GetAdvancedInfo("Quantity")
                Dim email As String = SmartyIo.GetAdvancedInfo("Email")
                Dim orderId As String = SmartyIo.GetAdvancedInfo("OrderId")
                Dim sellerName As String = SmartyIo.GetAdvancedInfo("Seller")
                ' A separator is added only to a non-empty value, so a missing seller or order id
                ' leaves no stray comma.
                If sellerName <> String.Empty Then
                    sellerName = ", " + sellerName
                End If
                If orderId <> String.Empty Then
                    orderId = orderId + ", "
                End If

                Dim company As String = SmartyIo.GetAdvancedInfo("Company")
                Dim regDate As String = SmartyIo.GetAdvancedInfo("Date")
                ' Example: with email a@b, type Standard, quantity 3, order id 42, date R and
                ' seller S, the text is "a@b<br>Licensed to: Standard / 3, 42, R, S</br>", where
                ' "Licensed to" comes from the resource.
                Dim emailInfo As String = String.Format("{3}{6}{2}: {1}{0}, {4}{5}{8}{7}", If(quantity <> String.Empty, " / " + quantity, ""), ticense, My.Resources.Licensed_to, email, orderId, regDate, "<br>", "</br>", sellerName)
                ' The registered name is wrapped in bold tags, followed by the company in
                ' parentheses when it is non-empty, then a comma and the line built above.
                Me.labelTo.Text = String.Format("<b>{0}</b>{2}, {1}", SmartyIo.GetAdvancedInfo("RegName"), emailInfo, If(company <> String.Empty, " (" + company + ")", String.Empty))
            Else
                Me.labelTo.Text = My.Resources.Trial_Version
            End If

            Me.labelCopyrights.Text = String.Format(My.Resources.Copyright_c_0_by_1, DateTime.Now.Year, My.Application.Info.CompanyName)

        Catch exception As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(exception)
        End Try
    End Sub

    Private Sub FrmAbout_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

    End Sub

    Private Sub ApplyTranslate()
        Try
            Me.cmdOK.Text = My.Resources.OK
            Me.lableLanguage.Text = CultureInfo.CurrentCulture.TextInfo.ToTitleCase(CultureInfo.CurrentUICulture.NativeName)

            ' When PKKAKLHHOOMJHGNJACINPGGPFHEEHJGCBJIK returns an empty string, it is first set
            ' from PLLAHBILKCGGCPFFDOJMKAHAKKMFAKHFKPFJ, so the label below reads the updated
            ' value.
            If AEEFCMMHHJHIKEFIICCAFDPCNCOACAONLGIC.PKKAKLHHOOMJHGNJACINPGGPFHEEHJGCBJIK() = [String].Empty Then
                AEEFCMMHHJHIKEFIICCAFDPCNCOACAONLGIC.KBHKMLCABKNIMMPCMHODHOLKFLNPLKFHEPJL(AEEFCMMHHJHIKEFIICCAFDPCNCOACAONLGIC.PLLAHBILKCGGCPFFDOJMKAHAKKMFAKHFKPFJ())
            End If
            labelTranslator.Text = My.Resources.Translated_by + ": " + AEEFCMMHHJHIKEFIICCAFDPCNCOACAONLGIC.PKKAKLHHOOMJHGNJACINPGGPFHEEHJGCBJIK()
            ' String.Equals is ordinal and case-sensitive, so the label is hidden only for an
            ' exact match of "Default Translator".
            labelTranslator.Visible = AEEFCMMHHJHIKEFIICCAFDPCNCOACAONLGIC.PKKAKLHHOOMJHGNJACINPGGPFHEEHJGCBJIK().Equals("Default Translator") = False

            ' The symbol and its color depend on what BLJGCCEDINPDOHOIJAGEMPAICAJOFMCDENDA returns
            ' for the culture's English name and "ukrainian".
            If AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BLJGCCEDINPDOHOIJAGEMPAICAJOFMCDENDA(MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.PMOHDJAANPBHEPMDJJLGIJPNMBDENHBJELGC().EnglishName, "ukrainian") Then
                Me.labelTranslator.Symbol = ChrW(&HF004)
                Me.labelTranslator.SymbolColor = Color.Crimson
            Else
                Me.labelTranslator.SymbolColor = Color.Black
                Me.labelTranslator.Symbol = ChrW(&HF007)
            End If

        Catch exception As System.Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(exception)
        End Try
    End Sub

#End Region
#Region " Description "

    Private Sub textLegal_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles textLegal.LinkClicked
        ' Links in the legal text and labelLink both open their target through the same
        ' PBIIGIFFDCPLNMCNAMIDDLAOHNMIMNEKHEDL call.
        HFJLHGOCDPIJNBIPMMPHKBBJFKDKHMCDLFKA.PBIIGIFFDCPLNMCNAMIDDLAOHNMIMNEKHEDL(e.LinkText)
    End Sub

    Private Sub ReflectionImage1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReflectionImage1.Click
    End Sub

    Private Sub labelLink_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles labelLink.LocationChanged
    End Sub

    Private Sub labelLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles labelLink.LinkClicked
        HFJLHGOCDPIJNBIPMMPHKBBJFKDKHMCDLFKA.PBIIGIFFDCPLNMCNAMIDDLAOHNMIMNEKHEDL("http://www.vendor.example")
    End Sub

    Private Sub LoadColorScheme()
        Try
            ' Both back colors are set to the form's color so the legal text blends into the
            ' dialog.
            Me.textLegal.BackColor = Me.BackColor
            Me.textLegal.BackColorRichTextBox = Me.BackColor
            ' The language-specific file is tried first; for a culture whose two-letter code is
            ' de, this is the folder path followed by \License_de.rtf.
            Dim legalPath As String = HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.LGALBGPDNCFLHCEAJBLGDBCAFBDILDAHFODI() + "\License_" + MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.PMOHDJAANPBHEPMDJJLGIJPNMBDENHBJELGC().TwoLetterISOLanguageName + ".rtf"
            ' If the language-specific file is not found, the plain License.rtf in the same folder
            ' is used. If that is also missing, the legal box is hidden.
            If Not NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG(legalPath) Then
                legalPath = HOKNKEOBMCNHJKCILFFJPCFPKOJPMIMGHHNH.LGALBGPDNCFLHCEAJBLGDBCAFBDILDAHFODI() + "\License.rtf"
            End If
            If NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG(legalPath) Then
                Me.textLegal.Rtf = IO.File.ReadAllText(legalPath)
            Else
                Me.textLegal.Hide()
            End If
        Catch exception As System.Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(exception)
        End Try
    End Sub

#End Region

End Class
End Namespace
