' A serializable SmartyApp subtype that adds no members of its own; its constructor passes all
' five arguments unchanged to the base.
Namespace AlteRix
<Serializable()>
Public Class SystemHiddenSmartyApp
    Inherits SmartyApp

    Public Sub New(ByVal hkey As RegistryClasses, ByVal uninstallKey As String, ByVal appKey As String, ByVal appName As String, ByVal installLocation As String)
        MyBase.New(hkey, uninstallKey, appKey, appName, installLocation)
    End Sub


End Class
End Namespace
