Imports Autodesk.Revit.DB

' CalcGeometry3D's members that the solid boolean operations (Intersect.IntersectAndUnionSolid/.DifferenceSolidAndCustomBox) use, and what they use, moved whole
' from CalcGeometry3D.vb, .TopFaceAndCurveArrays, .CurveOnCurveAndXYZDirection and .VolumeAndGetSolid (left out with the rest of the group).
Partial Public Class CalcGeometry3D
    '误差
    Public Const PRECISION As Double = 0.001
    ''' <summary>
    ''' This dictionary is shared by all callers, since it is Shared.
    ''' </summary>
    Public Shared colElementSolid As Dictionary(Of Integer, Solid) '存放每个元素Solid

    ''' <summary>
    ''' 获取构件的实体：用于进行连续计算工程量则调用2017_3_6 施工区实体工程量变更需要用到
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ExtraSolid(elem As Autodesk.Revit.DB.Element) As Solid
        ' The cache is used only while colElementSolid is not Nothing. An entry is never
        ' refreshed, so edits to the element are not seen until the collection is cleared.
        If CalcGeometry3D.colElementSolid IsNot Nothing AndAlso CalcGeometry3D.colElementSolid.ContainsKey(elem.Id.IntegerValue) Then
            '连续计算的时候重复的元素用原来的实体
            Return CalcGeometry3D.colElementSolid(elem.Id.IntegerValue)
        End If
        Dim opt As New Options
        opt.ComputeReferences = True
        ' Geometry is read here only on a cache miss.
        Dim com As GeometryElement = elem.Geometry(opt)
        If com Is Nothing Then
            Return Nothing
        End If
        Dim solids As Solid() = Nothing
        CalcGeometry3D.GetSolidsFromGeometryObject(com, solids, False)
        Dim ElemSolid As Solid = Intersect.GetUnionSolid(solids)

        ' ContainsKey was checked above, so Add does not hit an existing key here.
        If CalcGeometry3D.colElementSolid IsNot Nothing Then
            '连续计算的时候重复的元素用原来的实体缓存下来
            CalcGeometry3D.colElementSolid.Add(elem.Id.IntegerValue, ElemSolid)
        End If

        Return ElemSolid
    End Function

    ''' <summary>
    ''' 获取单个构件所有Solid 2015年3月06日
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="isVisible"></param>
    ''' <param name="DetailLevel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSolids(elem As Autodesk.Revit.DB.Element, Optional isVisible As Boolean = False, Optional DetailLevel As ViewDetailLevel = ViewDetailLevel.Fine) As Solid()
        Dim retSolids As Solid() = Nothing

        '定义并初始化Options   
        Dim opt As New Options()
        opt.ComputeReferences = True
        ' isVisible sets IncludeNonVisibleObjects, so True also collects geometry that is not
        ' normally shown.
        opt.IncludeNonVisibleObjects = isVisible
        opt.DetailLevel = DetailLevel

        '获取构件的几何信息   
        Dim com As GeometryElement = elem.Geometry(opt)

        If com Is Nothing Then
            ' Returns Nothing both when the element has no geometry and when no solid passes the
            ' filters.
            Return Nothing
        End If
        CalcGeometry3D.GetSolidsFromGeometryObject(com, retSolids, isVisible)
        Return retSolids

    End Function

    ''' <summary>
    ''' 从构建的几何体中获取实体，可以获取几何的所有实体
    ''' </summary>
    ''' <param name="geoElem"></param>
    ''' <param name="solids"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetSolidsFromGeometryObject(geoElem As GeometryElement, ByRef solids As Solid(), isVisible As Boolean)
        For Each geoObj As GeometryObject In geoElem
            If TypeOf geoObj Is Solid Then
                Dim sold As Solid = CType(geoObj, Solid)
                ' This volume threshold is lower than the one in GetSolidFromGeometryObject, so
                ' this path keeps smaller solids.
                If Not sold Is Nothing AndAlso sold.Faces.Size() > 0 AndAlso Math.Abs(sold.Volume) >= 0.000001 Then
                    If sold.Volume < 0 Then
                        '掉头
                        Dim topFace As PlanarFace = Nothing
                        Dim bottomFace As PlanarFace = Nothing
                        ' A negative volume is rebuilt from top to bottom only for solids that
                        ' IsStretchSolid accepts. Otherwise, or if the blend throws, the negative
                        ' solid is added as it is, and volume sums drop by its size.
                        If CalcGeometry3D.IsStretchSolid(sold, topFace, bottomFace) Then
                            Try
                                sold = GeometryCreationUtilities.CreateBlendGeometry(topFace.GetEdgesAsCurveLoops()(0), bottomFace.GetEdgesAsCurveLoops()(0), Nothing)
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                    ' The array grows by one slot per solid, and ReDim Preserve copies it each
                    ' time. It stays Nothing when no solid qualifies, so callers must test for
                    ' Nothing rather than for zero length.
                    If solids Is Nothing Then
                        ReDim solids(0)
                    Else
                        ReDim Preserve solids(solids.Length)
                    End If
                    solids(solids.Length - 1) = sold
                End If
            ElseIf TypeOf geoObj Is GeometryInstance Then
                CalcGeometry3D.GetSolidsFromGeometryObject(CType(geoObj, GeometryInstance).GetInstanceGeometry(), solids, isVisible)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 判断两个实体是否相同
    ''' </summary>
    ''' <param name="s1"></param>
    ''' <param name="s2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsSameSolid(s1 As Solid, s2 As Solid) As Boolean
        If s1 Is Nothing OrElse s2 Is Nothing Then
            Return False
        End If
        Dim h1 As Integer = s1.GetHashCode()
        Dim h2 As Integer = s2.GetHashCode()
        If h1 = h2 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Shared Function IsStretchSolid(ByVal rvtSolid As Solid, ByRef face1 As PlanarFace, ByRef face2 As PlanarFace) As Boolean
        '1.先确定里面有符合规则的面
        Dim listFace As New List(Of List(Of PlData))
        For Each f In rvtSolid.Faces
            If TypeOf f Is PlanarFace Then

                Dim p1 As PlData = GetAllCxOutlineByFace1(CType(f, PlanarFace))
                AddPlanarFace(listFace, p1)
            End If
        Next
        '2.获取最大的面
        Dim retListFace As List(Of PlData) = Nothing
        Dim count1 As Integer = 0
        For Each lis In listFace
            ' Only groups of exactly two faces count as a matching pair of caps; among them the
            ' pair with the most edges wins, and ties keep the first found.
            If lis.Count = 2 AndAlso lis(0).Count > count1 Then
                count1 = lis(0).Count
                retListFace = lis
            End If
        Next
        If retListFace Is Nothing Then
            Return False
        Else
            face1 = retListFace(0).Pl
            face2 = retListFace(1).Pl
            Return True
        End If
    End Function
