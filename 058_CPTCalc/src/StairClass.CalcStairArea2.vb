' Computes the area of a stair-type element and records it in calcResult as a readable formula
' string and a numeric result. The path depends on the element's type. A floor takes its area from
' a graphics outline. A Revit stair sums rectangles for its runs or landings and then subtracts
' one wkLenght by wkWidth rectangle. Any other element sums the regions listed in stairsParam and
' may deduct a short tread area. Each path that does not return early finishes by passing the
' completed calcResult to GetStairDedectionsCheckContent.
Imports System.Collections.ObjectModel
Imports System.Data.SqlServerCe
Imports System.Windows


Imports System.Runtime.CompilerServices

Imports CadLib.CADClass
Imports CadLib.ConvertDxf2Graph
Imports CadLib.GeometryAdjust

Imports CptLib.Component.ComponentBase
Imports CptLib.AdData
Imports CptLib.CptSchema
Imports CptLib.Status

Imports ElevationLib
Imports Func
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms

Imports System.Math
Partial Public Class StairClass
    Inherits BaseGraphy

#Region "重新设置楼梯面积，输入采用的相关参数，主要用于未设置踢面的情况"
    ''' <summary>
    ''' collStairsRun is a flat collection read in groups of four: offset 0 is a length, offset 1 a
    ''' width, and offset 3 a ready-made area; offset 2 is never read. Lengths are in millimetres
    ''' and each one is divided by 1000, so results come out in square metres. calcResult.result is
    ''' only added to or subtracted from, never reset, so any value passed in is kept.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> Private Sub CalcStairArea2(ByVal stairsParam As Collection, ByVal collStairsRun As Collection,
                                                                          ByVal arrRule As ArrayList, ByVal tjCondition As Double,
                                                                          ByRef calcResult As CptLib.CalcResult, countItem As String,
                                                                          IsLanding As Boolean, IsEqual As Boolean, IsRect As Boolean, IsCalc As Boolean,
                                                                          isOnSameLine As Boolean, landsizes() As Double, ptWidth() As Double,
                                                                          stairsRunCount As Integer, tjWidth As Double, maxRunLength As Double,
                                                                          tjArea As Double, tjFormulaArea As String, wkLenght As Double, wkWidth As Double)
        Dim checkcontent As New Collection
        ' This flag gates the tread-related branches for stairs and the short-tread deduction on
        ' the generic path; it is true only when arrRule contains that rule code.
        Dim IsCalc2Tj As Boolean = False
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("32102") Then '扣除踏步内侧面积
                IsCalc2Tj = True
            End If
        End If

        '针对楼板绘制楼梯的情况
        If TypeOf curEle Is Floor Then
            Dim checkLines As CadLib.GraphicsBlock = Nothing
            Dim area As Double = 0
            ' If the outline cannot be obtained, area stays 0, and the formula and result both
            ' record zero instead of failing.
            If MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, curEle, checkLines) Then
                area = checkLines.CalcArea
            End If
            ' The area is already squared, so it is divided by 1,000,000 in one step, unlike the
            ' per-dimension division used elsewhere.
            calcResult.formula = ComFormula & CTDbl(area / 1000 / 1000)
            calcResult.result = area / 1000 / 1000
            GetStairDedectionsCheckContent(curEle, checkcontent, MemoryProperDataClass.CurType, countItem, calcResult)
        ElseIf TypeOf curEle Is Stairs Then
            ' Landing stairs reset the formula inside each sub-branch. Non-landing stairs append
            ' to whatever formula calcResult already holds.
            If IsLanding Then
                If IsEqual And IsRect Then
                    ' Both IsCalc and the rule flag must be true to take this branch.
                    If IsCalc AndAlso IsCalc2Tj <> False Then '需要扣除踏步面积或者不扣除踏步面积，均需要配置默认配置项
                        ' With all runs on one line, their lengths are summed and multiplied by
                        ' the first platform width. For example, runs of 3000 and 2800 with
                        ' ptWidth(0) = 1200 give 5.8 × 1.2 = 6.96.
                        If isOnSameLine Then
                            Dim runLength As Double = 0
                            ' Returning here skips the final check-content call and the landing
                            ' subtraction.
                            If collStairsRun Is Nothing OrElse collStairsRun.Count = 0 Then
                                Return
                            End If
                            For ir2 As Integer = 1 To collStairsRun.Count Step 4
                                runLength += collStairsRun(ir2)
                            Next
                            calcResult.formula = ComFormula & CTDbl(runLength / 1000) & ComMult &
                                                                             CTDbl(ptWidth(0) / 1000)
                            calcResult.result = runLength * ptWidth(0) / 1000 / 1000
                        Else
                            ' When the runs are not collinear, only the first run's length is used
                            ' with the first platform width.
                            calcResult.formula = ComFormula & Changedlchar(collStairsRun(1) / 1000) & ComMult &
                                                                           CTDbl(ptWidth(0) / 1000)
                            calcResult.result = (collStairsRun(1) * ptWidth(0)) / 1000 / 1000
                        End If
                    Else
                        ' landsizes is only checked for Nothing here; its values are not read.
                        If Not landsizes Is Nothing AndAlso Not collStairsRun Is Nothing Then
                            calcResult.formula = ComFormula
                            For ir2 As Integer = 1 To collStairsRun.Count Step 4
                                ' A zero width marks a group whose area is taken directly from
                                ' offset 3 (mm², hence the double division) instead of length ×
                                ' width.
                                If collStairsRun(ir2 + 1) = 0 Then
                                    calcResult.formula &= (Changedlchar(collStairsRun(ir2 + 3) / 1000 / 1000) & ComPlus)
                                    calcResult.result += collStairsRun(ir2 + 3) / 1000 / 1000
                                Else
                                    calcResult.formula &= (Changedlchar(collStairsRun(ir2) / 1000) & ComMult &
                                                                     Changedlchar(collStairsRun(ir2 + 1) / 1000) & ComPlus)
                                    calcResult.result += collStairsRun(ir2) * collStairsRun(ir2 + 1) / 1000 / 1000
                                End If
                            Next
                            ' The last character is cut off to remove the trailing separator, and
                            ' the bracket is closed.
                            calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1) & ComRightBracket
                        End If
                    End If
                Else
                    '框选的踢面、踏步尺寸不相同或者超出矩形，楼梯休息平台的计算，和单个平台一样
                    If IsCalc AndAlso IsCalc2Tj <> False Then
                        If Not collStairsRun Is Nothing Then
                            calcResult.formula = ComFormula
                            For ir2 As Integer = 1 To collStairsRun.Count Step 4
                                If collStairsRun(ir2 + 1) = 0 Then
                                    calcResult.formula &= (Changedlchar(collStairsRun(ir2 + 3) / 1000 / 1000) & ComPlus)
                                    calcResult.result += collStairsRun(ir2 + 3) / 1000 / 1000
                                Else
                                    calcResult.formula &= (Changedlchar(collStairsRun(ir2) / 1000) & ComMult &
                                                                     Changedlchar(collStairsRun(ir2 + 1) / 1000) & ComPlus)
                                    calcResult.result += collStairsRun(ir2) * collStairsRun(ir2 + 1) / 1000 / 1000
                                End If
                            Next
                            calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1) & ComRightBracket
                        End If
                        ' Adds the tread strip tjWidth × maxRunLength once per gap between runs,
                        ' with a minimum of one. For example, 300, 1200 and 3 runs give 0.3 × 1.2
                        ' × 2 = 0.72. This runs even when collStairsRun is Nothing.
                        If stairsRunCount - 1 > 0 Then
                            calcResult.formula &= ComPlus &
                                            (CTDbl(tjWidth / 1000) & ComMult &
                                             CTDbl(maxRunLength / 1000) & ComMult &
                                             CTDbl(stairsRunCount - 1) & ComRightBracket)
                            calcResult.result += tjWidth / 1000 * maxRunLength / 1000 * (stairsRunCount - 1)
                        Else
                            calcResult.formula &= ComPlus &
                                            (CTDbl(tjWidth / 1000) & ComMult &
                                             CTDbl(maxRunLength / 1000) & ComRightBracket)
                            calcResult.result += tjWidth / 1000 * maxRunLength / 1000
                        End If
                        ' tjFormulaArea comes preformatted from the caller; tjArea is in mm² and
                        ' is divided once by 1,000,000.
                        calcResult.formula &= ComPlus & tjFormulaArea & ComRightBracket
                        calcResult.result += tjArea / 1000 / 1000
                    Else
                        If Not landsizes Is Nothing AndAlso Not collStairsRun Is Nothing Then
                            calcResult.formula = ComFormula
                            For ir2 As Integer = 1 To collStairsRun.Count Step 4
                                If collStairsRun(ir2 + 1) = 0 Then
                                    calcResult.formula &= (Changedlchar(collStairsRun(ir2 + 3) / 1000 / 1000) & ComPlus)
                                    calcResult.result += collStairsRun(ir2 + 3) / 1000 / 1000
                                Else
                                    calcResult.formula &= (Changedlchar(collStairsRun(ir2) / 1000) & ComMult &
                                                                     Changedlchar(collStairsRun(ir2 + 1) / 1000) & ComPlus)
                                    calcResult.result += collStairsRun(ir2) * collStairsRun(ir2 + 1) / 1000 / 1000
                                End If
                            Next
                            calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1) & ComRightBracket
                        End If
                    End If
                End If
            Else
                ' As at the landing branch, this return skips both the subtraction and the
                ' check-content call.
                If collStairsRun Is Nothing OrElse collStairsRun.Count = 0 Then
                    Return
                End If
                ' Each group contributes length × width with no zero-width fallback, and every
                ' term leaves a trailing separator.
                For ir2 As Integer = 1 To collStairsRun.Count Step 4
                    calcResult.formula &=
                         (Changedlchar(collStairsRun(ir2) / 1000) & ComMult &
                          Changedlchar(collStairsRun(ir2 + 1) / 1000) & ComPlus)
                    calcResult.result += collStairsRun(ir2) * collStairsRun(ir2 + 1) / 1000 / 1000
                Next
            End If
            ' This trims the separator left by the non-landing loop so that the minus term can
            ' follow. The landing branches already end with a bracket, so nothing is trimmed for
            ' them.
            If Not calcResult.formula Is Nothing AndAlso calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(calcResult.formula.Length - 1, 1) = ComPlus Then
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
            End If
            '减去平台区域
            calcResult.formula &= (ComMinus & Changedlchar(wkLenght / 1000) & ComMult &
                                     Changedlchar(wkWidth / 1000) & ComRightBracket)
            ' The subtraction is applied on every stair path that reaches here, even when both
            ' values are 0. For example, 1200 × 1000 removes 1.2.
            calcResult.result -= wkLenght * wkWidth / 1000 / 1000
            ' This call runs after all additions and subtractions, so it receives the final
            ' formula and result.
            GetStairDedectionsCheckContent(curEle, checkcontent, MemoryProperDataClass.CurType, countItem, calcResult)
        Else
            If Not stairsParam Is Nothing AndAlso stairsParam.Count > 0 Then
                ' Item 3 holds the excluded regions, and items 1 and 2 hold the tread length and
                ' width used for the deduction below.
                Dim tempcol As Collection = stairsParam(3)   '楼梯踏步内部的管线
                Dim arealengh As Double
                Dim areawidth As Double
                If Not tempcol Is Nothing AndAlso tempcol.Count > 0 Then
                    '排除的区域
                    calcResult.formula = ComFormula
                    ' The regions are read three entries apart, and only the first entry of each
                    ' triple is passed to CalcArea.
                    For ie As Integer = 1 To tempcol.Count Step 3
                        Dim arealen As Double = 0
                        Dim areawid As Double = 0
                        Dim tempArea As Double = 0
                        ' When CalcArea returns True, the formula shows length × width. Otherwise
                        ' it shows only the area. In both cases tempArea is what enters the
                        ' result.
                        If CalcArea(tempcol(ie), arealen, areawid, tempArea) Then
                            calcResult.formula &= (CTDbl(arealen / 1000) & ComMult &
                                                CTDbl(areawid / 1000) & ComPlus)
                            calcResult.result += tempArea / 1000 / 1000
                        Else
                            calcResult.formula &= (CTDbl(tempArea / 1000 / 1000) & ComPlus)
                            calcResult.result += tempArea / 1000 / 1000
                        End If
                    Next

                    ' The bracket is closed only when regions were present; with no regions, the
                    ' formula is not reset and any deduction is appended to the incoming text.
                    If calcResult.formula.EndsWith(ComPlus) Then
                        calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                    End If
                    calcResult.formula &= ComRightBracket
                End If
                If IsCalc2Tj Then
                    ' stairsParam must hold at least three items here, because index 3 was already
                    ' read above.
                    arealengh = stairsParam(1)
                    areawidth = stairsParam(2)
                    ' A positive tjCondition is the length threshold. Otherwise the threshold is
                    ' 500 mm. The test is strictly less than, so a length equal to the threshold
                    ' deducts nothing.
                    If tjCondition > 0 Then
                        If arealengh < tjCondition Then
                            calcResult.formula &= (ComMinus & CTDbl(arealengh / 1000) & ComMult &
                                                    CTDbl(areawidth / 1000) & ComRightBracket)
                            calcResult.result -= arealengh / 1000 * areawidth / 1000
                        End If
                    Else
                        If arealengh < 500 Then
                            calcResult.formula &= (ComMinus & CTDbl(arealengh / 1000) & ComMult &
                                                    CTDbl(areawidth / 1000) & ComRightBracket)
                            calcResult.result -= arealengh / 1000 * areawidth / 1000
                        End If
                    End If
                End If
            End If
            GetStairDedectionsCheckContent(curEle, checkcontent, MemoryProperDataClass.CurType, countItem, calcResult)
        End If
    End Sub
#End Region

End Class
