' Embeds a form in a panel as a borderless child that fills it, then shows it with the caller's
' close handler attached.
Imports HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
    Public Class FormHost
        Public Shared Sub OpenInPanel(ByVal form As Form, ByVal panel As Panel, ByVal closedHandler As FormClosedEventHandler)
            panel.Visible = True
            ' This must be False before Parent is set, because a top-level form cannot be a child
            ' control.
            form.TopLevel = False
            form.FormBorderStyle = FormBorderStyle.None
            form.Dock = DockStyle.Fill
            form.Parent = panel
            AddHandler form.FormClosed, closedHandler
            form.Show()
        End Sub
    End Class
End Namespace
