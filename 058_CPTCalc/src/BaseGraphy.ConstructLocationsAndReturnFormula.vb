' Builds 2D plan graphics for openings, doors, windows and other hosted family instances by
' relating each element's geometry to its host's plan graphic, and writes area formulas as text.
' The locator methods fetch the host graphic with MemoryProperDataClass.GetComponentLineGraphy and
' take its begin and end points. They then produce a straight segment for a PolyLineBlock host or
' an arc for an ArcBlock host. Revit coordinates in feet are multiplied by 304.8 to get
' millimetres. Several calls read the class's m_doc and m_app fields rather than the doc argument.
' The Return*Formula methods group near-equal entries and zero the grouped duplicates in the
' arrays they are given.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports System.Math
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib
Imports Graphics2DLib
Imports RevitCXConversionLib

Partial Public Class BaseGraphy

    ''' <summary>
    ''' 构件跟孔洞的定位信息
    ''' </summary> 
    Public Shared Function ConstructHoleLocation(ByVal doc As Document, ByVal elem As Element) As GraphicsBlock
        '判断当前要处理的类型
        Dim hole As Opening = elem
        ' elem must be an Opening, because the implicit conversion above throws for any other
        ' element type.
        Dim wall As Element = hole.Host
        If wall Is Nothing Then Return Nothing
        ' Only wall-hosted openings are located here; a missing or non-wall host gives Nothing.
        If (Not TypeOf (wall) Is Wall) Then
            Return Nothing
        End If
        ' The wall's plan graphic and its end points p11 and p12 are the reference the hole
        ' outline is compared with and moved against.
        Dim wallgraph As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall)
        Dim p11 As PointDouble = New PointDouble
        Dim p12 As PointDouble = New PointDouble
        wallgraph.GetBegEndPoint(p11, p12)
        ' The opening's solid supplies the outline; with no solid or no faces there is nothing to
        ' project.
        Dim solid As Solid = CalcGeometry3D.GetSolid(elem, ViewDetailLevel.Medium)
        If solid Is Nothing OrElse solid.Faces.Size = 0 Then Return Nothing
        Dim collHoleBound As New Collection
        Dim faceIterator As FaceArrayIterator = solid.Faces.ForwardIterator
        While faceIterator.MoveNext
            If TypeOf (faceIterator.Current) Is PlanarFace Then
                Dim face As PlanarFace = TryCast(faceIterator.Current, PlanarFace)
                ' Only planar faces whose normal has Z within 0.0001 of -1 are used, so the
                ' downward-facing bottom face gives the plan outline. A planar face has one
                ' normal, so sampling at UV (0.5, 0.5) is enough.
                If face IsNot Nothing AndAlso Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < 0.0001 Then '法向为-z
                    Dim edgeArrArrIteartor As EdgeArrayArrayIterator = face.EdgeLoops.ForwardIterator
                    While edgeArrArrIteartor.MoveNext
                        If TypeOf (edgeArrArrIteartor.Current) Is EdgeArray Then
                            Dim edgeArr As EdgeArray = edgeArrArrIteartor.Current
                            If edgeArr IsNot Nothing Then
                                For Each e As Edge In edgeArr
                                    Dim curve As Curve = e.AsCurve()
                                    If TypeOf (curve) Is Line Then
                                        Dim l As Line = curve
                                        collHoleBound.Add(l)
                                    ElseIf TypeOf (curve) Is Arc Then
                                        Dim arc As Arc = curve
                                        collHoleBound.Add(arc)
                                    ElseIf TypeOf (curve) Is HermiteSpline Then
                                        Dim spline As HermiteSpline = curve
                                        Dim db As XYZ = spline.GetEndPoint(0)
                                        Dim de As XYZ = spline.GetEndPoint(1)
                                        Dim l As Line = Line.CreateBound(db, de)
                                        collHoleBound.Add(l)
                                    End If
                                Next
                            End If
                        End If
                    End While
                End If
            End If
        End While

        Dim holegraph As GraphicsBlock = Nothing
        ' All collected lines and arcs are combined into one graphics block; if that fails the
        ' method returns Nothing.
        Graphics2D.GetGraphyByObjCol(collHoleBound, holegraph)
        If holegraph Is Nothing Then Return Nothing
        ' The outline is split into single edges so each can be tested against the wall direction.
        Dim collCutLine As Collection = TransAreaobjToLineObj(holegraph)
        If collCutLine Is Nothing OrElse collCutLine.Count = 0 Then Return Nothing
        ' The first edge parallel to the wall decides the result. GetMoveObj receives that edge,
        ' its distance from the wall graphic and the wall start point p11. Any later parallel
        ' edges are ignored.
        For Each g As GraphicsBlock In collCutLine
            If LayerObjectClass.IsParallelObj(wallgraph, g) Then
                Dim dist As Double = BaseGraphy.GetTowObjDist(wallgraph, g)
                Return LayerObjectClass.GetMoveObj(g, dist, p11)
            End If
        Next

        ' No outline edge was parallel to the wall.
        Return Nothing
    End Function

    ''' <summary>
    ''' 处理主体为doorwindow和pole的情况
    ''' </summary>
    ''' <param name="elem"></param>
    Public Shared Function ConstructDoorWindowLocation(ByVal doc As Document, ByVal elem As Element) As GraphicsBlock
        '判断当前要处理的类型 
        Dim doorwindow As FamilyInstance = elem
        ' elem must be a FamilyInstance for the implicit conversion above to succeed.
        Dim wall As Element = doorwindow.Host

        If wall Is Nothing Then Return Nothing
        ' For a host that is not a wall, a fixed horizontal segment from (-100, 100) to (100, 100)
        ' is returned instead of Nothing.
        If (Not TypeOf (wall) Is Wall) Then
            Dim p1 As PointDouble = New PointDouble(-100, 100)
            Dim p2 As PointDouble = New PointDouble(100, 100)
            Return LayerObjectClass.ConstructGraphy(p1, p2)
        End If

        Dim wallgraph As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall)
        Dim p11 As PointDouble = New PointDouble
        Dim p12 As PointDouble = New PointDouble
        wallgraph.GetBegEndPoint(p11, p12)
        ' The wall direction angle is used below to lay the element's width along the wall.
        Dim ang As Double = ComponentMath.GetLineAngle(p11, p12)
        ' GetMCDWH fills this for elem, and that value, not the wall thickness, becomes the length
        ' of the returned segment or arc.
        Dim wallwidth As Integer = Nothing
        Dim doorwindowpoint As LocationPoint = CType(elem.Location, LocationPoint)

        Dim re As XYZ = Nothing

        Dim p As XYZ = Nothing
        Dim Solid As Solid = Nothing

        ' The centre comes from the element's solid when GetMCDSolid returns one. Otherwise the
        ' element's bounding box in its owner view is used.
        Solid = GetMCDSolid(elem, p)
        If Solid Is Nothing Then
            Dim box As Autodesk.Revit.DB.BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))
            Dim max As XYZ = box.Max
            Dim min As XYZ = box.Min
            re = New XYZ((max.X + min.X) / 2, (max.Y + min.Y) / 2, (max.Z + min.Z) / 2)
        Else
            Dim box As Autodesk.Revit.DB.BoundingBoxXYZ = Solid.GetBoundingBox
            Dim max As XYZ = box.Max
            Dim min As XYZ = box.Min
            ' The solid's bounding box is expressed in its own transform, so the transform origin
            ' is added to move the centre into model coordinates. Only the translation is applied.
            re = New XYZ((max.X + min.X) / 2, (max.Y + min.Y) / 2, (max.Z + min.Z) / 2) + box.Transform.Origin
        End If
        If re Is Nothing Then Return Nothing

        ' The centre is converted from feet to millimetres and passed with the wall ends to
        ' NormalLineInterSect. The resulting point is where the segment is centred.
        Dim interSectPoint As PointDouble = ComponentMath.NormalLineInterSect(New PointDouble(re.X * 304.8,
                                                                                              re.Y * 304.8),
                                                                              p11, p12)
        MemoryProperDataClass.GetMCDWH(m_doc, elem, wallwidth, 0)

        ' The width is split evenly on both sides along the wall angle. For a width of 900, the
        ' offsets are -450 and +450. Because / gives a Double, a width of 901 gives ±450.5.
        Dim p00 As PointDouble = ComponentMath.GetExtendPt(interSectPoint, ang, -wallwidth / 2)
        Dim p01 As PointDouble = ComponentMath.GetExtendPt(interSectPoint, ang, wallwidth / 2)
        If TypeOf (wallgraph) Is PolyLineBlock Then
            Return LayerObjectClass.ConstructGraphy(p00, p01)
        ElseIf TypeOf (wallgraph) Is ArcBlock Then

            Dim WallCenterPoint As PointDouble = ComponentMath.GetOriginPtByMbr(wallgraph.DblMbr)
            Dim WallRadius As Double = ComponentMath.GetRadiusByMbr(wallgraph.DblMbr)
            Dim PolePoint As PointDouble = TransformGraphy.XYToPointDouble(re)

            ' Converts half the width into a half-angle in degrees, as its fraction of the full
            ' circumference times 360. For a width of 900 and a radius of 5000, this gives 450 /
            ' 31415.9 × 360 ≈ 5.16°.
            Dim arc_m As Double = wallwidth / 2 / (2 * PI * WallRadius) * 360
            Dim Pole_ang As Double = ComponentMath.GetLineAngle(PolePoint, WallCenterPoint)
            Dim begAngle As Double = Pole_ang - arc_m
            Dim EndAngle As Double = Pole_ang + arc_m
            ' If either angle is negative, both are shifted by 360 so the start stays below the
            ' end. A pole angle of 2 with a half-angle of 5.16 gives -3.16..7.16, which becomes
            ' 356.84..367.16.
            If begAngle < 0 OrElse EndAngle < 0 Then
                begAngle += 360
                EndAngle += 360
            End If

            Dim arc1 As GraphicsBlock = LayerObjectClass.ConstructGraphy1(WallCenterPoint, WallRadius, begAngle, EndAngle)
            Return arc1
        End If

        ' Host graphics that are neither polylines nor arcs give no location.
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取各种多层线的坐标以及升提的高度
    ''' 元素为HoleLocation，column，girder，doorwindow，column
    ''' </summary>
    ''' <param name="elem">元素</param>
    ''' <returns></returns>
    Public Shared Function ConstructMLCLocation(ByVal doc As Document, ByVal elem As Element) As Collection
        Dim beg As Double = 0
        ' GetMCDRealUDHeight fills beg for elem. beg becomes every record's upheight and is also
        ' the height at which edges are skipped.
        MemoryProperDataClass.GetMCDRealUDHeight(m_doc, elem, beg, 0)
        '获取几何包络
        Dim host As Element = Nothing
        Dim CompoundLine As Collection = Nothing

        '如果是开洞 Opening的Host没有标高无法匹配 只能自己取
        If TypeOf (elem) Is Opening Then
            Dim WhoIsOpening As Opening
            WhoIsOpening = elem
            host = WhoIsOpening.Host
            ' For a wall-hosted opening, the wall's Width is passed to GetOpeningBoundary. Other
            ' hosts fall back to the generic line and arc extraction.
            If TypeOf host Is Wall Then
                Dim Wall As Wall = WhoIsOpening.Host
                Dim Wallwidth As Double = Wall.Width
                CompoundLine = CalcGeometry3D.GetOpeningBoundary(elem, Wallwidth)

            Else
                CompoundLine = CalcGeometry3D.GetAppointLineArc(m_app, elem, True)
            End If
        Else
            ' Any element other than an Opening must be a FamilyInstance; the CType throws
            ' otherwise.
            host = CType(elem, FamilyInstance).Host
            CompoundLine = CalcGeometry3D.GetAppointLineArc(m_app, elem, True)
        End If

        ' The host's plan graphic gives the reference line p11–p12 that every kept edge is
        ' projected onto.
        Dim hostgraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, host)

        Dim p11 As PointDouble = New PointDouble
        Dim p12 As PointDouble = New PointDouble
        hostgraphy.GetBegEndPoint(p11, p12)

        ' FilterLineArc is given the extracted curves and the host before the closed curves are
        ' built from CompoundLine.
        CalcGeometry3D.FilterLineArc(CompoundLine, host)
        Dim anotherpoint As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(CompoundLine)
        Dim resultColl As New Collection
        For Each anotherCurve As Curve In anotherpoint
            Dim p1 As XYZ = anotherCurve.GetEndPoint(0)
            Dim p2 As XYZ = anotherCurve.GetEndPoint(1)
            ' Only horizontal curves are kept, meaning end Z values within 0.00001 ft of each
            ' other. Records are produced only when the host graphic is a straight PolyLineBlock.
            If Abs(p1.Z - p2.Z) < 0.00001 AndAlso (TypeOf hostgraphy Is PolyLineBlock) Then
                Dim currentTop As Double = p1.Z * 304.8
                ' An edge at the same height as beg is skipped. With beg = 2100, an edge at
                ' 6.8897638 ft (2100 mm) produces no record. An edge at 0 ft gives a record with
                ' upheight 2100 and downheight 0.
                If Abs(currentTop - beg) < 0.00001 Then
                    Continue For
                End If
                ' Both curve end points are mapped onto the host line, so the record's segment
                ' lies on the host line.
                Dim bp2 As PointDouble = ComponentMath.NormalLineInterSect(TransformGraphy.XYToPointDouble(p1), p11, p12)
                Dim ep2 As PointDouble = ComponentMath.NormalLineInterSect(TransformGraphy.XYToPointDouble(p2), p11, p12)
                Dim LevelLine As New LevelLineGraphy
                LevelLine.lineGraphy = LayerObjectClass.ConstructGraphy(bp2, ep2)
                LevelLine.upheight = beg
                LevelLine.downheight = currentTop
                LevelLine.elem = elem
                resultColl.Add(LevelLine)
            End If
        Next
        Return resultColl
    End Function

    ''' <summary>
    ''' 获取门窗的dwg线形数据
    ''' </summary>
    ''' <param name="wall">墙graph</param>
    ''' <returns></returns>
    Public Function GetDoorWindowInWall(ByVal doc As Document, ByVal wall As Element) As Collection
        ' Re holds pairs in order: the graphic first, then the element it was built for. Readers
        ' must step through it two items at a time.
        Dim Re As New Collection
        '获取墙信息
        Dim wallgraph As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall)
        Dim p11 As PointDouble = New PointDouble
        Dim p12 As PointDouble = New PointDouble
        wallgraph.GetBegEndPoint(p11, p12)
        Dim ang As Double = ComponentMath.GetLineAngle(p11, p12)
        Dim wallwidth As Integer = Nothing
        Dim levelId As ElementId = wall.LevelId

        Dim listofAll As New List(Of Element)
        ' For a real wall, FindInserts returns the wall's inserts, with all four inclusion flags
        ' set. These cover rectangular openings, shadows, embedded walls and shared embedded
        ' inserts.
        If TypeOf wall Is Wall Then
            Dim list As List(Of ElementId) = CType(wall, Wall).FindInserts(True, True, True, True)
            If list IsNot Nothing AndAlso list.Count > 0 Then
                Dim tmp As Element = Nothing
                For Each i As ElementId In list
                    tmp = doc.GetElement(i)
                    If tmp IsNot Nothing Then
                        listofAll.Add(tmp)
                    End If
                Next
            End If
        Else
            '不是墙
            Dim listdoor As List(Of Element) = Intersect.GetIntersectElemByLevel(doc, wall, levelId, GetType(FamilyInstance), BuiltInCategory.OST_Doors)
            ' For a non-wall host, doors, windows and generic models on the host's level are
            ' gathered by intersection. These may include elements hosted elsewhere, which the
            ' host check below removes.
            Dim listwindow As List(Of Element) = Intersect.GetIntersectElemByLevel(doc, wall, levelId, GetType(FamilyInstance), BuiltInCategory.OST_Windows)
            Dim listpole As List(Of Element) = Intersect.GetIntersectElemByLevel(doc, wall, levelId, GetType(FamilyInstance), BuiltInCategory.OST_GenericModel)
            listofAll.AddRange(listdoor)
            listofAll.AddRange(listwindow)
            listofAll.AddRange(listpole)
        End If

        For Each ele As Element In listofAll
            Dim Ins As FamilyInstance = TryCast(ele, FamilyInstance)
            ' Only family instances whose Host has the same Id as wall are drawn. Openings and
            ' embedded walls from FindInserts fail the TryCast and are skipped.
            If Ins IsNot Nothing AndAlso Ins.Host IsNot Nothing AndAlso Ins.Host.Id.IntegerValue = wall.Id.IntegerValue Then
                '处理这个构件
                Dim FamilyPt As XYZ = CType(ele.Location, LocationPoint).Point
                ' The insertion point, not a geometric centre, is used, converted from feet to
                ' millimetres.
                Dim pt As New PointDouble(FamilyPt.X * 304.8, FamilyPt.Y * 304.8)
                ' GetMCDWH fills wallwidth for each element in turn, so every insert gets its own
                ' width.
                MemoryProperDataClass.GetMCDWH(m_doc, ele, wallwidth, 0)
                ' CInt rounds halves to even, so a width of 901 gives offsets of ±450 and a width
                ' of 903 gives ±452.
                Dim p00 As PointDouble = ComponentMath.GetExtendPt(pt, ang, -CInt(wallwidth / 2))
                Dim p01 As PointDouble = ComponentMath.GetExtendPt(pt, ang, CInt(wallwidth / 2))
                If TypeOf (wallgraph) Is PolyLineBlock Then
                    Dim line As GraphicsBlock = LayerObjectClass.ConstructGraphy(p00, p01)
                    Re.Add(line)
                    Re.Add(ele) '把元素也存进去
                ElseIf TypeOf (wallgraph) Is ArcBlock Then
                    Dim WallCenterPoint As PointDouble = ComponentMath.GetOriginPtByMbr(wallgraph.DblMbr)
                    Dim WallRadius As Double = ComponentMath.GetRadiusByMbr(wallgraph.DblMbr)
                    ' The arc branch follows the same half-angle and wrap rule as
                    ' ConstructDoorWindowLocation, using the insertion point as the pole.
                    Dim PolePoint As PointDouble = TransformGraphy.XYToPointDouble(FamilyPt)
                    Dim arc_m As Double = wallwidth / 2 / (2 * PI * WallRadius) * 360
                    Dim Pole_ang As Double = ComponentMath.GetLineAngle(PolePoint, WallCenterPoint)
                    Dim begAngle As Double = Pole_ang - arc_m
                    Dim EndAngle As Double = Pole_ang + arc_m
                    If begAngle < 0 OrElse EndAngle < 0 Then
                        begAngle += 360
                        EndAngle += 360
                    End If
                    Dim arc As GraphicsBlock = LayerObjectClass.ConstructGraphy1(WallCenterPoint, WallRadius, begAngle, EndAngle)
                    Re.Add(arc)
                    Re.Add(ele) '把元素也存进去
                End If
            End If
        Next
        Return Re
    End Function

    ''' <summary>
    ''' 判断构件样条线是不是梁的
    ''' </summary>
    ''' <param name="wallobj">墙的样条线</param>
    ''' <param name="wallPly">墙的厚度</param>
    ''' <param name="girderLineObj">梁的中间样条线</param>
    ''' <param name="griderWidth">梁的厚度</param>
    ''' <returns></returns>
    Public Shared Function IsAnGirder(ByVal wallobj As GraphicsBlock, ByVal wallPly As Integer, ByVal girderLineObj As GraphicsBlock, ByVal griderWidth As Integer) As Boolean
        ' Only the first two points of each polyline are used as the line ends.
        If TypeOf (girderLineObj) Is PolyLineBlock AndAlso TypeOf (wallobj) Is PolyLineBlock Then
            Dim GirderPt1 As PointDouble = CType(girderLineObj, PolyLineBlock).ps(0)
            Dim GirderPt2 As PointDouble = CType(girderLineObj, PolyLineBlock).ps(1)
            Dim WallPt1 As PointDouble = CType(wallobj, PolyLineBlock).ps(0)
            Dim WallPt2 As PointDouble = CType(wallobj, PolyLineBlock).ps(1)
            If ComponentMath.IsParallel(GirderPt1, GirderPt2, WallPt1, WallPt2) Then
                ' The distance from the wall's first point to the girder line is converted to
                ' Integer, and CType rounds halves to even.
                Dim inter As Integer = CType(ComponentMath.GetPtToLine(GirderPt1, GirderPt2, WallPt1), Integer)
                ' A girder wider than the wall is never treated as belonging to it.
                If griderWidth > wallPly Then
                    Return False
                End If
                ' The girder fits when its offset plus half its width stays within half the wall
                ' thickness. For a wall of 200 and a girder of 100, an offset of 40 gives 90 ≤
                ' 100, which is True. An offset of 60 gives 110, which is False.
                If (inter + griderWidth / 2) > (wallPly / 2) Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        ElseIf TypeOf (girderLineObj) Is ArcBlock AndAlso TypeOf (wallobj) Is ArcBlock Then
            '圆弧肯定是平行的，只要判断两个圆弧之间的距离小于墙厚度的半径就行
            If Abs(ComponentMath.GetRadiusByMbr(CType(girderLineObj, ArcBlock).DblMbr) - ComponentMath.GetRadiusByMbr(CType(wallobj, ArcBlock).DblMbr)) < (wallPly / 2) Then
                ' Arcs must also share a centre, with the centres less than 0.1 apart, before
                ' widths are compared.
                If ComponentMath.CalcDistance(ComponentMath.GetOriginPtByMbr(girderLineObj.DblMbr), ComponentMath.GetOriginPtByMbr(wallobj.DblMbr)) < 0.1 Then
                    If (griderWidth <= wallPly) Then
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
        End If
        ' A mix of a polyline and an arc, or any other graphic type, is never a girder.
        Return False
    End Function

    ''' <summary>
    ''' 把多义线图形转换成各个线段的图形
    ''' </summary>
    ''' <param name="areaObj">多义线图形</param>
    ''' <returns></returns>
    Public Shared Function TransAreaobjToLineObj(ByVal areaObj As GraphicsBlock) As Collection
        If areaObj Is Nothing Then Return Nothing
        If TypeOf (areaObj) Is PolyLineBlock Then
            Dim areaR As PolyLineBlock = CType(areaObj, PolyLineBlock)
            Dim CollLineObj As New Collection
            ' Point i pairs with i+1 except at the last index Length-2, which closes back to
            ' ps(0), so ps(Length-1) is never read. For five points with ps(4) equal to ps(0), the
            ' edges are 0-1, 1-2, 2-3 and 3-0.
            For i As Integer = 0 To areaR.ps.Length - 2
                Dim LineObj As GraphicsBlock
                If (i < (areaR.ps.Length - 2)) Then
                    LineObj = LayerObjectClass.ConstructGraphy(areaR.ps(i), areaR.ps(i + 1))
                Else
                    LineObj = LayerObjectClass.ConstructGraphy(areaR.ps(i), areaR.ps(0))
                End If
                CollLineObj.Add(LineObj)
            Next
            Return CollLineObj
        ElseIf TypeOf (areaObj) Is UnionBlock Then
            Dim Un As UnionBlock = areaObj
            Dim col As New Collection
            For Each U As GraphicsBlock In Un.data
                col.Add(U)
            Next
            Return col
        Else
            ' Other graphic types cannot be split and give Nothing.
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' 获取最外层面积计算式
    ''' </summary>
    ''' <param name="doorWidths">门宽（除以1000转化为米）</param>
    ''' <param name="doorHeights">门高（除以1000转化为米）</param>
    ''' <returns>门面积（单位平方米）</returns>
    Public Function ReturnFormula(ByVal doorWidths() As Double, ByVal doorHeights() As Double) As String
        ' doorHeights must be at least as long as doorWidths, because the loop indexes both by the
        ' same i.
        If doorWidths Is Nothing OrElse doorWidths.Length = 0 Then
            Return ""
        End If
        Dim Result As String = ""
        If Result Is Nothing Then Return ""
        Dim DoorNumSame As Integer = 1

        ' Each entry absorbs every later entry whose width and height are both within 1 of its
        ' own. Absorbed entries are set to 0 in the caller's arrays, so their own turn later adds
        ' nothing.
        For i As Integer = 0 To doorWidths.Length - 1
            Dim doorWidthTemp As Double = doorWidths(i)
            Dim doorHeightsTemp As Double = doorHeights(i)
            For j As Integer = i + 1 To doorWidths.Length - 1
                ' Uses non-short-circuit And. An entry already zeroed by an earlier group does not
                ' gather others.
                If doorWidths(i) <> 0 And doorHeights(i) <> 0 Then
                    If Abs(doorWidthTemp - doorWidths(j)) < 1 And Abs(doorHeightsTemp - doorHeights(j)) < 1 Then
                        DoorNumSame += 1
                        doorWidths(j) = 0
                        doorHeights(j) = 0
                    End If
                End If
            Next
            ' A count of 1 means no later match was found. A zero width means this entry was
            ' already absorbed, so it is left out.
            If DoorNumSame = 1 Then
                If doorWidthTemp <> 0 Then
                    ' A single door adds "w*h+" in metres and a group adds "+w*h*n+". Widths 900,
                    ' 900, 1200 with heights 2100 give the group 0.9/2.1 times 2, then 1.2/2.1
                    ' alone.
                    Result += CTDbl(doorWidthTemp / 1000) + "*" + CTDbl(doorHeightsTemp / 1000) + "+"
                End If
            Else
                If doorWidthTemp <> 0 Then
                    Result += "+" + CTDbl(doorWidthTemp / 1000) + "*" + CTDbl(doorHeightsTemp / 1000) + "*" + CStr(DoorNumSame) + "+"
                End If
            End If
            ' The counter is reset so each entry starts its own group at 1.
            DoorNumSame = 1
        Next

        Return Result
    End Function

    ''' <summary>
    ''' 获取分段面积计算式
    ''' </summary>
    ''' <param name="doorWidths">门宽（除以1000转化为米）</param>
    ''' <param name="doorHeights">门高（除以1000转化为米）</param>
    ''' <returns>门面积（单位平方米）</returns>
    Public Function ReturnRoundFormula(ByVal doorWidths() As Double, ByVal doorHeights() As Double) As String
        ' Shares ReturnFormula's grouping, tolerance and zeroing of the caller's arrays.
        If doorWidths Is Nothing OrElse doorWidths.Length = 0 Then
            Return ""
        End If
        Dim Result As String = ""
        If Result Is Nothing Then Return ""
        Dim DoorNumSame As Integer = 1

        For i As Integer = 0 To doorWidths.Length - 1
            Dim doorWidthTemp As Double = doorWidths(i)
            Dim doorHeightsTemp As Double = doorHeights(i)
            For j As Integer = i + 1 To doorWidths.Length - 1
                If doorWidths(i) <> 0 And doorHeights(i) <> 0 Then
                    If Abs(doorWidthTemp - doorWidths(j)) < 1 And Abs(doorHeightsTemp - doorHeights(j)) < 1 Then
                        DoorNumSame += 1
                        doorWidths(j) = 0
                        doorHeights(j) = 0
                    End If
                End If
            Next
            If DoorNumSame = 1 Then
                If doorWidthTemp <> 0 Then
                    ' Unlike ReturnFormula, a single entry also carries an explicit count. Values
                    ' of 1200 and 2100 become 1.2 and 2.1 before CTDbl formats them, followed by
                    ' *1+.
                    Result += CTDbl(doorWidthTemp / 1000) + "*" + CTDbl(doorHeightsTemp / 1000) + "*1+"
                End If
            Else
                If doorWidthTemp <> 0 Then
                    Result += "+" + CTDbl(doorWidthTemp / 1000) + "*" + CTDbl(doorHeightsTemp / 1000) + "*" + CStr(DoorNumSame) + "+"
                End If
            End If
            DoorNumSame = 1
        Next

        Return Result
    End Function

    ''' <summary>
    ''' 获取分段构件面积减去的计算式
    ''' </summary>
    ''' <param name="poleAreas">构件横截面面积（除以1000000转化为平方米）</param>
    ''' <returns></returns>
    Public Function ReturnSubPoleFormula(ByVal poleAreas() As Double) As String
        ' Areas are in square millimetres, and dividing by 1000 twice gives square metres.
        If poleAreas Is Nothing OrElse poleAreas.Length = 0 Then
            Return ""
        End If
        Dim Result As String = ""
        Dim DoorNumSame As Integer = 1

        ' Areas within 1 square millimetre of each other are grouped, and absorbed entries are
        ' zeroed in the caller's array. Two areas of 250000 and one of 90000 give the parts 0.25
        ' times 2 with leading and trailing "+", then 0.09 followed by "+".
        For i As Integer = 0 To poleAreas.Length - 1
            Dim poleAreaTemp As Double = poleAreas(i)
            For j As Integer = i + 1 To poleAreas.Length - 1
                If poleAreas(i) <> 0 Then
                    If Abs(poleAreaTemp - poleAreas(j)) < 1 Then
                        DoorNumSame += 1
                        poleAreas(j) = 0
                    End If
                End If
            Next
            If DoorNumSame = 1 Then
                If poleAreaTemp <> 0 Then
                    Result += CTDbl(poleAreaTemp / 1000 / 1000) + "+"
                End If
            Else
                If poleAreaTemp <> 0 Then
                    Result += "+" + CTDbl(poleAreaTemp / 1000 / 1000) + "*" + CStr(DoorNumSame) + "+"
                End If
            End If
            DoorNumSame = 1
        Next

        Return Result
    End Function

    '判断两条向量是否垂直（内积为零则垂直）
    Public Shared Function IsVectorVertical(ByVal vector1 As XYZ, ByVal vector2 As XYZ) As Boolean
        ' A missing vector is reported as not perpendicular rather than throwing.
        If vector1 Is Nothing OrElse vector2 Is Nothing Then
            Return False
        End If
        ' The dot product is compared with BaseGraphy.PRECISION. (1,0,0) and (0,1,0) give 0 and so
        ' return True, while (1,1,0) and (1,0,0) give 1.
        If Abs(vector1.X * vector2.X + vector1.Y * vector2.Y + vector1.Z * vector2.Z) < BaseGraphy.PRECISION Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
