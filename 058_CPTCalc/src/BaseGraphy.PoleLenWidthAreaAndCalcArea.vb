' Works out the size and area of column outlines and builds the text formula shown for each area.
' GetPoleLenWidthArea is the entry point. It sums how much of the column overlaps its crossing
' outlines and uses IsDLPole to choose which area must reach the threshold. It then calls the
' shared CalcArea to measure the side lengths of a right-angled outline and appends either the
' length and width or the overlap area to the caller's arrays. CalcArea with a formula string and
' CalcFourLineArea serve a separate path: they classify an outline as rectangle, four-sided,
' three-sided, arc or ellipse. The area they return always comes from CalcArea on the block, and
' the formula is only text.
Imports GraphicsMathLib
Imports CadLib
Imports ComponentProper
Imports CommonLib
Imports Autodesk.Revit.DB
Imports ElevationLib
Imports ComponentLib
Imports BaseControlLib
Imports BaseControlLib.DimensionClass
Imports RevitAPI
Imports Graphics2DLib
Imports cptlib
Imports BaseControlLib.ExportOrderClass

Partial Public Class BaseGraphy
    ''' <summary>
    ''' 计算支柱的长宽面积
    ''' </summary>
    ''' <param name="pElem"></param>
    ''' <param name="poleObj"></param>
    ''' <param name="crossObjs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPoleLenWidthArea(ByVal pElem As Element, ByVal poleObj As GraphicsBlock, ByVal crossObjs As GraphicsBlock(),
                                         ByVal poleAreaCondition As Double, ByRef lens() As Double, ByRef widths() As Double, ByRef areas() As Double, colCrossWallLB As Collection) As Double
        ' Running total of the parts of the crossing outlines that overlap the column; it is
        ' compared with the threshold and is also the return value.
        Dim ar As Double = 0 '（叠加面积）
        Dim cross As GraphicsBlock() = Nothing

        ' GetOverGraphy fills cross with one entry per overlap; an entry left Nothing means that
        ' crossing outline did not overlap, so it adds nothing to ar.
        GraphyMath.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, poleObj, crossObjs, cross)
        If cross IsNot Nothing Then '判读跨墙有效面积
            For i = 0 To cross.Length - 1
                If cross(i) Is Nothing Then '为空时为不在有效面积里的墙
                Else
                    ar = ar + cross(i).CalcArea
                End If
            Next
        End If

        ' IsDLPole is called with IsLDM True. An end column is judged by its own outline area, and
        ' any other column by the summed overlap area. Either way, falling below poleAreaCondition
        ' returns 0 and leaves all three arrays unchanged.
        If IsDLPole(pElem, True, colCrossWallLB) Then '如果是端柱要根据面积、长宽面积共同判断，因为面积比也面积要大测长宽面积小
            If poleObj.CalcArea < poleAreaCondition Then
                Return 0 '不满足面积的柱子不再进行计算长宽面积了
            End If
        Else '不是端柱
            If ar < poleAreaCondition Then  '和计算规则的面积进行比较，比面积大的才计算长宽面积  
                Return 0 '不满足面积的柱子不再进行计算长宽面积了
            End If
        End If

        Dim lenth As Double = 0 '避免空值，默认值为0
        Dim width As Double = 0

        ' Length and width are measured only when there is at most one crossing outline, using the
        ' first one. Otherwise lenth stays 0 and the overlap area is recorded instead.
        If crossObjs.Count <= 1 Then
            CalcArea(crossObjs(0), lenth, width, 0) '读取柱子的长宽面积
        End If

        ' A positive length means CalcArea found a right-angled outline, so a length and width
        ' pair is appended. Otherwise the overlap area goes to areas, so one call adds to either
        ' lens and widths or areas, never both.
        If lenth > 0 Then
            If lens Is Nothing Then
                ReDim lens(0)
            Else
                ' ReDim Preserve with the old Length as the new upper bound grows the array by
                ' exactly one. For example, two elements become three, and index 2 takes the new
                ' value.
                ReDim Preserve lens(lens.Length)  '数组扩组一位
            End If
            lens(lens.Length - 1) = lenth '数组最后一位赋值长度
            If widths Is Nothing Then
                ReDim widths(0)
            Else
                ReDim Preserve widths(widths.Length)  '数组扩组一位
            End If
            widths(widths.Length - 1) = width '数组最后一位赋值宽度

        Else
            If areas Is Nothing Then
                ReDim areas(0)
            Else
                ReDim Preserve areas(areas.Length)  '数组扩组一位
            End If
            areas(areas.Length - 1) = ar '数组最后一位赋值面积
        End If

        ' The overlap sum is returned even when a length and width were recorded. For an end
        ' column it can be below the threshold, because only the column's own area was tested.
        Return ar


    End Function
    ''' <summary>
    ''' 是否是端柱：不在跨墙内则是端柱，不是端柱是边柱或中柱
    ''' </summary>
    ''' <param name="poleElem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsDLPole(ByVal poleElem As Element, ByVal IsLDM As Boolean, ByVal colCrossWallLB As Collection) As Boolean
        ' Decides whether a column counts as an end column. It does not when its outline overlaps
        ' the outline of a crossing wall or beam whose height range meets the column's. The IsLDM
        ' flag picks one of two branches that run the same steps, so it does not change the result
        ' here.
        Dim jug As New Judgement
        If IsLDM Then
            ' An empty or missing crossing collection means nothing can contain the column, so it
            ' is treated as an end column straight away.
            If colCrossWallLB Is Nothing OrElse colCrossWallLB.Count = 0 Then '没有跨，剪力墙封头按端柱考虑
                Return True
            End If
            Dim nB_poleStartHeigth As Integer = 0 '柱子的开始间距
            Dim nB_poleEndHeigth As Integer = 0 '柱子的结束高度
            Dim midStartheight As Integer = 0 '与柱子相交的墙的开始高度
            Dim midEndheight As Integer = 0 '与柱子相交的墙的结束高度
            ' The column's top and bottom heights come back as Integers and are compared with each
            ' crossing element's heights before any outline work is done.
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, poleElem, nB_poleStartHeigth, nB_poleEndHeigth)
            Dim poleGraphy As GraphicsBlock = Nothing '柱子的轮廓图元
            MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, poleElem, poleGraphy)
            ' If the column outline cannot be produced, the result is False, so the column is not
            ' an end column.
            If poleGraphy Is Nothing Then '如果柱子没有算出来，返回falce
                Return False
            End If
            ' Only elements that pass IsTWall, IsQWall or Judgement.IsLB are considered; every
            ' other element in the collection is skipped.
            For Each elem As Element In colCrossWallLB
                If IsTWall(elem) OrElse IsQWall(elem) OrElse jug.IsLB(PubModule.m_doc, elem) Then
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(elem.Document, elem, midStartheight, midEndheight)
                    Dim ic As Integer = 0
                    ' IsCross checks that the element's height range overlaps the column's. The ic
                    ' value it returns is not used here.
                    If IsCross(midStartheight, midEndheight, nB_poleStartHeigth, nB_poleEndHeigth, ic) Then
                        Dim midGraphy As GraphicsBlock = Nothing
                        ' Walls get their outline from GetWallGraphy, and other elements from the
                        ' component area outline.
                        If TypeOf elem Is Wall Then
                            midGraphy = GetWallGraphy(elem)
                        Else
                            MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, elem, midGraphy)
                        End If '跨墙的轮廓图元
                        ' The first overlapping element ends the search with False. Only when no
                        ' element overlaps does the loop finish and reach True.
                        If OverlayClass.IsOverGraphy(midGraphy, poleGraphy) Then '如果在跨里面，则不是端柱
                            Return False
                        End If
                    End If
                End If
            Next
        Else
            ' Same checks as the branch above, repeated for IsLDM False.
            If colCrossWallLB Is Nothing OrElse colCrossWallLB.Count = 0 Then '没有跨，剪力墙封头按端柱考虑
                Return True
            End If
            '判断相交的梁剪力墙按边柱或中柱          
            Dim nB_poleStartHeigth As Integer = 0 '柱子的开始间距
            Dim nB_poleEndHeigth As Integer = 0 '柱子的结束高度
            Dim midStartheight As Integer = 0 '与柱子相交的墙的开始高度
            Dim midEndheight As Integer = 0 '与柱子相交的墙的结束高度
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, poleElem, nB_poleStartHeigth, nB_poleEndHeigth)
            Dim poleGraphy As GraphicsBlock = Nothing '柱子的轮廓图元
            MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, poleElem, poleGraphy)
            If poleGraphy Is Nothing Then '如果柱子没有算出来，返回falce
                Return False
            End If
            For Each elem As Element In colCrossWallLB
                If IsTWall(elem) OrElse IsQWall(elem) OrElse jug.IsLB(PubModule.m_doc, elem) Then
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(elem.Document, elem, midStartheight, midEndheight)
                    Dim ic As Integer = 0
                    If IsCross(midStartheight, midEndheight, nB_poleStartHeigth, nB_poleEndHeigth, ic) Then
                        Dim midGraphy As GraphicsBlock = Nothing
                        If TypeOf elem Is Wall Then
                            midGraphy = GetWallGraphy(elem)
                        Else
                            MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, elem, midGraphy)
                        End If '跨墙的轮廓图元
                        If OverlayClass.IsOverGraphy(midGraphy, poleGraphy) Then '如果在跨里面，则不是端柱
                            Return False
                        End If
                    End If
                End If
            Next
        End If
        ' Reached when no qualifying element at a matching height overlaps the column outline.
        Return True
    End Function

    ''' <summary>
    ''' 计算柱墩的面积
    ''' </summary>
    ''' <param name="graphy"></param>
    ''' <param name="formula"></param>
    ''' <param name="area"></param>
    ''' <remarks></remarks>
    Public Sub CalcFourLineArea(ByVal graphy As GraphicsBlock, ByRef formula As String, ByRef area As Double)
        ' The area is reset, but formula is only assigned in the branches below, so a Nothing
        ' outline leaves the caller's formula unchanged.
        area = 0
        If graphy IsNot Nothing Then
            ' The polyline branch reads ps(0) to ps(4), so it needs five points: four edges, the
            ' last ending where the outline closes.
            If TypeOf graphy Is PolyLineBlock Then
                Dim pb As PolyLineBlock = graphy
                ' Holds the direction of each of the four edges, so opposite edges can be compared
                ' for being parallel.
                Dim angles(3) As Double
                For i = 0 To 3
                    angles(i) = ComponentMath.GetLineAngle(pb.ps(i), pb.ps(i + 1))
                Next
                ' When edges 0 and 2 run the same way, edge 0 is taken as the first length and
                ' edge 2 as the second. The width is the distance from ps(2) to the line of edge
                ' 0, checked against the length of edge 1.
                If ComponentMath.IsSameAngle(angles(0), angles(2)) Then
                    Dim firstLen As Double = ComponentMath.CalcDistance(pb.ps(0), pb.ps(1))
                    Dim secondLen As Double = ComponentMath.CalcDistance(pb.ps(2), pb.ps(3))
                    Dim firstWidth As Double = ComponentMath.GetPtToLine(pb.ps(0), pb.ps(1), pb.ps(2))
                    Dim secondWidth As Double = ComponentMath.CalcDistance(pb.ps(1), pb.ps(2))
                    ' A tolerance of 0.1 treats the shape as a rectangle. For example, edges of
                    ' 600 and 600 with widths of 400 and 400 give a formula from 600/1000 and
                    ' 400/1000. Otherwise the longer text form is built. In both cases the area
                    ' comes from CalcArea, not from the formula.
                    If Math.Abs(firstLen - secondLen) < 0.1 AndAlso Math.Abs(firstWidth - secondWidth) < 0.1 Then
                        formula = CTDbl(firstLen / 1000) & "*" & CTDbl(firstWidth / 1000)
                        area = graphy.CalcArea
                    Else
                        formula = "(" & CTDbl(firstLen / 1000) & "*" & CTDbl(secondLen / 1000) & "+" &
                            CTDbl(firstWidth / 1000) & ")/2"
                        area = graphy.CalcArea
                    End If
                ElseIf ComponentMath.IsSameAngle(angles(1), angles(3)) Then
                    ' Same test shifted by one edge, for when edges 1 and 3 are the parallel pair,
                    ' but with a tolerance of 1 instead of 0.1.
                    Dim firstLen As Double = ComponentMath.CalcDistance(pb.ps(1), pb.ps(2))
                    Dim secondLen As Double = ComponentMath.CalcDistance(pb.ps(3), pb.ps(4))
                    Dim firstWidth As Double = ComponentMath.GetPtToLine(pb.ps(1), pb.ps(2), pb.ps(3))
                    Dim secondWidth As Double = ComponentMath.CalcDistance(pb.ps(2), pb.ps(3))
                    If Math.Abs(firstLen - secondLen) < 1 AndAlso Math.Abs(firstWidth - secondWidth) < 1 Then
                        formula = CTDbl(firstLen / 1000) & "*" & CTDbl(firstWidth / 1000)
                        area = graphy.CalcArea
                    Else
                        formula = "(" & CTDbl(firstLen / 1000) & "*" & CTDbl(secondLen / 1000) & "+" &
                            CTDbl(firstWidth / 1000) & ")/2"
                        area = graphy.CalcArea
                    End If
                Else
                    ' With no parallel pair, the formula is just the area converted from square
                    ' millimetres by dividing by 1000 twice.
                    area = graphy.CalcArea
                    formula = CTDbl(area / 1000 / 1000)
                End If
            ElseIf TypeOf graphy Is UnionBlock Then
                ' For a union, members are read from data(1) to data(4), since the collection is
                ' indexed from 1.
                Dim ub As UnionBlock = graphy
                Dim angles(3) As Double
                Dim i As Integer
                Dim gb As GraphicsBlock
                ' The loop stops at the first arc member. When it finishes normally, i ends at 4,
                ' so i of 3 or less below means an arc was found.
                For i = 0 To 3
                    gb = ub.data(i + 1)
                    If TypeOf gb Is ArcBlock Then Exit For
                    Dim ptBegin, ptEnd As PointDouble
                    gb.GetBegEndPoint(ptBegin, ptEnd)
                    angles(i) = ComponentMath.GetLineAngle(ptBegin, ptEnd)
                Next
                ' Any arc among the first four members falls back to the plain area formula,
                ' because edge directions cannot be compared.
                If i <= 3 Then
                    area = graphy.CalcArea
                    formula = CTDbl(area / 1000 / 1000)
                Else
                    ' Same parallel-pair test as the polyline case, but using member lengths
                    ' (CalcLen) and member endpoints, with a tolerance of 1.
                    If ComponentMath.IsSameAngle(angles(0), angles(2)) Then
                        Dim firstLen As Double = CType(ub.data(1), GraphicsBlock).CalcLen
                        Dim secondLen As Double = CType(ub.data(3), GraphicsBlock).CalcLen
                        Dim ptBegin1, ptEnd1, ptBegin2, ptEnd2 As PointDouble
                        CType(ub.data(1), GraphicsBlock).GetBegEndPoint(ptBegin1, ptEnd1)
                        CType(ub.data(3), GraphicsBlock).GetBegEndPoint(ptBegin2, ptEnd2)
                        Dim firstWidth As Double = ComponentMath.GetPtToLine(ptBegin1, ptEnd1, ptBegin2)
                        Dim secondWidth As Double = CType(ub.data(2), GraphicsBlock).CalcLen
                        If Math.Abs(firstLen - secondLen) < 1 AndAlso Math.Abs(firstWidth - secondWidth) < 1 Then
                            formula = CTDbl(firstLen / 1000) & "*" & CTDbl(firstWidth / 1000)
                            area = graphy.CalcArea
                        Else
                            formula = "(" & CTDbl(firstLen / 1000) & "*" & CTDbl(secondLen / 1000) & "+" &
                                CTDbl(firstWidth / 1000) & ")/2"
                            area = graphy.CalcArea
                        End If
                    ElseIf ComponentMath.IsSameAngle(angles(1), angles(3)) Then
                        Dim firstLen As Double = CType(ub.data(2), GraphicsBlock).CalcLen
                        Dim secondLen As Double = CType(ub.data(4), GraphicsBlock).CalcLen
                        Dim ptBegin1, ptEnd1, ptBegin2, ptEnd2 As PointDouble
                        CType(ub.data(2), GraphicsBlock).GetBegEndPoint(ptBegin1, ptEnd1)
                        CType(ub.data(4), GraphicsBlock).GetBegEndPoint(ptBegin2, ptEnd2)
                        Dim firstWidth As Double = ComponentMath.GetPtToLine(ptBegin1, ptEnd1, ptBegin2)
                        Dim secondWidth As Double = CType(ub.data(3), GraphicsBlock).CalcLen
                        If Math.Abs(firstLen - secondLen) < 1 AndAlso Math.Abs(firstWidth - secondWidth) < 1 Then
                            formula = CTDbl(firstLen / 1000) & "*" & CTDbl(firstWidth / 1000)
                            area = graphy.CalcArea
                        Else
                            formula = "(" & CTDbl(firstLen / 1000) & "*" & CTDbl(secondLen / 1000) & "+" &
                                CTDbl(firstWidth / 1000) & ")/2"
                            area = graphy.CalcArea
                        End If
                    Else
                        area = graphy.CalcArea
                        formula = CTDbl(area / 1000 / 1000)
                    End If
                End If
            Else
                ' Outline types other than polyline and union get only the converted area as their
                ' formula.
                area = graphy.CalcArea
                formula = CTDbl(area / 1000 / 1000)
            End If
        End If
    End Sub
    ''' <summary>
    ''' 计算支柱、暗柱的长宽
    ''' </summary>
    ''' <param name="graphy"></param>
    ''' <param name="lenth"></param>
    ''' <param name="width"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CalcArea(ByVal graphy As GraphicsBlock, ByRef lenth As Double,
                                    ByRef width As Double, ByRef area As Double) As Boolean
        ' All three outputs are zeroed first, so every False return leaves length and width at 0.
        ' The area is still filled on every False path except a Nothing outline.
        lenth = 0
        width = 0
        area = 0
        ' num counts the right-angle corners passed. Collinear points add to the length side while
        ' num is 0 or 4, and to the width side while it is 1, so only the first two sides are
        ' measured.
        Dim num As Integer = 0
        Dim angle As Double = 0
        Dim leftPoint, rightPoint, tempPoint As PointDouble
        If graphy Is Nothing Then
            Return False
        End If
        ' Each vertex is visited with its previous and next points. At the last index the next
        ' point wraps to ps(1), which assumes the last point repeats ps(0).
        If TypeOf graphy Is PolyLineBlock Then ' 由柱子外边框得到
            Dim pLineBlock_temp As PolyLineBlock = graphy
            leftPoint = New PointDouble
            rightPoint = New PointDouble
            tempPoint = New PointDouble
            For i = 1 To pLineBlock_temp.ps.Length - 1
                leftPoint = pLineBlock_temp.ps(i - 1)
                If i = pLineBlock_temp.ps.Length - 1 Then
                    rightPoint = pLineBlock_temp.ps(1)
                Else
                    rightPoint = pLineBlock_temp.ps(i + 1)
                End If
                tempPoint = pLineBlock_temp.ps(i)
                ' The angle at tempPoint between the lines to its neighbours decides whether the
                ' outline goes straight on (180) or turns a corner (90).
                angle = ComponentMath.GetTowLinesAngle(leftPoint, rightPoint, tempPoint)
                ' Worked case: a 600 by 400 rectangle starting mid-side at (300,0). The first
                ' corner adds 300 to the length and the second adds 400 to the width. Two more
                ' corners bring num to 4. The closing vertex (300,0) is collinear, so its 300
                ' completes a length of 600.
                If ComponentMath.IsSameAngle(angle, 180) Then
                    If num = 0 Then
                        lenth = lenth + ComponentMath.CalcDistance(leftPoint, tempPoint)
                    ElseIf num = 1 Then
                        width = width + ComponentMath.CalcDistance(leftPoint, tempPoint)
                    ElseIf num = 4 Then
                        lenth = lenth + ComponentMath.CalcDistance(leftPoint, tempPoint)
                    End If
                ElseIf ComponentMath.IsSameAngle(angle, 90) Then
                    ' The first corner closes the length side, with the segment just walked added
                    ' to it. The second corner closes the width side. Later corners are only
                    ' counted.
                    If num = 0 Then
                        num = 1
                        lenth = lenth + ComponentMath.CalcDistance(leftPoint, tempPoint)
                    ElseIf num = 1 Then
                        num = num + 1
                        width = width + ComponentMath.CalcDistance(leftPoint, tempPoint)
                    Else
                        num = num + 1
                        ' A fifth corner means the outline is not a plain rectangle, so length and
                        ' width are cleared and False is returned with only the area.
                        If num > 4 Then
                            lenth = 0
                            width = 0
                            area = graphy.CalcArea
                            Return False
                        End If
                    End If
                Else
                    ' Any angle other than 90 or 180 rejects the outline the same way.
                    lenth = 0
                    width = 0
                    area = graphy.CalcArea
                    Return False
                End If
            Next
        ElseIf TypeOf graphy Is UnionBlock Then
            ' 由柱子外边和增强范围得到
            Dim unionblock_tmp As UnionBlock = graphy
            Dim num2 As Integer = 0
            Dim angle2 As Double = 0.0
            Dim leftPoint2, rightPoint2, tempPoint2 As PointDouble
            ' Each union member is paired with the next one, and the last with the first, so every
            ' joint between members is checked once.
            For i = 1 To unionblock_tmp.data.Count
                Dim graph As GraphicsBlock = unionblock_tmp.data(i)
                Dim graph2 As GraphicsBlock = Nothing
                If i = unionblock_tmp.data.Count Then
                    graph2 = unionblock_tmp.data(1)
                Else
                    graph2 = unionblock_tmp.data(i + 1)
                End If
                leftPoint2 = New PointDouble
                rightPoint2 = New PointDouble
                tempPoint2 = New PointDouble
                ' Both members of a pair must be polylines; an arc or any other member type
                ' rejects the whole outline with False.
                If TypeOf graph Is PolyLineBlock AndAlso TypeOf graph2 Is PolyLineBlock Then '轮廓的外圈
                    ' 保证三个点
                    Dim ptBegin, ptEnd As PointDouble
                    ptBegin = New PointDouble
                    ptEnd = New PointDouble
                    graph.GetBegEndPoint(ptBegin, ptEnd)
                    Dim ptBegin2, ptEnd2 As PointDouble
                    ptBegin2 = New PointDouble
                    ptEnd2 = New PointDouble
                    graph2.GetBegEndPoint(ptBegin2, ptEnd2)
                    ' The four endpoint comparisons find the point the two members share. That
                    ' point becomes the vertex, and the members' other ends become the neighbours,
                    ' whatever direction each member was drawn in.
                    If ComponentMath.IsSamePoint(ptBegin, ptBegin2) Then
                        leftPoint2 = ptEnd
                        tempPoint2 = ptBegin
                        rightPoint2 = ptEnd2
                    Else
                        If ComponentMath.IsSamePoint(ptBegin, ptEnd2) Then
                            leftPoint2 = ptEnd
                            tempPoint2 = ptBegin
                            rightPoint2 = ptBegin2
                        Else
                            If ComponentMath.IsSamePoint(ptEnd, ptBegin2) Then
                                leftPoint2 = ptBegin
                                tempPoint2 = ptEnd
                                rightPoint2 = ptEnd2
                            Else
                                If ComponentMath.IsSamePoint(ptEnd, ptEnd2) Then
                                    leftPoint2 = ptBegin
                                    tempPoint2 = ptEnd
                                    rightPoint2 = ptBegin2
                                Else
                                    ' Members that share no endpoint cannot be walked as a closed
                                    ' chain, so only the area is returned.
                                    width = 0
                                    lenth = 0
                                    area = graphy.CalcArea
                                    Return False
                                End If
                            End If

                        End If

                    End If
                    ' From here on, the same corner and collinear counting as the polyline branch
                    ' is applied, with each member's length as the step.
                    angle2 = ComponentMath.GetTowLinesAngle(leftPoint2, rightPoint2, tempPoint2)
                    If ComponentMath.IsSameAngle(angle2, 180) Then
                        If num2 = 0 Then
                            lenth = lenth + ComponentMath.CalcDistance(leftPoint2, tempPoint2)
                        ElseIf num2 = 1 Then
                            width = width + ComponentMath.CalcDistance(leftPoint2, tempPoint2)
                        ElseIf num2 = 4 Then
                            lenth = lenth + ComponentMath.CalcDistance(leftPoint2, tempPoint2)
                        End If
                    ElseIf ComponentMath.IsSameAngle(angle2, 90) Then
                        If num2 = 0 Then
                            num2 = num2 + 1
                            lenth = lenth + ComponentMath.CalcDistance(leftPoint2, tempPoint2)
                        ElseIf num2 = 1 Then
                            num2 = num2 + 1
                            width = width + ComponentMath.CalcDistance(leftPoint2, tempPoint2)
                        Else
                            num2 = num2 + 1
                            If num2 > 4 Then
                                lenth = 0
                                width = 0
                                area = graphy.CalcArea
                                Return False
                            End If
                        End If
                    Else
                        lenth = 0
                        width = 0
                        area = graphy.CalcArea
                        Return False
                    End If
                Else
                    lenth = 0
                    width = 0
                    area = graphy.CalcArea
                    Return False
                End If
            Next
        Else
            ' Outlines that are neither polylines nor unions get an area but no length or width,
            ' and False.
            area = graphy.CalcArea
            Return False
        End If
        ' Reached only when the walk met no rejected angle and no more than four corners, so a
        ' True result goes with the measured length and width.
        area = graphy.CalcArea
        Return True
    End Function
    ''' <summary>
    ''' 仅计算轮廓的面积
    ''' </summary>
    ''' <param name="graphy"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Sub CalcArea(ByVal graphy As GraphicsBlock, ByRef FormulaArea As String, ByRef area As Double)
        ' A Nothing outline leaves area at 0 and does not assign FormulaArea.
        area = 0
        If graphy Is Nothing Then
            Exit Sub
        End If
        Dim newGraphy As GraphicsBlock = Nothing
        ' The outline is first converted into a combined form, and the type and point count of
        ' that result decide which branch runs.
        GraphicsMathLib.LayerObjectClass.UionObjToUnion(GraphicsMathLib.PubModule.CadObj, graphy, newGraphy) '把多边形转化为组合图元
        If TypeOf newGraphy Is PolyLineBlock Then
            Dim pLineBlock_temp As PolyLineBlock = newGraphy
            ' Four points are read as a rectangle: the length is from ps(0) to ps(1), and the
            ' width is the distance from ps(2) to that line. The area still comes from CalcArea.
            If pLineBlock_temp.ps.Length = 4 Then '成矩形的支柱、剪力墙封头
                Dim lenMax As Double = ComponentMath.CalcDistance(pLineBlock_temp.ps(0), pLineBlock_temp.ps(1))
                Dim width As Double = ComponentMath.GetPtToLine(pLineBlock_temp.ps(0), pLineBlock_temp.ps(1), pLineBlock_temp.ps(2))
                area = newGraphy.CalcArea '面积，单位（平方毫米）
                FormulaArea = "(" & CTDbl(lenMax / 1000) & "*" & CTDbl(width / 1000) & "" '计算公式
            ElseIf pLineBlock_temp.ps.Length = 5 Then '非规则的四边形
                ' Five points are handed to CalcFourLineArea, which receives the original outline
                ' rather than the converted one.
                CalcFourLineArea(graphy, FormulaArea, area)
            Else '大于本身是四边形
                area = newGraphy.CalcArea
                FormulaArea = CTDbl(area / 1000 / 1000)
            End If
        ElseIf TypeOf newGraphy Is UnionBlock Then
            ' Every combination of two members, arcs or not, ends with the plain converted area as
            ' its formula.
            If (CType(newGraphy, UnionBlock)).data.Count = 2 Then
                Dim b1 As GraphicsBlock = (CType(newGraphy, UnionBlock)).data(1)
                Dim b2 As GraphicsBlock = (CType(newGraphy, UnionBlock)).data(2)
                If TypeOf b1 Is ArcBlock Then
                    If TypeOf b2 Is ArcBlock Then
                        area = newGraphy.CalcArea
                        FormulaArea = CTDbl(area / 1000 / 1000)
                    Else
                        Dim spt As PointDouble = ComponentMath.GetOriginPtByMbr(b1.DblMbr)
                        Dim r As Double = ComponentMath.GetRadiusByMbr(b1.DblMbr)
                        Dim ang1 As Double = (CType(b1, ArcBlock)).EndAng
                        Dim ang2 As Double = (CType(b1, ArcBlock)).StartAng
                        area = newGraphy.CalcArea
                        FormulaArea = CTDbl(area / 1000 / 1000)
                    End If
                ElseIf TypeOf b2 Is ArcBlock Then
                    Dim spt As PointDouble = ComponentMath.GetOriginPtByMbr(b2.DblMbr)
                    Dim r As Double = ComponentMath.GetRadiusByMbr(b2.DblMbr)
                    Dim ang1 As Double = (CType(b2, ArcBlock)).EndAng
                    Dim ang2 As Double = (CType(b2, ArcBlock)).StartAng
                    area = newGraphy.CalcArea
                    FormulaArea = CTDbl(area / 1000 / 1000)
                Else
                    area = newGraphy.CalcArea
                    FormulaArea = CTDbl(area / 1000 / 1000)
                End If
            ElseIf (CType(newGraphy, UnionBlock)).data.Count = 3 Then
                ' For three members, lb and rb are the ends of data(1), and midPt is the end of
                ' data(2) that data(1) does not share. These points are used only when no member
                ' is an arc, so they are always filled when they are read.
                Dim lb, rb, midPt As PointDouble
                lb = New PointDouble
                rb = New PointDouble
                midPt = New PointDouble
                Dim i As Integer = 0
                Dim arcIn As Integer = 0
                For i = 1 To (CType(newGraphy, UnionBlock)).data.Count
                    If TypeOf (CType(newGraphy, UnionBlock)).data(i) Is ArcBlock Then '是圆弧的话就加1
                        arcIn = arcIn + 1
                    Else
                        If i = 1 Then
                            CType((CType(newGraphy, UnionBlock)).data(i), GraphicsBlock).GetBegEndPoint(lb, rb)
                        ElseIf i = 2 Then
                            Dim bp As PointDouble = New PointDouble
                            Dim ep As PointDouble = New PointDouble
                            CType((CType(newGraphy, UnionBlock)).data(i), GraphicsBlock).GetBegEndPoint(bp, ep)
                            ' Whichever end of data(2) touches data(1) is the shared corner, so
                            ' the other end is taken as the far point.
                            If ComponentMath.IsSamePoint(bp, lb) Or ComponentMath.IsSamePoint(bp, rb) Then
                                midPt = ep
                            Else
                                midPt = bp
                            End If
                        End If
                    End If
                Next
                ' Exactly one arc is handed to GetSXArea. Two or more arcs fall back to the
                ' converted area.
                If arcIn > 0 Then
                    If arcIn = 1 Then '如果只有1个圆弧
                        GetSXArea(newGraphy, FormulaArea, area)
                    Else
                        area = newGraphy.CalcArea
                        FormulaArea = CTDbl(area / 1000 / 1000)
                    End If

                Else
                    ' With three straight members, the base is the data(1) segment and the height
                    ' is the far point's distance from it. For example, a 500 base with a 300
                    ' height builds its formula from 500/1000 and 300/1000.
                    Dim width As Double = ComponentMath.CalcDistance(lb, rb)
                    Dim lenMax As Double = ComponentMath.GetPtToLine(lb, rb, midPt)
                    area = newGraphy.CalcArea '面积，单位（平方毫米）
                    FormulaArea = "(" & CTDbl(width / 1000) & "*" & CTDbl(lenMax / 1000) & "" '计算公式
                End If

            ElseIf (CType(graphy, UnionBlock)).data.Count = 4 Then
                ' This count test reads the original outline rather than the converted one, and
                ' passes it on to CalcFourLineArea.
                CalcFourLineArea(graphy, FormulaArea, area)
            Else
                area = newGraphy.CalcArea
                FormulaArea = CTDbl(area / 1000 / 1000)
            End If
        ElseIf TypeOf newGraphy Is EllipseBlock Then
            ' For an ellipse the formula is r times r times pi in metres, with the radius taken
            ' from the original outline's bounding box. The area comes from CalcArea.
            area = newGraphy.CalcArea
            Dim r As Double = ComponentMath.GetRadiusByMbr(graphy.DblMbr)
            FormulaArea = CTDbl(r / 1000) & "*" & CTDbl(r / 1000) & "*" & CTDbl(Math.PI)
        Else
            area = newGraphy.CalcArea
            FormulaArea = CTDbl(area / 1000 / 1000)
        End If
    End Sub
End Class
