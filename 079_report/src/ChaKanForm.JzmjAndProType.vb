' Handles the report viewer's building-area box, indicator-type choice, Access export, floor and
' grid toggles, row marking and jump-to-drawing from the measures tree. The area is read from and
' written back to prj_project through g_db. Indicator types come from pub_zb_type, and the chosen
' one is stored as the pid in pub_zb_pro_type through db. BtnYesLook_Click ties these together: it
' saves the selected type, then hands the area and TreeListZb to ZbView to fill the tree. The
' three refresh handlers share one reset of the load and first-time flags before RepaintData.
Imports SqlDB
Imports CadLib
Imports System.Windows.Forms
Imports System.Drawing
Partial Public Class ChaKanForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CheckZero and CheckFs are passed unchanged as the two flags of both export calls in
    ''' Btn_out_Results_Click.
    ''' </summary>
    Friend WithEvents CheckZero As System.Windows.Forms.CheckBox
    Friend WithEvents CheckFs As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxType As System.Windows.Forms.ComboBox
    Friend WithEvents TreeListZb As System.Windows.Forms.TreeListView
    Friend WithEvents TextBoxJZMJ As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Toggling CheckFloor triggers a full refresh, and the rule dialog refreshes only while it is
    ''' ticked.
    ''' </summary>
    Friend WithEvents CheckFloor As System.Windows.Forms.CheckBox


    ''' <summary>
    ''' Fills the type list from pub_zb_type in orderid order, then preselects the type saved in
    ''' pub_zb_pro_type, or the first item when nothing is saved.
    ''' </summary>
    Private Sub Load_ComboBoxType()
        Me.ComboBoxType.Items.Clear()

        Dim m_Reader As System.Data.DataSet = Nothing


        Dim sqlStr As String = "select * from pub_zb_type order by orderid "
        Dim SqlRow As System.Data.DataRow
        db.SqlParameters.Clear()
        ' A failed query leaves the list empty, because it was cleared above.
        If db.QueryInterfacePara(sqlStr, m_Reader, "查询指标类型出错") = False Then Return


        If Not m_Reader Is Nothing Then

            If m_Reader.Tables(0).Rows.Count = 0 Then Return
            For Each SqlRow In m_Reader.Tables(0).Rows
                Me.ComboBoxType.Items.Add(SqlRow("type"))
            Next
            ' The join turns the saved pid back into its type name, and only the first row is
            ' used.
            sqlStr = "select a.type from pub_zb_type a ,pub_zb_pro_type b where b.pid=a.id "
            db.SqlParameters.Clear()
            If db.QueryInterfacePara(sqlStr, m_Reader, "查询当前工程指标出错") = False Then Return

            If m_Reader.Tables(0).Rows.Count = 0 Then

                If Me.ComboBoxType.Items.Count <> 0 Then
                    Me.ComboBoxType.SelectedIndex = 0
                End If
            Else
                ' Setting Text selects the list entry with that name when one is present.
                Me.ComboBoxType.Text = m_Reader.Tables(0).Rows(0).Item(0)
            End If


            m_Reader.Dispose()
            m_Reader = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Starts from 1 so the box shows 1 when prj_project has no usable area. GetJzmj replaces it
    ''' only with a non-null numeric value. Assigning Text raises TextChanged when the text changes,
    ''' and that handler writes the value back to prj_project.
    ''' </summary>
    Private Sub Load_TextBoxJZMJ()
        jzmj = 1
        GetJzmj(jzmj)
        Me.TextBoxJZMJ.Text = jzmj
    End Sub

    ''' <summary>
    ''' Runs on every edit, so each numeric intermediate value is saved at once: typing 12 writes 1
    ''' and then 12. A non-numeric entry, including an empty box, is replaced by the value held in
    ''' jzmj, which raises this handler again with a number.
    ''' </summary>
    Private Sub TextBoxJZMJ_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxJZMJ.TextChanged
        If IsNumeric(Me.TextBoxJZMJ.Text) = False Then
            Me.TextBoxJZMJ.Text = jzmj
            Return
        End If
        Update_jzmj(CDbl(Me.TextBoxJZMJ.Text))
    End Sub
    Private Sub BtnYesLook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnYesLook.Click
        If Me.ComboBoxType.SelectedItem Is Nothing Then Return
        Dim progress As New Func.MarqueeProgressClass
        progress.StartProgress("正在取数据")
        Try
            ' This local shadows the form-level jzmj, so the value from the box is used and the
            ' shared one stays unchanged.
            Dim jzmj As Double = 0
            jzmj = CDbl(Me.TextBoxJZMJ.Text)
            ' A Return inside Try still runs Finally, so the progress indicator closes when the
            ' area is zero or negative.
            If jzmj <= 0 Then Return


            ' The choice is saved first. ZbView then needs init with both connections, the tree
            ' and the area before GetData and AddTreeListView.
            Set_pub_zb_pro_type(Me.ComboBoxType.Text)
            Dim ZbObj As New ZbView
            ZbObj.init(g_db, db, TreeListZb, jzmj)
            ZbObj.GetData()
            ZbObj.AddTreeListView()

        Finally
            progress.EndProgress()
        End Try
    End Sub

    ''' <summary>
    ''' Reads area from the first prj_project row. The ByRef argument keeps its incoming value when
    ''' the query fails, returns no rows, or holds null or non-numeric data.
    ''' </summary>
    Private Sub GetJzmj(ByRef jzmj As Double)
        Dim m_Reader As System.Data.DataSet = Nothing
        Dim sqlStr As String = "select area from prj_project"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sqlStr, m_Reader, "查询工程信息出错") = False Then Return


        If Not m_Reader Is Nothing Then
            If m_Reader.Tables(0).Rows.Count = 0 Then Return
            If IsDBNull(m_Reader.Tables(0).Rows(0).Item(0)) = True Then Return
            If IsNumeric(m_Reader.Tables(0).Rows(0).Item(0)) = False Then Return
            jzmj = m_Reader.Tables(0).Rows(0).Item(0)
            m_Reader.Dispose()
            m_Reader = Nothing

        End If
    End Sub
    ''' <summary>
    ''' Writes the area to every prj_project row, while GetJzmj reads only the first. The ?
    ''' placeholder is filled from SqlParameters.
    ''' </summary>
    Private Sub Update_jzmj(ByVal jzmj As Double)
        Dim m_Reader As System.Data.DataSet = Nothing

        Dim sqlStr As String = "update prj_project set  area =? "

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(jzmj)
        g_db.ExecSQLPara(sqlStr, True, "更新建筑面积出错")

    End Sub


    ''' <summary>
    ''' Resolves the type name to its pub_zb_type id. An unknown name leaves the stored selection
    ''' unchanged.
    ''' </summary>
    Private Sub Set_pub_zb_pro_type(ByVal name As String)
        Dim id As Integer
        Dim m_Reader As System.Data.DataSet = Nothing

        Dim sqlStr As String = "select * from pub_zb_type where type =?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(name)
        If db.QueryInterfacePara(sqlStr, m_Reader, "查询指标ID出错") = False Then Return


        If Not m_Reader Is Nothing Then
            If m_Reader.Tables(0).Rows.Count = 0 Then Return
            id = m_Reader.Tables(0).Rows(0).Item("id")

            updatepub_zb_pro_type(id)
        End If
    End Sub

    ''' <summary>
    ''' An empty table gets a new row with id 1; otherwise pid is overwritten on every existing row.
    ''' For example, choosing id 4 on an empty table inserts (1, 4), and choosing id 7 later turns
    ''' that row into (1, 7).
    ''' </summary>
    Private Sub updatepub_zb_pro_type(ByVal pid As Integer)
        Dim m_Reader As System.Data.DataSet = Nothing

        Dim sqlStr As String = "select * from pub_zb_pro_type"
        db.SqlParameters.Clear()

        If db.QueryInterfacePara(sqlStr, m_Reader, "查询工程指标类型出错") = False Then Return

        If m_Reader Is Nothing OrElse m_Reader.Tables(0).Rows.Count = 0 Then
            ADD_pub_zb_pro_type(1, pid)
            Return
        End If


        sqlStr = "update pub_zb_pro_type set pid=? "
        db.SqlParameters.Clear()
        db.SqlParameters.Add(pid)
        db.ExecSQLPara(sqlStr, True, "更新工程指标类型出错")
    End Sub

    Private Sub ADD_pub_zb_pro_type(ByVal id As Integer, ByVal pid As Integer)

        ' Values bind by position, so the table's columns must run id then pid.
        Dim strSql As String = "insert into pub_zb_pro_type values(?,?)"

        db.SqlParameters.Clear()
        db.SqlParameters.Add(id)
        db.SqlParameters.Add(pid)

        db.ExecSQLPara(strSql, True, "新增工程指标不成功！")

    End Sub



    Private Sub Btn_out_Results_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_out_Results.Click


        Dim file_dlg As New SaveFileDialog
        file_dlg.Filter = "工程量汇总(*.mdb)|*.mdb"
        file_dlg.DefaultExt = "mdb"
        file_dlg.Title = "导出Access"
        If file_dlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub


        Dim filename As String = file_dlg.FileName


        ' Any existing file is deleted so Catalog.Create can build a new empty Jet database at
        ' that path.
        If System.IO.File.Exists(filename) = True Then System.IO.File.Delete(filename)




        Dim cat As New ADOX.Catalog
        cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & filename)
        cat = Nothing

        ' The file must exist before DbLogin opens it, and CreateTable must run before rows are
        ' added.
        Dim access As New AccessDBClass
        access.DbLogin(filename)


        Dim reportObj As New OutResultsClass

        ' Receives the Access connection and the eight result column sets held by the form.
        reportObj.init(access, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
        reportObj.CreateTable()

        Dim progress As New Func.MarqueeProgressClass
        Try
            progress.StartProgress("正在取数据")

            ' The success message after Finally appears only when neither call throws.
            reportObj.addQdDe(CheckFs.Checked, CheckZero.Checked)
            reportObj.AddQdDeis_cs(CheckFs.Checked, CheckZero.Checked)

        Finally
            progress.EndProgress()
        End Try

        MsgBox("导出成功!", , "Access导出提示")


    End Sub


    ''' <summary>
    ''' Refreshes only when the rule dialog returns Yes and CheckFloor is ticked; otherwise nothing
    ''' is reset or repainted.
    ''' </summary>
    Private Sub BtnSetFloor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSetFloor.Click
        Dim TempForm As New SetGuiZeForm

        TempForm.ShowDialog()
        If TempForm.DialogResult = Windows.Forms.DialogResult.Yes Then
            If Me.CheckFloor.Checked = True Then
                ' Sets all twelve load flags to False and all seven first-time flags to True, then
                ' calls RepaintData. The two checkbox handlers below repeat this same reset.
                FbQdIsLoad = False
                FbQdDeIsload = False
                fbDeJJIsload = False
                CsQdIsload = False
                CsQdDeIsload = False
                CsDeJJIsload = False

                DORLETOR_FBQDIsLoad = False
                DORLETOR_FBQdDeIsLoad = False
                DORLETOR_CSQDIsload = False
                DORLETOR_CSQdDeIsload = False
                DORLETOR_FBDeIsload = False
                DORLETOR_CSDeIsload = False

                isGjFirst = True
                isFbQdFirst = True
                isFbQdDEFirst = True
                isFbDeFirst = True

                isCSQdFirst = True
                isCSQdDEFirst = True
                isCSDeFirst = True

                RepaintData()
            End If
        End If
        TempForm = Nothing
    End Sub

    ''' <summary>
    ''' Toggling in either direction performs the full flag reset and repaint.
    ''' </summary>
    Private Sub CheckFloor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckFloor.CheckedChanged
        FbQdIsLoad = False
        FbQdDeIsload = False
        fbDeJJIsload = False
        CsQdIsload = False
        CsQdDeIsload = False
        CsDeJJIsload = False

        DORLETOR_FBQDIsLoad = False
        DORLETOR_FBQdDeIsLoad = False
        DORLETOR_CSQDIsload = False
        DORLETOR_CSQdDeIsload = False
        DORLETOR_FBDeIsload = False
        DORLETOR_CSDeIsload = False

        isGjFirst = True
        isFbQdFirst = True
        isFbQdDEFirst = True
        isFbDeFirst = True

        isCSQdFirst = True
        isCSQdDEFirst = True
        isCSDeFirst = True
        RepaintData()
    End Sub

    ''' <summary>
    ''' SetMainForm writes into these two toolbar combos, so both must be assigned before it runs.
    ''' </summary>
    Dim combofloor As ToolStripComboBox
    Dim ComboPaperType As ToolStripComboBox
    ''' <summary>
    ''' Syncs the host toolbar with a drawing. fno maps to a paper id, whose layer range and
    ''' paper-type name are shown; for example, layerfrom 2 and layerto 5 give "2~5" in combofloor.
    ''' </summary>
    Private Sub SetMainForm(ByVal fno As Integer)

        Dim paperId As Integer = Func.LayerObjectClass.GetPaperIdByFno(fno)

        Dim sqlStr As String = "select layerfrom,layerto , b.name from prj_paper a,prj_paper_type b where a.id=? and a.pid=b.id"


        Dim m_Reader As System.Data.DataSet = Nothing

        g_db.SqlParameters.Clear()

        g_db.SqlParameters.Add(paperId)

        If g_db.QueryInterfacePara(sqlStr, m_Reader, "查询图纸出错") = False Then Return


        If Not m_Reader Is Nothing Then
            If m_Reader.Tables(0).Rows.Count = 0 Then Return

            ComboPaperType.Text = m_Reader.Tables(0).Rows(0).Item(2)
            combofloor.Text = m_Reader.Tables(0).Rows(0).Item(0) & "~" & m_Reader.Tables(0).Rows(0).Item(1)

        End If
    End Sub
    Private Sub CheckGridCom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckGridCom.CheckedChanged
        FbQdIsLoad = False
        FbQdDeIsload = False
        fbDeJJIsload = False
        CsQdIsload = False
        CsQdDeIsload = False
        CsDeJJIsload = False

        DORLETOR_FBQDIsLoad = False
        DORLETOR_FBQdDeIsLoad = False
        DORLETOR_CSQDIsload = False
        DORLETOR_CSQdDeIsload = False
        DORLETOR_FBDeIsload = False
        DORLETOR_CSDeIsload = False


        isGjFirst = True
        isFbQdFirst = True
        isFbQdDEFirst = True
        isFbDeFirst = True

        isCSQdFirst = True
        isCSQdDEFirst = True
        isCSDeFirst = True
        RepaintData()
    End Sub

    Private Sub TreeFbQdFormula_SelectedIndexChanged( _
    ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeFbQdFormula.SelectedIndexChanged
    End Sub


    ''' <summary>
    ''' Colours only column 1 of each selected row red, and 取消标记 restores that colour.
    ''' </summary>
    Private Sub 标记ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 标记ToolStripMenuItem.Click
        If Me.TreeGJFormula.SelectedItems Is Nothing Then Return


        Dim i As Integer

        For i = 0 To Me.TreeGJFormula.SelectedItems.Count - 1
            Me.TreeGJFormula.SelectedItems(i).SubItems(1).BackColor = Color.Red
        Next
    End Sub

    ''' <summary>
    ''' Greys the ForeColor of whole rows and restores the BackColor of column 1 set by marking.
    ''' </summary>
    Private Sub 取消标记ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 取消标记ToolStripMenuItem.Click
        If Me.TreeGJFormula.SelectedItems Is Nothing Then Return


        Dim i As Integer

        For i = 0 To Me.TreeGJFormula.SelectedItems.Count - 1
            Me.TreeGJFormula.SelectedItems(i).ForeColor = Color.Gray
            Me.TreeGJFormula.SelectedItems(i).SubItems(1).BackColor = Me.TreeGJFormula.BackColor
        Next

    End Sub

    Private Sub TreeCsqd_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeCsqd.DoubleClick
        ' Needs a row with exactly seven columns, where column 5 holds fno and column 6 holds fid.
        ' A blank or "0" in either one stops the handler.
        If CType(sender, TreeListView).SelectedItems.Count = 0 Then Return '如果没有选中的就返回
        If CType(sender, TreeListView).SelectedItems(0).SubItems.Count <> 7 Then Return

        Dim fno As Integer = 0
        Dim fid As Integer = 0
        If Trim(CType(sender, TreeListView).SelectedItems(0).SubItems(5).Text) <> "" Then

            If Trim(CType(sender, TreeListView).SelectedItems(0).SubItems(5).Text) = "0" Then Return

            If Trim(CType(sender, TreeListView).SelectedItems(0).SubItems(6).Text) <> "" Then

                If Trim(CType(sender, TreeListView).SelectedItems(0).SubItems(6).Text) = "0" Then Return
                ' The cell text is converted implicitly to Integer.
                fno = CType(sender, TreeListView).SelectedItems(0).SubItems(5).Text

                fid = CType(sender, TreeListView).SelectedItems(0).SubItems(6).Text

                ' Updates the toolbar first, then locates the figure in the drawing.
                SetMainForm(fno)

                cadobj.LocateGraphy(fno, fid)


                Dim cx As Double
                Dim cy As Double
                Dim ZoomFactor As Double = 0
                ' Keeps the current view centre and replaces only the zoom factor, setting it to
                ' 0.08. It then minimizes this form.
                cadobj.GetCurView(cx, cy, ZoomFactor)
                cadobj.SetCurView(cx, cy, 0.08)
                WindowState = FormWindowState.Minimized


            End If
        End If

    End Sub

End Class
