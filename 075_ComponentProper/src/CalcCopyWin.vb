''' <summary>
''' A form that copies the detail rows of one public component item onto other items of the same
''' component class. The caller sets the public fields before the form loads; Load uses them to fill
''' cascading combos (paper type, component type, class, source item) and a checked list of target
''' items. CurTypeCptId and CurTypeCptName are shared by the loaders and the copy button, mapping
''' each displayed item name to its id. The flag field stops the selection-changed handlers from
''' reloading while Load fills the combos. Copying deletes each checked target's detail rows and
''' their extra-size rows, then inserts the source's rows again, shaped by the project's calculation
''' mode.
''' </summary>
Public Class CalcCopyWin
    ''' <summary>
    ''' Read only in Load. If ProType is Nothing, LoadCptType returns at once and the type combo
    ''' stays empty.
    ''' </summary>
    Public ProType As String = Nothing
    Public CptType As String = Nothing
    Public CptClass As String = Nothing
    Public CptOur As String = Nothing
    ''' <summary>
    ''' Passed with the paper type name to Func.PaperClass.GetPaperId, which resolves the paper id
    ''' that the "本层" and "非本层" views filter on.
    ''' </summary>
    Public curFloorstr As String = ""

    ''' <summary>
    ''' Keyed by display name, with the item id as value. The Contains check before each Add means
    ''' that when two items share a display name, only the first one is kept.
    ''' </summary>
    Private CurTypeCptId As New Collection
    ''' <summary>
    ''' Holds the same display names in load order, so the target list keeps the source query's
    ''' ordering.
    ''' </summary>
    Private CurTypeCptName As New ArrayList
    ''' <summary>
    ''' Stays True until the end of Load. The combo handlers return early while it is set, so the
    ''' Text and SelectedIndex assignments in Load do not start cascaded reloads.
    ''' </summary>
    Private flag As Boolean = True
    ''' <summary>
    ''' Project calculation mode from GetProInfoCaleMode. A value of 1 makes CopyPubDetail copy
    ''' every detail row flat. Any other value, including -1 on a failed read, uses the 清单/措施
    ''' hierarchy.
    ''' </summary>
    Private CalcModeFlag As Integer = 0

    Private Sub CalcCopyWin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Read once per form, before any copy can run.
        CalcModeFlag = GetProInfoCaleMode()
        LoadPaperType()
        ' Each loader fills its combo and selects index 0. Then the Text assignments below replace
        ' those choices with the caller's values. LoadPubCptIns must run before LoadPubAimCptIns
        ' because it fills CurTypeCptName.
        LoadCptType(ProType)
        LoadCptClass(CptType)
        LoadPubCptIns(ProType, CptType, CptClass, "全部")
        ComboProType.Text = ProType
        ComboCptType.Text = CptType
        ComboCptClass.Text = CptClass
        ComboBoxGjView.Text = "全部"
        ComboCptOur.Text = CptOur
        LoadPubAimCptIns(CptOur)
        flag = False
    End Sub

    ''' <summary>
    ''' Returns the mode column of the first prj_project row, converted implicitly to Integer. It
    ''' returns -1 when the query fails or there are no rows.
    ''' </summary>
    Private Function GetProInfoCaleMode() As Integer
        '返回值1表示：清单带定额模式
        Dim sql As String
        sql = "select mode from prj_project"
        Dim da As DataSet = New DataSet

        g_db.SqlParameters.Clear()
        If (g_db.QueryInterfacePara(sql, da, "查询当前工程算量模式出错！") = False) Then Return -1
        If (da.Tables(0).Rows.Count = 0) Then Return -1
        Return (da.Tables(0).Rows(0)(0))
    End Function


    ''' <summary>
    ''' Fills the paper-type combo with names whose id is above 0 and skips null names. If the query
    ''' fails or returns no rows, the combo keeps its items.
    ''' </summary>
    Private Sub LoadPaperType()
        Dim sql As String
        sql = "select name from prj_paper_type where id>0 "
        Dim da As DataSet = New DataSet

        g_db.SqlParameters.Clear()
        If (g_db.QueryInterfacePara(sql, da, "查询图纸类型出错！") = False) Then Return
        If (da.Tables(0).Rows.Count = 0) Then
            Return
        End If
        ComboProType.Items.Clear()
        Dim i As Integer
        For i = 0 To da.Tables(0).Rows.Count - 1
            If (Convert.IsDBNull(da.Tables(0).Rows(i)("name"))) Then Continue For
            ComboProType.Items.Add(CStr(da.Tables(0).Rows(i)("name")))
        Next
        ComboProType.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Joins paper types to their component-type names by paper type name, then replaces the type
    ''' combo's items and selects the first one.
    ''' </summary>
    Private Sub LoadCptType(ByVal paperType As String)
        If paperType Is Nothing Then Return

        Dim da As DataSet = New DataSet
        Dim sql As String = "select b.classtypename from  prj_paper_type as a, prj_papertype_classname as b  where a.name=? and b.pid=a.id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(paperType)
        If (g_db.QueryInterfacePara(sql, da, "查询图纸类型对照构件大类型出错！") = False) Then Return
        If (da.Tables(0).Rows.Count = 0) Then Return
        ComboCptType.Items.Clear()
        Dim i As Integer
        For i = 0 To da.Tables(0).Rows.Count - 1
            If (Convert.IsDBNull(da.Tables(0).Rows(i)("classtypename"))) Then Continue For
            ComboCptType.Items.Add(CStr(da.Tables(0).Rows(i)("classtypename")))
        Next
        ComboCptType.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Uses two queries. The first resolves the component type's id, using only the first matching
    ''' row. The second lists the class names whose pid is that id.
    ''' </summary>
    Private Sub LoadCptClass(ByVal cptStr As String)
        Dim da As DataSet = New DataSet
        Dim sql As String = "select id from pub_cpt_type where cpttype=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cptStr)
        If (g_db.QueryInterfacePara(sql, da, "查询构件类型出错！") = False) Then Return
        If (da.Tables(0).Rows.Count = 0) Then Return

        sql = "select typename from pub_cpt_class where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CInt(da.Tables(0).Rows(0)("id")))
        ' Empties the rows from the first query so the reused dataset holds only the class names.
        da.Clear()
        If (g_db.QueryInterfacePara(sql, da, "查询构件类型出错！") = False) Then Return

        If (da.Tables(0).Rows.Count = 0) Then Return
        ComboCptClass.Items.Clear()
        Dim i As Integer
        For i = 0 To da.Tables(0).Rows.Count - 1
            ComboCptClass.Items.Add(CStr(da.Tables(0).Rows(i)("typename")))
        Next
        ComboCptClass.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Builds the same name and id lists as the final branch of LoadPubCptIns: every item of the
    ''' class, with no floor filter.
    ''' </summary>
    Private Sub LoadPubCptIns1(ByVal cptTypeName As String, ByVal cptClassName As String)
        CurTypeCptId.Clear()
        CurTypeCptName.Clear()
        
        Dim da As DataSet = New DataSet
        Dim sql As String = "select id,name,descript from pub_cpt_item where pid=? order by orderid asc"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Func.DBOperationClass.GetCptClassID(cptTypeName, cptClassName))
        If (g_db.QueryInterfacePara(sql, da, "查询构件实例不成功！") = False) Then Return
        If (da.Tables(0).Rows.Count = 0) Then Return
        ComboCptOur.Items.Clear()
        Dim i As Integer
        For i = 0 To da.Tables(0).Rows.Count - 1
            If (Convert.IsDBNull(da.Tables(0).Rows(i)("name"))) Then Continue For
            Dim curCptName As String = Nothing
            ' Display name rule: name "KZ1 " with descript "角柱" gives "KZ1(角柱)". A null or blank
            ' descript gives the name untrimmed. The descript is only trimmed for the blank test.
            If (Convert.IsDBNull(da.Tables(0).Rows(i)("descript"))) Then
                curCptName = da.Tables(0).Rows(i)("name")
            Else
                Dim str As String = Trim(da.Tables(0).Rows(i)("descript"))
                If (str.Length = 0) Then
                    curCptName = da.Tables(0).Rows(i)("name")
                Else
                    curCptName = Trim(da.Tables(0).Rows(i)("name")) + "(" + da.Tables(0).Rows(i)("descript") + ")"
                End If
            End If
            If (CurTypeCptId.Contains(curCptName) = False) Then
                CurTypeCptName.Add(curCptName)
                CurTypeCptId.Add(CInt(da.Tables(0).Rows(i)("id")), curCptName)
                ComboCptOur.Items.Add(curCptName)
            End If

        Next
        ComboCptOur.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Lists every loaded item except the current source as an unchecked target. A Nothing source
    ''' or an empty name list leaves the list empty.
    ''' </summary>
    Private Sub LoadPubAimCptIns(ByVal cptStr As String)
        CheckedAimCpt.Items.Clear()
        If (cptStr Is Nothing) Then Return
        If (CurTypeCptName.Count = 0) Then Return
        For Each item As String In CurTypeCptName
            If (item <> cptStr) Then
                CheckedAimCpt.Items.Add(item, False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Closes the form without copying.
    ''' </summary>
    Private Sub ButtonUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExit.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Replaces all detail rows of target AimId with copies of source SourId's rows. Each copied
    ''' row's extra-size rows are copied too, and each count item is kept only if the target
    ''' supports it.
    ''' </summary>
    Private Sub CopyPubDetail(ByVal SourId As Integer, ByVal AimId As Integer)
        Dim sql As String = Nothing
        Dim da As DataSet = Nothing
        Dim da1 As DataSet = Nothing
        sql = "select * from pub_cpt_item_detail where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(AimId)
        If (g_db.QueryInterfacePara(sql, da, "查询构件计算项目的附加尺寸出错！") = False) Then Return

        ' The extra-size rows are keyed by detail id, so they are deleted for every existing
        ' target detail row before those detail rows are deleted.
        If (da.Tables(0).Rows.Count <> 0) Then
            Dim i As Integer
            For i = 0 To da.Tables(0).Rows.Count - 1
                sql = "delete ins_cpt_item_detail_add where pid=? "
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(da.Tables(0).Rows(i)("id"))
                g_db.ExecSQLPara(sql, True, "删除构件计算项目的附加尺寸出错！")
            Next
        End If

        sql = "delete pub_cpt_item_detail where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(AimId)
        g_db.ExecSQLPara(sql, True, "删除构件计算项目出错！")

        ' Mode 1 copies all source rows with parent_id unchanged. Ids start at GetNextDetailid and
        ' increase by one per row: for a next id of 500 and three rows, the new ids are 500, 501
        ' and 502.
        If (CalcModeFlag = 1) Then
            sql = "select * from pub_cpt_item_detail where  pid=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(SourId)
            If (g_db.QueryInterfacePara(sql, da, "查询公共清单出错！") = False) Then Return
            If (da.Tables(0).Rows.Count = 0) Then Return

            Dim qdpid As Integer = Func.DBOperationClass.GetNextDetailid()
            Dim RowNum As String = ""
            For i As Integer = 0 To da.Tables(0).Rows.Count - 1
                RowNum = da.Tables(0).Rows(i)("countitem")
                ' The count item is blanked unless IsTheSameCountitem finds that name among the
                ' target's count items.
                If (IsTheSameCountitem(RowNum, AimId) = False) Then RowNum = ""

                sql = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?)"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(qdpid)
                g_db.SqlParameters.Add(AimId)
                g_db.SqlParameters.Add(da.Tables(0).Rows(i)("parent_id"))
                g_db.SqlParameters.Add(da.Tables(0).Rows(i)("qd_no"))
                g_db.SqlParameters.Add(da.Tables(0).Rows(i)("qd_name"))
                g_db.SqlParameters.Add(da.Tables(0).Rows(i)("qd_dw"))
                g_db.SqlParameters.Add(RowNum)
                g_db.SqlParameters.Add(da.Tables(0).Rows(i)("property"))
                g_db.SqlParameters.Add(da.Tables(0).Rows(i)("AddStr"))
                g_db.SqlParameters.Add(da.Tables(0).Rows(i)("calcrule"))
                g_db.SqlParameters.Add(da.Tables(0).Rows(i)("express"))
                g_db.ExecSQLPara(sql, True, "增加构件公共清单出错！")
                ' Moves the source row's extra-size rows onto the new detail id.
                InsertConstSizeOutToCur(da.Tables(0).Rows(i)("id"), qdpid)
                qdpid = qdpid + 1
            Next
        Else
            ' Other modes copy only rows marked 清单 or 措施, ordered by id. The children of each 清单
            ' row are then fetched by parent_id and reattached to the new copy.
            sql = "select * from pub_cpt_item_detail where  pid=? and (property='清单'or property='措施') order by id "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(SourId)
            If (g_db.QueryInterfacePara(sql, da, "查询公共清单出错！") = False) Then Return
            If (da.Tables(0).Rows.Count = 0) Then Return

            Dim i As Integer = 0
            Dim parent As String
            Dim qdpid As Integer = Func.DBOperationClass.GetNextDetailid()
            Dim RowNum As String = ""
            For i = 0 To da.Tables(0).Rows.Count - 1
                ' A fresh id is requested for every row, so the value assigned before the loop is
                ' overwritten.
                qdpid = Func.DBOperationClass.GetNextDetailid()
                parent = da.Tables(0).Rows(i)("parent_id")

                RowNum = da.Tables(0).Rows(i)("countitem")
                If (IsTheSameCountitem(RowNum, AimId) = False) Then RowNum = ""
                

                sql = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?)"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(qdpid)
                g_db.SqlParameters.Add(AimId)
                g_db.SqlParameters.Add(parent)
                g_db.SqlParameters.Add(da.Tables(0).Rows(i)("qd_no"))
                g_db.SqlParameters.Add(da.Tables(0).Rows(i)("qd_name"))
                g_db.SqlParameters.Add(da.Tables(0).Rows(i)("qd_dw"))
                g_db.SqlParameters.Add(RowNum)
                g_db.SqlParameters.Add(da.Tables(0).Rows(i)("property"))
                g_db.SqlParameters.Add(da.Tables(0).Rows(i)("AddStr"))
                g_db.SqlParameters.Add(da.Tables(0).Rows(i)("calcrule"))
                g_db.SqlParameters.Add(da.Tables(0).Rows(i)("express"))
                g_db.ExecSQLPara(sql, True, "增加构件公共清单出错！")
                InsertConstSizeOutToCur(da.Tables(0).Rows(i)("id"), qdpid)

                ' After a 清单 row is inserted, parent holds its new id (converted to String), so
                ' each child inserted below points to the copied row.
                If (CStr(da.Tables(0).Rows(i)("property")) = "清单") Then
                    parent = qdpid
                    ' Children are matched by the source row's id in parent_id, whatever their pid
                    ' is.
                    sql = "select * from pub_cpt_item_detail where  parent_id =? order by id "
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(da.Tables(0).Rows(i)("id"))
                    ' A failed child query ends the whole copy. Rows already inserted for this
                    ' target remain.
                    If (g_db.QueryInterfacePara(sql, da1, "查询公共清单出错！") = False) Then Return
                    If (da1.Tables(0).Rows.Count <> 0) Then
                        Dim j As Integer
                        For j = 0 To da1.Tables(0).Rows.Count - 1
                            RowNum = da1.Tables(0).Rows(j)("countitem")
                            If (IsTheSameCountitem(RowNum, AimId) = False) Then RowNum = ""

                            qdpid = Func.DBOperationClass.GetNextDetailid()
                            sql = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?)"
                            g_db.SqlParameters.Clear()
                            g_db.SqlParameters.Add(qdpid)
                            g_db.SqlParameters.Add(AimId)
                            g_db.SqlParameters.Add(parent)
                            g_db.SqlParameters.Add(da1.Tables(0).Rows(j)("qd_no"))
                            g_db.SqlParameters.Add(da1.Tables(0).Rows(j)("qd_name"))
                            g_db.SqlParameters.Add(da1.Tables(0).Rows(j)("qd_dw"))
                            g_db.SqlParameters.Add(RowNum)
                            g_db.SqlParameters.Add(da1.Tables(0).Rows(j)("property"))
                            g_db.SqlParameters.Add(da1.Tables(0).Rows(j)("AddStr"))
                            g_db.SqlParameters.Add(da1.Tables(0).Rows(j)("calcrule"))
                            g_db.SqlParameters.Add(da1.Tables(0).Rows(j)("express"))
                            g_db.ExecSQLPara(sql, True, "增加构件公共清单出错！")
                            InsertConstSizeOutToCur(da1.Tables(0).Rows(j)("id"), qdpid)
                        Next
                    End If
                End If
            Next
        End If


        ' Both datasets are released whichever branch ran.
        If (da Is Nothing = False) Then da.Dispose() : da = Nothing
        If (da1 Is Nothing = False) Then da1.Dispose() : da1 = Nothing
    End Sub
    ''' <summary>
    ''' Copies the extra-size rows of detail outpid onto detail inpid. Columns 2 and 3 are copied as
    ''' strings, and ids start from GetTableNextID and increase by one. It returns True when there
    ''' is nothing to copy and False on the first failed query or insert.
    ''' </summary>
    Private Function InsertConstSizeOutToCur(ByVal outpid As Integer, ByVal inpid As Integer) As Boolean
        Dim sql As String = Nothing
        Dim Da As New DataSet
        sql = "select * from ins_cpt_item_detail_add where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(outpid)
        If (g_db.QueryInterfacePara(sql, Da, "导入文件出错！") = False) Then Return False
        If (Da.Tables(0).Rows.Count = 0) Then Return True

        Dim tempid As Integer
        tempid = Func.DBOperationClass.GetTableNextID("ins_cpt_item_detail_add")
        For i As Integer = 0 To Da.Tables(0).Rows.Count - 1
            sql = "insert into ins_cpt_item_detail_add values(?,?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(inpid)
            g_db.SqlParameters.Add(tempid)
            g_db.SqlParameters.Add(CStr(Da.Tables(0).Rows(i)(2)))
            g_db.SqlParameters.Add(CStr(Da.Tables(0).Rows(i)(3)))
            If (g_db.ExecSQLPara(sql, False, "导入文件出错！") = False) Then Return False
            tempid = tempid + 1
        Next
        Return True
    End Function
    ''' <summary>
    ''' Returns the id of the first 清单 detail row of item cptid. If the query fails or no such row
    ''' exists, it returns the next free detail id.
    ''' </summary>
    Private Function GetparnId(ByVal cptid As Integer) As Integer
        Dim qdpid As Integer = Func.DBOperationClass.GetNextDetailid()
        Dim sql As String = Nothing
        sql = "select id from  pub_cpt_item_detail where pid=? and property='清单'"
        Dim da1 As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cptid)
        If (g_db.QueryInterfacePara(sql, da1, "查询公共清单出错！") = False) Then Return qdpid
        If (da1.Tables(0).Rows.Count = 0) Then Return qdpid
        Return da1.Tables(0).Rows(0)(0)
    End Function
    ''' <summary>
    ''' Tells whether countitem names a count item of the target item's graphic type. An empty or
    ''' Nothing countitem counts as a match. A failed or empty lookup returns False.
    ''' </summary>
    Private Function IsTheSameCountitem(ByVal countitem As String, ByVal pub_id As Integer) As Boolean
        If (countitem Is Nothing) OrElse (countitem = "") Then Return True
        Dim da As DataSet = Nothing
        Dim sql As String = "select graphytype from pub_cpt_item where id =?  "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pub_id)
        If (g_db.QueryInterfacePara(sql, da, "查询公共构件出错") = False) Then Return False
        If (da Is Nothing) OrElse (da.Tables(0).Rows.Count = 0) Then Return False

        Dim j As Integer
        ' Types for which IsZDYArea is true take their count names from pub_class_DeFinedCount
        ' through pub_cpt_graphy. All other types use pub_cpt_count with pid equal to the graphic
        ' type. Names must match exactly.
        If (Func.ZDYAreaClass.IsZDYArea(CInt(da.Tables(0).Rows(0)(0)))) Then
            sql = "select b.name from pub_cpt_graphy a,pub_class_DeFinedCount b where a.pid=b.pid  and a.id =?  "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(da.Tables(0).Rows(0)(0))
            If (g_db.QueryInterfacePara(sql, da, "查询公共构件出错") = False) Then Return False
            If (da.Tables(0).Rows.Count = 0) Then Return False

            For j = 0 To da.Tables(0).Rows.Count - 1
                If (CStr(da.Tables(0).Rows(j)("name")) = countitem) Then Return True
            Next
            Return False
        End If

        sql = "select * from pub_cpt_count where pid =?  "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(da.Tables(0).Rows(0)(0))
        If (g_db.QueryInterfacePara(sql, da, "查询公共构件出错") = False) Then Return False
        If (da.Tables(0).Rows.Count = 0) Then Return False
        For j = 0 To da.Tables(0).Rows.Count - 1
            If (CStr(da.Tables(0).Rows(j)("name")) = countitem) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Resolves the source id from the source combo's text, then copies onto each checked target
    ''' whose name is in CurTypeCptId. The Finally block always ends the progress display. A Return
    ''' inside the Try skips the success message, but per-target failures do not.
    ''' </summary>
    Private Sub ButtonCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCopy.Click
        If (CurTypeCptId.Count = 0) Then
            MsgBox("没有构件", MsgBoxStyle.OkOnly, "信息")
            Return
        End If

        Dim obj As New Func.MarqueeProgressClass
        Try
            obj.StartProgress("正在复制数据")

            Dim ourSourId As Integer
            If (CurTypeCptId.Contains(ComboCptOur.Text)) Then
                ' Collection.Item returns Object, which is converted implicitly to Integer.
                ourSourId = CurTypeCptId.Item(ComboCptOur.Text)
            Else
                MsgBox("复制出错", MsgBoxStyle.OkOnly, "信息")
                Return
            End If

            Dim ourAimId As Integer
            Dim item As Object
            For Each item In CheckedAimCpt.CheckedItems
                If (CurTypeCptId.Contains(item.ToString)) Then
                    ourAimId = CurTypeCptId.Item(item.ToString)
                    CopyPubDetail(ourSourId, ourAimId)
                End If
            Next
        Finally
            obj.EndProgress()
        End Try
        MsgBox("复制成功", MsgBoxStyle.OkOnly, "信息")
    End Sub

    Private Sub ButtonIsAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIsAll.Click
        Dim i As Integer
        For i = 0 To CheckedAimCpt.Items.Count - 1
            ' Checks every target.
            CheckedAimCpt.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub ButtonIsNot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIsNot.Click
        Dim i As Integer
        For i = 0 To CheckedAimCpt.Items.Count - 1
            ' Unchecks every target.
            CheckedAimCpt.SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' Clears all dependent controls and reloads only the next level. Setting SelectedIndex to 0 in
    ''' each loader raises the next handler, so the chain continues down to the target list. If any
    ''' loader returns early, the chain stops and the lower combos stay empty.
    ''' </summary>
    Private Sub ComboProType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboProType.SelectedIndexChanged
        If (flag = True) Then Return
        ComboCptType.Items.Clear()
        ComboCptClass.Items.Clear()
        ComboCptOur.Items.Clear()
        CheckedAimCpt.Items.Clear()

        LoadCptType(ComboProType.Text)
    End Sub

    Private Sub ComboCptType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCptType.SelectedIndexChanged
        If (flag = True) Then Return
        ComboCptClass.Items.Clear()
        ComboCptOur.Items.Clear()
        CheckedAimCpt.Items.Clear()

        LoadCptClass(ComboCptType.Text)
    End Sub

    Private Sub ComboCptClass_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCptClass.SelectedIndexChanged
        If (flag = True) Then Return
        ComboCptOur.Items.Clear()
        CheckedAimCpt.Items.Clear()
        LoadPubCptIns(ComboProType.Text, ComboCptType.Text, ComboCptClass.Text, ComboBoxGjView.Text)
    End Sub

    ''' <summary>
    ''' Rebuilds the target list so the newly chosen source is excluded.
    ''' </summary>
    Private Sub ComboCptOur_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCptOur.SelectedIndexChanged
        If (flag = True) Then Return
        LoadPubAimCptIns(ComboCptOur.Text)
    End Sub
    ''' <summary>
    ''' Does not check flag, so setting this combo's text in Load can also run a reload. It rebuilds
    ''' the source list for the chosen view, then the target list.
    ''' </summary>
    Private Sub ComboBoxGjView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxGjView.SelectedIndexChanged
        LoadPubCptIns(ComboProType.Text, ComboCptType.Text, ComboCptClass.Text, ComboBoxGjView.Text)
        LoadPubAimCptIns(ComboCptOur.Text)
    End Sub
    ''' <summary>
    ''' Loads the class's items into the name and id lists and the source combo. "本层" keeps items
    ''' with an instance on the current floor's paper, "非本层" keeps items without one, and any other
    ''' value keeps all items. On failure or no rows it returns after clearing the lists but before
    ''' clearing the combo. The combo can then show older items while the copy button reports no
    ''' components.
    ''' </summary>
    Private Sub LoadPubCptIns(ByVal paperTypeName As String, ByVal cptTypeName As String, ByVal cptClassName As String, ByVal VisibleType As String)
        CurTypeCptId.Clear()
        CurTypeCptName.Clear()
        Dim da As DataSet = Nothing

        If (VisibleType = "本层") Then
            Dim cptid As Integer = Func.DBOperationClass.GetCptClassID(cptTypeName, cptClassName)
            Dim PaperId As Integer = Func.PaperClass.GetPaperId(paperTypeName, curFloorstr)
            Dim sql As String = "select a.id,a.name,a.descript from pub_cpt_item a ,ins_cpt_item b where b.pid=? and a.pid=? and a.id=b.pub_id  order by a.orderid asc"

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(PaperId)
            g_db.SqlParameters.Add(cptid)
            If (g_db.QueryInterfacePara(sql, da, "查询构件实例不成功！") = False) Then Return
            If (da.Tables(0).Rows.Count = 0) Then Return
        ElseIf (VisibleType = "非本层") Then
            Dim cptid As Integer = Func.DBOperationClass.GetCptClassID(cptTypeName, cptClassName)
            Dim PaperId As Integer = Func.PaperClass.GetPaperId(paperTypeName, curFloorstr)
            Dim sql As String = ""
            ' Selects all columns in table order with no ordering, unlike the other two branches,
            ' which order by orderid.
            sql = "select * from pub_cpt_item a where a.pid=? and a.id not in(select pub_id from ins_cpt_item where pid=?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(cptid)
            g_db.SqlParameters.Add(PaperId)
            If (g_db.QueryInterfacePara(sql, da, "查询构件实例不成功！") = False) Then Return
            If (da.Tables(0).Rows.Count = 0) Then Return
        Else
            Dim sql As String = "select id,name,descript from pub_cpt_item where pid=? order by orderid asc"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Func.DBOperationClass.GetCptClassID(cptTypeName, cptClassName))
            If (g_db.QueryInterfacePara(sql, da, "查询构件实例不成功！") = False) Then Return
            If (da.Tables(0).Rows.Count = 0) Then Return
        End If
        
        ComboCptOur.Items.Clear()
        Dim i As Integer
        For i = 0 To da.Tables(0).Rows.Count - 1
            If (Convert.IsDBNull(da.Tables(0).Rows(i)("name"))) Then Continue For
            Dim curCptName As String = Nothing
            If (Convert.IsDBNull(da.Tables(0).Rows(i)("descript"))) Then
                curCptName = da.Tables(0).Rows(i)("name")
            Else
                Dim str As String = Trim(da.Tables(0).Rows(i)("descript"))
                If (str.Length = 0) Then
                    curCptName = da.Tables(0).Rows(i)("name")
                Else
                    curCptName = Trim(da.Tables(0).Rows(i)("name")) + "(" + da.Tables(0).Rows(i)("descript") + ")"
                End If
            End If
            ' Duplicate display names are dropped here, so the combo, the target list and the id
            ' lookup stay aligned.
            If (CurTypeCptId.Contains(curCptName) = False) Then
                CurTypeCptName.Add(curCptName)
                CurTypeCptId.Add(CInt(da.Tables(0).Rows(i)("id")), curCptName)
                ComboCptOur.Items.Add(curCptName)
            End If

        Next
        ComboCptOur.SelectedIndex = 0
    End Sub

End Class
