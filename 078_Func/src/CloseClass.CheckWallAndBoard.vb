' Private helpers of CloseClass that work out closing segments between walls and beams, where each
' fid has a base object on layer fno and related outlines on layers fno+1 and fno+2. Check3 and
' Check4 find neighbouring walls through MBR queries and compute the second endpoint of a closing
' segment. They record it as a Data entry in DataPs and as an Angle entry in LinkPsAngle for each
' endpoint, whose slots line up with AllPs indices. CheckBoard1 instead looks for a wall or beam
' crossed by the line from ddpt to otherPt and hands it to UpOldBoardData. The remaining functions
' are geometric helpers built on MBRs, intersections and begin/end points.
Imports CadLib
Imports Func.ComponentMath

Partial Public Class CloseClass

    ''' <summary>
    ''' Returns the point where the line pt1–pt2 meets the arc that lies nearest to ddpt, taking the
    ''' centre and radius from the arc's MBR.
    ''' </summary>
    Private Function GetArcLinePtbyddPt(ByVal ArcObj As ArcBlock, ByVal ddpt As PointDouble, _
                                                ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As PointDouble
        Dim arcCenterPt As PointDouble
        Dim thisRadius As Double
        Dim endRadian As Double
        Dim startRadian As Double
        Dim minvalue As Double
        Dim CrossPts() As PointDouble = Nothing

        arcCenterPt = GetOriginPtByMbr(ArcObj.DblMbr)
        thisRadius = GetRadiusByMbr(ArcObj.DblMbr)
        ' Both angles are mirrored as 360 minus the stored value, and the mirrored end angle is
        ' passed first. For example, StartAng 30 and EndAng 120 give 330 and 240.
        endRadian = 360 - ArcObj.EndAng
        startRadian = 360 - ArcObj.StartAng
        GetArcLineIntersectPt(pt1, pt2, arcCenterPt, thisRadius, endRadian, _
                              startRadian, CrossPts)
        Dim resultPt As New PointDouble
        ' With no intersection array the result is Nothing. An empty array instead falls through
        ' the loop and returns the default-constructed resultPt.
        If CrossPts Is Nothing Then Return Nothing
        minvalue = Double.MaxValue
        ' Uses a strict less-than, so when two crossings are equally far from ddpt the first one
        ' found wins.
        For i As Integer = 0 To CrossPts.Length - 1
            Dim curValue As Double
            curValue = CalcDistance(CrossPts(i), ddpt)
            If curValue < minvalue Then
                minvalue = curValue
                resultPt = CrossPts(i)
            End If
        Next
        Return resultPt
    End Function

    '推出斜线
    Private Function IsIntWall(ByVal cadObj As CadCore, ByVal wfno As Integer, _
                               ByVal fid As Integer, ByVal ddpt As PointDouble) As Boolean
        ' Tests whether ddpt lies inside the outline formed by the three objects that share fid on
        ' layers wfno, wfno+1 and wfno+2. A missing object or an empty endpoint gives False before
        ' any path is built.
        Dim obj0, obj1, obj2 As GraphicsBlock
        Dim pt0, pt1, pt2, pt3, pt4, pt5 As New PointDouble
        obj0 = cadObj.GetObjValue(wfno, fid)
        If obj0 Is Nothing Then Return False
        obj0.GetBegEndPoint(pt0, pt1)
        If IsPtDblNothing(pt0) Or IsPtDblNothing(pt1) Then Return False

        obj1 = cadObj.GetObjValue(wfno + 1, fid)
        If obj1 Is Nothing Then Return False
        obj1.GetBegEndPoint(pt2, pt3)
        If IsPtDblNothing(pt2) Or IsPtDblNothing(pt3) Then Return False

        obj2 = cadObj.GetObjValue(wfno + 2, fid)
        If obj2 Is Nothing Then Return False
        '20140130修改
        obj2.GetBegEndPoint(pt4, pt5)
        If IsPtDblNothing(pt4) Or IsPtDblNothing(pt5) Then Return False
        Dim path As New System.Drawing.Drawing2D.GraphicsPath
        If TypeOf obj1 Is PolyLineBlock Then
            ' For a straight wall the ring runs pt2 to pt3 along the wfno+1 object, then to pt1,
            ' pt5, pt4 and pt0, and repeats pt2 so that the seven points close the polygon.
            Dim PolyPs(6) As PointDouble
            PolyPs(0) = pt2
            PolyPs(1) = pt3

            PolyPs(2) = pt1
            PolyPs(3) = pt5
            PolyPs(4) = pt4

            PolyPs(5) = pt0
            PolyPs(6) = PolyPs(0)
            Dim resultPs As Point() = Nothing
            ' The points are turned into integer Points for GraphicsPath.AddLines, and a failed
            ' conversion gives False.
            PsDblToPs(PolyPs, resultPs)
            If resultPs Is Nothing Then Return False
            path.AddLines(resultPs)
        ElseIf TypeOf (obj1) Is ArcBlock Then
            Dim PolyLines(3) As PolyLineBlock
            Dim arcs(1) As ArcBlock
            ' For an arc wall, the wfno object's begin point pt0 is joined to the begin points of
            ' the other two layers. Its end point pt1 is joined to their end points. These four
            ' lines and the two arcs are combined into one area and converted to a path.
            PolyLines(0) = LayerObjectClass.ConstructGraphy(pt2, pt0)
            PolyLines(1) = LayerObjectClass.ConstructGraphy(pt0, pt4)
            '现试试组成直线
            PolyLines(2) = LayerObjectClass.ConstructGraphy(pt3, pt1)
            PolyLines(3) = LayerObjectClass.ConstructGraphy(pt1, pt5)
            arcs(0) = CType(obj1, ArcBlock)
            arcs(1) = CType(obj2, ArcBlock)
            Dim unionObj As GraphicsBlock = LayerObjectClass.ConstructAreaGraphy(PolyLines, arcs)
            LayerObjectClass.UnionTransPath(DirectCast(unionObj, UnionBlock), path)
        Else
            Return False
        End If

        ' True only when ddpt falls inside the wall outline. Object types other than polyline and
        ' arc always give False.
        ' UnionTransPath hands back a new path ByRef, so the one disposed is the one tested.
        Using path
            Return path.IsVisible(ComponentMath.PointDblToPointF(ddpt))
        End Using
    End Function

    '通过封堵线附近梁来得到梁的ＩＤ
    Private Function GetWallfidByCloseLine(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, _
                                           ByVal bpt As PointDouble, ByVal ept As PointDouble, _
                                           ByRef otherPt As PointDouble) As Boolean
        ' Searches layer fno inside the box of the line bpt–ept for another wall whose outlines on
        ' fno+1 and fno+2 end on one of the line's endpoints. It reports, through otherPt, the
        ' matching end of that wall's base object on fno.
        Dim mbr1 As New MBRVar '获取封堵线的MBR
        LayerObjectClass.GetMbrValue(bpt, ept, mbr1)
        Dim wallfids() As Integer = Nothing '存储上层的fids
        LayerObjectClass.GetObjfidsBymbr(CadObj, mbr1, fno, wallfids) '得到第一层上下一致的fid
        If wallfids Is Nothing Then Return False
        Dim baseobj, upObj, downObj As GraphicsBlock
        baseobj = Nothing
        Dim upbpt, upept As PointDouble
        Dim downbpt, downept As PointDouble
        Dim found As Boolean = False
        For i As Integer = 0 To wallfids.Length - 1
            If wallfids(i) = fid Then Continue For  '剔除自身
            baseobj = CadObj.GetObjValue(fno, wallfids(i))
            If baseobj Is Nothing Then Continue For
            baseobj.GetBegEndPoint(downbpt, downept) '获取下层的信息
            upObj = CadObj.GetObjValue(fno + 1, wallfids(i))
            If upObj Is Nothing Then Continue For
            upObj.GetBegEndPoint(upbpt, upept) '获取上层的信息

            '获取下层的点
            downObj = CadObj.GetObjValue(fno + 2, wallfids(i))
            If downObj Is Nothing Then Continue For
            Dim downDowpt, downDopt As PointDouble
            downObj.GetBegEndPoint(downDowpt, downDopt)
            ' A strong match, where the fno+1 and fno+2 outlines both touch the line at their
            ' begin points, or both at their end points, returns at once.
            If (IsSamePoint(upbpt, bpt) Or IsSamePoint(upbpt, ept)) AndAlso _
                    (IsSamePoint(downDowpt, bpt) Or IsSamePoint(downDowpt, ept)) Then
                otherPt = downbpt
                Return True
            ElseIf (IsSamePoint(upept, bpt) Or IsSamePoint(upept, ept)) AndAlso _
                    (IsSamePoint(downDopt, bpt) Or IsSamePoint(downDopt, ept)) Then
                otherPt = downept
                Return True
            End If
            ' A weaker match, where only one outline touches, is recorded and the scan continues.
            ' A later strong match still returns first, and a later weak match overwrites otherPt.
            If IsSamePoint(upbpt, bpt) Or IsSamePoint(upbpt, ept) Or _
                    IsSamePoint(downDowpt, bpt) Or IsSamePoint(downDowpt, ept) Then
                otherPt = downbpt
                found = True
            ElseIf IsSamePoint(upept, bpt) Or IsSamePoint(upept, ept) Or _
                    IsSamePoint(downDopt, bpt) Or IsSamePoint(downDopt, ept) Then
                otherPt = downept
                found = True
            End If
        Next
        ' This returns True only when some wall touched the line. Otherwise otherPt keeps the
        ' value passed in.
        Return found
    End Function
    '封堵线在同一根梁上的情况
    Private Sub Check3(ByVal CadObj As CadCore, ByVal fno As Integer, _
                       ByVal Angle As Angle, ByVal ddpt As PointDouble)
        ' Handles a closing line on a single wall. Among type -1 outlines on fno+1 near wall fid
        ' that pass through ddpt, the first one whose partner wall is found adds one segment from
        ' the partner point to ddpt.
        Dim fid As Integer = Angle.LinePs1.fid
        Dim wallfids() As Integer = Nothing '存储上层的fids
        Dim obj1 As GraphicsBlock = Nothing
        Dim alreadyfid As Integer

        Dim mbr1 As New MBRVar
        LayerObjectClass.GetWallMbrValue(CadObj, fno, fid, mbr1)
        LayerObjectClass.GetObjfidsBymbr(CadObj, mbr1, fno + 1, wallfids) '得到第二层上下一致的fid
        If wallfids Is Nothing Then Return
        alreadyfid = 0
        For i As Integer = 0 To wallfids.Length - 1
            If wallfids(i) = fid Then Continue For  '剔除自身
            Dim gidRes As New GraphyRec
            obj1 = CadObj.GetObjValue(fno + 1, wallfids(i), gidRes)
            ' Only records with type -1 are considered here, the opposite of Check4's filter.
            If gidRes.type <> -1 Then Continue For  '墙上横梁不分先
            If obj1 Is Nothing Then Continue For
            '语段墙的中点不能是封堵线的其中一点
            Dim plyline As PolyLineBlock = CType(obj1, PolyLineBlock)
            Dim bgPt As PointDouble = plyline.ps(0)
            Dim endPt As PointDouble = plyline.ps(1)
            Dim CenPt As PointDouble
            CenPt.X = (bgPt.X + endPt.X) / 2
            CenPt.Y = (bgPt.Y + endPt.Y) / 2
            ' An outline whose midpoint coincides with ddpt is passed over.
            If IsSamePoint(CenPt, ddpt) Then Continue For
            '如果连线与语断墙不相较，则不处理
            If Not IsOnSect(ddpt, _
                            CType(obj1, PolyLineBlock).ps(0), CType(obj1, PolyLineBlock).ps(1)) Then Continue For
            '计算另一个点
            Dim bpt As PointDouble
            ' The fno+1 segment itself serves as the closing line given to GetWallfidByCloseLine,
            ' which excludes fid and returns the partner's end point in bpt.
            If Not GetWallfidByCloseLine(CadObj, fno, fid, bgPt, endPt, bpt) Then Continue For
            Dim tmp As New Data
            ' Index is one past the current count, so with four entries in DataPs the new one gets
            ' 5. Both endpoints carry that index, and fid -1 ties neither end to a wall.
            tmp.Index = DataPs.Count + 1
            tmp.Left = False
            tmp.Right = False

            tmp.LinePs1.Pt = bpt
            tmp.LinePs1.fno = fno
            tmp.LinePs1.fid = -1
            tmp.LinePs1.Index = tmp.Index
            tmp.LinePs2.Pt = ddpt
            tmp.LinePs2.fno = fno
            tmp.LinePs2.fid = -1
            tmp.LinePs2.Index = tmp.Index
            DataPs.Add(tmp)


            Dim AngleTmp As New Angle
            AngleTmp.Index = tmp.Index
            AngleTmp.LinePs1 = tmp.LinePs1
            AngleTmp.LinePs2 = tmp.LinePs2

            ' d is set just before each Add, with the argument order reversed for the other
            ' endpoint, so each endpoint's collection is given the direction seen from that end.
            AngleTmp.d = GetLineAngle(AngleTmp.LinePs2.Pt, AngleTmp.LinePs1.Pt)
            alreadyfid = AllPsIndexOf(AllPs, AngleTmp.LinePs1.Pt)
            ' AllPs and LinkPsAngle stay parallel. A new point is appended, and the index that Add
            ' returns grows LinkPsAngle by ReDim Preserve. If AllPs held 6 points, Add returns 6
            ' and the array gets a seventh slot.
            If alreadyfid = -1 Then
                alreadyfid = AllPs.Add(AngleTmp.LinePs1.Pt)
                ReDim Preserve LinkPsAngle(alreadyfid)
                LinkPsAngle(alreadyfid) = New Collection
            End If
            LinkPsAngle(alreadyfid).Add(AngleTmp)

            AngleTmp.d = GetLineAngle(AngleTmp.LinePs1.Pt, AngleTmp.LinePs2.Pt)
            alreadyfid = AllPsIndexOf(AllPs, AngleTmp.LinePs2.Pt)
            If alreadyfid = -1 Then
                alreadyfid = AllPs.Add(AngleTmp.LinePs2.Pt)
                ReDim Preserve LinkPsAngle(alreadyfid)
                LinkPsAngle(alreadyfid) = New Collection
            End If
            LinkPsAngle(alreadyfid).Add(AngleTmp)
            ' Only the first qualifying outline produces a segment.
            Return
        Next
    End Sub

    '四个壁内梁的处理
    Private Sub Check4(ByVal CadObj As CadCore, ByVal fno As Integer, _
                       ByVal Angle As Angle, ByVal ddpt As PointDouble, _
                       ByVal OtherPt As PointDouble)
        ' Handles a corner among four walls. It takes the first non-type -1 polyline, among walls
        ' found on both fno+1 and fno+2 inside fid's box, that is accepted against the line
        ' ddpt–OtherPt. It then links ddpt to the nearer end of that wall's fno object.
        Dim fid As Integer = Angle.LinePs1.fid
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        Dim mbr1 As New MBRVar
        LayerObjectClass.GetWallMbrValue(CadObj, fno, fid, mbr1)
        Dim upWallfid() As Integer = Nothing
        LayerObjectClass.GetObjfidsBymbr(CadObj, mbr1, fno + 1, upWallfid)
        Dim downWallfid() As Integer = Nothing
        LayerObjectClass.GetObjfidsBymbr(CadObj, mbr1, fno + 2, downWallfid)
        Dim wallfids() As Integer = Nothing '存储上、下对比一致的fids
        ' Getfids keeps only the fids present in both layer lists, so a wall must have outlines on
        ' both fno+1 and fno+2.
        Getfids(upWallfid, downWallfid, wallfids)  '取两梁相同的地方

        If wallfids Is Nothing Then Return

        For i As Integer = 0 To wallfids.Length - 1
            If wallfids(i) = fid Then Continue For  '剔除自身
            Dim gidRes As New GraphyRec
            obj = CadObj.GetObjValue(fno + 1, wallfids(i), gidRes)
            If gidRes.type = -1 Then Continue For
            If obj Is Nothing Then Continue For
            If TypeOf obj Is PolyLineBlock Then
                Dim bpt, ept As PointDouble
                bpt = CType(obj, PolyLineBlock).ps(0)
                ept = CType(obj, PolyLineBlock).ps(1)
                Dim pt As PointDouble
                '检查连线是否与，梁的下层或上层相较，
                pt = GetTowLineIntersecPt(ddpt, OtherPt, bpt, ept)
                ' A wall is kept only when ddpt is no farther from the outline's begin point than
                ' OtherPt is. With distances 2 and 5 it is kept; with 5 and 2 it is skipped.
                If IsLineLineBreak(bpt, ept, ddpt, OtherPt, pt) Then
                    Dim l0, l1 As Double
                    l0 = CalcDistance(ddpt, bpt)
                    l1 = CalcDistance(OtherPt, bpt)
                    If l0 > l1 Then Continue For
                Else
                    ' When the fno+1 outline is not accepted, the fno+2 outline is tried the same
                    ' way, and the wall is skipped if neither is accepted.
                    obj = CadObj.GetObjValue(fno + 2, wallfids(i))
                    bpt = CType(obj, PolyLineBlock).ps(0)
                    ept = CType(obj, PolyLineBlock).ps(1)
                    pt = GetTowLineIntersecPt(ddpt, OtherPt, bpt, ept)
                    If IsLineLineBreak(bpt, ept, ddpt, OtherPt, pt) Then
                        Dim l0, l1 As Double
                        l0 = CalcDistance(ddpt, bpt)
                        l1 = CalcDistance(OtherPt, bpt)
                        If l0 > l1 Then Continue For
                    Else
                        Continue For
                    End If
                End If

                obj = CadObj.GetObjValue(fno, wallfids(i))
                bpt = CType(obj, PolyLineBlock).ps(0)
                ept = CType(obj, PolyLineBlock).ps(1)
                Dim ddd0, ddd1 As Double
                ddd0 = CalcDistance(bpt, ddpt)
                ddd1 = CalcDistance(ept, ddpt)

                Dim resultPt As New PointDouble
                ' Picks the base-object end nearer ddpt. Distances 3 and 5 choose bpt, and a tie
                ' also chooses bpt.
                If ddd0 > ddd1 Then
                    resultPt = ept
                Else
                    resultPt = bpt
                End If
                '收集梁段信息
                If IsSamePoint(resultPt, OtherPt) Then Continue For
                Dim tmp As New Data
                tmp.Index = DataPs.Count + 1
                tmp.Left = False
                tmp.Right = False
                tmp.LinePs1.Pt = resultPt
                tmp.LinePs1.fno = fno
                tmp.LinePs1.fid = wallfids(i)
                tmp.LinePs2.Pt = ddpt
                tmp.LinePs2.fno = fno
                tmp.LinePs2.fid = wallfids(i)
                ' Both endpoints must already be in AllPs before DataPs is touched. A missing one
                ' ends the whole Sub, not just this wall, and nothing is recorded.
                Dim fid1 As Integer = AllPsIndexOf(AllPs, resultPt)
                Dim fid2 As Integer = AllPsIndexOf(AllPs, ddpt)
                If fid1 = -1 OrElse fid2 = -1 Then Return
                DataPs.Add(tmp)

                Dim AngleTmp As New Angle
                AngleTmp.Index = tmp.Index
                AngleTmp.LinePs1 = tmp.LinePs1
                AngleTmp.LinePs2 = tmp.LinePs2

                AngleTmp.d = GetLineAngle(AngleTmp.LinePs2.Pt, AngleTmp.LinePs1.Pt)
                ' Unlike Check3, no point is added to AllPs here. resultPt and ddpt must already be
                ' listed, or nothing is added.
                LinkPsAngle(fid1).Add(AngleTmp)

                AngleTmp.d = GetLineAngle(AngleTmp.LinePs1.Pt, AngleTmp.LinePs2.Pt)
                LinkPsAngle(fid2).Add(AngleTmp)
                ' Only the first qualifying wall produces a segment.
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the bounding box of object fid on layer fno, widened by the thickness that
    ''' GetPlyByType gives for its record type. Objects that are neither polylines nor arcs, or a
    ''' missing object, leave mbr as passed in.
    ''' </summary>
    Private Sub GetMbrByfid(ByVal CadObj As CadCore, ByVal fno As Integer, _
                            ByVal fid As Integer, ByRef mbr As MBRVar)
        Dim obj As GraphicsBlock
        Dim gidres As New GraphyRec
        obj = CadObj.GetObjValue(fno, fid, gidres)
        If obj Is Nothing Then Return
        Dim thickness As Integer
        thickness = GetPlyByType(gidres.type)

        If TypeOf obj Is PolyLineBlock Then
            Dim CrossPt1(), CrossPt2() As PointDouble
            Dim bpt, ept As PointDouble

            bpt = New PointDouble
            ept = New PointDouble
            obj.GetBegEndPoint(bpt, ept)

            '修改原值
            ReDim CrossPt1(0 To 1)
            ReDim CrossPt2(0 To 1)
            CrossPt1(0) = bpt
            CrossPt1(1) = ept
            CrossPt2(0) = bpt
            CrossPt2(1) = ept
            ' Two copies of the endpoints are moved by plus and minus half the thickness, and the
            ' box is taken over all four points. CInt rounds halves to even, so thickness 5 gives
            ' 2 and thickness 7 gives 4.
            MoveByCross(CrossPt1(0), CrossPt1(1), CInt(thickness / 2))
            MoveByCross(CrossPt2(0), CrossPt2(1), -CInt(thickness / 2))
            LayerObjectClass.GetMbrValue(CrossPt1, CrossPt2, mbr)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim dblMbr As MBRDoubleVar
            ' For an arc, the area MBR from OverlayClass is converted into the integer box.
            dblMbr = OverlayClass.GetMbrByAreaObj(obj)
            LayerObjectClass.SetMbrByDblmbr(dblMbr, mbr)
        End If
    End Sub

    '三个梁内角处理
    Private Sub CheckBoard1(ByVal CadObj As CadCore, ByVal fno As Integer, _
                            ByVal Angle As Angle, ByVal ddpt As PointDouble, _
                            ByVal otherPt As PointDouble, ByVal gfno As Integer, _
                            ByVal wfno As Integer)
        ' Handles an inner corner of three beams in two passes. The first pass checks walls
        ' present on both wfno+1 and wfno+2 inside the box of fid, and the second checks beams on
        ' gfno+1. In each pass a candidate whose crossing with ddpt–otherPt meets ddpt is passed
        ' to UpOldBoardData.
        Dim fid As Integer = Angle.LinePs1.fid
        Dim mbr1 As New MBRVar
        Dim obj0 As GraphicsBlock
        Dim wallfids() As Integer = Nothing '存储上层的fids
        Dim gfids() As Integer = Nothing
        Dim fids() As Integer = Nothing '存储有共用的梁线
        Dim i As Integer

        ' The box is widened by the wall's thickness, so walls running alongside it are caught as
        ' well.
        GetMbrByfid(CadObj, fno, fid, mbr1)  '获取该墙线的线

        '得到第一层上下一致的fid

        obj0 = CadObj.GetObjValue(fno, fid)
        Dim obj1 As GraphicsBlock = Nothing
        LayerObjectClass.GetObjfidsBymbr(CadObj, mbr1, wfno + 1, wallfids)
        LayerObjectClass.GetObjfidsBymbr(CadObj, mbr1, wfno + 2, gfids)
        Getfids(wallfids, gfids, fids)
        '先处理地面层的梁与业务数据的关系
        If fids IsNot Nothing Then
            ' After this loop i equals fids.Length only if no Exit For occurred. With 3 fids, a
            ' full run leaves i at 3 and the beam pass follows, while an update at i=1 leaves i at
            ' 1 and the Sub returns.
            For i = 0 To fids.Length - 1
                obj1 = CadObj.GetObjValue(wfno, fids(i))
                If obj1 Is Nothing Then Continue For
                ' Self is excluded by comparing graphics rather than fid, because the fids here
                ' come from another layer group.
                If LayerObjectClass.IsSameGraphy(obj1, obj0) Then Continue For '不包括自身

                If TypeOf obj1 Is PolyLineBlock Then
                    Dim wallPs As PolyLineBlock = CType(obj1, PolyLineBlock)


                    Dim intPt As PointDouble = GetTowLineIntersecPt(ddpt, otherPt, _
                                                                    wallPs.ps(0), wallPs.ps(1))
                    If IsPtDblNothing(intPt) Then Continue For
                    ' When the base line is not accepted, the outline on wfno+1 is checked and
                    ' then the one on wfno+2. An update happens only if the accepted crossing lies
                    ' at ddpt.
                    If Not IsLineLineBreak(ddpt, otherPt, wallPs.ps(0), wallPs.ps(1), intPt) Then
                        Dim tmpObj As New PolyLineBlock
                        ' This GetObjValue overload fills tmpObj in place rather than returning
                        ' the object.
                        CadObj.GetObjValue(CType(tmpObj, GraphicsBlock), wfno + 1, fids(i))
                        If tmpObj Is Nothing Then Continue For
                        Dim baseintPt As PointDouble = GetTowLineIntersecPt(ddpt, otherPt, _
                                                                            tmpObj.ps(0), tmpObj.ps(1))
                        If IsLineLineBreak(ddpt, otherPt, tmpObj.ps(0), tmpObj.ps(1), baseintPt) Then
                            If IsSamePoint(baseintPt, ddpt) Then
                                '修改老值
                                UpOldBoardData(CadObj, obj1, fid, intPt, ddpt)
                                Exit For
                            Else
                                Continue For
                            End If
                        Else
                            CadObj.GetObjValue(CType(tmpObj, GraphicsBlock), wfno + 2, fids(i))
                            baseintPt = GetTowLineIntersecPt(ddpt, otherPt, _
                                                             tmpObj.ps(0), tmpObj.ps(1))
                            If IsLineLineBreak(ddpt, otherPt, tmpObj.ps(0), tmpObj.ps(1), baseintPt) Then
                                If IsSamePoint(baseintPt, ddpt) Then
                                    '修改老值
                                    UpOldBoardData(CadObj, obj1, fid, intPt, ddpt)
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            '将墙腔中的情况处理完
            If i < fids.Length Then Return
        End If
        '处理梁上与业务数据的关系
        fids = Nothing
        ' The second pass looks only at gfno+1, without requiring a match on a second layer.
        LayerObjectClass.GetObjfidsBymbr(CadObj, mbr1, gfno + 1, fids)
        If fids Is Nothing Then Return
        For i = 0 To fids.Length - 1
            Dim obj2 As GraphicsBlock = CadObj.GetObjValue(gfno, fids(i))
            If obj2 Is Nothing Then Continue For
            If LayerObjectClass.IsSameGraphy(obj2, obj0) Then Continue For  '不包括自身

            If TypeOf obj2 Is PolyLineBlock Then
                Dim gPs As PolyLineBlock = CType(obj2, PolyLineBlock)

                Dim intPt As PointDouble = GetTowLineIntersecPt(ddpt, otherPt, _
                                                                gPs.ps(0), gPs.ps(1))
                If IsPtDblNothing(intPt) Then Continue For
                If Not IsLineLineBreak(ddpt, otherPt, gPs.ps(0), gPs.ps(1), intPt) Then
                    Dim bobj As GraphicsBlock = CadObj.GetObjValue(gfno + 1, fids(i))
                    If bobj Is Nothing Then Continue For
                    ' A union's parts are read from a one-based Collection. The first part that is
                    ' parallel to the beam line and contains ddpt triggers the update.
                    If TypeOf bobj Is UnionBlock Then  '只有一个，或者两个，或者四个取两个
                        For j As Integer = 1 To CType(bobj, UnionBlock).data.Count
                            Dim tmpData As PolyLineBlock = CType(CType(bobj, UnionBlock).data(j), _
                                                                PolyLineBlock)
                            If IsParallel(tmpData.ps(0), tmpData.ps(1), gPs.ps(0), gPs.ps(1)) Then
                                If IsOnSect(ddpt, tmpData.ps(0), tmpData.ps(1)) Then
                                    '修改老值
                                    UpOldBoardData(CadObj, obj2, fid, intPt, ddpt)
                                    ' Exit For leaves only the inner loop, so the outer scan goes
                                    ' on and several beams can be updated in one call.
                                    Exit For
                                End If
                            End If
                        Next
                    Else
                        ' A plain polyline is checked segment by segment, from point k to k+1.
                        For k As Integer = 0 To CType(bobj, PolyLineBlock).ps.Length - 2
                            If IsParallel(CType(bobj, PolyLineBlock).ps(k), _
                                          CType(bobj, PolyLineBlock).ps(k + 1), _
                                   gPs.ps(0), gPs.ps(1)) Then
                                If IsOnSect(ddpt, CType(bobj, PolyLineBlock).ps(k), _
                                            CType(bobj, PolyLineBlock).ps(k + 1)) Then
                                    '修改老值
                                    UpOldBoardData(CadObj, obj2, fid, intPt, ddpt)
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next
    End Sub
End Class
