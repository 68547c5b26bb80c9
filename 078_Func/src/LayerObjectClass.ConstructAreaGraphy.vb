' Builds CadLib graphics from points, lines and arcs: text, circles, two-point and multi-point
' polylines, fixed-width strips around a line or arc, and unions that join end to end into closed
' regions. The closure routines all use one pattern: every distinct endpoint gets an index in an
' ArrayList, and a parallel array of Collections lists the elements that touch that point. A walk
' then moves from element to element through endpoints shared by exactly two elements. Scaling
' rebuilds elements about a pivot through RoatScalPt. GetExtenGraphy draws an outline on a scratch
' layer, has CloseClass find and transform the closed region, and clears the layer on every path
' inside its Try.
Imports CadLib
Partial Public Class LayerObjectClass

    ''' <summary>
    ''' Returns Nothing for a null input or for any type other than PolyLineBlock or ArcBlock; ply
    ''' is the half-width of the strip on each side of the source element.
    ''' </summary>
    Public Shared Function GetAreaObj(ByVal LineObj As GraphicsBlock, ByVal ply As Integer) As GraphicsBlock
        '由线构建面域
        If LineObj Is Nothing Then Return Nothing
        ' Only the begin and end points are used, so a polyline with more vertices is treated as
        ' the straight segment between its ends.
        If TypeOf LineObj Is PolyLineBlock Then
            Dim pt1 As New PointDouble
            Dim pt2 As New PointDouble
            LineObj.GetBegEndPoint(pt1, pt2)
            Dim ls(1) As PointDouble
            ls(0) = pt1 : ls(1) = pt2
            ' MoveByCross is called with +ply on ls and with -ply on ls1, which gives the two long
            ' sides of the strip.
            MoveByCross(ls(0), ls(1), ply)
            Dim ls1(1) As PointDouble
            ls1(0) = pt1
            ls1(1) = pt2
            MoveByCross(ls1(0), ls1(1), -ply)
            ' The corners run ls(0), ls1(0), ls1(1), ls(1) and back to ls(0), so the four edges
            ' chain end to end and ConstructAreaGraphy can walk them as one closed loop.
            Dim l(4) As PointDouble
            l(0) = ls(0)
            l(1) = ls1(0)
            l(2) = ls1(1)
            l(3) = ls(1)
            l(4) = l(0)
            Dim pls(3) As PolyLineBlock
            pls(0) = ConstructGraphy(l(0), l(1))
            pls(1) = ConstructGraphy(l(1), l(2))
            pls(2) = ConstructGraphy(l(2), l(3))
            pls(3) = ConstructGraphy(l(3), l(4))
            Return ConstructGraphy(pls, Nothing)
        ElseIf TypeOf LineObj Is ArcBlock Then
            Dim pl(1) As PolyLineBlock
            Dim ac(1) As ArcBlock
            Dim pt As PointDouble = GetOriginPtByMbr(LineObj.DblMbr)
            Dim sdh As Double
            Dim r As Double = GetRadiusByMbr(LineObj.DblMbr)
            ' Angles are converted as 360 minus the stored value, with the end angle first; for
            ' StartAng 30 and EndAng 90 this gives ang1 270 and sdh 330, the same conversion
            ' TranObj and GetExtenGraphy use.
            Dim ang1 As Double = 360 - DirectCast(LineObj, ArcBlock).EndAng
            sdh = 360 - DirectCast(LineObj, ArcBlock).StartAng
            Dim pt1, pt2 As PointDouble
            ' Each radial cap runs from radius r+ply to r-ply at one end angle, joining the outer
            ' arc to the inner arc.
            pt1 = GetExtendPt(pt, ang1, r + ply)
            pt2 = GetExtendPt(pt, ang1, r - ply)
            pl(0) = ConstructGraphy(pt1, pt2)
            pt1 = GetExtendPt(pt, sdh, r + ply)
            pt2 = GetExtendPt(pt, sdh, r - ply)
            pl(1) = ConstructGraphy(pt1, pt2)
            ' The outer and inner arcs share the centre and angles; with the two caps they form a
            ' four-element ring segment that is passed to ConstructAreaGraphy.
            ac(0) = ConstructGraphy(pt, r + ply, ang1, sdh)
            ac(1) = ConstructGraphy(pt, r - ply, ang1, sdh)
            Return ConstructGraphy(pl, ac)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Places a text element at Pt with the given rotation, size and string; nothing is validated.
    ''' </summary>
    Public Shared Function ConstructGraphy(ByVal Pt As PointDouble, ByVal Angle As Double, ByVal size As Double, ByVal caption As String) As GraphicsBlock
        Dim txt As New TextObjectBlock
        txt.Angle = Angle
        txt.X = Pt.X
        txt.Y = Pt.Y
        txt.TextSize = size
        txt.TextStr = caption
        Return txt
    End Function
    ''' <summary>
    ''' Returns Nothing for a missing point or a radius of zero or less; otherwise the circle is
    ''' stored only as its bounding square, so centre (10,5) with radius 2 gives XMin 8, YMin 3,
    ''' XMax 12, YMax 7.
    ''' </summary>
    Public Shared Function ConstructGraphy(ByVal OrignPt As PointDouble, ByVal Radius As Double) As GraphicsBlock
        If IsPtDblNothing(OrignPt) OrElse Radius <= 0 Then Return Nothing
        Dim c As New EllipseBlock
        c.DblMbr.XMin = OrignPt.X - Radius
        c.DblMbr.YMin = OrignPt.Y - Radius
        c.DblMbr.XMax = OrignPt.X + Radius
        c.DblMbr.YMax = OrignPt.Y + Radius
        Return c
    End Function
    ''' <summary>
    ''' Builds a polyline with exactly two vertices and sets its bounding box from them with
    ''' SetDblMbr.
    ''' </summary>
    Public Shared Function ConstructGraphy(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As GraphicsBlock
        Dim reObj As GraphicsBlock = Nothing
        Dim pl As New PolyLineBlock
        ReDim pl.ps(1)
        pl.ps(0) = pt1 : pl.ps(1) = pt2
        SetDblMbr(pl.ps, pl.DblMbr)
        reObj = pl
        Return reObj
    End Function
    ''' <summary>
    ''' Wraps the given vertex array as a polyline and sets the bounding box from it; the array is
    ''' not checked for Nothing or length.
    ''' </summary>
    Public Shared Function ConstructGraphy(ByVal ps() As PointDouble) As GraphicsBlock
        Dim reObj As GraphicsBlock = Nothing
        Dim pl As New PolyLineBlock
        pl.ps = ps
        pl.DblMbr.SetValue(pl.ps)
        reObj = pl
        Return reObj
    End Function

    ''' <summary>
    ''' Linear search that uses IsSamePoint, so points within its tolerance count as equal; returns
    ''' the first match index or -1.
    ''' </summary>
    Public Shared Function AllPsIndexOf(ByVal AddPs As ArrayList, ByVal pt As PointDouble) As Integer
        If AddPs.Count = 0 Then Return -1
        For i As Integer = 0 To AddPs.Count - 1
            If IsSamePoint(CType(AddPs(i), PointDouble), pt) Then Return i
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Returns True only if every line and arc lies on one single closed chain; a dangling end, a
    ''' branch point, or a second separate loop gives False.
    ''' </summary>
    Public Shared Function IsColseUnionObj(ByVal LineObj() As CadLib.PolyLineBlock, ByVal ArcObj() As CadLib.ArcBlock) As Boolean
        '判断一个集合是否能围成一个面域
        Dim AllPs As New ArrayList
        Dim beginPt, endPt As PointDouble
        Dim index1, index2 As Integer
        index1 = 0
        index2 = 0
        ' CircleLines(k) holds the elements that end at AllPs(k); the two arrays must stay the
        ' same length, which the ReDim after each Add ensures.
        Dim CircleLines() As Collection = Nothing
        If Not LineObj Is Nothing Then
            For i As Integer = 0 To LineObj.Length - 1
                LineObj(i).GetBegEndPoint(beginPt, endPt)
                index1 = AllPsIndexOf(AllPs, beginPt)
                index2 = AllPsIndexOf(AllPs, endPt)
                If index1 = -1 Then
                    ' ArrayList.Add returns the new item's index, so it is also the next free slot
                    ' in CircleLines.
                    index1 = AllPs.Add(beginPt)
                    ReDim Preserve CircleLines(index1)
                    CircleLines(index1) = New Collection
                End If
                If index2 = -1 Then
                    index2 = AllPs.Add(endPt)
                    ReDim Preserve CircleLines(index2)
                    CircleLines(index2) = New Collection
                End If
                ' An element whose begin and end match the same point is added twice to that
                ' point's collection, so a single closed element still gives that point a count of
                ' two.
                CircleLines(index1).Add(LineObj(i))
                CircleLines(index2).Add(LineObj(i))
            Next
        End If
        If Not ArcObj Is Nothing Then
            For i As Integer = 0 To ArcObj.Length - 1
                ArcObj(i).GetBegEndPoint(beginPt, endPt)
                index1 = AllPsIndexOf(AllPs, beginPt)
                index2 = AllPsIndexOf(AllPs, endPt)
                If index1 = -1 Then
                    index1 = AllPs.Add(beginPt)
                    ReDim Preserve CircleLines(index1)
                    CircleLines(index1) = New Collection
                End If
                If index2 = -1 Then
                    index2 = AllPs.Add(endPt)
                    ReDim Preserve CircleLines(index2)
                    CircleLines(index2) = New Collection
                End If
                CircleLines(index1).Add(ArcObj(i))
                CircleLines(index2).Add(ArcObj(i))
            Next
        End If
        If AllPs.Count = 0 Then Return False
        ' The walk starts at the first point found; that point, and each point reached after it,
        ' must have exactly two elements or the set is rejected.
        Dim nextPt As PointDouble = AllPs(0)
        Dim index As Integer = AllPsIndexOf(AllPs, nextPt)
        Dim CircleLines1 As Collection = CircleLines(index)
        If CircleLines1 Is Nothing Or CircleLines1.Count <> 2 Then Return False
        ' Collection items are 1-based; item 1 is walked first, and item 2 marks the element at
        ' which the loop has come back round.
        Dim obj As GraphicsBlock = CircleLines1.Item(1)
        Dim beginObj As GraphicsBlock = CircleLines1.Item(2)
        Dim pUnion As New UnionBlock
        pUnion.data.Add(obj)
        Dim frontObj As GraphicsBlock = obj
        frontObj.GetBegEndPoint(beginPt, endPt)
        If IsSamePoint(beginPt, nextPt) Then
            nextPt = endPt
        Else
            nextPt = beginPt
        End If
        ' For a square of four edges the walk adds the first edge, then the other three, and stops
        ' after adding the fourth, because it equals beginObj; four walked against four given
        ' returns True.
        While Not IsSameGraphy(frontObj, beginObj)
            index = AllPsIndexOf(AllPs, nextPt)
            CircleLines1 = CircleLines(index)
            If CircleLines1 Is Nothing Or CircleLines1.Count <> 2 Then Return False
            Dim tempObj1 As GraphicsBlock = CircleLines1.Item(1)
            Dim tempObj2 As GraphicsBlock = CircleLines1.Item(2)
            ' The next element is whichever of the point's two elements is not the current one, as
            ' judged by IsSameGraphy; if neither matches, the chain is broken.
            If IsSameGraphy(tempObj1, frontObj) Then
                frontObj = tempObj2
                pUnion.data.Add(frontObj)
            ElseIf IsSameGraphy(tempObj2, frontObj) Then
                frontObj = tempObj1
                pUnion.data.Add(frontObj)
            Else
                Return False
            End If
            ' The next point is the current element's end that is not the point just arrived at,
            ' so elements drawn in either direction are followed.
            frontObj.GetBegEndPoint(beginPt, endPt)
            If IsSamePoint(beginPt, nextPt) Then
                nextPt = endPt
            Else
                nextPt = beginPt
            End If
        End While
        Dim graphyCount As Integer = 0
        If Not LineObj Is Nothing Then
            graphyCount = graphyCount + LineObj.Length
        End If
        If Not ArcObj Is Nothing Then
            graphyCount = graphyCount + ArcObj.Length
        End If
        ' Comparing counts catches elements that are not on the loop through the first point, such
        ' as a second separate loop.
        If graphyCount = pUnion.data.Count Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same walk as the array overload, but over the union's 1-based data collection; a null or
    ''' empty union gives False.
    ''' </summary>
    Public Shared Function IsColseUnionObj(ByVal union As UnionBlock) As Boolean
        '判断一个集合是否能围成一个面域
        Dim AllPs As New ArrayList
        Dim beginPt, endPt As PointDouble
        Dim index1, index2 As Integer
        index1 = 0
        index2 = 0
        Dim CircleLines() As Collection = Nothing
        If Not union Is Nothing Then
            For i As Integer = 1 To union.data.Count
                Dim tempObj As GraphicsBlock = union.data(i)
                tempObj.GetBegEndPoint(beginPt, endPt)
                index1 = AllPsIndexOf(AllPs, beginPt)
                index2 = AllPsIndexOf(AllPs, endPt)
                If index1 = -1 Then
                    index1 = AllPs.Add(beginPt)
                    ReDim Preserve CircleLines(index1)
                    CircleLines(index1) = New Collection
                End If
                If index2 = -1 Then
                    index2 = AllPs.Add(endPt)
                    ReDim Preserve CircleLines(index2)
                    CircleLines(index2) = New Collection
                End If
                CircleLines(index1).Add(tempObj)
                CircleLines(index2).Add(tempObj)
            Next
        End If
        If AllPs.Count = 0 Then Return False
        Dim nextPt As PointDouble = AllPs(0)
        Dim index As Integer = AllPsIndexOf(AllPs, nextPt)
        Dim CircleLines1 As Collection = CircleLines(index)
        If CircleLines1 Is Nothing Or CircleLines1.Count <> 2 Then Return False
        Dim obj As GraphicsBlock = CircleLines1.Item(1)
        Dim beginObj As GraphicsBlock = CircleLines1.Item(2)
        Dim pUnion As New UnionBlock
        pUnion.data.Add(obj)
        Dim frontObj As GraphicsBlock = obj
        frontObj.GetBegEndPoint(beginPt, endPt)
        If IsSamePoint(beginPt, nextPt) Then
            nextPt = endPt
        Else
            nextPt = beginPt
        End If
        While Not IsSameGraphy(frontObj, beginObj)
            index = AllPsIndexOf(AllPs, nextPt)
            CircleLines1 = CircleLines(index)
            If CircleLines1 Is Nothing Or CircleLines1.Count <> 2 Then Return False
            Dim tempObj1 As GraphicsBlock = CircleLines1.Item(1)
            Dim tempObj2 As GraphicsBlock = CircleLines1.Item(2)
            If IsSameGraphy(tempObj1, frontObj) Then
                frontObj = tempObj2
                pUnion.data.Add(frontObj)
            ElseIf IsSameGraphy(tempObj2, frontObj) Then
                frontObj = tempObj1
                pUnion.data.Add(frontObj)
            Else
                Return False
            End If
            frontObj.GetBegEndPoint(beginPt, endPt)
            If IsSamePoint(beginPt, nextPt) Then
                nextPt = endPt
            Else
                nextPt = beginPt
            End If
        End While
        ' True only when the walk covered every element of the union.
        If union.data.Count = pUnion.data.Count Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds the closed chain into a UnionBlock whose elements are in walk order, or returns
    ''' Nothing if any point on the walk does not have exactly two elements. Unlike IsColseUnionObj
    ''' it does not compare counts, so elements off the loop through the first point are left out
    ''' rather than causing failure.
    ''' </summary>
    Public Shared Function ConstructAreaGraphy(ByVal LineObj() As CadLib.PolyLineBlock, ByVal ArcObj() As CadLib.ArcBlock) As GraphicsBlock
        '由线构建面域
        Dim AllPs As New ArrayList
        Dim beginPt, endPt As PointDouble
        Dim index1, index2 As Integer
        index1 = 0
        index2 = 0
        Dim CircleLines() As Collection = Nothing
        If Not LineObj Is Nothing Then
            For i As Integer = 0 To LineObj.Length - 1
                ' Null entries are skipped here, unlike in IsColseUnionObj.
                If LineObj(i) Is Nothing Then Continue For
                LineObj(i).GetBegEndPoint(beginPt, endPt)
                index1 = AllPsIndexOf(AllPs, beginPt)
                index2 = AllPsIndexOf(AllPs, endPt)
                If index1 = -1 Then
                    index1 = AllPs.Add(beginPt)
                    ReDim Preserve CircleLines(index1)
                    CircleLines(index1) = New Collection
                End If
                If index2 = -1 Then
                    index2 = AllPs.Add(endPt)
                    ReDim Preserve CircleLines(index2)
                    CircleLines(index2) = New Collection
                End If
                CircleLines(index1).Add(LineObj(i))
                CircleLines(index2).Add(LineObj(i))
            Next
        End If
        If Not ArcObj Is Nothing Then
            For i As Integer = 0 To ArcObj.Length - 1
                If ArcObj(i) Is Nothing Then Continue For
                ArcObj(i).GetBegEndPoint(beginPt, endPt)
                index1 = AllPsIndexOf(AllPs, beginPt)
                index2 = AllPsIndexOf(AllPs, endPt)
                If index1 = -1 Then
                    index1 = AllPs.Add(beginPt)
                    ReDim Preserve CircleLines(index1)
                    CircleLines(index1) = New Collection
                End If
                If index2 = -1 Then
                    index2 = AllPs.Add(endPt)
                    ReDim Preserve CircleLines(index2)
                    CircleLines(index2) = New Collection
                End If
                CircleLines(index1).Add(ArcObj(i))
                CircleLines(index2).Add(ArcObj(i))
            Next
        End If
        If AllPs.Count = 0 Then Return Nothing
        Dim nextPt As PointDouble = AllPs(0)
        Dim index As Integer = AllPsIndexOf(AllPs, nextPt)
        Dim CircleLines1 As Collection = CircleLines(index)
        If CircleLines1 Is Nothing Or CircleLines1.Count <> 2 Then Return Nothing
        Dim obj As GraphicsBlock = CircleLines1.Item(1)
        Dim beginObj As GraphicsBlock = CircleLines1.Item(2)
        Dim pUnion As New UnionBlock
        pUnion.data.Add(obj)
        Dim frontObj As GraphicsBlock = obj
        frontObj.GetBegEndPoint(beginPt, endPt)
        If IsSamePoint(beginPt, nextPt) Then
            nextPt = endPt
        Else
            nextPt = beginPt
        End If
        While Not IsSameGraphy(frontObj, beginObj)
            index = AllPsIndexOf(AllPs, nextPt)
            CircleLines1 = CircleLines(index)
            If CircleLines1 Is Nothing Or CircleLines1.Count <> 2 Then Return Nothing
            Dim tempObj1 As GraphicsBlock = CircleLines1.Item(1)
            Dim tempObj2 As GraphicsBlock = CircleLines1.Item(2)
            If IsSameGraphy(tempObj1, frontObj) Then
                frontObj = tempObj2
                pUnion.data.Add(frontObj)
            ElseIf IsSameGraphy(tempObj2, frontObj) Then
                frontObj = tempObj1
                pUnion.data.Add(frontObj)
            Else
                Return Nothing
            End If
            frontObj.GetBegEndPoint(beginPt, endPt)
            If IsSamePoint(beginPt, nextPt) Then
                nextPt = endPt
            Else
                nextPt = beginPt
            End If
        End While
        ' The bounding box is computed only after all walked elements are in the union.
        SetUnionDblMbr(pUnion)
        Return pUnion
    End Function
    ''' <summary>
    ''' Overload that lets line and arc arrays go through the same ConstructGraphy name.
    ''' </summary>
    Public Shared Function ConstructGraphy(ByVal LineObj() As CadLib.PolyLineBlock, ByVal ArcObj() As CadLib.ArcBlock) As GraphicsBlock
        Return ConstructAreaGraphy(LineObj, ArcObj)
    End Function
    ''' <summary>
    ''' Groups the elements into one union with no closure check, keeping their order and skipping
    ''' nulls; null or empty input gives an empty union.
    ''' </summary>
    Public Shared Function ConstructGraphy(ByVal Objs() As CadLib.GraphicsBlock) As CadLib.GraphicsBlock
        '由集合图元组合成一个图元
        Dim p As New CadLib.UnionBlock
        If Not Objs Is Nothing Then
            For i As Integer = 0 To Objs.Length - 1
                If Objs(i) Is Nothing Then Continue For
                p.data.Add(Objs(i))
            Next
        End If
        SetUnionDblMbr(p)
        Return p
    End Function
    ''' <summary>
    ''' Scales about the centre of the object's bounding box; the factor is an Integer here, while
    ''' the other overload takes a Double and an explicit pivot.
    ''' </summary>
    Public Shared Sub GetSalineObj(ByVal obj As GraphicsBlock, ByVal Scaline As Integer, ByRef reObj As GraphicsBlock)
        '比例缩放
        Dim insertPt As PointDouble = GetOriginPtByMbr(obj.DblMbr)
        TranObj(obj, reObj, insertPt, Scaline)
    End Sub
    Public Shared Sub GetSalineObj(ByVal obj As GraphicsBlock, ByVal Scaline As Double, ByVal insertPt As PointDouble, ByRef reObj As GraphicsBlock)
        '比例缩放  
        TranObj(obj, reObj, insertPt, Scaline)
    End Sub
    ''' <summary>
    ''' Builds a scaled copy in reObj; null input leaves reObj unchanged, and so does any type not
    ''' handled below. Negative factors reflect positions through the pivot on both axes, while
    ''' radii and text sizes use the absolute value.
    ''' </summary>
    Private Shared Sub TranObj(ByVal obj As GraphicsBlock, ByRef reObj As GraphicsBlock, ByVal insertPt As PointDouble, _
                              ByVal Scaline As Double)
        ' The pivot is copied first, so scaling points in place cannot move it.
        Dim pt As New PointDouble(insertPt.X, insertPt.Y)
        If obj Is Nothing Then Exit Sub
        If TypeOf obj Is UnionBlock Then
            Dim p As New UnionBlock
            p.data = New Collection
            For i As Integer = 1 To DirectCast(obj, UnionBlock).data.Count
                Dim sobj As GraphicsBlock = DirectCast(obj, UnionBlock).data(i)
                If TypeOf sobj Is TextObjectBlock Then
                    '文本对象 
                    Dim pt1 As New PointDouble(DirectCast(sobj, TextObjectBlock).X, DirectCast(sobj, TextObjectBlock).Y)
                    ' With pivot (0,0) and factor -1, a point at (2,1) moves to (-2,-1).
                    RoatScalPt(pt1, 0, Scaline, Scaline, pt)
                    ' The text element is changed in place and that same object goes into the new
                    ' union, so the source union's text is moved and resized too. The size is
                    ' converted with CInt, which rounds to a whole number: size 3 at factor 0.5
                    ' becomes 2.
                    Dim txt As TextObjectBlock = DirectCast(sobj, TextObjectBlock)
                    txt.X = pt1.X : txt.Y = pt1.Y
                    Dim ptin As New PointDouble(txt.X, txt.Y)
                    '缩放
                    txt.TextSize = CInt(txt.TextSize * Math.Abs(Scaline))
                    p.data.Add(txt)
                ElseIf TypeOf sobj Is PolyLineBlock Then
                    '线对象
                    Dim pt1, pt2 As New PointDouble
                    ' Only the end points are scaled, so a multi-vertex polyline inside a union
                    ' comes back as a two-point segment.
                    sobj.GetBegEndPoint(pt1, pt2)
                    RoatScalPt(pt1, 0, Scaline, Scaline, pt)
                    RoatScalPt(pt2, 0, Scaline, Scaline, pt)
                    sobj = ConstructGraphy(pt1, pt2)
                    p.data.Add(sobj)
                ElseIf TypeOf sobj Is ArcBlock Then
                    '圆弧
                    Dim pt1 As PointDouble = GetOriginPtByMbr(sobj.DblMbr)
                    ' An arc is rebuilt from its scaled centre, its radius times the absolute
                    ' factor, and its angles converted as 360 minus End and Start; union members
                    ' of other types, such as ellipses, are not copied.
                    Dim r As Double = GetRadiusByMbr(sobj.DblMbr)
                    Dim a2 As Double = 360 - DirectCast(sobj, ArcBlock).EndAng
                    Dim a1 As Double = 360 - DirectCast(sobj, ArcBlock).StartAng
                    Dim pt2, pt3 As New PointDouble
                    GetBegEndPt(sobj, pt2, pt3)
                    RoatScalPt(pt1, 0, Scaline, Scaline, pt)
                    r = r * Math.Abs(Scaline)
                    sobj = ConstructGraphy(pt1, r, a2, a1)
                    p.data.Add(sobj)
                End If
            Next
            ' The new union's bounding box is recomputed only after all members are added.
            SetUnionDblMbr(p)
            reObj = p
        ElseIf TypeOf obj Is PolyLineBlock Then
            ' All vertices are scaled through the array taken from the source polyline, and that
            ' array is passed to ConstructGraphy(ps).
            Dim s() As PointDouble = DirectCast(obj, PolyLineBlock).ps
            For i As Integer = 0 To s.Length - 1
                RoatScalPt(s(i), 0, Scaline, Scaline, pt)
            Next
            reObj = ConstructGraphy(s)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim l As GraphicsBlock = obj
            Dim pt1 As PointDouble = GetOriginPtByMbr(l.DblMbr)
            Dim r As Double = GetRadiusByMbr(l.DblMbr)
            Dim a2 As Double = 360 - DirectCast(l, ArcBlock).EndAng
            Dim a1 As Double = 360 - DirectCast(l, ArcBlock).StartAng
            RoatScalPt(pt1, 0, Scaline, Scaline, pt)
            r = r * Math.Abs(Scaline)
            reObj = ConstructGraphy(pt1, r, a2, a1)
        ElseIf TypeOf obj Is EllipseBlock Then
            ' An ellipse is rebuilt as a full circle from 0 to 360 using its bounding-box centre
            ' and radius.
            Dim l As GraphicsBlock = obj
            Dim pt1 As PointDouble = GetOriginPtByMbr(l.DblMbr)
            Dim r As Double = GetRadiusByMbr(l.DblMbr)
            RoatScalPt(pt1, 0, Scaline, Scaline, pt)
            r = r * Math.Abs(Scaline)
            reObj = ConstructGraphy(pt1, r, 0, 360)
        End If
    End Sub
    ''' <summary>
    ''' Scales pt1 relative to pt, then rotates it about pt by angle; for pt1 (4,6), pivot (2,2) and
    ''' scale 2 the result is (6,10). All callers in this class pass angle 0.
    ''' </summary>
    Private Shared Sub RoatScalPt(ByRef pt1 As PointDouble, ByVal angle As Double, ByVal xScaline As Double, ByVal yScaline As Double, ByVal pt As PointDouble)
        '先缩放 
        '缩放
        pt1.X = (pt1.X - pt.X) * xScaline + pt.X
        pt1.Y = (pt1.Y - pt.Y) * yScaline + pt.Y
        '再旋转
        HightRotatePoint(pt1, angle, pt)
    End Sub

    ''' <summary>
    ''' Draws the outline of graphy on a scratch layer, finds its closed region with CloseClass, and
    ''' if exactly one region is found, transforms it by length and returns it as a union in
    ''' reGraphy. reGraphy stays Nothing when no region or more than one is found.
    ''' </summary>
    Public Shared Sub GetExtenGraphy(ByVal CadObj As CadLib.CadCore, ByVal graphy As CadLib.GraphicsBlock, ByVal length As Integer, ByRef reGraphy As CadLib.GraphicsBlock)
        reGraphy = Nothing
        Dim pps() As Collection = Nothing
        Dim CloseC As CloseClass
        ' The scratch layer number comes from GetRealFno(0, 99) and is deleted before use, so no
        ' earlier content is picked up.
        Dim tempFno As Integer = CadObj.GetRealFno(0, 99)
        CadObj.DelLayer(tempFno, True)
        Dim gb As New GirderBreakClass
        Dim m_file As String
        Dim newPs As Collection
        m_file = g_db.m_cn.ConnectionString
        ' Takes the text after the first '=' in the connection string up to its last backslash and
        ' adds a trailing backslash, giving the folder passed to InitLayer.
        m_file = m_file.Substring(m_file.IndexOf("="c) + 1, m_file.LastIndexOf("\"c) - m_file.IndexOf("="c) - 1) & "\"
        gb.fno = tempFno
        gb.UpdataPrj_Layer_set()
        gb.InitLayer(CadObj, "临时图层", m_file)
        Try
        Dim ips() As Collection = Nothing
        If TypeOf graphy Is PolyLineBlock Then
            Dim Ps() As PointDouble = DirectCast(graphy, PolyLineBlock).ps
            If Ps Is Nothing Then
                CadObj.DelLayer(tempFno, True)
                gb.UpdataPrj_Layer_set()
                Exit Sub
            End If
            ' Consecutive vertices are drawn as segments, and a final segment from the last vertex
            ' back to the first closes the outline even if the polyline is open.
            For i As Integer = 0 To Ps.Length - 2
                gb.DrawLine(Ps(i), Ps(i + 1), 0)
            Next
            gb.DrawLine(Ps(Ps.Length - 1), Ps(0), 0)
        ElseIf TypeOf graphy Is UnionBlock Then
            ' Union polylines are drawn only from their end points, and arcs use the same
            ' 360-minus angle conversion as the constructors; members of other types are not
            ' drawn.
            For Each tempGraphy In DirectCast(graphy, UnionBlock).data
                If TypeOf tempGraphy Is PolyLineBlock Then
                    Dim startPt As New PointDouble, endPt As New PointDouble
                    DirectCast(tempGraphy, PolyLineBlock).GetBegEndPoint(startPt, endPt)
                    gb.DrawLine(startPt, endPt, 0)
                ElseIf TypeOf tempGraphy Is ArcBlock Then
                    Dim orignPt As PointDouble = GetOriginPtByMbr(DirectCast(tempGraphy, ArcBlock).DblMbr)
                    Dim r As Double = GetRadiusByMbr(DirectCast(tempGraphy, ArcBlock).DblMbr)
                    Dim endAng, startAng As Double
                    endAng = 360 - DirectCast(tempGraphy, ArcBlock).EndAng
                    startAng = 360 - DirectCast(tempGraphy, ArcBlock).StartAng
                    gb.DrawArc(orignPt, r, endAng, startAng, 0)
                End If
            Next
        ElseIf TypeOf graphy Is EllipseBlock Then
            ' An ellipse is drawn as a full arc from 0 to 360 degrees using its bounding-box
            ' centre and radius.
            Dim orignPt As PointDouble = GetOriginPtByMbr(DirectCast(graphy, EllipseBlock).DblMbr)
            Dim r As Double = GetRadiusByMbr(DirectCast(graphy, EllipseBlock).DblMbr)
            gb.DrawArc(orignPt, r, 0, 360, 0)
        Else
            ' Any other type is handled as an ArcBlock; DirectCast raises an exception for non-arc
            ' types, and the Catch below clears the layer before rethrowing.
            Dim orignPt As PointDouble = GetOriginPtByMbr(DirectCast(graphy, ArcBlock).DblMbr)
            Dim r As Double = GetRadiusByMbr(DirectCast(graphy, ArcBlock).DblMbr)
            Dim endAng, startAng As Double
            endAng = 360 - DirectCast(graphy, ArcBlock).EndAng
            startAng = 360 - DirectCast(graphy, ArcBlock).StartAng
            gb.DrawArc(orignPt, r, endAng, startAng, 0)
        End If
        CloseC = New CloseClass
        '查找封闭区域
        CloseC.CalParamNotCheck(CadObj, tempFno)
        ' pps and ips are filled together, and the same index is used from both.
        CloseC.GetMaxCloseArea(CadObj, pps, ips)
        '获取最大闭合区域
        If pps Is Nothing Then
            CadObj.DelLayer(tempFno, True)
            gb.UpdataPrj_Layer_set()
        Else
            ' Only a single closed region is accepted; several regions are treated the same as
            ' none.
            If pps.Length <> 1 Then
                CadObj.DelLayer(tempFno, True)
                gb.UpdataPrj_Layer_set()
            Else
                newPs = Nothing
                ' The region's CloseInfo list comes back in newPs and becomes the result through
                ' the Collection overload of ConstructAreaGraphy.
                CloseC.TransformIntOutClose1(CadObj, pps(0), ips(0), newPs, False, length)
                reGraphy = ConstructAreaGraphy(newPs)
                CadObj.DelLayer(tempFno, True)
                gb.UpdataPrj_Layer_set()
            End If
        End If
        '删除图层即结束
        Catch
            ' Deletes the scratch layer and refreshes the layer settings on failure too, then
            ' rethrows the original exception.
            CadObj.DelLayer(tempFno, True)
            gb.UpdataPrj_Layer_set()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Each item must be a CloseInfo; their Obj values are gathered in the given 1-based order into
    ''' a new union, with no closure check.
    ''' </summary>
    Public Shared Function ConstructAreaGraphy(ByVal reclosePs As Collection) As GraphicsBlock
        '由线集合构建面域
        Dim temp As New Collection
        For i As Integer = 1 To reclosePs.Count
            Dim Ci As CloseInfo = reclosePs(i)
            temp.Add(Ci.Obj)
        Next
        Dim reGraphy As New UnionBlock
        reGraphy.data = temp
        SetUnionDblMbr(reGraphy)
        Return reGraphy
    End Function
End Class
