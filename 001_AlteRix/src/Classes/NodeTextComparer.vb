' Sorts TreeNode objects alphabetically by their Text, for APIs that take a non-generic IComparer.
Imports System.Collections
Imports System.Windows.Forms

Namespace Classes
    Friend Class NodeTextComparer
        Implements IComparer

        Function Compare(ByVal NodeA As Object, ByVal NodeB As Object) As Integer Implements IComparer.Compare
            ' An argument that is not a TreeNode makes CType throw, and Nothing fails at the Text
            ' access.
            Dim firstNode As TreeNode = CType(NodeA, TreeNode)
            Dim secondNode As TreeNode = CType(NodeB, TreeNode)

            Return String.Compare(firstNode.Text, secondNode.Text)
        End Function
    End Class
End Namespace
