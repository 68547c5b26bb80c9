' Computes the side area of a round pole as circumference times height (2 × 3.14 × radius ×
' height) minus deductions for the elements it meets, and writes both a readable formula and the
' number into calcResult. The rule list arrRule picks which categories of class-level element
' collections take part; in CalcKJZCircleArea they are gathered into one PoleAreaInterElem.
' Depending on a flag, the deductions then come either from a single GetPoleSubArea call or from
' two calls, one for walls and poles and one for girders and boards. CalcKJZCircleJSJ instead
' widens the perimeter by 3600 and shortens the height by the average board thickness. Both
' methods collect check data in colJSJResult and pass it to GetDedectionsCheckContent as their
' last step.
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib

Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "变量定义"

    '钢筋导出-墩柱获取的属性信息

    '钢筋导出-大梁获取的属性信息

#End Region

#Region "自由墩断面面积计算-扣减墩柱  计算大梁和楼板面积"
    ''' <summary>
    ''' Reads the pole's height from the class member height, not from zcHeight, and works on curEle
    ''' rather than elem; calcResult is ByRef so the caller gets the formula and the result.
    ''' </summary>
    Private Sub CalcKJZCircleArea(elem As Element, cursolid As Solid, curFaceArr As FaceArray, radius As Double, zcHeight As Double,
                                  arrRule As ArrayList, mbGirderCondition As Double,
                                  colLJYParam As Collection, ByRef calcResult As CalcResult, countItem As String)
        '---普通墩柱---
        Dim interElemInfo As New PoleAreaInterElem
        ' Turns True only when one of the small attached-part categories (surface layer, MTJ,
        ' SBJC, DLJC, JSJ, JCL, TXJC, ZD, YZYTB, YZKTB, YZLT) yields a non-empty collection;
        ' poles, walls, girders and boards never set it.
        Dim blnStart As Boolean = False

        ' Stays Nothing and is handed in turn to the wall/pole call and then to the girder/board
        ' call.
        Dim listOverObject As List(Of OverObjClass) = Nothing

        Dim colLJYResult As Collection = Nothing '逃生孔体积
        ' Girders and JCL elements combined, so that the girder/board deduction treats both as one
        ' input.
        Dim girderJcl As Collection = Nothing

        ' Zero-started outputs of GetPoleModuleOverGirderAndBoardArea, read only in the second
        ' branch; any value the call leaves alone adds nothing to the subtraction.
        Dim garbColLTMj As Double = 0 '圆裂台墩柱自身面积叠加
        Dim garbJsjMj As Double = 0 '卷扬机墩柱自身面积叠加
        Dim garbBoardMj As Double = 0
        Dim garbGirderMj As Double = 0
        Dim garbGBoardMj As Double = 0
        Dim garbTWallMJ As Double = 0

        ' Created up front so it is never Nothing; the area calls add detection data to it and
        ' GetDedectionsCheckContent reads it at the end.
        Dim colJSJResult As New Collection

        Dim colKPoleResult As Collection = Nothing
        Dim colQPoleResult As Collection = Nothing
        Dim colGPoleResult As Collection = Nothing

        ' With a Nothing or empty rule list, nothing is deducted and blnStart stays False, so only
        ' isGenericModel can send the work to GetPoleSubArea.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' Each rule name is fetched by number from EncodedStrings and matched against arrRule;
            ' a match copies that category's class-level collection into interElemInfo or a local.
            If arrRule.Contains(EncodedStrings.GetText(7570)) Then
                interElemInfo.listInterRFQPole = colRFQPole

                colKPoleResult = colKPole
            End If

            If arrRule.Contains(EncodedStrings.GetText(14850)) Then
                colGPoleResult = colGPole
            End If

            If arrRule.Contains(EncodedStrings.GetText(7582)) Then
                colQPoleResult = colQPole
            End If
            ' Pole collections whose rule did not match are still Nothing here, so only the
            ' selected groups are merged into colInterPole.
            AddTwoCollection(colKPoleResult, colGPoleResult, interElemInfo.colInterPole)
            AddTwoCollection(colQPoleResult, Nothing, interElemInfo.colInterPole)

            '所有墩柱
            If arrRule.Contains(EncodedStrings.GetText(4652)) Then
                ' Runs after the merge above and replaces colInterPole outright, so the all-poles
                ' rule overrides the separate pole groups.
                interElemInfo.colInterPole = colPole
                interElemInfo.listInterRFQPole = colRFQPole
            End If

            '面层S1
            If arrRule.Contains(EncodedStrings.GetText(10960)) Then
                ' These categories are filtered against curEle and not passed whole; only a
                ' non-empty filtered result switches the method to the GetPoleSubArea path.
                interElemInfo.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If interElemInfo.colInterZM IsNot Nothing AndAlso interElemInfo.colInterZM.Count > 0 Then blnStart = True
            End If

            '埋头胶
            If arrRule.Contains(EncodedStrings.GetText(7518)) Then
                interElemInfo.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If interElemInfo.colInterMTJ IsNot Nothing AndAlso interElemInfo.colInterMTJ.Count > 0 Then blnStart = True
            End If

            '设备基础B1
            If arrRule.Contains(EncodedStrings.GetText(10946)) Then
                interElemInfo.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If interElemInfo.colInterSBJC IsNot Nothing AndAlso interElemInfo.colInterSBJC.Count > 0 Then blnStart = True
            End If

            '吊篮基础I1/I2
            If arrRule.Contains(EncodedStrings.GetText(7532)) OrElse arrRule.Contains(EncodedStrings.GetText(7556)) Then
                interElemInfo.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If interElemInfo.colInterDLJC IsNot Nothing AndAlso interElemInfo.colInterDLJC.Count > 0 Then blnStart = True
            End If

            '卷扬机基础K2T/K2X
            If arrRule.Contains(EncodedStrings.GetText(7602)) Then
                interElemInfo.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If interElemInfo.colInterJSJ IsNot Nothing AndAlso interElemInfo.colInterJSJ.Count > 0 Then blnStart = True
            End If

            '井口笼子SRJKLZ2
            If arrRule.Contains(EncodedStrings.GetText(7614)) Then
                interElemInfo.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If interElemInfo.colInterJCL IsNot Nothing AndAlso interElemInfo.colInterJCL.Count > 0 Then blnStart = True
            End If

            '天线基础G1/G2
            If arrRule.Contains(EncodedStrings.GetText(7480)) OrElse arrRule.Contains(EncodedStrings.GetText(7504)) Then
                interElemInfo.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If interElemInfo.colInterTXJC IsNot Nothing AndAlso interElemInfo.colInterTXJC.Count > 0 Then blnStart = True
            End If

            '柱顶D1
            If arrRule.Contains(EncodedStrings.GetText(7636)) Then
                interElemInfo.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If interElemInfo.colInterZD IsNot Nothing AndAlso interElemInfo.colInterZD.Count > 0 Then blnStart = True
            End If

            '剪力墙TWALL
            If arrRule.Contains(EncodedStrings.GetText(4660)) Then
                ' Walls, girders, boards and landings are passed unfiltered and do not set
                ' blnStart, so on their own they leave the calculation on the second branch.
                interElemInfo.colInterTWall = colTwall
            End If

            '大梁
            If arrRule.Contains(EncodedStrings.GetText(4702)) Then
                interElemInfo.colInterGirder = colGirder
                interElemInfo.listInterRFQGirder = colRFQGirder
            End If

            '板
            If arrRule.Contains(EncodedStrings.GetText(4678)) Then
                interElemInfo.colInterBoard = colFloor
            End If

            '落地楼梯
            If arrRule.Contains(EncodedStrings.GetText(12894)) Then
                interElemInfo.colInterStairsLanding = colStairsLanding
            End If

            ' Must come after both the girder and the JCL rules have been applied; moved earlier,
            ' girderJcl would miss whichever group was filled later.
            AddTwoCollection(interElemInfo.colInterGirder, interElemInfo.colInterJCL, girderJcl)

            '逃生孔
            If arrRule.Contains(EncodedStrings.GetText(11426)) Then
                ' Only when this rule matches does colLJYParam reach the girder/board call;
                ' otherwise colLJYResult stays Nothing.
                colLJYResult = colLJYParam
                interElemInfo.colInterLJY = colLJY
            End If

            '圆钻
            If arrRule.Contains(EncodedStrings.GetText(11030)) Then
                interElemInfo.colInterYZZ = colYZZ
            End If

            '圆芯轮
            If arrRule.Contains(EncodedStrings.GetText(11042)) Then
                interElemInfo.colInterYZL = colYZL
            End If

            '圆槽钢
            If arrRule.Contains(EncodedStrings.GetText(11054)) Then
                ' This rule and the next both write into colInterYZQ, so the two kinds of steel
                ' share one deduction collection.
                CopyCollection(colYZQ, interElemInfo.colInterYZQ)
            End If

            '圆内圈钢
            If arrRule.Contains(EncodedStrings.GetText(11066)) Then
                CopyCollection(colYZNEQ, interElemInfo.colInterYZQ)
            End If

            '圆边钢
            If arrRule.Contains(EncodedStrings.GetText(11082)) Then
                interElemInfo.colInterYZB = colYZB
            End If

            '圆圆头板
            If arrRule.Contains(EncodedStrings.GetText(11094)) Then
                interElemInfo.colInterYZYTB = colYZYTB
                ' Unlike the YZZ, YZL, YZQ and YZB groups above, these last three ring parts also
                ' switch on the GetPoleSubArea path when present.
                If interElemInfo.colInterYZYTB IsNot Nothing AndAlso interElemInfo.colInterYZYTB.Count > 0 Then blnStart = True
            End If

            '圆扣板
            If arrRule.Contains(EncodedStrings.GetText(11110)) Then
                interElemInfo.colInterYZKTB = colYZKTB
                If interElemInfo.colInterYZKTB IsNot Nothing AndAlso interElemInfo.colInterYZKTB.Count > 0 Then blnStart = True
            End If

            '圆裂台
            If arrRule.Contains(EncodedStrings.GetText(11126)) Then
                interElemInfo.colInterYZLT = colYZLT
                If interElemInfo.colInterYZLT IsNot Nothing AndAlso interElemInfo.colInterYZLT.Count > 0 Then blnStart = True
            End If
        End If

        ' isGenericModel forces the first branch even when no attached part was found.
        If (blnStart OrElse isGenericModel) Then
            ' Returns one deduction value per category, already in the result's units, since they
            ' are subtracted below without any division.
            Dim resultInfo As PoleModuleInfo = GetPoleSubArea(cursolid, curFaceArr, True, interElemInfo, colJSJResult, countItem)

            ' Alternates text labels with values: radius and height appear divided by 1000, and
            ' the 24 deductions follow in the same order as the subtraction below.
            calcResult.formula = EncodedStrings.GetText(13440) & CTDbl(radius / 1000) & EncodedStrings.GetText(13678) & CTDbl(height / 1000) & EncodedStrings.GetText(11170) & CTDbl(resultInfo.InterYZZModule) & EncodedStrings.GetText(11186) & CTDbl(resultInfo.InterYZLModule) & EncodedStrings.GetText(11202) & CTDbl(resultInfo.InterYZQModule) &
                                 EncodedStrings.GetText(11218) & CTDbl(resultInfo.InterYZNEQModule) & EncodedStrings.GetText(11256) & CTDbl(resultInfo.InterYZBModule) & EncodedStrings.GetText(11272) & CTDbl(resultInfo.InterYZYTBModule) & EncodedStrings.GetText(11292) & CTDbl(resultInfo.InterYZKTBModule) & EncodedStrings.GetText(11312) & CTDbl(resultInfo.InterYZLTModule) &
                                 EncodedStrings.GetText(7692) & CTDbl(resultInfo.InterMTJModule) & EncodedStrings.GetText(7710) & CTDbl(resultInfo.InterDLJCModule) & EncodedStrings.GetText(7728) & CTDbl(resultInfo.InterZDModule) & EncodedStrings.GetText(7754) & CTDbl(resultInfo.InterJSJModule) &
                                 EncodedStrings.GetText(7770) & CTDbl(resultInfo.InterJCLModule) & EncodedStrings.GetText(7786) & CTDbl(resultInfo.InterTXJCModule) & EncodedStrings.GetText(11238) & CTDbl(resultInfo.InterSBJCModule) & EncodedStrings.GetText(11344) & CTDbl(resultInfo.InterZMModule) &
                                 EncodedStrings.GetText(7742) & CTDbl(resultInfo.InterPoleModule) & EncodedStrings.GetText(5534) & CTDbl(resultInfo.InterTWallModule) & EncodedStrings.GetText(7834) & CTDbl(resultInfo.InterGirderModule) & EncodedStrings.GetText(27762) & CTDbl(resultInfo.InterRFQGirderModule) &
                                 EncodedStrings.GetText(7860) & CTDbl(resultInfo.InterBoardModule) & EncodedStrings.GetText(13718) & CTDbl(resultInfo.InterStairsLandingModule) & EncodedStrings.GetText(13524) & CTDbl(resultInfo.InterMCDModule) & EncodedStrings.GetText(11486) & CTDbl(resultInfo.InterLJYModule)

            ' Uses 3.14 for pi and divides by 1000 twice. Example: radius 500 and height 3000 give
            ' 500 × 3.14 × 2 × 3000 = 9,420,000, so 9.42 before the deductions are taken off.
            calcResult.result = radius * 3.14 * 2 * height / 1000 / 1000 - (resultInfo.InterYZZModule + resultInfo.InterYZLModule + resultInfo.InterYZQModule + resultInfo.InterYZNEQModule + resultInfo.InterYZBModule +
                resultInfo.InterYZYTBModule + resultInfo.InterYZKTBModule + resultInfo.InterYZLTModule + resultInfo.InterMTJModule + resultInfo.InterDLJCModule + resultInfo.InterZDModule + resultInfo.InterJSJModule + resultInfo.InterJCLModule +
                resultInfo.InterTXJCModule + resultInfo.InterSBJCModule + resultInfo.InterZMModule + resultInfo.InterPoleModule + resultInfo.InterTWallModule + resultInfo.InterGirderModule + resultInfo.InterRFQGirderModule +
                resultInfo.InterBoardModule + resultInfo.InterStairsLandingModule + resultInfo.InterMCDModule + resultInfo.InterLJYModule)
        Else
            ' Zero-started outputs of GetPoleModuleOverWallPoleArea; each is subtracted later, so
            ' one left untouched has no effect.
            Dim curInterPolezz As Double = 0
            Dim curInterPoleyz As Double = 0
            Dim curInterPoleyc As Double = 0
            Dim curInterPoleL As Double = 0
            Dim curInterPoleH As Double = 0
            Dim curInterPoleK As Double = 0
            Dim curInterPoleYzz As Double = 0

            ' Must run before the girder/board call below; both receive the same listOverObject
            ' and colJSJResult, and this call's return value is one more deduction.
            Dim interPoleModule As Double = GetPoleModuleOverWallPoleArea(curEle, interElemInfo.colInterYZZ,
                                             interElemInfo.colInterYZL, interElemInfo.colInterYZQ,
                                             interElemInfo.colInterTWall, interElemInfo.colInterPole,
                                             interElemInfo.listInterRFQPole,
                                             Nothing, False, False,
                                             Nothing,
                                             False, PubModule.CGCondition,
                                             listOverObject, curInterPolezz, curInterPoleyz,
                                             curInterPoleyc, curInterPoleYzz,
                                             curInterPoleK, colJSJResult,
                                             curInterPoleH, interElemInfo.colInterYZB,
                                             curInterPoleL)

            ' Girders and JCL go in together as girderJcl; the areas come back through the garb
            ' variables, which share the raw units of radius × height.
            GetPoleModuleOverGirderAndBoardArea(curEle, mbGirderCondition, interElemInfo.colInterBoard, girderJcl,
            interElemInfo.listInterRFQGirder, interElemInfo.colInterStairsLanding, False, False, False, PubModule.CGCondition,
            listOverObject, colLJYResult, Nothing, garbBoardMj, garbColLTMj, garbGirderMj, garbTWallMJ, garbGBoardMj, garbJsjMj, colJSJResult)

            ' Here every deduction is shown divided by 1000 twice, matching the raw units in which
            ' the result subtracts them.
            calcResult.formula = EncodedStrings.GetText(13440) & CTDbl(radius / 1000) & EncodedStrings.GetText(13678) & CTDbl(height / 1000) & EncodedStrings.GetText(23148) & CTDbl(curInterPolezz / 1000 / 1000) &
                     EncodedStrings.GetText(23168) & CTDbl(curInterPoleyz / 1000 / 1000) & EncodedStrings.GetText(23188) & CTDbl(curInterPoleyc / 1000 / 1000) & EncodedStrings.GetText(23208) & CTDbl(curInterPoleL / 1000 / 1000) &
                     EncodedStrings.GetText(23232) & CTDbl(curInterPoleH / 1000 / 1000) & EncodedStrings.GetText(4854) & CTDbl(curInterPoleYzz / 1000 / 1000) & EncodedStrings.GetText(27826) & CTDbl(curInterPoleK / 1000 / 1000) & EncodedStrings.GetText(4870) & CTDbl(interPoleModule / 1000 / 1000) &
                     EncodedStrings.GetText(5000) & CTDbl(garbColLTMj / 1000 / 1000) & EncodedStrings.GetText(27762) & CTDbl(garbGirderMj / 1000 / 1000) & EncodedStrings.GetText(13736) & CTDbl(garbGBoardMj / 1000 / 1000) &
                     EncodedStrings.GetText(4964) & CTDbl(garbBoardMj / 1000 / 1000) & EncodedStrings.GetText(13756) & CTDbl(garbTWallMJ / 1000 / 1000) & EncodedStrings.GetText(13778) & CTDbl(garbJsjMj / 1000 / 1000)

            ' All 14 deductions are subtracted in raw units before the single conversion. Example:
            ' 9,420,000 minus a 420,000 girder overlap, divided by 1,000,000, gives 9.0.
            calcResult.result = (radius * 3.14 * 2 * height - curInterPolezz - curInterPoleyz - curInterPoleyc - curInterPoleL - curInterPoleH - curInterPoleYzz - curInterPoleK -
                                interPoleModule - garbColLTMj - garbGBoardMj - garbBoardMj - garbTWallMJ - garbJsjMj - garbGirderMj) / 1000 / 1000

        End If

        '钢筋侦测校验
        GetDedectionsCheckContent(curFaceArr, colJSJResult, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
#End Region

#Region "自由墩断面面积计算-加建筑垃圾井"
    ''' <summary>
    ''' Shares the calcResult and colJSJResult pattern with CalcKJZCircleArea, but only the board
    ''' rule in arrRule has any effect.
    ''' </summary>
    Private Sub CalcKJZCircleJSJ(elem As Element, cursolid As Solid, curFaceArr As FaceArray, radius As Double, zcHeight As Double, arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String)
        ' Stays Nothing unless the board rule is present, and in that case GetPoleBoardAverPly
        ' receives no floor collection.
        Dim colLCCJ As Collection = Nothing
        Dim colJSJResult As New Collection

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            '板
            If arrRule.Contains(EncodedStrings.GetText(4678)) Then
                colLCCJ = colFloor
            End If
        End If

        ' Supplies the average board thickness, which is taken off the height so that board depth
        ' is left out of the area.
        Dim averagePly As Double = GetPoleBoardAverPly(curEle, CurGraphy, colLCCJ, Nothing, Nothing, Nothing, False, PubModule.CGCondition, 0, 0, 0, 0, colJSJResult)

        calcResult.formula = EncodedStrings.GetText(27994) & CTDbl(radius / 1000) & EncodedStrings.GetText(28010) & CTDbl(height / 1000) & EncodedStrings.GetText(5504) & CTDbl(averagePly / 1000) & EncodedStrings.GetText(5344)
        ' Perimeter plus 3600, times height less thickness. Example: radius 500, height 3000 and
        ' thickness 200 give (3140 + 3600) × 2800 = 18,872,000, so 18.872.
        calcResult.result = ((radius * 3.14 * 2 + 3600) * (height - averagePly)) / 1000 / 1000

        '钢筋侦测校验
        GetDedectionsCheckContent(curFaceArr, colJSJResult, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

#End Region
End Class
