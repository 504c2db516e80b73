Imports AlteRix.Consumers

Namespace AlteRix.Properties
Friend Class ComposerWrapperProperty
    Implements IComparer

    Public Sub New()
        RequestSingletonConsumer.SetPublisher()
    End Sub

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim tab1 = CType(x, DevComponents.DotNetBar.SuperTabItem)
        Dim tab2 = CType(y, DevComponents.DotNetBar.SuperTabItem)
        ' Both tabs must carry a SmartyGroup in CommandParameter, or the cast or the member access
        ' below throws.
        Dim group1 = CType(tab1.CommandParameter, SmartyGroup)
        Dim group2 = CType(tab2.CommandParameter, SmartyGroup)

        ' Index order wins unless both indices are 99999: indices 3 and 99999 put 3 first, and
        ' only two tabs at 99999 fall back to ordinal name order.
        If group1.GroupIndex <> 99999 OrElse group2.GroupIndex <> 99999 Then
            Return group1.GroupIndex.CompareTo(group2.GroupIndex)
        End If

        Return String.Compare(group1.Name, group2.Name, StringComparison.Ordinal)
    End Function
End Class
End Namespace
