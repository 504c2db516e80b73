' Writes HTML reports to disk and opens them: one lists applications with their icons, and the
' other lists analysis results for a single application. Both public methods first create a
' "<name>_files" folder beside the report and save PNG icons into it. They then build the page in
' a StringBuilder with GetHeader, GetHtmlHeaderCell and GetHtmlCell, and hand the text to
' SaveAndOpen. Images are referenced by the paths they were saved to, so the page shows them only
' while that folder stays in place.
Imports System.IO
Imports System.Net
Imports System.Text
Imports BrightIdeasSoftware
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Producers
Imports AlteRix.Properties
Imports AlteRix.Serialization
Imports AlteRix.Strategies

Namespace AlteRix.Descriptors
Friend Module IdentifierSerializer
    Public _CustomerSerializer As Boolean

    ''' <summary>
    ''' Columns with index 5 and 6 are left out of both the header row and the data rows. Column 0
    ''' is rendered separately as the name cell, together with the app icon.
    ''' </summary>
    Public Sub AppsToHtmlFile(pathToFile As String, reportDescription As String, columns As OLVColumn(), apps As List(Of StatusWrapper))
        Dim reportFilesDirectory = GetReportFilesDirectory(pathToFile)

        Dim unknownIconPath = reportFilesDirectory & "\soft.png"
        ' Shared fallback icon for any app whose Icon32 is Nothing, written once before the rows.
        ThreadDeSerializer.GetImage("apps", OLECMDEXECOPT.Size32).Save(unknownIconPath, Imaging.ImageFormat.Png)

        Dim headerIconPath = reportFilesDirectory & "\logo.png"
        ' The saved logo's pixel size comes from ScaleIntToCurrentDpi(48), while GetHeader still
        ' displays it at width 48.
        Dim logoWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(48)
        BridgeSingletonProducer.ResizeImage(My.Resources.logo_128_72, New Size(logoWidth, logoWidth)).Save(headerIconPath, Imaging.ImageFormat.Png)

        Dim sb As New StringBuilder
        sb.AppendLine(GetHeader(reportDescription, headerIconPath))
        sb.AppendLine("<table border=""0"" style=""font-family:Courier New;font-size:14px"">")
        sb.AppendLine("<tr>")

        For Each column In columns.Where(Function(c) c.Index <> 5 AndAlso c.Index <> 6)
            Dim width = GetAppsListColumnWidth(column.Index)
            sb.AppendLine(GetHtmlHeaderCell(column.Text, width))
        Next

        Dim index = 0
        For Each app In apps
            ' Rows alternate colour by position: indexes 0, 2, 4 get #FFFFFF and odd indexes get
            ' #FAFAFA.
            Dim backColor = "#FAFAFA"
            If index Mod 2 = 0 Then
                backColor = "#FFFFFF"
            End If
            sb.AppendLine(String.Format("<tr style=""background-color:{0}"">", backColor))
            ' Each icon file is named after its row index (0.png, 1.png, ...), so the names stay
            ' distinct within one report.
            Dim iconPath = reportFilesDirectory & "\" & index.ToString & ".png"

            If app.Icon32 IsNot Nothing Then
                app.Icon32.Save(iconPath, Imaging.ImageFormat.Png)
            Else
                iconPath = unknownIconPath
            End If

            sb.AppendLine(GetHtmlCell(WebUtility.HtmlEncode(app.Name), "25%", iconPath, 32))

            For Each column In columns.Where(Function(c) c.Index <> 0 AndAlso c.Index <> 5 AndAlso c.Index <> 6)
                Dim width = GetAppsListColumnWidth(column.Index)
                Dim text = column.GetStringValue(app)
                ' A web link becomes an anchor whose visible text is cut to 20 characters plus
                ' "..." while the href keeps the full encoded URL; e.g. a 35-character URL shows
                ' only its first 20 characters.
                If Not MappingItemStrategy.IsWebLink(text) Then
                    sb.AppendLine(GetHtmlCell(WebUtility.HtmlEncode(text), width))
                Else
                    Dim newText = text
                    If newText.Length > 20 Then
                        newText = newText.Substring(0, 20) & "..."
                    End If
                    sb.AppendLine(GetHtmlCell(String.Format("<a href=""{0}"" target=""_blank"">{1}</a>", WebUtility.HtmlEncode(text), WebUtility.HtmlEncode(newText)), width))
                End If
            Next

            sb.AppendLine("</tr>")
            index += 1
        Next

        SaveAndOpen(pathToFile, sb.ToString)
    End Sub

    ''' <summary>
    ''' Expects at least three columns, because the header reads columns 0 to 2 directly; the data
    ''' rows then use every column.
    ''' </summary>
    Public Sub ResultsToHtmlFile(pathToFile As String, app As SmartyApp, columns() As OLVColumn, results() As AnalyzeResult)
        Dim reportFilesDirectory = GetReportFilesDirectory(pathToFile)

        Dim regIconPath = reportFilesDirectory & "\reg.png"
        ThreadDeSerializer.GetImage("tools_reg_backup", OLECMDEXECOPT.Size24).Save(regIconPath, Imaging.ImageFormat.Png)

        Dim fileIconPath = reportFilesDirectory & "\file.png"
        ThreadDeSerializer.GetImage("analyze_folder", OLECMDEXECOPT.Size24).Save(fileIconPath, Imaging.ImageFormat.Png)

        Dim serviceIconPath = reportFilesDirectory & "\service.png"
        ThreadDeSerializer.GetImage("analyze_services", OLECMDEXECOPT.Size24).Save(serviceIconPath, Imaging.ImageFormat.Png)

        Dim appIconPath = reportFilesDirectory & "\app.png"
        If app.HasIcon Then
            app.Icon32.Save(appIconPath, Imaging.ImageFormat.Png)
        Else
            ' Without an icon the logo is written to the report folder and shown instead.
            appIconPath = reportFilesDirectory & "\logo.png"
            Dim logoWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(48)
            BridgeSingletonProducer.ResizeImage(My.Resources.logo_128_72, New Size(logoWidth, logoWidth)).Save(appIconPath, Imaging.ImageFormat.Png)
        End If

        Dim sb As New StringBuilder
        sb.AppendLine(GetHeader(app.Name, appIconPath, 32))
        sb.AppendLine("<table border=""0"" style=""font-family:Courier New;font-size:14px"">")
        sb.AppendLine("<tr>")
        sb.AppendLine(GetHtmlHeaderCell(columns(0).Text, "50%"))
        sb.AppendLine(GetHtmlHeaderCell(columns(1).Text, "20%"))
        sb.AppendLine(GetHtmlHeaderCell(columns(2).Text, "30%"))
        sb.AppendLine("</tr>")

        ' The second OrderBy makes ToString the primary key; because LINQ ordering is stable, the
        ' type name only breaks ties between results with equal text.
        For Each result In results.OrderBy(Function(r) r.GetType().ToString).OrderBy(Function(r) r.ToString)
            Dim isRegResult = TypeOf result Is RegistryResult
            Dim isServiceResult = TypeOf result Is ServiceResult
            ' Results that are neither registry nor service results keep the file icon.
            Dim iconPath = fileIconPath
            If isRegResult Then
                iconPath = regIconPath
            ElseIf isServiceResult Then
                iconPath = serviceIconPath
            End If

            sb.AppendLine("<tr>")
            For Each column In columns
                Dim width = "60%"
                ' Index 0, and any index other than 1 or 2, falls back to 60%.
                Select Case column.Index
                    Case 1
                        width = "10%"
                    Case 2
                        width = "30%"
                End Select

                ' Once a column with index above 0 is reached, the icon is cleared for the rest of
                ' the row; with columns in order 0, 1, 2, only the first cell shows it.
                If column.Index > 0 Then iconPath = String.Empty

                sb.AppendLine(GetHtmlCell(WebUtility.HtmlEncode(column.GetStringValue(result)), width, iconPath, 24))
            Next
            sb.AppendLine("</tr>")
        Next

        SaveAndOpen(pathToFile, sb.ToString)
    End Sub

    ''' <summary>
    ''' Any index not listed, such as 12, keeps the 5% default, the same width as indexes 4, 5 and
    ''' 6.
    ''' </summary>
    Private Function GetAppsListColumnWidth(columnIndex As Integer) As String
        Dim width = "5%"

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
        End Select

        Return width
    End Function

    ''' <summary>
    ''' An empty icon path falls back to the relative path report_files/logo.png. The description is
    ''' encoded, and headerImageWidth sets the displayed width in pixels: 48 by default, 32 from
    ''' ResultsToHtmlFile.
    ''' </summary>
    Private Function GetHeader(reportDescription As String, Optional pathToIcon As String = "", Optional headerImageWidth As Integer = 48) As String
        Dim sb As New StringBuilder
        sb.AppendLine("<head>")
        sb.AppendLine("<meta charset=""UTF-8"">")
        sb.AppendLine("<body bgcolor = ""#FFFFFF"">")
        sb.AppendLine("<title>" & My.Resources.Report & "</title>")
        sb.AppendLine("</head>")
        sb.AppendLine("<body>")

        sb.AppendLine("<table style=""border-collapse: collapse"" border=""0"" width=""100%"" id=""table2"">")
        sb.AppendLine("<tr>")
        sb.AppendLine(String.Format("<td><b><font face=""{0}"" size=""6"" color=""#3380cc"">", "Courier New"))

        If String.IsNullOrEmpty(pathToIcon) Then pathToIcon = "report_files/logo.png"

        sb.AppendLine(String.Format("<img src=""{0}"" width=""{1}"" height=""auto"" style=""float:left;margin-right: 15px""></font></b><p style=""margin-top: 10px"">", pathToIcon, headerImageWidth))
        sb.AppendLine(String.Format("<b><font face=""{0}"" size=""5"" color=""#3380cc"">{1}</font></b>", "Courier New", WebUtility.HtmlEncode(reportDescription)))
        sb.AppendLine(String.Format("<br><font face=""{0}"" size=""2""><a href=""http://www.vendor-site.example"">www.vendor-site.example</a></font>", "Courier New"))
        sb.AppendLine("</tr>")
        sb.AppendLine("</table>")

        Return sb.ToString
    End Function

    Private Function GetReportFilesDirectory(reportFilePath As String) As String
        Dim folder = ListenerSingletonConsumer.GetPath(reportFilePath, False)
        Dim fileName = ListenerSingletonConsumer.GetFileName(reportFilePath, True)
        Dim filesDirectory = folder & "\" & fileName & "_files"

        If Not ListenerSingletonConsumer.PathExists(filesDirectory) Then
            Directory.CreateDirectory(filesDirectory)
        End If

        Return filesDirectory
    End Function

    Private Function GetHtmlHeaderCell(text As String, width As String) As String
        ' Placeholders: {0} font face, {1} font size 4, {2} colour, {3} text and {4} width; the
        ' text is inserted without encoding.
        Return String.Format("<th style=""text-align:left;width:{4};background-color:#FFFFFF""><b><font face=""{0}"" color=""{2}""  size=""{1}"">{3}</b></th>", "Courier New", 4, "#FF3300", text, width)
    End Function

    ''' <summary>
    ''' When image is given, an img tag at the chosen width precedes the text. The text goes in
    ''' unchanged, so callers encode it or pass built markup such as an anchor.
    ''' </summary>
    Private Function GetHtmlCell(text As String, width As String, Optional image As String = "", Optional cellImageWidth As Integer = 32) As String
        Dim imgTag = String.Empty
        If Not String.IsNullOrEmpty(image) Then
            imgTag = String.Format("<img src=""{0}""  width=""{1}"" height=""auto"" style=""float:left""><p style=""margin-top: 10px"">", image, cellImageWidth)
        End If
        Return String.Format("<td style=""text-align:left;vertical-align:middle;width:{0}"">{1} {2}</td>", width, imgTag, text)
    End Function

    Private Sub SaveAndOpen(pathToFile As String, reportData As String)
        ' The extension test ignores case, so "report.HTML" is kept while "report.htm" becomes
        ' "report.htm.html".
        If Not pathToFile.EndsWith(".html", StringComparison.InvariantCultureIgnoreCase) Then
            pathToFile &= ".html"
        End If

        ' File.WriteAllText writes UTF-8 by default, which matches the charset declared in
        ' GetHeader.
        File.WriteAllText(pathToFile, reportData)

        ' The report is opened only if the file is found after writing.
        If ListenerSingletonConsumer.PathExists(pathToFile) Then
            IndexerItem.ExecuteLink(pathToFile)
        End If
    End Sub
End Module
End Namespace
