''' <summary>
''' Orders TreeNode objects in ascending order by their Text, for use wherever an IComparer is
''' accepted.
''' </summary>
Public Class Sorter
    Implements IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim return_value As Integer
        ' CType throws InvalidCastException if either argument is not a TreeNode.
        Dim tx As TreeNode = CType(x, TreeNode)
        Dim ty As TreeNode = CType(y, TreeNode)
        ' Aufsteigend
        If tx.Text > ty.Text Then
            return_value = 1
        ElseIf tx.Text < ty.Text Then
            return_value = -1
        ElseIf tx.Text = ty.Text Then
            return_value = 0
        End If
        Return return_value
    End Function
End Class
