' Splits a girder's line graphic into pieces that lie over crossing floors, floor openings, stair
' landings and prepared overlap objects, tagging each piece with an upper height, a lower height
' and its source element. Opening pieces are kept apart from the rest through a ByRef collection.
' The file also turns a slab's edge groups into opening graphics, and builds an ordered list of
' slab figures. For those figures, GetPoleArea runs before the girder and wall calculation, and
' its pole graphics are merged with girder graphics for the estimate area. State is shared through
' the instance fields m_doc, m_app, CadObj and curEle.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CADLib
Imports CptLib
Imports ElevationLib
Imports Func
Imports GraphicsMathLib
Imports Graphics2DLib
Imports LockClass
Imports RevitLib

Partial Public Class LBQHJDClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Builds LevelLineGraphy items from pieces of lineGraphy; floor-opening pieces go to
    ''' colFloorHoleLevelGraphy, not to the returned collection. When isSpecial is False and the
    ''' floor, stair, colTYTGParam and colYXParam collections are all empty, it returns an empty
    ''' collection at once. In that case colFloorHoleLevelGraphy is left as the caller passed it,
    ''' and poleWallGirderAreaParam is not looked at even if it has items.
    ''' </summary>
    Private Function GetLevelLineGraphy(ByVal girder As Element, ByVal isSpecial As Boolean, ByVal xs As Double, ByVal lineGraphy As GraphicsBlock, ByVal girderAreaGraphy As GraphicsBlock, ByVal poleWallGirderAreaParam As Collection, ByVal colCrossFloor As Collection, ByVal colCrossStairs As Collection, ByVal colTYTGParam As Collection, ByVal colYXParam As Collection, ByRef colFloorHoleLevelGraphy As Collection, ByVal isLL As Boolean) As Collection
        Dim colHoleLevelGraphy As New Collection

        If (False = isSpecial) Then
            If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) Then
                If (colCrossStairs Is Nothing OrElse colCrossStairs.Count = 0) Then
                    If (colTYTGParam Is Nothing OrElse colTYTGParam.Count = 0) Then
                        If (colYXParam Is Nothing OrElse colYXParam.Count = 0) Then
                            Return colHoleLevelGraphy
                        End If
                    End If
                End If
            End If
        End If
        ' Reset only after the early exit, so from here every call starts with a fresh opening
        ' collection.
        colFloorHoleLevelGraphy = New Collection
        Dim uloss As Double = 0
        Dim dloss As Double = 0
        ' The girder's absolute height pair is written into dloss and uloss by reference; they
        ' serve as the girder's range in every crossing test below, rounded with CInt.
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, dloss, uloss)
        If (colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0) Then
            For Each xsFloor As Element In colCrossFloor
                Dim curBoardXs As Double = 1.0
                If (False = TypeOf (xsFloor) Is FamilyInstance) Then curBoardXs = BoardClass.GetBoardXS(xsFloor.Document, m_app, xsFloor)
                ' A floor is skipped only when the girder factor xs differs from 1 and the floor
                ' factor equals 1, both within 0.0001. For example, xs = 0.5 with curBoardXs = 1.0
                ' skips the floor, while xs = 1.0 keeps every floor. Family instances keep
                ' curBoardXs = 1.
                If (Not (Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(curBoardXs - 1) < 0.0001)) Then
                    Dim uh As Integer = 0
                    Dim dh As Integer = 0
                    ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, xsFloor, uh, dh)

                    Dim forCheckUh As Integer = CInt(uloss)
                    Dim forCheckDh As Integer = CInt(dloss)
                    If (IsCross(forCheckUh, forCheckDh, uh, dh)) Then
                        Dim xsFloorObj As GraphicsBlock = GetBoardBottomAreaObj(xsFloor)
                        If (xsFloorObj Is Nothing) Then Continue For
                        Dim temp As GraphicsBlock() = Nothing
                        ' temp receives the parts of lineGraphy over the floor's bottom area;
                        ' Nothing means no overlap, and the floor then adds nothing, not even its
                        ' openings.
                        OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, xsFloorObj, temp)
                        If (temp Is Nothing) Then Continue For
                        Dim isOverFlag As Boolean = OverlayClass.IsOverGraphy1(girderAreaGraphy, xsFloorObj)
                        ' When the girder area overlaps the floor, pieces lying on the floor
                        ' outline are dropped, but only if isLL is True; without that overlap
                        ' every piece is kept.
                        If (isOverFlag) Then
                            For Each b As GraphicsBlock In temp
                                If (isLL AndAlso GraphyMath.IsLineOnAreaGraphyPath(b, xsFloorObj)) Then Continue For
                                Dim lineItem As New LevelLineGraphy
                                lineItem.lineGraphy = b
                                lineItem.upheight = uh
                                lineItem.downheight = dh
                                lineItem.elem = xsFloor
                                colHoleLevelGraphy.Add(lineItem)
                            Next
                        Else
                            For Each b As GraphicsBlock In temp
                                Dim lineItem As New LevelLineGraphy
                                lineItem.lineGraphy = b
                                lineItem.upheight = uh
                                lineItem.downheight = dh
                                lineItem.elem = xsFloor
                                colHoleLevelGraphy.Add(lineItem)
                            Next
                        End If

                        ' Openings of the same floor are cut from lineGraphy the same way, reusing
                        ' temp, and their pieces carry the floor's heights and element.
                        Dim colHolePart As Collection = GetHoleObj(m_doc, m_app, xsFloor)
                        If (colHolePart IsNot Nothing AndAlso colHolePart.Count > 0) Then
                            For Each holePart As GraphicsBlock In colHolePart
                                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, holePart, temp)
                                If (Not (temp Is Nothing)) Then
                                    Dim isoverFlag2 As Boolean = OverlayClass.IsOverGraphy1(girderAreaGraphy, holePart)
                                    ' Opening pieces need the girder area to overlap the opening.
                                    ' Pieces on the opening outline are always dropped, whatever
                                    ' isLL is.
                                    If (isoverFlag2) Then
                                        For Each b As GraphicsBlock In temp
                                            If (GraphyMath.IsLineOnAreaGraphyPath(b, holePart)) Then Continue For
                                            Dim lineItem As New LevelLineGraphy
                                            lineItem.lineGraphy = b
                                            lineItem.upheight = uh
                                            lineItem.downheight = dh
                                            lineItem.elem = xsFloor
                                            colFloorHoleLevelGraphy.Add(lineItem)
                                        Next

                                    End If
                                End If
                            Next
                        End If

                    End If
                End If
            Next
        End If
        If (colCrossStairs IsNot Nothing AndAlso colCrossStairs.Count <> 0) Then
            ' Each item is cast to StairsLanding. Its heights come from the parent stairs'
            ' bounding box in the stairs' owner view plus the landing's own parameters.
            For Each xsstairs As StairsLanding In colCrossStairs
                Dim parentStairs As Stairs = xsstairs.GetStairs
                Dim box As BoundingBoxXYZ = parentStairs.BoundingBox(m_doc.GetElement(parentStairs.OwnerViewId))
                ' Revit stores lengths in feet, so 304.8 gives millimetres. Example: box bottom 0
                ' ft, base elevation 10 ft and thickness 0.5 ft give uh = 3048 and dh = 2895.6.
                Dim upInterval As Double = xsstairs.Parameter(BuiltInParameter.STAIRS_LANDING_BASE_ELEVATION).AsDouble() * 304.8
                Dim downInterval As Double = xsstairs.Parameter(BuiltInParameter.STAIRS_LANDING_THICKNESS).AsDouble() * 304.8
                Dim uh As Double = box.Min.Z * 304.8 + upInterval
                Dim dh As Double = uh - downInterval
                Dim forCheckUh As Integer = CInt(uloss)
                Dim forCheckDh As Integer = CInt(dloss)
                ' Landing heights stay Double in the items but are rounded with CInt for the
                ' crossing test.
                If (IsCross(CInt(uh), CInt(dh), forCheckUh, forCheckDh)) Then
                    Dim xsstairsObj As GraphicsBlock = StairClass.GetStairsLandingAreaGraphy(m_doc, m_app, xsstairs)
                    If (xsstairsObj Is Nothing) Then Continue For
                    Dim temp As GraphicsBlock() = Nothing
                    OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, xsstairsObj, temp)
                    If (temp Is Nothing) Then Continue For
                    ' Same overlap and isLL outline rule as for floors.
                    Dim isStairsOver As Boolean = OverlayClass.IsOverGraphy1(girderAreaGraphy, xsstairsObj)
                    If (isStairsOver) Then
                        For Each b As GraphicsBlock In temp
                            If (isLL AndAlso GraphyMath.IsLineOnAreaGraphyPath(b, xsstairsObj)) Then Continue For
                            Dim lineItem As New LevelLineGraphy
                            lineItem.lineGraphy = b
                            lineItem.upheight = uh
                            lineItem.downheight = dh
                            lineItem.elem = xsstairs
                            colHoleLevelGraphy.Add(lineItem)
                        Next
                    Else
                        For Each b As GraphicsBlock In temp
                            Dim lineItem As New LevelLineGraphy
                            lineItem.lineGraphy = b
                            lineItem.upheight = uh
                            lineItem.downheight = dh
                            lineItem.elem = xsstairs
                            colHoleLevelGraphy.Add(lineItem)
                        Next
                    End If
                End If
            Next
        End If
        If (colTYTGParam IsNot Nothing AndAlso colTYTGParam.Count > 0) Then
            Dim temp As GraphicsBlock() = Nothing

            For Each temObj As Object In colTYTGParam
                ' Each item must be an OverObjClass. Items with no graphic, or with a DBNull or
                ' zero id, are skipped. Pieces take the item's own heights, and the element is
                ' looked up by id. Unlike floors and landings, no girder-overlap or outline filter
                ' applies.
                With DirectCast(temObj, OverObjClass)

                    If (Not (.obj Is Nothing) AndAlso Not (IsDBNull(.id)) AndAlso .id <> 0) Then
                        OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, .obj, temp)
                        If (Not (temp Is Nothing)) Then
                            For Each b As GraphicsBlock In temp
                                Dim lineItem As New LevelLineGraphy
                                lineItem.lineGraphy = b
                                lineItem.upheight = .upHeight
                                lineItem.downheight = .downHeight
                                lineItem.elem = m_doc.GetElement(New ElementId(.id))
                                colHoleLevelGraphy.Add(lineItem)
                            Next
                        End If
                    End If
                End With
            Next
        End If


        If (colYXParam IsNot Nothing AndAlso colYXParam.Count > 0) Then
            ' Items here are already LevelLineGraphy. Only the part of each line that crosses
            ' lineGraphy is kept, with heights and element copied unchanged.
            For Each temObj As LevelLineGraphy In colYXParam
                With temObj
                    Dim crossPartGraphy As GraphicsBlock = LayerObjectClass.GetCrossPartObj(.lineGraphy, lineGraphy)
                    If (crossPartGraphy Is Nothing) Then Continue For
                    Dim lineItem As New LevelLineGraphy
                    lineItem.lineGraphy = crossPartGraphy
                    lineItem.upheight = .upheight
                    lineItem.downheight = .downheight
                    lineItem.elem = .elem
                    colHoleLevelGraphy.Add(lineItem)
                End With
            Next
        End If
        ' Handled the same way as the colTYTGParam items: same id check, heights taken from the
        ' item, element looked up by id.
        If (poleWallGirderAreaParam IsNot Nothing AndAlso poleWallGirderAreaParam.Count > 0) Then
            Dim temp As GraphicsBlock() = Nothing
            For Each temObj As Object In poleWallGirderAreaParam
                With DirectCast(temObj, OverObjClass)

                    If (Not (.obj Is Nothing) AndAlso Not (IsDBNull(.id)) AndAlso .id <> 0) Then
                        OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, .obj, temp)
                        If (Not (temp Is Nothing)) Then
                            For Each b As GraphicsBlock In temp
                                Dim lineItem As New LevelLineGraphy
                                lineItem.lineGraphy = b
                                lineItem.upheight = .upHeight
                                lineItem.downheight = .downHeight
                                lineItem.elem = m_doc.GetElement(New ElementId(.id))
                                colHoleLevelGraphy.Add(lineItem)
                            Next
                        End If
                    End If
                End With
            Next
        End If
        ' Items are in source order: floors, landings, colTYTGParam, colYXParam, then
        ' poleWallGirderAreaParam.
        GetLevelLineGraphy = colHoleLevelGraphy
    End Function
    ''' <summary>
    ''' Turns each edge group from BoardClass.GetBoardEdgeColl into one graphic and drops groups
    ''' that give none; a Nothing edge collection yields an empty collection, never Nothing.
    ''' </summary>
    Public Function GetHoleObj(ByVal doc As Autodesk.Revit.DB.Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Autodesk.Revit.DB.Element) As Collection
        '返回相应的开口边界图形
        Dim colEdge As Collection = BoardClass.GetBoardEdgeColl(doc, app, elem)
        Dim colHoleObj As New Collection
        If (colEdge IsNot Nothing) Then
            For Each colcurve As Object In colEdge
                Dim holeobj As GraphicsBlock = Nothing
                Graphics2D.GetGraphyByObjCol(colcurve, holeobj)
                If (holeobj IsNot Nothing) Then
                    colHoleObj.Add(holeobj)
                End If
            Next
        End If
        GetHoleObj = colHoleObj
    End Function
    '获取楼板的一些参数（面积，主要是洞口，腔体，梁，柱子等等）
    Private Sub GetBoardParam(ByVal colCrossPole As Collection, ByVal colCrossTwall As Collection, ByVal colCrossGirder As Collection, ByVal BoardObj As GraphicsBlock, ByVal boardElem As Element, ByRef ParamCol As Collection, ByRef col3DCheckId As Collection)
        ' ParamCol is replaced, not appended to. In this 1-based Collection, position carries the
        ' meaning: 1 BoardAreaRate, 2 Ply, 3 BoardPoleArea, 4 BoardBalconyArea, 5
        ' BoardColMoreArea, 6 BoardRecessArea, 7 BDArea. The Add order must therefore stay as it
        ' is.
        ParamCol = New Collection
        ' BoardAreaRate holds the full area of the slab graphic.
        Dim BoardAreaRate As Double = BoardObj.CalcArea()
        ' Thickness comes from the slab type and is rounded with CInt.
        Dim Ply As Integer = CInt(ElevationLib.MemoryProperDataClass.GetBoardPlyByType(boardElem.Document, boardElem))
        '柱子相关的
        Dim colBoardPoleGraphy As New Collection
        ' Must run before CalcGirderAndTWallArea, because it fills colBoardPoleGraphy, which that
        ' call receives.
        Dim BoardPoleArea As Double = GetPoleArea(colCrossPole, boardElem, BoardObj, colBoardPoleGraphy, col3DCheckId)

        ' BoardBalconyArea is not changed anywhere here, so position 4 is always 0.
        Dim BoardBalconyArea As Double = 0
        Dim BoardColMoreArea As Double = 0
        Dim BoardRecessArea As Double = 0
        Dim colBoardGirderGraphy As New Collection
        ' col3DCheckId is handed on here as well, so this call shares it with GetPoleArea.
        CalcGirderAndTWallArea(BoardObj, colCrossGirder, colCrossTwall, True, colBoardPoleGraphy, 1.0, Nothing, BoardRecessArea, BoardColMoreArea, colBoardGirderGraphy, col3DCheckId)
        Dim colBoardgirderNPoleGraphy As Collection = Nothing
        ' Pole and girder graphics are merged into one collection, which GetBDArea uses for the
        ' estimate area.
        AddTwoCollection(colBoardPoleGraphy, colBoardGirderGraphy, colBoardgirderNPoleGraphy)
        '得到概算面积
        Dim BDArea As Double = GetBDArea(m_doc, m_app, boardElem, BoardObj, colBoardgirderNPoleGraphy)
        '将以上参数添加到集合中
        ParamCol.Add(BoardAreaRate)
        ParamCol.Add(Ply)
        ParamCol.Add(BoardPoleArea)
        ParamCol.Add(BoardBalconyArea)
        ParamCol.Add(BoardColMoreArea)
        ParamCol.Add(BoardRecessArea)
        ParamCol.Add(BDArea)
    End Sub
    ''' <summary>
    ''' Adds up the area of poles that cross the slab's height range, overlap its graphic, and are
    ''' returned by GetOverObj against the slab. Only poles whose class name equals one of the
    ''' listed table strings or is empty are counted. Overlapping poles are appended to
    ''' areaObjPoleParam, which must already exist. Returns 0 when there are no poles or GetOverObj
    ''' returns none.
    ''' </summary>
    Private Function GetPoleArea(ByVal colCrossPole As Collection, ByVal boardElem As Element, ByVal areaGraphy As GraphicsBlock, ByRef areaObjPoleParam As Collection, ByRef col3DCheckId As Collection) As Double
        '得到概算用的柱子面积（贴梁的柱面积）
        If (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) Then Return 0.0
        Dim totoalPoleArea As Double = 0
        Dim uh As Integer = 0
        Dim dh As Integer = 0
        ' The slab's height pair is read with the wall height routine, and each pole's pair is
        ' compared with it through IsCross.
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, boardElem, uh, dh)
        For Each poleElem As Element In colCrossPole
            Dim thisuh As Integer = 0
            Dim thisdh As Integer = 0
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, poleElem, thisuh, thisdh)
            If (Not (IsCross(uh, dh, thisuh, thisdh))) Then Continue For
            Dim tempObj As GraphicsBlock = Nothing
            ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, poleElem, tempObj)
            ' Falls back to GetUpGraphy when no component area graphic comes back; a pole with
            ' neither is skipped.
            If (tempObj Is Nothing) Then
                tempObj = GetUpGraphy(m_doc, m_app, poleElem)
            End If
            If (tempObj Is Nothing) Then Continue For
            Dim IsOverFlag As Boolean = OverlayClass.IsOverGraphy1(areaGraphy, tempObj)
            If (Not (IsOverFlag)) Then Continue For
            Dim poleParam As New OverObjClass
            poleParam.obj = tempObj
            poleParam.id = poleElem.Id.IntegerValue
            poleParam.upHeight = thisuh
            poleParam.downHeight = thisdh
            areaObjPoleParam.Add(poleParam)
        Next
        ' The slab graphic, tagged with curEle's id and the slab heights, is the reference object
        ' that GetOverObj matches the collected poles against.
        Dim curMainbdObj As New OverObjClass
        curMainbdObj.obj = areaGraphy
        curMainbdObj.id = curEle.Id.IntegerValue
        curMainbdObj.upHeight = uh
        curMainbdObj.downHeight = dh
        Dim colArePoleParam As Collection = Nothing
        GetOverObj(curMainbdObj, areaObjPoleParam, colArePoleParam)
        If (colArePoleParam Is Nothing OrElse colArePoleParam.Count <= 0) Then Return 0.0
        Dim areaPoleIntegerCount As Integer = colArePoleParam.Count
        For areaPoleInteger As Integer = 1 To areaPoleIntegerCount
            Dim temObj As OverObjClass = DirectCast(colArePoleParam.Item(areaPoleInteger), OverObjClass)
            If (Not (IsDBNull(temObj.id)) AndAlso temObj.id <> 0) Then
                Dim temClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(temObj.id)), m_doc, StringTable.Decoder.GetString(4326))
                ' Only the area of a matching class is summed; other classes still reach the id
                ' bookkeeping below.
                If (temClassName = StringTable.Decoder.GetString(2254) OrElse temClassName = StringTable.Decoder.GetString(6850) OrElse temClassName = StringTable.Decoder.GetString(3334) OrElse temClassName = StringTable.Decoder.GetString(6860) OrElse temClassName = StringTable.Decoder.GetString(6868) OrElse temClassName = String.Empty) Then
                    totoalPoleArea += temObj.obj.CalcArea
                End If
                ' Every returned id is recorded, counted or not. It is keyed by its text form, and
                ' Contains guards the Add because a VB Collection raises an error on a duplicate
                ' key.
                If (Not (col3DCheckId.Contains(temObj.id.ToString))) Then col3DCheckId.Add(temObj.id, temObj.id.ToString)
            End If
        Next
        GetPoleArea = totoalPoleArea
    End Function
End Class
