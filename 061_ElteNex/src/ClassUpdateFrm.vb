''' <summary>
''' Lets the user pick a classification under a specialty from a two-level tree and passes the
''' choice back to the form that owns this dialog. Load builds one root node per specialty from the
''' 3D config, each with a fixed first child followed by that specialty's classification items.
''' Confirm accepts only a child node, then sends its parent's text and its own text to the owner's
''' UpdataTypeName. The BeforeSelect and AfterSelect handlers work as a pair: the old selection is
''' reset to white before the new one is tinted, so only one node stays highlighted.
''' </summary>
Public Class ClassUpdateFrm

    Private mCptGroupTypeTree As Dictionary(Of String, Dictionary(Of String, Integer))
    Private Sub ClassFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MaximizeBox = False
        MinimizeBox = False
        For Each v As RaldaZa.Az3D.Base.SpecialtyItem In AZCommInit.CommInit.AzXmlConfig3D().SpecialtysByCptTypeList
            Dim treeNode As New TreeNode(v.Name)
            Me.tvwClass.Nodes.Add(treeNode)
            treeNode.Nodes.Add("guijian1")
            For Each item As RaldaZa.Az3D.Base.ClassificationItem In v.ClassificationItemList
                treeNode.Nodes.Add(item.Name)
            Next
        Next
        ' Nodes(0) throws if the config yields no specialties.
        Me.tvwClass.SelectedNode = Me.tvwClass.Nodes(0)
        Me.tvwClass.SelectedNode.BackColor = Color.DodgerBlue


    End Sub

    Private Sub btnConfirm_Click(sender As Object, e As EventArgs) Handles btnConfirm.Click
        Dim stn As TreeNode = Me.tvwClass.SelectedNode
        If stn Is Nothing Then
            MessageBox.Show("请选择小类", "警告")
            Exit Sub
        End If
        ' Level 0 is a specialty root; only its children name a classification, and stn.Parent is
        ' read below.
        If (stn.Level = 0) Then
            MessageBox.Show("请选择小类", "警告")
            Exit Sub
        End If

        ' If the owner is neither of these two form types, nothing is sent and the dialog stays
        ' open.
        If Owner.GetType() Is GetType(AZClassificationSortShow3DFrm) Then
            Dim cptShow As AZClassificationSortShow3DFrm = Owner
            cptShow.UpdataTypeName(stn.Parent.Text, stn.Text)
            Me.Close()
        ElseIf Owner.GetType() Is GetType(AZClassificationSortShow3DFrm_GALROLIN) Then
            Dim cptShow As AZClassificationSortShow3DFrm_GALROLIN = Owner
            cptShow.UpdataTypeName(stn.Parent.Text, stn.Text)
            Me.Close()

        End If
    End Sub


    Private Sub tvwClass_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwClass.AfterSelect
        Me.tvwClass.SelectedNode.BackColor = Color.LightSkyBlue
    End Sub

    Private Sub tvwClass_BeforeSelect(sender As Object, e As TreeViewCancelEventArgs) Handles tvwClass.BeforeSelect
        If Me.tvwClass.SelectedNode Is Nothing Then
            Return
        End If
        Me.tvwClass.SelectedNode.BackColor = Color.White
    End Sub
    Private Sub btnTreeExpand_Click(sender As Object, e As EventArgs) Handles btnTreeExpand.Click
        tvwClass.ExpandAll()
    End Sub

    Private Sub btnTreeUnExpand_Click(sender As Object, e As EventArgs) Handles btnTreeUnExpand.Click
        tvwClass.CollapseAll()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
