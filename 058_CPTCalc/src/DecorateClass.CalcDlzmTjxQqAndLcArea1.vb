' Works out quantities for one finish element and writes each result into calcResult as a readable
' formula and a numeric value. Each of the four routines turns the rule names in arrRule into a
' choice of the class's element collections and passes those to shared helpers. The helpers return
' overlap areas or lengths, and the routine subtracts them from a gross length or
' length-times-height. Every routine then hands its exclusion collection, filled during the helper
' calls, to GetDedectionsCheckContent together with curEle and the current type. Inputs are
' divided by 1000 for lengths and by 1000*1000 for areas before output.
Imports BaseControl
Imports ComponentProper
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports DevExpress.XtraTreeList.Nodes
Imports CadLib
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports GraphicsMathLib
Imports Document = Autodesk.Revit.DB.Document
Imports DevExpress.XtraTreeList
Imports NPOI.SS.Formula.Functions
Imports ElevationLib.MemoryProperDataClass
Imports NPOI.HPSF

Partial Public Class DecorateClass
    Inherits CPTCalc.BaoWenDecorateBase

    ''' <summary>
    ''' Gives the area of a strip of height tjxHeight along len, less the overlap areas that
    ''' GetPoleDecorateModuleOverWallLBQLArea reports for the collections the rules switch on.
    ''' </summary>
    Private Sub CalcDlzmTjxArea(decoPole As Element, len As Double, tjxHeight As Double, isRect As Boolean, arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, countItem As String)
        Dim colKPoleSelect As Collection = Nothing
        Dim colQPoleSelect As Collection = Nothing
        Dim colPoleSelect As Collection = Nothing
        Dim colGPoleSelect As Collection = Nothing
        Dim colPoleSelect1 As Collection = Nothing
        Dim colTwallSelect As Collection = Nothing
        Dim colQwallSelect As Collection = Nothing
        Dim colWallSelect As Collection = Nothing
        Dim colLBSelect As Collection = Nothing
        Dim colFLSelect As Collection = Nothing
        Dim colFloorSelect As Collection = Nothing
        Dim colGirderSelect As Collection = Nothing
        Dim colTjxDelExclude As New Collection
        ' A collection is chosen only when its rule text appears in arrRule. With a Nothing or
        ' empty arrRule, every selection stays Nothing and the helpers receive no collections. The
        ' "构造柱" rule switches on both colQPole and colQwall.
        If arrRule Is Nothing = False AndAlso arrRule.Count > 0 Then
            'Pole
            If arrRule.Contains("预埋铁件") Then colKPoleSelect = colKPole
            If arrRule.Contains("构造柱") Then colQPoleSelect = colQPole
            If arrRule.Contains("馈电柱填充") Then colGPoleSelect = colGPole
            AddTwoCollection(colKPoleSelect, colQPoleSelect, colPoleSelect)
            AddTwoCollection(colPoleSelect, colGPoleSelect, colPoleSelect1)

            'wall
            If arrRule.Contains("土建墙体") Then colTwallSelect = colTwall
            If arrRule.Contains("构造柱") Then colQwallSelect = colQwall
            AddTwoCollection(colTwallSelect, colQwallSelect, colWallSelect)

            'LB
            If arrRule.Contains("栏杆扶手") Then colLBSelect = colLB
            If arrRule.Contains("临边防护") Then

            End If
            'Girder
            If arrRule.Contains("过梁") Then colGirderSelect = colGirder
            If arrRule.Contains("飞边") Then colFLSelect = colFL
            If arrRule.Contains("地面做法") Then colFloorSelect = colFloor
        End If

        Dim xyyArea As Double = 0.0
        Dim decoArea As Double = 0.0
        Dim qqArea As Double = 0.0
        Dim decoLblArea As Double = 0.0

        ' tjxHeight is the height passed here, so the four areas (each starting at 0) are measured
        ' over the same strip whose gross area is computed below; colTjxDelExclude collects
        ' exclusions for the final deduction check.
        GetPoleDecorateModuleOverWallLBQLArea(curEle, decoPole, Nothing, 0, colGirderSelect, colTwallSelect, colFLSelect, colLBSelect, colQwallSelect, False, True, tjxHeight, Nothing, Nothing, 0, xyyArea, decoArea, qqArea, decoLblArea, colTjxDelExclude)

        ' A non-rectangular element gets an empty formula and a zero result, but the deduction
        ' check below still runs on it.
        If isRect = False Then
            calcResult.formula = ""
            calcResult.result = 0
        Else
            calcResult.formula = "电料管沟找平：(" & CTDbl(len / 1000) & "*" & CTDbl(tjxHeight / 1000) & "-" & CTDbl(xyyArea / 1000 / 1000) & "-" & CTDbl(decoArea / 1000 / 1000) & "-" & CTDbl(qqArea / 1000 / 1000) & "-" & CTDbl(decoLblArea / 1000 / 1000)
            ' Example: len 6000 and tjxHeight 300 give 6000*300/1000/1000 = 1.8. Subtracting
            ' xyyArea 90000 (0.09) and the other areas at 0 leaves 1.71.
            calcResult.result = len * tjxHeight / 1000 / 1000 - xyyArea / 1000 / 1000 - decoArea / 1000 / 1000 - qqArea / 1000 / 1000 - decoLblArea / 1000 / 1000
        End If

        'deduction
        GetDedectionsCheckContent(curEle, colTjxDelExclude, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' Gives a net length: len minus the overlap lengths that GetDLZMTJXDeduction reports for the
    ''' selected walls, flanges and railings.
    ''' </summary>
    Private Sub CalcDlzmTjxLen(len As Double, isRect As Boolean, arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, countItem As String)
        Dim colTjxDeduction As Double = 0
        Dim girderDeduction As Double = 0
        Dim pileCapDeduction As Double = 0
        Dim lbqqDeduction As Double = 0
        Dim colKPoleSelect As Collection = Nothing
        Dim colQPoleSelect As Collection = Nothing
        Dim colPoleSelect As Collection = Nothing
        Dim colGPoleSelect As Collection = Nothing
        Dim colPoleSelect1 As Collection = Nothing
        Dim colTwallSelect As Collection = Nothing
        Dim colQwallSelect As Collection = Nothing
        Dim colWallSelect As Collection = Nothing
        Dim colLBSelect As Collection = Nothing
        Dim colFLSelect As Collection = Nothing
        Dim colFloorSelect As Collection = Nothing
        Dim colGirderSelect As Collection = Nothing
        Dim colTjxDelExclude As New Collection

        If arrRule Is Nothing = False AndAlso arrRule.Count > 0 Then
            'Pole
            If arrRule.Contains("预埋铁件") Then colKPoleSelect = colKPole
            If arrRule.Contains("构造柱") Then colQPoleSelect = colQPole
            If arrRule.Contains("馈电柱填充") Then colGPoleSelect = colGPole
            AddTwoCollection(colKPoleSelect, colQPoleSelect, colPoleSelect)
            AddTwoCollection(colPoleSelect, colGPoleSelect, colPoleSelect1)

            'wall
            If arrRule.Contains("土建墙体") Then colTwallSelect = colTwall
            If arrRule.Contains("构造柱") Then colQwallSelect = colQwall
            AddTwoCollection(colTwallSelect, colQwallSelect, colWallSelect)

            'LB
            If arrRule.Contains("栏杆扶手") Then colLBSelect = colLB
            If arrRule.Contains("临边防护") Then

            End If
            'Girder
            If arrRule.Contains("过梁") Then colGirderSelect = colGirder
            If arrRule.Contains("飞边") Then colFLSelect = colFL
            If arrRule.Contains("地面做法") Then colFloorSelect = colFloor
        End If

        ' Only the wall, flange, railing and colQwall selections reach this helper. Its four
        ' deduction outputs all start at zero.
        GetDLZMTJXDeduction(curEle, colTwallSelect, colFLSelect, colLBSelect, colQwallSelect, colTjxDeduction, pileCapDeduction, lbqqDeduction, girderDeduction, colTjxDelExclude)

        ' The column and girder deductions are shown as one term in the formula.
        Dim tjxDeduction As Double = colTjxDeduction + girderDeduction


        If isRect = False Then
            calcResult.formula = ""
            calcResult.result = 0
        Else
            calcResult.formula = "电料管沟找平：(" & CTDbl(len / 1000) & "-" & CTDbl(tjxDeduction / 1000) & "-" & CTDbl(lbqqDeduction / 1000) & "-" & CTDbl(pileCapDeduction / 1000)
            ' Example: len 5000, tjxDeduction 200, lbqqDeduction 100, pileCapDeduction 0 give
            ' (5000-200-100-0)/1000 = 4.7.
            calcResult.result = (len - tjxDeduction - lbqqDeduction - pileCapDeduction) / 1000
        End If

        'deduction
        GetDedectionsCheckContent(curEle, colTjxDelExclude, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Gives the area over height zqHeight along len, less the overlap areas. When the "管井外线" rule
    ''' is present, it also subtracts the net area of the lower strip of height tjxHeight.
    ''' </summary>
    Private Sub CalcDlzmQqArea(decoPole As Element, len As Double, zqHeight As Double, tjxHeight As Double, isRect As Boolean, arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, countItem As String)
        Dim zhTjxArea As Double = 0.0
        Dim colKPoleSelect As Collection = Nothing
        Dim colQPoleSelect As Collection = Nothing
        Dim colPoleSelect As Collection = Nothing
        Dim colGPoleSelect As Collection = Nothing
        Dim colPoleSelect1 As Collection = Nothing
        Dim colTwallSelect As Collection = Nothing
        Dim colQwallSelect As Collection = Nothing
        Dim colWallSelect As Collection = Nothing
        Dim colLBSelect As Collection = Nothing
        Dim colFLSelect As Collection = Nothing
        Dim colFloorSelect As Collection = Nothing
        Dim colGirderSelect As Collection = Nothing
        Dim tjxDeduction As Boolean = False

        Dim colQqDelExclude As New Collection
        If arrRule Is Nothing = False AndAlso arrRule.Count > 0 Then
            'Pole
            If arrRule.Contains("预埋铁件") Then colKPoleSelect = colKPole
            If arrRule.Contains("构造柱") Then colQPoleSelect = colQPole
            If arrRule.Contains("馈电柱填充") Then colGPoleSelect = colGPole
            AddTwoCollection(colKPoleSelect, colQPoleSelect, colPoleSelect)
            AddTwoCollection(colPoleSelect, colGPoleSelect, colPoleSelect1)

            'wall
            If arrRule.Contains("土建墙体") Then colTwallSelect = colTwall
            If arrRule.Contains("构造柱") Then colQwallSelect = colQwall
            AddTwoCollection(colTwallSelect, colQwallSelect, colWallSelect)

            'LB
            If arrRule.Contains("栏杆扶手") Then colLBSelect = colLB
            If arrRule.Contains("临边防护") Then

            End If
            'Girder
            If arrRule.Contains("过梁") Then colGirderSelect = colGirder
            If arrRule.Contains("飞边") Then colFLSelect = colFL
            If arrRule.Contains("地面做法") Then colFloorSelect = colFloor
            ' This rule only sets a flag. It triggers the second helper pass below and adds no
            ' collection.
            If arrRule.Contains("管井外线") Then
                tjxDeduction = True
            End If
        End If
        Dim xyyArea As Double = 0.0
        Dim decoArea As Double = 0.0
        Dim qqArea As Double = 0.0
        Dim decoLblArea As Double = 0.0
        Dim decoLblLen As Double = 0
        ' First pass over the full height zqHeight. Unlike the strip routine, it passes decoLblLen
        ' in place of a literal 0.
        GetPoleDecorateModuleOverWallLBQLArea(curEle, decoPole, Nothing, 0, colGirderSelect, colTwallSelect, colFLSelect, colLBSelect, colQwallSelect, False, True, zqHeight, Nothing, Nothing, decoLblLen, xyyArea, decoArea, qqArea, decoLblArea, colQqDelExclude)

        ' Second pass over tjxHeight with the same selections and the same colQqDelExclude, so
        ' exclusions from both passes reach the final deduction check.
        If tjxDeduction Then
            Dim qqTjxxyyArea As Double = 0.0
            Dim qqTjxArea As Double = 0.0
            Dim qqTjxQqArea As Double = 0.0
            Dim qqTjxDecoLblArea As Double = 0.0
            Dim qqTjxDecoLblLen As Double = 0
            GetPoleDecorateModuleOverWallLBQLArea(curEle, decoPole, Nothing, 0, colGirderSelect, colTwallSelect, colFLSelect, colLBSelect, colQwallSelect, False, True, tjxHeight, Nothing, Nothing, qqTjxDecoLblLen, qqTjxxyyArea, qqTjxArea, qqTjxQqArea, qqTjxDecoLblArea, colQqDelExclude)
            ' zhTjxArea stays in unscaled squared units and is divided by 1000*1000 only where it
            ' is subtracted below. Without the flag it remains 0.
            zhTjxArea = (len * tjxHeight - qqTjxxyyArea - qqTjxArea - qqTjxQqArea - qqTjxDecoLblArea)
        End If

        If isRect = False Then
            calcResult.formula = ""
            calcResult.result = 0
        Else
            calcResult.formula = "电料管沟找平：(" & CTDbl(len / 1000) & "*" & CTDbl(zqHeight / 1000) & "-" & CTDbl(zhTjxArea / 1000 / 1000) & "-" & CTDbl(xyyArea / 1000 / 1000) & "-" & CTDbl(decoArea / 1000 / 1000) & "-" & CTDbl(qqArea / 1000 / 1000) & "-" & CTDbl(decoLblArea / 1000 / 1000)
            ' Example: len 6000, zqHeight 2800, tjxHeight 300 and no overlaps give 16.8 - 1.8 =
            ' 15.0.
            calcResult.result = len * zqHeight / 1000 / 1000 - xyyArea / 1000 / 1000 - decoArea / 1000 / 1000 - qqArea / 1000 / 1000 - decoLblArea / 1000 / 1000 - zhTjxArea / 1000 / 1000
        End If

        'deduction
        GetDedectionsCheckContent(curEle, colQqDelExclude, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Gives a finish area from a girder element. A rectangular shape uses the net length times
    ''' decorateHeight times factor xs; any other shape uses polygonLCArea directly. Both subtract
    ''' the stair area when that rule is present.
    ''' </summary>
    Private Sub CalcLcArea1(girderElem As Element, len As Double, decorateHeight As Double, polygonLCArea As Double, xs As Double, isRect As Boolean, arrRule As ArrayList, stairArea As Double, ByRef calcResult As CptLib.CalcResult, countItem As String)
        Dim zhTjxArea As Double = 0.0
        Dim colKPoleSelect As Collection = Nothing
        Dim colQPoleSelect As Collection = Nothing
        Dim colPoleSelect As Collection = Nothing
        Dim colGPoleSelect As Collection = Nothing
        Dim colPoleSelect1 As Collection = Nothing
        Dim colTwallSelect As Collection = Nothing
        Dim colQwallSelect As Collection = Nothing
        Dim colWallSelect As Collection = Nothing
        Dim colLBSelect As Collection = Nothing
        Dim colFLSelect As Collection = Nothing
        Dim colFloorSelect As Collection = Nothing
        Dim colGirderSelect As Collection = Nothing
        Dim stairAreaDeduction As Double = 0.0
        Dim colQqDelExclude As New Collection
        If arrRule Is Nothing = False AndAlso arrRule.Count > 0 Then
            'Pole
            If arrRule.Contains("预埋铁件") Then colKPoleSelect = colKPole
            If arrRule.Contains("构造柱") Then colQPoleSelect = colQPole
            If arrRule.Contains("馈电柱填充") Then colGPoleSelect = colGPole
            AddTwoCollection(colKPoleSelect, colQPoleSelect, colPoleSelect)
            AddTwoCollection(colPoleSelect, colGPoleSelect, colPoleSelect1)

            'wall
            If arrRule.Contains("土建墙体") Then colTwallSelect = colTwall
            If arrRule.Contains("构造柱") Then colQwallSelect = colQwall
            AddTwoCollection(colTwallSelect, colQwallSelect, colWallSelect)

            'LB
            If arrRule.Contains("栏杆扶手") Then colLBSelect = colLB
            If arrRule.Contains("临边防护") Then

            End If
            'Girder
            If arrRule.Contains("过梁") Then colGirderSelect = colGirder
            ' stairArea is subtracted only when this rule is present. Otherwise the stair term
            ' stays 0 in both formula branches.
            If arrRule.Contains("楼梯面积") Then stairAreaDeduction = stairArea
        End If
        Dim innerSideX As Integer = 0
        Dim innerSideZ As Integer = 0
        Dim graphyAll As GraphicsBlock() = Nothing
        Dim leftWallLen As Double = 0.0
        ' Without a girder element, innerSideZ and innerSideX stay 0 when passed to
        ' CalcOverLenByPole.
        If girderElem Is Nothing = False Then
            ElevationLib.MemoryProperDataClass.GetQFUDHeight(PubModule.m_doc, girderElem, innerSideZ, innerSideX)
        End If

        ' graphyAll starts as Nothing and is passed to this call, to CalcLCWallLen and to
        ' CalcLCGriderSublen in that order, all three sharing colQqDelExclude.
        Dim lcOverWallLen As Double = CalcOverLenByPole(colTwallSelect, girderElem, innerSideZ, innerSideX, graphyAll, colQqDelExclude)

        ' Held as Integer, so whatever length it ends up with is a whole number in both the
        ' formula and the result.
        Dim lcQwallLen As Integer = 0
        CalcLCWallLen(colQwallSelect, girderElem, lcQwallLen, graphyAll, colQqDelExclude)

        Dim curGirderHeight As Double = 0.0
        Dim curHoleHeight As Double = 0.0
        Dim reHeight As Double = 0
        Dim lcOverGriderOuter As Collection = Nothing
        Dim lcOverGriderOuterHoleLen As Collection = Nothing
        Dim lcGirderSubLenOuter As Double = 0
        Dim lcGirderSubLenOuterHole As Double = 0
        ' GetComponentLineGraphy and GetGriderHeight run before CalcLCGriderSublen, which takes
        ' CurGraphy and the two heights just read.
        If girderElem Is Nothing = False Then
            ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, girderElem)
            ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, girderElem, curHoleHeight, curGirderHeight)
            CalcLCGriderSublen(colGirderSelect, CurGraphy, girderElem, curGirderHeight, curHoleHeight, 0, len, 0, leftWallLen, lcOverWallLen, graphyAll, lcOverGriderOuter, lcOverGriderOuterHoleLen, colQqDelExclude, lcGirderSubLenOuter, lcGirderSubLenOuterHole)
            reHeight = lcGirderSubLenOuterHole
            ' With a girder, the wall-overlap length subtracted below becomes leftWallLen rather
            ' than the CalcOverLenByPole result, and reHeight takes lcGirderSubLenOuterHole.
            ' Without a girder, reHeight stays 0.
            lcOverWallLen = leftWallLen
        End If
        If isRect = False Then
            ' polygonLCArea is used as given, without the /1000/1000 scaling applied to the stair
            ' deduction.
            calcResult.formula = "柱侧找平面积：" & CTDbl(polygonLCArea) & "-" & CTDbl(stairAreaDeduction / 1000 / 1000)
            calcResult.result = polygonLCArea - stairAreaDeduction / 1000 / 1000
        Else
            '墙柱多断面 
            calcResult.formula = "找平面积：(" & CTDbl(len / 1000) & "-" & CTDbl(lcOverWallLen / 1000) & "-" & CTDbl(lcQwallLen / 1000) & "-" & CTDbl(reHeight / 1000) & ")" & "*" &
                decorateHeight / 1000 & "*" & CTDbl(xs) & "-" & CTDbl(stairAreaDeduction / 1000 / 1000)

            ' Example: len 6000, lcOverWallLen 400, lcQwallLen 200, reHeight 0, decorateHeight
            ' 3000 and xs 1 give 5400*3000/1000/1000 = 16.2, less any stair area.
            calcResult.result = (len - lcOverWallLen - lcQwallLen - reHeight) * decorateHeight / 1000 / 1000 * xs - stairAreaDeduction / 1000 / 1000
            '梁侧找平
            If lcOverGriderOuterHoleLen Is Nothing = False AndAlso lcOverGriderOuterHoleLen.Count > 0 Then
                Dim strReduceHeight As String = ""
                Dim tolReduceHeightArea As Double = 0
                ' The collection is read 1-based in groups of five, and only the second item of
                ' each group is taken as an area. With 10 items, i runs 1 and 6, reading items 2
                ' and 7.
                For i As Integer = 1 To lcOverGriderOuterHoleLen.Count Step 5
                    strReduceHeight += CTDbl(lcOverGriderOuterHoleLen(i + 1) / 1000 / 1000) & "+"
                    tolReduceHeightArea += lcOverGriderOuterHoleLen(i + 1) / 1000 / 1000
                Next
                If strReduceHeight Is Nothing = False AndAlso strReduceHeight.Length > 0 Then
                    ' Drops the trailing "+" and wraps the terms as "-(a+b)", matching the total
                    ' subtracted from the result.
                    strReduceHeight = "-(" & strReduceHeight.Substring(0, strReduceHeight.Length - 1) & ")"
                End If

                calcResult.formula += strReduceHeight
                calcResult.result -= tolReduceHeightArea
            End If
        End If
        ' The deduction check also runs for non-rectangular elements, after their polygon-area
        ' result is set.
        GetDedectionsCheckContent(curEle, colQqDelExclude, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub


End Class
