' Measures how much of a decorative wall's top line is covered by crossing girders and floor
' slabs. It returns that as a ratio and also builds a short text formula. It also lists the
' outline edges of a wall that are not parallel to the wall's own line.
' GetDecorateAverGirderBoardPly clips the decorative line against the plan areas of each crossing
' girder, slab, column and wall, and records each clipped piece with its top height, bottom height
' and element id. It groups those pieces by elevation and sorts them through
' GetOrderObjParamByPole. It then divides the thickness-weighted girder and slab lengths by the
' thickness-weighted length that remains after door and wall pieces are cut out.
' GetNotParallelEdges works on its own and shares only the document and application members.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports CadLib.CheckClass
Imports CadLib.ContourCls
Imports CadLib.DataMod
Imports CadLib.DimCls
Imports CadLib.Elements
Imports CadLib.Helper
Imports CadLib.LayerCls
Imports CadLib.ModelStruct
Imports CadLib.M3DModelStruct
Imports CadLib.Serializer


Imports CptLib
Imports CptLib.Command

Imports ComponentLib
Imports CurtainWallPro.WallProCls

Imports ElevationLib.MemoryProperDataClass
Imports ElevationLib.RevitGeneralFun
Imports ElevationLib.RevitWallParameterClass

Imports Func

Imports Graphics2DLib
Imports Graphics2DLib.BaseGraphy

Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.CJCMath
Imports GraphicsMathLib.InterSection
Imports GraphicsMathLib.RectFunction
Imports GraphicsMathLib.RelationAnchorClass

Imports RevitLib.cpt_bre_rac_ani

Imports RevitGeometryLib.MaterialClass

Imports System.Math
Imports System.Runtime.InteropServices.Marshal

Imports SqlDB.DBH.SrvDbModule

Imports ProjectXmlAndImge.ProjectXmlClass

Imports ReportCommonLib

Imports RevitCXConversionLib

Imports RevitGeometryLib
Imports RevitGeometryLib.ImageClass
Imports RevitGeometryLib.GeometryElementClass

Imports RevitWallGenLib.GeneStruciton
Imports RevitWallGenLib.BaseControlClass
Imports RevitWallGenLib.WallGenClass