#Region "获取组合构件中最大面的信息"

    Private Shared Sub AddPlanarFace(ByRef listFaces As List(Of List(Of PlData)), ByVal pl As PlData)
        '查找是否有面积与周长相等的
        For Each lis In listFaces
            Dim p As PlData = lis(0)
            ' Faces are grouped when their areas differ by at most 0.1 square feet, their edge
            ' counts match and their normals are parallel or opposite. Only the first face of each
            ' group is compared.
            If Math.Abs(p.Pl.Area - pl.Pl.Area) > 0.1 Then
                Continue For
            End If
            If Not p.Count = pl.Count Then
                Continue For
            End If
            Dim pNormal1 As XYZ = p.Pl.FaceNormal
            If Not pNormal1.IsAlmostEqualTo(pl.Pl.FaceNormal, PRECISION) _
                AndAlso Not pNormal1.IsAlmostEqualTo(pl.Pl.FaceNormal * -1, PRECISION) Then
                Continue For
            End If
            lis.Add(pl)
            Return
        Next
        listFaces.Add(New List(Of PlData) From {pl})
    End Sub

    Private Shared Function GetAllCxOutlineByFace1(ByVal reviteface As PlanarFace) As PlData
        ' Count covers the edges of every loop, holes included, and Dist is the total length of
        ' those edges.
        Dim count1 As Integer = 0 '总个数
        Dim count2 As Double = 0 '总长度
        Dim listCurve1 As List(Of List(Of Curve)) = GetAllListCurvesByFace(reviteface)
        For Each lis As List(Of Curve) In listCurve1
            For Each line As Curve In lis
                count2 += line.Length
                count1 += 1
            Next
        Next
        Return New PlData With {.Pl = reviteface, .Count = count1, .Dist = count2}
    End Function

    Private Shared Function GetAllListCurvesByFace(reviteface As Face) As List(Of List(Of Curve))
        Dim rtnListCurve1 As List(Of List(Of Curve)) = New List(Of List(Of Curve))
        For Each iter As CurveLoop In reviteface.GetEdgesAsCurveLoops()
            Dim listCurve As List(Of Curve) = New List(Of Curve)
            For Each line As Curve In iter
                listCurve.Add(line)
            Next
            ' Loops without curves are dropped, so every inner list is non-empty.
            If Not listCurve.Count = 0 Then
                rtnListCurve1.Add(listCurve)
            End If
        Next
        Return rtnListCurve1
    End Function
#End Region

#Region "平面信息数组"
    Private Class PlData
        Public Pl As PlanarFace
        Public Count As Integer
        Public Dist As Double
    End Class
#End Region

End Class
