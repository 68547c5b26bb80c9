' Gathers, for one girder element, the plan-area outlines of the girders, beams, boards, walls and
' openings around it whose height bands fit the girder's own band, and returns them as
' LevelAreaGraphy entries. Each candidate collection goes through the same steps: find the
' candidate's top and bottom heights in millimetres, and drop it if IsCross rejects it or the 1 mm
' top/bottom filter does. Next, build its plan area and keep it only if that area overlays the
' girder's area. Most kept items are also added as OverObjClass objects to the caller's
' poleWallGirderAreaParam collection. Entries that collection held on entry are filtered the same
' way and added to the result.
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports GraphicsMathLib
Imports ElevationLib

Partial Public Class QFGGirderClass
    Inherits BaseGraphy


    Private Function GetLevelAreaGraphy2(ByVal elem As Element, ByVal isBottom As Boolean, ByVal isTop As Boolean, ByVal areaGraphy As GraphicsBlock, ByRef poleWallGirderAreaParam As Collection, ByVal colCrossGirder As Collection, ByVal colCrossCT As Collection, ByVal colCrossBoard As Collection, ByVal colCrossQWall As Collection, ByVal colEndGirder0 As Collection, ByVal colEndGirder1 As Collection, ByVal colSideGirder As Collection, ByVal colCrossMCD As Collection) As Collection
        Dim result As Collection
        Dim oLevelAreaGraphies As New Collection
        ' Records how many entries the caller passed in, so the final loop only replays those and
        ' not the ones this method appends along the way.
        Dim initialParamCount As Integer = If(poleWallGirderAreaParam Is Nothing, 0, poleWallGirderAreaParam.Count)
        ' Returns an empty collection when every candidate source is Nothing or empty, including
        ' poleWallGirderAreaParam, so none of the Revit height queries below are run.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
            If colEndGirder0 Is Nothing OrElse colEndGirder0.Count = 0 Then
                If colEndGirder1 Is Nothing OrElse colEndGirder1.Count = 0 Then
                    If colSideGirder Is Nothing OrElse colSideGirder.Count = 0 Then
                        If poleWallGirderAreaParam Is Nothing OrElse poleWallGirderAreaParam.Count = 0 Then
                            If colCrossCT Is Nothing OrElse colCrossCT.Count = 0 Then
                                If colCrossBoard Is Nothing OrElse colCrossBoard.Count = 0 Then
                                    If colCrossQWall Is Nothing OrElse colCrossQWall.Count = 0 Then
                                        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
                                            result = oLevelAreaGraphies
                                            Return result
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Dim AbsBottom As Double = 0
        Dim AbsTop As Double = 0
        ' Fills AbsBottom and AbsTop in millimetres, in that argument order (down, then up). All
        ' later IsCross and 1 mm checks except the wall and opening IsCross tests compare against
        ' these two values.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, AbsBottom, AbsTop)
        Dim girderH As Int32 = 0
        Dim girderTopH As Int32 = 0
        ' girderH is used only to decide whether an end girder is deeper than this one; girderTopH
        ' is not read again.
        MemoryProperDataClass.GetGriderHeight(m_doc, elem, girderH, girderTopH, m_app)
        ' The girder's own plan area is the reference that most candidates must overlay. Without
        ' it no candidate can be tested, so the method returns empty even if
        ' poleWallGirderAreaParam held entries.
        Dim oAreaObj = ConstructGirderAreaObj(elem)
        If oAreaObj Is Nothing Then
            result = oLevelAreaGraphies
            Return result
        End If
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each elemCrossGirder As Element In colCrossGirder
                Dim upH As Int32 = 0
                Dim downH As Int32 = 0
                Dim curlineObj = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elemCrossGirder)
                If curlineObj Is Nothing Then
                    Continue For
                End If
                ' A factor within 0.0001 of 1 takes the stored absolute heights. Any other value
                ' rebuilds the band from the bounding box and the girder height.
                Dim dXs = GriderClass.GetGirderXS(curlineObj, elemCrossGirder)
                If Math.Abs(dXs - 1) < 0.0001 Then
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elemCrossGirder, downH, upH)
                Else
                    ' The bounding box is read in the element's owner view, and its Z values are
                    ' converted from Revit's internal feet to millimetres (304.8 mm per foot).
                    Dim xyzB = elemCrossGirder.BoundingBox(m_doc.GetElement(elemCrossGirder.OwnerViewId))
                    Dim high As Double = xyzB.Max.Z * 304.8
                    Dim low As Double = xyzB.Min.Z * 304.8
                    Dim midhigh As Double = (high + low) / 2.0

                    Dim girderHeight As Int32 = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, elemCrossGirder, girderHeight, 0, m_app)

                    ' Assigning to Int32 rounds to whole millimetres. For example, box Z 3.0–3.5
                    ' ft gives 914.4–1066.8 mm and a mid height of 990.6. With a girder height of
                    ' 400, upH becomes 1191 and downH 791.
                    upH = midhigh + girderHeight / 2.0
                    downH = midhigh - girderHeight / 2.0

                    ' Shifts the band so its top sits on AbsTop while keeping its depth.
                    ' Continuing the example with AbsTop 3000: dE is 1809, so upH becomes 3000 and
                    ' downH becomes 2600.
                    Dim dE As Double = AbsTop - upH
                    upH = upH + dE
                    downH = downH + dE
                End If

                ' Candidates whose band IsCross rejects against AbsTop/AbsBottom are skipped
                ' before any plan geometry is built.
                If Not IsCross(AbsTop, AbsBottom, upH, downH) Then
                    Continue For
                End If

                ' When the bottom is being measured, a candidate whose bottom sits 1 mm or more
                ' above AbsBottom is dropped. With AbsBottom 2600, a downH of 2600 is kept and
                ' 2602 is skipped.
                If isBottom AndAlso downH > AbsBottom AndAlso Math.Abs(downH - AbsBottom) >= 1 Then
                    Continue For
                End If
                ' Mirror of the bottom rule: when the top is being measured, a candidate whose top
                ' is 1 mm or more below AbsTop is dropped.
                If isTop AndAlso upH < AbsTop AndAlso Math.Abs(upH - AbsTop) >= 1 Then
                    Continue For
                End If
                Dim girderAreaHeight As Int32 = 0
                ' Here the fourth argument of GetGriderHeight is read. Half of it becomes the
                ' offset GetAreaObj builds around the girder line.
                MemoryProperDataClass.GetGriderHeight(m_doc, elemCrossGirder, 0, girderAreaHeight, m_app)

                Dim oAreaGraphycs As GraphicsBlock = GetAreaObj(curlineObj, girderAreaHeight / 2)
                If oAreaGraphycs Is Nothing Then
                    Continue For
                End If

                ' Only areas that overlay the reference girder's own area are kept.
                If Not OverlayClass.IsOverGraphy(oAreaObj, oAreaGraphycs) Then
                    Continue For
                End If

                Dim oLevelAreaGraphy As New LevelAreaGraphy()
                oLevelAreaGraphy.areaGraphy = oAreaGraphycs
                oLevelAreaGraphy.upheight = upH
                oLevelAreaGraphy.downheight = downH
                oLevelAreaGraphy.elem = elemCrossGirder

                oLevelAreaGraphies.Add(oLevelAreaGraphy)
                ' The same hit is also appended to the caller's ByRef collection in OverObjClass
                ' form. Those appended entries fall outside the initialParamCount range, so the
                ' final loop does not add them twice.
                poleWallGirderAreaParam.Add(oLevelAreaGraphy.ToOverObjClass)
            Next
        End If

        If Not colCrossCT Is Nothing AndAlso colCrossCT.Count > 0 Then
            For Each elemCT As Element In colCrossCT
                Dim upH As Int32 = 0
                Dim downH As Int32 = 0
                Dim curlineObj = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elemCT)
                If curlineObj Is Nothing Then
                    Continue For
                End If
                Dim dXs = GriderClass.GetGirderXS(curlineObj, elemCT)
                ' When a candidate lies parallel to CurGraphy and has a lower element id than this
                ' girder, it is skipped. Of the two, only the higher-id one takes the lower-id one
                ' as a candidate, so the pair is entered from one side only.
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(curlineObj, CurGraphy) AndAlso elemCT.Id.IntegerValue < elem.Id.IntegerValue Then
                    Continue For
                End If
                If Math.Abs(dXs - 1) < 0.0001 Then
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elemCT, downH, upH)
                Else
                    Dim xyzB = elemCT.BoundingBox(m_doc.GetElement(elemCT.OwnerViewId))
                    Dim high As Double = xyzB.Max.Z * 304.8
                    Dim low As Double = xyzB.Min.Z * 304.8
                    Dim midhigh As Double = (high + low) / 2.0

                    Dim girderHeight As Int32 = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, elemCT, girderHeight, 0, m_app)

                    upH = midhigh + girderHeight / 2.0
                    downH = midhigh - girderHeight / 2.0

                    Dim dE As Double = AbsTop - upH
                    upH = upH + dE
                    downH = downH + dE
                End If

                If IsCross(AbsTop, AbsBottom, upH, downH) Then
                    If isBottom AndAlso downH > AbsBottom AndAlso Math.Abs(downH - AbsBottom) >= 1 Then
                        Continue For
                    End If
                    If isTop AndAlso upH < AbsTop AndAlso Math.Abs(upH - AbsTop) >= 1 Then
                        Continue For
                    End If
                    ' Unlike the cross girders, the plan area for this candidate comes from
                    ' ConstructGirderAreaObj, the same routine used for the reference girder.
                    Dim oAreaObjCT As GraphicsBlock = ConstructGirderAreaObj(elemCT)
                    If Not oAreaObjCT Is Nothing Then
                        If OverlayClass.IsOverGraphy(oAreaObj, oAreaObjCT) Then
                            Dim oLevelAreaGraphy As New LevelAreaGraphy
                            oLevelAreaGraphy.areaGraphy = oAreaObjCT
                            oLevelAreaGraphy.upheight = upH
                            oLevelAreaGraphy.downheight = downH
                            oLevelAreaGraphy.elem = elemCT

                            oLevelAreaGraphies.Add(oLevelAreaGraphy)
                            poleWallGirderAreaParam.Add(oLevelAreaGraphy.ToOverObjClass)
                        End If
                    End If
                End If
            Next
        End If

        If Not colCrossBoard Is Nothing AndAlso colCrossBoard.Count > 0 Then
            For Each elemBoard As Element In colCrossBoard
                If TypeOf elemBoard Is FamilyInstance Then
                Else
                    Dim xs = BoardClass.GetBoardXS(elemBoard.Document, m_app, elemBoard)
                End If
                Dim downH As Int32 = 0
                Dim upH As Int32 = 0
                ' Note the argument order here is up then down, the reverse of
                ' GetQFAbsoluteUDHeight.
                MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elemBoard, upH, downH)
                If IsCross(AbsTop, AbsBottom, upH, downH) Then
                    If isBottom AndAlso downH > AbsBottom AndAlso Math.Abs(downH - AbsBottom) >= 1 Then
                        Continue For
                    End If
                    If isTop AndAlso upH < AbsTop AndAlso Math.Abs(upH - AbsTop) >= 1 Then
                        Continue For
                    End If
                    ' Board areas are tested against the areaGraphy argument with IsOverGraphy1,
                    ' not against the girder area built from elem.
                    Dim oAreaObjBoard = GetBoardBottomAreaObj(elemBoard)
                    If Not oAreaObjBoard Is Nothing Then
                        If OverlayClass.IsOverGraphy1(areaGraphy, oAreaObjBoard) Then
                            Dim oLevelAreaGraphy As New LevelAreaGraphy
                            oLevelAreaGraphy.areaGraphy = oAreaObjBoard
                            oLevelAreaGraphy.upheight = upH
                            oLevelAreaGraphy.downheight = downH
                            oLevelAreaGraphy.elem = elemBoard

                            oLevelAreaGraphies.Add(oLevelAreaGraphy)
                            poleWallGirderAreaParam.Add(oLevelAreaGraphy.ToOverObjClass)
                        End If
                    End If
                End If
            Next
        End If

        If Not colSideGirder Is Nothing AndAlso colSideGirder.Count > 0 Then
            For Each elemGirder As Element In colSideGirder
                Dim girderUpHeight As Int32 = 0
                Dim girderDownHeight As Int32 = 0

                ' Family names are compared through the "族名称" parameter. When a side girder shares
                ' this girder's family and is this girder or has a lower id, it is skipped, so
                ' same-family side girders are handled from the higher-id element only.
                Dim strGirderClass As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(elemGirder.Id.IntegerValue)), m_doc, "族名称")
                If MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(elem.Id.IntegerValue)), m_doc, "族名称") = strGirderClass AndAlso ((elemGirder.Id = elem.Id) OrElse (elemGirder.Id.IntegerValue < elem.Id.IntegerValue)) Then
                    Continue For
                End If
                Dim oGirderLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elemGirder)
                ' The other side girders, plus curEle, are handed to
                ' ConstructQFGGirderLocationGraphy, which returns the location line used from here
                ' on in place of the raw component line.
                Dim tmpGirderColl As New Collection
                For Each oElem As Element In colSideGirder
                    If oElem.Id.IntegerValue = elemGirder.Id.IntegerValue Then
                        Continue For
                    Else
                        tmpGirderColl.Add(oElem)
                    End If
                Next
                tmpGirderColl.Add(curEle)
                oGirderLineObj = GirderBase.ConstructQFGGirderLocationGraphy(elemGirder, oGirderLineObj, tmpGirderColl, Nothing)

                If Not oGirderLineObj Is Nothing Then
                    ' Uses the same factor rule as the cross girders, but the factor is computed
                    ' on the reconstructed location line.
                    If Math.Abs(GriderClass.GetGirderXS(oGirderLineObj, elemGirder) - 1) < 0.0001 Then
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elemGirder, girderDownHeight, girderUpHeight)
                    Else
                        Dim xyzB = elemGirder.BoundingBox(m_doc.GetElement(elemGirder.OwnerViewId))
                        Dim high As Double = xyzB.Max.Z * 304.8
                        Dim low As Double = xyzB.Min.Z * 304.8
                        Dim midhigh As Double = (high + low) / 2.0

                        Dim girderHeight As Int32 = 0
                        MemoryProperDataClass.GetGriderHeight(m_doc, elemGirder, girderHeight, 0, m_app)

                        girderUpHeight = midhigh + girderHeight / 2.0
                        girderDownHeight = midhigh - girderHeight / 2.0

                        Dim dE As Double = AbsTop - girderUpHeight
                        girderUpHeight = girderUpHeight + dE
                        girderDownHeight = girderDownHeight + dE
                    End If


                    If IsCross(AbsTop, AbsBottom, girderUpHeight, girderDownHeight) Then
                        If isBottom AndAlso girderDownHeight > AbsBottom AndAlso Math.Abs(girderDownHeight - AbsBottom) >= 1 Then
                            Continue For
                        End If
                        If isTop AndAlso girderUpHeight < AbsTop AndAlso Math.Abs(girderUpHeight - AbsTop) >= 1 Then
                            Continue For
                        End If


                        Dim gGdrHeight As Double = 0
                        Dim dXs As Double = 0
                        ' This call reads the fourth argument as gGdrHeight, and half of it is the
                        ' area offset. It passes Nothing for the application where the other calls
                        ' pass m_app.
                        MemoryProperDataClass.GetGriderHeight(m_doc, elemGirder, dXs, gGdrHeight, Nothing)

                        Dim oAreaObjGirder = GetAreaObj(oGirderLineObj, gGdrHeight / 2)
                        If Not oAreaObjGirder Is Nothing Then
                            If OverlayClass.IsOverGraphy(oAreaObj, oAreaObjGirder) Then
                                Dim oLevelAreaGraphy As New LevelAreaGraphy
                                oLevelAreaGraphy.areaGraphy = oAreaObjGirder
                                oLevelAreaGraphy.upheight = girderUpHeight
                                oLevelAreaGraphy.downheight = girderDownHeight
                                oLevelAreaGraphy.elem = elemGirder
                                ' Side-girder hits go only into the returned collection; unlike
                                ' the other sources they are not appended to
                                ' poleWallGirderAreaParam.
                                oLevelAreaGraphies.Add(oLevelAreaGraphy)
                            End If
                        End If

                    End If
                End If
            Next
        End If

        Dim matchEndGirderCol As New Collection
        ' An end is considered only when exactly one girder sits there. That girder is kept only
        ' if it is not parallel to CurGraphy and its first returned height is greater than
        ' girderH, that is, it is deeper than this girder.
        If Not colEndGirder0 Is Nothing AndAlso colEndGirder0.Count > 0 AndAlso colEndGirder0.Count = 1 Then
            Dim elemG As Element = colEndGirder0(1)
            Dim curLineObj = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elemG)
            If Not LayerObjectClass.IsParallelObj(curLineObj, CurGraphy) Then
                Dim minGirderH As Int32 = 0
                Dim gGdrHeight As Int32 = 0
                MemoryProperDataClass.GetGriderHeight(m_doc, elemG, minGirderH, gGdrHeight, m_app)
                If minGirderH > girderH Then
                    matchEndGirderCol.Add(elemG)
                End If
            End If
        End If

        ' Same rule for the other end, so at most two end girders reach matchEndGirderCol.
        If Not colEndGirder1 Is Nothing AndAlso colEndGirder1.Count > 0 AndAlso colEndGirder1.Count = 1 Then
            Dim elemG1 As Element = colEndGirder1(1)
            Dim curLineObj = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elemG1)
            If Not LayerObjectClass.IsParallelObj(curLineObj, CurGraphy) Then
                Dim minGirderH As Int32 = 0
                Dim gGdrHeight As Int32 = 0
                MemoryProperDataClass.GetGriderHeight(m_doc, elemG1, minGirderH, gGdrHeight, m_app)
                If minGirderH > girderH Then
                    matchEndGirderCol.Add(elemG1)
                End If
            End If
        End If

        If matchEndGirderCol.Count > 0 Then
            For Each elemMatchGrider As Element In matchEndGirderCol
                ' This guards against an end collection that contains the girder itself.
                If elemMatchGrider.Id = elem.Id Then
                    Continue For
                End If
                Dim upH As Int32 = 0
                Dim downH As Int32 = 0
                Dim curlineObj = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elemMatchGrider)
                If curlineObj Is Nothing Then
                    Continue For
                End If
                Dim dXs = GriderClass.GetGirderXS(curlineObj, elemMatchGrider)

                ' Heights are derived with the same factor rule and top alignment as the cross
                ' girders.
                If Math.Abs(dXs - 1) < 0.0001 Then
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elemMatchGrider, downH, upH)
                Else
                    Dim xyzB = elemMatchGrider.BoundingBox(m_doc.GetElement(elemMatchGrider.OwnerViewId))
                    Dim high As Double = xyzB.Max.Z * 304.8
                    Dim low As Double = xyzB.Min.Z * 304.8
                    Dim midhigh As Double = (high + low) / 2.0

                    Dim girderHeight As Int32 = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, elemMatchGrider, girderHeight, 0, m_app)

                    upH = midhigh + girderHeight / 2.0
                    downH = midhigh - girderHeight / 2.0

                    Dim dE As Double = AbsTop - upH
                    upH = upH + dE
                    downH = downH + dE
                End If

                If IsCross(AbsTop, AbsBottom, upH, downH) Then
                    If isBottom AndAlso downH > AbsBottom AndAlso Math.Abs(downH - AbsBottom) >= 1 Then
                        Continue For
                    End If
                    If isTop AndAlso upH < AbsTop AndAlso Math.Abs(upH - AbsTop) >= 1 Then
                        Continue For
                    End If

                    Dim oAreaObjCT As GraphicsBlock = ConstructGirderAreaObj(elemMatchGrider)
                    If Not oAreaObjCT Is Nothing Then
                        ' End girders are tested with IsOverGraphy1 against the reference girder
                        ' area, unlike the cross beams, which use IsOverGraphy.
                        If OverlayClass.IsOverGraphy1(oAreaObj, oAreaObjCT) Then
                            Dim oLevelAreaGraphy As New LevelAreaGraphy
                            oLevelAreaGraphy.areaGraphy = oAreaObjCT
                            oLevelAreaGraphy.upheight = upH
                            oLevelAreaGraphy.downheight = downH
                            oLevelAreaGraphy.elem = elemMatchGrider

                            oLevelAreaGraphies.Add(oLevelAreaGraphy)
                            poleWallGirderAreaParam.Add(oLevelAreaGraphy.ToOverObjClass)
                        End If
                    End If
                End If
            Next
        End If

        If Not colCrossQWall Is Nothing AndAlso colCrossQWall.Count > 0 Then
            For Each elemQW As Element In colCrossQWall
                Dim qwUpH As Double = 0
                Dim qwDownH As Double = 0
                ' Wall heights come back in up, down order. The 1 mm filters run before IsCross
                ' here, the reverse of the girder loops.
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elemQW, qwUpH, qwDownH)
                If isBottom AndAlso qwDownH > AbsBottom AndAlso Math.Abs(qwDownH - AbsBottom) >= 1 Then
                    Continue For
                End If
                If isTop AndAlso qwUpH < AbsTop AndAlso Math.Abs(qwUpH - AbsTop) >= 1 Then
                    Continue For
                End If

                ' Walls are checked for crossing against the upHeight and downHeight members, not
                ' against AbsTop and AbsBottom.
                If Not IsCross(upHeight, downHeight, qwUpH, qwDownH) Then
                    Continue For
                End If

                Dim oWallMidlineObj As GraphicsBlock = GetWallMidlineObj(elemQW)
                ' The wall's thickness by type sets the area width: GetAreaObj gets half of it as
                ' the offset around the wall midline.
                Dim qwandW = MemoryProperDataClass.GetWallPlyByType(m_doc, elemQW)

                Dim oAreaObjQW = GetAreaObj(oWallMidlineObj, qwandW / 2)
                ' Wall areas are not tested for overlay against any reference area, and they are
                ' not appended to poleWallGirderAreaParam.
                If Not oAreaObjQW Is Nothing Then
                    Dim oLevelAreaGraphy As New LevelAreaGraphy
                    oLevelAreaGraphy.areaGraphy = oAreaObjQW
                    oLevelAreaGraphy.upheight = qwUpH
                    oLevelAreaGraphy.downheight = qwDownH
                    oLevelAreaGraphy.elem = elemQW
                    oLevelAreaGraphies.Add(oLevelAreaGraphy)
                End If
            Next
        End If

        If Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count > 0 Then
            For Each elemMCD As Element In colCrossMCD
                Dim Dn As Int32 = 0
                Dim elemHost As Element = Nothing
                ' Only family instances and Opening elements have a host read. Any other element
                ' type, or one whose host is Nothing, is skipped.
                If TypeOf elemMCD Is FamilyInstance Then
                    elemHost = CType(elemMCD, FamilyInstance).Host
                ElseIf TypeOf elemMCD Is Opening Then
                    elemHost = CType(elemMCD, Opening).Host
                End If


                If elemHost IsNot Nothing Then
                    ' The host wall's thickness gives the width of the opening's area, so an
                    ' opening is as thick as the wall it cuts.
                    Dn = MemoryProperDataClass.GetWallPlyByType(m_doc, elemHost)
                    Dim uH As Double = 0
                    Dim dH As Double = 0
                    MemoryProperDataClass.GetMCDRealUDHeight(m_doc, elemMCD, uH, dH)

                    ' Like walls, openings are checked for crossing against the upHeight and
                    ' downHeight members.
                    If Not IsCross(upHeight, downHeight, uH, dH) Then
                        Continue For
                    End If


                    ' Members of the family group named by frmPara_Str_FamilyGroupName can yield
                    ' several location lines. Each line carries its own up and down heights, which
                    ' replace uH and dH for that entry.
                    If MemoryProperDataClass.GetComponentClassName(elemMCD, elemMCD.Document, "族名称") = ModelConstraintClass.frmPara_Str_FamilyGroupName Then
                        Dim colMCLLocGraphy = ConstructMLCLocation(m_doc, elemMCD)
                        For Each oLevel As LevelLineGraphy In colMCLLocGraphy
                            Dim lineObj = oLevel.lineGraphy

                            Dim oAreaObjMCD = GetAreaObj(lineObj, Dn / 2)

                            If Not oAreaObjMCD Is Nothing Then
                                If OverlayClass.IsOverGraphy1(areaGraphy, oAreaObjMCD) Then
                                    Dim oLevelAreaGraphy As New LevelAreaGraphy
                                    oLevelAreaGraphy.areaGraphy = oAreaObjMCD
                                    oLevelAreaGraphy.upheight = oLevel.upheight
                                    oLevelAreaGraphy.downheight = oLevel.downheight
                                    oLevelAreaGraphy.elem = elemMCD

                                    oLevelAreaGraphies.Add(oLevelAreaGraphy)
                                    poleWallGirderAreaParam.Add(oLevelAreaGraphy.ToOverObjClass)
                                End If
                            End If
                        Next
                    Else
                        ' Other elements take a single location line: Opening elements are built
                        ' as holes, and everything else as a door or window.
                        Dim mcdLine As GraphicsBlock = Nothing
                        If TypeOf elemMCD Is Opening Then
                            mcdLine = ConstructHoleLocation(m_doc, elemMCD)
                        Else
                            mcdLine = ConstructDoorWindowLocation(m_doc, elemMCD)
                        End If

                        If mcdLine IsNot Nothing Then
                            Dim oAreaObjMCD = GetAreaObj(mcdLine, Dn / 2)
                            If Not oAreaObjMCD Is Nothing Then
                                If OverlayClass.IsOverGraphy1(areaGraphy, oAreaObjMCD) Then
                                    Dim oLevelAreaGraphy As New LevelAreaGraphy
                                    oLevelAreaGraphy.areaGraphy = oAreaObjMCD
                                    ' These entries use the real heights from GetMCDRealUDHeight,
                                    ' unlike the family-group branch, which uses per-line heights.
                                    oLevelAreaGraphy.upheight = uH
                                    oLevelAreaGraphy.downheight = dH
                                    oLevelAreaGraphy.elem = elemMCD

                                    oLevelAreaGraphies.Add(oLevelAreaGraphy)
                                    poleWallGirderAreaParam.Add(oLevelAreaGraphy.ToOverObjClass)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' Every OverObjClass that poleWallGirderAreaParam held on entry goes through the same 1 mm
        ' top and bottom filter. Its element is looked up again from its stored id.
        If Not poleWallGirderAreaParam Is Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            ' Iterates only the first initialParamCount entries, which are the caller's original
            ' ones. These are read positionally from the 1-based Collection and cast to
            ' OverObjClass, so each entry must be of that type.
            For paramIndex As Integer = 1 To initialParamCount
                Dim oGrider As CptLib.OverObjClass = CType(poleWallGirderAreaParam(paramIndex), CptLib.OverObjClass)
                If isBottom AndAlso oGrider.downHeight > AbsBottom AndAlso Math.Abs(oGrider.downHeight - AbsBottom) >= 1 Then
                    Continue For
                End If
                If isTop AndAlso oGrider.upHeight < AbsTop AndAlso Math.Abs(oGrider.upHeight - AbsTop) >= 1 Then
                    Continue For
                End If
                Dim oLevelAreaGraphy As New LevelAreaGraphy
                oLevelAreaGraphy.areaGraphy = oGrider.obj
                oLevelAreaGraphy.upheight = oGrider.upHeight
                oLevelAreaGraphy.downheight = oGrider.downHeight
                ' Passing an id for an element that is no longer in the document gives an entry
                ' whose elem is whatever GetElement returns for it.
                oLevelAreaGraphy.elem = m_doc.GetElement(New ElementId(oGrider.id))
                oLevelAreaGraphies.Add(oLevelAreaGraphy)
            Next
        End If

        ' The result order follows the loops above: cross girders, cross beams, boards, side
        ' girders, end girders, walls, openings, then the caller's original entries.
        result = oLevelAreaGraphies
        Return result
    End Function


End Class
