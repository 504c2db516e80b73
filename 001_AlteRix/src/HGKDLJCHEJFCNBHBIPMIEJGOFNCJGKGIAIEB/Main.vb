' Drives the details area for whatever is selected in the installed-apps list, applies user-chosen
' fonts to the ribbon, tabs and lists, and hosts child forms inside a sliding panel.
' setupDetailedInformation rebuilds the details from ulist's selection, and
' ExpandablePanel_ExpandedChanged calls it when the panel expands or collapses. The ioAppsLoaded
' flag gates several handlers, so events raised while the form is still loading change nothing.
' Fonts are saved through MainHelper under the keys "Menu" and "List" and re-applied by
' applyMenuFont and applyListFont. LoadForm clears any form already in SlidePanel before embedding
' the new one, and it configures and opens the panel only when the panel is closed.
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.Rendering

Imports SmartyApp
Imports System.Drawing.Drawing2D

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Public Class Main
    Inherits MetroAppForm

    ''' <summary>
    ''' Until this is True, the expand, list-visibility and ribbon handlers return without acting,
    ''' so no details rebuild or ribbon setting write happens during load.
    ''' </summary>
    Private ioAppsLoaded As Boolean
    ''' <summary>
    ''' Back colour given to forms that isStaticForm accepts when LoadForm embeds them; every other
    ''' form takes SlidePanel's own colour.
    ''' </summary>
    Private panelBorderColor As Color
    ''' <summary>
    ''' While this tab is selected, superTab stays enabled even when ulist is hidden.
    ''' </summary>
    Private rawAppsTabItem As SuperTabItem
    ''' <summary>
    ''' Title image used in collapsed mode when the selected app has no 16-pixel icon.
    ''' </summary>
    Private defLogo As Image
    ''' <summary>
    ''' Text shown for the web link anchor in the collapsed title markup.
    ''' </summary>
    Private defComputerTitleText As String
    Private defaultInstalledTitleText As String
    Private defaultTitleText As String
    Private _terminated As Boolean
    ''' <summary>
    ''' Picks the separator between path and folder size for junction locations: " ➤ " when True, "
    ''' &lt;--&gt; " when False.
    ''' </summary>
    Private _pathSwitch As Boolean

    Private Sub setupDetailedInformation()

        _terminated = False

        ' The comment box, name label, logo and path box appear only for exactly one selected
        ' item; the last three simply copy textComments' visibility.
        textComments.Visible = ulist.SelectedObjects.Count = 1
        labelAppName.Visible = textComments.Visible
        picLogo.Visible = textComments.Visible
        txtCommand.Visible = textComments.Visible

        textComments.Text = String.Empty
        ' Button caption is reset before the branches; only the single-selection case with an
        ' empty location or a broken app replaces it.
        txtCommand.ButtonCustom.Text = "..."
        labelAppName.Text = String.Empty


        If ulist.SelectedObjects.Count = 1 Then

            textComments.Text = getSelectedApp.Comments
            txtCommand.ButtonCustom.Enabled = True

            If ExpandablePanel.Expanded Then

                ExpandablePanel.TitleStyle.MarginLeft = 5
                ExpandablePanel.TitleText = defaultInstalledTitleText
                labelAppName.Text = getSelectedApp.Name
                ' A name longer than 60 characters keeps its first 60 plus "...", so a
                ' 75-character name shows as 63 characters.
                If labelAppName.Text.Length > 60 Then labelAppName.Text = String.Concat(labelAppName.Text.Substring(0, 60), "...")
                ExpandablePanel.TitleStyle.BackgroundImage = Nothing

                Dim isXLocJunction As Boolean = IsInstallLocationeXLoc(getSelectedApp)


                ' For a junction the box reads location, separator, then the formatted folder
                ' size; otherwise it shows just the install location.
                txtCommand.Text = If(isXLocJunction,
                String.Concat(getSelectedApp.InstallLocation, If(_pathSwitch, " ➤ ", " <--> "), Core.Calculator.FormatSize(Core.XLocalizator.XLDirInfo.FolderSize(getSelectedApp.InstallLocation))), getSelectedApp.InstallLocation)


                lblWebLink.Text = getSelectedApp.WebInformationLink
                lblWebLink.Visible = Not String.IsNullOrEmpty(getSelectedApp.WebInformationLink)

                ' An empty location or a broken entry turns the button into a prompt for a valid
                ' path, disabled for Windows updates and modern apps and enabled for all others.
                If txtCommand.Text = String.Empty OrElse getSelectedApp.IsBroken Then
                    txtCommand.ButtonCustom.Text = My.Resources.Select_valid_path
                    txtCommand.ButtonCustom.Enabled = If(getSelectedApp.IsWindowsUpdate OrElse getSelectedApp.IsModernApp, False, True)
                End If

            Else

                ' A margin of 24 leaves room for the icon drawn at the title's left; expanded mode
                ' uses 5 and no image.
                ExpandablePanel.TitleStyle.MarginLeft = 24

                ExpandablePanel.TitleStyle.BackgroundImage = If(getSelectedApp.Icon16 Is Nothing, defLogo, Core.IconExtractor.SetGrayscale(getSelectedApp.Icon16, 5))
                ExpandablePanel.TitleStyle.BackgroundImagePosition = eBackgroundImagePosition.Left

                Dim formattedString, appName, appVersion, appSize, webInfoLink As String
                ' The collapsed title is DotNetBar markup, so every app-supplied text is escaped;
                ' a name such as "A & B" becomes "A &amp; B" and cannot break the markup.
                appName = System.Security.SecurityElement.Escape(getSelectedApp.Name)
                appVersion = System.Security.SecurityElement.Escape(getSelectedApp.Version)
                appSize = getSelectedApp.FormattedSize
                webInfoLink = String.Empty
                ' The anchor is built only when a link exists, with the URL escaped in both href
                ' and title; clicking it reaches ExpandablePanel_MarkupLinkClick.
                If Not String.IsNullOrEmpty(getSelectedApp.WebInformationLink) Then webInfoLink = String.Concat("<a href=""", System.Security.SecurityElement.Escape(getSelectedApp.WebInformationLink), """ title=""", System.Security.SecurityElement.Escape(getSelectedApp.WebInformationLink), """>", defComputerTitleText, "</a>")
                ' Size is left out when empty or equal to the n/a resource; the parts are
                ' separated by three non-breaking spaces.
                formattedString = String.Concat("<div><b>", appName, "&nbsp;&nbsp;&nbsp;", If(appSize <> String.Empty AndAlso appSize <> My.Resources.n_a, String.Concat(appSize, "&nbsp;&nbsp;&nbsp;"), String.Empty), appVersion, "</b>&nbsp;&nbsp;&nbsp;", webInfoLink)

                ' Closes the div opened in formattedString, after appending the escaped comments.
                ExpandablePanel.TitleText = String.Concat(formattedString, "&nbsp;&nbsp;&nbsp;", System.Security.SecurityElement.Escape(getSelectedApp.Comments), "</div>")

            End If

        ElseIf ulist.SelectedObjects.Count > 1 Then
            txtCommand.ButtonCustom.Enabled = False
            ExpandablePanel.TitleStyle.BackgroundImage = Nothing
            ' With three items selected the title reads "installed-title: title (3)".
            ExpandablePanel.TitleText = String.Format("{0}: {1} ({2})", defaultInstalledTitleText, defaultTitleText, ulist.SelectedObjects.Count)
        Else
            ExpandablePanel.TitleStyle.BackgroundImage = Nothing
            ' With nothing selected the title shows the total from getAppCount.
            ExpandablePanel.TitleText = String.Format("{0}: {1}", defaultInstalledTitleText, getAppCount)
        End If

        ' Runs after the branches, so for zero or several selections the path box shows the app
        ' count and the web link is hidden.
        If ulist.SelectedObjects.Count > 1 OrElse ulist.SelectedObjects.Count = 0 Then
            txtCommand.Text = getAppCount
            lblWebLink.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' True only if the location is non-empty, the "Junctions" ini section holds "1" for the app's
    ''' key, and the directory exists; AndAlso stops at the first failing test, so an empty location
    ''' never reaches the ini or directory checks.
    ''' </summary>
    Private Function IsInstallLocationeXLoc(ByVal app As AlteRix.SmartyApp) As Boolean
        Return (Not String.IsNullOrEmpty(app.InstallLocation) AndAlso IniOperations.GetString("Junctions", app.Key) = "1" AndAlso Core.XLocalizator.XLDirInfo.DirExists(app.InstallLocation))
    End Function

    Private Sub ExpandablePanel_ExpandedChanged(sender As Object, e As DevComponents.DotNetBar.ExpandedChangeEventArgs) Handles ExpandablePanel.ExpandedChanged
        Try
            If Not ioAppsLoaded Then Return
            setupDetailedInformation()
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub ExpandablePanel_MarkupLinkClick(sender As Object, e As DevComponents.DotNetBar.MarkupLinkClickEventArgs) Handles ExpandablePanel.MarkupLinkClick
        Dim link = e.HRef
        ' The href comes from the markup built in setupDetailedInformation, so this opens the
        ' app's web information link.
        ShellHelper.OpenExploer(link)
    End Sub

    Private Sub ulist_VisibleChanged(sender As Object, e As EventArgs) Handles ulist.VisibleChanged
        If ioAppsLoaded Then
            ' The details panel shows only while the list is visible with a selection; the search
            ' box follows either list.
            ExpandablePanel.Visible = ulist.Visible AndAlso ulist.SelectedObjects.Count > 0
            superTab.Enabled = ulist.Visible OrElse superTab.SelectedTab Is rawAppsTabItem OrElse uhistorylist.Visible
            cmbSearch.Visible = ulist.Visible OrElse uhistorylist.Visible
            switchSize.Visible = ulist.Visible
            itemPanelSearch.Refresh()
        End If
    End Sub

