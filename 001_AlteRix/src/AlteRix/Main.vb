' Applies and switches the form's visual theme, and also holds helpers for list selection, HTML
' export and background reloading. GetCurrentTheme reads the saved style and tint and applies them
' through StyleManager. It then builds the Metro palette menu with CREATE_METROTHEME_CHOICES and
' recolours panels and lists with SET_CUSTOMTHEME_COLORS and CHANGE_ALL_COLORS. The two command
' handlers change the style or palette at runtime, save the choice with savesetting, and rerun the
' same recolouring pair. ReloadApps starts the reload on BK_WORKER after disabling the refresh
' controls.
Imports SmartyApp
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Rendering
Imports Polenter.SharpSerializer
Imports BrightIdeasSoftware
Imports DevComponents.Editors
Imports System.ComponentModel
Imports System.ServiceProcess
Imports System.Management
Imports SmartyLB
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.DotNetBar.Metro.ColorTables
Imports DevComponents.DotNetBar.Metro.Rendering

Namespace AlteRix
Partial Public Class Main
    Inherits MetroAppForm

    ''' <summary>
    ''' A new worker is created for each reload that starts; while this one is busy, ReloadApps
    ''' returns at once, so only one reload runs through this field at a time.
    ''' </summary>
    Dim BK_WORKER As BackgroundWorker
#Region "Variables"

