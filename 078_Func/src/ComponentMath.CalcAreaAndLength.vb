' Geometry helpers for ComponentMath find where a two-point line or an arc meets a polygon, arc or
' ellipse region. They also test whether two objects run the same way, measure a point's distance
' to where one object meets another offset by half a width, and compute start/end points, polygon
' area and polyline length. The region functions write intersection coordinates into the ByRef
' retPT collection as flat 1-based X,Y pairs and return a count; when only one crossing is found
' and needTwo is set, they append a second point chosen from the object's endpoints. Wherever an
' ArcBlock's angles reach the intersection and break helpers they become 360 minus EndAng and 360
' minus StartAng, and GetBegEndPt uses the same conversion, so they must stay in step.
' DeductRepeatLen dispatches by type to the four Deduct overloads.
Imports CadLib

Partial Public Class ComponentMath

#Region "线与面相交部分,增加确定拆分数据的相交部分，因为边缘不相交"

    '求线对象与面对象相交部分的集合,needTwo是说线段在面内的时候是否需要两个交点,
    '判断线段在面内的时候内点（线端点的中点）是否在面内,如果在面内　取当前线段为相交部分
    'retPT返回的是相交部分的点坐标(X1,Y1,X2,Y2)
    Overloads Shared Function LinePolyArea(ByVal lineObj As PolyLineBlock, ByVal polyObj As PolyLineBlock, _
                                           ByRef retPT As Microsoft.VisualBasic.Collection, _
                                           Optional ByVal needTwo As Boolean = True) As Integer

        ' count tallies accepted points, with an overlapping edge adding 2 at once; after the loop
        ' it is clamped, so the function returns 0, 1 or 2 while retPT may hold more values than
        ' count suggests.
        Dim count As Integer = 0
        Dim i As Integer = 0
        '循环判断两条线是否相交，如果相交判断是否是线段在面内（端点相交视为线段在面外）
        For i = 0 To polyObj.ps.Length - 2
            ' Only ps(0) and ps(1) of the line are used, and polygon edges are consecutive vertex
            ' pairs, so the edge from the last vertex back to the first is tested only when the
            ' vertex list repeats its first point at the end.
            If IsLineAtLine(lineObj.ps(0), lineObj.ps(1), polyObj.ps(i), polyObj.ps(i + 1)) Then
                ''线段与面的边重合
                Dim colll As Microsoft.VisualBasic.Collection = Nothing
                GetOverLineLen(lineObj.ps(0), lineObj.ps(1), polyObj.ps(i), polyObj.ps(i + 1), colll)
                ' An empty overlap result returns 0 at once, dropping the count gathered so far,
                ' while anything already added to retPT stays in the caller's collection.
                If colll.Count = 0 Then Return 0
                ' For the first overlap every value from colll is copied and count rises by 2
                ' however many values colll holds.
                If retPT Is Nothing Then
                    retPT = New Microsoft.VisualBasic.Collection
                    For iC As Integer = 1 To colll.Count
                        retPT.Add(CDbl(colll(iC)))
                    Next
                    count = count + 2
                Else
                    ' For a later overlap each overlap point is checked against each stored point;
                    ' a match skips only that comparison, and each non-matching comparison appends
                    ' the point and adds 1 to count.
                    For iC As Integer = 1 To colll.Count Step 2
                        Dim pt1 As New PointDouble(colll(iC), colll(iC + 1))
                        For j As Integer = 1 To retPT.Count Step 2
                            Dim pt2 As New PointDouble(retPT(j), retPT(j + 1))
                            If IsSamePoint(pt1, pt2) = True Then
                                Continue For
                            End If
                            retPT.Add(pt1.X)
                            retPT.Add(pt1.Y)
                            count = count + 1
                        Next
                    Next
                End If
            Else
                Dim tmpPt As PointDouble = GetTowLineIntersecPt(lineObj.ps(0), lineObj.ps(1), polyObj.ps(i), _
                    polyObj.ps(i + 1))
                If Not IsPtDblNothing(tmpPt) Then
                    If IsLineLineBreak(lineObj.ps(0), lineObj.ps(1), polyObj.ps(i), polyObj.ps(i + 1), _
                 tmpPt) Then
                        If retPT Is Nothing Then
                            retPT = New Microsoft.VisualBasic.Collection
                        End If
                        ' With exactly one point stored, a new crossing equal to it is skipped;
                        ' this catches a line passing through a vertex, which both adjacent edges
                        ' would report.
                        If retPT.Count = 2 Then
                            If IsSamePoint(New PointDouble() With {.X = CInt(retPT(1)), .Y = CInt(retPT(2))}, tmpPt) = True Then
                                Continue For
                            End If
                        End If
                        count = count + 1
                        retPT.Add(CType(tmpPt.X, Double))
                        retPT.Add(CType(tmpPt.Y, Double))
                    End If
                End If
            End If
        Next
        ' One accepted crossing means the line enters or leaves the region, so a second point is
        ' chosen from the line's endpoints. Example: square (0,0),(10,0),(10,10),(0,10),(0,0) and
        ' line (5,5)-(20,5); if the only accepted crossing is (10,5), ps(0)=(5,5) is inside and
        ' differs from it, so (5,5) is appended and retPT becomes 10,5,5,5 with 1 returned. Fewer
        ' than three vertices form no region, so the step is skipped.
        If count = 1 AndAlso needTwo = True AndAlso polyObj.ps.Length > 2 Then
            Dim gp As New System.Drawing.Drawing2D.GraphicsPath
            Dim pFs() As Point
            ' The polygon and the tested endpoints are converted to Point through PsDblToPs and
            ' PointDblToPoint, so containment is decided on those converted coordinates.
            PsDblToPs(polyObj.ps, pFs)
            gp.AddPolygon(pFs)
            Dim pT As PointDouble
            pT.X = retPT(1)
            pT.Y = retPT(2)
            '只有在线部分在面边在面内会产生count=1的情况(在边上不在内,跨越面边线,线在面内都不会产生count=1的情况)
            '原代码按线头是否在面则的真假情况分为四中情况分别处理,但是没有考虑当线与面边碰面内碰的那个点
            '当线与这个点碰的那个点重叠,但是与面的另一个点不重叠会造成线重复的现象
            '这儿使用新的方法进行判断
            If gp.IsVisible(PointDblToPoint(lineObj.ps(0))) AndAlso gp.IsVisible(PointDblToPoint(lineObj.ps(1))) Then
                ' Both ends inside: whichever endpoint is not the crossing itself is appended, so
                ' the same point is never stored twice.
                If IsSamePoint(lineObj.ps(0), pT) Then
                    retPT.Add(lineObj.ps(1).X)
                    retPT.Add(lineObj.ps(1).Y)
                Else
                    retPT.Add(lineObj.ps(0).X)
                    retPT.Add(lineObj.ps(0).Y)
                End If
            ElseIf gp.IsVisible(PointDblToPoint(lineObj.ps(0))) Then
                ' Only the start is inside and it is the crossing itself, so IsOnArea on the far
                ' end decides which endpoint completes the pair.
                If IsSamePoint(lineObj.ps(0), pT) Then
                    If IsOnArea(lineObj.ps(1), polyObj) Then
                        retPT.Add(lineObj.ps(1).X)
                        retPT.Add(lineObj.ps(1).Y)
                    Else
                        retPT.Add(lineObj.ps(0).X)
                        retPT.Add(lineObj.ps(0).Y)
                    End If
                Else
                    retPT.Add(lineObj.ps(0).X)
                    retPT.Add(lineObj.ps(0).Y)
                End If
            ElseIf gp.IsVisible(PointDblToPoint(lineObj.ps(1))) Then
                If IsSamePoint(lineObj.ps(1), pT) Then
                    If IsOnArea(lineObj.ps(0), polyObj) Then
                        retPT.Add(lineObj.ps(0).X)
                        retPT.Add(lineObj.ps(0).Y)
                    Else
                        retPT.Add(lineObj.ps(1).X)
                        retPT.Add(lineObj.ps(1).Y)
                    End If
                Else
                    retPT.Add(lineObj.ps(1).X)
                    retPT.Add(lineObj.ps(1).Y)
                End If
            Else
                ' Neither endpoint tests inside, so the crossing is duplicated to keep two points
                ' in retPT while the return value stays 1.
                retPT.Add(CDbl(retPT(1)))
                retPT.Add(CDbl(retPT(2)))
            End If
            gp.Dispose()
        ElseIf count > 2 Then
            ' More than two points arise when overlaps and crossings combine; they are reduced to
            ' the two extremes, the first and last entries of pts after OrderLineArc.
            count = 2
            Dim pts(CInt(retPT.Count / 2) - 1) As PointDouble
            For j As Integer = 1 To retPT.Count Step 2
                Dim pt As PointDouble
                pt.X = retPT(j)
                pt.Y = retPT(j + 1)
                pts((j - 1) / 2) = pt
            Next
            OrderLineArc(pts, New PolyLineBlock)
            Dim pt1 As New PointDouble(retPT(1), retPT(2))
            ' If the first stored point comes out first after ordering, the pair keeps that
            ' direction; otherwise the two extremes are written in reverse so the earlier first
            ' point still leads.
            If IsSamePoint(pt1, pts(0)) Then
                retPT = Nothing
                retPT = New Microsoft.VisualBasic.Collection
                retPT.Add(pts(0).X)
                retPT.Add(pts(0).Y)
                retPT.Add(pts(pts.Length - 1).X)
                retPT.Add(pts(pts.Length - 1).Y)
            Else
                retPT = Nothing
                retPT = New Microsoft.VisualBasic.Collection
                retPT.Add(pts(pts.Length - 1).X)
                retPT.Add(pts(pts.Length - 1).Y)
                retPT.Add(pts(0).X)
                retPT.Add(pts(0).Y)
            End If
        End If
        Return count
    End Function

    '求线对象与弧线面对象相交部分的集合 needTwo判断如果线段在面内独立计算一点 
    Public Shared Function LineArcArea(ByVal lineObj As PolyLineBlock, _
                                ByVal arcObj As ArcBlock, _
                                ByRef retPT As Microsoft.VisualBasic.Collection, _
                                Optional ByVal needTwo As Boolean = True) As Integer
        ' Returns the number of points where the line meets the arc within both the line and the
        ' arc's angle span; 0, 1 or as many as GetArcLineIntersectPt supplies.
        Dim count As Integer = 0
        Dim pts() As PointDouble = Nothing
        ' Centre and radius come from the arc's bounding rectangle and the span is passed as
        ' 360-EndAng to 360-StartAng. Example: StartAng 30, EndAng 120 gives 240 to 330.
        GetArcLineIntersectPt(lineObj.ps(0), lineObj.ps(1), _
                              GetOriginPtByMbr(arcObj.DblMbr), _
                              GetRadiusByMbr(arcObj.DblMbr), _
                              360 - arcObj.EndAng, 360 - arcObj.StartAng, pts)
        ' No point on the circle leaves retPT untouched and returns 0.
        If pts Is Nothing Then Return count
        For i As Integer = 0 To pts.Length - 1
            ' Circle points outside the segment or the arc's span are dropped by IsArcLineBreak.
            If IsArcLineBreak(GetOriginPtByMbr(arcObj.DblMbr), _
                        GetRadiusByMbr(arcObj.DblMbr), _
                         360 - arcObj.EndAng, 360 - arcObj.StartAng, _
                             lineObj.ps(0), lineObj.ps(1), pts(i)) Then
                If retPT Is Nothing Then
                    retPT = New Microsoft.VisualBasic.Collection
                End If
                retPT.Add(CType(pts(i).X, Double))
                retPT.Add(CType(pts(i).Y, Double))
                count = count + 1
            End If
        Next
        If count = 1 Then
            If needTwo = True Then
                Dim gp As New System.Drawing.Drawing2D.GraphicsPath
                ' The path is built from the unconverted StartAng and EndAng, unlike the converted
                ' span used for the intersection.
                gp.AddArc(arcObj.DblMbr.GetBound(), arcObj.StartAng, arcObj.EndAng)
                ' ps(0) is appended when inside the arc path; otherwise ps(1) is appended without
                ' being tested.
                If gp.IsVisible(PointDblToPoint(lineObj.ps(0))) Then
                    retPT.Add(CType(lineObj.ps(0).X, Double))
                    retPT.Add(CType(lineObj.ps(0).Y, Double))
                Else
                    retPT.Add(CType(lineObj.ps(1).X, Double))
                    retPT.Add(CType(lineObj.ps(1).Y, Double))
                End If
                gp.Dispose()
            End If
        End If
        Return count
    End Function

    '求线对象与椭圆面对象相交部分的集合 needTwo判断如果线段在面内独立计算一点
    Public Shared Function LineEllipArea(ByVal lineObj As PolyLineBlock, _
                                ByVal arcObj As EllipseBlock, _
                                ByRef retPT As Microsoft.VisualBasic.Collection, _
                                Optional ByVal needTwo As Boolean = True) As Integer
        ' The ellipse is intersected as a full 0 to 360 circle whose centre and radius come from
        ' its bounding rectangle, while the containment test below uses the true ellipse drawn in
        ' that rectangle.
        Dim count As Integer = 0
        Dim pts() As PointDouble = Nothing
        GetArcLineIntersectPt(lineObj.ps(0), lineObj.ps(1), _
                              GetOriginPtByMbr(arcObj.DblMbr), _
                              GetRadiusByMbr(arcObj.DblMbr), _
                              0, 360, pts)

        If pts Is Nothing Then Return count
        For i As Integer = 0 To pts.Length - 1
            If IsArcLineBreak(GetOriginPtByMbr(arcObj.DblMbr), _
                        GetRadiusByMbr(arcObj.DblMbr), _
                         0, 360, _
                             lineObj.ps(0), lineObj.ps(1), pts(i)) Then
                If retPT Is Nothing Then
                    retPT = New Microsoft.VisualBasic.Collection
                End If
                retPT.Add(CType(pts(i).X, Double))
                retPT.Add(CType(pts(i).Y, Double))
                count = count + 1
            End If
        Next
        If count = 1 Then
            If needTwo = True Then
                Dim gp As New System.Drawing.Drawing2D.GraphicsPath
                gp.AddEllipse(arcObj.DblMbr.GetBound())
                If gp.IsVisible(PointDblToPoint(lineObj.ps(0))) Then
                    retPT.Add(CType(lineObj.ps(0).X, Double))
                    retPT.Add(CType(lineObj.ps(0).Y, Double))
                Else
                    retPT.Add(CType(lineObj.ps(1).X, Double))
                    retPT.Add(CType(lineObj.ps(1).Y, Double))
                End If
                gp.Dispose()
            End If
        End If
        Return count
    End Function


    '求弧线对象与弧线面对象相交部分的集合 needTwo判断如果弧线在面内独立计算一点 
    Public Shared Function ArcArcArea(ByVal arcObj As ArcBlock, _
                                ByVal arcArea As ArcBlock, _
                                ByRef retPT As Microsoft.VisualBasic.Collection, _
                                Optional ByVal needTwo As Boolean = True) As Integer
        ' Same pattern as LineArcArea, but for an arc against an arc region, with the second point
        ' taken from the arc's own start or end point.
        Dim count As Integer = 0
        ''求解两段弧的交点
        Dim pts() As PointDouble = Nothing
        ' GetTowArcIntersectPt works on the full circles; the angle spans of both arcs are applied
        ' afterwards by IsArcArcBreak.
        GetTowArcIntersectPt(GetOriginPtByMbr(arcObj.DblMbr), _
                             GetRadiusByMbr(arcObj.DblMbr), _
                             GetOriginPtByMbr(arcArea.DblMbr), _
                             GetRadiusByMbr(arcArea.DblMbr), pts)
        If pts Is Nothing Then Return count
        For i As Integer = 0 To pts.Length - 1
            If IsArcArcBreak(GetOriginPtByMbr(arcObj.DblMbr), _
                             GetRadiusByMbr(arcObj.DblMbr), _
                             360 - arcObj.EndAng, _
                             360 - arcObj.StartAng, _
                             GetOriginPtByMbr(arcArea.DblMbr), _
                             GetRadiusByMbr(arcArea.DblMbr), _
                             360 - arcArea.EndAng, _
                             360 - arcArea.StartAng, pts(i)) Then
                If retPT Is Nothing Then
                    retPT = New Microsoft.VisualBasic.Collection
                End If
                retPT.Add(CType(pts(i).X, Double))
                retPT.Add(CType(pts(i).Y, Double))
                count = count + 1
            End If
        Next
        If count = 1 Then
            If needTwo = True Then
                Dim gp As New System.Drawing.Drawing2D.GraphicsPath
                gp.AddArc(arcArea.DblMbr.GetBound(), arcArea.StartAng, arcArea.EndAng)
                Dim p1, p2 As PointDouble
                ' GetBegEndPoint supplies the arc's two end points; p1 is used when it lies inside
                ' arcArea's path, otherwise p2 is used untested.
                arcObj.GetBegEndPoint(p1, p2)
                If gp.IsVisible(PointDblToPoint(p1)) Then
                    retPT.Add(CType(p1.X, Double))
                    retPT.Add(CType(p1.Y, Double))
                Else
                    retPT.Add(CType(p2.X, Double))
                    retPT.Add(CType(p2.Y, Double))
                End If
                gp.Dispose()
            End If
        End If
        Return count
    End Function

