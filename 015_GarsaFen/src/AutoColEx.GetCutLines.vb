' Works out which stretches of a wall's location curve are covered by structural columns and trims
' pairs of profile curves where they meet walls or column edges. GetDEdgeFromInstance gathers the
' straight and arc edges of an element's downward faces and lifts them to the height of the wall's
' location curve. GetCutLines uses those edges to add one segment per column that crosses the wall
' curve, orders the segments along the wall and passes them to GetConverCurve, which merges
' overlapping ones. GetCutLinesForWall and GetCutLinesForColumn change two curves passed ByRef,
' keeping the part before the first cut and the part after the last. GetCutLines reads the shared
' m_activeDoc and m_app fields.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComponentFunctionLib

Partial Public Class AutoColEx
    Implements IExternalEventHandler
#Region "根据墙相交的对象自动生成结构柱"

#Region "测试"

#Region "计算填充柱构件的底边缘曲线集合"
    ''' <summary>
    ''' 计算填充柱构件的底边缘曲线集合
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="elm"></param>
    ''' <returns>Microsoft.VisualBasic.Collection</returns>
    ''' <remarks></remarks>
    Private Function GetDEdgeFromInstance(doc As Document, app As Application, elm As Element, wall As Wall) As Collection
        ' Gathers every solid of the element, keeps the line and arc edges of planar faces whose
        ' normal points straight down, then moves those edges by one vertical offset. The offset
        ' takes the first edge's start onto the start height of the wall's location curve. Returns
        ' Nothing when no such edge exists.
        Dim clPositionEdgeLine As New Collection
        Dim geoOptions As Options = app.Create.NewGeometryOptions
        geoOptions.ComputeReferences = True
        '++++++++++++++++获取实体的所有底部分割面的边框信息++++++++++++++++++++++++++++++++++++
        Dim ge As GeometryElement = elm.Geometry(geoOptions)
        Dim geIt As IEnumerator = ge.GetEnumerator
        '++++++++++++++++新增处理完组类型的构件信息++++++++++++++++++++++++++++++++++++++++++++
        Dim isEntry As Boolean = True
        Dim listSolid As New List(Of Solid)

        ' While isEntry is True, GeometryInstance items are read and their nested solids
        ' are gathered, and top-level solids are kept as well. Once an instance yields no
        ' solids, later items are read as top-level solids.
        While geIt.MoveNext
            '判断出构件是否是组
            If isEntry Then
                ' Items that are not instances are kept only when they are solids. Curves, points
                ' and other geometry are skipped.
                Dim geoIn As GeometryInstance = TryCast(geIt.Current, GeometryInstance)
                If geoIn Is Nothing Then
                    Dim topSolid As Solid = TryCast(geIt.Current, Solid)
                    If topSolid IsNot Nothing Then listSolid.Add(topSolid)
                    Continue While
                End If
                ' GetInstanceGeometry gives the nested geometry already placed by the instance
                ' transform, so the collected solids share the model's coordinates.
                Dim geoE As GeometryElement = geoIn.GetInstanceGeometry
                Dim geEm As IEnumerator(Of GeometryObject) = geoE.GetEnumerator
                While geEm.MoveNext
                    Dim geoSolid As Solid = TryCast(geEm.Current, Solid)
                    If geoSolid Is Nothing Then Continue While
                    listSolid.Add(geoSolid)
                End While
                ' listSolid holds the solids from every earlier item as well. The switch to the
                ' plain-solid branch can only happen while nothing has been collected yet.
                If listSolid.Count = 0 Then
                    isEntry = False
                End If
            Else
                Dim geoSolid As Solid = TryCast(geIt.Current, Solid)
                If geoSolid Is Nothing Then Continue While
                listSolid.Add(geoSolid)
            End If
        End While
        For Each sol As Solid In listSolid
            Dim fi As FaceArrayIterator = sol.Faces.ForwardIterator
            While fi.MoveNext
                Dim pf As PlanarFace = TryCast(fi.Current, PlanarFace)
                If pf Is Nothing Then
                    Continue While
                End If
                ' Only faces facing straight down pass. A normal of (0,0,-1) gives |−1+1| = 0 and
                ' is kept. A sloped normal of (0,0.6,-0.8) gives 0.2 and is skipped. The normal is
                ' sampled at one UV point, which is enough for a planar face.
                If Math.Abs(pf.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < 0.0001 Then
                    Dim it As EdgeArrayArrayIterator = pf.EdgeLoops.ForwardIterator
                    While it.MoveNext
                        If TypeOf it.Current Is EdgeArray Then
                            Dim edges As EdgeArray = TryCast(it.Current, EdgeArray)
                            If edges IsNot Nothing Then
                                For Each bottomEdge As Edge In edges
                                    Dim Tcurve As Curve = bottomEdge.AsCurve
                                    ' Only lines and arcs are collected. Edges of any other curve
                                    ' type are dropped without notice.
                                    If TypeOf Tcurve Is Line Then
                                        clPositionEdgeLine.Add(CType(Tcurve, Line), Nothing, Nothing, Nothing)
                                    ElseIf TypeOf Tcurve Is Arc Then
                                        clPositionEdgeLine.Add(CType(Tcurve, Arc), Nothing, Nothing, Nothing)
                                    End If
                                Next
                            End If
                        End If
                    End While
                    ' If a downward face adds nothing and nothing was collected before it, the
                    ' empty collection is returned at once. The caller's Count < 2 check then
                    ' skips the element.
                    If clPositionEdgeLine.Count = 0 Then
                        Return clPositionEdgeLine
                    End If
                End If
            End While
        Next
        ' With no downward edges at all, the method returns Nothing rather than an empty
        ' collection.
        If clPositionEdgeLine.Count = 0 Then Return Nothing
        '++++++++++++++++++++++++++++++将底部曲线集合移动到足够的高度++++++++++++++++++++++++++++
        Dim clChangePositionEdgeLine As New Collection
        ' The first collected edge's start height is the reference for every edge. Example: column
        ' bottom at Z = 0 and wall curve starting at Z = 3.0 give vecMove = (0,0,3.0), so every
        ' edge is raised by 3.0.
        Dim height As Double = CType(clPositionEdgeLine.Item(1), Curve).GetEndPoint(0).Z
        Dim lineHeight As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall)

        '移动向量
        Dim vecMove As New XYZ(0, 0, lineHeight.GetEndPoint(0).Z - height)
        Dim xVec As XYZ = New XYZ(1, 0, 0)
        Dim yVec As XYZ = New XYZ(0, 1, 0)
        Dim zVec As XYZ = New XYZ(0, 0, 1)
        ' Origin carries the offset and the basis stays on the unit axes, so the transform is a
        ' pure translation by vecMove with no rotation or scaling.
        Dim tr As Transform = Transform.Identity
        tr.Origin = vecMove
        tr.Basis(0) = xVec
        tr.Basis(1) = yVec
        tr.Basis(2) = zVec
        '将柱子调整到当前精度要求的高度
        For Each edgeCurve As Curve In clPositionEdgeLine
            ' CreateTransformed returns a new curve. The edges in clPositionEdgeLine stay at their
            ' original height.
            Dim cur As Curve = edgeCurve.CreateTransformed(tr)
            clChangePositionEdgeLine.Add(cur, Nothing, Nothing, Nothing)
        Next
        Return clChangePositionEdgeLine
    End Function