#Region "'Others'"

    ''' <summary>
    ''' Holds the predefined Metro palettes minus the one StringHelper.IsSame matches to black; it
    ''' is rebuilt on each CREATE_METROTHEME_CHOICES call and searched by the saved MetroStyleTint
    ''' name.
    ''' </summary>
    Dim metroThemes As MetroColorGeneratorParameters()

    ''' <summary>
    ''' Set by SET_CUSTOMTHEME_COLORS from the Metro status bar table or the Office tab background;
    ''' in the non-Metro branch it also becomes the parent-control colour.
    ''' </summary>
    Dim _statusBarBackColor As Color

#End Region


#End Region

#Region "Style"
    ''' <summary>
    ''' Applies the saved Style at startup. A missing value, or one containing 2007, falls back to a
    ''' default chosen by OS: Office2013 with the VisualStudio2012Light palette on Windows 7, and
    ''' Office2010Blue otherwise. The fallback is saved, so later runs take the first branch.
    ''' Exceptions go to ErrorHandler.
    ''' </summary>
    Private Sub GetCurrentTheme()
        Try
            Dim Current_StyleV As String = getsetting(SettingsFile.Main, "Style")
            Dim StyleTint_Int As Integer = StringHelper.ToInt(getsetting(SettingsFile.Main, "StyleTint"))
            Dim Current_Style As eStyle
            Dim customThemeParams As MetroColorGeneratorParameters? = Nothing
            ' For example, a stored value of Metro checks btnMetro if that sub-item exists, then
            ' parses to eStyle.Metro.
            If Not String.IsNullOrEmpty(Current_StyleV) AndAlso Not Current_StyleV.Contains("2007") Then
                Dim BtnName As String = "btn" & Current_StyleV
                If buttonChangeStyle.SubItems.Contains(BtnName) Then CType(buttonChangeStyle.SubItems(BtnName), DevComponents.DotNetBar.ButtonItem).Checked = True
                ' Enum.Parse throws on a name that is not an eStyle member; the Catch below
                ' then skips every remaining step, including the recolouring.
                Current_Style = CType([Enum].Parse(GetType(eStyle), Current_StyleV), eStyle)
                StyleManager.ChangeStyle(Current_Style, Color.Empty)
            Else
                If IsWindows7() Then
                    Current_Style = eStyle.Office2013
                    ' Only this path passes a palette on, which makes the first menu entry
                    ' checked; otherwise the Nothing value lets CREATE_METROTHEME_CHOICES read
                    ' MetroStyleTint.
                    customThemeParams = DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light

                    btnMetro.Checked = True
                Else
                    Current_Style = eStyle.Office2010Blue
                    btnOffice2010Blue.Checked = True
                End If
                savesetting(SettingsFile.Main, "Style", Current_Style.ToString)
                StyleManager.ChangeStyle(Current_Style, Color.Empty)

            End If


            Dim IsMetro As Boolean = StyleManager.IsMetro(Current_Style)
            ' VisualStudio2012Light hides both menus; any other Metro style shows the palette menu
            ' and any non-Metro style shows the custom colour button, so exactly one of them is
            ' visible.
            customMetroTheme.Visible = If(Current_Style = eStyle.VisualStudio2012Light, False, IsMetro)
            buttonStyleCustom.Visible = If((Current_Style = eStyle.VisualStudio2012Light), False, Not IsMetro)

            ' A saved tint applies only to non-Metro styles, and zero counts as no tint.
            If Not IsMetro AndAlso StyleTint_Int <> 0 Then
                StyleManager.ColorTint = Color.FromArgb(StyleTint_Int)
            End If


            ' Order matters: the menu build sets StyleManager.MetroColorGeneratorParameters, whose
            ' BaseColor SET_CUSTOMTHEME_COLORS then reads.
            CREATE_METROTHEME_CHOICES(customThemeParams)
            SET_CUSTOMTHEME_COLORS()
            CHANGE_ALL_COLORS(superTab)

        Catch ex As Exception
            ErrorHandler.Current.Handle(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Derives panel, progress, label and list colours from the active renderer. The panel's first
    ''' back colour is copied to the selected-apps panel, the search panel and both text boxes.
    ''' Metro styles take colours from the palette and MetroRender's table; other styles cast
    ''' GlobalManager.Renderer to Office2007Renderer and use its tab colours.
    ''' </summary>
    Private Sub SET_CUSTOMTHEME_COLORS()

        ' With the VisualStudio2012Light palette the panel copies the form's own back colour;
        ' otherwise it follows the scheme's PanelBackground part.
        If StyleManager.IsMetro(StyleManager.Style) AndAlso StyleManager.MetroColorGeneratorParameters.Equals(DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light) Then
            ExpandablePanel.Style.BackColor1.Color = Me.BackColor
        Else
            ExpandablePanel.Style.BackColor1.ColorSchemePart = eColorSchemePart.PanelBackground
        End If

        Dim backColor0 = ExpandablePanel.Style.BackColor1.Color
        itemPanelSelectedApps.BackgroundStyle.BackColor = backColor0
        itemPanelSelectedApps.BackgroundStyle.BackColor2 = backColor0
        itemPanelSearch.BackColor = backColor0
        txtCommand.BackColor = backColor0
        textComments.BackColor = backColor0

        If StyleManager.IsMetro(StyleManager.Style) Then

            CircularProgress.ProgressColor = StyleManager.MetroColorGeneratorParameters.BaseColor
            Dim style = MetroRender.GetColorTable()
            _statusBarBackColor = style.MetroStatusBar.BackgroundStyle.BackColor

            SET_COLOR_OF_ALL_PARENT_CONTROLS(StyleManager.MetroColorGeneratorParameters.BaseColor)

            SET_COLOR_OF_ALL_LABELS(superTab.BackgroundStyle.TextColor)
        Else
            Dim office = CType(GlobalManager.Renderer, Office2007Renderer).ColorTable

            _statusBarBackColor = office.TabControl.TabBackground.Start
            ' Non-Metro styles use a fixed progress colour that ignores any tint.
            CircularProgress.ProgressColor = Color.FromArgb(0, 122, 204)

            SET_COLOR_OF_ALL_PARENT_CONTROLS(_statusBarBackColor)
            SET_COLOR_OF_ALL_LABELS(office.TabControl.Default.Text)
        End If

        ' The main, history and start lists all get the same selection colours, applied after the
        ' recolouring above.
        ulist.SelectedBackColor = selectedBackcolor
        ulist.SelectedForeColor = selectedForeColor
        uhistorylist.SelectedBackColor = selectedBackcolor
        uhistorylist.SelectedForeColor = selectedForeColor
        startlist.SelectedBackColor = selectedBackcolor
        startlist.SelectedForeColor = selectedForeColor
    End Sub

    ''' <summary>
    ''' Builds one menu entry named after the theme, with the palette in CommandParameter so the
    ''' command handler can recover it from the sender. Entries share the themes option group with
    ''' AutoCheckOnClick, so checking one unchecks the others; the Light Blue label starts a new
    ''' group.
    ''' </summary>
    Private Function CREATE_THEME_BUTTON(ByVal paras As MetroColorGeneratorParameters, ByVal txt As String, ByVal Checked As Boolean) As ButtonItem
        Dim retval = New ButtonItem(paras.ThemeName, txt)
        retval.BeginGroup = (txt = "Light Blue")
        retval.Checked = Checked
        retval.Command = GetMetroThemeCommand()
        retval.CommandParameter = paras
        retval.OptionGroup = "themes"
        retval.AutoCheckOnClick = True
        Return retval
    End Function

    ''' <summary>
    ''' Rebuilds the palette menu. The first entry, labelled with the DefaultText resource, always
    ''' carries VisualStudio2012Light. With no palette passed in, the saved MetroStyleTint name
    ''' picks one; an empty setting checks the first entry. Names containing Visual Studio are
    ''' skipped, and Default is relabelled Light Blue.
    ''' </summary>
    Private Sub CREATE_METROTHEME_CHOICES(Optional ByVal current As MetroColorGeneratorParameters? = Nothing)
        Dim tempParams = MetroColorGeneratorParameters.GetAllPredefinedThemes()
        metroThemes = tempParams.Where(Function(t) Not StringHelper.IsSame(t.ThemeName.ToString(), "black")).ToArray()

        Dim lightBlue = CREATE_THEME_BUTTON(MetroColorGeneratorParameters.VisualStudio2012Light, My.Resources.DefaultText, current.HasValue AndAlso current.Value.Equals(MetroColorGeneratorParameters.VisualStudio2012Light))


        If Not current.HasValue Then
            Dim themeName = getsetting(SettingsFile.Main, "MetroStyleTint")
            If Not String.IsNullOrEmpty(themeName) Then
                ' The match is by exact, case-sensitive name; two palettes with the same name
                ' would make SingleOrDefault throw.
                current = metroThemes.SingleOrDefault(Function(t) t.ThemeName = themeName)
                lightBlue.Checked = current.Value.Equals(MetroColorGeneratorParameters.VisualStudio2012Light)
            Else
                lightBlue.Checked = True
            End If
        End If


        customMetroTheme.SubItems.Clear()
        If lightBlue.Checked Then
            StyleManager.MetroColorGeneratorParameters = DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light
        End If
        customMetroTheme.SubItems.Add(lightBlue)
        For Each theme In metroThemes
            Dim themeName = theme.ThemeName
            If theme.ThemeName.Contains("Visual Studio") Then Continue For

            If themeName = "Default" Then themeName = "Light Blue"
            ' The checked entry also becomes the active palette, so the menu and StyleManager
            ' agree after the rebuild.
            Dim isChecked = current.HasValue AndAlso theme.Equals(current.Value)
            Dim btn = CREATE_THEME_BUTTON(theme, themeName, isChecked)
            If isChecked Then
                StyleManager.MetroColorGeneratorParameters = theme
            End If
            customMetroTheme.SubItems.Add(btn)
        Next
    End Sub

    ''' <summary>
    ''' Takes the palette from the clicked item's CommandParameter, as set by CREATE_THEME_BUTTON.
    ''' It saves the palette name and its base colour as an ARGB integer, then recolours.
    ''' </summary>
    Private Sub MetroThemeCommand_Executed(ByVal sender As Object, ByVal e As EventArgs)
        Dim parameters = CType(DirectCast(sender, ICommandSource).CommandParameter, MetroColorGeneratorParameters)
        StyleManager.MetroColorGeneratorParameters = parameters

        savesetting(SettingsFile.Main, "MetroStyleTint", parameters.ThemeName)
        savesetting(SettingsFile.Main, "MetroStyleTintBase", parameters.BaseColor.ToArgb())

        SET_CUSTOMTHEME_COLORS()
        CHANGE_ALL_COLORS(superTab)

    End Sub

    ''' <summary>
    ''' A string parameter names an eStyle, and settings_custom_color is ignored here. Picking a
    ''' style resets all saved tints; Metro and Office2013 also revert to VisualStudio2012Light. A
    ''' Color parameter only sets and saves the tint as ARGB. Both paths then recolour, relayout the
    ''' ribbons and sync the option-group buttons.
    ''' </summary>
    Private Sub AppCommandTheme_Executed(ByVal sender As Object, ByVal e As System.EventArgs) Handles AppCommandTheme.Executed
        Try

            Dim CMD_Source As ICommandSource = sender
            If TypeOf CMD_Source.CommandParameter Is String Then
                If CMD_Source.CommandParameter.ToString.Equals("settings_custom_color", StringComparison.InvariantCultureIgnoreCase) Then Return
                Dim Current_Style = CType([Enum].Parse(GetType(eStyle), CMD_Source.CommandParameter.ToString), eStyle)
                StyleManager.Style = Current_Style
                If Current_Style = eStyle.Metro OrElse
           Current_Style = eStyle.Office2013 Then
                    StyleManager.MetroColorGeneratorParameters = DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters.VisualStudio2012Light
                    ' Index 0 is the default entry that CREATE_METROTHEME_CHOICES adds first; the
                    ' count check avoids an out-of-range index on an empty menu.
                    If (customMetroTheme.SubItems.Count > 0) Then
                        DirectCast(customMetroTheme.SubItems(0), DevComponents.DotNetBar.ButtonItem).Checked = True
                    End If
                End If
                savesetting(SettingsFile.Main, "Style", Current_Style.ToString)
                savesetting(SettingsFile.Main, "StyleTint", String.Empty)
                savesetting(SettingsFile.Main, "MetroStyleTintBase", 0)
                savesetting(SettingsFile.Main, "MetroStyleTint", String.Empty)

                customMetroTheme.Visible = If((Current_Style = eStyle.VisualStudio2012Light), False, StyleManager.IsMetro(Current_Style))
                buttonStyleCustom.Visible = If((Current_Style = eStyle.VisualStudio2012Light), False, Not customMetroTheme.Visible)


            ElseIf TypeOf CMD_Source.CommandParameter Is Color Then
                StyleManager.ColorTint = CType(CMD_Source.CommandParameter, System.Drawing.Color)
                savesetting(SettingsFile.Main, "StyleTint", CInt(StyleManager.ColorTint.ToArgb))

            End If

            SET_CUSTOMTHEME_COLORS()
            CHANGE_ALL_COLORS(superTab)

            RibbonThemes.RecalcLayout()
            RibbonThemes.PerformLayout()

            ribbonSettings.PerformLayout()

            SetActiveButtonsByOptionGroup()
        Catch ex As Exception
            ErrorHandler.Current.Handle(ex)
        End Try

    End Sub

#End Region

#Region "Buttons Clicks"


#Region "Options"
    ''' <summary>
    ''' Unchecks the six view-mode buttons; the wait cursor is restored in Finally even if an
    ''' assignment throws.
    ''' </summary>
    Private Sub UncheckViewButtons()
        Try
            Cursor = Cursors.WaitCursor
            btnLargeIconsView.Checked = False
            btnAdvancedDetailsView.Checked = False
            btnAdvancedDetailsView1.Checked = False
            btnAdvancedDetailsView2.Checked = False
            btnAdvancedDetailsView3.Checked = False
            btnAdvancedDetailsView4.Checked = False
        Catch ex As Exception
            ErrorHandler.Current.Handle(ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#End Region

#Region "Globals"


    ''' <summary>
    ''' Returns the main list's selected apps as a new list sorted by Name; an empty selection gives
    ''' an empty list, and Cast throws if any selected object is not a SmartyApp.
    ''' </summary>
    Private ReadOnly Property completeApplist As IEnumerable(Of SmartyApp)
        Get
            Return ulist.SelectedObjects.
                 Cast(Of SmartyApp).
                 OrderBy(Of String)(Function(a) a.Name).
                 ToList()
        End Get
    End Property

    ''' <summary>
    ''' Nothing when there is no selected object or it is not a SmartyApp.
    ''' </summary>
    Private ReadOnly Property mainListSelectedApp As SmartyApp
        Get
            Return TryCast(ulist.SelectedObject, SmartyApp)
        End Get
    End Property

