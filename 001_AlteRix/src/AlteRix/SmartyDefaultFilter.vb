' Hides Windows updates and system components unless the matching Show flag is true. An app with
' both flags appears only when both are set, and every other app passes.
Namespace AlteRix
Public Class SmartyDefaultFilter
    Implements BrightIdeasSoftware.IModelFilter

    Public ReadOnly Property ShowUpdates As Boolean

    Public ReadOnly Property ShowSystemComponents As Boolean

    Public Sub New(showUpdates As Boolean, showSystemComponents As Boolean)
        Me.ShowUpdates = showUpdates
        Me.ShowSystemComponents = showSystemComponents
    End Sub

    Public Function Filter(modelObject As Object) As Boolean Implements BrightIdeasSoftware.IModelFilter.Filter
        ' A model that is not a SmartyApp makes this cast throw.
        Dim app As SmartyApp = CType(modelObject, SmartyApp)
        If app.IsWindowsUpdate AndAlso ShowUpdates = False Then
            Return False
        End If
        If app.IsSystemComponent AndAlso ShowSystemComponents = False Then
            Return False
        End If
        Return True
    End Function
End Class
End Namespace
