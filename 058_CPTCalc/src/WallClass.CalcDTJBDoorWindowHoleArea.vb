' Adds to a caller-supplied area the parts of crossing door, window, opening and wall elements
' that meet each element of colCrossDTJB lying parallel to the wall and overlapping it in plan.
' For each such element, its location line is shifted by half the value GetWallPlyByType gives for
' the wall. That line is cut against each crossing element's plan outline, and the cut length
' times the vertical overlap with this object's upheight/downHeight range is added when the
' element's FROMROOMBKHTYPE value is in a fixed set. Elements whose value equals the SecondWST
' type are gathered instead and measured in 3D against the side face of the parallel element,
' adding the 2D overlap areas. The sub reads m_doc, m_app, upheight, downHeight and PRECISION from
' the rest of the class.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports System.Math
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB.Events
Imports RevitLib.RevitDBOClass
Imports Graphics2DLib
Imports RevitGeometryLib
Imports CadLib.CadCore
Imports CadLib
Imports CadLib.GraphyDoubleCollection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI.Selection
Imports CommonLib.CommonClass
Imports GraphicsMathLib
Imports RevitLib
Imports CptLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' area is a running total owned by the caller; this sub only adds to it and never resets it,
    ''' so several calls can accumulate into one value.
    ''' </summary>
    Private Sub CalcDTJBDoorWindowHoleArea(colCrossMCD As Collection, wall As Element, colCrossDTJB As Collection, ByRef area As Double)
        ' If either collection is Nothing or empty, nothing is added and area is returned
        ' unchanged.
        If (Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count <> 0 AndAlso Not colCrossDTJB Is Nothing AndAlso colCrossDTJB.Count <> 0) Then
            Dim elemGraphy As GraphicsBlock = Nothing
            Dim elem As Element = Nothing

            ' The wall's plan line and its begin point are computed once and reused for every
            ' element of colCrossDTJB: the line for the parallel test and the begin point as the
            ' reference for the shift.
            Dim wallLineGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall)
            Dim wallBegPoint As New PointDouble, wallEndPoint As New PointDouble
            wallLineGraphy.GetBegEndPoint(wallBegPoint, wallEndPoint)
            ' m_area is a local value, not a field; half of it is the distance each parallel
            ' element's line is moved before cutting against door and window outlines.
            Dim m_area As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, wall)
            ' The wall's plan area outline is used only in the overlap test below, so only
            ' elements lying on the wall's footprint are considered.
            Dim wallAreaObj As GraphicsBlock = ConstructWallAreaObj(wall)
            '判断地台防水板高度，取墙体向右移动长度值。然后再判断是否与门窗位置相交。
            For Each elemLW As Element In colCrossDTJB
                Dim eleLineGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elemLW)
                Dim dtjbwallAreaObj As GraphicsBlock = ConstructWallAreaObj(elemLW)
                ' Both conditions must hold: the element's line must be parallel to the wall line
                ' and its area outline must overlap the wall's. A parallel element that lies
                ' beside the wall without touching it is skipped entirely.
                If (LayerObjectClass.IsParallelObj(eleLineGraphy, wallLineGraphy) AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(wallAreaObj, dtjbwallAreaObj)) Then
                    ' The element's line is shifted by half the ply value, with wallBegPoint
                    ' passed as the reference point; when no shifted line comes back, the element
                    ' is skipped.
                    Dim moveLineGraphy As GraphicsBlock = LayerObjectClass.GetMoveObj(eleLineGraphy, m_area / 2, wallBegPoint)
                    If (Not moveLineGraphy Is Nothing) Then
                        ' colbk collects, per parallel element, the crossing elements of the
                        ' SecondWST type so they can be measured later against that element's side
                        ' face rather than by line length.
                        Dim colbk As New Collection
                        For i As Integer = 1 To colCrossMCD.Count
                            elem = colCrossMCD(i)
                            Dim crosselevation As Integer = 0
                            Dim crosselevation2 As Integer = 0

                            ' Collection indexing is 1-based, so i runs from 1 to Count.
                            ' GetMCDRealUDHeight fills both elevations by reference.
                            ' crosselevation2 becomes eleCrossElevation1 and crosselevation
                            ' becomes eleCrossElevation, and they are passed to IsCross in that
                            ' order after this object's upheight and downHeight.
                            ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(m_doc, elem, crosselevation, crosselevation2)
                            Dim eleCrossElevation1 As Integer = Math.Round(crosselevation2)
                            Dim eleCrossElevation As Integer = Math.Round(crosselevation)
                            Dim maxCrossHeight As Integer = 0
                            '开始判断是否在填充墙的最高与最低位置。
                            If (BaseGraphy.IsCross(Me.upheight, Me.downHeight, eleCrossElevation, eleCrossElevation1, maxCrossHeight)) Then
                                '判断为装饰大理石的需要剪掉的在加到问题材料中。
                                Dim desctp As String = RevitDBOClass.GetProperValue(elem, m_doc, ParamNameClass.FROMROOMBKHTYPE)
                                ' Elements of the SecondWST type are only queued here; their area
                                ' is worked out after the loop, in the 3D face overlay below.
                                If (desctp = RevitEWDrawConversionLib._PubClass.WALL_PublicClass.WallFromRoomBkhType_SecondWST) Then '墙顶地填充土充次生石子地面
                                    colbk.Add(elem)
                                Else
                                    Dim elemWall As Element = Nothing
                                    ' The host is looked up only for family instances and
                                    ' openings; a Wall has no host but is still allowed through by
                                    ' the check that follows.
                                    If (TypeOf (colCrossMCD(i)) Is FamilyInstance) Then
                                        elemWall = CType(colCrossMCD(i), FamilyInstance).Host
                                    ElseIf (TypeOf (colCrossMCD(i)) Is Opening) Then
                                        elemWall = CType(colCrossMCD(i), Opening).Host
                                    End If
                                    ' Elements that are neither hosted nor a Wall are ignored. The
                                    ' plan outline is built by element kind: location graphics for
                                    ' walls, hole outline for openings, and door/window outline
                                    ' for everything else.
                                    If (Not elemWall Is Nothing OrElse TypeOf (colCrossMCD(i)) Is Wall) Then
                                        If (TypeOf (colCrossMCD(i)) Is Wall) Then
                                            elemGraphy = Graphics2D.GetLocationGraphy(m_doc, m_app, colCrossMCD(i))
                                        ElseIf (TypeOf (colCrossMCD(i)) Is Opening) Then
                                            elemGraphy = ConstructHoleLocation(m_doc, colCrossMCD(i))
                                        Else
                                            elemGraphy = ConstructDoorWindowLocation(m_doc, colCrossMCD(i))
                                        End If
                                        ' The area contribution is the length of the crossing
                                        ' element's outline that lies on the shifted line,
                                        ' multiplied by the height IsCross wrote into
                                        ' maxCrossHeight.
                                        If (Not elemGraphy Is Nothing) Then
                                            Dim crossObj As GraphicsBlock = Nothing
                                            crossObj = LayerObjectClass.GetCrossPartObj(elemGraphy, moveLineGraphy)
                                            If (Not crossObj Is Nothing) Then
                                                ' For example, a 900-long cut with a maxCrossHeight
                                                ' of 2100 gives actarea = 1,890,000, in whatever
                                                ' units those two values carry.
                                                Dim actarea As Double = crossObj.CalcLen * maxCrossHeight
                                                ' Only these FROMROOMBKHTYPE values add actarea: an
                                                ' empty value on an Opening, the two traffic
                                                ' destroy/delete-water types, "RWK", "RW" and "RX",
                                                ' and the three DSS traffic types. Any other value
                                                ' adds nothing.
                                                If (desctp = "") AndAlso TypeOf (elem) Is Opening Then
                                                    area += actarea
                                                ElseIf (desctp = ComponentProper.TrafficAllClass.TrafficDestroy) OrElse (desctp = ComponentProper.TrafficAllClass.TrafficDeleteWater) Then
                                                    area += actarea
                                                ElseIf (desctp = "RWK") OrElse (desctp = "RW") OrElse (desctp = "RX") Then
                                                    area += actarea
                                                ElseIf (desctp = ComponentProper.TrafficAllClass.TrafficDSSC) OrElse (desctp = ComponentProper.TrafficAllClass.TrafficDSST) OrElse (desctp = ComponentProper.TrafficAllClass.TrafficDSSC2) Then
                                                    area += actarea
                                                ElseIf (desctp = RevitEWDrawConversionLib._PubClass.WALL_PublicClass.WallFromRoomBkhType_SecondWST) Then
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' The 3D pass runs once per parallel element and only when at least one
                        ' crossing element of the SecondWST type was queued for it.
                        If (Not colbk Is Nothing AndAlso colbk.Count > 0) Then
                            ' The side face of the parallel element defines a local 2D coordinate
                            ' system. GetRelativeCoordinate fills the origin, axis, rotation,
                            ' distance and view direction by reference, and every later projection
                            ' must use these same values so that the shapes line up.
                            Dim dtjbElemthroughFace As Face = CalcGeometry3D.GetWallSideFace(elemLW)
                            Dim dtjbOrig As Line = Nothing, dtjborigAxis As Line = Nothing
                            Dim dtjborigRadian As Double = Nothing, dtjborigDistance As Double = Nothing
                            Dim dtjbViewDirectionStr As String = ""
                            CalcGeometry3D.GetRelativeCoordinate(dtjbElemthroughFace, dtjbOrig, dtjborigAxis, dtjborigRadian, dtjborigDistance, dtjbViewDirectionStr)
                            ' beichuangGraphy is the face itself in 2D; each queued element's
                            ' loops are overlaid with it, and only the overlap counts.
                            Dim beichuangGraphy As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(dtjbElemthroughFace, dtjbOrig, dtjborigAxis, dtjbViewDirectionStr, dtjborigDistance, dtjborigRadian)
                            For i As Integer = 1 To colbk.Count
                                Dim elemWall As Element = Nothing
                                If (TypeOf (colbk(i)) Is FamilyInstance) Then
                                    elemWall = CType(colbk(i), FamilyInstance).Host
                                ElseIf (TypeOf (colbk(i)) Is Opening) Then
                                    elemWall = CType(colbk(i), Opening).Host
                                End If
                                If (Not elemWall Is Nothing OrElse TypeOf (colbk(i)) Is Wall) Then
                                    If (TypeOf (colbk(i)) Is Wall) Then
                                        elemGraphy = Graphics2D.GetLocationGraphy(m_doc, m_app, colbk(i))
                                    ElseIf (TypeOf (colbk(i)) Is Opening) Then
                                        elemGraphy = ConstructHoleLocation(m_doc, colbk(i))
                                    Else
                                        elemGraphy = ConstructDoorWindowLocation(m_doc, colbk(i))
                                    End If
                                    '获得门窗开洞的实际位置的轮廓，门
                                    Dim curvearray As Collection = Nothing
                                    ' Openings in a Wall take their boundary from the wall width.
                                    ' Every other case uses GetAppointLineArc, and the curves are
                                    ' then filtered against the wall and closed into loops.
                                    If (TypeOf (colbk(i)) Is Opening) Then
                                        If (TypeOf (wall) Is Wall) Then
                                            curvearray = CalcGeometry3D.GetOpeningBoundary(colbk(i), CType(wall, Wall).Width)
                                        Else
                                            curvearray = CalcGeometry3D.GetAppointLineArc(m_app, colbk(i), True)
                                        End If
                                    Else
                                        curvearray = CalcGeometry3D.GetAppointLineArc(m_app, colbk(i), True)
                                    End If
                                    CalcGeometry3D.FilterLineArc(curvearray, wall)
                                    Dim curvecolarray As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(curvearray)


                                    Dim crossObjarrArr As New Autodesk.Revit.DB.CurveArrArray
                                    Dim moveCuvearray As Autodesk.Revit.DB.CurveArray
                                    ' When no curves were found, only curtain walls still
                                    ' contribute: each curtain cell's loops are added.
                                    If curvearray Is Nothing OrElse curvearray.Count = 0 Then
                                        If TypeOf (colbk(i)) Is Wall Then
                                            Dim bkWallType As WallType = m_doc.GetElement(CType(colbk(i), Wall).WallType.Id)
                                            If bkWallType.Kind = WallKind.Curtain Then
                                                Dim lstwallType As List(Of CurtainCell) = CType(colbk(i), Wall).CurtainGrid.GetCurtainCells()
                                                If Not lstwallType Is Nothing AndAlso lstwallType.Count > 0 Then
                                                    For Each cell As CurtainCell In lstwallType
                                                        Try
                                                            ' An exception while reading a cell's loops is
                                                            ' swallowed. That cell is then skipped from that
                                                            ' point on, and the next cell is still processed.
                                                            For Each itemCurveArray As CurveArray In cell.CurveLoops
                                                                crossObjarrArr.Append(itemCurveArray)
                                                            Next
                                                        Catch ex As Exception
                                                        End Try
                                                    Next
                                                End If
                                            End If
                                        End If

                                    ElseIf Not curvecolarray Is Nothing AndAlso curvecolarray.Count > 0 Then
                                        ' Otherwise the closed curves form a single loop in
                                        ' crossObjarrArr.
                                        moveCuvearray = New CurveArray
                                        For Each item As Curve In curvecolarray
                                            moveCuvearray.Append(item)
                                        Next
                                        crossObjarrArr.Append(moveCuvearray)
                                    End If
                                    ' resultBlock is filled by reference by GetOverGraphy on each
                                    ' overlay, and its pieces' areas are summed.
                                    Dim resultBlock() As GraphicsBlock = Nothing



                                    '判断平台的外轮廓曲线是否为直线或者圆弧，如果是直线，则获得直线垂直方向的俩根直线，取左侧的曲线，然后与门窗洞口进行剪切。
                                    '获取左侧曲线的左右平面方向
                                    If TypeOf (CType(elemLW.Location, LocationCurve).Curve) Is Line Then
                                        ' For a straight parallel element, each loop is first
                                        ' moved onto the face plane before projection. An
                                        ' arc-shaped element skips this and projects the loops as
                                        ' they are.
                                        Dim resultcutouterSideGraphy As Double = 0
                                        For Each items As CurveArray In crossObjarrArr
                                            ' The distance is measured from the first curve's
                                            ' start point, so the whole loop is shifted by one
                                            ' amount. This treats the loop as lying in a plane
                                            ' parallel to the face.
                                            Dim dtjbLW As Double = CalcPointToFaceDistance(items.Item(0).GetEndPoint(0), dtjbElemthroughFace)

                                            ' The translation uses the face normal taken at UV
                                            ' (0.5, 0.5), scaled by that distance. A negated copy
                                            ' is also built because the measured distance does not
                                            ' say which side of the face the loop lies on.
                                            Dim dtjbmovexyz As XYZ = dtjbElemthroughFace.ComputeNormal(New UV(0.5, 0.5)) * dtjbLW
                                            Dim dtjbnegativexyz As XYZ = dtjbmovexyz.Negate()

                                            Dim dtjbtrf1 As Transform = Transform.CreateTranslation(dtjbmovexyz)
                                            Dim dtjbtrf0 As Transform = Transform.CreateTranslation(dtjbnegativexyz)


                                            Dim dtjbarr As New CurveArray
                                            Dim dtjbarrnegative As New CurveArray
                                            For Each item As Curve In items
                                                dtjbarr.Append(item.CreateTransformed(dtjbtrf1))
                                                dtjbarrnegative.Append(item.CreateTransformed(dtjbtrf0))
                                            Next

                                            Dim move2DGraphy As GraphicsBlock = Nothing
                                            ' Whichever shifted copy lands within PRECISION of the
                                            ' face is projected. For example, a loop 0.3 behind
                                            ' the face along the normal gives distance 0.3; the
                                            ' +0.3 copy lands on the face and is used. If it lay
                                            ' 0.3 in front, the −0.3 copy would be used instead.
                                            If (CalcPointToFaceDistance(dtjbarr.Item(0).GetEndPoint(0), dtjbElemthroughFace) < PRECISION) Then
                                                move2DGraphy = CalcGeometry3D.Transform3DTo2DGraphy(dtjbarr, dtjbOrig, dtjborigAxis, dtjbViewDirectionStr,
                                                                       dtjborigDistance, dtjborigRadian)
                                            Else
                                                move2DGraphy = CalcGeometry3D.Transform3DTo2DGraphy(dtjbarrnegative, dtjbOrig, dtjborigAxis, dtjbViewDirectionStr,
                                                                       dtjborigDistance, dtjborigRadian)
                                            End If
                                            If (Not move2DGraphy Is Nothing) Then
                                                ' The overlap of the face outline with the projected
                                                ' loop is summed over all loops of this element
                                                ' before being added.
                                                Call GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, beichuangGraphy, move2DGraphy, resultBlock)
                                                If Not resultBlock Is Nothing Then
                                                    For Each item As GraphicsBlock In resultBlock
                                                        resultcutouterSideGraphy = resultcutouterSideGraphy + item.CalcArea
                                                    Next

                                                End If
                                            End If
                                        Next

                                        ' The element's sum is added only when positive, so an
                                        ' element with no overlap leaves area unchanged.
                                        If resultcutouterSideGraphy > 0 Then
                                            area = area + resultcutouterSideGraphy
                                        End If
                                    Else
                                        ' For a non-line location, all loops are projected in one
                                        ' call, giving one 2D shape per loop, and Nothing entries
                                        ' are skipped below.
                                        Dim moveGraphyarry As List(Of GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy(crossObjarrArr, dtjbOrig, dtjborigAxis, dtjbViewDirectionStr,
                                             dtjborigDistance, dtjborigRadian)
                                        If Not moveGraphyarry Is Nothing AndAlso moveGraphyarry.Count <> 0 Then
                                            Dim resultcutpart As Double = 0
                                            ' Each shape's overlap with the face outline is added
                                            ' into resultcutpart. The areas of all pieces from
                                            ' every loop are summed.
                                            For Each item As GraphicsBlock In moveGraphyarry
                                                If Not item Is Nothing Then
                                                    '将墙体的轮廓线与移动好图形进行剪切，求得一个最大值，他们的面积之和，取得一个最大值，与门窗面积中的不规则的门窗面中的数据比较，保留大一点

                                                    Call GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, beichuangGraphy, item, resultBlock)
                                                    If Not resultBlock Is Nothing Then
                                                        For Each ite As GraphicsBlock In resultBlock
                                                            resultcutpart = resultcutpart + ite.CalcArea
                                                        Next

                                                    End If
                                                End If
                                            Next
                                            ' As in the straight case, the summed overlap is added
                                            ' only when it is greater than zero.
                                            If resultcutpart > 0 Then
                                                area = area + resultcutpart
                                            End If

                                        End If
                                    End If
                                End If
                            Next


                        End If
                    End If
                End If
            Next
        End If
    End Sub
End Class
