' Lets the user pick, preview and assign a section graphic to the public component selected in the
' calling ProperForm's grid. Graphics are listed by name from pub_cpt_graphy for the component's
' class. Selecting one looks up its id and draws it into an off-screen bitmap, which the panel's
' Paint handler copies to screen; the id is kept for redraws on resize. Confirming rewrites the
' component's description, graphic type and parameter rows, then has the caller redraw and reload.
' The define buttons and the load handler pass state through ProperForm's shared ZDY fields, which
' the load handler reads once and then resets.
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports System.IO
Imports System.Drawing.Printing
Imports Func
Imports SolvoTixLib
Imports ComponentLib
Public Class MapForm
    ''' <summary>
    ''' Off-screen drawing target, rebuilt at the panel's current size by draw and copied to screen
    ''' by pnlshow_Paint; the previous bitmap is disposed before each rebuild.
    ''' </summary>
    Dim bmp As Bitmap
    ''' <summary>
    ''' Drawing helper whose IsMap flag this form sets True just before calling Drawgraphy and False
    ''' after it.
    ''' </summary>
    Dim GC As New Func.FuncGraphyClass
    ''' <summary>
    ''' Must be assigned before the form loads, since nearly every handler reads this form's grid,
    ''' combos or tabs.
    ''' </summary>
    Public Callform As ProperForm
    ''' <summary>
    ''' Lets the form's own Paint handler draw the selected graphic until one draw has run, then
    ''' stops it repeating.
    ''' </summary>
    Dim Isfirst As Boolean = True
    ''' <summary>
    ''' Returns True when a different item (id not equal) has the same trimmed name and description.
    ''' A failed query or no match counts as no duplicate, so the caller goes ahead with the update.
    ''' </summary>
    Private Function IsRepeatItem(ByVal name As String, ByVal descript As String, ByVal id As Integer) As Boolean
        Dim ds As DataSet = Nothing
        Dim strsql As String = "select id from pub_cpt_item where name=? and descript=? and id<>? "
        Dim trimName As String = Trim(name)
        Dim trimDescrip As String = Trim(descript)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(trimName)
        g_db.SqlParameters.Add(trimDescrip)
        g_db.SqlParameters.Add(id)
        If g_db.QueryInterfacePara(strsql, ds, "查询公共构件名称出错！") = False Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds the description stored for an item. For a custom section it numbers a 自定义截面 prefix:
    ''' with same-name items described 自定义截面, 自定义截面2 and 自定义截面5, the suffixes are "", "2" and "5";
    ''' the empty one is not numeric, so the max is 5 and the result is 自定义截面6. With no matching
    ''' rows the bare prefix is returned, and if rows exist but none carry a number the result ends
    ''' in 1.
    ''' </summary>
    Private Function GetDescrip(ByVal graphyid As Integer, ByVal name As String) As String
        Dim str As String = ""
        If ZDYAreaClass.IsZDYArea(graphyid) Then
            Dim ds As DataSet = Nothing
            Dim des As String = "自定义截面"
            Dim sql As String = "select * from pub_cpt_item where name=? and descript like '" & des & "%'"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(name)
            g_db.QueryInterfacePara(sql, ds)
            If ds.Tables(0).Rows.Count = 0 Then Return "自定义截面"
            Dim strindex As String
            Dim maxindex As Integer = 0
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                strindex = ds.Tables(0).Rows(i)("descript")
                strindex = strindex.Replace("自定义截面", "")
                If IsNumeric(strindex) AndAlso CInt(strindex) > maxindex Then maxindex = CInt(strindex)
            Next
            Return des & CStr(maxindex + 1)
        End If
        ' Other graphics take the class's own descript, with the class found from the caller's
        ' selected tab and class combo; Rows(0) is read directly, so that class row must exist.
        Dim class_id As Integer = DBOperationClass.GetCptClassID(Callform.TabCtrCTP.SelectedTab.Text, Callform.ComboClass.Text)
        Dim dss As DataSet = Nothing
        Dim strsqll As String = "select * from pub_cpt_class where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(class_id)
        g_db.QueryInterfacePara(strsqll, dss, "查询构件类型表不成功！")
        str = dss.Tables(0).Rows(0)("descript")

        Return str
    End Function
    ''' <summary>
    ''' Order matters: resolve the graphic id, build the description, reject duplicates, update the
    ''' item, replace its parameter rows, then have the caller refresh.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        '把选择的图形赋给构件图形
        If Callform.gridPubComponent.CurrentRow Is Nothing Then Return
        Dim descript As String
        Dim id As Integer
        Dim id_cpt As Integer = Callform.gridPubComponent.CurrentRow.Cells(0).Value
        Dim ds As DataSet = Nothing
        ' The join limits the match to graphics of the chosen item's class (same pid), so a node
        ' name is resolved only within that class.
        Dim strsql As String = "select a.id ,c.descript from pub_cpt_graphy a ,pub_cpt_item b ,pub_cpt_class c where b.id=? and b.pid=a.pid and a.name=? and c.id=b.pid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id_cpt)
        g_db.SqlParameters.Add(TreeView1.SelectedNode.Text)
        If g_db.QueryInterfacePara(strsql, ds, "查询图表不成功！") = False Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return
        id = ds.Tables(0).Rows(0)(0)
        ' Cell 2 holds the item's name, used both for custom-section numbering and for the
        ' duplicate check.
        Dim preName As String = Callform.gridPubComponent.CurrentRow.Cells(2).Value
        descript = GetDescrip(id, preName)
        If IsRepeatItem(preName, descript, id_cpt) Then
            MsgBox("已存在相同的名称和描述的构件")
            Exit Sub
        End If
        ' Row index is captured before the caller reloads its lists, so the same row can be
        ' updated and reselected afterwards.
        Dim index As Integer = Callform.gridPubComponent.CurrentRow.Index
        ' graphytype receives the graphic id, which is the link ItemDelete_Click checks before
        ' allowing a deletion.
        Dim sql = "update pub_cpt_item set descript= ? ,graphytype=? where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(descript)
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(id_cpt)
        g_db.ExecSQLPara(sql, , "更新出错")
        ' Old per-item parameters are removed and replaced by copies of the new graphic's default
        ' parameters, so the item starts from that shape's defaults.
        sql = "delete from pub_cpt_item_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id_cpt)
        g_db.ExecSQLPara(sql, , "删除图形参数出错！")
        sql = "select id ,value from pub_cpt_graphy_param where pid=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If g_db.QueryInterfacePara(sql, ds, "查询构件图形默认参数表不成功！") = False Then Exit Sub
        If ds.Tables(0).Rows.Count <> 0 Then
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                ' Each inserted row is (item id, parameter id, default value), in the table's
                ' column order.
                sql = "insert into pub_cpt_item_param values( ? ,? ,?)"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(id_cpt)
                g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("id"))
                g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("value"))
                g_db.ExecSQLPara(sql, , "添加图形属性出错!")
            Next
        End If
        ' The caller redraws and reloads first; cells 3 and 4 then get the new description and
        ' graphic id, and focus returns to the name cell.
        Call Callform.ReDraw(Callform.ComboClass.Text, id_cpt, id)
        Callform.LoadPub_cpt_graphy()
        Callform.LoadIns_cpt_item()
        Callform.gridPubComponent.Rows(index).Cells(3).Value = descript
        Callform.gridPubComponent.Rows(index).Cells(4).Value = id
        Callform.gridPubComponent.CurrentCell = Callform.gridPubComponent.Rows(index).Cells(2)
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub MapForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both define buttons are enabled only for the six class names listed.
        If Callform.ComboClass.Text = "框架柱" Or Callform.ComboClass.Text = "构造柱" Or Callform.ComboClass.Text = "独立基础(桩承台)" Or Callform.ComboClass.Text = "墙柱" Or Callform.ComboClass.Text = "腰线" Or Callform.ComboClass.Text = "栏板" Then
            BtnDefine.Enabled = True
            BtnSGDefind.Enabled = True
        Else
            BtnDefine.Enabled = False
            BtnSGDefind.Enabled = False
        End If
        ' After a custom-section definition IsZDYArea is True, which makes the list select the
        ' last node. The shared fields are then reset, so the next opening starts normally.
        Loadpub_cpt_graphy(ProperForm.IsZDYArea)
        ProperForm.IsZDYArea = False
        ProperForm.ZDYPaperID = 0
        ProperForm.ZDYClassType = ""
        ProperForm.ZDYClassName = ""
        ProperForm.CurPubID = 0
    End Sub

    ''' <summary>
    ''' Fills the tree with the graphic names of the current item's class, ordered by id. Setting
    ''' SelectedNode raises AfterSelect, which draws the preview. If the query returns no rows, the
    ''' tree keeps its previous nodes.
    ''' </summary>
    Private Sub Loadpub_cpt_graphy(Optional IsZDY As Boolean = False)
        If Callform.gridPubComponent.CurrentRow Is Nothing Then Exit Sub
        Dim strSql As String = Nothing
        Dim ds As DataSet = Nothing
        strSql = "select a.name from pub_cpt_graphy a,pub_cpt_item b  where  b.id=? and b.pid=a.pid order by a.id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CInt(Callform.gridPubComponent.CurrentRow.Cells(0).Value))
        If g_db.QueryInterfacePara(strSql, ds, "查询图片类型表不成功！") = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        TreeView1.Nodes.Clear()
        For Each drNew As DataRow In ds.Tables(0).Rows
            TreeView1.Nodes.Add(CStr(drNew("NAME")))
        Next
        ' The last node is the highest id because of the order by a.id.
        If IsZDY = False Then
            TreeView1.SelectedNode = TreeView1.Nodes(0)
        Else
            TreeView1.SelectedNode = TreeView1.Nodes(TreeView1.Nodes.Count - 1)
        End If
    End Sub
    ''' <summary>
    ''' Renders graphic MapId into a fresh bitmap sized to the panel. Parameter values are read in
    ''' id order into an integer array and passed to Drawgraphy together with the panel and bitmap.
    ''' Text boxes that Drawgraphy puts in Meneycoll are made read-only, so the preview cannot be
    ''' edited. With no parameter rows it exits, leaving the bitmap blank.
    ''' </summary>
    Private Sub draw(ByVal MapId As Integer)
        If Not bmp Is Nothing Then bmp.Dispose()
        bmp = New Bitmap(pnlshow.Width, pnlshow.Height)
        Dim pint() As Integer = Nothing
        Dim strsql As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        GC.IsMap = True
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(MapId)
        If g_db.QueryInterfacePara(strsql, ds) = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        ReDim pint(0 To ds.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            pint(i) = ds.Tables(0).Rows(i)(0)
        Next
        Dim Meneycoll As New Collection
        GC.Drawgraphy(MapId, pnlshow, bmp, pint, 0, Meneycoll, Nothing)
        If Not Meneycoll Is Nothing Then
            ' VB Collection indexes start at 1.
            For i As Integer = 1 To Meneycoll.Count
                DirectCast(Meneycoll.Item(i), TextBox).ReadOnly = True 'Textbox 设置只读
            Next
        End If
        GC.IsMap = False
        ' Refresh raises pnlshow_Paint, which copies bmp to the panel.
        pnlshow.Refresh()
    End Sub
    ''' <summary>
    ''' Builds the path of a graphic's initial bitmap by cutting the stored path at its last "Image"
    ''' and appending InitImage and the id. For example, stored C:\App\Image\a.bmp with id 12 gives
    ''' C:\App\InitImage\12.bmp. Returns an empty string if the query fails or finds no row. The
    ''' stored path must contain "Image", since Substring with -1 throws.
    ''' </summary>
    Private Function GetGraphyPath(ByVal id As Integer) As String
        Dim strsql As String = Nothing
        Dim ds As DataSet = Nothing
        Dim path As String
        strsql = "select path from pub_cpt_graphy where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If g_db.QueryInterfacePara(strsql, ds, "查询构件图片类型表不成功！") = False Then Return ""
        If ds.Tables(0).Rows.Count = 0 Then Return ""
        path = ds.Tables(0).Rows(0)("path")
        path = path.Substring(0, path.LastIndexOf("Image")) & "InitImage"
        Return path & "\" & CStr(id) & ".bmp"
    End Function
    ''' <summary>
    ''' Resolves the selected node's name to a graphic id within the current item's class and draws
    ''' it.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        If Callform.gridPubComponent.CurrentRow Is Nothing Then Exit Sub
        Dim ID As Integer
        Dim strName As String = TreeView1.SelectedNode.Text
        Dim ds As DataSet = Nothing
        Dim strsql As String = "select a.id from pub_cpt_graphy a,pub_cpt_item b  where a.name=? and b.id=? and b.pid=a.pid "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(strName)
        g_db.SqlParameters.Add(CInt(Callform.gridPubComponent.CurrentRow.Cells(0).Value))
        If g_db.QueryInterfacePara(strsql, ds, "查询图形类型表不成功！") = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        ID = ds.Tables(0).Rows(0)("id")
        draw(ID)
        GID = ID '进行拉伸选择时需要
    End Sub
    ''' <summary>
    ''' Hands off to custom-section definition. It records paper, tab, class, item id and view index
    ''' in ProperForm's shared fields, sets defindType 1 and IsZDYArea, and closes both forms.
    ''' BtnSGDefind does the same with defindType 2. The grid must have a current row.
    ''' </summary>
    Private Sub BtnDefine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDefine.Click
        ProperForm.ZDYPaperID = PaperClass.GetPaperId(Callform.ComboPaperType.Text, Callform.Combofloor.Text)
        ProperForm.ZDYClassType = Callform.TabCtrCTP.SelectedTab.Text
        ProperForm.ZDYClassName = Callform.ComboClass.Text
        ProperForm.CurPubID = Callform.gridPubComponent.CurrentRow.Cells(0).Value
        ProperForm.ZDYGjViewIndex = Callform.ComboBoxGjView.SelectedIndex
        Me.Close()
        DeFinedAreaClass.defindType = 1
        ProperForm.IsZDYArea = True
        Callform.Close()
    End Sub
    Private Sub BtnSGDefind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSGDefind.Click
        ProperForm.ZDYPaperID = PaperClass.GetPaperId(Callform.ComboPaperType.Text, Callform.Combofloor.Text)
        ProperForm.ZDYClassType = Callform.TabCtrCTP.SelectedTab.Text
        ProperForm.ZDYClassName = Callform.ComboClass.Text
        ProperForm.CurPubID = Callform.gridPubComponent.CurrentRow.Cells(0).Value
        ProperForm.ZDYGjViewIndex = Callform.ComboBoxGjView.SelectedIndex
        Me.Close()
        ProperForm.IsZDYArea = True
        DeFinedAreaClass.defindType = 2
        Callform.Close()
    End Sub
    ''' <summary>
    ''' Draws the selected graphic on the form's first paint. Isfirst is cleared only after a draw,
    ''' so paints that occur while nothing is selected try again later.
    ''' </summary>
    Private Sub MapForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If Isfirst = True Then
            If TreeView1.SelectedNode Is Nothing OrElse Callform.gridPubComponent.CurrentRow Is Nothing Then Exit Sub
            Dim ID As Integer

            Dim strName As String = TreeView1.SelectedNode.Text
            Dim ds As DataSet = Nothing
            Dim strsql As String = "select a.id from pub_cpt_graphy a,pub_cpt_item b  where a.name=? and b.id=? and b.pid=a.pid "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(strName)
            g_db.SqlParameters.Add(CInt(Callform.gridPubComponent.CurrentRow.Cells(0).Value))
            If g_db.QueryInterfacePara(strsql, ds, "查询图形类型表不成功！") = False Then Exit Sub
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            ID = ds.Tables(0).Rows(0)("id")
            draw(ID)
            Isfirst = False
        End If
    End Sub
    ''' <summary>
    ''' With an empty caller grid, removes the panel's child controls (including any text boxes
    ''' Drawgraphy added) and paints black; otherwise copies bmp.
    ''' </summary>
    Private Sub pnlshow_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlshow.Paint
        If Callform.gridPubComponent.Rows.Count = 0 Then
            Me.pnlshow.Controls.Clear()
            e.Graphics.Clear(System.Drawing.Color.Black)
            Exit Sub
        End If
        If Not bmp Is Nothing Then
            e.Graphics.DrawImage(bmp, 0, 0)
        End If

    End Sub
    ''' <summary>
    ''' Id of the graphic last selected in the tree, used for redraws on resize. It is 0 until a
    ''' selection is made, so an earlier resize draws with id 0.
    ''' </summary>
    Dim GID As Integer = 0
    ''' <summary>
    ''' bmp is sized to the panel when it is created, so each size change rebuilds it at the new
    ''' size.
    ''' </summary>
    Private Sub pnlshow_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlshow.SizeChanged
        Call draw(GID)
    End Sub

    ''' <summary>
    ''' Deletes the selected graphic only when it is a custom section and no pub_cpt_item uses it as
    ''' graphytype. Its graphic row, default parameters and custom parameters are all removed.
    ''' </summary>
    Private Sub ItemDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemDelete.Click
        If TreeView1.SelectedNode Is Nothing Then Exit Sub

        Dim node As TreeNode = TreeView1.SelectedNode
        Dim ID As Integer
        Dim strName As String = TreeView1.SelectedNode.Text
        Dim ds As DataSet = Nothing
        Dim strsql As String = "select a.id from pub_cpt_graphy a,pub_cpt_item b  where a.name=? and b.id=? and b.pid=a.pid "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(strName)
        g_db.SqlParameters.Add(CInt(Callform.gridPubComponent.CurrentRow.Cells(0).Value))
        If g_db.QueryInterfacePara(strsql, ds, "查询图形类型表不成功！") = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        ID = ds.Tables(0).Rows(0)(0)
        If ZDYAreaClass.IsZDYArea(ID) Then
            strsql = "select * from pub_cpt_item where graphytype=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(ID)
            If g_db.QueryInterfacePara(strsql, ds, "查询图形类型表不成功！") = False Then Exit Sub
            If ds.Tables(0).Rows.Count = 0 Then '公共构件中没有引用，可以删除；否则，不能删除
                Call Delete_pub_cpt_graphy(ID)
                Call Delete_pub_cpt_graphy_param(ID)
                Call Delete_pub_cpt_ZDYgraphy_param(ID)
                node.Remove()
                ' Selecting the first node raises AfterSelect, which redraws the preview.
                TreeView1.SelectedNode = TreeView1.Nodes(0)
            Else
                MsgBox("本图形已被公共构件调用，不能删除", MsgBoxStyle.Information, "图形删除")
            End If
        Else
            MsgBox("不是自定义截面不能删除", MsgBoxStyle.Information, "图形删除")
        End If
    End Sub

    ''' <summary>
    ''' Each delete helper removes the rows keyed on one graphic id, using the shared parameter
    ''' list.
    ''' </summary>
    Private Sub Delete_pub_cpt_graphy(ByVal graphyid As Integer)
        Dim str As String = "delete from pub_cpt_graphy where id =? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)
        g_db.ExecSQLPara(str, , "删除图形出错")
    End Sub
    Private Sub Delete_pub_cpt_ZDYgraphy_param(ByVal graphyid As Integer)
        Dim str As String = "delete from pub_cpt_ZDYgraphy_param where pid =? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)
        g_db.ExecSQLPara(str, , "删除图形出错")
    End Sub
    Private Sub Delete_pub_cpt_graphy_param(ByVal graphyid As Integer)
        Dim str As String = "delete from pub_cpt_graphy_param where pid =? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)
        g_db.ExecSQLPara(str, , "删除图形出错")
    End Sub

End Class
