' Builds two kinds of HTML report, and writes each one beside a companion "_files" folder that
' holds the images the report shows. The first report lists many programs in a table with one
' striped row each. Each row has a 32-pixel icon beside the program name, and cells that the URL
' check accepts become links. The second report lists the analysis results of one program, and
' each row is marked by a registry, service or file icon. Both follow the same path: create the
' files folder, save the images into it, add a header from GetReportHeader, add header and body
' cells from GetHeaderCell and GetCell, then pass the text to SaveReport.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports System.Text
Imports AlteRix

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Friend Module LJOAAHFLDHOEOOCDMNGJFLDMGAKBBKPDJLDD
    Public LIBLKECILMCMOPEGMFGLLHFICNENKFDCCAOH As Boolean

    ''' <summary>
    ''' Writes one row per entry of apps, in list order. Each row's icon is saved under its row
    ''' number, as 0.png, 1.png and so on, and overwrites any file of that name left by an earlier
    ''' report to the same path.
    ''' </summary>
    Public Sub HAJGGLHKKKOAPCBHEHCMCAHCJBDGNJIABNOL(ByVal reportPath As String, ByVal title As String, ByVal columns() As BrightIdeasSoftware.OLVColumn, ByVal apps As List(Of EPJGMHMHNGFDFNACEOEOKHNMJILEHJIMIOCG.KJFHKCDJCGLIHNMMNFBGPHENPKKGNCIOHLPL))
        Dim filesFolder = GetReportFilesFolder(reportPath)

        ' The image saved as soft.png is the fallback for any program whose Icon32 is Nothing. It
        ' is written once and shared by all such rows.
        Dim defaultIconPath = filesFolder + "\soft.png"
        GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("apps", GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.Size32).Save(defaultIconPath, ImageFormat.Png)

        Dim logoPath = filesFolder + "\logo.png"
        ' The logo is resized to a square whose side is the value returned for 48, then saved as
        ' logo.png, the path the header displays.
        Dim logoSize = GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.IEIIKGOKNKIJDMPLGOEBOFFAHDJNFCGPMIPL(48)
        OHNMAEJAIOLEOBCDKJCBJPKLJIFFJEGEHLOL.OEIFAGGCFJIMIENJDOGKHBBDDOFELABCMDJB(My.Resources.logo_128_72, New Size(logoSize, logoSize)).Save(logoPath, ImageFormat.Png)

        Dim html = New StringBuilder()
        html.AppendLine(GetReportHeader(title, logoPath))

        html.AppendLine("<table border=""0"" style=""font-family:Courier New;font-size:14px"">")
        html.AppendLine("<tr>")
        ' Header cells skip indices 5 and 6, the same indices the body loop skips, so header and
        ' data columns line up.
        For Each column In columns.Where(Function(col) col.Index <> 5 AndAlso col.Index <> 6)
            Dim headerWidth = GetColumnWidth(column.Index)
            html.AppendLine(GetHeaderCell(column.Text, headerWidth))
        Next

        Dim rowIndex = 0
        For Each app In apps
            Dim rowColor = "#FAFAFA"
            ' Even rows are white and odd rows light grey: row 0 is #FFFFFF, row 1 is #FAFAFA, row
            ' 2 is #FFFFFF again.
            If rowIndex Mod 2 = 0 Then
                rowColor = "#FFFFFF"
            End If

            html.AppendLine(String.Format("<tr style=""background-color:{0}"">", rowColor))

            Dim iconPath = filesFolder + "\" + rowIndex.ToString + ".png"

            If app.Icon32 IsNot Nothing Then
                app.Icon32.Save(iconPath, ImageFormat.Png)
            Else
                iconPath = defaultIconPath
            End If

            ' The name cell takes column 0's place. Its fixed 25% width matches GetColumnWidth(0),
            ' and it carries the icon at 32 pixels wide.
            html.AppendLine(GetCell(WebUtility.HtmlEncode(app.Name), "25%", iconPath, 32))

            ' Column 0 is skipped here because its value is already shown in the name cell above.
            For Each column In columns.Where(Function(col) col.Index <> 0 AndAlso col.Index <> 5 AndAlso col.Index <> 6)
                Dim cellWidth = GetColumnWidth(column.Index)

                Dim cellText = column.GetStringValue(app)

                ' Text that the check accepts becomes a link that opens in a new tab. The href
                ' keeps the full text, while the visible text is cut to 20 characters plus "...",
                ' so a 30-character value shows only its first 20 characters. Both parts are
                ' HTML-encoded, and so is plain text in the other branch.
                If AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.LFJLEBANPFDNFOGJMEPKCHOELOECJINMEGNH(cellText) Then
                    Dim linkText = cellText
                    If linkText.Length > 20 Then
                        linkText = linkText.Substring(0, 20) + "..."
                    End If
                    cellText = String.Format("<a href=""{0}"" target=""_blank"">{1}</a>", WebUtility.HtmlEncode(cellText), WebUtility.HtmlEncode(linkText))
                Else
                    cellText = WebUtility.HtmlEncode(cellText)
                End If

                html.AppendLine(GetCell(cellText, cellWidth))
            Next

            html.AppendLine("</tr>")
            rowIndex += 1
        Next

        SaveReport(reportPath, html.ToString())
    End Sub

    ''' <summary>
    ''' Needs at least three columns, because the header reads columns(0) to columns(2) directly;
    ''' fewer throws IndexOutOfRangeException. The three type icons are saved at 24 pixels. The
    ''' program's own icon, or the logo when it has none, heads the page at 32 pixels wide.
    ''' </summary>
    Public Sub PMGNKEABMBCBDHEKKNCMPAAIFOHMPDCGLHLA(ByVal reportPath As String, ByVal app As SmartyApp, ByVal columns() As BrightIdeasSoftware.OLVColumn, ByVal results() As AnalyzeResult)
        Dim filesFolder = GetReportFilesFolder(reportPath)
        Dim registryIconPath = filesFolder + "\reg.png"
        GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("tools_reg_backup", GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.Size24).Save(registryIconPath, ImageFormat.Png)

        Dim fileIconPath = filesFolder + "\file.png"
        GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("analyze_folder", GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.Size24).Save(fileIconPath, ImageFormat.Png)

        Dim serviceIconPath = filesFolder + "\service.png"
        GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("analyze_services", GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.Size24).Save(serviceIconPath, ImageFormat.Png)

        Dim appIconPath = filesFolder + "\app.png"

        If app.HasIcon Then
            app.Icon32.Save(appIconPath, ImageFormat.Png)
        Else
            ' Without a program icon, the product logo is saved in the files folder and shown instead.
            appIconPath = filesFolder + "\logo.png"
            Dim logoSize = GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.IEIIKGOKNKIJDMPLGOEBOFFAHDJNFCGPMIPL(48)
            OHNMAEJAIOLEOBCDKJCBJPKLJIFFJEGEHLOL.OEIFAGGCFJIMIENJDOGKHBBDDOFELABCMDJB(My.Resources.logo_128_72, New Size(logoSize, logoSize)).Save(appIconPath, ImageFormat.Png)
        End If

        Dim html = New StringBuilder()
        html.AppendLine(GetReportHeader(app.Name, appIconPath, 32))

        html.AppendLine("<table border=""0"" style=""font-family:Courier New;font-size:14px"">")
        html.AppendLine("<tr>")
        html.AppendLine(GetHeaderCell(columns(0).Text, "50%"))
        html.AppendLine(GetHeaderCell(columns(1).Text, "20%"))
        html.AppendLine(GetHeaderCell(columns(2).Text, "30%"))
        html.AppendLine("</tr>")

        ' LINQ's OrderBy is stable, so the second sort orders results by their text, and results
        ' with equal text stay grouped by type name.
        For Each result In results.OrderBy(Function(r) r.GetType().ToString).OrderBy(Function(r) r.ToString)
            Dim isRegistry = TypeOf result Is RegistryResult
            Dim isService = TypeOf result Is ServiceResult

            ' Results that are neither RegistryResult nor ServiceResult fall back to the file
            ' icon.
            Dim iconPath = fileIconPath

            If isRegistry Then
                iconPath = registryIconPath
            ElseIf isService Then
                iconPath = serviceIconPath
            End If

            html.AppendLine("<tr>")

            For Each column In columns
                ' Body widths are 60%, 10% and 30% for indices 0, 1 and 2, and 60% for any other
                ' index. These differ from the 50/20/30 split used in the header.
                Dim cellWidth = "60%"

                Select Case column.Index
                    Case 1
                        cellWidth = "10%"
                    Case 2
                        cellWidth = "30%"
                End Select

                ' iconPath is cleared at the first column whose index is above 0, so that column
                ' and every later one in the row has no image. With columns in index order, only
                ' the index-0 cell shows the type icon.
                If column.Index > 0 Then

                    iconPath = String.Empty
                End If

                html.AppendLine(GetCell(WebUtility.HtmlEncode(column.GetStringValue(result)), cellWidth, iconPath, 24))
            Next

            html.AppendLine("</tr>")
        Next

        SaveReport(reportPath, html.ToString())
    End Sub

    ''' <summary>
    ''' Maps a column index to a CSS width. Indices 4, 5 and 6, and any index outside 0 to 8, get
    ''' 5%. So in the program list, the shown columns 0 to 4, 7 and 8 get 25, 20, 20, 20, 5, 10 and
    ''' 15 percent.
    ''' </summary>
    Private Function GetColumnWidth(ByVal columnIndex As Integer) As String
        Dim width As String

        Select Case columnIndex
            Case 0
                width = "25%"
            Case 1
                width = "20%"
            Case 2
                width = "20%"
            Case 3
                width = "20%"
            Case 4
                width = "5%"
            Case 5
                width = "5%"
            Case 6
                width = "5%"
            Case 7
                width = "10%"
            Case 8
                width = "15%"

            Case Else
                width = "5%"
        End Select

        Return width
    End Function

    ''' <summary>
    ''' Returns the page head and a title table, with the logo image floated left of the encoded
    ''' title. An empty or omitted logoPath falls back to report_files/logo.png. logoWidth sets the
    ''' image width in pixels and is 48 unless given.
    ''' </summary>
    Private Function GetReportHeader(ByVal title As String, Optional ByVal logoPath As String = "", Optional ByVal logoWidth As Integer = 48) As String
        Dim header = New StringBuilder()

        header.AppendLine("<head>")
        header.AppendLine("<meta charset=""UTF-8"">")
        header.AppendLine("<body bgcolor = ""#FFFFFF"">")
        header.AppendLine("<title>" + My.Resources.Report + "</title>")
        header.AppendLine("</head>")

        header.AppendLine("<body>")

        header.AppendLine("<table style=""border-collapse: collapse"" border=""0"" width=""100%"" id=""table2"">")
        header.AppendLine("<tr>")
        header.AppendLine(String.Format("<td><b><font face=""{0}"" size=""6"" color=""#3380cc"">", "Courier New"))

        If String.IsNullOrEmpty(logoPath) Then
            logoPath = "report_files/logo.png"
        End If

        header.AppendLine(String.Format("<img src=""{0}"" width=""{1}"" height=""auto"" style=""float:left;margin-right: 15px""></font></b><p style=""margin-top: 10px"">", logoPath, logoWidth))

        header.AppendLine(String.Format("<b><font face=""{0}"" size=""5"" color=""#3380cc"">{1}</font></b>", "Courier New", WebUtility.HtmlEncode(title)))
        header.AppendLine(String.Format("<br><font face=""{0}"" size=""2""><a href=""http://www.product.example"">www.product.example</a></font>", "Courier New"))
        header.AppendLine("</tr>")

        header.AppendLine("</table>")

        Return header.ToString()
    End Function

    ''' <summary>
    ''' Builds the folder name from the report path's parent folder, then the file name without
    ''' extension, then "_files". For example, if those come back as C:\out and list, the folder is
    ''' C:\out\list_files. It is created only when the existence check fails.
    ''' </summary>
    Private Function GetReportFilesFolder(ByVal reportPath As String) As String
        Dim parentFolder = NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.CPNLDNKBAKEJHNHEKCAPPBKAFIJNJAMHPNOG(reportPath, False)

        Dim fileName As String
        Dim withoutExtension = True
        fileName = NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.CKNJMNJNABNLAJAENBJOOENCAMCAIBEIILHP(reportPath, withoutExtension)

        Dim folder = parentFolder + "\" + fileName + "_files"

        If Not NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG(folder) Then
            IO.Directory.CreateDirectory(folder)
        End If

        Return folder
    End Function

    ''' <summary>
    ''' Header cells use a fixed bold red-orange font. The text goes in unchanged, with no HTML
    ''' encoding here.
    ''' </summary>
    Private Function GetHeaderCell(ByVal text As String, ByVal width As String) As String
        Return String.Format("<th style=""text-align:left;width:{4};background-color:#FFFFFF""><b><font face=""{0}"" color=""{2}""  size=""{1}"">{3}</b></th>", "Courier New", 4, "#FF3300", text, width)
    End Function

    ''' <summary>
    ''' When an image path is given, the image floats left of the text inside the same cell. Text is
    ''' not encoded here, which lets the program list pass in ready-made link markup.
    ''' </summary>
    Private Function GetCell(ByVal text As String, ByVal width As String, Optional ByVal imagePath As String = "", Optional ByVal imageWidth As Integer = 32) As String
        Dim image As String = String.Empty

        If Not String.IsNullOrEmpty(imagePath) Then
            image = String.Format("<img src=""{0}""  width=""{1}"" height=""auto"" style=""float:left""><p style=""margin-top: 10px"">", imagePath, imageWidth)
        End If

        Return String.Format("<td style=""text-align:left;vertical-align:middle;width:{0}"">{1} {2}</td>", width, image, text)
    End Function

    ''' <summary>
    ''' A path that does not end in .html, in any letter case, gets that extension, so report
    ''' becomes report.html and Report.HTML is kept. An existing file is overwritten, and the path
    ''' is passed on only when the existence check confirms the file.
    ''' </summary>
    Private Sub SaveReport(ByVal path As String, ByVal html As String)
        If Not path.EndsWith(".html", StringComparison.InvariantCultureIgnoreCase) Then
            path += ".html"
        End If

        IO.File.WriteAllText(path, html)

        If NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG(path) Then
            HFJLHGOCDPIJNBIPMMPHKBBJFKDKHMCDLFKA.PBIIGIFFDCPLNMCNAMIDDLAOHNMIMNEKHEDL(path)
        End If
    End Sub
End Module
End Namespace
