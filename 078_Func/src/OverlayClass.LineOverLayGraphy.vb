' Splits a polyline at the points where it crosses an area object and keeps only the pieces that
' fall inside that area. LineOverLayGraphy handles polyline, union and ellipse areas; arc areas
' return nothing. Each input segment is broken at its crossings, and each sub-piece is judged by
' its midpoint. A midpoint lying on the area's own outline is kept only when IsLineOver is True;
' any other midpoint is kept only if the supplied GraphicsPath contains it. Kept pieces are stored
' as start/end pairs, and UnionLine joins pieces that touch before they become two-point polylines
' in LineObjs.
Partial Public Class OverlayClass

    '************************************************
    'Abstract：紋理交集分析(線與面）
    'Input：mbr1...視窗,mbrcol1...視窗的分割,AreaObj...面物件(POLYLINE,UNION,ELLIPSE,ARC),mbr2...面物件的MBR,
    '       mbrcol2...面物件的分割,IsLineOver...排除或納入紋理
    'Output：LineObjs...交集後的線物件陣列
    Public Shared Sub LineOverLayGraphy(ByVal LineObj As CadLib.PolyLineBlock, ByVal Mbr1 As CadLib.MBRDoubleVar, _
                                  ByVal mbrcol1 As Collection, ByVal AreaObj As CadLib.GraphicsBlock, _
                                  ByVal mbr2 As CadLib.MBRDoubleVar, ByVal Mbrcol2 As Collection, _
                                  ByVal Path As System.Drawing.Drawing2D.GraphicsPath, _
                                  ByVal IsLineOver As Boolean, ByRef LineObjs() As CadLib.PolyLineBlock, _
                                  ByRef ArcObjs() As CadLib.ArcBlock)
        Dim Lns1() As CadLib.PointDouble, Ln1() As CadLib.PointDouble, i As Integer, j As Integer
        Dim GPtOnLn As System.Drawing.PointF, ClipLn() As CadLib.PointDouble, InterSecPt As CadLib.PointDouble
        Dim k As Integer, CliLns() As CadLib.PointDouble
        Dim Lns() As CadLib.PointDouble, Ln() As CadLib.PointDouble
        Dim Area As CadLib.GraphicsBlock

        ' Both outputs are cleared first, so every early exit leaves them as Nothing. ArcObjs is
        ' never filled in this routine.
        LineObjs = Nothing
        ArcObjs = Nothing
        If AreaObj Is Nothing Then Exit Sub
        ' Cheap rejection: if the two bounding rectangles do not overlap, no segment can cross the
        ' area.
        If IsMbrOver(Mbr1, mbr2) = False Then Exit Sub
        Lns1 = LineObj.ps
        If Lns1 Is Nothing Then Exit Sub
        ' Polyline area: every edge Lns(j)-Lns(j+1) is tested against every segment of the input
        ' line.
        If TypeOf AreaObj Is CadLib.PolyLineBlock Then
            Lns = CType(AreaObj, CadLib.PolyLineBlock).ps
            If Lns Is Nothing Then Exit Sub
            For i = 0 To Lns1.Length - 2
                ReDim Ln1(1)
                Ln1(0) = Lns1(i) : Ln1(1) = Lns1(i + 1)
                ' Ln1 starts as the segment's two endpoints, and crossing points are appended
                ' after them.
                If IsLineOverMbr(Lns1(i), Lns1(i + 1), mbr2) = False Then Continue For

                For j = 0 To Lns.Length - 2
                    ' Mbrcol2 is a 1-based Collection holding one rectangle per area edge, so edge
                    ' j uses item j + 1.
                    If IsLineOverMbr(Lns1(i), Lns1(i + 1), Mbrcol2(j + 1)) = False Then Continue For
                    InterSecPt = ComponentMath.GetTowLineIntersecPt(Lns1(i), Lns1(i + 1), Lns(j), Lns(j + 1))
                    If ComponentMath.IsPtDblNothing(InterSecPt) = True Then Continue For
                    ' A crossing at a segment endpoint is dropped, so the split never produces a
                    ' zero-length piece.
                    If ComponentMath.IsSamePoint(InterSecPt, Ln1(0)) Or ComponentMath.IsSamePoint(InterSecPt, Ln1(1)) Then Continue For
                    If ComponentMath.IsLineLineBreak(Lns1(i), Lns1(i + 1), Lns(j), Lns(j + 1), InterSecPt) = False Then Continue For
                    ' Grows the array by one slot, because Length is one past the last index.
                    ReDim Preserve Ln1(Ln1.Length)
                    Ln1(Ln1.Length - 1) = InterSecPt
                Next j

                ' OrderLine arranges the points between the segment's endpoints. The Nothing check
                ' after it allows for the array coming back empty.
                OrderLine(Ln1, Lns1(i), Lns1(i + 1))
                If Ln1 Is Nothing Then Continue For
                GPtOnLn = New System.Drawing.PointF
                ClipLn = Nothing
                For k = 0 To Ln1.Length - 2
                    ' Midpoint of the sub-piece. For example, pieces (0,0)-(4,0) and (4,0)-(10,0)
                    ' are tested at (2,0) and (7,0).
                    GPtOnLn.X = (Ln1(k).X + Ln1(k + 1).X) / 2 : GPtOnLn.Y = (Ln1(k).Y + Ln1(k + 1).Y) / 2
                    ' A midpoint on the outline means the piece runs along the area's border.
                    ' Whether it is kept then depends only on IsLineOver; otherwise the fill path
                    ' decides.
                    If IsOnObjPath(AreaObj, New CadLib.PointDouble(GPtOnLn.X, GPtOnLn.Y)) = False Then
                        If Path.IsVisible(GPtOnLn) = False Then Continue For
                    Else
                        If IsLineOver = False Then Continue For
                    End If
                    ' ClipLn grows two slots at a time, so its entries are always start/end pairs
                    ' in the order the pieces were found.
                    If ClipLn Is Nothing Then
                        ReDim ClipLn(1)
                    Else
                        ReDim Preserve ClipLn(ClipLn.Length + 1)
                    End If
                    ClipLn(ClipLn.Length - 2) = Ln1(k)
                    ClipLn(ClipLn.Length - 1) = Ln1(k + 1)
                Next k
                If ClipLn Is Nothing Then Continue For
                CliLns = Nothing
                ' CliLns comes back as pairs of points, hence the Step 2 loop below and one output
                ' polyline per pair.
                UnionLine(ClipLn, CliLns)
                For k = 0 To CliLns.Length - 1 Step 2
                    If LineObjs Is Nothing Then
                        ReDim LineObjs(0)
                    Else
                        ReDim Preserve LineObjs(LineObjs.Length)
                    End If
                    LineObjs(LineObjs.Length - 1) = LayerObjectClass.ConstructGraphy(CliLns(k), CliLns(k + 1))
                Next k
            Next i

        ElseIf TypeOf AreaObj Is CadLib.UnionBlock Then
            For i = 0 To Lns1.Length - 2
                ReDim Ln(1)
                Ln(0) = Lns1(i) : Ln(1) = Lns1(i + 1)
                Area = Nothing
                If IsLineOverMbr(Lns1(i), Lns1(i + 1), mbr2) = False Then Continue For

                ' Union area: data and Mbrcol2 are both walked from index 1, so member j is
                ' pre-filtered by rectangle j.
                For j = 1 To CType(AreaObj, CadLib.UnionBlock).data.Count
                    Area = CType(AreaObj, CadLib.UnionBlock).data(j)
                    If IsLineOverMbr(Lns1(i), Lns1(i + 1), Mbrcol2(j)) = False Then Continue For
                    If TypeOf Area Is CadLib.PolyLineBlock Then
                        ' Only the first two points, ps(0) and ps(1), of a polyline member are
                        ' used as its edge.
                        InterSecPt = ComponentMath.GetTowLineIntersecPt(Lns1(i), Lns1(i + 1), CType(Area, CadLib.PolyLineBlock).ps(0), CType(Area, CadLib.PolyLineBlock).ps(1))
                        If ComponentMath.IsPtDblNothing(InterSecPt) = True Then Continue For
                        If ComponentMath.IsSamePoint(InterSecPt, Ln(0)) Or ComponentMath.IsSamePoint(InterSecPt, Ln(1)) Then Continue For
                        If ComponentMath.IsLineLineBreak(Lns1(i), Lns1(i + 1), CType(Area, CadLib.PolyLineBlock).ps(0), CType(Area, CadLib.PolyLineBlock).ps(1), InterSecPt) = False Then Continue For
                        ReDim Preserve Ln(Ln.Length)
                        Ln(Ln.Length - 1) = InterSecPt
                    Else
                        ' Arc member: the centre and radius are both derived from the member's
                        ' bounding rectangle.
                        Dim P As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(Area.DblMbr)
                        Dim r As Double = ComponentMath.GetRadiusByMbr(Area.DblMbr)
                        ' The angles are reflected (360 minus the value), and the end angle is
                        ' passed where the start normally goes. This reverses the direction of the
                        ' sweep.
                        Dim Eng As Double = 360 - CType(Area, CadLib.ArcBlock).EndAng
                        Dim Sng As Double = 360 - CType(Area, CadLib.ArcBlock).StartAng
                        Dim IntscPts() As CadLib.PointDouble = Nothing
                        ComponentMath.GetArcLineIntersectPt(Lns1(i), Lns1(i + 1), P, r, Eng, Sng, IntscPts)
                        If IntscPts Is Nothing Then Continue For
                        ' Only results with two or more points are used. Each point must then lie
                        ' on both the arc and the segment, and must not be a segment endpoint.
                        If IntscPts.Length < 2 Then Continue For
                        For k = 0 To IntscPts.Length - 1
                            If ComponentMath.IsBreakArc(P, r, Eng, Sng, IntscPts(k)) = False Then Continue For
                            If ComponentMath.IsBreakLine(Lns1(i), Lns1(i + 1), IntscPts(k)) = False Then Continue For
                            If ComponentMath.IsSamePoint(IntscPts(k), Ln(0)) Or ComponentMath.IsSamePoint(IntscPts(k), Ln(1)) Then
                                Continue For
                            End If
                            ReDim Preserve Ln(Ln.Length)
                            Ln(Ln.Length - 1) = IntscPts(k)
                        Next k
                    End If
                Next j

                OrderLine(Ln, Lns1(i), Lns1(i + 1))
                If Ln Is Nothing Then Continue For
                GPtOnLn = New System.Drawing.PointF
                ClipLn = Nothing
                For k = 0 To Ln.Length - 2
                    GPtOnLn.X = (Ln(k).X + Ln(k + 1).X) / 2 : GPtOnLn.Y = (Ln(k).Y + Ln(k + 1).Y) / 2
                    If IsOnObjPath(AreaObj, New CadLib.PointDouble(GPtOnLn.X, GPtOnLn.Y)) = False Then
                        If Path.IsVisible(GPtOnLn) = False Then Continue For
                    Else
                        If IsLineOver = False Then Continue For
                    End If
                    If ClipLn Is Nothing Then
                        ReDim ClipLn(1)
                    Else
                        ReDim Preserve ClipLn(ClipLn.Length + 1)
                    End If
                    ClipLn(ClipLn.Length - 2) = Ln(k)
                    ClipLn(ClipLn.Length - 1) = Ln(k + 1)
                Next k
                If ClipLn Is Nothing Then Continue For
                CliLns = Nothing
                UnionLine(ClipLn, CliLns)
                For k = 0 To CliLns.Length - 1 Step 2
                    If LineObjs Is Nothing Then
                        ReDim LineObjs(0)
                    Else
                        ReDim Preserve LineObjs(LineObjs.Length)
                    End If
                    LineObjs(LineObjs.Length - 1) = LayerObjectClass.ConstructGraphy(CliLns(k), CliLns(k + 1))
                Next k
            Next i

        ElseIf TypeOf AreaObj Is CadLib.EllipseBlock Then
            ' Ellipse area: it is treated as a full circle (0 to 360) whose centre and radius come
            ' from its rectangle. The same per-segment split-and-test as above follows.
            Dim P As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(AreaObj.DblMbr)
            Dim r As Double = ComponentMath.GetRadiusByMbr(AreaObj.DblMbr)
            For i = 0 To Lns1.Length - 2
                ReDim Ln(1)
                Ln(0) = Lns1(i) : Ln(1) = Lns1(i + 1)
                If IsLineOverMbr(Lns1(i), Lns1(i + 1), mbr2) = False Then Continue For
                Dim IntscPts() As CadLib.PointDouble = Nothing
                ComponentMath.GetArcLineIntersectPt(Lns1(i), Lns1(i + 1), P, r, 0, 360, IntscPts)
                If IntscPts Is Nothing Then Continue For
                If IntscPts.Length < 2 Then Continue For
                For j = 0 To IntscPts.Length - 1
                    If ComponentMath.IsBreakArc(P, r, 0, 360, IntscPts(j)) = False Then Continue For
                    If ComponentMath.IsBreakLine(Lns1(i), Lns1(i + 1), IntscPts(j)) = False Then Continue For
                    If ComponentMath.IsSamePoint(IntscPts(j), Ln(0)) Or ComponentMath.IsSamePoint(IntscPts(j), Ln(1)) Then Continue For
                    ReDim Preserve Ln(Ln.Length)
                    Ln(Ln.Length - 1) = IntscPts(j)
                Next j

                OrderLine(Ln, Lns1(i), Lns1(i + 1))
                If Ln Is Nothing Then Continue For
                GPtOnLn = New System.Drawing.PointF
                ClipLn = Nothing
                For k = 0 To Ln.Length - 2
                    GPtOnLn.X = (Ln(k).X + Ln(k + 1).X) / 2 : GPtOnLn.Y = (Ln(k).Y + Ln(k + 1).Y) / 2
                    If IsOnObjPath(AreaObj, New CadLib.PointDouble(GPtOnLn.X, GPtOnLn.Y)) = False Then
                        If Path.IsVisible(GPtOnLn) = False Then Continue For
                    Else
                        If IsLineOver = False Then Continue For
                    End If
                    If ClipLn Is Nothing Then
                        ReDim ClipLn(1)
                    Else
                        ReDim Preserve ClipLn(ClipLn.Length + 1)
                    End If
                    ClipLn(ClipLn.Length - 2) = Ln(k)
                    ClipLn(ClipLn.Length - 1) = Ln(k + 1)
                Next k
                If ClipLn Is Nothing Then Continue For
                CliLns = Nothing
                UnionLine(ClipLn, CliLns)
                For k = 0 To CliLns.Length - 1 Step 2
                    If LineObjs Is Nothing Then
                        ReDim LineObjs(0)
                    Else
                        ReDim Preserve LineObjs(LineObjs.Length)
                    End If
                    LineObjs(LineObjs.Length - 1) = LayerObjectClass.ConstructGraphy(CliLns(k), CliLns(k + 1))
                Next k
            Next i

        ElseIf TypeOf AreaObj Is CadLib.ArcBlock Then
            ' Arc areas enclose nothing to clip against, so the outputs stay Nothing.
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Merges consecutive start/end pairs whose end and next start coincide. For example, A-B, B-C,
    ''' D-E gives A-C, D-E. If ps is Nothing, rePs is left untouched.
    ''' </summary>
    Public Shared Sub UnionLine(ByRef ps() As CadLib.PointDouble, ByRef rePs() As CadLib.PointDouble)
        Dim Lns() As CadLib.PointDouble = Nothing
        Dim i As Integer
        If ps Is Nothing Then Exit Sub
        rePs = Nothing
        ' Zero or one pair cannot be merged, so the input is returned as is.
        If ps.Length <= 2 Then rePs = ps : Exit Sub
        ' i walks the end point of each pair except the last. It is compared with the start point
        ' of the next pair at i + 1.
        For i = 1 To ps.Length - 2 Step 2
            ' Touching pairs extend the running chain Lns. A new chain starts at ps(i - 1); an
            ' existing chain only moves its end to ps(i + 2).
            If ComponentMath.IsSamePoint(ps(i), ps(i + 1)) = True Then
                If Lns Is Nothing Then
                    ReDim Lns(1)
                    Lns(0) = ps(i - 1) : Lns(1) = ps(i + 2)
                Else
                    Lns(1) = ps(i + 2)
                End If
            Else
                ' With no open chain, the pair ending at ps(i) stands alone. Otherwise the open
                ' chain, which already ends at ps(i), is written out and closed.
                If Lns Is Nothing Then
                    If rePs Is Nothing Then
                        ReDim rePs(1)
                    Else
                        ReDim Preserve rePs(rePs.Length + 1)
                    End If
                    rePs(rePs.Length - 2) = ps(i - 1) : rePs(rePs.Length - 1) = ps(i)
                Else
                    If rePs Is Nothing Then
                        ReDim rePs(1)
                    Else
                        ReDim Preserve rePs(rePs.Length + 1)
                    End If
                    rePs(rePs.Length - 2) = Lns(0) : rePs(rePs.Length - 1) = Lns(1)
                    Lns = Nothing
                End If
            End If
        Next i
        ' Writes out a chain that was still open when the loop finished.
        If Lns IsNot Nothing Then
            If rePs Is Nothing Then
                ReDim rePs(1)
            Else
                ReDim Preserve rePs(rePs.Length + 1)
            End If
            rePs(rePs.Length - 2) = Lns(0) : rePs(rePs.Length - 1) = Lns(1)
        End If
        ' The loop never writes the last pair by itself. If the result already ends at ps's last
        ' point, that pair was absorbed into a chain.
        If ComponentMath.IsSamePoint(rePs(rePs.Length - 1), ps(ps.Length - 1)) = True Then
            Exit Sub
        ElseIf ComponentMath.IsSamePoint(rePs(rePs.Length - 1), ps(ps.Length - 2)) = True Then
            ' The result ends where the last pair starts, so that result's end is stretched to the
            ' last point.
            rePs(rePs.Length - 1) = ps(ps.Length - 1)
        Else
            ' Otherwise the last pair is appended separately. In the A-B, B-C, D-E example, this
            ' adds D-E after A-C.
            ReDim Preserve rePs(rePs.Length + 1)
            rePs(rePs.Length - 2) = ps(ps.Length - 2) : rePs(rePs.Length - 1) = ps(ps.Length - 1)
        End If
    End Sub
End Class
