' Builds Revit Solid geometry for parts of model elements by reading element geometry through
' CalcGeometry3D.GetSolids at Fine detail and merging it with Global.Intersect.GetUnionSolid.
' Three functions first move into a named nested subcomponent, then return the solid with a named
' graphics style, or else the largest one. The others rebuild or extend geometry: a rectangular
' extrusion sized from type parameters, a beam union grown by side extrusions up to its highest
' horizontal edge, and a union filled from intermediate horizontal faces up to a top level. Every
' lookup goes through PubModule.m_doc, so that must be the document holding the element.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports ComponentLib
Imports RevitLib

Partial Public Class BaseGraphy

    ''' <summary>
    ''' 获取筒梁侧零件
    ''' </summary>
    Protected Function GetYZLSolid(ByVal elem As Element) As Solid
        ' YZBody holds the solid whose graphics style matches. ReturnSolid tracks the largest
        ' volume seen so far and is used as the fallback.
        Dim YZBody As Solid = Nothing
        Dim ReturnSolid As Solid = Nothing

        '获取筒梁零件
        If TypeOf (elem) Is FamilyInstance Then

            ' Only the first subcomponent whose family name equals the text exactly is used. If
            ' none matches, elem stays the outer element and its own geometry is read.
            For Each idPart As ElementId In DirectCast(elem, FamilyInstance).GetSubComponentIds
                Dim subCpent As FamilyInstance = PubModule.m_doc.GetElement(idPart)
                If subCpent.Symbol.FamilyName = "Tube Beam-Longitudinal" Then
                    elem = subCpent
                    Exit For
                End If
            Next

        End If

        ' A Nothing result ends the lookup. An empty array falls through to the final check and
        ' returns Nothing, because neither candidate was ever set.
        Dim solids As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        If solids Is Nothing Then Return Nothing
        For Each solid As Solid In solids
            ' The volume fallback is updated before the style test. Example with volumes 2, 5, 3
            ' and no style match: ReturnSolid becomes 2, then 5, and 5 is returned.
            If ReturnSolid Is Nothing OrElse ReturnSolid.Volume < solid.Volume Then ReturnSolid = solid
            Dim gs As GraphicsStyle = PubModule.m_doc.GetElement(solid.GraphicsStyleId)
            If gs IsNot Nothing AndAlso gs.Name = "Tube Beam" Then
                YZBody = solid
                Exit For
            End If
        Next

        ' A style match always wins over volume, even when a larger unstyled solid was seen before
        ' it.
        If YZBody Is Nothing Then
            Return ReturnSolid
        Else
            Return YZBody
        End If
    End Function


    ''' <summary>
    ''' 获取筒壁侧零件
    ''' </summary>
    ''' <param name="elem">板节点的FamilyInstance</param>
    Protected Function GetYZBSolid(ByVal elem As Element) As Solid
        ' Same pattern as GetYZLSolid, but it targets the subcomponent family "Tube Beam-End" and
        ' the graphics style "Tube Wall Beam".
        Dim YZBSolid As Solid = Nothing
        Dim ReturnSolid As Solid = Nothing

        If TypeOf (elem) Is FamilyInstance Then

            For Each idPart As ElementId In DirectCast(elem, FamilyInstance).GetSubComponentIds
                Dim subCpent As FamilyInstance = PubModule.m_doc.GetElement(idPart)
                If subCpent.Symbol.FamilyName = "Tube Beam-End" Then
                    elem = subCpent
                    Exit For
                End If
            Next

        End If

        Dim solids As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        If solids Is Nothing Then Return Nothing
        For Each solid As Solid In solids
            If ReturnSolid Is Nothing OrElse ReturnSolid.Volume < solid.Volume Then ReturnSolid = solid
            Dim gs As GraphicsStyle = PubModule.m_doc.GetElement(solid.GraphicsStyleId)
            If gs IsNot Nothing AndAlso gs.Name = "Tube Wall Beam" Then
                YZBSolid = solid
                Exit For
            End If
        Next

        If YZBSolid Is Nothing Then
            Return ReturnSolid
        Else
            Return YZBSolid
        End If
    End Function

    ''' <summary>
    ''' 获取筒壁侧零件
    ''' </summary>
    ''' <param name="elem">板节点的FamilyInstance</param>
    Protected Function GetYZKTBSolid(ByVal elem As Element) As Solid
        Dim YZBSolid As Solid = Nothing
        Dim ReturnSolid As Solid = Nothing

        If TypeOf (elem) Is FamilyInstance Then

            For Each idPart As ElementId In DirectCast(elem, FamilyInstance).GetSubComponentIds
                Dim subCpent As FamilyInstance = PubModule.m_doc.GetElement(idPart)
                ' Contains is used here rather than an exact match, so any family name that
                ' includes this text is accepted. The first such subcomponent wins.
                If subCpent.Symbol.FamilyName.Contains("Tube Wall Beam Little") Then
                    elem = subCpent
                    Exit For
                End If
            Next

        End If

        Dim solids As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        If solids Is Nothing Then Return Nothing
        For Each solid As Solid In solids
            If ReturnSolid Is Nothing OrElse ReturnSolid.Volume < solid.Volume Then ReturnSolid = solid
            Dim gs As GraphicsStyle = PubModule.m_doc.GetElement(solid.GraphicsStyleId)
            ' Uses the same style name as GetYZBSolid, so the two differ only in which
            ' subcomponent they descend into.
            If gs IsNot Nothing AndAlso gs.Name = "Tube Wall Beam" Then
                YZBSolid = solid
                Exit For
            End If
        Next

        If YZBSolid Is Nothing Then
            Return ReturnSolid
        Else
            Return YZBSolid
        End If
    End Function

    ''' <summary>
    ''' 获取密柱侧面零件
    ''' </summary>
    Public Function GetMYCBoadySolid(ByVal pole As Element) As Solid
        Dim jsjSolid As Solid = Nothing
        ' The union of all pole solids is the starting result and is returned unchanged if
        ' anything in the Try block throws.
        jsjSolid = Global.Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(pole, False, ViewDetailLevel.Fine))
        ' Bounding box Min and Max are in the box's own coordinates, so only the Z offset of the
        ' transform origin is added to get the model elevation. The difference of the two gives
        ' the extrusion height.
        Dim maxZ1 As Double = jsjSolid.GetBoundingBox().Max.Z + jsjSolid.GetBoundingBox().Transform.Origin.Z
        Dim minZ1 As Double = jsjSolid.GetBoundingBox().Min.Z + jsjSolid.GetBoundingBox().Transform.Origin.Z
        Dim height = maxZ1 - minZ1
        Try
            ' A pole without a LocationPoint fails this cast, and the Catch then returns the plain
            ' union solid.
            Dim locPnt As XYZ = CType(pole.Location, LocationPoint).Point
            Dim rotAngle As Double = CType(pole.Location, LocationPoint).Rotation
            ' Each size is read from the type element under a primary name and, if that is
            ' missing, a second name. If both are missing, AsDouble throws and the union solid is
            ' returned.
            Dim sectionLengthParam = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(pole.GetTypeId()), "Pole Body-Effective length of cross section")
            If sectionLengthParam Is Nothing Then
                sectionLengthParam = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(pole.GetTypeId()),
                                                                        "a  Cross section length")
            End If
            Dim sectionWidthParam = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(pole.GetTypeId()),
                                                                       "Pole Body-Effective width of cross section")
            If sectionWidthParam Is Nothing Then
                sectionWidthParam = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(pole.GetTypeId()),
                                                                       "Cross section width b")
            End If
            ' Rotates about the vertical axis through the location point by the instance rotation,
            ' so the rectangle follows the placed orientation.
            Dim tran = Transform.CreateRotationAtPoint(XYZ.BasisZ, rotAngle, locPnt)
            '获取矩形截面尺寸
            Dim baoduX As Double = sectionLengthParam.AsDouble
            Dim baoduY As Double = sectionWidthParam.AsDouble


            ' The rectangle is built axis-aligned around the location point at minZ1 and then
            ' rotated. Example: length 2 and width 1 at the origin with a 90° rotation move corner
            ' (-1, -0.5) to (0.5, -1).
            Dim x = baoduX / 2
            Dim y = baoduY / 2
            Dim crvLoop As New CurveLoop
            ' Five entries are created so the last can repeat the first and close the loop. The
            ' loop below then makes four bound lines.
            Dim arrVertex As XYZ() = New XYZ(4) {}
            arrVertex(0) = New XYZ(locPnt.X - x, locPnt.Y - y, minZ1) : arrVertex(0) = tran.OfPoint(arrVertex(0))
            arrVertex(1) = New XYZ(locPnt.X + x, locPnt.Y - y, minZ1) : arrVertex(1) = tran.OfPoint(arrVertex(1))
            arrVertex(2) = New XYZ(locPnt.X + x, locPnt.Y + y, minZ1) : arrVertex(2) = tran.OfPoint(arrVertex(2))
            arrVertex(3) = New XYZ(locPnt.X - x, locPnt.Y + y, minZ1) : arrVertex(3) = tran.OfPoint(arrVertex(3))
            arrVertex(4) = arrVertex(0)

            Dim l As Line
            For i = 0 To arrVertex.Length - 2
                l = Line.CreateBound(arrVertex(i), arrVertex(i + 1))
                crvLoop.Append(l)
            Next
            ' Extruding up by height makes the box span minZ1 to maxZ1. It replaces the union only
            ' when creation returns a solid.
            Dim jsjSolid1 As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(New List(Of CurveLoop) From {crvLoop}, XYZ.BasisZ, height)
            If jsjSolid1 IsNot Nothing Then
                jsjSolid = jsjSolid1
            End If

        Catch ex As Exception

            Return jsjSolid
        End Try
        Return jsjSolid
    End Function


