' Computes the handrail quantity of the current stair element, filling calcResult with both a
' readable formula string and its numeric total in metres. For a Revit Stairs element, the
' quantity comes from a flat collection of per-run values read in groups of 13, plus an optional
' extension length. For any other element, it comes from slope and flat CAD blocks held in
' stairsParam. Both paths read the class field curEle and finish by passing the completed
' calcResult to GetStairDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports System.Math
Imports CADLib
Imports GraphicsMathLib
Imports Autodesk.Revit.DB.Events
Imports CptLib
Imports ElevationLib.ElevationCalss
Imports defaultTextInfo = CptLib.clsStruct.defaultTextInfo
Imports System.Windows.Forms
Imports err = ElevationLib.ElevationHelper
Imports ElevationLib.ElevationSymbol
Imports gp = ElevationLib.ElevationParam
Imports GraphicsEntityLib
Imports CommonLib


Partial Public Class StairClass
    Inherits BaseGraphy

#Region "计算楼梯扶手工程量"

    ''' <summary>
    ''' calcResult is passed ByRef and reset here, so any earlier formula or result is discarded.
    ''' Lengths in the input collections are in millimetres and are divided by 1000 to give metres.
    ''' bscount decides whether run lengths are counted at all and whether they are doubled.
    ''' </summary>
    Private Sub CalcStairFs(ByVal bscount As Double, ByVal arrRule As ArrayList, ByVal ptOverWallLen As Double, _
                            ByRef calcResult As CptLib.CalcResult, ByVal countItem As String, _
                            ByVal stairsParam As Collection, ByVal col3DCheckId As Collection, ByVal collStairsRunParam As Collection, ByVal landsizes As Double(), ByVal isOnSameLine As Boolean, ByVal isCorner As Boolean)
        ' pengchu stays 0 unless the rule list contains the DimensionExtend entry, so every
        ' extension term added later contributes 0 when that rule is absent.
        Dim pengchu As Double = 0.0
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 AndAlso arrRule.Contains(My.Resources.DimensionExtend) Then
            pengchu = ptOverWallLen
        End If

        calcResult.formula = ""
        calcResult.result = 0.0

        ' Revit Stairs are measured from the run parameter collection; any other element is
        ' measured from CAD blocks in stairsParam.
        If TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then '扶手
            If Not collStairsRunParam Is Nothing AndAlso collStairsRunParam.Count > 0 Then
                If bscount > 0 Then
                    ' Each run occupies 13 consecutive items of the 1-based Collection, so i
                    ' points at the first item of a run. Items i+2 and i+3 are the two legs of the
                    ' slope, i+4 is the multiplier and i+5 is the run's type flag.
                    For i = 1 To collStairsRunParam.Count Step 13
                        ' A flag of 0 adds nothing for that run.
                        If collStairsRunParam.Item(i + 5) = 0 Then

                        ElseIf collStairsRunParam.Item(i + 5) = 1 Then
                            ' The formula shows each leg already divided by 1000 and squared. The
                            ' result instead takes the square root of the millimetre values and
                            ' divides once; both give the slope length in metres. For legs 3000
                            ' and 1800 with multiplier 1: sqrt(9000000 + 3240000) ≈ 3498.57, and
                            ' /1000 ≈ 3.499.
                            calcResult.formula += My.Resources.Stair坡长计算 & CTDbl(collStairsRunParam.Item(i + 2) / 1000) & GetMathMatchName(My.Resources.FUHAO_CHENG) & CTDbl(collStairsRunParam.Item(i + 2) / 1000) & GetMathMatchName(My.Resources.FUHAO_JIA) & CTDbl(collStairsRunParam.Item(i + 3) / 1000) & GetMathMatchName(My.Resources.FUHAO_CHENG) & CTDbl(collStairsRunParam.Item(i + 3) / 1000) & " *" & _
                                CTDbl(collStairsRunParam.Item(i + 4)) & GetMathMatchName(My.Resources.FUHAO_CHENG) & 1 & GetMathMatchName(My.Resources.FUHAO_JIA)
                            calcResult.result += Math.Sqrt(collStairsRunParam.Item(i + 2) * collStairsRunParam.Item(i + 2) + collStairsRunParam.Item(i + 3) * collStairsRunParam.Item(i + 3)) * collStairsRunParam.Item(i + 4) / 1000 * 1
                        ElseIf bscount = 2 Then
                            ' For any flag other than 0 or 1, the run is counted bscount times
                            ' only when bscount is exactly 2; otherwise the final branch counts it
                            ' once.
                            calcResult.formula += My.Resources.Stair坡长计算 & CTDbl(collStairsRunParam.Item(i + 2) / 1000) & GetMathMatchName(My.Resources.FUHAO_CHENG) & CTDbl(collStairsRunParam.Item(i + 2) / 1000) & GetMathMatchName(My.Resources.FUHAO_JIA) & CTDbl(collStairsRunParam.Item(i + 3) / 1000) & GetMathMatchName(My.Resources.FUHAO_CHENG) & CTDbl(collStairsRunParam.Item(i + 3) / 1000) & " *" & _
                                CTDbl(collStairsRunParam.Item(i + 4)) & GetMathMatchName(My.Resources.FUHAO_CHENG) & bscount & GetMathMatchName(My.Resources.FUHAO_JIA)
                            calcResult.result += Math.Sqrt(collStairsRunParam.Item(i + 2) * collStairsRunParam.Item(i + 2) + collStairsRunParam.Item(i + 3) * collStairsRunParam.Item(i + 3)) * collStairsRunParam.Item(i + 4) / 1000 * _
                                bscount
                        Else
                            calcResult.formula += My.Resources.Stair坡长计算 & CTDbl(collStairsRunParam.Item(i + 2) / 1000) & GetMathMatchName(My.Resources.FUHAO_CHENG) & CTDbl(collStairsRunParam.Item(i + 2) / 1000) & GetMathMatchName(My.Resources.FUHAO_JIA) & CTDbl(collStairsRunParam.Item(i + 3) / 1000) & GetMathMatchName(My.Resources.FUHAO_CHENG) & CTDbl(collStairsRunParam.Item(i + 3) / 1000) & " *" & _
                              CTDbl(collStairsRunParam.Item(i + 4)) & GetMathMatchName(My.Resources.FUHAO_CHENG) & 1 & GetMathMatchName(My.Resources.FUHAO_JIA)
                            calcResult.result += Math.Sqrt(collStairsRunParam.Item(i + 2) * collStairsRunParam.Item(i + 2) + collStairsRunParam.Item(i + 3) * collStairsRunParam.Item(i + 3)) * collStairsRunParam.Item(i + 4) / 1000 * _
                             1
                        End If

                    Next

                    ' Item 6 is the type flag of the first run (i+5 with i = 1), so the choice of
                    ' extension term depends on the first run only.
                    If collStairsRunParam(6) = 2 Then '整体平台
                        Dim landlen As Double = 0.0
                        If landsizes IsNot Nothing Then
                            For Each i In landsizes
                                landlen += i
                            Next
                        End If
                        If bscount = 1.0 Then
                            If isOnSameLine = True Then '上下同梯

                                ' With bscount 1 and the upper and lower flights on the same line,
                                ' only half the extension is added; an extension of 300 becomes
                                ' 150, giving 0.15.
                                pengchu = pengchu / 2
                                calcResult.formula += My.Resources.DimensionExtend & CTDbl(pengchu / 1000) & GetMathMatchName(My.Resources.FUHAO_JIA)
                                calcResult.result += pengchu / 1000
                            Else '上下不同梯
                                calcResult.formula += My.Resources.DimensionExtend & CTDbl(pengchu / 1000) & GetMathMatchName(My.Resources.FUHAO_JIA)

                                calcResult.result += pengchu / 1000
                            End If
                        Else
                            calcResult.formula += My.Resources.DimensionExtend & CTDbl(pengchu / 1000) & GetMathMatchName(My.Resources.FUHAO_JIA)
                            calcResult.result += pengchu / 1000
                        End If

                    ElseIf collStairsRunParam(6) = 1 AndAlso isCorner = False Then '面层
                        Dim llen As Double = 0.0
                        If landsizes IsNot Nothing Then
                            For Each i In landsizes
                                llen += i
                            Next
                        End If

                        ' For flag 1, the extension is added only when isCorner is False; other
                        ' flag values add no extension at all.
                        calcResult.formula += My.Resources.DimensionExtend & CTDbl(pengchu / 1000) & GetMathMatchName(My.Resources.FUHAO_JIA)
                        calcResult.result += pengchu / 1000
                    End If
                End If

                ' Every term is appended with a trailing plus symbol, so the last character is
                ' removed when it matches that symbol, leaving a formula that ends on a number.
                ' When nothing was appended, the formula stays empty and the length test skips the
                ' trim.
                If Not calcResult.formula Is Nothing AndAlso calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(calcResult.formula.Length - 1, 1) = GetMathMatchName(My.Resources.FUHAO_JIA) Then
                    calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                End If

                ' Called after the formula is finished, so it receives the final text and total
                ' for this element.
                GetStairDedectionsCheckContent(curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
            Else
                ' Without run parameters, the quantity is the extension length alone, which is 0
                ' when the DimensionExtend rule is absent. No plus symbol is appended here, so no
                ' trimming is needed.
                calcResult.formula += My.Resources.DimensionExtend & CTDbl(pengchu / 1000)
                calcResult.result += pengchu / 1000

                GetStairDedectionsCheckContent(curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
            End If
        Else
            If Not stairsParam Is Nothing AndAlso stairsParam.Count > 0 Then
                ' Item 5 of stairsParam holds slope data as alternating entries: a GraphicsBlock
                ' followed by its height value in millimetres.
                Dim slopeBlocks As Collection = stairsParam(5)
                If Not slopeBlocks Is Nothing AndAlso slopeBlocks.Count > 0 Then
                    For n = 1 To slopeBlocks.Count Step 2
                        calcResult.formula += My.Resources.Stair坡长计算 + CTDbl(CType(slopeBlocks(n), CadLib.GraphicsBlock).CalcLen() / 1000) + GetMathMatchName(My.Resources.FUHAO_CHENG) + CTDbl(CType(slopeBlocks(n), CadLib.GraphicsBlock).CalcLen() / 1000) + GetMathMatchName(My.Resources.FUHAO_JIA) + _
                            CTDbl(slopeBlocks(n + 1) / 1000) + GetMathMatchName(My.Resources.FUHAO_CHENG) + CTDbl(slopeBlocks(n + 1) / 1000) + "?" + GetMathMatchName(My.Resources.FUHAO_JIA)
                        ' Each slope adds the hypotenuse of the block length and its height, both
                        ' in metres; a block 3000 long with height 1800 adds about 3.499.
                        calcResult.result += Math.Sqrt(CType(slopeBlocks(n), CadLib.GraphicsBlock).CalcLen() / 1000 * CType(slopeBlocks(n), CadLib.GraphicsBlock).CalcLen() / 1000 + slopeBlocks(n + 1) / 1000 * slopeBlocks(n + 1) / 1000)
                    Next
                End If

                ' Item 6 holds flat segments whose lengths are added directly, with no slope.
                Dim flatBlocks As Collection = stairsParam(6)
                If Not flatBlocks Is Nothing AndAlso flatBlocks.Count > 0 Then
                    For Each blk As CadLib.GraphicsBlock In flatBlocks
                        calcResult.formula += CTDbl(blk.CalcLen() / 1000) + GetMathMatchName(My.Resources.FUHAO_JIA)
                        calcResult.result += blk.CalcLen() / 1000
                    Next
                    ' The trailing plus is trimmed once after the flat terms; the ElseIf trims it
                    ' when only slope terms were written.
                    If calcResult.formula.EndsWith(GetMathMatchName(My.Resources.FUHAO_JIA)) Then
                        calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                    End If
                ElseIf calcResult.formula IsNot Nothing AndAlso calcResult.formula.EndsWith(GetMathMatchName(My.Resources.FUHAO_JIA)) Then
                    calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                End If
            End If

            ' Runs for every non-Stairs element, even when stairsParam is empty and the formula is
            ' still blank.
            GetStairDedectionsCheckContent(curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        End If

    End Sub


#End Region

End Class
