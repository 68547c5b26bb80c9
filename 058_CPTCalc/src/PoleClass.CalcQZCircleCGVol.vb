' Computes the volume of a circular pole and writes both a readable formula string and the numeric
' result into calcResult. The method first fixes the pole height. It then uses the rule names in
' arrRule to gather related element collections into a PoleVolInterElem, and flags whether any
' intersecting element was found. One named calc rule takes a plain cylinder-minus-board path, and
' the full-deduction mode hands off to CalcQZSplitCGVol. Otherwise the volume comes either from
' the solid, via GetPoleSubVol, or from 2D areas, via GetPoleWallVolume and GetPoleBoardAverPly.
' It reads class state such as upheight, zcDownHeight, curEle, curCalcRuleName and the element
' collections, so these must describe the current pole; lengths are millimetres and volumes become
' cubic metres by dividing by 1000 three times.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports System.Collections.ObjectModel

Imports System.Math

Imports LockClass
Imports CptLib
Imports CadLib
Imports RevitLib
Imports Func
Imports GraphicsMathLib
Imports System.Windows.Forms
Imports Graphics2DLib
Imports RevitEWDrawConversionLib
Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "圆柱的体积计算"
    ''' <summary>
    ''' The elem parameter is only forwarded to CalcQZSplitCGVol; every other step works on the
    ''' field curEle. calcResult is ByRef, and its remark, characteristic, formula and result are
    ''' filled in place.
    ''' </summary>
    Private Sub CalcQZCircleCGVol(ByVal elem As Element, ByVal cursolid As Solid, ByVal radius As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal CGVolMethod As CalcMethod, ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod, ByVal curXGAreaObj As GraphicsBlock, ByVal thickestBoardPly As Double, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)
        ' This is the default height from the class fields; it is replaced below when the element
        ' has a lower pillar.
        Dim PoleHeight As Integer = upheight - zcDownHeight '计算实际立杆长度
        If IsHaveCTDownPiller(m_doc, m_app, curEle) Then
            Dim curDownHeight As Integer = 0 '默认下身地面标高为0
            Dim curUpheight As Integer = 0 '默认上口标高为0
            ' curDownHeight and curUpheight are passed in and then read back, and their difference
            ' becomes the new PoleHeight.
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curEle, curDownHeight, curUpheight) '获取真实的上下口标高
            PoleHeight = curDownHeight - curUpheight
        End If

        ' The whole computation sits inside this check, so in the 按券闸面计 mode this method writes
        ' nothing to calcResult.
        If CGVolMethod.mode <> "按券闸面计" Then
            '根据规则获取常规的和增加面层的转折临界值
            BaseGraphy.GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
            ' Holds the element collections selected by the rules below; the later helpers and
            ' CalcQZSplitCGVol read their inputs from it.
            Dim tmpVolInter As New PoleVolInterElem '用于求截面体积的构件
            Dim tmpXGObj As GraphicsBlock = Nothing '用于做圆柱互相扣除的原始图形对象
            Dim calcPoleXGarea As Double = 0 '立杆二维截面积
            ' Any rule that finds at least one element sets this True, which later sends the
            ' calculation down the solid-based path instead of the area-based one.
            Dim isIgnoreThisRule As Boolean = False '需要扣减该规则，若等于FALSE则立杆直接计算券闸体积
            Dim isCanMinusPole As Boolean = False '是否立杆各规则互相扣减柱子半径相同，只考虑吊模的基础面层
            Dim cdbHeight As Double = 0 '柿子板高度
            Dim subFloorHeight As Double = 0 '立杆下身以上的面层高度
            Dim isOnlyGetSubFloor As Boolean = False '是否只计算下身面层，立杆侧面不计算面层

            ' Collected by GetPoleSubVol, GetPoleWallVolume and GetPoleBoardAverPly, then handed
            ' to GetDedectionsCheckContent to produce the deduction text.
            Dim clearDedectionColl As New Collection '用于生成计算式中的扣减
            '根据不同的立杆规则获取相交构件和吊模图形
            If CGVolMethod.mode = "按券闸面计" Then
                subFloorHeight = 0
                isOnlyGetSubFloor = False
            Else
                ' CGCondition comes from GetJLCGZJCCondition above, and this height is subtracted
                ' from PoleHeight in both later formulas.
                subFloorHeight = CGCondition
                isOnlyGetSubFloor = True
            End If

            ' With a null or empty rule list every collection stays unset and isIgnoreThisRule
            ' stays False, so the area-based path runs with no deductions.
            If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                If arrRule.Contains("立杆吊模") Then
                    isCanMinusPole = True '设置可扣减上身柱子体积
                    tmpXGObj = curXGAreaObj
                    tmpVolInter.colInterXG = FilterIntersectElement(curEle, colXG, True) '获取相交吊模

                    ' isNotStanderXG forces the solid path even when no intersecting element is
                    ' found.
                    If isNotStanderXG OrElse (tmpVolInter.colInterXG IsNot Nothing AndAlso tmpVolInter.colInterXG.Count > 0) Then
                        isIgnoreThisRule = True
                    End If
                End If
                If arrRule.Contains("立杆遮沿") Then
                    tmpVolInter.colInterZM = FilterIntersectElement(curEle, colZM, True) '获取相交遮沿
                    If tmpVolInter.colInterZM IsNot Nothing AndAlso tmpVolInter.colInterZM.Count > 0 Then
                        isIgnoreThisRule = True
                    End If
                End If
                If arrRule.Contains("立杆直aa段") Then
                    tmpVolInter.colInterZD = FilterIntersectElement(curEle, colZD, True) '获取相交直段
                    If tmpVolInter.colInterZD IsNot Nothing AndAlso tmpVolInter.colInterZD.Count > 0 Then
                        isIgnoreThisRule = True
                    End If
                End If
                If arrRule.Contains("立杆面板") Then
                    ' The whole floor collection is taken without intersection filtering, and this
                    ' rule never sets isIgnoreThisRule; cdbHeight is only used by the special-rule
                    ' formula further down.
                    tmpVolInter.colInterBoard = colFloor
                    cdbHeight = thickestBoardPly
                End If

                If arrRule.Contains("立杆门头线") Then
                    tmpVolInter.colInterMTJ = FilterIntersectElement(curEle, colMtj, True) '获取相交木头三角
                    If tmpVolInter.colInterMTJ IsNot Nothing AndAlso tmpVolInter.colInterMTJ.Count > 0 Then
                        isIgnoreThisRule = True
                    End If
                End If
                If arrRule.Contains("立杆担亮线加厚aa段") OrElse arrRule.Contains("立杆担亮线加厚ab段") Then
                    tmpVolInter.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True) '获取相交担量加厚，无该构件
                    If tmpVolInter.colInterDLJC IsNot Nothing AndAlso tmpVolInter.colInterDLJC.Count > 0 Then
                        isIgnoreThisRule = True
                    End If
                End If
                If arrRule.Contains("立杆加三角条") Then
                    tmpVolInter.colInterJSJ = FilterIntersectElement(curEle, colJsj, True) '获取相交加三角条
                    If tmpVolInter.colInterJSJ IsNot Nothing AndAlso tmpVolInter.colInterJSJ.Count > 0 Then
                        isIgnoreThisRule = True
                    End If
                End If
                If arrRule.Contains("立杆加厢拦") Then
                    tmpVolInter.colInterJCL = FilterIntersectElement(curEle, colJCL, True) '获取相交加厢拦
                    If tmpVolInter.colInterJCL IsNot Nothing AndAlso tmpVolInter.colInterJCL.Count > 0 Then
                        isIgnoreThisRule = True
                    End If
                End If
                If arrRule.Contains("立杆填缝加厚aa段") OrElse arrRule.Contains("立杆填缝加厚ab段") Then
                    tmpVolInter.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True) '获取相交填缝加厚
                    If tmpVolInter.colInterTXJC IsNot Nothing AndAlso tmpVolInter.colInterTXJC.Count > 0 Then
                        isIgnoreThisRule = True
                    End If
                End If
                If arrRule.Contains("立杆上包下") Then
                    tmpVolInter.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True) '获取相交上包下
                    If tmpVolInter.colInterSBJC IsNot Nothing AndAlso tmpVolInter.colInterSBJC.Count > 0 Then
                        isIgnoreThisRule = True
                    End If
                End If
                If arrRule.Contains("立杆框柱1") Then
                    ' Like the 洋灰 rules below, this rule assigns a whole collection and does not
                    ' flag isIgnoreThisRule.
                    tmpVolInter.colInterPole = colKQPole1  '框柱暂时不用工程段判断，只有一段
                End If

                If arrRule.Contains("洋灰坐") Then
                    tmpVolInter.colInterYZZ = colYZZ
                End If
                If arrRule.Contains("洋灰亮线") Then
                    tmpVolInter.colInterYZL = colYZL
                End If
                If arrRule.Contains("洋灰券") Then
                    ' Both this rule and 洋灰内券 copy into the same colInterYZQ collection.
                    CopyCollection(colYZQ, tmpVolInter.colInterYZQ)
                End If
                If arrRule.Contains("洋灰内券") Then
                    CopyCollection(colYZNEQ, tmpVolInter.colInterYZQ)
                End If
                If arrRule.Contains("洋灰补") Then
                    tmpVolInter.colInterYZB = colYZB
                End If
                If arrRule.Contains("聚苯阳台板") Then
                    ' The 聚苯 rules flag isIgnoreThisRule whenever the whole collection is
                    ' non-empty, without an intersection test against curEle.
                    tmpVolInter.colInterYZYTB = colYZYTB '获取总的聚苯阳台板，无该构件，但是要使用
                    If tmpVolInter.colInterYZYTB IsNot Nothing AndAlso tmpVolInter.colInterYZYTB.Count > 0 Then
                        isIgnoreThisRule = True
                    End If
                End If
                If arrRule.Contains("聚苯空调板") Then
                    tmpVolInter.colInterYZKTB = colYZKTB '获取总的聚苯空调板，无该构件，但是要使用
                    If tmpVolInter.colInterYZKTB IsNot Nothing AndAlso tmpVolInter.colInterYZKTB.Count > 0 Then
                        isIgnoreThisRule = True
                    End If
                End If
                If arrRule.Contains("聚苯拦土") Then
                    tmpVolInter.colInterYZLT = colYZLT '获取总的聚苯拦土，无该构件，但是要使用
                    If tmpVolInter.colInterYZLT IsNot Nothing AndAlso tmpVolInter.colInterYZLT.Count > 0 Then
                        isIgnoreThisRule = True
                    End If
                End If
            End If
            Dim curAddFloor As Integer = 0
            ' This substring match is checked before the mode branch, so it takes precedence over
            ' 按不扣除全部扣除计算 and skips all rule-based deductions.
            If curCalcRuleName.Contains("不规则立杆，基础加面层，非600转角对接200立杆") Then
                If zcHeight > 0 AndAlso ZJCCondition > 0 AndAlso CGVolMethod.mode <> "按券闸面计" Then    '转角地面高大于0，上下口面层临界条件大于0
                    calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, curAddFloor) & "；"
                    calcResult.characteristic = characteristic & "，面层套数:" & curAddFloor & "套；"
                End If
                calcResult.formula = CGGS & CTDbl(radius / 1000) & "*" & CTDbl(radius / 1000) & "*3.14*(" & CTDbl(PoleHeight / 1000) & "-" & CTDbl(cdbHeight / 1000) & ")"
                ' Worked example: radius 200, PoleHeight 3000 and cdbHeight 100 give
                ' 200*200*3.14*2900 = 364,240,000 mm³, which becomes 0.36424 m³.
                calcResult.result = radius * radius * 3.14 * (PoleHeight - cdbHeight) / 1000 / 1000 / 1000
                ' curAddFloor starts at 0 and is only handed to GetAddfloor inside the condition
                ' above, so the multiplier is whatever value it holds at this point.
                If CGSplitMethod.mode = "分段计算" Then
                    calcResult.formula = JDJSGSQS & calcResult.formula & "*" & curAddFloor
                    calcResult.result *= curAddFloor
                End If

                ' Nothing has been added to clearDedectionColl on this path.
                GetDedectionsCheckContent(curEle, clearDedectionColl, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
                Return
            End If
            If CGVolMethod.mode = "按不扣除全部扣除计算" Then
                ' This path does not reach the GetDedectionsCheckContent call at the end of the
                ' method.
                CalcQZSplitCGVol(elem, cursolid, zcHeight, isIgnoreThisRule, isCanMinusPole, tmpVolInter, CGVolMethod, CGAddFloorMethod, CGSplitMethod, tmpXGObj, calcResult, countItem, characteristic)
            Else
                '按常规算法扣除后累加计算
                If zcHeight > CGCondition AndAlso CGVolMethod.mode <> "按券闸面计" Then    '转角地面高大于常规临界值，上下口面层临界条件大于0
                    ' curAddFloor and the characteristic text are only updated when the add-floor
                    ' threshold is positive.
                    If ZJCCondition > 0 Then
                        calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, curAddFloor) & "；"
                        calcResult.characteristic = characteristic & "，面层套数:" & curAddFloor & "套；"
                    End If

                    ' The solid path is used when any rule flagged intersections or the element is
                    ' a generic model; otherwise the 2D area path below is used.
                    If isIgnoreThisRule OrElse isGenericModel Then
                        Dim tmpSolid As Solid = cursolid
                        If CGVolMethod.mode = "分段计算" Then
                            '根据面层条件获取下构件
                            Dim cutHalfSpacePlane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                            ' The plane sits at z = (zcDownHeight + CGCondition) / 304.8 feet,
                            ' because Revit geometry uses feet and there are 304.8 mm per foot;
                            ' for example, 0 + 300 gives about 0.984 ft. This cut is keyed on
                            ' CGVolMethod, not CGSplitMethod.
                            tmpSolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, cutHalfSpacePlane)
                        End If
                        Dim tmpVolInfo As PoleVolInfo
                        tmpVolInfo = GetPoleSubVol(tmpSolid, isCanMinusPole, tmpVolInter, clearDedectionColl, countItem)

                        ' The terms in this string correspond one-to-one to the subtracted volumes
                        ' in the result below, so any term added to one must also be added to the
                        ' other.
                        calcResult.formula = CGGS & CTDbl(radius / 1000) & "*" & CTDbl(radius / 1000) & "*3.14*(" & CTDbl(PoleHeight / 1000) & "-" & CTDbl(subFloorHeight / 1000) & ")" & "-" &
                            CTDbl(tmpVolInfo.InterYZZVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterYZLVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterYZQVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterYZNEQVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterYZBVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterYZYTBVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterYZKTBVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterYZLTVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterXGVol / 1000 / 1000 / 1000) & "-" &
                            CTDbl(tmpVolInfo.InterMTJVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterDLJCVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterZDVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterJSJVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterJCLVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterTXJCVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterSBJCVol / 1000 / 1000 / 1000) & "-" &
                    CTDbl(tmpVolInfo.InterZMVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterPoleVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterTWallVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterGirderVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterRFQGirderVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterBoardVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterMCDVol / 1000 / 1000 / 1000) & "-" & CTDbl(tmpVolInfo.InterQLVol / 1000 / 1000 / 1000)

                        ' Worked example: radius 200, PoleHeight 3000, subFloorHeight 300 and no
                        ' intersections give 125600*2700 = 339,120,000 mm³, which is 0.33912 m³.
                        calcResult.result = radius * radius * 3.14 * (PoleHeight - subFloorHeight) / 1000 / 1000 / 1000 - (tmpVolInfo.InterYZZVol + tmpVolInfo.InterYZLVol + tmpVolInfo.InterYZQVol + tmpVolInfo.InterYZNEQVol + tmpVolInfo.InterYZBVol + tmpVolInfo.InterYZYTBVol + tmpVolInfo.InterYZKTBVol + tmpVolInfo.InterYZLTVol + tmpVolInfo.InterXGVol +
                            tmpVolInfo.InterMTJVol + tmpVolInfo.InterDLJCVol + tmpVolInfo.InterZDVol + tmpVolInfo.InterJSJVol + tmpVolInfo.InterJCLVol + tmpVolInfo.InterTXJCVol + tmpVolInfo.InterSBJCVol + tmpVolInfo.InterZMVol + tmpVolInfo.InterPoleVol + tmpVolInfo.InterTWallVol + tmpVolInfo.InterGirderVol + tmpVolInfo.InterBoardVol + tmpVolInfo.InterMCDVol + tmpVolInfo.InterRFQGirderVol + tmpVolInfo.InterQLVol) / 1000 / 1000 / 1000

                    Else
                        Dim colOverObj As New List(Of OverObjClass)
                        If tmpXGObj IsNot Nothing Then
                            ' The 吊模 outline is registered with the class fields upheight and
                            ' downHeight, so the helpers below can treat it as an overlapping
                            ' object.
                            Dim tmpXgc As New OverObjClass With {.obj = tmpXGObj, .upHeight = upheight, .downHeight = downHeight, .id = curEle.Id.IntegerValue}
                            colOverObj.Add(tmpXgc)

                            ' This area is subtracted from the circle's cross-section in the
                            ' result.
                            calcPoleXGarea = tmpXGObj.CalcArea()
                        End If
                        Dim BWInterArea As Double = 0
                        Dim GirderInterArea As Double = 0
                        Dim TWallInterArea As Double = 0
                        Dim YZBAvgPly As Double = 0
                        Dim MCDInterArea As Double = 0


                        ' The output arguments are later divided by 1000 three times, like volumes
                        ' in mm³, and subtracted after the area-times-height product.
                        GetPoleWallVolume(curEle, CurGraphy, tmpVolInter.colInterYZZ, tmpVolInter.colInterYZL, tmpVolInter.colInterYZQ, Nothing, Nothing, False, 0, colOverObj, BWInterArea, GirderInterArea, TWallInterArea, 0, 0, clearDedectionColl, MCDInterArea, tmpVolInter.colInterYZB, YZBAvgPly)

                        '获取金砖板上面的部分
                        Dim refBoardPly As Double = 0

                        ' The returned average board thickness is subtracted from the pole height,
                        ' so the prism stops below the boards.
                        Dim BoardAvgPly As Double = GetPoleBoardAverPly(curEle, CurGraphy, tmpVolInter.colInterBoard, Nothing, Nothing, colOverObj, isOnlyGetSubFloor, CGCondition, refBoardPly,
                                                          0, 0, 0, clearDedectionColl)
                        calcResult.formula = CGGS & "(" & CTDbl(radius / 1000) & "*" & CTDbl(radius / 1000) & "*3.14-" & CTDbl(calcPoleXGarea / 1000 / 1000) & ")" _
                            & "*" & "(" & CTDbl(PoleHeight / 1000) & "-" & CTDbl(BoardAvgPly / 1000) & "-" & CTDbl(subFloorHeight / 1000) & ")" & "-" &
                            CTDbl(BWInterArea / 1000 / 1000 / 1000) & "-" & CTDbl(GirderInterArea / 1000 / 1000 / 1000) & "-" & CTDbl(TWallInterArea / 1000 / 1000 / 1000) & "-" & CTDbl(YZBAvgPly / 1000 / 1000 / 1000) & "-" & CTDbl(MCDInterArea / 1000 / 1000 / 1000)

                        ' Worked example: radius 200, no 吊模 area, PoleHeight 3000, BoardAvgPly
                        ' 100, subFloorHeight 300 and no deductions give 125600*2600 = 326,560,000
                        ' mm³, which is 0.32656 m³.
                        calcResult.result = ((radius * radius * 3.14 - calcPoleXGarea) * (PoleHeight - BoardAvgPly - subFloorHeight) - BWInterArea - GirderInterArea - MCDInterArea - TWallInterArea - YZBAvgPly) / 1000 / 1000 / 1000
                    End If

                    ' The result is multiplied by the add-floor count, which is only updated when
                    ' ZJCCondition > 0.
                    If CGSplitMethod.mode = "分段计算" Then
                        calcResult.formula = JDJSGSQS & calcResult.formula & "*" & curAddFloor
                        calcResult.result *= curAddFloor
                    End If

                End If

                ' This also runs when zcHeight is at or below CGCondition, in which case this
                ' method has set no formula or result.
                GetDedectionsCheckContent(curEle, clearDedectionColl, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
            End If
        End If
    End Sub
#End Region

End Class
