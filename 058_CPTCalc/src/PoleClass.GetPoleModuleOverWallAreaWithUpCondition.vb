' Works out, for one pole element, how much of its height band is overlapped by neighbouring wall,
' window, door and similar components, and adds the results into several ByRef totals. The pole's
' absolute top and bottom heights are read first, then trimmed by upCondition and, when isUltra is
' set, by ultraCondition. The pole's area graphic is split into line segments. Each segment goes
' through two passes: a wall pass built by GetLevelLineGraphyWithWall, then an MCD pass built by
' GetLevelLineGraphyWithMCD, which receives the element ids counted in the wall pass. Both passes
' group lines by elevation, remove repeats with GetOrderObjParamWithoutRepeat, and add CalcLen
' times the IsCross factor to a total chosen by the component's class name. Only window, door and
' QT-type overlaps feed the return value, while col3DCheckId gathers every counted element id
' across calls.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports System.Resources

Imports Autodesk.Revit.DB.Events
Imports CADLib
Imports ElevationLib.ComponentAlign
Imports CptLib
Imports Autodesk.Revit.ApplicationServices

Partial Public Class PoleClass
    Inherits BaseGraphy


    ''1-12 中间墙体和横板下部面积
    Private Function GetPoleModuleOverWallArea(ByVal pole As Element, colCrossYZZ As Collection, colCrossYZL As Collection, colCrossWall As Collection,
                                               colCrossQFG As Collection, colCrossMCD As Collection, isQWall As Boolean, isCalcEdgeOverlay As Boolean,
                                               wallGirderBoardLineParam As List(Of OverObjClass), isUltra As Boolean, ultraCondition As Double,
                                               upCondition As Double, ByRef wallLineParam As List(Of OverObjClass), ByRef yzzArea As Double,
                                               ByRef yzlArea As Double, ByRef windowSideArea As Double, ByRef col3DCheckId As Collection,
                                               ByRef yzqarea As Double, colCrossYZQ As Collection, ByRef yzbArea As Double, colCrossYZB As Collection,
                                               ByRef yzneqArea As Double, ByRef MCDArea As Double) As Double
        ' The early exit of 0 happens only when all six crossing collections are empty or Nothing;
        ' colCrossQFG is not part of this test.
        If (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) AndAlso
            (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0) AndAlso
            (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) AndAlso
            (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso
            (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) AndAlso
            (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) Then Return 0


        Dim areaCalc As Double = 0
        ' Both heights are Integers filled in by GetPoleAbsoluteUDHeight, so the trims below are
        ' also converted to Integer when stored.
        Dim poleCalcUpHeight As Integer = 0
        Dim poleCalcDownHeight As Integer = 0

        ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, poleCalcUpHeight, poleCalcDownHeight)

        ' Caps the pole top at upCondition above the class-level zcDownHeight; for example, top
        ' 3000 with zcDownHeight 0 and upCondition 2800 becomes 2800.
        If poleCalcUpHeight - zcDownHeight > upCondition Then
            poleCalcUpHeight = zcDownHeight + upCondition
        End If


        ' Raises the bottom by ultraCondition; for example, top 2800, bottom 0 and ultraCondition
        ' 300 leave a band of 300 to 2800, while a top of 300 or less returns 0 before any
        ' geometry is read.
        If isUltra Then
            If poleCalcUpHeight <= poleCalcDownHeight + ultraCondition Then Return 0 '油烟机直接取消 
            poleCalcDownHeight += ultraCondition
        End If

        ' The list is created here so the wall pass has something to fill, and the caller receives
        ' it through the ByRef argument.
        If wallLineParam Is Nothing Then
            wallLineParam = New List(Of OverObjClass)
        End If

        ' These three collections set the line-type order handed to GetOrderObjParamWithoutRepeat;
        ' because each value is also its key, the constants in one collection must be distinct or
        ' Add throws.
        Dim colOrderLineType As New Collection
        colOrderLineType.Add(BaseStrModule.STR_YZZ, BaseStrModule.STR_YZZ)
        colOrderLineType.Add(BaseStrModule.STR_YZL, BaseStrModule.STR_YZL)
        colOrderLineType.Add(BaseStrModule.STR_YZQ, BaseStrModule.STR_YZQ)
        colOrderLineType.Add(BaseStrModule.STR_YZY, BaseStrModule.STR_YZY)
        colOrderLineType.Add(BaseStrModule.STR_YBCK, BaseStrModule.STR_YBCK)
        colOrderLineType.Add(BaseStrModule.STR_YZB, BaseStrModule.STR_YZB)


        Dim colOrderWindowDoorLineType As New Collection
        colOrderWindowDoorLineType.Add(STR_MC, STR_MC)
        colOrderWindowDoorLineType.Add(STR_C, STR_C)

        Dim colOrderMCDLineType As New Collection
        colOrderMCDLineType.Add(BaseStrModule.STR_MF, BaseStrModule.STR_MF)
        colOrderMCDLineType.Add(BaseStrModule.STR_MD, BaseStrModule.STR_MD)
        colOrderMCDLineType.Add(BaseStrModule.STR_MFC, BaseStrModule.STR_MFC)
        colOrderMCDLineType.Add(BaseStrModule.STR_BLK, BaseStrModule.STR_BLK)
        colOrderMCDLineType.Add(BaseStrModule.STR_DK, BaseStrModule.STR_DK)
        colOrderMCDLineType.Add(BaseStrModule.STR_GBC, BaseStrModule.STR_GBC)
        colOrderMCDLineType.Add(BaseStrModule.STR_DTD, BaseStrModule.STR_DTD)
        colOrderMCDLineType.Add(BaseStrModule.STR_LDB, BaseStrModule.STR_LDB)
        colOrderMCDLineType.Add(BaseStrModule.STR_FYQ, BaseStrModule.STR_FYQ)
        colOrderMCDLineType.Add(BaseStrModule.STR_FD, BaseStrModule.STR_FD)


        Dim poleAreaObj As CADLib.GraphicsBlock = Nothing
        ' GetComponentAreaGraphy fills poleAreaObj by reference; without an area graphic, nothing
        ' can be measured and 0 is returned.
        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, pole, poleAreaObj)

        If poleAreaObj Is Nothing Then
            Return 0
        End If


        ' Each segment is measured on its own, and all totals keep accumulating across segments.
        Dim colPoleAreaObjSegment As Collection = TransAreaobjToLineObj(poleAreaObj)
        If colPoleAreaObjSegment Is Nothing OrElse colPoleAreaObjSegment.Count = 0 Then
            Return 0
        Else
            For Each singleObj As CADLib.GraphicsBlock In colPoleAreaObjSegment
                If isQWall Then
                    '''首先如果是混合墙 处理腰梁与梁底板穿过的情况，计算wallGirderBoardLineParam
                    Me.GetGZZOverQFGLineParam(pole, colCrossQFG, singleObj, wallGirderBoardLineParam)
                End If
                ' wallGirderBoardLineParam may have just been extended for mixed walls, and
                ' wallLineParam is passed through so this call can fill it.
                Dim perLineSegmentList As List(Of LevelLineGraphy) =
                    Me.GetLevelLineGraphyWithWall(pole, 1, singleObj, wallGirderBoardLineParam, colCrossYZZ, colCrossYZL,
                                     colCrossYZQ, colCrossWall, isCalcEdgeOverlay, wallLineParam, colCrossYZB, colCrossMCD)
                ' Lines are grouped by elevation, and each group is de-duplicated and summed
                ' separately.
                Dim perLineOrderByLevelListListWithWall As List(Of List(Of LevelLineGraphy)) = OrderLineGraphysByElevation(perLineSegmentList)
                ' Collects the ids counted in this segment's wall pass and is passed on to the MCD
                ' pass at the end of the segment.
                Dim col3DId As New Collection
                If Not perLineOrderByLevelListListWithWall Is Nothing Then
                    For Each perLineOrderByLevelOne As List(Of LevelLineGraphy) In perLineOrderByLevelListListWithWall
                        If perLineOrderByLevelOne.Count = 0 Then Continue For
                        ' Each line is flattened into four consecutive unkeyed items: graphic,
                        ' upper height, lower height and element id. The loop that reads
                        ' calcReturnOrderObj depends on this layout through i to i+3.
                        Dim col2DCalcUnitJointNode As New Collection


                        For Each singleGObj As LevelLineGraphy In perLineOrderByLevelOne
                            col2DCalcUnitJointNode.Add(singleGObj.lineGraphy, Nothing, Nothing, Nothing)
                            col2DCalcUnitJointNode.Add(singleGObj.upheight, Nothing, Nothing, Nothing)
                            col2DCalcUnitJointNode.Add(singleGObj.downheight, Nothing, Nothing, Nothing)
                            col2DCalcUnitJointNode.Add(singleGObj.elem.Id.IntegerValue, Nothing, Nothing, Nothing)
                        Next
                        Dim calcReturnOrderObj As Collection = Nothing
                        ' calcReturnOrderObj comes back in the same four-item layout, holding only
                        ' the pieces that remain after repeats are removed.
                        Me.GetOrderObjParamWithoutRepeat(singleObj, colOrderLineType, colOrderWindowDoorLineType, colOrderMCDLineType, col2DCalcUnitJointNode, calcReturnOrderObj)


                        If Not calcReturnOrderObj Is Nothing AndAlso calcReturnOrderObj.Count > 0 Then
                            For i As Integer = 1 To calcReturnOrderObj.Count Step 4
                                ' An id of 0 means there is no element, so the record is skipped
                                ' without a document lookup.
                                If calcReturnOrderObj.Item(i + 3) = 0 Then Continue For
                                Dim elem As Element = m_doc.GetElement(New ElementId(CInt(calcReturnOrderObj.Item(i + 3))))

                                ' The component's class name, read from the FIELD_NAME field,
                                ' decides which total receives the area.
                                Dim s_n_Name As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, m_doc, BaseStrModule.FIELD_NAME)
                                Dim crossCRet As Integer = 0
                                '剪力墙
                                If IsCross(poleCalcUpHeight, poleCalcDownHeight, calcReturnOrderObj.Item(i + 1), calcReturnOrderObj.Item(i + 2), crossCRet) Then
                                    ' When isQWall is set, the YZZ, YZL, YZQ/YZY, YBCK, YZB, MC
                                    ' and C branches are all skipped, but QT/QTDZ and the DT group
                                    ' are still counted.
                                    If s_n_Name = BaseStrModule.STR_YZZ AndAlso Not isQWall Then
                                        yzzArea += DirectCast(calcReturnOrderObj.Item(i), CADLib.GraphicsBlock).CalcLen * crossCRet
                                    ElseIf s_n_Name = BaseStrModule.STR_YZL AndAlso Not isQWall Then
                                        yzlArea += DirectCast(calcReturnOrderObj.Item(i), CADLib.GraphicsBlock).CalcLen * crossCRet
                                    ElseIf (s_n_Name = BaseStrModule.STR_YZQ OrElse s_n_Name = BaseStrModule.STR_YZY) AndAlso Not isQWall Then
                                        yzqarea += DirectCast(calcReturnOrderObj.Item(i), CADLib.GraphicsBlock).CalcLen * crossCRet
                                    ElseIf s_n_Name = BaseStrModule.STR_YBCK AndAlso Not isQWall Then
                                        ' YBCK pieces go to yzbArea, while YZB pieces go to
                                        ' yzneqArea in the next branch.
                                        yzbArea += DirectCast(calcReturnOrderObj.Item(i), CADLib.GraphicsBlock).CalcLen * crossCRet
                                    ElseIf s_n_Name = BaseStrModule.STR_YZB AndAlso Not isQWall Then
                                        yzneqArea += DirectCast(calcReturnOrderObj.Item(i), CADLib.GraphicsBlock).CalcLen * crossCRet
                                        '混合墙 /剪力墙
                                    ElseIf (s_n_Name = BaseStrModule.STR_MC OrElse s_n_Name = BaseStrModule.STR_C) AndAlso Not isQWall Then
                                        ' Only MC/C here and QT/QTDZ below feed areaCalc, the
                                        ' value this function returns; every other category goes
                                        ' to a ByRef total.
                                        areaCalc += DirectCast(calcReturnOrderObj.Item(i), CADLib.GraphicsBlock).CalcLen * crossCRet
                                    ElseIf s_n_Name = BaseStrModule.STR_QT OrElse s_n_Name = BaseStrModule.STR_QTDZ Then
                                        areaCalc += DirectCast(calcReturnOrderObj.Item(i), CADLib.GraphicsBlock).CalcLen * crossCRet
                                        '混合墙
                                    ElseIf s_n_Name = BaseStrModule.STR_DT OrElse s_n_Name = BaseStrModule.STR_MGZ OrElse
                                         s_n_Name = BaseStrModule.STR_GJTJ OrElse s_n_Name = BaseStrModule.STR_TJ OrElse
                                         s_n_Name = BaseStrModule.STR_ZLC OrElse s_n_Name = BaseStrModule.STR_GTF Then
                                        ' In this wall pass, DT-group overlaps go to MCDArea; the
                                        ' same class names found in the MCD pass go to
                                        ' windowSideArea instead.
                                        MCDArea += DirectCast(calcReturnOrderObj.Item(i), CADLib.GraphicsBlock).CalcLen * crossCRet
                                    End If


                                    ' The id string is the key, and the Contains check stops Add
                                    ' from throwing on a duplicate key. col3DCheckId is used
                                    ' without a Nothing check, so the caller must supply it.
                                    If Not col3DId.Contains(calcReturnOrderObj.Item(i + 3).ToString) Then
                                        col3DId.Add(calcReturnOrderObj.Item(i + 3), calcReturnOrderObj.Item(i + 3).ToString)
                                    End If
                                    If Not col3DCheckId.Contains(calcReturnOrderObj.Item(i + 3).ToString) Then
                                        col3DCheckId.Add(calcReturnOrderObj.Item(i + 3), calcReturnOrderObj.Item(i + 3).ToString)
                                    End If
                                End If


                            Next
                        End If
                    Next
                End If

                ' The MCD pass uses both the whole pole graphic and the current segment, and it
                ' receives this segment's wall-pass ids in col3DId.
                Dim perLineSegmentListMCD As List(Of LevelLineGraphy) = Me.GetLevelLineGraphyWithMCD(pole, poleAreaObj, singleObj, wallGirderBoardLineParam, colCrossMCD, col3DId)

                Dim perLineOrderByLevelListListMCD As List(Of List(Of LevelLineGraphy)) = OrderLineGraphysByElevation(perLineSegmentListMCD)
                If Not perLineOrderByLevelListListMCD Is Nothing Then
                    For Each perLineOrderByLevelOne As List(Of LevelLineGraphy) In perLineOrderByLevelListListMCD
                        If perLineOrderByLevelOne.Count = 0 Then Continue For
                        Dim col2DCalcUnitJointNode As New Collection


                        For Each singleGObj As LevelLineGraphy In perLineOrderByLevelOne
                            col2DCalcUnitJointNode.Add(singleGObj.lineGraphy, Nothing, Nothing, Nothing)
                            col2DCalcUnitJointNode.Add(singleGObj.upheight, Nothing, Nothing, Nothing)
                            col2DCalcUnitJointNode.Add(singleGObj.downheight, Nothing, Nothing, Nothing)
                            col2DCalcUnitJointNode.Add(singleGObj.elem.Id.IntegerValue, Nothing, Nothing, Nothing)
                        Next
                        Dim calcReturnOrderObj As Collection = Nothing

                        GetOrderObjParamWithoutRepeat(singleObj, colOrderLineType, colOrderWindowDoorLineType, colOrderMCDLineType, col2DCalcUnitJointNode, calcReturnOrderObj)


                        If Not calcReturnOrderObj Is Nothing AndAlso calcReturnOrderObj.Count > 0 Then
                            For i As Integer = 1 To calcReturnOrderObj.Count Step 4
                                ' The same four-item record layout and zero-id skip apply as in
                                ' the wall pass.
                                If calcReturnOrderObj.Item(i + 3) = 0 Then Continue For
                                Dim elem As Element = m_doc.GetElement(New ElementId(CInt(calcReturnOrderObj.Item(i + 3))))

                                Dim s_n_Name As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, m_doc, BaseStrModule.FIELD_NAME)
                                '对墙的构件
                                If s_n_Name = BaseStrModule.STR_DT OrElse s_n_Name = BaseStrModule.STR_MGZ OrElse
                                   s_n_Name = BaseStrModule.STR_GJTJ OrElse s_n_Name = BaseStrModule.STR_TJ OrElse
                                   s_n_Name = BaseStrModule.STR_ZLC OrElse s_n_Name = BaseStrModule.STR_GTF Then
                                    Dim crossCRet As Integer = 0
                                    If IsCross(poleCalcUpHeight, poleCalcDownHeight, calcReturnOrderObj.Item(i + 1), calcReturnOrderObj.Item(i + 2), crossCRet) Then
                                        ' Overlaps found here are added to windowSideArea and
                                        ' recorded in col3DCheckId only, not in col3DId.
                                        windowSideArea += DirectCast(calcReturnOrderObj.Item(i), CADLib.GraphicsBlock).CalcLen * crossCRet
                                        If Not col3DCheckId.Contains(calcReturnOrderObj.Item(i + 3).ToString) Then
                                            col3DCheckId.Add(calcReturnOrderObj.Item(i + 3), calcReturnOrderObj.Item(i + 3).ToString)
                                        End If
                                    End If
                                End If

                            Next
                        End If
                    Next
                End If
            Next
        End If
        ' All ByRef totals are added to rather than reset, so the caller must initialise them;
        ' only areaCalc is returned.
        Return areaCalc
    End Function
End Class
