' Computes stair areas for quantity takeoff and writes both a readable formula and a numeric total
' into calcResult. CalcStairArea3 takes a face area of the current element, curEle, and subtracts
' deductions from element collections that the rule list switches on. CalcStairArea4 runs only
' under a user-defined rule and adds step, landing and run areas. Inputs are divided by 1000 per
' length to give the square metres the formulas are labelled with. Most paths end by passing the
' deduction check content to GetStairDedectionsCheckContent.
Imports CptLib.CptClass
Imports Microsoft.VisualBasic.FileIO
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports RevitGeometryLib
Imports ElevationLib
Imports CptLib
Imports System.Math

Partial Public Class StairClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Net area equals the module face result minus five deduction amounts. Of the many parameters,
    ''' only arrRule, calcResult, countItem and colALL3DCheck are read here.
    ''' </summary>
    Private Sub CalcStairArea3(stairsParam As Collection, collStairsRun As Collection, arrRule As ArrayList, TJCondition As Double, ByRef calcResult As CptLib.CalcResult, countItem As String, IsLanding As Boolean, IsEqual As Boolean, IsRect As Boolean, IsCalc As Boolean, isOnSameLine As Boolean, landingArea() As Double, landsizes() As Double, ptWidth() As Double, ptHeight() As Double, stairsRunCount As Integer, tjWidth As Double, maxRunLength As Double, tjArea As Double, tjFormulaArea As String, colALL3DCheck As Collection, collStairsRunParam As Collection, tjxheight As Double)
        Dim colCutAreaRule As Collection = Nothing    '计算范围面列表
        Dim col3DCheck As Collection = Nothing  '三维展开量检查集合
        Dim colStairsFloor As Collection = Nothing
        Dim colStairs As Collection = Nothing

        ' Copies colALL3DCheck without duplicates, keyed by each integer's string form, because
        ' Collection.Add throws when a key is added twice.
        Dim colALL3D As New Collection
        For Each iCur As Integer In colALL3DCheck
            If Not colALL3D.Contains(iCur) Then
                colALL3D.Add(iCur, iCur.ToString())
            End If
        Next
        Dim isKtr As Boolean = False
        Dim colKKpz As Collection = Nothing

        ' Each Chinese rule name switches on one group of class-level elements as deductions. The
        ' column rules share colStairs and the beam rules share colKKpz, while the floor, wall and
        ' additional-face rules assign one collection each. Any collection left Nothing takes no
        ' part.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("台阶斜面") Then
                isKtr = True
            End If
            If arrRule.Contains("混凝土楼梯") Then
                colStairsFloor = colFloor
            End If
            If arrRule.Contains("构造柱") Then
                CopyCollection(colKPole, colStairs)
            End If
            If arrRule.Contains("框架柱") Then
                CopyCollection(colQPole, colStairs)
            End If
            If arrRule.Contains("砌体墙") Then
                colCutAreaRule = colTWall
            End If
            If arrRule.Contains("过梁") Then
                CopyCollection(colKJL, colKKpz)
            End If
            If arrRule.Contains("圈梁") Then
                CopyCollection(colCL, colKKpz)
            End If
            If arrRule.Contains("地圈梁") Then
                CopyCollection(colDLL, colKKpz)
            End If
            If arrRule.Contains("连梁") Then
                CopyCollection(colLL, colKKpz)
            End If
            If arrRule.Contains("附加面") Then
                col3DCheck = colZM
            End If
        End If

        '19.10.12 修改 方法获取和参数添加
        Dim _formula As String = ""
        Dim _result As Double = 0
        ' Fills _formula and _result with the gross area expression and value, and returns the
        ' face that the deductions and the check are measured against.
        Dim tempFace = GetModuleFace(curEle, _formula, _result)
        '19.10.12
        Dim fXCLTmp1 As Double = 0
        Dim fXCLTmp2 As Double = 0
        Dim fXCLTmp3 As Double = 0
        Dim fXCLTmp4 As Double = 0
        Dim fXCLTmpShareWall As Double = 0
        ' Fills the five ByRef deduction amounts from the collections chosen above. Their sum
        ' becomes _result1.
        GetModuleSubArea(curEle, tempFace, col3DCheck, colStairs, colCutAreaRule, colKKpz, colStairsFloor, fXCLTmp1, fXCLTmp2, fXCLTmp3, fXCLTmp4, fXCLTmpShareWall, colALL3D, countItem)
        Dim _result1 = fXCLTmp1 + fXCLTmp2 + fXCLTmp3 + fXCLTmp4 + fXCLTmpShareWall

        ' Writes the formula as the gross expression followed by each deduction after a minus
        ' sign. The text lists the third and fourth amounts in swapped order, which does not
        ' change the total.
        calcResult.formula = _formula + "-" + (CTDbl(fXCLTmp1) + "-" + CTDbl(fXCLTmp2) + "-" + CTDbl(fXCLTmp4) + "-" + CTDbl(fXCLTmp3) + "-" + CTDbl(fXCLTmpShareWall))
        ' Example: a gross area of 12.5 with deductions 0.4 and 0.3 and the rest zero gives 11.8.
        calcResult.result = _result - _result1
        '19.10.12 修改 添加检查内容
        GetStairDedectionsCheckContent(tempFace, colALL3D, MemoryProperDataClass.CurType, countItem, calcResult)
        '19.10.12
    End Sub
    ''' <summary>
    ''' Starts from the module face formula and result and appends further terms. Without
    ''' IsUserDefineRule it leaves calcResult unchanged.
    ''' </summary>
    Private Sub CalcStairArea4(stairsParam As Collection, collStairsRun As Collection, arrRule As ArrayList, TJCondition As Double, ByRef calcResult As CptLib.CalcResult, countItem As String, IsLanding As Boolean, landingArea() As Double, landsizes() As Double, ptWidth() As Double, ptHeight() As Double, stairsRunCount As Integer, tjWidth As Double, maxRunLength As Double, tjArea As Double, tjFormulaArea As String)
        Dim col3DCheck As New Collection
        If IsUserDefineRule Then
            '19.10.12 修改 添加计算公式和结果
            GetModuleFace1(curEle, calcResult.formula, calcResult.result)
            '19.10.12
            Dim isKtr As Boolean = False
            If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                If arrRule.Contains("台阶斜面") Then
                    isKtr = True
                End If
            End If
            If isKtr Then
                If TypeOf curEle IsNot Stairs Then
                    If stairsParam IsNot Nothing AndAlso stairsParam.Count > 0 Then
                        ' stairsParam is a one-based Collection, so items 1 and 2 are read as a
                        ' step width and length.
                        Dim tgWidth As Double = stairsParam(1)
                        Dim tgLength As Double = stairsParam(2)
                        ' A positive TJCondition is the width threshold. Otherwise 500 is used. A
                        ' step adds area only when its width is below the threshold. Example:
                        ' width 300 and length 2000 add 0.3*2 = 0.6.
                        If TJCondition > 0 Then
                            If tgWidth < TJCondition Then
                                '19.10.12 修改 添加计算公式
                                calcResult.formula += "台阶" + CTDbl(tgWidth / 1000) + "*" + CTDbl(tgLength / 1000) + ";"
                                '19.10.12
                                calcResult.result += tgWidth / 1000 * tgLength / 1000
                            End If
                        Else
                            If tgWidth < 500 Then
                                '19.10.12
                                calcResult.formula += "台阶" + CTDbl(tgWidth / 1000) + "*" + CTDbl(tgLength / 1000) + ";"
                                '19.10.12
                                calcResult.result += tgWidth / 1000 * tgLength / 1000
                            End If
                        End If
                    End If
                    '19.10.12 修改 添加检查内容
                    GetStairDedectionsCheckContent(curEle, col3DCheck, MemoryProperDataClass.CurType, countItem, calcResult)
                    '19.10.12
                Else
                    ' Landing stairs add area only when landsizes is present.
                    If IsLanding Then
                        If landsizes IsNot Nothing Then
                            ' The first term counts stairsRunCount-1 landings, with at least one.
                            ' Example: tjWidth 1200, maxRunLength 3000 and 3 runs give 1.2*3*2 =
                            ' 7.2. tjArea is then added on its own, converted from square
                            ' millimetres.
                            If stairsRunCount - 1 > 0 Then
                                calcResult.formula += "米平台" + CTDbl(tjWidth / 1000) + "*" + CTDbl(maxRunLength / 1000) + "*" + CTDbl(stairsRunCount - 1) + ";"
                                calcResult.result += tjWidth / 1000 * maxRunLength / 1000 * (stairsRunCount - 1)
                            Else
                                calcResult.formula += "米平台" + CTDbl(tjWidth / 1000) + "*" + CTDbl(maxRunLength / 1000) + ";"
                                calcResult.result += tjWidth / 1000 * maxRunLength / 1000
                            End If
                            calcResult.formula += "休息平台" + tjFormulaArea + ";"
                            calcResult.result += tjArea / 1000 / 1000
                        End If
                    Else
                        ' With no run data, only the check content is produced and the method
                        ' returns before the formula is tidied.
                        If collStairsRun Is Nothing Then
                            '19.10.12 修改 添加检查内容
                            GetStairDedectionsCheckContent(curEle, col3DCheck, MemoryProperDataClass.CurType, countItem, calcResult)
                            '19.10.12
                            Exit Sub
                        Else
                            calcResult.formula += "梯跑踏步"
                            ' Each run takes four consecutive entries, read at offsets i to i+3.
                            For i As Integer = 1 To collStairsRun.Count Step 4
                                ' When the second entry is zero, the fourth entry is scaled by the
                                ' slope factor sqrt(a²+c²)/a, where a and c are the first and
                                ' third entries. Example: a=300 and c=150 give 335.41/300 ≈ 1.118.
                                If collStairsRun(i + 1) = 0 Then
                                    Dim btbk As Double = Sqrt(collStairsRun(i) * collStairsRun(i) + collStairsRun(i + 2) * collStairsRun(i + 2)) / collStairsRun(i)
                                    calcResult.formula += ft2mx(collStairsRun(i + 3) / 1000 / 1000) + "*" + CTDbl(btbk) + ";"
                                    calcResult.result += collStairsRun(i + 3) * btbk / 1000 / 1000
                                Else
                                    ' Otherwise the area is the slope length sqrt(a²+c²) times the
                                    ' second entry, converted to square metres.
                                    calcResult.formula += "踏步" & "Sqrt(" & ft2mx(collStairsRun(i) / 1000) & "*" & ft2mx(collStairsRun(i) / 1000) & "+" & ft2mx(collStairsRun(i + 2) / 1000) & "*" & ft2mx(collStairsRun(i + 2) / 1000) & ")*" & ft2mx(collStairsRun(i + 1) / 1000) & ";"
                                    calcResult.result += (Sqrt(collStairsRun(i) * collStairsRun(i) + collStairsRun(i + 2) * collStairsRun(i + 2)) * collStairsRun(i + 1)) / 1000 / 1000
                                End If
                            Next
                        End If
                        ' Drops the trailing ";" that each term leaves before the unit label is
                        ' appended.
                        If calcResult.formula IsNot Nothing AndAlso calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(calcResult.formula.Length - 1, 1) = ";" Then
                            calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                        End If
                        calcResult.formula += "平方米"
                    End If
                    ' After the unit label this finds no ";". It still strips one left by the
                    ' landing terms.
                    If calcResult.formula IsNot Nothing AndAlso calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(calcResult.formula.Length - 1, 1) = ";" Then
                        calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                    End If
                End If
                '19.10.12
            Else
                ' Without the sloped-step rule, non-stair elements and non-landing stairs lacking
                ' run data go straight to the check and exit. Other stairs keep the module face
                ' result, and no check content is produced for them.
                If TypeOf curEle IsNot Stairs Then
                    GetStairDedectionsCheckContent(curEle, col3DCheck, MemoryProperDataClass.CurType, countItem, calcResult)
                    Exit Sub
                Else
                    If Not IsLanding Then
                        If collStairsRun Is Nothing Then
                            GetStairDedectionsCheckContent(curEle, col3DCheck, MemoryProperDataClass.CurType, countItem, calcResult)
                            Exit Sub
                        End If
                    End If
                End If
                ' Trims a trailing ";" that the module face formula may have ended with.
                If calcResult.formula IsNot Nothing AndAlso calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(calcResult.formula.Length - 1, 1) = ";" Then
                    calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                End If
                '19.10.12
            End If
        End If
    End Sub
End Class
