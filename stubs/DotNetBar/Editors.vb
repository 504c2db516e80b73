' Stand-in for DevComponents Editors, written from the program's calls.

Namespace DevComponents.Editors

    Public Enum eHorizontalAlignment
        Center = 1
    End Enum

    ''' <summary>An entry of a combo box: text and image; shows as its text.</summary>
    Public Class ComboItem
        Public Sub New(text As String, image As Image)
            Me.Text = text
            Me.Image = image
        End Sub

        Friend ReadOnly Text As String
        Friend ReadOnly Image As Image
        Public Property Tag As Object

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>A button of an input control (shown by the control when it has one).</summary>
    Public Class InputButtonSettings
        Private ReadOnly _button As New Button()

        Friend Sub New()
        End Sub

        Friend Sub New(button As Button)
            _button = button
        End Sub

        Public Property Checked As Boolean
        Public Property Shortcut As eShortcut

        Public Property Visible As Boolean
            Get
                Return _button.Visible
            End Get
            Set(value As Boolean)
                _button.Visible = value
            End Set
        End Property

        Public Property Text As String
            Get
                Return _button.Text
            End Get
            Set(value As String)
                _button.Text = value
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _button.Enabled
            End Get
            Set(value As Boolean)
                _button.Enabled = value
            End Set
        End Property
    End Class

    ''' <summary>A whole-number input; the number is shown with DisplayFormat.</summary>
    Public Class IntegerInput
        Inherits NumericUpDown

        Private _displayFormat As String = ""

        Public Sub New()
            BackgroundStyle = New ElementStyle(Me)
            Maximum = Integer.MaxValue
            Minimum = Integer.MinValue
        End Sub

        Public ReadOnly Property BackgroundStyle As ElementStyle
        Public ReadOnly Property ButtonFreeText As New InputButtonSettings()
        Public Property FocusHighlightEnabled As Boolean

        Public Shadows Property Value As Integer
            Get
                Return CInt(MyBase.Value)
            End Get
            Set(value As Integer)
                MyBase.Value = Math.Max(Minimum, Math.Min(Maximum, value))
            End Set
        End Property

        Public Property MinValue As Integer
            Get
                Return CInt(Minimum)
            End Get
            Set(value As Integer)
                Minimum = value
            End Set
        End Property

        Public Property MaxValue As Integer
            Get
                Return CInt(Maximum)
            End Get
            Set(value As Integer)
                Maximum = value
            End Set
        End Property

        Public Property DisplayFormat As String
            Get
                Return _displayFormat
            End Get
            Set(value As String)
                _displayFormat = value
                UpdateEditText()
            End Set
        End Property

        Public Property InputHorizontalAlignment As eHorizontalAlignment
            Get
                Return If(TextAlign = HorizontalAlignment.Center, eHorizontalAlignment.Center, CType(0, eHorizontalAlignment))
            End Get
            Set(value As eHorizontalAlignment)
                TextAlign = If(value = eHorizontalAlignment.Center, HorizontalAlignment.Center, HorizontalAlignment.Left)
            End Set
        End Property

        Protected Overrides Sub UpdateEditText()
            ' Text set by the control itself is no typing of the user.
            ChangingText = True
            Text = If(String.IsNullOrEmpty(_displayFormat), CInt(MyBase.Value).ToString(), CInt(MyBase.Value).ToString(_displayFormat))
        End Sub

        ''' <summary>Reads the digits of the typed text (the format's words are left out).</summary>
        Protected Overrides Sub ValidateEditText()
            Dim digits = New String(Text.Where(Function(c) Char.IsDigit(c) OrElse c = "-"c).ToArray())
            UserEdit = False
            Dim n As Integer
            If Integer.TryParse(digits, n) Then Value = n
            UpdateEditText()
        End Sub
    End Class

End Namespace
