' Rebuilds floors and ceilings as Revit floors and turns Revit elements into solids, either in the
' RevitEWDrawConversion kernel or as Revit Solid objects. CreateFloorByEdgeArray drives the floor
' path. It gets outline/hole groups from GetBoardFloorHoleEdgeArray, then uses three transactions
' in a fixed order: it creates the floors and deletes the original, re-places the hosted family
' instances, and cuts the hole openings. The dictionary and list it builds in the first step feed
' the later two. ReplaceWall swaps a wall attached at top or bottom for an unattached copy that
' keeps the same constraints. The remaining shared functions choose a kernel construction by
' element kind and class name, or they scale, move, extrude or box Revit solids.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitEWDrawConversionLib
Imports Graphics2DLib
Imports CadLib
Imports RevitGeometryLib.GeometryGraphy
Imports GraphicsMathLib
Imports RevitLib.RevitVersionClass
Imports RevitLib.RevitDBOClass
Imports ElevationLib.MemoryProperDataClass
Imports RevitLib.RevitTransactionClass
Imports RevitTranCxSolid

Public Class CreationClass
    ''' <summary>
    ''' Pairs one outer boundary loop (floor) with the loops that loop fully contains (hole).
    ''' GetBoardFloorHoleEdgeArray builds these, and CreateFloorByEdgeArray makes one floor from
    ''' each and cuts the holes into it.
    ''' </summary>
    Public Class FloorHoleEdgeArray
        Public floor As EdgeArray
        Public hole As EdgeArrayArray
    End Class
    ''' <summary>
    ''' Turns every boundary loop into a 2D graphic and tests it against every other loop. A loop
    ''' that lies fully inside some other loop is not treated as an outline. Otherwise it becomes an
    ''' outline, and each loop it fully contains becomes one of its holes. isHoleDrawFirst is only
    ''' ever set to True here, so the caller must initialise it to False.
    ''' </summary>
    Public Function GetBoardFloorHoleEdgeArray(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element, ByRef isHoleDrawFirst As Boolean) As List(Of FloorHoleEdgeArray)
        Dim lst As New Collection
        Dim retLst As New List(Of FloorHoleEdgeArray)
        Dim col As Collection = Nothing
        Dim eaa As EdgeArrayArray = GetBoardEdgeArrayArray(doc, app, elem)
        ' A single loop short-circuits the geometry work. It is returned as an outline with an
        ' empty hole array, and isHoleDrawFirst is left untouched.
        If eaa.Size = 1 Then
            Dim floorholearray As New FloorHoleEdgeArray
            floorholearray.floor = eaa.Item(0)
            Dim newholeeaa As New EdgeArrayArray
            floorholearray.hole = newholeeaa
            retLst.Add(floorholearray)
            Return retLst
        End If
        ' Area of the first loop that converts to a graphic. Later loops are compared against it
        ' to detect that a smaller loop came before a larger one.
        Dim floorArea As Double = 0
        If Not eaa Is Nothing AndAlso eaa.Size > 0 Then
            Dim floorgraphy As GraphicsBlock = Nothing
            For Each ea As EdgeArray In eaa
                col = CalcTransform.TransformEdgeArrayToLineArcCollection(ea)
                If col Is Nothing OrElse col.Count = 0 Then Continue For
                Graphics2D.GetGraphyByObjCol(col, floorgraphy)
                If floorgraphy Is Nothing Then Continue For
                If floorArea = 0 Then
                    floorArea = floorgraphy.CalcArea()
                End If
                ' Created fresh for each candidate outline, so holes from one candidate never leak
                ' into another.
                Dim newholeEaa As New EdgeArrayArray
                Dim floorholearray As New FloorHoleEdgeArray
                For Each ea1 As EdgeArray In eaa
                    Dim col1 As Collection = CalcTransform.TransformEdgeArrayToLineArcCollection(ea1)
                    If col1 Is Nothing OrElse col1.Count = 0 Then Continue For
                    Dim graphy1 As GraphicsBlock = Nothing
                    Graphics2D.GetGraphyByObjCol(col1, graphy1)
                    If graphy1 Is Nothing Then Continue For
                    ' Treats a loop whose area is within 5 of the candidate's and that overlaps it
                    ' as the candidate itself, and skips it. This keeps a loop from being tested
                    ' against its own copy.
                    If Math.Abs(floorgraphy.CalcArea - graphy1.CalcArea) < 5 AndAlso OverlayClass.IsOverGraphy(floorgraphy, graphy1) Then Continue For
                    ' Example: the first loop has area 100 and another has 150. The difference of
                    ' 50 exceeds 1 and 100 < 150, so isHoleDrawFirst becomes True, because the
                    ' first loop met is smaller than another loop.
                    If Math.Abs(floorArea - graphy1.CalcArea) > 1 Then
                        If floorArea < graphy1.CalcArea Then
                            isHoleDrawFirst = True
                        End If
                    End If
                    ' If the candidate lies inside another loop, it is a hole, not an outline. Its
                    ' collected holes are dropped and control jumps past the add. Otherwise floor
                    ' is set to the candidate on every pass.
                    If LayerObjectClass.IsFullContain(graphy1, floorgraphy) Then
                        floorholearray.floor = Nothing
                        newholeEaa.Clear()
                        GoTo NextOne
                    Else
                        floorholearray.floor = ea
                    End If
                    ' Only loops the candidate fully contains are kept as its holes. Disjoint
                    ' loops are ignored.
                    If LayerObjectClass.IsFullContain(floorgraphy, graphy1) Then
                        newholeEaa.Append(ea1)
                    End If
                Next
' floor stays Nothing when every other loop was skipped before reaching the containment test. For
' example, if the only other loop fails to convert, that candidate is not returned even though
' nothing contains it.
NextOne:        If Not floorholearray.floor Is Nothing Then
                    floorholearray.hole = newholeEaa
                    retLst.Add(floorholearray)
                End If
            Next
        End If
        Return retLst
    End Function
    ''' <summary>
    ''' Returns the input unchanged when it is not a wall or when neither end is attached. Otherwise
    ''' it recreates the wall on the same location curve, type and level, copies the base and top
    ''' constraints, offsets and room-bounding flag, and deletes the original. All of this runs in
    ''' one transaction.
    ''' </summary>
    Public Function ReplaceWall(ByVal doc As Document, ByVal elem As Element) As Wall
        Dim newelem As Element = elem
        If Not TypeOf elem Is Wall Then Return newelem
        Dim topwalltry As Integer = elem.Parameter(BuiltInParameter.WALL_TOP_IS_ATTACHED).AsInteger
        Dim bottomwalltry As Integer = elem.Parameter(BuiltInParameter.WALL_BOTTOM_IS_ATTACHED).AsInteger
        ' An attach flag of 0 at both ends means nothing needs replacing.
        If topwalltry = 0 AndAlso bottomwalltry = 0 Then Return newelem
        Using trans As New Transaction(doc, "replace wall")
            trans.Start()
            Try
                ' All source values are read before the new wall exists and before the original is
                ' deleted, which happens later in the same transaction.
                Dim curve As Curve = CType(elem.Location, LocationCurve).Curve
                Dim thi As Double = elem.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble
                Dim jcxyz As Integer = elem.Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING).AsInteger
                Dim bottoffset As Double = elem.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble
                Dim topoffset As Double = elem.Parameter(BuiltInParameter.WALL_TOP_OFFSET).AsDouble
                Dim btmlvlid As ElementId = elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId
                Dim toplvlid As ElementId = elem.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).AsElementId
                Dim bj As Boolean = False
                If jcxyz = 1 Then
                    bj = True
                End If
                Dim typeid As ElementId = elem.GetTypeId
                Dim lvlid As ElementId = elem.LevelId
                ' Creates the wall with base offset 0, not flipped and non-structural. The real
                ' constraints and offsets are written onto it just below.
                newelem = Wall.Create(doc, curve, typeid, lvlid, thi, 0, False, False)
                Dim bottype As Parameter = newelem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)
                Dim toptype As Parameter = newelem.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE)
                Dim bottomOffset As Parameter = newelem.Parameter(BuiltInParameter.WALL_BASE_OFFSET)
                Dim topOffsetPara As Parameter = newelem.Parameter(BuiltInParameter.WALL_TOP_OFFSET)
                Dim roomBounding As Parameter = newelem.Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING)
                ' Each parameter is written only if the new wall exposes it, so a missing
                ' parameter is skipped rather than raising.
                If Not roomBounding Is Nothing Then roomBounding.Set(jcxyz)
                If Not toptype Is Nothing Then
                    toptype.Set(toplvlid)
                End If
                If Not bottype Is Nothing Then
                    bottype.Set(btmlvlid)
                End If
                If Not bottomOffset Is Nothing Then
                    bottomOffset.Set(bottoffset)
                End If
                If Not topOffsetPara Is Nothing Then
                    topOffsetPara.Set(topoffset)
                End If
                ' The original is deleted inside the same transaction as the creation. A failure
                ' anywhere before commit therefore leaves the model as it was.
                doc.Delete(elem.Id)
            Catch ex As Exception
                trans.RollBack()
                Return CType(elem, Wall)
            End Try
            trans.Commit()
        End Using
        Return newelem
    End Function
    ''' <summary>
    ''' Returns Nothing when nothing is done: an insert is neither a family instance nor an opening,
    ''' no outline is found, or there is a single outline with isholedrawfirst still False. It
    ''' returns the original element when floor creation fails. On success it returns the first new
    ''' floor. New floors are appended to listFloor, which is trimmed back to its starting length on
    ''' failure.
    ''' </summary>
    Public Function CreateFloorByEdgeArray(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element, ByRef listFloor As List(Of Element)) As Element
        ElevationLib.MemoryProperDataClass.colComponentAreaGraphy = New Collection
        Dim isholedrawfirst As Boolean = False
        Dim idInsertLst As List(Of ElementId) = CType(CType(elem, CeilingAndFloor).FindInserts(True, True, True, True), List(Of ElementId))
        Dim intance2Location As New List(Of KeyValuePair(Of FamilySymbol, XYZ))
        Dim propertyentity As Autodesk.Revit.DB.ExtensibleStorage.Entity = GetPropertyEntity(elem)
        ' Scans the inserts hosted by the floor. The first insert that is neither a family
        ' instance nor an opening makes the method return Nothing. Each family instance's symbol
        ' and location point is recorded so it can be placed on the new floors.
        If idInsertLst.Count > 0 Then
            Dim bTrue As Boolean = False
            For Each eid As Autodesk.Revit.DB.ElementId In idInsertLst
                ' Once an unsupported insert is seen, the rest are skipped and the method returns
                ' Nothing just after the loop.
                If bTrue Then Continue For
                Dim e1 As Autodesk.Revit.DB.Element = doc.GetElement(eid)
                If Not TypeOf e1 Is FamilyInstance AndAlso Not TypeOf e1 Is Opening Then
                    bTrue = True
                End If
                If Not bTrue AndAlso TypeOf e1 Is FamilyInstance Then
                    Dim fi As FamilyInstance = CType(e1, FamilyInstance)
                    Dim lp As LocationPoint = Nothing
                    ' An instance whose Location cannot be cast to LocationPoint is left out of
                    ' the re-placement list.
                    Try
                        lp = CType(fi.Location, LocationPoint)
                    Catch ex As Exception
                        Continue For
                    End Try
                    ' Copies the coordinates into a new XYZ for later placement.
                    Dim pt As XYZ = New XYZ(lp.Point.X, lp.Point.Y, lp.Point.Z)
                    Dim fs As FamilySymbol = fi.Symbol
                    intance2Location.Add(New KeyValuePair(Of FamilySymbol, XYZ)(fs, pt))
                End If
            Next
            If bTrue Then Return Nothing
        End If
        Dim floorholeLst As List(Of FloorHoleEdgeArray) = GetBoardFloorHoleEdgeArray(doc, app, elem, isholedrawfirst)
        ' Example: a slab whose outer loop is met before its hole gives one entry with the flag
        ' False, so the method returns Nothing and the element is left as it is. If the hole loop
        ' is met first, the flag becomes True and the floor is rebuilt.
        If floorholeLst Is Nothing OrElse floorholeLst.Count = 0 Then
            Return Nothing
        ElseIf floorholeLst.Count = 1 AndAlso isholedrawfirst = False Then
            Return Nothing
        End If
        Dim trans As New Transaction(doc, "create floor")
        Dim newfloor As Element = Nothing
        ' The first offset parameter found wins. h stays 0 when the element has neither.
        Dim typeelem As Element = doc.GetElement(elem.GetTypeId)
        Dim h As Double = 0
        If Not elem.Parameter(BuiltInParameter.ROOF_CONSTRAINT_OFFSET_PARAM) Is Nothing Then
            h = elem.Parameter(BuiltInParameter.ROOF_CONSTRAINT_OFFSET_PARAM).AsDouble
        ElseIf Not elem.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM) Is Nothing Then
            h = elem.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble
        End If
        Dim levelid As ElementId = Nothing
        Dim level As Level = Nothing
        Dim levelelem As Element = Nothing
        If Not elem.Parameter(BuiltInParameter.ROOF_CONSTRAINT_LEVEL_PARAM) Is Nothing Then
            levelid = elem.Parameter(BuiltInParameter.ROOF_CONSTRAINT_LEVEL_PARAM).AsElementId
            levelelem = doc.GetElement(levelid)
        End If
        Dim boolval As Boolean = False
        If Not elem.Parameter(BuiltInParameter.FLOOR_PARAM_IS_STRUCTURAL) Is Nothing AndAlso elem.Parameter(BuiltInParameter.FLOOR_PARAM_IS_STRUCTURAL).AsInteger = 1 Then
            boolval = True
        End If
        ' Maps each new floor's integer id to its hole loops. It is filled in the first
        ' transaction and read by the second and third, after the original element is gone.
        Dim dictnumb2Covertfloor As New Dictionary(Of Integer, CurveArrArray)
        ' Read from the original element before the first transaction, which deletes that element.
        Dim boardEdgeColl As Collection = BoardClass.GetBoardEdgeColl(doc, app, elem)
        ' Remembers the caller's list length. Example: if listFloor held 3 items and 2 floors were
        ' added before a failure, RemoveRange(3, 2) restores it.
        Dim listFloorCount As Integer = If(listFloor Is Nothing, 0, listFloor.Count)
        trans.Start()
        Try
            Dim familyname As String = typeelem.Name
            ' The thickness from GetBoardPlyByType is divided by 304.8, converting millimetres to
            ' Revit's internal feet. This new type is used only when the original type is a
            ' CeilingType. FloorType originals reuse their own type.
            Dim newft As FloorType = ComponentLib.GeometryClass.NewFloorType(doc, GetBoardPlyByType(PubModule.m_doc, typeelem) / 304.8, familyname, True)
            For Each cs As Autodesk.Revit.DB.CompoundStructureLayer In CType(typeelem, HostObjAttributes).GetCompoundStructure.GetLayers
                ' InvalidElementId has IntegerValue -1, so layers without a material are skipped.
                If Not cs.MaterialId Is Nothing AndAlso cs.MaterialId.IntegerValue >= 0 Then
                    ComponentLib.GeometryClass.SetMaterial(doc, CType(newft, HostObjAttributes), doc.GetElement(cs.MaterialId).Name)
                End If
            Next
            For Each floorholedata As FloorHoleEdgeArray In floorholeLst
                Dim ea As EdgeArray = floorholedata.floor
                Dim eaa As EdgeArrayArray = floorholedata.hole
                Dim cvlintance As New CurveArray
                ' The outline's edges become the boundary curves of one new floor.
                For Each ed As Edge In ea
                    cvlintance.Append(ed.AsCurve)
                Next
                'create floor
                Dim currentfloor As Floor = Nothing
                ' A type that is neither FloorType nor CeilingType leaves currentfloor as Nothing
                ' and takes the rollback path below.
                If TypeOf typeelem Is FloorType Then
                    If CType(typeelem, FloorType).IsFoundationSlab = False Then
                        currentfloor = NewFloor(doc, cvlintance, CType(typeelem, FloorType), level, boolval)
                    Else
                        currentfloor = NewFoundationSlab(doc, cvlintance, CType(typeelem, FloorType), level, boolval, XYZ.BasisZ)
                    End If
                ElseIf TypeOf typeelem Is CeilingType Then
                    If newft.IsFoundationSlab = False Then
                        currentfloor = NewFloor(doc, cvlintance, newft, level, boolval)
                    Else
                        currentfloor = NewFoundationSlab(doc, cvlintance, newft, level, boolval, XYZ.BasisZ)
                    End If
                End If
                ' One failed floor rolls back every floor made so far in this transaction, trims
                ' listFloor, and returns the original element.
                If currentfloor Is Nothing Then
                    trans.RollBack()
                    If Not listFloor Is Nothing Then listFloor.RemoveRange(listFloorCount, listFloor.Count - listFloorCount)
                    Return elem
                Else
                    ' Only the first floor created is kept as the method's return value.
                    If newfloor Is Nothing AndAlso Not currentfloor Is Nothing Then
                        newfloor = currentfloor
                    End If
                End If
                If Not listFloor Is Nothing AndAlso Not currentfloor Is Nothing Then
                    listFloor.Add(currentfloor)
                End If
                ' Gives each new floor the height offset read from the original.
                Dim pra As Parameter = currentfloor.Parameter(BuiltInParameter.ROOF_CONSTRAINT_OFFSET_PARAM)
                If Not pra Is Nothing Then
                    pra.Set(h)
                End If
                ' Hole curves are stored per floor rather than cut now. Empty loops are dropped,
                ' and the openings are cut in the third transaction.
                Dim holeceaa As New CurveArrArray
                For Each ea1 As EdgeArray In eaa
                    Dim cva As New CurveArray
                    For Each ed1 As Edge In ea1
                        cva.Append(ed1.AsCurve)
                    Next
                    If cva.Size > 0 Then
                        holeceaa.Append(cva)
                    End If
                Next
                ' Each new floor has its own id, so Add does not meet a duplicate key.
                dictnumb2Covertfloor.Add(currentfloor.Id.IntegerValue, holeceaa)
                '设置属性
                AddProperty(currentfloor, propertyentity)
            Next
            If elem.Pinned Then
                elem.Pinned = False
            End If
            ' Deleted in the same transaction as the new floors, so a failure anywhere above
            ' restores it through the rollback in the catch.
            doc.Delete(elem.Id)
        Catch ex As Exception
            trans.RollBack()
            If Not listFloor Is Nothing Then listFloor.RemoveRange(listFloorCount, listFloor.Count - listFloorCount)
            Return elem
        End Try
        ' Exceptions above roll back the transaction and return the original element. Placing
        ' instances and cutting openings run in their own transactions, so a failure there does
        ' not undo the floors.
        trans.Commit()
        ' Second transaction. For each new floor, every recorded instance whose XY point lies
        ' inside that floor's bottom area is placed with the floor as host. An instance is placed
        ' once per floor whose area contains its point. Placement failures are only logged, and
        ' the floors stay committed.
        Dim dictKeysNumb As Dictionary(Of Integer, CurveArrArray).KeyCollection = dictnumb2Covertfloor.Keys
        Dim dictKey2Location As List(Of KeyValuePair(Of FamilySymbol, XYZ)) = intance2Location
        trans.Start()
        Try
            For Each numb As Integer In dictKeysNumb
                Dim e1 As Autodesk.Revit.DB.Element = doc.GetElement(New ElementId(numb))
                Dim bottomgraphy As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(e1)
                For Each kvfs As KeyValuePair(Of FamilySymbol, XYZ) In dictKey2Location
                    Dim fs As FamilySymbol = kvfs.Key
                    ' Converts feet to millimetres to match the 2D graphic, and drops Z. Example:
                    ' X = 1 ft becomes 304.8.
                    Dim pt As PointDouble = New PointDouble(kvfs.Value.X * 304.8, kvfs.Value.Y * 304.8)
                    If LayerObjectClass.IsVisible(bottomgraphy, pt) Then
                        Try
                            Dim fi As FamilyInstance = doc.Create.NewFamilyInstance(kvfs.Value, fs, e1, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                        Catch exPlace As Exception
                            CalcLogClass.ErrorLog(e1)
                        End Try
                    End If
                Next
            Next
        Catch ex As Exception

        End Try
        trans.Commit()
        '对有孔的楼板进行设置
        trans.Start()
        Try
            ' Third transaction. Each floor's stored hole loops are cut as openings after
            ' filtering against graphics built from the original board edges.
            If dictnumb2Covertfloor.Count > 0 Then
                Dim transfloor As Floor = Nothing
                Dim holeCurveArea As CurveArrArray = Nothing
                '开洞
                For Each kv As KeyValuePair(Of Integer, Autodesk.Revit.DB.CurveArrArray) In dictnumb2Covertfloor
                    transfloor = CType(doc.GetElement(New ElementId(kv.Key)), Floor)
                    holeCurveArea = kv.Value
                    ' The same board-edge graphics are rebuilt for every floor. colObj is
                    ' therefore identical on each pass.
                    Dim colPos As Collection = boardEdgeColl
                    Dim colObj As New Collection
                    If Not colPos Is Nothing Then
                        For Each objCol As Object In colPos
                            Dim graphyBase As GraphicsBlock = Nothing
                            Graphics2D.GetGraphyByObjCol(CType(objCol, Collection), graphyBase)
                            If Not graphyBase Is Nothing Then
                                colObj.Add(graphyBase)
                            End If
                        Next
                    End If
                    If Not holeCurveArea Is Nothing AndAlso holeCurveArea.Size <> 0 Then
                        For Each ca As CurveArray In holeCurveArea
                            ' A hole is skipped as soon as any board-edge graphic gives an empty
                            ' result from GetOverObj1Line with it. It is cut only when every
                            ' graphic gives at least one result. With no board-edge graphics,
                            ' every hole is cut.
                            Dim isOver As Boolean = False
                            Dim graphyhole As GraphicsBlock = CalcTransform.TransformFaceToAreaGraphy(ca)
                            For Each graphybase As GraphicsBlock In colObj
                                If isOver Then Continue For
                                Dim obj2s() As GraphicsBlock = Nothing
                                OverlayClass.GetOverObj1Line(GraphicsMathLib.PubModule.CadObj, graphybase, graphyhole, obj2s)
                                If obj2s Is Nothing OrElse obj2s.Length = 0 Then
                                    isOver = True
                                End If
                            Next
                            If isOver = True Then Continue For
                            Try
                                doc.Create.NewOpening(transfloor, ca, True)
                            Catch exHole As Exception
                                ' A failed opening is logged and the remaining holes are still
                                ' attempted.
                                CalcLogClass.ErrorLog(transfloor)
                            End Try
                        Next
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        trans.Commit()
        ' Nothing when no floor was created. Otherwise the first floor from the list of outlines.
        Return newfloor
    End Function
    ''' <summary>
    ''' Returns the id of a kernel solid, or 0 when the element yields no Revit solids. Floors,
    ''' walls and unclassified elements are sent as the union of their fine-detail solids. Openings,
    ''' and family instances classed as pillar, hole, door or window, use the solid from
    ''' BaseGraphy.GetMCDSolid instead.
    ''' </summary>
    Shared Function CreateElementSolidInEWDraw(ByVal doc As Document, ByVal EWDrawObj As RevitEWDrawConversion, ByVal elem As Element) As Integer
        Dim norm As XYZ = XYZ.Zero
        If TypeOf elem Is Floor Then
            Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
            If solids Is Nothing OrElse solids.Length = 0 Then
                Return 0
            End If
            Dim mixsolid As Solid = Intersect.GetUnionSolid(solids)
            Return EWDrawObj.CreateSolidByAllFaces(mixsolid)
        ElseIf TypeOf elem Is Wall Then
            GetProperValue(elem, doc, "拉伸高度")
            Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
            If solids Is Nothing OrElse solids.Length = 0 Then
                Return 0
            End If
            Dim mixsolid As Solid = Intersect.GetUnionSolid(solids)
            Return EWDrawObj.CreateSolidByAllFaces(mixsolid)
        ElseIf TypeOf elem Is FamilyInstance Then
            Dim classname As String = GetComponentClassName(elem, elem.Document, ComponentClassify)
            If classname = PillarName OrElse classname = HoleName OrElse classname = DoorName OrElse classname = WindowName Then
                Dim bgy As New BaseGraphy
                Dim ptf As XYZ = Nothing
                Dim sd As Solid = BaseGraphy.GetMCDSolid(elem, ptf)
                Return EWDrawObj.CreateSolidByAllFaces(sd)
            End If
            Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
            If solids Is Nothing OrElse solids.Length = 0 Then
                Return 0
            End If
            Dim mixsolid As Solid = Intersect.GetUnionSolid(solids)
            Return EWDrawObj.CreateSolidByAllFaces(mixsolid)
        ElseIf TypeOf elem Is Opening Then
            Dim bgy As New BaseGraphy
            Dim ptf As XYZ = Nothing
            Dim sd As Solid = BaseGraphy.GetMCDSolid(elem, ptf)
            Return EWDrawObj.CreateSolidByAllFaces(sd)
        Else
            Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
            If solids Is Nothing OrElse solids.Length = 0 Then
                Return 0
            End If
            Dim mixsolid As Solid = Intersect.GetUnionSolid(solids)
            Return EWDrawObj.CreateSolidByAllFaces(mixsolid)
        End If
    End Function
    ''' <summary>
    ''' Builds the kernel solid from simpler construction operations. Floors extrude their planar
    ''' bottom face by the board thickness, against the normal taken at UV (0.5, 0.5). Walls extrude
    ''' their top face by the height difference. Curve-located instances sweep their section along
    ''' the location curve. Columns extrude their bottom face upward. Other instances are handled by
    ''' component class name. A non-planar face returns 0.
    ''' </summary>
    Shared Function CreateElementSolidInEWDrawOld(ByVal doc As Document, ByVal EWDrawObj As RevitEWDrawConversion, ByVal elem As Element) As Integer
        Dim face As Face = Nothing
        Dim norm As XYZ = XYZ.Zero
        If TypeOf elem Is Floor Then
            face = CalcGeometry3D.GetHostObjectBottomFace(elem)
            If face Is Nothing OrElse Not TypeOf face Is PlanarFace Then
                Return 0
            Else
                norm = face.ComputeNormal(New UV(0.5, 0.5))
                Dim bh As Double = GetBoardPlyByType(doc, elem)
                Return EWDrawObj.CreateExtrusionSolid(face, norm.Negate(), bh)
            End If
        ElseIf TypeOf elem Is Wall Then
            face = CalcGeometry3D.GetTopFace(elem, False)
            If face Is Nothing OrElse Not TypeOf face Is PlanarFace Then
                Return 0
            End If
            norm = face.ComputeNormal(New UV(0.5, 0.5))
            Dim wallHeight As Integer = 0
            Dim walltopheight As Integer = 0
            GetWallAbsoluteUDHeight(doc, elem, wallHeight, walltopheight)
            ' The absolute difference makes the extrusion length independent of which of the two
            ' heights is larger.
            Dim bothgsh As Double = Math.Abs(wallHeight - walltopheight)
            Return EWDrawObj.CreateExtrusionSolid(face, norm.Negate(), bothgsh)
        ElseIf TypeOf elem Is FamilyInstance Then
            If Not elem.Location Is Nothing AndAlso TypeOf elem.Location Is LocationCurve Then
                Dim sectionface As Face = CalcGeometry3D.GetLinearElementSectionFace(elem)
                Dim curve As Curve = CType(elem.Location, LocationCurve).Curve
                Dim solid As Solid = CalcGeometry3D.ExtraSolid(elem)
                ' Volume in cubic feet times 304.8³ gives cubic millimetres. A solid under 1 mm³
                ' is treated as empty.
                If solid.Volume * 304.8 * 304.8 * 304.8 < 1 Then
                    Return 0
                End If
                Dim center As XYZ = solid.ComputeCentroid
                Dim newcurve As Curve = Nothing
                If TypeOf curve Is Arc Then
                    ' Copies the location curve, using its normalised midpoint for the arc, so
                    ' that MakeUnbound below does not change the element's own curve.
                    newcurve = Arc.Create(curve.GetEndPoint(0), curve.GetEndPoint(1), curve.Evaluate(0.5, True))
                ElseIf TypeOf curve Is Line Then
                    newcurve = Line.CreateBound(curve.GetEndPoint(0), curve.GetEndPoint(1))
                End If
                If newcurve.IsBound = True Then
                    newcurve.MakeUnbound()
                End If
                Dim ir As IntersectionResult = Nothing
                If Not center Is Nothing Then
                    ' Projecting onto the unbound copy gives the foot of the perpendicular even
                    ' when the centroid lies beyond the curve's ends.
                    ir = newcurve.Project(center)
                End If
                Dim btpt As XYZ = Nothing
                If Not ir Is Nothing Then
                    btpt = ir.XYZPoint
                End If
                Dim nxyz As XYZ
                If Not btpt Is Nothing Then
                    ' Shifts the path so that it passes through the solid's centroid. Example: a
                    ' beam along X at z = 0 with centroid (5, 0, 0.5) projects to (5, 0, 0), so
                    ' the curve is lifted by (0, 0, 0.5).
                    nxyz = center.Subtract(btpt)
                    curve = curve.CreateTransformed(Transform.CreateTranslation(nxyz))
                End If
                Return EWDrawObj.CreateSweptSolid(curve, sectionface)
            ElseIf elem.Category.Id.IntegerValue = CInt(BuiltInCategory.OST_Columns) OrElse elem.Category.Id.IntegerValue = CInt(BuiltInCategory.OST_StructuralColumns) Then
                Dim jjd As New Judgement
                ' When this check is True the column uses its fine-detail solids unchanged instead
                ' of the bottom-face extrusion.
                If jjd.IsGZZMYC(elem.Document, PubModule.m_app, elem) = True Then
                    Dim sd As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
                    Return EWDrawObj.CreateSolidByAllFaces(sd)
                End If
                face = CalcGeometry3D.GetBottomFace(elem, False)
                norm = New XYZ(0, 0, 1)
                Dim pointHeight As Integer = 0
                Dim pointbottomheight As Integer = 0
                GetPoleAbsoluteUDHeight(doc, elem, pointHeight, pointbottomheight)
                Dim bothgsh As Double = Math.Abs(pointHeight - pointbottomheight)
                Return EWDrawObj.CreateExtrusionSolid(face, norm, bothgsh)
            Else
                Dim classname As String = GetComponentClassName(elem, elem.Document, ComponentClassify)
                ' For mullions, keeps only planar faces whose normal is within 0.001 of straight
                ' up or down, and records each face's origin Z.
                If classname = MullionName Then
                    Dim solid As Solid = CalcGeometry3D.ExtraSolid(elem)
                    Dim listface As New FaceArray
                    Dim listposz() As Double = Nothing
                    For Each ftember As Face In solid.Faces
                        If TypeOf ftember Is PlanarFace Then
                            norm = ftember.ComputeNormal(New UV(0.5, 0.5))
                            If Math.Abs(norm.Z - 1) < 0.001 OrElse Math.Abs(norm.Z + 1) < 0.001 Then
                                listface.Append(ftember)
                                If TypeOf ftember Is PlanarFace Then
                                    If listposz Is Nothing Then
                                        ReDim listposz(0)
                                    Else
                                        ' ReDim Preserve grows the array by one slot per matching
                                        ' face.
                                        ReDim Preserve listposz(listposz.Length)
                                    End If
                                    listposz(listposz.Length - 1) = CType(ftember, PlanarFace).Origin.Z
                                End If
                            End If
                        End If
                    Next
                    If listface.Size < 2 Then
                        Return 0
                    End If
                    ' Exchange sort of the Z values into ascending order. Example: [3, 1, 2]
                    ' becomes [1, 2, 3].
                    For iy As Integer = 0 To listposz.Length - 1
                        For ij As Integer = iy + 1 To listposz.Length - 1
                            If listposz(iy) > listposz(ij) Then
                                Dim over As Double = listposz(iy)
                                listposz(iy) = listposz(ij)
                                listposz(ij) = over
                            End If
                        Next
                    Next
                    Dim facelistlast As New FaceArray
                    ' Rebuilds the face list in ascending Z. For each sorted Z the first face
                    ' within 0.001 is taken, so two faces at the same Z both map to the first of
                    ' them.
                    For iy As Integer = 0 To listposz.Length - 1
                        For ij As Integer = 0 To listface.Size - 1
                            If Math.Abs(listposz(iy) - CType(listface(ij), PlanarFace).Origin.Z) < 0.001 Then
                                facelistlast.Append(listface(ij))
                                Exit For
                            End If
                        Next
                    Next
                    ' Takes two loops of the highest face, and cvl1 becomes the longer of the two.
                    Dim cvl1 As CurveLoop = facelistlast(facelistlast.Size - 1).GetEdgesAsCurveLoops()(0)
                    Dim cvl2 As CurveLoop = facelistlast(facelistlast.Size - 1).GetEdgesAsCurveLoops()(1)
                    If cvl1.GetExactLength < cvl2.GetExactLength Then
                        Dim cvlover As CurveLoop = cvl1
                        cvl1 = cvl2
                        cvl2 = cvlover
                    End If
                    ' Blends the lowest face's first loop to the longer top loop, and the second
                    ' face's first loop to the shorter one. The second blend is then subtracted
                    ' from the first.
                    Dim solid1 As Integer = EWDrawObj.CreateBlendSolid(facelistlast(0).GetEdgesAsCurveLoops()(0), cvl1)
                    Dim solid2 As Integer = EWDrawObj.CreateBlendSolid(facelistlast(1).GetEdgesAsCurveLoops()(0), cvl2)
                    Return EWDrawObj.ExcuteDifferenceBoolean(solid1, solid2)
                ElseIf classname = BeamName OrElse classname = PlateName OrElse classname = CornicheName Then
                    Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
                    Dim collsolid As Collection = EWDrawObj.CreateBlendSolid(elem, solids)
                    Return UnionAllSolids(EWDrawObj, collsolid)
                ElseIf classname = PillarName OrElse classname = HoleName OrElse classname = DoorName OrElse classname = WindowName Then
                    Dim bgy As New BaseGraphy
                    Dim ptf As XYZ = Nothing
                    Dim solid3d As Solid = BaseGraphy.GetMCDSolid(elem, ptf)
                    Return EWDrawObj.CreateSolidByAllFaces(solid3d)
                Else
                    Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
                    Dim collacids As Collection = EWDrawObj.CreateSolidByAllFaces(solids)
                    Return UnionAllSolids(EWDrawObj, collacids)
                End If
            End If
        Else
            Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
            Dim collacids As Collection = EWDrawObj.CreateSolidByAllFaces(solids)
            Return UnionAllSolids(EWDrawObj, collacids)
        End If
    End Function
    ''' <summary>
    ''' Collection is 1-based. Starting from item 1, the ids are folded through ExcuteUnionBoolean.
    ''' A single id is returned as is. A Nothing or empty collection reaches the end of the
    ''' function, which returns Integer's default of 0.
    ''' </summary>
    Shared Function UnionAllSolids(ByVal EWDrawObj As RevitEWDrawConversion, ByVal colSolidId As Collection) As Integer
        If Not colSolidId Is Nothing AndAlso colSolidId.Count > 0 Then
            Dim idfirst As Integer = CInt(colSolidId.Item(1))
            If colSolidId.Count > 1 Then
                For iy As Integer = 2 To colSolidId.Count
                    idfirst = EWDrawObj.ExcuteUnionBoolean(idfirst, CInt(colSolidId.Item(iy)))
                Next
            End If
            Return idfirst
        End If
    End Function
    ''' <summary>
    ''' Calls ScaleBasicsSolid with its default scale of 1, so the growth factor comes from the
    ''' component class.
    ''' </summary>
    Shared Function CreateGirderSolid(elem As Element) As Solid
        Return ScaleBasicsSolid(elem)
    End Function
    ''' <summary>
    ''' For a curve-located family instance, rebuilds the bottom face's first loop with coordinates
    ''' rounded to 2 decimals, then extrudes it up by the pole height. Example: heights 3000 and 0
    ''' give 3000 / 304.8 = 9.8425, rounded to 9.84 ft. Any other element returns the union of its
    ''' fine-detail solids.
    ''' </summary>
    Shared Function CreatePoleSolid(elem As Element) As Solid
        If TypeOf elem Is FamilyInstance Then
            If Not elem.Location Is Nothing AndAlso TypeOf elem.Location Is LocationCurve Then
                Dim face As Face = CalcGeometry3D.GetBottomFace(elem, False)
                Dim norm As XYZ = XYZ.BasisZ
                Dim pointHeight As Integer = 0
                Dim pointbottomheight As Integer = 0
                GetPoleAbsoluteUDHeight(elem.Document, elem, pointHeight, pointbottomheight)
                Dim bothgsh As Double = Math.Round(Math.Abs(pointHeight - pointbottomheight) / 304.8, 2)

                Dim curvelp As CurveLoop = New CurveLoop
                Dim curvelst As List(Of CurveLoop) = CType(face.GetEdgesAsCurveLoops(), List(Of CurveLoop))
                For Each cvl As Curve In curvelst(0)
                    Dim ptstart As XYZ = cvl.GetEndPoint(0)
                    Dim start_x As Double = Math.Round(ptstart.X, 2)
                    Dim start_y As Double = Math.Round(ptstart.Y, 2)
                    Dim start_z As Double = Math.Round(ptstart.Z, 2)

                    Dim ptend As XYZ = cvl.GetEndPoint(1)
                    Dim end_x As Double = Math.Round(ptend.X, 2)
                    Dim end_y As Double = Math.Round(ptend.Y, 2)
                    Dim end_z As Double = Math.Round(ptend.Z, 2)


                    Dim pt As XYZ = cvl.Evaluate(0.5, True)
                    Dim x As Double = Math.Round(pt.X, 2)
                    Dim y As Double = Math.Round(pt.Y, 2)

                    Dim z As Double = Math.Round(pt.Z, 2)
                    ' Arcs are rebuilt through their rounded start, end and midpoint. Lines use
                    ' their rounded ends. Any other curve type is appended as it is.
                    If TypeOf cvl Is Arc Then
                        curvelp.Append(Arc.Create(New XYZ(start_x, start_y, start_z), New XYZ(end_x, end_y, end_z), New XYZ(x, y, z)))
                    ElseIf TypeOf cvl Is Line Then
                        curvelp.Append(Line.CreateBound(New XYZ(start_x, start_y, start_z), New XYZ(end_x, end_y, end_z)))
                    Else
                        curvelp.Append(cvl)
                    End If
                Next
                Return GeometryCreationUtilities.CreateExtrusionGeometry(New List(Of CurveLoop)({curvelp}), norm, bothgsh)
            End If
        End If
        Return Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
    End Function
    ''' <summary>
    ''' Builds a four-sided loop from Ori along xver by xlen, then along yver by ylen, and back. It
    ''' extrudes the loop against Norm by lsLen. The sides equal xlen and ylen only when xver and
    ''' yver are unit vectors.
    ''' </summary>
    Private Shared Function CreateSolid(ByVal Ori As XYZ, ByVal xver As XYZ, ByVal yver As XYZ, ByVal xlen As Double, ByVal ylen As Double, ByVal Norm As XYZ, ByVal lsLen As Double) As Solid
        Dim pt1 As XYZ = New XYZ(Ori.X, Ori.Y, Ori.Z)
        Dim pt2 As XYZ = GetExpentXYZ(pt1, xver, xlen)
        Dim pt3 As XYZ = GetExpentXYZ(pt2, yver, ylen)
        Dim pt4 As XYZ = GetExpentXYZ(pt3, -xver, xlen)
        Dim cvl As CurveLoop = New CurveLoop
        Dim line As Line = Line.CreateBound(pt1, pt2)
        cvl.Append(line)
        line = Line.CreateBound(pt2, pt3)
        cvl.Append(line)
        line = Line.CreateBound(pt3, pt4)
        cvl.Append(line)
        line = Line.CreateBound(pt4, pt1)
        cvl.Append(line)
        Dim solidhost As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(New List(Of CurveLoop)({cvl}), -Norm, lsLen)
        Return solidhost
    End Function
    ''' <summary>
    ''' Grows the element's solid by scaling the basis of its bounding-box transform, then
    ''' translates the result so its centroid returns to the original one. A scale of 1 means it is
    ''' derived from the class name. Any other value is used as given.
    ''' </summary>
    Shared Function ScaleBasicsSolid(elem As Element, Optional scale As Double = 1) As Solid
        Dim solidgrahpy As Solid = CalcGeometry3D.ExtraSolid(elem)
        If solidgrahpy Is Nothing OrElse solidgrahpy.Volume < 0.0001 Then
            Return Nothing
        End If
        Dim pt As Transform = elem.BoundingBox(CType(PubModule.m_doc.GetElement(elem.OwnerViewId), View)).Transform
        Dim ptCenter As XYZ = solidgrahpy.ComputeCentroid
        Dim classname As String = GetComponentClassName(elem, elem.Document, ComponentClassify)
        If scale = 1 Then
            If classname = BoardName Then
                ' Example: V = 1 ft³ gives scale 1.03. The scale applies to each axis, so the
                ' volume becomes about 1.0927 ft³, not V + 0.03.
                scale = (solidgrahpy.Volume + 0.03) / solidgrahpy.Volume
            ElseIf classname = BayName OrElse classname = RLHName OrElse classname = RLC1Name OrElse classname = RLC2Name Then
                scale = 1.007
            Else
                scale = 1.005
            End If
        End If
        Dim newbottransform As Transform = pt.ScaleBasis(scale)
        Dim newsolid As Solid = SolidUtils.CreateTransformed(solidgrahpy, newbottransform)
        Dim solid As Solid = Nothing
        If Not newsolid Is Nothing Then
            Dim newptGeneralCurve As XYZ = newsolid.ComputeCentroid
            ' Removes the shift that scaling about the transform's origin puts on the centroid, so
            ' the grown solid stays centred on the original.
            Dim movetransform As Transform = Transform.CreateTranslation(ptCenter - newptGeneralCurve)
            newsolid = SolidUtils.CreateTransformed(newsolid, movetransform)
            solid = newsolid
        End If
        Return solid
    End Function
    ''' <summary>
    ''' Translates the element's solid along the (1, 1, 1) diagonal by lenght millimetres. Example:
    ''' lenght 304.8 moves it 1 ft, about 0.577 ft on each axis. The untransformed solid is returned
    ''' if the transformed one is Nothing.
    ''' </summary>
    Shared Function MoveBasicsSolid(elem As Element, pt As XYZ, lenght As Integer) As Solid
        Dim solidgrahpy As Solid = CalcGeometry3D.ExtraSolid(elem)
        If solidgrahpy Is Nothing OrElse solidgrahpy.Volume < 0.0001 Then
            Return Nothing
        End If
        Dim moveVector As XYZ = New XYZ(1, 1, 1)
        Dim trasformvector As XYZ = moveVector.Normalize() * lenght / 304.8
        Dim movetransform As Transform = Transform.CreateTranslation(trasformvector)
        Dim movedsolid As Solid = SolidUtils.CreateTransformed(solidgrahpy, movetransform)
        If movedsolid Is Nothing Then
            Return solidgrahpy
        Else
            Return movedsolid
        End If
    End Function
    ''' <summary>
    ''' Like the other ScaleBasicsSolid, but it works on a supplied solid and always derives the
    ''' scale: the board formula for boards and 1.005 for every other class.
    ''' </summary>
    Shared Function ScaleBasicsSolid(elem As Element, originalSolid As Solid) As Solid
        If originalSolid Is Nothing OrElse originalSolid.Volume < 0.0001 Then
            Return Nothing
        End If
        Dim transform As Transform = elem.BoundingBox(CType(PubModule.m_doc.GetElement(elem.OwnerViewId), View)).Transform
        Dim ptCenter As XYZ = originalSolid.ComputeCentroid
        Dim classname As String = GetComponentClassName(elem, elem.Document, ComponentClassify)
        Dim scale As Double = 1
        If classname = BoardName Then
            scale = (originalSolid.Volume + 0.03) / originalSolid.Volume
        Else
            scale = 1.005
        End If
        Dim newtransform As Transform = transform.ScaleBasis(scale)
        Dim newsolid As Solid = SolidUtils.CreateTransformed(originalSolid, newtransform)
        Dim solid As Solid = Nothing
        If Not newsolid Is Nothing Then
            Dim newptGeneralCurve As XYZ = newsolid.ComputeCentroid
            Dim movetransform As Transform = Transform.CreateTranslation(ptCenter - newptGeneralCurve)
            newsolid = SolidUtils.CreateTransformed(newsolid, movetransform)
            solid = newsolid
        End If
        Return solid
    End Function
    ''' <summary>
    ''' Returns Ori moved by ver times len, so the distance equals len only for a unit vector.
    ''' </summary>
    Private Shared Function GetExpentXYZ(ByVal Ori As XYZ, ByVal ver As XYZ, ByVal len As Double) As XYZ
        Dim pt As XYZ = Ori + ver * len
        Return pt
    End Function
    ''' <summary>
    ''' Builds an axis-aligned box from the bounding box's Min and Max shifted by its transform
    ''' origin, grown by offset millimetres on every side. Any rotation in the transform is not
    ''' applied. Example: Min (0, 0, 0), Max (1, 1, 1), origin 0, offset 304.8 gives -1 to 2 on each
    ''' axis and a 3 ft extrusion up from minz.
    ''' </summary>
    Shared Function CreateBoxSolid(box As BoundingBoxXYZ, Optional ByVal offset As Double = 0) As Solid
        offset = offset / 304.8
        Dim minx As Double = box.Min.X + box.Transform.Origin.X - offset
        Dim miny As Double = box.Min.Y + box.Transform.Origin.Y - offset
        Dim minz As Double = box.Min.Z + box.Transform.Origin.Z - offset

        Dim maxx As Double = box.Max.X + box.Transform.Origin.X + offset
        Dim maxy As Double = box.Max.Y + box.Transform.Origin.Y + offset
        Dim maxz As Double = box.Max.Z + box.Transform.Origin.Z + offset
        Dim sz As Double = minz
        Dim line1 As Line = Line.CreateBound(New XYZ(minx, miny, sz), New XYZ(minx, maxy, sz))
        Dim line2 As Line = Line.CreateBound(New XYZ(minx, maxy, sz), New XYZ(maxx, maxy, sz))
        Dim line3 As Line = Line.CreateBound(New XYZ(maxx, maxy, sz), New XYZ(maxx, miny, sz))
        Dim line4 As Line = Line.CreateBound(New XYZ(maxx, miny, sz), New XYZ(minx, miny, sz))
        Dim cvl As CurveLoop = New CurveLoop()
        cvl.Append(line1)
        cvl.Append(line2)
        cvl.Append(line3)
        cvl.Append(line4)
        Dim thickns As Double = maxz - minz
        Dim slimit As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(New List(Of CurveLoop)({cvl}), XYZ.BasisZ, thickns)
        Return slimit
    End Function
    ''' <summary>
    ''' Returns Nothing and any solid with positive volume unchanged. A solid without positive
    ''' volume is unioned with a box 100 mm larger than its bounding box on every side. If that box
    ''' cannot be built, the input comes back unchanged.
    ''' </summary>
    Shared Function CreateSolid(solid As Solid) As Solid
        If solid Is Nothing OrElse solid.Volume > 0 Then Return solid
        Dim jjSolid = CreateBoxSolid(solid.GetBoundingBox, 100)
        Dim jjSolid1 = CreateBoxSolid(solid.GetBoundingBox, 50)
        If jjSolid Is Nothing Then Return solid
        Return Intersect.GetUnionSolidNotTry(solid, jjSolid)
    End Function
End Class
