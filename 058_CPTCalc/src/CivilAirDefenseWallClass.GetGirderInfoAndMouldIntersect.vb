' Derives calculation data for one girder from its Revit solid, then sorts the girders and walls
' that meet it into two groups each. GetGirderInfo reads geometry in Revit internal feet and
' converts lengths by 304.8 and areas by 304.8 squared into millimetres. It fills a GirderCalcInfo
' with absolute heights, side, bottom and mould areas, a 2D plan outline, and that outline's edges
' split into side lines and end lines. GetMouldIntersectGirder and GetMouldIntersectTwall read
' upHeight, downHeight, lineObj, areaObj, width and height from that object, so GetGirderInfo must
' fill it first. Each sorter creates and fills its own pair of collections on the object it is
' given.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports CadLib
Imports CPTCalc.Struct
Imports CPTCalc.StructDB
Imports System.Collections.Generic
Imports CPTCalc.Module1
Imports CPTCalc.CalcTransform
Imports CPTCalc.CalcGeometry3D
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports Graphics2DLib.Graphics2D
Imports RevitCXConversionLib
Imports ComponentLib
Imports ElevationLib


Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Expects typeSolid to have a planar face with normal -X and one with +X. leftPf and rightPf
    ''' are used later without a null check.
    ''' </summary>
    Private Function GetGirderInfo(elem As Element, solid As Solid, typeSolid As Solid) As GirderCalcInfo
        Dim girderinfo As GirderCalcInfo = New GirderCalcInfo
        girderinfo.solid = solid

        Dim bounding As BoundingBoxXYZ = solid.GetBoundingBox

        ' Bounding box coordinates are relative to its Transform, so the origin Z is added to get
        ' an absolute height before converting feet to mm. For example, Max.Z 1.0 with origin Z
        ' 10.0 gives 11 × 304.8 = 3352.8 mm.
        girderinfo.upHeight = (bounding.Max.Z + bounding.Transform.Origin.Z) * 304.8
        girderinfo.downHeight = (bounding.Min.Z + bounding.Transform.Origin.Z) * 304.8

        ' This is the vertical extent in mm. It is used below to decide which of the two section
        ' dimensions is the vertical one.
        Dim girderwidth2 As Double = girderinfo.upHeight - girderinfo.downHeight

        ' Normals are sampled at face parameter (0.5, 0.5), which is enough for planar faces. If
        ' several faces match one direction, the last one found is kept.
        For Each fc As Face In typeSolid.Faces
            If TypeOf fc Is PlanarFace Then
                If Math.Abs(fc.ComputeNormal(New UV(0.5, 0.5)).X + 1) < PRECISION Then
                    girderinfo.leftPf = CType(fc, PlanarFace)
                ElseIf Math.Abs(fc.ComputeNormal(New UV(0.5, 0.5)).X - 1) < PRECISION Then
                    girderinfo.rightPf = CType(fc, PlanarFace)
                End If
            End If
        Next

        ' The side faces gathered here go to both face filters below, which pick the solid's faces
        ' that are equal or not equal to them.
        Dim lst As List(Of Face) = New List(Of Face)

        If girderinfo.leftPf IsNot Nothing Then
            lst.Add(girderinfo.leftPf)
            girderinfo.DtArea += girderinfo.leftPf.Area * 304.8 * 304.8
        End If

        If girderinfo.rightPf IsNot Nothing Then
            lst.Add(girderinfo.rightPf)
            girderinfo.DtArea += girderinfo.rightPf.Area * 304.8 * 304.8
        End If

        ' DTFace is a Collection and is read with the 1-based Item(1) below.
        girderinfo.DTFace = GetEqualAppointSizeFace(solid, lst)
        girderinfo.leftSideArea = girderinfo.leftPf.Area * 304.8 * 304.8
        girderinfo.rightSideArea = girderinfo.rightPf.Area * 304.8 * 304.8
        '求模板
        Dim leftlst As Curve = Nothing
        Dim rightlst As Curve = Nothing
        Dim bottomlst As Collection = Nothing
        ' Only rightlst and bottomlst are used afterwards. rightlst is compared with the bottom
        ' edges to single out the bottom face.
        GetGirderMouldLengthCurve(m_doc, girderinfo.DTFace.Item(1), 0, 0, leftlst, rightlst, bottomlst)
        Dim faceLst As List(Of Face) = GetNotEqualAppointSizeFace(m_app, solid, lst)
        girderinfo.mouldFace = New List(Of Face)
        If bottomlst IsNot Nothing AndAlso bottomlst.Count > 0 Then
            '得到布尔运算得到的模板
            For Each fc As Face In faceLst
                For Each edge As Curve In bottomlst
                    If UnregularGirder.IsCurveOnFacePath(edge, fc) Then
                        If edge.Equals(rightlst) Then
                            girderinfo.bottomFace = fc
                            girderinfo.bottomArea = fc.Area * 304.8 * 304.8
                            girderinfo.bottomLen = edge.Length * 304.8
                        Else
                            girderinfo.mouldFace.Add(fc)
                            girderinfo.mouldArea += fc.Area * 304.8 * 304.8
                            girderinfo.mouldlen += edge.Length * 304.8
                        End If
                        Exit For
                    End If
                Next
            Next
        End If


        ' The location curve endpoints are flattened to plan XY in mm. linedata1 gives the girder
        ' length and is the reference direction used to split the outline edges.
        Dim location As Curve = GetRFQLocatoinCurve(m_doc, elem)
        Dim begpnt As PointDouble = New PointDouble
        Dim endpnt As PointDouble = New PointDouble
        begpnt.X = GraphicsMathLib.Unit.CovertToMilliMeters(location.GetEndPoint(0).X)
        begpnt.Y = GraphicsMathLib.Unit.CovertToMilliMeters(location.GetEndPoint(0).Y)
        endpnt.X = GraphicsMathLib.Unit.CovertToMilliMeters(location.GetEndPoint(1).X)
        endpnt.Y = GraphicsMathLib.Unit.CovertToMilliMeters(location.GetEndPoint(1).Y)
        Dim linedata1 As GraphicsBlock = CType(LayerObjectClass.ConstructGraphy(begpnt, endpnt), CadLib.PolyLineBlock)
        girderinfo.length = linedata1.CalcLen()
        ' Only the first curve loop of the left side face is tested for being rectangular.
        Dim lst2 As List(Of CurveLoop) = girderinfo.leftPf.GetEdgesAsCurveLoops()
        If lst2 IsNot Nothing Then
            Dim cuvels As CurveLoop = lst2(0)
            Dim pln = cuvels.GetPlane()
            If cuvels IsNot Nothing Then
                girderinfo.IsRect = cuvels.IsRectangular(pln)
            End If
        End If
        ' The threshold is 0.01 square feet in internal units, about 929 mm². Unequal left and
        ' right sections mark the girder as cantilevered and force the non-rectangular path.
        If Math.Abs(girderinfo.leftPf.Area - girderinfo.rightPf.Area) >= 0.01 Then
            girderinfo.IsCantilevelred = True
            girderinfo.IsRect = False
        End If

        If girderinfo.IsRect Then
            Dim maxZ As Double = Double.MinValue
            Dim minZ As Double = Double.MaxValue
            ' The array gets Count+1 slots because VB array bounds are inclusive. The extra slot
            ' closes the polygon by repeating the first point.
            Dim alpha0 As List(Of XYZ) = girderinfo.leftPf.Triangulate.Vertices
            Dim alphaPnt2(alpha0.Count) As PointDouble
            For i As Integer = 0 To alpha0.Count - 1
                Dim pp As XYZ = alpha0.Item(i)
                maxZ = Math.Max(maxZ, pp.Z)
                minZ = Math.Min(minZ, pp.Z)
                ' The left face has an X normal, so its vertices are projected onto the YZ plane.
                alphaPnt2(i) = RevitCXConversionLib.TransformGraphy.YZToPointDouble(pp)
            Next
            alphaPnt2(alphaPnt2.Length - 1) = alphaPnt2(0)
            Dim alphaObj As GraphicsBlock = LayerObjectClass.ConstructGraphy1(alphaPnt2)
            CalcArea(alphaObj, girderinfo.height, girderinfo.width, 0)
            ' Swaps so that height ends up as the vertical dimension. For a section 300 wide by
            ' 600 tall, if CalcArea returns width 600 and height 300 while girderwidth2 is 600,
            ' the difference 0 is below 1, giving width 300 and height 600.
            If Math.Abs(girderwidth2 - girderinfo.width) < 1 Then
                Dim tempd As Double = girderinfo.width
                girderinfo.width = girderinfo.height
                girderinfo.height = tempd
            End If
            ' For rectangular girders, the plan outline comes from the solid's bottom face.
            Dim bottomFc As Face = GetSolidBottomFace(solid, False)
            girderinfo.areaObj = TransformFaceToAreaGraphy1(bottomFc)
        Else

            Dim bigdoublegraphdata As New GraphicsMathLib.GraphicsBlockDataClass

            ' For other girders, the edges of every horizontal face (normal Z ±1) become 2D lines
            ' and arcs drawn into one shared block set.
            For Each fc As Face In solid.Faces
                If TypeOf fc Is PlanarFace Then
                    If Math.Abs(CType(fc, PlanarFace).ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                        Math.Abs(CType(fc, PlanarFace).ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        Dim col As Collection = GetFaceEdgesToLineArc(fc)
                        If col IsNot Nothing Then
                            Dim lineobj As GraphicsBlock = Nothing
                            Graphics2DLib.Graphics2D.GetGraphyByObjCol(col, lineobj)
                            bigdoublegraphdata.DrawObj(lineobj, 1)
                        End If
                    End If
                End If
            Next
            Dim colz() As Collection = Nothing
            Dim cls As GraphicsMathLib.CloseClassNew = New CloseClassNew
            ' Removing duplicates drops the coinciding plan edges of the top and bottom faces. The
            ' largest closed region is then found, and its first loop becomes areaObj.
            bigdoublegraphdata.DelSameObj()
            cls.SetData(bigdoublegraphdata.Tkeylist, bigdoublegraphdata.BlockInfoDic)
            Dim z3() As Collection = Nothing
            cls.GetMaxCloseArea(colz, z3)
            cls.UnionPsToUnion(colz(0), girderinfo.areaObj)
        End If
        '拆分成数组
        If TypeOf girderinfo.areaObj Is CadLib.PolyLineBlock Then
            Dim plybk As CadLib.PolyLineBlock = girderinfo.areaObj
            ' Treats ps as closed, with the last point repeating the first, so the final step
            ' joins back to ps(0). A rectangle stored as 5 points gives four segments: 0-1, 1-2,
            ' 2-3 and 3-0.
            For i As Integer = 0 To plybk.ps.Length - 2
                Dim obj As GraphicsBlock
                If i < plybk.ps.Length - 2 Then
                    obj = LayerObjectClass.ConstructGraphy(plybk.ps(i), plybk.ps(i + 1))
                Else
                    obj = LayerObjectClass.ConstructGraphy(plybk.ps(i), plybk.ps(0))
                End If
                '生成数组
                If LayerObjectClass.IsParallelObj(obj, linedata1) Then
                    If girderinfo.sideLine Is Nothing Then
                        ReDim girderinfo.sideLine(0)
                    Else
                        ReDim Preserve girderinfo.sideLine(girderinfo.sideLine.Length)
                    End If
                    girderinfo.sideLine(girderinfo.sideLine.Length - 1) = obj
                Else
                    '生成数组
                    If girderinfo.dtLine Is Nothing Then
                        ReDim girderinfo.dtLine(0)
                    Else
                        ReDim Preserve girderinfo.dtLine(girderinfo.dtLine.Length)
                    End If
                    girderinfo.dtLine(girderinfo.dtLine.Length - 1) = obj
                End If
            Next
        ElseIf TypeOf girderinfo.areaObj Is CadLib.UnionBlock Then
            Dim plybk As CadLib.UnionBlock = girderinfo.areaObj

            ' Members of a union outline are sorted with the same parallel rule, with no splitting
            ' needed.
            For Each obj As GraphicsBlock In plybk.data
                If LayerObjectClass.IsParallelObj(obj, linedata1) Then
                    If girderinfo.sideLine Is Nothing Then
                        ReDim girderinfo.sideLine(0)
                    Else
                        ReDim Preserve girderinfo.sideLine(girderinfo.sideLine.Length)
                    End If
                    girderinfo.sideLine(girderinfo.sideLine.Length - 1) = obj
                Else
                    '生成数组
                    If girderinfo.dtLine Is Nothing Then
                        ReDim girderinfo.dtLine(0)
                    Else
                        ReDim Preserve girderinfo.dtLine(girderinfo.dtLine.Length)
                    End If
                    girderinfo.dtLine(girderinfo.dtLine.Length - 1) = obj
                End If
            Next
        End If
        Dim tltLineGraphy1 As PointDouble = New PointDouble
        Dim tltLineGraphy2 As PointDouble = New PointDouble
        Dim tltmidpoint As PointDouble = New PointDouble
        ' dtLine(0) and dtLine(1) are indexed directly. The outline must therefore yield at least
        ' two edges that are not parallel to the location line, or this throws.
        girderinfo.dtLine(0).GetBegEndPoint(tltLineGraphy1, tltLineGraphy2)
        tltmidpoint.X = (tltLineGraphy1.X + tltLineGraphy2.X) / 2
        tltmidpoint.Y = (tltLineGraphy1.Y + tltLineGraphy2.Y) / 2

        Dim tltLineGraphy1_2 As PointDouble = New PointDouble
        Dim tltLineGraphy2_2 As PointDouble = New PointDouble
        Dim tltmidpoint_2 As PointDouble = New PointDouble
        girderinfo.dtLine(1).GetBegEndPoint(tltLineGraphy1_2, tltLineGraphy2_2)
        tltmidpoint_2.X = (tltLineGraphy1_2.X + tltLineGraphy2_2.X) / 2
        tltmidpoint_2.Y = (tltLineGraphy1_2.Y + tltLineGraphy2_2.Y) / 2

        ' lineObj is built from the same endpoints as linedata1. It is the plan line the sorting
        ' methods compare other members against.
        girderinfo.lineObj = CType(LayerObjectClass.ConstructGraphy(begpnt, endpnt), CadLib.PolyLineBlock)
        If Not girderinfo.IsRect Then
            ' For non-rectangular girders, width is taken as the plan length of the first end
            ' edge.
            girderinfo.width = girderinfo.dtLine(0).CalcLen()
        End If

        Return girderinfo
    End Function

    ''' <summary>
    ''' Sorts crossing girders into colInterGirder1 or colInterGirder2 by height overlap, shared
    ''' endpoints, plan overlap and relative size. A girder that fails the early tests lands in
    ''' neither collection. The collections are recreated only for non-empty input, so empty input
    ''' leaves any earlier values.
    ''' </summary>
    Private Sub GetMouldIntersectGirder(ByRef girderinfo As GirderCalcInfo, colCrossGirder As Collection)
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Exit Sub
        Dim newColCrossGirder As Collection = New Collection
        CopyCollection(colCrossGirder, newColCrossGirder)
        girderinfo.colInterGirder1 = New Collection
        girderinfo.colInterGirder2 = New Collection
        ' CInt rounds to the nearest integer, with .5 going to the even neighbour.
        Dim curDesTopHeight As Integer = CInt(girderinfo.upHeight)
        Dim curDesDownHeight As Integer = CInt(girderinfo.downHeight)
        Dim curDesLineObj As GraphicsBlock = girderinfo.lineObj
        Dim curDesAreaObj As GraphicsBlock = girderinfo.areaObj
        Dim curBegPnt As PointDouble = New PointDouble
        Dim curEndPnt As PointDouble = New PointDouble
        curDesLineObj.GetBegEndPoint(curBegPnt, curEndPnt)

        Dim desheight As Double = girderinfo.height

        '考虑相邻的情况 保留与放弃
        For Each ele As Element In colCrossGirder
            Dim classtoph As Integer = 0
            Dim classdownh As Integer = 0
            ' The outputs come back as bottom then top here. The wall method below receives top
            ' then bottom.
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ele, classdownh, classtoph)
            Dim desTopHeight As Double = 0

            ' A girder is a candidate when IsCross reports an overlap, or when the current bottom
            ' is not above the other girder's top.
            If IsCross(curDesTopHeight, curDesDownHeight, classtoph, classdownh, desTopHeight) OrElse
                curDesDownHeight <= classtoph Then
                Dim lineData As GraphicsBlock = GirderBase.ConstructGirderLocationGraphy(m_doc, m_app, ele)
                If lineData Is Nothing Then Continue For
                Dim begpnt As PointDouble = New PointDouble
                Dim endpnt As PointDouble = New PointDouble
                lineData.GetBegEndPoint(begpnt, endpnt)
                ' A girder sharing a plan endpoint with the current one goes to group 2 with no
                ' further tests. One that matches both ends is added twice.
                If IsSamePoint(begpnt, curBegPnt) OrElse IsSamePoint(endpnt, curBegPnt) OrElse
                    IsSamePoint(begpnt, curEndPnt) OrElse IsSamePoint(endpnt, curEndPnt) Then
                    If IsSamePoint(curBegPnt, begpnt) OrElse IsSamePoint(curBegPnt, endpnt) Then
                        girderinfo.colInterGirder2.Add(ele)
                    End If

                    If IsSamePoint(curEndPnt, begpnt) OrElse IsSamePoint(curEndPnt, endpnt) Then
                        girderinfo.colInterGirder2.Add(ele)
                    End If

                Else

                    Dim curOverRegionObj As GraphicsBlock = Nothing
                    '构造构件区域
                    curOverRegionObj = ConstructGirderAreaObj(ele)

                    ' The overlay test runs only when neither girder lies along the other within
                    ' the current width and the two lines are not parallel. Other girders are
                    ' skipped.
                    If Not LayerObjectClass.HaveGirderUnderWall(curDesLineObj, CInt(girderinfo.width), lineData) AndAlso
                        Not LayerObjectClass.HaveGirderUnderWall(lineData, CInt(girderinfo.width), curDesLineObj) AndAlso
                        Not LayerObjectClass.IsParallelObj(curDesLineObj, lineData) Then
                        Dim objs() As GraphicsBlock = Nothing
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, curDesLineObj, curOverRegionObj, objs)
                        If objs IsNot Nothing Then

                            Dim desBottomHeight As Integer = 0
                            Dim desDownBottomHeight As Integer = 0
                            MemoryProperDataClass.GetGriderHeight(m_doc, ele, desBottomHeight, desDownBottomHeight, m_app)
                            Dim griderCollection As Collection = New Collection
                            ' Items are added in a fixed order: element, the two plan endpoints,
                            ' top, bottom, the GetGriderHeight value and the region.
                            griderCollection.Add(ele)
                            griderCollection.Add(begpnt)
                            griderCollection.Add(endpnt)
                            griderCollection.Add(classtoph)
                            griderCollection.Add(classdownh)
                            griderCollection.Add(desBottomHeight)
                            griderCollection.Add(curOverRegionObj)
                            Dim leftElem As Element = Nothing
                            Dim isEqual As Boolean = False
                            ' Three cases compare the current section height with the other
                            ' girder's value. Within 1 mm counts as equal; a larger current height
                            ' sends the girder to group 2; otherwise the mode 1 overlap test
                            ' decides.
                            If Math.Abs(desheight - desBottomHeight) < 1 Then
                                Dim haveBigger = IsHaveBiggerGirder(griderCollection, curDesAreaObj, Nothing, leftElem, isEqual, 0)
                                If haveBigger Then
                                    girderinfo.colInterGirder2.Add(ele)
                                Else
                                    ' With equal heights and no bigger girder found, the current
                                    ' endpoints are checked against the other region. If an
                                    ' endpoint passes IsVisible or IsOnObjPath but neither lies on
                                    ' the path, the girder goes to group 1.
                                    If LayerObjectClass.IsVisible(curOverRegionObj, curBegPnt) OrElse LayerObjectClass.IsVisible(curOverRegionObj, curEndPnt) _
                                        OrElse OverlayClass.IsOnObjPath(curOverRegionObj, curBegPnt) OrElse OverlayClass.IsOnObjPath(curOverRegionObj, curEndPnt) Then
                                        If Not OverlayClass.IsOnObjPath(curOverRegionObj, curBegPnt) AndAlso Not OverlayClass.IsOnObjPath(curOverRegionObj, curEndPnt) Then
                                            girderinfo.colInterGirder1.Add(ele)
                                        Else
                                            ' Otherwise the check is reversed: the other's
                                            ' endpoints are tested against the current area. A hit
                                            ' with no endpoint on the path goes to group 2. All
                                            ' remaining cases use IsBigger, where True means group
                                            ' 1.
                                            If LayerObjectClass.IsVisible(curDesAreaObj, begpnt) OrElse LayerObjectClass.IsVisible(curDesAreaObj, endpnt) Then
                                                If Not OverlayClass.IsOnObjPath(curDesAreaObj, begpnt) AndAlso Not OverlayClass.IsOnObjPath(curDesAreaObj, endpnt) Then
                                                    girderinfo.colInterGirder2.Add(ele)
                                                Else
                                                    If IsBigger(girderinfo, ele, False) Then
                                                        girderinfo.colInterGirder1.Add(ele)
                                                    Else
                                                        girderinfo.colInterGirder2.Add(ele)
                                                    End If
                                                End If
                                            Else
                                                If IsBigger(girderinfo, ele, False) Then
                                                    girderinfo.colInterGirder1.Add(ele)
                                                Else
                                                    girderinfo.colInterGirder2.Add(ele)
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' This applies the same reversed check when neither
                                        ' current endpoint touches the other region.
                                        If LayerObjectClass.IsVisible(curDesAreaObj, begpnt) OrElse LayerObjectClass.IsVisible(curDesAreaObj, endpnt) Then
                                            If Not OverlayClass.IsOnObjPath(curDesAreaObj, begpnt) AndAlso Not OverlayClass.IsOnObjPath(curDesAreaObj, endpnt) Then
                                                girderinfo.colInterGirder2.Add(ele)
                                            Else
                                                If IsBigger(girderinfo, ele, False) Then
                                                    girderinfo.colInterGirder1.Add(ele)
                                                Else
                                                    girderinfo.colInterGirder2.Add(ele)
                                                End If
                                            End If
                                        Else
                                            If IsBigger(girderinfo, ele, False) Then
                                                girderinfo.colInterGirder1.Add(ele)
                                            Else
                                                girderinfo.colInterGirder2.Add(ele)
                                            End If
                                        End If
                                    End If
                                End If
                            ElseIf desheight > desBottomHeight Then
                                girderinfo.colInterGirder2.Add(ele)
                            Else

                                ' In mode 1, an overlap with isEqual set, or with this element
                                ' being leftElem, gives group 1. Any other overlap gives group 2.
                                ' No overlap gives group 1.
                                Dim IsOverlapping As Boolean = IsHaveBiggerGirder(griderCollection, curDesAreaObj, Nothing, leftElem, isEqual, 1)
                                If IsOverlapping Then
                                    If isEqual Then
                                        girderinfo.colInterGirder1.Add(ele)
                                    Else
                                        If ele.Id <> leftElem.Id Then
                                            girderinfo.colInterGirder2.Add(ele)
                                        Else
                                            girderinfo.colInterGirder1.Add(ele)
                                        End If
                                    End If
                                Else
                                    girderinfo.colInterGirder1.Add(ele)
                                End If

                            End If
                        End If
                    End If
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Walls qualify when their height range crosses the girder's and they have both a midline and
    ''' an outline. Non-parallel walls go to group 1. Parallel walls go to group 1 only when
    ''' IsAnGirder holds, and to group 2 otherwise.
    ''' </summary>
    Private Sub GetMouldIntersectTwall(ByRef girderinfo As GirderCalcInfo, colCrossTwall As Collection)
        If colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0 Then Exit Sub
        girderinfo.colInterTwall1 = New Collection
        girderinfo.colInterTwall2 = New Collection
        Dim curDesTopHeight As Integer = CInt(girderinfo.upHeight)
        Dim curDesDownHeight As Integer = CInt(girderinfo.downHeight)
        For Each ele As Object In colCrossTwall
            Dim classtoph As Integer = 0
            Dim classdownh As Integer = 0
            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, ele, classtoph, classdownh)
            ' Unlike the girder sorter, this call passes a literal 0 as IsCross's last argument.
            If IsCross(curDesTopHeight, curDesDownHeight, classtoph, classdownh, 0) Then
                Dim lineObj As GraphicsBlock = Nothing
                lineObj = GetWallMidlineObj(ele)
                If lineObj IsNot Nothing Then
                    If Not GetWallGraphy(ele) Is Nothing Then
                        If LayerObjectClass.IsParallelObj(girderinfo.lineObj, lineObj) Then
                            ' The value from GetWallPlyByType is passed with the wall midline, the
                            ' girder line and the girder width to IsAnGirder.
                            Dim n1 As Integer = MemoryProperDataClass.GetWallPlyByType(m_doc, ele)
                            Dim isAg As Boolean = IsAnGirder(lineObj, n1, girderinfo.lineObj, girderinfo.width)
                            If Not isAg Then
                                girderinfo.colInterTwall2.Add(ele)
                                Continue For
                            End If
                        End If
                        girderinfo.colInterTwall1.Add(ele)
                    End If
                End If
            End If
        Next
    End Sub
End Class
