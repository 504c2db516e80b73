' Keeps the application's WinForms look and per-window layout the same from one session to the
' next. The styling helpers check whether the global StyleManager style is Metro and choose colors
' or tab styles from that, so they give the intended result only after LoadStyle has set the
' style. The layout helpers turn form, list and tree geometry into strings in AppSettings' Default
' store. Keys are built from form, control and column names, and each Save method has a Load
' counterpart that rebuilds the same key. ObjectListView state goes to a "<list name>.state" file
' in the data folder instead, and FindControls supplies the recursive control search used by the
' whole-form save and load.
Imports System.IO
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports SmartyApp
Imports DevComponents.DotNetBar.Metro.ColorTables

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Public Module UiHelper

    Public Property HighlightColor As Color = Color.FromArgb(0, 122, 204)
    Public Property HighlightTextColor As Color = Color.White

    ''' <summary>
    ''' In Metro, the panel and both gradient colors take the Metro base color, and the text color
    ''' is picked by brightness for contrast. A base of (0,122,204) has brightness (204+0)/510 =
    ''' 0.4, so the text is white; (240,240,240) gives 0.94, so the text is black. Outside Metro the
    ''' panel is left as it is.
    ''' </summary>
    Public Sub ApplyPanelStyle(panel As PanelEx)
        If StyleManager.IsMetro(StyleManager.Style) Then
            Dim baseColor = StyleManager.MetroColorGeneratorParameters.BaseColor
            Dim textColor = If(baseColor.GetBrightness() < 0.6, Color.White, Color.Black)
            panel.BackColor = baseColor
            panel.Style.BackColor1.Color = baseColor
            panel.Style.BackColor2.Color = baseColor
            panel.Style.ForeColor.Color = textColor
            panel.ForeColor = textColor
        End If
    End Sub

    Public Sub ApplyButtonColor(button As ButtonItem)
        ' Chooses between two button color tables depending on whether the current style is Metro.
        ' The ButtonX overload below uses the same pair, so both kinds of button match.
        button.ColorTable = If(StyleManager.IsMetro(StyleManager.Style), CType(7, eButtonColor), CType(3, eButtonColor))
    End Sub
    Public Sub ApplyButtonColor(button As ButtonX)
        button.ColorTable = If(StyleManager.IsMetro(StyleManager.Style), CType(7, eButtonColor), CType(3, eButtonColor))
    End Sub
    Public Sub ApplySymbolColor(button As ButtonX)
        ' Only Metro forces white symbols; in other styles the existing SymbolColor is kept.
        If StyleManager.IsMetro(StyleManager.Style) Then button.SymbolColor = Color.White
    End Sub
    ''' <summary>
    ''' Writes the list's saved state to &lt;data folder&gt;\&lt;list name&gt;.state, the same path
    ''' GetListStatePath builds for restoring. The folder is not created here, so nothing is written
    ''' if it does not exist. Write errors go to APPLICATION_ERROR rather than to the caller.
    ''' </summary>
    Public Sub SaveListState(list As ObjectListView)
        Try
            If Directory.Exists(AppSettings.GetDataFolder()) Then File.WriteAllBytes(AppSettings.GetDataFolder() & "\" & list.Name & ".state", list.SaveState)
        Catch ex As Exception
            APPLICATION_ERROR.Handle(ex)
        End Try
    End Sub
    Public Function GetListStatePath(list As ObjectListView) As String
        Return AppSettings.GetDataFolder() & "\" & list.Name & ".state"
    End Function
    ''' <summary>
    ''' Removes every .state file directly in the data folder, not just those of open lists, so
    ''' every list falls back to its default layout on the next RestoreListState. An exception on
    ''' any file ends the loop and leaves the later files in place.
    ''' </summary>
    Public Sub DeleteListStates()
        Try
            Dim files = FileHelper.FindFiles(AppSettings.GetDataFolder(), "*.state", SearchOption.TopDirectoryOnly)
            For Each f In files
                File.Delete(f)
            Next
        Catch ex As Exception
            APPLICATION_ERROR.Handle(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when the state file exists, reads without error and the list accepts the
    ''' bytes. A missing file, a read error (reported through APPLICATION_ERROR) or a rejected state
    ''' all give False, so callers can apply a default layout instead.
    ''' </summary>
    Public Function RestoreListState(list As ObjectListView) As Boolean
        Try
            Dim path = GetListStatePath(list)
            If Not File.Exists(path) Then Return False
            Dim data = File.ReadAllBytes(path)
            Return data IsNot Nothing AndAlso list.RestoreState(data)
        Catch ex As Exception
            APPLICATION_ERROR.Handle(ex)
        End Try
        Return False
    End Function
    Public Sub ApplyHeaderStyle(list As ObjectListView)
        Dim normalBack = Color.FromArgb(252, 252, 252)
        Dim hotBack = Color.FromArgb(243, 247, 253)
        Dim pressedBack = Color.FromArgb(249, 250, 251)
        Dim textColor = Color.Black
        Dim frameColor = Color.FromArgb(194, 205, 219)
        ' Themed header drawing is turned off so that the custom HeaderFormatStyle colors below
        ' are the ones used. A fresh style object is assigned rather than editing an existing one.
        list.HeaderUsesThemes = False
        list.HeaderFormatStyle = New HeaderFormatStyle
        With list.HeaderFormatStyle
            .Normal.BackColor = normalBack
            .Hot.BackColor = hotBack
            .Pressed.BackColor = pressedBack
            .Normal.ForeColor = textColor
            .Hot.ForeColor = textColor
            .Pressed.ForeColor = textColor
            ' Only the pressed state gets a 1-pixel frame; normal and hot headers differ only in
            ' background.
            .Pressed.FrameColor = frameColor
            .Pressed.FrameWidth = 1
        End With
    End Sub
    Public Sub ApplyTabStyle(tabs As SuperTabControl)
        ' Both tab overloads use the same mapping: backstage blue tabs under Metro, Office 2007
        ' tabs otherwise.
        If StyleManager.IsMetro(StyleManager.Style) Then
            tabs.TabStyle = eSuperTabStyle.Office2010BackstageBlue
        Else
            tabs.TabStyle = eSuperTabStyle.Office2007
        End If
    End Sub
    Public Sub ApplyTabStyle(tabs As SuperTabStrip)
        If StyleManager.IsMetro(StyleManager.Style) Then
            tabs.TabStyle = eSuperTabStyle.Office2010BackstageBlue
        Else
            tabs.TabStyle = eSuperTabStyle.Office2007
        End If
    End Sub
    ''' <summary>
    ''' Restores what SaveFormLayout stored under "&lt;form name&gt;_Width", "_Height", "_X", "_Y"
    ''' and "_Max". Values that are missing or do not parse are skipped one at a time. Any exception
    ''' is swallowed, so the form still opens.
    ''' </summary>
    Public Sub LoadFormPosition(form As Form)
        Try
            Dim fW = AppSettings.ReadValue(AppSettings.SettingStore.Default, form.Name & "_Width")
            Dim fH = AppSettings.ReadValue(AppSettings.SettingStore.Default, form.Name & "_Height")
            Dim mx = AppSettings.ReadValue(AppSettings.SettingStore.Default, form.Name & "_Max")
            Dim fX = AppSettings.ReadValue(AppSettings.SettingStore.Default, form.Name & "_X")
            Dim fY = AppSettings.ReadValue(AppSettings.SettingStore.Default, form.Name & "_Y")

            Dim foundX As Integer = 0
            Dim foundY As Integer = 0
            Dim foundW As Integer = 0
            Dim foundH As Integer = 0
            Dim positionCorrect As Boolean = False

            ' Sizes of 100 or less are ignored, which matches the save side, since it only writes
            ' sizes above 100.
            If Integer.TryParse(fW, foundW) AndAlso foundW > 100 Then
                form.Width = foundW
            End If

            If Integer.TryParse(fH, foundH) AndAlso foundH > 100 Then
                form.Height = foundH
            End If

            ' Only X decides whether the stored position counts. With X "250" the form is placed
            ' manually. A missing X, or one like "-8", leaves positionCorrect False, and the form
            ' is centered even if Y was applied.
            If Integer.TryParse(fX, foundX) AndAlso foundX >= 0 Then
                form.Left = foundX

                positionCorrect = True
            End If

            If Integer.TryParse(fY, foundY) AndAlso foundY >= 0 Then
                form.Top = foundY
            End If

            ' Maximizing after the size is set makes the stored width and height the bounds the
            ' form returns to when it leaves the maximized state.
            If mx = "1" Then form.WindowState = FormWindowState.Maximized

            If Not positionCorrect Then
                form.StartPosition = FormStartPosition.CenterScreen
            Else
                form.StartPosition = FormStartPosition.Manual
            End If
        Catch
            'ignored
        End Try
    End Sub
    ''' <summary>
    ''' Applies the column widths and display order saved by SaveFormLayout to every ListView on the
    ''' form except one named lstSearchRes. Keys look like "frmMainlvFiles_2_width" for form
    ''' frmMain, list lvFiles and column index 2, with no separator between the form and list names.
    ''' AdvTree columns use "&lt;form&gt;_&lt;tree&gt;_&lt;column&gt;W", the same key
    ''' SaveTreeColumns builds when its prefix is the form name. All errors are swallowed.
    ''' </summary>
    Public Sub LoadColumnLayout(form As Form)
        Try

            For Each lv As ListView In FindControls(form, GetType(ListView))
                If lv.Name <> "lstSearchRes" Then
                    For Each ch As ColumnHeader In lv.Columns
                        Dim val = AppSettings.ReadValue(AppSettings.SettingStore.Default, form.Name & lv.Name & "_" & ch.Index & "_width")
                        If val <> String.Empty Then
                            Dim i As Integer = 0
                            If Integer.TryParse(val, i) Then
                                ch.Width = i
                            End If
                        End If
                        Dim i1 As Short = 0
                        Dim disp = AppSettings.ReadValue(AppSettings.SettingStore.Default, form.Name & lv.Name & "_" & ch.Index & "_disp")
                        If disp <> "" Then
                            If Short.TryParse(disp, i1) Then
                                ch.DisplayIndex = i1
                            End If
                        End If
                    Next
                End If
            Next
            'found advTrees
            For Each adv As DevComponents.AdvTree.AdvTree In FindControls(form, GetType(DevComponents.AdvTree.AdvTree))
                Dim loc As Integer = 0
                For Each col As DevComponents.AdvTree.ColumnHeader In adv.Columns
                    If Integer.TryParse(AppSettings.ReadValue(AppSettings.SettingStore.Default, form.Name & "_" & adv.Name & "_" & col.Name & "W"), loc) Then
                        ' Auto-sizing is switched off before the stored absolute width is set, so
                        ' the column keeps that width.
                        col.Width.AutoSize = False
                        col.Width.Absolute = loc
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The window-state flag is written first. While the form is maximized, width and height are
    ''' not written, so the last normal size stays stored for LoadFormPosition.
    ''' </summary>
    Public Sub SaveFormLayout(form As Form)
        Try
            Dim maxi As Boolean = False
            If form.WindowState = FormWindowState.Maximized Then
                AppSettings.WriteValue(AppSettings.SettingStore.Default, form.Name & "_Max", "1")
                maxi = True
            Else
                AppSettings.WriteValue(AppSettings.SettingStore.Default, form.Name & "_Max", "0")
            End If

            If Not maxi Then
                If form.Width > 100 Then AppSettings.WriteValue(AppSettings.SettingStore.Default, form.Name & "_Width", form.Width.ToString)
                If form.Height > 100 Then AppSettings.WriteValue(AppSettings.SettingStore.Default, form.Name & "_Height", form.Height.ToString)
            End If

            ' Negative coordinates are not written, which leaves the previous X or Y in place; a
            ' form with a left of -8, for example, keeps its earlier stored X.
            If form.Left >= 0 Then AppSettings.WriteValue(AppSettings.SettingStore.Default, form.Name & "_X", form.Left.ToString)
            If form.Top >= 0 Then AppSettings.WriteValue(AppSettings.SettingStore.Default, form.Name & "_Y", form.Top.ToString)

            ' These ListView and AdvTree loops must build keys exactly as LoadColumnLayout reads
            ' them, including the lstSearchRes exclusion. Changing only one side leaves the saved
            ' values unread.
            For Each lv As ListView In FindControls(form, GetType(ListView))
                If lv.Name <> "lstSearchRes" Then
                    For Each ch As ColumnHeader In lv.Columns
                        'width
                        AppSettings.WriteValue(AppSettings.SettingStore.Default, form.Name & lv.Name & "_" & ch.Index & "_width", ch.Width.ToString)
                        AppSettings.WriteValue(AppSettings.SettingStore.Default, form.Name & lv.Name & "_" & ch.Index & "_disp", ch.DisplayIndex.ToString)
                    Next
                End If
            Next
            'save advtree
            For Each adv As DevComponents.AdvTree.AdvTree In FindControls(form, GetType(DevComponents.AdvTree.AdvTree))
                For Each col As DevComponents.AdvTree.ColumnHeader In adv.Columns
                    AppSettings.WriteValue(AppSettings.SettingStore.Default, form.Name & "_" & adv.Name & "_" & col.Name & "W", col.Width.Absolute.ToString)
                Next
            Next
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Saves tree columns under a caller-supplied prefix. With the form name as prefix, its keys
    ''' are the same as those of SaveFormLayout's AdvTree loop.
    ''' </summary>
    Public Sub SaveTreeColumns(prefix As String, tree As DevComponents.AdvTree.AdvTree)
        For Each col As DevComponents.AdvTree.ColumnHeader In tree.Columns
            AppSettings.WriteValue(AppSettings.SettingStore.Default, prefix & "_" & tree.Name & "_" & col.Name & "W", col.Width.Absolute.ToString)
        Next
    End Sub
    ''' <summary>
    ''' Columns whose stored width is missing or does not parse keep their current width.
    ''' </summary>
    Public Sub LoadTreeColumns(prefix As String, tree As DevComponents.AdvTree.AdvTree)
        Dim val As Integer = 0
        Dim k = 0
        For Each col As DevComponents.AdvTree.ColumnHeader In tree.Columns
            If Integer.TryParse(AppSettings.ReadValue(AppSettings.SettingStore.Default, prefix & "_" & tree.Name & "_" & col.Name & "W"), val) Then
                col.Width.AutoSize = False
                col.Width.Absolute = val
            End If
            k += 1
        Next
    End Sub
    ''' <summary>
    ''' Keys are prefix &amp; list name &amp; "_" &amp; column index, followed by "_Width" or
    ''' "_Disp". A column reordered by the user therefore keeps its saved width by index, not by its
    ''' position on screen.
    ''' </summary>
    Public Sub SaveListColumns(prefix As String, list As ListView)
        For Each col As ColumnHeader In list.Columns
            AppSettings.WriteValue(AppSettings.SettingStore.Default, prefix & list.Name & "_" & col.Index & "_Width", col.Width.ToString)
            AppSettings.WriteValue(AppSettings.SettingStore.Default, prefix & list.Name & "_" & col.Index & "_Disp", col.DisplayIndex.ToString)
        Next
    End Sub
    ''' <summary>
    ''' Unlike the whole-form loader, this has no Try, so a stored value the ListView rejects
    ''' surfaces to the caller. An empty or unparsable display index simply fails Short.TryParse and
    ''' is skipped.
    ''' </summary>
    Public Sub LoadListColumns(prefix As String, list As ListView)
        For Each col As ColumnHeader In list.Columns
            Dim val = AppSettings.ReadValue(AppSettings.SettingStore.Default, prefix & list.Name & "_" & col.Index & "_Width")
            If val <> String.Empty Then
                Dim i As Integer = 0
                If Integer.TryParse(val, i) Then
                    col.Width = i
                End If
            End If
            Dim i1 As Short = 0
            If Short.TryParse(AppSettings.ReadValue(AppSettings.SettingStore.Default, prefix & list.Name & "_" & col.Index & "_Disp"), i1) Then
                col.DisplayIndex = i1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns all descendants of parent, depth-first, without parent itself; each control is added
    ''' before its children are searched. The filter matches subclasses too, so GetType(ListView)
    ''' also returns controls derived from ListView, and a Nothing filter returns every control.
    ''' </summary>
    Public Function FindControls(ByVal parent As Control, filterType As Type) As ArrayList
        Dim found As New ArrayList
        CollectControls(found, parent.Controls, filterType)
        Return found
    End Function

    Private Sub CollectControls(ByRef found As ArrayList, ByVal controls As Control.ControlCollection, filterType As Type)
        For Each ctrl As Control In controls
            If filterType Is Nothing OrElse filterType.IsAssignableFrom(ctrl.GetType) Then found.Add(ctrl)
            If ctrl.HasChildren Then
                CollectControls(found, ctrl.Controls, filterType)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unfiltered search, for container forms and controls.
    ''' </summary>
    Public Function FindControls(ByVal parent As ContainerControl) As ArrayList
        Return FindControls(parent, Nothing)
    End Function
    ''' <summary>
    ''' Returns Nothing when no font name is stored, so callers keep their current font. A missing,
    ''' zero or unparsable size becomes 8 points, and an unparsable charset stays 0. Style names are
    ''' matched as single names like those SaveFont writes; a combined style such as "Bold, Italic"
    ''' falls to Case Else and loads as Regular.
    ''' </summary>
    Public Function LoadFont(prefix As String) As Drawing.Font
        Dim foundName As String = AppSettings.ReadValue(AppSettings.SettingStore.Default, prefix & "FontName")
        If foundName = "" Then
            Return Nothing
        End If
        Dim foundSize As Single = 0
        Dim foundStyle As FontStyle
        Single.TryParse(AppSettings.ReadValue(AppSettings.SettingStore.Default, prefix & "FontSize"), foundSize)
        If foundSize = 0 Then foundSize = 8
        Dim fS = AppSettings.ReadValue(AppSettings.SettingStore.Default, prefix & "FontStyle")
        If fS = "" Then fS = "Regular"
        Select Case fS
            Case "Bold"
                foundStyle = FontStyle.Bold
            Case "Italic"
                foundStyle = FontStyle.Italic
            Case "Regular"
                foundStyle = FontStyle.Regular
            Case "Strikeout"
                foundStyle = FontStyle.Strikeout
            Case "Underline"
                foundStyle = FontStyle.Underline
            Case Else
                foundStyle = FontStyle.Regular
        End Select
        Dim foundCharSet As Byte = 0
        Byte.TryParse(AppSettings.ReadValue(AppSettings.SettingStore.Default, prefix & "FontCharset"), foundCharSet)

        Return New Drawing.Font(foundName, foundSize, foundStyle, GraphicsUnit.Point, foundCharSet)
    End Function
    ''' <summary>
    ''' Font.Size is stored in the font's own unit, but LoadFont reads it back as points, so the
    ''' size survives the round trip only for point-based fonts.
    ''' </summary>
    Public Sub SaveFont(font As Font, prefix As String)
        AppSettings.WriteValue(AppSettings.SettingStore.Default, prefix & "FontName", font.Name.ToString)
        AppSettings.WriteValue(AppSettings.SettingStore.Default, prefix & "FontSize", font.Size.ToString)
        AppSettings.WriteValue(AppSettings.SettingStore.Default, prefix & "FontStyle", font.Style.ToString)
        AppSettings.WriteValue(AppSettings.SettingStore.Default, prefix & "FontCharset", font.GdiCharSet.ToString)
    End Sub
    ''' <summary>
    ''' Reads the saved style name and applies it globally through StyleManager's shared members.
    ''' The name must match an eStyle member exactly; an unknown name makes Enum.Parse throw, the
    ''' error is caught and the current style is kept. With no stored style, nothing changes. Metro
    ''' then loads a named Metro theme. Any other style applies "StyleTint" as a packed ARGB
    ''' integer, for example -16745780 for the color (0,122,204).
    ''' </summary>
    Public Sub LoadStyle(manager As StyleManager)
        Try
            Dim style As String = AppSettings.ReadValue(AppSettings.SettingStore.Default, "Style")
            If style IsNot Nothing Then
                Dim btn = "btn" & style
                StyleManager.ChangeStyle(CType(CInt([Enum].Parse(GetType(eStyle), style)), eStyle), Color.Empty)
            End If
            If style = "Metro" Then
                LoadMetroTheme()
            Else
                Dim tint As Integer = 0
                If Integer.TryParse(AppSettings.ReadValue(AppSettings.SettingStore.Default, "StyleTint"), tint) Then
                    If style IsNot Nothing Then StyleManager.ColorTint = Color.FromArgb(tint)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Selects the predefined Metro theme whose ThemeName equals the stored "MetroStyleTint", and
    ''' the first match wins. With no stored name or no match, the current Metro parameters are
    ''' kept.
    ''' </summary>
    Private Sub LoadMetroTheme()
        Dim s = AppSettings.ReadValue(AppSettings.SettingStore.Default, "MetroStyleTint")
        Dim themes As MetroColorGeneratorParameters() = MetroColorGeneratorParameters.GetAllPredefinedThemes()
        If s <> String.Empty Then
            For Each st In themes
                If s <> String.Empty AndAlso st.ThemeName = s Then
                    StyleManager.MetroColorGeneratorParameters = st
                    Exit For
                End If
            Next
        End If
    End Sub
End Module
End Namespace
