' Keeps SmartyApp items in insertion order and also lets them be looked up by each item's
' UninstallKeyPath string, as a KeyedCollection does.
Imports System.Collections.ObjectModel

Namespace AlteRix.Data

    <Serializable()>
    Public Class AppCollection
        Inherits KeyedCollection(Of String, SmartyApp)

#Region "Constructor"
        Public Sub New()
            MyBase.New()
        End Sub

#End Region

#Region "ProtectedMethods"

        ''' <summary>
        ''' The key is the item's UninstallKeyPath, so two apps with the same path cannot both be
        ''' added.
        ''' </summary>
        Protected Overrides Function GetKeyForItem(ByVal item As SmartyApp) As String
            Return item.UninstallKeyPath
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As SmartyApp)
            MyBase.InsertItem(index, item)
        End Sub
#End Region
    End Class
End Namespace
