' A dialog that fills a checkable tree with sheet property entries and a combo box with the
' document's title block types, then lets the user check nodes and filter by text. On load the
' tree is built from listSheetP and fully expanded, and the combo gets a default selection.
' Checking a node updates its children, its ancestors and any other selected nodes. Confirm only
' sets DialogResult to OK, so the caller reads the checked nodes and the chosen combo item after
' the dialog closes.
Imports Autodesk.Revit.DB
Imports FuncIxreVik

Public Class BatchNewFrm
    ''' <summary>
    ''' Must be assigned before the form loads, because the Load handler passes it to SetTreeList.
    ''' </summary>
    Public listSheetP As List(Of CreateSheet.SheetProperty)

    '初始化列表
    Private Sub BatchNewFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ApplyToView.SetTreeList(Me.BatchTreelist, 1, Me.listSheetP, Nothing)
        Me.BatchTreelist.ExpandAll()
        SetTitleMetricCob()
        Me.DirecCom.SelectedIndex = 0
    End Sub
    Private Sub SetTitleMetricCob()
        ' Each title block type is listed by its name alone when that equals its family name,
        ' otherwise as "family : type", e.g. family "A1" and type "Wide" give "A1 : Wide".
        Dim listtitle As List(Of Element) = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_TitleBlocks).ToElements()
        For Each elem As FamilySymbol In listtitle
            Dim elemname As String = elem.Name
            Dim elemfaname As String = elem.FamilyName
            Dim combstr As String = ""
            If elemname = elemfaname Then
                combstr = elemname
            Else
                combstr = elemfaname & " : " & elemname
            End If
            Me.TitleMetricCob.Items.Add(combstr)
        Next
        ' If "A0 公制" is present it is selected, "无" is appended, and "A0 公制" is selected again.
        ' Otherwise "无" is appended and index 0 is selected, which is the first title block, or
        ' "无" when there are none.
        If Me.TitleMetricCob.Items.Count > 0 And Me.TitleMetricCob.Items.Contains("A0 公制") Then
            Me.TitleMetricCob.SelectedItem = "A0 公制"
            '为了可以刷新
            Me.TitleMetricCob.Items.Add("无")
            Me.TitleMetricCob.SelectedItem = "A0 公制"

        ElseIf Not Me.TitleMetricCob.Items.Contains("A0 公制") Then
            Me.TitleMetricCob.Items.Add("无")
            Me.TitleMetricCob.SelectedIndex = 0
        End If
    End Sub
    '展开/收缩
    Private Sub ExpOrShr_Click(sender As Object, e As EventArgs) Handles ExpOrShr.Click
        ' The Tag holds the current state, and any value other than "shrink" takes the expand
        ' branch.
        If Me.ExpOrShr.Tag = "shrink" Then
            Me.ExpOrShr.Tag = "expand"
            Me.ExpOrShr.Text = "展开"
            Me.BatchTreelist.CollapseAll()
        Else
            Me.ExpOrShr.Tag = "shrink"
            Me.ExpOrShr.Text = "收缩"
            Me.BatchTreelist.ExpandAll()
        End If
    End Sub

    Private Sub SelectAll_Bat_Click(sender As Object, e As EventArgs) Handles SelectAll_Bat.Click
        Me.BatchTreelist.CheckAll()
    End Sub

    Private Sub ColAll_Bat_Click(sender As Object, e As EventArgs) Handles ColAll_Bat.Click
        Me.BatchTreelist.UncheckAll()
    End Sub

    Private Sub Cancel_Bat_Click(sender As Object, e As EventArgs) Handles Cancel_Bat.Click
        Me.Close()
    End Sub

    Private Sub Confirm_Bat_Click(sender As Object, e As EventArgs) Handles Confirm_Bat.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub BatchTreelist_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles BatchTreelist.AfterCheckNode
        ' The new check state is pushed down to every descendant and up to the ancestors.
        NewUserControlProjectGongJinag.DevOperatingClass.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        NewUserControlProjectGongJinag.DevOperatingClass.SetCheckedParentNodes(e.Node, e.Node.CheckState)

        Dim treeSelection As DevExpress.XtraTreeList.TreeListMultiSelection = Me.BatchTreelist.Selection
        Dim n As Integer = treeSelection.Count
        ' When several nodes are selected, each of them takes the state of the node just checked.
        If n > 1 Then
            For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In treeSelection
                node.Checked = e.Node.CheckState
            Next
        End If
    End Sub
    '搜索
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        Dim strFind As String = TextBox1.Text
        ' The filter covers only top-level nodes and their direct children. Visibility is reset on
        ' each pass, and a parent stays visible only when at least one child matches, so a parent
        ' with no children is hidden.
        For i As Integer = Me.BatchTreelist.Nodes.Count - 1 To 0 Step -1
            Dim parnode As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.BatchTreelist.Nodes(i)
            parnode.Visible = True
            Dim n As Boolean = False
            For Each child As DevExpress.XtraTreeList.Nodes.TreeListNode In Me.BatchTreelist.Nodes(i).Nodes
                child.Visible = True
                ' The match is a case-sensitive substring test on the child's first-column display
                ' text.
                If Not child.GetDisplayText(0).Contains(strFind) Then
                    child.Visible = False
                Else
                    n = True
                End If
            Next
            If n = False Then
                parnode.Visible = False
            End If
        Next
    End Sub
End Class
