' Both routines work out the over-height amount for a rectangular column. Each reads the rule
' strings in arrRule and fills one PoleAreaInterElem with the element groups that the downstream
' calculation must take into account. Some groups are first narrowed by FilterIntersectElement
' against the class-level curEle; others are the class-level collections handed over whole. A flag
' records whether any of the narrowed groups, or the tile, air-conditioner-board and beam-support
' groups, turned out non-empty. Only when the column is taller than cgHeight and the area mode is
' not "超高体积" is the perimeter written into calcResult and the work passed on, to CalcPoleCGModule
' in the first routine and CalcPoleCGModule1 in the second.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CPTCalc.Tool
Imports CptLib
Imports Func
Imports CPTCalc.PubModule
Imports CPTCalc.BaseGlobal

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 计算方形构造柱超高体积
    ''' </summary>
    ''' <param name="elem">计算的方形构造柱</param>
    ''' <param name="cursolid">方形构造柱生成的实体</param>
    ''' <param name="curFaceArr">选中面</param>
    ''' <param name="xVal">X的截面大小</param>
    ''' <param name="yVal">Y的截面大小</param>
    ''' <param name="zcHeight">方形构造柱的高度</param>
    ''' <param name="arrRule">规则集合</param>
    ''' <param name="cgHeight">超高高度</param>
    ''' <param name="CGAreaMethod">超高体积计算方式</param>
    ''' <param name="mbGirderCondition">立模面外边线大于多少才计算</param>
    Private Sub CalcKJZRectCGYSArea(ByVal elem As Element,
                                    ByVal cursolid As Solid,
                                    ByVal curFaceArr As FaceArray,
                                    ByVal xVal As Double,
                                    ByVal yVal As Double,
                                    ByVal zcHeight As Double,
                                    ByVal arrRule As ArrayList,
                                    ByVal cgHeight As Double,
                                    ByVal CGAreaMethod As CalcMethod,
                                    ByVal CGAddFloorMethod As CalcMethod,
                                    ByVal CGSplitMethod As CalcMethod,
                                    ByVal mbGirderCondition As Double,
                                    ByVal colLJYParam As Collection,
                                    ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)

        ' Starts empty on every call, so a group whose rule is absent from arrRule stays at
        ' whatever default PoleAreaInterElem gives it and is not filled from the class-level
        ' collections.
        Dim colInterElems As New PoleAreaInterElem

        ' These three stay Nothing unless their rule is present, and are merged into colInterPole
        ' only after all three rules have been read.
        Dim colTmpFiltePole As Microsoft.VisualBasic.Collection = Nothing
        Dim colTmpFilteGPole As Microsoft.VisualBasic.Collection = Nothing
        Dim colTmpFilteQPole As Microsoft.VisualBasic.Collection = Nothing

        ' Set to True only by the groups that are checked for a non-empty result below; assigning
        ' the pole, girder, wall, board, stair-landing or similar groups never changes it.
        Dim IsHaveInterElem As Boolean = False

        ' Stays Nothing unless the floor-wall-column rule is present, so the caller's colLJYParam
        ' reaches CalcPoleCGModule only in that case.
        Dim colTmpLJYParam As Microsoft.VisualBasic.Collection = Nothing

        ' A fresh empty collection passed to CalcPoleCGModule on each call; the caller never sees
        ' it afterwards.
        Dim objAddList As New Microsoft.VisualBasic.Collection
        ' With a Nothing or empty rule list every group is skipped, the flag stays False, and the
        ' height test below still runs with an empty colInterElems.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then

            '是否有梁相交
            If arrRule.Contains("超高规则（扣梁板洞）") Then
                '含有的梁的话先加载梁面，再处理每个梁面
                colInterElems.colInterZM = FilterIntersectElement(curEle, colZM, True)
                ' The test guards against both a Nothing result and an empty one; only a group
                ' with at least one element sets the flag.
                If Not colInterElems.colInterZM Is Nothing AndAlso colInterElems.colInterZM.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If


            '含有的埋条的话先加载梁面，再处理每个梁面
            If arrRule.Contains("超高规则（扣板缝、条、槽）") Then
                ' Intersection filtering is done against the class member curEle, not the elem
                ' argument, so curEle must already refer to this column before the call.
                colInterElems.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not colInterElems.colInterMTJ Is Nothing AndAlso colInterElems.colInterMTJ.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            ' Either the "deduct" or the "do not deduct" wording of the cable-box rule loads the
            ' same intersecting group; telling the two apart is left to the downstream
            ' calculation.
            If arrRule.Contains("超高规则（不扣线盒、线槽）") OrElse arrRule.Contains("超高规则（扣线盒、线槽）") Then
                colInterElems.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not colInterElems.colInterDLJC Is Nothing AndAlso colInterElems.colInterDLJC.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            '基础承台
            If arrRule.Contains("超高规则（不扣基础承台）") Then
                colInterElems.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If Not colInterElems.colInterJSJ Is Nothing AndAlso colInterElems.colInterJSJ.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            '基础垫层
            If arrRule.Contains("超高规则（不扣基础垫层）") Then
                colInterElems.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not colInterElems.colInterJCL Is Nothing AndAlso colInterElems.colInterJCL.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            '桩承台
            If arrRule.Contains("超高规则（不扣桩承台）") OrElse arrRule.Contains("超高规则（扣桩承台）") Then
                ' Like the cable-box rule, both wordings of the pile-cap rule load the same
                ' filtered group.
                colInterElems.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If Not colInterElems.colInterTXJC Is Nothing AndAlso colInterElems.colInterTXJC.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            '拆除框架设备基础
            If arrRule.Contains("超高规则（扣拆除设备基础）") Then
                colInterElems.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If Not colInterElems.colInterSBJC Is Nothing AndAlso colInterElems.colInterSBJC.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            '基础柱墩
            If arrRule.Contains("超高规则（扣基础柱墩）") Then
                colInterElems.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not colInterElems.colInterZD Is Nothing AndAlso colInterElems.colInterZD.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            '柱
            If arrRule.Contains("超高规则（不扣圆、构造柱）") Then '柱子  '方柱或圆柱
                '柱子支持旋转过滤
                colInterElems.listInterRFQPole = colRFQPole
                ' The rotated-pole list and colKPole are taken whole, without intersection
                ' filtering, and do not touch the flag.
                colTmpFiltePole = colKPole
            End If

            '矩形柱
            If arrRule.Contains("超高规则（扣矩形柱）") Then
                colTmpFilteGPole = colGPole
            End If

            If arrRule.Contains("超高规则（扣圆形柱）") Then
                colTmpFilteQPole = colQPole
            End If

            ' Merges the kept pole groups into colInterPole in a fixed order: colKPole and
            ' colGPole first, then colQPole alone. What the merge does with a Nothing argument is
            ' decided inside AddTwoCollection.
            AddTwoCollection(colTmpFiltePole, colTmpFilteGPole, colInterElems.colInterPole)
            AddTwoCollection(colTmpFilteQPole, Nothing, colInterElems.colInterPole)

            ' This runs after the merge and replaces colInterPole outright. For example, if
            ' arrRule holds both "超高规则（扣矩形柱）" and "超高规则（扣柱）", colInterPole ends up as colPole and
            ' the merged rectangular columns are dropped.
            If arrRule.Contains("超高规则（扣柱）") Then
                colInterElems.colInterPole = colPole
                '柱子支持旋转过滤
                colInterElems.listInterRFQPole = colRFQPole
            End If

            '剪力墙
            If arrRule.Contains("超高规则（不扣剪力墙）") Then
                colInterElems.colInterTWall = colTwall
            End If

            '构件扣减
            If arrRule.Contains("扣减板梁，此设置只用于计算消耗量。") Then
                ' The girder group and its rotated list go in unfiltered; only the two
                ' girder-related rules fill these fields.
                colInterElems.colInterGirder = colGirder
                '梁支持旋转过滤
                colInterElems.listInterRFQGirder = colRFQGirder
            End If

            If arrRule.Contains("扣减板梁，此设置只用于计算消耗量。（仅板）") Then
                colInterElems.colInterBoard = colFloor
            End If

            '楼梯休息平台
            If arrRule.Contains("超高规则（不扣除楼梯休息平台）") Then
                colInterElems.colInterStairsLanding = colStairsLanding
            End If

            '立柱、斜柱
            If arrRule.Contains("扣减落地板墙柱，此设置只用于计算消耗量。") Then
                ' The parameter collection is kept only together with colLJY, so the two always
                ' reach the calculation as a pair.
                colTmpLJYParam = colLJYParam
                colInterElems.colInterLJY = colLJY
            End If

            '异型梁
            If arrRule.Contains("不扣异形梁") Then
                colInterElems.colInterYZZ = colYZZ
            End If

            '旋转梁
            If arrRule.Contains("不扣旋转梁") Then
                colInterElems.colInterYZL = colYZL
            End If

            If arrRule.Contains("不扣梁-全部") Then
                ' Both this rule and the sector-beam rule below copy into the same colInterYZQ.
                ' When both are present, the sector-beam copy follows the full copy into that one
                ' collection.
                CopyCollection(colYZQ, colInterElems.colInterYZQ)

            End If


            If arrRule.Contains("不扣梁-扇形梁") Then
                CopyCollection(colYZNEQ, colInterElems.colInterYZQ)
            End If

            '扣边坡
            If arrRule.Contains("不扣边坡") Then
                colInterElems.colInterYZB = colYZB
            End If

            '扣面砖
            If arrRule.Contains("不扣面砖") Then
                colInterElems.colInterYZYTB = colYZYTB
                ' Tiles, air-conditioner boards and beam supports are passed unfiltered, yet
                ' unlike the other whole groups they still set the flag when non-empty.
                If Not colInterElems.colInterYZYTB Is Nothing AndAlso colInterElems.colInterYZYTB.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            '扣空调板
            If arrRule.Contains("不扣空调板") Then
                colInterElems.colInterYZKTB = colYZKTB
                If Not colInterElems.colInterYZKTB Is Nothing AndAlso colInterElems.colInterYZKTB.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            '扣梁托
            If arrRule.Contains("不扣梁托") Then
                colInterElems.colInterYZLT = colYZLT
                If Not colInterElems.colInterYZLT Is Nothing AndAlso colInterElems.colInterYZLT.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If
        End If

        ' Both conditions must hold. For example, zcHeight 4000 against cgHeight 3600 proceeds,
        ' while equal heights, or the mode "超高体积", leave calcResult untouched.
        If zcHeight > cgHeight AndAlso "超高体积" <> CGAreaMethod.mode Then

            '添加长*宽的计算式
            calcResult.formula = "长：" & CTDbl(xVal / 1000) & "+宽" & CTDbl(yVal / 1000) & "）×2" & vbCrLf
            ' The perimeter is 2×(x+y) scaled by 1/1000. For x 400 and y 300 this gives
            ' (400+300)×2/1000 = 1.4, and the formula text shows 0.4 and 0.3. This overwrites any
            ' earlier formula and result, and the caller sees it because calcResult is passed
            ' ByRef.
            calcResult.result = (xVal + yVal) * 2 / 1000
            '计算没有的扣减条件下的超高体积
            Call CalcPoleCGModule(curEle, cursolid, curFaceArr, True, IsHaveInterElem, cgHeight, mbGirderCondition, CGAddFloorMethod.mode, CGSplitMethod.mode, CGAreaMethod.mode, colInterElems, colTmpLJYParam, countItem, calcResult, objAddList, characteristic)

        End If
    End Sub
    ''' <summary>
    ''' 矩形构造柱超高面积-全扣
    ''' </summary>
    Private Sub CalcKJZrectCGYXArea(ByVal elem As Element,
                                    ByVal cursolid As Solid,
                                    ByVal curFaceArr As FaceArray,
                                    ByVal xVal As Double,
                                    ByVal yVal As Double,
                                    ByVal zcHeight As Double,
                                    ByVal arrRule As ArrayList,
                                    ByVal cgHeight As Double,
                                    ByVal CGAreaMethod As CalcMethod,
                                    ByVal CGAddFloorMethod As CalcMethod,
                                    ByVal CGSplitMethod As CalcMethod,
                                    ByVal mbGirderCondition As Double,
                                    ByVal colLJYParam As Collection,
                                    ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)

        ' Filled in the same way as in CalcKJZRectCGYSArea; the two routines differ only in the
        ' final call, which here is CalcPoleCGModule1 and has no extra add-list collection.
        Dim colInterElems As New PoleAreaInterElem

        Dim colTmpFiltePole As Microsoft.VisualBasic.Collection = Nothing
        Dim colTmpFilteGPole As Microsoft.VisualBasic.Collection = Nothing
        Dim colTmpFilteQPole As Microsoft.VisualBasic.Collection = Nothing

        Dim IsHaveInterElem As Boolean = False

        Dim colTmpLJYParam As Microsoft.VisualBasic.Collection = Nothing


        ' A missing or empty rule list skips every group, and the height test still decides
        ' whether CalcPoleCGModule1 runs.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then

            '是否有梁相交
            If arrRule.Contains("超高规则（扣梁板洞）") Then
                '含有的梁的话先加载梁面，再处理每个梁面
                colInterElems.colInterZM = FilterIntersectElement(curEle, colZM, True)
                ' Only a non-Nothing, non-empty filtered beam group sets the flag.
                If Not colInterElems.colInterZM Is Nothing AndAlso colInterElems.colInterZM.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            '含有的埋条的话先加载梁面，再处理每个梁面
            If arrRule.Contains("超高规则（扣板缝、条、槽）") Then
                ' Uses curEle as the column to intersect with, so that member must be set to this
                ' column beforehand.
                colInterElems.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not colInterElems.colInterMTJ Is Nothing AndAlso colInterElems.colInterMTJ.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            '线槽
            If arrRule.Contains("超高规则（不扣线盒、线槽）") OrElse arrRule.Contains("超高规则（扣线盒、线槽）") Then
                ' Either wording of the cable-box rule loads the same filtered group.
                colInterElems.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not colInterElems.colInterDLJC Is Nothing AndAlso colInterElems.colInterDLJC.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            '基础承台
            If arrRule.Contains("超高规则（不扣基础承台）") Then
                colInterElems.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If Not colInterElems.colInterJSJ Is Nothing AndAlso colInterElems.colInterJSJ.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            '基础垫层
            If arrRule.Contains("超高规则（不扣基础垫层）") Then
                colInterElems.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not colInterElems.colInterJCL Is Nothing AndAlso colInterElems.colInterJCL.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            '桩承台
            If arrRule.Contains("超高规则（不扣桩承台）") OrElse arrRule.Contains("超高规则（扣桩承台）") Then
                ' Either wording of the pile-cap rule loads the same filtered group.
                colInterElems.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If Not colInterElems.colInterTXJC Is Nothing AndAlso colInterElems.colInterTXJC.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            '拆除框架设备基础
            If arrRule.Contains("超高规则（扣拆除设备基础）") Then
                colInterElems.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If Not colInterElems.colInterSBJC Is Nothing AndAlso colInterElems.colInterSBJC.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            '基础柱墩
            If arrRule.Contains("超高规则（扣基础柱墩）") Then
                ' This is the last group narrowed by FilterIntersectElement; the pole, wall,
                ' girder and later groups are taken whole from the class-level collections.
                colInterElems.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not colInterElems.colInterZD Is Nothing AndAlso colInterElems.colInterZD.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If


            If arrRule.Contains("超高规则（不扣圆、构造柱）") Then '柱子  '方柱或圆柱
                '柱子支持旋转过滤
                colInterElems.listInterRFQPole = colRFQPole
                ' Kept aside until all three pole rules are read, then merged below.
                colTmpFiltePole = colKPole
            End If

            '矩形柱
            If arrRule.Contains("超高规则（扣矩形柱）") Then
                colTmpFilteGPole = colGPole
            End If

            If arrRule.Contains("超高规则（扣圆形柱）") Then
                colTmpFilteQPole = colQPole
            End If


            ' The merge must run after all three pole rules have been read. It runs before the
            ' "扣柱" check, which can overwrite colInterPole with colPole.
            AddTwoCollection(colTmpFiltePole, colTmpFilteGPole, colInterElems.colInterPole)
            AddTwoCollection(colTmpFilteQPole, Nothing, colInterElems.colInterPole)

            If arrRule.Contains("超高规则（扣柱）") Then
                ' The assignment discards anything merged just above, so with "扣柱" present,
                ' colInterPole is exactly colPole.
                colInterElems.colInterPole = colPole
                '柱子支持旋转过滤
                colInterElems.listInterRFQPole = colRFQPole
            End If


            '剪力墙
            If arrRule.Contains("超高规则（不扣剪力墙）") Then
                colInterElems.colInterTWall = colTwall
            End If

            '构件扣减
            If arrRule.Contains("扣减板梁，此设置只用于计算消耗量。") Then
                ' The girder collections and rotated girder list are passed whole and leave the
                ' flag unchanged.
                colInterElems.colInterGirder = colGirder
                '梁支持旋转过滤
                colInterElems.listInterRFQGirder = colRFQGirder
            End If

            If arrRule.Contains("扣减板梁，此设置只用于计算消耗量。（仅板）") Then
                colInterElems.colInterBoard = colFloor
            End If

            '楼梯休息平台
            If arrRule.Contains("超高规则（不扣除楼梯休息平台）") Then
                colInterElems.colInterStairsLanding = colStairsLanding
            End If

            '立柱、斜柱
            If arrRule.Contains("扣减落地板墙柱，此设置只用于计算消耗量。") Then
                ' The caller's parameter collection is forwarded only when this rule is present;
                ' otherwise CalcPoleCGModule1 receives Nothing for it.
                colTmpLJYParam = colLJYParam
                colInterElems.colInterLJY = colLJY
            End If

            '异型梁
            If arrRule.Contains("不扣异形梁") Then
                colInterElems.colInterYZZ = colYZZ
            End If

            '旋转梁
            If arrRule.Contains("不扣旋转梁") Then
                colInterElems.colInterYZL = colYZL
            End If

            If arrRule.Contains("不扣梁-全部") Then
                ' The full copy and the sector-beam copy below both target colInterYZQ, in that
                ' order.
                CopyCollection(colYZQ, colInterElems.colInterYZQ)
            End If


            If arrRule.Contains("不扣梁-扇形梁") Then
                CopyCollection(colYZNEQ, colInterElems.colInterYZQ)
            End If

            '扣边坡
            If arrRule.Contains("不扣边坡") Then
                colInterElems.colInterYZB = colYZB
            End If


            '扣面砖
            If arrRule.Contains("不扣面砖") Then
                colInterElems.colInterYZYTB = colYZYTB
                ' The tile, air-conditioner-board and beam-support groups are the unfiltered
                ' groups that still mark the flag when they hold elements.
                If Not colInterElems.colInterYZYTB Is Nothing AndAlso colInterElems.colInterYZYTB.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If


            '扣空调板
            If arrRule.Contains("不扣空调板") Then
                colInterElems.colInterYZKTB = colYZKTB
                If Not colInterElems.colInterYZKTB Is Nothing AndAlso colInterElems.colInterYZKTB.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

            '扣梁托
            If arrRule.Contains("不扣梁托") Then
                colInterElems.colInterYZLT = colYZLT
                If Not colInterElems.colInterYZLT Is Nothing AndAlso colInterElems.colInterYZLT.Count > 0 Then
                    IsHaveInterElem = True
                End If
            End If

        End If

        ' This test compares against the cgHeight argument, which is also what gets passed on to
        ' the calculation.
        If zcHeight > cgHeight AndAlso "超高体积" <> CGAreaMethod.mode Then
            '添加长*宽的计算式
            calcResult.formula = "长：" & CTDbl(xVal / 1000) & "+宽" & CTDbl(yVal / 1000) & "）×2" & vbCrLf

            ' The same 2×(x+y)/1000 perimeter as the first routine: x 600 and y 500 give 2.2. It
            ' is written into the caller's calcResult before CalcPoleCGModule1 adds its part.
            calcResult.result = (xVal + yVal) * 2 / 1000

            '计算没有的扣减条件下的超高体积
            Call CalcPoleCGModule1(curEle, cursolid, curFaceArr, True, IsHaveInterElem, cgHeight, mbGirderCondition, CGAddFloorMethod.mode, CGSplitMethod.mode, CGAreaMethod.mode, colInterElems, colTmpLJYParam, countItem, calcResult, characteristic)

        End If
    End Sub
End Class
