' Shows DotNetBar toast notifications over a control in error, info and warning styles. The three
' public methods pick an icon and colours and pass them to one private routine, which moves itself
' onto the control's UI thread when needed. Colours are written to the library's shared static
' toast settings just before each Show, so each toast sets them afresh instead of keeping the last
' call's. The font and the two stock icons are set once, when the module is first used.
Imports SmartyApp
Imports DevComponents.DotNetBar

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
    Friend Module ToastMessages
        Private ReadOnly BrokenImage As Image
        Private ReadOnly InfoImage As Image

        ''' <summary>
        ''' This runs once, before the module's first use. ToastFont is a static library setting, so
        ''' it applies to toasts shown from anywhere in the process.
        ''' </summary>
        Sub New()
            DevComponents.DotNetBar.ToastNotification.ToastFont = New Font("Segoe UI", 10)
            BrokenImage = GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("broken", KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.Size24)
            InfoImage = GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("help_about", KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.Size24)
        End Sub

        Public Sub ShowError(ByVal control As Control, _
                                      ByVal message As String, _
                                      Optional ByVal position As eToastPosition = eToastPosition.MiddleCenter, _
                                      Optional ByVal glowColor As eToastGlowColor = eToastGlowColor.None, _
                                      Optional ByVal timeout As Integer = 3000)
            ' Errors use the broken icon on crimson, with the default white text.
            ShowToast(control, message, position, glowColor, BrokenImage, Color.Crimson, timeout)
        End Sub
        Public Sub ShowInfo(ByVal control As Control, _
                                 ByVal message As String, _
                                 Optional ByVal position As eToastPosition = eToastPosition.TopCenter, _
                                 Optional ByVal glowColor As eToastGlowColor = eToastGlowColor.None, _
                                 Optional ByVal image As Image = Nothing, _
                                 Optional ByVal timeout As Integer = 3000)
            ' If image is Nothing, ShowToast falls back to InfoImage.
            ShowToast(control, message, position, glowColor, image, Color.FromArgb(0, 122, 230), timeout)
        End Sub
        Public Sub ShowWarning(ByVal control As Control, _
                                      ByVal message As String, _
                                      Optional ByVal position As eToastPosition = eToastPosition.MiddleCenter, _
                                      Optional ByVal glowColor As eToastGlowColor = eToastGlowColor.None, _
                                      Optional ByVal timeout As Integer = 3000)
            ' The yellow background needs black text, so this is the only style that passes a
            ' foreColor.
            ShowToast(control, message, position, glowColor, BrokenImage, Color.FromArgb(254, 212, 28), timeout, Color.Black)
        End Sub
        Private Sub ShowToast(ByVal control As Control, _
                               ByVal message As String, _
                               Optional ByVal position As eToastPosition = eToastPosition.TopCenter, _
                               Optional ByVal glowColor As eToastGlowColor = eToastGlowColor.None, _
                               Optional ByVal image As Image = Nothing, _
                               Optional ByVal backColor As Color? = Nothing, _
                               Optional ByVal timeout As Integer = 3000, _
                               Optional ByVal foreColor As Color? = Nothing)
            ' A Nothing control makes the whole call do nothing.
            If control IsNot Nothing Then
                If control.InvokeRequired Then
                    ' This re-enters ShowToast on the control's UI thread with the same arguments.
                    ' BeginInvoke returns at once, so the caller does not wait for the toast.
                    control.BeginInvoke(CType(Sub() ShowToast(control, message, position, glowColor, image, backColor, timeout, foreColor), MethodInvoker))
                Else
                    Dim _temp As Image = image
                    If _temp Is Nothing Then _temp = InfoImage

                    ' Both colour branches always assign because the properties are shared
                    ' statics. For example, after a warning sets black text, a following info
                    ' toast resets it to white.
                    If backColor.HasValue Then
                        DevComponents.DotNetBar.ToastNotification.ToastBackColor = backColor.Value
                    Else
                        DevComponents.DotNetBar.ToastNotification.ToastBackColor = Color.FromArgb(0, 122, 204)
                    End If

                    If foreColor.HasValue Then
                        DevComponents.DotNetBar.ToastNotification.ToastForeColor = foreColor.Value
                    Else
                        DevComponents.DotNetBar.ToastNotification.ToastForeColor = Color.White
                    End If

                    ' The timeout is in milliseconds, so the default 3000 keeps the toast up for
                    ' about three seconds.
                    ToastNotification.Show(control, message, _temp, timeout, glowColor, position)
                End If
            End If
        End Sub
        Public Sub CloseToast(ByVal control As Control)
            ' Unlike ShowToast, this does not marshal to the UI thread.
            DevComponents.DotNetBar.ToastNotification.Close(control)
        End Sub
    End Module
End Namespace
