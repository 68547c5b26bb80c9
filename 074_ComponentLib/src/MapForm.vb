''' <summary>
''' Lets the user pick a drawing shape for a component, preview it and save the choice.
''' Loadpub_cpt_graphy fills the tree with the shapes that share the item's pid. Selecting a node
''' makes draw render that shape, using its default parameters, into bmp, and pnlshow_Paint copies
''' bmp to the panel. OK writes the choice to pub_cpt_item, the grid's current row and
''' pub_cpt_item_param. PubId, InsId and GraphyType must be set before the form loads, because
''' loading and every lookup use them.
''' </summary>
Public Class MapForm
    Private bmp As Bitmap
    Private Isfirst As Boolean = True
    Public PubId As Integer = 0
    Public InsId As Integer = 0
    Public GraphyType As Integer = 0
    Private Function GetGraphyType(ByVal pubId As Integer, ByVal graphyname As String) As Integer
        Dim dataset As DataSet = Nothing
        Dim sqlstr As String = "select a.id ,c.descript from pub_cpt_graphy a ,pub_cpt_item b ,pub_cpt_class c where b.id=? and b.pid=a.pid and a.name=? and c.id=b.pid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubId, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(graphyname, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sqlstr, dataset, "查询图表不成功！") Then Return 0
        If dataset.Tables(0).Rows.Count = 0 Then Return 0
        Return CInt(dataset.Tables(0).Rows(0).Item(0))

    End Function
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        '查询树所选中节点图类，
        If Me.TreeView1.SelectedNode Is Nothing Then Exit Sub
        Dim drawtype As Integer = GetGraphyType(PubId, Me.TreeView1.SelectedNode.Text)
        Dim descript As String = ""


        Dim index As Integer = g_ProperParam.gridComponent.CurrentRow.Index


        g_ProperParam.gridComponent.Rows(index).Cells(3).Value = descript
        g_ProperParam.gridComponent.Rows(index).Cells(4).Value = drawtype


        Dim dataset As DataSet = Nothing
        Dim sqlstr As String = ""
        '更新pub_cpt_item表
        sqlstr = "update pub_cpt_item set descript= ? ,graphytype=? where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(descript, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(drawtype, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(PubId, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sqlstr, True, "更新出错", CommandType.Text)
        '更新pub_cpt_item_param表
        sqlstr = "delete from pub_cpt_item_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(PubId, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sqlstr, True, "删除图形参数出错！", CommandType.Text)
        '读取pub_cpt_graphy_param表中的记录
        sqlstr = "select id ,value from pub_cpt_graphy_param where pid=? "
        g_db.SqlParameters.Clear()

        g_db.SqlParameters.Add(drawtype, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(sqlstr, dataset, "查询构件图形默认参数表不成功！")


        If dataset.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dataset.Tables(0).Rows.Count - 1

                sqlstr = "insert into pub_cpt_item_param values( ? ,? ,?)"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(PubId, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("id"), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("value"), Nothing, Nothing, Nothing)
                g_db.ExecSQLPara(sqlstr, True, "添加图形属性出错!", CommandType.Text)
            Next
        End If

        g_ProperParam.ReDraw(g_ProperParam.ComboClass.Text, PubId, drawtype)

        If g_ProperParam.IsPub Then
            g_ProperParam.LoadPub_cpt_graphy(PubId)
        Else
            PubId = Func.DBOperationClass.GetPubId(InsId)
            g_ProperParam.LoadPub_cpt_graphy(PubId)
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub MapForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If g_ProperParam.ComboClass.Text = "框架柱" Or g_ProperParam.ComboClass.Text = "构造柱" Or _
            g_ProperParam.ComboClass.Text = "独立基础(桩承台)" Or g_ProperParam.ComboClass.Text = "墙柱" Or g_ProperParam.ComboClass.Text = "腰线" Or g_ProperParam.ComboClass.Text = "栏板" Then
            Me.BtnDefine.Enabled = True

            Me.BtnSGDefind.Enabled = True
        Else
            Me.BtnDefine.Enabled = False

            Me.BtnSGDefind.Enabled = False
        End If
        Loadpub_cpt_graphy(Func.ZDYAreaClass.IsZDYArea(GraphyType))

    End Sub
    Private Sub Loadpub_cpt_graphy(Optional ByVal IsZDY As Boolean = False)
        Me.TreeView1.Nodes.Clear()
        Dim dataset As DataSet = Nothing
        Dim sqlstr As String = Nothing
        sqlstr = "select a.name from pub_cpt_graphy a,pub_cpt_item b " & _
        " where  b.id=? and b.pid=a.pid order by a.id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(PubId, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(sqlstr, dataset, "查询图片类型表不成功！")
        If dataset.Tables(0).Rows.Count = 0 Then Exit Sub
        For Each row As DataRow In dataset.Tables(0).Rows
            Me.TreeView1.Nodes.Add(CStr(row("NAME")))
        Next
        If Not IsZDY Then
            Me.TreeView1.SelectedNode = Me.TreeView1.Nodes(0)
        Else
            Me.TreeView1.SelectedNode = Me.TreeView1.Nodes(Me.TreeView1.Nodes.Count - 1)
        End If
    End Sub
    Private Sub draw(ByVal MapId As Integer)
        If bmp IsNot Nothing Then bmp.Dispose()
        bmp = New Bitmap(Me.pnlshow.Width, Me.pnlshow.Height)
        Dim dataset As DataSet = Nothing
        Dim param() As Integer = Nothing
        Dim sqlstr As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(MapId, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sqlstr, dataset, "") Then Exit Sub
        If dataset.Tables(0).Rows.Count = 0 Then Exit Sub
        ReDim param(dataset.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To dataset.Tables(0).Rows.Count - 1
            param(i) = CInt(dataset.Tables(0).Rows(i).Item(0))
        Next
        Dim FuncGraphy As New Func.FuncGraphyClass
        FuncGraphy.IsMap = True
        FuncGraphy.Drawgraphy(MapId, Me.pnlshow, bmp, param, PubId, New Collection, Nothing)
        FuncGraphy.IsMap = False
        Me.pnlshow.Refresh()
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim MapId As Integer = GetGraphyType(PubId, Me.TreeView1.SelectedNode.Text)
        draw(MapId)
    End Sub

    Private Sub BtnDefine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDefine.Click
        DeFinedAreaClass.defindType = 1
        g_ProperParam.IsZDYArea = True
        Me.Close()
        g_ProperParam.RaiseZDYAreaEvent(PubId)

    End Sub

    Private Sub BtnSGDefind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSGDefind.Click
        DeFinedAreaClass.defindType = 2
        g_ProperParam.IsZDYArea = True
        Me.Close()
        g_ProperParam.RaiseZDYAreaEvent(PubId)
    End Sub

    Private Sub MapForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If Isfirst AndAlso Me.TreeView1.SelectedNode IsNot Nothing Then
            Dim MapId As Integer = GetGraphyType(PubId, Me.TreeView1.SelectedNode.Text)
            draw(MapId)
            Isfirst = False
        End If
    End Sub

    Private Sub pnlshow_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlshow.Paint
        If g_ProperParam.gridComponent.Rows.Count = 0 Then
            pnlshow.Controls.Clear()
            e.Graphics.Clear(Color.Black)
            Exit Sub
        End If
        If bmp IsNot Nothing Then
            e.Graphics.DrawImage(bmp, 0, 0)
        End If
    End Sub

    Private Sub pnlshow_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlshow.SizeChanged


        If TreeView1 Is Nothing Or TreeView1.SelectedNode Is Nothing Then Exit Sub

        Dim MapId As Integer = GetGraphyType(PubId, Me.TreeView1.SelectedNode.Text)
        draw(MapId)
    End Sub

    Private Sub ItemDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemDelete.Click
        If TreeView1.SelectedNode Is Nothing Then
            Exit Sub
        End If
        Dim node As TreeNode = Me.TreeView1.SelectedNode
        Dim GraphyName As String = Me.TreeView1.SelectedNode.Text
        Dim GraphyType As Integer = GetGraphyType(PubId, Me.TreeView1.SelectedNode.Text)

        '判断是否为自定义截面


        If Func.ZDYAreaClass.IsZDYArea(GraphyType) Then

            '判断是否已被公共构件引用


            Dim dataset As DataSet = Nothing
            Dim sqlstr As String = ""
            sqlstr = "select * from pub_cpt_item where graphytype=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(GraphyType, Nothing, Nothing, Nothing)
            g_db.QueryInterfacePara(sqlstr, dataset, "查询图形类型表不成功！")


            If dataset.Tables(0).Rows.Count = 0 Then

                '删除pub_cpt_graphy
                Delete_pub_cpt_graphy(GraphyType)

                'pub_cpt_graphy_param
                Delete_pub_cpt_graphy_param(GraphyType)

                'pub_cpt_ZDYgraphy_param
                Delete_pub_cpt_ZDYgraphy_param(GraphyType)
                node.Remove()
                Me.TreeView1.SelectedNode = Me.TreeView1.Nodes(0)

            Else

                MsgBox("本图形已被公共构件调用，不能删除", MsgBoxStyle.Information, "图形删除")
            End If
        Else
            MsgBox("不是自定义截面不能删除", MsgBoxStyle.Information, "图形删除")
        End If


    End Sub
    Private Sub Delete_pub_cpt_graphy(ByVal graphyid As Integer)
        Dim sqlstr As String = "delete from pub_cpt_graphy where id =? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sqlstr, True, "删除图形出错", CommandType.Text)
    End Sub

    Private Sub Delete_pub_cpt_ZDYgraphy_param(ByVal graphyid As Integer)
        Dim sqlstr As String = "delete from pub_cpt_ZDYgraphy_param where pid =? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sqlstr, True, "删除图形出错", CommandType.Text)
    End Sub
    Private Sub Delete_pub_cpt_graphy_param(ByVal graphyid As Integer)
        Dim sqlstr As String = "delete from pub_cpt_graphy_param where pid =? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sqlstr, True, "删除图形出错", CommandType.Text)
    End Sub


End Class
