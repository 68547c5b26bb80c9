' Computes area quantities for the current element and writes each one as a formula string and a
' numeric result into a CalcResult. Three methods share one pipeline. Each reads deduction
' switches from a rule list, collects unique check ids and applies an optional sub-area deduction
' and the tpXS factor to the area from GetTPFormula. Each then keeps the result only for a certain
' band of height difference, and they differ in that band and in whether a count of extra sets
' multiplies the result. These three end by passing their check ids to GetDedectionsCheckContent
' with curEle. A fourth method computes a length-by-height area less a deduction from
' CalcCGDoorWidthHeight.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports CptLib
Imports CommonLib
Imports CptLib.Model
Imports CptLib.modDataInterface
Imports CPTCalc.PubModule
Imports ReportCommonLib.RoomInterface


Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Produces a nonzero result only when boardDownheight minus zcdHeight and mtjsjRefHeight
    ''' exceeds JSJCondition. Otherwise the formula and result are cleared, but check ids are still
    ''' reported.
    ''' </summary>
    Private Sub CalcMtjsj(ByVal boardDownheight As Double, ByVal zcdHeight As Double, ByVal mtjsjRefHeight As Double, ByVal tpXS As Double,
                          ByVal arrRule As ArrayList, ByVal subArea As Double, ByVal poleArea As Double, ByVal poleFormula As String, ByVal colPole3DCheckId As Collection, ByVal JSJCondition As Double, ByRef calcResult As CalcResult, countItem As String)
        Dim isCalcSubArea As Boolean = False
        Dim isCalcPoleArea As Boolean = False
        ' Check ids are keyed by their string form, so each id from colPole3DCheckId is kept once.
        Dim colCheckId As New Collection

        If Not arrRule Is Nothing Then
            If arrRule.Count > 0 Then
                ' Only the rule text returned by this call switches on the subArea deduction. A
                ' Nothing or empty arrRule leaves both deductions off.
                If arrRule.Contains(Global.BWTemplateBase.H18FY5FAD290C59("")) Then
                    isCalcSubArea = True
                End If
                ' The pole deduction and its check ids are taken only under this rule. Without it
                ' colPole3DCheckId is ignored and colCheckId stays empty.
                If arrRule.Contains("构件心扣3D除梁柱") Then
                    isCalcPoleArea = True
                    Dim tempObj As Object
                    For Each tempObj In colPole3DCheckId
                        ' Each entry is converted to Integer and stored under its ToString key.
                        ' For example, ids 12, 12 and 40 yield two entries.
                        Dim intid As Integer = tempObj
                        If Not colCheckId.Contains(intid.ToString) Then
                            colCheckId.Add(intid, intid.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains("门洞侧壁抹灰") Then
                End If
            End If
        End If


        Dim tempSubArea As Double = 0
        If isCalcSubArea Then
            tempSubArea = subArea
        End If

        Dim mtjsjArea As Double = 0
        Dim tempFormula As String = ""
        ' The area and formula go in as 0 and empty, together with tpXS and the deduction. The
        ' area that comes back is reduced by the deduction and scaled by tpXS, for example (5000 -
        ' 1000) × 1.2 = 4800.
        GetTPFormula(tpXS, True, tempSubArea, mtjsjArea, tempFormula)

        mtjsjArea -= tempSubArea
        mtjsjArea *= tpXS

        Dim tempPoleArea As Double = 0
        Dim tempPoleFormula As String = String.Empty
        If isCalcPoleArea Then
            tempPoleArea = poleArea
            tempPoleFormula = poleFormula
        End If

        ' Example: 3000 - 100 - 200 = 2700, so with JSJCondition at 2500 the result is set, and at
        ' 2800 it is zero.
        If boardDownheight - zcdHeight - mtjsjRefHeight > JSJCondition Then
            calcResult.formula = "抹地脚线=" + tempFormula + tempPoleFormula
            ' Dividing by 1000 twice scales down by a million. For example, 4,800,000 - 300,000
            ' gives 4.5.
            calcResult.result = (mtjsjArea - tempPoleArea) / 1000 / 1000

        Else
            calcResult.formula = ""
            calcResult.result = 0
        End If

        ' This is called in both branches, so deduction ids are reported even when the result is
        ' zero.
        GetDedectionsCheckContent(curEle, colCheckId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Same steps as CalcMtjsj, except the result is kept only when the height difference is above
    ''' MTJCondition and at most JSJCondition. Where MTJCondition is below JSJCondition, the two
    ''' methods never both give a nonzero result for the same inputs.
    ''' </summary>
    Private Sub CalcMtjsjYX(ByVal boardDownheight As Double, ByVal zcdHeight As Double, ByVal mtjsjRefHeight As Double, ByVal tpXS As Double,
                          ByVal arrRule As ArrayList, ByVal subArea As Double, ByVal poleArea As Double, ByVal poleFormula As String, colPole3DCheckId As Collection, ByVal JSJCondition As Double, ByRef calcResult As CalcResult, countItem As String)

        Dim isCalcSubArea As Boolean = False
        Dim isCalcPoleArea As Boolean = False
        Dim colCheckId As New Collection

        If Not arrRule Is Nothing Then
            If arrRule.Count > 0 Then
                If arrRule.Contains(Global.BWTemplateBase.H18FY5FAD290C59("")) Then
                    isCalcSubArea = True
                End If
                If arrRule.Contains("构件心扣3D除梁柱") Then
                    isCalcPoleArea = True
                    Dim tempObj As Object
                    For Each tempObj In colPole3DCheckId
                        Dim intid As Integer = tempObj
                        If Not colCheckId.Contains(intid.ToString) Then
                            colCheckId.Add(intid, intid.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains("门洞侧壁抹灰") Then
                End If
            End If
        End If


        Dim tempSubArea As Double = 0
        If isCalcSubArea Then
            tempSubArea = subArea
        End If

        Dim mtjsjArea As Double = 0
        Dim tempFormula As String = ""
        GetTPFormula(tpXS, True, tempSubArea, mtjsjArea, tempFormula)

        mtjsjArea -= tempSubArea
        mtjsjArea *= tpXS

        Dim tempPoleArea As Double = 0
        Dim tempPoleFormula As String = String.Empty
        If isCalcPoleArea Then
            tempPoleArea = poleArea
            tempPoleFormula = poleFormula
        End If

        ' For example, with MTJCondition at 1000 and JSJCondition at 2500, a difference of 2700
        ' gives zero here but a result in CalcMtjsj.
        If boardDownheight - zcdHeight - mtjsjRefHeight > MTJCondition AndAlso boardDownheight - zcdHeight - mtjsjRefHeight <= JSJCondition Then
            calcResult.formula = "抹地脚线=" + tempFormula + tempPoleFormula
            calcResult.result = (mtjsjArea - tempPoleArea) / 1000 / 1000
        Else
            calcResult.formula = ""
            calcResult.result = 0
        End If

        GetDedectionsCheckContent(curEle, colCheckId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
    ''' <summary>
    ''' Builds the same per-set area but multiplies it by a count of extra sets. The count comes
    ''' from how far the height difference exceeds MTJCondition, in steps of MTJZJCCondition,
    ''' rounded as CGSplitMethod.mode selects.
    ''' </summary>
    Private Sub CalcMtjsjAddFloor(ByVal boardDownheight As Double, ByVal zcdHeight As Double, ByVal mtjsjRefHeight As Double, ByVal tpXS As Double,
                                  ByVal arrRule As ArrayList, ByVal subArea As Double, ByVal poleArea As Double, ByVal poleFormula As String,
                                  colPole3DCheckId As Collection, CGSplitMethod As CalcMethod, ByRef calcResult As CalcResult, countItem As String)
        Dim isCalcSubArea As Boolean = False
        Dim isCalcPoleArea As Boolean = False
        Dim colCheckId As New Collection
        If Not arrRule Is Nothing Then
            If arrRule.Count > 0 Then
                If arrRule.Contains(Global.BWTemplateBase.H18FY5FAD290C59("")) Then
                    isCalcSubArea = True
                End If
                If arrRule.Contains("构件心扣3D除梁柱") Then
                    isCalcPoleArea = True
                    Dim tempObj As Object
                    For Each tempObj In colPole3DCheckId
                        Dim intid As Integer = tempObj
                        If Not colCheckId.Contains(intid.ToString) Then
                            colCheckId.Add(intid, intid.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains("门洞侧壁抹灰") Then
                End If
            End If
        End If

        Dim tempSubArea As Double = 0
        If isCalcSubArea Then
            tempSubArea = subArea
        End If

        Dim mtjsjArea As Double = 0
        Dim tempFormula As String = ""
        GetTPFormula(tpXS, True, tempSubArea, mtjsjArea, tempFormula)

        mtjsjArea -= tempSubArea
        mtjsjArea *= tpXS

        Dim tempPoleArea As Double = 0
        Dim tempPoleFormula As String = String.Empty
        If isCalcPoleArea Then
            tempPoleArea = poleArea
            tempPoleFormula = poleFormula
        End If
        Dim intZJCount As Double = 0
        If boardDownheight - zcdHeight - mtjsjRefHeight > MTJCondition Then
            ' d is the number of whole steps in the excess and d1 is the leftover fraction. For
            ' example, an excess of 2200 with steps of 1000 gives d = 2 and d1 near 0.2.
            Dim d As Double = Math.Truncate((boardDownheight - zcdHeight - mtjsjRefHeight - MTJCondition) / MTJZJCCondition)
            Dim d1 As Double = (boardDownheight - zcdHeight - mtjsjRefHeight - MTJCondition) / MTJZJCCondition - d
            ' With d = 2 and d1 = 0.5, "向上取整", "舍1入0.5", "四舍五入" and "四舍五入(0.6)" give 3,
            ' while "四舍五入(0.5)" and "四舍五入(0.4)" give 2. A mode not listed leaves the count at 0.
            Select Case CGSplitMethod.mode
                Case "向上取整"
                    intZJCount = If(d1 > 0, d + 1, d)
                Case "舍1入0.5"
                    If d1 > 0 Then
                        intZJCount = d + 1
                    Else
                        intZJCount = d
                    End If
                Case "四舍五入"
                    If d1 >= 0.5 Then
                        intZJCount = d + 1
                    Else
                        intZJCount = d
                    End If
                ' Only this mode can yield a half step. With d = 2 and d1 near 0.2 the count is
                ' 2.5.
                Case "四舍五入(0.6)"
                    If d1 >= 0.5 Then
                        intZJCount = d + 1
                    Else
                        If d1 > 0 Then
                            intZJCount = d + 0.5
                        Else
                            intZJCount = d
                        End If
                    End If
                Case "四舍五入(0.5)"
                    If d1 > 0.5 Then
                        intZJCount = d + 1
                    Else
                        intZJCount = d
                    End If
                Case "四舍五入(0.4)"
                    If d1 > 0.6 Then
                        intZJCount = d + 1
                    Else
                        intZJCount = d
                    End If
            End Select
        End If
        ' The count can be fractional. When it is zero the result is also zero, but the formula is
        ' still written.
        If boardDownheight - zcdHeight - mtjsjRefHeight > MTJCondition Then
            If intZJCount > 0 Then
                calcResult.remark += "，增加" + CTDbl(intZJCount) + "套脚线"
                calcResult.characteristic += ",增加" + CTDbl(intZJCount) + "套脚线"
            End If

            ' The header choice tests poleArea itself, not tempPoleArea. When the pole rule is
            ' off, tempPoleFormula is empty under either header.
            If poleArea > 0 Then
                calcResult.formula = "详抹地脚线=" + tempFormula + tempPoleFormula
            Else
                calcResult.formula = "抹地脚线=" + tempFormula
            End If
            calcResult.result = (mtjsjArea - tempPoleArea) / 1000 / 1000
            ' The formula is wrapped after the result is computed, and the result is scaled by the
            ' same count shown at the formula's end.
            calcResult.formula = "2×" + calcResult.formula + "×" + CTDbl(intZJCount)
            calcResult.result *= intZJCount
            GetDedectionsCheckContent(curEle, colCheckId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        Else
            calcResult.formula = ""
            calcResult.result = 0
            GetDedectionsCheckContent(curEle, colCheckId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        End If
    End Sub

    ''' <summary>
    ''' Computes xfLen × AddHeight minus a deduction returned through CalcCGDoorWidthHeight, giving
    ''' one formula and one result. It does not call GetDedectionsCheckContent.
    ''' </summary>
    Private Sub CalcTpXFArea(ByVal xfLen As Double, ByVal AddHeight As Double, ByVal colXfLine As Collection, ByVal arrRule As ArrayList,
                             ByRef calcResult As CalcResult, countItem As String)
        Dim colMcdLine As Collection = Nothing
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            ' The class's colMCD is passed on only under this rule. Otherwise Nothing is passed.
            If arrRule.Contains("门垭增加高度") Then
                colMcdLine = colMCD
            End If
        End If


        ' Starts at 0 and is handed to CalcCGDoorWidthHeight together with the element, the added
        ' height and both line collections.
        Dim minusArea As Double = 0
        CalcCGDoorWidthHeight(curEle, AddHeight, colXfLine, colMcdLine, minusArea)

        calcResult.formula = "上翻=" + CTDbl(xfLen / 1000) + "x" + CTDbl(AddHeight / 1000) + "-" + CTDbl(minusArea / 1000 / 1000)
        ' For example, 4000 × 300 - 120,000 = 1,080,000, which gives 1.08. The formula shows the
        ' two lengths divided by 1000 and the deduction divided by a million.
        calcResult.result = (xfLen * AddHeight - minusArea) / 1000 / 1000
    End Sub

End Class
