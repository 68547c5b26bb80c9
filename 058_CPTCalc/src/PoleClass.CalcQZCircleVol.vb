' Computes a volume for a round element and writes a display formula and a numeric result into a
' CalcResult. The rule list decides which neighbouring element collections go into a
' PoleVolInterElem, most of them filtered against the current element. If a filtered set is
' non-empty, or a class flag requires it, GetPoleSubVol's intersected volumes are subtracted from
' the full cylinder. Otherwise a second path subtracts a cross-section area, an average board
' thickness and volumes from the wall helper. In both cases the deductions collected in
' colDeductions go to GetDedectionsCheckContent at the end.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports CptLib
Imports CommonLib
Imports Autodesk.Revit.DB.Mechanical
Imports RevitGeometryLib
Imports CadLib
Imports GraphicsMathLib
Imports RevitLib
Imports Func
Imports ComponentLib
Partial Public Class PoleClass
    Inherits BaseGraphy
    ''' <summary>
    ''' calcResult is ByRef, so the formula and result written here reach the caller. countItem is
    ''' passed through to the deduction helpers and to the final check call.
    ''' </summary>
    Private Sub CalcQZCircleVol(ByVal elem As Element,
                                ByVal cursolid As Solid,
                                ByVal radius As Double,
                                ByVal zcHeight As Double,
                                ByVal arrRule As ArrayList,
                                ByVal curXGAreaObj As GraphicsBlock,
                                ByRef calcResult As CptLib.CalcResult,
                                ByVal countItem As String)
        ' Holds, per rule, the collections whose overlap with the element is deducted. Members for
        ' rules missing from arrRule keep their default values.
        Dim interElem As New PoleVolInterElem
        Dim curxg As GraphicsBlock = Nothing
        Dim xgArea As Double = 0
        ' Chooses the intersection-subtraction branch below. It becomes True only when certain
        ' rule collections are non-empty, or when ruleNum is present and isNotStanderXG is set.
        Dim isCalc As Boolean = False
        Dim isCalcXG As Boolean = False
        Dim colDeductions As New Collection
        ' When arrRule is Nothing or empty, nothing is gathered. curxg then stays Nothing, and
        ' only isGenericModel can select the first branch.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ruleNum) Then
                isCalcXG = True
                curxg = curXGAreaObj
                ' Every filter call uses the field Me.curEle rather than the elem parameter, and
                ' always passes True as the third argument.
                interElem.colInterXG = FilterIntersectElement(Me.curEle, Me.colXG, True)
                If isNotStanderXG OrElse (interElem.colInterXG IsNot Nothing AndAlso interElem.colInterXG.Count > 0) Then
                    isCalc = True
                End If
            End If
            If arrRule.Contains(ruleZM) Then
                interElem.colInterZM = FilterIntersectElement(Me.curEle, Me.colZM, True)
                If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                    isCalc = True
                End If
            End If
            ' The board, pole, YZZ, YZL and YZB rules copy class collections by reference and
            ' never set isCalc. So these rules alone fall through to the second branch.
            If arrRule.Contains(ruleBoard) Then
                interElem.colInterBoard = Me.colFloor
            End If
            If arrRule.Contains(ruleMTJ) Then
                interElem.colInterMTJ = FilterIntersectElement(Me.curEle, Me.colMtj, True)
                If interElem.colInterMTJ IsNot Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                    isCalc = True
                End If
            End If
            ' ruleAllJC turns on both the DLJC filtering here and the TXJC filtering further down.
            If arrRule.Contains(ruleDLJC) OrElse arrRule.Contains(ruleAllJC) Then
                interElem.colInterDLJC = FilterIntersectElement(Me.curEle, Me.colDLJC, True)
                If interElem.colInterDLJC IsNot Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                    isCalc = True
                End If
            End If
            If arrRule.Contains(ruleJSJ) Then
                interElem.colInterJSJ = FilterIntersectElement(Me.curEle, Me.colJsj, True)
                If interElem.colInterJSJ IsNot Nothing AndAlso interElem.colInterJSJ.Count > 0 Then
                    isCalc = True
                End If
            End If
            If arrRule.Contains(ruleZD) Then
                interElem.colInterZD = FilterIntersectElement(Me.curEle, Me.colZD, True)
                If interElem.colInterZD IsNot Nothing AndAlso interElem.colInterZD.Count > 0 Then
                    isCalc = True
                End If
            End If
            If arrRule.Contains(ruleJCL) Then
                interElem.colInterJCL = FilterIntersectElement(Me.curEle, Me.colJCL, True)
                If interElem.colInterJCL IsNot Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                    isCalc = True
                End If
            End If
            If arrRule.Contains(ruleTXJC) OrElse arrRule.Contains(ruleAllJC) Then
                interElem.colInterTXJC = FilterIntersectElement(Me.curEle, Me.colTxjc, True)
                If interElem.colInterTXJC IsNot Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                    isCalc = True
                End If
            End If
            If arrRule.Contains(ruleSBJC) Then
                interElem.colInterSBJC = FilterIntersectElement(Me.curEle, Me.colSbjc, True)
                If interElem.colInterSBJC IsNot Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                    isCalc = True
                End If
            End If
            If arrRule.Contains(rulePole) Then
                interElem.colInterPole = Me.colKQPole1
            End If
            If arrRule.Contains(ruleYZZ) Then
                interElem.colInterYZZ = Me.colYZZ
            End If
            If arrRule.Contains(ruleYZL) Then
                interElem.colInterYZL = Me.colYZL
            End If
            ' ruleYZQ and ruleNEQ both feed interElem.colInterYZQ, so when both rules are present
            ' their sources end up in the same collection.
            If arrRule.Contains(ruleYZQ) Then
                CopyCollection(Me.colYZQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains(ruleNEQ) Then
                CopyCollection(Me.colYZNEQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains(ruleYZB) Then
                interElem.colInterYZB = Me.colYZB
            End If
            ' Unlike the plain assignments above, the YTB, KTB and YZLT assignments also set
            ' isCalc when their collection is non-empty.
            If arrRule.Contains(ruleYTB) Then
                interElem.colInterYZYTB = Me.colYZYTB
                If interElem.colInterYZYTB IsNot Nothing AndAlso interElem.colInterYZYTB.Count > 0 Then
                    isCalc = True
                End If
            End If
            If arrRule.Contains(ruleKTB) Then
                interElem.colInterYZKTB = Me.colYZKTB
                If interElem.colInterYZKTB IsNot Nothing AndAlso interElem.colInterYZKTB.Count > 0 Then
                    isCalc = True
                End If
            End If
            If arrRule.Contains(ruleYZLT) Then
                interElem.colInterYZLT = Me.colYZLT
                If interElem.colInterYZLT IsNot Nothing AndAlso interElem.colInterYZLT.Count > 0 Then
                    isCalc = True
                End If
            End If
        End If
        ' isGenericModel forces this branch even when no rule produced any overlap.
        If isCalc OrElse isGenericModel Then
            '过滤相交去除的体积
            Dim subVol = GetPoleSubVol(cursolid, isCalcXG, interElem, colDeductions, countItem)
            ' The formula text shows radius and height divided by 1000 once each and every
            ' deducted volume divided by 1000 three times. This matches the scaling used for
            ' result.
            calcResult.formula = CadXY + CTDbl(radius / 1000) + labX + CTDbl(radius / 1000) +
                LabelPi + CTDbl(Me.height / 1000) + LabelMinus + CTDbl(subVol.InterYZZVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(subVol.InterYZLVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(subVol.InterYZQVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(subVol.InterYZNEQVol / 1000 / 1000 / 1000) +
                LabelSubtract + CTDbl(subVol.InterYZBVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(subVol.InterYZYTBVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(subVol.InterYZKTBVol / 1000 / 1000 / 1000) +
                LabelSubtract + CTDbl(subVol.InterYZLTVol / 1000 / 1000 / 1000) +
                LabelSubtract + CTDbl(subVol.InterXGVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(subVol.InterMTJVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(subVol.InterDLJCVol / 1000 / 1000 / 1000) +
                LabelSubtract + CTDbl(subVol.InterZDVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(subVol.InterJSJVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(subVol.InterJCLVol / 1000 / 1000 / 1000) +
                LabelSubtract + CTDbl(subVol.InterTXJCVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(subVol.InterSBJCVol / 1000 / 1000 / 1000) +
                LabelSubtract + CTDbl(subVol.InterZMVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(subVol.InterPoleVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(subVol.InterTWallVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(subVol.InterGirderVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(subVol.InterRFQGirderVol / 1000 / 1000 / 1000) +
                LabelSubtract + CTDbl(subVol.InterBoardVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(subVol.InterMCDVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(subVol.InterQLVol / 1000 / 1000 / 1000)
            ' π is taken as 3.14 and all deductions are summed before scaling. For example, radius
            ' 500 and height 3000 give 500·500·3.14·3000 = 2,355,000,000, which scales to 2.355.
            ' With deductions totalling 100,000,000 (0.1 after scaling), the result is 2.255.
            calcResult.result = ((radius * radius * 3.14 * Me.height / 1000 / 1000 / 1000) - (subVol.InterYZZVol + subVol.InterYZLVol + subVol.InterYZQVol + subVol.InterYZNEQVol + subVol.InterYZBVol + subVol.InterYZYTBVol +
                                            subVol.InterYZKTBVol + subVol.InterYZLTVol + subVol.InterXGVol + subVol.InterMTJVol + subVol.InterDLJCVol + subVol.InterZDVol +
                                            subVol.InterJSJVol + subVol.InterJCLVol + subVol.InterTXJCVol + subVol.InterSBJCVol + subVol.InterZMVol + subVol.InterPoleVol + subVol.InterTWallVol + subVol.InterGirderVol + subVol.InterBoardVol + subVol.InterMCDVol + subVol.InterRFQGirderVol + subVol.InterQLVol) / 1000 / 1000 / 1000)
        Else
            '提取框墙的、板的
            Dim sub1 As New List(Of OverObjClass)
            ' curxg is set only when ruleNum was in arrRule. It is wrapped with the element's up
            ' and down heights and its integer id so the helpers can treat it as an overlapping
            ' object. Its area is then removed from the circular cross-section.
            If curxg IsNot Nothing Then
                Dim info As New OverObjClass
                info.obj = curxg
                info.upHeight = Me.upheight
                info.downHeight = Me.downHeight
                info.id = Me.curEle.Id.IntegerValue
                sub1.Add(info)
                xgArea = curxg.CalcArea
            End If
            ' These start at zero and are passed to GetPoleWallVolume. Any value the helper leaves
            ' unchanged contributes nothing to the result.
            Dim InterQDQVol As Double = 0
            Dim InterTCSVol As Double = 0
            Dim InterTSLSVol As Double = 0
            Dim InterKQSVol As Double = 0
            Dim InterMCDVol As Double = 0
            GetPoleWallVolume(Me.curEle, Me.CurGraphy, interElem.colInterYZZ, interElem.colInterYZL, interElem.colInterYZQ, Nothing, Nothing, False, 0, sub1, InterQDQVol, InterTCSVol, InterTSLSVol, 0, 0, colDeductions, InterKQSVol, interElem.colInterYZB, InterMCDVol)
            Dim InterRFQGirderVol As Double = 0
            ' The returned average board thickness is subtracted from Me.height before the net
            ' cross-section is multiplied by it.
            Dim boardPly = GetPoleBoardAverPly(Me.curEle, Me.CurGraphy, interElem.colInterBoard, Nothing, Nothing, sub1, False, CGCondition, InterRFQGirderVol, 0, 0, 0, colDeductions)
            calcResult.formula = CadXY + CTDbl(radius / 1000) + labX + CTDbl(radius / 1000) +
                LabelMinus + CTDbl(xgArea / 1000 / 1000) + LabelMultiply + CTDbl(Me.height / 1000) + LabelSubtract + CTDbl(boardPly / 1000) + LabelMultiply + CTDbl(InterQDQVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(InterTCSVol / 1000 / 1000 / 1000) +
                LabelSubtract + CTDbl(InterTSLSVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(InterMCDVol / 1000 / 1000 / 1000) + LabelSubtract + CTDbl(InterKQSVol / 1000 / 1000 / 1000)
            ' For example, radius 500 with xgArea 0, height 3000 and boardPly 120 gives
            ' 785,000·2,880 = 2,260,800,000, or 2.2608 after dividing by 1000 three times. The
            ' wall-derived volumes are subtracted before that scaling.
            calcResult.result = ((radius * radius * 3.14 - xgArea) * (Me.height - boardPly) - InterQDQVol - InterTCSVol - InterKQSVol - InterTSLSVol - InterMCDVol) / 1000 / 1000 / 1000
        End If
        ' This runs after either branch and receives the deductions gathered during whichever
        ' branch actually ran.
        GetDedectionsCheckContent(curEle, colDeductions, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
