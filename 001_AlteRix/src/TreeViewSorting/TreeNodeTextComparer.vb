' Orders TreeNode objects by Text using String.Compare, which is culture- and case-sensitive;
' non-TreeNode arguments fail the cast.
Namespace TreeViewSorting

    Class TreeNodeTextComparer
        Implements System.Collections.IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                  Implements System.Collections.IComparer.Compare
            Dim tx As TreeNode = CType(x, TreeNode)
            Dim ty As TreeNode = CType(y, TreeNode)

            Return String.Compare(tx.Text, ty.Text)
        End Function
    End Class

End Namespace
