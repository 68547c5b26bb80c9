' A CAD tool that lets the user pick components on the current paper and copy them onto other
' floors chosen in a dialog. Left clicks gather the picked fids and their fno arrays into fidfnos
' and keys through AddSelectfnofids. A right click works out the paper type and source floor
' range, shows Areacopy1dlg, and opens one undo step. Then, for each target floor and each
' gathered fid, it calls AreaCopy, which finds or creates the component instance record on the
' target paper and adds the graphics there. SetInitState must run before a new selection, since it
' clears the shared collections and SetToolClass state.
Imports CadLib
Imports Func.PaperClass
Imports Func.DBOperationClass
Imports Func.LayerObjectClass
Imports Func.LayParamClass

Public Class CopyAreaFloorClass
    Inherits BaseComponet
    ''' <summary>
    ''' Holds one Integer() array of fnos per picked object, keyed by the fid as a string; keys
    ''' holds those fids in the order they are read back in RightClick.
    ''' </summary>
    Dim fidfnos As Collection = Nothing
    Dim keys() As Integer = Nothing
    Dim MoveFlag As Boolean = False

    ''' <summary>
    ''' Puts the tool into its selection state when it is activated.
    ''' </summary>
    Public Overrides Sub Init()
        SetInitState()
    End Sub
    ''' <summary>
    ''' S in either case sets SetToolClass.IsSameCPT, so a box selection takes only components with
    ''' the same name, as the status tip says. Key 27 (Escape) and key 0 both cancel; RightClick
    ''' passes 0 to abort after a cancelled dialog.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If "s"c = Chr(key) Or "S"c = Chr(key) Then
            SetToolClass.IsSameCPT = True
        ElseIf key = 27 Or key = 0 Then
            ResetState()
            DeleteTempDrawing()
        End If
    End Sub
    ''' <summary>
    ''' Derives the paper type from paperId Mod 4: 1 is axis grid, 2 is column grid plan, 3 is
    ''' structural plan and 0 is architectural plan. It then reads layerfrom and layerto of the
    ''' prj_paper row of that type whose layerfrom equals the paper's own layer, and writes
    ''' "from~to" into Orifloor. The ByRef outputs stay unchanged when paperId is 0, the query fails
    ''' or no row matches.
    ''' </summary>
    Private Sub GetPaperTypeOrigFloor(ByVal paperId As Integer, ByRef PaperType As String, ByRef Orifloor As String)
        If paperId = 0 Then
            Exit Sub
        End If
        Dim hh As Integer
        Dim fi As Integer = paperId Mod 4
        hh = Getlayerfrom(paperId)
        Dim ls As String = ""
        Dim jh As String = ""
        Dim ds As DataSet = Nothing
        Dim sql As String
        ' VB Mod keeps the sign of the dividend, so the result is shifted back into 0..3. For
        ' example, -1 Mod 4 = -1, then -1 + 5 = 4, and 4 Mod 4 = 0, giving the architectural plan.
        If paperId < 0 Then   '这种情况应该不可能存在
            fi = fi + 5
            fi = fi Mod 4
        End If

        If fi = 1 Then
            PaperType = "轴网"
            sql = "select a.layerfrom ,a.layerto from prj_paper a ,prj_paper_type b " _
                & " where b.name=? and b.id=a.pid and a.layerfrom=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(PaperType, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(hh, Nothing, Nothing, Nothing)
            If g_db.QueryInterfacePara(sql, ds, "查询源楼层出错！") = False Then
                Exit Sub
            End If
            If ds.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            ' A floor number of -100 marks the foundation level and is shown by its name instead
            ' of the number.
            If CInt(ds.Tables(0).Rows(0)("layerfrom")) = -100 Then
                ls = "基础层"
            Else
                ls = CStr(ds.Tables(0).Rows(0)("layerfrom"))
            End If
            If CInt(ds.Tables(0).Rows(0)("layerto")) = -100 Then
                jh = "基础层"
            Else
                jh = CStr(ds.Tables(0).Rows(0)("layerto"))
            End If
            Orifloor = ls & "~" & jh
        ElseIf fi = 2 Then
            PaperType = "柱网平面图"
            Dim ds1 As DataSet = Nothing
            sql = "select a.layerfrom ,a.layerto from prj_paper a ,prj_paper_type b " _
                & " where b.name=? and b.id=a.pid and a.layerfrom=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(PaperType, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(hh, Nothing, Nothing, Nothing)
            If g_db.QueryInterfacePara(sql, ds1, "查询源楼层出错！") = False Then
                Exit Sub
            End If
            If ds1.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            If CInt(ds1.Tables(0).Rows(0)("layerfrom")) = -100 Then
                ls = "基础层"
            Else
                ls = CStr(ds1.Tables(0).Rows(0)("layerfrom"))
            End If
            If CInt(ds1.Tables(0).Rows(0)("layerto")) = -100 Then
                jh = "基础层"
            Else
                jh = CStr(ds1.Tables(0).Rows(0)("layerto"))
            End If
            Orifloor = ls & "~" & jh
        ElseIf fi = 3 Then
            PaperType = "结构平面图"
            Dim ds2 As DataSet = Nothing
            sql = "select a.layerfrom ,a.layerto from prj_paper a ,prj_paper_type b " _
             & " where b.name=? and b.id=a.pid and a.layerfrom=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(PaperType, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(hh, Nothing, Nothing, Nothing)
            If g_db.QueryInterfacePara(sql, ds2, "查询源楼层出错！") = False Then
                Exit Sub
            End If
            If ds2.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            ' Only the structural plan adds each floor's elevation in metres from GetfloorJGBG,
            ' e.g. "3(9.6m)".
            If CInt(ds2.Tables(0).Rows(0)("layerfrom")) = -100 Then
                ls = "基础层" & "(" & GetfloorJGBG(g_db, -100) & "m)"
            Else
                ls = CStr(ds2.Tables(0).Rows(0)("layerfrom")) & "(" & GetfloorJGBG(g_db, CInt(ds2.Tables(0).Rows(0)("layerfrom"))) & "m)"
            End If
            If CInt(ds2.Tables(0).Rows(0)("layerto")) = -100 Then
                jh = "基础层" & "(" & GetfloorJGBG(g_db, -100) & "m)"
            Else
                jh = CStr(ds2.Tables(0).Rows(0)("layerto")) & "(" & GetfloorJGBG(g_db, CInt(ds2.Tables(0).Rows(0)("layerto"))) & "m)"
            End If
            Orifloor = ls & "~" & jh
        ElseIf fi = 0 Then
            PaperType = "建筑平面图"
            Dim ds3 As DataSet = Nothing
            sql = "select a.layerfrom ,a.layerto from prj_paper a ,prj_paper_type b " _
                & " where b.name=? and b.id=a.pid and a.layerfrom=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(PaperType, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(hh, Nothing, Nothing, Nothing)
            If g_db.QueryInterfacePara(sql, ds3, "查询源楼层出错！") = False Then
                Exit Sub
            End If
            If ds3.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            If CInt(ds3.Tables(0).Rows(0)("layerfrom")) = -100 Then
                ls = "基础层"
            Else
                ls = CStr(ds3.Tables(0).Rows(0)("layerfrom"))
            End If
            If CInt(ds3.Tables(0).Rows(0)("layerto")) = -100 Then
                jh = "基础层"
            Else
                jh = CStr(ds3.Tables(0).Rows(0)("layerto"))
            End If
            Orifloor = ls & "~" & jh
        End If

    End Sub
    ''' <summary>
    ''' With no current selection this cancels the tool. With nothing gathered by LeftClick it does
    ''' nothing. Otherwise it shows the floor dialog, prefilled with the paper type and source floor
    ''' range, and copies every gathered object to each floor the user ticked.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If CadObj.SelectFid Is Nothing Then
            KeyPress(0)
            Exit Sub
        End If
        If fidfnos Is Nothing Then
            Exit Sub
        End If
        Dim dlg As Areacopy1dlg
        Dim key As Integer
        Dim mPaperId As Integer
        Dim Fnos() As Integer = Nothing
        Dim inspub As GraphicsBlock = Nothing
        Dim OriFloor As String
        Dim PaperType As String = ""
        OriFloor = ""
        GetPaperTypeOrigFloor(CadObj.CurPaper, PaperType, OriFloor)
        dlg = New Areacopy1dlg
        dlg.PaperType = PaperType
        dlg.OriFloor = OriFloor
        If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
            dlg.Dispose()
            KeyPress(0)
            Exit Sub
        End If
        If dlg.FloorNums Is Nothing Then
            dlg.Dispose()
            KeyPress(0)
            Exit Sub
        End If
        '第一步增加(第一步只能做这一件事情)
        CadObj.NewStep()
        ' A fresh collection is made per target floor, because it maps source type to the instance
        ' id on that floor's paper; within one floor it stops AreaCopy from inserting the same
        ' type twice.
        key = 0
        Dim str As Collection
        Dim objct As Integer
        For Each key In dlg.FloorNums
            str = New Collection
            For objct = 0 To keys.Length - 1
                Fnos = CType(fidfnos.Item(CStr(keys(objct))), Integer())
                If Fnos Is Nothing Then Continue For
                ' The target paper is derived from the object's first fno and the target floor
                ' number.
                mPaperId = GetmPaperByyfno(Fnos(0), key)
                AreaCopy(CadObj, Fnos, keys(objct), mPaperId, str)
            Next
        Next
        dlg.Dispose()
        MsgBox("复制完成！", MsgBoxStyle.Information, "三维算量")
        CadObj.Repaint(1)
        ' Resets to a clean selection state after the copy, ready for the next pick.
        SetInitState()
    End Sub
    ''' <summary>
    ''' Adds the object under the cursor to the gathered set. The first pick also records its fno as
    ''' the first fno in SetToolClass.SelectFnos. Later picks restore the vector tool, limited to
    ''' those fnos, before adding.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        If CadObj.SelectFno Is Nothing Then Exit Sub
        If CadObj.SelectFid Is Nothing Then Exit Sub
        '如果是第一次选择构件，则将第一个选择物体为此种构件的Fno  放到 SelectFnos

        If SetToolClass.SelectFnos Is Nothing Then   '第一次选择
            AddSelectfnofids(CadObj.SelectFno, CadObj.SelectFid, fidfnos, keys, False)
            SetFirstFno(CadObj.SelectFno, SetToolClass.SelectFnos)
        Else
            'GS 4.0增加，防止在鼠标滚动后,无法继续操作
            CadObj.SetTool(ToolInfo.VECTOR, SetToolClass.SelectFnos, True)
            CadObj.SetCursor(CursorType.SELECT_OBJECT)

            SetStartSelectCpt(CadObj.SelectFno, CadObj.SelectFid, SetToolClass.SelectFnos)
            AddSelectfnofids(CadObj.SelectFno, CadObj.SelectFid, fidfnos, keys, False)
        End If

        CadObj.Repaint(1)

    End Sub
    ''' <summary>
    ''' Limits the vector tool to the fnos of the current paper's layer, resets prompts and trace
    ''' state, and clears the selection, SetToolClass parameters and gathered fids.
    ''' </summary>
    Private Sub SetInitState()
        Dim slFnos() As Integer = Nothing
        GetFnosBylayerfrom(Getlayerfrom(CadObj.CurPaper), slFnos)
        CadObj.SetTool(ToolInfo.VECTOR, slFnos, True)
        CadObj.SetCursor(CursorType.SELECT_OBJECT)
        CadObj.SetTipInfo(TipType.oneparam, "请选择构件", "")
        CadObj.SetStatusTip("框选时按S则只选择同名构件")
        CadObj.Repaint(1)
        CadObj.ResetTracePS()

        CadObj.ClearSelected(True)
        SetToolClass.InitParam()
        fidfnos = Nothing
        keys = Nothing
        MoveFlag = False
    End Sub
    ''' <summary>
    ''' Gets a new id and an orderid for the new instance, then inserts (id, paper id, pub item id,
    ''' orderid) in the table's column order. It returns the new id.
    ''' </summary>
    Private Function InsertIns_cpt_item(ByVal pubid As Integer, ByVal PaperId As Integer) As Integer
        Dim ret As Integer
        Dim Test As Integer
        Dim sql As String
        sql = "insert into ins_cpt_item values(?,?,?,?)"
        g_db.SqlParameters.Clear()
        ret = GetNextins_cpt_item()
        Test = GetNextins_cpt_itemOrderid(PaperId, pubid)
        g_db.SqlParameters.Add(ret, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(PaperId, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(pubid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(Test, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sql, True, "插入构件实例失败！", CommandType.Text)
        Return ret
    End Function
    ''' <summary>
    ''' Copies each pub_cpt_property row of the class into ins_cpt_item_property as a name/value
    ''' pair. Only rows with ispublic 0 are copied, and each row gets its own new property id.
    ''' </summary>
    Private Sub InsertIns_cpt_item_property(ByVal pid As Integer)
        Dim sql As String
        Dim In_Cpt_id As Integer
        Dim i As Integer
        Dim classtypename As String
        Dim classname As String
        Dim ds As DataSet = Nothing
        Dim PropertyId As Integer = 0
        In_Cpt_id = 0
        sql = "select max(id)  from ins_cpt_item"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, ds, "查询构件实例公共数据表不成功！") = False Then
            Exit Sub
        End If
        ' max(id) is taken as the instance just added, so this must run right after
        ' InsertIns_cpt_item with no other insert between them.
        In_Cpt_id = CInt(ds.Tables(0).Rows(0)(0))
        ds = Nothing
        classtypename = GetClassTypeName(pid)
        classname = GetClassName(pid)
        Getpub_cpt_propertyReCord(classtypename, classname, ds, 0)
        If ds Is Nothing Then
            Exit Sub
        End If
        sql = "insert into ins_cpt_item_property values(?,?,?,?)"
        PropertyId = 0
        For i = 0 To ds.Tables(0).Rows.Count - 1
            '更新构件对应的属性
            PropertyId = GetNextIns_cpt_item_propertyid()
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(In_Cpt_id, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(PropertyId, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("name"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("value"), Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sql, True, "错误", CommandType.Text)
        Next
        If ds Is Nothing = False Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Resolves the class id from the class type name and class name, then loads its properties
    ''' filtered by ispublic into ds.
    ''' </summary>
    Private Sub Getpub_cpt_propertyReCord(ByVal cpttype As String, ByVal typename As String, _
    ByRef ds As DataSet, ByVal ispublic As Integer)
        Dim sql As String
        Dim pid As Integer
        pid = GetCptClassID(cpttype, typename)
        sql = "select * from pub_cpt_property where pid=? and ispublic=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ispublic, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(sql, ds, "得公共构件属性记录不成功！")

    End Sub
    '作用：获得实例构件表的新的orderid(构件在楼层中的序号)
    Private Function GetNextins_cpt_itemOrderid(ByVal pid As Integer, ByVal pubid As Integer) As Integer
        ' Works in two steps. First it finds the category of the pub item, then it takes the
        ' highest orderid among instances on this paper whose pub item shares that category. If
        ' the highest is 4, it returns 5.
        Dim s As Integer
        Dim ds As DataSet = Nothing
        Dim Sql As String
        Sql = "select pid from pub_cpt_item where id =? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubid, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(Sql, ds, "查询实例构件表出错!")
        ' An unknown pub item starts numbering at 1.
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then Return 1
        s = CInt(ds.Tables(0).Rows(0)(0))
        Sql = "select max(a.orderid) from ins_cpt_item a ,pub_cpt_item b " _
        & " where a.pid = ? and a.pub_id = b.id and b.pid = ? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(s, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(Sql, ds, "查询实例构件表出错!")
        ' A NULL max means no instance of that category exists on the paper yet, so numbering
        ' starts at 1.
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then Return 1
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function
    ''' <summary>
    ''' Copies one picked object onto the target paper. The first fno that yields graphics for fid
    ''' gives the record gr. Its type is then mapped to an instance id on the target paper, the
    ''' target layer is set up, and every part is added under one new fid.
    ''' </summary>
    Private Sub AreaCopy(ByVal CadObj As CadCore, ByVal fnos() As Integer, ByVal fid As Integer, ByVal mPaperId As Integer, _
    ByRef coll As Collection)
        Dim OriFno As Integer = fnos(0)
        Dim TotalNewId As Integer
        Dim OriCno As Integer
        Dim inspub As GraphicsBlock
        Dim gr As New GraphyRec
        Dim i As Integer = 0
        Dim fno As Integer
        For i = 0 To fnos.Length - 1
            OriFno = fnos(i)
            inspub = CadObj.GetObjValue(OriFno, fid, gr)
            If Not inspub Is Nothing Then Exit For
        Next
        Dim pubid As Integer = 0
        Dim pcs As String = ""
        ' A type of zero or below has no instance record. Such an object is copied only for fnos
        ' 201 to 204 (walls and railings), keeping its raw type; any other fno is skipped.
        If gr.type = 0 Or gr.type < 0 Then
            fno = GetFNO(OriFno)
            If fno = 201 Or fno = 202 Or fno = 203 Or fno = 204 Then
                pcs = "墙,栏板(杆)"
                pubid = gr.type
            Else
                Exit Sub
            End If
        Else
            If coll.Contains(CStr(gr.type)) Then
                '复制过的，取编辑复制构件的pubId
                pubid = CInt(coll.Item(CStr(gr.type)))
            Else
                '未复制过的，先增加到三维构件实例，然后加到coll集合中
                Dim newpubid As Integer
                newpubid = GetPubId(gr.type)
                Dim sql As String
                Dim ds As DataSet
                ' Reuses an instance already on the target paper for the same pub item. A new
                ' instance and its properties are inserted only when none exists.
                sql = "select id from ins_cpt_item where pid=? and pub_id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(mPaperId, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(newpubid, Nothing, Nothing, Nothing)
                ds = Nothing
                g_db.QueryInterfacePara(sql, ds, "")
                If ds.Tables(0).Rows.Count = 0 Then
                    pubid = InsertIns_cpt_item(newpubid, mPaperId)
                    InsertIns_cpt_item_property(pubid)
                Else
                    pubid = CInt(ds.Tables(0).Rows(0)("id"))
                End If
                coll.Add(pubid, CStr(gr.type), Nothing, Nothing)
            End If
            pcs = GetLayerNameByClassName(GetClassName(gr.type))
        End If
        InitLayer(pcs, mPaperId)
        ' If no fno returned graphics, the search loop ran to fnos.Length, so nothing is drawn
        ' after the layer setup.
        If i >= fnos.Length Then Exit Sub
        TotalNewId = ProjFid.NextVal()
        ' EditLayParam supplies the cno that is stored in the copy's status field.
        OriCno = EditLayParam(CadObj, OriFno, fid, 0.0, 0.0)
        gr.status = OriCno
        gr.fid = TotalNewId
        gr.type = pubid
        For i = 0 To fnos.Length - 1
            ' Maps each source fno onto the matching fno of the target paper.
            OriFno = GetRealCNO(mPaperId, GetFNO(fnos(i)))
            inspub = CadObj.GetObjValue(fnos(i), fid)
            If Not inspub Is Nothing Then
                ' Girders and the JCL class also get their caption from the description of the new
                ' instance type.
                If GetFNO(OriFno) = GirderClass.MSCNO Or GetFNO(OriFno) = DrawJCLClass.JCLMSCNO Then
                    gr.caption = GetdescriptByType(gr.type)
                    AddGraphy(CadObj, inspub, OriFno, gr)
                Else
                    AddGraphy(CadObj, inspub, OriFno, gr)
                End If
            End If
        Next
    End Sub
End Class
