' Works out the bottom-rebar area of a girder: each rebar line contributes its length times the
' girder height, and then the parts covered by crossing floors, columns, walls and end girders at
' overlapping elevations are taken away. GetGirderDTAreaByEntity calls
' GetGirderDTPoleWallGirderAreaParam once to collect the plan shapes and absolute heights of the
' crossing columns, walls and end girders. For each rebar line it then calls GetLevelLineGraphy,
' which clips the line against those shapes and against the crossing floors and their holes,
' giving segments tagged with heights and elements. The segments are grouped by elevation and
' flattened into four-item records (segment, up height, down height, element id). They are
' deducted segment by segment: hole segments are added back, and every deducted element id is
' recorded for the caller. All three methods read the document and application through the shared
' m_doc and m_app fields.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib.GraphyMath
Imports GraphicsMathLib.OverlayClass

Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy


    ''' <summary>
    ''' 获取钢筋占用实体面积_梁底筋
    ''' </summary>
    ''' <param name="girderinfo">面积梁</param>
    ''' <param name="isSubBoard">是否扣除楼板</param>
    ''' <param name="colCrossFloor">相交的楼板</param>
    ''' <param name="xs">厚度系数，扣减时的系数，主要是梳齿板估算扣减厚度，可以设为1</param>
    ''' <param name="colCrossPole">相交的柱子</param>
    ''' <param name="colCrossRFQPole">相交的人防区柱子</param>
    ''' <param name="colCrossTwall">相交的墙</param>
    ''' <param name="dtLines">梁底筋线</param>
    ''' <param name="endCrossGirder">相交的端头梁</param>
    ''' <param name="col3DCheckId">参与扣减的构件编号</param>
    ''' <returns></returns>
    ''' <remarks>2019年10月17日调整计算算法，逐个的扣减，不考虑合并扣减后的面积</remarks>
    Private Function GetGirderDTAreaByEntity(ByVal girderinfo As GirderCalcInfo, ByVal isSubBoard As Boolean, ByVal colCrossFloor As Collection, ByVal xs As Double, ByVal colCrossPole As Collection, ByVal colCrossRFQPole As Collection, ByVal colCrossTwall As Collection, ByVal dtLines() As GraphicsBlock, ByVal endCrossGirder As Collection, ByRef col3DCheckId As Collection) As Double
        ' With no rebar lines the area is 0, and col3DCheckId is returned untouched.
        If dtLines Is Nothing OrElse dtLines.Length = 0 Then Return 0
        Dim result As Double
        '根据相交的板，柱，梁，以及没有折弯的板 来计算实体面积
        '计算长度
        Dim girderLen As Double = 0#
        '计算高度
        Dim girderHeight As Double = girderinfo.height
        '计算宽度
        Dim girderWidth As Double = girderinfo.width
        '获取梁的上下高度 不带降板的下降高度
        Dim girderUpHeight As Double = girderinfo.upHeight
        Dim girderDownHeight As Double = girderinfo.downHeight
        '获取面积
        Dim girderAreaGraphy As GraphicsBlock = girderinfo.areaObj


        '处理梁上相交的 梁 通梁  柱 墙 和板, 同时将墙和梁进行处理按立面进行 扣减计算
        Dim poleWallGirderLineGraphy As Collection = GetGirderDTPoleWallGirderAreaParam(girderinfo, colCrossPole, colCrossRFQPole, endCrossGirder, colCrossTwall)

        '先准备好要查找的Parameter
        Dim boardAreaParamNmaeList As Collection = New Collection
        ' Each name is added with itself as the key, so adding the same name twice would throw.
        ' These floor names and the wall names below are passed unchanged to
        ' GetOrderObjParamWithoutRepeat for every segment group.
        boardAreaParamNmaeList.Add("板混凝土体积", "板混凝土体积")
        boardAreaParamNmaeList.Add("楼板钢筋面积", "楼板钢筋面积")
        boardAreaParamNmaeList.Add("板钢筋面积", "板钢筋面积")
        boardAreaParamNmaeList.Add("板模板面积", "板模板面积")
        boardAreaParamNmaeList.Add("板的面积", "板的面积")

        '先准备好要查找的Parameter
        Dim poleWallAreaParamNmaeList As Collection = New Collection
        ' Same keyed pattern for the wall parameter names used by GetOrderObjParamWithoutRepeat.
        poleWallAreaParamNmaeList.Add("墙混凝土体积", "墙混凝土体积")
        poleWallAreaParamNmaeList.Add("墙钢筋笼体积", "墙钢筋笼体积")
        poleWallAreaParamNmaeList.Add("墙筋面积", "墙筋面积")
        poleWallAreaParamNmaeList.Add("墙模板面积", "墙模板面积")


        ' Each rebar line is handled independently: its full face is added first, and then its own
        ' overlaps are deducted from the running total.
        For Each lineGraphy As GraphicsBlock In dtLines
            '计算长度
            girderLen = girderLen + lineGraphy.CalcLen() * girderHeight

            '获取要扣减的线
            Dim tmparea As Collection = Nothing
            ' isSpecial True keeps the column, wall and end-girder segments even when no floor
            ' crosses the girder. isLL False keeps segments lying on a floor boundary. tmparea
            ' comes back holding the segments that fall inside floor holes.
            Dim heightGraphylines As Collection = GetLevelLineGraphy(girderinfo, True, xs, lineGraphy, poleWallGirderLineGraphy, colCrossFloor, tmparea, False)

            '处理带高度的线
            Dim heightorderGraphylines As Collection = OrderLineGraphysByElevation(heightGraphylines)
            If heightorderGraphylines Is Nothing = False Then
                For Each graphylines As Collection In heightorderGraphylines
                    If graphylines.Count <> 0 Then
                        ' Flattened into four consecutive items per segment: line, up height, down
                        ' height, element id. The m to m + 3 reads below depend on exactly this
                        ' order.
                        Dim simpleGraphylines As New Collection
                        For Each oneLineGraphy As LevelLineGraphy In graphylines
                            '将对象按照键可获取的线加入,方便求重叠
                            simpleGraphylines.Add(oneLineGraphy.lineGraphy, , Nothing, Nothing)
                            simpleGraphylines.Add(oneLineGraphy.upheight, , Nothing, Nothing)
                            simpleGraphylines.Add(oneLineGraphy.downheight, , Nothing, Nothing)
                            simpleGraphylines.Add(oneLineGraphy.elem.Id.IntegerValue, , Nothing, Nothing)
                        Next

                        Dim orderRg As Collection = Nothing
                        ' orderRg is filled with records in the same four-item layout, built from
                        ' this group's segments along the current rebar line.
                        GetOrderObjParamWithoutRepeat(lineGraphy, _
                                                        boardAreaParamNmaeList, _
                                                        poleWallAreaParamNmaeList, _
                                                        simpleGraphylines, _
                                                        orderRg)

                        If orderRg Is Nothing = False AndAlso orderRg.Count > 0 Then
                            ' Step 4 visits one record per pass: m is the segment, m + 1 the up
                            ' height, m + 2 the down height, m + 3 the element id.
                            For m As Integer = 1 To orderRg.Count Step 4

                                ' Records with element id 0 carry no element and are skipped.
                                If Not orderRg.Item(m + 3) = 0 Then
                                    ' The element's component class decides how it is deducted. An
                                    ' empty class name means the element is not a recognised
                                    ' component and adds nothing.
                                    Dim boardtype As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CType(orderRg.Item(m + 3), Integer))), m_doc, "CPTCalc")
                                    '过滤到其他构件
                                    If boardtype = "" Then Continue For

                                    '判断是否扣除板，根据创建参数
                                    Dim cutboardply As Integer = 0
                                    '获取两者是否相交以及相交体积
                                    If IsCross(CType(girderUpHeight, Integer), _
                                                CType(girderDownHeight, Integer), _
                                                CType(orderRg.Item(m + 1), Integer), _
                                                CType(orderRg.Item(m + 2), Integer), _
                                                cutboardply) = True Then

                                        '将高度超过1000的计算扣减厚度系数
                                        If boardtype = "楼板" Then


                                            ' For a floor whose up and down heights are more than
                                            ' 1000 apart, the thickness by type replaces the
                                            ' IsCross value. Example: up 5000 and down 3800 give
                                            ' 1200, so the type thickness is used.
                                            If Math.Abs(orderRg.Item(m + 1) - orderRg.Item(m + 2)) > 1000 Then
                                                cutboardply = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(CType(orderRg.Item(m + 3), Integer))))

                                            End If
                                        End If


                                        ' Example: a 6000 segment with a deducted thickness of 120
                                        ' removes 720,000, so 4,800,000 becomes 4,080,000.
                                        girderLen = girderLen - CType(orderRg.Item(m), GraphicsBlock).CalcLen() * cutboardply
                                        '加入到列表
                                        If col3DCheckId.Contains(orderRg.Item(m + 3).ToString) = False Then
                                            col3DCheckId.Add(orderRg.Item(m + 3), orderRg.Item(m + 3).ToString)
                                        End If

                                    End If

                                End If
                            Next
                        End If
                    End If
                Next

            End If

            '处理带高度的线
            Dim heightorderGraphylines1 As Collection = OrderLineGraphysByElevation(tmparea)
            If heightorderGraphylines1 Is Nothing = False Then
                For Each graphylines As Collection In heightorderGraphylines1
                    If graphylines.Count <> 0 Then
                        Dim simpleGraphylines As New Collection
                        For Each oneLineGraphy As LevelLineGraphy In graphylines
                            '将对象按照键可获取的线加入,方便求重叠
                            simpleGraphylines.Add(oneLineGraphy.lineGraphy, , Nothing, Nothing)
                            simpleGraphylines.Add(oneLineGraphy.upheight, , Nothing, Nothing)
                            simpleGraphylines.Add(oneLineGraphy.downheight, , Nothing, Nothing)
                            simpleGraphylines.Add(oneLineGraphy.elem.Id.IntegerValue, , Nothing, Nothing)
                        Next

                        Dim orderRg As Collection = Nothing
                        GetOrderObjParamWithoutRepeat(lineGraphy, _
                                                        boardAreaParamNmaeList, _
                                                        poleWallAreaParamNmaeList, _
                                                        simpleGraphylines, _
                                                        orderRg)

                        If orderRg Is Nothing = False AndAlso orderRg.Count > 0 Then
                            For m As Integer = 1 To orderRg.Count Step 4

                                If Not orderRg.Item(m + 3) = 0 Then
                                    '过滤到其他构件
                                    If ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CType(orderRg.Item(m + 3), Integer))), m_doc, "CPTCalc") <> "楼板" Then Continue For

                                    '判断是否扣除板，根据创建参数
                                    Dim cutboardply As Integer = 0
                                    '获取两者是否相交以及相交体积
                                    If IsCross(CType(girderUpHeight, Integer), _
                                                CType(girderDownHeight, Integer), _
                                                CType(orderRg.Item(m + 1), Integer), _
                                                CType(orderRg.Item(m + 2), Integer), _
                                                cutboardply) = True Then
                                        '将高度超过1000的计算扣减厚度系数
                                        If Math.Abs(orderRg.Item(m + 1) - orderRg.Item(m + 2)) > 1000 Then
                                            ' Same thickness rule as for the deduction: a span
                                            ' over 1000 uses the floor's thickness by type.
                                            cutboardply = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(CType(orderRg.Item(m + 3), Integer))))
                                        End If


                                        ' Adds back hole length × thickness. Example: a 500 hole
                                        ' segment with a thickness of 120 restores 60,000.
                                        girderLen = girderLen + CType(orderRg.Item(m), GraphicsBlock).CalcLen() * cutboardply

                                    End If

                                End If
                            Next
                        End If
                    End If
                Next

            End If

        Next

        ' Overlapping deductions can exceed the gross face, so the result is clamped to zero.
        If girderLen < 0 Then girderLen = 0

        result = girderLen


        Return result
    End Function

    ''' <summary>
    ''' 获取与梁线相交的楼板、柱、墙等构件的标高线段
    ''' </summary>
    ''' <param name="girderinfo"></param>
    ''' <param name="isSpecial">为True时没有相交楼板也继续处理</param>
    ''' <param name="xs"></param>
    ''' <param name="lineGraphy"></param>
    ''' <param name="poleWallGirderAreaParam"></param>
    ''' <param name="colCrossFloor"></param>
    ''' <param name="colFloorHoleLevelGraphy">板上的洞口集合，要排掉</param>
    ''' <param name="isLL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLevelLineGraphy(ByVal girderinfo As GirderCalcInfo, _
                                        ByVal isSpecial As Boolean, _
                                        ByVal xs As Double, _
                                        ByVal lineGraphy As GraphicsBlock, _
                                        ByVal poleWallGirderAreaParam As Collection, _
                                        ByVal colCrossFloor As Collection, _
                                        ByRef colFloorHoleLevelGraphy As Collection, _
                                        ByVal isLL As Boolean) As Collection
        '初始化一个空的集合线
        Dim returnGraphylines As New Collection

        ' Clips one rebar line against the crossing floors, floor holes, columns, walls and end
        ' girders, and returns LevelLineGraphy segments tagged with their heights and elements.
        ' When isSpecial is False and no floor crosses the girder, an empty collection is returned
        ' before colFloorHoleLevelGraphy is reset, so that argument keeps whatever the caller
        ' passed in.
        If isSpecial = False Then
            If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then Return returnGraphylines
        End If
        ' Past this point the hole list always starts empty, so hole segments from an earlier
        ' rebar line never carry over.
        colFloorHoleLevelGraphy = New Collection

        '获取梁的上下高度 不带降板的下降高度
        Dim girderUpHeight As Double = girderinfo.upHeight
        Dim girderDownHeight As Double = girderinfo.downHeight
        '获取梁的中线
        Dim girderLineGraphy As GraphicsBlock = girderinfo.lineObj
        '获取面积
        Dim girderAreaGraphy As GraphicsBlock = girderinfo.areaObj


        ' Only floors that overlap the girder vertically and have a bottom area contribute
        ' segments or holes.
        If colCrossFloor Is Nothing = False AndAlso colCrossFloor.Count > 0 Then
            '处理平面相交的板
            For Each Elem As Element In colCrossFloor
                '获取扣减该板的厚度系数，用在不同标高的板求交，或者不同标高的梁求交
                Dim bxs As Double = 1.0
                ' A FamilyInstance floor keeps factor 1, and other floors get their own factor.
                ' When the girder's xs is not 1 but the floor's factor is 1, the floor is skipped.
                If TypeOf Elem Is FamilyInstance = False Then
                    bxs = BoardClass.GetBoardXS(Elem.Document, m_app, Elem, False)
                End If

                '梁的系数不为1而板的系数为1时不扣减
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(bxs - 1) < 0.0001 Then Continue For


                ' Integer heights, so the Double results assigned below are rounded to whole
                ' millimetres.
                Dim boardUpHeight As Integer = 0
                Dim boardDownHeight As Integer = 0

                ' A floor with factor 1 uses its absolute heights. Otherwise its heights come from
                ' its bounding box and its thickness by type.
                If Math.Abs(bxs - 1) < 0.0001 Then
                    GetBoardAbsoluteUDHeight(m_doc, Elem, boardUpHeight, boardDownHeight)
                Else
                    '获取板的厚度
                    Dim ply As Double = GetBoardPlyByType(m_doc, Elem)

                    ' The bounding box is taken in the floor's owner view, and its Z values in
                    ' feet are multiplied by 304.8 to give millimetres.
                    Dim bd As BoundingBoxXYZ = Elem.BoundingBox(m_doc.GetElement(Elem.OwnerViewId))
                    Dim boardTopHeight As Double = bd.Max.Z * 304.8
                    Dim boardBottomHeight As Double = bd.Min.Z * 304.8
                    ' With no thickness by type, the box top and bottom are used directly.
                    If ply = 0 Then
                        boardUpHeight = boardTopHeight
                        boardDownHeight = boardBottomHeight
                    Else
                        ' The heights are centred in the box with the type thickness. Example: top
                        ' 3000, bottom 2700 and ply 200 give up (3000 + 2700 + 200) / 2 = 2950 and
                        ' down 2750.
                        boardUpHeight = (boardTopHeight + boardBottomHeight + ply) / 2
                        boardDownHeight = (boardTopHeight + boardBottomHeight - ply) / 2
                    End If

                End If

                Dim jqCount As Integer = 0
                ' jqCount is only a required output here. Only the vertical-overlap test decides
                ' whether the floor is used.
                If IsCross(CType(girderUpHeight, Integer), CType(girderDownHeight, Integer), boardUpHeight, boardDownHeight, jqCount) Then


                    '获取板的坐标扣减面
                    Dim boardarea As GraphicsBlock = GetBoardBottomAreaObj(Elem)
                    If boardarea Is Nothing Then Continue For

                    '获取线和块的所有交点
                    Dim arygraphy() As GraphicsBlock = Nothing
                    ' arygraphy receives the pieces of the rebar line that fall inside the floor's
                    ' bottom area. A Nothing result means no pieces, and the floor is skipped.
                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, boardarea, arygraphy)
                    If arygraphy Is Nothing Then Continue For

                    '求求取的线是否在梁的面内，在就选取，不在就不选取
                    If IsOverGraphy1(girderAreaGraphy, boardarea) = True Then
                        ' When the girder area overlaps the floor area and isLL is True, pieces
                        ' lying on the floor's boundary are dropped. In every other case all
                        ' pieces are kept with the floor's heights and element.
                        For Each OverGraphy As GraphicsBlock In arygraphy
                            '将非梁伸入到梁内的线放入返回集合中
                            If isLL = True AndAlso IsLineOnAreaGraphyPath(OverGraphy, boardarea) = True Then Continue For
                            Dim oneLineGraphy As New LevelLineGraphy
                            oneLineGraphy.lineGraphy = OverGraphy
                            oneLineGraphy.upheight = boardUpHeight
                            oneLineGraphy.downheight = boardDownHeight
                            oneLineGraphy.elem = Elem
                            returnGraphylines.Add(oneLineGraphy)
                        Next
                    Else
                        '默认情况
                        For Each OverGraphy As GraphicsBlock In arygraphy
                            Dim oneLineGraphy As New LevelLineGraphy
                            oneLineGraphy.lineGraphy = OverGraphy
                            oneLineGraphy.upheight = boardUpHeight
                            oneLineGraphy.downheight = boardDownHeight
                            oneLineGraphy.elem = Elem
                            returnGraphylines.Add(oneLineGraphy)
                        Next

                    End If
                    '处理洞口
                    Dim holecol As Collection = GetHoleObj(m_doc, m_app, Elem)
                    ' Holes are checked only for floors that already passed the height and area
                    ' tests.
                    If holecol Is Nothing OrElse holecol.Count = 0 Then Continue For
                    ' Hole pieces carry the floor's heights and element, so the caller checks them
                    ' against the girder exactly like the floor itself. They go into the ByRef
                    ' hole list rather than the returned list.
                    For Each AreaObj As GraphicsBlock In holecol
                        '获取线和块的所有交点
                        GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, AreaObj, arygraphy)
                        '求取有交点
                        If arygraphy Is Nothing Then Continue For

                        '求求取的线是否在梁的面内，在就选取，不在就不选取
                        If IsOverGraphy1(girderAreaGraphy, boardarea) = True Then
                            ' The branch is chosen by the floor area's overlap with the girder,
                            ' not the hole's. isLL again drops pieces on the floor boundary.
                            For Each OverGraphy As GraphicsBlock In arygraphy
                                '将非梁伸入到梁内的线放入返回集合中
                                If isLL = True AndAlso IsLineOnAreaGraphyPath(OverGraphy, boardarea) = True Then Continue For
                                Dim oneLineGraphy As New LevelLineGraphy
                                oneLineGraphy.lineGraphy = OverGraphy
                                oneLineGraphy.upheight = boardUpHeight
                                oneLineGraphy.downheight = boardDownHeight
                                oneLineGraphy.elem = Elem
                                '记录洞口
                                colFloorHoleLevelGraphy.Add(oneLineGraphy, , Nothing, Nothing)
                            Next
                        Else
                            '默认情况
                            For Each OverGraphy As GraphicsBlock In arygraphy
                                Dim oneLineGraphy As New LevelLineGraphy
                                oneLineGraphy.lineGraphy = OverGraphy
                                oneLineGraphy.upheight = boardUpHeight
                                oneLineGraphy.downheight = boardDownHeight
                                oneLineGraphy.elem = Elem
                                '记录洞口
                                colFloorHoleLevelGraphy.Add(oneLineGraphy, , Nothing, Nothing)
                            Next

                        End If
                    Next

                End If


            Next


        End If

        '处理算好的相交的对象，添加剩余的线
        If poleWallGirderAreaParam Is Nothing = False AndAlso poleWallGirderAreaParam.Count > 0 Then
            '处理相交的柱、墙和端头梁
            Dim arygraphy() As GraphicsBlock = Nothing
            ' Entries without a shape, or with a DBNull or zero id, are skipped. The rest add the
            ' rebar-line pieces inside their plan shape, tagged with the heights stored by
            ' GetGirderDTPoleWallGirderAreaParam.
            For Each cross As OverObjClass In poleWallGirderAreaParam
                If cross.obj Is Nothing = False AndAlso IsDBNull(cross.id) = False AndAlso cross.id <> 0 Then
                    '获取线和块的所有交点
                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, cross.obj, arygraphy)
                    If arygraphy Is Nothing Then Continue For

                    If IsOverGraphy1(girderAreaGraphy, cross.obj) = True Then
                        For Each OverGraphy As GraphicsBlock In arygraphy
                            Dim oneLineGraphy As New LevelLineGraphy
                            oneLineGraphy.lineGraphy = OverGraphy
                            oneLineGraphy.upheight = cross.upHeight
                            oneLineGraphy.downheight = cross.downHeight
                            ' The element is looked up again by id so that the caller can classify
                            ' it by component class name.
                            oneLineGraphy.elem = m_doc.GetElement(New ElementId(cross.id))
                            returnGraphylines.Add(oneLineGraphy)
                        Next
                    Else
                        '默认情况
                        For Each OverGraphy As GraphicsBlock In arygraphy
                            Dim oneLineGraphy As New LevelLineGraphy
                            oneLineGraphy.lineGraphy = OverGraphy
                            oneLineGraphy.upheight = cross.upHeight
                            oneLineGraphy.downheight = cross.downHeight
                            oneLineGraphy.elem = m_doc.GetElement(New ElementId(cross.id))
                            returnGraphylines.Add(oneLineGraphy)
                        Next

                    End If

                End If
            Next
        End If

        Return returnGraphylines
    End Function

    ''' <summary>
    ''' 与梁相交的柱、墙及端头梁的面及标高集合
    ''' </summary>
    ''' <param name="girderinfo"></param>
    ''' <param name="colCrossPole"></param>
    ''' <param name="colCrossRFQPole"></param>
    ''' <param name="colEndGirder"></param>
    ''' <param name="colCrossTwall"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetGirderDTPoleWallGirderAreaParam(ByVal girderinfo As GirderCalcInfo, _
                                                        ByVal colCrossPole As Collection, _
                                                        ByVal colCrossRFQPole As Collection, _
                                                        ByVal colEndGirder As Collection, _
                                                        ByVal colCrossTwall As Collection) As Collection
        ' Returns Nothing only when all four inputs are Nothing or empty. Otherwise it returns a
        ' collection, possibly empty, of OverObjClass entries holding a plan shape, an element id
        ' and Integer heights.
        If (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso _
            (colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0) AndAlso _
            (colEndGirder Is Nothing OrElse colEndGirder.Count = 0) AndAlso _
            (colCrossRFQPole Is Nothing OrElse colCrossRFQPole.Count = 0) Then Return Nothing

        Dim returnColl As Collection = Nothing

        '获取梁的宽度
        Dim girderWidth As Double = girderinfo.width
        '获取梁的中线
        Dim girderLineGraphy As GraphicsBlock = girderinfo.lineObj
        '获取面积
        Dim girderAreaGraphy As GraphicsBlock = girderinfo.areaObj

        '获取梁的上下高度 不带降板的下降高度
        Dim girderUpHeight As Double = girderinfo.upHeight
        Dim girderDownHeight As Double = girderinfo.downHeight

        returnColl = New Collection

        If colCrossPole Is Nothing = False AndAlso colCrossPole.Count > 0 Then
            '处理梁上相交的柱
            For Each Pole As Element In colCrossPole
                '获取柱子的高度
                Dim poleupHeight As Double = 0
                Dim poleDownHeight As Double = 0
                ' Each column's absolute up and down heights are compared with the girder's, after
                ' both are rounded to Integer.
                GetPoleAbsoluteUDHeight(m_doc, Pole, poleupHeight, poleDownHeight)
                '只要部分相交的

                Dim jqCount As Integer = 0
                If IsCross(CType(girderUpHeight, Integer), _
                           CType(girderDownHeight, Integer), _
                           CType(poleupHeight, Integer), _
                           CType(poleDownHeight, Integer), _
                           jqCount) = True Then

                    Dim polegp As GraphicsBlock = Nothing
                    GetComponentAreaGraphy(m_doc, m_app, Pole, polegp)
                    '求交点,求求取的线是否在梁的面内。。。
                    If polegp Is Nothing = False AndAlso IsOverGraphy(girderAreaGraphy, polegp) = True Then
                        Dim PoleOverObj As New OverObjClass
                        PoleOverObj.obj = polegp
                        PoleOverObj.id = Pole.Id.IntegerValue
                        ' The heights are stored rounded to Integer, the same units the caller
                        ' later passes to IsCross.
                        PoleOverObj.upHeight = CType(poleupHeight, Integer)
                        PoleOverObj.downHeight = CType(poleDownHeight, Integer)
                        returnColl.Add(PoleOverObj)
                    End If

                End If
            Next
        End If

        If colCrossTwall Is Nothing = False AndAlso colCrossTwall.Count > 0 Then
            '处理梁上相交的墙
            For Each Wall As Element In colCrossTwall
                '获取墙的高度
                Dim wallupHeight As Double = 0
                Dim wallDownHeight As Double = 0
                GetWallAbsoluteUDHeight(m_doc, Wall, wallupHeight, wallDownHeight)

                Dim jqCount As Integer = 0
                If IsCross(CType(girderUpHeight, Integer), _
                           CType(girderDownHeight, Integer), _
                           CType(wallupHeight, Integer), _
                           CType(wallDownHeight, Integer), _
                           jqCount) = True Then


                    '求交点,求求取的线是否在梁的面内。。。
                    Dim wallgp As GraphicsBlock = GetWallGraphy(Wall)
                    ' A wall is kept only when both its outline and its mid line are available and
                    ' its outline overlaps the girder area.
                    Dim wallmid As Object = GetWallMidlineObj(Wall)
                    If wallmid Is Nothing = False AndAlso wallgp Is Nothing = False Then
                        Dim elevation As Double = GetWallPlyByType(m_doc, Wall)
                        If IsOverGraphy(girderAreaGraphy, wallgp) = True Then
                            Dim TwallOverObj As New OverObjClass
                            TwallOverObj.obj = wallgp
                            TwallOverObj.id = Wall.Id.IntegerValue
                            TwallOverObj.upHeight = CType(wallupHeight, Integer)
                            TwallOverObj.downHeight = CType(wallDownHeight, Integer)
                            returnColl.Add(TwallOverObj)
                        End If

                    End If

                End If
            Next
        End If

        If colEndGirder Is Nothing = False AndAlso colEndGirder.Count > 0 Then
            '处理端头梁
            For Each egird As Element In colEndGirder
                '获取端头梁的高度
                Dim eGirderUpHeight As Double = 0
                Dim eGirderDownHeight As Double = 0
                ' This helper takes the down height before the up height, the reverse of the
                ' column and wall helpers.
                GetQFAbsoluteUDHeight(m_doc, m_app, egird, eGirderDownHeight, eGirderUpHeight)


                Dim jqCount As Integer = 0
                If IsCross(CType(girderUpHeight, Integer), _
                           CType(girderDownHeight, Integer), _
                           CType(eGirderUpHeight, Integer), _
                           CType(eGirderDownHeight, Integer), _
                           jqCount) = True Then


                    '求交点,求求取的线是否在梁的面内。。。
                    Dim egirdergp As GraphicsBlock = ConstructGirderAreaObj(egird)
                    ' An end girder's plan area is built from the element itself and must overlap
                    ' the girder area to be kept.
                    If egirdergp Is Nothing = False AndAlso IsOverGraphy(girderAreaGraphy, egirdergp) = True Then
                        Dim PoleOverObj As New OverObjClass
                        PoleOverObj.obj = egirdergp
                        PoleOverObj.id = egird.Id.IntegerValue
                        PoleOverObj.upHeight = CType(eGirderUpHeight, Integer)
                        PoleOverObj.downHeight = CType(eGirderDownHeight, Integer)
                        returnColl.Add(PoleOverObj)
                    End If

                End If
            Next
        End If

        ' Entries are in column, wall, end-girder order. GetLevelLineGraphy keeps that order for
        ' the segments it creates.
        Return returnColl
    End Function


End Class
