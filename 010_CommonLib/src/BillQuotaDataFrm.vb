''' <summary>
''' Picks bills (清单) from the system bill library: the chapters of sys_qdml as a tree with check boxes, and the
''' bills of the chosen chapter (sys_qdk rows whose qd_sx is the chapter's pidstr) in a grid. Ticking a chapter ticks
''' its bills and its sub-chapters; the chapter's box follows its bills (QDDataClass.IsCheck). dicBillData holds the
''' bills of every chapter looked at, by chapter key; the caller adds the ticked ones. 替换 closes with Yes (the
''' caller replaces its bills), 追加 with No (it appends them), 取消 with Cancel.
''' </summary>
Public Class BillQuotaDataFrm
    ''' <summary>The open picker, which the bills' tick boxes report to.</summary>
    Public Shared from As BillQuotaDataFrm
    Public g_db As SqlDB.DbClass
    ''' <summary>Which library is picked from: "清单".</summary>
    Public SX As String = "清单"
    ''' <summary>The caller's table suffix ("_AZ" for installation).</summary>
    Public tableKey As String = ""
    ''' <summary>Suffix of the library tables ("_jz" for home decoration).</summary>
    Public key As String = ""
    Public dicBillData As New Dictionary(Of String, List(Of QDDataClass))
    Public nodeDic_qd As New Dictionary(Of String, TreeNode)

    Public Sub New()
        InitializeComponent()
        from = Me
    End Sub

    Private Sub BillQuotaDataFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "选择" & SX
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara("select id,pid,mc,pidstr from sys_qdml" & key & " order by id", ds, "查询清单库目录出错！") Then Return
        Dim nodes As New Dictionary(Of String, TreeNode)
        For Each row As DataRow In ds.Tables(0).Rows
            Dim node As New TreeNode(row("mc").ToString()) With {.Tag = row("pidstr").ToString()}
            nodes(row("id").ToString()) = node
        Next
        For Each row As DataRow In ds.Tables(0).Rows
            Dim parent As TreeNode = Nothing
            If nodes.TryGetValue(row("pid").ToString(), parent) AndAlso row("pid").ToString() <> row("id").ToString() Then
                parent.Nodes.Add(nodes(row("id").ToString()))
            Else
                tvwBillList_qd.Nodes.Add(nodes(row("id").ToString()))
            End If
        Next
        ' a chapter without sub-chapters holds bills: it is found again by its key
        For Each node As TreeNode In nodes.Values
            If node.Nodes.Count = 0 AndAlso Not nodeDic_qd.ContainsKey(CStr(node.Tag)) Then nodeDic_qd.Add(CStr(node.Tag), node)
        Next
    End Sub

    ''' <summary>The bills of a chapter, read once; they start with the chapter's tick.</summary>
    Private Function GetBills(ByVal node As TreeNode) As List(Of QDDataClass)
        Dim qd_sx As String = CStr(node.Tag)
        Dim lst As List(Of QDDataClass) = Nothing
        If dicBillData.TryGetValue(qd_sx, lst) Then Return lst
        lst = New List(Of QDDataClass)
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qd_sx, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara("select qd_id,qd_no,qd_na,dw from sys_qdk" & key & " where qd_sx=? order by qd_no", ds, "查询清单库出错！") Then
            For Each row As DataRow In ds.Tables(0).Rows
                lst.Add(New QDDataClass(CInt(row("qd_id")), row("qd_no").ToString(), row("qd_na").ToString(), row("dw").ToString(), node.Checked, qd_sx))
            Next
        End If
        dicBillData.Add(qd_sx, lst)
        Return lst
    End Function

    Private Sub tvwBillList_qd_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwBillList_qd.AfterSelect
        gridBill.DataSource = Nothing
        If e.Node Is Nothing OrElse e.Node.Nodes.Count > 0 Then Return
        gridBill.DataSource = New BindingSource(GetBills(e.Node), Nothing)
    End Sub

    Private Sub tvwBillList_qd_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvwBillList_qd.AfterCheck
        If e.Node.Nodes.Count > 0 Then
            For Each child As TreeNode In e.Node.Nodes
                If child.Checked <> e.Node.Checked Then child.Checked = e.Node.Checked
            Next
            Return
        End If
        ' the box follows the bills when one of them is ticked; a tick on the box itself reaches every bill
        Dim bills As List(Of QDDataClass) = GetBills(e.Node)
        If bills.All(Function(x) x.IsCheck) = e.Node.Checked Then Return
        For Each bill As QDDataClass In bills
            bill._isCheck = e.Node.Checked
        Next
        gridBill.Refresh()
    End Sub

    Private Sub gridBill_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles gridBill.CurrentCellDirtyStateChanged
        ' a tick box is taken at once, not when the cell is left
        If gridBill.IsCurrentCellDirty Then gridBill.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub btnReplace_Click(sender As Object, e As EventArgs) Handles btnReplace.Click
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub btnAppend_Click(sender As Object, e As EventArgs) Handles btnAppend.Click
        Me.DialogResult = DialogResult.No
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
