' Computes the formwork area of one girder when its support height, slab thickness, cross-section
' or size flag calls for a separate item, and writes a formula string, a numeric result, a remark
' and a characteristic into calcResult. The rule names in arrRule decide which surrounding element
' collections are attached to a GirderModuleInterElem and which flags are raised, and those
' collections then feed a chain of deduction helpers. If a rule marks the girder as touching a
' parent loop, CalcGirderMould does the work and the method returns early. Otherwise, side,
' bottom, end and intersection deductions are taken from a gross (width + 2*height) * length area,
' and colInterParentLoopTmp is handed from helper to helper until the closing deduction check.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ElevationLib
Imports NPOI
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports Func.Logical
Imports Func.Prompt
Imports CptLib
Imports CadLib
Imports RevitLib
Imports RevitGeometryLib

Imports CPTCalc.PubModule
Imports CPTCalc.Zongmao

Partial Public Class GriderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' The results are written into calcResult, which is passed ByRef. When girderSides is not
    ''' Nothing it must hold at least two blocks, because entries 0 and 1 are read further down.
    ''' </summary>
    Private Sub CalcDllGDCGArea(listSideFace As List(Of Face), bottom As Face, girderSides() As GraphicsBlock, dtLines() As GraphicsBlock, xs As Integer, isAnGirder As Boolean, _
                                    zcHeight As Double, zcHeightCondition As Double, plyCondition As Double, crossCondition As Double, arrRule As ArrayList, thickestBoardPly As Double, _
                                    colParallelGirder As Collection, colParallelGirderParam As Collection, _
                                    colCrossGirder1 As Collection, colCrossGirder2 As Collection, endCrossGirder As Collection, _
                                    colEndCrossWall As Collection, colTYTGParam As Collection, colYXParam As Collection, _
                                    colLJYParam As Collection, _
                                    cgSplitMethod As CalcMethod, cgAddFloorMethod As CalcMethod, ByRef calcResult As CalcResult, countItem As String, zccgHeightCondition As Double, sizeCondition As Boolean, characteristic As String)
        ' Carries the rule-selected collections to the helpers that take the whole object
        ' (CalcGirderMould and GetPolygonGirderIntersectMouldArea2), while the local colInter*
        ' variables feed the helpers that take separate arguments.
        Dim girderInterInfo As New GirderModuleInterElem
        ' A single instance is shared by CalcHJDLen1, CalcModulePoleWallArea, the cross-girder
        ' helpers, the side and bottom helpers and the final deduction check, so all of them work
        ' on the same collection.
        Dim colInterParentLoopTmp As New Collection
        ' Becomes True when a rule finds slanted columns in colKQZ or a non-empty intersecting
        ' collection, and it then routes the calculation to the early CalcGirderMould path.
        Dim iscontainInterParentLoop As Boolean = False
        Dim colInterParentLoop As Collection = Nothing
        Dim colInterPole As Collection = Nothing
        Dim colInterColumn As Collection = Nothing
        Dim colInterGirderParam As Collection = Nothing
        Dim colInterBoard As Collection = Nothing
        Dim colInterTWall As Collection = Nothing
        Dim colInterHJD As Collection = Nothing
        Dim colInterTYTG As Collection = Nothing
        Dim colInterLJYParam As Collection = Nothing
        Dim colInterLJY As Collection = Nothing
        Dim colInterStairsLanding As Collection = Nothing

        ' The flags stay at these values when arrRule is Nothing or empty. In that case plyHor2
        ' also stays 0, which affects the thickness tests further down.
        Dim iscontainParallelGirder As Boolean = False
        Dim iscontainAdditiveGirder As Boolean = False
        Dim isCrossSide As Boolean = True
        Dim iscontainPolygonGirder As Boolean = False
        Dim isCrossTwall As Boolean = True
        Dim isTwall4 As Boolean = True
        Dim isYXQ As Boolean = True
        Dim isYZMB As Boolean = True
        Dim plyHor2 As Double = 0
        Dim girderLength As Double, singleGirderMouldArea As Double, girderArea As Double, girderSideArea As Double
        Dim territory1Len As Double, territory2Len As Double
        Dim girderSideMouldArea As Double, girderBtmSize As Double, girderBottomArea As Double, girderSideOtherArea As Double
        Dim polygonMouldArea As Double
        ' Each rule name found in arrRule switches on one kind of neighbour. Rules not listed here
        ' are ignored, and because the checks do not depend on one another, the order of names in
        ' arrRule does not matter.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("柱-木模金属立柱") Then
                colInterPole = colKQZ
                girderInterInfo.colInterPole = colKQZ
                ' Only FamilyInstance items whose IsSlantedColumn is True are counted. colKQZ is
                ' still attached in full even when the count is zero, and only a count above zero
                ' sets the parent-loop flag.
                Dim poleMouldCount As Double = 0
                For Each inter As Element In colKQZ
                    If TypeOf inter Is FamilyInstance AndAlso CType(inter, FamilyInstance).IsSlantedColumn Then
                        poleMouldCount += 1
                    End If
                Next
                If poleMouldCount > 0 Then
                    iscontainInterParentLoop = True
                End If
            End If
            If arrRule.Contains("柱-对拉螺栓底座") Then
                ' Unlike the rules that assign a collection whole, this one is filtered against
                ' curEle, and the flag is raised only when that filtered result is non-empty. The
                ' later FilterIntersectElement rules follow the same pattern.
                girderInterInfo.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If girderInterInfo.colInterZM IsNot Nothing AndAlso girderInterInfo.colInterZM.Count > 0 Then
                    iscontainInterParentLoop = True
                End If
            End If
            If arrRule.Contains("楼梯") Then
                girderInterInfo.colInterStairs = colStairs
                If girderInterInfo.colInterStairs IsNot Nothing AndAlso girderInterInfo.colInterStairs.Count > 0 Then
                    iscontainInterParentLoop = True
                End If
            End If
            ' The four wall-related rules all store the same colTwall, so any one of them is
            ' enough to make walls available to the pole/wall and mould helpers.
            If arrRule.Contains("对拉墙") Then
                colInterTWall = colTwall
                girderInterInfo.colInterTWall = colTwall
                isCrossTwall = True
            End If
            If arrRule.Contains("T墙负公差") OrElse arrRule.Contains("T墙负公差-附加") Then
                colInterTWall = colTwall
                girderInterInfo.colInterTWall = colTwall
                isTwall4 = True
            End If
            If arrRule.Contains("异型墙") Then
                colInterTWall = colTwall
                girderInterInfo.colInterTWall = colTwall
                isYXQ = True
            End If
            If arrRule.Contains("圆柱模板") Then
                colInterTWall = colTwall
                girderInterInfo.colInterTWall = colTwall
                isYZMB = True
            End If
            ' Shares its assignments with the parallel-girder rule below. The additive rule sets
            ' colInterGirder1 but not colInterGirder2.
            If arrRule.Contains("梁-相交") Then
                girderInterInfo.colInterGirder1 = colCrossGirder1
                girderInterInfo.colInterGirder2 = colCrossGirder2
                colInterColumn = colGirder
            End If
            ' plyHor2 takes the thickest slab ply only under this rule, and that value is what the
            ' height and thickness tests below compare against plyCondition.
            If arrRule.Contains("板-底模") Then
                colInterBoard = colFloor
                girderInterInfo.colInterBoard = colFloor
                plyHor2 = thickestBoardPly
            End If
            If arrRule.Contains("横挡板") Then
                colInterHJD = colHJD
                girderInterInfo.colInterHJD = colHJD
            End If
            If arrRule.Contains("梁-通长挂钩") Then
                colInterTYTG = colTYTGParam
                girderInterInfo.colInterTYTG = colTYTG
            End If
            ' The same rule name also triggers the colTXJC filter further down, so it can raise
            ' the parent-loop flag as well.
            If arrRule.Contains("对拉螺栓眼") Then
                isCrossSide = True
            End If
            ' The parallel rule takes priority later: when it is set, the additive rule's
            ' cross-girder path is skipped and the final formula uses girderLength and girderArea.
            If arrRule.Contains("梁-平行梁调整的面积计算") Then
                girderInterInfo.colInterGirder1 = colCrossGirder1
                girderInterInfo.colInterGirder2 = colCrossGirder2
                colInterColumn = colGirder
                colInterGirderParam = colParallelGirderParam
                iscontainParallelGirder = True
            End If
            If arrRule.Contains("梁-平行梁附加调整的面积计算") Then
                girderInterInfo.colInterGirder1 = colCrossGirder1
                colInterColumn = colGirder
                colInterGirderParam = colParallelGirderParam
                iscontainAdditiveGirder = True
            End If
            If arrRule.Contains("梁-垂直于梁两侧侧面积计算") Then
                iscontainPolygonGirder = True
            End If
            If arrRule.Contains("楼梯休息平台") Then
                colInterStairsLanding = colStairsLanding
                girderInterInfo.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains("异型柱-圆柱模板") Then
                girderInterInfo.colInterYX = colYX
            End If
            If arrRule.Contains("梁-搂空洞加强竹胶板") Then
                colInterLJYParam = colLJYParam
                colInterLJY = colLJY
                girderInterInfo.colInterLJY = colLJY
            End If

            If arrRule.Contains("异型柱-圆弧板") Then
                colInterParentLoop = colYP
                girderInterInfo.colInterYP = colYP
            End If
            If arrRule.Contains("异型柱-正职面") Then
                girderInterInfo.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("异型柱-侧模面") Then
                girderInterInfo.colInterYZL = colYZL
            End If
            ' Both this rule and the next copy into the same colInterYZQ target.
            If arrRule.Contains("异型柱-切面") Then
                CopyCollection(colYZQ, girderInterInfo.colInterYZQ)
            End If
            If arrRule.Contains("异型柱-掐头圆弧") Then
                CopyCollection(colYZNEQ, girderInterInfo.colInterYZQ)
            End If
            If arrRule.Contains("异型柱-边模") Then
                girderInterInfo.colInterYZB = colYZB
            End If
            If arrRule.Contains("异型柱-阳台面") Then
                girderInterInfo.colInterYZYTB = colYZYTB
                If girderInterInfo.colInterYZYTB IsNot Nothing AndAlso girderInterInfo.colInterYZYTB.Count > 0 Then
                    iscontainInterParentLoop = True
                End If
            End If
            If arrRule.Contains("异型柱-空调板") Then
                girderInterInfo.colInterYZKTB = colYZKTB
                If girderInterInfo.colInterYZKTB IsNot Nothing AndAlso girderInterInfo.colInterYZKTB.Count > 0 Then
                    iscontainInterParentLoop = True
                End If
            End If

            If arrRule.Contains("墙-塑芯模板") Then
                girderInterInfo.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If girderInterInfo.colInterMTJ IsNot Nothing AndAlso girderInterInfo.colInterMTJ.Count > 0 Then
                    iscontainInterParentLoop = True
                End If
            End If
            If arrRule.Contains("墙-顶支撑加强竹胶板") OrElse arrRule.Contains("墙-堵砾石层") Then
                girderInterInfo.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If girderInterInfo.colInterDLJC IsNot Nothing AndAlso girderInterInfo.colInterDLJC.Count > 0 Then
                    iscontainInterParentLoop = True
                End If
            End If

            If arrRule.Contains("砼加强坚式背楞") Then
                girderInterInfo.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If girderInterInfo.colInterJSJ IsNot Nothing AndAlso girderInterInfo.colInterJSJ.Count > 0 Then
                    iscontainInterParentLoop = True
                End If
            End If
            If arrRule.Contains("柱-加强竖肋") Then
                girderInterInfo.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If girderInterInfo.colInterJCL IsNot Nothing AndAlso girderInterInfo.colInterJCL.Count > 0 Then
                    iscontainInterParentLoop = True
                End If
            End If
            If arrRule.Contains("通用-加强横肋") OrElse arrRule.Contains("对拉螺栓眼") Then
                girderInterInfo.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If girderInterInfo.colInterTXJC IsNot Nothing AndAlso girderInterInfo.colInterTXJC.Count > 0 Then
                    iscontainInterParentLoop = True
                End If
            End If
            If arrRule.Contains("上部结构-加强竖肋") Then
                girderInterInfo.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If girderInterInfo.colInterSBJC IsNot Nothing AndAlso girderInterInfo.colInterSBJC.Count > 0 Then
                    iscontainInterParentLoop = True
                End If
            End If
            If arrRule.Contains("异型柱-轮廓线") Then
                girderInterInfo.colInterYZLT = colYZLT
                If girderInterInfo.colInterYZLT IsNot Nothing AndAlso girderInterInfo.colInterYZLT.Count > 0 Then
                    iscontainInterParentLoop = True
                End If
            End If
        End If
        ' These areas start at zero and are passed to CalcModulePoleWallArea. All seven are
        ' subtracted in the final formulas, so any that stay at zero deduct nothing.
        Dim areaIntersectLZ As Double = 0
        Dim areaIntersectLZ2 As Double = 0
        Dim areaIntersectLZ3 As Double = 0
        Dim areaIntersectLZ4 As Double = 0
        Dim areaIntersectLZ5 As Double = 0
        Dim areaIntersectLZ6 As Double = 0
        Dim areaIntersectLZ7 As Double = 0
        Dim zjcCount As Integer = 0
        ' The area is computed when any of these holds: zcHeight exceeds zccgHeightCondition;
        ' zcHeight is below zcHeightCondition and plyHor2 is above plyCondition; zcHeight is below
        ' zcHeightCondition, plyHor2 is below plyCondition and width*height exceeds
        ' crossCondition; or sizeCondition is set. Equal values pass none of the strict
        ' comparisons. For example, zcHeight 4000 against a zccgHeightCondition of 3600 enters on
        ' the first test.
        If zcHeight > zccgHeightCondition OrElse (zcHeight < zcHeightCondition And plyHor2 > plyCondition) OrElse (zcHeight < zcHeightCondition And plyHor2 < plyCondition And width * height > crossCondition) OrElse sizeCondition Then
            ' isAnGirder blocks this shortcut even when parent-loop neighbours were found, and
            ' such girders go through the deduction chain instead.
            If iscontainInterParentLoop AndAlso Not isAnGirder Then
                If isGirderAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                    calcResult.remark &= "，梁高度" & CTDbl(zcHeight) & "超出圈梁高度"
                End If
                '将添加层数的描述文字加到calcResult.remark中
                If ZJCCondition > 0 Then
                    ' zjcCount is passed into GetAddfloor, and the same variable later multiplies
                    ' the result. If ZJCCondition is not positive this call is skipped and
                    ' zjcCount stays 0.
                    calcResult.remark &= GetAddfloor(zcHeight, PubModule.CGCondition, PubModule.ZJCCondition, cgAddFloorMethod.mode, zjcCount) & "层，"
                    calcResult.characteristic = characteristic & ",增加." & zjcCount & ",层"
                End If
                If isCrossSide Then
                    ' The gross value covers the bottom plus two sides: width 300, height 600 and
                    ' length 5000 give (0.3+0.6*2)*5 = 7.5. Each length is divided by 1000 before
                    ' the multiplication.
                    calcResult.formula = "(" & CTDbl(width / 1000) & "+" & CTDbl(height / 1000) & "*2)*" & CTDbl(length / 1000)
                    calcResult.result = (2 * (height / 1000) + width / 1000) * (length / 1000)
                Else
                    calcResult.formula = "2*" & CTDbl(height / 1000) & "*" & CTDbl(length / 1000)
                    calcResult.result = 2 * (height / 1000) * (length / 1000)
                End If


                ' Runs after the gross formula and result are set and before the floor
                ' multiplication, so whatever it does to calcResult is scaled by zjcCount as well.
                CalcGirderMould(girderInterInfo, isCrossTwall, isTwall4, isYXQ, isYZMB, isCrossSide, iscontainPolygonGirder, countItem, calcResult)
                ' Mode "0" multiplies by the floor count. For example, 7.5 with zjcCount 2 gives
                ' 15, and a zjcCount of 0 gives 0.
                If cgSplitMethod.mode = "0" Then
                    calcResult.formula = "(" & calcResult.formula & ")*" & zjcCount
                    calcResult.result *= zjcCount
                End If
                ' This return also skips the two check calls at the end of the method.
                Exit Sub
            Else
                ' Unlike the branch above, this remark depends only on isGirderAmountByHeight and
                ' not on comparing zcHeight with CGCondition.
                If isGirderAmountByHeight Then
                    calcResult.remark &= "，梁高度" & CTDbl(zcHeight) & "超出圈梁高度"
                End If

                Dim hjd1len As Double
                Dim arrHJD() As GraphicsBlock = Nothing
                Dim colInterGirderMould As Collection = Nothing
                Dim colInterParentMould As Collection = Nothing
                Dim colInterColumnMould As Collection = Nothing
                Dim colInterHJD2 As Collection = Nothing
                ' arrHJD and the mould collections start as Nothing and are passed on to every
                ' later deduction helper, so this call has to come first. The value it returns in
                ' hjd1len is not used again.
                hjd1len = CalcHJDLen1(colInterHJD, arrHJD, colInterGirderMould, colInterHJD2, colInterParentLoopTmp)
                ' The areaIntersectLZ variables given to this call are the ones subtracted in the
                ' final formulas. The false arguments and CGCondition/zcDownHeight fix how wall
                ' and pole intersections are measured for this girder.
                CalcModulePoleWallArea(curEle, girderSides, isCrossSide, False, isCrossTwall, isTwall4, isYXQ, isYZMB, girderInterInfo.colInterYZL, colInterPole, _
                                        colInterTWall, False, CGCondition, zcDownHeight, arrHJD, areaIntersectLZ, areaIntersectLZ3, areaIntersectLZ4, _
                                        colInterGirderMould, colInterParentMould, colInterColumnMould, colInterParentLoopTmp, areaIntersectLZ2, girderInterInfo.colInterYZQ, _
                                        areaIntersectLZ5, girderInterInfo.colInterYZB, areaIntersectLZ6, _
                                        areaIntersectLZ7, girderInterInfo.colInterYZZ)
                ' Reset so that every later helper sees isCrossSide as True, whatever value
                ' CalcModulePoleWallArea left behind.
                isCrossSide = True
                Dim subColInterGirder As Collection = Nothing
                If iscontainParallelGirder Then
                    Dim girderSideWidthAdd As Boolean = False
                    Dim plyHor As Double
                    ' girderLength, singleGirderMouldArea and girderArea come from here and are
                    ' used only by the parallel-girder formula. subColInterGirder is then merged
                    ' into the three mould collections so the side helpers see those girders.
                    GetCrossGirderLengthArea2017_New(curEle, girderSides, isCrossSide, girderSideWidthAdd, arrHJD, colInterParentMould, colInterColumnMould, colInterColumn, girderLength, singleGirderMouldArea, plyHor, subColInterGirder, girderArea, 0, colInterParentLoopTmp)
                    AddParam(colInterGirderMould, subColInterGirder)
                    AddParam(colInterParentMould, subColInterGirder)
                    AddParam(colInterColumnMould, subColInterGirder)
                End If
                Dim colCrossGirderArea As Double
                ' The additive path runs only when the parallel rule is absent. It yields
                ' territory1Len and territory2Len, which the non-parallel formula subtracts from
                ' length.
                If Not iscontainParallelGirder Then
                    If iscontainAdditiveGirder Then
                        Dim arrparent As New ElementArray
                        Dim arrcolumn As New ElementArray
                        Dim colCrossGirderWidth As Collection = Nothing
                        Dim girderLength2 As Double
                        Dim endPointArea As Double
                        GetCrossGirderLength(colInterColumn, girderSides, isCrossSide, colInterParentMould, colInterColumnMould, arrHJD, territory1Len, territory2Len, arrparent, arrcolumn, subColInterGirder, girderLength2, colCrossGirderArea, colCrossGirderWidth, colInterParentLoopTmp)
                        ' Runs after GetCrossGirderLength because it uses the arrparent, arrcolumn
                        ' and territory lengths that call produced. It shares subColInterGirder
                        ' with that call before the merge below.
                        SubEndPointGirder(curEle, arrHJD, arrparent, arrcolumn, territory2Len, territory1Len, endPointArea, subColInterGirder, colCrossGirderWidth, colInterParentLoopTmp)

                        AddParam(colInterGirderMould, subColInterGirder)
                        AddParam(colInterParentMould, subColInterGirder)
                        AddParam(colInterColumnMould, subColInterGirder)

                    End If
                End If
                Dim poleMouldArea As Double = 0
                If girderSides IsNot Nothing Then
                    ' Side 0 is checked against the parent moulds and side 1 against the column
                    ' moulds. Both calls add to girderSideArea and share the same poleMouldArea,
                    ' girderSideMouldArea, girderBtmSize, girderBottomArea and girderSideOtherArea
                    ' variables.
                    girderSideArea += GetGirderSideSubModule(curEle, girderSides(0), xs, colInterBoard, colInterStairsLanding, colParallelGirder, colInterGirderParam, colInterParentMould, colInterTYTG, Nothing, colInterLJYParam, colInterParentLoop, False, poleMouldArea, girderSideMouldArea, girderBtmSize, 0, girderBottomArea, girderSideOtherArea, colInterParentLoopTmp)

                    girderSideArea += GetGirderSideSubModule(curEle, girderSides(1), xs, colInterBoard, colInterStairsLanding, colParallelGirder, colInterGirderParam, colInterColumnMould, colInterTYTG, Nothing, colInterLJYParam, colInterParentLoop, False, poleMouldArea, girderSideMouldArea, girderBtmSize, 0, girderBottomArea, girderSideOtherArea, colInterParentLoopTmp)
                End If
                If isCrossSide Then
                    ' Receives girderSideArea after both sides are added, so the bottom deduction
                    ' comes after the side deductions.
                    girderBottomArea += GetGirderBottomSubArea(colInterLJY, colInterGirderMould, colInterBoard, colInterGirderParam, colInterGirderParam, poleMouldArea, girderSideArea, colInterParentLoopTmp)
                End If
                ' poleMouldArea is added to singleGirderMouldArea, which only the parallel-girder
                ' formula subtracts.
                singleGirderMouldArea += poleMouldArea
                colCrossGirderArea += poleMouldArea

                If iscontainPolygonGirder Then
                    ' polygonMouldArea is cleared here and is added, not subtracted, in both final
                    ' formulas.
                    polygonMouldArea = 0
                    Dim polygonLength As Double = 0 : Dim polygonWidth As Double = 0 : Dim colPolygonInter As Collection = Nothing : Dim polygonBottomFace As Face = Nothing
                    Dim polygonHeight As Double = 0 : Dim polygonAngle As Double = 0
                    Dim polygonOtherFaces As New List(Of Face)
                    ' Gives back the polygon bottom face and intersecting elements that the next
                    ' call turns into polygonMouldArea, so the two calls must stay in this order.
                    GetPolygonGirderMBLength(PubModule.m_app, curEle, polygonLength, 0, polygonWidth, colPolygonInter, polygonBottomFace, polygonHeight, polygonAngle, listSideFace, polygonOtherFaces)
                    Dim isPolygonDeducted As Boolean = False
                    GetPolygonGirderIntersectMouldArea2(curEle, isCrossTwall, isTwall4, isYXQ, isYZMB, iscontainPolygonGirder, colPolygonInter, girderInterInfo, isCrossSide, polygonBottomFace, polygonMouldArea, colInterParentLoopTmp, countItem, isPolygonDeducted)
                End If
            End If
        End If

        ' If neither branch below applies, calcResult keeps whatever formula and result it had on
        ' entry. Lengths and areas that were never computed because the test above failed are
        ' still 0.
        If iscontainParallelGirder Then
            ' Clear height here is UpHeight minus zcDownHeight minus the slab ply, compared
            ' against zccgHeightCondition.
            If Not isAnGirder AndAlso UpHeight - zcDownHeight - plyHor2 > zccgHeightCondition Then
                calcResult.remark &= GetAddfloor(zcHeight, zccgHeightCondition, PubModule.ZJCCondition, cgAddFloorMethod.mode, zjcCount) & "层，"
                calcResult.characteristic = characteristic & ",增加." & zjcCount & ",层"
                ' This gate differs from the one at the top: it ORs the conditions without
                ' requiring zcHeight to be below zcHeightCondition.
                If zcHeight > zcHeightCondition OrElse plyHor2 > plyCondition OrElse (width * height > crossCondition) OrElse sizeCondition Then
                    calcResult.formula = "((" & CTDbl(width / 1000) & "+" & CTDbl(height / 1000) & "*2)*(" & CTDbl(length / 1000) & "-" & CTDbl(girderLength / 1000) & ")+" & CTDbl(girderArea / 1000 / 1000) & "-" &
                        CTDbl(girderSideArea / 1000 / 1000) & "-" & CTDbl(areaIntersectLZ7 / 1000 / 1000) & "-" & CTDbl(areaIntersectLZ / 1000 / 1000) & "-" & CTDbl(areaIntersectLZ2 / 1000 / 1000) & "-" & CTDbl(areaIntersectLZ6 / 1000 / 1000) & "-" &
                        CTDbl(areaIntersectLZ5 / 1000 / 1000) & "-" & CTDbl(areaIntersectLZ3 / 1000 / 1000) & "-" & CTDbl(areaIntersectLZ4 / 1000 / 1000) & "-" & CTDbl(girderSideMouldArea / 1000 / 1000) & "-" & CTDbl(girderBtmSize / 1000 / 1000) & "-" &
                        CTDbl(girderSideOtherArea / 1000 / 1000) & "-" & CTDbl(girderBottomArea / 1000 / 1000) & "-" & CTDbl(singleGirderMouldArea / 1000 / 1000) & ")/1000/1000+" & CTDbl(polygonMouldArea / 1000 / 1000)

                    ' Example: width 300, height 600, length 5000, girderLength 1000, girderArea
                    ' 200000 and no deductions give (1500*4000+200000)/1000/1000 = 6.2.
                    calcResult.result = ((width + 2 * height) * (length - girderLength) + girderArea + polygonMouldArea - areaIntersectLZ7 - areaIntersectLZ - areaIntersectLZ2 - areaIntersectLZ6 - areaIntersectLZ5 - singleGirderMouldArea - areaIntersectLZ3 - areaIntersectLZ4 - girderSideArea - girderSideMouldArea - girderBtmSize - girderSideOtherArea - girderBottomArea) / 1000 / 1000
                    ' Same floor multiplication as the early path; zjcCount comes from the
                    ' GetAddfloor call just above.
                    If cgSplitMethod.mode = "0" Then
                        calcResult.formula = "(" & calcResult.formula & ")*" & zjcCount
                        calcResult.result *= zjcCount
                    End If
                End If
            End If
        ElseIf Not isAnGirder AndAlso zcHeight > zccgHeightCondition Then
            calcResult.remark &= GetAddfloor(zcHeight, zccgHeightCondition, PubModule.ZJCCondition, cgAddFloorMethod.mode, zjcCount) & "层，"
            calcResult.characteristic = characteristic & ",增加." & zjcCount & ",层"
            ' This gate tests the clear height against zcHeightCondition, while the one above uses
            ' zccgHeightCondition.
            If UpHeight - zcDownHeight - plyHor2 > zcHeightCondition OrElse plyHor2 > plyCondition OrElse (width * height > crossCondition) OrElse sizeCondition Then
                calcResult.formula = "((" & CTDbl(width / 1000) & "+" & CTDbl(height / 1000) & "*2)*(" & CTDbl(length / 1000) & "-" & CTDbl(territory1Len / 1000) & "-" & CTDbl(territory2Len / 1000) & ")+" &
                    CTDbl(areaIntersectLZ7 / 1000 / 1000) & "-" & CTDbl(areaIntersectLZ / 1000 / 1000) & "-" & CTDbl(areaIntersectLZ2 / 1000 / 1000) & "-" & CTDbl(areaIntersectLZ6 / 1000 / 1000) & "-" & CTDbl(areaIntersectLZ5 / 1000 / 1000) & "-" &
                    CTDbl(areaIntersectLZ3 / 1000 / 1000) & "-" & CTDbl(areaIntersectLZ4 / 1000 / 1000) & "-" & CTDbl(girderSideArea / 1000 / 1000) & "-" & CTDbl(girderSideMouldArea / 1000 / 1000) & "-" & CTDbl(girderBtmSize / 1000 / 1000) & "-" &
                    CTDbl(girderSideOtherArea / 1000 / 1000) & "-" & CTDbl(girderBottomArea / 1000 / 1000) & ")/1000/1000+" & CTDbl(polygonMouldArea / 1000 / 1000)
                ' Example: width 300, height 600, length 5000, territory lengths 200 and 300 and
                ' no deductions give 1500*4500/1000/1000 = 6.75.
                calcResult.result = ((width + 2 * height) * (length - territory1Len - territory2Len) + polygonMouldArea - areaIntersectLZ7 - areaIntersectLZ - areaIntersectLZ2 - areaIntersectLZ6 - areaIntersectLZ5 - areaIntersectLZ3 - areaIntersectLZ4 - girderSideArea - girderSideMouldArea - girderBtmSize - girderSideOtherArea - girderBottomArea) / 1000 / 1000
                If cgSplitMethod.mode = "0" Then
                    calcResult.formula = "(" & calcResult.formula & ")*" & zjcCount
                    calcResult.result *= zjcCount
                End If
            End If
        End If
        ' Every path that does not return early reaches this check, which receives the collection
        ' gathered by all the helpers.
        GetDedectionsCheckContent(listSideFace, colInterParentLoopTmp, MemoryProperDataClass.CurType, countItem, calcResult)
        ' Passes iscontainPolygonGirder so that the side-face check knows whether the polygon side
        ' area was included.
        GetSideFaceCheckContent(False, iscontainPolygonGirder, Nothing, calcResult)
    End Sub

End Class
