' Interactive tool that changes the width and height of one selected foundation girder, stores a
' matching component definition in the database and redraws the girder with it. A left click
' selects a single girder and shows its current width as a default. The width and then the height
' come either from typed text (TextEnter) or from the defaults on Enter (KeyPress), and stepcount
' records which of the two is awaited. With both known, GetGirderNewType finds or creates a
' pub_cpt_item definition described as width×height, plus an ins_cpt_item instance on the current
' paper, copying from the girder's original definition. The old shape is then replaced by a
' straight or arc girder carrying that instance id, and the drawing is saved.
Imports CadLib
Imports System.Windows.Forms
Imports Func
Imports Func.DBOperationClass
Public Class JCLSizeClass
    Inherits DrawJCLClass


    ''' <summary>
    ''' Set to 1 when a girder is picked and to 2 once the width is accepted; TextEnter and KeyPress
    ''' branch on it.
    ''' </summary>
    Dim stepcount As Int32 = 0
    ''' <summary>
    ''' Feature id of the picked girder on layer RealJCLCNO, read again at step 2 to fetch its shape
    ''' and record.
    ''' </summary>
    Dim SelectFid As Int32 = 0

    ''' <summary>
    ''' Width and height entered or accepted by the user, later joined as "width×height" to find or
    ''' build the definition.
    ''' </summary>
    Dim Width As Int32 = 0
    Dim height As Int32 = 0

    ''' <summary>
    ''' Current size of the picked girder as text. It is shown as the default in the prompts and is
    ''' used by Enter when nothing is typed.
    ''' </summary>
    Dim tWidth As String = ""
    Dim theight As String = ""
