' Computes a column's surface area above the height threshold CGCondition and writes a formula
' text, a numeric result and a remark into calcResult. It first reads the rule strings in arrRule
' and fills a PoleAreaInterElem with the neighbouring element collections whose overlap is to be
' deducted; some collections are first filtered by intersection with CurEle. It then chooses one
' path: delegate to CalcKJZSplitCGArea, measure the faces of the Revit solid, add up per-level
' boundary objects, or build an outline from xVal, yVal and a width. Every path except the first
' subtracts the deductions, may multiply by upCgCount, and zeroes a non-positive result. Each such
' path ends with GetDedectionsCheckContent. When zcHeight does not exceed CGCondition, or the mode
' is "按展开面积", calcResult is left as it came in.
Imports Autodesk.Revit.DB
Imports CptLib

Partial Public Class PoleClass
    Inherits BaseGraphy


    ''' <summary>
    '''  计算柱面积
    ''' </summary>
    ''' <param name="GZZSolid">柱几何实体</param>
    ''' <param name="xVal">x方向长度</param>
    ''' <param name="yVal">y方向长度</param>
    ''' <param name="mycWidth">抹一刀宽度</param>
    ''' <param name="poleArea">柱面积(mm2)</param>
    ''' <param name="cgpoleArea">抹底柱面积</param>
    ''' <param name="colGZZMYCParam">柱抹一刀边界集合</param>
    ''' <param name="zcHeight">柱超高(mm)</param>
    ''' <param name="zcUpHeight">柱上端标高(相对标高0点)(mm)</param>
    ''' <param name="arrRule">抹底规则</param>
    ''' <param name="CGAreaMethod">抹底计算方式</param>
    ''' <param name="CGAddFloorMethod">计算超抹底加层计算方式</param>
    ''' <param name="CGSplitMethod">抹底平分计算方式</param>
    ''' <param name="wkAddStr">计算超高加层方式</param>
    ''' <param name="isReal">是否计算明细</param>
    ''' <param name="countItem">构件数量</param>
    Private Sub CalcGZZMYCCGArea(ByVal elem As Autodesk.Revit.DB.Element, ByVal GZZSolid As Autodesk.Revit.DB.Solid, ByVal xVal As Double, ByVal yVal As Double, ByVal mycWidth As Double,
                                ByVal poleArea As Double, ByVal cgpoleArea As Double, ByVal colGZZMYCParam As Collection, ByVal zcHeight As Double, ByVal zcUpHeight As Double,
                                ByVal arrRule As ArrayList, ByVal CGAreaMethod As CalcMethod, ByVal CGAddFloorMethod As CalcMethod,
                                ByVal CGSplitMethod As CalcMethod, ByVal wkAddStr As String, ByVal isReal As Boolean,
                                ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Holds one collection per deduction category; a field stays unset when its rule is absent
        ' from arrRule, and the helpers below receive these fields directly.
        Dim yInter As New PoleAreaInterElem
        ' Set to True only when a category that forces the solid-based path at the isReal check
        ' actually has elements; plain walls, girders, boards and landings never set it.
        Dim isCGHeight As Boolean = False
        Dim colCGHeightRule As Collection = Nothing '超高内只扣减部分(除墙体，剪力墙)柱模数
        Dim colCGHeightOutRule As Collection = Nothing '超高外扣减柱所有模数

        ' Shared detail list; every area helper below appends to it, and the final
        ' GetDedectionsCheckContent call reads it, so it must be the same instance throughout.
        Dim colGZZINDednAllArea As New Collection '扣减明细集合

        Dim isSubMCD As Boolean = False
        Dim isSubLJY As Boolean = False


        ' With "按展开面积" the threshold is 0 and the full poleArea is the base. Otherwise CGCondition
        ' and cgpoleArea are used. Because the over-height branch excludes "按展开面积", it always sees
        ' the second set of values.
        Dim cgConditionValue As Double = 0
        Dim cgActualPoleArea As Double = 0
        Dim cgHeightIsReal As Boolean = False
        If CGAreaMethod.mode = "按展开面积" Then
            cgConditionValue = 0
            cgActualPoleArea = poleArea
            cgHeightIsReal = False
        Else
            cgConditionValue = CGCondition
            cgActualPoleArea = cgpoleArea
            cgHeightIsReal = True
        End If
        ' A Nothing or empty arrRule leaves every yInter collection unset and isCGHeight False, so
        ' only the plain perimeter or boundary paths can run.
        If arrRule Is Nothing = False Then
            If arrRule.Count > 0 Then


                '相交图元信息 
                If arrRule.Contains("抹底时扣剪力墙及端头暗柱") Then
                    ' Keeps only the members of colZM that intersect CurEle; an empty or Nothing
                    ' result leaves isCGHeight unchanged.
                    yInter.colInterZM = FilterIntersectElement(CurEle, colZM, True)
                    If yInter.colInterZM Is Nothing = False AndAlso yInter.colInterZM.Count > 0 Then
                        isCGHeight = True
                    End If

                End If
                If arrRule.Contains("抹底时扣构造暗柱") Then
                    yInter.colInterZD = FilterIntersectElement(CurEle, colZD, True)
                    If yInter.colInterZD Is Nothing = False AndAlso yInter.colInterZD.Count > 0 Then
                        isCGHeight = True
                    End If

                End If
                If arrRule.Contains("抹底时扣门头窗间墙") Then
                    yInter.colInterMTJ = FilterIntersectElement(CurEle, colMtj, True)
                    If yInter.colInterMTJ Is Nothing = False AndAlso yInter.colInterMTJ.Count > 0 Then
                        isCGHeight = True
                    End If

                End If
                ' Either of two rule strings selects the same colDLJC filter, so listing both does
                ' no extra work.
                If arrRule.Contains("抹底时扣洞梁") OrElse arrRule.Contains("抹底时扣雨棚") Then
                    yInter.colInterDLJC = FilterIntersectElement(CurEle, colDLJC, True)
                    If yInter.colInterDLJC Is Nothing = False AndAlso yInter.colInterDLJC.Count > 0 Then
                        isCGHeight = True
                    End If
                End If
                If arrRule.Contains("抹底时扣结实块") Then
                    yInter.colInterJSJ = FilterIntersectElement(CurEle, colJsj, True)
                    If yInter.colInterJSJ Is Nothing = False AndAlso yInter.colInterJSJ.Count > 0 Then
                        isCGHeight = True
                    End If

                End If
                If arrRule.Contains("抹底时扣角钢梁") Then
                    yInter.colInterJCL = FilterIntersectElement(CurEle, colJCL, True) '筛选相交图元
                    If yInter.colInterJCL Is Nothing = False AndAlso yInter.colInterJCL.Count > 0 Then
                        isCGHeight = True
                    End If

                End If
                ' As with colDLJC, either rule string fills the same colInterTXJC collection.
                If arrRule.Contains("抹底时扣弯梁及连梁") OrElse arrRule.Contains("抹底时扣单梁") Then
                    yInter.colInterTXJC = FilterIntersectElement(CurEle, colTxjc, True)
                    If yInter.colInterTXJC Is Nothing = False AndAlso yInter.colInterTXJC.Count > 0 Then
                        isCGHeight = True
                    End If
                End If
                '手肩砼
                If arrRule.Contains("抹底时扣手肩砼") Then
                    yInter.colInterSBJC = FilterIntersectElement(CurEle, colSbjc, True)
                    If yInter.colInterSBJC Is Nothing = False AndAlso yInter.colInterSBJC.Count > 0 Then
                        isCGHeight = True
                    End If
                End If

                '普通墙
                If arrRule.Contains("抹底时扣普通墙") Then
                    ' Walls are taken as the whole collection with no intersection filter; the
                    ' area helpers work out the actual overlap later.
                    yInter.colInterTWall = colTwall
                End If

                '砌体墙
                If arrRule.Contains("抹底时扣砌体墙") Then
                    yInter.colinterQwall = colQwall
                End If

                '合并墙
                AddTwoCollection(yInter.colinterQwall, yInter.colInterTWall, colCGHeightRule)

                '梁
                If arrRule.Contains("抹底时扣梁") Then
                    ' The post-cast girder list is attached under the same rule, so girders and
                    ' post-cast girders are always deducted together.
                    yInter.colInterGirder = colGirder
                    yInter.listInterRFQGirder = colRFQGirder '扣后浇带
                End If

                '合并梁及角钢梁
                AddTwoCollection(yInter.colInterGirder, yInter.colInterJCL, colCGHeightOutRule)

                '板
                If arrRule.Contains("抹底时扣板") Then
                    yInter.colInterBoard = colFloor
                End If

                '梯段
                If arrRule.Contains("抹底时扣梯段") Then
                    yInter.colInterStairsLanding = colStairsLanding
                End If

                '木穿洞
                If arrRule.Contains("抹底时扣木穿洞") Then
                    ' The flag is checked after the area passes; without it any MCD area the
                    ' helpers accumulate is zeroed there.
                    isSubMCD = True
                    yInter.colInterMCD = colMCD
                End If

                '铝膜窗
                If arrRule.Contains("抹底时扣铝膜窗") Then
                    ' This rule sets its own flag but fills the same colInterMCD field as the
                    ' previous rule.
                    isSubLJY = True
                    yInter.colInterMCD = colMCD
                End If

                '雨棚
                '抹底时扣雨棚
                If arrRule.Contains("抹底时扣雨棚") Then
                    yInter.colInterYZZ = colYZZ
                End If

                '抹底时扣雨篷梁
                If arrRule.Contains("抹底时扣雨篷梁") Then
                    yInter.colInterYZL = colYZL
                End If

                '抹底时扣雨篷
                If arrRule.Contains("抹底时扣雨篷") Then
                    ' This rule and the next copy into the same colInterYZQ target, so when both
                    ' are listed the target receives both source collections.
                    CopyCollection(colYZQ, yInter.colInterYZQ)
                End If

                '抹底时扣无檐雨棚
                If arrRule.Contains("抹底时扣无檐雨棚") Then
                    CopyCollection(colYZNEQ, yInter.colInterYZQ)
                End If

                '抹底时扣雨篷板
                If arrRule.Contains("抹底时扣雨篷板") Then
                    yInter.colInterYZB = colYZB
                End If
                ' Unlike the filtered categories, this one and the next two set isCGHeight
                ' whenever the whole collection is non-empty, even without an intersection test.
                If arrRule.Contains("抹底时扣雨篷上披水砖") Then
                    yInter.colInterYZYTB = colYZYTB
                    If yInter.colInterYZYTB Is Nothing = False AndAlso yInter.colInterYZYTB.Count > 0 Then
                        isCGHeight = True
                    End If
                End If
                '抹底时扣雨篷上空调板
                If arrRule.Contains("抹底时扣雨篷上空调板") Then
                    yInter.colInterYZKTB = colYZKTB
                    If yInter.colInterYZKTB Is Nothing = False AndAlso yInter.colInterYZKTB.Count > 0 Then
                        isCGHeight = True
                    End If
                End If
                '抹底时扣雨篷毛石
                If arrRule.Contains("抹底时扣雨篷毛石") Then
                    yInter.colInterYZLT = colYZLT
                    If yInter.colInterYZLT Is Nothing = False AndAlso yInter.colInterYZLT.Count > 0 Then
                        isCGHeight = True
                    End If
                End If

            End If
        End If
        ' Accumulators in mm² for each deduction category; the helpers receive them as arguments
        ' and the formula strings read them afterwards.
        Dim operValue As Double = 0
        Dim countMYC As Integer = 0
        Dim colMYC As List(Of OverObjClass) = Nothing
        Dim subYZQForCeiling As Double = 0
        Dim subMTJForCeiling As Double = 0
        Dim subDLJCForCeiling As Double = 0
        Dim subJSJForCeiling As Double = 0
        Dim subJCLForCeiling As Double = 0
        Dim subInterMCDArea As Double = 0
        Dim subInterLJYArea As Double = 0

        ' Receives copies of the wall overlaps found in the first wall pass, so that the later
        ' girder/board and masonry-wall passes can see them.
        Dim colMYC1 As New List(Of OverObjClass)
        Dim subInterZDArea As Double = 0
        Dim subInterTWallArea As Double = 0
        Dim subCeilingArea As Double = 0
        Dim subInterQangArea As Double = 0
        Dim subInterJCLArea As Double = 0
        Dim subInterFLoorArea_QWall As Double = 0
        Dim subInterGirderArea_QWall As Double = 0
        Dim subInterZMArea As Double = 0

        '计算柱超高
        If zcHeight > CGCondition AndAlso CGAreaMethod.mode <> "按展开面积" Then
            '如果是构件抹底 需要根据切牛腿功能 整体计算，单独计算
            If CGAreaMethod.mode = "按构件面积" Then
                '计算构件，计算长度
                CalcKJZSplitCGArea(elem, GZZSolid, zcHeight, zcUpHeight, isCGHeight, yInter, CGAddFloorMethod, CGSplitMethod, calcResult, countItem, Nothing, colMYC, 0, Nothing, colCGHeightOutRule)
                ' "按构件面积" is handled entirely by CalcKJZSplitCGArea, which gets calcResult by
                ' reference. The return skips the remark, the multiplier and the zero clean-up
                ' below. colMYC is still Nothing here.
                Return
            End If
            Dim strRemarks As String = ""
            ' When isPoleAmountByHeight is set, the remark records zcHeight.
            If isPoleAmountByHeight = True Then
                strRemarks &= "超高模数折合抹底:" & CTDbl(zcHeight) & "超高；"
            End If
            ' Stays 0 unless GetAddfloor sets it. It is the multiplier used when
            ' CGSplitMethod.mode is "上下同时抹灰", so with ZJCCondition ≤ 0 that multiplication gives 0
            ' and the ≤ 0 check clears the result.
            Dim upCgCount As Integer = 0
            ' CInt rounds zcHeight and CGCondition to whole millimetres before the floor count is
            ' computed.
            If ZJCCondition > 0 Then
                strRemarks &= GetAddfloor(CInt(zcHeight), CInt(CGCondition), ZJCCondition, CGAddFloorMethod.mode, upCgCount) & "层；"
            End If


            ' Either detailed output is requested or an element that forces exact geometry was
            ' found; in both cases the area is measured on the solid instead of from perimeter
            ' times height.
            If isReal = True OrElse isCGHeight = True Then
                calcResult.remark = strRemarks
                '如果是不分上下同时抹底，需要增加长宽高切上界面，重新求抹底后的表面积；否则求抹底表面积
                Dim cgSolid As Autodesk.Revit.DB.Solid = GZZSolid
                ' By default the faces of the full solid are measured; the block below replaces
                ' both the solid and its faces.
                Dim cgFaces As FaceArray = GetPoleMoudle(GZZSolid)
                ' Cuts the solid with a horizontal plane at zcDownHeight + CGCondition, converted
                ' from mm to Revit's internal feet by /304.8. For example 0 + 3600 mm gives about
                ' 11.81 ft. CutWithHalfSpace keeps the part on the positive side of the upward
                ' normal, i.e. above the plane.
                If CGAreaMethod.mode = "上下同时抹灰" Then
                    Dim splitPlane As Autodesk.Revit.DB.Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0,
                                                                                                                              (zcDownHeight + CGCondition) / 304.8))
                    cgSolid = BooleanOperationsUtils.CutWithHalfSpace(GZZSolid, splitPlane)
                    cgFaces = GetPoleMoudle(cgSolid)
                End If
                ' Returns one overlap value per category; the formula and result below read them
                ' field by field, so a new category must be added to both.
                Dim resultArea As PoleModuleInfo = GetPoleSubArea(cgSolid, cgFaces, False, yInter, colGZZINDednAllArea, countItem)

                Dim InterMCD As Double = 0
                If isSubMCD = True Then
                    ' Computed only when its rule is present; it is added back to the result
                    ' rather than subtracted.
                    InterMCD = GetMCDSideArea(cgSolid, colMCD)
                End If

                ' Face.Area is in square feet; multiplying by 304.8² gives mm². For example 1 ft²
                ' is 92 903.04 mm², which the /1000/1000 below turns into about 0.0929 m².
                Dim subTotalArea As Double = 0
                If Not cgFaces Is Nothing Then
                    For Each dFace As Autodesk.Revit.DB.Face In cgFaces
                        subTotalArea += (dFace.Area * 304.8 * 304.8)
                    Next
                End If

                calcResult.formula = "(" & CTDbl(subTotalArea / 1000 / 1000) & "面体)-" & CTDbl(resultArea.InterYZZModule) & "雨棚-" & CTDbl(resultArea.InterYZLModule) & "雨棚梁-" &
                    CTDbl(resultArea.InterYZQModule) & "雨篷-" &
                    CTDbl(resultArea.InterYZNEQModule) & "雨篷-" & CTDbl(resultArea.InterYZBModule) & "雨篷板-" & CTDbl(resultArea.InterYZYTBModule) & "雨棚上披水砖-" & CTDbl(resultArea.InterYZKTBModule) & "雨棚上挂板-" &
                    CTDbl(resultArea.InterYZLTModule) & "雨棚上毛石-" &
                    CTDbl(resultArea.InterZDModule) & "构造暗柱-" & CTDbl(resultArea.InterZMModule) & "剪力墙及端头暗柱-" & CTDbl(resultArea.InterPoleModule) & "柱子-" & CTDbl(resultArea.InterTWallModule) & "普通墙-" &
                    CTDbl(resultArea.InterMTJModule) & "门头窗间墙-" &
                    CTDbl(resultArea.InterDLJCModule) & "洞梁/门头-" & CTDbl(resultArea.InterJSJModule) & "结实块-" & CTDbl(resultArea.InterJCLModule) & "角钢梁-" & CTDbl(resultArea.InterTXJCModule) & "弯梁及连梁-" & CTDbl(resultArea.InterSBJCModule) & "直梁-" & CTDbl(resultArea.InterGirderModule) & "砼梁-" &
                    CTDbl(resultArea.InterRFQGirderModule) & "扣后浇带梁-" & CTDbl(resultArea.InterBoardModule) & "板-" & CTDbl(resultArea.InterStairsLandingModule) & "梯段-" & CTDbl(resultArea.InterMCDModule) & "木穿洞-" &
                    CTDbl(resultArea.InterLJYModule) & "铝膜窗-" & CTDbl(resultArea.InterQWallModule) & "砌体墙-" & CTDbl(InterMCD)
                ' Only subTotalArea is scaled from mm² to m² here; the resultArea values and
                ' InterMCD are used without that scaling.
                calcResult.result = subTotalArea / 1000 / 1000 - (resultArea.InterYZZModule + resultArea.InterYZLModule + resultArea.InterYZQModule +
                                                                   resultArea.InterYZNEQModule + resultArea.InterYZBModule + resultArea.InterYZYTBModule + resultArea.InterYZKTBModule +
                                                                   resultArea.InterYZLTModule + resultArea.InterRFQGirderModule +
                                                                   resultArea.InterZDModule + resultArea.InterZMModule +
                                                                   resultArea.InterPoleModule + resultArea.InterTWallModule + resultArea.InterGirderModule + resultArea.InterJCLModule +
                                                                   resultArea.InterBoardModule + resultArea.InterStairsLandingModule + resultArea.InterMTJModule + resultArea.InterDLJCModule + resultArea.InterJSJModule + resultArea.InterMCDModule + resultArea.InterLJYModule + resultArea.InterQWallModule + resultArea.InterTXJCModule + resultArea.InterSBJCModule) + InterMCD


                ' The text is wrapped in parentheses before "*upCgCount" is appended, so the shown
                ' formula matches the multiplied result.
                If CGSplitMethod.mode = "上下同时抹灰" Then
                    calcResult.formula = "(" & calcResult.formula & ")*" & upCgCount
                    calcResult.result *= upCgCount
                End If
                ' A non-positive area after deductions is reported as nothing at all: the formula,
                ' the result and the remark are all cleared.
                If calcResult.result <= 0 Then
                    calcResult.formula = ""
                    calcResult.result = 0
                    calcResult.remark = ""
                End If

                GetDedectionsCheckContent(cgFaces, colGZZINDednAllArea, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
                Return
            End If


            ' The boundary path sums over each LevelAreaGraphy in colGZZMYCParam. A Nothing
            ' collection makes this For Each throw. The sub* totals are not reset between
            ' iterations, so they build up over all levels.
            If wkAddStr = "按抹底面积" Then
                calcResult.remark = strRemarks
                colMYC = Nothing
                subInterMCDArea = 0
                subInterLJYArea = 0
                For Each yMYC As LevelAreaGraphy In colGZZMYCParam
                    ' A fresh list for each level, so each level's overlaps are handed to the
                    ' later passes of that level only.
                    colMYC = New List(Of OverObjClass)
                    subCeilingArea += GetGZZMYCModuleOverWallArea(CurEle, yMYC, yInter.colInterYZZ, yInter.colInterYZL, yInter.colInterTWall, Nothing, Nothing, False, True, Nothing, cgHeightIsReal, CGCondition, colMYC, subYZQForCeiling, subMTJForCeiling,
                                                                  subInterMCDArea, subInterLJYArea, colGZZINDednAllArea, subDLJCForCeiling, yInter.colInterYZQ, subJCLForCeiling, yInter.colInterYZB, subJSJForCeiling)


                    ' Snapshot of the wall-pass overlaps, given to the girder/board pass and then
                    ' to the masonry-wall pass.
                    colMYC1 = New List(Of OverObjClass)
                    If Not colMYC Is Nothing AndAlso colMYC.Count > 0 Then
                        colMYC1.AddRange(colMYC)
                    End If

                    ' Girders merged with angle-steel beams (colCGHeightOutRule), boards,
                    ' post-cast girders, colPole and stair landings are deducted in this pass; its
                    ' totals come through the sub* arguments, not a return value.
                    GetGZZMYCModuleOverGirderAndBoardArea(CurEle, yMYC, 0, yInter.colInterBoard, colCGHeightOutRule, yInter.listInterRFQGirder, colPole,
                                                  yInter.colInterStairsLanding, True, True, cgHeightIsReal, CGCondition, colMYC, Nothing, colMYC1, subInterGirderArea_QWall, subInterFLoorArea_QWall, subInterZMArea, subInterZDArea, subInterTWallArea, Nothing, subInterJCLArea, colGZZINDednAllArea)
                    '在抹底线柱子不减去墙面
                    subInterQangArea += GetGZZMYCModuleOverWallArea(CurEle, yMYC, Nothing, Nothing, yInter.colinterQwall, Nothing, yInter.colInterMCD, True, True, colMYC1, cgHeightIsReal, CGCondition, Nothing, Nothing, Nothing,
                                                                  subInterMCDArea, subInterLJYArea, colGZZINDednAllArea, Nothing, Nothing, Nothing, Nothing, Nothing)

                Next

                ' The helper passes may accumulate MCD and LJY areas even when the matching rule
                ' is absent, so they are zeroed here unless the rule set the flag.
                If isSubMCD = False Then
                    subInterMCDArea = 0
                End If
                If isSubLJY = False Then
                    subInterLJYArea = 0
                End If
                calcResult.formula = "(" & CTDbl(cgActualPoleArea / 1000 / 1000) & "抹底表(abaa|积）)-" & CTDbl(subYZQForCeiling / 1000 / 1000) & "雨篷-" & CTDbl(subMTJForCeiling / 1000 / 1000) & "门头窗间墙-" & CTDbl(subDLJCForCeiling / 1000 / 1000) & "洞梁/门头-" &
                    CTDbl(subJSJForCeiling / 1000 / 1000) & "结实块-" & CTDbl(subJCLForCeiling / 1000 / 1000) & "角钢梁-" & CTDbl(subCeilingArea / 1000 / 1000) & "弯梁及连梁-" & CTDbl(subInterQangArea / 1000 / 1000) & "手肩砼-" & CTDbl(subInterFLoorArea_QWall / 1000 / 1000) & "柱子-" &
                    CTDbl(subInterTWallArea / 1000 / 1000) & "砼梁-" &
                    CTDbl(subInterZMArea / 1000 / 1000) & "板-" & CTDbl(subInterGirderArea_QWall / 1000 / 1000) & "梯段-" &
                    CTDbl(subInterJCLArea / 1000 / 1000) & "木穿洞-" & CTDbl(subInterZDArea / 1000 / 1000) & "铝膜窗-" & CTDbl(subInterLJYArea / 1000 / 1000) & "砌体墙-" & CTDbl(subInterMCDArea / 1000 / 1000)
                ' Every term is in mm² and the sum is converted once at the end. cgActualPoleArea
                ' is cgpoleArea in this branch, and subInterMCDArea is added back, not subtracted.
                calcResult.result = (cgActualPoleArea - subYZQForCeiling - subMTJForCeiling - subDLJCForCeiling - subJSJForCeiling - subJCLForCeiling - subCeilingArea - subInterQangArea - subInterFLoorArea_QWall - subInterTWallArea - _
                subInterGirderArea_QWall - subInterJCLArea - subInterZDArea - subInterLJYArea + subInterMCDArea - subInterZMArea) / 1000 / 1000

                If CGSplitMethod.mode = "上下同时抹灰" Then
                    calcResult.formula = "(" & calcResult.formula & ")*" & upCgCount
                    calcResult.result *= upCgCount
                End If
                If calcResult.result <= 0 Then
                    calcResult.formula = ""
                    calcResult.result = 0
                    calcResult.remark = ""
                End If

                GetDedectionsCheckContent(CurEle, colGZZINDednAllArea, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
                Return
            Else
                ' The extra width is either the mycWidth argument or a number given in wkAddStr;
                ' CDbl throws InvalidCastException when the text is not numeric.
                If wkAddStr = "按抹底宽度" Then
                    operValue = mycWidth
                Else
                    operValue = CDbl(wkAddStr)
                End If

                calcResult.remark = strRemarks

                Dim geoExtrusion_New As CadLib.GraphicsBlock '创建主体

                '创建抹一刀实体
                geoExtrusion_New = ConstructGZZMYCAreaObj(m_doc, CurEle, xVal, yVal, operValue, countMYC)

                ' The line form of the outline is what the pole helpers below use to measure
                ' overlaps.
                Dim YLine As Collection = BaseGraphy.TransAreaobjToLineObj(geoExtrusion_New)

                colMYC = Nothing
                subInterMCDArea = 0
                subInterLJYArea = 0
                ' First wall pass: canopy parts, plain walls, YZQ and YZB overlaps; the return
                ' value is the plain-wall deduction, and the other categories come through the
                ' sub* arguments.
                Dim subPoleInterWall As Double = GetPoleModuleOverWallArea(CurEle, geoExtrusion_New, YLine, yInter.colInterYZZ, yInter.colInterYZL, yInter.colInterTWall, Nothing, Nothing, False, True, Nothing, cgHeightIsReal, CGCondition, colMYC, subYZQForCeiling,
                                                                         subMTJForCeiling, subInterMCDArea, subInterLJYArea, colGZZINDednAllArea, subDLJCForCeiling, yInter.colInterYZQ, subJCLForCeiling, yInter.colInterYZB, subJSJForCeiling)


                colMYC1 = New List(Of OverObjClass)
                If Not colMYC Is Nothing AndAlso colMYC.Count > 0 Then
                    colMYC1.AddRange(colMYC)
                End If
                ' These four totals are set to 0 so that they hold only what the girder/board pass
                ' below reports.
                subInterZDArea = 0
                subInterTWallArea = 0
                subInterJCLArea = 0
                subInterZMArea = 0


                ' Unlike the boundary version, this pass also receives operValue, so the overlap
                ' is measured against the widened outline.
                GetPoleModuleOverGirderAndBoardArea(CurEle, YLine, 0, yInter.colInterBoard, colCGHeightOutRule, yInter.listInterRFQGirder, colPole,
                                                  operValue, yInter.colInterStairsLanding, True, True, cgHeightIsReal, CGCondition, colMYC, Nothing,
                                                  colMYC1, subInterGirderArea_QWall, subInterFLoorArea_QWall, subInterZMArea, subInterZDArea, subInterTWallArea, Nothing, subInterJCLArea, colGZZINDednAllArea)


                '在抹底线柱子不减去墙面

                Dim subInterMCDArea_QWall As Double = GetPoleModuleOverWallArea(CurEle, geoExtrusion_New, YLine, Nothing, Nothing, yInter.colinterQwall, Nothing, yInter.colInterMCD, True, True, colMYC1, cgHeightIsReal, CGCondition, Nothing, Nothing, Nothing,
                                                                          subInterMCDArea, subInterLJYArea, colGZZINDednAllArea, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Same rule gate as in the boundary path: MCD and LJY areas count only when their
                ' rule was present.
                If isSubMCD = False Then
                    subInterMCDArea = 0
                End If
                If isSubLJY = False Then
                    subInterLJYArea = 0
                End If

                calcResult.formula = "(" & CTDbl(xVal / 1000) & "*" & CTDbl(yVal / 1000) & "*2+" & CTDbl(operValue / 1000) & "*" & countMYC & ")*" &
                    "(" & CTDbl((upheight - zcDownHeight) / 1000) & "-" & CTDbl(CGCondition / 1000) & ")-" & CTDbl(subYZQForCeiling / 1000 / 1000) & "雨篷-" &
                        CTDbl(subMTJForCeiling / 1000 / 1000) & "门头窗间墙-" & CTDbl(subDLJCForCeiling / 1000 / 1000) & "洞梁/门头-" & CTDbl(subJSJForCeiling / 1000 / 1000) &
                        "结实块-" & CTDbl(subJCLForCeiling / 1000 / 1000) & "角钢梁-" & CTDbl(subPoleInterWall / 1000 / 1000) & "弯梁及连梁-" & CTDbl(subInterMCDArea_QWall / 1000 / 1000) & "手肩砼-" &
                                CTDbl(subInterFLoorArea_QWall / 1000 / 1000) & "砼梁-" & CTDbl(subInterZMArea / 1000 / 1000) & "柱子-" & CTDbl(subInterTWallArea / 1000 / 1000) &
                        "板-" & CTDbl(subInterGirderArea_QWall / 1000 / 1000) & "梯段-" & CTDbl(subInterJCLArea / 1000 / 1000) & "木穿洞-" & CTDbl(subInterZDArea / 1000 / 1000) & "铝膜窗-" &
                        CTDbl(subInterLJYArea / 1000 / 1000) & "砌体墙-" & CTDbl(subInterMCDArea / 1000 / 1000)


                ' Perimeter times over-height, minus deductions, in mm² and then m². Example: xVal
                ' 400 and yVal 600 give 2000; operValue 100 with countMYC 2 adds 200, for 2200.
                ' upheight − zcDownHeight = 4000 minus cgConditionValue 3600 leaves 400. 2200 ×
                ' 400 = 880 000 mm², which is 0.88 m² before deductions.
                calcResult.result = (((xVal + yVal) * 2 + operValue * countMYC) * ((upheight - zcDownHeight) - cgConditionValue) -
                    subYZQForCeiling - subMTJForCeiling - subDLJCForCeiling - subJSJForCeiling - subJCLForCeiling - subPoleInterWall - subInterMCDArea_QWall - subInterFLoorArea_QWall - subInterTWallArea - _
                         subInterGirderArea_QWall - subInterJCLArea - subInterZDArea - subInterLJYArea + subInterMCDArea - subInterZMArea) / 1000 / 1000

                ' Same multiplier step as the other paths; when upCgCount is still 0 the product
                ' is 0 and the next check clears it.
                If CGSplitMethod.mode = "上下同时抹灰" Then
                    calcResult.formula = "(" & calcResult.formula & ")*" & upCgCount
                    calcResult.result *= upCgCount
                End If
                If calcResult.result <= 0 Then
                    calcResult.formula = ""
                    calcResult.result = 0
                    calcResult.remark = ""
                End If
                ' Called only after the result is final, so the check sees the multiplied or
                ' cleared values together with the accumulated deduction details.
                GetDedectionsCheckContent(CurEle, colGZZINDednAllArea, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
                Return
            End If
        End If
    End Sub

End Class
