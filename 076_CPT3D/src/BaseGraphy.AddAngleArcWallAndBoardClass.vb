' Turns plan-view arcs, polylines and union outlines into 3D building elements. The output is
' either key=value descriptor strings sent to Cad3D.AddBuildingElement or arc solids. The angle
' helpers convert stored arc angles to 360 minus the angle, wrap them by one turn and clip one
' arc's span to another. AddAngleArcWall uses them to cut an opening out of a curved wall, moving
' its ByRef start angle past the opening so that repeated calls build the wall piece by piece.
' GetunionData chains a union's segments end to end into PTS and ARC entries, which both board
' classes pass to a flat plate or a sloped-board call. BoardClass reads its own record, while
' BoardWDClass first finds the overlapping object on the board layer and takes ply and heights
' from that record.
Imports CadLib
Imports Cad3DLib
Imports Func
Imports SqlDB
Partial Public Class BaseGraphy

    ''' <summary>
    ''' Clips the second arc (startAng2..endAng2, both ByRef) to the span of the first, using
    ''' counterclockwise sweeps from GetArcAngle; an end lies inside an arc when its sweep from that
    ''' arc's start is below the arc's sweep. Example: arc1 0..90 and arc2 60..180 have sweeps 90
    ''' and 120, so the else branch runs; 90 is 30 past 60, inside arc2, so endAng2 becomes 90,
    ''' while 0 is 300 past 60, so startAng2 stays 60, giving 60..90.
    ''' </summary>
    Private Sub getCrossAngle(ByVal startAng1 As Double, ByVal endAng1 As Double, ByRef startAng2 As Double, ByRef endAng2 As Double)
        Dim ang1 As Double = GetArcAngle(startAng1, endAng1)
        Dim ang2 As Double = GetArcAngle(startAng2, endAng2)
        ' When the first arc is the longer one, each end of the second that falls outside it is
        ' pulled back to the matching end of the first.
        If ang1 > ang2 Then
            If ang1 > GetArcAngle(startAng1, startAng2) Then
            Else
                startAng2 = startAng1
            End If
            If ang1 > GetArcAngle(startAng1, endAng2) Then
            Else
                endAng2 = endAng1
            End If
        Else
            If ang2 > GetArcAngle(startAng2, endAng1) Then
                endAng2 = endAng1
            End If
            If ang2 > GetArcAngle(startAng2, startAng1) Then
                startAng2 = startAng1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Counterclockwise sweep in degrees with a single ±360 shift, so inputs are expected within
    ''' 0..360. Equal angles give 0, not a full turn; 350 to 10 gives -340 + 360 = 20.
    ''' </summary>
    Public Function GetArcAngle(ByVal StarAngle As Double, ByVal EndAngle As Double) As Double
        Dim ang As Double
        ang = EndAngle - StarAngle
        If ang < 0 Then
            GetArcAngle = ang + 360
        ElseIf ang > 360 Then
            GetArcAngle = ang - 360
        Else
            GetArcAngle = ang
        End If
    End Function
    ''' <summary>
    ''' Sorts arc ids in place by the converted start angle 360 - EndAng, wrapped by Getang,
    ''' smallest first. fids is ByVal, but arrays are reference types, so the swaps change the
    ''' caller's array. Polyline entries are skipped on both loops and are never moved. ang0 is
    ''' reset after each swap so it holds the key of the element now at position i.
    ''' </summary>
    Private Sub OrderWallLine(ByVal dfno As Integer, ByVal fids() As Integer, ByVal starang As Double, ByVal endang As Double)
        If (fids Is Nothing) Then Exit Sub
        If (fids.Length = 0) Then Exit Sub
        Dim ang0, ang1 As Double
        Dim arc0, arc1 As ArcBlock
        Dim tmp As Integer
        For i As Integer = 0 To (fids.Length - 2)
            If (TypeOf (PubModule.CadObj.GetObjValue(dfno, fids(i))) Is PolyLineBlock) Then Continue For
            arc0 = PubModule.CadObj.GetObjValue(dfno, fids(i))
            ang0 = 360 - arc0.EndAng
            Getang(ang0)
            For j As Integer = i + 1 To (fids.Length - 1)
                If (TypeOf (PubModule.CadObj.GetObjValue(dfno, fids(j))) Is PolyLineBlock) Then Continue For
                arc1 = PubModule.CadObj.GetObjValue(dfno, fids(j))
                ang1 = 360 - arc1.EndAng
                Getang(ang1)
                If (ang0 > ang1) Then
                    tmp = fids(i)
                    fids(i) = fids(j)
                    fids(j) = tmp
                    ang0 = ang1
                End If
            Next
        Next
    End Sub
   
    ''' <summary>
    ''' Writes one IfcWallRelation descriptor for an arc door in wall wfid: ids and pen, related
    ''' wall, arc centre, radius and converted angles, height H, top offsets CZ1/CZ2, base Z and
    ''' thickness Th, each length divided by div.
    ''' </summary>
    Protected Sub AddAngleArcDoor(ByVal fno As Integer, ByVal fid As Integer, ByVal wfno As Integer, ByVal wfid As Integer, ByVal ps1 As PointDouble, ByVal uHeight1 As Double, ByVal ps2 As PointDouble, ByVal uheight2 As Double, ByVal dheight As Double, ByVal wply As Integer, ByVal movewidth As Integer)
        Dim arc0 As ArcBlock = PubModule.CadObj.GetObjValue(fno, fid)
        Dim arc As ArcBlock = arc0

        Dim pt As PointDouble = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
        Dim radius As Double = ComponentMath.GetRadiusByMbr(arc.DblMbr)
        Dim cptstr, sectionstr1, sectionstr2, sectionstr3, sectionstr4, sectionstr5, sectionstr6 As String
        Dim tempheight As Integer

        ' With equal top heights, H is measured from the sill and both CZ offsets are 0. For
        ' example, tops of 2400 and 2400 with dheight 900 give H=1.5, CZ1=0, CZ2=0. With unequal
        ' tops, H is the higher top less dheight and CZ holds each top less dheight. For example,
        ' 2400 and 2700 give H=1.8, CZ1=1.5, CZ2=1.8.
        tempheight = CInt(Math.Max(uHeight1, uheight2) - dheight)
        If uHeight1 = uheight2 Then
            uHeight1 = 0
            uheight2 = 0
        Else
            uHeight1 = uHeight1 - dheight
            uheight2 = uheight2 - dheight
        End If
        cptstr = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & arc0.PenCode & ";"

        sectionstr3 = "H=" & (tempheight / div) & ";"
        sectionstr2 = "CZ1=" & (uHeight1 / div) & ";CZ2=" & (uheight2 / div) & ";"
        ' Z places the element's base dheight above the floor level.
        sectionstr5 = "Z=" & ((floorHeight + dheight) / div) & ";"
        sectionstr4 = "Th=" & (wply / div) & ";"
        sectionstr6 = "RelationWall=" & wfid & ";"
        ' Writing 360 - angle reverses the direction of the stored angles, so the stored end
        ' becomes the start and the stored start the end.
        sectionstr1 = "ARC=" & (pt.X / div) & "," & (pt.Y / div) & "," & (radius / div) & "," & (360 - arc.EndAng) & "," & (360 - arc.StartAng) & ";"


        PubModule.Cad3D.AddBuildingElement(cptstr & "T=IfcWallRelation;" & sectionstr6 & sectionstr1 & sectionstr3 & sectionstr2 & sectionstr5 & sectionstr4)


    End Sub
    ''' <summary>
    ''' Builds a curved wall (originpt, radius, startang..endang) up to and around one opening
    ''' object dfno/dfid. Nothing is drawn unless the opening's arc lies on the wall arc and shares
    ''' its centre with radii within 0.5. The wall from startang to the opening is extruded first,
    ''' then solids below and above the opening follow its type. startang moves to the opening's end
    ''' so the next call continues there; types 24, 26, 27 and 29 leave it at the opening start
    ''' instead.
    ''' </summary>
    Private Sub AddAngleArcWall(ByVal originpt As PointDouble, ByVal radius As Double, ByRef startang As Double, ByRef endang As Double, ByVal dfno As Integer, ByVal dfid As Integer, ByVal ps1 As PointDouble, ByVal uHeight1 As Double, ByVal ps2 As PointDouble, ByVal uheight2 As Double, ByVal dheight As Double, ByVal wply As Integer, ByVal movewidth As Integer)
        Dim ang0, ang1 As Double

        Dim rec As New GraphyRec
        Dim arc As ArcBlock
        arc = PubModule.CadObj.GetObjValue(dfno, dfid)
        Dim pt As PointDouble = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
        Dim r As Double = ComponentMath.GetRadiusByMbr(arc.DblMbr)
        Dim tmpheight As Double
        If ComponentMath.IsArcAtArc(originpt, radius, startang, endang, pt, r, 360 - arc.EndAng, 360 - arc.StartAng) = False Then Exit Sub
        If ComponentMath.IsSamePoint(originpt, pt) = True And Math.Abs(radius - r) < 0.5 Then

        Else
            Exit Sub
        End If
        ang0 = 360 - arc.EndAng
        Getang(ang0)
        ang1 = 360 - arc.StartAng
        Getang(ang1)
        getCrossAngle(startang, endang, ang0, ang1)
        ' Unwrapping keeps startang <= ang0 <= ang1 numerically, so the spans passed on run
        ' forward even across 0 degrees; startang 350 with an opening at 10..40 gives 370..400.
        If ang0 < startang Then ang0 = ang0 + 360
        If ang1 < ang0 Then ang1 = ang1 + 360

        PubModule.CadObj.GetRecByfid(dfno, dfid, rec)
        Dim graphytype As Integer = MemoryProperDataClass.GetGraphyType(rec.type)
        If graphytype = 64 Or graphytype = 65 Or graphytype = 66 Or graphytype = 67 Then Exit Sub
        Dim x1, y1 As Double
        Dim tmp5 As PointDouble
        ' tmpheight from GetWallInfo is the level the type cases below build from; arr receives
        ' the list GetMapInfoSize gives for the record's public id, read at fixed indexes per
        ' type.
        GetWallInfo(dfno, dfid, floorNum, y1, x1, tmpheight, tmp5, tmp5)
        Dim arr() As Integer = Nothing
        MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId(rec.type), arr)
        Dim dy, tmpht As Double
        ' The wall piece before the opening is drawn only when there is an angular gap between the
        ' current start and the opening.
        If startang <> ang0 Then
            Call WallAngleArc(originpt, radius, startang, ang0, ps1, floorHeight + uHeight1, ps2, floorHeight + uheight2, dheight, wply, arc)
        End If
        Dim tmp1, tmp2 As PointDouble
        arc.GetBegEndPoint(tmp1, tmp2)
        Dim h, h1 As Double
        Dim tmptop As Double
        ' h and h1 come from GetPsBgByarc for the opening arc's begin and end points; tmptop keeps
        ' the smaller, and the cases below stop building upward at dheight + tmptop.
        GetPsBgByarc(tmp1, originpt, ps1, CInt(uHeight1), ps2, CInt(uheight2), h)
        GetPsBgByarc(tmp2, originpt, ps1, CInt(uHeight1), ps2, CInt(uheight2), h1)
        If (h < h1) Then
            tmptop = h
        Else
            tmptop = h1
        End If
        Select Case graphytype
            ' For these types a solid tmpheight - dheight high is added from the sill level,
            ' skipped when not positive. The wall is rebuilt from tmpheight + dy upward when that
            ' level does not exceed dheight + tmptop. dy and the amount added to tmpheight come
            ' from arr per type; type 60, for example, reads arr(5) and arr(9).
            Case 23, 25, 28, 46, 47, 58, 59, 60, 61, 62, 63, 64, 65, 66, 67
                '23，25，28（墙孔），46，47（墙外窗），58，59（墙下水孔），60（墙外窗（带圈）），61（墙《-1），62（墙《+1），63（墙外窗（带圈）），64（墙上台阶窗），65（墙上台阶窗（带圈）），66（墙下台阶窗），67（墙下台阶窗（带圈））
                Select Case graphytype
                    Case 23, 25, 28
                        dy = arr(1)
                    Case 46, 47, 58, 59, 61, 62
                        dy = arr(6)
                        tmpheight = tmpheight + arr(10)
                    Case 60
                        dy = arr(5)
                        tmpheight = tmpheight + arr(9)
                    Case 63
                        dy = arr(7)
                        tmpheight = tmpheight + arr(11)
                End Select

                tmpht = tmpheight - dheight
                If tmpht > 0 Then
                    PubModule.Cad3D.AddArcSolidOnY(originpt.X, originpt.Y, radius, wply, tmpht, ang0, ang1, floorHeight + dheight)
                End If

                If tmpheight + dy <= dheight + tmptop Then
                    Call WallAngleArc(originpt, radius, ang0, ang1, ps1, floorHeight + uHeight1, ps2, floorHeight + uheight2, tmpheight + dy, wply, arc)
                End If

            Case 24, 27
                '24 (墙X形交叉斜窗），27（墙一字形斜窗）
                startang = ang0
                Exit Sub
            Case 26, 29
                '26（墙X形对称交叉斜窗），29（墙一字形对称斜窗）
                startang = ang0
                Exit Sub
            ' Three layers: a solid below the opening, a band arr(2) high placed arr(1) above
            ' tmpheight and trimmed to the top, and the wall again from arr(1) + arr(2) + arr(3)
            ' above tmpheight. With dheight 0, tmpheight 900 and arr 100/200/300, tmptop 3000
            ' gives a 200 band at 1000 and a wall from 1500. Tmptop 1100 trims the band to 1100 -
            ' 900 - 100 = 100 and adds no wall.
            Case 84
                tmpht = tmpheight - dheight
                If tmpht > 0 Then
                    PubModule.Cad3D.AddArcSolidOnY(originpt.X, originpt.Y, radius, wply, tmpht, ang0, ang1, floorHeight + dheight)
                End If

                If arr(1) + tmpheight < dheight + tmptop Then

                    If arr(1) + arr(2) + tmpheight < dheight + tmptop Then
                        tmpht = arr(2)
                    Else
                        tmpht = dheight + tmptop - tmpheight - arr(1)
                    End If
                    PubModule.Cad3D.AddArcSolidOnY(originpt.X, originpt.Y, radius, wply, tmpht, ang0, ang1, floorHeight + tmpheight + arr(1))
                End If

                If tmpheight + arr(1) + arr(2) + arr(3) < dheight + tmptop Then
                    Call WallAngleArc(originpt, radius, ang0, ang1, ps1, floorHeight + uHeight1, ps2, floorHeight + uheight2, tmpheight + arr(1) + arr(2) + arr(3), wply, arc)
                End If
        End Select

        ' The caller's start angle advances to the opening's end, so the next opening or the
        ' closing wall piece starts there.
        startang = ang1

    End Sub
    ''' <summary>
    ''' Sorts polyline ids in place by first point using PtOrder; arcs are skipped and never moved.
    ''' When two first points coincide, line0's first point is compared with line1's second point,
    ''' and only a strictly positive result swaps. line0 follows the element now at position i after
    ''' each swap.
    ''' </summary>
    Private Sub OrderLineDoor(ByVal dfno As Integer, ByRef fids() As Integer)
        If (fids Is Nothing) Then Exit Sub
        If (fids.Length = 0) Then Exit Sub
        Dim line0, line1 As PolyLineBlock
        Dim tmp As Integer
        For i As Integer = 0 To (fids.Length - 2)
            If (TypeOf (PubModule.CadObj.GetObjValue(dfno, fids(i))) Is ArcBlock) Then Continue For
            line0 = PubModule.CadObj.GetObjValue(dfno, fids(i))
            For j As Integer = i + 1 To (fids.Length - 1)
                If (TypeOf (PubModule.CadObj.GetObjValue(dfno, fids(j))) Is ArcBlock) Then Continue For
                line1 = PubModule.CadObj.GetObjValue(dfno, fids(j))
                If (PtOrder(line0.ps(0), line1.ps(0)) <> 0) Then
                    If (PtOrder(line0.ps(0), line1.ps(0)) >= 0) Then
                        tmp = fids(i)
                        fids(i) = fids(j)
                        fids(j) = tmp
                        line0 = line1
                    End If
                Else
                    If (PtOrder(line0.ps(0), line1.ps(1)) > 0) Then
                        tmp = fids(i)
                        fids(i) = fids(j)
                        fids(j) = tmp
                        line0 = line1
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Orders two points along one axis: Y when the line between them is within 3 degrees of
    ''' vertical, X otherwise. Returns -1 when pt0 comes first, 1 otherwise, and 0 for the same
    ''' point. pt0 (0,0) and pt1 (1,100) are about 0.6 degrees off vertical, so Y decides and the
    ''' result is -1.
    ''' </summary>
    Private Function PtOrder(ByVal pt0 As PointDouble, ByVal pt1 As PointDouble) As Integer
        If (ComponentMath.IsSamePoint(pt0, pt1)) Then Return 0
        Dim tmpAng As Double = ComponentMath.GetLineAngle(pt1, pt0)
        If (tmpAng < 0) Then tmpAng += 360
        If (Math.Abs(tmpAng - 90) < 3) Or (Math.Abs(tmpAng - 270) < 3) Then
            If (pt0.Y < pt1.Y) Then Return -1 Else Return 1
        Else
            If (pt0.X < pt1.X) Then Return -1 Else Return 1
        End If
    End Function

    ''' <summary>
    ''' Wraps by one 360 step only: 360 stays 360, and values outside -360..720 stay out of range.
    ''' </summary>
    Private Sub Getang(ByRef ang As Double)
        If ang > 360 Then
            ang = ang - 360
        End If
        If ang < 0 Then
            ang = ang + 360
        End If
    End Sub
    ''' <summary>
    ''' True only when the first arc's sweep is strictly longer and both ends of the second arc lie
    ''' strictly inside it, with sweeps from ComponentMath.GetArcAngle measured from startAng.
    ''' </summary>
    Protected Function AngleisOnangle(ByVal startAng As Double, ByVal endAng As Double, ByVal startAng1 As Double, ByVal endAng1 As Double) As Boolean

        Dim ang As Double
        Dim ang1 As Double
        ang = ComponentMath.GetArcAngle(startAng, endAng)
        ang1 = ComponentMath.GetArcAngle(startAng1, endAng1)
        If ang > ang1 Then
            If ang > ComponentMath.GetArcAngle(startAng, startAng1) And ang > ComponentMath.GetArcAngle(startAng, endAng1) Then
                AngleisOnangle = True
            Else
                AngleisOnangle = False
            End If
        Else
            AngleisOnangle = False
        End If


    End Function
    ''' <summary>
    ''' Builds a union's outline string: one PTS entry per polyline and one ARC entry per arc, with
    ''' lengths divided by div and rounded to 5 decimals. Returns Nothing for fewer than two
    ''' segments or for two polylines alone. Segments are walked end to end from a chosen start, so
    ''' each one's direction (lright) is known, and IsInt2 then chooses whether the string is built
    ''' forwards or reversed.
    ''' </summary>
    Protected Function GetunionData(ByVal section As CadLib.UnionBlock) As String
        Dim man As New CloseClass
        Dim result, result1 As String
        Dim tmp1, tmp2 As Double
        Dim lright As Boolean
        Dim coll As Collection
        Dim tmp4 As Integer
        Dim isposi As Boolean
        Dim pt As ArcBlock
        Dim tmptop As CadLib.PointDouble
        Dim tmpr As Double
        result = ""
        ' The walk takes each segment's nearer end as its entry, which chains only when
        ' consecutive items touch, so the order left by SortSegment matters.
        section.SortSegment()
        section.RemoveRepeatPt()
        ' At least two segments are needed, and two close an outline only when one is an arc.
        If section.data.Count < 3 Then
            If section.data.Count = 2 Then
                If TypeOf section.data.Item(1) Is PolyLineBlock And TypeOf section.data.Item(2) Is PolyLineBlock Then
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End If

        ' Segment k of the 1-based Collection keeps its begin and end points at pts(2k-2) and
        ' pts(2k-1).
        Dim pts((section.data.Count * 2 - 1)) As CadLib.PointDouble


        coll = New Collection
        Dim segments(section.data.Count - 1) As Collection
        For tmp4 = 1 To section.data.Count
            section.data.Item(tmp4).GetBegEndPoint(pts((tmp4 * 2 - 2)), pts((tmp4 * 2 - 1)))
        Next

        ' Manhattan distances from each end of the first segment to the nearer end of the second.
        ' The end touching segment 2 must be left last, so the walk starts at the other end. If
        ' pts(0) touches segment 2, tmp1 is 0, the start is pts(1), and the first segment is
        ' walked backwards.
        tmp1 = Math.Min(Math.Abs(pts(0).X - pts(2).X) + Math.Abs(pts(0).Y - pts(2).Y), Math.Abs(pts(0).X - pts(3).X) + Math.Abs(pts(0).Y - pts(3).Y))
        tmp2 = Math.Min(Math.Abs(pts(1).X - pts(2).X) + Math.Abs(pts(1).Y - pts(2).Y), Math.Abs(pts(1).X - pts(3).X) + Math.Abs(pts(1).Y - pts(3).Y))

        If (tmp1 < tmp2) Then
            tmp4 = 1
        Else
            tmp4 = 0
        End If

        Dim tmpStart As Integer = tmp4
        Dim tmpx, tmpy As Single
        tmpx = pts(tmp4).X
        tmpy = pts(tmp4).Y
        Dim i As Integer
        i = 0
        ' The cursor (tmpx, tmpy) is the end reached so far. For each segment, the end nearer to
        ' it is the entry, lright is True when that is the begin point, and the cursor moves to
        ' the other end. AddPs receives the segment with lright.
        For tmp4 = 1 To section.data.Count
            segments(tmp4 - 1) = New Microsoft.VisualBasic.Collection
            If Math.Abs(pts(i).X - tmpx) + Math.Abs(pts(i).Y - tmpy) <= Math.Abs(pts(i + 1).X - tmpx) + Math.Abs(pts(i + 1).Y - tmpy) Then
                lright = True
                tmpx = pts(i + 1).X
                tmpy = pts(i + 1).Y
            Else
                lright = False
                tmpx = pts(i).X
                tmpy = pts(i).Y
            End If
            If TypeOf section.data.Item(tmp4) Is PolyLineBlock Then
                AddPs(segments(tmp4 - 1), CType(section.data.Item(tmp4), PolyLineBlock).ps, lright)
            Else
                AddPs(segments(tmp4 - 1), CType(section.data.Item(tmp4), ArcBlock), lright)
            End If
            i = i + 2
        Next
        ' coll takes each segment's values from item 3 on in x,y pairs, leaving out items 1 and 2;
        ' IsInt2 receives them with the CAD object and the section, and its result sets the output
        ' order.
        For tmp4 = 0 To segments.Length - 1
            For i = 3 To segments(tmp4).Count Step 2
                coll.Add(CDbl(segments(tmp4).Item(i)))
                coll.Add(CDbl(segments(tmp4).Item(i + 1)))
            Next
        Next

        isposi = man.IsInt2(PubModule.CadObj, coll, section)
        ' The second walk repeats the first from the same start to recover each segment's lright,
        ' which was not kept.
        tmpx = pts(tmpStart).X
        tmpy = pts(tmpStart).Y
        i = 0
        For tmp4 = 1 To section.data.Count
            If Math.Abs(pts(i).X - tmpx) + Math.Abs(pts(i).Y - tmpy) <= Math.Abs(pts(i + 1).X - tmpx) + Math.Abs(pts(i + 1).Y - tmpy) Then
                lright = True
                tmpx = pts(i + 1).X
                tmpy = pts(i + 1).Y
            Else
                lright = False
                tmpx = pts(i).X
                tmpy = pts(i).Y
            End If
            If TypeOf section.data.Item(tmp4) Is PolyLineBlock Then
                result1 = Nothing
                ' With isposi, each polyline writes items 3 and 4 before 1 and 2, and each entry
                ' is prepended, so segments appear in reverse walk order; otherwise entries are
                ' appended as walked.
                If isposi = True Then
                    result1 = "PTS=" & Math.Round(segments(tmp4 - 1).Item(3) / div, 5) & "," & Math.Round(segments(tmp4 - 1).Item(4) / div, 5) & "," & Math.Round(segments(tmp4 - 1).Item(1) / div, 5) & "," & Math.Round(segments(tmp4 - 1).Item(2) / div, 5) & ";"

                Else
                    result1 = "PTS=" & Math.Round(segments(tmp4 - 1).Item(1) / div, 5) & "," & Math.Round(segments(tmp4 - 1).Item(2) / div, 5) & "," & Math.Round(segments(tmp4 - 1).Item(3) / div, 5) & "," & Math.Round(segments(tmp4 - 1).Item(4) / div, 5) & ";"

                End If
                If isposi = True Then
                    result = result1 & result
                Else
                    result = result + result1
                End If

            Else
                result1 = Nothing
                pt = CType(section.data.Item(tmp4), ArcBlock)
                tmptop = ComponentMath.GetOriginPtByMbr(pt.DblMbr)
                tmpr = ComponentMath.GetRadiusByMbr(pt.DblMbr)

                result1 = result1 & "ARC=" & Math.Round(tmptop.X / div, 5) & "," & Math.Round(tmptop.Y / div, 5) & "," & Math.Round(tmpr / div, 5) & ","

                ' Arc angles use 360 minus the stored value, in walk order: 360 - StartAng first
                ' when the arc was entered at its begin point, 360 - EndAng first otherwise; they
                ' are not rounded.
                If lright Then
                    result1 = result1 & (360 - pt.StartAng).ToString & "," & (360 - pt.EndAng).ToString & ";"
                Else
                    result1 = result1 & (360 - pt.EndAng).ToString & "," & (360 - pt.StartAng).ToString & ";"
                End If
                If isposi = True Then
                    result = result1 & result
                Else
                    result = result + result1
                End If

            End If

            i = i + 2
        Next
        Return result
    End Function


