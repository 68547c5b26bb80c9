''' <summary>
''' Lets the user check every node of a two-level tree, or invert the checks, then close with OK;
''' only root nodes and their direct children are changed.
''' </summary>
Public Class BaseTypeFrm

    Private Sub BaseTypeFrm_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub btnAllSelect_Click(sender As Object, e As EventArgs) Handles btnAllSelect.Click
        For Each nodes As TreeNode In TreeView1.Nodes
            nodes.Checked = True
            For Each nod As TreeNode In nodes.Nodes
                nod.Checked = True
            Next
        Next

    End Sub

    Private Sub btnInvert_Click(sender As Object, e As EventArgs) Handles btnInvert.Click
        For Each nodes As TreeNode In TreeView1.Nodes
            ' A root with no children has its own check flipped; for a root with children only the
            ' children flip, and the root's check stays as it was.
            If nodes.Nodes Is Nothing OrElse nodes.Nodes.Count = 0 Then
                If nodes.Checked Then
                    nodes.Checked = False
                Else
                    nodes.Checked = True
                End If
            Else
                For Each nod As TreeNode In nodes.Nodes
                    If nod.Checked Then
                        nod.Checked = False
                    Else
                        nod.Checked = True
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' Setting DialogResult closes a form shown with ShowDialog and returns OK to the caller.
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
