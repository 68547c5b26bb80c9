' Computes how much vertical line length on a column's outline falls inside the column's elevation
' range, and sorts that length by the component class of each crossing element. Each outline
' segment gets two passes: first against walls and structural parts, then against door and window
' openings. Each pass builds level-segmented lines, groups them by elevation, packs them into a
' flat four-items-per-entry Collection and dedupes and sorts that Collection before summing length
' times a crossing coefficient. Only GZZ-family length is returned; every other class is added
' into the ByRef totals, which are never reset here, so callers must initialise them.
Imports Autodesk.Revit.DB
Imports CptCreateDatum
Imports ElevationLib
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports CadLib
Imports CommonLib
Imports CptLib
Imports ElevationLib.MemoryProperDataClass


Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "变量"
    '标高
#End Region


#Region "获取钢筋信息"



    ''' <summary>
    ''' 获取柱的钢筋工程量
    ''' </summary>
    ''' <param name="pole">柱.</param>
    ''' <param name="poleLg">柱的标高几何信息</param>
    ''' <param name="colCrossYZZ">与柱相交的所有YZZ</param>
    ''' <param name="colCrossYZL">与柱相交的所有YZL</param>
    ''' <param name="colCrossWall">与柱相交的所有墙</param>
    ''' <param name="colCrossQFG">与柱相交的所有QFG</param>
    ''' <param name="colCrossMCD">与柱相交的所有MCD</param>
    ''' <param name="isQWall">是否是清水墙</param>
    ''' <param name="isCalcEdgeOverlay">是否计算边角搭界</param>
    ''' <param name="wallGirderBoardLineParam">墙体梁板线集</param>
    ''' <param name="ultraCondition">超出长度限制</param>
    ''' <param name="wallLineParam">墙体线集</param>
    ''' <param name="MCDArea">门窗洞口面积</param>
    ''' <param name="yzqarea">烟道</param>
    ''' <param name="colCrossYZQ">预制烟道孔</param>
    ''' <param name="yzbArea">预制侧板孔</param>
    ''' <param name="yzneqArea">异形墙面积</param>
    Private Function GetGZZMYCModuleOverWallArea(ByVal pole As Element, ByVal poleLg As LevelAreaGraphy,
                                                 ByVal colCrossYZZ As Collection,
                                                 ByVal colCrossYZL As Collection,
                                                 ByVal colCrossWall As Collection,
                                                 ByVal colCrossQFG As Collection,
                                                 ByVal colCrossMCD As Collection,
                                                 ByVal isQWall As Boolean,
                                                 ByVal isCalcEdgeOverlay As Boolean,
                                                 ByVal wallGirderBoardLineParam As List(Of OverObjClass),
                                                 ByVal isUltra As Boolean,
                                                 ByVal ultraCondition As Double,
                                                 ByVal upCondition As Double,
                                                 ByRef wallLineParam As List(Of OverObjClass),
                                                 ByRef yzzArea As Double,
                                                 ByRef yzlArea As Double,
                                                 ByRef windowSideArea As Double,
                                                 ByRef MCDArea As Double,
                                                 ByRef col3DCheckId As Collection,
                                                 ByRef yzqarea As Double, ByVal colCrossYZQ As Collection,
                                                 ByRef yzbArea As Double, ByVal colCrossYZB As Collection,
                                                 ByRef yzneqArea As Double) As Double

        '如果柱截取墙、有洞、有YZZ或者YZL则计算钢筋工程量
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            ' The method exits with zero only when all six crossing collections are Nothing or
            ' empty; the QFG collection is not part of this test.
            If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
                If colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0 Then
                    If colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0 Then
                        If colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0 Then
                            If colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0 Then Return 0.0
                        End If
                    End If
                End If
            End If
        End If

        '需要删除的节点
        Dim deleteObjNode As New Collection
        ' Each entry uses its own name as both value and key, so the collection works as a name
        ' set for GetOrderObjParamWithoutRepeat.
        deleteObjNode.Add(STEEL_YZZ, STEEL_YZZ)
        deleteObjNode.Add(STEEL_YZL, STEEL_YZL)
        deleteObjNode.Add(STEEL_YZQ, STEEL_YZQ)
        deleteObjNode.Add(STEEL_BEICOUYANDAO, STEEL_BEICOUYANDAO)
        deleteObjNode.Add(STEEL_YZB, STEEL_YZB)
        deleteObjNode.Add(STEEL_YZNEQ, STEEL_YZNEQ)


        '需要过滤掉的分类
        Dim filterProjectClass As New Collection
        ' GZZ and GZZA are handed to GetOrderObjParamWithoutRepeat as the classes to filter.
        filterProjectClass.Add(STEEL_GZZ, STEEL_GZZ)
        filterProjectClass.Add(STEEL_GZZA, STEEL_GZZA)

        '需要删除的信息
        Dim deleteParams As New Collection
        deleteParams.Add(PARAM_CPT_DUANJIN, PARAM_CPT_DUANJIN)
        deleteParams.Add(PARAM_CPT_DOUBELEZHUANG, PARAM_CPT_DOUBELEZHUANG)
        deleteParams.Add(PARAM_CPT_AREAID, PARAM_CPT_AREAID)
        deleteParams.Add(PARAM_KEYSTR_MOUSEPOINTINFO, PARAM_KEYSTR_MOUSEPOINTINFO)
        deleteParams.Add(PARAM_CPTMODELDATA_MATERIALNAME, PARAM_CPTMODELDATA_MATERIALNAME)
        deleteParams.Add(PARAM_ISKLREBAR, PARAM_ISKLREBAR)
        deleteParams.Add(PARAM_ANCHORSLAB, PARAM_ANCHORSLAB)
        deleteParams.Add(PARAM_ANCHORSLABRANGE, PARAM_ANCHORSLABRANGE)
        deleteParams.Add(PARAM_QZYCWIDTH, PARAM_QZYCWIDTH)
        deleteParams.Add(PARAM_QZYCBEARWIDTH, PARAM_QZYCBEARWIDTH)
        deleteParams.Add(PARAM_ANCHORSLABFLOORHEIGHT, PARAM_ANCHORSLABFLOORHEIGHT)


        ' Only GZZ-family lengths are added here; this is the method's return value.
        Dim totalLen As Double = 0.0

        '获取柱的标高
        Dim upheight As Integer = CInt(poleLg.upheight)
        ' CInt rounds rather than truncates, so a down height of 2999.6 becomes 3000 before any
        ' comparison below.
        Dim poleDownHeight As Integer = CInt(poleLg.downheight)

        '柱所占的几何信息
        Dim areaLines As Collection = TransAreaobjToLineObj(poleLg.areaGraphy)


        ' A column whose bottom is at or above zcDownHeight plus upCondition contributes nothing;
        ' with zcDownHeight 3000 and upCondition 500, a bottom at 3500 returns 0.
        If poleDownHeight >= zcDownHeight + upCondition Then
            Return 0.0
        End If

        ' With the limit on, the counted range starts no lower than downHeight plus
        ' ultraCondition; with downHeight 0 and ultraCondition 500, a column spanning 300 to 2800
        ' is counted from 500 to 2800, and one topping out at 500 returns 0.
        If isUltra Then
            '如果墙的高度 小于最低截取高度 那么下部打断高度是 最低截取高度
            '如果墙上的插筋 小于超控制长度 则不算
            If upheight <= downHeight + ultraCondition Then
                Return 0.0
            End If

            If poleDownHeight <= downHeight + ultraCondition Then
                poleDownHeight = CInt(downHeight + ultraCondition)
            End If
        End If

        ' The list is created before it is passed ByRef to the wall level-line call, so that call
        ' always receives a list.
        If wallLineParam Is Nothing Then wallLineParam = New List(Of OverObjClass)

        If areaLines Is Nothing OrElse areaLines.Count = 0 Then Return 0.0

        ' Each outline segment is handled on its own; the opening pass for a segment runs only
        ' after its wall pass.
        For Each areaLine As GraphicsBlock In areaLines

            ' QFG lines are merged into wallGirderBoardLineParam only for clear walls, and the
            ' wall level-line call below then reads that list.
            If isQWall Then GetGZZOverQFGLineParam(pole, colCrossQFG, areaLine, wallGirderBoardLineParam)

            '获取墙上的插筋 根据标高分段 并且返回相关信息
            Dim levelLinesWithWall As List(Of LevelLineGraphy) = GetGZZMYCLevelLineGraphyWithWall(pole, 1.0,
                                            areaLine, CDbl(upheight), CDbl(poleDownHeight), wallGirderBoardLineParam, colCrossYZZ, colCrossYZL, colCrossWall, colCrossMCD,
                                            isCalcEdgeOverlay, wallLineParam, colCrossYZQ, colCrossYZB)

            '根据标高分段后 进一步根据相交的元素Id分段
            Dim orderLevelLinesWithWall As List(Of List(Of LevelLineGraphy)) = OrderLineGraphysByElevation(levelLinesWithWall)

            ' A new set is created for each segment, so ids found against one segment are never
            ' passed to another segment's opening pass.
            Dim col3DCheckIdWithWall As New Microsoft.VisualBasic.Collection

            '循环（根据标高上的相交竖放钢筋信息 分段）
            If Not orderLevelLinesWithWall Is Nothing Then
                For Each levelLines As List(Of LevelLineGraphy) In orderLevelLinesWithWall

                    If levelLines.Count = 0 Then Continue For

                    '获取标高下的相交的对象
                    Dim levelLineParamWi As New Microsoft.VisualBasic.Collection
                    ' Each line adds four items in a fixed order: geometry, up height, down
                    ' height, element id. The Step 4 loops below read entries by this layout.
                    For Each levelLine As LevelLineGraphy In levelLines
                        levelLineParamWi.Add(levelLine.lineGraphy)
                        levelLineParamWi.Add(levelLine.upheight)
                        levelLineParamWi.Add(levelLine.downheight)
                        levelLineParamWi.Add(levelLine.elem.Id.IntegerValue)
                    Next

                    '获取按照贯通筋分类的数据 并且进行排序 删除不需要的信息
                    Dim orderParam As Collection = Nothing
                    ' orderParam is filled ByRef with the deduplicated and sorted entries; Nothing
                    ' or empty means this group adds nothing.
                    GetOrderObjParamWithoutRepeat(areaLine, deleteObjNode, filterProjectClass, levelLineParamWi, orderParam)

                    If orderParam Is Nothing OrElse orderParam.Count <= 0 Then Continue For

                    ' i points at the geometry of each entry; for 8 items i is 1 then 5, with i+1
                    ' the up height, i+2 the down height and i+3 the element id.
                    For i As Integer = 1 To orderParam.Count Step 4

                        ' An entry whose element id is 0 is skipped before any element lookup.
                        If orderParam.Item(i + 3) = 0 Then Continue For
                        '获取Id为orderParam.Item(i + 3)的钢筋的相关分类
                        Dim projectClass As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(orderParam.Item(i + 3)))), m_doc, PROJECT_UNIT_GUIGE)

                        '钢筋相交的系数
                        Dim lineCoff As Integer = 0

                        ' IsCross compares the column's counted range with the line's range and
                        ' sets lineCoff; a non-crossing entry adds nothing, and each added length
                        ' is CalcLen times that coefficient.
                        If IsCross(upheight, poleDownHeight, orderParam.Item(i + 1), orderParam.Item(i + 2), lineCoff) Then

                            If projectClass = STEEL_GZZ OrElse projectClass = STEEL_GZZA _
                               OrElse projectClass = STEEL_GZZHWL OrElse projectClass = STEEL_GZZWL Then
                                '钢筋长度根据截取高度重新修改
                                If isQWall AndAlso (projectClass = STEEL_GZZ OrElse projectClass = STEEL_GZZA) Then
                                    ' For clear walls GZZ and GZZA entries are skipped entirely,
                                    ' so their ids are also left out of col3DCheckId below.
                                    Continue For
                                Else
                                    ' The id is recorded so the opening pass of this same segment
                                    ' can take it into account.
                                    If Not col3DCheckIdWithWall.Contains(CInt(orderParam.Item(i + 3))) Then col3DCheckIdWithWall.Add(CInt(orderParam.Item(i + 3)), CInt(orderParam.Item(i + 3)))
                                    '总和加上相交的钢筋长度
                                    totalLen += CType(orderParam.Item(i), GraphicsBlock).CalcLen() * lineCoff
                                End If

                            ElseIf projectClass = STEEL_MCDHP OrElse projectClass = STEEL_MCDL OrElse projectClass = STEEL_MCDBLZ _
                                OrElse projectClass = STEEL_MCDPTZZ OrElse projectClass = STEEL_MCDLKLZ OrElse projectClass = STEEL_MCDWL Then
                                ' Despite the name, MCDArea grows by length times coefficient, the
                                ' same as the other ByRef totals.
                                MCDArea += CType(orderParam.Item(i), GraphicsBlock).CalcLen() * lineCoff
                            ElseIf projectClass = STEEL_YZZ Then
                                yzzArea += CType(orderParam.Item(i), GraphicsBlock).CalcLen() * lineCoff
                            ElseIf projectClass = STEEL_YZL Then
                                yzlArea += CType(orderParam.Item(i), GraphicsBlock).CalcLen() * lineCoff
                            ElseIf projectClass = STEEL_YZQ OrElse projectClass = STEEL_BEICOUYANDAO Then
                                yzqarea += CType(orderParam.Item(i), GraphicsBlock).CalcLen() * lineCoff
                            ElseIf projectClass = STEEL_YZB Then
                                yzbArea += CType(orderParam.Item(i), GraphicsBlock).CalcLen() * lineCoff
                            ElseIf projectClass = STEEL_YZNEQ Then
                                yzneqArea += CType(orderParam.Item(i), GraphicsBlock).CalcLen() * lineCoff
                            End If

                            ' Every crossing entry that reaches here has its id recorded, whatever
                            ' its class, keyed by the id string so repeats are skipped.
                            ' col3DCheckId must already exist, because it is not created here.
                            If Not col3DCheckId.Contains(orderParam.Item(i + 3).ToString) Then col3DCheckId.Add(orderParam.Item(i + 3), orderParam.Item(i + 3).ToString)

                        End If
                    Next
                Next
            End If

            '获取门窗洞口的插筋
            Dim levelLinesWithMCD As List(Of LevelLineGraphy) = GetLevelLineGraphyWithMCD(pole, poleLg.areaGraphy,
                                            areaLine, CDbl(upheight), CDbl(poleDownHeight), colCrossMCD, col3DCheckIdWithWall)

            ' This pass gets the wall pass's ids for this segment and is grouped and packed the
            ' same way.
            Dim orderLevelLinesWithMCD As List(Of List(Of LevelLineGraphy)) = OrderLineGraphysByElevation(levelLinesWithMCD)

            If Not orderLevelLinesWithMCD Is Nothing Then
                For Each levelLines As List(Of LevelLineGraphy) In orderLevelLinesWithMCD

                    If levelLines.Count = 0 Then Continue For

                    Dim levelLineParamWi As New Microsoft.VisualBasic.Collection
                    For Each levelLine As LevelLineGraphy In levelLines
                        levelLineParamWi.Add(levelLine.lineGraphy)
                        levelLineParamWi.Add(levelLine.upheight)
                        levelLineParamWi.Add(levelLine.downheight)
                        levelLineParamWi.Add(levelLine.elem.Id.IntegerValue)
                    Next

                    Dim orderParam As Collection = Nothing
                    GetOrderObjParamWithoutRepeat(areaLine, deleteObjNode, filterProjectClass, levelLineParamWi, orderParam)

                    If orderParam Is Nothing OrElse orderParam.Count <= 0 Then Continue For

                    For i As Integer = 1 To orderParam.Count Step 4

                        If orderParam.Item(i + 3) = 0 Then Continue For

                        Dim lineCoff As Integer = 0

                        ' Every crossing entry in this pass goes into windowSideArea with no class
                        ' lookup, and col3DCheckId is not updated.
                        If IsCross(upheight, poleDownHeight, orderParam.Item(i + 1), orderParam.Item(i + 2), lineCoff) Then
                            windowSideArea += CType(orderParam.Item(i), GraphicsBlock).CalcLen() * lineCoff
                        End If
                    Next

                Next

            End If

        Next

        ' Only the GZZ-family total is returned; every other result reaches the caller through the
        ' ByRef parameters.
        Return totalLen
    End Function

#End Region

End Class
