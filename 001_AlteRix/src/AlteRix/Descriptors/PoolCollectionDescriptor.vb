' Shows DotNetBar toast notifications in error, info and warning styles, and embeds a form inside
' a panel. All three toast styles pass through one private ShowToast routine. The module
' constructor runs once, sets the font shared by all toasts and loads two 24-pixel icons. Error
' and warning toasts use the first icon, and any toast given no image falls back to the second.
' ToastNotification's colours are shared static settings, so ShowToast assigns both back and fore
' colour on every call before showing.
Imports System.ComponentModel
Imports System.Drawing
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports AlteRix.Consumers

Namespace AlteRix.Descriptors
    Module PoolCollectionDescriptor
        ''' <summary>
        ''' Loaded once in the module constructor: the first marks errors and warnings, the second
        ''' is the default icon when no image is given.
        ''' </summary>
        Private ReadOnly _ModelItem, _ResolverItem As Image

        Sub New()
            RequestSingletonConsumer.SetPublisher()
            ToastNotification.ToastFont = New Font("Segoe UI", 12)
            _ModelItem = Serialization.ThreadDeSerializer.GetImage("broken", OLECMDEXECOPT.Size24)
            _ResolverItem = Serialization.ThreadDeSerializer.GetImage("help_about", OLECMDEXECOPT.Size24)
        End Sub

        Public Sub ShowErrorToast(parent As Control, errorText As String, Optional position As eToastPosition = eToastPosition.MiddleCenter, Optional glowColor As eToastGlowColor = eToastGlowColor.None, Optional interval As Integer = 3000)
            ShowToast(parent, errorText, position, glowColor, _ModelItem, Color.Crimson, interval)
        End Sub


        Public Sub ShowInfoToast(parent As Control, infoText As String, Optional position As eToastPosition = eToastPosition.TopCenter, Optional glowColor As eToastGlowColor = eToastGlowColor.None, Optional toastImage As Image = Nothing, Optional interval As Integer = 3000)
            ShowToast(parent, infoText, position, glowColor, toastImage, Color.FromArgb(43, 87, 154), interval)
        End Sub

        Public Sub ShowWarningToast(parent As Control, warningText As String, Optional position As eToastPosition = eToastPosition.MiddleCenter, Optional glowColor As eToastGlowColor = eToastGlowColor.None, Optional interval As Integer = 3000)
            ' Warning is the only variant that passes a fore colour, giving black text on yellow;
            ' the others fall to white.
            ShowToast(parent, warningText, position, glowColor, _ModelItem, Color.FromArgb(254, 212, 28), interval, Color.Black)
        End Sub

        ''' <summary>
        ''' A null parent shows nothing. Off the UI thread, the method re-queues itself through
        ''' BeginInvoke with the same arguments and returns at once, so the toast appears later on
        ''' the control's thread, where InvokeRequired is false and the else branch runs.
        ''' </summary>
        Private Sub ShowToast(parent As Control, infoText As String, Optional position As eToastPosition = eToastPosition.TopCenter, Optional glowColor As eToastGlowColor = eToastGlowColor.None, Optional toastImage As Image = Nothing, Optional backColor As Color? = Nothing, Optional interval As Integer = 3000, Optional fontColor As Color? = Nothing)

            If Not parent Is Nothing Then
                If parent.InvokeRequired Then
                    parent.BeginInvoke(New MethodInvoker(Sub() ShowToast(parent, infoText, position, glowColor, toastImage, backColor, interval, fontColor)))
                Else
                    Dim iconImage As Image = toastImage
                    If iconImage Is Nothing Then iconImage = _ResolverItem
                    ' Without a back colour the toast uses the same blue (43, 87, 154) that
                    ' ShowInfoToast passes.
                    If backColor.HasValue Then
                        ToastNotification.ToastBackColor = backColor.Value
                    Else
                        ToastNotification.ToastBackColor = Color.FromArgb(43, 87, 154)
                    End If
                    ' Both colours are reset on every call because they are shared; otherwise a
                    ' warning's black text would carry into later toasts.
                    If fontColor.HasValue Then
                        ToastNotification.ToastForeColor = fontColor.Value
                    Else
                        ToastNotification.ToastForeColor = Color.White
                    End If
                    ToastNotification.Show(parent, infoText, iconImage, interval, glowColor, position)
                End If
            End If
        End Sub

        Public Sub CloseAllToasts(parent As Control)
            ToastNotification.Close(parent)
        End Sub

    End Module

    Public Class GlobalCollectionDescriptor

        Public Sub New()
            RequestSingletonConsumer.SetPublisher()
        End Sub

        ''' <summary>
        ''' Turns the form into a child control. TopLevel must be false before Parent is set,
        ''' because a top-level form cannot be placed in a container. The form is borderless and
        ''' docked to fill the panel, and the close handler is attached before Show. Each call adds
        ''' the handler again, so showing the same form twice subscribes it twice.
        ''' </summary>
        Public Shared Sub ShowFormInsidePanel(form As Form, container As Panel, closeHandler As FormClosedEventHandler)
            container.Visible = True
            form.TopLevel = False
            form.FormBorderStyle = FormBorderStyle.None
            form.Dock = DockStyle.Fill
            form.Parent = container
            AddHandler form.FormClosed, closeHandler
            form.Show()
        End Sub
    End Class
End Namespace
