' Embeds a form as a borderless child of a panel that fills the panel, makes the panel visible and
' attaches the caller's close handler before showing the form.
Imports System.Windows.Forms
Namespace AlteRix
Public Class SmartyView

    Public Shared Sub ShowFormInsidePanel(ByVal form As Form, ByVal container As Panel, ByVal closeHandler As FormClosedEventHandler)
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
