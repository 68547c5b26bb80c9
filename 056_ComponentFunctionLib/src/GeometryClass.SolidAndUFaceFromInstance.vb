' Gathers solids and near-horizontal faces from a Revit element's geometry, and uses the solids
' for an overlap test between elements. Each extractor asks for geometry with references computed.
' It first reads objects lying directly in the element's GeometryElement. When that pass finds
' nothing usable, it goes one level down into each GeometryInstance, reads the symbol geometry and
' moves it into place with the instance transform. The solid extractors feed CheckCoverByType,
' which intersects the first solid of one element with the first solid of each matching neighbour.
' The face extractors keep faces whose normal lies within 60 degrees of vertical, then reduce them
' to the highest ones.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB

Partial Public Class GeometryClass

    ''' <summary>
    ''' Returns every solid with at least one face and one edge. These come from the top level if
    ''' any qualify, otherwise from the nested instances. The list is empty when the element yields
    ''' no geometry. Unlike GetSolidFromInstance, it makes no IsValidObject check before reading
    ''' geometry.
    ''' </summary>
    Public Shared Function GetSolidFromInstance2(doc As Document, elem As Element) As List(Of Solid)
        Dim res As New List(Of Solid)
        Dim rsolid As Solid = Nothing
        Dim app As Application = doc.Application
        Dim geomSet As Options = app.Create.NewGeometryOptions
        ' References are requested so faces of the returned solids can be used where the API needs
        ' a Reference. The same Options object is reused for the symbol geometry below.
        geomSet.ComputeReferences = True
        Dim geoElem As GeometryElement = elem.get_Geometry(geomSet)
        If geoElem IsNot Nothing AndAlso geoElem.Count > 0 Then
            Dim bGetSolid As Boolean = False
            For Each geomObj As GeometryObject In geoElem
                '一个solid对象
                If TypeOf geomObj Is Solid Then
                    rsolid = CType(geomObj, Solid)
                    ' Solids with no faces or no edges are skipped and do not count as a find, so
                    ' an element holding only such solids still falls through to the instance
                    ' pass.
                    If rsolid.Faces.Size = 0 OrElse rsolid.Edges.Size = 0 Then
                        Continue For
                    End If
                    bGetSolid = True
                    res.Add(rsolid)
                End If
            Next

            '如果因为嵌套族,没有获取到几何,则从geominstance再次获取实体
            If Not bGetSolid Then

                ' Runs only when no usable top-level solid was found, so top-level and nested
                ' solids never appear together in one result.
                For Each obj As GeometryObject In geoElem
                    '构件，其他建筑样板内建模型，放置在填充图案中的预制族（需要炸开），同一文件中，从平行于桁架的另一个桁架中，copy&paste elementarray实例，实例的实例
                    If TypeOf obj Is GeometryInstance Then
                        Dim geomIns As GeometryInstance = CType(obj, GeometryInstance)
                        ' Symbol geometry is in the family's own coordinates. Only one level is
                        ' searched: a GeometryInstance found inside the symbol geometry is not
                        ' opened.
                        Dim geomEle As GeometryElement = geomIns.Symbol.get_Geometry(geomSet)
                        If geomEle Is Nothing Then
                            Continue For
                        End If
                        ' GetTransformed applies the instance transform, so the solids added below
                        ' are in model position rather than symbol position.
                        geomEle = geomEle.GetTransformed(geomIns.Transform)
                        For Each geomInsObj As GeometryObject In geomEle
                            If TypeOf geomInsObj Is Solid Then
                                rsolid = CType(geomInsObj, Solid)
                                If rsolid.Faces.Size = 0 OrElse rsolid.Edges.Size = 0 Then
                                    Continue For
                                End If
                                res.Add(rsolid)
                            End If
                        Next
                    End If
                Next
            End If

        End If
        Return res
    End Function

    ''' <summary>
    ''' Same extraction as GetSolidFromInstance2, with a guard first: an element that is no longer a
    ''' valid object (for example after deletion) returns an empty list before any geometry call.
    ''' </summary>
    Public Shared Function GetSolidFromInstance(doc As Document, elem As Element) As List(Of Solid)
        Dim res As New List(Of Solid)
        Dim rsolid As Solid = Nothing
        Dim app As Application = doc.Application
        Dim geomSet As Options = app.Create.NewGeometryOptions
        geomSet.ComputeReferences = True
        If Not elem.IsValidObject Then
            Return res
        End If
        Dim geoElem As GeometryElement = elem.get_Geometry(geomSet)
        If geoElem IsNot Nothing AndAlso geoElem.Count > 0 Then
            Dim bGetSolid As Boolean = False
            For Each geomObj As GeometryObject In geoElem
                '一个solid对象
                If TypeOf geomObj Is Solid Then
                    rsolid = CType(geomObj, Solid)
                    If rsolid.Faces.Size = 0 OrElse rsolid.Edges.Size = 0 Then
                        Continue For
                    End If
                    bGetSolid = True
                    res.Add(rsolid)
                End If
            Next

            '如果因为嵌套族,没有获取到几何,则从geominstance再次获取实体
            If Not bGetSolid Then

                For Each obj As GeometryObject In geoElem
                    '构件，其他建筑样板内建模型，放置在填充图案中的预制族（需要炸开），同一文件中，从平行于桁架的另一个桁架中，copy&paste elementarray实例，实例的实例
                    If TypeOf obj Is GeometryInstance Then
                        Dim geomIns As GeometryInstance = CType(obj, GeometryInstance)
                        Dim geomEle As GeometryElement = geomIns.Symbol.get_Geometry(geomSet)
                        If geomEle Is Nothing Then
                            Continue For
                        End If
                        geomEle = geomEle.GetTransformed(geomIns.Transform)
                        For Each geomInsObj As GeometryObject In geomEle
                            If TypeOf geomInsObj Is Solid Then
                                rsolid = CType(geomInsObj, Solid)
                                If rsolid.Faces.Size = 0 OrElse rsolid.Edges.Size = 0 Then
                                    Continue For
                                End If
                                res.Add(rsolid)
                            End If
                        Next
                    End If
                Next
            End If

        End If
        Return res
    End Function

    ''' <summary>
    ''' Collects planar faces from the element's solids; curved faces are dropped by the TryCast.
    ''' Unlike the solid extractors, solids are not checked for empty face or edge sets.
    ''' </summary>
    Public Shared Function GetFacesFromInstance(doc As Document, app As Application, elm As Element) As List(Of PlanarFace)
        Dim listFace As New List(Of PlanarFace)
        Dim geomSet As Options = app.Create.NewGeometryOptions
        geomSet.ComputeReferences = True
        Dim geoElem As GeometryElement = elm.get_Geometry(geomSet)
        If geoElem IsNot Nothing AndAlso geoElem.Count > 0 Then
            '如果因为嵌套族,没有获取到几何,则从geominstance再次获取实体
            Dim bGetSolid As Boolean = False
            For Each obj As GeometryObject In geoElem
                If TypeOf obj Is Solid Then
                    Dim objSolid As Solid = CType(obj, Solid)
                    Dim fIt As FaceArrayIterator = objSolid.Faces.ForwardIterator
                    Do While fIt.MoveNext
                        Dim pFace As PlanarFace = TryCast(fIt.Current, PlanarFace)
                        If pFace Is Nothing Then
                            Continue Do
                        End If
                        listFace.Add(pFace)
                    Loop

                End If
            Next

            ' Nothing in this method sets bGetSolid, so this pass runs whenever geometry exists.
            ' Its faces are appended after any top-level faces, and an element holding both kinds
            ' returns both sets.
            If Not bGetSolid Then
                For Each obj As GeometryObject In geoElem
                    If TypeOf obj Is GeometryInstance Then
                        Dim geomIns As GeometryInstance = CType(obj, GeometryInstance)
                        Dim geoElem1 As GeometryElement = geomIns.Symbol.get_Geometry(geomSet)
                        If geoElem1 Is Nothing Then
                            Continue For
                        End If
                        ' Faces come from the transformed copy, so their geometry is in model
                        ' coordinates like the top-level faces.
                        Dim geoElem2 As GeometryElement = geoElem1.GetTransformed(geomIns.Transform)
                        For Each geomInsObj As GeometryObject In geoElem2
                            If TypeOf geomInsObj Is Solid Then
                                Dim objSolid As Solid = CType(geomInsObj, Solid)
                                Dim fIt As FaceArrayIterator = objSolid.Faces.ForwardIterator
                                Do While fIt.MoveNext
                                    Dim pFace As PlanarFace = TryCast(fIt.Current, PlanarFace)
                                    If pFace Is Nothing Then
                                        Continue Do
                                    End If
                                    listFace.Add(pFace)
                                Loop


                            End If
                        Next
                    End If

                Next
            End If

        End If
        Return listFace
    End Function


    '检查通过类型过滤的构件
    Public Shared Function CheckCoverByType(doc As Document, checkElem As Element, classname As String) As Element
        ' Ids of the elements whose class matches classname. They serve only as a membership set
        ' for filtering the intersecting elements below.
        Dim elemIdL As IList(Of ElementId) = RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(doc, classname).ToList
        Dim listCollisionElemByType As IList(Of Element) = New List(Of Element)
        Dim collisionElems As IList(Of Element) = New List(Of Element)
        ' The call fills the passed-in collisionElems with elements that intersect checkElem. The
        ' order it produces decides which match is returned first.
        RevitLibIxreVik.RevitClass.GetElementByInteserct(doc, checkElem, collisionElems)
        For Each elem As Element In collisionElems
            If elemIdL.Contains(elem.Id) Then
                listCollisionElemByType.Add(elem)
            End If
        Next

        If listCollisionElemByType.Count > 0 Then
            ''获取实体A
            Dim listSolidA As List(Of Solid) = GeometryClass.GetSolidFromInstance(doc, checkElem) '获取构件实体
            ' Only the first solid of each element takes part in the test. If checkElem yields
            ' none, no comparison is possible and Nothing is returned.
            If listSolidA Is Nothing OrElse listSolidA.Count = 0 Then Return Nothing

            Dim thSolidA As Solid = listSolidA(0)
            For Each ELEM2 As Element In listCollisionElemByType

                ' Second filter: the property named 构件类型 must also read exactly classname.
                ' Membership in the id set alone is not enough.
                If RevitLibIxreVik.RevitDBOClass.GetPropertyValue(ELEM2, "构件类型", doc) <> classname Then Continue For

                ''求交集
                Dim listSolidB As List(Of Solid) = GeometryClass.GetSolidFromInstance(doc, ELEM2) '获取构件实体
                If listSolidB Is Nothing OrElse listSolidB.Count = 0 Then Continue For

                Dim thSolidB As Solid = listSolidB(0)
                Dim thSolidNew As Solid = Nothing
                ' A boolean the geometry kernel cannot compute throws. That candidate is skipped
                ' and the search goes on.
                Try
                    thSolidNew = BooleanOperationsUtils.ExecuteBooleanOperation(thSolidB, thSolidA, BooleanOperationsType.Intersect)
                Catch ex As Exception
                    Continue For
                End Try
                '判断相交体积是否大于较大构件体积的三分之一
                If thSolidNew.Volume > Math.Max(thSolidB.Volume, thSolidA.Volume) / 3 Then
                    ' The limit is one third of the larger volume. Example: volumes 9 and 6 give 9
                    ' / 3 = 3, so an overlap of 4 returns this element and an overlap of 2 moves
                    ' on. The first candidate over the limit wins.
                    Return ELEM2
                End If

            Next

        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the highest near-horizontal planar faces of the element. IncludeNonVisibleObjects
    ''' makes geometry that is not visible part of the search too.
    ''' </summary>
    Public Shared Function GetUFaceFromInstance(doc As Document, app As Application, elm As Element) As List(Of PlanarFace)
        Dim listFace As New List(Of PlanarFace)
        Dim listFace_new As New List(Of PlanarFace)
        Dim geomSet As Options = app.Create.NewGeometryOptions
        geomSet.IncludeNonVisibleObjects = True
        geomSet.ComputeReferences = True
        Dim geoElem As GeometryElement = elm.get_Geometry(geomSet)
        If geoElem IsNot Nothing AndAlso geoElem.Count > 0 Then
            '如果因为嵌套族,没有获取到几何,则从geominstance再次获取实体
            Dim bGetSolid As Boolean = False
            For Each obj As GeometryObject In geoElem
                If TypeOf obj Is Solid Then
                    Dim objSolid As Solid = CType(obj, Solid)
                    Dim fIt As FaceArrayIterator = objSolid.Faces.ForwardIterator
                    Do While fIt.MoveNext
                        Dim pFace As PlanarFace = TryCast(fIt.Current, PlanarFace)
                        If pFace Is Nothing Then
                            Continue Do
                        End If
                        ' Any planar face sets the flag, even one the angle test below rejects. So
                        ' the instance pass is skipped as soon as the top level holds a planar
                        ' face.
                        bGetSolid = True
                        Dim dD As Double = 0
                        ' The normal is sampled at parameter point (0.5, 0.5), which for a plane
                        ' is the same everywhere. AngleTo gives 0 to pi, and folding values above
                        ' pi/2 treats up- and down-facing faces alike. Example: normal (0,0,-1)
                        ' gives pi, which folds to 0 and is kept. A vertical wall gives pi/2,
                        ' which exceeds pi/3 and is rejected.
                        dD = pFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                        If dD > Math.PI / 2 Then
                            dD = Math.PI - dD
                        End If
                        If dD < Math.PI / 3 Then
                            listFace_new.Add(pFace)
                        End If
                    Loop
                End If
            Next

            ' Reached only when the top level had no planar face at all. The same angle test is
            ' then applied to faces of each transformed symbol.
            If Not bGetSolid Then
                For Each obj As GeometryObject In geoElem
                    If TypeOf obj Is GeometryInstance Then
                        Dim geomIns As GeometryInstance = CType(obj, GeometryInstance)
                        Dim geoElem1 As GeometryElement = geomIns.Symbol.get_Geometry(geomSet)
                        If geoElem1 Is Nothing Then
                            Continue For
                        End If
                        Dim geoElem2 As GeometryElement = geoElem1.GetTransformed(geomIns.Transform)
                        For Each geomInsObj As GeometryObject In geoElem2
                            If TypeOf geomInsObj Is Solid Then
                                Dim objSolid As Solid = CType(geomInsObj, Solid)
                                Dim fIt As FaceArrayIterator = objSolid.Faces.ForwardIterator
                                Do While fIt.MoveNext
                                    Dim pFace As PlanarFace = TryCast(fIt.Current, PlanarFace)
                                    If pFace Is Nothing Then
                                        Continue Do
                                    End If
                                    Dim dD As Double = 0
                                    dD = pFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                                    If dD > Math.PI / 2 Then
                                        dD = Math.PI - dD
                                    End If
                                    If dD < Math.PI / 3 Then
                                        listFace_new.Add(pFace)
                                    End If
                                Loop
                            End If
                        Next
                    End If

                Next
            End If

        End If

        '处理侧立的面，只要最高
        If listFace_new.Count = 1 Then
            ' With a single candidate, the angle is measured against +Z without folding. A lone
            ' face kept earlier because it faces down (angle near pi) is dropped here, and the
            ' result is empty.
            Dim ff1 As PlanarFace = listFace_new(0)
            Dim dD As Double = 0
            dD = ff1.ComputeNormal(New UV(0.5, 0.5)).AngleTo(New XYZ(0, 0, 1))

            If dD < Math.PI / 3 Then listFace.Add(ff1)

            Return listFace
        End If

        ' With no candidates the loop does nothing and an empty list is returned. The value -999
        ' is never compared, because the first face (i = 0) always sets mHeight.
        Dim mHeight As Double = -999
        Dim i As Integer = 0
        For Each ff1 As PlanarFace In listFace_new
            If i = 0 Then
                ' Height is the Z of the face's Origin point. Every later face is compared against
                ' it.
                mHeight = ff1.Origin.Z
                listFace.Add(ff1)
                i += 1
            Else
                ' A higher face restarts the result, and a face at equal height under
                ' GeometryMath.double_equals joins it. Example with origin Z values 0, 3, 3: the
                ' list holds the first face, is replaced by the second, then gains the third.
                If ff1.Origin.Z > mHeight Then
                    mHeight = ff1.Origin.Z
                    listFace.Clear()
                    listFace.Add(ff1)
                ElseIf GeometryMath.double_equals(ff1.Origin.Z, mHeight) Then
                    listFace.Add(ff1)
                End If
                i += 1
            End If
        Next

        Return listFace
    End Function

    ''' <summary>
    ''' Variant that also accepts ruled and cylindrical faces and returns them as Face. Curved faces
    ''' are judged by their normal at the single parameter point (0.5, 0.5), so the angle test
    ''' samples one spot rather than the whole face.
    ''' </summary>
    Public Shared Function GetUFaceFromInstance1(doc As Document, app As Application, elm As Element) As List(Of Face)
        Dim listFace As New List(Of Face)
        Dim listFace_new As New List(Of Face)
        Dim geomSet As Options = app.Create.NewGeometryOptions
        geomSet.IncludeNonVisibleObjects = True
        geomSet.ComputeReferences = True
        Dim geoElem As GeometryElement = elm.get_Geometry(geomSet)
        If geoElem IsNot Nothing AndAlso geoElem.Count > 0 Then
            '如果因为嵌套族,没有获取到几何,则从geominstance再次获取实体
            Dim bGetSolid As Boolean = False
            For Each obj As GeometryObject In geoElem
                If TypeOf obj Is Solid Then
                    Dim objSolid As Solid = CType(obj, Solid)
                    Dim fIt As FaceArrayIterator = objSolid.Faces.ForwardIterator
                    Do While fIt.MoveNext
                        If TypeOf fIt.Current Is PlanarFace Then
                            Dim pFace As PlanarFace = TryCast(fIt.Current, PlanarFace)
                            If pFace Is Nothing Then
                                Continue Do
                            End If
                            ' Any of the three face kinds sets the flag here, whether or not it
                            ' passes the angle test. Faces of other surface types are ignored and
                            ' leave the flag unchanged.
                            bGetSolid = True
                            Dim dD As Double = 0
                            dD = pFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                            If dD > Math.PI / 2 Then
                                dD = Math.PI - dD
                            End If
                            If dD < Math.PI / 3 Then
                                listFace_new.Add(pFace)
                            End If
                        ElseIf TypeOf fIt.Current Is RuledFace Then
                            Dim pFace As RuledFace = TryCast(fIt.Current, RuledFace)
                            If pFace Is Nothing Then
                                Continue Do
                            End If
                            bGetSolid = True
                            Dim dD As Double = 0
                            dD = pFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                            If dD > Math.PI / 2 Then
                                dD = Math.PI - dD
                            End If
                            If dD < Math.PI / 3 Then
                                listFace_new.Add(pFace)
                            End If
                        ElseIf TypeOf fIt.Current Is CylindricalFace Then
                            Dim pFace As CylindricalFace = TryCast(fIt.Current, CylindricalFace)
                            If pFace Is Nothing Then
                                Continue Do
                            End If
                            bGetSolid = True
                            Dim dD As Double = 0
                            dD = pFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                            If dD > Math.PI / 2 Then
                                dD = Math.PI - dD
                            End If
                            If dD < Math.PI / 3 Then
                                listFace_new.Add(pFace)
                            End If
                        End If

                    Loop
                End If
            Next

            ' The nested pass checks planar and ruled faces only, so a cylindrical face inside an
            ' instance is never collected.
            If Not bGetSolid Then
                For Each obj As GeometryObject In geoElem
                    If TypeOf obj Is GeometryInstance Then
                        Dim geomIns As GeometryInstance = CType(obj, GeometryInstance)
                        Dim geoElem1 As GeometryElement = geomIns.Symbol.get_Geometry(geomSet)
                        If geoElem1 Is Nothing Then
                            Continue For
                        End If
                        Dim geoElem2 As GeometryElement = geoElem1.GetTransformed(geomIns.Transform)
                        For Each geomInsObj As GeometryObject In geoElem2
                            If TypeOf geomInsObj Is Solid Then
                                Dim objSolid As Solid = CType(geomInsObj, Solid)
                                Dim fIt As FaceArrayIterator = objSolid.Faces.ForwardIterator
                                Do While fIt.MoveNext
                                    If TypeOf fIt.Current Is PlanarFace Then
                                        Dim pFace As PlanarFace = TryCast(fIt.Current, PlanarFace)
                                        If pFace Is Nothing Then
                                            Continue Do
                                        End If
                                        Dim dD As Double = 0
                                        dD = pFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                                        If dD > Math.PI / 2 Then
                                            dD = Math.PI - dD
                                        End If
                                        If dD < Math.PI / 3 Then
                                            listFace_new.Add(pFace)
                                        End If
                                    ElseIf TypeOf fIt.Current Is RuledFace Then
                                        Dim pFace As RuledFace = TryCast(fIt.Current, RuledFace)
                                        If pFace Is Nothing Then
                                            Continue Do
                                        End If
                                        bGetSolid = True
                                        Dim dD As Double = 0
                                        dD = pFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                                        If dD > Math.PI / 2 Then
                                            dD = Math.PI - dD
                                        End If
                                        If dD < Math.PI / 3 Then
                                            listFace_new.Add(pFace)
                                        End If
                                    End If
                                Loop
                            End If
                        Next
                    End If

                Next
            End If

        End If

        '处理侧立的面，只要最高
        If listFace_new.Count = 1 Then
            ' A single candidate of any accepted kind, including a cylindrical one, is returned if
            ' its unfolded angle to +Z is below pi/3.
            Dim ff1 As Face = listFace_new(0)
            Dim dD As Double = 0
            dD = ff1.ComputeNormal(New UV(0.5, 0.5)).AngleTo(New XYZ(0, 0, 1))

            If dD < Math.PI / 3 Then listFace.Add(ff1)

            Return listFace
        End If

        Dim mHeight As Double = -999
        Dim i As Integer = 0
        ' Only planar and ruled faces enter the height comparison. Cylindrical faces fall through
        ' without changing i, so with two or more candidates they are never returned. If the first
        ' candidate is cylindrical, the next planar or ruled face becomes the starting one.
        For Each ff1 As Face In listFace_new
            If TypeOf ff1 Is PlanarFace Then
                Dim pFace As PlanarFace = CType(ff1, PlanarFace)
                If i = 0 Then
                    mHeight = pFace.Origin.Z
                    listFace.Add(pFace)
                    i += 1
                Else
                    If pFace.Origin.Z > mHeight Then
                        mHeight = pFace.Origin.Z
                        listFace.Clear()
                        listFace.Add(pFace)
                    ElseIf GeometryMath.double_equals(pFace.Origin.Z, mHeight) Then
                        listFace.Add(pFace)
                    End If
                    i += 1
                End If
            ElseIf TypeOf ff1 Is RuledFace Then
                Dim pFace As RuledFace = CType(ff1, RuledFace)
                If i = 0 Then
                    ' A ruled face's height is the Z of the point evaluated at (0.5, 0.5). It is
                    ' compared against the same mHeight as planar origins, so both kinds compete
                    ' for the highest level.
                    mHeight = pFace.Evaluate(New UV(0.5, 0.5)).Z
                    listFace.Add(pFace)
                    i += 1
                Else
                    If pFace.Evaluate(New UV(0.5, 0.5)).Z > mHeight Then
                        mHeight = pFace.Evaluate(New UV(0.5, 0.5)).Z
                        listFace.Clear()
                        listFace.Add(pFace)
                    ElseIf GeometryMath.double_equals(pFace.Evaluate(New UV(0.5, 0.5)).Z, mHeight) Then
                        listFace.Add(pFace)
                    End If
                    i += 1
                End If
            End If

        Next

        ' Empty when no candidate was found, or when every candidate was cylindrical and there
        ' were two or more of them.
        Return listFace
    End Function

End Class
