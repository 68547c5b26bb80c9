' Splits one solid among a prioritised collection of elements, and picks out the faces of a solid
' that line up with a given face or plane. Each GetInterSolid variant walks its elements in
' collection order and builds each element's solid with its own builder. It keeps the overlap with
' the shared diffSolid as a SolidInfo keyed by the element's integer id, then subtracts the
' element's solid from diffSolid, which is passed ByRef so the caller sees the reduced remainder.
' Each element only sees what earlier elements left behind, so collection order decides which
' element claims any shared volume. The GetNeedDedctionFace overloads keep a solid's faces whose
' normals are parallel to the reference, then filter them by distance, point contact or 2D
' overlap, and return the matches in a Collection.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports CadLib.CLine
Imports CptLib
Imports Func.Func1
Imports GraphicsMathLib
Partial Public Class BaseGraphy

#Region "剪切实体"

    ''' <summary>
    ''' 逐一切-返回剪切后实体集合
    ''' </summary>
    ''' <param name="colInterElem">优先级小的构建</param>
    <Reflection.Obfuscation(Exclude:=False)>
    Public Function GetInterSolid(colInterElem As Collection, ByRef diffSolid As Solid,
                                  ByRef colErrorCpt As Collection,
                                  Optional ByRef isError As Boolean = False) As List(Of SolidInfo)
        ' Empty or missing input yields Nothing rather than an empty list, while a run in which no
        ' element overlaps returns an empty list, so callers must handle both results.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
            Return Nothing
        End If
        Dim backSolidList As New List(Of SolidInfo)
        For Each curElem As Element In colInterElem
            ' The element's fine-detail solids are fused into one solid, so a single intersection
            ' and a single difference cover the whole element.
            Dim solid1 As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curElem, False, ViewDetailLevel.Fine))
            Try
                Dim interSolid As Solid
                ' The intersection is taken against the current diffSolid, which already lacks the
                ' volume claimed by earlier elements; when it is Nothing, the element's solid is
                ' disposed and the element is skipped.
                interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid1)  '第一道相交主要是筛选
                If interSolid Is Nothing Then '有交集，不为空返回值，
                    solid1?.Dispose()
                    Continue For
                End If
                ' Subtraction happens only after a non-empty overlap, so diffSolid shrinks by
                ' exactly what this element claims. Example: if elements A then B overlap
                ' diffSolid only in the same region, A receives that region, B's intersection with
                ' the remainder is Nothing, and B is skipped.
                Dim diffSolid1 As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid1)
                diffSolid = diffSolid1
                ' Each overlapping element adds exactly one entry here, pairing its integer id
                ' with the volume it claimed.
                backSolidList.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
            Catch ex As Exception

                ' A failure in either Boolean step records the element in colErrorCpt and raises
                ' isError, and the loop moves on. If the difference fails, diffSolid keeps its
                ' previous value and no entry is added for the element.
                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            ' This line is reached after success and after a caught failure; the skip path
            ' disposes earlier and leaves through Continue For, so each element solid is disposed
            ' once.
            solid1.Dispose()

        Next
        Return backSolidList
    End Function

    <Reflection.Obfuscation(Exclude:=False)>
    Public Function GetInterSolidHJD(colInterElem As Collection, ByRef diffSolid As Solid,
                                     ByRef colErrorCpt As Collection,
                                     Optional ByRef isError As Boolean = False) As List(Of SolidInfo)
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
            Return Nothing
        End If
        ' The Z span of diffSolid is read from its bounding box and shifted by the box transform's
        ' origin Z. Example: origin Z 10, Min.Z 0 and Max.Z 3 give min 10 and max 13.
        Dim origin As Double = diffSolid.GetBoundingBox.Transform.Origin.Z
        Dim max As Double = diffSolid.GetBoundingBox.Max.Z + origin
        Dim min As Double = diffSolid.GetBoundingBox.Min.Z + origin


        Dim backSolidList As New List(Of SolidInfo)
        For Each curElem As Element In colInterElem
            ' Each element's solid is built against the span of the incoming diffSolid;
            ' subtractions made later in the loop do not change max and min.
            Dim solid1 As Solid = GetHJDSolid(curElem, max, min)
            Try
                Dim interSolid As Solid
                ' From here on, the loop follows GetInterSolid: overlap, subtract and record, with
                ' the same skip, error and disposal rules.
                interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid1)  '第一道相交主要是筛选
                If interSolid Is Nothing Then '有交集，不为空返回值，
                    solid1?.Dispose()
                    Continue For
                End If
                Dim diffSolid1 As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid1)
                diffSolid = diffSolid1
                backSolidList.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
            Catch ex As Exception

                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            solid1.Dispose()

        Next
        Return backSolidList
    End Function


    <Reflection.Obfuscation(Exclude:=False)>
    Public Function GetInterSolidYZZ(colInterElem As Collection, ByRef diffSolid As Solid,
                                     ByRef colErrorCpt As Collection,
                                     Optional ByRef isError As Boolean = False) As List(Of SolidInfo)
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
            Return Nothing
        End If
        Dim backSolidList As New List(Of SolidInfo)
        For Each curElem As Element In colInterElem
            ' Only the solid builder differs from GetInterSolid; the claim-then-subtract order,
            ' the error logging and the disposal are the same.
            Dim solid1 As Solid = GetYZZSolid(curElem)
            Try
                Dim interSolid As Solid
                interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid1)  '第一道相交主要是筛选
                If interSolid Is Nothing Then '有交集，不为空返回值，
                    solid1?.Dispose()
                    Continue For
                End If
                Dim diffSolid1 As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid1)
                diffSolid = diffSolid1
                backSolidList.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
            Catch ex As Exception

                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            solid1.Dispose()

        Next
        Return backSolidList
    End Function

    <Reflection.Obfuscation(Exclude:=False)>
    Public Function GetInterSolidYZL(colInterElem As Collection, ByRef diffSolid As Solid,
                                     ByRef colErrorCpt As Collection,
                                     Optional ByRef isError As Boolean = False) As List(Of SolidInfo)
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
            Return Nothing
        End If
        Dim backSolidList As New List(Of SolidInfo)
        For Each curElem As Element In colInterElem
            ' GetYZLSolid supplies the element solid; the rest matches GetInterSolid, so
            ' collection order again decides which element claims shared volume.
            Dim solid1 As Solid = GetYZLSolid(curElem)
            Try
                Dim interSolid As Solid
                interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid1)  '第一道相交主要是筛选
                If interSolid Is Nothing Then '有交集，不为空返回值，
                    solid1?.Dispose()
                    Continue For
                End If
                Dim diffSolid1 As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid1)
                diffSolid = diffSolid1
                backSolidList.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
            Catch ex As Exception

                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            solid1.Dispose()

        Next
        Return backSolidList
    End Function
    <Reflection.Obfuscation(Exclude:=False)>
    Public Function GetInterSolidYZQ(colInterElem As Collection, ByRef diffSolid As Solid,
                                     ByRef colErrorCpt As Collection,
                                     Optional ByRef isError As Boolean = False) As List(Of SolidInfo)
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
            Return Nothing
        End If
        Dim backSolidList As New List(Of SolidInfo)
        For Each curElem As Element In colInterElem
            Dim solid_MQ As Solid = Nothing
            Dim solidOther As Solid = Nothing
            ' GetYZQSolid returns one solid and fills solid_MQ and solidOther through its ByRef
            ' arguments. solid1 and solid_MQ are cut from diffSolid in two passes below, and all
            ' three solids are disposed before the next element.
            Dim solid1 As Solid = GetYZQSolid(curElem, solid_MQ, solidOther)
            Try
                Dim interSolid As Solid
                interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid1)  '第一道相交主要是筛选
                ' With no overlap on the first solid, the element still goes on to the solid_MQ
                ' pass.
                If interSolid IsNot Nothing Then '有交集，不为空返回值，
                    Dim diffSolid1 As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid1)
                    diffSolid = diffSolid1
                    backSolidList.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
                End If
            Catch ex As Exception

                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            ' solid1 is disposed before the second pass, which needs only diffSolid and solid_MQ.
            solid1?.Dispose()

            ' The second pass runs against diffSolid after the first pass's subtraction, so
            ' solid_MQ claims only what solid1 left. It has its own Try, so a failure in the first
            ' pass does not stop it.
            Try
                Dim interSolid As Solid
                interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid_MQ)  '第一道相交主要是筛选
                If interSolid IsNot Nothing Then '有交集，不为空返回值，
                    Dim diffSolid1 As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid_MQ)
                    diffSolid = diffSolid1
                    ' Both passes add entries under the same element id, so one element can
                    ' contribute two SolidInfo items to the result.
                    backSolidList.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
                End If
            Catch ex As Exception

                ' Each failing pass calls CptSubErrorlog for the same element, so one element can
                ' be logged by both passes.
                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            solid_MQ?.Dispose()
            solidOther?.Dispose()
        Next
        Return backSolidList

    End Function

    <Reflection.Obfuscation(Exclude:=False)>
    Public Function GetInterSolidYZB(colInterElem As Collection, ByRef diffSolid As Solid,
                                     ByRef colErrorCpt As Collection,
                                     Optional ByRef isError As Boolean = False) As List(Of SolidInfo)
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
            Return Nothing
        End If
        Dim backSolidList As New List(Of SolidInfo)
        For Each curElem As Element In colInterElem
            ' Only the builder GetYZBSolid differs; the overlap, subtraction, logging and disposal
            ' follow GetInterSolid.
            Dim solid1 As Solid = GetYZBSolid(curElem)
            Try
                Dim interSolid As Solid
                interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid1)  '第一道相交主要是筛选
                If interSolid Is Nothing Then '有交集，不为空返回值，
                    solid1?.Dispose()
                    Continue For
                End If
                Dim diffSolid1 As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid1)
                diffSolid = diffSolid1
                backSolidList.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
            Catch ex As Exception

                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            solid1.Dispose()

        Next
        Return backSolidList
    End Function

    <Reflection.Obfuscation(Exclude:=False)>
    Public Function GetInterSolidYZYTB(colInterElem As Collection, ByRef diffSolid As Solid,
                                       ByRef colErrorCpt As Collection,
                                       Optional ByRef isError As Boolean = False) As List(Of SolidInfo)
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
            Return Nothing
        End If
        Dim backSolidList As New List(Of SolidInfo)
        For Each curElem As Element In colInterElem
            ' This method uses GetYZKTBSolid, the same builder as GetInterSolidYZKTB, so for the
            ' same input both methods give the same list and leave the same remainder.
            Dim solid1 As Solid = GetYZKTBSolid(curElem)
            Try
                Dim interSolid As Solid
                interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid1)  '第一道相交主要是筛选
                If interSolid Is Nothing Then '有交集，不为空返回值，
                    solid1?.Dispose()
                    Continue For
                End If
                Dim diffSolid1 As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid1)
                diffSolid = diffSolid1
                backSolidList.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
            Catch ex As Exception

                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            solid1.Dispose()

        Next
        Return backSolidList
    End Function
    <Reflection.Obfuscation(Exclude:=False)>
    Public Function GetInterSolidYZKTB(colInterElem As Collection, ByRef diffSolid As Solid,
                                       ByRef colErrorCpt As Collection,
                                       Optional ByRef isError As Boolean = False) As List(Of SolidInfo)
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
            Return Nothing
        End If
        Dim backSolidList As New List(Of SolidInfo)
        For Each curElem As Element In colInterElem
            ' The element solid comes from GetYZKTBSolid; the cut-and-record steps match
            ' GetInterSolid.
            Dim solid1 As Solid = GetYZKTBSolid(curElem)
            Try
                Dim interSolid As Solid
                interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid1)  '第一道相交主要是筛选
                If interSolid Is Nothing Then '有交集，不为空返回值，
                    solid1?.Dispose()
                    Continue For
                End If
                Dim diffSolid1 As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid1)
                diffSolid = diffSolid1
                backSolidList.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
            Catch ex As Exception

                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            solid1.Dispose()

        Next
        Return backSolidList
    End Function
    <Reflection.Obfuscation(Exclude:=False)>
    Public Function GetInterSolidMCD(colInterElem As Collection, ByRef diffSolid As Solid,
                                     ByRef colErrorCpt As Collection,
                                     Optional ByRef isError As Boolean = False) As List(Of SolidInfo)
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
            Return Nothing
        End If

        Dim backSolidList As New List(Of SolidInfo)
        For Each curElem As Element In colInterElem
            Dim mcdPoint As XYZ = Nothing
            ' The element solid comes from GetMCDSolid; the overlap, subtraction, logging and
            ' disposal match GetInterSolid.
            Dim solid1 As Solid = GetMCDSolid(curElem, mcdPoint)
            Try
                Dim interSolid As Solid
                interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid1)  '第一道相交主要是筛选
                If interSolid Is Nothing Then '有交集，不为空返回值，
                    solid1?.Dispose()
                    Continue For
                End If
                Dim diffSolid1 As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid1)
                diffSolid = diffSolid1
                backSolidList.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
            Catch ex As Exception

                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            solid1.Dispose()

        Next
        Return backSolidList
    End Function
