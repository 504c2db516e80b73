' Shows DotNetBar toast notifications in error, info and warning variants, each a thin wrapper
' that chooses an image and colors and forwards to the private ShowToast. The module constructor
' runs once before first use. It calls MapFactoryTemplate.SetCollection, sets the shared toast
' font and loads the two 24-pixel images. ShowToast moves the work onto the parent's UI thread,
' then sets the shared ToastNotification back and fore colors before every Show.
Imports DevComponents.DotNetBar
Imports AlteRix.Common
Imports AlteRix.Templates

Namespace AlteRix.Resolver

    Friend Module ConfigThreadResolver

        ''' <summary>
        ''' Shared by both error and warning toasts.
        ''' </summary>
        Private ReadOnly errorImage As Image
        ''' <summary>
        ''' Fallback for any toast called without an image.
        ''' </summary>
        Private ReadOnly defaultToastImage As Image

        Sub New()
            MapFactoryTemplate.SetCollection()
            ' ToastFont is shared, so this one font applies to every later toast.
            ToastNotification.ToastFont = New Font("Segoe UI", 12.0F)
            errorImage = ConfigAnnotation.GetImage("broken", ReferenceUpdateType.Size24)
            defaultToastImage = ConfigAnnotation.GetImage("help_about", ReferenceUpdateType.Size24)
        End Sub

        ''' <summary>
        ''' Show Toast error notification
        ''' </summary>
        ''' <param name="parent">The parent.</param>
        ''' <param name="errorText">The error text.</param>
        ''' <param name="position">The position.</param>
        ''' <param name="glowColor">Color of the glow.</param>
        ''' <param name="interval">The interval.</param>
        Public Sub ShowErrorToast(parent As Control, errorText As String, Optional position As eToastPosition = eToastPosition.MiddleCenter, Optional glowColor As eToastGlowColor = eToastGlowColor.None, Optional interval As Integer = 3000)
            ' The error variant gets a crimson background; with no font color it falls to white
            ' text.
            ShowToast(parent, errorText, position, glowColor, errorImage, Color.Crimson, interval, Nothing)
        End Sub

        ''' <summary>
        ''' Show Toast info notification
        ''' </summary>
        ''' <param name="parent">The parent.</param>
        ''' <param name="infoText">The information text.</param>
        ''' <param name="position">The position.</param>
        ''' <param name="glowColor">Color of the glow.</param>
        ''' <param name="toastImage">The toast image.</param>
        ''' <param name="interval">The interval.</param>
        Public Sub ShowInfoToast(parent As Control, infoText As String, Optional position As eToastPosition = eToastPosition.TopCenter, Optional glowColor As eToastGlowColor = eToastGlowColor.None, Optional toastImage As Image = Nothing, Optional interval As Integer = 3000)
            ' When toastImage is Nothing, ShowToast substitutes the default image.
            ShowToast(parent, infoText, position, glowColor, toastImage, Color.FromArgb(43, 87, 154), interval, Nothing)
        End Sub

        ''' <summary>
        ''' Show warning Toast notification
        ''' </summary>
        ''' <param name="parent">The parent.</param>
        ''' <param name="warningText">The warning text.</param>
        ''' <param name="position">The position.</param>
        ''' <param name="glowColor">Color of the glow.</param>
        ''' <param name="interval">The interval.</param>
        Public Sub ShowWarningToast(parent As Control, warningText As String, Optional position As eToastPosition = eToastPosition.MiddleCenter, Optional glowColor As eToastGlowColor = eToastGlowColor.None, Optional interval As Integer = 3000)
            ' The warning variant reuses the error image on a yellow background with black text.
            ShowToast(parent, warningText, position, glowColor, errorImage, Color.FromArgb(254, 212, 28), interval, Color.Black)
        End Sub

        Private Sub ShowToast(parent As Control, infoText As String, Optional position As eToastPosition = eToastPosition.TopCenter, Optional glowColor As eToastGlowColor = eToastGlowColor.None, Optional toastImage As Image = Nothing, Optional backColor As Color? = Nothing, Optional interval As Integer = 3000, Optional fontColor As Color? = Nothing)
            ' A missing parent drops the toast silently.
            If parent Is Nothing Then Return
            If parent.InvokeRequired Then
                ' From another thread, the same call is queued on the parent's thread and this
                ' call returns at once; the queued call then takes the Else branch.
                parent.BeginInvoke(New MethodInvoker(Sub() ShowToast(parent, infoText, position, glowColor, toastImage, backColor, interval, fontColor)))
            Else
                Dim shownImage As Image = toastImage
                If shownImage Is Nothing Then shownImage = defaultToastImage
                ' Both colors are reset on every call because they are shared settings; otherwise
                ' a warning's black text would carry over to the next toast.
                If backColor.HasValue Then
                    ToastNotification.ToastBackColor = backColor.Value
                Else
                    ToastNotification.ToastBackColor = Color.FromArgb(43, 87, 154)
                End If

                If fontColor.HasValue Then
                    ToastNotification.ToastForeColor = fontColor.Value
                Else
                    ToastNotification.ToastForeColor = Color.White
                End If

                ' Interval is in milliseconds, 3000 by default.
                ToastNotification.Show(parent, infoText, shownImage, interval, glowColor, position)
            End If
        End Sub

        Public Sub CloseAllToasts(parent As Control)
            ToastNotification.Close(parent)
        End Sub
    End Module
End Namespace
