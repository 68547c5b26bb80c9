' Measures how a girder or board face meets a wall side face: the length of their intersection
' curve, and how much of that curve runs inside crossing columns, walls, girders, boards and MCD
' elements. Both functions follow the same path. They intersect the two faces and keep the curve
' only if both end points project onto both faces and it is a line or arc; when isCoincide is set
' they may replace it with a curve taken from the face's outer edge loop; then they cut it against
' each crossing element's solid. Each cut piece is tagged with a priority from 1 to 5 and passed
' to GetOrderObjParamWithoutRepeat, and the pieces that come back are summed per priority into a
' GirderBoardGswInfo, in millimetres. The ByRef col3DCheckId collection is shared across calls and
' gathers the element ids involved, keyed by the id string so that each id is stored once.
Imports System.Collections.Generic
Imports BaseGraphy
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports System.Linq
Imports CPTCalc.PubModule
Imports Microsoft.VisualBasic
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib
Partial Public Class WallClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' Returns Nothing when the two faces give no usable line or arc. Otherwise it returns the info
    ''' with len, curve and the covered lengths per category. It also records the girder's id and
    ''' the id of every element whose piece survives filtering in col3DCheckId.
    ''' </summary>
    Private Function GetGirderGswInfo(ByVal wallSideFace As Face, ByVal face As Face, _
                                  ByVal girder As Element, ByVal isCoincide As Boolean, ByVal isContainVerticalGirder As Boolean, _
                                  ByVal colCrossPole As Collection, ByVal colCrossTWall As Collection, ByVal colCrossGirder As Collection, _
                                  ByVal colCrossBoard As Collection, ByVal colCrossMCD As Collection, ByRef listCurve As List(Of Curve), ByRef col3DCheckId As Collection) As GirderBoardGswInfo
        Dim intersectCurve As Curve = Nothing
        ' Face.Intersect writes the curve through its ByRef argument. intersectCurve stays Nothing
        ' when the faces do not meet, and that ends the calculation.
        face.Intersect(wallSideFace, intersectCurve)
        If intersectCurve Is Nothing Then
            Return Nothing
        End If

        Dim p1 As XYZ = intersectCurve.GetEndPoint(0)
        Dim p2 As XYZ = intersectCurve.GetEndPoint(1)

        ' Both end points must project onto the wall side face. A curve that runs past that face's
        ' bounded area is rejected, not trimmed.
        If wallSideFace.Project(p1) Is Nothing OrElse wallSideFace.Project(p2) Is Nothing Then
            Return Nothing
        End If

        ' The same end point test is made against the girder face, so the curve must lie within
        ' both faces.
        If face.Project(p1) Is Nothing OrElse face.Project(p2) Is Nothing Then
            Return Nothing
        End If

        Dim tempGirderBoardGswInfo As New GirderBoardGswInfo
        ' Revit lengths are in feet, and multiplying by 304.8 gives millimetres: a 10 ft curve
        ' gives len 3048.
        tempGirderBoardGswInfo.len = intersectCurve.Length * 304.8
        tempGirderBoardGswInfo.curve = intersectCurve

        ' Only lines and arcs go further. Any other curve type returns Nothing, so the len and
        ' curve set just above are never seen in that case.
        If TypeOf intersectCurve Is Line OrElse TypeOf intersectCurve Is Arc Then
            'ok
        Else
            Return Nothing
        End If

        ' With isCoincide, the result must also lie on a line or arc edge of the face's first edge
        ' loop. The first matching edge decides the curve, and len and curve are recomputed from
        ' the replacement.
        If isCoincide Then
            Dim isGet As Boolean = True
            For Each curSideFaceEdge As Edge In CType(face.EdgeLoops(0), EdgeArray)
                Dim curSideFaceEdgeCurve As Curve = curSideFaceEdge.AsCurve
                If TypeOf curSideFaceEdgeCurve Is Line OrElse TypeOf curSideFaceEdgeCurve Is Arc Then
                    ' CurveOnCurve tests intersectCurve against this edge. If
                    ' GetCurveCurveCovering then gives Nothing, the whole calculation stops; the
                    ' remaining edges are not tried.
                    If CalcGeometry3D.CurveOnCurve(intersectCurve, curSideFaceEdgeCurve, False) Then
                        Dim newCurve As Curve = CalcGeometry3D.GetCurveCurveCovering(intersectCurve, curSideFaceEdgeCurve)
                        If newCurve Is Nothing Then
                            Return Nothing
                        Else
                            intersectCurve = newCurve
                            tempGirderBoardGswInfo.len = intersectCurve.Length * 304.8
                            tempGirderBoardGswInfo.curve = intersectCurve
                            isGet = False
                            Exit For
                        End If
                    End If
                End If
            Next
            ' isGet is still True only when no edge matched, so a coincident pair with no matching
            ' edge gives no result.
            If isGet Then
                Return Nothing
            End If
        End If

        ' VB Collection.Add throws on a duplicate key, so the key is checked first. The key is the
        ' id as text, while the stored item is the integer id.
        If col3DCheckId.Contains(girder.Id.IntegerValue.ToString) = False Then
            col3DCheckId.Add(girder.Id.IntegerValue, girder.Id.IntegerValue.ToString)
        End If
        ' Holds every piece cut from intersectCurve by a crossing element, tagged with that
        ' element and a priority. The priority later picks the length field the piece adds to.
        Dim lineOverLineInfo3DList As New List(Of LineOverLineInfo3D)


        '排序顺序：柱、墙、梁、地面板、门窗
        '***添加交柱(排序级别1)***
        If Not colCrossPole Is Nothing AndAlso colCrossPole.Count > 0 Then
            For Each elem As Element In colCrossPole
                ' The element's solids at fine detail are merged into one solid, and an element
                ' without a solid adds nothing. Each curve GetLineSolid returns for this solid and
                ' intersectCurve becomes a priority 1 piece.
                Dim elemSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
                If Not elemSolid Is Nothing Then

                    Dim lineList As List(Of Curve) = GetLineSolid(elemSolid, intersectCurve)
                    For Each curve1 As Curve In lineList
                        Dim tempLineOverLineInfo3D As New LineOverLineInfo3D
                        tempLineOverLineInfo3D.curve = curve1
                        tempLineOverLineInfo3D.elem = elem
                        tempLineOverLineInfo3D.priority = 1
                        lineOverLineInfo3DList.Add(tempLineOverLineInfo3D)
                    Next
                End If
            Next
        End If

        Dim judge As New Judgement
        '***添加交墙(排序级别2)***
        If Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count > 0 Then
            For Each elem As Element In colCrossTWall
                ' Crossing walls go through the same solid cutting as columns, tagged priority 2.
                Dim elemSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
                If Not elemSolid Is Nothing Then
                    Dim lineList As List(Of Curve) = GetLineSolid(elemSolid, intersectCurve)
                    For Each curve1 As Curve In lineList
                        Dim tempLineOverLineInfo3D As New LineOverLineInfo3D
                        tempLineOverLineInfo3D.curve = curve1
                        tempLineOverLineInfo3D.elem = elem
                        tempLineOverLineInfo3D.priority = 2
                        lineOverLineInfo3DList.Add(tempLineOverLineInfo3D)
                    Next
                End If
            Next
        End If
        '***添加交梁(排序级别3)***
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each elem As Element In colCrossGirder
                '去掉自身
                If elem.Id.IntegerValue <> girder.Id.IntegerValue Then
                    ' The girder's line graphic decides the filter. A PolyLineBlock parallel to
                    ' CurGraphy is kept only when its id is lower than this girder's, so for
                    ' parallel girders 100 and 200 the shared stretch is counted only while
                    ' measuring 200. A non-parallel PolyLineBlock is kept only when
                    ' isContainVerticalGirder is True. Other graphic types skip both checks, and
                    ' an element with no graphic is skipped.
                    Dim lineGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)
                    If Not lineGraphy Is Nothing Then
                        Dim isHaveParallelObj As Boolean = False
                        If TypeOf lineGraphy Is PolyLineBlock Then
                            If LayerObjectClass.IsParallelObj(Me.CurGraphy, lineGraphy) Then
                                isHaveParallelObj = True
                                If elem.Id.IntegerValue > girder.Id.IntegerValue Then
                                    Continue For
                                End If
                            Else
                                If isContainVerticalGirder = False Then
                                    Continue For
                                End If
                            End If
                        End If

                        Dim elemSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
                        If Not elemSolid Is Nothing Then
                            Dim lineList As List(Of Curve) = GetLineSolid(elemSolid, intersectCurve)
                            ' A crossing girder whose solid yields no pieces is passed over before
                            ' the piece loop.
                            If lineList Is Nothing OrElse lineList.Count() = 0 Then
                                Continue For
                            End If
                            For Each curve1 As Curve In lineList
                                ' A piece lying on the crossing girder's solid face is dropped
                                ' when that girder is parallel and has the higher id.
                                If isHaveParallelObj AndAlso CalcGeometry3D.IsCurveCoincidentSolidFace(curve1, elemSolid) AndAlso elem.Id.IntegerValue > girder.Id.IntegerValue Then
                                    Continue For
                                End If
                                Dim tempLineOverLineInfo3D As New LineOverLineInfo3D
                                tempLineOverLineInfo3D.curve = curve1
                                tempLineOverLineInfo3D.elem = elem
                                tempLineOverLineInfo3D.priority = 3
                                lineOverLineInfo3DList.Add(tempLineOverLineInfo3D)
                            Next
                        End If
                    End If
                End If
            Next
        End If
        '***添加交梁(排序级别3)***

        '***添加交地面板(排序级别4)***
        If Not colCrossBoard Is Nothing AndAlso colCrossBoard.Count > 0 Then
            For Each elem As Element In colCrossBoard
                Dim elemSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
                If Not elemSolid Is Nothing Then
                    Dim lineList As List(Of Curve) = GetLineSolid(elemSolid, intersectCurve)
                    For Each curve1 As Curve In lineList
                        ' A piece lying on a face of the board's solid is dropped. Only stretches
                        ' that pass into the board count toward boardLen, not ones that merely lie
                        ' on its surface.
                        If CalcGeometry3D.IsCurveCoincidentSolidFace(curve1, elemSolid) Then
                            Continue For
                        End If
                        Dim tempLineOverLineInfo3D As New LineOverLineInfo3D
                        tempLineOverLineInfo3D.curve = curve1
                        tempLineOverLineInfo3D.elem = elem
                        tempLineOverLineInfo3D.priority = 4
                        lineOverLineInfo3DList.Add(tempLineOverLineInfo3D)
                    Next
                End If
            Next
        End If
        '***添加交地面板(排序级别4)***

        '***添加交MCD(排序级别5)***
        If Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count > 0 Then
            For Each elem As Element In colCrossMCD
                Dim elemMCD As Element = elem
                Dim point As XYZ = Nothing
                ' An element for which GetMCDSolid gives Nothing adds no pieces. The point
                ' argument is not read afterwards.
                Dim mcdSolid As Solid = GetMCDSolid(elemMCD, point)
                If Not mcdSolid Is Nothing Then
                    Dim lineList As List(Of Curve) = GetLineSolid(mcdSolid, intersectCurve)
                    For Each curve1 As Curve In lineList
                        Dim tempLineOverLineInfo3D As New LineOverLineInfo3D
                        tempLineOverLineInfo3D.curve = curve1
                        tempLineOverLineInfo3D.elem = elem
                        tempLineOverLineInfo3D.priority = 5
                        lineOverLineInfo3DList.Add(tempLineOverLineInfo3D)
                    Next
                End If
            Next
        End If
        '***添加交MCD(排序级别5)***
        Dim newLineOverLineInfo3DList As List(Of LineOverLineInfo3D) = Nothing
        ' Pieces from different elements can cover the same stretch of intersectCurve.
        ' GetOrderObjParamWithoutRepeat takes the raw list and fills newLineOverLineInfo3DList,
        ' and only that list's entries are summed below.
        GetOrderObjParamWithoutRepeat(intersectCurve, lineOverLineInfo3DList, newLineOverLineInfo3DList)
        If Not newLineOverLineInfo3DList Is Nothing AndAlso newLineOverLineInfo3DList.Count > 0 Then


            ' Each piece adds its length in millimetres to the field for its priority. For
            ' example, column pieces of 1.5 ft and 0.5 ft add 609.6 to poleLen. Priorities are
            ' only ever set to 1 through 5 above, so each piece feeds exactly one field.
            For Each lineOverLineInfo3D As LineOverLineInfo3D In newLineOverLineInfo3DList
                Select Case lineOverLineInfo3D.priority
                    Case 1
                        tempGirderBoardGswInfo.poleLen += lineOverLineInfo3D.curve.Length * 304.8
                    Case 2
                        tempGirderBoardGswInfo.wallLen += lineOverLineInfo3D.curve.Length * 304.8
                    Case 3
                        tempGirderBoardGswInfo.girderLen += lineOverLineInfo3D.curve.Length * 304.8
                    Case 4
                        tempGirderBoardGswInfo.boardLen += lineOverLineInfo3D.curve.Length * 304.8
                    Case 5
                        tempGirderBoardGswInfo.MCDLen += lineOverLineInfo3D.curve.Length * 304.8
                End Select
                '增加明细信息中关于三维的贴图需要的数据
                If col3DCheckId.Contains(lineOverLineInfo3D.elem.Id.IntegerValue.ToString) = False Then
                    col3DCheckId.Add(lineOverLineInfo3D.elem.Id.IntegerValue, lineOverLineInfo3D.elem.Id.IntegerValue.ToString)
                End If
            Next
        End If
        ' Returned even when no crossing pieces survive; in that case only len and curve are set
        ' by this function.
        Return tempGirderBoardGswInfo
    End Function
    ''' <summary>
    ''' Same steps as GetGirderGswInfo but for a board face. Only the choice of crossing girders and
    ''' boards differs, and the measured board's own id is not added to col3DCheckId here.
    ''' </summary>
    Private Function GetBoardGswInfo(ByVal wallSideFace As Face, ByVal face As Face, _
                                  ByVal board As Element, ByVal isCoincide As Boolean, ByVal isContainVerticalGirder As Boolean, _
                                  ByVal colCrossPole As Collection, ByVal colCrossTWall As Collection, ByVal colCrossGirder As Collection, _
                                  ByVal colCrossBoard As Collection, ByVal colCrossMCD As Collection, ByRef listCurve As List(Of Curve), ByRef col3DCheckId As Collection) As GirderBoardGswInfo
        Dim intersectCurve As Curve = Nothing
        ' intersectCurve comes back through the ByRef argument and stays Nothing when the faces do
        ' not meet.
        face.Intersect(wallSideFace, intersectCurve)
        If intersectCurve Is Nothing Then
            Return Nothing
        End If

        Dim p1 As XYZ = intersectCurve.GetEndPoint(0)
        Dim p2 As XYZ = intersectCurve.GetEndPoint(1)

        ' Both end points must project onto both faces, or the curve is rejected.
        If wallSideFace.Project(p1) Is Nothing OrElse wallSideFace.Project(p2) Is Nothing Then
            Return Nothing
        End If

        If face.Project(p1) Is Nothing OrElse face.Project(p2) Is Nothing Then
            Return Nothing
        End If

        Dim tempGirderBoardGswInfo As New GirderBoardGswInfo
        ' Feet to millimetres, as in the girder version: a 2.5 ft curve gives 762.
        tempGirderBoardGswInfo.len = intersectCurve.Length * 304.8
        tempGirderBoardGswInfo.curve = intersectCurve

        ' Curve types other than line and arc end the calculation with Nothing.
        If TypeOf intersectCurve Is Line OrElse TypeOf intersectCurve Is Arc Then
            'ok
        Else
            Return Nothing
        End If

        ' Same edge matching as the girder version. The first line or arc edge that the curve lies
        ' on supplies the replacement, and no match or a Nothing replacement returns Nothing.
        If isCoincide Then
            Dim isGet As Boolean = True
            For Each curSideFaceEdge As Edge In CType(face.EdgeLoops(0), EdgeArray)
                Dim curSideFaceEdgeCurve As Curve = curSideFaceEdge.AsCurve
                If TypeOf curSideFaceEdgeCurve Is Line OrElse TypeOf curSideFaceEdgeCurve Is Arc Then
                    If CalcGeometry3D.CurveOnCurve(intersectCurve, curSideFaceEdgeCurve, False) Then
                        Dim newCurve As Curve = CalcGeometry3D.GetCurveCurveCovering(intersectCurve, curSideFaceEdgeCurve)
                        If newCurve Is Nothing Then
                            Return Nothing
                        Else
                            intersectCurve = newCurve
                            tempGirderBoardGswInfo.len = intersectCurve.Length * 304.8
                            tempGirderBoardGswInfo.curve = intersectCurve
                            isGet = False
                            Exit For
                        End If
                    End If
                End If
            Next
            If isGet Then
                Return Nothing
            End If
        End If

        ' Pieces tagged by priority, filled in the order columns, walls, girders, boards, then MCD
        ' elements.
        Dim lineOverLineInfo3DList As New List(Of LineOverLineInfo3D)


        '排序顺序：柱、墙、梁、地面板、门窗
        '***添加交柱(排序级别1)***
        If Not colCrossPole Is Nothing AndAlso colCrossPole.Count > 0 Then
            For Each elem As Element In colCrossPole
                ' Each crossing column's merged fine-detail solid supplies priority 1 pieces; an
                ' element without a solid is skipped.
                Dim elemSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
                If Not elemSolid Is Nothing Then
                    Dim lineList As List(Of Curve) = GetLineSolid(elemSolid, intersectCurve)
                    For Each curve1 As Curve In lineList
                        Dim tempLineOverLineInfo3D As New LineOverLineInfo3D
                        tempLineOverLineInfo3D.curve = curve1
                        tempLineOverLineInfo3D.elem = elem
                        tempLineOverLineInfo3D.priority = 1
                        lineOverLineInfo3DList.Add(tempLineOverLineInfo3D)
                    Next
                End If
            Next
        End If

        '***添加交墙(排序级别2)***
        If Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count > 0 Then
            For Each elem As Element In colCrossTWall
                ' Crossing walls supply priority 2 pieces in the same way.
                Dim elemSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
                If Not elemSolid Is Nothing Then
                    Dim lineList As List(Of Curve) = GetLineSolid(elemSolid, intersectCurve)
                    For Each curve1 As Curve In lineList
                        Dim tempLineOverLineInfo3D As New LineOverLineInfo3D
                        tempLineOverLineInfo3D.curve = curve1
                        tempLineOverLineInfo3D.elem = elem
                        tempLineOverLineInfo3D.priority = 2
                        lineOverLineInfo3DList.Add(tempLineOverLineInfo3D)
                    Next
                End If
            Next
        End If
        '***添加交梁(排序级别3)***
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each elem As Element In colCrossGirder
                ' Only elements for which GriderClass.GetGirderLine gives a result are treated as
                ' crossing girders here.
                If Not GriderClass.GetGirderLine(elem) Is Nothing Then
                    Dim solidGirder As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
                    ' Girder pieces are cut from the solid that GetIntersectSolidNotTry returns
                    ' for curEle's solid and the girder's solid, not from the girder solid alone.
                    ' Only the part of intersectCurve inside that shared solid counts toward
                    ' girderLen.
                    Dim solidBoard As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
                    If Not solidGirder Is Nothing AndAlso Not solidBoard Is Nothing Then
                        Dim solidIntersectBoardGrider As Solid = Nothing
                        solidIntersectBoardGrider = Intersect.GetIntersectSolidNotTry(solidBoard, solidGirder)

                        Dim lineList As List(Of Curve) = GetLineSolid(solidIntersectBoardGrider, intersectCurve)
                        For Each curve1 As Curve In lineList
                            Dim tempLineOverLineInfo3D As New LineOverLineInfo3D
                            tempLineOverLineInfo3D.curve = curve1
                            tempLineOverLineInfo3D.elem = elem
                            tempLineOverLineInfo3D.priority = 3
                            lineOverLineInfo3DList.Add(tempLineOverLineInfo3D)
                        Next
                    End If
                End If
            Next
        End If
        '***添加交梁(排序级别3)***

        '***添加交地面板(排序级别4)***
        If Not colCrossBoard Is Nothing AndAlso colCrossBoard.Count > 0 Then
            For Each elem As Element In colCrossBoard
                '去掉自身
                If elem.Id.IntegerValue <> board.Id.IntegerValue Then
                    Dim elemSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
                    If Not elemSolid Is Nothing Then
                        Dim lineList As List(Of Curve) = GetLineSolid(elemSolid, intersectCurve)
                        For Each curve1 As Curve In lineList
                            '剔除重合的线段
                            If CalcGeometry3D.IsCurveCoincidentSolidFace(curve1, elemSolid) AndAlso elem.Id.IntegerValue > board.Id.IntegerValue Then
                                Continue For
                            End If
                            Dim tempLineOverLineInfo3D As New LineOverLineInfo3D
                            tempLineOverLineInfo3D.curve = curve1
                            tempLineOverLineInfo3D.elem = elem
                            tempLineOverLineInfo3D.priority = 4
                            lineOverLineInfo3DList.Add(tempLineOverLineInfo3D)
                        Next
                    End If
                End If
            Next
        End If
        '***添加交地面板(排序级别4)***

        '***添加交MCD(排序级别5)***
        If Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count > 0 Then
            For Each elem As Element In colCrossMCD
                Dim elemMCD As Element = elem
                Dim point As XYZ = Nothing
                ' An element for which GetMCDSolid gives Nothing adds no pieces; the point
                ' argument is not read afterwards.
                Dim mcdSolid As Solid = GetMCDSolid(elemMCD, point)
                If Not mcdSolid Is Nothing Then
                    Dim lineList As List(Of Curve) = GetLineSolid(mcdSolid, intersectCurve)
                    For Each curve1 As Curve In lineList
                        Dim tempLineOverLineInfo3D As New LineOverLineInfo3D
                        tempLineOverLineInfo3D.curve = curve1
                        tempLineOverLineInfo3D.elem = elem
                        tempLineOverLineInfo3D.priority = 5
                        lineOverLineInfo3DList.Add(tempLineOverLineInfo3D)
                    Next
                End If
            Next
        End If
        '***添加交MCD(排序级别5)***
        Dim newLineOverLineInfo3DList As List(Of LineOverLineInfo3D) = Nothing
        ' Only the entries GetOrderObjParamWithoutRepeat puts in newLineOverLineInfo3DList are
        ' summed, so the raw list with its possible overlaps is never added directly.
        GetOrderObjParamWithoutRepeat(intersectCurve, lineOverLineInfo3DList, newLineOverLineInfo3DList)
        If Not newLineOverLineInfo3DList Is Nothing AndAlso newLineOverLineInfo3DList.Count > 0 Then


            ' Lengths go to the field for each piece's priority, in millimetres: a 3 ft wall piece
            ' adds 914.4 to wallLen.
            For Each lineOverLineInfo3D As LineOverLineInfo3D In newLineOverLineInfo3DList
                Select Case lineOverLineInfo3D.priority
                    Case 1
                        tempGirderBoardGswInfo.poleLen += lineOverLineInfo3D.curve.Length * 304.8
                    Case 2
                        tempGirderBoardGswInfo.wallLen += lineOverLineInfo3D.curve.Length * 304.8
                    Case 3
                        tempGirderBoardGswInfo.girderLen += lineOverLineInfo3D.curve.Length * 304.8
                    Case 4
                        tempGirderBoardGswInfo.boardLen += lineOverLineInfo3D.curve.Length * 304.8
                    Case 5
                        tempGirderBoardGswInfo.MCDLen += lineOverLineInfo3D.curve.Length * 304.8
                End Select
                '增加明细信息中关于三维的贴图需要的数据
                If col3DCheckId.Contains(lineOverLineInfo3D.elem.Id.IntegerValue.ToString) = False Then
                    col3DCheckId.Add(lineOverLineInfo3D.elem.Id.IntegerValue, lineOverLineInfo3D.elem.Id.IntegerValue.ToString)
                End If
            Next
        End If
        ' Returned even when no pieces survive; in that case only len and curve are set by this
        ' function.
        Return tempGirderBoardGswInfo
    End Function

End Class
