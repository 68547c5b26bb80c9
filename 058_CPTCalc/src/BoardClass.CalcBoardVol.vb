' Computes a board's deducted volume and a readable formula for it, writing both into calcResult.
' The rule codes in arrRule decide which neighbouring element collections are gathered into a
' BoardInterElem. If the board is standard, no gathered rule marked an intersection and xs is 1, a
' quick formula path is used: area times Ply minus hole, girder, wall, joint and overlap volumes.
' Otherwise GetBoardSubVol subtracts intersecting solids from a base volume. A slab part can then
' be added through GetSlabSubVol, and GetDedectionsCheckContent always records the deductions at
' the end, including on the early exit.
Imports System.Math
Imports Autodesk.Revit.DB
Imports CadLib
Imports EWDrawLib
Imports CPTEWDraw
Imports CPTComp
Imports CPTDatabase.OldInterface
Imports CPTDatabase
Imports Graphics2DLib
Imports GraphicsMathLib
Imports ElevationLib
Imports ComponentLib
Imports CommonLib
Imports CptLib
Imports PagingControlLib
Imports RuleLib
Imports CPTXmlAndJson
Partial Public Class BoardClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Values are kept at the 1000 scale used by the formula and divided back at output: areas by
    ''' 1000/1000, volumes by 1000/1000/1000. calcResult is ByRef and receives formula and result.
    ''' colCheckContent is filled along the way by the helper calls and handed to
    ''' GetDedectionsCheckContent.
    ''' </summary>
    Public Sub CalcBoardVol(ByVal curSolid As Solid, ByVal holeSolid As Solid, ByVal area As Double, ByVal tempAreastr As String, ByVal volume As Double, ByVal isStander As Boolean, ByVal xs As Double,
               ByVal IsMultiDraw As Boolean, ByVal slabSolid As Solid, ByVal slabFormulaVol As Double, ByVal slabFormula As String, ByVal arrRule As ArrayList,
               ByVal colEndCrossGirder As Collection, ByVal colJSJParam As Collection, ByVal colJSJHoleParam As Collection, ByVal colDGParam As Collection, ByVal volPoleCondition As Double, ByVal holeCondition As Double, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' haveInter is set only by rules whose gathered elements turn out non-empty. These are the
        ' filtered rules (72, 104, 106, 133/138, 58, 110/112, 130, 140) and the direct rules 385
        ' to 388. Pole, girder, wall, board, hole and the 380 to 384 rules only collect elements,
        ' so they leave the quick formula path open.
        Dim colInterElem As New BoardInterElem, haveInter As Boolean = False  '校验面积规则
        Dim tempKPole As Collection = Nothing, tempQPole As Collection = Nothing
        Dim tempLGirder As Collection = Nothing, tempCGirder As Collection = Nothing, tempKGirder As Collection = Nothing, tempDGirder As Collection = Nothing
        Dim colCheckContent As New Collection
        Dim tempJsj As Collection = Nothing
        Dim tempDGParam As Collection = Nothing
        Dim haveHole As Boolean = False, haveGirder As Boolean = False, isChange As Boolean = False
        ' With a null or empty rule list nothing is collected, haveInter stays False, and the path
        ' depends only on isStander and xs.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            '获取扣减规则墙体
            If arrRule.Contains("52") Then
                ' Pole rules just pick a source collection here. The two picks are merged into
                ' colInterPole further down.
                tempKPole = colKPole
            End If
            If arrRule.Contains("53") Then
                tempQPole = colQPole
            End If
            If arrRule.Contains("72") Then
                ' Only the elements that FilterIntersectElement returns for curEle are kept. A
                ' non-empty result forces the solid-based path.
                colInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If colInterElem.colInterZD IsNot Nothing AndAlso colInterElem.colInterZD.Count > 0 Then
                    haveInter = True
                End If
            End If
            If arrRule.Contains("104") Then
                colInterElem.colInterMTJ = FilterIntersectElement(curEle, colMTJ, True)
                If colInterElem.colInterMTJ IsNot Nothing AndAlso colInterElem.colInterMTJ.Count > 0 Then
                    haveInter = True
                End If
            End If
            If arrRule.Contains("106") Then
                colInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If colInterElem.colInterJCL IsNot Nothing AndAlso colInterElem.colInterJCL.Count > 0 Then
                    haveInter = True
                End If
            End If
            ' Either of the two codes enables the same collection, so listing both has the same
            ' effect as listing one.
            If arrRule.Contains("133") OrElse arrRule.Contains("138") Then
                colInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If colInterElem.colInterTXJC IsNot Nothing AndAlso colInterElem.colInterTXJC.Count > 0 Then
                    haveInter = True
                End If
            End If
            If arrRule.Contains("58") Then
                colInterElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If colInterElem.colInterSBJC IsNot Nothing AndAlso colInterElem.colInterSBJC.Count > 0 Then
                    haveInter = True
                End If
            End If
            If arrRule.Contains("110") OrElse arrRule.Contains("112") Then
                colInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If colInterElem.colInterDLJC IsNot Nothing AndAlso colInterElem.colInterDLJC.Count > 0 Then
                    haveInter = True
                End If
            End If
            If arrRule.Contains("130") Then
                colInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If colInterElem.colInterZM IsNot Nothing AndAlso colInterElem.colInterZM.Count > 0 Then
                    haveInter = True
                End If
            End If
            If arrRule.Contains("140") Then
                colInterElem.colInterXG = FilterIntersectElement(curEle, colXG, True)
                If colInterElem.colInterXG IsNot Nothing AndAlso colInterElem.colInterXG.Count > 0 Then
                    haveInter = True
                End If
            End If
            If arrRule.Contains("337") Then
                ' Unlike the filtered rules, this collection is taken whole and does not touch
                ' haveInter.
                colInterElem.colInterHJD = colHJD
            End If
            If arrRule.Contains("339") Then
                colInterElem.colInterBoard = colFloor
                colInterElem.colInterBoard1 = colCrossBoard1
                colInterElem.colInterBoard2 = colCrossBoard2
            End If
            If arrRule.Contains("340") Then
                ' haveHole is what later enables hole deduction in the quick path. holeSolid is
                ' handed to the solid path through colInterElem.
                haveHole = True
                colInterElem.holeSolid = holeSolid
            End If
            If arrRule.Contains("338") Then
                colInterElem.colInterTWall = colTwall
            End If

            ' Each girder rule sets haveGirder, which CalcGirderAndTWallVol receives as a flag.
            If arrRule.Contains("57") Then
                tempLGirder = colLGirder
                haveGirder = True
            End If
            If arrRule.Contains("135") Then
                tempCGirder = colCGirder
                haveGirder = True
            End If
            If arrRule.Contains("134") Then
                tempKGirder = colKGirder
                haveGirder = True
            End If
            If arrRule.Contains("63") Then
                tempDGirder = colDGirder
                haveGirder = True
            End If
            If arrRule.Contains("74") Then
                ' The joint rule supplies both the parameter collection used by the quick path and
                ' the element collection used by the solid path.
                tempJsj = colJSJParam
                colInterElem.colInterJsj = colJSJ
            End If
            If arrRule.Contains("116") Then
                tempDGParam = colDGParam
                colInterElem.colInterDG = colDG
            End If
            If arrRule.Contains("341") Then
                ' isChange gates the slab block at the end, together with slabFormulaVol > 0.
                isChange = True
                colInterElem.colInterSlabEdge = colSlabEdge1
            End If
            ' AddTwoCollection takes two sources and a target. The two girder calls both target
            ' colInterGirder, so all four girder picks are combined there.
            AddTwoCollection(tempKPole, tempQPole, colInterElem.colInterPole)
            AddTwoCollection(tempLGirder, tempCGirder, colInterElem.colInterGirder)
            AddTwoCollection(tempKGirder, tempDGirder, colInterElem.colInterGirder)
            If arrRule.Contains("380") Then
                colInterElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("381") Then
                colInterElem.colInterYZL = colYZL
            End If
            If arrRule.Contains("382") Then
                ' Both 382 and 383 copy into colInterYZQ, so the two sources share one target
                ' collection.
                CopyCollection(colYZQ, colInterElem.colInterYZQ)
            End If
            If arrRule.Contains("383") Then
                CopyCollection(colYZNEQ, colInterElem.colInterYZQ)
            End If
            If arrRule.Contains("384") Then
                colInterElem.colInterYZB = colYZB
            End If
            If arrRule.Contains("385") Then
                colInterElem.colInterYZYTB = colYZYTB
                If colInterElem.colInterYZYTB IsNot Nothing AndAlso colInterElem.colInterYZYTB.Count > 0 Then
                    haveInter = True
                End If
            End If
            If arrRule.Contains("386") Then
                colInterElem.colInterYZKTB = colYZKTB
                If colInterElem.colInterYZKTB IsNot Nothing AndAlso colInterElem.colInterYZKTB.Count > 0 Then
                    haveInter = True
                End If
            End If
            If arrRule.Contains("387") Then
                colInterElem.colInterYZLT = colYZLT
                If colInterElem.colInterYZLT IsNot Nothing AndAlso colInterElem.colInterYZLT.Count > 0 Then
                    haveInter = True
                End If
            End If
            If arrRule.Contains("388") Then
                colInterElem.colInterBJY = colBJY
                If colInterElem.colInterBJY IsNot Nothing AndAlso colInterElem.colInterBJY.Count > 0 Then
                    haveInter = True
                End If
            End If
        End If

        '如果面积可以满足计算，则运用
        If isStander AndAlso Not haveInter AndAlso Abs(xs - 1) < 0.00001 Then
            ' All deduction accumulators start at zero, so any deduction that no helper fills
            ' contributes nothing to the result.
            Dim tempHoleVol As Double, holeCollection As Collection = Nothing
            Dim tempYZLVol As Double, tempYZQVol As Double, tempYZNEQVol As Double, tempYZBVol As Double, tempYZZVol As Double
            Dim tempGirderVol As Double, tempTwallVol As Double, tempPoleVol As Double, tempjsjVol As Double, tempDGVol As Double, tempHJDVol As Double
            Dim tempZDVol As Double, tempMTJVol As Double, tempTXJCVol As Double, tempDLJCVol As Double, tempJCLVol As Double, tempSBJCVol As Double
            Dim tempOverlapArea As Double, tempPoleArea As Double, tempOverlapVol As Double, curDGVol As Double
            Dim boardHoleCollection As Collection = Nothing  '获取板洞口交集

            tempYZQVol = 0
            tempYZNEQVol = 0
            tempHoleVol = 0
            tempYZLVol = 0
            tempYZBVol = 0
            tempYZZVol = 0
            tempPoleVol = 0

            tempHJDVol = 0
            tempZDVol = 0
            tempJCLVol = 0
            tempMTJVol = 0
            tempTXJCVol = 0
            tempDLJCVol = 0
            tempSBJCVol = 0

            '板洞口不考虑交集
            If haveHole Then
                ' The hole value is only used when it reaches the holeCondition threshold below.
                ' boardHoleCollection is reused for the girder and overlap steps.
                tempHoleVol = GetBoardHoleArea(m_doc, m_app, curEle, holeCondition, CurGraphy, boardHoleCollection, Nothing, Nothing)
            End If
            ' The thresholds are scaled by 1000*1000 to match the scale of the stored values. The
            ' temp volume variables passed here are the ones that the formula and result read
            ' afterwards.
            CalcGirderAndTWallVol(colInterElem.colInterYZL, colInterElem.colInterPole, colInterElem.colInterHJD, colInterElem.colInterGirder, colInterElem.colInterTWall, Nothing, tempJsj, tempDGParam, haveGirder, boardHoleCollection, xs,
    colEndCrossGirder, volPoleCondition * 1000 * 1000, tempYZLVol, tempPoleVol, tempHJDVol, tempGirderVol, tempTwallVol, Nothing, tempjsjVol, tempDGVol, holeCollection, colCheckContent, tempYZQVol, colInterElem.colInterYZQ, tempYZBVol, colInterElem.colInterYZB, tempYZNEQVol, tempYZZVol, colInterElem.colInterYZZ)
            '根据影响("无论梁段/墙段是否与板净重叠，均扣除梁/墙结合部体积。"和"梁与板、墙与板重合，但尺寸一样，梁段不存在，仅计算结合部体积")考虑，都需要重新计算梁板墙。
            '此处代码修改为不管梁与板净重叠与否，均需要计算结合部体积，对应修改时间21/05/12

            If haveGirder Then
                Dim girderCount As Integer = colInterElem.colInterGirder.Count
            End If

            '获取结合面体积
            Dim tempNewBoardSolid As Collection = Nothing
            ' Board holes and the hole collection from the girder step are merged, so the overlap
            ' volume is measured against the board minus both.
            AddTwoCollection(boardHoleCollection, holeCollection, tempNewBoardSolid)
            GetBoardOverVolByEntity(curEle, CurGraphy, colInterElem.colInterBoard, tempNewBoardSolid, False, Nothing, tempOverlapVol, colCheckContent)

            ' Non-floor elements and multi-draw cases skip the deduction formula. They report the
            ' element's computed volume and still record check content before exiting.
            If Not TypeOf curEle Is Floor OrElse IsMultiDraw Then
                ' HOST_VOLUME_COMPUTED is in Revit's internal cubic feet; multiplying by 0.3048
                ' three times converts it to cubic metres.
                Dim planArea As Double = curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048
                calcResult.formula = Gstr22 + CTDbl(planArea)
                calcResult.result = planArea
                GetDedectionsCheckContent(curEle, colCheckContent, MemoryProperDataClass.CurType, countItem, calcResult)
                Exit Sub
            End If
            ' curDGVol is taken off the joint volume and restored whenever the hole is dropped, so
            ' the two adjustments cancel in that case.
            tempjsjVol -= curDGVol
            ' A hole smaller than holeCondition is not deducted. For example, holeCondition 0.5
            ' gives a threshold of 500000, so a hole value of 200000 becomes 0.
            If Not haveHole OrElse tempHoleVol < holeCondition * 1000 * 1000 Then
                tempHoleVol = 0
                tempjsjVol += curDGVol
            End If
            If Abs(xs - 1) < 0.00001 Then '如果是标准长度
                ' Areas are printed divided by 1000/1000 and volumes by 1000/1000/1000, so the
                ' formula shows values on the same scale as the result.
                calcResult.formula = Gstr111 + tempAreastr + Gstr112 + CTDbl(tempHoleVol / 1000 / 1000) + Gstr113 + CTDbl(tempOverlapArea / 1000 / 1000) +
    Gstr114 + CTDbl(tempPoleArea / 1000 / 1000) + Gstr115 + CTDbl(Ply / 1000) + Gstr116 + CTDbl(tempYZZVol / 1000 / 1000 / 1000) + Gstr117 + CTDbl(tempYZLVol / 1000 / 1000 / 1000) +
    Gstr118 + CTDbl(tempYZQVol / 1000 / 1000 / 1000) + Gstr119 + CTDbl(tempYZNEQVol / 1000 / 1000 / 1000) + Gstr204 + CTDbl(tempZDVol / 1000 / 1000 / 1000) +
    Gstr211 + CTDbl(tempMTJVol / 1000 / 1000 / 1000) +
    Gstr202 + CTDbl(tempTXJCVol / 1000 / 1000 / 1000) + Gstr210 + CTDbl(tempDLJCVol / 1000 / 1000 / 1000) +
    Gstr212 + CTDbl(tempJCLVol / 1000 / 1000 / 1000) + Gstr224 + CTDbl(tempSBJCVol / 1000 / 1000 / 1000) +
    Gstr120 + CTDbl(tempYZBVol / 1000 / 1000 / 1000) +
    Gstr207 + CTDbl(tempPoleVol / 1000 / 1000 / 1000) + Gstr205 + CTDbl(tempHJDVol / 1000 / 1000 / 1000) + Gstr120 + CTDbl(tempTwallVol / 1000 / 1000 / 1000) +
    Gstr208 + CTDbl(tempGirderVol / 1000 / 1000 / 1000) +
    Gstr207 + CTDbl(tempjsjVol / 1000 / 1000 / 1000) + Gstr504 + CTDbl(tempDGVol / 1000 / 1000 / 1000) + Gstr418 + CTDbl(tempOverlapVol / 1000 / 1000 / 1000)
            Else '如果是非标准长度
                ' Same terms as the standard formula in a different order, led by Gstr121 and
                ' ending with xs after Gstr512.
                calcResult.formula = Gstr121 + tempAreastr + Gstr112 + CTDbl(tempHoleVol / 1000 / 1000) + Gstr113 + CTDbl(tempOverlapArea / 1000 / 1000) +
                 Gstr114 + CTDbl(tempPoleArea / 1000 / 1000) + Gstr115 + CTDbl(Ply / 1000) + Gstr116 + CTDbl(tempYZZVol / 1000 / 1000 / 1000) +
                    Gstr204 + CTDbl(tempZDVol / 1000 / 1000 / 1000) +
                    Gstr211 + CTDbl(tempMTJVol / 1000 / 1000 / 1000) +
                    Gstr202 + CTDbl(tempTXJCVol / 1000 / 1000 / 1000) + Gstr210 + CTDbl(tempDLJCVol / 1000 / 1000 / 1000) +
                    Gstr212 + CTDbl(tempJCLVol / 1000 / 1000 / 1000) + Gstr224 + CTDbl(tempSBJCVol / 1000 / 1000 / 1000) +
                 Gstr117 + CTDbl(tempYZLVol / 1000 / 1000 / 1000) +
                Gstr118 + CTDbl(tempYZQVol / 1000 / 1000 / 1000) + Gstr119 + CTDbl(tempYZNEQVol / 1000 / 1000 / 1000) +
                Gstr120 + CTDbl(tempYZBVol / 1000 / 1000 / 1000) +
                    Gstr207 + CTDbl(tempPoleVol / 1000 / 1000 / 1000) + Gstr205 + CTDbl(tempHJDVol / 1000 / 1000 / 1000) + Gstr120 + CTDbl(tempTwallVol / 1000 / 1000 / 1000) +
    Gstr208 + CTDbl(tempGirderVol / 1000 / 1000 / 1000) +
    Gstr207 + CTDbl(tempjsjVol / 1000 / 1000 / 1000) + Gstr504 + CTDbl(tempDGVol / 1000 / 1000 / 1000) + Gstr418 + CTDbl(tempOverlapVol / 1000 / 1000 / 1000) + Gstr512 + CTDbl(xs)
            End If
            ' Net area times Ply minus the volume deductions, scaled by xs and divided by 1000^3.
            ' For example, area 20000000 with Ply 120 and no deductions gives 2400000000/1e9 =
            ' 2.4.
            calcResult.result = ((area - tempHoleVol - tempOverlapArea - tempPoleArea) * Ply - tempYZZVol - tempYZLVol - tempYZQVol - tempYZNEQVol - tempYZBVol -
                                 tempPoleVol - tempHJDVol - tempTwallVol - tempGirderVol - tempjsjVol - tempDGVol - tempOverlapVol) * xs / 1000 / 1000 / 1000
        Else
            ' GetBoardSubVol subtracts the gathered elements from curSolid and returns each
            ' deducted volume separately in a BoardVolInfo.
            Dim volInfo As BoardVolInfo = GetBoardSubVol(curSolid, colInterElem, colCheckContent, countItem)
            ' Dividing the hole volume by Ply turns it back into an area for the threshold test,
            ' and Ply = 0 yields 0. For example, 240000000 / 120 = 2000000 is not below the
            ' threshold 500000 from holeCondition 0.5, so that hole is kept.
            If IIf(Ply = 0, 0, volInfo.interHoleVol / Ply) < holeCondition * 1000 * 1000 Then
                volInfo.interHoleVol = 0
            End If
            ' Standard boards take area*Ply*xs as the base. Others take the passed volume, which
            ' is used unscaled.
            If isStander Then
                If Abs(xs - 1) < 0.00001 Then '如果是标准长度
                    calcResult.formula = Gstr121 + tempAreastr + Gstr112 + CTDbl(Ply / 1000)
                Else '如果是非标准长度
                    calcResult.formula = Gstr121 + tempAreastr + Gstr112 + CTDbl(Ply / 1000) + Gstr122 + CTDbl(xs)
                End If
                ' For example, area 20000000, Ply 120 and xs 1.5 give 3.6.
                calcResult.result = area * Ply * xs / 1000 / 1000 / 1000
            Else
                calcResult.formula = Gstr22 + CTDbl(volume)
                calcResult.result = volume
            End If
            ' Each deduction from volInfo is appended to the formula after its label string.
            calcResult.formula += Gstr116 + CTDbl(volInfo.interYZZVol / 1000 / 1000 / 1000) + Gstr117 + CTDbl(volInfo.interYZLVol / 1000 / 1000 / 1000) + Gstr118 + CTDbl(volInfo.interYZQVol / 1000 / 1000 / 1000) +
    Gstr119 + CTDbl(volInfo.interYZNEQVol / 1000 / 1000 / 1000) +
    Gstr120 + CTDbl(volInfo.interYZBVol / 1000 / 1000 / 1000) +
    Gstr414 + CTDbl(volInfo.interYZYTBVol / 1000 / 1000 / 1000) + Gstr416 + CTDbl(volInfo.interYZKTBVol / 1000 / 1000 / 1000) + Gstr417 + CTDbl(volInfo.interYZLTVol / 1000 / 1000 / 1000) + Gstr332 + CTDbl(volInfo.interXGVol / 1000 / 1000 / 1000) + Gstr207 + CTDbl(volInfo.interZMVol / 1000 / 1000 / 1000) + Gstr204 + CTDbl(volInfo.interZDVol / 1000 / 1000 / 1000) + Gstr211 + CTDbl(volInfo.interMTJVol / 1000 / 1000 / 1000) +
                 Gstr202 + CTDbl(volInfo.interTXJCVol / 1000 / 1000 / 1000) + Gstr210 + CTDbl(volInfo.interDLJCVol / 1000 / 1000 / 1000) +
                 Gstr212 + CTDbl(volInfo.interJCLVol / 1000 / 1000 / 1000) + Gstr224 + CTDbl(volInfo.interSBJCVol / 1000 / 1000 / 1000) +
                 Gstr207 + CTDbl(volInfo.interPoleVol / 1000 / 1000 / 1000) + Gstr205 + CTDbl(volInfo.interHJDVol / 1000 / 1000 / 1000) +
                Gstr120 + CTDbl(volInfo.interTWallVol / 1000 / 1000 / 1000) +
                Gstr208 + CTDbl(volInfo.interGirderVol / 1000 / 1000 / 1000) +
                Gstr227 + CTDbl(volInfo.interBoardVol / 1000 / 1000 / 1000) +
                Gstr207 + CTDbl(volInfo.interJSJVol / 1000 / 1000 / 1000) + Gstr504 + CTDbl(volInfo.interDGVol / 1000 / 1000 / 1000) + Gstr418 + CTDbl(volInfo.interHoleVol / 1000 / 1000 / 1000)
            ' The summed deductions are divided by 1000^3 before subtracting, to match the scale
            ' of result.
            calcResult.result -= (volInfo.interXGVol + volInfo.interSBJCVol + volInfo.interJCLVol +
                                     volInfo.interDLJCVol + volInfo.interTXJCVol +
                                     volInfo.interZDVol + volInfo.interMTJVol + volInfo.interZMVol + volInfo.interPoleVol + volInfo.interTWallVol +
                                     volInfo.interGirderVol +
                                     volInfo.interBoardVol +
                                     volInfo.interJSJVol + volInfo.interDGVol + volInfo.interHoleVol + volInfo.interHJDVol) / 1000 / 1000 / 1000
        End If
        '获取相交楼板体积
        If isChange AndAlso slabFormulaVol > 0 Then
            Dim volInfo As BoardVolInfo = GetSlabSubVol(slabSolid, colInterElem, colCheckContent, countItem)
            calcResult.formula += Gstr430 + slabFormula + Gstr116 + CTDbl(volInfo.interYZZVol / 1000 / 1000 / 1000) + Gstr117 + CTDbl(volInfo.interYZLVol / 1000 / 1000 / 1000) + Gstr118 + CTDbl(volInfo.interYZQVol / 1000 / 1000 / 1000) +
    Gstr119 + CTDbl(volInfo.interYZNEQVol / 1000 / 1000 / 1000) +
    Gstr120 + CTDbl(volInfo.interYZBVol / 1000 / 1000 / 1000) +
    Gstr414 + CTDbl(volInfo.interYZYTBVol / 1000 / 1000 / 1000) + Gstr416 + CTDbl(volInfo.interYZKTBVol / 1000 / 1000 / 1000) + Gstr417 + CTDbl(volInfo.interYZLTVol / 1000 / 1000 / 1000) + Gstr204 + CTDbl(volInfo.interZDVol / 1000 / 1000 / 1000) + Gstr211 + CTDbl(volInfo.interMTJVol / 1000 / 1000 / 1000) +
                 Gstr202 + CTDbl(volInfo.interTXJCVol / 1000 / 1000 / 1000) + Gstr210 + CTDbl(volInfo.interDLJCVol / 1000 / 1000 / 1000) +
                 Gstr212 + CTDbl(volInfo.interJCLVol / 1000 / 1000 / 1000) + Gstr224 + CTDbl(volInfo.interSBJCVol / 1000 / 1000 / 1000) + Gstr207 + CTDbl(volInfo.interZMVol / 1000 / 1000 / 1000) +
                 Gstr207 + CTDbl(volInfo.interPoleVol / 1000 / 1000 / 1000) + Gstr120 + CTDbl(volInfo.interTWallVol / 1000 / 1000 / 1000) +
                Gstr208 + CTDbl(volInfo.interGirderVol / 1000 / 1000 / 1000) +
                Gstr227 + CTDbl(volInfo.interBoardVol / 1000 / 1000 / 1000) +
                Gstr207 + CTDbl(volInfo.interJSJVol / 1000 / 1000 / 1000) + Gstr504 + CTDbl(volInfo.interDGVol / 1000 / 1000 / 1000) + ""
            ' slabFormulaVol is added as given, while its deductions are scaled down. For example,
            ' 0.8 minus 100000000/1e9 adds 0.7.
            calcResult.result += (slabFormulaVol - (volInfo.interXGVol + volInfo.interSBJCVol + volInfo.interJCLVol + volInfo.interDLJCVol + volInfo.interTXJCVol +
                                     volInfo.interZDVol + volInfo.interMTJVol + volInfo.interZMVol + volInfo.interPoleVol + volInfo.interTWallVol +
                                     volInfo.interGirderVol +
                                     volInfo.interBoardVol +
                                     volInfo.interJSJVol + volInfo.interDGVol) / 1000 / 1000 / 1000)
        End If
        ' Both paths finish here so the collected check content reaches calcResult. The non-floor
        ' case made this same call before its early exit.
        GetDedectionsCheckContent(curEle, colCheckContent, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
