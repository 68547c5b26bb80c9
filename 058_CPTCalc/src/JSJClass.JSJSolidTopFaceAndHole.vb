' Helpers of the partial JSJClass that measure a JSJ element's geometry: total form area, the
' lowest outline, whether the extreme top/bottom faces have equal area, and a single merged solid.
' GetJSJSolid produces the solid that GetJSJTopFaceAndHole splits into an outer top boundary and
' hole loops (colHole, holeArea). colHole then feeds GetHoleHeight, which measures a side face
' touching a hole, and GetJSJHoleMtjAndDcPlyNotHost, which picks the board thickness and dc value
' from a crossing element overlapping a hole. Lengths read from Revit are in feet and are scaled
' by 0.3048 to metres where results are returned; m_doc is the shared document.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports System.Console
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib.OverlayClass
Imports Graphics2DLib
Imports Graphics2DLib.Graphics2D
Imports GraphicsMathLib
Imports System.Math

Partial Public Class JSJClass
    Inherits BasicClass

#Region "计算集水井截面"
    ''' <summary>
    ''' 获取集水井模板面积
    ''' </summary>
    ''' <param name="jsjModuleFace"></param>
    ''' <returns></returns>
    Private Function GetJSJModuleArea(jsjModuleFace As FaceArray) As Double
        ' Returns 0 for a null or empty array; otherwise each face area, in Revit's square feet,
        ' is scaled by 0.3048² to square metres, e.g. 10 sq ft adds about 0.929.
        If jsjModuleFace Is Nothing OrElse jsjModuleFace.Size = 0 Then Return 0
        Dim dblModuleArea As Double = 0
        For Each f As Face In jsjModuleFace
            dblModuleArea += f.Area * 0.3048 * 0.3048
        Next
        Return dblModuleArea
    End Function

    ''' <summary>
    ''' 获取集水井最底标高的平面轮廓
    ''' </summary>
    ''' <returns></returns>
    Private Function GetJSJBottomAreaGraphy(ByVal doc As Document, ByVal app As Application, ByVal jsj As Element) As GraphicsBlock
        ' Only the lowest outline of the lowest/topmost pair is kept; the other result is
        ' discarded.
        Dim gyBlock As GraphicsBlock = CalcGeometry2D.GetLowestTopestAreaGraphy(doc, app, jsj).lowestGraphy
        Return gyBlock
    End Function

    ''' <summary>
    ''' 判断集水井是否为标准集水井
    ''' </summary>
    ''' <param name="jsj"></param>
    ''' <returns></returns>
    Private Function IsStandardJSJ(ByVal jsj As Element) As Boolean
        Dim lstPlFace As List(Of PlanarFace) = CalcGeometry3D.GetAllTopBottomPlanarFacesList(jsj)
        If lstPlFace Is Nothing OrElse lstPlFace.Count = 0 Then Return False
        ' After sorting with ComparePlanarFaceByZ, only the first and last faces are compared.
        ' With a single face it is compared to itself, so the result is True.
        lstPlFace.Sort(New ComparePlanarFaceByZ())
        Dim firstPlFace As Face = lstPlFace(0)
        Dim lastPlFace As PlanarFace = lstPlFace(lstPlFace.Count - 1)
        Dim firstGraphy As GraphicsBlock = CalcTransform.TransformFaceToAreaGraphy1(firstPlFace)
        Dim lastGraphy As GraphicsBlock = CalcTransform.TransformFaceToAreaGraphy1(lastPlFace)
        ' The 0.00001 tolerance is in whatever units CalcArea returns.
        If Abs(lastGraphy.CalcArea() - firstGraphy.CalcArea()) < 0.00001 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' 获取集水井实体
    ''' </summary>
    ''' <param name="jsj"></param>
    ''' <returns></returns>
    Private Function GetJSJSolid(ByVal jsj As Element) As Solid
        ' Fine-detail geometry is read; a null array yields Nothing.
        Dim solids() As Solid = CalcGeometry3D.GetSolids(jsj, False, ViewDetailLevel.Fine)
        If solids Is Nothing Then Return Nothing
        Dim unionSolid As Solid = Intersect.GetUnionSolid(solids)
        ' A negative-volume union is replaced by a blend between the first edge loop of the first
        ' and last top/bottom faces in list order. If creation throws, the exception is swallowed
        ' and the negative-volume union is returned unchanged.
        If unionSolid IsNot Nothing AndAlso unionSolid.Volume < 0 Then '扭曲的集水井
            '获取集水井最顶面和最底面
            Dim lstTopBottomFace As List(Of PlanarFace) = CalcGeometry3D.GetAllTopBottomPlanarFacesList(unionSolid)
            Try
                '创建两个平面之间的融合实体
                unionSolid = Autodesk.Revit.DB.GeometryCreationUtilities.CreateBlendGeometry(lstTopBottomFace(0).GetEdgesAsCurveLoops()(0), lstTopBottomFace(lstTopBottomFace.Count - 1).GetEdgesAsCurveLoops()(0), Nothing)
            Catch ex As Exception
            End Try
        End If
        ' When the union fails, the first raw solid is returned instead.
        If unionSolid IsNot Nothing Then
            Return unionSolid
        Else
            Return solids(0)
        End If
    End Function

    ''' <summary>
    ''' 过滤相交的集水井，只保留ID不小于当前集水井的构件
    ''' </summary>
    ''' <param name="jsj"></param>
    ''' <param name="colInterJSJ"></param>
    ''' <returns></returns>
    Private Function FilterIntersectJSJ(ByVal jsj As Element, ByVal colInterJSJ As Collection) As Collection
        Dim colResult As Collection = Nothing
        ' Null or empty input gives Nothing rather than an empty collection.
        If colInterJSJ Is Nothing OrElse colInterJSJ.Count = 0 Then Return colResult
        colResult = New Collection
        For Each elem As Element In colInterJSJ
            ' Because the test is ">=", the current element itself is kept if present. Example:
            ' current Id 500 with candidates 480, 500, 520 keeps 500 and 520.
            If elem.Id.IntegerValue >= jsj.Id.IntegerValue Then
                colResult.Add(elem)
            End If
        Next
        Return colResult
    End Function

    Private Sub GetJSJTopFaceAndHole(ByVal jsjSolid As Solid, ByRef topFaceCurveArr As CurveArray, ByRef colHole As Collection, ByRef holeArea() As Double)
        ' A null solid leaves every ByRef argument untouched. Otherwise colHole is replaced, but
        ' holeArea is not reset, so new hole areas are appended to whatever the caller passed.
        If jsjSolid Is Nothing Then Return
        colHole = New Collection()
        Dim topFaceCurveArrArray As EdgeArrayArray = Nothing
        ' This uses the first face with at least two edge loops, an outer boundary plus one or
        ' more openings. Its loops are read as the top face and its holes. Without such a face,
        ' the highest upward-facing planar face is used.
        For Each fa As Face In jsjSolid.Faces
            topFaceCurveArrArray = fa.EdgeLoops
            If topFaceCurveArrArray IsNot Nothing AndAlso topFaceCurveArrArray.Size >= 2 Then Exit For
        Next
        If topFaceCurveArrArray Is Nothing OrElse topFaceCurveArrArray.Size < 2 Then
            topFaceCurveArrArray = Nothing
            Dim topZ As Double = Double.MinValue
            For Each fa As Face In jsjSolid.Faces
                Dim pf As PlanarFace = TryCast(fa, PlanarFace)
                ' The normal is sampled at UV(0.5, 0.5); on a planar face it is constant, so this
                ' selects faces pointing straight up within PRECISION.
                If pf IsNot Nothing AndAlso Abs(pf.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION AndAlso pf.Origin.Z > topZ Then
                    topZ = pf.Origin.Z
                    topFaceCurveArrArray = pf.EdgeLoops
                End If
            Next
        End If
        If topFaceCurveArrArray IsNot Nothing Then
            ' First pass: only the largest loop area is found. Only Line and Arc edges reach the
            ' graphic, so other curve kinds do not count toward any area.
            Dim maxArea As Double = 0
            Dim tmpCurveArr As CurveArray = Nothing
            For Each ed As EdgeArray In topFaceCurveArrArray
                Dim tmpObjCol As Collection = New Collection
                Dim tmpObj As Curve = Nothing
                For Each edge As Edge In ed
                    tmpObj = edge.AsCurve()
                    If TypeOf tmpObj Is Line Then
                        tmpObjCol.Add(TryCast(tmpObj, Line))
                    ElseIf TypeOf tmpObj Is Arc Then
                        tmpObjCol.Add(TryCast(tmpObj, Arc))
                    End If
                Next
                Dim tmpGraphy As GraphicsBlock = Nothing
                Graphics2D.GetGraphyByObjCol(tmpObjCol, tmpGraphy)
                If tmpGraphy IsNot Nothing Then
                    If tmpGraphy.CalcArea() > maxArea Then
                        maxArea = tmpGraphy.CalcArea()
                    End If
                End If
            Next
            For Each ed As EdgeArray In topFaceCurveArrArray
                ' Second pass: the CurveArray comes from all edges of the loop, while the area
                ' test still uses only its lines and arcs.
                tmpCurveArr = CalcTransform.TransformEdgeArrayToCurveArray(ed)
                Dim tmpObjCol As Collection = New Collection
                Dim tmpObj As Curve = Nothing
                For Each edge As Edge In ed
                    tmpObj = edge.AsCurve()
                    If TypeOf tmpObj Is Line Then
                        tmpObjCol.Add(TryCast(tmpObj, Line))
                    ElseIf TypeOf tmpObj Is Arc Then
                        tmpObjCol.Add(TryCast(tmpObj, Arc))
                    End If
                Next
                Dim tmpGraphy As GraphicsBlock = Nothing
                Graphics2D.GetGraphyByObjCol(tmpObjCol, tmpGraphy)
                If tmpGraphy IsNot Nothing Then
                    ' A loop within 5 area units of the maximum is taken as the outer boundary; if
                    ' several qualify, the last one wins. Example: areas 4,000,000 and 250,000
                    ' make the first the top face and the second a hole. A loop whose graphic is
                    ' Nothing becomes neither.
                    If Abs(maxArea - tmpGraphy.CalcArea()) < 5 Then
                        topFaceCurveArr = tmpCurveArr
                    Else '孔洞
                        ' The array grows by one slot per hole, keeping earlier entries.
                        If holeArea Is Nothing Then
                            ReDim holeArea(0)
                        Else
                            ReDim Preserve holeArea(UBound(holeArea) + 1)
                        End If
                        ' The area is divided by 1000 twice before storing, e.g. 250,000 becomes
                        ' 0.25.
                        holeArea(UBound(holeArea)) = tmpGraphy.CalcArea() / 1000 / 1000
                        colHole.Add(tmpCurveArr)
                    End If
                End If
            Next
        End If
    End Sub


    Private Function GetHoleHeight(ByVal jsjSolid As Solid, ByVal colHoleCurveArr As Collection) As Double
        ' Returns 0 for a null solid or hole collection, and also when no matching face is found.
        If jsjSolid Is Nothing OrElse colHoleCurveArr Is Nothing Then Return 0
        Dim holeCurveArr As CurveArray = Nothing
        Dim bIsFindHoleCurveArr As Boolean = False
        For Each f As Face In jsjSolid.Faces
            If TypeOf f Is PlanarFace Then
                ' Faces pointing straight up or down are skipped, so only side faces are searched.
                If Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then Continue For
                Dim curveArr As CurveArray = CalcGeometry3D.GetFaceEdgesToCurveArray(f)
                If curveArr Is Nothing OrElse curveArr.Size = 0 Then Continue For
                '根据集水井的边缘三维曲线与孔洞中的曲线对象进行比对，查找正确的孔洞curveArray
                Dim sPoint As XYZ = Nothing
                Dim ePoint As XYZ = Nothing
                For Each tmpCurve As Curve In curveArr
                    sPoint = tmpCurve.GetEndPoint(0)
                    ePoint = tmpCurve.GetEndPoint(1)
                    If sPoint IsNot Nothing AndAlso ePoint IsNot Nothing Then
                        Dim stPoint As XYZ = Nothing
                        Dim edPoint As XYZ = Nothing
                        For Each tmpCurveArr As CurveArray In colHoleCurveArr
                            For Each tmpHoleCurve As Curve In tmpCurveArr
                                stPoint = tmpHoleCurve.GetEndPoint(0)
                                edPoint = tmpHoleCurve.GetEndPoint(1)
                                If stPoint IsNot Nothing AndAlso edPoint IsNot Nothing Then
                                    ' A side face matches when any of its curves has the same
                                    ' endpoints as any hole curve, in either direction; the first
                                    ' such face is used.
                                    If (sPoint.IsAlmostEqualTo(stPoint) AndAlso ePoint.IsAlmostEqualTo(edPoint)) OrElse
                                       (ePoint.IsAlmostEqualTo(stPoint) AndAlso sPoint.IsAlmostEqualTo(edPoint)) Then
                                        bIsFindHoleCurveArr = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If bIsFindHoleCurveArr = True Then Exit For
                        Next
                        If bIsFindHoleCurveArr = True Then Exit For
                    End If
                Next
                If bIsFindHoleCurveArr = True Then
                    holeCurveArr = curveArr
                    Exit For
                End If
            End If
        Next
        If holeCurveArr IsNot Nothing Then
            ' The height is the Z extent of the matched face's curve endpoints, converted from
            ' feet, e.g. endpoints at Z 1 and 3 give 2 × 0.3048 = 0.6096.
            Dim maxZ As Double = Integer.MinValue
            Dim minZ As Double = Integer.MaxValue
            Dim tmpSp As XYZ = Nothing
            Dim tmpEp As XYZ = Nothing
            For Each curve As Curve In holeCurveArr
                tmpSp = curve.GetEndPoint(0)
                tmpEp = curve.GetEndPoint(1)
                If tmpSp IsNot Nothing AndAlso tmpEp IsNot Nothing Then
                    If maxZ < tmpSp.Z Then maxZ = tmpSp.Z
                    If maxZ < tmpEp.Z Then maxZ = tmpEp.Z
                    If minZ > tmpSp.Z Then minZ = tmpSp.Z
                    If minZ > tmpEp.Z Then minZ = tmpEp.Z
                End If
            Next
            Return Abs(maxZ - minZ) * 0.3048
        Else
            Return 0
        End If
    End Function


    ''' <summary>
    ''' 获取集水井孔洞内的穿墙排水沟和地面板，并重新设置集水井的板的厚度与底板的厚度
    ''' </summary>
    ''' <param name="jsj"></param>
    ''' <param name="colCrossMtj"></param>
    ''' <param name="colHole"></param>
    ''' <param name="mtjPly"></param>
    ''' <param name="dcPly"></param>
    Private Sub GetJSJHoleMtjAndDcPly(ByVal jsj As Element, ByVal colCrossMtj As Collection, ByVal colHole As Collection, ByRef mtjPly As Double, ByRef dcPly As Double)
        ' A FamilyInstance hosted on a Floor takes both values from the host. A host of another
        ' type leaves mtjPly and dcPly unchanged. No host, or a non-FamilyInstance, falls back to
        ' the hole-overlap search.
        If TypeOf jsj Is FamilyInstance Then
            Dim jsjHost As Element = TryCast(jsj, FamilyInstance).Host
            If jsjHost IsNot Nothing Then
                If TypeOf jsjHost Is Floor Then
                    mtjPly = MemoryProperDataClass.GetBoardPlyByType(m_doc, jsjHost)
                    GetFoundationDcParam(jsjHost, dcPly, 0, Nothing)
                End If
            Else
                GetJSJHoleMtjAndDcPlyNotHost(colCrossMtj, colHole, mtjPly, dcPly)
            End If
        Else
            GetJSJHoleMtjAndDcPlyNotHost(colCrossMtj, colHole, mtjPly, dcPly)
        End If
    End Sub

    Private Sub GetJSJHoleMtjAndDcPlyNotHost(ByVal colCrossMtj As Collection, ByVal colHole As Collection, ByRef mtjPly As Double, ByRef dcPly As Double)
        ' If no hole and crossing element pass the test, mtjPly and dcPly keep their incoming
        ' values.
        If colHole IsNot Nothing AndAlso colHole.Count <> 0 AndAlso colCrossMtj IsNot Nothing AndAlso colCrossMtj.Count <> 0 Then
            If colHole IsNot Nothing AndAlso colHole.Count <> 0 AndAlso colCrossMtj IsNot Nothing AndAlso colCrossMtj.Count <> 0 Then
                Dim isFind As Boolean = False
                For Each curveArr As CurveArray In colHole
                    Dim tmpColCurveArr As Collection = CalcTransform.TransformCurveArrayToLineArcCollection(curveArr)
                    If tmpColCurveArr Is Nothing OrElse tmpColCurveArr.Count = 0 Then Continue For
                    Dim holeGraphy As GraphicsBlock = Nothing
                    Graphics2D.GetGraphyByObjCol(tmpColCurveArr, holeGraphy)
                    If holeGraphy Is Nothing Then
                        Continue For
                    End If
                    For Each elem As Element In colCrossMtj
                        Dim elemGraphy As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(elem)
                        If elemGraphy Is Nothing Then Continue For
                        ' The first pair passing IsOverGraphy1, in hole order and then element
                        ' order, supplies both values, and both loops stop.
                        If IsOverGraphy1(holeGraphy, elemGraphy) Then
                            mtjPly = MemoryProperDataClass.GetBoardPlyByType(m_doc, elem)
                            GetFoundationDcParam(elem, dcPly, 0, Nothing)
                            isFind = True
                            Exit For
                        End If
                    Next
                    If isFind Then Exit For
                Next
            End If
        End If
    End Sub

    Private Function GetJSJZMSolid(ByVal colCurZmElem As Collection) As Solid
        If colCurZmElem Is Nothing OrElse colCurZmElem.Count = 0 Then Return Nothing
        ' Collection is 1-based, so Item(1) is its first element; that element is passed along
        ' with the whole collection to build the union.
        Return Intersect.GetUnionSolid(colCurZmElem.Item(1), colCurZmElem)
    End Function

#End Region

End Class
