''' <summary>
''' Library navigator of ZdytemplateFrm (its owner), shown modeless: the system bill library (sys_qdml chapters,
''' sys_qdk bills) and quota library (sys_deml, sys_dek) as trees whose last chapters open onto their items. Adding a
''' bill (double-click or 添加) puts it into the owner's focused rule template; adding a quota puts it under the
''' owner's focused bill row. SX "定额" opens on the quota library.
''' </summary>
Public Class BillNavigateFrm
    ''' <summary>Only one navigator is open at a time.</summary>
    Public Shared IsOpen As Boolean = False
    Public g_db As SqlDB.DbClass
    ''' <summary>The property (清单 or 定额) of the owner's focused row.</summary>
    Public SX As String = ""
    ''' <summary>The owner's table suffix ("_AZ" for installation).</summary>
    Public tableKey As String = ""
    ''' <summary>Suffix of the library tables ("_jz" for home decoration).</summary>
    Public key As String = ""

    Private qdkdekOperation As QDKAndDEKOperationClass
    ''' <summary>A chapter's placeholder child until it is opened.</summary>
    Private Const PendingTag As String = "…"
    Private ReadOnly chapters As New HashSet(Of TreeNode)

    Private Sub BillNavigateFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        IsOpen = True
        qdkdekOperation = New QDKAndDEKOperationClass(g_db, key)
        LoadChapters(tvwStandardList_QD, "sys_qdml" & key)
        LoadChapters(tvwStandardList_DE, "sys_deml" & key)
        If SX = "定额" Then TabControl1.SelectedTab = tabDE
    End Sub

    Private Sub BillNavigateFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        IsOpen = False
    End Sub

    ''' <summary>The chapter tree; a chapter without sub-chapters gets a placeholder so that it can be opened.</summary>
    Private Sub LoadChapters(ByVal tree As TreeView, ByVal table As String)
        tree.Nodes.Clear()
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara("select id,pid,mc,pidstr from " & table & " order by id", ds, "") Then Return
        Dim nodes As New Dictionary(Of String, TreeNode)
        For Each row As DataRow In ds.Tables(0).Rows
            nodes(row("id").ToString()) = New TreeNode(row("mc").ToString()) With {.Name = row("id").ToString(), .Tag = row("pidstr").ToString()}
        Next
        For Each row As DataRow In ds.Tables(0).Rows
            Dim parent As TreeNode = Nothing
            If nodes.TryGetValue(row("pid").ToString(), parent) AndAlso row("pid").ToString() <> row("id").ToString() Then
                parent.Nodes.Add(nodes(row("id").ToString()))
            Else
                tree.Nodes.Add(nodes(row("id").ToString()))
            End If
        Next
        For Each node As TreeNode In nodes.Values
            chapters.Add(node)
            If node.Nodes.Count = 0 Then node.Nodes.Add(New TreeNode(PendingTag) With {.Tag = PendingTag})
        Next
    End Sub

    Private Sub Tree_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles tvwStandardList_QD.BeforeExpand, tvwStandardList_DE.BeforeExpand
        If e.Node.Nodes.Count <> 1 OrElse Not PendingTag.Equals(e.Node.Nodes(0).Tag) Then Return
        e.Node.Nodes.Clear()
        If sender Is tvwStandardList_QD Then
            For Each row As DataRow In qdkdekOperation.LoadQdk(CStr(e.Node.Tag), e.Node.Name).Rows
                e.Node.Nodes.Add(New TreeNode(row("qd_no") & "  " & row("qd_na") & "  " & row("qd_dw")) With {.Name = CStr(row("qd_no")), .Tag = row("qd_id")})
            Next
        Else
            For Each row As DataRow In qdkdekOperation.LoadDek(CStr(e.Node.Tag), e.Node.Name).Rows
                e.Node.Nodes.Add(New TreeNode(row("de_no") & "  " & row("de_na") & "  " & row("de_dw")) With {.Name = CStr(row("de_no")), .Tag = row("de_id")})
            Next
        End If
    End Sub

    Private Sub Tree_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvwStandardList_QD.NodeMouseDoubleClick, tvwStandardList_DE.NodeMouseDoubleClick
        AddItem(DirectCast(sender, TreeView), e.Node)
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Dim tree As TreeView = If(TabControl1.SelectedTab Is tabDE, tvwStandardList_DE, tvwStandardList_QD)
        AddItem(tree, tree.SelectedNode)
    End Sub

    ''' <summary>Items are the nodes below a chapter that are no chapter themselves; their tag is the library id.</summary>
    Private Sub AddItem(ByVal tree As TreeView, ByVal node As TreeNode)
        If node Is Nothing OrElse chapters.Contains(node) OrElse PendingTag.Equals(node.Tag) Then Return
        Dim owner As ZdytemplateFrm = TryCast(Me.Owner, ZdytemplateFrm)
        If owner Is Nothing Then Return
        If tree Is tvwStandardList_QD Then
            owner.AddDbTemplateDetail_Qd(CInt(node.Tag), node.Name)
        Else
            Dim qdRow As DataRow = owner.GetQdRowData()
            If qdRow Is Nothing Then
                MsgBox("请先选择清单！", MsgBoxStyle.OkOnly, "提示")
                Return
            End If
            owner.AddDbTemplateDetail_De(CInt(node.Tag), qdRow, True)
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
