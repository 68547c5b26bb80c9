' Extracts faces from the solids of Revit elements, groups them by orientation and height, and
' accumulates formwork ("templete") and paint ("brush") areas, end-face areas and overlap lengths
' for quantity calculation. Face collectors return a Collection of per-solid face Collections,
' which GetOtherComponentLength can walk to get a member length. The GetTempleteBrushLengthAndFace
' variants sort the faces of one solid into ByRef collections and add to ByRef area totals in
' square millimetres. Their topestFaces and dtFaces outputs have the same shape as the inputs the
' GetIntersectBrushNotTangent overloads filter on. Those overloads deduct areas shared with
' intersecting poles, walls, girders and TYTG elements, and GetInterLen does the same for curve
' lengths in metres. Several members read inherited state (m_doc, curEle, CadObj, PRECISION), so
' that state must describe the current element before they run.
Imports cadscript.MTJFunction
Imports CadLib.CADGraphyClass
Imports CalcTransform
Imports CptLib
Imports ElevationLib
Imports EWDrawObj
Imports EWDrawObj.EW
Imports GraphicsMathLib
Imports MTJClass

''' <summary>
''' Inherits BaseGraphy, whose shared IsCross and GetWallGraphy are called by GetSubWallLength. The
''' instance fields m_doc, curEle, CadObj and the PRECISION tolerance are also read without being
''' declared in this class.
''' </summary>
Public Class OtherBase
    Inherits BaseGraphy

    ''' <summary>
    ''' Groups the intersecting elements of one member by category for GetInterLen. That method tags
    ''' each collection with a fixed priority: pole 1, girder 2, wall 3, YX 4, TYTG 5. This order
    ''' differs from the order in which the fields are declared here.
    ''' </summary>
    Public Class YXInterElem
        Public colInterPole As Microsoft.VisualBasic.Collection
        Public colInterGirder As Microsoft.VisualBasic.Collection
        Public colInterWall As Microsoft.VisualBasic.Collection
        Public colInterYX As Microsoft.VisualBasic.Collection
        Public colInterTYTG As Microsoft.VisualBasic.Collection
    End Class

    ''' <summary>
    ''' Result of GetInterLen, with one length in metres for each category of YXInterElem. All
    ''' fields start at zero and only grow, because GetInterLen adds to them with +=.
    ''' </summary>
    Public Class YXLenInfo
        Public interPoleLen As Double
        Public interGirderLen As Double
        Public interWallLen As Double
        Public interYXLen As Double
        Public interTYTGLen As Double
    End Class

    ''' <summary>
    ''' Estimates a member's length from the bottom faces produced by GetBottomFace or
    ''' GetOtherComponentBottomFace: an outer collection per solid, each holding Face objects. For
    ''' each face, FilterCurves drops the two shortest edges, and the remaining edge lengths are
    ''' summed in Revit internal units. Example: a 0.5 x 3 rectangle has edges 0.5, 0.5, 3, 3; the
    ''' kept edges give 6, and the result is 3, the long side.
    ''' </summary>
    Public Function GetOtherComponentLength(ByVal bottomFace As Microsoft.VisualBasic.Collection) As Double
        If bottomFace Is Nothing Then Return 0
        Dim totalLen As Double = 0, tmpCurves As Microsoft.VisualBasic.Collection = Nothing
        Dim colCurves As Microsoft.VisualBasic.Collection
        For Each colCurves In bottomFace
            For Each fc As Autodesk.Revit.DB.Face In colCurves
                tmpCurves = FilterCurves(fc)
                ' Faces with two or fewer edges, or whose edges cannot be read, make FilterCurves
                ' return Nothing and add nothing to the total.
                If tmpCurves Is Nothing Then Continue For
                For Each c As Autodesk.Revit.DB.Curve In tmpCurves
                    totalLen += c.Length
                Next
            Next
        Next
        ' Each long side of a rectangular bottom face appears twice, as two parallel edges, so
        ' halving the summed length gives a single run length.
        Return totalLen / 2
    End Function

    '从面集合中查找长的线集合
    Function FilterCurves(ByVal f As Autodesk.Revit.DB.Face) As Microsoft.VisualBasic.Collection
        If f Is Nothing Then Return Nothing
        ' Reads the face's boundary edges into a CurveArray, which is then sorted in place. The
        ' sorted array is local to this call, so the face itself is not reordered.
        Dim curArray As Autodesk.Revit.DB.CurveArray = GetFaceEdgesToCurveArray(f)
        If curArray Is Nothing Then Return Nothing
        Dim i, j As Integer
        Dim tmpCurve As Autodesk.Revit.DB.Curve
        ' Exchange sort into ascending length order. For each position i, any later curve that is
        ' shorter is swapped into i, so after pass i the slot i holds the i-th shortest curve.
        ' Equal lengths are not swapped, so their relative order is kept only by chance of scan
        ' order.
        For i = 0 To curArray.Size - 1
            For j = i + 1 To curArray.Size - 1
                If curArray.Item(j).Length < curArray.Item(i).Length Then
                    tmpCurve = curArray.Item(i)
                    curArray.Item(i) = curArray.Item(j)
                    curArray.Item(j) = tmpCurve
                End If
            Next
        Next
        ' With two or fewer edges there would be nothing left after discarding the two shortest,
        ' so Nothing is returned instead of an empty collection.
        If curArray Is Nothing OrElse curArray.Size <= 2 Then Return Nothing
        Dim colReturnCurves As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
        ' Index 2 onward skips the two shortest edges. For a rectangle this keeps the two long
        ' sides. For a 3-4-5 triangle only the edge of length 5 is returned.
        For j = 2 To curArray.Size - 1
            colReturnCurves.Add(curArray.Item(j))
        Next
        Return colReturnCurves
    End Function

    '获得构件的底面集合
    Shared Function GetBottomFace(elem As Autodesk.Revit.DB.Element) As Microsoft.VisualBasic.Collection
        ' GetSolids is called with the same arguments used throughout this class. The result is
        ' one inner collection per solid that has at least one downward-facing planar face.
        Dim s2s() As Autodesk.Revit.DB.Solid = CalcGeometry3D.GetSolids(elem, False, 3)
        ' With no solids the caller gets Nothing. With solids but no qualifying face, it gets an
        ' empty outer collection instead.
        If s2s Is Nothing OrElse s2s.Length = 0 Then Return Nothing
        Dim allColl As New Microsoft.VisualBasic.Collection()
        For Each s In s2s
            Dim oneColl As New Microsoft.VisualBasic.Collection
            For Each fc As Autodesk.Revit.DB.Face In s.Faces
                ' A planar face counts as bottom when its normal at UV (0.5, 0.5) is less than 60
                ' degrees from straight down. A normal of (0,0,-1) gives angle 0 and is kept. A
                ' face tilted 45 degrees is kept. A vertical face gives 90 degrees and is
                ' rejected, as is any upward face.
                If TypeOf (fc) Is Autodesk.Revit.DB.PlanarFace AndAlso DirectCast(fc, Autodesk.Revit.DB.PlanarFace).ComputeNormal(New Autodesk.Revit.DB.UV(0.5,
                                0.5)).AngleTo(-Autodesk.Revit.DB.XYZ.BasisZ) < Math.PI / 3 Then
                    oneColl.Add(fc)
                End If
            Next
            ' Solids without a downward face are left out, so the outer collection can have fewer
            ' entries than there are solids. Callers must not index it by solid position.
            If oneColl Is Nothing OrElse oneColl.Count = 0 Then
                Continue For
            End If
            allColl.Add(oneColl)
        Next
        Return allColl
    End Function

    '获取其他构件的底面集合
    Public Function GetOtherComponentBottomFace(elem As Autodesk.Revit.DB.Element) As Microsoft.VisualBasic.Collection
        ' Unlike GetBottomFace, this keeps both upward and downward horizontal planar faces and
        ' then lets GetLowestFaces choose those at the minimum elevation. Any horizontal face
        ' lying lowest in a solid is returned, whichever way it faces.
        Dim s2s() As Autodesk.Revit.DB.Solid = CalcGeometry3D.GetSolids(elem, False, 3)
        If s2s Is Nothing OrElse s2s.Length = 0 Then Return Nothing
        Dim allColl As New Microsoft.VisualBasic.Collection()
        For Each s In s2s
            Dim tmpFaces As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
            For Each fc As Autodesk.Revit.DB.Face In s.Faces
                If TypeOf (fc) Is Autodesk.Revit.DB.PlanarFace Then
                    ' The 0.1 tolerance on the normal's Z component accepts Z of at least 0.9 or
                    ' at most -0.9. This means normals within roughly 25.8 degrees of vertical up
                    ' or down, a looser test than PRECISION used elsewhere.
                    If Math.Abs(DirectCast(fc, Autodesk.Revit.DB.PlanarFace).ComputeNormal(New Autodesk.Revit.DB.UV(0.5,
                                0.5)).Z - 1) < 0.1 OrElse Math.Abs(DirectCast(fc, Autodesk.Revit.DB.PlanarFace).ComputeNormal(New Autodesk.Revit.DB.UV(0.5,
                                0.5)).Z + 1) < 0.1 Then
                        tmpFaces.Add(fc)
                    End If
                End If
            Next
            ' GetLowestFaces returns Nothing for a solid with no horizontal faces. The check below
            ' treats that the same as an empty result and skips the solid.
            Dim oneColl As Microsoft.VisualBasic.Collection = GetLowestFaces(tmpFaces)
            If oneColl Is Nothing OrElse oneColl.Count = 0 Then
                Continue For
            End If
            allColl.Add(oneColl)
        Next
        Return allColl
    End Function

    '获取面集合里h最低的面
    Public Function GetLowestFaces(ByVal colFace As Microsoft.VisualBasic.Collection) As Microsoft.VisualBasic.Collection
        ' A face's elevation is taken as the mid-Z of its first edge. This equals the face's
        ' height only for horizontal faces, which is what the callers pass in. A first pass finds
        ' the minimum, and a second pass returns every face within PRECISION of it. Example: faces
        ' at Z 0, 0 and 3 return the two faces at 0.
        If colFace Is Nothing OrElse colFace.Count = 0 Then Return Nothing
        ' The first face seeds the running minimum. The loop below still re-checks it, so seeding
        ' with any member gives the same minimum.
        Dim tmpCurveArr As Autodesk.Revit.DB.CurveArray = GetFaceEdgesToCurveArray(colFace.Item(1))
        Dim zValue As Double = (tmpCurveArr.Item(0).GetEndPoint(0).Z + tmpCurveArr.Item(0).GetEndPoint(1).Z) / 2
        Dim otherArr As Autodesk.Revit.DB.CurveArray = Nothing
        For Each tmpFace As Autodesk.Revit.DB.Face In colFace
            otherArr = GetFaceEdgesToCurveArray(tmpFace)
            ' Faces whose edges cannot be read are skipped in both passes, so they never appear in
            ' the result.
            If otherArr Is Nothing Then Continue For
            If zValue > (otherArr.Item(0).GetEndPoint(0).Z + otherArr.Item(0).GetEndPoint(1).Z) / 2 Then _
                zValue = (otherArr.Item(0).GetEndPoint(0).Z + otherArr.Item(0).GetEndPoint(1).Z) / 2
        Next
        Dim retCol As New Microsoft.VisualBasic.Collection
        For Each tmpFace As Autodesk.Revit.DB.Face In colFace
            otherArr = GetFaceEdgesToCurveArray(tmpFace)
            If otherArr Is Nothing Then Continue For
            ' The PRECISION tolerance groups faces that differ only by modelling noise. Stepped
            ' bottoms whose heights differ by more than PRECISION are separated.
            If Math.Abs(zValue - (otherArr.Item(0).GetEndPoint(0).Z + otherArr.Item(0).GetEndPoint(1).Z) / 2) < PRECISION _
                Then
                retCol.Add(tmpFace)
            End If
        Next
        Return retCol
    End Function

    '获取面集合里h最低的面
    Public Function GetLowestFace(ByVal colFace As Microsoft.VisualBasic.Collection) As Autodesk.Revit.DB.Face
        ' Returns one face rather than a collection, using the same first-edge mid-Z elevation as
        ' GetLowestFaces. When several faces share the minimum, the earliest one in the collection
        ' wins.
        If colFace Is Nothing OrElse colFace.Count = 0 Then Return Nothing
        Dim retFace As Autodesk.Revit.DB.Face = colFace.Item(1)
        Dim tmpCurveArr As Autodesk.Revit.DB.CurveArray = GetFaceEdgesToCurveArray(retFace)
        Dim zValue As Double = (tmpCurveArr.Item(0).GetEndPoint(0).Z + tmpCurveArr.Item(0).GetEndPoint(1).Z) / 2
        Dim otherArr As Autodesk.Revit.DB.CurveArray = Nothing
        For Each tmpFace As Autodesk.Revit.DB.Face In colFace
            otherArr = GetFaceEdgesToCurveArray(tmpFace)
            If otherArr Is Nothing Then Continue For
            ' The strict comparison means a later face at an equal height never replaces the
            ' current choice. This is what makes ties resolve to the first face.
            If zValue > (otherArr.Item(0).GetEndPoint(0).Z + otherArr.Item(0).GetEndPoint(1).Z) / 2 Then
                retFace = tmpFace
                zValue = (otherArr.Item(0).GetEndPoint(0).Z + otherArr.Item(0).GetEndPoint(1).Z) / 2
            End If
        Next
        Return retFace
    End Function

    '获取其他构件的顶面集合
    Public Function GetOtherComponentTopFace(elem As Autodesk.Revit.DB.Element) As Microsoft.VisualBasic.Collection
        ' Mirrors GetOtherComponentBottomFace with the same horizontal-face filter, but keeps the
        ' highest faces of each solid via GetTopestFaces. Solids with no horizontal face are left
        ' out of the result.
        Dim s2s() As Autodesk.Revit.DB.Solid = CalcGeometry3D.GetSolids(elem, False, 3)
        If s2s Is Nothing OrElse s2s.Length = 0 Then Return Nothing
        Dim allColl As New Microsoft.VisualBasic.Collection()
        For Each s In s2s
            Dim tmpFaces As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
            For Each fc As Autodesk.Revit.DB.Face In s.Faces
                If TypeOf (fc) Is Autodesk.Revit.DB.PlanarFace Then
                    If Math.Abs(DirectCast(fc, Autodesk.Revit.DB.PlanarFace).ComputeNormal(New Autodesk.Revit.DB.UV(0.5,
                                0.5)).Z - 1) < 0.1 OrElse Math.Abs(DirectCast(fc, Autodesk.Revit.DB.PlanarFace).ComputeNormal(New Autodesk.Revit.DB.UV(0.5,
                                0.5)).Z + 1) < 0.1 Then
                        tmpFaces.Add(fc)
                    End If
                End If
            Next
            Dim oneColl As Microsoft.VisualBasic.Collection = GetTopestFaces(tmpFaces)
            If oneColl Is Nothing OrElse oneColl.Count = 0 Then
                Continue For
            End If
            allColl.Add(oneColl)
        Next
        Return allColl
    End Function

    '获取面集合里h最高的面
    Public Function GetTopestFaces(ByVal colFace As Microsoft.VisualBasic.Collection) As Microsoft.VisualBasic.Collection
        ' Same two-pass scheme as GetLowestFaces with the comparison reversed. Example: faces at Z
        ' 0, 3 and 3 return the two faces at 3.
        If colFace Is Nothing OrElse colFace.Count = 0 Then Return Nothing
        Dim tmpCurveArr As Autodesk.Revit.DB.CurveArray = GetFaceEdgesToCurveArray(colFace.Item(1))
        Dim zValue As Double = (tmpCurveArr.Item(0).GetEndPoint(0).Z + tmpCurveArr.Item(0).GetEndPoint(1).Z) / 2
        Dim otherArr As Autodesk.Revit.DB.CurveArray = Nothing
        For Each tmpFace As Autodesk.Revit.DB.Face In colFace
            otherArr = GetFaceEdgesToCurveArray(tmpFace)
            If otherArr Is Nothing Then Continue For
            If zValue < (otherArr.Item(0).GetEndPoint(0).Z + otherArr.Item(0).GetEndPoint(1).Z) / 2 Then _
                zValue = (otherArr.Item(0).GetEndPoint(0).Z + otherArr.Item(0).GetEndPoint(1).Z) / 2
        Next
        Dim retCol As New Microsoft.VisualBasic.Collection
        For Each tmpFace As Autodesk.Revit.DB.Face In colFace
            otherArr = GetFaceEdgesToCurveArray(tmpFace)
            If otherArr Is Nothing Then Continue For
            If Math.Abs(zValue - (otherArr.Item(0).GetEndPoint(0).Z + otherArr.Item(0).GetEndPoint(1).Z) / 2) < PRECISION _
                Then
                retCol.Add(tmpFace)
            End If
        Next
        Return retCol
    End Function

    '获取面集合里h最高的面
    Public Function GetTopestFace(ByVal colFace As Microsoft.VisualBasic.Collection) As Autodesk.Revit.DB.Face
        ' Single-face counterpart of GetTopestFaces. On equal heights the earliest face in the
        ' collection is kept, because the comparison is strict.
        If colFace Is Nothing OrElse colFace.Count = 0 Then Return Nothing
        Dim retFace As Autodesk.Revit.DB.Face = colFace.Item(1)
        Dim tmpCurveArr As Autodesk.Revit.DB.CurveArray = GetFaceEdgesToCurveArray(retFace)
        Dim zValue As Double = (tmpCurveArr.Item(0).GetEndPoint(0).Z + tmpCurveArr.Item(0).GetEndPoint(1).Z) / 2
        Dim otherArr As Autodesk.Revit.DB.CurveArray = Nothing
        For Each tmpFace As Autodesk.Revit.DB.Face In colFace
            otherArr = GetFaceEdgesToCurveArray(tmpFace)
            If otherArr Is Nothing Then Continue For
            If zValue < (otherArr.Item(0).GetEndPoint(0).Z + otherArr.Item(0).GetEndPoint(1).Z) / 2 Then
                retFace = tmpFace
                zValue = (otherArr.Item(0).GetEndPoint(0).Z + otherArr.Item(0).GetEndPoint(1).Z) / 2
            End If
        Next
        Return retFace
    End Function

    '获取其他切割面
    Public Function GetOtherComponentCuttingFace(elem As Autodesk.Revit.DB.Element) As Autodesk.Revit.DB.Face
        ' Takes the element's solid through ExtraSolid and returns its smallest-area face of any
        ' type. Ties keep the first face met. A solid with no faces returns Nothing.
        Dim s2 As Autodesk.Revit.DB.Solid = CalcGeometry3D.ExtraSolid(elem)
        If s2 Is Nothing Then Return Nothing
        Dim s23 As Autodesk.Revit.DB.Face = Nothing
        For Each f As Autodesk.Revit.DB.Face In s2.Faces
            If s23 Is Nothing Then
                s23 = f
            Else
                If f.Area < s23.Area Then s23 = f
            End If
        Next
        Return s23
    End Function

    '获取线性切割面
    Public Function GetLinearCuttingFace(ByVal doc As Autodesk.Revit.DB.Document, ByVal app As Autodesk.Revit.ApplicationServices.Application,
                                         ByVal elem As Autodesk.Revit.DB.Element, ByRef colCuttingFace As Microsoft.VisualBasic.Collection) As _
        Autodesk.Revit.DB.Face
        ' Elements without a location, or placed by a point, have no axis to test against, so the
        ' face search is handed to GetNonLinearCuttingFace.
        If elem.Location Is Nothing OrElse TypeOf (elem.Location) Is Autodesk.Revit.DB.LocationPoint Then
            Return GetNonLinearCuttingFace(doc, app, elem, colCuttingFace)
        End If
        Dim s() As Autodesk.Revit.DB.Solid = CalcGeometry3D.GetSolids(elem, False, 3)
        Dim fcArr As Autodesk.Revit.DB.FaceArray = CalcGeometry3D.GetSolidsFaces(s)
        ' colCuttingFace is replaced rather than appended to, so after the call it holds only the
        ' faces found here. Earlier contents of the caller's collection are dropped.
        colCuttingFace = New Microsoft.VisualBasic.Collection()
        Dim crv As Autodesk.Revit.DB.Curve = DirectCast(elem.Location, Autodesk.Revit.DB.LocationCurve).Curve
        ' An arc has no single direction, so arc-based members also use the non-linear search.
        ' From here on the curve is treated as a Line.
        If TypeOf (crv) Is Autodesk.Revit.DB.Arc Then Return GetNonLinearCuttingFace(doc, app, elem, colCuttingFace)
        ' minAngle is reused as the angle of the face currently examined, not as a running
        ' minimum.
        Dim minAngle As Double = Integer.MaxValue
        For Each f As Autodesk.Revit.DB.Face In fcArr
            If TypeOf (f) Is Autodesk.Revit.DB.PlanarFace Then
                ' A face is a cutting face when its normal is parallel or antiparallel to the
                ' member's line, which selects the end faces of a straight member. Example: for a
                ' beam along X, the end faces have normals plus or minus X (angle 0 or pi) and are
                ' kept. The sides have angle pi/2 and are skipped.
                minAngle = f.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).AngleTo(DirectCast(crv,
                                                                                                  Autodesk.Revit.DB.Line).Direction)
                If Math.Abs(minAngle) < PRECISION OrElse Math.Abs(minAngle - Math.PI) < PRECISION Then
                    colCuttingFace.Add(f)
                End If
            End If
        Next
        ' Collections are 1-based, so item 1 is the first end face found. Every match stays
        ' available in colCuttingFace, and Nothing is returned when none matched.
        If colCuttingFace.Count > 0 Then
            Return colCuttingFace(1)
        End If
        Return Nothing
    End Function

    '获取非线性切割面
    Public Function GetNonLinearCuttingFace(doc As Autodesk.Revit.DB.Document, app As Autodesk.Revit.ApplicationServices.Application,
                                            elem As Autodesk.Revit.DB.Element, ByRef colCuttingFace As Microsoft.VisualBasic.Collection) _
        As Autodesk.Revit.DB.Face
        '柱子切割面选择现有实体最多的面
        Dim s() As Autodesk.Revit.DB.Solid = CalcGeometry3D.GetSolids(elem, False, 3)
        ' Chooses end faces by shape rather than by axis. A planar face is accepted when exactly
        ' one other planar face is parallel or antiparallel to it, and every remaining planar face
        ' is perpendicular to it. For a hexagonal prism, the two caps qualify, while each side
        ' face is rejected by its 60-degree neighbours.
        Dim fcArr As Autodesk.Revit.DB.FaceArray = CalcGeometry3D.GetSolidsFaces(s)
        colCuttingFace = New Microsoft.VisualBasic.Collection()
        Dim co As Integer = 0, isTrue As Boolean = True, retFace As Autodesk.Revit.DB.Face = Nothing
        For Each f As Autodesk.Revit.DB.Face In fcArr
            ' The counter and the flag are reset for every candidate face, so a rejection of one
            ' candidate does not affect the next.
            co = 0
            isTrue = True
            If Not TypeOf (f) Is Autodesk.Revit.DB.PlanarFace Then
                Continue For
            Else
                Dim v As Autodesk.Revit.DB.XYZ = DirectCast(f, Autodesk.Revit.DB.PlanarFace).ComputeNormal(New _
                                                                            Autodesk.Revit.DB.UV(0.5, 0.5))

                For Each tmpFace As Autodesk.Revit.DB.Face In fcArr
                    If TypeOf (tmpFace) Is Autodesk.Revit.DB.PlanarFace Then
                        Dim tmpVector As Autodesk.Revit.DB.XYZ = DirectCast(tmpFace,
                                                Autodesk.Revit.DB.PlanarFace).ComputeNormal(New Autodesk.Revit.DB.UV(0.5,
                                                                                0.5))
                        ' Skips the candidate itself, and any face lying within distance 1 of it
                        ' with the same normal. Without this, a face would count as parallel to
                        ' itself and co would be at least 1 for every face.
                        If CalcGeometry3D.CalcFaceToFaceDistance(f, tmpFace) < 1 AndAlso v.IsAlmostEqualTo(tmpVector) Then Continue _
                            For
                        ' Parallel or antiparallel faces within PRECISION are counted. For a box
                        ' face this is the opposite face, giving co = 1.
                        If Math.Abs(v.AngleTo(tmpVector) - Math.PI) < PRECISION OrElse
                            Math.Abs(v.AngleTo(tmpVector) - 0) < PRECISION Then '相等
                            co += 1
                        ElseIf Math.Abs(v.AngleTo(tmpVector) - Math.PI / 2) < PRECISION Then
                            '可能为浇筑面，如果还存在其他同向面，则跳出
                        Else
                            isTrue = False
                            ' One oblique face is enough to reject the candidate, so the inner
                            ' scan stops early.
                            Exit For
                        End If
                    End If
                Next
                ' Requiring exactly one parallel face rejects faces of stepped or notched solids
                ' that have two or more faces sharing their direction.
                If co = 1 Then
                    If isTrue Then
                        colCuttingFace.Add(f)
                        ' Every accepted face is collected, and retFace ends as the last accepted
                        ' one. For a box all six faces qualify, and the last in face order is
                        ' returned.
                        retFace = f
                    End If
                End If
            End If
        Next
        ' When no face qualifies, the fallback picks the planar face with the most boundary edges,
        ' starting from face 0 of the array. Ties keep the earlier face, because the comparison is
        ' strict.
        If retFace Is Nothing Then
            retFace = fcArr.Item(0)
            Dim tmpArr As Autodesk.Revit.DB.CurveArray = CalcGeometry3D.GetFaceEdgesToCurveArray(retFace)
            Dim tmpSize As Double = tmpArr.Size
            For Each f As Autodesk.Revit.DB.Face In fcArr
                If Not TypeOf (f) Is Autodesk.Revit.DB.PlanarFace Then
                    Continue For
                Else
                    Dim thisSize As Double = CalcGeometry3D.GetFaceEdgesToCurveArray(f).Size
                    If tmpSize < thisSize Then
                        tmpSize = thisSize
                        retFace = f
                    End If
                End If
            Next
        End If
        Return retFace
    End Function

    '计算穿墙长度
    Public Function GetSubWallLength(ByVal elem As Autodesk.Revit.DB.Element, ByVal locationObj As Microsoft.VisualBasic.Collection,
                                      ByVal colCrossWall As Microsoft.VisualBasic.Collection) As Double
        ' Returns the length of the member's plan graphics that lies inside crossing walls. Empty
        ' or missing inputs give 0.
        If locationObj Is Nothing Then Return 0
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then Return 0
        Dim YMIN As Double = 0, ymax As Double = 0
        ' Gets the member's vertical range from its own elevation data in m_doc. Each wall's range
        ' below is read from that wall's own document.
        Call ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, elem, YMIN, ymax)
        Dim retLen As Double = 0
        For Each colW As Autodesk.Revit.DB.Element In colCrossWall
            Dim aimYmin As Double = 0, aimYmax As Double = 0
            Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(colW.Document, colW, aimYmin, aimYmax)
            Dim ret As Integer = 0
            ' Only walls whose vertical range overlaps the member's range are used. A wall
            ' entirely above or below the member adds nothing, even if the two overlap in plan.
            If BaseGraphy.IsCross(YMIN, ymax, aimYmin, aimYmax, ret) = True Then
                Dim aimGra As GraphicsBlock = BaseGraphy.GetWallGraphy(colW)
                For Each tmp As GraphicsBlock In locationObj
                    Dim outObj As GraphicsBlock() = Nothing
                    ' Overlays each plan graphic of the member with the wall's plan graphic on the
                    ' inherited CadObj. Each resulting overlap piece's length is added to the
                    ' total.
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(CadObj, tmp, aimGra, outObj)
                    If outObj Is Nothing Then Continue For
                    For Each subObj As GraphicsBlock In outObj
                        retLen += subObj.CalcLen()
                    Next
                Next
            End If
        Next
        '一般穿墙只有一面，但由于相邻布置的墙厚不同，会出现多次相交现象
        Return retLen
    End Function

    '记录垫层刷漆图元
    Public Sub GetTempleteBrushLengthAndFace(ByVal elem As Autodesk.Revit.DB.Element, ByVal s As Autodesk.Revit.DB.Solid,
                                             ByRef colTempliteFace As Microsoft.VisualBasic.Collection,
                                             ByRef colBrushFace As Microsoft.VisualBasic.Collection,
                                             ByRef dtFaces As Microsoft.VisualBasic.Collection,
                                             ByRef topestFaces As Microsoft.VisualBasic.Collection,
                                             ByRef lowestFaces As Microsoft.VisualBasic.Collection,
                                             ByRef sideFace As Microsoft.VisualBasic.Collection, ByRef sideArea As Double,
                                             ByRef templeteArea As Double, ByRef brushArea As Double, ByRef dtArea As Double)
        ' Sorts every face of solid s into template, brush, end (dt), top, bottom and side groups,
        ' and adds areas in square millimetres. Area outputs are added to with +=, so callers must
        ' zero them first. topestFaces and lowestFaces are replaced by a new collection at the
        ' first top or bottom face found, so their incoming contents are discarded whenever such a
        ' face exists.
        If colTempliteFace Is Nothing Then colTempliteFace = New Microsoft.VisualBasic.Collection()
        If colBrushFace Is Nothing Then colBrushFace = New Microsoft.VisualBasic.Collection()
        If dtFaces Is Nothing Then dtFaces = New Microsoft.VisualBasic.Collection()
        If sideFace Is Nothing Then sideFace = New Microsoft.VisualBasic.Collection()
        ' The reference line is the member's location curve when it has one. Otherwise it is the
        ' segment between two small faces, which for a prism-like solid are its ends.
        Dim refLine As Autodesk.Revit.DB.Curve = Nothing
        If TypeOf (elem.Location) Is Autodesk.Revit.DB.LocationCurve Then
            refLine = DirectCast(elem.Location, Autodesk.Revit.DB.LocationCurve).Curve
        Else
            Dim refFace As Autodesk.Revit.DB.PlanarFace = Nothing
            Dim refFace2 As Autodesk.Revit.DB.PlanarFace = Nothing
            ' Keeps refFace as the smallest and refFace2 as the second-smallest planar face by
            ' area. Example with areas 5, 2, 8, 1: start 5; 2 gives (2, 5); 8 changes nothing; 1
            ' gives (1, 2).
            For Each f As Autodesk.Revit.DB.Face In s.Faces
                If TypeOf f Is Autodesk.Revit.DB.PlanarFace Then
                    If refFace Is Nothing Then
                        refFace = f
                    Else
                        If refFace.Area > f.Area Then
                            refFace2 = refFace
                            refFace = f
                        Else
                            If refFace2 Is Nothing Then
                                refFace2 = f
                            Else
                                If refFace2.Area > f.Area Then
                                    refFace2 = f
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' Joins the points at UV (0.5, 0.5) of the two smallest faces. The solid needs at
            ' least two planar faces for both references to exist.
            Dim p1 As Autodesk.Revit.DB.XYZ = refFace.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
            Dim p2 As Autodesk.Revit.DB.XYZ = refFace2.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
            refLine = Autodesk.Revit.DB.Line.CreateBound(p1, p2)
        End If

        Dim p11 As Autodesk.Revit.DB.XYZ = refLine.GetEndPoint(0)
        Dim p12 As Autodesk.Revit.DB.XYZ = refLine.GetEndPoint(1)

        ' Starting the top marker at Integer.MinValue and the bottom marker at Integer.MaxValue
        ' makes the first top or bottom face start a new group.
        Dim maxTopGoffset As Double = Integer.MinValue, leastBottomGoffset As Double = Integer.MaxValue
        For Each f As Autodesk.Revit.DB.Face In s.Faces
            If TypeOf f Is Autodesk.Revit.DB.PlanarFace Then
                Dim v1 As Autodesk.Revit.DB.XYZ = DirectCast(f, Autodesk.Revit.DB.PlanarFace).ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
                ' A normal with Z within PRECISION of 1 marks a top face. Top faces are painted
                ' but get no formwork.
                If Math.Abs(v1.Z - 1) < PRECISION Then
                    '顶面
                    Dim p As Autodesk.Revit.DB.XYZ = f.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    ' Face areas are in square feet. Multiplying by 304.8 twice gives square
                    ' millimetres, so 1 ft² adds 92,903.04.
                    brushArea += f.Area * 304.8 * 304.8
                    ' A top face within PRECISION of the current highest joins the group. A higher
                    ' one restarts the group; a lower one is painted but not listed.
                    If Math.Abs(p.Z - maxTopGoffset) < PRECISION Then
                        topestFaces.Add(f)
                    ElseIf p.Z > maxTopGoffset Then
                        maxTopGoffset = p.Z
                        topestFaces = New Microsoft.VisualBasic.Collection
                        topestFaces.Add(f)
                    End If
                ElseIf Math.Abs(v1.Z - (-1)) < PRECISION Then
                    '底面
                    Dim p As Autodesk.Revit.DB.XYZ = f.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
                    ' Bottom faces count for both paint and formwork. Among them, the lowest ones
                    ' are tracked the same way as the highest top faces.
                    colBrushFace.Add(f)
                    colTempliteFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    templeteArea += f.Area * 304.8 * 304.8
                    If Math.Abs(p.Z - leastBottomGoffset) < PRECISION Then
                        lowestFaces.Add(f)
                    ElseIf p.Z < leastBottomGoffset Then
                        leastBottomGoffset = p.Z
                        lowestFaces = New Microsoft.VisualBasic.Collection
                        lowestFaces.Add(f)
                    End If
                Else
                    ' Only faces crossed by the reference line, or lying within 2 of either end
                    ' point, are tested as possible end faces.
                    If CalcGeometry3D.IsCurveFaceIntersect(refLine, f) OrElse
                            CalcGeometry3D.CalcPointToFaceDistance(f, p11) < 2 OrElse
                            CalcGeometry3D.CalcPointToFaceDistance(f, p12) < 2 Then
                        ' For straight members, a face whose normal runs along the line is an end
                        ' face. End faces enter the dt, brush and template collections, but their
                        ' area goes only to dtArea. Faces near the line that are neither along nor
                        ' across it are skipped entirely and land in no group.
                        If TypeOf refLine Is Autodesk.Revit.DB.Line Then '直线构件
                            If Math.Abs(v1.AngleTo(DirectCast(refLine, Autodesk.Revit.DB.Line).Direction)) < PRECISION OrElse
                                    Math.Abs(v1.AngleTo(DirectCast(refLine, Autodesk.Revit.DB.Line).Direction) - Math.PI) < PRECISION Then
                                dtFaces.Add(f)
                                colBrushFace.Add(f)
                                colTempliteFace.Add(f)
                                dtArea += f.Area * 304.8 * 304.8
                                Continue For
                            ElseIf Not (Math.Abs(v1.AngleTo(DirectCast(refLine, Autodesk.Revit.DB.Line).Direction) - Math.PI / 2) < PRECISION) Then
                                Continue For
                            End If
                        ElseIf TypeOf refLine Is Autodesk.Revit.DB.Arc AndAlso Math.Abs(v1.Z) < PRECISION Then
                            dtFaces.Add(f)
                            colBrushFace.Add(f)
                            colTempliteFace.Add(f)
                            dtArea += f.Area * 304.8 * 304.8
                            Continue For
                        End If
                    End If
                    '其它面
                    If v1.AngleTo(Autodesk.Revit.DB.XYZ.BasisZ) > Math.PI / 3 Then '60度
                        sideFace.Add(f)
                        sideArea += f.Area * 304.8 * 304.8
                        colTempliteFace.Add(f)
                        templeteArea += f.Area * 304.8 * 304.8
                    End If
                    colBrushFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                End If
            Else
                ' Non-planar faces, such as the curved skin of a round column, go fully into both
                ' formwork and paint.
                colTempliteFace.Add(f)
                colBrushFace.Add(f)
                templeteArea += f.Area * 304.8 * 304.8
                brushArea += f.Area * 304.8 * 304.8
            End If
        Next
    End Sub

    '记录垫层刷漆图元
    Public Sub GetTempleteBrushLengthAndFace1(ByVal elem As Autodesk.Revit.DB.Element, ByVal s As Autodesk.Revit.DB.Solid,
                                              ByRef colTempliteFace As Microsoft.VisualBasic.Collection,
                                              ByRef colBrushFace As Microsoft.VisualBasic.Collection,
                                              ByRef dtFaces As Microsoft.VisualBasic.Collection,
                                              ByRef topestFaces As Microsoft.VisualBasic.Collection,
                                              ByRef lowestFaces As Microsoft.VisualBasic.Collection,
                                              ByRef sideFace As Autodesk.Revit.DB.Face, ByRef sideArea As Double,
                                              ByRef templeteArea As Double, ByRef brushArea As Double, ByRef dtArea As Double)
        ' Like the base variant, but the two smallest planar faces are taken as the ends directly.
        ' No reference-line proximity test is made, and every other planar face that is not
        ' horizontal gets both paint and formwork.
        If colTempliteFace Is Nothing Then colTempliteFace = New Microsoft.VisualBasic.Collection()
        If colBrushFace Is Nothing Then colBrushFace = New Microsoft.VisualBasic.Collection()
        If dtFaces Is Nothing Then dtFaces = New Microsoft.VisualBasic.Collection()
        '获取平台两端面
        Dim beginFace As Autodesk.Revit.DB.PlanarFace = Nothing
        Dim endFace As Autodesk.Revit.DB.PlanarFace = Nothing
        ' Same smallest and second-smallest selection as in the base variant. The solid must hold
        ' at least two planar faces for beginFace and endFace to be set.
        For Each f As Autodesk.Revit.DB.Face In s.Faces
            If TypeOf f Is Autodesk.Revit.DB.PlanarFace Then
                If beginFace Is Nothing Then
                    beginFace = f
                Else
                    If beginFace.Area > f.Area Then
                        endFace = beginFace
                        beginFace = f
                    Else
                        If endFace Is Nothing Then
                            endFace = f
                        Else
                            If endFace.Area > f.Area Then
                                endFace = f
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Dim p1 As Autodesk.Revit.DB.XYZ = beginFace.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
        Dim p2 As Autodesk.Revit.DB.XYZ = endFace.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
        Dim refLine As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(p1, p2)
        refLine.GetEndPoint(0)
        refLine.GetEndPoint(1)
        Dim maxTopGoffset As Double = Integer.MinValue, leastBottomGoffset As Double = Integer.MaxValue
        For Each f As Autodesk.Revit.DB.Face In s.Faces
            ' The two end faces are excluded here, so their area is not added to brushArea or
            ' templeteArea. They are appended once after the loop.
            If f.Equals(endFace) OrElse f.Equals(beginFace) Then
                Continue For
            ElseIf TypeOf f Is Autodesk.Revit.DB.PlanarFace Then
                Dim v1 As Autodesk.Revit.DB.XYZ = DirectCast(f, Autodesk.Revit.DB.PlanarFace).ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
                If Math.Abs(v1.Z - 1) < PRECISION Then
                    '顶面
                    Dim p As Autodesk.Revit.DB.XYZ = f.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    If Math.Abs(p.Z - maxTopGoffset) < PRECISION Then
                        topestFaces.Add(f)
                    ElseIf p.Z > maxTopGoffset Then
                        maxTopGoffset = p.Z
                        topestFaces = New Microsoft.VisualBasic.Collection
                        topestFaces.Add(f)
                    End If
                ElseIf Math.Abs(v1.Z - (-1)) < PRECISION Then
                    '底面
                    Dim p As Autodesk.Revit.DB.XYZ = f.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    colTempliteFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    templeteArea += f.Area * 304.8 * 304.8
                    If Math.Abs(p.Z - leastBottomGoffset) < PRECISION Then
                        lowestFaces.Add(f)
                    ElseIf p.Z < leastBottomGoffset Then
                        leastBottomGoffset = p.Z
                        lowestFaces = New Microsoft.VisualBasic.Collection
                        lowestFaces.Add(f)
                    End If
                Else
                    ' With no angle test, sloping and vertical faces alike count for both paint
                    ' and formwork in this variant.
                    colBrushFace.Add(f)
                    colTempliteFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    templeteArea += f.Area * 304.8 * 304.8
                End If
            Else
                colTempliteFace.Add(f)
                colBrushFace.Add(f)
                templeteArea += f.Area * 304.8 * 304.8
                brushArea += f.Area * 304.8 * 304.8
            End If
        Next
        ' The end faces are appended last, so they follow all other faces in each collection.
        dtFaces.Add(endFace)
        dtFaces.Add(beginFace)
        colTempliteFace.Add(endFace)
        colTempliteFace.Add(beginFace)
        colBrushFace.Add(endFace)
        colBrushFace.Add(beginFace)
        ' dtArea is assigned here, not added to, unlike every other area output. Any value the
        ' caller passed in is overwritten.
        dtArea = (endFace.Area + beginFace.Area) * 304.8 * 304.8
    End Sub

    '记录垫层刷漆图元
    Public Sub GetTempleteBrushLengthAndFace2(ByVal elem As Autodesk.Revit.DB.Element, ByVal s As Autodesk.Revit.DB.Solid,
                                              ByRef colTempliteFace As Microsoft.VisualBasic.Collection,
                                              ByRef colBrushFace As Microsoft.VisualBasic.Collection,
                                              ByRef dtFaces As Microsoft.VisualBasic.Collection,
                                              ByRef topestFaces As Microsoft.VisualBasic.Collection,
                                              ByRef lowestFaces As Microsoft.VisualBasic.Collection,
                                              ByRef sideFace As Microsoft.VisualBasic.Collection, ByRef sideArea As Double,
                                              ByRef templeteArea As Double, ByRef brushArea As Double, ByRef dtArea As Double)
        If colTempliteFace Is Nothing Then colTempliteFace = New Microsoft.VisualBasic.Collection()
        If colBrushFace Is Nothing Then colBrushFace = New Microsoft.VisualBasic.Collection()
        If dtFaces Is Nothing Then dtFaces = New Microsoft.VisualBasic.Collection()
        ' The walls come from the inherited curEle read as a WallSweep, not from elem. Each host
        ' wall's location curve becomes a WallInfo record: its midpoint, its start-minus-end
        ' vector, and whether it is curved.
        Dim hostIds As List(Of Autodesk.Revit.DB.ElementId) = DirectCast(curEle, Autodesk.Revit.DB.WallSweep).GetHostIds()
        Dim colWallInfo As New Microsoft.VisualBasic.Collection
        For Each idF As Autodesk.Revit.DB.ElementId In hostIds
            ' Host walls are looked up in m_doc, and each one must be located by a curve.
            Dim wallCrv As Autodesk.Revit.DB.Curve = DirectCast(m_doc.GetElement(idF).Location, Autodesk.Revit.DB.LocationCurve).Curve
            Dim tmp As New WallInfo
            Dim wallSPT As Autodesk.Revit.DB.XYZ = wallCrv.GetEndPoint(0)
            Dim wallEPT As Autodesk.Revit.DB.XYZ = wallCrv.GetEndPoint(1)
            ' For a curved wall, the midpoint and direction are those of the chord between the
            ' curve's end points.
            tmp.orgin = (wallSPT + wallEPT) / 2
            tmp.direction = wallSPT - wallEPT
            If TypeOf wallCrv Is Autodesk.Revit.DB.Line Then tmp.isArc = False Else tmp.isArc = True
            colWallInfo.Add(tmp)
        Next
        Dim maxTopGoffset As Double = Integer.MinValue, leastBottomGoffset As Double = Integer.MaxValue
        For Each f As Autodesk.Revit.DB.Face In s.Faces
            If TypeOf f Is Autodesk.Revit.DB.PlanarFace Then
                Dim pf As Autodesk.Revit.DB.PlanarFace = f
                Dim v1 As Autodesk.Revit.DB.XYZ = DirectCast(f, Autodesk.Revit.DB.PlanarFace).ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
                If Math.Abs(v1.Z - 1) < PRECISION Then
                    '顶面
                    Dim p As Autodesk.Revit.DB.XYZ = f.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    If Math.Abs(p.Z - maxTopGoffset) < PRECISION Then
                        topestFaces.Add(f)
                    ElseIf p.Z > maxTopGoffset Then
                        maxTopGoffset = p.Z
                        topestFaces = New Microsoft.VisualBasic.Collection
                        topestFaces.Add(f)
                    End If
                ElseIf Math.Abs(v1.Z - (-1)) < PRECISION Then
                    '底面
                    Dim p As Autodesk.Revit.DB.XYZ = f.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    colTempliteFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    templeteArea += f.Area * 304.8 * 304.8
                    If Math.Abs(p.Z - leastBottomGoffset) < PRECISION Then
                        lowestFaces.Add(f)
                    ElseIf p.Z < leastBottomGoffset Then
                        leastBottomGoffset = p.Z
                        lowestFaces = New Microsoft.VisualBasic.Collection
                        lowestFaces.Add(f)
                    End If
                Else
                    '其它面
                    Dim near_far_f As WallInfo = Nothing
                    Dim dis As Double = Integer.MaxValue
                    For Each elemf As WallInfo In colWallInfo
                        ' Each non-horizontal planar face is matched to the host wall whose
                        ' midpoint, raised by the face origin's Z, lies closest to it. Ties keep
                        ' the earlier wall.
                        Dim dis1 As Double = CalcGeometry3D.CalcPointToFaceDistance(pf, elemf.orgin + Autodesk.Revit.DB.XYZ.BasisZ * pf.Origin.Z)
                        If near_far_f Is Nothing Then
                            near_far_f = elemf
                            dis = dis1
                        Else
                            If dis > dis1 Then
                                near_far_f = elemf
                                dis = dis1
                            End If
                        End If
                    Next
                    ' A face whose normal is perpendicular to the nearest wall's direction runs
                    ' along the wall and gets paint and formwork area. With no host walls every
                    ' such face takes this branch. Example: for a wall along X, normals of plus or
                    ' minus Y fall here.
                    If near_far_f Is Nothing OrElse Math.Abs(v1.AngleTo(near_far_f.direction) - Math.PI / 2) < PRECISION Then '布置面
                        colBrushFace.Add(f)
                        colTempliteFace.Add(f)
                        brushArea += f.Area * 304.8 * 304.8
                        templeteArea += f.Area * 304.8 * 304.8
                    ElseIf Math.Abs(v1.AngleTo(near_far_f.direction)) < PRECISION OrElse Math.Abs(v1.AngleTo(near_far_f.direction) - Math.PI) < PRECISION _
                        Then '侧面
                        colBrushFace.Add(f)
                        colTempliteFace.Add(f)
                        dtFaces.Add(f)
                        dtArea += f.Area * 304.8 * 304.8
                    End If
                End If
            Else
                colTempliteFace.Add(f)
                colBrushFace.Add(f)
                templeteArea += f.Area * 304.8 * 304.8
                brushArea += f.Area * 304.8 * 304.8
            End If
        Next
    End Sub

    '记录垫层刷漆图元
    Public Sub GetTempleteBrushLengthAndFace3(ByVal elem As Autodesk.Revit.DB.Element, ByVal s As Autodesk.Revit.DB.Solid, ByVal colCrossFloor As Microsoft.VisualBasic.Collection,
                                              ByRef colTempliteFace As Microsoft.VisualBasic.Collection,
                                              ByRef colBrushFace As Microsoft.VisualBasic.Collection,
                                              ByRef dtFaces As Microsoft.VisualBasic.Collection,
                                              ByRef topestFaces As Microsoft.VisualBasic.Collection,
                                              ByRef lowestFaces As Microsoft.VisualBasic.Collection,
                                              ByRef sideFace As Microsoft.VisualBasic.Collection, ByRef sideArea As Double,
                                              ByRef templeteArea As Double, ByRef brushArea As Double, ByRef dtArea As Double)
        If colTempliteFace Is Nothing Then colTempliteFace = New Microsoft.VisualBasic.Collection()
        If colBrushFace Is Nothing Then colBrushFace = New Microsoft.VisualBasic.Collection()
        If dtFaces Is Nothing Then dtFaces = New Microsoft.VisualBasic.Collection()
        ' Same face rules as the WallSweep variant, but the reference curves come from edges of
        ' the crossing floors or cushions in colCrossFloor. An edge is used when elem, read as a
        ' HostedSweep, returns a reference curve for it.
        Dim id As Integer = curEle.Id.IntegerValue
        Dim colWallInfo As New Microsoft.VisualBasic.Collection
        Dim State As Boolean = False
        For Each f As Autodesk.Revit.DB.Element In colCrossFloor 'f为垫层或楼板
            Dim fBody As Autodesk.Revit.DB.Solid = CalcGeometry3D.ExtraSolid(f)
            For Each e As Autodesk.Revit.DB.Edge In fBody.Edges
                ' Edges of the floor solid that yield no reference curve from the sweep are
                ' skipped.
                Dim wallCrv As Autodesk.Revit.DB.Curve = DirectCast(elem, Autodesk.Revit.DB.HostedSweep).ReferenceCurve(e.Reference)
                If wallCrv IsNot Nothing Then
                    State = True
                    Dim fWall As Autodesk.Revit.DB.HostObject = f
                    Dim tmp As New WallInfo
                    Dim wallSPT As Autodesk.Revit.DB.XYZ = wallCrv.GetEndPoint(0)
                    Dim wallEPT As Autodesk.Revit.DB.XYZ = wallCrv.GetEndPoint(1)
                    tmp.orgin = (wallSPT + wallEPT) / 2
                    tmp.direction = wallSPT - wallEPT
                    If TypeOf wallCrv Is Autodesk.Revit.DB.Line Then tmp.isArc = False Else tmp.isArc = True
                    colWallInfo.Add(tmp)
                End If
            Next
            ' Once one crossing element has produced at least one curve, later elements in
            ' colCrossFloor are not examined.
            If State Then Exit For
        Next
        Dim maxTopGoffset As Double = Integer.MinValue, leastBottomGoffset As Double = Integer.MaxValue
        For Each f As Autodesk.Revit.DB.Face In s.Faces
            If TypeOf f Is Autodesk.Revit.DB.PlanarFace Then
                Dim pf As Autodesk.Revit.DB.PlanarFace = f
                Dim v1 As Autodesk.Revit.DB.XYZ = DirectCast(f, Autodesk.Revit.DB.PlanarFace).ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
                If Math.Abs(v1.Z - 1) < PRECISION Then
                    '顶面
                    Dim p As Autodesk.Revit.DB.XYZ = f.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    If Math.Abs(p.Z - maxTopGoffset) < PRECISION Then
                        topestFaces.Add(f)
                    ElseIf p.Z > maxTopGoffset Then
                        maxTopGoffset = p.Z
                        topestFaces = New Microsoft.VisualBasic.Collection
                        topestFaces.Add(f)
                    End If
                ElseIf Math.Abs(v1.Z - (-1)) < PRECISION Then
                    '底面
                    Dim p As Autodesk.Revit.DB.XYZ = f.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    colTempliteFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    templeteArea += f.Area * 304.8 * 304.8
                    If Math.Abs(p.Z - leastBottomGoffset) < PRECISION Then
                        lowestFaces.Add(f)
                    ElseIf p.Z < leastBottomGoffset Then
                        leastBottomGoffset = p.Z
                        lowestFaces = New Microsoft.VisualBasic.Collection
                        lowestFaces.Add(f)
                    End If
                Else
                    '其它面
                    Dim near_far_f As WallInfo = Nothing
                    Dim dis As Double = Integer.MaxValue
                    For Each elemf As WallInfo In colWallInfo
                        ' The nearest reference curve is chosen exactly as for host walls: by
                        ' distance from the face to the curve midpoint raised by the face origin's
                        ' Z.
                        Dim dis1 As Double = CalcGeometry3D.CalcPointToFaceDistance(pf, elemf.orgin + Autodesk.Revit.DB.XYZ.BasisZ * pf.Origin.Z)
                        If near_far_f Is Nothing Then
                            near_far_f = elemf
                            dis = dis1
                        Else
                            If dis > dis1 Then
                                near_far_f = elemf
                                dis = dis1
                            End If
                        End If
                    Next
                    ' The classification rules match the WallSweep variant. Faces perpendicular to
                    ' the curve direction are arrangement faces with paint and formwork area, and
                    ' parallel faces are end faces counted only in dtArea.
                    If near_far_f Is Nothing OrElse Math.Abs(v1.AngleTo(near_far_f.direction) - Math.PI / 2) < PRECISION Then '布置面
                        colBrushFace.Add(f)
                        colTempliteFace.Add(f)
                        brushArea += f.Area * 304.8 * 304.8
                        templeteArea += f.Area * 304.8 * 304.8
                    ElseIf Math.Abs(v1.AngleTo(near_far_f.direction)) < PRECISION OrElse Math.Abs(v1.AngleTo(near_far_f.direction) - Math.PI) < PRECISION _
                        Then '侧面
                        colBrushFace.Add(f)
                        colTempliteFace.Add(f)
                        dtFaces.Add(f)
                        dtArea += f.Area * 304.8 * 304.8
                    End If
                End If
            Else
                colTempliteFace.Add(f)
                colBrushFace.Add(f)
                templeteArea += f.Area * 304.8 * 304.8
                brushArea += f.Area * 304.8 * 304.8
            End If
        Next
    End Sub

    '记录垫层刷漆图元
    Public Sub GetTempleteBrushLengthAndFace4(ByVal elem As Autodesk.Revit.DB.Wall, ByVal s As Autodesk.Revit.DB.Solid,
                                            ByRef colTempliteFace As Microsoft.VisualBasic.Collection,
                                            ByRef colBrushFace As Microsoft.VisualBasic.Collection,
                                            ByRef dtFaces As Microsoft.VisualBasic.Collection,
                                            ByRef topestFaces As Microsoft.VisualBasic.Collection,
                                            ByRef lowestFaces As Microsoft.VisualBasic.Collection,
                                            ByRef sideFace As Autodesk.Revit.DB.Face, ByRef sideArea As Double,
                                            ByRef templeteArea As Double, ByRef brushArea As Double, ByRef dtArea As Double)
        ' Wall version of the base variant. The first end face found becomes sideFace and sets
        ' sideArea, but only when sideFace is Nothing on entry. Steep non-end faces here get
        ' formwork but are not gathered into a side collection.
        If colTempliteFace Is Nothing Then colTempliteFace = New Microsoft.VisualBasic.Collection()
        If colBrushFace Is Nothing Then colBrushFace = New Microsoft.VisualBasic.Collection()
        If dtFaces Is Nothing Then dtFaces = New Microsoft.VisualBasic.Collection()
        Dim refLine As Autodesk.Revit.DB.Curve = Nothing
        If TypeOf (elem.Location) Is Autodesk.Revit.DB.LocationCurve Then
            refLine = DirectCast(elem.Location, Autodesk.Revit.DB.LocationCurve).Curve
        Else
            Dim refFace As Autodesk.Revit.DB.PlanarFace = Nothing
            Dim refFace2 As Autodesk.Revit.DB.PlanarFace = Nothing
            ' Used only when the wall is not located by a curve. It selects the two smallest
            ' planar faces as in the base variant.
            For Each f As Autodesk.Revit.DB.Face In s.Faces
                If TypeOf f Is Autodesk.Revit.DB.PlanarFace Then
                    If refFace Is Nothing Then
                        refFace = f
                    Else
                        If refFace.Area > f.Area Then
                            refFace2 = refFace
                            refFace = f
                        Else
                            If refFace2 Is Nothing Then
                                refFace2 = f
                            Else
                                If refFace2.Area > f.Area Then
                                    refFace2 = f
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            Dim p1 As Autodesk.Revit.DB.XYZ = refFace.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
            Dim p2 As Autodesk.Revit.DB.XYZ = refFace2.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
            refLine = Autodesk.Revit.DB.Line.CreateBound(p1, p2)
        End If

        Dim p11 As Autodesk.Revit.DB.XYZ = refLine.GetEndPoint(0)
        Dim p12 As Autodesk.Revit.DB.XYZ = refLine.GetEndPoint(1)

        Dim maxTopGoffset As Double = Integer.MinValue, leastBottomGoffset As Double = Integer.MaxValue
        For Each f As Autodesk.Revit.DB.Face In s.Faces
            If TypeOf f Is Autodesk.Revit.DB.PlanarFace Then
                Dim v1 As Autodesk.Revit.DB.XYZ = DirectCast(f, Autodesk.Revit.DB.PlanarFace).ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
                If Math.Abs(v1.Z - 1) < PRECISION Then
                    '顶面
                    Dim p As Autodesk.Revit.DB.XYZ = f.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    If Math.Abs(p.Z - maxTopGoffset) < PRECISION Then
                        topestFaces.Add(f)
                    ElseIf p.Z > maxTopGoffset Then
                        maxTopGoffset = p.Z
                        topestFaces = New Microsoft.VisualBasic.Collection
                        topestFaces.Add(f)
                    End If
                ElseIf Math.Abs(v1.Z - (-1)) < PRECISION Then
                    '底面
                    Dim p As Autodesk.Revit.DB.XYZ = f.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    colTempliteFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    templeteArea += f.Area * 304.8 * 304.8
                    If Math.Abs(p.Z - leastBottomGoffset) < PRECISION Then
                        lowestFaces.Add(f)
                    ElseIf p.Z < leastBottomGoffset Then
                        leastBottomGoffset = p.Z
                        lowestFaces = New Microsoft.VisualBasic.Collection
                        lowestFaces.Add(f)
                    End If
                Else
                    If CalcGeometry3D.IsCurveFaceIntersect(refLine, f) OrElse
                            CalcGeometry3D.CalcPointToFaceDistance(f, p11) < 2 OrElse
                            CalcGeometry3D.CalcPointToFaceDistance(f, p12) < 2 Then
                        If TypeOf refLine Is Autodesk.Revit.DB.Line Then '直线构件
                            If Math.Abs(v1.AngleTo(DirectCast(refLine, Autodesk.Revit.DB.Line).Direction)) < PRECISION OrElse
                                    Math.Abs(v1.AngleTo(DirectCast(refLine, Autodesk.Revit.DB.Line).Direction) - Math.PI) < PRECISION Then
                                ' sideArea is assigned, not added to, and only together with the
                                ' first chosen face. Further end faces still add to dtArea.
                                If sideFace Is Nothing Then
                                    sideFace = f
                                    sideArea = f.Area * 304.8 * 304.8
                                End If
                                dtFaces.Add(f)
                                colBrushFace.Add(f)
                                colTempliteFace.Add(f)
                                dtArea += f.Area * 304.8 * 304.8
                                Continue For
                            ElseIf Not (Math.Abs(v1.AngleTo(DirectCast(refLine, Autodesk.Revit.DB.Line).Direction) - Math.PI / 2) < PRECISION) Then
                                Continue For
                            End If
                        ElseIf TypeOf refLine Is Autodesk.Revit.DB.Arc AndAlso Math.Abs(v1.Z) < PRECISION Then
                            ' The same first-face rule applies for curved walls, where any
                            ' vertical face near the reference arc counts as an end.
                            If sideFace Is Nothing Then
                                sideFace = f
                                sideArea = f.Area * 304.8 * 304.8
                            End If
                            dtFaces.Add(f)
                            colBrushFace.Add(f)
                            colTempliteFace.Add(f)
                            dtArea += f.Area * 304.8 * 304.8
                            Continue For
                        End If
                    End If
                    '其它面
                    If v1.AngleTo(Autodesk.Revit.DB.XYZ.BasisZ) > Math.PI / 3 Then '60度
                        colTempliteFace.Add(f)
                        templeteArea += f.Area * 304.8 * 304.8
                    End If
                    colBrushFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                End If
            Else
                colTempliteFace.Add(f)
                colBrushFace.Add(f)
                templeteArea += f.Area * 304.8 * 304.8
                brushArea += f.Area * 304.8 * 304.8
            End If
        Next
    End Sub

    '记录垫层刷漆图元
    Public Sub GetTempleteBrushLengthAndFace5(ByVal elem As Autodesk.Revit.DB.Element, ByVal s As Autodesk.Revit.DB.Solid, ByVal listCurve As List(Of Autodesk.Revit.DB.Curve),
                                              ByRef colTempliteFace As Microsoft.VisualBasic.Collection,
                                              ByRef colBrushFace As Microsoft.VisualBasic.Collection,
                                              ByRef dtFaces As Microsoft.VisualBasic.Collection,
                                              ByRef topestFaces As Microsoft.VisualBasic.Collection,
                                              ByRef lowestFaces As Microsoft.VisualBasic.Collection,
                                              ByRef sideFace As Microsoft.VisualBasic.Collection, ByRef sideArea As Double,
                                              ByRef templeteArea As Double, ByRef brushArea As Double, ByRef dtArea As Double)
        If colTempliteFace Is Nothing Then colTempliteFace = New Microsoft.VisualBasic.Collection()
        If colBrushFace Is Nothing Then colBrushFace = New Microsoft.VisualBasic.Collection()
        If dtFaces Is Nothing Then dtFaces = New Microsoft.VisualBasic.Collection()
        ' Turns each given curve into a LineInfo record holding its end points, its midpoint and
        ' its start-minus-end vector. These records are tested against the faces of s below.
        Dim colLineInfo As New Microsoft.VisualBasic.Collection
        For Each c As Autodesk.Revit.DB.Curve In listCurve
            Dim tmp As New LineInfo
            Dim p1 As Autodesk.Revit.DB.XYZ = c.GetEndPoint(0)
            Dim p2 As Autodesk.Revit.DB.XYZ = c.GetEndPoint(1)
            tmp.spt = p1
            tmp.ept = p2
            tmp.orgin = (p1 + p2) / 2
            tmp.direction = p1 - p2
            colLineInfo.Add(tmp)
        Next
        Dim maxTopGoffset As Double = Integer.MinValue, leastBottomGoffset As Double = Integer.MaxValue
        For Each f As Autodesk.Revit.DB.Face In s.Faces
            If TypeOf f Is Autodesk.Revit.DB.PlanarFace Then
                Dim pf As Autodesk.Revit.DB.PlanarFace = f
                Dim v1 As Autodesk.Revit.DB.XYZ = DirectCast(f, Autodesk.Revit.DB.PlanarFace).ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
                If Math.Abs(v1.Z - 1) < PRECISION Then
                    '顶面
                    Dim p As Autodesk.Revit.DB.XYZ = f.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    If Math.Abs(p.Z - maxTopGoffset) < PRECISION Then
                        topestFaces.Add(f)
                    ElseIf p.Z > maxTopGoffset Then
                        maxTopGoffset = p.Z
                        topestFaces = New Microsoft.VisualBasic.Collection
                        topestFaces.Add(f)
                    End If
                ElseIf Math.Abs(v1.Z - (-1)) < PRECISION Then
                    '底面
                    Dim p As Autodesk.Revit.DB.XYZ = f.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    colTempliteFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    templeteArea += f.Area * 304.8 * 304.8
                    If Math.Abs(p.Z - leastBottomGoffset) < PRECISION Then
                        lowestFaces.Add(f)
                    ElseIf p.Z < leastBottomGoffset Then
                        leastBottomGoffset = p.Z
                        lowestFaces = New Microsoft.VisualBasic.Collection
                        lowestFaces.Add(f)
                    End If
                Else
                    '其它面
                    Dim isOverlap As Boolean = False
                    For Each elemF As LineInfo In colLineInfo
                        Dim dis As Double = CalcGeometry3D.CalcPointToFaceDistance(pf, elemF.orgin + Autodesk.Revit.DB.XYZ.BasisZ * pf.Origin.Z)
                        ' A face is an overlap face when both end points of some curve lie on its
                        ' plane within 0.0001. The first matching curve ends the search.
                        If CalcGeometry3D.GetPointToPlanarFace(elemF.spt, DirectCast(f, Autodesk.Revit.DB.PlanarFace)) < 0.0001 AndAlso
                                CalcGeometry3D.GetPointToPlanarFace(elemF.ept, DirectCast(f, Autodesk.Revit.DB.PlanarFace)) < 0.0001 Then
                            isOverlap = True
                            Exit For
                        End If
                    Next
                    ' Every non-horizontal planar face lands in exactly one group here. Faces not
                    ' on any curve get paint and formwork area, and faces containing a curve get
                    ' only dtArea.
                    If Not isOverlap Then '布置面
                        colBrushFace.Add(f)
                        colTempliteFace.Add(f)
                        brushArea += f.Area * 304.8 * 304.8
                        templeteArea += f.Area * 304.8 * 304.8
                    Else
                        colBrushFace.Add(f)
                        colTempliteFace.Add(f)
                        dtFaces.Add(f)
                        dtArea += f.Area * 304.8 * 304.8
                    End If
                End If
            Else
                colTempliteFace.Add(f)
                colBrushFace.Add(f)
                templeteArea += f.Area * 304.8 * 304.8
                brushArea += f.Area * 304.8 * 304.8
            End If
        Next
    End Sub

    '记录垫层刷漆图元
    Public Sub GetTempleteBrushLengthAndFace6(ByVal elem As Autodesk.Revit.DB.Element, ByVal s As Autodesk.Revit.DB.Solid,
                                              ByRef colTempliteFace As Microsoft.VisualBasic.Collection,
                                              ByRef colBrushFace As Microsoft.VisualBasic.Collection,
                                              ByRef dtFaces As Microsoft.VisualBasic.Collection,
                                              ByRef topestFaces As Microsoft.VisualBasic.Collection,
                                              ByRef lowestFaces As Microsoft.VisualBasic.Collection,
                                              ByRef sideFace As Microsoft.VisualBasic.Collection, ByRef sideArea As Double,
                                              ByRef templeteArea As Double, ByRef brushArea As Double, ByRef dtArea As Double)
        If colTempliteFace Is Nothing Then colTempliteFace = New Microsoft.VisualBasic.Collection()
        If colBrushFace Is Nothing Then colBrushFace = New Microsoft.VisualBasic.Collection()
        If dtFaces Is Nothing Then dtFaces = New Microsoft.VisualBasic.Collection()

        ' Simplest variant, with no reference line or end-face detection. Top faces are paint
        ' only; bottom faces, other planar faces and non-planar faces count for both paint and
        ' formwork.
        Dim maxTopGoffset As Double = Integer.MinValue, leastBottomGoffset As Double = Integer.MaxValue
        For Each f As Autodesk.Revit.DB.Face In s.Faces
            If TypeOf f Is Autodesk.Revit.DB.PlanarFace Then
                Dim pf As Autodesk.Revit.DB.PlanarFace = f
                Dim v1 As Autodesk.Revit.DB.XYZ = DirectCast(f, Autodesk.Revit.DB.PlanarFace).ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
                If Math.Abs(v1.Z - 1) < PRECISION Then
                    '顶面
                    Dim p As Autodesk.Revit.DB.XYZ = f.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    If Math.Abs(p.Z - maxTopGoffset) < PRECISION Then
                        topestFaces.Add(f)
                    ElseIf p.Z > maxTopGoffset Then
                        maxTopGoffset = p.Z
                        topestFaces = New Microsoft.VisualBasic.Collection
                        topestFaces.Add(f)
                    End If
                ElseIf Math.Abs(v1.Z - (-1)) < PRECISION Then
                    '底面
                    Dim p As Autodesk.Revit.DB.XYZ = f.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    colTempliteFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    templeteArea += f.Area * 304.8 * 304.8
                    If Math.Abs(p.Z - leastBottomGoffset) < PRECISION Then
                        lowestFaces.Add(f)
                    ElseIf p.Z < leastBottomGoffset Then
                        leastBottomGoffset = p.Z
                        lowestFaces = New Microsoft.VisualBasic.Collection
                        lowestFaces.Add(f)
                    End If
                Else
                    '其它面
                    colBrushFace.Add(f)
                    colTempliteFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    templeteArea += f.Area * 304.8 * 304.8
                End If
            Else
                colTempliteFace.Add(f)
                colBrushFace.Add(f)
                templeteArea += f.Area * 304.8 * 304.8
                brushArea += f.Area * 304.8 * 304.8
            End If
        Next
    End Sub

    '相交刷漆面不相切实体集合
    Public Sub GetIntersectBrushNotTangent(ByVal curSolid As Autodesk.Revit.DB.Solid,
                                           ByVal colFace As Microsoft.VisualBasic.Collection,
                                           ByVal isAddTopFace As Boolean, ByVal topFaces As Microsoft.VisualBasic.Collection,
                                           ByVal isAddDT As Boolean, ByVal dtFaces As Microsoft.VisualBasic.Collection,
                                             ByVal colInterPole As Microsoft.VisualBasic.Collection,
                                           ByVal colInterWall As Microsoft.VisualBasic.Collection,
                                           ByVal colInterGirder As Microsoft.VisualBasic.Collection,
                                             ByVal colInterTYTG As Microsoft.VisualBasic.Collection,
                                           ByRef outPoleArea As Double, ByRef outWallArea As Double, ByRef outGirderArea As Double, ByRef outTYTGArea As Double,
                                           ByRef col3DCheckId As Microsoft.VisualBasic.Collection,
                                           ByVal calcItem As String)
        ' When all four intersecting sets are empty there is nothing to deduct. The method returns
        ' before touching any output or reporting errors.
        If (colInterPole Is Nothing OrElse colInterPole.Count = 0) AndAlso (colInterWall Is Nothing OrElse colInterWall.Count = 0) AndAlso
                                (colInterGirder Is Nothing OrElse colInterGirder.Count = 0) AndAlso (colInterTYTG Is Nothing OrElse colInterTYTG.Count = 0) Then Return
        Dim interSolid As Autodesk.Revit.DB.Solid = curSolid '柱子不需要减除与其他构件的相交实体
        Dim retCol As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
        Dim listInterPole As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim listDiffPole As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim dtPole As List(Of SolidInfo) = New List(Of SolidInfo)
        ' For each category, GetInterAndDiffSolid fills an intersection list and a difference
        ' list. Problems found along the way are collected in retCol and reported once at the end.
        GetInterAndDiffSolid(interSolid, colInterPole, listInterPole, listDiffPole, retCol, False)
        Dim listInterWall As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim listDiffWall As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim dtWall As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(interSolid, colInterWall, listInterWall, listDiffWall, retCol, False)
        Dim listInterGirder As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim listDiffGirder As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim dtGirder As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(interSolid, colInterGirder, listInterGirder, listDiffGirder, retCol, False)
        Dim listInterTYTG As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim listDiffTYTG As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim dtTYTG As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(interSolid, colInterTYTG, listInterTYTG, listDiffTYTG, retCol, False)
        Dim xAddVector, xAddVector1 As Autodesk.Revit.DB.Line, originPt, xVector, yVector As Autodesk.Revit.DB.XYZ,
            yRef As Double = 0, xRef As Double = 0, xyzRef As String = ""
        Dim axisInfo As New AxisInformation
        Dim isFirst As Boolean = True
        ' Loops over the faces to be deducted from. Top faces are skipped unless isAddTopFace is
        ' set, and end faces unless isAddDT is set.
        For Each f As Autodesk.Revit.DB.Face In colFace
            If Not isAddTopFace Then
                Dim isTopFace As Boolean = False
                If topFaces IsNot Nothing AndAlso topFaces.Count <> 0 Then
                    For Each tf As Autodesk.Revit.DB.Face In topFaces
                        ' Matches faces with the = operator against the given top faces. Faces not
                        ' found in topFaces are always processed.
                        If tf = f Then
                            isTopFace = True
                            Exit For
                        End If
                    Next
                End If
                If isTopFace Then Continue For
            End If

            If Not isAddDT Then
                Dim isDTFace As Boolean = False
                If dtFaces IsNot Nothing AndAlso dtFaces.Count <> 0 Then
                    For Each tf As Autodesk.Revit.DB.Face In dtFaces
                        If tf = f Then
                            isDTFace = True
                            Exit For
                        End If
                    Next
                End If
                If isDTFace Then Continue For
            End If

            If TypeOf (f) Is Autodesk.Revit.DB.PlanarFace Then
                Dim isUp As Boolean = False
                ' Horizontal faces are converted to plan graphics directly. All other planar faces
                ' are first given a local 2D axis by GetRelativeCoordinate.
                If Math.Abs(f.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                                                                                                            Math.Abs(f.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z + 1) < PRECISION Then isUp = True
                ' A planar face for which no local axis can be built is skipped completely, even
                ' when it is horizontal.
                If CalcGeometry3D.GetRelativeCoordinate(f, xAddVector, xAddVector1, originPt, xVector, yVector, xyzRef) Then
                    axisInfo.axisX = xAddVector
                    axisInfo.axisY = xAddVector1
                    axisInfo.originPt = originPt
                    axisInfo.vectorX = xVector
                    axisInfo.vectorY = yVector
                    axisInfo.yRef = yRef
                    axisInfo.xRef = xRef
                    axisInfo.xyzRef = xyzRef
                    Dim outGrapy() As GraphicsWithHole = Nothing
                    If isUp Then '平面直接按面ComputeNormal(UV).Z的坐标进行转换
                        TransformFaceToAreaGraphy(f, outGrapy)
                    Else
                        TransformFaceToAreaGraphy(f, axisInfo, outGrapy)
                    End If
                    If outGrapy IsNot Nothing Then
                        For Each g As CptLib.GraphicsWithHole In outGrapy
                            Dim lstUseStruct As List(Of BasicOverObjClass1) = Nothing
                            ' Each call adds this face graphic's overlaps with one category to
                            ' lstUseStruct, tagged 1 for poles, 2 for walls, 3 for girders and 4
                            ' for TYTG. The tag later chooses which output receives the area.
                            GetAreaGraphyParam(g, f, isUp, listDiffPole, listInterPole, axisInfo, 1, lstUseStruct)

                            GetAreaGraphyParam(g, f, isUp, listDiffWall, listInterWall, axisInfo, 2, lstUseStruct)

                            GetAreaGraphyParam(g, f, isUp, listDiffGirder, listInterGirder, axisInfo, 3, lstUseStruct)

                            GetAreaGraphyParam(g, f, isUp, listDiffTYTG, listInterTYTG, axisInfo, 4, lstUseStruct)

                            If lstUseStruct IsNot Nothing AndAlso lstUseStruct.Count <> 0 Then
                                ' The face graphic itself enters with priority 0. GetModuleOverObj
                                ' then splits the overlaps into pieces, each tagged with the
                                ' category that owns it.
                                Dim dataTypeS As New BasicOverObjClass1
                                dataTypeS.priority = 0
                                dataTypeS.obj = g
                                Dim listRetStruct As List(Of CptLib.BasicOverObjClass) = Nothing
                                GetModuleOverObj(dataTypeS, lstUseStruct, listRetStruct)
                                If listRetStruct IsNot Nothing AndAlso listRetStruct.Count <> 0 Then
                                    For Each fs As BasicOverObjClass In listRetStruct
                                        ' Each piece's area is added to the output matching its
                                        ' priority. Pieces with any other priority are measured
                                        ' but not counted.
                                        Dim tmpArea As Double = fs.obj.CalcArea()
                                        Select Case fs.priority
                                            Case 1
                                                outPoleArea += tmpArea
                                            Case 2
                                                outWallArea += tmpArea
                                            Case 3
                                                outGirderArea += tmpArea
                                            Case 4
                                                outTYTGArea += tmpArea
                                        End Select
                                        ' Element ids are keyed by their string form, so each
                                        ' intersecting element is recorded once. col3DCheckId must
                                        ' be created by the caller.
                                        If Not col3DCheckId.Contains(fs.id.ToString) Then
                                            col3DCheckId.Add(fs.id, fs.id.ToString)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            ElseIf TypeOf (f) Is Autodesk.Revit.DB.CylindricalFace Then
                ' The intersection solids for cylindrical faces are built only when the first
                ' cylindrical face appears, then reused for the rest. Members without curved faces
                ' never pay for them.
                If isFirst Then
                    dtPole = GetInterSolid(colInterPole, interSolid, retCol, False)
                    dtWall = GetInterSolid(colInterWall, interSolid, retCol, False)
                    dtGirder = GetInterSolid(colInterGirder, interSolid, retCol, False)
                    dtTYTG = GetInterSolid(colInterTYTG, interSolid, retCol, False)
                    isFirst = False
                End If
                ' GetNeedSubArea's result is scaled by one million before being added, while
                ' planar pieces add CalcArea unscaled. Faces that are neither planar nor
                ' cylindrical add nothing.
                outPoleArea += GetNeedSubArea(f, dtPole, False) * 1000 * 1000
                outWallArea += GetNeedSubArea(f, dtWall, False) * 1000 * 1000
                outGirderArea += GetNeedSubArea(f, dtGirder, False) * 1000 * 1000
                outTYTGArea += GetNeedSubArea(f, dtTYTG, False) * 1000 * 1000
            End If
        Next
        ' Collected errors are reported against the inherited curEle, not against curSolid.
        AddErrorInfo(curEle, retCol, calcItem)
    End Sub

    '相交刷漆面不相切实体集合 '前两个参数为刷漆模型，一般为模板模型，后面为相交的图元类型集合
    Public Sub GetIntersectBrushNotTangent(ByVal curSolid As Autodesk.Revit.DB.Solid,
                                           ByVal colFace As Microsoft.VisualBasic.Collection,
                                           ByVal isAddTopFace As Boolean, ByVal topFaces As Microsoft.VisualBasic.Collection,
                                           ByVal isAddDT As Boolean, ByVal dtFaces As Microsoft.VisualBasic.Collection,
                                             ByVal colInterPole As Microsoft.VisualBasic.Collection,
                                           ByVal colInterWall As Microsoft.VisualBasic.Collection,
                                           ByVal colInterGirder As Microsoft.VisualBasic.Collection,
                                           ByVal colInterTYTG1 As Microsoft.VisualBasic.Collection, ByVal colInterTYTG2 As Microsoft.VisualBasic.Collection,
                                           ByRef outPoleArea As Double, ByRef outWallArea As Double, ByRef outGirderArea As Double, ByRef outTYTGArea As Double,
                                           ByRef col3DCheckId As Microsoft.VisualBasic.Collection,
                                           ByVal calcItem As String)
        ' Same as the four-category overload, but with two TYTG sets. Both add to outTYTGArea, and
        ' the method returns early only when all five sets are empty.
        If (colInterPole Is Nothing OrElse colInterPole.Count = 0) AndAlso (colInterWall Is Nothing OrElse colInterWall.Count = 0) AndAlso
                           (colInterGirder Is Nothing OrElse colInterGirder.Count = 0) AndAlso (colInterTYTG1 Is Nothing OrElse colInterTYTG1.Count = 0) AndAlso
                           (colInterTYTG2 Is Nothing OrElse colInterTYTG2.Count = 0) Then Return
        Dim interSolid As Autodesk.Revit.DB.Solid = curSolid '柱子不需要减除与其他构件的相交实体
        Dim retCol As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
        Dim listInterPole As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim listDiffPole As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim dtPole As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(interSolid, colInterPole, listInterPole, listDiffPole, retCol, False)
        Dim listInterWall As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim listDiffWall As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim dtWall As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(interSolid, colInterWall, listInterWall, listDiffWall, retCol, False)
        Dim listInterGirder As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim listDiffGirder As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim dtGirder As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(interSolid, colInterGirder, listInterGirder, listDiffGirder, retCol, False)
        Dim listInterTYTG1 As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim listDiffTYTG1 As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim dtTYTG1 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(interSolid, colInterTYTG1, listInterTYTG1, listDiffTYTG1, retCol, False)
        Dim listInterTYTG2 As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim listDiffTYTG2 As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim dtTYTG2 As List(Of SolidInfo) = New List(Of SolidInfo)
        ' The second TYTG set gets its own intersection and difference lists, so the two sets are
        ' clipped against the solid separately.
        GetInterAndDiffSolid(interSolid, colInterTYTG2, listInterTYTG2, listDiffTYTG2, retCol, False)
        Dim xAddVector, xAddVector1 As Autodesk.Revit.DB.Line, originPt, xVector, yVector As Autodesk.Revit.DB.XYZ,
            yRef As Double = 0, xRef As Double = 0, xyzRef As String = ""
        Dim axisInfo As New AxisInformation
        Dim isFirst As Boolean = True
        For Each f As Autodesk.Revit.DB.Face In colFace
            If Not isAddTopFace Then
                Dim isTopFace As Boolean = False
                If topFaces IsNot Nothing AndAlso topFaces.Count <> 0 Then
                    For Each tf As Autodesk.Revit.DB.Face In topFaces
                        If tf = f Then
                            isTopFace = True
                            Exit For
                        End If
                    Next
                End If
                If isTopFace Then Continue For
            End If

            If Not isAddDT Then
                Dim isDTFace As Boolean = False
                If dtFaces IsNot Nothing AndAlso dtFaces.Count <> 0 Then
                    For Each tf As Autodesk.Revit.DB.Face In dtFaces
                        If tf = f Then
                            isDTFace = True
                            Exit For
                        End If
                    Next
                End If
                If isDTFace Then Continue For
            End If

            If TypeOf (f) Is Autodesk.Revit.DB.PlanarFace Then
                Dim isUp As Boolean = False
                If Math.Abs(f.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                                                                                    Math.Abs(f.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z + 1) < PRECISION Then isUp = True
                If CalcGeometry3D.GetRelativeCoordinate(f, xAddVector, xAddVector1, originPt, xVector, yVector, xyzRef) Then
                    axisInfo.axisX = xAddVector
                    axisInfo.axisY = xAddVector1
                    axisInfo.originPt = originPt
                    axisInfo.vectorX = xVector
                    axisInfo.vectorY = yVector
                    axisInfo.yRef = yRef
                    axisInfo.xRef = xRef
                    axisInfo.xyzRef = xyzRef
                    Dim outGrapy() As GraphicsWithHole = Nothing
                    If isUp Then '平面直接按面ComputeNormal(UV).Z的坐标进行转换
                        TransformFaceToAreaGraphy(f, outGrapy)
                    Else
                        TransformFaceToAreaGraphy(f, axisInfo, outGrapy)
                    End If
                    If outGrapy IsNot Nothing Then
                        For Each g As CptLib.GraphicsWithHole In outGrapy
                            Dim lstUseStruct As List(Of BasicOverObjClass1) = Nothing
                            GetAreaGraphyParam(g, f, isUp, listDiffPole, listInterPole, axisInfo, 1, lstUseStruct)

                            GetAreaGraphyParam(g, f, isUp, listDiffWall, listInterWall, axisInfo, 2, lstUseStruct)

                            GetAreaGraphyParam(g, f, isUp, listDiffGirder, listInterGirder, axisInfo, 3, lstUseStruct)

                            GetAreaGraphyParam(g, f, isUp, listDiffTYTG1, listInterTYTG1, axisInfo, 4, lstUseStruct)

                            ' The second TYTG set is passed only its difference list, through a
                            ' different GetAreaGraphyParam signature. It still carries priority 4,
                            ' so its pieces also land in outTYTGArea.
                            GetAreaGraphyParam(g, f, isUp, listDiffTYTG2, axisInfo, 4, lstUseStruct)

                            If lstUseStruct IsNot Nothing AndAlso lstUseStruct.Count <> 0 Then
                                Dim dataTypeS As New BasicOverObjClass1
                                dataTypeS.priority = 0
                                dataTypeS.obj = g
                                Dim listRetStruct As List(Of CptLib.BasicOverObjClass) = Nothing
                                GetModuleOverObj(dataTypeS, lstUseStruct, listRetStruct)
                                If listRetStruct IsNot Nothing AndAlso listRetStruct.Count <> 0 Then
                                    For Each fs As BasicOverObjClass In listRetStruct
                                        Dim tmpArea As Double = fs.obj.CalcArea()

                                        Select Case fs.priority
                                            Case 1
                                                outPoleArea += tmpArea
                                            Case 2
                                                outWallArea += tmpArea
                                            Case 3
                                                outGirderArea += tmpArea
                                            Case 4
                                                outTYTGArea += tmpArea
                                        End Select

                                        If Not col3DCheckId.Contains(fs.id.ToString) Then
                                            col3DCheckId.Add(fs.id, fs.id.ToString)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            ElseIf TypeOf (f) Is Autodesk.Revit.DB.CylindricalFace Then
                If isFirst Then
                    dtPole = GetInterSolid(colInterPole, interSolid, retCol, False)
                    dtWall = GetInterSolid(colInterWall, interSolid, retCol, False)
                    dtGirder = GetInterSolid(colInterGirder, interSolid, retCol, False)
                    dtTYTG1 = GetInterSolid(colInterTYTG1, interSolid, retCol, False)
                    ' The curved-face intersections for both TYTG sets are built together on the
                    ' first cylindrical face and reused afterwards.
                    dtTYTG2 = GetInterSolid(colInterTYTG2, interSolid, retCol, False)
                    isFirst = False
                End If
                outPoleArea += GetNeedSubArea(f, dtPole, False) * 1000 * 1000
                outWallArea += GetNeedSubArea(f, dtWall, False) * 1000 * 1000
                outGirderArea += GetNeedSubArea(f, dtGirder, False) * 1000 * 1000
                outTYTGArea += GetNeedSubArea(f, dtTYTG1, False) * 1000 * 1000
                ' Both TYTG deductions on a curved face are summed into the same output.
                outTYTGArea += GetNeedSubArea(f, dtTYTG2, False) * 1000 * 1000
            End If
        Next
        AddErrorInfo(curEle, retCol, calcItem)
    End Sub

    '相交刷漆面不相切实体集合
    Public Sub GetIntersectBrushNotTangent(ByVal EWDrawObj As RevitEWDrawConversionLib.RevitEWDrawConversion,
                                           ByVal curSolid As Integer,
                                           ByVal colFace As Microsoft.VisualBasic.Collection,
                                           ByVal isAddTopFace As Boolean, ByVal topFaces As Microsoft.VisualBasic.Collection,
                                             ByVal colCrossPole As Microsoft.VisualBasic.Collection,
                                           ByVal colCrossWall As Microsoft.VisualBasic.Collection,
                                           ByVal colCrossGirder As Microsoft.VisualBasic.Collection,
                                             ByVal colCrossTYTG As Microsoft.VisualBasic.Collection,
                                           ByRef outPoleArea As Double, ByRef outWallArea As Double, ByRef outGirderArea As Double, ByRef outTYTGArea As Double,
                                           ByVal calcItem As String)
        ' Version working on EWDraw solid handles instead of Revit solids, with curSolid an
        ' integer handle. It has no end-face filter, no curved-face branch, and does not record
        ' element ids.
        If (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) AndAlso
                          (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossTYTG Is Nothing OrElse colCrossTYTG.Count = 0) Then
            Return
        End If
        Dim retCol As New Microsoft.VisualBasic.Collection()
        Dim temS31 As Integer
        Dim temSl5 As Integer
        ' Each call returns two integer handles per category through ByRef. The first sits in the
        ' intersection position and the second in the difference position, matching the order of
        ' the Revit overload.
        GetInterAndDiffSolidEW(EWDrawObj, curSolid, colCrossPole, temS31, temSl5, retCol)
        Dim temS32 As Integer
        Dim temSl6 As Integer
        GetInterAndDiffSolidEW(EWDrawObj, curSolid, colCrossWall, temS32, temSl6, retCol)
        Dim temS33 As Integer
        Dim temSl7 As Integer
        GetInterAndDiffSolidEW(EWDrawObj, curSolid, colCrossGirder, temS33, temSl7, retCol)
        Dim temS34 As Integer
        Dim temSl8 As Integer
        GetInterAndDiffSolidEW(EWDrawObj, curSolid, colCrossTYTG, temS34, temSl8, retCol)
        Dim xAddVector, xAddVector1 As Autodesk.Revit.DB.Line, originPt, xVector, yVector As Autodesk.Revit.DB.XYZ,
            yRef As Double = 0, xRef As Double = 0, xyzRef As String = ""
        Dim axisInfo As New AxisInformation
        For Each f As Autodesk.Revit.DB.Face In colFace
            If Not isAddTopFace Then
                Dim isTopFace As Boolean = False
                If topFaces IsNot Nothing AndAlso topFaces.Count <> 0 Then
                    For Each tf As Autodesk.Revit.DB.Face In topFaces
                        If tf = f Then
                            isTopFace = True
                            Exit For
                        End If
                    Next
                End If
                If isTopFace Then Continue For
            End If
            If TypeOf (f) Is Autodesk.Revit.DB.PlanarFace Then
                Dim isUp As Boolean = False
                If Math.Abs(f.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                        Math.Abs(f.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z + 1) < PRECISION Then isUp = True
                If CalcGeometry3D.GetRelativeCoordinate(f, xAddVector, xAddVector1, originPt, xVector, yVector, xyzRef) Then
                    axisInfo.axisX = xAddVector
                    axisInfo.axisY = xAddVector1
                    axisInfo.originPt = originPt
                    axisInfo.vectorX = xVector
                    axisInfo.vectorY = yVector
                    axisInfo.yRef = yRef
                    axisInfo.xRef = xRef
                    axisInfo.xyzRef = xyzRef
                    Dim outGrapy() As GraphicsWithHole = Nothing
                    If isUp Then '平面直接按面ComputeNormal(UV).Z的坐标进行转换
                        TransformFaceToAreaGraphy(f, outGrapy)
                    Else
                        TransformFaceToAreaGraphy(f, axisInfo, outGrapy)
                    End If
                    If outGrapy IsNot Nothing Then
                        For Each g As CptLib.GraphicsWithHole In outGrapy
                            Dim lstUseStruct As List(Of BasicOverObjClass1) = Nothing
                            ' The handles are passed in difference-then-intersection order, as in
                            ' the Revit version, with the same 1 to 4 category tags.
                            GetAreaGraphyParamEW(EWDrawObj, g, f, isUp, temSl5, temS31, axisInfo, 1, lstUseStruct)
                            GetAreaGraphyParamEW(EWDrawObj, g, f, isUp, temSl6, temS32, axisInfo, 2, lstUseStruct)
                            GetAreaGraphyParamEW(EWDrawObj, g, f, isUp, temSl7, temS33, axisInfo, 3, lstUseStruct)
                            GetAreaGraphyParamEW(EWDrawObj, g, f, isUp, temSl8, temS34, axisInfo, 4, lstUseStruct)
                            If lstUseStruct IsNot Nothing AndAlso lstUseStruct.Count <> 0 Then
                                Dim dataTypeS As New BasicOverObjClass1
                                dataTypeS.priority = 0
                                dataTypeS.obj = g
                                Dim listRetStruct As List(Of CptLib.BasicOverObjClass) = Nothing
                                GetModuleOverObj(dataTypeS, lstUseStruct, listRetStruct)
                                If listRetStruct IsNot Nothing AndAlso listRetStruct.Count <> 0 Then
                                    For Each fs As BasicOverObjClass In listRetStruct
                                        Dim tmpArea As Double = fs.obj.CalcArea()
                                        Select Case fs.priority
                                            Case 1
                                                outPoleArea += tmpArea
                                            Case 2
                                                outWallArea += tmpArea
                                            Case 3
                                                outGirderArea += tmpArea
                                            Case 4
                                                outTYTGArea += tmpArea
                                        End Select
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next
        ' Errors gathered while building the EWDraw solids are reported against curEle.
        AddErrorInfo(curEle, retCol, calcItem)
    End Sub

    '增加备注方面需要减除的3D计算结果
    '知道原构件、减除构件和柱子的相交区域
    '分离出墙柱梁圈各自提供的面
    Public Sub GetSideFaceCheckContent(ByVal isAddDT As Boolean, ByVal dtFaces As Microsoft.VisualBasic.Collection,
                                         ByRef calcResult As CptLib.CalcResult)
        ' Does nothing unless end faces are wanted. Otherwise it appends one check entry with an
        ' empty name holding the dtFaces collection.
        If Not isAddDT Then Return
        If isAddDT Then
            ' The result's check list is created on first use, and each later call appends another
            ' entry to it.
            If calcResult.col3DCheckAddContent Is Nothing Then calcResult.col3DCheckAddContent = New Microsoft.VisualBasic.Collection()
            Dim retCol As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
            Dim checkS As CheckContent = New CptLib.CheckContent()
            checkS.name = ""
            checkS.obj = dtFaces
            calcResult.col3DCheckAddContent.Add(checkS)
        End If
    End Sub

    '获取相交长度
    Public Function GetInterLen(elem As Autodesk.Revit.DB.Element, listCurve As List(Of Autodesk.Revit.DB.Curve),
                                yxInterElem As YXInterElem, ByRef col3DCheckId As Microsoft.VisualBasic.Collection) As YXLenInfo
        ' For every curve, gathers overlaps with each category of intersecting elements, tagged 1
        ' to 5, and sums the lengths per category in metres. With no curves the result holds
        ' zeros.
        Dim retLen As YXLenInfo = New YXLenInfo()
        If listCurve Is Nothing OrElse listCurve.Count = 0 Then Return retLen
        Dim tmpLst As List(Of LineOverLineInfo3D), tmpKLst As List(Of LineOverLineInfo3D)
        For Each item As Autodesk.Revit.DB.Curve In listCurve
            tmpLst = New List(Of LineOverLineInfo3D)()
            ' Each GetLineParam call appends overlap segments for one category to tmpLst.
            ' yxInterElem must not be Nothing when curves are given.
            GetLineParam(item, 1, yxInterElem.colInterPole, tmpLst)
            GetLineParam(item, 2, yxInterElem.colInterGirder, tmpLst)
            GetLineParam(item, 3, yxInterElem.colInterWall, tmpLst)
            GetLineParam(item, 4, yxInterElem.colInterYX, tmpLst)
            GetLineParam(item, 5, yxInterElem.colInterTYTG, tmpLst)
            tmpKLst = Nothing
            ' The combined list is passed to GetOrderObjParamWithoutRepeat, and only the list it
            ' returns in tmpKLst is summed.
            GetOrderObjParamWithoutRepeat(item, tmpLst, tmpKLst)
            If tmpKLst IsNot Nothing AndAlso tmpKLst.Count > 0 Then
                For Each kV As LineOverLineInfo3D In tmpKLst
                    Select Case kV.priority
                        Case 1
                            ' Curve lengths are in feet, and multiplying by 0.3048 gives metres.
                            ' For example, a 10 ft overlap adds 3.048 to interPoleLen.
                            retLen.interPoleLen += kV.curve.Length * 0.3048
                        Case 2
                            retLen.interGirderLen += kV.curve.Length * 0.3048
                        Case 3
                            retLen.interWallLen += kV.curve.Length * 0.3048
                        Case 4
                            retLen.interYXLen += kV.curve.Length * 0.3048
                        Case 5
                            retLen.interTYTGLen += kV.curve.Length * 0.3048
                    End Select
                    ' The touching element's integer id, keyed by its string, is recorded once
                    ' however many segments it contributes. col3DCheckId must already exist.
                    If Not col3DCheckId.Contains(kV.elem.Id.IntegerValue.ToString) Then
                        col3DCheckId.Add(kV.elem.Id.IntegerValue, kV.elem.Id.IntegerValue.ToString)
                    End If
                Next
            End If
        Next
        Return retLen
    End Function

End Class