Partial Public Class BaseGraphy


    '2021.11.5 获取装饰墙对应的角线高基面的板位
    Protected Function GetDecorateAverGirderBoardPly(wall As Element, decorateWallOverLineGraphy As GraphicsBlock, colCrossGirder As Collection, colCrossFloor As Collection, colCrossPole As Collection _
                                                  , colCrossWall As Collection, lineDecoUH As Double, lineDecoDH As Double, ByRef formula As String, ByRef col3DCheckId As Collection, Optional ByVal colPoleSubId As List(Of Integer) = Nothing) As Double
        ' With no crossing slab and no crossing girder there is nothing to measure, so the ratio
        ' is 0 even when columns or walls cross.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then Return 0

        '所有的和墙相交的梁板柱的高度信息
        Dim colInfo As New Collection

        ' The height range is kept as integers because every IsCross call below takes integer
        ' heights; assigning the Double rounds it, so 2999.6 becomes 3000.
        Dim lineDecoUHI As Integer = 0
        Dim lineDecoDHI As Integer = 0

        lineDecoUHI = lineDecoUH
        lineDecoDHI = lineDecoDH

        ' When the type gives no thickness, the Revit width, which is in feet, is converted to
        ' millimetres, so 0.656 ft becomes about 200.
        Dim wallPly As Integer = MemoryProperDataClass.GetWallPlyByType(m_doc, wall)
        If wallPly = 0 Then wallPly = CType(wall, Wall).Width * 304.8

        ' The midline is used for parallel tests and the wall outline for overlap tests in every
        ' branch below.
        Dim midLine As GraphicsBlock = GetWallMidlineObj(wall)
        Dim wallGraphy As GraphicsBlock = GetWallGraphy(wall)

        decorateWallOverLineGraphy?.CalcLen()

        '立面与梁相交
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each ele As Element In colCrossGirder

                Dim girderUHI As Integer = 0
                Dim girderDHI As Integer = 0
                ' The girder's plan line is the base both for the scale test and for the area the
                ' decorative line is clipped against.
                Dim girderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)

                ' A scale of 1 (within 0.0001) means the drawn girder matches the element, so its
                ' absolute heights are used directly.
                Dim girderScale As Double = GriderClass.GetGirderXS(girderLine, ele)

                '梁图形上的高度时固定的，不随实体改变而改变
                If Abs(girderScale - 1) < 0.0001 Then
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ele, girderDHI, girderUHI)
                Else
                    ' The box is asked for in the element's owner view; for a model element that
                    ' lookup yields Nothing, and get_BoundingBox then gives the model extent.
                    Dim boundingBox As BoundingBoxXYZ = ele.get_BoundingBox(m_doc.GetElement(ele.OwnerViewId))
                    Dim lineUH As Double = boundingBox.Max.Z * 304.8
                    Dim lineDH As Double = boundingBox.Min.Z * 304.8
                    ' Only the box's midpoint is kept, and the girder height is laid around it.
                    ' For example, a box from 2400 to 3000 with a 600 height gives 2700 ± 300.
                    Dim midValue As Double = (lineUH + lineDH) / 2


                    Dim girderHeight1 As Integer = 0

                    MemoryProperDataClass.GetGriderHeight(m_doc, ele, girderHeight1, 0, m_app)
                    girderUHI = midValue + girderHeight1 / 2
                    girderDHI = midValue - girderHeight1 / 2
                    '图形的高度和实体高度存在差异
                    Dim diff As Double = lineDecoUHI - girderUHI
                    '图形向上偏移
                    girderUHI = girderUHI + diff
                    ' Shifting both heights by diff moves the girder top exactly onto the
                    ' decorative top and keeps its depth. With top 3000, bottom 2400 and a
                    ' decorative top of 2900, the range becomes 2900 to 2300.
                    girderDHI = girderDHI + diff
                End If

                ' Girders whose height range does not meet the decorative range add nothing to
                ' colInfo.
                If IsCross(lineDecoUHI, lineDecoDHI, girderUHI, girderDHI) Then
                    ' A girder line that is not a polyline always passes; a polyline girder is
                    ' used only when it runs parallel to the wall midline.
                    If TypeOf girderLine Is CadLib.PolyLineBlock = False OrElse LayerObjectClass.IsParallelObj(midLine, girderLine) = True Then  'girderLine 主梁的线长度有误差
                         '求出主梁的面
                        Dim len As Integer = 0
                        Dim girderWidth As Integer = 0
                        ' The same height lookup is called again, here to read the length output,
                        ' which is halved below as the offset that widens the girder line into an
                        ' area.
                        MemoryProperDataClass.GetGriderHeight(m_doc, ele, girderWidth, len, m_app)

                        Dim girderArea As GraphicsBlock = GetAreaObj(girderLine, len / 2)
                        ' The area is used only if it overlaps the wall outline; GetOverObj1Graphy
                        ' then returns the parts of the decorative line inside it.
                        If girderArea IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(wallGraphy, girderArea) = True Then
                            Dim overObjs() As GraphicsBlock = Nothing
                            OverlayClass.GetOverObj1Graphy(CadObj, decorateWallOverLineGraphy, girderArea, overObjs)

                            If Not overObjs Is Nothing Then
                                Dim llGirder As Double
                                llGirder = 0
                                For Each LineBlock As GraphicsBlock In overObjs

                                    llGirder += LineBlock.CalcLen

                                    Dim overObjParam As New OverObjClass
                                    overObjParam.obj = LineBlock
                                    overObjParam.upHeight = girderUHI
                                    overObjParam.downHeight = girderDHI
                                    overObjParam.id = ele.Id.IntegerValue

                                    ' Each piece is stored with the girder's adjusted heights and
                                    ' its id, so it can later be grouped by elevation and
                                    ' classified by element type.
                                    colInfo.Add(overObjParam)
                                Next
                            End If

                        End If
                    End If
                End If
            Next
        End If


        '和楼板相交
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then

            For Each baseboard As Element In colCrossFloor

                Dim lineUH As Integer = 0
                Dim lineDH As Integer = 0
                ' Family-instance slabs keep a scale of 1 and so always take the absolute-height
                ' branch.
                Dim relativeDH1 As Double = 1

                If Not TypeOf baseboard Is FamilyInstance Then
                    relativeDH1 = BoardClass.GetBoardXS(baseboard.Document, m_app, baseboard)
                End If

                If Abs(relativeDH1 - 1) < 0.0001 Then
                    GetBoardAbsoluteUDHeight(m_doc, baseboard, lineUH, lineDH)
                Else
                    Dim boundingBox As BoundingBoxXYZ = baseboard.get_BoundingBox(m_doc.GetElement(baseboard.OwnerViewId))
                    Dim lineUH1 As Double = boundingBox.Max.Z * 304.8
                    Dim lineDH1 As Double = boundingBox.Min.Z * 304.8
                    Dim midValue As Double = (lineUH1 + lineDH1) / 2

                    ' As with girders, the slab thickness is centred on the box midpoint and then
                    ' shifted so its top meets the decorative top.
                    Dim baseboardPly As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, baseboard)
                    lineUH = midValue + baseboardPly / 2
                    lineDH = midValue - baseboardPly / 2

                    '图形的高度和实体高度存在差异
                    Dim diff As Double = lineDecoUHI - lineUH
                    '图形向上偏移
                    lineUH = lineUH + diff
                    lineDH = lineDH + diff
                End If

                If IsCross(lineDecoUHI, lineDecoDHI, lineUH, lineDH) Then

                    ' Slabs are clipped with their bottom face area, and the overlap test here is
                    ' IsOverGraphy rather than IsOverGraphy1.
                    Dim baseboardArea As GraphicsBlock = GetBoardBottomAreaObj(baseboard)

                    If baseboardArea IsNot Nothing AndAlso OverlayClass.IsOverGraphy(wallGraphy, baseboardArea) = True Then

                        Dim overObjs() As GraphicsBlock = Nothing
                        OverlayClass.GetOverObj1Graphy(CadObj, decorateWallOverLineGraphy, baseboardArea, overObjs)

                        If Not overObjs Is Nothing Then
                            Dim led As Double
                            led = 0
                            For Each obj As GraphicsBlock In overObjs
                                led += obj.CalcLen

                                Dim overObj As New OverObjClass
                                overObj.obj = obj
                                overObj.upHeight = lineUH
                                overObj.downHeight = lineDH
                                overObj.id = baseboard.Id.IntegerValue

                                colInfo.Add(overObj)
                            Next
                        End If

                    End If

                End If
            Next
        End If

        ' Column and wall pieces are only gathered when some girder or slab overlapped; otherwise
        ' the result is 0.
        If colInfo Is Nothing OrElse colInfo.Count = 0 Then
            Return 0
        End If


        '20220119 剔除和柱子相交的部分
        If Not (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) Then
            For Each pole As Element In colCrossPole

                Dim polelineUH As Integer = 0
                Dim polelineDH As Integer = 0

                ' The two heights come back in the order (down, up), and are passed in that same
                ' order to IsCross and to the stored piece.
                GetPoleAbsoluteUDHeight(m_doc, pole, polelineDH, polelineUH)

                If IsCross(lineDecoUHI, lineDecoDHI, polelineDH, polelineUH) Then

                    Dim poleArea As GraphicsBlock = Nothing

                    ' Columns count only when an area is found, it has a positive area and it
                    ' overlaps the wall outline.
                    If GetComponentAreaGraphy(m_doc, m_app, pole, poleArea) = True Then
                        If poleArea IsNot Nothing AndAlso poleArea.CalcArea > 0 AndAlso OverlayClass.IsOverGraphy1(wallGraphy, poleArea) Then
                            Dim overObjs() As GraphicsBlock = Nothing
                            OverlayClass.GetOverObj1Graphy(CadObj, decorateWallOverLineGraphy, poleArea, overObjs)

                            If Not (overObjs Is Nothing) Then
                                For Each obj As GraphicsBlock In overObjs
                                    Dim overObj As New OverObjClass
                                    overObj.obj = obj
                                    overObj.upHeight = polelineDH
                                    overObj.downHeight = polelineUH
                                    overObj.id = pole.Id.IntegerValue

                                    ' Column pieces carry the column's id, so later they fall to
                                    ' the height-cut branch unless their class name is a door
                                    ' type, is empty or names a wall.
                                    colInfo.Add(overObj)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If


        '和墙相交
        Dim wallName As String = GetComponentClassName(wall, m_doc, "G4_WALL")

        '取装饰墙的左右端点
        Dim beginPoint As New CadLib.PointDouble
        ' These are the decorative line's ends, used to skip crossing walls that only touch the
        ' line at an end.
        Dim endPoint As New CadLib.PointDouble

        decorateWallOverLineGraphy.GetBegEndPoint(beginPoint, endPoint)
        Dim judge As New Judgement

        If Not colCrossWall Is Nothing AndAlso colCrossWall.Count > 0 Then
            For Each eleItem As Element In colCrossWall
                ' The wall being measured is skipped by id, and only elements the Judgement check
                ' accepts as walls go on.
                If eleItem.Id.IntegerValue <> wall.Id.IntegerValue AndAlso judge.IsWall(m_doc, eleItem) = True Then
                    Dim crossUH As Integer = 0
                    Dim crossDH As Integer = 0

                    ' Only Revit Wall elements have their heights read; other wall-like elements
                    ' are passed over.
                    If TypeOf eleItem Is Wall Then
                        GetWallAbsoluteUDHeight(m_doc, eleItem, crossUH, crossDH)

                        Dim relateAngle As Double = 0

                        If IsCross(lineDecoUHI, lineDecoDHI, crossUH, crossDH, relateAngle) Then
                            ' The crossing wall's own midline ends are compared with the
                            ' decorative line's ends.
                            Dim tempWallMidline As GraphicsBlock = GetWallMidlineObj(eleItem)    '取截断的线比较方便
                            Dim beginPoint1 As New CadLib.PointDouble
                            Dim endPoint1 As New CadLib.PointDouble

                            tempWallMidline.GetBegEndPoint(beginPoint1, endPoint1)
                            Dim tempWallName As String = GetComponentClassName(eleItem, m_doc, "G4_WALL")

                            Dim tempWallGraphy As GraphicsBlock = GetWallGraphy(eleItem)

                            ' If either end of the crossing wall's midline coincides with either
                            ' end of the decorative line, the wall is left out entirely.
                            If IsSamePoint(beginPoint1, beginPoint) = False AndAlso IsSamePoint(endPoint1, beginPoint) = False Then
                                If IsSamePoint(beginPoint1, endPoint) = False AndAlso IsSamePoint(endPoint1, endPoint) = False Then

                                    '在墙体范围内的遮挡部分
                                    If LayerObjectClass.IsVisible(tempWallGraphy, beginPoint) = True OrElse LayerObjectClass.IsVisible(tempWallGraphy, endPoint) Then

                                        '符合窄墙判断的
                                        If IsTWall(curEle) = True AndAlso IsTWall(eleItem) = True OrElse IsQWall(curEle) = True AndAlso IsQWall(eleItem) = True OrElse IsQWall(curEle) = True AndAlso IsTWall(eleItem) = True OrElse wallName = tempWallName Then

                                            ' In the category test above, AndAlso binds tighter
                                            ' than OrElse. A wall joins this block when both are T
                                            ' walls, both are Q walls, curEle is Q and the other
                                            ' is T, or both share a class name. Non-parallel walls
                                            ' of that kind always clip the line.
                                            If LayerObjectClass.IsParallelObj(midLine, tempWallMidline) = False Then
                                                Dim overObjs() As GraphicsBlock = Nothing
                                                OverlayClass.GetOverObj1Graphy(CadObj, decorateWallOverLineGraphy, tempWallGraphy, overObjs)

                                                If Not overObjs Is Nothing Then
                                                    For Each obj As GraphicsBlock In overObjs
                                                        Dim overObjParam As New OverObjClass
                                                        overObjParam.obj = obj
                                                        overObjParam.upHeight = crossUH
                                                        overObjParam.downHeight = crossDH
                                                        overObjParam.id = eleItem.Id.IntegerValue

                                                        colInfo.Add(overObjParam)
                                                    Next
                                                End If
                                            Else
                                                ' For parallel walls of the same type, the thicker
                                                ' wall takes the overlap. When thicknesses are
                                                ' equal, the wall with the lower element id takes
                                                ' it, so only one of a pair is counted.
                                                If judge.IsSameTypeWall(m_doc, eleItem, curEle) = True Then    '墙类型相同

                                                    If MemoryProperDataClass.GetWallPlyByType(m_doc, eleItem) > MemoryProperDataClass.GetWallPlyByType(m_doc, curEle) Then
                                                        Dim overObjs() As GraphicsBlock = Nothing
                                                        OverlayClass.GetOverObj1Graphy(CadObj, decorateWallOverLineGraphy, tempWallGraphy, overObjs)

                                                        If Not overObjs Is Nothing Then
                                                            For Each obj As GraphicsBlock In overObjs
                                                                Dim overObjParam As New OverObjClass
                                                                overObjParam.obj = obj
                                                                overObjParam.upHeight = crossUH
                                                                overObjParam.downHeight = crossDH
                                                                overObjParam.id = eleItem.Id.IntegerValue

                                                                colInfo.Add(overObjParam)
                                                            Next
                                                        End If
                                                    ElseIf MemoryProperDataClass.GetWallPlyByType(m_doc, eleItem) = MemoryProperDataClass.GetWallPlyByType(m_doc, curEle) Then
                                                        If eleItem.Id < curEle.Id Then
                                                            Dim overObjs() As GraphicsBlock = Nothing
                                                            OverlayClass.GetOverObj1Graphy(CadObj, decorateWallOverLineGraphy, tempWallGraphy, overObjs)

                                                            If Not overObjs Is Nothing Then
                                                                For Each obj As GraphicsBlock In overObjs
                                                                    Dim overObjParam As New OverObjClass
                                                                    overObjParam.obj = obj
                                                                    overObjParam.upHeight = crossUH
                                                                    overObjParam.downHeight = crossDH
                                                                    overObjParam.id = eleItem.Id.IntegerValue

                                                                    colInfo.Add(overObjParam)
                                                                Next
                                                            End If
                                                        End If

                                                    End If

                                                Else
                                                    ' A parallel wall of a different type always clips
                                                    ' the line.
                                                    Dim overObjs() As GraphicsBlock = Nothing
                                                    OverlayClass.GetOverObj1Graphy(CadObj, decorateWallOverLineGraphy, tempWallGraphy, overObjs)

                                                    If Not overObjs Is Nothing Then
                                                        For Each obj As GraphicsBlock In overObjs
                                                            Dim overObjParam As New OverObjClass
                                                            overObjParam.obj = obj
                                                            overObjParam.upHeight = crossUH
                                                            overObjParam.downHeight = crossDH
                                                            overObjParam.id = eleItem.Id.IntegerValue

                                                            colInfo.Add(overObjParam)
                                                        Next
                                                    End If

                                                End If

                                            End If
                                        End If
                                        '如果不在其他墙范围内则需要比较相交的墙到底是外侧墙还是内侧墙
                                        '找其他相交墙在表皮墙之外的
                                    Else
                                        '在其他墙范围外的交点比较其他墙是外侧墙还是里侧墙
                                        If LayerObjectClass.IsVisible(wallGraphy, beginPoint1) = False AndAlso LayerObjectClass.IsVisible(wallGraphy, endPoint1) = False Then
                                            ' Here the category test has no Q-with-T case. It
                                            ' applies only when neither end of the crossing wall
                                            ' lies inside this wall's outline.
                                            If IsTWall(curEle) = True AndAlso IsTWall(eleItem) = True OrElse IsQWall(curEle) = True AndAlso IsQWall(eleItem) = True OrElse wallName = tempWallName Then
                                                ' A wall in a matching category clips the line only
                                                ' when IsBigger holds for curEle against it; a wall
                                                ' outside those categories always clips it.
                                                If IsBigger(curEle, eleItem) = True Then
                                                    Dim overObjs() As GraphicsBlock = Nothing
                                                    OverlayClass.GetOverObj1Graphy(CadObj, decorateWallOverLineGraphy, tempWallGraphy, overObjs)

                                                    If Not overObjs Is Nothing Then
                                                        For Each obj As GraphicsBlock In overObjs
                                                            Dim overObjParam As New OverObjClass
                                                            overObjParam.obj = obj
                                                            overObjParam.upHeight = crossUH
                                                            overObjParam.downHeight = crossDH
                                                            overObjParam.id = eleItem.Id.IntegerValue

                                                            colInfo.Add(overObjParam)
                                                        Next
                                                    End If
                                                End If
                                            Else
                                                Dim overObjs() As GraphicsBlock = Nothing
                                                OverlayClass.GetOverObj1Graphy(CadObj, decorateWallOverLineGraphy, tempWallGraphy, overObjs)

                                                If Not overObjs Is Nothing Then
                                                    For Each obj As GraphicsBlock In overObjs
                                                        Dim overObjParam As New OverObjClass
                                                        overObjParam.obj = obj
                                                        overObjParam.upHeight = crossUH
                                                        overObjParam.downHeight = crossDH
                                                        overObjParam.id = eleItem.Id.IntegerValue

                                                        colInfo.Add(overObjParam)
                                                    Next
                                                End If
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    End If

                End If
            Next
        End If

        Dim cutLen As Double = 0
        Dim llCross As Double = 0
        Dim llmainGirder As Double = 0
        Dim llXJB As Double = 0

        Dim colArea As New List(Of Integer)
        ' Pieces are grouped into elevation layers, and each layer is processed on its own.
        Dim colByLayers As Collection = OrderAreaGraphysByElevation1(colInfo)

        '按照标高层级分组的数据
        If Not colByLayers Is Nothing Then
            For Each collItem As Collection In colByLayers
                ' Each piece is flattened into four items in the order shape, up height, down
                ' height, id, which is the layout GetOrderObjParamByPole reads and returns.
                Dim tempColl As New Collection

                For Each obj As OverObjClass In collItem
                    tempColl.Add(obj.obj)
                    tempColl.Add(obj.upHeight)
                    tempColl.Add(obj.downHeight)
                    tempColl.Add(obj.id)
                Next

                Dim polewallCollOut As Collection = Nothing

                GetOrderObjParamByPole(decorateWallOverLineGraphy, tempColl, polewallCollOut)

                ' If any layer's ordering returns nothing, the whole result is 0, even if earlier
                ' layers already added lengths.
                If polewallCollOut Is Nothing OrElse polewallCollOut.Count = 0 Then
                    Return 0
                End If

                '扣减
                If Not (polewallCollOut Is Nothing OrElse polewallCollOut.Count = 0) Then
                    ' Items come in groups of four, so Item(i) is the shape, Item(i + 1) the top,
                    ' Item(i + 2) the bottom and Item(i + 3) the id.
                    For i = 1 To polewallCollOut.Count Step 4
                        ' Pieces with id 0 are not tied to an element and are neither cut out nor
                        ' counted.
                        If polewallCollOut.Item(i + 3) <> 0 Then
                            Dim tempEle As Element = m_doc.GetElement(New ElementId(CInt(polewallCollOut.Item(i + 3))))
                            Dim eleClassName As String = GetComponentClassName(tempEle, m_doc, "G4_WALL")

                            '直接扣除的类型
                            If eleClassName = "G4_DOOR" OrElse eleClassName = "G4_OTHERDOOR" OrElse eleClassName = "G4_SLIDINGDOOR" OrElse eleClassName = "G4_FLOORSEDOOR" OrElse eleClassName = "" Then
                                ' Door pieces, and pieces whose element has no class name, shorten
                                ' the measured length. colArea makes each id count once.
                                ' colPoleSubId, when given, limits this to the ids it lists.
                                If colArea.Contains(polewallCollOut.Item(i + 3)) = False AndAlso (colPoleSubId Is Nothing OrElse colPoleSubId.Contains(polewallCollOut.Item(i + 3))) Then
                                    cutLen += CType(polewallCollOut.Item(i), GraphicsBlock).CalcLen

                                    colArea.Add(polewallCollOut.Item(i + 3))
                                End If
                            ElseIf judge.IsWall(m_doc, m_doc.GetElement(New ElementId(CInt(polewallCollOut.Item(i + 3))))) = True Then
                                If colArea.Contains(polewallCollOut.Item(i + 3)) = False AndAlso (colPoleSubId Is Nothing OrElse colPoleSubId.Contains(polewallCollOut.Item(i + 3))) Then
                                    cutLen += CType(polewallCollOut.Item(i), GraphicsBlock).CalcLen

                                    colArea.Add(polewallCollOut.Item(i + 3))
                                End If
                            Else
                                Dim cutFlag As Integer = 0

                                '高度裁剪
                                If IsCross(lineDecoUHI, lineDecoDHI, polewallCollOut.Item(i + 1), polewallCollOut.Item(i + 2), cutFlag) = True Then
                                    If judge.IsXJB(eleClassName) Then
                                        llXJB += CType(polewallCollOut.Item(i), GraphicsBlock).CalcLen * wallPly * cutFlag
                                    ElseIf judge.IsMainGirder(eleClassName) Then
                                        ' Main girder ids are added once each to the caller's
                                        ' collection, keyed by the id text so that Contains can
                                        ' find them.
                                        If col3DCheckId.Contains(polewallCollOut.Item(i + 3).ToString) = False Then
                                            col3DCheckId.Add(polewallCollOut.Item(i + 3), polewallCollOut.Item(i + 3).ToString)
                                        End If

                                        llmainGirder += CType(polewallCollOut.Item(i), GraphicsBlock).CalcLen * wallPly * cutFlag
                                    End If

                                    ' Every piece that passes the height test is counted here,
                                    ' main girder, XJB or neither.
                                    llCross += CType(polewallCollOut.Item(i), GraphicsBlock).CalcLen * wallPly * cutFlag
                                End If

                            End If
                        End If
                    Next
                End If

            Next
        End If


        Dim cutArea As Double = wallPly * (decorateWallOverLineGraphy.CalcLen - cutLen)

        If cutArea > 0 Then
            ' Each share is divided by a further 1000 for the text. A main girder piece 2000 long
            ' with cutFlag 1 gives 400000 / 800000 / 1000 = 0.0005.
            formula = "主梁：" & CTDbl(llmainGirder / cutArea / 1000) & "m2/m；小梁封板等：" & CTDbl(llXJB / cutArea / 1000)
            ' With the same numbers, llCross is 2000 × 200 × 1 = 400000, so the function returns
            ' 0.5.
            Return llCross / cutArea
        Else
            formula = "主梁：" & 0 & "m2/m；小梁封板等：" & 0
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Returns the outline edges of a wall that do not run parallel to its component line, such as
    ''' the end caps of a rectangular outline. Any outline that is neither a polyline nor a union
    ''' gives an empty collection.
    ''' </summary>
    Public Function GetNotParallelEdges(wall As Element, isDeco As Boolean) As Collection
        Dim edgs As New Collection
        Dim midLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall)

        Dim area As GraphicsBlock = Nothing

        ' A decorative wall uses the area built by ConstructWallAreaObj; any other wall uses its
        ' normal outline.
        If isDeco = True Then
            area = ConstructWallAreaObj(wall)
        Else
            area = GetWallGraphy(wall)
        End If


        If TypeOf area Is CadLib.PolyLineBlock Then
            Dim tempPLine As CadLib.PolyLineBlock = area
            Dim tempObj As GraphicsBlock = Nothing

            ' The loop runs to Length - 2, and its last pass joins ps(Length - 2) back to ps(0)
            ' instead of to ps(Length - 1). With five points, the edges are 0-1, 1-2, 2-3 and 3-0.
            For i = 0 To tempPLine.ps.Length - 2
                If i < tempPLine.ps.Length - 2 Then
                    tempObj = LayerObjectClass.ConstructGraphy(tempPLine.ps(i), tempPLine.ps(i + 1))
                Else
                    tempObj = LayerObjectClass.ConstructGraphy(tempPLine.ps(i), tempPLine.ps(0))
                End If

                If (LayerObjectClass.IsParallelObj(tempObj, midLine)) = False Then
                    edgs.Add(tempObj)
                End If
            Next
        ElseIf TypeOf area Is CadLib.UnionBlock Then
            Dim tempUnionLine As CadLib.UnionBlock = area

            ' A union outline already holds separate shapes, and each one is tested against the
            ' midline as it stands.
            For Each itObj As GraphicsBlock In tempUnionLine.data
                If LayerObjectClass.IsParallelObj(itObj, midLine) = False Then
                    edgs.Add(itObj)
                End If
            Next
        End If

        ' The edges are returned in outline order; parallel edges are dropped, not kept as
        ' placeholders.
        Return edgs
    End Function


End Class
