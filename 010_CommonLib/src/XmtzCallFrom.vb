' A dialog that shows the given strings as tree nodes, lets the user check some, and on OK appends
' the checked texts to LisAddProeprty and closes with an OK result. While Shift or Control is held
' in the tree, clicking rows selects them, and checking one node copies its check state to every
' selected node and their direct children. The keyDownShitfOrCtrl flag is set by KeyDown and
' cleared on KeyUp or when the cancel button or tree loses focus.
Imports DevExpress
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

Public Class XmtzCallFrom
    Public Property LisAddProeprty As New List(Of String)
    Private keyDownShitfOrCtrl As Boolean = False

    Public Sub New(lisProperty As List(Of String))
        ' 此调用是设计器所必需的。

        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        For Each item As String In lisProperty
            ' Parent -1 makes each string a root node, holding the text in its first column.
            Dim acrodNode As TreeListNode = treeCxTypes.AppendNode(New Object() {item}, -1)
        Next
    End Sub


    Private Sub treeCxTypes_AfterCheckNode(sender As Object, e As NodeEventArgs) Handles treeCxTypes.AfterCheckNode
        Dim sele As TreeListMultiSelection
        sele = treeCxTypes.Selection
        '多选的情况下可以批量操作
        If Not keyDownShitfOrCtrl Then
            ' Without a held modifier only the clicked node's own check changes.
            Exit Sub
        End If
        For Each node As TreeListNode In sele
            node.Checked = e.Node.Checked
            ' Only one level of children follows the check; deeper descendants keep their state.
            For Each item As TreeListNode In node.Nodes
                item.Checked = e.Node.Checked
            Next
        Next
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' Only root nodes are scanned, and the list is not cleared first, so results add to
        ' whatever it already holds.
        For Each nd As TreeListNode In treeCxTypes.Nodes
            If Not nd.Checked Then
                Continue For
            End If
            LisAddProeprty.Add(nd.GetValue(0))
        Next
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCannel_Click(sender As Object, e As EventArgs) Handles btnCannel.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub treeCxTypes_RowCellClick(sender As Object, e As XtraTreeList.RowCellClickEventArgs) Handles treeCxTypes.RowCellClick
        '鼠标多选
        If keyDownShitfOrCtrl Then
            treeCxTypes.SelectNode(e.Node)
        End If
    End Sub

    Private Sub treeCxTypes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles treeCxTypes.KeyDown
        If e.KeyCode = Keys.LShiftKey OrElse e.KeyCode = Keys.RShiftKey OrElse e.KeyCode = Keys.LControlKey OrElse e.KeyCode = Keys.RControlKey OrElse e.KeyCode = Keys.ShiftKey OrElse e.KeyCode = Keys.ControlKey Then
            keyDownShitfOrCtrl = True
        End If
    End Sub

    Private Sub treeCxTypes_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles treeCxTypes.KeyUp
        ' Releasing any key, not just Shift or Control, ends multi-select mode.
        keyDownShitfOrCtrl = False
    End Sub

    Private Sub btnCannel_LostFocus(sender As Object, e As EventArgs) Handles btnCannel.LostFocus, treeCxTypes.LostFocus
        keyDownShitfOrCtrl = False
    End Sub
End Class
