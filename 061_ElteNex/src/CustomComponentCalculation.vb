' Measures Revit elements for quantity output: volume and surface area from the union of the
' element's solids, elevation area from its vertical and curved faces, bottom area and perimeter
' from its largest top or bottom outline, and a projected elevation area chosen by element kind.
' Lengths arrive in Revit's internal feet, planar faces are flattened into 2D GraphicsBlock
' outlines whose areas are in square millimetres, and each area or volume result is scaled to
' square or cubic metres. For elements without a location curve, downward-facing outlines are
' simplified by merging runs of parallel segments. Their parallel edges are then paired at a
' common rounded distance and turned into centrelines at the solid's top height, and those
' centrelines decide which vertical faces compete as the projection. The helpers read no instance
' state besides the three unit constants.
Imports System.Math
Imports Autodesk.Revit.DB
Imports AZCommon
Imports AZCommInit.Utils
Imports AZExtendProperty
Imports AZPropertyOperation
Imports CadLib
Imports GraphicsMathLib
Imports Graphics2DLib.Graphics2D
Imports NetExtension.ConvertorHelper
Imports RevitCXConversionLib.TransformGraphy
Imports RevitGeometryLib.GeometryGraphy
Imports RevitGeometryLib.GeometryCalculation

Partial Public Class CustomComponentCalculation
    ''' <summary>
    ''' Factor from Revit internal feet to metres; applied once per dimension, so it is squared for
    ''' areas and cubed for volumes.
    ''' </summary>
    Private METER As Double = 0.3048
    ''' <summary>
    ''' Feet-to-millimetres factor, squared to bring face areas in square feet into the square
    ''' millimetres used by the flattened 2D outlines.
    ''' </summary>
    Private MILLiMETER As Double = 304.8
    ''' <summary>
    ''' Square millimetres to square metres; each area method multiplies its mm² total by this once
    ''' at the end.
    ''' </summary>
    Private CENTIARE As Double = 0.000001
    ''' <summary>
    ''' 获取表面积
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Function GetSurfaceArea(ByVal elem As Element) As Double
        ' GetSolids returning Nothing means there is no geometry to measure, and the area is
        ' reported as zero rather than raising an error.
        Dim solids As Solid() = GetSolids(elem)
        If solids Is Nothing Then
            Return 0.0
        End If
        ' All solids are combined through GetUnionSolid, seeded with the first solid, and the area
        ' is read from that single result; a Nothing result also gives zero.
        Dim unionSolid As Solid = GetUnionSolid(solids(0), solids)
        If unionSolid Is Nothing Then
            Return 0.0
        End If

        ' SurfaceArea is in square feet, so two METER factors give m²: 10 ft² × 0.3048² ≈ 0.929
        ' m².
        Return unionSolid.SurfaceArea * METER * METER
    End Function
    ''' <summary>
    ''' 获取体积
    ''' </summary>
    ''' <param name="elem">图元</param>
    ''' <returns></returns>
    Public Function GetVolume(ByVal elem As Element) As Double
        ' Same null and union handling as GetSurfaceArea, so both methods measure the same merged
        ' body.
        Dim solids As Solid() = GetSolids(elem)
        If solids Is Nothing Then
            Return 0.0
        End If
        Dim unionSolid As Solid = GetUnionSolid(solids(0), solids)
        If unionSolid Is Nothing Then
            Return 0.0
        End If
        ' Volume is in cubic feet; three METER factors convert it, e.g. 1 ft³ × 0.3048³ ≈ 0.0283
        ' m³.
        Return unionSolid.Volume * METER * METER * METER
    End Function
    ''' <summary>
    ''' 获取立面面积m²（unit:m）
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Function GetFacedeArea(ByVal elem As Element) As Double
        ' Sums the area of every qualifying face across all solids without merging them first, so
        ' each solid's faces are counted on their own.
        Dim solids As Solid() = GetSolids(elem)
        If solids Is Nothing Then
            Return 0.0
        End If
        Dim edgeArr As CurveArray
        Dim facedeArea As Double = 0.0
        For Each s As Solid In solids
            ' Solids without faces contribute nothing.
            If s.Faces.Size <= 0 Then
                Continue For
            End If
            For Each f As Face In s.Faces
                edgeArr = RevitGeometryLib.GeometryGraphy.GetFaceEdgesToCurveArray(f)
                ' Planar faces are measured by flattening them into a 2D outline; curved faces use
                ' Revit's own area converted to mm², so both kinds add up in one unit.
                If TypeOf f Is PlanarFace Then
                    '平面
                    If f.ComputeNormal(New UV(0.5, 0.5)).Z < 0 OrElse f.ComputeNormal(New UV(0.5, 0.5)).Z > 0 Then
                        '向上向下面不计入
                        Continue For
                    End If
                    ' Only planar faces whose normal at the mid-parameter has a Z of exactly zero
                    ' reach this point; a face tilted even slightly counts as top or bottom and
                    ' was skipped above.
                    Dim oxLine As Line = Nothing, oyLine As Line = Nothing, ozLine As Line = Nothing
                    Dim orgin As XYZ = Nothing, oxPoint As XYZ = Nothing, oyPoint As XYZ = Nothing
                    ' GetRelativeCoordinate fills the face's local axes, origin and axis points
                    ' under the coordinate key, and those same values feed Transform3DTo2DGraphy,
                    ' so the two calls must run in this order.
                    Dim CoordinateKey As String = GetHashCodeByFamily(HashKeyStr.SinkCoordinateKey)
                    Call GetRelativeCoordinate(f, oxLine, oyLine, orgin, oxPoint, oyPoint, CoordinateKey)
                    Dim obj As GraphicsBlock = Transform3DTo2DGraphy(f, oxLine, oyLine, orgin, oxPoint, oyPoint, CoordinateKey)
                    If obj IsNot Nothing Then
                        ' CalcArea of the flattened outline is in mm²; a face that cannot be
                        ' flattened adds nothing.
                        facedeArea += obj.CalcArea
                    End If
                Else
                    '非平面
                    facedeArea += f.Area * MILLiMETER * MILLiMETER
                End If
            Next
        Next
        ' Total mm² to m²: 2,500,000 mm² × 1e-6 = 2.5 m².
        Return facedeArea * CENTIARE
    End Function
    ''' <summary>
    '''获取底面面积m²（unit:m）
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Function GetBottomArea(ByVal elem As Element, ByRef perimeter As Double) As Double
        ' The largest top or bottom outline of the element is taken from the document held by
        ' PubModule.
        Dim maxAreaObj As GraphicsBlock = GetMaxAreaGraphy(PubModule.m_doc, PubModule.m_app, elem)
        If maxAreaObj IsNot Nothing Then
            ' CalcLen is treated as millimetres, so ×0.001 gives metres: a 2000 × 500 mm outline
            ' gives a 5.0 m perimeter and a 1.0 m² area. perimeter is left unchanged when no
            ' outline is found.
            perimeter = maxAreaObj.CalcLen * 0.001
            Return maxAreaObj.CalcArea * CENTIARE
        End If
        ' No qualifying outline yields zero area.
        Return 0.0
    End Function
    ''' <summary>
    ''' 获取投影立面面积
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Function GetProjectiveFacedeArea(ByVal elem As Element) As Double
        ' Keeps the largest single candidate face rather than a sum; which faces are candidates
        ' depends on whether the element is a wall, has a straight or curved location curve, or
        ' has neither.
        Dim solids As Solid() = GetSolids(elem)
        If solids Is Nothing Then
            Return 0.0
        End If
        Dim projFacedeArea As Double = 0.0
        ' Walls use only their first exterior side face, in ft²; with the mm² and 1e-6 factors
        ' that is ×0.3048², so 100 ft² gives about 9.29 m².
        If TypeOf (elem) Is Wall Then
            Dim sideFace As Face = GetWallExteriorSideFace(elem)
            If sideFace IsNot Nothing Then
                projFacedeArea = sideFace.Area() * MILLiMETER * MILLiMETER
            End If
        ElseIf elem.Location IsNot Nothing AndAlso TypeOf (elem.Location) Is LocationCurve Then  '基于曲线的族，如曲线幕墙，一般都是垂直立面
            Dim dtp As GraphicsBlock = Nothing
            Dim crv As Curve = CType(elem.Location, LocationCurve).Curve
            If TypeOf crv Is Line Then
                Dim lineElem As Line = crv
                ' For a straight location line, the reference direction is the horizontal
                ' perpendicular to the line, found by crossing the line direction with +Z.
                Dim vector As XYZ = lineElem.Direction.CrossProduct(XYZ.BasisZ).Normalize
                For Each s As Solid In solids
                    If s.Faces.Size <= 0 Then
                        Continue For
                    End If
                    For Each f As Face In s.Faces
                        If TypeOf (f) Is PlanarFace Then
                            ' A planar face qualifies when its normal is parallel to that
                            ' perpendicular in either sense (cross product shorter than 0.0001),
                            ' so faces on both the front and back of the line compete.
                            If f.ComputeNormal(New UV(0.5, 0.5)).CrossProduct(vector).GetLength < 0.0001 Then
                                Dim oxLine As Line = Nothing, oyLine As Line = Nothing, ozLine As Line = Nothing
                                Dim orgin As XYZ = Nothing, oxPoint As XYZ = Nothing, oyPoint As XYZ = Nothing
                                Dim CoordinateKey As String = GetHashCodeByFamily(HashKeyStr.SinkCoordinateKey)
                                Call GetRelativeCoordinate(f, oxLine, oyLine, orgin, oxPoint, oyPoint, CoordinateKey)
                                Dim obj As GraphicsBlock = Transform3DTo2DGraphy(f, oxLine, oyLine, orgin, oxPoint, oyPoint, CoordinateKey)
                                If obj IsNot Nothing Then
                                    ' The largest flattened face wins; its CalcArea is already in
                                    ' mm².
                                    Dim faceArea As Double = obj.CalcArea
                                    If projFacedeArea < faceArea Then
                                        projFacedeArea = faceArea
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
            Else
                ' For a curved location only non-planar faces compete, and the one with the
                ' largest Revit area is kept before converting ft² to mm².
                Dim faceTemp As Face = Nothing
                For Each s As Solid In solids
                    If s.Faces.Size <= 0 Then
                        Continue For
                    End If
                    For Each f As Face In s.Faces
                        If TypeOf (f) IsNot PlanarFace Then
                            If faceTemp Is Nothing OrElse f.Area > faceTemp.Area Then
                                faceTemp = f
                            End If
                        End If
                    Next
                Next
                If faceTemp IsNot Nothing Then
                    projFacedeArea += faceTemp.Area * MILLiMETER * MILLiMETER
                End If
            End If
        Else '坡顶/参照线的族/
            ' Elements without a location curve derive centrelines from their downward-facing
            ' outlines. listDTPoint receives the cross lines joining paired edge ends, and only
            ' whether it is empty is used here.
            Dim listDTPoint As New List(Of Curve)
            Dim midLine As List(Of Curve) = GetMidLine1(elem, listDTPoint)
            If listDTPoint.Count > 0 Then
                ' Each centreline is wrapped in a LineInfo holding its ends, midpoint and
                ' direction for the face test below.
                Dim colPt As New Collection
                For Each l As Curve In midLine
                    Dim info As New LineInfo
                    Dim sp As XYZ = l.GetEndPoint(0)
                    Dim ep As XYZ = l.GetEndPoint(1)
                    info.spt = sp
                    info.ept = ep
                    info.orgin = (sp + ep) / 2.0
                    info.direction = sp - ep
                    colPt.Add(info)
                Next
                For Each s As Solid In solids
                    If s.Faces.Size <= 0 Then
                        Continue For
                    End If
                    For Each f As Face In s.Faces
                        If TypeOf (f) Is PlanarFace Then
                            Dim firstFace As PlanarFace = f
                            ' Only near-vertical planar faces (|normal Z| ≤ 0.01) are considered
                            ' in this branch, a looser test than the exact-zero rule used in the
                            ' other branches.
                            If Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z) > 0.01 Then
                                Continue For
                            End If
                            Dim flag As Boolean = True
                            For Each lineItem As LineInfo In colPt
                                Dim dis As Double = CalcPointToFaceDistance(firstFace, lineItem.orgin + (XYZ.BasisZ * firstFace.Origin.Z))
                                ' A face whose plane passes within 0.0001 ft of both ends of any
                                ' centreline is excluded; every other near-vertical planar face
                                ' stays a candidate.
                                If GetPointToPlanarFace(lineItem.spt, f) < 0.0001 AndAlso GetPointToPlanarFace(lineItem.ept, f) < 0.0001 Then
                                    flag = False
                                    Exit For
                                End If
                            Next
                            If flag Then
                                '只要面不或者垂直投影面即可
                                Dim oxLine As Line = Nothing, oyLine As Line = Nothing, ozLine As Line = Nothing
                                Dim orgin As XYZ = Nothing, oxPoint As XYZ = Nothing, oyPoint As XYZ = Nothing
                                Dim CoordinateKey As String = GetHashCodeByFamily(HashKeyStr.SinkCoordinateKey)
                                Call GetRelativeCoordinate(f, oxLine, oyLine, orgin, oxPoint, oyPoint, CoordinateKey)
                                Dim obj As GraphicsBlock = Transform3DTo2DGraphy(f, oxLine, oyLine, orgin, oxPoint, oyPoint, CoordinateKey)
                                If obj IsNot Nothing Then
                                    Dim faceArea As Double = obj.CalcArea
                                    If projFacedeArea < faceArea Then
                                        projFacedeArea = faceArea
                                    End If
                                End If
                            End If
                        Else
                            ' Non-planar faces compete directly with their Revit area in mm², so a
                            ' large curved face can win over every flat one.
                            Dim faceArea As Double = f.Area() * MILLiMETER * MILLiMETER
                            If projFacedeArea < faceArea Then
                                projFacedeArea = faceArea
                            End If
                        End If
                    Next
                Next
            Else
                ' Without cross lines, every exactly vertical planar face and every non-planar
                ' face competes, and the largest is kept.
                For Each s As Solid In solids
                    If s.Faces.Size <= 0 Then
                        Continue For
                    End If
                    For Each f As Face In s.Faces
                        If TypeOf f Is PlanarFace Then
                            '平面
                            Dim edgeArr As CurveArray = RevitGeometryLib.GeometryGraphy.GetFaceEdgesToCurveArray(f)

                            If f.ComputeNormal(New UV(0.5, 0.5)).Z < 0 OrElse f.ComputeNormal(New UV(0.5, 0.5)).Z > 0 Then
                                '向上向下面不计入
                                Continue For
                            End If
                            Dim oxLine As Line = Nothing, oyLine As Line = Nothing, ozLine As Line = Nothing
                            Dim orgin As XYZ = Nothing, oxPoint As XYZ = Nothing, oyPoint As XYZ = Nothing
                            Dim CoordinateKey As String = GetHashCodeByFamily(HashKeyStr.SinkCoordinateKey)
                            Call GetRelativeCoordinate(f, oxLine, oyLine, orgin, oxPoint, oyPoint, CoordinateKey)
                            Dim obj As GraphicsBlock = Transform3DTo2DGraphy(f, oxLine, oyLine, orgin, oxPoint, oyPoint, CoordinateKey)

                            If obj IsNot Nothing Then
                                Dim faceArea As Double = obj.CalcArea()
                                If projFacedeArea < faceArea Then
                                    projFacedeArea = faceArea
                                End If
                            End If
                        Else
                            Dim faceArea As Double = f.Area() * MILLiMETER * MILLiMETER
                            If projFacedeArea < faceArea Then
                                projFacedeArea = faceArea
                            End If
                        End If
                    Next
                Next
            End If
        End If
        ' The largest candidate in mm² is converted to m²; an element with no candidate returns
        ' zero.
        Return projFacedeArea * CENTIARE
    End Function
    Private Shared Function GetWallExteriorSideFace(ByVal elem As Element) As Face
        Dim sideFace As Face = Nothing

        ' Only walls are handled; any other element gives Nothing. HostObjectUtils lists
        ' references to the exterior side faces, and the first one that resolves to a geometry
        ' object is returned.
        If TypeOf elem Is Wall Then
            Dim hostWall As Wall = elem
            Dim sideFaces As List(Of Reference) = HostObjectUtils.GetSideFaces(hostWall, ShellLayerType.Exterior)
            If sideFaces IsNot Nothing AndAlso sideFaces.Count > 0 Then
                For Each f As Reference In sideFaces
                    sideFace = hostWall.GetGeometryObjectFromReference(f)
                    If sideFace IsNot Nothing Then
                        Exit For
                    End If
                Next
            End If
        End If
        Return sideFace
    End Function
    Private Function GetMidLine1(ByVal elem As Element, ByRef listDTPoint As List(Of Curve)) As List(Of Curve)
        ' Builds centrelines for each solid from its downward-facing planar faces and returns them
        ' all in one list; the list is empty when there are no solids.
        Dim solids As Solid() = GetSolids(elem)
        Dim listLine As New List(Of Curve)
        If solids Is Nothing Then
            Return listLine
        End If
        For Each s As Solid In solids
            Dim topBottomCol As New Collection
            Dim topBottomHoleMax As GraphicsBlock = Nothing
            ' Top of the solid in millimetres: the bounding-box maximum Z shifted by the box
            ' transform's origin, times 304.8. GetMidLine divides by 304.8 again, so the
            ' centrelines lie at this height in feet.
            Dim Max_Z As Double = (s.GetBoundingBox.Max + s.GetBoundingBox.Transform.Origin).Z * 304.8
            Dim haveNormalZface As Boolean = False
            For Each st As Face In s.Faces
                If Not TypeOf (st) Is PlanarFace Then
                    Continue For
                End If
                ' Downward-facing planar faces (normal Z below -0.0001) are flattened. Each outer
                ' outline is collected, and one of their holes is tracked.
                If st.ComputeNormal(New UV(0.5, 0.5)).Z < -0.0001 Then
                    Dim objs As GraphicsWithHole() = Nothing
                    TransformFaceToAreaGraphy(st, objs)
                    If objs IsNot Nothing Then
                        For Each obj As GraphicsWithHole In objs
                            topBottomCol.Add(obj.areaObj)
                            If obj.holeObjs IsNot Nothing AndAlso obj.holeObjs.Length > 0 Then
                                For Each holeObj As GraphicsBlock In obj.holeObjs
                                    If topBottomHoleMax Is Nothing Then
                                        topBottomHoleMax = holeObj
                                        Continue For
                                    End If
                                    ' The comparison replaces the tracked hole whenever a later
                                    ' hole has a smaller CalcArea, so the hole kept is the
                                    ' smallest one seen.
                                    If topBottomHoleMax.CalcArea > holeObj.CalcArea Then
                                        topBottomHoleMax = holeObj
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Next
            ' A solid without any downward planar outline gives no centrelines.
            If topBottomCol.Count = 0 Then
                Continue For
            End If
            ' UnionAreaGraphyCollinearLines returns at once on Nothing, so calling it before the
            ' hole test leaves a missing hole as Nothing.
            UnionAreaGraphyCollinearLines(topBottomHoleMax)
            ' Without a hole, the outline's own sides are paired with each other. With a hole, the
            ' outer outline is paired against the hole by the other GetMidLine overload.
            If topBottomHoleMax Is Nothing Then
                Dim maxObj As GraphicsBlock = Nothing
                If topBottomCol.Count = 1 Then
                    maxObj = topBottomCol.Item(1)
                    UnionAreaGraphyCollinearLines(maxObj)
                Else
                    ' With several outlines, GraphicsMathLib picks the largest one from the
                    ' collection.
                    maxObj = GraphicsMathLib.LayerObjectClass.GetMaxAreaGraphy(GraphicsMathLib.PubModule.CadObj, topBottomCol)
                    UnionAreaGraphyCollinearLines(maxObj)
                End If
                If maxObj Is Nothing Then
                    Continue For
                End If
                listLine.AddRange(GetMidLine(maxObj, Max_Z, listDTPoint))
            Else
                Dim maxTopBottomObj As GraphicsBlock = Nothing
                If topBottomCol.Count = 1 Then
                    maxTopBottomObj = topBottomCol.Item(1)
                Else
                    ' With a hole, the largest outline is found by a direct CalcArea comparison
                    ' instead.
                    For Each obj As GraphicsBlock In topBottomCol
                        If maxTopBottomObj Is Nothing Then
                            maxTopBottomObj = obj
                            Continue For
                        End If
                        If maxTopBottomObj.CalcArea < obj.CalcArea Then maxTopBottomObj = obj
                    Next
                End If
                UnionAreaGraphyCollinearLines(maxTopBottomObj)
                If maxTopBottomObj Is Nothing Then
                    Continue For
                End If
                listLine.AddRange(GetMidLine(maxTopBottomObj, topBottomHoleMax, Max_Z))
            End If

        Next
        Return listLine
    End Function
    ''' <summary>
    ''' 合并共线平行无缝对象
    ''' </summary>
    ''' <param name="areaObj"></param>
    Private Sub UnionAreaGraphyCollinearLines(ByRef areaObj As GraphicsBlock)
        ' Nothing leaves the reference untouched. Polylines with more than two points and unions
        ' with more than two items are rebuilt with merged runs; smaller shapes skip the rebuild
        ' but still pass through the union conversion at the end.
        If areaObj Is Nothing Then Return

        If TypeOf areaObj Is PolyLineBlock Then
            Dim poly As PolyLineBlock = areaObj
            If poly.ps.Length > 2 Then
                Dim arrPoly As PolyLineBlock() = Nothing
                Dim arrArc As ArcBlock() = Nothing
                Dim arr As PointDouble() = Nothing

                Dim pBeg As PointDouble = Nothing
                Dim pEnd As PointDouble = Nothing
                ' sInd is the first segment index after the last merged run; segments before it
                ' were already absorbed and are skipped.
                Dim sInd As Integer = 0
                For i As Integer = 0 To poly.ps.Length - 2
                    If i + 1 > poly.ps.Length - 1 Then Continue For
                    If sInd <> 0 Then
                        If i < sInd Then Continue For
                    End If
                    pBeg = poly.ps(i)
                    pEnd = poly.ps(i + 1)
                    ' arr collects the end points of every segment in the current run, two slots
                    ' at a time, with the end point stored before the start point.
                    If arr Is Nothing Then
                        ReDim arr(1)
                    Else
                        ReDim Preserve arr(arr.Length + 1)
                    End If
                    arr(arr.Length - 1) = pBeg
                    arr(arr.Length - 2) = pEnd

                    Dim isUnion As Boolean = False
                    ' The run grows while each next segment is parallel to the previous one in the
                    ' run, and the first non-parallel segment stops it. For example, if IsParallel
                    ' accepts the collinear pair, points (0,0),(1000,0),(2000,0),(2000,500) give
                    ' one merged segment (0,0)-(2000,0) followed by (2000,0)-(2000,500).
                    For j As Integer = i + 1 To poly.ps.Length - 2
                        If j + 1 > poly.ps.Length - 1 Then Exit For
                        If ComponentMath.IsParallel(pBeg, pEnd, poly.ps(j), poly.ps(j + 1)) = False Then Exit For
                        isUnion = True
                        pBeg = poly.ps(j)
                        pEnd = poly.ps(j + 1)
                        sInd = j + 1
                        ReDim Preserve arr(arr.Length + 1)
                        arr(arr.Length - 1) = pBeg
                        arr(arr.Length - 2) = pEnd
                    Next
                    ' A lone segment is rebuilt from its own two ends.
                    If isUnion = False Then
                        If arrPoly Is Nothing Then
                            ReDim arrPoly(0)
                        Else
                            ReDim Preserve arrPoly(arrPoly.Length)
                        End If
                        arrPoly(arrPoly.Length - 1) = LayerObjectClass.ConstructGraphy(pBeg, pEnd)
                    Else
                        ' For a run, ComponentMath.OrderLineArc rearranges the collected points
                        ' against segment i, and the merged segment spans the first and last
                        ' entries it leaves in arr.
                        Call ComponentMath.OrderLineArc(arr, LayerObjectClass.ConstructGraphy(poly.ps(i), poly.ps(i + 1)))
                        If arr IsNot Nothing AndAlso arr.Length >= 2 Then
                            If arrPoly Is Nothing Then
                                ReDim arrPoly(0)
                            Else
                                ReDim Preserve arrPoly(arrPoly.Length)
                            End If
                            arrPoly(arrPoly.Length - 1) = LayerObjectClass.ConstructGraphy(arr(0), arr(arr.Length - 1))
                        End If
                    End If
                    ' arr is cleared so the next run starts from an empty point list.
                    arr = Nothing
                Next
                If arrPoly IsNot Nothing Then
                    ' A new outline is built from the rebuilt segments, with no arcs for a
                    ' polyline source; if construction returns Nothing the original outline is
                    ' kept.
                    Dim nObj As GraphicsBlock = LayerObjectClass.ConstructAreaGraphy(arrPoly, arrArc)
                    If nObj IsNot Nothing Then
                        areaObj = nObj
                    End If
                End If
            End If
        ElseIf TypeOf areaObj Is UnionBlock Then
            Dim union As UnionBlock = areaObj
            If union.data.Count > 2 Then
                Dim arrPoly As PolyLineBlock() = Nothing
                Dim arrArc As ArcBlock() = Nothing
                Dim arr As PointDouble() = Nothing

                Dim pBeg As PointDouble = Nothing
                Dim pEnd As PointDouble = Nothing
                Dim sInd As Integer = 0
                Dim colObj As Collection = union.data
                If colObj IsNot Nothing AndAlso colObj.Count > 0 Then
                    ' Collection items are 1-based, so the loop runs from 1 to Count inclusive.
                    For i As Integer = 1 To colObj.Count

                        ' Arcs never start a run, and a run also ends when it reaches an arc. Each arc
                        ' is kept as it is for the rebuilt outline.
                        If TypeOf colObj.Item(i) Is ArcBlock Then
                            If arrArc Is Nothing Then
                                ReDim arrArc(0)
                            Else
                                ReDim Preserve arrArc(arrArc.Length)
                            End If
                            arrArc(arrArc.Length - 1) = colObj.Item(i)
                            Continue For
                        End If

                        ' Items up to and including sInd were absorbed into the previous run.
                        If sInd <> 0 Then If i <= sInd Then Continue For

                        CType(colObj.Item(i), GraphicsBlock).GetBegEndPoint(pBeg, pEnd)

                        If arr Is Nothing Then
                            ReDim arr(1)
                        Else
                            ReDim Preserve arr(arr.Length + 1)
                        End If
                        arr(arr.Length - 1) = pBeg
                        arr(arr.Length - 2) = pEnd

                        Dim isUnion As Boolean = False
                        For j As Integer = i + 1 To colObj.Count
                            If j > colObj.Count Then Exit For

                            Dim p1 As PointDouble = Nothing, p2 As PointDouble = Nothing
                            CType(colObj.Item(j), GraphicsBlock).GetBegEndPoint(p1, p2)

                            ' The run stops at the first item that is not parallel to the run's
                            ' last item, or at an arc.
                            If ComponentMath.IsParallel(pBeg, pEnd, p1, p2) = False OrElse TypeOf (colObj.Item(j)) Is ArcBlock Then Exit For

                            isUnion = True

                            pBeg = p1
                            pEnd = p2
                            sInd = j
                            ReDim Preserve arr(arr.Length + 1)
                            arr(arr.Length - 1) = pBeg
                            arr(arr.Length - 2) = pEnd
                        Next

                        If isUnion = False Then
                            If TypeOf (colObj.Item(i)) Is PolyLineBlock Then
                                If arrPoly Is Nothing Then
                                    ReDim arrPoly(0)
                                Else
                                    ReDim Preserve arrPoly(arrPoly.Length)
                                End If
                                ' An unmerged polyline item goes into the rebuilt outline as it
                                ' stands.
                                arrPoly(arrPoly.Length - 1) = colObj.Item(i)
                            ElseIf TypeOf (colObj.Item(i)) Is ArcBlock Then
                                If arrArc Is Nothing Then
                                    ReDim arrArc(0)
                                Else
                                    ReDim Preserve arrArc(arrArc.Length)
                                End If
                                arrArc(arrArc.Length - 1) = colObj.Item(i)
                            End If
                        Else
                            ' OrderLineArc is given the run's first item, and the merged line
                            ' spans the first and last points it leaves in arr.
                            Call ComponentMath.OrderLineArc(arr, colObj.Item(i))
                            If arr IsNot Nothing AndAlso arr.Length >= 2 Then
                                If arrPoly Is Nothing Then
                                    ReDim arrPoly(0)
                                Else
                                    ReDim Preserve arrPoly(arrPoly.Length)
                                End If
                                arrPoly(arrPoly.Length - 1) = LayerObjectClass.ConstructGraphy(arr(0), arr(arr.Length - 1))
                            End If
                        End If
                        arr = Nothing
                    Next
                End If
                If arrPoly IsNot Nothing Then
                    Dim nObj As GraphicsBlock = LayerObjectClass.ConstructAreaGraphy(arrPoly, arrArc)
                    If nObj IsNot Nothing Then
                        areaObj = nObj
                    End If
                End If
            End If
        End If

        ' Whatever branch ran, the result goes through LayerObjectClass.UionObjToUnion; when that
        ' yields an object it replaces areaObj, otherwise the outline stays as it was.
        Dim nUnion As GraphicsBlock = Nothing
        LayerObjectClass.UionObjToUnion(areaObj, nUnion)
        If nUnion Is Nothing Then Return
        areaObj = nUnion
    End Sub

    Private Function GetMidLine(ByVal Areaobj As GraphicsBlock, ByVal height As Double, ByRef listDTPoint As List(Of Curve), Optional ByRef width As Double = 0.0) As List(Of Curve)
        ' Same-type parallel items of the outline are grouped by their rounded distance, the
        ' distance shared by the most pairs is taken as the strip width, and each usable pair
        ' gives one centreline at the given height. The outline must be a UnionBlock, since the
        ' cast below fails for any other type.
        Dim lines As New List(Of Curve)
        Dim dicLine As New Dictionary(Of Integer, List(Of TrenchInfo))
        Dim areaCol As Collection = CType(Areaobj, UnionBlock).data
        ' Every unordered pair of items is checked once, and pairs of different block types never
        ' match.
        For i As Integer = 1 To areaCol.Count - 1
            Dim f As GraphicsBlock = areaCol(i)
            For j As Integer = i + 1 To areaCol.Count
                Dim n As GraphicsBlock = areaCol(j)
                If f.GetType IsNot n.GetType Then Continue For
                If LayerObjectClass.IsParallelObj(f, n) = True Then
                    ' GetTowObjDist returns a Double that is rounded to an Integer key here, so
                    ' pairs whose distances round to the same whole value share a bucket; a zero
                    ' distance is ignored.
                    Dim dis As Integer = GetTowObjDist(f, n)
                    If dis = 0 Then Continue For
                    Dim layLs As List(Of TrenchInfo) = Nothing
                    If dicLine.ContainsKey(dis) Then
                        layLs = dicLine(dis)
                    Else
                        layLs = New List(Of TrenchInfo)
                        dicLine.Add(dis, layLs)
                    End If
                    Dim lay As New TrenchInfo
                    lay.Obj1 = f
                    lay.Obj2 = n
                    lay.width = dis
                    layLs.Add(lay)
                End If
            Next
        Next
        ' An outline with an odd number of items cannot be split into paired sides and gives no
        ' centrelines.
        If areaCol.Count Mod 2 = 1 Then Return lines
        Dim tempLs As List(Of TrenchInfo) = Nothing
        Dim t As Integer = Integer.MaxValue
        ' A bucket needs at least n/2 - 1 pairs to win, where n is the item count. A bucket with
        ' more pairs raises the bar, and among equal counts the smaller distance wins. Example: a
        ' 2000 × 300 rectangle has n = 4, so minC = 1; the 300 and 2000 buckets each hold one
        ' pair, and 300 is chosen.
        Dim minC As Integer = CInt(areaCol.Count / 2 - 1)
        For Each s As KeyValuePair(Of Integer, List(Of TrenchInfo)) In dicLine
            If s.Value.Count > minC Then
                t = s.Key
                tempLs = s.Value
                minC = s.Value.Count
            ElseIf s.Value.Count = minC Then
                If s.Key < t Then
                    t = s.Key
                    tempLs = s.Value
                End If
            End If
        Next
        If tempLs Is Nothing Then
            Return lines
        End If
        ' width reports the chosen distance in the outline's 2D units.
        width = t
        '基于面积框，将相邻的所有折角处的线根据相邻直线交点得到
        Dim dicUseObj As New Dictionary(Of Integer, GraphicsBlock)
        ' A segment already used in an accepted pair is not reused for another pair.
        For Each f As TrenchInfo In tempLs
            Dim obj1 As GraphicsBlock = f.Obj1
            Dim obj2 As GraphicsBlock = f.Obj2
            If dicUseObj.ContainsValue(f.Obj1) OrElse dicUseObj.ContainsValue(f.Obj2) Then Continue For
            Dim objPt1 As PointDouble = ComponentMath.GetLineArcMiddlePoint(obj1)
            Dim objPt2 As PointDouble = ComponentMath.GetLineArcMiddlePoint(obj2)
            Dim linkLine As PolyLineBlock = LayerObjectClass.ConstructGraphy(objPt1, objPt2)
            Dim isIntersect As Boolean = False
            Dim midPt As PointDouble = ComponentMath.GetLineArcMiddlePoint(linkLine)
            ' The link between the two segment midpoints is kept only when IsVisible accepts its
            ' midpoint against the outline and the link crosses no other item of the outline.
            If LayerObjectClass.IsVisible(Areaobj, midPt) = False Then Continue For
            For Each o As GraphicsBlock In areaCol
                If o Is f.Obj1 OrElse o Is f.Obj2 Then Continue For
                If IsTowObjIntersect(o, linkLine) = True Then
                    isIntersect = True
                    Exit For
                End If
            Next
            If isIntersect = True Then Continue For
            dicUseObj.Add(f.Obj1.GetHashCode, f.Obj1)
            dicUseObj.Add(f.Obj2.GetHashCode, f.Obj2)

            Dim sp1 As New PointDouble, ep1 As New PointDouble
            obj1.GetBegEndPoint(sp1, ep1)
            Dim sp2 As New PointDouble, ep2 As New PointDouble
            obj2.GetBegEndPoint(sp2, ep2)

            ' 2D coordinates are treated as millimetres and divided by 304.8 to give Revit feet,
            ' all placed at the given height.
            Dim p1s As XYZ = New XYZ(sp1.X / 304.8, sp1.Y / 304.8, height / 304.8)
            Dim p1e As XYZ = New XYZ(ep1.X / 304.8, ep1.Y / 304.8, height / 304.8)
            Dim p2s As XYZ = New XYZ(sp2.X / 304.8, sp2.Y / 304.8, height / 304.8)
            Dim p2e As XYZ = New XYZ(ep2.X / 304.8, ep2.Y / 304.8, height / 304.8)

            ' If the second segment runs opposite to the first (angle within 0.001 of π), its ends
            ' are swapped so that start pairs with start and end with end before averaging.
            If Abs((p1e - p1s).AngleTo(p2e - p2s) - Math.PI) < 0.001 Then
                Dim p As XYZ = p2s
                p2s = p2e
                p2e = p
            End If

            ' Centreline ends are the averages of matching ends. For sides (0,0)-(2000,0) and
            ' (0,300)-(2000,300), they are (0,150) and (2000,150) before conversion.
            Dim np1 As XYZ = (p1s + p2s) / 2.0
            Dim np2 As XYZ = (p1e + p2e) / 2.0
            Dim line1 As Line = Line.CreateBound(p1s, p2s)
            Dim line2 As Line = Line.CreateBound(p1e, p2e)

            ' The two cross lines joining the matching ends are recorded in listDTPoint.
            listDTPoint.Add(line1)
            listDTPoint.Add(line2)

            If TypeOf obj1 Is PolyLineBlock Then
                Dim line3 As Line = Line.CreateBound(np1, np2)
                lines.Add(line3)
            Else

                ' For arc pairs, the centreline is an arc through both averaged ends and the link
                ' midpoint.
                Dim p3 As XYZ = New XYZ(midPt.X / 304.8, midPt.Y / 304.8, height / 304.8)
                Dim arcCurve As Arc = Arc.Create(np1, np2, p3)
                lines.Add(arcCurve)
            End If
        Next
        ' The result must hold exactly n/2 - 1 curves, so a rectangle gives one. Otherwise lines,
        ' listDTPoint and width are all reset, and the caller receives no centreline from this
        ' outline.
        If lines.Count() <> (areaCol.Count() / 2 - 1) Then
            lines = New List(Of Curve)
            listDTPoint = New List(Of Curve)
            width = 0.0
        End If

        Return lines
    End Function
    Public Sub TransformFaceToAreaGraphy(ByVal f As Face, ByRef objs As GraphicsWithHole())
        ' Only planar faces are handled; for any other face objs is left as passed. Each edge loop
        ' becomes one outline, and the outlines are sorted into outer boundaries, each carrying
        ' the loops it fully contains as holes.
        If f Is Nothing OrElse TypeOf (f) IsNot PlanarFace Then Return
        Dim temArr As Autodesk.Revit.DB.CurveArray() = Nothing
        Dim resultAreaObjArr As GraphicsBlock() = Nothing
        For Each eArr As EdgeArray In f.EdgeLoops
            Dim temp As Collection = TransformEdgeArrayToLineArcCollection(eArr)
            If temp Is Nothing OrElse temp.Count = 0 Then
                Continue For
            End If
            Dim objTemp As GraphicsBlock = Nothing
            GetGraphyByObjCol(temp, objTemp)
            If objTemp Is Nothing Then
                Continue For
            End If
            If resultAreaObjArr Is Nothing Then
                ReDim resultAreaObjArr(0)
            Else
                ReDim Preserve resultAreaObjArr(resultAreaObjArr.Length)
            End If
            resultAreaObjArr(resultAreaObjArr.Length - 1) = objTemp
        Next
        If (resultAreaObjArr Is Nothing) Then
            Return
        End If
        ' A single loop is the outline itself, with no holes.
        If resultAreaObjArr.Length = 1 Then
            ReDim objs(0)
            Dim result As New GraphicsWithHole()
            result.areaObj = resultAreaObjArr(0)
            objs(0) = result
        Else
            For i As Integer = 0 To resultAreaObjArr.Length - 1
                Dim obj As GraphicsBlock = resultAreaObjArr(i)
                Dim result As New GraphicsWithHole()
                result.areaObj = obj
                For j As Integer = 0 To resultAreaObjArr.Length - 1
                    If i = j Then
                        Continue For
                    End If
                    Dim ob As GraphicsBlock = resultAreaObjArr(j)
                    ' A loop fully contained by another loop is treated as a hole rather than an
                    ' outline, and is dropped from the result.
                    If LayerObjectClass.IsFullContain(ob, obj) Then
                        result.areaObj = Nothing
                        result.holeObjs = New GraphicsBlock(0) {}
                        Exit For
                    End If
                    ' Loops that this outline fully contains are attached as its holes.
                    If LayerObjectClass.IsFullContain(obj, ob) Then
                        result.AddHole(ob)
                    End If
                Next
                ' objs grows by one entry for each outline that does not lie inside another loop.
                If result.areaObj IsNot Nothing Then
                    If objs Is Nothing Then
                        ReDim objs(0)
                    Else
                        ReDim Preserve objs(objs.Length)
                    End If
                    objs(objs.Length - 1) = result
                End If
            Next
        End If

    End Sub
    Public Function TransformEdgeArrayToLineArcCollection(ByVal edgeArr As EdgeArray) As Collection
        ' Edges are turned into curves first, then into the line and arc items that the 2D outline
        ' builder takes.
        Dim curveArr As CurveArray = TransformEdgeArrayToCurveArray(edgeArr)
        Return TransformCurveArrayToLineArcCollection(curveArr)
    End Function
    Public Function TransformEdgeArrayToCurveArray(ByVal edgeArr As EdgeArray) As CurveArray
        Dim curveArr As New CurveArray
        ' Null or empty edge arrays give an empty CurveArray rather than Nothing.
        If edgeArr Is Nothing OrElse edgeArr.Size = 0 Then
            Return curveArr
        End If
        For Each e As Edge In edgeArr
            curveArr.Append(e.AsCurve)
        Next
        Return curveArr
    End Function
    Private Function GetMidLine(ByVal Areaobj As GraphicsBlock, ByVal holeObj As GraphicsBlock, ByVal height As Double) As List(Of Curve)
        ' Segments of the outer outline are paired with parallel segments of the hole. Both must
        ' be UnionBlocks with the same item count, and each accepted pair yields a centreline at
        ' the given height as in the outline-only overload.
        Dim lines As New List(Of Curve)
        Dim dicLine As New Dictionary(Of Integer, List(Of TrenchInfo))
        Dim layers As New List(Of GraphicsBlock)
        Dim areaCol As Collection = (CType(Areaobj, UnionBlock)).data
        Dim holeCol As Collection = (CType(holeObj, UnionBlock)).data
        If areaCol.Count <> holeCol.Count Then
            Return lines
        End If
        ' layers ends up holding every outline item plus every hole item, which are added during
        ' the first outer pass; the link lines are checked against this set.
        For i As Integer = 1 To areaCol.Count
            Dim f As GraphicsBlock = areaCol.Item(i)
            layers.Add(f)
            For j As Integer = 1 To holeCol.Count

                Dim n As GraphicsBlock = holeCol.Item(j)

                If (i = 1) Then
                    layers.Add(n)
                End If

                If f.GetType() IsNot n.GetType() Then
                    Continue For
                End If
                If LayerObjectClass.IsParallelObj(f, n) = True Then
                    Dim dis As Integer = GetTowObjDist(f, n)
                    If dis = 0 Then
                        Continue For
                    End If

                    Dim layLs As List(Of TrenchInfo) = Nothing

                    If dicLine.ContainsKey(dis) Then
                        layLs = dicLine(dis)
                    Else
                        layLs = New List(Of TrenchInfo)
                        dicLine.Add(dis, layLs)
                    End If

                    Dim lay As New TrenchInfo
                    lay.Obj1 = f
                    lay.Obj2 = n
                    lay.width = dis

                    layLs.Add(lay)
                End If

            Next
        Next

        Dim tempLs As List(Of TrenchInfo) = Nothing
        Dim t As Integer = Integer.MaxValue

        ' layers holds 2n items, so a distance bucket needs at least n - 1 outline-to-hole pairs;
        ' more pairs, or an equal count at a smaller distance, replaces the choice.
        Dim minC As Integer = CInt(layers.Count / 2 - 1)
        For Each s As KeyValuePair(Of Integer, List(Of TrenchInfo)) In dicLine
            If s.Value.Count > minC Then
                t = s.Key
                tempLs = s.Value
                minC = s.Value.Count
            ElseIf s.Value.Count = minC Then
                If s.Key < t Then
                    t = s.Key
                    tempLs = s.Value
                End If
            End If
        Next
        If tempLs Is Nothing Then
            Return lines
        End If


        '基于面积框，将相邻的所有折角处的线根据相邻直线交点得到
        Dim dicUseObj As New Dictionary(Of Integer, GraphicsBlock)
        For Each f As TrenchInfo In tempLs
            Dim obj1 As GraphicsBlock = f.Obj1
            Dim obj2 As GraphicsBlock = f.Obj2

            If dicUseObj.ContainsValue(f.Obj1) OrElse dicUseObj.ContainsValue(f.Obj2) Then
                Continue For
            End If

            Dim objPt1 As PointDouble = ComponentMath.GetLineArcMiddlePoint(obj1)
            Dim objPt2 As PointDouble = ComponentMath.GetLineArcMiddlePoint(obj2)


            Dim linkLine As PolyLineBlock = LayerObjectClass.ConstructGraphy(objPt1, objPt2)

            Dim isIntersect As Boolean = False

            Dim midPt As PointDouble = ComponentMath.GetLineArcMiddlePoint(linkLine)

            If LayerObjectClass.IsVisible(Areaobj, midPt) = False Then
                Continue For
            End If

            ' The link midpoint must lie within the outline and not within the hole.
            If LayerObjectClass.IsVisible(holeObj, midPt) Then
                Continue For
            End If


            For Each o As GraphicsBlock In layers

                If o Is f.Obj1 OrElse o Is f.Obj2 Then
                    Continue For
                End If
                If IsTowObjIntersect(o, linkLine) = True Then

                    isIntersect = True
                    Exit For
                End If
            Next
            If isIntersect = True Then
                Continue For
            End If

            dicUseObj.Add(f.Obj1.GetHashCode, f.Obj1)
            dicUseObj.Add(f.Obj2.GetHashCode, f.Obj2)

            Dim sp1 As New PointDouble, ep1 As New PointDouble
            obj1.GetBegEndPoint(sp1, ep1)
            Dim sp2 As New PointDouble, ep2 As New PointDouble
            obj2.GetBegEndPoint(sp2, ep2)


            Dim p1s As XYZ = New XYZ(sp1.X / 304.8, sp1.Y / 304.8, height / 304.8)
            Dim p1e As XYZ = New XYZ(ep1.X / 304.8, ep1.Y / 304.8, height / 304.8)
            Dim p2s As XYZ = New XYZ(sp2.X / 304.8, sp2.Y / 304.8, height / 304.8)
            Dim p2e As XYZ = New XYZ(ep2.X / 304.8, ep2.Y / 304.8, height / 304.8)

            If Abs((p1e - p1s).AngleTo(p2e - p2s) - Math.PI) < 0.001 Then
                Dim p As XYZ = p2s
                p2s = p2e
                p2e = p
            End If

            Dim np1 As XYZ = (p1s + p2s) / 2.0
            Dim np2 As XYZ = (p1e + p2e) / 2.0

            If (TypeOf (f.Obj1) Is PolyLineBlock) Then
                Dim line3 As Line = Line.CreateBound(np1, np2)
                lines.Add(line3)
            Else

                Dim p3 As XYZ = New XYZ(midPt.X / 304.8, midPt.Y / 304.8, height / 304.8)
                Dim arcCurve As Arc = Arc.Create(np1, np2, p3)
                lines.Add(arcCurve)
            End If
        Next
        ' One centreline is required for each outline item, e.g. four for a square ring; any other
        ' count discards them all.
        If lines.Count() <> areaCol.Count() Then
            lines = New List(Of Curve)
        End If

        Return lines
    End Function

    Private Function IsTowObjIntersect(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As Boolean
        ' Polylines are tested as their begin-to-end segment, and arcs by the centre and radius
        ' taken from their bounding rectangle. Arc angles are used as the range from 360 minus the
        ' end angle to 360 minus the start angle.
        If TypeOf obj1 Is PolyLineBlock Then
            If TypeOf obj2 Is PolyLineBlock Then
                Dim pBeg1 As New PointDouble, pEnd1 As New PointDouble
                obj1.GetBegEndPoint(pBeg1, pEnd1)
                Dim pBeg2 As New PointDouble, pEnd2 As New PointDouble
                obj2.GetBegEndPoint(pBeg2, pEnd2)

                Dim tmp As PointDouble = ComponentMath.GetTowLineIntersecPt(pBeg1, pEnd1, pBeg2, pEnd2)
                ' No intersection point, or a point outside either segment, means no intersection;
                ' otherwise control reaches the final Return True.
                If ComponentMath.IsPtDblNothing(tmp) = True Then
                    Return False
                End If

                If ComponentMath.IsLineLineBreak(pBeg1, pEnd1, pBeg2, pEnd2, tmp) = False Then
                    Return False
                End If
            Else
                Dim pBeg1 As New PointDouble, pEnd1 As New PointDouble
                obj1.GetBegEndPoint(pBeg1, pEnd1)

                Dim Orgin As PointDouble = ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
                Dim Radius As Double = ComponentMath.GetRadiusByMbr(obj2.DblMbr)

                Dim sAng As Double = 360 - (CType(obj2, ArcBlock)).EndAng
                Dim eAng As Double = 360 - (CType(obj2, ArcBlock)).StartAng
                Dim crossPts() As PointDouble = Nothing
                ComponentMath.GetArcLineIntersectPt(pBeg1, pEnd1, Orgin, Radius, sAng, eAng, crossPts)
                ' Fewer than two line-circle crossing points count as no intersection; otherwise
                ' any crossing that lies within the arc's range and on the line segment makes the
                ' result true.
                If crossPts Is Nothing OrElse crossPts.Length < 2 Then Return False

                For j As Integer = 0 To crossPts.Length - 1
                    If ComponentMath.IsBreakArc(Orgin, Radius, sAng, eAng, crossPts(j)) = True Then
                        If ComponentMath.IsBreakLine(pBeg1, pEnd1, crossPts(j)) = False Then Continue For
                        Return True
                    End If
                Next
                Return False
            End If
        Else
            If TypeOf obj2 Is PolyLineBlock Then
                Dim pBeg2 As New PointDouble, pEnd2 As New PointDouble
                obj2.GetBegEndPoint(pBeg2, pEnd2)
                Dim Orgin As PointDouble = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                Dim Radius As Double = ComponentMath.GetRadiusByMbr(obj1.DblMbr)

                Dim sAng As Double = 360 - (CType(obj1, ArcBlock)).EndAng
                Dim eAng As Double = 360 - (CType(obj1, ArcBlock)).StartAng
                Dim crossPts() As PointDouble = Nothing
                ComponentMath.GetArcLineIntersectPt(pBeg2, pEnd2, Orgin, Radius, sAng, eAng, crossPts)
                If crossPts Is Nothing OrElse crossPts.Length < 2 Then Return False

                For j As Integer = 0 To crossPts.Length - 1
                    If ComponentMath.IsBreakArc(Orgin, Radius, sAng, eAng, crossPts(j)) = True Then
                        If ComponentMath.IsBreakLine(pBeg2, pEnd2, crossPts(j)) = False Then Continue For
                        Return True
                    End If
                Next
                Return False
            Else
                Dim Orgin1 As PointDouble = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                Dim Radius1 As Double = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                Dim sAng1 As Double = 360 - (CType(obj1, ArcBlock)).EndAng
                Dim eAng1 As Double = 360 - (CType(obj1, ArcBlock)).StartAng

                Dim Orgin2 As PointDouble = ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
                Dim Radius2 As Double = ComponentMath.GetRadiusByMbr(obj2.DblMbr)
                Dim sAng2 As Double = 360 - (CType(obj2, ArcBlock)).EndAng
                Dim eAng2 As Double = 360 - (CType(obj2, ArcBlock)).StartAng

                Dim crossPts() As PointDouble = Nothing
                ' Two arcs intersect when a circle-circle crossing lies within both arcs' angle
                ' ranges.
                ComponentMath.GetTowArcIntersectPt(Orgin1, Radius1, Orgin2, Radius2, crossPts)
                If crossPts Is Nothing OrElse crossPts.Length < 2 Then Return False

                For j As Integer = 0 To crossPts.Length - 1
                    If ComponentMath.IsBreakArc(Orgin1, Radius1, sAng1, eAng1, crossPts(j)) = True Then
                        If ComponentMath.IsBreakArc(Orgin2, Radius2, sAng2, eAng2, crossPts(j)) = False Then Continue For
                        Return True
                    End If
                Next
                Return False
            End If

        End If

        ' Only the line-line case arrives here, after both of its rejection tests have passed.
        Return True
    End Function


    ''' <summary>
    ''' 计算点到平面的距离
    ''' </summary>
    ''' <param name="planar"></param>
    ''' <param name="pt"></param>
    ''' <returns></returns>
    Private Function CalcPointToFaceDistance(ByVal planar As PlanarFace, ByVal pt As XYZ) As Double
        ' Distance in millimetres from pt to the face's plane along the unit normal; missing
        ' inputs give Integer.MaxValue as a large distance.
        If planar Is Nothing OrElse pt Is Nothing Then Return Integer.MaxValue
        Dim faceDi As XYZ = CType(planar, Face).ComputeNormal(New UV(0.5, 0.5)).Normalize
        Return Abs(faceDi.DotProduct(pt - planar.Origin)) * MILLiMETER
    End Function
    Private Function GetPointToPlanarFace(ByVal pt As XYZ, planar As PlanarFace) As Double
        ' The same plane distance as CalcPointToFaceDistance, but left in feet to match the 0.0001
        ' tolerance used by its caller.
        Dim faceDi As XYZ = CType(planar, Face).ComputeNormal(New UV(0.5, 0.5)).Normalize
        Return Abs(faceDi.DotProduct(pt - planar.Origin))
    End Function

    ''' <summary>
    ''' 获取两个图形对象之间的最短间距
    ''' </summary>
    ''' <param name="obj1"></param>
    ''' <param name="obj2"></param>
    ''' <returns></returns>
    Private Shared Function GetTowObjDist(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As Double
        ' For two polylines, the result is the distance from the second line's start point to the
        ' first line, and only the first two points of each are read. Two arcs give their radius
        ' difference, mixed types give -1, and a first object of neither type gives 0. Both
        ' callers round the result to an Integer.
        Dim dist As Double
        If TypeOf obj1 Is PolyLineBlock Then
            If TypeOf obj2 Is PolyLineBlock Then
                Dim pBeg1 As PointDouble = CType(obj1, PolyLineBlock).ps(0)
                Dim pEnd1 As PointDouble = CType(obj1, PolyLineBlock).ps(1)
                Dim pBeg2 As PointDouble = CType(obj2, PolyLineBlock).ps(0)
                Dim pEnd2 As PointDouble = CType(obj2, PolyLineBlock).ps(1)
                dist = ComponentMath.GetPtToLine(pBeg1, pEnd1, pBeg2)
            Else
                dist = -1
            End If
        ElseIf TypeOf obj1 Is ArcBlock Then
            If TypeOf obj2 Is ArcBlock Then
                Dim r1 As Double = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                Dim r2 As Double = ComponentMath.GetRadiusByMbr(obj2.DblMbr)
                dist = Math.Abs(r1 - r2)
            Else
                dist = -1
            End If
        End If
        Return dist
    End Function

    ''' <summary>
    ''' 获取最大面积图形
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <returns>返回图形</returns>
    Private Function GetMaxAreaGraphy(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element) As GraphicsBlock

        ' Top and bottom faces become 2D outlines tagged with their Z, and the largest outline is
        ' returned; Nothing when there is no such face.
        Dim topBottomEdgeColCol As Collection = GetAllTopBottomEdgeColCol(doc, elem)
        If topBottomEdgeColCol Is Nothing OrElse topBottomEdgeColCol.Count = 0 Then
            Return Nothing
        End If

        Dim topBottomZValueGraphy As Collection = Nothing
        Dim count As Integer

        count = 0
        topBottomZValueGraphy = GetGraphyAndZValueByEdgeColCol(topBottomEdgeColCol, count)
        Dim maxGraphy As GraphicsBlock = Nothing
        '获取顶空间部和底部空间面积最大的
        RetriveMaxGraphyAndZValue(topBottomZValueGraphy, maxGraphy, 0.0)


        ' RetriveMaxGraphyAndZValue also reports the chosen outline's Z, which is discarded here;
        ' only the graphic is returned.
        Return maxGraphy
    End Function


    Private Shared Function GetGraphyAndZValueByEdgeColCol(topBottomEdgeColCol As Collection, ByRef count As Integer) As Collection
        ' Results are stored flat in one Collection as alternating entries: an outline at each odd
        ' position and its Z at the following even position. RetriveMaxGraphyAndZValue relies on
        ' this layout.
        Dim topBottomZValueGraphy As New Collection
        For Each edgeCol As Collection In topBottomEdgeColCol

            If edgeCol Is Nothing OrElse edgeCol.Count = 0 Then
                Continue For
            End If
            Dim firstCurve As Autodesk.Revit.DB.Curve = edgeCol(1)
            ' The Z of a loop is the start point of its first curve, in feet.
            Dim z As Double = firstCurve.GetEndPoint(0).Z
            Dim tmpObj As GraphicsBlock = Nothing

            GetGraphyByObjCol(edgeCol, tmpObj)

            If (tmpObj Is Nothing) Then
                Continue For
            End If

            topBottomZValueGraphy.Add(tmpObj)
            topBottomZValueGraphy.Add(z)

            ' count tallies the outline-and-Z pairs added.
            count += 1

        Next
        Return topBottomZValueGraphy
    End Function

    Private Shared Sub RetriveMaxGraphyAndZValue(topBottomZValueGraphy As Collection, ByRef maxGraphy As GraphicsBlock, ByRef maxGraphy_Z As Double)
        If topBottomZValueGraphy Is Nothing OrElse topBottomZValueGraphy.Count = 0 Then
            Return
        End If
        ' Starts from the first pair and walks the pairs with Step 2, so i is an outline and i + 1
        ' is its Z.
        maxGraphy = topBottomZValueGraphy(1)
        maxGraphy_Z = topBottomZValueGraphy(2)

        For i As Integer = 1 To topBottomZValueGraphy.Count Step 2

            ' A strictly larger area wins, and areas within 1.0 of each other go to the lower Z.
            ' Example: 5,000,000.4 at Z 3.0, then 5,000,000.0 at Z 0.0. The second is not larger,
            ' but the difference of 0.4 is below 1.0 and 0.0 < 3.0, so the second is chosen.
            If maxGraphy.CalcArea < CType(topBottomZValueGraphy(i), GraphicsBlock).CalcArea Then
                maxGraphy = topBottomZValueGraphy(i)
                maxGraphy_Z = topBottomZValueGraphy(i + 1)
            ElseIf Abs(maxGraphy.CalcArea - CType(topBottomZValueGraphy(i), GraphicsBlock).CalcArea) < 1.0 Then '比较面积近乎相等的时候选择ZValue小的
                If topBottomZValueGraphy(i + 1) < maxGraphy_Z Then
                    maxGraphy_Z = topBottomZValueGraphy(i + 1)
                    maxGraphy = topBottomZValueGraphy(i)
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' 取得所有的顶部和底部的边缘线集合
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elm"></param>
    ''' <returns></returns>
    Private Function GetAllTopBottomEdgeColCol(ByVal doc As Document, ByVal elm As Element) As Collection
        ' Builds one collection of line and arc items for each top or bottom planar face. The
        ' class's own GetFaceEdgesToCurveArray is used, so only the first non-empty edge loop of
        ' each face is converted.
        Dim returnCol As New Collection
        Dim topABottomFaceArr As FaceArray = GetAllTopBottomPlanarFaces(elm)
        For Each f As Face In topABottomFaceArr
            Dim curveArr As CurveArray = GetFaceEdgesToCurveArray(f)
            Dim lineArcCollection As Collection = TransformCurveArrayToLineArcCollection(curveArr)
            returnCol.Add(lineArcCollection)
        Next
        Return returnCol
    End Function

    ''' <summary>
    ''' 取所有Solids的Faces
    ''' </summary>
    ''' <param name="solids"></param>
    ''' <returns></returns>
    Private Function GetSolidsFaces(ByVal solids As Solid()) As FaceArray
        ' Collects every face of every non-null solid into one FaceArray; empty input gives an
        ' empty array.
        Dim faces As New FaceArray
        If solids Is Nothing OrElse solids.Length = 0 Then
            Return faces
        End If
        For Each s As Solid In solids
            If s Is Nothing OrElse s.Faces.Size <= 0 Then
                Continue For
            End If
            For Each f As Face In s.Faces
                faces.Append(f)
            Next
        Next
        Return faces
    End Function

    ''' <summary>
    ''' 取得顶面和底面所有的PlanarFace
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Private Function GetAllTopBottomPlanarFaces(ByVal elem As Element) As FaceArray
        ' Top and bottom faces include sloped ones. A planar face counts when its normal Z is not
        ' exactly zero and its normal lies within 60° of +Z or of −Z, with a 0.001 rad tolerance
        ' at the limits. A roof face sloped 30° passes; a face tilted 70° from horizontal does
        ' not.
        Dim returnFaceArr As New FaceArray
        Dim solids As Solid() = GetSolids(elem)
        Dim faces As FaceArray = GetSolidsFaces(solids)
        For Each f As Face In faces
            If f Is Nothing OrElse TypeOf (f) IsNot PlanarFace Then
                Continue For
            End If

            If f.ComputeNormal(New UV(0.5, 0.5)).Z < 0.0 OrElse f.ComputeNormal(New UV(0.5, 0.5)).Z > 0 Then
                If f.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) < (Math.PI / 3) _
                OrElse f.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) > (2 * Math.PI / 3) _
                OrElse Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) - (Math.PI / 3)) < 0.001 _
                OrElse Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) - (2 * Math.PI / 3)) < 0.001 Then
                    returnFaceArr.Append(f)
                    Continue For
                End If
            End If
        Next
        Return returnFaceArr
    End Function

    ''' <summary>
    ''' 取得Face的所有Edge成CurveArray
    ''' </summary>
    ''' <param name="srcFace"></param>
    ''' <returns></returns>
    Private Shared Function GetFaceEdgesToCurveArray(ByVal srcFace As Face) As CurveArray

        ' Only the first edge loop that yields curves is returned, because the loop exits as soon
        ' as any curve has been appended; a face with no edges gives an empty array.
        Dim returnArr As New CurveArray
        Dim e As EdgeArrayArrayIterator = srcFace.EdgeLoops.ForwardIterator()
        While e.MoveNext()
            If TypeOf e.Current Is EdgeArray Then
                Dim eArr As EdgeArray = CType(e.Current, EdgeArray)

                If eArr IsNot Nothing Then
                    For Each edgeItem As Edge In eArr
                        Dim edgeCurve As Curve = edgeItem.AsCurve
                        returnArr.Append(edgeCurve)
                    Next

                End If
            End If

            If returnArr.Size > 0 Then Return returnArr
        End While
        Return returnArr
    End Function
    ''' <summary>
    ''' One pair of parallel 2D items and the rounded distance between them, as grouped by the
    ''' GetMidLine overloads.
    ''' </summary>
    Private Class TrenchInfo
        Public curve1 As Edge
        Public curve2 As Edge
        Public Obj1 As GraphicsBlock
        Public Obj2 As GraphicsBlock
        Public width As Double
    End Class
    ''' <summary>
    ''' Ends, midpoint and end-to-start direction of one centreline, used by GetProjectiveFacedeArea
    ''' to test faces against it.
    ''' </summary>
    Private Class LineInfo
        Public isArc As Boolean
        Public direction As XYZ
        Public orgin As XYZ
        Public spt As XYZ
        Public ept As XYZ


    End Class
End Class
