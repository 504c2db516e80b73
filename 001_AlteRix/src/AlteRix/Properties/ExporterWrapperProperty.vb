' Orders TreeNode objects by Text using culture-sensitive, case-sensitive String.Compare.
' Arguments that are not TreeNodes fail the cast.
Imports AlteRix.Consumers

Namespace AlteRix.Properties
    Class ExporterWrapperProperty
        Implements IComparer
        Public Sub New()
            RequestSingletonConsumer.SetPublisher()
        End Sub
        Public Function Compare(x As Object, y As Object) As Int32 Implements IComparer.Compare

            Dim ItemX As TreeNode
            Dim ItemY As TreeNode

            ItemX = CType(x, TreeNode)
            ItemY = CType(y, TreeNode)

            Return String.Compare(ItemX.Text, ItemY.Text)

        End Function
    End Class
End Namespace
