' Works out how the current girder curEle meets each crossing girder in plan, and sums the results
' into ByRef totals. GetCrossGirderLength sorts out crossing girders that share an end point with
' curEle into endGirder0 and endGirder1. For each other crossing girder, it intersects curEle's
' centre line and outline with that girder's outline. Each overlap is then weighed by heights, the
' IsLL test, pole/wall regions and IsHaveBiggerGirder before adding to bigger, relater and
' crossGirderArea. Each girder that counts is also recorded in colGirderSolidElem, girderParam and
' col3DCheckId. GetSideOverLen separately sums the lengths of a line's pieces lying over a
' collection of OverObjClass regions; both methods read class state such as curEle, CurGraphy,
' m_doc, m_app, CadObj and width.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.PubModule

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    '''   获取交叉梁长度
    ''' </summary>
    ''' <param name="colCrossGirder"></param>
    ''' <param name="Poleobjs"></param>
    ''' <param name="bigger"></param>
    ''' <param name="relater"></param>
    ''' <remarks></remarks>
    Private Sub GetCrossGirderLength(ByVal colCrossGirder As Collection, ByVal Poleobjs() As GraphicsBlock, ByRef bigger As Double,
                                     ByRef relater As Double, ByRef endGirder0 As ElementArray,
                                     ByRef endGirder1 As ElementArray, ByRef girderParam As Collection,
                                     ByRef crossGirderArea As Double, ByRef colGirderSolidElem As Collection,
                                     ByRef col3DCheckId As Collection)
        ' Every call resets the three numeric outputs. girderParam and colGirderSolidElem are
        ' created when the caller passes Nothing. endGirder0, endGirder1 and col3DCheckId are used
        ' as passed, so the caller must supply live objects. An empty or missing colCrossGirder
        ' returns right after these resets.
        bigger = 0
        relater = 0
        crossGirderArea = 0
        If girderParam Is Nothing Then girderParam = New Collection
        If colGirderSolidElem Is Nothing Then colGirderSolidElem = New Collection
        If (colCrossGirder Is Nothing) OrElse (colCrossGirder.Count = 0) Then Exit Sub
        Dim colAllGirder As New Collection '梁集合
        ' colAllGirder holds every crossing girder plus curEle. It is only passed on to
        ' ConstructExtensionGirderAreaObj when an overlap is accepted.
        CopyCollection(colCrossGirder, colAllGirder)
        colAllGirder.Add(curEle)
        Dim curEleBottomH As Integer = 0
        Dim curEleUpH As Integer = 0
        ' GetQFAbsoluteUDHeight takes the top-height variable before the bottom one. The same
        ' argument order is used for each crossing girder in the loop.
        GetQFAbsoluteUDHeight(m_doc, m_app, curEle, curEleUpH, curEleBottomH)
        Dim curEleGraphy As GraphicsBlock = CurGraphy '当前梁线框
        Dim curEleArea As GraphicsBlock = ConstructGirderAreaObj(curEle) '当前梁的轮廓
        Dim curPoint0 As New PointDouble '梁端点0
        Dim curPoint1 As New PointDouble '梁端点1
        curEleGraphy.GetBegEndPoint(curPoint0, curPoint1)

        Dim EleDiameter As Double = 0
        ' EleDiameter is filled through the third argument of GetGriderHeight, with 0 passed for
        ' the fourth. The same slot is later read again as curGriderBottomH, and that comparison
        ' picks the branch for each overlap.
        GetGriderHeight(m_doc, curEle, EleDiameter, 0, m_app)

        ' Despite its name, preUpH later holds each overlap line's length truncated to Integer.
        ' That length is compared with EleDiameter and against 1.
        Dim preUpH As Integer = 0

        '判断当前梁是否为连梁
        Dim CheckClass As New Judgement
        Dim currIsLL As Boolean = CheckClass.IsLL(m_doc, curEle)
        Dim poleWallGirderAreaParam() As GraphicsBlock = Nothing
        If Poleobjs IsNot Nothing Then
            ' Array.Clone makes a shallow copy: a new array holding the same GraphicsBlock
            ' references. It stays Nothing when Poleobjs is Nothing.
            poleWallGirderAreaParam = CType(Poleobjs.Clone, GraphicsBlock())
        End If

        Dim bottomH As Integer
        Dim upH As Integer
        For Each eachEle As Element In colCrossGirder
            bottomH = 0
            upH = 0
            GetQFAbsoluteUDHeight(m_doc, m_app, eachEle, upH, bottomH)

            Dim eachEleDiameter As Double = 0

            ' A crossing girder is only considered when IsCross reports a crossing or when its top
            ' is at or above curEle's top. With OrElse, the height comparison is skipped once
            ' IsCross returns True. eachEleDiameter goes into IsCross and is later compared with
            ' EleDiameter.
            If IsCross(curEleBottomH, curEleUpH, bottomH, upH, eachEleDiameter) OrElse curEleUpH <= upH Then '梁有交叉，或者是梁在他上面

                Dim eachGraphy As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, eachEle) '梁线框
                '共用柱子，延长
                eachGraphy = GetExtendGirderLocation(eachGraphy, eachEle, Poleobjs, curEle)

                If eachGraphy IsNot Nothing Then
                    Dim eachP0 As New PointDouble, eachP1 As New PointDouble
                    eachGraphy.GetBegEndPoint(eachP0, eachP1)
                    ' End points within 3 units count as joined. A joined girder is only filed
                    ' into endGirder0 and/or endGirder1 and gets no overlap calculation. For
                    ' example, a girder whose eachP1 lies 2 units from curPoint1 goes to
                    ' endGirder1, and one touching both ends goes to both lists.
                    If CalcDistance(eachP0, curPoint0) < 3 OrElse CalcDistance(eachP1, curPoint0) < 3 OrElse CalcDistance(eachP0, curPoint1) < 3 OrElse CalcDistance(eachP1, curPoint1) < 3 Then  '与当前梁有端点相连
                        If CalcDistance(curPoint0, eachP0) < 3 OrElse CalcDistance(curPoint0, eachP1) < 3 Then
                            endGirder0.Append(eachEle)
                        End If
                        If CalcDistance(curPoint1, eachP0) < 3 OrElse CalcDistance(curPoint1, eachP1) < 3 Then
                            endGirder1.Append(eachEle)
                        End If
                    Else
                        Dim eachIsLL As Boolean = CheckClass.IsLL(m_doc, eachEle)
                        Dim PreIsLine As Boolean = False
                        ' If curEle passes IsLL, only crossing girders that also pass IsLL go on,
                        ' with PreIsLine set. Otherwise an IsLL crossing girder only sets
                        ' PreIsLine. PreIsLine is declared once per girder, so once True it stays
                        ' True for all of that girder's later overlaps.
                        If currIsLL Then '当前梁是连梁，才可以计算叠梁宽度
                            If eachIsLL = True Then '如果要计算的梁也是连梁，才计算叠梁宽度
                                PreIsLine = True
                            Else
                                Continue For
                            End If
                        Else
                            If eachIsLL = True Then '如果要计算的梁是连梁，则梁面积不计入梁总面积
                                PreIsLine = True
                            End If
                        End If

                        Dim eachBottomMatchH As Boolean = True  '判断高程是否符合条件
                        ' Bottoms within 5 units match. For example, 3000 against 3004 matches,
                        ' while 3000 against 3005 does not.
                        If Math.Abs(curEleBottomH - bottomH) >= 5 Then eachBottomMatchH = False
                        Dim eachbottomToCenter As Boolean = False
                        ' The range is inclusive: with upH 2800, bottomH 3000 and curEleUpH 2900
                        ' the flag is True, and it is also True at exactly 2800 or 3000.
                        If curEleUpH >= upH AndAlso curEleUpH <= bottomH Then eachbottomToCenter = True
                        Dim eachArea As GraphicsBlock = Nothing
                        eachArea = ConstructGirderAreaObj(eachEle)  '梁轮廓


                        ' Overlaps are only measured when neither girder is found by
                        ' HaveGirderUnderWall against the other at this object's width, and the
                        ' two lines are not parallel.
                        If Not HaveGirderUnderWall(curEleGraphy, CType(Me.width, Integer), eachGraphy) AndAlso
                            Not HaveGirderUnderWall(eachGraphy, CType(Me.width, Integer), curEleGraphy) AndAlso
                            Not IsParallelObj(curEleGraphy, eachGraphy) Then  '梁下面不叠加墙时，才计算梁的长度
                            '计算搭接的梁的信息，并计入总面积，防止叠梁时，计入重复面积
                            Dim eachOverLine() As GraphicsBlock = Nothing
                            Dim eachAreaOverEachArea() As GraphicsBlock = Nothing
                            ' eachOverLine receives the pieces of curEle's centre line lying over
                            ' the crossing girder's outline. eachAreaOverEachArea receives the
                            ' regions shared by the two outlines, and the step below needs both.
                            GetOverObj1Graphy(CadObj, curEleGraphy, eachArea, eachOverLine)

                            OverlayClass.GetOverGraphy(CadObj, curEleArea, eachArea, eachAreaOverEachArea)

                            '梁面积 20170824
                            If eachOverLine IsNot Nothing AndAlso eachAreaOverEachArea IsNot Nothing Then
                                ' Each overlap line is paired with the first overlap region it
                                ' lies over, and then the loop exits. Side lines are taken from
                                ' that region's UnionBlock data when they are parallel to curEle's
                                ' line and lie on curEle's outline. If no region matches, overArea
                                ' and overSideLine are left unset.
                                Dim girderOverClassList As New Collection
                                For Each oneOverLine As GraphicsBlock In eachOverLine
                                    Dim oneOverClass As New GirderOverClass
                                    oneOverClass.overLine = oneOverLine
                                    For Each temArea As GraphicsBlock In eachAreaOverEachArea
                                        If IsLineOverAreaGraphy(oneOverLine, temArea) Then
                                            oneOverClass.overArea = temArea
                                            For Each oneSideLine As GraphicsBlock In CType(temArea, UnionBlock).data
                                                If IsParallelObj(oneSideLine, curEleGraphy) AndAlso IsOnObjPath(curEleArea, oneSideLine) Then
                                                    If oneOverClass.overSideLine Is Nothing Then
                                                        ' The side-line array grows by one slot per match:
                                                        ' ReDim (0) for the first, then ReDim Preserve to
                                                        ' Length, which keeps the earlier entries.
                                                        ReDim oneOverClass.overSideLine(0)
                                                    Else
                                                        ReDim Preserve oneOverClass.overSideLine(oneOverClass.overSideLine.Length)
                                                    End If
                                                    oneOverClass.overSideLine(oneOverClass.overSideLine.Length - 1) = oneSideLine
                                                End If
                                            Next
                                            Exit For
                                        End If
                                    Next
                                    ' Every overlap line is added to the list, whether or not a
                                    ' region was matched for it.
                                    girderOverClassList.Add(oneOverClass)
                                Next
                                If girderOverClassList.Count <> 0 Then
                                    For Each eachOverClass As GirderOverClass In girderOverClassList
                                        Dim oneOverLine As GraphicsBlock = eachOverClass.overLine
                                        Dim oneOverArea As GraphicsBlock = eachOverClass.overArea
                                        Dim oneOverSideLine() As GraphicsBlock = eachOverClass.overSideLine

                                        Dim l As Integer = 0
                                        Dim eachOverWall As Boolean = False
                                        ' One pole/wall region overlapping the overlap area is
                                        ' enough to set eachOverWall. Every branch below then
                                        ' leaves bigger and relater unchanged for this overlap and
                                        ' sets PreIsLine instead.
                                        If poleWallGirderAreaParam IsNot Nothing Then
                                            For l = 0 To poleWallGirderAreaParam.Length - 1
                                                If IsOverGraphy(poleWallGirderAreaParam(l), oneOverArea) Then
                                                    eachOverWall = True
                                                    Exit For
                                                End If
                                            Next
                                        End If

                                        preUpH = CType(oneOverLine.CalcLen, Integer)
                                        Dim eachOverLineP0 As New PointDouble, eachOverLineP1 As New PointDouble
                                        oneOverLine.GetBegEndPoint(eachOverLineP0, eachOverLineP1)

                                        Dim curGriderBottomH As Integer = 0
                                        Dim curGriderUpH As Integer = 0
                                        ' curEle's heights are fetched again for every overlap.
                                        ' curGriderBottomH is checked against EleDiameter to pick
                                        ' the branch, and curGriderUpH is used in the ElseIf.
                                        GetGriderHeight(m_doc, curEle, curGriderBottomH, curGriderUpH, m_app)
                                        ' Items are added without keys in a fixed order: element,
                                        ' both end points, bottomH, upH, curGriderBottomH and the
                                        ' overlap region. A reader of this collection can only go
                                        ' by position.
                                        Dim eachGirderParam As New Collection
                                        eachGirderParam.Add(eachEle)
                                        eachGirderParam.Add(eachP0)
                                        eachGirderParam.Add(eachP1)
                                        eachGirderParam.Add(bottomH)
                                        eachGirderParam.Add(upH)
                                        eachGirderParam.Add(curGriderBottomH)
                                        eachGirderParam.Add(oneOverArea)
                                        Dim biggerEle As Element = Nothing

                                        Dim canUnionArea0 As Boolean = False

                                        If Math.Abs(EleDiameter - curGriderBottomH) < PRECISION Then '当前梁在轮廓梁上方
                                            Dim curWidth As Double = 1
                                            ' curWidth starts at 1 and goes to IsHaveBiggerGirder
                                            ' along with canUnionArea0 and biggerEle. When union
                                            ' is allowed and the height test passes, bigger grows
                                            ' by curWidth. For example, a curWidth of 2 adds 2 and
                                            ' also records the girder's id because 2 > 1.
                                            If IsHaveBiggerGirder(eachGirderParam, curEleArea, curEle, biggerEle, canUnionArea0, curWidth) Then
                                                If canUnionArea0 Then
                                                    If (eachbottomToCenter OrElse Math.Abs(EleDiameter - preUpH) < PRECISION) And Not eachOverWall Then
                                                        '当前梁比轮廓梁大，需要把重叠的梁面积，累加上
                                                        bigger += curWidth
                                                        If curWidth > 1 Then
                                                            ' Collection.Add raises an error on a duplicate key,
                                                            ' so the id string is checked with Contains before
                                                            ' adding.
                                                            If Not col3DCheckId.Contains(eachEle.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(eachEle.Id.IntegerValue, CType(eachEle.Id.IntegerValue, String))
                                                            End If
                                                        End If
                                                    Else
                                                        PreIsLine = True
                                                    End If
                                                    ' colGirderSolidElem is filled without keys, so a
                                                    ' girder with several overlaps appears once per
                                                    ' overlap.
                                                    colGirderSolidElem.Add(eachEle)
                                                    ' oneOverLine is replaced by the extension outline
                                                    ' only after the totals have used it. The
                                                    ' replacement is what AddGirderParam stores.
                                                    oneOverLine = ConstructExtensionGirderAreaObj(eachEle, eachGraphy, colAllGirder, Poleobjs)
                                                    AddGirderParam(eachEle, oneOverLine, bottomH, upH, girderParam, poleWallGirderAreaParam)
                                                ElseIf eachEle.Id = biggerEle.Id Then
                                                    If (eachbottomToCenter OrElse Math.Abs(EleDiameter - preUpH) < PRECISION) And Not eachOverWall Then
                                                        '当前梁比轮廓梁大，需要把重叠的梁面积，累加上
                                                        bigger += 1
                                                        If curWidth > 1 Then
                                                            If Not col3DCheckId.Contains(eachEle.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(eachEle.Id.IntegerValue, CType(eachEle.Id.IntegerValue, String))
                                                            End If
                                                        End If
                                                    Else
                                                        PreIsLine = True
                                                    End If
                                                    colGirderSolidElem.Add(eachEle)
                                                    oneOverLine = ConstructExtensionGirderAreaObj(eachEle, eachGraphy, colAllGirder, Poleobjs)
                                                    AddGirderParam(eachEle, oneOverLine, bottomH, upH, girderParam, poleWallGirderAreaParam)
                                                End If
                                            Else
                                                ' When IsHaveBiggerGirder returns False, the value
                                                ' left in curWidth is added, 1 unless the call
                                                ' changed it.
                                                If (eachbottomToCenter OrElse Math.Abs(EleDiameter - preUpH) < PRECISION) And Not eachOverWall Then
                                                    '当前梁比轮廓梁大，需要把重叠的梁面积，累加上
                                                    bigger += curWidth
                                                    If curWidth > 1 Then
                                                        If Not col3DCheckId.Contains(eachEle.Id.IntegerValue.ToString) Then
                                                            col3DCheckId.Add(eachEle.Id.IntegerValue, CType(eachEle.Id.IntegerValue, String))
                                                        End If
                                                    End If
                                                Else
                                                    PreIsLine = True
                                                End If
                                                colGirderSolidElem.Add(eachEle)
                                                oneOverLine = ConstructExtensionGirderAreaObj(eachEle, eachGraphy, colAllGirder, Poleobjs)
                                                AddGirderParam(eachEle, oneOverLine, bottomH, upH, girderParam, poleWallGirderAreaParam)
                                            End If
                                        ElseIf EleDiameter > curGriderUpH Then '当前梁在轮廓梁下方
                                            If PreIsLine Then '并且是连梁，则可以计算叠梁宽度
                                                If Math.Abs(EleDiameter - eachEleDiameter) < PRECISION And Not eachOverWall Then
                                                    ' relater gets the full overlap length, read before
                                                    ' oneOverLine is overwritten further down. The id is
                                                    ' recorded only when that length is over 1.
                                                    relater += oneOverLine.CalcLen
                                                    If preUpH > 1 Then
                                                        If Not col3DCheckId.Contains(eachEle.Id.IntegerValue.ToString) Then
                                                            col3DCheckId.Add(eachEle.Id.IntegerValue, CType(eachEle.Id.IntegerValue, String))
                                                        End If
                                                    End If
                                                Else
                                                    PreIsLine = True
                                                End If
                                                colGirderSolidElem.Add(eachEle)
                                                oneOverLine = ConstructExtensionGirderAreaObj(eachEle, eachGraphy, colAllGirder, Poleobjs)
                                                AddGirderParam(eachEle, oneOverLine, bottomH, upH, girderParam, poleWallGirderAreaParam)
                                            End If
                                        Else
                                            Dim CurCrossBigger As Double = 1
                                            ' In the remaining case, the height test is either
                                            ' bottoms within 5 units or EleDiameter equal to
                                            ' eachEleDiameter, with no pole/wall overlap.
                                            If IsHaveBiggerGirder(eachGirderParam, curEleArea, curEle, biggerEle, canUnionArea0, CurCrossBigger) Then
                                                If canUnionArea0 Then
                                                    If (eachBottomMatchH OrElse Math.Abs(EleDiameter - eachEleDiameter) < PRECISION) And Not eachOverWall Then
                                                        ' With union allowed, the length is split by the
                                                        ' factor from IsHaveBiggerGirder. For example, a
                                                        ' 600-unit overlap with CurCrossBigger 2 adds 300 to
                                                        ' relater.
                                                        relater += (oneOverLine.CalcLen / CurCrossBigger)
                                                        If preUpH > 1 Then
                                                            If Not col3DCheckId.Contains(eachEle.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(eachEle.Id.IntegerValue, CType(eachEle.Id.IntegerValue, String))
                                                            End If
                                                        End If
                                                    Else
                                                        PreIsLine = True
                                                    End If
                                                    colGirderSolidElem.Add(eachEle)
                                                    oneOverLine = ConstructExtensionGirderAreaObj(eachEle, eachGraphy, colAllGirder, Poleobjs)
                                                    AddGirderParam(eachEle, oneOverLine, bottomH, upH, girderParam, poleWallGirderAreaParam)
                                                ElseIf eachEle.Id = biggerEle.Id Then '相等梁
                                                    If (eachBottomMatchH OrElse Math.Abs(EleDiameter - eachEleDiameter) < PRECISION) And Not eachOverWall Then
                                                        ' When the crossing girder is itself biggerEle, the
                                                        ' whole overlap length is added with no division.
                                                        relater += oneOverLine.CalcLen
                                                        If preUpH > 1 Then
                                                            If Not col3DCheckId.Contains(eachEle.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(eachEle.Id.IntegerValue, CType(eachEle.Id.IntegerValue, String))
                                                            End If
                                                        End If
                                                    Else
                                                        PreIsLine = True
                                                    End If
                                                    colGirderSolidElem.Add(eachEle)
                                                    oneOverLine = ConstructExtensionGirderAreaObj(eachEle, eachGraphy, colAllGirder, Poleobjs)
                                                    AddGirderParam(eachEle, oneOverLine, bottomH, upH, girderParam, poleWallGirderAreaParam)
                                                End If
                                            Else
                                                If (eachBottomMatchH OrElse Math.Abs(EleDiameter - eachEleDiameter) < PRECISION) And Not eachOverWall Then
                                                    ' When IsHaveBiggerGirder returns False, the whole
                                                    ' overlap length is added as well.
                                                    relater += oneOverLine.CalcLen
                                                    If preUpH > 1 Then
                                                        If Not col3DCheckId.Contains(eachEle.Id.IntegerValue.ToString) Then
                                                            col3DCheckId.Add(eachEle.Id.IntegerValue, CType(eachEle.Id.IntegerValue, String))
                                                        End If
                                                    End If
                                                Else
                                                    PreIsLine = True
                                                End If
                                                colGirderSolidElem.Add(eachEle)
                                                oneOverLine = ConstructExtensionGirderAreaObj(eachEle, eachGraphy, colAllGirder, Poleobjs)
                                                AddGirderParam(eachEle, oneOverLine, bottomH, upH, girderParam, poleWallGirderAreaParam)
                                            End If
                                        End If

                                        ' For girders with PreIsLine set, each overlap region's
                                        ' area, less whatever pole/wall regions cover, may go into
                                        ' crossGirderArea. If no region was matched, the starting
                                        ' area is 0.
                                        If PreIsLine = True Then
                                            Dim eachOverArea As Double = 0
                                            If oneOverArea IsNot Nothing Then
                                                eachOverArea = oneOverArea.CalcArea
                                            End If
                                            Dim eachAreaOverOtherA() As GraphicsBlock = Nothing
                                            GraphyMath.GetOverGraphy(CadObj, oneOverArea, poleWallGirderAreaParam, eachAreaOverOtherA)

                                            If eachAreaOverOtherA IsNot Nothing AndAlso eachAreaOverOtherA.Count > 0 Then
                                                For Each iO As GraphicsBlock In eachAreaOverOtherA
                                                    ' Each covered piece is subtracted separately, so
                                                    ' pieces that overlap each other are subtracted
                                                    ' twice.
                                                    eachOverArea -= iO.CalcArea
                                                Next
                                            End If
                                            ' The result is clamped at zero. For example, 0.5
                                            ' minus pieces of 0.2 and 0.4 gives -0.1, which
                                            ' becomes 0.
                                            If eachOverArea < 0 Then eachOverArea = 0
                                            ' Only crossing girders whose top-to-bottom range
                                            ' contains curEle's top add their area to
                                            ' crossGirderArea.
                                            If eachbottomToCenter Then
                                                crossGirderArea += eachOverArea
                                            End If

                                            ' The id is recorded for every girder with PreIsLine
                                            ' set, whether or not its area was added.
                                            If Not col3DCheckId.Contains(eachEle.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(eachEle.Id.IntegerValue, CType(eachEle.Id.IntegerValue, String))
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' The result is the summed length of the lineGraphy pieces lying over the given regions, after
    ''' GetOrderObjParamWithoutRepeat has processed them. It returns 0 when the collection is
    ''' Nothing or empty, or when nothing overlaps.
    ''' </summary>
    Private Function GetSideOverLen(ByVal lineGraphy As GraphicsBlock, ByVal poleWallGirderAreaParam As Collection) As Double
        Dim preSortList As New Collection
        If poleWallGirderAreaParam IsNot Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            Dim poleWallGirderOverArea() As GraphicsBlock = Nothing
            For Each eachParam As OverObjClass In poleWallGirderAreaParam
                ' Entries with no object, a DBNull id or an id of 0 are skipped before any overlap
                ' is computed.
                If eachParam.obj IsNot Nothing AndAlso Not IsDBNull(eachParam.id) AndAlso eachParam.id <> 0 Then
                    ' The same output array is passed for every entry. GetOverObj1Graphy fills it
                    ' with the parts of lineGraphy over this entry's region.
                    GetOverObj1Graphy(CadObj, lineGraphy, eachParam.obj, poleWallGirderOverArea)
                    If poleWallGirderOverArea IsNot Nothing Then
                        For Each eachOverGraphy As GraphicsBlock In poleWallGirderOverArea
                            ' Each overlap piece becomes a new OverObjClass that keeps the source
                            ' entry's heights and id and gets priority 0.
                            Dim eachOverObjClass As New OverObjClass
                            eachOverObjClass.obj = eachOverGraphy
                            eachOverObjClass.upHeight = eachParam.upHeight
                            eachOverObjClass.downHeight = eachParam.downHeight
                            eachOverObjClass.id = eachParam.id
                            eachOverObjClass.priority = 0
                            preSortList.Add(eachOverObjClass)
                        Next
                    End If
                End If
            Next
        End If

        Dim eachOverLen As Double = 0
        Dim orderObjParam As Collection = Nothing
        ' All pieces from all entries go to GetOrderObjParamWithoutRepeat together with the line,
        ' and it fills orderObjParam.
        GetOrderObjParamWithoutRepeat(lineGraphy, preSortList, orderObjParam)

        If orderObjParam IsNot Nothing AndAlso orderObjParam.Count > 0 Then
            For Each eachParam As OverObjClass In orderObjParam
                ' Only entries with a non-zero id add their piece length to the total.
                If eachParam.id <> 0 Then
                    eachOverLen += eachParam.obj.CalcLen
                End If
            Next
        End If

        Return eachOverLen

    End Function

End Class
