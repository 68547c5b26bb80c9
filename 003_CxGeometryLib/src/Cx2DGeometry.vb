' Shared 2D geometry helpers over CadLib graphic blocks: point-set and shape tests, arc direction
' and extension, bounding-box rings, point ordering, translation, band areas built around a line
' or arc, and detection of a strip's two long parallel edges. Arc routines share one convention:
' centre and radius come from the arc's DblMbr, and the sweep passed to GetExtendPt or
' ConstructGraphy runs from 360 minus EndAng to 360 minus StartAng. The strip methods form a
' chain: TransAreaobjToLineObj splits an area into edges, GetMaxParallelLine picks the longest
' edge and a parallel partner, GetStripWidth rounds their distance, and GetStripLocationPara
' offsets one edge by half that width. The class has no fields. JudgeIsInterBySide reads the
' shared PubModule.CadObj, and GetMoveObj changes a TextObjectBlock in place.
Option Strict Off
Option Explicit On
Imports CadLib
Imports CXSolidClass
Imports GraphicsMathLib

Public Class Cx2DGeometry
    ''' <summary>
    ''' 判断点是否在同一条直线上
    ''' </summary>
    Public Shared Function JudgePointIsOneline(ByVal psArr As PointDouble()) As Boolean
        ' Fewer than two points cannot define a line, so the set is rejected.
        If psArr.Count <= 1 Then Return False
        Dim pStart As PointDouble = psArr(0)
        Dim PEnd As PointDouble = psArr(psArr.Length - 1)

        ' When the first and last points coincide there is no reference segment, so the result is
        ' False even if every point is identical.
        If ComponentMath.IsSamePoint(pStart, PEnd) Then Return False
        Dim i As Integer = 0
        ' The reference is the segment from the first point to the last one, and each point, ends
        ' included, must pass ComponentMath.IsOnSect against it.
        For i = 0 To psArr.Length - 1
            If ComponentMath.IsOnSect(psArr(i), pStart, PEnd) <> True Then Return False
        Next
        Return True
    End Function


    ''' <summary>判断给的点是否在图形内</summary>
    Public Shared Function IsPointInGraphy(graphy As GraphicsBlock, pt As PointDouble) As Boolean
        ' A point counts as inside when either the visibility test or the on-path test passes, so
        ' points on the outline also return True.
        If LayerObjectClass.IsVisible(graphy, pt) = True OrElse OverlayClass.IsOnObjPath(graphy, pt) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>是否是闭合且连续的图形</summary>
    Public Shared Function BoolGraphClosedAndContinuous(obj As GraphicsBlock) As Boolean
        If obj Is Nothing Then Return False
        Try
            ' obj is passed both as the source and as the third argument, so the curves converted
            ' below come from whatever state this call leaves obj in.
            LayerObjectClass.GetExtenGraphy(obj, 0, obj, False)
            '生成三维体
            Dim lst As List(Of CxCurve) = TransformCx2DAnd3D.TransformUnionBlockToCxCruves(obj, 0)
            ' Closure is tested by trying to extrude the curves 100 units along Z. A null solid,
            ' or any exception during conversion or extrusion, is reported as not closed and
            ' continuous.
            Dim solid As CxSolid = CxSolid.CreateByFaceAndDirect(lst, CxXYZ.BasisZ * 100)
            If solid Is Nothing Then Return False
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>根据一条圆弧判断方向逆时针true</summary>
    Public Shared Function IsArcClockWise(arcObj As ArcBlock) As Boolean
        ' Centre and radius are read from the arc's bounding rectangle, not from the arc's own
        ' fields.
        Dim viewOrig = ComponentMath.GetOriginPtByMbr(arcObj.DblMbr)
        Dim viewHeight = ComponentMath.GetRadiusByMbr(arcObj.DblMbr)

        Dim begPt As New PointDouble, endPt As New PointDouble
        arcObj.GetBegEndPoint(begPt, endPt)
        ' Start and end are swapped as well as mirrored, so the sweep stays ascending. For
        ' example, StartAng 30 and EndAng 120 give a sweep from 240 to 330.
        Dim newStartAng = 360 - arcObj.EndAng
        Dim newEndAng = 360 - arcObj.StartAng
        Dim extendSPt = ComponentMath.GetExtendPt(viewOrig, newStartAng, viewHeight)
        Dim extendEPt = ComponentMath.GetExtendPt(viewOrig, newEndAng, viewHeight)
        ' midPt lies on the arc at the middle of the converted sweep and gives the third point of
        ' the turn test.
        Dim midPt = ComponentMath.GetExtendPt(viewOrig, (newStartAng + newEndAng) / 2, viewHeight)

        Dim m1 As Double = (midPt.X - extendSPt.X) * (extendEPt.Y - midPt.Y) - (midPt.Y - extendSPt.Y) * (extendEPt.X - midPt.X)
        ' m2 is the 2D cross product of (mid - begin) and (end - mid). Example: begin (1,0), mid
        ' (0,1), end (-1,0) gives (-1)(-1) - (1)(-1) = 2 > 0, so the result is True for this
        ' counterclockwise turn in a y-up frame.
        Dim m2 As Double = (midPt.X - begPt.X) * (endPt.Y - midPt.Y) - (midPt.Y - begPt.Y) * (endPt.X - midPt.X)
        Dim isClockWise As Boolean = False
        If m2 > 0 Then isClockWise = True
        Return isClockWise
    End Function
    ''' <summary>
    ''' Uses the same cross-product test on three given points. Collinear points give 0, so the
    ''' result is False.
    ''' </summary>
    Public Shared Function IsArcClockWise(spt As PointDouble, ept As PointDouble, midPt As PointDouble) As Boolean
        Dim m1 As Double = (midPt.X - spt.X) * (ept.Y - midPt.Y) - (midPt.Y - spt.Y) * (ept.X - midPt.X)
        Dim isClockWise As Boolean = False
        If m1 > 0 Then isClockWise = True
        Return isClockWise
    End Function
    ''' <summary>圆弧延长一段距离</summary>
    Public Shared Function GetExtendArc(arc As ArcBlock, len As Double) As GraphicsBlock
        Dim viewOrig = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
        Dim viewHeight = ComponentMath.GetRadiusByMbr(arc.DblMbr)
        Dim newStartAng = 360 - arc.EndAng
        Dim newEndAng = 360 - arc.StartAng
        ' The length is treated as arc length: len / radius is the angle in radians, then
        ' converted to degrees. Example: radius 100 and len 50 give 0.5 rad, about 28.65 degrees,
        ' added to the end of the sweep.
        Dim extAng = len / viewHeight * 180 / Math.PI
        newEndAng += extAng
        ' A negative start is moved up a full turn, and the end moves with it so the sweep size is
        ' preserved.
        If newStartAng < 0 Then
            newStartAng += 360
            newEndAng += 360
        End If
        ' A reversed sweep (possible with a negative len) or an end beyond two full turns returns
        ' Nothing instead of an arc.
        If newStartAng > newEndAng Then Return Nothing
        If newEndAng > 720 Then Return Nothing
        Dim extendArc = LayerObjectClass.ConstructGraphy(viewOrig, viewHeight, newStartAng, newEndAng)
        Return extendArc
    End Function

    ''' <summary>获取矩形mbr转化的点数组</summary>
    Public Shared Function GetMbrToPs(mbr As MBRDoubleVar) As PointDouble()
        If mbr Is Nothing Then Return Nothing
        Dim mbrPs(4) As PointDouble
        Dim xMin, xMax, yMin, yMax As Double
        xMin = mbr.XMin
        xMax = mbr.XMax
        yMin = mbr.YMin
        yMax = mbr.YMax
        mbrPs(0) = New PointDouble(xMin, yMax)
        mbrPs(1) = New PointDouble(xMin, yMin)
        mbrPs(2) = New PointDouble(xMax, yMin)
        mbrPs(3) = New PointDouble(xMax, yMax)
        mbrPs(4) = New PointDouble(xMin, yMax)
        Return mbrPs
    End Function
    ''' <summary>获取矩形mbr转化的点数组</summary>
    Public Shared Function GetMbrToPs(mbr As MBRVar) As PointDouble()
        If mbr Is Nothing Then Return Nothing
        Dim mbrPs(4) As PointDouble
        Dim xMin, xMax, yMin, yMax As Double
        xMin = mbr.XMin
        xMax = mbr.XMax
        yMin = mbr.YMin
        yMax = mbr.YMax
        mbrPs(0) = New PointDouble(xMin, yMax)
        mbrPs(1) = New PointDouble(xMin, yMin)
        mbrPs(2) = New PointDouble(xMax, yMin)
        mbrPs(3) = New PointDouble(xMax, yMax)
        mbrPs(4) = New PointDouble(xMin, yMax)
        Return mbrPs
    End Function

    ''' <summary>
    ''' obj is cast directly to UnionBlock, so any other block type throws. The box is the rectangle
    ''' from GetMbrValue over the sampled points only: each child's begin and end points, plus three
    ''' points on each arc.
    ''' </summary>
    Public Shared Function GetObjMbr(obj As GraphicsBlock) As MBRVar
        Dim tempPs As PointDouble() = Nothing
        For Each tempObj As GraphicsBlock In DirectCast(obj, UnionBlock).data
            Dim Begpt, endpt As New PointDouble
            tempObj.GetBegEndPoint(Begpt, endpt)
            If tempPs Is Nothing Then
                ' The first child creates a two-slot array. Each later child grows it by two with
                ' ReDim Preserve.
                ReDim tempPs(1)
            Else
                ReDim Preserve tempPs(tempPs.Length - 1 + 2)
            End If
            ' The end point goes in the second-to-last slot and the begin point in the last. The
            ' order does not affect a bounding box.
            tempPs(tempPs.Length - 1) = Begpt
            tempPs(tempPs.Length - 2) = endpt
            If TypeOf tempObj Is ArcBlock Then
                Dim tempArc As ArcBlock = DirectCast(tempObj, ArcBlock)
                Dim viewOrig = ComponentMath.GetOriginPtByMbr(tempArc.DblMbr)
                Dim viewHeight = ComponentMath.GetRadiusByMbr(tempArc.DblMbr)
                Dim newStartAng = 360 - tempArc.EndAng
                Dim newEndAng = 360 - tempArc.StartAng
                ' Arc samples sit at the sweep middle and a quarter of the sweep on either side.
                ' Example: a sweep of 240..330 gives arcAng 90 and samples at 285, 307.5 and 262.5
                ' degrees.
                Dim arcAng = Math.Abs(newStartAng - newEndAng)
                Dim extendPt = ComponentMath.GetExtendPt(viewOrig, (newStartAng + newEndAng) / 2, viewHeight)
                Dim extendPt1 = ComponentMath.GetExtendPt(viewOrig, (newStartAng + newEndAng) / 2 + arcAng / 4, viewHeight)
                Dim extendPt2 = ComponentMath.GetExtendPt(viewOrig, (newStartAng + newEndAng) / 2 - arcAng / 4, viewHeight)
                If tempPs Is Nothing Then
                    ReDim tempPs(2)
                Else
                    ' Three more slots are appended for the arc samples, after the begin and end
                    ' points already stored for this child.
                    ReDim Preserve tempPs(tempPs.Length - 1 + 3)
                End If
                tempPs(tempPs.Length - 3) = extendPt
                tempPs(tempPs.Length - 2) = extendPt1
                tempPs(tempPs.Length - 1) = extendPt2
            End If
        Next

        Dim mbrVar As MBRVar = Nothing
        LayerObjectClass.GetMbrValue(tempPs, mbrVar)
        Return mbrVar
    End Function
    ''' <summary>图形所有的点，排序规则如点的内部规则</summary>
    Public Shared Sub GraphyTransOrderPs(obj As GraphicsBlock, ByRef rePs As PointDouble())
        ' For a union, the points are collected and then sorted by TransOrderPs. For a polyline,
        ' rePs becomes a reference to the polyline's own ps array, so later writes through rePs
        ' change the polyline. Any other type leaves rePs as it was.
        If obj Is Nothing Then Return
        If TypeOf (obj) Is UnionBlock Then
            LayerObjectClass.UnionTransOrderPs(CType(obj, UnionBlock), rePs)
            LayerObjectClass.TransOrderPs(rePs)
        ElseIf TypeOf (obj) Is PolyLineBlock Then
            rePs = CType(obj, PolyLineBlock).ps
        End If
    End Sub


    ''' <summary>图形所有的点，排序规则如点的内部规则</summary>
    Public Shared Function GraphyTransOrderPs(topObj As GraphicsBlock) As PointDouble()
        ' The input is converted with CType to UnionBlock, so only unions are accepted here. A
        ' null input returns Nothing.
        Dim rePs As PointDouble() = Nothing
        If Not topObj Is Nothing Then
            LayerObjectClass.UnionTransOrderPs(CType(topObj, UnionBlock), rePs)
            LayerObjectClass.TransOrderPs(rePs)
        End If
        Return rePs
    End Function


    Public Shared Sub Orderps(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble)
        ' Points whose X values differ by less than 2 are treated as a vertical pair and ordered
        ' by ascending Y; other pairs are ordered by ascending X. Example: (10,5) and (11,1)
        ' differ by 1 in X, so they swap to give (11,1), (10,5).
        If Math.Abs(pt1.X - pt2.X) < 2 Then
            If pt1.Y > pt2.Y Then
                Dim ptTemp As PointDouble
                ptTemp = pt1
                pt1 = pt2
                pt2 = ptTemp
            End If
        Else
            If pt1.X > pt2.X Then
                Dim ptTemp As PointDouble
                ptTemp = pt1
                pt1 = pt2
                pt2 = ptTemp
            End If
        End If
    End Sub


    Public Shared Sub SetDirectionPt(Begpt As PointDouble, Endpt As PointDouble, ByRef NewBegpt As PointDouble, ByRef NewEndpt As PointDouble)
        ' The dominant axis decides the ordering: Y when |dx| is smaller than |dy| by more than
        ' 1e-5, otherwise X. Example: (0,10) and (3,0) have |dx| 3 < |dy| 10, and 10 is not below
        ' 0, so the new begin is (3,0). Equal coordinates fall to the swap branch.
        If Math.Abs(Begpt.X - Endpt.X) + 0.00001 < Math.Abs(Begpt.Y - Endpt.Y) Then
            If Begpt.Y + 0.00001 < Endpt.Y Then
                NewBegpt = Begpt
                NewEndpt = Endpt
            Else
                NewBegpt = Endpt
                NewEndpt = Begpt
            End If
        Else
            If Begpt.X + 0.00001 < Endpt.X Then
                NewBegpt = Begpt
                NewEndpt = Endpt
            Else
                NewBegpt = Endpt
                NewEndpt = Begpt
            End If
        End If
    End Sub

    Public Shared Function OrderDisorderPs(ps As PointDouble()) As PointDouble()
        ' The points are sorted by angle around their centroid. The list is then rotated to start
        ' at the point with the largest X, using the largest Y among X values within 1 of each
        ' other. Arrays of two or fewer points are returned untouched.
        If ps.Length <= 2 Then Return ps
        Dim sumX As Double = 0, sumY As Double = 0
        For Each pt As PointDouble In ps
            sumX = sumX + pt.X
            sumY = sumY + pt.Y
        Next
        Dim orgPt As New PointDouble(sumX / ps.Length, sumY / ps.Length)
        ' The sentinel is far below any real coordinate, so the first point always replaces it.
        ' This makes topPoint one of the input points.
        Dim topPoint As New PointDouble(-2147483648.0, -2147483648.0)
        Dim tmpPs As New List(Of PointDouble), ptAng As New List(Of Double)
        For Each pt As PointDouble In ps
            ' X must exceed the current top by more than 1 to win. Within that tolerance, Y must
            ' be larger by more than 1.
            If topPoint.X + 1 < pt.X Then
                topPoint = pt
            ElseIf Math.Abs(topPoint.X - pt.X) < 1 Then '相等的时候取y较大的值
                If topPoint.Y + 1 < pt.Y Then
                    topPoint = pt
                End If
            End If
            If ComponentMath.IsSamePoint(pt, orgPt) Then
                tmpPs.Add(pt)
                ' A point at the centroid has no direction, so it takes the angle of the point
                ' added just before it, or 0 when it is the first point.
                ptAng.Add(If(ptAng.Count > 0, ptAng(ptAng.Count - 1), 0))
            Else
                Dim tempAng As Double = ComponentMath.GetLineAngle(pt, orgPt)
                tmpPs.Add(pt)
                ptAng.Add(tempAng)
            End If
        Next
        ' ps is ByVal, so clearing it only resets the local reference for rebuilding the output.
        ' The caller's array is not modified.
        ps = Nothing

        ' tempPt holds the point settled at the previous index. Until one is settled it keeps the
        ' default PointDouble, and IsPtDblNothing on it selects which tie rule applies.
        Dim tempPt = New PointDouble '最原始的点
        ' Exchange sort by ascending angle, moving each point together with its angle. Angles
        ' within 1 degree are treated as ties and resolved by distance rather than by angle.
        For i As Integer = 0 To tmpPs.Count - 2
            For j As Integer = i + 1 To tmpPs.Count - 1
                If ptAng(i) > ptAng(j) Then '角度大的排后面
                    Dim p1 As PointDouble = tmpPs(i)
                    Dim a1 As Double = ptAng(i)
                    tmpPs(i) = tmpPs(j)
                    ptAng(i) = ptAng(j)
                    tmpPs(j) = p1
                    ptAng(j) = a1
                ElseIf Math.Abs(ptAng(i) - ptAng(j)) < 1 Then '角度相等的情况
                    Dim dist1 As Double = ComponentMath.CalcDistance(orgPt, tmpPs(i))
                    Dim dist2 As Double = ComponentMath.CalcDistance(orgPt, tmpPs(j))
                    ' For a tie, the rule compares each point's distance from the centroid with
                    ' the direction from point j to point i.
                    Dim ang = ComponentMath.GetLineAngle(tmpPs(j), tmpPs(i))
                    Dim needChange As Boolean = False
                    If ComponentMath.IsPtDblNothing(tempPt) Then
                        ' With no previous point, the two swap only when i is nearer the centroid
                        ' and the j-to-i direction matches i's angle within 1 degree.
                        If dist1 < dist2 AndAlso Math.Abs(ptAng(i) - ang) < 1 Then
                            needChange = True
                        End If
                    Else
                        Dim dist3 = ComponentMath.CalcDistance(tempPt, tmpPs(i))
                        Dim dist4 = ComponentMath.CalcDistance(tempPt, tmpPs(j))
                        ' With a previous point, a swap is considered only when j is closer to
                        ' that point than i. The pair then swaps if i is nearer the centroid with
                        ' the direction aligned, or farther with the direction opposite (180
                        ' degrees apart within 1).
                        If dist4 < dist3 Then
                            If dist1 < dist2 AndAlso Math.Abs(ptAng(i) - ang) < 1 Then
                                needChange = True
                            ElseIf dist1 > dist2 AndAlso Math.Abs(Math.Abs(ptAng(i) - ang) - 180) < 1 Then
                                needChange = True
                            End If
                        End If
                    End If
                    If needChange Then
                        Dim p1 As PointDouble = tmpPs(i)
                        Dim a1 As Double = ptAng(i)
                        tmpPs(i) = tmpPs(j)
                        ptAng(i) = ptAng(j)
                        tmpPs(j) = p1
                        ptAng(j) = a1
                    End If
                End If
            Next
            ' After the inner loop, position i is final, and its point becomes the reference for
            ' ties at the next position.
            tempPt = tmpPs(i)
        Next
        ' IndexOf returns the first equal element. Example: (0,0),(10,0),(10,10),(0,10) give
        ' centroid (5,5) and topPoint (10,10), so the output starts there and wraps around the
        ' sorted list.
        Dim sIndex As Integer = tmpPs.IndexOf(topPoint)
        ' Each sorted point is emitted exactly once, starting at sIndex and wrapping to 0 after
        ' the last.
        For i As Integer = 0 To tmpPs.Count - 1
            Dim p As PointDouble = tmpPs(sIndex)
            If ps Is Nothing Then
                ReDim ps(0)
            Else
                ReDim Preserve ps(ps.Length - 1 + 1)
            End If
            ps(ps.Length - 1) = p
            sIndex = sIndex + 1
            If sIndex > tmpPs.Count - 1 Then sIndex = 0
        Next
        Return ps
    End Function

    ''' <summary>设置线移动后的值</summary>
    Public Shared Function GetMoveObj(obj As GraphicsBlock, moveDist As Double, moveAngle As Double) As GraphicsBlock
        ' A zero distance returns the same instance. Polylines, arcs, ellipses and unions are
        ' rebuilt as new objects; text is moved in place; any other type yields Nothing.
        If obj Is Nothing Then Return Nothing
        If moveDist = 0 Then Return obj
        Dim moveObj As GraphicsBlock = Nothing
        If TypeOf obj Is PolyLineBlock Then
            Dim tempPts(CType(obj, PolyLineBlock).ps.Length - 1) As PointDouble
            For i As Integer = 0 To CType(obj, PolyLineBlock).ps.Length - 1
                ' Every vertex is shifted by the same distance along moveAngle, so the shape
                ' itself is unchanged.
                tempPts(i) = ComponentMath.GetExtendPt(CType(obj, PolyLineBlock).ps(i), moveAngle, moveDist)
            Next
            moveObj = LayerObjectClass.ConstructGraphy(tempPts)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim viewOrig = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim viewHeight = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            Dim newStartAng As Double = 360 - CType(obj, ArcBlock).EndAng
            Dim newEndAng As Double = 360 - CType(obj, ArcBlock).StartAng
            ' Only the centre moves. Radius and the converted sweep are kept, so the arc is an
            ' exact translate.
            viewOrig = ComponentMath.GetExtendPt(viewOrig, moveAngle, moveDist)
            moveObj = LayerObjectClass.ConstructGraphy(viewOrig, viewHeight, newStartAng, newEndAng)
        ElseIf TypeOf obj Is EllipseBlock Then
            Dim viewOrig = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim viewHeight = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            viewOrig = ComponentMath.GetExtendPt(viewOrig, moveAngle, moveDist)
            ' The ellipse is rebuilt from its bounding-rectangle centre and a single radius from
            ' GetRadiusByMbr.
            moveObj = LayerObjectClass.ConstructGraphy(viewOrig, viewHeight)
        ElseIf TypeOf obj Is UnionBlock Then
            Dim tempSubObj As GraphicsBlock = Nothing
            Dim moveUnion As New UnionBlock
            ' Union children are indexed from 1. Only polyline and arc children are moved and
            ' added; children of any other type are left out of the result.
            For i As Integer = 1 To CType(obj, UnionBlock).data.Count
                tempSubObj = TryCast(CType(obj, UnionBlock).data(i), GraphicsBlock)
                If TypeOf tempSubObj Is PolyLineBlock Then
                    Dim tempPts(CType(tempSubObj, PolyLineBlock).ps.Length - 1) As PointDouble
                    For j As Integer = 0 To CType(tempSubObj, PolyLineBlock).ps.Length - 1
                        tempPts(j) = ComponentMath.GetExtendPt(CType(tempSubObj, PolyLineBlock).ps(j), moveAngle, moveDist)
                    Next
                    tempSubObj = LayerObjectClass.ConstructGraphy(tempPts)
                    moveUnion.data.Add(tempSubObj)
                ElseIf TypeOf tempSubObj Is ArcBlock Then
                    Dim viewOrig = ComponentMath.GetOriginPtByMbr(tempSubObj.DblMbr)
                    Dim viewHeight = ComponentMath.GetRadiusByMbr(tempSubObj.DblMbr)
                    Dim newStartAng As Double = 360 - CType(tempSubObj, ArcBlock).EndAng
                    Dim newEndAng As Double = 360 - CType(tempSubObj, ArcBlock).StartAng
                    viewOrig = ComponentMath.GetExtendPt(viewOrig, moveAngle, moveDist)
                    tempSubObj = LayerObjectClass.ConstructGraphy(viewOrig, viewHeight, newStartAng, newEndAng)
                    moveUnion.data.Add(tempSubObj)
                End If
            Next
            ' The union's bounding rectangle is recomputed after all moved children have been
            ' added.
            LayerObjectClass.SetUnionDblMbr(moveUnion)
            moveObj = moveUnion
        ElseIf TypeOf obj Is TextObjectBlock Then
            Dim tempPT As New PointDouble
            tempPT.X = DirectCast(obj, TextObjectBlock).X
            tempPT.Y = DirectCast(obj, TextObjectBlock).Y
            tempPT = ComponentMath.GetExtendPt(tempPT, moveAngle, moveDist)
            ' The text block's own coordinates are overwritten, so the caller's object moves and
            ' is also the return value.
            DirectCast(obj, TextObjectBlock).X = tempPT.X
            DirectCast(obj, TextObjectBlock).Y = tempPT.Y
            moveObj = obj
        End If

        If moveObj Is Nothing Then
            Return Nothing
        End If
        ' Pen and pattern codes are copied, so rebuilt geometry keeps the source's drawing style.
        moveObj.PenCode = obj.PenCode
        moveObj.PatternCode = obj.PatternCode
        Return moveObj
    End Function
    ''' <summary>平移直线</summary>
    Public Shared Sub GetMoveObj(obj As GraphicsBlock, Movedist As Double, MoveAngle As Double, ByRef MoveObj As GraphicsBlock)
        If obj Is Nothing Then Exit Sub
        Dim i As Integer = 0
    End Sub

    Public Shared Function TheCircleObjSplitToTwoSegments(obj As GraphicsBlock) As GraphicsBlock
        ' Only blocks classified as a circle ("圆形") are split. The two halves use sweeps of 0..180
        ' and 180..360 passed directly, and are combined into one block. Other blocks are returned
        ' unchanged.
        Dim JMType = SameGraphyClass.GetJMType(obj)
        If JMType = "圆形" Then
            Dim orgPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            Dim graphy(1) As GraphicsBlock
            graphy(0) = LayerObjectClass.ConstructGraphy(orgPt, radius, 0, 180)
            graphy(1) = LayerObjectClass.ConstructGraphy(orgPt, radius, 180, 360)
            obj = LayerObjectClass.ConstructGraphy(graphy)
        End If
        Return obj
    End Function

    ''' <summary>判断一个图形栏杆是否与另一图形相交</summary>
    Public Shared Function JudgeIsInterBySide(objGraphy As GraphicsBlock, outSideDir As CxXYZ, basePt As PointDouble, width As Double) As Boolean
        Dim cenPt As New PointDouble
        Dim cenVecPoint As New PointDouble(outSideDir.X, outSideDir.Y)
        ' The two angles point from the vector tip to the origin and back, giving opposite
        ' directions along outSideDir.
        Dim downAngle As Double = ComponentMath.GetLineAngle(cenVecPoint, cenPt)
        Dim upAngle As Double = ComponentMath.GetLineAngle(cenPt, cenVecPoint)
        Dim downPt = ComponentMath.GetExtendPt(basePt, downAngle, width / 2)
        ' The probe is a segment of length width centred on basePt along outSideDir. Example:
        ' width 10 puts each end 5 units from basePt.
        Dim upPt = ComponentMath.GetExtendPt(basePt, upAngle, width / 2)

        Dim lineObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(downPt, upPt)
        Dim rsGraphys As GraphicsBlock() = Nothing
        ' The overlay is computed against the shared PubModule.CadObj. Any returned piece counts
        ' as an intersection.
        OverlayClass.GetOverObj1Graphy(PubModule.CadObj, lineObj, objGraphy, rsGraphys)
        If rsGraphys Is Nothing OrElse rsGraphys.Count <= 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>从传入的对象集合中获得当前图形</summary>
    Public Shared Function GetGraphyByObjCol(ByVal ObjCol As Collection, ByRef obj As GraphicsBlock) As Boolean
        ' A null or empty collection returns False. Every other input returns True.
        If ObjCol Is Nothing OrElse ObjCol.Count = 0 Then Return False
        ' Collection indices start at 1. A single item that is neither CxLine nor CxArc leaves
        ' obj unchanged, and the call still returns True.
        If ObjCol.Count = 1 Then
            If TypeOf ObjCol(1) Is CxLine Then
                Dim curveItem As CxLine = ObjCol(1)
                Dim tempPs() As PointDouble = Nothing
                ReDim tempPs(1)
                tempPs(0).X = curveItem.Starxyz.X
                tempPs(0).Y = curveItem.Starxyz.Y
                tempPs(1).X = curveItem.Endxyz.X
                tempPs(1).Y = curveItem.Endxyz.Y
                Dim lineObj = LayerObjectClass.ConstructGraphy(tempPs(0), tempPs(1))
                obj = lineObj
                Return True
            ElseIf TypeOf ObjCol(1) Is CxArc Then
                Dim CxCurve As CxArc = ObjCol(1)
                Dim arcObj As New ArcBlock
                Dim orgpt As PointDouble
                orgpt.X = CxCurve.Orig.X
                orgpt.Y = CxCurve.Orig.Y
                Dim radius As Double = CxCurve.Radius
                Dim sAng As Double = CxCurve.StarAngle
                Dim eAng As Double = CxCurve.EndAngle
                ' An arc centre that IsPtDblNothing reports as empty is passed through
                ' ConstructPointdouble before the arc is built. The CxArc angles are used as
                ' given, without the 360-minus conversion.
                If ComponentMath.IsPtDblNothing(orgpt) Then
                    ComponentMath.ConstructPointdouble(orgpt)
                End If
                arcObj = LayerObjectClass.ConstructGraphy(orgpt, radius, sAng, eAng)
                obj = arcObj
                Return True
            End If
        Else
            Dim tempLines() As PolyLineBlock = Nothing
            Dim tempArcs() As ArcBlock = Nothing
            Dim tempGraphs() As GraphicsBlock = Nothing
            ' Items that are neither CxLine nor CxArc are skipped. If no lines or no arcs are
            ' found, the matching array stays Nothing when passed on.
            For i As Integer = 1 To ObjCol.Count
                If TypeOf ObjCol(i) Is CxLine Then
                    Dim curveItem As CxLine = ObjCol(i)
                    Dim tempPs() As PointDouble = Nothing
                    ReDim tempPs(1)
                    tempPs(0).X = curveItem.Starxyz.X
                    tempPs(0).Y = curveItem.Starxyz.Y
                    tempPs(1).X = curveItem.Endxyz.X
                    tempPs(1).Y = curveItem.Endxyz.Y
                    If tempLines Is Nothing Then
                        ReDim tempLines(0)
                    Else
                        ReDim Preserve tempLines(tempLines.Length - 1 + 1)
                    End If
                    tempLines(tempLines.Length - 1) = LayerObjectClass.ConstructGraphy(tempPs(0), tempPs(1))
                ElseIf TypeOf ObjCol(i) Is CxArc Then
                    Dim CxCurve As CxArc = ObjCol(i)
                    Dim arcObj As New ArcBlock
                    Dim orgpt As PointDouble
                    orgpt.X = CxCurve.Orig.X
                    orgpt.Y = CxCurve.Orig.Y
                    Dim radius As Double = CxCurve.Radius
                    Dim sAng As Double = CxCurve.StarAngle
                    Dim eAng As Double = CxCurve.EndAngle
                    If tempArcs Is Nothing Then
                        ReDim tempArcs(0)
                    Else
                        ReDim Preserve tempArcs(tempArcs.Length - 1 + 1)
                    End If
                    If ComponentMath.IsPtDblNothing(orgpt) Then
                        ComponentMath.ConstructPointdouble(orgpt)
                    End If
                    tempArcs(tempArcs.Length - 1) = LayerObjectClass.ConstructGraphy(orgpt, radius, sAng, eAng)
                End If
            Next
            ' All converted lines and arcs are handed to ConstructMaxAreaGraphy, and its result
            ' replaces obj.
            obj = LayerObjectClass.ConstructMaxAreaGraphy(tempLines, tempArcs)
        End If
        Return True
    End Function

    ''' <summary>生成区域图，plys为排数</summary>
    Public Shared Function GetAreaObj(lineObj As GraphicsBlock, ply As Integer) As GraphicsBlock
        ' Polylines become a closed rectangle, arcs become an annular sector, and other types
        ' return Nothing. ply is the offset applied on each side, so the band is 2 * ply wide.
        If lineObj Is Nothing Then Return Nothing
        If TypeOf lineObj Is PolyLineBlock Then
            Dim Begpt, endpt As New PointDouble
            ' Only the polyline's begin and end points are used, so any intermediate vertices are
            ' ignored.
            lineObj.GetBegEndPoint(Begpt, endpt)
            Dim beforePts(1) As PointDouble
            Dim afterPts(1) As PointDouble
            beforePts(0) = Begpt : beforePts(1) = endpt
            afterPts(0) = Begpt : afterPts(1) = endpt
            ' MoveByCross shifts both points perpendicular to the segment: +ply for one side and
            ' -ply for the other. Example: (0,0)-(100,0) with ply 5 gives two edges 5 units on
            ' either side.
            ComponentMath.MoveByCross(beforePts(0), beforePts(1), ply)
            ComponentMath.MoveByCross(afterPts(0), afterPts(1), -ply)
            ' The ring runs along one offset edge's start, the other edge's start, that edge's
            ' end, the first edge's end, and back, so the corners never cross.
            Dim newPts(4) As PointDouble
            newPts(0) = beforePts(0)
            newPts(1) = afterPts(0)
            newPts(2) = afterPts(1)
            newPts(3) = beforePts(1)
            newPts(4) = newPts(0)
            Return LayerObjectClass.ConstructGraphy(newPts)
        ElseIf TypeOf lineObj Is ArcBlock Then
            Dim polyLines(1) As PolyLineBlock, arcs(1) As ArcBlock
            Dim viewOrig = ComponentMath.GetOriginPtByMbr(lineObj.DblMbr)
            Dim viewHeight = ComponentMath.GetRadiusByMbr(lineObj.DblMbr)
            Dim newStartAng As Double = 360 - CType(lineObj, ArcBlock).EndAng
            Dim newEndAng As Double = 360 - CType(lineObj, ArcBlock).StartAng
            ' The two radial lines at the sweep ends join the outer radius r + ply to the inner
            ' radius r - ply, closing the sector.
            Dim beforePt = ComponentMath.GetExtendPt(viewOrig, newStartAng, viewHeight + ply)
            Dim afterPt = ComponentMath.GetExtendPt(viewOrig, newStartAng, viewHeight - ply)
            polyLines(0) = LayerObjectClass.ConstructGraphy(beforePt, afterPt)

            beforePt = ComponentMath.GetExtendPt(viewOrig, newEndAng, viewHeight + ply)
            afterPt = ComponentMath.GetExtendPt(viewOrig, newEndAng, viewHeight - ply)
            polyLines(1) = LayerObjectClass.ConstructGraphy(beforePt, afterPt)

            arcs(0) = LayerObjectClass.ConstructGraphy(viewOrig, viewHeight + ply, newStartAng, newEndAng)
            arcs(1) = LayerObjectClass.ConstructGraphy(viewOrig, viewHeight - ply, newStartAng, newEndAng)
            Return LayerObjectClass.ConstructGraphy(polyLines, arcs)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>生成矩形区域图，plys为排数</summary>
    Public Shared Function GetRectAreaObj(lineObj As GraphicsBlock, ply As Integer) As GraphicsBlock
        If lineObj Is Nothing Then Return Nothing
        ' A union is replaced by its first child (index 1). If that child is not a polyline, the
        ' result is Nothing.
        If TypeOf lineObj Is UnionBlock Then lineObj = CType(lineObj, UnionBlock).data(1)
        If TypeOf lineObj Is PolyLineBlock Then
            Dim Begpt, endpt As New PointDouble
            lineObj.GetBegEndPoint(Begpt, endpt)
            Dim beforePts(1) As PointDouble
            Dim afterPts(1) As PointDouble
            beforePts(0) = Begpt : beforePts(1) = endpt
            afterPts(0) = Begpt : afterPts(1) = endpt
            ComponentMath.MoveByCross(beforePts(0), beforePts(1), ply)
            ComponentMath.MoveByCross(afterPts(0), afterPts(1), -ply)
            Dim newPts(4) As PointDouble
            newPts(0) = beforePts(0)
            newPts(1) = afterPts(0)
            newPts(2) = afterPts(1)
            newPts(3) = beforePts(1)
            newPts(4) = newPts(0)
            Return LayerObjectClass.ConstructGraphy(newPts)
        Else
            Return Nothing
        End If
    End Function

    Public Shared Sub DelSamePS(tempps() As PointDouble, ByRef ps() As PointDouble)
        ' Null or empty input returns before ps is reset, so the caller's ps keeps its previous
        ' value.
        If tempps Is Nothing OrElse tempps.Length = 0 Then Exit Sub
        ps = Nothing
        For i As Integer = 0 To tempps.Length - 1
            If ps Is Nothing Then
                ReDim ps(0)
                ps(0) = tempps(i)
            Else
                Dim p1 As PointDouble = ps(ps.Length - 1)
                Dim p2 As PointDouble = tempps(i)
                ' Only consecutive repeats are dropped. Example: (0,0),(0,0),(5,0),(0,0) becomes
                ' (0,0),(5,0),(0,0).
                If ComponentMath.IsSamePoint(p1, p2) Then
                    Continue For
                Else
                    ReDim Preserve ps(ps.Length - 1 + 1)
                    ps(ps.Length - 1) = tempps(i)
                End If
            End If
        Next
    End Sub

    Public Shared Function GetLineAngle(newLine As GraphicsBlock, Optional BegEndNormal As Boolean = True) As Double
        Dim beginPt As New PointDouble, endPt As New PointDouble
        newLine.GetBegEndPoint(beginPt, endPt)
        ' The angle runs from begin to end by default. Passing False measures it from end to begin
        ' instead.
        If BegEndNormal = True Then
            Return ComponentMath.GetLineAngle(beginPt, endPt)
        Else
            Return ComponentMath.GetLineAngle(endPt, beginPt)
        End If
    End Function

    Public Shared Function GetLineCenterPt(tempLine As GraphicsBlock) As PointDouble
        Dim begPt As New PointDouble, endPt As New PointDouble
        tempLine.GetBegEndPoint(begPt, endPt)
        Dim cenPt As New PointDouble
        ' The midpoint is taken between the begin and end points only, so for an arc it is the
        ' chord midpoint.
        cenPt = New PointDouble((begPt.X + endPt.X) / 2, (begPt.Y + endPt.Y) / 2)
        Return cenPt
    End Function

    Public Shared Sub GetLocationLeftAndRight(Begpt As PointDouble, Endpt As PointDouble, ByRef NewBegpt As PointDouble, ByRef NewEndpt As PointDouble)
        ' Ordering matches SetDirectionPt, but coordinates are rounded to 5 decimals first.
        ' Example: Y values 1.000001 and 1.000004 both round to 1.00000, the test fails, and the
        ' points are swapped.
        If Math.Abs(Begpt.X - Endpt.X) + 0.00001 < Math.Abs(Begpt.Y - Endpt.Y) Then
            If Math.Round(Begpt.Y, 5) + 0.00001 < Math.Round(Endpt.Y, 5) Then
                NewBegpt = Begpt
                NewEndpt = Endpt
            Else
                NewBegpt = Endpt
                NewEndpt = Begpt
            End If
        Else
            If Math.Round(Begpt.X, 5) + 0.00001 < Math.Round(Endpt.X, 5) Then
                NewBegpt = Begpt
                NewEndpt = Endpt
            Else
                NewBegpt = Endpt
                NewEndpt = Begpt
            End If
        End If
    End Sub
    ''' <summary>获取栏杆的布置信息</summary>
    Public Shared Function GetStripLocationPara(lowAreaObj As GraphicsBlock, ByRef locationCurve As GraphicsBlock,
                                             ByRef width As Double) As Boolean
        ' Width and the parallel pair both come from the same edge collection, so the pair chosen
        ' here is the one GetStripWidth measured.
        Dim lineCol As Collection = TransAreaobjToLineObj(lowAreaObj)
        If lineCol Is Nothing OrElse lineCol.Count = 0 Then Return False
        width = GetStripWidth(lineCol) '获取宽度
        If width = 0 Then Return False
        Dim parallelLines = GetMaxParallelLine(lineCol)
        If parallelLines Is Nothing OrElse parallelLines.Length <> 2 Then Return False
        Dim line1 As GraphicsBlock = parallelLines(0)
        Dim line2 As GraphicsBlock = parallelLines(1)
        Dim Begpt1, Endpt1, Begpt2, Endpt2 As New PointDouble
        line1.GetBegEndPoint(Begpt1, Endpt1)
        line2.GetBegEndPoint(Begpt2, Endpt2)
        ' The angle NormalLineInterSect returns for Begpt1 against line2's end points is the
        ' direction line1 is moved. Half the width along it gives the strip's location curve.
        Dim normalLineAng = ComponentMath.NormalLineInterSect(Begpt1, Begpt2, Endpt2)
        locationCurve = LayerObjectClass.GetMoveObj(line1, width / 2, normalLineAng)
        Return True
    End Function
    ''' <summary>获取栏杆的布置信息</summary>
    Public Shared Function GetStripLocationPara1(lowAreaObj As GraphicsBlock, centerLine As GraphicsBlock,
                                             ByRef locationCurve As GraphicsBlock) As Boolean
        ' Arcs are dropped. The remaining edges are compared for parallelism only with the first
        ' segment of centerLine.
        Dim areaLines As Collection = TransAreaobjToLineObj(lowAreaObj)
        If areaLines Is Nothing OrElse areaLines.Count = 0 Then Return False
        Dim lineCol = New Collection
        For Each item As GraphicsBlock In areaLines
            If TypeOf item Is ArcBlock Then
                Continue For
            End If
            lineCol.Add(item)
        Next
        If lineCol.Count = 0 Then Return False
        Dim parallelLines = New Collection
        Dim maxLine As GraphicsBlock = Nothing
        Dim maxLen As Double = Double.MinValue
        ' centerLine is cast directly to PolyLineBlock, and each remaining edge is cast to
        ' PolyLineBlock by the loop, so other types throw.
        Dim ptC() As PointDouble = DirectCast(centerLine, PolyLineBlock).ps
        For Each item As PolyLineBlock In lineCol
            Dim ptP() As PointDouble = item.ps
            If ComponentMath.IsParallel(ptP(0), ptP(1), ptC(0), ptC(1)) = False Then
                Continue For
            End If
            If item.CalcLen() > maxLen Then
                maxLine = item
                maxLen = item.CalcLen()
            End If
            parallelLines.Add(item)
        Next
        ' At least two edges parallel to the centre line are required: the longest one and a
        ' partner.
        If parallelLines.Count < 2 Then Return False
        Dim line2 As GraphicsBlock = Nothing
        maxLen = Double.MinValue
        For Each item As GraphicsBlock In parallelLines
            Dim tempDist = Math.Round(ComponentMath.GetTwoObjDist(item, maxLine))
            ' Edges at a rounded distance of 0 from the longest edge, including that edge itself,
            ' are skipped. The farthest remaining edge becomes the partner.
            If tempDist <= 0 Then
                Continue For
            End If
            If tempDist > maxLen Then
                line2 = item
                maxLen = tempDist
            End If
        Next
        If line2 Is Nothing Then Return False
        Dim tempLines = New GraphicsBlock() {maxLine, line2}
        Dim line1 As GraphicsBlock = tempLines(0)
        Dim line2_1 As GraphicsBlock = tempLines(1)
        Dim Begpt2, Endpt2 As New PointDouble
        line2_1.GetBegEndPoint(Begpt2, Endpt2)
        ' The longest edge is moved half the partner distance, using the overload that takes the
        ' partner's begin point instead of an angle.
        locationCurve = LayerObjectClass.GetMoveObj(line1, maxLen / 2, Begpt2)
        Return True
    End Function
    ''' <summary>获取栏杆的宽度</summary>
    Public Shared Function GetStripWidth(mLowObj As GraphicsBlock, ByRef width As Double) As Boolean
        ' A null input, or a width that rounds to 0, returns False.
        If mLowObj Is Nothing Then Return False
        Dim lineCol As Collection = TransAreaobjToLineObj(mLowObj)
        width = GetStripWidth(lineCol)
        If width = 0 Then Return False
        Return True
    End Function
    Public Shared Function GetStripWidth(lineCol As Collection) As Double
        Dim parallelLines = GetMaxParallelLine(lineCol)
        If parallelLines Is Nothing Then Return 0
        ' The distance is rounded to a whole number with Math.Round's default to-even rule, so a
        ' gap of 0.5 or less becomes 0. Callers treat 0 as failure.
        Return Math.Round(ComponentMath.GetTwoObjDist(parallelLines(0), parallelLines(1)))
    End Function
    ''' <summary>获取最长平行线</summary>
    Public Shared Function GetMaxParallelLine(mLowObj As GraphicsBlock) As GraphicsBlock()
        If mLowObj Is Nothing Then Return Nothing
        Dim lineCol As Collection = TransAreaobjToLineObj(mLowObj)
        Return GetMaxParallelLine(lineCol)
    End Function
    ''' <summary>
    ''' Returns exactly two lines or Nothing. Arcs are excluded, and only each line's first two
    ''' vertices are compared.
    ''' </summary>
    Public Shared Function GetMaxParallelLine(lineCol As Collection) As GraphicsBlock()
        If lineCol Is Nothing OrElse lineCol.Count = 0 Then Return Nothing
        Dim tempCol As Collection = New Collection
        For Each item As GraphicsBlock In lineCol
            If TypeOf item Is ArcBlock Then
                Continue For
            End If
            tempCol.Add(item)
        Next
        If tempCol.Count = 0 Then Return Nothing
        Dim maxLen = DirectCast(tempCol(1), GraphicsBlock).CalcLen
        Dim pts() As PointDouble = DirectCast(tempCol(1), PolyLineBlock).ps
        Dim maxLine As GraphicsBlock = DirectCast(tempCol(1), PolyLineBlock)
        For i As Integer = 2 To tempCol.Count
            Dim tempLine As PolyLineBlock = tempCol(i)
            ' A strict comparison keeps the earliest line when lengths tie.
            If maxLen < tempLine.CalcLen() Then
                maxLen = tempLine.CalcLen()
                maxLine = tempLine
            End If
        Next
        pts = DirectCast(maxLine, PolyLineBlock).ps
        Dim resultLine As GraphicsBlock = Nothing
        For Each item As PolyLineBlock In tempCol
            Dim itemPs = item.ps
            ' Lines matching the longest line per IsSameLine, including the longest line itself,
            ' are skipped. The first parallel line in collection order is taken, not the nearest
            ' or the farthest.
            If ComponentMath.IsSameLine(pts(0), pts(1), itemPs(0), itemPs(1)) Then
                Continue For
            End If
            If ComponentMath.IsParallel(pts(0), pts(1), itemPs(0), itemPs(1)) = True Then
                resultLine = item
                Exit For
            End If
        Next
        If resultLine Is Nothing Then Return Nothing
        Dim finalLines As GraphicsBlock() = {maxLine, resultLine}
        Return finalLines
    End Function

    Public Shared Sub GetGirderPs(pt1 As PointDouble, pt2 As PointDouble, Width As Integer, ByRef MidGirderPs() As PointDouble, ByRef FillGirderPs() As PointDouble)
        ' MidGirderPs is the input segment. FillGirderPs is a closed five-point ring offset by
        ' Width on both sides, ordered offset-begin, offset-end, other-end, other-begin, back to
        ' start.
        ReDim MidGirderPs(1)
        ReDim FillGirderPs(4)
        MidGirderPs(0) = pt1 : MidGirderPs(1) = pt2
        Dim BeforePs(1) As PointDouble
        Dim AfterPs(1) As PointDouble
        BeforePs(0) = pt1 : BeforePs(1) = pt2
        AfterPs(0) = pt1 : AfterPs(1) = pt2
        Call CadLib.MathClass.MoveByCross(BeforePs(0), BeforePs(1), Width)
        Call CadLib.MathClass.MoveByCross(AfterPs(0), AfterPs(1), -Width)
        FillGirderPs(0) = BeforePs(0)
        FillGirderPs(1) = BeforePs(1)
        FillGirderPs(2) = AfterPs(1)
        FillGirderPs(3) = AfterPs(0)
        FillGirderPs(4) = BeforePs(0)
    End Sub

    Public Shared Function TransAreaobjToLineObj(areaObj As GraphicsBlock) As Collection
        If areaObj Is Nothing Then Return Nothing
        ' A polyline yields one segment per vertex pair up to the second-to-last vertex, and the
        ' final segment returns to ps(0). For a closed ring of n points this gives n - 1 edges; a
        ' 5-point rectangle gives 4.
        If TypeOf areaObj Is PolyLineBlock Then
            Dim polyObj As PolyLineBlock = areaObj
            Dim lineCol As Collection = New Collection
            For i As Integer = 0 To polyObj.ps.Length - 2
                Dim tempLine As GraphicsBlock
                If i < polyObj.ps.Length - 2 Then
                    tempLine = LayerObjectClass.ConstructGraphy(polyObj.ps(i), polyObj.ps(i + 1))
                Else
                    tempLine = LayerObjectClass.ConstructGraphy(polyObj.ps(i), polyObj.ps(0))
                End If
                lineCol.Add(tempLine)
            Next
            Return lineCol
        ElseIf TypeOf areaObj Is UnionBlock Then
            Dim unionObj As UnionBlock = areaObj
            Dim retLines As Collection = New Collection
            ' Union children are returned as they are, so the collection may contain arcs that
            ' callers filter out.
            For Each item As GraphicsBlock In unionObj.data
                retLines.Add(item)
            Next
            Return retLines
        Else
            ' Types other than polyline and union give Nothing, which the strip methods treat as
            ' failure.
            Return Nothing
        End If
    End Function
End Class