#End Region

#Region "实体扣减参考面"
    <Reflection.Obfuscation(Exclude:=False)>
    Public Function GetNeedDedctionFace1(pf As PlanarFace, diffDljcSolid As Solid) As Collection
        ' Null input gives an empty Collection rather than Nothing, so callers can loop over the
        ' result directly.
        Dim colLine As New Collection
        If pf Is Nothing OrElse diffDljcSolid Is Nothing Then
            Return colLine
        End If
        ' A planar face has the same normal everywhere, so sampling at UV (0.5, 0.5) stands for
        ' the whole face.
        Dim Normal As XYZ = pf.ComputeNormal(New UV(0.5, 0.5))
        For Each f As Face In diffDljcSolid.Faces
            If TypeOf f Is PlanarFace AndAlso f.Area >= 0.0001 Then '面积要大于0
                Dim fNormal As XYZ = f.ComputeNormal(New UV(0.5, 0.5))


                ' Angles near 0 and near pi are both accepted, so faces pointing the same way as
                ' pf and faces pointing against it both count.
                Dim Angle As Double = Normal.AngleTo(fNormal)
                If Math.Abs(Angle) < PRECISION OrElse Math.Abs(Angle - Math.PI) < PRECISION Then '平行
                    ' Among parallel faces, only those closer than 1 internal unit to pf are kept;
                    ' a parallel face 0.5 away passes, one 1.5 away does not.
                    Dim distance As Double = CalcGeometry3D.CalcFaceToFaceDistance(pf, f)
                    If distance < 1 Then
                        colLine.Add(f)

                    End If
                End If

            End If
        Next
        Return colLine
    End Function


    '计算实体扣减面(按照平面构建距离)
    ''' <summary>
    ''' 计算实体扣减面(按照平面构建距离)
    ''' </summary>
    <Reflection.Obfuscation(Exclude:=False)>
    Public Function GetNeedDedctionFace1(pf As Plane, diffDljcSolid As Solid) As Collection
        Dim colLine As New Collection
        If pf Is Nothing OrElse diffDljcSolid Is Nothing Then
            Return colLine
        End If
        ' The plane's normal is used directly, with the same same-or-opposite parallel test as the
        ' PlanarFace overload.
        Dim Normal As XYZ = pf.Normal
        For Each f As Face In diffDljcSolid.Faces
            If TypeOf f Is PlanarFace AndAlso f.Area >= 0.0001 Then '面积要大于0
                Dim fNormal As XYZ = f.ComputeNormal(New UV(0.5, 0.5))


                Dim Angle As Double = Normal.AngleTo(fNormal)
                If Math.Abs(Angle) < PRECISION OrElse Math.Abs(Angle - Math.PI) < PRECISION Then '平行
                    ' The distance from the plane's origin to the face must be under PRECISION, so
                    ' only faces lying in the plane are kept. A parallel face 0.5 away is accepted
                    ' by the PlanarFace overload but rejected here.
                    Dim distance As Double = CalcGeometry3D.CalcPointToFaceDistance(f, pf.Origin)
                    If distance < PRECISION Then
                        colLine.Add(f)

                    End If
                End If

            End If
        Next
        Return colLine
    End Function

    ''' <summary>
    ''' 实体计算扣减面（依据构建受扣减面投影重叠判断）
    ''' </summary>
    <Reflection.Obfuscation(Exclude:=False)>
    Public Function GetNeedDedctionFace(pf As PlanarFace, diffDljcSolid As Solid) As Collection
        Dim colLine As New Collection
        If pf Is Nothing OrElse diffDljcSolid Is Nothing Then
            Return colLine
        End If
        Dim Normal As XYZ = pf.ComputeNormal(New UV(0.5, 0.5))

        '第一步：判断实体面是否相交+距离小于5；并获取当前的面
        Dim replaceFaceCollection As New Collection
        For Each f As Face In diffDljcSolid.Faces
            If TypeOf f Is PlanarFace AndAlso f.Area >= 0.0001 Then '面积要大于0
                Dim fNormal As XYZ = f.ComputeNormal(New UV(0.5, 0.5))
                Dim Angle As Double = Normal.AngleTo(fNormal)
                If Math.Abs(Angle) < PRECISION OrElse Math.Abs(Angle - Math.PI) < PRECISION Then '平行
                    ' Step one is a loose filter: any parallel face less than 5 units away becomes
                    ' a candidate, and the exact decision is left to the overlap test.
                    Dim distance As Double = CalcGeometry3D.CalcFaceToFaceDistance(pf, f)
                    If distance < 5 Then '距离小于5
                        replaceFaceCollection.Add(f)

                    End If
                End If
            End If
        Next

        '第二步：判断构建受扣减面与替换面是否重叠
        If replaceFaceCollection.Count > 0 Then
            Dim refDir As Line = Nothing
            Dim refY As Line = Nothing
            Dim refPoint As XYZ = Nothing
            Dim refDir1 As XYZ = Nothing
            Dim refY1 As XYZ = Nothing
            Dim layerName1 As String = "1"
            ' The local frame is built once from pf, and its outputs are reused for pf and every
            ' candidate. All outlines therefore share one 2D coordinate system and can be compared
            ' directly.
            CalcGeometry3D.GetRelativeCoordinate(pf, refDir, refY, refPoint, refDir1, refY1, layerName1)
            Dim pfGraphy As CadLib.GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(pf, refDir, refY, refPoint, refDir1, refY1, layerName1)
            ' If pf cannot be flattened, no candidate is tested and the result is empty.
            If pfGraphy IsNot Nothing Then
                For Each replaceFace As Face In replaceFaceCollection
                    Dim replaceFaceGraphy As CadLib.GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(replaceFace, refDir, refY, refPoint, refDir1, refY1, layerName1)
                    ' Candidates that fail to flatten, or flatten to zero area, are dropped before
                    ' the overlap test.
                    If replaceFaceGraphy IsNot Nothing AndAlso replaceFaceGraphy.CalcArea <> 0 Then
                        ' Only candidates whose 2D outline overlaps pf's outline are returned. A
                        ' parallel face 2 units away that sits beside pf rather than over it is
                        ' excluded.
                        If OverlayClass.IsOverGraphy1(pfGraphy, replaceFaceGraphy) Then
                            colLine.Add(replaceFace)

                        End If
                    End If
                Next
            End If

        End If

        Return colLine
    End Function

    <Reflection.Obfuscation(Exclude:=False)>
    Public Function GetNeedDedctionFace1(rf As RuledFace, diffDljcSolid As Solid) As Collection
        Dim colLine As New Collection
        If rf Is Nothing OrElse diffDljcSolid Is Nothing Then
            Return colLine
        End If
        ' The reference normal is taken at UV (0.5, 0.5) of rf.
        Dim Normal As XYZ = rf.ComputeNormal(New UV(0.5, 0.5))
        Dim bounding As BoundingBoxUV = rf.GetBoundingBox
        ' The test point is rf evaluated at the centre of its UV bounding box, which gives a 3D
        ' point on rf.
        Dim rfPt = rf.Evaluate((bounding.Max + bounding.Min) / 2)

        For Each f As Face In diffDljcSolid.Faces
            ' Only ruled faces of the solid with at least 0.0001 area are considered; planar faces
            ' are not compared here.
            If TypeOf f Is RuledFace AndAlso f.Area >= 0.0001 Then '面积要大于0
                ' The sample point is projected onto f, and a projection distance under PRECISION
                ' keeps only faces that pass through rf's sample point.
                Dim ir As IntersectionResult = f.Project(rfPt)
                If ir IsNot Nothing AndAlso ir.Distance < PRECISION Then '距离小于0.001
                    ' f's normal is taken at the projected UV, where f meets the point, and f is
                    ' kept when that normal is parallel or opposite to rf's normal.
                    Dim fNormal As XYZ = f.ComputeNormal(ir.UVPoint)

                    Dim Angle As Double = Normal.AngleTo(fNormal)
                    If Math.Abs(Angle) < PRECISION OrElse Math.Abs(Angle - Math.PI) < PRECISION Then '平行
                        colLine.Add(f)

                    End If
                End If


            End If
        Next
        Return colLine
    End Function

#End Region

End Class
