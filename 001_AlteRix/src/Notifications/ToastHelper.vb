Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports DisplayHelpers
Imports AlteRix.UI

Namespace Notifications
''' <summary>
''' Wraps the shared DotNetBar ToastNotification. The static constructor sets the font and icons
''' once, before the first toast is shown.
''' </summary>
Module ToastHelper
#Region "Private Fields"

    Private ReadOnly ErrorToastImage As Image
    Private ReadOnly InfoToastImage As Image

#End Region

#Region "Private Constructors"

    ''' <summary>
    '''     Static constructor.
    ''' </summary>
    Sub New()
        Dim appFontSize As Single = 12
        ' ToastFont is a shared setting of ToastNotification, so this font applies to every toast
        ' in the process.
        ToastNotification.ToastFont = New Font("Segoe UI", appFontSize)
        ErrorToastImage = DpiScaler.GetImage("broken", UiImageSize.Small_24)
        InfoToastImage = DpiScaler.GetImage("help_about", UiImageSize.Small_24)
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    '''     Shows a toast with error icon and dark red background color (by default).
    ''' </summary>
    ''' <param name="parent">Control on top of which toast should be displayed.</param>
    ''' <param name="errorText">Notification Text.</param>
    ''' <param name="position">Notification position.</param>
    ''' <param name="glowColor">Notification toast glow color.</param>
    ''' <param name="interval">Notification interval.</param>
    Public Sub ShowErrorToast(parent As Control, errorText As String,
                                     Optional position As eToastPosition = eToastPosition.MiddleCenter,
                                     Optional glowColor As eToastGlowColor = eToastGlowColor.None,
                                     Optional interval As Integer = 3000)
        ShowToast(parent, errorText, position, glowColor, ErrorToastImage, Color.Crimson, interval)
    End Sub

    ''' <summary>
    '''     Shows a toast with info icon and blue background color (by default).
    ''' </summary>
    ''' <param name="parent">Control on top of which toast should be displayed.</param>
    ''' <param name="infoText">Notification Text.</param>
    ''' <param name="position">Notification position.</param>
    ''' <param name="glowColor">Notification toast glow color.</param>
    ''' <param name="toastImage">Notification toast image.</param>
    ''' <param name="interval">Notification interval.</param>
    Public Sub ShowInfoToast(parent As Control, infoText As String,
                                    Optional position As eToastPosition = eToastPosition.TopCenter,
                                    Optional glowColor As eToastGlowColor = eToastGlowColor.None,
                                    Optional toastImage As Image = Nothing,
                                    Optional interval As Integer = 3000)
        ShowToast(parent, infoText, position, glowColor, toastImage, Color.FromArgb(43, 87, 154), interval)
    End Sub

    ''' <summary>
    '''     Shows a toast with error icon and yellow background color (by default).
    ''' </summary>
    ''' <param name="parent">Control on top of which toast should be displayed.</param>
    ''' <param name="warningText">Notification Text.</param>
    ''' <param name="position">Notification position.</param>
    ''' <param name="glowColor">Notification toast glow color.</param>
    ''' <param name="interval">Notification interval.</param>
    Public Sub ShowWarningToast(parent As Control, warningText As String,
                                       Optional position As eToastPosition = eToastPosition.MiddleCenter,
                                       Optional glowColor As eToastGlowColor = eToastGlowColor.None,
                                       Optional interval As Integer = 3000)
        ' Warnings reuse the error icon and pass black text instead of the default white.
        ShowToast(parent, warningText, position, glowColor, ErrorToastImage, Color.FromArgb(254, 212, 28), interval, Color.Black)
    End Sub

    ''' <summary>
    '''     Shows a toast with specified text and image.
    ''' </summary>
    ''' <param name="parent">Control on top of which toast should be displayed.</param>
    ''' <param name="infoText">Notification Text.</param>
    ''' <param name="position">Notification position.</param>
    ''' <param name="glowColor">Notification toast glow color.</param>
    ''' <param name="toastImage">Notification toast image.</param>
    ''' <param name="interval">Notification interval.</param>
    Private Sub ShowToast(parent As Control, infoText As String,
                                 Optional position As eToastPosition = eToastPosition.TopCenter,
                                 Optional glowColor As eToastGlowColor = eToastGlowColor.None,
                                 Optional toastImage As Image = Nothing,
                                 Optional backColor As Color? = Nothing,
                                 Optional interval As Integer = 3000,
                                 Optional fontColor As Color? = Nothing)
        ' A Nothing parent shows nothing and raises no error.
        If parent Is Nothing Then
            Return
        End If

        ' Off the UI thread, the call is queued onto the parent's thread with BeginInvoke and
        ' returns without waiting, so the toast appears later.
        If parent.InvokeRequired Then
            parent.BeginInvoke(
                New MethodInvoker(Sub() ShowToast(parent, infoText, position, glowColor, toastImage, backColor, interval,
                                                  fontColor)))
        Else
            ' A Nothing image falls back to the info icon, so ShowInfoToast without an image still
            ' shows one.
            Dim image As Image = toastImage
            If image Is Nothing Then
                image = InfoToastImage
            End If

            ' ToastBackColor and ToastForeColor are shared, so both are set on every call.
            ' Otherwise a warning's yellow and black would carry over to the next toast. The
            ' default blue matches the info colour.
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

            ToastNotification.Show(parent, infoText, image, interval, glowColor, position)
        End If
    End Sub

    ''' <summary>
    '''     Close all toasts.
    ''' </summary>
    Public Sub CloseAllToasts(parent As Control)
        ' Closes the toasts shown over this parent.
        ToastNotification.Close(parent)
    End Sub

#End Region
End Module
End Namespace
