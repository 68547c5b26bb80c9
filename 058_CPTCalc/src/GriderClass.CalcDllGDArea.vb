' Computes the side-formwork area of one girder and writes the formula text, numeric result,
' remarks and deduction checks into calcResult. The rule list arrRule decides which neighbouring
' element sets are copied from class members into a GirderModuleInterElem, and which side-face
' flags are set. When the height, board thickness, section or size test passes and a constraining
' set is non-empty for a girder where isAnGirder is False, CalcGirderMould does the work and the
' method returns early. Otherwise helper calls fill the deduction areas in a fixed order, and a
' final formula subtracts them from the gross perimeter-times-length area before the check content
' is collected.
Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''由于两个构件同时执行，所以数据不能重叠，否则会超出最大限额

#Region "总计算"

    ''' <summary>
    ''' 计算梁侧模
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub CalcDllGDArea(listSideFace As List(Of Face), bottom As Face, girderSides As GraphicsBlock(), dtLines As GraphicsBlock(), xs As Integer,
                              isAnGirder As Boolean, zcHeight As Double, zcHeightCondition As Double,
                              plyCondition As Double, crossCondition As Double,
                              arrRule As ArrayList, thickestBoardPly As Double, colParallelGirder As Collection, colParallelGirderParam As Collection,
                              colCrossGirder1 As Collection, colCrossGirder2 As Collection, endCrossGirder As Collection, colEndCrossWall As Collection,
                              colTYTGParam As Collection, colYXParam As Collection, colLJYParam As Collection, ByRef calcResult As CalcResult,
                              countItem As String, zccgHeightCondition As Double, sizeCondition As Boolean)

        ' Holds the intersecting element sets picked by the rules below; it is the single argument
        ' that carries them into CalcGirderMould or GetPolygonGirderIntersectMouldArea2.
        Dim crossElement As New GirderModuleInterElem
        ' Becomes True as soon as any rule-selected set in the column, stair or various joint
        ' groups is non-empty, or a slanted column is found; together with isAnGirder it picks the
        ' early CalcGirderMould path.
        Dim isConstrainDL As Boolean = False
        ' These locals stay Nothing unless a matching rule assigns them, so the helper calls later
        ' receive Nothing for every rule that is absent.
        Dim colYP1, colKQZ1, colGirderCopy, colParallelGirder1, colDefineFloor, colTw, colHJDParam, colTYTGDefine,
            colLJYParam1, colLJY1, colEndCrossWall1 As Collection
        ' Set only by the parallel-girder rule; it later chooses the parallel formula over the
        ' end-crossing one.
        Dim girderFloorIsGathrSideFace As Boolean = False
        ' Set only by the end-crossing rule; it is consulted only when the parallel flag is False,
        ' so the parallel rule wins if both are present.
        Dim girderFloorFace As Boolean = False
        Dim girdeSideFace As Boolean = True
        Dim isSolid As Boolean = False
        ' Collects deduction entries from every helper below and is finally handed to
        ' GetDedectionsCheckContent, so every helper must receive this same instance.
        Dim colDeduction As New Collection
        Dim dlSideFace, twSideFace As Boolean
        dlSideFace = True
        twSideFace = True
        Dim dlIsGathrSideFace, twIsGathrSideFace As Boolean
        dlIsGathrSideFace = True
        twIsGathrSideFace = True

        ' Stays 0 unless the floor-bottom rule copies thickestBoardPly into it, which makes the
        ' board-thickness tests below fail when that rule is absent.
        Dim maxHJD As Double = 0
        '墙与墙间的模板
        Dim QJArea As Double
        QJArea = 0
        '自身侧面面积
        Dim DLCarea As Double
        DLCarea = 0
        '梁板交接处
        Dim HJDArea As Double
        HJDArea = 0
        '墙与柱之间的模板   
        Dim ZJArea As Double
        ZJArea = 0
        Dim YZBarea As Double
        YZBarea = 0
        Dim TCarea As Double
        TCarea = 0
        '与楼板底部间的模板
        Dim bottomArea As Double
        bottomArea = 0
        '相交斜面的面积，需减去侧面积
        Dim parallelLen, crossGirderFace1Area, crossGirderFace2Area, crossGirderFace1Len, LcrossLen As Double
        ' None of these is given a starting value, so they hold the Double default of 0 until a
        ' helper adds to them; any that no called helper writes to drop out of the final formula.
        Dim dlArea, tyLineArea, syLineArea, dlFArea, hschea, dysan As Double

        ' With a Nothing or empty rule list no set is selected and the flags keep their defaults,
        ' so the calculation runs on the girder geometry alone.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            '第四行：与柱子相交
            If arrRule.Contains(CStr(GraphicsConstants.y01)) Then
                colKQZ1 = colKQZ
                crossElement.colInterPole = colKQZ
                '寻找斜柱
                Dim count As Double = 0
                ' Any single slanted column is enough; the count only needs to pass 0 for the
                ' constrained path to be chosen.
                For Each ele As Element In colKQZ
                    '异型柱
                    If TypeOf ele Is FamilyInstance Then
                        ' This curEle is local to the loop body; once the loop ends, curEle again
                        ' names the class member passed to FilterIntersectElement.
                        Dim curEle = TryCast(ele, FamilyInstance)
                        If curEle.IsSlantedColumn Then count += 1
                    End If
                Next
                If count > 0 Then isConstrainDL = True
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y3A)) Then
                ' For most joint-type rules the class-wide set is first narrowed by
                ' FilterIntersectElement to elements meeting the current girder, and only a
                ' non-empty result marks the girder as constrained.
                crossElement.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If crossElement.colInterZM IsNot Nothing AndAlso crossElement.colInterZM.Count > 0 Then isConstrainDL = True
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y4C)) Then
                crossElement.colInterStairs = colStairs
                If crossElement.colInterStairs IsNot Nothing AndAlso crossElement.colInterStairs.Count > 0 Then isConstrainDL = True
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y1DA)) Then
                crossElement.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If crossElement.colInterMTJ IsNot Nothing AndAlso crossElement.colInterMTJ.Count > 0 Then isConstrainDL = True
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y1E4)) OrElse arrRule.Contains(CStr(GraphicsConstants.y1EC)) Then
                crossElement.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If crossElement.colInterDLJC IsNot Nothing AndAlso crossElement.colInterDLJC.Count > 0 Then isConstrainDL = True
            End If

            If arrRule.Contains(CStr(GraphicsConstants.y1F2)) Then
                crossElement.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If crossElement.colInterJSJ IsNot Nothing AndAlso crossElement.colInterJSJ.Count > 0 Then isConstrainDL = True
            End If

            If arrRule.Contains(CStr(GraphicsConstants.y1FE)) Then
                crossElement.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If crossElement.colInterJCL IsNot Nothing AndAlso crossElement.colInterJCL.Count > 0 Then isConstrainDL = True
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y1E0)) OrElse arrRule.Contains(CStr(GraphicsConstants.y1E8)) Then
                crossElement.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If crossElement.colInterTXJC IsNot Nothing AndAlso crossElement.colInterTXJC.Count > 0 Then isConstrainDL = True
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y3AA)) Then
                crossElement.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If crossElement.colInterSBJC IsNot Nothing AndAlso crossElement.colInterSBJC.Count > 0 Then isConstrainDL = True
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y3144)) Then
                ' The wall rules only point colTw and colInterTWall at the shared wall set; they
                ' never set isConstrainDL, so walls by themselves do not trigger the early path.
                colTw = colTwall
                crossElement.colInterTWall = colTwall
                twSideFace = True
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y1044)) OrElse arrRule.Contains(CStr(GraphicsConstants.y31B4)) Then
                colTw = colTwall
                crossElement.colInterTWall = colTwall
                twIsGathrSideFace = True
            End If
            '第五行：与墙相交
            If arrRule.Contains(CStr(GraphicsConstants.y320E)) Then
                colTw = colTwall
                crossElement.colInterTWall = colTwall
                dlSideFace = True
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y3226)) Then
                colTw = colTwall
                crossElement.colInterTWall = colTwall
                dlIsGathrSideFace = True
            End If

            '第六行：与梁相交
            If arrRule.Contains(CStr(GraphicsConstants.y263E)) Then
                ' The plain crossing rule, the parallel rule and the end-crossing rule all write
                ' the same fields, so whichever matches last decides what colInterGirder1 holds;
                ' the end-crossing rule leaves colInterGirder2 untouched.
                crossElement.colInterGirder1 = colCrossGirder1
                crossElement.colInterGirder2 = colCrossGirder2
                colGirderCopy = colGirder
            End If
            '第七行 与楼板底部相交
            If arrRule.Contains(CStr(GraphicsConstants.y2626)) Then
                colDefineFloor = colFloor
                crossElement.colInterBoard = colFloor
                ' The thickness passed in replaces the default 0, feeding the plyCondition
                ' comparison in both area tests.
                maxHJD = thickestBoardPly
            End If
            '梁板交界处
            If arrRule.Contains(CStr(GraphicsConstants.y3090)) Then
                colHJDParam = colHJD
                crossElement.colInterHJD = colHJD
            End If
            '与通筒梁模相交
            If arrRule.Contains(CStr(GraphicsConstants.y3114)) Then
                colTYTGDefine = colTYTGParam
                crossElement.colInterTYTG = colTYTG
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y26B4)) Then
                girdeSideFace = True
            End If
            '平行梁
            If arrRule.Contains(CStr(GraphicsConstants.y3284)) Then
                crossElement.colInterGirder1 = colCrossGirder1
                crossElement.colInterGirder2 = colCrossGirder2
                colGirderCopy = colGirder
                colParallelGirder1 = colParallelGirderParam
                girderFloorIsGathrSideFace = True
            End If
            '端部交梁
            If arrRule.Contains(CStr(GraphicsConstants.y3290)) Then
                crossElement.colInterGirder1 = colCrossGirder1
                colGirderCopy = colGirder
                colParallelGirder1 = colParallelGirderParam
                girderFloorFace = True
            End If
            '平行＋交梁
            If arrRule.Contains(CStr(GraphicsConstants.y329C)) Then
                isSolid = True
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y30C6)) Then
                colEndCrossWall1 = colStairsLanding
                crossElement.colInterStairsLanding = colStairsLanding
            End If
            '与圆形柱子相交
            If arrRule.Contains(CStr(GraphicsConstants.y32A8)) Then
                crossElement.colInterYX = colYX
            End If
            '中的兰角
            If arrRule.Contains(CStr(GraphicsConstants.y2C8A)) Then
                colLJYParam1 = colLJYParam
                colLJY1 = colLJY
                crossElement.colInterLJY = colLJY
            End If
            '与坡相交
            If arrRule.Contains(CStr(GraphicsConstants.y32B8)) Then
                colYP1 = colYP
                crossElement.colInterYP = colYP
            End If
            '与柱子相交
            If arrRule.Contains(CStr(GraphicsConstants.y2B38)) Then
                crossElement.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y2B4A)) Then
                crossElement.colInterYZL = colYZL
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y2B5A)) Then
                ' These two rules both pass crossElement.colInterYZQ as the target, so when both
                ' match, the two source sets go to the same field.
                CopyCollection(colYZQ, crossElement.colInterYZQ)
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y2B62)) Then
                CopyCollection(colYZNEQ, crossElement.colInterYZQ)
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y2B72)) Then
                crossElement.colInterYZB = colYZB
            End If

            ' Like the joint rules above, these three sets mark the girder as constrained only
            ' when they actually contain elements.
            If arrRule.Contains(CStr(GraphicsConstants.y2BE6)) Then
                crossElement.colInterYZYTB = colYZYTB
                If crossElement.colInterYZYTB IsNot Nothing AndAlso crossElement.colInterYZYTB.Count > 0 Then isConstrainDL = True
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y2BF6)) Then
                crossElement.colInterYZKTB = colYZKTB
                If crossElement.colInterYZKTB IsNot Nothing AndAlso crossElement.colInterYZKTB.Count > 0 Then isConstrainDL = True
            End If
            If arrRule.Contains(CStr(GraphicsConstants.y2C06)) Then
                crossElement.colInterYZLT = colYZLT
                If crossElement.colInterYZLT IsNot Nothing AndAlso crossElement.colInterYZLT.Count > 0 Then isConstrainDL = True
            End If
        End If

        ' And binds tighter than OrElse, so this reads: height above zccgHeightCondition, or
        ' height below zcHeightCondition with maxHJD above plyCondition, or height below it with
        ' maxHJD below plyCondition and width*height above crossCondition, or sizeCondition. A
        ' height exactly equal to zcHeightCondition, or maxHJD exactly equal to plyCondition,
        ' passes only through the first or last clause.
        If zcHeight > zccgHeightCondition OrElse zcHeight < zcHeightCondition And maxHJD > plyCondition OrElse zcHeight < zcHeightCondition And maxHJD < plyCondition And width * height > crossCondition OrElse sizeCondition Then
            '与墙柱及梁相交只有这部分
            If isConstrainDL AndAlso Not isAnGirder Then
                If isGirderAmountByHeight Then
                    If zcHeight > PubModule.CGCondition Then
                        calcResult.remark += "实际高度" & CTDbl(zcHeight) & "m,大于3.2m,计算时最小按有梁"
                    End If
                End If

                If girdeSideFace Then
                    ' Dimensions are divided by 1000 for the formula; with width 300, height 600
                    ' and length 5000 the result is (0.3+2*0.6)*5 = 7.5.
                    calcResult.formula = "S=(" & CTDbl(width / 1000) & "+2*" & CTDbl(height / 1000) & ")*" & CTDbl(length / 1000)
                    calcResult.result = ((height / 1000) * 2 + (width / 1000)) * (length / 1000)
                Else
                    ' Without the bottom face the result counts two sides only: with height 600
                    ' and length 5000 it is 2*0.6*5 = 6.0.
                    calcResult.formula = "S=" & CTDbl(height / 1000) & "*" & CTDbl(length / 1000)
                    calcResult.result = 2 * (height / 1000) * (length / 1000)
                End If
                ' CalcGirderMould receives the gross value just written to calcResult and finishes
                ' the calculation, and Exit Sub skips every later step, including the two
                ' check-content calls at the end.
                CalcGirderMould(crossElement, twSideFace, twIsGathrSideFace, dlSideFace, dlIsGathrSideFace, girdeSideFace, isSolid, countItem, calcResult)
                Exit Sub
            Else
                If isGirderAmountByHeight Then
                    If zcHeight > PubModule.CGCondition Then
                        calcResult.remark += "实际高度" & CTDbl(zcHeight) & "m,大于3.2m,计算时最小按有梁"
                    End If
                End If
            End If
            ' halfGirderside, colHJD2, colInterPlyZl and colInterPlyZb start out with no value
            ' here and are passed to the helpers below, which are the only place they can be
            ' filled before the side-area calls read them.
            Dim halfGirderside() As GraphicsBlock = Nothing
            ''底部实际的梁与墙柱的模板计算
            Dim colHJD2, colInterPlyZl, colInterPlyZb, colHJDInter As Collection
            ' Takes the junction parameters chosen by the junction rule and adds to the shared
            ' deduction list; must run before CalcModulePoleWallArea, which receives colHJD2.
            Dim hjdlen As Double = CalcHJDLen1(colHJDParam, halfGirderside, colHJD2, colHJDInter, colDeduction)
            '梁面的侧模
            CalcModulePoleWallArea(curEle, girderSides, girdeSideFace, False, twSideFace, twIsGathrSideFace, dlSideFace, dlIsGathrSideFace,
                                   crossElement.colInterYZL, colKQZ1, colTw, False, PubModule.CGCondition, zcDownHeight, halfGirderside, DLCarea, TCarea, bottomArea, colHJD2, colInterPlyZl,
                                   colInterPlyZb, colDeduction, HJDArea, crossElement.colInterYZQ, YZBarea, crossElement.colInterYZB, ZJArea, QJArea, crossElement.colInterYZZ)

            ''梁与底部楼板相交梁模
            Dim colGirder2DL As New ElementArray
            Dim colgirderBottomParam As New ElementArray
            ' From here on the bottom face is always counted, whatever the rule list said, so the
            ' bottom sub-area step and the later helpers all see True.
            girdeSideFace = True
            Dim colZcIntersect As Collection = Nothing
            Dim tytgLen As Double = 0
            If girderFloorIsGathrSideFace Then
                Dim girderGathrSideFaceParam As Boolean = False
                ' For parallel girders this fills parallelLen, crossGirderFace1Area and
                ' crossGirderFace2Area, and the intersections it returns are added to the three
                ' collections so the side-area steps below subtract them as well.
                GetCrossGirderLengthArea2017_New(curEle, girderSides, girdeSideFace, girderGathrSideFaceParam, halfGirderside, colInterPlyZl, colInterPlyZb, colGirderCopy, parallelLen, crossGirderFace1Area, tytgLen, colZcIntersect, crossGirderFace2Area, 0, colDeduction)
                AddParam(colHJD2, colZcIntersect)
                AddParam(colInterPlyZl, colZcIntersect)
                AddParam(colInterPlyZb, colZcIntersect)
            End If

            ''梁方向通长筒模
            Dim LcrossArea As Double = 0
            ''交与的面积
            Dim MxArea As Double = 0
            Dim endGirderLen As Double = 0
            If Not girderFloorIsGathrSideFace Then
                If girderFloorFace Then
                    Dim endGirderparam As Collection = Nothing
                    ' End crossings give lengths instead: crossGirderFace1Len and LcrossLen are
                    ' later taken off the girder length, and SubEndPointGirder adjusts them for
                    ' the girder ends before the intersections are added to the collections.
                    GetCrossGirderLength(colGirderCopy, girderSides, girdeSideFace, colInterPlyZl, colInterPlyZb, halfGirderside, crossGirderFace1Len, LcrossLen, colGirder2DL, colgirderBottomParam, colZcIntersect, LcrossArea, MxArea, endGirderparam, colDeduction)
                    SubEndPointGirder(curEle, halfGirderside, colGirder2DL, colgirderBottomParam, LcrossLen, crossGirderFace1Len, endGirderLen, colZcIntersect, endGirderparam, colDeduction)
                    AddParam(colHJD2, colZcIntersect)
                    AddParam(colInterPlyZl, colZcIntersect)
                    AddParam(colInterPlyZb, colZcIntersect)
                End If
            End If

            Dim girderSideFaceArea As Double = 0
            ' Side 0 is paired with colInterPlyZl and side 1 with colInterPlyZb;
            ' girderSideFaceArea, tyLineArea, syLineArea, dlFArea and hschea are passed to both
            ' calls.
            If girderSides IsNot Nothing Then
                ''梁侧面面积
                dlArea += GetGirderSideSubModule(curEle, girderSides(0), xs, colDefineFloor, colEndCrossWall1, colParallelGirder, colParallelGirder1, colInterPlyZl, colTYTGDefine, Nothing, colLJYParam1, colYP1, False, girderSideFaceArea, tyLineArea, syLineArea, 0, dlFArea, hschea, colDeduction)
                dlArea += GetGirderSideSubModule(curEle, girderSides(1), xs, colDefineFloor, colEndCrossWall1, colParallelGirder, colParallelGirder1, colInterPlyZb, colTYTGDefine, Nothing, colLJYParam1, colYP1, False, girderSideFaceArea, tyLineArea, syLineArea, 0, dlFArea, hschea, colDeduction)
            End If
            If girdeSideFace Then
                ' Because girdeSideFace was forced True above, this bottom sub-area step runs on
                ' every path that reaches it.
                dlFArea += GetGirderBottomSubArea(colLJY1, colHJD2, colDefineFloor, colParallelGirder1, colParallelGirder1, girderSideFaceArea, dlArea, colDeduction)
            End If
            ' The side-face area found above is added to crossGirderFace1Area, which the parallel
            ' formula subtracts, and to MxArea.
            crossGirderFace1Area += girderSideFaceArea
            MxArea += girderSideFaceArea

            ' For the solid case dysan is reset to 0 and then filled by
            ' GetPolygonGirderIntersectMouldArea2; the final formulas add it back rather than
            ' subtract it.
            If isSolid Then
                dysan = 0
                Dim TYpolyLidth As Double = 0
                Dim TYpolygonLen As Double = 0
                Dim TYpolygonList1 As Collection = Nothing
                Dim TYpolyBottomFace As Face = Nothing
                Dim bxyMbLen As Double = 0
                Dim girderMbArea As Double = 0
                Dim listsideFace3 As New List(Of Face)
                Dim colZCIntersect3 As New Collection
                ' Reads the polygon bottom face and the polygon list of the girder, which the
                ' intersect-area call right after needs as input.
                GetPolygonGirderMBLength(PubModule.m_app, curEle, TYpolyLidth, 0, TYpolygonLen, TYpolygonList1, TYpolyBottomFace, bxyMbLen, girderMbArea, listSideFace, listsideFace3)

                Dim jczylj As Boolean = False
                GetPolygonGirderIntersectMouldArea2(curEle, twSideFace, twIsGathrSideFace, dlSideFace, dlIsGathrSideFace, isSolid, TYpolygonList1, crossElement, girdeSideFace, TYpolyBottomFace, dysan, colDeduction, countItem, jczylj)
            End If
        End If

        ' This runs even when the main area test above failed, so the deduction variables can
        ' still be 0 here; the result is only overwritten when its own condition holds, and
        ' otherwise calcResult keeps its earlier value.
        If girderFloorIsGathrSideFace Then
            If Not isAnGirder AndAlso (zcHeight > zcHeightCondition OrElse maxHJD > plyCondition OrElse width * height > crossCondition OrElse sizeCondition) Then
                calcResult.formula = "S=(" & CTDbl(width / 1000) & "+2*" & CTDbl(height / 1000) & ")*(" & CTDbl(length / 1000) & "-" & CTDbl(parallelLen / 1000) _
                    & ")-" & CTDbl(crossGirderFace1Area / 1000 / 1000) & "-" & CTDbl(QJArea / 1000 / 1000) & "-" & CTDbl(DLCarea / 1000 / 1000) _
                    & "-" & CTDbl(HJDArea / 1000 / 1000) & "-" & CTDbl(ZJArea / 1000 / 1000) & "-" & CTDbl(YZBarea / 1000 / 1000) _
                    & "-" & CTDbl(TCarea / 1000 / 1000) & "-" & CTDbl(bottomArea / 1000 / 1000) & "-" & CTDbl(dlArea / 1000 / 1000) _
                    & "-" & CTDbl(tyLineArea / 1000 / 1000) & "-" & CTDbl(syLineArea / 1000 / 1000) & "-" & CTDbl(hschea / 1000 / 1000) _
                    & "-" & CTDbl(dlFArea / 1000 / 1000) & "+" & CTDbl(crossGirderFace2Area / 1000 / 1000) & "+" & CTDbl(dysan / 1000 / 1000)
                ' Areas are divided by 1000 twice; with width 300, height 600, length 5000,
                ' parallelLen 1000 and only QJArea = 500000, the result is (1500*4000 -
                ' 500000)/1e6 = 5.5.
                calcResult.result = ((width + 2 * height) * (length - parallelLen) + crossGirderFace2Area + dysan - QJArea - DLCarea - HJDArea - ZJArea - YZBarea - crossGirderFace1Area - TCarea - bottomArea - dlArea - tyLineArea - syLineArea - hschea - dlFArea) / 1000 / 1000
            End If
        ElseIf Not isAnGirder Then
            ' The test here is narrower than the parallel one: only the height or sizeCondition
            ' can trigger it, not board thickness or section size.
            If zcHeight > zcHeightCondition OrElse sizeCondition Then
                calcResult.formula = "S=(" & CTDbl(width / 1000) & "+2*" & CTDbl(height / 1000) & ")*(" & CTDbl(length / 1000) & "-" & CTDbl(crossGirderFace1Len / 1000) _
                    & "-" & CTDbl(LcrossLen / 1000) & ")-" & CTDbl(QJArea / 1000 / 1000) & "-" & CTDbl(DLCarea / 1000 / 1000) _
                    & "-" & CTDbl(HJDArea / 1000 / 1000) & "-" & CTDbl(ZJArea / 1000 / 1000) & "-" & CTDbl(YZBarea / 1000 / 1000) _
                    & "-" & CTDbl(TCarea / 1000 / 1000) & "-" & CTDbl(bottomArea / 1000 / 1000) & "-" & CTDbl(dlArea / 1000 / 1000) _
                    & "-" & CTDbl(tyLineArea / 1000 / 1000) & "-" & CTDbl(syLineArea / 1000 / 1000) & "-" & CTDbl(hschea / 1000 / 1000) _
                    & "-" & CTDbl(dlFArea / 1000 / 1000) & "+" & CTDbl(dysan / 1000 / 1000)
                ' Both crossing lengths are taken off the length: with width 300, height 600,
                ' length 5000, crossGirderFace1Len 400, LcrossLen 600 and no deductions, the
                ' result is 1500*4000/1e6 = 6.0.
                calcResult.result = ((width + 2 * height) * (length - crossGirderFace1Len - LcrossLen) + dysan - QJArea - DLCarea - HJDArea - ZJArea - YZBarea - TCarea - bottomArea - dlArea - tyLineArea - syLineArea - hschea - dlFArea) / 1000 / 1000
            End If
        End If
        ' Turns the collected deductions into check content on calcResult; it is reached on every
        ' path except the early CalcGirderMould exit.
        GetDedectionsCheckContent(listSideFace, colDeduction, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        Dim checkFace As Face = Nothing
        ' checkFace is passed as Nothing and isSolid tells the side-face check which kind of
        ' girder it is dealing with.
        GetSideFaceCheckContent(False, isSolid, checkFace, calcResult)
    End Sub

#End Region

End Class
