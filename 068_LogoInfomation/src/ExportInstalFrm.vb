' Edits drawing-output settings for a Revit document, storing them in two places. Title block
' size, CAD version and the checked support items are properties on a settings element. Tag names,
' numbering format, order and rebar tag style live in the Prj_TagInformation table through the
' shared g_db. Load loads the title block families, seeds the table if it is empty, finds or
' creates the settings element and fills the controls. BtnOk writes everything back: element
' properties in one transaction, the rebar proportion table from the embedded StellProportionFrm,
' and then the tag rows. Every g_db call clears the shared SqlParameters list before it runs.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BaseControlLib
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports RevitLib
Imports SqlDbOperating
Public Class ExportInstalFrm
    ''' <summary>
    ''' Must be set by the caller before the form is shown, because Load opens transactions and
    ''' collectors on it.
    ''' </summary>
    Public doc As Document = Nothing
    ''' <summary>
    ''' Set during Load to the element that carries the settings properties; BtnOk writes its
    ''' properties back to it.
    ''' </summary>
    Public typeEle As Element = Nothing
    ''' <summary>
    ''' Embedded in TabPage3 during Load; BtnOk reads its DataTableDic to rebuild the rebar
    ''' proportion table.
    ''' </summary>
    Public sp As New StellProportionFrm

    Private Sub ExportInstalFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        sp.Dock = DockStyle.Fill
        TabPage3.Controls.Clear()
        TabPage3.Controls.Add(sp)
        sp.Show()
        '导入相应的族
        Dim tr As New Transaction(doc, "EvenThing")
        ' All four title block families load in one transaction. If any load fails, all four are
        ' rolled back, the error is shown and the form still opens.
        Try
            tr.Start()
            RevitLib.CreateDetailElement.GetFamily(doc, "A0 公制")
            RevitLib.CreateDetailElement.GetFamily(doc, "A1 公制")
            RevitLib.CreateDetailElement.GetFamily(doc, "A2 公制")
            RevitLib.CreateDetailElement.GetFamily(doc, "A3 公制")
            tr.Commit()
        Catch ex As Exception
            tr.RollBack()
            MsgBox(ex.Message)
        End Try

        '设置datagrid
        BaseControlLib.ControlHelper.AppearanceSetting.SetGridViewAppearance(GridView1)
        BaseControlLib.ControlHelper.AppearanceSetting.SetGridViewAppearance(GridView2)

        '将k-value的表中的数据添加到list列表里面
        Dim tagtypelist As New List(Of TagStteingClass)
        Dim strsql As String = Nothing
        strsql = "Select *from Prj_TagInformation"
        Dim ds As DataSet = Nothing
        ' g_db keeps one parameter list across calls, so it is cleared here so no earlier
        ' parameters attach to this unparameterized query.
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strsql, ds)
        ' An empty table is seeded with eleven default rows and then queried again, so the loop
        ' below always reads a populated table.
        If ds.Tables(0).Rows.Count = 0 Then
            strsql = "insert into Prj_TagInformation values('柱','结构柱标注图')"
            g_db.ExecSQLPara(strsql, True)
            strsql = "insert into Prj_TagInformation values('墙','结构墙标注图')"
            g_db.ExecSQLPara(strsql, True)
            strsql = "insert into Prj_TagInformation values('梁','结构梁标注图')"
            g_db.ExecSQLPara(strsql, True)
            strsql = "insert into Prj_TagInformation values('板','结构板标注图')"
            g_db.ExecSQLPara(strsql, True)
            strsql = "insert into Prj_TagInformation values('标记格式','0')"
            g_db.ExecSQLPara(strsql, True)
            strsql = "insert into Prj_TagInformation values('数字型','1')"
            g_db.ExecSQLPara(strsql, True)
            strsql = "insert into Prj_TagInformation values('文本型','构件类型+数字')"
            g_db.ExecSQLPara(strsql, True)
            strsql = "insert into Prj_TagInformation values('标记顺序','0')"
            g_db.ExecSQLPara(strsql, True)
            strsql = "insert into Prj_TagInformation values('标注图中构件名称设置','0')"
            g_db.ExecSQLPara(strsql, True)
            strsql = "insert into Prj_TagInformation values('其它','结构标注图')"
            g_db.ExecSQLPara(strsql, True)
            strsql = "insert into Prj_TagInformation values('钢筋标注样式','1')"
            g_db.ExecSQLPara(strsql, True)
            strsql = "Select *from Prj_TagInformation"
            ds = Nothing
            g_db.SqlParameters.Clear()
            g_db.QueryInterfacePara(strsql, ds)
        End If
        ' Each row is routed by its PrjName. The five drawing-name rows go to the grid list in the
        ' order the table returns them, and BtnOk later relies on that order. The other rows set
        ' single controls.
        For Each dr As DataRow In ds.Tables(0).Rows
            If dr("PrjName").ToString = "柱" Then
                tagtypelist.Add(New TagStteingClass("柱", dr("prjvalue").ToString))
            ElseIf dr("PrjName").ToString = "墙" Then
                tagtypelist.Add(New TagStteingClass("墙", dr("prjvalue").ToString))
            ElseIf dr("PrjName").ToString = "梁" Then
                tagtypelist.Add(New TagStteingClass("梁", dr("prjvalue").ToString))
            ElseIf dr("PrjName").ToString = "板" Then
                tagtypelist.Add(New TagStteingClass("板", dr("prjvalue").ToString))
            ElseIf dr("PrjName").ToString = "其它" Then
                tagtypelist.Add(New TagStteingClass("其它", dr("prjvalue").ToString))
            ElseIf dr("PrjName").ToString = "数字型" Then
                ComboBox2.Text = dr("prjvalue").ToString
            ElseIf dr("PrjName").ToString = "文本型" Then
                TextBox2.Text = dr("prjvalue").ToString
            ElseIf dr("PrjName").ToString = "标记格式" Then
                If dr("prjvalue").ToString = "0" Then
                    RadioButton1.Select()
                Else
                    RadioButton2.Select()
                End If
            ElseIf dr("PrjName").ToString = "标记顺序" Then
                If dr("prjvalue").ToString = "0" Then
                    RadioButton3.Select()
                Else
                    RadioButton4.Select()
                End If
            ElseIf dr("PrjName").ToString = "标注图中构件名称设置" Then
                If dr("prjvalue").ToString = "0" Then
                    RadioButton5.Select()
                Else
                    RadioButton6.Select()
                End If
            ElseIf dr("PrjName").ToString = "钢筋标注样式" Then
                ' The stored text is compared with integer cases. Values 0, 1 and anything
                ' unmatched all select RadioButton7, and 2 to 6 select RadioButton8 to
                ' RadioButton12.
                Select Case dr("prjvalue").ToString
                    Case 0
                        RadioButton7.Select()
                    Case 1
                        RadioButton7.Select()
                    Case 2
                        RadioButton8.Select()
                    Case 3
                        RadioButton9.Select()
                    Case 4
                        RadioButton10.Select()
                    Case 5
                        RadioButton11.Select()
                    Case 6
                        RadioButton12.Select()
                    Case Else
                        RadioButton7.Select()
                End Select
            End If

        Next
        GridControl2.DataSource = tagtypelist

        TreeList1.ExpandAll()
        ' Reuses the first element found for "出图设置". When there is none, a TextNoteType is
        ' duplicated to hold the settings entity.
        Dim eleList As List(Of Element) = GetRevitElementClass.GetElementType(doc, "出图设置")
        If eleList.Count > 0 Then
            typeEle = eleList(0)
        Else
            tr = New Transaction(doc, "EvenThing")
            Try
                tr.Start()
                ' Any earlier copy named 晨曦出图设置 is deleted first so Duplicate can reuse the name.
                Dim textlist As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(TextNoteType)).ToElements
                For Each te As Element In textlist
                    If te.Name = "晨曦出图设置" Then doc.Delete(te.Id)
                Next
                ' After the delete, that copy is no longer a valid object, so the IsValidObject
                ' filter picks a surviving type to duplicate.
                typeEle = CType(textlist.First(Function(t) t.IsValidObject), TextNoteType).Duplicate("晨曦出图设置")
                RevitDBOClass.AddProperty(typeEle, RevitDBOClass.GetEntity("出图设置", doc))
                tr.Commit()
            Catch ex As Exception
                tr.RollBack()
                MsgBox(ex.Message)
                ' Without a settings element the property reads below cannot run, so the form
                ' closes instead of continuing.
                Me.Close()
                Exit Sub
            End Try

        End If

        Dim strs As String = RevitDBOClass.GetPropertyValue(typeEle, "可设置的支座", doc)
        Dim cadb As String = RevitDBOClass.GetPropertyValue(typeEle, "CAD版本", doc)
        If cadb = "" Then
            cadb = "AutoCAD 2010 DWG"
        End If
        CmbCad.Text = cadb
        ' The leading comma lets the first item match too, and only whole items equal to or
        ' starting with 墙 are renamed. Example: "柱,墙" becomes ",柱,墙", then ",柱,结构墙", then "柱,结构墙"
        ' after Substring(1).
        strs = ("," & strs).Replace(",墙", ",结构墙").Substring(1)
        Dim fms As String = RevitDBOClass.GetPropertyValue(typeEle, "图纸框大小", doc)

        '将读取到的数据进行设置
        For Each ss As String In strs.Split(",").ToList
            ' An item is checked only when its text equals the first-column value of a first-level
            ' child of the root node. Unknown items and the empty item from an empty string match
            ' nothing.
            For j As Integer = 0 To TreeList1.Nodes(0).Nodes.Count - 1
                If TreeList1.Nodes(0).Nodes(j).GetValue(0).ToString = ss Then
                    TreeList1.Nodes(0).Nodes(j).CheckState = CheckState.Checked
                End If
            Next
        Next

        '获取族类型并添加到列表中
        ComboBox1.Items.Clear()
        eleList = (New FilteredElementCollector(doc)).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_TitleBlocks).ToElements
        For Each ee As Element In eleList
            ComboBox1.Items.Add(ee.Name)
            If ee.Name = fms Then
                ComboBox1.Text = ee.Name
            End If
        Next
        ' When the stored frame name is not among the loaded title block types, the first type is
        ' chosen.
        If ComboBox1.Text = "" Then ComboBox1.SelectedIndex = 0
        '设置分类界面
        Dim dclist As New List(Of DataClass)
        dclist.Add(New DataClass("梁", strs, typeEle.Id))
        GridControl1.DataSource = dclist
        ' Called directly so Label4 shows the initially selected tab's notes before any tab change
        ' happens.
        TabControl1_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Propagates the new check state down to child nodes and up to parent nodes. It then stores
    ''' the checked first-level children, joined by commas, in the focused row's ValueStr. Example:
    ''' with children A and C checked, ValueStr becomes "A,C".
    ''' </summary>
    Private Sub TreeList1_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList1.AfterCheckNode
        BaseControlLib.ControlHelper.TreeTool.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        BaseControlLib.ControlHelper.TreeTool.SetCheckedParentNodes(e.Node, e.Node.CheckState)
        '设置具体的值
        Dim sc As DataClass = CType(GridView1.GetRow(GridView1.FocusedRowHandle), DataClass)
        ' With no focused row, only the tree propagation applies.
        If sc Is Nothing Then Exit Sub
        Dim st As String = ""
        For i As Integer = 0 To TreeList1.Nodes(0).Nodes.Count - 1
            If TreeList1.Nodes(0).Nodes(i).Checked Then
                st = st & TreeList1.Nodes(0).Nodes(i).GetValue(0).ToString & ","
            End If
        Next
        st = st.TrimEnd(",")
        sc.ValueStr = st
        GridControl1.RefreshDataSource()
    End Sub

    ''' <summary>
    ''' Saves all settings and closes the form.
    ''' </summary>
    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        Dim st As String = ""
        ' Unlike AfterCheckNode, this string keeps a trailing comma before it is stored in 可设置的支座.
        For i As Integer = 0 To TreeList1.Nodes(0).Nodes.Count - 1
            If TreeList1.Nodes(0).Nodes(i).Checked Then
                st = st & TreeList1.Nodes(0).Nodes(i).GetValue(0).ToString & ","
            End If
        Next
        Dim tr As New Transaction(doc, "Eventhing")
        Try
            tr.Start()
            RevitDBOClass.SetPropertyValue(typeEle, "图纸框大小", ComboBox1.Text.ToString(), doc)
            RevitDBOClass.SetPropertyValue(typeEle, "CAD版本", CmbCad.Text.ToString(), doc)
            RevitDBOClass.SetPropertyValue(typeEle, "可设置的支座", st, doc)
            tr.Commit()
        Catch ex As Exception
            ' A failure rolls back all three property writes, and the database saving below still
            ' runs.
            tr.RollBack()
        End Try
        ' The table is emptied and then refilled from every DataTable in sp, so the saved rows
        ' replace the old ones completely.
        Dim strsql As String = "delete from ins_cpt_item_rebar_proportion"
        g_db.ExecSQLPara(strsql, True)
        For Each kv As KeyValuePair(Of String, DataTable) In sp.DataTableDic
            For Each dr As DataRow In kv.Value.Rows
                ' The classify text is converted implicitly to the Integer parameter.
                insertStellProportionSql(dr("zj").ToString(), dr("bz").ToString(), dr("classify").ToString())
            Next
        Next
        Dim tagtypelist As New List(Of TagStteingClass)
        tagtypelist = GridControl2.DataSource
        g_db.SqlParameters.Clear()
        ' Indexes 0 to 4 are taken to be 柱, 墙, 梁, 板 and 其它, the order Load built the list in. A
        ' Nothing TagName is saved as an empty string.
        g_db.SqlParameters.Add(If(tagtypelist(0).TagName, ""))
        strsql = "update Prj_TagInformation set prjvalue=? where prjname=N'柱'"
        g_db.ExecSQLPara(strsql, True)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(If(tagtypelist(1).TagName, ""))
        strsql = "update Prj_TagInformation set prjvalue=? where prjname=N'墙'"
        g_db.ExecSQLPara(strsql, True)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(If(tagtypelist(2).TagName, ""))
        strsql = "update Prj_TagInformation set prjvalue=? where prjname=N'梁'"
        g_db.ExecSQLPara(strsql, True)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(If(tagtypelist(3).TagName, ""))
        strsql = "update Prj_TagInformation set prjvalue=? where prjname=N'板'"
        g_db.ExecSQLPara(strsql, True)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(If(tagtypelist(4).TagName, ""))
        strsql = "update Prj_TagInformation set prjvalue=? where prjname=N'其它'"
        g_db.ExecSQLPara(strsql, True)
        ' The three radio pairs each store 0 for the first button and 1 for the second, matching
        ' how Load reads them back.
        Dim value As Integer = 0
        If RadioButton1.Checked Then
            value = 0
        Else
            value = 1
        End If
        strsql = "update Prj_TagInformation set prjvalue=N'" & value.ToString & "'where prjname=N'标记格式'"
        g_db.ExecSQLPara(strsql, True)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ComboBox2.Text)
        strsql = "update Prj_TagInformation set prjvalue=? where prjname=N'数字型'"
        g_db.ExecSQLPara(strsql, True)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(TextBox2.Text)
        strsql = "update Prj_TagInformation set prjvalue=? where prjname=N'文本型'"
        g_db.ExecSQLPara(strsql, True)
        If RadioButton3.Checked Then
            value = 0
        Else
            value = 1
        End If
        strsql = "update Prj_TagInformation set prjvalue=N'" & value.ToString & "'where prjname=N'标记顺序'"
        g_db.ExecSQLPara(strsql, True)
        If RadioButton5.Checked Then
            value = 0
        Else
            value = 1
        End If
        strsql = "update Prj_TagInformation set prjvalue=N'" & value.ToString & "'where prjname=N'标注图中构件名称设置'"
        g_db.ExecSQLPara(strsql, True)
        ' Stores 1 to 6 for RadioButton7 to RadioButton12, and Load maps each value back to the
        ' same button.
        If RadioButton7.Checked Then
            value = 1
        ElseIf RadioButton8.Checked Then
            value = 2
        ElseIf RadioButton9.Checked Then
            value = 3
        ElseIf RadioButton10.Checked Then
            value = 4
        ElseIf RadioButton11.Checked Then
            value = 5
        ElseIf RadioButton12.Checked Then
            value = 6
        End If
        strsql = "update Prj_TagInformation set prjvalue=N'" & value.ToString & "'where prjname=N'钢筋标注样式'"
        g_db.ExecSQLPara(strsql, True)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The insert has no column list, so the four parameters must follow the table's column order:
    ''' id, name, value, classify.
    ''' </summary>
    Private Sub insertStellProportionSql(ByVal name As String, ByVal value As String, ByVal classify As Integer)
        ' A new id is fetched for each row, which gives every reinserted row its own id.
        Dim id As Integer = DBOperationClass.GetTableNextID("ins_cpt_item_rebar_proportion")
        Dim sql As String = "insert into ins_cpt_item_rebar_proportion values(?,?,?,?)"
        Try
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(id)
            g_db.SqlParameters.Add(name)
            g_db.SqlParameters.Add(value)
            g_db.SqlParameters.Add(classify)
            g_db.ExecSQLPara(sql, True, "错误")
        Catch ex As Exception
            ' A failed row is reported, and the caller's loop goes on with the next row.
            MsgBox(ex.ToString())
        End Try
    End Sub
    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the selected tab's Tag text in Label4, split on "/" with a blank line after each part.
    ''' Example: Tag "a//b" shows "a", a blank line, "b", a blank line, with the empty middle part
    ''' skipped. A missing or empty Tag leaves the label cleared.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles 集合.SelectedIndexChanged
        Label4.Text = ""
        If 集合.SelectedTab.Tag Is Nothing OrElse 集合.SelectedTab.Tag.ToString = "" Then Exit Sub
        Dim st As String = 集合.SelectedTab.Tag.ToString
        Dim lst As List(Of String) = st.Split("/").ToList
        For Each sts As String In lst
            If sts = "" Then
                Continue For
            End If
            Label4.Text = Label4.Text & sts & vbLf & vbLf
        Next
    End Sub

    Private Sub GridView2_CustomDrawRowIndicator(sender As Object, e As RowIndicatorCustomDrawEventArgs) Handles GridView2.CustomDrawRowIndicator
        ' Row handles start at 0, so adding 1 numbers rows from 1. Negative handles are special
        ' rows and keep their default text.
        If e.Info.IsRowIndicator AndAlso e.RowHandle >= 0 Then
            e.Info.DisplayText = (e.RowHandle + 1).ToString
        End If
    End Sub

    Private Sub TabPage4_Click(sender As Object, e As EventArgs) Handles TabPage4.Click

    End Sub

    Private Sub SplitContainer4_Panel2_Paint(sender As Object, e As PaintEventArgs) Handles SplitContainer4.Panel2.Paint

    End Sub

    Private Sub SplitContainer1_Panel2_Paint(sender As Object, e As PaintEventArgs) Handles SplitContainer1.Panel2.Paint

    End Sub


    Private Sub SplitContainer3_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer3.SplitterMoved

    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged

    End Sub

    Private Sub SplitContainer4_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer4.SplitterMoved

    End Sub
End Class
