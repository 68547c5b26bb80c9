' Computes a board element's net area and a matching text formula, and writes both into
' calcResult. The rule list arrRule chooses which neighbouring element kinds take part. Their
' class-level collections are gathered into a BoardInterElem, some of them narrowed to the
' elements touching curEle, and flags are set for hole, side, beam, slab-edge and JSJ handling.
' When the element passes the height and thickness limits, one of two paths runs. The standard
' path subtracts overlap totals kept in square millimetres and scales by xs, and the
' face-intersection path subtracts overlap values already in result units. A slab-edge block may
' then add its own share, and two check-content helpers finally read the shared tempCollection and
' the face lists.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CADLib
Imports System.Math
Imports CptLib
Imports GeoSurf = Autodesk.Revit.DB.Surface
Imports JTGeometryUtils.DTFace
Imports JTGeometryUtils.DTEdge
Imports JTGeometryUtils
Imports JTTransUtils

Partial Public Class BoardClass
    Inherits BaseGraphy


    ''' <summary>
    ''' Results go only into calcResult, which is passed ByRef. If the height/thickness test fails,
    ''' nothing is computed here before the check-content calls at the end. On the standard path,
    ''' area, boardHoleSideArea and the interXModule locals are in square millimetres and are
    ''' divided by 1000 twice for the result. On the other path, bottomArea, the side-area strings
    ''' and the BoardModuleInfo values are used directly.
    ''' </summary>
    Public Sub CalcBoardArea(curSolid As Solid, holeSolid As Solid, area As Double, tempAreastr As String, vol As Double, len As Double, isStander As Boolean, _
                             xs As Double, IsMultiDraw As Boolean, bottomArea As Double, listBottomFace As List(Of Face), sideArea As String, listSideFace As List(Of Face), _
                             holeSideArea As String, listHoleSideFace As List(Of Face), slabSolid As Solid, slabBottomArea As String, listSlabBottomFace As List(Of Face), _
                             slabSideArea As String, listSlabSideFace As List(Of Face), zcHeight As Double, zcHeightCondition As Double, plyCondition As Double, _
                             arrRule As ArrayList, colEndCrossGirder As Collection, colJSJParam As Collection, colJSJHoleParam As Collection, colDGParam As Collection, _
                             mbPoleCondition As Double, mbHoleCondition As Double, ByRef calcResult As CalcResult, countItem As String)
        ' Holds the neighbour collections chosen below. It is handed whole to GetIntersectModule
        ' and GetSlabIntersectModule, while the standard path passes its fields one by one.
        Dim boardElem As New BoardInterElem()
        Dim isIntersect As Boolean = False
        ' These column and beam holders stay Nothing unless their rule is present, and they are
        ' merged into boardElem only after all rules have been read.
        Dim tempColInterKPole As Collection = Nothing       '柱子
        Dim tempColInterQPole As Collection = Nothing       '圆柱子
        Dim tempColInterLGirder As Collection = Nothing     '联系梁
        Dim tempColInterCGirder As Collection = Nothing     '窗过梁
        Dim tempColInterKGirder As Collection = Nothing     '矩形梁
        Dim tempColInterDGirder As Collection = Nothing     '异形梁
        Dim isCalcJSJ As Boolean = False
        ' Starts as the hole parameter set and is swapped for colJSJParam only when the JSJ rule
        ' is present. colHoleDGParam stays Nothing unless the DG rule is present, and both go to
        ' CalcGirderAndTWallArea.
        Dim colHoleJSJParam As Collection = colJSJHoleParam   '构件计算距离孔洞面积的最大距离的集合
        Dim colHoleDGParam As Collection = Nothing
        ' The same collection object is passed to every area helper below and last to
        ' GetDedectionsCheckContent, so entries the helpers add to it accumulate across the whole
        ' call and reach the check step.
        Dim tempCollection As New Collection
        Dim isCalcHoleArea As Boolean = False
        Dim isCalcSlabHoleSideArea As Boolean = False
        Dim isCalcBoardSideArea As Boolean = False
        Dim isCalcGirder As Boolean = False
        Dim isCalcSlabEdge As Boolean = False
        ' arrRule holds enum member names as strings, so each test compares against
        ' System.Enum.GetName of a BoardInterElType value. An empty or Nothing list leaves every
        ' flag and isIntersect False and every boardElem collection unset.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.KPOLE)) Then    '柱子
                tempColInterKPole = colKPole
            End If

            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.QPOLE)) Then    '圆柱子
                tempColInterQPole = colQPole
            End If

            ' For ZD through ZM, the class-level collection is narrowed by FilterIntersectElement
            ' to elements meeting curEle. Any non-empty result sets isIntersect, which later
            ' forces the face-intersection path instead of the standard one.
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.ZD)) Then
                boardElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If boardElem.colInterZD IsNot Nothing AndAlso boardElem.colInterZD.Count > 0 Then
                    isIntersect = True
                End If
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.MTJ)) Then
                boardElem.colInterMTJ = FilterIntersectElement(curEle, colMTJ, True)
                If boardElem.colInterMTJ IsNot Nothing AndAlso boardElem.colInterMTJ.Count > 0 Then
                    isIntersect = True
                End If
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.JCL)) Then
                boardElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If boardElem.colInterJCL IsNot Nothing AndAlso boardElem.colInterJCL.Count > 0 Then
                    isIntersect = True
                End If
            End If
            ' Either of two rule names enables the same filtered collection here, and the same
            ' pairing applies to DLJC with LS below.
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.TXJC)) OrElse arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.SBD)) Then
                boardElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If boardElem.colInterTXJC IsNot Nothing AndAlso boardElem.colInterTXJC.Count > 0 Then
                    isIntersect = True
                End If
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.SBJC)) Then
                boardElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If boardElem.colInterSBJC IsNot Nothing AndAlso boardElem.colInterSBJC.Count > 0 Then
                    isIntersect = True
                End If
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.DLJC)) OrElse arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.LS)) Then
                boardElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If boardElem.colInterDLJC IsNot Nothing AndAlso boardElem.colInterDLJC.Count > 0 Then
                    isIntersect = True
                End If
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.ZM)) Then
                boardElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If boardElem.colInterZM IsNot Nothing AndAlso boardElem.colInterZM.Count > 0 Then
                    isIntersect = True
                End If
            End If
            ' From here on, most collections are assigned unfiltered and do not set isIntersect;
            ' only YZYTB, YZKTB and YZLT further down do, whenever their collection is non-empty.
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.HJD)) Then
                boardElem.colInterHJD = colHJD
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.DIBAN)) Then
                boardElem.colInterBoard = colFloor
                boardElem.colInterBoard1 = colCrossBoard1
                boardElem.colInterBoard2 = colCrossBoard2
            End If
            ' Besides storing the hole solid, this flag later decides whether GetBoardHoleArea
            ' runs and whether its area survives into the standard-path result.
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.HOLE)) Then
                isCalcHoleArea = True
                boardElem.holeSolid = holeSolid
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.TWALL)) Then
                boardElem.colInterTWall = colTwall
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.LGIRDER)) Then
                ' Each beam rule both supplies its holder and sets isCalcGirder, which later
                ' decides whether beam deductions on the standard path are kept.
                tempColInterLGirder = colLGirder
                isCalcGirder = True
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.CGIRDER)) Then
                tempColInterCGirder = colCGirder
                isCalcGirder = True
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.KGIRDER)) Then
                tempColInterKGirder = colKGirder
                isCalcGirder = True
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.DGIRDER)) Then
                tempColInterDGirder = colDGirder
                isCalcGirder = True
            End If

            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.BOARDSIDE)) Then
                isCalcBoardSideArea = True
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.SLABHOLESIDE)) Then
                isCalcSlabHoleSideArea = True
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.LJY)) Then
                boardElem.colInterLJY = colLJY
            End If
            ' The JSJ rule both fills the collection and switches the distance parameters. Without
            ' it, any JSJ overlap found on the standard path is moved into the hole area instead
            ' of being reported under its own label.
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.JSJ)) Then
                isCalcJSJ = True
                boardElem.colInterJsj = colJSJ
                colHoleJSJParam = colJSJParam
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.DG)) Then
                boardElem.colInterDG = colDG
                colHoleDGParam = colDGParam
            End If
            ' Enables the slab-edge block that runs after either path. That block adds
            ' slabBottomArea and subtracts the overlaps from GetSlabIntersectModule.
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.SLABEDGE)) Then
                isCalcSlabEdge = True
                boardElem.colInterSlabEdge = colSlabEdge1
                boardElem.colInterSlabEdge2 = colSlabEdge2
                boardElem.colInterSlabEdge3 = colSlabEdge3
            End If

            '柱子集合,合并KQPole到柱子集合
            AddTwoCollection(tempColInterKPole, tempColInterQPole, boardElem.colInterPole)
            '梁集合
            AddTwoCollection(tempColInterLGirder, tempColInterCGirder, boardElem.colInterGirder)
            ' This call targets the same colInterGirder as the call above. Each holder passed in
            ' is Nothing unless its beam rule matched.
            AddTwoCollection(tempColInterKGirder, tempColInterDGirder, boardElem.colInterGirder)

            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.YZZ)) Then
                boardElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.YZL)) Then
                boardElem.colInterYZL = colYZL
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.YZQ)) Then
                ' YZQ and YZNEQ both copy into the single colInterYZQ collection, so later YZQ
                ' deductions cover elements from either rule.
                CopyCollection(colYZQ, boardElem.colInterYZQ)
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.YZNEQ)) Then
                CopyCollection(colYZNEQ, boardElem.colInterYZQ)
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.YZ_B)) Then
                boardElem.colInterYZB = colYZB
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.YZYTB)) Then
                boardElem.colInterYZYTB = colYZYTB
                If boardElem.colInterYZYTB IsNot Nothing AndAlso boardElem.colInterYZYTB.Count > 0 Then
                    isIntersect = True
                End If
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.YZKTB)) Then
                boardElem.colInterYZKTB = colYZKTB
                If boardElem.colInterYZKTB IsNot Nothing AndAlso boardElem.colInterYZKTB.Count > 0 Then
                    isIntersect = True
                End If
            End If
            If arrRule.Contains(System.Enum.GetName(GetType(BoardInterElType), BoardInterElType.YZLT)) Then
                boardElem.colInterYZLT = colYZLT
                If boardElem.colInterYZLT IsNot Nothing AndAlso boardElem.colInterYZLT.Count > 0 Then
                    isIntersect = True
                End If
            End If
        End If

        ' Both limits must hold, and Ply is the class-level thickness, not a parameter. When
        ' either limit fails, no area is computed and calcResult keeps whatever it held, though
        ' the check-content calls at the end still run.
        If zcHeight <= zcHeightCondition AndAlso Ply <= plyCondition Then
            ' The standard path needs a standard board, no intersections flagged above, and xs
            ' within 0.0001 of 1. Anything else falls to the face-intersection path in the Else
            ' branch.
            If isStander AndAlso Not isIntersect AndAlso Abs(xs - 1) < 0.0001 Then
                '处理板上的开闭合曲线的扣减面积  
                Dim colHoleModule As Collection = Nothing
                Dim tempRemovePloy_ZZ As String = ""
                Dim tempRemoveBoardSide_ZZ As String = ""
                Dim boardOverArea_ZZ As Double = 0
                ' The area returned by GetBoardSideArea is added to the final result after
                ' conversion (boardOverArea_ZZ / 1000 / 1000), and its text outputs feed the
                ' formula.
                If isCalcBoardSideArea Then
                    Dim tempRemovePloy As String = "" '存放柱子，墙，梁，异形构件，圆弧面的扣减面积,用于计算开闭合曲线在板上的扣减面积
                    boardOverArea_ZZ = GetBoardSideArea(curEle, boardElem.colInterYZL, boardElem.colInterGirder, xs, boardElem.colInterBoard, boardElem.colInterPole, _
                                          boardElem.colInterTWall, boardElem.colInterHJD, boardElem.colInterSlabEdge, tempRemovePloy, tempRemoveBoardSide_ZZ, _
                                          tempCollection, boardElem.colInterYZQ, boardElem.colInterYZB, boardElem.colInterYZZ)
                    ' The formula snippet is built only when that side area exceeds 1, in the same
                    ' square-millimetre scale as the totals. For display, len and boardPly are
                    ' divided by 1000, so len 6000 and boardPly 120 reach CTDbl as 6 and 0.12.
                    If boardOverArea_ZZ > 1 Then
                        tempRemovePloy_ZZ = "-板面开闭合曲线:" & CTDbl(len / 1000) & "*" & CTDbl(boardPly / 1000) & "*" & tempRemovePloy & ""
                    End If
                End If
                Dim colCalcPolePly As Collection = Nothing
                Dim interYZZModule As Double = 0
                Dim interYZLModule As Double = 0
                Dim interYZQModule As Double = 0
                Dim interYZNEQModule As Double = 0
                Dim interYZBModule As Double = 0
                Dim tempRemoveHoleSide As String = ""   '板上孔洞面积
                Dim interPoleModule As Double = 0
                Dim interHJDModule As Double = 0
                Dim interGirderModule As Double = 0
                Dim interTWallModule As Double = 0
                Dim interLJYModule As Double = 0
                Dim interSlabEdgeModule As Double = 0
                Dim interJSJModule As Double = 0
                Dim interDGModule As Double = 0
                Dim boardHoleSideArea As Double = 0
                Dim sideHoleArea As Double = 0              '孔洞侧面面积
                ' GetBoardHoleArea returns the hole area and reports a hole count. holeCnt times
                ' the class-level Ply becomes sideHoleArea, which is added back before scaling; 3
                ' holes with Ply 120 give 360 before CTDbl.
                If isCalcHoleArea Then
                    tempRemoveHoleSide = ""
                    Dim holeCnt As Integer = 0
                    boardHoleSideArea = GetBoardHoleArea(m_doc, m_app, curEle, mbHoleCondition, CurGraphy, colHoleModule, tempRemoveHoleSide, holeCnt)
                    sideHoleArea = CTDbl(holeCnt * Ply)
                End If
                ' The interXModule locals passed here are the totals later subtracted.
                ' mbPoleCondition is multiplied by 1000 twice so the threshold matches their
                ' square-millimetre scale. colHoleModule goes in as the hole step left it, and
                ' colCalcPolePly is used in the merge just below.
                CalcGirderAndTWallArea(boardElem.colInterYZL, boardElem.colInterPole, boardElem.colInterHJD, boardElem.colInterGirder, boardElem.colInterTWall, boardElem.colInterLJY, _
                                       boardElem.colInterSlabEdge, colHoleJSJParam, colHoleDGParam, isCalcGirder, colHoleModule, xs, colEndCrossGirder, mbPoleCondition * 1000 * 1000, _
                                       interYZLModule, interPoleModule, interHJDModule, interGirderModule, interTWallModule, interLJYModule, interSlabEdgeModule, interJSJModule, interDGModule, _
                                       colCalcPolePly, tempCollection, interYZQModule, boardElem.colInterYZQ, interYZBModule, boardElem.colInterYZB, interYZNEQModule, interYZZModule, boardElem.colInterYZZ)
                ' Beam deductions are discarded when no beam rule matched or the merged beam
                ' collection is empty. OrElse stops Count from being read when isCalcGirder is
                ' False.
                If Not isCalcGirder OrElse boardElem.colInterGirder.Count = 0 Then
                    interGirderModule = 0
                End If
                Dim collInterGirderNoHole As Collection = Nothing
                ' Hole modules and the colCalcPolePly results are merged into one collection,
                ' which is passed to GetBoardOverAreaByEntity next to colInterBoard.
                AddTwoCollection(colHoleModule, colCalcPolePly, collInterGirderNoHole)
                ' Order matters here. Without the JSJ rule, the JSJ total is folded into
                ' boardHoleSideArea first, and the next test clears boardHoleSideArea when holes
                ' are off, so in that case the JSJ amount is dropped entirely. Example: JSJ
                ' 2,000,000 with holes on adds 2,000,000 to the hole deduction and shows 0 under
                ' the JSJ label.
                If Not isCalcJSJ Then
                    boardHoleSideArea += interJSJModule
                    interJSJModule = 0
                End If
                '板面积为柱子、梁、墙扣减，不包括孔洞面积
                If Not isCalcHoleArea Then
                    boardHoleSideArea = 0
                End If
                ' Without the slab hole side rule, the hole-side text and the area added back for
                ' hole sides are both cleared. sideHoleArea therefore contributes only when both
                ' hole rules are present.
                If Not isCalcSlabHoleSideArea Then
                    tempRemoveHoleSide = ""
                    sideHoleArea = 0
                End If
                '计算板的上下表面+侧面和孔洞的交集面积
                Dim tempArea As Double = 0
                ' boardOverArea is subtracted in both standard-path results below, although the
                ' formula text shows it under a plus label.
                Dim boardOverArea As Double = GetBoardOverAreaByEntity(curEle, CurGraphy, boardElem.colInterBoard, collInterGirderNoHole, False, 0, tempArea, tempCollection)
                '计算板的侧面或孔洞与其他构件的交集面积
                If isCalcSlabHoleSideArea And boardHoleSideArea > mbHoleCondition * 1000 * 1000 Then
                    ' GetIntersectModule's values are multiplied by 1000 twice before joining the
                    ' square-millimetre totals. This runs only with the slab hole side rule and
                    ' when the hole area beats mbHoleCondition, which is converted the same way,
                    ' so 0.5 becomes 500,000.
                    Dim boardModule As BoardClass.BoardModuleInfo = GetIntersectModule(curEle, listHoleSideFace, boardElem, tempCollection, countItem)
                    interYZZModule += boardModule.interYZZModule * 1000 * 1000
                    interYZLModule += boardModule.interYZLModule * 1000 * 1000
                    interYZQModule += boardModule.interYZQModule * 1000 * 1000
                    interYZNEQModule += boardModule.interYZNEQModule * 1000 * 1000
                    interYZBModule += boardModule.interYZBModule * 1000 * 1000
                    interPoleModule += boardModule.interPoleModule * 1000 * 1000
                    interHJDModule += boardModule.interHJDModule * 1000 * 1000
                    interJSJModule += boardModule.interJSJModule * 1000 * 1000
                    interDGModule += boardModule.interDGModule * 1000 * 1000
                    interGirderModule += boardModule.interGirderModule * 1000 * 1000
                    interTWallModule += boardModule.interTWallModule * 1000 * 1000
                    interLJYModule += boardModule.interLJYModule * 1000 * 1000
                    interSlabEdgeModule += boardModule.interSlabEdgeModule * 1000 * 1000
                End If

                Dim isNotNormalGeometry As Boolean = False
                ' Any element that is not a Floor skips the deduction formula. Roofs get vol
                ' divided by thickness, and other elements get the surface area of the solid from
                ' CalcGeometry3D.ExtraSolid; the totals computed above are then ignored.
                If Not TypeOf curEle Is Floor Then
                    isNotNormalGeometry = True
                    If TypeOf curEle Is FootPrintRoof OrElse TypeOf curEle Is ExtrusionRoof Then
                        ' The roof thickness parameter is in feet, and multiplying by 0.3048
                        ' overwrites the class-level Ply. IIf evaluates vol / Ply even when Ply is
                        ' 0, which for Double gives Infinity rather than an error, and the 0
                        ' branch is still what is returned.
                        Ply = curEle.get_Parameter(BuiltInParameter.ROOF_ATTR_THICKNESS_PARAM).AsDouble * 0.3048
                        Dim roofArea As Double = CDbl(IIf(Ply = 0, 0, vol / Ply))
                        calcResult.formula = "-面积:" & CTDbl(roofArea)
                        calcResult.result = roofArea
                    Else
                        ' SurfaceArea is in square feet, and multiplying by 0.3048 twice gives
                        ' square metres, so 100 ft² becomes about 9.29.
                        Dim area2 As Double = CalcGeometry3D.ExtraSolid(curEle).SurfaceArea * 0.3048 * 0.3048
                        calcResult.formula = "-面积:" & CTDbl(area2)
                        calcResult.result = area2
                    End If
                End If
                If TypeOf curEle Is Floor Then
                    If IsMultiDraw Then
                        ' When IsMultiDraw is set, a Floor takes Revit's computed host area,
                        ' converted from square feet. isNotNormalGeometry is then set so the
                        ' deduction formula below is skipped.
                        Dim areaMultiDraw As Double = curEle.get_Parameter(BuiltInParameter.HOST_AREA_COMPUTED).AsDouble * 0.3048 * 0.3048
                        calcResult.formula = "-面积:" & CTDbl(areaMultiDraw)
                        calcResult.result = areaMultiDraw
                        isNotNormalGeometry = True
                    End If
                End If
                If Not isNotNormalGeometry Then
                    ' The two branches differ in whether the hole area is shown and subtracted,
                    ' and the hole threshold is compared in square millimetres. Inside each
                    ' branch, the plain text is used when xs is within 0.00001 of 1; otherwise the
                    ' scale factor is appended. This path is entered only with xs within 0.0001 of
                    ' 1, so the scaled text occurs only when the gap lies between those two
                    ' tolerances.
                    If boardHoleSideArea > mbHoleCondition * 1000 * 1000 Then
                        If Abs(xs - 1) < 0.00001 Then
                            ' The result is area minus the deductions plus sideHoleArea, times xs,
                            ' divided by 1000 twice, plus boardOverArea_ZZ / 1000 / 1000. Example:
                            ' area 12,000,000, hole 1,000,000, interPoleModule 250,000, others 0
                            ' and xs 1 give 10.75.
                            calcResult.formula = "-面积:" & tempAreastr & "+面板孔洞:" & CTDbl(boardHoleSideArea / 1000 / 1000) & _
                                "+板边:" & CTDbl(boardOverArea / 1000 / 1000) & "─梁:" & CTDbl(interYZZModule / 1000 / 1000) & "-柱子:" & CTDbl(interYZLModule / 1000 / 1000) & _
                                "-墙:" & CTDbl(interYZQModule / 1000 / 1000) & "-构造柱:" & CTDbl(interYZNEQModule / 1000 / 1000) & "-砌体:" & CTDbl(interYZBModule / 1000 / 1000) & _
                                "-圆柱子与板的扣减面积:" & CTDbl(interPoleModule / 1000 / 1000) & "-柱子与板的扣减面积:" & CTDbl(interHJDModule / 1000 / 1000) & _
                                "-加锚筋:" & CTDbl(interJSJModule / 1000 / 1000) & "-异型构件:" & CTDbl(interDGModule / 1000 / 1000) & _
                                "-梁与板的扣减面积:" & CTDbl(interGirderModule / 1000 / 1000) & "-墙体与板的扣减面积:" & CTDbl(interTWallModule / 1000 / 1000) & _
                                "-栏板小立柱:" & CTDbl(interLJYModule / 1000 / 1000) & "-循环边:" & CTDbl(interSlabEdgeModule / 1000 / 1000) & _
                                tempRemovePloy_ZZ & tempRemoveHoleSide
                        Else
                            calcResult.formula = "-面积:" & tempAreastr & "+面板孔洞:" & CTDbl(boardHoleSideArea / 1000 / 1000) & _
                                "+板边:" & CTDbl(boardOverArea / 1000 / 1000) & "─梁:" & CTDbl(interYZZModule / 1000 / 1000) & "-柱子:" & CTDbl(interYZLModule / 1000 / 1000) & _
                                "-墙:" & CTDbl(interYZQModule / 1000 / 1000) & "-构造柱:" & CTDbl(interYZNEQModule / 1000 / 1000) & "-砌体:" & CTDbl(interYZBModule / 1000 / 1000) & _
                                "-圆柱子与板的扣减面积:" & CTDbl(interPoleModule / 1000 / 1000) & "-柱子与板的扣减面积:" & CTDbl(interHJDModule / 1000 / 1000) & _
                                "-加锚筋:" & CTDbl(interJSJModule / 1000 / 1000) & "-异型构件:" & CTDbl(interDGModule / 1000 / 1000) & _
                                "-梁与板的扣减面积:" & CTDbl(interGirderModule / 1000 / 1000) & "-墙体与板的扣减面积:" & CTDbl(interTWallModule / 1000 / 1000) & _
                                "-栏板小立柱:" & CTDbl(interLJYModule / 1000 / 1000) & "-循环边:" & CTDbl(interSlabEdgeModule / 1000 / 1000) & _
                                tempRemoveHoleSide & "X比例系数:" & CTDbl(xs) & tempRemoveBoardSide_ZZ
                        End If
                        '最后的面积扣减孔洞面积
                        calcResult.result = (area - interYZZModule - interYZLModule - interYZQModule - interYZNEQModule - interYZBModule - boardHoleSideArea - interHJDModule - interPoleModule - _
                                            interGirderModule - boardOverArea - interTWallModule - interJSJModule - interSlabEdgeModule - interDGModule + sideHoleArea) * xs / 1000 / 1000 + _
                                            boardOverArea_ZZ / 1000 / 1000
                    Else
                        ' Here boardHoleSideArea is neither shown nor subtracted, while
                        ' sideHoleArea is still added back. Example: area 8,000,000, boardOverArea
                        ' 400,000, xs 1 and boardOverArea_ZZ 0 give 7.6.
                        If Abs(xs - 1) < 0.00001 Then
                            calcResult.formula = "-面积:" & tempAreastr & _
                                "+板边:" & CTDbl(boardOverArea / 1000 / 1000) & "─梁:" & CTDbl(interYZZModule / 1000 / 1000) & "-柱子:" & CTDbl(interYZLModule / 1000 / 1000) & _
                                "-墙:" & CTDbl(interYZQModule / 1000 / 1000) & "-构造柱:" & CTDbl(interYZNEQModule / 1000 / 1000) & "-砌体:" & CTDbl(interYZBModule / 1000 / 1000) & _
                                "-圆柱子与板的扣减面积:" & CTDbl(interPoleModule / 1000 / 1000) & "-柱子与板的扣减面积:" & CTDbl(interHJDModule / 1000 / 1000) & _
                                "-加锚筋:" & CTDbl(interJSJModule / 1000 / 1000) & "-异型构件:" & CTDbl(interDGModule / 1000 / 1000) & _
                                "-梁与板的扣减面积:" & CTDbl(interGirderModule / 1000 / 1000) & "-砌体与板的扣减面积:" & CTDbl(interTWallModule / 1000 / 1000) & _
                                "-栏板小立柱:" & CTDbl(interLJYModule / 1000 / 1000) & "-循环边:" & CTDbl(interSlabEdgeModule / 1000 / 1000) & _
                                tempRemovePloy_ZZ & tempRemoveHoleSide
                        Else
                            calcResult.formula = "-面积:" & tempAreastr & _
                                "+板边:" & CTDbl(boardOverArea / 1000 / 1000) & "─梁:" & CTDbl(interYZZModule / 1000 / 1000) & "-柱子:" & CTDbl(interYZLModule / 1000 / 1000) & _
                                "-墙:" & CTDbl(interYZQModule / 1000 / 1000) & "-构造柱:" & CTDbl(interYZNEQModule / 1000 / 1000) & "-砌体:" & CTDbl(interYZBModule / 1000 / 1000) & _
                                "-圆柱子与板的扣减面积:" & CTDbl(interPoleModule / 1000 / 1000) & "-柱子与板的扣减面积:" & CTDbl(interHJDModule / 1000 / 1000) & _
                                "-加锚筋:" & CTDbl(interJSJModule / 1000 / 1000) & "-异型构件:" & CTDbl(interDGModule / 1000 / 1000) & _
                                "-梁与板的扣减面积:" & CTDbl(interGirderModule / 1000 / 1000) & "-砌体与板的扣减面积:" & CTDbl(interTWallModule / 1000 / 1000) & _
                                "-栏板小立柱:" & CTDbl(interLJYModule / 1000 / 1000) & "-循环边:" & CTDbl(interSlabEdgeModule / 1000 / 1000) & _
                                tempRemoveHoleSide & "X比例系数:" & CTDbl(xs) & tempRemoveBoardSide_ZZ
                        End If
                        '最后的面积扣减孔洞面积
                        calcResult.result = (area - interYZZModule - interYZLModule - interYZQModule - interYZNEQModule - interYZBModule - interPoleModule - interHJDModule - interGirderModule - _
                                            boardOverArea - interTWallModule - interLJYModule - interJSJModule - interSlabEdgeModule - interDGModule + sideHoleArea) * xs / 1000 / 1000 + _
                                            boardOverArea_ZZ / 1000 / 1000
                    End If
                End If
            Else
                ' The face-intersection path measures overlaps on the board's faces: bottom faces
                ' always, and side faces only with the board side rule.
                Dim listFace As New List(Of Face)
                listFace.AddRange(listBottomFace)
                If isCalcBoardSideArea Then
                    listFace.AddRange(listSideFace)
                End If
                ' curSolid and curEle go to different GetIntersectModule overloads. The hole-side
                ' result is combined into boardModule through BoardModuleInfo's + operator.
                Dim boardModule As BoardClass.BoardModuleInfo = GetIntersectModule(curSolid, listFace, boardElem, tempCollection, countItem)
                If isCalcSlabHoleSideArea Then
                    boardModule += GetIntersectModule(curEle, listHoleSideFace, boardElem, tempCollection, countItem)
                End If
                ' Here the hole threshold is compared without the 1000 * 1000 factor, and a hole
                ' overlap below mbHoleCondition is not subtracted.
                If boardModule.interHoleModule < mbHoleCondition Then
                    boardModule.interHoleModule = 0
                End If
                ' A standard board starts from area scaled by xs and divided by 1000 twice, so
                ' area 9,000,000 with xs 1.05 gives 9.45. A non-standard board uses bottomArea as
                ' it is.
                If isStander Then
                    If Abs(xs - 1) < 0.00001 Then
                        calcResult.formula = "-面积:" & tempAreastr
                    Else
                        calcResult.formula = "-面积:" & tempAreastr & "X比例系数:" & CTDbl(xs)
                    End If
                    calcResult.result = area * xs / 1000 / 1000
                Else
                    calcResult.formula = "-面积:" & CTDbl(bottomArea)
                    calcResult.result = bottomArea
                End If

                ' Side areas arrive as strings and are parsed with CDbl, which follows the current
                ' culture and throws on text that is not a number.
                If isCalcBoardSideArea Then
                    calcResult.formula &= "─侧面积:" & CTDbl(sideArea)
                    calcResult.result += CDbl(sideArea)
                End If
                If isCalcSlabHoleSideArea Then
                    calcResult.formula &= "─面板孔洞侧面积:" & CTDbl(holeSideArea)
                    calcResult.result += CDbl(holeSideArea)
                End If
                ' Every listed module value is subtracted in one sum below. Example: bottomArea
                ' 10, side area "1.2" and a beam overlap of 0.5 give 10 + 1.2 - 0.5 = 10.7.
                calcResult.formula &= "─梁:" & CTDbl(boardModule.interYZZModule) & "-柱子:" & CTDbl(boardModule.interYZLModule) & _
                    "-墙:" & CTDbl(boardModule.interYZQModule) & "-构造柱:" & CTDbl(boardModule.interYZNEQModule) & _
                    "-砌体:" & CTDbl(boardModule.interYZBModule) & "-砌块:" & CTDbl(boardModule.interYZYTBModule) & _
                    "-空心砖:" & CTDbl(boardModule.interYZKTBModule) & "-轻骨料:" & CTDbl(boardModule.interYZLTModule) & _
                    "-槽口板:" & CTDbl(boardModule.interZMModule) & "-异形构件吊杆:" & CTDbl(boardModule.interPoleModule) & _
                    "-吊筋:" & CTDbl(boardModule.interMTJModule) & "-搂筋:" & CTDbl(boardModule.interDLJCModule) & _
                    "-腰梁:" & CTDbl(boardModule.interZDModule) & "-加强筋:" & CTDbl(boardModule.interJCLModule) & _
                    "-砌体:" & CTDbl(boardModule.interTXJCModule) & "-栏板:" & CTDbl(boardModule.interSBJCModule) & _
                    "-后加吊筋:" & CTDbl(boardModule.interHJDModule) & "-栏板下混凝土:" & CTDbl(boardModule.interTWallModule) & _
                    "-梁:" & CTDbl(boardModule.interGirderModule) & "-加锚筋:" & CTDbl(boardModule.interJSJModule) & _
                    "-异型构件:" & CTDbl(boardModule.interDGModule) & "-栏板小立柱:" & CTDbl(boardModule.interLJYModule) & _
                    "-循环边:" & CTDbl(boardModule.interSlabEdgeModule) & "-板:" & CTDbl(boardModule.interBoardModule) & _
                    "-孔洞:" & CTDbl(boardModule.interHoleModule)
                '0813循环边-孔洞-不计算循环边与板的交集，扣减孔洞后，不能拆分成板的面积+孔洞面积，需要进行类似洗盘的处理。
                '目前暂时为循环边与板粗略的扣减面积，实际： 板面积+孔洞面积-循环边面积相交的部分 
                calcResult.result -= (boardModule.interYZZModule + boardModule.interYZLModule + boardModule.interYZQModule + boardModule.interYZNEQModule + boardModule.interYZBModule + _
                   boardModule.interYZYTBModule + boardModule.interYZKTBModule + _
                   boardModule.interYZLTModule + boardModule.interZMModule + boardModule.interPoleModule + boardModule.interTXJCModule + _
                     boardModule.interSBJCModule + _
                     boardModule.interJCLModule + boardModule.interZDModule + boardModule.interMTJModule + boardModule.interDLJCModule + _
                     boardModule.interHJDModule + boardModule.interTWallModule + boardModule.interGirderModule + boardModule.interJSJModule + boardModule.interDGModule + boardModule.interLJYModule + _
                     boardModule.interBoardModule + boardModule.interHoleModule)
            End If
            ' This block runs after either path, so the slab-edge figures are added to whichever
            ' result that path produced. slabBottomArea and slabSideArea are strings parsed with
            ' CDbl.
            If isCalcSlabEdge Then
                Dim listFaceSlab As New List(Of Face)
                listFaceSlab.AddRange(listSlabBottomFace)
                If isCalcBoardSideArea Then
                    listFaceSlab.AddRange(listSlabSideFace)
                End If
                ' The slab face list takes side faces only under the board side rule, just like
                ' the main face list, and GetSlabIntersectModule measures overlaps against
                ' slabSolid.
                Dim boardModule As BoardClass.BoardModuleInfo = GetSlabIntersectModule(curEle, slabSolid, listFaceSlab, boardElem, tempCollection, countItem)
                Dim tempStrCalc As String = "-面积:" & CTDbl(slabBottomArea)
                calcResult.result += CDbl(slabBottomArea)
                If isCalcBoardSideArea Then
                    tempStrCalc &= "─侧面积:" & CTDbl(slabSideArea)
                    calcResult.result += CDbl(slabSideArea)
                End If
                tempStrCalc &= "─梁:" & CTDbl(boardModule.interYZZModule) & "-柱子:" & CTDbl(boardModule.interYZLModule) & _
                  "-墙:" & CTDbl(boardModule.interYZQModule) & "-构造柱:" & CTDbl(boardModule.interYZNEQModule) & _
                  "-砌体:" & CTDbl(boardModule.interYZBModule) & "-砌块:" & CTDbl(boardModule.interYZYTBModule) & _
                  "-空心砖:" & CTDbl(boardModule.interYZKTBModule) & "-轻骨料:" & CTDbl(boardModule.interYZLTModule) & _
                  "-槽口板:" & CTDbl(boardModule.interZMModule) & "-异形构件吊杆:" & CTDbl(boardModule.interPoleModule) & _
                  "-吊筋:" & CTDbl(boardModule.interMTJModule) & "-搂筋:" & CTDbl(boardModule.interDLJCModule) & _
                     "-腰梁:" & CTDbl(boardModule.interZDModule) & "-加强筋:" & CTDbl(boardModule.interJCLModule) & _
                  "-砌体:" & CTDbl(boardModule.interTXJCModule) & "-栏板:" & CTDbl(boardModule.interSBJCModule) & _
                     "-后加吊筋:" & CTDbl(boardModule.interHJDModule) & "-栏板下混凝土:" & CTDbl(boardModule.interTWallModule) & _
                  "-梁:" & CTDbl(boardModule.interGirderModule) & "-加锚筋:" & CTDbl(boardModule.interJSJModule) & _
                     "-异型构件:" & CTDbl(boardModule.interDGModule) & "-栏板小立柱:" & CTDbl(boardModule.interLJYModule) & _
                     "-板:" & CTDbl(boardModule.interBoardModule) & "-循环边:" & CTDbl(boardModule.interSlabEdgeModule)
                ' The slab deductions are subtracted straight from calcResult.result. The slab
                ' text is then appended behind one label, so the formula reads as the main part
                ' followed by the slab part. Example: result 10.7, slab bottom "2" and overlaps
                ' totalling 0.3 give 12.4.
                calcResult.result -= (boardModule.interYZZModule + boardModule.interYZLModule + boardModule.interYZQModule + boardModule.interYZNEQModule + boardModule.interYZBModule + _
                boardModule.interYZYTBModule + boardModule.interYZKTBModule + _
                boardModule.interYZLTModule + boardModule.interZMModule + boardModule.interPoleModule + boardModule.interMTJModule + _
               boardModule.interZDModule + boardModule.interJCLModule + boardModule.interSBJCModule + boardModule.interTXJCModule + _
                  boardModule.interDLJCModule + boardModule.interHJDModule + boardModule.interTWallModule + boardModule.interGirderModule + _
                 boardModule.interJSJModule + boardModule.interDGModule + boardModule.interLJYModule + boardModule.interBoardModule + boardModule.interSlabEdgeModule)
                calcResult.formula &= "-板边:" & tempStrCalc & ""
            End If

        End If
        '获取板的校核面积的内容
        GetDedectionsCheckContent(listBottomFace, tempCollection, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        ' Both check-content helpers run on every call, inside or outside the height/thickness
        ' limits. They read the face lists, the flags and the tempCollection that the helpers
        ' above have filled.
        GetSideFaceCheckContent(isCalcBoardSideArea, isCalcSlabHoleSideArea, listSideFace, listHoleSideFace, calcResult)
    End Sub


End Class
