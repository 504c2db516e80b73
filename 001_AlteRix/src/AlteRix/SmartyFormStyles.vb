' Stores and restores per-form UI layout through the SmartySettings string store, and applies
' DotNetBar colours and tab looks according to whether the current StyleManager style is Metro.
' Form size, position and maximized flag, ListView column widths and display order, AdvTree column
' widths, fonts and the chosen style are each written under keys built from form and control
' names. On load they are read back with TryParse, so missing or malformed values leave the
' control unchanged. ObjectListView state goes to binary ".state" files in the app data directory
' instead. GetControls walks the whole control tree and serves the bulk save and load routines,
' which must use matching key layouts to round-trip.
Namespace AlteRix
Public Module SmartyFormStyles

    ''' <summary>
    ''' A module's Sub New runs once, before any of its members is first used. DialogBackColor is not
    ''' set here and keeps its default value.
    ''' </summary>
    Sub New()
        ' Selected list items start with an RGB (0, 122, 204) background and white text. Both are
        ' ordinary properties, so callers can replace them after the module is first touched.
        ListSelectedItemBackColor = Color.FromArgb(0, 122, 204)
        ListSelectedItemForeColor = Color.White
    End Sub

    Public Property ListSelectedItemBackColor As Color
    Public Property ListSelectedItemForeColor As Color

    Public Property DialogBackColor As Color

    Public Sub SetPanelBackColor(ByVal panel As DevComponents.DotNetBar.PanelEx)
        ' Under any non-Metro style the panel's colours are left exactly as they were.
        If Not DevComponents.DotNetBar.StyleManager.IsMetro(DevComponents.DotNetBar.StyleManager.Style) Then Return
        Dim baseColor = DevComponents.DotNetBar.StyleManager.MetroColorGeneratorParameters.BaseColor
        ' The text colour contrasts with the Metro base colour. GetBrightness returns HSL
        ' lightness from 0 to 1, so a base at 0.45 gets white text and one at 0.6 or above gets
        ' black.
        Dim foreColor = If(baseColor.GetBrightness() < 0.6, Color.White, Color.Black)

        ' The same colour goes to the plain BackColor and to both gradient ends so the panel
        ' paints flat. The fore colour is set on the style and on the control alike.
        panel.BackColor = baseColor
        panel.Style.BackColor1.Color = baseColor
        panel.Style.BackColor2.Color = baseColor
        panel.Style.ForeColor.Color = foreColor
        panel.ForeColor = foreColor
    End Sub

    Public Sub SetButtonColorTable(ByVal button As DevComponents.DotNetBar.ButtonItem)
        ' The two numbers are cast straight to eButtonColor, one for Metro styles and one for
        ' every other style. The ButtonX overload below makes the same choice so both button kinds
        ' stay matched.
        button.ColorTable = CType(If(DevComponents.DotNetBar.StyleManager.IsMetro(DevComponents.DotNetBar.StyleManager.Style), 7, 3), DevComponents.DotNetBar.eButtonColor)
    End Sub

    Public Sub SetButtonColorTable(ByVal button As DevComponents.DotNetBar.ButtonX)
        button.ColorTable = CType(If(DevComponents.DotNetBar.StyleManager.IsMetro(DevComponents.DotNetBar.StyleManager.Style), 7, 3), DevComponents.DotNetBar.eButtonColor)
    End Sub

    Public Sub SetWhiteSymbolColorIfMetroStyle(ByVal button As DevComponents.DotNetBar.ButtonX)
        ' Outside Metro styles the button keeps whatever symbol colour it already had.
        If Not DevComponents.DotNetBar.StyleManager.IsMetro(DevComponents.DotNetBar.StyleManager.Style) Then Return
        button.SymbolColor = Color.White
    End Sub

    Public Sub SaveListViewState(ByVal listView As BrightIdeasSoftware.ObjectListView)
        Try
            ' Nothing is written when the app data directory is absent, since the directory is not
            ' created here. The file name comes from listView.Name, so two lists with the same
            ' name share one file.
            If Not System.IO.Directory.Exists(SmartySettings.SmartyAppDataDirectory) Then Return
            ' The path built here is the same one GetPathToSavedStateFile returns for
            ' RestoreListViewState. For example, a list named lvItems is written to
            ' "<dir>\lvItems.state", replacing any earlier file.
            System.IO.File.WriteAllBytes(SmartySettings.SmartyAppDataDirectory + "\" + listView.Name + ".state", listView.SaveState())
        Catch ex As Exception
            ' Failures such as a locked file go to ErrorLog instead of propagating, so saving list
            ' state does not interrupt the caller.
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Function GetPathToSavedStateFile(ByVal listView As BrightIdeasSoftware.ObjectListView) As String
        Return SmartySettings.SmartyAppDataDirectory + "\" + listView.Name + ".state"
    End Function

    Public Sub DeleteListStateFiles()
        Try
            ' Only *.state files directly in the app data directory are removed, which resets
            ' every list saved by SaveListViewState. The loop sits inside the Try, so the first
            ' delete that throws stops the remaining deletions.
            Dim stateFiles = SmartyFiles.GetFiles(SmartySettings.SmartyAppDataDirectory, "*.state", System.IO.SearchOption.TopDirectoryOnly)
            For Each file In stateFiles
                System.IO.File.Delete(file)
            Next
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Function RestoreListViewState(ByVal listView As BrightIdeasSoftware.ObjectListView) As Boolean
        Try
            Dim pathToState = GetPathToSavedStateFile(listView)
            ' A missing file returns False, and the list keeps the layout it already has.
            If Not System.IO.File.Exists(pathToState) Then Return False

            Dim state = System.IO.File.ReadAllBytes(pathToState)
            ' The result is True only when bytes were read and ObjectListView.RestoreState
            ' accepted them. An exception is logged and falls through to the final Return False.
            Return (state IsNot Nothing AndAlso listView.RestoreState(state))
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

        Return False
    End Function

    Public Sub SetCustomHeaderStyle(ByVal listView As BrightIdeasSoftware.ObjectListView)
        Dim normalBack = Color.FromArgb(252, 252, 252)
        Dim focusedBack = Color.FromArgb(243, 247, 253)
        Dim pressedBack = Color.FromArgb(249, 250, 251)
        Dim foreColor = Color.Black
        Dim frameColor = Color.FromArgb(194, 205, 219)

        ' Header theming is switched off so that the HeaderFormatStyle colours set below are what
        ' the header shows.
        listView.HeaderUsesThemes = False
        ' A fresh HeaderFormatStyle replaces any previous one, so the properties not set below
        ' keep that object's defaults.
        listView.HeaderFormatStyle = New BrightIdeasSoftware.HeaderFormatStyle()
        With listView
            .HeaderFormatStyle.Normal.BackColor = normalBack
            .HeaderFormatStyle.Hot.BackColor = focusedBack
            .HeaderFormatStyle.Pressed.BackColor = pressedBack

            .HeaderFormatStyle.Normal.ForeColor = foreColor
            .HeaderFormatStyle.Hot.ForeColor = foreColor
            .HeaderFormatStyle.Pressed.ForeColor = foreColor

            ' Only the pressed state gets a frame, one pixel wide.
            .HeaderFormatStyle.Pressed.FrameColor = frameColor
            .HeaderFormatStyle.Pressed.FrameWidth = 1.0F
        End With
    End Sub

    Public Sub SetTabStyle(ByVal tabControl As DevComponents.DotNetBar.SuperTabControl)
        ' Metro styles get the backstage tab look and every other style gets Office2007. The
        ' SuperTabStrip overload below makes the same choice.
        If DevComponents.DotNetBar.StyleManager.IsMetro(DevComponents.DotNetBar.StyleManager.Style) Then
            tabControl.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        Else
            tabControl.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2007
        End If
    End Sub

    Public Sub SetTabStyle(ByVal tabControl As DevComponents.DotNetBar.SuperTabStrip)
        If DevComponents.DotNetBar.StyleManager.IsMetro(DevComponents.DotNetBar.StyleManager.Style) Then
            tabControl.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        Else
            tabControl.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2007
        End If
    End Sub

    Public Sub LoadFormState(ByVal frm As System.Windows.Forms.Form)
        Try
            ' Each value is read under the form's Name plus a suffix. For a form named frmMain the
            ' first key is "frmMain_Width", matching the keys SaveFormState writes.
            Dim sWidth As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, frm.Name & "_Width")
            Dim sHeight As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, frm.Name & "_Height")
            Dim sMax As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, frm.Name & "_Max")
            Dim sX As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, frm.Name & "_X")
            Dim sY As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, frm.Name & "_Y")
            Dim x As Integer = 0
            Dim y As Integer = 0
            Dim w As Integer = 0
            Dim h As Integer = 0
            Dim bCustomLoc As Boolean = False

            'try getting the width
            If Integer.TryParse(sWidth, x) Then
                ' Width and height are applied only above 100 pixels, so a saved "80" or
                ' unparsable text leaves the designer size. Here x and y hold width and height,
                ' while w and h below hold the position.
                If x > 100 Then frm.Width = x
            End If

            'try getting the height
            If Integer.TryParse(sHeight, y) Then
                If y > 100 Then frm.Height = y
            End If

            'try getting the X
            If Integer.TryParse(sX, w) Then
                ' Only a non-negative X marks a custom location. The Y branch never sets
                ' bCustomLoc, so a stored Y on its own does not switch the form to manual
                ' placement.
                If w >= 0 Then
                    frm.Left = w
                    bCustomLoc = True
                End If
            End If

            'try getting the Y
            If Integer.TryParse(sY, h) Then
                If h >= 0 Then
                    frm.Top = h
                End If
            End If

            ' Size and position are set first, so they remain the bounds the form returns to when
            ' the user restores it from maximized.
            If sMax = "1" Then frm.WindowState = FormWindowState.Maximized

            ' A position on no screen, e.g. on a monitor since disconnected, gives way to the centre
            ' of the primary screen.
            If bCustomLoc AndAlso Not Screen.AllScreens.Any(Function(s) s.Bounds.Contains(frm.Location)) Then
                ' Only the top-left corner is tested against the screens. As a worked example, a
                ' working area at X 0 with width 1920 and a form 800 wide gives a left of (1920 -
                ' 800) \ 2 = 560, and integer division keeps whole pixels.
                Dim area = Screen.PrimaryScreen.WorkingArea
                frm.Location = New Point(area.X + (area.Width - frm.Width) \ 2, area.Y + (area.Height - frm.Height) \ 2)
                bCustomLoc = False
            End If

            'if custom location is not to be set, set startposition to centerscreen
            If Not bCustomLoc Then
                ' StartPosition takes effect only if this runs before the form is first shown.
                ' Manual keeps the Left and Top set above, while CenterScreen repositions the form
                ' when it appears.
                frm.StartPosition = FormStartPosition.CenterScreen
            Else
                frm.StartPosition = FormStartPosition.Manual
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Public Sub LoadColumnSizes(ByVal frm As System.Windows.Forms.Form)
        Try
            'get list view columns
            Dim lvColWidth As String
            Dim ix As Integer
            ' GetControls finds every ListView in nested containers too. The one named
            ' lstSearchRes is skipped here, as it is in SaveFormState.
            For Each lv As ListView In GetControls(frm, GetType(ListView))
                If lv.Name <> "lstSearchRes" Then
                    For Each ch As ColumnHeader In lv.Columns
                        ' Keys join form name, list name and column index with no separator before
                        ' the index part. For example, form frmMain, list lvItems and column 2
                        ' give "frmMainlvItems_2_width".
                        lvColWidth = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, frm.Name & lv.Name & "_" & ch.Index & "_width")
                        If lvColWidth <> String.Empty Then
                            ix = 0
                            If Integer.TryParse(lvColWidth, ix) Then
                                ch.Width = ix
                            End If
                        End If
                        'read column order
                        Dim dOrder As Short = 0
                        ' The display order is parsed as Short, and an empty or non-numeric value
                        ' leaves the current order untouched.
                        Dim sOrder As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, frm.Name & lv.Name & "_" & ch.Index & "_disp")
                        If sOrder <> "" Then
                            If Short.TryParse(sOrder, dOrder) Then
                                ch.DisplayIndex = dOrder
                            End If
                        End If
                    Next
                End If
            Next

            'get adv.tree width
            For Each advTv As DevComponents.AdvTree.AdvTree In GetControls(frm, GetType(DevComponents.AdvTree.AdvTree))
                Dim treeColumnWidth As Integer = 0
                For Each column As DevComponents.AdvTree.ColumnHeader In advTv.Columns
                    ' AdvTree keys use underscores plus the column Name and "W", for example
                    ' "frmMain_tvData_colSizeW". A parsed value turns AutoSize off so the absolute
                    ' width is kept.
                    Dim sColumnWidth = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, frm.Name & "_" & advTv.Name & "_" & column.Name + "W")
                    If Integer.TryParse(sColumnWidth, treeColumnWidth) Then
                        column.Width.AutoSize = False
                        column.Width.Absolute = treeColumnWidth
                    End If
                Next
            Next
        Catch ex As Exception
        End Try

    End Sub

    Public Sub SaveFormState(ByVal frm As System.Windows.Forms.Form)
        Try
            'get status - whether the form is maximized
            Dim bMax As Boolean = False
            ' The maximized flag is always written as "1" or "0", and LoadFormState maximizes only
            ' on "1".
            If frm.WindowState = FormWindowState.Maximized Then
                SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, frm.Name & "_Max", "1")
                bMax = True
            Else
                SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, frm.Name & "_Max", "0")
            End If

            'if window is not maximized, then save size and location
            If Not bMax Then
                'get form width
                If frm.Width > 100 Then SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, frm.Name & "_Width", frm.Width.ToString())
                'get form height
                If frm.Height > 100 Then SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, frm.Name & "_Height", frm.Height.ToString())
            End If

            'get form X Y
            If frm.Left >= 0 Then SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, frm.Name & "_X", frm.Left.ToString())
            ' Width and height are stored only when the form is not maximized and exceeds 100
            ' pixels, so a maximized size never replaces the normal one. Left and Top are written
            ' even while maximized. A negative coordinate, such as a window partly past the left
            ' edge, is not written, so the previous stored value stays.
            If frm.Top >= 0 Then SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, frm.Name & "_Y", frm.Top.ToString())

            'get list view columns - save sizes
            For Each lv As ListView In GetControls(frm, GetType(ListView))
                ' This uses the same key layout and the same lstSearchRes exclusion as
                ' LoadColumnSizes, so the two round-trip.
                If lv.Name <> "lstSearchRes" Then
                    For Each ch As ColumnHeader In lv.Columns
                        'save column width
                        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, frm.Name & lv.Name & "_" & ch.Index & "_width", ch.Width.ToString())
                        'save column placement
                        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, frm.Name & lv.Name & "_" & ch.Index & "_disp", ch.DisplayIndex.ToString())
                    Next
                End If
            Next

            'loop through adv.trees control
            For Each advTv As DevComponents.AdvTree.AdvTree In GetControls(frm, GetType(DevComponents.AdvTree.AdvTree))
                For Each advCol As DevComponents.AdvTree.ColumnHeader In advTv.Columns
                    ' Width.Absolute is stored as an integer string under the key LoadColumnSizes
                    ' reads back.
                    SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, frm.Name & "_" & advTv.Name & "_" & advCol.Name + "W", advCol.Width.Absolute.ToString())
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SaveTreeViewColumnsState(ByVal ownerFormName As String, ByVal treeView As DevComponents.AdvTree.AdvTree)
        ' This uses the same key layout as the AdvTree part of SaveFormState, but the owner name
        ' is passed in, so a single tree can be saved without scanning a form.
        For Each column As DevComponents.AdvTree.ColumnHeader In treeView.Columns
            SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, ownerFormName & "_" & treeView.Name & "_" & column.Name + "W", column.Width.Absolute.ToString())
        Next
    End Sub

    Public Sub LoadTreeViewColumnsState(ByVal ownerFormName As String, ByVal treeView As DevComponents.AdvTree.AdvTree)
        Dim treeColumnWidth As Integer = 0
        Dim index As Integer = 0
        For Each column As DevComponents.AdvTree.ColumnHeader In treeView.Columns
            ' The key here uses the column's position in the collection rather than its Name. For
            ' example, the third column of tvData under frmMain reads "frmMain_tvData2W", and
            ' index advances once per column.
            Dim sColumnWidth = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, ownerFormName & "_" & treeView.Name & index.ToString() + "W")
            If Integer.TryParse(sColumnWidth, treeColumnWidth) Then
                column.Width.AutoSize = False
                column.Width.Absolute = treeColumnWidth
            End If
            index += 1
        Next
    End Sub

    Public Sub SaveListViewColumnsState(ByVal ownerFormName As String, ByVal listView As System.Windows.Forms.ListView)
        ' The layout matches SaveFormState's list keys but ends in "_Width" and "_Disp".
        ' LoadListViewColumnsState reads these exact spellings.
        For Each ch As ColumnHeader In listView.Columns
            'save column width
            SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, ownerFormName & listView.Name & "_" & ch.Index & "_Width", ch.Width.ToString())
            'save column placement
            SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, ownerFormName & listView.Name & "_" & ch.Index & "_Disp", ch.DisplayIndex.ToString())
        Next
    End Sub

    Public Sub LoadListViewColumnsState(ByVal ownerFormName As String, ByVal listView As System.Windows.Forms.ListView)
        'get list view column width
        For Each ch As ColumnHeader In listView.Columns
            Dim lvColWidth As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, ownerFormName & listView.Name & "_" & ch.Index & "_Width")
            ' An empty or non-numeric width leaves the column at its current width.
            If lvColWidth <> String.Empty Then
                Dim x As Integer = 0
                If Integer.TryParse(lvColWidth, x) Then
                    ch.Width = x
                End If
            End If
            Dim y As Short = 0
            ' The display order is applied only when the stored text parses as a Short.
            If Short.TryParse(SmartySettings.GetSetting(SmartySettings.SettingScope.Current, ownerFormName & listView.Name & "_" & ch.Index & "_Disp"), y) Then
                ch.DisplayIndex = y
            End If
        Next
    End Sub

    ''' <summary>
    ''' Matching controls come back depth-first, each parent before its own children. The starting
    ''' control itself is never included, only its descendants.
    ''' </summary>
    Public Function GetControls(ByVal cc As System.Windows.Forms.Control, ByVal [ctype] As System.Type) As System.Collections.ArrayList
        Dim al As New ArrayList
        AddControls(al, cc.Controls, [ctype])
        Return al
    End Function

    Private Sub AddControls(ByRef al As ArrayList, ByVal cc As Control.ControlCollection, ByVal [ctype] As System.Type)
        For Each c As Control In cc
            ' IsAssignableFrom also matches derived types, so asking for ListView also returns
            ' controls that inherit from ListView.
            If [ctype] Is Nothing OrElse [ctype].IsAssignableFrom(c.GetType()) Then
                al.Add(c)
            End If
            ' Children are searched whether or not their parent matched the type.
            If c.HasChildren Then
                AddControls(al, c.Controls, [ctype])
            End If
        Next
    End Sub

    ''' <summary>
    ''' Retrieves all the form controls - recursive
    ''' </summary>
    ''' <param name="cc">Form control</param>
    ''' <returns>Controls collection container</returns>
    ''' <remarks></remarks>
    Public Function GetControls(ByVal cc As ContainerControl) As System.Collections.ArrayList
        ' Passing Nothing as the type makes AddControls collect every descendant control.
        Return GetControls(cc, Nothing)
    End Function

    Public Function LoadFont(ByVal FontOwner As String) As Font
        Dim fFont As Font
        Dim fsStyle As FontStyle
        'load font name
        Dim sName As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, FontOwner & "FontName")
        ' With no stored name the caller receives Nothing and should keep its current font.
        If sName = "" Then
            Return Nothing
        Else
            'load font size
            Dim fSize As Single = 0.0F
            Single.TryParse(SmartySettings.GetSetting(SmartySettings.SettingScope.Current, FontOwner & "FontSize"), fSize)
            ' A missing, unparsable or zero size falls back to 8 points.
            If fSize = 0 Then fSize = 8.0F
            'load font style
            Dim sStyle As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, FontOwner & "FontStyle")
            If sStyle = "" Then sStyle = "Regular"
            ' Only single style names are recognised. SaveFont stores Font.Style.ToString(), so a
            ' bold italic font is saved as "Bold, Italic" and comes back Regular through Case
            ' Else.
            Select Case sStyle
                Case "Bold"
                    fsStyle = FontStyle.Bold
                Case "Italic"
                    fsStyle = FontStyle.Italic
                Case "Regular"
                    fsStyle = FontStyle.Regular
                Case "Strikeout"
                    fsStyle = FontStyle.Strikeout
                Case "Underline"
                    fsStyle = FontStyle.Underline
                Case Else
                    fsStyle = FontStyle.Regular
            End Select
            'load font charset
            Dim sCharset As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, FontOwner & "FontCharset")
            Dim bCharset As Byte = 0
            ' An unparsable or missing charset leaves bCharset at 0.
            Byte.TryParse(sCharset, bCharset)
            'create font
            fFont = New Font(sName, fSize, fsStyle, GraphicsUnit.Point, bCharset)
            Return fFont
        End If
    End Function

    ''' <summary>
    ''' Saves font to persistent storage
    ''' </summary>
    ''' <param name="fFont">Font to save</param>
    ''' <param name="FontOwner">Control/form to which font belongs</param>
    ''' <remarks></remarks>
    Public Sub SaveFont(ByVal fFont As Font, ByVal FontOwner As String)
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, FontOwner & "FontName", fFont.Name.ToString())
        ' Size.ToString and the Single.TryParse in LoadFont both use the current culture, so a
        ' value such as "8,25" round-trips only while the culture stays the same.
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, FontOwner & "FontSize", fFont.Size.ToString())
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, FontOwner & "FontStyle", fFont.Style.ToString())
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, FontOwner & "FontCharset", fFont.GdiCharSet.ToString())
    End Sub

    ''' <summary>
    ''' Load last saved style for <see cref="DevComponents.DotNetBar.StyleManager">StyleManager</see> from persistent storage.
    ''' Provided <see cref="StyleManager">StyleManager</see> will be configured.
    ''' </summary>
    ''' <param name="StyleManager">DevComponents.DotNetBar.StyleManager</param>
    ''' <remarks></remarks>
    Public Sub LoadStyle(ByVal StyleManager As DevComponents.DotNetBar.StyleManager)
        Try
            'load style
            Dim sStyle As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "Style")
            ' Enum.Parse is case-sensitive here and throws on an unknown name. The empty Catch
            ' then swallows the exception, and no tint is applied either.
            If sStyle IsNot Nothing Then
                DevComponents.DotNetBar.StyleManager.ChangeStyle(CType([Enum].Parse(GetType(DevComponents.DotNetBar.eStyle), sStyle), DevComponents.DotNetBar.eStyle), Color.Empty)
            End If

            ' When no style is stored, sStyle is Nothing, which compares unequal to "Metro". The
            ' inner IsNot Nothing check then skips the tint. A non-Metro tint is stored as a
            ' 32-bit ARGB integer and turned back into a colour by Color.FromArgb.
            If sStyle <> "Metro" Then
                Dim nTint As Integer = 0
                If Integer.TryParse(SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "StyleTint"), nTint) Then
                    If sStyle IsNot Nothing Then
                        DevComponents.DotNetBar.StyleManager.ColorTint = Drawing.Color.FromArgb(nTint)
                    End If
                End If
            Else
                ' Metro styles take a named predefined theme instead of a numeric tint.
                ApplyMetroThemeTint()
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Private Sub ApplyMetroThemeTint()
        Dim tint As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "MetroStyleTint")
        Dim themes = DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters.GetAllPredefinedThemes()
        ' With no stored name, MetroColorGeneratorParameters is left as is. Otherwise the first
        ' predefined theme whose ThemeName equals the stored text exactly is applied, and when
        ' nothing matches, nothing changes.
        If tint <> String.Empty Then
            For Each theme In themes
                If tint <> String.Empty AndAlso theme.ThemeName = tint Then
                    DevComponents.DotNetBar.StyleManager.MetroColorGeneratorParameters = theme
                    Return
                End If
            Next
        End If
    End Sub

End Module
End Namespace
