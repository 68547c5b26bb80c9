' Works out, for one girder, how much of its two side faces, and optionally its top and bottom end
' faces, is shared with crossing members, block columns and walls, and adds the result to
' per-category area totals. The girder's elevation range is read and can be clipped. Each crossing
' member's plan footprint is then built and overlaid on the two side lines, and the overlap pieces
' are layered by OrderLineGraphysByElevation and passed through GetOrderObjParamByPole; each piece
' that comes back adds its length times crosslen. Footprints spanning the girder bottom are
' collected apart, filtered by GetOverObjWithoutRepeat, and give full footprint areas for the end
' faces. Class state read here includes m_doc, m_app, curEle, GriderMidLine, width and
' listOutWallLineData, and every area output is added to, never reset.
Imports CadLib
Imports GraphicsMathLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComponentLib
Imports System.Math
Imports LockClass
Imports System.Linq
Imports ElevationLib
Imports CptLib

Partial Public Class GriderClass
    Inherits BaseGraphy
#Region "模数板墙 壁柱 立柱"
    ''' <summary>
    ''' Takes the girder element and its side-line graphics, of which only the first two are used.
    ''' Flags choose which faces and which wall orientations count, and there is one collection of
    ''' crossing elements per category. isUltra with girderZCDHeight and CGCondition limits the
    ''' girder's height range. Each ByRef area is incremented, poleObjs grows by one footprint per
    ''' recorded member, objParam, objParam1 and objParam2 receive OverObjClass records, and
    ''' col3DCheckId receives ids of members that produced area. col3DCheckId is used without a
    ''' Nothing check, so the caller must supply a collection.
    ''' </summary>
    Private Sub CalcModulePoleWallArea(ByVal elem As Autodesk.Revit.DB.Element, ByVal sideLineGraphys() As CadLib.GraphicsBlock,
                            ByVal isAddBottom As Boolean, ByVal isAddTop As Boolean, ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean, ByVal isDedParallel3 As Boolean,
                            ByVal isDedUnparallel As Boolean, ByVal colCrossYZL As Collection, ByVal colCrossKQZ As Collection, ByVal colCrossWall As Collection,
                            ByVal isUltra As Boolean, ByVal CGCondition As Double, ByVal girderZCDHeight As Double,
                            ByRef poleObjs() As GraphicsBlock, ByRef yzlArea As Double, ByRef poleArea As Double, ByRef wallArea As Double,
                            ByRef objParam As Collection, ByRef objParam1 As Collection, ByRef objParam2 As Collection, ByRef col3DCheckId As Collection,
                            ByRef yzqarea As Double, ByVal colCrossYZQ As Collection, ByRef yzbArea As Double, ByVal colCrossYZB As Collection,
                            ByRef yzneqArea As Double, ByRef yzzArea As Double, ByVal colCrossYZZ As Collection)
        ' The three record collections are created on demand so that the Add calls below work
        ' whatever the caller passed. A collection that already exists keeps its items and is
        ' appended to.
        If objParam Is Nothing Then objParam = New Collection
        If objParam1 Is Nothing Then objParam1 = New Collection
        If objParam2 Is Nothing Then objParam2 = New Collection
        ' Nothing happens unless at least one crossing collection has items. A Nothing collection
        ' counts as empty, so a caller may pass Nothing for categories it does not have.
        If (Not colCrossKQZ Is Nothing AndAlso colCrossKQZ.Count <> 0) OrElse (Not colCrossWall Is Nothing AndAlso colCrossWall.Count <> 0) OrElse (Not colCrossYZL Is Nothing AndAlso colCrossYZL.Count <> 0) OrElse (Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count <> 0) OrElse (Not colCrossYZB Is Nothing AndAlso colCrossYZB.Count <> 0) OrElse (Not colCrossYZZ Is Nothing AndAlso colCrossYZZ.Count > 0) Then
            Dim girderTopHeight As Integer = 0
            Dim girderBottomHeight As Integer = 0
            ' Fills the girder's absolute bottom and top elevations as whole numbers. The bottom
            ' is passed before the top here, while the pole and wall height helpers further down
            ' take the top first.
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, girderBottomHeight, girderTopHeight)
            ' With isUltra set, only the part of the girder above girderZCDHeight + CGCondition
            ' counts. If the girder top is at or below that level, the girder adds nothing and
            ' every output stays as passed in. Example: 3000 + 600 gives 3600, so a girder from
            ' 3000 to 3500 leaves here.
            If isUltra AndAlso girderTopHeight <= girderZCDHeight + CGCondition Then
                Exit Sub
            ElseIf isUltra AndAlso girderBottomHeight < girderZCDHeight + CGCondition Then
                girderBottomHeight = girderZCDHeight + CGCondition
            End If
            Dim dbb1 As Double = 0
            Dim dbb2 As Double = 0
            ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, elem, dbb1, dbb2, m_app)
            ' girderObj is the girder's plan outline. Walls test their area polygon against it
            ' before trimming, and it becomes the reference record for the filtering pass at the
            ' end.
            Dim girderObj = ConstructGirderAreaObj(elem)
            ' Fewer than two side lines skips all the work, leaving the outputs untouched even
            ' though the heights were already read.
            If Not sideLineGraphys Is Nothing AndAlso sideLineGraphys.Length >= 2 Then
                Dim sideLine1 = sideLineGraphys(0)
                Dim sideLine2 = sideLineGraphys(1)
                ' colLinePart gathers the records of members whose height range contains the
                ' girder bottom, plus every wall that reaches its record step. It drives the
                ' end-face pass at the end.
                Dim colLinePart As New Collection
                ' colOverObj is shared by every overlay call below and is read straight after each
                ' one.
                Dim colOverObj() As GraphicsBlock = Nothing
                Dim objParamPole As New Collection
                Dim sideLinePart1 As New Collection
                Dim sideLinePart2 As New Collection
                '异形柱
                If Not colCrossYZZ Is Nothing AndAlso colCrossYZZ.Count > 0 Then
                    ' Each element of colCrossYZZ is handled through its solid. The solid's
                    ' bounding box gives its height range, and its lowest bottom face gives its
                    ' plan footprint. An element without a solid or without that face is skipped.
                    For Each eleKQZ In colCrossYZZ
                        Dim solid = GetYZZSolid(eleKQZ)
                        If Not solid Is Nothing Then
                            Dim bx1 As BoundingBoxXYZ = solid.GetBoundingBox
                            ' Box Z plus the box transform's origin Z gives an absolute elevation
                            ' in feet, and 304.8 converts it to millimetres. Assigning to Integer
                            ' rounds, so 9.8425 ft gives 2999.994, which is stored as 3000.
                            Dim upHeight As Integer = (bx1.Max.Z + bx1.Transform.Origin.Z) * 304.8
                            Dim downHeight As Integer = (bx1.Min.Z + bx1.Transform.Origin.Z) * 304.8
                            Dim spacing As Integer = 0
                            ' A member whose range BaseGraphy.IsCross does not accept against the
                            ' girder range adds nothing at all: no side pieces, no footprint and
                            ' no record.
                            If BaseGraphy.IsCross(girderTopHeight, girderBottomHeight, upHeight, downHeight, spacing) Then
                                Dim polyFaceObj = CalcGeometry2D.GetSolidLowBottomFace(solid)
                                If Not polyFaceObj Is Nothing Then
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideLine1, polyFaceObj, colOverObj)
                                    If Not colOverObj Is Nothing Then
                                        For Each grphy In colOverObj
                                            Dim lineElem As New LevelLineGraphy
                                            lineElem.lineGraphy = grphy
                                            lineElem.upheight = upHeight
                                            lineElem.downheight = downHeight
                                            lineElem.elem = eleKQZ
                                            sideLinePart1.Add(lineElem)
                                        Next
                                    End If
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideLine2, polyFaceObj, colOverObj)
                                    If Not colOverObj Is Nothing Then
                                        For Each grphy In colOverObj
                                            Dim lineElem As New LevelLineGraphy
                                            lineElem.lineGraphy = grphy
                                            lineElem.upheight = upHeight
                                            lineElem.downheight = downHeight
                                            lineElem.elem = eleKQZ
                                            sideLinePart2.Add(lineElem)
                                        Next
                                    End If
                                    ' The heights are integers, so this test is down <=
                                    ' girderBottom <= up: only members whose range contains the
                                    ' girder bottom become footprint records. Example with the
                                    ' girder bottom at 2400: a member at 0–3000 is recorded, while
                                    ' one at 2500–3000 still gives side pieces but no record.
                                    If Not (downHeight - girderBottomHeight > 0.00001) AndAlso Not (girderBottomHeight - upHeight > 0.00001) Then
                                        Dim overobj As New OverObjClass
                                        overobj.obj = polyFaceObj
                                        overobj.upHeight = upHeight
                                        overobj.downHeight = downHeight
                                        ' The record stores the integer element id. The end pass
                                        ' uses it to fetch the element for GetComponentClassName
                                        ' and to key col3DCheckId.
                                        overobj.id = eleKQZ.Id.IntegerValue
                                        ' Members from solids get priority 1, block columns 5 and
                                        ' walls 6. The value travels with the record into objParam
                                        ' and GetOverObjWithoutRepeat.
                                        overobj.priority = 1
                                        colLinePart.Add(overobj)
                                        ' One record object is shared by colLinePart and all three
                                        ' objParam collections, so a change made through one is
                                        ' seen in all of them.
                                        objParam.Add(overobj)
                                        objParam1.Add(overobj)
                                        objParam2.Add(overobj)
                                        ' Grows poleObjs by one slot. ReDim Preserve x(0) makes a
                                        ' one-element array, and x(x.Length) raises the upper
                                        ' bound to the old length. Example: a length of 3 becomes
                                        ' 4, and the footprint is written at index 3.
                                        If poleObjs Is Nothing Then
                                            ReDim Preserve poleObjs(0)
                                        Else
                                            ReDim Preserve poleObjs(poleObjs.Length)
                                        End If
                                        poleObjs(poleObjs.Length - 1) = polyFaceObj
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                ' colCrossYZL members go through the same steps using GetYZLSolid. Their records
                ' also get priority 1 and are told apart later only by class name.
                If Not colCrossYZL Is Nothing AndAlso colCrossYZL.Count > 0 Then
                    For Each eleKQZ In colCrossYZL
                        Dim solid = GetYZLSolid(eleKQZ)
                        If Not solid Is Nothing Then
                            Dim bx1 As BoundingBoxXYZ = solid.GetBoundingBox
                            Dim upHeight As Integer = (bx1.Max.Z + bx1.Transform.Origin.Z) * 304.8
                            Dim downHeight As Integer = (bx1.Min.Z + bx1.Transform.Origin.Z) * 304.8
                            Dim spacing As Integer = 0
                            If BaseGraphy.IsCross(girderTopHeight, girderBottomHeight, upHeight, downHeight, spacing) Then
                                Dim polyFaceObj = CalcGeometry2D.GetSolidLowBottomFace(solid)
                                If Not polyFaceObj Is Nothing Then
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideLine1, polyFaceObj, colOverObj)
                                    If Not colOverObj Is Nothing Then
                                        For Each grphy In colOverObj
                                            Dim lineElem As New LevelLineGraphy
                                            lineElem.lineGraphy = grphy
                                            lineElem.upheight = upHeight
                                            lineElem.downheight = downHeight
                                            lineElem.elem = eleKQZ
                                            sideLinePart1.Add(lineElem)
                                        Next
                                    End If
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideLine2, polyFaceObj, colOverObj)
                                    If Not colOverObj Is Nothing Then
                                        For Each grphy In colOverObj
                                            Dim lineElem As New LevelLineGraphy
                                            lineElem.lineGraphy = grphy
                                            lineElem.upheight = upHeight
                                            lineElem.downheight = downHeight
                                            lineElem.elem = eleKQZ
                                            sideLinePart2.Add(lineElem)
                                        Next
                                    End If
                                    If Not (downHeight - girderBottomHeight > 0.00001) AndAlso Not (girderBottomHeight - upHeight > 0.00001) Then
                                        Dim overobj As New OverObjClass
                                        overobj.obj = polyFaceObj
                                        overobj.upHeight = upHeight
                                        overobj.downHeight = downHeight
                                        overobj.id = eleKQZ.Id.IntegerValue
                                        overobj.priority = 1
                                        colLinePart.Add(overobj)
                                        objParam.Add(overobj)
                                        objParam1.Add(overobj)
                                        objParam2.Add(overobj)
                                        If poleObjs Is Nothing Then
                                            ReDim Preserve poleObjs(0)
                                        Else
                                            ReDim Preserve poleObjs(poleObjs.Length)
                                        End If
                                        poleObjs(poleObjs.Length - 1) = polyFaceObj
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                ' colCrossYZB members repeat the same steps with GetYZBSolid, filling the same
                ' side-piece lists and records.
                If Not colCrossYZB Is Nothing AndAlso colCrossYZB.Count > 0 Then
                    For Each eleKQZ In colCrossYZB
                        Dim solid = GetYZBSolid(eleKQZ)
                        If Not solid Is Nothing Then
                            Dim bx1 As BoundingBoxXYZ = solid.GetBoundingBox
                            Dim upHeight As Integer = (bx1.Max.Z + bx1.Transform.Origin.Z) * 304.8
                            Dim downHeight As Integer = (bx1.Min.Z + bx1.Transform.Origin.Z) * 304.8
                            Dim spacing As Integer = 0
                            If BaseGraphy.IsCross(girderTopHeight, girderBottomHeight, upHeight, downHeight, spacing) Then
                                Dim polyFaceObj = CalcGeometry2D.GetSolidLowBottomFace(solid)
                                If Not polyFaceObj Is Nothing Then
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideLine1, polyFaceObj, colOverObj)
                                    If Not colOverObj Is Nothing Then
                                        For Each grphy In colOverObj
                                            Dim lineElem As New LevelLineGraphy
                                            lineElem.lineGraphy = grphy
                                            lineElem.upheight = upHeight
                                            lineElem.downheight = downHeight
                                            lineElem.elem = eleKQZ
                                            sideLinePart1.Add(lineElem)
                                        Next
                                    End If
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideLine2, polyFaceObj, colOverObj)
                                    If Not colOverObj Is Nothing Then
                                        For Each grphy In colOverObj
                                            Dim lineElem As New LevelLineGraphy
                                            lineElem.lineGraphy = grphy
                                            lineElem.upheight = upHeight
                                            lineElem.downheight = downHeight
                                            lineElem.elem = eleKQZ
                                            sideLinePart2.Add(lineElem)
                                        Next
                                    End If
                                    If Not (downHeight - girderBottomHeight > 0.00001) AndAlso Not (girderBottomHeight - upHeight > 0.00001) Then
                                        Dim overobj As New OverObjClass
                                        overobj.obj = polyFaceObj
                                        overobj.upHeight = upHeight
                                        overobj.downHeight = downHeight
                                        overobj.id = eleKQZ.Id.IntegerValue
                                        overobj.priority = 1
                                        colLinePart.Add(overobj)
                                        objParam.Add(overobj)
                                        objParam1.Add(overobj)
                                        objParam2.Add(overobj)
                                        If poleObjs Is Nothing Then
                                            ReDim Preserve poleObjs(0)
                                        Else
                                            ReDim Preserve poleObjs(poleObjs.Length)
                                        End If
                                        poleObjs(poleObjs.Length - 1) = polyFaceObj
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                ' colCrossYZQ is walked twice: here with GetYZQSolid and in the next block with
                ' GetYZQBWSolid. One element can therefore add two footprints, two sets of side
                ' pieces and two records with the same id.
                If Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count > 0 Then
                    For Each eleKQZ In colCrossYZQ
                        Dim solid = GetYZQSolid(eleKQZ)
                        If Not solid Is Nothing Then
                            Dim bx1 As BoundingBoxXYZ = solid.GetBoundingBox
                            Dim upHeight As Integer = (bx1.Max.Z + bx1.Transform.Origin.Z) * 304.8
                            Dim downHeight As Integer = (bx1.Min.Z + bx1.Transform.Origin.Z) * 304.8
                            Dim spacing As Integer = 0
                            If BaseGraphy.IsCross(girderTopHeight, girderBottomHeight, upHeight, downHeight, spacing) Then
                                Dim polyFaceObj = CalcGeometry2D.GetSolidLowBottomFace(solid)
                                If Not polyFaceObj Is Nothing Then
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideLine1, polyFaceObj, colOverObj)
                                    If Not colOverObj Is Nothing Then
                                        For Each grphy In colOverObj
                                            Dim lineElem As New LevelLineGraphy
                                            lineElem.lineGraphy = grphy
                                            lineElem.upheight = upHeight
                                            lineElem.downheight = downHeight
                                            lineElem.elem = eleKQZ
                                            sideLinePart1.Add(lineElem)
                                        Next
                                    End If
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideLine2, polyFaceObj, colOverObj)
                                    If Not colOverObj Is Nothing Then
                                        For Each grphy In colOverObj
                                            Dim lineElem As New LevelLineGraphy
                                            lineElem.lineGraphy = grphy
                                            lineElem.upheight = upHeight
                                            lineElem.downheight = downHeight
                                            lineElem.elem = eleKQZ
                                            sideLinePart2.Add(lineElem)
                                        Next
                                    End If
                                    If Not (downHeight - girderBottomHeight > 0.00001) AndAlso Not (girderBottomHeight - upHeight > 0.00001) Then
                                        Dim overobj As New OverObjClass
                                        overobj.obj = polyFaceObj
                                        overobj.upHeight = upHeight
                                        overobj.downHeight = downHeight
                                        overobj.id = eleKQZ.Id.IntegerValue
                                        overobj.priority = 1
                                        colLinePart.Add(overobj)
                                        objParam.Add(overobj)
                                        objParam1.Add(overobj)
                                        objParam2.Add(overobj)
                                        If poleObjs Is Nothing Then
                                            ReDim Preserve poleObjs(0)
                                        Else
                                            ReDim Preserve poleObjs(poleObjs.Length)
                                        End If
                                        poleObjs(poleObjs.Length - 1) = polyFaceObj
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                If Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count > 0 Then
                    For Each eleKQZ In colCrossYZQ
                        ' In this second pass the side pieces still point at the same element.
                        ' Their area is classified by that element's class name, just like the
                        ' first pass, and its id is recorded in col3DCheckId only once.
                        Dim solid = GetYZQBWSolid(eleKQZ)
                        If Not solid Is Nothing Then
                            Dim bx1 As BoundingBoxXYZ = solid.GetBoundingBox
                            Dim upHeight As Integer = (bx1.Max.Z + bx1.Transform.Origin.Z) * 304.8
                            Dim downHeight As Integer = (bx1.Min.Z + bx1.Transform.Origin.Z) * 304.8
                            Dim spacing As Integer = 0
                            If BaseGraphy.IsCross(girderTopHeight, girderBottomHeight, upHeight, downHeight, spacing) Then
                                Dim polyFaceObj = CalcGeometry2D.GetSolidLowBottomFace(solid)
                                If Not polyFaceObj Is Nothing Then
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideLine1, polyFaceObj, colOverObj)
                                    If Not colOverObj Is Nothing Then
                                        For Each grphy In colOverObj
                                            Dim lineElem As New LevelLineGraphy
                                            lineElem.lineGraphy = grphy
                                            lineElem.upheight = upHeight
                                            lineElem.downheight = downHeight
                                            lineElem.elem = eleKQZ
                                            sideLinePart1.Add(lineElem)
                                        Next
                                    End If
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideLine2, polyFaceObj, colOverObj)
                                    If Not colOverObj Is Nothing Then
                                        For Each grphy In colOverObj
                                            Dim lineElem As New LevelLineGraphy
                                            lineElem.lineGraphy = grphy
                                            lineElem.upheight = upHeight
                                            lineElem.downheight = downHeight
                                            lineElem.elem = eleKQZ
                                            sideLinePart2.Add(lineElem)
                                        Next
                                    End If
                                    If Not (downHeight - girderBottomHeight > 0.00001) AndAlso Not (girderBottomHeight - upHeight > 0.00001) Then
                                        Dim overobj As New OverObjClass
                                        overobj.obj = polyFaceObj
                                        overobj.upHeight = upHeight
                                        overobj.downHeight = downHeight
                                        overobj.id = eleKQZ.Id.IntegerValue
                                        overobj.priority = 1
                                        colLinePart.Add(overobj)
                                        objParam.Add(overobj)
                                        objParam1.Add(overobj)
                                        objParam2.Add(overobj)
                                        If poleObjs Is Nothing Then
                                            ReDim Preserve poleObjs(0)
                                        Else
                                            ReDim Preserve poleObjs(poleObjs.Length)
                                        End If
                                        poleObjs(poleObjs.Length - 1) = polyFaceObj
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                '砌块柱
                If Not colCrossKQZ Is Nothing AndAlso colCrossKQZ.Count > 0 Then
                    ' Block columns take their heights and footprint from ElevationLib helpers
                    ' rather than from a solid. Their side pieces and records carry the column's
                    ' own top and bottom.
                    For Each eleKQZ In colCrossKQZ
                        Dim poleTopHeight As Integer = 0
                        Dim poleBottomHeight As Integer = 0
                        ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, eleKQZ, poleTopHeight, poleBottomHeight)
                        Dim height As Double = 0
                        ' Unlike the other loops, the column range is given first and the girder
                        ' range second.
                        If BaseGraphy.IsCross(poleTopHeight, poleBottomHeight, girderTopHeight, girderBottomHeight, height) Then
                            If (height > dbb1) Then height = dbb1
                            Dim polyObj As GraphicsBlock = Nothing
                            ' A column for which GetComponentAreaGraphy yields no footprint is
                            ' skipped entirely, even though its heights overlap.
                            ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, eleKQZ, polyObj)
                            If Not polyObj Is Nothing Then
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideLine1, polyObj, colOverObj)
                                If Not colOverObj Is Nothing Then
                                    For Each grphy In colOverObj
                                        Dim lineElem As New LevelLineGraphy
                                        lineElem.lineGraphy = grphy
                                        lineElem.upheight = poleTopHeight
                                        lineElem.downheight = poleBottomHeight
                                        lineElem.elem = eleKQZ
                                        sideLinePart1.Add(lineElem)
                                    Next
                                End If
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideLine2, polyObj, colOverObj)
                                If Not colOverObj Is Nothing Then
                                    For Each grphy In colOverObj
                                        Dim lineElem As New LevelLineGraphy
                                        lineElem.lineGraphy = grphy
                                        lineElem.upheight = poleTopHeight
                                        lineElem.downheight = poleBottomHeight
                                        lineElem.elem = eleKQZ
                                        sideLinePart2.Add(lineElem)
                                    Next
                                End If
                                ' Applies the same bottom-span rule as the solid-based members,
                                ' using the column's own heights.
                                If Not (poleBottomHeight - girderBottomHeight > 0.00001) AndAlso Not (girderBottomHeight - poleTopHeight > 0.00001) Then
                                    Dim overobj As New OverObjClass
                                    overobj.obj = polyObj
                                    overobj.id = eleKQZ.Id.IntegerValue
                                    overobj.upHeight = poleTopHeight
                                    overobj.downHeight = poleBottomHeight
                                    overobj.priority = 5
                                    colLinePart.Add(overobj)
                                    objParam.Add(overobj)
                                    objParam1.Add(overobj)
                                    objParam2.Add(overobj)
                                    If poleObjs Is Nothing Then
                                        ReDim Preserve poleObjs(0)
                                    Else
                                        ReDim Preserve poleObjs(poleObjs.Length)
                                    End If
                                    poleObjs(poleObjs.Length - 1) = polyObj
                                End If
                            End If
                        End If
                    Next
                End If
                '墙
                Dim walljudge As New Judgement
                If Not colCrossWall Is Nothing AndAlso colCrossWall.Count > 0 Then
                    For Each eleKQZ In colCrossWall
                        ' Only Autodesk.Revit.DB.Wall instances in colCrossWall are considered;
                        ' any other element in that collection is passed over.
                        If TypeOf eleKQZ Is Autodesk.Revit.DB.Wall Then
                            Dim wallTopHeight As Integer = 0
                            Dim wallBottomHeight As Integer = 0
                            ' Heights are read with the wall's own Document, whereas the class
                            ' name lookups further down use m_doc.
                            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(eleKQZ.Document, eleKQZ, wallTopHeight, wallBottomHeight)
                            Dim spacing As Integer = 0
                            If BaseGraphy.IsCross(girderTopHeight, girderBottomHeight, wallTopHeight, wallBottomHeight, spacing) Then
                                Dim polyobj = BaseGraphy.GetWallMidlineObj(eleKQZ)
                                ' The wall midline is extended by GetExtendWallLocation against
                                ' the other crossing walls. If the result is Nothing, the wall is
                                ' skipped.
                                polyobj = GetExtendWallLocation(polyobj, eleKQZ, colCrossWall)
                                If Not polyobj Is Nothing Then
                                    ' The value from GetWallPlyByType is halved and passed to
                                    ' GetAreaObj, which builds the wall's area polygon from the
                                    ' midline. Example: 240 is passed as 120.
                                    Dim ExtractLen As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, eleKQZ)
                                    Dim pobj As GraphicsBlock = BaseGraphy.GetAreaObj(polyobj, ExtractLen / 2)
                                    If Not pobj Is Nothing Then
                                        Dim isAddObj As Boolean = False
                                        Dim isDealSpecial As Boolean = False
                                        Dim colDelPart() As GraphicsBlock = Nothing
                                        ' For walls that IsParallelObj reports as parallel to
                                        ' GriderMidLine, the first set flag among isDedParallel1,
                                        ' isDedParallel2 and isDedParallel3, checked in that
                                        ' order, decides. For any other wall only isDedUnparallel
                                        ' does. A wall with no applicable flag adds no side pieces
                                        ' but still gets a record.
                                        If GraphicsMathLib.LayerObjectClass.IsParallelObj(GriderMidLine, polyobj) Then
                                            ' With isDedParallel1, every overlap piece of the wall
                                            ' is kept and no trimming applies.
                                            If isDedParallel1 Then
                                                isAddObj = True
                                            ElseIf isDedParallel2 Then
                                                ' With isDedParallel2, the pieces are kept. Trimming
                                                ' is enabled only when BaseGraphy.IsAnGirder returns
                                                ' False for the wall midline, its thickness value,
                                                ' the girder midline and width.
                                                isAddObj = True
                                                Dim ExtractLen1 As Integer = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, eleKQZ)
                                                Dim isadd = BaseGraphy.IsAnGirder(polyobj, ExtractLen1, GriderMidLine, width)
                                                If Not isadd Then
                                                    isDealSpecial = True
                                                End If
                                            ElseIf isDedParallel3 Then
                                                ' With isDedParallel3, trimming is always enabled.
                                                ' Trimming can only drop pieces that cross an entry
                                                ' of colDelPart.
                                                isAddObj = True
                                                isDealSpecial = True
                                                ' Only walls whose class name is strWalls2 collect
                                                ' cut lines. For other walls colDelPart stays
                                                ' Nothing, so trimming drops no piece.
                                                If ElevationLib.MemoryProperDataClass.GetComponentClassName(eleKQZ, m_doc, ConstClass.strWalls) = ConstClass.strWalls2 Then
                                                    For Each wallProp In listOutWallLineData
                                                        ' listOutWallLineData entries are matched to the
                                                        ' wall by integer element id, and every matching
                                                        ' entry adds one cut line.
                                                        If wallProp.HostElemId.IntegerValue = eleKQZ.Id.IntegerValue Then
                                                            If TypeOf wallProp.Curve Is Autodesk.Revit.DB.Line Then
                                                                Dim wallCurve = TryCast(wallProp.Curve, Autodesk.Revit.DB.Line)
                                                                ' A Line curve becomes a two-point graphic in
                                                                ' millimetres. Only X and Y are used, so the cut
                                                                ' line lies in plan.
                                                                Dim adLayerpoint() As CadLib.PointDouble = New CadLib.PointDouble(1) {}
                                                                adLayerpoint(0).X = GraphicsMathLib.Unit.CovertToMilliMeters(wallCurve.GetEndPoint(0).X)
                                                                adLayerpoint(0).Y = GraphicsMathLib.Unit.CovertToMilliMeters(wallCurve.GetEndPoint(0).Y)
                                                                adLayerpoint(1).X = GraphicsMathLib.Unit.CovertToMilliMeters(wallCurve.GetEndPoint(1).X)
                                                                adLayerpoint(1).Y = GraphicsMathLib.Unit.CovertToMilliMeters(wallCurve.GetEndPoint(1).Y)
                                                                ' Uses the same one-slot growth as poleObjs.
                                                                If colDelPart Is Nothing Then ReDim Preserve colDelPart(0) Else ReDim Preserve colDelPart(colDelPart.Length)
                                                                colDelPart(colDelPart.Length - 1) = CType(LayerObjectClass.ConstructGraphy(adLayerpoint(0), adLayerpoint(1)), GraphicsBlock)
                                                            ElseIf TypeOf wallProp.Curve Is Autodesk.Revit.DB.Arc Then
                                                                ' An Arc curve becomes an arc graphic with its
                                                                ' centre and radius in millimetres. The start and
                                                                ' end angles come from CalcTransform.TransAngle.
                                                                ' Curves that are neither Line nor Arc add no cut
                                                                ' line.
                                                                Dim arc As Autodesk.Revit.DB.Arc = CType(wallProp.Curve, Autodesk.Revit.DB.Arc)
                                                                Dim arcObj1 As New CadLib.ArcBlock
                                                                Dim centerPoint As PointDouble
                                                                centerPoint.X = GraphicsMathLib.Unit.CovertToMilliMeters(arc.Center.X)
                                                                centerPoint.Y = GraphicsMathLib.Unit.CovertToMilliMeters(arc.Center.Y)
                                                                Dim radius As Double = GraphicsMathLib.Unit.CovertToMilliMeters(arc.Radius)
                                                                Dim startDegree As Double = 0
                                                                Dim endDegree As Double = 0
                                                                CalcTransform.TransAngle(arc, startDegree, endDegree)
                                                                If colDelPart Is Nothing Then ReDim Preserve colDelPart(0) Else ReDim Preserve colDelPart(colDelPart.Length)
                                                                colDelPart(colDelPart.Length - 1) = CType(LayerObjectClass.ConstructGraphy1(centerPoint, radius, startDegree, endDegree), GraphicsBlock)
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        ElseIf isDedUnparallel Then
                                            ' Non-parallel walls count only when isDedUnparallel
                                            ' is set, and trimming never applies to them.
                                            isAddObj = True
                                        End If
                                        ' The wall record holds the area polygon, the wall's full
                                        ' height range and priority 6.
                                        Dim oo As New OverObjClass
                                        oo.obj = pobj
                                        oo.id = eleKQZ.Id.IntegerValue
                                        oo.upHeight = wallTopHeight
                                        oo.downHeight = wallBottomHeight
                                        oo.priority = 6
                                        ' Every wall that reaches this point goes into objParam,
                                        ' whether or not it adds side pieces.
                                        objParam.Add(oo)
                                        If isAddObj Then
                                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideLine1, pobj, colOverObj)
                                            If Not colOverObj Is Nothing Then
                                                ' Trimming runs only when isDealSpecial is set and
                                                ' IsOverGraphy1 reports on the wall polygon against
                                                ' the girder outline. Otherwise the Else branch
                                                ' keeps every piece.
                                                If isDealSpecial AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(pobj, girderObj) Then
                                                    For Each grphy In colOverObj
                                                        ' A piece is dropped only if it lies on the wall
                                                        ' polygon's path and crosses some cut line in
                                                        ' colDelPart by a positive length. Pieces off the
                                                        ' path are always kept.
                                                        If GraphicsMathLib.OverlayClass.IsOnObjPath(pobj, grphy) Then
                                                            If Not colDelPart Is Nothing AndAlso colDelPart.Length > 0 Then
                                                                Dim isadd As Boolean = True
                                                                For Each grphy1 In colDelPart
                                                                    If GraphicsMathLib.LayerObjectClass.GetCrossPartLen(grphy, grphy1) > 0 Then
                                                                        isadd = False
                                                                        Exit For
                                                                    End If
                                                                Next
                                                                ' Moves to the next piece, so a dropped piece gets
                                                                ' neither a LevelLineGraphy nor an objParam1 entry.
                                                                If Not isadd Then Continue For
                                                            End If
                                                        End If
                                                        Dim lineElem As New LevelLineGraphy
                                                        lineElem.lineGraphy = grphy
                                                        lineElem.upheight = wallTopHeight
                                                        lineElem.downheight = wallBottomHeight
                                                        lineElem.elem = eleKQZ
                                                        sideLinePart1.Add(lineElem)
                                                        ' objParam1 receives the wall record once per kept
                                                        ' piece, so a wall with three kept pieces appears in
                                                        ' it three times.
                                                        objParam1.Add(oo)
                                                    Next
                                                Else
                                                    For Each grphy In colOverObj
                                                        Dim lineElem As New LevelLineGraphy
                                                        lineElem.lineGraphy = grphy
                                                        lineElem.upheight = wallTopHeight
                                                        lineElem.downheight = wallBottomHeight
                                                        lineElem.elem = eleKQZ
                                                        sideLinePart1.Add(lineElem)
                                                        objParam1.Add(oo)
                                                    Next
                                                End If
                                            End If
                                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideLine2, pobj, colOverObj)
                                            If Not colOverObj Is Nothing Then
                                                If isDealSpecial AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(pobj, girderObj) Then
                                                    For Each grphy In colOverObj
                                                        If GraphicsMathLib.OverlayClass.IsOnObjPath(pobj, grphy) Then
                                                            If Not colDelPart Is Nothing AndAlso colDelPart.Length > 0 Then
                                                                Dim isadd As Boolean = True
                                                                For Each grphy1 In colDelPart
                                                                    If GraphicsMathLib.LayerObjectClass.GetCrossPartLen(grphy, grphy1) > 0 Then
                                                                        isadd = False
                                                                        Exit For
                                                                    End If
                                                                Next
                                                                If Not isadd Then Continue For
                                                            End If
                                                        End If
                                                        Dim lineElem As New LevelLineGraphy
                                                        lineElem.lineGraphy = grphy
                                                        lineElem.upheight = wallTopHeight
                                                        lineElem.downheight = wallBottomHeight
                                                        lineElem.elem = eleKQZ
                                                        sideLinePart2.Add(lineElem)
                                                        objParam2.Add(oo)
                                                    Next
                                                Else
                                                    For Each grphy In colOverObj
                                                        Dim lineElem As New LevelLineGraphy
                                                        lineElem.lineGraphy = grphy
                                                        lineElem.upheight = wallTopHeight
                                                        lineElem.downheight = wallBottomHeight
                                                        lineElem.elem = eleKQZ
                                                        sideLinePart2.Add(lineElem)
                                                        objParam2.Add(oo)
                                                    Next
                                                End If
                                            End If
                                        End If
                                        ' Walls join colLinePart and poleObjs without the
                                        ' bottom-span test used for other members. The end-face
                                        ' pass then applies its own height tests to them.
                                        colLinePart.Add(oo)
                                        If poleObjs Is Nothing Then
                                            ReDim Preserve poleObjs(0)
                                        Else
                                            ReDim Preserve poleObjs(poleObjs.Length)
                                        End If
                                        poleObjs(poleObjs.Length - 1) = pobj
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                '修改线段层级，如果处于同一平面，去除上下间隙
                Dim newList1 = OrderLineGraphysByElevation(sideLinePart1)
                ' A Nothing result from OrderLineGraphysByElevation skips all side-1 area.
                If Not newList1 Is Nothing Then
                    For Each lely In newList1
                        ' An empty layer is skipped and adds no area.
                        If lely.Count = 0 Then Continue For
                        Dim newLyaer As New Collection
                        ' Each layer is flattened into a 1-based Collection with four items per
                        ' piece: graphic, top height, bottom height and element id.
                        ' GetOrderObjParamByPole receives that layout.
                        For Each obj In lely
                            Dim lp = CType(obj, LevelLineGraphy)
                            newLyaer.Add(lp.lineGraphy)
                            newLyaer.Add(lp.upheight)
                            newLyaer.Add(lp.downheight)
                            newLyaer.Add(lp.elem.Id.IntegerValue)
                        Next
                        Dim tmpData As Collection = Nothing
                        GetOrderObjParamByPole(sideLine1, newLyaer, tmpData)
                        If Not tmpData Is Nothing AndAlso tmpData.Count > 0 Then
                            Dim col As Integer = tmpData.Count
                            ' Steps by four from 1: col1 is the graphic, col1+1 the top, col1+2
                            ' the bottom and col1+3 the element id. tmpData.Count is expected to
                            ' be a multiple of four.
                            For col1 As Integer = 1 To col Step 4
                                ' An entry with a DBNull or zero id is skipped because there is no
                                ' element to classify.
                                If Not IsDBNull(tmpData(col1 + 3)) AndAlso Not tmpData(col1 + 3) = 0 Then
                                    ' The category comes from the element's class name, fetched
                                    ' through m_doc. It does not depend on which input collection
                                    ' the member arrived in.
                                    Dim tt = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(tmpData(col1 + 3))), m_doc, ConstClass.strWalls)
                                    Dim crosslen As Integer = 0
                                    ' The piece's range is tested again against the girder's
                                    ' range, which may be clipped. crosslen, filled by IsCross, is
                                    ' the height factor of the area.
                                    If BaseGraphy.IsCross(girderTopHeight, girderBottomHeight, tmpData(col1 + 1), tmpData(col1 + 2), crosslen) Then
                                        ' The side area is the piece length times crosslen.
                                        ' Example: a length of 400 with a crosslen of 600 adds
                                        ' 240000.
                                        Dim partarea As Double = CType(tmpData(col1), GraphicsBlock).CalcLen * crosslen
                                        ' Class names map to buckets: pole names to poleArea,
                                        ' strWalls2 or startWall2 to wallArea, strWalls6 to
                                        ' yzlArea, strWalls7 or strWalls10 to yzqarea, strWalls9
                                        ' to yzneqArea, strWalls5 to yzbArea and strWalls8 to
                                        ' yzzArea. The same mapping appears in the side-2 loop and
                                        ' in both end-face passes, so a new category must be added
                                        ' in all four places.
                                        If tt = ConstClass.strPoleBW OrElse tt = ConstClass.strPoleKQBW OrElse tt = ConstClass.stFamilyCpt Then
                                            poleArea += (partarea)
                                        ElseIf tt = ConstClass.strWalls2 OrElse tt = ConstClass.startWall2 Then
                                            wallArea += (partarea)
                                        ElseIf tt = ConstClass.strWalls6 Then
                                            yzlArea += (partarea)
                                        ElseIf tt = ConstClass.strWalls7 OrElse tt = ConstClass.strWalls10 Then
                                            yzqarea += partarea
                                        ElseIf tt = ConstClass.strWalls9 Then
                                            yzneqArea += partarea
                                        ElseIf tt = ConstClass.strWalls5 Then
                                            yzbArea += partarea
                                        ElseIf tt = ConstClass.strWalls8 Then
                                            yzzArea += partarea
                                        End If
                                        ' col3DCheckId is keyed by the id string, so each element
                                        ' is recorded once however many pieces it adds. An element
                                        ' is recorded even when its class name matched no bucket.
                                        If Not col3DCheckId.Contains(tmpData(col1 + 3).ToString) Then
                                            col3DCheckId.Add(tmpData(col1 + 3), tmpData(col1 + 3).ToString)
                                        End If
                                    End If
                                End If

                            Next
                        End If
                    Next
                End If
                newList1 = OrderLineGraphysByElevation(sideLinePart2)
                If Not newList1 Is Nothing Then
                    For Each lely In newList1
                        If lely.Count = 0 Then Continue For
                        Dim newLyaer As New Collection
                        For Each obj In lely
                            Dim lp = CType(obj, LevelLineGraphy)
                            newLyaer.Add(lp.lineGraphy)
                            newLyaer.Add(lp.upheight)
                            newLyaer.Add(lp.downheight)
                            newLyaer.Add(lp.elem.Id.IntegerValue)
                        Next
                        Dim tmpData As Collection = Nothing
                        GetOrderObjParamByPole(sideLine2, newLyaer, tmpData)
                        If Not tmpData Is Nothing AndAlso tmpData.Count > 0 Then
                            Dim col As Integer = tmpData.Count
                            For col1 As Integer = 1 To col Step 4
                                ' As for side 1, an entry with a DBNull or zero id is skipped.
                                If Not IsDBNull(tmpData(col1 + 3)) AndAlso Not tmpData(col1 + 3) = 0 Then
                                    Dim tt = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(tmpData(col1 + 3))), m_doc, ConstClass.strWalls)
                                    Dim crosslen As Integer = 0
                                    ' Uses the same crosslen re-test against the girder range as
                                    ' for side 1.
                                    If BaseGraphy.IsCross(girderTopHeight, girderBottomHeight, tmpData(col1 + 1), tmpData(col1 + 2), crosslen) Then
                                        Dim partarea As Double = CType(tmpData(col1), GraphicsBlock).CalcLen * crosslen
                                        If tt = ConstClass.strPoleBW OrElse tt = ConstClass.strPoleKQBW OrElse tt = ConstClass.stFamilyCpt Then
                                            poleArea += (partarea)
                                        ElseIf tt = ConstClass.strWalls2 OrElse tt = ConstClass.startWall2 Then
                                            wallArea += (partarea)
                                        ElseIf tt = ConstClass.strWalls6 Then
                                            yzlArea += (partarea)
                                        ElseIf tt = ConstClass.strWalls7 OrElse tt = ConstClass.strWalls10 Then
                                            yzqarea += partarea
                                        ElseIf tt = ConstClass.strWalls9 Then
                                            yzneqArea += partarea
                                        ElseIf tt = ConstClass.strWalls5 Then
                                            yzbArea += partarea
                                        ElseIf tt = ConstClass.strWalls8 Then
                                            yzzArea += partarea
                                        End If
                                        If Not col3DCheckId.Contains(tmpData(col1 + 3).ToString) Then
                                            col3DCheckId.Add(tmpData(col1 + 3), tmpData(col1 + 3).ToString)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
                '去除重复

                If colLinePart.Count > 0 Then
                    ' The end-face pass runs only when some member record was collected. The
                    ' girder record is built from girderObj and the possibly clipped heights.
                    Dim obj As New OverObjClass
                    obj.obj = girderObj
                    ' The id comes from the class member curEle, not from the elem parameter.
                    obj.id = curEle.Id.IntegerValue
                    obj.upHeight = girderTopHeight
                    obj.downHeight = girderBottomHeight
                    Dim colTmp As Collection = Nothing
                    ' GetOverObjWithoutRepeat fills colTmp from the girder record and the member
                    ' records. Only the records it returns are counted below.
                    GetOverObjWithoutRepeat(obj, colLinePart, colTmp)
                    If Not colTmp Is Nothing AndAlso colTmp.Count > 0 Then
                        Dim coll As Integer = colTmp.Count
                        For col As Integer = 1 To coll
                            Dim objElem As OverObjClass = TryCast(colTmp(col), OverObjClass)
                            ' The class name for the bucket is looked up again from each returned
                            ' record's stored id.
                            Dim eleName = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(objElem.id)), m_doc, ConstClass.strWalls)
                            ' isAddBottom adds the full footprint area of every record whose range
                            ' contains the girder bottom, either strictly inside or at either end.
                            ' The heights are whole numbers, so the 0.00001 tolerance means
                            ' equality.
                            If isAddBottom Then
                                If (girderBottomHeight > objElem.downHeight AndAlso girderBottomHeight < objElem.upHeight) OrElse (Abs(girderBottomHeight - objElem.downHeight) < 0.00001 OrElse Abs(girderBottomHeight - objElem.upHeight) < 0.00001) Then
                                    If (eleName = ConstClass.strPoleBW OrElse eleName = ConstClass.strPoleKQBW OrElse eleName = ConstClass.stFamilyCpt) Then
                                        poleArea += (objElem.obj.CalcArea)
                                    ElseIf (eleName = ConstClass.strWalls2 OrElse eleName = ConstClass.startWall2) Then
                                        wallArea += (objElem.obj.CalcArea)
                                    ElseIf eleName = ConstClass.strWalls6 Then
                                        yzlArea += (objElem.obj.CalcArea)
                                    ElseIf eleName = ConstClass.strWalls7 OrElse eleName = ConstClass.strWalls10 Then
                                        yzqarea += objElem.obj.CalcArea
                                    ElseIf eleName = ConstClass.strWalls9 Then
                                        yzneqArea += objElem.obj.CalcArea
                                    ElseIf eleName = ConstClass.strWalls5 Then
                                        yzbArea += objElem.obj.CalcArea
                                    ElseIf eleName = ConstClass.strWalls8 Then
                                        yzzArea += objElem.obj.CalcArea
                                    End If
                                    ' Ids are recorded once only, as in the side passes.
                                    If Not col3DCheckId.Contains(objElem.id.ToString) Then
                                        col3DCheckId.Add(objElem.id, objElem.id.ToString)
                                    End If
                                End If
                            End If
                            ' isAddTop applies the same test at the girder top. AndAlso binds
                            ' tighter than OrElse, so the condition reads as inside OrElse at an
                            ' end. With both flags set, a member spanning the whole girder adds
                            ' its footprint area twice, once per face. Example: a member at 0–6000
                            ' around a girder at 3000–3600.
                            If isAddTop Then
                                If objElem.downHeight < girderTopHeight AndAlso objElem.upHeight > girderTopHeight OrElse (Abs(girderTopHeight - objElem.downHeight) < 0.00001 OrElse Abs(girderTopHeight - objElem.upHeight) < 0.00001) Then
                                    If (eleName = ConstClass.strPoleBW OrElse eleName = ConstClass.strPoleKQBW OrElse eleName = ConstClass.stFamilyCpt) Then
                                        poleArea += (objElem.obj.CalcArea)
                                    ElseIf (eleName = ConstClass.strWalls2 OrElse eleName = ConstClass.startWall2) Then
                                        wallArea += (objElem.obj.CalcArea)
                                    ElseIf eleName = ConstClass.strWalls6 Then
                                        yzlArea += (objElem.obj.CalcArea)
                                    ElseIf eleName = ConstClass.strWalls7 OrElse eleName = ConstClass.strWalls10 Then
                                        yzqarea += objElem.obj.CalcArea
                                    ElseIf eleName = ConstClass.strWalls9 Then
                                        yzneqArea += objElem.obj.CalcArea
                                    ElseIf eleName = ConstClass.strWalls5 Then
                                        yzbArea += objElem.obj.CalcArea
                                    ElseIf eleName = ConstClass.strWalls8 Then
                                        yzzArea += objElem.obj.CalcArea
                                    End If
                                    ' The id is recorded once only, even when both faces count the
                                    ' same member.
                                    If Not col3DCheckId.Contains(objElem.id.ToString) Then
                                        col3DCheckId.Add(objElem.id, objElem.id.ToString)
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Sub
#End Region
End Class
