' Writes HTML reports, either a table of apps or the analysis results for one app, and then opens
' the finished file. Both public methods first create a companion "_files" folder beside the
' report and save every icon there as PNG. They then build the page in a StringBuilder from
' GetHeader, GetHtmlHeaderCell and GetHtmlCell, and hand it to SaveAndOpen. Image src attributes
' hold the full paths of those saved PNGs, so the page shows its icons only while the folder stays
' where it was written. The cell helpers insert text as given, so callers HTML-encode values
' first.
Imports BrightIdeasSoftware
Imports System.IO
Imports System.Net
Imports System.Text
Imports AlteRix
Imports AlteRix.Models
Imports AlteRix.UI

Namespace ReportExport
Module HtmlReportWriter
    Public ExportInProgress As Boolean

    ''' <summary>
    ''' Generates html report from a collection of apps
    ''' </summary>
    ''' <param name="pathToFile">Path to html file</param>
    ''' <param name="reportDescription">Report description</param>
    ''' <param name="columns">Table columns</param>
    ''' <param name="apps">App collection</param>
    Public Sub AppsToHtmlFile(pathToFile As String, reportDescription As String, columns As OLVColumn(), apps As List(Of IApp))
        ' Created before any image is saved, because every PNG below is written into it.
        Dim reportImagesDir = GetReportFilesDirectory(pathToFile)
        ' One shared fallback icon, used for every app that has no Icon32 of its own.
        Dim programImagePath = reportImagesDir + "\soft.png"
        DisplayHelpers.DpiScaler.GetImage("apps", UiImageSize.Regular_32).
            Save(programImagePath, Imaging.ImageFormat.Png)

        Dim pathToLogoImage = reportImagesDir + "\logo.png"
        ' The logo file is resized by the current DPI, while GetHeader below displays it at a
        ' fixed width of 48. On high DPI the file therefore holds more pixels than are shown.
        Dim headerImageWidth = DisplayHelpers.DpiScaler.ScaleIntToCurrentDpi(48)
        Using headerImage = ImageTools.ResizeImage(My.Resources.smarty_logo_72, New Size(headerImageWidth, headerImageWidth))
            headerImage.Save(pathToLogoImage, Imaging.ImageFormat.Png)
        End Using

        Dim reportData As New StringBuilder()
        reportData.AppendLine(GetHeader(reportDescription, pathToLogoImage, 48))

        reportData.AppendLine("<table border=""0"" style=""font-family:Courier New;font-size:14px"">")
        reportData.AppendLine("<tr>")
        ' Columns with index 5 and 6 are dropped here and from every data row, so they never
        ' appear in the report.
        For Each column As OLVColumn In columns.Where(Function(c) c.Index <> 5 AndAlso c.Index <> 6)
            Dim cellWidth = GetAppsListColumnWidth(column.Index)

            reportData.AppendLine(GetHtmlHeaderCell(column.Text, cellWidth))
        Next

        ' Counts rows to choose the stripe colour and to give each app icon its own file name.
        Dim rowIndex As Integer = 0

        For Each app As IApp In apps
            Dim htmlRowBgColor = "#FAFAFA"

            ' Even rows are white and odd rows light grey: row 0 gets #FFFFFF and row 1 gets
            ' #FAFAFA.
            If rowIndex Mod 2 = 0 Then
                htmlRowBgColor = "#FFFFFF"
            End If

            reportData.AppendLine(String.Format("<tr style=""background-color:{0}"">", htmlRowBgColor))
            ' Icons are named by row; for example, the third app's icon becomes 2.png. A file from
            ' an earlier report with the same name is overwritten.
            Dim currentCellImagePath = reportImagesDir + "\" + rowIndex.ToString() + ".png"

            If app.Icon32 IsNot Nothing Then
                app.Icon32.Save(currentCellImagePath, Imaging.ImageFormat.Png)
            Else
                'Default cell image - softwate icon
                currentCellImagePath = programImagePath
            End If

            ' The name cell always opens the row, with its icon, at the fixed 25% width.
            reportData.AppendLine(GetHtmlCell(WebUtility.HtmlEncode(app.Name), "25%", currentCellImagePath, 32))

            ' Column 0 is skipped because the name cell above already takes its place in the row.
            For Each column As OLVColumn In columns.Where(Function(c) c.Index <> 0 AndAlso c.Index <> 5 AndAlso c.Index <> 6)
                Dim cellWidth = GetAppsListColumnWidth(column.Index)
                Dim columnValue = column.GetStringValue(app)

                If SmartyUtils.IsWebLink(columnValue) Then
                    Dim displayLink = columnValue

                    ' Only the visible label is shortened. A 35-character URL shows its first 20
                    ' characters plus "...", while href keeps the whole URL.
                    If displayLink.Length > 20 Then
                        displayLink = displayLink.Substring(0, 20) & "..."
                    End If

                    ' Both the address and the label are encoded, because one goes into an
                    ' attribute and the other into element text.
                    columnValue = String.Format("<a href=""{0}"" target=""_blank"">{1}</a>", WebUtility.HtmlEncode(columnValue), WebUtility.HtmlEncode(displayLink))
                Else
                    columnValue = WebUtility.HtmlEncode(columnValue)
                End If

                reportData.AppendLine(GetHtmlCell(columnValue, cellWidth, "", 32))
            Next

            reportData.AppendLine("</tr>")
            rowIndex += 1
        Next

        SaveAndOpen(pathToFile, reportData.ToString())
    End Sub

    ''' <summary>
    ''' Column width percentage by list view column index
    ''' </summary>
    ''' <param name="columnIndex">List View column index</param>
    ''' <returns>CSS width in percentage</returns>
    Private Function GetAppsListColumnWidth(columnIndex As Integer) As String
        ' Any index outside 0 to 8 keeps this 5% default.
        Dim cellWidth = "5%"

        Select Case columnIndex
            Case 0
                cellWidth = "25%"
            Case 1
                cellWidth = "20%"
            Case 2
                cellWidth = "20%"
            Case 3
                cellWidth = "20%"
            Case 4
                cellWidth = "5%"
            Case 5
                cellWidth = "5%"
            Case 6
                cellWidth = "5%"
            Case 7
                cellWidth = "10%"
            Case 8
                cellWidth = "15%"
        End Select

        Return cellWidth
    End Function

    ''' <summary>
    ''' Generetes html file for analyze results
    ''' </summary>
    ''' <param name="pathToFile">Path to html file</param>
    ''' <param name="app">Analyzed app</param>
    ''' <param name="columns">Table columns</param>
    ''' <param name="results">Analyze results</param>
    Public Sub ResultsToHtmlFile(pathToFile As String, app As SmartyApp, columns As OLVColumn(), results As AnalyzeResult())
        ' Icons here use fixed names (reg, file, service, app or logo), so a later report with the
        ' same name overwrites them.
        Dim reportImagesDir = GetReportFilesDirectory(pathToFile)

        'Registry image
        Dim regImagePath = reportImagesDir + "\reg.png"
        DisplayHelpers.DpiScaler.GetImage("tools_reg_backup", UiImageSize.Small_24).
            Save(regImagePath, Imaging.ImageFormat.Png)

        'File image
        Dim fileImagePath = reportImagesDir + "\file.png"
        DisplayHelpers.DpiScaler.GetImage("analyze_folder", UiImageSize.Small_24).
            Save(fileImagePath, Imaging.ImageFormat.Png)

        'Service image
        Dim serviceImagePath = reportImagesDir + "\service.png"
        DisplayHelpers.DpiScaler.GetImage("analyze_services", UiImageSize.Small_24).
            Save(serviceImagePath, Imaging.ImageFormat.Png)

        'App image
        Dim appImagePath = reportImagesDir + "\app.png"
        ' With no icon the logo is saved into the companion folder and shown instead.
        If app.HasIcon Then
            app.Icon32.Save(appImagePath, Imaging.ImageFormat.Png)
        Else
            ' The fallback logo is saved at its resource size, unlike the DPI-resized logo written
            ' by AppsToHtmlFile.
            appImagePath = reportImagesDir + "\logo.png"
            Using logoImage = My.Resources.smarty_logo_72
                logoImage.Save(appImagePath, Imaging.ImageFormat.Png)
            End Using
        End If

        Dim reportData As New StringBuilder()
        ' The header shows the app name beside its icon at 32 pixels wide.
        reportData.AppendLine(GetHeader(app.Name, appImagePath, 32))

        reportData.AppendLine("<table border=""0"" style=""font-family:Courier New;font-size:14px"">")
        reportData.AppendLine("<tr>")
        ' Reads columns 0 to 2 by position, so the array must hold at least three columns. These
        ' header widths (50/20/30) are set separately from the 60/10/30 widths used for the data
        ' cells below.
        reportData.AppendLine(GetHtmlHeaderCell(columns(0).Text, "50%"))
        reportData.AppendLine(GetHtmlHeaderCell(columns(1).Text, "20%"))
        reportData.AppendLine(GetHtmlHeaderCell(columns(2).Text, "30%"))
        reportData.AppendLine("</tr>")

        ' Sorting by type name first groups registry, service and file results together, then
        ' orders each group by its text.
        For Each result In results.OrderBy(Function(r) r.GetType().ToString()).ThenBy(Function(r) r.ToString())
            Dim isReg = TypeOf result Is RegistryResult
            Dim isServ = TypeOf result Is ServiceResult
            ' Any result that is neither a registry result nor a service result gets the file
            ' icon.
            Dim imagePath = fileImagePath

            If isReg Then
                imagePath = regImagePath
            ElseIf isServ Then
                imagePath = serviceImagePath
            End If

            reportData.AppendLine("<tr>")

            For Each column In columns
                Dim cellWidth = "60%"

                Select Case column.Index
                    Case 1
                        cellWidth = "10%"
                    Case 2
                        cellWidth = "30%"
                End Select

                'add images to the first cell only
                If column.Index > 0 Then
                    ' Once a column with index above 0 is reached, the path stays empty for the
                    ' rest of the row. It is set again for the next result.
                    imagePath = String.Empty
                End If

                ' Values are encoded here because GetHtmlCell inserts its text unchanged.
                reportData.AppendLine(GetHtmlCell(WebUtility.HtmlEncode(column.GetStringValue(result)), cellWidth, imagePath, 24))
            Next

            reportData.AppendLine("</tr>")
        Next

        SaveAndOpen(pathToFile, reportData.ToString())
    End Sub

    ''' <summary>
    ''' Generates report files directory
    ''' </summary>
    ''' <param name="reportFilePath">Full report file path</param>
    ''' <returns>Report files path</returns>
    Private Function GetReportFilesDirectory(reportFilePath As String) As String
        Dim folderPath = Path.GetDirectoryName(reportFilePath)
        Dim fileName = SmartyFiles.GetFileName(reportFilePath, True)
        ' The folder sits beside the report, is named after it with "_files" appended, and is
        ' reused if it already exists.
        Dim reportFilesDirectory = folderPath + "\" + fileName & "_files"

        If Not SmartyFiles.PathExists(reportFilesDirectory) Then
            Directory.CreateDirectory(reportFilesDirectory)
        End If

        Return reportFilesDirectory
    End Function

    ''' <summary>
    ''' Generates html header cells
    ''' </summary>
    ''' <param name="text">Cell text</param>
    ''' <param name="width">Cell width</param>
    ''' <returns>html cell HTML code</returns>
    Private Function GetHtmlHeaderCell(text As String, width As String) As String
        ' The placeholders are filled out of order: {0} is the font face, {1} is size 4, {2} is
        ' the orange-red colour, {3} is the text and {4} is the width.
        Return String.Format("<th style=""text-align:left;width:{4};background-color:#FFFFFF""><b><font face=""{0}"" color=""{2}""  size=""{1}"">{3}</b></th>", "Courier New", 4, "#FF3300", text, width)
    End Function

    ''' <summary>
    ''' Generates html data cell
    ''' </summary>
    ''' <param name="text">Cell text</param>
    ''' <param name="width">Cell width</param>
    ''' <param name="image">Cell icon</param>
    ''' <returns>html cell HTML code</returns>
    Private Function GetHtmlCell(text As String, width As String, Optional image As String = "", Optional cellImageWidth As Integer = 32) As String
        Dim imageHolder = String.Empty

        If Not String.IsNullOrEmpty(image) Then
            ' The icon floats to the left, and the text follows in a paragraph with a 10px top
            ' margin so it sits beside the image.
            imageHolder = String.Format("<img src=""{0}""  width=""{1}"" height=""auto"" style=""float:left""><p style=""margin-top: 10px"">", image, cellImageWidth)
        End If

        ' Without an image, the cell holds a single space followed by the text.
        Return String.Format("<td style=""text-align:left;vertical-align:middle;width:{0}"">{1} {2}</td>", width, imageHolder, text)
    End Function

    ''' <summary>
    ''' Prepares template for the html report
    ''' </summary>
    ''' <returns>Template html</returns>
    Private Function GetHeader(reportDescription As String, Optional pathToIcon As String = "", Optional headerImageWidth As Integer = 48) As String
        Dim startData As New StringBuilder()
        startData.AppendLine("<head>")
        startData.AppendLine("<meta charset=""UTF-8"">")
        startData.AppendLine("<body bgcolor = ""#FFFFFF"">")
        ' The page title comes from the Report resource string.
        startData.AppendLine("<title>" & My.Resources.Report & "</title>")
        startData.AppendLine("</head>")
        startData.AppendLine("<body>")
        startData.AppendLine("<table style=""border-collapse: collapse"" border=""0"" width=""100%"" id=""table2"">")
        startData.AppendLine("<tr>")
        startData.AppendLine(String.Format("<td><b><font face=""{0}"" size=""6"" color=""#3380cc"">", "Courier New"))

        ' Both public methods always pass an icon path, so this relative report_files/logo.png
        ' fallback applies only to other callers.
        If String.IsNullOrEmpty(pathToIcon) Then
            pathToIcon = "report_files/logo.png"
        End If

        startData.AppendLine(String.Format("<img src=""{0}"" width=""{1}"" height=""auto"" style=""float:left;margin-right: 15px""></font></b><p style=""margin-top: 10px"">", pathToIcon, headerImageWidth))

        ' Only the description is encoded here; the icon path is inserted as given.
        startData.AppendLine(String.Format("<b><font face=""{0}"" size=""5"" color=""#3380cc"">{1}</font></b>", "Courier New", WebUtility.HtmlEncode(reportDescription)))
        startData.AppendLine(String.Format("<br><font face=""{0}"" size=""2""><a href=""http://www.product-home.example"">www.product-home.example</a></font>", "Courier New"))
        startData.AppendLine("</tr>")
        startData.AppendLine("</table>")

        Return startData.ToString()
    End Function

    ''' <summary>
    ''' Saves html report to file
    ''' </summary>
    ''' <param name="pathToFile">Path to file</param>
    ''' <param name="reportData">Report data</param>
    Private Sub SaveAndOpen(pathToFile As String, reportData As String)
        ' The extension is added only when missing, compared without regard to case: "report"
        ' becomes "report.html" and "A.HTML" stays as it is. The companion folder was already
        ' named from the path as it was before this step.
        If Not pathToFile.EndsWith(".html", StringComparison.InvariantCultureIgnoreCase) Then
            pathToFile &= ".html"
        End If

        ' Overwrites any existing file. File.WriteAllText writes UTF-8, which matches the charset
        ' meta tag in the header.
        File.WriteAllText(pathToFile, reportData)

        ' The file is opened only when the existence check confirms the write.
        If SmartyFiles.PathExists(pathToFile) Then
            SmartyNet.ExecuteLink(pathToFile)
        End If
    End Sub

End Module
End Namespace
