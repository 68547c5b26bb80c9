' Collects stair geometry and reinforcement inputs from Revit stair elements for rebar layout.
' GetStairsRun and GetStairRunLine walk each run's stairs path and convert Line or Arc segments
' into 2D graphics blocks. LoadStairRunRebarInfo merges a run's saved parameters with defaults
' chosen by stair type. The girder methods find beams around a run or landing by filtering
' candidates by bounding box first and then applying finer geometric tests. The shared state is
' m_doc/m_app, allGirderList, IntersectEleDic and DefaultStairRunParaCol, so the girder routines
' depend on those lists having been filled before they run.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Structure
Imports MxDrawMPInterface
Imports RevitTranCxSolid.Tran2D3D
Imports RevitCXConversionLib.Operation
Imports CXSolidClass
Imports CadLib.StructLib
Imports CadLib
Imports GraphicsMathLib
Imports Autodesk.Revit
Imports Autodesk.Revit.DB.Visual
Imports RebarFunc.BoxRelate
Imports Autodesk.Revit.DB.Rebar
Imports RevitLib
Imports LockClass
Imports ElevationLib
Imports Graphics2DLib
Imports CxGeometryLib
Imports RebarFunc.FilterElementClass
Imports CadLib.GraphyType
Imports Autodesk.Revit.DB.Plumbing
Imports RebarFunc.BaseGraphicGet
Imports RebarFunc
Imports DataStructureLib


Partial Public Class NewStairCalcClass
    Inherits BaseGraphy


#Region "楼梯间休息平台"
    ''' <summary>
    ''' 获取楼梯连接的休息平台梁
    ''' </summary>
    ''' <param name="landClass">楼梯间休息平台信息类</param>
    ''' <param name="intersectList">相交构件集合</param>
    ''' <returns>休息平台待布置梁集合 key 边 value 梁</returns>
    Private Function GetStairLandBorderGirder(ByVal landClass As StairLandClass, ByVal intersectList As List(Of Element)) As Dictionary(Of Integer, Collection)

        '过滤实体内有交点的构件
        Dim filterElements As List(Of Element) = FilterComponentsBySolidBox(landClass.solid, intersectList, 20)
        ' The dictionary key is the 1-based index of the landing outline segment, and the value
        ' holds the girders found along that segment; a segment with no girders gets no key.
        Dim returnEleDic As New Dictionary(Of Integer, Collection)
        If filterElements.Count > 0 Then
            '获取所有相交构件ID列表
            Dim eleIdList As New List(Of ElementId)
            For Each eleItem As Element In filterElements
                eleIdList.Add(eleItem.Id)
            Next
            '获取休息平台板原位标注靠近外墙的边
            Dim oriObj As GraphicsBlock = landClass.oriObj
            ' maxZ is in feet and Height in millimetres, so this is the mid-thickness elevation of
            ' the landing in mm. For example, maxZ 10 ft and Height 120 give 3048 − 60 = 2988.
            Dim findLineZ As Double = landClass.maxZ * 304.8 - landClass.Height * 0.5
            Dim gCount As Integer = DirectCast(oriObj, UnionBlock).data.Count
            ' The outline's data collection is indexed from 1, so the loop runs from 1 to Count
            ' inclusive.
            For i As Integer = 1 To gCount
                Dim objCol As New Collection
                If TypeOf DirectCast(oriObj, UnionBlock).data(i) Is PolyLineBlock Then
                    Dim ptCol = DirectCast(DirectCast(oriObj, UnionBlock).data(i), GraphicsBlock)
                    Dim resultCol As IList(Of Element) = Nothing
                    ' Searches only among the pre-filtered candidate ids, with a tolerance of 25
                    ' in both directions around the segment at findLineZ; resultCol receives the
                    ' hits.
                    FilterElementClass.GetElementByGraphy(m_doc, ptCol, findLineZ, 25, 25, eleIdList, resultCol)
                    '处理构件的一条边的情况
                    Call GetLineToEleLists(m_doc, m_app, resultCol, ptCol, objCol)
                    If objCol.Count > 0 Then
                        returnEleDic.Add(i, objCol)
                    End If
                Else
                    ' Every segment that is not a polyline is treated as an arc.
                    Dim arc As ArcBlock = DirectCast(oriObj, UnionBlock).data(i)
                    For Each eleItem As Element In filterElements
                        Dim elegraph As GraphicsBlock = Graphics2D.GetLocationGraphy(m_doc, m_app, eleItem)
                        Dim landPt As PointDouble = ComponentMath.GetOriginPtByMbr(elegraph.DblMbr)
                        Dim arcPt As PointDouble = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
                        ' For arc segments the test is a centre-to-centre distance between
                        ' bounding rectangles, not a true distance to the curve. Any candidate
                        ' whose location-graph centre is more than 80 away from the arc's centre
                        ' is skipped.
                        Dim dis As Double = ComponentMath.CalcDistance(landPt, arcPt)
                        If dis > 80 Then
                            Continue For
                        End If
                        ' objCol is keyed by element id, so a girder is added at most once per
                        ' segment.
                        If objCol.Contains(eleItem.Id.ToString) Then
                            Continue For
                        End If
                        objCol.Add(eleItem, eleItem.Id.ToString)
                    Next
                    If objCol.Count > 0 Then
                        returnEleDic.Add(i, objCol)
                    End If
                End If
            Next
        End If
        Return returnEleDic
    End Function
