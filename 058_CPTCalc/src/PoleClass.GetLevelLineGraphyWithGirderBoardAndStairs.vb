' Collects, for one host element seen in elevation, the line segments of nearby boards, girders,
' stair landings, poles and connectors that fall inside lineGraphy. Each segment is tagged with an
' upper and lower height in millimetres, an element id and a priority code. The single method
' first gets the host's plan area and height range. It then walks each input collection in turn,
' keeps members whose height range crosses the host's according to IsCross, and clips their plan
' areas to lineGraphy. Each record goes to both the returned list and the ByRef
' wallGirderBoardLineParam accumulator, board-hole edges go to colFloorHoleLevelGraphy and the
' accumulator, and caller-supplied entries are appended last with priority 1.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib
Imports Graphics2DLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    '获取立面线段对象
    Public Function GetLevelLineGraphyWithGirderAndBoard(ByVal host As Element, ByVal xs As Double, ByVal mbGirderCondition As Double, ByVal lineGraphy As GraphicsBlock, ByVal poleWallGirderLineParam As List(Of OverObjClass), ByVal colPoleParam As Collection, ByVal colLJYParam As Collection, ByVal colCrossFloor As Collection, ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As List(Of GirderInfo), ByVal colCrossStairs As Collection, ByVal isCalcBoardEdgeOverlay As Boolean, ByVal isCalcGirderEdgeOverlay As Boolean, ByRef wallGirderBoardLineParam As List(Of OverObjClass), ByRef colFloorHoleLevelGraphy As List(Of OverObjClass)) As List(Of OverObjClass)
        '初始化返回参数
        Dim returnList As New List(Of OverObjClass)   '返回值
        ' The accumulator is ByRef and keeps whatever the caller already put in it. It is only
        ' created when the caller passed Nothing, so records from earlier calls stay ahead of the
        ' ones added here.
        If wallGirderBoardLineParam Is Nothing Then
            wallGirderBoardLineParam = New List(Of OverObjClass)
        End If
        ' Unlike the accumulator, the hole list is always replaced, so the caller receives an
        ' empty list even when the method returns early below.
        colFloorHoleLevelGraphy = New List(Of OverObjClass)   '返回的板洞口对象

        '传入对象无交叉构件，退出
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossStairs Is Nothing OrElse colCrossStairs.Count = 0) AndAlso (colLJYParam Is Nothing OrElse colLJYParam.Count = 0) AndAlso (colPoleParam Is Nothing OrElse colPoleParam.Count = 0) AndAlso (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) Then
            ' With every input collection empty or Nothing there is nothing to clip, and this call
            ' leaves the accumulator untouched.
            Return returnList
        End If

        '获取杆件的区域对象
        Dim objGraphy As GraphicsBlock = Nothing
        ' The host's plan area comes back through the ByRef argument. Every later overlap test
        ' (IsOverGraphy1, GetNotOverGraphy1, GetOverGraphy) is made against it, so without it no
        ' segment can be classified and the method returns.
        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, host, objGraphy)
        If objGraphy Is Nothing Then
            Return returnList
        End If

        '获取杆件的标高及绝对标高变量
        Dim hostHigh As Double = 0
        ' Host top and bottom heights are read by a different helper for poles, walls and other
        ' element classes. These two values are the range every candidate member is tested against
        ' with IsCross.
        Dim hostBottom As Double = 0
        Dim hostType As String = MemoryProperDataClass.GetComponentClassName(host, m_doc)
        Dim judge As New Judgement
        If judge.IsPole(hostType) Then
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, host, hostHigh, hostBottom)
        ElseIf judge.IsWall(hostType) Then
            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, host, hostHigh, hostBottom)
        Else
            MemoryProperDataClass.GetComponentElevation(m_doc, host, hostHigh, hostBottom)
        End If

        '获取与杆件在三维模式下相交的板
        Dim girderClassPar As New GriderClass
        ' Scratch variables shared by the board, girder and stair loops. Each loop resets the ones
        ' it reads before use; for example, results and botResults are set to Nothing before every
        ' face intersection.
        Dim areaID As String = String.Empty
        Dim boardArea As GraphicsBlock
        Dim plyBoard As GraphicsBlock()
        Dim csonBoardArea As GraphicsBlock()
        Dim overPartBoardGraphy As GraphicsBlock()
        Dim wallGirderboardLineParamPar As OverObjClass
        Dim boardPly As Double
        Dim boardXS As Double
        Dim newCurve As Line
        Dim results As IntersectionResultArray
        Dim botResults As IntersectionResultArray
        Dim overpartBoardGraphy1 As GraphicsBlock()
        Dim girderArea As GraphicsBlock
        Dim girderCutArea As GraphicsBlock()

        '获取与杆件相交的板的立面线段对象
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            ' Board pass: each floor element yields the pieces of its bottom area that lie within
            ' lineGraphy, minus hole regions, and each piece is recorded with priority 4.
            For Each crossBoard As Element In colCrossFloor
                '获取板的厚度及向外的宽度，如果求得的宽度小于1m，则默认为没有挑板
                boardPly = MemoryProperDataClass.GetBoardPlyByType(m_doc, crossBoard)
                ' boardXS is compared with 1 within 0.0001 below. A value other than 1 makes a
                ' Floor take the per-piece face intersection path further down.
                boardXS = BoardClass.GetBoardXS(m_doc, m_app, crossBoard, False)
                Dim botFace As Face = CalcGeometry3D.GetHostObjectBottomFace(crossBoard)
                Dim topFace As Face = CalcGeometry3D.GetHostObjectTopFace(crossBoard)

                ' A board is processed when xs is within 0.0001 of 1. Otherwise it is processed
                ' only when its solid intersects curEle and boardXS differs from 1 by at least
                ' 0.0001; for example, xs = 0.5 and boardXS = 1 skips the board.
                If Math.Abs(xs - 1) <= 0.0001 OrElse (IsSolidIntersect(crossBoard, curEle, True) AndAlso Math.Abs(boardXS - 1) >= 0.0001) Then
                    ' These heights are Integer, so the Double values written into them at the
                    ' face intersections are rounded to whole millimetres.
                    Dim boardHigh As Integer = 0
                    Dim boardBottom As Integer = 0
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, crossBoard, boardHigh, boardBottom)

                    Dim isNotFlatBoard As Boolean = False   '标识所函数返回的构件是否有坡顶板
                    ' A board counts as not flat when its type thickness and its absolute height
                    ' span differ by more than 1. For example, thickness 120 with heights 3120 and
                    ' 3000 gives a difference of 0 (flat), while heights 3400 and 3000 give 280
                    ' (not flat).
                    If Math.Abs(boardPly - (boardHigh - boardBottom)) > 1 Then
                        isNotFlatBoard = True
                    End If

                    ' The whole board is skipped when IsCross says its height range and the host's
                    ' do not cross.
                    If IsCross(hostHigh, hostBottom, boardHigh, boardBottom, 0) Then
                        '获取板的区域对象，判断是否相交
                        boardArea = GetBoardBottomAreaObj(crossBoard)
                        ' GetBoardBottomAreaObj returning Nothing skips the board before any
                        ' clipping is done.
                        If boardArea Is Nothing Then
                            Continue For
                        End If

                        '对于板，如果有孔洞，则删除孔洞部分的板相关的标高线段
                        csonBoardArea = Nothing
                        ' Clipping the board area to lineGraphy gives the pieces that can become
                        ' segments. When nothing lies inside lineGraphy, the board is skipped.
                        OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, boardArea, csonBoardArea)
                        If csonBoardArea Is Nothing Then
                            Continue For
                        End If

                        ' Each hole of the board is clipped to lineGraphy in the same way as the
                        ' board itself.
                        Dim colHole As Collection = girderClassPar.GetHoleObj(m_doc, m_app, crossBoard)
                        If colHole IsNot Nothing AndAlso colHole.Count > 0 Then
                            Dim holeGraphy As GraphicsBlock
                            Dim over1Graphy As GraphicsBlock()
                            Dim addGraphy As GraphicsBlock
                            Dim addCsonGraphy As New List(Of GraphicsBlock)
                            For Each holeGraphy In colHole
                                over1Graphy = Nothing
                                Call OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, holeGraphy, over1Graphy)
                                If Not over1Graphy Is Nothing Then
                                    ' Only holes whose area overlaps the host area contribute;
                                    ' holes elsewhere leave the board pieces unchanged.
                                    Dim isOver As Boolean = OverlayClass.IsOverGraphy1(objGraphy, holeGraphy)
                                    If isOver Then
                                        For Each addGraphy In over1Graphy
                                            ' Pieces lying on the hole's own outline are excluded.
                                            ' Every other hole piece becomes a record with the
                                            ' board's heights and priority 4, added to the hole
                                            ' list and the accumulator but not to the returned
                                            ' list, and is also kept for subtraction.
                                            If Not OverlayClass.IsOnObjPath(holeGraphy, addGraphy) Then
                                                Dim overPartModelLineGraphy = New OverObjClass
                                                overPartModelLineGraphy.obj = addGraphy
                                                overPartModelLineGraphy.upHeight = boardHigh
                                                overPartModelLineGraphy.downHeight = boardBottom
                                                overPartModelLineGraphy.id = crossBoard.Id.IntegerValue
                                                overPartModelLineGraphy.priority = 4
                                                colFloorHoleLevelGraphy.Add(overPartModelLineGraphy)

                                                wallGirderBoardLineParam.Add(overPartModelLineGraphy)
                                                addCsonGraphy.Add(addGraphy)
                                            End If
                                        Next
                                    End If
                                End If
                            Next

                            ' Each board piece is reduced by all collected hole pieces with
                            ' GetNotOverPart, and the remainders are gathered into a fresh array.
                            ' If every piece is consumed by holes, the array stays Nothing and the
                            ' board is skipped.
                            If addCsonGraphy.Count > 0 Then
                                '版面对象减去洞口对象
                                Dim addAllArea() As GraphicsBlock = addCsonGraphy.ToArray
                                Dim addPartArea() As GraphicsBlock = Nothing
                                Dim csonBoardGraphy As GraphicsBlock() = Nothing
                                For Each PublicSharedDBbh As GraphicsBlock In csonBoardArea
                                    Call GetNotOverPart(PublicSharedDBbh, addAllArea, addPartArea)
                                    If Not addPartArea Is Nothing Then
                                        For Each over1GraphyVar In addPartArea
                                            If csonBoardGraphy Is Nothing Then
                                                ReDim csonBoardGraphy(0)
                                            Else
                                                ' ReDim Preserve with the current length adds one
                                                ' slot; for example, length 2 grows to indices 0
                                                ' through 2, and the new last slot takes the piece.
                                                ReDim Preserve csonBoardGraphy(csonBoardGraphy.Length)
                                            End If
                                            csonBoardGraphy(csonBoardGraphy.Length - 1) = over1GraphyVar
                                        Next
                                    End If
                                Next
                                csonBoardArea = csonBoardGraphy
                                If csonBoardArea Is Nothing Then
                                    Continue For
                                End If
                            End If
                        End If

                        '判断获取的板三维体区域是否与墙相交
                        If OverlayClass.IsOverGraphy1(objGraphy, boardArea) Then
                            '提取板相切的部分，并记录板与板相交的部分
                            overPartBoardGraphy = Nothing
                            ' When board edge overlay is off, the part of the board area outside
                            ' the host area is computed once per board and used to filter pieces
                            ' below. With edge overlay on, no filter is applied.
                            If Not isCalcBoardEdgeOverlay Then
                                Call OverlayClass.GetNotOverGraphy1(CadObj, boardArea, objGraphy, overPartBoardGraphy)
                            End If

                            '获取相交部分的立面线段对象
                            For Each cutBoard As GraphicsBlock In csonBoardArea
                                ' A piece is kept only if it overlaps at least one of those
                                ' outside parts. If GetNotOverGraphy1 returned Nothing, every
                                ' piece is kept.
                                If Not isCalcBoardEdgeOverlay Then
                                    If Not overPartBoardGraphy Is Nothing Then
                                        Dim isNotOverTmp As Boolean = True
                                        For Each tmp As GraphicsBlock In overPartBoardGraphy
                                            If OverlayClass.IsOverGraphy(tmp, cutBoard) Then
                                                isNotOverTmp = False
                                                Exit For
                                            End If
                                        Next
                                        If isNotOverTmp Then
                                            Continue For
                                        End If
                                    End If
                                End If

                                ' For a Floor with a width ratio other than 1 or with a slope, the
                                ' heights are re-measured at this piece instead of being taken
                                ' from the whole board.
                                If TypeOf crossBoard Is Floor Then
                                    If Math.Abs(boardXS - 1) > 0.0001 OrElse isNotFlatBoard Then
                                        Dim begPnt As PointDouble
                                        Dim endPnt As PointDouble
                                        cutBoard.GetBegEndPoint(begPnt, endPnt)   '破开的板区域的边线中点通过向上下偏移形成的线段与板的顶面与底面相交求得破开部分与柱子相交的标高
                                        ' The midpoint of the piece's segment is converted from
                                        ' millimetres to Revit's internal feet by dividing by
                                        ' 304.8. A vertical line running 40 internal units above
                                        ' and below the bottom face's centre height is then
                                        ' intersected with the bottom and top faces.
                                        Dim x As Double = (begPnt.X + endPnt.X) / 2 / 304.8 '板的X坐标
                                        Dim y As Double = (begPnt.Y + endPnt.Y) / 2 / 304.8 '板的Y坐标
                                        Dim z As Double = botFace.Evaluate(New UV(0.5, 0.5)).Z '板的Z坐标
                                        Dim pnt1 As New XYZ(x, y, z + 40)
                                        Dim pnt2 As New XYZ(x, y, z - 40)
                                        newCurve = ComponentLib.GeometryClass.CreateLine(pnt1, pnt2)
                                        results = Nothing
                                        botResults = Nothing
                                        botFace.Intersect(newCurve, results)
                                        topFace.Intersect(newCurve, botResults)
                                        ' results holds the bottom-face hit and botResults the
                                        ' top-face hit, and the heights are replaced (converted
                                        ' back to millimetres) only when both are found. Otherwise
                                        ' the heights left by the previous piece or by
                                        ' GetBoardAbsoluteUDHeight stay, and the piece is dropped
                                        ' if that range no longer crosses the host's.
                                        If Not (results Is Nothing OrElse results.Size <= 0 OrElse botResults Is Nothing OrElse botResults.Size <= 0) Then
                                            boardBottom = results(0).XYZPoint.Z * 304.8
                                            boardHigh = botResults(0).XYZPoint.Z * 304.8
                                        End If
                                        If Not IsCross(hostHigh, hostBottom, boardHigh, boardBottom, 0) Then Continue For
                                    End If
                                End If

                                ' Each kept piece is recorded with priority 4 in both the returned
                                ' list and the accumulator.
                                wallGirderboardLineParamPar = New OverObjClass  '定义变量的值
                                wallGirderboardLineParamPar.obj = cutBoard
                                wallGirderboardLineParamPar.upHeight = boardHigh  '破开部分的上标高
                                wallGirderboardLineParamPar.downHeight = boardBottom  '破开部分的下标高
                                wallGirderboardLineParamPar.id = crossBoard.Id.IntegerValue
                                wallGirderboardLineParamPar.priority = 4

                                returnList.Add(wallGirderboardLineParamPar)
                                wallGirderBoardLineParam.Add(wallGirderboardLineParamPar)
                            Next
                        Else
                            '获取相交部分的立面线段对象
                            For Each cutBoard As GraphicsBlock In csonBoardArea
                                ' The board area does not overlap the host area here, so no
                                ' outside-part filter applies. Sloped or cantilevered floors still
                                ' get per-piece heights as in the branch above.
                                If TypeOf crossBoard Is Floor Then
                                    If Math.Abs(boardXS - 1) > 0.0001 OrElse isNotFlatBoard Then
                                        Dim begPnt As PointDouble
                                        Dim endPnt As PointDouble
                                        cutBoard.GetBegEndPoint(begPnt, endPnt)   '破开的板区域的边线中点通过向上下偏移形成的线段与板的顶面与底面相交求得破开部分与柱子相交的标高
                                        Dim x As Double = (begPnt.X + endPnt.X) / 2 / 304.8 '板的X坐标
                                        Dim y As Double = (begPnt.Y + endPnt.Y) / 2 / 304.8 '板的Y坐标
                                        Dim z As Double = botFace.Evaluate(New UV(0.5, 0.5)).Z '板的Z坐标
                                        Dim pnt1 As New XYZ(x, y, z + 40)
                                        Dim pnt2 As New XYZ(x, y, z - 40)
                                        newCurve = ComponentLib.GeometryClass.CreateLine(pnt1, pnt2)
                                        results = Nothing
                                        botResults = Nothing
                                        botFace.Intersect(newCurve, results)
                                        topFace.Intersect(newCurve, botResults)
                                        If Not (results Is Nothing OrElse results.Size <= 0 OrElse botResults Is Nothing OrElse botResults.Size <= 0) Then
                                            boardBottom = results(0).XYZPoint.Z * 304.8
                                            boardHigh = botResults(0).XYZPoint.Z * 304.8
                                        End If
                                        If Not IsCross(hostHigh, hostBottom, boardHigh, boardBottom, 0) Then Continue For
                                    End If
                                End If
                                wallGirderboardLineParamPar = New OverObjClass  '定义变量的值
                                wallGirderboardLineParamPar.obj = cutBoard
                                wallGirderboardLineParamPar.upHeight = boardHigh  '破开部分的上标高
                                wallGirderboardLineParamPar.downHeight = boardBottom  '破开部分的下标高
                                wallGirderboardLineParamPar.id = crossBoard.Id.IntegerValue
                                wallGirderboardLineParamPar.priority = 4

                                returnList.Add(wallGirderboardLineParamPar)
                                wallGirderBoardLineParam.Add(wallGirderboardLineParamPar)
                            Next
                        End If
                    End If
                End If
            Next
        End If

        '获取与柱子相碰的梁的立面线段对象
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            ' Girder pass over Revit elements; kept pieces get priority 2.
            For Each RFQgirder As Element In colCrossGirder
                Dim wgDirectionWidth As Double = 1

                '获取梁的厚度及向外的宽度，如果求得的宽度小于1m，则默认为没有挑板
                Dim RfqbotFace As Face = CalcGeometry3D.GetBottomFace(RFQgirder, True)
                ' The top and bottom faces are used only later, to re-measure heights per piece.
                ' If either face is Nothing, the heights computed below are used unchanged.
                Dim RfqtopFace As Face = CalcGeometry3D.GetTopFace(RFQgirder, True)
                ' Only girders with a curve location get a computed width ratio; others keep 1.
                If TypeOf RFQgirder.Location Is LocationCurve Then
                    wgDirectionWidth = GriderClass.GetGirderXS(Graphics2D.GetLocationGraphy(m_doc, m_app, RFQgirder), RFQgirder)
                End If
                ' When xs is not 1, girders whose ratio equals 1 within 0.0001 are skipped.
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(wgDirectionWidth - 1) < 0.0001 Then Continue For

                Dim girderHigh As Double = 0   '为帮助左右边上保护层计算相切的面积
                Dim girderBottom As Double = 0     '为帮助左右边上保护层计算相切的面积
                MemoryProperDataClass.GetGriderHeight(m_doc, RFQgirder, girderBottom, girderHigh, Nothing)
                ' The product of the two returned values must exceed mbGirderCondition by at least
                ' 1000, or the girder is skipped. For example, 300 and 600 give 180000: a
                ' threshold of 178000 keeps it (difference 2000), while 179500 skips it
                ' (difference 500).
                If girderHigh * girderBottom - mbGirderCondition < 1000 Then Continue For  '梁的面积小于阈值，则不予校审
                Dim RFQGdHigh As Integer = 0
                Dim RFQGdBottom As Integer = 0     '获取梁在实际模型中的上下标高
                ' With a ratio of 1, absolute heights come from GetQFAbsoluteUDHeight, which
                ' returns the bottom first and then the top. Otherwise they come from the bounding
                ' box, centred on it when a height value is returned: a box from 2400 to 3000 with
                ' a height of 500 gives 2450 to 2950.
                If Math.Abs(wgDirectionWidth - 1) < 0.0001 Then       '针对有平台的过梁等
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, RFQgirder, RFQGdBottom, RFQGdHigh)
                Else
                    Dim RFQhigh As Double = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, RFQgirder, RFQhigh, 0, Nothing)
                    Dim RFQbX As BoundingBoxXYZ = RFQgirder.BoundingBox(m_doc.GetElement(RFQgirder.OwnerViewId))
                    Dim RFQGirderHigh As Double = RFQbX.Max.Z * 304.8
                    Dim RFQGirderBottom As Double = RFQbX.Min.Z * 304.8
                    If RFQhigh = 0 Then
                        RFQGdHigh = RFQGirderHigh
                        RFQGdBottom = RFQGirderBottom
                    Else
                        RFQGdHigh = (RFQGirderHigh + RFQGirderBottom + RFQhigh) / 2
                        RFQGdBottom = (RFQGirderHigh + RFQGirderBottom - RFQhigh) / 2
                    End If
                End If
                ' The girder is skipped unless IsCross reports its range crossing the host's.
                If Not IsCross(RFQGdHigh, RFQGdBottom, hostHigh, hostBottom, 0) Then Continue For

                '获取梁在实际模型中的区域
                boardArea = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, RFQgirder)
                ' With board edge overlay on, the location graphic is replaced by one built
                ' against the other crossing girders. Nothing from either source skips the girder.
                If isCalcBoardEdgeOverlay Then
                    boardArea = GirderBase.ConstructBigGirderLocationGraphy(RFQgirder, boardArea, colCrossGirder, Nothing, False)
                End If
                If boardArea Is Nothing Then
                    Continue For
                End If
                Dim GirderWidth As Integer = 0
                ' The girder's width is returned through the ByRef argument. The location graphic
                ' is then offset by half of it to form the girder's plan area; for example, width
                ' 300 gives 150 on each side.
                MemoryProperDataClass.GetGriderHeight(m_doc, RFQgirder, Nothing, GirderWidth, m_app)     '获取梁的宽度

                girderArea = GetAreaObj(boardArea, GirderWidth / 2)   '获取梁的区域对象
                If girderArea Is Nothing Then
                    Continue For
                End If
                girderCutArea = Nothing
                ' These are the pieces of the girder area inside lineGraphy; if there are none,
                ' the girder contributes nothing.
                Call OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, girderArea, girderCutArea)   '获取与另一条梁的交叉部分
                If girderCutArea Is Nothing Then
                    Continue For
                End If

                '判断是否与柱子相交
                If OverlayClass.IsOverGraphy1(objGraphy, girderArea) Then
                    ' The girder area overlaps the host area here, so without girder edge overlay,
                    ' pieces lying on the girder area's outline are filtered out.
                    For Each cutArea As GraphicsBlock In girderCutArea
                        '获取与柱子相交的梁的区域部分
                        If Not isCalcGirderEdgeOverlay Then
                            '提取梁相切的部分，并记录梁与梁相交的部分
                            If strAreaType = g_str_QUANBU Then
                                ' For area type g_str_QUANBU, a piece on the girder outline is
                                ' dropped only when it also lies on the path of some part of the
                                ' host-girder overlap, and an empty overlap drops nothing. For
                                ' other area types, every piece on the girder outline is dropped.
                                overpartBoardGraphy1 = Nothing
                                Call OverlayClass.GetOverGraphy(CadObj, objGraphy, girderArea, overpartBoardGraphy1)
                                If overpartBoardGraphy1 IsNot Nothing AndAlso overpartBoardGraphy1.Count <> 0 Then
                                    Dim isOverPartBoardGraphy2NotOnPartGirder = False  '第一个条件表示合并的要素的梁梁相交，且梁梁相交部分不在梁上轻微交叉部分
                                    For Each overPartGirder As GraphicsBlock In overpartBoardGraphy1
                                        If OverlayClass.IsOnObjPath(overPartGirder, cutArea) Then
                                            isOverPartBoardGraphy2NotOnPartGirder = True
                                            Exit For
                                        End If
                                    Next
                                    If isOverPartBoardGraphy2NotOnPartGirder AndAlso OverlayClass.IsOnObjPath(girderArea, cutArea) Then
                                        Continue For
                                    End If
                                End If
                            Else
                                If OverlayClass.IsOnObjPath(girderArea, cutArea) Then
                                    Continue For
                                End If
                            End If
                        End If

                        ' This is the same per-piece vertical probe as for floors, using the
                        ' girder's faces. The Integer heights carry over between pieces when the
                        ' probe finds nothing.
                        If RfqbotFace IsNot Nothing AndAlso RfqtopFace IsNot Nothing Then
                            Dim begPnt As PointDouble
                            Dim endPnt As PointDouble
                            cutArea.GetBegEndPoint(begPnt, endPnt)
                            Dim x As Double = (begPnt.X + endPnt.X) / 2 / 304.8 '梁的X坐标
                            Dim y As Double = (begPnt.Y + endPnt.Y) / 2 / 304.8 '梁的Y坐标
                            Dim z As Double = RfqbotFace.Evaluate(New UV(0.5, 0.5)).Z '梁的Z坐标
                            Dim pnt1 As New XYZ(x, y, z + 40)
                            Dim pnt2 As New XYZ(x, y, z - 40)
                            newCurve = ComponentLib.GeometryClass.CreateLine(pnt1, pnt2)
                            results = Nothing
                            botResults = Nothing
                            RfqbotFace.Intersect(newCurve, results)
                            RfqtopFace.Intersect(newCurve, botResults)
                            If Not (results Is Nothing OrElse results.Size <= 0 OrElse botResults Is Nothing OrElse botResults.Size <= 0) Then
                                RFQGdBottom = results(0).XYZPoint.Z * 304.8
                                RFQGdHigh = botResults(0).XYZPoint.Z * 304.8
                            End If
                            If Not IsCross(hostHigh, hostBottom, RFQGdHigh, RFQGdBottom, 0) Then Continue For
                        End If

                        ' The piece is recorded with priority 2 in both lists.
                        wallGirderboardLineParamPar = New OverObjClass  '定义变量的值
                        wallGirderboardLineParamPar.obj = cutArea
                        wallGirderboardLineParamPar.upHeight = RFQGdHigh  '梁的上标高
                        wallGirderboardLineParamPar.downHeight = RFQGdBottom  '梁的下标高
                        wallGirderboardLineParamPar.id = RFQgirder.Id.IntegerValue
                        wallGirderboardLineParamPar.priority = 2

                        returnList.Add(wallGirderboardLineParamPar)
                        wallGirderBoardLineParam.Add(wallGirderboardLineParamPar)
                    Next
                Else
                    '如果与柱子不相交，从CadLib.GraphicsBlock转化为OverObjClass
                    For Each overPartGirderGraphy As GraphicsBlock In girderCutArea
                        ' The girder area does not overlap the host area here, so pieces are not
                        ' filtered by outline. Heights are still re-measured and checked against
                        ' the host.
                        If RfqbotFace IsNot Nothing AndAlso RfqtopFace IsNot Nothing Then
                            Dim begPnt As PointDouble
                            Dim endPnt As PointDouble
                            overPartGirderGraphy.GetBegEndPoint(begPnt, endPnt)
                            '破开的区域的边线中点通过向上下偏移形成的线段与梁的顶面与底面相交求得破开部分与柱子相交的标高
                            Dim x As Double = (begPnt.X + endPnt.X) / 2 / 304.8 '梁的X坐标
                            Dim y As Double = (begPnt.Y + endPnt.Y) / 2 / 304.8 '梁的Y坐标
                            Dim z As Double = RfqbotFace.Evaluate(New UV(0.5, 0.5)).Z '梁的Z坐标
                            Dim pnt1 As New XYZ(x, y, z + 40)
                            Dim pnt2 As New XYZ(x, y, z - 40)
                            newCurve = ComponentLib.GeometryClass.CreateLine(pnt1, pnt2)
                            results = Nothing
                            botResults = Nothing
                            RfqbotFace.Intersect(newCurve, results)
                            RfqtopFace.Intersect(newCurve, botResults)
                            If Not (results Is Nothing OrElse results.Size <= 0 OrElse botResults Is Nothing OrElse botResults.Size <= 0) Then
                                RFQGdBottom = results(0).XYZPoint.Z * 304.8
                                RFQGdHigh = botResults(0).XYZPoint.Z * 304.8
                            End If
                            If Not IsCross(hostHigh, hostBottom, RFQGdHigh, RFQGdBottom, 0) Then Continue For
                        End If
                        wallGirderboardLineParamPar = New OverObjClass  '定义变量的值
                        wallGirderboardLineParamPar.obj = overPartGirderGraphy
                        wallGirderboardLineParamPar.upHeight = RFQGdHigh  '梁的上标高
                        wallGirderboardLineParamPar.downHeight = RFQGdBottom  '梁的下标高
                        wallGirderboardLineParamPar.id = RFQgirder.Id.IntegerValue
                        wallGirderboardLineParamPar.priority = 2

                        returnList.Add(wallGirderboardLineParamPar)
                        wallGirderBoardLineParam.Add(wallGirderboardLineParamPar)
                    Next
                End If
            Next
        End If

        ' Second girder pass over precomputed GirderInfo records. Heights, area and id come from
        ' the record instead of the model, and kept pieces get priority 3.
        If colCrossRFQGirder IsNot Nothing AndAlso colCrossRFQGirder.Count > 0 Then
            For Each girder As GirderInfo In colCrossRFQGirder
                Dim wgDirectionWidth As Double = 1
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(wgDirectionWidth - 1) < 0.0001 Then Continue For

                '获取梁的厚度及向外的宽度，如果求得的宽度小于1m，则默认为没有挑板
                Dim RfqgirderPly As Double = girder.width
                Dim RfqgirderXS As Double = girder.height

                ' The record's leftSideArea must strictly exceed mbGirderCondition; an equal value
                ' skips the girder.
                Dim girderHigh As Double = girder.leftSideArea   '为帮助左右边上保护层计算相切的面积
                If girderHigh > mbGirderCondition Then   '梁的面积小于阈值，则不予校审
                    ' Heights are copied into Integer variables, so fractional values are rounded.
                    Dim RFQGdHigh As Integer = girder.upHeight   '梁的上标高
                    Dim RFQGdBottom As Integer = girder.downHeight    '梁的下标高
                    If IsCross(RFQGdHigh, RFQGdBottom, hostHigh, hostBottom, 0) Then
                        boardArea = girder.areaObj   '获取梁的区域对象
                        If boardArea Is Nothing Then
                            Continue For
                        End If

                        girderCutArea = Nothing
                        ' These are the pieces of the record's area inside lineGraphy; Nothing
                        ' skips the record.
                        Call OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, boardArea, girderCutArea)   '获取与另一条梁的交叉部分
                        If girderCutArea Is Nothing Then
                            Continue For
                        End If

                        '判断是否与柱子相交
                        If OverlayClass.IsOverGraphy1(objGraphy, boardArea) Then
                            '获取与柱子相交的梁的区域部分
                            For Each cutArea As GraphicsBlock In girderCutArea
                                ' Outline filtering follows the same rules as the first girder
                                ' pass, but against the record's area object. Heights are never
                                ' re-measured in this pass.
                                If Not isCalcGirderEdgeOverlay Then
                                    '提取梁相切的部分，并记录梁与梁相交的部分
                                    If strAreaType = g_str_QUANBU Then
                                        overPartBoardGraphy = Nothing
                                        Call OverlayClass.GetOverGraphy(CadObj, objGraphy, boardArea, overPartBoardGraphy)
                                        If overPartBoardGraphy IsNot Nothing AndAlso overPartBoardGraphy.Count <> 0 Then
                                            Dim isOverPartBoardGraphy2NotOnPartGirder = False  '第一个条件表示合并的要素的梁梁相交，且梁梁相交部分不在梁上轻微交叉部分
                                            For Each overPartGirder As GraphicsBlock In overPartBoardGraphy
                                                If OverlayClass.IsOnObjPath(overPartGirder, cutArea) Then
                                                    isOverPartBoardGraphy2NotOnPartGirder = True
                                                    Exit For
                                                End If
                                            Next
                                            If isOverPartBoardGraphy2NotOnPartGirder AndAlso OverlayClass.IsOnObjPath(boardArea, cutArea) Then
                                                Continue For
                                            End If
                                        End If
                                    Else
                                        If OverlayClass.IsOnObjPath(boardArea, cutArea) Then
                                            Continue For
                                        End If
                                    End If
                                End If

                                ' The id comes from the record rather than from an Element.
                                Dim wallGirderboardLineParamBottomGirder As New OverObjClass  '定义变量的值
                                wallGirderboardLineParamBottomGirder.obj = cutArea
                                wallGirderboardLineParamBottomGirder.upHeight = RFQGdHigh  '梁的上标高
                                wallGirderboardLineParamBottomGirder.downHeight = RFQGdBottom  '梁的下标高
                                wallGirderboardLineParamBottomGirder.id = girder.id
                                wallGirderboardLineParamBottomGirder.priority = 3

                                returnList.Add(wallGirderboardLineParamBottomGirder)
                                wallGirderBoardLineParam.Add(wallGirderboardLineParamBottomGirder)
                            Next
                        Else
                            '如果与柱子不相交，从CadLib.GraphicsBlock转化为OverObjClass
                            For Each overPartGirderGraphy As GraphicsBlock In girderCutArea
                                ' With no overlap with the host area, every clipped piece is kept
                                ' with the record's heights.
                                Dim wallGirderboardLineParamBottomGirder As New OverObjClass  '定义变量的值
                                wallGirderboardLineParamBottomGirder.obj = overPartGirderGraphy
                                wallGirderboardLineParamBottomGirder.upHeight = RFQGdHigh  '梁的上标高
                                wallGirderboardLineParamBottomGirder.downHeight = RFQGdBottom  '梁的下标高
                                wallGirderboardLineParamBottomGirder.id = girder.id
                                wallGirderboardLineParamBottomGirder.priority = 3

                                returnList.Add(wallGirderboardLineParamBottomGirder)
                                wallGirderBoardLineParam.Add(wallGirderboardLineParamBottomGirder)
                            Next
                        End If
                    End If
                End If
            Next
        End If

        '获取与杆件相交的楼梯平台的立面线段对象
        If colCrossStairs IsNot Nothing AndAlso colCrossStairs.Count <> 0 Then
            ' Stair landing pass: a landing's top is the stair bounding box's lowest Z plus the
            ' landing base elevation, and its bottom is that top minus the landing thickness, all
            ' in millimetres. For example, a box bottom of 0, base elevation 1500 and thickness
            ' 150 give 1500 and 1350.
            For Each stairLanding As StairsLanding In colCrossStairs
                Dim landingStairs As Stairs = stairLanding.GetStairs()
                ' The stairs' bounding box is read with their owner view, and only its minimum Z
                ' is used.
                Dim objBoundingBox As BoundingBoxXYZ = landingStairs.BoundingBox(m_doc.GetElement(landingStairs.OwnerViewId))
                Dim dLow As Double = stairLanding.Parameter(BuiltInParameter.STAIRS_LANDING_BASE_ELEVATION).AsDouble() * 304.8
                Dim dHigh As Double = stairLanding.Parameter(BuiltInParameter.STAIRS_LANDING_THICKNESS).AsDouble() * 304.8
                '楼梯平台标高
                Dim LandingHigh As Double = objBoundingBox.Min.Z * 304.8 + dLow
                '楼梯平台底标高
                Dim LandingBottom As Double = LandingHigh - dHigh

                If Not IsCross(LandingHigh, LandingBottom, hostHigh, hostBottom, 0) Then Continue For

                boardArea = StairClass.GetStairsLandingAreaGraphy(m_doc, m_app, stairLanding)
                If boardArea Is Nothing Then Continue For

                '获取楼梯平台区域与墙相交的部分
                plyBoard = Nothing
                ' These are the landing-area pieces inside lineGraphy. The host-overlap test below
                ' only picks a branch, and both branches record each piece the same way with
                ' priority 6.
                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, boardArea, plyBoard)
                If plyBoard Is Nothing Then Continue For

                If OverlayClass.IsOverGraphy1(objGraphy, boardArea) Then
                    For Each overPartStairLanding As GraphicsBlock In plyBoard
                        wallGirderboardLineParamPar = New OverObjClass  '定义变量的值
                        wallGirderboardLineParamPar.obj = overPartStairLanding
                        wallGirderboardLineParamPar.upHeight = LandingHigh  '楼梯平台标高
                        wallGirderboardLineParamPar.downHeight = LandingBottom  '楼梯平台下缘标高
                        wallGirderboardLineParamPar.id = stairLanding.Id.IntegerValue
                        wallGirderboardLineParamPar.priority = 6  '楼梯及楼梯平台的编号为6

                        returnList.Add(wallGirderboardLineParamPar)
                        wallGirderBoardLineParam.Add(wallGirderboardLineParamPar)
                    Next
                Else
                    For Each overPartStairLanding As GraphicsBlock In plyBoard
                        wallGirderboardLineParamPar = New OverObjClass  '定义变量的值
                        wallGirderboardLineParamPar.obj = overPartStairLanding
                        wallGirderboardLineParamPar.upHeight = LandingHigh  '楼梯平台标高
                        wallGirderboardLineParamPar.downHeight = LandingBottom  '楼梯平台下缘标高
                        wallGirderboardLineParamPar.id = stairLanding.Id.IntegerValue
                        wallGirderboardLineParamPar.priority = 6  '楼梯及楼梯平台的编号为6

                        returnList.Add(wallGirderboardLineParamPar)
                        wallGirderBoardLineParam.Add(wallGirderboardLineParamPar)
                    Next
                End If
            Next
        End If

        '获取与杆件相交的可能构件-----柱的线段对象
        If colPoleParam IsNot Nothing AndAlso colPoleParam.Count > 0 Then
            '获得杆件的上标高
            Dim poleGranphy As LevelAreaGraphy
            ' Pole pass over LevelAreaGraphy entries, each carrying its own height range, area
            ' graphic and element; kept pieces get priority 5.
            For Each poleGranphy In colPoleParam
                ' Entries whose stored height range does not cross the host's are skipped before
                ' any clipping.
                If Not IsCross(hostHigh, hostBottom, poleGranphy.upheight, poleGranphy.downheight, 0) Then Continue For
                Dim plyPole As GraphicsBlock() = Nothing
                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, poleGranphy.areaGraphy, plyPole)
                ' Nothing or an empty array skips the entry.
                If plyPole Is Nothing OrElse plyPole.Length = 0 Then Continue For

                If OverlayClass.IsOverGraphy1(objGraphy, poleGranphy.areaGraphy) Then
                    For Each overPartPole As GraphicsBlock In plyPole
                        ' When the pole's area overlaps the host's, a piece on that pole's outline
                        ' is skipped only when curEle's id is greater than the pole's id. A
                        ' smaller or equal curEle id keeps the piece.
                        If curEle.Id.IntegerValue > poleGranphy.elem.Id.IntegerValue AndAlso OverlayClass.IsOnObjPath(poleGranphy.areaGraphy, overPartPole) Then
                            Continue For
                        End If
                        wallGirderboardLineParamPar = New OverObjClass  '定义变量的值
                        wallGirderboardLineParamPar.obj = overPartPole
                        wallGirderboardLineParamPar.upHeight = poleGranphy.upheight  '杆件的上标高
                        wallGirderboardLineParamPar.downHeight = poleGranphy.downheight  '杆件的下标高
                        wallGirderboardLineParamPar.id = poleGranphy.elem.Id.IntegerValue
                        wallGirderboardLineParamPar.priority = 5   '柱的编号为5

                        returnList.Add(wallGirderboardLineParamPar)
                        wallGirderBoardLineParam.Add(wallGirderboardLineParamPar)
                    Next
                Else
                    ' With no overlap with the host area, every clipped piece is recorded.
                    For Each overPartPole As GraphicsBlock In plyPole
                        wallGirderboardLineParamPar = New OverObjClass  '定义变量的值
                        wallGirderboardLineParamPar.obj = overPartPole
                        wallGirderboardLineParamPar.upHeight = poleGranphy.upheight  '杆件的上标高
                        wallGirderboardLineParamPar.downHeight = poleGranphy.downheight  '杆件的下标高
                        wallGirderboardLineParamPar.id = poleGranphy.elem.Id.IntegerValue
                        wallGirderboardLineParamPar.priority = 5   '柱的编号为5

                        returnList.Add(wallGirderboardLineParamPar)
                        wallGirderBoardLineParam.Add(wallGirderboardLineParamPar)
                    Next
                End If
            Next
        End If

        '获取与杆件相交的连接件线段对象
        If colLJYParam IsNot Nothing AndAlso colLJYParam.Count > 0 Then
            ' Connector pass: each LevelLineGraphy's line is cut against lineGraphy with
            ' GetCrossPartObj. A non-Nothing crossing part is recorded with the connector's own
            ' heights and priority 7, with no height test against the host.
            For Each ljy As LevelLineGraphy In colLJYParam
                Dim ljyGraphy As GraphicsBlock = LayerObjectClass.GetCrossPartObj(ljy.lineGraphy, lineGraphy)
                If Not ljyGraphy Is Nothing Then
                    Dim wallGirderboardLineParamLJY As New OverObjClass  '定义变量的值
                    wallGirderboardLineParamLJY.obj = ljyGraphy
                    wallGirderboardLineParamLJY.upHeight = ljy.upheight        '连接件上标高
                    wallGirderboardLineParamLJY.downHeight = ljy.downheight    '连接件下标高
                    wallGirderboardLineParamLJY.id = ljy.elem.Id.IntegerValue
                    wallGirderboardLineParamLJY.priority = 7  '连接件的编号为7

                    returnList.Add(wallGirderboardLineParamLJY)
                    wallGirderBoardLineParam.Add(wallGirderboardLineParamLJY)
                End If
            Next
        End If

        '判断返回值是否为空，不空则将编号为1的放到返回值中
        If wallGirderBoardLineParam Is Nothing OrElse wallGirderBoardLineParam.Count = 0 Then
            ' An accumulator that is still empty, holding nothing from the caller and nothing
            ' found here, ends the method before the caller's pole-wall-girder entries are added.
            Return returnList
        End If

        ' Caller-supplied entries with a non-zero id are appended to both lists, and Nothing
        ' entries and id 0 are left out. Their priority is overwritten with 1 on the same objects
        ' the caller holds.
        If Not poleWallGirderLineParam Is Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            For Each thisWallGirderModelLineGraphyGR In poleWallGirderLineParam
                If thisWallGirderModelLineGraphyGR IsNot Nothing AndAlso thisWallGirderModelLineGraphyGR.id <> 0 Then
                    thisWallGirderModelLineGraphyGR.priority = 1
                    returnList.Add(thisWallGirderModelLineGraphyGR)
                    wallGirderBoardLineParam.Add(thisWallGirderModelLineGraphyGR)
                End If
            Next
        End If
        ' The returned list holds this call's non-hole records plus the priority-1 entries. The
        ' accumulator also keeps its earlier contents and the hole records.
        Return returnList
    End Function

End Class
