' Fills the grids and lists of the formula configuration form from the database, filtered by the
' calculation mode in CalcModeFlag. There are two independent load chains. In the first,
' Load_ComboFb fills ComboZDY, and its text change makes Loadpub_qdk fill grdQD; a change of
' grdQD's current cell then makes LoadPub_dek fill grdde and LoadSys_qd_xmtz2 fill Listpubsysxmtz.
' In the second, loadpub_cpt_gj fills GrdGjName, and load_pub_cpt_formula lists the formulas of
' the selected GrdGjName row in grdQdDe. Every query goes through the shared g_db, whose
' SqlParameters list is filled just before the call.
Imports System.Windows.Forms
Imports SqlDbOperating.DBOperationClass
Imports System.Text.RegularExpressions.Capture
Imports SqlDbOperating
Imports ComponentLib.Module_ComponentLibPublic
Imports CommonLib
Imports ComponentLib
Imports System.Collections.ObjectModel
Partial Public Class FormulaForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only calculation mode 1 changes the layout. It collapses the first panel of SplitQdDe and
    ''' removes TabDE's second page. The count check only prevents an out-of-range removal; a second
    ''' call would still drop whatever page is then second if two or more remain.
    ''' </summary>
    Private Sub SetCaleModeForm()
        If CalcModeFlag = 1 Then
            SplitQdDe.Panel1Collapsed = True
            If TabDE.TabCount >= 2 Then
                TabDE.TabPages.RemoveAt(1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds GrdGjName in orderid order from the rows of the current mode, so anything selected
    ''' before is lost.
    ''' </summary>
    Public Sub loadpub_cpt_gj()
        GrdGjName.Rows.Clear()
        Dim pub_cpt_gjsql As String, i As Integer

        Dim pub_cpt_gjdataset As DataSet = Nothing, n As Integer
        pub_cpt_gjsql = "select * from pub_cpt_gj where flag =@flag order by orderid"
        ' @flag, here and in the fee-table queries below, is the project's calculation mode, CalcModeFlag.
        g_db.SqlParameters.Add(CalcModeFlag)
        If g_db.QueryInterfacePara(pub_cpt_gjsql, pub_cpt_gjdataset, "计算模式") Then
            If pub_cpt_gjdataset.Tables(0).Rows.Count = 0 Then Exit Sub
            n = pub_cpt_gjdataset.Tables(0).Rows.Count - 1
            For i = 0 To n
                ' Columns are read by position, so the first three columns of pub_cpt_gj must stay
                ' in the grid's column order.
                GrdGjName.Rows.Add(CStr(pub_cpt_gjdataset.Tables(0).Rows(i)(0)), CStr(pub_cpt_gjdataset.Tables(0).Rows(i)(1)), CStr(pub_cpt_gjdataset.Tables(0).Rows(i)(2)))
            Next
        End If
    End Sub
    Private Sub Load_ComboFb()
        ComboZDY.Items.Clear()
        Dim mydataset As DataSet = Nothing
        ' Grouping by fb yields each distinct fb value once for the current mode.
        Dim mysql As String = "select fb from pub_MaterialCxs where flag =@flag group by fb"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CalcModeFlag)
        If g_db.QueryInterfacePara(mysql, mydataset, "计算模式") Then
            If mydataset Is Nothing Then Exit Sub
            If mydataset.Tables(0).Rows.Count = 0 Then Exit Sub
            Dim n As Integer = mydataset.Tables(0).Rows.Count - 1
            For i As Integer = 0 To n
                ComboZDY.Items.Add(CStr(mydataset.Tables(0).Rows(i)(0)))
            Next
            ' Selecting the first item changes the combo text, which raises ComboZDY.TextChanged
            ' and so loads grdQD, grdde and the list without a separate call.
            ComboZDY.SelectedIndex = 0
            mydataset.Dispose()
            mydataset = Nothing
        End If

    End Sub
    Private Sub Loadpub_qdk()
        grdQD.Rows.Clear()
        ' With an empty combo there is no section to query, so grdQD stays cleared.
        If ComboZDY.Items.Count = 0 Then Exit Sub
        Dim sql As String
        Dim myDataSet As DataSet = Nothing
        sql = "select * from pub_kj_fb where flag =@flag and fb_id=@fb_id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CalcModeFlag)
        ' The section id is taken from the combo position, not from the text. For example,
        ' choosing the third item queries fb_id 3, so the combo order must match the fb_id
        ' numbering.
        g_db.SqlParameters.Add(ComboZDY.SelectedIndex + 1)
        If g_db.QueryInterfacePara(sql, myDataSet, "计算模式") = True Then
            If myDataSet.Tables(0).Rows.Count = 0 Then Exit Sub
            ' The ID of the first matching pub_kj_fb row, not the combo position, becomes @fb_id
            ' here. @cpt_ID comes from GetIscs, so the formulas shown depend on the selected tab.
            ' myDataSet is overwritten by this second result.
            sql = "select b.formula,b.formula_id,b.js_type,b.name from pub_kj_formula_composite a inner join pub_kj_formula b on a.formula_id=b.formula_id" &
                    " where b.flag =@flag and a.fb_ID=@fb_id and a.cpt_id=@cpt_ID"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CalcModeFlag)
            g_db.SqlParameters.Add(CInt(myDataSet.Tables(0).Rows(0)("ID")))
            g_db.SqlParameters.Add(GetIscs())
            If g_db.QueryInterfacePara(sql, myDataSet, "计算模式") = True Then
                If myDataSet Is Nothing Then Exit Sub
                If myDataSet.Tables Is Nothing Then Exit Sub
                If myDataSet.Tables(0).Rows.Count = 0 Then Exit Sub
                Dim i As Integer
                Dim n As Integer = myDataSet.Tables(0).Rows.Count - 1
                For i = 0 To n
                    ' The name column is selected but not shown; column 0 holds the formula text
                    ' that LoadPub_dek and LoadSys_qd_xmtz2 later query by.
                    grdQD.Rows.Add(myDataSet.Tables(0).Rows(i)("formula"), myDataSet.Tables(0).Rows(i)("formula_id"), myDataSet.Tables(0).Rows(i)("js_type"))


                Next
                ' Setting the current cell raises grdQD.CurrentCellChanged, which loads grdde and
                ' the list for the first formula.
                grdQD.CurrentCell = grdQD.Rows(0).Cells(0)
                myDataSet.Dispose()
                myDataSet = Nothing
            End If


        End If
    End Sub

    Private Sub LoadPub_dek()
        grdde.Rows.Clear()
        ' grdde is cleared before this check, so when grdQD is empty the variable grid ends up
        ' empty rather than stale.
        If grdQD.CurrentRow Is Nothing Then Exit Sub
        Dim sql As String
        Dim i As Integer
        Dim n As Integer
        Dim myDataSet As DataSet = Nothing
        ' The formula is found by its text through pub_kj_formula, and @flag filters both the
        ' terminal and the variable table.
        sql = "select a.variable_number,b.name,a.value_formula from pub_kj_formula_terminal a inner join pub_kj_formula_variable b on a.variable_number=b.variable_number" &
                    ",pub_kj_formula c where c.formula=@formula and a.flag=@flag and b.flag=@flag and a.formula_id=c.formula_id"
        g_db.SqlParameters.Clear()
        ' Values are added in the order the parameter names first appear in the SQL, @formula then
        ' @flag, the same pattern as the other queries here.
        g_db.SqlParameters.Add(CStr(grdQD.CurrentRow.Cells(0).Value))
        g_db.SqlParameters.Add(CalcModeFlag)
        If g_db.QueryInterfacePara(sql, myDataSet, "开始信息") = True Then
            If myDataSet Is Nothing Then Exit Sub
            If myDataSet.Tables(0).Rows.Count = 0 Then Exit Sub
            n = myDataSet.Tables(0).Rows.Count - 1
            For i = 0 To n
                grdde.Rows.Add(myDataSet.Tables(0).Rows(i)("variable_number"), myDataSet.Tables(0).Rows(i)("name"), myDataSet.Tables(0).Rows(i)("value_formula"))
            Next
            myDataSet.Dispose()
            myDataSet = Nothing
        End If
    End Sub

    Private Sub LoadSys_qd_xmtz2()
        Listpubsysxmtz.Items.Clear()
        ' In mode 1 the list is always left empty.
        If CalcModeFlag = 1 Then Exit Sub
        If grdQD.CurrentRow Is Nothing Then Exit Sub
        Dim i As Integer
        Dim id As Integer
        Dim mysql As String
        Dim myds As DataSet = Nothing
        mysql = "select * from pub_cpt_qt where flag =@flag and formula=@formula"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CalcModeFlag)
        g_db.SqlParameters.Add(CStr(grdQD.CurrentRow.Cells(0).Value))
        If g_db.QueryInterfacePara(mysql, myds, "开始信息") = True Then
            If myds.Tables(0).Rows.Count = 0 Then Exit Sub
            ' id numbers only the entries actually added. Rows with a null display name, a null
            ' value or a blank value are skipped, so numbering stays gap-free.
            id = 1
            For i = 0 To myds.Tables(0).Rows.Count - 1
                If Convert.IsDBNull(myds.Tables(0).Rows(i)("displayname")) = True Then Continue For
                If Convert.IsDBNull(myds.Tables(0).Rows(i)("value")) = True Then Continue For
                If CStr(myds.Tables(0).Rows(i)("value")).Trim.Length = 0 Then Continue For
                ' Example: a row with display name "L", value "5" and isdisplay true becomes
                ' "1:L=5". If the display name is blank or isdisplay is false, only "1:5" is
                ' shown.
                If CBool(myds.Tables(0).Rows(i)("isdisplay")) Then
                    If CStr(myds.Tables(0).Rows(i)("displayname")).Trim = "" Then
                        Listpubsysxmtz.Items.Add(id & ":" & CStr(myds.Tables(0).Rows(i)("value")))
                    Else


                        Listpubsysxmtz.Items.Add(id & ":" & CStr(myds.Tables(0).Rows(i)("displayname")) & "=" & CStr(myds.Tables(0).Rows(i)("value")))
                    End If
                Else
                    Listpubsysxmtz.Items.Add(id & ":" & CStr(myds.Tables(0).Rows(i)("value")))
                End If
                id = id + 1
            Next
            If Not myds Is Nothing Then
                myds.Dispose()
                myds = Nothing
            End If

        End If
    End Sub
    ''' <summary>
    ''' GetIscs reads the selected tab, so a tab change must reload grdQD and everything that
    ''' depends on it.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabCtr.SelectedIndexChanged
        Loadpub_qdk()
        LoadPub_dek()
        LoadSys_qd_xmtz2()
    End Sub

    Private Sub ComboBox1_TextChanged(sender As Object, e As EventArgs) Handles ComboZDY.TextChanged
        Loadpub_qdk()
        LoadPub_dek()
        LoadSys_qd_xmtz2()
    End Sub

    ''' <summary>
    ''' Moving within grdQD only changes the formula, so the section list does not need reloading.
    ''' </summary>
    Private Sub grdQD_CurrentCellChanged_1(sender As Object, e As EventArgs) Handles grdQD.CurrentCellChanged
        LoadPub_dek()
        LoadSys_qd_xmtz2()
    End Sub

    ''' <summary>
    ''' Compares the tab's Name, so renaming the Page_rgj page would silently switch every query to
    ''' cpt_id 0.
    ''' </summary>
    Private Function GetIscs() As Integer
        If TabCtr.SelectedTab.Name = "Page_rgj" Then
            GetIscs = 1
        Else
            GetIscs = 0
        End If
    End Function
    ' ''浏览时候公式配置里计算公式的内容，显示到gridview中，包括零部件所有操作
    Public Sub load_pub_cpt_formula()
        ' Needs a current GrdGjName row, because its first cell supplies @gj_id for every query
        ' below.
        grdQdDe.Rows.Clear()
        If GrdGjName.RowCount <= 0 Then Exit Sub
        If GrdGjName.CurrentRow.Index < 0 Then Exit Sub
        Dim i, j, k As Integer
        Dim sql As String
        Dim mydatset As DataSet = Nothing
        Dim mydr, drMain As DataRow
        Dim myDr_cpt_formula As DataRow
        j = 0

        ' 显示详细，把所有级别罗列出来，子级用   1 》1.0
        If CalcModeFlag = 0 Then
            drMain = Nothing
            mydr = Nothing
            Dim collectionMain As New Microsoft.VisualBasic.Collection
            Dim collectioncpt_formula As New Microsoft.VisualBasic.Collection
            Dim mydatset_cpt_formulamain As DataSet = Nothing
            ' This first pass groups every formula row of the gj_id by parentid. Within a group,
            ' the rows keep the order the query returned them, which sorts only by parentid.
            sql = "select * from pub_cpt_formula where gj_id=@gj_id order by parentid"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(GrdGjName.CurrentRow.Cells(0).Value))
            If g_db.QueryInterfacePara(sql, mydatset_cpt_formulamain, "L16:L16") Then
                '把数据放到hashtable中
                For Each myDr_cpt_formula In mydatset_cpt_formulamain.Tables(0).Rows
                    ' The collection key is parentid as a string, each key mapping to a Collection
                    ' of the rows with that parent, so the lookup by ID at the children step must
                    ' also use strings.
                    If collectionMain.Contains(CStr(myDr_cpt_formula("parentid"))) Then
                        '添加到下级集合中
                        CType(collectionMain.Item(CStr(myDr_cpt_formula("parentid"))), Microsoft.VisualBasic.Collection).Add(myDr_cpt_formula)
                    Else
                        collectioncpt_formula = New Microsoft.VisualBasic.Collection
                        collectioncpt_formula.Add(myDr_cpt_formula)
                        collectionMain.Add(collectioncpt_formula, CStr(myDr_cpt_formula("parentid")))
                    End If
                Next
                sql = "select * from pub_cpt_formula where gj_id=@gj_id order by orderid"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CInt(GrdGjName.CurrentRow.Cells(0).Value))
                If g_db.QueryInterfacePara(sql, mydatset, "L16:L16") Then
                    If mydatset Is Nothing Then Exit Sub
                    If mydatset.Tables(0).Rows.Count = 0 Then Exit Sub
                    For Each mydr In mydatset.Tables(0).Rows
                        ' Rows whose parent is a QD row are listed under that parent instead.
                        If mydatset.Tables(0).Select("ID = " & CStr(mydr("parentid")) & " AND Remarks = 'QD'").Length > 0 Then Continue For
                        j = j + 1
                        Dim Js_typeText As String = ""
                        If Not IsDBNull(mydr("js_type")) Then
                            Js_typeText = IIf(mydr("js_type") = 1, "计算公式", "输入公式")
                        End If
                        grdQdDe.Rows.Add(mydr("ID"), mydr("gj_id"), CStr(j), mydr("formula"), mydr("name"), mydr("Remarks"), Js_typeText, mydr("js_type"), mydr("flag"), mydr("canshu_value"), mydr("orderid"))

                        ' Only QD rows get their children listed beneath them; other top-level
                        ' rows get cs_bak_color and move on at once.
                        If CStr(mydr("Remarks")) = "QD" Then
                            grdQdDe.Rows(grdQdDe.Rows.Count - 1).DefaultCellStyle.BackColor = qd_bak_color
                        Else
                            grdQdDe.Rows(grdQdDe.Rows.Count - 1).DefaultCellStyle.BackColor = cs_bak_color
                            Continue For
                        End If
                        k = 0
                        ' Children are numbered under their parent's number. For example, if the
                        ' QD row with ID 7 is the second top-level row, its two children with
                        ' parentid 7 become "2.1" and "2.2" with De_bak_color.
                        If collectionMain.Contains(CStr(mydr("ID"))) Then
                            collectioncpt_formula = collectionMain(CStr(mydr("ID")))
                            For index As Integer = 1 To collectioncpt_formula.Count
                                drMain = collectioncpt_formula(index)
                                Js_typeText = ""
                                If Not IsDBNull(drMain("js_type")) Then
                                    Js_typeText = IIf(drMain("js_type") = 1, "计算公式", "输入公式")
                                End If
                                k = k + 1
                                grdQdDe.Rows.Add(drMain("ID"), drMain("gj_id"), j & "." & k, drMain("formula"), drMain("name"), drMain("Remarks"), Js_typeText, drMain("js_type"), drMain("flag"), drMain("canshu_value"), drMain("orderid"))

                                grdQdDe.Rows(grdQdDe.Rows.Count - 1).DefaultCellStyle.BackColor = De_bak_color
                            Next
                        End If
                    Next
                    mydatset.Dispose()
                    mydatset = Nothing
                    mydatset_cpt_formulamain.Dispose()
                    mydatset_cpt_formulamain = Nothing
                End If
            End If
        Else
            '工料机级别公式公式
            sql = "select *from pub_cpt_gj_formula where gj_id=@gj_id order by ID"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(GrdGjName.CurrentRow.Cells(0).Value))
            If g_db.QueryInterfacePara(sql, mydatset, "L16:L16") Then
                If mydatset Is Nothing Then Exit Sub
                If mydatset.Tables(0).Rows.Count = 0 Then Exit Sub
                For Each mydr In mydatset.Tables(0).Rows

                    j = j + 1
                    Dim Js_typeText As String = ""
                    If Not IsDBNull(mydr("js_type")) Then
                        Js_typeText = IIf(mydr("js_type") = 1, "计算公式", "输入公式")
                    End If
                    grdQdDe.Rows.Add(mydr("ID"), mydr("gj_id"), CStr(j), mydr("formula"), mydr("name"), mydr("Remarks"), Js_typeText, mydr("js_type"), mydr("flag"), mydr("canshu_value"), mydr("orderid"))

                    ' The grid was cleared and gets exactly one row per data row, so grid row
                    ' count minus one is the index of the data row just added. Its ninth column,
                    ' when it equals 1, gives the AliceBlue background.
                    If CInt(mydatset.Tables(0).Rows(grdQdDe.Rows.Count - 1).Item(8)) = 1 Then
                        grdQdDe.Rows(grdQdDe.Rows.Count - 1).DefaultCellStyle.BackColor = System.Drawing.Color.AliceBlue
                    Else
                        grdQdDe.Rows(grdQdDe.Rows.Count - 1).DefaultCellStyle.BackColor = System.Drawing.Color.White
                    End If
                Next
                mydatset.Dispose()
                mydatset = Nothing
            End If
        End If
    End Sub
    Private Sub add_Click(sender As Object, e As EventArgs) Handles add.Click
        ' The new row's ID comes from GetTableNextID, and its orderid from
        ' GetPub_cpt_gjNextOrderid. fb_id is again the combo position plus one.
        Dim oederid As Integer = GetTableNextID("Pub_Cpt_FormulaDe")
        Dim PreID As Integer = GetPub_cpt_gjNextOrderid()
        Dim mysql As String
        mysql = "insert into Pub_Cpt_FormulaDe (ID,fb_id,orderid) values(@ID,@fb_id,@orderid)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(oederid)
        g_db.SqlParameters.Add(ComboZDY.SelectedIndex + 1)
        g_db.SqlParameters.Add(PreID)
        g_db.ExecSQLPara(mysql, True, "计算模式", CommandType.Text)
        ' The grid is reloaded after the insert, and selection then moves to column 1 of the last
        ' row of the refreshed GrdGjName.
        loadpub_cpt_gj()
        GrdGjName.CurrentCell = GrdGjName.Rows(GrdGjName.RowCount - 1).Cells(1)
    End Sub

End Class
