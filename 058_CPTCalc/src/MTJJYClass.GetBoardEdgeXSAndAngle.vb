' Provides plan and height geometry for a board (floor, ceiling, roof or similar) in a Revit
' document. It finds the cross girders that meet at the ends of the girders under the board, reads
' a board's bottom edge loops as curves, works out a slope factor and a three-point slope angle,
' and sums the area of qualifying columns that overlap a region. GetBoardEdgeColl builds on
' GetBoardEdgeArray and falls back to BaseGraphy.GetBoardTopEdgeArray. GetTipBoardAngle relies on
' sort to order its points by height. The instance methods read the shared PubModule.m_doc and
' m_app, and GetPoleArea also reads the instance's curEle.
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB
Imports System.Math
Imports CadLib
Imports GraphicsMathLib
Imports CptLib
Partial Public Class MTJJYClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 获取平台板所在的平台梁的端部横向梁
    ''' </summary>
    ''' <param name="board"></param>
    ''' <param name="colCrossGirder"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetBoardGirderEndCrossGirder(board As Element, colCrossGirder As Collection) As Collection
        ' A missing girder collection gives Nothing rather than an empty Collection, so callers
        ' must check for both results.
        If colCrossGirder Is Nothing Then
            Return Nothing
        End If

        Dim boardTopBottomHeight As Double = 0, boardDownBottomHeight As Double = 0
        ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, board, boardTopBottomHeight, boardDownBottomHeight)
        Dim boardBottomArea As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(board)
        Dim colGirder As New Collection
        For Each eachGirder As Element In colCrossGirder
            Dim tempGirderTopHeight As Double = 0, tempGirderBottomHeight As Double = 0
            ' Girder heights are passed bottom first, then top, while the board call above passes
            ' top first. Each variable sits in its callee's position, so swapping them would
            ' invert the girder's range.
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, eachGirder, tempGirderBottomHeight, tempGirderTopHeight)

            ' Assigning a Double to an Integer rounds to the nearest whole unit, so IsCross
            ' compares rounded levels; for example 2999.6 becomes 3000.
            Dim i_boardUpHeight As Integer = boardTopBottomHeight
            Dim i_boardDownHeight As Integer = boardDownBottomHeight
            Dim i_girderUpHeight As Integer = tempGirderTopHeight
            Dim i_girderDownHeight As Integer = tempGirderBottomHeight
            Dim overNum As Integer = 0

            ' A girder is kept only if its height range crosses the board's per IsCross and its
            ' plan outline also overlaps the board's bottom area.
            If BaseGraphy.IsCross(i_boardUpHeight, i_boardDownHeight, i_girderUpHeight, i_girderDownHeight, overNum) Then
                Dim girderGraphy As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(eachGirder)
                If GraphicsMathLib.OverlayClass.IsOverGraphy1(boardBottomArea, girderGraphy) Then
                    colGirder.Add(eachGirder)
                End If
            End If
        Next

        ' Zero or one candidate girder cannot form an end connection, so Nothing is returned
        ' instead of an empty result.
        If colGirder.Count <= 1 Then
            Return Nothing
        End If
        ' Each entry is a Collection of the other candidate girders that share an endpoint with
        ' one girder, keyed by that girder's integer id. Girders without a touching neighbour get
        ' no entry, and one girder can appear under several keys.
        Dim endGirders As New Collection
        For Each eachbeam As Element In colGirder
            'get beam line
            Dim beamLine As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, eachbeam)

            If beamLine IsNot Nothing Then
                Dim beamBegPt As New PointDouble
                Dim beamEndPt As New PointDouble
                beamLine.GetBegEndPoint(beamBegPt, beamEndPt)
                Dim tempCrossGirder As New Collection

                For Each tempgirder As Element In colGirder
                    ' Ids are compared so a girder is never matched against itself.
                    If tempgirder.Id.IntegerValue <> eachbeam.Id.IntegerValue Then
                        Dim tempGirderLine As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, tempgirder)
                        If tempGirderLine IsNot Nothing Then
                            Dim girderBegPt As New PointDouble
                            Dim girderEndPt As New CadLib.PointDouble
                            tempGirderLine.GetBegEndPoint(girderBegPt, girderEndPt)
                            ' Touching means coincident endpoints only. For example, a beam from
                            ' (0,0) to (5000,0) and a girder from (5000,0) to (5000,3000) share
                            ' (5000,0), so the girder is recorded under the beam's id. A girder
                            ' that meets the beam part-way along its length is not counted.
                            If ComponentMath.IsSamePoint(beamBegPt, girderBegPt) _
                                OrElse ComponentMath.IsSamePoint(beamBegPt, girderEndPt) _
                                OrElse ComponentMath.IsSamePoint(beamEndPt, girderBegPt) _
                                OrElse ComponentMath.IsSamePoint(beamEndPt, girderEndPt) Then
                                tempCrossGirder.Add(tempgirder)
                            End If
                        End If
                    End If
                Next
                If tempCrossGirder.Count > 0 Then
                    endGirders.Add(tempCrossGirder, eachbeam.Id.IntegerValue)
                End If
            End If
        Next
        Return endGirders
    End Function

    ''' <summary>
    ''' 编辑当前平台板是否绘制两侧墙线
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="boardGraphy"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsMultiplyDraw(elem As Element, doc As Document, app As Autodesk.Revit.ApplicationServices.Application, boardGraphy As GraphicsBlock) As Boolean
        ' The parameters are not read, and the result is False for every input.
        Dim result As Boolean = False

        Return result
    End Function

    ''' <summary>
    ''' 获取边缘构件线
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="elm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBoardEdgeColl(
            doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elm As Element) As Collection
        ' Each entry of the result is an inner Collection of the Line and Arc curves of one loop;
        ' any other curve type is dropped. When no loop qualifies the result is an empty
        ' Collection, not Nothing.
        Dim openCompColl As New Collection
        Dim bottomArryArry As CurveArrArray = MTJJYClass.GetBoardEdgeArray(doc, app, elm)
        ' Bottom loops are preferred; the top edge loops are used only when no bottom loop was
        ' found.
        If bottomArryArry Is Nothing OrElse bottomArryArry.Size = 0 Then
            bottomArryArry = BaseGraphy.GetBoardTopEdgeArray(doc, app, elm)
        End If

        If bottomArryArry IsNot Nothing AndAlso bottomArryArry.Size > 1 Then
            ' The loop starts at index 1, so the first curve loop is skipped and only the
            ' remaining ones are collected. A single-loop board therefore gives an empty result.
            For ii As Integer = 1 To bottomArryArry.Size - 1
                Dim bottomArry As CurveArray = bottomArryArry.Item(ii)
                Dim tempColl As New Collection
                For Each crv As Curve In bottomArry
                    If TypeOf crv Is Line Then
                        tempColl.Add(TryCast(crv, Line))
                    ElseIf TypeOf crv Is Arc Then
                        tempColl.Add(TryCast(crv, Arc))
                    End If
                Next
                openCompColl.Add(tempColl)
            Next
        End If


        Return openCompColl
    End Function


    ''' <summary>
    ''' 获取边缘构件
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBoardEdgeArray(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Element) As CurveArrArray
        ' Raw edge loops gather in bottomArryArr and are converted to curves in bottomArryArr2,
        ' the only thing returned.
        Dim bottomArryArr As New EdgeArrayArray
        Dim bottomArryArr2 As New CurveArrArray
        ' For these host types the bottom face comes from CalcGeometry3D. If it has loops they are
        ' converted and returned at once, skipping the geometry search below.
        If TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling OrElse TypeOf elem Is FootPrintRoof OrElse TypeOf elem Is ExtrusionRoof Then
            Dim bottomFace As Face = CalcGeometry3D.GetHostObjectBottomFace(elem)
            If bottomFace IsNot Nothing Then
                bottomArryArr = bottomFace.EdgeLoops
            End If

            If bottomArryArr IsNot Nothing AndAlso bottomArryArr.Size > 0 Then
                For Each tempArry As EdgeArray In bottomArryArr
                    Dim tempArry2 As New CurveArray
                    For ii As Integer = 0 To tempArry.Size - 1
                        Dim tempEdge As Edge = tempArry(ii)
                        tempArry2.Append(tempEdge.AsCurve)
                    Next
                    bottomArryArr2.Append(tempArry2)
                Next
                Return bottomArryArr2
            End If
        End If

        ' Otherwise the element's own geometry is searched for a downward-facing planar face.
        ' ComputeReferences makes the returned faces carry references.
        Dim opt As New Options()
        opt.ComputeReferences = True
        Dim geoElem As GeometryElement = elem.Geometry(opt)
        For Each item In geoElem
            If TypeOf item Is Solid Then
                Dim tempSolid As Solid = TryCast(item, Solid)
                If tempSolid IsNot Nothing AndAlso tempSolid.Faces.Size > 0 Then
                    For Each tempFace As Face In tempSolid.Faces
                        If TypeOf tempFace Is PlanarFace Then
                            Dim tempPlanner As PlanarFace = TryCast(tempFace, PlanarFace)
                            ' The normal is sampled at face parameter (0.5, 0.5). Only a negative
                            ' Z, meaning a face turned downward (flat or sloped), lets the face
                            ' through; upward faces and faces with a horizontal normal are
                            ' skipped.
                            Dim normal As XYZ = tempPlanner.ComputeNormal(New UV(0.5, 0.5))
                            If Not (normal.Z < 0) Then
                                Continue For
                            End If

                            For Each tempEdgeArry As EdgeArray In tempPlanner.EdgeLoops
                                If tempEdgeArry IsNot Nothing Then
                                    bottomArryArr.Append(tempEdgeArry)
                                End If

                            Next

                        End If
                        ' As soon as any loop is collected the search jumps to Label, so the first
                        ' qualifying face of the first solid wins and later faces and items are
                        ' ignored.
                        If bottomArryArr IsNot Nothing And bottomArryArr.Size > 0 Then
                            GoTo Label
                        End If
                    Next
                    ' A solid that gave no loops is passed over.
                End If
            ElseIf TypeOf item Is GeometryInstance Then
                ' Instance geometry is read in model coordinates through GetInstanceGeometry, so
                ' loops match the positions of top-level solids.
                Dim tempGeo As GeometryElement = DirectCast(item, GeometryInstance).GetInstanceGeometry()
                For Each tempGeoItem In tempGeo
                    If TypeOf tempGeoItem Is Solid Then
                        Dim tempSolid As Solid = TryCast(tempGeoItem, Solid)
                        If tempSolid IsNot Nothing AndAlso tempSolid.Faces.Size > 0 Then
                            For Each tempFace As Face In tempSolid.Faces
                                If TypeOf tempFace Is PlanarFace Then
                                    Dim tempPlanner As PlanarFace = TryCast(tempFace, PlanarFace)
                                    Dim normal As XYZ = tempPlanner.ComputeNormal(New UV(0.5, 0.5))
                                    If Not (normal.Z < 0) Then
                                        Continue For
                                    End If

                                    For Each tempEdgeArry As EdgeArray In tempPlanner.EdgeLoops
                                        If tempEdgeArry IsNot Nothing Then
                                            bottomArryArr.Append(tempEdgeArry)
                                        End If

                                    Next

                                End If
                                If bottomArryArr IsNot Nothing And bottomArryArr.Size > 0 Then
                                    ' Exit For leaves only the face loop, so later solids inside
                                    ' the same instance are still visited before the GoTo below.
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                Next
                ' After the first GeometryInstance is read the search ends, whether or not it
                ' produced any loops.
                GoTo Label
            End If
        Next
Label:
        ' When no downward planar face gave loops, RuledFace loops of the top-level solids are
        ' used instead.
        If bottomArryArr Is Nothing OrElse bottomArryArr.Size = 0 Then
            For Each item In geoElem
                If TypeOf item Is Solid Then
                    Dim tempSolid As Solid = TryCast(item, Solid)
                    If tempSolid IsNot Nothing Then
                        For Each tempFace As Face In tempSolid.Faces
                            If TypeOf tempFace Is RuledFace Then
                                Dim tempRule As RuledFace = TryCast(tempFace, RuledFace)
                                For Each tempArr As EdgeArray In tempRule.EdgeLoops
                                    If tempArr IsNot Nothing Then
                                        bottomArryArr.Append(tempArr)
                                    End If
                                Next
                            End If
                            ' The first ruled face that yields loops ends the search.
                            If bottomArryArr IsNot Nothing And bottomArryArr.Size > 0 Then
                                GoTo Label1
                            End If
                        Next
                        ' Only the first top-level Solid is tried. A non-Solid item met before any
                        ' Solid ends the loop through the Exit For below.
                        GoTo Label1
                    End If
                Else
                    Exit For
                End If
            Next
        End If
Label1:
        ' All gathered edge loops are converted to curves, one CurveArray per loop. The result can
        ' be empty but is never Nothing.
        If bottomArryArr IsNot Nothing Then
            For Each tempArry As EdgeArray In bottomArryArr
                Dim tempArry2 As New CurveArray
                For ii As Integer = 0 To tempArry.Size - 1
                    Dim tempEdge As Edge = tempArry(ii)
                    tempArry2.Append(tempEdge.AsCurve)
                Next
                bottomArryArr2.Append(tempArry2)
            Next
        End If

        Return bottomArryArr2
    End Function


    ''' <summary>
    ''' 获取Xs属性值
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <param name="isNotPlane"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBoardXS(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Element,
                                      Optional ByRef isNotPlane As Boolean = False) As Double

        ' The result is 1/cos(tilt) of the bottom face, the ratio of the sloped size to its plan
        ' projection. When the face is missing or not planar, isNotPlane is set to True and 1 is
        ' returned.
        Dim bottomFace As Face = Nothing
        If TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling OrElse
            TypeOf elem Is FootPrintRoof OrElse TypeOf elem Is ExtrusionRoof Then
            bottomFace = CalcGeometry3D.GetHostObjectBottomFace(elem)
        Else
            ' For other element types the bottom face comes back through the ByRef argument; the
            ' curve array that is returned is not used.
            CalcGeometry3D.GetBottomCurveArray(doc, app, elem, False, bottomFace)
        End If
        If bottomFace Is Nothing OrElse Not TypeOf bottomFace Is PlanarFace Then
            isNotPlane = True
            Return 1
        End If
        Dim normal As XYZ = bottomFace.ComputeNormal(New UV(0.5, 0.5))
        Dim angle As Double = -1
        ' A downward normal makes an angle above 90 degrees with +Z, so it is folded. For example
        ' 150 becomes 30 and gives a factor of 1/cos 30° ≈ 1.1547, while a flat bottom (180)
        ' becomes 0 and gives 1.
        angle = normal.AngleTo(XYZ.BasisZ) * 180 / PI
        If angle > 90 Then
            angle = 180 - angle
        End If

        If angle <> -1 Then
            Return 1 / Cos(angle * PI / 180)
        End If

        Return 1
    End Function

    ''' <summary>
    ''' 计算异型板角度
    ''' </summary>
    ''' <param name="A"></param>
    ''' <param name="B"></param>
    ''' <param name="C"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTipBoardAngle(A As XYZ, B As XYZ, C As XYZ) As Double
        Dim ps(2) As Double
        Dim pt(2) As PointDouble

        ' Feet are scaled to millimetres (304.8 mm per foot): plan X and Y go into pt and heights
        ' into ps, in the same order A, B, C.
        pt(0) = New PointDouble(A.X * 304.8, A.Y * 304.8)
        pt(1) = New PointDouble(B.X * 304.8, B.Y * 304.8)
        pt(2) = New PointDouble(C.X * 304.8, C.Y * 304.8)

        ps(0) = A.Z * 304.8
        ps(1) = B.Z * 304.8
        ps(2) = C.Z * 304.8

        ' After sorting, ps runs from lowest to highest and pt is reordered with it, so pt(0) is
        ' the lowest point and pt(2) the highest.
        sort(ps, pt)

        ' When the lowest and highest heights are equal all three points are level, and -1 marks
        ' that there is no slope.
        If ps(0) = ps(2) Then
            Return -1
        End If

        Dim angle As Double = 0
        ' CInt rounds both rises to whole millimetres: l12z runs from the lowest to the middle
        ' point and l23z from the middle to the highest.
        Dim l12z As Integer = CInt(ps(1) - ps(0)) 'AB
        Dim l23z As Integer = CInt(ps(2) - ps(1))
        ' When the top two points are level, the rise l12z is divided by PoleH, the distance
        ' GetPtToLine gives for the lowest point and the line through the top two. For example, a
        ' 500 mm rise over 1000 mm gives atan(0.5) ≈ 26.57 degrees.
        If l23z = 0 Then
            Dim tempPt As PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(pt(0), pt(1), pt(2))
            Dim PoleH As Double = GraphicsMathLib.ComponentMath.GetPtToLine(pt(1), pt(2), pt(0))
            pt(1) = tempPt
            angle = System.Math.Atan((l12z / PoleH)) * 180 / PI
            Return angle
        End If
        Dim l23p As Double = GraphicsMathLib.ComponentMath.CalcDistance(pt(1), pt(2))
        ' The plan distance between the middle and highest points is scaled by the ratio of the
        ' rises. For example, rises of 300 and 600 mm with a 1200 mm distance give 600. CInt then
        ' rounds it before GetExtendPt moves pt(1) relative to pt(2).
        l23p = l12z / l23z * l23p
        pt(1) = GraphicsMathLib.ComponentMath.GetExtendPt(pt(2), pt(1), CInt(l23p))

        Dim ang1 As Double = GraphicsMathLib.ComponentMath.GetTowLinesAngle(pt(2), pt(0), pt(1))

        ' A reported angle within 0.1 degree of 0 or 180 means the three plan points are treated
        ' as lying on one line, so no slope is derived and -1 is returned.
        If (System.Math.Abs((ang1 - 180)) < 0.1) Or (System.Math.Abs((ang1 - 0)) < 0.1) Then
            Return -1
        End If
        ' A reflex angle is folded into the range 0 to 180 so that its sine below stays
        ' non-negative.
        If ang1 > 180 Then
            ang1 = 360 - ang1
        End If

        l23p = GraphicsMathLib.ComponentMath.CalcDistance(pt(2), pt(1))
        ' The horizontal run is the sine of ang1 times the distance from pt(2) to the moved pt(1).
        ' The angle uses the total rise over that run; for example, 900 mm over 1800 mm gives
        ' about 26.57 degrees.
        l23p = System.Math.Sin(ang1 / 180 * PI) * l23p
        Dim tempPt1 As PointDouble
        tempPt1 = GraphicsMathLib.ComponentMath.GetExtendPt(pt(0), (GraphicsMathLib.ComponentMath.EnsurEddyAngle(pt(0), pt(1), pt(2)) + 90), 1000)
        pt(1) = tempPt1
        angle = System.Math.Atan((l12z + l23z) / l23p) * 180 / PI

        Return angle

    End Function


    ''' <summary>
    ''' 排序
    ''' </summary>
    ''' <param name="ps"></param>
    ''' <param name="pt"></param>
    ''' <remarks></remarks>
    Public Shared Sub sort(ByRef ps() As Double, ByRef pt As CadLib.PointDouble())
        ' This is an in-place exchange sort into ascending ps order. Each swap moves the matching
        ' pt entry too, so every point keeps its own height. For example, heights (300, 0, 600)
        ' become (0, 300, 600) with the points ordered B, A, C. Equal heights are never swapped
        ' with each other.
        Dim temp As Double = ps(0)
        Dim pt1 As PointDouble = pt(0)
        For ii As Integer = 0 To ps.Length - 2
            For jj As Integer = ii + 1 To ps.Length - 1
                If ps(ii) > ps(jj) Then
                    temp = ps(jj)
                    pt1 = DirectCast(pt(jj), PointDouble)
                    ps(jj) = ps(ii)
                    pt(jj) = pt(ii)
                    ps(ii) = temp
                    pt(ii) = pt1
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' 获取对齐柱可内缩面积
    ''' </summary>
    ''' <param name="colCrossPole">相交点集合</param>
    ''' <param name="areaGraphy">区域图形</param>
    ''' <param name="addrObjs">柱集合（墙、梁、板、柱），搜索优先级</param>
    ''' <param name="condition">条件-1，无条件搜索</param>
    ''' <param name="poleObjsLimit">柱集合（墙、梁、板、柱），搜索优先级</param>
    ''' <param name="areaObjPoleParam">区域墙柱几何集合</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPoleArea(colCrossPole As Collection,
                                areaGraphy As CadLib.GraphicsBlock, addrObjs As GraphicsBlock(), condition As Double, ByRef poleObjsLimit() As GraphicsBlock, ByRef areaObjPoleParam As Collection, ByRef col3DCheckId As Collection) As Double
        Dim totleArea As Double = 0
        ' The ByRef areaObjPoleParam is replaced with a new Collection before the early return, so
        ' callers always get a fresh Collection, empty when there are no candidates.
        areaObjPoleParam = New Collection '柱集合（墙、梁、板、柱）

        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            Return 0
        End If
        ' The board's bounding box is taken for its owner view, and its Z limits are scaled from
        ' feet to millimetres for comparison with column heights.
        Dim boardBox As Autodesk.Revit.DB.BoundingBoxXYZ = Me.curEle.BoundingBox(CType(PubModule.m_doc.GetElement(curEle.OwnerViewId), Autodesk.Revit.DB.View))
        Dim BoardA As Double = boardBox.Max.Z * 304.8
        Dim BoardB As Double = boardBox.Min.Z * 304.8

        For Each ele As Element In colCrossPole
            Dim tempPoleTopHeight As Integer = 0
            Dim tempPoleBottomHeight As Integer = 0
            ' Column heights come back as Integers, top then bottom, while the board limits are
            ' rounded from Double when assigned below.
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, ele, tempPoleTopHeight, tempPoleBottomHeight)
            Dim i_boardUpHeight As Integer = BoardA
            Dim i_boardDownHeight As Integer = BoardB
            Dim i_girderUpHeight As Integer = tempPoleTopHeight
            Dim i_girderDownHeight As Integer = tempPoleBottomHeight
            Dim overNum As Integer = 0
            ' A column whose height range does not cross the board's, per IsCross, contributes
            ' nothing.
            If Not BaseGraphy.IsCross(i_boardUpHeight, i_boardDownHeight, i_girderUpHeight, i_girderDownHeight, overNum) Then
                Continue For
            End If
            Dim temppoleArea As CadLib.GraphicsBlock = Nothing
            ' The plan outline comes from ElevationLib first; GetUpGraphy is used only when that
            ' gives Nothing.
            ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, ele, temppoleArea)
            If temppoleArea Is Nothing Then
                temppoleArea = BaseGraphy.GetUpGraphy(PubModule.m_doc, PubModule.m_app, ele)
            End If

            If temppoleArea IsNot Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, temppoleArea) Then
                ' A column is recorded only if its outline overlaps the region and its area is
                ' strictly greater than condition. With condition -1 every overlapping outline
                ' passes.
                If temppoleArea.CalcArea() > condition Then
                    If areaObjPoleParam IsNot Nothing Then
                        Dim overObjTemp As New CptLib.OverObjClass
                        overObjTemp.obj = temppoleArea
                        overObjTemp.id = ele.Id.IntegerValue
                        overObjTemp.upHeight = tempPoleTopHeight
                        overObjTemp.downHeight = tempPoleBottomHeight
                        areaObjPoleParam.Add(overObjTemp)
                    End If
                End If
            End If
        Next
        ' The region is wrapped with curEle's id and the board heights. Only the entries
        ' GetOverObj returns in temColl are counted, not every recorded column.
        Dim pArea As New CptLib.OverObjClass
        pArea.obj = areaGraphy
        pArea.id = curEle.Id.IntegerValue
        pArea.upHeight = BoardA
        pArea.downHeight = BoardB
        Dim temColl As Collection = Nothing
        GetOverObj(pArea, areaObjPoleParam, temColl)
        If temColl IsNot Nothing AndAlso temColl.Count > 0 Then
            Dim counts As Integer = temColl.Count
            For ii As Integer = 1 To counts
                Dim temppoleArea As CptLib.OverObjClass = DirectCast(temColl(ii), CptLib.OverObjClass)

                ' Entries with id 0 are skipped, so they neither add area nor enter col3DCheckId.
                If Not IsDBNull(temppoleArea.id) AndAlso temppoleArea.id <> 0 Then
                    Dim pParam As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(temppoleArea.id)), PubModule.m_doc, BaseStringIDClass.ZJZMC)
                    ' Area is added only for components whose class name equals ZJ1 or ZJ2, while
                    ' every counted id goes into col3DCheckId regardless of class.
                    If pParam = BaseStringIDClass.ZJ1 OrElse pParam = BaseStringIDClass.ZJ2 Then
                        totleArea += temppoleArea.obj.CalcArea
                    End If

                    ' col3DCheckId is keyed by the id as a string. The Contains check stops a
                    ' duplicate key from raising an error, and col3DCheckId must not be Nothing
                    ' once any entry reaches this point.
                    If Not col3DCheckId.Contains(temppoleArea.id.ToString) Then
                        col3DCheckId.Add(temppoleArea.id, temppoleArea.id.ToString)
                    End If

                End If
            Next
        End If

        Return totleArea
    End Function

End Class
