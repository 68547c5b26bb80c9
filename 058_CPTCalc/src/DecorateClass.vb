' Computes floor-area results for the current element, given a gross area and a set of optional
' deductions. Each of the two routines keeps only the deductions whose rule text appears in
' arrRule. It calls GetLDMAreaFormula to get the opening formula text and writes the formula
' string and numeric result into calcResult. It then passes the ids of every selected deducted
' element to GetDedectionsCheckContent. Areas are divided by 1000 twice for both the result and
' the shown terms. The condition argument is multiplied by 1000 twice before being passed on.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports CptLib
Imports ComponentLib
Imports Func
Imports GraphicsMathLib


Imports BaseControlLib.BaseControlLibML

Imports RevitLib

Imports CommonLib
Imports System.Windows.Forms
Imports ElevationLib.ElevationManager
Imports CadLib

Imports Autodesk.Revit.DB
Imports RevitCXConversionLib.RevitToCXConversionLib

Imports ElevationLib
Imports ElevationLib.FormulaProcessManager
Imports ElevationLib.OutPutResultManager
Imports ElevationLib.MemoryProperDataClass
Imports Autodesk.Revit.UI
Imports System.Windows

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    '定义窗体编号
    Public Shared MFno As Integer = 601
    Dim intOutUpHeight As Integer = 0
    Dim intOutDownHeight As Integer = 0

    Dim bFno As Integer = 0
    Dim bFid As Integer = 0

    Dim lineDecoUpHeight As Double
    Dim lineDecoDownHeight As Double

    '统计内外粉刷地面线装修时的开洞面积条件(2003-xxxx)
    Dim linearDecoHoleCondition As Double

    '统计内外粉刷地面线装修时的开洞面积条件(2003-xxxx)
    Dim linearDecoHoleConditionQD As Double

    Dim colLDMJSJ As Collection = Nothing
    '柱
    Dim colPole As Collection = Nothing
    Dim colKPole As Collection = Nothing  '宽柱
    Dim colGPole As Collection = Nothing
    Dim colQPole As Collection = Nothing
    '墙
    Dim colWall As Collection = Nothing
    Dim colWallLB As Collection = Nothing
    Dim colMCD As Collection = Nothing

    '门窗
    Dim colWindow As Collection = Nothing
    Dim colDoor As Collection = Nothing

    '飘窗
    Dim colBayWindow As Collection = Nothing

    '装修线
    Dim colLineDecorate As Collection = Nothing

    '雨篷
    Dim colQQ As Collection = Nothing
    '台阶下侧面
    Dim colTJX As Collection = Nothing
    '坑塌板
    Dim colKTB As Collection = Nothing
    Dim colCT As Collection = Nothing
    '楼板
    Dim colFloor As Collection = Nothing
    '梁
    Dim colGirder As Collection = Nothing
    Dim colAllGirder As Collection = Nothing
    '卧室墙裙(2006)
    Dim colWMQJ As Collection = Nothing
    'sbjc设备基础(2006)
    Dim colSBJC As Collection = Nothing
    'jbq集水井(2006)
    Dim colJBQ As Collection = Nothing
    '房楼（地）面(2006)
    Dim colFL As Collection = Nothing
    Dim colTrench As Collection = Nothing
    'TP台盘(2006.09.20)
    Dim colTp As Collection = Nothing
    '卧室墙裙墙面积线(2017-02-03)
    Dim colLDMQJ As Collection = Nothing
    '楼梯(2006)
    Dim colStep As Collection = Nothing
    Dim colRampway As Collection = Nothing

    '雨篷
    Dim colYP As Collection = Nothing
    '台阶_台面
    Dim colTYTG As Collection = Nothing
    '台阶_踢面
    Dim colYX As Collection = Nothing
    '台阶_踏步立板
    Dim colLB As Collection = Nothing

    ''' <summary>
    ''' Read by both routines: colTwall when the brick-wall rule is selected and colQwall when the
    ''' large-formwork concrete-wall rule is selected.
    ''' </summary>
    Dim colTwall As Collection = Nothing
    Dim colQwall As Collection = Nothing

    '楼梯
    Dim colQL As Collection = Nothing
    Dim colZM As Collection = Nothing
    Dim colYD As Collection = Nothing
    Dim colStair As Collection = Nothing

    '用于判断一层顶面的楼（地）面类型和楼板底面是否都为坡道
    Dim isslopeTp As Boolean = True

    '房间
    Dim colRoom As Collection = Nothing
    ''' <summary>
    ''' Applies the rule list to decide which deductions count, then builds the formula and result.
    ''' Only when GetLDMAreaFormula returns True is the coefficient xs applied; otherwise the result
    ''' ignores xs.
    ''' </summary>
    Private Sub CalcLdmArea(area As Double, length As Double, width As Double, xs As Double, arrRule As System.Collections.ArrayList, ldmHole As Collection, subArea As Double, holeFormula As String,
                      poleArea As Double, poleFormula As String, colPole3DCheckId As Collection, doorArea As Double,
                      colMCDBC3DCheckId As Microsoft.VisualBasic.Collection, jsjArea As Double, colJSJ3DCheckId As Microsoft.VisualBasic.Collection, sbjcArea As Double, colsbjc3DCheckId As Microsoft.VisualBasic.Collection,
                      trenchArea As Double, colTrench3DCheckId As Microsoft.VisualBasic.Collection, jbqArea As Double, colJBQ3DCheckId As Microsoft.VisualBasic.Collection, mcCondition As Double,
                     ByRef calcResult As CptLib.CalcResult, countItem As String)

        ' Every deduction local starts at zero or empty, so a rule that is not selected adds
        ' nothing to the result and only a "-0" style term to the formula.
        Dim subHoleArea As Double = 0
        Dim poArea As Double = 0
        Dim caHoleFormula As String = String.Empty
        Dim ctHole As Collection = Nothing
        Dim poleCacFormu As String = String.Empty
        Dim doorArea1 As Double = 0
        Dim jsjArea1 As Double = 0
        Dim sbjcArea1 As Double = 0
        Dim trenchArea1 As Double = 0
        Dim jbqArea1 As Double = 0
        ' Despite its name, this gathers ids of every selected deduction kind (poles, openings,
        ' sumps, equipment foundations, trenches, the 计部池 item) into one collection keyed by the
        ' id's decimal string.
        Dim col3DPoleCheckId As New Collection '拉通之后的柱Id集

        Dim strReplaceFormula As String = "" '要替换的公式文字

        ' With arrRule Nothing or empty, every deduction stays zero and ctHole stays Nothing. The
        ' result is then just area scaled to square metres, e.g. 12,000,000 becomes 12.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            '墙
            Dim colWall3DCheckId1 As Collection = Nothing
            Dim colQWall3DCheckId1 As Collection = Nothing
            Dim colWall3DCheckId As Collection = Nothing
            ' Rule names are matched by exact string equality through ArrayList.Contains, so the
            ' text must match character for character.
            If arrRule.Contains("输入扣减洞口") Then
                ctHole = ldmHole
                subHoleArea = subArea
                caHoleFormula = holeFormula
            End If
            If arrRule.Contains("输入扣减柱") Then
                poArea = poleArea
                poleCacFormu = poleFormula
                Dim lngPole3DCheckId As Integer
                ' Each item is converted to Integer under Option Strict Off. If this collection is
                ' Nothing while the rule is selected, the For Each throws.
                For Each lngPole3DCheckId In colPole3DCheckId
                    ' The key check skips ids already present, including ones added by another
                    ' deduction kind. Without it, Collection.Add would throw on a duplicate key.
                    If Not col3DPoleCheckId.Contains(lngPole3DCheckId) Then
                        col3DPoleCheckId.Add(lngPole3DCheckId, lngPole3DCheckId.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("输入扣减砖墙") Then
                colWall3DCheckId1 = colTwall
            End If
            If arrRule.Contains("输入扣减大钢模混凝土墙") Then
                colQWall3DCheckId1 = colQwall
            End If
            AddTwoCollection(colWall3DCheckId1, colQWall3DCheckId1, colWall3DCheckId)
            ' Either of two rule names selects the door and window opening deduction here;
            ' CalcLdmKlArea accepts only the first.
            If arrRule.Contains("输入扣减门窗洞") OrElse arrRule.Contains("扣减门窗洞含门窗洞基层") Then
                doorArea1 = doorArea
                Dim lngmcdbc3DCheckId As Integer
                For Each lngmcdbc3DCheckId In colMCDBC3DCheckId
                    If Not col3DPoleCheckId.Contains(lngmcdbc3DCheckId) Then
                        col3DPoleCheckId.Add(lngmcdbc3DCheckId, lngmcdbc3DCheckId.ToString)
                    End If
                Next
            End If

            ' Unlike the other deductions, this rule name has no "输入" prefix, so it must be listed
            ' in exactly this form.
            If arrRule.Contains("扣减集水井") Then
                jsjArea1 = jsjArea
                Dim lng1DajwCheckId As Integer
                For Each lng1DajwCheckId In colJSJ3DCheckId
                    If Not col3DPoleCheckId.Contains(lng1DajwCheckId) Then
                        col3DPoleCheckId.Add(lng1DajwCheckId, lng1DajwCheckId.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("输入扣减设备基础") Then
                sbjcArea1 = sbjcArea
                Dim lngsbjc3DCheckId As Integer
                For Each lngsbjc3DCheckId In colsbjc3DCheckId
                    If Not col3DPoleCheckId.Contains(lngsbjc3DCheckId) Then
                        col3DPoleCheckId.Add(lngsbjc3DCheckId, lngsbjc3DCheckId.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("输入扣减排水沟") Then
                trenchArea1 = trenchArea
                Dim lng1DajwCheckId As Integer
                For Each lng1DajwCheckId In colTrench3DCheckId
                    If Not col3DPoleCheckId.Contains(lng1DajwCheckId) Then
                        col3DPoleCheckId.Add(lng1DajwCheckId, lng1DajwCheckId.ToString)
                    End If
                Next
            End If

            If arrRule.Contains("输入扣减计部池") Then
                jbqArea1 = jbqArea
                Dim lngJBQ3DCheckId As Integer
                For Each lngJBQ3DCheckId In colJBQ3DCheckId
                    If Not col3DPoleCheckId.Contains(lngJBQ3DCheckId) Then
                        col3DPoleCheckId.Add(lngJBQ3DCheckId, lngJBQ3DCheckId.ToString)
                    End If
                Next
            End If
        End If
        ' ctHole is Nothing unless the hole rule was selected. The condition is multiplied by
        ' 1000*1000 before being handed over with the hole list. strReplaceFormula is passed in
        ' and then used as the start of the formula text.
        If GetLDMAreaFormula(ctHole, length, width, area, strReplaceFormula, xs, mcCondition * 1000 * 1000) Then
            ' xs within 0.00001 of 1 counts as no coefficient. The formula then starts with
            ' formulaHead and does not show xs.
            If Math.Abs(xs - 1) < 0.00001 Then
                calcResult.formula = formulaHead + strReplaceFormula + caHoleFormula + poleCacFormu + "-" + CTDbl(jsjArea1 / 1000 / 1000) +
                "-" + CTDbl(doorArea1 / 1000 / 1000) + "-" + CTDbl(sbjcArea1 / 1000 / 1000) + "-" + CTDbl(trenchArea1 / 1000 / 1000) + "-" + CTDbl(jbqArea1 / 1000 / 1000)
            Else
                ' For a real coefficient, e.g. xs = 0.5, the text starts with "间断体积=" and ends
                ' with "-0.5".
                calcResult.formula = "间断体积=" + strReplaceFormula + caHoleFormula + poleCacFormu + "-" + CTDbl(jsjArea1 / 1000 / 1000) +
                "-" + CTDbl(doorArea1 / 1000 / 1000) + "-" + CTDbl(sbjcArea1 / 1000 / 1000) + "-" + CTDbl(trenchArea1 / 1000 / 1000) + "-" + CTDbl(jbqArea1 / 1000 / 1000) + "-" + CTDbl(xs)
            End If
            ' Example with xs = 1: area 20,000,000, subHoleArea 1,000,000, poArea 500,000 and
            ' every other amount 0 gives (20,000,000 - 1,000,000 - 500,000) / 1,000,000 = 18.5.
            ' doorArea1 enters this sum with a plus sign.
            calcResult.result = (area - subHoleArea - poArea - jsjArea1 + doorArea1 - sbjcArea1 - trenchArea1 - jbqArea1) * xs / 1000 / 1000
        Else
            ' When GetLDMAreaFormula returns False the formula always uses formulaHead, even if xs
            ' is not 1.
            calcResult.formula = formulaHead + strReplaceFormula + caHoleFormula + poleCacFormu + "-" + CTDbl(jsjArea1 / 1000 / 1000) +
            "-" + CTDbl(doorArea1 / 1000 / 1000) + "-" + CTDbl(sbjcArea1 / 1000 / 1000) + "-" + CTDbl(trenchArea1 / 1000 / 1000) + "-" + CTDbl(jbqArea1 / 1000 / 1000)
            ' This branch leaves out xs. With xs = 0.5 and the same inputs as above, the result
            ' stays 18.5 rather than 9.25.
            calcResult.result = (area - subHoleArea - poArea - jsjArea1 + doorArea1 - sbjcArea1 - trenchArea1 - jbqArea1) / 1000 / 1000
        End If

        '对于房间的检查集
        GetDedectionsCheckContent(Me.curEle, col3DPoleCheckId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    '根据给定的面积,长宽及图元扣减洞口信息计算楼地面面积
    Private Sub CalcLdmKlArea(area As Double, length As Double, width As Double, xs As Double, arrRule As System.Collections.ArrayList, ldmHole As Collection, subArea1 As Double, holeFormula1 As String,
                      poleArea1 As Double, poleFormula1 As String, colPole3DCheckId1 As Collection, doorArea As Double, colMCDBC3DCheckId As Microsoft.VisualBasic.Collection, jsjArea As Double, colJSJ3DCheckId As Microsoft.VisualBasic.Collection,
                      sbjcArea As Double, colSBJC3DCheckId As Microsoft.VisualBasic.Collection, trenchArea As Double, colTrench3DCheckId As Microsoft.VisualBasic.Collection, jbqArea As Double, colJBQ3DCheckId As Microsoft.VisualBasic.Collection, klCondition As Double,
                      ByRef calcResult As CptLib.CalcResult, countItem As String)

        ' Same deduction selection as CalcLdmArea, with one difference in handling. The return of
        ' GetLDMAreaFormula is ignored and xs is always applied to the result.
        Dim poArea As Double = 0

        Dim doorArea1 As Double = 0                '门窗洞面积
        Dim jsjArea1 As Double = 0                 '集水井面积
        Dim sbjcArea1 As Double = 0				'设备基础面积_2006.09.21
        Dim trenchArea1 As Double = 0         ' 排水沟 2008.10.4
        Dim jbqArea1 As Double = 0

        Dim caHoleFormula As String = String.Empty
        Dim poleCacFormu As String = String.Empty
        Dim subHoleArea1 As Double = 0
        Dim ctHole As Collection = Nothing
        ' Collects ids from all selected deduction kinds, one entry per distinct id string, for
        ' the check content built at the end.
        Dim col3DPoleCheckId As New Collection '拉通之后的柱Id集

        Dim strReplaceFormula As String = "" '要替换的公式文字


        ' Nothing or an empty rule list leaves every deduction at zero, so only area and xs shape
        ' the result.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            '墙
            Dim colWall3DCheckId1 As Collection = Nothing
            Dim colQWall3DCheckId1 As Collection = Nothing
            Dim colWall3DCheckId As Collection = Nothing
            If arrRule.Contains("输入扣减洞口") Then
                ctHole = ldmHole
                subHoleArea1 = subArea1
                caHoleFormula = holeFormula1
            End If
            ' colPole3DCheckId1 is enumerated only when this rule is selected, so it may be
            ' Nothing otherwise.
            If arrRule.Contains("输入扣减柱") Then
                poArea = poleArea1
                poleCacFormu = poleFormula1
                Dim lngPole3DCheckId As Integer
                For Each lngPole3DCheckId In colPole3DCheckId1
                    If Not col3DPoleCheckId.Contains(lngPole3DCheckId) Then
                        col3DPoleCheckId.Add(lngPole3DCheckId, lngPole3DCheckId.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("输入扣减砖墙") Then
                colWall3DCheckId1 = colTwall
            End If
            If arrRule.Contains("输入扣减大钢模混凝土墙") Then
                colQWall3DCheckId1 = colQwall
            End If
            AddTwoCollection(colWall3DCheckId1, colQWall3DCheckId1, colWall3DCheckId)
            ' Only the single rule name selects the door and window opening deduction here, unlike
            ' CalcLdmArea.
            If arrRule.Contains("输入扣减门窗洞") Then
                doorArea1 = doorArea
                Dim lngmcdbc3DCheckId As Integer
                For Each lngmcdbc3DCheckId In colMCDBC3DCheckId
                    If Not col3DPoleCheckId.Contains(lngmcdbc3DCheckId) Then
                        col3DPoleCheckId.Add(lngmcdbc3DCheckId, lngmcdbc3DCheckId.ToString)
                    End If
                Next
            End If

            ' The sump ids share the same collection, so an id already added under poles or
            ' openings is not added again.
            If arrRule.Contains("扣减集水井") Then
                jsjArea1 = jsjArea
                Dim lng1DajwCheckId As Integer
                For Each lng1DajwCheckId In colJSJ3DCheckId
                    If Not col3DPoleCheckId.Contains(lng1DajwCheckId) Then
                        col3DPoleCheckId.Add(lng1DajwCheckId, lng1DajwCheckId.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("输入扣减设备基础") Then
                sbjcArea1 = sbjcArea
                Dim lngsbjc3DCheckId As Integer
                For Each lngsbjc3DCheckId In colSBJC3DCheckId
                    If Not col3DPoleCheckId.Contains(lngsbjc3DCheckId) Then
                        col3DPoleCheckId.Add(lngsbjc3DCheckId, lngsbjc3DCheckId.ToString)
                    End If
                Next
            End If
            ' The loop variable is declared inside the If block, so reusing the name used for
            ' sumps does not clash.
            If arrRule.Contains("输入扣减排水沟") Then
                trenchArea1 = trenchArea
                Dim lng1DajwCheckId As Integer
                For Each lng1DajwCheckId In colTrench3DCheckId
                    If Not col3DPoleCheckId.Contains(lng1DajwCheckId) Then
                        col3DPoleCheckId.Add(lng1DajwCheckId, lng1DajwCheckId.ToString)
                    End If
                Next
            End If

            ' The last optional deduction. After it, all selected ids are in col3DPoleCheckId and
            ' all selected amounts are set.
            If arrRule.Contains("输入扣减计部池") Then
                jbqArea1 = jbqArea
                Dim lngJBQ3DCheckId As Integer
                For Each lngJBQ3DCheckId In colJBQ3DCheckId
                    If Not col3DPoleCheckId.Contains(lngJBQ3DCheckId) Then
                        col3DPoleCheckId.Add(lngJBQ3DCheckId, lngJBQ3DCheckId.ToString)
                    End If
                Next
            End If
        End If

        '计算扣减面积
        GetLDMAreaFormula(ctHole, length, width, area, strReplaceFormula, xs, klCondition * 1000 * 1000)
        ' xs counts as 1 within 0.00001. The formula then begins with formulaHead, while other
        ' values switch the prefix to "间断体积=" and append xs.
        If Math.Abs(xs - 1) < 0.00001 Then
            calcResult.formula = formulaHead + strReplaceFormula + caHoleFormula + poleCacFormu + "-" + CTDbl(jsjArea1 / 1000 / 1000) + "-" +
                CTDbl(doorArea1 / 1000 / 1000) + "-" + CTDbl(sbjcArea1 / 1000 / 1000) + "-" + CTDbl(trenchArea1 / 1000 / 1000) + "-" + CTDbl(jbqArea1 / 1000 / 1000)
        Else
            calcResult.formula = "间断体积=" + strReplaceFormula + caHoleFormula + poleCacFormu + "-" + CTDbl(jsjArea1 / 1000 / 1000) + "-" +
                CTDbl(doorArea1 / 1000 / 1000) + "-" + CTDbl(sbjcArea1 / 1000 / 1000) + "-" + CTDbl(trenchArea1 / 1000 / 1000) + "-" + CTDbl(jbqArea1 / 1000 / 1000) + "-" + CTDbl(xs)
        End If
        ' The result is always scaled by xs here. For example, area 10,000,000 with no other
        ' deductions and xs 0.8 gives 10,000,000 * 0.8 / 1,000,000 = 8.
        calcResult.result = (area - subHoleArea1 - poArea - jsjArea1 + doorArea1 - sbjcArea1 - trenchArea1 - jbqArea1) * xs / 1000 / 1000

        '对于房间的检查集
        GetDedectionsCheckContent(Me.curEle, col3DPoleCheckId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
