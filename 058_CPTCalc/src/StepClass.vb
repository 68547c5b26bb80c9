' Computes quantities for a step-like Revit element held in curEle (projected area, volume, finish
' area or side area), writing each as a formula string plus a numeric result on a CalcResult. Calc
' runs SetPosValue, resets the instance deduction collections through InitIntersectComponent,
' calls GetAllStepInterElems, and then branches to CalcFloor or CalcStep. Each private Calc method
' chooses which of those instance collections to use by looking for rule names in arrRule, and
' merges them with AddTwoCollection. It then subtracts the overlapping amounts from the gross
' quantity and ends by passing the collected deductions to GetDedectionsCheckContent. Inputs are
' divided by 1000 per dimension when building results: 1000² for areas and 1000³ for volumes.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports CADLib.Geometry
Imports CptLib
Imports ComponentLib
Imports ElevationLib.MemoryProperDataClass


Partial Public Class StepClass
    Inherits CPTCalc.BaseGraphy
    Public Shared MFno As Integer = 870
    ''' <summary>
    ''' Instance collections of elements that can be deducted. InitIntersectComponent replaces each
    ''' with an empty Collection. The Calc methods read colKPole, colQPole, colGPole, colTWall,
    ''' colQWall and colRampway only through Me, because their locals reuse these names.
    ''' </summary>
    Private colPole As Collection = Nothing
    Private colKPole As Collection = Nothing
    Private colQPole As Collection = Nothing
    Private colGPole As Collection = Nothing
    Private colWall As Collection = Nothing
    Private colQWall As Collection = Nothing
    Private colTWall As Collection = Nothing
    Private colRampway As Collection = Nothing

    ''' <summary>
    ''' A public shared array of eight names, so every instance and caller sees the same array
    ''' object.
    ''' </summary>
    Public Shared NeedSubClassNames As String() = New String() {"台阶", "次梁", "柱", "构造柱间砌体扣减", "梁间砌体扣减", "柱体积扣减", "梁体积扣減", "楼梯间坡道"}

    ''' <summary>
    ''' Projected area of the step in square metres. For rectangles it is len×width, otherwise the
    ''' supplied area, minus the pole and ramp deductions from SubPoleArea.
    ''' </summary>
    Private Sub CalcStepProjected(ByVal maxGraphy As GraphicsBlock, ByVal area As Double, ByVal len As Double, ByVal width As Double, ByVal isRect As Boolean,
                                  ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' These locals shadow the fields of the same name. Each stays Nothing unless its rule name
        ' appears in arrRule, and the field itself is reachable only through Me.
        Dim colKPole As Collection = Nothing
        Dim colQPole As Collection = Nothing
        Dim colPoleMerge1 As Collection = Nothing
        Dim colGPole As Collection = Nothing
        Dim poleMerge As Collection = Nothing
        Dim colTWall As Collection = Nothing
        Dim colQWall As Collection = Nothing
        Dim colWallMerge2 As Collection = Nothing
        Dim colRampway As Collection = Nothing
        Dim colDedection As Collection = New Collection
        ' With a Nothing or empty arrRule nothing is picked, so poleMerge and colRampway are
        ' passed on as Nothing.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("楼板") Then
                colKPole = Me.colKPole
            End If
            If arrRule.Contains("次梁") Then
                colQPole = Me.colQPole
            End If
            If arrRule.Contains("连梁") Then
                colGPole = Me.colGPole
            End If
            ' The merge happens in two steps: colKPole with colQPole into colPoleMerge1, then that
            ' result with colGPole into poleMerge. This gives one collection for the pole
            ' deductions.
            AddTwoCollection(colKPole, colQPole, colPoleMerge1)
            AddTwoCollection(colPoleMerge1, colGPole, poleMerge)
            If arrRule.Contains("砖墙") Then
                colTWall = Me.colTWall
            End If
            If arrRule.Contains("砼墙") Then
                colQWall = Me.colQWall
            End If
            If arrRule.Contains("楼梯间坡道") Then
                colRampway = Me.colRampway
            End If
            AddTwoCollection(colTWall, colQWall, colWallMerge2)
        End If

        Dim area1 As Double = 0.0#
        ' SubPoleArea's return value and area1 are both treated as deductions below, each divided
        ' by 1000² like the gross area. colDedection collects their details for the check content.
        Dim areaResult As Double = SubPoleArea(poleMerge, colRampway, curEle, maxGraphy, area1, colDedection)
        ' A SlabEdge returns early with no deduction subtracted and without
        ' GetDedectionsCheckContent. Its formula text comes from maxGraphy.CalcArea, while its
        ' result comes from the area argument.
        If TypeOf curEle Is SlabEdge Then
            calcResult.formula = "面积" & CTDbl(maxGraphy.CalcArea / 1000 / 1000)
            calcResult.result = area / 1000 / 1000
            Return
        Else
            If isRect Then
                calcResult.formula = "长" & CTDbl(len / 1000) & "×宽" & CTDbl(width / 1000) & "-扣减" & CTDbl(areaResult / 1000 / 1000) & "-" & CTDbl(area1 / 1000 / 1000)
                ' Example: len 3000, width 1500, areaResult 500000 and area1 0 give (4500000 −
                ' 500000) / 1000000 = 4.0.
                calcResult.result = (len * width - areaResult - area1) / 1000 / 1000
            Else
                ' Non-rectangular outlines use the supplied area in place of len×width, with the
                ' same two deductions.
                calcResult.formula = "面积" & CTDbl(area / 1000 / 1000) & "-扣减" & CTDbl(areaResult / 1000 / 1000) & "-" & CTDbl(area1 / 1000 / 1000)
                calcResult.result = (area - areaResult - area1) / 1000 / 1000
            End If
            ' The check content is attached after result and formula are final, and is built from
            ' the deductions gathered in colDedection.
            Call GetDedectionsCheckContent(curEle, colDedection, CurType, countItem, calcResult)
        End If

    End Sub

    '''计算方法1 台阶板=宽×高/2×长×台阶个数+勾股定理(台阶宽×台阶宽+台阶高×台阶高)×台阶长×台阶个数×板厚-梁体积-柱体积   
    Private Sub CalcStepVol1(ByVal ply As Double, ByVal stepWidth As Double, ByVal stepHeight As Double, ByVal stepLen As Double, ByVal stepCount As Integer,
                             ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)

        ' Volume by method 1: the triangular step bodies plus a sloped slab, minus overlap
        ' volumes. The slab's length per step is the hypotenuse of the step width and height, and
        ' it is multiplied by the thickness ply. The rule-driven choice of collections matches
        ' CalcStepProjected.
        Dim colKPole As Collection = Nothing
        Dim colQPole As Collection = Nothing
        Dim colPoleMerge1 As Collection = Nothing
        Dim colGPole As Collection = Nothing
        Dim poleMerge As Collection = Nothing

        Dim colTWall As Collection = Nothing
        Dim colQWall As Collection = Nothing
        Dim colWallMerge2 As Collection = Nothing
        Dim colRampway As Collection = Nothing
        Dim colDedection As Collection = New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("楼板") Then
                colKPole = Me.colKPole
            End If
            If arrRule.Contains("次梁") Then
                colQPole = Me.colQPole
            End If
            If arrRule.Contains("连梁") Then
                colGPole = Me.colGPole
            End If
            AddTwoCollection(colKPole, colQPole, colPoleMerge1)
            AddTwoCollection(colPoleMerge1, colGPole, poleMerge)
            If arrRule.Contains("砖墙") Then
                colTWall = Me.colTWall
            End If
            If arrRule.Contains("砼墙") Then
                colQWall = Me.colQWall
            End If
            AddTwoCollection(colTWall, colQWall, colWallMerge2)
            If arrRule.Contains("楼梯间坡道") Then
                colRampway = Me.colRampway
            End If
        End If

        ' For a SlabEdge the volume is read from HOST_VOLUME_COMPUTED, which Revit stores in cubic
        ' feet. Multiplying by 0.3048 three times gives cubic metres, and no overlap deduction is
        ' applied on this path.
        If TypeOf curEle Is SlabEdge Then
            Dim value As Double = curEle.get_Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048
            calcResult.formula = CTDbl(value)
            calcResult.result = value
            calcResult.formula = CTDbl(value)
            calcResult.result = value
            Call GetDedectionsCheckContent(curEle, colDedection, CurType, countItem, calcResult)
        Else
            Dim stepSolidVolume As Double = 0.0#
            Dim intersectSolidValue As Double = 0.0#
            ' GetStepSolid builds the step solid using ply. GetStepIntersectVolume then measures
            ' its overlaps with poleMerge and colRampway into the two ByRef totals and records the
            ' details in colDedection.
            Dim targetSolid As Solid = GetStepSolid(curEle, ply)
            GetStepIntersectVolume(curEle, targetSolid, poleMerge, colRampway, stepSolidVolume, intersectSolidValue, countItem, colDedection)
            calcResult.formula = CTDbl(stepWidth / 1000) & "×" & CTDbl(stepHeight / 1000) & "/2×" & CTDbl(stepLen / 1000) & "×" & stepCount & "+" & CTDbl(stepWidth / 1000) & "×" & CTDbl(stepWidth / 1000) _
                                 & "+" & CTDbl(stepHeight / 1000) & "×" & CTDbl(stepHeight / 1000) & "）×" & stepCount & "×" & CTDbl(stepLen / 1000) _
                                 & "×" & CTDbl(ply / 1000) & "-扣減" & CTDbl(stepSolidVolume / 1000 / 1000 / 1000) & "-" & CTDbl(intersectSolidValue / 1000 / 1000 / 1000)
            ' Example: width 300, height 150, length 2000, count 3, ply 100. The bodies give
            ' 300×150/2/10⁶×2×3 = 0.135. The slab gives √(0.09+0.0225) ≈ 0.3354, times 3×2×0.1 ≈
            ' 0.2012. That is about 0.3362 m³ before deductions.
            calcResult.result = stepWidth * stepHeight / 2 / 1000 / 1000 * stepLen / 1000 * stepCount + _
                Math.Sqrt(stepWidth / 1000 * stepWidth / 1000 + stepHeight / 1000 * stepHeight / 1000) * stepCount * stepLen / 1000 * ply / 1000 - (stepSolidVolume + intersectSolidValue) / 1000 / 1000 / 1000
            ' When deductions reach or exceed the gross volume, the formula is cleared and the
            ' result is set to zero. The check content is still attached afterwards.
            If calcResult.result <= 0 Then
                calcResult.formula = ""
                calcResult.result = 0
            End If
            Call GetDedectionsCheckContent(curEle, colDedection, CurType, countItem, calcResult)
        End If

    End Sub

    '''计算方法2 台阶梯步=（[台阶梯步侧面积-梁梯步侧面积-柱梯步截面积]×长度)  ×个数-梁体积-柱体积
    Private Sub CalcStepVol2(ByVal stepSideArea As Double, ByVal stepLen As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Volume by method 2: the step side area times the step length, minus overlaps measured
        ' against the element's own solid geometry.
        Dim colKPole As Collection = Nothing
        Dim colQPole As Collection = Nothing
        Dim colPoleMerge1 As Collection = Nothing
        Dim colGPole As Collection = Nothing
        Dim poleMerge As Collection = Nothing
        Dim colTWall As Collection = Nothing
        Dim colQWall As Collection = Nothing
        Dim colWallMerge2 As Collection = Nothing
        Dim colRampway As Collection = Nothing
        Dim colDedection As Collection = New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("楼板") Then
                colKPole = Me.colKPole
            End If
            If arrRule.Contains("次梁") Then
                colQPole = Me.colQPole
            End If
            If arrRule.Contains("连梁") Then
                colGPole = Me.colGPole
            End If
            AddTwoCollection(colKPole, colQPole, colPoleMerge1)
            AddTwoCollection(colPoleMerge1, colGPole, poleMerge)

            If arrRule.Contains("砖墙") Then
                colTWall = Me.colTWall
            End If
            If arrRule.Contains("砼墙") Then
                colQWall = Me.colQWall
            End If
            AddTwoCollection(colTWall, colQWall, colWallMerge2)
            If arrRule.Contains("楼梯间坡道") Then
                colRampway = Me.colRampway
            End If
        End If
        Dim stepSolidVolume As Double = 0.0#
        Dim intersectSolidValue As Double = 0.0#
        ' Fine-detail solids are unioned into one target solid. If there are none, or the union
        ' yields Nothing, a single medium-detail solid is used instead.
        Dim checkSolids As Solid() = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        Dim targetSolid As Solid = Nothing
        If checkSolids IsNot Nothing AndAlso checkSolids.Length > 0 Then
            targetSolid = Intersect.GetUnionSolid(checkSolids)
        End If
        If targetSolid Is Nothing Then
            targetSolid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
        End If
        ' Overlaps are measured before the SlabEdge check here, so a SlabEdge also has its
        ' deductions subtracted.
        GetStepIntersectVolume(curEle, targetSolid, poleMerge, colRampway, stepSolidVolume, intersectSolidValue, countItem, colDedection)
        ' The SlabEdge volume in cubic feet is converted to m³. Then stepSolidVolume and
        ' intersectSolidValue are subtracted after dividing by 1000³.
        If TypeOf curEle Is SlabEdge Then
            Dim value As Double = curEle.get_Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048
            calcResult.formula = CTDbl(value) & "-扣減" & CTDbl(stepSolidVolume / 1000 / 1000 / 1000) & "-" & CTDbl(intersectSolidValue / 1000 / 1000 / 1000)
            calcResult.result = value - (stepSolidVolume + intersectSolidValue) / 1000 / 1000 / 1000
            Call GetDedectionsCheckContent(curEle, colDedection, CurType, countItem, calcResult)
        Else
            calcResult.formula = "（梯步侧面积" & CTDbl(stepSideArea / 1000 / 1000) & "×" & CTDbl(stepLen / 1000) & "-扣減" & CTDbl(stepSolidVolume / 1000 / 1000 / 1000) & "-" & CTDbl(intersectSolidValue / 1000 / 1000 / 1000)
            ' Example: a side area of 270000 mm² and a length of 2000 give 540000000 mm³, which is
            ' 0.54 m³ before deductions.
            calcResult.result = (stepSideArea * stepLen - stepSolidVolume - intersectSolidValue) / 1000 / 1000 / 1000
            Call GetDedectionsCheckContent(curEle, colDedection, CurType, countItem, calcResult)
        End If

    End Sub

    '''计算方法4 台阶面积=[扩大面积-栏杆面积-（板面积-台阶高总长×台阶个数-台阶宽总长×台阶个数)]、结果=台阶面积×个数-梁体积-柱体积
    Private Sub CalcStepExpandedArea(ByVal area As Double, ByVal len As Double, ByVal stepWidth As Double, ByVal stepHeight As Double,
                                     ByVal stepLen As Double, ByVal stepCount As Integer, ByVal isRect As Boolean, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Finish area by method 4: the tread plus riser development of the steps, minus overlaps
        ' found by GetStepIntersectArea. Wall collections are not chosen here. For a SlabEdge no
        ' branch runs, so calcResult is left as it was passed in.
        Dim colKPole As Collection = Nothing
        Dim colQPole As Collection = Nothing
        Dim colPoleMerge1 As Collection = Nothing
        Dim colGPole As Collection = Nothing
        Dim poleMerge As Collection = Nothing
        Dim colRampway As Collection = Nothing
        Dim colDedection As Collection = New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("楼板") Then
                colKPole = Me.colKPole
            End If
            If arrRule.Contains("次梁") Then
                colQPole = Me.colQPole
            End If
            If arrRule.Contains("连梁") Then
                colGPole = Me.colGPole
            End If
            AddTwoCollection(colKPole, colQPole, colPoleMerge1)
            AddTwoCollection(colPoleMerge1, colGPole, poleMerge)

            If arrRule.Contains("楼梯间坡道") Then
                colRampway = Me.colRampway
            End If
        End If
        ' colOpen starts empty and goes to GetOpenArea, then to GetStepIntersectArea. It finally
        ' replaces curEle as the first argument of GetDedectionsCheckContent.
        Dim colOpen As Collection = New Collection
        GetOpenArea(curEle, colOpen)
        Dim intersectValue As Double = 0.0#
        Dim twoAreaValue As Double = 0.0#
        GetStepIntersectArea(curEle, colOpen, poleMerge, colRampway, twoAreaValue, intersectValue, countItem, colDedection)
        If Not TypeOf curEle Is SlabEdge Then
            If isRect Then
                calcResult.formula = "（台阶宽" & CTDbl(stepWidth / 1000) & "+台阶高" & CTDbl(stepHeight / 1000) & "）×" & CTDbl(stepCount) & "×" & CTDbl(stepLen / 1000) _
                                 & "-扣减" & CTDbl(twoAreaValue) & "-" & CTDbl(intersectValue)
                ' twoAreaValue and intersectValue are subtracted without the 1000² scaling applied
                ' to the gross term. Example: width 300, height 150, count 4 and length 2000 give
                ' 450×4×2000/10⁶ = 3.6 before deductions.
                calcResult.result = (stepWidth + stepHeight) * stepCount * stepLen / 1000 / 1000 - (twoAreaValue + intersectValue)
            Else
                ' A non-rectangular outline starts from the plan area, and the vertical riser
                ' faces are then added to it.
                calcResult.formula = "面积" & CTDbl(area / 1000 / 1000)
                calcResult.result = area / 1000 / 1000

                ' Stairs add risers as height×count×length. Any other element adds the measured
                ' riser faces from GetRisersArea, divided by 1000².
                If TypeOf curEle Is Stairs Then
                    calcResult.formula &= "+台阶高" & CTDbl(stepHeight / 1000) & "×" & CTDbl(stepCount) & "×" & CTDbl(stepLen / 1000)
                    calcResult.result += stepHeight * stepCount * stepLen / 1000 / 1000
                Else
                    Dim riserCol As Collection = Nothing
                    Dim riserAreaVal As Double = GetRisersArea(curEle, riserCol)
                    calcResult.formula &= "+踢面面积" & CTDbl(riserAreaVal / 1000 / 1000)
                    calcResult.result += riserAreaVal / 1000 / 1000
                End If
                calcResult.formula = "(" & calcResult.formula & "-扣减" & CTDbl(twoAreaValue) & "-" & CTDbl(intersectValue)
                ' The opening parenthesis in the formula wraps the gross part, and both overlap
                ' totals come off the accumulated result.
                calcResult.result -= (twoAreaValue + intersectValue)
            End If
            Call GetDedectionsCheckContent(colOpen, colDedection, CurType, countItem, calcResult)
        End If

    End Sub

    '''计算方法3 台阶面积=[台阶梯步侧面积×2+台阶高×个数×长度]、结果=台阶面积×个数-梁体积-柱体积
    Private Sub CalcStepArea(ByVal stepSideArea As Double, ByVal stepHeight As Double, ByVal stepLen As Double, ByVal stepCount As Integer,
                             ByVal isRect As Boolean, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Finish area by method 3: twice the step side area plus the riser strip, minus the pole
        ' overlap on the template faces. Only poleMerge is given to GetIntersectPoleArea.
        Dim colKPole As Collection = Nothing
        Dim colQPole As Collection = Nothing
        Dim colPoleMerge1 As Collection = Nothing
        Dim colGPole As Collection = Nothing
        Dim poleMerge As Collection = Nothing
        Dim colTWall As Collection = Nothing
        Dim colQWall As Collection = Nothing
        Dim colWallMerge2 As Collection = Nothing
        Dim colRampway As Collection = Nothing
        Dim colDedection As Collection = New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("楼板") Then
                colKPole = Me.colKPole
            End If
            If arrRule.Contains("次梁") Then
                colQPole = Me.colQPole
            End If
            If arrRule.Contains("连梁") Then
                colGPole = Me.colGPole
            End If
            AddTwoCollection(colKPole, colQPole, colPoleMerge1)
            AddTwoCollection(colPoleMerge1, colGPole, poleMerge)

            If arrRule.Contains("砖墙") Then
                colTWall = Me.colTWall
            End If
            If arrRule.Contains("砼墙") Then
                colQWall = Me.colQWall
            End If
            AddTwoCollection(colTWall, colQWall, colWallMerge2)
            If arrRule.Contains("楼梯间坡道") Then
                colRampway = Me.colRampway
            End If
        End If

        ' colTemplate is filled alongside templateArea. It then serves as the face set for
        ' GetIntersectPoleArea and as the check content source.
        Dim colTemplate As Collection = New Collection
        Dim templateArea As Double = GetTemplateArea(curEle, colTemplate)
        Dim intersectPoleArea As Double = GetIntersectPoleArea(curEle, colTemplate, poleMerge)
        ' A SlabEdge uses the total from GetTemplateArea in place of the side-area formula.
        If TypeOf curEle Is SlabEdge Then
            calcResult.formula = CTDbl(templateArea / 1000 / 1000) & "-扣减" & CTDbl(intersectPoleArea / 1000 / 1000)
            calcResult.result = (templateArea - intersectPoleArea) / 1000 / 1000
            Call GetDedectionsCheckContent(curEle, colDedection, CurType, countItem, calcResult)
        Else
            If isRect OrElse TypeOf curEle Is Stairs Then
                calcResult.formula = "(面积" & CTDbl(stepSideArea / 1000 / 1000) & "×2+台阶高" & CTDbl(stepHeight / 1000) &
                                                     "×" & CTDbl(stepCount) & "×" & CTDbl(stepLen / 1000) & "-扣减" & CTDbl(intersectPoleArea / 1000 / 1000)
                ' Example: side area 270000, height 150, count 3 and length 2000 give 540000 +
                ' 900000 = 1440000 mm², which is 1.44 m² before deduction.
                calcResult.result = (stepSideArea * 2 + stepHeight * stepCount * stepLen - intersectPoleArea) / 1000 / 1000
            Else
                ' Other shapes replace the height×count×length strip with the measured riser area.
                ' This branch adds to the incoming calcResult.result instead of replacing it.
                Dim riserCol As Collection = Nothing
                Dim riserAreaVal As Double = GetRisersArea(curEle, riserCol)
                calcResult.formula = "(面积" & CTDbl(stepSideArea / 1000 / 1000) & "×2+踢面面积" & CTDbl(riserAreaVal / 1000 / 1000) & "-扣减" & CTDbl(intersectPoleArea / 1000 / 1000)
                calcResult.result += (stepSideArea * 2 + riserAreaVal - intersectPoleArea) / 1000 / 1000
            End If
            Call GetDedectionsCheckContent(colTemplate, colDedection, CurType, countItem, calcResult)
        End If
    End Sub

    '''计算方法5 台阶板=梯步侧面积
    Private Sub CalcStepSideArea(ByVal stepSideArea As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Side area by method 5. For a SlabEdge only the check content is attached, and formula
        ' and result stay as they were passed in.
        Dim colKPole As Collection = Nothing
        Dim colQPole As Collection = Nothing
        Dim colPoleMerge1 As Collection = Nothing
        Dim colGPole As Collection = Nothing
        Dim poleMerge As Collection = Nothing
        Dim colTWall As Collection = Nothing
        Dim colQWall As Collection = Nothing
        Dim colWallMerge2 As Collection = Nothing
        Dim colRampway As Collection = Nothing
        Dim colDedection As Collection = New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("楼板") Then
                colKPole = Me.colKPole
            End If
            If arrRule.Contains("次梁") Then
                colQPole = Me.colQPole
            End If
            If arrRule.Contains("连梁") Then
                colGPole = Me.colGPole
            End If
            AddTwoCollection(colKPole, colQPole, colPoleMerge1)
            AddTwoCollection(colPoleMerge1, colGPole, poleMerge)

            If arrRule.Contains("砖墙") Then
                colTWall = Me.colTWall
            End If
            If arrRule.Contains("砼墙") Then
                colQWall = Me.colQWall
            End If
            AddTwoCollection(colTWall, colQWall, colWallMerge2)
            If arrRule.Contains("楼梯间坡道") Then
                colRampway = Me.colRampway
            End If
        End If

        Dim pValue As Double = 0.0#
        Dim intersectPoleArea As Double = 0.0#
        Dim intersectWallArea As Double = 0.0#
        If TypeOf curEle Is SlabEdge Then
            Call GetDedectionsCheckContent(curEle, colDedection, CurType, countItem, calcResult)
            Return
        Else
            Dim sideArea As Collection = Nothing
            ' GetSideArea supplies the side-face collection. It is both the input for the
            ' intersection measurement and the check content source.
            GetSideArea(curEle, sideArea)
            GetStepIntersectArea(curEle, sideArea, poleMerge, colRampway, intersectPoleArea, intersectWallArea, countItem, colDedection)
            calcResult.formula = "(面积" & CTDbl(stepSideArea / 1000 / 1000) & "-扣减" & CTDbl(intersectPoleArea) & "-" & CTDbl(pValue) & "-" & CTDbl(intersectWallArea)
            ' The result adds twice stepSideArea in m² to the incoming value. The overlap totals
            ' are subtracted without scaling, so a side area of 270000 adds 0.54 before
            ' deductions.
            calcResult.result += stepSideArea * 2 / 1000 / 1000 - (intersectPoleArea + intersectWallArea + pValue)
            Call GetDedectionsCheckContent(sideArea, colDedection, CurType, countItem, calcResult)
        End If

    End Sub

    ''' <summary>
    ''' The order of steps matters: position values are set first, and the collections are reset
    ''' before GetAllStepInterElems runs on the element's document. Floor elements go to CalcFloor,
    ''' and everything else goes to CalcStep.
    ''' </summary>
    Public Overrides Sub Calc()
        SetPosValue(True)
        ' Fresh empty collections replace any left from an earlier Calc on the same instance.
        InitIntersectComponent()
        GetAllStepInterElems(curEle.Document, curEle)
        If TypeOf curEle Is Floor Then
            CalcFloor()
        Else
            CalcStep()
        End If
    End Sub

    ''' <summary>
    ''' Creates eight new empty collections, including colPole and colWall. Before this runs, every
    ''' collection field is Nothing.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colPole = New Collection
        colKPole = New Collection
        colGPole = New Collection
        colQPole = New Collection
        colWall = New Collection
        colTWall = New Collection
        colQWall = New Collection
        colRampway = New Collection
    End Sub

End Class
