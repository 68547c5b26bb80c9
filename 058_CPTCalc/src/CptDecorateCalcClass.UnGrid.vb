' Partial DecorateClass code that collects girder side and bottom faces, builds a merged solid for
' steps, sorts girders around a board by the walls they meet, and runs the main calculation. Calc
' is the entry point: it resets the shared collision collections, gathers intersecting elements
' for curEle, reads condition values into fields, and then dispatches on curValue.cptClass.
' InitIntersectComponent must run before the gathering step so that each run starts from empty
' collections. The helpers read shared state such as m_doc, m_app, curEle and colGirder, and pass
' results back through ByRef parameters or return values.
Imports CadLib.CADCommon
Imports CPTCalc.DecorateUtils
Imports GeometryLib
Imports Autodesk.Revit.DB
Imports CPTCalc.GridUtils
Imports CPTCalc.GridUtilsNew
Imports GraphicsMathLib
Imports CadLib
Imports AdWindows

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase


#Region "#线性构件内孔洞大于计算内孔公共变量"
#End Region

#Region "#插入工程图层的碰撞构件"


#End Region


#Region "#获取折线形的深梁的模板长"
    ''' <summary>
    ''' 取异形梁六个面中x、y相同的面，相同的默认就是矩形梁的上端面和
    ''' 下端面，再计算这两个面的area，其中面积大的为底部，面积最小
    ''' 的为上平面，要是这两个面一样大，则高度
    ''' 最高的为柱子模板梁上部，最低的为底部模板。再取与顶部梁相
    ''' 邻的四个面的面积，若有梁面积相同，则取其中的一个，在垂直
    ''' 于顶部梁平面的平面上，取顶部梁向下的斜边的起始点的z坐标
    ''' 降序排列第二，若有梁的起始点z坐标相同，则取第一个，其余面
    ''' 与这个面平行，范围与其一致的不计算，与这个面垂直且与模
    ''' 板不平行的面求模板面积并加到相应的变量中，再进行赋值。默认
    ''' （0，2），（3，5）的面积相等，（0，1，2，3）的面积相同
    ''' </summary>
    ''' <param name="app"></param>
    ''' <param name="elem"></param>
    ''' <param name="listSideFace"></param>
    ''' <param name="lowestFace"></param>
    ''' <remarks></remarks>
    Public Sub GetPolygonGirderMBLength(app As Autodesk.Revit.ApplicationServices.Application, elem As Element, ByRef listSideFace As List(Of Face), ByRef lowestFace As Face)

        ' listSideFace is ByRef and is created only when Nothing, so a caller may pass Nothing and
        ' still get a list back; items already in a passed list are kept and appended to.
        If listSideFace Is Nothing Then
            listSideFace = New List(Of Face)
        End If
        ' Without an extracted solid the method returns early, leaving listSideFace empty or
        ' unchanged and lowestFace untouched.
        Dim elemS As Solid = CalcGeometry3D.ExtraSolid(elem)
        If elemS Is Nothing Then
            Exit Sub
        End If

        Dim bottomFace As PlanarFace = Nothing
        Dim topFace As PlanarFace = Nothing
        ' IsRectGirder fills bottomFace and topFace by reference and either may stay Nothing; only
        ' the faces actually found go into referFaces, which is the reference for the size
        ' matching below.
        UnregularGirder.IsRectGirder(m_doc, elem, False, False, bottomFace, topFace)
        Dim referFaces As New Collection
        If bottomFace IsNot Nothing Then
            referFaces.Add(bottomFace)
        End If
        If topFace IsNot Nothing Then
            referFaces.Add(topFace)
        End If

        '去掉顶部面
        Dim maxAreaFace As Face = Nothing
        ' Faces of the solid that match the reference faces in size are the candidates for tracing
        ' the girder path; this may return Nothing or an empty collection.
        Dim equalAppointSizeFaces As Collection = CalcGeometry3D.GetEqualAppointSizeFace(elemS, referFaces)
        Dim maxHeight As Double = Integer.MinValue
        ' Fallback when nothing matched: among the planar faces, the one with the smaller area
        ' replaces the current choice, so the smallest planar face becomes the single candidate.
        If equalAppointSizeFaces Is Nothing OrElse equalAppointSizeFaces.Count = 0 Then
            For Each fc As Face In elemS.Faces
                If TypeOf (fc) Is PlanarFace Then
                    If maxAreaFace Is Nothing Then
                        maxAreaFace = fc
                    ElseIf maxAreaFace.Area > fc.Area Then
                        maxAreaFace = fc
                    End If
                End If
                If fc.ComputeNormal(New UV(0.5, 0.5)).Z > 0 AndAlso fc.Evaluate(New UV(0.5, 0.5)).Z > maxHeight Then
                    maxHeight = fc.Evaluate(New UV(0.5, 0.5)).Z
                End If
            Next
            If maxAreaFace IsNot Nothing Then
                ' GetEqualAppointSizeFace may have returned Nothing, so the collection is created
                ' before the fallback face is added.
                If equalAppointSizeFaces Is Nothing Then equalAppointSizeFaces = New Collection
                equalAppointSizeFaces.Add(maxAreaFace)
            End If
        Else
            For Each fc As Face In elemS.Faces
                If fc.ComputeNormal(New UV(0.5, 0.5)).Z > 0 AndAlso fc.Evaluate(New UV(0.5, 0.5)).Z > maxHeight Then
                    maxHeight = fc.Evaluate(New UV(0.5, 0.5)).Z
                End If
            Next
        End If
        Dim lowerFaceCurve As Curve = Nothing
        If equalAppointSizeFaces IsNot Nothing AndAlso equalAppointSizeFaces.Count <> 0 Then
            Dim girderPath As Collection = Nothing
            ' VB Collection indexing is 1-based, so this passes the first candidate face;
            ' lowerFaceCurve and girderPath come back by reference.
            GetGirderMouldLengthCurve(m_doc, equalAppointSizeFaces(1), 0, 0, Nothing, lowerFaceCurve, girderPath)
            Dim notEqualAppointSizeFaces As Collection = CalcGeometry3D.GetNotEqualAppointSizeFace(app, elemS, referFaces)
            ' With no remaining faces or no path curves there is nothing to classify, so the
            ' outputs are left as they are.
            If notEqualAppointSizeFaces Is Nothing OrElse notEqualAppointSizeFaces.Count = 0 OrElse girderPath Is Nothing OrElse girderPath.Count <= 0 Then
                Exit Sub
            End If

            For Each fc As Face In notEqualAppointSizeFaces
                ' The face picked in the fallback is not classified again as side or bottom.
                If fc = maxAreaFace Then Continue For
                For Each crv As Curve In girderPath
                    ' A face is classified by the first path curve lying on it: that curve equal
                    ' to lowerFaceCurve makes the face lowestFace, any other curve adds it to
                    ' listSideFace, and Exit For keeps each face from being added twice. A later
                    ' matching face can overwrite lowestFace.
                    If UnregularGirder.IsCurveOnFacePath(crv, fc) Then
                        If crv.Equals(lowerFaceCurve) Then
                            lowestFace = fc
                            Exit For
                        Else
                            listSideFace.Add(fc)
                            Exit For
                        End If
                    End If
                Next
            Next
        Else
            Exit Sub
        End If

    End Sub


    Public Sub GetPolygonGirderMBLength3(elem As Element, s As Solid, ByRef listSideFace As List(Of Face), ByRef lowestFace As Face)

        ' Unlike GetPolygonGirderMBLength, listSideFace is not created here, so the caller must
        ' pass a list.
        If s Is Nothing Then Exit Sub
        Dim maxHeight As Double = Integer.MinValue
        For Each fc As Face In s.Faces
            If TypeOf (fc) Is PlanarFace Then
                Dim pf As PlanarFace = fc
                Dim normal As XYZ = fc.ComputeNormal(New UV(0.5, 0.5))
                ' Faces are sorted by their normal at the UV centre within PRECISION: normal
                ' (0,0,1) counts as a top face, (0,0,-1) as the bottom, and anything else, such as
                ' (0.6,0,0.8), as a side.
                If Math.Abs(normal.Z - 1) < PRECISION Then
                    Dim pt As XYZ = fc.Evaluate(New UV(0.5, 0.5))
                    ' Top faces only raise maxHeight and go into neither output; a second top face
                    ' at the same height as the current maximum is skipped.
                    If Math.Abs(pt.Z - maxHeight) < PRECISION Then
                        Continue For
                    End If
                    If pt.Z > maxHeight Then
                        maxHeight = pt.Z
                    End If
                ElseIf Math.Abs(normal.Z - (-1)) < PRECISION Then
                    Dim pt As XYZ = fc.Evaluate(New UV(0.5, 0.5))
                    ' When several faces point straight down, the last one in face order wins.
                    lowestFace = fc
                Else
                    listSideFace.Add(fc)
                End If
            Else
                ' Non-planar faces are always treated as sides.
                listSideFace.Add(fc)
            End If
        Next

    End Sub


#End Region

#Region "#获取台阶底斜面集合对象与台阶高度获取台阶模板边线"
    ''' <summary>
    ''' 数组方式获取所有台阶面
    ''' </summary>
    ''' <param name="dg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTPSolid(dg As Element, zcdheight As Double) As Solid
        ' Every solid of the element is read at fine detail; with none found the function returns
        ' Nothing.
        Dim solids() As Solid = CalcGeometry3D.GetSolids(dg, True, ViewDetailLevel.Fine)
        If solids Is Nothing Then
            Return Nothing
        Else
            ' This first union is what gets returned if a later step throws, because the Catch
            ' below swallows the error.
            Dim unionSolid As Solid = Intersect.GetUnionSolid(solids)
            Try
                Dim minC As New List(Of Solid)
                Dim curC As New List(Of Solid)

                ' Solids are split by centroid Z: minC keeps the group at the highest Z seen so
                ' far and curC collects all the others. With centroids 1, 3, 3, 2 in that order,
                ' minC ends as {3,3} and curC as {1,2}.
                Dim curZ As Double = Integer.MinValue
                For Each jtS As Solid In solids

                    If minC.Count = 0 Then
                        minC.Add(jtS)
                        curZ = jtS.ComputeCentroid.Z
                        Continue For
                    End If
                    If Math.Abs(curZ - jtS.ComputeCentroid.Z) < PRECISION Then
                        minC.Add(jtS)
                        Continue For
                    Else
                        If curZ < jtS.ComputeCentroid.Z Then
                            curC.AddRange(minC)
                            minC = New List(Of Solid)
                            minC.Add(jtS)
                            curZ = jtS.ComputeCentroid.Z
                        Else
                            curC.Add(jtS)
                        End If

                    End If

                Next
                ' When every solid shares one centroid height curC is still empty, so the whole
                ' group moves into it.
                If curC.Count = 0 Then
                    curC.AddRange(minC)
                    minC = Nothing
                End If
                '获取顶部台阶融合体
                Dim topTpSolid As Solid = Intersect.GetUnionSolid(curC)
                '获取台阶边
                Dim cc As New CurveArray
                Dim i As Integer = 0
                Dim j As Integer = 0
                curZ = Integer.MinValue
                Dim dir As Integer = 1
                For i = j + 1 To cc.Size - 1 + j
                    Dim c As Line = cc.Item(i Mod cc.Size)
                    If c.Direction.Z <> 0 Then
                        dir = CInt(c.Direction.Z)
                        Exit For
                    End If
                Next

                Dim hpTemps As New List(Of Curve)
                Dim hpTemps1 As List(Of Curve) = Nothing
                Dim isOpenIf As Boolean = False
                Dim isPositive As Boolean = False
                For i = j + 1 To cc.Size - 1 + j
                    Dim c As Line = cc.Item(i Mod cc.Size)
                    If isOpenIf Then
                        If c.Direction.Z = 0 Then
                            hpTemps1.Add(c)
                        Else
                            If c.Direction.Z * dir > 0 Then
                                isPositive = True
                            End If
                            If c.Direction.Z * dir < 0 Then
                                If isPositive Then
                                    hpTemps.AddRange(hpTemps1)
                                    isOpenIf = False
                                End If
                            End If
                        End If

                    Else
                        If c.Direction.Z * dir < 0 Then
                            hpTemps1 = New List(Of Curve)
                            isOpenIf = True
                            isPositive = False
                        End If

                    End If

                Next
                ' The height range starts at zcdheight and is widened by each girder's absolute
                ' elevation range. For example, zcdheight 0 and a girder spanning 2.5 to 3.0 give
                ' minHeight 0, maxHeight 3.0 and delt 3.0.
                Dim minZ As Double = 0
                Dim maxZ As Double = 0
                Dim minHeight As Double = zcdheight
                Dim maxHeight As Double = zcdheight
                Dim delt As Double = 0
                For Each elem As Element In colGirder
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, minZ, maxZ)
                    If minZ < minHeight Then
                        minHeight = minZ
                    End If
                    If maxZ > maxHeight Then
                        maxHeight = maxZ
                    End If
                Next
                delt = maxHeight - minHeight
                ' Each edge loop of a planar face is extruded 1 unit downward, and the face of
                ' that extrusion with the same normal as the original is then extruded down by
                ' delt. This adds a block that reaches across the girder height range.
                For Each fc As Face In topTpSolid.Faces
                    If TypeOf (fc) Is PlanarFace Then
                        For Each hp As CurveLoop In fc.GetEdgesAsCurveLoops
                            Dim ss As Solid = Nothing
                            Try
                                ' A loop that cannot be extruded leaves ss as Nothing, and the
                                ' later steps for that loop fall into the swallowed exceptions.
                                ss = GeometryCreationUtilities.CreateExtrusionGeometry(New List(Of CurveLoop) From {hp}, New XYZ(0, 0, -1), 1)
                            Catch ex As Exception

                            End Try
                            Dim ssFace As Face = CalcGeometry3D.GetSolidFace(ss, fc.ComputeNormal(New UV(0.5, 0.5)))
                            ' No block is added when the girders and zcdheight span no height
                            ' beyond Precision2.
                            If delt > ComponentLib.GeometryMath.Precision2 Then
                                Try
                                    Dim tmpSolid As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(ssFace.GetEdgesAsCurveLoops, New XYZ(0, 0, -1), delt)
                                    ' The array grows by one slot for each added block, keeping
                                    ' the original solids in front.
                                    ReDim Preserve solids(solids.Length)
                                    solids(solids.Length - 1) = tmpSolid
                                Catch ex As Exception

                                End Try
                            End If
                        Next
                    Else
                        If TypeOf (fc) Is PlanarFace Then
                            If delt > ComponentLib.GeometryMath.Precision2 Then
                                Try
                                    Dim tmpSolid As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(fc.GetEdgesAsCurveLoops, New XYZ(0, 0, -1), delt)
                                    ReDim Preserve solids(solids.Length)
                                    solids(solids.Length - 1) = tmpSolid
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    End If

                Next
                ' The final result is the union of the original solids and every block that was
                ' added.
                unionSolid = Intersect.GetUnionSolid(solids)
            Catch ex As Exception

            End Try
            Return unionSolid

        End If
    End Function

#End Region

#Region "#获取梁所在的周边元素方法"
    ''' <summary>
    ''' 获取梁对应的所在位置的模板
    ''' </summary>
    ''' <param name="colCrossWall"></param>
    ''' <param name="colCrossGirder"></param>
    ''' <param name="colCrossPole"></param>
    ''' <param name="boardElem"></param>
    ''' <param name="griderParam1">图形不相交的支持梁集合</param>
    ''' <param name="griderParam2">周边相交支持梁集合</param>
    ''' <param name="griderParam3">图形相交的的支持梁集合</param>
    ''' <remarks></remarks>
    Private Sub GetGriderElement(colCrossWall As Collection, colCrossGirder As Collection, colCrossPole As Collection,
                                       boardElem As Element,
                                       ByRef griderParam1 As Collection,
                                       ByRef griderParam2 As Collection,
                                       ByRef griderParam3 As Collection)
        Dim boardgeo As GraphicsBlock = Nothing
        Dim girdergeo As GraphicsBlock = Nothing
        ' All three outputs are created when Nothing so that the Add calls below always have a
        ' target.
        If griderParam1 Is Nothing Then
            griderParam1 = New Collection
        End If
        If griderParam2 Is Nothing Then
            griderParam2 = New Collection
        End If
        If griderParam3 Is Nothing Then
            griderParam3 = New Collection
        End If

        '先处理梁的环境
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0 Then
            For Each girderElem As Element In colCrossGirder
                ' Only girders whose solids intersect curEle are considered.
                If IsSolidIntersect(curEle, girderElem, True) = False Then
                    Continue For
                End If
                girdergeo = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girderElem)
                Dim girderHeight As Double = 0.0   '梁构件高度
                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, girderElem, 0, girderHeight, m_app)
                If girdergeo IsNot Nothing Then
                    boardgeo = ConstructGirderAreaObj(girderElem) '梁构件面矩形对象
                    ' Girders whose line graphic has no length are skipped before any wall is
                    ' tested.
                    If girdergeo.CalcLen() <= PRECISION Then
                        Continue For
                    End If
                    Dim isOverObj As Boolean = False
                    Dim isBrokenGirder As Boolean = False
                    Dim wallGeo As GraphicsBlock = Nothing
                    Dim zAbtMax As Integer = 0
                    Dim zAbtMin As Integer = 0
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, zAbtMin, zAbtMax)
                    For Each wallElem As Element In colCrossWall
                        '判断连续墙上沿开孔剪墙换另一墙计算
                        Dim wallsolids() As Solid = CalcGeometry3D.GetSolids(wallElem, False, ViewDetailLevel.Fine)
                        If wallsolids Is Nothing OrElse wallsolids.Length = 0 Then
                            Continue For
                        End If
                        Dim bx As BoundingBoxXYZ = Intersect.GetUnionSolid(wallsolids).GetBoundingBox
                        ' The bounding box Z is offset by the transform origin and then multiplied
                        ' by 304.8 to turn feet into millimetres, with CInt rounding. For example,
                        ' 10 ft becomes 3048.
                        Dim maxHeight As Integer = CInt((bx.Max.Z + bx.Transform.Origin.Z) * 304.8)
                        Dim minHeight As Integer = CInt((bx.Min.Z + bx.Transform.Origin.Z) * 304.8)
                        '获取梁和剪力墙都在的部分
                        Dim juncheight As Integer = 0
                        ' A wall counts when its height range overlaps the girder's, or when its
                        ' top matches the girder's bottom.
                        If BaseGraphy.IsCross(zAbtMax, zAbtMin, maxHeight, minHeight, juncheight) OrElse Math.Abs(zAbtMin - maxHeight) < 0.00001 Then
                            wallGeo = BaseGraphy.GetWallMidlineObj(wallElem)
                            If wallGeo IsNot Nothing Then
                                Dim delWallWidth As Double = 0
                                If TypeOf wallElem Is Wall Then
                                    ' Only Wall elements get a width, converted to millimetres;
                                    ' any other element is treated as having width 0.
                                    delWallWidth = CType(wallElem, Wall).Width * 304.8
                                End If
                                ' Only walls parallel to the girder are tested. The wall line is
                                ' extended and then widened by half the wall width on each side
                                ' into an area that is compared with the girder's area object.
                                If LayerObjectClass.IsParallelObj(girdergeo, wallGeo) Then
                                    wallGeo = GetExtendWallLocation(wallGeo, wallElem, colCrossWall)
                                    Dim delObj As GraphicsBlock = BaseGraphy.GetAreaObj(wallGeo, CInt(delWallWidth / 2))
                                    ' Both flags only ever become True, so one matching wall is
                                    ' enough to set either of them for the girder.
                                    If OverlayClass.IsOverGraphy(delObj, boardgeo) Then
                                        isOverObj = True
                                    End If
                                    If Not BaseGraphy.IsAnGirder(delObj, CInt(delWallWidth), boardgeo, CInt(girderHeight)) Then
                                        isBrokenGirder = True
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' Every girder that reaches this point goes into griderParam2. Overlapped
                    ' girders also go into griderParam3, and they go into griderParam1 only when
                    ' no wall marked them as broken; overlapped and broken gives griderParam3 and
                    ' griderParam2 only.
                    If isOverObj Then
                        '图形相交的支持梁集合
                        griderParam3.Add(girderElem)
                        If Not isBrokenGirder Then
                            '图形不相交的支持梁集合
                            griderParam1.Add(girderElem)
                        End If
                        '周边相交支持梁集合
                        griderParam2.Add(girderElem)
                    Else
                        '图形不相交的支持梁集合
                        griderParam1.Add(girderElem)
                        '周边相交支持梁集合
                        griderParam2.Add(girderElem)
                    End If
                End If
            Next
        End If

    End Sub