#End Region


#Region "HTML Export"

    ''' <summary>
    ''' Asks for the target path with msg as the dialog text; a cancelled or empty path returns
    ''' without writing. The list's AllColumns, which includes hidden columns, is passed to
    ''' HtmlExporter along with the month entries.
    ''' </summary>
    Private Sub ExportListToHtml(ByVal pageTitle As String, ByVal listview As ObjectListView, ByVal months As List(Of HistoryData.MonthEntry), ByVal msg As String)
        Try
            Dim FilePath = IOPathModule.GetSavefileName(Me, msg, "HTML|*.html")
            If String.IsNullOrEmpty(FilePath) Then Return
            HtmlExporter.ExportToHtml(FilePath, pageTitle, listview.AllColumns.ToArray(), months)

        Catch ex As Exception
            ErrorHandler.Current.Handle(ex)

        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
#End Region


#Region "Background Reloading"

#Region "Reloading apps"

    ''' <summary>
    ''' The three arguments are packed in the order reloadSystemComponents, message, forcerefresh,
    ''' and ReloadWorker_DoWork must read them in that order. The refresh buttons and the
    ''' hidden-components ribbon are disabled, and the taskbar is set to indeterminate, before the
    ''' worker starts.
    ''' </summary>
    Private Sub ReloadApps(ByVal reloadSystemComponents As Boolean, Optional ByVal message As String = "", Optional ByVal forcerefresh As Boolean = False)
        Try
            If BK_WORKER IsNot Nothing Then
                If BK_WORKER.IsBusy Then Return
            End If
            ' Because each worker is new, its two handlers are attached exactly once.
            BK_WORKER = New BackgroundWorker
            btnRefresh.Enabled = False
            btnFullRefresh.Enabled = False
            btnCRefresh.Enabled = False
            ribbonHiddenComponents.Enabled = False
            SetTaskbarState(TaskbarProgressBarState.Indeterminate)
            AddHandler BK_WORKER.DoWork, AddressOf ReloadWorker_DoWork
            AddHandler BK_WORKER.RunWorkerCompleted, AddressOf ReloadWorker_RunWorkerCompleted
            BK_WORKER.RunWorkerAsync(New Object() {reloadSystemComponents, message, forcerefresh})
        Catch ex As Exception
            ErrorHandler.Current.Handle(ex)
        End Try

    End Sub

#End Region


#End Region

End Class
End Namespace
