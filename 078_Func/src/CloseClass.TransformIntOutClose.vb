' Turns a closed chain of points, where each point records the layer object of the edge that ends
' at it, into corner geometry and keeps one closed area of the result. TransformIntOutClose1 walks
' the chain vertex by vertex. At each vertex it rebuilds the edges before and after it as straight
' lines or trimmed arcs, each with an extension length, and asks GetIntOutGraphy for the corner
' geometry, grouping the pieces by vertex. FilterYGX then draws all pieces onto a cleared
' temporary layer and runs a fresh CloseClass area search on it. It converts the first area found
' back into CloseInfo records and deletes the layer again. TransformIntOutClose runs the same pass
' with no extra extension.
Imports System.Data.SqlServerCe

Imports CadLib

Partial Public Class CloseClass

    ''' <summary>
    ''' Builds the corner pieces for every vertex of RePs from index 2 on, then replaces them in
    ''' Objs with the records of the one area FilterYGX keeps; extendLen is added to every edge
    ''' extension except type -2 edges.
    ''' </summary>
    Public Sub TransformIntOutClose1(ByVal CadObj As CadCore, ByVal Ps As Collection, ByVal RePs As Collection, ByRef Objs As Collection, ByVal Intflag As Boolean, ByVal extendLen As Double)
        ' Reset first, so callers get Nothing when RePs has fewer than two points and the method
        ' exits early.
        Objs = Nothing
        Dim objL As GraphicsBlock '点之前线
        Dim objR As GraphicsBlock '点之后线

        Dim lenL As Double '点之前线延长
        Dim lenR As Double '点之后线延长
        Dim fidL As Integer '点之前线fid
        Dim fidR As Integer '点之后线fid
        Dim PtT As PointDouble '做T口线点
        Dim fno As Integer  '点所在图层fno
        Dim temp_Rec As GraphyRec
        Dim rePsL As PointDouble '点之后线与线回头之线焊点
        Dim objstemp As GraphicsBlock

        Dim intersected As Boolean '是否相交
        ' IsInt's answer is used as is when Intflag is True and inverted when it is False; the
        ' result decides the edge order for GetIntOutGraphy and is also passed to GetsPt1.
        intersected = IsInt(CadObj, Ps)
        If Intflag = False Then
            If intersected = True Then
                intersected = False
            Else
                intersected = True
            End If
        End If

        ' Computed once from the whole chain and shared by every vertex's GetIntOutGraphy call. Ps
        ' must be non-empty here and on the next line, because Ps(Ps.Count) is read before RePs is
        ' checked; that last point supplies the layer number for every lookup.
        rePsL = GetsPt1(CadObj, Ps, RePs, intersected, extendLen)
        fno = CType(Ps(Ps.Count), UserPoint).fno

        temp_Rec = New CadLib.GraphyRec
        Dim CloseObjs As Collection '单条线 封闭后的物件
        lenL = 0
        lenR = 0
        fidL = 0
        objstemp = Nothing
        PtT = Nothing
        If RePs.Count < 2 Then
            Exit Sub
        End If
        Objs = New Collection
        ' Vertex i sits between edge L, from point i-1 to i with point i's fid, and edge R, from
        ' point i to i+1 with point i+1's fid. With four points, i=2 uses edges 1-2 and 2-3, and
        ' i=3 uses edges 2-3 and 3-4.
        For i As Integer = 2 To RePs.Count

            PtT = CType(RePs(i), UserPoint).Pt

            ' The last vertex has no point i+1, so edge R wraps around to the first edge, points 1
            ' to 2, with the fid of point 1.
            If i = RePs.Count Then
                fidL = CType(RePs(i), UserPoint).fid
                ' fid -1 marks an edge with no layer object, so a straight line is built between
                ' the two points and extended by extendLen only.
                If fidL = -1 Then
                    objL = ConstructGraphy(CType(RePs(RePs.Count - 1), UserPoint).Pt, CType(RePs(RePs.Count), UserPoint).Pt)
                    lenL = 0
                    lenL = lenL + extendLen

                Else
                    objL = CadObj.GetObjValue(fno, fidL, temp_Rec)
                    ' Type -2 gets no extension at all, not even extendLen; every other type
                    ' extends by half of GetPlyByType plus extendLen. CInt rounds half to even, so
                    ' a ply of 250 gives 125 and a ply of 5 gives 2.
                    If temp_Rec.type = -2 Then
                        lenL = 0
                    Else
                        lenL = CInt(GetPlyByType(temp_Rec.type) / 2)
                        lenL = lenL + extendLen
                    End If
                    ' A stored polyline is replaced by the straight chord between the two points.
                    ' Anything else is treated as an arc and rebuilt from its bounding box centre
                    ' and radius, with the angles of the two points, so only the part between them
                    ' is kept.
                    If TypeOf (objL) Is PolyLineBlock Then
                        objL = ConstructGraphy(CType(RePs(RePs.Count - 1), UserPoint).Pt, CType(RePs(RePs.Count), UserPoint).Pt)
                    Else
                        Dim Center1 As PointDouble
                        Dim rad1 As Double
                        Dim StartAng As Double
                        Dim EndAng As Double

                        Dim PtEnd1 As PointDouble
                        Dim PtEnd2 As PointDouble

                        PtEnd1 = CType(RePs(RePs.Count - 1), UserPoint).Pt ''圆弧上点 
                        PtEnd2 = CType(RePs(RePs.Count), UserPoint).Pt ''圆弧上点 
                        Center1 = GetOriginPtByMbr(objL.DblMbr)
                        rad1 = GetRadiusByMbr(objL.DblMbr)
                        StartAng = 0
                        EndAng = 0
                        LayerObjectClass.GetBegEndPtAngle(PtEnd1, PtEnd2, objL, StartAng, EndAng)
                        objL = ConstructGraphy(Center1, rad1, StartAng, EndAng)
                    End If
                End If
                ' The wrap-around edge R goes through the same three cases as edge L above.
                fidR = CType(RePs(1), UserPoint).fid
                If fidR = -1 Then
                    objR = ConstructGraphy(CType(RePs(1), UserPoint).Pt, CType(RePs(2), UserPoint).Pt)
                    lenR = 0
                    lenR = lenR + extendLen
                Else
                    objR = CadObj.GetObjValue(fno, fidR, temp_Rec)
                    If temp_Rec.type = -2 Then

                        lenR = 0
                    Else
                        lenR = CInt(GetPlyByType(temp_Rec.type) / 2)
                        lenR = lenR + extendLen
                    End If
                    If TypeOf (objR) Is PolyLineBlock Then
                        objR = ConstructGraphy(CType(RePs(1), UserPoint).Pt, CType(RePs(2), UserPoint).Pt)
                    Else
                        Dim Center1 As PointDouble
                        Dim rad1 As Double
                        Dim StartAng As Double
                        Dim EndAng As Double

                        Dim PtEnd1 As PointDouble
                        Dim PtEnd2 As PointDouble


                        PtEnd1 = CType(RePs(1), UserPoint).Pt ''圆弧上点 
                        PtEnd2 = CType(RePs(2), UserPoint).Pt ''圆弧上点 
                        Center1 = GetOriginPtByMbr(objR.DblMbr)
                        rad1 = GetRadiusByMbr(objR.DblMbr)
                        StartAng = 0
                        EndAng = 0
                        LayerObjectClass.GetBegEndPtAngle(PtEnd1, PtEnd2, objR, StartAng, EndAng)
                        objR = ConstructGraphy(Center1, rad1, StartAng, EndAng)
                    End If
                End If

            Else
                ' Same rules as the last-vertex case, with points i-1 and i.
                fidL = CType(RePs(i), UserPoint).fid

                If fidL = -1 Then
                    objL = ConstructGraphy(CType(RePs(i - 1), UserPoint).Pt, CType(RePs(i), UserPoint).Pt) ''新插入点
                    lenL = 0
                    lenL = lenL + extendLen
                Else
                    objL = CadObj.GetObjValue(fno, fidL, temp_Rec)
                    If temp_Rec.type = -2 Then

                        lenL = 0
                    Else
                        lenL = CInt(GetPlyByType(temp_Rec.type) / 2)
                        lenL = lenL + extendLen
                    End If
                    If TypeOf (objL) Is PolyLineBlock Then
                        objL = ConstructGraphy(CType(RePs(i - 1), UserPoint).Pt, CType(RePs(i), UserPoint).Pt) ''新插入点
                    Else
                        Dim Center1 As PointDouble
                        Dim rad1 As Double
                        Dim StartAng As Double
                        Dim EndAng As Double

                        Dim PtEnd1 As PointDouble
                        Dim PtEnd2 As PointDouble


                        PtEnd1 = CType(RePs(i - 1), UserPoint).Pt ''圆弧上点 
                        PtEnd2 = CType(RePs(i), UserPoint).Pt ''圆弧上点 
                        StartAng = 0
                        EndAng = 0
                        Center1 = GetOriginPtByMbr(objL.DblMbr)
                        rad1 = GetRadiusByMbr(objL.DblMbr)
                        LayerObjectClass.GetBegEndPtAngle(PtEnd1, PtEnd2, objL, StartAng, EndAng)
                        objL = ConstructGraphy(Center1, rad1, StartAng, EndAng)
                    End If
                End If

                ' Reading point i+1 is safe here, because this branch only runs while i is below
                ' RePs.Count.
                fidR = CType(RePs(i + 1), UserPoint).fid

                If fidR = -1 Then
                    objR = ConstructGraphy(CType(RePs(i), UserPoint).Pt, CType(RePs(i + 1), UserPoint).Pt)
                    lenR = 0
                    lenR = lenR + extendLen
                Else
                    objR = CadObj.GetObjValue(fno, fidR, temp_Rec)
                    If temp_Rec.type = -2 Then
                        lenR = 0
                    Else
                        lenR = CInt(GetPlyByType(temp_Rec.type) / 2)
                        lenR = lenR + extendLen
                    End If
                    If TypeOf (objR) Is PolyLineBlock Then
                        objR = ConstructGraphy(CType(RePs(i), UserPoint).Pt, CType(RePs(i + 1), UserPoint).Pt)
                    Else
                        Dim Center1 As PointDouble
                        Dim rad1 As Double
                        Dim StartAng As Double
                        Dim EndAng As Double

                        Dim PtEnd1 As PointDouble
                        Dim PtEnd2 As PointDouble
                        PtEnd1 = CType(RePs(i), UserPoint).Pt ''圆弧上点 
                        PtEnd2 = CType(RePs(i + 1), UserPoint).Pt ''圆弧上点 
                        Center1 = GetOriginPtByMbr(objR.DblMbr)
                        rad1 = GetRadiusByMbr(objR.DblMbr)
                        StartAng = 0
                        EndAng = 0
                        LayerObjectClass.GetBegEndPtAngle(PtEnd1, PtEnd2, objR, StartAng, EndAng)

                        objR = ConstructGraphy(Center1, rad1, StartAng, EndAng)
                    End If
                End If
            End If

            ' The edge order is swapped when intersected is False, so one GetIntOutGraphy call
            ' serves both sides; PtT, the vertex itself, is passed in both cases.
            If intersected Then
                objstemp = GetIntOutGraphy(rePsL, objL, lenL, objR, lenR, intersected, PtT)
            Else
                objstemp = GetIntOutGraphy(rePsL, objR, lenR, objL, lenL, intersected, PtT)
            End If


            ' Each piece is stored with the vertex's fid in a sub-collection keyed CStr(i), so
            ' Objs holds one group per vertex that produced geometry.
            Dim rec As CloseInfo
            rec.fno = fno
            rec.fid = CType(RePs(i), UserPoint).fid
            If TypeOf (objstemp) Is PolyLineBlock Then '' 如果是折线 存多段
                ' A polyline result of n points becomes n-1 two-point segments; for example, 3
                ' points give segments 0-1 and 1-2.
                Dim ob() As PointDouble = DirectCast(objstemp, PolyLineBlock).ps
                For j As Integer = 0 To ob.Length - 2

                    rec.Obj = ConstructGraphy(ob(j), ob(j + 1))
                    If Objs.Contains(CStr(i)) = False Then
                        Objs.Add(New Collection, CStr(i))
                    End If
                    CType(Objs(CStr(i)), Collection).Add(rec)
                Next
            ElseIf TypeOf (objstemp) Is UnionBlock Then


                ' An empty or Nothing union adds nothing, so that vertex gets no key in Objs.
                If DirectCast(objstemp, UnionBlock).data IsNot Nothing AndAlso DirectCast(objstemp, UnionBlock).data.Count > 0 Then ' 判断不空

                    For j As Integer = 1 To DirectCast(objstemp, UnionBlock).data.Count '' 如果是联物件

                        rec.Obj = DirectCast(objstemp, UnionBlock).data(j)

                        If Objs.Contains(CStr(i)) = False Then
                            Objs.Add(New Collection, CStr(i))

                        End If
                        CType(Objs(CStr(i)), Collection).Add(rec)


                    Next
                End If

            Else
                rec.Obj = objstemp
                If Objs.Contains(CStr(i)) = False Then
                    Objs.Add(New Collection, CStr(i))
                End If
                CType(Objs(CStr(i)), Collection).Add(rec)
            End If

        Next

        CloseObjs = Nothing
        ' FilterYGX replaces the per-vertex grouping with a flat collection of CloseInfo for one
        ' closed area; when no area is found it is empty, not Nothing.
        FilterYGX(CadObj, Objs, CloseObjs)
        Objs = CloseObjs
    End Sub
    ''' <summary>
    ''' Same as TransformIntOutClose1 with extendLen 0, so inserted edges get no extension and layer
    ''' edges get only half their ply value.
    ''' </summary>
    Public Sub TransformIntOutClose(ByVal CadObj As CadCore, ByVal Ps As Collection, ByVal RePs As Collection, ByRef Objs As Collection, ByVal Intflag As Boolean)
        TransformIntOutClose1(CadObj, Ps, RePs, Objs, Intflag, 0)
    End Sub


    ''' <summary>
    ''' Gathers the Obj of every CloseInfo, in order, into one UnionBlock and sets its bounding box
    ''' from those members.
    ''' </summary>
    Private Function ConstructAreaGraphy(ByVal reclosePs As Collection) As GraphicsBlock
        Dim objs As New Collection
        For i As Integer = 1 To reclosePs.Count

            objs.Add(CType(reclosePs(i), CloseInfo).Obj)
        Next
        Dim rec As New UnionBlock
        rec.data = objs

        SetUnionDblMbr(rec)
        Return rec
    End Function

    Private Sub FilterYGX(ByVal CadObj As CadCore, ByVal objs As Collection, ByRef reObjs As Collection)
        reObjs = New Collection
        ' Layer (1, 99) is scratch space: it is cleared first so earlier contents do not join the
        ' area search, and cleared again on both exits.
        Dim GirderFno As Integer = CadObj.GetRealFno(1, 99)
        CadObj.DelLayer(GirderFno, False)
        Dim FilterGirderLayer As New GirderBreakClass
        Dim ProjectPath As String = g_db.m_cn.ConnectionString
        ' Keeps the text between the first '=' and the last backslash and appends a backslash:
        ' "Data Source=A\B\p.sdf" gives "A\B\". If no backslash follows the '=', the length is
        ' negative and Substring throws.
        ProjectPath = ProjectPath.Substring(ProjectPath.IndexOf("="c) + 1, ProjectPath.LastIndexOf("\"c) - ProjectPath.IndexOf("="c) - 1) & "\"
        FilterGirderLayer.fno = GirderFno
        FilterGirderLayer.UpdataPrj_Layer_set()
        FilterGirderLayer.InitLayer(CadObj, "临时图层", ProjectPath)

        Dim obj1 As GraphicsBlock = Nothing
        ' Each item of objs is the Collection of CloseInfo built for one vertex by
        ' TransformIntOutClose1.
        For i As Integer = 1 To objs.Count
            Dim tempcloser As Collection = objs.Item(i)
            For m As Integer = 1 To tempcloser.Count
                Dim rec As CloseInfo = tempcloser.Item(m)
                obj1 = rec.Obj
                '需要对新生成的线画到梁层中, 与现有线交处理
                If obj1 Is Nothing Then Continue For
                ' Only the first two points of a polyline are drawn, which matches the two-point
                ' segments built above. Any other non-Nothing object must be an ArcBlock, or the
                ' cast throws.
                If TypeOf (obj1) Is PolyLineBlock Then
                    FilterGirderLayer.DrawLine(CType(rec.Obj, PolyLineBlock).ps(0), CType(rec.Obj, PolyLineBlock).ps(1), rec.fid)
                Else
                    Dim center As PointDouble
                    Dim r As Double
                    Dim ang1 As Double
                    Dim ang2 As Double
                    ang2 = 0
                    ang1 = 0
                    center = GetOriginPtByMbr(obj1.DblMbr)
                    r = GetRadiusByMbr(obj1.DblMbr)
                    ' Angles are reflected as 360 minus the value, and start and end swap: an arc
                    ' from 30 to 90 is drawn from 270 to 330.
                    ang2 = 360 - CType(obj1, ArcBlock).EndAng
                    ang1 = 360 - CType(obj1, ArcBlock).StartAng
                    FilterGirderLayer.DrawArc(center, r, ang2, ang1, rec.fid)
                End If
            Next
        Next

        Dim GirderBreak As New CloseClass
        Dim areaOut() As Collection = Nothing
        ' The area search sees only the temporary layer. Each area comes back as a chain of points
        ' whose fid names the layer object of the edge ending at that point.
        GirderBreak.CalParamNotCheck(CadObj, GirderFno)
        Dim areaInfo() As Collection = Nothing
        GirderBreak.GetMaxCloseArea(CadObj, areaOut, areaInfo) ''查找物件
        ' No area was found, so the layer is cleaned up and reObjs is returned empty.
        If areaOut Is Nothing Then
            CadObj.DelLayer(GirderFno, False)
            FilterGirderLayer.UpdataPrj_Layer_set()
            Exit Sub
        End If
        Dim tagIndex As Integer = 0
        Dim closearea As Collection = Nothing
        Dim tempUserpoint As UserPoint
        Dim tempRec_next As CloseInfo

        Dim tempfno_next As Integer = 0
        Dim tempfid_next As Integer = 0
        Dim tempTyep As Integer = 0
        ' Each area is converted edge by edge, by the same rules as the kept area below, into its
        ' own area_next collection.
        For j As Integer = 0 To areaOut.Length - 1
            closearea = areaOut(j)
            ' The fno of every record comes from the first CloseInfo of the first group, so objs
            ' must hold at least one group with at least one record.
            tempRec_next = CType(CType(objs.Item(1), Collection).Item(1), CloseInfo)
            tempfno_next = tempRec_next.fno
            tempfid_next = 0
            tempTyep = 0
            Dim area_next As New Collection

            For m As Integer = 2 To closearea.Count
                tempUserpoint = closearea.Item(m)
                tempfid_next = tempUserpoint.fid
                If tempfid_next = -1 Then

                    obj1 = ConstructGraphy(CType(closearea.Item(m - 1), UserPoint).Pt, CType(closearea.Item(m), UserPoint).Pt)
                    tempTyep = 0

                Else
                    Dim temp_Rec_next As CadLib.GraphyRec = New GraphyRec
                    obj1 = CadObj.GetObjValue(GirderFno, tempfid_next, temp_Rec_next)
                    tempTyep = temp_Rec_next.type
                    If TypeOf obj1 Is PolyLineBlock Then
                        obj1 = ConstructGraphy(CType(closearea.Item(m - 1), UserPoint).Pt, CType(closearea.Item(m), UserPoint).Pt) ''新插入点
                    Else
                        Dim center As PointDouble = GetOriginPtByMbr(obj1.DblMbr)
                        Dim r As Double = GetRadiusByMbr(obj1.DblMbr)
                        Dim ang1 As Double = 0
                        Dim ang2 As Double = 0
                        LayerObjectClass.GetBegEndPtAngle(CType(closearea.Item(m - 1), UserPoint).Pt, CType(closearea.Item(m), UserPoint).Pt, obj1, ang1, ang2)
                        obj1 = ConstructGraphy(center, r, ang1, ang2)
                    End If
                End If
                Dim tempRec_next1 As CloseInfo
                tempRec_next1.fno = tempfno_next
                ' The fid field receives the layer record's type, or 0 for edges with fid -1.
                tempRec_next1.fid = tempTyep
                tempRec_next1.Obj = obj1
                area_next.Add(tempRec_next1)

            Next
        Next


        ''保留最大区域

        closearea = areaOut(tagIndex)
        tempRec_next = CType(CType(objs.Item(1), Collection).Item(1), CloseInfo)
        tempfno_next = tempRec_next.fno
        tempfid_next = 0
        tempTyep = 0

        ' Only areaOut(0) is turned into reObjs. Edges with fid -1 become straight lines, stored
        ' polylines become the chord between the two points, and arcs are trimmed to the part
        ' between them.
        For m As Integer = 2 To closearea.Count
            tempUserpoint = closearea.Item(m)
            tempfid_next = tempUserpoint.fid
            If tempfid_next = -1 Then

                obj1 = ConstructGraphy(CType(closearea.Item(m - 1), UserPoint).Pt, CType(closearea.Item(m), UserPoint).Pt)
                tempTyep = 0

            Else
                Dim temp_Rec_next As CadLib.GraphyRec = New GraphyRec
                obj1 = CadObj.GetObjValue(GirderFno, tempfid_next, temp_Rec_next)

                tempTyep = temp_Rec_next.type
                If TypeOf obj1 Is PolyLineBlock Then
                    obj1 = ConstructGraphy(CType(closearea.Item(m - 1), UserPoint).Pt, CType(closearea.Item(m), UserPoint).Pt) ''新插入点
                Else
                    Dim center As PointDouble = GetOriginPtByMbr(obj1.DblMbr)
                    Dim r As Double = GetRadiusByMbr(obj1.DblMbr)
                    Dim ang1 As Double = 0
                    Dim ang2 As Double = 0

                    LayerObjectClass.GetBegEndPtAngle(CType(closearea.Item(m - 1), UserPoint).Pt, CType(closearea.Item(m), UserPoint).Pt, obj1, ang1, ang2)
                    obj1 = ConstructGraphy(center, r, ang1, ang2)
                End If
            End If
            Dim tempRec_next1 As CloseInfo
            tempRec_next1.fno = tempfno_next
            tempRec_next1.fid = tempTyep
            tempRec_next1.Obj = obj1
            reObjs.Add(tempRec_next1)

        Next
        ' The layer is deleted only after every GetObjValue read from it, because the areas refer
        ' to its objects by fid.
        CadObj.DelLayer(GirderFno, False)
        FilterGirderLayer.UpdataPrj_Layer_set()
    End Sub

End Class
