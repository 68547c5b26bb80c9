' Works out an average slab thickness over a column's footprint. It does this by summing area
' times thickness for the pieces of crossing slabs and beams that overlap the footprint, then
' dividing by the footprint area. Both overloads run the same two passes over pieces that
' GetLevelAreaGraphy produces and OrderAreaGraphysByElevation groups by elevation. The first pass
' adds volume for each piece that overlaps the column's height range. The second pass subtracts
' volume for beam pieces from the separate list that the first call hands back. The first overload
' reads the column's top and bottom heights from the model and can clip the bottom; the second
' takes both heights from the caller.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports CADLib
Imports CptLib
Imports System.Math
Imports Autodesk.Revit.UI

Partial Public Class PoleClass
    Inherits BaseGraphy


    ''' <summary>
    ''' 获取柱获取板砂浆密度，层与层之间是砂浆相加，同层之间是最大值，如果各类构件同层都存在取板的构件，最大值取板， 使用包络图方法
    ''' </summary>
    ''' <param name="pole">柱构件</param>
    ''' <param name="poleAreaGraphy">洞口包络图</param>
    ''' <param name="colCrossFloor">横穿的板</param>
    ''' <param name="colCrossGirder">横穿的梁</param>
    ''' <param name="colCrossRFQGirder">横穿的RFQ梁</param>
    ''' <param name="twallParam">包络图计算参数</param>
    ''' <param name="isUltra">是否取到顶</param>
    ''' <param name="ultraCondition">到顶条件</param>
    ''' <param name="boardVol">板的工程量</param>
    ''' <param name="girderVol">梁的工程量</param>
    ''' <param name="rfqGirderVol"></param>
    ''' <param name="onlyGirderPly"></param>
    ''' <param name="col3DCheckId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPoleBoardAverPly(ByVal pole As Element, ByVal poleAreaGraphy As GraphicsBlock, ByVal colCrossFloor As Collection,
                                         ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As List(Of GirderInfo), ByVal twallParam As List(Of OverObjClass),
                                         ByVal isUltra As Boolean, ByVal ultraCondition As Double, ByRef boardVol As Double,
                                         ByRef girderVol As Double, ByRef rfqGirderVol As Double, ByRef onlyGirderPly As Double,
                                         ByRef col3DCheckId As Collection) As Double
        ' The method returns 0 before computing anything only when all three crossing inputs are
        ' Nothing or empty; if any one of them has items, the full calculation runs.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
                If colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0 Then
                    Return 0.0
                End If
            End If
        End If
        ' The volumes are reset here, so each call reports only its own totals. rfqGirderVol is
        ' not reset: it is only added to, so it keeps whatever value the caller passed in.
        Dim totalArea As Double = 0
        boardVol = 0
        girderVol = 0
        Dim poleUpHeight As Double = 0
        Dim poleDownHeight As Double = 0
        ' The column's absolute top and bottom heights are filled in here. Every later IsCross
        ' test compares pieces against this range.
        ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, poleUpHeight, poleDownHeight)
        If isUltra Then
            ' When isUltra is set, the bottom is raised by ultraCondition. For example, with top
            ' 3000, bottom 0 and ultraCondition 500, the range becomes 500 to 3000. With top 400,
            ' 400 <= 0 + 500, so the method returns 0 and leaves the output volumes at the values
            ' just reset.
            If poleUpHeight <= poleDownHeight + ultraCondition Then
                Return 0.0
            End If
            ' The raised bottom is also stored into poleAreaGraphyObj below, so the overlap pieces
            ' and the height tests both use the clipped range.
            poleDownHeight = poleDownHeight + ultraCondition
        End If
        Dim colSlab As New Collection  '板集合
        colSlab.Add(ModelElevation.m_strSlabName, ModelElevation.m_strSlabName) '现浇板
        colSlab.Add(ModelElevation.m_strSlopeArrowSlabName, ModelElevation.m_strSlopeArrowSlabName) '坡脚线板
        colSlab.Add(ModelElevation.m_strSlabEdge, ModelElevation.m_strSlabEdge) ' 板檐口线
        colSlab.Add(ModelElevation.m_strOpeningSymbolName, ModelElevation.m_strOpeningSymbolName) '洞口符号
        colSlab.Add(ModelElevation.m_strCurveSlabName, ModelElevation.m_strCurveSlabName) ' 异形板
        colSlab.Add(ModelElevation.m_strCurveSlabEdge, ModelElevation.m_strCurveSlabEdge) ' 异形板檐口线

        Dim colGirder As New Collection  '梁集合
        colGirder.Add(ModelElevation.m_strBeamName, ModelElevation.m_strBeamName)  '梁
        colGirder.Add(ModelElevation.m_strOverhangBeamName, ModelElevation.m_strOverhangBeamName)  '挑梁
        colGirder.Add(ModelElevation.m_strVerticalBeamName, ModelElevation.m_strVerticalBeamName)  '直形梁
        colGirder.Add(ModelElevation.m_strCurveBeamName, ModelElevation.m_strCurveBeamName)  '异形梁
        colGirder.Add(ModelElevation.m_strPurlinName, ModelElevation.m_strPurlinName)  '檩条

        ' 先求出包络图的面积
        Dim colBeamPoleLevelAreaGraphys As List(Of OverObjClass) = Nothing
        ' The same call returns the main list of level pieces and also fills
        ' colBeamPoleLevelAreaGraphys. That second list is read back after the first pass and
        ' drives the subtraction pass.
        Dim polelevelareagraphys As List(Of OverObjClass) = GetLevelAreaGraphy(pole,
                                                                 1,
                                                                 poleAreaGraphy,
                                                                 twallParam, colCrossFloor, colCrossGirder, colCrossRFQGirder, colBeamPoleLevelAreaGraphys, Nothing, Nothing)
        ' The pieces are grouped by elevation so that each group can be made non-overlapping on
        ' its own. Overlap is therefore resolved within a group, while volumes from different
        ' groups simply add up.
        Dim colAreaGraphyByLevel As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(polelevelareagraphys)
        '处理板方法，扣减
        If colAreaGraphyByLevel IsNot Nothing AndAlso colAreaGraphyByLevel.Count > 0 Then
            ' This object wraps the column's outline with its id and height range.
            ' GetOverObjWithoutRepeat receives it as the reference shape for every group.
            Dim poleAreaGraphyObj As New OverObjClass
            poleAreaGraphyObj.obj = poleAreaGraphy
            poleAreaGraphyObj.upHeight = poleUpHeight
            poleAreaGraphyObj.downHeight = poleDownHeight
            poleAreaGraphyObj.id = pole.Id.IntegerValue
            For Each colAreaGraphys As List(Of OverObjClass) In colAreaGraphyByLevel
                ' An empty elevation group is skipped, so GetOverObjWithoutRepeat never receives
                ' an empty list.
                If colAreaGraphys.Count = 0 Then Continue For
                ' 按照优先级排序后获得不重叠的内容
                Dim colNotRepeatOverObjs As List(Of OverObjClass) = Nothing
                ' Per the existing note, pieces within the group are ranked by priority and
                ' overlaps between them are removed. Each area in the returned list can therefore
                ' be summed without counting the same region twice.
                GetOverObjWithoutRepeat(poleAreaGraphyObj, colAreaGraphys, colNotRepeatOverObjs)
                If colNotRepeatOverObjs IsNot Nothing AndAlso colNotRepeatOverObjs.Count > 0 Then
                    For Each overObj As OverObjClass In colNotRepeatOverObjs
                        ' An id of 0 cannot be looked up as a model element, so such pieces add no
                        ' volume and are not recorded in col3DCheckId.
                        If Not IsDBNull(overObj.id) AndAlso overObj.id <> 0 Then
                            Dim height As Integer = 0
                            ' height starts at 0 and holds whatever IsCross leaves in it. A piece
                            ' whose height range does not cross the column's range contributes
                            ' nothing and is not recorded.
                            If IsCross(poleUpHeight, poleDownHeight, overObj.upHeight, overObj.downHeight, height) Then
                                Dim strClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overObj.id)), m_doc)
                                ' The class name looked up from the model element decides which
                                ' total receives this piece. The comparisons use the literal
                                ' strings exactly as written.
                                If strClassName = "梁" Then
                                    ' When the piece spans more than 1000 in height, the overlap
                                    ' height is replaced by the element's type thickness. For
                                    ' example, a piece from 1500 to 3000 spans 1500, so
                                    ' GetBoardPlyByType supplies the height. A piece from 2800 to
                                    ' 3000 spans 200 and keeps the IsCross value.
                                    If Abs(overObj.upHeight - overObj.downHeight) > 1000 Then
                                        height = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overObj.id)))
                                    End If
                                    ' Volume is the piece's plan area times its height. For
                                    ' example, an area of 40000 with height 120 adds 4,800,000.
                                    boardVol = boardVol + overObj.obj.CalcArea * height
                                ElseIf strClassName = "过梁" OrElse strClassName = "后浇带" OrElse
                               strClassName = "反坎" OrElse strClassName = "女儿墙" OrElse
                               strClassName = "压顶" Then
                                    ' Only the five class names listed above feed girderVol. That
                                    ' makes girderVol the only source of onlyGirderPly.
                                    girderVol = girderVol + overObj.obj.CalcArea * height
                                Else
                                    ' A piece whose class matches none of the names above counts
                                    ' only when its priority is 3. It then goes to rfqGirderVol,
                                    ' which the returned average does not include.
                                    If overObj.priority = 3 Then
                                        rfqGirderVol = rfqGirderVol + overObj.obj.CalcArea * height
                                    End If
                                End If
                                ' A VB Collection throws when Add is given a key it already holds.
                                ' Checking the id's string key first lets the same element appear
                                ' in several groups or calls without an error.
                                If Not col3DCheckId.Contains(overObj.id) Then
                                    col3DCheckId.Add(overObj.id, overObj.id.ToString)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If
        '处理梁方法，扣减
        Dim colAreaGraphyByLevel1 As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(colBeamPoleLevelAreaGraphys)
        ' The second pass runs only over the list that GetLevelAreaGraphy filled. If that list
        ' yields no groups, boardVol keeps the total from the first pass.
        If colAreaGraphyByLevel1 IsNot Nothing AndAlso colAreaGraphyByLevel1.Count > 0 Then
            Dim poleAreaGraphyObj As New OverObjClass
            poleAreaGraphyObj.obj = poleAreaGraphy
            poleAreaGraphyObj.upHeight = poleUpHeight
            poleAreaGraphyObj.downHeight = poleDownHeight
            poleAreaGraphyObj.id = pole.Id.IntegerValue
            ' Groups are again made non-overlapping one at a time against the same column outline.
            ' Subtraction is therefore measured on the same basis as the addition above.
            For Each colAreaGraphys As List(Of OverObjClass) In colAreaGraphyByLevel1
                If colAreaGraphys.Count = 0 Then Continue For
                ' 按照优先级排序后获得不重叠的内容
                Dim colNotRepeatOverObjs As List(Of OverObjClass) = Nothing
                GetOverObjWithoutRepeat(poleAreaGraphyObj, colAreaGraphys, colNotRepeatOverObjs)
                If colNotRepeatOverObjs IsNot Nothing AndAlso colNotRepeatOverObjs.Count > 0 Then
                    For Each overObj As OverObjClass In colNotRepeatOverObjs
                        If Not IsDBNull(overObj.id) AndAlso overObj.id <> 0 Then
                            Dim strClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overObj.id)), m_doc)
                            ' Only pieces with the class name 梁 are handled in this pass, and they
                            ' are taken off boardVol. Pieces of any other class in this list
                            ' change nothing.
                            If strClassName = "梁" Then
                                Dim height As Integer = 0
                                If IsCross(poleUpHeight, poleDownHeight, overObj.upHeight, overObj.downHeight, height) Then
                                    If Abs(overObj.upHeight - overObj.downHeight) > 1000 Then
                                        height = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overObj.id)))
                                    End If
                                    ' The thickness rule matches the first pass. For example, an
                                    ' area of 10000 spanning 1500 with a type thickness of 100
                                    ' removes 1,000,000 from boardVol.
                                    boardVol = boardVol - overObj.obj.CalcArea * height
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If

        ' If there is no outline, the result is 0 and onlyGirderPly is not written.
        If Not poleAreaGraphy Is Nothing Then
            Dim poleArea As Double = poleAreaGraphy.CalcArea
            ' totalArea is still 0 here, since nothing above changes it, so the divisor is the
            ' outline's own area. A zero or negative area gives 0 rather than dividing by it.
            If poleArea - totalArea > 0 Then
                ' For example, an outline area of 400000 with boardVol 48,000,000 and girderVol
                ' 8,000,000 gives (48,000,000 + 8,000,000) / 400000 = 140.
                GetPoleBoardAverPly = (boardVol + girderVol) / (poleArea - totalArea)
                ' onlyGirderPly uses the same divisor but only girderVol, so in the example above
                ' it is 20. It is assigned only on this branch.
                onlyGirderPly = girderVol / (poleArea - totalArea)
            Else
                GetPoleBoardAverPly = 0.0
            End If
        Else
            GetPoleBoardAverPly = 0.0
        End If
    End Function

    ''' <summary>
    ''' 该函数将返回该柱平均板厚度
    ''' </summary>
    ''' <param name="pole"></param>
    ''' <param name="poleAreaGraphy"></param>
    ''' <param name="poleUpHeight"></param>
    ''' <param name="poleDownHeight"></param>
    ''' <param name="colCrossFloor"></param>
    ''' <param name="colCrossGirder"></param>
    ''' <param name="twallParam"></param>
    ''' <param name="boardVol">板的面积</param>
    ''' <param name="girderVol">梁的面积</param>
    ''' <param name="rfqGirderVol"></param>
    ''' <param name="onlyGirderPly"></param>
    ''' <param name="col3DCheckId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPoleBoardAverPly(ByVal pole As Element, ByVal poleAreaGraphy As GraphicsBlock, ByVal poleUpHeight As Double,
                                         ByVal poleDownHeight As Double, ByVal colCrossFloor As Collection,
                                         ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As List(Of GirderInfo), ByVal twallParam As List(Of OverObjClass),
                                         ByRef boardVol As Double, ByRef girderVol As Double, ByRef rfqGirderVol As Double, ByRef onlyGirderPly As Double,
                                         ByRef col3DCheckId As Collection) As Double
        ' The early exit needs all three crossing inputs to be empty, as in the first overload.
        ' This overload never returns early for the height range, because the caller supplies the
        ' range.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
                If colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0 Then
                    Return 0.0
                End If
            End If
        End If
        ' boardVol and girderVol start from zero. rfqGirderVol and col3DCheckId keep the caller's
        ' contents and are only added to.
        Dim totalArea As Double = 0
        boardVol = 0
        girderVol = 0
        Dim colSlab As New Collection  '板集合
        colSlab.Add(ModelElevation.m_strSlabName, ModelElevation.m_strSlabName) '现浇板
        colSlab.Add(ModelElevation.m_strSlopeArrowSlabName, ModelElevation.m_strSlopeArrowSlabName) '坡脚线板
        colSlab.Add(ModelElevation.m_strSlabEdge, ModelElevation.m_strSlabEdge) ' 板檐口线
        colSlab.Add(ModelElevation.m_strOpeningSymbolName, ModelElevation.m_strOpeningSymbolName) '洞口符号
        colSlab.Add(ModelElevation.m_strCurveSlabName, ModelElevation.m_strCurveSlabName) ' 异形板
        colSlab.Add(ModelElevation.m_strCurveSlabEdge, ModelElevation.m_strCurveSlabEdge) ' 异形板檐口线

        Dim colGirder As New Collection  '梁集合
        colGirder.Add(ModelElevation.m_strBeamName, ModelElevation.m_strBeamName)  '梁
        colGirder.Add(ModelElevation.m_strOverhangBeamName, ModelElevation.m_strOverhangBeamName)  '挑梁
        colGirder.Add(ModelElevation.m_strVerticalBeamName, ModelElevation.m_strVerticalBeamName)  '直形梁
        colGirder.Add(ModelElevation.m_strCurveBeamName, ModelElevation.m_strCurveBeamName)  '异形梁
        colGirder.Add(ModelElevation.m_strPurlinName, ModelElevation.m_strPurlinName)  '檩条

        ' 先求出包络图的面积
        Dim colBeamPoleLevelAreaGraphys As List(Of OverObjClass) = Nothing
        ' The pieces are built from the same inputs as in the first overload. The beam list
        ' returned through colBeamPoleLevelAreaGraphys again feeds the subtraction pass.
        Dim polelevelareagraphys As List(Of OverObjClass) = GetLevelAreaGraphy(pole,
                                                                 1,
                                                                 poleAreaGraphy,
                                                                 twallParam, colCrossFloor, colCrossGirder, colCrossRFQGirder, colBeamPoleLevelAreaGraphys, Nothing, Nothing)
        Dim colAreaGraphyByLevel As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(polelevelareagraphys)
        '处理板方法，扣减
        If colAreaGraphyByLevel IsNot Nothing AndAlso colAreaGraphyByLevel.Count > 0 Then
            ' The caller's poleUpHeight and poleDownHeight are stored unchanged, since no
            ' ultraCondition clipping happens in this overload.
            Dim poleAreaGraphyObj As New OverObjClass
            poleAreaGraphyObj.obj = poleAreaGraphy
            poleAreaGraphyObj.upHeight = poleUpHeight
            poleAreaGraphyObj.downHeight = poleDownHeight
            poleAreaGraphyObj.id = pole.Id.IntegerValue
            For Each colAreaGraphys As List(Of OverObjClass) In colAreaGraphyByLevel
                If colAreaGraphys.Count = 0 Then Continue For
                ' 按照优先级排序后获得不重叠的内容
                Dim colNotRepeatOverObjs As List(Of OverObjClass) = Nothing
                GetOverObjWithoutRepeat(poleAreaGraphyObj, colAreaGraphys, colNotRepeatOverObjs)
                If colNotRepeatOverObjs IsNot Nothing AndAlso colNotRepeatOverObjs.Count > 0 Then
                    For Each overObj As OverObjClass In colNotRepeatOverObjs
                        If Not IsDBNull(overObj.id) AndAlso overObj.id <> 0 Then
                            Dim height As Integer = 0
                            ' The caller's range is the one tested here. A caller that wants a
                            ' clipped range has to raise poleDownHeight before calling.
                            If IsCross(poleUpHeight, poleDownHeight, overObj.upHeight, overObj.downHeight, height) Then
                                Dim strClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(
                                    m_doc.GetElement(New ElementId(overObj.id)), m_doc)
                                If strClassName = "梁" Then
                                    ' A span above 1000 switches to the element's type thickness,
                                    ' as in the first overload. For example, a piece from 0 to
                                    ' 1200 uses GetBoardPlyByType.
                                    If Abs(overObj.upHeight - overObj.downHeight) > 1000 Then
                                        height = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overObj.id)))
                                    End If
                                    boardVol = boardVol + overObj.obj.CalcArea * height
                                ElseIf strClassName = "过梁" OrElse strClassName = "后浇带" OrElse
                               strClassName = "反坎" OrElse strClassName = "女儿墙" OrElse
                               strClassName = "压顶" Then
                                    girderVol = girderVol + overObj.obj.CalcArea * height
                                Else
                                    If overObj.priority = 3 Then
                                        rfqGirderVol = rfqGirderVol + overObj.obj.CalcArea * height
                                    End If
                                End If
                                ' The id is recorded only after a piece crosses the height range,
                                ' and a duplicate key is skipped to avoid the Add exception.
                                If Not col3DCheckId.Contains(overObj.id) Then
                                    col3DCheckId.Add(overObj.id, overObj.id.ToString)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If
        '处理梁方法，扣减
        Dim colAreaGraphyByLevel1 As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(colBeamPoleLevelAreaGraphys)
        ' If there are no beam groups to subtract, the volumes from the first pass stand as they
        ' are.
        If colAreaGraphyByLevel1 IsNot Nothing AndAlso colAreaGraphyByLevel1.Count > 0 Then
            Dim poleAreaGraphyObj As New OverObjClass
            poleAreaGraphyObj.obj = poleAreaGraphy
            poleAreaGraphyObj.upHeight = poleUpHeight
            poleAreaGraphyObj.downHeight = poleDownHeight
            poleAreaGraphyObj.id = pole.Id.IntegerValue
            For Each colAreaGraphys As List(Of OverObjClass) In colAreaGraphyByLevel1
                If colAreaGraphys.Count = 0 Then Continue For
                ' 按照优先级排序后获得不重叠的内容
                Dim colNotRepeatOverObjs As List(Of OverObjClass) = Nothing
                GetOverObjWithoutRepeat(poleAreaGraphyObj, colAreaGraphys, colNotRepeatOverObjs)
                If colNotRepeatOverObjs IsNot Nothing AndAlso colNotRepeatOverObjs.Count > 0 Then
                    For Each overObj As OverObjClass In colNotRepeatOverObjs
                        If Not IsDBNull(overObj.id) AndAlso overObj.id <> 0 Then
                            Dim strClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(
                                m_doc.GetElement(New ElementId(overObj.id)), m_doc)
                            If strClassName = "梁" Then
                                Dim height As Integer = 0
                                If IsCross(poleUpHeight, poleDownHeight, overObj.upHeight, overObj.downHeight, height) Then
                                    If Abs(overObj.upHeight - overObj.downHeight) > 1000 Then
                                        height = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overObj.id)))
                                    End If
                                    ' The subtraction uses the caller's height range, so it
                                    ' mirrors the additions made in the first pass of this
                                    ' overload.
                                    boardVol = boardVol - overObj.obj.CalcArea * height
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If

        ' A missing outline returns 0 and leaves onlyGirderPly as the caller set it.
        If Not poleAreaGraphy Is Nothing Then
            Dim poleArea As Double = poleAreaGraphy.CalcArea
            ' With totalArea at 0 the divisor is the outline area. For example, an area of 250000
            ' with boardVol 25,000,000 and girderVol 0 returns 100 and sets onlyGirderPly to 0.
            If poleArea - totalArea > 0 Then
                GetPoleBoardAverPly = (boardVol + girderVol) / (poleArea - totalArea)
                onlyGirderPly = girderVol / (poleArea - totalArea)
            Else
                GetPoleBoardAverPly = 0.0
            End If
        Else
            GetPoleBoardAverPly = 0.0
        End If
    End Function


End Class
