' Lets the user pick faces in Revit and builds decoration elements on them: walls on vertical
' faces, and floors or footprint roofs on other faces, using type ids read through refreshData at
' pick time. Execute repeats a multi-face pick until an exception ends it, and sends each face to
' a builder based on the Z of its normal at UV (0.5, 0.5). The floor and roof builders split the
' face's edge loops into boundaries and holes. They create the elements and shape-edit them in one
' transaction, then cut the holes as openings in a second. The wall builders create profile walls
' and then adjust location lines. GetFaceByReference and GetClosestLevel supply the face and the
' fallback level to all of them.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik
Imports RevitLibIxreVik.RevitVersionClass
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports ComponentFunctionLib.GeometryClass
Imports GraphicsMathLib
Imports CadLib
Imports RevitGeometryLib.GeometryGraphy
Imports RevitCXConversionLib
Public Class PickFaceEx
    Implements IExternalEventHandler
    Private Shared m_activeDoc As Object
    ''' <summary>
    ''' Snapshot of the current decoration settings, replaced on every non-empty pick batch; PmId is
    ''' the floor or roof type and LmId the wall type, and either may be Nothing, which skips that
    ''' kind of element.
    ''' </summary>
    Public zsdata As DecorateXM.XmBz
    ''' <summary>
    ''' Must be assigned before the event is raised, because Execute invokes it without a null check
    ''' after each non-empty pick.
    ''' </summary>
    Public refreshData As Func(Of DecorateXM.XmBz)

    ''' <summary>
    ''' Reloaded at the start of every Execute and read by NewDecorateWallPickFace, so that method
    ''' depends on Execute having run on the same instance.
    ''' </summary>
    Public m_levels As New List(Of Level)
    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc = app.ActiveUIDocument.Document
        m_levels = RevitFloorClass.GetFloorLevels(doc)
        Dim bStatus As Boolean = False

        ' The loop has no normal exit; each pass is one multi-select pick, and only the Catch
        ' below sets bStatus and returns, for example when the pick is cancelled.
        Do Until bStatus
            Try
                Dim selectface As IList(Of Reference) = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Face)
                If selectface IsNot Nothing AndAlso selectface.Count > 0 Then
                    ' Settings are re-read per batch, so type changes made between picks apply to
                    ' the next batch.
                    zsdata = refreshData.Invoke()
                    Dim pmid As ElementId = zsdata.PmId
                    Dim lmid As ElementId = zsdata.LmId
                    For Each ss As Reference In selectface
                        If ss Is Nothing Then Continue For
                        Dim elem As Element = doc.GetElement(ss.ElementId)
                        Dim p As Face = GetFaceByReference(doc, ss, elem)
                        Dim faceangle As Double = Math.Abs(p.ComputeNormal(New UV(0.5, 0.5)).Z)
                        ' A face counts as vertical when |normal.Z| < 1e-5: a wall face with
                        ' normal (1,0,0) goes to the wall branch, while a slab top (0,0,1) or a
                        ' 30° slope (Z ≈ 0.866) goes to the floor/roof branch.
                        If Math.Abs(p.ComputeNormal(New UV(0.5, 0.5)).Z) < 0.00001 Then
                            If lmid IsNot Nothing Then

                                NewDecorateWallPickFace(ss, p, doc, lmid) '墙面装饰
                            End If
                        Else
                            '地面装饰
                            If pmid IsNot Nothing Then
                                Dim fType As Element = doc.GetElement(pmid)
                                ' The kind of element is chosen by the class of the PmId type, not
                                ' by the picked face: a RoofType makes a footprint roof, anything
                                ' else a floor.
                                If TypeOf fType Is RoofType Then
                                    NewRoofDecorateElemPickFace(ss, doc, pmid)
                                Else
                                    NewFloorDecorateElemPickFace(ss, doc, pmid)
                                End If
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                ' Any exception from the pick or from a builder ends the whole session, not just
                ' the current face.
                bStatus = True
                Return
            End Try

        Loop
    End Sub
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "aaaa1"
    End Function

    ''' <summary>
    ''' Pairs a wall made from a single base curve with that curve, so the wall's location can be
    ''' compared and corrected after the creating transaction commits.
    ''' </summary>
    Public Class WallAndCurve
        Public wall As Element = Nothing
        Public Curve As Curve = Nothing
    End Class


    ''' <summary>
    ''' Re-resolves the face from the reference, ignores vertical faces, and builds one floor per
    ''' boundary piece returned by GetBoardFloorHoleCurveArray, cutting the holes afterwards.
    ''' </summary>
    Private Sub NewFloorDecorateElemPickFace(ByVal selectface As Reference, m_activeDoc As Document, ByVal pmid As ElementId)
        Dim elem As Element = m_activeDoc.GetElement(selectface.ElementId)
        Dim p As Face = GetFaceByReference(m_activeDoc, selectface, elem)
        Dim faceangle As Double = Math.Abs(p.ComputeNormal(New UV(0.5, 0.5)).Z)
        If Math.Abs(p.ComputeNormal(New UV(0.5, 0.5)).Z) < 0.00001 Then
            Return
        End If
        ' ang is 0 for an upward-facing horizontal face and π for a downward one; any other value,
        ' such as about 0.52 for a 30° slope, takes the sloped branch.
        Dim ang As Double = p.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
        Dim dic As New Dictionary(Of Integer, CurveArrArray)
        Dim fType As FloorType = TryCast(m_activeDoc.GetElement(pmid), FloorType)
        Dim lvl As Level = RevitElemParamClass.GetElemLevel(m_activeDoc, elem)
        ' Falls back to the level just below the element's solid when no level is read from the
        ' element.
        If lvl Is Nothing Then
            lvl = GetClosestLevel(m_activeDoc, elem)
        End If

        ' Floors are created and committed here; their holes are kept in dic and cut in a second
        ' transaction on the same object.
        Dim t As Transaction = New Transaction(m_activeDoc, "CreateFloor")
        t.Start()
        Dim curveloopalist As IList(Of CurveLoop) = p.GetEdgesAsCurveLoops()
        Dim bFlag As Boolean = False
        ' Each returned item holds one outer boundary (floor) and the hole loops inside it (hole).
        Dim cl As List(Of FloorHoleCurveArray) = GeometryClass.GetBoardFloorHoleCurveArray(curveloopalist, bFlag)
        For Each fh As FloorHoleCurveArray In cl
            Dim floorArr As CurveArray = fh.floor
            Dim holecurveArrs As CurveArrArray = fh.hole
            Dim newFloor As Floor
            If Not GeometryMath.double_equals(ang, 0) AndAlso Not GeometryMath.double_equals(ang, Math.PI) Then

                Dim tempArr = New CurveArray()

                ' The flattened copy is used as the floor sketch, while the original 3D boundary
                ' in floorArr is kept for the shape edit below.
                tempArr = GeometryMath.CurveArrVerticalToZ(floorArr, 0)

                For i As Integer = 0 To tempArr.Size - 1
                    ' Only exact Line, Arc or HermiteSpline curves are accepted; any other curve
                    ' commits floors already made from earlier pieces and abandons the rest of the
                    ' face.
                    If tempArr(i) Is Nothing OrElse tempArr(i).[GetType]() IsNot GetType(Line) AndAlso tempArr(i).[GetType]() IsNot GetType(Arc) AndAlso tempArr(i).[GetType]() IsNot GetType(HermiteSpline) Then
                        t.Commit()
                        Return
                    End If
                Next
                Try
                    ' Foundation-category types go through NewFoundationSlab with an upward
                    ' normal; other floor types go through the version helper.
                    If fType.Category.Id = Category.GetCategory(m_activeDoc, BuiltInCategory.OST_StructuralFoundation).Id Then
                        newFloor = NewFoundationSlab(m_activeDoc, tempArr, fType, lvl, False, XYZ.BasisZ)
                    Else
                        newFloor = RevitVersionClass.NewFloor(m_activeDoc, tempArr, fType, lvl, False)
                    End If

                    ' Lifts slab vertices to the boundary's real 3D points so the flat sketch
                    ' follows the slope.
                    FloorMatchingToCurveArr(newFloor, floorArr)

                    Dim arrs As New CurveArrArray()
                    For Each loop1 As CurveArray In holecurveArrs
                        ' Empty hole loops are dropped so NewOpening never receives an empty
                        ' array.
                        If loop1.Size > 0 Then
                            arrs.Append(loop1)
                        End If
                    Next
                    ' Keyed by the integer id so the floor can be fetched again after the commit.
                    dic.Add(newFloor.Id.IntegerValue, arrs)
                Catch ex As Exception
                    ' A failure keeps floors from earlier pieces, but their recorded holes are
                    ' never cut because the method returns before the second transaction.
                    t.Commit()
                    Return
                End Try
            Else
                Dim normal As XYZ = p.ComputeNormal(New UV(0.5, 0.5))
                Try
                    If fType.Category.Id = Category.GetCategory(m_activeDoc, BuiltInCategory.OST_StructuralFoundation).Id Then
                        ' Here the face's own normal is passed, so a downward-facing face produces
                        ' a slab with a downward normal.
                        newFloor = NewFoundationSlab(m_activeDoc, floorArr, fType, lvl, False, p.ComputeNormal(New UV(0.5, 0.5)))
                    Else
                        newFloor = RevitVersionClass.NewFloor(m_activeDoc, floorArr, fType, lvl, False)
                    End If
                    ' 获取楼板厚度调整底标高
                    Dim slabTh As Double = floorArr(0).GetEndPoint(0).Z - lvl.Elevation
                    ' Offset = face Z − level elevation + half thickness; with a level at 10 ft, a
                    ' face at 10.5 ft and a 0.4 ft slab, the offset is 0.7 ft, so the slab's
                    ' mid-thickness sits on the face.
                    newFloor.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).Set(slabTh + (newFloor.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble() / 2))

                    Dim arrs As New CurveArrArray()
                    For Each loop1 As CurveArray In holecurveArrs
                        If loop1.Size > 0 Then
                            arrs.Append(loop1)
                        End If
                    Next
                    dic.Add(newFloor.Id.IntegerValue, arrs)
                Catch ex As Exception
                    t.Commit()
                    Return
                End Try
            End If

        Next
        t.Commit()
        ' A committed Transaction can be started again; this second pass only cuts openings.
        t.Start()
        Try
            If dic.Count > 0 Then
                Dim nFloor As Floor = Nothing
                Dim crvarrs As CurveArrArray = Nothing
                For Each p1 In dic
                    nFloor = m_activeDoc.GetElement(New ElementId(p1.Key))
                    crvarrs = p1.Value
                    ' Floors whose boundary had no non-empty holes are skipped.
                    If crvarrs Is Nothing OrElse crvarrs.Size = 0 Then Continue For
                    If Not nFloor Is Nothing Then
                        For Each la As CurveArray In crvarrs
                            ' Each hole loop becomes its own opening; an exception stops the
                            ' remaining openings but the ones already made are kept by the commit
                            ' below.
                            m_activeDoc.Create.NewOpening(nFloor, la, True)
                        Next

                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        t.Commit()
    End Sub

    ''' <summary>
    ''' Roof version of the floor builder: same boundary split, flattening and two-transaction
    ''' opening pass, but it creates FootPrintRoof elements. HermiteSpline edges are rejected here
    ''' and no offset is applied. Both branches shape-edit the roof to the 3D boundary.
    ''' </summary>
    Private Sub NewRoofDecorateElemPickFace(ByVal selectface As Reference, m_activeDoc As Document, ByVal pmid As ElementId)
        Dim elem As Element = m_activeDoc.GetElement(selectface.ElementId)
        Dim p As Face = GetFaceByReference(m_activeDoc, selectface, elem)
        Dim faceangle As Double = Math.Abs(p.ComputeNormal(New UV(0.5, 0.5)).Z)
        If Math.Abs(p.ComputeNormal(New UV(0.5, 0.5)).Z) < 0.00001 Then
            Return
        End If
        Dim ang As Double = p.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
        Dim dic As New Dictionary(Of Integer, CurveArrArray)
        Dim RType As RoofType = TryCast(m_activeDoc.GetElement(pmid), RoofType)
        Dim lvl As Level = RevitElemParamClass.GetElemLevel(m_activeDoc, elem)
        If lvl Is Nothing Then
            lvl = GetClosestLevel(m_activeDoc, elem)
        End If

        Dim t As Transaction = New Transaction(m_activeDoc, "CreateRoof")
        t.Start()
        Dim curveloopalist As IList(Of CurveLoop) = p.GetEdgesAsCurveLoops()
        Dim bFlag As Boolean = False
        Dim cl As List(Of FloorHoleCurveArray) = GeometryClass.GetBoardFloorHoleCurveArray(curveloopalist, bFlag)
        For Each fh As FloorHoleCurveArray In cl
            Dim floorArr As CurveArray = fh.floor
            Dim holecurveArrs As CurveArrArray = fh.hole
            Dim roof As FootPrintRoof
            If Not GeometryMath.double_equals(ang, 0) AndAlso Not GeometryMath.double_equals(ang, Math.PI) Then

                Dim tempArr = New CurveArray()

                tempArr = GeometryMath.CurveArrVerticalToZ(floorArr, 0)

                For i As Integer = 0 To tempArr.Size - 1
                    If tempArr(i) Is Nothing OrElse tempArr(i).[GetType]() IsNot GetType(Line) AndAlso tempArr(i).[GetType]() IsNot GetType(Arc) Then
                        t.Commit()
                        Return
                    End If
                Next
                Try
                    Dim mca As New ModelCurveArray
                    ' mca receives the model curves created for the footprint; they are not used
                    ' afterwards.
                    roof = m_activeDoc.Create.NewFootPrintRoof(tempArr, lvl, RType, mca)
                    RoofMatchingToCurveArr(roof, floorArr)
                    Dim arrs As New CurveArrArray()
                    For Each loop1 As CurveArray In holecurveArrs
                        If loop1.Size > 0 Then
                            arrs.Append(loop1)
                        End If
                    Next
                    dic.Add(roof.Id.IntegerValue, arrs)
                Catch ex As Exception
                    t.Commit()
                    Return
                End Try
            Else
                Dim normal As XYZ = p.ComputeNormal(New UV(0.5, 0.5))
                Try
                    Dim mca2 As New ModelCurveArray
                    roof = m_activeDoc.Create.NewFootPrintRoof(floorArr, lvl, RType, mca2)
                    ' Shape editing runs even for horizontal faces, where it only places vertices
                    ' at the boundary points.
                    RoofMatchingToCurveArr(roof, floorArr)
                    Dim arrs As New CurveArrArray()
                    For Each loop1 As CurveArray In holecurveArrs
                        If loop1.Size > 0 Then
                            arrs.Append(loop1)
                        End If
                    Next
                    dic.Add(roof.Id.IntegerValue, arrs)
                Catch ex As Exception
                    t.Commit()
                    Return
                End Try
            End If
        Next
        t.Commit()
        t.Start()
        Try
            If dic.Count > 0 Then
                Dim nFloor As FootPrintRoof = Nothing
                Dim crvarrs As CurveArrArray = Nothing
                For Each p1 In dic
                    nFloor = m_activeDoc.GetElement(New ElementId(p1.Key))
                    crvarrs = p1.Value
                    If crvarrs Is Nothing OrElse crvarrs.Size = 0 Then Continue For
                    If Not nFloor Is Nothing Then
                        For Each la As CurveArray In crvarrs
                            m_activeDoc.Create.NewOpening(nFloor, la, True)
                        Next

                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        t.Commit()
    End Sub

    ''' <summary>
    ''' Builds one wall per edge loop of the face within a single transaction: non-rectangular loops
    ''' become profile walls, rectangular loops become straight walls on their lowest horizontal
    ''' edge. Location-line corrections and the profile marker are then applied in follow-up
    ''' transactions.
    ''' </summary>
    Public Shared Function NewDecorateElemPickFace(ByVal selectFace As Reference, m_activeDoc As Document, ByVal lmid As ElementId) As Element
        Dim wtype As WallType = TryCast(m_activeDoc.GetElement(lmid), WallType)
        Dim elem As Element = m_activeDoc.GetElement(selectFace.ElementId)
        Dim decoWall As Wall
        Dim wallCurves As New List(Of WallAndCurve)()
        Dim tran2 As New Transaction(m_activeDoc, "CreateWall")
        tran2.Start()
        '带窗户洞口洞口有轮廓，先暂时不在这里区分带孔和不带孔 2021.7.9
        Dim f As Face = GetFaceByReference(m_activeDoc, selectFace, elem)
        Dim hollowedge As List(Of Element) = New List(Of Element)
        For Each list3 As CurveLoop In f.GetEdgesAsCurveLoops()
            If Not list3.IsRectangular(list3.GetPlane()) Then
                Dim walltemp As Wall
                ' NewNonRectangularWall receives the loop's curves as a profile; these walls are
                ' collected in hollowedge for the property pass at the end.
                walltemp = NewNonRectangularWall(m_activeDoc, list3.ToList, lmid, elem.LevelId, False)
                hollowedge.Add(walltemp)
                ' Sets the location line parameter to enum value 0, the wall centerline.
                walltemp.Parameter(BuiltInParameter.WALL_KEY_REF_PARAM).Set(0)
            Else
                Dim depth As Double = Double.MaxValue
                ' Starts height at the first curve's start Z; the loop raises it to the highest
                ' start point of any edge.
                Dim height As Double = list3.ToArray()(0).GetEndPoint(0).Z
                Dim zline As Curve = Nothing
                For Each curve1 As Curve In list3
                    If curve1.GetEndPoint(0).Z > height Then
                        height = curve1.GetEndPoint(0).Z
                    End If
                    ' Non-horizontal edges (end Z differing by more than 1e-4) only contribute to
                    ' height and never become the base line.
                    If Math.Abs(curve1.GetEndPoint(0).Z - curve1.GetEndPoint(1).Z) > 0.0001 Then
                        Continue For
                    ElseIf depth > curve1.GetEndPoint(0).Z Then
                        depth = Math.Min(depth, curve1.GetEndPoint(0).Z)
                        zline = curve1
                    Else
                        If Math.Abs(depth - curve1.GetEndPoint(0).Z) < 0.0001 Then
                            depth = curve1.GetEndPoint(0).Z
                            If zline Is Nothing Then
                                zline = curve1
                            Else

                                zline = GeometryMath.MergeTwoCurve(zline, curve1)
                            End If
                        End If
                    End If
                Next
                Dim thick As Double = height - depth
                Dim tempLevel As Level = m_activeDoc.GetElement(elem.LevelId)
                ' When the host element has no level, the level whose elevation is closest to
                ' depth is chosen; with levels at 0 and 12 ft and depth 10 ft, the 12 ft level
                ' wins and the base offset is −2 ft.
                If tempLevel Is Nothing Then
                    Dim depthtemp As Double = depth
                    Dim levels As List(Of Element) = New FilteredElementCollector(m_activeDoc).OfClass(GetType(Level)).ToElements()
                    Dim lvl As Level = levels(0)
                    Dim low As Double = Math.Abs(lvl.Elevation - depthtemp)
                    For i As Integer = 0 To levels.Count - 1
                        Dim lvl1 As Level = levels(i)
                        If (Math.Abs(lvl1.Elevation - depthtemp) < low) Then
                            low = Math.Abs(lvl1.Elevation - depthtemp)
                            lvl = levels(i)
                        End If
                    Next
                    Dim hei As Double = depthtemp - lvl.Elevation

                    ' Wraps the single loop in an array so the profile overload of Wall.Create can
                    ' be used.
                    For Each curve1 As CurveLoop In New CurveLoop() {list3}
                        decoWall = Wall.Create(m_activeDoc, curve1.ToList, lmid, lvl.Id, True)
                        decoWall.Parameter(BuiltInParameter.WALL_KEY_REF_PARAM).Set(0)
                        decoWall.Parameter(BuiltInParameter.WALL_BASE_OFFSET).Set(hei)
                        ' Id −1 makes the top unconnected, so the following user height (thick)
                        ' sets the wall's height.
                        decoWall.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).Set(New ElementId(-1))
                        decoWall.Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING).Set(0)
                        decoWall.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).Set(thick)
                    Next
                Else
                    Dim wac As New WallAndCurve()
                    Dim h As Double = depth - tempLevel.Elevation
                    ' Uses the single-curve overload: height thick, base offset depth minus level
                    ' elevation, flipped and structural.
                    decoWall = Wall.Create(m_activeDoc, zline, lmid, elem.LevelId, thick, h, True, True)
                    wac.wall = decoWall
                    wac.Curve = zline
                    wallCurves.Add(wac)
                    decoWall.Parameter(BuiltInParameter.WALL_KEY_REF_PARAM).Set(0)

                End If
            End If
        Next
        tran2.Commit()
        ' Compares each wall's location length with its base edge after commit; if they differ,
        ' the edge itself, moved to the location's Z, becomes the new location curve.
        If wallCurves.Count <> 0 Then
            tran2.Start()
            For Each wac In wallCurves
                Dim locCurve As Curve = GetLocationCurve(wac.wall)
                If Not GeometryMath.double_equals(locCurve.Length, wac.Curve.Length) Then
                    Dim l As Curve = CType(wac.wall.Location, LocationCurve).Curve
                    Dim line1 As Curve = GeometryMath.CurveVerticalToZ(wac.Curve, l.GetEndPoint(0).Z)
                    CType(wac.wall.Location, LocationCurve).Curve = line1
                End If
            Next
            tran2.Commit()
        End If
        ' Profile walls get the named yes/no property set to the value shown, in a separate
        ' transaction after they exist.
        If hollowedge.Count > 0 Then
            tran2.Start()
            For Each ele In hollowedge
                RevitDBOClass.SetPropertyValue(ele, "是否为轮廓编辑", "是", m_activeDoc)
            Next
            tran2.Commit()
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds walls for a vertical face through NewWall, which runs its own transactions, so this
    ''' method has to be called outside an open transaction. A cylindrical face gets a single wall
    ''' from its longest edge loop. For other faces, loops are compared in a shared 2D frame to
    ''' decide which get walls.
    ''' </summary>
    Public Function NewDecorateWallPickFace(ByVal selectFace As Reference, ByVal p As Face, m_activeDoc As Document, ByVal lmid As ElementId) As Element
        Dim wtype As WallType = TryCast(m_activeDoc.GetElement(lmid), WallType)
        Dim elem As Element = m_activeDoc.GetElement(selectFace.ElementId)

        ' Level comes from the element's bounding box matched against m_levels loaded in Execute.
        Dim lvl As Level = ComponentFunctionLib.RevitElemParamClass.GetElemLevelWithBox(m_activeDoc, elem, m_levels)
        If TypeOf p Is CylindricalFace Then

            Dim curveloopalist As IList(Of CurveLoop) = p.GetEdgesAsCurveLoops()
            ' On a curved face only the longest loop by exact length is used; any other loops are
            ' ignored.
            Dim maxlengthcurveloop As CurveLoop = curveloopalist.OrderByDescending(Function(l) l.GetExactLength()).FirstOrDefault
            NewWall(m_activeDoc, maxlengthcurveloop, lmid, lvl.Id, False)
        Else
            Dim res As IList(Of CurveLoop) = p.GetEdgesAsCurveLoops()
            If res.Count > 0 Then
                Dim line1 As Line = Nothing
                Dim line2 As Line = Nothing
                Dim pnt1 As XYZ = Nothing
                Dim pnt2 As XYZ = Nothing
                Dim row As XYZ = Nothing
                Dim relaCoor As String = "X"
                Dim curvelast As CurveArray = GetCurveArrayFromCurveloop(res(0))
                ' Derives the 2D frame from the first loop, and every loop is transformed with the
                ' same frame so their areas and containment can be compared.
                TransformGraphy.GetRelativeCoordinate(curvelast, line1, line2, pnt1, pnt2, row, relaCoor)
                Dim geolst As New List(Of KeyValuePair(Of GraphicsBlock, CurveLoop))
                For Each face1 As CurveLoop In res
                    Dim curveArr As CurveArray = GetCurveArrayFromCurveloop(face1)
                    Dim g As GraphicsBlock = TransformGraphy.Transform3DTo2DGraphy(curveArr, line1, line2, pnt1, pnt2, row, relaCoor)
                    Dim newkey As New KeyValuePair(Of GraphicsBlock, CurveLoop)(g, face1)
                    geolst.Add(newkey)
                Next
                ' Sorted by area ascending, so the first entry taken each pass is the smallest
                ' remaining loop.
                Dim listgeolst = geolst.OrderBy(Function(kv) kv.Key.CalcArea()).ToList()
                While True
                    Dim maxpair = listgeolst(0)
                    Dim maxarea = maxpair.Key.CalcArea()
                    listgeolst.RemoveAt(0)
                    If listgeolst.Count = 0 Then
                        ' The last remaining loop, which is the largest, always gets a wall.
                        NewWall(m_activeDoc, maxpair.Value, lmid, lvl.Id, False)
                        Exit While
                    Else
                        For i As Integer = 0 To listgeolst.Count - 1
                            ' A smaller loop gets a wall only if IsFullContain reports no relation
                            ' with any larger remaining loop; the first match skips it.
                            If LayerObjectClass.IsFullContain(listgeolst(i).Key, maxpair.Key) Then
                                Exit For
                            Else
                                If i = listgeolst.Count - 1 Then
                                    NewWall(m_activeDoc, maxpair.Value, lmid, lvl.Id, False)
                                End If
                            End If
                        Next
                    End If
                End While

            End If
        End If
        Return Nothing

    End Function


    Public Shared Function GetCurveListFromLoop(ByVal curveLoop As CurveLoop) As List(Of Curve)
        Dim lst As List(Of Curve) = New List(Of Curve)
        For Each cl As Curve In curveLoop
            lst.Add(cl)
        Next
        Return lst
    End Function
    ''' <summary>
    ''' Keeps the loop's curve order, which the 2D transform calls above receive unchanged.
    ''' </summary>
    Public Shared Function GetCurveArrayFromCurveloop(ByVal curveLoop As CurveLoop) As CurveArray
        Dim curvelst As CurveArray = New CurveArray()
        For Each cl As Curve In curveLoop
            curvelst.Append(cl)
        Next
        Return curvelst
    End Function

    ''' <summary>
    ''' Creates a profile wall from the loop and commits it, then adjusts it in separate
    ''' transactions. A planar non-rectangular loop gets the profile property marker. A planar
    ''' rectangular loop gets its location line reset to the first parallel edge whose length
    ''' differs. Non-planar loops get no follow-up.
    ''' </summary>
    Private Shared Sub NewWall(doc As Document, edgeLoop As CurveLoop, typeId As ElementId, levelId As ElementId, Optional bStructural As Boolean = True)
        Dim curves As List(Of Curve) = New List(Of Curve)
        Using t As New Transaction(doc)
            t.Start("新建墙装饰")
            For Each cur As Curve In edgeLoop
                curves.Add(cur)
            Next
            Dim decoWall = NewNonRectangularWall(doc, curves, typeId, levelId, False)
            decoWall.Parameter(BuiltInParameter.WALL_KEY_REF_PARAM).Set(0)
            t.Commit()
            If edgeLoop.HasPlane() AndAlso Not edgeLoop.IsRectangular(edgeLoop.GetPlane()) Then
                t.Start("修改属性")
                RevitDBOClass.SetPropertyValue(decoWall, "是否为轮廓编辑", "是", doc)
                t.Commit()

            Else
                Dim wc As Curve
                If edgeLoop.HasPlane() Then
                    wc = CType(decoWall.Location, LocationCurve).Curve
                    For Each gc As Curve In edgeLoop
                        If GeometryMath.IsParallelLine(wc, gc) Then
                            If Math.Abs(wc.Length - gc.Length) > 0.0001 Then
                                ' Projects the edge's ends onto the current location curve; with a
                                ' 10 ft location and a parallel 8 ft edge, the new location
                                ' becomes the 8 ft span on the same line.
                                Dim p1 As XYZ = wc.Project(gc.GetEndPoint(0)).XYZPoint
                                Dim p2 As XYZ = wc.Project(gc.GetEndPoint(1)).XYZPoint
                                Dim newLine As Line = Line.CreateBound(p1, p2)
                                t.Start("修改定位线")
                                CType(decoWall.Location, LocationCurve).Curve = newLine
                                t.Commit()
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If

        End Using
    End Sub

    ''' <summary>
    ''' Finds the Face of elem whose reference has the same stable representation as the picked
    ''' reference, searching every face of every solid from GetSolids; Nothing is returned when no
    ''' face matches.
    ''' </summary>
    Public Shared Function GetFaceByReference(doc As Document, ref As Reference, elem As Element) As Face
        Dim elemType As String = ref.ConvertToStableRepresentation(doc)
        If elemType Is Nothing OrElse elemType.Length = 0 Then Return Nothing
        Dim lstSolids As Solid() = GetSolids(elem)
        If lstSolids Is Nothing Then Return Nothing
        Dim faceRt As Face = Nothing
        For Each s As Solid In lstSolids
            For Each f As Face In s.Faces
                If TypeOf elem Is FamilyInstance AndAlso elemType.Contains("INSTANCE") Then
                    ' For instance references, the compared text is the last piece after splitting
                    ' on 'I', minus everything up to its first colon; for a string ending
                    ' INSTANCE:X:7:SURFACE the piece is NSTANCE:X:7:SURFACE and X:7:SURFACE is
                    ' compared.
                    Dim strArr As String() = elemType.Split("I"c)
                    Dim tempStr As String = strArr(strArr.Length - 1)
                    If f.Reference Is Nothing Then Continue For
                    If f.Reference.ConvertToStableRepresentation(doc) =
                            tempStr.Substring(tempStr.IndexOf(":") + 1, tempStr.Length - tempStr.IndexOf(":") - 1) Then
                        faceRt = f
                        ' Only leaves the face loop of the current solid, so a match in a later
                        ' solid overwrites faceRt.
                        Exit For
                    End If
                Else
                    If f.Reference Is Nothing Then Continue For
                    If f.Reference.ConvertToStableRepresentation(doc) = elemType Then
                        faceRt = f
                        Exit For
                    End If
                End If
            Next
        Next
        Return faceRt
    End Function
    ''' <summary>
    ''' Regenerates first so the slab shape editor sees the new floor. Then one vertex is drawn per
    ''' boundary curve, at its start point raised by half the floor thickness; the vertex's position
    ''' is drawn a second time.
    ''' </summary>
    Public Shared Sub FloorMatchingToCurveArr(tpFloor As Autodesk.Revit.DB.Floor, CurveArr As Autodesk.Revit.DB.CurveArray)
        tpFloor.Document.Regenerate()

        For Each bc As Autodesk.Revit.DB.Curve In CurveArr
            Dim pnt As SlabShapeVertex = tpFloor.SlabShapeEditor.DrawPoint(bc.GetEndPoint(0) + New XYZ(0, 0, tpFloor.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble() / 2))

            tpFloor.SlabShapeEditor.DrawPoint(pnt.Position)
        Next
    End Sub
    ''' <summary>
    ''' Roof counterpart of FloorMatchingToCurveArr, using the roof thickness parameter.
    ''' </summary>
    Public Shared Sub RoofMatchingToCurveArr(tpRoof As Autodesk.Revit.DB.RoofBase, CurveArr As Autodesk.Revit.DB.CurveArray)
        tpRoof.Document.Regenerate()

        For Each bc As Autodesk.Revit.DB.Curve In CurveArr
            ' Here the points are raised by half the roof thickness.
            Dim pnt As SlabShapeVertex = tpRoof.SlabShapeEditor.DrawPoint(bc.GetEndPoint(0) + New XYZ(0, 0, tpRoof.Parameter(BuiltInParameter.ROOF_ATTR_THICKNESS_PARAM).AsDouble() / 2))

            tpRoof.SlabShapeEditor.DrawPoint(pnt.Position)
        Next
    End Sub
    ''' <summary>
    ''' Uses the centroid Z of the first solid with positive surface area and returns the highest
    ''' level strictly below it; with levels at 0, 10 and 20 ft and a centroid at 15 ft, the 10 ft
    ''' level is returned.
    ''' </summary>
    Public Shared Function GetClosestLevel(doc As Document, elem As Element) As Level

        Dim height As Double
        Dim solids As Solid() = GetSolids(elem)
        Dim firstsolid As Solid = solids.FirstOrDefault(Function(s) s.SurfaceArea > 0)
        height = firstsolid.ComputeCentroid().Z
        Dim downLevels As IEnumerable(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Level)).Where(Function(l) height - CType(l, Level).Elevation > 0)
        Dim lvl As Element = downLevels.OrderByDescending(Function(d) CType(d, Level).Elevation).FirstOrDefault()
        ' When no level lies below, for example a centroid at −5 ft, the level nearest by absolute
        ' distance is used instead, here the 0 ft level.
        If lvl Is Nothing Then
            lvl = New FilteredElementCollector(doc).OfClass(GetType(Level)).OrderBy(
               Function(d) Math.Abs(height - CType(d, Level).Elevation)).FirstOrDefault()
        End If

        Return CType(lvl, Level)
    End Function
End Class
