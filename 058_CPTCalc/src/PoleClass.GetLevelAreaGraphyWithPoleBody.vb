' Collects the plan areas of elements that cross a pole host's height range and overlap a given
' section area, and tags each area with its up and down heights, element id and a source priority.
' Floors, girders, prepared girder infos, hosted devices and openings, ring beams, prepared pole
' areas and wall-girder areas each have their own block, and every block appends to one result
' list. Most blocks filter first with a height test (IsCross) and then with a plan-overlap test
' against areaGraphy through OverlayClass.IsOverGraphy1. Floor hole areas go to a separate ByRef
' list instead of the result. Heights are in millimetres, converted from Revit's internal feet.
Imports CadLib
Imports CadLib.CadCore
Imports cptlib
Imports ComponentProperLib
Imports ElevationLib
Imports Func
Imports GraphicsMathLib
Imports Graphics2DLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 获取标高范围内截面Graphy(包括标高横穿的所有元素)
    ''' </summary>
    Private Function GetLevelAreaGraphy _
       (host As Autodesk.Revit.DB.Element,
        xs As Double,
        poleBodyGraphy As CadLib.GraphicsBlock,
        isDedAll As Boolean,
        areaGraphy As CadLib.GraphicsBlock,
        hostUpheight As Double,
        hostDownheight As Double,
        poleWallGirderAreaParam As List(Of OverObjClass),
        colPoleParam As List(Of OverObjClass),
        colCrossFloor As Collection,
        colCrossGirder As Collection,
        colCrossRFQGirder As List(Of GirderInfo),
        colCrossMCD As Collection,
        colCrossQl As Collection,
        ByRef colFloorHoleLevelGraphy As List(Of OverObjClass)
        ) As List(Of OverObjClass)
        ' Result entries get priority 1 to 7 by source block: 1 wall-girder areas, 2 girders, 3
        ' prepared girder infos, 4 floors, 5 hosted devices and openings, 6 ring beams, 7 pole
        ' areas.
        Dim resultList As New List(Of OverObjClass)

        ' An empty list is returned when all six crossing collections are Nothing or empty.
        ' poleWallGirderAreaParam is not part of this test, so its entries are not returned in
        ' that case, and the ByRef hole list keeps whatever the caller passed in.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso
           (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso
           (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0) AndAlso
           (colPoleParam Is Nothing OrElse colPoleParam.Count = 0) AndAlso
           (colCrossQl Is Nothing OrElse colCrossQl.Count = 0) AndAlso
           (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) Then
            Return resultList
        End If

        ' The list is reset only after the early return. From here on the caller gets a fresh
        ' list, and only the floor block fills it.
        colFloorHoleLevelGraphy = New List(Of OverObjClass)
        ' One GriderClass instance serves the hole lookup for floors and the centerline extension
        ' for girders and ring beams.
        Dim c1 As New GriderClass
        Dim holeRevitClassName As String = MemoryProperDataClass.GetComponentClassName(host, m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))

        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            ' 截取与标高相交的柱顶板
            For Each tmpFloor As Autodesk.Revit.DB.Element In colCrossFloor
                ' Family-instance floors keep factor 1. Other floors take theirs from
                ' BoardClass.GetBoardXS.
                Dim floorThick As Double = 1
                If TypeOf tmpFloor Is Autodesk.Revit.DB.FamilyInstance Then
                Else
                    floorThick = BoardClass.GetBoardXS(tmpFloor.Document, m_app, tmpFloor)
                End If
                ' When xs differs from 1 (tolerance 0.0001), elements whose own factor is 1 are
                ' skipped. When xs is 1, nothing is skipped here. The same test recurs in every
                ' element block.
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(floorThick - 1) < 0.0001 Then
                    Continue For
                End If

                ' The heights are Integers, so the Double expressions assigned below are rounded
                ' on assignment.
                Dim tmpuheight As Integer = 0
                Dim tmpDheight As Integer = 0
                ' With factor 1 the library's absolute top and bottom heights are used. Otherwise
                ' the band is rebuilt from the bounding box.
                If Math.Abs(floorThick - 1) < 0.0001 Then
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, tmpFloor, tmpuheight, tmpDheight)
                Else
                    Dim floorhosthickness As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, tmpFloor)

                    Dim board_tmpbox As Autodesk.Revit.DB.BoundingBoxXYZ = tmpFloor.BoundingBox(m_doc.GetElement(tmpFloor.OwnerViewId))
                    ' 304.8 converts Revit's internal feet to millimetres.
                    Dim tmpTopHeight As Double = board_tmpbox.Max.Z * 304.8
                    Dim tmpDownHeight As Double = board_tmpbox.Min.Z * 304.8

                    ' With a nonzero thickness, the band is that thickness centred on the box's
                    ' mid-height. For example, a box of 914.4 to 1066.8 with thickness 120 gives
                    ' (1981.2+120)/2 = 1050.6, rounded to 1051 up, and (1981.2-120)/2 = 930.6,
                    ' rounded to 931 down. With zero thickness the raw box is kept.
                    If floorhosthickness = 0 Then
                        tmpuheight = tmpTopHeight
                        tmpDheight = tmpDownHeight
                    Else
                        tmpuheight = (tmpTopHeight + tmpDownHeight + floorhosthickness) / 2
                        tmpDheight = (tmpTopHeight + tmpDownHeight - floorhosthickness) / 2
                    End If
                End If

                ' Only floors whose band crosses the host's range are considered further.
                If IsCross(hostUpheight, hostDownheight, tmpuheight, tmpDheight) Then   ' 相交
                    ' A floor is skipped if it has no bottom area or if its bottom area does not
                    ' overlap areaGraphy.
                    Dim floorBottomArea As CadLib.GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(tmpFloor)
                    If floorBottomArea Is Nothing Then Continue For
                    Dim isOver As Boolean = OverlayClass.IsOverGraphy1(areaGraphy, floorBottomArea)
                    If isOver Then
                        Dim tmpData As New OverObjClass
                        tmpData.obj = floorBottomArea
                        tmpData.upHeight = tmpuheight
                        tmpData.downHeight = tmpDheight
                        tmpData.id = tmpFloor.Id.IntegerValue
                        tmpData.priority = 4
                        resultList.Add(tmpData)

                        ' Holes are looked up only for floors already accepted. Each hole that
                        ' overlaps areaGraphy goes to the ByRef hole list, not to resultList, with
                        ' the floor's heights, id and priority.
                        Dim holeObj = c1.GetHoleObj(m_doc, m_app, tmpFloor)
                        If Not holeObj Is Nothing AndAlso holeObj.Count > 0 Then
                            For Each tmpArea As CadLib.GraphicsBlock In holeObj
                                isOver = OverlayClass.IsOverGraphy1(areaGraphy, tmpArea)
                                If isOver Then
                                    Dim tmpFloorHole As New OverObjClass
                                    tmpFloorHole.obj = tmpArea
                                    tmpFloorHole.upHeight = tmpuheight
                                    tmpFloorHole.downHeight = tmpDheight
                                    tmpFloorHole.priority = 4
                                    tmpFloorHole.id = tmpFloor.Id.IntegerValue
                                    colFloorHoleLevelGraphy.Add(tmpFloorHole)
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If

        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each tmpgirder As Autodesk.Revit.DB.Element In colCrossGirder
                Dim g_xs As Double = 1
                Dim myCurveGra As CadLib.GraphicsBlock = Nothing
                ' Girders without a location curve keep factor 1 and get no location graphy.
                If TypeOf tmpgirder.Location Is Autodesk.Revit.DB.LocationCurve Then
                    myCurveGra = Graphics2D.GetLocationGraphy(m_doc, m_app, tmpgirder)
                    g_xs = GriderClass.GetGirderXS(myCurveGra, tmpgirder)
                End If
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(g_xs - 1) < 0.0001 Then
                    Continue For
                End If
                Dim tmpuheight As Integer = 0
                Dim tmpDheight As Integer = 0

                If Math.Abs(g_xs - 1) < 0.0001 Then
                    ' GetQFAbsoluteUDHeight receives the down-height variable before the up-height
                    ' variable.
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, tmpgirder, tmpDheight, tmpuheight)
                Else
                    Dim tmpGroupHosthickness As Double = 0

                    ' The value from GetGriderHeight drives the same centred-band rule as for
                    ' floors.
                    MemoryProperDataClass.GetGriderHeight(m_doc, tmpgirder, tmpGroupHosthickness)

                    Dim tmpGirderBoundingBox As Autodesk.Revit.DB.BoundingBoxXYZ = tmpgirder.BoundingBox(m_doc.GetElement(tmpgirder.OwnerViewId))
                    Dim tmpTopHeight As Double = tmpGirderBoundingBox.Max.Z * 304.8
                    Dim tmpDownHeight As Double = tmpGirderBoundingBox.Min.Z * 304.8

                    If tmpgroupHosthickness = 0 Then
                        tmpuheight = tmpTopHeight
                        tmpDheight = tmpDownHeight
                    Else
                        tmpuheight = (tmpTopHeight + tmpDownHeight + tmpgroupHosthickness) / 2
                        tmpDheight = (tmpTopHeight + tmpDownHeight - tmpgroupHosthickness) / 2
                    End If
                End If

                If IsCross(tmpUHeight, tmpDHeight, hostUpheight, hostDownheight) Then
                    ' The centerline is extended through GetExtendGirderLocation against the whole
                    ' crossing-girder collection. A Nothing result skips the girder.
                    Dim compCurves As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpgirder)
                    compCurves = c1.GetExtendGirderLocation(compCurves, tmpgirder, colCrossGirder)
                    If compCurves Is Nothing Then Continue For
                    Dim girderHeight As Integer = 0

                    ' The girderHeight value, halved, is the offset passed to GetAreaObj; for
                    ' example, 300 gives 150. A Nothing area skips the girder.
                    MemoryProperDataClass.GetGriderHeight(m_doc, tmpgirder, 0, girderHeight, m_app)
                    Dim rowLineArea As CadLib.GraphicsBlock = GetAreaObj(compCurves, girderHeight / 2)
                    If rowLineArea Is Nothing Then Continue For

                    Dim isOver As Boolean = OverlayClass.IsOverGraphy1(areaGraphy, rowLineArea)
                    If isOver Then
                        Dim newOver As New OverObjClass

                        newOver.obj = rowLineArea
                        newOver.upHeight = tmpuheight
                        newOver.downHeight = tmpDheight
                        newOver.priority = 2
                        newOver.id = tmpgirder.Id.IntegerValue
                        resultList.Add(newOver)
                    End If

                End If

            Next
        End If

        ' These entries are prepared GirderInfo objects, so their heights, line and area come
        ' straight from the object with no Revit lookups.
        If Not colCrossRFQGirder Is Nothing AndAlso colCrossRFQGirder.Count > 0 Then
            For Each tmpGirder In colCrossRFQGirder
                ' g_xs is fixed at 1 here, so whenever xs differs from 1 the filter skips every
                ' entry of this list.
                Dim g_xs As Double = 1

                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(g_xs - 1) < 0.0001 Then
                    Continue For
                End If
                ' The stored heights are assigned to Integers and rounded if fractional.
                Dim tmpuheight As Integer = tmpGirder.upheight
                Dim tmpDheight As Integer = tmpGirder.downheight

                If IsCross(tmpUHeight, tmpDHeight, hostUpheight, hostDownheight) Then
                    Dim compCurves As CadLib.GraphicsBlock = tmpGirder.lineObj
                    ' An entry needs a line object even though only its area is used. Entries
                    ' without an area add nothing.
                    If compCurves Is Nothing Then Continue For

                    Dim rowLineArea As CadLib.GraphicsBlock = tmpGirder.areaObj
                    If Not rowLineArea Is Nothing Then
                        Dim isOver As Boolean = OverlayClass.IsOverGraphy1(areaGraphy, rowLineArea)
                        If isOver Then
                            Dim newOver As New OverObjClass

                            newOver.obj = rowLineArea
                            newOver.upHeight = tmpuheight
                            newOver.downHeight = tmpDheight
                            newOver.priority = 3
                            newOver.id = tmpgirder.ID
                            resultList.Add(newOver)
                        End If
                    End If

                End If

            Next
        End If

        If Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count <> 0 Then
            For Each tmpDevice As Autodesk.Revit.DB.Element In colCrossMCD
                ' A host is read only for family instances and openings. Any other element, or one
                ' without a host, is skipped.
                Dim tmpHostHosthickness As Integer = 0
                Dim tmpHost As Autodesk.Revit.DB.Element = Nothing
                If TypeOf tmpDevice Is Autodesk.Revit.DB.FamilyInstance Then
                    tmpHost = CType(tmpDevice, Autodesk.Revit.DB.FamilyInstance).Host
                ElseIf TypeOf tmpDevice Is Autodesk.Revit.DB.Opening Then
                    tmpHost = CType(tmpDevice, Autodesk.Revit.DB.Opening).Host
                End If
                If tmpHost Is Nothing Then Continue For
                ' The host's thickness, halved, becomes the offset for the device's plan area.
                tmpHostHosthickness = MemoryProperDataClass.GetWallPlyByType(m_doc, tmpHost)
                Dim tmpuheight As Double = 0
                Dim tmpDheight As Double = 0

                ' Device heights stay Doubles here, unlike in the other blocks.
                MemoryProperDataClass.GetMCDRealUDHeight(m_doc, tmpDevice, tmpuheight, tmpDheight)
                If IsCross(hostUpheight, hostDownheight, tmpuheight, tmpDheight) Then
                    ' Some devices are split by ConstructMLCLocation into several line pieces,
                    ' each with its own up and down height: those whose class name equals a fixed
                    ' name from the same lookup used for the host. All other devices get a single
                    ' line.
                    If MemoryProperDataClass.GetComponentClassName(tmpDevice, tmpDevice.Document, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326)) = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6840) Then
                        Dim tmpResultList As Collection = ConstructMLCLocation(m_doc, tmpDevice)
                        For Each tmpResult As LevelLineGraphy In tmpResultList
                            Dim rowLineArea As CadLib.GraphicsBlock = GetAreaObj(tmpResult.lineGraphy, tmpHostHosthickness / 2)
                            If rowLineArea Is Nothing Then Continue For
                            Dim isOver As Boolean = OverlayClass.IsOverGraphy1(areaGraphy, rowLineArea)
                            If isOver Then
                                Dim newOver As New OverObjClass
                                newOver.obj = rowLineArea
                                ' Each piece keeps its own heights rather than the device's band.
                                newOver.upHeight = tmpResult.upheight
                                newOver.downHeight = tmpResult.downheight
                                newOver.priority = 5
                                newOver.id = tmpDevice.Id.IntegerValue
                                resultList.Add(newOver)
                            End If

                        Next
                    Else
                        Dim tmpLine As CadLib.GraphicsBlock = Nothing
                        ' Openings use ConstructHoleLocation and other family instances use
                        ' ConstructDoorWindowLocation. A Nothing line or area adds nothing.
                        If TypeOf tmpDevice Is Autodesk.Revit.DB.Opening Then
                            tmpLine = ConstructHoleLocation(m_doc, tmpDevice)
                        Else
                            tmpLine = ConstructDoorWindowLocation(m_doc, tmpDevice)
                        End If

                        If Not tmpLine Is Nothing Then
                            Dim rowLineArea As CadLib.GraphicsBlock = GetAreaObj(tmpLine, tmpHostHosthickness / 2)
                            If Not rowLineArea Is Nothing Then
                                Dim isOver As Boolean = OverlayClass.IsOverGraphy1(areaGraphy, rowLineArea)
                                If isOver Then
                                    Dim newOver As New OverObjClass
                                    newOver.obj = rowLineArea
                                    newOver.upHeight = tmpuheight
                                    newOver.downHeight = tmpDheight
                                    newOver.priority = 5
                                    newOver.id = tmpDevice.Id.IntegerValue
                                    resultList.Add(newOver)
                                End If
                            End If
                        End If
                    End If
                End If ' 相交
            Next
        End If

        ' Ring beams follow the girder path for factor, heights and area, then differ in how they
        ' treat the pole body.
        If Not colCrossQl Is Nothing AndAlso colCrossQl.Count <> 0 Then
            For Each tmpgirder As Autodesk.Revit.DB.Element In colCrossQl
                Dim g_xs As Double = 1
                If TypeOf tmpgirder.Location Is Autodesk.Revit.DB.LocationCurve Then
                    g_xs = GriderClass.GetGirderXS(Graphics2D.GetLocationGraphy(m_doc, m_app, tmpgirder), tmpgirder)
                End If
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(g_xs - 1) < 0.0001 Then
                    Continue For
                End If
                Dim tmpuheight As Integer = 0
                Dim tmpDheight As Integer = 0
                If Math.Abs(g_xs - 1) < 0.0001 Then
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, tmpgirder, tmpDheight, tmpuheight)
                Else
                    Dim tmpGroupHosthickness As Double = 0

                    MemoryProperDataClass.GetGriderHeight(m_doc, tmpgirder, tmpGroupHosthickness)
                    Dim tmpGirderBoundingBox As Autodesk.Revit.DB.BoundingBoxXYZ = tmpgirder.BoundingBox(m_doc.GetElement(tmpgirder.OwnerViewId))
                    Dim tmpTopHeight As Double = tmpGirderBoundingBox.Max.Z * 304.8
                    Dim tmpDownHeight As Double = tmpGirderBoundingBox.Min.Z * 304.8
                    If tmpgroupHosthickness = 0 Then
                        tmpuheight = tmpTopHeight
                        tmpDheight = tmpDownHeight
                    Else
                        tmpuheight = (tmpTopHeight + tmpDownHeight + tmpgroupHosthickness) / 2
                        tmpDheight = (tmpTopHeight + tmpDownHeight - tmpgroupHosthickness) / 2
                    End If
                End If

                If IsCross(tmpUHeight, tmpDHeight, hostUpheight, hostDownheight) Then
                    ' 获取圈梁中心线
                    Dim compCurves As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpgirder)
                    ' The extension here is checked against colCrossGirder, the girder collection,
                    ' not against colCrossQl.
                    compCurves = c1.GetExtendGirderLocation(compCurves, tmpgirder, colCrossGirder)
                    If compCurves Is Nothing Then
                        Continue For
                    End If
                    Dim girderHeight As Integer = 0

                    MemoryProperDataClass.GetGriderHeight(m_doc, tmpgirder, 0, girderHeight, m_app)
                    Dim rowLineArea As CadLib.GraphicsBlock = GetAreaObj(compCurves, girderHeight / 2)
                    If rowLineArea Is Nothing Then
                        Continue For
                    End If
                    Dim isOver As Boolean = OverlayClass.IsOverGraphy1(areaGraphy, rowLineArea)
                    If isOver Then
                        ' With isDedAll set, the whole overlapping area is kept. Otherwise an area
                        ' that overlaps the pole body is replaced by the pieces GetNotOverGraphy1
                        ' returns outside poleBodyGraphy. An area clear of the pole body is kept
                        ' whole.
                        If isDedAll Then
                            Dim newOver As New OverObjClass
                            newOver.obj = rowLineArea
                            newOver.upHeight = tmpuheight
                            newOver.downHeight = tmpDheight
                            newOver.id = tmpgirder.Id.IntegerValue
                            newOver.priority = 6
                            resultList.Add(newOver)
                        ElseIf OverlayClass.IsOverGraphy1(poleBodyGraphy, rowLineArea) Then
                            Dim tmpLbr() As CadLib.GraphicsBlock = Nothing
                            OverlayClass.GetNotOverGraphy1(GraphicsMathLib.PubModule.CadObj, rowLineArea, poleBodyGraphy, tmpLbr)
                            ' When no pieces are returned, the ring beam adds nothing.
                            If Not tmpLbr Is Nothing Then
                                For Each tmplb In tmpLbr
                                    Dim newOver As New OverObjClass
                                    newOver.obj = tmplb
                                    newOver.upHeight = tmpuheight
                                    newOver.downHeight = tmpDheight
                                    newOver.id = tmpgirder.Id.IntegerValue
                                    newOver.priority = 6
                                    resultList.Add(newOver)
                                Next
                            End If
                        Else
                            Dim newOver As New OverObjClass
                            newOver.obj = rowLineArea
                            newOver.upHeight = tmpuheight
                            newOver.downHeight = tmpDheight
                            newOver.id = tmpgirder.Id.IntegerValue
                            newOver.priority = 6
                            resultList.Add(newOver)
                        End If
                        ' 将轮廓添加到结果集
                    End If
                End If
            Next
        End If

        ' Prepared pole areas go through the same height-crossing and overlap tests, using their
        ' stored heights.
        If Not colPoleParam Is Nothing AndAlso colPoleParam.Count > 0 Then
            For Each tmpDevice As OverObjClass In colPoleParam
                If IsCross(hostUpheight, hostDownheight, tmpDevice.upHeight, tmpDevice.downHeight) Then
                    Dim rowLineArea As CadLib.GraphicsBlock = tmpDevice.obj
                    Dim isOver As Boolean = OverlayClass.IsOverGraphy1(areaGraphy, rowLineArea)
                    If isOver Then
                        ' The caller's own object is given priority 7 and added, so the change
                        ' also shows in colPoleParam.
                        tmpDevice.priority = 7
                        resultList.Add(tmpDevice)
                    End If
                End If
            Next
        End If

        ' Wall-girder areas are copied into new objects with priority 1, with no height or overlap
        ' test.
        If Not poleWallGirderAreaParam Is Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            For Each tmpW In poleWallGirderAreaParam
                Dim newW As New OverObjClass
                newW.obj = tmpW.obj
                newW.upHeight = tmpW.upHeight
                newW.downHeight = tmpW.downHeight
                newW.id = tmpW.id
                newW.priority = 1
                resultList.Add(newW)
            Next
        End If

        ' Entries appear in block order: floors, girders, girder infos, devices, ring beams, pole
        ' areas, wall-girder areas.
        Return resultList
    End Function

End Class
