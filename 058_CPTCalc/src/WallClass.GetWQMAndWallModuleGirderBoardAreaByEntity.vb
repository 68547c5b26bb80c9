' Accumulates per-category areas of components that meet a wall, measured along the wall's
' side-line block and limited to the wall's absolute elevation span. Both public methods follow
' the same path: they read the span with GetWallAbsoluteUDHeight and build junction line
' parameters from the crossing collections. They then group those with
' OrderAreaGraphysByElevation1, merge each group with GetOrderObjParamWithoutRepeat, and add
' CalcLen times the factor from BaseGraphy.IsCross to the ByRef total chosen by class name or
' priority. A second pass over the wall's own area lines subtracts gypsum board ("墙_石膏板") amounts
' from boardArea. Element IDs are stored by string key in col3DCheckId or colGirder3DCheckId so
' each is recorded once, while GetGirderLen sums pole length along one curve the same way without
' elevations.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Func.ArrayExpand
Imports CadLib
Imports CptLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    '* 获取墙及周边线段构件面积  ----by 2018-5-10
    '* 12-17号宏中使用该功能 \增加其他相切构件 2012.5.15
    'wqm 为未墙抹灰
    'wqm 面积 钢筋网计算 2019.5.17
    Public Sub GetWQMAreaBoardAreaByEntity(ByVal wall As Autodesk.Revit.DB.Element, ByVal wallSideLineObj As CadLib.GraphicsBlock, ByVal xs As Double, ByVal colCrossPole As Collection, _
                                ByVal colCrossWall As Collection, ByVal colCrossWQM As Collection, ByVal colCrossFloor As Collection, ByVal colCrossLB As Collection, ByRef wallpoleLineParam As List(Of Integer), _
                                ByRef WallArea As Double, ByRef PoleArea As Double, ByRef wqmArea As Double, ByRef boardArea As Double, ByRef LBArea As Double, ByRef col3DCheckId As Collection, ByRef colGirder3DCheckId As Collection)
        ' sHeight and eHeight start at zero and are filled from the wall by
        ' GetWallAbsoluteUDHeight; every IsCross test below compares a component's up and down
        ' heights against this pair.
        Dim sHeight As Double
        Dim eHeight As Double
        sHeight = 0
        eHeight = 0
        ' Work runs only when at least one of the five crossing collections holds items; otherwise
        ' the method returns with every ByRef total untouched, and since all updates below are +=
        ' or -=, callers must set the totals to their starting values beforehand.
        If (colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count <> 0) OrElse (colCrossPole IsNot Nothing AndAlso colCrossPole.Count <> 0) OrElse (colCrossWall IsNot Nothing AndAlso colCrossWall.Count <> 0) OrElse (colCrossLB IsNot Nothing AndAlso colCrossLB.Count <> 0) OrElse (colCrossWQM IsNot Nothing AndAlso colCrossWQM.Count <> 0) Then '“地面”,“顶面”

            '前置条件：与墙相关的数据绑定完毕，墙中-->构件截面相交的处理完毕（floor、wall、pole） 
            'step 1 : 获取墙相关的标高数据，求出墙下表面的起始标高和墙的结束标高，在这个高度区间内，以墙体为计算单位，标记区分的墙体计算单位
            '最上面的构件标高 至 墙的下表面标高
            'step 2 : 如何进行相关标高的课件处理，标高区间 、宽度区间，多重标记 2012.1.13
            '获取指定对象的标高值
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, sHeight, eHeight)


            '求墙自身的边线线段（在当前的标高范围以内[计算范围内]）
            '当墙（梁，板，构件体）得到了标高进行处理的时候，构件的标高覆盖的时候，得到构件的标高覆盖范围值

            Dim colWallAreaLineParam As Collection = Nothing
            '墙体范围内的所有线段集合[CurveArray]
            Dim junctionCurveParamArray As Collection
            ' GetLineGraphy returns the junction line parameters for the crossing components and,
            ' through its last ByRef argument, fills colWallAreaLineParam with the wall's own area
            ' lines, which the second pass below depends on.
            junctionCurveParamArray = GetLineGraphy(wall, xs, wallSideLineObj, wallpoleLineParam, colCrossPole, colCrossWall, colCrossWQM, colCrossFloor, colCrossLB, colWallAreaLineParam) '-[WallAreaLine]
            '得到分类线段的标高数据信息

            Dim assistArray As Collection = OrderAreaGraphysByElevation1(junctionCurveParamArray)
            '计算区域范围的构件面积信息
            If assistArray IsNot Nothing Then
                ' Each item of assistArray is itself a Collection, one group per elevation class
                ' from OrderAreaGraphysByElevation1; empty groups are skipped before merging.
                For Each GroupParamArray As Collection In assistArray
                    If GroupParamArray.Count <> 0 Then
                        Dim areaValueArray As Collection = Nothing
                        '分类计算，得到构件的面积
                        GetOrderObjParamWithoutRepeat(wallSideLineObj, GroupParamArray, areaValueArray)
                        If areaValueArray IsNot Nothing AndAlso areaValueArray.Count > 0 Then
                            For Each areaObjBlock As OverObjClass In areaValueArray
                                ' Entries with id 0 have no element behind them and are left out
                                ' of every total.
                                If areaObjBlock.id <> 0 Then
                                    '构件ID
                                    Dim elem As Autodesk.Revit.DB.Element = PubModule.m_doc.GetElement(New ElementId(areaObjBlock.id))
                                    '获得构件类型名称
                                    Dim floorClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, PubModule.m_doc)
                                    'ex1 与墙相关的构件  2012.5.8
                                    ' ---------2012.1.13 说明：X构件的截面与墙相关（多次相交的交线面），  求得交刺部分
                                    Dim objPly As Integer = 0
                                    ' IsCross decides whether the entry's heights cross the wall
                                    ' span and fills objPly; only crossing entries count, each
                                    ' adding CalcLen * objPly to one total chosen by the name from
                                    ' GetComponentClassName. A name outside the listed strings
                                    ' adds nothing.
                                    If BaseGraphy.IsCross(sHeight, eHeight, areaObjBlock.upHeight, areaObjBlock.downHeight, objPly) Then

                                        ' "墙未墙抹灰" goes to wqmArea, the four column names to
                                        ' PoleArea, "阳角线" to LBArea and the six wall-material
                                        ' names to WallArea; only the gypsum board branch also
                                        ' records the element ID.
                                        If floorClassName = "墙未墙抹灰" Then
                                            wqmArea += areaObjBlock.obj.CalcLen * objPly
                                        ElseIf floorClassName = "墙_砖柱" OrElse floorClassName = "墙_加气块" OrElse floorClassName = "墙_其他柱" OrElse floorClassName = "墙_钢筋混凝土柱" Then
                                            PoleArea += areaObjBlock.obj.CalcLen * objPly
                                        ElseIf floorClassName = "阳角线" Then
                                            LBArea += areaObjBlock.obj.CalcLen * objPly
                                        ElseIf floorClassName = "墙_普通砖" OrElse floorClassName = "墙_小砌块" OrElse floorClassName = "墙_VC板(实心板)" OrElse floorClassName = "墙_VC板(空心板)" OrElse floorClassName = "墙_GRC板" OrElse floorClassName = "墙_蒸加气板" Then
                                            WallArea += areaObjBlock.obj.CalcLen * objPly
                                        ElseIf floorClassName = "墙_石膏板" Then


                                            ' For gypsum boards the entry's own height range
                                            ' decides the factor: when up and down heights differ
                                            ' by more than 1000 (for example 3000 and 0), objPly
                                            ' is replaced by the ply of the board's type from
                                            ' GetBoardPlyByType; with a difference of 800 the
                                            ' IsCross value is kept.
                                            Dim hightH As Double = areaObjBlock.upHeight - areaObjBlock.downHeight
                                            If Math.Abs(hightH) > 1000 Then
                                                objPly = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(areaObjBlock.id)))
                                            End If
                                            boardArea += areaObjBlock.obj.CalcLen * objPly
                                            ' Collection.Add throws on a duplicate key, so the ID
                                            ' string is checked first; a board met in several
                                            ' groups is recorded once while its area is still
                                            ' added each time it appears.
                                            If Not col3DCheckId.Contains(areaObjBlock.id.ToString) Then
                                                col3DCheckId.Add(areaObjBlock.id, areaObjBlock.id.ToString, Nothing, Nothing)
                                            End If
                                        End If

                                    End If
                                End If


                            Next
                        End If
                    End If

                Next
            End If
            '得到线型线段参数集合
            Dim junctionCurveParamArrayElevationTwo As Collection
            ' The wall's own area lines are grouped the same way, but here only gypsum board
            ' entries are used and their amount is taken off boardArea; the If guards against a
            ' Nothing result.
            junctionCurveParamArrayElevationTwo = OrderAreaGraphysByElevation1(colWallAreaLineParam) '墙体线段分类
            If junctionCurveParamArrayElevationTwo IsNot Nothing Then
                For Each GroupParamArray As Collection In junctionCurveParamArrayElevationTwo

                    If GroupParamArray.Count <> 0 Then


                        Dim areaValueArray As Collection = Nothing
                        GetOrderObjParamWithoutRepeat(wallSideLineObj, GroupParamArray, areaValueArray) '得到线型面积的线型
                        If areaValueArray IsNot Nothing AndAlso areaValueArray.Count > 0 Then
                            For Each areaObjBlock As OverObjClass In areaValueArray
                                If areaObjBlock.id <> 0 Then

                                    Dim elem As Autodesk.Revit.DB.Element = PubModule.m_doc.GetElement(New ElementId(areaObjBlock.id))
                                    Dim floorClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, PubModule.m_doc)
                                    'ex1 与墙相关的构件  2012.5.8
                                    Dim objPly As Integer = 0
                                    ' The same wall span is tested, so a board entry whose heights
                                    ' fall outside it is not subtracted.
                                    If BaseGraphy.IsCross(sHeight, eHeight, areaObjBlock.upHeight, areaObjBlock.downHeight, objPly) Then
                                        If floorClassName = "墙_石膏板" Then
                                            Dim hightH As Double = areaObjBlock.upHeight - areaObjBlock.downHeight
                                            If Math.Abs(hightH) > 1000 Then
                                                objPly = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(areaObjBlock.id)))
                                            End If
                                            ' Same ply rule as the first pass; for example CalcLen
                                            ' 2000 with objPly 100 removes 200000 from boardArea.
                                            boardArea -= areaObjBlock.obj.CalcLen * objPly

                                        End If
                                    End If

                                End If
                            Next
                        End If

                    End If

                Next
            End If

        End If

    End Sub

    '获得梁与杆件的长度
    Private Sub GetGirderLen(ByVal elem As Autodesk.Revit.DB.Element, ByVal curve As Autodesk.Revit.DB.Curve, _
                           ByVal colCrossPole As Collection, ByRef PoleLen As Double, ByRef col3DCheckId As Collection)


        '交线的参数集合
        Dim junctionCurveParamArray As List(Of BaseGraphy.LineOverLineInfo3D) = New List(Of BaseGraphy.LineOverLineInfo3D)

        '绑定交线属性参数
        '边线范围内的与边线相交的其他构件，如柱，墙，板，杆件，窗帘，梁等

        GetLineParam(curve, 1, colCrossPole, junctionCurveParamArray)


        '求线段遮挡状态，即重置线段编号，所属实体编号，优先级
        '排除重复的交线参数
        Dim GroupParamArray As List(Of BaseGraphy.LineOverLineInfo3D) = Nothing
        ' GetLineParam has filled junctionCurveParamArray with the lines of crossing poles found
        ' along curve, and this overload merges them into GroupParamArray with no elevation
        ' grouping, unlike the wall methods.
        GetOrderObjParamWithoutRepeat(curve, junctionCurveParamArray, GroupParamArray) '线段合并（不考虑标高）

        If GroupParamArray IsNot Nothing AndAlso GroupParamArray.Count > 0 Then
            For Each areaObjBlock As BaseGraphy.LineOverLineInfo3D In GroupParamArray
                ' Only entries with priority 1 add to PoleLen; other priorities still reach the ID
                ' recording below.
                Select Case areaObjBlock.priority

                    ' Curve.Length is in Revit's internal feet, so multiplying by 0.3048 gives
                    ' metres; a 10-foot curve adds 3.048.
                    Case 1
                        '杆件的长度
                        PoleLen += areaObjBlock.curve.Length * 0.3048
                End Select
                ' Every merged entry's element ID is recorded whatever its priority, keyed by its
                ' string form so a repeated ID is skipped instead of making Collection.Add throw.
                If Not col3DCheckId.Contains(areaObjBlock.elem.Id.IntegerValue.ToString) Then
                    col3DCheckId.Add(areaObjBlock.elem.Id.IntegerValue, areaObjBlock.elem.Id.IntegerValue.ToString, Nothing, Nothing)
                End If
            Next
        End If
    End Sub

    '根据标高优先级，构件线段相交，汇总计算区域求构件面积，分类继续处理 过滤处理  ---by 2018-5-10   
    Public Function GetWallModuleGirderBoardAreaByEntity(ByVal wall As Autodesk.Revit.DB.Element, _
                                        ByVal isDedParallel1 As Boolean, _
                                        ByVal isDedParallel2 As Boolean, _
                                        ByVal isDedParallel3 As Boolean, _
                                        ByVal isDedUnparallel As Boolean, _
                                        ByVal isUltra As Boolean, _
                                        ByVal ultraCondition As Double, _
                                        ByVal wallSideLineObj As CadLib.GraphicsBlock, _
                                        ByVal xs As Double, _
            ByVal colCrossTWall As Collection, ByVal colCrossYZL As Collection, ByVal colCrossPole As Collection, ByVal colCrossMCD As Collection, ByVal colCrossRFQPole As List(Of PoleInfo), ByVal colCrossHJD As Collection, ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As List(Of GirderInfo), _
                                            ByVal colCrossFloor As Collection, _
            ByVal colCrossStairs As Collection, _
            ByVal colYXParam As Collection, _
            ByVal colLJYParam As Collection, _
                                            ByVal poleWallGirderLineParam As Collection, ByRef wallArea As Double, ByRef yzlArea As Double, ByRef poleArea As Double, ByRef rfqPoleArea As Double, ByRef hjdArea As Double, ByRef girderArea As Double, ByRef verticalGirderArea As Double, ByRef rfqGirderArea As Double, ByRef rfqverticalGirderArea As Double, ByRef boardArea As Double, ByRef stairsArea As Double, ByRef yxArea As Double, ByRef ljyArea As Double, ByRef col3DCheckId As Collection, ByRef colGirder3DCheckId As Collection, ByRef yzqarea As Double, ByVal colCrossYZQ As Collection, ByRef yzbArea As Double, ByVal colCrossYZB As Collection, ByRef yzneqArea As Double, ByRef yzzArea As Double, ByVal colCrossYZZ As Collection) As Collection

        ' Returns Nothing with no ByRef total touched when every collection in this test is
        ' Nothing or empty; colCrossMCD and poleWallGirderLineParam are not part of the test.
        If (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colYXParam Is Nothing OrElse colYXParam.Count = 0) AndAlso (colLJYParam Is Nothing OrElse colLJYParam.Count = 0) AndAlso (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) AndAlso (colCrossStairs Is Nothing OrElse colCrossStairs.Count = 0) AndAlso (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) AndAlso (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso (colCrossRFQPole Is Nothing OrElse colCrossRFQPole.Count = 0) AndAlso (colCrossHJD Is Nothing OrElse colCrossHJD.Count = 0) AndAlso (colCrossTWall Is Nothing OrElse colCrossTWall.Count = 0) AndAlso (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) AndAlso (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) Then
            Dim _arrayObj As Collection = Nothing
            Return _arrayObj '不在计算范围以内的构件

        End If
        ' As in GetWQMAreaBoardAreaByEntity, both heights start at zero and are filled from the
        ' wall before any entry is tested.
        Dim sHeight As Double
        Dim eHeight As Double
        sHeight = 0
        eHeight = 0
        '获取指定对象的标高值
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, sHeight, eHeight)
        ' With isUltra set, the method returns Nothing unless sHeight exceeds eHeight +
        ' ultraCondition, and otherwise moves eHeight by ultraCondition. Example: sHeight 3000,
        ' eHeight 0, ultraCondition 1000 leaves a span of 1000 to 3000; ultraCondition 3600
        ' returns Nothing.
        If isUltra Then
            If sHeight <= eHeight + ultraCondition Then
                Return Nothing
            End If
            eHeight += ultraCondition
        End If


        '求墙自身的边线线段（在当前的标高范围以内[计算范围内]）
        '当墙（梁，板，构件体）得到了标高进行处理的时候，构件的标高覆盖的时候，得到构件的标高覆盖范围值

        Dim colWallAreaLineParam As Collection = Nothing
        '墙体范围内的所有线段集合[CurveArray]
        Dim junctionCurveParamArray As Collection
        ' GetLevelLineGraphy takes the four deduction flags and all crossing collections, returns
        ' the junction line parameters and fills colWallAreaLineParam with the wall's own area
        ' lines; the returned collection is also this function's result.
        junctionCurveParamArray = GetLevelLineGraphy(wall, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, xs, wallSideLineObj, poleWallGirderLineParam, colCrossYZL, colCrossPole, colCrossMCD, colCrossRFQPole, colCrossHJD, colCrossTWall, colCrossGirder, colCrossRFQGirder, colCrossFloor, colCrossStairs, colYXParam, colLJYParam, colWallAreaLineParam, colCrossYZQ, colCrossYZB, colCrossYZZ) '-[WallAreaLine]
        '得到分类线段的标高数据信息，


        Dim assistArray As Collection = OrderAreaGraphysByElevation1(junctionCurveParamArray)
        '计算区域范围的构件面积信息
        If assistArray IsNot Nothing Then
            ' Same grouping and merge as the first method: each group becomes OverObjClass entries
            ' whose CalcLen * objPly feeds exactly one total or none.
            For Each GroupParamArray As Collection In assistArray
                If GroupParamArray.Count <> 0 Then
                    Dim areaValueArray As Collection = Nothing
                    '分类计算，得到构件的面积
                    GetOrderObjParamWithoutRepeat(wallSideLineObj, GroupParamArray, areaValueArray)
                    If areaValueArray IsNot Nothing AndAlso areaValueArray.Count > 0 Then
                        For Each areaObjBlock As OverObjClass In areaValueArray
                            If areaObjBlock.id <> 0 Then
                                '构件ID
                                Dim elem As Autodesk.Revit.DB.Element = PubModule.m_doc.GetElement(New ElementId(areaObjBlock.id))
                                '获得构件类型名称
                                Dim floorClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, PubModule.m_doc)
                                'ex1 与墙相关的构件  2012.5.8
                                ' ---------2012.1.13 说明：X构件的截面与墙相关（多次相交的交线面），  求得交刺部分
                                Dim objPly As Integer = 0
                                ' The branches are tested in order and the first match wins, so an
                                ' element that is a StairsLanding goes to stairsArea before its
                                ' class name is compared.
                                If BaseGraphy.IsCross(sHeight, eHeight, areaObjBlock.upHeight, areaObjBlock.downHeight, objPly) Then

                                    If TypeOf elem Is StairsLanding Then
                                        stairsArea += areaObjBlock.obj.CalcLen * objPly

                                    ElseIf floorClassName = "墙_砖柱" OrElse floorClassName = "墙_加气块" OrElse floorClassName = "墙_其他柱" OrElse floorClassName = "墙_钢筋混凝土柱" Then
                                        poleArea += areaObjBlock.obj.CalcLen * objPly


                                    ElseIf floorClassName = "后建洞" Then

                                        hjdArea += areaObjBlock.obj.CalcLen * objPly


                                    ElseIf floorClassName = "墙_普通砖" OrElse floorClassName = "墙_小砌块" Then
                                        '上表面--起始能高
                                        wallArea += areaObjBlock.obj.CalcLen * objPly

                                    ElseIf floorClassName = "墙_石膏板" Then


                                        ' Same ply rule as in GetWQMAreaBoardAreaByEntity: a
                                        ' height difference above 1000 takes the board type's ply
                                        ' in place of the IsCross factor.
                                        Dim hightH As Double = areaObjBlock.upHeight - areaObjBlock.downHeight
                                        If Math.Abs(hightH) > 1000 Then
                                            objPly = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(areaObjBlock.id)))
                                        End If
                                        boardArea += areaObjBlock.obj.CalcLen * objPly
                                        If Not col3DCheckId.Contains(areaObjBlock.id.ToString) Then
                                            col3DCheckId.Add(areaObjBlock.id, areaObjBlock.id.ToString, Nothing, Nothing)
                                        End If
                                    ElseIf floorClassName = "墙_连梁" OrElse floorClassName = "墙_圈梁" OrElse floorClassName = "墙_水平现浇梁" OrElse floorClassName = "墙_压顶梁" Then

                                        ' For the four beam names, priority 8 goes to girderArea
                                        ' and any other priority to verticalGirderArea; their IDs
                                        ' go to colGirder3DCheckId rather than col3DCheckId.
                                        If areaObjBlock.priority = 8 Then
                                            girderArea += areaObjBlock.obj.CalcLen * objPly
                                        Else
                                            verticalGirderArea += areaObjBlock.obj.CalcLen * objPly
                                        End If
                                        If Not colGirder3DCheckId.Contains(areaObjBlock.id.ToString) Then
                                            colGirder3DCheckId.Add(areaObjBlock.id, areaObjBlock.id.ToString, Nothing, Nothing)
                                        End If
                                    ElseIf floorClassName = "墙_圈梁(正偏)" Then
                                        ' "墙_圈梁(正偏)" and "顶面铝卷圆" each feed their own total and
                                        ' record the element ID in col3DCheckId.
                                        yxArea += areaObjBlock.obj.CalcLen * objPly
                                        If Not col3DCheckId.Contains(areaObjBlock.id.ToString) Then
                                            col3DCheckId.Add(areaObjBlock.id, areaObjBlock.id.ToString, Nothing, Nothing)
                                        End If
                                    ElseIf floorClassName = "顶面铝卷圆" Then
                                        ljyArea += areaObjBlock.obj.CalcLen * objPly
                                        If Not col3DCheckId.Contains(areaObjBlock.id.ToString) Then
                                            col3DCheckId.Add(areaObjBlock.id, areaObjBlock.id.ToString, Nothing, Nothing)
                                        End If
                                    Else

                                        '烟道面积
                                        If areaObjBlock.priority = 2 Then
                                            ' Names not matched above are split by priority:
                                            ' priority 2 picks one of five flue totals by exact
                                            ' name and ignores any other name, 5 goes to
                                            ' rfqPoleArea, 10 and 11 go to rfqGirderArea and
                                            ' rfqverticalGirderArea with the ID recorded, and
                                            ' other priorities add nothing.
                                            If floorClassName = "墙_烟道" Then
                                                yzlArea += areaObjBlock.obj.CalcLen * objPly
                                            ElseIf floorClassName = "墙_圆烟道" OrElse floorClassName = "墙_三面包圆烟道" Then
                                                yzqarea += areaObjBlock.obj.CalcLen * objPly
                                            ElseIf floorClassName = "墙_半包圆烟道" Then
                                                yzbArea += areaObjBlock.obj.CalcLen * objPly
                                            ElseIf floorClassName = "墙_不等宽烟道" Then
                                                yzneqArea += areaObjBlock.obj.CalcLen * objPly
                                            ElseIf floorClassName = "墙_烟道(组合式)" Then
                                                yzzArea += areaObjBlock.obj.CalcLen * objPly
                                            End If
                                        ElseIf areaObjBlock.priority = 5 Then
                                            ' Priority 5 entries add area without recording any
                                            ' ID, unlike priorities 10 and 11.
                                            rfqPoleArea += areaObjBlock.obj.CalcLen * objPly
                                        ElseIf areaObjBlock.priority = 10 Then
                                            rfqGirderArea += areaObjBlock.obj.CalcLen * objPly
                                            If Not col3DCheckId.Contains(areaObjBlock.id.ToString) Then
                                                col3DCheckId.Add(areaObjBlock.id, areaObjBlock.id.ToString, Nothing, Nothing)
                                            End If
                                        ElseIf areaObjBlock.priority = 11 Then
                                            rfqverticalGirderArea += areaObjBlock.obj.CalcLen * objPly
                                            If Not col3DCheckId.Contains(areaObjBlock.id.ToString) Then
                                                col3DCheckId.Add(areaObjBlock.id, areaObjBlock.id.ToString, Nothing, Nothing)
                                            End If
                                        End If

                                    End If

                                End If
                            End If


                        Next


                    End If
                End If

            Next
        End If
        '得到线型线段参数集合
        Dim junctionCurveParamArrayElevationTwo As Collection
        ' The wall's own area lines are regrouped, and only gypsum board entries are used,
        ' subtracting their CalcLen * objPly from boardArea; no other total changes in this pass.
        junctionCurveParamArrayElevationTwo = OrderAreaGraphysByElevation1(colWallAreaLineParam) '墙体线段分类
        If junctionCurveParamArrayElevationTwo IsNot Nothing Then
            For Each GroupParamArray As Collection In junctionCurveParamArrayElevationTwo

                If GroupParamArray.Count <> 0 Then


                    Dim areaValueArray As Collection = Nothing
                    GetOrderObjParamWithoutRepeat(wallSideLineObj, GroupParamArray, areaValueArray) '得到线型面积的线型
                    If areaValueArray IsNot Nothing AndAlso areaValueArray.Count > 0 Then
                        For Each areaObjBlock As OverObjClass In areaValueArray
                            If areaObjBlock.id <> 0 Then

                                Dim elem As Autodesk.Revit.DB.Element = PubModule.m_doc.GetElement(New ElementId(areaObjBlock.id))
                                Dim floorClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, PubModule.m_doc)
                                'ex1 与墙相关的构件  2012.5.8
                                Dim objPly As Integer = 0
                                ' The span tested here includes any isUltra shift made above, so
                                ' only board length inside the narrowed range is subtracted.
                                If BaseGraphy.IsCross(sHeight, eHeight, areaObjBlock.upHeight, areaObjBlock.downHeight, objPly) Then
                                    If floorClassName = "墙_石膏板" Then
                                        Dim hightH As Double = areaObjBlock.upHeight - areaObjBlock.downHeight
                                        If Math.Abs(hightH) > 1000 Then
                                            objPly = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(areaObjBlock.id)))
                                        End If
                                        ' After this pass the method returns the ungrouped
                                        ' junctionCurveParamArray from GetLevelLineGraphy, not the
                                        ' grouped or merged entries used for the totals.
                                        boardArea -= areaObjBlock.obj.CalcLen * objPly

                                    End If
                                End If

                            End If
                        Next
                    End If

                End If

            Next
        End If


        '返回所有构件的集合
        Return junctionCurveParamArray


    End Function
End Class