#Region "导梁获取扩展零件"
    ''' <summary>
    ''' 获取导梁零件造型
    ''' </summary>
    Public Function GetDGSolid(ByVal dg As Element) As Solid

        ' DgBody1, the union of all solids, is the result returned when any later step throws.
        Dim Solids = CalcGeometry3D.GetSolids(dg, True, ViewDetailLevel.Fine)

        If Solids Is Nothing Then Return Nothing

        Dim DgBody1 = Global.Intersect.GetUnionSolid(Solids)

        ' A beam without a curve location returns Nothing even though its geometry exists.
        If dg.Location Is Nothing OrElse Not TypeOf (dg.Location) Is LocationCurve Then Return Nothing

        Dim l As Curve = CType(dg.Location, LocationCurve).Curve  '获取导梁的曲线

        Dim xyz0 As XYZ = l.GetEndPoint(0)
        Dim xyz1 As XYZ = l.GetEndPoint(1)

        Try
            Dim solidsList1 As New List(Of Solid)
            Dim solidsList2 As New List(Of Solid)

            '高程
            Dim Elevation As Double = -2147483648.0
            ' Splits solids by centroid height. solidsList1 keeps the group at the highest
            ' elevation seen so far, within PRECISION, and every other solid goes to solidsList2.
            ' Example with Z values 1, 3, 3, 2: the solid at 1 moves to list 2 when 3 appears,
            ' both solids at 3 stay in list 1, and 2 goes to list 2.
            For Each solid In Solids
                If solidsList1.Count = 0 Then
                    solidsList1.Add(solid)
                    Elevation = solid.ComputeCentroid.Z
                ElseIf Math.Abs(Elevation - solid.ComputeCentroid.Z) < PRECISION Then
                    solidsList1.Add(solid)
                ElseIf Elevation < solid.ComputeCentroid.Z Then
                    solidsList2.AddRange(solidsList1)
                    solidsList1 = New List(Of Solid)
                    solidsList1.Add(solid)
                    Elevation = solid.ComputeCentroid.Z
                Else
                    solidsList2.Add(solid)
                End If
            Next

            ' When all solids share one elevation, they are all treated as the lower group.
            If solidsList2.Count = 0 Then
                solidsList2.AddRange(solidsList1)
                solidsList1 = Nothing
            End If

            Dim matchFace As PlanarFace = Nothing

            Dim unionSolid As Solid = Global.Intersect.GetUnionSolid(solidsList2)
            '查找匹配的面
            For Each face As Face In unionSolid.Faces

                If TypeOf (face) Is PlanarFace Then
                    '法向量不平行于子导梁
                    If Math.Abs((face.ComputeNormal(New UV(0.5, 0.5))).AngleTo((xyz1 - xyz0).Normalize) - Math.PI / 2) < PRECISION Then
                        Continue For
                    End If
                    If CalcGeometry3D.CalcPointToFaceDistance(face, xyz0) < 1 OrElse CalcGeometry3D.CalcPointToFaceDistance(face, xyz1) < 1 Then
                        matchFace = face
                        Exit For
                    End If

                End If

            Next

            Dim ca As New CurveArray
            Dim i As Integer = 0
            Dim idxMinZ As Integer = 0
            Dim minZ As Double = 2147483647
            Dim maxZ As Double = -2147483648.0
            ' Every edge goes into ca in loop order, and i counts all of them. Horizontal lines
            ' record the index of the lowest start point in idxMinZ and the highest Z in maxZ.
            For Each el As EdgeArray In matchFace.EdgeLoops
                For Each ed As Edge In el

                    If TypeOf (ed.AsCurve) Is Line Then

                        Dim l1 As Line = CType(ed.AsCurve, Line)
                        Dim p = l1.GetEndPoint(0)
                        If Math.Abs(l1.Direction.Z) < 0.00001 Then '长边筒梁面
                            If p.Z < minZ Then
                                idxMinZ = i
                                minZ = p.Z
                            End If
                            If p.Z > maxZ Then
                                maxZ = p.Z
                            End If
                        End If
                    End If

                    ca.Append(ed.AsCurve)
                    i += 1

                Next
            Next

            Dim zDirection As Integer = 1

            ' Walks ca cyclically from the edge after the lowest horizontal one. zDirection takes
            ' the sign of the first non-horizontal edge, so it says whether the outline rises (+1)
            ' or falls (-1) after the bottom edge. Any non-Line edge fails the cast and aborts to
            ' the Catch.
            For j As Integer = idxMinZ + 1 To ca.Size - 1 + idxMinZ
                Dim l1 As Line = ca.Item(j Mod ca.Size)
                If l1.Direction.Z <> 0 Then
                    zDirection = Math.Sign(l1.Direction.Z)
                    Exit For
                End If
            Next
            Dim dg2SideFaceList As New List(Of Curve)
            Dim tempDg2SideFaceList As List(Of Curve) = Nothing
            Dim flag As Integer = 0
            Dim firstflag As Integer = 0
            ' Two-state scan. An edge against zDirection opens a temporary list, and horizontal
            ' edges are then collected. An edge along zDirection sets firstflag, and the next edge
            ' against it commits the list. Example with zDirection +1 and the sequence up, A,
            ' down, B, up, C, down: B and C are committed.
            For j As Integer = idxMinZ + 1 To ca.Size - 1 + idxMinZ

                Dim l1 As Line = ca.Item(j Mod ca.Size)
                If flag = 1 Then
                    If l1.Direction.Z = 0 Then
                        tempDg2SideFaceList.Add(l1)
                    ElseIf l1.Direction.Z * zDirection > 0 Then
                        firstflag = 1
                    ElseIf l1.Direction.Z * zDirection < 0 Then
                        If firstflag = 1 Then
                            dg2SideFaceList.AddRange(tempDg2SideFaceList)
                            flag = 0
                        End If
                    End If
                ElseIf flag = 0 Then
                    If l1.Direction.Z * zDirection < 0 Then '边缘
                        tempDg2SideFaceList = New List(Of Curve)
                        flag = 1
                        firstflag = 0
                    End If
                End If
            Next

            ' Planar faces with several loops are handled per loop. A loop holding a committed
            ' curve is extruded 1 unit inward so that it becomes a face of its own. That face is
            ' then extruded along its normal by maxZ minus the curve's Z.
            For Each face As Face In unionSolid.Faces
                If face.EdgeLoops.Size > 1 AndAlso TypeOf (face) Is PlanarFace Then
                    For Each el1 As CurveLoop In face.GetEdgesAsCurveLoops
                        Dim isfound As Boolean = False
                        Dim elevation1 = 0.0
                        For Each curve1 In dg2SideFaceList
                            If isfound Then
                                Exit For
                            End If
                            If UnregularGirder.IsCurveOnFacePath(curve1, el1) Then
                                isfound = True
                                elevation1 = curve1.GetEndPoint(0).Z
                                Exit For
                            End If
                        Next
                        If isfound Then
                            Dim extrSolid As Solid = Nothing
                            Try
                                extrSolid = GeometryCreationUtilities.CreateExtrusionGeometry(New List(Of CurveLoop) From {el1}, -face.ComputeNormal(New UV(0.5, 0.5)), 1)
                            Catch ex As Exception

                            End Try
                            Dim solidFace As Face = CalcGeometry3D.GetSolidFace(extrSolid, face.ComputeNormal(New UV(0.5, 0.5)))
                            If isfound Then
                                Dim deltaZ As Double = maxZ - elevation1
                                If deltaZ > GeometryMath.Precision2 Then
                                    Try
                                        Dim sidedSolid As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(solidFace.GetEdgesAsCurveLoops, solidFace.ComputeNormal(New UV(0.5, 0.5)), deltaZ)
                                        ' ReDim Preserve grows the original array by one slot. The
                                        ' final union therefore holds the source geometry plus
                                        ' every added piece, and failed extrusions are silently
                                        ' dropped.
                                        ReDim Preserve Solids(Solids.Length)
                                        Solids(Solids.Length - 1) = sidedSolid
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If
                        End If
                    Next
                ElseIf TypeOf (face) Is PlanarFace Then
                    ' Single-loop side faces, whose normals are perpendicular to the beam, are
                    ' extended by the first committed curve lying on them. Exit For limits this to
                    ' one extrusion per face.
                    If Math.Abs((face.ComputeNormal(New UV(0.5, 0.5))).AngleTo((xyz1 - xyz0).Normalize) - Math.PI / 2) < PRECISION Then
                        For Each curve1 In dg2SideFaceList
                            If UnregularGirder.IsCurveOnFacePath(curve1, face) Then
                                Dim elevation1 = curve1.GetEndPoint(0).Z
                                Dim deltaZ As Double = maxZ - elevation1
                                If deltaZ > GeometryMath.Precision2 Then
                                    Try
                                        Dim sidedSolid As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(face.GetEdgesAsCurveLoops, face.ComputeNormal(New UV(0.5, 0.5)), deltaZ)
                                        ReDim Preserve Solids(Solids.Length)
                                        Solids(Solids.Length - 1) = sidedSolid
                                    Catch ex As Exception

                                    End Try
                                End If
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
            DgBody1 = Global.Intersect.GetUnionSolid(Solids)
        Catch ex As Exception

        End Try

        Return DgBody1

    End Function

    ''' <summary>
    ''' 获取集水井
    ''' </summary>
    Public Function GetJSJSolid(ByVal jsj As Element) As Solid
        Dim solids As Solid() = Global.CalcGeometry3D.GetSolids(jsj, False, ViewDetailLevel.Fine)
        If solids Is Nothing OrElse solids.Length = 0 Then Return Nothing
        Dim jsj1 As Solid = Global.Intersect.GetUnionSolid(solids)
        ' With fewer than three top or bottom planar faces there is no middle face to fill, so the
        ' plain union is returned.
        Dim listFace As List(Of PlanarFace) = CalcGeometry3D.GetAllTopBottomPlanarFacesList(jsj1)
        If listFace Is Nothing OrElse listFace.Count < 3 Then Return jsj1
        listFace.Sort(New ComparePlanarFaceByZ())
        ' The last face after the ComparePlanarFaceByZ sort supplies elev, the level that the
        ' middle faces are extruded to.
        Dim elev As Double = listFace(listFace.Count - 1).Origin.Z
        Dim collColl As New Collection
        ' Indexes 1 to Count-2 skip the first and last sorted faces; with five faces, 1, 2 and 3
        ' are used. A zero or negative extrusion distance throws and that face is skipped.
        For intTemp = 1 To 1 + listFace.Count - 3
            Dim itemPlanar As PlanarFace = listFace(intTemp)
            Dim itemSolid As Solid = Nothing
            Try
                itemSolid = GeometryCreationUtilities.CreateExtrusionGeometry(itemPlanar.GetEdgesAsCurveLoops, XYZ.BasisZ, elev - itemPlanar.Origin.Z)
            Catch ex As Exception

            End Try
            If itemSolid IsNot Nothing Then
                collColl.Add(itemSolid)
            End If
        Next
        ' The fill solids are merged with the base union into one solid.
        Return Global.Intersect.GetUnionSolid(jsj1, collColl)
    End Function

    ''' <summary>
    ''' 获取开口集水井洞口零件
    ''' </summary>
    Public Function GetJSJHoleSolid(ByVal jsj As Element, Optional ByRef holeFaceArr As FaceArray = Nothing) As Solid

        Dim solids As Solid() = Global.CalcGeometry3D.GetSolids(jsj, False, ViewDetailLevel.Fine)
        If solids Is Nothing OrElse solids.Length = 0 Then Return Nothing
        Dim jsj1 As Solid = Global.Intersect.GetUnionSolid(solids)
        Dim listFace As List(Of PlanarFace) = CalcGeometry3D.GetAllTopBottomPlanarFacesList(jsj1)
        ' Unlike GetJSJSolid, too few faces gives Nothing here, since no hole part exists.
        If listFace Is Nothing OrElse listFace.Count < 3 Then Return Nothing
        listFace.Sort(New ComparePlanarFaceByZ())
        Dim elev As Double = listFace(listFace.Count - 1).Origin.Z
        Dim collColl As New Collection
        For intTemp = 1 To 1 + listFace.Count - 3
            Dim itemPlanar As PlanarFace = listFace(intTemp)
            ' Only upward-facing middle faces count as hole bottoms.
            If itemPlanar.ComputeNormal(New UV(0.5, 0.5)).Z < 0 Then Continue For
            Dim itemSolid As Solid = Nothing
            Try
                itemSolid = GeometryCreationUtilities.CreateExtrusionGeometry(itemPlanar.GetEdgesAsCurveLoops, XYZ.BasisZ, elev - itemPlanar.Origin.Z)
            Catch ex As Exception

            End Try
            If itemSolid IsNot Nothing Then
                collColl.Add(itemSolid)
            End If
            ' The face is recorded only when the caller passed an existing FaceArray, and it is
            ' recorded even if its extrusion failed.
            If holeFaceArr IsNot Nothing Then
                holeFaceArr.Append(CType(itemPlanar, Face))
            End If
        Next
        If collColl.Count = 0 Then Return Nothing
        ' Collection is 1-based, so collColl(1) is the first fill solid. It is passed as the base
        ' together with the whole collection.
        Return Global.Intersect.GetUnionSolid(CType(collColl(1), Solid), collColl)
    End Function
#End Region
    '过滤掉长度与width相差小于5毫米的边
    Public Shared Sub FilterLineArc(ByRef colLineArc As Collection, ByVal width As Double)
        Dim colLineArcNew As Collection
        If colLineArc IsNot Nothing AndAlso colLineArc.Count <> 0 Then
            colLineArcNew = New Collection
            For Each crv As Curve In colLineArc
                ' Lengths are in feet, and 304.8 converts the difference to millimetres. Example:
                ' width 1 and length 1.01 give 3.048 mm, which is under 5, so the curve is
                ' dropped.
                If Not (Math.Abs(crv.Length - width) * 304.8 < 5) Then colLineArcNew.Add(crv)
            Next
            ' The caller's reference is replaced with a new Collection. A Nothing or empty input
            ' is left untouched.
            colLineArc = colLineArcNew
        End If
    End Sub
End Class
