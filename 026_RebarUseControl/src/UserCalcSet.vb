' Shows a two-level tree of calculation-setting categories and their entries, with a borderless
' CalcSetView form embedded in GroupBox2 that edits the selected entry. On load, the tree is built
' from the catalogue returned by XmlRebarData.loadCalcSetMulu, the view is created, and the first
' entry is selected so its data appears at once. Selecting a level-1 node re-initialises the view
' with that node's text and reloads it. The mouse handlers keep the highlighted node grey and the
' others white.
Imports RebarEngine
Imports ProjectXmlAndImge.DataBaseClass
Imports ProjectXmlAndImge

Public Class UserCalcSet
    Dim csv As CalcSetView = Nothing
    Private Sub CalcSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TreeViewgjType.Nodes.Clear()
        Dim sJianCe As String() = Nothing
        Dim cGongKuang As Collection = Nothing
        ' sJianCe holds the top-level names in display order; cGongKuang is keyed by each of those
        ' names and holds a 1-based Collection of child names, which is why the inner loop runs
        ' from 1 to Count.
        Call XmlRebarData.loadCalcSetMulu(sJianCe, cGongKuang)
        For index = 0 To sJianCe.Length - 1
            Dim node2 As System.Windows.Forms.TreeNode = Me.TreeViewgjType.Nodes.Add(sJianCe(index))
            Dim c2 As Integer = CType(cGongKuang.Item(node2.Text), Collection).Count
            For j = 1 To c2
                node2.Nodes.Add(CType(cGongKuang.Item(node2.Text), Collection).Item(j).ToString)
            Next
        Next
        ' csv must exist before the selection at the end of this method, because AfterSelect
        ' returns early while csv is Nothing.
        Me.csv = New CalcSetView
        csv.TopLevel = False
        csv.Dock = System.Windows.Forms.DockStyle.Fill
        csv.GroupBox1.Visible = False
        ' The empty name gives the view a neutral start; the entry selected below replaces it
        ' straight away.
        csv.init("", EPropertyType.Project, 0, 0)
        csv.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.GroupBox2.Controls.Add(csv)
        csv.Show()
        Me.TreeViewgjType.ExpandAll()
        ' Setting SelectedNode raises AfterSelect, which loads the first entry; this needs at
        ' least one category with at least one child.
        Me.TreeViewgjType.SelectedNode = Me.TreeViewgjType.Nodes(0).Nodes(0)
    End Sub
    Private Sub TreeViewgjType_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewgjType.AfterSelect
        If Me.TreeViewgjType.SelectedNode Is Nothing Then
            Exit Sub
        End If
        ' Only level-1 nodes name a calculation set; category nodes are ignored.
        If Me.TreeViewgjType.SelectedNode.Level <> 1 Then
            Exit Sub
        End If
        Me.TreeViewgjType.SelectedNode.BackColor = Color.Gray
        If csv Is Nothing Then
            Exit Sub
        End If
        csv.init(Me.TreeViewgjType.SelectedNode.Text, EPropertyType.Project, 0, 0)
        csv.TopLevel = False
        csv.Dock = System.Windows.Forms.DockStyle.Fill
        csv.loadData()
    End Sub
    ''' <summary>
    ''' Clears the grey highlight on mouse down so that NodeMouseClick can grey only the node being
    ''' chosen.
    ''' </summary>
    Private Sub TreeViewgjType_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeViewgjType.MouseDown
        If Me.TreeViewgjType.SelectedNode.Level = 0 Then
            For Each n As TreeNode In Me.TreeViewgjType.SelectedNode.Nodes
                n.BackColor = Color.White
            Next
        End If
        If Me.TreeViewgjType.SelectedNode Is Nothing Then
            Exit Sub
        End If
        Me.TreeViewgjType.SelectedNode.BackColor = Color.White
    End Sub

    Private Sub TreeViewgjType_NodeMouseClick(sender As System.Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewgjType.NodeMouseClick
        If Not e Is Nothing Then
            ' Clicking an expanded category moves the selection to its first entry, so AfterSelect
            ' loads that entry instead of doing nothing.
            If e.Node.IsExpanded Then
                Me.TreeViewgjType.SelectedNode = e.Node.Nodes(0)
            Else
                Me.TreeViewgjType.SelectedNode = Me.TreeViewgjType.GetNodeAt(e.X, e.Y)
            End If
            If e.Node.Text = "" Then
                Exit Sub
            End If
        End If
        Me.TreeViewgjType.SelectedNode.BackColor = Color.Gray
    End Sub
End Class
