' Works out which parts of a wall face are covered by other elements, either as 2D graphics for
' drawing or as an area to deduct. GetInterAndDiffSolidEW turns the intersecting Revit elements
' into solids in an EWDraw geometry session and splits them against the current solid into an
' intersection solid and a difference solid. The graphics overloads of GetAreaGraphyParamEW take
' the faces of such solids that lie in the wall face's plane and convert them to 2D. They keep
' only the results that overlap the current elevation graphic. The area overloads union those
' coplanar faces instead, add the area they cut from the working face, and subtract them from it.
' Geometry lives in the EWDraw session and is passed around as integer IDs, where 0 means no
' geometry, and GetNeedSubAreaEW covers cylindrical faces separately.
Imports Autodesk.Revit.DB
Imports RevitGeometryLib
Imports RevitEWDrawConversionLib
Imports NPOI.SS.UserModel
Imports CadLib
Imports CptLib
Imports GraphicsMathLib
Imports CalcGraphicsLib
Imports RevitLib
Imports ComponentLib
Imports System.Runtime.InteropServices
Partial Public Class BaseGraphy

#Region "计算外保温所需模型/面积"
    ''' <summary>
    ''' 【整面】获取需要扣减的Solid相交部分面积并更新curSolid，返回外墙已扣减面的整面
    ''' </summary>
    ''' <param name="curSolid"></param>
    ''' <param name="colInterElem"></param>
    ''' <param name="interSolid"></param>
    ''' <param name="diffSolid"></param>
    ''' <param name="colErrorCpt"></param>
    ''' <remarks></remarks>
    Public Sub GetInterAndDiffSolidEW(ByVal EWDrawObj As RevitEWDrawConversion,
                                      ByRef curSolid As Integer, ByVal colInterElem As Collection, ByRef interSolid As Integer, ByRef diffSolid As Integer, ByRef colErrorCpt As Collection)
        ' When the element collection is Nothing or empty, interSolid and diffSolid keep whatever
        ' values the caller passed in, so callers should initialise them (for example to 0) before
        ' calling.
        If Not colInterElem Is Nothing AndAlso colInterElem.Count <> 0 Then
            Dim colInter As Collection = New Collection
            For Each elemItem As Element In colInterElem
                ' Each element gets its own solid in the EWDraw session; an ID of 0 means no solid
                ' was produced, and that element is skipped so the union only sees real solids.
                Dim intersolidID As Integer = CreationClass.CreateElementSolidInEWDraw(PubModule.m_doc, EWDrawObj, elemItem)

                If intersolidID <> 0 Then
                    colInter.Add(intersolidID)
                End If
            Next
            ' All element solids are merged into one solid first, so both booleans below run once
            ' against the combined shape instead of once per element.
            Dim intersolidCount As Integer = CreationClass.UnionAllSolids(EWDrawObj, colInter)
            ' interSolid is the part of the current solid that the combined element solid
            ' occupies.
            interSolid = EWDrawObj.ExcuteIntersectBoolean(curSolid, intersolidCount)
            ' The operand order matters: this is the combined element solid minus curSolid, so
            ' diffSolid is the element volume lying outside the current solid. Swapping the
            ' arguments would give the current solid minus the elements instead.
            diffSolid = EWDrawObj.ExcuteDifferenceBoolean(intersolidCount, curSolid)
        End If

    End Sub

    ''' <summary>
    ''' 获取Face需要扣减的相交部分相关的墙面图形的组成部分【整面】,区分侧面和顶面
    ''' </summary>
    ''' <param name="curSideGraphy">当前绘制立面图形体</param>
    ''' <param name="curFace">当前扣减面</param>
    ''' <param name="isBottom">绘制的是否是顶面</param>
    ''' <param name="priority">优先显示控制符</param>
    ''' <remarks></remarks>
    Public Sub GetAreaGraphyParamEW(ByVal EWDrawObj As RevitEWDrawConversion, ByVal curSideGraphy As GraphicsWithHole, ByVal curFace As Face, ByVal isBottom As Boolean, ByVal colDiffUnionSolid As Collection, ByVal colInterSolid As Collection,
                                    ByVal axisInfo As MTJClass.AxisInformation, ByVal priority As Integer, ByRef colAreaGraphysParam As List(Of BasicOverObjClass1))
        ' The list is created on demand and only ever appended to. A caller can pass Nothing and
        ' get a new list back, or pass the same list to several calls to collect results from all
        ' of them.
        If colAreaGraphysParam Is Nothing Then colAreaGraphysParam = New List(Of BasicOverObjClass1)
        ' Difference solids are handled before intersection solids, but both feed the same list
        ' with the same priority, so the order only affects the order of the entries.
        If Not colDiffUnionSolid Is Nothing Then
            For Each diffSolidItem As Integer In colDiffUnionSolid
                Dim colUnionFace As Collection = Nothing
                ' curFace is typed as Face here but the helper takes a PlanarFace, so with
                ' implicit conversion it must actually be a PlanarFace at run time. The helper
                ' returns the boundary loops of the solid's faces that are parallel to and lie in
                ' curFace's plane.
                colUnionFace = GetNeedDedctionFaceEW(EWDrawObj, curFace, diffSolidItem)
                ' For the face drawn as a top face, each loop is converted straight to an area
                ' graphic with no projection. For side faces, the 3D loops are first projected
                ' into the 2D elevation system described by axisInfo.
                If isBottom Then
                    For Each curves As CurveArray In colUnionFace
                        ' In the difference branch the converted graphic is treated as a
                        ' UnionBlock. A loop is kept only if it is non-Nothing and its data holds
                        ' at least three entries, so degenerate loops with fewer than three
                        ' entries are dropped.
                        Dim areagraphy As UnionBlock = CType(CalcTransform.TransformFaceToAreaGraphy(curves), UnionBlock)
                        If Not areagraphy Is Nothing AndAlso areagraphy.data.Count >= 3 Then
                            ' Only pieces that overlap the elevation graphic currently being drawn
                            ' are kept; coplanar faces elsewhere on the plane are ignored.
                            If OverlayClass.IsOverGraphy1(areagraphy, curSideGraphy.areaObj) Then
                                Dim tmpBasicObj As New BasicOverObjClass1
                                ' Each piece is wrapped as a GraphicsWithHole without holes and
                                ' tagged with the caller's priority. Downstream display can then
                                ' decide which overlapping graphic wins.
                                tmpBasicObj.obj = New GraphicsWithHole With {.areaObj = areagraphy}
                                tmpBasicObj.priority = priority
                                colAreaGraphysParam.Add(tmpBasicObj)
                            End If
                        End If
                    Next
                Else
                    ' Transform3DTo2DGraphy maps the whole loop collection at once with the axis
                    ' vectors, origin and reference point in axisInfo, and may return a different
                    ' number of graphics than loops.
                    Dim graphylist As List(Of GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy(colUnionFace, axisInfo.axisX, axisInfo.axisY, axisInfo.originPt, axisInfo.vectorX, axisInfo.vectorY, axisInfo.xyzRef)
                    For Each graphy As GraphicsBlock In graphylist
                        If OverlayClass.IsOverGraphy1(graphy, curSideGraphy.areaObj) Then
                            Dim tmpBasicObj As New BasicOverObjClass1
                            tmpBasicObj.obj = New GraphicsWithHole With {.areaObj = graphy}
                            tmpBasicObj.priority = priority
                            colAreaGraphysParam.Add(tmpBasicObj)
                        End If
                    Next
                End If
            Next
        End If

        ' Intersection solids go through the same path as difference solids, except that the
        ' top-face branch accepts any non-Nothing GraphicsBlock without the UnionBlock cast or the
        ' three-entry check.
        If Not colInterSolid Is Nothing Then
            For Each interSolidItem As Integer In colInterSolid
                Dim colUnionFace As Collection = Nothing
                colUnionFace = GetNeedDedctionFaceEW(EWDrawObj, curFace, interSolidItem)
                If isBottom Then
                    For Each curves As CurveArray In colUnionFace
                        ' No minimum size is checked here, unlike the difference branch above.
                        Dim areagraphy As GraphicsBlock = CalcTransform.TransformFaceToAreaGraphy(curves)
                        If Not areagraphy Is Nothing Then
                            If OverlayClass.IsOverGraphy1(areagraphy, curSideGraphy.areaObj) Then
                                Dim tmpBasicObj As New BasicOverObjClass1
                                tmpBasicObj.obj = New GraphicsWithHole With {.areaObj = areagraphy}
                                tmpBasicObj.priority = priority
                                colAreaGraphysParam.Add(tmpBasicObj)
                            End If
                        End If
                    Next
                Else
                    Dim graphylist As List(Of GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy(colUnionFace, axisInfo.axisX, axisInfo.axisY, axisInfo.originPt, axisInfo.vectorX, axisInfo.vectorY, axisInfo.xyzRef)
                    For Each graphy As GraphicsBlock In graphylist
                        If OverlayClass.IsOverGraphy1(graphy, curSideGraphy.areaObj) Then
                            Dim tmpBasicObj As New BasicOverObjClass1
                            tmpBasicObj.obj = New GraphicsWithHole With {.areaObj = graphy}
                            tmpBasicObj.priority = priority
                            colAreaGraphysParam.Add(tmpBasicObj)
                        End If
                    Next
                End If

            Next
        End If

    End Sub
    ''' <summary>
    ''' 获取Face需要扣减的相交部分相关的墙面图形的组成部分【整面】,区分侧面和顶面
    ''' </summary>
    ''' <param name="curSideGraphy">当前绘制立面图形体</param>
    ''' <param name="curFace">当前扣减面</param>
    ''' <param name="isBottom">绘制的是否是顶面</param>
    ''' <remarks></remarks>
    Public Sub GetAreaGraphyParamEW(ByVal EWDrawObj As RevitEWDrawConversion, ByVal curSideGraphy As GraphicsWithHole, ByVal curFace As Face, ByVal isBottom As Boolean, ByVal diffSolid As Integer, ByVal interSolid As Integer,
                                    ByVal axisInfo As MTJClass.AxisInformation, ByVal priority As Integer, ByRef colAreaGraphysParam As List(Of BasicOverObjClass1))
        ' This overload does the same work for a single difference solid ID and a single
        ' intersection solid ID instead of collections. It appends to the caller's list in the
        ' same way.
        If colAreaGraphysParam Is Nothing Then colAreaGraphysParam = New List(Of BasicOverObjClass1)
        ' An ID of 0 means that boolean produced nothing, and that part is skipped.
        If diffSolid <> 0 Then
            Dim colUnionFace As Collection = Nothing
            colUnionFace = GetNeedDedctionFaceEW(EWDrawObj, curFace, diffSolid)
            If isBottom Then
                For Each curves As CurveArray In colUnionFace
                    Dim areagraphy As UnionBlock = CType(CalcTransform.TransformFaceToAreaGraphy(curves), UnionBlock)
                    If Not areagraphy Is Nothing AndAlso areagraphy.data.Count >= 3 Then
                        If OverlayClass.IsOverGraphy1(areagraphy, curSideGraphy.areaObj) Then
                            Dim tmpBasicObj As New BasicOverObjClass1
                            tmpBasicObj.obj = New GraphicsWithHole With {.areaObj = areagraphy}
                            tmpBasicObj.priority = priority
                            colAreaGraphysParam.Add(tmpBasicObj)
                        End If
                    End If
                Next
            Else
                Dim graphylist As List(Of GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy(colUnionFace, axisInfo.axisX, axisInfo.axisY, axisInfo.originPt, axisInfo.vectorX, axisInfo.vectorY, axisInfo.xyzRef)
                For Each graphy As GraphicsBlock In graphylist
                    If OverlayClass.IsOverGraphy1(graphy, curSideGraphy.areaObj) Then
                        Dim tmpBasicObj As New BasicOverObjClass1
                        tmpBasicObj.obj = New GraphicsWithHole With {.areaObj = graphy}
                        tmpBasicObj.priority = priority
                        colAreaGraphysParam.Add(tmpBasicObj)
                    End If
                Next
            End If
        End If

        ' As in the collection overload, the intersection result is not limited to UnionBlock and
        ' has no three-entry minimum.
        If interSolid <> 0 Then
            Dim colUnionFace As Collection = Nothing
            colUnionFace = GetNeedDedctionFaceEW(EWDrawObj, curFace, interSolid)
            If isBottom Then
                For Each curves As CurveArray In colUnionFace
                    Dim areagraphy As GraphicsBlock = CalcTransform.TransformFaceToAreaGraphy(curves)
                    If Not areagraphy Is Nothing Then
                        If OverlayClass.IsOverGraphy1(areagraphy, curSideGraphy.areaObj) Then
                            Dim tmpBasicObj As New BasicOverObjClass1
                            tmpBasicObj.obj = New GraphicsWithHole With {.areaObj = areagraphy}
                            tmpBasicObj.priority = priority
                            colAreaGraphysParam.Add(tmpBasicObj)
                        End If
                    End If
                Next
            Else
                Dim graphylist As List(Of GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy(colUnionFace, axisInfo.axisX, axisInfo.axisY, axisInfo.originPt, axisInfo.vectorX, axisInfo.vectorY, axisInfo.xyzRef)
                For Each graphy As GraphicsBlock In graphylist
                    If OverlayClass.IsOverGraphy1(graphy, curSideGraphy.areaObj) Then
                        Dim tmpBasicObj As New BasicOverObjClass1
                        tmpBasicObj.obj = New GraphicsWithHole With {.areaObj = graphy}
                        tmpBasicObj.priority = priority
                        colAreaGraphysParam.Add(tmpBasicObj)
                    End If
                Next
            End If
        End If


    End Sub

    ''' <summary>
    '''  获取Face需要扣减的相交部分相关的墙面图形的组成部分【整面】
    ''' </summary>
    ''' <param name="curSideGraphy">当前绘制立面图形体</param>
    ''' <param name="curFace">当前扣减面</param>
    ''' <param name="isBottom">绘制的是否是顶面</param>
    ''' <remarks></remarks>
    Public Sub GetAreaGraphyParamEW(ByVal EWDrawObj As RevitEWDrawConversion, ByVal curSideGraphy As GraphicsWithHole, ByVal curFace As Face, ByVal isBottom As Boolean, ByVal colSubSolid As Collection,
                                    ByVal axisInfo As MTJClass.AxisInformation, ByVal priority As Integer, ByRef colAreaGraphysParam As List(Of BasicOverObjClass1))
        ' This variant takes one collection of solid IDs and treats every entry the way
        ' intersection solids are treated above, with no minimum-size check on top-face graphics.
        If colAreaGraphysParam Is Nothing Then colAreaGraphysParam = New List(Of BasicOverObjClass1)
        If Not colSubSolid Is Nothing Then
            ' Each solid is handled on its own; the solids are not unioned first, so overlapping
            ' solids can add overlapping graphics.
            For Each interSolidItem As Integer In colSubSolid
                Dim colUnionFace As Collection = Nothing
                colUnionFace = GetNeedDedctionFaceEW(EWDrawObj, curFace, interSolidItem)
                If isBottom Then
                    For Each curves As CurveArray In colUnionFace
                        Dim areagraphy As GraphicsBlock = CalcTransform.TransformFaceToAreaGraphy(curves)
                        If Not areagraphy Is Nothing Then
                            If OverlayClass.IsOverGraphy1(areagraphy, curSideGraphy.areaObj) Then
                                Dim tmpBasicObj As New BasicOverObjClass1
                                tmpBasicObj.obj = New GraphicsWithHole With {.areaObj = areagraphy}
                                tmpBasicObj.priority = priority
                                colAreaGraphysParam.Add(tmpBasicObj)
                            End If
                        End If
                    Next
                Else
                    Dim graphylist As List(Of GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy(colUnionFace, axisInfo.axisX, axisInfo.axisY, axisInfo.originPt, axisInfo.vectorX, axisInfo.vectorY, axisInfo.xyzRef)
                    For Each graphy As GraphicsBlock In graphylist
                        If OverlayClass.IsOverGraphy1(graphy, curSideGraphy.areaObj) Then
                            Dim tmpBasicObj As New BasicOverObjClass1
                            tmpBasicObj.obj = New GraphicsWithHole With {.areaObj = graphy}
                            tmpBasicObj.priority = priority
                            colAreaGraphysParam.Add(tmpBasicObj)
                        End If
                    Next
                End If

            Next
        End If

    End Sub
    ''' <summary>
    ''' 获取Face需要扣减的相交部分相关的墙面图形的组成部分【整面】
    ''' </summary>
    ''' <param name="curSideGraphy"></param>
    ''' <param name="curFace"></param>
    ''' <param name="solid"></param>
    ''' <remarks></remarks>
    Public Sub GetAreaGraphyParamEW(ByVal EWDrawObj As RevitEWDrawConversion, ByVal curSideGraphy As GraphicsWithHole, ByVal curFace As Face, ByVal isBottom As Boolean, ByVal solid As Integer,
                                    ByVal axisInfo As MTJClass.AxisInformation, ByVal priority As Integer, ByRef colAreaGraphysParam As List(Of BasicOverObjClass1))
        ' This is the single-ID form of the collection variant above, and it also uses the
        ' intersection-style handling.
        If colAreaGraphysParam Is Nothing Then colAreaGraphysParam = New List(Of BasicOverObjClass1)
        ' A 0 ID adds nothing, and the list is still returned, created if it was Nothing.
        If solid <> 0 Then
            Dim colUnionFace As Collection = Nothing
            colUnionFace = GetNeedDedctionFaceEW(EWDrawObj, curFace, solid)
            If isBottom Then
                For Each curves As CurveArray In colUnionFace
                    Dim areagraphy As GraphicsBlock = CalcTransform.TransformFaceToAreaGraphy(curves)
                    If Not areagraphy Is Nothing Then
                        If OverlayClass.IsOverGraphy1(areagraphy, curSideGraphy.areaObj) Then
                            Dim tmpBasicObj As New BasicOverObjClass1
                            tmpBasicObj.obj = New GraphicsWithHole With {.areaObj = areagraphy}
                            tmpBasicObj.priority = priority
                            colAreaGraphysParam.Add(tmpBasicObj)
                        End If
                    End If
                Next
            Else
                Dim graphylist As List(Of GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy(colUnionFace, axisInfo.axisX, axisInfo.axisY, axisInfo.originPt, axisInfo.vectorX, axisInfo.vectorY, axisInfo.xyzRef)
                For Each graphy As GraphicsBlock In graphylist
                    If OverlayClass.IsOverGraphy1(graphy, curSideGraphy.areaObj) Then
                        Dim tmpBasicObj As New BasicOverObjClass1
                        tmpBasicObj.obj = New GraphicsWithHole With {.areaObj = graphy}
                        tmpBasicObj.priority = priority
                        colAreaGraphysParam.Add(tmpBasicObj)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' 【面积】获取需要扣减的Solid相交部分面积并更新face，返回外墙已扣减面的总面积
    ''' </summary>
    ''' <param name="EWDrawObj">一个EWDraw里的Solid或则Face</param>
    ''' <param name="curFace">更新后的外墙面</param>
    ''' <param name="diffsolid">差集Solid</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAreaGraphyParamEW(ByVal EWDrawObj As RevitEWDrawConversion, ByVal curFace As PlanarFace,
                                         ByRef face As Integer, ByVal diffsolid As Integer, ByVal intersolid As Integer) As Double
        ' The running total starts at 0, so with both IDs 0 the function returns 0 and leaves face
        ' unchanged.
        Dim tmpSA As Double = 0.0
        If diffsolid <> 0 Then
            ' The looser helper is used here because it returns EWDraw face IDs, which can be
            ' unioned and used in booleans, rather than Revit curve loops.
            Dim colUnionFace As Collection = GetNeedDedctionFaceEW1(EWDrawObj, curFace, diffsolid)
            ' All qualifying coplanar faces are merged into one face, so the overlap area below is
            ' measured once and not summed face by face.
            Dim FaceID As Integer = CreationClass.UnionAllSolids(EWDrawObj, colUnionFace)
            ' The deducted area is only the part of the working face that the merged faces
            ' actually cover. Parts of them lying beyond the face's boundary contribute nothing.
            tmpSA = tmpSA + EWDrawObj.GetSolidOrFaceArea(EWDrawObj.ExcuteIntersectBoolean(face, FaceID))
            ' The working face loses the covered region before the intersection solid is
            ' processed. Example: face area 10, difference region area 3 gives a total of 3 and
            ' leaves 7; an intersection region of area 4 that overlaps 1 of the removed part then
            ' adds 3, for a total of 6, so the shared part is not counted twice.
            face = EWDrawObj.ExcuteDifferenceBoolean(face, FaceID)
        End If
        If intersolid <> 0 Then
            Dim colUnionFace As Collection = GetNeedDedctionFaceEW1(EWDrawObj, curFace, intersolid)
            Dim FaceID As Integer = CreationClass.UnionAllSolids(EWDrawObj, colUnionFace)
            ' This step measures against the face already reduced by the difference step, which is
            ' why the two steps must run in this order for the total to avoid double counting.
            tmpSA = tmpSA + EWDrawObj.GetSolidOrFaceArea(EWDrawObj.ExcuteIntersectBoolean(face, FaceID))
            face = EWDrawObj.ExcuteDifferenceBoolean(face, FaceID)
        End If
        Return tmpSA
    End Function
    ''' <summary>
    ''' 【面积】获取需要扣减的Solid相交部分面积并更新face，返回外墙已扣减面的总面积
    ''' </summary>
    ''' <param name="EWDrawObj">一个EWDraw里的Solid或则Face</param>
    ''' <param name="curFace">更新后的外墙面</param>
    ''' <param name="solid">差集Solid</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAreaGraphyParamEW(ByVal EWDrawObj As RevitEWDrawConversion, ByVal curFace As PlanarFace,
                                         ByRef face As Integer, ByVal solid As Integer) As Double
        ' This is the single-solid form of the area calculation. It returns the covered area, in
        ' the units GetSolidOrFaceArea uses, and leaves face with that region removed.
        Dim tmpSA As Double = 0.0
        If solid <> 0 Then
            Dim colUnionFace As Collection = GetNeedDedctionFaceEW1(EWDrawObj, curFace, solid)
            Dim FaceID As Integer = CreationClass.UnionAllSolids(EWDrawObj, colUnionFace)
            ' Intersecting before subtracting is required: once face has been reassigned, the
            ' covered region is gone and could no longer be measured.
            tmpSA = tmpSA + EWDrawObj.GetSolidOrFaceArea(EWDrawObj.ExcuteIntersectBoolean(face, FaceID))
            face = EWDrawObj.ExcuteDifferenceBoolean(face, FaceID)
        End If
        Return tmpSA
    End Function

    ''' <summary>
    ''' Returns the boundary loops of those faces of an EWDraw solid that are parallel to pf and lie
    ''' in its plane within 0.0001. The loops are returned as Revit CurveArrays for conversion into
    ''' drawing graphics.
    ''' </summary>
    Public Function GetNeedDedctionFaceEW(ByVal EWDrawObj As RevitEWDrawConversion, ByVal pf As Autodesk.Revit.DB.PlanarFace, ByVal diffSolid As Integer) As Collection
        Dim resFaceColl As New Collection
        ' A Nothing face or a 0 solid ID gives an empty collection rather than an error, so
        ' callers can loop over the result without checking.
        If pf Is Nothing OrElse diffSolid = 0 Then Return resFaceColl

        ' The reference normal is evaluated at the parameter point (0.5, 0.5). Because pf is
        ' planar, its normal is the same at every point.
        Dim xvec As XYZ = CType(pf, Face).ComputeNormal(New UV(0.5, 0.5))
        For Each faceItem As Integer In EWDrawObj.GetEWDrawSolidFaces(diffSolid)
            '不能简单使用计算的面与外墙面垂直作为筛选依据，地下室楼板面如果有垂直面。就会被过滤掉，特加此判定
            If faceItem <> 0 Then
                Dim curveArray As CurveArray = EWDrawObj.GetEWDrawFaceCurvesToCurveArray(faceItem)
                ' Faces with fewer than three boundary curves cannot enclose an area and are
                ' skipped.
                If curveArray.Size >= 3 Then
                    Dim borNormal As XYZ = EWDrawObj.GetFaceNormal(faceItem)
                    ' If the normal reported by EWDraw is close to the zero vector in every
                    ' component, a normal is built from the face's own edges instead.
                    If Math.Abs(borNormal.X) < 0.0001 AndAlso Math.Abs(borNormal.Y) < 0.0001 AndAlso Math.Abs(borNormal.Z) < 0.0001 Then
                        Dim pt0 As XYZ = curveArray.Item(0).GetEndPoint(0) - curveArray.Item(0).GetEndPoint(1)
                        ' The first edge's direction is crossed with each later edge in turn until
                        ' a non-zero result appears. For example, edge directions (1,0,0) and
                        ' (0,1,0) give (0,0,1). Parallel edges give a zero cross product and are
                        ' passed over.
                        For iTmp As Integer = 1 To curveArray.Size - 1
                            Dim curPt As XYZ = curveArray.Item(iTmp).GetEndPoint(0) - curveArray.Item(iTmp).GetEndPoint(1)
                            borNormal = pt0.CrossProduct(curPt)
                            If Not (Math.Abs(borNormal.X) < 0.0001 AndAlso Math.Abs(borNormal.Y) < 0.0001 AndAlso Math.Abs(borNormal.Z) < 0.0001) Then
                                Exit For
                            End If
                        Next
                    End If
                    ' Normals pointing the same way or the opposite way both count, so faces of
                    ' either orientation in the plane are kept.
                    Dim angle As Double = xvec.AngleTo(borNormal)
                    ' Being parallel is not enough, because a parallel face could be offset from
                    ' pf. The distance check on one boundary point then confirms the face lies in
                    ' pf's plane.
                    If Math.Abs(angle) < PRECISION OrElse Math.Abs(angle - Math.PI) < PRECISION Then
                        Dim pt As XYZ = curveArray.Item(0).GetEndPoint(0)
                        ' Only the first curve's start point is measured. With the face already
                        ' known to be parallel, one point is enough to tell whether the whole face
                        ' lies in the plane.
                        If GetPointToFaceDistance1(pt, pf) < 0.0001 Then
                            resFaceColl.Add(curveArray)
                        End If
                    End If
                End If
            End If
        Next
        Return resFaceColl
    End Function

    ''' <summary>
    ''' 获取需要扣减掉的Face
    ''' </summary>
    ''' <param name="pf">curFace</param>
    ''' <returns>返回一个Face空间集合collection</returns>
    ''' <remarks></remarks>
    Public Function GetNeedDedctionFaceEW1(ByVal EWDrawObj As RevitEWDrawConversion, ByVal pf As Autodesk.Revit.DB.PlanarFace, ByVal diffSolid As Integer) As Collection
        ' Same selection as GetNeedDedctionFaceEW, with two differences: the in-plane distance
        ' tolerance is 1 instead of 0.0001, and the EWDraw face IDs are returned rather than curve
        ' loops, so the area functions can union and intersect them directly.
        Dim resFaceColl As New Collection
        If pf Is Nothing OrElse diffSolid = 0 Then Return resFaceColl

        Dim xvec As XYZ = CType(pf, Face).ComputeNormal(New UV(0.5, 0.5))
        For Each faceItem As Integer In EWDrawObj.GetEWDrawSolidFaces(diffSolid)
            '不能简单使用计算的面与外墙面垂直作为筛选依据，地下室楼板面如果有垂直面。就会被过滤掉，特加此判定
            If faceItem <> 0 Then
                Dim curveArray As CurveArray = EWDrawObj.GetEWDrawFaceCurvesToCurveArray(faceItem)
                If curveArray.Size >= 3 Then
                    Dim borNormal As XYZ = EWDrawObj.GetFaceNormal(faceItem)
                    If Math.Abs(borNormal.X) < 0.0001 AndAlso Math.Abs(borNormal.Y) < 0.0001 AndAlso Math.Abs(borNormal.Z) < 0.0001 Then
                        Dim pt0 As XYZ = curveArray.Item(0).GetEndPoint(0) - curveArray.Item(0).GetEndPoint(1)
                        For iTmp As Integer = 1 To curveArray.Size - 1
                            Dim curPt As XYZ = curveArray.Item(iTmp).GetEndPoint(0) - curveArray.Item(iTmp).GetEndPoint(1)
                            borNormal = pt0.CrossProduct(curPt)
                            If Not (Math.Abs(borNormal.X) < 0.0001 AndAlso Math.Abs(borNormal.Y) < 0.0001 AndAlso Math.Abs(borNormal.Z) < 0.0001) Then
                                Exit For
                            End If
                        Next
                    End If
                    Dim angle As Double = xvec.AngleTo(borNormal)
                    If Math.Abs(angle) < PRECISION OrElse Math.Abs(angle - Math.PI) < PRECISION Then
                        Dim pt As XYZ = curveArray.Item(0).GetEndPoint(0)
                        ' The tolerance of 1 accepts parallel faces lying up to one model unit off
                        ' the plane, which the drawing variant would reject.
                        If GetPointToFaceDistance1(pt, pf) < 1 Then
                            ' Collecting face IDs keeps the result inside EWDraw, where it can be
                            ' unioned and intersected, instead of turning it into Revit curves.
                            resFaceColl.Add(faceItem)
                        End If
                    End If
                End If
            End If
        Next
        Return resFaceColl
    End Function

    ''' <summary>
    ''' 面积计算-计算某个Face需要扣减的相交部分面积
    ''' </summary>
    ''' <param name="EWDrawObj"></param>
    ''' <param name="face"></param>
    ''' <param name="diffSolid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNeedSubAreaEW(ByVal EWDrawObj As RevitEWDrawConversion, face As CylindricalFace, ByVal diffSolid As Integer) As Double
        ' Sums the areas of a solid's faces that touch a cylindrical face. The result is divided
        ' by 1000 twice, so a raw total of 2,500,000 comes back as 2.5.
        Dim resSubArea As Double = 0
        If face Is Nothing OrElse diffSolid = 0 Then Return resSubArea

        ' No parallel-normal test is possible against a curved face. A face is selected if any end
        ' point of its boundary curves projects onto the cylinder within 0.0001.
        For Each faceItem As Integer In EWDrawObj.GetEWDrawSolidFaces(diffSolid)
            '不能简单使用计算的面与外墙面垂直作为筛选依据，地下室楼板面如果有垂直面。就会被过滤掉，特加此判定
            If faceItem = 0 Then
                Continue For
            End If
            Dim curveArray As CurveArray = EWDrawObj.GetEWDrawFaceCurvesToCurveArray(faceItem)
            ' Only curve end points are tested; a face that meets the cylinder only along the
            ' inside of a curve, with no end point on it, is not counted.
            For Each curveItem As Curve In curveArray
                Dim pt As XYZ = curveItem.GetEndPoint(0)
                ' A Nothing projection result is treated as no contact, so a point that cannot be
                ' projected simply fails the check.
                Dim result As IntersectionResult = face.Project(pt)
                If Not result Is Nothing AndAlso result.Distance < 0.0001 Then
                    ' Exit For stops after the first touching point, so each face's area is added
                    ' at most once even when several of its end points lie on the cylinder.
                    resSubArea += EWDrawObj.GetSolidOrFaceArea(faceItem)
                    Exit For
                End If
                pt = curveItem.GetEndPoint(1)
                result = face.Project(pt)
                If Not result Is Nothing AndAlso result.Distance < 0.0001 Then
                    resSubArea += EWDrawObj.GetSolidOrFaceArea(faceItem)
                    Exit For
                End If
            Next
        Next
        ' The division scales the summed area by one million before it is returned, and it is
        ' applied once to the total rather than to each face.
        Return resSubArea / 1000 / 1000
    End Function

#End Region

End Class
