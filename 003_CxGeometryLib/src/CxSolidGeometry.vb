' Builds, combines, intersects and cuts CxSolid values, and pulls out planar faces parallel to a
' cutting plane. ConstructCxSolid turns a GraphicsBlock into curves at a base height and sweeps
' them into a solid. The cut helpers call CxSolid.CutByPlane and return either the upper or the
' lower pieces. GetCutSolidFaceByPlane passes the upper pieces to the list overload of
' GetFaceWithMinDistance. GetCutGraphicsByHorizontallyCutting chains these steps for a horizontal
' plane and converts the chosen face back into a GraphicsBlock.
Imports CadLib
Imports CXSolidClass
Public Class CxSolidGeometry

    ''' <summary>
    ''' 构建实体
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function ConstructCxSolid(ByVal obj As GraphicsBlock, ByVal begHeight As Double, ByVal vector As CxXYZ, ByVal sweepHeight As Double) As CXSolidClass.CxSolid
        If obj Is Nothing Then
            Return Nothing
        End If
        Dim sbsolid As CXSolidClass.CxSolid = Nothing
        '创建实体
        Try
            ' The block's curves are placed at begHeight and swept along vector*sweepHeight, so
            ' the solid's depth scales with the vector's length.
            Dim listCurve = TransformCx2DAnd3D.TransformUnionBlockToCxCruves(obj, begHeight)
            sbsolid = CXSolidClass.CxSolid.CreateByFaceAndDirect(listCurve, vector * sweepHeight)
        Catch ex As Exception

        End Try

        Return sbsolid
    End Function

    ''' <summary>
    ''' 获得所有实体的合并实体
    ''' </summary>
    ''' <param name="CurSolid"></param>
    ''' <param name="solids"></param>
    ''' <returns></returns>
    Public Shared Function GetUnionSolid(ByVal CurSolid As CxSolid, ByVal solids As CxSolid()) As CxSolid
        ' Union results are folded one by one into CurSolid, skipping Nothing entries. An empty
        ' array returns CurSolid unchanged.
        For Each solid In solids
            If solid Is Nothing Then Continue For
            CurSolid = CurSolid.Union(solid)
        Next
        Return CurSolid
    End Function
    '获得二个实体相交的实体
    Public Shared Function GetTwoSolidIntersect(ByVal oriSolid As CxSolid, ByVal crossSolid As CxSolid, ByRef intersectSolid As CxSolid) As Boolean
        ' Success is judged only by whether Intersect returned an object; the result is handed
        ' back through intersectSolid either way.
        intersectSolid = oriSolid.Intersect(crossSolid)
        If intersectSolid Is Nothing Then
            Return False
        Else
            Return True
        End If

    End Function
    '获得一个CxSolid 被一个平面方向的分成二个实体 特别是主方向 求出
    Public Shared Function GetCutSolidByPlaneWithSameNormal(ByVal solid As CxSolid, ByVal plane As CxPlane) As List(Of CxSolid)
        Dim upsolids As New List(Of CxSolid), belowsolids As New List(Of CxSolid)
        Dim face As CxFace = Nothing
        ' The upper list is the group on the side of the plane's normal. If CutByPlane reports no
        ' split, Nothing is returned instead of an empty list.
        If solid.CutByPlane(plane, upsolids, belowsolids) Then '分成二部分返回
            Return upsolids
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' 获得一个CxSolid 被一个平面方向的分成二个实体 特别是主方向 求出 
    ''' </summary>
    ''' <param name="solid"></param>
    ''' <param name="plane"></param>
    ''' <returns>被一个平面方向的分成二个实体'法向量与主方向相反的实体数组</returns>
    Public Shared Function GetCutSolidByPlaneWithOppositeNormal(ByVal solid As CxSolid, ByVal plane As CxPlane) As List(Of CxSolid)
        Dim upsolids As New List(Of CxSolid), belowsolids As New List(Of CxSolid)
        Dim face As CxFace = Nothing
        ' Same cut as the method above, but the lower group is returned.
        If solid.CutByPlane(plane, upsolids, belowsolids) Then '分成二部分返回
            Return belowsolids
        Else
            Return Nothing
        End If
    End Function

    '获取 CxSolid 被一个平面切割后 距离平面最近的面 cutPlane的法向量 与面的法向量垂直时 最近的面
    ''' <summary>
    ''' 获取 CxSolid 被一个平面切割后 距离平面最近的面  
    ''' </summary>
    ''' <param name="solid"></param>
    ''' <param name="plane">面的法向量与plane法向量平行</param>
    ''' <returns></returns>
    Public Shared Function GetCutSolidFaceByPlane(solid As CxSolid, ByVal plane As CxPlane) As CxFace
        Dim uppersolids As List(Of CxSolid), lowersolids As List(Of CxSolid)
        uppersolids = New List(Of CxSolid)
        lowersolids = New List(Of CxSolid)
        Dim face As CxFace = Nothing
        ' Only the upper pieces are searched. If the cut fails, the result is Nothing.
        If solid.CutByPlane(plane, uppersolids, lowersolids) Then
            face = GetFaceWithMinDistance(uppersolids, plane)
        End If
        Return face
    End Function

    Public Shared Function GetCutSolidFaceByPlane(solid As CxSolid, ByVal point As PointDouble, ByVal height As Double, Optional ByVal normal As CxXYZ = Nothing) As CxFace
        ' With no normal given, the plane is horizontal through the 2D point lifted to the given
        ' height.
        If normal Is Nothing Then normal = CxXYZ.BasisZ
        Dim cenxyz = TransformCx2DAnd3D.PointDoubleToCxXYZ(point, height)
        Dim plane = New CxPlane(cenxyz, normal)
        Return GetCutSolidFaceByPlane(solid, plane)
    End Function

    ''' <summary>
    ''' 获取距离一个平面距离最大 并且最大面积的面
    ''' </summary>
    ''' <param name="solid">实体对象</param> 
    ''' <param name="plane">平面位置</param> 
    ''' <returns></returns>
    ''' 
    Public Shared Function GetFaceWithMinDistance(ByVal solid As CxSolid, ByVal plane As CxPlane) As CxFace
        Dim _maxFace As CxFace = Nothing
        Dim minDistance As Double = Double.MinValue
        ' Only planar faces parallel to the plane are candidates, and each is measured by its
        ' first vertex only. The strict greater-than starting from Double.MinValue keeps the
        ' farthest face.
        For Each face In solid.Faces
            If TypeOf face Is CxPlanarFace Then
                Dim Normal As CxXYZ = face.ComputeNormal(Nothing)
                Dim ang = Normal.GetTowVectorAngle(plane.Normal)
                If BaseCalculation.BoolEqualDouble(ang, 0) OrElse BaseCalculation.BoolEqualDouble(ang, 180) Then
                    Dim _xyzs = DirectCast(face, CxPlanarFace).Xyzs
                    Dim PointDistance = DirectCast(plane, CxSurface).GetProjectDistance(_xyzs(0))
                    If PointDistance > minDistance Then
                        _maxFace = face
                        minDistance = PointDistance
                    ElseIf PointDistance = minDistance Then
                        If face.Area > _maxFace.Area Then
                            _maxFace = face
                        End If
                    End If
                End If
            End If
        Next
        Return _maxFace
    End Function
    Public Shared Function GetFaceWithMinDistance(ByVal listSolid As List(Of CxSolid), ByVal plane As CxPlane) As CxFace
        Dim _maxFace As CxFace = Nothing
        ' Unlike the single-solid overload, this overload starts from Double.MaxValue and keeps
        ' the smallest distance across every face of every solid, with exact ties again broken by
        ' larger area.
        Dim minDistance As Double = Double.MaxValue
        For Each solid In listSolid
            For Each face In solid.Faces
                If TypeOf face Is CxPlanarFace Then
                    Dim Normal As CxXYZ = face.ComputeNormal(Nothing)
                    Dim ang = Normal.GetTowVectorAngle(plane.Normal)
                    If BaseCalculation.BoolEqualDouble(ang, 0) OrElse BaseCalculation.BoolEqualDouble(ang, 180) Then
                        Dim _xyzs = DirectCast(face, CxPlanarFace).Xyzs
                        Dim PointDistance = DirectCast(plane, CxSurface).GetProjectDistance(_xyzs(0))
                        If PointDistance < minDistance Then
                            _maxFace = face
                            minDistance = PointDistance
                        ElseIf PointDistance = minDistance Then
                            If face.Area > _maxFace.Area Then
                                _maxFace = face
                            End If
                        End If
                    End If
                End If
            Next
        Next

        Return _maxFace
    End Function
    Public Shared Function GetCutGraphicsByHorizontallyCutting(ByVal solid As CxSolid, ByVal point As PointDouble, ByVal height As Double) As GraphicsBlock
        ' A Nothing face or a failed conversion both end the chain with Nothing.
        Dim face As CxFace = GetCutSolidFaceByPlane(solid, point, height, CxXYZ.BasisZ)
        If face Is Nothing Then Return Nothing
        Dim cutgraphics As GraphicsBlock = TransformCx2DAnd3D.OutLineToGraphicsBlock(face)
        If cutgraphics Is Nothing Then Return Nothing
        ' The block is passed as both the source and the target argument of GetExtenGraphy, with 0
        ' and False, before it is returned.
        GraphicsMathLib.LayerObjectClass.GetExtenGraphy(cutgraphics, 0, cutgraphics, False)
        Return cutgraphics

    End Function
End Class
