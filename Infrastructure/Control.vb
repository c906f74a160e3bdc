Namespace Infrastructure.Control

    ''' <summary>
    ''' Marks navigation nodes as having no access or as disabled; a node marked either way is
    ''' shown gray.
    ''' </summary>
    Public Class WICExtender
        Private ReadOnly _noAccess As New HashSet(Of TreeNode)
        Private ReadOnly _disabled As New HashSet(Of TreeNode)

        Public Sub SetNoAccess(node As TreeNode, value As Boolean)
            Mark(_noAccess, node, value)
        End Sub

        Public Function GetNoAccess(node As TreeNode) As Boolean
            Return _noAccess.Contains(node)
        End Function

        Public Sub SetDisabled(node As TreeNode, value As Boolean)
            Mark(_disabled, node, value)
        End Sub

        Public Function GetDisabled(node As TreeNode) As Boolean
            Return _disabled.Contains(node)
        End Function

        Private Sub Mark(nodes As HashSet(Of TreeNode), node As TreeNode, value As Boolean)
            If value Then nodes.Add(node) Else nodes.Remove(node)
            node.ForeColor = If(GetNoAccess(node) OrElse GetDisabled(node), Color.Gray, Color.Empty)
        End Sub
    End Class

    ''' <summary>
    ''' A grid that tracks the row being edited: RowEditing is its index, or -1, and RowValid turns
    ''' True once that row has passed validation.
    ''' </summary>
    Public Class WICDataGridView
        Inherits DataGridView

        Public Property RowEditing As Integer = -1
        Public Property RowValid As Boolean

        Protected Overrides Sub OnCellBeginEdit(e As DataGridViewCellCancelEventArgs)
            MyBase.OnCellBeginEdit(e)
            RowEditing = e.RowIndex
            RowValid = False
        End Sub

        Protected Overrides Sub OnRowValidated(e As DataGridViewCellEventArgs)
            MyBase.OnRowValidated(e)
            If e.RowIndex = RowEditing Then RowValid = True
        End Sub
    End Class

End Namespace