#End Region

#Region "获取梯段信息"
    ''' <summary>
    ''' 根据楼梯梯段获取默认钢筋信息
    ''' </summary>
    ''' <param name="stairRun">梯段信息类</param>
    ''' <param name="paraCol">钢筋信息内存集合</param>
    Private Sub LoadStairRunRebarInfo(ByVal stairRun As StairRunClass, ByRef paraCol As Collection)
        ' paraCol is replaced by a fresh collection, so anything the caller passed in is
        ' discarded.
        paraCol = New Collection
        ' Values already saved for this run are loaded first. Because of that ordering, the
        ' default loop below only fills in columns that are still missing.
        Call StairDataClass.Load_tbl_stair_parameter_data(stairRun.stairRun.Id.IntegerValue, paraCol)

        Dim key As String = "tbl_pbcs_value_data"
        ' Stair runs whose note is "stairtype_Stair" take defaults from the tbl_pbts table; every
        ' other run uses tbl_pbcs.
        If stairRun.note.Equals("stairtype_Stair") Then
            key = "tbl_pbts_value_data"
        End If

        Dim typeItemList = DirectCast(DefaultStairRunParaCol.Item(key), Collection)
        ' stairRun.value selects the default row inside the chosen table. A missing table or row
        ' makes Item throw.
        Dim rebarList As Collection = DirectCast(typeItemList.Item(stairRun.value), Collection)
        For Each prop As PropertyItemData In rebarList
            Dim node As Xml.XmlElement = prop.Node
            Dim inner As String = node.GetAttribute("Column_Name")
            ' The InternalValue column is never copied. Columns already present keep their saved
            ' value.
            If paraCol.Contains(inner) OrElse inner.Equals("InternalValue") Then
                Continue For
            End If

            Dim vlInner As String = node.GetAttribute("Value")
            paraCol.Add(vlInner, inner)
        Next
    End Sub
#End Region

#Region "获取梯段两侧图形对象"


    ''' <summary>
    ''' Sorts the sections by elevation and returns the two adjacent entries around the middle of
    ''' the run, or Nothing when there are fewer than two. With 2 entries the loop covers indices
    ''' 0..1, and with 6 entries it covers 2..3. CInt uses banker's rounding, so 3 or 5 entries both
    ''' give index 2 and the loop covers 1..2. tbHou does not affect the result.
    ''' </summary>
    Private Function GetStairRunMidHeightGraphicObjs(ByVal graphDic As Dictionary(Of Double, GraphicsBlock()), ByVal tbHou As Double) As Dictionary(Of Double, GraphicsBlock())
        '需要排序从小到大
        Dim graphList As New List(Of KeyValuePair(Of Double, GraphicsBlock()))(graphDic)
        graphList.Sort(New Comparison(Of KeyValuePair(Of Double, GraphicsBlock())) _
                       (Function(l As KeyValuePair(Of Double, GraphicsBlock()), r As KeyValuePair(Of Double, GraphicsBlock())) l.Key.CompareTo(r.Key)))

        If graphList.Count <= 1 Then Return Nothing
        Dim graphReturnDic As New Dictionary(Of Double, GraphicsBlock())
        '获取楼梯梯段中段上下标高
        Dim minIndex As Integer = CInt(graphList.Count / 2)
        Dim maxIndex As Integer = CInt(graphList.Count / 2)

        For i As Integer = minIndex - 1 To maxIndex
            Dim key As KeyValuePair(Of Double, GraphicsBlock()) = graphList(i)
            Dim keyD As Double = key.Key
            Dim valueD As GraphicsBlock() = key.Value
            graphReturnDic.Add(keyD, valueD)
        Next
        Return graphReturnDic
    End Function

#End Region

#Region "获取梯段中段线图形对象"
    ''' <summary>
    ''' Chooses one section's graphics as the run's mid-height slice, with sections ordered from low
    ''' to high elevation.
    ''' </summary>
    Private Function GetMidHeightGraphicObjs(ByVal graphDic As Dictionary(Of Double, GraphicsBlock()), ByVal tbHou As Double) As GraphicsBlock()
        '需要排序从小到大

        Dim graphList As New List(Of KeyValuePair(Of Double, GraphicsBlock()))(graphDic)
        graphList.Sort(New Comparison(Of KeyValuePair(Of Double, GraphicsBlock())) _
                       (Function(l As KeyValuePair(Of Double, GraphicsBlock()), r As KeyValuePair(Of Double, GraphicsBlock())) l.Key.CompareTo(r.Key)))
        If graphList.Count = 0 Then Return Nothing
        ' One or two sections: the highest one is returned.
        If graphList.Count <= 2 Then Return graphList(graphList.Count - 1).Value
        '从mincount-2，但如果梯段中间有平台板则不能计算在内,，和上一个梯段的高度-梯段高度要等于楼梯板的厚度
        Dim mList() As Integer = Nothing
        For i As Integer = 0 To graphList.Count - 2
            Dim mValue As Double = graphList(i).Key
            Dim mValue_next As Double = graphList(i + 1).Key
            ' Converts the elevation gap between neighbouring sections from feet to whole
            ' millimetres.
            Dim mHeight As Double = Math.Round((mValue_next - mValue) * 304.8)
            ' A gap equal to the slab thickness tbHou (within 1 mm) is skipped, and only the lower
            ' indices of the other gaps go into mList. For example, with tbHou 120 and gaps of
            ' 120, 150 and 150 mm, mList becomes [1, 2].
            If Math.Abs(Math.Round(mHeight - tbHou)) < 1 Then Continue For
            If mList Is Nothing Then
                ReDim mList(0)
            Else
                ReDim Preserve mList(mList.Length)
            End If
            mList(mList.Length - 1) = i
        Next
        ' If every gap matched the slab thickness, the third-highest section is used as the
        ' fallback.
        If mList Is Nothing Then Return graphList(graphList.Count - 3).Value
        ' Picks the middle entry of mList. CInt rounds half to even, so [0, 2, 3] gives CInt(1.5)
        ' = 2, and the method returns graphList(3).
        Dim minIndex As Integer = CInt(mList.Count / 2)
        Dim getObjs As GraphicsBlock() = graphList(mList(minIndex)).Value
        If getObjs Is Nothing Then
            getObjs = graphList(graphList.Count - 3).Value
        End If
        Return getObjs
    End Function
#End Region

#Region "获取梯段"
    ''' <summary>
    ''' 获取楼梯梯段集合
    ''' </summary>
    ''' <param name="stair">楼梯构件</param>
    ''' <returns>梯段集合</returns>
    Public Function GetStairsRun(ByVal stair As Element, ByRef stairRunAreaObj As Collection,
                                 ByRef stairRunLineObj As Collection, ByRef stairBaseZ As Collection) As Collection

        '获取几何选项
        Dim geomOpt As Options = m_app.Create.NewGeometryOptions()
        ' ComputeReferences makes the returned geometry carry references, at some extra cost.
        geomOpt.ComputeReferences = True    '允许引用

        Dim returnValue As New Collection

        stairRunLineObj = New Collection              '获取楼梯中心线集合
        stairBaseZ = New Collection                   '获取楼梯中心线底部标高集合
        stairRunAreaObj = New Collection
        ' For an element that is not a Stairs, the result and all three ByRef collections come
        ' back empty rather than Nothing.
        If TypeOf (stair) Is Stairs Then

            '两个参数都不存在时直接退出
            If Not stair.get_Parameter(CType(-1013440, BuiltInParameter)) Is Nothing OrElse
                Not stair.get_Parameter(CType(-1018502, BuiltInParameter)) Is Nothing Then
            Else
                ' The ByRef collections have already been reset at this point, so callers get
                ' empty collections along with a Nothing result.
                Return Nothing
            End If

            '获取所有楼梯梯段
            Dim stairRunIds As List(Of ElementId) = DirectCast(stair, Stairs).GetStairsRuns()

            If stairRunIds Is Nothing OrElse stairRunIds.Count = 0 Then
                Return Nothing
            End If
            ' maxElev is not reset for each run, so a run with no solid geometry reuses the value
            ' from the previous run.
            Dim maxElev As Double = 0.0            '标高的集合
            '遍历所有的梯段
            For Each stairsRunId As ElementId In stairRunIds
                Dim stairsRun As StairsRun = m_doc.GetElement(stairsRunId)
                Dim getGeom As GeometryElement = stairsRun.get_Geometry(geomOpt)
                For Each geomObj As GeometryObject In getGeom
                    If TypeOf (geomObj) Is Solid Then
                        Dim solid As Solid = geomObj
                        ' If a run has several solids, the centroid Z (in feet) of the last one
                        ' wins. This value is what goes into stairBaseZ.
                        maxElev = solid.ComputeCentroid.Z
                    End If
                Next

                Dim actualRunWidth As Double = stairsRun.ActualRunWidth() * 304.8
                ' The tread depth is rounded to whole millimetres. Despite its variable name, it
                ' is the third value of each triplet.
                Dim midHei As Double = CInt(RevitVersionClass.GetElemParameter(stairsRun, "STAIRS_RUN_ACTUAL_TREAD_DEPTH").AsDouble() * 304.8)
                '该梯段的路径--多截面
                Dim curveLoop As CurveLoop = stairsRun.GetStairsPath
                Dim mHei = maxElev
                If Not curveLoop Is Nothing Then

                    Dim curveLoopIterator As CurveLoopIterator = curveLoop.GetCurveLoopIterator()
                    While curveLoopIterator.MoveNext()

                        Dim midLength As Double = curveLoopIterator.Current.ApproximateLength * 304.8
                        ' returnValue is a flat list of triplets, one per path segment: segment
                        ' length in mm, run width in mm, and tread depth. Readers must step
                        ' through it three items at a time.
                        returnValue.Add(midLength)
                        returnValue.Add(actualRunWidth)   '添加梯段宽度
                        returnValue.Add(midHei)     '添加梯宽

                        '添加楼梯中心线
                        '获取中心线
                        If TypeOf curveLoopIterator.Current Is Line Then
                            Dim cols As New Collection
                            cols.Add(TryCast(curveLoopIterator.Current, Line))
                            Dim liObj As GraphicsBlock = Nothing
                            Graphics2D.GetGraphyByObjCol(cols, liObj)
                            If Not liObj Is Nothing AndAlso Not stairRunLineObj.Contains(stairsRunId.ToString) Then
                                ' All three collections are keyed by the run id, so only the
                                ' first Line or Arc of each run is added here.
                                stairRunLineObj.Add(liObj, stairsRunId.ToString)
                                stairBaseZ.Add(mHei, stairsRunId.ToString)
                                stairRunAreaObj.Add(Cx2DGeometry.GetAreaObj(liObj, actualRunWidth / 2), stairsRunId.ToString)
                                ' stairRunAreaObj alternates a keyed area polygon (half-width
                                ' offset around the centreline) with an unkeyed width entry, so
                                ' positional readers see area, width, area, width.
                                stairRunAreaObj.Add(actualRunWidth)   '添加梯段宽度
                            End If
                        ElseIf TypeOf curveLoopIterator.Current Is Arc Then
                            Dim cols As New Collection
                            cols.Add(TryCast(curveLoopIterator.Current, Arc))
                            Dim liObj As GraphicsBlock = Nothing
                            Graphics2D.GetGraphyByObjCol(cols, liObj)
                            If Not liObj Is Nothing AndAlso Not stairRunLineObj.Contains(stairsRunId.ToString) Then
                                stairRunLineObj.Add(liObj, stairsRunId.ToString)
                                stairBaseZ.Add(mHei, stairsRunId.ToString)
                                stairRunAreaObj.Add(Cx2DGeometry.GetAreaObj(liObj, actualRunWidth / 2), stairsRunId.ToString)
                                stairRunAreaObj.Add(actualRunWidth)
                            End If
                        End If


                    End While

                End If
            Next
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' 获取梯段中心线
    ''' </summary>
    ''' <param name="m_doc">文档</param>
    ''' <param name="elem">单梯段构件</param>
    ''' <param name="stairRunLineObj">返回梯段信息</param>
    Public Sub GetStairRunLine(ByVal m_doc As Document, ByVal elem As Element, ByRef stairRunLineObj As Collection)
        ' For a single run, every Line or Arc segment of the path is converted in order. liObj
        ' keeps the last converted segment, and only that one is stored under the run id.
        If TypeOf elem Is StairsRun Then
            Dim liObj As GraphicsBlock = Nothing
            Dim curveLoop As CurveLoop = DirectCast(elem, StairsRun).GetStairsPath()
            If Not curveLoop Is Nothing Then
                Dim curveLoopIterator As CurveLoopIterator = curveLoop.GetCurveLoopIterator()
                '存储每条边的楼梯信息,使用GraphicsBlock类表示
                Dim arr As New List(Of GraphicsBlock)
                While curveLoopIterator.MoveNext()
                    Dim tolMidLen As Double = curveLoopIterator.Current.ApproximateLength * 304.8
                    If TypeOf curveLoopIterator.Current Is Line Then         '如果是直线

                        Dim cols As New Collection
                        cols.Add(TryCast(curveLoopIterator.Current, Line))
                        Graphics2D.GetGraphyByObjCol(cols, liObj)
                        '获取中心线
                    ElseIf TypeOf curveLoopIterator.Current Is Arc Then
                        Dim cols As New Collection
                        cols.Add(TryCast(curveLoopIterator.Current, Arc))
                        Graphics2D.GetGraphyByObjCol(cols, liObj)
                    End If
                    ' A segment that is neither Line nor Arc leaves liObj unchanged, so the
                    ' previous segment's graphic is appended again.
                    arr.Add(liObj)
                End While

                '将图形信息添加到stairRunLineObj里面
                If Not liObj Is Nothing AndAlso Not stairRunLineObj.Contains(elem.Id.ToString) Then
                    stairRunLineObj.Add(liObj, elem.Id.ToString)
                End If
            End If

        ElseIf TypeOf elem Is Stairs Then
            ' For a whole staircase, the collection is reset and the method recurses once per run.
            ' Each run's entry is keyed by that run's id.
            stairRunLineObj = New Collection              '获取楼梯中心线集合
            Dim stairRunIds As List(Of ElementId) = DirectCast(elem, Stairs).GetStairsRuns()
            For Each stairsRunId As ElementId In stairRunIds
                Dim stairsRun As Element = m_doc.GetElement(stairsRunId)
                GetStairRunLine(m_doc, stairsRun, stairRunLineObj)
            Next
        End If
    End Sub
