' Computes the decoration area of a wall opening of the cable-trench or tunnel kind, either up to
' the underside of the board or up to the bottom of the ceiling, and writes a readable formula and
' a numeric result into calcResult. Both methods follow the same path. The rule list arrRule
' decides which class-level element collections take part. The GetPoleDecorateModule... helpers
' then measure the overlap areas in mm², the wall and board strip areas are clamped, and every
' deduction is subtracted after dividing by 1000 twice to get m². When layer elements intersect
' the current element (or, for the ceiling case, when the opening is not rectangular),
' GetDLZMSubArea supplies the deductions instead, and colAllInter, which records the intersected
' elements, is finally passed to GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports System.Collections.ObjectModel
Imports CptLib
Imports BaseControlLib.Gallery
Imports CadLib.CADOperating
Imports GraphicsMathLib.GraphicsMath
Imports CommonLib.ProjectTypeCommonClass
Imports ElevationLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 计算到板底面积
    ''' </summary>
    ''' <param name="decoPole">洞口构件</param>
    ''' <param name="decSolid">洞口构件边界体</param>
    ''' <param name="face">洞口构件锁定的族面</param>
    ''' <param name="len">边长</param>
    ''' <param name="decorateHeight">底标高</param>
    ''' <param name="polygonDLZMArea">多边形洞口和面层的差集面积</param>
    ''' <param name="isRect">构件是否是矩形洞口</param>
    ''' <param name="arrRule">扣减规则集合</param>
    ''' <param name="zqHeight">正墙相交的高度</param>
    ''' <param name="tjxHeight">隧道洞身所在的墙体高度</param>
    ''' <param name="calcResult">计算结论</param>
    ''' <param name="countItem">分项编号信息</param>
    Private Sub CalcDlzmToBoardBottomArea(ByVal decoPole As Element, ByVal decSolid As Solid, ByVal face As Face, ByVal len As Double, ByVal decorateHeight As Double, ByVal polygonDLZMArea As Double, ByVal isRect As Boolean, ByVal arrRule As ArrayList, ByVal zqHeight As Double, ByVal tjxHeight As Double, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' area1 and area2 hold the wall-strip and board-strip areas in mm² and stay 0 unless their
        ' rule flags are set. area3 receives the board overlap and area4 the girder overlap from
        ' GetPoleDecorateModuleOverGirderAndBoardArea, both in mm² as well.
        Dim area1 As Double = 0.0#
        Dim area2 As Double = 0.0#
        Dim area3 As Double = 0.0#
        Dim area4 As Double = 0.0#
        Dim colInterFL As Collection = Nothing
        Dim flArea As Double = 0.0#
        Dim lbArea As Double = 0.0#
        Dim colGirderArea As Double = 0.0#
        Dim qwArea As Double = 0.0#
        '所有的相交异形构件信息集合
        Dim colAllInter As New Collection
        ' Chooses the deduction path at the end: it becomes True only when the layer rule is
        ' present and FilterIntersectElement finds at least one intersecting layer element.
        Dim boolHasIntersectZM As Boolean = False
        Dim decInterElem As New decInterElem
        ' With a Nothing or empty arrRule, no collection is chosen, no helper runs and every
        ' deduction stays 0, so the result is plain len × decorateHeight / 10⁶. For example, 2000
        ' × 3000 gives 6 m².
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            '准备基础信息--------------------------------------------------------------------------
            '异形电缆沟/电缆隧道穿墙洞口篡改构件
            Dim tmpKColPole As Collection = Nothing
            '电缆沟/电缆隧道穿墙洞口篡改构件
            Dim tmpGColPole As Collection = Nothing
            '方形电缆沟/电缆隧道穿墙洞口篡改构件
            Dim tmpQColPole As Collection = Nothing
            ' An opening collection takes part only when its rule entry is in arrRule; otherwise
            ' its temporary stays Nothing.
            If arrRule.Contains("异形电缆沟/电缆隧道穿墙洞口") Then
                tmpKColPole = colKPole
            End If

            If arrRule.Contains("方形电缆沟/电缆隧道穿墙洞口") Then
                tmpQColPole = colQPole
            End If

            If arrRule.Contains("电缆沟/电缆隧道穿墙洞口") Then
                tmpGColPole = colGPole
            End If

            Dim colPolyHole As Collection = Nothing
            ' Two-step merge: the K and Q opening sets are combined first, then the G set is
            ' added, and the merged collection becomes the opening set used by GetDLZMSubArea.
            AddTwoCollection(tmpKColPole, tmpQColPole, colPolyHole)
            Dim colInterPole As Collection = Nothing
            AddTwoCollection(colPolyHole, tmpGColPole, colInterPole)
            decInterElem.ColInterPole = colInterPole

            '楼板
            Dim colBoard As Collection = Nothing
            '梁
            Dim colGirder As Collection = Nothing
            Dim colWalls As Collection = Nothing
            '楼梯
            Dim colFL As Collection = Nothing
            '老砖墙
            Dim colLB As Collection = Nothing
            '其他砖墙
            Dim colQw As Collection = Nothing
            '所有的砖墙
            Dim colALLWall As Collection = Nothing
            ' These flags decide whether the wall strip (zqHeight) and the board strip (tjxHeight)
            ' are measured at all.
            Dim boolCalcLB As Boolean = False
            Dim boolCalcBoard As Boolean = False
            '收集墙体
            If arrRule.Contains("") Then
                colWalls = Me.colTwall
                decInterElem.ColInterTWall = Me.colTwall
            End If
            '收集墙体
            If arrRule.Contains("其他砖墙") Then
                colQw = Me.colQwall
                decInterElem.ColInterQWall = Me.colQwall
            End If
            AddTwoCollection(colWalls, colQw, colALLWall)
            If arrRule.Contains("老砖墙") Then
                colLB = Me.colLB
                decInterElem.ColInterLB = Me.colLB
            End If
            If arrRule.Contains("老砖墙是否计算预留洞口扣梁、楼板、墙的个数") Then
                boolCalcLB = True
            End If

            If arrRule.Contains("梁") Then
                colGirder = Me.colGirder
                decInterElem.ColInterGirder = Me.colGirder
            End If
            If arrRule.Contains("楼梯") Then
                colFL = Me.colFL
                decInterElem.ColInterFl = Me.colFL
            End If
            If arrRule.Contains("楼板") Then
                colBoard = Me.colFloor
                decInterElem.ColInterBoard = Me.colFloor
            End If
            '收集楼板
            If arrRule.Contains("楼板是否计算预留洞口扣梁、楼板、墙的个数") Then
                boolCalcBoard = True
            End If
            If arrRule.Contains("砌体/抹灰") Then
                ' Keeps only those colZM elements that FilterIntersectElement reports as
                ' intersecting curEle. An empty or Nothing result leaves boolHasIntersectZM False.
                decInterElem.colInterZm = FilterIntersectElement(Me.curEle, colZM, True)
                If Not decInterElem.colInterZm Is Nothing AndAlso decInterElem.colInterZm.Count > 0 Then
                    boolHasIntersectZM = True
                End If
            End If
            If boolCalcLB Then
                Dim inrtLbArea As Double = 0.0#
                Dim inrtDbArea As Double = 0.0#
                Dim inrtGirderArea As Double = 0.0#
                Dim inrtZhuanQiangArea As Double = 0.0#
                Dim inrtFLArea As Double = 0.0#
                ' The wall strip is len × zqHeight minus every overlap the helper finds at that
                ' height. For example, 2000 × 1500 − 500,000 = 2,500,000 mm².
                Call GetPoleDecorateModuleOverWallLBQLArea(curEle, decoPole, Nothing, 0.0#, colGirder, colWalls, colFL, colLB, colQw, False, True, zqHeight, Nothing, Nothing, inrtFLArea, inrtLbArea, inrtDbArea, inrtGirderArea, inrtZhuanQiangArea, colAllInter)
                area1 = len * zqHeight - inrtLbArea - inrtDbArea - inrtGirderArea - inrtZhuanQiangArea - inrtFLArea
            End If

            If boolCalcBoard Then
                Dim inrtLbArea As Double = 0.0#
                Dim inrtDbArea As Double = 0.0#
                Dim inrtGirderArea As Double = 0.0#
                Dim inrtZhuanQiangArea As Double = 0.0#
                Dim inrtFLArea As Double = 0.0#
                ' Same measurement as the wall strip, but at tjxHeight. The result becomes area2,
                ' which is later subtracted from area1.
                Call GetPoleDecorateModuleOverWallLBQLArea(curEle, decoPole, Nothing, 0.0#, colGirder, colWalls, colFL, colLB, colQw, False, True, tjxHeight, Nothing, Nothing, inrtFLArea, inrtLbArea, inrtDbArea, inrtGirderArea, inrtZhuanQiangArea, colAllInter)
                area2 = len * tjxHeight - inrtLbArea - inrtDbArea - inrtGirderArea - inrtZhuanQiangArea - inrtFLArea
            End If
            ' The board/girder pass fills area3, area4 and colInterFL. colInterFL is then handed
            ' to the next call, so these two calls must stay in this order.
            Call GetPoleDecorateModuleOverGirderAndBoardArea(curEle, decoPole, Nothing, 0.0#, colBoard, colGirder, False, False, 0.0#, Nothing, colInterFL, area3, area4, colAllInter)
            Dim inrtGirderArea1 As Double = 0.0#
            ' The wall, stair and brick overlaps written here (the four values after
            ' inrtGirderArea1) are used only by the non-layer formula below.
            Call GetPoleDecorateModuleOverWallLBQLArea(curEle, decoPole, Nothing, 0.0#, colGirder, colWalls, colFL, colLB, colQw, False, False, 0.0#, colInterFL, Nothing, inrtGirderArea1, flArea, lbArea, colGirderArea, qwArea, colAllInter)
        End If

        '保证数据不为负数
        If area1 < 0 Then
            area1 = 0.0#
        End If
        ' The board strip is carved out of the wall strip. For example, area1 = 3,000,000 and
        ' area2 = 1,000,000 give area1 = 2,000,000, and with both subtracted later the total
        ' removed is 3 m². When area2 ≥ area1, area1 becomes 0.
        If area1 - area2 > 0 Then
            area1 = area1 - area2
        Else
            area1 = 0.0
        End If
        ' The layer path takes its girder, wall, stair and board deductions from GetDLZMSubArea;
        ' the helper values flArea, lbArea, area3 and area4 are ignored there.
        If boolHasIntersectZM Then
            '获取面层相交信息
            colAllInter = New Collection
            ' colAllInter has just been replaced, so the intersections gathered by the helper
            ' calls are dropped and only those recorded by GetDLZMSubArea reach
            ' GetDedectionsCheckContent.
            Dim decSubAreaInfo1 As decSubAreaInfo = GetDLZMSubArea(curEle, decSolid, face, decInterElem, colAllInter, countItem)
            ' A polygon opening starts from polygonDLZMArea unscaled. A rectangle starts from len
            ' × decorateHeight converted from mm² to m².
            If Not isRect Then
                calcResult.formula = "（多边形的面积输入) = " & CTDbl(polygonDLZMArea)
                calcResult.result = polygonDLZMArea
            Else
                calcResult.formula = "（矩形洞口的宽" & CTDbl(len / 1000) & "x矩形洞口的高" & CTDbl(decorateHeight / 1000)
                calcResult.result = len * decorateHeight / 1000 / 1000
            End If
            calcResult.formula &= " - 面层的个数" & CTDbl(decSubAreaInfo1.InterZmArea) & "-与梁相交扣减的面积" & CTDbl(decSubAreaInfo1.InterGirderArea) & "-与砖墙相交扣减的面积" & CTDbl(decSubAreaInfo1.InterTWallArea) & "-与楼梯相交扣减的面积" & CTDbl(decSubAreaInfo1.InterFlArea) & "-与老砖墙相交扣减的面积" & CTDbl(decSubAreaInfo1.InterLBArea) & "-与其他砖墙相交扣减的面积" & CTDbl(decSubAreaInfo1.InterQWallArea) & "-与墙相交的面积" & CTDbl(area1 / 1000 / 1000) & "-与楼板扣减的面积" & CTDbl(area2 / 1000 / 1000) & "-与楼板相交扣减的面积" & CTDbl(decSubAreaInfo1.InterBoardArea)
            ' The decSubAreaInfo values are subtracted without scaling, so they must already be in
            ' the unit of the result; only area1 and area2 are converted from mm².
            calcResult.result -= (area1 / 1000 / 1000 + area2 / 1000 / 1000 + decSubAreaInfo1.InterZmArea + decSubAreaInfo1.InterGirderArea + decSubAreaInfo1.InterBoardArea + decSubAreaInfo1.InterTWallArea + decSubAreaInfo1.InterFlArea + decSubAreaInfo1.InterLBArea + decSubAreaInfo1.InterQWallArea)
        Else
            calcResult.formula = "（矩形洞口的宽" & CTDbl(len / 1000) & "x矩形洞口的高" & CTDbl(decorateHeight / 1000) & "-与砖墙相交扣减的面积" & CTDbl(flArea / 1000 / 1000) & "-与楼梯相交扣减的面积" & CTDbl(lbArea / 1000 / 1000) & "-与老砖墙相交扣减的面积" & CTDbl(colGirderArea / 1000 / 1000) & "-与其他砖墙相交扣减的面积" & CTDbl(qwArea / 1000 / 1000)
            calcResult.formula &= "-与墙相交的面积" & CTDbl(area1 / 1000 / 1000) & "-与楼板扣减的面积" & CTDbl(area2 / 1000 / 1000) & "-与梁相交扣减的面积" & CTDbl(area4 / 1000 / 1000) & "-与楼板相交扣减的面积" & CTDbl(area3 / 1000 / 1000)
            ' Example: len 2000, decorateHeight 3000, area1 2,000,000, area2 1,000,000, all else 0
            ' gives 6 − 2 − 1 = 3 m². The result is not clamped and can go negative.
            calcResult.result = len * decorateHeight / 1000 / 1000 - area1 / 1000 / 1000 - area2 / 1000 / 1000 - area4 / 1000 / 1000 - area3 / 1000 / 1000 - flArea / 1000 / 1000 - lbArea / 1000 / 1000 - colGirderArea / 1000 / 1000 - qwArea / 1000 / 1000
        End If
        '设置构件扣减检查内容
        Call GetDedectionsCheckContent(curEle, colAllInter, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' 计算到吊顶面积
    ''' </summary>
    ''' <param name="decoPole">洞口构件</param>
    ''' <param name="decSolid">洞口构件边界体</param>
    ''' <param name="face">洞口构件锁定的族面</param>
    ''' <param name="len">边长</param>
    ''' <param name="ddHeight">吊顶底面标高</param>
    ''' <param name="polygonDLZMArea">多边形洞口和面层的差集面积</param>
    ''' <param name="isRect">构件是否是矩形洞口</param>
    ''' <param name="arrRule">扣减规则集合</param>
    ''' <param name="zqHeight">正墙相交的高度</param>
    ''' <param name="tjxHeight">隧道洞身所在的墙体高度</param>
    ''' <param name="calcResult">计算结论</param>
    ''' <param name="countItem">分项编号信息</param>
    Private Sub CalcDlzmToDdArea(ByVal decoPole As Element, ByVal decSolid As Solid, ByVal face As Face, ByVal len As Double, ByVal ddHeight As Double, ByVal polygonDLZMArea As Double, ByVal isRect As Boolean, ByVal arrRule As ArrayList, ByVal zqHeight As Double, ByVal tjxHeight As Double, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' Same meaning as in the board-bottom method: the wall-strip and board-strip areas in mm²,
        ' derived from zqHeight and tjxHeight.
        Dim area1 As Double = 0.0#
        Dim area2 As Double = 0.0#
        '异形电缆沟/电缆隧道穿墙洞口篡改构件
        Dim tmpKColPole As Collection = Nothing
        '电缆沟/电缆隧道穿墙洞口篡改构件
        Dim tmpGColPole As Collection = Nothing
        '方形电缆沟/电缆隧道穿墙洞口篡改构件
        Dim tmpQColPole As Collection = Nothing
        '楼板
        Dim colBoard As Collection = Nothing
        '梁
        Dim colGirder As Collection = Nothing
        Dim colWalls As Collection = Nothing
        '楼梯
        Dim colFL As Collection = Nothing
        '老砖墙
        Dim colLB As Collection = Nothing
        '其他砖墙
        Dim colQw As Collection = Nothing
        '所有的砖墙
        Dim colALLWall As Collection = Nothing
        Dim boolCalcLB As Boolean = False
        Dim boolCalcBoard As Boolean = False
        '准备基础信息--------------------------------------------------------------------------
        Dim polyArrRes As Boolean = Not isRect
        Dim colAllInter As New Collection
        Dim allIntElem As New decInterElem

        Dim colInterFL As Collection = Nothing
        Dim colInterDd As Collection = Nothing
        Dim dnjYmDb As Double = 0.0#
        Dim dnjYmGirderArea As Double = 0.0#
        ' Only collection selection and the strip areas depend on arrRule. The three helper calls
        ' further down run regardless, with Nothing collections when the list is empty.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            '异形电缆沟/电缆隧道穿墙洞口篡改构件
            If arrRule.Contains("异形电缆沟/电缆隧道穿墙洞口") Then
                tmpKColPole = colKPole
            End If

            If arrRule.Contains("方形电缆沟/电缆隧道穿墙洞口") Then
                tmpQColPole = colQPole
            End If

            If arrRule.Contains("电缆沟/电缆隧道穿墙洞口") Then
                tmpGColPole = colGPole
            End If

            Dim colPolyHole As Collection = Nothing
            AddTwoCollection(tmpKColPole, tmpQColPole, colPolyHole)
            Dim colInterPole As Collection = Nothing
            AddTwoCollection(colPolyHole, tmpGColPole, colInterPole)
            allIntElem.ColInterPole = colInterPole
            '收集墙体
            If arrRule.Contains("") Then
                colWalls = Me.colTwall
                allIntElem.ColInterTWall = Me.colTwall
            End If
            '收集墙体
            If arrRule.Contains("其他砖墙") Then
                colQw = Me.colQwall
                allIntElem.ColInterQWall = Me.colQwall
            End If
            AddTwoCollection(colWalls, colQw, colALLWall)
            If arrRule.Contains("老砖墙") Then
                colLB = Me.colLB
                allIntElem.ColInterLB = Me.colLB
            End If
            If arrRule.Contains("老砖墙是否计算预留洞口扣梁、楼板、墙的个数") Then
                boolCalcLB = True
            End If

            If arrRule.Contains("梁") Then
                colGirder = Me.colGirder
                allIntElem.ColInterGirder = Me.colGirder
            End If
            If arrRule.Contains("楼梯") Then
                colFL = Me.colFL
                allIntElem.ColInterFl = Me.colFL
            End If
            If arrRule.Contains("楼板") Then
                allIntElem.ColInterBoard = Me.colFloor
                colBoard = Me.colFloor
            End If
            '收集楼板
            If arrRule.Contains("楼板是否计算预留洞口扣梁、楼板、墙的个数") Then
                boolCalcBoard = True
            End If
            If arrRule.Contains("砌体/抹灰") Then
                ' Same layer filter as in the board-bottom method. Here a non-empty match forces
                ' the layer path even for rectangles.
                allIntElem.colInterZm = FilterIntersectElement(Me.curEle, colZM, True)
                If Not allIntElem.colInterZm Is Nothing AndAlso allIntElem.colInterZm.Count > 0 Then
                    polyArrRes = True
                End If
            End If
            If boolCalcLB Then
                Dim inrtLbArea As Double = 0.0#
                Dim inrtDbArea As Double = 0.0#
                Dim inrtGirderArea As Double = 0.0#
                Dim inrtZhuanQiangArea As Double = 0.0#
                Dim inrtFLArea As Double = 0.0#
                Call GetPoleDecorateModuleOverWallLBQLArea(curEle, decoPole, Nothing, 0.0#, colGirder, colWalls, colFL, colLB, colQw, False, True, zqHeight, Nothing, Nothing, inrtFLArea, inrtLbArea, inrtDbArea, inrtGirderArea, inrtZhuanQiangArea, colAllInter)
                ' Wall strip at zqHeight, computed exactly as in the board-bottom method.
                area1 = len * zqHeight - inrtLbArea - inrtDbArea - inrtGirderArea - inrtZhuanQiangArea - inrtFLArea
            End If

            If boolCalcBoard Then
                Dim inrtLbArea As Double = 0.0#
                Dim inrtDbArea As Double = 0.0#
                Dim inrtGirderArea As Double = 0.0#
                Dim inrtZhuanQiangArea As Double = 0.0#
                Dim inrtFLArea As Double = 0.0#
                Call GetPoleDecorateModuleOverWallLBQLArea(curEle, decoPole, Nothing, 0.0#, colGirder, colWalls, colFL, colLB, colQw, False, True, tjxHeight, Nothing, Nothing, inrtFLArea, inrtLbArea, inrtDbArea, inrtGirderArea, inrtZhuanQiangArea, colAllInter)
                ' Board strip at tjxHeight, later carved out of area1.
                area2 = len * tjxHeight - inrtLbArea - inrtDbArea - inrtGirderArea - inrtZhuanQiangArea - inrtFLArea
            End If
        End If
        If area1 < 0 Then
            area1 = 0.0#
        End If
        ' Same clamp as before: area1 keeps only the part that exceeds area2, otherwise it becomes
        ' 0.
        If area1 - area2 > 0 Then
            area1 = area1 - area2
        Else
            area1 = 0.0
        End If
        Dim dnjYmLbArea As Double = 0.0#
        Dim dnjYmGirderArea1 As Double = 0.0#
        Dim dnjYmQwArea As Double = 0.0#
        Dim dnjYmFlArea As Double = 0.0#
        '吊顶的面积
        Dim ddArea As Double = 0.0#
        Dim ddLbArea As Double = 0.0#
        Dim ddQwArea As Double = 0.0#
        Dim ddGirderArea As Double = 0.0#
        Dim ddFlArea As Double = 0.0#
        ' The first pass at ddHeight produces colInterDd, which the board/girder call below
        ' consumes. The three calls depend on each other's collections and must keep this order.
        Call GetPoleDecorateModuleOverWallLBQLArea(curEle, decoPole, Nothing, 0.0#, colGirder, colWalls, Nothing, Nothing, Nothing, False, True, ddHeight, Nothing, colInterDd, ddArea, ddLbArea, ddQwArea, ddGirderArea, ddFlArea, colAllInter)
        ' Fills dnjYmDb (board) and dnjYmGirderArea (girder), measured at ddHeight, and returns
        ' colInterFL for the next pass.
        Call GetPoleDecorateModuleOverGirderAndBoardArea(curEle, decoPole, Nothing, 0.0#, colBoard, colGirder, False, True, ddHeight, colInterDd, colInterFL, dnjYmDb, dnjYmGirderArea, colAllInter)
        ' Fills the four dnjYm wall, stair and brick values used by the non-layer formula.
        Call GetPoleDecorateModuleOverWallLBQLArea(curEle, decoPole, Nothing, 0.0#, colGirder, colWalls, colFL, colLB, colQw, False, True, ddHeight, colInterFL, Nothing, 0.0#, dnjYmLbArea, dnjYmGirderArea1, dnjYmQwArea, dnjYmFlArea, colAllInter)
        If polyArrRes Then
            ' Starts a fresh collection, so only the intersections recorded by GetDLZMSubArea are
            ' passed to the check content.
            colAllInter = New Collection
            Dim wallUpHeight As Integer = 0
            Dim wallDownHeight As Integer = 0
            ' Only the wall's lower absolute height is used; it anchors ddHeight to the model's
            ' elevation.
            MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, curEle, wallUpHeight, wallDownHeight)
            ' The plane sits at (wallDownHeight + ddHeight) / 304.8, converting mm to Revit's
            ' internal feet, and its normal points down. For example, 0 + 2700 gives about 8.858
            ' ft.
            Dim cutPlane As Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0.0#, 0.0#, -1.0#), New XYZ(0.0#, 0.0#, (wallDownHeight + ddHeight) / 304.8))
            ' CutWithHalfSpace keeps the part of the solid on the side the normal points to, so
            ' only the opening below the ceiling bottom remains for the deduction.
            decSolid = BooleanOperationsUtils.CutWithHalfSpace(decSolid, cutPlane)
            Dim needFace As Face = Nothing
            ' Takes the first face returned by GetNeedDedctionFace1. If the cut gives Nothing or
            ' no face is returned, face becomes Nothing before GetDLZMSubArea is called.
            If Not decSolid Is Nothing Then
                For Each needFace In GetNeedDedctionFace1(face, decSolid)
                    Exit For
                Next
            End If
            face = needFace

            '获取面层相交信息
            Dim decSubAreaInfo1 As decSubAreaInfo = GetDLZMSubArea(curEle, decSolid, face, allIntElem, colAllInter, countItem)
            If Not isRect Then
                calcResult.formula = "（多边形的面积输入) = " & CTDbl(polygonDLZMArea)
                calcResult.result = polygonDLZMArea
            Else
                calcResult.formula = "（矩形洞口的宽" & CTDbl(len / 1000) & "x矩形洞口的高" & CTDbl(ddHeight / 1000)
                ' The rectangle's gross area uses ddHeight as its height. For example, 2000 × 2700
                ' / 10⁶ = 5.4 m².
                calcResult.result = len * ddHeight / 1000 / 1000
            End If
            calcResult.formula &= " - 面层的个数" & CTDbl(decSubAreaInfo1.InterZmArea) & "-与梁相交扣减的面积" & CTDbl(decSubAreaInfo1.InterGirderArea) & "-与砖墙相交扣减的面积" & CTDbl(decSubAreaInfo1.InterTWallArea) & "-与楼梯相交扣减的面积" & CTDbl(decSubAreaInfo1.InterFlArea) & "-与老砖墙相交扣减的面积" & CTDbl(decSubAreaInfo1.InterLBArea) & "-与其他砖墙相交扣减的面积" & CTDbl(decSubAreaInfo1.InterQWallArea) & "-与墙相交的面积" & CTDbl(area1 / 1000 / 1000) & "-与楼板扣减的面积" & CTDbl(area2 / 1000 / 1000) & "-与楼板相交扣减的面积" & CTDbl(decSubAreaInfo1.InterBoardArea)
            ' As in the board-bottom method, only area1 and area2 are converted from mm²; the
            ' decSubAreaInfo values are subtracted as they are.
            calcResult.result -= (area1 / 1000 / 1000 + area2 / 1000 / 1000 + decSubAreaInfo1.InterZmArea + decSubAreaInfo1.InterGirderArea + decSubAreaInfo1.InterBoardArea + decSubAreaInfo1.InterTWallArea + decSubAreaInfo1.InterFlArea + decSubAreaInfo1.InterLBArea + decSubAreaInfo1.InterQWallArea)
        Else
            calcResult.formula = "（矩形洞口的宽" & CTDbl(len / 1000) & "x矩形洞口的高" & CTDbl(ddHeight / 1000) & "-与墙相交的面积" & CTDbl(area1 / 1000 / 1000) & "-与楼板扣减的面积" & CTDbl(area2 / 1000 / 1000) & "-与砖墙相交扣减的面积" & CTDbl(dnjYmLbArea / 1000 / 1000) & "-与楼梯相交扣减的面积" & CTDbl(dnjYmGirderArea1 / 1000 / 1000) & "-与老砖墙相交扣减的面积" & CTDbl(dnjYmQwArea / 1000 / 1000) & "-与其他砖墙相交扣减的面积" & CTDbl(dnjYmFlArea / 1000 / 1000) & "-与梁相交扣减的面积" & CTDbl(dnjYmGirderArea / 1000 / 1000) & "-与楼板相交扣减的面积" & CTDbl(dnjYmDb / 1000 / 1000)
            ' Example: len 2000, ddHeight 2700, area1 1,000,000 and all else 0 gives 5.4 − 1 = 4.4
            ' m². The result is not clamped at zero.
            calcResult.result = len * ddHeight / 1000 / 1000 - area1 / 1000 / 1000 - area2 / 1000 / 1000 - dnjYmLbArea / 1000 / 1000 - dnjYmGirderArea1 / 1000 / 1000 - dnjYmQwArea / 1000 / 1000 - dnjYmFlArea / 1000 / 1000 - dnjYmGirderArea / 1000 / 1000 - dnjYmDb / 1000 / 1000
        End If
        '设置构件扣减检查内容
        Call GetDedectionsCheckContent(curEle, colAllInter, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
End Class