#End Region

#End Region

    ''' <summary>
    ''' 获取与墙相交的截图裂缝轮廓线，按墙线方向排序并合并重合的轮廓
    ''' </summary>
    ''' <param name="wall">墙</param>
    ''' <param name="curves">与墙相交的截图裂缝轮廓线(已排序)</param>
    ''' <returns></returns>
    ''' <remarks>wall与与墙相交的截图裂缝轮廓线中必有包含,无相交的地方，直接添加墙线和轮廓封闭起来</remarks>
    Private Function GetCutLines(wall As Element, curves As List(Of Curve), columns As IList(Of Element)) As List(Of Curve)
        ' Builds one segment of the wall's location curve for each column whose bottom edges cross
        ' it. Columns already touching an existing profile curve are skipped. The segments are
        ' then sorted along the wall and overlaps are merged. With no columns, only the merge is
        ' run on the given curves.
        Dim tmpCurves As List(Of Curve) = New List(Of Curve)

        '如果与墙相交的截图裂缝轮廓线能获取表名没有交集，就使用与墙相交的截图裂缝轮廓线
        If curves IsNot Nothing Then
            ' After this branch tmpCurves and curves point to one list. Segments added to
            ' tmpCurves below are also added to the list the caller passed in.
            tmpCurves = curves
        Else
            curves = tmpCurves
        End If

        '如果没有相交的柱子，进行处理
        If columns Is Nothing OrElse columns.Count = 0 Then
            ' A Nothing or empty column list skips every intersection test. An empty curves list
            ' gives an empty result.
            curves = GetConverCurve(curves)
            Return curves
        End If

        '获取墙的定位线
        Dim curveWall As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall)

        '遍历每个柱子
        For Each column As Element In columns
            Dim columnLines As Collection = RevitGeometryLib.GeometryGraphy.GetBottomEdgeFromInstance(m_activeDoc, m_app, column)
            Dim wallHosLines As Collection = GetDEdgeFromInstance(m_activeDoc, m_app, column, wall)

            ' Fewer than two lifted bottom edges cannot yield two crossing points, so such columns
            ' add nothing.
            If wallHosLines Is Nothing OrElse wallHosLines.Count < 2 Then
                Continue For
            End If
            Dim listPoint As List(Of XYZ) = New List(Of XYZ)()
            Dim boolIn As Boolean = False 'true的时候,说明该柱子已经嵌入到截图裂缝里面了
            For Each columnLine As Curve In curves
                For Each hostLine As Curve In wallHosLines
                    Dim interResults As IntersectionResultArray = Nothing
                    ' Each column edge is flattened to the Z of the profile curve's start, so the
                    ' intersection test runs in that curve's plane.
                    Dim cc As Curve = Autodesk.Revit.DB.Line.CreateBound(New XYZ(hostLine.GetEndPoint(0).X,
                           hostLine.GetEndPoint(0).Y,
                          columnLine.GetEndPoint(0).Z),
                       New XYZ(hostLine.GetEndPoint(1).X, hostLine.GetEndPoint(1).Y,
                         columnLine.GetEndPoint(0).Z))
                    Dim setCompareResult As SetComparisonResult = columnLine.Intersect(cc, interResults)
                    If interResults IsNot Nothing AndAlso interResults.Size > 0 Then
                        boolIn = True   '柱子已经嵌入到截图里面了.
                        ' Exit For leaves only the inner loop. The outer loop keeps testing the
                        ' remaining profile curves, but boolIn stays True and the column is
                        ' skipped.
                        Exit For
                    End If
                Next
            Next
            If boolIn Then Continue For

            ' The bottom edges were lifted to the wall curve's height in GetDEdgeFromInstance, so
            ' they can meet the wall curve in one plane. At most two crossing points are kept.
            For Each hostLine As Curve In wallHosLines
                Dim interResults As IntersectionResultArray = Nothing
                Dim setCompareResult As SetComparisonResult = hostLine.Intersect(curveWall, interResults)
                ' One edge crossing the wall curve twice gives both points at once. Otherwise
                ' single crossings from different edges are collected until two are found.
                If interResults IsNot Nothing AndAlso interResults.Size = 2 Then
                    listPoint.Add(interResults.Item(0).XYZPoint)
                    listPoint.Add(interResults.Item(1).XYZPoint)
                    Exit For
                ElseIf interResults IsNot Nothing AndAlso interResults.Size = 1 Then
                    listPoint.Add(interResults.Item(0).XYZPoint)
                    If listPoint.Count = 2 Then Exit For
                End If
            Next

            If listPoint.Count > 0 AndAlso listPoint.Count <= 2 Then
                Dim tmpPos1 As XYZ = listPoint.Item(0)
                Dim tmpPos2 As XYZ = XYZ.Zero
                ' A column crossed at only one point adds no segment.
                If listPoint.Count = 1 Then Continue For
                If listPoint.Count = 2 Then tmpPos2 = listPoint.Item(1)
                '当墙线是直线
                If curveWall.GetType().Name = "Line" Then
                    Dim wallLine As Line = TryCast(curveWall, Line)
                    ' Two points closer than GeometryMath.Precision2 would give a degenerate line
                    ' and are ignored.
                    If tmpPos1.DistanceTo(tmpPos2) > GeometryMath.Precision2 Then
                        '新建线
                        Dim tmpLine As Line = GeometryClass.CreateLine(tmpPos1, tmpPos2)
                        Dim d1 As XYZ = wallLine.Direction
                        Dim d2 As XYZ = tmpLine.Direction
                        Dim d1d2 As Double = d1.AngleTo(d2)
                        '方向相同
                        If d1d2 < 0.0001 Then
                            tmpCurves.Add(tmpLine)
                        Else
                            Dim tmpLineReverse As Line = Nothing
                            tmpLineReverse = GeometryClass.CreateLine(tmpLine.GetEndPoint(1), tmpLine.GetEndPoint(0))
                            tmpCurves.Add(tmpLineReverse)
                        End If
                    End If
                ElseIf curveWall.GetType().Name = "Arc" Then
                    ' For a curved wall, the segment is an arc on the wall's own circle, centred
                    ' on the angle of the column's location point. The column must therefore have
                    ' a LocationPoint, or DirectCast throws.
                    Dim arcW As Arc = TryCast(TryCast(RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall), Arc), Arc)
                    Dim yDir As XYZ = arcW.YDirection
                    Dim xDir As XYZ = arcW.XDirection
                    Dim locationHole As Location = column.Location
                    Dim posCh As XYZ = DirectCast(locationHole, LocationPoint).Point
                    Dim tmpPos As New XYZ(posCh.X, posCh.Y, arcW.Center.Z)
                    Dim vecStart As XYZ = tmpPos - arcW.Center
                    Dim angArc As Double = vecStart.AngleTo(xDir)
                    ' AngleTo alone is between 0 and π. The sign from YDirection turns it into the
                    ' arc's signed angle, so points on the YDirection-negative side get negative
                    ' angles.
                    If vecStart.DotProduct(yDir) < 0 Then
                        angArc = -angArc
                    End If

                    ' The chord between the two crossing points stands in for the arc length,
                    ' halved for each side. Example: chord 0.6 on radius 3 gives 0.1 rad, so the
                    ' arc runs from angArc−0.1 to angArc+0.1.
                    Dim radianNum As Double = tmpPos1.DistanceTo(tmpPos2) / 2 / arcW.Radius

                    Dim yArcNew As Arc = Arc.Create(arcW.Center, arcW.Radius, angArc - radianNum, angArc + radianNum, xDir,
                                     yDir)
                    tmpCurves.Add(yArcNew)
                End If
            End If
        Next

        '将截图裂缝的线段按顺序排序
        Dim curvesEx As List(Of Curve) = New List(Of Curve)()
        If curveWall.GetType().Name = "Line" Then
            Dim wallLine As Line = TryCast(curveWall, Line)

            ' Insertion sort by squared planar distance from the wall curve's start to each
            ' segment's start. Every item is read as a Line here.
            For Each lnew As Line In tmpCurves
                Dim dis As Double = (curveWall.GetEndPoint(0).X - lnew.GetEndPoint(0).X) * (curveWall.GetEndPoint(0).X - lnew.GetEndPoint(0).X) + (curveWall.GetEndPoint(0).Y - lnew.GetEndPoint(0).Y) *
                (curveWall.GetEndPoint(0).Y - lnew.GetEndPoint(0).Y)
                If curvesEx.Count = 0 Then
                    curvesEx.Add(lnew)
                    Continue For
                End If

                Dim index As Integer = -1
                ' The backward scan leaves index at the lowest position whose distance exceeds the
                ' new one, and the new segment goes before it. Example: stored distances [1, 9]
                ' and new 4: j=1 sets index 1, j=0 does not, giving [1, 4, 9].
                For j As Integer = curvesEx.Count - 1 To 0 Step -1
                    Dim disIt As Double = (curveWall.GetEndPoint(0).X - curvesEx.Item(j).GetEndPoint(0).X) * (curveWall.GetEndPoint(0).X - curvesEx.Item(j).GetEndPoint(0).X) + (curveWall.GetEndPoint(0).Y - curvesEx.Item(j).GetEndPoint(0).Y) *
                    (curveWall.GetEndPoint(0).Y - curvesEx.Item(j).GetEndPoint(0).Y)
                    If dis < disIt Then
                        index = j
                    End If
                Next
                If index <> -1 Then
                    curvesEx.Insert(index, lnew)
                Else
                    curvesEx.Add(lnew)
                End If
            Next

        ElseIf curveWall.GetType().Name = "Arc" Then
            Dim wallArc As Arc = TryCast(curveWall, Arc)
            Dim st1 As Double = wallArc.GetEndParameter(0)

            Dim ed1 As Double = wallArc.GetEndParameter(1)

            ' For a curved wall, segments are ordered by start parameter instead. Every item is
            ' read as an Arc.
            For Each lnew As Arc In tmpCurves
                Dim stn As Double = lnew.GetEndParameter(0)

                ' Parameters below the wall's start parameter are moved up by 2π, so the order
                ' follows the wall's sweep from its start. Example: wall starting at 5.5 and
                ' segment starting at 0.2 gives 6.48, placing it after a segment at 5.8.
                If stn < st1 Then stn += 2 * Math.PI
                If curvesEx.Count = 0 Then
                    curvesEx.Add(lnew)
                    Continue For
                End If
                Dim index As Integer = -1
                For j As Integer = curvesEx.Count - 1 To 0 Step -1
                    Dim st As Double = curvesEx.Item(j).GetEndParameter(0)
                    If st < st1 Then st += 2 * Math.PI
                    If stn < st Then
                        index = j
                    End If
                Next
                If index <> -1 Then
                    curvesEx.Insert(index, lnew)
                Else
                    curvesEx.Add(lnew)
                End If

            Next

        End If
        ' If nothing was sorted, the input list itself is passed on to the merge.
        If curvesEx.Count = 0 Then
            curvesEx = curves
        End If

        '如果与墙相交的截图裂缝轮廓线没有错误，则进行删除多余的截图轮廓
        curvesEx = GetConverCurve(curvesEx)
        Return curvesEx
    End Function

    ''' <summary>
    ''' 获取生成结构基础的平板的轮廓
    ''' </summary>
    ''' <param name="curves">必须是已经排序好的</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetConverCurve(curves As List(Of Curve)) As List(Of Curve)
        ' Walks the sorted curves and grows each unconsumed curve over any later curve it
        ' overlaps. Both indices go into keyIndex. Each index not consumed by an earlier curve
        ' gives exactly one output curve, so overlapping runs collapse to one.
        Dim converCurve As List(Of Curve) = New List(Of Curve)()   '返回的轮廓
        Dim keyIndex As List(Of Integer) = New List(Of Integer)()
        '所有的curves的最后一个与第一个重合，故只计算前面的重合情况，保证curves已经排序
        For index As Integer = 0 To curves.Count - 1
            ' An index merged into an earlier curve is neither a starting curve nor a candidate
            ' again.
            If keyIndex.Contains(index) Then
                Continue For
            End If
            Dim itCur As Curve = curves(index)
            For j As Integer = index + 1 To curves.Count - 1
                If keyIndex.Contains(j) Then
                    Continue For
                End If
                '判断两根线是否等高度,不能等高，都不用生成结构柱，结构柱高度一样，仅限于墙内暗柱
                If Math.Abs(itCur.GetEndPoint(0).Z - curves(j).GetEndPoint(0).Z) > 0.01 Then
                    Continue For
                End If
                ' curves(j) is brought to itCur's height (an arc is moved, other curves are
                ' rebuilt as a straight line between their endpoints), so two segments are
                ' compared in one plane.
                Dim itCurve As Curve
                If TypeOf curves(j) Is Arc Then
                    itCurve = curves(j).CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, itCur.GetEndPoint(0).Z - curves(j).GetEndPoint(0).Z)))
                Else
                    itCurve = Autodesk.Revit.DB.Line.CreateBound(New XYZ(curves(j).GetEndPoint(0).X, curves(j).GetEndPoint(0).Y, itCur.GetEndPoint(0).Z), New XYZ(curves(j).GetEndPoint(1).X, curves(j).GetEndPoint(1).Y, itCur.GetEndPoint(0).Z))
                End If
                ' The comparison uses itCur as grown so far, so a chain of overlapping sorted
                ' segments merges step by step into one curve.
                If GeometryMath.CurveOnCurve(itCur, itCurve, False) Then
                    Dim cL As Curve = itCur
                    Dim cS As Curve = itCurve
                    Dim p1 As XYZ = cS.GetEndPoint(0)
                    Dim p2 As XYZ = cS.GetEndPoint(1)
                    '与cL完全重合
                    If cL.Distance(p1) < GeometryMath.Precision2 AndAlso cL.Distance(p2) < GeometryMath.Precision2 Then
                        ' Both ends of the candidate lie on itCur, so the candidate is contained
                        ' in it. Both are marked and itCur keeps its extent.
                        If Not keyIndex.Contains(index) Then
                            keyIndex.Add(index)
                        End If
                        If Not keyIndex.Contains(j) Then
                            keyIndex.Add(j)
                        End If
                        itCur = cL
                    ElseIf cL.Distance(p1) < GeometryMath.Precision2 Then
                        '++++++++++将p1的起始索引添加到索引列表中,表示curves需要删除的,重复的曲线索引+++++++++++++
                        If Not keyIndex.Contains(index) Then
                            keyIndex.Add(index)
                        End If
                        If Not keyIndex.Contains(j) Then
                            keyIndex.Add(j)
                        End If

                        ' Only the candidate's start lies on itCur, so itCur is extended to the
                        ' candidate's end. Example: itCur (0,0)→(8,0) becomes... rather, itCur
                        ' (0,0)→(5,0) and candidate (3,0)→(8,0) give (0,0)→(8,0).
                        If itCur.GetType() Is GetType(Arc) Then
                            ' The three-point Arc.Create takes the two ends first and a point on
                            ' the arc last. The old end of itCur serves as that middle point.
                            itCur = Arc.Create(itCur.GetEndPoint(0), itCurve.GetEndPoint(1), itCur.GetEndPoint(1))
                        ElseIf itCur.GetType() Is GetType(Line) Then
                            itCur = Line.CreateBound(itCur.GetEndPoint(0), itCurve.GetEndPoint(1))
                        End If
                    End If
                End If
            Next
            ' The merged curve is added even when no overlap was found, so curves with no partner
            ' pass through unchanged.
            converCurve.Add(itCur)
        Next

        Return converCurve
    End Function

    ''' <summary>
    ''' 将墙的轮廓线打断，获得不同的面（比如中间有结构柱的墙会断为多段）
    ''' </summary>
    ''' <param name="walls"></param>
    ''' <param name="cutCurve1"></param>
    ''' <param name="cutCurve2"></param>
    ''' <remarks></remarks>
    Private Sub GetCutLinesForWall(walls As List(Of Element), ByRef cutCurve1 As Curve, ByRef cutCurve2 As Curve)
        ' Trims two profile curves ByRef against each wall's location curve. cutCurve1 keeps its
        ' start up to the first crossing, and cutCurve2 keeps its end from the first crossing. A
        ' trimmed curve is what the next wall is tested against.
        If walls Is Nothing OrElse walls.Count = 0 Then
            Return
        End If
        For Each itW As Wall In walls
            '墙线
            Dim lineWall As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(itW)
            '裁剪的两条轮廓
            Dim interResults As IntersectionResultArray = Nothing

            Dim interResults2 As IntersectionResultArray = Nothing
            ' A curve set to Nothing by an earlier wall is not tested again.
            If cutCurve1 IsNot Nothing Then
                cutCurve1.Intersect(lineWall, interResults)
            End If
            If cutCurve2 IsNot Nothing Then
                cutCurve2.Intersect(lineWall, interResults2)
            End If
            Dim center As XYZ = XYZ.Zero
            If interResults IsNot Nothing AndAlso interResults.Size > 0 Then
                center = interResults.Item(0).XYZPoint
                ' A crossing within 0.0001 of either end of cutCurve1 sets it to Nothing instead
                ' of trimming it.
                If center.DistanceTo(cutCurve1.GetEndPoint(0)) < 0.0001 OrElse center.DistanceTo(cutCurve1.GetEndPoint(1)) < 0.0001 Then

                    cutCurve1 = Nothing
                ElseIf cutCurve1.[GetType]() Is GetType(Line) Then
                    ' Example: cutCurve1 (0,0)→(10,0) crossed at (6,0) becomes (0,0)→(6,0). The
                    ' same crossing turns cutCurve2 (0,0)→(10,0) into (6,0)→(10,0).
                    cutCurve1 = GeometryClass.CreateLine(cutCurve1.GetEndPoint(0), center)
                ElseIf cutCurve1.[GetType]() Is GetType(Arc) Then
                    Dim arcW As Arc = TryCast(cutCurve1, Arc)
                    Dim currentEx As XYZ = cutCurve1.GetEndPoint(0)
                    Dim currentEndNew As XYZ = center
                    ' The angles are the arc's own parameters of the two points, measured in its
                    ' XDirection and YDirection as Arc.Create takes them.
                    Dim angStart As Double = arcW.Project(currentEx).Parameter
                    Dim angEnd As Double = arcW.Project(currentEndNew).Parameter
                    ' Swapping puts the smaller parameter first, since Arc.Create sweeps from
                    ' start angle to end angle.
                    If angEnd < angStart Then
                        Dim tmpDiNum As Double = angStart
                        angStart = angEnd
                        angEnd = tmpDiNum
                    End If

                    ' Trims giving less than 0.00263 rad of sweep are not applied, and the arc
                    ' keeps its previous extent.
                    If angEnd - angStart >= 0.00263 Then
                        cutCurve1 = Arc.Create(arcW.Center, arcW.Radius, angStart, angEnd, arcW.XDirection,
                                              arcW.YDirection)
                    End If
                End If
            End If
            If interResults2 IsNot Nothing AndAlso interResults2.Size > 0 Then
                center = interResults2.Item(0).XYZPoint
                ' Mirror of the cutCurve1 case, with the roles of the ends swapped: the part after
                ' the crossing is kept.
                If center.DistanceTo(cutCurve2.GetEndPoint(1)) < 0.0001 OrElse center.DistanceTo(cutCurve2.GetEndPoint(0)) < 0.0001 Then
                    cutCurve2 = Nothing
                ElseIf cutCurve2.[GetType]() Is GetType(Line) Then
                    cutCurve2 = GeometryClass.CreateLine(center, cutCurve2.GetEndPoint(1))
                ElseIf cutCurve2.[GetType]() Is GetType(Arc) Then
                    Dim arcW As Arc = TryCast(cutCurve2, Arc)
                    Dim currentEx As XYZ = center
                    Dim currentEndNew As XYZ = cutCurve2.GetEndPoint(1)
                    Dim angStart As Double = arcW.Project(currentEx).Parameter
                    Dim angEnd As Double = arcW.Project(currentEndNew).Parameter
                    If angEnd < angStart Then
                        Dim tmpDiNum As Double = angStart
                        angStart = angEnd
                        angEnd = tmpDiNum
                    End If

                    If angEnd - angStart >= 0.00263 Then
                        cutCurve2 = Arc.Create(arcW.Center, arcW.Radius, angStart, angEnd, arcW.XDirection,
                                              arcW.YDirection)
                    End If
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' 将柱子的边缘线打断，获得不同的面，生成基础平板的轮廓线
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="columns"></param>
    ''' <param name="curve"></param>
    ''' <param name="cutCurve1"></param>
    ''' <param name="cutCurve2"></param>
    ''' <param name="wall">为了求文字描述的面与墙面的偏移距离</param>
    ''' <remarks></remarks>
    Private Sub GetCutLinesForColumn(doc As Document, app As Application, columns As List(Of Element), curve As Curve, ByRef cutCurve1 As Curve, ByRef cutCurve2 As Curve, wall As Wall)
        ' Collects the points where the columns' lifted bottom edges cross cutCurve1. It then sets
        ' cutCurve1 to run from curve's start to the crossing nearest that start, and cutCurve2
        ' from the crossing nearest curve's end to that end. With no crossings both ByRef curves
        ' are left as they were.
        If columns Is Nothing OrElse columns.Count = 0 Then
            Return
        End If
        Dim centry As List(Of XYZ) = New List(Of XYZ)()
        For Each itColumn As FamilyInstance In columns
            ' The columns are read as FamilyInstance, and their edges are lifted to the wall's
            ' location-curve height so they meet cutCurve1 in one plane.
            Dim columnLines As Collection = GetDEdgeFromInstance(doc, app, itColumn, wall)
            If columnLines Is Nothing OrElse columnLines.Count < 2 Then
                Continue For
            End If
            ' When curve is Nothing, no crossings are collected and the method returns before
            ' touching the ByRef curves.
            If curve IsNot Nothing Then
                For Each edgeLine As Curve In columnLines
                    Dim interResults As IntersectionResultArray = Nothing
                    Dim setCompareResult As SetComparisonResult = edgeLine.Intersect(cutCurve1, interResults)
                    If interResults IsNot Nothing AndAlso interResults.Size > 0 Then
                        For t As Integer = 0 To interResults.Size - 1
                            centry.Add(interResults.Item(t).XYZPoint)
                        Next
                    End If
                Next
            End If
        Next
        If centry.Count = 0 Then
            Return
        End If

        Dim vecStart As XYZ = curve.GetEndPoint(0)
        Dim vecEnd As XYZ = curve.GetEndPoint(1)
        Dim cc As XYZ = XYZ.Zero
        Dim ce As XYZ = XYZ.Zero
        ' The 9999 start value means a crossing farther than 9999 from an end is never chosen,
        ' leaving cc or ce at XYZ.Zero.
        Dim distanceChange As Double = 9999.0
        Dim distanceChangeEx As Double = 9999.0
        ' Example: curve (0,0)→(10,0) with crossings (3,0), (4,0) and (7,0) gives cc = (3,0) and
        ' ce = (7,0). The cuts become (0,0)→(3,0) and (7,0)→(10,0).
        For Each itCenter As XYZ In centry
            If vecStart.DistanceTo(itCenter) < distanceChange Then
                cc = itCenter
                distanceChange = vecStart.DistanceTo(itCenter)
            End If
            If vecEnd.DistanceTo(itCenter) < distanceChangeEx Then
                ce = itCenter
                distanceChangeEx = vecEnd.DistanceTo(itCenter)
            End If
        Next

        If TypeOf curve Is Line Then
            cutCurve1 = GeometryClass.CreateLine(vecStart, cc)
            cutCurve2 = GeometryClass.CreateLine(ce, vecEnd)
        ElseIf TypeOf curve Is Arc Then
            Dim itArc As Arc = CType(curve, Arc)
            ' Both arcs are built on curve's circle from its centre and radius, between the chosen
            ' points.
            cutCurve1 = GeometryClass.CreateArc(itArc.Center, itArc.Radius, vecStart, cc, 1)
            cutCurve2 = GeometryClass.CreateArc(itArc.Center, itArc.Radius, ce, vecEnd, 1)
        End If
    End Sub

#End Region

End Class
