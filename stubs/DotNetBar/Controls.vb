' Stand-in for DevComponents DotNetBar controls, written from the program's calls. Each control
' derives from the nearest System.Windows.Forms control; styling values map onto it where they can.

Namespace DevComponents.DotNetBar

    Public Class ButtonX
        Inherits Button

        Private _checked As Boolean
        Private WithEvents _pulseTimer As Timer
        Private _pulseLeft As Integer
        Private _backBeforePulse As Color

        Public Event CheckedChanged As EventHandler

        Public Property ColorTable As eButtonColor
        Public Property Style As eDotNetBarStyle
        Public Property SymbolColor As Color
        Public Property Symbol As String = ""
        Public Property SymbolSize As Single
        Public Property SymbolSet As eSymbolSet
        Public Property ImageTextSpacing As Integer
        Public Property AutoCheckOnClick As Boolean

        Public Property ImageFixedSize As Size

        Private _imagePosition As eImagePosition
        Private _textAlignment As eButtonTextAlignment

        Public Property ImagePosition As eImagePosition
            Get
                Return _imagePosition
            End Get
            Set(value As eImagePosition)
                _imagePosition = value
                TextImageRelation = If(value = eImagePosition.Top, TextImageRelation.ImageAboveText, TextImageRelation.ImageBeforeText)
            End Set
        End Property

        Public Property TextAlignment As eButtonTextAlignment
            Get
                Return _textAlignment
            End Get
            Set(value As eButtonTextAlignment)
                _textAlignment = value
                TextAlign = If(value = eButtonTextAlignment.Left, ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter)
            End Set
        End Property

        Public Property TextColor As Color
            Get
                Return ForeColor
            End Get
            Set(value As Color)
                ForeColor = value
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If _checked = value Then Return
                _checked = value
                FlatAppearance.BorderSize = If(value, 2, 1)
                RaiseEvent CheckedChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            If AutoCheckOnClick Then Checked = Not Checked
            MyBase.OnClick(e)
        End Sub

        ''' <summary>Flashes the button the given number of times.</summary>
        Public Sub Pulse(count As Integer)
            If _pulseTimer IsNot Nothing Then Return
            _backBeforePulse = BackColor
            _pulseLeft = count * 2
            _pulseTimer = New Timer() With {.Interval = 400}
            _pulseTimer.Start()
        End Sub

        Private Sub PulseTick(sender As Object, e As EventArgs) Handles _pulseTimer.Tick
            _pulseLeft -= 1
            BackColor = If(_pulseLeft Mod 2 = 1, SystemColors.Highlight, _backBeforePulse)
            If _pulseLeft > 0 Then Return
            _pulseTimer.Stop()
            _pulseTimer.Dispose()
            _pulseTimer = Nothing
        End Sub
    End Class

    Public Class LabelX
        Inherits Label

        Public Sub New()
            BackgroundStyle = New ElementStyle(Me)
        End Sub

        Public ReadOnly Property BackgroundStyle As ElementStyle
        Public Property Symbol As String = ""
        Public Property SymbolSize As Single
        Public Property SymbolColor As Color
        Public Property SymbolSet As eSymbolSet
        Public Property ImageTextSpacing As Integer
        Public Property Style As eDotNetBarStyle
        Public Property WordWrap As Boolean

        Public Property PaddingLeft As Integer
            Get
                Return Padding.Left
            End Get
            Set(value As Integer)
                Padding = New Padding(value, Padding.Top, Padding.Right, Padding.Bottom)
            End Set
        End Property

        Public Property PaddingTop As Integer
            Get
                Return Padding.Top
            End Get
            Set(value As Integer)
                Padding = New Padding(Padding.Left, value, Padding.Right, Padding.Bottom)
            End Set
        End Property

        Public Property PaddingRight As Integer
            Get
                Return Padding.Right
            End Get
            Set(value As Integer)
                Padding = New Padding(Padding.Left, Padding.Top, value, Padding.Bottom)
            End Set
        End Property

        Public Property PaddingBottom As Integer
            Get
                Return Padding.Bottom
            End Get
            Set(value As Integer)
                Padding = New Padding(Padding.Left, Padding.Top, Padding.Right, value)
            End Set
        End Property

        Public Property TextAlignment As StringAlignment
            Get
                Return Horizontal(TextAlign)
            End Get
            Set(value As StringAlignment)
                TextAlign = Align(value, Vertical(TextAlign))
            End Set
        End Property

        Public Property TextLineAlignment As StringAlignment
            Get
                Return Vertical(TextAlign)
            End Get
            Set(value As StringAlignment)
                TextAlign = Align(Horizontal(TextAlign), value)
            End Set
        End Property

        Friend Shared Function Align(h As StringAlignment, v As StringAlignment) As ContentAlignment
            ' ContentAlignment: rows of 1,2,4 (top), 16,32,64 (middle), 256,512,1024 (bottom).
            Return CType((1 << (CInt(h))) << (4 * CInt(v)), ContentAlignment)
        End Function

        Private Shared Function Horizontal(a As ContentAlignment) As StringAlignment
            Dim n = CInt(a)
            Do While n > 4
                n >>= 4
            Loop
            Return If(n = 1, StringAlignment.Near, If(n = 2, StringAlignment.Center, StringAlignment.Far))
        End Function

        Private Shared Function Vertical(a As ContentAlignment) As StringAlignment
            Dim n = CInt(a)
            Return If(n < 16, StringAlignment.Near, If(n < 256, StringAlignment.Center, StringAlignment.Far))
        End Function

        ''' <summary>Draws a text with markup tags as markup (Markup.Draw), any other as a Label does.</summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Not Markup.IsMarkup(Text) Then
                MyBase.OnPaint(e)
                Return
            End If
            If Image IsNot Nothing Then DrawImage(e.Graphics, Image, ClientRectangle, ImageAlign)
            Markup.Draw(e.Graphics, Text, Font, ForeColor, ClientSize, Padding, TextAlignment, TextLineAlignment)
        End Sub
    End Class

    ''' <summary>A panel whose Style maps onto its colours and font, and that shows its Text (with link markup).</summary>
    Public Class PanelEx
        Inherits Panel

        Private _links As New List(Of KeyValuePair(Of Rectangle, String))

        Public Event MarkupLinkClick(sender As Object, e As MarkupLinkClickEventArgs)

        Public Sub New()
            Style = New ItemStyle(Me)
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Public ReadOnly Property Style As ItemStyle
        Public Property DisabledBackColor As Color
        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle

        <Browsable(True), EditorBrowsable(EditorBrowsableState.Always)>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Draws the text as markup (Markup.Draw).</summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            _links.Clear()
            If String.IsNullOrEmpty(Text) Then Return
            _links = Markup.Draw(e.Graphics, Text, Font, ForeColor, Size, Padding, Style.Alignment, Style.LineAlignment)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Cursor = If(_links.Any(Function(l) l.Key.Contains(e.Location)), Cursors.Hand, Cursors.Default)
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            For Each l In _links
                If l.Key.Contains(e.Location) Then
                    RaiseEvent MarkupLinkClick(Me, New MarkupLinkClickEventArgs(l.Value))
                    Return
                End If
            Next
            MyBase.OnMouseClick(e)
        End Sub
    End Class

    ''' <summary>Reads and draws the small text markup of panel titles and labels.</summary>
    Friend Module Markup

        Friend Class Part
            Public Text As String
            Public Bold As Boolean
            Public HRef As String
            Public Break As Boolean
        End Class

        Friend Function IsMarkup(text As String) As Boolean
            Return text IsNot Nothing AndAlso System.Text.RegularExpressions.Regex.IsMatch(text, "<(/?)(\w+)([^>]*)>")
        End Function

        Friend Function Parse(markupText As String) As List(Of Part)
            Dim parts As New List(Of Part)
            Dim bold = 0
            Dim href As String = Nothing
            For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(markupText, "<(/?)(\w+)([^>]*)>|[^<]+")
                If Not m.Value.StartsWith("<") Then
                    ' A line end is white space; only <br> breaks the line.
                    Dim t = System.Net.WebUtility.HtmlDecode(m.Value.Replace(vbCrLf, " ").Replace(vbLf, " ").Replace("&nbsp;", " "))
                    parts.Add(New Part With {.Text = t, .Bold = bold > 0, .HRef = href})
                    Continue For
                End If
                Dim closing = m.Groups(1).Value = "/"
                Select Case m.Groups(2).Value.ToLowerInvariant()
                    Case "b"
                        bold += If(closing, -1, 1)
                    Case "a"
                        If closing Then
                            href = Nothing
                        Else
                            Dim h = System.Text.RegularExpressions.Regex.Match(m.Groups(3).Value, "href\s*=\s*""([^""]*)""")
                            href = If(h.Success, h.Groups(1).Value, "")
                        End If
                    Case "br"
                        If Not closing Then parts.Add(New Part With {.Break = True})
                End Select
            Next
            Return parts
        End Function

        ''' <summary>
        ''' Draws the text in a control of the given size: &lt;b&gt; bold, &lt;a href&gt; links,
        ''' &lt;br&gt; (&lt;br/&gt;) line breaks, &amp;nbsp; spaces, other tags left out. Gives back
        ''' where the links are.
        ''' </summary>
        Friend Function Draw(g As Graphics, markupText As String, font As Font, foreColor As Color, area As Size, padding As Padding,
                             alignment As StringAlignment, lineAlignment As StringAlignment) As List(Of KeyValuePair(Of Rectangle, String))
            Dim links As New List(Of KeyValuePair(Of Rectangle, String))
            Dim lines As New List(Of List(Of Part)) From {New List(Of Part)}
            For Each p In Parse(markupText)
                If p.Break Then lines.Add(New List(Of Part)) Else lines.Last().Add(p)
            Next
            Dim sizes = lines.Select(Function(l) l.Select(Function(p) TextRenderer.MeasureText(g, p.Text, PartFont(font, p), Size.Empty, TextFormatFlags.NoPadding)).ToList()).ToList()
            Dim heights = sizes.Select(Function(s) If(s.Count = 0, font.Height, s.Max(Function(z) z.Height))).ToList()
            Dim y = If(lineAlignment = StringAlignment.Near, padding.Top, If(lineAlignment = StringAlignment.Far, area.Height - heights.Sum(), (area.Height - heights.Sum()) \ 2))
            For n = 0 To lines.Count - 1
                Dim total = sizes(n).Sum(Function(s) s.Width)
                Dim x = padding.Left
                If alignment = StringAlignment.Center Then x = Math.Max(padding.Left, (area.Width - total) \ 2)
                If alignment = StringAlignment.Far Then x = Math.Max(padding.Left, area.Width - total - padding.Right)
                For i = 0 To lines(n).Count - 1
                    Dim p = lines(n)(i)
                    Dim r As New Rectangle(x, y, sizes(n)(i).Width, heights(n))
                    TextRenderer.DrawText(g, p.Text, PartFont(font, p), r, If(p.HRef Is Nothing, foreColor, Color.Blue), TextFormatFlags.NoPadding Or TextFormatFlags.VerticalCenter)
                    If p.HRef IsNot Nothing Then links.Add(New KeyValuePair(Of Rectangle, String)(r, p.HRef))
                    x += sizes(n)(i).Width
                Next
                y += heights(n)
            Next
            Return links
        End Function

        Private Function PartFont(font As Font, p As Part) As Font
            If p.HRef IsNot Nothing Then Return New Font(font, FontStyle.Underline)
            If p.Bold Then Return New Font(font, FontStyle.Bold)
            Return font
        End Function
    End Module

    Public Class MarkupLinkClickEventArgs
        Inherits EventArgs

        Friend Sub New(href As String)
            Me.HRef = href
        End Sub

        Public ReadOnly Property HRef As String
    End Class

    Public Class ExpandedChangeEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>A panel with a title strip; clicking the title collapses it to the title or expands it.</summary>
    Public Class ExpandablePanel
        Inherits PanelEx

        Private _expanded As Boolean = True
        Private _expandedHeight As Integer

        Public Event ExpandedChanging(sender As Object, e As ExpandedChangeEventArgs)
        Public Event ExpandedChanged(sender As Object, e As ExpandedChangeEventArgs)

        Public Sub New()
            TitlePanel = New PanelEx() With {.Dock = DockStyle.Top, .Height = 26}
            TitlePanel.Style.LineAlignment = StringAlignment.Center
            Controls.Add(TitlePanel)
            AddHandler TitlePanel.MouseClick, Sub(s, e) If e.Button = MouseButtons.Left AndAlso TitlePanel.Cursor <> Cursors.Hand Then Expanded = Not Expanded
        End Sub

        Public ReadOnly Property TitlePanel As PanelEx
        Public Property CollapseDirection As eCollapseDirection

        ''' <summary>The title docks first (last in the z-order), so docked content goes below it.</summary>
        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If e.Control IsNot TitlePanel Then TitlePanel.SendToBack()
        End Sub

        Public ReadOnly Property TitleStyle As ItemStyle
            Get
                Return TitlePanel.Style
            End Get
        End Property

        Public Property TitleText As String
            Get
                Return TitlePanel.Text
            End Get
            Set(value As String)
                TitlePanel.Text = value
            End Set
        End Property

        Public Property TitleHeight As Integer
            Get
                Return TitlePanel.Height
            End Get
            Set(value As Integer)
                TitlePanel.Height = Math.Max(value, TitlePanel.Font.Height + 4)
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                If _expanded = value Then Return
                Dim e As New ExpandedChangeEventArgs()
                RaiseEvent ExpandedChanging(Me, e)
                _expanded = value
                If value Then
                    If _expandedHeight > 0 Then Height = _expandedHeight
                Else
                    _expandedHeight = Height
                    Height = TitlePanel.Height
                End If
                RaiseEvent ExpandedChanged(Me, e)
            End Set
        End Property
    End Class

    Public Class ItemStyle
        Private ReadOnly _owner As Control
        Private _font As Font
        Private _alignment As StringAlignment
        Private _lineAlignment As StringAlignment = StringAlignment.Center

        Friend Sub New(owner As Control)
            _owner = owner
            BackColor1 = New ColorEx(Sub(c) If Not c.IsEmpty Then _owner.BackColor = c)
            BackColor2 = New ColorEx(Nothing)
            ForeColor = New ColorEx(Sub(c) If Not c.IsEmpty Then _owner.ForeColor = c)
            BorderColor = New ColorEx(Nothing)
        End Sub

        Public ReadOnly Property BackColor1 As ColorEx
        Public ReadOnly Property BackColor2 As ColorEx
        Public ReadOnly Property ForeColor As ColorEx
        Public ReadOnly Property BorderColor As ColorEx
        Public Property GradientAngle As Integer
        Public Property Border As eBorderType
        Public Property BorderSide As eBorderSide
        Public Property BorderWidth As Integer
        Public Property MarginTop As Integer
        Public Property MarginLeft As Integer
        Public Property BackgroundImage As Image
        Public Property BackgroundImagePosition As eBackgroundImagePosition

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value
                If value IsNot Nothing Then _owner.Font = value
            End Set
        End Property

        Public Property Alignment As StringAlignment
            Get
                Return _alignment
            End Get
            Set(value As StringAlignment)
                _alignment = value
                _owner.Invalidate()
            End Set
        End Property

        Public Property LineAlignment As StringAlignment
            Get
                Return _lineAlignment
            End Get
            Set(value As StringAlignment)
                _lineAlignment = value
                _owner.Invalidate()
            End Set
        End Property
    End Class

    ''' <summary>A colour given directly or as a part of the colour scheme.</summary>
    Public Class ColorEx
        Private ReadOnly _apply As Action(Of Color)
        Private _color As Color

        Friend Sub New(apply As Action(Of Color))
            _apply = apply
        End Sub

        Public Property ColorSchemePart As eColorSchemePart

        Public Property Color As Color
            Get
                Return _color
            End Get
            Set(value As Color)
                _color = value
                _apply?.Invoke(value)
            End Set
        End Property
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Controls

    Public Class TextBoxX
        Inherits TextBox

        Private ReadOnly _button As New Button() With {.Dock = DockStyle.Right, .Visible = False, .Cursor = Cursors.Default,
            .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .FlatStyle = FlatStyle.Flat}

        Public Event ButtonCustomClick As EventHandler

        Public Sub New()
            Border = New ElementStyle(Me)
            ButtonCustom = New DevComponents.Editors.InputButtonSettings(_button)
            Controls.Add(_button)
            AddHandler _button.Click, Sub() RaiseEvent ButtonCustomClick(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property Border As ElementStyle
        Public ReadOnly Property ButtonCustom As DevComponents.Editors.InputButtonSettings
        Public Property DisabledBackColor As Color
        Public Property FocusHighlightEnabled As Boolean
        Public Property PreventEnterBeep As Boolean
        Public Property WatermarkText As String = ""
        Public Property WatermarkBehavior As eWatermarkBehavior

        ''' <summary>The watermark text is drawn while the box is empty.</summary>
        Protected Overrides Sub WndProc(ByRef m As Message)
            MyBase.WndProc(m)
            Const WM_PAINT = &HF
            If m.Msg = WM_PAINT AndAlso TextLength = 0 AndAlso WatermarkText <> "" AndAlso
               (WatermarkBehavior = eWatermarkBehavior.HideNonEmpty OrElse Not Focused) Then
                Using g = CreateGraphics()
                    TextRenderer.DrawText(g, WatermarkText, Font, ClientRectangle, SystemColors.GrayText, TextFormatFlags.Left)
                End Using
            End If
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If PreventEnterBeep AndAlso e.KeyChar = ChrW(13) Then e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub
    End Class

    Public Enum eSlideSide
        Left
        Right
    End Enum

    ''' <summary>A panel that is open (at OpenBounds) or slid out of view beside its parent.</summary>
    Public Class SlidePanel
        Inherits Panel

        Private _isOpen As Boolean = True

        Public Event IsOpenChanged As EventHandler

        Public Property SlideSide As eSlideSide
        Public Property OpenBounds As Rectangle
        Public Property UsesBlockingAnimation As Boolean
        Public Property SlideOutButtonVisible As Boolean
        Public Property AnimationTime As Integer

        Public Property IsOpen As Boolean
            Get
                Return _isOpen
            End Get
            Set(value As Boolean)
                If _isOpen = value Then Return
                _isOpen = value
                If value Then
                    If Not OpenBounds.IsEmpty Then Bounds = OpenBounds
                    BringToFront()
                Else
                    If OpenBounds.IsEmpty OrElse Bounds.Location = OpenBounds.Location Then OpenBounds = Bounds
                    Dim parentWidth = If(Parent Is Nothing, Width, Parent.ClientSize.Width)
                    Left = If(SlideSide = eSlideSide.Right, parentWidth, -Width)
                End If
                RaiseEvent IsOpenChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>The panel moves at once, so there is no animation to wait for.</summary>
        Public Sub WaitForCurrentAnimationFinish()
        End Sub
    End Class

    ''' <summary>A check box shown as a switch: Value is Checked, the text shows OnText or OffText.</summary>
    Public Class SwitchButton
        Inherits CheckBox

        Public Event ValueChanged As EventHandler

        Public Sub New()
            BackgroundStyle = New ElementStyle(Me)
            Appearance = Appearance.Button
            TextAlign = ContentAlignment.MiddleCenter
            ShowText()
        End Sub

        Public ReadOnly Property BackgroundStyle As ElementStyle
        Public Property Style As eDotNetBarStyle
        Public Property FocusCuesEnabled As Boolean

        Private _onText As String = "ON"
        Private _offText As String = "OFF"

        Public Property OnText As String
            Get
                Return _onText
            End Get
            Set(value As String)
                _onText = value
                ShowText()
            End Set
        End Property

        Public Property OffText As String
            Get
                Return _offText
            End Get
            Set(value As String)
                _offText = value
                ShowText()
            End Set
        End Property

        Public Property Value As Boolean
            Get
                Return Checked
            End Get
            Set(value As Boolean)
                Checked = value
            End Set
        End Property

        Private Sub ShowText()
            Text = If(Checked, _onText, _offText)
        End Sub

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            MyBase.OnCheckedChanged(e)
            ShowText()
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>Paints a turning arc while IsRunning; with a Maximum it paints Value as a ring.</summary>
    Public Class CircularProgress
        Inherits Control

        Private WithEvents _timer As New Timer() With {.Interval = 50}
        Private _angle As Integer
        Private _isRunning As Boolean
        Private _value As Integer
        Private _animationSpeed As Integer = 100

        Public Sub New()
            BackgroundStyle = New ElementStyle(Me)
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
        End Sub

        Public ReadOnly Property BackgroundStyle As ElementStyle
        Public Property ProgressColor As Color = Color.DodgerBlue
        Public Property ProgressBarType As eCircularProgressType
        Public Property Style As eDotNetBarStyle
        Public Property FocusCuesEnabled As Boolean
        Public Property Maximum As Integer = 100
        Public Property ProgressTextFormat As String = "{0}%"
        Public Property ProgressTextVisible As Boolean
        Public Property SpokeBorderLight As Color

        Public Property AnimationSpeed As Integer
            Get
                Return _animationSpeed
            End Get
            Set(value As Integer)
                _animationSpeed = value
                _timer.Interval = Math.Max(10, value \ 2)
            End Set
        End Property

        Public Property IsRunning As Boolean
            Get
                Return _isRunning
            End Get
            Set(value As Boolean)
                _isRunning = value
                _timer.Enabled = value
                Invalidate()
            End Set
        End Property

        Public Property Value As Integer
            Get
                Return _value
            End Get
            Set(value As Integer)
                _value = value
                Invalidate()
            End Set
        End Property

        Private Sub Tick(sender As Object, e As EventArgs) Handles _timer.Tick
            _angle = (_angle + 12) Mod 360
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim side = Math.Min(Width, Height) - 6
            If side <= 4 Then Return
            Dim thick = Math.Max(2, side \ 8)
            Dim r As New Rectangle((Width - side) \ 2, (Height - side) \ 2, side, side)
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Using pen As New Pen(ProgressColor, thick)
                If _value > 0 AndAlso Maximum > 0 Then
                    Using back As New Pen(Color.FromArgb(40, ProgressColor), thick)
                        e.Graphics.DrawEllipse(back, r)
                    End Using
                    e.Graphics.DrawArc(pen, r, -90, 360.0F * Math.Min(_value, Maximum) / Maximum)
                ElseIf _isRunning Then
                    e.Graphics.DrawArc(pen, r, _angle, 100)
                End If
            End Using
            If ProgressTextVisible AndAlso _value > 0 Then
                TextRenderer.DrawText(e.Graphics, String.Format(ProgressTextFormat, _value), Font, ClientRectangle, ForeColor,
                    TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>0 is a plain bar.</summary>
    Public Enum eProgressItemType
        Marquee = 1
    End Enum

    Public Class ProgressBarX
        Inherits ProgressBar

        Public Property ProgressType As eProgressItemType
            Get
                Return If(Style = ProgressBarStyle.Marquee, eProgressItemType.Marquee, CType(0, eProgressItemType))
            End Get
            Set(value As eProgressItemType)
                Style = If(value = eProgressItemType.Marquee, ProgressBarStyle.Marquee, ProgressBarStyle.Continuous)
            End Set
        End Property
    End Class

    ''' <summary>A combo box; owner-drawn items are drawn with their image (ComboItem) and text.</summary>
    Public Class ComboBoxEx
        Inherits ComboBox

        Public Property FocusHighlightEnabled As Boolean
        Public Property Style As eDotNetBarStyle

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            MyBase.OnDrawItem(e)
            e.DrawBackground()
            If e.Index < 0 Then Return
            Dim item = Items(e.Index)
            Dim x = e.Bounds.X + 2
            Dim ci = TryCast(item, DevComponents.Editors.ComboItem)
            If ci IsNot Nothing AndAlso ci.Image IsNot Nothing Then
                Dim h = Math.Min(ci.Image.Height, e.Bounds.Height)
                e.Graphics.DrawImage(ci.Image, x, e.Bounds.Y + (e.Bounds.Height - h) \ 2, h * ci.Image.Width \ Math.Max(1, ci.Image.Height), h)
                x += h + 4
            End If
            TextRenderer.DrawText(e.Graphics, GetItemText(item), e.Font, New Rectangle(x, e.Bounds.Y, e.Bounds.Right - x, e.Bounds.Height),
                e.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
            e.DrawFocusRectangle()
        End Sub
    End Class

    Public Enum eLineEndType
        Arrow = 1
    End Enum

    ''' <summary>Paints a horizontal or vertical line in ForeColor.</summary>
    Public Class Line
        Inherits Control

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        Public Property Thickness As Integer = 1
        Public Property VerticalLine As Boolean
        Public Property EndLineCap As eLineEndType
        Public Property EndLineCapSize As Size

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using pen As New Pen(ForeColor, Thickness)
                If EndLineCap = eLineEndType.Arrow Then pen.CustomEndCap = New Drawing2D.AdjustableArrowCap(Math.Max(2, EndLineCapSize.Width \ 2), Math.Max(2, EndLineCapSize.Height \ 2))
                If VerticalLine Then
                    e.Graphics.DrawLine(pen, Width \ 2, 0, Width \ 2, Height - 1)
                Else
                    e.Graphics.DrawLine(pen, 0, Height \ 2, Width - 1, Height \ 2)
                End If
            End Using
        End Sub
    End Class

    Public Class ReflectionImage
        Inherits PictureBox

        Public Sub New()
            BackgroundStyle = New ElementStyle(Me)
            SizeMode = PictureBoxSizeMode.CenterImage
        End Sub

        Public ReadOnly Property BackgroundStyle As ElementStyle
    End Class

    Public Class RichTextBoxEx
        Inherits RichTextBox

        Public Sub New()
            BackgroundStyle = New ElementStyle(Me)
        End Sub

        Public ReadOnly Property BackgroundStyle As ElementStyle

        Public Property BackColorRichTextBox As Color
            Get
                Return BackColor
            End Get
            Set(value As Color)
                BackColor = value
            End Set
        End Property
    End Class

    Public Class DataGridViewX
        Inherits DataGridView
    End Class

    Public Class CheckBoxX
        Inherits CheckBox
    End Class

End Namespace
