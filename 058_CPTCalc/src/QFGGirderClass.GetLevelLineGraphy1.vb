' Collects the stretches of one level line of the current element that lie under its neighbours:
' girders, CT members, doors, windows and openings, boards, two wall groups and precomputed areas.
' Each piece is tagged with that neighbour's top and bottom heights. Each neighbour group has its
' own block, run in a fixed order, and most blocks follow the same steps: find the neighbour's
' vertical range, test it against the current element's range with IsCross, build a plan area for
' the neighbour, overlay lineGraphy with it, and wrap each resulting piece in a LevelLineGraphy.
' The fields m_doc, m_app, curEle, CurGraphy, upHeight and downHeight are only read here.
' Comparing element ids drops a parallel or coincident neighbour so the pair is not counted twice.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports System.Math
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit
Partial Public Class QFGGirderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Returns a Collection of LevelLineGraphy, in block order: cross girders, CT members,
    ''' doors/windows/openings, QFG girders, boards, side girders, Q walls, T walls, then the
    ''' precomputed areas. elem's vertical range decides which neighbours count, and lineGraphy is
    ''' the line that gets cut into pieces.
    ''' </summary>
    Private Function GetLevelLineGraphy1(ByVal elem As Autodesk.Revit.DB.Element, ByVal xs As Double, ByVal lineGraphy As CadLib.GraphicsBlock, _
           ByVal poleWallGirderAreaParam As Collection, ByVal colCrossGirder As Collection, ByVal colCrossQFGGirder As Collection, ByVal colCrossCT As Collection, ByVal colCrossMCD As Collection, ByVal colCrossBoard As Collection, ByVal colSideGirder As Collection, ByVal colCrossQWall As Collection, ByVal colCrossTWall As Collection) As Collection
        Dim elems As New Collection
        ' Returns an empty collection when there is no line to cut or when every neighbour
        ' collection is Nothing or empty, so callers always get a collection, never Nothing.
        If lineGraphy Is Nothing OrElse ((colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossCT Is Nothing OrElse colCrossCT.Count = 0) AndAlso (colCrossQFGGirder Is Nothing OrElse colCrossQFGGirder.Count = 0) AndAlso _
            (colSideGirder Is Nothing OrElse colSideGirder.Count = 0) AndAlso (poleWallGirderAreaParam Is Nothing OrElse poleWallGirderAreaParam.Count = 0) AndAlso _
            (colCrossBoard Is Nothing OrElse colCrossBoard.Count = 0) AndAlso (colCrossQWall Is Nothing OrElse colCrossQWall.Count = 0) AndAlso (colCrossTWall Is Nothing OrElse colCrossTWall.Count = 0) AndAlso (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0)) Then Return elems
        Dim bottomAbs As Double = 0.0
        Dim topAbs As Double = 0.0
        ' Fills bottomAbs and topAbs by reference with the current element's absolute bottom and
        ' top. The blocks below compare each neighbour's range against this pair.
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, bottomAbs, topAbs)

        Dim upHeight As Integer = 0
        Dim downHeight As Integer = 0
        ' The upHeight and downHeight filled here are locals that shadow the class fields of the
        ' same names. The door and window block reads the fields through Me, not these values.
        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, elem, upHeight, downHeight, m_app)
        ' Plan area of the current element. The QFG girder, side girder and wall blocks use it to
        ' decide whether pieces that lie on a neighbour's own outline should be filtered.
        Dim gelemArea As CadLib.GraphicsBlock = ConstructGirderAreaObj(elem)
        '判断矩形透建筑跳转
        Dim curGirderTbp As CadLib.GraphicsBlock() = GetWallSideNotParallelMidLine(curEle)
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each e As Autodesk.Revit.DB.Element In colCrossGirder
                Dim elemTopAbs As Integer = 0
                Dim elemBottomAbs As Integer = 0
                ' Location line of the neighbour. A neighbour without one is skipped, because
                ' GetGirderXS needs it to choose how heights are found.
                Dim lineG As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, e)
                If lineG Is Nothing Then Continue For
                ' When GetGirderXS gives 1 (within 0.0001), the neighbour's own absolute heights
                ' are read directly. Note the argument order here: bottom first, then top.
                If Math.Abs(GriderClass.GetGirderXS(lineG, e) - 1.0) < 0.0001 Then
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, e, elemBottomAbs, elemTopAbs)
                Else
                    ' Otherwise the height band is rebuilt from the bounding box in the
                    ' neighbour's owner view. Z values are multiplied by 304.8 to turn Revit's
                    ' internal feet into millimetres.
                    Dim bx As BoundingBoxXYZ = e.BoundingBox(m_doc.GetElement(e.OwnerViewId))
                    Dim maxH As Double = bx.Max.Z * 304.8
                    Dim minH As Double = bx.Min.Z * 304.8
                    Dim centerAbs As Double = (maxH + minH) / 2
                    Dim boardHeight As Integer = 0.0
                    Dim usedHeight As Double = 0.0
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, e, boardHeight, usedHeight, m_app)
                    ' Builds a band of the neighbour's board height around the box centre. The
                    ' results go into Integer variables, so they are rounded.
                    elemTopAbs = centerAbs + boardHeight / 2
                    elemBottomAbs = centerAbs - boardHeight / 2
                    ' Shifts the band so its top lines up with the current element's top. Example:
                    ' box 2400–3000 gives centre 2700; board height 600 gives band 2400–3000; with
                    ' topAbs 3200, deltaH is 200 and the band becomes 2600–3200.
                    Dim deltaH As Double = topAbs - elemTopAbs
                    elemTopAbs += deltaH
                    elemBottomAbs += deltaH
                End If
                ' Only neighbours whose vertical range crosses the current element's range produce
                ' pieces. A neighbour with no area gives nothing either.
                If IsCross(topAbs, bottomAbs, elemTopAbs, elemBottomAbs) Then
                    Dim girderArea As CadLib.GraphicsBlock = ConstructGirderAreaObj(e)
                    If Not girderArea Is Nothing Then
                        Dim arr As CadLib.GraphicsBlock() = Nothing
                        ' Overlays lineGraphy with the neighbour's area. arr receives the
                        ' resulting pieces, or stays Nothing when there are none.
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderArea, arr)
                        If Not arr Is Nothing Then
                            For Each one In arr
                                ' Each piece keeps the neighbour's height band and the neighbour
                                ' element itself, so later steps know what covers that stretch and
                                ' at what height.
                                Dim lv As New LevelLineGraphy
                                lv.lineGraphy = one
                                lv.upheight = elemTopAbs
                                lv.downheight = elemBottomAbs
                                lv.elem = e
                                elems.Add(lv)
                            Next
                        End If
                    End If
                End If
            Next
        End If
        ' CT members follow the same height and overlay steps as cross girders, plus one check for
        ' parallel members.
        If Not colCrossCT Is Nothing AndAlso colCrossCT.Count > 0 Then
            For Each e As Autodesk.Revit.DB.Element In colCrossCT
                Dim elemTopAbs As Integer = 0
                Dim elemBottomAbs As Integer = 0
                Dim lineG As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, e)
                If lineG Is Nothing Then Continue For
                Dim WidthOrdia As Double = GriderClass.GetGirderXS(lineG, e)
                ' A CT member parallel to CurGraphy with a lower id than elem is skipped. The
                ' overlap of a parallel pair is therefore recorded only while the lower-id element
                ' is processed.
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineG, CurGraphy) AndAlso _
                e.Id.IntegerValue < elem.Id.IntegerValue Then
                    Continue For
                End If
                If Math.Abs(WidthOrdia - 1.0) < 0.0001 Then
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, e, elemBottomAbs, elemTopAbs)
                Else
                    Dim bx As BoundingBoxXYZ = e.BoundingBox(m_doc.GetElement(e.OwnerViewId))
                    Dim maxH As Double = bx.Max.Z * 304.8
                    Dim minH As Double = bx.Min.Z * 304.8
                    Dim centerAbs As Double = (maxH + minH) / 2
                    Dim boardHeight As Integer = 0.0
                    Dim usedHeight As Double = 0.0
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, e, boardHeight, usedHeight, m_app)
                    elemTopAbs = centerAbs + boardHeight / 2
                    elemBottomAbs = centerAbs - boardHeight / 2
                    Dim deltaH As Double = topAbs - elemTopAbs
                    elemTopAbs += deltaH
                    elemBottomAbs += deltaH
                End If
                If IsCross(topAbs, bottomAbs, elemTopAbs, elemBottomAbs) Then
                    Dim girderArea As CadLib.GraphicsBlock = ConstructGirderAreaObj(e)
                    If Not girderArea Is Nothing Then
                        Dim arr As CadLib.GraphicsBlock() = Nothing
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderArea, arr)
                        If Not arr Is Nothing Then
                            For Each one In arr
                                Dim lv As New LevelLineGraphy
                                lv.lineGraphy = one
                                lv.upheight = elemTopAbs
                                lv.downheight = elemBottomAbs
                                lv.elem = e
                                elems.Add(lv)
                            Next
                        End If
                    End If
                End If
            Next
        End If
        ' Doors, windows and openings take their plan width from the thickness of their host wall.
        ' An element whose host is not found, or that is neither a FamilyInstance nor an Opening,
        ' is skipped.
        If Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count > 0 Then
            For Each e As Autodesk.Revit.DB.Element In colCrossMCD
                Dim elemWidth As Integer = 0
                Dim hostWall As Autodesk.Revit.DB.Element = Nothing
                If TypeOf e Is Autodesk.Revit.DB.FamilyInstance Then
                    hostWall = TryCast(e, Autodesk.Revit.DB.FamilyInstance).Host
                ElseIf TypeOf e Is Autodesk.Revit.DB.Opening Then
                    hostWall = TryCast(e, Autodesk.Revit.DB.Opening).Host
                End If
                If hostWall Is Nothing Then Continue For
                elemWidth = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, hostWall)
                Dim mcdTopAbs As Double = 0.0
                Dim mcdBottomAbs As Double = 0.0
                ' Reads the real top and bottom of the door, window or opening. Note that this
                ' call returns top first, unlike the girder height calls.
                ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(m_doc, e, mcdTopAbs, mcdBottomAbs)
                ' The test uses the class fields Me.upHeight and Me.downHeight, not topAbs and
                ' bottomAbs, so these elements are judged against a different range from the other
                ' blocks.
                If IsCross(Me.upHeight, Me.downHeight, mcdTopAbs, mcdBottomAbs) Then
                    ' Elements whose class name comes back as the label "门" take a separate path.
                    ' ConstructMLCLocation gives several located lines, each with its own heights,
                    ' and each line is widened by half the wall thickness.
                    If ElevationLib.MemoryProperDataClass.GetComponentClassName(e, e.Document, "门") = "门" Then
                        Dim pts As Collection = ConstructMLCLocation(m_doc, e)
                        For Each pt As LevelLineGraphy In pts
                            Dim area As CadLib.GraphicsBlock = GetAreaObj(pt.lineGraphy, elemWidth / 2)
                            If area Is Nothing Then Continue For
                            If GraphicsMathLib.OverlayClass.IsOverGraphy(lineGraphy, area) Then
                                Dim arr As CadLib.GraphicsBlock() = Nothing
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, area, arr)
                                If Not arr Is Nothing Then
                                    For Each one In arr
                                        Dim lx As New LevelLineGraphy
                                        lx.lineGraphy = one
                                        ' Door pieces take the heights of their own located line,
                                        ' not the door's overall top and bottom read above.
                                        lx.upheight = pt.upheight
                                        lx.downheight = pt.downheight
                                        lx.elem = e
                                        elems.Add(lx)
                                    Next
                                End If
                            End If
                        Next
                        ' Skips the generic location step below, so a door is never handled twice.
                        Continue For
                    End If
                    ' Other elements get a single location line: the hole location for an Opening,
                    ' the door/window location for anything else. It is then widened by half the
                    ' host wall thickness.
                    Dim GirderLineGraphy As CadLib.GraphicsBlock = Nothing
                    If TypeOf e Is Autodesk.Revit.DB.Opening Then
                        GirderLineGraphy = ConstructHoleLocation(m_doc, e)
                    Else
                        GirderLineGraphy = ConstructDoorWindowLocation(m_doc, e)
                    End If
                    If GirderLineGraphy Is Nothing Then Continue For
                    Dim areaGraphy As CadLib.GraphicsBlock = GetAreaObj(GirderLineGraphy, elemWidth / 2)
                    If areaGraphy Is Nothing Then Continue For
                    ' IsOverGraphy is checked before the overlay, so only areas that actually
                    ' overlap the line are cut against it.
                    If GraphicsMathLib.OverlayClass.IsOverGraphy(lineGraphy, areaGraphy) Then
                        Dim arr As CadLib.GraphicsBlock() = Nothing
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, areaGraphy, arr)
                        For Each one In arr
                            Dim lx As New LevelLineGraphy
                            lx.lineGraphy = one
                            ' These pieces carry the element's real top and bottom from
                            ' GetMCDRealUDHeight.
                            lx.upheight = mcdTopAbs
                            lx.downheight = mcdBottomAbs
                            lx.elem = e
                            elems.Add(lx)
                        Next
                    End If
                End If
            Next
        End If
        ' QFG girders: neighbour locations are reshaped against each other, and pieces on shared
        ' edges are filtered by checking for a crossing with curEle's side lines.
        If Not colCrossQFGGirder Is Nothing AndAlso colCrossQFGGirder.Count > 0 Then
            For Each e As Autodesk.Revit.DB.Element In colCrossQFGGirder
                Dim elemTopAbs As Integer = 0
                Dim elemBottomAbs As Integer = 0
                ' Side lines of this neighbour. Below they are crossed against curGirderTbp to
                ' decide whether a piece on the neighbour's outline is kept.
                Dim girderTbp As CadLib.GraphicsBlock() = GetWallSideNotParallelMidLine(e)
                Dim lineG As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, e)
                Dim SideGirderName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(e.Id.IntegerValue)), m_doc, "门")
                ' Skips the neighbour when it has the same class name as elem and is either elem
                ' itself or has a lower id. Among same-class pairs, only the lower-id element
                ' records the overlap.
                If ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(elem.Id.IntegerValue)), m_doc, "门") = SideGirderName AndAlso (e.Id = elem.Id OrElse e.Id.IntegerValue < elem.Id.IntegerValue) Then
                    Continue For
                End If
                ' Collects every other QFG girder plus curEle, so ConstructQFGGirderLocationGraphy
                ' can shape this neighbour's location line against all of them.
                Dim col As New Collection()
                For Each ce As Autodesk.Revit.DB.Element In colCrossQFGGirder
                    If ce.Id.IntegerValue <> e.Id.IntegerValue Then
                        col.Add(ce)
                    End If
                Next
                col.Add(curEle)
                lineG = GirderBase.ConstructQFGGirderLocationGraphy(e, lineG, col)
                If lineG Is Nothing Then Continue For
                Dim Width As Double = GriderClass.GetGirderXS(lineG, e)
                ' When the reshaped line is parallel to CurGraphy, has the same length, and has
                ' the same end points in either direction, the two lines coincide. The neighbour
                ' is then skipped if its id is lower than elem's.
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineG, CurGraphy) AndAlso lineG.CalcLen = CurGraphy.CalcLen Then
                    Dim b1 As New CadLib.PointDouble
                    Dim e1 As New CadLib.PointDouble
                    Dim b2 As New CadLib.PointDouble
                    Dim e2 As New CadLib.PointDouble
                    CurGraphy.GetBegEndPoint(b1, e1)
                    lineG.GetBegEndPoint(b2, e2)
                    If (GraphicsMathLib.ComponentMath.IsSamePoint(b1, b2) AndAlso GraphicsMathLib.ComponentMath.IsSamePoint(e1, e2) OrElse _
                    GraphicsMathLib.ComponentMath.IsSamePoint(b1, e2) AndAlso GraphicsMathLib.ComponentMath.IsSamePoint(e1, b2)) AndAlso e.Id.IntegerValue < elem.Id.IntegerValue Then
                        Continue For
                    End If
                End If
                If Math.Abs(Width - 1.0) < 0.0001 Then
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, e, elemBottomAbs, elemTopAbs)
                Else
                    Dim bx As BoundingBoxXYZ = e.BoundingBox(m_doc.GetElement(e.OwnerViewId))
                    Dim maxH As Double = bx.Max.Z * 304.8
                    Dim minH As Double = bx.Min.Z * 304.8
                    Dim centerAbs As Double = (maxH + minH) / 2
                    Dim boardHeight As Integer = 0.0
                    Dim usedHeight As Double = 0.0
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, e, boardHeight, usedHeight, m_app)
                    elemTopAbs = centerAbs + boardHeight / 2
                    elemBottomAbs = centerAbs - boardHeight / 2
                    '改变立管得标高
                    Dim deltaH As Double = topAbs - elemTopAbs
                    elemTopAbs += deltaH
                    elemBottomAbs += deltaH
                End If
                ' After the range test, the height lookup is called again without m_app into
                ' Double variables. Half of usedHeight becomes the buffer width of the neighbour's
                ' area.
                If IsCross(topAbs, bottomAbs, elemTopAbs, elemBottomAbs) Then
                    Dim usedHeight As Double = 0.0
                    Dim boardHeight As Double = 0.0
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, e, boardHeight, usedHeight)
                    Dim girderArea As CadLib.GraphicsBlock = GetAreaObj(lineG, usedHeight / 2)
                    If Not girderArea Is Nothing Then
                        Dim arr As CadLib.GraphicsBlock() = Nothing
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderArea, arr)
                        If Not arr Is Nothing Then
                            ' When the current element's area overlaps the neighbour's area,
                            ' pieces lying on the neighbour's outline need extra checks. Otherwise
                            ' every piece is kept.
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(gelemArea, girderArea) Then
                                For Each one In arr
                                    Dim linklineglassA As CadLib.GraphicsBlock = Nothing
                                    Dim isExist As Boolean = False
                                    ' For a piece on the outline, takes the first crossing part
                                    ' found between any of the neighbour's side lines and any of
                                    ' curEle's side lines. Later pairs are not tried once one is
                                    ' found.
                                    If GraphicsMathLib.OverlayClass.IsOnObjPath(girderArea, one) Then
                                        isExist = True
                                        For Each item In girderTbp
                                            If linklineglassA Is Nothing Then
                                                Dim girderTbp1 As CadLib.GraphicsBlock() = curGirderTbp
                                                For Each one11 As CadLib.GraphicsBlock In girderTbp1
                                                    If linklineglassA Is Nothing Then
                                                        linklineglassA = GetCrossPartObj(one11, item)
                                                    End If
                                                Next
                                            End If
                                        Next
                                    End If
                                    ' A piece is kept when it is not on the outline. An on-outline
                                    ' piece with no crossing is dropped. An on-outline piece with
                                    ' a crossing is kept only when the neighbour's id is not
                                    ' greater than curEle's.
                                    If Not linklineglassA Is Nothing OrElse isExist = False Then
                                        If Not linklineglassA Is Nothing AndAlso e.Id.IntegerValue > curEle.Id.IntegerValue Then
                                        Else
                                            Dim lv As New LevelLineGraphy
                                            lv.lineGraphy = one
                                            lv.upheight = elemTopAbs
                                            lv.downheight = elemBottomAbs
                                            lv.elem = e
                                            elems.Add(lv)
                                        End If
                                    End If
                                Next
                            Else
                                For Each one In arr
                                    Dim lv As New LevelLineGraphy
                                    lv.lineGraphy = one
                                    lv.upheight = elemTopAbs
                                    lv.downheight = elemBottomAbs
                                    lv.elem = e
                                    elems.Add(lv)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' Boards use their own absolute heights and the area under their bottom face instead of a
        ' location line.
        If Not colCrossBoard Is Nothing AndAlso colCrossBoard.Count > 0 Then
            For Each e As Autodesk.Revit.DB.Element In colCrossBoard
                ' GetBoardXS is called only for boards that are not family instances, and always
                ' before their heights are read.
                If TypeOf e Is Autodesk.Revit.DB.FamilyInstance = False Then
                    BoardClass.GetBoardXS(e.Document, m_app, e)
                End If
                Dim boardTopAbs As Integer = 0
                Dim boardBottomAbs As Integer = 0
                ' Fills the board's top and bottom by reference. Here top comes before bottom, the
                ' reverse of the girder height call.
                ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, e, boardTopAbs, boardBottomAbs)
                If IsCross(topAbs, bottomAbs, boardTopAbs, boardBottomAbs) Then
                    Dim crossBoardArea As CadLib.GraphicsBlock = GetBoardBottomAreaObj(e)
                    If Not crossBoardArea Is Nothing Then
                        Dim arr As CadLib.GraphicsBlock() = Nothing
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, crossBoardArea, arr)
                        If Not arr Is Nothing Then
                            For Each one In arr
                                Dim lv As New LevelLineGraphy
                                lv.lineGraphy = one
                                lv.upheight = boardTopAbs
                                lv.downheight = boardBottomAbs
                                lv.elem = e
                                elems.Add(lv)
                            Next
                        End If
                    End If
                End If
            Next
        End If
        ' Side girders skip elem itself and are reshaped against the other side girders plus
        ' curEle, like the QFG girders.
        If Not colSideGirder Is Nothing AndAlso colSideGirder.Count > 0 Then
            For Each e As Autodesk.Revit.DB.Element In colSideGirder
                If e.Id = elem.Id Then Continue For
                Dim elemTopAbs As Integer = 0
                Dim elemBottomAbs As Integer = 0
                Dim lineG As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, e)
                Dim col As New Collection()

                For Each ce As Autodesk.Revit.DB.Element In colSideGirder
                    If ce.Id.IntegerValue <> e.Id.IntegerValue Then
                        col.Add(ce)
                    End If
                Next
                col.Add(curEle)
                lineG = GirderBase.ConstructQFGGirderLocationGraphy(e, lineG, col)
                If lineG Is Nothing Then Continue For
                ' A reshaped side girder parallel to CurGraphy with a lower id than elem is
                ' skipped, so a parallel pair records the overlap only once.
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineG, CurGraphy) AndAlso e.Id.IntegerValue < elem.Id.IntegerValue Then
                    Continue For
                End If
                If Math.Abs(GriderClass.GetGirderXS(lineG, e) - 1.0) < 0.0001 Then
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, e, elemBottomAbs, elemTopAbs)
                Else
                    Dim bx As BoundingBoxXYZ = e.BoundingBox(m_doc.GetElement(e.OwnerViewId))
                    Dim maxH As Double = bx.Max.Z * 304.8
                    Dim minH As Double = bx.Min.Z * 304.8
                    Dim centerAbs As Double = (maxH + minH) / 2
                    Dim boardHeight As Integer = 0.0
                    Dim usedHeight As Double = 0.0
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, e, boardHeight, usedHeight, m_app)
                    elemTopAbs = centerAbs + boardHeight / 2
                    elemBottomAbs = centerAbs - boardHeight / 2
                    Dim deltaH As Double = topAbs - elemTopAbs
                    elemTopAbs += deltaH
                    elemBottomAbs += deltaH
                End If
                If IsCross(topAbs, bottomAbs, elemTopAbs, elemBottomAbs) Then
                    Dim usedHeight As Double = 0.0
                    Dim boardHeight As Double = 0.0
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, e, boardHeight, usedHeight)
                    ' The area is the reshaped line widened by half of usedHeight, as for QFG
                    ' girders.
                    Dim girderArea As CadLib.GraphicsBlock = GetAreaObj(lineG, usedHeight / 2)
                    If Not girderArea Is Nothing Then
                        Dim arr As CadLib.GraphicsBlock() = Nothing
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderArea, arr)
                        If Not arr Is Nothing Then
                            ' When the two areas overlap, pieces lying on the side girder's
                            ' outline are dropped with no crossing test. When they do not overlap,
                            ' all pieces are kept.
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(gelemArea, girderArea) Then
                                For Each one In arr
                                    If GraphicsMathLib.OverlayClass.IsOnObjPath(girderArea, one) = False Then
                                        Dim lv As New LevelLineGraphy
                                        lv.lineGraphy = one
                                        lv.upheight = elemTopAbs
                                        lv.downheight = elemBottomAbs
                                        lv.elem = e
                                        elems.Add(lv)
                                    End If
                                Next
                            Else
                                For Each one In arr
                                    Dim lv As New LevelLineGraphy
                                    lv.lineGraphy = one
                                    lv.upheight = elemTopAbs
                                    lv.downheight = elemBottomAbs
                                    lv.elem = e
                                    elems.Add(lv)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' Q walls: the top is raised by 5 before the range test, and the raised value is also
        ' stored on the resulting pieces.
        If Not colCrossQWall Is Nothing AndAlso colCrossQWall.Count > 0 Then
            For Each e As Autodesk.Revit.DB.Element In colCrossQWall
                Dim wallTopAbs As Integer = 0
                Dim wallBottomAbs As Integer = 0
                ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, e, wallTopAbs, wallBottomAbs)
                wallTopAbs += 5
                If IsCross(topAbs, bottomAbs, wallTopAbs, wallBottomAbs) Then
                    Dim girderArea As CadLib.GraphicsBlock = GetWallGraphy(e)
                    Dim gitember As CadLib.GraphicsBlock = GetWallMidlineObj(e)
                    Dim wallPly As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, e)
                    ' The wall midline is extended against the other walls of the same collection
                    ' and then widened by half the wall thickness. This replaces the area from
                    ' GetWallGraphy.
                    gitember = GetExtendWallLocation(gitember, e, colCrossQWall)
                    girderArea = GetAreaObj(gitember, wallPly / 2)
                    If Not girderArea Is Nothing Then
                        Dim arr As CadLib.GraphicsBlock() = Nothing
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderArea, arr)
                        If Not arr Is Nothing Then
                            ' Same filter as for side girders: with overlapping areas, pieces on
                            ' the wall's outline are dropped.
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(gelemArea, girderArea) Then
                                For Each one In arr
                                    If GraphicsMathLib.OverlayClass.IsOnObjPath(girderArea, one) = False Then
                                        Dim lv As New LevelLineGraphy
                                        lv.lineGraphy = one
                                        lv.upheight = wallTopAbs
                                        lv.downheight = wallBottomAbs
                                        lv.elem = e
                                        elems.Add(lv)
                                    End If
                                Next
                            Else
                                For Each one In arr
                                    Dim lv As New LevelLineGraphy
                                    lv.lineGraphy = one
                                    lv.upheight = wallTopAbs
                                    lv.downheight = wallBottomAbs
                                    lv.elem = e
                                    elems.Add(lv)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If
        '文字墙需要沿着立管延伸
        If Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count > 0 Then
            ' T walls follow exactly the Q wall steps, including the +5 on the top. Midline
            ' extension looks only at other walls in colCrossTWall.
            For Each e As Autodesk.Revit.DB.Element In colCrossTWall
                Dim wallTopAbs As Integer = 0
                Dim wallBottomAbs As Integer = 0
                ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, e, wallTopAbs, wallBottomAbs)
                wallTopAbs += 5
                If IsCross(topAbs, bottomAbs, wallTopAbs, wallBottomAbs) Then
                    Dim girderArea As CadLib.GraphicsBlock = GetWallGraphy(e)
                    Dim gitember As CadLib.GraphicsBlock = GetWallMidlineObj(e)
                    Dim wallPly As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, e)
                    gitember = GetExtendWallLocation(gitember, e, colCrossTWall)
                    ' Area is the extended midline widened by half the thickness from
                    ' GetWallPlyByType.
                    girderArea = GetAreaObj(gitember, wallPly / 2)
                    If Not girderArea Is Nothing Then
                        Dim arr As CadLib.GraphicsBlock() = Nothing
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderArea, arr)
                        If Not arr Is Nothing Then
                            ' With overlapping areas, pieces on the wall outline are dropped.
                            ' Otherwise every piece is kept.
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(gelemArea, girderArea) Then
                                For Each one In arr
                                    If GraphicsMathLib.OverlayClass.IsOnObjPath(girderArea, one) = False Then
                                        Dim lv As New LevelLineGraphy
                                        lv.lineGraphy = one
                                        lv.upheight = wallTopAbs
                                        lv.downheight = wallBottomAbs
                                        lv.elem = e
                                        elems.Add(lv)
                                    End If
                                Next
                            Else
                                For Each one In arr
                                    Dim lv As New LevelLineGraphy
                                    lv.lineGraphy = one
                                    lv.upheight = wallTopAbs
                                    lv.downheight = wallBottomAbs
                                    lv.elem = e
                                    elems.Add(lv)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If
        If Not poleWallGirderAreaParam Is Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            ' Each entry already carries an area, an element id and its heights. There is no range
            ' test here; only the overlay is done.
            For Each para As CptLib.OverObjClass In poleWallGirderAreaParam
                ' Entries with a DBNull or zero id, or no area object, are skipped. The id is
                ' needed to resolve the element for the piece.
                If IsDBNull(para.id) OrElse para.id = 0 OrElse para.obj Is Nothing Then Continue For
                Dim arr As CadLib.GraphicsBlock() = Nothing
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, para.obj, arr)
                If Not arr Is Nothing Then
                    For Each one In arr
                        Dim lv As New LevelLineGraphy
                        lv.lineGraphy = one
                        lv.upheight = para.upHeight
                        lv.downheight = para.downHeight
                        ' The element is looked up by the stored id, so a piece from this block
                        ' carries whatever m_doc returns for that id.
                        lv.elem = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(para.id))
                        elems.Add(lv)
                    Next
                End If
            Next
        End If
        ' The collection may be empty when no neighbour crossed in height or overlapped the line.
        Return elems
    End Function


End Class
