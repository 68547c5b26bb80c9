' Works out the formwork quantity of one girder and writes it into a CalcResult as formula text,
' numeric result, remark and characteristic. Rule strings in arrRule decide which neighbouring
' element collections are attached to a GirderModuleInterElem and which deduction flags are
' raised. When a column, pile, stair or similar rule finds elements, a gross side area (or
' side-plus-bottom area) is written and CalcGirderMould then applies the intersections. Otherwise,
' side-wall, crossing-girder, side-face and bottom deductions are gathered from a chain of helpers
' and subtracted from the gross area before the check-content calls run. In the "按节" split mode
' the final value is multiplied by mouldAddfloor.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Fills calcResult (ByRef) for one girder. remark is appended to, characteristic is replaced,
    ''' and formula and result are overwritten. girderSides is read as a pair, with index 0 for the
    ''' left side and index 1 for the right side. xs is a factor applied to the result in the
    ''' intersecting path. CGdownCondition and CGupCondition bound zcHeight before it reaches
    ''' GetAddfloor. isLL only seeds isPolygon, so a caller can force the side-plus-bottom form
    ''' without a rule.
    ''' </summary>
    Private Sub CalcGirderCGModule(ByVal elem As Element, ByVal xs#, ByVal girderSides() As GraphicsBlock, ByVal DTlines() As GraphicsBlock, ByVal CGdownCondition#, ByVal CGupCondition#, ByVal arrRule As ArrayList, ByVal CGAddFloormode$, ByVal CGSplitmode$, ByVal endCrossGirder As Collection, ByVal colEndCrossWall As Collection, ByVal colParallelGirderParam As Collection, ByVal colTYTGParam As Collection, ByVal colYXParam As Collection, ByVal colLJYParam As Collection, ByVal calcItem$, ByRef calcResult As CalcResult, ByVal listSideFace As List(Of Face), ByVal bottom As Face, ByVal characteristic$, ByVal zcHeight#, Optional ByVal isLL As Boolean = False)
        ' Collects the neighbouring-element collections chosen by the rules. It is handed whole to
        ' CalcGirderMould or GetPolygonGirderIntersectMouldArea2, depending on the path.
        Dim interElem As New GirderModuleInterElem '相交的构件
        Dim subFormula As New Collection '计算公式
        ' Becomes True as soon as any rule in the column/pile/stair group yields a non-empty
        ' collection, or a slanted column is found. It selects between the two calculation paths
        ' below.
        Dim FilterIntersect As Boolean = False
        ' Every colInterCross* variable below stays Nothing unless its rule is present, so the
        ' helpers that receive them are given Nothing for rules that are absent.
        Dim colInterCrossPorePP As Collection = Nothing
        Dim colInterPZ As Collection = Nothing
        Dim colInterCrossGirder As Collection = Nothing
        Dim colInterCrossParallelGirderParam As Collection = Nothing
        Dim colInterCrossFloor As Collection = Nothing
        Dim colInterCrossWall As Collection = Nothing '与端墙相交的截面
        Dim colInterCrossHJD As Collection = Nothing
        Dim colInterCrossTYTG As Collection = Nothing
        Dim colInterCrossYXParam As Collection = Nothing
        Dim colInterCrossLJYParam As Collection = Nothing
        Dim colInterCrossPoreLJY As Collection = Nothing
        Dim colInterCrossStairsLanding As Collection = Nothing
        Dim IsParallel As Boolean = False '平行
        Dim zhuangeParallel As Boolean = False '桩戳平行
        Dim IsSideOverlapMoul As Boolean = False '侧面重叠模板
        ' Starts from isLL and can only be switched on by a rule, never off. When True, the girder
        ' bottom is added to the mould area.
        Dim isPolygon As Boolean = isLL  '矩形
        Dim SFitemJianqueLQ As Boolean = False '减去梁侧面线以内露石长度不大于300
        Dim SFitemJianqueLZQ As Boolean = False '减去梁侧面线以内露石长度不大于200
        Dim SFitemJianqueLHT As Boolean = False '减去梁侧面线以内露石长度不大于100
        Dim SFitemJianqueXWY As Boolean = False '扣除悬挑斜屋檐、楼梯底
        ' These two are created empty here and given to GetMouldIntersect on the next line.
        ' Several girder rules then store the same pair in interElem.colInterGirder1 and
        ' colInterGirder2.
        Dim colInterCrossFloorPZ As New Collection '与梁、墙相交的平模底板
        Dim colInterCrossFloorCZ As New Collection '与梁、墙相交的侧模底板
        ' This runs before the rule checks, so the two collections are ready whether or not a
        ' girder rule later refers to them.
        GetMouldIntersect(curEle, colGirder, colInterCrossFloorPZ, colInterCrossFloorCZ)
        ' If arrRule is Nothing or empty, every flag stays False and every collection stays unset,
        ' so the method goes straight to the non-intersecting path with only isLL deciding the
        ' shape.
        If (arrRule IsNot Nothing AndAlso arrRule.Count > 0) Then
            ' This rule sets colInterPZ and interElem.colInterPole to colKQZ without filtering. It
            ' raises FilterIntersect only if at least one element in colKQZ is a slanted
            ' FamilyInstance column.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4652)) Then
                colInterPZ = colKQZ
                interElem.colInterPole = colKQZ
                ' This is a count held as a Double. Only whether it ends above zero matters. For
                ' example, two slanted columns give 2.0, which sets FilterIntersect.
                Dim slantedPole As Double = 0.0R
                For Each eleTemp As Element In colKQZ
                    If TypeOf eleTemp Is FamilyInstance AndAlso CType(eleTemp, FamilyInstance).IsSlantedColumn Then
                        slantedPole += 1
                    End If
                Next
                If slantedPole > 0.0R Then
                    FilterIntersect = True
                End If
            End If
            ' Unlike the pole rule, this rule stores only what FilterIntersectElement returns for
            ' curEle. An empty or Nothing result leaves FilterIntersect unchanged.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10960)) Then
                '框架柱
                interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                    FilterIntersect = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12908)) Then
                ' The stair collection is stored without filtering. Any non-empty colStairs
                ' therefore moves the whole calculation to the intersecting path.
                interElem.colInterStairs = colStairs
                If interElem.colInterStairs IsNot Nothing AndAlso interElem.colInterStairs.Count > 0 Then
                    FilterIntersect = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7518)) Then
                '异形柱-美突肋
                interElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If interElem.colInterMTJ IsNot Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                    FilterIntersect = True
                End If
            End If
            ' Either of the two rule strings selects the same colDLJC filtering. Having both
            ' present does the same work once.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7532)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7556)) Then
                '异形柱-大小凸槽
                interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If interElem.colInterDLJC IsNot Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                    FilterIntersect = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7602)) Then
                '异形柱-三角槽
                interElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If interElem.colInterJSJ IsNot Nothing AndAlso interElem.colInterJSJ.Count > 0 Then
                    FilterIntersect = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7614)) Then
                '异形柱-半圆槽
                interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If interElem.colInterJCL IsNot Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                    FilterIntersect = True
                End If
            End If
            ' As above, either of two rule strings selects the same colTXJC filtering.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7480)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7504)) Then
                '异形柱-凹槽
                interElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If interElem.colInterTXJC IsNot Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                    FilterIntersect = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10946)) Then
                '异形柱-上部缺口
                interElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If interElem.colInterSBJC IsNot Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                    FilterIntersect = True
                End If
            End If
            '端墙
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12756)) Then
                colInterCrossWall = colTwall
                interElem.colInterTWall = colTwall
                IsSideOverlapMoul = True '侧面重叠模板
            End If
            ' Either rule string raises the 300 deduction flag. The 200 and 100 flags below are
            ' separate and independent of it.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4660)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12776)) Then
                colInterCrossWall = colTwall
                interElem.colInterTWall = colTwall
                SFitemJianqueLQ = True '减去梁侧面线以内露石长度不大于300
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12918)) Then
                colInterCrossWall = colTwall
                interElem.colInterTWall = colTwall
                SFitemJianqueLZQ = True '减去梁侧面线以内露石长度不大于200
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12806)) Then
                colInterCrossWall = colTwall
                interElem.colInterTWall = colTwall
                SFitemJianqueLHT = True '减去梁侧面线以内露石长度不大于100
            End If
            '梁
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4702)) Then
                colInterCrossGirder = colGirder
                interElem.colInterGirder1 = colInterCrossFloorPZ
                interElem.colInterGirder2 = colInterCrossFloorCZ
            End If
            '板
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then
                interElem.colInterBoard = colFloor
                colInterCrossFloor = colFloor
            End If
            '横截面 hjd
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8316)) Then
                colInterCrossHJD = colHJD
                interElem.colInterHJD = colHJD
            End If
            '拖掖腿盖
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12828)) Then
                colInterCrossTYTG = colTYTGParam
                interElem.colInterTYTG = colTYTG
            End If
            '添加平面长度
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4740)) Then
                isPolygon = True  '增加平面长
            End If
            ' This rule also attaches the girder collections, and it adds the parallel-girder
            ' parameters. IsParallel takes precedence over zhuangeParallel further down, because
            ' the zhuangeParallel step runs only when IsParallel is False.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12956)) Then
                interElem.colInterGirder1 = colInterCrossFloorPZ
                interElem.colInterGirder2 = colInterCrossFloorCZ
                colInterCrossGirder = colGirder
                colInterCrossParallelGirderParam = colParallelGirderParam
                IsParallel = True
            End If
            '梁增加侧面叠合
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12968)) Then
                interElem.colInterGirder1 = colInterCrossFloorPZ
                interElem.colInterGirder2 = colInterCrossFloorCZ
                colInterCrossGirder = colGirder
                colInterCrossParallelGirderParam = colParallelGirderParam
                zhuangeParallel = True
            End If
            ' Only a flag is raised here. In the non-intersecting path it triggers the polygon
            ' mould-area step, and it is passed on to GetSideFaceCheckContent.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12980)) Then
                SFitemJianqueXWY = True
            End If
            '楼梯梯段
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12894)) Then
                colInterCrossStairsLanding = colStairsLanding
                interElem.colInterStairsLanding = colStairsLanding
            End If
            '有线脚
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12992)) Then
                colInterCrossYXParam = colYXParam
                interElem.colInterYX = colYX
            End If
            '狼筋孔孔
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11426)) Then
                colInterCrossLJYParam = colLJYParam
                colInterCrossPoreLJY = colLJY
                interElem.colInterLJY = colLJY
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13002)) Then '圆坡
                colInterCrossPorePP = colYP
                interElem.colInterYP = colYP
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11030)) Then '圆柱
                interElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11042)) Then '矩柱
                interElem.colInterYZL = colYZL
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11054)) Then '变截面矩柱
                ' Both this rule and the next one write into interElem.colInterYZQ through
                ' CopyCollection, so when both are present the one target receives both source
                ' collections.
                CopyCollection(colYZQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11066)) Then '人工挖孔桩
                CopyCollection(colYZNEQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11082)) Then '变截面圆柱
                interElem.colInterYZB = colYZB
            End If
            ' Only the last three pile-type rules in this block raise FilterIntersect. The
            ' column-type rules above them just attach collections for CalcModulePoleWallArea.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11094)) Then
                '异形桩
                interElem.colInterYZYTB = colYZYTB
                If interElem.colInterYZYTB IsNot Nothing AndAlso interElem.colInterYZYTB.Count > 0 Then
                    FilterIntersect = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11110)) Then
                '矩形桩
                interElem.colInterYZKTB = colYZKTB
                If interElem.colInterYZKTB IsNot Nothing AndAlso interElem.colInterYZKTB.Count > 0 Then
                    FilterIntersect = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11126)) Then ' 拉线台
                interElem.colInterYZLT = colYZLT
                If interElem.colInterYZLT IsNot Nothing AndAlso interElem.colInterYZLT.Count > 0 Then
                    FilterIntersect = True
                End If
            End If
        End If
        ' Stays 0 unless the GetAddfloor call sets it. The "按节" mode then uses it directly as the
        ' multiplier of the result.
        Dim mouldAddfloor As Integer = 0
        If FilterIntersect Then
            '与其他构件相交
            If isGirderAmountByHeight AndAlso zcHeight > CGdownCondition Then
                calcResult.remark &= "梁高为" & CTDbl(zcHeight) & "m；"
            End If
            If PubModule.ZJCCondition > 0 Then  '增加
                ' The height passed in is capped at CGupCondition. For example, zcHeight 5 with
                ' CGupCondition 3.6 sends 3.6, while zcHeight 3 sends 3. The returned text is
                ' appended to the remark.
                calcResult.remark &= GetAddfloor(If(zcHeight > CGupCondition, CGupCondition, zcHeight), CGdownCondition, PubModule.ZJCCondition, CGAddFloormode, mouldAddfloor) & "；" '添加梁增加值
                ' characteristic is rebuilt from the incoming characteristic argument, so any
                ' earlier value on calcResult is replaced, not extended.
                calcResult.characteristic = characteristic & "总增加: " & mouldAddfloor & "；"
            End If
            If isPolygon Then
                ' xs counts as 1 within 0.00001, and the factor is then left out of the formula
                ' text. The value on the next lines is multiplied by xs as well.
                If Math.Abs(xs - 1) < 0.00001 Then
                    calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14322) & CTDbl(width / 1000) & "*" & CTDbl(height / 1000) & "*" & CTDbl(length / 1000)
                Else
                    calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23678) & CTDbl(width / 1000) & "*" & CTDbl(height / 1000) & "*" & CTDbl(length / 1000) & "*" & CTDbl(xs)
                End If
                ' Dimensions are divided by 1000 before multiplying. For example, width 300,
                ' height 600, length 5000 and xs 1 give (2*0.6+0.3)*5 = 7.5, with two sides plus
                ' the bottom.
                calcResult.result = (2 * (height / 1000) + (width / 1000)) * (length / 1000) * xs
            Else
                If Math.Abs(xs - 1) < 0.00001 Then
                    calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14374) & CTDbl(height / 1000) & "*" & CTDbl(length / 1000)
                Else
                    calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23720) & CTDbl(height / 1000) & "*" & CTDbl(length / 1000) & "*" & CTDbl(xs)
                End If
                ' Only the two sides count here. The same 600 by 5000 girder with xs 1 gives
                ' 2*0.6*5 = 6.0.
                calcResult.result = 2 * (height / 1000) * (length / 1000) * xs
            End If
            ' Receives every flag and the attached collections. It works on calcResult after the
            ' gross formula and result above are written, so those must be set first.
            CalcGirderMould(interElem, IsSideOverlapMoul, SFitemJianqueLQ, SFitemJianqueLZQ, SFitemJianqueLHT, isPolygon, SFitemJianqueXWY, calcItem, calcResult)
            ' Multiplies the whole bracketed formula and result by mouldAddfloor. For example, 7.5
            ' with mouldAddfloor 3 becomes 22.5. If ZJCCondition is not above 0, GetAddfloor is
            ' never called here.
            If CGSplitmode = "按节" Then
                calcResult.formula = "(" & calcResult.formula & ")" & "*" & mouldAddfloor '算法计算
                calcResult.result *= mouldAddfloor  '数据计算
                Exit Sub
            End If
        Else
            '其他方式
            If isGirderAmountByHeight Then
                ' Unlike the intersecting path, no CGdownCondition test guards this remark.
                calcResult.remark &= "梁高为" & CTDbl(zcHeight) & "m；"
            End If
            '左右两个侧面
            Dim colInterMouldPZ As Collection = Nothing
            Dim colInterMouldCZ As Collection = Nothing
            Dim colInterMouldHJDCZ As Collection = Nothing
            Dim interDTlines() As GraphicsBlock = Nothing
            ' All of these zero-initialised amounts are passed into CalcModulePoleWallArea. Each
            ' one is later subtracted from the gross area and shown in the formula text, divided
            ' by 1000 twice.
            Dim ConcreteYuanpo As Double = 0.0R                '圆坡的混凝土数量
            Dim mouldAreaLeft As Double = 0.0R
            Dim pingweixiexian As Double = 0.0R                '平围斜线的数量
            Dim ConcreteYuanzhu As Double = 0.0R               '圆柱的混凝土数量
            Dim ConcretePingweixiexian As Double = 0.0R        '平围斜线的混凝土数量
            Dim mouldAreaRight As Double = 0.0R
            Dim ConcretemainZhuangshenUp As Double = 0.0R      '桩的主桩和桩身的混凝土数量
            ' Uses PubModule.CGCondition and zcDownHeight, not the CGdownCondition and
            ' CGupCondition arguments. It also fills interDTlines, which CalcHJDLen1 and the
            ' crossing-girder helpers read next, so this call must come before them.
            CalcModulePoleWallArea(curEle, girderSides, isPolygon, False, IsSideOverlapMoul, SFitemJianqueLQ, SFitemJianqueLZQ, SFitemJianqueLHT, interElem.colInterYZL, colInterPZ, colInterCrossWall, False, PubModule.CGCondition, zcDownHeight, interDTlines, mouldAreaLeft, mouldAreaRight, ConcretemainZhuangshenUp, colInterMouldPZ, colInterMouldCZ, colInterMouldHJDCZ, subFormula, pingweixiexian, interElem.colInterYZQ, ConcretePingweixiexian, interElem.colInterYZB, ConcreteYuanzhu, ConcreteYuanpo, interElem.colInterYZZ)
            Dim colSub As Collection = Nothing
            ' The returned length is later subtracted from the girder length in all four formula
            ' branches. Without the matching rule, colInterCrossHJD is Nothing.
            Dim HJDLength As Double = CalcHJDLen1(colInterCrossHJD, interDTlines, colInterMouldPZ, colSub, subFormula)
            ' Each side-mould collection is passed to AddParam together with colInterMouldPZ
            ' before the crossing-girder steps run.
            AddParam(colInterMouldCZ, colInterMouldPZ)
            AddParam(colInterMouldHJDCZ, colInterMouldPZ)

            Dim colInterBottom As Collection = Nothing
            Dim intersectPZNum As Double = 0.0R
            Dim intersectCZNum As Double = 0.0R
            Dim removeNum As Double = 0.0R
            ' These arrays and counters are filled only by the zhuangeParallel branch below.
            ' Otherwise they stay empty or zero, and the non-parallel formulas subtract zero.
            Dim intersectGirder As New ElementArray 'Element PZ
            Dim CrossGirderCZ As New ElementArray  '侧模
            Dim interCanindex As Collection = Nothing
            Dim colInterCrossFloorAreaCount1 As Double = 0.0R
            Dim colInterCrossGirderAreaCountPZ As Double = 0.0R
            Dim colInterCrossGirderAreaCountCZ As Double = 0.0R
            Dim colInterCrossFloorAreaCount As Double = 0.0R
            Dim mouldPerimeterGirder As Double = 0.0R  '梁的模板周长
            Dim crossGirderAddArea As Double = 0.0R
            '平行梁做模板减重叠
            If IsParallel Then
                Dim elemInt As Boolean = False
                GetCrossGirderLengthArea2017_New(elem, girderSides, isPolygon, elemInt, interDTlines, colInterMouldCZ, colInterMouldHJDCZ, colInterCrossGirder, colInterCrossGirderAreaCountPZ, colInterCrossGirderAreaCountCZ, mouldPerimeterGirder, colInterBottom, crossGirderAddArea, 0, subFormula)
                AddParam(colInterMouldPZ, colInterBottom)
                AddParam(colInterMouldCZ, colInterBottom)
                AddParam(colInterMouldHJDCZ, colInterBottom)
            End If
            If Not IsParallel Then
                If zhuangeParallel Then
                    ' Runs only when zhuangeParallel is set and IsParallel is not.
                    ' GetCrossGirderLength produces the intersecting counts and arrays, and
                    ' SubEndPointGirder then uses those same values, so the two calls must stay in
                    ' this order.
                    GetCrossGirderLength(colInterCrossGirder, girderSides, isPolygon, colInterMouldCZ, colInterMouldHJDCZ, interDTlines, intersectPZNum, intersectCZNum, intersectGirder, CrossGirderCZ, colInterBottom, colInterCrossFloorAreaCount1, colInterCrossFloorAreaCount, interCanindex, subFormula)
                    '去掉多边
                    SubEndPointGirder(elem, interDTlines, intersectGirder, CrossGirderCZ, intersectCZNum, intersectPZNum, removeNum, colInterBottom, interCanindex, subFormula)
                    AddParam(colInterMouldPZ, colInterBottom)
                    AddParam(colInterMouldCZ, colInterBottom)
                    AddParam(colInterMouldHJDCZ, colInterBottom)
                End If
            End If
            ' Shared accumulators. The GetGirderSideSubModule calls receive them by reference, and
            ' laoPanCount also sums the two return values.
            Dim laoPanCount As Integer = 0
            Dim heitaoPanCount As Integer = 0
            Dim maoerkaPanCount As Integer = 0
            Dim tangnibanCount As Integer = 0
            Dim diaojiaoChamberCount As Integer = 0
            Dim xianjiaoChamberArea As Double = 0.0
            Dim yZhaPanArea As Double = 0.0
            ' If girderSides is Nothing, no side deductions are taken and all these totals stay
            ' zero. Otherwise indices 0 and 1 must both exist.
            If girderSides IsNot Nothing Then
                '左边
                laoPanCount += GetGirderSideSubModule(elem, girderSides(0), xs, colInterCrossFloor, colInterCrossStairsLanding, Nothing, colInterCrossParallelGirderParam, colInterMouldCZ, colInterCrossTYTG, colInterCrossYXParam, colInterCrossLJYParam, colInterCrossPorePP, False, xianjiaoChamberArea, heitaoPanCount, maoerkaPanCount, tangnibanCount, diaojiaoChamberCount, yZhaPanArea, subFormula)
                '右边
                laoPanCount += GetGirderSideSubModule(elem, girderSides(1), xs, colInterCrossFloor, colInterCrossStairsLanding, Nothing, colInterCrossParallelGirderParam, colInterMouldHJDCZ, colInterCrossTYTG, colInterCrossYXParam, colInterCrossLJYParam, colInterCrossPorePP, False, xianjiaoChamberArea, heitaoPanCount, maoerkaPanCount, tangnibanCount, diaojiaoChamberCount, yZhaPanArea, subFormula)
            End If
            '梁底减少的模板面积
            If isPolygon Then
                ' Bottom deductions apply only when the bottom is part of the mould. They add to
                ' xianjiaoChamberArea and laoPanCount before those values are used below.
                GetGirderBottomSubArea(colInterCrossPoreLJY, colInterMouldPZ, colInterCrossFloor, colInterCrossParallelGirderParam, colInterCrossParallelGirderParam, xianjiaoChamberArea, laoPanCount, subFormula)
            End If
            ' The same chamber area is added to both totals because the parallel formulas subtract
            ' the CZ total and the non-parallel formulas subtract the floor total. Either way it
            ' is deducted exactly once.
            colInterCrossGirderAreaCountCZ += xianjiaoChamberArea
            colInterCrossFloorAreaCount += xianjiaoChamberArea
            '矩形梁侧面重叠底
            Dim polyMBArea As Double = 0.0
            ' polyMBArea stays 0 unless this flag is set. It is added to the result, not
            ' subtracted, in all four branches below.
            If SFitemJianqueXWY Then
                polyMBArea = 0.0
                Dim polyMBLen As Double = 0.0
                Dim polySingleLen As Double = 0.0
                Dim colPolyGir As Collection = Nothing
                Dim bottomFace As Face = Nothing
                Dim polySingleArea As Double = 0.0
                Dim len As Double = 0.0R
                Dim listHorFaces As New List(Of Face)

                ' Fills colPolyGir and bottomFace. The next call needs both, so the two calls must
                ' stay in this order. The length outputs are not used further in this method.
                GetPolygonGirderMBLength(m_app, curEle, polyMBLen, 0, polySingleLen, colPolyGir, bottomFace, polySingleArea, len, listSideFace, listHorFaces)
                Dim pole As Boolean = False
                GetPolygonGirderIntersectMouldArea2(curEle, IsSideOverlapMoul, SFitemJianqueLQ, SFitemJianqueLZQ, SFitemJianqueLHT, SFitemJianqueXWY, colPolyGir, interElem, isPolygon, bottomFace, polyMBArea, subFormula, calcItem, pole)
            End If
            ' Four branches follow, chosen by isPolygon and IsParallel. Polygon uses width +
            ' 2*height as the perimeter and non-polygon uses 2*height. Parallel deducts the
            ' cross-girder PZ length and CZ area, and non-parallel deducts intersectPZNum,
            ' intersectCZNum and the floor area.
            If isPolygon Then
                If IsParallel Then
                    ' Each branch repeats the same GetAddfloor step as the intersecting path, so
                    ' mouldAddfloor is set before the optional "按节" multiply.
                    If PubModule.ZJCCondition > 0 Then  '增加
                        calcResult.remark &= GetAddfloor(If(zcHeight > CGupCondition, CGupCondition, zcHeight), CGdownCondition, PubModule.ZJCCondition, CGAddFloormode, mouldAddfloor) & "；" '添加梁增加值
                        calcResult.characteristic = characteristic & "总增加: " & mouldAddfloor & "；"
                    End If
                    calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14322) & CTDbl(width / 1000) & "*" & CTDbl(height / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23274) & CTDbl(length / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14524) & CTDbl(colInterCrossGirderAreaCountPZ / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14506) & CTDbl(HJDLength / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5564) & CTDbl(colInterCrossGirderAreaCountCZ / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23148) & CTDbl(ConcreteYuanpo / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23168) & CTDbl(mouldAreaLeft / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23188) & CTDbl(pingweixiexian / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23208) & CTDbl(ConcreteYuanzhu / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23232) & CTDbl(ConcretePingweixiexian / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4854) & CTDbl(mouldAreaRight / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4870) & CTDbl(ConcretemainZhuangshenUp / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4964) & CTDbl(laoPanCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13756) & CTDbl(heitaoPanCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5108) & CTDbl(maoerkaPanCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13778) & CTDbl(diaojiaoChamberCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14466) & CTDbl(tangnibanCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14452) & CTDbl(yZhaPanArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14542) & CTDbl(crossGirderAddArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14422) & CTDbl(polyMBArea / 1000 / 1000)
                    ' Areas are kept in thousandths squared and divided by 1000 twice at the end.
                    ' For example, width 300, height 600 and length 5000, with no deductions, give
                    ' 1500*5000/1e6 = 7.5. crossGirderAddArea is added only in this branch.
                    calcResult.result = ((width + 2 * height) * (length - colInterCrossGirderAreaCountPZ - HJDLength) + crossGirderAddArea + polyMBArea - ConcreteYuanpo - mouldAreaLeft - pingweixiexian - ConcreteYuanzhu - ConcretePingweixiexian - colInterCrossGirderAreaCountCZ - mouldAreaRight - ConcretemainZhuangshenUp - laoPanCount - heitaoPanCount - maoerkaPanCount - diaojiaoChamberCount - tangnibanCount - yZhaPanArea) / 1000 / 1000
                    If CGSplitmode = "按节" Then
                        calcResult.formula = "(" & calcResult.formula & ")" & "*" & mouldAddfloor '算法计算
                        calcResult.result *= mouldAddfloor  '数据计算
                    End If
                Else
                    If PubModule.ZJCCondition > 0 Then  '增加
                        calcResult.remark &= GetAddfloor(If(zcHeight > CGupCondition, CGupCondition, zcHeight), CGdownCondition, PubModule.ZJCCondition, CGAddFloormode, mouldAddfloor) & "；" '添加梁增加值
                        calcResult.characteristic = characteristic & "总增加: " & mouldAddfloor & "；"
                    End If
                    calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14322) & CTDbl(width / 1000) & "*" & CTDbl(height / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23274) & CTDbl(length / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14254) & CTDbl(intersectPZNum / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5548) & CTDbl(intersectCZNum / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14506) & CTDbl(HJDLength / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23252) & CTDbl(ConcreteYuanpo / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23168) & CTDbl(mouldAreaLeft / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23188) & CTDbl(pingweixiexian / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23208) & CTDbl(ConcreteYuanzhu / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23232) & CTDbl(ConcretePingweixiexian / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4854) & CTDbl(mouldAreaRight / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4870) & CTDbl(ConcretemainZhuangshenUp / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5000) & CTDbl(colInterCrossFloorAreaCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4964) & CTDbl(laoPanCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13756) & CTDbl(heitaoPanCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5108) & CTDbl(maoerkaPanCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13778) & CTDbl(diaojiaoChamberCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14466) & CTDbl(tangnibanCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14452) & CTDbl(yZhaPanArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14422) & CTDbl(polyMBArea / 1000 / 1000)
                    ' Example: a 300 by 600 girder 5000 long with intersectPZNum 300 and nothing
                    ' else deducted gives 1500*4700/1e6 = 7.05.
                    calcResult.result = ((width + 2 * height) * (length - intersectPZNum - intersectCZNum - HJDLength) + polyMBArea - ConcreteYuanpo - mouldAreaLeft - pingweixiexian - ConcreteYuanzhu - ConcretePingweixiexian - mouldAreaRight - ConcretemainZhuangshenUp - colInterCrossFloorAreaCount - laoPanCount - heitaoPanCount - maoerkaPanCount - diaojiaoChamberCount - tangnibanCount - yZhaPanArea) / 1000 / 1000
                    If CGSplitmode = "按节" Then
                        calcResult.formula = "(" & calcResult.formula & ")" & "*" & mouldAddfloor '算法计算
                        calcResult.result *= mouldAddfloor  '数据计算
                    End If
                End If
            Else
                If IsParallel Then
                    If PubModule.ZJCCondition > 0 Then  '增加
                        calcResult.remark &= GetAddfloor(If(zcHeight > CGupCondition, CGupCondition, zcHeight), CGdownCondition, PubModule.ZJCCondition, CGAddFloormode, mouldAddfloor) & "；" '添加梁增加值
                        calcResult.characteristic = characteristic & "总增加: " & mouldAddfloor & "；"
                    End If
                    calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14374) & CTDbl(height / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14558) & CTDbl(length / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14506) & CTDbl(HJDLength / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14524) & CTDbl(colInterCrossGirderAreaCountPZ / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5564) & CTDbl(colInterCrossGirderAreaCountCZ / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23148) & CTDbl(ConcreteYuanpo / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23168) & CTDbl(mouldAreaLeft / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23188) & CTDbl(pingweixiexian / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23208) & CTDbl(ConcreteYuanzhu / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23232) & CTDbl(ConcretePingweixiexian / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4854) & CTDbl(mouldAreaRight / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4870) & CTDbl(ConcretemainZhuangshenUp / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4964) & CTDbl(laoPanCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13756) & CTDbl(heitaoPanCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5108) & CTDbl(maoerkaPanCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13778) & CTDbl(diaojiaoChamberCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14466) & CTDbl(tangnibanCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14452) & CTDbl(yZhaPanArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14422) & CTDbl(polyMBArea / 1000 / 1000)
                    ' Like the polygon-parallel branch but without the bottom width and without
                    ' crossGirderAddArea. For example, height 600, length 5000 and a cross-girder
                    ' length of 300 give 1200*4700/1e6 = 5.64.
                    calcResult.result = (2 * height * (length - colInterCrossGirderAreaCountPZ - HJDLength) + polyMBArea - ConcreteYuanpo - mouldAreaLeft - pingweixiexian - ConcreteYuanzhu - ConcretePingweixiexian - mouldAreaRight - ConcretemainZhuangshenUp - colInterCrossGirderAreaCountCZ - laoPanCount - heitaoPanCount - maoerkaPanCount - diaojiaoChamberCount - tangnibanCount - yZhaPanArea) / 1000 / 1000
                    If CGSplitmode = "按节" Then
                        calcResult.formula = "(" & calcResult.formula & ")" & "*" & mouldAddfloor '算法计算
                        calcResult.result *= mouldAddfloor  '数据计算
                    End If
                Else
                    If PubModule.ZJCCondition > 0 Then  '增加
                        calcResult.remark &= GetAddfloor(If(zcHeight > CGupCondition, CGupCondition, zcHeight), CGdownCondition, PubModule.ZJCCondition, CGAddFloormode, mouldAddfloor) & "；" '添加梁增加值
                        calcResult.characteristic = characteristic & "总增加: " & mouldAddfloor & "；"
                    End If
                    calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14374) & CTDbl(height / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14558) & CTDbl(length / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14506) & CTDbl(HJDLength / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14254) & CTDbl(intersectPZNum / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5548) & CTDbl(intersectCZNum / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23252) & CTDbl(ConcreteYuanpo / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23168) & CTDbl(mouldAreaLeft / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23188) & CTDbl(pingweixiexian / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23208) & CTDbl(ConcreteYuanzhu / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23232) & CTDbl(ConcretePingweixiexian / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4854) & CTDbl(mouldAreaRight / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4870) & CTDbl(ConcretemainZhuangshenUp / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5000) & CTDbl(colInterCrossFloorAreaCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4964) & CTDbl(laoPanCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13756) & CTDbl(heitaoPanCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5108) & CTDbl(maoerkaPanCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13778) & CTDbl(diaojiaoChamberCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14466) & CTDbl(tangnibanCount / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14452) & CTDbl(yZhaPanArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14422) & CTDbl(polyMBArea / 1000 / 1000)
                    ' polyMBArea is written last here, but it is added just as in the other
                    ' branches, so the order of the terms does not change the value.
                    calcResult.result = (2 * height * (length - intersectPZNum - intersectCZNum - HJDLength) - ConcreteYuanpo - mouldAreaLeft - pingweixiexian - ConcreteYuanzhu - ConcretePingweixiexian - mouldAreaRight - ConcretemainZhuangshenUp - colInterCrossFloorAreaCount - laoPanCount - heitaoPanCount - maoerkaPanCount - diaojiaoChamberCount - tangnibanCount - yZhaPanArea + polyMBArea) / 1000 / 1000
                    If CGSplitmode = "按节" Then
                        calcResult.formula = "(" & calcResult.formula & ")" & "*" & mouldAddfloor '算法计算
                        calcResult.result *= mouldAddfloor  '数据计算
                    End If
                End If
            End If
            ' Only this path appends the deduction and side-face check content. The intersecting
            ' path ends after CalcGirderMould and its optional multiply.
            GetDedectionsCheckContent(listSideFace, subFormula, ElevationLib.MemoryProperDataClass.CurType, calcItem, calcResult)
            GetSideFaceCheckContent(isPolygon, SFitemJianqueXWY, bottom, calcResult)
        End If
    End Sub
End Class
