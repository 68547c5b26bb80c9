' Works out where the outline of a host element is overlapped by crossing floors, girders and a
' GirderInfo girder list, and turns those overlaps into contact area totals.
' GetLevelLineGraphyWithGirderAndBoard takes one outline line and tests each crossing element two
' ways: its height range against the host's, and its plan area against the line. For each
' overlapping piece it returns an OverObjClass record holding the piece, top and bottom heights in
' millimetres, the element id and a priority code. It also appends the same data in flat groups of
' four to a ByRef collection that the caller keeps across calls.
' GetPoleModuleOverGirderAndBoardArea splits a pole's plan area into lines and calls
' GetLevelLineGraphyWithGirderAndBoard, with a wider argument list, for each line. It then orders
' and de-duplicates the pieces and adds piece length times crossing height into one ByRef total
' per component class.
Imports Autodesk.Revit.ApplicationServices
Imports ProjectXmlAndImge
Imports System.Math
Imports CadLib
Imports ComponentLib
Imports Graphics2DLib
Imports RevitCXConversionLib
Imports CptLib
Imports Func
Imports ComponentProper
Imports CommonLib
Imports TJReportData
Imports RevitEWDrawConversionLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Returns one OverObjClass per overlapping piece of lineGraphy. Priority is 4 for floors, 2
    ''' for Revit girders, 3 for GirderInfo girders and 1 for entries copied from
    ''' poleWallGirderLineParam. Pieces from floor openings go to colFloorHoleLevelGraphy instead of
    ''' the result. wallGirderBoardLineParam receives every piece as four consecutive items:
    ''' graphic, up height, down height, element id.
    ''' </summary>
    Public Function GetLevelLineGraphyWithGirderAndBoard(host As Autodesk.Revit.DB.Element, xs As Double, mbGirderCondition As Double, lineGraphy As GraphicsBlock, poleWallGirderLineParam As Collection, colCrossFloor As Collection, colCrossGirder As Collection, colCrossRFQGirder As List(Of GirderInfo), isCalcEdgeOverlay As Boolean, ByRef wallGirderBoardLineParam As Collection, ByRef colFloorHoleLevelGraphy As Collection) As Collection
        Dim result As New Collection
        ' An existing wallGirderBoardLineParam is appended to and never cleared, so repeated calls
        ' for several lines of one host keep adding to the same flat list.
        If wallGirderBoardLineParam Is Nothing Then
            wallGirderBoardLineParam = New Collection
        End If
        ' The hole output is always replaced with a fresh collection, so anything the caller
        ' passed in is dropped and each call reports only its own holes.
        colFloorHoleLevelGraphy = New Collection
        ' With no floors, girders or GirderInfo girders there is nothing to overlap, so the empty
        ' result is returned and both ByRef outputs stay as set above.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) Then
            Return result
        End If

        Dim areaGraphy As GraphicsBlock = Nothing
        ' areaGraphy is the host's plan outline. It is used below to decide whether overlap pieces
        ' lying on a crossing element's boundary are filtered out.
        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, host, areaGraphy)
        If areaGraphy Is Nothing Then
            Return result
        End If

        Dim topElevation As Double = 0
        Dim bottomElevation As Double = 0
        ' The host's class name is looked up with a fixed key argument and only decides which
        ' elevation routine fills topElevation and bottomElevation.
        Dim className As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(host, PubModule.m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
        Dim judge As New Judgement
        ' Poles and walls each have their own absolute top/bottom routine; any other class falls
        ' back to the generic component elevation.
        If judge.IsPole(className) Then
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, host, topElevation, bottomElevation)
        ElseIf judge.IsWall(className) Then
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, host, topElevation, bottomElevation)
        Else
            ElevationLib.MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, host, topElevation, bottomElevation)
        End If
        Dim girderCls As New GriderClass

        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each floor As Autodesk.Revit.DB.Element In colCrossFloor
                Dim floorXS As Double = 1
                ' AndAlso binds tighter than OrElse, so this reads as xs-near-1 OrElse (solid
                ' intersection AndAlso floorXS not near 1). Because floorXS is fixed at 1 here,
                ' the bracketed part is always false, and a floor proceeds only when xs is within
                ' 0.0001 of 1.
                If Not (Abs(xs - 1) > 0.0001) OrElse IsSolidIntersect(floor, curEle, True) AndAlso Not (Abs(floorXS - 1) < 0.0001) Then
                    Dim boardUp As Integer = 0
                    Dim boardDown As Integer = 0
                    If Abs(floorXS - 1) < 0.0001 Then
                        ' When floorXS is 1, the board's absolute top and bottom come straight
                        ' from the board height routine as integers.
                        ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, floor, boardUp, boardDown)
                    Else
                        Dim box As Autodesk.Revit.DB.BoundingBoxXYZ = floor.BoundingBox(DirectCast(PubModule.m_doc.GetElement(floor.OwnerViewId), Autodesk.Revit.DB.View))
                        ' Revit stores lengths in feet, and 304.8 converts them to millimetres, so
                        ' a box top at 10 ft becomes 3048. The box is taken in the floor's owner
                        ' view.
                        Dim boxTop As Double = box.Max.Z * 304.8
                        Dim boxBottom As Double = box.Min.Z * 304.8
                        Dim boardPly As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, floor)
                        If boardPly = 0 Then
                            boardUp = CInt(boxTop)
                            boardDown = CInt(boxBottom)
                        Else
                            ' With a known thickness the board is centred on the box midpoint. For
                            ' example, box 2800 to 3000 with ply 120 gives up = (5800+120)/2 =
                            ' 2960 and down = (5800-120)/2 = 2840. With ply 0 the raw box extent
                            ' is used instead.
                            boardUp = CInt((boxTop + boxBottom + boardPly) / 2)
                            boardDown = CInt((boxTop + boxBottom - boardPly) / 2)
                        End If
                    End If
                    Dim crossHeight As Integer = 0
                    ' Host heights are passed first and board heights second. crossHeight is an
                    ' output of IsCross and is not used further in this method.
                    If IsCross(CInt(topElevation), CInt(bottomElevation), boardUp, boardDown, crossHeight) Then
                        Dim bottomArea As GraphicsBlock = GetBoardBottomAreaObj(floor)
                        If bottomArea IsNot Nothing Then
                            Dim overObjs As GraphicsBlock() = Nothing
                            ' GetOverObj1Graphy fills overObjs with the pieces of lineGraphy that
                            ' overlap the board's bottom area; Nothing means no overlap, and the
                            ' floor contributes nothing.
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, bottomArea, overObjs)
                            If overObjs IsNot Nothing Then
                                ' When the host outline and the board area overlap as areas,
                                ' pieces lying on the board's boundary path are skipped unless
                                ' isCalcEdgeOverlay is set. Otherwise every overlapping piece is
                                ' kept.
                                If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, bottomArea) Then
                                    For Each overObj As GraphicsBlock In overObjs
                                        If isCalcEdgeOverlay OrElse Not GraphicsMathLib.OverlayClass.IsOnObjPath(bottomArea, overObj) Then
                                            Dim param As New OverObjClass
                                            param.obj = overObj
                                            param.upHeight = boardUp
                                            param.downHeight = boardDown
                                            param.id = floor.Id.IntegerValue
                                            param.priority = 4
                                            result.Add(param)
                                            ' The four Adds must stay in this order (graphic, up,
                                            ' down, id), because readers of this list step through
                                            ' it in groups of four.
                                            wallGirderBoardLineParam.Add(overObj)
                                            wallGirderBoardLineParam.Add(boardUp)
                                            wallGirderBoardLineParam.Add(boardDown)
                                            wallGirderBoardLineParam.Add(floor.Id.IntegerValue)
                                        End If
                                    Next
                                Else
                                    For Each overObj As GraphicsBlock In overObjs
                                        Dim param As New OverObjClass
                                        param.obj = overObj
                                        param.upHeight = boardUp
                                        param.downHeight = boardDown
                                        param.id = floor.Id.IntegerValue
                                        param.priority = 4
                                        result.Add(param)
                                        wallGirderBoardLineParam.Add(overObj)
                                        wallGirderBoardLineParam.Add(boardUp)
                                        wallGirderBoardLineParam.Add(boardDown)
                                        wallGirderBoardLineParam.Add(floor.Id.IntegerValue)
                                    Next
                                End If

                                ' Openings in the floor are read only after the floor itself
                                ' overlaps the line. Each opening outline is overlapped with the
                                ' same line, and the overObjs array is reused for its pieces.
                                Dim holeObjs As Collection = girderCls.GetHoleObj(PubModule.m_doc, PubModule.m_app, floor)
                                If holeObjs IsNot Nothing AndAlso holeObjs.Count > 0 Then
                                    For Each hole As GraphicsBlock In holeObjs
                                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, hole, overObjs)
                                        If overObjs IsNot Nothing Then
                                            ' The test uses the floor's bottomArea, not the
                                            ' opening. Both branches do the same thing: every
                                            ' opening piece goes to colFloorHoleLevelGraphy with
                                            ' the floor's heights and id, and to the flat list,
                                            ' but not to the result.
                                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, bottomArea) Then
                                                For Each holeOverObj As GraphicsBlock In overObjs
                                                    Dim param As New OverObjClass
                                                    param.obj = holeOverObj
                                                    param.upHeight = boardUp
                                                    param.downHeight = boardDown
                                                    param.id = floor.Id.IntegerValue
                                                    param.priority = 4
                                                    colFloorHoleLevelGraphy.Add(param)
                                                    wallGirderBoardLineParam.Add(holeOverObj)
                                                    wallGirderBoardLineParam.Add(boardUp)
                                                    wallGirderBoardLineParam.Add(boardDown)
                                                    wallGirderBoardLineParam.Add(floor.Id.IntegerValue)
                                                Next
                                            Else
                                                For Each holeOverObj As GraphicsBlock In overObjs
                                                    Dim param As New OverObjClass
                                                    param.obj = holeOverObj
                                                    param.upHeight = boardUp
                                                    param.downHeight = boardDown
                                                    param.id = floor.Id.IntegerValue
                                                    param.priority = 4
                                                    colFloorHoleLevelGraphy.Add(param)
                                                    wallGirderBoardLineParam.Add(holeOverObj)
                                                    wallGirderBoardLineParam.Add(boardUp)
                                                    wallGirderBoardLineParam.Add(boardDown)
                                                    wallGirderBoardLineParam.Add(floor.Id.IntegerValue)
                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each girder As Autodesk.Revit.DB.Element In colCrossGirder
                Dim girderXS As Double = 1
                ' Only girders placed along a curve get a computed girderXS from their location
                ' line; others keep 1.
                If TypeOf girder.Location Is Autodesk.Revit.DB.LocationCurve Then
                    girderXS = GriderClass.GetGirderXS(Graphics2D.GetLocationGraphy(PubModule.m_doc, PubModule.m_app, girder), girder)
                End If
                ' A girder proceeds when xs is within 0.0001 of 1, or when its own girderXS
                ' differs from 1.
                If Not (Abs(xs - 1) > 0.0001) OrElse Not (Abs(girderXS - 1) < 0.0001) Then
                    Dim girderWidth As Double = 0
                    Dim girderHeight As Double = 0
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, girder, girderHeight, girderWidth, Nothing)
                    ' Small sections are ignored. Height times width must be strictly greater than
                    ' mbGirderCondition, so 300 by 600 gives 180000 and is dropped when the
                    ' condition is 180000.
                    If girderHeight * girderWidth > mbGirderCondition Then
                        Dim girderUp As Integer = 0
                        Dim girderDown As Integer = 0
                        If Abs(girderXS - 1) < 0.0001 Then
                            ' This routine fills the bottom before the top, so girderDown comes
                            ' before girderUp in the argument order, unlike the board routine
                            ' above.
                            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, girder, girderDown, girderUp)
                        Else
                            Dim girderPly As Double = 0
                            ' Only the height output is kept here, as the girder's depth. The
                            ' box-centring below then mirrors the floor case: depth 0 takes the
                            ' raw box Z range, otherwise the range is depth wide around the box
                            ' midpoint.
                            ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, girder, girderPly, 0, Nothing)
                            Dim box As Autodesk.Revit.DB.BoundingBoxXYZ = girder.BoundingBox(DirectCast(PubModule.m_doc.GetElement(girder.OwnerViewId), Autodesk.Revit.DB.View))
                            Dim boxTop As Double = box.Max.Z * 304.8
                            Dim boxBottom As Double = box.Min.Z * 304.8
                            If girderPly = 0 Then
                                girderUp = CInt(boxTop)
                                girderDown = CInt(boxBottom)
                            Else
                                girderUp = CInt((boxTop + boxBottom + girderPly) / 2)
                                girderDown = CInt((boxTop + boxBottom - girderPly) / 2)
                            End If
                        End If
                        Dim crossHeight As Integer = 0
                        ' Girder heights come first and host heights second here, the reverse of
                        ' the floor call.
                        If IsCross(girderUp, girderDown, CInt(topElevation), CInt(bottomElevation), crossHeight) Then
                            ' The girder's plan footprint is built here from the element itself.
                            ' The same overlap and edge-filtering rules as for floors then apply,
                            ' with priority 2.
                            Dim girderAreaObj As GraphicsBlock = ConstructGirderAreaObj(girder)
                            If girderAreaObj IsNot Nothing Then
                                Dim overObjs As GraphicsBlock() = Nothing
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderAreaObj, overObjs)
                                If overObjs IsNot Nothing Then
                                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, girderAreaObj) Then
                                        For Each overObj As GraphicsBlock In overObjs
                                            If isCalcEdgeOverlay OrElse Not GraphicsMathLib.OverlayClass.IsOnObjPath(girderAreaObj, overObj) Then
                                                Dim param As New OverObjClass
                                                param.obj = overObj
                                                param.upHeight = girderUp
                                                param.downHeight = girderDown
                                                param.id = girder.Id.IntegerValue
                                                param.priority = 2
                                                result.Add(param)
                                                wallGirderBoardLineParam.Add(overObj)
                                                wallGirderBoardLineParam.Add(girderUp)
                                                wallGirderBoardLineParam.Add(girderDown)
                                                wallGirderBoardLineParam.Add(girder.Id.IntegerValue)
                                            End If
                                        Next
                                    Else
                                        For Each overObj As GraphicsBlock In overObjs
                                            Dim param As New OverObjClass
                                            param.obj = overObj
                                            param.upHeight = girderUp
                                            param.downHeight = girderDown
                                            param.id = girder.Id.IntegerValue
                                            param.priority = 2
                                            result.Add(param)
                                            wallGirderBoardLineParam.Add(overObj)
                                            wallGirderBoardLineParam.Add(girderUp)
                                            wallGirderBoardLineParam.Add(girderDown)
                                            wallGirderBoardLineParam.Add(girder.Id.IntegerValue)
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        If colCrossRFQGirder IsNot Nothing AndAlso colCrossRFQGirder.Count > 0 Then
            For Each rfqGirder As GirderInfo In colCrossRFQGirder
                ' rfqXS is fixed at 1, so the test below reduces to xs being within 0.0001 of 1.
                ' Heights and the area outline are taken as stored in each GirderInfo, not read
                ' from the model.
                Dim rfqXS As Double = 1
                If Not (Abs(xs - 1) > 0.0001) OrElse Not (Abs(rfqXS - 1) < 0.0001) Then
                    If rfqGirder.height * rfqGirder.width > mbGirderCondition Then
                        ' CInt rounds to the nearest integer, with halves going to the even value,
                        ' so a stored 2850.5 becomes 2850.
                        Dim rfqUp As Integer = CInt(rfqGirder.upHeight)
                        Dim rfqDown As Integer = CInt(rfqGirder.downHeight)
                        Dim crossHeight As Integer = 0
                        If IsCross(rfqUp, rfqDown, CInt(topElevation), CInt(bottomElevation), crossHeight) Then
                            Dim rfqAreaObj As GraphicsBlock = rfqGirder.areaObj
                            If rfqAreaObj IsNot Nothing Then
                                Dim overObjs As GraphicsBlock() = Nothing
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, rfqAreaObj, overObjs)
                                If overObjs IsNot Nothing Then
                                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, rfqAreaObj) Then
                                        For Each overObj As GraphicsBlock In overObjs
                                            If isCalcEdgeOverlay OrElse Not GraphicsMathLib.OverlayClass.IsOnObjPath(rfqAreaObj, overObj) Then
                                                Dim param As New OverObjClass
                                                param.obj = overObj
                                                param.upHeight = rfqUp
                                                param.downHeight = rfqDown
                                                param.id = rfqGirder.id
                                                param.priority = 3
                                                result.Add(param)
                                                wallGirderBoardLineParam.Add(overObj)
                                                wallGirderBoardLineParam.Add(rfqUp)
                                                wallGirderBoardLineParam.Add(rfqDown)
                                                wallGirderBoardLineParam.Add(rfqGirder.id)
                                            End If
                                        Next
                                    Else
                                        For Each overObj As GraphicsBlock In overObjs
                                            Dim param As New OverObjClass
                                            param.obj = overObj
                                            param.upHeight = rfqUp
                                            param.downHeight = rfqDown
                                            param.id = rfqGirder.id
                                            param.priority = 3
                                            result.Add(param)
                                            wallGirderBoardLineParam.Add(overObj)
                                            wallGirderBoardLineParam.Add(rfqUp)
                                            wallGirderBoardLineParam.Add(rfqDown)
                                            wallGirderBoardLineParam.Add(rfqGirder.id)
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' If no floor, girder or hole piece was added in this or any earlier call that shared the
        ' list, the method returns before merging poleWallGirderLineParam, so priority-1 entries
        ' appear only when something else overlapped.
        If wallGirderBoardLineParam Is Nothing OrElse wallGirderBoardLineParam.Count = 0 Then
            Return result
        End If

        If poleWallGirderLineParam IsNot Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            ' poleWallGirderLineParam uses the same flat layout, read from index 1 in steps of 4.
            ' Its count must be a multiple of four, or ls+3 runs past the end.
            For ls As Integer = 1 To poleWallGirderLineParam.Count Step 4
                ' Groups with no graphic, or with a DBNull or zero id, are skipped. The rest are
                ' copied unchanged into the result with priority 1 and appended to the flat list.
                If poleWallGirderLineParam(ls) IsNot Nothing AndAlso Not IsDBNull(poleWallGirderLineParam(ls + 3)) AndAlso Not (poleWallGirderLineParam(ls + 3) = 0) Then
                    Dim param As New OverObjClass
                    param.obj = CType(poleWallGirderLineParam(ls), GraphicsBlock)
                    param.upHeight = CInt(poleWallGirderLineParam(ls + 1))
                    param.downHeight = CInt(poleWallGirderLineParam(ls + 2))
                    param.id = CInt(poleWallGirderLineParam(ls + 3))
                    param.priority = 1
                    result.Add(param)
                    wallGirderBoardLineParam.Add(poleWallGirderLineParam(ls))
                    wallGirderBoardLineParam.Add(poleWallGirderLineParam(ls + 1))
                    wallGirderBoardLineParam.Add(poleWallGirderLineParam(ls + 2))
                    wallGirderBoardLineParam.Add(poleWallGirderLineParam(ls + 3))
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Accumulates pole contact areas per category into the ByRef totals: boards, girders,
    ''' GirderInfo girders, stairs landings and two further classes. It adds to the totals without
    ''' resetting them, so callers can sum over several poles. col3DCheckId collects the id of every
    ''' element that contributed, and it must already exist.
    ''' </summary>
    Private Sub GetPoleModuleOverGirderAndBoardArea(pole As Autodesk.Revit.DB.Element, mbGirderCondition As Double, colCrossFloor As Collection, colCrossGirder As Collection, colCrossRFQGirder As List(Of GirderInfo), colCrossStairs As Collection, isCalcBoardEdgeOverlay As Boolean, isCalcGirderEdgeOverlay As Boolean, isUltra As Boolean, ultraCondition As Double, wallLineParam As List(Of OverObjClass), colLJYParam As Collection, ByRef wallGirderBoardLineParam As List(Of OverObjClass), ByRef boardArea As Double, ByRef girderArea As Double, ByRef rfqGirderArea As Double, ByRef stairsArea As Double, ByRef jclArea As Double, ByRef ljyArea As Double, ByRef col3DCheckId As Collection)
        ' With none of the five inputs filled, nothing can overlap and the totals are left
        ' untouched.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossStairs Is Nothing OrElse colCrossStairs.Count = 0) AndAlso (colLJYParam Is Nothing OrElse colLJYParam.Count = 0) AndAlso (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) Then
            Exit Sub
        End If

        Dim poleUp As Integer = 0
        Dim poleDown As Integer = 0
        ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, pole, poleUp, poleDown)
        ' In ultra mode only the part of the pole above poleDown + ultraCondition counts. For
        ' example, 0 to 4500 with 3600 leaves 3600 to 4500, while a condition of 5000 exits
        ' without adding anything.
        If isUltra Then
            If poleUp <= poleDown + ultraCondition Then
                Exit Sub
            End If
            poleDown = CInt(poleDown + ultraCondition)
        End If
        If wallGirderBoardLineParam Is Nothing Then
            wallGirderBoardLineParam = New List(Of OverObjClass)
        End If

        Dim areaGraphy As GraphicsBlock = Nothing
        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, pole, areaGraphy)
        If areaGraphy Is Nothing Then
            Exit Sub
        End If
        ' Each line of the pole's plan outline is processed on its own, so a piece touching two
        ' sides is measured once per side.
        Dim lineObjs As Collection = TransAreaobjToLineObj(areaGraphy)
        If lineObjs Is Nothing OrElse lineObjs.Count = 0 Then
            Exit Sub
        End If

        For Each lineObj As GraphicsBlock In lineObjs
            Dim floorHoleGraphy As List(Of OverObjClass) = Nothing
            ' xs is passed as 1, so the xs-near-1 branches apply. The same
            ' wallGirderBoardLineParam list is passed for every edge and grows across the loop.
            Dim overObjs As List(Of OverObjClass) = GetLevelLineGraphyWithGirderAndBoard(pole, 1, mbGirderCondition, lineObj, wallLineParam, Nothing, colLJYParam, colCrossFloor, colCrossGirder, colCrossRFQGirder, colCrossStairs, isCalcBoardEdgeOverlay, isCalcGirderEdgeOverlay, wallGirderBoardLineParam, floorHoleGraphy)
            ' Pieces are grouped by elevation and then de-duplicated along lineObj per group, so
            ' overlapping records from different sources are not counted twice.
            Dim orderedGroups As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(overObjs)
            If orderedGroups IsNot Nothing Then
                For Each levelGroup As List(Of OverObjClass) In orderedGroups
                    If levelGroup.Count <> 0 Then
                        Dim distinctObjs As List(Of OverObjClass) = Nothing
                        GetOrderObjParamWithoutRepeat(lineObj, levelGroup, distinctObjs)
                        If distinctObjs IsNot Nothing AndAlso distinctObjs.Count > 0 Then
                            For Each overObj As OverObjClass In distinctObjs
                                ' Records with id 0 or priority 100 are excluded. The element is
                                ' looked up again by id to get its class name.
                                If overObj.id <> 0 AndAlso overObj.priority <> 100 Then
                                    Dim compClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(overObj.id)), PubModule.m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                                    Dim crossHeight As Integer = 0
                                    ' crossHeight is the vertical overlap between the (possibly
                                    ' raised) pole range and the record's range. Piece length
                                    ' times crossHeight is the contact area added.
                                    If IsCross(poleUp, poleDown, overObj.upHeight, overObj.downHeight, crossHeight) Then
                                        ' Only the first matching class branch adds area. A stairs
                                        ' landing is recognised by its element type, and a
                                        ' priority-3 record counts as a GirderInfo girder only
                                        ' when no class name matched first.
                                        If compClassName = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3796) Then
                                            boardArea += overObj.obj.CalcLen() * crossHeight
                                        ElseIf compClassName = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3206) OrElse compClassName = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6780) OrElse compClassName = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6788) OrElse compClassName = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6798) OrElse compClassName = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6806) Then
                                            girderArea += overObj.obj.CalcLen() * crossHeight
                                        ElseIf compClassName = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(2142) Then
                                            jclArea += overObj.obj.CalcLen() * crossHeight
                                        ElseIf compClassName = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11770) Then
                                            ljyArea += overObj.obj.CalcLen() * crossHeight
                                        ElseIf TypeOf PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(overObj.id)) Is Autodesk.Revit.DB.Architecture.StairsLanding Then
                                            stairsArea += overObj.obj.CalcLen() * crossHeight
                                        ElseIf overObj.priority = 3 Then
                                            rfqGirderArea += overObj.obj.CalcLen() * crossHeight
                                        End If
                                        ' Collection.Add throws on a duplicate key, so the id
                                        ' string is checked first. Each contributing element is
                                        ' then recorded once however many pieces it had.
                                        If Not col3DCheckId.Contains(overObj.id.ToString()) Then
                                            col3DCheckId.Add(overObj.id, overObj.id.ToString())
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Next
    End Sub
End Class
