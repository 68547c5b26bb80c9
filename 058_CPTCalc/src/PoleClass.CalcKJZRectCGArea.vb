' Computes the area result for one rectangular column and writes the formula text, remarks and
' numeric result into calcResult. The routine returns early when the rule name lacks one entry and
' CGCondition is zero. Otherwise it works out the column height and, when zcHeight exceeds
' CGCondition, fills poleMInfo with the intersecting element collections chosen by arrRule. It
' then either hands everything to CalcKJZSplitCGArea or subtracts deductions from perimeter times
' height. Those deductions come from GetPoleSubArea or from two overlap helpers. It reads shared
' class state throughout: curEle, CGCondition, ZJCCondition, zcDownHeight, upheight and the colXxx
' element collections.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Collections.ObjectModel
Imports System.Math
Imports CPTCalc.PubModule
Imports CPTCalc.ConstStaticLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 计算空间矩形池壁柱的框架外边线面积
    ''' </summary>
    ''' <param name="elem">空间矩形池壁柱图元</param>
    ''' <param name="cursolid">空间矩形池壁柱形体</param>
    ''' <param name="curFaceArr">空间矩形池壁柱表面列表集合</param>
    ''' <param name="mbGirderCondition">底标高到板或构件底的厚度(mm)</param>
    ''' <remarks></remarks>
    Private Sub CalcKJZRectCGArea(ByVal elem As Element, ByVal cursolid As Solid, ByVal curFaceArr As FaceArray, _
                                  ByVal xVal As Double, ByVal yVal As Double, ByVal zcHeight As Double, ByVal zcUpHeight As Double, ByVal arrRule As ArrayList,
                                  ByVal CGAreaMethod As CptLib.CalcMethod, ByVal CGAddFloorMethod As CptLib.CalcMethod, ByVal CGSplitMethod As CptLib.CalcMethod, ByVal mbGirderCondition As Double,
                                  ByVal colLJYParam As Collection, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String, ByVal characteristic As String)

        ' Holds one collection per intersecting category; a category's field is set only when its
        ' rule appears in arrRule.
        Dim poleMInfo As New PoleAreaInterElem ' 柱子所求模型的所有交集图元
        ' Assigned only on the intersecting branch; its Inter*Module values are subtracted after
        ' the /1000/1000 conversion, so they are already in the result's unit.
        Dim PoleModuleInfo As PoleModuleInfo '计算空间矩形池壁柱的框架外边线面积模型 
        ' colTempPole, colTempQPole and colTempGPole stay Nothing unless their rules are present,
        ' and are merged into poleMInfo.colInterPole further down.
        Dim colTempPole As Collection = Nothing ' 柱子临时集合
        Dim colTempQPole As Collection = Nothing ' 构造柱临时集合
        Dim colTempGPole As Collection = Nothing ' 构件临时集合
        ' Turned True only by categories that are filtered or checked for a non-empty collection;
        ' it chooses between the GetPoleSubArea branch and the overlap-helper branch.
        Dim isIntersetPole As Boolean = False '是否和所有柱子相交
        Dim listOver As List(Of CptLib.OverObjClass) = Nothing
        ' Built from the girder and JCL collections and passed to both the split routine and the
        ' girder/board overlap helper.
        Dim colInterClass As Collection = Nothing ' 所有柱子相交之后的集合
        Dim colTempLjy As Collection = Nothing
        ' These totals start at zero and are only read in the no-intersection branch. They are in
        ' the same unit as perimeter times height, which the /1000/1000 divisions turn into the
        ' result's unit.
        Dim girderCGArea As Double = 0 '梁、雨篷梁、挑檐、栏板相交总面积
        Dim boardCGArea As Double = 0 '板相交总面积
        Dim WallArea As Double = 0
        Dim JsjArea As Double = 0
        Dim GirderArea As Double = 0
        Dim SlabArea As Double = 0

        ' 创建临时集合，存放未扣减体积时所相交的图元，如果已扣减按体积则开挖土方时不考虑工作室厚度
        Dim tempNoVolColl As New Collection

        '如果计算规则不包含柱模，且柱子体积为0,则不计算
        If curCalcRuleName.Contains(g_lclstring(12318)) = False AndAlso CGCondition = 0 Then
            ' This early exit passes curEle, whereas the normal end of the routine passes
            ' curFaceArr, together with the still-empty tempNoVolColl.
            GetDedectionsCheckContent(curEle, tempNoVolColl, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
            Exit Sub
        End If

        ' Assigning a Double difference to an Integer rounds it. For example, upheight 3600 and
        ' zcDownHeight 0 give hight = 3600.
        Dim hight As Integer = upheight - zcDownHeight

        ' When IsHaveCTDownPiller returns True, hight is replaced by poleTB minus poleBB, both
        ' read after GetPoleAbsoluteUDHeight receives them.
        If IsHaveCTDownPiller(m_doc, m_app, curEle) = True Then
            Dim poleTB As Integer = 0
            Dim poleBB As Integer = 0
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curEle, poleTB, poleBB)
            hight = poleTB - poleBB
        End If

        ' Nothing is computed unless zcHeight is above CGCondition and the area mode differs from
        ' g_lclstring(11608); the final GetDedectionsCheckContent still runs in that case.
        If zcHeight > CGCondition AndAlso CGAreaMethod.mode <> g_lclstring(11608) Then
            Dim hBottomleft As Double
            Dim IsKCT As Boolean
            ' For mode g_lclstring(7304) the whole height counts from 0 and IsKCT is False. Any
            ' other mode removes CGCondition from the height and passes IsKCT True to the overlap
            ' helpers.
            If CGAreaMethod.mode = g_lclstring(7304) Then
                hBottomleft = 0
                IsKCT = False
            Else
                hBottomleft = CGCondition
                IsKCT = True
            End If
            '查询构件与柱子相交的所有可能图元最大集合
            If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                ' 柱子与柱模相交     
                If arrRule.Contains(g_lclstring(10960)) Then
                    ' FilterIntersectElement narrows the category collection to elements meeting
                    ' curEle. The same filter-then-check pattern repeats for the next seven
                    ' categories, and a non-empty result marks the column as intersecting.
                    poleMInfo.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If poleMInfo.colInterZM IsNot Nothing AndAlso poleMInfo.colInterZM.Count > 0 Then
                        isIntersetPole = True
                    End If
                End If

                ' 柱子与门头线相交                
                If arrRule.Contains(g_lclstring(7518)) Then
                    poleMInfo.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If poleMInfo.colInterMTJ IsNot Nothing AndAlso poleMInfo.colInterMTJ.Count > 0 Then
                        isIntersetPole = True
                    End If
                End If

                '' 柱子与垫梁/顶制加固板相交
                If arrRule.Contains(g_lclstring(7532)) OrElse arrRule.Contains(g_lclstring(7556)) Then
                    poleMInfo.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If poleMInfo.colInterDLJC IsNot Nothing AndAlso poleMInfo.colInterDLJC.Count > 0 Then
                        isIntersetPole = True
                    End If
                End If

                '' 柱子与傳統楼层板相交
                If arrRule.Contains(g_lclstring(7602)) Then
                    poleMInfo.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                    If poleMInfo.colInterJSJ IsNot Nothing AndAlso poleMInfo.colInterJSJ.Count > 0 Then
                        isIntersetPole = True
                    End If
                End If

                '' 柱子与腰线/勒脚/压顶相交
                If arrRule.Contains(g_lclstring(7614)) Then
                    poleMInfo.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If poleMInfo.colInterJCL IsNot Nothing AndAlso poleMInfo.colInterJCL.Count > 0 Then
                        isIntersetPole = True
                    End If
                End If

                '' 柱子与通天钢边框/通天包房钢边框相交
                If arrRule.Contains(g_lclstring(7480)) OrElse arrRule.Contains(g_lclstring(7504)) Then
                    poleMInfo.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                    If poleMInfo.colInterTXJC IsNot Nothing AndAlso poleMInfo.colInterTXJC.Count > 0 Then
                        isIntersetPole = True
                    End If
                End If

                ' 柱子与标签 
                If arrRule.Contains(g_lclstring(10946)) Then
                    poleMInfo.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                    If poleMInfo.colInterSBJC IsNot Nothing AndAlso poleMInfo.colInterSBJC.Count > 0 Then
                        isIntersetPole = True
                    End If
                End If

                '' 柱子与砖墩相交
                If arrRule.Contains(g_lclstring(7636)) Then
                    poleMInfo.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If poleMInfo.colInterZD IsNot Nothing AndAlso poleMInfo.colInterZD.Count > 0 Then
                        isIntersetPole = True
                    End If
                End If
                '' 柱子与柱子相交  
                If arrRule.Contains(g_lclstring(7570)) Then
                    ' The column categories are assigned whole, without filtering, and never set
                    ' isIntersetPole.
                    poleMInfo.listInterRFQPole = colRFQPole
                    colTempPole = colKPole
                End If
                '' 柱子与构件相交    
                If arrRule.Contains(g_lclstring(14850)) Then
                    colTempGPole = colGPole
                End If
                '' 柱子与构造柱相交 
                If arrRule.Contains(g_lclstring(7582)) Then
                    colTempQPole = colQPole
                End If

                ' Merges the column and component collections into colInterPole, then adds the
                ' constructional columns; absent rules leave Nothing in these inputs.
                AddTwoCollection(colTempPole, colTempGPole, poleMInfo.colInterPole)
                AddTwoCollection(colTempQPole, Nothing, poleMInfo.colInterPole)

                '' 遍历柱子柱子
                If arrRule.Contains(g_lclstring(4652)) Then
                    ' This assignment replaces whatever the two merges above placed in
                    ' colInterPole.
                    poleMInfo.colInterPole = colPole
                    poleMInfo.listInterRFQPole = colRFQPole
                End If

                ' 遍历柱子砌体墙
                If arrRule.Contains(g_lclstring(4660)) Then
                    poleMInfo.colInterTWall = colTwall
                End If

                ' 柱子与梁相交
                If arrRule.Contains(g_lclstring(4702)) Then
                    ' Must run before colInterClass is built below, since that merge reads
                    ' colInterGirder.
                    poleMInfo.colInterGirder = colGirder
                    poleMInfo.listInterRFQGirder = colRFQGirder
                End If

                '' 柱子与板相交 
                If arrRule.Contains(g_lclstring(4678)) Then
                    poleMInfo.colInterBoard = colFloor
                End If
                '柱子与楼梯、台阶、坡道 休息平台
                If arrRule.Contains(g_lclstring(12894)) Then
                    ' Stairs and landings go to GetPoleSubArea or the girder/board overlap helper;
                    ' the wall/column overlap helper does not receive them.
                    poleMInfo.colInterStairsLanding = Me.colStairsLanding
                End If

                '柱子与梁、腰线/勒脚/压顶（求面积）
                AddTwoCollection(poleMInfo.colInterGirder, poleMInfo.colInterJCL, colInterClass)

                '柱手老虎窗
                If arrRule.Contains(g_lclstring(11426)) Then
                    ' colTempLjy stays Nothing unless this rule is present; it is forwarded to the
                    ' split routine and the girder/board helper.
                    colTempLjy = colLJYParam
                    poleMInfo.colInterLJY = colLJY
                End If
                '--计算圈梁工程量--
                If arrRule.Contains(g_lclstring(11030)) Then
                    poleMInfo.colInterYZZ = colYZZ
                End If
                '----------------------------------
                If arrRule.Contains(g_lclstring(11042)) Then
                    poleMInfo.colInterYZL = colYZL '过梁
                End If
                If arrRule.Contains(g_lclstring(11054)) Then '圈构造
                    ' Both this rule and the next copy into the same colInterYZQ, so with both
                    ' rules present it holds colYZQ and colYZNEQ together.
                    Me.CopyCollection(colYZQ, poleMInfo.colInterYZQ)
                End If
                If arrRule.Contains(g_lclstring(11066)) Then '过构造
                    Me.CopyCollection(colYZNEQ, poleMInfo.colInterYZQ)
                End If
                If arrRule.Contains(g_lclstring(11082)) Then
                    poleMInfo.colInterYZB = colYZB '板缺口
                End If

                ' Like the filtered categories, these three whole collections count as an
                ' intersection only when non-empty.
                If arrRule.Contains(g_lclstring(11094)) Then '预制圈梁
                    poleMInfo.colInterYZYTB = colYZYTB
                    If poleMInfo.colInterYZYTB IsNot Nothing AndAlso poleMInfo.colInterYZYTB.Count > 0 Then
                        isIntersetPole = True
                    End If
                End If
                If arrRule.Contains(g_lclstring(11110)) Then '坑塘底坡
                    poleMInfo.colInterYZKTB = colYZKTB
                    If poleMInfo.colInterYZKTB IsNot Nothing AndAlso poleMInfo.colInterYZKTB.Count > 0 Then
                        isIntersetPole = True
                    End If
                End If
                If arrRule.Contains(g_lclstring(11126)) Then
                    poleMInfo.colInterYZLT = colYZLT
                    If poleMInfo.colInterYZLT IsNot Nothing AndAlso poleMInfo.colInterYZLT.Count > 0 Then
                        isIntersetPole = True
                    End If
                End If

            End If

            '统计初始柱子支数
            If isPoleAmountByHeight Then
                ' Records the column height in the remark when isPoleAmountByHeight is set.
                calcResult.remark &= g_lclstring(11614) & CTDbl(zcHeight) & g_lclstring(11628)
            End If

            '----------------获取计算方式----------------
            GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
            ' Stays 0 unless the ZJCCondition branch hands it to GetAddfloor; its value is later
            ' used as the multiplier under the split method.
            Dim LayerNumber As Integer = 0
            ' The split mode delegates the whole calculation and exits before the layer
            ' multiplication and before the final GetDedectionsCheckContent.
            If (CGAreaMethod.mode = g_lclstring(15552)) Then '分缝
                CalcKJZSplitCGArea(elem, cursolid, zcHeight, zcUpHeight, isIntersetPole, poleMInfo, CGAddFloorMethod, CGSplitMethod, calcResult, countItem, characteristic, listOver, mbGirderCondition, colTempLjy, colInterClass)
                Exit Sub
            Else '取确定
                ' GetAddfloor receives LayerNumber and builds remark text; the resulting
                ' LayerNumber is then written into characteristic.
                If ZJCCondition > 0 Then '计算所加层数
                    calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, LayerNumber) & g_lclstring(4626)
                    calcResult.characteristic = characteristic & g_lclstring(11392) & LayerNumber & g_lclstring(4646)
                End If
                ' isGenericModel also forces this branch, even when no category intersected.
                If isIntersetPole = True OrElse isGenericModel Then '与柱子有交集
                    Dim tempSolid As Solid = cursolid
                    Dim tempFace As FaceArray = curFaceArr
                    ' For mode g_lclstring(7274) the solid is cut by a horizontal plane at
                    ' (zcDownHeight + CGCondition) millimetres, divided by 304.8 to get Revit's
                    ' internal feet. CutWithHalfSpace keeps the part on the side the (0,0,1)
                    ' normal points to, which is the part above the plane. For example,
                    ' zcDownHeight 0 and CGCondition 300 put the plane at about 0.984 ft, and the
                    ' faces are rebuilt from the cut solid.
                    If CGAreaMethod.mode = g_lclstring(7274) Then '不扣除
                        Dim tempPlane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                        tempSolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, tempPlane)
                        tempFace = GetPoleMoudle(tempSolid)
                    End If
                    ' Derives every per-category deduction from the possibly trimmed solid and its
                    ' faces; tempNoVolColl is passed along for the later check step.
                    PoleModuleInfo = GetPoleSubArea(tempSolid, tempFace, True, poleMInfo, tempNoVolColl, countItem)
                    ' The formula lists the sides, height and bottom offset in metres, then every
                    ' deduction in the same order as the subtraction below.
                    calcResult.formula = g_lclstring(13392) & CTDbl(xVal / 1000) & g_lclstring(13634) & CTDbl(yVal / 1000) & g_lclstring(27898) & CTDbl(hight / 1000) _
                    & g_lclstring(4064) & CTDbl(hBottomleft / 1000) & g_lclstring(27744) & CTDbl(PoleModuleInfo.InterYZZModule) & g_lclstring(11186) & CTDbl(PoleModuleInfo.InterYZLModule) _
                    & g_lclstring(11202) & CTDbl(PoleModuleInfo.InterYZQModule) & g_lclstring(11218) & CTDbl(PoleModuleInfo.InterYZNEQModule) & g_lclstring(11256) & CTDbl(PoleModuleInfo.InterYZBModule) _
                    & g_lclstring(11272) & CTDbl(PoleModuleInfo.InterYZYTBModule) & g_lclstring(11292) & CTDbl(PoleModuleInfo.InterYZKTBModule) & g_lclstring(11312) & CTDbl(PoleModuleInfo.InterYZLTModule) _
                    & g_lclstring(7692) & CTDbl(PoleModuleInfo.InterMTJModule) & g_lclstring(7710) & CTDbl(PoleModuleInfo.InterDLJCModule) & g_lclstring(7728) & CTDbl(PoleModuleInfo.InterZDModule) _
                    & g_lclstring(7754) & CTDbl(PoleModuleInfo.InterJSJModule) & g_lclstring(7770) & CTDbl(PoleModuleInfo.InterJCLModule) & g_lclstring(7786) & CTDbl(PoleModuleInfo.InterTXJCModule) _
                    & g_lclstring(11238) & CTDbl(PoleModuleInfo.InterSBJCModule) & g_lclstring(11344) & CTDbl(PoleModuleInfo.InterZMModule) & g_lclstring(7742) & CTDbl(PoleModuleInfo.InterPoleModule) _
                    & g_lclstring(5534) & CTDbl(PoleModuleInfo.InterTWallModule) & g_lclstring(7834) & CTDbl(PoleModuleInfo.InterGirderModule) & g_lclstring(27762) & CTDbl(PoleModuleInfo.InterRFQGirderModule) _
                    & g_lclstring(7860) & CTDbl(PoleModuleInfo.InterBoardModule) & g_lclstring(13718) & CTDbl(PoleModuleInfo.InterStairsLandingModule) & g_lclstring(13524) & CTDbl(PoleModuleInfo.InterMCDModule) _
                    & g_lclstring(11486) & CTDbl(PoleModuleInfo.InterLJYModule)
                    ' The result is perimeter times counted height in square metres minus the
                    ' summed deductions. For example, xVal 500, yVal 400, hight 3000 and
                    ' hBottomleft 0 give 900 × 2 × 3000 / 1000 / 1000 = 5.4 before deductions.
                    calcResult.result = (xVal + yVal) * 2 * (hight - hBottomleft) / 1000 / 1000 - (PoleModuleInfo.InterYZZModule + PoleModuleInfo.InterYZLModule + PoleModuleInfo.InterYZQModule _
                    + PoleModuleInfo.InterYZNEQModule + PoleModuleInfo.InterYZBModule + PoleModuleInfo.InterYZYTBModule + PoleModuleInfo.InterYZKTBModule + PoleModuleInfo.InterYZLTModule + PoleModuleInfo.InterMTJModule _
                    + PoleModuleInfo.InterDLJCModule + PoleModuleInfo.InterZDModule + PoleModuleInfo.InterJSJModule + PoleModuleInfo.InterJCLModule + PoleModuleInfo.InterTXJCModule _
                    + PoleModuleInfo.InterSBJCModule + PoleModuleInfo.InterZMModule + PoleModuleInfo.InterPoleModule + PoleModuleInfo.InterTWallModule + PoleModuleInfo.InterGirderModule _
                    + PoleModuleInfo.InterRFQGirderModule + PoleModuleInfo.InterBoardModule + PoleModuleInfo.InterStairsLandingModule + PoleModuleInfo.InterMCDModule + PoleModuleInfo.InterLJYModule)

                Else '与柱子无交集
                    ' outPoleArea, OverWallArea, overSlabArea and tempArea are passed to the
                    ' wall/column overlap helper and then read here in the unconverted unit.
                    Dim outPoleArea As Double = 0
                    Dim OverWallArea As Double = 0
                    Dim overSlabArea As Double = 0
                    Dim tempArea As Double = 0

                    ' 获取柱子与砌体墙的交集
                    Dim overPoleJCLArea As Double = 0
                    Dim outPoleArealejiao As Double = 0
                    Dim OverJctArea As Double = 0
                    ' Receives the return value of GetPoleModuleOverWallPoleArea; the other totals
                    ' handed to that helper are read afterwards in the formula and result.
                    Dim jctArea As Double = 0
                    ' 获取柱子模型之外的面积
                    jctArea = GetPoleModuleOverWallPoleArea(curEle, poleMInfo.colInterYZZ, poleMInfo.colInterYZL, poleMInfo.colInterYZQ,
                             poleMInfo.colInterTWall, poleMInfo.colInterPole, poleMInfo.listInterRFQPole, Nothing, False, False, Nothing, IsKCT,
                             CGCondition, listOver, outPoleArea, overPoleJCLArea, overSlabArea, tempArea, OverWallArea, tempNoVolColl, JsjArea, poleMInfo.colInterYZB, outPoleArealejiao)

                    ' 获取柱子外面与梁、板相交的面积
                    GetPoleModuleOverGirderAndBoardArea(curEle, mbGirderCondition, poleMInfo.colInterBoard, colInterClass, poleMInfo.listInterRFQGirder, poleMInfo.colInterStairsLanding,
                                                        False, False, IsKCT, CGCondition, listOver, colTempLjy, Nothing,
                                                        boardCGArea, girderCGArea, OverJctArea, WallArea, SlabArea, GirderArea, tempNoVolColl)
                    ' Each overlap total is divided by 1000 twice for display, matching the
                    ' conversion applied to the whole expression below.
                    calcResult.formula = g_lclstring(13392) & CTDbl(xVal / 1000) & g_lclstring(13634) & CTDbl(yVal / 1000) & g_lclstring(27898) & CTDbl(hight / 1000) _
                    & g_lclstring(4064) & CTDbl(hBottomleft / 1000) & g_lclstring(23252) & CTDbl(outPoleArea / 1000 / 1000) & g_lclstring(23168) & CTDbl(overPoleJCLArea / 1000 / 1000) _
                    & g_lclstring(23188) & CTDbl(overSlabArea / 1000 / 1000) & g_lclstring(23208) & CTDbl(outPoleArealejiao / 1000 / 1000) & g_lclstring(23232) & CTDbl(JsjArea / 1000 / 1000) _
                    & g_lclstring(4854) & CTDbl(tempArea / 1000 / 1000) & g_lclstring(27826) & CTDbl(OverWallArea / 1000 / 1000) & g_lclstring(4870) & CTDbl(jctArea / 1000 / 1000) _
                    & g_lclstring(5000) & CTDbl(girderCGArea / 1000 / 1000) & g_lclstring(27762) & CTDbl(OverJctArea / 1000 / 1000) & g_lclstring(13736) & CTDbl(SlabArea / 1000 / 1000) _
                    & g_lclstring(4964) & CTDbl(boardCGArea / 1000 / 1000) & g_lclstring(13756) & CTDbl(WallArea / 1000 / 1000) & g_lclstring(13778) & CTDbl(GirderArea / 1000 / 1000)
                    ' All overlap totals are subtracted before the single /1000/1000 conversion.
                    ' For example, 5,400,000 minus an outPoleArea of 200,000, with the rest zero,
                    ' gives 5.2.
                    calcResult.result = ((xVal + yVal) * 2 * (hight - hBottomleft) - outPoleArea - overPoleJCLArea - overSlabArea - outPoleArealejiao - JsjArea - tempArea - OverWallArea _
                    - jctArea - girderCGArea - SlabArea - boardCGArea - WallArea - GirderArea - OverJctArea) / 1000 / 1000

                End If
            End If

            ' Under split mode g_lclstring(7274) the result is multiplied by LayerNumber, which is
            ' 0 unless the ZJCCondition branch set it.
            If CGSplitMethod.mode = g_lclstring(7274) Then '不扣除
                calcResult.formula = g_lclstring(8052) & calcResult.formula & g_lclstring(11406) & LayerNumber

                calcResult.result *= LayerNumber
            End If
        End If

        ' Runs for every path except the two early exits, handing the collected tempNoVolColl to
        ' the check-content step with the column's faces.
        GetDedectionsCheckContent(curFaceArr, tempNoVolColl, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


End Class
