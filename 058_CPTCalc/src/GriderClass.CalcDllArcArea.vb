' Computes the formwork area of an arc-shaped girder and writes a formula text and a numeric
' result into calcResult, taking millimetre inputs and reporting metres as the formula text labels
' them. The rule list decides which neighbouring-element collections are attached to a
' GirderModuleInterElem and which flags are raised; most of those collections are class-level
' fields shared with the rest of the partial class. If any of several rules finds intersecting
' items, a simple side-plus-bottom formula is written and CalcGirderMould takes over. Otherwise
' the block lists pass through a fixed chain of helper calls, and their deductions are subtracted
' from a gross (width + 2 × height) × length area before check content is added.
Imports CadLib.CDBLL
Imports Autodesk.Revit.DB

Partial Public Class GriderClass
    Inherits BaseGraphy

#Region "变量"

#End Region

    ''' <summary>
    ''' 计算斜交弧形梁参数
    ''' </summary>
    Private Sub CalcDllArcArea(listSideFace As List(Of Face), bottom As Face, girderSides() As CadLib.GraphicsBlock, dtLines() As CadLib.GraphicsBlock, xs As Integer, isArcgirder As Boolean, isAnGirder As Boolean, zcHeight As Double, arrRule As ArrayList, thickestBoardPly As Double, colParallelGirder As Collection, colParallelGirderParam As Collection, colCrossGirder1 As Collection, colCrossGirder2 As Collection, endCrossGirder As Collection, colEndCrossWall As Collection, colTYTGParam As Collection, colYXParam As Collection, colLJYParam As Collection, ByRef calcResult As CptLib.CalcResult, countItem As String)

        ' gmie collects the intersecting collections chosen below. On the early path it goes whole
        ' to CalcGirderMould; on the detailed path only its wall-column members are passed on one
        ' by one.
        Dim gmie As New GirderModuleInterElem
        ' colLIE is handed to each area helper below and to GetDedectionsCheckContent, so what the
        ' helpers gather there is available when the check content is built.
        Dim colLIE As New Collection  '过梁相交的标注板
        Dim haveIntersection As Boolean = False '要不要扣减面积的标志 只要与洞口墙体等相交 就要
        Dim colInterYP As Collection = Nothing '与其相交的异型
        Dim colInterPole As Collection = Nothing '与其相交的柱子
        Dim CollInterGirder As Collection = Nothing '与其相交的梁独立的参数
        Dim colInterParallelGirderParam As Collection = Nothing '与其平行的梁参数
        Dim colInterBoard As Collection = Nothing '与其相交的标注板
        Dim colInterTWall As Collection = Nothing '与其相交的剪力墙
        Dim CollInterHJD As Collection = Nothing '与其相交的环基带
        Dim colInterTYTG As Collection = Nothing '与其相交的套筒通过
        Dim colInterLJYParam As Collection = Nothing '与其相交的梁加腋参数
        Dim colInterLJY As Collection = Nothing '与其相交的梁加腋
        Dim colInterStairsLanding As Collection = Nothing ' 与梯梁相交的平台板

        ' These flags start false and are raised only by matching rule strings.
        ' isInterCrossGirder1 and isInterCrossGirder2 pick the cross-girder routine, isTieGirder
        ' switches the early formula, and isInterDT enables the extra area from
        ' GetGirderDTAreaByEntity.
        Dim isInterCrossGirder1 As Boolean = False
        Dim isInterCrossGirder2 As Boolean = False
        Dim isTieGirder As Boolean = False
        Dim isInterDT As Boolean = False
        '实心墙上不挖洞变量为true
        Dim isInterRealTwall As Boolean = False
        Dim isInterParallelGirder_PD As Boolean = False ' 与 墙垛 平行相交
        Dim isInterParallelGirder_LC As Boolean = False ' 与 梁槽 平行相交
        Dim isInterParallelGirder_GDT As Boolean = False ' 与 构造条 平行相交

        ' A Nothing or empty rule list skips all matching. Every local collection then stays
        ' Nothing and haveIntersection stays false, so the detailed path runs with no intersecting
        ' elements.
        If arrRule IsNot Nothing Then
            If arrRule.Count > 0 Then
                If (arrRule.Contains("采光天井")) Then
                    colInterPole = colKQZ
                    gmie.colInterPole = colKQZ
                    ' Only whether colKQZ holds at least one slanted FamilyInstance matters. Two
                    ' slanted columns give 2, and any count above zero sets haveIntersection;
                    ' elements that are not family instances are never counted.
                    Dim angleColumn As Double = 0
                    For Each pole As Element In colKQZ
                        If TypeOf pole Is FamilyInstance AndAlso CType(pole, FamilyInstance).IsSlantedColumn Then
                            angleColumn += 1
                        End If
                    Next
                    If (angleColumn > 0) Then
                        haveIntersection = True
                    End If
                End If
                ' This second check of the same rule filters colZM against the current element
                ' through FilterIntersectElement. Only a non-empty filtered result raises
                ' haveIntersection.
                If (arrRule.Contains("采光天井")) Then
                    gmie.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If gmie.colInterZM IsNot Nothing AndAlso gmie.colInterZM.Count > 0 Then
                        haveIntersection = True
                    End If
                End If
                ' Unlike the filtered rules, colStairs is taken whole, so any stairs at all in
                ' that collection raise haveIntersection.
                If (arrRule.Contains("普通悬挑楼梯")) Then
                    gmie.colInterStairs = colStairs
                    If gmie.colInterStairs IsNot Nothing AndAlso gmie.colInterStairs.Count > 0 Then
                        haveIntersection = True
                    End If
                End If
                If (arrRule.Contains("马凳筋")) Then
                    gmie.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If gmie.colInterMTJ IsNot Nothing AndAlso gmie.colInterMTJ.Count > 0 Then
                        haveIntersection = True
                    End If
                End If
                If (arrRule.Contains("隔热槽钢代高侧模") _
                    OrElse arrRule.Contains("隔热槽钢代高底龙骨")) Then
                    gmie.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If gmie.colInterDLJC IsNot Nothing AndAlso gmie.colInterDLJC.Count > 0 Then
                        haveIntersection = True
                    End If
                End If
                If (arrRule.Contains("集水井")) Then
                    gmie.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                    If gmie.colInterJSJ IsNot Nothing AndAlso gmie.colInterJSJ.Count > 0 Then
                        haveIntersection = True
                    End If
                End If
                If (arrRule.Contains("集抽坑")) Then
                    gmie.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If gmie.colInterJCL IsNot Nothing AndAlso gmie.colInterJCL.Count > 0 Then
                        haveIntersection = True
                    End If
                End If
                If (arrRule.Contains("通行集坑") _
                      OrElse arrRule.Contains("通行集坑挡侧模")) Then
                    gmie.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                    If gmie.colInterTXJC IsNot Nothing AndAlso gmie.colInterTXJC.Count > 0 Then
                        haveIntersection = True
                    End If
                End If
                If (arrRule.Contains("升板加腔")) Then
                    gmie.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                    If gmie.colInterSBJC IsNot Nothing AndAlso gmie.colInterSBJC.Count > 0 Then
                        haveIntersection = True
                    End If
                End If
                ' The wall rules all use colTwall as the intersecting-wall set and differ only in
                ' the flag each raises. Several can be active at once, and the flags travel
                ' separately to CalcModulePoleWallArea and CalcGirderMould.
                If (arrRule.Contains("实心墙上不挖洞")) Then
                    colInterTWall = colTwall
                    gmie.colInterTWall = colTwall
                    isInterRealTwall = True
                End If
                If (arrRule.Contains("内剪力墙上不挖洞") _
                      OrElse arrRule.Contains("")) Then
                    colInterTWall = colTwall
                    gmie.colInterTWall = colTwall
                    isInterParallelGirder_PD = True
                End If
                If (arrRule.Contains("预埋管开槽")) Then
                    colInterTWall = colTwall
                    gmie.colInterTWall = colTwall
                    isInterParallelGirder_LC = True
                End If
                If (arrRule.Contains("预留小混凝土墩")) Then
                    colInterTWall = colTwall
                    gmie.colInterTWall = colTwall
                    isInterParallelGirder_GDT = True
                End If
                ' When more than one cross-girder rule matches, later ones overwrite the same gmie
                ' members with the same collections. Only "与框梁相交" raises isInterCrossGirder1 and
                ' only "仅里面托梁" raises isInterCrossGirder2, each also attaching the parallel-girder
                ' parameters.
                If (arrRule.Contains("框梁、托梁")) Then
                    CollInterGirder = colGirder
                    gmie.colInterGirder1 = colCrossGirder1
                    gmie.colInterGirder2 = colCrossGirder2
                End If
                If (arrRule.Contains("梁梁、托梁、框梁")) Then
                    colInterBoard = colFloor
                    gmie.colInterBoard = colFloor
                End If
                If (arrRule.Contains("环基表带")) Then
                    CollInterHJD = colHJD
                    gmie.colInterHJD = colHJD
                End If
                ' The local colInterTYTG takes the parameter collection passed in, while gmie
                ' receives the class-level colTYTG. The side deductions and CalcGirderMould
                ' therefore work from different collections.
                If arrRule.Contains("套筒或竖桶上挖半圆洞") Then
                    colInterTYTG = colTYTGParam
                    gmie.colInterTYTG = colTYTG
                End If
                If arrRule.Contains("拉梁") Then
                    isTieGirder = True
                End If
                If (arrRule.Contains("与框梁相交")) Then
                    gmie.colInterGirder1 = colCrossGirder1
                    gmie.colInterGirder2 = colCrossGirder2
                    CollInterGirder = colGirder
                    colInterParallelGirderParam = colParallelGirderParam
                    isInterCrossGirder1 = True
                End If
                If (arrRule.Contains("仅里面托梁")) Then
                    gmie.colInterGirder1 = colCrossGirder1
                    CollInterGirder = colGirder
                    colInterParallelGirderParam = colParallelGirderParam
                    isInterCrossGirder2 = True
                End If
                If arrRule.Contains("挖弓子") Then
                    isInterDT = True
                End If
                If (arrRule.Contains("仅托梁上梁")) Then
                    colInterStairsLanding = colStairsLanding '楼梯平台梁同时相交的平台板
                    gmie.colInterStairsLanding = colStairsLanding '楼梯平台梁同时相交的平台板
                End If
                If (arrRule.Contains("与洞口相交")) Then
                    gmie.colInterYX = colYX '与洞口相交
                End If
                If arrRule.Contains("与梁加腋相交") Then
                    colInterLJYParam = colLJYParam
                    colInterLJY = colLJY
                    gmie.colInterLJY = colLJY
                End If
                If arrRule.Contains("梁上翻边与异型柱") Then
                    colInterYP = colYP
                    gmie.colInterYP = colYP
                End If
                If arrRule.Contains("相交直墙柱") Then
                    gmie.colInterYZZ = colYZZ
                End If
                If arrRule.Contains("相交斜墙柱") Then
                    gmie.colInterYZL = colYZL
                End If
                ' The round and arc wall-column rules both copy into the same gmie.colInterYZQ,
                ' which later feeds CalcModulePoleWallArea and GetGirderDTAreaByEntity.
                If arrRule.Contains("相交圆墙柱") Then
                    CopyCollection(colYZQ, gmie.colInterYZQ)
                End If
                If arrRule.Contains("相交弧形墙柱") Then
                    CopyCollection(colYZNEQ, gmie.colInterYZQ)
                End If
                If arrRule.Contains("相交墙端柱") Then
                    gmie.colInterYZB = colYZB
                End If
                ' Only these three wall-column rules and the slanted-column, stairs and
                ' filtered-element rules above can set haveIntersection. The remaining rules only
                ' attach collections or raise flags.
                If arrRule.Contains("相交墙柱") Then
                    gmie.colInterYZYTB = colYZYTB
                    If gmie.colInterYZYTB IsNot Nothing AndAlso gmie.colInterYZYTB.Count > 0 Then
                        haveIntersection = True
                    End If
                End If
                If arrRule.Contains("相交框剪墙墙柱") Then
                    gmie.colInterYZKTB = colYZKTB
                    If gmie.colInterYZKTB IsNot Nothing AndAlso gmie.colInterYZKTB.Count > 0 Then
                        haveIntersection = True
                    End If
                End If
                If arrRule.Contains("相交连梁") Then
                    gmie.colInterYZLT = colYZLT
                    If gmie.colInterYZLT IsNot Nothing AndAlso gmie.colInterYZLT.Count > 0 Then
                        haveIntersection = True
                    End If
                End If
            End If
        End If
        ' Intersections on a girder that is not isAnGirder skip all detailed deduction work and
        ' the check-content calls at the end, returning right after CalcGirderMould.
        If haveIntersection AndAlso Not isAnGirder Then
            If isGirderAmountByHeight Then
                ' The pour-height remark is added only when height-based counting is on and
                ' zcHeight exceeds CGCondition. With CGCondition 3.6, a zcHeight of 4.2 is
                ' appended but 3.6 is not.
                If zcHeight > CGCondition Then
                    calcResult.remark &= "该构件的浇筑高度为" & CTDbl(zcHeight) & vbCrLf
                End If
            End If
            ' Tie girders count the bottom as well as both sides. Width 300, height 600 and length
            ' 5000 give (2 × 0.6 + 0.3) × 5 = 7.5.
            If isTieGirder Then
                calcResult.formula = "那么单根异形梁的宽度为" & CTDbl(width / 1000) & "m," & vbCrLf
                calcResult.formula &= "异形梁的高度为" & CTDbl(height / 1000) & "m,两侧模板长度为)," & vbCrLf
                calcResult.formula &= "根据异形梁的长度" & CTDbl(length / 1000)
                calcResult.result = (2 * (height / 1000) + width / 1000) * (length / 1000)
            Else
                calcResult.formula = "式中异形梁的高度为" & CTDbl(height / 1000) & "m,两侧模板长度为" & CTDbl(length / 1000)
                ' Without the tie rule only the two sides count, so the same 300 × 600 × 5000
                ' girder gives 2 × 0.6 × 5 = 6.0.
                calcResult.result = 2 * (height / 1000) * (length / 1000)
            End If
            ' calcResult already holds this base formula and result when CalcGirderMould receives
            ' it, together with gmie and every wall flag.
            CalcGirderMould(gmie, isInterRealTwall, isInterParallelGirder_PD, isInterParallelGirder_LC, isInterParallelGirder_GDT, isTieGirder, isInterDT, countItem, calcResult)
            Return
        End If

        ' These block lists start as Nothing and go through the helpers in a fixed order:
        ' CalcHJDLen1, CalcModulePoleWallArea, the cross-girder routines with AddParam, then
        ' GetGirderSideSubModule and GetGirderBottomSubArea. Reordering the calls changes what
        ' each later call is given.
        Dim bottomList() As CadLib.GraphicsBlock = Nothing '深化顶面
        Dim bottomList2 As Collection = Nothing
        Dim bottomList1 As Collection = Nothing
        Dim bottomList3 As Collection = Nothing
        Dim bottomList4 As Collection = Nothing
        Dim lenhjd1 As Double = CalcHJDLen1(CollInterHJD, bottomList, bottomList2, bottomList4, colLIE)
        '获得除梁外所有模板面积
        Dim crosstopArea As Double = 0
        ' The seven cross areas stay zero unless CalcModulePoleWallArea writes them back. All
        ' seven are subtracted in both final formulas.
        Dim crossBottomArea As Double = 0
        Dim crossSideArea1 As Double = 0
        Dim crossSideArea2 As Double = 0
        Dim crossSideArea3 As Double = 0
        Dim crossSideArea4 As Double = 0
        Dim crossSideArea5 As Double = 0
        CalcModulePoleWallArea(curEle, girderSides, isTieGirder, False, isInterRealTwall, isInterParallelGirder_PD, isInterParallelGirder_LC, isInterParallelGirder_GDT, gmie.colInterYZL, colInterPole, colInterTWall,
             False, CGCondition, zcDownHeight, bottomList, crossBottomArea, crossSideArea4, crossSideArea5, bottomList2, bottomList1, bottomList3, colLIE,
             crosstopArea, gmie.colInterYZQ, crossSideArea3, gmie.colInterYZB, crossSideArea2, crossSideArea1, gmie.colInterYZZ)

        ' From here on isTieGirder is true whatever the rule list held. The cross-girder routines
        ' therefore receive true, and the bottom-deduction step after the side calls always runs.
        isTieGirder = True '预留小混凝土墩不论异形梁有没有加腋创建洞的添加面积都不需要扣减

        Dim collParallelGriderSide As Collection = Nothing '与之平行的梁参数
        Dim crossTopArea1, crossTopArea2 As Double '' 梁交接角面积
        Dim CrossGirderArea As Double
        Dim crossAddArea As Double = 0
        ' The first cross-girder routine supplies crossTopArea1, which is subtracted from length,
        ' plus crossTopArea2 and crossAddArea. The parallel-side parameters it returns are then
        ' added to all three bottom lists.
        If isInterCrossGirder1 Then
            Call GetCrossGirderLengthArea2017_New(curEle, girderSides, isTieGirder, False, bottomList, bottomList1, bottomList3, CollInterGirder, crossTopArea1, crossTopArea2, CrossGirderArea, collParallelGriderSide, crossAddArea, 0, colLIE)
            AddParam(bottomList2, collParallelGriderSide)
            AddParam(bottomList1, collParallelGriderSide)
            AddParam(bottomList3, collParallelGriderSide)
        End If

        Dim CrossGirderLength As Double = 0
        Dim girderCrossArea As Double = 0
        Dim crosssidearea12 As Double = 0
        ' isInterCrossGirder2 is honoured only when isInterCrossGirder1 is false, so when both
        ' rules are present only the first routine runs.
        If Not isInterCrossGirder1 Then
            If isInterCrossGirder2 Then
                '获取垂直相交的梁的长度、面积
                Dim eleArray As New ElementArray
                Dim eleArray2 As New ElementArray
                Dim girderCrossCrossGirderLen As Double = 0
                Dim collParallelGriderSide3 As Collection = Nothing
                Dim CrossGirderAreaSub As Double = 0

                GetCrossGirderLength(CollInterGirder, girderSides, isTieGirder, bottomList1,
                                     bottomList3, bottomList, CrossGirderLength, girderCrossArea, eleArray, eleArray2, collParallelGriderSide, girderCrossCrossGirderLen,
                                     crosssidearea12, collParallelGriderSide3, colLIE)
                ' SubEndPointGirder works on the element arrays, length and area just passed to
                ' GetCrossGirderLength, so the two calls must stay in this order.
                SubEndPointGirder(curEle, bottomList, eleArray, eleArray2, girderCrossArea, CrossGirderLength, CrossGirderAreaSub, collParallelGriderSide, collParallelGriderSide3, colLIE)
                AddParam(bottomList2, collParallelGriderSide)
                AddParam(bottomList1, collParallelGriderSide)
                AddParam(bottomList3, collParallelGriderSide)
            End If
        End If
        Dim CadArea1 As Double = 0
        Dim girderSideSubArea As Double = 0
        Dim girderSideArea As Double = 0
        Dim innerSideArea As Double = 0
        Dim girderBtArea As Double = 0
        Dim girderTpArea As Double = 0
        Dim girderDTArea As Double = 0

        ' girderSides must hold at least two blocks. Side 0 is measured against bottomList1 and
        ' side 1 against bottomList3. The two calls share CadArea1, girderSideArea, innerSideArea,
        ' girderBtArea and girderTpArea, while girderSideSubArea sums both return values.
        If Not girderSides Is Nothing Then
            girderSideSubArea += GetGirderSideSubModule(curEle, girderSides(0), xs, colInterBoard, colInterStairsLanding, colParallelGirder, colInterParallelGirderParam, bottomList1, colInterTYTG, Nothing,
                   colInterLJYParam, colInterYP, False, CadArea1, girderSideArea, innerSideArea, 0, girderBtArea, girderTpArea, colLIE)
            girderSideSubArea += GetGirderSideSubModule(curEle, girderSides(1), xs, colInterBoard, colInterStairsLanding, colParallelGirder, colInterParallelGirderParam, bottomList3, colInterTYTG, Nothing,
                   colInterLJYParam, colInterYP, False, CadArea1, girderSideArea, innerSideArea, 0, girderBtArea, girderTpArea, colLIE)
        End If
        ' The return value is added to girderBtArea. The intersecting-girder parameter collection
        ' fills two argument positions, and the summed side deduction is also passed in.
        If isTieGirder Then
            girderBtArea += GetGirderBottomSubArea(colInterLJY, bottomList2, colInterBoard, colInterParallelGirderParam, colInterParallelGirderParam, CadArea1, girderSideSubArea, colLIE)
        End If

        ' CadArea1 from the side calls is folded into crossTopArea2. It is therefore subtracted in
        ' the isInterCrossGirder1 formula but not in the other one.
        crosssidearea12 = crosssidearea12 + CadArea1
        crossTopArea2 = crossTopArea2 + CadArea1
        ' This extra area is added, not subtracted, in both formulas, and it stays zero unless the
        ' rule raised isInterDT.
        If isInterDT Then
            girderDTArea = GetGirderDTAreaByEntity(curEle, True, colInterBoard, xs, colInterPole, colInterTWall, dtLines, endCrossGirder, colLIE, gmie.colInterYZL, gmie.colInterYZQ, gmie.colInterYZB, gmie.colInterYZZ)
        End If

        ' No result is written when isAnGirder is true or isArcgirder is false, so calcResult
        ' keeps whatever it held on entry. The check-content calls below still run.
        If isInterCrossGirder1 Then
            If Not isAnGirder Then
                If isArcgirder Then
                    calcResult.formula = "" & CTDbl(width / 1000) & "" & CTDbl(height / 1000) & "" & CTDbl(length / 1000) &
                        "" & CTDbl(crossTopArea1 / 1000) & "" & CTDbl(crossTopArea2 / 1000 / 1000) &
                        "" & CTDbl(crossSideArea1 / 1000 / 1000) & "" & CTDbl(crossBottomArea / 1000 / 1000) &
                        "" & CTDbl(crosstopArea / 1000 / 1000) & "" & CTDbl(crossSideArea2 / 1000 / 1000) &
                        "" & CTDbl(crossSideArea3 / 1000 / 1000) & "" & CTDbl(crossSideArea4 / 1000 / 1000) &
                        "" & CTDbl(crossSideArea5 / 1000 / 1000) & "" & CTDbl(girderSideSubArea / 1000 / 1000) &
                        "" & CTDbl(girderSideArea / 1000 / 1000) & "" & CTDbl(innerSideArea / 1000 / 1000) &
                        "" & CTDbl(girderTpArea / 1000 / 1000) & "" & CTDbl(girderBtArea / 1000 / 1000) &
                        "" & CTDbl(crossAddArea / 1000 / 1000) & "" & CTDbl(girderDTArea / 1000 / 1000)
                    ' The gross area is (width + 2 × height) over length less crossTopArea1, plus
                    ' crossAddArea and girderDTArea, minus each deduction, then divided by
                    ' 1,000,000. For a girder 300 wide, 600 high and 5000 long with crossTopArea1
                    ' at 400, 1500 × 4600 = 6,900,000, which is 6.9 before the other terms.
                    calcResult.result = ((width + height * 2) * (length - crossTopArea1) + crossAddArea + girderDTArea - crossSideArea1 - crossBottomArea - crosstopArea - crossSideArea2 - crossSideArea3 - crossTopArea2 - crossSideArea4 - crossSideArea5 - girderSideSubArea - girderSideArea - innerSideArea - girderTpArea - girderBtArea) / 1000 / 1000
                End If
            End If
        ElseIf Not isAnGirder Then
            If isArcgirder Then
                calcResult.formula = "" & CTDbl(width / 1000) & "" & CTDbl(height / 1000) & "" & CTDbl(length / 1000) &
                    "" & CTDbl(CrossGirderLength / 1000) & "" & CTDbl(girderCrossArea / 1000) &
                    "" & CTDbl(crossSideArea1 / 1000 / 1000) & "" & CTDbl(crossBottomArea / 1000 / 1000) &
                    "" & CTDbl(crosstopArea / 1000 / 1000) & "" & CTDbl(crossSideArea2 / 1000 / 1000) &
                    "" & CTDbl(crossSideArea3 / 1000 / 1000) & "" & CTDbl(crossSideArea4 / 1000 / 1000) &
                    "" & CTDbl(crossSideArea5 / 1000 / 1000) & "" & CTDbl(girderSideSubArea / 1000 / 1000) &
                    "" & CTDbl(girderSideArea / 1000 / 1000) & "" & CTDbl(innerSideArea / 1000 / 1000) &
                    "" & CTDbl(girderTpArea / 1000 / 1000) & "" & CTDbl(girderBtArea / 1000 / 1000) &
                    "" & CTDbl(girderDTArea / 1000 / 1000)
                ' Here both CrossGirderLength and girderCrossArea come off the length before
                ' multiplying. For the same 300 × 600 × 5000 girder with 250 and 150 taken off,
                ' 1500 × 4600 gives 6.9 before deductions.
                calcResult.result = ((width + height * 2) * (length - CrossGirderLength - girderCrossArea) + girderDTArea - crossSideArea1 - crossBottomArea - crosstopArea - crossSideArea2 - crossSideArea3 - crossSideArea4 - crossSideArea5 - girderSideSubArea - girderSideArea - innerSideArea - girderTpArea - girderBtArea) / 1000 / 1000
            End If
        End If

        ' Check content is produced only on this detailed path. It uses the caller's side faces,
        ' colLIE and the current type from MemoryProperDataClass.
        GetDedectionsCheckContent(listSideFace, colLIE, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        Dim _tSideFace As Autodesk.Revit.DB.Face = Nothing
        ' A Nothing face and a false first argument are passed, with isInterDT the only varying
        ' input.
        GetSideFaceCheckContent(False, isInterDT, _tSideFace, calcResult)
    End Sub

End Class
