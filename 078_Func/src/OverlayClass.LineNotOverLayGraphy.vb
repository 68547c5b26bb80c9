' Decides how two line-like CAD entities relate, and cuts a source polyline at its crossings with
' a target entity so that only the wanted pieces remain. SrcObjContainDesObj checks whether two
' two-point polylines, or two arcs, lie on each other within half the tolerance. GetOverLineArc
' and GetNotOverLineArc pick a routine by the source entity's type. An ellipse source is handled
' as two half arcs, and their results are appended to ArcObjs. LineNotOverLayGraphy splits each
' source segment at its crossings and tests each piece's midpoint against the target. Results come
' back through ByRef arrays that grow one or two slots at a time.
Imports CadLib
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Class OverlayClass

    ''' <summary>
    ''' 捕捉两个普通实体是否可以进行求极值
    ''' </summary>
    ''' <param name="Srcobj">源物体</param>
    ''' <param name="Ply">距离容差</param>
    ''' <param name="DesObj">目的物体</param>
    ''' <returns>true  可以求极值, false 不可以求极值</returns>
    Public Shared Function SrcObjContainDesObj(ByVal Srcobj As GraphicsBlock, ByVal Ply As Integer, ByVal DesObj As GraphicsBlock) As Boolean
        ' Only ps(0) and ps(1) of each polyline are read, so a polyline with more vertices is
        ' judged by its first segment alone.
        If TypeOf Srcobj Is PolyLineBlock AndAlso TypeOf DesObj Is PolyLineBlock Then
            Dim Ps1 As PointDouble = CType(Srcobj, PolyLineBlock).ps(0)
            Dim Pe1 As PointDouble = CType(Srcobj, PolyLineBlock).ps(1)
            Dim Ps2 As PointDouble = CType(DesObj, PolyLineBlock).ps(0)
            Dim Pe2 As PointDouble = CType(DesObj, PolyLineBlock).ps(1)
            If ComponentMath.IsParallel(Ps1, Pe1, Ps2, Pe2) Then
                ' Both sides are rounded with CInt, which rounds half to even: Ply = 5 gives
                ' CInt(2.5) = 2 and Ply = 3 gives CInt(1.5) = 2, so a perpendicular distance of 2
                ' still passes in both cases.
                Dim Dist As Integer = CInt(ComponentMath.GetPtToLine(Ps1, Pe1, Ps2))
                If Dist > CInt(Ply / 2) Then
                    Return False
                End If
                ' Both ends of the target are projected onto the source line. The target counts as
                ' contained only when IsBreakLine accepts both projected points against the source
                ' segment.
                Dim N1 As PointDouble = ComponentMath.NormalLineInterSect(Ps2, Ps1, Pe1)
                Dim N2 As PointDouble = ComponentMath.NormalLineInterSect(Pe2, Ps1, Pe1)
                If ComponentMath.IsBreakLine(Ps1, Pe1, N1) AndAlso ComponentMath.IsBreakLine(Ps1, Pe1, N2) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        ElseIf TypeOf Srcobj Is ArcBlock AndAlso TypeOf DesObj Is ArcBlock Then
            ' Radii are derived from each arc's bounding rectangle and must differ by less than
            ' 0.1 before the centres are compared.
            If Math.Abs(ComponentMath.GetRadiusByMbr(CType(Srcobj, ArcBlock).DblMbr) - ComponentMath.GetRadiusByMbr(CType(DesObj, ArcBlock).DblMbr)) < 0.1 Then
                Dim CenterPt1 As PointDouble = ComponentMath.GetOriginPtByMbr(Srcobj.DblMbr)
                Dim CenterPt2 As PointDouble = ComponentMath.GetOriginPtByMbr(DesObj.DblMbr)
                ' Unlike the line case, this distance is compared unrounded against Ply / 2.
                If ComponentMath.CalcDistance(CenterPt1, CenterPt2) < Ply / 2 Then
                    Dim ArcPs1 As PointDouble, ArcPs2 As PointDouble
                    Dim ArcPe1 As PointDouble, ArcPe2 As PointDouble
                    ComponentMath.GetBegEndPt(Srcobj, ArcPs1, ArcPe1)
                    ComponentMath.GetBegEndPt(DesObj, ArcPs2, ArcPe2)

                    ' Each stored angle becomes 360 minus itself, and the converted end angle is
                    ' passed first to GetArcAngle, the same convention the arc helpers use further
                    ' down.
                    Dim EndAng1 As Double = 360 - CType(Srcobj, ArcBlock).EndAng
                    Dim StartAng1 As Double = 360 - CType(Srcobj, ArcBlock).StartAng
                    Dim EndAng2 As Double = 360 - CType(DesObj, ArcBlock).EndAng
                    Dim StartAng2 As Double = 360 - CType(DesObj, ArcBlock).StartAng

                    Dim Ang1 As Double, Ang2 As Double
                    Ang1 = ComponentMath.GetArcAngle(EndAng1, StartAng1)
                    Ang2 = ComponentMath.GetArcAngle(EndAng2, StartAng2)
                    ' The source sweep must be larger than the target sweep, and also larger than
                    ' the sweep measured from its own converted end angle to each target end. Only
                    ' then is the target taken as lying inside the source arc.
                    If Ang1 > Ang2 Then
                        If Ang1 > ComponentMath.GetArcAngle(EndAng1, EndAng2) And Ang1 > ComponentMath.GetArcAngle(EndAng1, StartAng2) Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If


                Else
                    Return False
                End If

            Else
                Return False
            End If


        Else
            Return False
        End If


    End Function
    ''' <summary>
    ''' 获取依靠线物体压盖线物体的部分线物体列表
    ''' </summary>
    ''' <param name="obj1">依靠线物体</param>
    ''' <param name="mbr1">物体obj1的MBR</param>
    ''' <param name="obj2">被压盖的线物体</param>
    ''' <param name="mbr2">物体obj2的MBR</param>
    ''' <param name="mbrcol2">被压盖线物体obj2的MBR包含的全部图元的集合</param>
    ''' <param name="path2">把被压盖线物体拆分成点做出path的点集合</param>
    Public Shared Sub GetOverLineArc(ByVal obj1 As GraphicsBlock, ByVal mbr1 As MBRDoubleVar, _
                                     ByVal mbrcol1 As Collection, _
            ByVal obj2 As GraphicsBlock, ByVal mbr2 As MBRDoubleVar, ByVal mbrcol2 As Collection, _
            ByVal path2 As GraphicsPath, ByRef LineObjs() As PolyLineBlock, ByRef ArcObjs() As ArcBlock, ByVal IsLineOver As Boolean)
        ' Polyline and union sources can fill both output arrays, while an arc source only
        ' receives ArcObjs. LineObjs is left as the caller passed it for arc and ellipse sources.
        If TypeOf obj1 Is PolyLineBlock Then
            LineOverLayGraphy(CType(obj1, PolyLineBlock), mbr1, mbrcol1, obj2, mbr2, mbrcol2, path2, IsLineOver, LineObjs, ArcObjs)
        ElseIf TypeOf obj1 Is UnionBlock Then
            UnionOverLayGraphy(CType(obj1, UnionBlock), mbr1, mbrcol1, obj2, mbr2, mbrcol2, path2, IsLineOver, LineObjs, ArcObjs)
        ElseIf TypeOf obj1 Is ArcBlock Then
            ArcOverLayGraphy(CType(obj1, ArcBlock), mbr1, mbrcol1, obj2, mbr2, mbrcol2, path2, IsLineOver, ArcObjs)
        ElseIf TypeOf obj1 Is EllipseBlock Then
            ' The ellipse is treated as a circle whose centre and radius come from its bounding
            ' rectangle. It is rebuilt as a 0–180 arc and a 180–360 arc, and each half runs
            ' through ArcOverLayGraphy on its own.
            Dim Center As PointDouble = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
            Dim Radius As Double = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
            Dim ArcObj As ArcBlock = CType(LayerObjectClass.ConstructGraphy(Center, Radius, 0, 180), ArcBlock)
            Dim ArcObj1 As ArcBlock = CType(LayerObjectClass.ConstructGraphy(Center, Radius, 180, 360), ArcBlock)
            Dim ArcObjs2() As ArcBlock = Nothing
            Dim ArcObjs3() As ArcBlock = Nothing
            ArcOverLayGraphy(ArcObj, mbr1, mbrcol1, obj2, mbr2, mbrcol2, path2, IsLineOver, ArcObjs2)
            ArcOverLayGraphy(ArcObj1, mbr1, mbrcol1, obj2, mbr2, mbrcol2, path2, IsLineOver, ArcObjs3)
            ' Results from both halves are appended, not assigned, so anything already in ArcObjs
            ' is kept ahead of them.
            If Not ArcObjs2 Is Nothing Then
                For i As Integer = 0 To ArcObjs2.Length - 1
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ' ReDim Preserve to the old Length raises the upper bound by one, so the
                        ' new last slot receives the next arc.
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    ArcObjs(ArcObjs.Length - 1) = ArcObjs2(i)
                Next
            End If

            If Not ArcObjs3 Is Nothing Then
                For i As Integer = 0 To ArcObjs3.Length - 1
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    ArcObjs(ArcObjs.Length - 1) = ArcObjs3(i)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' 获取依靠线物体不压盖线物体的部分线物体列表
    ''' </summary>
    ''' <param name="obj1">依靠线物体</param>
    ''' <param name="obj2">被压盖的线物体</param>
    ''' <param name="path2">把被压盖线物体拆分成点做出path的点集合</param>
    Public Shared Sub GetNotOverLineArc(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock, _
            ByVal path2 As GraphicsPath, ByRef LineObjs() As PolyLineBlock, ByRef ArcObjs() As ArcBlock, ByVal IsLineOver As Boolean)
        ' There is no ellipse branch here; for any type other than these three, both output arrays
        ' stay as passed.
        If TypeOf obj1 Is PolyLineBlock Then
            LineNotOverLayGraphy(CType(obj1, PolyLineBlock), obj2, path2, IsLineOver, LineObjs, ArcObjs)
        ElseIf TypeOf obj1 Is UnionBlock Then
            UnionNotOverLayGraphy(CType(obj1, UnionBlock), obj2, path2, IsLineOver, LineObjs, ArcObjs)
        ElseIf TypeOf obj1 Is ArcBlock Then
            ArcNotOverLayGraphy(CType(obj1, ArcBlock), obj2, path2, IsLineOver, ArcObjs)
        End If
    End Sub

    ''' <summary>
    ''' 获取线物体结合关系线物体
    ''' </summary>
    ''' <param name="LineObj">线物体</param>
    ''' <param name="Areaobj">面物体</param>
    ''' <param name="Path">面物体所拆分的path</param>
    ''' <param name="IsLineOver">是否生成压盖部分</param>
    ''' <param name="LineObjs">返回线物体结合部分的线物体集合</param>
    ''' <param name="ArcObjs">返回线物体结合部分的弧段物体集合</param>
    Public Shared Sub LineNotOverLayGraphy(ByVal LineObj As PolyLineBlock, ByVal Areaobj As GraphicsBlock, _
            ByVal Path As GraphicsPath, ByVal IsLineOver As Boolean, _
            ByRef LineObjs() As PolyLineBlock, ByRef ArcObjs() As ArcBlock)
        '没有被覆盖物体
        If Areaobj Is Nothing Then Exit Sub
        ' The outputs are cleared only after the Nothing check, so a missing target leaves the
        ' caller's arrays unchanged.
        LineObjs = Nothing
        ArcObjs = Nothing
        '取源物体的点集
        Dim Srcps() As PointDouble = LineObj.ps
        If Srcps Is Nothing Then Exit Sub
        If TypeOf Areaobj Is PolyLineBlock Then
            '取目标物体的点集
            Dim desps() As PointDouble = CType(Areaobj, PolyLineBlock).ps
            If desps Is Nothing Then Exit Sub
            For i As Integer = 0 To Srcps.Length - 2    '确定获取源物体的线段
                '当前线段与目标线段的交点
                Dim Ps(1) As PointDouble
                Ps(0) = Srcps(i)
                Ps(1) = Srcps(i + 1)
                For j As Integer = 0 To desps.Length - 2    '确定获取目标物体的线段
                    ' Each target segment is tested against the current source segment, and
                    ' IsPtDblNothing marks a pair with no crossing.
                    Dim N As PointDouble = ComponentMath.GetTowLineIntersecPt(Srcps(i), Srcps(i + 1), desps(j), desps(j + 1))
                    If ComponentMath.IsPtDblNothing(N) Then
                        Continue For
                    Else
                        If ComponentMath.IsSamePoint(N, Ps(0)) Or ComponentMath.IsSamePoint(N, Ps(1)) Then Continue For
                        ReDim Preserve Ps(UBound(Ps) + 1)
                        Ps(UBound(Ps)) = N
                    End If
                Next
                '排序
                OrderLine(Ps, Srcps(i), Srcps(i + 1))
                If Ps Is Nothing Then Continue For
                Dim pp As PointF
                Dim pptemp() As PointDouble = Nothing
                For k As Integer = 0 To Ps.Length - 2
                    ' The X and Y sums are converted to Single before halving, so for example
                    ' (0,0) and (10,4) give midpoint (5,2). Very large coordinates lose precision
                    ' here.
                    pp.X = CType(Ps(k).X + Ps(k + 1).X, Single) / 2
                    pp.Y = CType(Ps(k).Y + Ps(k + 1).Y, Single) / 2
                    ' A midpoint on the target's outline keeps its piece only when IsLineOver is
                    ' set. Otherwise a midpoint inside the target path drops the piece and one
                    ' outside keeps it.
                    If IsOnObjPath(Areaobj, New PointDouble(pp.X, pp.Y)) Then
                        If IsLineOver Then
                        Else
                            Continue For
                        End If
                    Else
                        If Path.IsVisible(pp) Then
                            Continue For
                        End If
                    End If
                    ' pptemp stores kept pieces as start/end pairs. The first ReDim gives two
                    ' slots, and each later one adds two, for example raising the upper bound from
                    ' 1 to 3.
                    If pptemp Is Nothing Then
                        ReDim pptemp(1)
                    Else
                        ReDim Preserve pptemp(UBound(pptemp) + 2)
                    End If
                    pptemp(UBound(pptemp) - 1) = Ps(k)
                    pptemp(UBound(pptemp)) = Ps(k + 1)
                Next
                If pptemp Is Nothing Then Continue For
                Dim ptTempLines() As PointDouble = Nothing
                ' UnionLine's output is read two points at a time, so each pair it returns becomes
                ' one new segment.
                UnionLine(pptemp, ptTempLines)
                For k As Integer = 0 To ptTempLines.Length - 1 Step 2
                    If LineObjs Is Nothing Then
                        ReDim LineObjs(0)
                    Else
                        ReDim Preserve LineObjs(UBound(LineObjs) + 1)
                    End If
                    ' Every pair becomes a new two-point PolyLineBlock appended to LineObjs, so
                    ' one source segment can yield several output lines.
                    LineObjs(UBound(LineObjs)) = CType(LayerObjectClass.ConstructGraphy(ptTempLines(k), ptTempLines(k + 1)), PolyLineBlock)
                Next
            Next
        ElseIf TypeOf Areaobj Is UnionBlock Then
            ' Same split-and-classify pass as above, but the crossings are collected from every
            ' member of the union.
            For i As Integer = 0 To Srcps.Length - 2 '确定获取源物体的线段
                Dim Ps(1) As PointDouble
                Ps(0) = Srcps(i)
                Ps(1) = Srcps(i + 1)
                Dim crossGraph As GraphicsBlock = Nothing
                ' UnionBlock.data is indexed from 1, as a VB Collection is.
                For UnionIndex As Integer = 1 To CType(Areaobj, UnionBlock).data.Count
                    crossGraph = CType(CType(Areaobj, UnionBlock).data(UnionIndex), GraphicsBlock)
                    ' A member polyline is cut using only its first two points. Any member that is
                    ' not a PolyLineBlock is cast to ArcBlock, so another type raises
                    ' InvalidCastException.
                    If TypeOf crossGraph Is PolyLineBlock Then  '线段
                        Dim N As PointDouble = ComponentMath.GetTowLineIntersecPt(Srcps(i), Srcps(i + 1), CType(crossGraph, PolyLineBlock).ps(0), CType(crossGraph, PolyLineBlock).ps(1))
                        If ComponentMath.IsPtDblNothing(N) Then
                            Continue For
                        Else
                            If ComponentMath.IsSamePoint(N, Ps(0)) Or ComponentMath.IsSamePoint(N, Ps(1)) Then Continue For
                            ReDim Preserve Ps(UBound(Ps) + 1)
                            Ps(UBound(Ps)) = N
                        End If
                    Else
                        Dim centerPt As PointDouble = ComponentMath.GetOriginPtByMbr(crossGraph.DblMbr)
                        Dim Radius As Double = ComponentMath.GetRadiusByMbr(crossGraph.DblMbr)
                        Dim EndAng As Double = 360 - CType(crossGraph, ArcBlock).EndAng
                        Dim StartAng As Double = 360 - CType(crossGraph, ArcBlock).StartAng
                        Dim Arr() As PointDouble = Nothing
                        ComponentMath.GetArcLineIntersectPt(Srcps(i), Srcps(i + 1), centerPt, Radius, EndAng, StartAng, Arr)
                        ' The arc routine must report at least two points; otherwise this member
                        ' adds no crossings.
                        If Arr Is Nothing OrElse Arr.Length < 2 Then Continue For '获取弧段与线段的交点，小于2的话表示弧段与线段的交点不在弧段上
                        For J As Integer = 0 To Arr.Length - 1
                            '如果弧段交点在当前弧段上
                            If ComponentMath.IsBreakArc(centerPt, Radius, 360 - CType(crossGraph, ArcBlock).EndAng, 360 - CType(crossGraph, ArcBlock).StartAng, Arr(J)) Then
                                If ComponentMath.IsBreakLine(Srcps(i), Srcps(i + 1), Arr(J)) Then '如果交点在线段上，添加该交点
                                    If ComponentMath.IsSamePoint(Arr(J), Ps(0)) Or ComponentMath.IsSamePoint(Arr(J), Ps(1)) Then Continue For
                                    ReDim Preserve Ps(UBound(Ps) + 1)
                                    Ps(UBound(Ps)) = Arr(J)
                                End If
                            End If
                        Next
                    End If
                Next
                ' From here on, sorting, midpoint classification and output building match the
                ' polyline-target branch.
                OrderLine(Ps, Srcps(i), Srcps(i + 1))
                If Ps Is Nothing Then Continue For
                Dim pp As PointF
                Dim pptemp() As PointDouble = Nothing
                For k As Integer = 0 To Ps.Length - 2
                    pp.X = CType(Ps(k).X + Ps(k + 1).X, Single) / 2
                    pp.Y = CType(Ps(k).Y + Ps(k + 1).Y, Single) / 2
                    ' The outline test uses the whole union, so a midpoint on any member's outline
                    ' counts as on the target.
                    If IsOnObjPath(Areaobj, New PointDouble(pp.X, pp.Y)) Then
                        If IsLineOver Then
                        Else
                            Continue For
                        End If
                    Else
                        If Path.IsVisible(pp) Then
                            Continue For
                        End If
                    End If
                    If pptemp Is Nothing Then
                        ReDim pptemp(1)
                    Else
                        ReDim Preserve pptemp(UBound(pptemp) + 2)
                    End If
                    pptemp(UBound(pptemp) - 1) = Ps(k)
                    pptemp(UBound(pptemp)) = Ps(k + 1)
                Next
                If pptemp Is Nothing Then Continue For
                Dim ptTempLines() As PointDouble = Nothing
                UnionLine(pptemp, ptTempLines)
                For k As Integer = 0 To ptTempLines.Length - 1 Step 2
                    If LineObjs Is Nothing Then
                        ReDim LineObjs(0)
                    Else
                        ReDim Preserve LineObjs(UBound(LineObjs) + 1)
                    End If
                    LineObjs(UBound(LineObjs)) = CType(LayerObjectClass.ConstructGraphy(ptTempLines(k), ptTempLines(k + 1)), PolyLineBlock)
                Next
            Next
        ElseIf TypeOf Areaobj Is ArcBlock Then
            '取目标物体的点集
            Dim CenterPt As PointDouble = ComponentMath.GetOriginPtByMbr(Areaobj.DblMbr)
            Dim Radius As Double = ComponentMath.GetRadiusByMbr(Areaobj.DblMbr)
            Dim EndAng As Double = 360 - CType(Areaobj, ArcBlock).EndAng
            Dim StartAng As Double = 360 - CType(Areaobj, ArcBlock).StartAng
            For i As Integer = 0 To Srcps.Length - 2    '确定获取源物体的线段
                '当前线段与目标线段的交点
                Dim Ps(1) As PointDouble
                Ps(0) = Srcps(i)
                Ps(1) = Srcps(i + 1)
                Dim Arr() As PointDouble = Nothing
                ' The end angle is passed before the start angle, as in the union branch.
                ComponentMath.GetArcLineIntersectPt(Srcps(i), Srcps(i + 1), CenterPt, Radius, EndAng, StartAng, Arr)    '获取弧段与线段的交点
                If Arr Is Nothing OrElse Arr.Length < 2 Then Continue For '获取弧段与线段的交点，小于2的话表示弧段与线段的交点不在弧段上
                For J As Integer = 0 To Arr.Length - 1
                    '如果弧段交点在当前弧段上
                    If ComponentMath.IsBreakArc(CenterPt, Radius, 360 - CType(Areaobj, ArcBlock).EndAng, 360 - CType(Areaobj, ArcBlock).StartAng, Arr(J)) Then
                        ' A crossing must lie on the arc span and on this source segment, and must
                        ' not equal either endpoint, before it can cut the segment.
                        If ComponentMath.IsBreakLine(Srcps(i), Srcps(i + 1), Arr(J)) Then '如果交点在线段上，添加该交点
                            If ComponentMath.IsSamePoint(Arr(J), Ps(0)) Or ComponentMath.IsSamePoint(Arr(J), Ps(1)) Then Continue For
                            ReDim Preserve Ps(UBound(Ps) + 1)
                            Ps(UBound(Ps)) = Arr(J)
                        End If
                    End If
                Next
                ' After sorting, the points between the segment's ends mark where the line enters
                ' and leaves the arc.
                OrderLine(Ps, Srcps(i), Srcps(i + 1))    '对当前线段上面的交点排序
                If Ps Is Nothing Then Continue For
                Dim pp As PointF
                Dim pptemp() As PointDouble = Nothing
                For k As Integer = 0 To Ps.Length - 2
                    pp.X = CType(Ps(k).X + Ps(k + 1).X, Single) / 2
                    pp.Y = CType(Ps(k).Y + Ps(k + 1).Y, Single) / 2
                    ' Arc targets use the same rule: pieces on the arc are kept only with
                    ' IsLineOver, pieces inside Path are dropped, and the rest are kept.
                    If IsOnObjPath(Areaobj, New PointDouble(pp.X, pp.Y)) Then
                        If IsLineOver Then
                        Else
                            Continue For
                        End If
                    Else
                        If Path.IsVisible(pp) Then
                            Continue For
                        End If
                    End If
                    If pptemp Is Nothing Then
                        ReDim pptemp(1)
                    Else
                        ReDim Preserve pptemp(UBound(pptemp) + 2)
                    End If
                    pptemp(UBound(pptemp) - 1) = Ps(k)
                    pptemp(UBound(pptemp)) = Ps(k + 1)
                Next
                If pptemp Is Nothing Then Continue For
                Dim ptTempLines() As PointDouble = Nothing
                UnionLine(pptemp, ptTempLines)
                ' Each point pair from UnionLine is turned into one two-point line and appended to
                ' LineObjs.
                For k As Integer = 0 To ptTempLines.Length - 1 Step 2
                    If LineObjs Is Nothing Then
                        ReDim LineObjs(0)
                    Else
                        ReDim Preserve LineObjs(UBound(LineObjs) + 1)
                    End If
                    LineObjs(UBound(LineObjs)) = CType(LayerObjectClass.ConstructGraphy(ptTempLines(k), ptTempLines(k + 1)), PolyLineBlock)
                Next
            Next
        End If

    End Sub

   
End Class
