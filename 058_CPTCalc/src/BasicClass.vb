' Builds Revit solids for elements and for floor, ceiling and roof openings, and measures in cubic
' millimetres how much of one element's solid overlaps intersecting elements grouped by category.
' The public GetTFCrossVolume projects the solid's bottom face into a 2D graphic once. For each
' category its TFDeductionSetting enables, it passes that graphic and the solid to the private
' overload, which filters candidates in 2D, then intersects and subtracts them in 3D. The solid is
' passed ByRef through every category call, so it shrinks as it goes and an overlap is counted
' only under the first category that removes it. Revit gives lengths in feet, and every result
' here is scaled by 304.8 to millimetres. The Overridable subs have empty bodies here and do
' nothing unless a derived class overrides them.
Imports Autodesk.Revit.DB

Partial Public Class BasicClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Protected element collections for derived classes. Each starts as Nothing, so reading Count
    ''' on one that was never assigned throws a NullReferenceException.
    ''' </summary>
    Protected colZJ As Collection = Nothing
    Protected colMtj As Collection = Nothing
    Protected colSlabEdge As Collection = Nothing
    Protected colSlabEdge1 As Collection = Nothing
    Protected colSlabEdge2 As Collection = Nothing
    Protected colJCL As Collection = Nothing
    Protected colGirder As Collection = Nothing
    Protected colLL As Collection = Nothing
    Protected colDLJC As Collection = Nothing
    Protected colZD As Collection = Nothing
    Protected colPole As Collection = Nothing
    Protected colKJZ As Collection = Nothing
    Protected colQZ As Collection = Nothing
    Protected colJSJ As Collection = Nothing
    Protected colHJD As Collection = Nothing
    Protected colTXJC As Collection = Nothing
    Protected colJCLDc As Collection = Nothing
    Protected colDc1 As Collection = Nothing
    Protected colDc2 As Collection = Nothing
    Protected colZM1 As Collection = Nothing
    Protected colZM2 As Collection = Nothing
    Protected colDG As Collection = Nothing
    Protected colTQ As Collection = Nothing

    '贯通构件相交
    Protected gs As Collection = Nothing
    Protected colXJB As Collection = Nothing
    Protected colTf As Collection = Nothing

    Protected colJKKW As Collection = Nothing

    Protected IsVarySlopTF As Boolean

    ''' <summary>
    ''' Empty here, so calling it leaves colInterTf as passed. Its TFIntersectCategory carries the
    ''' per-category collections that GetTFCrossVolume reads.
    ''' </summary>
    Public Overridable Sub GetIntersectTF(tfElem As Autodesk.Revit.DB.Element,
                                 ByRef colInterTf As TFIntersectCategory)

    End Sub

    Public Overridable Sub GetIntersectDc(colCurDcElem As Collection, ByRef colInterDc As Collection)

    End Sub


    Public Overridable Sub GetIntersectZm(curHost As Autodesk.Revit.DB.Element, ByVal colZM As Collection, ByRef colInterZm As Collection)

    End Sub


    ''' <summary>
    ''' Empty in this class, so countItem comes back in the order it was passed.
    ''' </summary>
    Public Overridable Sub OrderCountItem(ByRef countItem As Collection)

    End Sub


    ''' <summary>
    ''' Empty here, so the ByRef setting is returned unchanged unless a derived class overrides
    ''' this.
    ''' </summary>
    Public Overridable Sub SetTFDeduction(ByRef tfhttDed As TFDeductionSetting)

    End Sub


    Public Overridable Sub SetHTTDeduction(ByRef tfhttDed As HTTDeductionSetting)

    End Sub

    ''' <summary>
    ''' Merges the bounding boxes of the elements in colCrossZM into one axis-aligned box by taking
    ''' the per-axis minimum and maximum corners. An empty or Nothing collection leaves box exactly
    ''' as the caller passed it. If no element yields a box, the result keeps Max at Double.MinValue
    ''' and Min at Double.MaxValue. Example: boxes (0,0,0)-(1,1,1) and (2,-1,0)-(3,0,4) give
    ''' (0,-1,0)-(3,1,4).
    ''' </summary>
    Public Sub GetZMArrayBoundingBox(ByVal doc As Document, ByVal colCrossZM As Collection, ByVal v As View3D, ByRef box As BoundingBoxXYZ)
        ' Count is coerced to Boolean, so any nonzero count passes.
        If colCrossZM IsNot Nothing AndAlso colCrossZM.Count Then
            box = New BoundingBoxXYZ
            Dim MaxX As Double = Double.MinValue, MaxY As Double = Double.MinValue, Maxz As Double = Double.MinValue, MinX As Double = Double.MaxValue, MinY As Double = Double.MaxValue, MinZ As Double = Double.MaxValue
            For Each elem As Autodesk.Revit.DB.Element In colCrossZM
                Dim elemBox As BoundingBoxXYZ = Nothing
                ' With a view, each box is measured in that view. Without one, the element's owner
                ' view is looked up; for a model element that id is invalid, so GetElement returns
                ' Nothing and BoundingBox gives the model extents.
                If v IsNot Nothing Then
                    elemBox = elem.BoundingBox(v)
                Else
                    elemBox = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))
                End If
                If elemBox IsNot Nothing Then
                    MaxX = Math.Max(MaxX, elemBox.Max.X)
                    MaxY = Math.Max(MaxY, elemBox.Max.Y)
                    MinX = Math.Min(MinX, elemBox.Min.X)
                    MinY = Math.Min(MinY, elemBox.Min.Y)

                    Maxz = Math.Max(Maxz, elemBox.Max.Z)
                    MinZ = Math.Min(MinZ, elemBox.Min.Z)
                End If
            Next
            box.Max = New XYZ(MaxX, MaxY, Maxz)
            box.Min = New XYZ(MinX, MinY, MinZ)
        End If

    End Sub
    ''' <summary>
    ''' 建立贯通构件实体
    ''' </summary>
    ''' <param name="tfElem">贯通构件</param>
    ''' <returns></returns>
    Public Function CreateTFSolid(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal tfElem As Element) As Autodesk.Revit.DB.Solid
        ' Builds one solid for the element from its fine-detail geometry, merged by
        ' Intersect.GetUnionSolid. Returns Nothing for a Nothing element, when no solids are
        ' found, or when the union fails.
        If tfElem Is Nothing Then Return Nothing
        Dim solids As Solid() = CalcGeometry3D.GetSolids(tfElem, False, ViewDetailLevel.Fine)
        If solids Is Nothing OrElse solids.Length = 0 Then Return Nothing
        Dim checkVolume As Boolean = True '实体是否有
        For Each curSolid As Solid In solids
            ' A solid whose volume is negative beyond PRECISION is treated as inside-out. Finding
            ' one discards all fetched solids and rebuilds the element's geometry with
            ' CalcGeometry3D.CreateGeometries. Example: volumes 2.0 and -0.5 trigger the rebuild,
            ' while a tiny negative volume within PRECISION does not.
            If Math.Abs(curSolid.Volume) > PRECISION AndAlso curSolid.Volume < 0.0 Then
                checkVolume = False
                Exit For
            End If
        Next
        Dim UnionSolid As Solid = Nothing
        If checkVolume Then
            UnionSolid = Intersect.GetUnionSolid(solids)
        Else
            Dim crtSolid As Solid() = CalcGeometry3D.CreateGeometries(doc, app, tfElem)
            If crtSolid IsNot Nothing AndAlso crtSolid.Length > 0 Then
                UnionSolid = Intersect.GetUnionSolid(crtSolid)
            End If
        End If
        Return UnionSolid
    End Function
    ''' <summary>
    ''' 创建洞口构件实体
    ''' </summary>
    ''' <param name="dc"></param>
    ''' <param name="tfHeight"></param>
    ''' <returns></returns>
    Public Function CreateQDhttTFSolid(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal dc As Element, ByVal tfHeight As Double) As Autodesk.Revit.DB.Solid
        ' Extrudes the element's bottom outline straight up by tfHeight millimetres. A zero height
        ' or a Nothing element returns Nothing at once.
        If tfHeight = 0 OrElse dc Is Nothing Then Return Nothing
        Dim clList As List(Of CurveLoop) = Nothing
        If TypeOf dc Is Floor Then
            Dim bottomFace As Face = CalcGeometry3D.GetHostObjectBottomFace(dc)
            If bottomFace Is Nothing Then Return Nothing
            ' For a floor, the bottom face is used only if its normal points straight down, within
            ' 0.00001 radians of -Z; a sloped floor returns Nothing.
            If Math.Abs(bottomFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(-XYZ.BasisZ)) > 0.00001 Then
                Return Nothing
            End If

            clList = bottomFace.GetEdgesAsCurveLoops()
            If clList IsNot Nothing AndAlso clList.Count > 0 Then
                ' Only the first loop is kept, so any further loops of the face, such as openings,
                ' are not extruded.
                Dim plist As CurveLoop = clList.Item(0)

                clList = New List(Of CurveLoop)
                Dim cl As New CurveLoop
                ' The loop is rebuilt curve by curve. An arc is recreated through its two ends and
                ' its point at normalized parameter 0.5, a line is recreated from its ends, and
                ' any other curve type is dropped from the loop.
                For Each lps In plist
                    Dim x0 As Double = lps.GetEndPoint(0).X
                    Dim y0 As Double = lps.GetEndPoint(0).Y
                    Dim z0 As Double = lps.GetEndPoint(0).Z
                    Dim x1 As Double = lps.GetEndPoint(1).X
                    Dim y1 As Double = lps.GetEndPoint(1).Y
                    Dim z1 As Double = lps.GetEndPoint(1).Z

                    Dim midx As Double = lps.Evaluate(0.5, True).X
                    Dim midy As Double = lps.Evaluate(0.5, True).Y
                    Dim midz As Double = lps.Evaluate(0.5, True).Z

                    If TypeOf lps Is Autodesk.Revit.DB.Arc Then
                        Dim p0 As New XYZ(x0, y0, z0)
                        Dim p1 As New XYZ(x1, y1, z1)
                        Dim mid As New XYZ(midx, midy, midz)
                        Dim curArc As Curve = Arc.Create(p0, p1, mid)

                        cl.Append(curArc)
                    ElseIf TypeOf lps Is Autodesk.Revit.DB.Line Then
                        Dim curLine As Curve = Line.CreateBound(New XYZ(x0, y0, z0), New XYZ(x1, y1, z1))
                        cl.Append(curLine)
                    End If
                Next

                clList.Add(cl)
            End If
        Else
            ' Other element types take their loops from CalcGeometry3D.GetBottomFace, with every
            ' loop kept.
            clList = CalcGeometry3D.GetBottomFace(dc, True).GetEdgesAsCurveLoops()
        End If

        Dim resultSolid As Solid = Nothing

        Try
            ' tfHeight is divided by 304.8 to turn millimetres into Revit feet, so 3000 mm gives
            ' an extrusion of about 9.843 ft. Any exception from the extrusion is swallowed and
            ' leaves the result Nothing.
            resultSolid = GeometryCreationUtilities.CreateExtrusionGeometry(clList, XYZ.BasisZ, tfHeight / 304.8)
        Catch ex As Exception
        End Try

        Return resultSolid
    End Function

    ''' <summary>
    ''' Sums the bottom-face areas of the elements in square millimetres; an empty collection gives
    ''' 0.
    ''' </summary>
    Public Function GetDcArea(colCurElem As Collection) As Double
        Dim dcArea As Double = 0.0
        For Each curElem As Element In colCurElem
            Dim bottemFace As Face = CalcGeometry3D.GetHostObjectBottomFace(curElem)
            ' Area comes in square feet. Multiplying by 304.8 twice (92903.04) gives square
            ' millimetres, so 2 sq ft becomes 185806.08.
            dcArea += bottemFace.Area * 304.8 * 304.8
        Next
        Return dcArea
    End Function

    ''' <summary>
    ''' Counts every ordered pair of items, so the result is the square of the list length, boxed as
    ''' Object. A 3-item list gives 9 and an empty list gives 0.
    ''' </summary>
    Public Function fun(N As List(Of Integer)) As Object
        Dim count As Integer = 0
        For Each outerItem As Integer In N
            For Each innerItem As Integer In N
                count += 1
            Next
        Next
        Return count
    End Function

    ''' <summary>
    ''' 创建洞口实体(用于相交判断)
    ''' </summary>
    ''' <param name="dc">洞口</param>
    ''' <param name="ply">扏量</param>
    ''' <returns></returns>
    Public Function CreateDCSolid(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal dc As Element, ByVal ply As Integer) As Autodesk.Revit.DB.Solid
        ' The element's own fine-detail solids, merged, are returned when available. A solid is
        ' built from the top face only when that merge yields Nothing.
        Dim dcSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(dc, False, ViewDetailLevel.Fine))
        If dcSolid IsNot Nothing Then Return dcSolid

        Dim topFace As Autodesk.Revit.DB.Face
        If TypeOf dc Is Autodesk.Revit.DB.Floor OrElse TypeOf dc Is Ceiling OrElse TypeOf dc Is Autodesk.Revit.DB.FootPrintRoof Then
            '处理楼板、天花吊顶、屋顶  20150102
            topFace = CalcGeometry3D.GetHostObjectTopFace(dc)
        Else
            ' dcSolid is Nothing at this point, so any other element type returns Nothing.
            Return dcSolid
        End If
        If topFace Is Nothing Then Return Nothing

        ' As in CreateQDhttTFSolid, only the first loop of the top face is rebuilt from its lines
        ' and arcs, and other curve types are dropped.
        Dim clList As List(Of CurveLoop) = topFace.GetEdgesAsCurveLoops()
        If clList IsNot Nothing AndAlso clList.Count > 0 Then
            Dim plist As CurveLoop = clList.Item(0)

            clList = New List(Of CurveLoop)
            Dim cl As New CurveLoop
            For Each lps In plist
                Dim x0 As Double = lps.GetEndPoint(0).X
                Dim y0 As Double = lps.GetEndPoint(0).Y
                Dim z0 As Double = lps.GetEndPoint(0).Z
                Dim x1 As Double = lps.GetEndPoint(1).X
                Dim y1 As Double = lps.GetEndPoint(1).Y
                Dim z1 As Double = lps.GetEndPoint(1).Z

                Dim midx As Double = lps.Evaluate(0.5, True).X
                Dim midy As Double = lps.Evaluate(0.5, True).Y
                Dim midz As Double = lps.Evaluate(0.5, True).Z

                If TypeOf lps Is Autodesk.Revit.DB.Arc Then
                    Dim p0 As New XYZ(x0, y0, z0)
                    Dim p1 As New XYZ(x1, y1, z1)
                    Dim mid As New XYZ(midx, midy, midz)
                    Dim curArc As Curve = Arc.Create(p0, p1, mid)

                    cl.Append(curArc)
                ElseIf TypeOf lps Is Autodesk.Revit.DB.Line Then
                    Dim curLine As Curve = Line.CreateBound(New XYZ(x0, y0, z0), New XYZ(x1, y1, z1))
                    cl.Append(curLine)

                End If
            Next
            clList.Add(cl)
        End If

        Dim resultSolid As Solid = Nothing

        Try
            ' The loop is extruded against the top face normal, so the solid grows down into the
            ' element. ply is in millimetres, so 200 becomes about 0.656 ft. Any exception leaves
            ' the result Nothing.
            resultSolid = GeometryCreationUtilities.CreateExtrusionGeometry(clList, -topFace.ComputeNormal(New UV(0.5, 0.5)), ply / 304.8)
        Catch ex As Exception
        End Try

        Return resultSolid
    End Function

    ''' <summary>
    ''' Returns the faces of s that are not parallel to the element's top face, and uses the
    ''' parallel ones only to fill len. A face counts as parallel when the cross product of the two
    ''' normals, each taken at face parameter (0.5, 0.5), is shorter than PRECISION. Faces pointing
    ''' the same way and the opposite way both qualify.
    ''' </summary>
    Public Function GetDCModuleFace(ByVal dc As Autodesk.Revit.DB.Element, ByVal s As Autodesk.Revit.DB.Solid, ByVal area As Double, ByRef len As Double) As FaceArray
        Dim faceArr As New FaceArray

        Dim dcTopFace As Face = CalcGeometry3D.GetHostObjectTopFace(dc)
        For Each curFace As Face In s.Faces
            If curFace.ComputeNormal(New UV(0.5, 0.5)).CrossProduct(dcTopFace.ComputeNormal(New UV(0.5, 0.5))).GetLength < PRECISION Then
                ' len is filled only while it is still 0, so it ends up as the total edge length
                ' in millimetres of the first parallel face met, with all its loops included. A
                ' caller that passes a nonzero len gets it back unchanged. Example: for a 1 ft
                ' cube, one horizontal face adds 4 × 304.8 = 1219.2, and the four side faces are
                ' returned.
                If len = 0 Then
                    For Each ea As EdgeArray In curFace.EdgeLoops
                        For Each e As Edge In ea
                            len += e.ApproximateLength * 304.8
                        Next
                    Next
                End If
            Else
                faceArr.Append(curFace)
            End If
        Next

        Return faceArr
    End Function
    ''' <summary>
    ''' 计算贯通构件扣减量
    ''' </summary>
    ''' <param name="doc">文档</param>
    ''' <param name="app">应用程序</param>
    ''' <param name="tfSolid">贯通构件实体</param>
    ''' <param name="tfInterCat">贯通构件相交类别</param>
    ''' <param name="dedSet">扣减设置</param>
    ''' <returns>扣减量</returns>
    Public Function GetTFCrossVolume(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application,
                                    ByVal tfSolid As Autodesk.Revit.DB.Solid, ByVal tfInterCat As TFIntersectCategory,
                                    ByVal dedSet As TFDeductionSetting, ByVal isAllDed As Boolean,
                                    ByRef crossTFSolids As Solid(), ByRef col3DCheckId As Collection) As Double
        ' Returns 0 when the solid, the intersection categories or the setting is Nothing.
        If tfSolid Is Nothing OrElse tfInterCat Is Nothing Then Return 0.0
        If dedSet Is Nothing Then Return 0.0
        Dim volume As Double = 0.0 '扣减体积
        Dim bottomFace As PlanarFace = CalcGeometry3D.GetSolidBottomFace(tfSolid, True) '贯通构件底面
        Dim bottomGraphy As CadLib.GraphicsBlock = Nothing '贯通构件在平面转换的图形
        Dim axisX As Line = Nothing '建立的X轴
        Dim axisY As Line = Nothing '建立的Y轴
        Dim originPt As XYZ = Nothing '建立坐标系的原点
        Dim vectorX As XYZ = Nothing '建立坐标系的-X轴向量
        Dim vectorY As XYZ = Nothing '建立坐标系的-Y轴向量
        Dim xRef As Double = 0.0 '底面X偏移距离
        Dim yRef As Double = 0.0 '底面Y偏移距离
        Dim xyzRef As String = "XY"

        Dim axisInfo As New MTJClass.AxisInformation
        Dim isBottom As Boolean = False
        ' A bottom-face normal within PRECISION of +Z or -Z marks the face as horizontal, so it
        ' can be converted to a plan graphic directly.
        If Math.Abs(bottomFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
           Math.Abs(bottomFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
            isBottom = True
        End If
        If isBottom Then
            bottomGraphy = CalcTransform.TransformFaceToAreaGraphy1(bottomFace)
        ElseIf CalcGeometry3D.GetRelativeCoordinate(bottomFace, axisX, axisY, originPt, vectorX, vectorY,
                                                    xyzRef) Then
            ' For a tilted face, GetRelativeCoordinate builds a local frame on it. The frame is
            ' saved in axisInfo so that each candidate's bottom face is projected into the same 2D
            ' frame for comparison. If the frame cannot be built, bottomGraphy stays Nothing and
            ' the 2D filter is skipped for every category.
            axisInfo.axisX = axisX : axisInfo.axisY = axisY : axisInfo.originPt = originPt
            axisInfo.vectorX = vectorX : axisInfo.vectorY = vectorY : axisInfo.yRef = yRef
            axisInfo.xRef = xRef : axisInfo.xyzRef = xyzRef
            bottomGraphy = CalcGeometry3D.Transform3DTo2DGraphy(bottomFace, axisX, axisY, originPt, vectorX, vectorY, xyzRef)
        End If

        ' diffSolid is passed ByRef to every category call and is reduced there, so category order
        ' decides where a shared overlap is counted. A region lying in both a JKKW element and a
        ' ZJ element is counted only under JKKW, and the total never counts it twice.
        ' crossTFSolids and col3DCheckId likewise accumulate across all categories.
        Dim diffSolid As Solid = tfSolid
        If dedSet.isJKKW Then
            If tfInterCat.colIntersectJKKWTF.Count > 0 Then
                volume += GetTFCrossVolume(doc, app, tfInterCat.colIntersectJKKWTF, bottomGraphy, isBottom, axisInfo, isAllDed, diffSolid, crossTFSolids, col3DCheckId)
            End If
        End If

        If dedSet.isZJ Then
            If tfInterCat.colIntersectZJ.Count > 0 Then
                volume += GetTFCrossVolume(doc, app, tfInterCat.colIntersectZJ, bottomGraphy, isBottom, axisInfo, isAllDed, diffSolid, crossTFSolids, col3DCheckId)
            End If
        End If

        If dedSet.isMTJ Then
            If tfInterCat.colIntersectMTJTF.Count > 0 Then
                volume += GetTFCrossVolume(doc, app, tfInterCat.colIntersectMTJTF, bottomGraphy, isBottom, axisInfo, isAllDed, diffSolid, crossTFSolids, col3DCheckId)
            End If
        End If

        If dedSet.isDLJC Then
            If tfInterCat.colIntersectDLJCTF.Count > 0 Then
                volume += GetTFCrossVolume(doc, app, tfInterCat.colIntersectDLJCTF, bottomGraphy, isBottom, axisInfo, isAllDed, diffSolid, crossTFSolids, col3DCheckId)
            End If
        End If

        If dedSet.isZD Then
            If tfInterCat.colIntersectZDTF.Count > 0 Then
                volume += GetTFCrossVolume(doc, app, tfInterCat.colIntersectZDTF, bottomGraphy, isBottom, axisInfo, isAllDed, diffSolid, crossTFSolids, col3DCheckId)
            End If
        End If

        If dedSet.isJSJ Then
            If tfInterCat.colIntersectJSJTF.Count > 0 Then
                volume += GetTFCrossVolume(doc, app, tfInterCat.colIntersectJSJTF, bottomGraphy, isBottom, axisInfo, isAllDed, diffSolid, crossTFSolids, col3DCheckId)
            End If
        End If

        If dedSet.isJCL Then
            If tfInterCat.colIntersectJCLTF.Count > 0 Then
                volume += GetTFCrossVolume(doc, app, tfInterCat.colIntersectJCLTF, bottomGraphy, isBottom, axisInfo, isAllDed, diffSolid, crossTFSolids, col3DCheckId)
            End If
        End If

        If dedSet.isTXJC Then
            If tfInterCat.colIntersectTXJCTF.Count > 0 Then
                volume += GetTFCrossVolume(doc, app, tfInterCat.colIntersectTXJCTF, bottomGraphy, isBottom, axisInfo, isAllDed, diffSolid, crossTFSolids, col3DCheckId)
            End If
        End If

        ' The summed overlap is returned as a magnitude.
        Return Math.Abs(volume)
    End Function

    ''' <summary>
    ''' 计算贯通构件相关构件的交叉量 
    ''' </summary>
    ''' <param name="doc">文档</param>
    ''' <param name="app">应用程序</param>
    ''' <param name="colInterTF">贯通构件相交的构件</param>
    ''' <param name="bottomGraphy">贯通构件底图形</param>
    ''' <param name="isBottom">贯通构件是否水平</param>
    ''' <param name="axisInfo">Transfrom后的坐标系信息</param>
    ''' <param name="isAllDed">贯通构件是否全部扣减:对于不全部扣减的构件，只取与用户传入的区域相交的部分的体积</param>
    ''' <param name="diffSolid">贯通构件扣减后的实体</param>
    ''' <param name="crossTFSolids">与贯通构件相交的实体集合</param>
    ''' <returns>扣减量</returns>
    Private Function GetTFCrossVolume(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application,
                                    ByVal colInterTF As Collection, ByVal bottomGraphy As CadLib.GraphicsBlock, ByVal isBottom As Boolean, ByVal axisInfo As MTJClass.AxisInformation, ByVal isAllDed As Boolean,
                                    ByRef diffSolid As Solid, ByRef crossTFSolids As Solid(), ByRef col3DCheckId As Collection) As Double
        ' Returns 0 for an empty collection or a Nothing solid. Works in two passes: the first
        ' gathers one merged solid per element that touches diffSolid, and the second measures and
        ' subtracts those solids one at a time.
        If colInterTF Is Nothing OrElse colInterTF.Count = 0 OrElse diffSolid Is Nothing Then Return 0.0
        Dim crossVolume = 0.0 '贯通构件与colInterTF中的部分相交的体积
        Dim crossSolids As Solid() = Nothing '所有相交部分实体的集合

        '查找所有相交部分实体
        For Each interTFElem As Element In colInterTF
            ' An exception for one element skips that element without stopping the loop.
            Try
                ' Each element's solids are handled as in CreateTFSolid: an inside-out solid
                ' triggers a rebuild before merging, and an element without usable geometry is
                ' skipped.
                Dim linSolids As Solid() = CalcGeometry3D.GetSolids(interTFElem, False, ViewDetailLevel.Fine)
                If linSolids Is Nothing OrElse linSolids.Length = 0 Then Continue For
                Dim checkVolume As Boolean = True '实体是否有
                For Each curSolid As Solid In linSolids
                    If Math.Abs(curSolid.Volume) > PRECISION AndAlso curSolid.Volume < 0.0 Then
                        checkVolume = False
                        Exit For
                    End If
                Next
                Dim crtSolid As Solid() = Nothing
                If checkVolume Then
                    crtSolid = linSolids
                Else
                    crtSolid = CalcGeometry3D.CreateGeometries(doc, app, interTFElem)
                End If
                If crtSolid Is Nothing OrElse crtSolid.Length = 0 Then Continue For
                Dim unionSolid As Solid = Intersect.GetUnionSolid(crtSolid)
                If unionSolid Is Nothing Then Continue For

                '=============================================================
                '确定贯通构件和其他构件的相交为全部扣减时，通过二维图形比较是否相交
                '2015.1.30
                '1、贯通构件在Transform后的图形已计算出
                '2、只需要对贯通相交的构件乘以两个坐标系的转换矩阵
                '=============================================================
                If bottomGraphy IsNot Nothing Then
                    ' The 2D prefilter runs only when isAllDed is True and a base graphic exists.
                    ' An element is dropped when its projected bottom face does not overlay the
                    ' base graphic, but it is kept when its face cannot be projected.
                    If isAllDed Then
                        Dim bottomF As PlanarFace = CalcGeometry3D.GetSolidBottomFace(unionSolid, True) '贯通构件底面
                        Dim bottomG As CadLib.GraphicsBlock = Nothing
                        If isBottom Then
                            bottomG = CalcTransform.TransformFaceToAreaGraphy1(bottomF)
                        Else
                            bottomG = CalcGeometry3D.Transform3DTo2DGraphy(bottomF, axisInfo.axisX, axisInfo.axisY, axisInfo.originPt, axisInfo.vectorX, axisInfo.vectorY, axisInfo.xyzRef)
                        End If
                        If bottomG IsNot Nothing AndAlso Not GraphicsMathLib.OverlayClass.IsOverGraphy(bottomGraphy, bottomG) Then Continue For

                    End If
                End If
                '=============================================================
                '获取贯通构件相交实体
                '2015.1.30
                '1、因为已在二维图形比较时已判断是否相交，所以删除此处重复的判断
                '2、其他部分算法不变
                '=============================================================
                Dim tfInterSolid As Solid = Intersect.GetIntersectSolid(diffSolid, unionSolid)
                ' This pass tests against diffSolid as it stood on entry, so a candidate is kept
                ' even if it only overlaps parts that an earlier candidate will remove in the
                ' second pass.
                If tfInterSolid Is Nothing Then Continue For
                ' Element ids are keyed by their string form, so an element met under several
                ' categories is recorded once.
                If Not col3DCheckId.Contains(interTFElem.Id.IntegerValue.ToString()) Then
                    col3DCheckId.Add(interTFElem.Id.IntegerValue, interTFElem.Id.IntegerValue.ToString())
                End If
                ' The array grows by one slot per element: the first ReDim gives length 1, and
                ' each later ReDim Preserve adds a slot at the end.
                If crossSolids Is Nothing Then
                    ReDim crossSolids(0)
                Else
                    ReDim Preserve crossSolids(crossSolids.Length)
                End If
                crossSolids(crossSolids.Length - 1) = unionSolid
            Catch ex As Exception
            End Try
        Next
        ' With no candidates, 0 is returned and diffSolid is unchanged.
        If crossSolids Is Nothing OrElse crossSolids.Length = 0 Then Return crossVolume
        '获取贯通构件与所有相交部分的相交实体
        For Each interSolid As Solid In crossSolids
            ' Each candidate is intersected with the current diffSolid, which the previous
            ' iteration has already reduced, so overlapping candidates are not counted twice.
            Dim ineSolid As Solid = Intersect.GetIntersectSolid(diffSolid, interSolid)
            If ineSolid Is Nothing Then Continue For
            ' Volume comes in cubic feet. 304.8 cubed is 28316846.592, so 0.01 ft³ adds about
            ' 283168.47 mm³.
            crossVolume += ineSolid.Volume * 304.8 * 304.8 * 304.8
            If crossTFSolids Is Nothing Then
                ReDim crossTFSolids(0)
            Else
                ReDim Preserve crossTFSolids(crossTFSolids.Length)
            End If
            ' The candidate's full merged solid, not just its overlap, is stored in crossTFSolids.
            crossTFSolids(crossTFSolids.Length - 1) = interSolid
            '计算贯通构件扣减实体
            Dim rstSolid As Solid = Intersect.GetDifferenceSolid(diffSolid, interSolid)
            ' If the difference fails, diffSolid is kept as it was, so the next candidate is
            ' measured against the unreduced solid.
            If rstSolid IsNot Nothing Then diffSolid = rstSolid
        Next

        Return crossVolume
    End Function
End Class
