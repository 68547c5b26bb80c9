' Finds where a polyline or arc meets a closed area (polyline, arc or circle, ellipse, or a union
' of parts), and tests whether a point or segment lies on an area's boundary. LineArea is the
' entry point. It dispatches by type to pairwise routines such as ArcPolyArea. For unions it
' gathers hits from every member through LinePolyArea1 and then reduces them to at most two
' points. Results travel in ByRef Collections. LineArea and ArcPolyArea use flat X, Y Double
' values, while LinePolyArea1 stores PointDouble objects that LineArea unpacks. Arc angles are
' mirrored as 360 minus end and start before intersection filtering.
Imports CadLib

Partial Public Class ComponentMath

    '线面求交点
    '-----------------------------------------------------------------------------
    Public Shared Function LineArea(ByVal lineObj As GraphicsBlock, ByVal areaObj As GraphicsBlock, ByRef retPT As Collection) As Integer
        '-----------------------------------------------------------------------------
        Dim res As Integer = 0
        ' Either missing object gives 0 and leaves retPT untouched.
        If lineObj Is Nothing OrElse areaObj Is Nothing Then Return res
        If TypeOf lineObj Is PolyLineBlock Then
            Dim lineObj1 As PolyLineBlock = CType(lineObj, PolyLineBlock)
            If TypeOf areaObj Is PolyLineBlock Then
                ' Each pairwise routine fills retPT with flat X, Y Double values and returns its
                ' intersection count. needTwo True asks for a second point when only one crossing
                ' is found.
                res = LinePolyArea(lineObj1, CType(areaObj, PolyLineBlock), retPT, True)
            ElseIf TypeOf areaObj Is ArcBlock Then
                res = LineArcArea(lineObj1, CType(areaObj, ArcBlock), retPT, True)
            ElseIf TypeOf areaObj Is EllipseBlock Then
                res = LineEllipArea(lineObj1, CType(areaObj, EllipseBlock), retPT, True)
            ElseIf TypeOf areaObj Is UnionBlock Then
                ' retPT1 stays Nothing until some member yields a hit, because LinePolyArea1
                ' creates it lazily. It holds PointDouble objects, not flat coordinates.
                Dim retPT1 As Collection = Nothing, obj As GraphicsBlock
                For Each obj In CType(areaObj, UnionBlock).data
                    ' Hits from every union member accumulate in one collection, so their order
                    ' follows the union's member order, not the position along the line.
                    LinePolyArea1(lineObj1, obj, retPT1)
                Next
                retPT = New Collection
                Dim p1, p2 As PointDouble
                lineObj.GetBegEndPoint(p1, p2)
                'lineObj全部在面内，返回线端点
                If LayerObjectClass.IsVisible(areaObj, p1) AndAlso LayerObjectClass.IsVisible(areaObj, p2) Then
                    retPT.Add(p1.X)
                    retPT.Add(p1.Y)
                    retPT.Add(p2.X)
                    retPT.Add(p2.Y)
                    Return 2
                End If
                If retPT1 Is Nothing Then Return 0

                ' With more than two hits, only the first two collected are kept, so this branch
                ' always yields two points in four values.
                If retPT1.Count >= 2 Then
                    retPT.Add(CType(retPT1.Item(1), PointDouble).X)
                    retPT.Add(CType(retPT1.Item(1), PointDouble).Y)
                    retPT.Add(CType(retPT1.Item(2), PointDouble).X)
                    retPT.Add(CType(retPT1.Item(2), PointDouble).Y)
                    Return 2
                ElseIf retPT1.Count = 1 Then
                    retPT.Add(CType(retPT1.Item(1), PointDouble).X)
                    retPT.Add(CType(retPT1.Item(1), PointDouble).Y)
                    If LayerObjectClass.IsVisible(areaObj, p1) Then
                        retPT.Add(CDbl(lineObj1.ps(0).X))
                        retPT.Add(CDbl(lineObj1.ps(0).Y))
                    ElseIf LayerObjectClass.IsVisible(areaObj, p2) Then
                        retPT.Add(CDbl(p2.X))
                        retPT.Add(CDbl(p2.Y))
                    Else
                        retPT.Add(CType(retPT1.Item(1), PointDouble).X)
                        retPT.Add(CType(retPT1.Item(1), PointDouble).Y)
                    End If
                    Return 1
                End If
            End If
        ElseIf TypeOf lineObj Is ArcBlock Then
            Dim lineObj1 As ArcBlock = CType(lineObj, ArcBlock)
            If TypeOf areaObj Is PolyLineBlock Then
                res = ArcPolyArea(lineObj1, CType(areaObj, PolyLineBlock), retPT, True)
            ElseIf TypeOf areaObj Is ArcBlock Then
                res = ArcArcArea(lineObj1, CType(areaObj, ArcBlock), retPT, True)
            ElseIf TypeOf areaObj Is EllipseBlock Then
                '把圆转换成园弧
                Dim cenPt = GetOriginPtByMbr(areaObj.DblMbr)
                ' An ellipse area is turned into a full 0 to 360 degree arc, with center and
                ' radius taken from its bounding rectangle, so ArcArcArea can handle it.
                Dim rad As Double = GetRadiusByMbr(areaObj.DblMbr)
                Dim areaObj2 = LayerObjectClass.ConstructGraphy(cenPt, rad, 0, 360)
                res = ArcArcArea(lineObj1, CType(areaObj2, ArcBlock), retPT, True)
            ElseIf TypeOf areaObj Is UnionBlock Then
                Dim lineObj2 As ArcBlock = CType(lineObj, ArcBlock)
                Dim retPT1 As Collection = Nothing, obj As GraphicsBlock
                For Each obj In CType(areaObj, UnionBlock).data
                    ' LinePolyArea1 also accepts an arc as the line, so the union path mirrors the
                    ' polyline case above.
                    LinePolyArea1(lineObj2, obj, retPT1)
                Next
                retPT = New Collection
                Dim p1, p2 As PointDouble
                lineObj.GetBegEndPoint(p1, p2)
                'lineObj全部在面内，返回线端点
                If LayerObjectClass.IsVisible(areaObj, p1) AndAlso LayerObjectClass.IsVisible(areaObj, p2) Then
                    retPT.Add(p1.X)
                    retPT.Add(p1.Y)
                    retPT.Add(p2.X)
                    retPT.Add(p2.Y)
                    Return 2
                End If
                If retPT1 Is Nothing Then Return 0

                If retPT1.Count >= 2 Then
                    retPT.Add(CType(retPT1.Item(1), PointDouble).X)
                    retPT.Add(CType(retPT1.Item(1), PointDouble).Y)
                    retPT.Add(CType(retPT1.Item(2), PointDouble).X)
                    retPT.Add(CType(retPT1.Item(2), PointDouble).Y)
                    Return 2
                ElseIf retPT1.Count = 1 Then
                    retPT.Add(CType(retPT1.Item(1), PointDouble).X)
                    retPT.Add(CType(retPT1.Item(1), PointDouble).Y)
                    If LayerObjectClass.IsVisible(areaObj, p1) Then
                        retPT.Add(CDbl(p1.X))
                        retPT.Add(CDbl(p1.Y))
                    ElseIf LayerObjectClass.IsVisible(areaObj, p2) Then
                        retPT.Add(CDbl(p2.X))
                        retPT.Add(CDbl(p2.Y))
                    Else
                        retPT.Add(CType(retPT1.Item(1), PointDouble).X)
                        retPT.Add(CType(retPT1.Item(1), PointDouble).Y)
                    End If
                    Return 1
                End If
            End If
        End If
        ' Only reached for non-union areas. A single hit stored as two values is duplicated to
        ' four, so callers can always read two points.
        If res = 1 Then
            If retPT.Count = 2 Then
                retPT.Add(retPT.Item(1))
                retPT.Add(retPT.Item(2))
            End If
        ElseIf res = 0 Then
            '处理lineobj全部在areaObj内的情况
            retPT = New Collection
            retPT.Clear()
            If LayerObjectClass.IsFullContain(areaObj, lineObj) Then
                Dim p1, p2 As PointDouble
                lineObj.GetBegEndPoint(p1, p2)
                retPT.Add(p1.X)
                retPT.Add(p1.Y)
                retPT.Add(p2.X)
                retPT.Add(p2.Y)
                res = 2
            End If
        End If
        ' res is the pairwise routine's count, which can exceed 2 when ArcPolyArea meets a concave
        ' polygon.
        Return res
    End Function

    '圆弧与面求组合交点,返回2个时，相交分，1个，内含，>2表示面凹下去，交越后又交．0表示不相交
    '-----------------------------------------------------------------------------
    Public Shared Function ArcPolyArea(ByVal arcObj As ArcBlock, ByVal polyObj As PolyLineBlock, ByRef retPT As Collection, Optional ByVal needTwo As Boolean = True) As Integer
        '-----------------------------------------------------------------------------
        Dim cenPt As PointDouble = GetOriginPtByMbr(arcObj.DblMbr)
        ' Center and radius come from the arc's bounding rectangle rather than from stored arc
        ' fields.
        Dim rad As Double = GetRadiusByMbr(arcObj.DblMbr)
        Dim n1 As Integer = 0 'n1统计交点数
        For i As Integer = 0 To polyObj.ps.Length - 2
            Dim pts() As PointDouble = Nothing
            ' Each polygon edge is first intersected with the full circle; the arc's own span is
            ' applied afterwards by IsArcLineBreak.
            GetArcLineIntersectPt(polyObj.ps(i), polyObj.ps(i + 1), cenPt, rad,
                                 0, 360, pts)
            ' retPT is appended to, not cleared, so values from a caller's earlier use stay ahead
            ' of the new ones.
            If retPT Is Nothing Then retPT = New Collection
            If pts Is Nothing Then Continue For
            For j As Integer = 0 To pts.Length - 1
                ' The arc's angles are mirrored and swapped, so StartAng 30 and EndAng 90 become
                ' the span 270 to 330.
                If IsArcLineBreak(cenPt, rad, 360 - arcObj.EndAng, 360 - arcObj.StartAng, _
                              polyObj.ps(i), polyObj.ps(i + 1), pts(j)) Then
                    retPT.Add(CDbl(pts(j).X))
                    retPT.Add(CDbl(pts(j).Y))
                    n1 += 1
                End If
            Next
            ' Scanning stops after the edge that brings the count to two or more. An edge giving
            ' two hits after one earlier hit makes the count 3.
            If n1 >= 2 Then Exit For
        Next
        If n1 = 1 Then
            ' For one crossing, the pair is completed with the arc end that lies inside the
            ' polygon, or the crossing is repeated if neither does. The returned count stays 1
            ' while retPT holds four values.
            If needTwo Then
                Dim p1, p2 As PointDouble
                arcObj.GetBegEndPoint(p1, p2)
                ' The inside test runs on a GraphicsPath built from integer Point vertices, so it
                ' works at whole-unit precision.
                Using gp As New Drawing2D.GraphicsPath
                Dim pts() As Point = Nothing
                PsDblToPs(polyObj.ps, pts)
                ' Nothing from an Integer function yields 0, although one crossing has already
                ' been added to retPT.
                If pts Is Nothing Or pts.Length <= 2 Then Return Nothing
                gp.AddPolygon(pts)
                If gp.IsVisible(PointDblToPoint(p1)) Then
                    retPT.Add(p1.X)
                    retPT.Add(p1.Y)
                ElseIf gp.IsVisible(PointDblToPoint(p2)) Then
                    retPT.Add(p2.X)
                    retPT.Add(p2.Y)
                Else
                    retPT.Add(retPT.Item(1))
                    retPT.Add(retPT.Item(2))
                End If
                End Using
            End If
        End If
        Return n1
    End Function

    '---------------------------------------------------------------------
    Public Shared Sub PsDblToPs(ByVal psdbl() As PointDouble, ByRef ps() As Point)
        '---------------------------------------------------------------------
        ps = Nothing
        ' ps is reset to Nothing first, so null or empty input returns Nothing rather than an
        ' empty array. Otherwise each point is converted in order by PointDblToPoint.
        If psdbl Is Nothing Then Exit Sub
        If psdbl.Length = 0 Then Exit Sub
        ReDim ps(psdbl.Length - 1)
        For i As Integer = 0 To psdbl.Length - 1
            ps(i) = PointDblToPoint(psdbl(i))
        Next
    End Sub

    '判断点是否在面上
    '-----------------------------------------------------------------------------
    Public Shared Function IsOnArea(ByVal pt As PointDouble, ByVal AreaObj As GraphicsBlock) As Boolean
        '-----------------------------------------------------------------------------
        If TypeOf AreaObj Is PolyLineBlock Then
            ' For a polyline area, the result is True when IsOnSect places the point on any edge
            ' between consecutive vertices. Area types other than polyline and union give False.
            For i As Integer = 0 To CType(AreaObj, PolyLineBlock).ps.Length - 2
                If IsOnSect(pt, CType(AreaObj, PolyLineBlock).ps(i), CType(AreaObj, PolyLineBlock).ps(i + 1)) Then
                    Return True
                End If
            Next
        ElseIf TypeOf AreaObj Is UnionBlock Then
            Dim unObj1 As GraphicsBlock = Nothing
            ' Union members form a 1-based collection. Only the first segment (ps(0) to ps(1)) of
            ' each polyline member is tested, and arcs or other members are skipped.
            For i As Integer = 1 To CType(AreaObj, UnionBlock).data.Count
                unObj1 = CType(AreaObj, UnionBlock).data.Item(i)
                If TypeOf unObj1 Is PolyLineBlock Then
                    If IsOnSect(pt, CType(unObj1, PolyLineBlock).ps(0), CType(unObj1, PolyLineBlock).ps(1)) Then
                        Return True
                    End If
                End If
            Next
        End If
        Return False
    End Function

    '判断线段是否在面上,线段端点全部在面上才返回真
    '-----------------------------------------------------------------------------
    Public Shared Function IsOnArea(ByVal obj As GraphicsBlock, ByVal AreaObj As GraphicsBlock) As Boolean
        '-----------------------------------------------------------------------------
        Dim p1, p2 As New PointDouble
        ' Only the object's begin and end points are used; its shape between them is not examined.
        obj.GetBegEndPoint(p1, p2)
        If TypeOf AreaObj Is PolyLineBlock Then
            For i As Integer = 0 To CType(AreaObj, PolyLineBlock).ps.Length - 2
                ' Both ends must lie on the same edge, so a segment whose ends sit on two
                ' different edges, such as one cutting across a corner, gives False.
                If IsOnSect(p1, CType(AreaObj, PolyLineBlock).ps(i), CType(AreaObj, PolyLineBlock).ps(i + 1)) Then
                    If IsOnSect(p2, CType(AreaObj, PolyLineBlock).ps(i), CType(AreaObj, PolyLineBlock).ps(i + 1)) Then
                        Return True
                    End If
                End If
            Next
        ElseIf TypeOf AreaObj Is UnionBlock Then
            Dim unObj1 As GraphicsBlock = Nothing
            For i As Integer = 1 To CType(AreaObj, UnionBlock).data.Count
                unObj1 = CType(AreaObj, UnionBlock).data.Item(i)
                If TypeOf unObj1 Is PolyLineBlock Then
                    ' As in the point overload, only each polyline member's first segment counts.
                    If IsOnSect(p1, CType(unObj1, PolyLineBlock).ps(0), CType(unObj1, PolyLineBlock).ps(1)) Then
                        If IsOnSect(p2, CType(unObj1, PolyLineBlock).ps(0), CType(unObj1, PolyLineBlock).ps(1)) Then
                            Return True
                        End If
                    End If
                End If
            Next
        End If
        Return False
    End Function


    '-----------------------------------------------------------------------------
    Public Shared Sub LinePolyArea1(ByVal lineObj As GraphicsBlock, ByVal AreaObj As GraphicsBlock, ByRef retPT As Collection)
        '-----------------------------------------------------------------------------
        If TypeOf lineObj Is PolyLineBlock Then
            ' Appends PointDouble hits to retPT and creates it only when a hit exists, so callers
            ' can test it for Nothing. It never clears retPT, so repeated calls accumulate.
            If TypeOf AreaObj Is PolyLineBlock Then
                Dim retPT1 As Collection = Nothing
                ' LinePolyArea returns flat X, Y values, which are regrouped here into PointDouble
                ' pairs: values 1 and 2 become the first point, 3 and 4 the second.
                If LinePolyArea(CType(lineObj, PolyLineBlock), CType(AreaObj, PolyLineBlock), retPT1) > 0 Then
                    If retPT Is Nothing Then retPT = New Collection
                    For i As Integer = 1 To retPT1.Count Step 2
                        retPT.Add(New PointDouble(CDbl(retPT1.Item(i)), CDbl(retPT1.Item(i + 1))))
                    Next
                End If
            Else
                ' Any non-polyline area is cast to ArcBlock, so it must be an arc. The polyline is
                ' reduced to the straight segment between its begin and end points.
                Dim p1, p2 As PointDouble
                lineObj.GetBegEndPoint(p1, p2)
                Dim cenPt = GetOriginPtByMbr(AreaObj.DblMbr)
                Dim rad As Double = GetRadiusByMbr(AreaObj.DblMbr)
                Dim endr As Double = 360 - CType(AreaObj, ArcBlock).EndAng
                Dim str As Double = 360 - CType(AreaObj, ArcBlock).StartAng
                Dim pts() As PointDouble = Nothing
                ' The candidates come from the mirrored span (360 - EndAng to 360 - StartAng).
                ' IsArcLineBreak then keeps only those that satisfy both that span and the
                ' segment.
                GetArcLineIntersectPt(p1, p2, cenPt, rad, endr, str, pts)
                If pts Is Nothing Then Exit Sub
                For i As Integer = 0 To pts.Length - 1
                    If IsArcLineBreak(cenPt, rad, endr, str, p1, p2, pts(i)) Then
                        If retPT Is Nothing Then retPT = New Collection
                        retPT.Add(pts(i))
                    End If
                Next
            End If
        ElseIf TypeOf AreaObj Is PolyLineBlock Then
            ' For an arc line against a polyline area, the area's begin and end points form the
            ' single segment tested, so its other vertices play no part.
            Dim p1, p2 As PointDouble
            AreaObj.GetBegEndPoint(p1, p2)
            Dim cenPt = GetOriginPtByMbr(lineObj.DblMbr)
            Dim rad As Double = GetRadiusByMbr(lineObj.DblMbr)
            Dim endr As Double = 360 - CType(lineObj, ArcBlock).EndAng
            Dim str As Double = 360 - CType(lineObj, ArcBlock).StartAng
            Dim pts() As PointDouble = Nothing
            GetArcLineIntersectPt(p1, p2, cenPt, rad, endr, str, pts)
            If pts Is Nothing Then Exit Sub
            For i As Integer = 0 To pts.Length - 1
                If IsArcLineBreak(cenPt, rad, endr, str, p1, p2, pts(i)) Then
                    If retPT Is Nothing Then retPT = New Collection
                    retPT.Add(pts(i))
                End If
            Next
        Else
            ' When both objects are arcs, their full circles are intersected first. IsArcArcBreak
            ' then keeps the points lying within both mirrored spans.
            Dim cenpt1 = GetOriginPtByMbr(lineObj.DblMbr)
            Dim rad1 As Double = GetRadiusByMbr(lineObj.DblMbr)
            Dim endr1 As Double = 360 - CType(lineObj, ArcBlock).EndAng
            Dim str1 As Double = 360 - CType(lineObj, ArcBlock).StartAng
            Dim cenpt2 = GetOriginPtByMbr(AreaObj.DblMbr)
            Dim rad2 As Double = GetRadiusByMbr(AreaObj.DblMbr)
            Dim endr2 As Double = 360 - CType(AreaObj, ArcBlock).EndAng
            Dim str2 As Double = 360 - CType(AreaObj, ArcBlock).StartAng
            Dim pts() As PointDouble = Nothing
            GetTowArcIntersectPt(cenpt1, rad1, cenpt2, rad2, pts)
            If pts Is Nothing Then Exit Sub
            For i As Integer = 0 To pts.Length - 1
                If IsArcArcBreak(cenpt1, rad1, endr1, str1, cenpt2, rad2, endr2, str2, pts(i)) Then
                    If retPT Is Nothing Then retPT = New Collection
                    retPT.Add(pts(i))
                End If
            Next
        End If
    End Sub

End Class
