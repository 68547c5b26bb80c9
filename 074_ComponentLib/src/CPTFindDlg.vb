''' <summary>
''' Lets the user pick component categories in a three-level tree and lists matching components on
''' papers whose layer span includes the current paper's starting layer. On load, InitNode builds
''' the tree and LoadCPTName fills the checked list; after that, every finished check change in the
''' tree rebuilds the list. NameIds is kept parallel to the list items, so item i's id is
''' NameIds(i). BtnFind hides this dialog, collects the ids of the checked items and passes them to
''' a new CPTInfoDlg.
''' </summary>
Public Class CPTFindDlg
    Public CadObj As CadLib.CadCore
    ''' <summary>
    ''' Set while a level-1 node passes its check state down, so the nested AfterCheck events this
    ''' raises skip reloading the list.
    ''' </summary>
    Private IsLeveTow As Boolean = False
    ''' <summary>
    ''' Same role for a root-level cascade, which reaches two levels of descendants.
    ''' </summary>
    Private IsLeveOne As Boolean = False
    ''' <summary>
    ''' 查找出来的构件的id集合
    ''' </summary>
    ''' <remarks></remarks>
    Public NameIds As Integer() = Nothing
    ''' <summary>
    ''' InitNode must run first because LoadCPTName reads TreeViewCom.Nodes(0); with nothing checked
    ''' yet, the list comes out empty.
    ''' </summary>
    Private Sub CPTFindDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitNode()
        LoadCPTName()

    End Sub
    ''' <summary>
    ''' 查找
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFind.Click
        Dim dlg As CPTInfoDlg
        Dim tmpIds As Integer() = Nothing
        Dim ds As DataSet = Nothing
        Dim s As String
        Dim i As Integer
        Dim ins_id As Integer
        '判断命名记录是否为零,是则返回
        If TreeCPTName.Items.Count = 0 Then
            Exit Sub
        End If
        '隐藏当前窗口
        Me.Hide()

        'sql语句
        s = " select b.name,c.typename,b.descript " & _
        " from ins_cpt_item a ,pub_cpt_item b ,pub_cpt_class c" & _
        " where a.id=? and b.id=a.Pub_id and b.pid=c.id "

        ' Index i is also the position in NameIds, because LoadCPTName fills NameIds in the same
        ' order as the list items.
        For i = 0 To TreeCPTName.Items.Count - 1
            If TreeCPTName.GetItemChecked(i) Then
                '获取点控件构件id
                ins_id = NameIds(i)
                '记录选中的构件id
                If tmpIds Is Nothing Then
                    ReDim tmpIds(0)
                Else
                    ' Grows the array by one slot and keeps the earlier ids, e.g. length 2 becomes
                    ' 3 and the new id lands at index 2.
                    ReDim Preserve tmpIds(tmpIds.Length)
                End If
                tmpIds(tmpIds.Length - 1) = ins_id
            End If
        Next
        '显示信息窗口
        dlg = New CPTInfoDlg
        ' If no item was checked, tmpIds is still Nothing when it is handed to the info dialog.
        dlg.CadObj = CadObj
        dlg.ids = tmpIds
        dlg.Show()

    End Sub
    ''' <summary>
    ''' 初始化树节点
    ''' 一级节点为：所有构件，类型
    ''' 二级节点：所有构件下的具体类型
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitNode()
        Dim subNode As TreeNode
        Dim ds As DataSet = Nothing
        Dim dr As DataRow
        Dim Rootnode As TreeNode

        '清空树
        TreeViewCom.Nodes.Clear()
        ' The root is added before the query, so Nodes(0) exists for LoadCPTName even when loading
        ' the types fails.
        Rootnode = TreeViewCom.Nodes.Add("所有构件")
        ' SqlParameters is shared by every query on g_db, so it is cleared before each call.
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara("select id,cpttype from pub_cpt_type order by id", ds, "查询图层信息") Then
            Exit Sub
        End If
        For Each dr In ds.Tables(0).Rows
            ' Each type row becomes a level-1 node, and its id selects the level-2 class names
            ' placed below it.
            subNode = Rootnode.Nodes.Add(dr("cpttype"))
            AddSubNode(subNode, dr("id"))
        Next
        Rootnode.Expand()

    End Sub
    ''' <summary>
    ''' 添加下属节点
    ''' </summary>
    ''' <param name="PNode">要添加下属节点的父节点</param>
    ''' <param name="pid">节点id</param>
    ''' <remarks></remarks>
    Private Sub AddSubNode(ByRef PNode As TreeNode, ByVal pid As Integer)
        Dim ds As DataSet = Nothing
        Dim i As Integer
        Dim Retraction As Boolean = True
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        ' The single ? is filled with pid, so only classes whose pid matches this type id become
        ' children.
        If Not g_db.QueryInterfacePara("select typename from pub_cpt_class where pid=?", ds, "查询图层信息出错！") Then
            Exit Sub
        End If
        For i = 0 To ds.Tables(0).Rows.Count - 1
            PNode.Nodes.Add(ds.Tables(0).Rows(i)("typename"))

        Next

    End Sub
    ''' <summary>
    ''' Checking a node pushes the same state down to its descendants; each Checked assignment
    ''' raises this event again, so the flags make the nested calls return early and LoadCPTName
    ''' runs only once, after the outermost cascade.
    ''' </summary>
    Private Sub TreeViewCom_Aftercheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewCom.AfterCheck
        Dim tmpN As TreeNode = e.Node
        Dim subNode As TreeNode = Nothing
        Dim tmpN2 As TreeNode = Nothing
        '判断是否为一级节点
        If tmpN.Level = 0 Then
            IsLeveOne = True
            '获取所有下属节点
            For Each subNode In tmpN.Nodes
                subNode.Checked = tmpN.Checked
                '添加其下属节点
                For Each tmpN2 In subNode.Nodes
                    tmpN2.Checked = subNode.Checked
                Next
            Next
            IsLeveOne = False
            '判断是否为二级节点
        ElseIf tmpN.Level = 1 Then
            IsLeveTow = True
            Dim pNode As TreeNode = Nothing
            For Each pNode In tmpN.Nodes
                pNode.Checked = tmpN.Checked

            Next
            IsLeveTow = False
        ElseIf tmpN.Level = 2 Then

        End If

        ' Example: checking the root fires nested events for every child and grandchild, and each
        ' exits here while IsLeveOne is True; the outer call then reaches LoadCPTName with both
        ' flags False.
        If IsLeveOne Or IsLeveTow Then Exit Sub
        LoadCPTName()
    End Sub
    ''' <summary>
    ''' 构件类型选择完毕后，加载构件名称到列表中
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadCPTName()
        Dim NameStr As String
        Dim SecNum As Integer
        Dim ThNum As Integer
        Dim ds As DataSet
        Dim LayerFrom As Integer
        Dim LayerTo As Integer
        Dim s As String
        Dim SecNode As TreeNode
        Dim ThNode As TreeNode
        '清空检索出来的构件数组
        TreeCPTName.Items.Clear()
        ' Cleared together with the list so that the two stay index-aligned.
        NameIds = Nothing
        '获取断面所在的图层
        LayerFrom = Func.PaperClass.Getlayerfrom(CadObj.CurPaper)
        LayerTo = Func.PaperClass.Getlayerto(CadObj.CurPaper)
        ds = Nothing

        NameStr = ""
        '获取节点（所有构件）
        SecNode = TreeViewCom.Nodes(0)
        '根据所勾选的类型检索出该类型的所有构件
        For i = 0 To SecNode.Nodes.Count - 1
            '获取二级节点
            ThNode = SecNode.Nodes(i)
            ' Only checked level-2 nodes are queried, and each is matched to pub_cpt_class by its
            ' text.
            For j = 0 To ThNode.Nodes.Count - 1
                '判断节点是否已被选中
                If ThNode.Nodes(j).Checked Then
                    s = ThNode.Nodes(j).Text
                    '查询构件对象
                    NameStr = "select a.id,b.name" & _
                    " from ins_cpt_item as a , pub_cpt_item as b ,prj_paper as c ,pub_cpt_class as e" & _
                    " where c.layerfrom<=? and c.layerto>=? and c.id=a.pid and a.pub_id=b.id and e.typename=? and e.id=b.pid" & _
                    " order by b.orderid"
                    ' The three ? placeholders are filled by position from SqlParameters.
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(LayerFrom)
                    g_db.SqlParameters.Add(LayerFrom)
                    g_db.SqlParameters.Add(s)
                    ' A failed query ends the load with the items found so far; the list and
                    ' NameIds stay aligned because they only grow together.
                    If Not g_db.QueryInterfacePara(NameStr, ds, "查询构件不成功！") Then
                        Exit Sub
                    End If
                    '判断所查询到的构件数是否为零
                    If ds.Tables(0).Rows.Count = 0 Then
                        GoTo [contiNue]
                    End If
                    ' Rows arrive in b.orderid order, and each row appends one id and one list
                    ' item at the same index; e.g. with 3 ids stored, ReDim Preserve NameIds(3)
                    ' gives length 4 and the new id goes to index 3.
                    For m1 = 0 To ds.Tables(0).Rows.Count - 1
                        If NameIds Is Nothing Then
                            ReDim NameIds(0)
                        Else : ReDim Preserve NameIds(NameIds.Length)
                        End If

                        NameIds(NameIds.Length - 1) = ds.Tables(0).Rows(m1)("id")
                        ' Items are added already checked, so BtnFind takes all of them unless the
                        ' user unchecks some.
                        TreeCPTName.Items.Add(CStr(ds.Tables(0).Rows(m1)("name")), True)
                    Next
[contiNue]:
                End If
            Next
        Next

    End Sub
   
    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks every listed item, so BtnFind will pass all of their ids.
    ''' </summary>
    Private Sub BtnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectAll.Click
        Dim i As Integer

        If TreeCPTName.Items.Count = 0 Then Exit Sub
        For i = 0 To TreeCPTName.Items.Count - 1
            TreeCPTName.SetItemChecked(i, True)
        Next

    End Sub

    ''' <summary>
    ''' Clears every check, so BtnFind passes no ids until some items are checked again.
    ''' </summary>
    Private Sub BtnSelectNot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectNot.Click
        Dim i As Integer
        If TreeCPTName.Items.Count = 0 Then Exit Sub
        For i = 0 To TreeCPTName.Items.Count - 1
            TreeCPTName.SetItemChecked(i, False)
        Next

    End Sub
End Class
