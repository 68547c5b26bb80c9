' Manages two floor-range grids on the project form, grdKJZ and grdTQ, and copies a set of
' reference tables from a bundled database into g_Projectdb. Each grid row carries a start floor
' and an end floor in columns 1 and 2. The add buttons insert a top row prefilled by
' GetMinFloorNum, and clicking either floor column calls ComboVisible to lay the shared ComboFloor
' list over that cell. Both helpers build floor labels the same way: the base floor, probed with
' the value -100, then every non-zero floor from GetMinLay to GetMaxLay that IsNeedFloor accepts
' for the row. Chagedata reads tables from one of two source files chosen by Radiode and inserts
' every row into g_Projectdb, and it replaces the component tables as well when isnewf is True.
Imports System.Drawing.Drawing2D
Imports WYDLineEx2
Imports ComponentProper.CptProp
Imports ComponentLib
Imports ComponentLib.UserControls
Imports SqlDB
Imports ComponentLib.UserControls.GirdView
Imports System.Data
Imports Js3DSD
Imports ComponentLib.GraphicTable
Imports ComponentLib.UserControls.TBgrd
Imports ReportLib
Imports System.Drawing.Printing
Imports ComponentLib.UserControls.GrdTreeView
Partial Public Class FormProj
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies reference tables row by row from a source database into g_Projectdb, after first
    ''' running DelQdDeTable. Each insert lists no column names, so values are bound by position,
    ''' and the Add calls must stay in the target table's column order; adding or reordering a
    ''' column on either side shifts every later value. Tables are copied in a fixed sequence, and a
    ''' failed select stops the whole method while the tables copied before it stay in place.
    ''' </summary>
    Private Sub Chagedata(ByVal isnewf As Boolean)
        DelQdDeTable()
        Dim sqlstr As String = Nothing
        Dim ds As DataSet = Nothing
        Dim projdb As New DbClass
        ' Radiode.Checked picks the source file, which is opened through a fresh DbClass; reads go
        ' through projdb and every write goes through g_Projectdb.
        If Radiode.Checked = True Then
            projdb.DbLogin(PubProc.SysPath & "\data\default\\DEJJ.sdf", "DB_PASSWORD") '登陆用户
        Else
            projdb.DbLogin(PubProc.SysPath & "\data\default\\MainDB.sdf", "DB_PASSWORD") '登陆用户
        End If
        sqlstr = "select * from pub_fb"
        ' projdb is reused for every select, so its parameters are cleared before each query; the
        ' selects themselves have no placeholders.
        projdb.SqlParameters.Clear()
        If Not projdb.QueryInterfacePara(sqlstr, ds, "") Then Exit Sub
        Dim k, i, j, m, n, p, w, e, s, g, h As Integer
        ' pub_fb values are taken by column position 0 to 2 rather than by name, so this copy
        ' depends on the source table's column order as well as the target's.
        For k = 0 To ds.Tables(0).Rows.Count - 1
            sqlstr = "insert into  pub_fb values(?,?,?)"
            ' Parameters are cleared for every row so that only this row's values are bound to the
            ' placeholders.
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(k).Item(0))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(k).Item(1))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(k).Item(2))
            ' For the first five tables a failed insert ends the method, so none of the later
            ' tables are copied.
            If g_Projectdb.ExecSQLPara(sqlstr, True) = False Then Exit Sub
        Next
        sqlstr = "select * from pub_qdk"
        projdb.SqlParameters.Clear()
        If Not projdb.QueryInterfacePara(sqlstr, ds, "查询工程公共清单库表出错！") Then Exit Sub
        For i = 0 To ds.Tables(0).Rows.Count - 1
            sqlstr = "insert into  pub_qdk values(?,?,?,?,?,?,?,?,?,?,?,?)"
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("pid"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("qd_id"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("is_cs"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("zy_no"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("zy_na"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("fb_no"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("fb_na"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("qd_no"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("qd_na"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("dw"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("qd_sx"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("orderid"))
            If g_Projectdb.ExecSQLPara(sqlstr, True, "添加工程公共清单库出错！") = False Then Exit Sub
        Next
        sqlstr = "select * from pub_dek"
        projdb.SqlParameters.Clear()
        If Not projdb.QueryInterfacePara(sqlstr, ds, "查询工程公共定额库表出错！") Then Exit Sub
        For j = 0 To ds.Tables(0).Rows.Count - 1
            sqlstr = "insert into  pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(j).Item("fx_no"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(j).Item("chapter_no"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(j).Item("chapter"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(j).Item("sector_no"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(j).Item("sector"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(j).Item("item_no"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(j).Item("item"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(j).Item("item_id"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(j).Item("de_id"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(j).Item("de_no"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(j).Item("de_na"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(j).Item("de_dw"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(j).Item("de_sx"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(j).Item("orderid"))
            If g_Projectdb.ExecSQLPara(sqlstr, True, "添加公共定额库出错！") = False Then Exit Sub
        Next
        'ins_cpt_item_detail_add
        sqlstr = "select * from ins_cpt_item_detail_add"
        projdb.SqlParameters.Clear()
        If Not projdb.QueryInterfacePara(sqlstr, ds, "查询构件实例附加尺寸表出错！") Then Exit Sub
        For g = 0 To ds.Tables(0).Rows.Count - 1
            sqlstr = "insert into  ins_cpt_item_detail_add values(?,?,?,?)"
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(g).Item("pid"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(g).Item("id"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(g).Item("name"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(g).Item("value"))
            If g_Projectdb.ExecSQLPara(sqlstr, True, "添加构件实例附加尺寸出错！") = False Then Exit Sub
        Next
        sqlstr = "select * from sys_qd_xmtz2"
        projdb.SqlParameters.Clear()
        If Not projdb.QueryInterfacePara(sqlstr, ds, "查询工程公共项目特征表出错！") Then Exit Sub
        For h = 0 To ds.Tables(0).Rows.Count - 1
            sqlstr = "insert into  sys_qd_xmtz2 values(?,?,?,?,?,?)"
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(h).Item("fx_no"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(h).Item("tz_id"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(h).Item("tz_na"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(h).Item("tz_nr"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(h).Item("orderid"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(h).Item("islook"))
            If g_Projectdb.ExecSQLPara(sqlstr, True, "添加工程公共项目特征出错！") = False Then Exit Sub
        Next
        sqlstr = "select * from pub_cpt_gj"
        projdb.SqlParameters.Clear()
        If Not projdb.QueryInterfacePara(sqlstr, ds, "查询手工大样名称表出错！") Then Exit Sub
        For s = 0 To ds.Tables(0).Rows.Count - 1
            sqlstr = "insert into  pub_cpt_gj values(?,?,?)"
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(s).Item("id"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(s).Item("name"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(s).Item("orderid"))
            ' From here on the insert result is ignored: a row that fails is skipped and the loop
            ' moves on, and only a failed select still ends the method.
            g_Projectdb.ExecSQLPara(sqlstr, True, "添加手工大样名称出错！")
        Next
        sqlstr = "select * from pub_cpt_formula"
        projdb.SqlParameters.Clear()
        If Not projdb.QueryInterfacePara(sqlstr, ds, "查询手工计算式子表出错！") Then Exit Sub
        For w = 0 To ds.Tables(0).Rows.Count - 1
            sqlstr = "insert into  pub_cpt_formula values(?,?,?,?,?,?,?,?,?,?,?,?)"
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(w).Item("id"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(w).Item("pid"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(w).Item("qd_no"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(w).Item("qd_name"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(w).Item("qd_dw"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(w).Item("result"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(w).Item("formula"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(w).Item("property"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(w).Item("is_cs"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(w).Item("parent_id"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(w).Item("parent_qd_no"))
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(w).Item("orderid"))
            g_Projectdb.ExecSQLPara(sqlstr, True, "添加手工计算式子出错！")
        Next
        ' When isnewf is True the component tables are also copied; the first three are emptied in
        ' g_Projectdb before their rows are inserted, so afterwards they hold the source rows.
        If isnewf = True Then
            ' The delete result is not checked; if the delete fails, the inserts for this table
            ' still run.
            sqlstr = "delete pub_cpt_item"
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.ExecSQLPara(sqlstr, True, "删除构件项目表出错！")
            sqlstr = "select * from pub_cpt_item"
            projdb.SqlParameters.Clear()
            If Not projdb.QueryInterfacePara(sqlstr, ds, "查询构件表出错！") Then Exit Sub
            For e = 0 To ds.Tables(0).Rows.Count - 1
                sqlstr = "insert into  pub_cpt_item values(?,?,?,?,?,?)"
                g_Projectdb.SqlParameters.Clear()
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(e).Item("pid"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(e).Item("id"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(e).Item("name"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(e).Item("descript"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(e).Item("graphytype"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(e).Item("Orderid"))
                g_Projectdb.ExecSQLPara(sqlstr, True, "添加构件出错！")
            Next
            sqlstr = "delete pub_cpt_item_param"
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.ExecSQLPara(sqlstr, True, "删除构件公共实例图形参数项目表出错！")
            sqlstr = "select * from pub_cpt_item_param"
            projdb.SqlParameters.Clear()
            If Not projdb.QueryInterfacePara(sqlstr, ds, "查询构件公共实例图形参数表出错！") Then Exit Sub
            For m = 0 To ds.Tables(0).Rows.Count - 1
                sqlstr = "insert into  pub_cpt_item_param values(?,?,?)"
                g_Projectdb.SqlParameters.Clear()
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(m).Item("pid"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(m).Item("id"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(m).Item("value"))
                g_Projectdb.ExecSQLPara(sqlstr, True, "添加构件公共实例图形参数出错！")
            Next
            sqlstr = "delete pub_cpt_item_property"
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.ExecSQLPara(sqlstr, True, "删除构件公共实例属性项目表出错！")
            sqlstr = "select * from pub_cpt_item_property"
            projdb.SqlParameters.Clear()
            If Not projdb.QueryInterfacePara(sqlstr, ds, "查询构件公共实例属性表出错！") Then Exit Sub
            ' i is reused from the pub_qdk loop; For resets it, so its earlier value has no
            ' effect.
            For i = 0 To ds.Tables(0).Rows.Count - 1
                sqlstr = "insert into  pub_cpt_item_property values(?,?,?,?,?)"
                g_Projectdb.SqlParameters.Clear()
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("pid"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("id"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("name"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("value"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i).Item("Reid"))
                g_Projectdb.ExecSQLPara(sqlstr, True, "添加构件公共实例属性出错！")
            Next

            ' No delete precedes this copy, so these rows are added to whatever
            ' pub_cpt_item_detail already holds in g_Projectdb.
            sqlstr = "select * from pub_cpt_item_detail"
            projdb.SqlParameters.Clear()
            If Not projdb.QueryInterfacePara(sqlstr, ds, "查询构件实例清单项目表出错！") Then Exit Sub
            For n = 0 To ds.Tables(0).Rows.Count - 1
                sqlstr = "insert into  pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?)"
                g_Projectdb.SqlParameters.Clear()
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(n).Item("id"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(n).Item("pid"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(n).Item("parent_id"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(n).Item("qd_no"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(n).Item("qd_name"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(n).Item("qd_dw"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(n).Item("countitem"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(n).Item("property"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(n).Item("addstr"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(n).Item("calcrule"))
                g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(n).Item("express"))
                g_Projectdb.ExecSQLPara(sqlstr, True, "添加实例清单项目出错！")
            Next
        End If
    End Sub


    '生成下拉列表
    Private Sub ComboVisible(ByVal grdpaper As DataGridView, ByVal curIndex As Integer)

        ' Rebuilds ComboFloor's items for row curIndex and lays the combo over the grid's current
        ' cell, showing that cell's value. Position and size come from CurrentCell and CurrentRow,
        ' while the floor filter uses curIndex, so callers pass the clicked row's index. Returns
        ' early when there is no current cell, because every measurement below is read from it.
        If grdpaper.CurrentCell Is Nothing Then Exit Sub
        Dim lmax As Integer
        Dim lmin As Integer
        Dim i As Integer
        lmin = GetMinLay()
        lmax = GetMaxLay()
        ' Items are cleared first because the same ComboFloor serves both grids and the list
        ' depends on the grid and row passed in.
        Me.ComboFloor.Items.Clear()
        ' -100 stands for the base floor in IsNeedFloor and GetfloorJGBG, so it is probed before
        ' the numbered floors and, if accepted, is listed first.
        If IsNeedFloor(grdpaper, -100, curIndex) = True Then
            Me.ComboFloor.Items.Add("基础层")
        End If
        ' Example: with GetMinLay -2 and GetMaxLay 3 the candidates are -2, -1, 1, 2 and 3; floor
        ' 0 is skipped, and each candidate is added as text only if IsNeedFloor accepts it.
        For i = lmin To lmax
            If i = 0 Then Continue For
            If IsNeedFloor(grdpaper, i, curIndex) = True Then
                Me.ComboFloor.Items.Add(CStr(i))
            End If
        Next
        ' Adding the combo to the grid's Controls makes its Left and Top relative to the grid,
        ' which matches the rectangles GetCellDisplayRectangle returns; the combo is moved to
        ' whichever grid was passed last.
        grdpaper.Controls.Add(Me.ComboFloor)
        ' Kept hidden while it is moved and resized, then shown only once it covers the cell.
        Me.ComboFloor.Visible = False
        Me.ComboFloor.Left = grdpaper.GetCellDisplayRectangle(grdpaper.CurrentCell.ColumnIndex, grdpaper.CurrentRow.Index, False).Left
        Me.ComboFloor.Top = grdpaper.GetCellDisplayRectangle(grdpaper.CurrentCell.ColumnIndex, grdpaper.CurrentRow.Index, False).Top
        Me.ComboFloor.Width = grdpaper.GetCellDisplayRectangle(grdpaper.CurrentCell.ColumnIndex, grdpaper.CurrentRow.Index, False).Width
        Me.ComboFloor.Height = grdpaper.GetCellDisplayRectangle(grdpaper.CurrentCell.ColumnIndex, grdpaper.CurrentRow.Index, False).Height
        Me.ComboFloor.Text = grdpaper.CurrentCell.Value
        Me.ComboFloor.Visible = True

    End Sub

    '获得最低层的层号和比高
    Private Sub GetMinFloorNum(ByVal grdPaper As DataGridView, ByVal curIndex As Integer, ByRef FloorNum As String)

        ' Writes into FloorNum the label of the lowest floor IsNeedFloor accepts for row curIndex:
        ' the base floor if it qualifies, otherwise the first non-zero floor counting up from
        ' GetMinLay. For the grid named grdpaper2 the label also carries the floor's height from
        ' GetfloorJGBG, in parentheses and followed by m; other grids get the bare label. If no
        ' floor qualifies, FloorNum is left as the caller passed it.
        If IsNeedFloor(grdPaper, -100, curIndex) = True Then
            If grdPaper.Name = "grdpaper2" Then
                ' GetLdmHeight is read only when a label is built, and its value is passed along
                ' with the floor number to GetfloorJGBG.
                Dim ldmH As Double = GetLdmHeight()
                FloorNum = "基础层" & "(" & GetfloorJGBG(-100, ldmH) & "m)"
            Else
                FloorNum = "基础层"
            End If
            Exit Sub
        End If
        Dim lmax As Integer
        Dim lmin As Integer
        Dim i As Integer
        lmin = GetMinLay()
        lmax = GetMaxLay()
        ' Example: with floors -1 to 2, the base floor not accepted, -1 rejected and 1 accepted,
        ' the loop stops at 1 and gives "1", or 1 with its height for grdpaper2; floor 2 is never
        ' checked.
        For i = lmin To lmax
            If i = 0 Then Continue For
            If IsNeedFloor(grdPaper, i, curIndex) = True Then
                If grdPaper.Name = "grdpaper2" Then
                    Dim ldmH As Double = GetLdmHeight()
                    FloorNum = i & "(" & GetfloorJGBG(i, ldmH) & "m)"
                Else
                    ' The integer is converted to text by assignment to the String parameter.
                    FloorNum = i
                End If
                ' Exit For keeps the lowest match; without it a later accepted floor would
                ' overwrite FloorNum.
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds a floor-range row at the top of grdKJZ with both start and end set to the lowest
    ''' allowed floor, then moves the current cell to column 3.
    ''' </summary>
    Private Sub BtnAddKJZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddKJZ.Click
        If Me.grdKJZ Is Nothing Then Exit Sub

        '插入总层号
        Me.grdKJZ.Rows.Insert(0)
        ' The row is inserted at index 0 before the lookup, so curIndex 0 refers to the new row;
        ' num starts empty, so both cells stay blank when no floor qualifies.
        Dim num As String = ""
        GetMinFloorNum(grdKJZ, 0, num)
        Me.grdKJZ.Rows(0).Cells(1).Value = num
        Me.grdKJZ.Rows(0).Cells(2).Value = num
        Me.grdKJZ.CurrentCell = Me.grdKJZ.Rows(0).Cells(3)
    End Sub


    ''' <summary>
    ''' Removes the selected row; nothing happens when the grid has no current row.
    ''' </summary>
    Private Sub BtnDelKJZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelKJZ.Click
        If Me.grdKJZ.CurrentRow Is Nothing Then Exit Sub
        Me.grdKJZ.Rows.RemoveAt(Me.grdKJZ.CurrentRow.Index)
    End Sub


    ''' <summary>
    ''' Clicking either floor column opens the floor list for the clicked row, and column 3 or any
    ''' other column does nothing here. The CurrentRow check guards ComboVisible, which positions
    ''' the combo from the current row.
    ''' </summary>
    Private Sub grdKJZ_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdKJZ.CellClick
        If Me.grdKJZ.CurrentRow Is Nothing Then Exit Sub
        If e.ColumnIndex = 1 Or e.ColumnIndex = 2 Then
            ComboVisible(Me.grdKJZ, e.RowIndex)
        ElseIf e.ColumnIndex = 3 Then
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Does the same for grdTQ as BtnAddKJZ_Click does for grdKJZ: it adds a new top row with the
    ''' lowest allowed floor in both floor columns and moves the current cell to column 3.
    ''' </summary>
    Private Sub BtnAddTQ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddTQ.Click
        If Me.grdTQ Is Nothing Then Exit Sub

        Me.grdTQ.Rows.Insert(0)
        Dim num As String = ""
        GetMinFloorNum(grdTQ, 0, num)
        Me.grdTQ.Rows(0).Cells(1).Value = num
        Me.grdTQ.Rows(0).Cells(2).Value = num
        Me.grdTQ.CurrentCell = Me.grdTQ.Rows(0).Cells(3)
    End Sub


    ''' <summary>
    ''' Removes the selected grdTQ row, and does nothing when there is no current row.
    ''' </summary>
    Private Sub BtnDelTQ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelTQ.Click
        If Me.grdTQ.CurrentRow Is Nothing Then Exit Sub
        Me.grdTQ.Rows.RemoveAt(Me.grdTQ.CurrentRow.Index)
    End Sub


    ''' <summary>
    ''' Uses the same column routing as grdKJZ_CellClick, so both grids share the one ComboFloor,
    ''' which is moved into whichever grid was clicked last.
    ''' </summary>
    Private Sub grdTQ_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdTQ.CellClick
        If Me.grdTQ.CurrentRow Is Nothing Then Exit Sub
        If e.ColumnIndex = 1 Or e.ColumnIndex = 2 Then
            ComboVisible(Me.grdTQ, e.RowIndex)
        ElseIf e.ColumnIndex = 3 Then
            Exit Sub
        End If
    End Sub

End Class