#Region "Status string"
    Private Sub labelStatus_TextChanged(sender As Object, e As EventArgs) Handles labelStatus.TextChanged
        Try
            ' An emptied status text also drops its symbol; Finally repaints the status bar
            ' whether or not that failed.
            If labelStatus.Text = "" Then labelStatus.Symbol = Nothing
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        Finally
            barStatus.Refresh()
        End Try
    End Sub
#End Region

#Region "PICTURES"

    Private Sub btnIncomplete_Click(sender As Object, e As EventArgs) Handles btnIncomplete.Click
        Try
            viewIncompletePrograms()
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Leaves every control unchanged when no menu font is saved. The panel and search controls get
    ''' a copy one point larger; textTabSearchSize is assigned twice and ends with the larger copy.
    ''' </summary>
    Private Sub applyMenuFont()
        Try

            Dim bfont = MainHelper.GetSavedFont("Menu")
            If bfont Is Nothing Then Return

            topRibbon.Font = bfont
            ribbonGroup.Font = bfont

            ContextMenuBar.Font = bfont

            ExpandablePanel.Font = New Font(bfont.Name, bfont.Size + 1, bfont.Style, bfont.Unit, bfont.GdiCharSet)

            superTab.TabFont = bfont
            ' The selected tab gets its own Font instance with the same metrics as the base font.
            superTab.SelectedTabFont = New Font(bfont.Name, bfont.Size, bfont.Style, bfont.Unit, bfont.GdiCharSet)
            superTab.Font = bfont

            barStatus.Font = bfont

            textTabSearchSize.Font = bfont

            labelTrialNote.Font = bfont

            Dim s = New Font(bfont.Name, bfont.Size + 1, bfont.Style, bfont.Unit, bfont.GdiCharSet)

            cmbSearch.Font = s
            switchSize.Font = s
            labelSearchMB.Font = s
            buttonLessOrMore.Font = s
            textTabSearchSize.Font = s

            barStatus.Refresh()

        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The saved list font goes to all three lists; with none saved they keep their current font.
    ''' </summary>
    Private Sub applyListFont()
        Try

            Dim bfont = MainHelper.GetSavedFont("List")
            If bfont Is Nothing Then Return

            ulist.Font = bfont
            startlist.Font = bfont
            uhistorylist.Font = bfont

        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub btnMenuFont_Click(sender As Object, e As EventArgs) Handles btnMenuFont.Click
        Try
            ' Menu fonts are capped at 11 points, list fonts at 12; the dialog starts from the
            ' current font and only OK saves and applies, so Cancel leaves everything as it was.
            FontDialogMenu.MaxSize = 11
            FontDialogMenu.Font = topRibbon.Font

            If FontDialogMenu.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                MainHelper.SaveFont(FontDialogMenu.Font, "Menu")
                applyMenuFont()
            End If
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub btnListFont_Click(sender As Object, e As EventArgs) Handles btnListFont.Click
        Try
            FontDialogMenu.MaxSize = 12
            FontDialogMenu.Font = ulist.Font

            If FontDialogMenu.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                MainHelper.SaveFont(FontDialogMenu.Font, "List")
                applyListFont()
            End If
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub topRibbon_ExpandedChanged(sender As Object, e As EventArgs) Handles topRibbon.ExpandedChanged
        ' Stored as the Boolean's text, "True" or "False", under RibbonExpanded in the config
        ' section.
        If ioAppsLoaded Then IniOperations.WriteString(PrefSection.Config, "RibbonExpanded", topRibbon.Expanded.ToString)
    End Sub

#Region "LANGUAGE"

    Private Sub comboLanguage_Click(sender As Object, e As EventArgs) Handles comboLanguage.Click
    End Sub

#End Region

#Region "UPDATE"

    Private Sub buttonVersion_Click(sender As Object, e As EventArgs) Handles buttonVersion.Click
        buttonCheckUpdate.RaiseClick()
    End Sub

#End Region

#Region "REST"

    ''' <summary>
    ''' Supplies localized captions for three colour-picker keys; any other key stays unhandled.
    ''' </summary>
    Private Sub RibbonThemes_LocalizeString(sender As Object, e As LocalizeEventArgs) Handles RibbonThemes.LocalizeString
        Select Case e.Key
            Case "colorpicker_themecolorslabel"
                e.LocalizedValue = My.Resources.Theme_Colors
                e.Handled = True
            Case "colorpicker_standardcolorslabel"
                e.LocalizedValue = My.Resources.Standard_Colors
                e.Handled = True
            Case "colorpicker_morecolors"
                e.LocalizedValue = My.Resources.More_Colors
                e.Handled = True
        End Select
    End Sub

    Private Sub SmartyUpdaterTimer_Tick(sender As Object, e As EventArgs)
        ' Stopping first makes each start of the timer trigger one update check.
        SmartyUpdaterTimer.Stop()
        checkUpdatesNow()
    End Sub

    Private Sub commandButton1_Executed(ByVal sender As Object, ByVal e As EventArgs) Handles commandButton1.Executed
        ' Distinct custom results let the code that showed the task dialog tell which command
        ' button closed it.
        TaskDialog.Close(eTaskDialogResult.Custom1)
    End Sub

    Private Sub commandButton2_Executed(ByVal sender As Object, ByVal e As EventArgs) Handles commandButton2.Executed
        TaskDialog.Close(eTaskDialogResult.Custom2)
    End Sub

