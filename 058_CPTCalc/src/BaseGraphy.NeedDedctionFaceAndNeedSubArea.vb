' Measures how a face of a Revit element overlaps a cut solid, and how much volume other elements
' take out of a solid. The face-based functions pick an overload from the face's runtime type
' (cylindrical, conical, ruled, planar). Each overload then scans the faces of the cut solid and
' either collects the matching faces or sums their areas, converting square feet to square metres.
' The volume functions boolean-intersect the target solid with each intruding solid, add the
' overlap in cubic millimetres, and replace the ByRef solid with the difference. Later
' subtractions therefore work on the already reduced solid. They also record the ids of elements
' that contributed and report boolean failures through ByRef flags and collections.
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Math
Imports System.Windows.Markup
Imports System.Windows.Media.Animation
Imports Autodesk.Revit.DB
Imports CADLib.DevCoreLib
Imports CADLib.Extension
Imports CadLib
Imports CptLib
Imports CPTCalc.Controls
Imports CPTCalc.CPTCalc
Imports CPTCalc.Extensions
Imports DefaultComponentProperty
Imports GraphicsMathLib
Imports NPOI.POIFS.Crypt.Dsig
Imports NPOI.SS.Formula.Functions
Imports NPOI.SS.Formula.PTG
Imports NPOI.SS.UserModel
Imports RevitAPI
Imports RevitFunction
Imports RevitGeometryLib
Imports RevitLib
Imports ThridComponentLib
Imports ThridComponentLib.Civil3dEquipment
Imports TJGraphicsLibNoWpf
Imports wa

