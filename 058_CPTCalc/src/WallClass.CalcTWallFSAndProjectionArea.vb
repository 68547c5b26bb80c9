' Computes two quantities for a wall in a Revit model: the area of one of its faces and its
' projection area, each reduced by the areas of elements that meet the wall. Both methods read the
' rule strings in arrRule to decide which element collections, held as fields of the class, go
' into a TWallInterElem. They then hand it to a subtraction helper (GetTQIntersectArea,
' GetWallSubArea1 or GetWallSubArea2), which returns per-category amounts in a TWallModuleInfo and
' records the elements it used in interModuleCollection. Each method writes a readable formula and
' a numeric result into calcResult, subtracting exactly the amounts it lists, and ends by passing
' the faces and interModuleCollection to GetDedectionsCheckContent. Instance fields such as
' curEle, isRectWall, height and polygonWallArea are read directly, so they must hold the current
' wall's values before either method runs.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CptLib
Imports ElevationLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

#Region "墙与其他构件相交出来的集合 2011 修改"
#End Region

    ''' <summary>
    ''' Builds the deduction set for the single face FsFace from arrRule and turns it into a net
    ''' area in calcResult. The flags and collections prepared in the rule block decide what
    ''' GetTQIntersectArea subtracts, and the face list it receives is then summed for the gross
    ''' area. calcResult is ByRef, so the caller sees the formula and result written at the end.
    ''' </summary>
    Private Sub CalcTWallFSArea(FsFace As Face, curSolid As Solid, arrRule As ArrayList,
                                colTWall1 As Collection, colTWall2 As Collection,                               ''t墙
                                colGirder1 As Collection, colGirder2 As Collection,                             ''梁
                                colFloor1 As Collection, colFloor2 As Collection,
                                colYXParam As Collection, colLJYParam As Collection,
                                girderHeight As Double,                                                         ''和墙相交梁高
                                onlyGirderHeight As Double,                                                     ''墙只与梁相交时计算的梁高
                                isHaveGirder As Boolean,
                                rfqGirderVol As Double,                                                         ''一个任意墙面的任意梁扣减
                                subArea As Double,
                                doorWindowHoleArea As Double,
                                dtjbDoorWindowArea As Double,
                                wallPlyArea As Double,
                                doorFormula As String,
                                holeFormula As String,
                                windowsFormula As String,
                                bayFormula As String,
                                mlcFormula As String,
                                colMCD3DCheckId As Collection,
                                ByRef calcResult As CalcResult,
                                countItem As String)
        ' Filled field by field below according to arrRule, then passed whole to
        ' GetTQIntersectArea, which works out the deduction amounts from it.
        Dim tWallInterElem As New TWallInterElem    ' 存储任一墙面相交构件图元
        Dim doorCalcRule As Boolean = False
        Dim colInterKPole As Collection = Nothing
        Dim colInterQPole As Collection = Nothing
        Dim colInterKQPole As Collection = Nothing
        Dim colInterGPole As Collection = Nothing
        Dim calcRuleInsertMcd As Boolean = False    ' 是否计算幕墙洞
        Dim calcWindowsIntersectGirder As Boolean = False  ''是否计算窗洞扣减基础梁
        Dim calcDoorIntersectGirder As Boolean = False  ''是否计算墙面和基础梁的交集
        Dim calcHoleIntersectGirder As Boolean = False  ''是否计算墙面和基础梁的交集
        Dim calcBayWindowIntersectGirder As Boolean = False ''是否计算飘窗洞和墙的交集
        Dim colParallelMCD As Collection = Nothing
        Dim colParallelHole As Collection = Nothing
        Dim calcMcdSide As Boolean = False
        Dim calcArea As Double = 0
        Dim propString As String = String.Empty
        ' Starts empty and is handed to GetTQIntersectArea, which records into it the elements it
        ' deducted. GetDedectionsCheckContent then reads it, so the same instance must reach both
        ' calls.
        Dim interModuleCollection As Collection = New Collection

        ' With no rules nothing is collected and every flag stays False. The helper still runs,
        ' and the face area is still reported minus whatever amounts the helper returns for an
        ' empty TWallInterElem.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            '墙面减去墙上的所有门窗洞
            If arrRule.Contains(CalcRuleText_6) Then    ' 门窗洞
                ' Only the elements of colZM that FilterIntersectElement keeps for curEle are
                ' stored. Several rules below follow this filtered pattern, while others assign a
                ' whole field collection unfiltered.
                tWallInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If tWallInterElem.colInterZM IsNot Nothing Then
                    calcArea = tWallInterElem.colInterZM.Count
                End If
            End If

            If arrRule.Contains(CalcRuleText_7) Then    ' 暗门洞
                tWallInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If tWallInterElem.colInterZD IsNot Nothing Then
                    calcArea = tWallInterElem.colInterZD.Count
                End If
            End If

            If arrRule.Contains(CalcRuleText_10) Then   ''与幕墙相交
                tWallInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If tWallInterElem.colInterMTJ IsNot Nothing Then
                    calcArea = tWallInterElem.colInterMTJ.Count
                End If
            End If

            ' Either of two rule texts selects the same collection; if both are present, the same
            ' assignment simply runs once.
            If arrRule.Contains(CalcRuleText_11) OrElse arrRule.Contains(CalcRuleText_12) Then    ''扶它及底梁
                tWallInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If tWallInterElem.colInterDLJC IsNot Nothing Then
                    calcArea = tWallInterElem.colInterDLJC.Count
                End If
            End If

            If arrRule.Contains(CalcRuleText_13) Then   ''洗手盆镜台相交
                tWallInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If tWallInterElem.colInterJSJ IsNot Nothing Then
                    calcArea = tWallInterElem.colInterJSJ.Count
                End If
            End If

            If arrRule.Contains(CalcRuleText_14) Then   ''卫生间隔断
                tWallInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If tWallInterElem.colInterJCL IsNot Nothing Then
                    calcArea = tWallInterElem.colInterJCL.Count
                End If
            End If

            If arrRule.Contains(CalcRuleText_8) OrElse arrRule.Contains(CalcRuleText_9) Then   ''铜心管井隔断
                tWallInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If tWallInterElem.colInterTXJC IsNot Nothing Then
                    calcArea = tWallInterElem.colInterTXJC.Count
                End If
            End If

            If arrRule.Contains(CalcRuleText_28) Then   ''设备隔断
                tWallInterElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If tWallInterElem.colInterSBJC IsNot Nothing Then
                    calcArea = tWallInterElem.colInterSBJC.Count
                End If
            End If

            If arrRule.Contains(CalcRuleText_29) Then   ''铜网柱
                tWallInterElem.colInterTYTG = FilterIntersectElement(curEle, colTYTG, True)
                If tWallInterElem.colInterTYTG IsNot Nothing Then
                    calcArea = tWallInterElem.colInterTYTG.Count
                End If
            End If

            ' Pole rules only choose source collections here. They are merged after all three
            ' checks, so any subset of CalcRuleText_19, CalcRuleText_20 and CalcRuleText_30 ends
            ' up in the single colInterPole.
            If arrRule.Contains(CalcRuleText_19) Then ''框柱
                colInterKPole = colKPole
                tWallInterElem.listInterRFQPole = colRFQPole
            End If

            If arrRule.Contains(CalcRuleText_20) Then  ''构造柱
                colInterQPole = colQPole
            End If

            If arrRule.Contains(CalcRuleText_30) Then
                colInterGPole = colGPole
            End If

            ' Merging runs in two steps: K and Q go into colInterKQPole first, then that result is
            ' merged with G into colInterPole. It must follow the three rule checks above, or a
            ' collection chosen by them would be missed.
            Call AddTwoCollection(colInterKPole, colInterQPole, colInterKQPole)
            Call AddTwoCollection(colInterKQPole, colInterGPole, tWallInterElem.colInterPole)

            If arrRule.Contains(CalcRuleText_21) Then   ''栏板
                tWallInterElem.colInterHJD = colHJD
            End If

            If arrRule.Contains(CalcRuleText_23) Then   ''t 墙
                Dim intersectTW As Collection = colTwall

                tWallInterElem.colInterTWall1 = colTWall1
                tWallInterElem.colInterTWall2 = colTWall2
            End If

            ' The three girder rules below all assign the same colGirder and colRFQGirder, so any
            ' one of them enables girder deduction. They differ only in which of the three flags
            ' reaches GetTQIntersectArea.
            If arrRule.Contains(CalcRuleText_24) Then   ''墙与梁相交部分进行扣减
                tWallInterElem.colInterGirder = colGirder
                tWallInterElem.listInterRFQGirder = colRFQGirder
                calcWindowsIntersectGirder = True
            End If

            If arrRule.Contains(CalcRuleText_93) OrElse arrRule.Contains(CalcRuleText_41) Then  ''与砌体相交的基础梁
                tWallInterElem.colInterGirder = colGirder
                tWallInterElem.listInterRFQGirder = colRFQGirder
                calcDoorIntersectGirder = True
            End If

            If arrRule.Contains(CalcRuleText_85) Then
                tWallInterElem.colInterGirder = colGirder
                tWallInterElem.listInterRFQGirder = colRFQGirder
                calcHoleIntersectGirder = True
            End If

            If arrRule.Contains(CalcRuleText_25) Then   ''墙与楼板相交部分进行扣减
                tWallInterElem.colInterBoard = colFloor
            End If

            ' CalcRuleText_26 appears here and in the next check, so it alone fills both parallel
            ' lists. GetParalleMCD is applied to colMC and then to colHole, each time with the
            ' current element.
            If arrRule.Contains(CalcRuleText_22) OrElse arrRule.Contains(CalcRuleText_26) Then
                colParallelMCD = GetParalleMCD(colMC, curEle)
            End If

            If arrRule.Contains(CalcRuleText_31) OrElse arrRule.Contains(CalcRuleText_26) Then
                colParallelHole = GetParalleMCD(colHole, curEle)
            End If

            ' CalcRuleText_32 sets two flags, while CalcRuleText_36 sets only calcRuleInsertMcd.
            ' As a result, the bay-window girder flag is never True unless the insert flag is True
            ' too.
            If arrRule.Contains(CalcRuleText_32) Then
                calcBayWindowIntersectGirder = True
                calcRuleInsertMcd = True
            End If

            If arrRule.Contains(CalcRuleText_36) Then   ''洞不与其他构件相交就输出
                calcRuleInsertMcd = True
            End If

            If arrRule.Contains(CalcRuleText_38) Then   ''断开构件保存连名
                Dim colInterDTJB As Collection = colDTJB
            End If

            If arrRule.Contains(CalcRuleText_39) Then   ''分段计算
                doorCalcRule = True
            End If

            If arrRule.Contains(CalcRuleText_44) Then
                calcMcdSide = True
            End If

            ' Placed after both parallel lookups so that either or both lists end up in
            ' colInterMCD. If neither rule matched, both inputs are still Nothing.
            Call AddTwoCollection(colParallelMCD, colParallelHole, tWallInterElem.colInterMCD)

            If arrRule.Contains(CalcRuleText_46) Then   ''墙面底部阳台 
                tWallInterElem.colInterYX = colYX
            End If

            If arrRule.Contains(CalcRuleText_47) Then   ''墙面底部露台
                tWallInterElem.colInterLJY = colLJY
            End If

            If arrRule.Contains(CalcRuleText_48) Then   ''楼梯休息平台
                tWallInterElem.colInterStairsLanding = colStairsLanding
            End If

            ' Stairs are filtered against curEle like the opening rules above, whereas the landing
            ' rule just before takes colStairsLanding whole.
            If arrRule.Contains(CalcRuleText_49) Then  ''楼梯
                tWallInterElem.colInterStairs = FilterIntersectElement(curEle, colStairs, True)
                If tWallInterElem.colInterStairs IsNot Nothing Then
                    calcArea = tWallInterElem.colInterStairs.Count
                End If
            End If

            If arrRule.Contains(CalcRuleText_50) Then   '不与任何构件相交
                tWallInterElem.colInterYZZ = colYZZ
            End If

            If arrRule.Contains(CalcRuleText_51) Then   '只与任何楼板相交
                tWallInterElem.colInterYZL = colYZL
            End If

            ' CalcRuleText_52 and CalcRuleText_53 both copy into the same target, colInterYZQ,
            ' from colYZQ and colYZNEQ respectively.
            If arrRule.Contains(CalcRuleText_52) Then
                Call CopyCollection(colYZQ, tWallInterElem.colInterYZQ) ' 只与墙相交
            End If

            If arrRule.Contains(CalcRuleText_53) Then
                Call CopyCollection(colYZNEQ, tWallInterElem.colInterYZQ)   ' 与其他构建相交
            End If

            If arrRule.Contains(CalcRuleText_54) Then
                tWallInterElem.colInterYZB = colYZB ' 只与地面相交
            End If

            ' The rules from here to the end of the block assign whole field collections without
            ' FilterIntersectElement.
            If arrRule.Contains(CalcRuleText_55) Then
                tWallInterElem.colInterYZYTB = colYZYTB ' 只与浴盆台相交
                If tWallInterElem.colInterYZYTB IsNot Nothing Then
                    calcArea = tWallInterElem.colInterYZYTB.Count
                End If
            End If

            If arrRule.Contains(CalcRuleText_56) Then
                tWallInterElem.colInterYZKTB = colYZKTB ' 只与口台板相交
                If tWallInterElem.colInterYZKTB IsNot Nothing Then
                    calcArea = tWallInterElem.colInterYZKTB.Count
                End If
            End If

            If arrRule.Contains(CalcRuleText_57) Then
                tWallInterElem.colInterYZLT = colYZLT ' 只与柱帽相交
                If tWallInterElem.colInterYZLT IsNot Nothing Then
                    calcArea = tWallInterElem.colInterYZLT.Count
                End If
            End If

            If arrRule.Contains(CalcRuleText_108) Then
                tWallInterElem.colInterLB = colLB
                If tWallInterElem.colInterLB IsNot Nothing Then
                    calcArea = tWallInterElem.colInterLB.Count
                End If
            End If

        End If

        ' From here on the code runs whether or not any rule matched.
        Dim intersectSolid As Solid = curSolid
        Dim girdeSide As Double = 0

        ' Side area is computed only under CalcRuleText_44. Otherwise girdeSide stays 0 and adds
        ' nothing to the formula or to the subtraction below.
        If calcMcdSide Then
            girdeSide = GetTWallMCDSideArea(curSolid, colMCD)
        End If
        ' The single face is wrapped in a list because GetTQIntersectArea takes a List of faces.
        ' The same list object is summed afterwards and then passed to GetDedectionsCheckContent,
        ' so any change the helper makes to it is seen by both.
        Dim thisTaskProcess As List(Of Face) = New List(Of Face)

        thisTaskProcess.Add(FsFace)

        ' The four Boolean flags are passed by position and must match the helper's parameter
        ' order; since they share one type, a swap would still compile.
        Dim calModuleResult As TWallModuleInfo = GetTQIntersectArea(intersectSolid, calcWindowsIntersectGirder, calcDoorIntersectGirder, calcHoleIntersectGirder, calcBayWindowIntersectGirder, thisTaskProcess, doorCalcRule, Nothing, calcRuleInsertMcd, tWallInterElem, interModuleCollection, countItem)

        ' Revit reports face areas in square feet, so multiplying by 0.3048 twice gives square
        ' metres. For example, a 10 sq ft face becomes 10 * 0.09290304 = 0.9290304 m².
        Dim faceArea As Double = thisTaskProcess.Sum(Function(f) f.Area) * 0.3048 * 0.3048
        calcResult.formula = " 面积= " & CTDbl(faceArea)
        calcResult.result = faceArea

        ' Each label is a rule text followed by that category's amount, so the formula reads as
        ' the gross area and then one labelled term per deduction. CalcRuleText_169 and
        ' CalcRuleText_168 label the RFQ pole and RFQ girder amounts.
        calcResult.formula &= " 墙侧面面积=" & CTDbl(girdeSide) &
                        CalcRuleText_50 & CTDbl(calModuleResult.interYZZModule) &
                        CalcRuleText_51 & CTDbl(calModuleResult.interYZLModule) &
                        CalcRuleText_52 & CTDbl(calModuleResult.interYZQModule) &
                        CalcRuleText_53 & CTDbl(calModuleResult.interYZNEQModule) &
                        CalcRuleText_54 & CTDbl(calModuleResult.interYZBModule) &
                        CalcRuleText_55 & CTDbl(calModuleResult.interYZYTBModule) &
                        CalcRuleText_56 & CTDbl(calModuleResult.interYZKTBModule) &
                        CalcRuleText_57 & CTDbl(calModuleResult.interYZLTModule) &
                        CalcRuleText_10 & CTDbl(calModuleResult.interMTJModule) &
                        CalcRuleText_11 & CTDbl(calModuleResult.interDLJCModule) &
                        CalcRuleText_7 & CTDbl(calModuleResult.interZDModule) &
                        CalcRuleText_13 & CTDbl(calModuleResult.interJSJModule) &
                        CalcRuleText_14 & CTDbl(calModuleResult.interJCLModule) &
                        CalcRuleText_8 & CTDbl(calModuleResult.interTXJCModule) &
                        CalcRuleText_28 & CTDbl(calModuleResult.interSBJCModule) &
                        CalcRuleText_6 & CTDbl(calModuleResult.interZMModule) &
                        CalcRuleText_19 & CTDbl(calModuleResult.interPoleModule) &
                        CalcRuleText_169 & CTDbl(calModuleResult.InterRFQPoleModule) &
                        CalcRuleText_21 & CTDbl(calModuleResult.interHJDModule) &
                        CalcRuleText_23 & CTDbl(calModuleResult.interTWallModule) &
                        CalcRuleText_24 & CTDbl(calModuleResult.interGirderModule) &
                        CalcRuleText_168 & CTDbl(calModuleResult.InterRFQGirderModule) &
                        CalcRuleText_25 & CTDbl(calModuleResult.interBoardModule) &
                        CalcRuleText_49 & CTDbl(calModuleResult.interStairsModule) &
                        CalcRuleText_48 & CTDbl(calModuleResult.interStairsLandingModule) &
                        CalcRuleText_46 & CTDbl(calModuleResult.interYXModule) &
                        CalcRuleText_29 & CTDbl(calModuleResult.interTYTGModule) &
                        CalcRuleText_47 & CTDbl(calModuleResult.interLJYModule) &
                        CalcRuleText_108 & CTDbl(calModuleResult.interLBModule)

        ' Subtracts the same 29 module amounts listed in the formula, plus girdeSide. Nothing
        ' clamps the result: a 12 m² face with 13 m² of deductions yields -1.
        calcResult.result -= (calModuleResult.interYZZModule + calModuleResult.interYZLModule + calModuleResult.interYZQModule + calModuleResult.interYZNEQModule + calModuleResult.interYZBModule + calModuleResult.interYZYTBModule + calModuleResult.interYZKTBModule + calModuleResult.interYZLTModule + calModuleResult.interZDModule + calModuleResult.interZMModule + calModuleResult.interPoleModule + calModuleResult.InterRFQPoleModule + calModuleResult.interHJDModule + calModuleResult.interTWallModule + calModuleResult.interGirderModule + calModuleResult.InterRFQGirderModule + calModuleResult.interBoardModule + calModuleResult.interStairsLandingModule + calModuleResult.interStairsModule + calModuleResult.interYXModule + calModuleResult.interTYTGModule + calModuleResult.interLBModule + calModuleResult.interLJYModule + calModuleResult.interMTJModule + calModuleResult.interDLJCModule + calModuleResult.interJSJModule + calModuleResult.interJCLModule + calModuleResult.interTXJCModule + calModuleResult.interSBJCModule + girdeSide)

        ''只输出本模块相交构建
        Call GetDedectionsCheckContent(thisTaskProcess, interModuleCollection, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' Computes the projection area with a smaller rule set covering only poles, T walls and
    ''' floors. It picks one of two subtraction paths depending on isRectWall.
    ''' </summary>
    Private Sub CalcTWallProjectionArea(colFace As List(Of Face), curSolid As Solid, wallLen As Double, arrRule As ArrayList,
                                        colTWall1 As Collection, colTWall2 As Collection,
                                        colFloor1 As Collection, colFloor2 As Collection,
                                        ByRef calcResult As CalcResult, countItem As String)
        Dim tWallInterElem As New TWallInterElem    ' 存储任一墙面相交构件图元
        Dim colPoleIntersect As Collection = Nothing, colGirderIntersect As Collection = Nothing
        Dim interModuleCollection As Collection = New Collection

        ' Without rules tWallInterElem stays empty, and the base area is still computed on either
        ' path.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            If arrRule.Contains(CalcRuleText_19) Then ''框柱
                colPoleIntersect = colKPole
                tWallInterElem.listInterRFQPole = colRFQPole
            End If

            ' colQPole is merged with the CalcRuleText_19 collection into colInterPole, so both
            ' reach the helper through that single field.
            If arrRule.Contains(CalcRuleText_20) Then  ''构造柱
                colGirderIntersect = colQPole
            End If


            Call AddTwoCollection(colPoleIntersect, colGirderIntersect, tWallInterElem.colInterPole)

            If arrRule.Contains(CalcRuleText_23) Then   ''t 墙
                tWallInterElem.colInterTWall1 = colTWall1
                tWallInterElem.colInterTWall2 = colTWall2
            End If

            If arrRule.Contains(CalcRuleText_25) Then   ''墙与楼板相交部分进行扣减
                tWallInterElem.colInterBoard = colFloor
            End If


        End If

        ' Both branches below assign this before it is read.
        Dim calModuleResult As TWallModuleInfo

        ' Rectangular walls use wallLen times the instance's height, and GetWallSubArea1 works
        ' from curEle. Other walls use the supplied faces and solid through GetWallSubArea2.
        If isRectWall Then
            calModuleResult = GetWallSubArea1(curEle, tWallInterElem, interModuleCollection)

            calcResult.formula = CalcRuleText_2 & CTDbl(wallLen / 1000) & "*" & CTDbl(height / 1000) &
                                CalcRuleText_19 & CTDbl(calModuleResult.interPoleModule) &
                                CalcRuleText_169 & CTDbl(calModuleResult.InterRFQPoleModule) &
                                CalcRuleText_23 & CTDbl(calModuleResult.interTWallModule) &
                                CalcRuleText_25 & CTDbl(calModuleResult.interBoardModule)
            ' wallLen and height are each divided by 1000 before multiplying; for example, 3000
            ' and 2800 give 3 * 2.8 = 8.4, from which the four listed amounts are subtracted.
            calcResult.result = wallLen / 1000 * (height / 1000) - (calModuleResult.interPoleModule + calModuleResult.InterRFQPoleModule + calModuleResult.interTWallModule + calModuleResult.interBoardModule)

        Else
            Dim intersectSolid As Solid = curSolid

            calModuleResult = GetWallSubArea2(intersectSolid, colFace, tWallInterElem, interModuleCollection, countItem)

            ' A positive polygonWallArea takes precedence and is used as is, without the
            ' square-foot conversion. A value of zero or less falls back to the first face.
            If polygonWallArea > 0 Then ''多边形墙面积
                calcResult.formula = " 面积= " & CTDbl(polygonWallArea)
                calcResult.result = polygonWallArea
            Else
                ' Only colFace(0) is measured here, so colFace must hold at least one face. Any
                ' further faces count only through GetWallSubArea2 and GetDedectionsCheckContent.
                Dim faceArea As Double = colFace(0).Area * 0.3048 * 0.3048
                calcResult.formula = " 面积= " & CTDbl(faceArea)
                calcResult.result = faceArea
            End If

            calcResult.formula &= CalcRuleText_19 & CTDbl(calModuleResult.interPoleModule) &
                                    CalcRuleText_169 & CTDbl(calModuleResult.InterRFQPoleModule) &
                                    CalcRuleText_23 & CTDbl(calModuleResult.interTWallModule) &
                                    CalcRuleText_25 & CTDbl(calModuleResult.interBoardModule)
            ' Subtracts the same four amounts shown in the formula from whichever base area was
            ' chosen above.
            calcResult.result -= (calModuleResult.interPoleModule + calModuleResult.InterRFQPoleModule + calModuleResult.interTWallModule + calModuleResult.interBoardModule)
        End If

        ' Runs on both paths, with the faces and the elements that the chosen helper recorded in
        ' interModuleCollection.
        Call GetDedectionsCheckContent(colFace, interModuleCollection, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
