' Pulls measurements for piers and girders out of Revit element geometry, and finds element faces
' that match stored face identifiers. GetRFQ reads the solids of an instance and of its family
' type, sorts them by graphics-style name, and hands them to GetPoleInfo or GetGirderInfo.
' GetGirderInfo takes its end faces from the type solid and its plan direction from
' GetRFQLocatoinCurve, which builds a line from the instance location and three length parameters.
' Revit lengths in feet are turned into millimetres by multiplying by 304.8, and areas by 304.8
' squared. GetHJDSolid extrudes a filled region between two given elevations, and GetCheckFace
' collects faces and sums their area.
Imports Autodesk.Revit.DB
Imports CadLib
Imports Document = Autodesk.Revit.DB.Document
Imports RevitDBOClass = RevitLib.RevitDBOClass
Imports Transform = Autodesk.Revit.DB.Transform

Partial Public Class BaseGraphy

#Region "获取构件的HJDSolid"
    '获取构件的HJDSolid
    Public Shared Function GetHJDSolid(ByVal elem As Element, topestValue As Double, bottomValue As Double) As Solid
        '当构件为轮廓时，按照最高点及最低点构建Solid
        If TypeOf elem Is FilledRegion Then
            '获取轮廓边缘曲线
            Dim edgesCurves As CurveArray = CalcGeometry3D.GetFaceEdgesToCurveArray(CalcGeometry3D.GetSolidTopFace(CalcGeometry3D.ExtraSolid1(elem), False))
            '将曲线都加入到曲线循环里面，并获取曲线循环的高度
            Dim curLoop As New CurveLoop
            ' baseZ ends up holding the Z of the start point of the last edge visited, and the
            ' translation below treats that as the elevation of the whole loop.
            Dim baseZ As Double
            For Each edgeCurve As Curve In edgesCurves
                curLoop.Append(edgeCurve)
                baseZ = edgeCurve.GetEndPoint(0).Z
            Next
            '生成变换到最低面的位移矩阵，并将曲线循环，构建到最低面去，为了后面拉身成Solid
            Dim moveTransform As Transform = Transform.CreateTranslation(XYZ.BasisZ * (bottomValue - baseZ))
            ' CreateExtrusionGeometry takes a list of loops, so the single moved loop is wrapped
            ' in one.
            Dim newCurveLoops As New List(Of CurveLoop)
            newCurveLoops.Add(CurveLoop.CreateViaTransform(curLoop, moveTransform))
            '拉伸生成Solid
            Try
                ' The loop sits at bottomValue and is extruded upward by the absolute difference.
                ' For example, with top 10, bottom 2 and baseZ 5, the loop moves by -3 to Z 2 and
                ' rises 8 to Z 10. An extrusion failure is swallowed, and control falls through to
                ' Return Nothing.
                Return GeometryCreationUtilities.CreateExtrusionGeometry(newCurveLoops, XYZ.BasisZ, Math.Abs(topestValue - bottomValue))
            Catch ex As Exception
            End Try
        Else
            ' Any element that is not a filled region uses its own geometry at medium detail, and
            ' the two elevations are ignored.
            Return CalcGeometry3D.GetSolid(elem, ViewDetailLevel.Medium)
        End If
        ' Only reached when the extrusion throws.
        Return Nothing
    End Function
