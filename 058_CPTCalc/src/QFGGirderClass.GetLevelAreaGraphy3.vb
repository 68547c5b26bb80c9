' Gathers, for one girder element, the plan-view footprints of the other elements that overlap it
' vertically and reach its top or bottom face, each packed as a LevelAreaGraphy with the element
' and its upper and lower heights in millimetres. The categories are handled in a fixed order:
' cross girders, the colCrossCT elements, boards, side girders, end girders, walls,
' doors/windows/openings, and finally the precomputed overlay areas. Each category follows the
' same path: read the element's heights, drop it if IsCross rejects the vertical overlap or the
' isBottom/isTop rule fails, build a footprint polygon, and usually require that polygon to
' overlap the girder's own footprint. CurGraphy, curEle and the width, height, upHeight and
' downHeight fields of the class are read but never written here.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB


Imports GraphicsMathLib
Imports CadLib
Imports Graphics2DLib
Imports ComponentLib
Imports ComponentProper
Imports CptLib
Imports CommonLib

Partial Public Class QFGGirderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Returns a Collection of LevelAreaGraphy built from the given neighbour collections. It is
    ''' empty when every input is empty or the girder footprint cannot be built. isBottom keeps only
    ''' elements reaching down to this girder's bottom, and isTop keeps only those reaching up to
    ''' its top. With both flags set, both must hold, and with neither set the height-face rule is
    ''' skipped.
    ''' </summary>
    Private Function GetLevelAreaGraphy3(elem As Element, isBottom As Boolean, isTop As Boolean, areaGraphy As GraphicsBlock, ByRef poleWallGirderAreaParam As Collection, colCrossGirder As Collection, colCrossCT As Collection, colCrossBoard As Collection, colCrossQWall As Collection, colEndGirder0 As Collection, colEndGirder1 As Collection, colSideGirder As Collection, colCrossMCD As Collection) As Collection
        Dim areaList As New Collection

        ' areaGraphy is not part of this test, so an empty result is returned even when only
        ' areaGraphy was supplied.
        If (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) _
            AndAlso (colEndGirder0 Is Nothing OrElse colEndGirder0.Count = 0) _
            AndAlso (colEndGirder1 Is Nothing OrElse colEndGirder1.Count = 0) _
            AndAlso (colSideGirder Is Nothing OrElse colSideGirder.Count = 0) _
            AndAlso (poleWallGirderAreaParam Is Nothing OrElse poleWallGirderAreaParam.Count = 0) _
            AndAlso (colCrossCT Is Nothing OrElse colCrossCT.Count = 0) _
            AndAlso (colCrossBoard Is Nothing OrElse colCrossBoard.Count = 0) _
            AndAlso (colCrossQWall Is Nothing OrElse colCrossQWall.Count = 0) _
            AndAlso (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0) Then
            Return areaList
        End If

        Dim upHeight As Double = 0
        Dim downHeight As Double = 0
        ' These locals shadow the class fields of the same name. From here on, unqualified
        ' upHeight/downHeight mean this element's absolute top and bottom.
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, downHeight, upHeight)

        Dim perHeight% = 0
        Dim perH% = 0
        ' perHeight is compared with the end girders' heights further down. perH is not read
        ' again.
        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, elem, perHeight, perH, m_app)

        ' Footprint of this girder, used as the overlap target for cross, colCrossCT, side and end
        ' girders. Without it the method returns an empty result.
        Dim girderObj As GraphicsBlock = ConstructGirderAreaObj(elem)
        If girderObj Is Nothing Then
            Return areaList
        End If
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each el As Autodesk.Revit.DB.Element In colCrossGirder
                Dim crossDownHeight As Integer = 0
                Dim crossUpHeight As Integer = 0

                Dim crossGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, el)
                If crossGraphy Is Nothing Then Continue For
                Dim xs As Double = GriderClass.GetGirderXS(crossGraphy, el)
                ' An xs within 0.0001 of 1 takes the absolute heights directly. Any other value
                ' rebuilds the range from the bounding box.
                If Math.Abs(xs - 1) < 0.0001 Then
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, el, crossDownHeight, crossUpHeight)
                Else
                    ' Bounding box in the element's owner view, with Revit feet converted to mm
                    ' (x304.8). For example, Z from 3 to 4 ft gives 914.4..1219.2, a middle of
                    ' 1066.8, and with elemh 600 a range of 766.8..1366.8, rounded on assignment
                    ' to the Integer variables as 767..1367.
                    Dim box As BoundingBoxXYZ = el.BoundingBox(m_doc.GetElement(el.OwnerViewId))
                    Dim boxUpHeight = box.Max.Z * 304.8
                    Dim boxDownHeight = box.Min.Z * 304.8
                    Dim perHei = (boxUpHeight + boxDownHeight) / 2
                    Dim elemh% = 0
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, el, elemh, 0, m_app)
                    crossUpHeight = perHei + elemh / 2
                    crossDownHeight = perHei - elemh / 2
                    ' Shifts the range so its top equals this girder's top. Continuing the example
                    ' with upHeight 3000: flag is 1633, giving a range of 2400..3000. In effect
                    ' the range becomes upHeight minus elemh up to upHeight, so the isTop test
                    ' below always passes for these elements.
                    Dim flag = upHeight - crossUpHeight
                    crossUpHeight = crossUpHeight + flag
                    crossDownHeight = crossDownHeight + flag
                End If

                ' Elements that IsCross does not accept against this girder's height band are
                ' skipped.
                If Not IsCross(upHeight, downHeight, crossUpHeight, crossDownHeight) Then Continue For
                ' The empty branches act as rejections. A bottom or top face counts as reached
                ' when it lies beyond this girder's face or within 1 mm of it.
                If isBottom AndAlso Not (crossDownHeight <= downHeight OrElse Math.Abs(crossDownHeight - downHeight) < 1) Then
                ElseIf isTop AndAlso Not (crossUpHeight >= upHeight OrElse Math.Abs(crossUpHeight - upHeight) < 1) Then
                Else
                    Dim ElemHeightx% = 0
                    ' The second out value of GetGriderHeight becomes the half-offset used to
                    ' widen the location line into an area.
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, el, 0, ElemHeightx, m_app)
                    Dim crossareaGraphy As GraphicsBlock = GetAreaObj(crossGraphy, ElemHeightx / 2)
                    If crossareaGraphy Is Nothing Then Continue For
                    ' Only footprints that overlap this girder's footprint are recorded.
                    If OverlayClass.IsOverGraphy(girderObj, crossareaGraphy) = False Then Continue For
                    Dim areaGraphy1 As New LevelAreaGraphy
                    areaGraphy1.areaGraphy = crossareaGraphy
                    areaGraphy1.upheight = crossUpHeight
                    areaGraphy1.downheight = crossDownHeight
                    areaGraphy1.elem = el
                    ' Added without a key, so the same element can appear more than once across
                    ' categories.
                    areaList.Add(areaGraphy1, , , )
                End If
            Next
        End If
        ''添加承台
        If colCrossCT IsNot Nothing AndAlso colCrossCT.Count > 0 Then
            For Each el As Autodesk.Revit.DB.Element In colCrossCT
                Dim crossDownHeight As Integer = 0
                Dim crossUpHeight As Integer = 0

                Dim crossGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, el)
                If crossGraphy Is Nothing Then Continue For
                Dim xs As Double = GriderClass.GetGirderXS(crossGraphy, el)

                ' For a parallel pair, an element with a lower Id than elem is skipped, so only
                ' the lower-Id member of the pair records the other.
                If LayerObjectClass.IsParallelObj(crossGraphy, CurGraphy) AndAlso el.Id.IntegerValue < elem.Id.IntegerValue Then
                    Continue For
                Else
                    If Math.Abs(xs - 1) < 0.0001 Then
                        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, el, crossDownHeight, crossUpHeight)
                    Else
                        Dim box As BoundingBoxXYZ = el.BoundingBox(m_doc.GetElement(el.OwnerViewId))
                        Dim boxUpHeight = box.Max.Z * 304.8
                        Dim boxDownHeight = box.Min.Z * 304.8
                        Dim perHei = (boxUpHeight + boxDownHeight) / 2
                        Dim elemh% = 0
                        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, el, elemh, 0, m_app)
                        crossUpHeight = perHei + elemh / 2
                        crossDownHeight = perHei - elemh / 2
                        Dim flag = upHeight - crossUpHeight
                        crossUpHeight = crossUpHeight + flag
                        crossDownHeight = crossDownHeight + flag
                    End If

                    If Not IsCross(upHeight, downHeight, crossUpHeight, crossDownHeight) Then Continue For
                    If isBottom AndAlso Not (crossDownHeight <= downHeight OrElse Math.Abs(crossDownHeight - downHeight) < 1) Then
                    ElseIf isTop AndAlso Not (crossUpHeight >= upHeight OrElse Math.Abs(crossUpHeight - upHeight) < 1) Then
                    Else
                        ' Here the footprint comes from ConstructGirderAreaObj rather than a line
                        ' offset.
                        Dim crossareaGraphy As GraphicsBlock = ConstructGirderAreaObj(el)
                        If crossareaGraphy Is Nothing Then Continue For
                        If OverlayClass.IsOverGraphy(girderObj, crossareaGraphy) = False Then Continue For
                        Dim areaGraphy1 As New LevelAreaGraphy
                        areaGraphy1.areaGraphy = crossareaGraphy
                        areaGraphy1.upheight = crossUpHeight
                        areaGraphy1.downheight = crossDownHeight
                        areaGraphy1.elem = el
                        areaList.Add(areaGraphy1, , , )
                    End If
                End If
            Next
        End If

        If colCrossBoard IsNot Nothing AndAlso colCrossBoard.Count > 0 Then
            For Each el As Autodesk.Revit.DB.Element In colCrossBoard


                ' Only elements that are not FamilyInstance pass through GetBoardXS, and its
                ' result is not kept here.
                If TypeOf el Is Autodesk.Revit.DB.FamilyInstance Then

                Else
                    BoardClass.GetBoardXS(el.Document, m_app, el)
                End If

                Dim crossDownHeight As Integer = 0
                Dim crossUpHeight As Integer = 0
                ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, el, crossDownHeight, crossUpHeight)

                ' The board's out values are used in the opposite slots from the girder loops. The
                ' one held in crossDownHeight is treated as the upper value: it is tested against
                ' upHeight, passed to IsCross as the top, and stored as upheight.
                If Not IsCross(upHeight, downHeight, crossDownHeight, crossUpHeight) Then Continue For
                If isBottom AndAlso Not (crossUpHeight <= downHeight OrElse Math.Abs(crossUpHeight - downHeight) < 1) Then
                ElseIf isTop AndAlso Not (crossDownHeight >= upHeight OrElse Math.Abs(crossDownHeight - upHeight) < 1) Then
                Else
                    Dim crossareaGraphy As GraphicsBlock = GetBoardBottomAreaObj(el)
                    If crossareaGraphy Is Nothing Then Continue For
                    ' Boards are checked against the areaGraphy argument with IsOverGraphy1, not
                    ' against girderObj.
                    If OverlayClass.IsOverGraphy1(areaGraphy, crossareaGraphy) = False Then Continue For
                    Dim areaGraphy1 As New LevelAreaGraphy
                    areaGraphy1.areaGraphy = crossareaGraphy
                    areaGraphy1.upheight = crossDownHeight
                    areaGraphy1.downheight = crossUpHeight
                    areaGraphy1.elem = el
                    areaList.Add(areaGraphy1, , , )
                End If
            Next
        End If

        If colSideGirder IsNot Nothing AndAlso colSideGirder.Count > 0 Then
            For Each el As Autodesk.Revit.DB.Element In colSideGirder
                Dim crossDownHeight As Integer = 0
                Dim crossUpHeight As Integer = 0
                ' Both elements are re-fetched by Id and classified through the same mapping
                ' table, so they can be compared.
                Dim ss As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(el.Id.IntegerValue)), m_doc, ComponentProper.Objects.Member.mkssGymgirderXsMapingTab)
                Dim ss1 As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(elem.Id.IntegerValue)), m_doc, ComponentProper.Objects.Member.mkssGymgirderXsMapingTab)
                ' Within one class, the girder itself and side girders with a lower Id are
                ' skipped, so a pair of same-class side girders is recorded only once.
                If ss1 = ss AndAlso (el.Id = elem.Id OrElse el.Id.IntegerValue < elem.Id.IntegerValue) Then Continue For

                Dim crossGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, el)

                Dim coll As New Collection
                ' The neighbour list holds every other side girder plus curEle.
                ' ConstructQFGGirderLocationGraphy rebuilds el's location line from these.
                For Each eleme As Autodesk.Revit.DB.Element In colSideGirder
                    If eleme.Id.IntegerValue = el.Id.IntegerValue Then Continue For
                    coll.Add(eleme, , , )
                Next
                coll.Add(Me.curEle, , , )
                crossGraphy = GirderBase.ConstructQFGGirderLocationGraphy(el, crossGraphy, coll, Nothing)

                If crossGraphy Is Nothing Then Continue For
                Dim xs As Double = GriderClass.GetGirderXS(crossGraphy, el)
                If Math.Abs(xs - 1) < 0.0001 Then
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, el, crossDownHeight, crossUpHeight)
                Else
                    Dim box As BoundingBoxXYZ = el.BoundingBox(m_doc.GetElement(el.OwnerViewId))
                    Dim boxUpHeight = box.Max.Z * 304.8
                    Dim boxDownHeight = box.Min.Z * 304.8
                    Dim perHei = (boxUpHeight + boxDownHeight) / 2
                    Dim elemh% = 0
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, el, elemh, 0, m_app)
                    crossUpHeight = perHei + elemh / 2
                    crossDownHeight = perHei - elemh / 2
                    Dim flag = upHeight - crossUpHeight
                    crossUpHeight = crossUpHeight + flag
                    crossDownHeight = crossDownHeight + flag
                End If

                If Not IsCross(upHeight, downHeight, crossUpHeight, crossDownHeight) Then Continue For
                If isBottom AndAlso Not (crossDownHeight <= downHeight OrElse Math.Abs(crossDownHeight - downHeight) < 1) Then
                ElseIf isTop AndAlso Not (crossUpHeight >= upHeight OrElse Math.Abs(crossUpHeight - upHeight) < 1) Then
                Else
                    Dim ElemWidth, ElemHeight As Double
                    ElemWidth = 0
                    ElemHeight = 0
                    ' Called with Nothing for the application. The second out value (ElemWidth) is
                    ' halved to give the offset on each side of the line.
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, el, ElemHeight, ElemWidth, Nothing)
                    Dim crossareaGraphy As GraphicsBlock = GetAreaObj(crossGraphy, ElemWidth / 2)
                    If crossareaGraphy Is Nothing Then Continue For
                    If OverlayClass.IsOverGraphy(girderObj, crossareaGraphy) = False Then Continue For
                    Dim areaGraphy1 As New LevelAreaGraphy
                    areaGraphy1.areaGraphy = crossareaGraphy
                    areaGraphy1.upheight = crossUpHeight
                    areaGraphy1.downheight = crossDownHeight
                    areaGraphy1.elem = el
                    areaList.Add(areaGraphy1, , , )
                End If
            Next
        End If

        Dim EndGirderColl As New Collection
        ' Each end collection is used only when it holds exactly one element. Collection indices
        ' start at 1, so Item(1) is that element.
        If colEndGirder0 IsNot Nothing AndAlso colEndGirder0.Count > 0 AndAlso colEndGirder0.Count = 1 Then
            Dim el As Autodesk.Revit.DB.Element = colEndGirder0.Item(1)
            Dim g As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, el)
            ' Only end girders that are not parallel to this girder are considered.
            If Not LayerObjectClass.IsParallelObj(g, CurGraphy) Then
                Dim perHeight1% = 0
                Dim perH1% = 0
                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, el, perHeight1, perH1, m_app)
                ' An end girder is kept only when its first GetGriderHeight value is strictly
                ' greater than this girder's. For example, 800 against 600 is kept, while an equal
                ' 600 is not.
                If perHeight1 > perHeight Then
                    EndGirderColl.Add(el, , , )
                End If
            End If
        End If
        If colEndGirder1 IsNot Nothing AndAlso colEndGirder1.Count > 0 AndAlso colEndGirder1.Count = 1 Then
            Dim el As Autodesk.Revit.DB.Element = colEndGirder1.Item(1)
            Dim g As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, el)
            If Not LayerObjectClass.IsParallelObj(g, CurGraphy) Then
                Dim perHeight1% = 0
                Dim perH1% = 0
                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, el, perHeight1, perH1, m_app)
                If perHeight1 > perHeight Then
                    EndGirderColl.Add(el, , , )
                End If
            End If
        End If
        If EndGirderColl.Count > 0 Then

            For Each tempEl As Autodesk.Revit.DB.Element In EndGirderColl
                ' Guards against the girder appearing as its own end girder.
                If tempEl.Id = elem.Id Then Continue For
                Dim crossDownHeight As Integer = 0
                Dim crossUpHeight As Integer = 0

                Dim crossGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tempEl)
                If crossGraphy Is Nothing Then Continue For
                Dim xs As Double = GriderClass.GetGirderXS(crossGraphy, tempEl)
                If Math.Abs(xs - 1) < 0.0001 Then
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, tempEl, crossDownHeight, crossUpHeight)
                Else
                    Dim box As BoundingBoxXYZ = tempEl.BoundingBox(m_doc.GetElement(tempEl.OwnerViewId))
                    Dim boxUpHeight = box.Max.Z * 304.8
                    Dim boxDownHeight = box.Min.Z * 304.8
                    Dim perHei = (boxUpHeight + boxDownHeight) / 2
                    Dim elemh% = 0
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, tempEl, elemh, 0, m_app)
                    crossUpHeight = perHei + elemh / 2
                    crossDownHeight = perHei - elemh / 2
                    Dim flag = upHeight - crossUpHeight
                    crossUpHeight = crossUpHeight + flag
                    crossDownHeight = crossDownHeight + flag
                End If

                If Not IsCross(upHeight, downHeight, crossUpHeight, crossDownHeight) Then Continue For
                If isBottom AndAlso Not (crossDownHeight <= downHeight OrElse Math.Abs(crossDownHeight - downHeight) < 1) Then
                ElseIf isTop AndAlso Not (crossUpHeight >= upHeight OrElse Math.Abs(crossUpHeight - upHeight) < 1) Then
                Else
                    Dim crossareaGraphy As GraphicsBlock = ConstructGirderAreaObj(tempEl)
                    If crossareaGraphy Is Nothing Then Continue For
                    ' End girders use IsOverGraphy1 against girderObj, unlike the IsOverGraphy
                    ' used for cross and side girders.
                    If OverlayClass.IsOverGraphy1(girderObj, crossareaGraphy) = False Then Continue For
                    Dim areaGraphy1 As New LevelAreaGraphy
                    areaGraphy1.areaGraphy = crossareaGraphy
                    areaGraphy1.upheight = crossUpHeight
                    areaGraphy1.downheight = crossDownHeight
                    areaGraphy1.elem = tempEl
                    areaList.Add(areaGraphy1, , , )
                End If
            Next
        End If

        ' GoTo jumps past the wall loop when there are no walls. The later sections use the same
        ' pattern.
        If colCrossQWall Is Nothing OrElse colCrossQWall.Count = 0 Then GoTo SkipQCQWall
        For Each pole As Autodesk.Revit.DB.Element In colCrossQWall
            Dim polehight As Double = 0
            Dim polelow As Double = 0
            ' Wall heights come back with the top first (polehight) and the bottom second
            ' (polelow).
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, pole, polehight, polelow)
            If isBottom AndAlso Not (polelow <= downHeight OrElse Math.Abs(polelow - downHeight) < 1) Then
            ElseIf isTop AndAlso Not (polehight >= upHeight OrElse Math.Abs(polehight - upHeight) < 1) Then
            Else
                ' Unlike the other loops, the height-face filter runs before IsCross. IsCross is
                ' given the class fields Me.upHeight and Me.downHeight, not the locals read at the
                ' start.
                If Not IsCross(Me.upHeight, Me.downHeight, polehight, polelow) Then Continue For
                Dim ObjX As GraphicsBlock = BaseGraphy.GetWallMidlineObj(pole)
                Dim WallPly As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, pole)

                ' The wall footprint is its midline widened by half the thickness from
                ' GetWallPlyByType. No overlap test against the girder is made before recording
                ' it.
                Dim areaObj As GraphicsBlock = BaseGraphy.GetAreaObj(ObjX, WallPly / 2)
                If areaObj Is Nothing Then Continue For
                Dim lgLevelAreaGraphy As New LevelAreaGraphy
                lgLevelAreaGraphy.areaGraphy = areaObj
                lgLevelAreaGraphy.upheight = polehight
                lgLevelAreaGraphy.downheight = polelow
                lgLevelAreaGraphy.elem = pole
                areaList.Add(lgLevelAreaGraphy, , , )
            End If
        Next
SkipQCQWall:
        ''添加与梁相交的门窗处理
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then GoTo SkipQCMCD
        ' Doors, windows and openings are measured through the wall that hosts them. Elements with
        ' no host (or of another type) are skipped.
        For Each mcdEle As Autodesk.Revit.DB.Element In colCrossMCD
            Dim WallPly As Integer = 0
            Dim hostWall As Autodesk.Revit.DB.Element = Nothing

            If TypeOf mcdEle Is Autodesk.Revit.DB.FamilyInstance Then
                hostWall = DirectCast(mcdEle, Autodesk.Revit.DB.FamilyInstance).Host
            ElseIf TypeOf mcdEle Is Autodesk.Revit.DB.Opening Then
                hostWall = DirectCast(mcdEle, Autodesk.Revit.DB.Opening).Host
            End If

            If hostWall IsNot Nothing Then
                WallPly = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, hostWall)
            Else
                Continue For
            End If
            Dim uplevel As Double = 0
            Dim downlevel As Double = 0
            ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(m_doc, mcdEle, uplevel, downlevel)
            ' Keeps only elements whose bottom is at or below the girder bottom, within 1 mm.
            If downlevel > downHeight AndAlso Math.Abs(downlevel - downHeight) >= 1 Then Continue For
            ' This test and the one two lines below both reject elements whose top is Me.height or
            ' more away from the girder bottom. For example, with downHeight 3000 and height 600,
            ' a top at 2100 (gap 900) is dropped, while a top at 2700 (gap 300) is kept.
            If WallPly >= Me.width AndAlso Math.Abs(downHeight - uplevel) >= Me.height Then Continue For

            ' An element whose range covers the girder's whole band, from downHeight up to
            ' upHeight, is skipped.
            If uplevel >= upHeight AndAlso downHeight >= downlevel Then Continue For
            If Math.Abs(downHeight - uplevel) >= Me.height Then Continue For

            ' Elements classed as HlcBand are handled through their level lines rather than a
            ' single location.
            If ElevationLib.MemoryProperDataClass.GetComponentClassName(mcdEle, mcdEle.Document, ComponentProper.Objects.Member.mkssGymgirderXsMapingTab) = ComponentProper.Objects.Other.HlcBand Then
                Dim otherLineColl2 As Collection = BaseGraphy.ConstructMLCLocation(m_doc, mcdEle)

                ' Each line is widened by half the host wall's thickness and kept if it overlaps
                ' areaGraphy. It carries its own heights, not uplevel/downlevel.
                For Each ll As LevelLineGraphy In otherLineColl2
                    Dim areaGraphy1 As GraphicsBlock = BaseGraphy.GetAreaObj(ll.lineGraphy, WallPly / 2)
                    If areaGraphy1 Is Nothing Then Continue For
                    If OverlayClass.IsOverGraphy1(areaGraphy, areaGraphy1) = False Then Continue For
                    Dim areaGraphy2 As New LevelAreaGraphy
                    areaGraphy2.areaGraphy = areaGraphy1
                    areaGraphy2.upheight = ll.upheight
                    areaGraphy2.downheight = ll.downheight
                    areaGraphy2.elem = mcdEle
                    areaList.Add(areaGraphy2, , , )
                Next
                Continue For
            Else
                Dim ObjX As GraphicsBlock = Nothing
                ' Openings and door/window instances build their location differently. Either way,
                ' only locations parallel to this girder go on.
                If TypeOf mcdEle Is Autodesk.Revit.DB.Opening Then
                    ObjX = BaseGraphy.ConstructHoleLocation(m_doc, mcdEle)
                Else
                    ObjX = BaseGraphy.ConstructDoorWindowLocation(m_doc, mcdEle)
                End If

                If ObjX Is Nothing Then Continue For
                If LayerObjectClass.IsParallelObj(CurGraphy, ObjX) = False Then
                    Continue For
                End If

                Dim areaObj As GraphicsBlock = BaseGraphy.GetAreaObj(ObjX, WallPly / 2)
                If areaObj Is Nothing Then Continue For

                If OverlayClass.IsOverGraphy1(areaGraphy, areaObj) = False Then Continue For

                Dim lgLevelAreaGraphy As New LevelAreaGraphy
                lgLevelAreaGraphy.areaGraphy = areaObj
                ' The record takes the heights from GetMCDRealUDHeight.
                lgLevelAreaGraphy.upheight = uplevel
                lgLevelAreaGraphy.downheight = downlevel
                lgLevelAreaGraphy.elem = mcdEle
                areaList.Add(lgLevelAreaGraphy, , , )

            End If

        Next
SkipQCMCD:

        '与控制线重合的设备干涉区域
        If poleWallGirderAreaParam Is Nothing OrElse poleWallGirderAreaParam.Count = 0 Then GoTo SkipQCLocation
        ' Precomputed overlay areas pass only the top/bottom-face rule. There is no IsCross or
        ' footprint-overlap test, and each area's polygon is used as given.
        For Each ody As CptLib.OverObjClass In poleWallGirderAreaParam
            If isBottom AndAlso Not (ody.downHeight <= downHeight OrElse Math.Abs(ody.downHeight - downHeight) < 1) Then
            ElseIf isTop AndAlso Not (ody.upHeight >= upHeight OrElse Math.Abs(ody.upHeight - upHeight) < 1) Then
            Else
                Dim lgLevelAreaGraphy As New LevelAreaGraphy
                lgLevelAreaGraphy.areaGraphy = ody.obj
                lgLevelAreaGraphy.upheight = ody.upHeight
                lgLevelAreaGraphy.downheight = ody.downHeight
                ' The element is looked up again from the stored integer id.
                lgLevelAreaGraphy.elem = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(ody.id))
                areaList.Add(lgLevelAreaGraphy, , , )
            End If
        Next
SkipQCLocation:
        ' Records come back grouped in processing order: cross girders, colCrossCT, boards, side
        ' girders, end girders, walls, doors/windows/openings, then overlays.
        Return areaList

    End Function

End Class
