' Computes the formwork area of one girder and writes both a readable formula string and a numeric
' value into calcResult. The rule list decides which neighbouring element collections are attached
' to a GirderModuleInterElem and which intersection flags are raised. When one of several element
' kinds actually intersects a girder that is not flagged isAnGirder, only the gross area is
' written and CalcGirderMould takes over. Otherwise, if the height, board-thickness, cross-section
' or size test passes, a chain of helpers accumulates length and area deductions while sharing the
' left, right and bottom parameter collections and the colInterest list. One of four formulas then
' combines the gross area with those deductions, and the check-content helpers record the
' intersections and side faces.
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports CPTCalc.PubModule
Imports CPTCalc.ParamClass


Imports System.Collections.Generic
Imports CPTCalc.LoginData
Imports Autodesk.Revit.UI.Events
Imports CadLib
Imports System.Math
Imports CptLib
Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Fills calcResult by reading instance state (curEle, width, height, length and the element
    ''' collections) together with the arguments; arrRule selects which deductions apply. Of the
    ''' height thresholds, zccgHeightCondition is used only in the entry test, while
    ''' zcHeightCondition is used in both the entry test and the final formula tests. calcResult is
    ''' passed ByRef, and its remark is appended to rather than replaced. If no formula branch
    ''' matches, for example when isAnGirder is True and three-face moulding is off, formula and
    ''' result keep whatever values they had on entry.
    ''' </summary>
    Private Sub CalcKjlGDArea(ByVal listSideFace As List(Of Face), ByVal bottom As Face, _
            ByVal girderSides() As GraphicsBlock, ByVal dtLines() As GraphicsBlock, _
            ByVal xs As Integer, ByVal isAnGirder As Boolean, ByVal zcHeight As Double, _
            ByVal zcHeightCondition As Double, ByVal plyCondition As Double, _
            ByVal crossCondition As Double, ByVal arrRule As ArrayList, _
            ByVal thickestBoardPly As Double, ByVal colParallelGirder As Collection, ByVal colParallelGirderParam As Collection, _
            ByVal colCrossGirder1 As Collection, ByVal colCrossGirder2 As Collection, ByVal endCrossGirder As Collection, _
            ByVal colEndCrossWall As Collection, ByVal colTYTGParam As Collection, ByVal colYXParam As Collection, _
            ByVal colLJYParam As Collection, ByRef calcResult As CptLib.CalcResult, _
            ByVal countItem As String, ByVal zccgHeightCondition As Double, _
            ByVal sizeCondition As Boolean)
        ' Collects the neighbour collections chosen by the rules. It is handed whole to
        ' CalcGirderMould on the early path, and its individual members are passed to the
        ' deduction helpers on the main path.
        Dim girderInterModule As New GirderModuleInterElem
        ' Shared accumulator that every deduction helper receives and GetDedectionsCheckContent
        ' reads at the end, so the check content reflects every helper that ran.
        Dim colInterest As New Collection
        ' Raised only when a filtered or rule-selected collection is non-empty or a slanted column
        ' exists. When it is True and the girder is not isAnGirder, the detailed path is skipped
        ' entirely.
        Dim isIntersectElem As Boolean = False
        ' These inputs stay Nothing, and the flags below stay False, for every rule absent from
        ' arrRule, so the helpers receive Nothing for any deduction that is switched off.
        Dim colPoleParamAtGirderEnd As Collection = Nothing
        Dim colPolesInter As Collection = Nothing
        Dim colParallInter As Collection = Nothing
        Dim colParallParamInter As Collection = Nothing
        Dim colFloorInter As Collection = Nothing
        Dim colWallInter As Collection = Nothing
        Dim colHjdInter As Collection = Nothing
        Dim colGirderInterTYTGParam As Collection = Nothing
        Dim colGirderInterYXParam As Collection = Nothing
        Dim colGirderInterLJYParam As Collection = Nothing
        Dim colGirderInterLJY As Collection = Nothing
        Dim colStairsLandingInter As Collection = Nothing
        Dim isHasInterCrossGirder As Boolean = False
        Dim isHasInterSingleCrossGirder As Boolean = False
        Dim isHasInterCrossGirder3 As Boolean = False
        Dim isHasInterEndCrossGirder As Boolean = False
        Dim isHasInterWall As Boolean = False
        Dim isHasIntersecDT As Boolean = False
        Dim isHasInterLJY As Boolean = False
        Dim isHasInterRamp As Boolean = False
        ' Stays 0 unless the floor rule is present. With a positive plyCondition, that makes the
        ' "thicker board" clause of the later tests false and leaves the "thinner board" clause to
        ' be decided by the cross-section.
        Dim subThickestBoardPly As Double = 0
        ' An empty or Nothing rule list skips every branch here, so the area is computed with no
        ' neighbour deductions at all.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(mouldCalcOrders.剪切锥柱) Then
                ' The pole collection is attached whenever this rule is present, but only a
                ' slanted column among them routes the girder to the early CalcGirderMould path.
                colPolesInter = colKQZ
                girderInterModule.colInterPole = colKQZ

                Dim zzNumber As Double = 0
                ' Counts only FamilyInstance elements whose IsSlantedColumn is True; other element
                ' types in the collection are ignored. For example, two vertical columns and one
                ' slanted column give zzNumber = 1.
                For Each elem As Element In colKQZ
                    If TypeOf (elem) Is FamilyInstance Then
                        If TryCast(elem, FamilyInstance).IsSlantedColumn Then
                            zzNumber += 1
                        End If
                    End If
                Next
                If zzNumber > 0 Then
                    isIntersectElem = True
                End If
            End If

            If arrRule.Contains(mouldCalcOrders.对斜支撑柱拆分) Then
                ' Unlike the pole case, these collections are first narrowed by
                ' FilterIntersectElement against curEle, so the early path is taken only when
                ' something actually returned from the filter.
                girderInterModule.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not girderInterModule.colInterZM Is Nothing AndAlso girderInterModule.colInterZM.Count > 0 Then
                    isIntersectElem = True
                End If
            End If
            If arrRule.Contains(mouldCalcOrders.对型钢楼梯拆分) Then
                ' The stairs collection is used unfiltered, so any non-empty stairs collection
                ' triggers the early path.
                girderInterModule.colInterStairs = colStairs

                If Not girderInterModule.colInterStairs Is Nothing AndAlso girderInterModule.colInterStairs.Count > 0 Then
                    isIntersectElem = True
                End If

            End If
            ' The four wall-related rules all attach the same wall collection, but each raises a
            ' different flag. Those flags tell CalcModulePoleWallArea and CalcGirderMould which
            ' kind of wall deduction to perform.
            If arrRule.Contains(mouldCalcOrders.剪切天正墙) Then
                colWallInter = colTwall
                girderInterModule.colInterTWall = colTwall
                isHasInterWall = True
            End If

            If arrRule.Contains(mouldCalcOrders.剪切天正墙线) OrElse arrRule.Contains(mouldCalcOrders.剪切天正墙线扣减模板) Then
                colWallInter = colTwall
                girderInterModule.colInterTWall = colTwall
                isHasIntersecDT = True
            End If


            If arrRule.Contains(mouldCalcOrders.与天正楼梯剪切扣减) Then
                colWallInter = colTwall
                girderInterModule.colInterTWall = colTwall
                isHasInterLJY = True
            End If

            If arrRule.Contains(mouldCalcOrders.与天正坡道剪切扣减) Then
                colWallInter = colTwall
                girderInterModule.colInterTWall = colTwall
                isHasInterRamp = True
            End If

            ' Several rules assign colParallInter, always with colGirder, so the order of these
            ' checks does not change its value.
            If arrRule.Contains(mouldCalcOrders.剪切过梁) Then
                colParallInter = colGirder
            End If
            If arrRule.Contains(mouldCalcOrders.剪切其他构件4203) Then
                girderInterModule.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)

                If Not girderInterModule.colInterMTJ Is Nothing AndAlso girderInterModule.colInterMTJ.Count > 0 Then
                    isIntersectElem = True
                End If

            End If
            ' Either of the two rule entries enables the same filtered collection. Listing both in
            ' arrRule has the same effect as listing one.
            If arrRule.Contains(mouldCalcOrders.剪切其他构件4204) OrElse arrRule.Contains(mouldCalcOrders.剪切其他构件4208) Then
                girderInterModule.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)

                If Not girderInterModule.colInterDLJC Is Nothing AndAlso girderInterModule.colInterDLJC.Count > 0 Then
                    isIntersectElem = True
                End If

            End If

            If arrRule.Contains(mouldCalcOrders.剪切其他构件4207) Then
                girderInterModule.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If Not girderInterModule.colInterJSJ Is Nothing AndAlso girderInterModule.colInterJSJ.Count > 0 Then
                    isIntersectElem = True
                End If

            End If
            If arrRule.Contains(mouldCalcOrders.剪切其他构件4209) Then
                girderInterModule.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not girderInterModule.colInterJCL Is Nothing AndAlso girderInterModule.colInterJCL.Count > 0 Then
                    isIntersectElem = True
                End If

            End If
            ' The two rule entries share one filtered collection, just as the pair above does.
            If arrRule.Contains(mouldCalcOrders.剪切其他构件4202) OrElse arrRule.Contains(mouldCalcOrders.与通丝松木剪切后重新放置扣件) Then
                girderInterModule.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If Not girderInterModule.colInterTXJC Is Nothing AndAlso girderInterModule.colInterTXJC.Count > 0 Then
                    isIntersectElem = True
                End If
            End If
            If arrRule.Contains(mouldCalcOrders.剪切方形支撑柱) Then
                girderInterModule.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If Not girderInterModule.colInterSBJC Is Nothing AndAlso girderInterModule.colInterSBJC.Count > 0 Then
                    isIntersectElem = True
                End If
            End If
            '与板一起剪切
            If arrRule.Contains(mouldCalcOrders.剪切模板) Then
                colFloorInter = colFloor
                girderInterModule.colInterBoard = colFloor
                subThickestBoardPly = thickestBoardPly
            End If
            ' Only this rule supplies colHjdInter, which CalcHJDLen1 later turns into the length
            ' subtracted from the girder length.
            If arrRule.Contains(mouldCalcOrders.与混凝土底板剪切去除交集) Then
                colHjdInter = colHJD
                girderInterModule.colInterHJD = colHJD
            End If
            ' The parameter collection goes to the side-face deduction, while the element
            ' collection goes to the module for the early path.
            If arrRule.Contains(mouldCalcOrders.剪切天正通廊) Then
                colGirderInterTYTGParam = colTYTGParam
                girderInterModule.colInterTYTG = colTYTG
            End If
            ' Three-face moulding adds the bottom width to the gross perimeter in every formula
            ' below and enables the bottom-face deduction.
            If arrRule.Contains(mouldCalcOrders.三面翻模) Then
                isHasInterCrossGirder3 = True
            End If
            '处理过梁与横梁的相互剪切
            If arrRule.Contains(mouldCalcOrders.剪切横梁) Then
                colParallInter = colGirder
                colParallParamInter = colParallelGirderParam
                girderInterModule.colInterGirder1 = colCrossGirder1
                girderInterModule.colInterGirder2 = colCrossGirder2
                isHasInterCrossGirder = True
            End If
            ' isHasInterSingleCrossGirder is consulted only when isHasInterCrossGirder is False,
            ' so the two-sided rule takes precedence when both are listed.
            If arrRule.Contains(mouldCalcOrders.剪切单面横梁) Then
                colParallInter = colGirder
                colParallParamInter = colParallelGirderParam
                girderInterModule.colInterGirder1 = colCrossGirder1
                isHasInterSingleCrossGirder = True
            End If
            '处理过梁与端部横梁的相互剪切
            If arrRule.Contains(mouldCalcOrders.剪切端部横梁) Then
                isHasInterEndCrossGirder = True
            End If

            '处理过梁与楼梯平台的剪切
            If arrRule.Contains(mouldCalcOrders.与楼梯平台剪切) Then
                colStairsLandingInter = colStairsLanding
                girderInterModule.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains(mouldCalcOrders.剪切圆形支撑柱) Then
                colGirderInterYXParam = colYXParam
                girderInterModule.colInterYX = colYX
            End If

            '处理过梁与异形附属的剪切
            If arrRule.Contains(mouldCalcOrders.剪切异形附属) Then
                colGirderInterLJYParam = colLJYParam
                colGirderInterLJY = colLJY
                girderInterModule.colInterLJY = colLJY
            End If
            If arrRule.Contains(mouldCalcOrders.与预埋件楔形塞周长剪切) Then
                colPoleParamAtGirderEnd = colYP
                girderInterModule.colInterYP = colYP
            End If
            '与预制砼制品剪切
            If arrRule.Contains(mouldCalcOrders.与预制砼制品剪切) Then
                girderInterModule.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(mouldCalcOrders.与挂板剪切) Then
                girderInterModule.colInterYZL = colYZL
            End If
            ' Both of these rules copy into the same colInterYZQ collection, so they feed a single
            ' deduction total, totalSubYZQArea.
            If arrRule.Contains(mouldCalcOrders.与预制砼凿模剪切) Then
                CopyCollection(colYZQ, girderInterModule.colInterYZQ)
            End If
            If arrRule.Contains(mouldCalcOrders.与预制砼临时封头预制砼碗扣式封头剪切) Then
                CopyCollection(colYZNEQ, girderInterModule.colInterYZQ)
            End If

            '处理过梁与预制砼包梁的剪切
            If arrRule.Contains(mouldCalcOrders.与预制砼包梁剪切) Then
                girderInterModule.colInterYZB = colYZB
            End If
            ' These last three collections are attached unfiltered. Any non-empty one sends the
            ' girder down the early path.
            If arrRule.Contains(mouldCalcOrders.与预制砼通放梁) Then
                girderInterModule.colInterYZYTB = colYZYTB
                If Not girderInterModule.colInterYZYTB Is Nothing AndAlso girderInterModule.colInterYZYTB.Count > 0 Then
                    isIntersectElem = True
                End If

            End If
            If arrRule.Contains(mouldCalcOrders.与预制砼洛脱模剪切) Then
                girderInterModule.colInterYZLT = colYZLT
                If Not girderInterModule.colInterYZLT Is Nothing AndAlso girderInterModule.colInterYZLT.Count > 0 Then
                    isIntersectElem = True
                End If

            End If
            If arrRule.Contains(mouldCalcOrders.与预制砼可拆式电梯井剪切) Then
                girderInterModule.colInterYZKTB = colYZKTB
                If Not girderInterModule.colInterYZKTB Is Nothing AndAlso girderInterModule.colInterYZKTB.Count > 0 Then
                    isIntersectElem = True
                End If

            End If
        End If
        ' Every accumulator starts at 0 and only the helpers in the block below change it. When
        ' the entry test fails, the formulas reduce to the gross area minus nothing.
        Dim totalSubYZZArea As Double = 0
        Dim totalSubPoleArea As Double = 0
        Dim totalSubYZLArea As Double = 0
        Dim totalSubYZBArea As Double = 0
        Dim totalSubYZQArea As Double = 0
        Dim totalSubWallArea As Double = 0
        Dim totalSubWallLineArea As Double = 0
        Dim crossGirderLength As Double = 0
        Dim crossGirderArea As Double = 0
        Dim crossGirderAddArea As Double = 0
        Dim subLeftLength As Double = 0
        Dim subRightLength As Double = 0
        Dim totalSubEndCrossArea As Double = 0
        Dim totalSubGirderSideArea As Double = 0
        Dim totalSubBoardArea As Double = 0
        Dim totalSubLandingArea As Double = 0
        Dim totalSubTYTGArea As Double = 0
        Dim totalSubLJYArea As Double = 0
        Dim totalSubYPArea As Double = 0
        Dim totalEndCrossMouldArea As Double = 0
        Dim hjdLength As Double = 0
        ' VB gives And higher precedence than OrElse, so this reads as: height above
        ' zccgHeightCondition, or (height below zcHeightCondition and thickest board above
        ' plyCondition), or (height below zcHeightCondition, board below plyCondition and
        ' width*height above crossCondition), or sizeCondition. Example: height 3000 against 4000,
        ' board 120 against 250, and 300*700 = 210000 against 200000 passes on the third clause. A
        ' height exactly equal to zcHeightCondition, or a board exactly equal to plyCondition,
        ' fails the two middle clauses.
        If zcHeight > zccgHeightCondition OrElse zcHeight < zcHeightCondition And subThickestBoardPly > plyCondition _
               OrElse zcHeight < zcHeightCondition And subThickestBoardPly < plyCondition And width * height > crossCondition _
               OrElse sizeCondition Then
            '处理过梁模板与其他构建之间的剪切问题
            If isIntersectElem AndAlso Not isAnGirder Then
                ' On this path the remark is appended only when the height exceeds
                ' PubModule.CGCondition. The main path below appends it whenever
                ' isGirderAmountByHeight is set.
                If isGirderAmountByHeight Then
                    If zcHeight > PubModule.CGCondition Then
                        calcResult.remark &= "高度:" & CTDbl(zcHeight) & ">"
                    End If
                End If

                ' Writes only the gross area before handing over. With height 600, width 300 and
                ' length 6000, three-face gives (2x0.6+0.3)x6 = 9 and two-face gives 2x0.6x6 =
                ' 7.2. Any deductions are left to CalcGirderMould, which receives calcResult.
                If isHasInterCrossGirder3 Then
                    calcResult.formula = "(2x" & CTDbl(height / 1000) & "+" & CTDbl(width / 1000) & ")" & "x" & CTDbl(length / 1000)
                    calcResult.result = (2 * (height / 1000) + width / 1000) * (length / 1000)
                Else
                    calcResult.formula = "2x" & CTDbl(height / 1000) & "x" & CTDbl(length / 1000)
                    calcResult.result = (2 * (height / 1000) * (length / 1000))
                End If
                CalcGirderMould(girderInterModule, isHasInterWall, isHasIntersecDT, isHasInterLJY, isHasInterRamp, _
                                isHasInterCrossGirder3, isHasInterEndCrossGirder, countItem, calcResult)
                ' Leaving here also skips the final check-content calls, so they run only for the
                ' main path.
                Exit Sub
            End If

            ' The string ends with ">" and no comparison value; any threshold text must come from
            ' later appends to the remark.
            If isGirderAmountByHeight Then
                calcResult.remark &= "高度:" & CTDbl(zcHeight) & ">"
            End If
            ' These start as Nothing and are passed, in the same variables, to each helper that
            ' follows. The order of calls below therefore decides which parameters each later
            ' helper sees.
            Dim girderBlocks() As GraphicsBlock = Nothing
            Dim colBottomParam As Collection = Nothing
            Dim colLeftParam As Collection = Nothing
            Dim colRightParam As Collection = Nothing
            Dim colHjdParam As Collection = Nothing
            ' The returned length is subtracted from the girder length in all four formulas, so it
            ' reduces the gross area by the full perimeter times that length.
            hjdLength = CalcHJDLen1(colHjdInter, girderBlocks, colBottomParam, colHjdParam, colInterest)
            ' The bottom parameters are merged into the left and right parameter collections
            ' before the side-face deductions run, so those deductions can take them into account.
            AddParam(colLeftParam, colBottomParam)
            AddParam(colRightParam, colBottomParam)
            ' Accumulates the pole, wall, wall-line and precast deductions into the totals passed
            ' here. It receives PubModule.CGCondition and zcDownHeight as its height limits, not
            ' the zcHeightCondition argument.
            CalcModulePoleWallArea(curEle, girderSides, isHasInterCrossGirder3, False, isHasInterWall, isHasIntersecDT, _
                                   isHasInterLJY, isHasInterRamp, girderInterModule.colInterYZL, colPolesInter, colWallInter, _
                                   False, PubModule.CGCondition, CDbl(zcDownHeight), girderBlocks, totalSubPoleArea, _
                                   totalSubWallArea, totalSubWallLineArea, colBottomParam, colLeftParam, colRightParam, _
                                   colInterest, totalSubYZLArea, girderInterModule.colInterYZQ, totalSubYZQArea, _
                                   girderInterModule.colInterYZB, totalSubYZBArea, totalSubYZZArea, girderInterModule.colInterYZZ)
            Dim colCrossParam As Collection = Nothing
            ' For two-sided cross girders, this computes crossGirderLength, crossGirderArea and
            ' crossGirderAddArea. It then merges the resulting cross parameters into all three
            ' face collections so the later side and bottom deductions can see them.
            If isHasInterCrossGirder Then
                Dim crossGirderOtherLength As Double = 0
                GetCrossGirderLengthArea2017_New(curEle, girderSides, isHasInterCrossGirder3, False, girderBlocks, _
                                                 colLeftParam, colRightParam, colParallInter, crossGirderLength, _
                                                 crossGirderArea, crossGirderOtherLength, colCrossParam, _
                                                 crossGirderAddArea, 0, colInterest)
                AddParam(colBottomParam, colCrossParam)
                AddParam(colLeftParam, colCrossParam)
                AddParam(colRightParam, colCrossParam)
            End If
            If Not isHasInterCrossGirder Then
                ' The single-sided case produces subLeftLength, subRightLength and
                ' totalSubEndCrossArea instead. Only the formulas without two-sided cross girders
                ' use those values.
                If isHasInterSingleCrossGirder Then
                    Dim crossGirderPosInfos As New ElementArray
                    Dim paraGirderPosInfos As New ElementArray
                    Dim girderEndPointInters As Collection = Nothing
                    Dim crossGirderHeight As Double = 0
                    Dim endPointSubLength As Double = 0
                    GetCrossGirderLength(colParallInter, girderSides, isHasInterCrossGirder3, colLeftParam, colRightParam, _
                                         girderBlocks, subLeftLength, subRightLength, crossGirderPosInfos, _
                                         paraGirderPosInfos, colCrossParam, crossGirderHeight, totalSubEndCrossArea, _
                                         girderEndPointInters, colInterest)
                    ' Runs after GetCrossGirderLength because it consumes the position arrays and
                    ' the end-point intersections that call fills. It also takes the left and
                    ' right subtraction lengths.
                    SubEndPointGirder(curEle, girderBlocks, crossGirderPosInfos, paraGirderPosInfos, subRightLength, _
                                      subLeftLength, endPointSubLength, colCrossParam, girderEndPointInters, colInterest)
                    AddParam(colBottomParam, colCrossParam)
                    AddParam(colLeftParam, colCrossParam)
                    AddParam(colRightParam, colCrossParam)
                End If
            End If
            Dim subCrossGirderArea As Double = 0
            ' Indexes 0 and 1 are treated as the left and right sides and are paired with
            ' colLeftParam and colRightParam, so girderSides needs at least two entries here. Both
            ' calls add into the same running totals.
            If girderSides IsNot Nothing Then
                totalSubGirderSideArea += GetGirderSideSubModule(curEle, girderSides(0), xs, colFloorInter, colStairsLandingInter, _
                    colParallelGirder, colParallParamInter, colLeftParam, colGirderInterTYTGParam, colGirderInterYXParam, _
                    colGirderInterLJYParam, colPoleParamAtGirderEnd, False, subCrossGirderArea, totalSubBoardArea, _
                    totalSubLandingArea, totalSubTYTGArea, totalSubLJYArea, totalSubYPArea, colInterest)
                totalSubGirderSideArea += GetGirderSideSubModule(curEle, girderSides(1), xs, colFloorInter, colStairsLandingInter, _
                    colParallelGirder, colParallParamInter, colRightParam, colGirderInterTYTGParam, colGirderInterYXParam, _
                    colGirderInterLJYParam, colPoleParamAtGirderEnd, False, subCrossGirderArea, totalSubBoardArea, _
                    totalSubLandingArea, totalSubTYTGArea, totalSubLJYArea, totalSubYPArea, colInterest)
            End If
            ' The bottom face is formed only in three-face moulding, so its deduction is added to
            ' totalSubLJYArea only then. colParallParamInter is passed for two parameter slots.
            If isHasInterCrossGirder3 Then
                totalSubLJYArea += GetGirderBottomSubArea(colGirderInterLJY, colBottomParam, colFloorInter, colParallParamInter, _
                    colParallParamInter, subCrossGirderArea, totalSubGirderSideArea, colInterest)
            End If
            ' subCrossGirderArea is added to both totals. The cross-girder formulas subtract
            ' crossGirderArea and the others subtract totalSubEndCrossArea, so it is deducted
            ' exactly once whichever formula is chosen.
            crossGirderArea += subCrossGirderArea
            totalSubEndCrossArea += subCrossGirderArea
            totalEndCrossMouldArea = 0
            ' totalEndCrossMouldArea is added, not subtracted, in every formula, and it stays 0
            ' unless the end-cross rule is present.
            If isHasInterEndCrossGirder Then
                totalEndCrossMouldArea = 0
                Dim polygonLength As Double = 0
                Dim polygonHeight As Double = 0
                Dim colPolygonInter As Collection = Nothing
                Dim polygonBottomFace As Face = Nothing
                Dim polygonLeftLength As Double = 0
                Dim polygonRightLength As Double = 0
                Dim listPolygonFace As New List(Of Face)
                ' Measures the polygonal girder and collects its intersecting elements and bottom
                ' face. GetPolygonGirderIntersectMouldArea2 then uses these to compute the added
                ' end-cross mould area.
                GetPolygonGirderMBLength(PubModule.m_app, curEle, polygonLength, 0, polygonHeight, colPolygonInter, _
                                         polygonBottomFace, polygonLeftLength, polygonRightLength, listSideFace, listPolygonFace)
                GetPolygonGirderIntersectMouldArea2(curEle, isHasInterWall, isHasIntersecDT, isHasInterLJY, isHasInterRamp, _
                                                    isHasInterEndCrossGirder, colPolygonInter, girderInterModule, _
                                                    isHasInterCrossGirder3, polygonBottomFace, totalEndCrossMouldArea, _
                                                    colInterest, countItem, False)
            End If
        End If


        ' These tests use zcHeightCondition alone and run even when the entry test above failed.
        ' In that case every total is still 0, and the result is just the gross area when a test
        ' passes.
        If isHasInterCrossGirder3 Then
            If isHasInterCrossGirder Then
                If zcHeight > zcHeightCondition OrElse subThickestBoardPly > plyCondition OrElse _
                      width * height > crossCondition OrElse sizeCondition Then
                    ' The formula string shows crossGirderLength and hjdLength as separate
                    ' subtracted terms. The numeric result instead multiplies their sum by the
                    ' perimeter (width + 2*height), so the string and the number can differ.
                    calcResult.formula = "(2x" & CTDbl(height / 1000) & "+" & CTDbl(width / 1000) & ")" & "x" & _
                        CTDbl(length / 1000) & "-" & CTDbl(crossGirderLength / 1000) & "-" & CTDbl(hjdLength / 1000) & _
                        "-" & CTDbl(crossGirderArea / 1000 / 1000) & "-" & CTDbl(totalSubYZZArea / 1000 / 1000) & _
                        "-" & CTDbl(totalSubPoleArea / 1000 / 1000) & "-" & CTDbl(totalSubYZLArea / 1000 / 1000) & _
                        "-" & CTDbl(totalSubYZBArea / 1000 / 1000) & "-" & CTDbl(totalSubYZQArea / 1000 / 1000) & _
                        "-" & CTDbl(totalSubWallArea / 1000 / 1000) & "-" & CTDbl(totalSubWallLineArea / 1000 / 1000) & _
                        "-" & CTDbl(totalSubGirderSideArea / 1000 / 1000) & "-" & CTDbl(totalSubBoardArea / 1000 / 1000) & _
                        "-" & CTDbl(totalSubLandingArea / 1000 / 1000) & "-" & CTDbl(totalSubLJYArea / 1000 / 1000) & _
                        "-" & CTDbl(totalSubTYTGArea / 1000 / 1000) & "-" & CTDbl(totalSubYPArea / 1000 / 1000) & _
                        "+" & CTDbl(crossGirderAddArea / 1000 / 1000) & "+" & CTDbl(totalEndCrossMouldArea / 1000 / 1000)
                    ' Worked case: width 300, height 600, length 6000, crossGirderLength 400, all
                    ' other terms 0 gives 1500*5600 = 8,400,000. That is divided by 1000 twice to
                    ' give 8.4.
                    calcResult.result = ((width + 2 * height) * (length - crossGirderLength - hjdLength) + crossGirderAddArea + totalEndCrossMouldArea _
                       - totalSubYZZArea - totalSubPoleArea - totalSubYZLArea - totalSubYZBArea - totalSubYZQArea - crossGirderArea _
                       - totalSubWallArea - totalSubWallLineArea - totalSubGirderSideArea - totalSubBoardArea - totalSubLandingArea _
                       - totalSubLJYArea - totalSubTYTGArea - totalSubYPArea) / 1000 / 1000
                End If
            ElseIf zcHeight > zcHeightCondition OrElse subThickestBoardPly > plyCondition OrElse _
                width * height > crossCondition OrElse sizeCondition Then
                calcResult.formula = "(2x" & CTDbl(height / 1000) & "+" & CTDbl(width / 1000) & ")" & "x" & _
                    CTDbl(length / 1000) & "-" & CTDbl(subLeftLength / 1000) & "-" & CTDbl(subRightLength / 1000) & _
                    "-" & CTDbl(hjdLength / 1000) & "-" & CTDbl(totalSubYZZArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubPoleArea / 1000 / 1000) & "-" & CTDbl(totalSubYZLArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubYZBArea / 1000 / 1000) & "-" & CTDbl(totalSubYZQArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubWallArea / 1000 / 1000) & "-" & CTDbl(totalSubWallLineArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubEndCrossArea / 1000 / 1000) & "-" & CTDbl(totalSubGirderSideArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubBoardArea / 1000 / 1000) & "-" & CTDbl(totalSubLandingArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubLJYArea / 1000 / 1000) & "-" & CTDbl(totalSubTYTGArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubYPArea / 1000 / 1000) & "+" & CTDbl(totalEndCrossMouldArea / 1000 / 1000)
                ' Example: width 300, height 600, length 6000, subLeftLength 200, subRightLength
                ' 300 gives 1500*5500/1000/1000 = 8.25.
                calcResult.result = ((width + 2 * height) * (length - subLeftLength - subRightLength - hjdLength) + totalEndCrossMouldArea _
                   - totalSubYZZArea - totalSubPoleArea - totalSubYZLArea - totalSubYZBArea - totalSubYZQArea - totalSubWallArea _
                   - totalSubWallLineArea - totalSubEndCrossArea - totalSubGirderSideArea - totalSubBoardArea - totalSubLandingArea _
                   - totalSubLJYArea - totalSubTYTGArea - totalSubYPArea) / 1000 / 1000
            End If
        ElseIf isHasInterCrossGirder Then
            ' Two side faces only, so the perimeter is 2*height. This branch also requires Not
            ' isAnGirder, which the three-face branches do not check.
            If Not isAnGirder AndAlso (zcHeight > zcHeightCondition OrElse subThickestBoardPly > plyCondition OrElse _
                width * height > crossCondition OrElse sizeCondition) Then
                calcResult.formula = "2" & "x" & CTDbl(height / 1000) & "x" & _
                    CTDbl(length / 1000) & "-" & CTDbl(hjdLength / 1000) & "-" & CTDbl(crossGirderLength / 1000) & _
                    "-" & CTDbl(crossGirderArea / 1000 / 1000) & "-" & CTDbl(totalSubYZZArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubPoleArea / 1000 / 1000) & "-" & CTDbl(totalSubYZLArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubYZBArea / 1000 / 1000) & "-" & CTDbl(totalSubYZQArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubWallArea / 1000 / 1000) & "-" & CTDbl(totalSubWallLineArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubGirderSideArea / 1000 / 1000) & "-" & CTDbl(totalSubBoardArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubLandingArea / 1000 / 1000) & "-" & CTDbl(totalSubLJYArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubTYTGArea / 1000 / 1000) & "-" & CTDbl(totalSubYPArea / 1000 / 1000) & _
                    "+" & CTDbl(totalEndCrossMouldArea / 1000 / 1000)

                ' Example: height 600, length 6000, crossGirderLength 500, crossGirderArea 100,000
                ' gives (1200*5500 - 100000)/1000/1000 = 6.5.
                calcResult.result = (2 * height * (length - crossGirderLength - hjdLength) + totalEndCrossMouldArea _
                   - totalSubYZZArea - totalSubPoleArea - totalSubYZLArea - totalSubYZBArea - totalSubYZQArea - crossGirderArea _
                   - totalSubWallArea - totalSubWallLineArea - totalSubGirderSideArea - totalSubBoardArea - totalSubLandingArea _
                   - totalSubLJYArea - totalSubTYTGArea - totalSubYPArea) / 1000 / 1000
            End If
        ElseIf Not isAnGirder Then
            If zcHeight > zcHeightCondition OrElse subThickestBoardPly > plyCondition OrElse _
                width * height > crossCondition OrElse sizeCondition Then
                calcResult.formula = "2" & "x" & CTDbl(height / 1000) & "x" & _
                    CTDbl(length / 1000) & "-" & CTDbl(hjdLength / 1000) & "-" & CTDbl(subLeftLength / 1000) & _
                    "-" & CTDbl(subRightLength / 1000) & "-" & CTDbl(totalSubYZZArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubPoleArea / 1000 / 1000) & "-" & CTDbl(totalSubYZLArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubYZBArea / 1000 / 1000) & "-" & CTDbl(totalSubYZQArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubWallArea / 1000 / 1000) & "-" & CTDbl(totalSubWallLineArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubEndCrossArea / 1000 / 1000) & "-" & CTDbl(totalSubGirderSideArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubBoardArea / 1000 / 1000) & "-" & CTDbl(totalSubLandingArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubLJYArea / 1000 / 1000) & "-" & CTDbl(totalSubTYTGArea / 1000 / 1000) & _
                    "-" & CTDbl(totalSubYPArea / 1000 / 1000) & "+" & CTDbl(totalEndCrossMouldArea / 1000 / 1000)

                ' Example: height 600, length 6000, hjdLength 1000, all other terms 0 gives
                ' 1200*5000/1000/1000 = 6.
                calcResult.result = (2 * height * (length - subLeftLength - subRightLength - hjdLength) + totalEndCrossMouldArea _
                   - totalSubYZZArea - totalSubPoleArea - totalSubYZLArea - totalSubYZBArea - totalSubYZQArea - totalSubWallArea _
                   - totalSubWallLineArea - totalSubEndCrossArea - totalSubGirderSideArea - totalSubBoardArea - totalSubLandingArea _
                   - totalSubLJYArea - totalSubTYTGArea - totalSubYPArea) / 1000 / 1000
            End If
        End If

        ' Runs after whichever formula branch applied, including when none did. It reads the
        ' colInterest list filled by the helpers above together with the side faces.
        GetDedectionsCheckContent(listSideFace, colInterest, ElevationLib.MemoryProperDataClass.CurType, _
           countItem, calcResult)
        ' Records the side-face check against the bottom face, using the three-face and end-cross
        ' flags chosen from the rules.
        GetSideFaceCheckContent(isHasInterCrossGirder3, isHasInterEndCrossGirder, bottom, calcResult)
    End Sub


End Class
