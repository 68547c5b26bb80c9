' Gathers Revit geometry helpers: it rewrites wall and roof types to a single structural layer,
' zooms the active view onto an element or point, raises curves, and collects rooms, walls, wall
' faces and family dimensions. Rooms are found by iterating a RoomFilter collector and keeping
' only entries that pass name, level and area tests. GetOutWallCurves sends wall and model-line
' location curves to the CAD library in millimetres, with each element id times ten stored as the
' block type. It then rebuilds the resulting closed boundary as Revit curves in feet, tagged with
' the host element id. Routines that change the document need an open transaction; DeleteElement
' can open its own.
Imports Autodesk.Revit.DB
Imports GraphicsMathLib
Imports CadLib
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure
Imports RevitLibIxreVik.RevitVersionClass
Imports RevitCXConversionLib
Imports GraphicsMathLib.PolyLineClass
Imports System.IO

Partial Public Class GeometryClass
    Public Shared Sub ChangeWallTypeWidth(ByVal type As WallType, ByVal width As Double)
        ' The type's existing layers are all discarded and replaced by one Structure layer whose
        ' width is the given value in internal units. When the type has no compound structure,
        ' nothing is changed. The change goes through SetCompoundStructure, so the caller must
        ' have a transaction open.
        Dim cs As CompoundStructure = type.GetCompoundStructure()
        Dim list As List(Of CompoundStructureLayer) = New List(Of CompoundStructureLayer)()
        Dim csly As CompoundStructureLayer = New CompoundStructureLayer()
        csly.Width = width
        csly.Function = MaterialFunctionAssignment.Structure
        list.Add(csly)
        If cs Is Nothing Then
            Return
        End If
        cs.SetLayers(list)
        ' Index 0 is the only layer in the new list, so it is marked as the structural one.
        cs.StructuralMaterialIndex = 0
        type.SetCompoundStructure(cs)
    End Sub

    ''' <summary>
    ''' 更改屋顶类型的厚度
    ''' </summary>
    ''' <param name="type"></param>
    ''' <param name="width"></param>
    Public Shared Sub ChangeRoofTypeWidth(ByVal type As RoofType, ByVal width As Double)
        ' Same steps as ChangeWallTypeWidth, applied to a roof type: every layer becomes one
        ' Structure layer of the given width, and nothing happens when the type has no compound
        ' structure.
        Dim cs As CompoundStructure = type.GetCompoundStructure()
        Dim list As List(Of CompoundStructureLayer) = New List(Of CompoundStructureLayer)()
        Dim csly As CompoundStructureLayer = New CompoundStructureLayer()
        csly.Width = width
        csly.Function = MaterialFunctionAssignment.Structure
        list.Add(csly)
        If cs Is Nothing Then
            Return
        End If
        cs.SetLayers(list)
        cs.StructuralMaterialIndex = 0
        type.SetCompoundStructure(cs)
    End Sub

    ''' <summary>
    ''' 将view中心设置为Element的中心,视图定位出错
    ''' </summary>
    ''' <param name="uiDoc"></param>
    ''' <param name="elem"></param>
    ''' <param name="Range"></param>
    Public Shared Sub CenterInView(ByVal uiDoc As UIDocument, ByVal elem As Element, Optional ByVal Range As Double = 5)
        ' The element is selected before any checks, so it stays selected even if one of the early
        ' exits below is taken.
        Call RevitLibIxreVik.RevitVersionClass.SetSelectElemId(uiDoc, elem.Id)
        Dim doc = uiDoc.Document
        Dim views = uiDoc.GetOpenUIViews
        If views Is Nothing OrElse views.Count = 0 Then
            Exit Sub
        End If
        ' Range is in internal units and is added on every axis. The default of 5 grows the
        ' element's box by 5 in each direction.
        Dim pOff As New XYZ(Range, Range, Range)
        ' Only the UI view that shows the document's active view is used. If it is not among the
        ' open views, the method returns without zooming.
        Dim bws As UIView = views.FirstOrDefault(Function(v) v.ViewId.Equals(doc.ActiveView.Id))
        If bws Is Nothing Then
            Exit Sub
        End If
        ' The box is taken relative to the active view. An element with no extent there gives
        ' Nothing, which ends the method.
        Dim box As BoundingBoxXYZ = elem.BoundingBox(doc.ActiveView)
        If box Is Nothing Then
            Exit Sub
        End If
        box.Min = box.Min - pOff
        box.Max = box.Max + pOff
        bws.ZoomAndCenterRectangle(box.Min, box.Max)
    End Sub
    ''' <summary>
    ''' 将view中心设置为Element的中心,视图定位出错
    ''' </summary>
    ''' <param name="uiDoc"></param>
    ''' <param name="pt"></param>
    ''' <param name="Range"></param>
    Public Shared Sub CenterInView(ByVal uiDoc As UIDocument, ByVal pt As XYZ, Optional ByVal Range As Double = 5)

        Dim doc = uiDoc.Document
        ' Unlike the element overload, First requires the active view to be among the open UI
        ' views; there is no fallback exit here.
        Dim bws As UIView = uiDoc.GetOpenUIViews().First(Function(v) v.ViewId.Equals(doc.ActiveView.Id))
        Dim pOff As New XYZ(Range, Range, Range)

        ' The box is a cube of side 2*Range centred on pt; Range 5 gives a 10 by 10 by 10 box.
        ' It is shown in the active UI view.
        Dim box As BoundingBoxXYZ = New BoundingBoxXYZ
        box.Min = pt - pOff
        box.Max = pt + pOff

        bws.ZoomAndCenterRectangle(box.Min, box.Max)
    End Sub
    ''' <summary>
    ''' 将曲线沿z轴向上移动height
    ''' </summary>
    ''' <param name="CurveArr"></param>
    ''' <param name="height"></param>
    ''' <returns></returns>
    Public Shared Function CurveZ_Up(ByVal CurveArr As CurveArray, ByVal height As Double) As CurveArray
        ' A new array is built and returned, and the input array is left as it was.
        Dim CurveArray_1 As CurveArray = New CurveArray()
        For i As Integer = 0 To CurveArr.Size - 1
            ' Each curve is translated up by height, so an arc keeps its shape. For example,
            ' (0,0,0)-(10,0,0) raised by 3 gives (0,0,3)-(10,0,3).
            CurveArray_1.Append(CurveArr.Item(i).CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, height))))
        Next
        Return CurveArray_1
    End Function

    Public Shared Function GetRoomsForName(ByVal doc As Document, ByVal name As String) As List(Of Architecture.Room)
        Dim rooms As List(Of Architecture.Room) = New List(Of Architecture.Room)()
        Dim roomFilter As RoomFilter = New RoomFilter()
        ' Every room in the document is visited, whether or not it is placed; the tests below do
        ' the narrowing.
        Dim collector As FilteredElementCollector = (New FilteredElementCollector(doc)).WherePasses(roomFilter)
        Dim interator As FilteredElementIterator = collector.GetElementIterator()
        interator.Reset()

        While interator.MoveNext()
            Dim obj = interator.Current
            Dim room As Room = TryCast(obj, Room)
            ' The match is on the parameter named 名称, found through GetElemParameter, and the
            ' comparison is exact and case sensitive.
            Dim roomName As String = GetElemParameter(room, "名称").AsString()
            ' Requiring an area above 0.0001 drops rooms with zero area, such as unplaced or
            ' unenclosed rooms.
            If Not room Is Nothing AndAlso roomName = name AndAlso room.Area > 0.0001 Then
                rooms.Add(room)
            End If
        End While

        Return rooms
    End Function
    Public Shared Function GetRooms(ByVal doc As Document) As List(Of Architecture.Room)
        Dim rooms As List(Of Architecture.Room) = New List(Of Architecture.Room)()
        Dim roomFilter As RoomFilter = New RoomFilter()
        Dim collector As FilteredElementCollector = (New FilteredElementCollector(doc)).WherePasses(roomFilter)
        Dim interator As FilteredElementIterator = collector.GetElementIterator()
        interator.Reset()

        While interator.MoveNext()
            Dim obj = interator.Current
            Dim room As Room = TryCast(obj, Room)

            ' This is the same area threshold as GetRoomsForName, with no name test, so every
            ' placed and enclosed room in the document is returned.
            If Not room Is Nothing AndAlso room.Area > 0.0001 Then
                rooms.Add(room)
            End If
        End While

        Return rooms
    End Function

    Public Shared Function GetRoomsByName(doc As Document, roomName As String) As List(Of ElementId)
        Dim result As List(Of ElementId) = New List(Of ElementId)()
        Dim filter As RoomFilter = New RoomFilter()
        Dim collector As FilteredElementCollector = (New FilteredElementCollector(doc)).WherePasses(filter)
        Dim iter As FilteredElementIterator = collector.GetElementIterator()
        iter.Reset()

        While iter.MoveNext()
            Dim room As Room = TryCast(iter.Current, Room)

            ' The built-in ROOM_NAME parameter is compared exactly. There is no area test, so
            ' unplaced rooms with that name also have their ids returned.
            If room.Parameter(BuiltInParameter.ROOM_NAME).AsString() = roomName Then
                result.Add(room.Id)
            End If
        End While

        Return result
    End Function

    ''' <summary>
    ''' 获取给定标高上的所有房间
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="level"></param>
    ''' <returns></returns>
    Public Shared Function GetRooms(ByVal doc As Document, ByVal level As Level) As List(Of Architecture.Room)
        Dim rooms As List(Of Architecture.Room) = New List(Of Architecture.Room)()
        Dim levelFilter = New ElementLevelFilter(level.Id)
        Dim roomFilter As RoomFilter = New RoomFilter()
        ' The level and room filters are combined, so the collector only yields room elements
        ' whose level is the given level.
        Dim andFilter As LogicalAndFilter = New LogicalAndFilter(levelFilter, roomFilter)
        Dim collector As FilteredElementCollector = (New FilteredElementCollector(doc)).WherePasses(andFilter)
        Dim interator As FilteredElementIterator = collector.GetElementIterator()
        interator.Reset()

        While interator.MoveNext()
            Dim obj = interator.Current

            ' An exact type comparison is used, so only objects whose runtime type is Room itself
            ' pass.
            If obj.GetType() = GetType(Architecture.Room) Then
                Dim room As Room = TryCast(obj, Room)
                ' Rooms whose area equals zero within GeometryMath tolerance are skipped, since
                ' they are unplaced or unenclosed.
                If GeometryMath.double_equals(room.Area, 0.0) Then
                    Continue While
                End If
                rooms.Add(room)
            End If
        End While

        Return rooms
    End Function
    ''' <summary>
    ''' 删除图元
    ''' </summary>
    ''' <param name="Id"></param>
    Public Shared Sub DeleteElement(doc As Document, ByVal Id As ElementId, Optional ByVal bInStart As Boolean = False)
        Dim transDel As Transaction = New Transaction(doc, "Delete")
        ' When bInStart is True, the caller already owns a transaction. This local one is then
        ' never started, so HasStarted stays False and it is neither committed nor rolled back.
        If Not bInStart Then transDel.Start()
        Dim elem = doc.GetElement(Id)
        If elem Is Nothing = False Then
            Try
                ' An exception from Delete is caught and ignored, and the Finally block still
                ' commits the transaction.
                doc.Delete(Id)
            Catch ex As Exception
            Finally
                If transDel.HasStarted Then
                    transDel.Commit()
                End If
            End Try
        ElseIf transDel.HasStarted Then
            ' If the id resolves to no element, a transaction this method started is rolled back,
            ' leaving the document unchanged.
            transDel.RollBack()
        End If
    End Sub
    Public Shared Sub DeleteElement(doc As Document, ByVal Id As Integer, Optional ByVal bInStart As Boolean = False)
        ' -1 is treated as "no element" and returns before any transaction is created.
        If Id = -1 Then Exit Sub
        Dim transDel As Transaction = New Transaction(doc, "Delete")
        If Not bInStart Then transDel.Start()
        Try
            doc.Delete(New ElementId(Id))
        Catch ex As Exception
            ' On failure a message box is shown, and the transaction is still committed in
            ' Finally.
            MsgBox("无法删除最后一个类型实例", , "提示")
        Finally
            If transDel.HasStarted Then
                transDel.Commit()
            End If
        End Try
    End Sub

    Public Shared Function GetIntersectWalls(ByVal wall As Wall, ByVal walls As List(Of Wall)) As List(Of Wall)
        Dim tWallCurve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall)
        Dim tws As New List(Of Wall)
        For Each w In walls
            ' The wall itself is skipped by id, so the given list may include it.
            If wall.Id = w.Id Then
                Continue For
            End If
            Dim tCurve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(w)
            Dim res = tWallCurve.Intersect(tCurve)
            ' Overlap means the two location curves cross at points, and Subset means one lies
            ' along the other. Curves that are disjoint, equal or a superset are not counted.
            If res = SetComparisonResult.Subset OrElse res = SetComparisonResult.Overlap Then
                tws.Add(w)
            End If
        Next
        Return tws
    End Function
    Private Shared Function CutWallLocation(ByVal wall As Wall, ByVal otherWalls As List(Of Wall)) As List(Of Curve)
        Dim curves As New List(Of Curve)
        Dim tWallCurve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall)
        Dim p1 = tWallCurve.GetEndPoint(0)
        Dim p2 = tWallCurve.GetEndPoint(1)

        Dim ips As New List(Of XYZ)

        Dim tws = GetIntersectWalls(wall, otherWalls)
        For Each w In tws
            Dim tCurve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(w)
            Dim tcurves As New List(Of Curve)
            Dim tcurves2 As New List(Of Curve)

            Dim iar As IntersectionResultArray = Nothing
            ' The intersection points with every crossing wall are gathered. A wall gives one
            ' point, or two when exactly two are reported; other counts add nothing.
            Dim res = tWallCurve.Intersect(tCurve, iar)
            If Not iar Is Nothing AndAlso iar.Size = 2 Then
                Dim ip1 = iar(0).XYZPoint
                ips.Add(ip1)
                Dim ip2 = iar(1).XYZPoint
                ips.Add(ip2)
            ElseIf Not iar Is Nothing AndAlso iar.Size = 1 Then
                Dim ip1 = iar(0).XYZPoint()
                ips.Add(ip1)
            End If

        Next
        Dim uips As New List(Of XYZ)
        Dim tcount As Integer = 0
        ' Points are ordered by descending distance from p1, and a point is dropped if its
        ' distance equals one already kept. Each new point is inserted before the first kept point
        ' that is closer. For distances 2, 5, 3 this gives [2], then [5, 2], then [5, 3, 2].
        For Each ip In ips
            If tcount = 0 Then
                uips.Add(ip)
                tcount = tcount + 1
                Continue For
            End If
            Dim tlen = p1.DistanceTo(ip)
            Dim tempindex = 0
            Dim isExit = False
            Dim isInsert = False
            For Each ip2 In uips
                Dim temlen = p1.DistanceTo(ip2)
                If GeometryMath.double_equals(temlen, tlen) Then
                    isExit = True
                    Exit For
                End If

                If temlen < tlen Then
                    isInsert = True
                    Exit For
                End If
                tempindex = tempindex + 1
            Next
            If isExit Then
                Continue For
            End If
            If isInsert Then
                uips.Insert(tempindex, ip)
            Else
                uips.Add(ip)
            End If
        Next

        ' Consecutive sorted points become segments, but only when the wall's location is a Line.
        ' Arc walls return an empty list. The wall's own end points are not added, so only the
        ' spans between intersection points are produced.
        For i = 1 To uips.Count - 1
            Dim tp1 = uips(i - 1)
            Dim tp2 = uips(i)
            If tWallCurve.GetType() = GetType(Line) Then
                Dim tl = CreateLine(tp1, tp2)
                If Not tl Is Nothing Then
                    curves.Add(tl)
                End If
            End If
        Next

        Return curves
    End Function
    Public Shared Function GetWallSideFaces(ByVal elem As Element) As Collection
        Dim faces As New Collection
        If TypeOf elem Is Wall Then
            Dim wallelem As Wall = elem
            ' Exterior side faces are added first and interior side faces after them. Any element
            ' that is not a Wall gives an empty Collection.
            Dim refs As List(Of Reference) = HostObjectUtils.GetSideFaces(
                wallelem, ShellLayerType.Exterior)
            If Not refs Is Nothing AndAlso refs.Count > 0 Then
                For Each r In refs
                    ' A reference that does not resolve to a face is skipped.
                    Dim face As Face = wallelem.GetGeometryObjectFromReference(r)
                    If Not face Is Nothing Then
                        faces.Add(face)
                    End If
                Next
            End If

            refs = HostObjectUtils.GetSideFaces(
                wallelem, ShellLayerType.Interior)
            If Not refs Is Nothing AndAlso refs.Count > 0 Then
                For Each r In refs
                    Dim face As Face = wallelem.GetGeometryObjectFromReference(r)
                    If Not face Is Nothing Then
                        faces.Add(face)
                    End If
                Next
            End If
        End If
        Return faces
    End Function
    ''' <summary>
    ''' 获取外轮廓线的内或者外轮廓
    ''' bIn
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="bIn">True为内轮廓，False为外轮廓</param>
    ''' <param name="curveDatas"></param>
    ''' <returns></returns>
    Public Shared Function GetOutWallCurves(ByVal doc As Document, ByVal elemids As IList(Of ElementId), ByVal bIn As Boolean, ByRef curveDatas As List(Of CustomCurveData), ByVal z As Double) As Boolean
        Dim cad As New CadCore
        Dim layer = cad.GetRealFno(1, 99)
        Dim gbd As New GraphicsBlockDataClass

        ' Revit lengths are in feet; multiplying by 304.8 gives the millimetre values passed to
        ' the CAD library. Z is dropped.
        Dim dir = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\Data\Default\"

        For i = 0 To elemids.Count - 1
            Dim elem = doc.GetElement(elemids(i))
            If TypeOf elem Is Wall Then
                Dim twall As Wall = elem

                Dim tcurve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(twall)
                If TypeOf tcurve Is Line Then
                    Dim tp1 As New CadLib.PointDouble(tcurve.GetEndPoint(0).X * 304.8, tcurve.GetEndPoint(0).Y * 304.8)
                    Dim tp2 As New CadLib.PointDouble(tcurve.GetEndPoint(1).X * 304.8, tcurve.GetEndPoint(1).Y * 304.8)
                    ' The element id times ten is stored as the block type so the host can be
                    ' recovered later; id 1234 is stored as 12340. The wall width in millimetres
                    ' is passed as the line width.
                    gbd.DrawLine(tp1, tp2, elemids(i).IntegerValue * 10, twall.Width * 304.8)
                ElseIf TypeOf tcurve Is Arc Then
                    Dim tArc As Arc = tcurve
                    Dim tCenter As New CadLib.PointDouble(tArc.Center.X * 304.8, tArc.Center.Y * 304.8)
                    Dim tsA = 0.0
                    Dim tea = 90.0
                    ' The arc's start and end angles start as 0 and 90, and TransAngle overwrites
                    ' them from tArc.
                    RevitCXConversionLib.TransformGraphy.TransAngle(tArc, tsA, tea)
                    gbd.DrawArc(tCenter, tArc.Radius * 304.8, tsA, tea, elemids(i).IntegerValue * 10, twall.Width * 304.8)
                End If
            ElseIf TypeOf elem Is ModelLine Then

                Dim tml As ModelLine = elem
                Dim tcurve = tml.GeometryCurve
                If TypeOf tcurve Is Line Then
                    Dim tp1 As New CadLib.PointDouble(tcurve.GetEndPoint(0).X * 304.8, tcurve.GetEndPoint(0).Y * 304.8)
                    Dim tp2 As New CadLib.PointDouble(tcurve.GetEndPoint(1).X * 304.8, tcurve.GetEndPoint(1).Y * 304.8)
                    ' Model lines are drawn the same way as walls but with zero width.
                    gbd.DrawLine(tp1, tp2, elemids(i).IntegerValue * 10, 0)
                ElseIf TypeOf tcurve Is Arc Then
                    Dim tArc As Arc = tcurve
                    Dim tCenter As New CadLib.PointDouble(tArc.Center.X * 304.8, tArc.Center.Y * 304.8)
                    Dim tsA = 0.0
                    Dim tea = 90.0
                    RevitCXConversionLib.TransformGraphy.TransAngle(tArc, tsA, tea)
                    gbd.DrawArc(tCenter, tArc.Radius * 304.8, tsA, tea, elemids(i).IntegerValue * 10, 0)
                End If
            End If

        Next

        Dim cc As New CloseClassNew()
        ' The drawn blocks are handed to CloseClassNew, which fills layers and groups with the
        ' closed areas it finds. With no areas, the selection is cleared and the method returns
        ' False, leaving curveDatas unchanged.
        Call cc.SetData(gbd.Tkeylist, gbd.BlockInfoDic)
        Dim layers As Collection() = Nothing
        Dim groups As Collection() = Nothing
        Call cc.GetMaxCloseArea(layers, groups)

        If layers Is Nothing OrElse layers.Length = 0 Then
            cad.ClearSelected(True)
            Return False
        Else
            For ci = 0 To layers.Length - 1
                Dim sourceT As Collection = Nothing
                ' bIn picks the inner or outer contour of each closed area. Items from index 2
                ' onward are read as UserPointNew entries.
                cc.TransformIntOutClose(layers(ci), groups(ci), sourceT, bIn, 0.0)
                For ii = 2 To sourceT.Count
                    Dim tui As UserPointNew = sourceT(ii)
                    Dim ubi = gbd.BlockInfoDic(tui.Tkey)
                    ' Dividing the stored type by ten reverses the encoding above, so 12340 gives
                    ' back element id 1234.
                    Dim elemid = New ElementId(CInt(ubi.type / 10))
                    If CType(sourceT(ii), UserPointNew).Obj.GetType() = GetType(CadLib.PolyLineBlock) Then
                        Dim tpl As CadLib.PolyLineBlock = CType(sourceT(ii), UserPointNew).Obj
                        ' Millimetres are converted back to feet, and the caller's z is used for
                        ' every point. The polyline's first two points are taken as the segment's
                        ' end points.
                        Dim tp1X = tpl.ps(0).X / 304.8
                        Dim tp1Y = tpl.ps(0).Y / 304.8
                        Dim tp2X = tpl.ps(1).X / 304.8
                        Dim tp2Y = tpl.ps(1).Y / 304.8
                        Dim p1 As New XYZ(tp1X, tp1Y, z)
                        Dim p2 As New XYZ(tp2X, tp2Y, z)
                        Dim tl As Line = CreateLine(p1, p2)
                        If Not tl Is Nothing Then
                            Dim tCurveData As New CustomCurveData()
                            tCurveData.Curve = tl
                            tCurveData.HostElemId = elemid
                            ' curveDatas is ByRef and is appended to, never created, so the caller
                            ' must pass a list that is not Nothing.
                            curveDatas.Add(tCurveData)
                        End If

                    ElseIf CType(sourceT(ii), UserPointNew).Obj.GetType() = GetType(CadLib.ArcBlock) Then
                        Dim tArc As CadLib.ArcBlock = CType(sourceT(ii), UserPointNew).Obj
                        ' The block's bounding rectangle is treated as the circle's box. The
                        ' centre is its midpoint and the radius is half its width; XMin 0 and XMax
                        ' 2000 give a radius of 1000 mm, about 3.28 ft.
                        Dim tCenter As New XYZ((tArc.DblMbr.XMax + tArc.DblMbr.XMin) / 2 / 304.8,
                                               (tArc.DblMbr.YMax + tArc.DblMbr.YMin) / 2 / 304.8, z)
                        Dim tRadius = (tArc.DblMbr.XMax - tArc.DblMbr.XMin) / 2 / 304.8
                        ' Each angle is mapped to 360 minus its value, then converted to radians.
                        ' StartAng 0 and EndAng 90 give tStartAngle 2π and tEndAngle 3π/2. The
                        ' mapped end is then passed as the start angle, so 3π/2 comes before 2π.
                        Dim tEndAngle As Double = (360 - tArc.EndAng) / 180.0 * Math.PI
                        Dim tStartAngle As Double = (360 - tArc.StartAng) / 180.0 * Math.PI
                        ' Arcs whose mapped angles differ by less than 0.0001 radians are skipped
                        ' instead of being created.
                        If Math.Abs(tEndAngle - tStartAngle) < 0.0001 Then
                            Continue For
                        End If
                        Dim tc = Arc.Create(tCenter, tRadius, tEndAngle, tStartAngle, XYZ.BasisX, XYZ.BasisY)

                        Dim tCurveData As New CustomCurveData()
                        tCurveData.Curve = tc
                        tCurveData.HostElemId = elemid
                        curveDatas.Add(tCurveData)
                    End If
                Next

            Next

            cc = Nothing

            Call cad.Cancel()
            Return True
        End If
    End Function

    ''' <summary>
    ''' 获取族类型Type中的标记为长度的实例参数，以及参考到该参数的尺寸标注
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="type"></param>
    ''' <returns></returns>
    Public Shared Function GetDimensionData(ByVal doc As Document, ByVal type As FamilySymbol) As Collection
        Dim family As Family = type.Family
        ' The family is opened as a separate family document, which is closed without saving
        ' before the method returns.
        Dim fdoc As Document = doc.EditFamily(family)

        Dim paramNames As New List(Of String)
        For Each p As Parameter In type.Parameters
            ' Only parameters of the symbol whose definition has length units are collected; their
            ' names are used as keys below.
            If IsDefinitionUnitType("UT_Length", p) Then
                paramNames.Add(p.Definition.Name)
            End If
        Next

        Dim result As New Collection
        Dim dimensions = (New FilteredElementCollector(fdoc)).OfClass(GetType(Dimension)).ToElements()
        For Each td As Dimension In dimensions
            ' Dimensions with no DIM_LABEL parameter, or whose label element cannot be found, are
            ' skipped.
            Dim tdlabel = td.Parameter(BuiltInParameter.DIM_LABEL)
            If tdlabel Is Nothing Then
                Continue For
            End If
            Dim telemtype As Element = fdoc.GetElement(tdlabel.AsElementId())
            If telemtype Is Nothing Then
                Continue For
            End If
            Dim tpName = telemtype.Name
            If paramNames.Contains(tpName) Then
                ' The Collection is keyed by parameter name, so only the first dimension found for
                ' each length parameter is kept. Its value is the list of element ids that the
                ' dimension references.
                If result.Contains(tpName) Then
                    Continue For
                Else
                    Dim telemIds As New List(Of ElementId)
                    For Each r As Reference In td.References
                        telemIds.Add(r.ElementId)
                    Next
                    result.Add(telemIds, tpName)
                End If
            End If
        Next

        fdoc.Close(False)
        Return result
    End Function

End Class