#End Region

    ''' <summary>
    ''' Forms listed here get panelBorderColor in LoadForm; Nothing gives False.
    ''' </summary>
    Private Function isStaticForm(objForm As Form) As Boolean

        If objForm Is Nothing Then Return False

        Return TypeOf objForm Is ManualUninstallerEntryForm OrElse
               TypeOf objForm Is WordBoxForm OrElse
               TypeOf objForm Is AppReportForm OrElse
               TypeOf objForm Is SettingsForm OrElse
               TypeOf objForm Is CategoriesForm OrElse
               TypeOf objForm Is EditForm OrElse
               TypeOf objForm Is ClipboardEditForm

    End Function

    ''' <summary>
    ''' TagValue defaults to False, so Tag is set to False unless the caller passes Nothing;
    ''' slideInMsInterval only matters when the panel was closed.
    ''' </summary>
    Public Sub LoadForm(ByVal ObjForm As Form, Optional TagValue As Nullable(Of Boolean) = False, Optional slideInMsInterval As Integer = 700)

        ' Keeps at most one embedded form in SlidePanel at a time.
        If SlidePanel.Controls.OfType(Of Form).Any Then SlidePanel.Controls.OfType(Of Form).ToList.ForEach(Sub(f) SlidePanel.Controls.Remove(f))

        ' ServicesForm is the one form passed to the ribbon-status update as the main form.
        Dim isMainForm As Boolean = TypeOf ObjForm Is ServicesForm
        Dim isStaticForm As Boolean = Me.isStaticForm(ObjForm)

        ObjForm.BackColor = If(isStaticForm, panelBorderColor, SlidePanel.BackColor)

        ' A form must stop being top-level before it can be parented inside another control;
        ' WinForms rejects a top-level form as a child.
        ObjForm.TopLevel = False

        ObjForm.Parent = SlidePanel
        ObjForm.Dock = DockStyle.Fill

        If TagValue.HasValue Then ObjForm.Tag = TagValue

        ObjForm.FormBorderStyle = FormBorderStyle.None
        ObjForm.Show()

        ' When the panel is already open the new form just replaces the old one, with no animation
        ' and no ribbon status update.
        If Not SlidePanel.IsOpen Then

            SlidePanel.Show()

            SlidePanel.SlideSide = eSlideSide.Left

            SlidePanel.AnimationTime = slideInMsInterval

            setTaskFormStatusClockRibbonGroup(isMainForm, isStaticForm)

            ' Opened last, after side and animation time are set, so the slide uses those values.
            SlidePanel.IsOpen = True

        End If
    End Sub
End Class
End Namespace
