' Finds the bottom faces of Revit geometry, either from a given solid or from an element's own
' solids and its transformed family-symbol geometry. Every method follows the same path. It
' gathers faces, then keeps those whose normal lies within a threshold angle of the vertical axis
' in either direction. It then narrows them by normal direction, or by the Z of the point each
' face evaluates at parameter (0.5, 0.5). The methods differ in the face types they accept, the
' angle limit and the tie-breaking, and the last also returns the planar faces that meet the
' lowest ones.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports Autodesk.Revit.DB.Electrical
Imports System.IO
Partial Public Class GeometryClass
    '从模型获取底面方法2
    
    Public Shared Function GetDFaceFromSolid(ByVal doc As Document, app As Autodesk.Revit.ApplicationServices.Application, ByVal solid As Solid) As List(Of Face)
        ' Takes planar, ruled and cylindrical faces of one solid and keeps those within 89° of
        ' vertical. A single candidate is returned only if it faces down. Otherwise downward
        ' planar faces plus the lowest ruled faces are returned. A Nothing solid gives an empty
        ' list.
        Dim isface As Boolean = False
        Dim dfaces0 As New List(Of Face)  '存储最低面
        Dim dFaces As New List(Of Face) '存储候选底面
        If solid Is Nothing Then Return dfaces0
        Dim faceit1 As FaceArrayIterator = solid.Faces.ForwardIterator()
        While faceit1.MoveNext
            If TypeOf (faceit1.Current) Is PlanarFace Then
                Dim pface As PlanarFace = TryCast(faceit1.Current, PlanarFace)
                If pface Is Nothing Then
                    Continue While
                End If
                isface = True
                '对于平面筛选其法向量与Z轴的夹角小于89度的面
                Dim angle_to_z As Double = 0.0
                ' ComputeNormal is taken at the parameter midpoint (0.5, 0.5), and AngleTo returns
                ' an angle between 0 and π.
                angle_to_z = pface.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                ' Folding into 0..π/2 treats up- and down-facing normals alike. For example, a
                ' normal of (0,0,-1) gives π, which folds to 0.
                If angle_to_z > Math.PI / 2 Then
                    angle_to_z = Math.PI - angle_to_z
                End If
                ' 89° is about 1.553 rad. A vertical wall face (90°) is dropped, while a face
                ' whose normal is 60° from Z is kept.
                If angle_to_z < 89 / 180 * Math.PI Then
                    '符合条件的面才入集合
                    dFaces.Add(pface)
                End If
            ElseIf TypeOf (faceit1.Current) Is RuledFace Then
                Dim pface As RuledFace = TryCast(faceit1.Current, RuledFace)
                If pface Is Nothing Then
                    Continue While
                End If
                isface = True
                '对于平面筛选其法向量与Z轴的夹角小于89度的面
                Dim angle_to_z As Double = 0.0
                angle_to_z = pface.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                If angle_to_z > Math.PI / 2 Then
                    angle_to_z = Math.PI - angle_to_z
                End If
                If angle_to_z < 89 / 180 * Math.PI Then
                    '符合条件的面才入集合
                    dFaces.Add(pface)
                End If
            ElseIf TypeOf (faceit1.Current) Is CylindricalFace Then
                Dim pface As CylindricalFace = TryCast(faceit1.Current, CylindricalFace)
                If pface Is Nothing Then
                    Continue While
                End If
                isface = True
                '对于平面筛选其法向量与Z轴的夹角小于89度的面
                Dim angle_to_z As Double = 0.0
                angle_to_z = pface.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                If angle_to_z > Math.PI / 2 Then
                    angle_to_z = Math.PI - angle_to_z
                End If
                If angle_to_z < 89 / 180 * Math.PI Then
                    '符合条件的面才入集合
                    dFaces.Add(pface)
                End If
            End If
        End While
        '筛选完后，如果只有一个面就直接返回，一般情况的筛选
        If dFaces.Count = 1 Then
            '只有一个面就直接返回
            Dim dface As Face = dFaces.Item(0)
            Dim angle_to_z2 As Double = 0.0
            ' This is measured against -Z, so the sole candidate survives only if its normal
            ' points more than 1° below horizontal. A top face with normal +Z gives π and the list
            ' comes back empty.
            angle_to_z2 = dface.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).AngleTo(New XYZ(0, 0, -1))
            If angle_to_z2 < 89 / 180 * Math.PI Then
                '符合条件的面才入集合
                dfaces0.Add(dface)
            End If
            Return dfaces0
        Else
            ' 999 is never compared against, because the first ruled face (nPFace = 0) overwrites
            ' it.
            Dim zmin As Double = 999
            Dim nPFace As Integer = 0
            For Each face As Face In dFaces
                ' Cylindrical faces can be candidates, but this branch has no case for them, so
                ' they are returned only when they are the sole candidate.
                If TypeOf (face) Is PlanarFace Then
                    Dim pface As PlanarFace = CType(face, PlanarFace)
                    ' Planar faces need only a downward normal, and their height is not compared.
                    If pface.FaceNormal.Z < 0 Then
                        dfaces0.Add(pface)
                    End If
                ElseIf TypeOf (face) Is RuledFace Then
                    Dim pface As RuledFace = CType(face, RuledFace)
                    If nPFace = 0 Then
                        zmin = pface.Evaluate(New UV(0.5, 0.5)).Z
                        dfaces0.Add(pface)
                        nPFace = nPFace + 1
                    Else
                        If pface.Evaluate(New UV(0.5, 0.5)).Z < zmin Then
                            zmin = pface.Evaluate(New UV(0.5, 0.5)).Z
                            ' A strictly lower ruled face clears dfaces0, which also removes
                            ' planar faces already added, so the result depends on face order.
                            dfaces0.Clear()
                            dfaces0.Add(pface)
                        ElseIf GeometryMath.double_equals(pface.Evaluate(New UV(0.5, 0.5)).Z, zmin) Then
                            dfaces0.Add(pface)
                        End If
                        nPFace = nPFace + 1
                    End If
                End If
            Next
            Return dfaces0
        End If
    End Function
    '从实例中获得候选底面方法1, 面积相等时取比较靠下的面
    Public Shared Function GetDFaceFromInstance1(ByVal doc As Document, app As Autodesk.Revit.ApplicationServices.Application, ByVal elm As Element) As List(Of Face)
        ' Merges the element's solids into one, then applies the same 89° filter. With several
        ' candidates it returns downward planar faces plus ruled faces where, among faces of equal
        ' area, only the lower one is kept.
        Dim dfaces0 As New List(Of Face)  '存储最低面
        Dim dFaces As New List(Of Face) '存储候选底面
        Dim dfaces2 As New List(Of Face) '存储最低面
        ' IncludeNonVisibleObjects brings in hidden geometry as well, and ComputeReferences gives
        ' the returned faces references for later API calls.
        Dim opt As Autodesk.Revit.DB.Options = app.Create.NewGeometryOptions()
        opt.IncludeNonVisibleObjects = True
        opt.ComputeReferences = True
        Dim geomElem As GeometryElement = elm.get_Geometry(opt)
        If Not geomElem Is Nothing AndAlso geomElem.Count > 0 Then
            Dim isface As Boolean = False
            Dim outsolid As Solid = Nothing
            For Each gObj In geomElem
                If TypeOf gObj Is Solid Then
                    Dim solid As Solid = DirectCast(gObj, Solid)
                    ' Solids under 0.001 cubic feet (Revit internal units) are skipped, so empty
                    ' or degenerate solids never enter the union.
                    If solid.Volume < 0.001 Then
                        Continue For
                    End If
                    If outsolid Is Nothing Then
                        outsolid = solid
                    Else
                        ' Each further solid is unioned into outsolid, so the candidate faces
                        ' describe the combined shape rather than each piece separately.
                        outsolid = BooleanOperationsUtils.ExecuteBooleanOperation(outsolid, solid, BooleanOperationsType.Union)
                    End If
                End If
            Next
            If Not isface Then
                For Each geomObj In geomElem
                    If TypeOf geomObj Is GeometryInstance Then
                        Dim instance As GeometryInstance = DirectCast(geomObj, GeometryInstance)
                        Dim symbolGeometry As GeometryElement = instance.Symbol.get_Geometry(opt)
                        If Not symbolGeometry Is Nothing Then
                            ' GetTransformed places the symbol geometry at the instance's
                            ' position, so its Z values are comparable with the element's own
                            ' solids.
                            Dim instanceGeometry As GeometryElement = symbolGeometry.GetTransformed(instance.Transform)
                            For Each gObject In instanceGeometry
                                If TypeOf gObject Is Solid Then
                                    Dim solid As Solid = DirectCast(gObject, Solid)
                                    If solid.Volume < 0.001 Then
                                        Continue For
                                    End If
                                    If outsolid Is Nothing Then
                                        outsolid = solid
                                    Else
                                        outsolid = BooleanOperationsUtils.ExecuteBooleanOperation(outsolid, solid, BooleanOperationsType.Union)
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If
            '筛选完毕
            If outsolid Is Nothing Then
                ' When no solid passed the volume threshold there are no faces to examine.
                Return dfaces0
            End If
            Dim faceit1 As FaceArrayIterator = outsolid.Faces.ForwardIterator()
            While faceit1.MoveNext
                If TypeOf (faceit1.Current) Is PlanarFace Then
                    Dim pface As PlanarFace = TryCast(faceit1.Current, PlanarFace)
                    If pface Is Nothing Then
                        Continue While
                    End If
                    isface = True
                    '对于平面筛选其法向量与Z轴的夹角小于89度的面
                    Dim angle_to_z As Double = 0.0
                    angle_to_z = pface.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                    If angle_to_z > Math.PI / 2 Then
                        angle_to_z = Math.PI - angle_to_z
                    End If
                    If angle_to_z < 89 / 180 * Math.PI Then
                        '符合条件的面才入集合
                        dFaces.Add(pface)
                    End If
                ElseIf TypeOf (faceit1.Current) Is RuledFace Then
                    Dim pface As RuledFace = TryCast(faceit1.Current, RuledFace)
                    If pface Is Nothing Then
                        Continue While
                    End If
                    isface = True
                    '对于平面筛选其法向量与Z轴的夹角小于89度的面
                    Dim angle_to_z As Double = 0.0
                    angle_to_z = pface.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                    If angle_to_z > Math.PI / 2 Then
                        angle_to_z = Math.PI - angle_to_z
                    End If
                    If angle_to_z < 89 / 180 * Math.PI Then
                        '符合条件的面才入集合
                        dFaces.Add(pface)
                    End If
                ElseIf TypeOf (faceit1.Current) Is CylindricalFace Then
                    Dim pface As CylindricalFace = TryCast(faceit1.Current, CylindricalFace)
                    If pface Is Nothing Then
                        Continue While
                    End If
                    isface = True
                    '对于平面筛选其法向量与Z轴的夹角小于89度的面
                    Dim angle_to_z As Double = 0.0
                    angle_to_z = pface.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                    If angle_to_z > Math.PI / 2 Then
                        angle_to_z = Math.PI - angle_to_z
                    End If
                    If angle_to_z < 89 / 180 * Math.PI Then
                        '符合条件的面才入集合
                        dFaces.Add(pface)
                    End If
                End If
            End While
            '筛选完后，如果只有一个面就直接返回，一般情况的筛选
            If dFaces.Count = 1 Then
                '只有一个面就直接返回
                Dim dface As Face = dFaces.Item(0)
                Dim angle_to_z2 As Double = 0.0
                ' Same downward check as in GetDFaceFromSolid: a sole upward-facing candidate
                ' yields an empty list.
                angle_to_z2 = dface.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).AngleTo(New XYZ(0, 0, -1))
                If angle_to_z2 < 89 / 180 * Math.PI Then
                    '符合条件的面才入集合
                    dfaces0.Add(dface)
                End If
                Return dfaces0
            Else
                '进一步筛选，平面选法向量z分量小于0的
                Dim zmin As Double = 999
                Dim nPFace As Integer = 0
                For Each face As Face In dFaces
                    If TypeOf (face) Is PlanarFace Then
                        Dim pface As PlanarFace = CType(face, PlanarFace)
                        If pface.FaceNormal.Z < 0 Then
                            dfaces0.Add(pface)
                        End If
                    ElseIf TypeOf (face) Is RuledFace Then
                        Dim pface As RuledFace = CType(face, RuledFace)
                        If nPFace = 0 Then
                            ' The first ruled face seeds dfaces2. zmin is set here, but later
                            ' ruled faces are compared by area against dfaces2, not against zmin.
                            zmin = pface.Evaluate(New UV(0.5, 0.5)).Z
                            dfaces2.Add(pface)
                            nPFace = nPFace + 1
                        Else
                            '处理多个最低面的情况
                            Dim nindex As Integer = -1
                            Dim isIn As Boolean = True '定义面是否有效
                            ' Only equal-area faces affect the decision. For example, with kept A
                            ' (area 2.0, Z 1.0) and new B (area 2.0, Z 0.5), A is removed and B
                            ' added. With B at Z 1.5, isIn becomes False and B is discarded. An
                            ' equal Z continues the scan.
                            For q As Integer = 0 To dfaces2.Count - 1
                                Dim pface2 As Face = dfaces2.Item(q)
                                '判别面积是否相等
                                If GeometryMath.double_equals(pface2.Area, pface.Area) Then
                                    '如果两个面的面积相等，判别Z坐标是否相等，比较靠下的
                                    If pface2.Evaluate(New UV(0.5, 0.5)).Z > pface.Evaluate(New UV(0.5, 0.5)).Z Then
                                        nindex = q
                                        Exit For
                                    ElseIf pface2.Evaluate(New UV(0.5, 0.5)).Z < pface.Evaluate(New UV(0.5, 0.5)).Z Then
                                        isIn = False  '定义面是否有效
                                        Exit For
                                    End If
                                End If
                            Next
                            ' Rebuilding the list without index nindex removes exactly that one
                            ' face.
                            If nindex >= 0 Then
                                '对之前的面进行删除
                                Dim l_faces As New List(Of Face)
                                For r As Integer = 0 To dfaces2.Count - 1
                                    If Not nindex = r Then
                                        l_faces.Add(dfaces2.Item(r))
                                    End If
                                Next
                                dfaces2 = l_faces
                            End If
                            If isIn Then
                                ' Faces whose area matches no kept face are always added, so ruled
                                ' faces of different sizes all survive regardless of height.
                                dfaces2.Add(pface)
                            End If
                            nPFace = nPFace + 1
                        End If
                    End If
                Next
                '剔除完毕
                For Each face As Face In dfaces2
                    dfaces0.Add(face)
                Next
                Return dfaces0
            End If
        End If
        ' Reached only when the element returns no geometry.
        Return dfaces0
    End Function
    ''' <summary>
    ''' Handles planar faces only. It collects every non-vertical planar face from the element's
    ''' solids, falling back to the transformed symbol geometry when none is found directly. It
    ''' returns the faces at the lowest evaluated Z, whichever way they face, except for the
    ''' single-candidate case.
    ''' </summary>
    Public Shared Function GetDFaceFromInstance(ByVal doc As Document, app As Autodesk.Revit.ApplicationServices.Application, ByVal elm As Element) As List(Of PlanarFace)
        Dim dfaces0 As New List(Of PlanarFace)  '存储最低面
        Dim dFaces As New List(Of PlanarFace) '存储候选底面
        Dim opt As Autodesk.Revit.DB.Options = app.Create.NewGeometryOptions()
        opt.IncludeNonVisibleObjects = True
        opt.ComputeReferences = True
        Dim geomElem As GeometryElement = elm.get_Geometry(opt)
        If Not geomElem Is Nothing AndAlso geomElem.Count > 0 Then
            Dim isface As Boolean = False
            For Each gObj In geomElem
                If TypeOf gObj Is Solid Then
                    Dim solid As Solid = DirectCast(gObj, Solid)
                    Dim faceit1 As FaceArrayIterator = solid.Faces.ForwardIterator()
                    While faceit1.MoveNext
                        Dim pface As PlanarFace = TryCast(faceit1.Current, PlanarFace)
                        If pface Is Nothing Then
                            Continue While
                        End If
                        ' isface records that a planar face came from the element's own solids,
                        ' and it decides whether the symbol geometry is read below.
                        isface = True
                        '对于平面筛选其法向量与Z轴的夹角小于90度的面
                        Dim angle_to_z As Double = 0.0
                        angle_to_z = pface.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                        If angle_to_z > Math.PI / 2 Then
                            angle_to_z = Math.PI - angle_to_z
                        End If
                        ' After folding, the angle is at most 90°, so this test excludes only
                        ' exactly vertical faces.
                        If angle_to_z < 90 / 180 * Math.PI Then
                            '符合条件的面才入集合
                            dFaces.Add(pface)
                        End If
                    End While
                End If
            Next
            If Not isface Then
                For Each geomObj In geomElem
                    If TypeOf geomObj Is GeometryInstance Then
                        Dim instance As GeometryInstance = DirectCast(geomObj, GeometryInstance)
                        Dim symbolGeometry As GeometryElement = instance.Symbol.get_Geometry(opt)
                        If Not symbolGeometry Is Nothing Then
                            Dim instanceGeometry As GeometryElement = symbolGeometry.GetTransformed(instance.Transform)
                            For Each gObject In instanceGeometry
                                If TypeOf gObject Is Solid Then
                                    Dim solid As Solid = DirectCast(gObject, Solid)
                                    Dim faceit1 As FaceArrayIterator = solid.Faces.ForwardIterator()
                                    While faceit1.MoveNext
                                        Dim pface As PlanarFace = TryCast(faceit1.Current, PlanarFace)
                                        If pface Is Nothing Then
                                            Continue While
                                        End If
                                        '对于平面筛选其法向量与Z轴的夹角小于90度的面
                                        Dim angle_to_z As Double = 0.0
                                        angle_to_z = pface.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                                        If angle_to_z > Math.PI / 2 Then
                                            angle_to_z = Math.PI - angle_to_z
                                        End If
                                        If angle_to_z < 90 / 180 * Math.PI Then
                                            '符合条件的面才入集合
                                            dFaces.Add(pface)
                                        End If
                                    End While
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        End If
        '筛选完后，如果只有一个面就直接返回，一般情况的筛选
        If dFaces.Count = 1 Then
            '只有一个面就直接返回
            Dim dface As PlanarFace = dFaces.Item(0)
            Dim angle_to_z2 As Double = 0.0
            ' Against -Z, < 90° means the normal's Z is negative, so a lone upward-facing
            ' candidate gives an empty list.
            angle_to_z2 = dface.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).AngleTo(New XYZ(0, 0, -1))
            If angle_to_z2 < 90 / 180 * Math.PI Then
                '符合条件的面才入集合
                dfaces0.Add(dface)
            End If
            Return dfaces0
        Else
            '根据z坐标进一步筛选
            Dim zmin As Double = 999
            ' An empty dFaces, such as when there is no geometry, skips the loop and returns an
            ' empty list. For example, with centre Z values 0.0, 3.0, 0.0, the first sets zmin,
            ' the second is ignored and the third ties, giving two faces.
            Dim nPFace As Integer = 0
            For Each face As PlanarFace In dFaces
                Dim zvalue As Double = face.Evaluate(New UV(0.5, 0.5)).Z
                If nPFace = 0 Then
                    zmin = zvalue
                    dfaces0.Add(face)
                    nPFace = nPFace + 1
                Else
                    If zvalue < zmin Then
                        zmin = zvalue
                        ' A strictly lower face discards everything collected so far.
                        dfaces0.Clear()
                        dfaces0.Add(face)
                    ElseIf GeometryMath.double_equals(zvalue, zmin) Then
                        dfaces0.Add(face)
                    End If
                    nPFace = nPFace + 1
                End If
            Next
            Return dfaces0
        End If
    End Function
    ''' <summary>
    ''' Finds the lowest planar faces whose normals are within 45° of vertical. From all of the
    ''' element's planar faces, it then returns those whose intersection with one of these lowest
    ''' faces yields a curve.
    ''' </summary>
    Public Shared Function GetDCFaceFromInstance(ByVal doc As Document, app As Autodesk.Revit.ApplicationServices.Application, ByVal elm As Element) As List(Of PlanarFace)
        Dim dfaces0 As New List(Of PlanarFace)  '存储最低面
        Dim dfaces1 As New List(Of PlanarFace)  '存储最低面
        Dim dFaces As New List(Of PlanarFace) '存储候选底面
        Dim allfaces As New List(Of PlanarFace) '底部靠近模型的面
        Dim opt As Autodesk.Revit.DB.Options = app.Create.NewGeometryOptions()
        ' Unlike the other methods, hidden geometry is not requested here, so only visible solids
        ' are searched.
        opt.ComputeReferences = True
        Dim geomElem As GeometryElement = elm.get_Geometry(opt)
        If Not geomElem Is Nothing AndAlso geomElem.Count > 0 Then
            Dim isface As Boolean = False
            For Each gObj In geomElem
                If TypeOf gObj Is Solid Then
                    Dim solid As Solid = DirectCast(gObj, Solid)
                    Dim faceit1 As FaceArrayIterator = solid.Faces.ForwardIterator()
                    While faceit1.MoveNext
                        Dim pface As PlanarFace = TryCast(faceit1.Current, PlanarFace)
                        If pface Is Nothing Then
                            Continue While
                        End If
                        ' allfaces keeps every planar face regardless of angle, because all of
                        ' them are tested against the lowest faces afterwards.
                        allfaces.Add(pface)
                        isface = True
                        '对于平面筛选其法向量与Z轴的夹角小于45度的面
                        Dim angle_to_z As Double = 0.0
                        angle_to_z = pface.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                        If angle_to_z > Math.PI / 2 Then
                            angle_to_z = Math.PI - angle_to_z
                        End If
                        ' Under the 45° limit, a face sloping 30° from horizontal passes and one
                        ' sloping 60° does not.
                        If angle_to_z < 45.0 / 180 * Math.PI Then
                            '符合条件的面才入集合
                            dFaces.Add(pface)
                        End If
                    End While
                End If
            Next
            If Not isface Then
                For Each geomObj In geomElem
                    If TypeOf geomObj Is GeometryInstance Then
                        Dim instance As GeometryInstance = DirectCast(geomObj, GeometryInstance)
                        Dim symbolGeometry As GeometryElement = instance.Symbol.get_Geometry(opt)
                        If Not symbolGeometry Is Nothing Then
                            Dim instanceGeometry As GeometryElement = symbolGeometry.GetTransformed(instance.Transform)
                            For Each gObject In instanceGeometry
                                If TypeOf gObject Is Solid Then
                                    Dim solid As Solid = DirectCast(gObject, Solid)
                                    Dim faceit1 As FaceArrayIterator = solid.Faces.ForwardIterator()
                                    While faceit1.MoveNext
                                        Dim pface As PlanarFace = TryCast(faceit1.Current, PlanarFace)
                                        If pface Is Nothing Then
                                            Continue While
                                        End If
                                        allfaces.Add(pface)
                                        '对于平面筛选其法向量与Z轴的夹角小于45度的面
                                        Dim angle_to_z As Double = 0.0
                                        angle_to_z = pface.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                                        If angle_to_z > Math.PI / 2 Then
                                            angle_to_z = Math.PI - angle_to_z
                                        End If
                                        If angle_to_z < 45.0 / 180 * Math.PI Then
                                            '符合条件的面才入集合
                                            dFaces.Add(pface)
                                        End If
                                    End While
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        End If
        '根据z坐标进一步筛选
        Dim zmin As Double = 999
        ' This is the same lowest-Z selection as GetDFaceFromInstance, but without the
        ' single-candidate downward check, so a lone upward face is still taken.
        Dim nPFace As Integer = 0
        For Each face As PlanarFace In dFaces
            Dim zvalue As Double = face.Evaluate(New UV(0.5, 0.5)).Z
            If nPFace = 0 Then
                zmin = zvalue
                dfaces0.Add(face)
                nPFace = nPFace + 1
            Else
                If zvalue < zmin Then
                    zmin = zvalue
                    dfaces0.Clear()
                    dfaces0.Add(face)
                ElseIf GeometryMath.double_equals(zvalue, zmin) Then
                    dfaces0.Add(face)
                End If
                nPFace = nPFace + 1
            End If
        Next

        '根据是否与模型相交进一步删除
        For Each face As PlanarFace In allfaces
            '判读是否与dfaces0相交
            For Each pface As PlanarFace In dfaces0
                Dim edge As Autodesk.Revit.DB.Curve = Nothing
                ' Intersect returns the result kind and fills edge ByRef with the intersection
                ' curve.
                Dim rxr As FaceIntersectionFaceResult = face.Intersect(pface, edge)
                If rxr = FaceIntersectionFaceResult.Intersecting Then
                    ' A face counts only when an actual curve comes back with the Intersecting
                    ' result.
                    If Not edge Is Nothing Then
                        '表示是相交的
                        dfaces1.Add(face)
                    End If
                End If
            Next
        Next
        ' A face meeting several lowest faces is added once per match, so the list can hold
        ' duplicates. It is empty when there is no geometry, no face within 45°, or no
        ' intersection.
        Return dfaces1
    End Function
End Class
