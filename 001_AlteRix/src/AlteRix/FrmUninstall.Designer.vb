Namespace AlteRix
Partial Class FrmUninstall
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents lblCommand As System.Windows.Forms.Label
End Class
End Namespace