#End Region

#Region "获取梯段路径线"
    ''' <summary>
    ''' Returns the first non-null curve of the run's stairs path, or Nothing when the path is
    ''' missing or empty.
    ''' </summary>
    Public Function GetStairRunCurve(ByVal elem As StairsRun) As Curve

        Dim returnValue As Curve = Nothing

        Dim curveLoop As CurveLoop = DirectCast(elem, StairsRun).GetStairsPath()
        If Not curveLoop Is Nothing Then
            Dim curveLoopIterator As CurveLoopIterator = curveLoop.GetCurveLoopIterator()
            While curveLoopIterator.MoveNext()
                Dim tolMidLen As Double = curveLoopIterator.Current.ApproximateLength * 304.8
                If curveLoopIterator.Current Is Nothing Then
                    Continue While
                Else
                    returnValue = curveLoopIterator.Current
                    Exit While
                End If
            End While
        End If
        Return returnValue
    End Function
#End Region

#Region "获取梯段上下梁"
    ''' <summary>
    ''' upGirder and downGirder are only assigned when a qualifying girder is found, so callers
    ''' should pre-set them. minZ and maxZ are passed ByVal and are overwritten here by the run
    ''' solid's bounding box when one exists.
    ''' </summary>
    Private Sub GetStairRunUpAndDownGirder(ByVal stairRun As StairRunClass, ByVal minZ As Double, ByVal maxZ As Double, ByRef upGirder As Element, ByRef downGirder As Element)
        ' Coarse pass over allGirderList: girders within 25 of the run solid's box, then narrowed
        ' by the run element's own box.
        Dim tempInsertC As List(Of Element) = FilterComponentsBySolidBox(stairRun.solid, allGirderList, 25)

        Dim insertCol As List(Of Element) = FilterComponentsByBox(stairRun.stairRun, tempInsertC)

        If insertCol Is Nothing OrElse insertCol.Count = 0 Then Return
        Dim mBox As BoundingBoxXYZ = GetSolidBox(stairRun.solid, 0)
        If Not mBox Is Nothing Then
            maxZ = mBox.Max.Z
            minZ = mBox.Min.Z
        End If
        Dim upZ As Double = Double.MinValue
        Dim downZ As Double = Double.MaxValue

        For i As Integer = 0 To insertCol.Count - 1

            Dim mGirderTopH As Double = 0
            Dim mGirder As Element = insertCol(i)
            ' The girder's absolute top elevation is returned in mm and converted to feet so it
            ' can be compared with minZ and maxZ.
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, mGirder, 0, mGirderTopH)
            mGirderTopH /= 304.8

            ' Each girder is classed by whichever end of the run its top is nearer to; ties go to
            ' the upper side. With minZ 10 ft and maxZ 20 ft, a top at 11 ft is a lower candidate.
            If Math.Abs(minZ - mGirderTopH) < Math.Abs(maxZ - mGirderTopH) Then
                '获取梯段下面的梁
                If mGirderTopH < downZ AndAlso ExtendGirderWhetherInsert(mGirder, mGirderTopH * 304.8, stairRun.solid) Then
                    downGirder = mGirder
                    downZ = mGirderTopH
                End If
            Else
                '获取梯段上面的梁
                If mGirderTopH > upZ AndAlso ExtendGirderWhetherInsert(mGirder, mGirderTopH * 304.8, stairRun.solid) Then
                    upZ = mGirderTopH
                    upGirder = mGirder
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' 判断梁顶面外扩18后向下拉伸的实体是否与梯段实体相交
    ''' </summary>
    ''' <param name="girder">梁信息</param>
    ''' <param name="mGirderTopH">梁顶标高</param>
    ''' <param name="runSolid">梯段实体</param>
    ''' <returns>是否需要布置梯段的梁</returns>
    Private Function ExtendGirderWhetherInsert(ByVal girder As Element, ByVal mGirderTopH As Double, ByVal runSolid As Solid) As Boolean
        ' Only girders already recorded in IntersectEleDic can qualify; any other girder returns
        ' False without a geometric test.
        If Not IntersectEleDic.ContainsKey(girder.Id.IntegerValue) Then Return False
        Dim mGirderInfo = IntersectEleDic(girder.Id.IntegerValue)

        Dim extendObj As GraphicsBlock = Nothing
        ' The girder's top outline is offset outward by 18 before the solid is built.
        GraphicsMathLib.LayerObjectClass.GetExtenGraphy(mGirderInfo.topObj, 18, extendObj, False)
        Dim girderPts = GraphicOperation.GraphyTransOrderPs(extendObj)
        Dim cv As New CurveLoop
        ' Consecutive ordered points become the loop's edges. The loop therefore only closes if
        ' the last ordered point repeats the first.
        For i As Integer = 0 To girderPts.Length - 2
            ' The profile is placed 26 above the girder top.
            Dim ptB As XYZ = GraphicOperation.PointDoubleToXYZ(girderPts(i), mGirderTopH + 26)
            Dim ptE As XYZ = GraphicOperation.PointDoubleToXYZ(girderPts(i + 1), mGirderTopH + 26)

            cv.Append(DirectCast(Line.CreateBound(ptB, ptE), Curve))
        Next
        Dim cvs As New List(Of CurveLoop)
        cvs.Add(cv)
        Dim dir As New XYZ(0, 0, -1)
        ' The prism is extruded downward by the girder height plus 32, so it ends 6 below the
        ' underside. For a 500-deep girder, it spans from top+26 to top−506, which catches runs
        ' that sit just on or under the beam.
        Dim girderSolid = GeometryCreationUtilities.CreateExtrusionGeometry(cvs, dir, (mGirderInfo.height + 32) / 304.8)

        Return GraphicOperation.WhetherTwoSolidsIntersect(runSolid, girderSolid)

    End Function

    ''' <summary>
    ''' 获取楼梯梯段相交的梁
    ''' </summary>
    ''' <param name="ele">楼梯梯段</param>
    ''' <returns>梯段相交的所有梁的集合</returns>
    Public Function LoadStairInsertGirder(ByVal ele As Element) As List(Of Element)
        ' Finds girders intersecting the run within a tolerance of 25, then keeps those that also
        ' pass the run's bounding-box filter.
        Dim eles As List(Of Element) = GetIntersectElements(m_doc, ele, GirderType, 25)
        Dim tolList As List(Of Element) = FilterComponentsByBox(ele, eles)
        Return tolList
    End Function

#End Region
End Class
