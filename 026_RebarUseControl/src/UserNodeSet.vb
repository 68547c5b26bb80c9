''' <summary>
''' Defines plain data holders for node settings and a control that shows node-setting categories in
''' a two-level tree next to an embedded NodeSetViewForm. On load, the category names and each
''' category's child entries come from RebarEngine.XmlRebarData.LoadPrjNodeSetMulu. The view form is
''' docked into GroupBox1. Choosing a child entry calls init with that entry's text and then
''' loadData, so the view follows the tree. The mouse handlers keep the chosen entry gray and reset
''' earlier highlights to white.
''' </summary>
Public Class NodeStructureClass
    Public Property nodename As String = ""
    Public Property name As String = ""
    Public Property colName As String = ""
    Public Property isEdit As Boolean = True
End Class
Public Class CoorDinate
    Public abscissa As Integer
    Public ordinate As Integer
    Public defaultValue As String
    Public verifyCondition As String
    Public name As String
    Public isEdit As Boolean
    Public nodename As String
End Class
Public Class TableGridClass
    Public columnNameArr As String() = Nothing
    Public indexName As String = ""
    Public rowValueArr As String() = Nothing
    Public defaultValueArr As String() = Nothing
    Public verifyCondition As String
End Class
Public Class NodeDataClass
    Public NodeName As String
    Public EmfPic As System.Drawing.Imaging.Metafile
    Public Revisable As New Dictionary(Of String, List(Of CoorDinate))  '可修改的内容
    Public Unchangeable As New Dictionary(Of String, List(Of TableGridClass))   '不可修改的内容
    Public Explanation As String
End Class
Public Class UserNodeSet
    Private nsv As NodeSetViewForm
    Private Sub UserNodeSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        TreeViewgjType.Nodes.Clear()

        '加载编辑分类
        Dim ArrMulu As String() = Nothing
        Dim dic As Microsoft.VisualBasic.Collection = Nothing
        ' ArrMulu gives the top-level names in order, and dic maps each name to a Collection of
        ' child names, so every name in ArrMulu must be a key of dic.
        Call RebarEngine.XmlRebarData.LoadPrjNodeSetMulu(ArrMulu, dic)
        For i = 0 To ArrMulu.Length - 1
            Dim node As TreeNode = TreeViewgjType.Nodes.Add(ArrMulu(i))

            ' VB Collection indexes from 1, so a category with three children is read at items 1,
            ' 2 and 3.
            For j = 1 To CType(dic.Item(node.Text), Microsoft.VisualBasic.Collection).Count
                node.Nodes.Add(CType(dic.Item(node.Text), Microsoft.VisualBasic.Collection).Item(j).ToString)
            Next
        Next
        TreeViewgjType.ExpandAll()

        nsv = New NodeSetViewForm
        nsv.TopLevel = False
        nsv.Dock = DockStyle.Fill
        nsv.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        ' The view starts with an empty name; the first real entry is loaded by the selection at
        ' the end of this method.
        nsv.init("", RebarEngine.EPropertyType.跨中筋, 0, 0)
        GroupBox1.Controls.Add(nsv)
        nsv.Show()
        ' Setting SelectedNode raises AfterSelect, which loads the first child of the first
        ' category, so at least one category must hold a child.
        TreeViewgjType.SelectedNode = TreeViewgjType.Nodes.Item(0).Nodes.Item(0)
    End Sub


    Private Sub TreeViewgjType_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewgjType.AfterSelect
        If TreeViewgjType.SelectedNode Is Nothing Then Exit Sub
        ' Only child entries drive the view; selecting a category leaves the view unchanged.
        If TreeViewgjType.SelectedNode.Level <> 1 Then Exit Sub
        TreeViewgjType.SelectedNode.BackColor = Color.Gray
        If nsv Is Nothing Then Exit Sub
        nsv.Dock = DockStyle.Fill
        nsv.init(TreeViewgjType.SelectedNode.Text, RebarEngine.EPropertyType.跨中筋, 0, 0)
        nsv.loadData()
    End Sub


    Private Sub TreeViewgjType_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeViewgjType.MouseDown
        ' When a category is selected, all its children are reset to white to clear old
        ' highlights.
        If TreeViewgjType.SelectedNode.Level = 0 Then
            For Each Node As TreeNode In TreeViewgjType.SelectedNode.Nodes
                Node.BackColor = Color.White
            Next
        End If

        If TreeViewgjType.SelectedNode Is Nothing Then Exit Sub
        TreeViewgjType.SelectedNode.BackColor = Color.White


    End Sub
    Private Sub TreeViewgjType_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeViewgjType.NodeMouseClick

        If e IsNot Nothing Then
            ' A click on an expanded category selects its first child; otherwise the node under
            ' the cursor becomes selected.
            If e.Node.IsExpanded Then
                TreeViewgjType.SelectedNode = e.Node.Nodes(0)
            Else
                TreeViewgjType.SelectedNode = TreeViewgjType.GetNodeAt(e.X, e.Y)
            End If

            If e.Node.Text = "" Then Exit Sub
        End If


        TreeViewgjType.SelectedNode.BackColor = Color.Gray
    End Sub
End Class