#End Region

#Region "界定两个对象的方向一致性,面积最小单位为2m,如果一个对象倾斜角度一致，另一个面积一致，则两个对象的方向相同"
    ''' <summary>
    ''' Only two lines or two arcs can match; any other pairing, including a line with an arc,
    ''' returns False.
    ''' </summary>
    Public Shared Function IsSameDirect(ByVal srcObj As GraphicsBlock, ByVal destObj As GraphicsBlock) As Boolean
        If TypeOf srcObj Is PolyLineBlock Then
            If TypeOf destObj IsNot PolyLineBlock Then
                Return False
            End If
            Dim srcLine As PolyLineBlock = CType(srcObj, PolyLineBlock)
            Dim destLine As PolyLineBlock = CType(destObj, PolyLineBlock)
            ' Angles come from the first two vertices only, and IsSameAngle decides the tolerance.
            Dim srcAng As Double = GetLineAngle(srcLine.ps(0), srcLine.ps(1))
            Dim destAng As Double = GetLineAngle(destLine.ps(0), destLine.ps(1))
            If IsSameAngle(srcAng, destAng) Then
                Return True
            End If
        ElseIf TypeOf srcObj Is ArcBlock Then
            ' Arcs are compared by bounding rectangle, with each of the four sides differing by
            ' strictly less than 2.
            If TypeOf destObj IsNot ArcBlock Then
                Return False
            End If
            '对于圆弧只比较外接矩形
            If Math.Abs(srcObj.DblMbr.XMin - destObj.DblMbr.XMin) < 2 AndAlso _
                Math.Abs(srcObj.DblMbr.XMax - destObj.DblMbr.XMax) < 2 AndAlso _
                Math.Abs(srcObj.DblMbr.YMin - destObj.DblMbr.YMin) < 2 AndAlso _
                Math.Abs(srcObj.DblMbr.YMax - destObj.DblMbr.YMax) < 2 Then
                ' Example: XMin values 10 and 11.5 with the other sides equal match, but 10 and 12
                ' do not, since 2 is not below 2.
                Return True
            End If
        End If
        Return False
    End Function

