' Works out the concrete volume of the current girder and writes the figure and its formula into
' calcResult. It first reads the rule list to decide which neighbouring element sets go into a
' GirderVolInterELem and which deduction flags are set. It then takes one of two paths: a
' polygon-intersection path when certain of those sets hold elements, or a step-by-step path that
' trims the girder for walls, crossing girders, end points and boards. Both paths record their
' deductions in colDedection, which is finally handed to GetDedectionsCheckContent. The method
' reads the class state curEle, width, height and length but does not assign any of them.
Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports CptLib
Imports RevitLib
Imports CPTCalc.RvtCalcApp
Imports SqlDB
Imports SqlDbOperating

Partial Public Class GriderClass
    Inherits BaseGraphy


#Region "字段"

#End Region

#Region "计算梁的体积函数"

    ''' <summary>
    ''' Computes the volume for curEle. When isAnGirder is True, no formula or result is written,
    ''' but deductions are still collected and reported. NoInlining keeps the JIT from inlining this
    ''' method into its callers.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub CalcDllVol(girderAreaGraphy As GraphicsBlock, xs As Double, isAnGirder As Boolean, arrRule As ArrayList, calcgirderTJ As Double, colCrossGirder1 As Collection, colFloor1 As Collection, colFloor2 As Collection, colEndCrossWall As Collection, colParallelGirderParam As Collection, colTYTGParam As Collection, ByRef calcResult As CalcResult, countItem As String)
        ' Holds the element sets that may cut into the girder. Each rule check below fills one or
        ' more of its members, and both calculation paths read it.
        Dim interElem As New GirderVolInterELem()
        ' Shared log of deductions. Every helper called below adds to it, and it is passed to
        ' GetDedectionsCheckContent at the end.
        Dim colDedection As New Collection()
        ' The board parameter sets start as empty collections rather than Nothing, so the board
        ' volume call always gets a collection. The parallel and step sets below stay Nothing
        ' unless their rules match.
        Dim colBoardParam1 As New Collection()
        Dim colBoardParam2 As New Collection()
        ' Set to True when any checked set has at least one element, which selects the
        ' polygon-intersection path over the step-by-step path.
        Dim hasSpecialInter As Boolean = False
        Dim colInterGirders As Collection = Nothing
        Dim colParallelParam As Collection = Nothing
        Dim colStepParam As Collection = Nothing
        ' These flags record which rules matched. The three wall flags go to both paths, while
        ' deductTJ is read only in the step-by-step path.
        Dim deductTJ As Boolean = False
        Dim deductWall1 As Boolean = False
        Dim deductWall2 As Boolean = False
        Dim deductWall3 As Boolean = False

        ' With no rules, interElem stays empty, every flag stays False and the step-by-step path
        ' runs with no rule-selected sets.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("") Then
                ' The whole column set is taken without filtering, but only slanted columns force
                ' the special path. One slanted FamilyInstance is enough; plain columns alone
                ' leave the flag unchanged.
                interElem.colInterPole = colKQZ
                Dim slantedCount As Double = 0
                For Each ele As Element In colKQZ
                    If TypeOf ele Is FamilyInstance AndAlso DirectCast(ele, FamilyInstance).IsSlantedColumn Then
                        slantedCount += 1
                    End If
                Next
                If slantedCount > 0 Then
                    hasSpecialInter = True
                End If
            End If
            If arrRule.Contains("") Then
                ' Unlike the column set, this set and the ones that follow are first passed
                ' through FilterIntersectElement with curEle. Only a non-empty result forces the
                ' special path.
                interElem.colInterXG = FilterIntersectElement(curEle, colXG, True)
                If interElem.colInterXG IsNot Nothing AndAlso interElem.colInterXG.Count > 0 Then
                    hasSpecialInter = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If interElem.colInterMTJ IsNot Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                    hasSpecialInter = True
                End If
            End If
            ' Either of two rules enables this set, so matching both still makes only one
            ' filtering call.
            If arrRule.Contains("") OrElse arrRule.Contains("") Then
                interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If interElem.colInterDLJC IsNot Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                    hasSpecialInter = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If interElem.colInterJSJ IsNot Nothing AndAlso interElem.colInterJSJ.Count > 0 Then
                    hasSpecialInter = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If interElem.colInterJCL IsNot Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                    hasSpecialInter = True
                End If
            End If
            If arrRule.Contains("") OrElse arrRule.Contains("") Then
                interElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If interElem.colInterTXJC IsNot Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                    hasSpecialInter = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If interElem.colInterSBJC IsNot Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                    hasSpecialInter = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                    hasSpecialInter = True
                End If
            End If
            ' All three wall rules store the same colTwall set. Only the deductWall flag differs,
            ' so the helpers can tell which wall rule applied.
            If arrRule.Contains("") OrElse arrRule.Contains("") Then
                interElem.colInterTWall = colTwall
                deductWall1 = True
            End If
            If arrRule.Contains("") Then
                interElem.colInterTWall = colTwall
                deductWall2 = True
            End If
            If arrRule.Contains("") Then
                interElem.colInterTWall = colTwall
                deductWall3 = True
            End If
            ' colGirder is kept apart for GetCrossGirderLength in the step-by-step path, while
            ' interElem receives colCrossGirder1 from the caller.
            If arrRule.Contains("") Then
                colInterGirders = colGirder
                colParallelParam = colParallelGirderParam
                interElem.colInterGirder = colCrossGirder1
            End If
            ' Board elements go into interElem, and the two parameter sets from the caller replace
            ' the empty defaults.
            If arrRule.Contains("") Then
                interElem.colInterBoard = colFloor
                colBoardParam1 = colFloor1
                colBoardParam2 = colFloor2
            End If
            If arrRule.Contains("") Then
                interElem.colInterHJD = colHJD
            End If
            If arrRule.Contains("") Then
                colStepParam = colTYTGParam
                interElem.colInterTYTG = colTYTG
            End If
            ' Only sets the flag. The amount itself is calcgirderTJ from the caller.
            If arrRule.Contains("") Then
                deductTJ = True
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZL = colYZL
            End If
            If arrRule.Contains("") Then
                ' Both sets are copied into the one colInterYZQ collection, so when both rules
                ' match it holds the elements of colYZQ and colYZNEQ together.
                CopyCollection(colYZQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains("") Then
                CopyCollection(colYZNEQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZB = colYZB
            End If
            ' These three sets are taken whole, without filtering. As with the filtered sets
            ' above, any element in them forces the special path.
            If arrRule.Contains("") Then
                interElem.colInterYZYTB = colYZYTB
                If interElem.colInterYZYTB IsNot Nothing AndAlso interElem.colInterYZYTB.Count > 0 Then
                    hasSpecialInter = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZKTB = colYZKTB
                If interElem.colInterYZKTB IsNot Nothing AndAlso interElem.colInterYZKTB.Count > 0 Then
                    hasSpecialInter = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZLT = colYZLT
                If interElem.colInterYZLT IsNot Nothing AndAlso interElem.colInterYZLT.Count > 0 Then
                    hasSpecialInter = True
                End If
            End If
        End If

        If hasSpecialInter Then
            Dim needSecondCalc As Boolean = False
            ' needSecondCalc starts False. When it comes back True, the second method's result
            ' replaces the first one entirely.
            Dim volInfo As GirderVolInfo = GetPolygonGirderIntersectVol1(curEle, deductWall1, deductWall2, deductWall3, interElem, colDedection, countItem, needSecondCalc)
            If needSecondCalc Then
                volInfo = GetPolygonGirderIntersectVol2(curEle, deductWall1, deductWall2, deductWall3, interElem, colDedection, countItem)
            End If
            If Not isAnGirder Then
                ' The gross volume is width × height × length, with each value divided by 1000.
                ' For 300, 600 and 6000 that gives 0.3 × 0.6 × 6 = 1.08. Cut lengths play no part
                ' on this path.
                calcResult.formula = "" & CTDbl(width / 1000) & "" & CTDbl(height / 1000) & "" & CTDbl(length / 1000)
                calcResult.result = width / 1000 * (height / 1000) * (length / 1000)
                ' Each deducted volume is divided by 1000 three times, so 27,000,000 becomes
                ' 0.027. The terms appear in the formula in a different order from the subtraction
                ' below, but it is the same 22 volumes.
                calcResult.formula &= "" & CTDbl(volInfo.interYZZVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interYZLVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interYZQVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.InterYZNEQVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interYZBVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interYZYTBVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interYZKTBVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interYZLTVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interXGVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interZMVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interPoleVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interDLJCVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interJSJVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interMTJVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interJCLVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interTXJCVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interSBJCVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interHJDVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interGirderVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interTWallVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interBoardVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(volInfo.interTYTGVol / 1000 / 1000 / 1000)
                ' Subtracts the sum of the 22 volumes after a single conversion. With the 1.08
                ' gross and one column volume of 27,000,000, the result is 1.053.
                calcResult.result -= (volInfo.interYZZVol + volInfo.interYZLVol + volInfo.interYZQVol + volInfo.InterYZNEQVol + volInfo.interYZBVol + volInfo.interYZYTBVol + volInfo.interYZKTBVol + volInfo.interYZLTVol + volInfo.interXGVol + volInfo.interZMVol + volInfo.interPoleVol + volInfo.interHJDVol + volInfo.interTWallVol + volInfo.interGirderVol + volInfo.interDLJCVol + volInfo.interJSJVol + volInfo.interMTJVol + volInfo.interJCLVol + volInfo.interTXJCVol + volInfo.interSBJCVol + volInfo.interBoardVol + volInfo.interTYTGVol) / 1000 / 1000 / 1000
            End If
        Else
            ' The volumes below start at zero and are filled by the helper calls. The order of
            ' those calls matters because later calls use the outputs of earlier ones.
            Dim yzzVol As Double = 0
            Dim yzlVol As Double = 0
            Dim endWallVol As Double = 0
            Dim yzbVol As Double = 0
            Dim yzqVol As Double = 0
            Dim poleVol As Double = 0
            Dim hjdVol As Double = 0
            Dim wallGraphics As GraphicsBlock() = Nothing
            Dim colWallParam As Collection = Nothing
            Dim twallVol As Double = 0
            ' Runs first because it produces wallGraphics and colWallParam, which the
            ' crossing-girder and end-point steps take as input.
            SubstractTWallVol(deductWall1, deductWall2, deductWall3, interElem.colInterYZL, interElem.colInterPole, interElem.colInterHJD, interElem.colInterTWall, yzlVol, poleVol, hjdVol, twallVol, wallGraphics, colWallParam, colEndCrossWall, colDedection, endWallVol, interElem.colInterYZQ, yzqVol, interElem.colInterYZB, yzbVol, yzzVol, interElem.colInterYZZ)
            Dim crossStartArr As New ElementArray()
            Dim crossEndArr As New ElementArray()
            Dim colCrossParam As Collection = Nothing
            Dim colCrossParam2 As Collection = Nothing
            Dim startCutLength As Double = 0
            Dim endCutLength As Double = 0
            Dim crossGirderVol As Double = 0
            Dim crossOtherVol As Double = 0
            ' Works from colInterGirders, which is Nothing unless the girder rule matched, and
            ' from the wall output above. It yields the cut lengths for each end and the crossing
            ' girder volume.
            GetCrossGirderLength(colInterGirders, False, wallGraphics, startCutLength, endCutLength, crossStartArr, crossEndArr, colWallParam, colCrossParam, crossGirderVol, crossOtherVol, colCrossParam2, colDedection)
            Dim endPointVol As Double = 0
            ' Uses the crossing elements and cut lengths found above. Its endPointVol does not
            ' enter the formula or the result below.
            SubEndPointGirder(curEle, wallGraphics, crossStartArr, crossEndArr, endCutLength, startCutLength, endPointVol, colCrossParam, colCrossParam2, colDedection)
            ' AddParam is given colWallParam and colCrossParam before the board calculation, which
            ' reads colWallParam.
            AddParam(colWallParam, colCrossParam)
            Dim boardArea As Double = 0
            Dim otherVol As Double = 0
            ' boardArea is not used after this call. otherVol and boardVol are both deducted
            ' below.
            Dim boardVol As Double = GetGirderVolumeBoardAreaByEntity(curEle, girderAreaGraphy, xs, colBoardParam1, colParallelParam, colStepParam, colWallParam, boardArea, crossGirderVol, otherVol, colDedection)
            ' Volumes from the remaining intersecting sets in interElem are added to the board
            ' volume, so the formula shows them as a single figure.
            boardVol += GetGirderIntersectVol(curEle, interElem, colBoardParam1, colBoardParam2, colDedection, countItem)
            Dim tjVol As Double = 0
            ' calcgirderTJ is subtracted after the division below, so it must already be in the
            ' result's units.
            If deductTJ Then
                tjVol = calcgirderTJ
            End If
            If Not isAnGirder Then
                calcResult.formula = "" & CTDbl(width / 1000) &
                    "" & CTDbl(height / 1000) &
                    "" & CTDbl(length / 1000) &
                    "" & CTDbl(startCutLength / 1000) &
                    "" & CTDbl(endCutLength / 1000) &
                    "" & CTDbl(yzzVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(crossGirderVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(yzlVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(endWallVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(yzbVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(yzqVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(poleVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(hjdVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(twallVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(boardVol / 1000 / 1000 / 1000) &
                    "" & CTDbl(tjVol) &
                    "" & CTDbl(otherVol / 1000 / 1000 / 1000)
                ' The length is shortened by both cut lengths before multiplying by the
                ' cross-section. For example, 300 × 600 × (6000 − 200 − 200) = 1,008,000,000,
                ' which becomes 1.008 before the other volumes and tjVol are taken off.
                calcResult.result = (width * height * (length - startCutLength - endCutLength) - yzzVol - yzlVol - endWallVol - yzbVol - yzqVol - poleVol - hjdVol - twallVol - boardVol - otherVol - crossGirderVol) / 1000 / 1000 / 1000 - tjVol
            End If
        End If
        ' Runs after both paths, even when isAnGirder is True. It receives the gathered deductions
        ' and the current type from ElevationLib.MemoryProperDataClass.
        GetDedectionsCheckContent(curEle, colDedection, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

#End Region

End Class

#Region "扩展类"

#Region "用于存储梁处理之前的坐标位置"

#Region "柱子包含的一些构件"

#End Region


#End Region

#End Region
