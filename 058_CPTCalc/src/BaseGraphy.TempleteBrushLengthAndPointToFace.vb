' Walks the edge curves of one face of an element and sums two lengths in millimetres, a brush
' length and a templete length, leaving out edges that lie within 10 mm of the elements in
' colCrossWall and colCrossGirder. GetTempleteBrushLength drives the work: IsCylindricalFace picks
' how those crossings are tested, GetCurves picks the lowest and highest curves by mean Z, and
' OrderLines chains the curves end to end starting from the lowest one. IsMoreRight and
' IsTwoPointAlmostEqual are the tolerance comparisons used throughout, while GetFaces and
' GetPointToFaceDistance supply the faces and distances for the non-cylindrical crossing test.
' GetQDAddValue and GetItemAddValue separately read paired value/id lists from floorParam under a
' concatenated name key.
Option Strict Off
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Math
Imports CadLib
Imports Graphics2DLib
Imports ElevationLib
Imports GraphicsMathLib
Imports CptLib
Partial Public Class BaseGraphy
    ''' <summary>
    ''' 获取模板、刷漆的长度
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="YX">杯口、双肢杯口基础</param>
    ''' <param name="colCrossGirder">模板抹除的资料，(构件)</param>
    ''' <param name="templeteLen">计算后返回的模板长度，无长度扣减</param>
    ''' <param name="brushLen">计算后返回的刷漆长度，有长度扣减的,毫米</param>
    ''' <param name="topestCurve">返回上顶的线</param>
    ''' <param name="lowestCurve">返回下底的线</param>
    ''' <remarks></remarks>
    Public Sub GetTempleteBrushLength(ByVal doc As Document, ByVal YX As Element, ByVal colCrossWall As Collection, ByVal colCrossGirder As Collection, ByVal curveArr As CurveArray, ByRef templeteLen As Double, ByRef brushLen As Double,
                                      ByRef topestCurve As Curve, ByRef lowestCurve As Curve)
        '判断此基础是否和圆柱面相连
        Dim blbCylinder As Boolean = IsCylindricalFace(doc, YX)
        '获得面的边线
        GetCurves(curveArr, lowestCurve, topestCurve)
        '边线排序，从下底开始
        Dim curveArrn As CurveArray = OrderLines(lowestCurve, curveArr)
        ' With no ordered curves both totals are left as the caller passed them; they are only
        ' ever added to with +=, so the caller must pass them zeroed or holding a running sum.
        If curveArrn Is Nothing OrElse curveArrn.Size = 0 Then
            Return
        End If
        ' Merges walls and girders into one list so the crossing test below treats both alike;
        ' either collection may be Nothing or empty.
        Dim colObj As New Collection
        If Not colCrossWall Is Nothing AndAlso colCrossWall.Count > 0 Then
            Dim elem As Element
            For Each elem In colCrossWall
                colObj.Add(elem)
            Next
        End If
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            Dim elem As Element
            For Each elem In colCrossGirder
                colObj.Add(elem)
            Next
        End If
        '计算模板与刷漆
        If colObj Is Nothing OrElse colObj.Count = 0 Then
            ' No crossing elements: every edge goes into brushLen, while templeteLen gets the
            ' first curve, horizontal edges walked rightward, and plumb edges.
            Dim Pt1 As XYZ = curveArrn.Item(0).GetEndPoint(0)
            Dim Pt2 As XYZ = curveArrn.Item(0).GetEndPoint(1)
            '第一个线
            Dim pta As XYZ = curveArrn.Item(0).GetEndPoint(0)
            ' pta is the walk's current endpoint; it starts at the right-hand end of the first
            ' (lowest) curve, which is where OrderLines continues the chain.
            If IsMoreRight(Pt1, Pt2) Then
                pta = Pt2
            End If
            ' 304.8 converts the curve length from feet to millimetres.
            brushLen += curveArrn.Item(0).Length * 304.8
            templeteLen += curveArrn.Item(0).Length * 304.8
            ' Example: a 1000 × 500 mm rectangle walked from its bottom-right corner gives
            ' brushLen 3000 and templeteLen 2000 (bottom plus both sides, while the top is walked
            ' leftward and skipped).
            For i As Integer = 1 To curveArrn.Size - 1
                Pt1 = curveArrn.Item(i).GetEndPoint(0)
                Pt2 = curveArrn.Item(i).GetEndPoint(1)
                ' Edges whose ends differ by under 0.01 ft in Z count as horizontal.
                If Abs(Pt1.Z - Pt2.Z) < 0.01 Then
                    ' Walking from Pt1 to Pt2: the edge adds to templeteLen only when Pt2 lies to
                    ' the right of Pt1 by IsMoreRight.
                    If IsTwoPointAlmostEqual(Pt1, pta) Then
                        If IsMoreRight(Pt1, Pt2) Then
                            templeteLen += curveArrn.Item(i).Length * 304.8
                        End If
                        pta = Pt2
                    Else
                        ' Otherwise the edge is walked from Pt2 back to Pt1, so the test is
                        ' reversed and the walk moves on to Pt1.
                        If IsMoreRight(Pt2, Pt1) Then
                            templeteLen += curveArrn.Item(i).Length * 304.8
                        End If
                        pta = Pt1
                    End If
                Else
                    ' Sloped or vertical edge: pta moves to the far end first, then the edge
                    ' counts towards templeteLen only if both ends share X and Y within PRECISION,
                    ' i.e. it is plumb.
                    If IsTwoPointAlmostEqual(Pt1, pta) Then
                        pta = Pt2
                    Else
                        pta = Pt1
                    End If
                    If Abs(Pt1.X - Pt2.X) < PRECISION AndAlso Abs(Pt1.Y - Pt2.Y) < PRECISION Then
                        templeteLen += curveArrn.Item(i).Length * 304.8
                    End If
                End If
                ' brushLen takes every edge regardless of direction.
                brushLen += curveArrn.Item(i).Length * 304.8
            Next
        Else
            ' block1 is the element's own location graphic; crossing elements are only tested when
            ' IsParallelObj reports them parallel to it.
            Dim block1 As GraphicsBlock = Graphics2D.GetLocationGraphy(doc, PubModule.m_app, YX)
            Dim Pt1 As XYZ = curveArrn.Item(0).GetEndPoint(0)
            Dim Pt2 As XYZ = curveArrn.Item(0).GetEndPoint(1)
            '第一个线
            Dim pta As XYZ = curveArrn.Item(0).GetEndPoint(0)
            If IsMoreRight(Pt1, Pt2) Then
                pta = Pt2
            End If
            brushLen += curveArrn.Item(0).Length * 304.8
            templeteLen += curveArrn.Item(0).Length * 304.8
            For i As Integer = 1 To curveArrn.Size - 1
                Dim blbCross As Boolean = False
                Pt1 = curveArrn.Item(i).GetEndPoint(0)
                Pt2 = curveArrn.Item(i).GetEndPoint(1)
                ' Horizontal edges are treated as in the branch above and always add to brushLen;
                ' only non-horizontal edges are tested against the crossing elements.
                If Abs(Pt1.Z - Pt2.Z) < 0.01 Then
                    If IsTwoPointAlmostEqual(Pt1, pta) Then
                        If IsMoreRight(Pt1, Pt2) Then
                            templeteLen += curveArrn.Item(i).Length * 304.8
                        End If
                        pta = Pt2
                    Else
                        If IsMoreRight(Pt2, Pt1) Then
                            templeteLen += curveArrn.Item(i).Length * 304.8
                        End If
                        pta = Pt1
                    End If
                    brushLen += curveArrn.Item(i).Length * 304.8
                Else
                    If IsTwoPointAlmostEqual(Pt1, pta) Then
                        pta = Pt2
                    Else
                        pta = Pt1
                    End If
                    If Not colObj Is Nothing AndAlso colObj.Count > 0 Then
                        ' Cylindrical case: works in plan only, measuring in millimetres the
                        ' distance from both edge ends (X and Y scaled by 304.8) to the start/end
                        ' line of each crossing element's line graphic via
                        ' ComponentMath.GetPtToLine.
                        If blbCylinder Then
                            For Each elem As Element In colObj
                                Dim block2 As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, elem)
                                '只判断平行的构件
                                If block2 IsNot Nothing AndAlso (block1 Is Nothing OrElse LayerObjectClass.IsParallelObj(block1, block2)) Then
                                    Dim ptStart As New PointDouble
                                    Dim ptEnd As New PointDouble
                                    block2.GetBegEndPoint(ptStart, ptEnd)
                                    Dim ptb As New PointDouble(Pt1.X * 304.8, Pt1.Y * 304.8)
                                    Dim pte As New PointDouble(Pt2.X * 304.8, Pt2.Y * 304.8)
                                    Dim dis1 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(ptStart, ptEnd, ptb)
                                    Dim dis2 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(ptStart, ptEnd, pte)
                                    ' Both ends within 10 mm marks the edge as lying against that
                                    ' element; the first match ends the search.
                                    If dis1 < 10 AndAlso dis2 < 10 Then
                                        blbCross = True
                                        Exit For
                                    End If
                                End If
                            Next
                            ' In the cylindrical case an uncrossed edge adds to both totals, plumb
                            ' or not.
                            If Not blbCross Then
                                brushLen += curveArrn.Item(i).Length * 304.8
                                templeteLen += curveArrn.Item(i).Length * 304.8
                            End If
                        Else
                            For Each elem As Element In colObj
                                Dim block2 As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, elem)
                                '只判断平行的构件
                                If block1 Is Nothing OrElse block2 Is Nothing OrElse LayerObjectClass.IsParallelObj(block1, block2) Then
                                    Dim faCol As Collection = GetFaces(elem)
                                    If faCol Is Nothing OrElse faCol.Count = 0 Then
                                        Continue For
                                    End If
                                    For Each fa As Face In faCol
                                        ' GetPointToFaceDistance returns feet, so both distances
                                        ' are scaled to millimetres before the 10 mm test;
                                        ' Integer.MaxValue from a failed projection never matches.
                                        Dim dis1 As Double = GetPointToFaceDistance(Pt1, fa) * 304.8
                                        Dim dis2 As Double = GetPointToFaceDistance(Pt2, fa) * 304.8
                                        If dis1 < 10 AndAlso dis2 < 10 Then
                                            blbCross = True
                                            Exit For
                                        End If
                                    Next
                                    ' Leaves the element loop as soon as any face matched.
                                    If blbCross Then
                                        Exit For
                                    End If
                                End If
                            Next
                            ' Uncrossed edges add to brushLen, and to templeteLen only when plumb,
                            ' as in the no-crossing branch.
                            If Not blbCross Then
                                brushLen += curveArrn.Item(i).Length * 304.8
                                If Abs(Pt1.X - Pt2.X) < PRECISION AndAlso Abs(Pt1.Y - Pt2.Y) < PRECISION Then
                                    templeteLen += curveArrn.Item(i).Length * 304.8
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取一个面的所有线，取上下底的线
    ''' </summary>
    ''' <param name="curveArr"></param>
    ''' <param name="lowestCurve"></param>
    ''' <param name="topestCurve"></param>
    ''' <remarks></remarks>
    Public Sub GetCurves(ByVal curveArr As CurveArray, ByRef lowestCurve As Curve, ByRef topestCurve As Curve)
        ' Empty input leaves both ByRef curves as passed in.
        If curveArr.Size = 0 Then
            Return
        End If
        ' Each curve is ranked by the mean Z of its two endpoints; strict comparisons keep the
        ' earlier curve on a tie, so mean Z values 0, 3, 3 give lowest = first curve and topest =
        ' second.
        lowestCurve = curveArr.Item(0)
        topestCurve = curveArr.Item(0)
        Dim PointStart As XYZ = lowestCurve.GetEndPoint(0)
        Dim PointEnd As XYZ = lowestCurve.GetEndPoint(1)
        Dim CurZ As Double = (PointStart.Z + PointEnd.Z) / 2

        Dim PointStartT As XYZ = topestCurve.GetEndPoint(0)
        Dim PointEndT As XYZ = topestCurve.GetEndPoint(1)
        Dim CurZT As Double = (PointStartT.Z + PointEndT.Z) / 2

        For Each curtemp As Curve In curveArr
            Dim Pointtemp As XYZ = curtemp.GetEndPoint(0)
            Dim PointtempEnd As XYZ = curtemp.GetEndPoint(1)
            Dim CurZtemp As Double = (Pointtemp.Z + PointtempEnd.Z) / 2
            If CurZtemp < CurZ Then
                lowestCurve = curtemp
                CurZ = CurZtemp
            End If
            If CurZtemp > CurZT Then
                topestCurve = curtemp
                CurZT = CurZtemp
            End If
        Next

    End Sub
    ''' <summary>
    ''' 获取一个面的所有线，取上下底的线
    ''' </summary>
    ''' <param name="curveArr"></param>
    ''' <param name="lowestCurve"></param>
    ''' <param name="topestCurve"></param>
    ''' <remarks></remarks>
    Public Sub GetCurves(ByVal sideFace As Face, ByRef curveArr As CurveArray, ByRef lowestCurve As Curve, ByRef topestCurve As Curve)
        ' Collects the edges of every loop of the face, outer and inner, into a fresh array that
        ' replaces whatever the caller passed in curveArr.
        curveArr = New CurveArray
        Dim Iterator As EdgeArrayArrayIterator = sideFace.EdgeLoops.ForwardIterator()
        While Iterator.MoveNext()
            If TypeOf Iterator.Current Is EdgeArray Then
                Dim mEdgeArr As EdgeArray = TryCast(Iterator.Current, EdgeArray)
                If Not mEdgeArr Is Nothing Then
                    For Each edge As Edge In mEdgeArr
                        Dim mCurve As Curve = edge.AsCurve
                        curveArr.Append(mCurve)
                    Next
                End If
            End If
        End While
        ' The selection below matches the CurveArray overload.
        If curveArr.Size = 0 Then
            Return
        End If
        lowestCurve = curveArr.Item(0)
        topestCurve = curveArr.Item(0)
        Dim PointStart As XYZ = lowestCurve.GetEndPoint(0)
        Dim PointEnd As XYZ = lowestCurve.GetEndPoint(1)
        Dim CurZ As Double = (PointStart.Z + PointEnd.Z) / 2

        Dim PointStartT As XYZ = topestCurve.GetEndPoint(0)
        Dim PointEndT As XYZ = topestCurve.GetEndPoint(1)
        Dim CurZT As Double = (PointStartT.Z + PointEndT.Z) / 2
        For Each curtemp As Curve In curveArr
            Dim Pointtemp As XYZ = curtemp.GetEndPoint(0)
            Dim PointtempEnd As XYZ = curtemp.GetEndPoint(1)
            Dim CurZtemp As Double = (Pointtemp.Z + PointtempEnd.Z) / 2
            If CurZtemp < CurZ Then
                lowestCurve = curtemp
                CurZ = CurZtemp
            End If
            If CurZtemp > CurZT Then
                topestCurve = curtemp
                CurZT = CurZtemp
            End If
        Next 
    End Sub
    ''' <summary>
    ''' 先排序线条，逆时针
    ''' </summary>
    ''' <param name="lowestCurve"></param>
    ''' <param name="curveArr"></param>
    ''' <remarks></remarks>
    Public Function OrderLines(ByVal lowestCurve As Curve, ByVal curveArr As CurveArray) As CurveArray
        ' Chains curves end to end from lowestCurve: each pass takes a curve touching the free end
        ' PntR and moves PntR to that curve's other end.
        Dim CurveOutTemp As New CurveArray
        Dim CurTemp As Curve = lowestCurve
        Dim PntBeg As XYZ = CurTemp.GetEndPoint(0)
        Dim PntEnd As XYZ = CurTemp.GetEndPoint(1)
        ' For a bottom running (1,0,0) to (0,0,0), PntR is (1,0,0); a right side starting there is
        ' taken next and PntR moves to its top end, and so on round the loop.
        Dim PntR As XYZ = PntBeg   '默认最右边点是始点
        If IsMoreRight(PntBeg, PntEnd) Then
            PntR = PntEnd
        End If
        CurveOutTemp.Append(lowestCurve)
        ' At most Size passes, each appending at most one curve; when a pass finds no touching
        ' curve nothing is added, so a broken chain yields fewer curves than the input.
        For I As Integer = 0 To curveArr.Size - 1
            ' Stops once every input curve has a slot in the output.
            If CurveOutTemp.Size = curveArr.Size Then
                Exit For
            End If
            For Each curTempitem As Curve In curveArr
                Dim PointStart As XYZ = curTempitem.GetEndPoint(0)
                Dim PointEnd As XYZ = curTempitem.GetEndPoint(1)
                ' Skips the curve just appended, matched in either direction by PntBeg/PntEnd, so
                ' the walk does not step back onto it; earlier curves are not excluded.
                If IsTwoPointAlmostEqual(PointStart, PntBeg) AndAlso IsTwoPointAlmostEqual(PointEnd, PntEnd) Then
                    Continue For
                End If
                If IsTwoPointAlmostEqual(PointStart, PntEnd) AndAlso IsTwoPointAlmostEqual(PointEnd, PntBeg) Then
                    Continue For
                End If

                ' A curve may touch PntR at either end; the matched end decides which end becomes
                ' the new free end.
                If IsTwoPointAlmostEqual(PntR, PointStart) Then
                    CurveOutTemp.Append(curTempitem)
                    PntR = PointEnd
                    PntBeg = PointStart
                    PntEnd = PointEnd
                    Exit For
                End If
                If IsTwoPointAlmostEqual(PntR, PointEnd) Then
                    CurveOutTemp.Append(curTempitem)
                    PntR = PointStart
                    PntBeg = PointStart
                    PntEnd = PointEnd
                    Exit For
                End If

            Next
        Next

        Return CurveOutTemp
    End Function
    ''' <summary>
    ''' 两个点基本相同
    ''' </summary>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsTwoPointAlmostEqual(ByVal pt1 As XYZ, ByVal pt2 As XYZ) As Boolean
        ' Nothing on either side counts as not equal.
        If pt1 Is Nothing OrElse pt2 Is Nothing Then
            Return False
        End If
        ' Each axis is compared separately against PRECISION, so the tolerance is a box, not a
        ' sphere, around pt1.
        If Abs(pt1.X - pt2.X) < PRECISION AndAlso Abs(pt1.Y - pt2.Y) < PRECISION AndAlso Abs(pt1.Z - pt2.Z) < PRECISION Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 获取和圆柱面相交的构件上除杯口外的所有面
    ''' </summary>
    ''' <param name="girderWall">杯口的宿主构件</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFaces(ByVal girderWall As Element) As Collection
        Dim outfaceCol As New Collection '获取柱材料抹板的面
        ' girderWall must have a LocationCurve; Direction runs from its end point back to its
        ' start point.
        Dim lctemp As LocationCurve = girderWall.Location
        Dim pntSrc As XYZ = lctemp.Curve.GetEndPoint(0)
        Dim pntEnd As XYZ = lctemp.Curve.GetEndPoint(1)
        Dim Direction As XYZ = New XYZ(pntSrc.X - pntEnd.X, pntSrc.Y - pntEnd.Y, pntSrc.Z - pntEnd.Z)
        ' Only faces whose normal at UV(0.5, 0.5) passes IsVectorVertical against Direction are
        ' considered.
        Dim bsolid As Solid = CalcGeometry3D.GetSolid(girderWall, ViewDetailLevel.Fine)
        If Not bsolid Is Nothing AndAlso bsolid.Faces.Size > 0 Then
            For Each fa As Face In bsolid.Faces
                Dim fainner As New Collection
                If IsVectorVertical(fa.ComputeNormal(New UV(0.5, 0.5)), Direction) = True Then   '垂直
                    Dim mEdgeArr As EdgeArray = Nothing
                    Dim Iterator As EdgeArrayArrayIterator = fa.EdgeLoops.ForwardIterator()
                    While Iterator.MoveNext()
                        If TypeOf Iterator.Current Is EdgeArray Then
                            mEdgeArr = TryCast(Iterator.Current, EdgeArray)
                            If Not mEdgeArr Is Nothing AndAlso mEdgeArr.Size > 0 Then
                                For Each edge As Edge In mEdgeArr
                                    Dim mCurve As Curve = edge.AsCurve
                                    ' Only Line and Arc edges are gathered for the 2D graphic;
                                    ' other curve types are dropped.
                                    If TypeOf mCurve Is Line Then
                                        fainner.Add(TryCast(mCurve, Line))
                                    ElseIf TypeOf mCurve Is Arc Then
                                        fainner.Add(TryCast(mCurve, Arc))
                                    End If
                                Next
                            End If
                        End If
                    End While
                    Dim block1 As GraphicsBlock = Nothing
                    If Not fainner Is Nothing AndAlso fainner.Count > 0 Then
                        Graphics2D.GetGraphyByObjCol(fainner, block1)
                    End If
                    ' The face is kept when its gathered edges form no graphic or one of zero
                    ' area; mEdgeArr holds the last loop seen, so a face with no EdgeArray loops
                    ' is not kept.
                    If block1 Is Nothing OrElse block1.CalcArea() = 0 Then
                        If Not mEdgeArr Is Nothing Then
                            outfaceCol.Add(fa)
                        End If
                    End If
                End If
            Next
        End If
        Return outfaceCol
    End Function
    ''' <summary>
    ''' 获取点到面的距离
    ''' </summary>
    ''' <param name="point"></param>
    ''' <param name="face"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPointToFaceDistance(ByVal point As XYZ, ByVal face As Face) As Double
        ' Planar faces use CalcGeometry3D.GetPointToPlanarFace; other faces use Face.Project,
        ' whose Distance is in feet.
        If TypeOf face Is PlanarFace Then
            Return CalcGeometry3D.GetPointToPlanarFace(point, face)
        End If
        Dim projResul As IntersectionResult = face.Project(point)
        ' Project gives Nothing when the point has no projection on the face; Integer.MaxValue
        ' then acts as a distance too large for any tolerance test.
        If projResul Is Nothing Then
            Return Integer.MaxValue
        End If
        Return projResul.Distance
    End Function
    ''' <summary>
    ''' 获取点到平面的距离
    ''' </summary>
    ''' <param name="point"></param>
    ''' <param name="face"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPointToFaceDistance1(ByVal point As XYZ, ByVal face As Face) As Double
        ' Treats the face as an infinite plane through one of its points with the normal at
        ' UV(0.5, 0.5) and returns |n·(p0 − p)| / |n|; normal (0,0,1), face point (0,0,2) and
        ' point (5,5,0) give 2 / 1 = 2.
        Dim norm As XYZ = face.ComputeNormal(New UV(0.5, 0.5))
        Dim pntOnface As XYZ = GetPointOnFace(face)
        ' A face without edges gives no reference point, so Integer.MaxValue is returned as a far
        ' distance.
        If pntOnface Is Nothing Then
            Return Integer.MaxValue
        End If
        Dim dirPnt As XYZ = New XYZ(pntOnface.X - point.X, pntOnface.Y - point.Y, pntOnface.Z - point.Z)
        Dim dis As Double = Abs(norm.DotProduct(dirPnt)) / Sqrt(Abs(norm.X * norm.X + norm.Y * norm.Y + norm.Z * norm.Z))
        Return dis
    End Function
    ''' <summary>
    ''' 获取面上的线的第一个点做为面上的点
    ''' </summary>
    ''' <param name="face"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPointOnFace(ByVal face As Face) As XYZ
        ' Returns the start point of the first edge in the first non-empty loop, or Nothing when
        ' the face is Nothing or has no edges.
        If face Is Nothing Then Return Nothing
        Dim edgeArr As EdgeArrayArray = face.EdgeLoops
        For Each edgetemp As EdgeArray In edgeArr
            If Not edgetemp Is Nothing AndAlso edgetemp.Size > 0 Then
                For Each edge As Edge In edgetemp
                    Return edge.AsCurve.GetEndPoint(0)
                Next
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' 判断当前点是否比指定点更靠右(X优先，其次Y，再次Z)
    ''' </summary>
    ''' <param name="appointPoint">指定点</param>
    ''' <param name="curPoint">当前点</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsMoreRight(ByVal appointPoint As XYZ, ByVal curPoint As XYZ) As Boolean
        ' Nothing on either side gives False.
        If appointPoint Is Nothing OrElse curPoint Is Nothing Then
            Return False
        End If
        Dim appX As Double = appointPoint.X
        Dim appY As Double = appointPoint.Y
        Dim appZ As Double = appointPoint.Z
        Dim curX As Double = curPoint.X
        Dim curY As Double = curPoint.Y
        Dim curZ As Double = curPoint.Z
        ' Ordering is lexicographic: X decides unless within PRECISION, then Y likewise, then Z
        ' without tolerance; appointPoint (1,2,0) and curPoint (1,3,0) tie on X and 3 > 2 gives
        ' True, while equal points give False.
        If Abs(appX - curX) < PRECISION Then
            If Abs(appY - curY) < PRECISION Then
                If curZ > appZ Then
                    Return True
                End If
                Return False
            End If
            If curY > appY Then
                Return True
            End If
            Return False
        End If
        If curX > appX Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' 判断构件是否含有圆柱面
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsCylindricalFace(ByVal doc As Document, ByVal elem As Element) As Boolean
        If elem Is Nothing Then
            Return False
        End If
        ' Returns True at the first solid, direct or inside a GeometryInstance's symbol geometry,
        ' that PoleBase.IsCylinder accepts; solids with no faces are not tested.
        Dim opt As New Options With {.ComputeReferences = True}
        Dim geoElem As GeometryElement = elem.Geometry(opt)
        Dim blnCylinder As Boolean = False
        For Each geoObj As GeometryObject In geoElem
            If TypeOf geoObj Is Solid Then
                Dim geoSolid As Solid = CType(geoObj, Solid)
                If geoSolid.Faces.Size > 0 Then
                    blnCylinder = PoleBase.IsCylinder(geoSolid)
                End If
                If Not blnCylinder Then
                    Continue For
                End If
                Return True
            End If
            If TypeOf geoObj Is GeometryInstance Then
                ' Symbol geometry is in the symbol's own coordinates; only the yes/no result is
                ' used, so its position does not matter here.
                Dim symGeo As GeometryElement = CType(geoObj, GeometryInstance).GetSymbolGeometry()
                For Each symObj As GeometryObject In symGeo
                    If symObj IsNot Nothing And TypeOf symObj Is Solid Then
                        Dim symSolid As Solid = CType(symObj, Solid)
                        If symSolid.Faces.Size > 0 Then
                            blnCylinder = PoleBase.IsCylinder(symSolid)
                        End If
                        If blnCylinder Then
                            Return True
                        End If
                    End If
                Next
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' 获取清单附加值
    ''' </summary>
    ''' <param name="classname"></param>
    ''' <param name="calItem"></param>
    ''' <param name="addName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetQDAddValue(ByVal classname As String, ByVal calItem As String, ByVal addName As String) As Collection
        Dim colResult As New Collection
        ' Only applies when floorParam.item has an entry for the current record's type; otherwise
        ' the result is empty.
        If floorParam.item.Contains(CStr(CurRec.type)) Then
            Dim colItemId As New Collection
            For Each countItem As FloorCountItemClass In CType(floorParam.item(CStr(CurRec.type)), Collection)
                ' Builds a keyed set of that type's count item ids; Collection.Add raises an error
                ' if two items share an id.
                colItemId.Add(countItem.countItemid, CStr(countItem.countItemid))
            Next
            ' The key is classname, calItem and addName joined with nothing between them, so
            ' ("ab","c","x") and ("a","bc","x") look up the same entry.
            If floorParam.QDAddCol.Contains(classname & "" & calItem & "" & addName) Then
                Dim colAdd As Collection = CType(floorParam.QDAddCol(classname & "" & calItem & "" & addName), Collection)
                If colAdd Is Nothing OrElse colAdd.Count = 0 Then
                    Return colResult
                End If
                ' colAdd holds 1-based pairs, a value at odd index i and its id at i + 1; an odd
                ' count makes the last colAdd(i + 1) fail.
                For i As Integer = 1 To colAdd.Count Step 2
                    If colItemId.Contains(CStr(colAdd(i + 1))) Then
                        ' Pairs whose id is among the type's count items are copied as the value
                        ' keyed by id, then the id, so the result keeps the pair layout and can
                        ' also be looked up by id.
                        colResult.Add(colAdd(i), CStr(colAdd(i + 1)))
                        colResult.Add(colAdd(i + 1))
                    End If
                Next
            Else
                Return colResult
            End If
        End If
        Return colResult
    End Function
    ''' <summary>
    ''' 获取项目附加值
    ''' </summary>
    ''' <param name="classname"></param>
    ''' <param name="calItem"></param>
    ''' <param name="AddName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetItemAddValue(ByVal classname As String, ByVal calItem As String, ByVal AddName As String) As Collection
        Dim colResult As New Collection
        ' Same pair copying and same concatenated key as GetQDAddValue, but from
        ' floorParam.ItemAddCol and with no filtering by the current type's count items.
        If floorParam.ItemAddCol.Contains(classname & "" & calItem & "" & AddName) Then
            Dim colAdd As Collection = CType(floorParam.ItemAddCol(classname & "" & calItem & "" & AddName), Collection)
            If colAdd Is Nothing OrElse colAdd.Count = 0 Then
                Return colResult
            End If
            ' Each pair is copied as the value keyed by its id, then the id; a repeated id makes
            ' the keyed Add raise an error.
            For i As Integer = 1 To colAdd.Count Step 2
                colResult.Add(colAdd(i), CStr(colAdd(i + 1)))
                colResult.Add(colAdd(i + 1))
            Next
        Else
            Return colResult
        End If
        Return colResult
    End Function
End Class
