' Stand-in for DevComponents DotNetBar (toasts, message and task dialogs, tooltips, validators),
' written from the program's calls.

Namespace DevComponents.DotNetBar

    Public Enum eToastPosition
        TopCenter
        MiddleCenter
    End Enum

    Public Enum eToastGlowColor
        None
    End Enum

    ''' <summary>Shows a short message over a control for a given time.</summary>
    Public NotInheritable Class ToastNotification
        Private Sub New()
        End Sub

        Private Shared ReadOnly Toasts As New List(Of KeyValuePair(Of Control, Label))

        Public Shared Property ToastBackColor As Color = Color.FromArgb(64, 64, 64)
        Public Shared Property ToastForeColor As Color = Color.White
        Public Shared Property ToastFont As Font

        ''' <summary>Puts the message on the parent's form, over the parent, for timeoutMs milliseconds.</summary>
        Public Shared Sub Show(parent As Control, message As String, image As Image, timeoutMs As Integer,
                               glowColor As eToastGlowColor, position As eToastPosition)
            Dim host As Control = If(parent.FindForm(), parent)
            Dim toast As New Label() With {
                .AutoSize = True, .Text = message, .Image = image, .BackColor = ToastBackColor, .ForeColor = ToastForeColor,
                .Font = If(ToastFont, parent.Font), .Padding = New Padding(If(image Is Nothing, 12, image.Width + 16), 10, 12, 10),
                .ImageAlign = ContentAlignment.MiddleLeft, .MaximumSize = New Size(Math.Max(200, host.ClientSize.Width - 40), 0)}
            host.Controls.Add(toast)
            Dim area = If(host Is parent, host.ClientRectangle, host.RectangleToClient(parent.RectangleToScreen(parent.ClientRectangle)))
            Dim x = area.Left + (area.Width - toast.Width) \ 2
            Dim y = If(position = eToastPosition.TopCenter, area.Top + 10, area.Top + (area.Height - toast.Height) \ 2)
            toast.Location = New Point(Math.Max(0, x), Math.Max(0, y))
            toast.BringToFront()
            Dim entry As New KeyValuePair(Of Control, Label)(parent, toast)
            Toasts.Add(entry)
            Dim timer As New Timer() With {.Interval = Math.Max(1, timeoutMs)}
            AddHandler timer.Tick, Sub()
                                       timer.Dispose()
                                       Remove(entry)
                                   End Sub
            timer.Start()
        End Sub

        ''' <summary>Takes down the toasts shown over the parent.</summary>
        Public Shared Sub Close(parent As Control)
            For Each entry In Toasts.Where(Function(t) t.Key Is parent).ToList()
                Remove(entry)
            Next
        End Sub

        Private Shared Sub Remove(entry As KeyValuePair(Of Control, Label))
            If Not Toasts.Remove(entry) Then Return
            entry.Value.Parent?.Controls.Remove(entry.Value)
            entry.Value.Dispose()
        End Sub
    End Class

    ''' <summary>A modal message box; returns the button pressed.</summary>
    Public NotInheritable Class MessageBox
        Private Sub New()
        End Sub

        Public Shared Function Show(owner As IWin32Window, text As String, caption As String,
                                    buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return System.Windows.Forms.MessageBox.Show(owner, text, caption, buttons, icon)
        End Function
    End Class

    Public Enum eTaskDialogResult
        Custom1 = 1
        Custom2
    End Enum

    ''' <summary>Task dialogs. No built file shows one, so Close finds none open.</summary>
    Public NotInheritable Class TaskDialog
        Private Sub New()
        End Sub

        Public Shared Sub Close(result As eTaskDialogResult)
        End Sub
    End Class

    ''' <summary>Balloon tips shown for controls; the program sets only these options.</summary>
    Public Class BalloonTip
        Inherits Component

        Public Property AutoCloseTimeOut As Integer
        Public Property CaptionImage As Image
        Public Property Enabled As Boolean = True
        Public Property ShowCloseButton As Boolean
    End Class

    Public Class SuperTooltip
        Inherits Component

        Public Property LicenseKey As String
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Validator

    Public Enum eHighlightColor
        Red = 1
    End Enum

    ''' <summary>Fails when the control's text is empty or white space.</summary>
    Public Class RequiredFieldValidator
        Inherits Component

        Friend ReadOnly ErrorMessage As String

        Public Sub New(errorMessage As String)
            Me.ErrorMessage = errorMessage
        End Sub

        Public Property HighlightColor As eHighlightColor
    End Class

    ''' <summary>Marks the controls of a form that are not valid.</summary>
    Public Class Highlighter
        Inherits Component

        Public Property ContainerControl As Control
        Public Property LicenseKey As String
    End Class

    ''' <summary>Checks controls with their validators; errors go to the ErrorProvider and the highlighter.</summary>
    Public Class SuperValidator
        Inherits Component

        Private ReadOnly _validators As New List(Of KeyValuePair(Of Control, RequiredFieldValidator))
        Private ReadOnly _backColors As New Dictionary(Of Control, Color)

        Public Property ContainerControl As Control
        Public Property ErrorProvider As ErrorProvider
        Public Property Highlighter As Highlighter
        Public Property LicenseKey As String

        Public Sub SetValidator1(control As Control, validator As RequiredFieldValidator)
            _validators.Add(New KeyValuePair(Of Control, RequiredFieldValidator)(control, validator))
        End Sub

        ''' <summary>True when every control is valid.</summary>
        Public Function Validate() As Boolean
            Dim allValid = True
            For Each v In _validators
                Dim valid = Not String.IsNullOrWhiteSpace(v.Key.Text)
                allValid = allValid AndAlso valid
                ErrorProvider?.SetError(v.Key, If(valid, "", v.Value.ErrorMessage))
                If Highlighter Is Nothing OrElse CInt(v.Value.HighlightColor) = 0 Then Continue For
                If Not _backColors.ContainsKey(v.Key) Then _backColors(v.Key) = v.Key.BackColor
                v.Key.BackColor = If(valid, _backColors(v.Key), Color.MistyRose)
            Next
            Return allValid
        End Function
    End Class

End Namespace
