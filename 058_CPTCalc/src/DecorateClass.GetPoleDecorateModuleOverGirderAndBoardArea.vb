' Accumulates the board and girder areas that lie within the height range of a column's decorative
' line element. The code reads the element's absolute height range, builds its line geometry and
' asks GetLevelLineGraphyWithGirderAndBoard for the crossing floor, board and girder segments,
' grouped by elevation. Each segment's length is multiplied by the ply value from
' BaseGraphy.IsCross and added to boardArea or girderArea. A second pass over a second returned
' segment set subtracts board areas again. boardArea and girderArea are added to, not reset, and
' col3DCheckId must already exist because it is never created here.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib.Graphy
Imports CadLib.Geometry
Imports CadLib.CadGraphCalc
Imports CptLib.Class2D
Imports Autodesk.Revit.UI.Selection
Imports CptLib
Imports ElevationLib
Imports Autodesk.Revit.DB.Structure

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' 获取柱子上饰线
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetPoleDecorateModuleOverGirderAndBoardArea(ByVal poleDecorate As Element, ByVal poleOrWall As Element, ByVal lineGraphy As GraphicsBlock, ByVal mbGirderCondition As Double, ByVal colCrossFloor As Collection, ByVal colCrossGirder As Collection,
                                                            ByVal isCalcEdgeOverlay As Boolean, ByVal isUltra As Boolean, ByVal ultraCondition As Double, ByVal wallLineParam As Collection, ByRef wallGirderBoardLineParam As Collection, ByRef boardArea As Double, ByRef girderArea As Double, ByRef col3DCheckId As Collection)
        ' With neither crossing floors nor crossing girders there is nothing to measure, so both
        ' areas stay unchanged.
        If ((colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0)) Then Exit Sub
        Dim minHeight As Integer = 0
        Dim maxHeight As Integer = 0
        ' Fills minHeight and maxHeight with the element's absolute lower and upper heights, which
        ' bound every overlap test below.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, poleDecorate, minHeight, maxHeight)
        If isUltra Then
            If ultraCondition = 0 Then Exit Sub
            ' In ultra mode the range is rebuilt from the top: maxHeight 3000 and ultraCondition
            ' -200 give the range 2800 to 3000.
            minHeight = maxHeight + ultraCondition
        End If
        ' Created here because the helper call below receives this collection and the caller reads
        ' it afterwards.
        If wallGirderBoardLineParam Is Nothing Then wallGirderBoardLineParam = New Collection()
        '获取线状构件的线段分段点以及高度等信息集合(武汉外墙不逐段考虑)
        '当前的线状构件线段信息
        Dim poleDecorateGraphy As GraphicsBlock = Nothing
        If lineGraphy IsNot Nothing Then
            poleDecorateGraphy = lineGraphy
        Else
            ' A caller-supplied line geometry takes priority; otherwise it is read from the
            ' element.
            poleDecorateGraphy = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, poleDecorate)
        End If
        If poleDecorateGraphy Is Nothing Then Exit Sub
        '与线状构件交的地面、扶梯的线段信息
        Dim colorder1 As New Collection
        ' These three class-name collections are passed unchanged to GetOrderObjParamWithoutRepeat
        ' in both passes below.
        colorder1.Add("TableFloor", "TableFloor")
        colorder1.Add("Slope", "Slope")

        Dim colorder2 As New Collection
        colorder2.Add("Girder", "Girder")
        colorder2.Add("Wall", "Wall")
        colorder2.Add("Column", "Column")
        colorder2.Add("Door", "Door")
        colorder2.Add("Window", "Window")

        Dim opening As New Collection
        opening.Add("Board", "Board")

        Dim lineGraphyWithLevel As Collection
        Dim collineGraphyWithLevel2 As Collection = Nothing

        ' Besides its return value, this call is handed collineGraphyWithLevel2, which the second
        ' pass reads.
        lineGraphyWithLevel = GetLevelLineGraphyWithGirderAndBoard(poleDecorate, poleOrWall, 1, mbGirderCondition, poleDecorateGraphy, wallLineParam, colCrossFloor, colCrossGirder, isCalcEdgeOverlay, wallGirderBoardLineParam, collineGraphyWithLevel2)
        ' Returns a collection of groups, each holding LevelLineGraphy items at the same
        ' elevation.
        Dim colorderFloor As Collection = OrderLineGraphysByElevation(lineGraphyWithLevel)
        If colorderFloor IsNot Nothing Then
            '遍历所有标高值相同的地面和大梁、楼板等封装在一起的Collection
            For Each colFloorGroupData As Collection In colorderFloor
                If colFloorGroupData.Count = 0 Then Continue For
                ' Flattens each group into records of four slots: segment, up height, down height,
                ' element id. colPolyLineOrder is read in the same layout.
                Dim colFloorData As New Collection
                For Each lineWithLevel As LevelLineGraphy In colFloorGroupData
                    colFloorData.Add(lineWithLevel.lineGraphy)
                    colFloorData.Add(lineWithLevel.upheight)
                    colFloorData.Add(lineWithLevel.downheight)
                    colFloorData.Add(lineWithLevel.elem.Id.IntegerValue)
                Next
                Dim colPolyLineOrder As Collection = Nothing
                GetOrderObjParamWithoutRepeat(poleDecorateGraphy, colorder1, colorder2, opening, colFloorData, colPolyLineOrder)
                If (colPolyLineOrder Is Nothing OrElse colPolyLineOrder.Count <= 0) Then Continue For
                ' Step 4 walks one record at a time: i is the segment, i+1 and i+2 are its
                ' heights, and i+3 is its element id.
                For i As Integer = 1 To colPolyLineOrder.Count Step 4
                    ' An id of 0 means the segment has no element whose class can be looked up.
                    If colPolyLineOrder(i + 3) = 0 Then Continue For
                    Dim elemClassName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(colPolyLineOrder(i + 3)))), m_doc, "BaseClass")
                    Dim ply As Integer = 0
                    ' Only segments whose height span overlaps the element's range count, and
                    ' IsCross returns the multiplier in ply.
                    If BaseGraphy.IsCross(minHeight, maxHeight, CInt(colPolyLineOrder(i + 1)), CInt(colPolyLineOrder(i + 2)), ply) = True Then
                        If elemClassName = "Board" Then
                            boardArea = boardArea + CType(colPolyLineOrder(i), GraphicsBlock).CalcLen() * ply
                        ElseIf elemClassName = "Girder" OrElse
                    elemClassName = "Column" OrElse
                    elemClassName = "Wall" OrElse
                    elemClassName = "Door" OrElse
                    elemClassName = "Window" Then
                            ' Door and window segments are counted as girder area together with
                            ' walls and columns.
                            girderArea = girderArea + CType(colPolyLineOrder(i), GraphicsBlock).CalcLen() * ply
                        End If
                        ' The collection is keyed by the id string, so the Contains check keeps
                        ' each element once and prevents a duplicate-key error from Add.
                        If col3DCheckId.Contains(colPolyLineOrder(i + 3).ToString()) = False Then
                            col3DCheckId.Add(colPolyLineOrder(i + 3), colPolyLineOrder(i + 3).ToString())
                        End If
                    End If
                Next
            Next
        End If
        '处理间柱室内不在装饰范围内问题
        Dim colorderFloorRelative As Collection = OrderLineGraphysByElevation(collineGraphyWithLevel2)
        ' Without relative segments, the first pass's totals are final.
        If colorderFloorRelative Is Nothing OrElse colorderFloorRelative.Count = 0 Then Exit Sub
        '遍历所有标高值相同的地面和大梁、楼板等封装在一起的Collection
        For Each colFloorGroupData As Collection In colorderFloorRelative
            If colFloorGroupData.Count = 0 Then Continue For
            Dim colFloorData As New Collection
            For Each lineWithLevel As LevelLineGraphy In colFloorGroupData
                colFloorData.Add(lineWithLevel.lineGraphy)
                colFloorData.Add(lineWithLevel.upheight)
                colFloorData.Add(lineWithLevel.downheight)
                colFloorData.Add(lineWithLevel.elem.Id.IntegerValue)
            Next
            Dim colPolyLineOrder As Collection = Nothing
            GetOrderObjParamWithoutRepeat(poleDecorateGraphy, colorder1, colorder2, opening, colFloorData, colPolyLineOrder)
            If (colPolyLineOrder Is Nothing OrElse colPolyLineOrder.Count <= 0) Then Continue For
            For i As Integer = 1 To colPolyLineOrder.Count Step 4
                If colPolyLineOrder(i + 3) = 0 Then Continue For
                Dim elemClassName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(colPolyLineOrder(i + 3)))), m_doc, "BaseClass")
                ' Only boards are processed in this pass, and they reduce boardArea.
                If elemClassName <> "Board" Then Continue For
                Dim ply As Integer = 0
                If BaseGraphy.IsCross(minHeight, maxHeight, CInt(colPolyLineOrder(i + 1)), CInt(colPolyLineOrder(i + 2)), ply) = True Then
                    ' When the board's up and down heights are more than 1000 apart, the ply from
                    ' IsCross is replaced by the board's actual ply from its type.
                    If Math.Abs(colPolyLineOrder(i + 1) - colPolyLineOrder(i + 2)) > 1000 Then
                        '处理间柱室内不在装饰范围内(取实际板层数)
                        ply = MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(CInt(colPolyLineOrder(i + 3)))))
                    End If
                    ' The deduction uses the same length-times-ply formula that the first pass
                    ' used to add board area.
                    boardArea = boardArea - CType(colPolyLineOrder(i), GraphicsBlock).CalcLen() * ply
                End If
            Next
        Next
    End Sub
End Class
