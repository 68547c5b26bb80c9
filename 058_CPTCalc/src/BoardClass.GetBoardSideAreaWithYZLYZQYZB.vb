' Computes a board's gross side (edge) area and subtracts the parts of that side covered by
' neighbouring components. The board's plan outline is turned into edges, and each edge
' contributes its length times the board thickness. Each candidate collection is then filtered in
' two stages: first the component's absolute elevation range must cross the board's, then its plan
' graphic must overlap the board's bottom graphic. The surviving elements are handed to
' GetBoardLevelLineGraphy for each edge. The covered segments it returns are grouped by elevation,
' de-duplicated, deducted from the area, and totalled per category into a text breakdown.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CPTCalc.CommandClass
Imports Func.GuanLianFuNew
Imports GraphicsMathLib
Imports Tang
Imports LockClass.btFy13pd5uf4WC4h18
Partial Public Class BoardClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Returns the net side area and fills boardSideDedArea with a per-category deduction
    ''' breakdown. It adds the id of every element that caused a deduction to col3DCheckId. xs is
    ''' the board's slope factor and is treated as flat when it is within 0.0001 of 1. It returns 0
    ''' when the board has no bottom graphic or no outline edges.
    ''' </summary>
    Private Function GetBoardSideArea(ByVal board As Element, ByVal colCrossYZL As Collection, ByVal colCrossGirder As Collection,
                                        ByVal xs As Double,
                                      ByVal colCrossFloor As Collection, ByVal colCrossPole As Collection, ByVal colCrossTwall As Collection, ByVal colCrossHjd As Collection, ByVal colCrossSlabEdge As Collection,
                                      ByRef boardSideDedArea As String, ByRef formulaBoardSideArea As String,
                                      ByRef col3DCheckId As Collection, ByVal colCrossYZQ As Collection, ByVal colCrossYZB As Collection, ByVal colCrossYZZ As Collection) As Double
        ' Net side area returned to the caller, copied from areaBoardSide at the end.
        Dim retBoardArea As Double = 0
        ' The bottom-face graphic serves two purposes: it is the source of the outline edges, and
        ' it is the plan region that every neighbour's graphic must overlap before that neighbour
        ' is kept.
        Dim boardBottomAreaObj As CadLib.GraphicsBlock = GetBoardBottomAreaObj(board)
        If boardBottomAreaObj Is Nothing Then
            Return 0
        End If
        '板轮廓大线
        Dim colLineObjs As Collection = TransAreaobjToLineObj(boardBottomAreaObj)
        ' With no outline edges there is no side to measure, so the method stops before any
        ' candidate work is done.
        If colLineObjs Is Nothing OrElse colLineObjs.Count = 0 Then
            Return 0
        End If
        '板厚
        Dim boardDh As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, board)

        ''获取板上下口绝对高程
        Dim boardUpRL As Double = 0, boardDownRL As Double = 0
        ' The board's top and bottom absolute elevations fill the two ByRef variables. They are
        ' the reference range for every IsCross test below.
        ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, boardUpRL, boardDownRL)

        ' Each lookup value is used both as item and as key. A repeated value would make
        ' Collection.Add throw. The same lookup values reappear in the category branches of the
        ' deduction loop.
        Dim colL13 As New Collection
        colL13.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(11712), kgbOBx7BanbFa22Hp9.ol99ukmDA(11712), Nothing, Nothing)
        colL13.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(11722), kgbOBx7BanbFa22Hp9.ol99ukmDA(11722), Nothing, Nothing)
        colL13.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(11732), kgbOBx7BanbFa22Hp9.ol99ukmDA(11732), Nothing, Nothing)
        colL13.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(11744), kgbOBx7BanbFa22Hp9.ol99ukmDA(11744), Nothing, Nothing)
        colL13.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(11688), kgbOBx7BanbFa22Hp9.ol99ukmDA(11688), Nothing, Nothing)
        colL13.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(11756), kgbOBx7BanbFa22Hp9.ol99ukmDA(11756), Nothing, Nothing)

        ' A second keyed list of lookup values, passed with the others to
        ' GetOrderObjParamWithoutRepeat.
        Dim colQX9 As New Collection
        colQX9.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(6850), kgbOBx7BanbFa22Hp9.ol99ukmDA(6850), Nothing, Nothing)
        colQX9.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(6860), kgbOBx7BanbFa22Hp9.ol99ukmDA(6860), Nothing, Nothing)
        colQX9.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(3334), kgbOBx7BanbFa22Hp9.ol99ukmDA(3334), Nothing, Nothing)
        colQX9.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(2254), kgbOBx7BanbFa22Hp9.ol99ukmDA(2254), Nothing, Nothing)
        colQX9.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(4468), kgbOBx7BanbFa22Hp9.ol99ukmDA(4468), Nothing, Nothing)
        colQX9.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(4478), kgbOBx7BanbFa22Hp9.ol99ukmDA(4478), Nothing, Nothing)


        ' A third keyed list of lookup values for GetOrderObjParamWithoutRepeat.
        Dim colFB7 As New Collection
        colFB7.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(3206), kgbOBx7BanbFa22Hp9.ol99ukmDA(3206), Nothing, Nothing)
        colFB7.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(6780), kgbOBx7BanbFa22Hp9.ol99ukmDA(6780), Nothing, Nothing)
        colFB7.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(6788), kgbOBx7BanbFa22Hp9.ol99ukmDA(6788), Nothing, Nothing)
        colFB7.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(6798), kgbOBx7BanbFa22Hp9.ol99ukmDA(6798), Nothing, Nothing)

        ' Single-entry list whose value is also the category compared for lenBB in the deduction
        ' loop.
        Dim colFloor3 As New Collection
        colFloor3.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(3796), kgbOBx7BanbFa22Hp9.ol99ukmDA(3796), Nothing, Nothing)

        ' Running net area: gross edge areas are added and covered segments are subtracted as the
        ' edges are processed.
        Dim areaBoardSide As Double = 0
        ' The string parameter gets a placeholder value here and is overwritten by the full
        ' breakdown before returning.
        boardSideDedArea = 0
        ' Each len accumulator sums covered length × overlap for one category. At the end they are
        ' written, in a fixed order, into boardSideDedArea.
        Dim lenLType As Double = 0
        Dim lenLTB As Double = 0 '梁梁重叠长度
        Dim lenLTZ As Double = 0
        Dim lenLQ As Double = 0 '梁墙重叠长度
        Dim lenLhjd As Double = 0 '梁环基础重叠长度
        Dim lenLZHJ As Double = 0
        Dim lenLring As Double = 0
        Dim lenLlj As Double = 0
        Dim lenFBZ As Double = 0
        Dim lenBB As Double = 0
        Dim lenSlabEdge As Double = 0 '边层板

        ' Provides the category tests (IsPole, IsMainGirder, IsTWall, IsHJD) used to sort
        ' deductions.
        Dim cJudgement As New Judgement

        '判断梁是否与板相交
        Dim colGirderId As New Collection
        '判断板是否垂直相交
        Dim colFloorId As New Collection
        '判断承台与板是否垂直相交
        Dim colPoleId As New Collection
        '判断砖墙与板是否垂直相交
        Dim colTwallId As New Collection
        '判断环基础是否垂直相交
        Dim colHjdId As New Collection
        '判断边层板是否垂直相交
        Dim colSlabEdgeId As New Collection
        ' Girder filter: a girder is kept in colGirderId only if its elevation range crosses the
        ' board's, IsSlantedBoardSubstractGirder accepts it, and its side graphic overlaps the
        ' board's bottom graphic.
        If Not (colCrossGirder Is Nothing) AndAlso colCrossGirder.Count > 0 Then
            For Each ele As Element In colCrossGirder
                Dim girderHeightUpLoc As Integer = 0
                Dim girderHeightDownLoc As Integer = 0
                Dim girderGraphy As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)
                If girderGraphy IsNot Nothing Then
                    ' A girder whose slope factor is about 1 is flat, so its stored top and bottom
                    ' elevations are used directly. A sloped girder has its range rebuilt from its
                    ' bounding box instead.
                    If Math.Abs(GriderClass.GetGirderXS(girderGraphy, ele) - 1) < 0.0001 Then
                        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ele, girderHeightDownLoc, girderHeightUpLoc)
                    Else
                        ' Bounding-box Z values are in Revit's internal feet, so multiplying by
                        ' 304.8 converts them to millimetres.
                        Dim boundBox As BoundingBoxXYZ = ele.BoundingBox(m_doc.GetElement(ele.OwnerViewId))
                        Dim girderHeightUp As Double = boundBox.Max.Z * 304.8
                        Dim girderHeightDown As Double = boundBox.Min.Z * 304.8
                        Dim girderMiddleHeight As Double = (girderHeightUp + girderHeightDown) / 2
                        Dim girderHeight As Integer = 0
                        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, ele, girderHeight, 0, m_app)
                        ' The range is centred on the bounding-box midpoint with the girder's
                        ' nominal height. Example: a box from 2400 to 3200 with height 600 gives
                        ' midpoint 2800, so 3100 on top and 2500 below.
                        girderHeightUpLoc = girderMiddleHeight + girderHeight / 2
                        girderHeightDownLoc = girderMiddleHeight - girderHeight / 2

                        '梁位置修正
                        Dim moveZ = boardUpRL - girderHeightUpLoc
                        girderHeightUpLoc = girderHeightUpLoc + moveZ
                        girderHeightDownLoc = girderHeightDownLoc + moveZ
                    End If
                    ' Both conditions must hold. The elevation test uses the board range truncated
                    ' to integers.
                    If IsCross(CInt(boardUpRL), CInt(boardDownRL), girderHeightUpLoc, girderHeightDownLoc) AndAlso IsSlantedBoardSubstractGirder(board, xs, ele) Then
                        Dim girderHeight As Integer = 0, offsetLen As Integer = 0
                        ' Here the fourth argument receives the value whose half is passed to
                        ' GetAreaObj as the offset for building the girder's side graphic.
                        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, ele, offsetLen, girderHeight, m_app)
                        Dim colGirderSideObj As CadLib.GraphicsBlock = GetAreaObj(girderGraphy, girderHeight / 2)
                        If colGirderSideObj IsNot Nothing Then
                            If GraphicsMathLib.OverlayClass.IsOverGraphy(boardBottomAreaObj, colGirderSideObj) Then
                                colGirderId.Add(ele)
                            End If
                        End If
                    End If
                End If
            Next ele
        End If
        ' Floor filter: an element is kept in colFloorId when its elevation range crosses the
        ' board's and its bottom graphic overlaps the board's bottom graphic.
        If Not (colCrossFloor Is Nothing) AndAlso colCrossFloor.Count > 0 Then
            For Each ele As Element In colCrossFloor
                Dim floorXs As Double = 1
                ' Family instances keep a slope factor of 1; other elements have theirs computed.
                If TypeOf ele Is FamilyInstance Then
                Else
                    floorXs = GetBoardXS(m_doc, m_app, ele)
                End If
                ' Skips a flat floor when this board is sloped. A flat board checks every floor,
                ' but a sloped board only checks sloped floors.
                If Not (Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(floorXs - 1) < 0.0001) Then
                    Dim floorHeightUpLoc As Integer = 0, floorHeightDownLoc As Integer = 0
                    ' Flat floors use their stored absolute top and bottom elevations.
                    If Math.Abs(floorXs - 1) < 0.0001 Then
                        ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, ele, floorHeightUpLoc, floorHeightDownLoc)
                    Else
                        Dim floorDh As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, ele)
                        Dim boundBox As BoundingBoxXYZ = ele.BoundingBox(m_doc.GetElement(ele.OwnerViewId))
                        Dim floorHeightUp As Double = boundBox.Max.Z * 304.8
                        Dim floorHeightDown As Double = boundBox.Min.Z * 304.8
                        ' With no thickness the bounding-box extent is used. Otherwise the range
                        ' is the box centre ± half the thickness. Example: a box from 2800 to 3400
                        ' with thickness 200 gives 3200 and 3000.
                        If floorDh = 0 Then
                            floorHeightUpLoc = floorHeightUp
                            floorHeightDownLoc = floorHeightDown
                        Else
                            floorHeightUpLoc = (floorHeightUp + floorHeightDown + floorDh) / 2
                            floorHeightDownLoc = (floorHeightUp + floorHeightDown - floorDh) / 2
                        End If
                    End If
                    If IsCross(CInt(boardUpRL), CInt(boardDownRL), floorHeightUpLoc, floorHeightDownLoc) Then
                        Dim colFloorSideObj As CadLib.GraphicsBlock = GetBoardBottomAreaObj(ele)
                        If colFloorSideObj IsNot Nothing Then
                            If GraphicsMathLib.OverlayClass.IsOverGraphy(boardBottomAreaObj, colFloorSideObj) Then
                                colFloorId.Add(ele)
                            End If
                        End If
                    End If
                End If
            Next ele
        End If
        ' Pole filter: the elevation range comes from GetPoleAbsoluteUDHeight, and the plan
        ' graphic comes from GetComponentAreaGraphy filling colPoleSideObj.
        If Not (colCrossPole Is Nothing) AndAlso colCrossPole.Count > 0 Then
            For Each ele As Element In colCrossPole
                Dim poleHeightUpLoc As Double = 0, poleHeightDownLoc As Double = 0
                ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, ele, poleHeightUpLoc, poleHeightDownLoc)
                If IsCross(CInt(boardUpRL), CInt(boardDownRL), CInt(poleHeightUpLoc), CInt(poleHeightDownLoc)) Then
                    Dim colPoleSideObj As CadLib.GraphicsBlock = Nothing
                    ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, ele, colPoleSideObj)

                    If colPoleSideObj IsNot Nothing Then
                        If GraphicsMathLib.OverlayClass.IsOverGraphy(boardBottomAreaObj, colPoleSideObj) Then
                            colPoleId.Add(ele)
                        End If
                    End If
                End If
            Next ele
        End If
        ' Wall filter: the elevations are read using the wall's own Document, and the plan graphic
        ' comes from GetWallGraphy.
        If Not (colCrossTwall Is Nothing) AndAlso colCrossTwall.Count > 0 Then
            For Each ele As Element In colCrossTwall
                Dim twallHeightUpLoc As Double = 0, twallHeightDownLoc As Double = 0
                ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(ele.Document, ele, twallHeightUpLoc, twallHeightDownLoc)
                If IsCross(CInt(boardUpRL), CInt(boardDownRL), CInt(twallHeightUpLoc), CInt(twallHeightDownLoc)) Then
                    Dim colTwallSideObj As CadLib.GraphicsBlock = GetWallGraphy(ele)
                    If colTwallSideObj IsNot Nothing Then
                        If GraphicsMathLib.OverlayClass.IsOverGraphy(boardBottomAreaObj, colTwallSideObj) Then
                            colTwallId.Add(ele)
                        End If
                    End If
                End If
            Next ele
        End If
        ' Filter for the colCrossHjd candidates. Each element must pass the elevation test and the
        ' plan overlap, like the other filters.
        If Not (colCrossHjd Is Nothing) AndAlso colCrossHjd.Count > 0 Then
            For Each ele As Element In colCrossHjd
                Dim hjdHeightUpLoc As Double = 0, hjdHeightDownLoc As Double = 0
                ' A FilledRegion has no elevation of its own, so it takes the board's own top and
                ' bottom as its range.
                If TypeOf ele Is FilledRegion Then '是否层染色
                    hjdHeightUpLoc = boardUpRL
                    hjdHeightDownLoc = boardDownRL
                Else
                    ' Other elements are kept only if this property holds the id of the current
                    ' board. An empty value or a different id skips the element. CInt will throw
                    ' on a non-numeric value.
                    Dim strBoardId As String = RevitLib.RevitDBOClass.GetProperValue(ele, m_doc, kgbOBx7BanbFa22Hp9.ol99ukmDA(8264))
                    If strBoardId Is Nothing OrElse strBoardId.Length = 0 OrElse CInt(strBoardId) <> board.Id.IntegerValue Then
                        Continue For
                    Else
                        ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, ele, hjdHeightUpLoc, hjdHeightDownLoc)
                    End If
                End If

                If IsCross(CInt(boardUpRL), CInt(boardDownRL), CInt(hjdHeightUpLoc), CInt(hjdHeightDownLoc)) Then
                    Dim colHjdSideObj As CadLib.GraphicsBlock = Nothing
                    GetHjdAreaGraphy(m_doc, m_app, ele, colHjdSideObj)
                    If colHjdSideObj IsNot Nothing Then
                        If GraphicsMathLib.OverlayClass.IsOverGraphy(boardBottomAreaObj, colHjdSideObj) Then
                            colHjdId.Add(ele)
                        End If
                    End If
                End If
            Next ele
        End If
        ' Slab-edge filter: both the heights and the plan graphic come from LJYClass.
        If Not (colCrossSlabEdge Is Nothing) AndAlso colCrossSlabEdge.Count <> 0 Then
            For Each ele As Element In colCrossSlabEdge
                Dim slabEdgeHeightUpLoc As Double, slabEdgeHeightDownLoc As Double
                LJYClass.GetLJYAbsoluteUDHeight(m_doc, ele, slabEdgeHeightUpLoc, slabEdgeHeightDownLoc)
                If IsCross(CInt(boardUpRL), CInt(boardDownRL), CInt(slabEdgeHeightUpLoc), CInt(slabEdgeHeightDownLoc)) Then
                    Dim colSlabEdgeSideObj As CadLib.GraphicsBlock = Nothing
                    LJYClass.GetLJYAreaGraphy(m_doc, ele, colSlabEdgeSideObj)
                    If colSlabEdgeSideObj IsNot Nothing Then
                        If GraphicsMathLib.OverlayClass.IsOverGraphy(boardBottomAreaObj, colSlabEdgeSideObj) Then
                            colSlabEdgeId.Add(ele)
                        End If
                    End If
                End If
            Next ele
        End If
        ' Main pass over the outline edges. Every edge adds its gross area first, even when
        ' nothing covers it.
        For Each lineobj As CadLib.GraphicsBlock In colLineObjs
            If lineobj Is Nothing Then Continue For
            areaBoardSide = areaBoardSide + (lineobj.CalcLen * boardDh)
            ' Returns the covered pieces of this edge produced by the kept candidates and the
            ' three extra collections. An empty result leaves the edge's full gross area in place.
            Dim colLevelLineObjs As Collection = GetBoardLevelLineGraphy(board, lineobj, colCrossYZL, colGirderId, xs, colFloorId, colPoleId, colTwallId, colHjdId, colSlabEdgeId, colCrossYZQ, colCrossYZB, colCrossYZZ)
            If colLevelLineObjs Is Nothing OrElse colLevelLineObjs.Count = 0 Then Continue For
            ' Groups the pieces into sub-collections by elevation. Each group is handled
            ' separately below.
            Dim colAbsoluteLineObj As Collection = OrderLineGraphysByElevation(colLevelLineObjs)
            If colAbsoluteLineObj Is Nothing Then Continue For
            For Each colLevelLineObj As Collection In colAbsoluteLineObj
                If colLevelLineObj.Count = 0 Then Continue For
                Dim colsameElevationLine As New Collection
                ' Each piece is flattened into four consecutive slots: line graphic, top height,
                ' bottom height and element id. The loop below reads colAllobj in the same
                ' four-slot stride.
                For Each levelLineObj As LevelLineGraphy In colLevelLineObj
                    colsameElevationLine.Add(levelLineObj.lineGraphy, Nothing, Nothing, Nothing)
                    colsameElevationLine.Add(levelLineObj.upheight, Nothing, Nothing, Nothing)
                    colsameElevationLine.Add(levelLineObj.downheight, Nothing, Nothing, Nothing)
                    colsameElevationLine.Add(levelLineObj.elem.Id.IntegerValue, Nothing, Nothing, Nothing)
                Next
                Dim colAllobj As Collection = Nothing
                ' Fills colAllobj from this edge, the four keyed lists and the flattened group,
                ' with repeats removed.
                GetOrderObjParamWithoutRepeat(lineobj, colL13, colQX9, colFB7, colFloor3, colsameElevationLine, colAllobj)
                If colAllobj IsNot Nothing AndAlso colAllobj.Count > 0 Then

                    Dim colCent As Integer = colAllobj.Count
                    ' Steps through four-slot records. Slot i is the segment, i+1 the top, i+2 the
                    ' bottom, and i+3 the element id.
                    For i = 1 To colCent Step 4
                        ' Records with id 0 or no segment graphic produce no deduction.
                        If colAllobj(i + 3) = 0 Then Continue For
                        If colAllobj(i) Is Nothing Then Continue For

                        ' The category name chosen here decides which len accumulator receives the
                        ' record.
                        Dim catEWName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(colAllobj(i + 3)))), m_doc, kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                        Dim xs91 As Integer = 0
                        ' Each deduction is segment length × the value IsCross leaves in xs91.
                        ' Example: a 2000 segment with xs91 of 150 removes 300000 from the area.
                        If IsCross(CInt(boardUpRL), CInt(boardDownRL), CInt(colAllobj(i + 1)), CInt(colAllobj(i + 2)), xs91) Then
                            ' For this category the element must really be a SlabEdge. If it is
                            ' not, the whole record is skipped: nothing is deducted and its id is
                            ' not recorded.
                            If catEWName = kgbOBx7BanbFa22Hp9.ol99ukmDA(7970) Then
                                Dim bSlabEdge As Element = m_doc.GetElement(New ElementId(CInt(colAllobj(i + 3))))
                                If Not TypeOf bSlabEdge Is SlabEdge Then
                                    Continue For
                                End If
                                ' Slab edges are totalled in their own accumulator before the
                                ' general category chain runs.
                                lenSlabEdge += CType(colAllobj(i), CadLib.GraphicsBlock).CalcLen * xs91
                                areaBoardSide = areaBoardSide - (CType(colAllobj(i), CadLib.GraphicsBlock).CalcLen * xs91)
                            Else
                                areaBoardSide = areaBoardSide - (CType(colAllobj(i), CadLib.GraphicsBlock).CalcLen * xs91)
                            End If
                            ' Only the first matching branch adds to a total. Every crossing
                            ' record is still deducted from the area above, whether or not any
                            ' branch matches here.
                            If cJudgement.IsPole(catEWName) Then
                                lenLZHJ = lenLZHJ + (CType(colAllobj(i), CadLib.GraphicsBlock).CalcLen * xs91)
                            ElseIf cJudgement.IsMainGirder(catEWName) Then
                                lenLTB = lenLTB + (CType(colAllobj(i), CadLib.GraphicsBlock).CalcLen * xs91)
                            ElseIf cJudgement.IsTWall(catEWName) Then
                                lenLQ = lenLQ + (CType(colAllobj(i), CadLib.GraphicsBlock).CalcLen * xs91)
                            ElseIf catEWName = kgbOBx7BanbFa22Hp9.ol99ukmDA(3796) Then
                                lenBB = lenBB + (CType(colAllobj(i), CadLib.GraphicsBlock).CalcLen * xs91)
                            ElseIf cJudgement.IsHJD(catEWName) Then
                                lenLhjd = lenLhjd + (CType(colAllobj(i), CadLib.GraphicsBlock).CalcLen * xs91)
                            ElseIf catEWName = kgbOBx7BanbFa22Hp9.ol99ukmDA(11722) Then
                                lenLTZ = lenLTZ + (CType(colAllobj(i), CadLib.GraphicsBlock).CalcLen * xs91)
                            ElseIf catEWName = kgbOBx7BanbFa22Hp9.ol99ukmDA(11732) OrElse catEWName = kgbOBx7BanbFa22Hp9.ol99ukmDA(11744) Then
                                lenLring = lenLring + (CType(colAllobj(i), CadLib.GraphicsBlock).CalcLen * xs91)
                            ElseIf catEWName = kgbOBx7BanbFa22Hp9.ol99ukmDA(11756) Then
                                lenLlj = lenLlj + (CType(colAllobj(i), CadLib.GraphicsBlock).CalcLen * xs91)
                            ElseIf catEWName = kgbOBx7BanbFa22Hp9.ol99ukmDA(11688) Then
                                lenFBZ = lenFBZ + (CType(colAllobj(i), CadLib.GraphicsBlock).CalcLen * xs91)
                            ElseIf catEWName = kgbOBx7BanbFa22Hp9.ol99ukmDA(11712) Then
                                lenLType = lenLType + (CType(colAllobj(i), CadLib.GraphicsBlock).CalcLen * xs91)
                            End If
                            ' The Collection is keyed by the id string, so this check prevents a
                            ' duplicate-key exception when one element covers several segments or
                            ' edges.
                            If Not (col3DCheckId.Contains(colAllobj(i + 3).ToString)) Then
                                col3DCheckId.Add(colAllobj(i + 3), colAllobj(i + 3).ToString, Nothing, Nothing)
                            End If
                        End If
                    Next i
                End If
            Next colLevelLineObj
        Next lineobj
        ' Deductions can exceed the gross area when coverings overlap, so the result is clamped at
        ' zero.
        If areaBoardSide < 0 Then areaBoardSide = 0
        ' Builds the breakdown by joining lookup labels with each total divided by 1,000,000. For
        ' example, a total of 300000 appears as 0.3. The totals are always written in the same
        ' category order.
        boardSideDedArea = kgbOBx7BanbFa22Hp9.ol99ukmDA(12636) & CTDbl((lenLType / 1000) / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11186) _
            & CTDbl((lenLTZ / 1000) / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11202) _
            & CTDbl((lenLring / 1000) / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11218) _
            & CTDbl((lenLlj / 1000) / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11256) _
            & CTDbl((lenFBZ / 1000) / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7742) _
            & CTDbl((lenLZHJ / 1000) / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7918) _
            & CTDbl((lenLhjd / 1000) / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5534) _
            & CTDbl((lenLQ / 1000) / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) _
            & CTDbl((lenLTB / 1000) / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11358) _
            & CTDbl((lenBB / 1000) / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11502) _
            & CTDbl((lenSlabEdge / 1000) / 1000)
        ' The area returned is the clamped net value.
        retBoardArea = areaBoardSide
        Return retBoardArea
    End Function
End Class
