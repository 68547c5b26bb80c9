' Builds wall elements of the type in m_TypeId as skirting or dado strips along roof outlines,
' floor outlines or the wall edges of rooms. NewQJForWM, NewQJForFloor and NewWMQJForRoom each let
' the user pick elements and open one transaction. Each then gathers boundary curves and passes
' them to NewWMQJForCurves or NewLDMQJForCurves, which create the walls inside that open
' transaction. Both builders read the strip height from the type's "起卷高度" value in millimetres.
' They make a plain wall for each level curve and a four-edge profile wall for each sloped line.
' On every new wall they turn room bounding off and copy the type's stored entity. All work goes
' through the shared m_activeDoc, m_uidoc and m_app.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports ComponentFunctionLib
Imports Autodesk.Revit.UI.Selection
Imports RevitDevHelper
Imports RevitGeometryLib
Imports RevitLibIxreVik
Imports CadLib
Imports FuncIxreVik
Imports PersonalComponentsLib
Imports Autodesk.Revit.DB.Structure

Partial Public Class Decorate

    ''' <summary>
    ''' Returns only the walls actually created, in curve order. Curves that are sloped but not a
    ''' Line produce nothing. When FloorClassName is empty, a second pass lifts each wall onto the
    ''' highest slab found under its midpoint. The caller must already hold an open transaction on
    ''' m_activeDoc.
    ''' </summary>
    Public Shared Function NewWMQJForCurves(curves As List(Of Autodesk.Revit.DB.Curve), typeId As Autodesk.Revit.DB.ElementId,
                                            minZ As Double, Optional FloorClassName As String = "", Optional floorLevel As Autodesk.Revit.DB.Level = Nothing) As List(Of Autodesk.Revit.DB.Element)
        Dim elems As New List(Of Element)
        Dim wmType As Element = m_activeDoc.GetElement(typeId)
        ' CInt rounds the stored millimetre value to a whole number, and dividing by 304.8 gives
        ' Revit's internal feet. For example, 300 becomes about 0.984 ft.
        Dim climbHigh As Double = CInt(RevitLibIxreVik.RevitDBOClass.GetProperValue(wmType, m_activeDoc, "起卷高度")) / 304.8
        If floorLevel Is Nothing Then
            ' With no level given, the level comes from the active view's level.
            floorLevel = RevitLibIxreVik.RevitFloorClass.GetFloorLevel(m_activeDoc, m_activeDoc.ActiveView.GenLevel)
        End If
        Dim baseOffset As Double = 0
        ' The flat-curve branch below replaces this value with an offset taken from each curve's
        ' own Z.
        If minZ <> 0 Then
            baseOffset = minZ - floorLevel.Elevation
        End If

        For Each curve In curves
            Dim pt1 As XYZ = curve.GetEndPoint(0)
            Dim pt2 As XYZ = curve.GetEndPoint(1)
            ' Endpoints differing in height by more than 0.001 ft count as a slope, so the strip
            ' cannot be a plain rectangle.
            If Math.Abs(pt1.Z - pt2.Z) > 0.001 Then
                '非矩形
                If curve.GetType() = GetType(Autodesk.Revit.DB.Line) Then
                    Dim crvs As New List(Of Autodesk.Revit.DB.Curve)
                    ' The top edge is the base edge raised by climbHigh. For example, with pt1.Z =
                    ' 0, pt2.Z = 1 and climbHigh = 0.984, pt3.Z is 0.984 and pt4.Z is 1.984.
                    Dim pt3 As XYZ = New XYZ(pt1.X, pt1.Y, pt1.Z + climbHigh)
                    Dim pt4 As XYZ = New XYZ(pt2.X, pt2.Y, pt2.Z + climbHigh)
                    Dim cLine1 As Autodesk.Revit.DB.Line = Line.CreateBound(pt2, pt4)
                    Dim cLine2 As Autodesk.Revit.DB.Line = Line.CreateBound(pt4, pt3)
                    Dim cLine3 As Autodesk.Revit.DB.Line = Line.CreateBound(pt3, pt1)
                    ' The order pt1→pt2→pt4→pt3→pt1 makes one closed loop, which the profile wall
                    ' needs.
                    crvs.Add(curve)
                    crvs.Add(cLine1)
                    crvs.Add(cLine2)
                    crvs.Add(cLine3)

                    Dim newWall As Wall = ComponentFunctionLib.GeometryClass.NewNonRectangularWall(m_activeDoc, crvs, typeId, floorLevel.Id, False)
                    If newWall Is Nothing = False Then
                        ' With room bounding off, the strips leave room boundaries and areas
                        ' unchanged.
                        newWall.Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING).Set(0)
                        ' The type's extensible-storage entity is fetched and attached to the new
                        ' wall, so the wall carries the same custom data as its type.
                        Dim enity As Autodesk.Revit.DB.ExtensibleStorage.Entity = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(wmType)
                        RevitLibIxreVik.RevitDBOClass.AddProperty(newWall, enity)
                        elems.Add(newWall)
                    End If
                End If
            Else
                ' Example: a curve at Z = 10.5 ft on a level at 10 ft gives a base offset of 0.5
                ' ft, so the wall sits on the curve itself.
                baseOffset = pt1.Z - floorLevel.Elevation
                ' The wall is climbHigh tall above that offset. The last two arguments flip its
                ' orientation and mark it structural.
                Dim newWall As Wall = Wall.Create(m_activeDoc, curve, typeId, floorLevel.Id, climbHigh, baseOffset, True, True)
                If newWall Is Nothing = False Then
                    newWall.Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING).Set(0)
                    Dim enity As Autodesk.Revit.DB.ExtensibleStorage.Entity = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(wmType)
                    RevitLibIxreVik.RevitDBOClass.AddProperty(newWall, enity)
                    elems.Add(newWall)
                End If
            End If
        Next
        ' The slab-snapping pass runs only when no class name is given.
        If FloorClassName = "" Then
            For Each elem In elems
                ' elems holds only walls created above, so this cast cannot meet another element
                ' type.
                Dim wm As Wall = elem
                Dim curve1 As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(wm)
                Dim pt1 As XYZ = curve1.GetEndPoint(0)
                Dim pt2 As XYZ = curve1.GetEndPoint(1)
                Dim centerPt As XYZ = RevitGeometryLib.GeometryGraphy.GetCenterPtForCurve(curve1)
                Dim sc As Autodesk.Revit.DB.BoundingBoxXYZ = New Autodesk.Revit.DB.BoundingBoxXYZ()
                ' The box spans the wall's location-curve endpoints on all three axes.
                sc.Min = New XYZ(Math.Min(pt1.X, pt2.X), Math.Min(pt1.Y, pt2.Y), Math.Min(pt1.Z, pt2.Z))
                sc.Max = New XYZ(Math.Max(pt1.X, pt2.X), Math.Max(pt1.Y, pt2.Y), Math.Max(pt1.Z, pt2.Z))
                ' The box is widened by 0.03 ft (about 9 mm) in plan to catch floors touching the
                ' wall line. It is stretched 9.8 ft (about 3 m) up and down to reach slabs at some
                ' distance.
                sc.Min -= New XYZ(0.03, 0.03, 9.8)
                sc.Max += New XYZ(0.03, 0.03, 9.8)
                Dim slabs As List(Of Element) = RevitIntersectClass.GetElementByBoxAndCategory(m_activeDoc, BuiltInCategory.OST_Floors, sc)
                If slabs.Count = 0 Then
                    Continue For
                End If
                ' The probe is a vertical line through the curve's midpoint, spanning the full box
                ' height. If it cannot be built, the wall is left as is.
                Dim linea = GeometryClass.CreateLine(New XYZ(centerPt.X, centerPt.Y, sc.Min.Z),
                                                 New XYZ(centerPt.X, centerPt.Y, sc.Max.Z))
                If linea Is Nothing Then
                    Continue For
                End If
                Dim topSlab As Floor = Nothing, topZ As Double = Double.MinValue
                For Each slab In slabs
                    Dim l As Level = m_activeDoc.GetElement(slab.Parameter(BuiltInParameter.LEVEL_PARAM).AsElementId)
                    Dim offset As Double = slab.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble
                    ' Slabs hosted on other levels than floorLevel are ignored, even if they fall
                    ' inside the box.
                    If l.Id <> floorLevel.Id Then
                        Continue For
                    End If

                    ' Only the first solid returned for the slab is tested.
                    Dim solid As Solid = GeometryClass.GetSolidFromInstance(m_activeDoc, slab)(0)
                    Dim curveInts As SolidCurveIntersection = solid.IntersectWithCurve(linea, Nothing)
                    If curveInts.SegmentCount = 0 Then
                        Continue For
                    End If
                    ' For each slab the highest Z where the probe passes through its solid is
                    ' kept, and the slab with the highest such Z is chosen.
                    Dim maxValue As Double = -9999
                    ' Example: segments from 9.5 to 10.0 and from 10.2 to 10.4 give a maxValue of
                    ' 10.4.
                    For Each cvsint In curveInts
                        Dim seg1 As Curve = cvsint
                        Dim seg1pt1 As XYZ = seg1.GetEndPoint(0)
                        Dim seg1pt2 As XYZ = seg1.GetEndPoint(1)
                        maxValue = Math.Max(maxValue, Math.Max(seg1pt1.Z, seg1pt2.Z))
                    Next
                    Dim intc As Curve = curveInts.First
                    ' A strict greater-than keeps the first slab met when two reach the same
                    ' height.
                    If maxValue > topZ Then
                        topSlab = slab
                        topZ = maxValue
                    End If
                Next
                If topSlab Is Nothing Then
                    Continue For
                End If
                ' The offset is measured from the active view's level, not from floorLevel. For
                ' example, with topZ = 10.33 and a view level at 10.0, 0.33 ft is added to the
                ' wall's existing base offset.
                If ComponentFunctionLib.GeometryMath.double_equals(topZ, m_activeDoc.ActiveView.GenLevel.Elevation) = False Then
                    Dim offset As Double = topZ - m_activeDoc.ActiveView.GenLevel.Elevation
                    Dim old As Double = wm.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble()
                    wm.Parameter(BuiltInParameter.WALL_BASE_OFFSET).Set(old + offset)
                    ' Height is set again to climbHigh, so moving the base keeps the strip at the
                    ' same height.
                    wm.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).Set(climbHigh)
                End If
            Next
        End If

        Return elems
    End Function

    ''' <summary>
    ''' Works like NewWMQJForCurves with two differences. Flat walls all use the single offset
    ''' derived from minZ, and there is no slab-snapping pass. It also needs an open transaction
    ''' from the caller.
    ''' </summary>
    Public Shared Function NewLDMQJForCurves(curves As List(Of Autodesk.Revit.DB.Curve), typeId As Autodesk.Revit.DB.ElementId,
                                                          minZ As Double, Optional floorLevel As Autodesk.Revit.DB.Level = Nothing) As List(Of Autodesk.Revit.DB.Element)
        Dim elems As New List(Of Element)
        Dim wmType As Element = m_activeDoc.GetElement(typeId)
        Dim climbHigh As Double = CInt(RevitLibIxreVik.RevitDBOClass.GetProperValue(wmType, m_activeDoc, "起卷高度")) / 304.8
        If floorLevel Is Nothing Then
            floorLevel = RevitLibIxreVik.RevitFloorClass.GetFloorLevel(m_activeDoc, m_activeDoc.ActiveView.GenLevel)
        End If
        Dim baseOffset As Double = 0
        ' A minZ of exactly 0 leaves the offset at 0, so walls sit on the level. Otherwise, for
        ' example, minZ = 12 on a level at 10 gives an offset of 2 ft.
        If minZ <> 0 Then
            baseOffset = minZ - floorLevel.Elevation
        End If

        For Each curve In curves
            Dim pt1 As XYZ = curve.GetEndPoint(0)
            Dim pt2 As XYZ = curve.GetEndPoint(1)
            If Math.Abs(pt1.Z - pt2.Z) > 0.001 Then
                '非矩形
                If curve.GetType() = GetType(Autodesk.Revit.DB.Line) Then
                    Dim crvs As New List(Of Autodesk.Revit.DB.Curve)
                    Dim pt3 As XYZ = New XYZ(pt1.X, pt1.Y, pt1.Z + climbHigh)
                    Dim pt4 As XYZ = New XYZ(pt2.X, pt2.Y, pt2.Z + climbHigh)
                    Dim cLine1 As Autodesk.Revit.DB.Line = Line.CreateBound(pt2, pt4)
                    Dim cLine2 As Autodesk.Revit.DB.Line = Line.CreateBound(pt4, pt3)
                    Dim cLine3 As Autodesk.Revit.DB.Line = Line.CreateBound(pt3, pt1)
                    crvs.Add(curve)
                    crvs.Add(cLine1)
                    crvs.Add(cLine2)
                    crvs.Add(cLine3)

                    Dim newWall As Wall = ComponentFunctionLib.GeometryClass.NewNonRectangularWall(m_activeDoc, crvs, typeId, floorLevel.Id, False)
                    If newWall Is Nothing = False Then
                        newWall.Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING).Set(0)
                        Dim enity As Autodesk.Revit.DB.ExtensibleStorage.Entity = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(wmType)
                        RevitLibIxreVik.RevitDBOClass.AddProperty(newWall, enity)
                        elems.Add(newWall)
                    End If
                End If
            Else
                ' Every flat curve shares the same baseOffset, whatever its own Z is.
                Dim newWall As Wall = Wall.Create(m_activeDoc, curve, typeId, floorLevel.Id, climbHigh, baseOffset, True, True)
                If newWall Is Nothing = False Then
                    newWall.Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING).Set(0)
                    Dim enity As Autodesk.Revit.DB.ExtensibleStorage.Entity = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(wmType)
                    RevitLibIxreVik.RevitDBOClass.AddProperty(newWall, enity)
                    elems.Add(newWall)
                End If
            End If
        Next

        Return elems
    End Function

    ''' <summary>
    ''' 按屋面做墙裙
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function NewQJForWM(Optional FloorClassName As String = "") As List(Of Autodesk.Revit.DB.Element)
        Dim elems As New List(Of Autodesk.Revit.DB.Element)
        Dim roofBorders1 As IList(Of Reference) = Nothing
        Dim roofs As New List(Of Element)
        Try
            ' Cancelling the pick throws, and the method then returns an empty list without
            ' opening a transaction.
            roofBorders1 = m_uidoc.Selection.PickObjects(ObjectType.Element, New RoofSelectFilter, "选择屋面")
        Catch ex As Exception
            Return elems
        End Try
        ' Only roofs whose "构件类型" value equals FloorClassName are kept. With an empty
        ' FloorClassName none are collected, and the method returns an empty list.
        If FloorClassName <> "" Then
            For Each r In roofBorders1
                Dim roof As Element = m_activeDoc.GetElement(r.ElementId)
                Dim dbo As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(roof, m_activeDoc, "构件类型")
                If dbo = FloorClassName Then
                    roofs.Add(roof)
                End If
            Next
        End If

        ' The transaction is committed in Finally on the normal path and the early Return. On an
        ' exception it is rolled back, the error is shown and an empty list is returned.
        Dim t1 As New Transaction(m_activeDoc, "New Decorate")
        Try
            t1.Start()
            If roofs.Count = 0 Then
                Return elems
            End If
            For Each roof In roofs
                Dim curveArrayRet As New CurveArray
                ' The roof's plan outline is read as a CurveArray. A Nothing result skips that
                ' roof.
                Dim floorRet As CurveArray = GeometryClass.GetPmCurveArrFromFloor(m_activeDoc, m_app, roof, curveArrayRet, Nothing, 1, False)
                If floorRet Is Nothing Then
                    Continue For
                End If
                Dim CurvesForWall As New List(Of Curve)
                If floorRet.Size <> 0 Then
                    For i As Integer = 0 To floorRet.Size - 1
                        CurvesForWall.Add(floorRet(i))
                    Next
                End If
                If CurvesForWall Is Nothing = False AndAlso CurvesForWall.Count <> 0 Then
                    Dim lev As Level = m_activeDoc.GetElement(roof.LevelId)
                    ' The roof's own level is used with minZ = 0. Because FloorClassName is
                    ' non-empty here, the builder skips its slab-snapping pass.
                    Dim ret As List(Of Element) = NewWMQJForCurves(CurvesForWall, m_TypeId, 0, FloorClassName, lev)
                    elems.AddRange(ret)
                End If
            Next
        Catch ex As Exception
            If t1.GetStatus() = TransactionStatus.Started Then t1.RollBack()
            elems.Clear()
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示")
        Finally
            If t1.GetStatus() = TransactionStatus.Started Then t1.Commit()
        End Try

        Return elems
    End Function

    ''' <summary>
    ''' 按板做踢脚线
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function NewQJForFloor() As List(Of Autodesk.Revit.DB.Element)
        Dim elems As New List(Of Autodesk.Revit.DB.Element)
        Dim floorBorders1 As IList(Of Reference) = Nothing
        Dim floors As New List(Of Element)
        Try
            ' As above, cancelling the pick returns an empty list before any transaction.
            floorBorders1 = m_uidoc.Selection.PickObjects(ObjectType.Element, New FloorSelectFilter, "选择板")
        Catch ex As Exception
            Return elems
        End Try
        For Each r In floorBorders1
            Dim roof As Element = m_activeDoc.GetElement(r.ElementId)
            ' Picked elements outside the Floors category are dropped, so the cast to Floor below
            ' holds.
            If roof.Category.Id.IntegerValue = BuiltInCategory.OST_Floors Then
                floors.Add(roof)
            End If
        Next
        ' This method commits or rolls back the same way as NewQJForWM.
        Dim t1 As New Transaction(m_activeDoc, "New Decorate")
        Try
            t1.Start()
            If floors.Count = 0 Then
                Return elems
            End If
            For Each fl In floors
                Dim floor As Floor = fl
                Dim curveArrayRet As New CurveArray
                Dim floorRet As CurveArray = GeometryClass.GetPmCurveArrFromFloor(m_activeDoc, m_app, floor, curveArrayRet, Nothing, 1, False)
                If floorRet Is Nothing Then
                    Continue For
                End If
                Dim CurvesForWall As New List(Of Curve)
                If floorRet.Size <> 0 Then
                    For i As Integer = 0 To floorRet.Size - 1
                        CurvesForWall.Add(floorRet(i))
                    Next
                End If
                If CurvesForWall Is Nothing = False AndAlso CurvesForWall.Count <> 0 Then
                    Dim lev As Level = m_activeDoc.GetElement(floor.LevelId)
                    ' The start Z of the first outline curve becomes minZ. For example, an outline
                    ' at Z = 10 ft on a level at 9 ft places the strips at an offset of 1 ft.
                    Dim ret As List(Of Element) = NewLDMQJForCurves(CurvesForWall, m_TypeId, CurvesForWall(0).GetEndPoint(0).Z, lev)
                    elems.AddRange(ret)
                End If
            Next
        Catch ex As Exception
            If t1.GetStatus() = TransactionStatus.Started Then t1.RollBack()
            elems.Clear()
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示")
        Finally
            If t1.GetStatus() = TransactionStatus.Started Then t1.Commit()
        End Try

        Return elems
    End Function

    ''' <summary>
    ''' 按房间做墙裙
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function NewWMQJForRoom(Optional FloorClassName As String = "") As List(Of Autodesk.Revit.DB.Element)
        Dim elems As New List(Of Autodesk.Revit.DB.Element)
        Dim rmBorders1 As IList(Of Reference) = Nothing
        Dim rooms As New List(Of Element)
        Try
            ' Rooms are picked through the active UI document of m_uidoc's application; cancelling
            ' returns an empty list.
            rmBorders1 = m_uidoc.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New RoomSelectFilter, "选择房间")
        Catch ex As Exception
            Return elems
        End Try
        For Each r In rmBorders1
            Dim roof As Element = m_activeDoc.GetElement(r.ElementId)
            ' Only elements in the Rooms category go on, so the cast to Room holds.
            If roof.Category.Id.IntegerValue = BuiltInCategory.OST_Rooms Then
                rooms.Add(roof)
            End If
        Next

        Dim t1 As New Transaction(m_activeDoc, "New Decorate")
        Try
            t1.Start()
            If rooms.Count = 0 Then
                Return elems
            End If
            For Each r In rooms
                Dim room As Architecture.Room = r
                Dim CurvesForWall As New List(Of Curve)

                ' The room's bounding box is taken in its owner view and used only for its plan
                ' extent.
                Dim boundBox As Autodesk.Revit.DB.BoundingBoxXYZ = room.BoundingBox(m_activeDoc.GetElement(room.OwnerViewId))
                ' The vertical range is 1500 mm (about 4.92 ft) below and above the active view's
                ' level elevation.
                Dim boxpt1 As XYZ = New XYZ(boundBox.Min.X, boundBox.Min.Y, m_activeDoc.ActiveView.GenLevel.Elevation - 1500 / 304.8)
                Dim boxpt2 As XYZ = New XYZ(boundBox.Max.X, boundBox.Max.Y, m_activeDoc.ActiveView.GenLevel.Elevation + 1500 / 304.8)

                Dim sc As Autodesk.Revit.DB.BoundingBoxXYZ = New Autodesk.Revit.DB.BoundingBoxXYZ()
                sc.Min = boxpt1
                sc.Max = boxpt2

                ' The search is limited to the element ids in m_AllLastlevelFloorIds.
                Dim floors As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBox(m_activeDoc, sc, m_AllLastlevelFloorIds)
                Dim topValue As Double = Double.MaxValue
                Dim heightOffset As Double = 0
                For Each f In floors
                    Dim floor As Floor = f
                    Dim rmBB As Autodesk.Revit.DB.BoundingBoxXYZ = floor.BoundingBox(m_activeDoc.GetElement(floor.OwnerViewId))
                    ' The lowest top face among the found floors is kept, not the highest.
                    If rmBB.Max.Z < topValue Then
                        topValue = rmBB.Max.Z
                    End If
                Next
                ' With no floors found, heightOffset stays 0, and the builder then takes that to
                ' mean no offset.
                If topValue <> Double.MaxValue Then
                    heightOffset = topValue
                End If
                Dim opt As AreaVolumeSettings = Autodesk.Revit.DB.AreaVolumeSettings.GetAreaVolumeSettings(m_activeDoc)
                Dim bopt As SpatialElementBoundaryOptions = New Autodesk.Revit.DB.SpatialElementBoundaryOptions()
                bopt.StoreFreeBoundaryFaces = True
                ' Boundaries follow the document's room boundary location setting, with free
                ' boundary faces stored.
                bopt.SpatialElementBoundaryLocation = opt.GetSpatialElementBoundaryLocation(SpatialElementType.Room)
                Dim boundary1 As IList(Of IList(Of BoundarySegment)) = room.GetBoundarySegments(bopt)
                If boundary1 Is Nothing OrElse boundary1.Count = 0 Then
                    Continue For
                End If
                Dim seList As List(Of BoundarySegmentEx) = Nothing
                ' If the merged boundary is Nothing, a warning says the room's walls are not
                ' closed and the method returns. Walls built for earlier rooms stay in the list
                ' and are committed in Finally.
                seList = MergeBoundarySegments(boundary1)
                If seList Is Nothing Then
                    MsgBox("房间 墙体未闭合！", MsgBoxStyle.OkOnly, "提示")
                    Return elems
                End If

                For Each segment As BoundarySegmentEx In seList
                    ' Only edges formed by walls get strips; separation lines and other bounding
                    ' elements are skipped.
                    If TypeOf segment.Element Is Autodesk.Revit.DB.Wall Then
                        CurvesForWall.Add(segment.Curve)
                    End If
                Next
                If CurvesForWall.Count = 0 Then
                    Continue For
                End If
                ' No level is passed, so the builder uses the level from the active view. With the
                ' default empty FloorClassName, the slab-snapping pass runs.
                Dim ret As List(Of Element) = NewWMQJForCurves(CurvesForWall, m_TypeId, heightOffset, FloorClassName)
                elems.AddRange(ret)
            Next
        Catch ex As Exception
            If t1.GetStatus() = TransactionStatus.Started Then t1.RollBack()
            elems.Clear()
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示")
        Finally
            If t1.GetStatus() = TransactionStatus.Started Then t1.Commit()
        End Try

        Return elems
    End Function

End Class
