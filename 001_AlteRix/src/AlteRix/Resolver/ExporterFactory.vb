' Embeds a form as a child control filling a panel; the shared method needs no instance.
Imports AlteRix.Templates

Namespace AlteRix.Resolver
    Public Class ExporterFactory

        Public Sub New()
            MapFactoryTemplate.SetCollection()
        End Sub

        Public Shared Sub ShowFormInsidePanel(form As Form, container As Panel, closeHandler As FormClosedEventHandler)
            container.Visible = True
            ' TopLevel must be cleared before Parent is set, because a top-level form cannot be a
            ' child control.
            form.TopLevel = False
            form.FormBorderStyle = FormBorderStyle.None
            form.Dock = DockStyle.Fill
            form.Parent = container
            ' The handler is attached before Show.
            AddHandler form.FormClosed, closeHandler
            form.Show()

        End Sub
    End Class

End Namespace
