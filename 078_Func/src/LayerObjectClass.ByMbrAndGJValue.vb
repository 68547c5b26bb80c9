' Geometry helpers on the shared LayerObjectClass work on CAD graphics read from a CadCore
' drawing. They compute pairs of offset points at a joint between lines and arcs, fetch layer
' objects inside a rectangle, and build parameter collections for wall and pole pieces. Each
' routine loads objects by layer number and id and derives points with the angle, distance and
' extension helpers from ComponentMath. Results come back through ByRef arguments. The point and
' lookup routines first reset theirs to Nothing, while the wall and pole routines leave ParamCol
' untouched whenever they exit early.
Imports CadLib
Imports Func.ComponentMath

Partial Public Class LayerObjectClass
    ''' <summary>
    ''' Fills ps with two points offset by len1 and len2 from where obj1 and obj2 meet. When
    ''' IsSameGraphy holds, both points are built from obj1 alone: they sit len1 on each side of one
    ''' end, and len2 is not used. Otherwise obj1's end that touches obj2 becomes the joint, and the
    ''' type pair picks the construction. Offsets are signed, so a negative length moves to the
    ''' opposite side.
    ''' </summary>
    Public Shared Sub GetPs(ByVal obj1 As GraphicsBlock, ByVal len1 As Integer, ByVal obj2 As GraphicsBlock, ByVal len2 As Integer, _
                            ByVal CrossPt As PointDouble, ByRef ps() As PointDouble)
        ps = Nothing
        If obj1 Is Nothing = True Or obj2 Is Nothing = True Then Exit Sub
        Dim startPt As PointDouble
        Dim StartPt1 As New PointDouble
        Dim EndPt As New PointDouble
        ' Both objects' ends are read before branching. The same-piece branch ignores them, and
        ' the arc-arc branch rebuilds them from arc geometry.
        obj1.GetBegEndPoint(StartPt1, EndPt)
        Dim StartPt2_ As New PointDouble
        Dim EndPt2 As New PointDouble
        obj2.GetBegEndPoint(StartPt2_, EndPt2)
        Dim CenterPt As New PointDouble
        Dim Lineang As Double
        Dim Sp As PointDouble, Ep As PointDouble
        If IsSameGraphy(obj1, obj2) Then
            If TypeOf obj1 Is PolyLineBlock Then
                Sp = DirectCast(obj1, PolyLineBlock).ps(0)
                Ep = DirectCast(obj1, PolyLineBlock).ps(1)
                Dim P1 As New PointDouble, P2 As New PointDouble
                ' P2 becomes the base end: it is the first vertex when that vertex is CrossPt,
                ' otherwise the second vertex. So the chord P1 to P2 always points at the base
                ' end. Only the first two vertices are used.
                If IsSamePoint(Sp, CrossPt) Then
                    P1 = Ep
                    P2 = Sp
                Else
                    P1 = Sp
                    P2 = Ep
                End If
                ' Adding 90 turns the chord direction into its normal. Sp and Ep are the +len1 and
                ' -len1 extensions from P2 along it, so len1 = 5 gives two points 10 apart with P2
                ' midway.
                Lineang = GetLineAngle(P1, P2) + 90
                Sp = GetExtendPt(P2, Lineang, len1)
                Ep = GetExtendPt(P2, Lineang, -len1)
                ReDim ps(1)
                ' IsSameAngle decides which of the two side points is stored first.
                If IsSameAngle(GetLineAngle(P1, P2), GetLineAngle(CenterPt, Sp)) Then
                    ps(0) = Sp
                    ps(1) = Ep
                Else
                    ps(0) = Ep
                    ps(1) = Sp
                End If
            Else
                ' An arc's centre and radius come from its bounding rectangle, and its ends are
                ' rebuilt at 360 minus EndAng and 360 minus StartAng. Any non-polyline object
                ' reaching here must be an ArcBlock, or the CType throws InvalidCastException.
                Dim Ori As PointDouble = GetOriginPtByMbr(obj1.DblMbr)
                Dim r As Double = GetRadiusByMbr(obj1.DblMbr)
                Dim ang As Double = 360 - CType(obj1, ArcBlock).EndAng
                Dim ang0 As Double = 360 - CType(obj1, ArcBlock).StartAng
                Sp = GetExtendPt(Ori, ang, r)
                Ep = GetExtendPt(Ori, ang0, r)
                Dim P1 As New PointDouble, P2 As New PointDouble
                If IsSamePoint(Sp, CrossPt) Then
                    P1 = Ep
                    P2 = Sp
                Else
                    P1 = Sp
                    P2 = Ep
                End If
                ' This uses the same normal construction as the polyline case, taken across the
                ' chord between the two arc ends rather than along the arc.
                Lineang = GetLineAngle(P1, P2) + 90
                Sp = GetExtendPt(P2, Lineang, len1)
                Ep = GetExtendPt(P2, Lineang, -len1)
                ReDim ps(1)
                ' The 2-unit tolerance decides which of the two points counts as lying on
                ' the arc's radius, and that point is placed first.
                If Math.Abs(CalcDistance(Sp, Ori) - r) < 2 Then
                    ps(0) = Sp
                    ps(1) = Ep
                Else
                    ps(0) = Ep
                    ps(1) = Sp
                End If
            End If
            ' The same-piece case ends here. Everything below treats obj1 and obj2 as separate
            ' objects meeting at an end.
            Exit Sub
        Else
            ' The joint is obj1's start if it touches either end of obj2. Otherwise obj1's end is
            ' taken as the joint without a test. CenterPt becomes obj1's other end, so CenterPt to
            ' startPt follows obj1 into the joint.
            If IsSamePoint(StartPt1, StartPt2_) Or IsSamePoint(StartPt1, EndPt2) Then
                startPt = StartPt1
                CenterPt = EndPt
            Else
                startPt = EndPt
                CenterPt = StartPt1
            End If
        End If
        ' Four cases follow by type: line-line, line-arc, arc-line, and a last branch that casts
        ' both objects to ArcBlock.
        Lineang = 0
        If TypeOf obj1 Is PolyLineBlock AndAlso TypeOf obj2 Is PolyLineBlock Then
            ' Both points lie on the normal to obj1 at the joint; obj2's direction plays no part.
            ' For example, len1 = 5 and len2 = -5 give points 5 away on opposite sides.
            Lineang = GetLineAngle(CenterPt, startPt) + 90
            ReDim ps(1)
            ps(0) = GetExtendPt(startPt, Lineang, len1)
            ps(1) = GetExtendPt(startPt, Lineang, len2)
        ElseIf TypeOf obj1 Is PolyLineBlock AndAlso TypeOf obj2 Is ArcBlock Then
            ReDim ps(1)
            Lineang = GetLineAngle(CenterPt, startPt) + 90
            ps(0) = GetExtendPt(startPt, Lineang, len1)
            Dim Ori As PointDouble = GetOriginPtByMbr(obj2.DblMbr)
            Dim r As Double = GetRadiusByMbr(obj2.DblMbr)
            Dim ang As Double = 360 - CType(obj2, ArcBlock).EndAng
            Dim ang0 As Double = 360 - CType(obj2, ArcBlock).StartAng
            ' The direction from the joint toward the arc centre is compared with the EndAng-based
            ' angle as raw numbers within 1. On a match, ps(1) lies on that ray at r + len2;
            ' otherwise it lies on the StartAng ray at r - len2. With r = 100 and len2 = 10, that
            ' is 110 or 90 from the centre.
            Dim a As Double = GetLineAngle(startPt, Ori)
            If Math.Abs(a - ang) < 1.0# Then
                ps(1) = GetExtendPt(Ori, ang, r + len2)
            Else
                ps(1) = GetExtendPt(Ori, ang0, r - len2)
            End If
        ElseIf TypeOf obj1 Is ArcBlock AndAlso TypeOf obj2 Is PolyLineBlock Then
            ReDim ps(1)
            Dim Ori As PointDouble = GetOriginPtByMbr(obj1.DblMbr)
            Dim r As Double = GetRadiusByMbr(obj1.DblMbr)
            Dim ang As Double = 360 - CType(obj1, ArcBlock).EndAng
            Dim ang0 As Double = 360 - CType(obj1, ArcBlock).StartAng
            ' This mirrors the line-arc case with the signs swapped: r - len1 on the EndAng ray, r
            ' + len1 on the StartAng ray.
            Dim a As Double = GetLineAngle(startPt, Ori)
            If Math.Abs(a - ang) < 1.0# Then
                ps(0) = GetExtendPt(Ori, ang, r - len1)
            Else
                ps(0) = GetExtendPt(Ori, ang0, r + len1)
            End If
            ' The line's point is not on a normal to obj2. It lies len2 from the joint along the
            ' direction toward obj1's centre.
            Lineang = GetLineAngle(startPt, Ori)
            ps(1) = GetExtendPt(startPt, Lineang, len2)
        Else
            ' Both arcs' ends are recomputed from centre, radius and the 360-minus angles,
            ' overwriting the GetBegEndPoint values. leng is obj1's radius and radius is obj2's.
            Dim tempPt As PointDouble = GetOriginPtByMbr(obj1.DblMbr)
            Dim radius As Double = GetRadiusByMbr(obj2.DblMbr), leng As Double = GetRadiusByMbr(obj1.DblMbr), ang As Double = 360 - CType(obj1, ArcBlock).EndAng
            Dim tempAng As Double = 360 - CType(obj1, ArcBlock).StartAng, tempAng1 As Double = 360 - CType(obj2, ArcBlock).StartAng
            StartPt1 = GetExtendPt(tempPt, ang, leng)
            EndPt = GetExtendPt(tempPt, tempAng, leng)
            Dim tempPt3 As PointDouble = GetOriginPtByMbr(obj2.DblMbr)
            Dim tempAng2 As Double = 360 - CType(obj2, ArcBlock).EndAng
            StartPt2_ = GetExtendPt(tempPt3, tempAng2, radius)
            EndPt2 = GetExtendPt(tempPt3, tempAng1, radius)
            ReDim ps(1)
            ' GetNearPt tells which end of each arc is closer to the joint. If obj1's EndAng end
            ' is closer, ps(0) is at leng - len1 from obj1's centre, otherwise leng + len1. For
            ' obj2, a closer EndAng end gives radius + len2, otherwise radius - len2. With leng =
            ' 50 and len1 = 5, ps(0) is 45 or 55 from the centre.
            If IsSamePoint(StartPt1, GetNearPt(startPt, StartPt1, EndPt)) Then
                If IsSamePoint(StartPt2_, GetNearPt(startPt, StartPt2_, EndPt2)) Then
                    Dim a As Double = GetLineAngle(startPt, tempPt)
                    ps(0) = GetExtendPt(tempPt, a, leng - len1)
                    a = GetLineAngle(startPt, tempPt3)
                    ps(1) = GetExtendPt(tempPt3, a, radius + len2)
                Else
                    Dim a As Double = GetLineAngle(startPt, tempPt)
                    ps(0) = GetExtendPt(tempPt, a, leng - len1)
                    a = GetLineAngle(startPt, tempPt3)
                    ps(1) = GetExtendPt(tempPt3, a, radius - len2)
                End If
            ElseIf IsSamePoint(StartPt2_, GetNearPt(startPt, StartPt2_, EndPt2)) Then
                Dim a As Double = GetLineAngle(startPt, tempPt)
                ps(0) = GetExtendPt(tempPt, a, leng + len1)
                a = GetLineAngle(startPt, tempPt3)
                ps(1) = GetExtendPt(tempPt3, a, radius + len2)
            Else
                Dim a As Double = GetLineAngle(startPt, tempPt)
                ps(0) = GetExtendPt(tempPt, a, leng + len1)
                a = GetLineAngle(startPt, tempPt3)
                ps(1) = GetExtendPt(tempPt3, a, radius - len2)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as the separate-object path of the CrossPt overload, but with Double offsets and no
    ''' IsSameGraphy test. Two objects forming one piece are therefore still treated as meeting at
    ''' an end.
    ''' </summary>
    Public Shared Sub GetPs(ByVal obj1 As GraphicsBlock, ByVal len1 As Double, ByVal obj2 As GraphicsBlock, ByVal len2 As Double, _
                            ByRef ps() As PointDouble)
        ps = Nothing
        If obj1 Is Nothing = True Or obj2 Is Nothing = True Then Exit Sub
        Dim startPt As PointDouble
        Dim StartPt1 As New PointDouble
        Dim EndPt As New PointDouble
        obj1.GetBegEndPoint(StartPt1, EndPt)
        Dim StartPt2_ As New PointDouble
        Dim EndPt2 As New PointDouble
        obj2.GetBegEndPoint(StartPt2_, EndPt2)
        Dim CenterPt As PointDouble
        ' The joint is chosen as in the other overload: obj1's start if it touches obj2, else
        ' obj1's end.
        If IsSamePoint(StartPt1, StartPt2_) Or IsSamePoint(StartPt1, EndPt2) Then
            startPt = StartPt1
            CenterPt = EndPt
        Else
            startPt = EndPt
            CenterPt = StartPt1
        End If
        Dim Lineang As Double = 0
        If TypeOf obj1 Is PolyLineBlock AndAlso TypeOf obj2 Is PolyLineBlock Then
            Lineang = GetLineAngle(CenterPt, startPt) + 90
            ReDim ps(1)
            ps(0) = GetExtendPt(startPt, Lineang, len1)
            ps(1) = GetExtendPt(startPt, Lineang, len2)
        ElseIf TypeOf obj1 Is PolyLineBlock AndAlso TypeOf obj2 Is ArcBlock Then
            ReDim ps(1)
            Lineang = GetLineAngle(CenterPt, startPt) + 90
            ps(0) = GetExtendPt(startPt, Lineang, len1)
            Dim Ori As PointDouble = GetOriginPtByMbr(obj2.DblMbr)
            Dim r As Double = GetRadiusByMbr(obj2.DblMbr)
            Dim ang As Double = 360 - CType(obj2, ArcBlock).EndAng
            Dim ang0 As Double = 360 - CType(obj2, ArcBlock).StartAng
            Dim a As Double = GetLineAngle(startPt, Ori)
            ' A 1-unit window on the raw angle values chooses between the EndAng ray and the
            ' StartAng ray.
            If Math.Abs(a - ang) < 1.0# Then
                ps(1) = GetExtendPt(Ori, ang, r + len2)
            Else
                ps(1) = GetExtendPt(Ori, ang0, r - len2)
            End If
        ElseIf TypeOf obj1 Is ArcBlock AndAlso TypeOf obj2 Is PolyLineBlock Then
            ReDim ps(1)
            Dim Ori As PointDouble = GetOriginPtByMbr(obj1.DblMbr)
            Dim r As Double = GetRadiusByMbr(obj1.DblMbr)
            Dim ang As Double = 360 - CType(obj1, ArcBlock).EndAng
            Dim ang0 As Double = 360 - CType(obj1, ArcBlock).StartAng
            Dim a As Double = GetLineAngle(startPt, Ori)
            If Math.Abs(a - ang) < 1.0# Then
                ps(0) = GetExtendPt(Ori, ang, r - len1)
            Else
                ps(0) = GetExtendPt(Ori, ang0, r + len1)
            End If
            ' On the line side, ps(1) lies len2 from the joint toward the arc centre.
            Lineang = GetLineAngle(startPt, Ori)
            ps(1) = GetExtendPt(startPt, Lineang, len2)
        Else
            Dim tempPt As PointDouble = GetOriginPtByMbr(obj1.DblMbr)
            Dim radius As Double = GetRadiusByMbr(obj2.DblMbr), leng As Double = GetRadiusByMbr(obj1.DblMbr), ang As Double = 360 - CType(obj1, ArcBlock).EndAng
            Dim tempAng As Double = 360 - CType(obj1, ArcBlock).StartAng, tempAng1 As Double = 360 - CType(obj2, ArcBlock).StartAng
            StartPt1 = GetExtendPt(tempPt, ang, leng)
            EndPt = GetExtendPt(tempPt, tempAng, leng)
            Dim tempPt3 As PointDouble = GetOriginPtByMbr(obj2.DblMbr)
            Dim tempAng2 As Double = 360 - CType(obj2, ArcBlock).EndAng
            StartPt2_ = GetExtendPt(tempPt3, tempAng2, radius)
            EndPt2 = GetExtendPt(tempPt3, tempAng1, radius)
            ReDim ps(1)
            ' Each arc's nearer end decides the sign of that arc's offset, exactly as in the
            ' CrossPt overload.
            If IsSamePoint(StartPt1, GetNearPt(startPt, StartPt1, EndPt)) Then
                If IsSamePoint(StartPt2_, GetNearPt(startPt, StartPt2_, EndPt2)) Then
                    Dim a As Double = GetLineAngle(startPt, tempPt)
                    ps(0) = GetExtendPt(tempPt, a, leng - len1)
                    a = GetLineAngle(startPt, tempPt3)
                    ps(1) = GetExtendPt(tempPt3, a, radius + len2)
                Else
                    Dim a As Double = GetLineAngle(startPt, tempPt)
                    ps(0) = GetExtendPt(tempPt, a, leng - len1)
                    a = GetLineAngle(startPt, tempPt3)
                    ps(1) = GetExtendPt(tempPt3, a, radius - len2)
                End If
            ElseIf IsSamePoint(StartPt2_, GetNearPt(startPt, StartPt2_, EndPt2)) Then
                Dim a As Double = GetLineAngle(startPt, tempPt)
                ps(0) = GetExtendPt(tempPt, a, leng + len1)
                a = GetLineAngle(startPt, tempPt3)
                ps(1) = GetExtendPt(tempPt3, a, radius + len2)
            Else
                Dim a As Double = GetLineAngle(startPt, tempPt)
                ps(0) = GetExtendPt(tempPt, a, leng + len1)
                a = GetLineAngle(startPt, tempPt3)
                ps(1) = GetExtendPt(tempPt3, a, radius - len2)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns 0 unless the two segments are parallel and share an endpoint. Otherwise it returns 1
    ''' when the first is longer and 2 when the second is longer or equal. At the shared point, the
    ''' directions from each far end must agree within 0.1, so both segments lie on the same side of
    ''' it. For example, (0,0)-(10,0) and (0,0)-(4,0) give 1. Falling past the If chain returns
    ''' Integer's default of 0.
    ''' </summary>
    Private Function Parallel(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble) As Integer
        If IsParallel(line1pt1, line1pt2, line2pt1, line2pt2) = False Then Return 0
        If IsSamePoint(line1pt1, line2pt1) Then
            If Math.Abs(GetLineAngle(line1pt2, line1pt1) - GetLineAngle(line2pt2, line2pt1)) < 0.1 Then
                If CalcDistance(line1pt1, line1pt2) > CalcDistance(line2pt1, line2pt2) Then
                    Return 1
                Else
                    Return 2
                End If
            Else
                Return 0
            End If
        ElseIf IsSamePoint(line1pt1, line2pt2) Then
            If Math.Abs(GetLineAngle(line1pt2, line1pt1) - GetLineAngle(line2pt1, line2pt2)) < 0.1 Then
                If CalcDistance(line1pt1, line1pt2) > CalcDistance(line2pt1, line2pt2) Then
                    Return 1
                Else
                    Return 2
                End If
            Else
                Return 0
            End If
        ElseIf IsSamePoint(line1pt2, line2pt1) Then
            If Math.Abs(GetLineAngle(line1pt1, line1pt2) - GetLineAngle(line2pt2, line2pt1)) < 0.1 Then
                If CalcDistance(line1pt1, line1pt2) > CalcDistance(line2pt1, line2pt2) Then
                    Return 1
                Else
                    Return 2
                End If
            Else
                Return 0
            End If
        ElseIf IsSamePoint(line1pt2, line2pt2) Then
            If Math.Abs(GetLineAngle(line1pt1, line1pt2) - GetLineAngle(line2pt1, line2pt2)) < 0.1 Then
                If CalcDistance(line1pt1, line1pt2) > CalcDistance(line2pt1, line2pt2) Then
                    Return 1
                Else
                    Return 2
                End If
            Else
                Return 0
            End If
        End If
    End Function
    ''' <summary>
    ''' Loads every object whose id GetLayerObj returns for the rectangle on layer fno, skipping ids
    ''' whose GetObjValue is Nothing. Graphys follows the order of fids and stays Nothing when
    ''' nothing is kept.
    ''' </summary>
    Public Shared Sub GetGraphyByMBR(ByVal cadobj As CadLib.CadCore, ByVal mbr As MBRVar, ByVal fno As Integer, ByRef Graphys() As GraphicsBlock)
        Graphys = Nothing
        Dim fids() As Integer
        cadobj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        If fids IsNot Nothing Then
            If fids.Length = 0 Then Exit Sub
            Dim Graphy As GraphicsBlock
            For i As Integer = 0 To fids.Length - 1
                Graphy = cadobj.GetObjValue(fno, fids(i))
                If Graphy Is Nothing Then Continue For
                If Graphys Is Nothing Then
                    ReDim Graphys(0)
                Else
                    ' ReDim Preserve with the current Length adds exactly one slot, which the next
                    ' line fills.
                    ReDim Preserve Graphys(Graphys.Length)
                End If
                Graphys(Graphys.Length - 1) = Graphy
            Next
        End If
    End Sub
  
    ''' <summary>
    ''' Runs the same rectangle query as GetGraphyByMBR but returns the raw ids, exactly as
    ''' GetLayerObj leaves them.
    ''' </summary>
    Public Shared Sub GetObjfidsBymbr(ByVal cadobj As CadLib.CadCore, ByVal mbr As MBRVar, ByVal fno As Integer, ByRef fids() As Integer)
        fids = Nothing
        cadobj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
    End Sub
  
    ''' <summary>
    ''' Only the first two vertices of each polyline are compared. A polyline with fewer than two
    ''' points makes the indexing throw.
    ''' </summary>
    Public Shared Function IsSameLineObj(ByVal obj1 As PolyLineBlock, ByVal obj2 As PolyLineBlock) As Boolean
        Dim Ps1() As PointDouble = obj1.ps
        Dim Ps2() As PointDouble = obj2.ps
        If IsSameLine(Ps1(0), Ps1(1), Ps2(0), Ps2(1)) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' For two parallel wall objects, computes on each side of the first object a signed gap h and
    ''' a flag for a board object just beyond it. ParamCol gets two (h, isVisible) collections:
    ''' first for the +90 side, then for the opposite side. The GetObjValue calls also fill each
    ''' GraphyRec, whose type gives layid and layid1 through GetWallPlyByType.
    ''' </summary>
    Public Shared Sub GetGJWallValue(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, _
                                     ByVal fno1 As Integer, ByVal fid1 As Integer, ByVal BoardFno As Integer, _
                                     ByRef ParamCol As Collection)
        Dim lineAng As Double, h1 As Double, h2 As Double, dis As Double
        Dim isVisible1 As Integer, isVisible2 As Integer
        Dim sp As PointDouble, ep As PointDouble, sp1 As PointDouble, ep1 As PointDouble
        Dim GraphicObj As GraphicsBlock, GraphicObj1 As GraphicsBlock
        Dim GraphicRec1 As New GraphyRec
        GraphicObj = CadObj.GetObjValue(fno, fid, GraphicRec1)
        Dim GraphicRec2 As New GraphyRec
        GraphicObj1 = CadObj.GetObjValue(fno1, fid1, GraphicRec2)
        If IsParallelObj(GraphicObj, GraphicObj1) = False Then Exit Sub
        Dim layid As Integer = DBOperationClass.GetWallPlyByType(GraphicRec1.type)
        Dim layid1 As Integer = DBOperationClass.GetWallPlyByType(GraphicRec2.type)
        sp = Nothing
        ep = Nothing
        GraphicObj.GetBegEndPoint(sp, ep)
        lineAng = GetLineAngle(sp, ep) + 90
        sp1 = Nothing
        ep1 = Nothing
        GraphicObj1.GetBegEndPoint(sp1, ep1)
        ' dis is measured from the first object's line to the second object's start. Work
        ' continues only if dis is below half of either layid. With layid 240 and layid1 200, any
        ' dis under 120 passes.
        dis = GetPtToLine(sp, ep, sp1)
        h1 = 0.0#
        h2 = 0.0#
        isVisible1 = 0
        isVisible2 = 0
        If dis < (layid / 2) OrElse dis < (layid1 / 2) Then
            ' OriPt is the midpoint of the first object's ends. startPt is half of layid from it
            ' along lineAng, and EndPt is half of layid1 from CrossPt along the same direction.
            Dim OriPt As New PointDouble((sp.X + ep.X) / 2.0#, (sp.Y + ep.Y) / 2.0#)
            Dim startPt As PointDouble = GetExtendPt(OriPt, lineAng, (layid / 2))
            Dim CrossPt As PointDouble = NormalLineInterSect(OriPt, sp1, ep1)
            Dim EndPt As PointDouble = GetExtendPt(CrossPt, lineAng, (layid1 / 2))
            Dim ang1 As Double = GetLineAngle(startPt, EndPt)
            ' h1 takes the distance between the two offset points. It is negative when
            ' IsSameAngle1 finds startPt to EndPt pointing along lineAng, and positive otherwise.
            If IsSameAngle1(ang1, lineAng) Then
                h1 = -(CalcDistance(startPt, EndPt))
            Else
                h1 = CalcDistance(startPt, EndPt)
            End If
            ' sp2 lies 2 units beyond the first offset. Board objects in the rectangle around it
            ' are loaded in turn, and the first one for which IsVisible holds with sp2 sets the
            ' flag to 1. A Nothing or empty fids array leaves it 0.
            Dim sp2 As PointDouble = GetExtendPt(OriPt, lineAng, ((layid / 2) + 2))
            Dim mbr As New MBRVar
            GetMbrValue(sp2, mbr)
            Dim fids() As Integer = Nothing
            CadObj.GetLayerObj(BoardFno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
            Dim Graphy As GraphicsBlock
            If fids Is Nothing Then
                isVisible1 = 0
            Else
                For i As Integer = 0 To fids.Length - 1
                    Graphy = CadObj.GetObjValue(BoardFno, fids(i))
                    If IsVisible(Graphy, sp2) = True Then
                        isVisible1 = 1
                        Exit For
                    End If
                Next
            End If
            ' Adding 180 repeats the same measurement on the opposite side. lineAng is not wrapped
            ' back below 360.
            lineAng = (lineAng + 180)
            startPt = GetExtendPt(OriPt, lineAng, (layid / 2))
            EndPt = GetExtendPt(CrossPt, lineAng, (layid1 / 2))
            ang1 = GetLineAngle(startPt, EndPt)
            If IsSameAngle1(ang1, lineAng) Then
                h2 = -(CalcDistance(startPt, EndPt))
            Else
                h2 = CalcDistance(startPt, EndPt)
            End If
            sp2 = GetExtendPt(OriPt, lineAng, ((layid / 2) + 2))
            GetMbrValue(sp2, mbr)
            fids = Nothing
            CadObj.GetLayerObj(BoardFno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
            If fids Is Nothing Then
                isVisible2 = 0
            Else
                For i As Integer = 0 To fids.Length - 1
                    Graphy = CadObj.GetObjValue(BoardFno, fids(i))
                    If IsVisible(Graphy, sp2) = True Then
                        isVisible2 = 1
                        Exit For
                    End If
                Next
            End If
            ' ParamCol is replaced only on this path, so rejected inputs leave the caller's
            ' collection as it was.
            ParamCol = New Collection
            Dim Param As Collection = New Collection
            Param.Add(h1) '桥墩的另一个隔水板关系起点，相对中心点的位置
            Param.Add(isVisible1) '隔水板是否在本回路桥墩内部
            ParamCol.Add(Param)
            Param = New Collection
            Param.Add(h2) '桥墩的另一个隔水板关系起点，相对中心点的位置
            Param.Add(isVisible2) '隔水板是否在本回路桥墩内部
            ParamCol.Add(Param)
        End If
    End Sub
    ''' <summary>
    ''' Requires both objects to be polylines with exactly five stored points. For each edge of the
    ''' pole outline from GetPolePs, it collects four items: that edge, the matching edge of the
    ''' second polyline, the distance between them, and a girder-contact flag.
    ''' </summary>
    Public Shared Sub GetGJPoleValue(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal fno1 As Integer, ByVal fid1 As Integer, ByVal GirderFno As Integer, ByRef ParamCol As Collection)
        Dim GraphyRec As New GraphyRec
        Dim Obj As GraphicsBlock = CadObj.GetObjValue(fno, fid, GraphyRec)
        Dim GraphyRec1 As New GraphyRec
        Dim Obj1 As GraphicsBlock = CadObj.GetObjValue(fno1, fid1, GraphyRec1)
        If Not TypeOf Obj Is PolyLineBlock Then Exit Sub
        If Not TypeOf Obj1 Is PolyLineBlock Then Exit Sub
        If DirectCast(Obj, PolyLineBlock).ps.Length <> 5 Then Exit Sub '桥墩必须为五边形
        If DirectCast(Obj1, PolyLineBlock).ps.Length <> 5 Then Exit Sub
        Dim index As Integer = 0
        Dim status As Integer = GraphyRec.status
        Dim base_cpt_itemid = 0, blank_cpt_itemid = 0, mix_cpt_itemid = 0
        LayParamClass.Getlay_cpt_itemIds(status, base_cpt_itemid, index, blank_cpt_itemid, mix_cpt_itemid)
        Dim InDiameter As Double = 0, WallThick As Double = 0
        Dim Ori As New PointDouble
        LayParamClass.GetPoleParam(CadObj, fno, fid, Ori.X, Ori.Y, InDiameter, WallThick)
        Dim MidArr() As PointDouble = Nothing
        Dim AbutId = DBOperationClass.GetPubId(GraphyRec.type)
        Dim GraphyId As Integer = DBOperationClass.GetGraphytype(AbutId)
        ' GetPolePs fills MidArr from the centre, diameter, wall thickness and ids read above.
        ' MidArr needs at least two points, because its first two are indexed next.
        GraphySizeClass.GetPolePs(Ori, InDiameter, MidArr, AbutId, GraphyId, WallThick)
        Dim InArr(4) As PointDouble
        Dim sp2 As PointDouble = MidArr(0), ep2 As PointDouble = MidArr(1), i As Integer = 0, j As Integer = 0
        Dim ps As PointDouble() = DirectCast(Obj1, PolyLineBlock).ps
        ' Finds the first edge of Obj1 parallel to MidArr's first edge, then rotates Obj1's points
        ' into InArr. If ps(i) is closer to that edge's line than the comparison point, InArr
        ' starts at ps(i); otherwise it starts at ps(i+2). With i = 1 and the first case, InArr is
        ' ps(1), ps(2), ps(3), ps(4), ps(0). If no edge is parallel, InArr keeps its initial
        ' elements.
        For i = 0 To ps.Length - 2
            Dim sp1 As PointDouble = ps(i), ep1 As PointDouble = ps(i + 1)
            If IsParallel(sp1, ep1, sp2, ep2) Then
                Dim dis1 As Double = GetPtToLine(MidArr(0), MidArr(1), ps(i))
                Dim thirdPt As PointDouble = Nothing
                ' For i of 2 or 3, the point just before the edge is compared instead of the one
                ' two after it.
                If (i + 2) > (ps.Length - 2) Then
                    thirdPt = ps(i - 1)
                Else
                    thirdPt = ps(i + 2)
                End If
                Dim dis2 As Double = GetPtToLine(MidArr(0), MidArr(1), thirdPt)
                If dis1 < dis2 Then
                    For j = 0 To 4
                        Dim num As Integer = (i + j) Mod 5
                        InArr(j) = ps(num)
                    Next
                Else
                    For j = 0 To 4
                        Dim num As Integer = (i + 2 + j) Mod 5
                        InArr(j) = ps(num)
                    Next
                End If
                Exit For
            End If
        Next
        ' link has five slots, so MidArr may hold at most six points. A slot becomes 1 when any
        ' girder object in the edge's rectangle gives a non-empty GetTowGraphyPt with the edge;
        ' otherwise it stays 0.
        Dim link(4) As Integer
        For i = 0 To MidArr.Length - 2
            Dim obj11 As GraphicsBlock = ConstructGraphy(MidArr(i), MidArr(i + 1))
            Dim mbr As New MBRVar
            GetMbrValue(obj11, mbr)
            Dim fids() As Integer = Nothing
            CadObj.GetLayerObj(GirderFno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
            If fids Is Nothing Then
                link(i) = 0
                Continue For
            End If
            For k As Integer = 0 To fids.Length - 1
                Dim obj2 As GraphicsBlock = CadObj.GetObjValue(GirderFno, fids(k))
                Dim crossPt As PointDouble = GetTowGraphyPt(obj11, obj2)
                If IsPtDblNothing(crossPt) Then
                    Continue For
                Else
                    link(i) = 1
                End If
            Next
        Next
        ' Each Param keeps its four items in fixed order, and readers take them by position. The
        ' distance is from InArr(i) to the line through the i-th MidArr edge.
        ParamCol = New Collection
        For i = 0 To MidArr.Length - 2
            Dim Param As New Collection
            Param.Add(ConstructGraphy(MidArr(i), MidArr(i + 1))) '线1
            Param.Add(ConstructGraphy(InArr(i), InArr(i + 1))) '线2
            Dim dis As Double = GetPtToLine(MidArr(i), MidArr(i + 1), InArr(i))
            Param.Add(dis) '两个线的间距
            Param.Add(link(i)) '标记是否需要与支撑杆件连接
            ParamCol.Add(Param)
        Next
    End Sub
    ''' <summary>
    ''' Single-object form of the pole routine. It performs the same outline and girder-contact
    ''' steps but has no second polyline, so each Param holds Nothing and 0 in the second and third
    ''' places, keeping the four-item layout.
    ''' </summary>
    Public Shared Sub GetGJPoleValue(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal GirderFno As Integer, ByRef ParamCol As Collection)
        Dim GraphyRec As New GraphyRec
        Dim Obj As GraphicsBlock = CadObj.GetObjValue(fno, fid, GraphyRec)
     
        If Not TypeOf Obj Is PolyLineBlock Then Exit Sub
     
        If DirectCast(Obj, PolyLineBlock).ps.Length <> 5 Then Exit Sub '桥墩必须为五边形
       
        Dim index As Integer = 0
        Dim status As Integer = GraphyRec.status
        Dim base_cpt_itemid = 0, blank_cpt_itemid = 0, mix_cpt_itemid = 0
        LayParamClass.Getlay_cpt_itemIds(status, base_cpt_itemid, index, blank_cpt_itemid, mix_cpt_itemid)
        Dim InDiameter As Double = 0, WallThick As Double = 0
        Dim Ori As New PointDouble
        LayParamClass.GetPoleParam(CadObj, fno, fid, Ori.X, Ori.Y, InDiameter, WallThick)
        Dim MidArr() As PointDouble = Nothing
        Dim AbutId = DBOperationClass.GetPubId(GraphyRec.type)
        Dim GraphyId As Integer = DBOperationClass.GetGraphytype(AbutId)
        GraphySizeClass.GetPolePs(Ori, InDiameter, MidArr, AbutId, GraphyId, WallThick)
        ' This is the same girder-contact scan as in the two-object overload, one flag per MidArr
        ' edge.
        Dim link(4) As Integer
        For i = 0 To MidArr.Length - 2
            Dim obj11 As GraphicsBlock = ConstructGraphy(MidArr(i), MidArr(i + 1))
            Dim mbr As New MBRVar
            GetMbrValue(obj11, mbr)
            Dim fids() As Integer = Nothing
            CadObj.GetLayerObj(GirderFno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
            If fids Is Nothing Then
                link(i) = 0
                Continue For
            End If
            For k As Integer = 0 To fids.Length - 1
                Dim obj2 As GraphicsBlock = CadObj.GetObjValue(GirderFno, fids(k))
                Dim crossPt As PointDouble = GetTowGraphyPt(obj11, obj2)
                If IsPtDblNothing(crossPt) Then
                    Continue For
                Else
                    link(i) = 1
                End If
            Next
        Next
        ' Only edges and contact flags carry information here; the placeholders stay fixed for
        ' every edge.
        ParamCol = New Collection
        For i = 0 To MidArr.Length - 2
            Dim Param As New Collection
            Param.Add(ConstructGraphy(MidArr(i), MidArr(i + 1))) '线1
            Param.Add(Nothing) '线2
            Param.Add(0) '两个线的间距
            Param.Add(link(i)) '标记是否需要与支撑杆件连接
            ParamCol.Add(Param)
        Next
    End Sub
End Class
