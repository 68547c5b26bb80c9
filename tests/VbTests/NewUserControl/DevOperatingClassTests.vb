Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports NUnit.Framework
Imports NewUserControlProjectLorleRel

''' <summary>
''' 045 DevOperatingClass: the check-box trees that 012, 031 and 017 hand their tree events to — a checked node
''' checks its branch, the parents show whether all, some or none of their children are checked, and the checked
''' leaves are what the caller works on.
''' </summary>
<TestFixture>
Public Class DevOperatingClassTests
    ''' <summary>As the forms' AfterCheckNode handlers do.</summary>
    Private Shared Sub ClickCheck(node As TreeListNode, state As CheckState)
        node.CheckState = state
        DevOperatingClass.SetCheckedChildNodes(node, node.CheckState)
        DevOperatingClass.SetCheckedParentNodes(node, node.CheckState)
    End Sub

    <Test>
    Public Sub TreeListParentsFollowTheirChildrenAndOnlyCheckedLeavesAreTaken()
        Using tree As New TreeList()
            Dim root = tree.AppendNode({"全部"}, CType(Nothing, TreeListNode))
            Dim beams = tree.AppendNode({"梁"}, root)
            Dim kl = tree.AppendNode({"框架梁"}, beams)
            Dim cl = tree.AppendNode({"次梁"}, beams)
            Dim cols = tree.AppendNode({"柱"}, root)
            Dim kz = tree.AppendNode({"框架柱"}, cols)

            ClickCheck(kl, CheckState.Checked)
            Assert.That({beams.CheckState, root.CheckState}, [Is].EqualTo({CheckState.Indeterminate, CheckState.Indeterminate}))
            ClickCheck(cl, CheckState.Checked)
            Assert.That(beams.CheckState, [Is].EqualTo(CheckState.Checked), "all its children checked")
            Assert.That(root.CheckState, [Is].EqualTo(CheckState.Indeterminate), "柱 is still unchecked")

            Dim taken As New List(Of TreeListNode)
            DevOperatingClass.GetCheckNode(root, taken)
            Assert.That(taken, [Is].EqualTo({kl, cl}))

            ' checking a branch checks everything under it
            ClickCheck(root, CheckState.Checked)
            Assert.That(kz.CheckState, [Is].EqualTo(CheckState.Checked))
            ClickCheck(cols, CheckState.Unchecked)
            Assert.That({kz.CheckState, root.CheckState}, [Is].EqualTo({CheckState.Unchecked, CheckState.Indeterminate}))
            taken.Clear()
            DevOperatingClass.GetCheckNode(root, taken)
            Assert.That(taken, [Is].EqualTo({kl, cl}))

            DevOperatingClass.SetTreeListCheckState(tree, CheckState.Unchecked)
            taken.Clear()
            DevOperatingClass.GetCheckNode(root, taken)
            Assert.That(taken, [Is].Empty)
            Assert.That(kl.CheckState, [Is].EqualTo(CheckState.Unchecked))
        End Using
    End Sub

    <Test>
    Public Sub TreeViewClicksCheckTheBranchAndMarkPartlyCheckedParents()
        Using view As New TreeView() With {.CheckBoxes = True}
            Dim root = view.Nodes.Add("全部")
            Dim beams = root.Nodes.Add("梁")
            Dim kl = beams.Nodes.Add("框架梁")
            Dim cl = beams.Nodes.Add("次梁")
            Dim cols = root.Nodes.Add("柱")
            cols.Nodes.Add("框架柱")
            AddHandler view.AfterCheck, Sub(s, e) DevOperatingClass.TreeViewAfterCheck(e)

            ' a click (not a change made by the code) carries the check down and marks the parents
            kl.Checked = True
            DevOperatingClass.TreeViewAfterCheck(New TreeViewEventArgs(kl, TreeViewAction.ByMouse))
            Assert.That({beams.Checked, beams.ForeColor}, [Is].EqualTo({CObj(False), CObj(Color.Blue)}), "梁 partly checked")
            Assert.That(root.ForeColor, [Is].EqualTo(Color.Blue))
            cl.Checked = True
            DevOperatingClass.TreeViewAfterCheck(New TreeViewEventArgs(cl, TreeViewAction.ByMouse))
            Assert.That({beams.Checked, beams.ForeColor}, [Is].EqualTo({CObj(True), CObj(Color.Black)}))
            Assert.That({root.Checked, root.ForeColor}, [Is].EqualTo({CObj(False), CObj(Color.Blue)}), "柱 unchecked")

            root.Checked = True
            DevOperatingClass.TreeViewAfterCheck(New TreeViewEventArgs(root, TreeViewAction.ByMouse))
            Assert.That(cols.Nodes(0).Checked, [Is].True)
            ' select all / none
            DevOperatingClass.SetTreeNodeCheckState(view, False)
            Assert.That({root.Checked, beams.Checked, kl.Checked, root.ForeColor}, [Is].EqualTo({CObj(False), CObj(False), CObj(False), CObj(Color.Black)}))
        End Using
    End Sub
End Class
