' Turns Revit element geometry into the 2D GraphicsBlock and UnionBlock outlines that the rebar
' tools use, and places picked points against those outlines. CreateCxToolElement gathers closed
' outlines from the element's non-vertical faces. It stores them in a CxToolElement together with
' the element and its bounding box. GetPlaneViewData and GetCutViewData slice the element's solids
' with a horizontal or a vertical rectangle (GetPlanViewSolid, GetCutViewSolid,
' GetCutPlanarFacesBySolids), keep the faces that lie on the cutting plane, and flatten their edge
' loops into millimetre outlines; the vertical cut is first laid into the XY plane by
' GetTransformCoordinate. Both also map each visible section curve to a 1-based planar-face number
' of the element's first solid, while FindTheNearestEdge, FindTheNewStartPoint and IsSidePoint
' work on finished outlines to pick an edge or snap a point onto it.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices

Imports System
Imports System.Math

Imports System.Windows.Forms
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Structure
Imports CadLib.GraphicsBlock
Imports RebarEngine
Imports CadLib.RevitLib
Imports CadLib.MathLib
Imports CadLib
Imports ElevationLib
Imports CadLib.PubModule
Imports RevitGeometryLib
Imports CadLib.RebarGeometry
Imports RevitTranCxSolid
Imports RevitCXConversionLib
Imports CXSolidClass
Imports RebarEngine.CxTool
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath

