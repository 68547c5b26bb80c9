' Lets the user reassign a Revit element type's classification by picking from a two-level tree of
' specialties and their classifications. The constructor gathers the elements of the given
' element's type plus the type element itself, and Load fills the tree from AzXmlConfig3D. On
' confirm, the ParamType named after the chosen classification gets its "分类" property set to the
' parent specialty's name. That ParamType is then reapplied to every gathered element in one
' transaction.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports AZCommInit.CommInit
Imports RaldaZa.Az3D.Base


Public Class ClassUpdateToolFrm
    Private mCptGroupTypeTree As Dictionary(Of String, Dictionary(Of String, Integer))
    Private mTypeName As String = String.Empty
    Private mDoc As Document = Nothing
    Private mListElem As List(Of Element) = Nothing
    Sub New(ByVal doc As Document, ByVal elem As Element)
        InitializeComponent()

        mDoc = doc
        Dim list As IList(Of Element) = AZCommInit.CommInit.PropertyOperate.GetElementByTypeId(elem.GetTypeId())
        ' The type element is appended so the type's own parameters are rewritten along with its
        ' instances.
        list.Add(doc.GetElement(elem.GetTypeId()))
        mListElem = list
    End Sub
    Private Sub ClassFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.MaximizeBox = False
        Me.MinimizeBox = False

        '加载分类信息。
        For Each pSpe As RaldaZa.Az3D.Base.SpecialtyItem In AZCommInit.CommInit.AzXmlConfig3D.SpecialtysByCptTypeList
            ' Top-level nodes are specialties and their children are classifications; the confirm
            ' handler relies on this two-level layout.
            Dim treeNode As New TreeNode(pSpe.Name)
            tvwClass.Nodes.Add(treeNode)
            For Each pclass As RaldaZa.Az3D.Base.ClassificationItem In pSpe.ClassificationItemList
                treeNode.Nodes.Add(pclass.Name)
            Next
        Next
        ' Setting SelectedNode fires AfterSelect, which paints the node LightSkyBlue; the next
        ' line then overrides that with DodgerBlue, for the initial node only.
        tvwClass.SelectedNode = tvwClass.Nodes(0)
        Me.tvwClass.SelectedNode.BackColor = System.Drawing.Color.DodgerBlue
    End Sub
    Private Sub btnConfirm_Click(sender As Object, e As EventArgs) Handles btnConfirm.Click
        Dim selectedNode As TreeNode = Me.tvwClass.SelectedNode
        If selectedNode Is Nothing Then
            MessageBox.Show("当前没有选择要修改的分类名称，请选择后继操作！", "温馨提示")
            Return
        End If

        ' Level 0 is a specialty, so only level 1 children can be applied; this also ensures
        ' Parent below is not Nothing.
        If selectedNode.Level = 0 Then
            MessageBox.Show("不能选择专业名称进行修改,请选择分类名称后再进行该操作！", "温馨提示")
            Return
        End If

        Dim selName As String = selectedNode.Text
        Dim spaName As String = selectedNode.Parent.Text
        If MessageBox.Show(String.Format("点击确认，""{0}""分类下的参数将会修改{1}是否确认修改,请确认!", selName, ControlChars.Cr), "温馨提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then
            Return
        End If

        '修改分类属性值。
        Dim param As ParamType = AZCommInit.CommInit.AzXmlConfig3D.CptTypeModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = selName)
        Dim classParam As ParamProperty = param.ParamPropertyList.FirstOrDefault(Function(x) x.Name = "分类")
        classParam.Value = spaName


        ' All elements are updated in one transaction, so a commit that fails leaves none of them
        ' changed.
        Using trans As New Transaction(mDoc, "修改一个分类类型下的所有参数！")
            trans.Start()
            For i = 0 To mListElem.Count - 1
                AZCommInit.CommInit.PropertyOperate.AgainAddRelativeProperty(mListElem(i), param)
            Next
            Dim ts As TransactionStatus = trans.Commit()
            If ts <> TransactionStatus.Committed Then
                MessageBox.Show("分类类型修改失败!", "温馨提示")
            Else
                MessageBox.Show("分类类型修改成功!", "温馨提示")
            End If
        End Using

        Me.Close()

    End Sub
    Private Sub tvwClass_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwClass.AfterSelect
        Me.tvwClass.SelectedNode.BackColor = System.Drawing.Color.LightSkyBlue
    End Sub
    Private Sub tvwClass_BeforeSelect(sender As Object, e As TreeViewCancelEventArgs) Handles tvwClass.BeforeSelect
        ' On the first selection there is no previous node to unhighlight.
        If Me.tvwClass.SelectedNode Is Nothing Then
            Return
        End If
        ' Resets the outgoing node before AfterSelect colours the new one, so only one node stays
        ' highlighted.
        Me.tvwClass.SelectedNode.BackColor = System.Drawing.Color.White
    End Sub
    Private Sub btnTreeExpand_Click(sender As Object, e As EventArgs) Handles btnTreeExpand.Click
        ' 展开目录。
        Me.tvwClass.ExpandAll()
    End Sub
    Private Sub btnTreeUnExpand_Click(sender As Object, e As EventArgs) Handles btnTreeUnExpand.Click
        ' 收拢目录。
        Me.tvwClass.CollapseAll()
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
