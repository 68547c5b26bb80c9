' Computes one board's area when the storey-height condition holds, and writes the formula text,
' numeric result, remark and characteristic into calcResult. The rule names in arrRule decide
' which shared element collections go into a BoardInterElem, and that record drives every
' deduction. A standard board with coefficient 1 and no pier-like intersection takes the standard
' path: measured overlap areas in square millimetres are subtracted from area. Every other board
' goes through GetIntersectModule, which subtracts per-type overlap values in square metres.
' Slab-edge faces, the added-floor multiplier and the check content are then applied on top, and
' the outer Ply value is overwritten for roofs.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports CptLib
Imports RevitCXConversionLib
Imports BaseControlLib
Imports CadLib
Imports RevitGeometryLib
Imports ComponentLib

Partial Public Class BoardClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 计算板边面积
    ''' </summary>
    Public Sub CalcBoardGDCGArea(ByVal curSolid As Solid, ByVal holeSolid As Solid, ByVal area As Double, ByVal tempAreastr As String,
                              ByVal len As Double, ByVal isStander As Boolean, ByVal xs As Double, ByVal IsMultiDraw As Boolean,
                              ByVal bottomArea As Double, ByVal listBottomFace As List(Of Face),
                              ByVal sideArea As String, ByVal listSideFace As List(Of Face),
                              ByVal holeSideArea As String, ByVal listHoleSideFace As List(Of Face),
                              ByVal slabSolid As Solid, ByVal slabBottomArea As String, ByVal listSlabBottomFace As List(Of Face),
                              ByVal slabSideArea As String, ByVal listSlabSideFace As List(Of Face),
                              ByVal zcHeight As Double, ByVal arrRule As ArrayList,
                              ByVal colEndCrossGirder As Collection, ByVal colJSJParam As Collection,
                              ByVal colJSJHoleParam As Collection, ByVal colDGParam As Collection,
                              ByVal mbPoleCondition As Double, ByVal mbHoleCondition As Double, ByVal PlyCondition As Double,
                              ByVal cgAreaMethod As CalcMethod, ByVal cgSplitMethod As CalcMethod,
                              ByVal cgAddFloorMethod As CalcMethod, ByVal isUltra As Boolean,
                              ByRef calcResult As CalcResult, ByVal countItem As String, ByVal zccgHeightCondition As Double,
                              ByVal characteristic As String)
        '【特征】层高修正
        If zcHeight > zccgHeightCondition Or (zcHeight < zccgHeightCondition And Ply > PlyCondition) Then
            ' Reached only when zcHeight exceeds zccgHeightCondition, or is below it while Ply
            ' exceeds PlyCondition. An exact tie between the two heights fails both tests and
            ' leaves calcResult untouched. The area mode "板建筑面积" also returns at once, before any
            ' remark or characteristic is written.
            If cgAreaMethod.mode = "板建筑面积" Then Exit Sub
            Dim curIinterElem As New BoardInterElem '记录与板相交的图元模型
            ' Becomes True when any filtered pier-like collection, or certain masonry collections,
            ' is non-empty. When True, it forces the solid-based Else branch below, even for a
            ' standard board.
            Dim IsNeedPoleIntersect As Boolean = False
            Dim colInterKPole As Collection = Nothing
            Dim colInterQPole As Collection = Nothing
            Dim colInterLGirder As Collection = Nothing
            Dim colInterCGirder As Collection = Nothing
            Dim colInterKGirder As Collection = Nothing
            Dim colInterDGirder As Collection = Nothing
            Dim isNeedHoleIntersect As Boolean = False
            ' The corner-brace parameter set defaults to the hole variant. It is swapped for
            ' colJSJParam only when the "角撑" rule is present, and CalcGirderAndTWallArea receives
            ' whichever set is current.
            Dim colTempParam As Collection = colJSJHoleParam
            Dim colInterDG As Collection = Nothing
            Dim isNeedSideHole As Boolean = False
            Dim isNeedSide As Boolean = False
            Dim isNeedDG As Boolean = False
            Dim isNeedGirder As Boolean = False '是否需要与梁相交
            Dim isNeedSlabEdge As Boolean = False
            ' A missing or empty arrRule skips all gathering, so no collection is attached to
            ' curIinterElem and no rule flag is raised.
            If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                ' K- and Q-type pole collections are taken whole, without filtering against
                ' curEle, and merged later into colInterPole. They never set IsNeedPoleIntersect.
                If arrRule.Contains("K型柱") Then
                    colInterKPole = colKPole
                End If
                If arrRule.Contains("Q型柱") Then
                    colInterQPole = colQPole
                End If
                ' For this and the following pier-like rules, FilterIntersectElement narrows the
                ' full collection to elements touching curEle. A non-empty result switches the
                ' board to the solid-based calculation.
                If arrRule.Contains("砖墩") Then
                    curIinterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If curIinterElem.colInterZD IsNot Nothing AndAlso curIinterElem.colInterZD.Count > 0 Then
                        IsNeedPoleIntersect = True
                    End If
                End If
                If arrRule.Contains("门垛") Then
                    curIinterElem.colInterMTJ = FilterIntersectElement(curEle, colMTJ, True)
                    If curIinterElem.colInterMTJ IsNot Nothing AndAlso curIinterElem.colInterMTJ.Count > 0 Then
                        IsNeedPoleIntersect = True
                    End If
                End If
                If arrRule.Contains("构造柱") Then
                    curIinterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If curIinterElem.colInterJCL IsNot Nothing AndAlso curIinterElem.colInterJCL.Count > 0 Then
                        IsNeedPoleIntersect = True
                    End If
                End If
                ' Either rule name selects the same collection, so listing both in arrRule filters
                ' it only once.
                If arrRule.Contains("砖(砼)角墩") OrElse arrRule.Contains("砖角墩") Then
                    curIinterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                    If curIinterElem.colInterTXJC IsNot Nothing AndAlso curIinterElem.colInterTXJC.Count > 0 Then
                        IsNeedPoleIntersect = True
                    End If
                End If
                If arrRule.Contains("石角墩") Then
                    curIinterElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                    If curIinterElem.colInterSBJC IsNot Nothing AndAlso curIinterElem.colInterSBJC.Count > 0 Then
                        IsNeedPoleIntersect = True
                    End If
                End If
                If arrRule.Contains("砼角墩") OrElse arrRule.Contains("电梯井砼角墩") Then
                    curIinterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If curIinterElem.colInterDLJC IsNot Nothing AndAlso curIinterElem.colInterDLJC.Count > 0 Then
                        IsNeedPoleIntersect = True
                    End If
                End If
                If arrRule.Contains("烟囱帽") Then
                    curIinterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If curIinterElem.colInterZM IsNot Nothing AndAlso curIinterElem.colInterZM.Count > 0 Then
                        IsNeedPoleIntersect = True
                    End If
                End If
                ' From here on, most collections are attached whole rather than narrowed to curEle
                ' by FilterIntersectElement.
                If arrRule.Contains("灰斗底") Then
                    curIinterElem.colInterHJD = colHJD
                End If
                If arrRule.Contains("异型板") Then
                    curIinterElem.colInterBoard = colFloor
                    curIinterElem.colInterBoard1 = colCrossBoard1
                    curIinterElem.colInterBoard2 = colCrossBoard2
                End If
                ' The hole solid is stored only under this rule, and isNeedHoleIntersect gates
                ' GetBoardHoleArea. Without it, holeArea stays 0, so for a non-negative
                ' mbHoleCondition the hole-deduction branch below cannot apply.
                If arrRule.Contains("板洞") Then
                    isNeedHoleIntersect = True
                    curIinterElem.holeSolid = holeSolid
                End If
                If arrRule.Contains("通层墙垛") Then
                    curIinterElem.colInterTWall = colTwall
                End If
                ' Each girder rule sets isNeedGirder. Without any girder rule, the girder overlap
                ' reported by CalcGirderAndTWallArea is discarded in the standard branch.
                If arrRule.Contains("L型梁") Then
                    colInterLGirder = colLGirder
                    isNeedGirder = True
                End If
                If arrRule.Contains("C型梁") Then
                    colInterCGirder = colCGirder
                    isNeedGirder = True
                End If
                If arrRule.Contains("K型梁") Then
                    colInterKGirder = colKGirder
                    isNeedGirder = True
                End If
                If arrRule.Contains("D梁") Then
                    colInterDGirder = colDGirder
                    isNeedGirder = True
                End If
                ' "电梯井洞" enables the hole-side work: extra modules from listHoleSideFace, the hole
                ' side area and the holeAreaStr add-back. "电缆井洞" below enables the board-side work
                ' through isNeedSide.
                If arrRule.Contains("电梯井洞") Then
                    isNeedSideHole = True
                End If
                If arrRule.Contains("电缆井洞") Then
                    isNeedSide = True
                End If
                If arrRule.Contains("楼梯井、节点洞及其它") Then
                    curIinterElem.colInterLJY = colLJY
                End If
                ' This rule swaps in colJSJParam and keeps HoleJSJIntersectArea. Without it, that
                ' deduction is reset to 0 in the standard branch.
                If arrRule.Contains("角撑") Then
                    isNeedDG = True
                    colTempParam = colJSJParam
                    curIinterElem.colInterJsj = colJSJ
                End If
                If arrRule.Contains("斗角") Then
                    colInterDG = colDGParam
                    curIinterElem.colInterDG = colDG
                End If
                If arrRule.Contains("板侧边") Then
                    isNeedSlabEdge = True
                    curIinterElem.colInterSlabEdge = colSlabEdge1
                    curIinterElem.colInterSlabEdge2 = colSlabEdge2
                    curIinterElem.colInterSlabEdge3 = colSlabEdge3
                End If
                ' The girder target is passed to two calls, so L, C, K and D girders all feed
                ' colInterGirder; the pole target combines K and Q.
                AddTwoCollection(colInterKPole, colInterQPole, curIinterElem.colInterPole)
                AddTwoCollection(colInterLGirder, colInterCGirder, curIinterElem.colInterGirder)
                AddTwoCollection(colInterKGirder, colInterDGirder, curIinterElem.colInterGirder)
                If arrRule.Contains("汤圆砖") Then
                    curIinterElem.colInterYZZ = colYZZ
                End If
                If arrRule.Contains("砌体梁垫") Then
                    curIinterElem.colInterYZL = colYZL
                End If
                ' Both brick rules copy into the same colInterYZQ target, which later calls read
                ' as a single collection.
                If arrRule.Contains("砌体私方砖") Then
                    CopyCollection(colYZQ, curIinterElem.colInterYZQ)
                End If
                If arrRule.Contains("砌体耐热墙私方砖") Then
                    CopyCollection(colYZNEQ, curIinterElem.colInterYZQ)
                End If
                If arrRule.Contains("砌体板块") Then
                    curIinterElem.colInterYZB = colYZB
                End If
                ' These three masonry collections are taken whole, yet a non-empty one still
                ' forces the solid-based branch, like the filtered piers above.
                If arrRule.Contains("异型砖灰斗底") Then
                    curIinterElem.colInterYZYTB = colYZYTB
                    If curIinterElem.colInterYZYTB IsNot Nothing AndAlso curIinterElem.colInterYZYTB.Count > 0 Then
                        IsNeedPoleIntersect = True
                    End If
                End If
                If arrRule.Contains("砌体壳体板斜底") Then
                    curIinterElem.colInterYZKTB = colYZKTB
                    If curIinterElem.colInterYZKTB IsNot Nothing AndAlso curIinterElem.colInterYZKTB.Count > 0 Then
                        IsNeedPoleIntersect = True
                    End If
                End If
                If arrRule.Contains("砌体楞台") Then
                    curIinterElem.colInterYZLT = colYZLT
                    If curIinterElem.colInterYZLT IsNot Nothing AndAlso curIinterElem.colInterYZLT.Count > 0 Then
                        IsNeedPoleIntersect = True
                    End If
                End If
            End If
            '获取添加层数
            Dim AddFloor As Integer = 0
            ' AddFloor starts at 0 and is handed to GetAddfloor together with the heights and
            ' PubModule.ZJCCondition. Whatever value it holds afterwards is written into the
            ' characteristic and later multiplies the result under "按添加板层分". The returned text,
            ' plus "层" and a full-width space, is appended to remark.
            calcResult.remark += GetAddfloor(zcHeight, zccgHeightCondition, PubModule.ZJCCondition, cgAddFloorMethod.mode, AddFloor) + "层　"
            ' characteristic is replaced, not appended to. The new value is the incoming
            ' characteristic parameter plus the added-floor count.
            calcResult.characteristic = characteristic + "添加" & CStr(AddFloor) + "层　"
            '状态设置
            Dim tempCollectionBottomRing As New Collection
            '标准段标准板的处理方式
            If isStander AndAlso Not IsNeedPoleIntersect AndAlso Math.Abs(xs - 1) < 0.0001 Then
                Dim colInterHoleJsj As Collection = Nothing
                Dim tempGDCGstr As String = ""
                Dim tempGDCGAreastr As String = ""
                Dim tempSideArea As Double = 0
                ' Board side area is measured only under "电缆井洞". tempSideArea is in square
                ' millimetres and is added after the xs scaling, so it is never multiplied by xs.
                ' The same call fills tempTextStr and tempGDCGAreastr.
                If isNeedSide Then
                    Dim tempTextStr As String = ""
                    tempSideArea = GetBoardSideArea(curEle, curIinterElem.colInterYZL, curIinterElem.colInterGirder, xs, curIinterElem.colInterBoard,
                                                    curIinterElem.colInterPole, curIinterElem.colInterTWall, curIinterElem.colInterHJD, curIinterElem.colInterSlabEdge,
                                                    tempTextStr, tempGDCGAreastr, tempCollectionBottomRing, curIinterElem.colInterYZQ, curIinterElem.colInterYZB, curIinterElem.colInterYZZ)
                    ' The length-times-thickness text appears only when the side area exceeds 1
                    ' square millimetre. len and boardPly are each divided by 1000 for printing.
                    If tempSideArea > 1 Then
                        tempGDCGstr = "(" & CTDbl(len / 1000) & "*" & CTDbl(boardPly / 1000) & "(" & tempTextStr & "))"
                    End If
                End If
                Dim colInterEndGirder As Collection = Nothing
                Dim HoleYZZIntersectArea As Double = 0
                Dim HoleYZLIntersectArea As Double = 0
                Dim HoleYZQIntersectArea As Double = 0
                Dim HoleYZNEQIntersectArea As Double = 0
                Dim HoleYZBIntersectArea As Double = 0
                Dim HoleDGIntersectArea As Double = 0 '洞口斗角扣减面积
                Dim HoleJSJIntersectArea As Double = 0 '洞口角撑扣减面积
                Dim HoleGirderIntersectArea As Double = 0 '洞口梁扣减面积
                Dim HoleTWallIntersectArea As Double = 0 '洞口通层墙垛扣减面积
                Dim HoleHJDIntersectArea As Double = 0 '洞口灰斗底扣减面积
                Dim HolePoleIntersectArea As Double = 0 '洞口柱子扣减面积
                Dim HoleLJYIntersectArea As Double = 0
                Dim HoleSlabEdgeIntersectArea As Double = 0
                Dim holeIntersectStr As String = ""
                Dim holeAreaStr As Double = 0
                Dim holeArea As Double = 0
                ' holeArea comes back in square millimetres, since it is later compared with
                ' mbHoleCondition * 1000 * 1000. colInterHoleJsj and holeIntersectStr are filled
                ' by the same call.
                If isNeedHoleIntersect Then
                    holeIntersectStr = ""
                    Dim holeTempArea As Double = 0
                    holeArea = GetBoardHoleArea(PubModule.m_doc, PubModule.m_app, curEle, mbHoleCondition, CurGraphy, colInterHoleJsj, holeIntersectStr, holeTempArea)
                    ' Despite its name, holeAreaStr is a number: holeTempArea times Ply. It passes
                    ' through CTDbl and back through CDbl, so it carries whatever rounding CTDbl
                    ' applies before it is added back to the total.
                    holeAreaStr = CDbl(CTDbl(holeTempArea * Ply))
                End If
                '与梁相交获取相应参数 按照相交面积计算梁需要的面积 排除相应墙和角撑相交部分
                CalcGirderAndTWallArea(curIinterElem.colInterYZL, curIinterElem.colInterPole, curIinterElem.colInterHJD, curIinterElem.colInterGirder, curIinterElem.colInterTWall, curIinterElem.colInterLJY,
                                       curIinterElem.colInterSlabEdge, colTempParam, colInterDG, isNeedGirder, colInterHoleJsj, xs, colEndCrossGirder,
                                       mbPoleCondition * 1000 * 1000, HoleYZLIntersectArea, HolePoleIntersectArea, HoleHJDIntersectArea, HoleGirderIntersectArea,
                                       HoleTWallIntersectArea, HoleLJYIntersectArea, HoleSlabEdgeIntersectArea, HoleJSJIntersectArea, HoleDGIntersectArea, colInterEndGirder, tempCollectionBottomRing, HoleYZQIntersectArea, curIinterElem.colInterYZQ, HoleYZBIntersectArea, curIinterElem.colInterYZB, HoleYZNEQIntersectArea, HoleYZZIntersectArea, curIinterElem.colInterYZZ)
                ' Girder overlap is dropped when no girder rule applied or the merged girder
                ' collection is empty, whatever CalcGirderAndTWallArea reported.
                If isNeedGirder = False OrElse curIinterElem.colInterGirder.Count = 0 Then
                    HoleGirderIntersectArea = 0
                End If
                Dim colTempExcludeFace As Collection = Nothing '用于在体积法中排除和侧面的重叠面
                ' Hole corner braces and end girders together form the faces that
                ' GetBoardOverAreaByEntity leaves out.
                AddTwoCollection(colInterHoleJsj, colInterEndGirder, colTempExcludeFace)
                ' Hole-side overlaps are added only for a hole above the threshold under "电梯井洞".
                ' GetIntersectModule reports square metres, so each value is scaled up. For
                ' example, an interPoleModule of 0.02 adds 20,000 to HolePoleIntersectArea.
                If isNeedSideHole And holeArea > mbHoleCondition * 1000 * 1000 Then
                    Dim holeMItem As BoardModuleInfo = Nothing
                    holeMItem = GetIntersectModule(curEle, listHoleSideFace, curIinterElem, tempCollectionBottomRing, countItem)
                    HoleYZZIntersectArea += holeMItem.interYZZModule * 1000 * 1000
                    HoleYZLIntersectArea += holeMItem.interYZLModule * 1000 * 1000
                    HoleYZQIntersectArea += holeMItem.interYZQModule * 1000 * 1000
                    HoleYZNEQIntersectArea += holeMItem.interYZNEQModule * 1000 * 1000
                    HoleYZBIntersectArea += holeMItem.interYZBModule * 1000 * 1000
                    HolePoleIntersectArea += holeMItem.interPoleModule * 1000 * 1000
                    HoleHJDIntersectArea += holeMItem.interHJDModule * 1000 * 1000
                    HoleJSJIntersectArea += holeMItem.interJSJModule * 1000 * 1000
                    HoleDGIntersectArea += holeMItem.interDGModule * 1000 * 1000
                    HoleGirderIntersectArea += holeMItem.interGirderModule * 1000 * 1000
                    HoleTWallIntersectArea += holeMItem.interTWallModule * 1000 * 1000
                    HoleLJYIntersectArea += holeMItem.interLJYModule * 1000 * 1000
                    HoleSlabEdgeIntersectArea += holeMItem.interSlabEdgeModule * 1000 * 1000
                End If
                ' Without the hole-side rule, the hole text and the holeAreaStr add-back are
                ' cleared, even though GetBoardHoleArea produced them.
                If isNeedSideHole = False Then
                    holeIntersectStr = ""
                    holeAreaStr = 0
                End If
                If isNeedDG = False Then
                    HoleJSJIntersectArea = 0
                End If
                ' overArea is subtracted in square millimetres with the other deductions. It is
                ' computed even when the result is later taken from a roof or from a Floor's own
                ' area.
                Dim overArea As Double = GetBoardOverAreaByEntity(curEle, CurGraphy, curIinterElem.colInterBoard, colTempExcludeFace, isUltra, zccgHeightCondition, 0, tempCollectionBottomRing) '跨砖板面积
                '覆盖毛板的跨板的面积
                Dim IsAddFace As Boolean = False
                ' Any element that is not a Floor takes its result straight from its geometry.
                ' IsAddFace then skips the deduction formula, so no overlap is subtracted on this
                ' path.
                If TypeOf curEle Is Autodesk.Revit.DB.Floor = False Then
                    IsAddFace = True
                    If TypeOf curEle Is FootPrintRoof OrElse TypeOf curEle Is ExtrusionRoof Then
                        ' Revit reports volume in cubic feet and thickness in feet, so 0.3048
                        ' cubed and 0.3048 convert them. Area is volume over thickness: 10 m³ over
                        ' 0.2 m gives 50 m². Ply is overwritten with the roof thickness and keeps
                        ' that value after this method.
                        Dim tempArea As Double = CType(curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048, Double)
                        Ply = curEle.Parameter(BuiltInParameter.ROOF_ATTR_THICKNESS_PARAM).AsDouble * 0.3048
                        ' IIf evaluates both arguments, but Double division by zero yields
                        ' Infinity rather than an exception. A zero thickness therefore gives a
                        ' result of 0.
                        Dim tempResult As Double = IIf(Ply = 0, 0, tempArea / Ply)
                        calcResult.formula = "屋面面积" & "=屋面体积" & "/板厚=" & CTDbl(tempResult)
                        calcResult.result = tempResult
                    Else
                        ' Only the bottom faces are summed. Square feet become square
                        ' metres through 0.3048 squared.
                        Dim tempSlabArea As Double = 0
                        For Each bottomFace As Face In listBottomFace
                            tempSlabArea += bottomFace.Area * 0.3048 * 0.3048
                        Next
                        calcResult.formula = "底面面积" & "=" & CTDbl(tempSlabArea)
                        calcResult.result = tempSlabArea
                    End If
                End If
                '处理以平板结构模式编辑，突然生成平行板式楼板,遇到相交的楼板时，支付房屋定额底面的情况
                If TypeOf curEle Is Autodesk.Revit.DB.Floor Then
                    ' A Floor in multi-draw mode uses Revit's computed host area, converted from
                    ' square feet to square metres, and also skips the deductions.
                    If IsMultiDraw Then
                        IsAddFace = True
                        Dim tempArea As Double = curEle.Parameter(BuiltInParameter.HOST_AREA_COMPUTED).AsDouble * 0.3048 * 0.3048
                        calcResult.formula = "底面面积" & "=" & CTDbl(tempArea)
                        calcResult.result = tempArea
                    End If
                End If
                ' Only a Floor outside multi-draw reaches the deduction formula. area, holeArea,
                ' overArea and every Hole...IntersectArea are in square millimetres, hence the
                ' division by 1000 twice.
                If Not IsAddFace Then '不需要支付底面面积
                    ' The hole is deducted only above mbHoleCondition square metres. With 0.3 the
                    ' threshold is 300,000 mm², so a 500,000 mm² hole is subtracted and a 200,000
                    ' mm² hole is not.
                    If holeArea > mbHoleCondition * 1000 * 1000 Then
                        ' When xs is effectively 1, the formula ends with the side-area text.
                        ' Otherwise it shows the "* xs" factor followed by tempGDCGAreastr from
                        ' GetBoardSideArea.
                        If Math.Abs(xs - 1) < 0.00001 Then
                            calcResult.formula = "(" & tempAreastr & " - " & CTDbl(holeArea / 1000 / 1000) & " - " & CTDbl(overArea / 1000 / 1000) _
                                     & " - " & CTDbl(HoleYZZIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleYZLIntersectArea / 1000 / 1000) _
                                     & " - " & CTDbl(HoleYZQIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleYZNEQIntersectArea / 1000 / 1000) _
                                     & " - " & CTDbl(HoleYZBIntersectArea / 1000 / 1000) _
                                     & " - " & CTDbl(HoleGirderIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleHJDIntersectArea / 1000 / 1000) _
                                     & " - " & CTDbl(HolePoleIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleTWallIntersectArea / 1000 / 1000) _
                                     & " - " & CTDbl(HoleJSJIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleDGIntersectArea / 1000 / 1000) _
                                     & " - " & CTDbl(HoleLJYIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleSlabEdgeIntersectArea / 1000 / 1000) _
                                     & tempGDCGstr & holeIntersectStr & ")"
                        Else
                            calcResult.formula = "(" & tempAreastr & " - " & CTDbl(holeArea / 1000 / 1000) & " - " & CTDbl(overArea / 1000 / 1000) _
                                     & " - " & CTDbl(HoleYZZIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleYZLIntersectArea / 1000 / 1000) _
                                     & " - " & CTDbl(HoleYZQIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleYZNEQIntersectArea / 1000 / 1000) _
                                     & " - " & CTDbl(HoleYZBIntersectArea / 1000 / 1000) _
                                     & " - " & CTDbl(HoleGirderIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleHJDIntersectArea / 1000 / 1000) _
                                     & " - " & CTDbl(HolePoleIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleTWallIntersectArea / 1000 / 1000) _
                                     & " - " & CTDbl(HoleJSJIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleDGIntersectArea / 1000 / 1000) _
                                     & " - " & CTDbl(HoleLJYIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleSlabEdgeIntersectArea / 1000 / 1000) _
                                     & holeIntersectStr & ") * " _
                                     & CTDbl(xs) & tempGDCGAreastr
                        End If
                        ' Worked case: area 12,000,000, holeArea 500,000, HolePoleIntersectArea
                        ' 40,000, everything else 0, xs 1 and tempSideArea 0 give (12,000,000 −
                        ' 500,000 − 40,000) / 1,000,000 = 11.46. holeAreaStr is added back before
                        ' scaling.
                        calcResult.result = (area - HoleYZZIntersectArea - HoleYZLIntersectArea - HoleYZQIntersectArea - HoleYZNEQIntersectArea - HoleYZBIntersectArea _
                                    - holeArea - HolePoleIntersectArea - HoleGirderIntersectArea - HoleHJDIntersectArea - overArea - HoleTWallIntersectArea _
                                    - HoleJSJIntersectArea - HoleSlabEdgeIntersectArea - HoleDGIntersectArea - HoleLJYIntersectArea + holeAreaStr) * xs / 1000 / 1000 + tempSideArea / 1000 / 1000
                    Else
                        ' Small or absent holes are not subtracted, and holeArea is left out of
                        ' both the text and the sum. All remaining terms match the branch above.
                        If Math.Abs(xs - 1) < 0.00001 Then
                            calcResult.formula = "(" & tempAreastr & " - " & CTDbl(overArea / 1000 / 1000) _
                                 & " - " & CTDbl(HolePoleIntersectArea / 1000 / 1000) _
                                 & " - " & CTDbl(HoleYZZIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleYZLIntersectArea / 1000 / 1000) _
                                 & " - " & CTDbl(HoleYZQIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleYZNEQIntersectArea / 1000 / 1000) _
                                 & " - " & CTDbl(HoleYZBIntersectArea / 1000 / 1000) _
                                 & " - " & CTDbl(HoleGirderIntersectArea / 1000 / 1000) _
                                 & " - " & CTDbl(HoleHJDIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleTWallIntersectArea / 1000 / 1000) _
                                 & " - " & CTDbl(HoleJSJIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleDGIntersectArea / 1000 / 1000) _
                                 & " - " & CTDbl(HoleLJYIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleSlabEdgeIntersectArea / 1000 / 1000) _
                                 & tempGDCGstr & holeIntersectStr & ")"
                        Else
                            calcResult.formula = "(" & tempAreastr & " - " & CTDbl(overArea / 1000 / 1000) _
                                 & " - " & CTDbl(HolePoleIntersectArea / 1000 / 1000) _
                                 & " - " & CTDbl(HoleYZZIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleYZLIntersectArea / 1000 / 1000) _
                                 & " - " & CTDbl(HoleYZQIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleYZNEQIntersectArea / 1000 / 1000) _
                                 & " - " & CTDbl(HoleYZBIntersectArea / 1000 / 1000) _
                                 & " - " & CTDbl(HoleGirderIntersectArea / 1000 / 1000) _
                                 & " - " & CTDbl(HoleHJDIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleTWallIntersectArea / 1000 / 1000) _
                                 & " - " & CTDbl(HoleJSJIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleDGIntersectArea / 1000 / 1000) _
                                 & " - " & CTDbl(HoleLJYIntersectArea / 1000 / 1000) & " - " & CTDbl(HoleSlabEdgeIntersectArea / 1000 / 1000) _
                                 & holeIntersectStr & ") * " _
                                 & CTDbl(xs) & tempGDCGAreastr
                        End If
                        ' Apart from holeAreaStr and tempSideArea, which reach the text only
                        ' through holeIntersectStr and the side-area strings, the terms here match
                        ' the printed formula. Any new deduction must go into both.
                        calcResult.result = (area - HoleYZZIntersectArea - HoleYZLIntersectArea - HoleYZQIntersectArea - HoleYZNEQIntersectArea - HoleYZBIntersectArea _
                              - HolePoleIntersectArea - HoleGirderIntersectArea - HoleHJDIntersectArea - overArea - HoleTWallIntersectArea _
                              - HoleJSJIntersectArea - HoleSlabEdgeIntersectArea - HoleDGIntersectArea - HoleLJYIntersectArea + holeAreaStr) * xs / 1000 / 1000 + tempSideArea / 1000 / 1000
                    End If
                End If
            Else '非标准段，或不规则板(与柱子相交，)按照实体法计算
                ' The solid path measures overlaps on the bottom faces, plus the side faces under
                ' "电缆井洞", against the collections held in curIinterElem.
                Dim listFace As New List(Of Face)
                listFace.AddRange(listBottomFace)
                If isNeedSide Then
                    listFace.AddRange(listSideFace)
                End If
                ' Module values are in square metres. Hole-side modules are measured on curEle
                ' rather than curSolid, and are summed in through the + operator of
                ' BoardModuleInfo.
                Dim boardModuleItem As BoardModuleInfo = GetIntersectModule(curSolid, listFace, curIinterElem, tempCollectionBottomRing, countItem)
                If isNeedSideHole Then
                    boardModuleItem += GetIntersectModule(curEle, listHoleSideFace, curIinterElem, tempCollectionBottomRing, countItem)
                End If
                ' Here the hole module is compared with mbHoleCondition directly in square metres.
                ' With 0.3, a hole overlap of 0.2 is set to 0 and not deducted.
                If boardModuleItem.interHoleModule < mbHoleCondition Then
                    boardModuleItem.interHoleModule = 0
                End If
                ' A standard board reaches this branch only because of a pier-like intersection or
                ' an xs away from 1, so it keeps the scaled mm² area. A non-standard board uses
                ' bottomArea as given.
                If isStander Then
                    If Math.Abs(xs - 1) < 0.00001 Then
                        calcResult.formula = tempAreastr
                    Else
                        calcResult.formula = "(" & tempAreastr & ") * " & CTDbl(xs)
                    End If
                    calcResult.result = area * xs / 1000 / 1000
                Else
                    calcResult.formula = "底面积" & CTDbl(bottomArea)
                    calcResult.result = bottomArea
                End If
                ' sideArea and holeSideArea arrive as strings and are converted with CDbl before
                ' being added.
                If isNeedSide Then
                    calcResult.formula = calcResult.formula & "+侧面积" & CTDbl(sideArea)
                    calcResult.result = calcResult.result + CDbl(sideArea)
                End If
                If isNeedSideHole Then
                    calcResult.formula = calcResult.formula & "+洞口侧面积" & CTDbl(holeSideArea)
                    calcResult.result = calcResult.result + CDbl(holeSideArea)
                End If
                ' The formula lists the same 25 module values that the next statement subtracts,
                ' though in a different order. A new deduction must be added to both.
                calcResult.formula = calcResult.formula & " - " & CTDbl(boardModuleItem.interYZZModule) _
                    & " - " & CTDbl(boardModuleItem.interYZLModule) & " - " & CTDbl(boardModuleItem.interYZQModule) _
                    & " - " & CTDbl(boardModuleItem.interYZNEQModule) & " - " & CTDbl(boardModuleItem.interYZBModule) _
                    & " - " & CTDbl(boardModuleItem.interYZYTBModule) & " - " & CTDbl(boardModuleItem.interYZKTBModule) _
                    & " - " & CTDbl(boardModuleItem.interYZLTModule) & " - " & CTDbl(boardModuleItem.interZMModule) _
                    & " - " & CTDbl(boardModuleItem.interPoleModule) & " - " & CTDbl(boardModuleItem.interMTJModule) _
                    & " - " & CTDbl(boardModuleItem.interDLJCModule) & " - " & CTDbl(boardModuleItem.interZDModule) _
                    & " - " & CTDbl(boardModuleItem.interJCLModule) & " - " & CTDbl(boardModuleItem.interTXJCModule) _
                    & " - " & CTDbl(boardModuleItem.interSBJCModule) & " - " & CTDbl(boardModuleItem.interHJDModule) _
                    & " - " & CTDbl(boardModuleItem.interTWallModule) & " - " & CTDbl(boardModuleItem.interGirderModule) _
                    & " - " & CTDbl(boardModuleItem.interJSJModule) & " - " & CTDbl(boardModuleItem.interDGModule) _
                    & " - " & CTDbl(boardModuleItem.interLJYModule) & " - " & CTDbl(boardModuleItem.interSlabEdgeModule) _
                    & " - " & CTDbl(boardModuleItem.interBoardModule) & " - " & CTDbl(boardModuleItem.interHoleModule)
                calcResult.result -= boardModuleItem.interYZZModule + boardModuleItem.interYZLModule + boardModuleItem.interYZQModule _
                    + boardModuleItem.interYZNEQModule + boardModuleItem.interYZBModule _
                    + boardModuleItem.interYZYTBModule + boardModuleItem.interYZKTBModule + boardModuleItem.interYZLTModule _
                    + boardModuleItem.interZMModule + boardModuleItem.interPoleModule + boardModuleItem.interTXJCModule _
                    + boardModuleItem.interSBJCModule + boardModuleItem.interJCLModule + boardModuleItem.interZDModule _
                    + boardModuleItem.interMTJModule + boardModuleItem.interDLJCModule + boardModuleItem.interHJDModule _
                    + boardModuleItem.interTWallModule + boardModuleItem.interGirderModule + boardModuleItem.interJSJModule _
                    + boardModuleItem.interDGModule + boardModuleItem.interLJYModule + boardModuleItem.interSlabEdgeModule _
                    + boardModuleItem.interBoardModule + boardModuleItem.interHoleModule
            End If
            ' Under "板侧边", the separate slab solid adds its bottom area, plus its side area with
            ' "电缆井洞", and then loses its own overlaps. This runs after either branch, including
            ' the roof and multi-draw results.
            If isNeedSlabEdge Then
                Dim listSiedeFace As New List(Of Face)
                listSiedeFace.AddRange(listSlabBottomFace)
                If isNeedSide Then
                    listSiedeFace.AddRange(listSlabSideFace)
                End If
                ' GetSlabIntersectModule measures on slabSolid. Unlike the board path, no hole
                ' module is deducted here.
                Dim gzbboardModuleItem As BoardModuleInfo = GetSlabIntersectModule(curEle, slabSolid, listSiedeFace, curIinterElem, tempCollectionBottomRing, countItem)
                Dim areaFomulaStr As String = "板底面积" & CTDbl(slabBottomArea)
                ' slabBottomArea and slabSideArea are strings that are converted implicitly when
                ' added to the Double result.
                calcResult.result += slabBottomArea
                If isNeedSide Then
                    areaFomulaStr += "板侧面积：" & CTDbl(slabSideArea)
                    calcResult.result += slabSideArea
                End If
                ' The 24 values printed here are the same set that is subtracted below.
                areaFomulaStr += " - " & CTDbl(gzbboardModuleItem.interYZZModule) _
                   & " - " & CTDbl(gzbboardModuleItem.interYZLModule) & " - " & CTDbl(gzbboardModuleItem.interYZQModule) _
                   & " - " & CTDbl(gzbboardModuleItem.interYZNEQModule) & " - " & CTDbl(gzbboardModuleItem.interYZBModule) _
                   & " - " & CTDbl(gzbboardModuleItem.interYZYTBModule) & " - " & CTDbl(gzbboardModuleItem.interYZKTBModule) _
                   & " - " & CTDbl(gzbboardModuleItem.interYZLTModule) & " - " & CTDbl(gzbboardModuleItem.interZMModule) _
                   & " - " & CTDbl(gzbboardModuleItem.interPoleModule) & " - " & CTDbl(gzbboardModuleItem.interMTJModule) _
                   & " - " & CTDbl(gzbboardModuleItem.interDLJCModule) & " - " & CTDbl(gzbboardModuleItem.interZDModule) _
                   & " - " & CTDbl(gzbboardModuleItem.interJCLModule) & " - " & CTDbl(gzbboardModuleItem.interTXJCModule) _
                   & " - " & CTDbl(gzbboardModuleItem.interSBJCModule) & " - " & CTDbl(gzbboardModuleItem.interHJDModule) _
                   & " - " & CTDbl(gzbboardModuleItem.interTWallModule) & " - " & CTDbl(gzbboardModuleItem.interGirderModule) _
                   & " - " & CTDbl(gzbboardModuleItem.interJSJModule) & " - " & CTDbl(gzbboardModuleItem.interDGModule) _
                   & " - " & CTDbl(gzbboardModuleItem.interLJYModule) & " - " & CTDbl(gzbboardModuleItem.interBoardModule) _
                   & " - " & CTDbl(gzbboardModuleItem.interSlabEdgeModule)
                calcResult.result -= gzbboardModuleItem.interYZZModule + gzbboardModuleItem.interYZLModule + gzbboardModuleItem.interYZQModule _
                    + gzbboardModuleItem.interYZNEQModule + gzbboardModuleItem.interYZBModule _
                    + gzbboardModuleItem.interYZYTBModule + gzbboardModuleItem.interYZKTBModule + gzbboardModuleItem.interYZLTModule _
                    + gzbboardModuleItem.interZMModule + gzbboardModuleItem.interPoleModule + gzbboardModuleItem.interMTJModule _
                    + gzbboardModuleItem.interZDModule + gzbboardModuleItem.interJCLModule + gzbboardModuleItem.interSBJCModule _
                    + gzbboardModuleItem.interTXJCModule + gzbboardModuleItem.interDLJCModule + gzbboardModuleItem.interHJDModule _
                    + gzbboardModuleItem.interTWallModule + gzbboardModuleItem.interGirderModule + gzbboardModuleItem.interJSJModule _
                    + gzbboardModuleItem.interDGModule + gzbboardModuleItem.interLJYModule + gzbboardModuleItem.interBoardModule _
                    + gzbboardModuleItem.interSlabEdgeModule
                ' The slab-edge text is appended in parentheses after the board formula, so the
                ' multiplier below wraps both.
                calcResult.formula += " + (" & areaFomulaStr & ") "
            End If
            ' The split mode multiplies everything computed so far, slab edge included. A result
            ' of 11.46 with AddFloor 3 becomes 34.38, and AddFloor 0 zeroes it.
            If cgSplitMethod.mode = "按添加板层分" Then  '按孔。。分 的添加层数计算包括板本身。。
                calcResult.formula = "(" & calcResult.formula & " ) * " & CStr(AddFloor)
                calcResult.result *= AddFloor
            End If
            ' The check content comes last because it reads tempCollectionBottomRing after every
            ' routine above has used it. GetSideFaceCheckContent receives the same two rule flags
            ' that chose the side and hole-side faces.
            GetDedectionsCheckContent(listBottomFace, tempCollectionBottomRing, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
            GetSideFaceCheckContent(isNeedSide, isNeedSideHole, listSideFace, listHoleSideFace, calcResult)
        End If
    End Sub

End Class