Public Class CxToolClass

    ''' <summary>
    ''' Fills pTElem in place, so it must already be an instance because its fields are written
    ''' through With. The result is True in every case. When GetCloseObjsAndLineObjfs finds nothing,
    ''' closeObjs and lineObjfs are set to empty lists. Box is the Revit bounding box of the same
    ''' element, converted to the Cx type.
    ''' </summary>
    Public Shared Function CreateCxToolElement(ByVal m_doc As Document, ByVal ele As Element, ByRef pTElem As CxToolElement) As Boolean
        Dim rvtLayerElem As Element = Nothing
        Dim planarFaces As List(Of PlanarFace) = Nothing

        ' 获取创建队形顺序的面
        planarFaces = GeometryGraphy.GetElementAllUpDownFaces(m_doc, m_doc.Application, ele)

        '获取属性取材
        rvtLayerElem = ele

        '获取封闭范围线
        Dim mCloseObjs As New List(Of UnionBlock)
        Dim mLineObjfs As New List(Of UnionBlock)
        Call GetCloseObjsAndLineObjfs(planarFaces, mCloseObjs, mLineObjfs)

        '获取坐标范围
        With pTElem
            .closeObjs = mCloseObjs
            .lineObjfs = mLineObjfs
            .Elem = rvtLayerElem
            Dim rvtBox As BoundingBoxXYZ = RebarGeometry.CreateBoundingBoxXYZByElement(rvtLayerElem)
            .Box = TransformCxAndRvt.RvtBoundingBoxXYZToCxBoundingBox(rvtBox)
        End With
        Return True
    End Function

    ''' <summary>
    ''' Builds one list of outline unions per non-vertical face, then merges them with duplicates
    ''' removed. Both output lists receive exactly the same unions in the same order, because a
    ''' union goes into mLineObjfs only when it was also added to mCloseObjs. Returns False when no
    ''' face passes GetFaceByNormal. The caller's lists are appended to, not cleared.
    ''' </summary>
    Private Shared Function GetCloseObjsAndLineObjfs(ByVal listPF As List(Of PlanarFace), ByRef mCloseObjs As List(Of UnionBlock), ByRef mLineObjfs As List(Of UnionBlock)) As Boolean
        Dim planarFaces As List(Of PlanarFace) = GetFaceByNormal(listPF)

        If planarFaces.Count = 0 Then Return False

        ' This ordering decides the order of both output lists, since deduplication below keeps
        ' the first copy of an outline.
        Call GraphicOperation.SortPlanarFace(planarFaces)

        '获取面最外边的封闭线
        Dim listEdgeLoop As New Collection
        For i As Integer = 0 To planarFaces.Count - 1
            Dim edgeloop As New Collection
            For Each temp As EdgeArray In planarFaces(i).EdgeLoops
                Dim outpoints() As GraphicsBlock = Nothing
                Call GraphyTransFormClass.GetFaceEdgeCol(temp, outpoints)

                edgeloop.Add(outpoints)
            Next

            listEdgeLoop.Add(edgeloop)
        Next

        If listEdgeLoop.Count = 0 Then Return False

        '封闭线包含的所有线

        Dim collControur As New Collection
        For Each faceLoops As Collection In listEdgeLoop
            Dim contour As New List(Of UnionBlock)
            ' VB Collection indexing is 1-based, hence 1 To Count. Each loop is overlaid into
            ' unions and only the first union is kept. Loops that yield no union are skipped, and
            ' a face whose loops all fail adds nothing.
            For i As Integer = 1 To faceLoops.Count
                Dim graArr() As GraphicsBlock = faceLoops(i)
                Dim unions() As UnionBlock = Nothing
                Call OverlayClass.GetOverGraphyObjs(GraphicsMathLib.PubModule.CadObj, graArr, unions)
                If unions Is Nothing Then Continue For
                contour.Add(unions(0))
            Next

            If contour.Count = 0 Then Continue For

            ' Puts the union with the largest area first, such as an outer boundary that encloses
            ' a hole, so that it is the first candidate from this face in the merge below.
            If contour.Count > 1 Then
                '获取 最大的面积的union
                Call SortCloseObjs(contour)
            End If

            collControur.Add(contour)
        Next

        If collControur Is Nothing Then Return False

        For i As Integer = 1 To collControur.Count
            Dim contour As List(Of UnionBlock) = collControur(i)
            For k As Integer = 0 To contour.Count - 1
                Dim temp As UnionBlock = contour(k)

                Dim bAdd As Boolean = True
                ' Each candidate is compared with every outline kept so far using IsSameGraphy, so
                ' an outline produced by several faces is stored once. The cost grows with the
                ' square of the number of outlines.
                If mCloseObjs.Count = 0 Then
                    mCloseObjs.Add(temp)
                Else
                    For Each temp2 As GraphicsBlock In mCloseObjs
                        If LayerObjectClass.IsSameGraphy(temp2, temp) Then
                            bAdd = False
                            Exit For
                        End If
                    Next

                    If bAdd Then mCloseObjs.Add(temp)
                End If

                ' Skipping here keeps the duplicate out of mLineObjfs as well, which keeps the two
                ' lists identical.
                If bAdd = False Then Continue For

                mLineObjfs.Add(temp)
            Next
        Next

        Return True
    End Function

    '对面 做法线向下的筛选
    Private Shared Function GetFaceByNormal(ByVal listFace As List(Of PlanarFace)) As List(Of PlanarFace)
        ' Keeps any face whose normal has a Z component larger than 0.001 in absolute value.
        ' Upward, downward and sloped faces all pass, and only vertical faces, whose normals are
        ' horizontal, are dropped. Example: a normal of (0, 0.0005, 1) passes, while (1, 0,
        ' 0.0005) does not.
        Dim faceByZ As New List(Of PlanarFace)

        For Each face As PlanarFace In listFace
            If Math.Abs(face.FaceNormal.Z) > 0.001 Then faceByZ.Add(face)
        Next

        Return faceByZ
    End Function

    ''' <summary>
    ''' Exchange sort into descending area order, done in place. Example with areas 2, 5, 3: k=0
    ''' swaps 2 and 5, giving 5, 2, 3; k=1 swaps 2 and 3, giving 5, 3, 2. CalcArea is recomputed on
    ''' every comparison. A list of zero or one item is left unchanged because the outer loop does
    ''' not run.
    ''' </summary>
    Private Shared Sub SortCloseObjs(ByRef objs As List(Of UnionBlock))
        For k As Integer = 0 To objs.Count - 2
            For i As Integer = k + 1 To objs.Count - 1
                If objs(k).CalcArea() < objs(i).CalcArea() Then
                    Dim temp As UnionBlock

                    temp = objs(k)
                    objs(k) = objs(i)
                    objs(i) = temp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns the combined bounding rectangle of all outlines through the ByRef arguments. The
    ''' first outline seeds all four values and later ones only widen them. With a Nothing or empty
    ''' list the arguments keep whatever the caller passed in.
    ''' </summary>
    Private Shared Sub GetOverlookMbr(ByVal closeObjs As List(Of UnionBlock), ByRef xMin As Double, ByRef xMax As Double,
                               ByRef yMin As Double, ByRef yMax As Double)
        If closeObjs Is Nothing Then Exit Sub

        For i As Integer = 0 To closeObjs.Count - 1
            Dim temp As UnionBlock = closeObjs(i)
            Dim mbr As MBRVar = GraphicOperation.GetObjMbr(temp)

            If i = 0 Then
                xMin = mbr.XMin
                xMax = mbr.XMax
                yMin = mbr.YMin
                yMax = mbr.YMax
            Else
                If mbr.XMin < xMin Then
                    xMin = mbr.XMin
                End If
                If mbr.XMax > xMax Then
                    xMax = mbr.XMax
                End If

                If mbr.YMin < yMin Then
                    yMin = mbr.YMin
                End If
                If mbr.YMax > yMax Then
                    yMax = mbr.YMax
                End If
            End If

        Next
    End Sub


    ''' <summary>
    ''' Builds plan-view data for a horizontal cut at level, given in millimetres. Returns Nothing
    ''' with errorMsg untouched when no solid meets the cutting slab. Returns Nothing with a message
    ''' when slabs exist but no section face qualifies. Outlines are flattened without a transform,
    ''' so they keep the model's X and Y converted to millimetres.
    ''' </summary>
    Public Shared Function GetPlaneViewData(ByVal pEle As Element, ByVal level As Double, ByRef errorMsg As String) As CutViewData
        Dim solidsCutDatas As List(Of CutData) = GetPlanViewSolid(pEle, level)

        If solidsCutDatas.Count = 0 Then Return Nothing

        Dim dicFace As New Dictionary(Of GraphicsBlock, Integer)
        '遮挡框外框
        Dim listCutPlane As New List(Of CxPlanarFace)
        Dim listOutlineObjpms As New List(Of GraphicsBlock)
        For i As Integer = 0 To solidsCutDatas.Count - 1
            Dim solidCut As CutData = solidsCutDatas(i)
            Dim rvtCutLine As XYZ = TransformCxAndRvt.CxXYZToRvtXYZ(solidCut.RePlane.Normal).Normalize
            For Each pl As PlanarFace In solidCut.ListPl
                ' The intersection solid lies on the side RePlane's normal points to, so its face
                ' on the cutting plane has an outward normal opposite to RePlane's normal. Only
                ' faces matching that within 0.01 and lying within 1 of the plane origin count as
                ' section faces. This excludes the far end of the 10-foot slab, which faces the
                ' other way.
                If pl.FaceNormal.IsAlmostEqualTo(-rvtCutLine, 0.01) = False Then Continue For
                '获取面到点的距离
                Dim ptToFaceDis As Double = GetPtToFace(pl, solidCut.RePlane.Origin)

                If ptToFaceDis > 1 Then Continue For
                '获取投影面的外轮廓线
                Dim objpms As List(Of GraphicsBlock) = GetGraphicsBlockByPlanarFace(pl, Nothing)
                Dim planarLine As CxPlanarFace = TransformCxAndRvt.RvtPlanarFaceToCxPlaneOutline(pl)
                listCutPlane.Add(planarLine)

                listOutlineObjpms.AddRange(objpms)
            Next
        Next

        '求面上所有面的轮廓线
        Dim listFacePlane As New List(Of CxPlanarFace)
        ' Visibility is tested against the planar faces of the first solid only. A face's position
        ' in listFacePlane plus one becomes the value stored in dicFace, so non-planar faces take
        ' no number.
        For Each faceItem As Face In GeometryGraphy.GetSolids(pEle)(0).Faces
            If TypeOf faceItem Is PlanarFace = False Then Continue For
            Dim pf As PlanarFace = faceItem
            Dim rvtLine As CxPlanarFace = TransformCxAndRvt.RvtPlanarFaceToCxPlaneOutline(pf)
            listFacePlane.Add(rvtLine)
        Next

        For i As Integer = 0 To listCutPlane.Count - 1
            Dim listCutLines As New List(Of CxCurve)
            Dim listRvtCurves As New List(Of Curve)

            '获取面的轮廓线
            For Each loopCurves As List(Of CxCurve) In listCutPlane(i).CurveLoops
                For Each cutCurve As CxCurve In loopCurves
                    listCutLines.Add(cutCurve)
                Next
            Next
            ' Every section curve is tested against every planar face. A curve visible on several
            ' faces gets a new GraphicsBlock key for each face, so one curve can produce several
            ' dicFace entries.
            For j As Integer = 0 To listFacePlane.Count - 1
                For k As Integer = 0 To listCutLines.Count - 1
                    If listFacePlane(j) Is Nothing Then Continue For

                    If listFacePlane(j).IsVisible(listCutLines(k), True) Then
                        Dim graphy As GraphicsBlock = CxGeometryLib.TransformCx2DAnd3D.CxCurveToGraphicsBlock(listCutLines(k))

                        dicFace.Add(graphy, j + 1)
                    End If
                Next
            Next

        Next

        If listOutlineObjpms.Count = 0 Then
            errorMsg = "选择的构件存在形体计算缺陷，计算无结果！"
            Return Nothing
        End If

        Dim planeData As New CutViewData
        planeData.ListLineObjpm = listOutlineObjpms
        ' Only the first slab's plane is reported, although outlines from all cut solids are
        ' merged into ListLineObjpm.
        planeData.CxPlane = solidsCutDatas(0).RePlane

        planeData.DicFaceOutline = dicFace
        Return planeData
    End Function

    ''' <summary>
    ''' Makes a rectangle at height level that covers the element's bounding box, enlarged by 20
    ''' through ExpandBoundingBoxXYZ, then cuts every solid with it. level arrives in millimetres
    ''' and is divided by 304.8 to get Revit's internal feet; for example, 3000 mm becomes about
    ''' 9.843 ft.
    ''' </summary>
    Private Shared Function GetPlanViewSolid(ByVal pEle As Element, ByVal level As Double) As List(Of CutData)
        Dim solids() As Solid = GeometryGraphy.GetSolids(pEle)
        Dim eleBox As BoundingBoxXYZ = RebarGeometry.CreateBoundingBoxXYZByElement(pEle)

        eleBox = RebarGeometry.ExpandBoundingBoxXYZ(eleBox, 20)
        level = level / 304.8

        ' The corners run Min,Min then Max,Min then Max,Max then Min,Max. Each Line therefore
        ' starts where the previous one ended, which CurveLoop needs in order to form a closed
        ' loop.
        Dim tlxyz As XYZ = New XYZ(eleBox.Min.X, eleBox.Min.Y, level)
        Dim trxyz As XYZ = New XYZ(eleBox.Max.X, eleBox.Min.Y, level)
        Dim brxyz As XYZ = New XYZ(eleBox.Max.X, eleBox.Max.Y, level)
        Dim blxyz As XYZ = New XYZ(eleBox.Min.X, eleBox.Max.Y, level)
        Dim cutplaneCurveLoop As New CurveLoop
        cutplaneCurveLoop.Append(Line.CreateBound(tlxyz, trxyz))
        cutplaneCurveLoop.Append(Line.CreateBound(trxyz, brxyz))
        cutplaneCurveLoop.Append(Line.CreateBound(brxyz, blxyz))
        cutplaneCurveLoop.Append(Line.CreateBound(blxyz, tlxyz))

        '获取切割后的面和面法向
        Dim solidsCutDatas As List(Of CutData) = GetCutPlanarFacesBySolids(solids, cutplaneCurveLoop)

        Return solidsCutDatas
    End Function

    '获取切割视图
    Public Shared Function GetCutViewData(ByVal pEle As Element, ByVal pt1 As CxXYZ, ByVal pt2 As CxXYZ) As CutViewData
        ' Convenience overload: the Z of both points is ignored and any error message is
        ' discarded, so callers only see Nothing on failure.
        Dim pntD1 As New PointDouble(pt1.X, pt1.Y)
        Dim pntD2 As New PointDouble(pt2.X, pt2.Y)

        Dim errorMsg As String = Nothing
        Return GetCutViewData(pEle, pntD1, pntD2, errorMsg)
    End Function

    ''' <summary>
    ''' Returns the distance from pt to the plane through the face origin spanned by the face's
    ''' normalized X and Y vectors. The face boundary plays no part, so a point on that plane but
    ''' beside the face gives zero.
    ''' </summary>
    Private Shared Function GetPtToFace(ByVal pf As PlanarFace, ByVal pt As CxXYZ) As Double
        Dim origin As CxXYZ = TransformCxAndRvt.RvtXYZToCxXYZ(pf.Origin)
        Dim localXVector As CxXYZ = TransformCxAndRvt.RvtXYZToCxXYZ(pf.XVector).Normalize
        Dim localYVector As CxXYZ = TransformCxAndRvt.RvtXYZToCxXYZ(pf.YVector).Normalize
        Dim RePlane As CxPlane = New CxPlane(origin, localXVector, localYVector)

        Return RePlane.GetProjectDistance(pt)
    End Function

    '获取切割视图
    Public Shared Function GetCutViewData(ByVal pEle As Element, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByRef errorMsg As String) As CutViewData
        ' 首先针对两个点 获取切割视图的实体,实体 不会发生点的变化

        If IsSamePoint(pt1, pt2, 5) Then
            errorMsg = "起点与终点重叠无法创建模型"
            Return Nothing
        End If

        Dim solidsCutDatas As List(Of CutData) = GetCutViewSolid(pEle, pt1, pt2)
        If solidsCutDatas.Count = 0 Then
            errorMsg = "选择的构件存在形体计算缺陷，计算无结果！"
            Return Nothing
        End If

        Dim uplist As New List(Of PlanarFace)

        '选取一个面 通过坐标转换 获取隐藏面集合
        Dim listOutlineObjpms As New List(Of GraphicsBlock)
        Dim planeFace As PlanarFace = Nothing
        Dim ts As Transform = Nothing
        Dim dicFace As New Dictionary(Of GraphicsBlock, Integer)
        '遮挡框外框
        Dim listCutPlane As New List(Of CxPlanarFace)
        Dim listFaces As New List(Of PlanarFace)

        Dim z As Double

        For Each solidCut As CutData In solidsCutDatas
            Dim rvtCutLine As XYZ = TransformCxAndRvt.CxXYZToRvtXYZ(solidCut.RePlane.Normal).Normalize
            For j As Integer = 0 To solidCut.ListPl.Count - 1
                Dim pf As PlanarFace = solidCut.ListPl(j)
                If pf.FaceNormal.IsAlmostEqualTo(-rvtCutLine, 0.01) = False Then Continue For
                '获取面到点的距离
                Dim ptToFaceDis As Double = GetPtToFace(pf, solidCut.RePlane.Origin)

                If ptToFaceDis > 1 Then Continue For

                ' ts is computed once and reused for every later face. It is set whenever any
                ' outline is produced, which the empty-outline check below relies on.
                If planeFace Is Nothing Then
                    planeFace = pf
                    ts = GetTransformCoordinate(planeFace)
                End If

                ' 获取原点所在的Z
                z = ts.OfPoint(planeFace.Origin).Z * 304.8

                '获取投影面的外轮廓线
                Dim objpms As List(Of GraphicsBlock) = GetGraphicsBlockByPlanarFace(pf, ts)
                Dim planarLine As CxPlanarFace = TransformCxAndRvt.RvtPlanarFaceToCxPlaneOutline(pf)
                ' listCutPlane and listFaces are appended together, so index i refers to the same
                ' face in both lists in the loop below.
                listCutPlane.Add(planarLine)
                listFaces.Add(pf)
                listOutlineObjpms.AddRange(objpms)
            Next
        Next

        '求面上所有面的轮廓线
        Dim listFacePlane As New List(Of CxPlanarFace)
        For Each faceItem As Face In GeometryGraphy.GetSolids(pEle)(0).Faces
            If TypeOf faceItem Is PlanarFace = False Then Continue For
            Dim pf As PlanarFace = faceItem
            Dim rvtLine As CxPlanarFace = TransformCxAndRvt.RvtPlanarFaceToCxPlaneOutline(pf)
            listFacePlane.Add(rvtLine)
        Next

        For i As Integer = 0 To listCutPlane.Count - 1
            Dim listCutLines As New List(Of CxCurve)
            Dim listRvtCurves As New List(Of Curve)

            '获取面的轮廓线
            For Each loopCurves As List(Of CxCurve) In listCutPlane(i).CurveLoops
                For Each cutCurve As CxCurve In loopCurves
                    listCutLines.Add(cutCurve)
                Next
            Next

            For Each rvtLoop As CurveLoop In listFaces(i).GetEdgesAsCurveLoops
                For Each edgeCurve As Curve In rvtLoop
                    listRvtCurves.Add(edgeCurve)
                Next
            Next


            For j As Integer = 0 To listFacePlane.Count - 1
                For k As Integer = 0 To listCutLines.Count - 1
                    If listFacePlane(j) Is Nothing Then Continue For

                    If listFacePlane(j).IsVisible(listCutLines(k), True) Then
                        ' Visible curves are pushed through ts so they land in the same flattened
                        ' frame as ListLineObjpm. OfCurve gives Nothing for any curve kind other
                        ' than a line or an arc.
                        Dim patchedCurve As CxCurve = OfCurve(ts, listCutLines(k))
                        Dim graphy As GraphicsBlock = CxGeometryLib.TransformCx2DAnd3D.CxCurveToGraphicsBlock(patchedCurve)

                        dicFace.Add(graphy, j + 1)
                    End If
                Next
            Next

        Next

        If listOutlineObjpms.Count = 0 Then
            ' Reached when no section face lay on the cutting plane. ts is still Nothing at this
            ' point, so this check must stay ahead of the transform conversion below.
            errorMsg = "选择的构件存在形体计算缺陷，计算无结果！"
            Return Nothing
        End If

        Dim viewData As New CutViewData
        viewData.ListLineObjpm = listOutlineObjpms
        viewData.Z = z
        viewData.TsRvt = ts
        viewData.CxPlane = solidsCutDatas(0).RePlane
        viewData.DicFaceOutline = dicFace
        ' TsRvt and TransForm hold the same transform, in Revit and Cx form.
        viewData.TransForm = TransformCxAndRvt.RvtTransformToCxTransform(ts)

        Return viewData
    End Function

    ''' <summary>
    ''' Re-creates a line from its transformed end points, or an arc from its transformed start, end
    ''' and the point at parameter 0.5. Three points fix a unique circle, and a transform made of
    ''' rotations, reflections and translations, as GetTransformCoordinate builds, maps an arc to an
    ''' arc, so the rebuilt arc matches the moved curve. Any other CxCurve type returns Nothing.
    ''' </summary>
    Public Shared Function OfCurve(ByVal pTs As Transform, ByVal curve As CxCurve) As CxCurve
        Dim patchCurve As CxCurve = Nothing
        If TypeOf curve Is CxLine Then
            Dim bXyz As CxXYZ = OfPoint(pTs, curve.Starxyz)
            Dim eXyz As CxXYZ = OfPoint(pTs, curve.Endxyz)

            patchCurve = New CxLine(bXyz, eXyz)
        ElseIf TypeOf curve Is CxArc Then
            Dim bXyz As CxXYZ = OfPoint(pTs, curve.Starxyz)
            Dim eXyz As CxXYZ = OfPoint(pTs, curve.Endxyz)
            Dim mxYz As CxXYZ = OfPoint(pTs, curve.Evaluate(0.5))

            patchCurve = New CxArc(bXyz, eXyz, mxYz)
        End If

        Return patchCurve
    End Function

    ''' <summary>
    ''' Converts the Cx point to a Revit XYZ and back so that a Revit Transform can be applied to
    ''' it.
    ''' </summary>
    Public Shared Function OfPoint(ByVal pTs As Transform, ByVal pt As CxXYZ) As CxXYZ
        Dim rvtTemp As XYZ = TransformCxAndRvt.CxXYZToRvtXYZ(pt)
        Dim rvtTemp3 As XYZ = pTs.OfPoint(rvtTemp)
        Dim cxTemp3 As CxXYZ = TransformCxAndRvt.RvtXYZToCxXYZ(rvtTemp3)

        Return cxTemp3
    End Function

    ''' <summary>
    ''' Applies the transform when one is given, then drops Z and converts feet to millimetres.
    ''' Example: (1, 2, 5) ft with no transform gives (304.8, 609.6).
    ''' </summary>
    Private Shared Function TransformOfPoint(ByVal Transform As Transform, ByVal pt As XYZ) As PointDouble
        Dim transformPt As XYZ = pt
        If Transform IsNot Nothing Then
            transformPt = Transform.OfPoint(pt)
        End If
        Return New PointDouble(transformPt.X * 304.8, transformPt.Y * 304.8)

    End Function

    ''' <summary>
    ''' Returns one closed GraphicsBlock per edge loop of the face, so a face with a hole yields
    ''' separate blocks for the outer boundary and the hole. Straight edges become segments. Arcs,
    ''' Hermite splines and ellipses are reduced by GetCurveBolock to a segment or a three-point
    ''' arc. Other edge kinds are left out of the loop.
    ''' </summary>
    Private Shared Function GetGraphicsBlockByPlanarFace(ByVal pf As PlanarFace, ByVal ts As Transform) As List(Of GraphicsBlock)
        '考虑如果面有洞的情况,上面的创建的数据有错误
        Dim listObjs As New List(Of GraphicsBlock)
        For Each edgeLoop As CurveLoop In pf.GetEdgesAsCurveLoops
            Dim contour As New Collection

            For Each edgeCurve As Curve In edgeLoop
                If TypeOf edgeCurve Is Line Then
                    Dim rvtLine As Line = edgeCurve
                    Dim bPt As PointDouble = TransformOfPoint(ts, rvtLine.GetEndPoint(0))
                    Dim ePt As PointDouble = TransformOfPoint(ts, rvtLine.GetEndPoint(1))
                    Dim cadline As GraphicsBlock = LayerObjectClass.ConstructGraphy(bPt, ePt)
                    contour.Add(cadline)
                ElseIf TypeOf edgeCurve Is Arc Then


                    Dim arcBlock As GraphicsBlock = GetCurveBolock(ts, edgeCurve)
                    If arcBlock IsNot Nothing Then contour.Add(arcBlock)
                ElseIf TypeOf edgeCurve Is HermiteSpline Then
                    Dim splineBlock As GraphicsBlock = GetCurveBolock(ts, edgeCurve)
                    If splineBlock IsNot Nothing Then contour.Add(splineBlock)

                ElseIf TypeOf edgeCurve Is Autodesk.Revit.DB.Ellipse Then


                    Dim ellipseBlock As GraphicsBlock = GetCurveBolock(ts, edgeCurve)
                    If ellipseBlock IsNot Nothing Then contour.Add(ellipseBlock)
                Else

                    Continue For
                End If
            Next

            '构建闭合框
            Dim listGraphy As New List(Of GraphicsBlock)

            ' contour is 1-based. Only PolyLineBlock and ArcBlock items are passed on to
            ' ConstructGraphy, and any other block type built above is dropped.
            For i As Integer = 1 To contour.Count
                Dim obj As Object = contour(i)
                If TypeOf obj Is PolyLineBlock Then
                    Dim tmpPL As PolyLineBlock = contour(i)
                    listGraphy.Add(tmpPL)
                ElseIf TypeOf obj Is ArcBlock Then
                    Dim arcItem As ArcBlock = obj
                    listGraphy.Add(arcItem)
                End If
            Next
            If listGraphy.Count = 0 Then Continue For

            Dim objpm As GraphicsBlock = LayerObjectClass.ConstructGraphy(listGraphy.ToArray)

            If objpm Is Nothing Then Continue For

            '消除重叠线
            Dim unionObjpm As GraphicsBlock = Nothing
            ' Loops that fail to build or to union are skipped without any report, so the returned
            ' list can be shorter than the face's loop count.
            Call LayerObjectClass.UionObjToUnion(objpm, unionObjpm)

            If unionObjpm Is Nothing Then Continue For

            listObjs.Add(unionObjpm)
        Next

        Return listObjs
    End Function

    ''' <summary>
    ''' Approximates any curve by the shape through its start, its end and its normalized midpoint.
    ''' If the midpoint lies on the chord (IsOnLine), a straight segment is made; otherwise a
    ''' three-point arc. Example: a quarter circle of radius 1 ft from (1,0) to (0,1) has its
    ''' midpoint near (0.707, 0.707) ft, off the chord. That gives an arc through (304.8, 0),
    ''' (215.5, 215.5) and (0, 304.8) mm.
    ''' </summary>
    Private Shared Function GetCurveBolock(ByVal ts As Transform, ByVal c As Curve) As GraphicsBlock
        Dim beginpt As PointDouble = TransformOfPoint(ts, c.GetEndPoint(0))
        Dim endpt As PointDouble = TransformOfPoint(ts, c.GetEndPoint(1))
        Dim midPt As PointDouble = TransformOfPoint(ts, c.Evaluate(0.5, True))

        Dim arcBlock As GraphicsBlock = Nothing

        '判断是否在直线上
        If IsOnLine(midPt, beginpt, endpt) Then
            arcBlock = LayerObjectClass.ConstructGraphy(beginpt, endpt)

        Else
            arcBlock = LayerObjectClass.ConstructGraphy(beginpt, endpt, midPt)
        End If

        Return arcBlock
    End Function

    ''' <summary>
    ''' Builds a vertical rectangle whose plan trace is the line from sPt to ePt, running from 100
    ''' below the element's bottom height to 100 above its top, and cuts every solid with it. The
    ''' heights come from GetQFAbsoluteUDHeight, which is given the shared document fields
    ''' PubModule.m_doc and FuncIxreVik.PubModule.doc, so those must be set before this runs.
    ''' </summary>
    Private Shared Function GetCutViewSolid(ByVal pEle As Element, ByVal sPt As PointDouble, ByVal ePt As PointDouble) As List(Of CutData)

        Dim solids() As Solid = GeometryGraphy.GetSolids(pEle)

        '根据首点与 尾点 绘制矩形框
        '上面
        Dim topHeight As Double
        Dim bottomHeigth As Double
        MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, FuncIxreVik.PubModule.doc.Application, pEle, bottomHeigth, topHeight)

        ' The top edge runs from sPt to ePt and the bottom edge from ePt to sPt. The side lines
        ' join the bottom end to the top start, and the top end to the bottom start. Appended as
        ' bottom, left, top, right, the four lines form one continuous closed loop.
        Dim tLine As Line = CType(GraphicOperation.PointDoubleToCurve(sPt, ePt, topHeight + 100, Nothing), Line)
        Dim bLine As Line = CType(GraphicOperation.PointDoubleToCurve(ePt, sPt, bottomHeigth - 100, Nothing), Line)

        Dim lLine As Line = Line.CreateBound(bLine.GetEndPoint(1), tLine.GetEndPoint(0))
        Dim rLine As Line = Line.CreateBound(tLine.GetEndPoint(1), bLine.GetEndPoint(0))

        Dim cutplaneCurveLoop As New CurveLoop
        cutplaneCurveLoop.Append(bLine)
        cutplaneCurveLoop.Append(lLine)
        cutplaneCurveLoop.Append(tLine)
        cutplaneCurveLoop.Append(rLine)

        Dim solidsCutDatas As List(Of CutData) = GetCutPlanarFacesBySolids(solids, cutplaneCurveLoop)

        Return solidsCutDatas
    End Function

    ''' <summary>
    ''' Intersects each solid with a 10-foot extrusion of the loop along the loop plane's normal. If
    ''' that misses, it tries the opposite side and records the flipped plane, so RePlane's normal
    ''' always points into the kept slab. Solids missed both ways are skipped, so the result may be
    ''' shorter than solids, or empty. Only the planar faces of each intersection are kept.
    ''' </summary>
    Private Shared Function GetCutPlanarFacesBySolids(ByVal solids() As Solid, ByVal curveLoop1 As CurveLoop) As List(Of CutData)
        Dim cutTool As New List(Of CurveLoop)
        cutTool.Add(curveLoop1)
        '平铺的面个数
        Dim solidsCutDatas As New List(Of CutData)

        For Each solidItem As Solid In solids
            ' Recomputed for each solid so that a flip made for an earlier solid does not carry
            ' over.
            Dim rvtPlane As Plane = curveLoop1.GetPlane
            Dim extrusion As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(cutTool, rvtPlane.Normal, 10)
            Dim newSolid As Solid = BooleanOperationsUtils.ExecuteBooleanOperation(solidItem, extrusion, BooleanOperationsType.Intersect)
            If newSolid Is Nothing OrElse newSolid.Volume = 0 Then
                rvtPlane = RevitLib.RevitVersionClass.CreateByNormalAndOrigin(rvtPlane.Normal * -1, rvtPlane.Origin)
                extrusion = GeometryCreationUtilities.CreateExtrusionGeometry(cutTool, rvtPlane.Normal, 10)
                newSolid = BooleanOperationsUtils.ExecuteBooleanOperation(solidItem, extrusion, BooleanOperationsType.Intersect)
            End If
            If newSolid Is Nothing OrElse newSolid.Volume = 0 Then Continue For

            Dim solidCut As New CutData
            Dim facearr As FaceArray = newSolid.Faces
            For i As Integer = 0 To facearr.Size - 1
                If TypeOf facearr(i) Is PlanarFace = False Then Continue For
                solidCut.ListPl.Add(facearr(i))
            Next

            '转换坐标系
            solidCut.RePlane = TransformCxAndRvt.RvtPlaneToCxPlane(rvtPlane)

            solidsCutDatas.Add(solidCut)
        Next

        Return solidsCutDatas
    End Function

    ''' <summary>
    ''' Result of cutting one solid: its planar faces after the intersection, and the cutting plane
    ''' oriented toward the slab.
    ''' </summary>
    Private Class CutData
        Public ListPl As New List(Of PlanarFace)
        Public RePlane As CxPlane
    End Class

    ''' <summary>
    ''' Builds a transform that lays the face flat in XY. A 90 degree turn about FaceNormal cross Z
    ''' turns a horizontal normal onto +Z; for example, normal (1,0,0) gives the axis (0,-1,0), and
    ''' the turn takes (1,0,0) to (0,0,1). A translation by minus the face origin is combined with
    ''' it. The remaining steps spin about Z to line the face axes up with world X and Y.
    ''' GetCutViewData passes faces of a vertical cut, whose normals are horizontal.
    ''' </summary>
    Private Shared Function GetTransformCoordinate(ByVal planarFace As PlanarFace) As Transform
        Dim vec As XYZ = XYZ.Zero - planarFace.Origin
        '的适量转换为0点

        Dim trans As Transform = Transform.CreateTranslation(vec)
        Dim rotateLine As XYZ = planarFace.FaceNormal.CrossProduct(XYZ.BasisZ).Normalize
        ' In a Revit Transform product the right operand is applied first, so points are rotated
        ' and then translated.
        Dim rotateTransform As Transform = trans * Transform.CreateRotationAtPoint(rotateLine, Math.PI / 2, XYZ.Zero)

        '求旋转后的坐标系是否和X平行，并求方向向量
        Dim curX As XYZ = rotateTransform.OfVector(planarFace.XVector)
        Dim curY As XYZ = rotateTransform.OfVector(planarFace.YVector)
        Dim resultZ As XYZ = curX.CrossProduct(curY).Normalize
        Dim resultTransform As Transform

        #Region "Z是不是和XYZ平行"
        ' When the rotated face axes stay right-handed (X cross Y is +Z), the rotated X axis is
        ' turned onto world +X; otherwise the rotated Y axis is. The sign comes from the cross
        ' product with world X: for curX (0,-1,0), curX cross X is +Z and the angle is 90 degrees,
        ' so a +90 turn maps it to (1,0,0). If curX already lies along plus or minus X, the cross
        ' product is zero and the else branch turns by 0 or -180 degrees.
        If resultZ.IsAlmostEqualTo(XYZ.BasisZ) Then
            Dim resultCorssX As XYZ = curX.CrossProduct(XYZ.BasisX).Normalize
            Dim resultAngleX As Double = curX.AngleTo(XYZ.BasisX)
            If resultCorssX.IsAlmostEqualTo(XYZ.BasisZ) Then
                Dim rotateXTransform As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, resultAngleX, XYZ.Zero)
                resultTransform = rotateXTransform * rotateTransform
            Else
                Dim rotateXTransform As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, -resultAngleX, XYZ.Zero)
                resultTransform = rotateXTransform * rotateTransform
            End If

            '如果原始X和Y是反向坐标系
            If planarFace.XVector.IsAlmostEqualTo(XYZ.BasisZ) Then
                Dim flipTransform As Transform = Transform.CreateReflection(RevitLib.RevitVersionClass.NewPlane(New XYZ(1, -1, 0), XYZ.Zero))
                resultTransform = flipTransform * resultTransform
            ElseIf planarFace.XVector.IsAlmostEqualTo(-XYZ.BasisZ) Then
                Dim flipTransform As Transform = Transform.CreateReflection(RevitLib.RevitVersionClass.NewPlane(New XYZ(1, 1, 0), XYZ.Zero))
                resultTransform = flipTransform * resultTransform
            ElseIf planarFace.YVector.IsAlmostEqualTo(-XYZ.BasisZ) Then
                Dim flipTransform As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, Math.PI, XYZ.Zero)
                resultTransform = flipTransform * resultTransform
            End If

        Else
            Dim resultCorssY As XYZ = curY.CrossProduct(XYZ.BasisX).Normalize
            Dim resultAngleY As Double = curY.AngleTo(XYZ.BasisX)
            If resultCorssY.IsAlmostEqualTo(XYZ.BasisZ) Then
                Dim rotateXTransform As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, resultAngleY, XYZ.Zero)
                resultTransform = rotateXTransform * rotateTransform
            Else
                Dim rotateXTransform As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, -resultAngleY, XYZ.Zero)
                resultTransform = rotateXTransform * rotateTransform
            End If

            '修改由于X和Y是反向坐标系 导致x，y无法和 z垂直产生的错误
            '如果原始X和Y是反向坐标系

            If planarFace.YVector.IsAlmostEqualTo(XYZ.BasisZ) Then
                Dim flipTransform As Transform = Transform.CreateReflection(RevitLib.RevitVersionClass.NewPlane(New XYZ(1, -1, 0), XYZ.Zero))
                resultTransform = flipTransform * resultTransform
            ElseIf planarFace.YVector.IsAlmostEqualTo(-XYZ.BasisZ) Then
                Dim flipTransform As Transform = Transform.CreateReflection(RevitLib.RevitVersionClass.NewPlane(New XYZ(1, 1, 0), XYZ.Zero))
                resultTransform = flipTransform * resultTransform
            ElseIf planarFace.XVector.IsAlmostEqualTo(-XYZ.BasisZ) Then
                Dim flipTransform As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, Math.PI, XYZ.Zero)
                resultTransform = flipTransform * resultTransform
            End If

        End If
        #End Region

        Return resultTransform
    End Function

    ''' <summary>
    ''' Returns the 1-based index, within the UnionBlock's data, of the straight edge nearest oPt,
    ''' or -1 when oPt is not inside obj; for an inside point, obj must be a UnionBlock or the cast
    ''' fails. A point within 1 of an edge end on both axes returns that edge at once. Otherwise an
    ''' edge counts only when the perpendicular foot lies on the segment. On equal distance the
    ''' later edge wins because the test is less-or-equal, and edges 10000 or more away are never
    ''' chosen.
    ''' </summary>
    Public Shared Function FindTheNearestEdge(ByVal oPt As PointDouble, ByVal obj As GraphicsBlock) As Integer
        '找到点所在的 最小 union块
        Dim result As Integer = -1
        If OverlayClass.IsPointInGraphy(obj, oPt) Then
            Dim smallDis As Double = 10000
            For i As Integer = 1 To CType(obj, UnionBlock).data.Count
                Dim objPm As GraphicsBlock = CType(obj, UnionBlock).data(i)
                If TypeOf objPm Is PolyLineBlock = False Then Continue For
                '点到直线的垂足
                Dim startPt0 As PointDouble = Nothing
                Dim endPtO As PointDouble = Nothing
                objPm.GetBegEndPoint(startPt0, endPtO)
                If IsSidePoint(oPt, startPt0, endPtO) Then
                    smallDis = 0
                    result = i
                    Exit For
                Else
                    '点到直线的垂足
                    Dim ptDis As Double
                    Dim sectpt As PointDouble = NormalLineInterSect(oPt, startPt0, endPtO)
                    ptDis = CalcDistance(sectpt, oPt)
                    If i = 1 Then
                        If IsOnSect(sectpt, startPt0, endPtO) Then
                            smallDis = ptDis
                            result = i
                        Else
                            smallDis = 10000
                            result = -1
                        End If

                    Else
                        If ptDis <= smallDis _
                            AndAlso IsOnSect(sectpt, startPt0, endPtO) Then
                            smallDis = ptDis
                            result = i
                        End If
                    End If
                End If
            Next

        End If

        Return result
    End Function

    ''' <summary>
    ''' Snaps a point lying outside obj onto its outline; a point inside is returned unchanged. The
    ''' case is chosen by where oPt falls relative to obj's bounding rectangle, and the four
    ''' in-or-out combinations of X and Y cover every point. If no candidate is found, the default
    ''' PointDouble is returned. obj must be a UnionBlock for the outside cases.
    ''' </summary>
    Public Shared Function FindTheNewStartPoint(ByVal oPt As PointDouble, ByVal obj As GraphicsBlock) As PointDouble
        Dim objMbr As MBRDoubleVar = obj.DblMbr
        Dim xMin As Double = objMbr.XMin
        Dim xMax As Double = objMbr.XMax
        Dim ymin As Double = objMbr.YMin
        Dim yMax As Double = objMbr.YMax

        Dim smallDis As Double = 1000000
        Dim resultNewPT As New PointDouble


        If OverlayClass.IsPointInGraphy(obj, oPt) = False Then
            ' Diagonal region, beside the rectangle on both axes: no probe line is used, and the
            ' nearest start or end point of any outline item wins. Example: with a box spanning 0
            ' to 1000 by 0 to 500 and oPt (1200, 700), a corner at (1000, 500), about 283 away,
            ' beats farther end points.
            If (oPt.X < xMin OrElse oPt.X > xMax) _
            AndAlso (oPt.Y > yMax OrElse oPt.Y < ymin) Then
                For i As Integer = 1 To CType(obj, UnionBlock).data.Count
                    Dim objPm As GraphicsBlock = CType(obj, UnionBlock).data(i)
                    Dim startPt0 As New PointDouble
                    Dim endPtO As New PointDouble
                    objPm.GetBegEndPoint(startPt0, endPtO)
                    Dim distance As Double = CalcDistance(oPt, startPt0)
                    If distance < smallDis Then
                        resultNewPT = startPt0
                        smallDis = distance
                    End If
                    distance = CalcDistance(oPt, endPtO)
                    If distance < smallDis Then
                        resultNewPT = endPtO
                        smallDis = distance
                    End If
                Next

            ElseIf (oPt.X >= xMin AndAlso oPt.X <= xMax) _
               AndAlso (oPt.Y > yMax OrElse oPt.Y < ymin) Then
                ' 垂直延长线，如果点不在框内
                Dim extenPt As New PointDouble
                ' Above or below the rectangle: a vertical probe runs from oPt across the whole
                ' box and 100 beyond. Example: yMax 500, ymin 0 and oPt.Y 800 give a length of 800
                ' - 0 + 100 = 900, so the probe reaches Y = -100. The nearest hit on a segment or
                ' an arc becomes the result.
                If oPt.Y > yMax Then
                    Dim dis As Double = oPt.Y - ymin + 100
                    extenPt = GetExtendPt(oPt, 270, dis)
                Else
                    Dim dis As Double = yMax - oPt.Y + 100
                    extenPt = GetExtendPt(oPt, 90, dis)
                End If

                For i As Integer = 1 To CType(obj, UnionBlock).data.Count
                    Dim objPm As GraphicsBlock = CType(obj, UnionBlock).data(i)
                    If TypeOf objPm Is PolyLineBlock Then
                        Dim startPt0 As New PointDouble
                        Dim endPtO As New PointDouble
                        objPm.GetBegEndPoint(startPt0, endPtO)
                        Dim newPt As PointDouble = GetTowLineIntersecPt(oPt, extenPt, startPt0, endPtO)
                        If IsPtDblNothing(newPt) OrElse IsOnSect(newPt, startPt0, endPtO) = False Then Continue For
                        Dim distance As Double = CalcDistance(oPt, newPt)

                        If distance < smallDis Then
                            resultNewPT = newPt
                            smallDis = distance
                        End If
                    ElseIf TypeOf objPm Is ArcBlock Then
                        Dim arcItem As ArcBlock = objPm
                        Dim cirlePt As PointDouble = GetOriginPtByMbr(objPm.DblMbr)
                        Dim radius As Double = GetRadiusByMbr(objPm.DblMbr)
                        Dim intersecPts() As PointDouble = Nothing
                        GetArcLineIntersectPt(oPt, extenPt, cirlePt, radius, arcItem.StartAng, arcItem.EndAng, intersecPts)
                        If intersecPts Is Nothing OrElse intersecPts.Length = 0 Then Continue For
                        For Each temp As PointDouble In intersecPts
                            If IsOnArc(temp, arcItem) = False Then Continue For
                            Dim distance As Double = CalcDistance(temp, oPt)
                            If distance < smallDis Then
                                resultNewPT = temp
                                smallDis = distance
                            End If
                        Next
                    End If
                Next
            ElseIf (oPt.X < xMin OrElse oPt.X > xMax) _
               AndAlso (oPt.Y <= yMax AndAlso oPt.Y >= ymin) Then
                ' 水平延长线，如果点不在框内
                Dim extenPt As New PointDouble
                ' Left or right of the rectangle: the same probe is run horizontally, reaching 100
                ' past the far side.
                If oPt.X > xMax Then
                    Dim dis As Double = oPt.X - xMin + 100
                    extenPt = GetExtendPt(oPt, 180, dis)
                Else
                    Dim dis As Double = xMax - oPt.X + 100
                    extenPt = GetExtendPt(oPt, 0, dis)
                End If

                For i As Integer = 1 To CType(obj, UnionBlock).data.Count
                    Dim objPm As GraphicsBlock = CType(obj, UnionBlock).data(i)
                    If TypeOf objPm Is PolyLineBlock Then
                        Dim startPt0 As New PointDouble
                        Dim endPtO As New PointDouble
                        objPm.GetBegEndPoint(startPt0, endPtO)
                        Dim newPt As PointDouble = GetTowLineIntersecPt(oPt, extenPt, startPt0, endPtO)
                        If IsPtDblNothing(newPt) OrElse IsOnSect(newPt, startPt0, endPtO) = False Then Continue For
                        Dim distance As Double = CalcDistance(oPt, newPt)

                        If distance < smallDis Then
                            resultNewPT = newPt
                            smallDis = distance
                        End If

                    ElseIf TypeOf objPm Is ArcBlock Then
                        Dim arcItem As ArcBlock = objPm
                        Dim cirlePt As PointDouble = GetOriginPtByMbr(objPm.DblMbr)
                        Dim radius As Double = GetRadiusByMbr(objPm.DblMbr)
                        Dim intersecPts() As PointDouble = Nothing
                        GetArcLineIntersectPt(oPt, extenPt, cirlePt, radius, arcItem.StartAng, arcItem.EndAng, intersecPts)
                        If intersecPts Is Nothing OrElse intersecPts.Length = 0 Then Continue For
                        For Each temp As PointDouble In intersecPts
                            If IsOnArc(temp, arcItem) = False Then Continue For
                            Dim distance As Double = CalcDistance(temp, oPt)
                            If distance < smallDis Then
                                resultNewPT = temp
                                smallDis = distance
                            End If
                        Next
                    End If
                Next

            ElseIf (oPt.X >= xMin AndAlso oPt.X <= xMax) _
               AndAlso (oPt.Y <= yMax AndAlso oPt.Y >= ymin) Then

                ' Inside the rectangle but outside the shape. Each straight edge offers the foot
                ' of the perpendicular from oPt when that foot lies on the segment. Each arc
                ' offers its crossings with the horizontal line through oPt spanning the
                ' rectangle. edgeNo records only a straight edge, at the moment it became the
                ' nearest.
                Dim edgeNo As Integer = 0

                For i As Integer = 1 To CType(obj, UnionBlock).data.Count
                    Dim objPm As GraphicsBlock = CType(obj, UnionBlock).data(i)
                    If TypeOf objPm Is PolyLineBlock Then
                        Dim startPt0 As New PointDouble
                        Dim endPtO As New PointDouble
                        objPm.GetBegEndPoint(startPt0, endPtO)
                        '点到直线的垂足
                        Dim sectpt As PointDouble = NormalLineInterSect(oPt, startPt0, endPtO)
                        If IsPtDblNothing(sectpt) OrElse IsOnSect(sectpt, startPt0, endPtO) = False Then Continue For
                        Dim distance As Double = CalcDistance(oPt, sectpt)
                        If distance < smallDis Then
                            resultNewPT = sectpt
                            smallDis = distance
                            edgeNo = i
                        End If
                    ElseIf TypeOf objPm Is ArcBlock Then
                        Dim newPT1 As New PointDouble(xMin, oPt.Y)
                        Dim newPT2 As New PointDouble(xMax, oPt.Y)
                        Dim arcItem As ArcBlock = objPm
                        Dim cirlePt As PointDouble = GetOriginPtByMbr(objPm.DblMbr)
                        Dim radius As Double = GetRadiusByMbr(objPm.DblMbr)
                        Dim intersecPts() As PointDouble = Nothing
                        GetArcLineIntersectPt(newPT1, newPT2, cirlePt, radius, arcItem.StartAng, arcItem.EndAng, intersecPts)
                        If intersecPts Is Nothing OrElse intersecPts.Length = 0 Then Continue For
                        For Each temp As PointDouble In intersecPts
                            If IsOnArc(temp, arcItem) = False Then Continue For
                            Dim distance As Double = CalcDistance(temp, oPt)
                            If distance < smallDis Then
                                resultNewPT = temp
                                smallDis = distance
                            End If
                        Next
                    End If
                Next
                ' With no straight-edge winner, the arc hit or the default point stands.
                If edgeNo = 0 Then Return resultNewPT
                Dim GraphyObj As GraphicsBlock = CType(obj, UnionBlock).data(edgeNo)
                If TypeOf GraphyObj Is PolyLineBlock Then

                    Dim startPt0 As New PointDouble
                    Dim endPtO As New PointDouble
                    GraphyObj.GetBegEndPoint(startPt0, endPtO)

                    Dim ang As Double = GetLineAngle(startPt0, endPtO)

                    If Math.Abs(ang) < 1 AndAlso Math.Abs(ang - 90) < 1 AndAlso Math.Abs(ang - 180) < 1 AndAlso Math.Abs(ang - 270) < 1 AndAlso Math.Abs(ang - 360) < 1 Then

                    Else
                        ' The result is then moved to where a horizontal line through oPt,
                        ' reaching the rectangle width each way, meets the recorded straight edge,
                        ' whenever GetTowLineIntersecPt returns a point. This replaces the
                        ' perpendicular foot found above.
                        Dim pt1 As PointDouble = GetExtendPt(oPt, 0, xMax - xMin)
                        Dim pt2 As PointDouble = GetExtendPt(oPt, 180, xMax - xMin)
                        Dim newPT As PointDouble = GetTowLineIntersecPt(pt1, pt2, startPt0, endPtO)
                        If IsPtDblNothing(newPT) = False Then
                            resultNewPT = newPT
                        End If
                    End If


                End If


            End If
        Else
            resultNewPT = oPt
        End If

        Return resultNewPT
    End Function

    ''' <summary>
    ''' True when mousePoint is within 1 of stratPoint or of endPoint on both X and Y. The tolerance
    ''' is a square, not a circle: (100.8, 50.9) against (100, 50) passes even though its distance
    ''' is about 1.2.
    ''' </summary>
    Public Shared Function IsSidePoint(ByVal mousePoint As PointDouble, ByVal stratPoint As PointDouble, ByVal endPoint As PointDouble) As Boolean
        If Math.Abs(mousePoint.X - stratPoint.X) <= 1 _
            AndAlso Math.Abs(mousePoint.Y - stratPoint.Y) <= 1 Then
            Return True
        End If

        If Math.Abs(mousePoint.X - endPoint.X) <= 1 _
            AndAlso Math.Abs(mousePoint.Y - endPoint.Y) <= 1 Then
            Return True
        End If

        Return False
    End Function


End Class
