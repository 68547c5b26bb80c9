' Measures how much of a pole's outline overlaps crossing wall-side components within the pole's
' height band, and splits the result into per-category totals. The pole's area graphics are broken
' into line graphics. For each one, crossing components are fetched, grouped by elevation, packed
' into flat quadruples and handed to GetOrderObjParamWithoutRepeat, whose output is read back four
' items at a time. Each kept segment whose height range passes IsCross adds its length times the
' cross multiplier to a bucket chosen by the component's class name. A second pass over the MCD
' components, given the ids the wall pass already recorded for that line, feeds windowSideArea.
Imports Autodesk.Revit.DB
Imports CadLib.CADCommon
Imports CadLib.CADOperate
Imports CadLib.Geometry
Imports CadLib.Layer
Imports Cpt
Imports GarbeNo.EWCommonUtil
Imports GarbeNo.LineMapArea
Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' col3DCheckId must be non-Nothing, because Contains is called on it without a check. The
    ''' ByRef area totals are only ever added to, so a caller that wants per-pole figures must zero
    ''' them first. wallLineParam is created when Nothing and then passed on to
    ''' GetLevelLineGraphyWithWall.
    ''' </summary>
    Private Function GetPoleModuleOverWallArea(pole As Element, colCrossYZZ As Collection, colCrossYZL As Collection, colCrossWall As Collection, colCrossQFG As Collection, colCrossMCD As Collection, isQWall As Boolean, isCalcEdgeOverlay As Boolean, wallGirderBoardLineParam As List(Of CptLib.OverObjClass), isUltra As Boolean, ultraCondition As Double, ByRef wallLineParam As List(Of CptLib.OverObjClass), ByRef yzzArea As Double, ByRef yzlArea As Double, ByRef windowSideArea As Double, ByRef col3DCheckId As Collection, ByRef yzqarea As Double, colCrossYZQ As Collection, ByRef yzbArea As Double, colCrossYZB As Collection, ByRef yzneqArea As Double, ByRef MCDArea As Double) As Double
        ' Exits with zero when every crossing collection is missing or empty. colCrossQFG is not
        ' part of this test, so QFG crossings alone never lead to any work.
        If (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) AndAlso (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0) AndAlso (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) AndAlso (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) AndAlso (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) Then
            Return 0.0
        End If
        Dim totalArea As Double = 0.0
        Dim lowHeight As New Integer
        Dim topHeight As New Integer
        ' lowHeight and topHeight start at zero and are filled ByRef. They form the height band
        ' that is later passed to IsCross for every segment.
        ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, pole, lowHeight, topHeight)
        ' In ultra mode the band is narrowed by ultraCondition. With lowHeight 3000, topHeight
        ' 2800 and ultraCondition 150, 3000 is above 2950, so topHeight becomes 2950; with
        ' ultraCondition 200 or more, 3000 <= 3000 holds and the pole contributes nothing. The sum
        ' is stored back into an Integer, so a fractional ultraCondition is rounded.
        If isUltra Then
            If lowHeight <= topHeight + ultraCondition Then
                Return 0.0
            Else
                topHeight = topHeight + ultraCondition
            End If
        End If
        If wallLineParam Is Nothing Then wallLineParam = New List(Of CptLib.OverObjClass)()
        ' These three collections are name lists of component classes, passed unchanged to every
        ' GetOrderObjParamWithoutRepeat call. Each name is its own key, so adding the same name
        ' twice would throw.
        Dim gblColSequence As New Collection
        gblColSequence.Add(ComponentModelType.雨水管41_檐沟内侧面.ToString, ComponentModelType.雨水管41_檐沟内侧面.ToString)
        gblColSequence.Add(ComponentModelType.雨水管41_檐沟外侧面.ToString, ComponentModelType.雨水管41_檐沟外侧面.ToString)
        gblColSequence.Add(ComponentModelType.雨水管41_檐沟顶面.ToString, ComponentModelType.雨水管41_檐沟顶面.ToString)
        gblColSequence.Add(ComponentModelType.雨水管41_女儿墙压顶.ToString, ComponentModelType.雨水管41_女儿墙压顶.ToString)
        gblColSequence.Add(ComponentModelType.雨水管41_保温层.ToString, ComponentModelType.雨水管41_保温层.ToString)
        gblColSequence.Add(ComponentModelType.雨水管41_女儿墙内侧面.ToString, ComponentModelType.雨水管41_女儿墙内侧面.ToString)
        Dim modelTypeSequence As New Collection
        modelTypeSequence.Add(ComponentModelType.外墙瓷砖材料外涂.ToString, ComponentModelType.外墙瓷砖材料外涂.ToString)
        modelTypeSequence.Add(ComponentModelType.外墙耐水腻子外涂.ToString, ComponentModelType.外墙耐水腻子外涂.ToString)
        Dim windowsSideTypeSequence As New Collection
        windowsSideTypeSequence.Add(ComponentModelType.窗套线_木.ToString, ComponentModelType.窗套线_木.ToString)
        windowsSideTypeSequence.Add(ComponentModelType.窗套线_金属.ToString, ComponentModelType.窗套线_金属.ToString)
        windowsSideTypeSequence.Add(ComponentModelType.窗套线_GRC.ToString, ComponentModelType.窗套线_GRC.ToString)
        windowsSideTypeSequence.Add(ComponentModelType.老虎窗窗套线.ToString, ComponentModelType.老虎窗窗套线.ToString)
        windowsSideTypeSequence.Add(ComponentModelType.橱窗窗套线.ToString, ComponentModelType.橱窗窗套线.ToString)
        windowsSideTypeSequence.Add(ComponentModelType.户窗窗套线.ToString, ComponentModelType.户窗窗套线.ToString)
        windowsSideTypeSequence.Add(ComponentModelType.窗上沿线脚.ToString, ComponentModelType.窗上沿线脚.ToString)
        windowsSideTypeSequence.Add(ComponentModelType.窗台1.ToString, ComponentModelType.窗台1.ToString)
        windowsSideTypeSequence.Add(ComponentModelType.老虎窗窗台.ToString, ComponentModelType.老虎窗窗台.ToString)
        windowsSideTypeSequence.Add(ComponentModelType.橱窗窗台.ToString, ComponentModelType.橱窗窗台.ToString)
        Dim poleLineGraphy As CadLib.GraphicsBlock = Nothing
        ' If the pole has no area graphics, or none survive conversion to line graphics, the
        ' function returns zero and no ByRef total is touched.
        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, pole, poleLineGraphy)
        If poleLineGraphy Is Nothing Then Return 0.0
        Dim lineRegionGraphyList As Collection = TransAreaobjToLineObj(poleLineGraphy)
        If lineRegionGraphyList Is Nothing OrElse lineRegionGraphyList.Count = 0 Then Return 0.0
        For Each linegraphy As CadLib.GraphicsBlock In lineRegionGraphyList
            ' For QWall poles, the QFG crossings are worked into wallGirderBoardLineParam before
            ' that list is passed on to GetLevelLineGraphyWithWall.
            If isQWall Then
                Call GetGZZOverQFGLineParam(pole, colCrossQFG, linegraphy, wallGirderBoardLineParam)
            End If
            Dim wallLeveLLineGraphyList As List(Of LevelLineGraphy) = GetLevelLineGraphyWithWall(pole, 1.0, linegraphy, wallGirderBoardLineParam, colCrossYZZ, colCrossYZL, colCrossYZQ, colCrossWall, isCalcEdgeOverlay, wallLineParam, colCrossYZB, colCrossMCD)
            ' Crossing components are grouped by elevation, and each group is flattened and
            ' processed on its own.
            Dim wallOrderLevelLinegraphList As List(Of List(Of LevelLineGraphy)) = OrderLineGraphysByElevation(wallLeveLLineGraphyList)
            ' Rebuilt for each line graphic, so the MCD pass below only receives ids that were hit
            ' on this same line.
            Dim AlreadyGen0Ids As New Collection
            If Not wallOrderLevelLinegraphList Is Nothing Then
                For Each list As List(Of LevelLineGraphy) In wallOrderLevelLinegraphList
                    If list.Count = 0 Then Continue For
                    ' Flattens the group into quadruples of line graphic, upheight, downheight and
                    ' element id. The loop below reads relAllwallLineParam with the same stride of
                    ' four.
                    Dim LineGraphySequence As New Collection
                    For Each item As LevelLineGraphy In list
                        LineGraphySequence.Add(item.lineGraphy)
                        LineGraphySequence.Add(item.upheight)
                        LineGraphySequence.Add(item.downheight)
                        LineGraphySequence.Add(item.elem.Id.IntegerValue)
                    Next
                    Dim relAllwallLineParam As Collection = Nothing
                    GetOrderObjParamWithoutRepeat(linegraphy, gblColSequence, modelTypeSequence, windowsSideTypeSequence, _
                                                  LineGraphySequence, relAllwallLineParam)
                    If relAllwallLineParam Is Nothing OrElse relAllwallLineParam.Count <= 0 Then Continue For
                    ' Collection indexing is one-based, so records start at i = 1, 5, 9. Each
                    ' record's fields are i (the line graphic), i+1 and i+2 (the heights given to
                    ' IsCross) and i+3 (the element id). An id of zero names no element and is
                    ' skipped.
                    For i As Integer = 1 To relAllwallLineParam.Count Step 4
                        If relAllwallLineParam(i + 3) = 0 Then Continue For
                        Dim CompName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(relAllwallLineParam(i + 3))), PubModule.m_doc)
                        Dim _isCross As Integer = 0
                        ' Only segments that IsCross accepts against the pole's band count. The
                        ' line graphic's length is scaled by the _isCross value that IsCross sets,
                        ' so a length of 1.5 with a multiplier of 2 would add 3.0.
                        If IsCross(lowHeight, topHeight, relAllwallLineParam(i + 1), relAllwallLineParam(i + 2), _isCross) Then
                            ' The gutter, parapet, insulation-layer and coating categories count
                            ' only when isQWall is False. The two keel insulation categories and
                            ' the six outer-insulation categories count either way. Coatings and
                            ' keel insulation both feed the returned totalArea, and names that
                            ' match no branch add nothing.
                            If CompName = ComponentModelType.雨水管41_檐沟内侧面.ToString AndAlso isQWall = False Then
                                yzzArea += CType(relAllwallLineParam(i), CadLib.GraphicsBlock).CalcLen() * _isCross
                            ElseIf CompName = ComponentModelType.雨水管41_檐沟外侧面.ToString AndAlso isQWall = False Then
                                yzlArea += CType(relAllwallLineParam(i), CadLib.GraphicsBlock).CalcLen() * _isCross
                            ElseIf (CompName = ComponentModelType.雨水管41_檐沟顶面.ToString OrElse CompName = ComponentModelType.雨水管41_女儿墙压顶.ToString) AndAlso isQWall = False Then
                                yzqarea += CType(relAllwallLineParam(i), CadLib.GraphicsBlock).CalcLen() * _isCross
                            ElseIf CompName = ComponentModelType.雨水管41_保温层.ToString AndAlso isQWall = False Then
                                yzbArea += CType(relAllwallLineParam(i), CadLib.GraphicsBlock).CalcLen() * _isCross
                            ElseIf CompName = ComponentModelType.雨水管41_女儿墙内侧面.ToString AndAlso isQWall = False Then
                                yzneqArea += CType(relAllwallLineParam(i), CadLib.GraphicsBlock).CalcLen() * _isCross
                            ElseIf (CompName = ComponentModelType.外墙瓷砖材料外涂.ToString OrElse CompName = ComponentModelType.外墙耐水腻子外涂.ToString) AndAlso isQWall = False Then
                                totalArea += CType(relAllwallLineParam(i), CadLib.GraphicsBlock).CalcLen() * _isCross
                            ElseIf CompName = ComponentModelType.外墙无机材料外保温层200_龙骨.ToString OrElse CompName = ComponentModelType.外墙无机材料外保温层300_龙骨.ToString Then
                                totalArea += CType(relAllwallLineParam(i), CadLib.GraphicsBlock).CalcLen() * _isCross
                            ElseIf CompName = ComponentModelType.外墙外保温檐口线.ToString OrElse CompName = ComponentModelType.外墙外保温左侧柱面.ToString OrElse CompName = ComponentModelType.外墙外保温右侧柱面.ToString OrElse CompName = ComponentModelType.外墙外保温底面.ToString OrElse CompName = ComponentModelType.外墙外保温侧面左.ToString OrElse CompName = ComponentModelType.外墙外保温侧面右.ToString Then
                                MCDArea += CType(relAllwallLineParam(i), CadLib.GraphicsBlock).CalcLen() * _isCross
                            End If
                            ' Ids are recorded for every accepted segment, even one whose category
                            ' matched no branch. The Contains test avoids the duplicate-key error
                            ' that Collection.Add would raise.
                            If AlreadyGen0Ids.Contains(relAllwallLineParam(i + 3).ToString) = False Then AlreadyGen0Ids.Add(relAllwallLineParam(i + 3), relAllwallLineParam(i + 3).ToString)
                            If col3DCheckId.Contains(relAllwallLineParam(i + 3).ToString) = False Then col3DCheckId.Add(relAllwallLineParam(i + 3), relAllwallLineParam(i + 3).ToString)
                        End If
                    Next
                Next
            End If
            ' Second pass for MCD crossings on the same line graphic. It is handed the ids that
            ' the wall pass recorded for this line.
            Dim MCDLineGraphyComponentList As List(Of LevelLineGraphy) = GetLevelLineGraphyWithMCD(pole, poleLineGraphy, linegraphy, wallGirderBoardLineParam, colCrossMCD, AlreadyGen0Ids)
            Dim MCDOrderLevelLinegraphList As List(Of List(Of LevelLineGraphy)) = OrderLineGraphysByElevation(MCDLineGraphyComponentList)
            If Not MCDOrderLevelLinegraphList Is Nothing Then
                For Each list As List(Of LevelLineGraphy) In MCDOrderLevelLinegraphList
                    If list.Count = 0 Then Continue For
                    Dim LineGraphySequence As New Collection
                    For Each item As LevelLineGraphy In list
                        LineGraphySequence.Add(item.lineGraphy)
                        LineGraphySequence.Add(item.upheight)
                        LineGraphySequence.Add(item.downheight)
                        LineGraphySequence.Add(item.elem.Id.IntegerValue)
                    Next
                    Dim relAllwallLineParam As Collection = Nothing
                    GetOrderObjParamWithoutRepeat(linegraphy, gblColSequence, modelTypeSequence, windowsSideTypeSequence, _
                                                  LineGraphySequence, relAllwallLineParam)
                    If relAllwallLineParam Is Nothing OrElse relAllwallLineParam.Count <= 0 Then Continue For
                    ' Uses the same four-item record layout as the wall pass, and skips zero ids
                    ' the same way.
                    For i As Integer = 1 To relAllwallLineParam.Count Step 4
                        If relAllwallLineParam(i + 3) = 0 Then Continue For
                        Dim CompName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(relAllwallLineParam(i + 3))), PubModule.m_doc)
                        ' Only the six outer-insulation categories are summed here, into
                        ' windowSideArea rather than MCDArea. Their ids go to col3DCheckId but not
                        ' to AlreadyGen0Ids.
                        If CompName = ComponentModelType.外墙外保温檐口线.ToString OrElse CompName = ComponentModelType.外墙外保温左侧柱面.ToString OrElse CompName = ComponentModelType.外墙外保温右侧柱面.ToString OrElse CompName = ComponentModelType.外墙外保温底面.ToString OrElse CompName = ComponentModelType.外墙外保温侧面左.ToString OrElse CompName = ComponentModelType.外墙外保温侧面右.ToString Then
                            Dim _isCross As Integer = 0
                            If IsCross(lowHeight, topHeight, relAllwallLineParam(i + 1), relAllwallLineParam(i + 2), _isCross) Then
                                windowSideArea += CType(relAllwallLineParam(i), CadLib.GraphicsBlock).CalcLen() * _isCross
                                If col3DCheckId.Contains(relAllwallLineParam(i + 3).ToString) = False Then col3DCheckId.Add(relAllwallLineParam(i + 3), relAllwallLineParam(i + 3).ToString)
                            End If
                        End If
                    Next
                Next
            End If
        Next
        ' totalArea spans all line graphics of the pole, because it is declared outside the loop
        ' over lineRegionGraphyList.
        Return totalArea

    End Function


End Class