End Class
''' <summary>
''' Builds an object's 3D form from the board it overlaps: ply, sloped-board parameters and heights
''' come from that board's record, and the outline from the object itself.
''' </summary>
Public Class BoardWDClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 403

    ''' <summary>
    ''' Geometry is added only when SetCptColor returns False after the base view call.
    ''' </summary>
    Public Overrides Sub CPTView(ByVal fno As Integer, ByVal fid As Integer)
        MyBase.CPTView(fno, fid)
        If SetCptColor(fno, fid) = False Then
            AddData(fno, fid)
        End If

    End Sub
    ''' <summary>
    ''' Nonzero id3 in the board's cpt item gives a sloped board through ADDXieMian2 with the
    ''' tip-board parameters; otherwise the outline is extruded between the board's heights above
    ''' floorHeight. Objects that are neither UnionBlock nor PolyLineBlock produce nothing.
    ''' </summary>
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)

        Dim graphy As GraphicsBlock
        Dim bgraphy As GraphicsBlock
        Dim rec As New CadLib.GraphyRec
        Dim bfno, bfid As Integer
        Dim uHeight, dheight As Integer

        Dim cptItem As Lay_cpt_item

        Dim ptdefault, ptstart As CadLib.PointDouble
        Dim xianker, wh As Double
        Dim ptbottom As CadLib.PointDouble
        Dim wply As Integer
        Dim rfno, rfid As Integer
        Dim fid0, fno0 As Integer

        graphy = PubModule.CadObj.GetObjValue(fno, fid)
        If GetBoardfid(fno, fid, bfno, bfid) = False Then
            Exit Sub
        End If

       
        bgraphy = PubModule.CadObj.GetObjValue(bfno, bfid, rec)
        If bgraphy Is Nothing Then

            Exit Sub
        End If
        cptItem = MemoryProperDataClass.GetLay_cpt_item(rec.status)

        wply = MemoryProperDataClass.GetBoardPly(rec.type)
        If cptItem.id3 <> 0 Then
            ptdefault = New CadLib.PointDouble
            ptstart = New CadLib.PointDouble
            xianker = 0
            wh = 0
            Call GetLay_cpt_tipboard_param(cptItem.id3, ptdefault, ptstart, xianker, wh)
            If TypeOf (graphy) Is UnionBlock Then
                ' A union is passed as is; a polyline goes through PolyToUnion with bgraphy, and
                ' bgraphy is what ADDXieMian2 and GetunionData receive.
                ADDXieMian2(fno, fid, graphy.PenCode, graphy, GetunionData(graphy), ptdefault, wh, ptstart, xianker, wply, floorHeight)
            ElseIf TypeOf (graphy) Is PolyLineBlock Then
                PolyToUnion(graphy, bgraphy)
                ADDXieMian2(fno, fid, graphy.PenCode, bgraphy, GetunionData(bgraphy), ptdefault, wh, ptstart, xianker, wply, floorHeight)

            End If

        Else
            ' Heights are read for the board record bfno/bfid, while the extruded outline is the
            ' object's own.
            Call MemoryProperDataClass.GetBoardUDheight(PubModule.CadObj, bfno, bfid, curfloorHeight, dheight, uHeight)
            If TypeOf (graphy) Is UnionBlock Then
                If CType(graphy, UnionBlock).data.Count = 0 Then Exit Sub
                AddCustomOnY(graphy, floorHeight + dheight, floorHeight + uHeight)


            ElseIf TypeOf (graphy) Is PolyLineBlock Then
                AddPolyLine3D(graphy, floorHeight + dheight, floorHeight + uHeight)
            End If

        End If


    End Sub
    ''' <summary>
    ''' Returns the first id from GetLayerObj's hits in the object's bounding rectangle that
    ''' IsOverGraphy reports as overlapping. bfid is set only on success; bfno is set whenever the
    ''' object exists. A missing object returns the default False through Exit Function.
    ''' </summary>
    Private Function GetBoardfid(ByVal fno As Integer, ByVal fid As Integer, ByRef bfno As Integer, ByRef bfid As Integer) As Boolean
        Dim fids() As Integer

        Dim mbr As New MBRVar
        Dim objs() As GraphicsBlock
        Dim graphy As GraphicsBlock
        Dim graphy1 As GraphicsBlock
        Dim tmpfno As Integer
        Dim tmpfid As Integer
        graphy = PubModule.CadObj.GetObjValue(fno, fid)
        If graphy Is Nothing Then Exit Function

        Call Func.LayerObjectClass.GetMbrValue(graphy, mbr)

        bfno = Func.LayerObjectClass.Swalefno(fno, BoardClass.MFno)
        fids = Nothing
        PubModule.CadObj.GetLayerObj(bfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)

        If fids Is Nothing Then Exit Function
        If fids.Length = 0 Then Exit Function
        For Each tmpfid In fids
            graphy1 = PubModule.CadObj.GetObjValue(bfno, tmpfid)
            If graphy1 Is Nothing Then Continue For
            If Func.OverlayClass.IsOverGraphy(graphy1, graphy) Then
                bfid = tmpfid
                Return True
            End If
        Next

        Return False
    End Function


End Class
Public Class BoardClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 401

    Public Overrides Sub CPTView(ByVal fno As Integer, ByVal fid As Integer)
        MyBase.CPTView(fno, fid)
        If SetCptColor(fno, fid) = False Then
            AddData(fno, fid)
        End If
    End Sub
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)

        Dim graphy As GraphicsBlock
        Dim rec As New CadLib.GraphyRec
        Dim dheight As Integer
        Dim uHeight As Integer
        Dim cptItem As Lay_cpt_item

        Dim ptdefault, ptstart As CadLib.PointDouble
        Dim xianker, wh As Double
        Dim wply As Integer
        Dim segmentstr As String
        Dim cptstr, hstr, zstr As String

        graphy = PubModule.CadObj.GetObjValue(fno, fid, rec)

        If graphy Is Nothing Then
            Exit Sub
        End If


        wply = MemoryProperDataClass.GetBoardPly(rec.type)

        ' The record must be a UnionBlock; this implicit conversion throws InvalidCastException
        ' otherwise, and an empty union yields nothing.
        Dim un As UnionBlock = graphy
        If un.data.Count = 0 Then Exit Sub
        segmentstr = GetunionData(un)

        cptItem = MemoryProperDataClass.GetLay_cpt_item(rec.status)
        ' Nonzero id3 gives a sloped board through ADDXieMian2. Otherwise a flat IfcPlate is
        ' written with thickness H from the ply and Z at floorHeight + uHeight, followed by the
        ' PTS/ARC outline.
        If cptItem.id3 <> 0 Then
            ptdefault = New CadLib.PointDouble
            ptstart = New CadLib.PointDouble
            xianker = 0
            wh = 0
            Call GetLay_cpt_tipboard_param(cptItem.id3, ptdefault, ptstart, xianker, wh)

            ADDXieMian2(fno, fid, graphy.PenCode, un, segmentstr, ptdefault, wh, ptstart, xianker, wply, floorHeight)
        Else
            dheight = 0
            uHeight = 0
            Call MemoryProperDataClass.GetBoardUDheight(PubModule.CadObj, fno, fid, curfloorHeight, dheight, uHeight)
            cptstr = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & graphy.PenCode & ";"
            hstr = "H=" & (wply / div) & ";"
            zstr = "Z=" & ((floorHeight + uHeight) / div) & ";"
            PubModule.Cad3D.AddBuildingElement(cptstr & "T=IfcPlate;" & hstr & zstr & segmentstr)
        End If


    End Sub

End Class
