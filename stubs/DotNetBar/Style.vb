' Stand-in for DevComponents DotNetBar (style objects, style manager, colour tables, renderers and
' enumerations), written from the program's calls. Style objects keep what is set on them and map
' values onto the WinForms control that owns them where they can.

Namespace DevComponents.DotNetBar

    ''' <summary>Style values of a control part; BackColor, TextColor and Font go onto the owning control.</summary>
    Public Class ElementStyle
        Inherits Component

        Private ReadOnly _owner As Control
        Private _backColor As Color
        Private _textColor As Color
        Private _font As Font
        Private _textAlignment As eStyleTextAlignment

        Public Sub New()
        End Sub

        Friend Sub New(owner As Control)
            _owner = owner
        End Sub

        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property [Class] As String = ""
        Public Property CornerType As eCornerType
        Public Property CornerDiameter As Integer
        Public Property BackColor2 As Color
        Public Property BackColorGradientAngle As Integer
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property BorderColor As Color
        Public Property BorderColor2 As Color
        Public Property BorderTop As eStyleBorderType
        Public Property BorderBottom As eStyleBorderType
        Public Property BorderLeft As eStyleBorderType
        Public Property BorderRight As eStyleBorderType
        Public Property BorderTopWidth As Integer
        Public Property BorderBottomWidth As Integer
        Public Property BorderLeftWidth As Integer
        Public Property BorderRightWidth As Integer
        Public Property BorderTopColorSchemePart As eColorSchemePart
        Public Property WordWrap As Boolean
        Public Property PaddingTop As Integer
        Public Property PaddingBottom As Integer
        Public Property PaddingLeft As Integer
        Public Property PaddingRight As Integer

        Public Property BackColor As Color
            Get
                Return _backColor
            End Get
            Set(value As Color)
                _backColor = value
                If _owner IsNot Nothing AndAlso Not value.IsEmpty Then _owner.BackColor = value
            End Set
        End Property

        Public Property TextColor As Color
            Get
                Return If(_textColor.IsEmpty AndAlso _owner IsNot Nothing, _owner.ForeColor, _textColor)
            End Get
            Set(value As Color)
                _textColor = value
                If _owner IsNot Nothing AndAlso Not value.IsEmpty Then _owner.ForeColor = value
            End Set
        End Property

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value
                If _owner IsNot Nothing AndAlso value IsNot Nothing Then _owner.Font = value
            End Set
        End Property

        Public Property TextAlignment As eStyleTextAlignment
            Get
                Return _textAlignment
            End Get
            Set(value As eStyleTextAlignment)
                _textAlignment = value
                Dim l = TryCast(_owner, Label)
                If l IsNot Nothing Then l.TextAlign = LabelX.Align(CType(CInt(value), StringAlignment), StringAlignment.Center)
                Dim p = TryCast(_owner, PictureBox)
                If p IsNot Nothing AndAlso value = eStyleTextAlignment.Center Then p.SizeMode = PictureBoxSizeMode.CenterImage
            End Set
        End Property
    End Class

    ''' <summary>The application-wide style; kept for the program to read back.</summary>
    Public NotInheritable Class StyleManager
        Private Sub New()
        End Sub

        Public Shared Property Style As eStyle = eStyle.VisualStudio2012Light
        Public Shared Property ColorTint As Color
        Public Shared Property MetroColorGeneratorParameters As Metro.ColorTables.MetroColorGeneratorParameters =
            Metro.ColorTables.MetroColorGeneratorParameters.Default

        Public Shared Function IsMetro(style As eStyle) As Boolean
            Return style = eStyle.Metro OrElse style = eStyle.OfficeMobile2014 OrElse style = eStyle.VisualStudio2012Light
        End Function

        Public Shared Sub ChangeStyle(newStyle As eStyle, blendColor As Color)
            Style = newStyle
            ColorTint = blendColor
        End Sub
    End Class

    Public Enum eStyle
        Office2010Blue
        VisualStudio2012Light
        Metro
        OfficeMobile2014
        Office2007Black
        Office2007Blue
        Office2007Silver
        Office2007VistaGlass
        Office2010Black
        Office2010Silver
        VisualStudio2010Blue
        Windows7Blue
    End Enum

    Public Enum eCornerType
        Square
    End Enum

    Public Enum eDotNetBarStyle
        OfficeXP
        StyleManagerControlled
    End Enum

    Public Enum eButtonStyle
        ImageAndText
    End Enum

    Public Enum eButtonColor
        Flat
        Orange
        OrangeWithBackground
    End Enum

    Public Enum eButtonTextAlignment
        Left = 1
    End Enum

    Public Enum eImagePosition
        Top = 1
    End Enum

    Public Enum eColorSchemePart
        ItemText = 1
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
        SplitterBorder
    End Enum

    Public Enum eHorizontalItemsAlignment
        Center = 1
    End Enum

    Public Enum eVerticalItemsAlignment
        Middle = 1
    End Enum

    Public Enum eItemAlignment
        Center = 1
        Far
    End Enum

    Public Enum eCheckBoxStyle
        CheckBox
    End Enum

    Public Enum eOrientation
        Vertical = 1
    End Enum

    Public Enum eSuperTabStyle
        Office2007
        Office2010BackstageBlue
    End Enum

    Public Enum eWatermarkBehavior
        HideNonEmpty = 1
    End Enum

    Public Enum eSymbolSet
        Material = 1
    End Enum

    Public Enum eBorderType
        SingleLine = 1
        RaisedInner
    End Enum

    Public Enum eBorderSide
        Top = 1
    End Enum

    Public Enum eStyleBorderType
        Solid = 1
    End Enum

    ''' <summary>The same numbers as StringAlignment (0 is Near).</summary>
    Public Enum eStyleTextAlignment
        Center = 1
    End Enum

    Public Enum eBackgroundImagePosition
        Center = 1
        CenterLeft
    End Enum

    Public Enum eShortcut
        F2 = Keys.F2
        F5 = Keys.F5
    End Enum

    Public Enum eRibbonTabColor
        Orange = 1
    End Enum

    Public Enum eCollapseDirection
        TopToBottom
    End Enum

    Public Enum eScrollBarAppearance
        ApplicationScroll = 1
    End Enum

    Public Enum eTabStripAlignment
        Bottom = 1
    End Enum

    Public Enum eBarType
        StatusBar = 1
    End Enum

    Public Enum eGrabHandleStyle
        ResizeHandle = 1
    End Enum

    Public Enum eCircularProgressType
        Donut = 1
    End Enum

End Namespace

Namespace DevComponents.DotNetBar.Metro

    ''' <summary>
    ''' A Metro form draws its own caption and frame inside its client area, so its Width and Height,
    ''' by which the program lays out its panels, are those of the client area.
    ''' </summary>
    Public Class MetroAppForm
        Inherits Form

        Public Shadows ReadOnly Property Width As Integer
            Get
                Return ClientSize.Width
            End Get
        End Property

        Public Shadows ReadOnly Property Height As Integer
            Get
                Return ClientSize.Height
            End Get
        End Property
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Metro.ColorTables

    ''' <summary>A colour theme: a name and the base colour that accents are made from.</summary>
    Public Structure MetroColorGeneratorParameters
        Friend Sub New(baseColor As Color, themeName As String)
            Me.BaseColor = baseColor
            Me.ThemeName = themeName
        End Sub

        Public ReadOnly Property BaseColor As Color
        Public ReadOnly Property ThemeName As String

        Public Shared ReadOnly Property [Default] As New MetroColorGeneratorParameters(Color.FromArgb(0, 122, 204), "Default")
        Public Shared ReadOnly Property VisualStudio2012Light As New MetroColorGeneratorParameters(Color.FromArgb(0, 122, 204), "Visual Studio 2012 Light")

        Public Shared Function GetAllPredefinedThemes() As MetroColorGeneratorParameters()
            Return {[Default], VisualStudio2012Light,
                New MetroColorGeneratorParameters(Color.FromArgb(16, 124, 16), "Green"),
                New MetroColorGeneratorParameters(Color.FromArgb(202, 81, 0), "Orange"),
                New MetroColorGeneratorParameters(Color.FromArgb(104, 33, 122), "Purple"),
                New MetroColorGeneratorParameters(Color.FromArgb(164, 38, 44), "Red"),
                New MetroColorGeneratorParameters(Color.FromArgb(0, 72, 133), "Dark Blue")}
        End Function
    End Structure

    Public Class MetroColorTable
        Public ReadOnly Property MetroStatusBar As New MetroStatusBarColorTable()
    End Class

    Public Class MetroStatusBarColorTable
        Public ReadOnly Property BackgroundStyle As New ElementStyle()
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Metro.Rendering

    Public NotInheritable Class MetroRender
        Private Sub New()
        End Sub

        ''' <summary>Colours made from the style manager's current theme.</summary>
        Public Shared Function GetColorTable() As ColorTables.MetroColorTable
            Dim t As New ColorTables.MetroColorTable()
            t.MetroStatusBar.BackgroundStyle.BackColor = StyleManager.MetroColorGeneratorParameters.BaseColor
            Return t
        End Function
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Rendering

    Public NotInheritable Class GlobalManager
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Renderer As New Office2007Renderer()
    End Class

    Public Class Office2007Renderer
        Public ReadOnly Property ColorTable As New Office2007ColorTable()
    End Class

    Public Class Office2007ColorTable
        Public ReadOnly Property TabControl As New Office2007TabColorTable()
    End Class

    Public Class Office2007TabColorTable
        Public ReadOnly Property TabBackground As New LinearGradientColorTable(SystemColors.Control)
        Public ReadOnly Property [Default] As New TabItemColorTable()
    End Class

    Public Class LinearGradientColorTable
        Friend Sub New(start As Color)
            Me.Start = start
        End Sub

        Public ReadOnly Property Start As Color
    End Class

    Public Class TabItemColorTable
        Public ReadOnly Property Text As Color = SystemColors.ControlText
    End Class

End Namespace
