' Creates Revit dimensions for column family instances. For each instance it takes the largest
' solid and finds its upward-facing face, dimensions two of that face's edges, then dimensions the
' gap to the nearest neighbouring column that shares a wall with it. Button clicks hand the work
' to an external event. Each run picks elements, makes sure a dedicated dimension type exists, and
' then calls NewPoleGzDimension once per element. finishedHashSet records the column pairs already
' dimensioned during a run and is cleared when the run ends, so a pair is dimensioned at most once
' per run.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Public Class DimensionPoleGzForm
    Dim doc As Document
    ''' <summary>
    ''' Keys are the two element id strings joined with the lower integer id first, so a pair gives
    ''' the same key whichever column is processed first.
    ''' </summary>
    Dim finishedHashSet As New HashSet(Of String)
    Public Sub New(doc As Document)

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.doc = doc
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' The work is queued through RevitDevHelper's external event rather than run in the click
        ' handler, because model changes from a modeless form need a Revit API context.
        RevitDevHelper.ExterEventHandler.Raise(AddressOf SelectPoleGzNewDimension)
    End Sub

    Private Sub RaiseMethod(uiapp As UIApplication)
        Dim eleLst = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "构造柱")

        Dim dimType = GetDimensionType()
        ' Each returned item is cast to FamilyInstance by the For Each. No per-element Try is
        ' used, so one failing element ends the loop.
        For Each ele As FamilyInstance In eleLst
            NewPoleGzDimension(ele, dimType)
        Next
        finishedHashSet.Clear()
    End Sub

    Sub SelectPoleGzNewDimension(uiapp As UIApplication)
        Try
            ' PoleGzSelectFilter limits what can be picked. Pressing Esc raises
            ' OperationCanceledException, which the empty Catch below turns into a silent cancel.
            Dim eles = uiapp.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New PoleGzSelectFilter, "框选构造柱图元以生成相应尺寸标记")

            ' Fetched once before the loop. GetDimensionType may open its own transaction, so it
            ' has to run before NewPoleGzDimension opens one.
            Dim dimType = GetDimensionType()
            For Each r In eles
                Dim ele As FamilyInstance = doc.GetElement(r)
                ' A failure on one element is ignored, so the rest of the selection is still
                ' dimensioned. That element's own transaction is rolled back when its Using block
                ' is disposed without Commit.
                Try
                    NewPoleGzDimension(ele, dimType)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
        Catch ex As Exception
            TaskDialog.Show("错误", ex.Message)
        Finally
            ' Clearing in Finally empties the pair set after success, cancel or error alike.
            finishedHashSet.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' 获取图元所有实体
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Shared Function GetSolidDictionary(ByVal elem As Element) As Dictionary(Of Solid, Boolean)
        ' Maps each solid to True when it came from inside a GeometryInstance, meaning symbol
        ' coordinates, or to False when it came directly from the element, meaning model
        ' coordinates.
        Dim dic As Dictionary(Of Solid, Boolean) = New Dictionary(Of Solid, Boolean)()
        Dim geoOptions = New Options()
        ' References are required because edges of these solids are later passed to NewDimension.
        geoOptions.ComputeReferences = True
        geoOptions.IncludeNonVisibleObjects = True

        Dim elemGeo = elem.Geometry(geoOptions)
        If elemGeo Is Nothing Then Return Nothing

        '获取所有实体（包括嵌套族）
        GetSolidsDicFromGeometryObject(elemGeo, dic)

        Return dic
    End Function
    ''' <summary>
    ''' 获取集合体所有实体
    ''' </summary>
    ''' <param name="geoElem"></param>
    ''' <param name="dic"></param>
    Public Shared Sub GetSolidsDicFromGeometryObject(ByVal geoElem As GeometryElement, ByRef dic As Dictionary(Of Solid, Boolean),
                                                     Optional isFromInstance As Boolean = False)
        ' Recurses into nested instances and passes True, so every solid found below an instance
        ' is flagged as symbol-local. Solids with no faces, or with an absolute volume under the
        ' threshold, are skipped.
        For Each geoObj As GeometryObject In geoElem

            Dim geoInstance = TryCast(geoObj, GeometryInstance)
            If geoInstance IsNot Nothing Then
                Dim geoOptions = New Options()
                geoOptions.ComputeReferences = True

                ' GetSymbolGeometry gives untransformed symbol geometry, which is why the flag is
                ' carried along and callers apply the instance transform themselves.
                Dim instanceGeo = geoInstance.GetSymbolGeometry()
                GetSolidsDicFromGeometryObject(instanceGeo, dic, True)
            Else
                Dim geoSolid = TryCast(geoObj, Solid)
                If geoSolid IsNot Nothing AndAlso geoSolid.Faces.Size > 0 Then
                    If Math.Abs(geoSolid.Volume) < 0.0032808398950131233 Then Continue For
                    ' Add throws if the same Solid object is met twice.
                    dic.Add(geoSolid, isFromInstance)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' 获取图元所有实体
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Shared Function GetSolids(ByVal elem As Element) As Solid()
        ' Starts as Nothing, so an element with geometry but no qualifying solid returns Nothing,
        ' not an empty array.
        Dim solids() As Solid = Nothing
        Dim geoOptions = New Options()
        geoOptions.ComputeReferences = True
        geoOptions.IncludeNonVisibleObjects = True

        Dim elemGeo = elem.Geometry(geoOptions)
        If elemGeo Is Nothing Then Return Nothing

        '获取所有实体（包括嵌套族）
        GetSolidsFromGeometryObject(elemGeo, solids)

        Return solids
    End Function
    ''' <summary>
    ''' 获取集合体所有实体
    ''' </summary>
    ''' <param name="geoElem"></param>
    ''' <param name="solids"></param>
    Public Shared Sub GetSolidsFromGeometryObject(ByVal geoElem As GeometryElement, ByRef solids() As Solid)
        For Each geoObj As GeometryObject In geoElem

            Dim geoInstance = TryCast(geoObj, GeometryInstance)
            If geoInstance IsNot Nothing Then
                Dim geoOptions = New Options()
                geoOptions.ComputeReferences = True

                Dim instanceGeo = geoInstance.GetSymbolGeometry()
                GetSolidsFromGeometryObject(instanceGeo, solids)
            Else
                Dim geoSolid = TryCast(geoObj, Solid)
                If geoSolid IsNot Nothing AndAlso geoSolid.Faces.Size > 0 Then
                    If Math.Abs(geoSolid.Volume) < 0.0032808398950131233 Then Continue For
                    ' The array grows by one slot per solid, with ReDim Preserve copying it each
                    ' time, and the new solid fills the last slot. No symbol-local flag is kept
                    ' here.
                    If solids Is Nothing Then
                        ReDim solids(0)
                    Else
                        ReDim Preserve solids(solids.Length)
                    End If
                    solids(solids.Length - 1) = geoSolid
                End If
            End If
        Next
    End Sub

    Private Function GetDimensionType() As DimensionType
        ' Looked up by exact name and created only when absent, so later runs reuse the same type
        ' and its settings.
        Dim dimensionTypeName = "构造柱尺寸标注"
        Dim dimType As DimensionType = New FilteredElementCollector(doc).OfClass(GetType(DimensionType)).FirstOrDefault(
                Function(d) d.Name.Equals(dimensionTypeName))
        If dimType Is Nothing Then

            ' The template is the first type in the linear dimension family whose name starts with
            ' the given prefix. If none matches, temple is Nothing and Duplicate throws.
            Dim temple As DimensionType = New FilteredElementCollector(doc).OfClass(GetType(DimensionType)).FirstOrDefault(
                Function(d As DimensionType) d.FamilyName.Equals("线性尺寸标注样式") AndAlso d.Name.StartsWith("对角线"))
            ' This opens its own transaction, so it must be called while no other transaction is
            ' open on doc.
            Using ts As New Transaction(doc)
                ts.Start("new dimensiontype")
                dimType = temple.Duplicate(dimensionTypeName)
                ' Parameters are found by their displayed names, and each Set is skipped when a
                ' name is not found, leaving the template's value. Values are in Revit internal
                ' units.
                Dim para = dimType.LookupParameter("文字大小")
                If para IsNot Nothing Then para.Set(0.0032808398950131233)
                para = dimType.LookupParameter("尺寸界线延伸")
                If para IsNot Nothing Then para.Set(0.008202099737532808)
                para = dimType.LookupParameter("尺寸界线控制点")
                If para IsNot Nothing Then para.Set(0)
                para = dimType.LookupParameter("尺寸界线与图元的间隙")
                If para IsNot Nothing Then para.Set(0.0)
                para = dimType.LookupParameter("颜色")
                If para IsNot Nothing Then para.Set(65280)
                ts.Commit()
            End Using
        End If
        Return dimType
    End Function

    Private Sub NewPoleGzDimension_bak(elem As FamilyInstance, dimType As DimensionType)
        Dim solids = GetSolidDictionary(elem)
        Dim topSolid = solids.OrderByDescending(Function(s) s.Key.Volume).FirstOrDefault
        For Each f In topSolid.Key.Faces
            Dim upFace = TryCast(f, Face)
            If upFace.ComputeNormal(New UV).Normalize.IsAlmostEqualTo(XYZ.BasisZ) Then
                Dim elloops = upFace.EdgeLoops
                Dim lst As New List(Of Edge)
                For Each eloop As EdgeArray In elloops
                    For Each e As Edge In eloop
                        lst.Add(e)
                    Next
                Next
                ' Face centre in model coordinates. The instance transform is applied here
                ' whatever the solid's origin.
                Dim bfv = (elem.GetTransform.OfPoint(upFace.Evaluate(0.5 * (upFace.GetBoundingBox.Max + upFace.GetBoundingBox.Min))))
                Dim edges = lst.OrderByDescending(Function(c) c.Evaluate(0.5).Y).ThenBy(
                    Function(l) l.Evaluate(0.5).X)

                Using ts As New Transaction(doc)
                    ts.Start("new dimension")

                    For i As Integer = 0 To 1
                        Dim elewall = TryCast(edges(i), Edge)
                        Dim ref1 = New ReferenceArray()
                        Dim wallline As Line = elewall.AsCurve()
                        Dim p1 = wallline.GetEndPoint(0)
                        Dim p2 = wallline.GetEndPoint(1)

                        ref1.Append(elewall.GetEndPointReference(0))
                        ref1.Append(elewall.GetEndPointReference(1))
                        Dim newp1 = elem.GetTransform().OfPoint(p1)
                        Dim newp2 = elem.GetTransform().OfPoint(p2)
                        Dim bb As Line = Line.CreateBound(newp1, newp2)
                        Dim bfv2 = (bb.Project(bfv).XYZPoint - bfv).Normalize
                        Dim newp11 = newp1.Add(0.5 * bfv2)
                        Dim newp22 = newp2.Add(0.5 * bfv2)
                        Dim dimen1 = doc.Create.NewDimension(doc.ActiveView, Line.CreateBound(newp11, newp22), ref1, dimType)


                    Next
                    NewDimensionBetweenPoleGz(elem, dimType)
                    ts.Commit()
                End Using
            End If
        Next
    End Sub

    Private Sub NewPoleGzDimension(elem As FamilyInstance, dimType As DimensionType)
        ' A single transaction covers the edge dimensions and the neighbour dimensions. If
        ' anything throws, disposing without Commit rolls all of them back, including the unjoins.
        Using ts As New Transaction(doc)
            ts.Start("new dimension")

            Dim upFace As Face
            Dim isFromInstance = False
            ' GetUpFaceInfo also unjoins the column from joined elements. That is a model change,
            ' which is why it sits inside the open transaction.
            Dim dic = GetUpFaceInfo(elem, upFace, isFromInstance)
            Dim bb = upFace.GetBoundingBox
            Dim bfv As XYZ
            If isFromInstance Then
                ' Centre of the face's UV bounding box, evaluated on the face. It is moved into
                ' model space only when the face came from symbol geometry, matching how
                ' GetUpFaceInfo placed the edges.
                bfv = (elem.GetTransform.OfPoint(upFace.Evaluate(0.5 * (bb.Max + bb.Min))))
            Else
                bfv = (upFace.Evaluate(0.5 * (bb.Max + bb.Min)))
            End If

            ' Dropped to Z=0 because the dictionary's edge lines are flattened to Z=0. Otherwise
            ' the offset vector below would gain a vertical part.
            bfv = bfv.Add(New XYZ(0, 0, -bfv.Z))
            ' Sorted by midpoint Y rounded to 2 places, descending, then by X ascending. For a 1x1
            ' square centred at the origin, the midpoints (0,0.5), (-0.5,0), (0.5,0) and (0,-0.5)
            ' sort as top, left, right, bottom, so i=0 and i=1 take the top and left edges. At
            ' least two edges must exist.
            Dim edges = dic.OrderByDescending(Function(c) Math.Round(c.Key.Y, 2)).ThenBy(
                Function(l) l.Key.X)


            For i As Integer = 0 To 1
                Dim kvp = edges(i)
                Dim ref1 = New ReferenceArray()
                Dim wallline As Line = kvp.Value.Key
                Dim p1 = wallline.GetEndPoint(0)
                Dim p2 = wallline.GetEndPoint(1)

                ' The references are the real face edge's end points, so the dimension measures
                ' that edge, while its placement uses the flattened line.
                ref1.Append(kvp.Value.Value.GetEndPointReference(0))
                ref1.Append(kvp.Value.Value.GetEndPointReference(1))

                ' Unit vector from the face centre to its closest point on the bounded edge line,
                ' pointing outward. Adding it shifts the dimension line one unit away from the
                ' column.
                Dim bfv2 = (wallline.Project(bfv).XYZPoint - bfv).Normalize
                Dim newp11 = p1.Add(bfv2)
                Dim newp22 = p2.Add(bfv2)
                ' Line.CreateBound rejects lines that are too short, so such edges are skipped.
                If newp11.DistanceTo(newp22) < 0.005 Then
                    Continue For
                End If
                Dim dimen1 = doc.Create.NewDimension(doc.ActiveView, Line.CreateBound(newp11, newp22), ref1, dimType)
            Next
            NewDimensionBetweenPoleGz(elem, dimType)
            ts.Commit()
        End Using
    End Sub

    Private Sub NewDimensionBetweenPoleGz(elem As FamilyInstance, dimType As DimensionType)
        Dim eleIdLst As New List(Of ElementId)
        eleIdLst.Add(elem.Id)
        Dim bb1 = elem.BoundingBox(doc.ActiveView)
        ' The X and Y padding of 0.01 grows each box, while the negative Z shrinks it by 0.01 at
        ' top and bottom. Touching walls are still found, but boxes that only meet at a level are
        ' not.
        Dim tmp = New XYZ(0.01, 0.01, -0.01)
        Dim bb1outline = New Outline(bb1.Min - tmp, bb1.Max + tmp)
        Dim bbfilter = New BoundingBoxIntersectsFilter(bb1outline)
        Dim eleFilter = New ExclusionFilter(eleIdLst)
        ' Walls whose bounding box intersects this column's padded box. eleFilter later keeps the
        ' column itself out of the neighbour search.
        Dim elems = New FilteredElementCollector(doc).OfClass(GetType(Wall)).WherePasses(bbfilter)

        Dim isFromInstance = False
        Dim upFace As Face
        Dim dic = GetUpFaceInfo(elem, upFace, isFromInstance)
        Dim openCenterPnt = CType(elem.Location, LocationPoint).Point

        Dim openCenterPntNoZ = New XYZ(openCenterPnt.X, openCenterPnt.Y, 0)
        For Each ele In elems

            Dim bb2 = ele.BoundingBox(doc.ActiveView)
            Dim bb2outline = New Outline(bb2.Min - tmp, bb2.Max + tmp)
            Dim bbfilter2 = New BoundingBoxIntersectsFilter(bb2outline)

            ' For each wall, this finds other family instances near it whose 构件类型 property reads
            ' 构造柱. They are ordered by plan distance, with Z removed, from this column's location.
            Dim elesBetweenWalAndOpening = From f In New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).WherePasses(eleFilter).WherePasses(bbfilter2)
                                           Where RevitLibIxreVik.RevitDBOClass.GetPropertyValue(f, "构件类型", doc) = "构造柱"
                                           Order By CType(f.Location, LocationPoint).Point.Add(New XYZ(0, 0, -CType(f.Location, LocationPoint).Point.Z)).DistanceTo(openCenterPntNoZ)

            ' Count runs the query. Walls with no such neighbour are skipped.
            If elesBetweenWalAndOpening Is Nothing OrElse elesBetweenWalAndOpening.Count <= 0 Then Continue For

            For Each ele2 As FamilyInstance In elesBetweenWalAndOpening

                Dim key As String = String.Empty
                ' Example: for ids 120 and 45 the key is "45120", whichever column is elem.
                If ele2.Id.IntegerValue < elem.Id.IntegerValue Then
                    key = ele2.Id.ToString & elem.Id.ToString
                Else
                    key = elem.Id.ToString & ele2.Id.ToString
                End If
                If finishedHashSet.Contains(key) = False Then

                    finishedHashSet.Add(key)

                    Dim bb3 = ele2.BoundingBox(doc.ActiveView)
                    Dim bb3outline = New Outline(bb3.Min - tmp, bb3.Max + tmp)
                    Dim bbfilter3 = New BoundingBoxIntersectsFilter(bb3outline)
                    ' The nearest candidate is used only if its own padded box also touches this
                    ' same wall, so both columns sit on one wall.
                    Dim wallColle = New FilteredElementCollector(doc).OfClass(GetType(Wall)).WherePasses(bbfilter3)
                    Dim result = wallColle.Any(Function(wal) wal.Id = ele.Id)
                    If result Then
                        Dim ele2CenterPnt = CType(ele2.Location, LocationPoint).Point

                        Dim ele2CenterPntNoZ = New XYZ(ele2CenterPnt.X, ele2CenterPnt.Y, 0)
                        Dim isFromInstance2 = False
                        Dim face2 As Face
                        Dim dic2 = GetUpFaceInfo(ele2, face2, isFromInstance)

                        ' Takes this column's edge whose midpoint is nearest the neighbour, and
                        ' the neighbour's edge nearest this column: the two facing edges.
                        Dim edges = dic.OrderBy(Function(c) c.Key.DistanceTo(ele2CenterPnt)).FirstOrDefault
                        Dim edges2 = dic2.OrderBy(Function(c) c.Key.DistanceTo(openCenterPnt)).FirstOrDefault
                        ' Only parallel facing edges are dimensioned. Otherwise nothing is
                        ' created, but the pair's key stays in the set for this run.
                        If ComponentFunctionLib.GeometryMath.IsParallelLine(edges.Value.Key, edges2.Value.Key) Then
                            ' Offset is one unit plus half the edge length. For an edge 0.8 long,
                            ' the dimension line sits 1.4 from the edges.
                            Dim i = 1 + 0.5 * edges.Value.Key.Length
                            ' edgesv is where this edge's midpoint projects onto the neighbour's
                            ' edge, so perpVec points across the gap toward the neighbour.
                            Dim edgesv = edges2.Value.Key.Project(edges.Key).XYZPoint
                            Dim perpVec = (edgesv - edges.Key).Normalize
                            Dim cross = XYZ.BasisX.CrossProduct(perpVec)
                            Dim ang = XYZ.BasisX.AngleTo(perpVec)
                            Dim p11, p22 As XYZ
                            ' When perpVec lies along X, with the cross product's Z near zero, the
                            ' line shifts along +Y. Otherwise perpVec is turned 90 degrees about
                            ' +Z or -Z, depending on the sign of cross.Z and the angle to X, so
                            ' the shift stays perpendicular to the gap.
                            If Math.Abs(cross.Z) < 0.01 Then
                                p11 = edges.Key.Add(i * XYZ.BasisY)
                                p22 = edgesv.Add(i * XYZ.BasisY)
                            Else
                                If cross.Z > 0 Then
                                    If ang >= 0 AndAlso Math.Abs(ang - (Math.PI / 2)) <= 0.01 Then
                                        ' OfPoint works for a direction here because the rotation
                                        ' axis passes through the origin with no translation.
                                        ' Example: perpVec (0,1,0) gives cross.Z=1 and an angle of
                                        ' pi/2, so v becomes (-1,0,0) and the line shifts along
                                        ' -X.
                                        Dim v = Transform.CreateRotation(XYZ.BasisZ, Math.PI / 2).OfPoint(perpVec)
                                        p11 = edges.Key.Add(i * v)
                                        p22 = edgesv.Add(i * v)
                                    Else
                                        Dim v = Transform.CreateRotation(-XYZ.BasisZ, Math.PI / 2).OfPoint(perpVec)
                                        p11 = edges.Key.Add(i * v)
                                        p22 = edgesv.Add(i * v)
                                    End If
                                Else
                                    ' Below the threshold angle the vector turns counterclockwise
                                    ' seen from above; at or above it, clockwise.
                                    If ang >= 0 AndAlso ang < 1.5393804002589986 Then
                                        Dim v = Transform.CreateRotation(XYZ.BasisZ, Math.PI / 2).OfPoint(perpVec)
                                        p11 = edges.Key.Add(i * v)
                                        p22 = edgesv.Add(i * v)
                                    Else
                                        Dim v = Transform.CreateRotation(-XYZ.BasisZ, Math.PI / 2).OfPoint(perpVec)
                                        p11 = edges.Key.Add(i * v)
                                        p22 = edgesv.Add(i * v)
                                    End If
                                End If
                            End If
                            If p11.DistanceTo(p22) < 0.005 Then
                                Continue For
                            End If
                            Dim dimLine = Line.CreateBound(p11, p22)
                            Dim ref1 = New ReferenceArray()
                            ' Whole-edge references make the dimension measure the distance
                            ' between the two parallel edges.
                            ref1.Append(edges.Value.Value.Reference)
                            ref1.Append(edges2.Value.Value.Reference)

                            Dim dimen1 = doc.Create.NewDimension(doc.ActiveView, dimLine, ref1, dimType)
                        End If
                    End If
                End If
                ' Leaves after the nearest candidate, whether or not a dimension was made.
                Exit For
            Next


        Next
    End Sub

    Private Function GetUpFaceInfo(elem As FamilyInstance, ByRef upFace As Face,
                                   ByRef isFromInstance As Boolean) As Dictionary(Of XYZ, KeyValuePair(Of Line, Edge))
        ' Unjoins every joined element and regenerates, so the solids read next are not altered by
        ' joins. This changes the model and needs an open transaction.
        Dim eleIdLst = JoinGeometryUtils.GetJoinedElements(doc, elem)

        If eleIdLst IsNot Nothing AndAlso eleIdLst.Count > 0 Then
            For Each ele As ElementId In eleIdLst
                Dim e = doc.GetElement(ele)
                JoinGeometryUtils.UnjoinGeometry(doc, elem, e)
            Next
            doc.Regenerate()
        End If
        Dim solids = GetSolidDictionary(elem)
        ' The largest-volume solid is taken as the column body. Its flag says whether its
        ' coordinates are symbol-local.
        Dim topSolid = solids.OrderByDescending(Function(s) s.Key.Volume).FirstOrDefault
        isFromInstance = topSolid.Value
        Dim dic As New Dictionary(Of XYZ, KeyValuePair(Of Line, Edge))

        For Each f In topSolid.Key.Faces
            Dim ff = TryCast(f, Face)
            ' Upward faces are those whose normal at UV (0,0) is +Z. If several match, upFace ends
            ' as the last one and the edges of all of them go into the dictionary.
            If ff.ComputeNormal(New UV).Normalize.IsAlmostEqualTo(XYZ.BasisZ) Then
                upFace = ff
                Dim elloops = ff.EdgeLoops

                For Each eloop As EdgeArray In elloops
                    For Each e As Edge In eloop
                        Dim c = e.AsCurve()
                        Dim pnt1 As XYZ
                        Dim pnt2 As XYZ
                        ' Symbol-local points are moved into model space, and every line is then
                        ' flattened to Z=0.
                        If topSolid.Value Then
                            pnt1 = elem.GetTransform().OfPoint(c.GetEndPoint(0))
                            pnt2 = elem.GetTransform().OfPoint(c.GetEndPoint(1))
                        Else
                            pnt1 = c.GetEndPoint(0)
                            pnt2 = c.GetEndPoint(1)
                        End If
                        Dim edgeLine = Line.CreateBound(New XYZ(pnt1.X, pnt1.Y, 0), New XYZ(pnt2.X, pnt2.Y, 0))
                        Dim pointOnLine = edgeLine.Evaluate(0.5, True)
                        ' The key is the flattened midpoint rounded to 6 places. Two edges with
                        ' the same rounded midpoint would make Add throw.
                        dic.Add(New XYZ(Math.Round(pointOnLine.X, 6), Math.Round(pointOnLine.Y, 6), 0), New KeyValuePair(Of Line, Edge)(edgeLine, e))
                    Next
                Next
            End If
        Next

        Return dic
    End Function
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        RevitDevHelper.ExterEventHandler.Raise(
            Sub(uiapp As UIApplication)
                Try
                    ' No selection filter and no cancel handling here. The picked Element is
                    ' converted to FamilyInstance at the NewPoleGzDimension call.
                    Dim ref = uiapp.ActiveUIDocument.Selection.PickObject(ObjectType.Element)
                    Dim ele = doc.GetElement(ref)
                    Dim dimType = GetDimensionType()
                    NewPoleGzDimension(ele, dimType)
                Finally
                    finishedHashSet.Clear()
                End Try
            End Sub
            )
    End Sub
End Class
