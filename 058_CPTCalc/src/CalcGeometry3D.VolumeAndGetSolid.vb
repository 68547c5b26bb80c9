' Shared Revit geometry helpers for quantity work: they gather curtain-wall cell outlines, sort a
' solid's faces by whether their area matches reference faces or a given area within PRECISION,
' classify elements by face shape, test whether a face is rectangular, sum volumes and pull solids
' out of element geometry. Face filters and classifiers read solids produced by GetSolids or
' ExtraSolid, then walk their faces. GetSolid reads and fills the shared colElementSolid cache,
' keyed by the element id's integer value, so repeated elements in a run reuse one solid. Caching
' only happens when that cache object exists.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComponentLib
Imports Graphics2DLib
Imports GraphicsMathLib

Partial Public Class CalcGeometry3D

    ''' <summary>
    ''' 获取幕墙的分隔线作为面层灰的轮廓边缘
    ''' </summary>
    ''' <param name="doc">Revit项目文档</param>
    ''' <param name="elem">幕墙墙体 </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCurtainWallProfile(doc As Document, elem As Element) As CurveArrArray

        ' Stays empty and is returned as is when the element is not a wall or its wall type is not
        ' of curtain kind.
        Dim curveArray As New CurveArrArray

        If TypeOf elem Is Wall Then
            Dim wallToAirLayer As Wall = TryCast(elem, Wall)
            ' The kind is read from the wall's type element fetched through the document, so only
            ' curtain walls reach the CurtainGrid access below.
            If CType(doc.GetElement(elem.GetTypeId), WallType).Kind = WallKind.Curtain Then
                Dim curGrid As IList(Of CurtainCell) = wallToAirLayer.CurtainGrid.GetCurtainCells()

                ' Every loop of every cell is appended separately, so an edge shared by two
                ' neighbouring cells appears once in each cell's loop.
                For Each grid As CurtainCell In curGrid
                    For Each loop1 As CurveArray In grid.CurveLoops
                        curveArray.Append(loop1)
                    Next
                Next
            End If
        End If
        Return curveArray

    End Function
    ''' <summary>
    ''' 通过与截取断面面积相等获取边面
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="colSidePlanarFace"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetEqualAppointSizeFace(elem As Autodesk.Revit.DB.Element, colSidePlanarFace As Collection) As Collection

        ' Despite the name, this collects the faces whose area matches one of the reference faces.
        Dim colNotEqual As New Collection

        ' A Nothing or empty reference collection returns an empty result without reading the
        ' element's geometry.
        If colSidePlanarFace Is Nothing OrElse colSidePlanarFace.Count = 0 Then
            Return colNotEqual
        End If
        Dim faces As FaceArray = CalcGeometry3D.GetSolidsFaces(CalcGeometry3D.GetSolids(elem))
        ' Exit For stops at the first matching reference, so a face is added once even if several
        ' references share its area; for example, references of area 2.0 and 2.0 with a face of
        ' area 2.0 give one entry.
        For Each refer As Face In faces

            For Each planarFace As PlanarFace In colSidePlanarFace
                ' Areas count as equal when they differ by less than PRECISION. Every item in the
                ' collection must be a PlanarFace, because the loop variable casts each one.
                If Math.Abs(refer.Area - planarFace.Area) < PRECISION Then
                    colNotEqual.Add(refer)
                    Exit For
                End If
            Next

        Next

        Return colNotEqual

    End Function

    ''' <summary>
    ''' 通过与截取断面面积相等获取边面
    ''' </summary>
    ''' <param name="Solid"></param>
    ''' <param name="colSidePlanarFace"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetEqualAppointSizeFace(Solid As Solid, colSidePlanarFace As Collection) As Collection

        Dim colNotEqual As New Collection

        If colSidePlanarFace Is Nothing OrElse colSidePlanarFace.Count = 0 Then
            Return colNotEqual
        End If
        ' Same matching as the element overload, but it reads faces straight from the given solid
        ' instead of merging the element's solids.
        Dim faces As FaceArray = Solid.Faces
        For Each refer As Face In faces

            For Each planarFace As PlanarFace In colSidePlanarFace
                If Math.Abs(refer.Area - planarFace.Area) < PRECISION Then
                    colNotEqual.Add(refer)
                    Exit For
                End If
            Next

        Next

        Return colNotEqual

    End Function

    ''' <summary>
    ''' 通过与截取断面面积相等获取边面
    ''' </summary>
    ''' <param name="Solid"></param>
    ''' <param name="listSidePlanarFace"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetEqualAppointSizeFace(Solid As Solid, listSidePlanarFace As List(Of Face)) As List(Of Face)

        Dim colNotEqual As New List(Of Face)

        If listSidePlanarFace Is Nothing OrElse listSidePlanarFace.Count = 0 Then
            Return colNotEqual
        End If
        Dim faces As FaceArray = Solid.Faces
        For Each refer As Face In faces

            ' The list holds Face, but the loop variable is PlanarFace, so each entry must
            ' actually be planar or the cast fails.
            For Each planarFace As PlanarFace In listSidePlanarFace
                If Math.Abs(refer.Area - planarFace.Area) < PRECISION Then
                    colNotEqual.Add(refer)
                    Exit For
                End If
            Next

        Next

        Return colNotEqual

    End Function

    ''' <summary>
    ''' 通过与截取断面面积相等获取边面
    ''' </summary>
    ''' <param name="Solid"></param>
    ''' <param name="SideArea"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetEqualAppointSizeFace(Solid As Solid, SideArea As Double) As Collection

        Dim colNotEqual As New Collection

        ' A Nothing solid returns an empty collection; a solid with no faces also does, because
        ' the loop never runs.
        If Solid Is Nothing Then
            Return colNotEqual
        End If

        Dim faceIterator As FaceArrayIterator = Solid.Faces.ForwardIterator

        Do While faceIterator.MoveNext()
            If faceIterator.Current Is Nothing Then
                Continue Do
            End If
            ' Non-planar faces are skipped, so curved faces can never match the target area.
            If Not TypeOf (faceIterator.Current) Is PlanarFace Then
                Continue Do
            End If

            Dim planarFace As PlanarFace = CType(faceIterator.Current, PlanarFace)

            ' Unlike the reference-face overloads, this compares each face with a single given
            ' area and keeps every face within PRECISION of it.
            If Math.Abs(planarFace.Area - SideArea) < PRECISION Then
                colNotEqual.Add(planarFace)
            End If

        Loop

        Return colNotEqual

    End Function

    ''' <summary>
    ''' 通过与截取断面面积不相等获取边面
    ''' </summary>
    ''' <param name="app"></param>
    ''' <param name="elem"></param>
    ''' <param name="colSidePlanarFace"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNotEqualAppointSizeFace(app As Autodesk.Revit.ApplicationServices.Application, elem As Autodesk.Revit.DB.Element, colSidePlanarFace As Collection) As Collection

        ' Despite the name, this collects the faces that match none of the reference areas, which
        ' is the complement of the matching overload for the same element.
        Dim colEqual As New Collection

        If colSidePlanarFace Is Nothing OrElse colSidePlanarFace.Count = 0 Then
            Return colEqual
        End If

        Dim faces As FaceArray = CalcGeometry3D.GetSolidsFaces(CalcGeometry3D.GetSolids(elem))

        For Each refer As Face In faces

            ' Reset for each face; it is set once any reference area lies within PRECISION.
            Dim bEqual As Boolean = False
            For Each planarFace As PlanarFace In colSidePlanarFace
                If Math.Abs(refer.Area - planarFace.Area) < PRECISION Then
                    bEqual = True
                    Exit For
                End If
            Next

            ' Example: reference areas 2 and 5 against faces of area 2, 5 and 8 leave only the
            ' face of area 8.
            If Not bEqual Then
                colEqual.Add(refer)
            End If

        Next

        Return colEqual

    End Function
    ''' <summary>
    ''' 通过与截取断面面积不相等获取边面
    ''' </summary>
    ''' <param name="Solid"></param>
    ''' <param name="SideArea"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNotEqualAppointSizeFace(Solid As Solid, SideArea As Double) As Collection

        Dim colNotEqual As New Collection

        If Solid Is Nothing Then
            Return colNotEqual
        End If

        Dim faceIterator As FaceArrayIterator = Solid.Faces.ForwardIterator

        Do While faceIterator.MoveNext()
            If faceIterator.Current Is Nothing Then
                Continue Do
            End If
            If Not TypeOf (faceIterator.Current) Is PlanarFace Then
                Continue Do
            End If

            Dim planarFace As PlanarFace = CType(faceIterator.Current, PlanarFace)

            ' Keeps planar faces whose area differs from SideArea by at least PRECISION;
            ' non-planar faces are skipped above, so they appear in neither this result nor the
            ' matching one.
            If Not Math.Abs(planarFace.Area - SideArea) < PRECISION Then
                colNotEqual.Add(planarFace)
            End If

        Loop

        Return colNotEqual

    End Function

    ''' <summary>
    ''' 通过与截取断面面积不相等获取边面
    ''' </summary>
    ''' <param name="app"></param>
    ''' <param name="solid"></param>
    ''' <param name="colSidePlanarFace"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNotEqualAppointSizeFace(app As Autodesk.Revit.ApplicationServices.Application, solid As Solid, colSidePlanarFace As Collection) As Collection

        Dim colEqual As New Collection

        If colSidePlanarFace Is Nothing OrElse colSidePlanarFace.Count = 0 Then
            Return colEqual
        End If

        Dim faces As FaceArray = solid.Faces
        For Each refer As Face In faces

            ' Same complement logic as the element overload, applied to the given solid's faces.
            Dim bEqual As Boolean = False
            For Each planarFace As PlanarFace In colSidePlanarFace
                If Math.Abs(refer.Area - planarFace.Area) < PRECISION Then
                    bEqual = True
                    Exit For
                End If
            Next

            If Not bEqual Then
                colEqual.Add(refer)
            End If

        Next

        Return colEqual

    End Function

    ''' <summary>
    ''' 通过与截取断面面积不相等获取边面
    ''' </summary>
    ''' <param name="app"></param>
    ''' <param name="solid"></param>
    ''' <param name="colSidePlanarFace"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNotEqualAppointSizeFace(app As Autodesk.Revit.ApplicationServices.Application, solid As Solid, colSidePlanarFace As List(Of Face)) As List(Of Face)

        Dim listEqual As New List(Of Face)

        If colSidePlanarFace Is Nothing OrElse colSidePlanarFace.Count = 0 Then
            Return listEqual
        End If

        Dim faces As FaceArray = solid.Faces
        For Each refer As Face In faces

            Dim bEqual As Boolean = False
            ' Each list entry is cast to PlanarFace by the loop variable, as in the list-based
            ' matching overload.
            For Each planarFace As PlanarFace In colSidePlanarFace
                If Math.Abs(refer.Area - planarFace.Area) < PRECISION Then
                    bEqual = True
                    Exit For
                End If
            Next

            If Not bEqual Then
                listEqual.Add(refer)
            End If

        Next

        Return listEqual

    End Function

    ''' <summary>
    ''' 判断构件的实体是否是圆形门窗(门窗构件)
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsRoundDoorWindow(elem As Autodesk.Revit.DB.Element)

        ' An element with no solids is treated as not round.
        Dim solids As Solid() = CalcGeometry3D.GetSolids(elem)
        If solids Is Nothing OrElse solids.Length = 0 Then
            Return False
        End If

        ' Returns True on the first cylindrical face found on any solid. A door or window built
        ' only from planar faces yields False.
        For Each solid As Solid In solids

            Dim faceIterator As FaceArrayIterator = solid.Faces.ForwardIterator

            ' Moves the iterator to its start before MoveNext walks the faces.
            faceIterator.Reset()

            Do While faceIterator.MoveNext()

                If TypeOf faceIterator.Current Is CylindricalFace Then
                    Return True
                End If

            Loop

        Next

        Return False

    End Function

    ''' <summary>
    ''' 判断构件的实体是否是端头样式墙(墙构件)
    ''' </summary>
    ''' <param name="wall"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsTipWall(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, wall As Autodesk.Revit.DB.Element) As Boolean

        ' A wall without solids is reported as not tipped.
        Dim solids As Solid() = CalcGeometry3D.GetSolids(wall)

        If solids Is Nothing OrElse solids.Length = 0 Then
            Return False
        End If

        For Each solid As Solid In solids

            Dim faceIterator As FaceArrayIterator = solid.Faces.ForwardIterator

            faceIterator.Reset()

            Do While faceIterator.MoveNext()

                If TypeOf faceIterator.Current Is PlanarFace Then

                    Dim face As PlanarFace = TryCast(faceIterator.Current, PlanarFace)

                    If Not face Is Nothing Then
                        ' The normal is sampled at the middle of the face's parameter range; for a
                        ' planar face it is the same everywhere.
                        Dim vectorNormal As XYZ = face.ComputeNormal(New UV(0.5, 0.5))

                        ' Vertical faces (Z near 0) and horizontal top or bottom faces (Z near 1
                        ' or -1) are skipped, so only inclined planes are left.
                        If Math.Abs(vectorNormal.Z) < PRECISION Then
                            Continue Do
                        ElseIf Math.Abs(vectorNormal.Z - 1) < PRECISION Then
                            Continue Do
                        ElseIf Math.Abs(vectorNormal.Z + 1) < PRECISION Then
                            Continue Do
                        ElseIf vectorNormal.Z > 0 OrElse vectorNormal.Z < 0 Then
                            Return True
                        End If
                    End If

                End If

            Loop

        Next

        Return False

    End Function

    ''' <summary>
    ''' 判断面是否为矩形面
    ''' </summary>
    ''' <param name="f"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsRectFace(f As Face) As Boolean
        ' Stays False for non-planar faces and for faces without edge loops.
        Dim bol As Boolean = False
        If TypeOf f Is PlanarFace Then
            Dim PlaFa As PlanarFace = f
            Dim CurveLoops As List(Of CurveLoop) = f.GetEdgesAsCurveLoops
            If CurveLoops.Count > 0 Then
                ' Only the first loop returned by GetEdgesAsCurveLoops is tested; any further
                ' loops are ignored.
                Dim CurveLoop1 As CurveLoop = CurveLoops.Item(0)

                ' The normal comes from UV (0,0); a planar face has the same normal at every
                ' point.
                Dim Nor As XYZ = f.ComputeNormal(New UV())

                Dim xyz9 As XYZ = PlaFa.Origin
                ' Moving the loop by the negative face origin places it on the plane through the
                ' zero point with the face normal. IsRectangular is then asked about that same
                ' plane.
                Dim Offset1 As Transform = Transform.CreateTranslation(XYZ.Zero - xyz9)
                Dim Pl3 As Plane = RevitLib.RevitVersionClass.NewPlane(Nor, XYZ.Zero)
                Dim CurveLoop9 As CurveLoop = CurveLoop.CreateViaTransform(CurveLoop1, Offset1)
                bol = CurveLoop9.IsRectangular(Pl3)

            End If
        End If
        Return bol
    End Function

    ''' <summary>
    ''' 获取体积 2014_3_20
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetVolume(elem As Autodesk.Revit.DB.Element) As Double
        Dim ExtraSolid As Solid = Nothing
        ' Uses the single solid that ExtraSolid returns, so only that solid's volume is counted;
        ' when there is no solid the result is 0.
        ExtraSolid = CalcGeometry3D.ExtraSolid(elem)
        If ExtraSolid Is Nothing Then
            Return 0
        Else
            Return ExtraSolid.Volume
        End If

    End Function

    ''' <summary>
    ''' 获取总体积 2017_11_9
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTotalVolume(elem As Autodesk.Revit.DB.Element) As Double

        Dim total As Double = 0
        ' Sums each solid from GetSolids separately without merging them. A Nothing array gives 0,
        ' and an empty array also ends at 0.
        Dim solids As Solid() = CalcGeometry3D.GetSolids(elem)
        If solids Is Nothing Then
            Return total
        End If

        For Each solid As Solid In solids
            total = total + solid.Volume
        Next

        Return total

    End Function

    ''' <summary>
    ''' 获取实体总体积 2017_11_30
    ''' </summary>
    ''' <param name="solids"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTotalVolume(solids As Solid()) As Double

        ' Same sum as the element overload, for solids the caller already holds.
        If solids Is Nothing Then
            Return 0
        End If

        Dim total As Double = 0
        For Each solid As Solid In solids
            total = total + solid.Volume
        Next

        Return total

    End Function

    Public Shared Function ExtraSolid1(elem As Autodesk.Revit.DB.Element) As Solid

        Dim opt As New Autodesk.Revit.DB.Options
        ' Asks for geometry with references computed and returns the first solid that
        ' GetSolidFromGeometryObject accepts.
        opt.ComputeReferences = True
        Dim com As GeometryElement = elem.Geometry(opt)

        If com Is Nothing Then
            Return Nothing
        End If

        Return GetSolidFromGeometryObject(com)

    End Function
    ''' <summary>
    ''' 获取构件的实体：更新实体缓存2017_3_26 施工区实体工程量变更需要用到
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSolid(elem As Autodesk.Revit.DB.Element, Optional detaiLevel As ViewDetailLevel = ViewDetailLevel.Medium) As Solid

        ' The cache key is the element id alone, so a cached solid is returned whatever detail
        ' level is passed on later calls.
        If CalcGeometry3D.colElementSolid IsNot Nothing AndAlso CalcGeometry3D.colElementSolid.ContainsKey(elem.Id.IntegerValue) Then
            '连续计算的时候重复的元素用原来的实体
            Return CalcGeometry3D.colElementSolid(elem.Id.IntegerValue)
        End If

        Dim opt As New Options
        ' Hidden geometry is included so that invisible parts of the element still count toward
        ' its solid.
        opt.IncludeNonVisibleObjects = True
        opt.DetailLevel = detaiLevel

        Dim com As GeometryElement = elem.Geometry(opt)

        If com Is Nothing Then
            Return Nothing
        End If

        Dim solids As Solid() = Nothing
        ' The collected solids are merged into one solid by Intersect.GetUnionSolid on the next
        ' line.
        CalcGeometry3D.GetSolidsFromGeometryObject(com, solids, False)

        Dim ElemSolid As Solid = Intersect.GetUnionSolid(solids)
        If colElementSolid IsNot Nothing Then
            ' Whatever GetUnionSolid returns is stored, so later calls for this element skip the
            ' geometry extraction.
            colElementSolid.Add(elem.Id.IntegerValue, ElemSolid)
        End If

        Return ElemSolid

    End Function

    ''' <summary>
    ''' 从构建的几何体中获取实体：用不包括模型的连接体和非几何体
    ''' </summary>
    ''' <param name="geoElem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSolidFromGeometryObject(geoElem As GeometryElement) As Solid

        Dim retSolid As Solid = Nothing

        '遍历构件所包含的各个几何体。
        For Each geoObj As GeometryObject In geoElem

            '几何体的各种类型主要包括：Curve like lines and arcs，Meshes which represent a set of triangles,，Solids like boxes and cylinders
            If TypeOf geoObj Is Solid Then

                retSolid = CType(geoObj, Solid)
                ' Skips solids that have no faces or whose absolute volume is below the fixed
                ' threshold, so tiny or empty solids are passed over.
                If retSolid Is Nothing OrElse retSolid.Faces.Size <= 0 OrElse Math.Abs(retSolid.Volume) < 0.0032808398950131233 Then Continue For
                ' A negative volume is rebuilt by blending the first edge loop of the first and
                ' last faces from GetAllTopBottomPlanarFacesList. If that fails, the exception is
                ' swallowed and the negative-volume solid is returned unchanged.
                If retSolid.Volume < 0 Then
                    '说明放样出来的实体体积为负，即表示实体的顶面和底面命令不对，应该是人为造成的
                    '思路：求得最大的环和最小的环，以此作为边线放样求得正确的实体
                    Dim planarFaces As List(Of PlanarFace) = CalcGeometry3D.GetAllTopBottomPlanarFacesList(retSolid)
                    Try
                        Dim bottomFace As Face = planarFaces(0)
                        Dim TopFace As Face = planarFaces(planarFaces.Count - 1)
                        retSolid = GeometryCreationUtilities.CreateBlendGeometry(bottomFace.GetEdgesAsCurveLoops()(0), TopFace.GetEdgesAsCurveLoops()(0), Nothing)
                    Catch ex As Exception
                        '不做处理
                    End Try
                End If

                ' The first qualifying solid ends the search, so solids later in the geometry are
                ' never examined.
                Return retSolid

            ElseIf TypeOf geoObj Is GeometryInstance Then
                ' Nested instance geometry is searched recursively. Its result is returned only if
                ' it passes the same face-count and volume test; otherwise the loop continues.
                retSolid = GetSolidFromGeometryObject(CType(geoObj, GeometryInstance).GetInstanceGeometry())

                If Not retSolid Is Nothing AndAlso retSolid.Faces.Size > 0 AndAlso Math.Abs(retSolid.Volume) >= 0.0032808398950131233 Then
                    '只返回第一个符合条件的solid

                    Return retSolid
                End If
            End If

        Next

        ' When nothing qualified, this holds the last value assigned in the loop, which may be a
        ' skipped small solid or a rejected nested result rather than Nothing.
        Return retSolid

    End Function


    ''' <summary>
    ''' 获取实体的高：用于计算墙体单个实体的高度提供给截取面及他们的边面计算
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSolidHeight(s As Solid) As Double
        If s Is Nothing Then
            Return 0
        Else
            ' The height is the Z extent of the solid's bounding box. A solid of Nothing or a
            ' missing box gives 0.
            Dim curBox As BoundingBoxXYZ = s.GetBoundingBox()

            If Not curBox Is Nothing Then
                Return Math.Abs(curBox.Max.Z - curBox.Min.Z)
            Else
                Return 0
            End If
        End If
    End Function


    Public Shared Function GetSolidSideFaceArray(solid As Solid) As FaceArray

        ' Returned empty for a Nothing solid or one with no faces.
        Dim faceArr As New FaceArray

        If solid Is Nothing Then
            Return faceArr
        End If

        If solid.Faces.Size <= 0 Then
            Return faceArr
        End If

        ' Planar faces are kept unless their normal points straight up or down within PRECISION.
        ' For example, a top face with Z = 1 is dropped, while an inclined plane is kept. Every
        ' non-planar face, such as a cylinder side, is kept.
        For Each face As Face In solid.Faces
            If TypeOf face Is PlanarFace Then
                Dim pFace As PlanarFace = CType(face, PlanarFace)
                ' Both normal checks sample the face at UV (0.5, 0.5); for a plane this gives the
                ' one normal of the face.
                If Not Math.Abs(pFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
                    If Not Math.Abs(pFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        faceArr.Append(pFace)
                    End If
                End If

            Else
                faceArr.Append(face)

            End If
        Next

        Return faceArr

    End Function

End Class
