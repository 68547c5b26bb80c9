' Computes a board's concrete volume for a quantity takeoff and writes a readable formula, a
' result and remarks into a CalcResult. Strings in arrRule pick which neighbouring element
' collections go into a BoardInterElem for deduction. There are two ways to get the volume. If the
' board is standard, xs is 1 and none of the filtered intersections were found, it uses area times
' Ply minus separately computed volumes. Otherwise it subtracts solid intersection volumes from an
' area-times-thickness or supplied volume. Slab-edge material, floor-count scaling and the
' deduction check content are then applied to whichever result came out.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Math
Imports Line = Autodesk.Revit.DB.Line
Imports MGroup = Autodesk.Revit.DB.Group

Imports CADLib
Imports CptLib
Imports ElevationLib
Imports ProjectXmlAndImge
Imports GraphicsMathLib
Imports Graphics2DLib
Imports RevitEWDrawConversionLib
Imports CommonLib
Imports ComponentLib
Imports ComponentProper
Imports BaseControlLib
Partial Public Class BoardClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Exits at once for low elements. It then builds the deduction set from arrRule, picks the
    ''' formula or solid path, and finally adjusts the shared calcResult. The rule set, the found
    ''' intersections, xs and isStander decide the path. Every path that does not return early ends
    ''' in GetDedectionsCheckContent with totalColBoardBlock, which the helper calls fill along the
    ''' way.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Sub CalcBoardCgVol(curSolid As Solid, holeSolid As Solid, area As Double, tempAreastr As String,
ByVal volume As Double, ByVal isStander As Boolean, ByVal xs As Double, ByVal IsMultiDraw As Boolean, ByVal slabSolid As Solid, ByVal slabFormulaVol As Double, ByVal slabFormula As String, ByVal zcHeight As Double,
ByVal arrRule As ArrayList, ByVal colEndCrossGirder As Collection,
ByVal colJSJParam As Collection, ByVal colJSJHoleParam As Collection, ByVal colDGParam As Collection, volPoleCondition As Double, holeCondition As Double,
ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod,
ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)
        ' When zcHeight is at or below CGCondition, calcResult is left exactly as the caller
        ' passed it, including formula, result and remark.
        If zcHeight <= CGCondition Then Exit Sub
        ''''''板扣减计算
        Dim curBoardInterElem As New BoardInterElem
        ' Becomes True as soon as any filtered or checked collection turns out non-empty. A True
        ' value forces the solid-intersection branch even for standard boards with xs equal to 1.
        Dim isRevitCombineSolid As Boolean = False
        Dim curKPole As Collection = Nothing, curQPole As Collection = Nothing
        Dim curLGirder As Collection = Nothing, curCGirder As Collection = Nothing, curKGirder As Collection = Nothing, curDGirder As Collection = Nothing
        Dim isFinishHoleCalc As Boolean = False
        ' Defaults to the hole parameters. It is switched to colJSJParam only when the matching
        ' rule is present further down.
        Dim colHoleParam As Collection = colJSJHoleParam
        Dim colDGHoleParam As Collection = Nothing
        Dim totalColBoardBlock As New Collection
        Dim isExistHoleSolid As Boolean = False
        Dim isCalcGirder As Boolean = False
        Dim isHadSlabEdge As Boolean = False
        ' With a null or empty rule list nothing is collected, and the board keeps its gross
        ' volume apart from hole handling.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then '非空检查
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7570)) Then
                curKPole = colKPole
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7582)) Then
                curQPole = colQPole
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7636)) Then
                ' FilterIntersectElement narrows the class-wide collection to elements that
                ' intersect curEle. Only the filtered groups in this block and the three direct
                ' assignments near the end can set isRevitCombineSolid.
                curBoardInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not curBoardInterElem.colInterZD Is Nothing AndAlso curBoardInterElem.colInterZD.Count > 0 Then
                    isRevitCombineSolid = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7518)) Then
                curBoardInterElem.colInterMTJ = FilterIntersectElement(curEle, colMTJ, True)
                If Not curBoardInterElem.colInterMTJ Is Nothing AndAlso curBoardInterElem.colInterMTJ.Count > 0 Then
                    isRevitCombineSolid = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7614)) Then
                curBoardInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not curBoardInterElem.colInterJCL Is Nothing AndAlso curBoardInterElem.colInterJCL.Count > 0 Then
                    isRevitCombineSolid = True
                End If
            End If
            ' Either of two rule strings enables this same collection, so a rule list holding both
            ' adds it only once.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7480)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7504)) Then
                curBoardInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If Not curBoardInterElem.colInterTXJC Is Nothing AndAlso curBoardInterElem.colInterTXJC.Count > 0 Then
                    isRevitCombineSolid = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10946)) Then
                curBoardInterElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If Not curBoardInterElem.colInterSBJC Is Nothing AndAlso curBoardInterElem.colInterSBJC.Count > 0 Then
                    isRevitCombineSolid = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7532)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7556)) Then
                curBoardInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not curBoardInterElem.colInterDLJC Is Nothing AndAlso curBoardInterElem.colInterDLJC.Count > 0 Then
                    isRevitCombineSolid = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10960)) Then
                curBoardInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not curBoardInterElem.colInterZM Is Nothing AndAlso curBoardInterElem.colInterZM.Count > 0 Then
                    isRevitCombineSolid = True
                End If
            End If


            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10970)) Then
                curBoardInterElem.colInterXG = FilterIntersectElement(curEle, colXG, True)
                If Not curBoardInterElem.colInterXG Is Nothing AndAlso curBoardInterElem.colInterXG.Count > 0 Then
                    isRevitCombineSolid = True
                End If
            End If
            '查询与虎筋的相交
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8316)) Then
                ' Assigned unfiltered, and it never affects isRevitCombineSolid, so these elements
                ' can still be handled on the formula path.
                curBoardInterElem.colInterHJD = colHJD
            End If

            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then

                ' All three board collections are set together under one rule. Only colInterBoard
                ' is read directly in this method, by GetBoardOverVolByEntity.
                curBoardInterElem.colInterBoard = colFloor
                curBoardInterElem.colInterBoard1 = colCrossBoard1
                curBoardInterElem.colInterBoard2 = colCrossBoard2
            End If
            ' Turning this on does two things: it lets GetBoardHoleArea run on the formula path,
            ' and it gives the hole solid to the solid-path helpers through curBoardInterElem.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9834)) Then '开始坡道扣减之前采用构件与洞口相交
                isExistHoleSolid = True
                curBoardInterElem.holeSolid = holeSolid
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4660)) Then
                curBoardInterElem.colInterTWall = colTwall
            End If

            ' Each of the four girder rules sets isCalcGirder. Any one of them is enough to draw
            ' girders in CalcGirderAndTWallVol.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7592)) Then
                curLGirder = colLGirder
                isCalcGirder = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10980)) Then
                curCGirder = colCGirder
                isCalcGirder = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10990)) Then
                curKGirder = colKGirder
                isCalcGirder = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11002)) Then
                curDGirder = colDGirder
                isCalcGirder = True
            End If
            ' With this rule, holes are measured from the JSJ parameters. The bOPLVol fold into
            ' holeVol further down is also skipped, so that volume stays a separate deduction.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7602)) Then
                isFinishHoleCalc = True
                colHoleParam = colJSJParam

                curBoardInterElem.colInterJsj = colJSJ
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7646)) Then
                colDGHoleParam = colDGParam
                curBoardInterElem.colInterDG = colDG
            End If
            ' Slab-edge deduction later runs only if this rule is present and slabFormulaVol is
            ' positive.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11014)) Then
                isHadSlabEdge = True
                curBoardInterElem.colInterSlabEdge = colSlabEdge1
            End If
            ' Pole and girder groups are merged from their separate sources here, after all the
            ' rule checks. The two girder calls both write into colInterGirder.
            AddTwoCollection(curKPole, curQPole, curBoardInterElem.colInterPole)
            AddTwoCollection(curLGirder, curCGirder, curBoardInterElem.colInterGirder)
            AddTwoCollection(curKGirder, curDGirder, curBoardInterElem.colInterGirder)
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11030)) Then
                curBoardInterElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11042)) Then
                curBoardInterElem.colInterYZL = colYZL
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11054)) Then
                ' Two different rules copy into the same colInterYZQ, so enabling both puts both
                ' sources into that one collection.
                CopyCollection(colYZQ, curBoardInterElem.colInterYZQ)
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11066)) Then
                CopyCollection(colYZNEQ, curBoardInterElem.colInterYZQ)
            End If

            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11082)) Then
                curBoardInterElem.colInterYZB = colYZB
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11094)) Then
                curBoardInterElem.colInterYZYTB = colYZYTB
                ' Unlike the other directly assigned collections, these three force the solid path
                ' whenever they hold elements.
                If Not curBoardInterElem.colInterYZYTB Is Nothing AndAlso curBoardInterElem.colInterYZYTB.Count > 0 Then
                    isRevitCombineSolid = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11110)) Then
                curBoardInterElem.colInterYZKTB = colYZKTB
                If Not curBoardInterElem.colInterYZKTB Is Nothing AndAlso curBoardInterElem.colInterYZKTB.Count > 0 Then
                    isRevitCombineSolid = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11126)) Then
                curBoardInterElem.colInterYZLT = colYZLT
                If Not curBoardInterElem.colInterYZLT Is Nothing AndAlso curBoardInterElem.colInterYZLT.Count > 0 Then
                    isRevitCombineSolid = True
                End If
            End If

        End If

        ' The formula path needs a standard board, no intersections that require solid
        ' combination, and xs within 0.00001 of 1. For example, xs of 0.999995 qualifies but
        ' 0.9999 does not.
        If isStander AndAlso Not isRevitCombineSolid AndAlso Abs(xs - 1) < 0.00001 Then
            ' Every deduction below starts at zero, so a helper that finds nothing leaves its term
            ' out of the result.
            Dim holeVol As Double = 0
            Dim colRelatHole As Collection = Nothing '板的第一组孔洞
            Dim colECenterline As Collection = Nothing
            Dim holePolyLineVol As Double = 0
            Dim girderHoleVol As Double = 0
            Dim dgHoleVol As Double = 0
            Dim zhiTuBanVol As Double = 0
            Dim diZhiVol As Double = 0
            Dim sumppitVol As Double = 0
            Dim openingVol As Double = 0
            Dim twallHoleVol As Double = 0
            Dim slabHoleVol As Double = 0
            Dim bOPLVol As Double = 0
            Dim oHoleVol As Double = 0
            If isExistHoleSolid Then
                ' Runs only when the hole rule was present. The value returned is treated as an
                ' area: it is compared with holeCondition times 10^6 and multiplied by Ply in the
                ' final result. colRelatHole goes into the call as Nothing and is later passed on
                ' as beamhole.
                holeVol = GetBoardHoleArea(PubModule.m_doc, PubModule.m_app, curEle, holeCondition, CurGraphy, colRelatHole, Nothing, 0)
            End If
            Dim yzlCollision As Collection = curBoardInterElem.colInterYZL
            Dim pole As Collection = curBoardInterElem.colInterPole
            Dim hjd As Collection = curBoardInterElem.colInterHJD
            Dim girder As Collection = curBoardInterElem.colInterGirder
            Dim twall As Collection = curBoardInterElem.colInterTWall
            Dim jsjcol As Collection = colHoleParam
            Dim dgcol As Collection = colDGHoleParam
            Dim isDrawGirder As Boolean = isCalcGirder
            Dim beamhole As Collection = colRelatHole
            Dim beamSca As Double = xs
            Dim endCrossGirder As Collection = colEndCrossGirder
            ' Scales the pole threshold by 10^6 before handing it to the helper. For example, 0.5
            ' becomes 500,000.
            Dim beamVolPoleCondition As Double = volPoleCondition * 1000 * 1000
            Dim colInterYZQ As Collection = curBoardInterElem.colInterYZQ
            Dim colInterYZB As Collection = curBoardInterElem.colInterYZB
            Dim colInterYZZ As Collection = curBoardInterElem.colInterYZZ
            ' The zero-initialised volumes above are passed here and read afterwards in the
            ' formula and result. This call is therefore where girder, wall, opening and similar
            ' deductions get their values.
            CalcGirderAndTWallVol(yzlCollision, pole, hjd, girder, twall, Nothing, jsjcol, dgcol, isDrawGirder, beamhole,
                                          beamSca, endCrossGirder, beamVolPoleCondition, girderHoleVol, sumppitVol, openingVol, twallHoleVol, slabHoleVol, 0,
                                          bOPLVol, oHoleVol, colECenterline, totalColBoardBlock, dgHoleVol, colInterYZQ, diZhiVol, colInterYZB, zhiTuBanVol, holePolyLineVol, colInterYZZ)
            If isCalcGirder Then '针对梁上开设了孔洞
                Dim count As Integer = curBoardInterElem.colInterGirder.Count
            End If
            Dim colHoleInterObject As Collection = Nothing
            ' Related holes and end centerlines are combined into one collection.
            ' GetBoardOverVolByEntity uses it when measuring overlap with neighbouring boards.
            AddTwoCollection(beamhole, colECenterline, colHoleInterObject)
            If Not isFinishHoleCalc Then
                ' Turns bOPLVol into an area by dividing by Ply and adds it to holeVol, then
                ' zeroes bOPLVol so it is not deducted twice. For example, 400,000,000 with Ply
                ' 200 adds 2,000,000. A Ply of 0 adds nothing instead of dividing by zero.
                holeVol += IIf(Ply = 0, 0, bOPLVol / Ply)
                bOPLVol = 0
            End If
            '读取扣减集合
            Dim tempOverVol As Double = 0
            ' The overlap with neighbouring boards found here goes into tempOverVol and is
            ' subtracted as its own term.
            GetBoardOverVolByEntity(curEle, CurGraphy, curBoardInterElem.colInterBoard, colHoleInterObject, False, 0, tempOverVol, totalColBoardBlock)

            ' Elements that are not Revit Floors, and multi-draw elements, skip the area formula
            ' and take Revit's computed volume.
            If Not TypeOf curEle Is Floor OrElse IsMultiDraw Then
                Dim revitFeetVol As Double = curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble()
                ' HOST_VOLUME_COMPUTED is in cubic feet, so multiplying by 0.3048 three times
                ' gives cubic metres. For example, 10 cubic feet gives about 0.2832.
                Dim revitVol As Double = revitFeetVol * 0.3048 * 0.3048 * 0.3048
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7666) & CTDbl(revitVol)
                calcResult.result = revitVol
                ' This early exit skips the slab-edge and floor-count steps at the end, so the
                ' deduction check content has to be written here.
                GetDedectionsCheckContent(curEle, totalColBoardBlock, MemoryProperDataClass.CurType, countItem, calcResult)
                Exit Sub
            End If

            ' Holes are ignored when the rule was absent or when the hole area is below
            ' holeCondition times 10^6. For example, with holeCondition 0.3, an area of 250,000 is
            ' dropped and 300,000 is kept.
            If Not isExistHoleSolid OrElse holeVol < holeCondition * 1000 * 1000 Then holeVol = 0
            ' These two terms appear in the formula text and in the subtraction at the end of this
            ' branch.
            Dim bjmj As Double = 0, bhjmj As Double = 0
            If Abs(xs - 1) < 0.00001 Then
                ' Each term is scaled for display: areas are divided by 10^6, Ply by 1000 and
                ' volumes by 10^9. The text then matches the scale of calcResult.result.
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9844) & tempAreastr & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9860) & CTDbl(holeVol / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9876) & CTDbl(bjmj / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11152) & CTDbl(bhjmj / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9890) & CTDbl(Ply / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11170) & CTDbl(holePolyLineVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11186) & CTDbl(girderHoleVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11202) & CTDbl(dgHoleVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11218) & CTDbl(zhiTuBanVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11256) & CTDbl(diZhiVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7742) & CTDbl(sumppitVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7918) & CTDbl(openingVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5534) & CTDbl(slabHoleVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) & CTDbl(twallHoleVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7754) & CTDbl(bOPLVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7876) & CTDbl(oHoleVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9906) & CTDbl(tempOverVol / 1000 / 1000 / 1000)
            Else
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9920) & tempAreastr & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9860) & CTDbl(holeVol / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9876) & CTDbl(bjmj / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11152) & CTDbl(bhjmj / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9890) & CTDbl(Ply / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11170) & CTDbl(holePolyLineVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11186) & CTDbl(girderHoleVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11202) & CTDbl(dgHoleVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11218) & CTDbl(zhiTuBanVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11256) & CTDbl(diZhiVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7742) & CTDbl(sumppitVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7918) & CTDbl(openingVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5534) & CTDbl(slabHoleVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) & CTDbl(twallHoleVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7754) & CTDbl(bOPLVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7876) & CTDbl(oHoleVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9906) & CTDbl(tempOverVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9938) & CTDbl(xs)
            End If
            ' Net area is multiplied by Ply, every volume deduction is subtracted, and the total
            ' is scaled by xs and divided by 10^9. For example, area 10,000,000 with Ply 200 and
            ' no deductions gives 2.
            calcResult.result = ((area - holeVol - bjmj - bhjmj) * Ply - holePolyLineVol - girderHoleVol - dgHoleVol - zhiTuBanVol - diZhiVol - sumppitVol - openingVol - slabHoleVol - twallHoleVol - bOPLVol - oHoleVol - tempOverVol) * xs / 1000 / 1000 / 1000


        Else
            ' Solid path: every selected neighbour group is intersected with curSolid, and the
            ' resulting volumes come back in one BoardVolInfo.
            Dim structVol As BoardVolInfo = GetBoardSubVol(curSolid, curBoardInterElem, totalColBoardBlock, countItem)

            ' Divides the intersected hole volume by Ply to get an area and applies the same
            ' holeCondition threshold as the formula path. With Ply 0 the quotient is 0, so any
            ' positive threshold removes the hole deduction.
            If IIf(Ply = 0, 0, structVol.interHoleVol / Ply) < holeCondition * 1000 * 1000 Then structVol.interHoleVol = 0
            ' Standard boards start from area times Ply, while others start from the supplied
            ' volume. Either way, the solid intersections are subtracted afterwards.
            If isStander Then  '此处不用板面积是因为当不包围墙里面的面积时候过滤时删除了墙里面的面积
                If Abs(xs - 1) < 0.00001 Then
                    calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9954) & tempAreastr & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9968) & CTDbl(Ply / 1000)

                Else
                    ' Differs from the previous formula only by adding the xs factor when it is
                    ' not 1.
                    calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9954) & tempAreastr & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9968) & CTDbl(Ply / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9982) & CTDbl(xs)
                End If
                ' xs scales only the gross volume here. The intersection volumes subtracted below
                ' are not scaled by xs.
                calcResult.result = area * Ply * xs / 1000 / 1000 / 1000
            Else
                ' Non-standard boards take the volume argument unchanged, with no xs factor and no
                ' 10^9 division.
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7666) & CTDbl(volume)
                calcResult.result = volume
            End If
            ' Adds one labelled term for each intersection volume to whichever base formula was
            ' chosen, so every deduction appears in the text.
            calcResult.formula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11170) & CTDbl(structVol.interYZZVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11186) & CTDbl(structVol.interYZLVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11202) & CTDbl(structVol.interYZQVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11218) & CTDbl(structVol.interYZNEQVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11256) & CTDbl(structVol.interYZBVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11272) & CTDbl(structVol.interYZYTBVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11292) & CTDbl(structVol.interYZKTBVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11312) & CTDbl(structVol.interYZLTVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11330) & CTDbl(structVol.interXGVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11344) & CTDbl(structVol.interZMVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7742) & CTDbl(structVol.interPoleVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7728) & CTDbl(structVol.interZDVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7692) & CTDbl(structVol.interMTJVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7786) & CTDbl(structVol.interTXJCVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7710) & CTDbl(structVol.interDLJCVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7770) & CTDbl(structVol.interJCLVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11238) & CTDbl(structVol.interSBJCVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9662) & CTDbl(structVol.interTWallVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) & CTDbl(structVol.interGirderVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11358) & CTDbl(structVol.interBoardVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7754) & CTDbl(structVol.interJSJVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7876) & CTDbl(structVol.interDGVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9996) & CTDbl(structVol.interHoleVol / 1000 / 1000 / 1000)

            ' All intersection volumes are summed, divided by 10^9 and taken off the base result.
            calcResult.result -= (structVol.interYZZVol + structVol.interSBJCVol + structVol.interJCLVol + structVol.interDLJCVol + structVol.interTXJCVol + structVol.interMTJVol + structVol.interZDVol + structVol.interYZLVol + structVol.interYZQVol + structVol.interYZNEQVol + structVol.interYZBVol + structVol.interYZYTBVol + structVol.interYZKTBVol + structVol.interYZLTVol + structVol.interXGVol + structVol.interZMVol + structVol.interPoleVol + structVol.interTWallVol + structVol.interGirderVol + structVol.interBoardVol + structVol.interJSJVol + structVol.interDGVol + structVol.interHoleVol) / 1000 / 1000 / 1000
        End If

        '*7.需要扣除板材料
        If isHadSlabEdge AndAlso slabFormulaVol > 0 Then
            ' The slab-edge solid gets its own intersection pass. It still shares
            ' curBoardInterElem and totalColBoardBlock with the board pass.
            Dim slabStructVol As BoardVolInfo = GetSlabSubVol(slabSolid, curBoardInterElem, totalColBoardBlock, countItem)


            calcResult.formula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11370) & slabFormula &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11170) & CTDbl(slabStructVol.interYZZVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11186) & CTDbl(slabStructVol.interYZLVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11202) & CTDbl(slabStructVol.interYZQVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11218) & CTDbl(slabStructVol.interYZNEQVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11256) & CTDbl(slabStructVol.interYZBVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11272) & CTDbl(slabStructVol.interYZYTBVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11292) & CTDbl(slabStructVol.interYZKTBVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11312) & CTDbl(slabStructVol.interYZLTVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11344) & CTDbl(slabStructVol.interZMVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7728) & CTDbl(slabStructVol.interZDVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7692) & CTDbl(slabStructVol.interMTJVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7786) & CTDbl(slabStructVol.interTXJCVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7710) & CTDbl(slabStructVol.interDLJCVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7770) & CTDbl(slabStructVol.interJCLVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11238) & CTDbl(slabStructVol.interSBJCVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7742) & CTDbl(slabStructVol.interPoleVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9662) & CTDbl(slabStructVol.interTWallVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) & CTDbl(slabStructVol.interGirderVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11358) & CTDbl(slabStructVol.interBoardVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7754) & CTDbl(slabStructVol.interJSJVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7876) & CTDbl(slabStructVol.interDGVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
            ' slabFormulaVol is added without scaling, while its intersections are divided by
            ' 10^9. It must therefore already be in the result's unit.
            calcResult.result += (slabFormulaVol - (slabStructVol.interYZZVol + slabStructVol.interZDVol + slabStructVol.interMTJVol + slabStructVol.interTXJCVol + slabStructVol.interDLJCVol + slabStructVol.interJCLVol + slabStructVol.interSBJCVol + slabStructVol.interYZLVol + slabStructVol.interYZQVol + slabStructVol.interYZNEQVol + slabStructVol.interYZBVol + slabStructVol.interYZYTBVol + slabStructVol.interYZKTBVol + slabStructVol.interYZLTVol + slabStructVol.interXGVol + slabStructVol.interZMVol + slabStructVol.interPoleVol + slabStructVol.interTWallVol + slabStructVol.interGirderVol + slabStructVol.interBoardVol + slabStructVol.interJSJVol + slabStructVol.interDGVol) / 1000 / 1000 / 1000)
        End If
        ' Starts at 0 before it is passed to GetAddfloor. Whatever value it holds afterwards is
        ' written into the characteristic and may become a multiplier.
        Dim addFilff As Integer = 0
        If ZJCCondition > 0 Then
            ' This runs whenever ZJCCondition is positive, whichever volume path was taken. It
            ' appends to the existing remark rather than replacing it.
            calcResult.remark += GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, addFilff) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
            calcResult.characteristic = characteristic & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11392) & CStr(addFilff) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4646)
        End If
        ' Only when this split mode is chosen is the whole formula wrapped and the result
        ' multiplied by addFilff. If addFilff stays 0, the result becomes 0.
        If ZJCCondition > 0 AndAlso CGSplitMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then
            calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8052) & calcResult.formula & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11406) & CStr(addFilff)
            calcResult.result *= addFilff
        End If
        ' Runs on every path that did not return early. It reports the blocks collected in
        ' totalColBoardBlock together with the final calcResult.
        GetDedectionsCheckContent(curEle, totalColBoardBlock, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