#End Region

#Region "考虑线宽的重绕计算'计算相同方向的两个对象重叠的长度需要考虑线宽"

    '沿着一条线对象重绕的方向宽度为width进行重绕,并计算pt点重绕重复的长度
    Public Shared Function DeductLineRepeatLen(ByVal srcObj As PolyLineBlock, ByVal refObj As PolyLineBlock, _
                                                    ByVal width As Integer, ByVal pt As PointDouble) As Integer
        '对于topofile要进行相交
        '按照源对象沿着目标对象的方向进行微移以及相减
        Dim pts(1) As PointDouble
        ' The reference line is copied into pts before MoveByCross, so refObj's own points are not
        ' shifted.
        pts(0) = refObj.ps(0)
        pts(1) = refObj.ps(1)
        ' CInt rounds half to even, so width 5 gives 2.5, offset 2, and width 7 gives 3.5, offset
        ' 4.
        MoveByCross(pts(0), pts(1), CInt(width / 2))
        Dim retPt As PointDouble = GetTowLineIntersecPt(srcObj.ps(0), srcObj.ps(1), pts(0), pts(1))
        ' No crossing between the source line and the shifted line returns 0; otherwise the
        ' distance from pt is rounded to an Integer.
        If IsPtDblNothing(retPt) Then Return 0
        Return CInt(CalcDistance(retPt, pt))
    End Function

    '沿着一条线对象把另外一条圆弧对象进行重绕,并计算pt点重绕重复的长度
    Public Shared Function DeductLineRepeatLen(ByVal srcObj As PolyLineBlock, ByVal refObj As ArcBlock, _
                                ByVal width As Integer, ByVal pt As PointDouble) As Integer
        Dim retLen As Integer
        Dim pts() As PointDouble = Nothing
        ' Returns the rounded distance from pt to the first circle point that IsBreakLine places
        ' on the source line.
        GetArcLineIntersectPt(srcObj.ps(0), srcObj.ps(1), _
                              GetOriginPtByMbr(refObj.DblMbr), _
                              GetRadiusByMbr(refObj.DblMbr), _
                              360 - refObj.EndAng, 360 - refObj.StartAng, pts)
        If Not pts Is Nothing Then
            For i As Integer = 0 To pts.Length - 1
                If IsBreakLine(srcObj.ps(0), srcObj.ps(1), pts(i)) Then
                    Return CInt(CalcDistance(pt, pts(i)))
                End If
            Next
        End If

        pts = Nothing
        GetArcLineIntersectPt(srcObj.ps(0), srcObj.ps(1), _
                      GetOriginPtByMbr(refObj.DblMbr), _
                      GetRadiusByMbr(refObj.DblMbr), _
                      360 - refObj.EndAng, 360 - refObj.StartAng, pts)
        If Not pts Is Nothing Then
            For i As Integer = 0 To pts.Length - 1
                If IsBreakLine(srcObj.ps(0), srcObj.ps(1), pts(i)) Then
                    Return CInt(CalcDistance(pt, pts(i)))
                End If
            Next
        End If

        ' retLen is never assigned, so 0 is returned when no accepted point exists.
        Return retLen
    End Function

    '沿着一条圆弧对象把另外一条线对象进行重绕,并计算pt点重绕重复的长度
    Public Shared Function DeductArcRepeatLen(ByVal srcObj As ArcBlock, ByVal refObj As PolyLineBlock, _
                            ByVal width As Integer, ByVal pt As PointDouble) As Integer
        Dim retLen As Integer
        '一条圆弧与一条线段的交点
        '对于topofile要进行相交
        '对面J对象进行微移以及相减
        Dim pts(1) As PointDouble
        ' pts is reloaded from refObj before each shift, so the +width/2 and -width/2 offsets both
        ' start from the original line rather than adding up.
        pts(0) = refObj.ps(0)
        pts(1) = refObj.ps(1)
        '进行移动
        MoveByCross(pts(0), pts(1), CInt(width / 2))
        Dim tmpPts() As PointDouble = Nothing
        GetArcLineIntersectPt(pts(0), pts(1), _
                              GetOriginPtByMbr(srcObj.DblMbr), _
                              GetRadiusByMbr(srcObj.DblMbr), _
                              360 - srcObj.EndAng, 360 - srcObj.StartAng, tmpPts)
        If Not tmpPts Is Nothing Then
            For i As Integer = 0 To tmpPts.Length - 1
                ' A point counts only if IsBreakArc places it inside the source arc's converted
                ' angle span; the first such point wins.
                If IsBreakArc(GetOriginPtByMbr(srcObj.DblMbr), _
                      GetRadiusByMbr(srcObj.DblMbr), _
                      360 - srcObj.EndAng, 360 - srcObj.StartAng, tmpPts(i)) Then
                    Return CInt(CalcDistance(pt, tmpPts(i)))
                End If
            Next
        End If
        ' When the first side gives no valid point, the line is shifted the same distance to the
        ' other side and tried again.
        pts(0) = refObj.ps(0)
        pts(1) = refObj.ps(1)
        MoveByCross(pts(0), pts(1), -CInt(width / 2))
        tmpPts = Nothing
        GetArcLineIntersectPt(pts(0), pts(1), _
                              GetOriginPtByMbr(srcObj.DblMbr), _
                              GetRadiusByMbr(srcObj.DblMbr), _
                              360 - srcObj.EndAng, 360 - srcObj.StartAng, tmpPts)
        If Not tmpPts Is Nothing Then
            For i As Integer = 0 To tmpPts.Length - 1
                If IsBreakArc(GetOriginPtByMbr(srcObj.DblMbr), _
                      GetRadiusByMbr(srcObj.DblMbr), _
                      360 - srcObj.EndAng, 360 - srcObj.StartAng, tmpPts(i)) Then
                    Return CInt(CalcDistance(pt, tmpPts(i)))
                End If
            Next
        End If
        ' Neither side meeting the source arc returns 0.
        Return retLen
    End Function

    '沿着一条圆弧对象把另外一条圆弧进行重绕,并计算pt点重绕重复的长度
    Public Shared Function DeductArcRepeatLen(ByVal srcObj As ArcBlock, ByVal refObj As ArcBlock, _
                                                    ByVal width As Integer, ByVal pt As PointDouble) As Integer
        '对于topofile要进行相交
        Dim retpt As PointDouble = GetArcArcPt(GetOriginPtByMbr(srcObj.DblMbr), _
                             GetRadiusByMbr(srcObj.DblMbr), _
                             360 - srcObj.EndAng, 360 - srcObj.StartAng, _
                             GetOriginPtByMbr(refObj.DblMbr), _
                            GetRadiusByMbr(refObj.DblMbr) + width / 2, _
                            360 - refObj.EndAng, 360 - refObj.StartAng)
        If IsBreakArc(GetOriginPtByMbr(srcObj.DblMbr), _
                        GetRadiusByMbr(srcObj.DblMbr), _
                        360 - srcObj.EndAng, 360 - srcObj.StartAng, retpt) Then
            Return CInt(CalcDistance(pt, retpt))
        End If
        ' If the outer offset gives no point on the source arc, the inner radius (minus width/2)
        ' is used and its distance returned without a further IsBreakArc check.
        retpt = GetArcArcPt(GetOriginPtByMbr(srcObj.DblMbr), _
                                  GetRadiusByMbr(srcObj.DblMbr), _
                                  360 - srcObj.EndAng, 360 - srcObj.StartAng, _
                                  GetOriginPtByMbr(refObj.DblMbr), _
                                 GetRadiusByMbr(refObj.DblMbr) - width / 2, _
                                 360 - refObj.EndAng, 360 - refObj.StartAng)
        Return CInt(CalcDistance(pt, retpt))
    End Function

    Public Shared Function DeductRepeatLen(ByVal srcObj As GraphicsBlock, ByVal refObj As GraphicsBlock, _
                               ByVal width As Integer, ByVal pt As PointDouble) As Integer
        ' Anything that is not a PolyLineBlock is cast to ArcBlock, so callers must pass only
        ' lines or arcs; any other type makes CType throw InvalidCastException.
        Dim retVal As Integer = 0
        '主调函数中方向相同
        If TypeOf srcObj Is PolyLineBlock Then
            If TypeOf refObj Is PolyLineBlock Then
                retVal = DeductLineRepeatLen(CType(srcObj, PolyLineBlock), CType(refObj, PolyLineBlock), width, pt)
            Else
                retVal = DeductLineRepeatLen(CType(srcObj, PolyLineBlock), CType(refObj, ArcBlock), width, pt)
            End If
        Else
            If TypeOf refObj Is PolyLineBlock Then
                retVal = DeductArcRepeatLen(CType(srcObj, ArcBlock), CType(refObj, PolyLineBlock), width, pt)
            Else
                retVal = DeductArcRepeatLen(CType(srcObj, ArcBlock), CType(refObj, ArcBlock), width, pt)
            End If
        End If
        Return retVal
    End Function

