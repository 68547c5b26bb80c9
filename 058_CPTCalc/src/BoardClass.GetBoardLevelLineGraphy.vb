' For one board, finds the parts of a given line graphic that lie under each neighbouring
' element's plan footprint, and tags each part with that element's upper and lower heights. The
' single function goes through the crossing-element collections in a fixed order: the four
' solid-based groups (colCrossYZQ is read twice, once for each solid getter), then girders,
' floors, poles, walls, the Hjd group and slab edges. For each element it works out a height range
' and a 2D area, clips lineGraphy against that area with GetOverObj1Graphy, and adds one
' LevelLineGraphy for each piece returned. The board's own heights and bottom area are read once
' at the start and reused by several of the groups. The returned Collection is the only output.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports ComponentLib
Imports RevitLib
Imports ElevationLib
Imports CptLib
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports SQLDB
Imports ProjectXmlAndImge
Imports CptLib.CalcGeometry2D
Imports CptLib.GeometryConversion

Partial Public Class BoardClass
    Inherits BaseGraphy

    ''' <summary>
    ''' NoInlining keeps this method from being inlined by the JIT, so it always runs as its own
    ''' stack frame. The result holds LevelLineGraphy items in group order, and one element can add
    ''' several items, one per overlap piece. xs is the board's own factor and is only read by the
    ''' floor filter. A null or empty collection skips its group.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function GetBoardLevelLineGraphy(board As Element, lineGraphy As CadLib.GraphicsBlock, colCrossYZL As Collection, colCrossGirder As Collection, xs As Double,
                                              colCrossFloor As Collection, colCrossPole As Collection, colCrossTwall As Collection, colCrossHjd As Collection, colCrossSlabEdge As Collection,
                                             colCrossYZQ As Collection, colCrossYZB As Collection, colCrossYZZ As Collection) As Collection
        ' Filled group by group; empty if no element yields any overlap.
        Dim result As New Collection
        Dim EBUp As Double = 0, EBDown As Double = 0
        ' The board's upper and lower heights are filled by reference here. Later they are passed
        ' to IsCross with the millimetre values below, and they set the girder shift and the
        ' heights given to filled regions.
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, EBUp, EBDown)
        ' Bottom outline of the board, computed once. Only the girder and wall groups read it, to
        ' decide whether pieces lying on an element's own outline are dropped.
        Dim bottomArea As CadLib.GraphicsBlock = GetBoardBottomAreaObj(board)

        ' Solid-based group. Elements whose solid getter returns Nothing are skipped. The same
        ' block is repeated below for colCrossYZL, colCrossYZB and colCrossYZQ with their own
        ' getters.
        If colCrossYZZ IsNot Nothing AndAlso colCrossYZZ.Count > 0 Then
            For Each elem As Element In colCrossYZZ
                Dim solidZQ As Solid = GetYZZSolid(elem)
                If solidZQ Is Nothing Then Continue For
                Dim bbox As BoundingBoxXYZ = solidZQ.GetBoundingBox()
                ' Solid bounding-box Min/Max are shifted by the box transform's origin Z to get a
                ' model elevation in feet, then converted to millimetres. Assigning to Integer
                ' rounds to the nearest whole number, e.g. Max.Z 2.0 + origin 8.0 = 10.0 ft →
                ' 3048.
                Dim abstractHUp As Integer = (bbox.Max.Z + bbox.Transform.Origin.Z) * 304.8
                Dim abstractHDown As Integer = (bbox.Min.Z + bbox.Transform.Origin.Z) * 304.8
                ' Only elements for which IsCross accepts the board's range against the element's
                ' range (tolerance 0) are clipped. The others add nothing, even if their footprint
                ' overlaps.
                If IsCross(EBUp, EBDown, abstractHUp, abstractHDown, 0) = True Then
                    ' The lowest bottom face of the solid acts as the element's plan area for
                    ' clipping.
                    Dim lowFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(solidZQ)
                    If lowFace Is Nothing Then Continue For
                    Dim arrOverLineGraphy() As CadLib.GraphicsBlock = Nothing
                    ' arrOverLineGraphy is filled by reference with the pieces of lineGraphy that
                    ' GetOverObj1Graphy returns for this area. It stays Nothing when there is no
                    ' overlap, and the element is then skipped.
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, lowFace, arrOverLineGraphy)
                    If arrOverLineGraphy Is Nothing Then Continue For
                    For Each tmpLine As CadLib.GraphicsBlock In arrOverLineGraphy
                        ' Every piece from the same element gets the same height pair and element
                        ' reference.
                        Dim gye As New LevelLineGraphy
                        gye.lineGraphy = tmpLine
                        gye.upheight = abstractHUp
                        gye.downheight = abstractHDown
                        gye.elem = elem
                        result.Add(gye)
                    Next
                End If
            Next
        End If

        ' Same handling as the group above, with GetYZLSolid supplying the solid.
        If colCrossYZL IsNot Nothing AndAlso colCrossYZL.Count > 0 Then
            For Each elem As Element In colCrossYZL
                Dim solidZQ As Solid = GetYZLSolid(elem)
                If solidZQ Is Nothing Then Continue For
                Dim bbox As BoundingBoxXYZ = solidZQ.GetBoundingBox()
                Dim abstractHUp As Integer = (bbox.Max.Z + bbox.Transform.Origin.Z) * 304.8
                Dim abstractHDown As Integer = (bbox.Min.Z + bbox.Transform.Origin.Z) * 304.8
                If IsCross(EBUp, EBDown, abstractHUp, abstractHDown, 0) = True Then
                    Dim lowFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(solidZQ)
                    If lowFace Is Nothing Then Continue For
                    Dim arrOverLineGraphy() As CadLib.GraphicsBlock = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, lowFace, arrOverLineGraphy)
                    If arrOverLineGraphy Is Nothing Then Continue For
                    For Each tmpLine As CadLib.GraphicsBlock In arrOverLineGraphy
                        Dim gye As New LevelLineGraphy
                        gye.lineGraphy = tmpLine
                        gye.upheight = abstractHUp
                        gye.downheight = abstractHDown
                        gye.elem = elem
                        result.Add(gye)
                    Next
                End If
            Next
        End If

        ' Same handling, with GetYZBSolid supplying the solid.
        If colCrossYZB IsNot Nothing AndAlso colCrossYZB.Count > 0 Then
            For Each elem As Element In colCrossYZB
                Dim solidZQ As Solid = GetYZBSolid(elem)
                If solidZQ Is Nothing Then Continue For
                Dim bbox As BoundingBoxXYZ = solidZQ.GetBoundingBox()
                Dim abstractHUp As Integer = (bbox.Max.Z + bbox.Transform.Origin.Z) * 304.8
                Dim abstractHDown As Integer = (bbox.Min.Z + bbox.Transform.Origin.Z) * 304.8
                If IsCross(EBUp, EBDown, abstractHUp, abstractHDown, 0) = True Then
                    Dim lowFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(solidZQ)
                    If lowFace Is Nothing Then Continue For
                    Dim arrOverLineGraphy() As CadLib.GraphicsBlock = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, lowFace, arrOverLineGraphy)
                    If arrOverLineGraphy Is Nothing Then Continue For
                    For Each tmpLine As CadLib.GraphicsBlock In arrOverLineGraphy
                        Dim gye As New LevelLineGraphy
                        gye.lineGraphy = tmpLine
                        gye.upheight = abstractHUp
                        gye.downheight = abstractHDown
                        gye.elem = elem
                        result.Add(gye)
                    Next
                End If
            Next
        End If

        ' Same handling, with GetYZQSolid supplying the solid.
        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count > 0 Then
            For Each elem As Element In colCrossYZQ
                Dim solidZQ As Solid = GetYZQSolid(elem)
                If solidZQ Is Nothing Then Continue For
                Dim bbox As BoundingBoxXYZ = solidZQ.GetBoundingBox()
                Dim abstractHUp As Integer = (bbox.Max.Z + bbox.Transform.Origin.Z) * 304.8
                Dim abstractHDown As Integer = (bbox.Min.Z + bbox.Transform.Origin.Z) * 304.8
                If IsCross(EBUp, EBDown, abstractHUp, abstractHDown, 0) = True Then
                    Dim lowFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(solidZQ)
                    If lowFace Is Nothing Then Continue For
                    Dim arrOverLineGraphy() As CadLib.GraphicsBlock = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, lowFace, arrOverLineGraphy)
                    If arrOverLineGraphy Is Nothing Then Continue For
                    For Each tmpLine As CadLib.GraphicsBlock In arrOverLineGraphy
                        Dim gye As New LevelLineGraphy
                        gye.lineGraphy = tmpLine
                        gye.upheight = abstractHUp
                        gye.downheight = abstractHDown
                        gye.elem = elem
                        result.Add(gye)
                    Next
                End If
            Next
        End If


        ' colCrossYZQ is walked a second time, now with the solid from GetYZQBWSolid. An element
        ' in this collection can therefore add entries from both solids, each with its own height
        ' range.
        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count > 0 Then
            For Each elem As Element In colCrossYZQ
                Dim solidZQ As Solid = GetYZQBWSolid(elem)
                If solidZQ Is Nothing Then Continue For
                Dim bbox As BoundingBoxXYZ = solidZQ.GetBoundingBox()
                Dim abstractHUp As Integer = (bbox.Max.Z + bbox.Transform.Origin.Z) * 304.8
                Dim abstractHDown As Integer = (bbox.Min.Z + bbox.Transform.Origin.Z) * 304.8
                If IsCross(EBUp, EBDown, abstractHUp, abstractHDown, 0) = True Then
                    Dim lowFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(solidZQ)
                    If lowFace Is Nothing Then Continue For
                    Dim arrOverLineGraphy() As CadLib.GraphicsBlock = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, lowFace, arrOverLineGraphy)
                    If arrOverLineGraphy Is Nothing Then Continue For
                    For Each tmpLine As CadLib.GraphicsBlock In arrOverLineGraphy
                        Dim gye As New LevelLineGraphy
                        gye.lineGraphy = tmpLine
                        gye.upheight = abstractHUp
                        gye.downheight = abstractHDown
                        gye.elem = elem
                        result.Add(gye)
                    Next
                End If
            Next
        End If
        ' One GriderClass instance serves the whole girder loop, because the extension step needs
        ' an instance call.
        Dim drowGrider As New GriderClass
        If Not colCrossGirder Is Nothing AndAlso Not colCrossGirder.Count = 0 Then
            For Each tmpElem As Element In colCrossGirder
                Dim gridHUp As Integer = 0
                Dim gridHDown As Integer = 0
                ' Plan centre line of the girder, taken from the component data.
                Dim TmpLineGraphy As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpElem)

                ' The line is adjusted against the other girders in the same collection. A Nothing
                ' result skips the girder before any heights are read.
                TmpLineGraphy = drowGrider.GetExtendGirderLocation(TmpLineGraphy, tmpElem, colCrossGirder)
                If TmpLineGraphy Is Nothing Then Continue For
                ' When the girder's xs equals 1 (within 0.0001), its heights come straight from
                ' GetQFAbsoluteUDHeight. Note that the lower value is the first output argument.
                If Math.Abs(GriderClass.GetGirderXS(TmpLineGraphy, tmpElem) - 1) < 0.0001 Then
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, tmpElem, gridHDown, gridHUp)
                Else
                    ' Otherwise the heights come from the element's bounding box in its owner
                    ' view, converted to millimetres.
                    Dim tmpBox As BoundingBoxXYZ = tmpElem.BoundingBox(m_doc.GetElement(tmpElem.OwnerViewId))
                    Dim EBCrossGirderUp As Double = tmpBox.Max.Z * 304.8
                    Dim EBCrossGirderDown As Double = tmpBox.Min.Z * 304.8
                    ' ZF is the box mid-height. The range is centred on it using the girder height
                    ' from GetGriderHeight's third argument, and each bound is rounded into an
                    ' Integer.
                    Dim ZF As Double = (EBCrossGirderUp + EBCrossGirderDown) / 2
                    Dim tmpGirderHeight As Integer = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, tmpElem, tmpGirderHeight, 0, m_app)
                    gridHUp = ZF + tmpGirderHeight / 2
                    gridHDown = ZF - tmpGirderHeight / 2
                    ' The range is then shifted so that its top equals the board top, keeping the
                    ' girder height. Example: EBUp 3000, box 2400..3200 gives ZF 2800; a height of
                    ' 600 gives 3100/2500; misValue -100 moves it to 3000/2400.
                    Dim misValue = EBUp - gridHUp
                    gridHUp = gridHUp + misValue
                    gridHDown = gridHDown + misValue
                End If

                Dim gridHeight As Integer = 0
                Dim tmpOffset As Integer = 0
                ' A second GetGriderHeight call; this time its fourth output is read, and half of
                ' it is passed to GetAreaObj to turn the centre line into a band.
                MemoryProperDataClass.GetGriderHeight(m_doc, tmpElem, tmpOffset, gridHeight, m_app)


                ' An odd value keeps the half after the division, e.g. 301 gives 150.5, because /
                ' is floating division in VB.
                Dim areaLineGraphy As CadLib.GraphicsBlock = GetAreaObj(TmpLineGraphy, gridHeight / 2)

                If areaLineGraphy IsNot Nothing Then
                    Dim arrOverLineGraphy() As CadLib.GraphicsBlock = Nothing
                    ' The pieces of lineGraphy inside the girder band.
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, areaLineGraphy, arrOverLineGraphy)
                    If Not arrOverLineGraphy Is Nothing Then
                        ' Edge pieces are dropped only when both conditions hold: the board's
                        ' bottom area overlaps the band, and the current rule name contains the
                        ' literal "2008S-K06-13". Otherwise every piece is kept.
                        If GraphicsMathLib.OverlayClass.IsOverGraphy1(bottomArea, areaLineGraphy) AndAlso curCalcRuleName.Contains("2008S-K06-13") Then
                            For Each TmpGraphy As CadLib.GraphicsBlock In arrOverLineGraphy
                                ' Pieces that IsOnObjPath reports as lying on the band's outline
                                ' are skipped.
                                If GraphicsMathLib.OverlayClass.IsOnObjPath(areaLineGraphy, TmpGraphy) = True Then Continue For
                                Dim gye As New LevelLineGraphy
                                gye.lineGraphy = TmpGraphy
                                gye.upheight = gridHUp
                                gye.downheight = gridHDown
                                gye.elem = tmpElem
                                result.Add(gye)

                            Next
                        Else
                            For Each TmpGraphy As CadLib.GraphicsBlock In arrOverLineGraphy
                                Dim gye As New LevelLineGraphy
                                gye.lineGraphy = TmpGraphy
                                gye.upheight = gridHUp
                                gye.downheight = gridHDown
                                gye.elem = tmpElem
                                result.Add(gye)
                            Next
                        End If

                    End If
                End If

            Next
        End If


        If Not colCrossFloor Is Nothing AndAlso Not colCrossFloor.Count = 0 Then
            For Each tmpElem As Element In colCrossFloor

                ' FamilyInstance floors keep a factor of 1; other floors get theirs from
                ' GetBoardXS with False as the last argument.
                Dim tmpXS As Double = 1
                If TypeOf tmpElem Is FamilyInstance Then
                Else
                    tmpXS = GetBoardXS(m_doc, m_app, tmpElem, False)
                End If

                ' Both comparisons use a tolerance of 0.0001. A floor whose factor is 1 is ignored
                ' when the board's own xs is not 1.
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(tmpXS - 1) < 0.0001 Then Continue For
                Dim EBFloorUp As Integer = 0
                Dim EBFloorDown As Integer = 0

                ' For a floor whose factor is 1, the absolute heights come from the same routine
                ' used for the board.
                If Math.Abs(tmpXS - 1) < 0.0001 Then
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, tmpElem, EBFloorUp, EBFloorDown)
                Else
                    ' For other floors, the height comes from the owner-view bounding box plus the
                    ' thickness given by GetBoardPlyByType.
                    Dim BQHd As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, tmpElem)
                    Dim tmpBox As BoundingBoxXYZ = tmpElem.BoundingBox(m_doc.GetElement(tmpElem.OwnerViewId))
                    Dim floorTop As Double = tmpBox.Max.Z * 304.8
                    Dim floorBottom As Double = tmpBox.Min.Z * 304.8
                    ' With a thickness of 0, the full box is used as the range.
                    If BQHd = 0 Then
                        EBFloorUp = floorTop
                        EBFloorDown = floorBottom
                    Else
                        ' Otherwise the range is centred on the box's mid-height and is exactly
                        ' the thickness tall. Example: box 2800..3400 with thickness 120 gives
                        ' (6200+120)/2 = 3160 and 3040.
                        EBFloorUp = (floorTop + floorBottom + BQHd) / 2
                        EBFloorDown = (floorTop + floorBottom - BQHd) / 2
                    End If
                End If


                ' The floor's own bottom outline is the clipping area. A floor with no outline
                ' adds nothing.
                Dim lineGraphyT As CadLib.GraphicsBlock = GetBoardBottomAreaObj(tmpElem)
                If lineGraphyT IsNot Nothing Then
                    Dim arrOverLineGraphy() As CadLib.GraphicsBlock = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, lineGraphyT, arrOverLineGraphy)
                    If arrOverLineGraphy Is Nothing Then Continue For
                    For Each tmpLine As CadLib.GraphicsBlock In arrOverLineGraphy
                        Dim gye As New LevelLineGraphy
                        gye.lineGraphy = tmpLine
                        gye.upheight = EBFloorUp
                        gye.downheight = EBFloorDown
                        gye.elem = tmpElem
                        result.Add(gye)
                    Next
                End If
            Next
        End If

        If Not colCrossPole Is Nothing AndAlso Not colCrossPole.Count = 0 Then
            For Each tmpElem As Element In colCrossPole

                Dim EBPoleUp As Double = 0
                Dim EBPoleDown As Double = 0
                ' Pole heights and plan area both come from MemoryProperDataClass through
                ' by-reference outputs.
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, tmpElem, EBPoleUp, EBPoleDown)

                Dim poleAreaGraphy As CadLib.GraphicsBlock = Nothing
                ' poleAreaGraphy stays Nothing when no area is produced, and the pole is then
                ' skipped.
                MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, tmpElem, poleAreaGraphy)

                If poleAreaGraphy IsNot Nothing Then
                    Dim arrOverLineGraphy() As CadLib.GraphicsBlock = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, poleAreaGraphy, arrOverLineGraphy)
                    If arrOverLineGraphy Is Nothing Then Continue For
                    For Each tmpLine As CadLib.GraphicsBlock In arrOverLineGraphy
                        Dim gye As New LevelLineGraphy
                        gye.lineGraphy = tmpLine
                        gye.upheight = EBPoleUp
                        gye.downheight = EBPoleDown
                        gye.elem = tmpElem
                        result.Add(gye)
                    Next
                End If
            Next
        End If

        If Not colCrossTwall Is Nothing AndAlso Not colCrossTwall.Count = 0 Then
            For Each tmpElem As Element In colCrossTwall

                Dim EBTwallUp As Double = 0
                Dim EBTwallDown As Double = 0
                ' Heights are read through the wall element's own Document, not m_doc.
                MemoryProperDataClass.GetWallAbsoluteUDHeight(tmpElem.Document, tmpElem, EBTwallUp, EBTwallDown)
                Dim wallGraphy As CadLib.GraphicsBlock = GetWallGraphy(tmpElem)
                If wallGraphy IsNot Nothing Then
                    Dim arrOverLineGraphy() As CadLib.GraphicsBlock = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, wallGraphy, arrOverLineGraphy)
                    If arrOverLineGraphy Is Nothing Then Continue For
                    ' Same edge rule as for girders but with no rule-name check. Whenever the
                    ' board bottom overlaps the wall outline, pieces lying on that outline are
                    ' dropped.
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(bottomArea, wallGraphy) Then
                        For Each tmpLine As CadLib.GraphicsBlock In arrOverLineGraphy
                            If GraphicsMathLib.OverlayClass.IsOnObjPath(wallGraphy, tmpLine) = True Then Continue For
                            Dim gye As New LevelLineGraphy
                            gye.lineGraphy = tmpLine
                            gye.upheight = EBTwallUp
                            gye.downheight = EBTwallDown
                            gye.elem = tmpElem
                            result.Add(gye)
                        Next
                    Else
                        For Each tmpLine As CadLib.GraphicsBlock In arrOverLineGraphy
                            Dim gye As New LevelLineGraphy
                            gye.lineGraphy = tmpLine
                            gye.upheight = EBTwallUp
                            gye.downheight = EBTwallDown
                            gye.elem = tmpElem
                            result.Add(gye)
                        Next
                    End If

                End If
            Next
        End If

        If Not colCrossHjd Is Nothing AndAlso Not colCrossHjd.Count = 0 Then
            For Each tmpElem As Element In colCrossHjd
                Dim GeomElevationUp As Double = 0
                Dim GeomElevationDown As Double = 0
                ' FilledRegion elements have no heights of their own here, so they take the
                ' board's range.
                If TypeOf tmpElem Is FilledRegion Then
                    GeomElevationUp = EBUp
                    GeomElevationDown = EBDown
                Else
                    ' Other elements need a "BoardID" property. A missing or empty value skips the
                    ' element.
                    Dim strBoardID As String = RevitLib.RevitDBOClass.GetProperValue(tmpElem, m_doc, "BoardID")
                    If strBoardID Is Nothing OrElse strBoardID.Length = 0 Then Continue For
                    ' The element is used only when BoardID equals this board's integer id;
                    ' elements tied to other boards are skipped.
                    If CInt(strBoardID) <> board.Id.IntegerValue Then Continue For
                    ' Heights for the matching elements are read from their component elevation
                    ' data.
                    MemoryProperDataClass.GetComponentElevation(m_doc, tmpElem, GeomElevationUp, GeomElevationDown)
                End If

                Dim arrLoop As CadLib.GraphicsBlock = Nothing
                ' arrLoop is filled by reference with the element's area; when it stays Nothing
                ' the element adds nothing.
                GetHjdAreaGraphy(m_doc, m_app, tmpElem, arrLoop)
                If arrLoop IsNot Nothing Then
                    Dim arrOverLineGraphy() As CadLib.GraphicsBlock = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, arrLoop, arrOverLineGraphy)
                    If arrOverLineGraphy Is Nothing Then Continue For
                    For Each tmpLine As CadLib.GraphicsBlock In arrOverLineGraphy
                        Dim gye As New LevelLineGraphy
                        gye.lineGraphy = tmpLine
                        gye.upheight = GeomElevationUp
                        gye.downheight = GeomElevationDown
                        gye.elem = tmpElem
                        result.Add(gye)
                    Next
                End If
            Next
        End If

        If Not colCrossSlabEdge Is Nothing AndAlso colCrossSlabEdge.Count <> 0 Then
            For Each edgeElement As Element In colCrossSlabEdge
                Dim GeomElevationUp As Double
                Dim GeomElevationDown As Double
                ' Slab-edge heights and area both come from LJYClass. Unlike the other groups, the
                ' height locals start unset and depend entirely on this call.
                LJYClass.GetLJYAbsoluteUDHeight(m_doc, edgeElement, GeomElevationUp, GeomElevationDown)
                Dim arrLoop As CadLib.GraphicsBlock = Nothing
                LJYClass.GetLJYAreaGraphy(m_doc, edgeElement, arrLoop)
                If arrLoop IsNot Nothing Then
                    Dim arrOverLineGraphy() As CadLib.GraphicsBlock = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, arrLoop, arrOverLineGraphy)
                    If arrOverLineGraphy Is Nothing Then Continue For
                    For Each tmpLine As CadLib.GraphicsBlock In arrOverLineGraphy
                        Dim gye As New LevelLineGraphy
                        gye.lineGraphy = tmpLine
                        gye.upheight = GeomElevationUp
                        gye.downheight = GeomElevationDown
                        gye.elem = edgeElement
                        result.Add(gye)
                    Next
                End If
            Next
        End If

        ' The collection is returned as built. No sorting or merging of overlapping pieces from
        ' different elements is done.
        Return result
    End Function

End Class
