' Computes the formwork quantity of one board element for a support (zc) height above the
' configured limit, or for a lower height when the ply exceeds its limit. The rule codes in
' arrRule decide which neighbouring member collections are gathered into a BoardInterElem. A
' standard board with no disqualifying intersections and a coefficient of 1 takes a simplified
' path: deduction areas are accumulated in mm², subtracted from the element area and converted to
' m². Every other board takes a general path that intersects its bottom, side and hole-side faces
' with those members. Both paths may add the slab-edge part, then multiply by the height in metres
' and attach check content.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports CadLib.CommonCls
Imports CptLib.CalcMethod
Imports CptLib.RevitCommonApi
Imports ElevationLib
Imports CPTCalc.PubModule
Imports CPTCalc.Common
Partial Public Class BoardClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Writes the formula text and numeric result into calcResult, which is passed ByRef. Reads
    ''' shared class state: curEle, Ply, boardPly, m_doc, m_app, CurGraphy and the model-wide member
    ''' collections. The sideArea, holeSideArea, slabBottomArea and slabSideArea parameters arrive
    ''' as strings and are added to doubles through VB's implicit conversion, so they must hold
    ''' numeric text or an InvalidCastException is thrown. When the entry gate fails, calcResult is
    ''' left untouched.
    ''' </summary>
    Public Sub CalcBoardGDMBZC(curSolid As Solid, holeSolid As Solid, area As Double, ByVal tempAreastr As String,
                              len As Double, isStander As Boolean, xs As Double, IsMultiDraw As Boolean, bottomArea As Double,
                              listBottomFace As List(Of Face), ByVal sideArea As String, listSideFace As List(Of Face), ByVal holeSideArea As String,
                              listHoleSideFace As List(Of Face), slabSolid As Solid, ByVal slabBottomArea As String, listSlabBottomFace As List(Of Face),
                              ByVal slabSideArea As String, listSlabSideFace As List(Of Face), ByVal zcHeight As Double,
                              ByVal arrRule As ArrayList, colEndCrossGirder As Collection, colJSJParam As Collection,
                              colJSJHoleParam As Collection, colDGParam As Collection, mbPoleCondition As Double, mbHoleCondition As Double,
                              zcHeightCondition As Double, ByVal PlyCondition As Double, cgAreaMethod As CptLib.CalcMethod, ByRef calcResult As CptLib.CalcResult,
                              countItem As String)
        ' Entry gate. A height exactly equal to zcHeightCondition passes neither side, so nothing
        ' is computed. For example, with a limit of 3600, a height of 3600 is skipped whatever the
        ' ply is, while 3000 passes only if Ply > PlyCondition. Both sides of Or are always
        ' evaluated.
        If zcHeight > zcHeightCondition Or (zcHeight < zcHeightCondition And Ply > PlyCondition) Then
            ' Collects the neighbouring member collections that later deduction calls subtract.
            ' Fields whose rule code is absent stay unset.
            Dim interElem As New BoardInterElem
            ' Set when any member type that the simplified algorithm cannot handle is present,
            ' which forces the general face-intersection path below.
            Dim bIsnotStander As Boolean = False
            Dim colGKPole As Collection = Nothing
            Dim colGQPole As Collection = Nothing
            Dim colInterLGirder As Collection = Nothing
            Dim colInterCGirder As Collection = Nothing
            Dim colInterKGirder As Collection = Nothing
            Dim colInterDGirder As Collection = Nothing
            Dim bCalcJSJ As Boolean = False
            ' Starts with the hole-side angle-steel parameters and is replaced by colJSJParam only
            ' when rule 01-02-53 is in arrRule.
            Dim colInterJSJParam As Collection = colJSJHoleParam
            Dim colInterDGParam As Collection = Nothing
            Dim bCalcHole As Boolean = False
            Dim bCalcArea As Boolean = False
            Dim bCalcSide As Boolean = False
            Dim bCalcGirder As Boolean = False
            Dim bCalcSlabEdge As Boolean = False
            ' With no rules, or a Nothing rule list, nothing is gathered, bIsnotStander stays
            ' False and no deduction flags are set.
            If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
                If arrRule.Contains(LTP("01-02-55")) Then  '柱
                    colGKPole = colKPole
                End If
                If arrRule.Contains(LTP("01-02-61")) Then  '柱帽
                    colGQPole = colQPole
                End If
                If arrRule.Contains(LTP("01-03-13")) Then '构造柱
                    ' For this type and the next several, FilterIntersectElement narrows the model
                    ' collection to members that actually meet curEle. Only a non-empty result
                    ' marks the board as non-standard.
                    interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If Not interElem.colInterZD Is Nothing AndAlso interElem.colInterZD.Count > 0 Then
                        bIsnotStander = True
                    End If
                End If
                If arrRule.Contains(LTP("01-03-19")) Then  '门垛墙
                    interElem.colInterMTJ = FilterIntersectElement(curEle, colMTJ, True)
                    If Not interElem.colInterMTJ Is Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                        bIsnotStander = True
                    End If
                End If
                If arrRule.Contains(LTP("01-04-05")) Then  '吊筋
                    interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If Not interElem.colInterJCL Is Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                        bIsnotStander = True
                    End If
                End If
                If arrRule.Contains(LTP("01-04-07")) OrElse arrRule.Contains(LTP("01-04-09")) Then '圈梁 
                    interElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                    If Not interElem.colInterTXJC Is Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                        bIsnotStander = True
                    End If
                End If
                If arrRule.Contains(LTP("06-03-13")) Then '受边构件
                    interElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                    If Not interElem.colInterSBJC Is Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                        bIsnotStander = True
                    End If
                End If
                If arrRule.Contains(LTP("01-04-11")) OrElse arrRule.Contains(LTP("01-04-13")) Then '导梁
                    interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If Not interElem.colInterDLJC Is Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                        bIsnotStander = True
                    End If
                End If
                If arrRule.Contains(LTP("06-03-13")) Then '暂模
                    interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If Not interElem.colInterZM Is Nothing AndAlso interElem.colInterZM.Count > 0 Then
                        bIsnotStander = True
                    End If
                End If
                If arrRule.Contains(LTP("06-06-02")) Then  '后浇带
                    ' Unlike the filtered types above, this and several later assignments pass the
                    ' whole model collection, leaving intersection testing to the area routines
                    ' that consume it.
                    interElem.colInterHJD = colHJD
                End If
                If arrRule.Contains(LTP("01-02-03")) Then  '板
                    interElem.colInterBoard = colFloor
                    interElem.colInterBoard1 = colCrossBoard1
                    interElem.colInterBoard2 = colCrossBoard2
                End If
                If arrRule.Contains(LTP("05-01-01")) Then  '开洞
                    bCalcHole = True
                    ' The hole solid is handed to the intersection routines only when hole
                    ' deduction is enabled. bCalcHole also controls whether holeArea survives
                    ' further down.
                    interElem.holeSolid = holeSolid
                End If
                If arrRule.Contains(LTP("01-01-02")) Then  '墙
                    interElem.colInterTWall = colTwall
                End If
                If arrRule.Contains(LTP("01-02-49")) Then  '梁
                    colInterLGirder = colLGirder
                    ' Any of the four girder rules enables girder deduction. Their collections are
                    ' merged into one colInterGirder further down.
                    bCalcGirder = True
                End If
                If arrRule.Contains(LTP("04-01-01")) Then  '边梁
                    colInterCGirder = colCGirder
                    bCalcGirder = True
                End If
                If arrRule.Contains(LTP("04-01-02")) Then  '框架梁
                    colInterKGirder = colKGirder
                    bCalcGirder = True
                End If
                If arrRule.Contains(LTP("04-01-03")) Then  '连梁
                    colInterDGirder = colDGirder
                    bCalcGirder = True
                End If
                If arrRule.Contains(LTP("06-01-01")) Then  '悬挑板板面
                    ' bCalcArea enables the hole-side faces, the hole text and the added-back hole
                    ' edge area. bCalcSide enables the side faces and the side/board-edge area.
                    bCalcArea = True
                End If
                If arrRule.Contains(LTP("06-01-02")) Then  '悬挑板板底
                    bCalcSide = True
                End If
                If arrRule.Contains(LTP("07-01-04")) Then '板底面积洞边
                    interElem.colInterLJY = colLJY
                End If
                If arrRule.Contains(LTP("01-02-53")) Then  '砼角钢
                    bCalcJSJ = True
                    colInterJSJParam = colJSJParam
                    interElem.colInterJsj = colJSJ
                End If
                If arrRule.Contains(LTP("01-02-63")) Then  '砼雨篷
                    colInterDGParam = colDGParam
                    interElem.colInterDG = colDG
                End If
                If arrRule.Contains(LTP("06-01-03")) Then  '板边
                    bCalcSlabEdge = True
                    interElem.colInterSlabEdge = colSlabEdge1
                    interElem.colInterSlabEdge2 = colSlabEdge2
                    interElem.colInterSlabEdge3 = colSlabEdge3
                End If
                ' The merges come after all rule checks, so every girder kind selected above ends
                ' up in interElem.colInterGirder. Column and column-cap collections merge likewise
                ' into colInterPole.
                AddTwoCollection(colGKPole, colGQPole, interElem.colInterPole)
                AddTwoCollection(colInterLGirder, colInterCGirder, interElem.colInterGirder)
                AddTwoCollection(colInterKGirder, colInterDGirder, interElem.colInterGirder)
                If arrRule.Contains(LTP("04-01-08")) Then  '圆柱
                    interElem.colInterYZZ = colYZZ
                End If
                If arrRule.Contains(LTP("04-01-09")) Then  '异形柱
                    interElem.colInterYZL = colYZL
                End If
                If arrRule.Contains(LTP("04-02-01")) Then  '圆管 
                    ' Round-tube and flat-steel members are copied into the same colInterYZQ
                    ' collection, so they are deducted together by the routines that read it.
                    CopyCollection(colYZQ, interElem.colInterYZQ)
                End If
                If arrRule.Contains(LTP("04-02-02")) Then  '扁钢
                    CopyCollection(colYZNEQ, interElem.colInterYZQ)
                End If
                If arrRule.Contains(LTP("04-03-01")) Then  '钢板 
                    interElem.colInterYZB = colYZB
                End If
                If arrRule.Contains(LTP("04-04-01")) Then  '圆柱托板
                    interElem.colInterYZYTB = colYZYTB
                    ' These three capital types are tested on the unfiltered model collection. Any
                    ' such member in the collection, intersecting or not, switches the board to
                    ' the general path.
                    If Not interElem.colInterYZYTB Is Nothing AndAlso interElem.colInterYZYTB.Count > 0 Then
                        bIsnotStander = True
                    End If
                End If
                If arrRule.Contains(LTP("04-04-02")) Then  '矩形柱托板
                    interElem.colInterYZKTB = colYZKTB
                    If Not interElem.colInterYZKTB Is Nothing AndAlso interElem.colInterYZKTB.Count > 0 Then
                        bIsnotStander = True
                    End If
                End If
                If arrRule.Contains(LTP("04-04-03")) Then  '异形柱托板
                    interElem.colInterYZLT = colYZLT
                    If Not interElem.colInterYZLT Is Nothing AndAlso interElem.colInterYZLT.Count > 0 Then
                        bIsnotStander = True
                    End If
                End If
            End If
            ' Starts empty and is filled by GetBoardSideArea, CalcGirderAndTWallArea and
            ' GetIntersectModule with girders crossing the board. It is later passed to the
            ' check-content routines.
            Dim colGCrossGirder As Collection = New Collection    '与板相交的相同板面筋的梁
            ' Simplified path. The coefficient must be within 0.0001 of 1. A board that is
            ' standard and unintersected but has xs = 1.2 still goes to the general path.
            If isStander = True AndAlso bIsnotStander = False AndAlso Math.Abs(xs - 1) < 0.0001 Then   '不相交时可采用简化算法;不与折板、圆弧板相交
                Dim colCrossHole As Collection = Nothing
                Dim strBoardTopParam As String = ""
                Dim strSideFaceParam As String = ""
                Dim boardTopArea As Double = 0
                If bCalcSide = True Then
                    '板边
                    Dim strSlabEdgeParam As String = ""
                    ' Returns the side area in mm² and fills strSlabEdgeParam and strSideFaceParam
                    ' for the formula text. That area is added after the coefficient
                    ' multiplication at the end of the simplified branch.
                    boardTopArea = GetBoardSideArea(curEle, interElem.colInterYZL, interElem.colInterGirder, xs, interElem.colInterBoard, interElem.colInterPole, interElem.colInterTWall,
                                                 interElem.colInterHJD, interElem.colInterSlabEdge, strSlabEdgeParam, strSideFaceParam, colGCrossGirder, interElem.colInterYZQ, interElem.colInterYZB, interElem.colInterYZZ)
                    ' The board-edge text is appended only when more than 1 mm² of side area was
                    ' found. Otherwise strBoardTopParam stays empty.
                    If boardTopArea > 1 Then
                        strBoardTopParam = "扣板厚:" + CTDbl(len / 1000) + "x" + CTDbl(boardPly / 1000) + "-" + strSlabEdgeParam + ")"
                    End If
                End If
                Dim colCrossBoard As Collection = Nothing
                Dim holeArea As Double = 0
                Dim yzzModuleArea As Double = 0
                Dim yzLModuleArea As Double = 0
                Dim yzqModuleArea As Double = 0
                Dim yzneqModuleArea As Double = 0
                Dim yzbModuleArea As Double = 0
                Dim strHole As String = ""
                Dim holeMbArea As Double
                Dim holeMbLen As Double
                If bCalcHole = True Then
                    '开洞
                    strHole = ""
                    holeMbLen = 0
                    ' Gives the hole area in mm². The hole collection it yields is later used by
                    ' the girder/wall deduction and merged into holeColl. holeMbLen is the
                    ' formwork edge length of qualifying holes.
                    holeArea = GetBoardHoleArea(m_doc, m_app, curEle, mbHoleCondition, CurGraphy, colCrossHole, strHole, holeMbLen)
                    ' The hole edge formwork area is edge length times ply. It is added back into
                    ' the result below rather than deducted.
                    holeMbArea = CTDbl(holeMbLen * Ply)
                End If
                '计算梁宽+计算梁与内墙、柱、板的扣减
                Dim girderModuleArea As Double = 0
                Dim poleModuleArea As Double = 0
                Dim hjdModuleArea As Double = 0
                Dim tWallModuleArea As Double = 0
                Dim jsjModuleArea As Double = 0
                Dim dgModuleArea As Double = 0
                Dim ljyModuleArea As Double = 0
                Dim slabEdgeModuleArea As Double = 0
                ' Accumulates every deduction area in mm² into the ByRef variables listed. The
                ' column threshold is given in m² and scaled by 1,000,000 here, so 0.3 becomes
                ' 300000 mm².
                CalcGirderAndTWallArea(interElem.colInterYZL, interElem.colInterPole, interElem.colInterHJD, interElem.colInterGirder, interElem.colInterTWall, interElem.colInterLJY, interElem.colInterSlabEdge,
                            colInterJSJParam, colInterDGParam, bCalcGirder, colCrossHole, xs, colEndCrossGirder, mbPoleCondition * 1000 * 1000, yzLModuleArea,
                            poleModuleArea, hjdModuleArea, girderModuleArea, tWallModuleArea, ljyModuleArea, slabEdgeModuleArea, jsjModuleArea, dgModuleArea,
                            colCrossBoard, colGCrossGirder, yzqModuleArea, interElem.colInterYZQ, yzbModuleArea, interElem.colInterYZB, yzneqModuleArea,
                            yzzModuleArea, interElem.colInterYZZ)
                ' A girder deduction computed while girder rules are off, or with no girders
                ' gathered, is discarded. OrElse means the count is read only when bCalcGirder is
                ' True.
                If bCalcGirder = False OrElse interElem.colInterGirder.Count = 0 Then
                    girderModuleArea = 0
                End If
                Dim holeColl As Collection = Nothing
                ' Holes and crossing boards are merged so that GetBoardOverAreaByEntity does not
                ' count their footprint again as overlap.
                AddTwoCollection(colCrossHole, colCrossBoard, holeColl)
                ' GetIntersectModule returns m² values. Each is scaled by 1,000,000 to match the
                ' mm² accumulators it is added to. The block runs only when the hole area exceeds
                ' the hole threshold, also converted from m².
                If bCalcArea And holeArea > mbHoleCondition * 1000 * 1000 Then   '开洞Area参与计算的时候，在calcModuleArea方法中，
                    Dim calcModule As BoardModuleInfo = Nothing  '开洞与柱子、梁、内墙的扣减面积不加入模数。开洞算法处理即取最大内切矩形减去跟坡道产生立模的开洞，
                    calcModule = GetIntersectModule(curEle, listHoleSideFace, interElem, colGCrossGirder, countItem)
                    '出了最大内切矩形之后的面积处理，列为后续单独算法处理，和截面尺寸不一样暂时不处理。
                    yzzModuleArea += calcModule.interYZZModule * 1000 * 1000  '柱子
                    yzLModuleArea += calcModule.interYZLModule * 1000 * 1000
                    yzqModuleArea += calcModule.interYZQModule * 1000 * 1000
                    yzneqModuleArea += calcModule.interYZNEQModule * 1000 * 1000
                    yzbModuleArea += calcModule.interYZBModule * 1000 * 1000  '钢板
                    poleModuleArea += calcModule.interPoleModule * 1000 * 1000  '砼柱
                    hjdModuleArea += calcModule.interHJDModule * 1000 * 1000  '后浇带
                    jsjModuleArea += calcModule.interJSJModule * 1000 * 1000  '砼角钢
                    dgModuleArea += calcModule.interDGModule * 1000 * 1000  '砼雨篷
                    girderModuleArea += calcModule.interGirderModule * 1000 * 1000  '梁宽
                    tWallModuleArea += calcModule.interTWallModule * 1000 * 1000  '内墙
                    ljyModuleArea += calcModule.interLJYModule * 1000 * 1000
                    slabEdgeModuleArea += calcModule.interSlabEdgeModule * 1000 * 1000
                End If
                ' When hole-side faces are not counted, both the hole text and the added-back edge
                ' area are dropped, so holeMbArea contributes nothing at the end of the simplified
                ' branch.
                If bCalcArea = False Then
                    strHole = ""
                    holeMbArea = 0
                End If
                '砼角钢
                If bCalcJSJ = False Then
                    ' Without the angle-steel rule, its intersection area is moved into holeArea
                    ' instead of being a separate deduction. This must run before the bCalcHole
                    ' check below, which can then still zero it.
                    holeArea += jsjModuleArea
                    jsjModuleArea = 0
                End If
                If bCalcHole = False Then
                    holeArea = 0
                End If
                ' Overlap area in mm² with other boards. It is always subtracted in the formulas
                ' below.
                Dim boardOverArea As Double = GetBoardOverAreaByEntity(curEle, CurGraphy, interElem.colInterBoard, holeColl, False, 0, 0, colGCrossGirder)
                ' Re-evaluates the same height/ply test as the method entry before choosing the
                ' result form.
                If zcHeight > zcHeightCondition Or (zcHeight < zcHeightCondition And Ply > PlyCondition) Then
                    ' Only Floor elements fall through this chain. Roof elements and any other
                    ' element type compute a simple value, write check content and leave the
                    ' method without the height multiplication at the end.
                    If TypeOf curEle Is Floor Then
                    ElseIf TypeOf curEle Is FootPrintRoof OrElse TypeOf curEle Is ExtrusionRoof Then
                        ' Revit volume is in cubic feet. Multiplying by 0.3048 three times gives
                        ' m³.
                        Dim tArea As Double = (curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048)
                        ' The value read by that built-in parameter id is converted from feet to
                        ' metres and overwrites the shared Ply field.
                        Ply = (curEle.Parameter(CType(-1001601, BuiltInParameter)).AsDouble * 0.3048)
                        ' Area is derived as volume divided by thickness. For example, 1.2 m³ over
                        ' 0.12 m gives 10. A zero thickness yields 0 instead of a division result.
                        Dim temp As Double = IIf(Ply = 0, 0, tArea / Ply)
                        calcResult.formula = "体积:" + CTDbl(temp)
                        calcResult.result = temp
                        GetDedectionsCheckContent(curEle, colGCrossGirder, MemoryProperDataClass.CurType, countItem, calcResult)
                        Exit Sub
                    Else
                        ' For non-floor, non-roof elements, the surface area of the extracted
                        ' solid is converted from ft² to m² and used directly.
                        Dim temp As Double = CalcGeometry3D.ExtraSolid(curEle).SurfaceArea() * 0.3048 * 0.3048
                        calcResult.formula = "体积:" + CTDbl(temp)
                        calcResult.result = temp
                        GetDedectionsCheckContent(curEle, colGCrossGirder, MemoryProperDataClass.CurType, countItem, calcResult)
                        Exit Sub
                    End If
                    If TypeOf curEle Is Floor Then
                        If IsMultiDraw = True Then
                            ' A floor drawn in several pieces uses Revit's computed host area
                            ' converted to m² and skips all deductions and the height factor.
                            Dim temp As Double = (curEle.Parameter(BuiltInParameter.HOST_AREA_COMPUTED).AsDouble * 0.3048 * 0.3048)
                            calcResult.formula = "体积:" + CTDbl(temp)
                            calcResult.result = temp
                            GetDedectionsCheckContent(curEle, colGCrossGirder, MemoryProperDataClass.CurType, countItem, calcResult)
                            Exit Sub
                        End If
                    End If
                    ' The hole term appears in the text and the subtraction only when the hole
                    ' area exceeds the threshold. Otherwise the else branch omits it even if it is
                    ' non-zero.
                    If holeArea > mbHoleCondition * 1000 * 1000 Then  '开洞Area参与计算的时候，在calcModuleArea方法中，
                        ' Because the path was entered with a 0.0001 tolerance and this test uses
                        ' 0.00001, the coefficient form of the text appears only when xs differs
                        ' from 1 by between those two amounts.
                        If Math.Abs(xs - 1) < 0.00001 Then
                            calcResult.formula = "(面积:" + tempAreastr + "-" + CTDbl(holeArea / 1000 / 1000) + "-" + CTDbl(boardOverArea / 1000 / 1000) +
                                    "-" + CTDbl(yzzModuleArea / 1000 / 1000) + "-" + CTDbl(yzLModuleArea / 1000 / 1000) + "-" + CTDbl(yzqModuleArea / 1000 / 1000) + "-" + CTDbl(yzneqModuleArea / 1000 / 1000) + "-" + CTDbl(yzbModuleArea / 1000 / 1000) + "-" +
                                    CTDbl(girderModuleArea / 1000 / 1000) + "-" + CTDbl(hjdModuleArea / 1000 / 1000) + "-" + CTDbl(poleModuleArea / 1000 / 1000) + "-" + CTDbl(tWallModuleArea / 1000 / 1000) + "-" +
                                    CTDbl(jsjModuleArea / 1000 / 1000) + "-" + CTDbl(dgModuleArea / 1000 / 1000) + "-" + CTDbl(ljyModuleArea / 1000 / 1000) + "-" + CTDbl(slabEdgeModuleArea / 1000 / 1000) +
                                    strBoardTopParam + strHole
                        Else
                            calcResult.formula = "(面积:" + tempAreastr + "-" + CTDbl(holeArea / 1000 / 1000) + "-" + CTDbl(boardOverArea / 1000 / 1000) +
                                    "-" + CTDbl(yzzModuleArea / 1000 / 1000) + "-" + CTDbl(yzLModuleArea / 1000 / 1000) + "-" + CTDbl(yzqModuleArea / 1000 / 1000) + "-" + CTDbl(yzneqModuleArea / 1000 / 1000) + "-" + CTDbl(yzbModuleArea / 1000 / 1000) + "-" +
                                    CTDbl(girderModuleArea / 1000 / 1000) + "-" + CTDbl(hjdModuleArea / 1000 / 1000) + "-" + CTDbl(poleModuleArea / 1000 / 1000) + "-" + CTDbl(tWallModuleArea / 1000 / 1000) + "-" +
                                    CTDbl(jsjModuleArea / 1000 / 1000) + "-" + CTDbl(dgModuleArea / 1000 / 1000) + "-" + CTDbl(ljyModuleArea / 1000 / 1000) + "-" + CTDbl(slabEdgeModuleArea / 1000 / 1000) +
                                    strHole + "*" + CTDbl(xs) + strSideFaceParam
                        End If
                        ' All terms are in mm². Example: area 20,000,000, girder 1,000,000, other
                        ' terms 0, holeMbArea 0, xs 1 and boardTopArea 500,000 give 19,000,000 × 1
                        ' / 1e6 + 0.5 = 19.5 m².
                        calcResult.result = (area - yzzModuleArea - yzLModuleArea - yzqModuleArea - yzneqModuleArea - yzbModuleArea - holeArea - poleModuleArea - girderModuleArea - hjdModuleArea -
                                             boardOverArea - tWallModuleArea - jsjModuleArea - slabEdgeModuleArea - dgModuleArea - ljyModuleArea + holeMbArea) * xs / 1000 / 1000 + boardTopArea / 1000 / 1000
                    Else
                        If Math.Abs(xs - 1) < 0.00001 Then
                            calcResult.formula = "(面积:" + tempAreastr + "-" + CTDbl(boardOverArea / 1000 / 1000) + "-" + CTDbl(poleModuleArea / 1000 / 1000) +
                                    "-" + CTDbl(yzzModuleArea / 1000 / 1000) + "-" + CTDbl(yzLModuleArea / 1000 / 1000) + "-" + CTDbl(yzqModuleArea / 1000 / 1000) + "-" + CTDbl(yzneqModuleArea / 1000 / 1000) + "-" + CTDbl(yzbModuleArea / 1000 / 1000) + "-" +
                                    CTDbl(girderModuleArea / 1000 / 1000) + "-" + CTDbl(hjdModuleArea / 1000 / 1000) + "-" + CTDbl(tWallModuleArea / 1000 / 1000) + "-" +
                                    CTDbl(jsjModuleArea / 1000 / 1000) + "-" + CTDbl(dgModuleArea / 1000 / 1000) + "-" + CTDbl(ljyModuleArea / 1000 / 1000) + "-" + CTDbl(slabEdgeModuleArea / 1000 / 1000) +
                                    strBoardTopParam + strHole
                        Else
                            calcResult.formula = "(面积:" + tempAreastr + "-" + CTDbl(boardOverArea / 1000 / 1000) + "-" + CTDbl(poleModuleArea / 1000 / 1000) +
                                    "-" + CTDbl(yzzModuleArea / 1000 / 1000) + "-" + CTDbl(yzLModuleArea / 1000 / 1000) + "-" + CTDbl(yzqModuleArea / 1000 / 1000) + "-" + CTDbl(yzneqModuleArea / 1000 / 1000) + "-" + CTDbl(yzbModuleArea / 1000 / 1000) + "-" +
                                    CTDbl(girderModuleArea / 1000 / 1000) + "-" + CTDbl(hjdModuleArea / 1000 / 1000) + "-" + CTDbl(tWallModuleArea / 1000 / 1000) + "-" +
                                    CTDbl(jsjModuleArea / 1000 / 1000) + "-" + CTDbl(dgModuleArea / 1000 / 1000) + "-" + CTDbl(ljyModuleArea / 1000 / 1000) + "-" + CTDbl(slabEdgeModuleArea / 1000 / 1000) +
                                    strHole + "*" + CTDbl(xs) + strSideFaceParam
                        End If
                        ' Same sum as above without holeArea, since it did not pass the threshold.
                        calcResult.result = (area - yzzModuleArea - yzLModuleArea - yzqModuleArea - yzneqModuleArea - yzbModuleArea - poleModuleArea - girderModuleArea - hjdModuleArea -
                                             boardOverArea - tWallModuleArea - jsjModuleArea - slabEdgeModuleArea - dgModuleArea - ljyModuleArea + holeMbArea) * xs / 1000 / 1000 + boardTopArea / 1000 / 1000
                    End If
                End If
            Else
                ' General path. Bottom faces, plus side faces when side area is counted, are
                ' intersected with the gathered members to find the deductions.
                Dim tempList As New List(Of Face)
                tempList.AddRange(listBottomFace)
                If bCalcSide = True Then
                    tempList.AddRange(listSideFace)
                End If
                Dim calcModule As BoardModuleInfo = GetIntersectModule(curSolid, tempList, interElem, colGCrossGirder, countItem)
                If bCalcArea = True Then
                    ' Hole-side intersections are combined into the same BoardModuleInfo with its
                    ' + operator, so each member type's deduction covers both face sets.
                    calcModule += GetIntersectModule(curEle, listHoleSideFace, interElem, colGCrossGirder, countItem)
                End If
                ' Here the hole threshold is compared directly to the module value without the
                ' 1,000,000 scaling used in the simplified path.
                If calcModule.interHoleModule < mbHoleCondition Then
                    calcModule.interHoleModule = 0
                End If
                If isStander Then
                    If Math.Abs(xs - 1) < 0.00001 Then
                        calcResult.formula = "(面积:" + tempAreastr
                    Else
                        calcResult.formula = "(面积:" + tempAreastr + "*" + CTDbl(xs)
                    End If
                    ' A standard board uses the element area in mm² times the coefficient,
                    ' converted to m². A non-standard board uses the bottom-face area passed in,
                    ' without the coefficient.
                    calcResult.result = area * xs / 1000 / 1000
                Else
                    calcResult.formula = "(面积:" + CTDbl(bottomArea)
                    calcResult.result = bottomArea
                End If
                If bCalcSide = True Then
                    calcResult.formula += "-侧面:" + CTDbl(sideArea)
                    ' Side area is added to the base area before deductions, mirroring the faces
                    ' included in tempList.
                    calcResult.result += sideArea
                End If

                If bCalcArea = True Then
                    calcResult.formula += "-洞边:" + CTDbl(holeSideArea)
                    ' Hole-side area is added only under the same flag that included the hole-side
                    ' faces in the intersection.
                    calcResult.result += holeSideArea
                End If

                ' The formula text and the subtraction on the next line must list the same 25
                ' module terms; a new member type has to be added to both.
                calcResult.formula += "-" + CTDbl(calcModule.interYZZModule) + "-" + CTDbl(calcModule.interYZLModule) +
                        "-" + CTDbl(calcModule.interYZQModule) + "-" + CTDbl(calcModule.interYZNEQModule) + "-" + CTDbl(calcModule.interYZBModule) + "-" + CTDbl(calcModule.interYZYTBModule) + "-" + CTDbl(calcModule.interYZKTBModule) + "-" + CTDbl(calcModule.interYZLTModule) + "-" + CTDbl(calcModule.interZMModule) + "-" + CTDbl(calcModule.interPoleModule) +
                        "-" + CTDbl(calcModule.interMTJModule) + "-" + CTDbl(calcModule.interDLJCModule) + "-" + CTDbl(calcModule.interZDModule) + "-" + CTDbl(calcModule.interJCLModule) + "-" + CTDbl(calcModule.interTXJCModule) + "-" + CTDbl(calcModule.interSBJCModule) + "-" + CTDbl(calcModule.interHJDModule) + "-" + CTDbl(calcModule.interTWallModule) + "-" + CTDbl(calcModule.interGirderModule) + "-" + CTDbl(calcModule.interJSJModule) + "-" + CTDbl(calcModule.interDGModule) + "-" + CTDbl(calcModule.interLJYModule) + "-" + CTDbl(calcModule.interSlabEdgeModule) + "-" + CTDbl(calcModule.interBoardModule) + "-" + CTDbl(calcModule.interHoleModule)
                ' The sum lists the terms in a different order from the text. Only the set of
                ' terms must match.
                calcResult.result -= (calcModule.interYZZModule + calcModule.interYZLModule + calcModule.interYZQModule + calcModule.interYZNEQModule + calcModule.interYZBModule + calcModule.interYZYTBModule + calcModule.interYZKTBModule + calcModule.interYZLTModule + calcModule.interZMModule + calcModule.interPoleModule +
                                      calcModule.interTXJCModule + calcModule.interSBJCModule + calcModule.interJCLModule + calcModule.interZDModule +
                                      calcModule.interMTJModule + calcModule.interDLJCModule + calcModule.interHJDModule + calcModule.interTWallModule + calcModule.interGirderModule + calcModule.interJSJModule +
                                      calcModule.interDGModule + calcModule.interLJYModule + calcModule.interSlabEdgeModule + calcModule.interBoardModule + calcModule.interHoleModule)
            End If
            ' Runs after either path. It adds the slab-edge bottom area, and side area when
            ' enabled, then subtracts that slab's own intersection module. The hole module is not
            ' part of this subtraction.
            If bCalcSlabEdge Then
                Dim tempListEdge As New List(Of Face)
                tempListEdge.AddRange(listSlabBottomFace)
                If bCalcSide = True Then
                    tempListEdge.AddRange(listSlabSideFace)
                End If
                ' Uses the slab-edge face lists gathered from the caller, together with the same
                ' interElem, so the same member types are deducted from the slab edge as from the
                ' board.
                Dim calcModule As BoardModuleInfo = GetSlabIntersectModule(curEle, slabSolid, tempListEdge, interElem, colGCrossGirder, countItem)
                Dim strSlabBottom As String = "面积:" + CTDbl(slabBottomArea)
                calcResult.result += slabBottomArea
                If bCalcSide = True Then '面。外边(侧面)
                    strSlabBottom += "+" + CTDbl(slabSideArea)
                    calcResult.result += slabSideArea
                End If
                strSlabBottom += "-" + CTDbl(calcModule.interYZZModule) + "-" + CTDbl(calcModule.interYZLModule) +
                  "-" + CTDbl(calcModule.interYZQModule) + "-" + CTDbl(calcModule.interYZNEQModule) + "-" + CTDbl(calcModule.interYZBModule) + "-" + CTDbl(calcModule.interYZYTBModule) + "-" + CTDbl(calcModule.interYZKTBModule) + "-" + CTDbl(calcModule.interYZLTModule) + "-" + CTDbl(calcModule.interZMModule) + "-" + CTDbl(calcModule.interPoleModule) +
                        "-" + CTDbl(calcModule.interMTJModule) +
                            "-" + CTDbl(calcModule.interDLJCModule) + "-" + CTDbl(calcModule.interZDModule) +
                       "-" + CTDbl(calcModule.interJCLModule) + "-" + CTDbl(calcModule.interTXJCModule) +
                       "-" + CTDbl(calcModule.interSBJCModule) + "-" + CTDbl(calcModule.interHJDModule) +
                       "-" + CTDbl(calcModule.interTWallModule) + "-" + CTDbl(calcModule.interGirderModule) + "-" + CTDbl(calcModule.interJSJModule) + "-" + CTDbl(calcModule.interDGModule) + "-" + CTDbl(calcModule.interLJYModule) + "-" + CTDbl(calcModule.interBoardModule) + "-" + CTDbl(calcModule.interSlabEdgeModule)
                calcResult.result -= (calcModule.interYZZModule + calcModule.interYZLModule + calcModule.interYZQModule + calcModule.interYZNEQModule + calcModule.interYZBModule + calcModule.interYZYTBModule + calcModule.interYZKTBModule + calcModule.interYZLTModule + calcModule.interZMModule + calcModule.interPoleModule +
                                      calcModule.interMTJModule + calcModule.interZDModule + calcModule.interJCLModule + calcModule.interSBJCModule + calcModule.interTXJCModule + calcModule.interDLJCModule +
                                      calcModule.interHJDModule + calcModule.interTWallModule + calcModule.interGirderModule + calcModule.interJSJModule + calcModule.interDGModule + calcModule.interLJYModule + calcModule.interBoardModule + calcModule.interSlabEdgeModule)
                ' The slab-edge expression is appended in parentheses after a plus sign, so the
                ' text reads as board part plus slab part.
                calcResult.formula += "+" + strSlabBottom + ")"
            End If
            ' The height is in mm and is divided by 1000 so the area is multiplied by metres. For
            ' example, 19.5 m² at a height of 4500 gives 87.75.
            calcResult.formula = "(" + calcResult.formula + ")*" + CTDbl(zcHeight / 1000)
            calcResult.result *= (zcHeight / 1000)
            ' Check content is built from the bottom faces and the crossing girders collected
            ' along whichever path ran. The next call adds side and hole-side face checks under
            ' the same two flags used above.
            GetDedectionsCheckContent(listBottomFace, colGCrossGirder, MemoryProperDataClass.CurType, countItem, calcResult)
            GetSideFaceCheckContent(bCalcSide, bCalcArea, listSideFace, listHoleSideFace, calcResult)
        End If
    End Sub

End Class
