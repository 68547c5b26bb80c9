' Merges and compares the line and arc pieces of CAD graphics blocks and computes their bounding
' boxes (MBRs). UionObjToUnion walks a union's pieces in order. It uses UnionTowObj to fuse each
' neighbour that continues the current piece: collinear lines meeting at a joint, or arcs on one
' circle whose end and start meet. At the end it tries to fuse the last run with the first, which
' closes a ring. Arc angles travel in a mirrored 360-minus form: callers convert StartAng and
' EndAng to 360 - x before calling the arc overload of ConstructGraphy, which converts them back.
' The GetMbrValue overloads turn points, segments, arcs and objects into integer boxes padded so
' thin shapes keep some width, while SetDblMbr and SetUnionDblMbr fill exact double boxes.
Imports System.Math
Imports CadLib


Partial Public Class LayerObjectClass
    '////////////////////////////////////////////////////
    '空间分析
    '////////////////////////////////////////////////////

    '合并对象
    Public Shared Sub UionObjToUnion(ByVal CadObj As CadLib.CadCore, ByVal Obj As CadLib.GraphicsBlock, ByRef reObj As CadLib.GraphicsBlock)
        ' Nothing leaves reObj untouched, and any block that isn't a UnionBlock is returned as it
        ' is, since only unions have pieces to merge.
        If Obj Is Nothing Then Exit Sub
        If Not TypeOf (Obj) Is CadLib.UnionBlock Then
            reObj = Obj
            Exit Sub
        End If

        ' oldObj collects the result; each finished run is appended as a newly built line or arc
        ' rather than as the original piece.
        Dim oldObj As CadLib.UnionBlock = New CadLib.UnionBlock
        Dim Ps As CadLib.PointDouble() = Nothing
        Dim tempObj As GraphicsBlock = Nothing
        Dim nextObj As GraphicsBlock = Nothing
        Dim cpt As PointDouble = Nothing
        Dim StartObj As GraphicsBlock = Nothing
        Dim unionObj As GraphicsBlock = Nothing
        ' tempObj is the run being grown. data is 1-based and data(1) is read without a count
        ' check, so the union must hold at least one piece.
        tempObj = CType(CType(Obj, UnionBlock).data(1), GraphicsBlock)
        Dim i As Integer = 0
        For i = 2 To CType(Obj, UnionBlock).data.Count
            nextObj = CType(CType(Obj, UnionBlock).data(i), GraphicsBlock)
            Dim unionObj1 As GraphicsBlock = Nothing
            Dim cpt1 As PointDouble = Nothing
            Dim spt As PointDouble = New PointDouble
            Dim ept As PointDouble = New PointDouble
            tempObj.GetBegEndPoint(spt, ept)
            Dim spt1 As PointDouble = New PointDouble
            Dim ept1 As PointDouble = New PointDouble
            nextObj.GetBegEndPoint(spt1, ept1)
            ' The joint is tempObj's start if it touches either end of nextObj; otherwise
            ' tempObj's end is used without checking that it touches.
            If ComponentMath.IsSamePoint(spt, spt1) Or ComponentMath.IsSamePoint(spt, ept1) Then
                cpt1 = spt
            Else
                cpt1 = ept
            End If
            ' On success the merged piece replaces the run and keeps growing; on failure the run
            ' is closed and nextObj starts a new one.
            If UnionTowObj(tempObj, nextObj, cpt1, unionObj1) Then
                tempObj = unionObj1
            Else
                ' StartObj is the first run that closed, which is also the first entry appended to
                ' oldObj; the closing merge after the loop relies on that.
                If StartObj Is Nothing Then
                    '记录起始对象
                    StartObj = tempObj
                End If
                ' A polyline run is kept only by its begin and end points, so inner vertices are
                ' dropped. Anything that isn't a polyline is cast to ArcBlock, so the union must
                ' contain only lines and arcs.
                If TypeOf (tempObj) Is PolyLineBlock Then
                    Dim SPoint, EPoint As PointDouble
                    tempObj.GetBegEndPoint(SPoint, EPoint)
                    oldObj.data.Add(ConstructGraphy(SPoint, EPoint))
                Else
                    '圆弧
                    Dim cpt2 As PointDouble = ComponentMath.GetOriginPtByMbr(tempObj.DblMbr)
                    Dim rad2 As Double = ComponentMath.GetRadiusByMbr(tempObj.DblMbr)
                    Dim StartAng2 As Double = CType(tempObj, ArcBlock).StartAng
                    Dim EndAng2 As Double = CType(tempObj, ArcBlock).EndAng
                    ' Angles are mirrored because ConstructGraphy mirrors them back. StartAng 30
                    ' and EndAng 120 become 330 and 240 and are passed as (240, 330). The new arc
                    ' again gets StartAng 30 and EndAng 120.
                    EndAng2 = 360 - EndAng2
                    StartAng2 = 360 - StartAng2
                    oldObj.data.Add(ConstructGraphy(cpt2, rad2, EndAng2, StartAng2))
                End If
                tempObj = nextObj
            End If
        Next
        ' No run ever closed, so every piece merged into tempObj and the result holds a single
        ' entry.
        If StartObj Is Nothing Then
            If TypeOf (tempObj) Is PolyLineBlock Then
                Dim SPoint, EPoint As PointDouble
                tempObj.GetBegEndPoint(SPoint, EPoint)
                oldObj.data.Add(ConstructGraphy(SPoint, EPoint))
            Else
                '圆弧
                Dim cpt2 As PointDouble = ComponentMath.GetOriginPtByMbr(tempObj.DblMbr)
                Dim rad2 As Double = ComponentMath.GetRadiusByMbr(tempObj.DblMbr)
                Dim StartAng2 As Double = CType(tempObj, ArcBlock).StartAng
                Dim EndAng2 As Double = CType(tempObj, ArcBlock).EndAng
                EndAng2 = 360 - EndAng2
                StartAng2 = 360 - StartAng2
                oldObj.data.Add(ConstructGraphy(cpt2, rad2, EndAng2, StartAng2))
            End If
        Else
            '通过结束对象合并
            Dim cpt2 As New PointDouble
            Dim spt2, spt3, ept2, ept3 As PointDouble
            spt2 = New PointDouble
            spt3 = New PointDouble
            ept2 = New PointDouble
            ept3 = New PointDouble
            tempObj.GetBegEndPoint(spt2, ept2)
            StartObj.GetBegEndPoint(spt3, ept3)
            ' Same joint choice as in the loop, this time between the last run and StartObj.
            If ComponentMath.IsSamePoint(spt2, spt3) = True Or ComponentMath.IsSamePoint(spt2, ept3) = True Then
                cpt2 = spt2
            Else
                cpt2 = ept2
            End If
            Dim unionObj2 As GraphicsBlock = Nothing
            ' The last run is tried against the first run so that the two ends of a closed chain
            ' join.
            If UnionTowObj(tempObj, StartObj, cpt2, unionObj2) Then
                tempObj = unionObj2
                If TypeOf (tempObj) Is PolyLineBlock Then
                    Dim spt4, ept4 As PointDouble
                    tempObj.GetBegEndPoint(spt4, ept4)
                    oldObj.data.Add(ConstructGraphy(spt4, ept4))
                Else
                    '圆弧
                    Dim cpt3 As PointDouble = ComponentMath.GetOriginPtByMbr(tempObj.DblMbr)
                    Dim rad3 As Double = ComponentMath.GetRadiusByMbr(tempObj.DblMbr)
                    Dim StartAng3 As Double = CType(tempObj, ArcBlock).StartAng
                    Dim EndAng3 As Double = CType(tempObj, ArcBlock).EndAng
                    EndAng3 = 360 - EndAng3
                    StartAng3 = 360 - StartAng3
                    oldObj.data.Add(ConstructGraphy(cpt3, rad3, EndAng3, StartAng3))
                End If
                ' The merged piece already covers StartObj, so StartObj's separate copy at
                ' position 1 is removed; the merged piece sits at the end of the list.
                oldObj.data.Remove(1)
            Else
                ' The ends don't join, so the last run is appended on its own after the others.
                If TypeOf (tempObj) Is PolyLineBlock Then
                    Dim SPoint, EPoint As PointDouble
                    tempObj.GetBegEndPoint(SPoint, EPoint)
                    oldObj.data.Add(ConstructGraphy(SPoint, EPoint))
                Else
                    '圆弧
                    Dim cpt5 As PointDouble = ComponentMath.GetOriginPtByMbr(tempObj.DblMbr)
                    Dim rad5 As Double = ComponentMath.GetRadiusByMbr(tempObj.DblMbr)
                    Dim StartAng5 As Double = CType(tempObj, ArcBlock).StartAng
                    Dim EndAng5 As Double = CType(tempObj, ArcBlock).EndAng
                    EndAng5 = 360 - EndAng5
                    StartAng5 = 360 - StartAng5
                    oldObj.data.Add(ConstructGraphy(cpt5, rad5, EndAng5, StartAng5))
                End If
            End If
        End If
        reObj = oldObj
    End Sub


    '将两个对象合并为一个对象
    Public Shared Function UnionTowObj(ByVal Obj1 As CadLib.GraphicsBlock, ByVal Obj2 As CadLib.GraphicsBlock, ByVal cpt As CadLib.PointDouble, ByRef UnionObj As GraphicsBlock) As Boolean
        ' Returns True and sets UnionObj only when Obj1 and Obj2 can become one piece; cpt is the
        ' joint and matters only for lines. Any pair other than two arcs or two polylines returns
        ' False.
        If TypeOf (Obj1) Is CadLib.ArcBlock And TypeOf (Obj2) Is CadLib.ArcBlock Then
            '圆弧
            Dim cpt1 As PointDouble = ComponentMath.GetOriginPtByMbr(Obj1.DblMbr)
            Dim rad1 As Double = ComponentMath.GetRadiusByMbr(Obj1.DblMbr)
            Dim StartAng1 As Double = CType(Obj1, ArcBlock).StartAng
            Dim EndAng1 As Double = CType(Obj1, ArcBlock).EndAng
            EndAng1 = 360 - EndAng1
            StartAng1 = 360 - StartAng1
            Dim cpt2 As PointDouble = ComponentMath.GetOriginPtByMbr(Obj2.DblMbr)
            Dim rad2 As Double = ComponentMath.GetRadiusByMbr(Obj2.DblMbr)
            Dim StartAng2 As Double = CType(Obj2, ArcBlock).StartAng
            Dim EndAng2 As Double = CType(Obj2, ArcBlock).EndAng
            EndAng2 = 360 - EndAng2
            StartAng2 = 360 - StartAng2
            ' Fixed angles 0 and 90 go to both sides, so only centre and radius decide whether the
            ' arcs share a circle. If they don't, no Return is reached, the function yields its
            ' default False, and UnionObj stays unchanged.
            If ComponentMath.IsSameArc(cpt1, rad1, 0, 90, cpt2, rad2, 0, 90) Then
                ' In mirrored form, EndAng1 ≈ StartAng2 means Obj1's end meets Obj2's start,
                ' within 0.1 degrees or a full turn apart. The two points on the circle are then
                ' compared as well.
                If Abs(EndAng1 - StartAng2) < 0.1 Or Abs((Abs(EndAng1 - StartAng2) - 360)) < 0.1 Then
                    Dim SPoint2, EPoint2 As PointDouble
                    SPoint2 = ComponentMath.GetExtendPt(cpt1, EndAng1, rad1)
                    EPoint2 = ComponentMath.GetExtendPt(cpt2, StartAng2, rad2)
                    If ComponentMath.IsSamePoint(SPoint2, EPoint2) = True Then
                        '圆型
                        UnionObj = ConstructGraphy(cpt1, rad1, EndAng2, StartAng1)
                        Return True
                    Else
                        Return False
                    End If
                ElseIf Abs(StartAng1 - EndAng2) < 0.1 Or Abs((Abs(StartAng1 - EndAng2) - 360)) < 0.1 Then
                    Dim SPoint2, EPoint2 As PointDouble
                    SPoint2 = ComponentMath.GetExtendPt(cpt1, StartAng1, rad1)
                    EPoint2 = ComponentMath.GetExtendPt(cpt2, EndAng2, rad2)
                    If ComponentMath.IsSamePoint(SPoint2, EPoint2) = True Then
                        '圆型
                        UnionObj = ConstructGraphy(cpt1, rad1, EndAng1, StartAng2)
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        ElseIf TypeOf (Obj1) Is CadLib.PolyLineBlock And TypeOf (Obj2) Is CadLib.PolyLineBlock Then
            Dim Angle1 As Double = 0
            Dim SPoint1, EPoint1 As PointDouble
            SPoint1 = New PointDouble
            EPoint1 = New PointDouble
            Obj1.GetBegEndPoint(SPoint1, EPoint1)
            Dim Angle2 As Double = 0
            Dim SPoint2, EPoint2 As PointDouble
            SPoint2 = New PointDouble
            EPoint2 = New PointDouble
            Obj2.GetBegEndPoint(SPoint2, EPoint2)

            Dim SPoint, EPoint As PointDouble
            Angle1 = 0
            SPoint = New PointDouble
            EPoint = New PointDouble
            ' Each line's end away from cpt becomes an end of the joined line, and that line's
            ' direction toward cpt is measured. If a line's start isn't cpt, its end is taken as
            ' the joint without checking.
            If ComponentMath.IsSamePoint(SPoint1, cpt) Then
                Angle1 = ComponentMath.GetLineAngle(EPoint1, cpt)
                SPoint = EPoint1
            Else
                Angle1 = ComponentMath.GetLineAngle(SPoint1, cpt)
                SPoint = SPoint1
            End If
            Angle2 = 0
            If ComponentMath.IsSamePoint(SPoint2, cpt) = True Then
                Angle2 = ComponentMath.GetLineAngle(EPoint2, cpt)
                EPoint = EPoint2
            Else
                Angle2 = ComponentMath.GetLineAngle(SPoint2, cpt)
                EPoint = SPoint2
            End If
            ' IsSameAngle True with IsSameAngle1 False means the directions differ by 180, so the
            ' lines are collinear and lie on opposite sides of cpt. (0,0)-(5,0) and (5,0)-(10,0)
            ' at cpt (5,0) join as (0,0)-(10,0). Overlapping lines on the same side have equal
            ' directions and are rejected.
            If IsSameAngle(Angle1, Angle2) = True And IsSameAngle1(Angle1, Angle2) = False Then
                UnionObj = ConstructGraphy(SPoint, EPoint)
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' True when two directions are parallel, equal or opposite, within 0.0001. Each angle shifts
    ''' by one turn at most, so inputs in (-360, 720) land in [0, 360]. 0 and 360 count as equal
    ''' through the 360-difference term. For 30 and -150, -150 becomes 210, the difference is 180,
    ''' so the result is True.
    ''' </summary>
    Public Shared Function IsSameAngle(ByVal Angle1 As Double, ByVal Angle2 As Double) As Boolean
        If Angle1 < 0 Then
            Angle1 = 360 + Angle1
        End If
        If Angle2 < 0 Then
            Angle2 = 360 + Angle2
        End If
        If Angle1 > 360 Then Angle1 = Angle1 - 360
        If Angle2 > 360 Then Angle2 = Angle2 - 360
        If Abs(Angle1 - Angle2) < 0.0001 Or Math.Abs((Math.Abs(Angle1 - Angle2) - 360)) < 0.0001 Or Abs(Abs(Angle1 - Angle2) - 180) < 0.0001 Or Abs(Abs(Abs(Angle1 - Angle2) - 180) - 360) < 0.0001 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same normalisation as IsSameAngle, but only equal directions count, so 30 and 210 give
    ''' False. UnionTowObj pairs the two functions to detect exactly opposite directions.
    ''' </summary>
    Public Shared Function IsSameAngle1(ByVal Angle1 As Double, ByVal Angle2 As Double) As Boolean
        If Angle1 < 0 Then
            Angle1 = 360 + Angle1
        End If
        If Angle2 < 0 Then
            Angle2 = 360 + Angle2
        End If
        If Angle1 > 360 Then Angle1 = Angle1 - 360
        If Angle2 > 360 Then Angle2 = Angle2 - 360
        If Abs(Angle1 - Angle2) < 0.0001 Or Math.Abs((Math.Abs(Angle1 - Angle2) - 360)) < 0.0001 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lines are tested only by their begin and end points through ComponentMath.IsParallel. Arcs
    ''' count as parallel when the centres taken from their boxes coincide, whatever the radii.
    ''' Mixed types give False.
    ''' </summary>
    Public Shared Function IsParallelObj(ByVal obj1 As CadLib.GraphicsBlock, ByVal obj2 As CadLib.GraphicsBlock) As Boolean
        If TypeOf (obj1) Is CadLib.PolyLineBlock Then
            If TypeOf (obj2) Is CadLib.PolyLineBlock Then
                Dim spt1 As PointDouble = New PointDouble
                Dim ept1 As PointDouble = New PointDouble
                obj1.GetBegEndPoint(spt1, ept1)
                Dim spt2 As PointDouble = New PointDouble
                Dim ept2 As PointDouble = New PointDouble
                obj2.GetBegEndPoint(spt2, ept2)
                If ComponentMath.IsParallel(spt1, ept1, spt2, ept2) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        ElseIf TypeOf (obj1) Is CadLib.ArcBlock And TypeOf (obj2) Is CadLib.ArcBlock Then
            Dim cpt1 As PointDouble = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
            Dim cpt2 As PointDouble = ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
            If ComponentMath.IsSamePoint(cpt1, cpt2) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Centre and radius come from each arc's DblMbr, which ConstructGraphy fills as the full
    ''' circle's square; start and end angles are compared as stored.
    ''' </summary>
    Public Shared Function IsSameArcObj(ByVal obj1 As CadLib.ArcBlock, ByVal obj2 As CadLib.ArcBlock) As Boolean
        Dim arcObj1 As ArcBlock = obj1
        Dim arcObj2 As ArcBlock = obj2
        Dim cpt1 As PointDouble = ComponentMath.GetOriginPtByMbr(arcObj1.DblMbr)
        Dim rad1 As Double = ComponentMath.GetRadiusByMbr(arcObj1.DblMbr)
        Dim sa1 As Double = arcObj1.StartAng
        Dim ea1 As Double = arcObj1.EndAng
        Dim cpt2 As PointDouble = ComponentMath.GetOriginPtByMbr(arcObj2.DblMbr)
        Dim rad2 As Double = ComponentMath.GetRadiusByMbr(arcObj2.DblMbr)
        Dim sa2 As Double = arcObj2.StartAng
        Dim ea2 As Double = arcObj2.EndAng
        If ComponentMath.IsSameArc(cpt1, rad1, sa1, ea1, cpt2, rad2, sa2, ea2) Then
            ComponentMath.IsSameArc(cpt1, rad1, sa1, ea1, cpt2, rad2, sa2, ea2)
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function IsSameGraphy(ByVal graphy1 As CadLib.GraphicsBlock, ByVal graphy2 As CadLib.GraphicsBlock) As Boolean
        If graphy1 Is Nothing Or graphy2 Is Nothing Then
            Return False
        End If
        If TypeOf (graphy1) Is CadLib.PolyLineBlock And TypeOf (graphy2) Is CadLib.PolyLineBlock Then
            Return IsSameLineObj(graphy1, graphy2)
        ElseIf TypeOf (graphy1) Is CadLib.ArcBlock And TypeOf (graphy2) Is CadLib.ArcBlock Then
            Return IsSameArcObj(graphy1, graphy2)
        ElseIf TypeOf (graphy1) Is CadLib.UnionBlock And TypeOf (graphy2) Is CadLib.UnionBlock Then
            ' Unions are compared by containment: each piece of graphy1 needs an equal piece of
            ' the same kind in graphy2. Pieces of graphy2 aren't used up, extra ones aren't
            ' checked, and an empty graphy1 gives True.
            Dim i As Integer = 0
            Dim obj1 As GraphicsBlock = Nothing
            Dim obj2 As GraphicsBlock = Nothing
            For i = 1 To CType(graphy1, UnionBlock).data.Count
                obj1 = CType(CType(graphy1, UnionBlock).data(i), GraphicsBlock)
                Dim j As Integer = 0
                ' When no match is found the loop runs out and leaves j at Count + 1, which the
                ' check after the loop reads as not found; Exit For keeps j at the match. Pieces
                ' of any other type are passed over.
                For j = 1 To CType(graphy2, UnionBlock).data.Count
                    obj2 = CType(CType(graphy2, UnionBlock).data(j), GraphicsBlock)
                    If TypeOf (obj1) Is CadLib.PolyLineBlock And TypeOf (obj2) Is CadLib.PolyLineBlock Then
                        If IsSameLineObj(obj1, obj2) = True Then
                            Exit For
                        Else
                            Continue For
                        End If
                    ElseIf TypeOf (obj1) Is CadLib.ArcBlock And TypeOf (obj2) Is CadLib.ArcBlock Then
                        If IsSameArcObj(obj1, obj2) Then
                            Exit For
                        Else
                            Continue For
                        End If
                    End If
                Next
                '未找到
                If j > CType(graphy2, UnionBlock).data.Count Then
                    Return False
                End If
            Next
            '所有目标都找到
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Widens mbr to cover every point. With HoldValue False the box is first reset by InitValue;
    ''' with True it is only extended, so repeated calls build one box over several point sets.
    ''' </summary>
    Public Shared Sub GetMbrValue(ByVal ps As CadLib.PointDouble(), ByRef mbr As CadLib.MBRVar, ByVal HoldValue As Boolean)
        If HoldValue = False Then mbr.InitValue()
        Dim i As Integer = 0
        For i = 0 To ps.Length - 1
            mbr.XMin = Math.Min(mbr.XMin, ps(i).X)
            mbr.XMax = Math.Max(mbr.XMax, ps(i).X)
            mbr.YMin = Math.Min(mbr.YMin, ps(i).Y)
            mbr.YMax = Math.Max(mbr.YMax, ps(i).Y)
        Next
    End Sub
    ''' <summary>
    ''' Box of 10 units around one point, rounded with CInt: pt (12.4, 7.6) gives X 7..17 and Y
    ''' 3..13.
    ''' </summary>
    Public Shared Sub GetMbrValue(ByVal pt As CadLib.PointDouble, ByRef mbr As CadLib.MBRVar)
        mbr = New MBRVar
        mbr.XMin = CInt(pt.X - 5)
        mbr.XMax = CInt(pt.X + 5)
        mbr.YMin = CInt(pt.Y - 5)
        mbr.YMax = CInt(pt.Y + 5)
    End Sub

    '计算圆弧的mbr范围
    Public Shared Sub GetMbrValue(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAng As Double, ByVal EndAng As Double, ByRef Mbr As CadLib.MBRVar)
        ' The arc's exact box is padded and rounded to integers by SetMbrByDblmbr.
        Dim dblMbr As MBRDoubleVar = OverlayClass.GetMbrByArc(OriginPt, Radius, StartAng, EndAng)
        SetMbrByDblmbr(dblMbr, Mbr)
    End Sub
    '计算指定目标的mbr范围
    Public Shared Sub GetMbrValue(ByVal Obj As CadLib.GraphicsBlock, ByRef mbr As CadLib.MBRVar)
        '设置面目标的Mbr
        Dim dblMbr As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(Obj)
        ' The object's exact box from OverlayClass.GetMbrByAreaObj is padded and rounded the same
        ' way.
        SetMbrByDblmbr(dblMbr, mbr)
    End Sub
    '计算指定目标的mbr范围
    Public Shared Sub GetMbrValue(ByVal IntLinePs As CadLib.PointDouble(), ByVal OutLinePt As CadLib.PointDouble(), ByRef mbr As MBRVar)
        ' Only the first two points of each array are used, so both arrays need at least two. With
        ' four points the general overload takes its loop branch, not its two-point branch, so
        ' this call doesn't come back here.
        Dim ps As PointDouble() = New PointDouble(3) {}
        ps(0) = IntLinePs(0)
        ps(1) = IntLinePs(1)
        ps(2) = OutLinePt(0)
        ps(3) = OutLinePt(1)
        GetMbrValue(ps, mbr)
    End Sub

    '计算通过由pt1,pt2形成的线目标的mbr
    Public Shared Sub GetMbrValue(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByRef mbr As MBRVar)
        ' The segment is moved by +5 in ps1 and by -5 in ps2 through MoveByCross. The box over the
        ' moved points forms a band, so even a horizontal or vertical line gets width.
        Dim ps1(1), ps2(1) As PointDouble
        ps1(0) = pt1 : ps1(1) = pt2
        ps2(0) = pt1 : ps2(1) = pt2
        ComponentMath.MoveByCross(ps1(0), ps1(1), 5)
        ComponentMath.MoveByCross(ps2(0), ps2(1), -5)
        GetMbrValue(ps1, ps2, mbr)
    End Sub
    Public Shared Sub GetMbrValue(ByVal Ps As CadLib.PointDouble(), ByRef mbr As CadLib.MBRVar)
        mbr = New MBRVar
        ' Nothing or an empty array gives an initialised box. Exactly two points are treated as a
        ' line and get the ±5 band instead of this loop.
        If Ps Is Nothing OrElse Ps.Length < 1 Then
            mbr.InitValue()
            Exit Sub
        End If
        If Ps.Length = 2 Then
            GetMbrValue(Ps(0), Ps(1), mbr)
            Exit Sub
        End If
        ' Comparisons use raw coordinates, but the stored bounds are CInt-rounded and then widened
        ' by 1 each way. (0.4,0), (3.6,2) and (1,5) give X -1..5 and Y -1..6.
        mbr.XMin = CInt(Ps(0).X)
        mbr.XMax = CInt(Ps(0).X)
        mbr.YMin = CInt(Ps(0).Y)
        mbr.YMax = CInt(Ps(0).Y)
        Dim i As Integer = 0
        For i = 1 To Ps.Length - 1
            If mbr.XMin > Ps(i).X Then mbr.XMin = CInt(Ps(i).X)
            If mbr.XMax < Ps(i).X Then mbr.XMax = CInt(Ps(i).X)
            If mbr.YMin > Ps(i).Y Then mbr.YMin = CInt(Ps(i).Y)
            If mbr.YMax < Ps(i).Y Then mbr.YMax = CInt(Ps(i).Y)
        Next
        mbr.XMax += 1 : mbr.XMin -= 1 : mbr.YMax += 1 : mbr.YMin -= 1
    End Sub
    '计算通过两点组成的线目标的 ply
    Public Shared Sub GetMbrValue(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal ply As Integer, ByRef mbr As CadLib.MBRVar)
        ' Same as the two-point overload, with the caller's ply in place of 5.
        Dim ps1(1), ps2(1) As PointDouble
        ps1(0) = pt1 : ps1(1) = pt2
        ps2(0) = pt1 : ps2(1) = pt2
        ComponentMath.MoveByCross(ps1(0), ps1(1), ply)
        ComponentMath.MoveByCross(ps2(0), ps2(1), -ply)
        GetMbrValue(ps1, ps2, mbr)
    End Sub
    '获取墙类第一个对象
    Public Shared Sub GetWallMbrValue(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef mbr As CadLib.MBRVar)
        '获取对象
        mbr = New MBRVar
        ' mbr stays a fresh MBRVar when the object isn't found or is neither a polyline nor an
        ' arc.
        Dim rec As GraphyRec = New GraphyRec
        Dim Obj As GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)
        If Obj Is Nothing Then Exit Sub
        ' ply is half the wall thickness for rec.type, rounded by CInt to the nearest even integer
        ' on ties. Thickness 15 gives 7.5 and then 8; thickness 25 gives 12.5 and then 12.
        Dim ply As Integer = CInt(DBOperationClass.GetWallPlyByType(rec.type) / 2)
        ' Only the polyline's first segment, ps(0) to ps(1), is banded by ±ply. An arc wall uses
        ' its object box and ignores ply.
        If TypeOf (Obj) Is PolyLineBlock Then
            Dim pt1, pt2 As PointDouble
            pt1 = CType(Obj, PolyLineBlock).ps(0)
            pt2 = CType(Obj, PolyLineBlock).ps(1)
            Dim ps1(1), ps2(1) As PointDouble
            ps1(0) = pt1 : ps1(1) = pt2
            ps2(0) = pt1 : ps2(1) = pt2
            ComponentMath.MoveByCross(ps1(0), ps1(1), ply)
            ComponentMath.MoveByCross(ps2(0), ps2(1), -ply)
            GetMbrValue(ps1, ps2, mbr)
        ElseIf TypeOf (Obj) Is ArcBlock Then
            Dim dblMbr As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(Obj)
            SetMbrByDblmbr(dblMbr, mbr)
        End If
    End Sub
    '获取墙面对象
    Public Shared Function GetWallAreaObj(ByVal CadObj As CadLib.CadCore, ByVal wfno As Integer, ByVal fid As Integer) As CadLib.GraphicsBlock
        '获取墙面中间线

        Dim Obj1 As GraphicsBlock = CadObj.GetObjValue(wfno, fid)
        ' Objects with the same fid are needed on layers wfno, wfno + 1 and wfno + 2. A missing
        ' object, or an empty end point on any of them, gives Nothing.
        If Obj1 Is Nothing Then Return Nothing
        Dim Spoint1, Epoint1 As PointDouble
        Spoint1 = New PointDouble
        Epoint1 = New PointDouble
        Obj1.GetBegEndPoint(Spoint1, Epoint1)
        If ComponentMath.IsPtDblNothing(Spoint1) Or ComponentMath.IsPtDblNothing(Epoint1) Then Return Nothing
        '获取墙面外边线第一段
        Dim Obj2 As GraphicsBlock = CadObj.GetObjValue(wfno + 1, fid)
        If Obj2 Is Nothing Then Return Nothing
        Dim Spoint2, Epoint2 As PointDouble
        Spoint2 = New PointDouble
        Epoint2 = New PointDouble
        Obj2.GetBegEndPoint(Spoint2, Epoint2)
        If ComponentMath.IsPtDblNothing(Spoint2) Or ComponentMath.IsPtDblNothing(Epoint2) Then Return Nothing
        '获取墙面外边线第二段
        Dim Obj3 As GraphicsBlock = CadObj.GetObjValue(wfno + 2, fid)
        If Obj3 Is Nothing Then Return Nothing
        Dim Spoint3, Epoint3 As PointDouble
        Spoint3 = New PointDouble
        Epoint3 = New PointDouble
        Obj3.GetBegEndPoint(Spoint3, Epoint3)
        If ComponentMath.IsPtDblNothing(Spoint3) Or ComponentMath.IsPtDblNothing(Epoint3) Then Return Nothing
        ' Obj2's type decides the outline, and Obj3 is taken to be of the same kind.
        If TypeOf (Obj2) Is PolyLineBlock Then
            '如果是线构成的墙面
            Dim ps(6) As PointDouble
            ' Closed ring Spoint2 → Epoint2 → Epoint1 → Epoint3 → Spoint3 → Spoint1 → Spoint2. It
            ' runs along one side, crosses through the end of the wfno line, runs back along the
            ' other side, and crosses through its start. ps(6) repeats ps(0) to close the ring.
            ps(0) = Spoint2
            ps(1) = Epoint2
            ps(2) = Epoint1
            ps(3) = Epoint3
            ps(4) = Spoint3
            ps(5) = Spoint1
            ps(6) = ps(0)
            Dim obj As GraphicsBlock = ConstructGraphy(ps)
            Return obj
        ElseIf TypeOf (Obj2) Is ArcBlock Then
            '如果是圆弧构成的墙面
            Dim Objs(3) As PolyLineBlock
            Dim Objs1(1) As ArcBlock
            ' For arc walls, four lines join each side arc's end points to the matching end of the
            ' wfno line, and the two arcs themselves form the curved sides.
            Objs(0) = ConstructGraphy(Spoint2, Spoint1)
            Objs(1) = ConstructGraphy(Spoint1, Spoint3)
            Objs(2) = ConstructGraphy(Epoint2, Epoint1)
            Objs(3) = ConstructGraphy(Epoint1, Epoint3)
            Objs1(0) = Obj2
            Objs1(1) = Obj3
            Dim obj As GraphicsBlock = ConstructGraphy(Objs, Objs1)
            Return obj
        End If
        ' Any other kind of side object gives Nothing.
        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike GetMbrValue, this keeps exact double bounds with no rounding or padding. Nothing or
    ''' an empty array gives an all-zero box.
    ''' </summary>
    Public Shared Sub SetDblMbr(ByVal ps As CadLib.PointDouble(), ByRef DblMbr As CadLib.MBRDoubleVar)
        If ps Is Nothing OrElse ps.Length < 1 Then
            DblMbr.XMax = 0
            DblMbr.XMin = 0
            DblMbr.YMax = 0
            DblMbr.YMin = 0
            Exit Sub
        End If
        DblMbr.XMin = ps(0).X
        DblMbr.XMax = ps(0).X
        DblMbr.YMin = ps(0).Y
        DblMbr.YMax = ps(0).Y
        Dim i As Integer = 0
        For i = 1 To ps.Length - 1
            If DblMbr.XMin > ps(i).X Then DblMbr.XMin = ps(i).X
            If DblMbr.XMax < ps(i).X Then DblMbr.XMax = ps(i).X
            If DblMbr.YMin > ps(i).Y Then DblMbr.YMin = ps(i).Y
            If DblMbr.YMax < ps(i).Y Then DblMbr.YMax = ps(i).Y
        Next
    End Sub
    '根据dbmbr设置mbr
    Public Shared Sub SetMbrByDblmbr(ByVal mbr As CadLib.MBRDoubleVar, ByRef outmbr As MBRVar)
        ' outmbr is always replaced and initialised first, so a Nothing input leaves that initial
        ' box.
        outmbr = New MBRVar
        outmbr.InitValue()
        If mbr Is Nothing Then Exit Sub
        ' After rounding to integers, a zero-width extent gets 5 units of padding across it and 1
        ' along it; otherwise padding is 1 all round. X 10.2..10.4 rounds to 10..10 and gives X
        ' 5..15. A single point takes the X branch.
        If CInt(mbr.XMax) = CInt(mbr.XMin) Or CInt(mbr.YMin) = CInt(mbr.YMax) Then
            If CInt(mbr.XMax) = CInt(mbr.XMin) Then
                outmbr.XMax = CInt(mbr.XMax) + 5
                outmbr.XMin = CInt(mbr.XMin) - 5
                outmbr.YMax = CInt(mbr.YMax) + 1
                outmbr.YMin = CInt(mbr.YMin) - 1
            Else
                outmbr.XMax = CInt(mbr.XMax) + 1
                outmbr.XMin = CInt(mbr.XMin) - 1
                outmbr.YMax = CInt(mbr.YMax) + 5
                outmbr.YMin = CInt(mbr.YMin) - 5
            End If
        Else
            outmbr.XMax = CInt(mbr.XMax) + 1
            outmbr.XMin = CInt(mbr.XMin) - 1
            outmbr.YMax = CInt(mbr.YMax) + 1
            outmbr.YMin = CInt(mbr.YMin) - 1
        End If
    End Sub
    '设置合并目标的mbr
    Public Shared Sub SetUnionDblMbr(ByRef unionObj As CadLib.UnionBlock)
        Dim DblMbr As MBRDoubleVar = New MBRDoubleVar
        ' Inverted starting extremes let the first counted piece set every bound. Only polyline
        ' and arc pieces count, while Nothing and nested unions are skipped. If none count, the
        ' box stays inverted, with XMin above XMax.
        DblMbr.XMin = Double.MaxValue
        DblMbr.YMin = Double.MaxValue
        DblMbr.XMax = Double.MinValue
        DblMbr.YMax = Double.MinValue
        For Each Obj As CadLib.GraphicsBlock In unionObj.data
            If Obj Is Nothing Then
                Continue For
            ElseIf TypeOf (Obj) Is PolyLineBlock Or TypeOf (Obj) Is ArcBlock Then
                If DblMbr.XMin > Obj.DblMbr.XMin Then DblMbr.XMin = Obj.DblMbr.XMin
                If DblMbr.XMax < Obj.DblMbr.XMax Then DblMbr.XMax = Obj.DblMbr.XMax
                If DblMbr.YMin > Obj.DblMbr.YMin Then DblMbr.YMin = Obj.DblMbr.YMin
                If DblMbr.YMax < Obj.DblMbr.YMax Then DblMbr.YMax = Obj.DblMbr.YMax
            End If
        Next
        unionObj.DblMbr = DblMbr
    End Sub
    '构造圆弧对象
    Public Shared Function ConstructGraphy(ByVal OrignPt As PointDouble, ByVal Radius As Double, ByVal StartAng As Double, ByVal EndAng As Double) As CadLib.GraphicsBlock
        ' Returns Nothing for an empty centre or a non-positive radius. StartAng and EndAng arrive
        ' mirrored (360 minus the real angle), and the stored angles mirror them back.
        If ComponentMath.IsPtDblNothing(OrignPt) OrElse Radius <= 0 Then Return Nothing
        Dim arc As ArcBlock = New ArcBlock
        '互换角度大小
        If EndAng < StartAng Then
            ' Adding a turn keeps the sweep positive when the range wraps. Mirrored (330, 60)
            ' becomes (330, 420), and the arc gets StartAng -60 and EndAng 30, which is the real
            ' range 300→30.
            EndAng = EndAng + 360
        End If
        arc.StartAng = 360 - EndAng
        arc.EndAng = 360 - StartAng
        ' The box is the full circle's square whatever the sweep; the rest of this class derives
        ' centre and radius from DblMbr through GetOriginPtByMbr and GetRadiusByMbr.
        arc.DblMbr.XMin = OrignPt.X - Radius
        arc.DblMbr.YMin = OrignPt.Y - Radius
        arc.DblMbr.XMax = OrignPt.X + Radius
        arc.DblMbr.YMax = OrignPt.Y + Radius
        Return arc
    End Function

End Class
