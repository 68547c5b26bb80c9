' Implements an interactive tool that resizes one selected beam. A left click picks exactly one
' beam, and then the user gives a new width and a new height, either by typing them or by pressing
' Enter to keep the current values. The shared state is stepcount (0 select, 1 width, 2 height),
' SelectFid, and the default size strings read from the beam's current type. Once the height is
' confirmed, GetGirderNewType finds or builds a matching component definition in pub_cpt_item and
' its child tables, plus an instance in ins_cpt_item for the current paper. The beam is then
' redrawn as a line or arc girder of that type, the original is deleted and the drawing is saved,
' while a zero type result aborts back to selection.
Imports System.Math
Imports Func
Public Class GirderSizeClass
    Inherits GirderClass
    ''' <summary>
    ''' Step of the tool: 0 waits for a beam selection, 1 waits for the width, 2 waits for the
    ''' height. SetInitState always puts it back to 0.
    ''' </summary>
    Private stepcount As Integer = 0
    ''' <summary>
    ''' Id of the single beam chosen in LeftClick. It is read again at the height step to fetch the
    ''' geometry and to delete the old beam.
    ''' </summary>
    Private SelectFid As Integer = 0
    Private Width As Integer = 0
    Private height As Integer = 0
    ''' <summary>
    ''' tWidth and theight hold the current size of the selected beam's type as text. They are shown
    ''' as edit defaults, and KeyPress uses them when Enter accepts the defaults.
    ''' </summary>
    Private tWidth As String = ""
    Private theight As String = ""
    Public Sub New()
    End Sub
    Public Overrides Sub Init()
        SetInitState()
    End Sub

    ''' <summary>
    ''' Handles a typed value. Step 1 stores the width and prompts for the height, showing the
    ''' current height as the default. Step 2 stores the height and applies the resize. A
    ''' non-numeric entry only shows a message, so the step does not change and the user can retry.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If stepcount = 1 Then
            If IsNumeric(Value1) = False Then
                MsgBox("输入数字")
                Exit Sub
            End If
            ' The string is converted implicitly to Integer, so a fractional entry is rounded, for
            ' example "300.4" becomes 300.
            Width = Value1
            CadObj.SetTipInfo(CadLib.TipType.EditTip, "梁高", theight)
            stepcount = 2
            CadObj.Repaint(1)

        ElseIf stepcount = 2 Then
            If IsNumeric(Value1) = False Then
                MsgBox("输入数字")
                Exit Sub
            End If
            height = Value1

            Dim lgtype As Integer
            Dim lvar As CadLib.GraphicsBlock
            Dim t As New CadLib.GraphyRec
            ' Re-reads the beam, because the geometry is needed now. The record t receives the
            ' beam's current component type id in t.type.
            lvar = CadObj.GetObjValue(RealLCNO, SelectFid, t)
            If lvar IsNot Nothing Then lgtype = GetGirderNewType(t.type, Width, height)
            ' A zero type means a query failed or no instance could be created for this paper.
            ' Nothing is changed and the tool returns to selection.
            If lvar Is Nothing OrElse lgtype = 0 Then
                SetInitState()
                CadObj.Repaint(1)
                Exit Sub
            End If
            ' A straight beam is a polyline, and its first two points serve as the endpoints of
            ' the new girder. The old beam is deleted only after the replacement is drawn.
            If TypeOf lvar Is CadLib.PolyLineBlock Then
                DrawGirder(CType(lvar, CadLib.PolyLineBlock).ps(0), CType(lvar, CadLib.PolyLineBlock).ps(1), lgtype)
                Delete(RealLCNO, SelectFid)
            Else
                Dim center As CadLib.PointDouble
                Dim radius As Double
                Dim startang As Double
                Dim EndAng As Double
                radius = ComponentMath.GetRadiusByMbr(lvar.DblMbr)
                center = ComponentMath.GetOriginPtByMbr(lvar.DblMbr)
                ' Both angles are mirrored as 360 minus the stored value and are passed end-first.
                ' For example, StartAng 30 and EndAng 90 give startang 330 and EndAng 270, passed
                ' as (270, 330).
                EndAng = 360 - CType(lvar, CadLib.ArcBlock).EndAng
                startang = 360 - CType(lvar, CadLib.ArcBlock).StartAng

                ' The arc girder takes half the width of the new type. Assigning the Double
                ' quotient to an Integer rounds it, so 250 gives 125 and 125 gives 62.5, which
                ' rounds to 62.
                Dim arcWidth As Integer = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(lgtype))
                arcWidth = arcWidth / 2
                ApendArcGirder(center, radius, EndAng, startang, arcWidth, (lgtype))
                Delete(RealLCNO, SelectFid)
            End If
            ' After a successful resize the tool resets for the next beam and then persists the
            ' drawing.
            SetInitState()
            CadObj.Repaint(1)
            CadObj.Save()
        End If
    End Sub

    ''' <summary>
    ''' A right click is routed as a non-Enter key, so it ends up in ResetState whatever the step.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    ''' <summary>
    ''' Acts only at step 0. Clicks made while a width or height is being entered are ignored.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If stepcount = 0 Then
            CadObj.GetSelectedObj()
            If Not CadObj.SelectFid Is Nothing Then
                Dim fids() As Integer = Nothing
                ' The selection is reduced to beam ids. Anything other than exactly one beam is
                ' refused and the tool resets.
                FilterFid(CadObj.SelectFid, fids)
                If fids Is Nothing OrElse fids.Length <> 1 Then
                    MsgBox("请选择一根梁！", MsgBoxStyle.Information, "算量")
                    CadObj.ClearSelected(True)
                    SetInitState()
                    Exit Sub
                End If
                ' AddSelectObj takes parallel arrays, so one RealLCNO entry is paired with the one
                ' chosen id.
                Dim lcnoarry(0) As Integer
                lcnoarry(0) = RealLCNO
                SelectFid = fids(0)
                AddSelectObj(lcnoarry, fids, False)
                Dim lvar As CadLib.GraphicsBlock
                Dim t As New CadLib.GraphyRec
                lvar = CadObj.GetObjValue(RealLCNO, SelectFid, t)
                Dim tarry() As Integer = Nothing
                ' GetMapInfoSize fills tarry with the width at index 0 and the height at index 1.
                ' The code indexes both without checking the array's length.
                DBOperationClass.GetMapInfoSize(t.type, tarry)
                tWidth = CStr(tarry(0))
                theight = CStr(tarry(1))

                CadObj.SetTipInfo(CadLib.TipType.EditTip, "输入梁宽", tWidth)
                stepcount = 1
                CadObj.Repaint(1)
            Else
                SetInitState()
                CadObj.Repaint(1)
                Exit Sub
            End If

        End If
    End Sub

    ''' <summary>
    ''' Clears the tool state when it is deactivated and repaints so that no prompt or highlight is
    ''' left behind.
    ''' </summary>
    Public Overrides Sub Leave()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Enter accepts the default shown at the current step, mirroring the TextEnter branches but
    ''' using tWidth and theight instead of typed text. Any other key calls ResetState.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If key = VK_RETURN Then
            If stepcount = 1 Then
                ' Converts the default width text back to an Integer. That text came from an
                ' Integer in LeftClick, so the conversion cannot fail here.
                Width = tWidth
                CadObj.SetTipInfo(CadLib.TipType.EditTip, "梁高", theight)
                stepcount = 2
                CadObj.Repaint(1)

            ElseIf stepcount = 2 Then
                height = theight

                Dim lgtype As Integer
                Dim lvar As CadLib.GraphicsBlock
                Dim t As New CadLib.GraphyRec
                lvar = CadObj.GetObjValue(RealLCNO, SelectFid, t)
                If lvar IsNot Nothing Then lgtype = GetGirderNewType(t.type, Width, height)
                If lvar Is Nothing OrElse lgtype = 0 Then
                    SetInitState()
                    CadObj.Repaint(1)
                    Exit Sub
                End If
                If TypeOf lvar Is CadLib.PolyLineBlock Then
                    DrawGirder(CType(lvar, CadLib.PolyLineBlock).ps(0), CType(lvar, CadLib.PolyLineBlock).ps(1), lgtype)
                    Delete(RealLCNO, SelectFid)
                Else
                    Dim center As CadLib.PointDouble
                    Dim radius As Double
                    Dim startang As Double
                    Dim EndAng As Double
                    radius = ComponentMath.GetRadiusByMbr(lvar.DblMbr)
                    center = ComponentMath.GetOriginPtByMbr(lvar.DblMbr)
                    EndAng = 360 - CType(lvar, CadLib.ArcBlock).EndAng
                    startang = 360 - CType(lvar, CadLib.ArcBlock).StartAng

                    Dim arcWidth As Integer = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(lgtype))
                    arcWidth = arcWidth / 2
                    ApendArcGirder(center, radius, EndAng, startang, arcWidth, (lgtype))
                    Delete(RealLCNO, SelectFid)
                End If
                SetInitState()
                CadObj.Repaint(1)
                CadObj.Save()
            End If
        Else
            ResetState()
        End If
    End Sub
    ''' <summary>
    ''' Returns to selection mode. It limits the select tool to the four object groups in CNOArry,
    ''' clears the selection and the trace points, and sets stepcount to 0. Init calls it, every
    ''' abort path calls it, and every successful resize ends with it.
    ''' </summary>
    Private Sub SetInitState()
        CadObj.SetTipInfo(CadLib.TipType.ActiveTip, "请选择梁", "")
        ReDim CNOArry(3)
        CNOArry(0) = RealLCNO
        CNOArry(1) = RealLCNO1
        CNOArry(2) = RealLFCNO
        CNOArry(3) = RealMSCNO
        CadObj.SetTool(CadLib.ToolInfo.NormalSelect, CNOArry, True)
        CadObj.SetCursor(CadLib.CursorType.DefaultCursor)
        stepcount = 0
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        CadObj.Repaint(1)

    End Sub

    ''' <summary>
    ''' Maps the beam's type and the new size to an ins_cpt_item id. It searches pub_cpt_item for
    ''' the same name and the description "width×height", for example "300×600". If there is no
    ''' match, the old definition is copied under the same name. If a match has the same class and
    ''' stored size, it is reused, along with its instance on this paper when one exists. Any other
    ''' match leads to a copy under a fresh name from GetCopyName. The function returns 0 when a
    ''' query fails.
    ''' </summary>
    Private Function GetGirderNewType(ByVal type As Integer, ByVal width As Integer, ByVal heigth As Integer) As Integer
        Dim name, des As String
        Dim pidold As Integer
        name = Func.DBOperationClass.GetNameByType(type)
        des = width & "×" & heigth
        pidold = Func.DBOperationClass.GetPubId(type)
        Dim sql As String = ""
        Dim dset As DataSet = Nothing
        sql = "select id from pub_cpt_item where name=? and descript=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(des)
        ' Zero is the failure value that both callers check before touching the drawing.
        If Not g_db.QueryInterfacePara(sql, dset) Then Return 0
        If dset.Tables(0).Rows.Count = 0 Then
            Dim ipid As Integer
            ' The definition row is created first so that its new id exists before the detail,
            ' param and property rows point to it.
            ipid = CopyPub_cpt_item(pidold, name, des)
            '拷贝公共库表
            Copypub_cpt_item_detail(pidold, ipid)
            CopyPub_cpt_item_param(ipid, width, heigth)
            CopyPub_cpt_item_property(pidold, ipid)
            Return CopyIns_cpt_item(pidold, ipid)
        Else
            Dim name1, nametype As String
            Dim Newid As Integer
            Newid = CInt(dset.Tables(0).Rows(0)("id"))
            name1 = Func.DBOperationClass.GetClassNameByPubid(Newid)
            nametype = Func.DBOperationClass.GetClassName(type)

            ' The name and description alone do not prove a match, so the class and the stored
            ' size are both checked before the row is reused.
            If name1 = nametype Then
                Dim tarry() As Integer = Nothing
                DBOperationClass.GetMapInfoById(Newid, tarry)
                If tarry Is Nothing Then
                    Return 0
                End If
                If tarry.Length <> 2 Then
                    Return 0
                End If
                ' With the same size, an instance already on the current paper is returned
                ' directly. Otherwise one is created from the old type's instance.
                If tarry(0) = width AndAlso tarry(1) = heigth Then
                    sql = "select id from ins_cpt_item where pid=? and pub_id=?"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(CadObj.CurPaper)
                    g_db.SqlParameters.Add(Newid)
                    g_db.QueryInterfacePara(sql, dset)
                    If dset.Tables(0).Rows.Count = 0 Then
                        Return CopyIns_cpt_item(pidold, Newid)
                    Else
                        Return CInt(dset.Tables(0).Rows(0)("id"))
                    End If
                Else
                    ' The stored size differs from the description, so reusing the name would
                    ' clash and a fresh name is generated instead.
                    name = GetCopyName(pidold)
                    Newid = CopyPub_cpt_item(pidold, name, des)
                    '拷贝公共库表
                    Copypub_cpt_item_detail(pidold, Newid)
                    CopyPub_cpt_item_param(Newid, width, heigth)
                    CopyPub_cpt_item_property(pidold, Newid)
                    Return CopyIns_cpt_item(pidold, Newid)
                End If
            End If
            ' Reached only when the matched row belongs to another class. A copy is made under a
            ' fresh name, as in the size-mismatch branch.
            name = GetCopyName(pidold)
            Newid = CopyPub_cpt_item(pidold, name, des)
            Copypub_cpt_item_detail(pidold, Newid)
            CopyPub_cpt_item_param(Newid, width, heigth)
            CopyPub_cpt_item_property(pidold, Newid)
            Return CopyIns_cpt_item(pidold, Newid)
        End If
    End Function

    ''' <summary>
    ''' Builds an unused component name from the name of the source row. Names with a non-numeric
    ''' prefix keep that prefix and get the next free number. All-digit names count upward until no
    ''' row has that exact name. The function returns "" when a query fails or finds no rows.
    ''' </summary>
    Private Function GetCopyName(ByVal id As Integer) As String
        Dim dset As DataSet = Nothing
        Dim sql As String = ""
        Dim name As String
        Dim PreString As String
        sql = "select name from pub_cpt_item where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(sql, dset) Then Return ""
        If dset.Tables(0).Rows.Count = 0 Then Return ""
        PreString = GetPre(CStr(dset.Tables(0).Rows(0)("name")))
        name = CStr(dset.Tables(0).Rows(0)("name")).Replace(PreString, "")
        ' For a prefixed name like "KL3", the prefix is "KL" and the candidate starts at 4.
        ' Each existing "KL" name equal to the candidate bumps it by one. The scan repeats
        ' until a full pass makes no bump, so the row order returned does not matter.
        If Not IsNumeric(PreString) Then
            sql = "select name from pub_cpt_item where name like ?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(PreString & "%")
            If Not g_db.QueryInterfacePara(sql, dset) Then Return ""
            If dset.Tables(0).Rows.Count = 0 Then Return ""
            ' A name without a trailing number, such as "KL", starts numbering at 1. "KL3" starts
            ' at 4.
            Dim iname As Integer = 0
            If Not IsNumeric(name) Then
                iname = 1
            Else
                iname = CInt(name) + 1
            End If
            Dim str As String = ""
            Dim i As Integer = 0
            Dim bumped As Boolean = False
            Do
                i = 0
                bumped = False
                For i = 0 To dset.Tables(0).Rows.Count - 1
                    str = CStr(dset.Tables(0).Rows(i)("name")).Replace(PreString, "")
                    If Not IsNumeric(str) Then Continue For
                    If iname = CInt(str) Then
                        iname += 1
                        bumped = True
                    End If
                Next
            Loop While bumped
            Return PreString & iname
        Else
            ' The whole name is numeric, so for example "12" tries 13, then 14, and so on, with
            ' one query per candidate until a name is unused.
            Dim prenmae As Integer = CInt(PreString)
            Do
                prenmae += 1
                sql = "select id from pub_cpt_item where name=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CStr(prenmae))
                If Not g_db.QueryInterfacePara(sql, dset) Then Return ""
            Loop While dset.Tables(0).Rows.Count > 0
            Return CStr(prenmae)
        End If
    End Function

    ''' <summary>
    ''' Strips trailing digits to get the name's prefix, for example "KL12" gives "KL". An all-digit
    ''' name is returned whole by the first check, and an empty name gives "".
    ''' </summary>
    Private Function GetPre(ByVal name As String) As String
        If IsNumeric(name) Then Return name
        Dim [char] As String = ""
        For i As Integer = 0 To name.Length - 1
            [char] = name.Substring(name.Length - 1, 1)
            If IsNumeric([char]) Then
                name = name.Substring(0, name.Length - 1)
            Else
                Return name
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Copies the definition row: the parent pid and graphytype come from the source row, the order
    ''' is the next one under that parent, and the id is the next id of the table. The values are
    ''' inserted positionally as pid, id, name, descript, graphytype, orderid. The function returns
    ''' 0 if the source row is missing or the query fails.
    ''' </summary>
    Private Function CopyPub_cpt_item(ByVal id As Integer, ByVal name As String, ByVal des As String) As Integer
        Dim dset As DataSet = Nothing
        Dim sql As String = Nothing
        Dim Newid As Integer = 0
        Dim orderid As Integer = 0
        Dim type As Integer = 0
        Dim pid As Integer = 0
        sql = "select pid,graphytype from pub_cpt_item  where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(sql, dset, "查询构件类型表不成功！") Then Return 0
        If dset.Tables(0).Rows.Count = 0 Then Return 0
        pid = dset.Tables(0).Rows(0)("pid")
        type = dset.Tables(0).Rows(0)("graphytype")
        orderid = DBOperationClass.GetNextPub_cpt_itemOrderid(pid)
        Newid = 0

        Newid = DBOperationClass.GetTableNextID("pub_cpt_item")

        sql = "insert into pub_cpt_item values (?,?,?,?,?,?) "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(Newid)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(des)
        g_db.SqlParameters.Add(type)
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(sql, True, "新增出错")
        If Not dset Is Nothing Then
            dset.Dispose()
            dset = Nothing
        End If
        Return Newid
    End Function

    ''' <summary>
    ''' Copies each property row of the old definition to the new one with a fresh id, keeping the
    ''' name, value and Reid.
    ''' </summary>
    Private Sub CopyPub_cpt_item_property(ByVal oldpid As Integer, ByVal newPid As Integer)
        Dim sql As String = Nothing
        Dim dset As DataSet = Nothing
        Dim Newid As Integer = 0
        sql = "select * from pub_cpt_item_property where  pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(oldpid)
        If Not g_db.QueryInterfacePara(sql, dset, "查询构件实例公共数据表不成功！") Then Return
        If dset.Tables(0).Rows.Count = 0 Then Return
        Newid = 0
        For i As Integer = 0 To dset.Tables(0).Rows.Count - 1
            sql = "insert into pub_cpt_item_property values(?,?,?,?,?)"
            Newid = DBOperationClass.GetTableNextID("pub_cpt_item_property")
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(newPid)
            g_db.SqlParameters.Add(Newid)
            g_db.SqlParameters.Add(dset.Tables(0).Rows(i)("name"))
            g_db.SqlParameters.Add(dset.Tables(0).Rows(i)("value"))
            g_db.SqlParameters.Add(dset.Tables(0).Rows(i)("Reid"))
            g_db.ExecSQLPara(sql, True, "公共出错")
        Next
        If Not dset Is Nothing Then
            dset.Dispose()
            dset = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Writes the new size as two parameter rows for the definition: index 1 holds the width and
    ''' index 2 holds the height.
    ''' </summary>
    Private Sub CopyPub_cpt_item_param(ByVal pid As Integer, ByVal width As Integer, ByVal height As Integer)
        Dim sql As String = Nothing
        sql = "insert into pub_cpt_item_param values(?,?,?) "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(1)
        g_db.SqlParameters.Add(width)
        g_db.ExecSQLPara(sql, True)
        sql = "insert into pub_cpt_item_param values(?,?,?) "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(2)
        g_db.SqlParameters.Add(height)
        g_db.ExecSQLPara(sql, True)
    End Sub

    ''' <summary>
    ''' Copies the detail rows to the new definition with new ids, so each row's parent link is
    ''' rebuilt. A "清单" row starts a group with an empty parent, and its new id is remembered. A
    ''' "措施" row keeps its original parent_id. Any other row gets the last remembered group id, so
    ''' it must come after its group row, and a row before any group row gets "0".
    ''' </summary>
    Private Sub Copypub_cpt_item_detail(ByVal oldpid As Integer, ByVal newpid As Integer)
        Dim sql As String = Nothing
        Dim dset As DataSet = Nothing
        Dim dsettemp As DataSet = Nothing
        Dim Newid As Integer = 0
        sql = "select * from pub_cpt_item_detail where  pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(oldpid)
        If Not g_db.QueryInterfacePara(sql, dset) Then Return
        If dset.Tables(0).Rows.Count = 0 Then Return
        Newid = 0
        For i As Integer = 0 To dset.Tables(0).Rows.Count - 1
            Dim tid As Integer = DBOperationClass.GetNextDetailid
            Dim tparid As String = Nothing
            If CStr(dset.Tables(0).Rows(i)("property")) = "措施" Then
                tparid = CStr(dset.Tables(0).Rows(i)("parent_id"))
            ElseIf CStr(dset.Tables(0).Rows(i)("property")) = "清单" Then
                tparid = ""
                Newid = tid
            Else
                tparid = CStr(Newid)
            End If
            sql = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?) "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(tid)
            g_db.SqlParameters.Add(newpid)
            g_db.SqlParameters.Add(tparid)
            g_db.SqlParameters.Add(dset.Tables(0).Rows(i)("qd_no"))
            g_db.SqlParameters.Add(dset.Tables(0).Rows(i)("qd_name"))
            g_db.SqlParameters.Add(dset.Tables(0).Rows(i)("qd_dw"))
            g_db.SqlParameters.Add(dset.Tables(0).Rows(i)("countitem"))
            g_db.SqlParameters.Add(dset.Tables(0).Rows(i)("property"))
            g_db.SqlParameters.Add(dset.Tables(0).Rows(i)("AddStr"))
            g_db.SqlParameters.Add(dset.Tables(0).Rows(i)("calcrule"))
            g_db.SqlParameters.Add(dset.Tables(0).Rows(i)("express"))

            g_db.ExecSQLPara(sql, True)


            ' The extra rows belong to the old detail, keyed by its first column. They are
            ' re-inserted under the new detail id tid, copying only columns 2 and 3.
            sql = "select * from ins_cpt_item_detail_add a where a.pid =? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(dset.Tables(0).Rows(i)(0))

            If Not g_db.QueryInterfacePara(sql, dsettemp) Then Continue For
            If dsettemp.Tables(0).Rows.Count = 0 Then
                Continue For
            End If
            For j As Integer = 0 To dsettemp.Tables(0).Rows.Count - 1
                Dim itemp As Integer
                itemp = 0
                itemp = Func.DBOperationClass.GetTableNextID("ins_cpt_item_detail_add")
                sql = "insert into ins_cpt_item_detail_add values(?,?,?,?) "
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(tid)
                g_db.SqlParameters.Add(itemp)
                g_db.SqlParameters.Add(dsettemp.Tables(0).Rows(j)(2))
                g_db.SqlParameters.Add(dsettemp.Tables(0).Rows(j)(3))
                g_db.ExecSQLPara(sql, True)
            Next

        Next
        If Not dset Is Nothing Then
            dset.Dispose()
            dset = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Creates an instance of the new definition on the current paper by cloning the instance of
    ''' the old definition there. If that old instance is missing, the function returns 0, which
    ''' makes the caller abort. Otherwise it inserts the instance row, copies the property rows in
    ''' id order, and returns the new instance id.
    ''' </summary>
    Private Function CopyIns_cpt_item(ByVal oldpubId As Integer, ByVal newpubid As Integer) As Integer
        Dim dset As DataSet = Nothing
        Dim sql As String = "select id from ins_cpt_item where pub_id=? and pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(oldpubId)
        g_db.SqlParameters.Add(CadObj.CurPaper)
        g_db.QueryInterfacePara(sql, dset)
        If dset.Tables(0).Rows.Count = 0 OrElse Convert.IsDBNull(dset.Tables(0).Rows(0)(0)) Then Return 0
        sql = "insert into ins_cpt_item values(?,?,?,?)"
        Dim newid As Integer = 0
        g_db.SqlParameters.Clear()
        newid = Func.DBOperationClass.GetNextins_cpt_item()
        Dim orderid As Integer = Func.DBOperationClass.GetNextins_cpt_itemOrderid(CadObj.CurPaper, newpubid)
        g_db.SqlParameters.Add(newid)
        g_db.SqlParameters.Add(CadObj.CurPaper)
        g_db.SqlParameters.Add(newpubid)
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(sql, True, "插入构件实例失败！")
        ' Old instance id, read from the first query before dset is reused for the property query.
        Dim id As Integer = dset.Tables(0).Rows(0)(0)
        sql = "select name,value from ins_cpt_item_property where pid=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.QueryInterfacePara(sql, dset)
        sql = "insert into ins_cpt_item_property values(?,?,?,?)"
        Dim nid As Integer = 0
        For i As Integer = 0 To dset.Tables(0).Rows.Count - 1
            nid = 0
            nid = Func.DBOperationClass.GetNextIns_cpt_item_propertyid()
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(newid)
            g_db.SqlParameters.Add(nid)
            g_db.SqlParameters.Add(dset.Tables(0).Rows(i)("name"))
            g_db.SqlParameters.Add(dset.Tables(0).Rows(i)("value"))
            g_db.ExecSQLPara(sql, True, "错误")
        Next
        Return newid
    End Function
    Private Sub Loadcpt_item()

    End Sub

End Class
