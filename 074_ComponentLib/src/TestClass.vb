' A canvas tool that marks the members attached at both ends of a selected girder. A left click
' runs GirderKD, which maps the first selected object to the girder layer and asks GetKDGirders
' for the type ids of the objects found at its two ends. GirderKD then draws a captioned line or
' arc on the temporary layer for every girder-layer object of those types. GetKDGirders uses
' GetSameNamefid's database lookup to find sibling types. It draws the parallel objects of those
' types into a scratch layer, runs Func.CloseClass on that layer, collects the types at each end,
' and deletes the scratch layer. Right click and Leave remove the temporary drawing, and Init sets
' the tool back to selection.
Imports CadLib
Imports Func
Public Class TestClass
    Inherits BaseComponet

    ''' <summary>
    ''' Names the temporary layer first, then wipes anything drawn on it, then puts the canvas back
    ''' into select mode with a prompt.
    ''' </summary>
    Public Overrides Sub Init()
        Call InitLayer("临时图层")
        Call Me.DeleteTempDrawing()
        Call Me.SetInitState()
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
    End Sub
    ''' <summary>
    ''' Cancels by removing the temporary drawing and routing through KeyPress(0), so it reaches the
    ''' same ResetState call as a key press; ret is left untouched.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Me.DeleteTempDrawing()
        Me.KeyPress(0)
    End Sub
    ''' <summary>
    ''' Every left click recomputes from the current selection; the click coordinates and ret are
    ''' not used.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Call GirderKD()
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        Call Me.ResetState()
    End Sub
    ''' <summary>
    ''' Unlike a right click, this calls ClearState rather than ResetState and forces a repaint
    ''' afterwards.
    ''' </summary>
    Public Overrides Sub Leave()

        Call Me.DeleteTempDrawing()

        Call Me.ClearState()
        CadObj.Repaint(1)
    End Sub
    Private Sub CalBoardGJ()
        Dim minx, miny, maxx, maxy As Double
        Dim fid As Integer
        Dim fno As Integer
        CadObj.GetSelectedObj()
        If CadObj.SelectFno Is Nothing Then Exit Sub

        ' Only the first selected item is used; Swalefno maps its layer to the corresponding PBCNO
        ' layer.
        Dim pbfno As Integer = Func.LayerObjectClass.Swalefno(CadObj.SelectFno(0), BoardClass.PBCNO) '板边层
        Dim objs() As GraphicsBlock = Nothing
        Call CalgjObjs(pbfno, CadObj.SelectFid(0), 50, 1, objs)
        Dim tepfno As Integer = CadObj.GetRealFno(BaseComponet.TCNO)
        For i As Integer = 0 To objs.Length - 1
            Dim frec As New GraphyRec
            ' Each added piece gets a fresh id from ProjFid.NextVal and a 1-based caption, so the
            ' third piece is captioned 3.
            frec.fid = ProjFid.NextVal
            frec.caption = i + 1
            Dim grec As New GraphyRec
            Dim gjobj As GraphicsBlock = objs(i)
            Call Me.AddGraphy(gjobj, tepfno, frec)
        Next

        CadObj.Repaint(1)

    End Sub
    '求最小的构件
    Private Sub CalgjObjs(ByVal fno As Integer, ByVal fid As Integer, ByVal BJ As Integer, ByVal xl As Double, ByRef Objs() As GraphicsBlock)
        Dim inObj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        ' With BJ 50 and xl 1, as passed by CalBoardGJ, Gap is 50.
        Dim Gap As Double = BJ / xl '每个线段切分数，2边加起来
        '得到外多边形
        Dim earllyObjs() As CadLib.GraphicsBlock = Nothing
        Dim psArr As CadLib.PointDouble() = Nothing
        ' A polyline's points are taken directly; any other shape gets its point array built by
        ' UnionTransPs.
        If TypeOf inObj Is CadLib.PolyLineBlock Then
            psArr = DirectCast(inObj, CadLib.PolyLineBlock).ps
        Else
            Func.LayerObjectClass.UnionTransPs(inObj, psArr)
        End If
        Dim rinfo() As TreeInfo = Nothing
        Dim rparams() As List(Of Integer) = Nothing
        Dim refids() As Integer = Nothing
    End Sub
    'zz:箍筋形成的环
    'griderObj:整个构件的环，不是箍筋形成的
    'pfno:当前方框所在的fno  zz与griderObj应该在同一图层
    Private Sub GetGirderZZ(ByVal obj As CadLib.GraphicsBlock, ByVal pfno As Integer, ByRef griderKDObjs() As CadLib.GraphicsBlock, ByRef refids() As Integer)


        ' Collects the pfno objects inside obj's bounding rectangle and overlaps each one with
        ' obj. The overlaps are stored as object/fid pairs, which OrderObjParam then orders.
        Dim fids() As Integer
        Dim mbr As CadLib.MBRVar = Nothing
        Func.LayerObjectClass.GetMbrValue(obj, mbr)
        fids = Nothing
        CadObj.GetLayerObj(pfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        If fids Is Nothing Then '说明层是空的
            ' The caller must pass griderKDObjs already sized to hold at least one element,
            ' because this assigns to index 0.
            griderKDObjs(0) = obj
            refids = Nothing
            Exit Sub
        End If
        Dim nkdparams As New Collection
        Dim inObjs() As CadLib.GraphicsBlock = Nothing
        For i As Integer = 0 To fids.Length - 1
            Dim chObj As CadLib.GraphicsBlock = CadObj.GetObjValue(pfno, fids(i))
            inObjs = Nothing
            OverlayClass.GetOverObj1Graphy(CadObj, obj, chObj, inObjs)
            If inObjs IsNot Nothing Then
                refids(refids.Length - 1) = fids(i) '箍筋id可以放这里面
                ' The pair layout is object at odd positions and fid at the next position, which
                ' OrderObjParam's Step 2 loops rely on.
                nkdparams.Add(inObjs(0)) '相交部分添加到集合中
                nkdparams.Add(fids(i)) '外矩形fid
            End If
        Next
        Dim reParams As Collection = Nothing
        OrderObjParam(obj, nkdparams, reParams)
    End Sub
    '将交点按顺序排序,Nothing为方框i,Nothing也会排序在ObjParam中
    'GraphyObj:必须是conbine
    'ObjParam:collection一组按顺序排列
    '排序后的集合同ObjParam一样
    Public Sub OrderObjParam(ByVal GraphyObj As CadLib.GraphicsBlock, ByVal ObjParam As Collection, ByRef reObjParam As Collection)
        ' reObjParam is a new Collection even when ObjParam is Nothing, so callers get an empty
        ' collection rather than Nothing.
        reObjParam = New Collection
        If ObjParam Is Nothing Then Exit Sub
        Dim ps() As PointDouble = Nothing
        Dim i As Integer = 1
        '将组合图元中的图元取出
        For i = 1 To ObjParam.Count Step 2
            Dim subObj As CadLib.GraphicsBlock = ObjParam(i) '子图元
            Dim subPs(1) As CadLib.PointDouble '子图元端点
            subObj.GetBegEndPoint(subPs(0), subPs(1))
            If ps Is Nothing Then
                ' ps grows by two points per sub-object, so three pairs give six points.
                ReDim ps(1)
            Else
                ReDim Preserve ps(ps.Length + 1)
            End If
            ps(ps.Length - 2) = subPs(0)
            ps(ps.Length - 1) = subPs(1)
        Next
        ' GraphyObj's own two endpoints are appended last, so in the three-pair example ps ends
        ' with eight points.
        If ps Is Nothing Then
            ReDim ps(1)
        Else
            ReDim Preserve ps(ps.Length + 1)
        End If
        Dim begP As New CadLib.PointDouble
        Dim endP As New CadLib.PointDouble
        GraphyObj.GetBegEndPoint(begP, endP)
        ps(ps.Length - 2) = begP
        ps(ps.Length - 1) = endP
        If ps IsNot Nothing Then
            If ps.Length = 0 Then Exit Sub
            ' The combined point list is passed to ComponentMath.OrderLineArc together with
            ' GraphyObj before the consecutive points are walked below.
            ComponentMath.OrderLineArc(ps, GraphyObj)
            If TypeOf GraphyObj Is CadLib.PolyLineBlock Then '排序后的值
                Dim tem As Integer
                Dim k As Integer
                ' Walks consecutive ordered points, skipping coincident ones. A pair whose ordered
                ' end equals ps(k), but whose start does not, adds three entries: a new graphy
                ' from ps(k) to ps(k+1), the pair's fid, and 0. This differs from the two-entry
                ' input layout.
                For k = 0 To ps.Length - 2
                    If ComponentMath.IsSamePoint(ps(k), ps(k + 1)) Then Continue For
                    tem = 1
                    For tem = 1 To ObjParam.Count Step 2 '找到箍筋交点对应的筋
                        Dim gjobj As CadLib.GraphicsBlock = ObjParam(tem)
                        Dim fid As Integer = ObjParam(tem + 1)
                        Dim tpss(1) As CadLib.PointDouble
                        gjobj.GetBegEndPoint(tpss(0), tpss(1))
                        ComponentMath.OrderLineArc(tpss, gjobj)
                        If ComponentMath.IsSamePoint(ps(k), tpss(0)) Then Continue For
                        If ComponentMath.IsSamePoint(ps(k), tpss(1)) Then
                            reObjParam.Add(LayerObjectClass.ConstructGraphy(ps(k), ps(k + 1)))
                            reObjParam.Add(fid)
                            reObjParam.Add(0) '不必
                        End If
                    Next
                    If tem > ObjParam.Count Then
                        If k <> 0 Then
                            If k = ps.Length - 1 Then
                            End If

                        End If

                    End If
                Next

            Else
                ' In the non-polyline case, every pair with either endpoint at ps(k) adds only its
                ' fid to reObjParam.
                Dim originpt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(GraphyObj.DblMbr)
                Dim r As Double = ComponentMath.GetRadiusByMbr(GraphyObj.DblMbr)
                For k As Integer = 0 To ps.Length - 2
                    If ComponentMath.IsSamePoint(ps(k), ps(k + 1)) Then Continue For
                    Dim findx As Integer = 0
                    Dim gjobj As CadLib.GraphicsBlock
                    Dim fid As Integer
                    Dim gjPs() As CadLib.PointDouble
                    Dim kdparams() As Integer = Nothing
                    Dim hdparams() As Integer = Nothing
                    Dim indx As Integer = 0
                    For tem = 1 To ObjParam.Count Step 2 '找到箍筋交点对应的筋
                        gjobj = ObjParam(tem)
                        fid = ObjParam(tem + 1)
                        ReDim gjPs(1)
                        gjobj.GetBegEndPoint(gjPs(0), gjPs(1)) 'griderobjs
                        ComponentMath.OrderLineArc(gjPs, gjobj)
                        If ComponentMath.IsSamePoint(ps(k), gjPs(0)) Or ComponentMath.IsSamePoint(ps(k), gjPs(1)) Then
                            reObjParam.Add(fid)
                        End If
                    Next

                Next


            End If

        End If
    End Sub
    Private Sub GirderKD()
        CadObj.GetSelectedObj()
        If CadObj.SelectFno Is Nothing Then Exit Sub
        Dim KDGirders() As Integer
        ' The first selected object's layer is mapped to its LCNO girder layer, and its fid is
        ' passed on.
        Dim girderFno As Integer = Func.LayerObjectClass.Swalefno(CadObj.SelectFno(0), GirderClass.LCNO)
        Call GetKDGirders(girderFno, CadObj.SelectFid(0), KDGirders)
        If KDGirders Is Nothing Then Exit Sub
        Dim tepfno As Integer = GetRealCNO(BaseComponet.TCNO)
        For i As Integer = 0 To KDGirders.Length - 1
            Dim typeFids() As Integer = Nothing
            ' Field 2 holds the type id, so this fetches every girder-layer object of type
            ' KDGirders(i), as GetKDGirders does for sibling types.
            CadObj.GetFidsByField(girderFno, typeFids, 2, KDGirders(i))
            If typeFids Is Nothing Then Continue For
            For Each typeFid As Integer In typeFids
            Dim frec As New GraphyRec
            frec.fid = ProjFid.NextVal
            ' The caption is the type's 1-based index, so all objects of the same type share one
            ' caption number.
            frec.caption = i + 1
            Dim grec As New GraphyRec
            Dim gjObj As CadLib.GraphicsBlock = CadObj.GetObjValue(girderFno, typeFid, grec)
            ' The drawn line width comes from the object's type in grec.
            Dim lineSize As Integer = GraphySizeClass.GetGirderWidthBytype(grec.type)
            If TypeOf gjObj Is CadLib.PolyLineBlock Then
                Dim begP As CadLib.PointDouble
                Dim endP As CadLib.PointDouble
                gjObj.GetBegEndPoint(begP, endP)
                AddLineDownFont(tepfno, frec, CadObj, begP, endP, lineSize, 0)
            ElseIf TypeOf gjObj Is CadLib.ArcBlock Then
                Dim originPt As PointDouble = ComponentMath.GetOriginPtByMbr(gjObj.DblMbr)
                Dim radius As Double = ComponentMath.GetRadiusByMbr(gjObj.DblMbr)
                ' Angles are mirrored and swapped, so an arc from 30 to 90 is drawn from 270 to
                ' 330.
                Dim startAng As Double = 360 - DirectCast(gjObj, CadLib.ArcBlock).EndAng '测试过数据发现顺时针，调整角度2010-8-3
                Dim EndAng As Double = 360 - DirectCast(gjObj, CadLib.ArcBlock).StartAng '测试过数据发现顺时针，调整角度2010-8-3
                AddArcFont(tepfno, frec, CadObj, originPt, radius, startAng, EndAng, lineSize, 0)
            End If
            Next

        Next
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Runs two queries. The first turns the object's type id into its ins parent, pub parent and
    ''' name. The second finds every ins item under the same ins parent whose pub item has that pub
    ''' parent and name. The original type meets both conditions, so it is always among the results.
    ''' If either query returns no rows, samefids is left as the caller passed it.
    ''' </summary>
    Private Sub GetSameNamefid(ByVal fno As Integer, ByVal fid As Integer, ByRef samefids() As Integer)
        Dim gjCnoCode As New GraphyRec
        Dim tgjObj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, gjCnoCode)
        Dim tbegP As New PointDouble
        Dim tendP As New PointDouble
        tgjObj.GetBegEndPoint(tbegP, tendP)
        Dim cptDBtable As DataSet = Nothing
        Dim sql As String = ""
        sql = "select a.pid,b.pid,b.name from ins_cpt_item a ,pub_cpt_item b where a.id=? and a.pub_id=b.id "
        g_db.SqlParameters.Clear()
        ' The "?" placeholders are positional, so the Add order must match the order of the
        ' placeholders, as in the three Adds below.
        g_db.SqlParameters.Add(gjCnoCode.type)
        g_db.QueryInterfacePara(sql, cptDBtable, "") '查询布置树结构
        If cptDBtable.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim pid As Integer = cptDBtable.Tables(0).Rows(0)(0)
        Dim pubId As Integer = cptDBtable.Tables(0).Rows(0)(1)
        Dim name As String = cptDBtable.Tables(0).Rows(0)(2)
        sql = "select a.id from ins_cpt_item a ,pub_cpt_item b where b.pid=? and a.pid=? and b.name=? and a.pub_id=b.id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubId)
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(name)
        g_db.QueryInterfacePara(sql, cptDBtable, "") '查询构件类型
        If cptDBtable.Tables(0).Rows.Count = 0 Then Exit Sub
        ReDim samefids(cptDBtable.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To cptDBtable.Tables(0).Rows.Count - 1
            samefids(i) = cptDBtable.Tables(0).Rows(i)("id")
        Next
    End Sub
    ''' <summary>
    ''' Returns False with refids Nothing when there are no sibling types, the shape is neither a
    ''' polyline nor an arc, the scratch layer ends up empty, or no typed object is found at either
    ''' end.
    ''' </summary>
    Public Function GetKDGirders(ByVal fno As Integer, ByVal fid As Integer, ByRef refids() As Integer) As Boolean
        refids = Nothing
        Dim samefids() As Integer = Nothing
        Call GetSameNamefid(fno, fid, samefids)
        If samefids Is Nothing Then Return False
        Dim gjobj As CadLib.GraphicsBlock
        gjobj = CadObj.GetObjValue(fno, fid)
        Dim begP As New PointDouble
        Dim endP As New PointDouble
        If TypeOf gjobj Is CadLib.PolyLineBlock Then
            gjobj.GetBegEndPoint(begP, endP)
            ' Orders a polyline's ends so begP has the larger X, or the larger Y when X is equal.
            ' For example, (0,0)-(10,0) gives begP (10,0), and (5,0)-(5,8) gives begP (5,8).
            If begP.X <> endP.X Then
                If begP.X < endP.X Then
                    Dim temP As PointDouble = begP
                    begP = endP
                    endP = temP
                End If
            Else
                If begP.Y < endP.Y Then
                    Dim temP As PointDouble = begP
                    begP = endP
                    endP = temP
                End If
            End If
        ElseIf TypeOf gjobj Is CadLib.ArcBlock Then
            gjobj.GetBegEndPoint(begP, endP)
        Else
            Return False
        End If

        '开始判断
        Dim objs() As CadLib.GraphicsBlock
        Dim break As New GirderBreakClass
        break.CadObj = CadObj
        ' The scratch layer comes from GetRealFno(1, 99). It is cleared before drawing and deleted
        ' again after the end search.
        break.fno = CadObj.GetRealFno(1, 99)
        CadObj.DelLayer(break.fno, True)
        break.UpdataPrj_Layer_set()
        Dim path As String = g_db.m_cn.ConnectionString
        ' Keeps the text between the first "=" and the last "\" or "/", so "Data Source=C:\prj\db.mdb"
        ' gives "C:\prj", then "\" is added.
        path = path.Substring(path.IndexOf("="c) + 1, path.LastIndexOfAny("\/".ToCharArray()) - path.IndexOf("="c) - 1)
        path += "\"
        Call break.InitLayer(CadObj, "临时图层", path)
        For i As Integer = 0 To samefids.Length - 1
            Dim nfids() As Integer = Nothing
            CadObj.GetFidsByField(fno, nfids, 2, samefids(i))
            If nfids IsNot Nothing Then
                Dim nFid As Integer = 0
                For Each nFid In nfids
                    Dim nGjobj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, nFid) '邻接构件
                    If nGjobj Is Nothing Then Continue For
                    ' Only objects of sibling types that are parallel to the selected object are
                    ' drawn into the scratch layer.
                    If Not Func.LayerObjectClass.IsParallelObj(nGjobj, gjobj) Then Continue For
                    break.DrawObj(nGjobj, nFid)


                Next
            End If
        Next
        Dim objfids() As Integer = Nothing
        CadObj.GetAllObjs(break.fno, objfids)
        If objfids Is Nothing Then Return False
        Dim TestClass As New Func.CloseClass
        ' CloseClass computes on the scratch objects with the source layer fno. Then
        ' GetEndLinesByPt collects objects at begP and at endP into the two collections.
        Call TestClass.CalBoardParamByfids(CadObj, break.fno, objfids, fno, 0)
        Dim beginUP As New UserPoint
        Dim endUP As New UserPoint
        Dim begDownObjFidParams As Collection = Nothing
        Dim begUpObjFidParams As Collection = Nothing
        Call TestClass.GetEndLinesByPt(CadObj, begP, fid, begDownObjFidParams)
        Call TestClass.GetEndLinesByPt(CadObj, endP, fid, begUpObjFidParams)
        Dim reBJnames As New Collection
        If begDownObjFidParams IsNot Nothing Then
            ' The begP results are read last to first and the endP results first to last. Because
            ' repeats are skipped, the first occurrence of a type decides its position in refids.
            For indx As Integer = begDownObjFidParams.Count To 1 Step -1

                Dim bgjclass As New GraphyRec
                CadObj.GetObjValue(CType(begDownObjFidParams(indx), UserPoint).fno, CType(begDownObjFidParams(indx), UserPoint).fid, bgjclass)
                If bgjclass.type > 0 Then
                    If reBJnames.Contains(bgjclass.type) Then Continue For
                    ' The type is both the item and the key. It is converted to a string key,
                    ' which lets Contains on the previous line detect repeats.
                    reBJnames.Add(bgjclass.type, bgjclass.type) '不允许重复，不同位置不一样的的情况没有考虑
                End If

            Next

        End If
        If begUpObjFidParams IsNot Nothing Then
            For i As Integer = 1 To begUpObjFidParams.Count
                Dim egjclass As New GraphyRec
                CadObj.GetObjValue(CType(begUpObjFidParams(i), UserPoint).fno, CType(begUpObjFidParams(i), UserPoint).fid, egjclass)
                If egjclass.type > 0 Then
                    If reBJnames.Contains(egjclass.type) Then Continue For
                    reBJnames.Add(egjclass.type, egjclass.type) '不允许重复
                End If

            Next

        End If
        TestClass = Nothing
        Try
            ' The scratch layer is removed under CadObj.threadLock. Any exception is shown in a
            ' message box, and break is released either way.
            SyncLock CadObj.threadLock
                CadObj.DelLayer(break.fno, True)
                break.UpdataPrj_Layer_set()
            End SyncLock

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            break = Nothing
        End Try

        If reBJnames.Count = 0 Then Return False
        ' Copies the 1-based Collection into a 0-based array, so item i lands at refids(i - 1).
        refids = New Integer(reBJnames.Count - 1) {}
        For i As Integer = 1 To reBJnames.Count
            refids(i - 1) = reBJnames(i)
        Next
        Return True
    End Function
    ''' <summary>
    ''' Selects the line tool, shows the "select a component" prompt and select cursor, clears
    ''' traced points, and clears the selection.
    ''' </summary>
    Private Sub SetInitState()
        CadObj.SetTool(ToolInfo.Gicolas_Line, Nothing, True)
        CadObj.SetTipInfo(TipType.TypeMeng, "请选择构件", "")
        CadObj.SetStatusTip("请选择构件")
        CadObj.SetCursor(CursorType.TypeSelect)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
    End Sub

End Class