#End Region

    '取易错
    Public Sub GetRFQ(ByVal elem As Element, ByRef colRFQPole As List(Of PoleInfo), ByRef colRFQGirder As List(Of GirderInfo))
        '定义变量
        Dim poleInfo1 As PoleInfo = Nothing
        ' All four results start as Nothing, and they stay Nothing when no solid carries the
        ' matching style name.
        Dim poleInfo2 As PoleInfo = Nothing
        Dim mainTypeSolid As Solid = Nothing
        Dim leadTypeSolid As Solid = Nothing
        Dim girderInfo1 As GirderInfo = Nothing
        Dim girderInfo2 As GirderInfo = Nothing
        '获取构件的所有实体
        Dim arraySolid As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        '获取构件族类型的所有实体
        Dim typeSolids As Solid() = CalcGeometry3D.GetSolids(PubModule.m_doc.GetElement(CType(elem, FamilyInstance).GetTypeId()), False, ViewDetailLevel.Fine)
        ' Type solids are scanned first, so the main-girder and lead-girder type solids are known
        ' before the instance loop passes them to GetGirderInfo. If two type solids share a style,
        ' the later one wins. The CType on the line above means elem must be a FamilyInstance.
        For Each typeSolidItem As Solid In typeSolids
            Dim typeStyle As GraphicsStyle = PubModule.m_doc.GetElement(typeSolidItem.GraphicsStyleId)
            If typeStyle IsNot Nothing Then
                If typeStyle.Name.Contains("弃方-主梁") Then
                    mainTypeSolid = typeSolidItem
                ElseIf typeStyle.Name.Contains("弃方-引梁") Then
                    leadTypeSolid = typeSolidItem
                End If
            End If
        Next
        ' The style-name tests run in order and the first match decides the branch. A later solid
        ' with the same style overwrites the earlier result.
        For Each solidItem As Solid In arraySolid
            Dim solidStyle As GraphicsStyle = PubModule.m_doc.GetElement(solidItem.GraphicsStyleId)
            If solidStyle IsNot Nothing Then
                If solidStyle.Name.Contains("弃方-主梁") Then
                    girderInfo1 = GetGirderInfo(elem, solidItem, mainTypeSolid)
                    girderInfo1.id = elem.Id.IntegerValue
                ElseIf solidStyle.Name.Contains("弃方-引梁") Then
                    girderInfo2 = GetGirderInfo(elem, solidItem, leadTypeSolid)
                    girderInfo2.id = elem.Id.IntegerValue
                ElseIf solidStyle.Name.Contains("弃方-大主墩") Then
                    poleInfo1 = GetPoleInfo(solidItem)
                    poleInfo1.id = elem.Id.IntegerValue
                ElseIf solidStyle.Name.Contains("弃方-承台") Then
                    poleInfo2 = GetPoleInfo(solidItem)
                    poleInfo2.id = elem.Id.IntegerValue
                End If
            End If
        Next
        '将信息添加到集合
        colRFQPole.Add(poleInfo1)
        ' Each list receives exactly two entries, possibly Nothing, in a fixed order: main pier
        ' then pile cap, and main girder then lead girder. Callers can index by position.
        colRFQPole.Add(poleInfo2)
        colRFQGirder.Add(girderInfo1)
        colRFQGirder.Add(girderInfo2)
    End Sub

    '获取墩柱的信息
    Private Function GetPoleInfo(poleSolid As Solid) As PoleInfo
        ' xs is set to 1 for every pier, and the shape class is decided from the first edge loop
        ' of the bottom face.
        Dim pole As New PoleInfo
        '默认垂直
        pole.xs = 1
        '获取实体
        pole.solid = poleSolid
        '将构件最高点及最低点换算为立交图所需高程
        Dim boundingbox As BoundingBoxXYZ = poleSolid.GetBoundingBox
        ' Box Z values are offset by the box transform origin and then turned into mm. For
        ' example, Max.Z 3 ft with origin Z 1 ft gives 4 × 304.8 = 1219.2 mm.
        pole.upHeight = (boundingbox.Max.Z + boundingbox.Transform.Origin.Z) * 304.8
        pole.downHeight = (boundingbox.Min.Z + boundingbox.Transform.Origin.Z) * 304.8
        pole.height = pole.upHeight - pole.downHeight
        '获取底部面
        Dim bottomFace As Face = Nothing
        ' The bottom face is a planar face whose normal at UV (0.5, 0.5) points down (Z within
        ' 1e-5 of -1). If several qualify, the last one is kept.
        For Each faceItem As Face In poleSolid.Faces
            If TypeOf faceItem Is Autodesk.Revit.DB.PlanarFace Then
                If Math.Abs(faceItem.ComputeNormal(New UV(0.5, 0.5)).Z + 1) <= 0.00001 Then
                    bottomFace = faceItem
                End If
            End If
        Next
        ' Only the first loop returned is examined, and it is treated as the outline of the
        ' section.
        Dim edgeCorr As List(Of CurveLoop) = bottomFace.GetEdgesAsCurveLoops
        If edgeCorr Is Nothing = False Then
            '判断是否为矩形，获取宽度
            Dim curve As CurveLoop = edgeCorr(0)
            Dim loopPlane As Plane = curve.GetPlane
            If curve Is Nothing = False Then
                If curve.IsRectangular(loopPlane) Then
                    '矩形
                    pole.areaType = "矩形"
                Else
                    '不是矩形，遍历所有曲线，如果全部都不是直线，则是圆形，否则为不规则工程
                    Dim isCircle As Boolean = True
                    ' Any straight Line in a non-rectangular loop makes it irregular. A loop built
                    ' wholly from arcs or other curves is classed as circular.
                    For Each curveItem As Curve In curve
                        If TypeOf curveItem Is Line Then
                            isCircle = False
                        End If
                    Next
                    If isCircle Then
                        '圆形
                        pole.areaType = "圆形"
                    Else
                        '不规则
                        pole.areaType = "不规则"
                    End If
                End If
            End If
        End If
        ' The outline object is built from the bottom face whatever the shape class turned out to
        ' be.
        pole.areaObj = CalcTransform.TransformFaceToAreaGraphy1(bottomFace)
        Return pole
    End Function

    '获取梁的信息
    ''' <summary>
    ''' 获取梁的信息
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="girderSolid"></param>
    ''' <param name="typeSolid">构件对应的族类型的solid--用于计算长度、面积</param>
    ''' <returns></returns>
    Private Function GetGirderInfo(elem As Element, girderSolid As Solid, typeSolid As Solid) As GirderInfo
        ' The left and right end faces come from the family type solid, while heights, the outline
        ' and the mould faces come from the instance solid.
        Dim girder As New GirderInfo
        girder.solid = girderSolid
        '将构件最高点及最低点换算为立交图所需高程
        Dim boundingbox As BoundingBoxXYZ = girderSolid.GetBoundingBox
        girder.upHeight = (boundingbox.Max.Z + boundingbox.Transform.Origin.Z) * 304.8
        girder.downHeight = (boundingbox.Min.Z + boundingbox.Transform.Origin.Z) * 304.8
        Dim girderHeight = girder.upHeight - girder.downHeight
        Dim solidType As Solid = typeSolid
        ' A planar face whose normal X is -1 becomes leftPf and one whose normal X is +1 becomes
        ' rightPf, each within PRECISION. A later match replaces an earlier one.
        For Each faceItem As Face In solidType.Faces
            If TypeOf faceItem Is Autodesk.Revit.DB.PlanarFace Then
                If Math.Abs(faceItem.ComputeNormal(New UV(0.5, 0.5)).X + 1) < PRECISION Then
                    girder.leftPf = faceItem
                ElseIf Math.Abs(faceItem.ComputeNormal(New UV(0.5, 0.5)).X - 1) < PRECISION Then
                    girder.rightPf = faceItem
                End If
            End If
        Next
        '获取底部面列表
        Dim bottomFaceList As New List(Of Face)
        ' DtArea sums whichever end faces were found, in mm².
        If girder.leftPf Is Nothing = False Then
            bottomFaceList.Add(girder.leftPf)
            girder.DtArea += girder.leftPf.Area * 304.8 * 304.8
        End If
        If girder.rightPf Is Nothing = False Then
            bottomFaceList.Add(girder.rightPf)
            girder.DtArea += girder.rightPf.Area * 304.8 * 304.8
        End If
        '获取所有不等大的面
        Dim notEauelFaceList As List(Of Face) = CalcGeometry3D.GetEqualAppointSizeFace(girderSolid, bottomFaceList)
        girder.DTFace = notEauelFaceList
        ' The side areas are converted to mm² and rounded to integers by CInt.
        girder.leftSideArea = CInt(girder.leftPf.Area * 304.8 * 304.8)
        girder.rightSideArea = CInt(girder.rightPf.Area * 304.8 * 304.8)
        '获取面的长度方向的曲线集合，按照曲线从上到下排序
        Dim girderTopCurveCol As Collection = Nothing
        Dim mouldFaceBottomCurve As Curve = Nothing
        Dim girderBottomCurve As Curve = Nothing
        ' The second entry of DTFace is used to derive the bottom curve and the ordered top curves
        ' along the length, with both offsets set to 0.
        GetGirderMouldLengthCurve(PubModule.m_doc, girder.DTFace(1), 0, 0, mouldFaceBottomCurve, girderBottomCurve, girderTopCurveCol)
        Dim notEualAppointSizeFaceList As List(Of Face) = CalcGeometry3D.GetNotEqualAppointSizeFace(PubModule.m_app, girderSolid, bottomFaceList)
        girder.mouldFace = New List(Of Face)
        ' Each face that is not an end face is tested against the length curves. The face lying on
        ' girderBottomCurve becomes the bottom face, and any other matched face is counted as a
        ' mould face, adding its area and curve length. Exit For stops a face from being counted
        ' for more than one curve.
        If girderTopCurveCol Is Nothing = False AndAlso girderTopCurveCol.Count > 0 Then
            For Each faceItem As Face In notEualAppointSizeFaceList
                For Each curveItem As Curve In girderTopCurveCol
                    If UnregularGirder.IsCurveOnFacePath(curveItem, faceItem) Then
                        If curveItem.Equals(girderBottomCurve) Then
                            girder.bottomFace = faceItem
                            girder.bottomArea = faceItem.Area * 304.8 * 304.8
                            girder.bottomLen = curveItem.Length * 304.8
                        Else
                            girder.mouldFace.Add(faceItem)
                            girder.mouldArea += faceItem.Area * 304.8 * 304.8
                            girder.mouldlen += curveItem.Length * 304.8
                        End If
                        Exit For
                    End If
                Next
            Next
        End If
        '获取长度
        '获取RFQ的定位曲线
        Dim locatoinCurve As Curve = GetRFQLocatoinCurve(PubModule.m_doc, elem)
        ' Only the plan X and Y of the location line are kept, so girder.length is the horizontal
        ' length in mm.
        Dim p1 As New CadLib.PointDouble
        Dim p2 As New CadLib.PointDouble
        p1.X = GraphicsMathLib.Unit.CovertToMilliMeters(locatoinCurve.GetEndPoint(0).X)
        p1.Y = GraphicsMathLib.Unit.CovertToMilliMeters(locatoinCurve.GetEndPoint(0).Y)
        p2.X = GraphicsMathLib.Unit.CovertToMilliMeters(locatoinCurve.GetEndPoint(1).X)
        p2.Y = GraphicsMathLib.Unit.CovertToMilliMeters(locatoinCurve.GetEndPoint(1).Y)
        Dim girderLine As CadLib.PolyLineBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(p1, p2)
        girder.length = girderLine.CalcLen
        ' Rectangularity is judged from the first edge loop of the left end face.
        Dim curveLoops As List(Of CurveLoop) = girder.leftPf.GetEdgesAsCurveLoops
        If curveLoops Is Nothing = False Then
            Dim edgeLoop As CurveLoop = curveLoops(0)
            '平面
            Dim loopPlane As Plane = edgeLoop.GetPlane
            If edgeLoop Is Nothing = False Then
                '是否是矩形
                girder.IsRect = edgeLoop.IsRectangular(loopPlane)
            End If
        End If
        '是否悬臂态
        If Math.Abs(girder.leftPf.Area - girder.rightPf.Area) >= 0.01 Then
            ' End faces whose areas differ by 0.01 ft² or more mark the girder as cantilevered,
            ' and this overrides the rectangle test.
            girder.IsCantilevelred = True
            girder.IsRect = False
        End If
        If girder.IsRect Then
            Dim zMax As Double = Double.MinValue
            Dim zMin As Double = Double.MaxValue
            ' The triangulation vertices of the left end face are projected to YZ points to form
            ' the cross-section polygon.
            Dim vectorList As List(Of XYZ) = girder.leftPf.Triangulate.Vertices
            ' A VB array declared with bound Count has Count+1 slots. The spare last slot receives
            ' a copy of the first point to close the polygon.
            Dim pointDoubleArray(vectorList.Count) As CadLib.PointDouble
            For index As Integer = 0 To vectorList.Count - 1
                Dim vector As XYZ = vectorList(index)
                zMax = Math.Max(zMax, vector.Z)
                zMin = Math.Min(zMin, vector.Z)

                pointDoubleArray(index) = RevitCXConversionLib.TransformGraphy.YZToPointDouble(vector)
            Next
            pointDoubleArray(pointDoubleArray.Length - 1) = pointDoubleArray(0)
            Dim graphBlock As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(pointDoubleArray)

            '========================== 计算面积及宽度===============================

            CalcArea(graphBlock, girder.height, girder.width, 0)

            ' If the computed width is within 1 mm of the bounding-box height, width and height
            ' are swapped. For example, box height 1500 with width 1500.4 and height 800 becomes
            ' width 800 and height 1500.4.
            If Math.Abs(girderHeight - girder.width) < 1 Then
                Dim temp As Double = girder.width
                girder.width = girder.height
                girder.height = temp
            End If

            ' For rectangular sections the plan outline comes from the lowest face of the instance
            ' solid.
            Dim bottomFace As Face = CalcGeometry3D.GetSolidBottomFace(girderSolid, False)
            girder.areaObj = CalcTransform.TransformFaceToAreaGraphy1(bottomFace)
        Else
            ' For other sections, the edges of every horizontal planar face (normal Z of +1 or -1)
            ' are gathered as 2D objects. The largest closed region is then found, and its first
            ' sub-collection is merged into areaObj.
            Dim dta As New GraphicsMathLib.GraphicsBlockDataClass
            For Each faceItem As Autodesk.Revit.DB.Face In girderSolid.Faces
                If TypeOf faceItem Is PlanarFace Then
                    If Math.Abs(CType(faceItem, PlanarFace).ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(CType(faceItem, PlanarFace).ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        Dim colLine As Collection = CalcGeometry3D.GetFaceEdgesToLineArc(faceItem)
                        If colLine Is Nothing = False Then
                            Dim lineArc As CadLib.GraphicsBlock = Nothing
                            Graphics2DLib.Graphics2D.GetGraphyByObjCol(colLine, lineArc)
                            dta.DrawObj(lineArc, 1)
                        End If
                    End If
                End If
            Next
            Dim subColAreaCollection As Collection() = Nothing
            Dim obj As New GraphicsMathLib.CloseClassNew
            ' Duplicate edges from the top and bottom faces are removed before the closed regions
            ' are searched.
            dta.DelSameObj()
            obj.SetData(dta.Tkeylist, dta.BlockInfoDic)
            Dim colArea As Collection() = Nothing
            obj.GetMaxCloseArea(subColAreaCollection, colArea)
            Dim tempCol As Collection = subColAreaCollection(0)
            obj.UnionPsToUnion(tempCol, girder.areaObj)
        End If

        '判断dtFace草图类型还是实体，如果一个小，一个大，则为实体，如果是草图，则两个面都比较大
        If TypeOf girder.areaObj Is CadLib.PolyLineBlock Then
            ' Each segment of the outline is classed as a side line if it is parallel to the plan
            ' girder line, and as an end line otherwise. The final iteration joins ps(Length-2)
            ' back to ps(0).
            Dim ply As CadLib.PolyLineBlock = girder.areaObj
            For index As Integer = 0 To ply.ps.Length - 2
                Dim curPly As CadLib.GraphicsBlock
                If index < ply.ps.Length - 2 Then
                    curPly = GraphicsMathLib.LayerObjectClass.ConstructGraphy(ply.ps(index), ply.ps(index + 1))
                Else
                    curPly = GraphicsMathLib.LayerObjectClass.ConstructGraphy(ply.ps(index), ply.ps(0))
                End If
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(curPly, girderLine) Then
                    '平行，则为侧边
                    If girder.sideLine Is Nothing Then
                        ' Both arrays grow by one slot per item through ReDim Preserve, starting
                        ' from Nothing.
                        ReDim girder.sideLine(0)
                    Else
                        ReDim Preserve girder.sideLine(girder.sideLine.Length)
                    End If
                    girder.sideLine(girder.sideLine.Length - 1) = curPly
                Else
                    If girder.dtLine Is Nothing Then
                        ReDim girder.dtLine(0)
                    Else
                        ReDim Preserve girder.dtLine(girder.dtLine.Length)
                    End If
                    girder.dtLine(girder.dtLine.Length - 1) = curPly
                End If
            Next
        ElseIf TypeOf girder.areaObj Is CadLib.UnionBlock Then
            '复合结构
            Dim unObj As CadLib.UnionBlock = girder.areaObj
            Dim sideLines As New Collection
            ' Composite outlines are split the same way, using their member objects directly
            ' instead of point pairs.
            For Each item As CadLib.GraphicsBlock In unObj.data
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(item, girderLine) Then
                    '平行，则为侧边
                    If girder.sideLine Is Nothing Then
                        ReDim girder.sideLine(0)
                    Else
                        ReDim Preserve girder.sideLine(girder.sideLine.Length)
                    End If
                    girder.sideLine(girder.sideLine.Length - 1) = item
                Else
                    If girder.dtLine Is Nothing Then
                        ReDim girder.dtLine(0)
                    Else
                        ReDim Preserve girder.dtLine(girder.dtLine.Length)
                    End If
                    girder.dtLine(girder.dtLine.Length - 1) = item
                End If
            Next
        End If
        Dim p11 As New CadLib.PointDouble
        Dim p12 As New CadLib.PointDouble

        Dim centerPoint As New CadLib.PointDouble
        ' lineObj joins the midpoints of the first two end lines. For example, ends from (0,0) to
        ' (0,1000) and from (30000,0) to (30000,1000) give a line from (0,500) to (30000,500). At
        ' least two end lines must exist.
        girder.dtLine(0).GetBegEndPoint(p11, p12)
        centerPoint.X = (p11.X + p12.X) / 2
        centerPoint.Y = (p11.Y + p12.Y) / 2

        Dim p21 As New CadLib.PointDouble
        Dim p22 As New CadLib.PointDouble

        Dim centerPoint2 As New CadLib.PointDouble
        girder.dtLine(1).GetBegEndPoint(p21, p22)
        centerPoint2.X = (p21.X + p22.X) / 2
        centerPoint2.Y = (p21.Y + p22.Y) / 2
        girder.lineObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(centerPoint, centerPoint2)

        Return girder
    End Function

    ''' <summary>
    ''' The direction is BasisX rotated about Z by the location rotation. The length is the sum of
    ''' three integer parameters, converted by CovertToYC, measured from the location point.
    ''' </summary>
    Public Function GetRFQLocatoinCurve(ByVal m_doc As Document, ByVal ele As Element) As Curve
        Dim locatoinPoint As LocationPoint = ele.Location
        Dim xyz1 As XYZ = Transform.CreateRotationAtPoint(XYZ.BasisZ, locatoinPoint.Rotation, XYZ.Zero).OfPoint(XYZ.BasisX)
        Dim typeGirderLength As Integer = RevitDBOClass.GetPropertyValue(ele, "主梁两端总长Final", m_doc)
        Dim girderLookupLenght As Integer = RevitDBOClass.GetPropertyValue(ele, "引梁长度", m_doc)
        Dim jointLength As Integer = RevitDBOClass.GetPropertyValue(ele, "连接梁长度", m_doc)
        Dim totalLength As Integer = typeGirderLength + girderLookupLenght + jointLength
        Dim endPoint As XYZ = locatoinPoint.Point + xyz1.Normalize * GraphicsMathLib.Unit.CovertToYC(totalLength)
        Dim locationCurve As Curve = Line.CreateBound(locatoinPoint.Point, endPoint)
        Return locationCurve
    End Function


    ''' <summary>
    ''' area is added to rather than reset, so any value the caller passes in is kept. Faces found
    ''' are returned in a Collection, while an empty face string or missing geometry returns
    ''' Nothing.
    ''' </summary>
    Public Function GetCheckFace(ByVal doc As Document, ByVal elem As Element, ByVal checkFace As CptLib.CheckFace, ByRef area As Double) As Collection
        If checkFace.face Is Nothing OrElse checkFace.face.Length = 0 Then
            Return Nothing
        End If
        Dim arraySolid As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        '2- 如果对应的几何体为空，则返回Nothing
        If arraySolid Is Nothing Then
            Return Nothing
        End If
        Dim colFace As New Collection
        Dim groudpFaceIds As String() = Nothing
        If checkFace.face.Contains(";") Then
            groudpFaceIds = checkFace.face.Split(";"c)
        Else
            ReDim groudpFaceIds(0)
            groudpFaceIds(0) = checkFace.face
        End If
        For Each solidItem As Solid In arraySolid
            For Each faceItem As Face In solidItem.Faces
                For index As Integer = 0 To groudpFaceIds.Length - 1
                    If faceItem.Reference Is Nothing = False Then
                        ' A face's key is the element id, then ":RFA:", then the last two
                        ' ':'-separated tokens of its stable reference. For example, element 123
                        ' with last tokens a and b gives "123:RFA:a:b". The key is compared with
                        ' each listed id, and Exit For adds a face once even if its id is listed
                        ' twice.
                        Dim arrayStr As String() = faceItem.Reference.ConvertToStableRepresentation(doc).Split(":"c)
                        '注意，现在FaceId包含模型ID、与之接头的族ID、及面ID
                        If elem.Id.IntegerValue.ToString + ":RFA:" + arrayStr(arrayStr.Length - 2) + ":" + arrayStr(arrayStr.Length - 1) = groudpFaceIds(index) Then
                            colFace.Add(faceItem)
                            area += faceItem.Area
                            Exit For
                        End If
                    End If
                Next
            Next
        Next
        ' Face areas are summed in ft² and converted to mm² once at the end.
        area = area * 304.8 * 304.8
        Return colFace
    End Function

End Class
