' Collects the pieces of a pole's level line that meet nearby elements (walls, several solid-based
' component groups, and openings or door/window instances), each tagged with a vertical range and
' the element it came from. For each candidate, the element's top and bottom in millimeters are
' passed with the host's range to BaseGraphy.IsCross. If that test passes, the element's plan
' outline is overlaid on lineGraphy through GraphicsMathLib.OverlayClass.GetOverObj1Graphy, and
' each returned piece becomes a LevelLineGraphy. The ByRef list twallLineParam is filled in the
' same pass with pieces from walls whose class name is empty and from all solid-based groups, so
' the caller can reuse them. Prepared entries in poleWallGirderLineParam are appended last with no
' further overlay.
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports System.Collections.ObjectModel
Imports System.Collections.Generic
Imports Microsoft.VisualBasic

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 获取柱立面图线
    ''' </summary>
    ''' <param name="xs">高程系数</param>
    ''' <returns></returns>
    Public Function GetGZZMYCLevelLineGraphyWithWall(ByVal host As Element, ByVal xs As Double, ByVal lineGraphy As CadLib.GraphicsBlock, ByVal hostUpheight As Double, ByVal hostDownheight As Double, ByVal poleWallGirderLineParam As List(Of CptLib.OverObjClass), ByVal colCrossYZZ As Collection, ByVal colCrossYZL As Collection, ByVal colCrossWall As Collection, ByVal colCrossMCD As Collection, ByVal isCalcEdgeOverlay As Boolean, ByRef twallLineParam As List(Of CptLib.OverObjClass), ByVal colCrossYZQ As Collection, ByVal colCrossYZB As Collection) As List(Of LevelLineGraphy)
        Dim lineList As New List(Of LevelLineGraphy)
        ' The list is created here, before any early return, when the caller passes Nothing. This
        ' means the ByRef list handed back to the caller is never Nothing, even when the method
        ' returns at once.
        If twallLineParam Is Nothing Then
            twallLineParam = New List(Of CptLib.OverObjClass)
        End If
        ' When all six collections are Nothing or empty, an empty list is returned. In that case
        ' the entries in poleWallGirderLineParam are not copied, although they are not tested
        ' here.
        If (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) AndAlso (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0) AndAlso (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) AndAlso (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) AndAlso (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) Then
            Return lineList
        End If

        Dim hostGraphy As CadLib.GraphicsBlock = Nothing
        ' hostGraphy is filled by reference. If nothing comes back, the method returns an empty
        ' list, even though hostGraphy is used only in the wall branch for the IsOverGraphy1 test.
        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, host, hostGraphy)
        If hostGraphy Is Nothing Then
            Return lineList
        End If

        ElevationLib.MemoryProperDataClass.GetComponentClassName(host, PubModule.m_doc, "")
        ' className is shared by the wall loop and the opening loop. It is reassigned per element
        ' only after the height test passes, so it can still hold an earlier element's value until
        ' then.
        Dim className As String = String.Empty

        If colCrossWall IsNot Nothing AndAlso colCrossWall.Count <> 0 Then
            For Each wallElem As Element In colCrossWall
                If TypeOf wallElem Is Wall Then
                    Dim scale As Double = 1
                    ' Because scale is fixed at 1, this condition reduces to xs lying within
                    ' 0.0001 of 1. For example, xs = 1.00005 lets walls through, while xs = 1.2
                    ' skips every wall.
                    If Not (Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(scale - 1) < 0.0001) Then
                        Dim upH As Integer = 0
                        Dim downH As Integer = 0
                        If Math.Abs(scale - 1) < 0.0001 Then
                            ' The wall's top and bottom heights are returned by reference into upH
                            ' and downH as whole numbers.
                            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wallElem.Document, wallElem, upH, downH)
                        Else
                            Dim box As BoundingBoxXYZ = wallElem.BoundingBox(CType(PubModule.m_doc.GetElement(wallElem.OwnerViewId), View))
                            ' Revit lengths are in feet, and 304.8 converts them to millimeters.
                            ' For example, Z = 10 ft gives 3048; CInt rounds to the nearest
                            ' integer.
                            upH = CInt(box.Max.Z * 304.8)
                            downH = CInt(box.Min.Z * 304.8)
                        End If
                        Dim crossValue As Integer = 0
                        ' The host heights are Doubles and CInt rounds them half to even, so
                        ' 2500.5 becomes 2500 before the comparison. crossValue is filled by the
                        ' call but is not read afterward.
                        If BaseGraphy.IsCross(CInt(hostUpheight), CInt(hostDownheight), upH, downH, crossValue) Then
                            className = ElevationLib.MemoryProperDataClass.GetComponentClassName(wallElem, PubModule.m_doc, "")
                            ' A wall with no outline from GetWallGraphy contributes nothing.
                            Dim wallGraphy As CadLib.GraphicsBlock = BaseGraphy.GetWallGraphy(wallElem)
                            If wallGraphy IsNot Nothing Then
                                Dim overGraphys As CadLib.GraphicsBlock() = Nothing
                                ' overGraphys starts as Nothing and is tested afterward. When the
                                ' overlay yields no array, the element is passed over.
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, wallGraphy, overGraphys)
                                If overGraphys IsNot Nothing Then
                                    ' When IsOverGraphy1 reports a relation between the host
                                    ' outline and the wall outline, the pieces are filtered by
                                    ' IsOnObjPath. Otherwise every piece is kept, in the loop
                                    ' further down.
                                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(hostGraphy, wallGraphy) Then
                                        For Each overGraphy As CadLib.GraphicsBlock In overGraphys
                                            ' With isCalcEdgeOverlay False, any piece that
                                            ' IsOnObjPath places on the wall outline's path is
                                            ' dropped. With True, such a piece is dropped only
                                            ' when className is empty.
                                            If Not isCalcEdgeOverlay Then
                                                If GraphicsMathLib.OverlayClass.IsOnObjPath(wallGraphy, overGraphy) Then
                                                    Continue For
                                                End If
                                            Else
                                                If (className = "" OrElse className = "") AndAlso GraphicsMathLib.OverlayClass.IsOnObjPath(wallGraphy, overGraphy) Then
                                                    Continue For
                                                End If
                                            End If
                                            Dim lineItem As New LevelLineGraphy
                                            lineItem.lineGraphy = overGraphy
                                            lineItem.upheight = upH
                                            lineItem.downheight = downH
                                            lineItem.elem = wallElem
                                            lineList.Add(lineItem)
                                            ' Only walls whose class name is empty are also
                                            ' recorded in twallLineParam, keyed by the integer
                                            ' value of the Revit element id.
                                            If className = "" OrElse className = "" Then
                                                Dim overObj As New CptLib.OverObjClass
                                                overObj.obj = overGraphy
                                                overObj.upHeight = upH
                                                overObj.downHeight = downH
                                                overObj.id = wallElem.Id.IntegerValue
                                                twallLineParam.Add(overObj)
                                            End If
                                        Next
                                    Else
                                        ' In this branch no path test is made, so every overlay
                                        ' piece is recorded, with the same class-name rule for
                                        ' twallLineParam.
                                        For Each overGraphy As CadLib.GraphicsBlock In overGraphys
                                            Dim lineItem As New LevelLineGraphy
                                            lineItem.lineGraphy = overGraphy
                                            lineItem.upheight = upH
                                            lineItem.downheight = downH
                                            lineItem.elem = wallElem
                                            lineList.Add(lineItem)
                                            If className = "" OrElse className = "" Then
                                                Dim overObj As New CptLib.OverObjClass
                                                overObj.obj = overGraphy
                                                overObj.upHeight = upH
                                                overObj.downHeight = downH
                                                overObj.id = wallElem.Id.IntegerValue
                                                twallLineParam.Add(overObj)
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        If colCrossYZZ IsNot Nothing AndAlso colCrossYZZ.Count <> 0 Then
            For Each yzzElem As Element In colCrossYZZ
                ' The solid for this group comes from GetYZZSolid. An element that yields no solid
                ' is skipped.
                Dim yzzSolid As Solid = GetYZZSolid(yzzElem)
                If yzzSolid IsNot Nothing Then
                    Dim box As BoundingBoxXYZ = yzzSolid.GetBoundingBox()
                    ' Solid.GetBoundingBox gives bounds relative to box.Transform, so the origin's
                    ' Z is added before the foot-to-millimeter conversion. For example, Min.Z =
                    ' -1.5 with origin Z = 11.5 gives 10 ft, which is 3048 mm.
                    Dim upH As Integer = CInt((box.Max.Z + box.Transform.Origin.Z) * 304.8)
                    Dim downH As Integer = CInt((box.Min.Z + box.Transform.Origin.Z) * 304.8)
                    Dim crossValue As Integer = 0
                    If BaseGraphy.IsCross(CInt(hostUpheight), CInt(hostDownheight), upH, downH, crossValue) Then
                        ' The solid's lowest bottom face, as a 2D outline, is what gets overlaid
                        ' on the level line.
                        Dim bottomFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzzSolid)
                        If bottomFace IsNot Nothing Then
                            Dim overGraphys As CadLib.GraphicsBlock() = Nothing
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, bottomFace, overGraphys)
                            If overGraphys IsNot Nothing Then
                                For Each overGraphy As CadLib.GraphicsBlock In overGraphys
                                    Dim lineItem As New LevelLineGraphy
                                    lineItem.lineGraphy = overGraphy
                                    lineItem.upheight = upH
                                    lineItem.downheight = downH
                                    lineItem.elem = yzzElem
                                    lineList.Add(lineItem)
                                    ' Unlike walls, every piece from this group also goes into
                                    ' twallLineParam, with no class-name condition.
                                    Dim overObj As New CptLib.OverObjClass
                                    overObj.obj = overGraphy
                                    overObj.upHeight = upH
                                    overObj.downHeight = downH
                                    overObj.id = yzzElem.Id.IntegerValue
                                    twallLineParam.Add(overObj)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' This is the same bounding-box, height-test and bottom-face overlay sequence, applied to
        ' the solids from GetYZBSolid.
        If colCrossYZB IsNot Nothing AndAlso colCrossYZB.Count <> 0 Then
            For Each yzbElem As Element In colCrossYZB
                Dim yzbSolid As Solid = GetYZBSolid(yzbElem)
                If yzbSolid IsNot Nothing Then
                    Dim box As BoundingBoxXYZ = yzbSolid.GetBoundingBox()
                    Dim upH As Integer = CInt((box.Max.Z + box.Transform.Origin.Z) * 304.8)
                    Dim downH As Integer = CInt((box.Min.Z + box.Transform.Origin.Z) * 304.8)
                    Dim crossValue As Integer = 0
                    If BaseGraphy.IsCross(CInt(hostUpheight), CInt(hostDownheight), upH, downH, crossValue) Then
                        Dim bottomFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzbSolid)
                        If bottomFace IsNot Nothing Then
                            Dim overGraphys As CadLib.GraphicsBlock() = Nothing
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, bottomFace, overGraphys)
                            If overGraphys IsNot Nothing Then
                                For Each overGraphy As CadLib.GraphicsBlock In overGraphys
                                    Dim lineItem As New LevelLineGraphy
                                    lineItem.lineGraphy = overGraphy
                                    lineItem.upheight = upH
                                    lineItem.downheight = downH
                                    lineItem.elem = yzbElem
                                    lineList.Add(lineItem)
                                    Dim overObj As New CptLib.OverObjClass
                                    overObj.obj = overGraphy
                                    overObj.upHeight = upH
                                    overObj.downHeight = downH
                                    overObj.id = yzbElem.Id.IntegerValue
                                    twallLineParam.Add(overObj)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' This is the first of two passes over colCrossYZQ, this one using the solid from
        ' GetYZQSolid.
        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count <> 0 Then
            For Each yzqElem As Element In colCrossYZQ
                Dim yzqSolid As Solid = GetYZQSolid(yzqElem)
                If yzqSolid IsNot Nothing Then
                    Dim box As BoundingBoxXYZ = yzqSolid.GetBoundingBox()
                    Dim upH As Integer = CInt((box.Max.Z + box.Transform.Origin.Z) * 304.8)
                    Dim downH As Integer = CInt((box.Min.Z + box.Transform.Origin.Z) * 304.8)
                    Dim crossValue As Integer = 0
                    If BaseGraphy.IsCross(CInt(hostUpheight), CInt(hostDownheight), upH, downH, crossValue) Then
                        Dim bottomFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzqSolid)
                        If bottomFace IsNot Nothing Then
                            Dim overGraphys As CadLib.GraphicsBlock() = Nothing
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, bottomFace, overGraphys)
                            If overGraphys IsNot Nothing Then
                                For Each overGraphy As CadLib.GraphicsBlock In overGraphys
                                    Dim lineItem As New LevelLineGraphy
                                    lineItem.lineGraphy = overGraphy
                                    lineItem.upheight = upH
                                    lineItem.downheight = downH
                                    lineItem.elem = yzqElem
                                    lineList.Add(lineItem)
                                    Dim overObj As New CptLib.OverObjClass
                                    overObj.obj = overGraphy
                                    overObj.upHeight = upH
                                    overObj.downHeight = downH
                                    overObj.id = yzqElem.Id.IntegerValue
                                    twallLineParam.Add(overObj)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' The second pass walks the same collection with GetYZQBWSolid. One element can therefore
        ' add pieces from two different solids, each carrying its own height range.
        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count <> 0 Then
            For Each yzqElem As Element In colCrossYZQ
                Dim yzqbwSolid As Solid = GetYZQBWSolid(yzqElem)
                If yzqbwSolid IsNot Nothing Then
                    Dim box As BoundingBoxXYZ = yzqbwSolid.GetBoundingBox()
                    Dim upH As Integer = CInt((box.Max.Z + box.Transform.Origin.Z) * 304.8)
                    Dim downH As Integer = CInt((box.Min.Z + box.Transform.Origin.Z) * 304.8)
                    Dim crossValue As Integer = 0
                    If BaseGraphy.IsCross(CInt(hostUpheight), CInt(hostDownheight), upH, downH, crossValue) Then
                        Dim bottomFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzqbwSolid)
                        If bottomFace IsNot Nothing Then
                            Dim overGraphys As CadLib.GraphicsBlock() = Nothing
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, bottomFace, overGraphys)
                            If overGraphys IsNot Nothing Then
                                For Each overGraphy As CadLib.GraphicsBlock In overGraphys
                                    Dim lineItem As New LevelLineGraphy
                                    lineItem.lineGraphy = overGraphy
                                    lineItem.upheight = upH
                                    lineItem.downheight = downH
                                    lineItem.elem = yzqElem
                                    lineList.Add(lineItem)
                                    Dim overObj As New CptLib.OverObjClass
                                    overObj.obj = overGraphy
                                    overObj.upHeight = upH
                                    overObj.downHeight = downH
                                    overObj.id = yzqElem.Id.IntegerValue
                                    twallLineParam.Add(overObj)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' This is the same solid-based sequence for GetYZLSolid. Count > 0 here has the same
        ' effect as the <> 0 tests above.
        If colCrossYZL IsNot Nothing AndAlso colCrossYZL.Count > 0 Then
            For Each yzlElem As Element In colCrossYZL
                Dim yzlSolid As Solid = GetYZLSolid(yzlElem)
                If yzlSolid IsNot Nothing Then
                    Dim box As BoundingBoxXYZ = yzlSolid.GetBoundingBox()
                    Dim upH As Integer = CInt((box.Max.Z + box.Transform.Origin.Z) * 304.8)
                    Dim downH As Integer = CInt((box.Min.Z + box.Transform.Origin.Z) * 304.8)
                    Dim crossValue As Integer = 0
                    If BaseGraphy.IsCross(CInt(hostUpheight), CInt(hostDownheight), upH, downH, crossValue) Then
                        Dim bottomFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzlSolid)
                        If bottomFace IsNot Nothing Then
                            Dim overGraphys As CadLib.GraphicsBlock() = Nothing
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, bottomFace, overGraphys)
                            If overGraphys IsNot Nothing Then
                                For Each overGraphy As CadLib.GraphicsBlock In overGraphys
                                    Dim lineItem As New LevelLineGraphy
                                    lineItem.lineGraphy = overGraphy
                                    lineItem.upheight = upH
                                    lineItem.downheight = downH
                                    lineItem.elem = yzlElem
                                    lineList.Add(lineItem)
                                    Dim overObj As New CptLib.OverObjClass
                                    overObj.obj = overGraphy
                                    overObj.upHeight = upH
                                    overObj.downHeight = downH
                                    overObj.id = yzlElem.Id.IntegerValue
                                    twallLineParam.Add(overObj)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' Door, window and opening elements are outlined from a location line widened through
        ' GetAreaObj, rather than from a solid.
        If colCrossMCD IsNot Nothing AndAlso colCrossMCD.Count <> 0 Then
            For Each mcdElem As Element In colCrossMCD
                Dim wallPly As Integer = 0
                Dim mcdHost As Element = Nothing
                ' The host is taken from FamilyInstance.Host or Opening.Host. Any other element
                ' type leaves mcdHost as Nothing and is skipped entirely.
                If TypeOf mcdElem Is FamilyInstance Then
                    mcdHost = CType(mcdElem, FamilyInstance).Host
                ElseIf TypeOf mcdElem Is Opening Then
                    mcdHost = CType(mcdElem, Opening).Host
                End If
                If mcdHost IsNot Nothing Then
                    ' The host's thickness is rounded to an integer. Half of it is later passed to
                    ' GetAreaObj: 200 gives 100, and 195 gives 97.5, which CInt turns into 98
                    ' (rounding half to even).
                    wallPly = CInt(ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, mcdHost))
                    Dim mcdUpHeight As Double = 0
                    Dim mcdDownHeight As Double = 0
                    ' The opening's heights stay Doubles. They are rounded only for the IsCross
                    ' test, and the unrounded values are stored on the items in the
                    ' single-location branch.
                    ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(PubModule.m_doc, mcdElem, mcdUpHeight, mcdDownHeight)
                    Dim crossValue As Integer = 0
                    If BaseGraphy.IsCross(CInt(hostUpheight), CInt(hostDownheight), CInt(mcdUpHeight), CInt(mcdDownHeight), crossValue) Then
                        className = ElevationLib.MemoryProperDataClass.GetComponentClassName(mcdElem, PubModule.m_doc, "")
                        ' An empty class name takes the multi-location path. ConstructMLCLocation
                        ' returns LevelLineGraphy items, each with its own line and heights, and
                        ' Continue For then skips the single-location code below.
                        If className = "" Then
                            Dim locationList As Collection = BaseGraphy.ConstructMLCLocation(PubModule.m_doc, mcdElem)
                            For Each location As LevelLineGraphy In locationList
                                ' Each location line is widened using half the host thickness, and
                                ' the result is overlaid in place of a solid outline.
                                Dim areaGraphy As CadLib.GraphicsBlock = BaseGraphy.GetAreaObj(location.lineGraphy, CInt(wallPly / 2))
                                If areaGraphy IsNot Nothing Then
                                    Dim overGraphys As CadLib.GraphicsBlock() = Nothing
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, areaGraphy, overGraphys)
                                    If overGraphys IsNot Nothing Then
                                        For Each overGraphy As CadLib.GraphicsBlock In overGraphys
                                            Dim lineItem As New LevelLineGraphy
                                            lineItem.lineGraphy = overGraphy
                                            ' The heights here come from the location item, not
                                            ' from mcdUpHeight or mcdDownHeight.
                                            lineItem.upheight = location.upheight
                                            lineItem.downheight = location.downheight
                                            lineItem.elem = mcdElem
                                            lineList.Add(lineItem)
                                        Next
                                    End If
                                End If
                            Next
                            Continue For
                        End If
                        Dim locationGraphy As CadLib.GraphicsBlock = Nothing
                        ' Openings get their location from ConstructHoleLocation, and every other
                        ' hosted instance gets it from ConstructDoorWindowLocation.
                        If TypeOf mcdElem Is Opening Then
                            locationGraphy = BaseGraphy.ConstructHoleLocation(PubModule.m_doc, mcdElem)
                        Else
                            locationGraphy = BaseGraphy.ConstructDoorWindowLocation(PubModule.m_doc, mcdElem)
                        End If
                        If locationGraphy IsNot Nothing Then
                            Dim areaGraphy As CadLib.GraphicsBlock = BaseGraphy.GetAreaObj(locationGraphy, CInt(wallPly / 2))
                            If areaGraphy IsNot Nothing Then
                                Dim overGraphys As CadLib.GraphicsBlock() = Nothing
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, areaGraphy, overGraphys)
                                If overGraphys IsNot Nothing Then
                                    For Each overGraphy As CadLib.GraphicsBlock In overGraphys
                                        Dim lineItem As New LevelLineGraphy
                                        lineItem.lineGraphy = overGraphy
                                        lineItem.upheight = mcdUpHeight
                                        lineItem.downheight = mcdDownHeight
                                        lineItem.elem = mcdElem
                                        ' Pieces from this group are added only to the returned
                                        ' list, never to twallLineParam.
                                        lineList.Add(lineItem)
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' These entries are appended as they are. They are neither overlaid on lineGraphy nor
        ' height-tested against the host.
        If poleWallGirderLineParam IsNot Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            For Each overObj As CptLib.OverObjClass In poleWallGirderLineParam
                ' Entries that are Nothing or have id 0 are skipped.
                If overObj IsNot Nothing AndAlso overObj.id <> 0 Then
                    Dim lineItem As New LevelLineGraphy
                    lineItem.lineGraphy = overObj.obj
                    lineItem.upheight = overObj.upHeight
                    lineItem.downheight = overObj.downHeight
                    ' Document.GetElement returns Nothing for an id not present in the document,
                    ' so elem can be Nothing on these items.
                    lineItem.elem = PubModule.m_doc.GetElement(New ElementId(overObj.id))
                    lineList.Add(lineItem)
                End If
            Next
        End If

        ' The list order is walls, then the YZZ, YZB, YZQ (two passes) and YZL groups, then
        ' openings, then the entries passed in.
        Return lineList
    End Function

End Class
