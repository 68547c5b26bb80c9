' Holds a closed outline made of an ordered chain of arcs and polylines, and can load it from a
' flat Double buffer, write it back out, order the chain, and compute length, area and whether a
' point lies inside. Read fills data, and each part is appended in buffer order. SortSegment
' removes zero-length and back-tracking segments and reorders the parts so each starts near where
' the previous one ended; GetValues, CalcLen and CalcArea rely on that order. The isSort flag
' records whether data is currently in chained order: Read clears it, SortSegment sets it, and
' CalcArea clears it again after use. Area and hit testing use a polygon through the segment
' junctions, then add or remove each arc's circular segment depending on which side of its chord
' the arc lies.
Imports System.Math
Imports MapFileCoreLib
Public NotInheritable Class UnionBlock
    Inherits GraphicsBlock
    ''' <summary>
    ''' One-based Collection of parts, each an ArcBlock or a PolyLineBlock; every method below casts
    ''' items to one of those two types.
    ''' </summary>
    Public data As Collection
    ''' <summary>
    ''' True only while data is in the order SortSegment produced; CalcLen and CalcArea call
    ''' SortSegment when it is False.
    ''' </summary>
    Private isSort As Boolean

    Public Sub New()
        MyBase.New()
        data = New Collection
        isSort = False
        ' Read passes ObjCode along in its GetObj call.
        ObjCode = 63
    End Sub

    ''' <summary>
    ''' Fetches the raw Double buffer for record fid of fno through CoreObj.GetObj, then decodes it
    ''' with the buffer overload below; returns False when no buffer comes back.
    ''' </summary>
    Public Overrides Function Read(ByRef CoreObj As MIGraphy, ByVal fno As Integer, ByVal fid As Integer, ByRef rec As GraphyRec) As Boolean
        Dim param() As Double = Nothing
        ' This local shadows the data field; the field is filled only by the overload called
        ' below.
        Dim data As Object = Nothing
        CoreObj.GetObj(fno, fid, rec.caption, rec.type, rec.status, ObjCode, data)
        If data Is Nothing Then Return False
        param = DirectCast(data, Double())
        Read(CoreObj, param)
        param = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Buffer layout: [0] pen, [1] pattern, [2] part count n, [3..6] file-unit bounding box, then n
    ''' parts from index 7. An arc takes 7 slots (0, box corners, start and end angle); a polyline
    ''' takes 1 + 2k slots (point count k, then x,y pairs). Parts are appended without clearing
    ''' data, so reading twice accumulates parts.
    ''' </summary>
    Public Overrides Function Read(ByRef CoreObj As MIGraphy, ByRef param() As Double) As Boolean
        PenCode = param(0)
        PatternCode = param(1)
        Dim NumOfpart As Integer = param(2)
        CoreObj.FileToReal(param(3), param(4), DblMbr.XMin, DblMbr.YMin)
        CoreObj.FileToReal(param(5), param(6), DblMbr.XMax, DblMbr.YMax)
        DblMbr.GetMaxMin()
        Dim i, j As Integer
        Dim indexstart As Integer = 7
        Dim x, y As Double
        For i = 0 To NumOfpart - 1
            ' The first slot of each part selects its kind: 0 means arc, any other value is a
            ' polyline's point count, so a polyline record cannot carry a count of zero.
            If param(indexstart) = 0 Then   '用ARC表示
                Dim tArc As New ArcBlock
                CoreObj.FileToReal(param(indexstart + 1), param(indexstart + 2), tArc.DblMbr.XMin, tArc.DblMbr.YMin)
                CoreObj.FileToReal(param(indexstart + 3), param(indexstart + 4), tArc.DblMbr.XMax, tArc.DblMbr.YMax)
                tArc.StartAng = param(indexstart + 5)
                tArc.EndAng = param(indexstart + 6)
                ' Keeps StartAng at or below EndAng so EndAng - StartAng is the sweep: start 350,
                ' end 10 becomes start -10, a 20-degree sweep through 0.
                If tArc.StartAng > tArc.EndAng Then tArc.StartAng -= 360
                data.Add(tArc)
                indexstart += 7
            Else                            '用polyline表示
                Dim tPoly As New PolyLineBlock
                ' Extreme starting values so the first point's Min/Max calls replace them.
                tPoly.DblMbr.XMin = Integer.MaxValue
                tPoly.DblMbr.YMin = Integer.MaxValue
                tPoly.DblMbr.XMax = Integer.MinValue
                tPoly.DblMbr.YMax = Integer.MinValue
                ' The slot holding the point count k sizes ps to k points, indices 0 to k-1.
                ReDim tPoly.ps(param(indexstart) - 1)
                indexstart += 1
                For j = 0 To tPoly.ps.Length - 1
                    CoreObj.FileToReal(param(indexstart + j * 2), param(indexstart + j * 2 + 1), x, y)
                    tPoly.ps(j).X = x
                    tPoly.ps(j).Y = y
                    tPoly.DblMbr.XMin = Min(tPoly.DblMbr.XMin, x)
                    tPoly.DblMbr.YMin = Min(tPoly.DblMbr.YMin, y)
                    tPoly.DblMbr.XMax = Max(tPoly.DblMbr.XMax, x)
                    tPoly.DblMbr.YMax = Max(tPoly.DblMbr.YMax, y)
                Next
                data.Add(tPoly)
                ' Skips past the x,y pairs: a 3-point polyline used 1 count slot plus 6 coordinate
                ' slots, 7 in total.
                indexstart += tPoly.ps.Length * 2
            End If
        Next i
        isSort = False
        Return True
    End Function

    ''' <summary>
    ''' Greedy chaining: keeps the first part, then repeatedly appends the unused part with an end
    ''' nearest (Manhattan distance) to the current tail. Parts are reordered but never reversed.
    ''' Returns the number of Doubles GetValues needs after the part count, or 0 when nothing
    ''' remains after RemoveRepeatPt.
    ''' </summary>
    Public Function SortSegment() As Integer
        RemoveRepeatPt()
        If Me.data.Count = 0 Then Return 0
        Dim j, index As Integer
        Dim mind, dis As Double
        Dim num As Integer
        Dim tmpcollection As New Collection
        ' Part k (1-based) has its begin point at ps(2k-2) and its end point at ps(2k-1);
        ' lpoint(k-1) marks part k as already used.
        Dim ps(data.Count * 2 - 1) As PointDouble
        Dim lpoint(data.Count - 1) As Integer  '用于记录图素是否已连接
        Dim maxXpoint, maxYpoint As Double      '用于保存最远点的坐标
        For j = 1 To data.Count
            DirectCast(data.Item(j), GraphicsBlock).GetBegEndPoint(ps(j * 2 - 2), ps(j * 2 - 1))
            tmpcollection.Add(data.Item(j))
        Next j
        data.Clear()
        ' The first part is fixed in place and its end point ps(1) becomes the first tail; it is
        ' never marked in lpoint because the search below starts at part 2.
        data.Add(tmpcollection.Item(1))
        Dim tmLineX As Double = ps(1).X '记录每个连接曲线的末点坐标，用于连接下一曲线 
        Dim tmNineY As Double = ps(1).Y
        mind = Double.MaxValue
        ' Each pass appends exactly one part, so the loop runs Count-1 times.
        While data.Count < tmpcollection.Count
            index = -1
            For j = 2 To tmpcollection.Count
                If lpoint(j - 1) = 0 Then
                    ' Both ends of each unused part are tried; the strict less-than keeps the
                    ' earlier candidate on a tie.
                    dis = Math.Abs(tmLineX - ps(j * 2 - 2).X) + Math.Abs(tmNineY - ps(j * 2 - 2).Y)  '计算直线与上一直线的末点的距离
                    If dis < mind Then   '找到距离最近的直线的一端
                        index = j
                        mind = dis
                        ' The chosen part's opposite end becomes the new tail, so the chain
                        ' continues from whichever end was not joined.
                        maxXpoint = ps(j * 2 - 1).X '用开始段的另一端点作为此直线的后一端
                        maxYpoint = ps(j * 2 - 1).Y
                    End If
                    dis = Math.Abs(tmLineX - ps(j * 2 - 1).X) + Math.Abs(tmNineY - ps(j * 2 - 1).Y)
                    If dis < mind Then
                        index = j
                        mind = dis
                        maxXpoint = ps(j * 2 - 2).X '用开始段的另一端点作为此直线的后一端 
                        maxYpoint = ps(j * 2 - 2).Y
                    End If
                End If
            Next j
            data.Add(tmpcollection.Item(index))
            lpoint(index - 1) = 1 '组内第几段，设为1，防止后面的图素在进行搜索时再用到此图素
            ' Reset so the next pass searches from scratch instead of comparing against the
            ' previous minimum.
            mind = Double.MaxValue '每次重新赋值为无穷大，表示当开始搜寻
            tmLineX = maxXpoint '将此曲线的另一端设定为下一曲线的需要连接的端点 
            tmNineY = maxYpoint
        End While
        tmpcollection = Nothing
        ' Back-tracking pairs are only found when adjacent, which the reordering above tends to
        ' produce.
        Romove121Line()
        num = 0
        Dim arcblk As ArcBlock
        Dim plinblk As PolyLineBlock
        ' Counts output slots: 7 per arc, 2k+1 per k-point polyline. Example: one arc plus a
        ' 3-point polyline gives 7 + 7 = 14.
        For j = 1 To data.Count
            If TypeOf (data(j)) Is ArcBlock Then
                arcblk = data(j)
                num += 7
            Else
                plinblk = data(j)
                num += (plinblk.ps.Length) * 2 + 1
            End If
        Next j
        isSort = True
        Return num
    End Function

    ''' <summary>
    ''' Drops two-point polylines whose two points coincide within 1e-4 in both X and Y; arcs and
    ''' longer polylines are kept.
    ''' </summary>
    Public Sub RemoveRepeatPt()
        Dim pt As PolyLineBlock
        Dim j As Integer
        ' Walks backwards so removing item j does not shift the items still to be visited.
        For j = data.Count To 1 Step -1
            If TypeOf (data(j)) Is ArcBlock Then
                Continue For
            Else
                pt = data(j)
                If pt.ps.Length = 2 Then ''如果此线是重复的，删除此线段
                    If Math.Abs(pt.ps(0).X - pt.ps(1).X) < 10 ^ -4 AndAlso Math.Abs(pt.ps(0).Y - pt.ps(1).Y) < 10 ^ -4 Then
                        Me.data.Remove(j)
                    End If
                End If
            End If
        Next j
    End Sub

    ''' <summary>
    ''' Removes a two-point polyline together with the next part when that part is a polyline whose
    ''' first two points are the same segment reversed, so the pair cancels out. Only the first two
    ''' points of the following polyline are compared.
    ''' </summary>
    Public Sub Romove121Line()
        Dim pt, pt2 As PolyLineBlock
        Dim j As Integer
        For j = data.Count To 1 Step -1
            If TypeOf (data.Item(j)) Is ArcBlock Then
                Continue For
            Else
                pt = data.Item(j)
                If pt.ps.Length = 2 Then ''如果此线是重复的，删除此线段
                    If j + 1 <= data.Count AndAlso TypeOf (data.Item(j + 1)) Is PolyLineBlock Then
                        pt2 = data.Item(j + 1)
                        If Math.Abs(pt2.ps(1).X - pt.ps(0).X) < 10 ^ -4 AndAlso Math.Abs(pt2.ps(1).Y - pt.ps(0).Y) < 10 ^ -4 AndAlso _
                           Math.Abs(pt2.ps(0).X - pt.ps(1).X) < 10 ^ -4 AndAlso Math.Abs(pt2.ps(0).Y - pt.ps(1).Y) < 10 ^ -4 Then
                            ' Removes j+1 before j so index j still points at the intended item.
                            Me.data.Remove(j + 1)
                            Me.data.Remove(j)
                        End If
                    End If
                End If
            End If
        Next j
    End Sub

    ''' <summary>
    ''' Serializes the chain in sorted order: [0] part count, then each arc as 0, box corners, start
    ''' and end angle, and each polyline as point count then x,y pairs. Unlike the buffer Read
    ''' consumes, there is no pen, pattern or bounding-box header, and coordinates are written as
    ''' held in memory.
    ''' </summary>
    Public Overrides Function GetValues() As Double()
        If data Is Nothing OrElse data.Count = 0 Then Return Nothing
        Dim i, j As Integer
        ' Sorting may remove parts and reorders data itself, not a copy, so the count is checked
        ' again afterwards.
        Dim num As Integer = SortSegment()
        If data.Count = 0 Then Return Nothing
        Dim index As Integer
        ' Size is num+1 because slot 0 holds the part count.
        Dim param(num) As Double
        index = 1
        param(0) = data.Count
        Dim arcblk As ArcBlock
        Dim plinblk As PolyLineBlock
        For i = 1 To data.Count
            If TypeOf (data(i)) Is ArcBlock Then
                arcblk = data(i)
                param(index) = 0
                param(index + 1) = arcblk.DblMbr.XMin
                param(index + 2) = arcblk.DblMbr.YMin
                param(index + 3) = arcblk.DblMbr.XMax
                param(index + 4) = arcblk.DblMbr.YMax
                ' Negative angles (from Read's adjustment) are shifted back into the positive
                ' range, e.g. -10 becomes 350; this changes the arc object itself, not just the
                ' output.
                If arcblk.StartAng < 0 Then arcblk.StartAng += 360
                If arcblk.EndAng < 0 Then arcblk.EndAng += 360
                param(index + 5) = arcblk.StartAng
                param(index + 6) = arcblk.EndAng
                index += 7
            Else
                plinblk = data(i)
                param(index) = plinblk.ps.Length
                index += 1
                For j = 0 To plinblk.ps.Length - 1
                    param(index + j * 2) = plinblk.ps(j).X
                    param(index + j * 2 + 1) = plinblk.ps(j).Y
                Next j
                index += plinblk.ps.Length * 2
            End If
        Next i
        Return param
    End Function

    Public Overloads Function IsVisiable(ByVal pt As Point) As Boolean
        Return IsVisiable(pt.X, pt.Y)
    End Function
    Public Overloads Function IsVisiable(ByVal pt As PointDouble) As Boolean
        Return IsVisiable(pt.X, pt.Y)
    End Function
    Public Overloads Function IsVisiable(ByVal x As Integer, ByVal y As Integer) As Boolean
        Return IsVisiable(CDbl(x), CDbl(y))
    End Function

    ''' <summary>
    ''' Point-in-region test. It rejects points outside the bounding box, handles an alternating
    ''' four-part arc/polyline outline through pie tests, and otherwise builds a polygon through the
    ''' junctions and adjusts it for each arc's circular segment.
    ''' </summary>
    Public Overloads Function IsVisiable(ByVal x As Double, ByVal y As Double) As Boolean
        If Not Me.DblMbr.IsVisible(x, y) Then Return False
        Dim ptstart, ptend, curend, ptNext As PointF
        Dim tmParam As Integer
        Dim tmpx, tmpy As Double
        Dim isVisbl As Boolean
        Dim ttGrpary() As PointF
        Dim tmGrapPath As New Drawing2D.GraphicsPath
        Dim tmArc As ArcBlock
        Dim tmGrp As GraphicsBlock
        Dim tmPath As Drawing2D.GraphicsPath
        Dim tmCollection As New Collection
        ' Four parts alternating arc, polyline, arc, polyline (in either phase) are treated as a
        ' band between two arcs: inside the narrower arc's pie counts as outside, inside the wider
        ' arc's pie counts as inside.
        If data.Count = 4 Then
            Dim tmpArc1 As ArcBlock = Nothing
            Dim tmpArc2 As ArcBlock = Nothing
            If TypeOf (data(1)) Is ArcBlock AndAlso TypeOf (data(2)) Is PolyLineBlock AndAlso TypeOf (data(3)) Is ArcBlock AndAlso _
                TypeOf (data(4)) Is PolyLineBlock Then
                tmpArc1 = data(1)
                tmpArc2 = data(3)
            ElseIf TypeOf (data(1)) Is PolyLineBlock AndAlso TypeOf (data(2)) Is ArcBlock AndAlso TypeOf (data(3)) Is PolyLineBlock AndAlso _
                TypeOf (data(4)) Is ArcBlock Then
                tmpArc1 = data(2)
                tmpArc2 = data(4)
            End If
            If tmpArc1 IsNot Nothing Then
                ' The arc whose bounding box is narrower in X is taken as the inner one.
                If tmpArc1.DblMbr.XMax - tmpArc1.DblMbr.XMin < tmpArc2.DblMbr.XMax - tmpArc2.DblMbr.XMin Then
                    ' GDI+ measures angles clockwise, so the pie starts at -EndAng and sweeps
                    ' EndAng - StartAng. For start 30 and end 90 the pie runs from -90 to -30.
                    tmGrapPath.AddPie(tmpArc1.DblMbr.GetBound, -tmpArc1.EndAng, tmpArc1.EndAng - tmpArc1.StartAng)
                    If tmGrapPath.IsVisible(CSng(x), CSng(y)) Then Return False
                    tmGrapPath.Reset()
                    tmGrapPath.AddPie(tmpArc2.DblMbr.GetBound, -tmpArc2.EndAng, tmpArc2.EndAng - tmpArc2.StartAng)
                    If tmGrapPath.IsVisible(CSng(x), CSng(y)) Then Return True
                    Return False
                Else
                    tmGrapPath.AddPie(tmpArc2.DblMbr.GetBound, -tmpArc2.EndAng, tmpArc2.EndAng - tmpArc2.StartAng)
                    If tmGrapPath.IsVisible(CSng(x), CSng(y)) Then Return False
                    tmGrapPath.Reset()
                    tmGrapPath.AddPie(tmpArc1.DblMbr.GetBound, -tmpArc1.EndAng, tmpArc1.EndAng - tmpArc1.StartAng)
                    If tmGrapPath.IsVisible(CSng(x), CSng(y)) Then Return True
                    Return False
                End If
            End If
        End If
        '//////将每段对应的始末点放到Ps中,结果保存在collection里面////
        DirectCast(data(1), GraphicsBlock).GetBegEndPoint(ptstart, ptend)
        DirectCast(data(2), GraphicsBlock).GetBegEndPoint(curend, ptNext)
        ' tmpx and tmpy briefly hold how close the first part's begin and end come to either end
        ' of the second part.
        tmpx = Math.Min(Math.Abs(ptstart.X - curend.X) + Math.Abs(ptstart.Y - curend.Y), Math.Abs(ptstart.X - ptNext.X) + Math.Abs(ptstart.Y - ptNext.Y))
        tmpy = Math.Min(Math.Abs(ptend.X - curend.X) + Math.Abs(ptend.Y - curend.Y), Math.Abs(ptend.X - ptNext.X) + Math.Abs(ptend.Y - ptNext.Y))
        ' The first part's end farther from the second part becomes the starting point, so the
        ' walk below leaves the first part toward the second part.
        If tmpx <= tmpy Then
            tmpx = ptend.X
            tmpy = ptend.Y
        Else
            tmpx = ptstart.X
            tmpy = ptstart.Y
        End If

        For Each tmGrp In data
            tmGrp.GetBegEndPoint(ptstart, ptend)
            ' Whichever end of the part is nearer the current point is its entry; the other end
            ' becomes the next current point.
            If Math.Abs(ptstart.X - tmpx) + Math.Abs(ptstart.Y - tmpy) <= Math.Abs(ptend.X - tmpx) + Math.Abs(ptend.Y - tmpy) Then
                If TypeOf (tmGrp) Is PolyLineBlock Then
                    ' Adds every point except the exit point, which the next part supplies as its
                    ' own entry; the reverse branch does the same from the last point down to
                    ' index 1.
                    For tmParam = 0 To DirectCast(tmGrp, PolyLineBlock).ps.Length - 2
                        tmCollection.Add(DirectCast(tmGrp, PolyLineBlock).ps(tmParam).GetPointF)
                    Next tmParam
                Else
                    ' An arc adds only its entry point, so in the polygon it is replaced by its
                    ' chord.
                    tmCollection.Add(ptstart)
                End If
                tmpx = ptend.X
                tmpy = ptend.Y
            Else
                If TypeOf (tmGrp) Is PolyLineBlock Then
                    For tmParam = DirectCast(tmGrp, PolyLineBlock).ps.Length - 1 To 1 Step -1
                        tmCollection.Add(DirectCast(tmGrp, PolyLineBlock).ps(tmParam).GetPointF)
                    Next tmParam
                Else
                    tmCollection.Add(ptend)
                End If
                tmpx = ptstart.X
                tmpy = ptstart.Y
            End If
        Next tmGrp
        ' With fewer than three vertices there is no polygon, e.g. two arcs or an arc plus a line;
        ' the region is the union of the arcs' chord segments.
        If tmCollection.Count < 3 Then     '如果少于三个点
            For Each tmGrp In data
                If TypeOf (tmGrp) Is ArcBlock Then
                    tmArc = DirectCast(tmGrp, ArcBlock)
                    tmGrapPath.Reset()
                    ' IsVisible fills the open arc as if closed by its chord, so this tests the
                    ' circular segment.
                    tmGrapPath.AddArc(tmArc.DblMbr.GetBound, CSng(-tmArc.EndAng), CSng(tmArc.EndAng - tmArc.StartAng))
                    If tmGrapPath.IsVisible(CSng(x), CSng(y)) Then    '如果所有弧线里面有一个切中到，即可判定是在面内
                        isVisbl = True
                        Return isVisbl
                    End If
                End If
            Next tmGrp
            Return False   '没有看到过弧
        Else
            ' Copies the 1-based collection into a 0-based array for AddPolygon.
            ReDim ttGrpary(tmCollection.Count - 1)
            For tmParam = 0 To tmCollection.Count - 1
                ttGrpary(tmParam) = tmCollection(tmParam + 1)
            Next tmParam
            tmPath = New Drawing2D.GraphicsPath
            Call tmPath.AddPolygon(ttGrpary)
            For Each tmGrp In data
                If TypeOf (tmGrp) Is ArcBlock Then
                    tmArc = DirectCast(tmGrp, ArcBlock)
                    ' An arc whose midpoint lies inside the chord polygon bulges inward, so its
                    ' segment is cut from the region and a hit there returns False.
                    If tmPath.IsVisible(tmArc.GetMediaPoint) Then  '都点在里面，可以判定炸弧后是相交
                        tmGrapPath.Reset()
                        tmGrapPath.AddArc(tmArc.DblMbr.GetBound, CSng(-tmArc.EndAng), CSng(tmArc.EndAng - tmArc.StartAng))
                        If tmGrapPath.IsVisible(CSng(x), CSng(y)) Then
                            isVisbl = False
                            Return isVisbl
                        Else
                            Continue For
                        End If
                    Else
                        ' Otherwise the arc bulges outward and its segment adds area, so a hit
                        ' there returns True.
                        tmGrapPath.Reset()
                        tmGrapPath.AddArc(tmArc.DblMbr.GetBound, CSng(-tmArc.EndAng), CSng(tmArc.EndAng - tmArc.StartAng))
                        If tmGrapPath.IsVisible(CSng(x), CSng(y)) Then    '如果所有弧线里面有一个切中到，即可判定是在面内
                            isVisbl = True
                            Return isVisbl
                        End If
                    End If
                End If
            Next tmGrp
            ' No arc segment decided the point, so the chord polygon alone decides.
            Return tmPath.IsVisible(CSng(x), CSng(y))
        End If
    End Function

    ''' <summary>
    ''' Collects one point per junction along the chain, using only each part's begin and end points
    ''' (a polyline's inner points are skipped). For a closed ring of 4 lines it yields the 4
    ''' corners. With fewer than 2 parts pts is left untouched.
    ''' </summary>
    Public Sub datatoPs(ByVal data As Collection, ByRef pts As Collection)
        If data Is Nothing Then Exit Sub
        If data.Count < 2 Then Exit Sub
        Dim tmpPts As New Collection
        Dim ptstart As PointDouble = Nothing
        Dim ptend As PointDouble = Nothing
        Dim nextpt As PointDouble = Nothing
        Dim nextend As PointDouble = Nothing
        Dim curGrp As GraphicsBlock
        Dim startPt As PointDouble = Nothing
        DirectCast(data.Item(1), GraphicsBlock).GetBegEndPoint(ptstart, ptend)
        DirectCast(data.Item(2), GraphicsBlock).GetBegEndPoint(nextpt, nextend)
        ' Starts at the first part's end that touches the second part, within IsSamePoint's 1-unit
        ' tolerance.
        If IsSamePoint(ptstart, nextpt) Or IsSamePoint(ptstart, nextend) Then
            startPt = ptstart
        Else
            startPt = ptend
        End If
        tmpPts.Add(startPt.GetPointF)
        For j As Integer = 2 To data.Count
            curGrp = data.Item(j)
            curGrp.GetBegEndPoint(ptstart, ptend)
            ' Moves to the other end of the part that continues from the current point and records
            ' it.
            If IsSamePoint(ptstart, startPt) Then
                startPt = ptend
            ElseIf IsSamePoint(ptend, startPt) Then
                startPt = ptstart
            Else
                ' A part that joins neither end is skipped and the current point stays unchanged.
                Continue For
            End If
            tmpPts.Add(startPt.GetPointF)
        Next
        pts = tmpPts
    End Sub

    ''' <summary>
    ''' Sorting first also drops zero-length and back-tracking segments, so they are not counted in
    ''' the sum.
    ''' </summary>
    Public Overrides Function CalcLen() As Double
        If isSort = False Then SortSegment()
        Dim length As Double = 0
        Dim tLinegrp As GraphicsBlock
        For Each tLinegrp In data '累积所有线段的长度
            length += tLinegrp.CalcLen
        Next
        Return MathClass.CTDbl(length)
    End Function

    ''' <summary>
    ''' Area of the closed outline: polygon area through the junctions, adjusted by each arc's own
    ''' CalcArea. A single part returns its own area; fewer than three junctions returns the sum of
    ''' the arc areas.
    ''' </summary>
    Public Overrides Function CalcArea() As Double
        Dim tmIndex As Integer
        Dim tmPtGonCol As New Collection
        Dim targetType As Boolean
        Dim tmPolyess() As System.Drawing.PointF
        Dim tmCurBlk As GraphicsBlock
        Dim TempPath As Drawing2D.GraphicsPath
        If isSort = False Then SortSegment()
        If data.Count = 4 Then
        End If
        If data.Count = 0 Then Return 0
        If data.Count = 1 Then
            Dim f As GraphicsBlock = DirectCast(data.Item(1), GraphicsBlock)
            If f Is Nothing Then Return 0
            Return f.CalcArea()
        End If
        '方法：先判断是相交还是相离（内环的画法不同）
        Call datatoPs(data, tmPtGonCol)    '保存时候使用逆时间
        ' Fewer than three junctions, e.g. two arcs sharing both endpoints: only the arcs
        ' contribute area.
        If tmPtGonCol.Count < 3 Then
            Dim tmpArea As Double = 0  '如果多边形点数不足三个，则返回0
            For Each tmCurBlk In data     '只有一个弧的时候，不会多边形为两个点
                If TypeOf (tmCurBlk) Is ArcBlock Then
                    tmpArea += tmCurBlk.CalcArea
                End If
            Next tmCurBlk
            Return tmpArea
        End If
        tmPolyess = Nothing         '使用拷贝，只取不重复点用于计算两根线曲线弧的情况
        ' Builds a copy without consecutive duplicates (within 1 unit) so coincident junctions do
        ' not create zero-length polygon edges.
        ReDim tmPolyess(0)
        tmPolyess(0) = tmPtGonCol.Item(1)
        For tmIndex = 1 To tmPtGonCol.Count - 1
            If IsSamePoint(DirectCast(tmPtGonCol.Item(tmIndex + 1), PointF), DirectCast(tmPtGonCol.Item(tmIndex), PointF)) Then Continue For
            ReDim Preserve tmPolyess(UBound(tmPolyess) + 1)
            tmPolyess(UBound(tmPolyess)) = tmPtGonCol.Item(tmIndex + 1)
        Next tmIndex
        ' Fewer than three distinct vertices enclose no polygon, so the area is 0.
        If tmPolyess.Length < 3 Then Return 0
        Dim tmGonArea As Double       ' 计算多边形面积和弧形面积之和
        tmGonArea = CalcAreas(tmPolyess)
        TempPath = New Drawing2D.GraphicsPath
        Call TempPath.AddPolygon(tmPolyess)
        ' IsIntPs probes a point just off one vertex along the bisector of the counterclockwise
        ' angle there; whether it falls inside decides which sign set the arc loop below uses.
        targetType = IsIntPs(tmPolyess, TempPath)
        If targetType = True Then        '相交, 外面的弧都加，多边形的要减掉
            ' In the list datatoPs builds, vertex k is the point where the chain leaves part k+1,
            ' so a match with the arc's start point means the arc is walked from its end angle
            ' back to its start angle.
            For tmIndex = 0 To UBound(tmPolyess)
                tmCurBlk = data(tmIndex + 1)
                If TypeOf (tmCurBlk) Is ArcBlock Then
                    Dim nArc As ArcBlock = DirectCast(tmCurBlk, ArcBlock)
                    Dim tmpPt1, tmpPt2 As PointF
                    nArc.GetBegEndPoint(tmpPt1, tmpPt2)
                    ' Begin and end coincide for a full circle, which has no chord to adjust.
                    If IsSamePoint(tmpPt1, tmpPt2) Then Continue For
                    If IsSamePoint(tmPolyess(tmIndex), tmpPt1) Then   '如果当前图素的起点和下个图素的起点相，则为逆时针
                        tmGonArea -= DirectCast(tmCurBlk, ArcBlock).CalcArea
                    Else
                        tmGonArea += DirectCast(tmCurBlk, ArcBlock).CalcArea
                    End If
                End If
            Next tmIndex
        Else                                ' 相离
            ' Same walk as above with the opposite signs.
            For tmIndex = 0 To UBound(tmPolyess)
                tmCurBlk = data(tmIndex + 1)
                If TypeOf (tmCurBlk) Is ArcBlock Then
                    Dim nArc As ArcBlock = DirectCast(tmCurBlk, ArcBlock)
                    Dim tmpPt1, tmpPt2 As PointF
                    nArc.GetBegEndPoint(tmpPt1, tmpPt2)
                    If IsSamePoint(tmpPt1, tmpPt2) Then Continue For   '圆情况下
                    If IsSamePoint(tmPolyess(tmIndex), tmpPt1) Then   '如果当前图素的起点和下个图素的起点相，则为逆时针
                        tmGonArea += nArc.CalcArea
                    Else
                        tmGonArea -= nArc.CalcArea
                    End If
                End If
            Next tmIndex
        End If
        ' Cleared so the next CalcLen or CalcArea sorts again.
        isSort = False
        Return MathClass.CTDbl(Math.Abs(tmGonArea))
    End Function
    '这个函数通过复杂多边形求其面积
    Private Function CalcAreas(ByVal ps() As PointF) As Double
        ' Shoelace formula: sums x(i)*y(i+1) - y(i)*x(i+1) around the ring and halves it. Unit
        ' square (0,0),(1,0),(1,1),(0,1) sums to 2, giving area 1; the absolute value makes
        ' winding irrelevant.
        Dim area As Double = 0
        Dim id As Integer
        Dim tmpX1 As Double
        Dim tmpY1 As Double
        Dim tmpX2 As Double
        Dim tmpY2 As Double
        Dim xy1 As Double
        Dim yx1 As Double
        For id = 0 To ps.Length - 1
            ' The last vertex pairs with vertex 0 to close the ring.
            If id = ps.Length - 1 Then
                tmpX1 = ps(id).X
                tmpY1 = ps(0).Y
                tmpX2 = ps(id).Y
                tmpY2 = ps(0).X
                xy1 = tmpX1 * tmpY1
                yx1 = tmpX2 * tmpY2
                area += xy1 - yx1
            Else
                tmpX1 = ps(id).X
                tmpY1 = ps(id + 1).Y
                tmpX2 = ps(id).Y
                tmpY2 = ps(id + 1).X
                xy1 = tmpX1 * tmpY1
                yx1 = tmpX2 * tmpY2
                area += xy1 - yx1
            End If
        Next id
        Return Math.Abs(area * 0.5)
    End Function

    ''' <summary>
    ''' Builds a GraphicsPath along the chain, starting from the first part's end shared with the
    ''' second part. Polylines contribute only their first two points and arcs use their bounding
    ''' box as a circle. Path is set to Nothing first, so an empty data leaves it Nothing.
    ''' </summary>
    Private Sub DataTransPath(ByVal data As Collection, ByRef Path As Drawing2D.GraphicsPath)
        Dim currentgrp As GraphicsBlock
        Dim otherPt As PointDouble = Nothing
        Path = Nothing
        If data Is Nothing Then Exit Sub
        If data.Count = 0 Then Exit Sub
        otherPt = New PointDouble
        Path = New Drawing2D.GraphicsPath
        Try ' 从第一个图素和第二个图素开始得到Path
            Dim grp1 As GraphicsBlock = data.Item(1)
            Dim grp2 As GraphicsBlock = data.Item(2)
            If grp1 Is Nothing Or grp2 Is Nothing Then Exit Sub
            Dim StartPt1 As PointDouble = Nothing
            Dim EndPt1 As PointDouble = Nothing
            Dim StartPt2 As PointDouble = Nothing
            Dim EndPt2 As PointDouble = Nothing
            grp1.GetBegEndPoint(StartPt1, EndPt1)
            grp2.GetBegEndPoint(StartPt2, EndPt2)
            If IsSamePoint(StartPt1, StartPt2) Or IsSamePoint(StartPt1, EndPt2) Then
                otherPt = StartPt1
            Else
                otherPt = EndPt1
            End If
            ' The first part is drawn so it ends at the shared point, letting the loop below
            ' continue from there.
            If TypeOf (grp1) Is PolyLineBlock Then
                If IsSamePoint(otherPt, DirectCast(grp1, PolyLineBlock).ps(0)) Then
                    Path.AddLine(DirectCast(grp1, PolyLineBlock).ps(1).GetPointF, otherPt.GetPointF)
                Else
                    Path.AddLine(DirectCast(grp1, PolyLineBlock).ps(0).GetPointF, otherPt.GetPointF)
                End If
            ElseIf TypeOf (grp1) Is ArcBlock Then
                Dim tmRect As New RectangleF()
                tmRect.X = DirectCast(grp1, ArcBlock).DblMbr.XMin
                tmRect.Y = DirectCast(grp1, ArcBlock).DblMbr.YMin
                tmRect.Width = DirectCast(grp1, ArcBlock).DblMbr.XMax - DirectCast(grp1, ArcBlock).DblMbr.XMin
                ' The arc's box is treated as a square, with height equal to width.
                tmRect.Height = tmRect.Width
                Dim tmStartAngle As Double = 360 - DirectCast(grp1, ArcBlock).EndAng
                Dim tmEndAngle As Double = 360 - DirectCast(grp1, ArcBlock).StartAng
                Dim tmOriginPt As New PointDouble((grp1.DblMbr.XMax + grp1.DblMbr.XMin) / 2, (grp1.DblMbr.YMax + grp1.DblMbr.YMin) / 2)
                Dim tmRadius As Double = (grp1.DblMbr.XMax - grp1.DblMbr.XMin) / 2
                Dim tmPts(1) As PointDouble
                ' Arc endpoints computed at 360 minus each stored angle, matching the mirrored
                ' angles given to AddArc; tmPts(0) corresponds to the stored end angle.
                GetArcTowPs(tmOriginPt, tmRadius, tmStartAngle, tmEndAngle, tmPts)
                If IsSamePoint(otherPt, tmPts(0)) Then
                    Path.AddArc(tmRect, 360 - CSng(DirectCast(grp1, ArcBlock).StartAng), DirectCast(grp1, ArcBlock).StartAng - DirectCast(grp1, ArcBlock).EndAng)
                Else
                    Path.AddArc(tmRect, 360 - CSng(DirectCast(grp1, ArcBlock).EndAng), DirectCast(grp1, ArcBlock).EndAng - DirectCast(grp1, ArcBlock).StartAng)
                End If
            End If
        Catch ex As Exception
            ' Shows the error and exits, leaving whatever path was built so far.
            MsgBox("得个Path出错！" & ex.Message)
            Exit Sub
        End Try
        Try
            Dim i As Integer
            ' Each part continues from otherPt, which then moves to the part's far end.
            For i = 2 To data.Count
                currentgrp = data.Item(i)
                If currentgrp Is Nothing Then Continue For
                If TypeOf (currentgrp) Is PolyLineBlock Then
                    If IsSamePoint(otherPt, DirectCast(currentgrp, PolyLineBlock).ps(0)) Then
                        Path.AddLine(otherPt.GetPointF, DirectCast(currentgrp, PolyLineBlock).ps(1).GetPointF)
                        otherPt = DirectCast(currentgrp, PolyLineBlock).ps(1)
                    Else
                        Path.AddLine(otherPt.GetPointF, DirectCast(currentgrp, PolyLineBlock).ps(0).GetPointF)
                        otherPt = DirectCast(currentgrp, PolyLineBlock).ps(0)
                    End If
                ElseIf TypeOf (currentgrp) Is ArcBlock Then
                    Dim tmRect As New RectangleF()
                    tmRect.X = DirectCast(currentgrp, ArcBlock).DblMbr.XMin
                    tmRect.Y = DirectCast(currentgrp, ArcBlock).DblMbr.YMin
                    tmRect.Width = DirectCast(currentgrp, ArcBlock).DblMbr.XMax - DirectCast(currentgrp, ArcBlock).DblMbr.XMin
                    tmRect.Height = tmRect.Width
                    Dim tmStartAngle As Double = 360 - DirectCast(currentgrp, ArcBlock).EndAng
                    Dim tmEndAngle As Double = 360 - DirectCast(currentgrp, ArcBlock).StartAng
                    Dim tmOriginPt As New PointDouble((currentgrp.DblMbr.XMax + currentgrp.DblMbr.XMin) / 2, (currentgrp.DblMbr.YMax + currentgrp.DblMbr.YMin) / 2)
                    Dim tmRadius As Double = (currentgrp.DblMbr.XMax - currentgrp.DblMbr.XMin) / 2
                    Dim tmPts(1) As PointDouble
                    GetArcTowPs(tmOriginPt, tmRadius, tmStartAngle, tmEndAngle, tmPts)
                    ' Entering at the mirrored end-angle point means the arc is drawn to tmPts(1);
                    ' otherwise it is drawn the other way and ends at tmPts(0).
                    If IsSamePoint(otherPt, tmPts(0)) Then
                        Path.AddArc(tmRect, 360 - DirectCast(currentgrp, ArcBlock).EndAng, DirectCast(currentgrp, ArcBlock).EndAng - DirectCast(currentgrp, ArcBlock).StartAng)
                        otherPt = tmPts(1)
                    Else
                        Path.AddArc(tmRect, 360 - DirectCast(currentgrp, ArcBlock).StartAng, DirectCast(currentgrp, ArcBlock).StartAng - DirectCast(currentgrp, ArcBlock).EndAng)
                        otherPt = tmPts(0)
                    End If
                End If
            Next i
        Catch ex As Exception
            MsgBox("得个Path出错！" & ex.Message)
            Exit Sub
        End Try
    End Sub

    '用两个点去表示弧
    Private Sub GetArcTowPs(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByRef Ps() As PointDouble)
        ' Endpoints of a circular arc at the given angles in degrees: angle 0 gives (cx + r, cy),
        ' angle 90 gives (cx, cy + r).
        ReDim Ps(1)
        Ps(0).X = OriginPt.X + Math.Cos(StartAngle * Math.PI / 180) * Radius
        Ps(0).Y = OriginPt.Y + Math.Sin(StartAngle * Math.PI / 180) * Radius
        Ps(1).X = OriginPt.X + Math.Cos(EndAngle * Math.PI / 180) * Radius
        Ps(1).Y = OriginPt.Y + Math.Sin(EndAngle * Math.PI / 180) * Radius
    End Sub

    Private Function IsPtDblNothing(ByVal pt As PointDouble) As Boolean
        ' True only when both coordinates are exactly zero.
        If pt.X = 0 AndAlso pt.Y = 0 Then Return True
        Return False
    End Function

    Private Function IsSamePoint(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As Boolean
        ' Points match when both coordinates differ by at most 1 unit, far looser than the 1e-4
        ' used by RemoveRepeatPt.
        If Math.Abs(pt1.X - pt2.X) <= 1 And Math.Abs(pt1.Y - pt2.Y) <= 1 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Picks three consecutive vertices, steps 5 units from the middle one along the bisector of
    ''' the counterclockwise angle from ray p2-p1 to ray p2-p3, and reports whether that probe lies
    ''' inside the polygon.
    ''' </summary>
    Private Function IsIntPs(ByVal Ps() As PointF) As Boolean
        Dim p1, p2, p3 As New PointF
        Dim tmpR, tmpAngle As Double
        Dim tmpP As New PointF
        Dim tmGonHandl As Drawing2D.GraphicsPath
        GetThreePt(Ps, p1, p2, p3)
        tmpR = 0
        tmpAngle = GetLineAngle(p1, p2)
        tmpR = GetTowLinesAngle(p1, p3, p2)
        tmpAngle += tmpR / 2
        tmpP = GetExtendPt(p2, tmpAngle, 5)
        tmGonHandl = New Drawing2D.GraphicsPath
        tmGonHandl.AddPolygon(Ps)
        If tmGonHandl.IsVisible(tmpP) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same probe as the other overload, tested against a path the caller already built from Ps.
    ''' </summary>
    Private Function IsIntPs(ByVal Ps() As PointF, ByVal Path As Drawing2D.GraphicsPath) As Boolean
        Dim p1, p2, p3 As New PointF
        Dim tmpR, tmpAngle As Double
        Dim tmpP As New PointF
        GetThreePt(Ps, p1, p2, p3)
        tmpR = 0
        tmpAngle = GetLineAngle(p1, p2)
        tmpR = GetTowLinesAngle(p1, p3, p2)
        tmpAngle += tmpR / 2
        tmpP = GetExtendPt(p2, tmpAngle, 5)
        If Path.IsVisible(tmpP) Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>计算两条线之间的交角
    ''' </summary>
    Private Function GetTowLinesAngle(ByVal StartPt As PointF, ByVal EndPt As PointF, ByVal CrossPt As PointF) As Double
        ' Counterclockwise angle at CrossPt from the ray toward StartPt to the ray toward EndPt,
        ' in [0, 360).
        Dim StartAngle, EndAngle, tmpAngle As Double
        StartAngle = GetLineAngle(StartPt, CrossPt)  '// 获取第一条线角度
        EndAngle = GetLineAngle(EndPt, CrossPt)   '// 获取第二跳线的角度
        ' Example: rays at 90 and 0 give -90, returned as 270.
        tmpAngle = EndAngle - StartAngle
        If tmpAngle < 0 Then
            Return tmpAngle + 360
        Else
            Return tmpAngle
        End If

    End Function

    Private Overloads Function GetLineAngle(ByVal p1 As PointF, ByVal p2 As PointF) As Double
        ' Direction of the vector from p2 toward p1.
        Return GetLineAngle(CDbl(p1.X), CDbl(p1.Y), CDbl(p2.X), CDbl(p2.Y))

    End Function

    ''' <summary>
    ''' Direction in degrees of the vector from (x2,y2) to (x1,y1), in [0, 360) with Y up: (1,1)
    ''' from (0,0) gives 45, (0,0) from (1,1) gives 225. Coincident points give 0.
    ''' </summary>
    Private Overloads Function GetLineAngle(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        If x1 = x2 Then
            If y1 = y2 Then Return 0
            If y1 > y2 Then Return 90
            Return 270
        End If
        If y1 = y2 Then
            If x1 > x2 Then Return 0
            Return 180
        End If
        Dim Ang As Double
        ' CInt rounds the arctangent to whole degrees before the quadrant is fixed up.
        Ang = Math.Abs(CInt(Math.Atan((y1 - y2) / (x1 - x2)) * 180 / Math.PI))
        If x1 > x2 Then
            If y1 < y2 Then
                Ang = 360 - Ang
            End If
        Else
            If y1 > y2 Then
                Ang = 180 - Ang
            Else
                Ang = 180 + Ang
            End If
        End If
        Return Ang
    End Function

    Private Function GetExtendPt(ByVal pt As PointF, ByVal Angle As Double, ByVal Length As Double) As PointF
        Try
            ' Moves pt by Length along Angle in degrees.
            pt.X += CSng(Length * Math.Cos(Angle * Math.PI / 180))
            ' The Y offset is rounded to a whole unit by CInt, while X keeps its fraction.
            pt.Y += CInt(Length * Math.Sin(Angle * Math.PI / 180))
            Return pt
        Catch ex As Exception
            ' After the message the function ends without a Return, so the caller gets a default
            ' PointF at (0,0).
            MsgBox(ex.Message)
        End Try
    End Function

    Private Function IsSamePoint(ByVal pt1 As PointF, ByVal pt2 As PointF) As Boolean
        ' Same 1-unit tolerance as the PointDouble overload.
        If Math.Abs(pt1.X - pt2.X) <= 1 And Math.Abs(pt1.Y - pt2.Y) <= 1 Then Return True
        Return False
    End Function

    '-----------------------取三点召集编号------
    Private Sub GetThreePt(ByVal Ps() As PointF, ByRef Pt1 As PointF, ByRef Pt2 As PointF, ByRef Pt3 As PointF)
        ' Chooses three consecutive vertices whose counterclockwise angle at the middle one is at
        ' least 30 degrees, so the bisector probe in IsIntPs is not squeezed into a sliver.
        ' Exactly three points are used as they are.
        Dim tmIndex As Integer
        Dim tmpArrList As New ArrayList
        If Ps.Length = 3 Then
            Pt1 = Ps(0)
            Pt2 = Ps(1)
            Pt3 = Ps(2)
        Else
            tmIndex = 0
            ' Stops at the first triple that passes; if none does, the loop leaves tmIndex at
            ' Length-2.
            For tmIndex = 0 To Ps.Length - 3    '先找出最小的那个三点占用的角度
                Pt1 = Ps(tmIndex)
                Pt2 = Ps(tmIndex + 1)
                Pt3 = Ps(tmIndex + 2)
                Dim tmAngle As Double = 0
                tmAngle = GetTowLinesAngle(Pt1, Pt3, Pt2)
                If Not (tmAngle < 30) Then Exit For
            Next tmIndex
            ' No straight triple passed, so the wrap-around triple ending at vertex 0 is tried.
            If tmIndex > Ps.Length - 3 Then
                Pt1 = Ps(Ps.Length - 2)
                Pt2 = Ps(Ps.Length - 1)
                Pt3 = Ps(0)
                Dim tmAngle As Double = 0
                tmAngle = GetTowLinesAngle(Pt1, Pt3, Pt2)
                ' That one failed too, so the triple centred on vertex 0 is used without further
                ' checking.
                If tmAngle < 30 Then
                    Pt1 = Ps(Ps.Length - 1)
                    Pt2 = Ps(0)
                    Pt3 = Ps(1)
                End If
            End If
        End If
    End Sub

    Private Sub GetThreePt(ByVal data As Collection, ByRef Pt1 As PointF, ByRef Pt2 As PointF, ByRef Pt3 As PointF)
    End Sub

End Class
