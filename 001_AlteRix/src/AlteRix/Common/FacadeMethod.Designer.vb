Namespace AlteRix.Common
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FacadeMethod
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    'Требуется для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public WithEvents lblCommand As Label
End Class
End Namespace