#End Region

#Region "获取几何对象的起止点（线）,获取弧段的起点终点"
    ''获取几何对象的起止点（线）
    Overloads Shared Sub GetBegEndPt(ByVal obj As GraphicsBlock, _
                                     ByRef begPt As PointDouble, _
                                     ByRef endPt As PointDouble)
        If TypeOf obj Is PolyLineBlock Then
            ' A line's start and end are its first two vertices; any further vertices are ignored.
            begPt = CType(obj, PolyLineBlock).ps(0)
            endPt = CType(obj, PolyLineBlock).ps(1)
        Else
            '先求弧段的外接矩形然后判断弧段的方向（平行线方向）
            Dim endAngle As Double
            ' For an arc the points are computed from the bounding rectangle's centre and radius.
            Dim center As PointDouble = GetOriginPtByMbr(obj.DblMbr)
            Dim r As Double = GetRadiusByMbr(obj.DblMbr)
            ' Same angle conversion as the intersection calls. Example: StartAng 0, EndAng 90,
            ' centre (0,0), radius 10 gives begAngle 270 and endAngle 360, so begPt is about
            ' (0,-10) and endPt (10,0).
            Dim begAngle As Double = 360 - CType(obj, ArcBlock).EndAng
            endAngle = 360 - CType(obj, ArcBlock).StartAng
            begPt.X = center.X + Math.Cos(begAngle * Math.PI / 180) * r
            begPt.Y = center.Y + Math.Sin(begAngle * Math.PI / 180) * r
            endPt.X = center.X + Math.Cos(endAngle * Math.PI / 180) * r
            endPt.Y = center.Y + Math.Sin(endAngle * Math.PI / 180) * r
        End If
    End Sub
