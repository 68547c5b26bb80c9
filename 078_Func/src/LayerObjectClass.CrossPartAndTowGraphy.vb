' Builds derived geometry from CAD graphics blocks: a copy of grouped objects shifted along a
' direction, the common piece or overlap length of two parallel segments or two arcs, a union
' built from picked points, and the intersection or outer corner point of two objects. Every
' method is shared and keeps no state between calls. Most results are new blocks made through
' ConstructGraphy, but moved text blocks and fully covered arcs are the input instances
' themselves. Each angle read from an ArcBlock is turned into 360 minus the stored value and
' passed end first, so every ComponentMath helper and ConstructGraphy receives arcs in that one
' form.
Imports CadLib
Partial Public Class LayerObjectClass
    ''' <summary>
    ''' 对象根据矢量距离平行移动
    ''' </summary>
    ''' <param name="Movedist">距离</param>
    ''' <param name="MoveAngle">角度垂直距离</param>
    Public Shared Sub GetMoveObj(ByVal Data As Collection, ByVal Movedist As Double, ByVal MoveAngle As Double,
                                 ByRef MoveData As Collection)

        ' A missing or empty input returns without touching MoveData, so the caller's ByRef
        ' collection keeps whatever it held before.
        If Data Is Nothing Then Exit Sub
        If Data.Count = 0 Then Exit Sub
        ' MoveData gets one inner collection for each non-null group of Data, in the same order. A
        ' null group is skipped and adds nothing, so after it the positions in MoveData no longer
        ' match those in Data.
        MoveData = New Collection

        Dim obj2 As GraphicsBlock
        Dim i As Integer
        i = 0
        For n As Integer = 1 To Data.Count
            Dim DataCol As New Collection
            Dim obl As Collection = Data.Item(n)
            If obl Is Nothing Then Continue For

            ' Each member is rebuilt according to its type. A member that is none of the five
            ' handled types is left out of DataCol, so a moved group can hold fewer objects than
            ' its source.
            For k = 1 To obl.Count
                Dim obj1 As GraphicsBlock = obl.Item(k)
                If TypeOf obj1 Is PolyLineBlock Then
                    ' Every vertex is pushed the same distance along MoveAngle by GetExtendPt, so
                    ' the polyline keeps its shape. The copy then takes the pattern, pen and
                    ' object codes of the source.
                    Dim Ps(CType(obj1, PolyLineBlock).ps.Length - 1) As PointDouble
                    For i = 0 To CType(obj1, PolyLineBlock).ps.Length - 1
                        Ps(i) = ComponentMath.GetExtendPt(CType(obj1, PolyLineBlock).ps(i), MoveAngle, Movedist)
                    Next
                    obj2 = LayerObjectClass.ConstructGraphy(Ps)
                    obj2.PatternCode = obj1.PatternCode
                    obj2.PenCode = obj1.PenCode
                    obj2.ObjCode = obj1.ObjCode
                    DataCol.Add(obj2)
                ElseIf TypeOf obj1 Is ArcBlock Then
                    Dim ArcOPt As PointDouble = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                    Dim Radius As Double = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                    Dim StartAng As Double
                    Dim EndAng As Double
                    ' The stored angles are mirrored as 360 minus the value and passed end first.
                    ' For StartAng 30 and EndAng 90 the new arc gets 270, then 330. Only the
                    ' centre, taken from the bounding rectangle, is moved; the radius is kept.
                    EndAng = 360 - CType(obj1, ArcBlock).EndAng
                    StartAng = 360 - CType(obj1, ArcBlock).StartAng
                    ArcOPt = ComponentMath.GetExtendPt(ArcOPt, MoveAngle, Movedist)
                    obj2 = LayerObjectClass.ConstructGraphy(ArcOPt, Radius, EndAng, StartAng)
                    obj2.PatternCode = obj1.PatternCode
                    obj2.PenCode = obj1.PenCode
                    obj2.ObjCode = obj1.ObjCode
                    DataCol.Add(obj2)
                ElseIf TypeOf obj1 Is EllipseBlock Then
                    ' An ellipse block is rebuilt as a circle from the centre and radius of its
                    ' bounding rectangle, and is moved by its centre.
                    Dim CiecleOPt As PointDouble = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                    Dim Radius As Double = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                    CiecleOPt = ComponentMath.GetExtendPt(CiecleOPt, MoveAngle, Movedist)
                    obj2 = LayerObjectClass.ConstructGraphy(CiecleOPt, Radius)
                    obj2.PatternCode = obj1.PatternCode
                    obj2.PenCode = obj1.PenCode
                    obj2.ObjCode = obj1.ObjCode
                    DataCol.Add(obj2)
                ElseIf TypeOf obj1 Is UnionBlock Then
                    Dim SubObj2 As GraphicsBlock = Nothing
                    Dim SubObj1 As GraphicsBlock
                    ' A union's members are moved one by one into a new UnionBlock. Sub-polylines
                    ' and sub-arcs become new objects without copied codes, and members of any
                    ' other type are dropped from the new union.
                    Dim aUnionBlock As UnionBlock = New UnionBlock
                    Dim l As Integer
                    For l = 1 To CType(obj1, UnionBlock).data.Count
                        SubObj1 = CType(obj1, UnionBlock).data.Item(l)
                        If TypeOf SubObj1 Is PolyLineBlock Then
                            Dim Ps(CType(SubObj1, PolyLineBlock).ps.Length - 1) As PointDouble
                            For i = 0 To CType(SubObj1, PolyLineBlock).ps.Length - 1
                                Ps(i) = ComponentMath.GetExtendPt(CType(SubObj1, PolyLineBlock).ps(i), MoveAngle, Movedist)
                            Next
                            SubObj2 = LayerObjectClass.ConstructGraphy(Ps)
                            aUnionBlock.data.Add(SubObj2)
                        ElseIf TypeOf SubObj1 Is ArcBlock Then
                            Dim ArcOPt As PointDouble = ComponentMath.GetOriginPtByMbr(SubObj1.DblMbr)
                            Dim Radius As Double = ComponentMath.GetRadiusByMbr(SubObj1.DblMbr)
                            Dim StartAng As Double
                            Dim EndAng As Double
                            EndAng = 360 - CType(SubObj1, ArcBlock).EndAng
                            StartAng = 360 - CType(SubObj1, ArcBlock).StartAng
                            ArcOPt = ComponentMath.GetExtendPt(ArcOPt, MoveAngle, Movedist)
                            SubObj2 = LayerObjectClass.ConstructGraphy(ArcOPt, Radius, EndAng, StartAng)
                            aUnionBlock.data.Add(SubObj2)
                        ElseIf TypeOf SubObj1 Is TextObjectBlock Then
                            ' Text inside a union is shifted in place, and that same instance is
                            ' added to the new union, so the text in the source union moves too.
                            Dim ps As PointDouble
                            With ps
                                .X = CType(SubObj1, TextObjectBlock).X
                                .Y = CType(SubObj1, TextObjectBlock).Y
                            End With
                            ps = ComponentMath.GetExtendPt(ps, MoveAngle, Movedist)
                            With ps
                                CType(SubObj1, TextObjectBlock).X = .X
                                CType(SubObj1, TextObjectBlock).Y = .Y
                            End With
                            aUnionBlock.data.Add(SubObj1)
                        End If
                    Next
                    obj2 = aUnionBlock
                    obj2.PatternCode = obj1.PatternCode
                    obj2.PenCode = obj1.PenCode
                    obj2.ObjCode = obj1.ObjCode
                    DataCol.Add(obj2)
                ElseIf TypeOf obj1 Is TextObjectBlock Then
                    Dim ps As PointDouble
                    With ps
                        .X = CType(obj1, TextObjectBlock).X
                        .Y = CType(obj1, TextObjectBlock).Y
                    End With
                    ps = ComponentMath.GetExtendPt(ps, MoveAngle, Movedist)
                    With ps
                        CType(obj1, TextObjectBlock).X = .X
                        CType(obj1, TextObjectBlock).Y = .Y
                    End With
                    ' A top-level text block is also moved in place and reused as the output
                    ' object, so Data and MoveData share it and its codes need no copying.
                    obj2 = obj1
                    DataCol.Add(obj2)
                End If
            Next
            ' The group is added even when none of its members was handled, so an empty DataCol
            ' still takes its place in MoveData.
            MoveData.Add(DataCol)
        Next
    End Sub
    ''' <summary>
    ''' Returns the piece that two parallel segments or two arcs have in common. It returns Nothing
    ''' when they fail the parallel or containment test, do not overlap, or overlap by a length that
    ''' rounds to zero. Only polyline with polyline and arc with arc are handled; mixed or other
    ''' types return Nothing.
    ''' </summary>
    Public Shared Function GetCrossPartObj(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As GraphicsBlock
        Dim ps1 As PointDouble
        Dim ps2 As PointDouble
        Dim ps3 As PointDouble
        Dim ps4 As PointDouble

        If obj1 Is Nothing Or obj2 Is Nothing Then Return Nothing
        If TypeOf obj1 Is PolyLineBlock Then
            If TypeOf obj2 Is PolyLineBlock Then
                ' Only the first two vertices of each polyline are read, so a polyline with more
                ' points is judged by its first segment alone. One with fewer than two points
                ' fails on the index.
                ps1 = CType(obj1, PolyLineBlock).ps(0)
                ps2 = CType(obj1, PolyLineBlock).ps(1)
                ps3 = CType(obj2, PolyLineBlock).ps(0)
                ps4 = CType(obj2, PolyLineBlock).ps(1)
                If Not ComponentMath.IsParallel(ps1, ps2, ps3, ps4) Then Return Nothing
                ' The branches test which end points IsBreakLine accepts against the other
                ' segment. When both ends of the second segment pass, the overlap is that whole
                ' segment. When only one passes, the overlap runs from it to whichever end of the
                ' first segment passes against the second.
                If ComponentMath.IsBreakLine(ps1, ps2, ps3) Or ComponentMath.IsBreakLine(ps1, ps2, ps4) Then
                    If ComponentMath.IsBreakLine(ps1, ps2, ps3) AndAlso ComponentMath.IsBreakLine(ps1, ps2, ps4) Then
                        ' CInt rounds the distance, so an overlap under half a unit counts as
                        ' none. A distance of 0.4 gives 0 and returns Nothing, while 0.6 gives 1
                        ' and builds the segment.
                        If CInt(ComponentMath.CalcDistance(ps3, ps4)) = 0 Then Return Nothing
                        Return ConstructGraphy(ps3, ps4)
                    ElseIf ComponentMath.IsBreakLine(ps1, ps2, ps3) Then
                        If ComponentMath.IsBreakLine(ps3, ps4, ps1) AndAlso ComponentMath.IsBreakLine(ps3, ps4, ps2) Then
                            If CInt(ComponentMath.CalcDistance(ps1, ps2)) = 0 Then Return Nothing
                            Return ConstructGraphy(ps1, ps2)
                        ElseIf ComponentMath.IsBreakLine(ps3, ps4, ps1) Then
                            If CInt(ComponentMath.CalcDistance(ps1, ps3)) = 0 Then Return Nothing
                            Return ConstructGraphy(ps1, ps3)
                        Else
                            If CInt(ComponentMath.CalcDistance(ps2, ps3)) = 0 Then Return Nothing
                            Return ConstructGraphy(ps2, ps3)
                        End If
                    Else
                        If ComponentMath.IsBreakLine(ps3, ps4, ps1) AndAlso ComponentMath.IsBreakLine(ps3, ps4, ps2) Then
                            If CInt(ComponentMath.CalcDistance(ps1, ps2)) = 0 Then Return Nothing
                            Return ConstructGraphy(ps1, ps2)
                        ElseIf ComponentMath.IsBreakLine(ps3, ps4, ps1) Then
                            If CInt(ComponentMath.CalcDistance(ps1, ps4)) = 0 Then Return Nothing
                            Return ConstructGraphy(ps1, ps4)
                        Else
                            If CInt(ComponentMath.CalcDistance(ps2, ps4)) = 0 Then Return Nothing
                            Return ConstructGraphy(ps2, ps4)
                        End If
                    End If
                Else
                    ' Neither end of the second segment passes here, so the only overlap left is
                    ' the first segment lying wholly within the second.
                    If ComponentMath.IsBreakLine(ps3, ps4, ps1) AndAlso ComponentMath.IsBreakLine(ps3, ps4, ps2) Then
                        If CInt(ComponentMath.CalcDistance(ps1, ps2)) = 0 Then Return Nothing
                        Return ConstructGraphy(ps1, ps2)
                    Else
                        Return Nothing
                    End If
                End If
            ElseIf TypeOf obj2 Is ArcBlock Then
                Return Nothing
            End If
        ElseIf TypeOf obj1 Is ArcBlock Then
            If TypeOf obj2 Is PolyLineBlock Then
                Return Nothing
            ElseIf TypeOf obj2 Is ArcBlock Then
                Dim LOPt As PointDouble
                Dim DOPt As PointDouble
                Dim ZOPt As PointDouble
                Dim LSAng As Double
                Dim ZAng As Double
                Dim DAng As Double
                Dim LMAng As Double
                Dim LEAng As Double
                Dim OPt As PointDouble
                Dim DOPt2 As PointDouble
                Dim LMAng2 As Double
                Dim LEAng2 As Double
                Dim Radius As Double
                Dim Radius2 As Double
                OPt = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                Radius = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                Radius2 = ComponentMath.GetRadiusByMbr(obj2.DblMbr)
                ' Arcs whose radii differ by more than 5 units are treated as not overlapping.
                ' Within that tolerance, obj1's radius is used for everything below.
                If Math.Abs(Radius - Radius2) > 5 Then Return Nothing
                LEAng = 360 - CType(obj1, ArcBlock).EndAng
                LMAng = 360 - CType(obj1, ArcBlock).StartAng
                LEAng2 = 360 - CType(obj2, ArcBlock).EndAng
                LMAng2 = 360 - CType(obj2, ArcBlock).StartAng
                ' All four end points are placed on obj1's centre and radius, so apart from the
                ' containment check only the angles of obj2 matter from here on.
                LOPt = ComponentMath.GetExtendPt(OPt, LEAng, Radius)
                DOPt = ComponentMath.GetExtendPt(OPt, LMAng, Radius)
                ZOPt = ComponentMath.GetExtendPt(OPt, LEAng2, Radius)
                DOPt2 = ComponentMath.GetExtendPt(OPt, LMAng2, Radius)
                ' All three angles are measured by GetTowLinesAngle around the centre from obj1's
                ' end point LOPt. Comparing ZAng and DAng with LSAng decides which of obj2's two
                ' ends count as lying within obj1's span.
                LSAng = ComponentMath.GetTowLinesAngle(LOPt, DOPt, OPt)
                ZAng = ComponentMath.GetTowLinesAngle(LOPt, ZOPt, OPt)
                DAng = ComponentMath.GetTowLinesAngle(LOPt, DOPt2, OPt)
                If Not ComponentMath.IsArcContainArc(OPt, Radius, LEAng, LMAng, ComponentMath.GetOriginPtByMbr(obj2.DblMbr), Radius2, LEAng2, LMAng2) Then Return Nothing
                ' If both obj2 ends are inside, obj2 is returned when ZAng is less than DAng, and
                ' otherwise Nothing. If only the LEAng2 end is inside, the overlap runs from
                ' LEAng2 to LMAng. If only the LMAng2 end is inside, it runs from LEAng to LMAng2.
                ' If neither is inside, obj1 is returned when ZAng exceeds DAng.
                If (LSAng >= ZAng) AndAlso (LSAng >= DAng) Then
                    If ZAng < DAng Then
                        Return obj2
                    Else
                        Return Nothing
                    End If
                ElseIf LSAng >= ZAng Then
                    ' The partial overlaps are new arcs on obj1's centre and radius, without
                    ' copied pattern, pen or object codes. The branches that return obj1 or obj2
                    ' hand back those instances themselves.
                    Return ConstructGraphy(OPt, Radius, LEAng2, LMAng)
                ElseIf LSAng >= DAng Then
                    Return ConstructGraphy(OPt, Radius, LEAng, LMAng2)
                Else
                    If ZAng > DAng Then
                        Return obj1
                    Else
                        Return Nothing
                    End If
                End If
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    '''  获取两平行图形相交的长度overlap
    ''' </summary>
    Public Shared Function GetCrossPartLen(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As Integer
        ' Follows the same case analysis as GetCrossPartObj but returns the overlap length rounded
        ' by CInt. It returns 0 wherever that function has no piece to return.
        Dim ps1 As PointDouble
        Dim ps2 As PointDouble
        Dim ps3 As PointDouble
        Dim ps4 As PointDouble
        Dim DOPt As PointDouble
        Dim LOPt As PointDouble
        Dim ZOPt As PointDouble
        Dim LSAng As Double
        Dim ZAng As Double
        Dim DAng As Double
        Dim LMAng As Double
        Dim LEAng As Double
        Dim OPt As PointDouble
        Dim DOPt2 As PointDouble
        Dim LMAng2 As Double
        Dim LEAng2 As Double
        Dim Radius As Double
        Dim Radius2 As Double

        If obj1 Is Nothing Or obj2 Is Nothing Then Return 0
        If TypeOf obj1 Is PolyLineBlock Then
            If TypeOf obj2 Is PolyLineBlock Then
                ps1 = CType(obj1, PolyLineBlock).ps(0)
                ps2 = CType(obj1, PolyLineBlock).ps(1)
                ps3 = CType(obj2, PolyLineBlock).ps(0)
                ps4 = CType(obj2, PolyLineBlock).ps(1)
                If ComponentMath.IsParallel(ps1, ps2, ps3, ps4) = False Then Return 0
                If ComponentMath.IsBreakLine(ps1, ps2, ps3) Or ComponentMath.IsBreakLine(ps1, ps2, ps4) Then
                    If ComponentMath.IsBreakLine(ps1, ps2, ps3) AndAlso ComponentMath.IsBreakLine(ps1, ps2, ps4) Then
                        ' A zero distance is returned here as 0 rather than rejected, which reads
                        ' the same as no overlap.
                        Return CInt(ComponentMath.CalcDistance(ps3, ps4))
                    ElseIf ComponentMath.IsBreakLine(ps1, ps2, ps3) Then
                        If ComponentMath.IsBreakLine(ps3, ps4, ps1) AndAlso ComponentMath.IsBreakLine(ps3, ps4, ps2) Then
                            Return CInt(ComponentMath.CalcDistance(ps1, ps2))
                        ElseIf ComponentMath.IsBreakLine(ps3, ps4, ps1) Then
                            Return CInt(ComponentMath.CalcDistance(ps1, ps3))
                        Else
                            Return CInt(ComponentMath.CalcDistance(ps2, ps3))
                        End If
                    Else
                        If ComponentMath.IsBreakLine(ps3, ps4, ps1) AndAlso ComponentMath.IsBreakLine(ps3, ps4, ps2) Then
                            Return CInt(ComponentMath.CalcDistance(ps1, ps2))
                        ElseIf ComponentMath.IsBreakLine(ps3, ps4, ps1) Then
                            Return CInt(ComponentMath.CalcDistance(ps1, ps4))
                        Else
                            Return CInt(ComponentMath.CalcDistance(ps2, ps4))
                        End If
                    End If
                Else
                    If ComponentMath.IsBreakLine(ps3, ps4, ps1) AndAlso ComponentMath.IsBreakLine(ps3, ps4, ps2) Then
                        Return CInt(ComponentMath.CalcDistance(ps1, ps2))
                    Else
                        Return 0
                    End If
                End If
            ElseIf TypeOf obj2 Is ArcBlock Then
                Return 0
            End If
        ElseIf TypeOf obj1 Is ArcBlock Then
            If TypeOf obj2 Is PolyLineBlock Then
                Return 0
            ElseIf TypeOf obj2 Is ArcBlock Then
                ' There is no 5-unit radius check here. Both centres and radii go to IsArcParallel
                ' instead, and then obj1's centre and radius place all four end points.
                OPt = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                Radius = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                Dim OPt2 As PointDouble = ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
                Radius2 = ComponentMath.GetRadiusByMbr(obj2.DblMbr)
                LEAng = 360 - CType(obj1, ArcBlock).EndAng
                LMAng = 360 - CType(obj1, ArcBlock).StartAng
                LEAng2 = 360 - CType(obj2, ArcBlock).EndAng
                LMAng2 = 360 - CType(obj2, ArcBlock).StartAng

                ' Unlike GetCrossPartObj, this check uses a tolerance of 2.
                If Not ComponentMath.IsArcParallel(OPt, Radius, LEAng, LMAng, OPt2, Radius2, 2) Then
                    Return 0
                End If
                LOPt = ComponentMath.GetExtendPt(OPt, LEAng, Radius)
                DOPt = ComponentMath.GetExtendPt(OPt, LMAng, Radius)
                ZOPt = ComponentMath.GetExtendPt(OPt, LEAng2, Radius)
                DOPt2 = ComponentMath.GetExtendPt(OPt, LMAng2, Radius)
                LSAng = ComponentMath.GetTowLinesAngle(LOPt, DOPt, OPt)
                ZAng = ComponentMath.GetTowLinesAngle(LOPt, ZOPt, OPt)
                DAng = ComponentMath.GetTowLinesAngle(LOPt, DOPt2, OPt)
                ' The branches match the arc case of GetCrossPartObj. A fully covered arc reports
                ' its own CalcLen, and a partial overlap turns its angle span into an arc length.
                If LSAng >= ZAng AndAlso LSAng >= DAng Then
                    If ZAng < DAng Then
                        Return CInt(obj2.CalcLen())
                    Else
                        Return 0
                    End If
                ElseIf LSAng >= ZAng Then
                    ' Arc length is span / 360 × 2πr. With LMAng 120, LEAng2 60 and Radius 100
                    ' this gives 60 × 100 / 360 × 2π ≈ 104.7, which CInt rounds to 105.
                    Return CInt((LMAng - LEAng2) * Radius / 360 * Math.PI * 2)
                ElseIf LSAng >= DAng Then
                    Return CInt((LMAng2 - LEAng) * Radius / 360 * Math.PI * 2)
                Else
                    If ZAng > DAng Then
                        Return CInt(obj1.CalcLen())
                    Else
                        Return 0
                    End If
                End If
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' 根据点集获取图形
    ''' </summary>
    ''' <param name="Ps">点集</param>
    ''' <param name="CadObj">Cad对象</param>
    Public Shared Function GetGraphyByPs(ByVal Ps As Collection, ByVal CadObj As CadCore) As GraphicsBlock

        ' A null list returns Nothing. A list of 0 or 1 points gives an empty union, because the
        ' loop needs a pair of points.
        If Ps Is Nothing Then Return Nothing
        Dim DataCol As New Collection
        ' Each UserPoint from the second onward closes one piece with the point before it. So n
        ' points give at most n-1 pieces, in order, inside one UnionBlock.
        For m = 2 To Ps.Count
            Dim User As UserPoint = Ps.Item(m)
            ' An fid of -1 makes the piece a plain straight segment between the two points, with
            ' no object lookup.
            If User.fid = -1 Then
                DataCol.Add(ConstructGraphy(CType(Ps.Item(m - 1), UserPoint).Pt, CType(Ps.Item(m), UserPoint).Pt))
            Else
                Dim obj As GraphicsBlock
                ' Otherwise the object is fetched from CadObj by fno and fid. If none is found,
                ' that piece is dropped and the loop goes on with the next pair.
                obj = CadObj.GetObjValue(CType(Ps.Item(m), UserPoint).fno, CType(Ps.Item(m), UserPoint).fid)
                If obj Is Nothing Then Continue For

                If TypeOf obj Is PolyLineBlock Then
                    DataCol.Add(ConstructGraphy(CType(Ps.Item(m - 1), UserPoint).Pt, CType(Ps.Item(m), UserPoint).Pt))
                Else
                    ' A non-polyline object is treated as an arc around the centre and radius of
                    ' its bounding rectangle. The two picked points give the angles, which are
                    ' sorted so the smaller is passed first; for example, 250 and 40 become 40,
                    ' then 250.
                    Dim ArcBeg As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                    Dim ArcAngBeg As Double = ComponentMath.GetLineAngle(CType(Ps.Item(m - 1), UserPoint).Pt, ArcBeg)
                    Dim ArcAngEnd As Double = ComponentMath.GetLineAngle(CType(Ps.Item(m), UserPoint).Pt, ArcBeg)
                    If ArcAngBeg > ArcAngEnd Then
                        Dim tmp As Double
                        tmp = ArcAngBeg
                        ArcAngBeg = ArcAngEnd
                        ArcAngEnd = tmp
                    End If
                    DataCol.Add(ConstructGraphy(ArcBeg, ComponentMath.GetRadiusByMbr(obj.DblMbr), ArcAngBeg, ArcAngEnd))
                End If
            End If
        Next
        ' DataCol itself becomes the union's data collection; the pieces are not copied.
        Dim aUnionBlock As New UnionBlock
        aUnionBlock.data = DataCol
        Return aUnionBlock
    End Function
    ''' <summary>
    ''' 获取两个相交图形的交点坐标
    ''' </summary>
    Public Shared Function GetTowGraphyPt(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As PointDouble
        ' Returns one intersection point of two objects. Where a helper returns several points,
        ' only the first is kept.
        Dim CrossPt As PointDouble
        Dim TmpNearPt(1) As PointDouble
        Dim TmpFarPt(1) As PointDouble

        If obj1 Is Nothing Or obj2 Is Nothing Then Return Nothing
        obj1.GetBegEndPoint(TmpNearPt(0), TmpFarPt(0))
        obj2.GetBegEndPoint(TmpNearPt(1), TmpFarPt(1))
        '交点
        CrossPt = New PointDouble
        If TypeOf obj1 Is PolyLineBlock Then
            If TypeOf obj2 Is PolyLineBlock Then
                ' Two polylines are intersected through the first two vertices of each.
                CrossPt = ComponentMath.GetTowLineIntersecPt(CType(obj1, PolyLineBlock).ps(0), CType(obj1, PolyLineBlock).ps(1), CType(obj2, PolyLineBlock).ps(0), CType(obj2, PolyLineBlock).ps(1))
            ElseIf TypeOf obj2 Is ArcBlock Then
                Dim ArcOPt As PointDouble
                Dim ArcRadius As Double
                Dim EndAng As Double
                Dim StartAng As Double
                Dim InterSecPt As PointDouble()
                InterSecPt = Nothing
                ArcOPt = ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
                ArcRadius = ComponentMath.GetRadiusByMbr(obj2.DblMbr)
                ' The arc's angles go to the helper in the mirrored, end-first form. A missing or
                ' empty result returns Nothing.
                EndAng = 360 - CType(obj2, ArcBlock).EndAng
                StartAng = 360 - CType(obj2, ArcBlock).StartAng
                ComponentMath.GetArcLineIntersectPt(CType(obj1, PolyLineBlock).ps(0), CType(obj1, PolyLineBlock).ps(1), ArcOPt, ArcRadius, EndAng, StartAng, InterSecPt)
                If InterSecPt Is Nothing OrElse InterSecPt.Length = 0 Then Return Nothing
                CrossPt = InterSecPt(0)
            End If
        ElseIf TypeOf obj1 Is ArcBlock Then
            If TypeOf obj2 Is PolyLineBlock Then
                ' An arc paired with a polyline is swapped, so the line-arc branch handles it and
                ' the order of the two arguments does not matter for that pair.
                Return GetTowGraphyPt(obj2, obj1)
            ElseIf TypeOf obj2 Is ArcBlock Then
                Dim InterSecPt As PointDouble()
                Dim OPt As PointDouble
                Dim ROPt As PointDouble
                Dim Radius As Double
                Dim Radius2 As Double
                InterSecPt = Nothing
                OPt = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                ROPt = ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
                Radius = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                Radius2 = ComponentMath.GetRadiusByMbr(obj2.DblMbr)
                ' Only centres and radii are passed, so no arc angle reaches the helper and it
                ' cannot limit its result to the drawn spans.
                ComponentMath.GetTowArcIntersectPt(OPt, Radius, ROPt, Radius2, InterSecPt)
                If InterSecPt Is Nothing OrElse InterSecPt.Length = 0 Then Return Nothing
                CrossPt = InterSecPt(0)
            Else
                Return Nothing
            End If
        End If
        ' Pairs not handled above, such as a polyline with an ellipse, return the PointDouble
        ' created before the type checks.
        Return CrossPt
    End Function
    ''' <summary>
    ''' 获取两个相交图形的外交点
    ''' </summary>
    Public Shared Function GetTowGraphyIntOutPt(ByVal obj1 As GraphicsBlock, ByVal length1 As Double,
                                                ByVal obj2 As GraphicsBlock, ByVal length2 As Double) As PointDouble
        ' Finds the corner that two joined objects share and, using the two lengths, asks a
        ' ComponentMath helper for the outer corner point. length1 belongs to obj1 and length2 to
        ' obj2.
        Dim TmpNearPt(1) As PointDouble
        Dim TmpFarPt(1) As PointDouble
        Dim TmpIntersecPt As PointDouble
        Dim SidePt1 As PointDouble
        Dim SidePt2 As PointDouble
        Dim OutPt As PointDouble

        If obj1 Is Nothing Or obj2 Is Nothing Then Return Nothing
        obj1.GetBegEndPoint(TmpNearPt(0), TmpFarPt(0))
        obj2.GetBegEndPoint(TmpNearPt(1), TmpFarPt(1))
        '交点
        If ComponentMath.IsSamePoint(TmpNearPt(0), TmpNearPt(1)) Or ComponentMath.IsSamePoint(TmpNearPt(0), TmpFarPt(1)) Then
            TmpIntersecPt = TmpNearPt(0)
        Else
            TmpIntersecPt = TmpFarPt(0)
        End If
        ' With both lengths zero there is nothing to offset, so the corner itself is returned.
        If length1 = 0 AndAlso length2 = 0 Then
            Return TmpIntersecPt
        End If
        '拐角点与边缘点
        SidePt1 = New PointDouble
        SidePt2 = New PointDouble
        ' Each side point is the end of its object away from the corner. For obj2 only the begin
        ' point is compared, so when neither end matches the corner, the begin point becomes the
        ' side point.
        If ComponentMath.IsSamePoint(TmpNearPt(0), TmpIntersecPt) Then
            SidePt1 = TmpFarPt(0)
        Else
            SidePt1 = TmpNearPt(0)
        End If
        If ComponentMath.IsSamePoint(TmpNearPt(1), TmpIntersecPt) Then
            SidePt2 = TmpFarPt(1)
        Else
            SidePt2 = TmpNearPt(1)
        End If
        '求外交点
        OutPt = New PointDouble
        ' The helper is chosen by the pair of types, with arc angles mirrored and end first, and
        ' it writes its result into OutPt. A polyline paired with an unhandled type returns OutPt
        ' as it was created, while an arc with any other type returns Nothing.
        If TypeOf obj1 Is PolyLineBlock Then
            If TypeOf obj2 Is PolyLineBlock Then
                ComponentMath.GetLineLineIntOutPt(SidePt1, length1, SidePt2, length2, TmpIntersecPt, OutPt)
            ElseIf TypeOf obj2 Is ArcBlock Then
                ComponentMath.GetLineArcIntOutPt(SidePt1, length1, ComponentMath.GetOriginPtByMbr(obj2.DblMbr), ComponentMath.GetRadiusByMbr(obj2.DblMbr),
                                   360 - CType(obj2, ArcBlock).EndAng, 360 - CType(obj2, ArcBlock).StartAng, length2, TmpIntersecPt,
                                   OutPt)
            End If
        ElseIf TypeOf obj1 Is ArcBlock Then
            If TypeOf obj2 Is PolyLineBlock Then
                ComponentMath.GetArcLineIntOutPt(ComponentMath.GetOriginPtByMbr(obj1.DblMbr), ComponentMath.GetRadiusByMbr(obj1.DblMbr),
                                   360 - CType(obj1, ArcBlock).EndAng, 360 - CType(obj1, ArcBlock).StartAng, length1, SidePt2,
                                   length2, TmpIntersecPt, OutPt)
            ElseIf TypeOf obj2 Is ArcBlock Then
                ComponentMath.GetArcArcIntOutPt(ComponentMath.GetOriginPtByMbr(obj1.DblMbr), ComponentMath.GetRadiusByMbr(obj1.DblMbr),
                                  360 - CType(obj1, ArcBlock).EndAng, 360 - CType(obj1, ArcBlock).StartAng, length1,
                                  ComponentMath.GetOriginPtByMbr(obj2.DblMbr), ComponentMath.GetRadiusByMbr(obj2.DblMbr), 360 - CType(obj2, ArcBlock).EndAng,
                                  360 - CType(obj2, ArcBlock).StartAng, length2, TmpIntersecPt, OutPt)
            Else
                Return Nothing
            End If
        End If
        Return OutPt
    End Function
End Class