Partial Public Class BaseGraphy

    ''' <summary>
    ''' 获取扣减模型内部侧面（坡面风阀风管等）
    ''' </summary>
    ''' <param name="diffDljcSolid"></param>
    ''' <returns></returns>
    Public Function GetNeedDedctionFace1(rf As CylindricalFace, diffDljcSolid As Solid) As Collection
        ' Always returns a collection, possibly empty, so callers can iterate the result without a
        ' null check.
        Dim sCol As New Collection
        If rf Is Nothing OrElse diffDljcSolid Is Nothing Then Return sCol

        ' Only cylindrical faces larger than 0.0001 square feet are tested, so sliver faces left
        ' by the boolean are ignored. A face qualifies as soon as one end of one of its edges
        ' projects onto rf within 0.0001.
        For Each fid As Face In diffDljcSolid.Faces
            If TypeOf fid Is CylindricalFace AndAlso fid.Area >= 0.0001 Then
                Dim ccArr = CalcGeometry3D.GetFaceEdgesToCurveArray(CType(fid, CylindricalFace))
                For Each lx As Curve In ccArr
                    Dim lId = lx.GetEndPoint(0)
                    Dim ir = rf.Project(lId)
                    If ir IsNot Nothing Then
                        If ir.Distance < 0.0001 Then
                            sCol.Add(fid)
                            ' Jumping to the next face stops the edge scan once the face is added,
                            ' so a face with several touching edges is still collected only once.
                            GoTo nextfid
                        End If
                    End If
                    Dim lId1 = lx.GetEndPoint(1)
                    Dim ir1 = rf.Project(lId1)
                    If ir1 IsNot Nothing Then
                        If ir1.Distance < 0.0001 Then
                            sCol.Add(fid)
                            GoTo nextfid
                        End If
                    End If
                Next

            End If
nextfid:
        Next

        Return sCol
    End Function

    ''' <summary>
    ''' 获取扣减模型内部侧面（坡面风阀风管等）
    ''' </summary>
    ''' <param name="diffDljcSolid"></param>
    ''' <returns></returns>
    Public Function GetNeedDedctionFace1(f As Face, diffDljcSolid As Solid) As Collection
        ' Dispatches on the concrete face type to the matching overload; a face of any other type
        ' yields an empty collection.
        If f Is Nothing OrElse diffDljcSolid Is Nothing Then Return New Collection
        If TypeOf f Is PlanarFace Then
            Return GetNeedDedctionFace1(CType(f, PlanarFace), diffDljcSolid)
        ElseIf TypeOf f Is RuledFace Then
            Return GetNeedDedctionFace1(CType(f, RuledFace), diffDljcSolid)
        ElseIf TypeOf f Is CylindricalFace Then
            Return GetNeedDedctionFace1(CType(f, CylindricalFace), diffDljcSolid)
        Else
            Return New Collection
        End If
    End Function


    ''' <summary>
    ''' 获取扣减模型内部侧面（坡面风阀风管等）
    ''' </summary>
    ''' <param name="diffDljcSolid"></param>
    ''' <returns></returns>
    Public Function GetNeedDedctionFace(f As Face, diffDljcSolid As Solid) As Collection
        ' Unlike GetNeedDedctionFace1, a planar face is routed to the planar GetNeedDedctionFace
        ' overload, while ruled and cylindrical faces share the GetNeedDedctionFace1 overloads.
        If f Is Nothing OrElse diffDljcSolid Is Nothing Then Return New Collection

        If TypeOf f Is PlanarFace Then
            Return GetNeedDedctionFace(CType(f, PlanarFace), diffDljcSolid)
        ElseIf TypeOf f Is RuledFace Then
            Return GetNeedDedctionFace1(CType(f, RuledFace), diffDljcSolid)
        ElseIf TypeOf f Is CylindricalFace Then
            Return GetNeedDedctionFace1(CType(f, CylindricalFace), diffDljcSolid)
        Else
            Return New Collection
        End If
    End Function

    ''' <summary>
    ''' 获取单个需相交面面积r1
    ''' </summary>
    ''' <param name="face"></param>
    ''' <param name="diffSolid"></param>
    ''' <returns>平方米</returns>
    Public Function GetNeedSubArea(face As Face, diffSolid As Solid, Optional isRing As Boolean = True) As Double
        ' Dispatches on the face type. Only the cylindrical overload receives isRing. For an
        ' unlisted face type, no branch returns, so the function ends with the Double default of
        ' 0.
        If face Is Nothing OrElse diffSolid Is Nothing Then Return 0.0
        If TypeOf face Is CylindricalFace Then
            Return GetNeedSubArea(CType(face, CylindricalFace), diffSolid, isRing)
        ElseIf TypeOf face Is ConicalFace Then
            Return GetNeedSubArea(CType(face, ConicalFace), diffSolid)
        ElseIf TypeOf face Is RuledFace Then
            Return GetNeedSubArea(CType(face, RuledFace), diffSolid)
        ElseIf TypeOf face Is PlanarFace Then
            Return GetNeedSubArea(CType(face, PlanarFace), diffSolid)
        End If
    End Function


    ''' <summary>
    ''' 获取单个需相交面面积r1
    ''' </summary>
    ''' <param name="face"></param>
    ''' <param name="colSolid"></param>
    ''' <returns>平方米</returns>
    Public Function GetNeedSubArea(face As Face, colSolid As List(Of SolidInfo), Optional isRing As Boolean = True) As Double
        ' Sums the overlap area of one face against several solids. Each SolidInfo is measured
        ' separately, so an area shared by two solids is counted twice.
        If face Is Nothing OrElse colSolid Is Nothing OrElse colSolid.Count = 0 Then Return 0.0
        Dim area As Double = 0
        For Each it As SolidInfo In colSolid
            If TypeOf face Is CylindricalFace Then
                area += GetNeedSubArea(CType(face, CylindricalFace), it.solid, isRing)
            ElseIf TypeOf face Is ConicalFace Then
                area += GetNeedSubArea(CType(face, ConicalFace), it.solid)
            ElseIf TypeOf face Is RuledFace Then
                area += GetNeedSubArea(CType(face, RuledFace), it.solid)
            ElseIf TypeOf face Is PlanarFace Then
                area += GetNeedSubArea(CType(face, PlanarFace), it.solid)
            End If
        Next
        Return area
    End Function

    ''' <summary>
    ''' 获取单个需相交面面积 - 圆柱面 v1
    ''' </summary>
    ''' <param name="face"></param>
    ''' <param name="diffSolid"></param>
    ''' <returns>平方米</returns>
    Public Function GetNeedSubArea(face As CylindricalFace, diffSolid As Solid, isRing As Boolean) As Double
        If face Is Nothing OrElse diffSolid Is Nothing Then Return 0.0
        Dim area As Double = 0.0
        For Each f As Face In diffSolid.Faces
            If TypeOf f Is CylindricalFace Then
                Dim cylfid As CylindricalFace = f
                ' Treats the two cylinders as coaxial when their axes are parallel (cross product
                ' near zero) and the vector between their origins also lies along the axis. Only
                ' faces on the same cylinder as face are considered.
                If face.Axis.CrossProduct(cylfid.Axis).GetLength() <= 0.0001 AndAlso face.Axis.CrossProduct(face.Origin - cylfid.Origin).GetLength() <= 0.0001 Then
                    Dim runDirectCurveArr = CalcGeometry3D.GetFaceEdgesToCurveArray(cylfid)
                    ' The candidate's area is added first and taken back below if any of its edges
                    ' leaves face. The net effect is that a coaxial face counts only when all of
                    ' its edges lie on face.
                    area += cylfid.Area

                    For Each cur As Curve In runDirectCurveArr
                        Dim isOutSide As Boolean = False
                        Dim p1 = cur.GetEndPoint(0)
                        Dim intR = face.Project(p1)
                        ' An edge is off the face when its start point, end point or parameter
                        ' midpoint (normalized 0.5) fails to project or projects farther than
                        ' 0.0001. For example, an edge whose two ends touch face but whose
                        ' midpoint bulges away still rejects the whole candidate.
                        If intR Is Nothing OrElse intR.Distance > 0.0001 Then
                            isOutSide = True
                        End If
                        p1 = cur.GetEndPoint(1)
                        intR = face.Project(p1)
                        If intR Is Nothing OrElse intR.Distance > 0.0001 Then
                            isOutSide = True
                        End If
                        Dim pm = cur.Evaluate(0.5, True)
                        intR = face.Project(pm)
                        If intR Is Nothing OrElse intR.Distance > 0.0001 Then
                            isOutSide = True
                        End If
                        If isOutSide Then
                            area -= cylfid.Area
                            ' One off-face edge is enough, so the scan stops to avoid subtracting
                            ' the same area twice.
                            Exit For
                        End If
                    Next

                End If
            End If
        Next
        ' Revit areas are in square feet; multiplying by 0.3048 squared gives square metres (for
        ' example, 10 ft² becomes about 0.929 m²).
        Return area * 0.3048 * 0.3048
    End Function

    ''' <summary>
    ''' 获取单个需相交面面积 - 圆锥面 v1
    ''' </summary>
    ''' <param name="face"></param>
    ''' <param name="diffSolid"></param>
    ''' <returns>平方米</returns>
    Public Function GetNeedSubArea(face As ConicalFace, diffSolid As Solid) As Double
        If face Is Nothing OrElse diffSolid Is Nothing Then Return 0.0
        Dim area As Double = 0.0
        ' Same add-then-retract test as the cylinder overload, but with no axis check: every
        ' conical face of diffSolid is tested edge by edge against face.
        For Each f As Face In diffSolid.Faces
            If TypeOf f Is ConicalFace Then
                Dim vf As ConicalFace = CType(f, ConicalFace)
                Dim pCurvArr = CalcGeometry3D.GetFaceEdgesToCurveArray(vf)
                area += vf.Area
                For Each cur As Curve In pCurvArr
                    Dim isOutSide As Boolean = False
                    Dim p1 = cur.GetEndPoint(0)
                    Dim intR = face.Project(p1)
                    If intR Is Nothing OrElse intR.Distance > 0.0001 Then
                        isOutSide = True
                    End If
                    p1 = cur.GetEndPoint(1)
                    intR = face.Project(p1)
                    If intR Is Nothing OrElse intR.Distance > 0.0001 Then
                        isOutSide = True
                    End If
                    Dim pm = cur.Evaluate(0.5, True)
                    intR = face.Project(pm)
                    If intR Is Nothing OrElse intR.Distance > 0.0001 Then
                        isOutSide = True
                    End If
                    If isOutSide Then
                        area -= vf.Area
                        Exit For
                    End If

                Next


            End If
        Next
        ' Square feet to square metres, as in the other area overloads.
        Return area * 0.3048 * 0.3048
    End Function

    ''' <summary>
    ''' 获取单个需相交面面积 - 直纹面 v1
    ''' </summary>
    ''' <param name="face"></param>
    ''' <param name="diffSolid"></param>
    ''' <returns>平方米</returns>
    Public Function GetNeedSubArea(face As RuledFace, diffSolid As Solid) As Double
        If face Is Nothing OrElse diffSolid Is Nothing Then Return 0.0
        Dim area As Double = 0.0
        For Each f As Face In diffSolid.Faces
            If TypeOf f Is RuledFace Then
                Dim vf As RuledFace = CType(f, RuledFace)
                ' The midpoint of the candidate face's UV bounding box is evaluated on face
                ' itself. It is then projected back onto the candidate to check that the two
                ' surfaces meet there.
                Dim bb = vf.GetBoundingBox
                Dim pointcenter = face.Evaluate((bb.Max + bb.Min) / 2)
                Dim pr = vf.Project(pointcenter)
                If pr IsNot Nothing AndAlso pr.Distance < PRECISION Then
                    Dim nInter = vf.ComputeNormal(pr.UVPoint)
                    Dim nOur = face.ComputeNormal((bb.Max + bb.Min) / 2)
                    Dim ag = nOur.AngleTo(nInter)
                    ' The candidate counts only when the normals are parallel or opposite within
                    ' PRECISION, so a ruled face crossing face at an angle adds nothing. A
                    ' matching face contributes its whole area, not just the overlapping part.
                    If Abs(ag) < PRECISION OrElse Abs(ag - PI) < PRECISION Then
                        area += vf.Area
                    End If
                End If

            End If
        Next
        Return area * 0.3048 * 0.3048
    End Function

    ''' <summary>
    ''' 获取单个需相交面面积 - 平面面 v0
    ''' </summary>
    ''' <param name="face"></param>
    ''' <param name="diffSolid"></param>
    ''' <returns>平方米</returns>
    Public Function GetNeedSubArea(face As PlanarFace, diffSolid As Solid) As Double

        If face Is Nothing OrElse diffSolid Is Nothing Then Return 0.0
        Dim area As Double = 0.0
        Dim g2D As GraphicsBlock = Nothing

        Dim l0 As Line = Nothing
        Dim l1 As Line = Nothing
        Dim p0 As XYZ = Nothing
        Dim p1 As XYZ = Nothing
        Dim p2 As XYZ = Nothing
        Dim flag As String = "0"

        '根据选中面的不同，建立不同的相交面坐标系，投影g2D 四边形
        CalcGeometry3D.GetRelativeCoordinate(face, l0, l1, p0, p1, p2, flag)
        g2D = CalcGeometry3D.Transform3DTo2DGraphy(face, l0, l1, p0, p1, p2, flag)

        For Each f As Face In diffSolid.Faces
            If TypeOf f Is PlanarFace Then
                Dim vf As PlanarFace = CType(f, PlanarFace)
                Dim bb = vf.GetBoundingBox
                ' A candidate whose plane lies farther than 0.0001 from the sampled point on face
                ' is skipped. This keeps only faces coplanar with face.
                Dim tt = CalcGeometry3D.GetPointToPlanarFace(face.Evaluate((bb.Max + bb.Min) / 2), vf)
                If tt > 0.0001 Then
                    GoTo NextNo
                End If
                ' A planar face has a constant normal, so sampling both normals at UV (0.5, 0.5)
                ' is enough to compare their directions.
                Dim n1 = vf.ComputeNormal(New UV(0.5, 0.5))
                Dim n0 = face.ComputeNormal(New UV(0.5, 0.5))
                Dim gg As Double = n0.AngleTo(n1)
                If Abs(gg) < PRECISION OrElse Abs(gg - PI) < PRECISION Then

                    Dim vfg2D As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(vf, l0, l1, p0, p1, p2, flag)

                    ' If the 2D outlines overlap at all, the full area of the candidate face is
                    ' added rather than the area of the overlap.
                    If OverlayClass.IsOverGraphy1(g2D, vfg2D) Then
                        area += vf.Area
                    End If
                End If
NextNo:
            End If
        Next
        Return area * 0.3048 * 0.3048
    End Function

    ''' <summary>
    ''' 获取单个需相交面面积 - 平面面 v1
    ''' </summary>
    ''' <param name="face"></param>
    ''' <param name="diffSolid"></param>
    ''' <returns>平方米</returns>
    Public Function GetNeedSubArea1(face As PlanarFace, diffSolid As Solid) As Double
        If face Is Nothing OrElse diffSolid Is Nothing Then Return 0.0
        Dim area As Double = 0.0
        Dim g2D As GraphicsBlock = Nothing
        Dim l0 As Line = Nothing
        Dim l1 As Line = Nothing
        Dim p0 As XYZ = Nothing
        Dim p1 As XYZ = Nothing
        Dim p2 As XYZ = Nothing
        Dim flag As String = "0"
        ' Samples face at UV (0.5, 0.5) and uses that point to test each candidate plane for
        ' coplanarity.
        Dim pM As XYZ = face.Evaluate(New UV(0.5, 0.5))
        CalcGeometry3D.GetRelativeCoordinate(face, l0, l1, p0, p1, p2, flag)
        g2D = CalcGeometry3D.Transform3DTo2DGraphy(face, l0, l1, p0, p1, p2, flag)
        For Each f As Face In diffSolid.Faces
            ' The bounding box belongs to face, not to the candidate, so both normals are
            ' evaluated at face's UV centre.
            Dim bb = face.GetBoundingBox
            If TypeOf f Is PlanarFace Then
                Dim v = CalcGeometry3D.GetPointToPlanarFace(pM, CType(f, PlanarFace))
                If v < 0.0001 Then
                    Dim n1 = f.ComputeNormal((bb.Max + bb.Min) / 2)
                    Dim n0 = face.ComputeNormal((bb.Max + bb.Min) / 2)
                    Dim gg = n0.AngleTo(n1)
                    If Abs(gg) < PRECISION OrElse Abs(gg - PI) < PRECISION Then
                        Dim vfg2D As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(CType(f, Face), l0, l1, p0, p1, p2, flag)
                        Dim inters As GraphicsBlock() = Nothing
                        ' Unlike the v0 overload, this clips the two 2D outlines and sums the
                        ' areas of the resulting intersection blocks. Only the truly overlapping
                        ' part of each coplanar candidate is counted.
                        OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, g2D, vfg2D, inters)
                        If inters IsNot Nothing Then
                            area += inters.Sum(Function(g) CadLib.PubModule.CadObj.GraphicsBlockArea(g))
                        End If
                    End If
                End If
            End If
        Next
        ' Divides the summed 2D area by 1,000,000 instead of applying the feet conversion used by
        ' the other overloads.
        Return area / 1000 / 1000
    End Function


    ''' <summary>
    ''' 获取所选容器之间的相交体积
    ''' </summary>
    ''' <param name="colInterElem">相交图元集合</param>
    ''' <param name="diffSolid">被相交图元实体</param>
    ''' <param name="colErrorCpt">计算错误构件</param>
    Public Function GetIntersectVolume(colInterElem As Collection, ByRef diffSolid As Solid, ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection, Optional ByRef isError As Boolean = False) As Double
        ' Elements are processed in collection order. Each overlap is removed from diffSolid
        ' before the next element is tested, so a region shared by two elements is counted only
        ' for the first one.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0.0
        Dim Volume As Double = 0.0
        For Each elem As Element In colInterElem
            Try
                ' All solids of the element at fine detail are merged into one solid before the
                ' boolean with diffSolid.
                Dim interSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
                Dim interDljcSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, interSolid)

                If interDljcSolid Is Nothing Then
                    Continue For
                Else
                    ' The difference is computed before Volume and diffSolid change. If it throws,
                    ' the element contributes no volume and diffSolid keeps its previous shape.
                    Dim diffDljcSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, interSolid)
                    ' Cubic feet times 304.8 cubed gives cubic millimetres; for example, 1 ft³ is
                    ' about 28,316,847 mm³.
                    Volume += interDljcSolid.Volume * 304.8 * 304.8 * 304.8
                    diffSolid = diffDljcSolid
                    ' A Nothing col3DCheckId disables id recording. Otherwise each contributing
                    ' element id is added once, keyed by its string form.
                    If col3DCheckId Is Nothing OrElse col3DCheckId.Contains(elem.Id.IntegerValue) Then
                        Continue For
                    Else
                        col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString(), Nothing, Nothing)
                    End If
                End If
            Catch ex As Exception
                '如果某个构件求相交体积抛出异常，将该构件加入到错误构件列表
                CalcLogClass.CptSubErrorlog(elem, colErrorCpt)
                isError = True
            End Try
        Next
        Return Volume

    End Function

    ''' <summary>
    ''' 获取所选容器之间的相交体积
    ''' </summary>
    ''' <param name="colInterElem">相交图元集合</param>
    ''' <param name="diffSolid">被相交图元实体</param>
    ''' <param name="colErrorCpt">计算错误构件</param>
    Public Function GetIntersectVolume1(colInterElem As Collection, ByRef diffSolid As Solid, ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection, Optional ByRef isError As Boolean = False) As Double
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0.0
        Dim Volume As Double = 0.0
        Dim dztSolid As Solid = Nothing
        ' The first pass only selects elements whose solids touch diffSolid and merges them into
        ' one combined solid. Here col3DCheckId must not be Nothing, because it is used without a
        ' check.
        For Each elem As Element In colInterElem
            Dim interSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
            Dim interDljcSolid As Solid = Intersect.GetIntersectSolid(diffSolid, interSolid)
            If interDljcSolid IsNot Nothing Then
                If Not col3DCheckId.Contains(elem.Id.IntegerValue.ToString()) Then
                    col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString(), Nothing, Nothing)
                End If
                If dztSolid Is Nothing Then
                    dztSolid = interSolid
                Else
                    dztSolid = Intersect.GetUnionSolid(dztSolid, interSolid)
                    ' After merging, the element's own solid is disposed because only the combined
                    ' union is used afterwards.
                    interSolid.Dispose()
                End If

            End If
        Next
        Try
            ' A single intersection and difference against the merged solid replaces the
            ' per-element booleans of GetIntersectVolume, so overlapping intruders are counted
            ' once by construction.
            Dim interDljcSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, dztSolid)
            If interDljcSolid Is Nothing Then
                Return 0
            Else
                Dim diffDljcSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, dztSolid)
                Volume += interDljcSolid.Volume * 304.8 * 304.8 * 304.8
                diffSolid = diffDljcSolid
            End If
        Catch ex As Exception
            ' A failure here is logged against the current element held by the class instead of an
            ' intruding element, and no id is added to colErrorCpt.
            CalcLogClass.SolidBoolErrorLog(Me.curEle)
            isError = True
        End Try
        Return Volume

    End Function


    ''' <summary>
    ''' 获取单个图元模型间相交体积 v1
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="diffSolid"></param>
    ''' <returns>立方厘米</returns>
    Public Function GetIntersectVolume(elem As Element, ByRef diffSolid As Solid, ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection, Optional ByRef isError As Boolean = False) As Double

        If elem Is Nothing OrElse diffSolid Is Nothing Then Return 0.0
        Dim Volume As Double = 0.0
        Try
            Dim interSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
            ' Same sequence as one iteration of the collection overload: no overlap returns 0 and
            ' leaves diffSolid unchanged.
            Dim interDljcSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, interSolid)
            If interDljcSolid Is Nothing Then
                Return Volume
            End If

            Dim diffDljcSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, interSolid)
            Volume += interDljcSolid.Volume * 304.8 * 304.8 * 304.8
            ' The caller's solid is replaced by the remainder, so repeated calls with different
            ' elements keep carving the same solid.
            diffSolid = diffDljcSolid
            If col3DCheckId Is Nothing OrElse col3DCheckId.Contains(elem.Id.IntegerValue) Then
                Return Volume
            End If
            col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString(), Nothing, Nothing)
        Catch ex As Exception
            CalcLogClass.CptSubErrorlog(elem, colErrorCpt)
            isError = True
        End Try
        Return Volume

    End Function


    ''' <summary>
    ''' 获取单个图元模型间相交体积 v1
    ''' </summary>
    ''' <param name="colInterElem">相交图元腔体（矩形，圆形，坡顶风管类）</param>
    ''' <param name="diffSolid">被相交实体</param>
    ''' <returns>立方厘米</returns>
    Public Function GetIntersectVolume(colInterElem As List(Of PoleInfo), ByRef diffSolid As Solid, ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection, Optional ByRef isError As Boolean = False) As Double

        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0.0
        Dim Volume As Double = 0.0

        For Each pinfo As PoleInfo In colInterElem
            Try
                ' Uses the precomputed solid carried by the PoleInfo instead of reading geometry
                ' from an element.
                Dim interSolid = pinfo.solid

                Dim interDljcSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, interSolid)

                If interDljcSolid Is Nothing Then
                    Continue For
                Else

                    Dim diffDljcSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, interSolid)
                    Volume += interDljcSolid.Volume * 304.8 * 304.8 * 304.8
                    diffSolid = diffDljcSolid
                    If col3DCheckId Is Nothing OrElse col3DCheckId.Contains(pinfo.id) Then
                        Continue For
                    Else
                        col3DCheckId.Add(pinfo.id, pinfo.id.ToString, Nothing, Nothing)
                    End If
                End If
            Catch ex As Exception
                ' Failed ids are recorded only when neither single-component nor partial-component
                ' calculation is active, and each id at most once.
                If Not PubModule.IsSingleComponentCalc AndAlso Not PubModule.IsSomeComponentCalc AndAlso colErrorCpt IsNot Nothing AndAlso Not colErrorCpt.Contains(pinfo.id) Then
                    colErrorCpt.Add(pinfo.id, pinfo.id)
                End If
                isError = True
            End Try
        Next
        Return Volume

    End Function

End Class
