' Builds an area for one element (curEle) as a text formula and a numeric result in calcResult, in
' square metres, by dividing each length by 1000. The arrRule strings first decide which
' class-level deduction collections take part. Then one of three paths runs: a Floor element is
' measured from its own area graphic, any other non-Stairs element from the blocks in stairsParam,
' and a Stairs element from run groups, landing arrays and footing figures supplied by the caller.
' The main paths pass shape blocks to GetProjectionSubArea and subtract the five deduction totals.
' Every exit ends with GetStairDedectionsCheckContent, which receives colDetail and calcResult.
' Formula segments are separated by "|" and open with a numeric tag such as "1+", "0+", "57723+"
' or "20187+".
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib
Partial Public Class StairClass
    Inherits BaseGraphy
#Region "楼梯建模"
    ''' <summary>
    ''' calcResult is ByRef. On the stair paths its result is added to, not reset, so callers must
    ''' pass in the starting value they want, while formula is overwritten at the start of most
    ''' paths. Only the Floor path and the landing length-times-width case assign result outright.
    ''' collStairsRun is read in groups of four: run length, run width, a third item not read here,
    ''' and a stored area used when the width is 0.
    ''' </summary>
    Private Sub CalcStairArea1(ByVal stairsParam As Collection, ByVal collStairsRun As Collection, ByVal stairRunAreaObj As Collection, ByVal stairLandAreaObj As Collection, ByVal arrRule As ArrayList, ByVal TJCondition As Double, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal IsLanding As Boolean, ByVal IsEqual As Boolean, _
                                      ByVal IsRect As Boolean, ByVal IsCalc As Boolean, ByVal isOnSameLine As Boolean, ByVal landingArea() As Double, ByVal landsizes() As Double, ByVal ptWidth() As Double, ByVal ptHeight() As Double, ByVal stairsRunCount As Integer, ByVal tjWidth As Double, ByVal maxRunLength As Double, ByVal tjArea As Double, ByVal tjFormulaArea As String, ByVal wkLenght As Double, ByVal wkWidth As Double)
        ' Set only by the "条基3级配筋扣减" rule. It gates the footing terms and both IsCalc branches for
        ' Stairs elements.
        Dim needAddTiaoji As Boolean = False
        '-------返回详细信息
        Dim colDetail As New Collection
        '-------返回扣除各个子构件的面积
        Dim colWkFloor As Collection = Nothing
        ' These stay Nothing unless their rule string is present, so a deduction kind that is
        ' switched off reaches GetProjectionSubArea as Nothing.
        Dim colWkWall As Collection = Nothing
        Dim colWkColumn As Collection = Nothing
        '存储是通过计算规则拿到的子构建{平行四边形类，结合构件ID一起保存进去}
        Dim _ColParallelogram As Microsoft.VisualBasic.Collection = Nothing
        ' CopyCollection feeds colKPole and colQPole into _ColParallelogram, and colKJL, colCL,
        ' colDLL and colLL into _ColParallelogramKeLin. Both start as Nothing, so with no matching
        ' rule that deduction kind gets nothing.
        Dim _ColParallelogramKeLin As Microsoft.VisualBasic.Collection = Nothing
        ' Rules are matched as exact strings by ArrayList.Contains, so a rule name spelt
        ' differently is silently ignored.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            '条基3级配筋扣减
            If arrRule.Contains("条基3级配筋扣减") Then
                needAddTiaoji = True
            End If
            If arrRule.Contains("扣板") Then
                '扣板
                colWkFloor = colFloor
            End If
            If arrRule.Contains("扣平行四边形_棱台展开面积") Then
                '扣平行四边形
                CopyCollection(colKPole, _ColParallelogram)
            End If
            If arrRule.Contains("扣平行四边形_棱柱展开面积") Then
                '扣平行四边形
                CopyCollection(colQPole, _ColParallelogram)
            End If
            If arrRule.Contains("扣剪力墙") Then
                '扣剪力墙
                colWkWall = colTWall
            End If
            If arrRule.Contains("扣矩形梁(宽*高)") Then
                '扣矩形梁
                CopyCollection(colKJL, _ColParallelogramKeLin)
            End If
            If arrRule.Contains("扣长2条扣减") Then
                '扣长2条
                CopyCollection(colCL, _ColParallelogramKeLin)
            End If
            If arrRule.Contains("扣带斜梁") Then
                '扣带斜梁
                CopyCollection(colDLL, _ColParallelogramKeLin)
            End If
            If arrRule.Contains("扣梁") Then
                '扣梁
                CopyCollection(colLL, _ColParallelogramKeLin)
            End If
            If arrRule.Contains("扣坡道") Then
                '扣坡道
                colWkColumn = colZM
            End If
        End If
        ' The five deduction totals, in the same units as the block areas before scaling. They
        ' start at zero and are passed to each GetProjectionSubArea call. Whatever they hold at
        ' the end is printed in the formula and subtracted from the result.
        Dim WkFloorArea = 0.0
        Dim WkKPiraArea = 0.0
        Dim WkShearWArea = 0.0
        Dim WkBeamArea = 0.0
        Dim wkFloorScreedArea As Double = 0.0
        '修改 #125894 【计算式】类型错误,不影响计算结果 楼板识别成了楼梯，结果里式子为楼梯
        If TypeOf curEle Is Floor Then
            '如果计算组件是楼板就是按楼板计算
            Dim areaBlock As GraphicsBlock = Nothing
            Dim area As Double = 0.0
            ' If no area graphic is found, area stays 0 and areaBlock stays Nothing. The formula
            ' then shows a zero section area, and the result is the negative of the deductions.
            If MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, curEle, areaBlock) Then
                area = areaBlock.CalcArea()
            End If
            GetProjectionSubArea(curEle, areaBlock, colWkColumn, _ColParallelogram, colWkWall, _ColParallelogramKeLin, colWkFloor, WkFloorArea, WkKPiraArea, WkShearWArea, WkBeamArea, wkFloorScreedArea, colDetail)
            ' Example: area 6,000,000 with only WkBeamArea 500,000 gives 6 - 0.5 = 5.5. Every
            ' deduction is still written into the formula, even when it is zero.
            calcResult.formula = "0计算:=楼板截面积" & CTDbl(area / 1000 / 1000) & "-楼板面积" & CTDbl(WkFloorArea / 1000 / 1000) & "-平行四边形梁占用面积" & CTDbl(WkKPiraArea / 1000 / 1000) & "-矩形梁占用面积" & CTDbl(WkBeamArea / 1000 / 1000) & "-剪力墙占用面积" & CTDbl(WkShearWArea / 1000 / 1000) & "-找平层占用面积" & CTDbl(wkFloorScreedArea / 1000 / 1000)
            calcResult.result = area / 1000 / 1000 - (WkFloorArea + WkKPiraArea + WkShearWArea + WkBeamArea + wkFloorScreedArea) / 1000 / 1000
            '--获取扣减明细
            GetStairDedectionsCheckContent(curEle, colDetail, MemoryProperDataClass.CurType, countItem, calcResult)
            ' The Floor path returns here, so none of the stair parameters are read for a Floor
            ' element.
            Exit Sub
        End If
        ' An element that is neither Floor nor Stairs uses stairsParam: item 1 is the stair
        ' length, item 2 its width, item 3 a collection of run blocks and item 4 the landing
        ' block.
        If Not TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then
            '按照新的楼梯算法进行
            If stairsParam IsNot Nothing AndAlso stairsParam.Count > 0 Then
                '瓶口+边平台也是休息平台
                Dim ptCollection As Collection = stairsParam(3)

                ' 梯段
                If ptCollection IsNot Nothing AndAlso ptCollection.Count > 0 Then
                    calcResult.formula = "1+"
                    ' Only every third item of ptCollection (1, 4, 7, …) is cast to GraphicsBlock
                    ' and measured; the items between are skipped.
                    For index As Integer = 1 To ptCollection.Count Step 3
                        Dim teartRunArea As Double = 0
                        Dim teartRunLength As Double = 0
                        Dim teartRunVolum As Double = 0
                        ' Whether CalcArea succeeds decides only how the run appears in the
                        ' formula: length times area, or the third output scaled as an area. The
                        ' result always adds the third output divided by 1000 twice.
                        If BaseGraphy.CalcArea(ptCollection(index), teartRunLength, teartRunArea, teartRunVolum) Then
                            calcResult.formula &= CTDbl(teartRunLength / 1000) & "*" & CTDbl(teartRunArea / 1000) & "+"
                            calcResult.result += teartRunVolum / 1000 / 1000
                        Else
                            calcResult.formula &= CTDbl(teartRunVolum / 1000 / 1000) & "+"
                            calcResult.result += teartRunVolum / 1000 / 1000
                        End If
                        ' Each run block is also projected against the active deduction
                        ' collections, so deductions are gathered per run block.
                        GetProjectionSubArea(curEle, CType(ptCollection.Item(index), GraphicsBlock), colWkColumn, _ColParallelogram, colWkWall, _ColParallelogramKeLin, colWkFloor, WkFloorArea, WkKPiraArea, WkShearWArea, WkBeamArea, wkFloorScreedArea, colDetail)
                    Next
                    ' Drops the trailing "+" left by the loop before closing the run segment with
                    ' "|".
                    If calcResult.formula.EndsWith("+") Then
                        calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                    End If
                    calcResult.formula &= "|"
                End If


                '平台
                Dim blockPT As GraphicsBlock = stairsParam(4)
                If blockPT IsNot Nothing Then
                    Dim ptArea As Double = 0
                    Dim ptLength As Double = 0
                    Dim ptVolum As Double = 0
                    ' The landing follows the same rule as the runs: CalcArea decides the formula
                    ' form, and the result always uses the third output.
                    If BaseGraphy.CalcArea(blockPT, ptLength, ptArea, ptVolum) Then
                        calcResult.formula &= "0+" & CTDbl(ptLength / 1000) + "*" + CTDbl(ptArea / 1000) & "|"
                        calcResult.result += ptVolum / 1000 / 1000
                    Else
                        calcResult.formula &= "0+" & CTDbl(ptVolum / 1000 / 1000) & "|"
                        calcResult.result += ptVolum / 1000 / 1000
                    End If
                    GetProjectionSubArea(curEle, blockPT, colWkColumn, _ColParallelogram, colWkWall, _ColParallelogramKeLin, colWkFloor, WkFloorArea, WkKPiraArea, WkShearWArea, WkBeamArea, wkFloorScreedArea, colDetail)

                End If
                ' Footing term: TJCondition is the length limit when above 0, otherwise 500 is
                ' used. The term is added only when the stair length is below that limit. Example:
                ' TJCondition 0, length 400, width 1200 gives 400 < 500, so 0.4 * 1.2 = 0.48 is
                ' added under the "57723+" tag.
                If needAddTiaoji Then
                    Dim stairsLength As Double = stairsParam(1)
                    Dim stairWitdth As Double = stairsParam(2)
                    If TJCondition > 0 Then
                        '条基算法
                        If stairsLength < TJCondition Then
                            calcResult.formula &= "57723+" + CTDbl(stairsLength / 1000) + "*" + CTDbl(stairWitdth / 1000) + "|"
                            calcResult.result += stairsLength / 1000 * stairWitdth / 1000
                        End If
                    Else
                        '梯基算法
                        If stairsLength < 500 Then
                            calcResult.formula &= "57723+" + CTDbl(stairsLength / 1000) + "*" + CTDbl(stairWitdth / 1000) + "|"
                            calcResult.result += stairsLength / 1000 * stairWitdth / 1000
                        End If
                    End If

                End If
                ' Deductions are printed and subtracted only when stairsParam has items. With an
                ' empty stairsParam this path adds nothing and still writes the detail content.
                calcResult.formula &= "-楼板面积" & CTDbl(WkFloorArea / 1000 / 1000) & "-平行四边形梁占用面积" & CTDbl(WkKPiraArea / 1000 / 1000) & "-矩形梁占用面积" & CTDbl(WkBeamArea / 1000 / 1000) & "-剪力墙占用面积" & CTDbl(WkShearWArea / 1000 / 1000) & "-找平层占用面积" & CTDbl(wkFloorScreedArea / 1000 / 1000)
                calcResult.result -= (WkFloorArea + WkKPiraArea + WkShearWArea + WkBeamArea + wkFloorScreedArea) / 1000 / 1000
            End If
            '-------获取扣减明细
            GetStairDedectionsCheckContent(curEle, colDetail, MemoryProperDataClass.CurType, countItem, calcResult)
            Exit Sub
        End If
        '新的楼梯算法结束
        If IsLanding = True Then
            ' With a landing, equal-length runs and a rectangular well, the IsCalc-with-footing
            ' case replaces the formula with one slab-style length times width instead of summing
            ' runs.
            If IsEqual = True And IsRect = True Then
                '等长阶上休息平台且楼梯井宽度是矩形
                If IsCalc = True AndAlso needAddTiaoji Then
                    Dim departLength As Double

                    ' On the same line, the run lengths (items 1, 5, 9, … of collStairsRun) are
                    ' summed and the first landing depth is added. Example: runs 2000 and 2000,
                    ' ptHeight(0) 1200 and ptWidth(0) 2400 give (4000 + 1200) * 2400 / 1e6 =
                    ' 12.48, which is assigned rather than added to result.
                    If isOnSameLine = True Then
                        '如果休息平台与梯段在同一条直线上
                        departLength = 0
                        ' An empty run collection ends the method with only the detail content. No
                        ' area, deductions or "20187+" term are written.
                        If collStairsRun Is Nothing OrElse collStairsRun.Count = 0 Then
                            '楼梯面积扣减
                            '项目明细，表头，内容
                            GetStairDedectionsCheckContent(curEle, colDetail, MemoryProperDataClass.CurType, countItem, calcResult)
                            Exit Sub
                        End If
                        For i As Integer = 1 To collStairsRun.Count Step 4
                            departLength += collStairsRun.Item(i)
                        Next

                        calcResult.formula = "0计算:=楼板截面积" + CTDbl((departLength + ptHeight(0)) / 1000) + "*" + CTDbl(ptWidth(0) / 1000)
                        calcResult.result = (departLength + ptHeight(0)) * ptWidth(0) / 1000 / 1000
                    Else
                        ' Off the line, only the first run's length is used, with the first
                        ' landing depth and width, and result is again assigned.
                        calcResult.formula = "0计算:=楼板截面积" + CTDbl((collStairsRun.Item(1) + ptHeight(0)) / 1000) + "*" + CTDbl(ptWidth(0) / 1000)
                        calcResult.result = (collStairsRun.Item(1) + ptHeight(0)) * ptWidth(0) / 1000 / 1000
                    End If

                ElseIf landsizes IsNot Nothing Then
                    If collStairsRun IsNot Nothing Then
                        calcResult.formula = "1+"
                        '梯段部分
                        For DLi As Integer = 1 To collStairsRun.Count Step 4
                            ' Width 0 means the run is taken from its stored area (fourth item);
                            ' otherwise the run is length times width. Example: group (3000, 1200,
                            ' …) adds 3.6, and group (3000, 0, …, 4500000) adds 4.5.
                            If collStairsRun.Item(DLi + 1) = 0 Then
                                calcResult.formula += CTDbl(collStairsRun(DLi + 3) / 1000 / 1000) + "+"
                                calcResult.result += collStairsRun(DLi + 3) / 1000 / 1000
                            Else
                                calcResult.formula += CTDbl(collStairsRun(DLi) / 1000) + "*" + CTDbl(collStairsRun(DLi + 1) / 1000) + "+"
                                calcResult.result += collStairsRun(DLi) * collStairsRun(DLi + 1) / 1000 / 1000
                            End If
                        Next
                        ' Removes the last "+" and closes the segment. An empty but non-Nothing
                        ' collStairsRun leaves "1|".
                        calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1) & "|"
                    End If
                    '休息平台面积
                    If ptHeight IsNot Nothing Then
                        For i As Integer = 0 To ptHeight.Length - 1
                            calcResult.formula &= "0+" + CTDbl(ptHeight(i) / 1000) + "*" + CTDbl(ptWidth(i) / 1000) + "|"
                            calcResult.result += ptHeight(i) / 1000 * ptWidth(i) / 1000
                        Next
                    End If
                    ' landingArea holds finished areas that are only scaled, one segment each.
                    If landingArea IsNot Nothing Then
                        For i As Integer = 0 To landingArea.Length - 1
                            calcResult.formula &= "0+" + CTDbl(landingArea(i) / 1000 / 1000) + "|"
                            calcResult.result += landingArea(i) / 1000 / 1000
                        Next
                    End If
                End If
            Else
                '不等长阶上休息平台或者楼梯井宽度不是矩形
                If IsCalc = True AndAlso needAddTiaoji Then
                    If collStairsRun IsNot Nothing Then
                        calcResult.formula = "1+"
                        For DLi As Integer = 1 To collStairsRun.Count Step 4
                            If collStairsRun.Item(DLi + 1) = 0 Then
                                calcResult.formula += CTDbl(collStairsRun(DLi + 3) / 1000 / 1000) + "+"
                                calcResult.result += collStairsRun(DLi + 3) / 1000 / 1000
                            Else
                                calcResult.formula += CTDbl(collStairsRun(DLi) / 1000) + "*" + CTDbl(collStairsRun(DLi + 1) / 1000) + "+"
                                calcResult.result += collStairsRun(DLi) * collStairsRun(DLi + 1) / 1000 / 1000
                            End If
                        Next
                        calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1) & "|"
                    End If
                    '休息平台面积
                    If ptHeight IsNot Nothing Then
                        For i As Integer = 0 To ptHeight.Length - 1
                            calcResult.formula &= "0+" + CTDbl(ptHeight(i) / 1000) + "*" + CTDbl(ptWidth(i) / 1000) + "|"
                            calcResult.result += ptHeight(i) / 1000 * ptWidth(i) / 1000
                        Next
                    End If

                    If landingArea IsNot Nothing Then
                        For i As Integer = 0 To landingArea.Length - 1
                            calcResult.formula &= "0+" + CTDbl(landingArea(i) / 1000 / 1000) + "|"
                            calcResult.result += landingArea(i) / 1000 / 1000
                        Next
                    End If
                    ' With more than one run, the footing strip is multiplied by the number of
                    ' gaps between runs. Example: stairsRunCount 3, tjWidth 300 and maxRunLength
                    ' 1500 give 0.3 * 1.5 * 2 = 0.9. A count of 1 or 0 falls back to a single
                    ' 0.45.
                    If stairsRunCount - 1 > 0 Then
                        calcResult.formula &= "57723+" + CTDbl(tjWidth / 1000) + "*" + CTDbl(maxRunLength / 1000) + "*" + CTDbl(stairsRunCount - 1) + "|"
                        calcResult.result += tjWidth / 1000 * maxRunLength / 1000 * (stairsRunCount - 1)
                    Else
                        calcResult.formula &= "57723+" + CTDbl(tjWidth / 1000) + "*" + CTDbl(maxRunLength / 1000) + "|"
                        calcResult.result += tjWidth / 1000 * maxRunLength / 1000
                    End If
                    ' The formula shows tjFormulaArea as given while result adds tjArea, so the
                    ' caller must keep the two in step.
                    calcResult.formula &= "57723+" + tjFormulaArea + "|"
                    calcResult.result += tjArea / 1000 / 1000


                ElseIf landsizes IsNot Nothing Then
                    If collStairsRun IsNot Nothing Then
                        calcResult.formula = "1+"
                        '梯段部分
                        For DLi As Integer = 1 To collStairsRun.Count Step 4
                            If collStairsRun.Item(DLi + 1) = 0 Then
                                calcResult.formula += CTDbl(collStairsRun(DLi + 3) / 1000 / 1000) + "+"
                                calcResult.result += collStairsRun(DLi + 3) / 1000 / 1000
                            Else
                                calcResult.formula += CTDbl(collStairsRun(DLi) / 1000) + "*" + CTDbl(collStairsRun(DLi + 1) / 1000) + "+"
                                calcResult.result += collStairsRun(DLi) * collStairsRun(DLi + 1) / 1000 / 1000
                            End If
                        Next
                        calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1) & "|"
                    End If
                    '休息平台面积
                    If ptHeight IsNot Nothing Then
                        For i As Integer = 0 To ptHeight.Length - 1
                            calcResult.formula &= "0+" + CTDbl(ptHeight(i) / 1000) + "*" + CTDbl(ptWidth(i) / 1000) + "|"
                            calcResult.result += ptHeight(i) / 1000 * ptWidth(i) / 1000
                        Next
                    End If

                    If landingArea IsNot Nothing Then
                        For i As Integer = 0 To landingArea.Length - 1
                            calcResult.formula &= "0+" + CTDbl(landingArea(i) / 1000 / 1000) + "|"
                            calcResult.result += landingArea(i) / 1000 / 1000
                        Next
                    End If
                End If
            End If
        Else
            '无休息平台
            If collStairsRun Is Nothing OrElse collStairsRun.Count = 0 Then
                '没有梯段，不出计算式
                GetStairDedectionsCheckContent(curEle, colDetail, MemoryProperDataClass.CurType, countItem, calcResult)
                Exit Sub
            End If
            calcResult.formula = "1+"
            '梯段部分
            For DLi As Integer = 1 To collStairsRun.Count Step 4
                If collStairsRun.Item(DLi + 1) = 0 Then
                    calcResult.formula += CTDbl(collStairsRun(DLi + 3) / 1000 / 1000) + "+"
                    calcResult.result += collStairsRun(DLi + 3) / 1000 / 1000
                Else
                    calcResult.formula += CTDbl(collStairsRun(DLi) / 1000) + "*" + CTDbl(collStairsRun(DLi + 1) / 1000) + "+"
                    calcResult.result += collStairsRun(DLi) * collStairsRun(DLi + 1) / 1000 / 1000
                End If
            Next
            calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1) & "|"
            ' The footing terms here match the unequal-run landing case and need both IsCalc and
            ' the footing rule.
            If IsCalc = True Then
                If needAddTiaoji Then
                    If stairsRunCount - 1 > 0 Then
                        calcResult.formula &= "57723+" + CTDbl(tjWidth / 1000) + "*" + CTDbl(maxRunLength / 1000) + "*" + CTDbl(stairsRunCount - 1) + "|"
                        calcResult.result += tjWidth / 1000 * maxRunLength / 1000 * (stairsRunCount - 1)
                    Else
                        calcResult.formula &= "57723+" + CTDbl(tjWidth / 1000) + "*" + CTDbl(maxRunLength / 1000) + "|"
                        calcResult.result += tjWidth / 1000 * maxRunLength / 1000
                    End If
                    calcResult.formula &= "57723+" + tjFormulaArea + "|"
                    calcResult.result += tjArea / 1000 / 1000
                End If
            End If
        End If
        ' Any trailing "+" is removed before more segments are appended. A Nothing or empty
        ' formula is left alone here.
        If calcResult.formula IsNot Nothing AndAlso calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(calcResult.formula.Length - 1, 1) = "+" Then
            calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
        End If
        ' The "20187+" term is always appended on the Stairs path. When wkLenght or wkWidth is 0,
        ' it adds 0.
        calcResult.formula &= "20187+" + CTDbl(wkLenght / 1000) + "*" + CTDbl(wkWidth / 1000) + "|"
        calcResult.result += wkLenght * wkWidth / 1000 / 1000
        ' stairRunAreaObj is read in pairs, and only the odd items are projected as GraphicsBlock.
        ' The ?.Count test makes a Nothing collection skip the loop.
        If stairRunAreaObj?.Count > 0 Then
            '梯段
            For index As Integer = 1 To stairRunAreaObj.Count Step 2
                GetProjectionSubArea(curEle, CType(stairRunAreaObj.Item(index), GraphicsBlock), colWkColumn, _ColParallelogram, colWkWall, _ColParallelogramKeLin, colWkFloor, WkFloorArea, WkKPiraArea, WkShearWArea, WkBeamArea, wkFloorScreedArea, colDetail)
            Next
        End If
        ' Every item of stairLandAreaObj is projected, unlike the pairs above.
        If stairLandAreaObj?.Count > 0 Then
            '平挑台
            For index As Integer = 1 To stairLandAreaObj.Count
                GetProjectionSubArea(curEle, CType(stairLandAreaObj.Item(index), GraphicsBlock), colWkColumn, _ColParallelogram, colWkWall, _ColParallelogramKeLin, colWkFloor, WkFloorArea, WkKPiraArea, WkShearWArea, WkBeamArea, wkFloorScreedArea, colDetail)
            Next
        End If
        '--将其他面积转换为平方米处理
        calcResult.formula &= "-楼板面积" & CTDbl(WkFloorArea / 1000 / 1000) & "-平行四边形梁占用面积" & CTDbl(WkKPiraArea / 1000 / 1000) & "-矩形梁占用面积" & CTDbl(WkBeamArea / 1000 / 1000) & "-剪力墙占用面积" & CTDbl(WkShearWArea / 1000 / 1000) & "-找平层占用面积" & CTDbl(wkFloorScreedArea / 1000 / 1000)
        ' On the Stairs path, deductions come only from these two object collections and are
        ' subtracted after all positive terms are in.
        calcResult.result -= (WkFloorArea + WkKPiraArea + WkShearWArea + WkBeamArea + wkFloorScreedArea) / 1000 / 1000
        '项目明细，表头，内容
        GetStairDedectionsCheckContent(curEle, colDetail, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

#End Region


End Class
