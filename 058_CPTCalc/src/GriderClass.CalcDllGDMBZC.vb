' Computes the formwork-support quantity for one girder of the independent-column /
' special-shaped-girder kind and writes a readable formula string and a numeric result into
' calcResult. The rule keys in arrRule decide which class-level element collections are attached
' to a GirderModuleInterElem, some narrowed by FilterIntersectElement against curEle, and whether
' any of them forces the whole-box path through CalcGirderMould. Otherwise the helper routines
' gather deduction areas and lengths, which are subtracted from width times length. The net area
' is then multiplied by zcHeight. Nothing is computed when zcHeight is zero or negative.
Imports Autodesk.Revit.DB
Imports CptCalc.PubModule
Imports Autodesk.Revit.ApplicationServices
Imports CADLib
Imports Autodesk.Revit.DB.Structure
Imports System.Data.SqlClient
Imports CptCalc.ModuleInterElem
Imports Autodesk.Revit.UI
Imports CptCalc.CptFace
Imports CptCalc.CptInstance
Imports CptCalc.CptTrans
Imports CptLib
Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 模数计算（独立柱 异形梁类型）
    ''' </summary>
    ''' <date>2020-04-11</date>
    Private Sub CalcDllGDMBZC(ByVal bottom As Face, ByVal xs As Integer, ByVal isAnGirder As Boolean, ByVal zcHeight As Double, ByVal zcHeightCondition As Double, ByVal plyCondition As Double, ByVal crossCondition As Double, ByVal arrRule As ArrayList, ByVal thickestBoardPly As Double, ByVal colParallelGirder As Collection, ByVal colParallelGirderParam As Collection, ByVal colCrossGirder1 As Collection, ByVal colCrossGirder2 As Collection, ByVal endCrossGirder As Collection, ByVal colEndCrossWall As Collection, ByVal colTYTGParam As Collection, ByVal colYXParam As Collection, ByVal colLJYParam As Collection, ByRef calcResult As CalcResult,
                                             ByVal countItem As String, ByVal zccgHeightCondition As Double, ByVal sizeCondition As Boolean)
        ' interElem collects the element sets chosen by the rules below and is handed to
        ' CalcGirderMould on the whole-box path. The loose col* locals carry some of the same sets
        ' to the area helpers on the deduction path.
        Dim interElem As New GirderModuleInterElem
        ' Becomes True as soon as any qualifying rule finds at least one element and is never
        ' reset. Together with Not isAnGirder, it sends the calculation down the CalcGirderMould
        ' path.
        Dim isHave300mm As Boolean = False
        Dim colInterKQZ As Collection = Nothing
        Dim colInterGirder As Collection = Nothing
        Dim colGirderSide As Collection = Nothing
        Dim colInterFloorTTM As Collection = Nothing
        Dim colInterWallTTM As Collection = Nothing
        Dim colInterHJD As Collection = Nothing
        Dim colInterLJY As Collection = Nothing
        Dim isCrossGirder As Boolean = False
        Dim isCrossGirderMinusSameArea As Boolean = False
        Dim isEndParallelGirder As Boolean = False
        Dim colXs As New Collection
        Dim isInterYZL10Wall As Boolean = True '是否计算砼墙侧立面模板与侧面积
        Dim isInterYZL15Wall As Boolean = True
        Dim isInterYZL20Wall As Boolean = True
        Dim isInterYZL8Wall As Boolean = True
        ' Stays 0 unless the BOARDTTM rule is present. Without that rule, the thickestBoard >
        ' plyCondition tests below can hold only for a negative plyCondition.
        Dim thickestBoard As Double = 0
        ' With a null or empty arrRule, no collection is attached and every flag keeps its initial
        ' value, so only Nothing collections and default flags reach the helpers below.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' The colKQZ set is taken whole, not filtered against curEle. It sets isHave300mm only
            ' if at least one member is a FamilyInstance whose IsSlantedColumn is True; for
            ' example, three vertical columns leave slandedCount at 0 and the flag unchanged.
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_ZDHXZ) Then
                colInterKQZ = colKQZ
                interElem.colInterPole = colKQZ
                Dim slandedCount As Double = 0
                For Each tempConElem As Element In colKQZ
                    If TypeOf tempConElem Is FamilyInstance AndAlso DirectCast(tempConElem, FamilyInstance).IsSlantedColumn Then
                        slandedCount += 1
                    End If
                Next
                If slandedCount > 0 Then
                    isHave300mm = True
                End If
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_ZMTTM) Then
                ' FilterIntersectElement narrows the class-level set to elements meeting curEle,
                ' and only a non-empty result sets isHave300mm. The same pattern repeats for the
                ' MTJ, DLJC, JSJ, JCL, TXJC and SBJC sets.
                interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                    isHave300mm = True
                End If
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_ZMTLTT) Then
                ' Stairs are attached unfiltered, so any entry in colStairs sets the flag whether
                ' or not it touches curEle.
                interElem.colInterStairs = colStairs
                If interElem.colInterStairs IsNot Nothing AndAlso interElem.colInterStairs.Count > 0 Then
                    isHave300mm = True
                End If
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_MTJKHJD) Then
                interElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If interElem.colInterMTJ IsNot Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                    isHave300mm = True
                End If
            End If
            ' Either the 400 or the 800 variant of the rule attaches the same filtered set, so
            ' having both does the same as having one.
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_IS400DLJCKHJD) OrElse
               arrRule.Contains(KEY_CALC_CONSTRUCTION_IS800DLJCKHJD) Then
                interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If interElem.colInterDLJC IsNot Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                    isHave300mm = True
                End If
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_JSJ) Then
                interElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If interElem.colInterJSJ IsNot Nothing AndAlso interElem.colInterJSJ.Count > 0 Then
                    isHave300mm = True
                End If
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_JCL) Then
                interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If interElem.colInterJCL IsNot Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                    isHave300mm = True
                End If
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_IS400TXJCKHJD) OrElse
               arrRule.Contains(KEY_CALC_CONSTRUCTION_IS800TXJCKHJD) Then
                interElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If interElem.colInterTXJC IsNot Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                    isHave300mm = True
                End If
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_SBJC) Then
                interElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If interElem.colInterSBJC IsNot Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                    isHave300mm = True
                End If
            End If
            ' All four wall rules point colInterWallTTM and interElem.colInterTWall at the same
            ' colTwall set. ZC_15 is an alternative trigger for the 15 flag.
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_WALL10TTM) Then
                colInterWallTTM = colTwall
                interElem.colInterTWall = colTwall
                isInterYZL10Wall = True
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_ZC_15) OrElse
               arrRule.Contains(KEY_CALC_CONSTRUCTION_WALL15TTM) Then
                colInterWallTTM = colTwall
                interElem.colInterTWall = colTwall
                isInterYZL15Wall = True
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_WALL20TTM) Then
                colInterWallTTM = colTwall
                interElem.colInterTWall = colTwall
                isInterYZL20Wall = True
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_WALL8TTM) Then
                colInterWallTTM = colTwall
                interElem.colInterTWall = colTwall
                isInterYZL8Wall = True
            End If
            ' DT attaches both crossing-girder sets but sets no flag, so on the deduction path
            ' colInterGirder is read only if ZC0006 or ZC0011 is also present.
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_DT) Then
                interElem.colInterGirder1 = colCrossGirder1
                interElem.colInterGirder2 = colCrossGirder2
                colInterGirder = colGirder
            End If
            ' thickestBoardPly reaches thickestBoard only here, which is what lets the ply
            ' conditions in both gates take effect.
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_BOARDTTM) Then
                colInterFloorTTM = colFloor
                interElem.colInterBoard = colFloor
                thickestBoard = thickestBoardPly
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_HJDTTM) Then
                colInterHJD = colHJD
                interElem.colInterHJD = colHJD
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_TYTGTTM) Then
                interElem.colInterTYTG = colTYTG
            End If
            ' ZC0006 selects the full crossing-girder deduction through
            ' GetCrossGirderLengthArea2017_New and supplies colParallelGirderParam as the
            ' side-girder set.
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_ZC0006) Then
                interElem.colInterGirder1 = colCrossGirder1
                interElem.colInterGirder2 = colCrossGirder2
                colInterGirder = colGirder
                colGirderSide = colParallelGirderParam
                isCrossGirder = True
            End If
            ' ZC0011 attaches only the first crossing set. If ZC0006 is also present,
            ' isCrossGirder wins later and this mode's helpers are skipped, while interElem keeps
            ' colInterGirder2 from ZC0006.
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_ZC0011) Then
                interElem.colInterGirder1 = colCrossGirder1
                colInterGirder = colGirder
                colGirderSide = colParallelGirderParam
                isCrossGirderMinusSameArea = True
            End If
            ' ZC0012 only changes the final GetSideFaceCheckContent call.
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_ZC0012) Then
                isEndParallelGirder = True
            End If
            '楼梯底部
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_LT) Then
                Dim colInterStairsLanding As Collection = colStairsLanding
                interElem.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_YXTTM) Then
                interElem.colInterYX = colYX
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_LJY) Then
                colInterLJY = colLJY
                interElem.colInterLJY = colLJY
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_YP) Then
                Dim colInterYP As Collection = colYP
                interElem.colInterYP = colYP
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_YZZKHJD) Then
                interElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_YZL10KHJD) Then
                interElem.colInterYZL = colYZL
            End If
            ' The YZQ and YZNEQ rules both copy into the same interElem.colInterYZQ target, so the
            ' wall deduction sees whatever CopyCollection leaves there after both have run.
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_YZQKHJD) Then
                CopyCollection(colYZQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_YZNEQKHJD) Then
                CopyCollection(colYZNEQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_YZB_200KHMBZC) Then
                interElem.colInterYZB = colYZB
            End If
            ' Unlike YZB, the YZYTB, YZKTB and YZLTB sets are attached unfiltered and set
            ' isHave300mm whenever they are non-empty.
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_YZYTB) Then
                interElem.colInterYZYTB = colYZYTB
                If interElem.colInterYZYTB IsNot Nothing AndAlso interElem.colInterYZYTB.Count > 0 Then
                    isHave300mm = True
                End If
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_YZKTB) Then
                interElem.colInterYZKTB = colYZKTB
                If interElem.colInterYZKTB IsNot Nothing AndAlso interElem.colInterYZKTB.Count > 0 Then
                    isHave300mm = True
                End If
            End If
            If arrRule.Contains(KEY_CALC_CONSTRUCTION_YZLTB) Then
                interElem.colInterYZLT = colYZLT
                If interElem.colInterYZLT IsNot Nothing AndAlso interElem.colInterYZLT.Count > 0 Then
                    isHave300mm = True
                End If
            End If
        End If
        ' These accumulators use the same scale as width and length, and the formulas divide each
        ' by 1000 twice, so 150000 becomes 0.15. Those not reset below still start at 0, as VB
        ' locals do.
        Dim bottomAreaTotal As Double
        Dim girderArea As Double
        Dim cageAreaTotal As Double
        Dim sideAreaTotal As Double
        Dim sideModuleAreaTotal As Double
        Dim InterKuanXiaoDifferent As Double
        Dim InterChangCheng As Double
        Dim girderSideLen As Double
        Dim girderAreaTotal As Double
        Dim crossGirderArea As Double
        Dim cagjLen As Double
        Dim ZCLenTotal As Double
        Dim ljygjArea As Double
        Dim zczjArea As Double
        Dim couplerArea As Double
        Dim ljyArea As Double
        Dim ypArea As Double
        Dim girderBottomArea As Double
        ' A non-positive zcHeight skips everything, leaving calcResult exactly as the caller
        ' passed it.
        If zcHeight > 0 Then
            bottomAreaTotal = 0
            girderArea = 0
            cageAreaTotal = 0
            sideAreaTotal = 0
            sideModuleAreaTotal = 0
            InterKuanXiaoDifferent = 0
            InterChangCheng = 0
            ' This first gate decides whether deductions are gathered at all. It compares zcHeight
            ' with zccgHeightCondition in its first clause but with zcHeightCondition in the
            ' others and in the second gate. For example, zcHeight 5000 against
            ' zccgHeightCondition 4500 enters regardless of board or section size.
            If zcHeight > zccgHeightCondition OrElse
               (zcHeight < zcHeightCondition And thickestBoard > plyCondition) OrElse
               (zcHeight < zcHeightCondition And thickestBoard < plyCondition And width * height > crossCondition) OrElse
               sizeCondition Then
                ' This is the whole-box path, taken when a qualifying element was found and the
                ' member is not flagged isAnGirder. The base area is width×length, which
                ' CalcGirderMould adjusts using interElem before the height scaling.
                If isHave300mm AndAlso
                Not isAnGirder Then
                    calcResult.formula = "(" + CTDbl(width / 1000) + "×" + CTDbl(length / 1000)
                    ' Example: width 400 and length 6000 give 0.4×6 = 2.4 before CalcGirderMould.
                    ' With zcHeight 3000, a result left at 2.4 becomes 7.2.
                    calcResult.result = width / 1000 * (length / 1000)
                    CalcGirderMould(interElem, isInterYZL10Wall, isInterYZL15Wall, isInterYZL20Wall, isInterYZL8Wall, countItem, calcResult)
                    calcResult.formula = "(" + calcResult.formula + ")×" + CTDbl(zcHeight / 1000)
                    calcResult.result *= zcHeight / 1000
                    ' Leaving here skips the second gate and GetSideFaceCheckContent, so side-face
                    ' content is only produced when this path is not taken.
                    Exit Sub
                Else
                    Dim lenArr() As GraphicsBlock = Nothing
                    Dim myLineArr As Collection = Nothing
                    Dim myCADLine As Collection = Nothing
                    ' lenArr, myLineArr and myCADLine start as Nothing and go to CalcHJDLen1 with
                    ' the HJD set. The same lenArr, myLineArr and colXs are then shared by the
                    ' pole/wall, crossing-girder and bottom-area helpers.
                    Dim outerLen As Double = CalcHJDLen1(colInterHJD, lenArr, myLineArr, myCADLine, colXs)
                    ' Receives the seven deduction accumulators zeroed above. The final formulas
                    ' subtract whatever values they hold after this call.
                    CalcModulePoleWallArea(curEle, isInterYZL10Wall, isInterYZL15Wall, isInterYZL20Wall, isInterYZL8Wall, interElem.colInterYZL, colInterKQZ, colInterWallTTM,
                                           False, CGCondition, zcDownHeight, lenArr, girderArea, InterKuanXiaoDifferent, InterChangCheng, myLineArr, colXs,
                                           cageAreaTotal, interElem.colInterYZQ, sideModuleAreaTotal, interElem.colInterYZB, sideAreaTotal, bottomAreaTotal,
                                           interElem.colInterYZZ)
                    Dim girderElemArray1 As New ElementArray
                    Dim girderElemArray2 As New ElementArray
                    Dim girderSideArea As Double
                    Dim zcgjAreaTotal As Double
                    Dim colGirderSideParam As Collection = Nothing
                    ' Crossing-girder mode. girderSideLen is later taken off length,
                    ' girderAreaTotal is subtracted and crossGirderArea is added back. The
                    ' side-line params are appended to myLineArr before the bottom-area step.
                    If isCrossGirder Then
                        GetCrossGirderLengthArea2017_New(curEle, lenArr, colInterGirder, girderSideLen, girderAreaTotal, girderSideArea, colGirderSideParam, crossGirderArea, colXs)
                        AddParam(myLineArr, colGirderSideParam)
                    End If
                    ' ZC0011 mode runs only when ZC0006 is absent. cagjLen and ZCLenTotal from
                    ' GetCrossGirderLength are both later taken off length. SubEndPointGirder
                    ' receives them with the two ElementArrays for the end-of-girder adjustment.
                    If Not isCrossGirder Then
                        If isCrossGirderMinusSameArea Then
                            Dim girderNewLineParam As Collection = Nothing
                            Dim subEndArea As Double
                            GetCrossGirderLength(colInterGirder, lenArr, cagjLen, ZCLenTotal, girderElemArray1, girderElemArray2, colGirderSideParam, zcgjAreaTotal, girderNewLineParam, colXs)
                            SubEndPointGirder(curEle, lenArr, girderElemArray1, girderElemArray2, ZCLenTotal, cagjLen, subEndArea, colGirderSideParam, girderNewLineParam, colXs)
                            AddParam(myLineArr, colGirderSideParam)
                        End If
                    End If
                    ' ljyArea2 is added to both girderAreaTotal, which the crossing-girder formula
                    ' subtracts, and zcgjAreaTotal. ljyArea accumulates the returned value, and
                    ' colGirderSide is passed for two parameters.
                    Dim ljyArea2 As Double = 0
                    ljyArea += GetGirderBottomSubArea(colInterLJY, myLineArr, colInterFloorTTM, colGirderSide, colGirderSide, ljyArea2, ljygjArea, colXs)
                    girderAreaTotal += ljyArea2
                    zcgjAreaTotal += ljyArea2
                End If
            End If
            ' This second gate is evaluated independently of the first. If only it holds, every
            ' deduction stays 0 and the result is plain width×length×height; for example, 300,
            ' 6000 and 3000 give 0.3×6×3 = 5.4.
            If zcHeight > zcHeightCondition OrElse
                thickestBoard > plyCondition OrElse
                width * height > crossCondition OrElse
                sizeCondition Then
                ' isCrossGirder chooses the length deduction: girderSideLen here, cagjLen plus
                ' ZCLenTotal otherwise.
                If isCrossGirder Then
                    If Not isAnGirder Then
                        calcResult.formula = "(" + CTDbl(width / 1000) + "×(" + CTDbl(length / 1000) + "-" + CTDbl(girderSideLen / 1000) +
                            "))-" + CTDbl(girderAreaTotal / 1000 / 1000) +
                            "-" + CTDbl(bottomAreaTotal / 1000 / 1000) +
                            "-" + CTDbl(girderArea / 1000 / 1000) +
                            "-" + CTDbl(cageAreaTotal / 1000 / 1000) +
                            "-" + CTDbl(sideAreaTotal / 1000 / 1000) +
                            "-" + CTDbl(sideModuleAreaTotal / 1000 / 1000) +
                            "-" + CTDbl(InterKuanXiaoDifferent / 1000 / 1000) +
                            "-" + CTDbl(InterChangCheng / 1000 / 1000) +
                            "-" + CTDbl(ljygjArea / 1000 / 1000) +
                            "-" + CTDbl(zczjArea / 1000 / 1000) +
                            "-" + CTDbl(couplerArea / 1000 / 1000) +
                            "-" + CTDbl(ypArea / 1000 / 1000) +
                            "-" + CTDbl(ljyArea / 1000 / 1000) +
                            "+" + CTDbl(crossGirderArea / 1000 / 1000) +
                            "+" + CTDbl(girderBottomArea / 1000 / 1000)
                        ' Example: width 300, length 6000, girderSideLen 500, girderAreaTotal
                        ' 120000 and all other terms 0 give (1650000−120000)/1000/1000 = 1.53
                        ' before height.
                        calcResult.result = (width * (length - girderSideLen) + crossGirderArea + girderBottomArea - bottomAreaTotal - girderArea - cageAreaTotal -
                        sideAreaTotal - sideModuleAreaTotal - girderAreaTotal - InterKuanXiaoDifferent - InterChangCheng -
                        ljygjArea - zczjArea - couplerArea - ypArea - ljyArea) / 1000 / 1000
                    End If
                Else
                    If Not isAnGirder Then
                        calcResult.formula = "(" + CTDbl(width / 1000) + "×(" + CTDbl(length / 1000) + "-" + CTDbl(cagjLen / 1000) +
                            "-" + CTDbl(ZCLenTotal / 1000) +
                            "))-" + CTDbl(bottomAreaTotal / 1000 / 1000) +
                            "-" + CTDbl(girderArea / 1000 / 1000) +
                            "-" + CTDbl(cageAreaTotal / 1000 / 1000) +
                            "-" + CTDbl(sideAreaTotal / 1000 / 1000) +
                            "-" + CTDbl(sideModuleAreaTotal / 1000 / 1000) +
                            "-" + CTDbl(InterKuanXiaoDifferent / 1000 / 1000) +
                            "-" + CTDbl(InterChangCheng / 1000 / 1000) +
                            "-" + CTDbl(ljygjArea / 1000 / 1000) +
                            "-" + CTDbl(zczjArea / 1000 / 1000) +
                            "-" + CTDbl(couplerArea / 1000 / 1000) +
                            "-" + CTDbl(ypArea / 1000 / 1000) +
                            "-" + CTDbl(ljyArea / 1000 / 1000) + "+" + CTDbl(girderBottomArea / 1000 / 1000)
                        ' Here girderAreaTotal is not subtracted and only the length shortens. For
                        ' example, width 300, length 6000, cagjLen 200 and ZCLenTotal 400 give
                        ' 300×5400/1000/1000 = 1.62 before height.
                        calcResult.result = (width * (length - cagjLen - ZCLenTotal) + girderBottomArea - bottomAreaTotal - girderArea - cageAreaTotal -
                         sideAreaTotal - sideModuleAreaTotal - InterKuanXiaoDifferent - InterChangCheng -
                         ljygjArea - zczjArea - couplerArea - ypArea - ljyArea) / 1000 / 1000
                    End If
                End If
                ' This also runs for isAnGirder, when neither block above set the formula, so it
                ' wraps and scales whatever calcResult held on entry.
                calcResult.formula = "(" + calcResult.formula + ")×" + CTDbl(zcHeight / 1000)
                calcResult.result *= zcHeight / 1000
            End If
            ' Reached whenever zcHeight > 0 and the whole-box path did not exit, even if neither
            ' gate held. isEndParallelGirder comes only from ZC0012.
            GetSideFaceCheckContent(True, isEndParallelGirder, Nothing, calcResult)
            Exit Sub
        End If
    End Sub
End Class
