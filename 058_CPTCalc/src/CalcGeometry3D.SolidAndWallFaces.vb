' Picks particular faces out of Revit element and solid geometry: the bottom or top face by normal
' direction, the face facing a given direction, side faces, and the top and bottom faces of walls,
' plus a bounding box around a curve array. Most element-based helpers first reduce the element to
' one solid through ExtraSolid or GetSolids, then scan its faces, testing the normal sampled at
' the face's UV point (0.5, 0.5) against the vertical axis within the shared PRECISION tolerance.
' GetAppointFace hands the element's geometry to GetAppointGeometry, which recurses through
' geometry instances and calls GetAppointPlanarFace on each solid until one yields a face. The
' wall helpers ask HostObjectUtils for interior or exterior side face references and resolve them
' back to faces through the wall.
Imports System.Math
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Partial Public Class CalcGeometry3D

    ''' <summary>
    ''' 获取实体的底面
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Function GetBottomFace(elm As Element, Optional isSlope As Boolean = False) As Face
        ' A missing solid or one with no positive volume gives Nothing before any face is
        ' inspected.
        Dim s = ExtraSolid(elm)
        If s Is Nothing OrElse s.Volume <= 0 Then
            Return Nothing '返回不包含实体的面
        End If
        '初始化高度和最小高度面
        Dim m_mindis As Double = Integer.MaxValue
        ' Holds the planar face whose normal is closest to straight down, used only when isSlope
        ' is set.
        Dim min_face As Face = Nothing
        Dim res As Face = Nothing
        For Each face As Face In s.Faces
            '查找所有平面
            If TypeOf (face) Is PlanarFace Then
                '获取平面的Normal
                Dim normal = face.ComputeNormal(New UV(0.5, 0.5))
                ' A planar face whose normal Z is within PRECISION of -1 faces straight down and
                ' is returned at once, so the first such face in the solid's face order wins and
                ' the slope search is skipped.
                If Math.Abs(normal.Z + 1) < PRECISION Then
                    Return face
                End If
                If isSlope Then
                    ' The angle to -Z lies between 0 and pi, so the Integer.MaxValue start is
                    ' always beaten by the first planar face; for example, a ramp underside tilted
                    ' 10 degrees gives about 0.1745 rad and beats vertical sides at about 1.5708
                    ' rad.
                    Dim mindis = face.ComputeNormal(New UV(0.5, 0.5)).AngleTo(-XYZ.BasisZ)
                    '求去小的角度面
                    If mindis < m_mindis Then
                        m_mindis = mindis
                        min_face = face
                    End If
                End If
            End If
        Next

        ' Reached only when no face points exactly down: without isSlope the result is Nothing,
        ' with isSlope it is the least tilted planar face, or Nothing if the solid has no planar
        ' faces.
        If isSlope Then
            res = min_face
        Else
            res = Nothing
        End If

        Return res
    End Function
    ''' <summary>
    ''' 获取实体的底面
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Function GetSolidBottomFace(s As Solid, Optional isSlope As Boolean = False) As Face
        ' Same search as GetBottomFace, applied to a solid the caller already has instead of one
        ' extracted from an element.
        If s Is Nothing OrElse s.Volume <= 0 Then
            Return Nothing '返回不包含实体的面
        End If
        '初始化高度和最小高度面
        Dim m_mindis As Double = Integer.MaxValue
        Dim min_face As Face = Nothing
        Dim res As Face = Nothing
        For Each face As Face In s.Faces
            '查找所有平面
            If TypeOf (face) Is PlanarFace Then
                '获取平面的Normal
                Dim normal = face.ComputeNormal(New UV(0.5, 0.5))
                ' The first planar face pointing straight down ends the search immediately.
                If Math.Abs(normal.Z + 1) < PRECISION Then
                    Return face
                End If
                If isSlope Then
                    ' Angle between this face's normal and -Z; a smaller angle means a face closer
                    ' to facing down.
                    Dim mindis = face.ComputeNormal(New UV(0.5, 0.5)).AngleTo(-XYZ.BasisZ)
                    '求去小的角度面
                    If mindis < m_mindis Then
                        m_mindis = mindis
                        min_face = face
                    End If
                End If
            End If
        Next

        ' Without isSlope only an exactly downward face counts, so a solid with sloped undersides
        ' alone yields Nothing.
        If isSlope Then
            res = min_face
        Else
            res = Nothing
        End If

        Return res
    End Function
    ''' <summary>
    ''' 获取实体的顶面
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Function GetTopFace(elm As Element, Optional isSlope As Boolean = False) As Face
        ' The solid comes from ExtraSolid; an empty or zero-volume result stops here with Nothing.
        Dim s = ExtraSolid(elm)
        If s Is Nothing OrElse s.Volume <= 0 Then
            Return Nothing '返回不包含实体的面
        End If
        '初始化高度和最大高度面
        Dim m_mindis As Double = Integer.MaxValue
        Dim min_face As Face = Nothing
        Dim max_face As Face = Nothing
        ' The first upward face seeds max_face; later upward faces replace it only when their area
        ' is larger, so the result is the largest upward face, not the first.
        Dim isFirst = True
        Dim res As Face = Nothing
        For Each face As Face In s.Faces
            '查找所有平面
            If TypeOf (face) Is PlanarFace Then
                '获取平面的Normal
                If Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION AndAlso isFirst Then
                    ' Upward means normal Z within PRECISION of +1 at the face's UV point (0.5,
                    ' 0.5).
                    max_face = face
                    '返回不是第一个平面
                    isFirst = False
                ElseIf Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION AndAlso max_face IsNot Nothing Then
                    '寻找面积最大的
                    If face.Area > max_face.Area Then
                        ' Equal areas keep the earlier face, because the comparison is strict.
                        max_face = face
                    End If
                End If
                If isSlope Then
                    ' With isSlope every planar face also competes on its angle to +Z, even when
                    ' an upward face has already been found.
                    Dim angle = face.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                    '求去小的角度面
                    If angle < m_mindis Then
                        m_mindis = angle
                        min_face = face
                    End If
                End If
            End If
        Next
        ' The slope candidate is used only when no upward face exists; any upward face takes
        ' priority over a tilted one.
        If isSlope AndAlso max_face Is Nothing Then
            res = (min_face)
        Else
            res = max_face
        End If
        Return res
    End Function
    ''' <summary>
    ''' 获取实体的顶面
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Function GetTopListFace(elm As Element) As List(Of Face)
        ' Unlike GetTopFace this collects every upward planar face instead of choosing one, and
        ' returns Nothing rather than an empty list when there is no usable solid.
        Dim s = ExtraSolid(elm)
        If s Is Nothing OrElse s.Volume <= 0 Then
            Return Nothing '返回不包含实体的面
        End If
        Dim res As New List(Of Face)
        For Each face As Face In s.Faces
            '查找所有平面
            If TypeOf (face) Is PlanarFace Then
                '获取平面的Normal
                If Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
                    ' Faces are added in the solid's own face order; an empty list means the solid
                    ' has no face pointing straight up.
                    res.Add(face)
                End If
            End If
        Next
        Return res
    End Function
    ''' <summary>
    ''' 获取实体的顶面
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Function GetSolidTopFace(s As Solid, Optional isSlope As Boolean = False) As Face
        ' This check rejects only a negative volume, so a zero-volume solid still goes on to the
        ' face scan.
        If s Is Nothing OrElse s.Volume < 0 Then
            Return Nothing '返回不包含实体的面
        End If
        '初始化高度和最大高度面
        Dim m_mindis As Double = Integer.MaxValue
        Dim min_face As Face = Nothing
        Dim res As Face = Nothing
        For Each face As Face In s.Faces
            '查找所有平面
            If TypeOf (face) Is PlanarFace Then
                '获取平面的Normal
                Dim normal = face.ComputeNormal(New UV(0.5, 0.5))
                ' Returns the first planar face whose normal is within PRECISION of +Z, with no
                ' comparison of area as in GetTopFace.
                If Math.Abs(normal.Z - 1) < PRECISION Then
                    Return face
                End If
                If isSlope Then
                    ' Angle between this face's normal and +Z; the face with the smallest angle is
                    ' kept as the slope fallback.
                    Dim mindis = face.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                    '求去小的角度面
                    If mindis < m_mindis Then
                        m_mindis = mindis
                        min_face = face
                    End If
                End If
            End If
        Next

        ' Without isSlope and without an exactly upward face the result is Nothing.
        If isSlope Then
            res = min_face
        Else
            res = Nothing
        End If

        Return res
    End Function
    ''' <summary>
    ''' 获取实体与给定方向垂直的面
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Function GetSolidFace(s As Solid, dict As XYZ) As Face
        '2. 获取实体的方向垂直的面
        '3. 获取平面的方向和输入方向相同的面；
        If s Is Nothing OrElse s.Volume <= 0 Then
            ' No solid or no positive volume means there is nothing to search.
            Return Nothing '返回不包含实体的面
        End If
        ''分析几何体
        For Each face As Face In s.Faces
            '查找所有平面
            If (TypeOf (face) Is PlanarFace) Then
                '获取平面的Normal
                Dim normal = face.ComputeNormal(New UV(0.5, 0.5))
                ' AngleTo compares directions only, so dict need not be a unit vector; a face
                ' whose normal points the opposite way gives about pi and is rejected. The first
                ' face within PRECISION radians is returned.
                If normal.AngleTo(dict) < PRECISION Then
                    Return face
                End If
            End If
        Next
        Return Nothing

    End Function


    ''' <summary>
    ''' 获取实体的侧面
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Function GetSideFace(elm As Element) As List(Of Face)
        ' Side faces here are every face of the extracted solid except planar faces pointing
        ' straight up or straight down.
        Dim s = ExtraSolid(elm)
        If s Is Nothing OrElse s.Volume <= 0 Then
            Return Nothing '返回不包含实体的面
        End If

        Dim res As New List(Of Face)
        For Each face As Face In s.Faces
            '查找所有平面
            If TypeOf (face) Is PlanarFace Then
                '获取平面的Normal
                Dim normal = face.ComputeNormal(New UV(0.5, 0.5))
                ' A fixed tolerance of 0.00001 on normal Z is used here instead of PRECISION; a
                ' face tilted even slightly, such as a sloped roof plane, still counts as a side
                ' face.
                If Math.Abs(normal.Z + 1) <= 0.00001 OrElse Math.Abs(normal.Z - 1) <= 0.00001 Then
                    Continue For
                End If
            End If
            ' Non-planar faces skip the normal test entirely, so curved faces, including curved
            ' tops or bottoms, are always added.
            res.Add(face)
        Next
        Return res
    End Function


    ''' <summary>
    ''' 获取插入三维实体曲线边框
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Sub GetCurveArrayBoundingBoxXYZ(curveArr As CurveArray, ByRef bx As BoundingBoxXYZ)
        ' For a null or empty array bx keeps whatever the caller passed in; otherwise it is
        ' replaced with a new box.
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then : Exit Sub : End If
        bx = New BoundingBoxXYZ()
        ' Extremes start at the opposite limits so the first end point sets each bound.
        Dim maxX As Double = Double.MinValue
        Dim maxY As Double = Double.MinValue
        Dim maxZ As Double = Double.MinValue
        Dim minX As Double = Double.MaxValue
        Dim minY As Double = Double.MaxValue
        Dim minZ As Double = Double.MaxValue
        For Each curve As Curve In curveArr
            ' Only the two end points of each curve are sampled, so the box spans end points; an
            ' arc's bulge between them is not measured.
            Dim startPoint = curve.GetEndPoint(0)
            Dim endPoint = curve.GetEndPoint(1)
            maxX = Math.Max(maxX, startPoint.X)
            maxX = Math.Max(maxX, endPoint.X)
            minX = Math.Min(minX, startPoint.X)
            minX = Math.Min(minX, endPoint.X)
            maxY = Math.Max(maxY, startPoint.Y)
            maxY = Math.Max(maxY, endPoint.Y)
            minY = Math.Min(minY, startPoint.Y)
            minY = Math.Min(minY, endPoint.Y)
            maxZ = Math.Max(maxZ, startPoint.Z)
            maxZ = Math.Max(maxZ, endPoint.Z)
            minZ = Math.Min(minZ, startPoint.Z)
            minZ = Math.Min(minZ, endPoint.Z)
        Next
        ' For lines from (0,0,0) to (2,1,0) and (2,1,0) to (2,1,3) this sets Max to (2,1,3) and
        ' Min to (0,0,0).
        bx.Max = New XYZ(maxX, maxY, maxZ)
        bx.Min = New XYZ(minX, minY, minZ)
    End Sub

    ''' <summary>
    ''' 获取指定法向面
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Function GetAppointFace(doc As Autodesk.Revit.DB.Document, app As Autodesk.Revit.ApplicationServices.Application, elm As Element, normal As XYZ) As PlanarFace
        Dim retriveFace As PlanarFace = Nothing

        ' References are computed so that the returned face carries a Revit reference other API
        ' calls can use.
        Dim opt As New Options() With {.ComputeReferences = True}
        Dim geoElem As GeometryElement = elm.Geometry(opt)
        ' An element with no geometry returns Nothing.
        If geoElem Is Nothing Then : Return retriveFace : End If
        Dim retriveCurveArr As CurveArray = Nothing
        ' The curve array argument only fills the parameter; the face comes back through
        ' retriveFace.
        GetAppointGeometry(geoElem, normal, retriveCurveArr, retriveFace)
        Return retriveFace
    End Function

    ''' <summary>
    ''' Walks a geometry element depth first, stopping at the first solid or nested instance that
    ''' yields a face matching the direction test in GetAppointPlanarFace.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Sub GetAppointGeometry(geoElem As GeometryElement, normal As XYZ, ByRef retriveCurveArr As CurveArray, ByRef retriveFace As Face)
        For Each geomObj As GeometryObject In geoElem
            If TypeOf (geomObj) Is Solid Then
                Dim solid As Solid = geomObj
                ' Each solid is tried in turn; a solid with no matching face sets retriveFace back
                ' to Nothing, so the loop continues to the next object.
                retriveFace = GetAppointPlanarFace(solid, normal)
                If retriveFace IsNot Nothing Then
                    Exit Sub
                End If
            ElseIf TypeOf (geomObj) Is GeometryInstance Then
                Dim geoInstance As GeometryInstance = geomObj
                ' Instance geometry is the symbol geometry already placed by the instance
                ' transform, so face normals are compared in model coordinates.
                Dim geomElemInstance As GeometryElement = geoInstance.GetInstanceGeometry()
                GetAppointGeometry(geomElemInstance, normal, retriveCurveArr, retriveFace)
                If retriveFace IsNot Nothing Then
                    Exit Sub
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the first planar face whose normal, seen from above, is parallel to the given
    ''' direction, or the first planar face at all when normal is Nothing.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Function GetAppointPlanarFace(solid As Solid, normal As XYZ) As Face
        Dim retrivePreFace As PlanarFace = Nothing
        If solid Is Nothing Then : Return retrivePreFace : End If
        ' Faces are visited through the forward iterator, so the result depends on the solid's
        ' face order.
        Dim itr As FaceArrayIterator = solid.Faces.ForwardIterator
        Do While itr.MoveNext
            Dim currentFace As Face = itr.Current
            If TypeOf (currentFace) Is PlanarFace Then
                Dim facedict = currentFace.ComputeNormal(New UV(0.5, 0.5))
                ' A null direction means no filter, so the first planar face found is returned.
                If normal Is Nothing Then
                    retrivePreFace = currentFace
                    Exit Do
                End If
                ' This is the Z component of the cross product of the two normals, so only their X
                ' and Y parts matter: with normal (1,0,0), both face normals (1,0,0) and (-1,0,0)
                ' give 0 and match, and a horizontal face with normal (0,0,1) also gives 0 and
                ' matches.
                If Math.Abs(normal.X * facedict.Y - facedict.X * normal.Y) < PRECISION Then
                    retrivePreFace = currentFace
                    Exit Do
                End If
            End If
        Loop
        Return retrivePreFace
    End Function

    ''' <summary>
    ''' 获取墙的顶面和底面
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Sub GetWallTopFace(elem As Element, ByRef topFace As Face, ByRef bottomFace As Face)
        ' The wall's solids at fine detail are merged into one union solid, so faces shared
        ' between pieces do not count as separate tops or bottoms.
        Dim solids() As Solid = GetSolids(elem, False, ViewDetailLevel.Fine)
        If solids Is Nothing Then : Return : End If
        Dim solid As Solid = Intersect.GetUnionSolid(solids)
        ' topFace and bottomFace are written only when a face beats the running extreme, so with
        ' no qualifying face they keep the values the caller passed in.
        Dim maxHeight As Double = Integer.MinValue
        Dim minHeight As Double = Integer.MaxValue
        For Each face As Face In solid.Faces
            If TypeOf (face) Is PlanarFace Then
                ' Faces whose normal is almost horizontal (|Z| under 0.01) are the wall's vertical
                ' sides and are skipped.
                If Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Normalize.Z) < 0.01 Then
                    Continue For
                End If
                Dim newFace As PlanarFace = face
                ' A planar face's height is taken from its Origin Z; the face with the highest
                ' origin becomes the top and the lowest becomes the bottom, and a single face can
                ' be both.
                If newFace.Origin.Z > maxHeight Then
                    topFace = newFace
                    maxHeight = newFace.Origin.Z
                End If
                If newFace.Origin.Z < minHeight Then
                    bottomFace = newFace
                    minHeight = newFace.Origin.Z
                End If
            Else
                ' A non-planar face is measured at the point evaluated from the middle of its UV
                ' bounding box, and its Z is compared against the same running heights.
                Dim centerPoint As XYZ = face.Evaluate((face.GetBoundingBox.Max + face.GetBoundingBox.Min) / 2)
                If centerPoint.Z > maxHeight Then
                    topFace = face
                    maxHeight = centerPoint.Z
                End If
                If centerPoint.Z < minHeight Then
                    bottomFace = face
                    minHeight = centerPoint.Z
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 获取墙单面的面
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Function GetWallSideFace(elem As Element) As Face
        ' Only Wall elements are handled; any other element gives Nothing.
        Dim retrive As Face = Nothing
        If TypeOf (elem) Is Wall Then
            Dim wall As Wall = elem
            ' Interior shell faces are tried first, and the first reference that resolves to
            ' geometry is returned.
            Dim sideFaceReferences As List(Of Reference) = HostObjectUtils.GetSideFaces(wall, ShellLayerType.Interior)
            If sideFaceReferences IsNot Nothing AndAlso sideFaceReferences.Count > 0 Then
                For Each sideFaceReference As Reference In sideFaceReferences
                    retrive = wall.GetGeometryObjectFromReference(sideFaceReference)
                    If retrive IsNot Nothing Then
                        Exit For
                    End If
                Next
            End If
            If retrive Is Nothing Then
                ' When the wall itself yields no interior face, each stacked wall member is looked
                ' up in PubModule.m_doc and searched the same way, recursively, until one gives a
                ' face.
                For Each elemId As ElementId In CType(elem, Wall).GetStackedWallMemberIds
                    retrive = GetWallSideFace(PubModule.m_doc.GetElement(elemId))
                    If retrive IsNot Nothing Then
                        Exit For
                    End If
                Next
            End If
        End If
        Return retrive
    End Function

    ''' <summary>
    ''' 获取墙单面的面
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Function GetWallSideFaces(elem As Element) As Collection
        ' Results go into a VB Collection, which is one-based and untyped, so callers read members
        ' as Object and cast to Face.
        Dim res As New Collection
        If TypeOf (elem) Is Wall Then
            Dim wall As Wall = elem
            ' Interior faces are added before exterior ones, so the collection order is interior
            ' then exterior.
            Dim sideFaceReferences As List(Of Reference) = HostObjectUtils.GetSideFaces(wall, ShellLayerType.Interior)
            If sideFaceReferences IsNot Nothing AndAlso sideFaceReferences.Count > 0 Then
                For Each sideFaceReference As Reference In sideFaceReferences
                    Dim face As Face = wall.GetGeometryObjectFromReference(sideFaceReference)
                    If face IsNot Nothing Then
                        res.Add(face)
                    End If
                Next
            End If
            ' References that do not resolve to a face are dropped, so the count can be smaller
            ' than the number of references.
            sideFaceReferences = HostObjectUtils.GetSideFaces(wall, ShellLayerType.Exterior)
            If sideFaceReferences IsNot Nothing AndAlso sideFaceReferences.Count > 0 Then
                For Each sideFaceReference As Reference In sideFaceReferences
                    Dim face As Face = wall.GetGeometryObjectFromReference(sideFaceReference)
                    If face IsNot Nothing Then
                        res.Add(face)
                    End If
                Next
            End If
        End If
        Return res
    End Function

    ''' <summary>
    ''' 获取墙单面的面
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Function GetWallSideFaces1(elem As Element) As List(Of Face)
        ' Same as GetWallSideFaces but returns a typed list and also accepts FaceWall elements.
        Dim res As New List(Of Face)
        If TypeOf (elem) Is Wall OrElse TypeOf (elem) Is FaceWall Then
            Dim wall As Element = elem
            Dim sideFaceReferences As List(Of Reference) = HostObjectUtils.GetSideFaces(wall, ShellLayerType.Interior)
            If sideFaceReferences IsNot Nothing AndAlso sideFaceReferences.Count > 0 Then
                For Each sideFaceReference As Reference In sideFaceReferences
                    Dim face As Face = wall.GetGeometryObjectFromReference(sideFaceReference)
                    If face IsNot Nothing Then
                        res.Add(face)
                    End If
                Next
            End If
            ' Exterior faces follow interior ones; a non-wall element leaves the list empty rather
            ' than Nothing.
            sideFaceReferences = HostObjectUtils.GetSideFaces(wall, ShellLayerType.Exterior)
            If sideFaceReferences IsNot Nothing AndAlso sideFaceReferences.Count > 0 Then
                For Each sideFaceReference As Reference In sideFaceReferences
                    Dim face As Face = wall.GetGeometryObjectFromReference(sideFaceReference)
                    If face IsNot Nothing Then
                        res.Add(face)
                    End If
                Next
            End If
        End If
        Return res
    End Function

    ''' <summary>
    ''' 获取内墙单面的面
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Function GetWallInteriorSideFace(elem As Element) As Face
        ' Returns the first interior side face that resolves to geometry, without the stacked-wall
        ' fallback used by GetWallSideFace.
        Dim retrive As Face = Nothing
        If TypeOf (elem) Is Wall Then
            Dim wall As Wall = elem
            Dim sideFaceReferences As List(Of Reference) = HostObjectUtils.GetSideFaces(wall, ShellLayerType.Interior)
            If sideFaceReferences IsNot Nothing AndAlso sideFaceReferences.Count > 0 Then
                For Each sideFaceReference As Reference In sideFaceReferences
                    retrive = wall.GetGeometryObjectFromReference(sideFaceReference)
                    If retrive IsNot Nothing Then
                        Exit For
                    End If
                Next
            End If
        End If
        Return retrive
    End Function

    ''' <summary>
    ''' 获取外墙单面的面
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Function GetWallExteriorSideFace(elem As Element) As Face
        ' Mirrors GetWallInteriorSideFace for the exterior shell; a non-wall element or no
        ' resolvable reference gives Nothing.
        Dim retrive As Face = Nothing
        If TypeOf (elem) Is Wall Then
            Dim wall As Wall = elem
            Dim sideFaceReferences As List(Of Reference) = HostObjectUtils.GetSideFaces(wall, ShellLayerType.Exterior)
            If sideFaceReferences IsNot Nothing AndAlso sideFaceReferences.Count > 0 Then
                For Each sideFaceReference As Reference In sideFaceReferences
                    retrive = wall.GetGeometryObjectFromReference(sideFaceReference)
                    If retrive IsNot Nothing Then
                        Exit For
                    End If
                Next
            End If
        End If
        Return retrive
    End Function


End Class