#Region "外部接口"
    ''' <summary>
    ''' Activating the tool only puts the view into girder selection mode.
    ''' </summary>
    Public Overrides Sub Init()
        SetInitState()
    End Sub

    ''' <summary>
    ''' Value1 is the width at step 1 and the height at step 2; Value2 is not read. Non-numeric
    ''' input keeps the current step, so the user can type again.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If stepcount = 1 Then
            If IsNumeric(Value1) = False Then
                MsgBox("输入数字")
                Exit Sub
            End If

            ' IsNumeric accepts decimals and CInt rounds them, so "250.6" becomes 251.
            Width = CInt(Value1)


            ' Moving to step 2 prompts for the height, pre-filled with the girder's current
            ' height.
            CadObj.SetTipInfo(TipType.AUXInfo, "梁高", theight)
            stepcount = 2
            CadObj.Repaint()
        ElseIf stepcount = 2 Then
            If IsNumeric(Value1) = False Then
                MsgBox("输入数字")
                Exit Sub
            End If
            height = CInt(Value1)
            ' 取原来的宽度
            Dim type As Integer
            Dim blockorig As GraphicsBlock
            Dim bor As New GraphyRec
            ' The girder is read again here rather than kept from LeftClick. bor receives its
            ' record, whose type is the component id that the new one is derived from.
            blockorig = CadObj.GetObjValue(RealJCLCNO, SelectFid, bor)
            ' type stays 0 when the block is missing, and GetGirderNewType also returns 0 on
            ' failure, so one check covers both cases and returns to selection.
            If blockorig IsNot Nothing Then type = GetGirderNewType(bor.type, Width, height)
            If blockorig Is Nothing OrElse type = 0 Then
                SetInitState()
                CadObj.Repaint()
                Exit Sub
            End If
            ' Any block that is not a polyline is cast to ArcBlock.
            If TypeOf blockorig Is PolyLineBlock Then
                ' A straight girder is redrawn between the first two polyline points with the new
                ' type. The old feature is deleted only after the new one has been drawn from its
                ' data.
                DrawGirder(DirectCast(blockorig, PolyLineBlock).ps(0), DirectCast(blockorig, PolyLineBlock).ps(1), type)
                Delete(RealJCLCNO, SelectFid)
            Else
                Dim startAng As Double
                Dim endAng As Double
                Dim radius As Double
                Dim ptInfo As PointDouble
                ' For an arc, the centre and radius come from the bounding rectangle DblMbr.
                radius = Func.ComponentMath.GetRadiusByMbr(blockorig.DblMbr)
                ptInfo = Func.ComponentMath.GetOriginPtByMbr(blockorig.DblMbr)
                ' Each angle is mirrored as 360 minus it, and the mirrored end angle goes in the
                ' first angle slot; StartAng 30 and EndAng 90 give 330 and 270, passed as 270 then
                ' 330.
                endAng = 360 - DirectCast(blockorig, ArcBlock).EndAng
                startAng = 360 - DirectCast(blockorig, ArcBlock).StartAng
                ' The width of the new type is halved before being passed on; CInt rounds half to
                ' even, so 301 gives 150 and 303 gives 152.
                Dim orignWidth As Int32 = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(type))
                orignWidth = CInt(orignWidth / 2)
                ApendArcGirder(ptInfo, radius, endAng, startAng, orignWidth, type)
                Delete(RealJCLCNO, SelectFid)

            End If
            ' After the replacement the tool returns to selection, and Save persists the drawing.
            SetInitState()
            CadObj.Repaint()
            CadObj.Save()
        End If
    End Sub

    ''' <summary>
    ''' A right click goes through KeyPress with key 0, which is not VK_RETURN, so it takes the
    ''' ResetState branch.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        If CadObj.SelectFid Is Nothing = False Then
            Dim cnoArr As Int32()
            Dim blockorig As GraphicsBlock
            Dim bor As GraphyRec
            bor = New GraphyRec
            Dim recType() As Integer
            Dim boundry As Int32() = Nothing
            ' FilterFid reduces the selection to girder feature ids in boundry; more than one is
            ' rejected with a message and selection starts over.
            Call FilterFid(CadObj.SelectFid, boundry)
            If boundry.Length > 1 Then
                MsgBox("请选择一条梁！")
                CadObj.ClearSelected()
                SetInitState()
                Exit Sub
            End If
            ' Only the chosen girder is highlighted, on layer RealJCLCNO.
            ReDim cnoArr(0)
            cnoArr(0) = RealJCLCNO
            SelectFid = boundry(0)
            AddSelectObj(cnoArr, boundry)

            blockorig = CadObj.GetObjValue(RealJCLCNO, SelectFid, bor)
            recType = Nothing
            ' GetMapInfoSize fills recType with the size of the girder's type, width first and
            ' then height; both are kept as text defaults.
            DBOperationClass.GetMapInfoSize(bor.type, recType)
            tWidth = recType(0)
            theight = recType(1)
            ' Step 1 begins with the width prompt pre-filled.
            CadObj.SetTipInfo(TipType.AUXInfo, "梁宽", tWidth)
            stepcount = 1
            CadObj.Repaint()

        Else
            ' A click that selects nothing restarts selection.
            SetInitState()
            CadObj.Repaint()
        End If
    End Sub

    Public Overrides Sub Leave()
        ClearState()
        CadObj.Repaint()
    End Sub

    ''' <summary>
    ''' Enter accepts tWidth or theight for the current step, then follows the same replacement path
    ''' as TextEnter; any other key calls ResetState.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If key = VK_RETURN Then
            If stepcount = 1 Then
                ' At step 1, Enter keeps the current width and the height prompt is shown next.
                Width = CInt(tWidth)
                CadObj.SetTipInfo(TipType.AUXInfo, "梁高", theight)
                stepcount = 2
                CadObj.Repaint()
            ElseIf stepcount = 2 Then
                ' Width may already hold a typed value from step 1, so typing 400 for the width
                ' and pressing Enter here gives 400×current height.
                height = CInt(theight)
                ' 取原来的宽度
                Dim type As Integer
                Dim blockorig As GraphicsBlock
                Dim bor As New GraphyRec
                blockorig = CadObj.GetObjValue(RealJCLCNO, SelectFid, bor)
                If blockorig IsNot Nothing Then type = GetGirderNewType(bor.type, Width, height)
                If blockorig Is Nothing OrElse type = 0 Then
                    SetInitState()
                    CadObj.Repaint()
                    Exit Sub
                End If
                If TypeOf blockorig Is PolyLineBlock Then
                    DrawGirder(DirectCast(blockorig, PolyLineBlock).ps(0), DirectCast(blockorig, PolyLineBlock).ps(1), type)
                    Delete(RealJCLCNO, SelectFid)
                Else
                    Dim startAng As Double
                    Dim endAng As Double
                    Dim radius As Double
                    Dim ptInfo As PointDouble
                    radius = Func.ComponentMath.GetRadiusByMbr(blockorig.DblMbr)
                    ptInfo = Func.ComponentMath.GetOriginPtByMbr(blockorig.DblMbr)
                    endAng = 360 - DirectCast(blockorig, ArcBlock).EndAng
                    startAng = 360 - DirectCast(blockorig, ArcBlock).StartAng
                    Dim orignWidth As Int32 = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(type))
                    orignWidth = CInt(orignWidth / 2)
                    ApendArcGirder(ptInfo, radius, endAng, startAng, orignWidth, type)
                    Delete(RealJCLCNO, SelectFid)

                End If
                SetInitState()
                CadObj.Repaint()
                CadObj.Save()
            End If

        Else
            ResetState()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Restricts the select tool to the four girder layers in CNOArry, resets trace points and
    ''' clears any selection.
    ''' </summary>
    Private Sub SetInitState()
        CadObj.SetTipInfo(TipType.Info, "请选择基础梁", "")

        ReDim CNOArry(3)
        CNOArry(0) = RealJCLCNO
        CNOArry(1) = RealJCLCNO1
        CNOArry(2) = RealJCLFCNO
        CNOArry(3) = RealJCLMSCNO
        CadObj.SetTool(CadLib.ToolInfo.SELECT, CNOArry, True)
        CadObj.SetCursor(CursorType.Auto)
        CadObj.ResetTracePS()
        CadObj.ClearSelected()
        CadObj.Repaint()
    End Sub
    ''' <summary>
    ''' Returns the ins_cpt_item id of a girder of the same component as type, sized
    ''' girderWidth×heigth on the current paper, or 0 when the first query or a copy fails. An
    ''' existing definition is reused where it matches; otherwise one is copied.
    ''' </summary>
    Private Function GetGirderNewType(ByVal type As Int32, ByVal girderWidth As Int32, ByVal heigth As Integer) As Int32
        Dim Cname, des As String


        ' The match uses the original's name plus descript "width×height"; 300 and 600 give
        ' "300×600".
        Cname = GetNameByType(type)
        des = girderWidth & "×" & heigth
        Dim pubid As Integer = GetPubId(type)
        Dim ds As DataSet = Nothing
        Dim sql As String = "select id from pub_cpt_item where name=? and descript=?"

        ' g_db.SqlParameters is shared by every query in this class, so it is cleared and refilled
        ' in the order of the ? placeholders each time.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Cname)
        g_db.SqlParameters.Add(des)
        Dim res As Boolean = g_db.QueryInterfacePara(sql, ds)
        If res = False Then Return 0
        ' When no definition has this name and size, the original is copied under the same name
        ' with the new descript. Its details, the two size params and its properties follow, and
        ' an instance is created on the current paper.
        If ds.Tables(0).Rows.Count = 0 Then
            Dim newpubid As Int32
            newpubid = CopyPub_cpt_item(pubid, Cname, des)
            Copypub_cpt_item_detail(pubid, newpubid)
            CopyPub_cpt_item_param(newpubid, girderWidth, heigth)
            CopyPub_cpt_item_property(pubid, newpubid)
            Return CopyIns_cpt_item(pubid, newpubid)
        Else
            Dim searchpubid As Integer = CInt(ds.Tables(0).Rows(0)("id"))
            Dim pubclassname As String = GetClassNameByPubid(searchpubid)
            Dim orgclassname As String = GetClassName(type)
            ' A matching definition is reused only if it has the same class as the original and
            ' its stored size is exactly two values equal to the request.
            If pubclassname = orgclassname Then
                Dim size As Int32() = Nothing
                Dim newpubid As Int32
                GetMapInfoById(searchpubid, size)
                If size Is Nothing Then Return 0
                If size.Length <> 2 Then Return 0

                If size(0) = girderWidth AndAlso size(1) = heigth Then

                    ' Reuses that definition's instance on the current paper, or creates one
                    ' copying the properties of the original's instance.
                    sql = "select id from ins_cpt_item where pid=? and pub_id=?"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(CadObj.CurPaper)
                    g_db.SqlParameters.Add(searchpubid)
                    g_db.QueryInterfacePara(sql, ds)

                    If ds.Tables(0).Rows.Count = 0 Then
                        newpubid = CopyIns_cpt_item(pubid, searchpubid)
                    Else
                        newpubid = CInt(ds.Tables(0).Rows(0)("id"))
                    End If

                    Return newpubid
                Else
                    ' Otherwise a new name is derived from the original's name, so the copy does
                    ' not share the existing definition's name.
                    Cname = GetCopyName(pubid)
                    searchpubid = CopyPub_cpt_item(pubid, Cname, des)
                    Copypub_cpt_item_detail(pubid, searchpubid)
                    CopyPub_cpt_item_param(searchpubid, girderWidth, heigth)
                    CopyPub_cpt_item_property(pubid, searchpubid)
                    Return CopyIns_cpt_item(pubid, searchpubid)
                End If
            Else
                ' A class mismatch also leads to a copy under a newly generated name.
                Cname = GetCopyName(pubid)
                searchpubid = CopyPub_cpt_item(pubid, Cname, des)
                Copypub_cpt_item_detail(pubid, searchpubid)
                CopyPub_cpt_item_param(searchpubid, girderWidth, heigth)
                CopyPub_cpt_item_property(pubid, searchpubid)
                Return CopyIns_cpt_item(pubid, searchpubid)
            End If
        End If

    End Function
    ''' <summary>
    ''' Builds an unused name from the name of definition id by raising its trailing number. Returns
    ''' "" if that definition cannot be read or a query fails.
    ''' </summary>
    Private Function GetCopyName(ByVal id As Int32) As String
        Dim name As String
        Dim argname As String
        Dim ds As DataSet = Nothing
        Dim sql As String = ""
        sql = "select name from pub_cpt_item where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If g_db.QueryInterfacePara(sql, ds) = False Then Return ""
        If ds.Tables(0).Rows.Count = 0 Then Return ""

        ' argname is the name without trailing digits and name is what remains after removing it;
        ' "DL3" splits into "DL" and "3".
        argname = GetPre(ds.Tables(0).Rows(0)("name"))
        name = CType(ds.Tables(0).Rows(0)("name"), String).Replace(argname, "")
        If IsNumeric(argname) = False Then
            '如果前面不是数字
            sql = "select name from pub_cpt_item where name like ?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(argname & "%")
            If g_db.QueryInterfacePara(sql, ds) = False Then Return ""
            If ds.Tables(0).Rows.Count = 0 Then Return ""
            Dim i As Int32 = 0
            ' With no numeric suffix the count starts at 1; otherwise it starts one above the
            ' current suffix.
            If IsNumeric(name) = False Then
                i = 1
            Else
                i = CInt(name) + 1


            End If
            Dim tempName As String
            tempName = ""
            Dim m As Int32
            Dim found As Boolean
            ' Passes repeat until a full pass finds no row with suffix i, because the rows come in
            ' no set order. Starting at 4 with rows DL3, DL5, DL4, pass one ends at 5 and pass two
            ' at 6, so the result is "DL6".
            Do
                found = False
                m = 0
                For m = 0 To ds.Tables(0).Rows.Count - 1
                    tempName = CType(ds.Tables(0).Rows(m)("name"), String).Replace(argname, "")
                    If IsNumeric(tempName) = True Then
                        If i = CInt(tempName) Then
                            i = i + 1
                            found = True
                        End If

                    End If
                Next
            Loop While found
            Return argname & i

        Else
            ' A fully numeric name is raised by one, querying each candidate until no definition
            ' has that exact name; "12" tries "13", then "14" if "13" exists.
            Dim i As Int32 = CInt(argname)
            Do
                i = i + 1
                sql = "select id from pub_cpt_item where name=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CStr(i))
                If g_db.QueryInterfacePara(sql, ds) = False Then Return ""
            Loop While ds.Tables(0).Rows.Count > 0
            Return CStr(i)

            ' 如果前面是数字
        End If
    End Function
    ''' <summary>
    ''' Strips trailing numeric characters one at a time, so "KL12" gives "KL". A fully numeric name
    ''' is returned whole, and "" is returned if every character was stripped.
    ''' </summary>
    Private Function GetPre(ByVal name As String) As String
        If IsNumeric(name) = True Then Return name
        Dim strtemp As String = ""
        For i As Int32 = 0 To name.Length - 1
            strtemp = name.Substring(name.Length - 1, 1)
            If IsNumeric(strtemp) = True Then
                name = name.Substring(0, name.Length - 1)
            Else
                Return name
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Inserts a pub_cpt_item row copying the source's pid and graphytype, with the given name and
    ''' descript, the next order number under that pid and the next table id. Returns the new id, or
    ''' 0 (Nothing as Int32) if the source row cannot be read.
    ''' </summary>
    Private Function CopyPub_cpt_item(ByVal id As Int32, ByVal name As String, ByVal des As String) As Int32
        Dim ds As DataSet = Nothing
        Dim graphytype As Int32
        Dim pubid As Int32
        Dim nextid As Int32
        Dim sql As String = Nothing

        sql = "select pid,graphytype from pub_cpt_item  where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If g_db.QueryInterfacePara(sql, ds, "查询构件类型表不成功！") = False Then Return Nothing
        If ds.Tables(0).Rows.Count = 0 Then Return Nothing
        pubid = CType(ds.Tables(0).Rows(0)("pid"), Int32)
        graphytype = CType(ds.Tables(0).Rows(0)("graphytype"), Int32)
        Dim orderid As Integer = DBOperationClass.GetNextPub_cpt_itemOrderid(pubid)
        nextid = 0
        nextid = Func.DBOperationClass.GetTableNextID("pub_cpt_item")
        ' Values are bound in column order: pid, id, name, descript, graphytype, order.
        sql = "insert into pub_cpt_item values (?,?,?,?,?,?) "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubid)
        g_db.SqlParameters.Add(nextid)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(des)
        g_db.SqlParameters.Add(graphytype)
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(sql, True, "新增出错", CommandType.Text)
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        Return nextid
    End Function
    ''' <summary>
    ''' Copies each property row of the old definition to the new one with fresh ids, keeping name,
    ''' value and Reid.
    ''' </summary>
    Private Sub CopyPub_cpt_item_property(ByVal oldpid As Int32, ByVal newPid As Integer)
        Dim sql As String = Nothing
        Dim ds As DataSet = Nothing
        sql = "select * from pub_cpt_item_property where  pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(oldpid)
        If g_db.QueryInterfacePara(sql, ds, "查询构件实例公共数据表不成功！") = False Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return
        Dim id As Integer = 0
        For i = 0 To ds.Tables(0).Rows.Count - 1
            sql = "insert into pub_cpt_item_property values(?,?,?,?,?)"
            id = GetTableNextID("pub_cpt_item_property")
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(newPid)
            g_db.SqlParameters.Add(id)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("name"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("value"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("Reid"))
            g_db.ExecSQLPara(sql, True, "公共出错", CommandType.Text)
        Next
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Stores the size as two param rows of the definition, index 1 holding the width and index 2
    ''' the height.
    ''' </summary>
    Private Sub CopyPub_cpt_item_param(ByVal pid As Int32, ByVal girderWidth As Int32, ByVal height As Int32)
        Dim sql As String = Nothing
        sql = "insert into pub_cpt_item_param values(?,?,?) "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(1)
        g_db.SqlParameters.Add(girderWidth)
        g_db.ExecSQLPara(sql, True, "")
        sql = "insert into pub_cpt_item_param values(?,?,?) "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(2)
        g_db.SqlParameters.Add(height)
        g_db.ExecSQLPara(sql, True, "")
    End Sub
    ''' <summary>
    ''' Copies each detail row of the old definition to the new one with new ids and rebuilds the
    ''' parent links. It also copies the ins_cpt_item_detail_add rows attached to each old detail.
    ''' </summary>
    Private Sub Copypub_cpt_item_detail(ByVal oldpid As Int32, ByVal newpid As Int32)
        Dim sql As String = Nothing
        Dim ds As DataSet = Nothing
        Dim dsadjust As DataSet = Nothing
        sql = "select * from pub_cpt_item_detail where  pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(oldpid)
        If g_db.QueryInterfacePara(sql, ds) = False Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return
        ' qdid holds the new id of the latest 清单 row. Other rows that are not 措施 are parented to
        ' it, so they must follow their 清单 row in the result; any row before the first 清单 row gets
        ' "0".
        Dim qdid As Int32 = 0

        For i As Int32 = 0 To ds.Tables(0).Rows.Count - 1


            Dim rid As Int32 = DBOperationClass.GetNextDetailid()
            Dim stmp As String = Nothing
            ' 措施 rows keep their original parent_id.
            If CStr(ds.Tables(0).Rows(i)("property")) = "措施" Then
                stmp = ds.Tables(0).Rows(i)("parent_id")
            ElseIf CStr(ds.Tables(0).Rows(i)("property")) = "清单" Then
                stmp = ""
                qdid = rid
            Else
                stmp = CStr(qdid)
            End If
            sql = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?) "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(rid)
            g_db.SqlParameters.Add(newpid)
            g_db.SqlParameters.Add(stmp)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("qd_no"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("qd_name"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("qd_dw"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("countitem"))

            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("property"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("AddStr"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("calcrule"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("express"))

            g_db.ExecSQLPara(sql, True)
            ' Column 0 of the detail row is its old id, which keys its add rows; each is copied
            ' under the new rid with its columns 2 and 3. A failed or empty query skips only this
            ' detail's add rows.
            sql = "select * from ins_cpt_item_detail_add a where a.pid =? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)(0))
            If g_db.QueryInterfacePara(sql, dsadjust) = False Then Continue For
            If dsadjust.Tables(0).Rows.Count = 0 Then Continue For
            For j As Integer = 0 To dsadjust.Tables(0).Rows.Count - 1
                Dim tempid As Integer = Nothing
                tempid = DBOperationClass.GetTableNextID("ins_cpt_item_detail_add")
                sql = "insert into ins_cpt_item_detail_add values(?,?,?,?) "
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(rid)
                g_db.SqlParameters.Add(tempid)
                g_db.SqlParameters.Add(dsadjust.Tables(0).Rows(j)(2))
                g_db.SqlParameters.Add(dsadjust.Tables(0).Rows(j)(3))
                g_db.ExecSQLPara(sql, True)
            Next
        Next
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub



    ''' <summary>
    ''' Creates an instance of newpubid on the current paper with the next instance id and order. It
    ''' then copies, in id order, the name/value property rows of the oldpubId instance on that
    ''' paper. Returns the new id, or 0 with nothing inserted when oldpubId has no instance there.
    ''' </summary>
    Private Function CopyIns_cpt_item(ByVal oldpubId As Int32, ByVal newpubid As Int32) As Int32
        Dim ds As DataSet = Nothing
        Dim sql As String = "select id from ins_cpt_item where pub_id=? and pid=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(oldpubId)
        g_db.SqlParameters.Add(CadObj.CurPaper)
        g_db.QueryInterfacePara(sql, ds)
        If ds.Tables(0).Rows.Count = 0 OrElse Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then Return 0



        sql = "insert into ins_cpt_item values(?,?,?,?)"
        g_db.SqlParameters.Clear()
        Dim insid As Integer = Func.DBOperationClass.GetNextins_cpt_item()
        Dim insOrderid As Int32 = Func.DBOperationClass.GetNextins_cpt_itemOrderid(CadObj.CurPaper, newpubid)
        g_db.SqlParameters.Add(insid)
        g_db.SqlParameters.Add(CadObj.CurPaper)
        g_db.SqlParameters.Add(newpubid)
        g_db.SqlParameters.Add(insOrderid)
        g_db.ExecSQLPara(sql, True, "插入构件实例失败！")
        ' The original instance id is read from ds before the property query below refills ds, so
        ' this line must stay ahead of that query.
        Dim orgInsid As Int32 = ds.Tables(0).Rows(0)(0)
        sql = "select name,value from ins_cpt_item_property where pid=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(orgInsid)
        g_db.QueryInterfacePara(sql, ds)
        sql = "insert into ins_cpt_item_property values(?,?,?,?)"
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim tempid As Integer = 0
            tempid = Func.DBOperationClass.GetNextIns_cpt_item_propertyid()
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(insid)
            g_db.SqlParameters.Add(tempid)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("name"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("value"))
            g_db.ExecSQLPara(sql, True, "错误")
        Next

        Return insid
    End Function
    Private Sub Loadcpt_item()
    End Sub

End Class
