' Three private helpers for a pole (column) in the civil air defence wall calculation.
' GetLevelAreaGraphy gathers the plan outlines of floors, girders and pre-built girder areas that
' the pole's outline overlaps and whose height range crosses the pole's; it also returns
' overlapping floor holes through a ByRef collection. GetPoleSubVol fills a PoleVolInfo with the
' pole solid's intersection volume against each category of intersecting elements, sharing one
' error list across all categories. calcPoleArea computes the pole's side area from its section
' shape, subtracts deductions in one of two ways, and builds a matching formula text. All three
' read the class members m_doc and m_app, and GetPoleSubVol also reads curEle.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports CadLib
Imports CadLib.CADFunc
Imports CadLib.CADFunc.ConvertFunc
Imports CadLib.CADFunc.OtherFunc
Imports GraphicsMathLib.OverlayClass
Imports RevitGeometryLib.BasicFunc
Imports RevitGeometryLib.ConvertFunc
Imports RevitGeometryLib.OtherFunc
Imports CptLib
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass


Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy

#Region "地坪面积"

    ''' <summary>
    ''' Result items are LevelAreaGraphy in this order: crossing floors, then crossing girders, then
    ''' every entry of poleWallGirderAreaParam. Heights are in millimetres and are stored as whole
    ''' numbers.
    ''' </summary>
    Private Function GetLevelAreaGraphy(ByVal poleInfo As PoleCalcInfo, ByVal poleWallGirderAreaParam As Collection,
                                 ByVal colCrossFloor As Collection, ByVal colCrossGirder As Collection,
                                 ByRef colFloorHoleLevelGraphy As Collection) As Collection

        Dim res As New Collection
        ' When both the floor and girder collections are empty, this returns an empty collection
        ' at once. poleWallGirderAreaParam is then not added, and colFloorHoleLevelGraphy keeps
        ' whatever the caller passed in.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse
                  colCrossGirder.Count = 0) Then Return res

        ' The hole collection is created anew only when there is something to check, so callers
        ' must allow it to still be Nothing after an early return.
        colFloorHoleLevelGraphy = New Collection

        Dim girderOper As New GriderClass

        ' Pole heights are copied once here; both element loops below compare against them.
        Dim upHeight As Double = poleInfo.upHeight
        Dim downHeight As Double = poleInfo.downHeight


        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each floor As Autodesk.Revit.DB.Element In colCrossFloor
                ' Family instances keep a factor of 1; other floors get theirs from
                ' BoardClass.GetBoardXS. The block below is skipped only when the pole's xs
                ' differs from 1 while the floor's factor equals 1; every other combination is
                ' processed.
                Dim curFloorXS As Double = 1
                If TypeOf floor Is FamilyInstance = False Then
                    curFloorXS = BoardClass.GetBoardXS(floor.Document, m_app, floor, False)
                End If

                '如果二者不同时是圆形或矩形，则不计算
                If Not (Math.Abs(poleInfo.xs - 1) > 0.0001 AndAlso
                    Math.Abs(curFloorXS - 1) < 0.0001) Then

                    ' Integer locals, so the Double values assigned below are rounded to whole
                    ' millimetres.
                    Dim floorUpHeight As Integer = 0
                    Dim floorDownHeight As Integer = 0

                    ' A factor of 1 takes absolute top and bottom heights from
                    ' GetBoardAbsoluteUDHeight. Any other factor derives them from the bounding
                    ' box and the type thickness.
                    If Math.Abs(curFloorXS - 1) < 0.0001 Then
                        GetBoardAbsoluteUDHeight(m_doc, floor, floorUpHeight, floorDownHeight)
                    Else

                        '楼板厚度
                        Dim curPly As Double = GetBoardPlyByType(m_doc, floor)

                        '楼板的上下高度
                        Dim floorBox As BoundingBoxXYZ = floor.BoundingBox(m_doc.GetElement(floor.OwnerViewId))
                        ' Revit reports coordinates in feet, and multiplying by 304.8 gives
                        ' millimetres. The box is read through the element's owner view, which is
                        ' null for model elements.
                        Dim maxPoint As XYZ = floorBox.Max
                        Dim curBoxMaxHeight As Double = maxPoint.Z * 304.8
                        Dim minPoint As XYZ = floorBox.Min
                        Dim curBoxMinHeight As Double = minPoint.Z * 304.8

                        ' With no thickness, the whole bounding box is the height range.
                        If curPly = 0 Then
                            floorUpHeight = curBoxMaxHeight
                            floorDownHeight = curBoxMinHeight
                        Else
                            ' With a thickness, the range is centred on the box midpoint. Example:
                            ' box 2800 to 3000 and ply 120 give (5800+120)/2 = 2960 up and
                            ' (5800-120)/2 = 2840 down.
                            floorUpHeight = (curBoxMaxHeight + curBoxMinHeight + curPly) / 2
                            floorDownHeight = (curBoxMaxHeight + curBoxMinHeight - curPly) / 2
                        End If
                    End If

                    ' Integer copies so IsCross compares whole millimetres. Here the pole range
                    ' goes in the first pair and the floor range in the second.
                    Dim poleUpHeight As Integer = upHeight
                    Dim poleDownHeight As Integer = downHeight

                    Dim elemUpHeight As Integer = floorUpHeight
                    Dim elemDownHeight As Integer = floorDownHeight

                    Dim crossType As Integer = 0
                    ' Only a floor that crosses the pole in height and has a bottom outline
                    ' overlapping the pole outline (IsOverGraphy1) is returned.
                    If IsCross(poleUpHeight, poleDownHeight, elemUpHeight, elemDownHeight, crossType) Then
                        '获取板底面
                        Dim floorBottomArea As GraphicsBlock = GetBoardBottomAreaObj(floor)
                        '如果相交 将楼板图形返回
                        If floorBottomArea IsNot Nothing AndAlso
                       IsOverGraphy1(poleInfo.areaObj, floorBottomArea) Then

                            Dim tbFloor As New LevelAreaGraphy
                            tbFloor.areaGraphy = floorBottomArea
                            tbFloor.upheight = floorUpHeight
                            tbFloor.downheight = floorDownHeight
                            tbFloor.elem = floor

                            res.Add(tbFloor)

                            ' Holes are looked for only on floors already accepted. They are
                            ' reported in the separate ByRef collection, not in the result, and
                            ' take the floor's height range.
                            Dim floorHoleColl As Collection = girderOper.GetHoleObj(m_doc, m_app, floor)
                            If floorHoleColl IsNot Nothing AndAlso floorHoleColl.Count > 0 Then

                                For Each holeObj As GraphicsBlock In floorHoleColl

                                    ' A hole is kept only when it overlaps the pole outline
                                    ' itself; other holes of the same floor are ignored.
                                    If IsOverGraphy1(poleInfo.areaObj, holeObj) Then
                                        Dim floorHole As New LevelAreaGraphy
                                        floorHole.areaGraphy = holeObj
                                        floorHole.upheight = floorUpHeight
                                        floorHole.downheight = floorDownHeight
                                        floorHole.elem = floor

                                        colFloorHoleLevelGraphy.Add(floorHole)
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If

            Next
        End If

        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each curEle As Autodesk.Revit.DB.Element In colCrossGirder


                ' Only elements with a LocationCurve get a factor from GriderClass.GetGirderXS;
                ' all others keep 1. The skip rule below is the same as for floors.
                Dim curGirderXS As Double = 1
                If TypeOf curEle.Location Is LocationCurve Then
                    curGirderXS = GriderClass.GetGirderXS(Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, curEle), curEle)
                End If


                If Not (Math.Abs(poleInfo.xs - 1) > 0.0001 AndAlso
                    Math.Abs(curGirderXS - 1) < 0.0001) Then

                    Dim girderUpHeight As Integer = 0
                    Dim girderDownHeight As Integer = 0

                    If Math.Abs(curGirderXS - 1) < 0.0001 Then
                        ' Note the argument order: bottom height comes before top height here.
                        GetQFAbsoluteUDHeight(m_doc, m_app, curEle, girderDownHeight, girderUpHeight)
                    Else
                        Dim girderZ As Double = 0
                        Dim girderThick As Double = 0
                        ' girderZ plays the same role as the floor thickness: when non-zero, the
                        ' range is centred on the bounding-box midpoint, and when zero the full
                        ' box is used.
                        GetGriderHeight(m_doc, curEle, girderZ, girderThick, Nothing)


                        Dim girderBox As BoundingBoxXYZ = curEle.BoundingBox(m_doc.GetElement(curEle.OwnerViewId))
                        Dim maxPoint As XYZ = girderBox.Max
                        Dim curBoxMaxHeight As Double = maxPoint.Z * 304.8
                        Dim minPoint As XYZ = girderBox.Min
                        Dim curBoxMinHeight As Double = minPoint.Z * 304.8

                        If girderZ = 0 Then
                            girderUpHeight = curBoxMaxHeight
                            girderDownHeight = curBoxMinHeight
                        Else
                            girderUpHeight = (curBoxMaxHeight + curBoxMinHeight + girderZ) / 2
                            girderDownHeight = (curBoxMaxHeight + curBoxMinHeight - girderZ) / 2
                        End If
                    End If

                    ' Unlike the floor loop, the girder range goes in the first pair and the pole
                    ' range in the second.
                    Dim poleUpHeight As Integer = girderUpHeight
                    Dim poleDownHeight As Integer = girderDownHeight

                    Dim elemUpHeight As Integer = upHeight
                    Dim elemDownHeight As Integer = downHeight


                    Dim crossType As Integer = 0
                    If IsCross(poleUpHeight, poleDownHeight, elemUpHeight, elemDownHeight, crossType) Then

                        '获取梁底面
                        Dim girderBottomFace As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, curEle)
                        '处理相交梁列表中只有同轴线梁段才可以延长
                        girderBottomFace = girderOper.GetExtendGirderLocation(girderBottomFace, curEle, colCrossGirder)

                        If girderBottomFace IsNot Nothing Then

                            Dim girderDepth As Integer = 0

                            ' girderDepth is read as an Integer, and half of it is passed to
                            ' GetAreaObj. Because VB "/" yields a Double, 350 becomes 175.0 rather
                            ' than being truncated.
                            GetGriderHeight(m_doc, curEle, 0, girderDepth, m_app)


                            ' GetAreaObj turns the bottom line outline into a plan area; Nothing
                            ' or no overlap with the pole drops the girder.
                            Dim girderBottomArea As GraphicsBlock = GetAreaObj(girderBottomFace, girderDepth / 2)

                            '如果相交 将梁图形返回
                            If girderBottomArea IsNot Nothing AndAlso
                           IsOverGraphy1(poleInfo.areaObj, girderBottomArea) Then

                                ' Girder holes are not collected; only floor holes reach
                                ' colFloorHoleLevelGraphy.
                                Dim girderLevelObj As New LevelAreaGraphy
                                girderLevelObj.areaGraphy = girderBottomArea
                                girderLevelObj.upheight = girderUpHeight
                                girderLevelObj.downheight = girderDownHeight
                                girderLevelObj.elem = curEle

                                res.Add(girderLevelObj)
                            End If

                        End If

                    End If
                End If

            Next
        End If

        If poleWallGirderAreaParam IsNot Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            ' Pre-built areas are added without any height or overlap test, and their element is
            ' looked up by the stored id.
            For Each curGirderArea As OverObjClass In poleWallGirderAreaParam

                Dim floor As New LevelAreaGraphy
                floor.areaGraphy = curGirderArea.obj
                floor.upheight = curGirderArea.upHeight
                floor.downheight = curGirderArea.downHeight
                floor.elem = m_doc.GetElement(New ElementId(curGirderArea.id))


                res.Add(floor)
            Next
        End If

        Return res
    End Function

#End Region

#Region "计算附加体积"

    ''' <summary>
    ''' curSolid is the pole solid that every category is intersected against. Intersected ids pile
    ''' up in col3DCheckId across all calls.
    ''' </summary>
    Private Function GetPoleSubVol(ByVal curSolid As Solid,
                                    ByVal poleInterElem As PoleVolInterElem,
                                   ByRef col3DCheckId As Collection, ByVal calcItem As String) As PoleVolInfo

        Dim resPoleVolInfo As New PoleVolInfo

        ' A missing intersection set yields a PoleVolInfo with default values, and no error is
        ' reported.
        If poleInterElem Is Nothing Then Return resPoleVolInfo

        ' subSolid is the same Solid reference as curSolid, not a separate copy made here.
        Dim subSolid As Solid = curSolid
        ' One error list is shared by every category so all failures are reported together at the
        ' end.
        Dim colErrorId As New Collection

        ' Thirteen categories go through GetIntersectVolume with False as the last argument. The
        ' results are stored per field and not summed here.
        resPoleVolInfo.InterXGVol = GetIntersectVolume(poleInterElem.colInterXG, subSolid, colErrorId,
                                                             col3DCheckId, False)
        resPoleVolInfo.InterMTJVol = GetIntersectVolume(poleInterElem.colInterMTJ, subSolid, colErrorId,
                                                             col3DCheckId, False)
        resPoleVolInfo.InterDLJCVol = GetIntersectVolume(poleInterElem.colInterDLJC, subSolid, colErrorId,
                                                             col3DCheckId, False)
        resPoleVolInfo.InterZDVol = GetIntersectVolume(poleInterElem.colInterZD, subSolid, colErrorId,
                                                             col3DCheckId, False)
        resPoleVolInfo.InterJSJVol = GetIntersectVolume(poleInterElem.colInterJSJ, subSolid, colErrorId,
                                                             col3DCheckId, False)
        resPoleVolInfo.InterJCLVol = GetIntersectVolume(poleInterElem.colInterJCL, subSolid, colErrorId,
                                                             col3DCheckId, False)
        resPoleVolInfo.InterTXJCVol = GetIntersectVolume(poleInterElem.colInterTXJC, subSolid, colErrorId,
                                                             col3DCheckId, False)
        resPoleVolInfo.InterSBJCVol = GetIntersectVolume(poleInterElem.colInterSBJC, subSolid, colErrorId,
                                                             col3DCheckId, False)
        resPoleVolInfo.InterZMVol = GetIntersectVolume(poleInterElem.colInterZM, subSolid, colErrorId,
                                                             col3DCheckId, False)
        resPoleVolInfo.InterPoleVol = GetIntersectVolume(poleInterElem.colInterPole, subSolid, colErrorId,
                                                             col3DCheckId, False)
        resPoleVolInfo.InterTWallVol = GetIntersectVolume(poleInterElem.colInterTWall, subSolid, colErrorId,
                                                             col3DCheckId, False)
        resPoleVolInfo.InterGirderVol = GetIntersectVolume(poleInterElem.colInterGirder, subSolid, colErrorId,
                                                             col3DCheckId, False)

        resPoleVolInfo.InterBoardVol = GetIntersectVolume(poleInterElem.colInterBoard,
                                                                    subSolid, colErrorId, col3DCheckId, False)

        ' The MCD and QL categories use GetIntersectVolumeMCD instead of the general routine.
        resPoleVolInfo.InterMCDVol = GetIntersectVolumeMCD(poleInterElem.colInterMCD, subSolid,
                                                                    colErrorId, col3DCheckId)

        resPoleVolInfo.InterQLVol = GetIntersectVolumeMCD(poleInterElem.colInterQL, subSolid,
                                                                    colErrorId, col3DCheckId)

        ' Errors are filed against curEle, a class member rather than a parameter, under calcItem.
        AddErrorInfo(curEle, colErrorId, calcItem)


        Return resPoleVolInfo
    End Function

#End Region

#Region "计算附加面积"

    ''' <summary>
    ''' Returns the net side area in square metres. formula is overwritten, not appended to, at the
    ''' start of each shape case. mbGirderCondition, colGirderAndJCL and colLJCParam are used only
    ''' when isSubSpecialCpt is False; holeSolid and wallSideFace are used only when it is True.
    ''' </summary>
    Private Function calcPoleArea(ByVal poleInfo As PoleCalcInfo, ByVal poleInterElem As PoleAreaInterElem,
                           ByVal isSubSpecialCpt As Boolean, ByVal mbGirderCondition As Double,
                           ByVal colGirderAndJCL As Collection, ByVal colLJCParam As Collection,
                           ByVal holeSolid As Solid, ByVal wallSideFace As Face,
                           ByRef formula As String,
                           ByRef col3DCheckId As Collection, ByVal calcItem As String) As Double

        Dim areaValue As Double = 0

        '计算立柱表面积
        Select Case poleInfo.areaType
            Case PoleThickInfo.方柱

                Dim width As Double = 0
                Dim thick As Double = 0

                ' CalcArea fills width and thick in millimetres from the pole outline.
                CalcArea(poleInfo.areaObj, width, thick, 0)

                formula = PoleThickInfo.计算公式1 & CTDbl(width / 1000) & "X" & CTDbl(thick / 1000) &
                    PoleThickInfo.计算公式2 & CTDbl(poleInfo.height / 1000)

                ' Perimeter times height, converted from mm² to m². Example: 400 by 600 at height
                ' 3000 gives 2*1000*3000/1e6 = 6.
                areaValue = (width + thick) * 2 * poleInfo.height / 1000 / 1000

            Case PoleThickInfo.圆柱

                ' The radius comes back out of the outline area: r = sqrt(A/π).
                Dim radius As Double = Math.Abs(Math.Sqrt(poleInfo.areaObj.CalcArea() / Math.PI))

                formula = PoleThickInfo.圆柱面积公式1 & CTDbl(radius / 1000) &
                    PoleThickInfo.圆柱面积公式2 & CTDbl(poleInfo.height / 1000)

                ' This uses 3.14 rather than Math.PI. Example: r 300 and height 3000 give
                ' 300*3.14*2*3000/1e6 = 5.652.
                areaValue = radius * 3.14 * 2 * poleInfo.height / 1000 / 1000
            Case PoleThickInfo.圆形
                ' This case uses the outline's measured length (CalcLen) as the perimeter, so no
                ' radius is involved.
                Dim length As Double = poleInfo.areaObj.CalcLen()


                formula = PoleThickInfo.面积公式1 & CTDbl(length / 1000) &
                    PoleThickInfo.任意形状面积公式2 & CTDbl(poleInfo.height / 1000)

                areaValue = length * poleInfo.height / 1000 / 1000
            ' Any other shape returns 0 with only a label in formula, and no deduction is
            ' attempted.
            Case Else
                formula = CalcItemAndFormulaClass.Plane3DArea & ":"
                Return 0
        End Select

        ' poleInterElem is dereferenced in both branches, so it must not be Nothing for the
        ' supported shapes.
        If isSubSpecialCpt Then

            ' GetPoleSubArea's per-category areas are appended to formula in a fixed order, and
            ' the same fifteen values are subtracted below.
            Dim moduleInfo As PoleModuleInfo = GetPoleSubArea(poleInfo.solid, poleInfo.moduleFace,
                                            poleInterElem, holeSolid, wallSideFace, col3DCheckId, calcItem)

            formula = formula & PoleThickInfo.明揭暴露部分墙面积公式1 & CTDbl(moduleInfo.InterMTJModule) &
                   PoleThickInfo.明揭暴露部分墙面积公式2 & CTDbl(moduleInfo.InterDLJCModule) &
                   PoleThickInfo.明揭暴露部分墙面积公式3 & CTDbl(moduleInfo.InterZDModule) &
                   PoleThickInfo.明揭暴露部分墙面积公式4 & CTDbl(moduleInfo.InterJSJModule) &
                   PoleThickInfo.明揭暴露部分墙面积公式5 & CTDbl(moduleInfo.InterJCLModule) &
                   PoleThickInfo.明揭暴露部分墙面积公式16 & CTDbl(moduleInfo.InterTXJCModule) &
                   PoleThickInfo.明揭暴露部分墙面积公式17 & CTDbl(moduleInfo.InterSBJCModule) &
                   PoleThickInfo.明揭暴露部分墙面积公式19 & CTDbl(moduleInfo.InterZMModule) &
                   PoleThickInfo.明揭暴露部分墙面积公式6 & CTDbl(moduleInfo.InterPoleModule) &
                   PoleThickInfo.明揭暴露部分墙面积公式7 & CTDbl(moduleInfo.InterTWallModule) &
                   PoleThickInfo.明揭暴露部分墙面积公式8 & CTDbl(moduleInfo.InterGirderModule) &
                   PoleThickInfo.明揭暴露部分墙面积公式14 & CTDbl(moduleInfo.InterBoardModule) &
                   PoleThickInfo.明揭暴露部分墙面积公式20 & CTDbl(moduleInfo.InterStairsLandingModule) &
                   PoleThickInfo.明揭暴露部分墙面积公式21 & CTDbl(moduleInfo.InterMCDModule) &
                   PoleThickInfo.任意体面积公式15 & CTDbl(moduleInfo.InterLJYModule)

            ' These values are subtracted as returned, with no /1000/1000 scaling, so they are
            ' taken in the same unit as areaValue.
            areaValue -= moduleInfo.InterMTJModule + moduleInfo.InterDLJCModule +
                        moduleInfo.InterZDModule + moduleInfo.InterJSJModule + moduleInfo.InterJCLModule +
                        moduleInfo.InterTXJCModule + moduleInfo.InterSBJCModule + moduleInfo.InterZMModule +
                        moduleInfo.InterPoleModule + moduleInfo.InterTWallModule +
                        moduleInfo.InterGirderModule + moduleInfo.InterBoardModule +
                        moduleInfo.InterStairsLandingModule + moduleInfo.InterMCDModule + moduleInfo.InterLJYModule
        Else
            ' tempColFace starts as Nothing, and the same variable is given to both calls below.
            ' The second call therefore sees whatever the first left in it, so the call order
            ' matters.
            Dim tempColFace As Collection = Nothing

            '注意：检出面积直接是柱的体积面积
            Dim modulePoleVol As Double

            ' Returns the deduction for walls and poles crossing the pole and also fills
            ' modulePoleVol, both in mm².
            Dim moduleDeductPoleArea As Double = GetPoleModuleOverWallPoleArea(poleInfo, poleInterElem.colInterTWall,
                                                        poleInterElem.colInterPole, Nothing,
                                                        False, False, Nothing, False,
                                                        PubModule.CGCondition,
                                                        tempColFace, modulePoleVol, col3DCheckId)
            '柱面积减相交碰到扣减的梁，板面积或者 板负筋面积或者 梁AE

            Dim modulePoleOverJCLGirderArea As Double = 0
            Dim modulePoleGirderBoardArea As Double = 0
            '柱和相交梁板的交面积 开始节点为相交梁板
            Dim modulePoleAreaNoCalcGirderBoard As Double = 0
            '柱和相交梁板的交面积 开始节点为圆柱
            Dim modulePoleGirderBoardAreaCalcJCL As Double = 0
            Dim modulePoleGirderHoleArea As Double = 0

            ' Fills five separate mm² deductions for boards, girders, stair landings and holes.
            ' The Boolean flags are all passed as False.
            GetPoleModuleOverGirderAndBoardArea(poleInfo, mbGirderCondition,
                                    poleInterElem.colInterBoard, colGirderAndJCL,
                                    poleInterElem.colInterRFQGirder,
                                    poleInterElem.colInterStairsLanding,
                                    False,
                                    False,
                                    False, PubModule.CGCondition,
                                    tempColFace, colLJCParam, Nothing, modulePoleOverJCLGirderArea,
                                    modulePoleGirderBoardArea, modulePoleAreaNoCalcGirderBoard,
                                    modulePoleGirderBoardAreaCalcJCL, modulePoleGirderHoleArea,
                                    col3DCheckId)

            ' The formula lists each deduction in m², in an order that differs from the
            ' subtraction below; the totals are unaffected.
            formula = formula & PoleThickInfo.任意体面积公式12 & CTDbl(modulePoleVol / 1000 / 1000) &
                PoleThickInfo.任意体面积公式13 & CTDbl(moduleDeductPoleArea / 1000 / 1000) &
                PoleThickInfo.任意体面积公式17 & CTDbl(modulePoleGirderBoardArea / 1000 / 1000) &
                PoleThickInfo.任意体面积公式18 & CTDbl(modulePoleGirderBoardAreaCalcJCL / 1000 / 1000) &
                PoleThickInfo.任意体面积公式14 & CTDbl(modulePoleOverJCLGirderArea / 1000 / 1000) &
                PoleThickInfo.任意体面积公式19 & CTDbl(modulePoleAreaNoCalcGirderBoard / 1000 / 1000) &
                PoleThickInfo.任意体面积公式20 & CTDbl(modulePoleGirderHoleArea / 1000 / 1000)

            ' All seven mm² values are converted and subtracted. Example: a modulePoleVol of
            ' 200000 removes 0.2 m². Nothing here stops the result from going below zero.
            areaValue += -modulePoleVol / 1000 / 1000 - moduleDeductPoleArea / 1000 / 1000 -
                        modulePoleGirderBoardArea / 1000 / 1000 - modulePoleGirderBoardAreaCalcJCL / 1000 / 1000 -
                        modulePoleOverJCLGirderArea / 1000 / 1000 -
                        modulePoleAreaNoCalcGirderBoard / 1000 / 1000 - modulePoleGirderHoleArea / 1000 / 1000

        End If

        Return areaValue
    End Function

#End Region

End Class
