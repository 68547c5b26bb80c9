' Fills a CalcResult with a formula string and an area value for one girder element, but only when
' the support height lies above PubModule.CGCondition and at most zcHeightCondition, the section
' width×height is within crossCondition, the bottom ply is below plyCondition, sizeCondition is
' false and isAnGirder is false. The rule list arrRule decides which neighbouring element
' collections are placed on a GirderModuleInterElem and in local collections for deduction. If any
' of several intersecting families is found, a gross perimeter-times-length result is handed to
' CalcGirderMould and the method returns at once. Otherwise helper calls are given zeroed locals,
' point/parameter collections and the shared listInterCurveElem to work with. A final branch then
' picks one of four formulas by hasBottom and needCalcParalCGInHeight, and two check routines add
' their content to the result.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports CptLib
Imports Graphics2DLib
Imports RevitCXConversionLib
Imports System.Math
Imports Autodesk.Revit.DB.Structure
Imports ElevationLib
Partial Public Class GriderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' 牛腿
    ''' </summary>
    Private Sub CalcKjlCGArea(ByVal listSideFace As List(Of Face), _
                                  ByVal bottom As Face,
                                     ByVal girderSides() As GraphicsBlock,
                                          ByVal dtLines() As GraphicsBlock,
                                             ByVal xs As Integer,
                                          ByVal isAnGirder As Boolean,
                                         ByVal zcheight As Double,
                                     ByVal arrRule As ArrayList,
                                         ByVal thickestBoardPly As Double,
                                     ByVal colParallelGirder As Collection,
                                     ByVal colParallelGirderParam As Collection,
                                     ByVal colCrossGirder1 As Collection,
                                     ByVal colCrossGirder2 As Collection,
                                     ByVal endCrossGirder As Collection,
                                     ByVal colEndCrossWall As Collection,
                                     ByVal colTYTGParam As Collection,
                                     ByVal colYXParam As Collection,
                                     ByVal colLJYParam As Collection,
                                     ByVal cgSplitMethod As CalcMethod,
                                     ByVal cgAddFloorMethod As CalcMethod,
                                     ByRef calcResult As CalcResult,
                                     ByVal countItem As String,
                                     ByVal plyCondition As Double,
                                     ByVal crossCondition As Double,
                                     ByVal zcHeightCondition As Double,
                                     ByVal sizeCondition As Boolean,
                                     ByVal characteristic As String)
        ' Deduction lengths and areas all start at zero. A term stays zero unless a helper below
        ' writes it, so a rule that is not enabled drops its term out of the final formula without
        ' changing the result.
        Dim hjdLen As Double = 0
        Dim paralCGLen As Double = 0
        Dim paralCGArea As Double = 0
        Dim paralCGAddArea As Double = 0
        Dim crossGirderLen1 As Double = 0
        Dim crossGirderLen2 As Double = 0
        Dim crossGirderArea As Double = 0
        Dim sideSubArea As Double = 0
        Dim sideSubArea1 As Double = 0
        Dim sideSubArea2 As Double = 0
        Dim sideSubArea3 As Double = 0
        Dim sideSubArea4 As Double = 0
        Dim bottomSubArea As Double = 0
        Dim bottomMouldArea As Double = 0
        Dim paralCGWidth As Double = 0
        Dim crossGirderWidth As Double = 0
        Dim endGirderLen As Double = 0
        '预处理
        Dim inter As New GirderModuleInterElem
        ' isHasFamily selects the early-return shortcut further down. It becomes True only when a
        ' rule is present and its collection is non-empty, or, for columns, holds a slanted one.
        Dim isHasFamily As Boolean = False
        Dim colInterYP As Collection = Nothing
        Dim inter_pole As Collection = Nothing
        Dim inter_girder As Collection = Nothing
        Dim inter_girder_param As Collection = Nothing
        Dim inter_board As Collection = Nothing
        Dim inter_twall As Collection = Nothing
        Dim inter_hjd As Collection = Nothing
        Dim inter_TYTG As Collection = Nothing
        Dim colInterYXParam As Collection = Nothing
        Dim colInterLJYParam As Collection = Nothing
        Dim colInterLJY As Collection = Nothing
        Dim colInterStairsLanding As Collection = Nothing
        ' When both this flag and needCalcCrossGridLine are set, the parallel-girder path wins,
        ' because the cross-grid path is only entered while this flag is False.
        Dim needCalcParalCGInHeight As Boolean = False
        '是否需要计算横截线与梁挨着，如果挨着那么绝对不扣除横截线与梁重合的部分长度
        Dim needCalcCrossGridLine As Boolean = False
        Dim hasBottom As Boolean = False
        '是否需要按高度来统计根数
        Dim isNotGreaterThanCGheghtCount As Boolean = False
        ' Shared by every helper call below and finally passed to GetDedectionsCheckContent, so
        ' the elements each helper records appear in the check output.
        Dim listInterCurveElem As New Collection
        '计算梁与轴网重合处模板面积所用TWALL
        Dim isCalcTwallArea As Boolean = False
        Dim isCalcTwall As Boolean = False
        Dim isCalcTwallBottomArea As Boolean = False
        Dim isCalcMTJBottomArea As Boolean = False
        '底部板件面积
        Dim bottomBoardlpy As Double = 0
        ' A Nothing or empty rule list leaves every flag False and every intersection collection
        ' Nothing, so only the bare girder faces are measured.
        If Not arrRule Is Nothing Then
            If arrRule.Count > 0 Then
                If arrRule.Contains(LINQ_XString(4652)) Then
                    inter_pole = colKQZ
                    inter.colInterPole = colKQZ
                    ' Counter for slanted columns. Only its being above zero matters, so one
                    ' slanted FamilyInstance in colKQZ is enough to force the shortcut. Non-family
                    ' elements and straight columns are ignored.
                    Dim tpole As Double = 0
                    For Each ele As Element In colKQZ
                        If TypeOf ele Is FamilyInstance Then
                            If CType(ele, FamilyInstance).IsSlantedColumn Then
                                tpole += 1
                            End If
                        End If
                    Next
                    If tpole > 0 Then
                        isHasFamily = True
                    End If
                End If
                If arrRule.Contains(LINQ_XString(10960)) Then
                    ' FilterIntersectElement is given curEle with the candidate collection, and
                    ' only a non-empty return sets isHasFamily. The same pattern repeats for the
                    ' other filtered collections below.
                    inter.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If Not inter.colInterZM Is Nothing AndAlso inter.colInterZM.Count > 0 Then
                        isHasFamily = True
                    End If
                End If
                If arrRule.Contains(LINQ_XString(12908)) Then
                    ' Unlike the filtered collections, the stairs collection is taken whole, so
                    ' any stairs at all trigger the shortcut.
                    inter.colInterStairs = colStairs
                    If Not inter.colInterStairs Is Nothing AndAlso inter.colInterStairs.Count > 0 Then
                        isHasFamily = True
                    End If
                End If
                If arrRule.Contains(LINQ_XString(12756)) Then
                    ' Several rules point inter_twall at colTwall. They differ only in which of
                    ' the four TWALL flags they set, and those flags are passed on to
                    ' CalcGirderMould, CalcModulePoleWallArea and the polygon routine.
                    inter_twall = colTwall
                    inter.colInterTWall = colTwall
                    isCalcTwallArea = True
                End If
                If arrRule.Contains(LINQ_XString(4660)) OrElse
                    arrRule.Contains(LINQ_XString(12776)) Then
                    inter_twall = colTwall
                    inter.colInterTWall = colTwall
                    isCalcTwall = True
                End If
                If arrRule.Contains(LINQ_XString(12918)) Then
                    inter_twall = colTwall
                    inter.colInterTWall = colTwall
                    isCalcTwallBottomArea = True
                End If
                If arrRule.Contains(LINQ_XString(7518)) Then
                    inter.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If Not inter.colInterMTJ Is Nothing AndAlso inter.colInterMTJ.Count > 0 Then
                        isHasFamily = True
                    End If
                End If
                If arrRule.Contains(LINQ_XString(7532)) OrElse
                    arrRule.Contains(LINQ_XString(7556)) Then
                    inter.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If Not inter.colInterDLJC Is Nothing AndAlso inter.colInterDLJC.Count > 0 Then
                        isHasFamily = True
                    End If
                End If
                If arrRule.Contains(LINQ_XString(7602)) Then
                    inter.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                    If Not inter.colInterJSJ Is Nothing AndAlso inter.colInterJSJ.Count > 0 Then
                        isHasFamily = True
                    End If
                End If
                If arrRule.Contains(LINQ_XString(7614)) Then
                    inter.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If Not inter.colInterJCL Is Nothing AndAlso inter.colInterJCL.Count > 0 Then
                        isHasFamily = True
                    End If
                End If
                If arrRule.Contains(LINQ_XString(7480)) OrElse arrRule.Contains(LINQ_XString(7504)) Then
                    inter.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                    If Not inter.colInterTXJC Is Nothing AndAlso inter.colInterTXJC.Count > 0 Then
                        isHasFamily = True
                    End If
                End If
                If arrRule.Contains(LINQ_XString(10946)) Then
                    inter.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                    If Not inter.colInterSBJC Is Nothing AndAlso inter.colInterSBJC.Count > 0 Then
                        isHasFamily = True
                    End If
                End If
                If arrRule.Contains(LINQ_XString(12806)) Then
                    inter_twall = colTwall
                    inter.colInterTWall = colTwall
                    isCalcMTJBottomArea = True
                End If
                If arrRule.Contains(LINQ_XString(4702)) Then
                    ' inter_girder can also be set by either of the two girder rules further down.
                    ' Assigning it more than once is harmless, since the same colGirder is used
                    ' each time.
                    inter_girder = colGirder
                End If
                If arrRule.Contains(LINQ_XString(4678)) Then
                    inter_board = colFloor
                    inter.colInterBoard = colFloor
                    '底部板件
                    bottomBoardlpy = thickestBoardPly
                End If
                If arrRule.Contains(LINQ_XString(8316)) Then
                    inter_hjd = colHJD
                    inter.colInterHJD = colHJD
                End If
                If arrRule.Contains(LINQ_XString(12828)) Then
                    ' The local receives the parameter collection colTYTGParam, which is later
                    ' passed to GetGirderSideSubModule, while inter receives the element
                    ' collection colTYTG.
                    inter_TYTG = colTYTGParam
                    inter.colInterTYTG = colTYTG
                End If
                If arrRule.Contains(LINQ_XString(4740)) Then
                    hasBottom = True
                End If
                ' Supplies both cross-girder collections to inter and enables the
                ' parallel-girder-in-height path.
                If arrRule.Contains(LINQ_XString(12956)) Then
                    inter_girder = colGirder
                    inter_girder_param = colParallelGirderParam
                    inter.colInterGirder1 = colCrossGirder1
                    inter.colInterGirder2 = colCrossGirder2
                    needCalcParalCGInHeight = True
                End If
                ' Supplies only the first cross-girder collection to inter, so the second one
                ' keeps whatever the previous rule left there.
                If arrRule.Contains(LINQ_XString(12968)) Then
                    inter_girder = colGirder
                    inter_girder_param = colParallelGirderParam
                    inter.colInterGirder1 = colCrossGirder1
                    needCalcCrossGridLine = True
                End If
                If arrRule.Contains(LINQ_XString(12980)) Then
                    isNotGreaterThanCGheghtCount = True
                End If
                If arrRule.Contains(LINQ_XString(12894)) Then
                    colInterStairsLanding = colStairsLanding
                    inter.colInterStairsLanding = colStairsLanding
                End If
                If arrRule.Contains(LINQ_XString(12992)) Then
                    colInterYXParam = colYXParam
                    inter.colInterYX = colYX
                End If
                If arrRule.Contains(LINQ_XString(11426)) Then
                    colInterLJYParam = colLJYParam
                    colInterLJY = colLJY
                    inter.colInterLJY = colLJY
                End If
                If arrRule.Contains(LINQ_XString(13002)) Then
                    colInterYP = colYP
                    inter.colInterYP = colYP
                End If
                If arrRule.Contains(LINQ_XString(11030)) Then
                    inter.colInterYZZ = colYZZ
                End If
                If arrRule.Contains(LINQ_XString(11042)) Then
                    inter.colInterYZL = colYZL
                End If
                If arrRule.Contains(LINQ_XString(11054)) Then
                    ' Both this rule and the next use inter.colInterYZQ as the CopyCollection
                    ' target, so that single collection is what later deductions see for either
                    ' rule.
                    CopyCollection(colYZQ, inter.colInterYZQ)
                End If
                If arrRule.Contains(LINQ_XString(11066)) Then
                    CopyCollection(colYZNEQ, inter.colInterYZQ)
                End If
                If arrRule.Contains(LINQ_XString(11082)) Then
                    inter.colInterYZB = colYZB
                End If
                If arrRule.Contains(LINQ_XString(11094)) Then
                    ' These three collections are taken unfiltered, and any non-empty one sends
                    ' the girder down the shortcut.
                    inter.colInterYZYTB = colYZYTB
                    If Not inter.colInterYZYTB Is Nothing AndAlso inter.colInterYZYTB.Count > 0 Then
                        isHasFamily = True
                    End If
                End If
                If arrRule.Contains(LINQ_XString(11110)) Then
                    inter.colInterYZKTB = colYZKTB
                    If Not inter.colInterYZKTB Is Nothing AndAlso inter.colInterYZKTB.Count > 0 Then
                        isHasFamily = True
                    End If
                End If
                If arrRule.Contains(LINQ_XString(11126)) Then
                    inter.colInterYZLT = colYZLT
                    If Not inter.colInterYZLT Is Nothing AndAlso inter.colInterYZLT.Count > 0 Then
                        isHasFamily = True
                    End If
                End If
            End If
        End If
        '预处理
        Dim yzzArea As Double = 0
        Dim tgcl_yArea As Double = 0
        Dim yzqArea As Double = 0
        Dim yzlArea As Double = 0
        Dim yzbArea As Double = 0
        Dim tgcl_yAreaForHjd As Double = 0
        Dim tgcl_yAreaForday As Double = 0
        '所有结果乘以次数
        Dim times As Integer = 0
        ' The tests below read PubModule.CGCondition and PubModule.ZJCCondition after this call,
        ' so it must stay ahead of them.
        GetJLCGZJCCondition(PubModule.JLCGConditions, PubModule.JLZJCConditions, zcheight, PubModule.CGCondition, PubModule.ZJCCondition)

        ' All limits must hold together. The height must be strictly above CGCondition and at most
        ' zcHeightCondition, the section area width*height at most crossCondition, and the ply
        ' strictly below plyCondition. Example: with CGCondition 3600 and zcHeightCondition 8000,
        ' 3600 is rejected and 5000 is accepted. A 300×600 section gives 180000, which passes only
        ' if crossCondition is at least that.
        If zcheight > PubModule.CGCondition AndAlso zcheight <= zcHeightCondition AndAlso width * height <= crossCondition AndAlso Not sizeCondition And bottomBoardlpy < plyCondition AndAlso Not isAnGirder Then
            ' Shortcut: the detailed deduction below is skipped, a gross area is written, and
            ' CalcGirderMould receives inter, the flags and calcResult to finish it. The Return
            ' also skips the two check calls at the end of the method.
            If isHasFamily AndAlso Not isAnGirder Then
                If isGirderAmountByHeight AndAlso zcheight > PubModule.CGCondition Then
                    calcResult.remark += "梁高" & CTDbl(zcheight) & "底部找平层只算一遍，不乘以次数统计工程量 "
                End If
                If PubModule.ZJCCondition > 0 Then
                    calcResult.remark += GetAddfloor(CInt(zcheight), CInt(PubModule.CGCondition), PubModule.ZJCCondition, cgAddFloorMethod.mode, times) & "层  "
                    calcResult.characteristic = characteristic & "层=" & times & "层  "
                End If
                ' Gross area is two sides plus the soffit with a bottom, else two sides only.
                ' Example: width 300, height 600, length 6000 gives (2×0.6+0.3)×6 = 9.0 with a
                ' bottom and 2×0.6×6 = 7.2 without.
                If hasBottom Then
                    calcResult.formula = LINQ_XString(14322) & CTDbl(width / 1000) & LINQ_XString(14336) & CTDbl(height / 1000) & LINQ_XString(14350) & CTDbl(length / 1000)
                    calcResult.result = (2 * (height / 1000) + width / 1000) * (length / 1000)
                Else
                    calcResult.formula = LINQ_XString(14374) & CTDbl(height / 1000) & LINQ_XString(14386) & CTDbl(length / 1000)
                    calcResult.result = 2 * (height / 1000) * (length / 1000)
                End If
                CalcGirderMould(inter, isCalcTwallArea, isCalcTwall, isCalcTwallBottomArea, isCalcMTJBottomArea, hasBottom, isNotGreaterThanCGheghtCount, countItem, calcResult)
                ' Runs after CalcGirderMould, so whatever it left in calcResult is what gets
                ' wrapped in parentheses with the count appended after a division sign, and the
                ' numeric result is multiplied by that same count.
                If cgSplitMethod.mode = "二等分" Then
                    calcResult.formula = "(" & calcResult.formula + ")÷" + CStr(times)
                    calcResult.result *= times
                End If
                Return
            End If
            If isGirderAmountByHeight Then
                calcResult.remark += "梁高" & CTDbl(zcheight) & "底部找平层只算一遍，不乘以次数统计工程量 "
            End If
            Dim hjdArcs() As GraphicsBlock = Nothing
            Dim hjdPts As Collection = Nothing
            Dim hjdAreaParam As Collection = Nothing
            Dim tgclYParamForHjdRemove As Collection = Nothing
            Dim hjdsegments As Collection = Nothing
            ' Must run first: its arcs and points seed the three parameter collections and go to
            ' CalcModulePoleWallArea. Moving it later would give those helpers Nothing inputs.
            hjdLen = CalcHJDLen1(inter_hjd, hjdArcs, hjdPts, hjdsegments, listInterCurveElem)
            ' Both collections start from the same points but are kept separate, one for each
            ' girder side further down.
            AddParam(hjdAreaParam, hjdPts)
            AddParam(tgclYParamForHjdRemove, hjdPts)
            CalcModulePoleWallArea(curEle, girderSides, hasBottom, False, isCalcTwallArea, isCalcTwall, isCalcTwallBottomArea, isCalcMTJBottomArea,
                                   inter.colInterYZL, inter_pole, inter_twall, False, PubModule.CGCondition, zcDownHeight,
                                   hjdArcs, tgcl_yArea, tgcl_yAreaForHjd, tgcl_yAreaForday, hjdPts, hjdAreaParam, tgclYParamForHjdRemove, listInterCurveElem,
                                   yzqArea, inter.colInterYZQ, yzbArea, inter.colInterYZB, yzlArea, yzzArea, inter.colInterYZZ)
            Dim crossParam As Collection = Nothing
            ' Parallel-girder path: it measures the length, area and width of girders in height,
            ' then appends crossParam to all three point/parameter collections, so the side
            ' deduction calls that follow receive those zones as well.
            If needCalcParalCGInHeight Then
                GetCrossGirderLengthArea2017_New(curEle, girderSides, hasBottom, False, hjdArcs, hjdAreaParam, tgclYParamForHjdRemove, inter_girder,
                                                 paralCGLen, paralCGArea, paralCGWidth, crossParam, paralCGAddArea, 0, listInterCurveElem)
                AddParam(hjdPts, crossParam)
                AddParam(hjdAreaParam, crossParam)
                AddParam(tgclYParamForHjdRemove, crossParam)
            End If
            If Not needCalcParalCGInHeight Then
                ' Entered only when the parallel path is off. Cross-girder lengths come back in
                ' two groups, SubEndPointGirder then adjusts them with the end-girder data, and
                ' crossParam is appended the same way.
                If needCalcCrossGridLine Then
                    Dim crossGirders1 As New ElementArray
                    Dim crossGirders2 As New ElementArray
                    Dim endCrossParam As Collection = Nothing
                    GetCrossGirderLength(inter_girder, girderSides, hasBottom, hjdAreaParam, tgclYParamForHjdRemove, hjdArcs,
                                         crossGirderLen1, crossGirderLen2, crossGirders1, crossGirders2, crossParam, crossGirderWidth, crossGirderArea, endCrossParam, listInterCurveElem)
                    SubEndPointGirder(curEle, hjdArcs, crossGirders1, crossGirders2, crossGirderLen2, crossGirderLen1, endGirderLen, crossParam, endCrossParam, listInterCurveElem)
                    AddParam(hjdPts, crossParam)
                    AddParam(hjdAreaParam, crossParam)
                    AddParam(tgclYParamForHjdRemove, crossParam)
                End If
            End If
            ' Written by both side calls and then added to the girder areas below.
            Dim sideBottomArea As Double = 0
            ' Each side is passed separately: side 0 with hjdAreaParam and side 1 with
            ' tgclYParamForHjdRemove. Both add to sideSubArea and share the same sub-area locals.
            ' A Nothing girderSides skips both, leaving those areas at zero.
            If Not girderSides Is Nothing Then
                sideSubArea += GetGirderSideSubModule(curEle, girderSides(0), xs, inter_board, colInterStairsLanding, colParallelGirder, inter_girder_param, hjdAreaParam,
                                                      inter_TYTG, colInterYXParam, colInterLJYParam, colInterYP, False,
                                                      sideBottomArea, sideSubArea1, sideSubArea2, sideSubArea3, bottomSubArea, sideSubArea4, listInterCurveElem)
                sideSubArea += GetGirderSideSubModule(curEle, girderSides(1), xs, inter_board, colInterStairsLanding, colParallelGirder, inter_girder_param, tgclYParamForHjdRemove,
                                                      inter_TYTG, colInterYXParam, colInterLJYParam, colInterYP, False,
                                                      sideBottomArea, sideSubArea1, sideSubArea2, sideSubArea3, bottomSubArea, sideSubArea4, listInterCurveElem)
            End If
            If hasBottom Then
                ' Only with a bottom; it takes both the side-bottom and side sub-areas just
                ' gathered.
                bottomSubArea += GetGirderBottomSubArea(colInterLJY, hjdPts, inter_board, inter_girder_param, inter_girder_param, sideBottomArea, sideSubArea, listInterCurveElem)
            End If
            ' Added to both totals because only one of them, paralCGArea or crossGirderArea,
            ' appears in whichever final formula is chosen.
            paralCGArea += sideBottomArea
            crossGirderArea += sideBottomArea
            ' bottomMouldArea is reset and recomputed from the girder's polygon outline. In every
            ' final formula it is added rather than subtracted.
            If isNotGreaterThanCGheghtCount Then
                bottomMouldArea = 0
                Dim polyLength As Double = 0
                Dim polyWidth As Double = 0
                Dim polyArcs As Collection = Nothing
                Dim polyBottom As Face = Nothing
                Dim polyHeight As Double = 0
                Dim polyArea As Double = 0
                Dim polySideFaces As New List(Of Face)
                GetPolygonGirderMBLength(PubModule.m_app, curEle, polyLength, 0, polyWidth, polyArcs, polyBottom, polyHeight, polyArea, listSideFace, polySideFaces)
                GetPolygonGirderIntersectMouldArea2(curEle, isCalcTwallArea, isCalcTwall, isCalcTwallBottomArea, isCalcMTJBottomArea, isNotGreaterThanCGheghtCount,
                                                    polyArcs, inter, hasBottom, polyBottom, bottomMouldArea, listInterCurveElem, countItem, False)
            End If
        End If
        ' Four formulas are picked by hasBottom and needCalcParalCGInHeight, and each repeats the
        ' limit test. When the first block did not run, calcResult keeps only what the final check
        ' calls add.
        If hasBottom Then
            If needCalcParalCGInHeight Then
                If Not isAnGirder Then
                    If zcheight > PubModule.CGCondition AndAlso zcheight <= zcHeightCondition AndAlso width * height <= crossCondition And bottomBoardlpy < plyCondition AndAlso Not sizeCondition Then
                        If PubModule.ZJCCondition > 0 Then
                            calcResult.remark += GetAddfloor(CInt(zcheight), CInt(PubModule.CGCondition), PubModule.ZJCCondition, cgAddFloorMethod.mode, times) & "层  "
                            calcResult.characteristic = characteristic & "层=" & times & "层  "
                        End If
                        ' The formula text lists each term scaled the same way as the result
                        ' below. When a term is added to or dropped from the result, the matching
                        ' piece here needs the same change.
                        calcResult.formula = LINQ_XString(14322) & CTDbl(width / 1000) & LINQ_XString(14336) & CTDbl(height / 1000) &
                                             LINQ_XString(23274) & CTDbl(length / 1000) &
                                             LINQ_XString(14524) & CTDbl(paralCGLen / 1000) &
                                             LINQ_XString(14506) & CTDbl(hjdLen / 1000) &
                                             LINQ_XString(5564) & CTDbl(paralCGArea / 1000 / 1000) &
                                             LINQ_XString(23148) & CTDbl(yzzArea / 1000 / 1000) &
                                             LINQ_XString(23168) & CTDbl(tgcl_yArea / 1000 / 1000) &
                                             LINQ_XString(23188) & CTDbl(yzqArea / 1000 / 1000) &
                                             LINQ_XString(23208) & CTDbl(yzlArea / 1000 / 1000) &
                                             LINQ_XString(23232) & CTDbl(yzbArea / 1000 / 1000) &
                                             LINQ_XString(4854) & CTDbl(tgcl_yAreaForHjd / 1000 / 1000) &
                                             LINQ_XString(4870) & CTDbl(tgcl_yAreaForday / 1000 / 1000) &
                                             LINQ_XString(4964) & CTDbl(sideSubArea / 1000 / 1000) &
                                             LINQ_XString(13756) & CTDbl(sideSubArea1 / 1000 / 1000) &
                                             LINQ_XString(5108) & CTDbl(sideSubArea2 / 1000 / 1000) &
                                             LINQ_XString(13778) & CTDbl(bottomSubArea / 1000 / 1000) &
                                             LINQ_XString(14466) & CTDbl(sideSubArea3 / 1000 / 1000) &
                                             LINQ_XString(14452) & CTDbl(sideSubArea4 / 1000 / 1000) &
                                             LINQ_XString(14542) & CTDbl(paralCGAddArea / 1000 / 1000) &
                                             LINQ_XString(14422) & CTDbl(bottomMouldArea / 1000 / 1000)
                        ' Perimeter width+2×height over the length left after parallel girders and
                        ' hjdLen, plus the added areas, minus every deduction, then divided by
                        ' 1000 twice. Example: width 300, height 600, length 6000, paralCGLen 300
                        ' and all else 0 give 1500×5700 = 8550000, or 8.55.
                        calcResult.result = ((width + 2 * height) * (length - paralCGLen - hjdLen) + paralCGAddArea + bottomMouldArea -
                                             yzzArea - tgcl_yArea - yzqArea - yzlArea - yzbArea - paralCGArea - tgcl_yAreaForHjd - tgcl_yAreaForday -
                                             sideSubArea - sideSubArea1 - sideSubArea2 - bottomSubArea - sideSubArea3 - sideSubArea4) / 1000 / 1000
                        If cgSplitMethod.mode = "二等分" Then
                            calcResult.formula = "(" & calcResult.formula + ")÷" + CStr(times)
                            calcResult.result *= times
                        End If
                    End If
                End If
            ElseIf Not isAnGirder Then
                ' With a bottom but no parallel path, the cross-girder lengths are zero unless
                ' needCalcCrossGridLine ran its helpers.
                If zcheight > PubModule.CGCondition AndAlso zcheight <= zcHeightCondition AndAlso width * height <= crossCondition AndAlso Not sizeCondition And bottomBoardlpy < plyCondition Then
                    If PubModule.ZJCCondition > 0 Then
                        calcResult.remark += GetAddfloor(CInt(zcheight), CInt(PubModule.CGCondition), PubModule.ZJCCondition, cgAddFloorMethod.mode, times) & "层  "
                        calcResult.characteristic = characteristic & "层=" & times & "层  "
                    End If
                    calcResult.formula = LINQ_XString(14322) & CTDbl(width / 1000) & LINQ_XString(14336) & CTDbl(height / 1000) &
                                         LINQ_XString(23274) & CTDbl(length / 1000) &
                                         LINQ_XString(14254) & CTDbl(crossGirderLen1 / 1000) &
                                         LINQ_XString(5548) & CTDbl(crossGirderLen2 / 1000) &
                                         LINQ_XString(14506) & CTDbl(hjdLen / 1000) &
                                         LINQ_XString(23252) & CTDbl(yzzArea / 1000 / 1000) &
                                         LINQ_XString(23168) & CTDbl(tgcl_yArea / 1000 / 1000) &
                                         LINQ_XString(23188) & CTDbl(yzqArea / 1000 / 1000) &
                                         LINQ_XString(23208) & CTDbl(yzlArea / 1000 / 1000) &
                                         LINQ_XString(23232) & CTDbl(yzbArea / 1000 / 1000) &
                                         LINQ_XString(4854) & CTDbl(tgcl_yAreaForHjd / 1000 / 1000) &
                                         LINQ_XString(4870) & CTDbl(tgcl_yAreaForday / 1000 / 1000) &
                                         LINQ_XString(5000) & CTDbl(crossGirderArea / 1000 / 1000) &
                                         LINQ_XString(4964) & CTDbl(sideSubArea / 1000 / 1000) &
                                         LINQ_XString(13756) & CTDbl(sideSubArea1 / 1000 / 1000) &
                                         LINQ_XString(5108) & CTDbl(sideSubArea2 / 1000 / 1000) &
                                         LINQ_XString(13778) & CTDbl(bottomSubArea / 1000 / 1000) &
                                         LINQ_XString(14466) & CTDbl(sideSubArea3 / 1000 / 1000) &
                                         LINQ_XString(14452) & CTDbl(sideSubArea4 / 1000 / 1000) &
                                         LINQ_XString(14422) & CTDbl(bottomMouldArea / 1000 / 1000)
                    ' Example: width 300, height 600, length 6000, crossGirderLen1 and
                    ' crossGirderLen2 both 250, all else 0: 1500×5500 = 8250000, or 8.25.
                    calcResult.result = ((width + 2 * height) * (length - crossGirderLen1 - crossGirderLen2 - hjdLen) + bottomMouldArea -
                                         yzzArea - tgcl_yArea - yzqArea - yzlArea - yzbArea - tgcl_yAreaForHjd - tgcl_yAreaForday - crossGirderArea -
                                         sideSubArea - sideSubArea1 - sideSubArea2 - bottomSubArea - sideSubArea3 - sideSubArea4) / 1000 / 1000
                    If cgSplitMethod.mode = "二等分" Then
                        calcResult.formula = "(" & calcResult.formula + ")÷" + CStr(times)
                        calcResult.result *= times
                    End If
                End If
            End If
        ElseIf needCalcParalCGInHeight Then
            ' Without a bottom, only the two side faces count, so width drops out of both the
            ' formula and the result.
            If Not isAnGirder Then
                If zcheight > PubModule.CGCondition AndAlso zcheight <= zcHeightCondition AndAlso width * height <= crossCondition And bottomBoardlpy < plyCondition AndAlso Not sizeCondition Then
                    If PubModule.ZJCCondition > 0 Then
                        calcResult.remark += GetAddfloor(CInt(zcheight), CInt(PubModule.CGCondition), PubModule.ZJCCondition, cgAddFloorMethod.mode, times) & "层  "
                        calcResult.characteristic = characteristic & "层=" & times & "层  "
                    End If
                    calcResult.formula = LINQ_XString(14374) & CTDbl(height / 1000) &
                                         LINQ_XString(14558) & CTDbl(length / 1000) &
                                         LINQ_XString(14506) & CTDbl(hjdLen / 1000) &
                                         LINQ_XString(14524) & CTDbl(paralCGLen / 1000) &
                                         LINQ_XString(5564) & CTDbl(paralCGArea / 1000 / 1000) &
                                         LINQ_XString(23148) & CTDbl(yzzArea / 1000 / 1000) &
                                         LINQ_XString(23168) & CTDbl(tgcl_yArea / 1000 / 1000) &
                                         LINQ_XString(23188) & CTDbl(yzqArea / 1000 / 1000) &
                                         LINQ_XString(23208) & CTDbl(yzlArea / 1000 / 1000) &
                                         LINQ_XString(23232) & CTDbl(yzbArea / 1000 / 1000) &
                                         LINQ_XString(4854) & CTDbl(tgcl_yAreaForHjd / 1000 / 1000) &
                                         LINQ_XString(4870) & CTDbl(tgcl_yAreaForday / 1000 / 1000) &
                                         LINQ_XString(4964) & CTDbl(sideSubArea / 1000 / 1000) &
                                         LINQ_XString(13756) & CTDbl(sideSubArea1 / 1000 / 1000) &
                                         LINQ_XString(5108) & CTDbl(sideSubArea2 / 1000 / 1000) &
                                         LINQ_XString(13778) & CTDbl(bottomSubArea / 1000 / 1000) &
                                         LINQ_XString(14466) & CTDbl(sideSubArea3 / 1000 / 1000) &
                                         LINQ_XString(14452) & CTDbl(sideSubArea4 / 1000 / 1000) &
                                         LINQ_XString(14422) & CTDbl(bottomMouldArea / 1000 / 1000)
                    ' Example: height 600, length 6000, paralCGLen 300, all else 0: 2×600×5700 =
                    ' 6840000, or 6.84.
                    calcResult.result = (2 * height * (length - paralCGLen - hjdLen) + bottomMouldArea -
                                         yzzArea - tgcl_yArea - yzqArea - yzlArea - yzbArea - tgcl_yAreaForHjd - tgcl_yAreaForday - paralCGArea -
                                         sideSubArea - sideSubArea1 - sideSubArea2 - bottomSubArea - sideSubArea3 - sideSubArea4) / 1000 / 1000
                    If cgSplitMethod.mode = "二等分" Then
                        calcResult.formula = "(" & calcResult.formula + ")÷" + CStr(times)
                        calcResult.result *= times
                    End If
                End If
            End If
        ElseIf zcheight > PubModule.CGCondition AndAlso zcheight <= zcHeightCondition AndAlso width * height <= crossCondition And bottomBoardlpy < plyCondition AndAlso Not sizeCondition Then
            If PubModule.ZJCCondition > 0 Then
                calcResult.remark += GetAddfloor(CInt(zcheight), CInt(PubModule.CGCondition), PubModule.ZJCCondition, cgAddFloorMethod.mode, times) & "层  "
                calcResult.characteristic = characteristic & "层=" & times & "层  "
            End If
            calcResult.formula = LINQ_XString(14374) & CTDbl(height / 1000) &
                                 LINQ_XString(14558) & CTDbl(length / 1000) &
                                 LINQ_XString(14506) & CTDbl(hjdLen / 1000) &
                                 LINQ_XString(14254) & CTDbl(crossGirderLen1 / 1000) &
                                 LINQ_XString(5548) & CTDbl(crossGirderLen2 / 1000) &
                                 LINQ_XString(23252) & CTDbl(yzzArea / 1000 / 1000) &
                                 LINQ_XString(23168) & CTDbl(tgcl_yArea / 1000 / 1000) &
                                 LINQ_XString(23188) & CTDbl(yzqArea / 1000 / 1000) &
                                 LINQ_XString(23208) & CTDbl(yzlArea / 1000 / 1000) &
                                 LINQ_XString(23232) & CTDbl(yzbArea / 1000 / 1000) &
                                 LINQ_XString(4854) & CTDbl(tgcl_yAreaForHjd / 1000 / 1000) &
                                 LINQ_XString(4870) & CTDbl(tgcl_yAreaForday / 1000 / 1000) &
                                 LINQ_XString(5000) & CTDbl(crossGirderArea / 1000 / 1000) &
                                 LINQ_XString(4964) & CTDbl(sideSubArea / 1000 / 1000) &
                                 LINQ_XString(13756) & CTDbl(sideSubArea1 / 1000 / 1000) &
                                 LINQ_XString(5108) & CTDbl(sideSubArea2 / 1000 / 1000) &
                                 LINQ_XString(13778) & CTDbl(bottomSubArea / 1000 / 1000) &
                                 LINQ_XString(14466) & CTDbl(sideSubArea3 / 1000 / 1000) &
                                 LINQ_XString(14452) & CTDbl(sideSubArea4 / 1000 / 1000) &
                                 LINQ_XString(14422) & CTDbl(bottomMouldArea / 1000 / 1000)
            ' Example: height 600, length 6000 with nothing deducted gives 2×600×6000 = 7200000,
            ' or 7.2.
            calcResult.result = (2 * height * (length - crossGirderLen1 - crossGirderLen2 - hjdLen) + bottomMouldArea -
                                 yzzArea - tgcl_yArea - yzqArea - yzlArea - yzbArea - tgcl_yAreaForHjd - tgcl_yAreaForday - crossGirderArea -
                                 sideSubArea - sideSubArea1 - sideSubArea2 - bottomSubArea - sideSubArea3 - sideSubArea4) / 1000 / 1000
            If cgSplitMethod.mode = "二等分" Then
                calcResult.formula = "(" & calcResult.formula + ")÷" + CStr(times)
                calcResult.result *= times
            End If
        End If

        ' Reached on every path except the family shortcut, including when no formula was written.
        ' It receives listInterCurveElem as filled by the helpers above.
        GetDedectionsCheckContent(listSideFace, listInterCurveElem, MemoryProperDataClass.CurType, countItem, calcResult)
        ' Given hasBottom, the height-count flag and the bottom face, so the side-face check
        ' matches the branch chosen above.
        GetSideFaceCheckContent(hasBottom, isNotGreaterThanCGheghtCount, bottom, calcResult)
    End Sub


End Class