#End Region


    '计算一个多边形的面积
    Public Overloads Shared Function CalcArea(ByVal ps() As PointDouble) As Double
        Dim retval As Double
        ' Shoelace formula, with the last vertex paired back to the first. Example:
        ' (0,0),(4,0),(4,3) gives terms 0, 12 and 0, so the area is 12/2=6.
        For i As Integer = 0 To ps.Length - 1
            ' A repeated closing vertex adds x*y - y*x = 0, so closed and open vertex lists give
            ' the same area.
            If i = ps.Length - 1 Then
                retval += CDbl(ps(i).X) * CDbl(ps(0).Y) - CDbl(ps(i).Y) * CDbl(ps(0).X)
            Else
                retval += CDbl(ps(i).X) * CDbl(ps(i + 1).Y) - _
                    CDbl(ps(i).Y) * CDbl(ps(i + 1).X)
            End If
        Next
        ' The absolute value makes clockwise and counter-clockwise vertex orders give the same
        ' positive area; an empty array gives 0.
        Return Math.Abs(retval / 2)
    End Function

    '计算一条线的长度
    Public Overloads Shared Function CalcLength(ByVal ps() As PointDouble) As Double
        Dim retval As Double = 0
        ' The path is treated as open, so no closing segment is added, and fewer than two points
        ' give 0.
        For i As Integer = 0 To ps.Length - 2
            retval += CalcDistance(ps(i), ps(i + 1))
        Next
        Return retval
    End Function

End Class
