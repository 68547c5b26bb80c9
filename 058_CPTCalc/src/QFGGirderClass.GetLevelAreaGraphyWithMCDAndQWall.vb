' Gathers, for the element elem, the neighbouring components whose elevation range crosses elem's
' and whose plan area overlaps an area graphic, and returns each as a LevelAreaGraphy record
' holding that graphic, an upper and lower height and the element. Candidates come from separate
' input collections: cross girders, boards, same-level side girders, one end girder per end,
' walls, doors/windows/openings, and precomputed wall areas. Each source is screened with its own
' height call and its own geometry builder. Heights are handled in millimetres, which is why Revit
' bounding-box coordinates in feet are multiplied by 304.8. Records are appended in block order
' (cross girders, boards, side girders, end girders, walls, openings, precomputed areas), and
' callers see them in that order.
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ElevationLib
Imports GraphicsMathLib
Imports CptLib
Partial Public Class QFGGirderClass : Inherits BaseGraphy

    '取核线层与面积几何的相交的隔墙-------------------------------
    Private Function GetLevelAreaGraphy(ByVal elem As Element, ByVal isBottom As Boolean, ByVal isTop As Boolean, ByVal areaGraphy As CadLib.GraphicsBlock, ByVal poleWallGirderAreaParam As Collection, ByVal colCrossGirder As Collection, ByVal colCrossBoard As Collection, ByVal colCrossMCD As Collection, ByVal colCrossQWall As Collection, ByVal colEndGirder0 As Collection, ByVal colEndGirder1 As Collection, ByVal colSideGirder As Collection) As Collection
        ' The result is a Collection of LevelAreaGraphy records, and each exit point returns this
        ' same object, so callers get an empty collection rather than Nothing when nothing
        ' qualifies.
        Dim retCollect As New Collection
        ' When every candidate source is Nothing or empty, there is nothing to test, so elem's
        ' heights and area are never computed.
        If (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colEndGirder0 Is Nothing OrElse colEndGirder0.Count = 0) AndAlso (colEndGirder1 Is Nothing OrElse colEndGirder1.Count = 0) AndAlso (colSideGirder Is Nothing OrElse colSideGirder.Count = 0) AndAlso (poleWallGirderAreaParam Is Nothing OrElse poleWallGirderAreaParam.Count = 0) AndAlso (colCrossBoard Is Nothing OrElse colCrossBoard.Count = 0) AndAlso (colCrossQWall Is Nothing OrElse colCrossQWall.Count = 0) AndAlso (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0) Then
            Return retCollect
        End If
        Dim absoluteUpHeight As Double = 0
        Dim absoluteDownHeight As Double = 0
        ' The lower-height variable is passed before the upper one, here and in every later
        ' GetQFAbsoluteUDHeight call. That is why, in the side-girder block, offsetTop receives
        ' the lower value and offsetSide the upper.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, absoluteDownHeight, absoluteUpHeight)
        Dim girderUpHeight As Integer = 0
        Dim girderDownHeight As Integer = 0
        ' Only girderUpHeight, the first height written for elem, is read later, by the end-girder
        ' tests.
        MemoryProperDataClass.GetGriderHeight(m_doc, elem, girderUpHeight, girderDownHeight, m_app)
        ' This is elem's own plan area. Every girder overlap test below (cross, side and end
        ' girders) is made against it, so without it no girder can be judged and the method stops.
        Dim areaGraphy1 As CadLib.GraphicsBlock = ConstructGirderAreaObj(elem)
        If areaGraphy1 Is Nothing Then
            Return retCollect
        End If

        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each ele As Element In colCrossGirder
                Dim curLevelUpHeight As Integer = 0
                Dim curLevelDownHeight As Integer = 0
                Dim girderLine As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)
                If girderLine IsNot Nothing Then
                    ' A girder whose GetGirderXS is 1, within 0.0001, takes its stored absolute
                    ' heights. Any other value falls back to a height band derived from its
                    ' bounding box.
                    If Math.Abs(GriderClass.GetGirderXS(girderLine, ele) - 1) < 0.0001 Then
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ele, curLevelDownHeight, curLevelUpHeight)
                    Else
                        Dim curBox As BoundingBoxXYZ = ele.BoundingBox(m_doc.GetElement(ele.OwnerViewId))
                        ' 304.8 converts Revit's internal feet to millimetres, so the box matches
                        ' the millimetre heights used elsewhere.
                        Dim maxZ As Double = curBox.Max.Z * 304.8
                        Dim minZ As Double = curBox.Min.Z * 304.8
                        Dim centerZ As Double = (maxZ + minZ) / 2
                        '获取梁高*2---------------------
                        Dim up_down_height As Integer = 0
                        ' Only the first output is kept, and the literal 0 takes the second.
                        MemoryProperDataClass.GetGriderHeight(m_doc, ele, up_down_height, 0, m_app)
                        '获取中心线的高度
                        curLevelUpHeight = centerZ + up_down_height / 2
                        ' Assigning to the Integer locals rounds each value before the shift below
                        ' is computed.
                        curLevelDownHeight = centerZ - up_down_height / 2
                        ' The band is shifted so that its top equals elem's absoluteUpHeight, and
                        ' only the candidate's depth survives. Example: absoluteUpHeight 3000, box
                        ' centre 2500 and up_down_height 600 give 2800/2200, a shift of 200, and a
                        ' final band of 3000/2400.
                        Dim detalHeight As Double = absoluteUpHeight - curLevelUpHeight
                        curLevelUpHeight += detalHeight
                        curLevelDownHeight += detalHeight
                    End If
                    If IsCross(CInt(absoluteUpHeight), CInt(absoluteDownHeight), CInt(curLevelUpHeight), CInt(curLevelDownHeight), 0) Then '高度相麓的前题条件下
                        ' With isBottom set, a candidate qualifies only if its bottom is at or
                        ' below elem's bottom, with a difference under 1 mm counting as equal.
                        ' Without isBottom, this test passes for any candidate.
                        If Not isBottom OrElse curLevelDownHeight <= absoluteDownHeight OrElse Math.Abs(curLevelDownHeight - absoluteDownHeight) < 1 Then
                            ' With isTop set, the candidate's top must likewise reach elem's top,
                            ' within the same 1 mm tolerance.
                            If Not isTop OrElse curLevelUpHeight >= absoluteUpHeight OrElse Math.Abs(curLevelUpHeight - absoluteUpHeight) < 1 Then
                                Dim retObj As CadLib.GraphicsBlock = ConstructGirderAreaObj(ele)
                                ' Passing the height tests is not enough: the candidate's girder
                                ' area must also overlap elem's area.
                                If retObj IsNot Nothing AndAlso OverlayClass.IsOverGraphy(areaGraphy1, retObj) Then
                                    Dim record As New LevelAreaGraphy
                                    record.areaGraphy = retObj
                                    record.upheight = curLevelUpHeight
                                    record.downheight = curLevelDownHeight
                                    record.elem = ele
                                    retCollect.Add(record)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        '与板相交
        If colCrossBoard IsNot Nothing AndAlso colCrossBoard.Count > 0 Then
            For Each bound As Element In colCrossBoard
                If Not TypeOf bound Is FamilyInstance Then
                    BoardClass.GetBoardXS(bound.Document, m_app, bound, False)
                End If
                Dim curLevelUpHeight As Integer = 0
                Dim curLevelDownHeight As Integer = 0
                ' Board heights are received in up, down order, the reverse of the
                ' GetQFAbsoluteUDHeight argument order.
                MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, bound, curLevelUpHeight, curLevelDownHeight)
                If IsCross(CInt(absoluteUpHeight), CInt(absoluteDownHeight), CInt(curLevelUpHeight), CInt(curLevelDownHeight), 0) Then '高度相麓的前题条件下
                    Dim retObj As CadLib.GraphicsBlock = GetBoardBottomAreaObj(bound)
                    ' Boards use their bottom-face area, and the overlap is tested against the
                    ' areaGraphy argument passed in, not the area rebuilt from elem.
                    If retObj IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(areaGraphy, retObj) Then
                        Dim record As New LevelAreaGraphy
                        record.areaGraphy = retObj
                        record.upheight = curLevelUpHeight
                        record.downheight = curLevelDownHeight
                        record.elem = bound
                        retCollect.Add(record)
                    End If
                End If
            Next
        End If

        '与同层墙下梁相交的
        If colSideGirder IsNot Nothing AndAlso colSideGirder.Count > 0 Then
            For Each ele As Element In colSideGirder
                Dim grderClassname As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(ele.Id.IntegerValue)), m_doc, "0.构件分类")
                Dim curClassname As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(elem.Id.IntegerValue)), m_doc, "0.构件分类")
                ' A side girder of the same component class is skipped when it is elem itself or
                ' has a lower id. For example, if elem has id 10, same-class girders 7 and 10 are
                ' skipped and 12 is kept, so a same-class pair is recorded only from the lower-id
                ' side. Girders of a different class are always kept.
                If curClassname = grderClassname AndAlso (ele.Id = elem.Id OrElse ele.Id.IntegerValue < elem.Id.IntegerValue) Then Continue For
                Dim offsetSide As Integer = 0
                Dim offsetTop As Integer = 0
                Dim girderLine As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)
                ' The location line is rebuilt against all the other side girders plus curEle. The
                ' girder itself is left out, compared by integer id.
                Dim tmpColCrossComponent As New Collection
                For Each ele1 As Element In colSideGirder
                    If (ele1.Id.IntegerValue <> ele.Id.IntegerValue) Then
                        tmpColCrossComponent.Add(ele1)
                    End If
                Next
                tmpColCrossComponent.Add(curEle)
                girderLine = GirderBase.ConstructQFGGirderLocationGraphy(ele, girderLine, tmpColCrossComponent, Nothing)
                If girderLine IsNot Nothing Then
                    ' This repeats the cross-girder height logic, with offsetSide as the upper
                    ' height and offsetTop as the lower.
                    If Math.Abs(GriderClass.GetGirderXS(girderLine, ele) - 1) < 0.0001 Then
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ele, offsetTop, offsetSide)
                    Else
                        Dim curBox As BoundingBoxXYZ = ele.BoundingBox(m_doc.GetElement(ele.OwnerViewId))
                        Dim maxZ As Double = curBox.Max.Z * 304.8
                        Dim minZ As Double = curBox.Min.Z * 304.8
                        Dim centerZ As Double = (maxZ + minZ) / 2
                        '获取梁高*2---------------------
                        Dim up_down_height As Integer = 0
                        MemoryProperDataClass.GetGriderHeight(m_doc, ele, up_down_height, 0, m_app)
                        '获取中心线的高度
                        offsetSide = centerZ + up_down_height / 2
                        offsetTop = centerZ - up_down_height / 2
                        ' As above, the band is shifted so that offsetSide lands on
                        ' absoluteUpHeight.
                        Dim detal As Double = absoluteUpHeight - offsetSide
                        offsetSide = offsetSide + detal
                        offsetTop = offsetTop + detal
                    End If
                    If IsCross(CInt(absoluteUpHeight), CInt(absoluteDownHeight), CInt(offsetSide), CInt(offsetTop), 0) Then
                        If Not isBottom OrElse offsetTop <= absoluteDownHeight OrElse Math.Abs(offsetTop - absoluteDownHeight) < 1 Then
                            If Not isTop OrElse offsetSide >= absoluteUpHeight OrElse Math.Abs(offsetSide - absoluteUpHeight) < 1 Then
                                Dim offsettemp As Double = 0
                                Dim thickness As Double = 0
                                ' GetGriderHeight is called again, this time into Double locals
                                ' and with no application object. Half of its second output, held
                                ' in thickness, becomes the offset GetAreaObj uses around the
                                ' rebuilt location line.
                                MemoryProperDataClass.GetGriderHeight(m_doc, ele, offsettemp, thickness, Nothing)
                                Dim objGraphy As CadLib.GraphicsBlock = GetAreaObj(girderLine, CInt(thickness / 2))
                                ' The area graphic is built from the rebuilt line, not from
                                ' ConstructGirderAreaObj as for cross girders.
                                If objGraphy IsNot Nothing AndAlso OverlayClass.IsOverGraphy(areaGraphy1, objGraphy) Then
                                    Dim record As New LevelAreaGraphy
                                    record.areaGraphy = objGraphy
                                    record.upheight = offsetSide
                                    record.downheight = offsetTop
                                    record.elem = ele
                                    retCollect.Add(record)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        Dim collectEndGirder As New Collection
        ' The two conditions reduce to exactly one element. If an end has two or more girders,
        ' none of them is considered.
        If colEndGirder0 IsNot Nothing AndAlso colEndGirder0.Count > 0 AndAlso colEndGirder0.Count = 1 Then
            Dim endGirder As Element = colEndGirder0.Item(1)
            Dim objGraphy As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, endGirder)
            ' An end girder parallel to curGraphy is never collected.
            If Not LayerObjectClass.IsParallelObj(objGraphy, curGraphy) Then
                Dim girderUpHeight1 As Integer = 0
                Dim girderDownHeight1 As Integer = 0
                MemoryProperDataClass.GetGriderHeight(m_doc, endGirder, girderUpHeight1, girderDownHeight1, m_app)

                ' The girder is kept only if its first GetGriderHeight output exceeds elem's
                ' girderUpHeight. For example, 700 against 600 is kept, but 600 against 600 is
                ' not.
                If girderUpHeight1 > girderUpHeight Then
                    collectEndGirder.Add(endGirder)
                End If
            End If
        End If
        If colEndGirder1 IsNot Nothing AndAlso colEndGirder1.Count > 0 AndAlso colEndGirder1.Count = 1 Then
            Dim endGirder As Element = colEndGirder1.Item(1)
            Dim objGraphy As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, endGirder)
            If Not LayerObjectClass.IsParallelObj(objGraphy, curGraphy) Then
                Dim girderUpHeight1 As Integer = 0
                Dim girderDownHeight1 As Integer = 0
                ' The outputs land in the opposite local names, but the value compared next is
                ' still the first output, so both ends apply the same test.
                MemoryProperDataClass.GetGriderHeight(m_doc, endGirder, girderDownHeight1, girderUpHeight1, m_app)
                If girderDownHeight1 > girderUpHeight Then
                    collectEndGirder.Add(endGirder)
                End If
            End If
        End If
        ' collectEndGirder holds at most two girders, one per end.
        If collectEndGirder.Count > 0 Then
            For Each girder As Element In collectEndGirder
                ' elem itself is never recorded, even when it appears as its own end girder.
                If girder.Id = elem.Id Then Continue For
                Dim curLevelUpHeight As Integer = 0
                Dim curLevelDownHeight As Integer = 0
                Dim girderLine As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girder)
                If girderLine IsNot Nothing Then
                    ' The height band is derived exactly as in the cross-girder block.
                    If Math.Abs(GriderClass.GetGirderXS(girderLine, girder) - 1) < 0.0001 Then
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, curLevelDownHeight, curLevelUpHeight)
                    Else
                        Dim curBox As BoundingBoxXYZ = girder.BoundingBox(m_doc.GetElement(girder.OwnerViewId))
                        Dim maxZ As Double = curBox.Max.Z * 304.8
                        Dim minZ As Double = curBox.Min.Z * 304.8
                        Dim centerZ As Double = (maxZ + minZ) / 2
                        '获取梁高*2---------------------
                        Dim up_down_height As Integer = 0
                        MemoryProperDataClass.GetGriderHeight(m_doc, girder, up_down_height, 0, m_app)
                        '获取中心线的高度
                        curLevelUpHeight = centerZ + up_down_height / 2
                        curLevelDownHeight = centerZ - up_down_height / 2
                        Dim detalHeight As Double = absoluteUpHeight - curLevelUpHeight
                        curLevelUpHeight += detalHeight
                        curLevelDownHeight += detalHeight
                    End If
                    If IsCross(CInt(absoluteUpHeight), CInt(absoluteDownHeight), CInt(curLevelUpHeight), CInt(curLevelDownHeight), 0) Then '高度相麓的前题条件下
                        If Not isBottom OrElse curLevelDownHeight <= absoluteDownHeight OrElse Math.Abs(curLevelDownHeight - absoluteDownHeight) < 1 Then
                            If Not isTop OrElse curLevelUpHeight >= absoluteUpHeight OrElse Math.Abs(curLevelUpHeight - absoluteUpHeight) < 1 Then
                                Dim retObj As CadLib.GraphicsBlock = ConstructGirderAreaObj(girder)
                                ' End girders are matched against elem's rebuilt area using
                                ' IsOverGraphy1.
                                If retObj IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(areaGraphy1, retObj) Then
                                    Dim record As New LevelAreaGraphy
                                    record.areaGraphy = retObj
                                    record.upheight = curLevelUpHeight
                                    record.downheight = curLevelDownHeight
                                    record.elem = girder
                                    retCollect.Add(record)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If


        '与相邻的柱子平行的墙相交
        If colCrossQWall IsNot Nothing AndAlso colCrossQWall.Count > 0 Then
            For Each qwall As Element In colCrossQWall
                Dim qwallAbsoluteUpHeight As Double = 0
                Dim qwallAbsoluteDowrnHeight As Double = 0
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, qwall, qwallAbsoluteUpHeight, qwallAbsoluteDowrnHeight)
                ' Walls are screened against upHeight and downHeight, not the absolute heights
                ' computed at the start. There is no plan overlap test: any wall whose heights
                ' cross and whose graphic exists is recorded with its full height range.
                If IsCross(CInt(upHeight), CInt(downHeight), CInt(qwallAbsoluteUpHeight), CInt(qwallAbsoluteDowrnHeight), 0) Then
                    Dim objGraphy As CadLib.GraphicsBlock = GetWallGraphy(qwall)
                    If objGraphy IsNot Nothing Then
                        Dim record As New LevelAreaGraphy
                        record.areaGraphy = objGraphy
                        record.upheight = qwallAbsoluteUpHeight
                        record.downheight = qwallAbsoluteDowrnHeight
                        record.elem = qwall
                        retCollect.Add(record)
                    End If
                End If
            Next
        End If

        '与相邻的柱子平行的门窗相交
        If colCrossMCD IsNot Nothing AndAlso colCrossMCD.Count <> 0 Then
            For Each qwall As Element In colCrossMCD
                Dim qwallPly As Integer = 0
                Dim qwallBearWall As Element = Nothing
                ' The host wall supplies the thickness. An element that is neither a
                ' FamilyInstance nor an Opening, or that has no host, is skipped.
                If TypeOf qwall Is FamilyInstance Then
                    qwallBearWall = CType(qwall, FamilyInstance).Host
                ElseIf TypeOf qwall Is Opening Then
                    qwallBearWall = CType(qwall, Opening).Host
                End If
                If qwallBearWall IsNot Nothing Then
                    ' Half of this thickness, passed through CInt, is the offset for GetAreaObj.
                    ' For example, 250 gives 125, while 245 gives CInt(122.5) = 122 because CInt
                    ' rounds halves to even.
                    qwallPly = MemoryProperDataClass.GetWallPlyByType(m_doc, qwallBearWall)
                    '判断墙是否与核线层相交
                    Dim qwallAbsoluteUpHeight As Double = 0
                    Dim qwallAbsoluteDowrnHeight As Double = 0
                    MemoryProperDataClass.GetMCDRealUDHeight(m_doc, qwall, qwallAbsoluteUpHeight, qwallAbsoluteDowrnHeight)
                    ' The element's real heights from GetMCDRealUDHeight are tested against
                    ' upHeight and downHeight, as for walls.
                    If IsCross(CInt(upHeight), CInt(downHeight), CInt(qwallAbsoluteUpHeight), CInt(qwallAbsoluteDowrnHeight), 0) Then
                        ' Items classed as "门窗" can yield several location lines, each with its
                        ' own height band, and each overlapping line becomes a separate record for
                        ' the same element. Other items yield a single outline.
                        If MemoryProperDataClass.GetComponentClassName(qwall, qwall.Document, "0.构件分类") = "门窗" Then
                            Dim poleLineGraphy As Collection = ConstructMLCLocation(m_doc, qwall)
                            For Each poleinfo As LevelLineGraphy In poleLineGraphy
                                Dim line As LevelLineGraphy = CType(poleinfo, LevelLineGraphy)
                                Dim areaPoleGraphy As CadLib.GraphicsBlock = GetAreaObj(line.lineGraphy, CInt(qwallPly / 2))
                                If areaPoleGraphy IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(areaGraphy, areaPoleGraphy) Then
                                    Dim record As New LevelAreaGraphy
                                    record.areaGraphy = areaPoleGraphy
                                    record.upheight = line.upheight
                                    record.downheight = line.downheight
                                    record.elem = qwall
                                    retCollect.Add(record)
                                End If
                            Next
                        Else
                            Dim polyline As CadLib.GraphicsBlock = Nothing
                            ' An Opening gets a hole outline, and any other hosted instance gets a
                            ' door/window outline.
                            If TypeOf qwall Is Opening Then
                                polyline = ConstructHoleLocation(m_doc, qwall)
                            Else
                                polyline = ConstructDoorWindowLocation(m_doc, qwall)
                            End If
                            If polyline IsNot Nothing Then
                                Dim areaPoleGraphy As CadLib.GraphicsBlock = GetAreaObj(polyline, CInt(qwallPly / 2))
                                ' This overlap, like the board test, is against the areaGraphy
                                ' argument.
                                If areaPoleGraphy IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(areaGraphy, areaPoleGraphy) Then
                                    Dim record As New LevelAreaGraphy
                                    record.areaGraphy = areaPoleGraphy
                                    ' A single-outline record carries the element's own real
                                    ' heights rather than per-line heights.
                                    record.upheight = qwallAbsoluteUpHeight
                                    record.downheight = qwallAbsoluteDowrnHeight
                                    record.elem = qwall
                                    retCollect.Add(record)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '获取核子当内所有外布剪力墙数据
        If poleWallGirderAreaParam IsNot Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            ' Precomputed wall areas are appended as given, with no height or overlap test. Each
            ' element is looked up again from its stored integer id.
            For Each outWallGraphyInfo As OverObjClass In poleWallGirderAreaParam
                Dim outLevelWall As New LevelAreaGraphy
                outLevelWall.areaGraphy = outWallGraphyInfo.obj
                outLevelWall.upheight = outWallGraphyInfo.upHeight
                outLevelWall.downheight = outWallGraphyInfo.downHeight
                outLevelWall.elem = m_doc.GetElement(New ElementId(outWallGraphyInfo.id))
                retCollect.Add(outLevelWall)
            Next
        End If

        ' An empty result here means no candidate passed its tests, which differs from the early
        ' exits only in that heights and elem's area were computed.
        Return retCollect
    End Function
End Class