#End Region

#Region "#开洞影响框架梁板标注"

    Public Overrides Sub Calc()
        ' Position values are set before anything else is collected.
        SetPosValue(True)

        '获取所有碰撞构件
        InitIntersectComponent()

        ' This collection step fills the collections that were just reset, using curEle and its
        ' document.
        GetAllDecorateInterElems(curEle.Document, curEle)

        ' The linear-decoration hole thresholds are read into fields already scaled by
        ' GetLinearDecoHoleCondition.
        GetLinearDecoHoleCondition(linearDecoHoleCondition, linearDecoHoleConditionQD)

        '判断是按照数量还是按照名称
        isDecorateDoorWindowAmount = IsDecorateDoorWindowAmountByTypeName(m_doc, curEle)

        Dim styleName As String = "DedMcmPRECISION"
        ' The value for this style name is written into the two fields by reference.
        GetConditionValue(styleName, DedMcmPRECISION, DedMcmPRECISIONQD)
        ' Each component class code selects its own calculation; TP and WM use CalcTP1 and
        ' CalcWM1, and an unknown code returns without calculating anything.
        Select Case curValue.cptClass
            Case "LDM"
                CalcLDM()
            Case "NQM"
                CalcNQM()
            Case "TP"
                CalcTP1()
            Case "WQM"
                CalcWQM()
            Case "WM"
                CalcWM1()
            Case "DLZM"
                CalcDLZM()
            Case "LC"
                CalcLC()
            Case "TJX"
                CalcTJX()
            Case "QQ"
                CalcQQ()
            Case Else
                Return
        End Select

    End Sub

    '******************内部函数************************

    ''' <summary>
    ''' 初始化全局碰撞构件集合变量
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub InitIntersectComponent()
        '支柱碰撞
        colPole = New Collection
        ' Every collision collection is replaced by a new empty Collection, which drops whatever
        ' an earlier Calc run left in it.
        colKPole = New Collection
        colGPole = New Collection
        colQPole = New Collection
        colLDMJSJ = New Collection
        '墙体碰撞
        colWall = New Collection
        colWallLB = New Collection
        colMCD = New Collection
        '开洞碰撞
        colWindow = New Collection
        colDoor = New Collection
        '线性构件
        colLineDecorate = New Collection
        '钢垫板
        colKTB = New Collection
        colCT = New Collection
        '起开碰撞
        colFloor = New Collection
        colGirder = New Collection
        colAllGirder = New Collection
        colWMQJ = New Collection
        colSBJC = New Collection
        colJBQ = New Collection
        colFL = New Collection
        colGL = New Collection
        colTrench = New Collection
        colTp = New Collection
        colLDMQJ = New Collection
        colStep = New Collection
        colRampway = New Collection
        colYP = New Collection
        colTYTG = New Collection
        colYX = New Collection
        colLB = New Collection
        colTwall = New Collection
        colQwall = New Collection
        colQL = New Collection
        colStair = New Collection
        colRoom = New Collection
        '2017版定额中新增碰撞构件（默认都添加到墙体中）
        colBayWindow = New Collection
        '2019定额中新增碰撞构件
        colQQ = New Collection
        colTJX = New Collection
        colZM = New Collection
        colYD = New Collection

    End Sub


    ''' <summary>
    ''' 获取孔洞在200*200mm2以上装饰线不计入内孔面积、内孔面积在300*300mm2以下不计算
    ''' </summary>
    ''' <param name="holeCondition">表示大于200*200变量</param>
    ''' <param name="holeConditionQD">表示大于300*300变量</param>
    ''' <remarks></remarks>
    Private Sub GetLinearDecoHoleCondition(ByRef holeCondition As Double, ByRef holeConditionQD As Double)
        ' Both thresholds are read under this one style name.
        Dim styleName As String = "linearDecoHoleConditionQD"
        GetConditionValue(styleName, holeCondition, holeConditionQD)
        ' Scaling by 1,000,000 turns a stored 0.04 into 40000, which is the area of a 200 by 200
        ' square.
        holeCondition = holeCondition * 1000000.0
        holeConditionQD = holeConditionQD * 1000000.0
    End Sub

#End Region


End Class
