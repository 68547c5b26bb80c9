' Maps Revit curves, edges and faces that lie in one plane into a 2D millimetre coordinate system
' for CadLib graphics, and maps CadLib unions back into Revit curves. A CreateTransform3D overload
' must run first. It picks a plane normal and an in-plane x axis from the input, takes the start
' point of the x-axis curve as the origin, and stores the rotation, translation and unit normal on
' a new instance. The Transform3DTo2DGraphy overloads then pass every curve end through
' ConstructPointByXYZ, split lines from arcs, and hand them to CadLib to build a single block or
' to find a closed area. The Transform2DTo3DGraphy overloads walk a UnionBlock and rebuild
' contiguous Revit lines and arcs through ConstructXYZByPoint. The shared Transform3DTo2DGraphy1
' helpers chain frame creation and projection in one call.
Imports Autodesk.Revit.DB
Imports CadLib
Imports Cad = CadLib
Imports CxGeometryLib
Imports GraphicsMathLib
Imports Line = Autodesk.Revit.DB.Line

''' <summary>
''' Holds one planar frame and reuses it for every conversion made on the instance, so all loops
''' projected by one instance share the same 2D origin and axes, whichever curve or face they came
''' from.
''' </summary>
Public Class Transform3DTo2D
    Inherits BaseTransform3DTo2D


    ''' <summary>
    ''' Quaternion built from the frame's unit x, y and z axes. It is applied after the translation
    ''' when going to 2D, and -Rotation is applied before the translation is undone when going back
    ''' to 3D.
    ''' </summary>
    Private Rotation As BaseQuaternion
    ''' <summary>
    ''' Negation of the frame origin (the start point of the x-axis curve) in Revit internal feet.
    ''' Adding it to a point moves the origin to (0, 0, 0).
    ''' </summary>
    Private Translation As BaseVector3
    ''' <summary>
    ''' Unit normal of the frame. Each arc's normal is dotted with it to decide whether the arc's
    ''' endpoints are swapped before flattening.
    ''' </summary>
    Private AxisZ As BaseVector3

    ''' <summary>
    ''' Tolerance in feet for treating endpoint coordinates as equal. It is also the tolerance in
    ''' radians for treating two line directions as parallel, meaning an angle within 0.0001 of 0 or
    ''' π.
    ''' </summary>
    Const Precision As Double = 0.0001
    ''' <summary>
    ''' Minimum curve length in feet for choosing the x axis. 0.00263 × 304.8 ≈ 0.80 mm, so any
    ''' shorter curve cannot define the axis.
    ''' </summary>
    Const Precision2 As Double = 0.00263

    'face转curvearray
    Private Shared Function GetFaceEdgesToCurveArray(ByVal face As Autodesk.Revit.DB.Face) As CurveArray
        ' Collects the edge curves of the face's first non-empty edge loop only. The size check
        ' inside the While returns as soon as a loop has added a curve, so the inner loops of a
        ' face with holes are never read. A face with no edges yields an empty array, not Nothing.
        Dim curveArr As New CurveArray
        ' 处理face的边缘线组
        Dim edgeLoopsIterator As EdgeArrayArrayIterator = face.EdgeLoops.ForwardIterator
        Dim currentEdgeLoop As EdgeArray
        While (edgeLoopsIterator.MoveNext())
            If TypeOf (edgeLoopsIterator.Current) Is Autodesk.Revit.DB.EdgeArray Then
                currentEdgeLoop = edgeLoopsIterator.Current
                If currentEdgeLoop IsNot Nothing Then
                    ' 处理当前边缘线组中的所有边
                    For Each currentEdge As Autodesk.Revit.DB.Edge In currentEdgeLoop
                        ' Edges are appended in the order the loop enumerates them, and every
                        ' other method that reads this array relies on that order.
                        Dim edgeCurve = currentEdge.AsCurve
                        curveArr.Append(edgeCurve)
                    Next
                End If
            End If
            ' Because this check sits inside the While, it ends the scan after the first loop that
            ' contributed any curve.
            If curveArr.Size > 0 Then
                Return curveArr
            End If
        End While
        Return curveArr
    End Function


    ''' <summary>
    ''' Builds the frame for a face. The normal comes from the face geometry, and the x axis and
    ''' origin come from the first usable edge of the face's first non-empty loop. Returns Nothing
    ''' for a null face, for a face with no edges, and when every edge is either shorter than
    ''' Precision2 or closed.
    ''' </summary>
    Public Shared Function CreateTransform3D(face As Autodesk.Revit.DB.Face) As Transform3DTo2D
        If face Is Nothing Then
            Return Nothing
        End If

        ' Only the first non-empty edge loop is available here, so the x axis always comes from an
        ' edge of that loop.
        Dim curveArr = GetFaceEdgesToCurveArray(face)
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then
            Return Nothing
        End If

        '1 求z轴
        Dim zAxis = XYZ.BasisZ
        ' A planar face's normal is sampled at UV (0.5, 0.5), which gives the same normal anywhere
        ' on a plane. Faces that are neither planar nor cylindrical keep world Z as the normal.
        If TypeOf (face) Is Autodesk.Revit.DB.PlanarFace Then
            zAxis = CType(face, Autodesk.Revit.DB.PlanarFace).ComputeNormal(New UV(0.5, 0.5))
        ElseIf TypeOf (face) Is Autodesk.Revit.DB.CylindricalFace Then
            ' For a cylindrical face the normal is (p1 − p0) × (p1 − p2), built from the first
            ' three triangulation vertices. With fewer than three vertices, world Z is kept.
            Dim points = CType(face, Autodesk.Revit.DB.CylindricalFace).Triangulate.Vertices
            If points.Count >= 3 Then
                Dim vec1 = points(1) - points(0)
                Dim vec2 = points(1) - points(2)
                zAxis = vec1.CrossProduct(vec2)
            End If
        End If

        '2 求x轴
        Dim xAxisCurve As Autodesk.Revit.DB.Curve = Nothing '用以求x轴
        ' Picks the first edge that is at least Precision2 long and whose endpoints differ by
        ' Precision or more in some coordinate. A closed edge such as a full circle has coinciding
        ' endpoints and is skipped however long it is. Example: an edge from (0,0,0) to
        ' (0.001,0,0) ft is only 0.001 ft long, below 0.00263, so it is passed over.
        For Each cur As Autodesk.Revit.DB.Curve In curveArr
            '过滤掉长度小于亚毫米
            If cur.Length < Precision2 Then
                Continue For
            End If
            Dim startPonit = cur.GetEndPoint(0)
            Dim endPoint = cur.GetEndPoint(1)
            If Math.Abs(startPonit.X - endPoint.X) < Precision AndAlso Math.Abs(startPonit.Y - endPoint.Y) < Precision _
                AndAlso Math.Abs(startPonit.Z - endPoint.Z) < Precision Then
                Continue For
            Else
                xAxisCurve = cur
                Exit For
            End If
        Next

        ' With no qualifying edge there is no x direction or origin, so no frame is built.
        If xAxisCurve Is Nothing Then '没有找到用以求x轴的curve，就不是平面的face
            Return Nothing
        End If
        ' The x axis is the chord from the start to the end of the chosen edge. Its start point
        ' becomes the 2D origin, so that point maps to (0, 0).
        Dim sPt = xAxisCurve.GetEndPoint(0)
        Dim ePt = xAxisCurve.GetEndPoint(1)

        Dim vzn As BaseVector3 = New Vector3(zAxis).Normalize  '向量Z'单位化'
        ' The x direction is the straight chord even when the edge is an arc, so an arc edge gives
        ' the direction from its start point to its end point.
        Dim vxn As BaseVector3 = New Vector3(ePt - sPt).Normalize    '向量X'单位化'
        ' y = z × x, normalized, which completes a right-handed set of axes when x is
        ' perpendicular to z.
        Dim vyn As BaseVector3 = vzn.Cross(vxn).Normalize         '求向量Y'单位化'

        Dim r = New BaseQuaternion(vxn, vyn, vzn)
        ' Translation stores the negated origin so that ConstructPointByXYZ can add it, and
        ' ConstructXYZByPoint can subtract it.
        Dim t = New Vector3(-sPt)

        '得到从3D面到左下角为原点，所在面为XY平面
        Return New Transform3DTo2D With {.Rotation = r, .Translation = t, .AxisZ = vzn}
    End Function

    ''' <summary>
    ''' Builds the frame from a loop of curves rather than from a face, so the normal is derived
    ''' from the curves themselves. Returns Nothing for a null or empty array, and when no curve
    ''' qualifies for the x axis.
    ''' </summary>
    Public Shared Function CreateTransform3D(curveArr As CurveArray) As Transform3DTo2D
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then
            Return Nothing
        End If


        '1 求z轴
        '先求边界的法线
        Dim cur0 = curveArr(0)
        Dim startpt = cur0.GetEndPoint(0)
        Dim endpt = cur0.GetEndPoint(1)
        Dim zAxis As Autodesk.Revit.DB.XYZ = Nothing
        '过滤掉弧线
        If TypeOf (cur0) Is Arc Then
            ' If the first curve is an arc, its normal becomes the plane normal and no other curve
            ' is examined for it.
            zAxis = CType(cur0, Arc).Normal
        Else
            ' Otherwise the first curve's chord, as a bound line, gives a default normal of chord
            ' × world Z. That is a horizontal vector perpendicular to the chord, the normal of a
            ' vertical plane through it. This default stays unless a later curve replaces it.
            Dim leg1 As Line = Line.CreateBound(startpt, endpt)
            zAxis = leg1.Direction.CrossProduct(XYZ.BasisZ)
            If curveArr.Size < 2 Then
            Else
                ' Scans the later curves in order. The first arc supplies its normal, and the
                ' first chord that is neither parallel nor antiparallel to the first chord gives
                ' chord1 × chord. Example: chords along +X and then +Y give (1,0,0) × (0,1,0) =
                ' (0,0,1).
                For i = 1 To curveArr.Size - 1
                    Dim cur As Curve = curveArr(i)
                    If TypeOf (cur) Is Arc Then
                        zAxis = CType(cur, Arc).Normal
                        Exit For
                    End If
                    Dim sp = cur.GetEndPoint(0)
                    Dim ep = cur.GetEndPoint(1)
                    Dim leg As Line = Line.CreateBound(sp, ep)
                    ' AngleTo returns an angle in [0, π]. A value within 0.0001 of 0 or π means
                    ' the two chords share a direction and cannot give a normal, so the scan moves
                    ' on.
                    If Math.Abs(leg1.Direction.AngleTo(leg.Direction) - Math.PI) < Precision OrElse Math.Abs(leg1.Direction.AngleTo(leg.Direction)) < Precision Then
                        Continue For
                    Else
                        ' The cross product is not normalized here; the Normalize call further
                        ' down scales it to unit length.
                        zAxis = leg1.Direction.CrossProduct(leg.Direction)
                        Exit For
                    End If
                Next
            End If
        End If

        '2 求x轴
        Dim xAxisCurve As Curve = Nothing
        ' Uses the same x-axis selection as the face overload: the first curve at least Precision2
        ' long whose endpoints do not coincide.
        For Each cur As Curve In curveArr
            '过滤掉长度小于一毫米
            If cur.Length < Precision2 Then
                Continue For
            End If
            Dim startPoint = cur.GetEndPoint(0)
            Dim endPoint = cur.GetEndPoint(1)
            If Math.Abs(startPoint.X - endPoint.X) < Precision AndAlso Math.Abs(startPoint.Y - endPoint.Y) < Precision _
                AndAlso Math.Abs(startPoint.Z - endPoint.Z) < Precision Then
                Continue For
            Else
                xAxisCurve = cur
                Exit For
            End If
        Next

        If xAxisCurve Is Nothing Then
            Return Nothing
        End If
        ' Origin and axes are formed as in the face overload. A loop made only of collinear lines
        ' keeps the vertical-plane default normal.
        Dim sPt = xAxisCurve.GetEndPoint(0)
        Dim ePt = xAxisCurve.GetEndPoint(1)

        Dim vzn As BaseVector3 = New Vector3(zAxis).Normalize  '向量Z'单位化'
        Dim vxn As BaseVector3 = New Vector3(ePt - sPt).Normalize    '向量X'单位化'
        Dim vyn As BaseVector3 = vzn.Cross(vxn).Normalize         '求向量Y'单位化'

        Dim r = New BaseQuaternion(vxn, vyn, vzn)
        Dim t = New Vector3(-sPt)

        '得到从3D面到左下角为原点，所在面为XY平面
        Return New Transform3DTo2D With {.Rotation = r, .Translation = t, .AxisZ = vzn}
    End Function

    ''' <summary>
    ''' Same steps as the CurveArray overload, reading a List(Of Curve). Count and list indexing
    ''' replace Size and array indexing.
    ''' </summary>
    Public Shared Function CreateTransform3D(curveArr As List(Of Curve)) As Transform3DTo2D
        If curveArr Is Nothing OrElse curveArr.Count = 0 Then
            Return Nothing
        End If


        '1 求z轴
        '先求边界的法线
        Dim cur0 = curveArr(0)
        Dim startpt = cur0.GetEndPoint(0)
        Dim endpt = cur0.GetEndPoint(1)
        Dim zAxis As Autodesk.Revit.DB.XYZ = Nothing
        '过滤掉弧线
        If TypeOf (cur0) Is Arc Then
            zAxis = CType(cur0, Arc).Normal
        Else
            Dim leg1 As Line = Line.CreateBound(startpt, endpt)
            ' A default horizontal normal perpendicular to the first chord, used when the list has
            ' one curve or only collinear lines.
            zAxis = leg1.Direction.CrossProduct(XYZ.BasisZ)
            If curveArr.Count < 2 Then
            Else
                For i = 1 To curveArr.Count - 1
                    Dim cur As Curve = curveArr(i)
                    If TypeOf (cur) Is Arc Then
                        zAxis = CType(cur, Arc).Normal
                        Exit For
                    End If
                    Dim sp = cur.GetEndPoint(0)
                    Dim ep = cur.GetEndPoint(1)
                    Dim leg As Line = Line.CreateBound(sp, ep)
                    ' Chords within 0.0001 rad of parallel or antiparallel to the first chord are
                    ' skipped, because their cross product would be near zero.
                    If Math.Abs(leg1.Direction.AngleTo(leg.Direction) - Math.PI) < Precision OrElse Math.Abs(leg1.Direction.AngleTo(leg.Direction)) < Precision Then
                        Continue For
                    Else
                        zAxis = leg1.Direction.CrossProduct(leg.Direction)
                        Exit For
                    End If
                Next
            End If
        End If

        '2 求x轴
        Dim xAxisCurve As Curve = Nothing
        ' The first curve that is at least Precision2 long and not closed defines the x axis and
        ' the origin.
        For Each cur As Curve In curveArr
            '过滤掉长度小于1毫米
            If cur.Length < Precision2 Then
                Continue For
            End If
            Dim startPoint = cur.GetEndPoint(0)
            Dim endPoint = cur.GetEndPoint(1)
            If Math.Abs(startPoint.X - endPoint.X) < Precision AndAlso Math.Abs(startPoint.Y - endPoint.Y) < Precision _
                AndAlso Math.Abs(startPoint.Z - endPoint.Z) < Precision Then
                Continue For
            Else
                xAxisCurve = cur
                Exit For
            End If
        Next

        If xAxisCurve Is Nothing Then
            Return Nothing
        End If
        Dim sPt = xAxisCurve.GetEndPoint(0)
        Dim ePt = xAxisCurve.GetEndPoint(1)

        ' The z axis here comes from the curves, not from world Z, unless every chord was parallel
        ' to the first one.
        Dim vzn As BaseVector3 = New Vector3(zAxis).Normalize  '向量Z'单位化'
        Dim vxn As BaseVector3 = New Vector3(ePt - sPt).Normalize    '向量X'单位化'
        Dim vyn As BaseVector3 = vzn.Cross(vxn).Normalize         '求向量Y'单位化'

        Dim r = New BaseQuaternion(vxn, vyn, vzn)
        Dim t = New Vector3(-sPt)

        '得到从3D面到左下角为原点，所在面为XY平面
        Return New Transform3DTo2D With {.Rotation = r, .Translation = t, .AxisZ = vzn}
    End Function

    ''' <summary>
    ''' Maps a 3D point into the frame. It adds Translation so the origin lands at zero, rotates by
    ''' Rotation, then drops Z and scales X and Y from feet to millimetres by 304.8. Example: a
    ''' point whose rotated offset from the origin is (1, 0.5, z) ft becomes (304.8, 152.4) mm,
    ''' whatever z is.
    ''' </summary>
    Public Function ConstructPointByXYZ(ByVal sourcePt As XYZ) As Cad.PointDouble
        Dim pt As BaseVector3 = New Vector3(sourcePt)

        pt += Translation
        pt *= Rotation
        ' 304.8 is the number of millimetres in one foot, the unit of Revit's internal
        ' coordinates.
        Dim curveObj As New Cad.PointDouble(pt.X * 304.8, pt.Y * 304.8)
        Return (curveObj)
    End Function

    ''' <summary>
    ''' Flattens only the first non-empty edge loop of the face. Unlike the closed-area overloads,
    ''' it returns a single line or arc block directly when the loop holds just one of them. Any
    ''' other mix is passed to LayerObjectClass to build an area from all lines and arcs.
    ''' </summary>
    Public Function Transform3DTo2DGraphy(ByVal face As Autodesk.Revit.DB.Face) As GraphicsBlock
        If face Is Nothing Then
            Return Nothing
        End If
        ' The list only ever holds the one loop returned by GetFaceEdgesToCurveArray, and index 0
        ' is read below.
        Dim currentFaceEdgeLoopList As New List(Of CurveArray)
        '获取face所有外加的边缘线
        currentFaceEdgeLoopList.Add(GetFaceEdgesToCurveArray(face))

        Dim graphyObj As GraphicsBlock = Nothing

        Dim curveArr = currentFaceEdgeLoopList(0)
        If curveArr Is Nothing Then
            Return graphyObj
        End If
        Dim crv As Autodesk.Revit.DB.Curve

        ' Lines and arcs go into separate arrays. Each starts as Nothing and grows by one slot per
        ' curve through ReDim Preserve, so Nothing later means no curve of that kind was seen.
        Dim pll() As Cad.PolyLineBlock = Nothing
        Dim arcArr() As Cad.ArcBlock = Nothing
        For i = 0 To curveArr.Size - 1
            crv = curveArr(i)
            If crv Is Nothing Then
                Continue For
            End If
            Dim startPt As XYZ
            Dim endPt As XYZ
            ' An arc is kept as its centre and radius, converted from feet to mm. Its begin and
            ' end angles are measured from the projected centre to the projected endpoints.
            If TypeOf (crv) Is Arc Then
                Dim arcCurve = CType(crv, Arc)
                Dim arcPt As XYZ = arcCurve.Center
                Dim arcRadius = arcCurve.Radius * 304.8
                Dim arcCenter = ConstructPointByXYZ(arcPt)
                Dim vec2 = New Vector3(arcCurve.Normal)
                ' AxisZ and the arc normal are both unit vectors, so the dot product is the cosine
                ' of the angle between them. At 0 or less the arc turns the other way relative to
                ' the frame, so its endpoints are swapped to make begin-to-end follow the frame's
                ' sense.
                Dim cosAngle = AxisZ.Dot(vec2)
                If cosAngle > 0 Then
                    startPt = crv.GetEndPoint(0)
                    endPt = crv.GetEndPoint(1)
                Else
                    startPt = crv.GetEndPoint(1)
                    endPt = crv.GetEndPoint(0)
                End If

                Dim pts = ConstructPointByXYZ(startPt)
                Dim pte = ConstructPointByXYZ(endPt)

                ' GetLineAngle gives the direction angle between each projected endpoint and the
                ' projected centre. The arc block is then built from the centre, the radius and
                ' these two angles.
                Dim beginAngle = ComponentMath.GetLineAngle(pts, arcCenter)
                Dim endAngle = ComponentMath.GetLineAngle(pte, arcCenter)
                If arcArr Is Nothing Then
                    ReDim arcArr(0)
                Else
                    ReDim Preserve arcArr(arcArr.Length)
                End If
                Dim cadObj = LayerObjectClass.ConstructGraphy(arcCenter, arcRadius, beginAngle, endAngle)
                arcArr(arcArr.Length - 1) = cadObj


            ElseIf TypeOf (crv) Is Line Then
                startPt = crv.GetEndPoint(0)
                endPt = crv.GetEndPoint(1)
                Dim pts = ConstructPointByXYZ(startPt)
                Dim pte = ConstructPointByXYZ(endPt)
                ' A point that IsPtDblNothing flags is replaced by (0.01, 0.01) mm so that a line
                ' block can still be built.
                If ComponentMath.IsPtDblNothing(pts) Then
                    pts = New Cad.PointDouble(0.01, 0.01)
                End If
                If ComponentMath.IsPtDblNothing(pte) Then
                    pte = New Cad.PointDouble(0.01, 0.01)
                End If

                If pll Is Nothing Then
                    ReDim pll(0)
                Else
                    ReDim Preserve pll(pll.Length)
                End If
                Dim cadObj = LayerObjectClass.ConstructGraphy(pts, pte)
                pll(pll.Length - 1) = cadObj
            End If


        Next

        ' With no lines and exactly one arc, that arc is returned. With exactly one line and no
        ' arcs, that line is returned. Every other mix goes to ConstructAreaGraphy, including the
        ' case with no lines and no arcs. An exception is swallowed and the result stays Nothing.
        Try
            If pll Is Nothing Then
                If arcArr Is Nothing = False AndAlso arcArr.Length = 1 Then
                    Return arcArr(0)
                End If
            Else
                If pll.Length = 1 AndAlso arcArr Is Nothing Then
                    Return pll(0)
                End If
            End If
            graphyObj = LayerObjectClass.ConstructAreaGraphy(pll, arcArr)
        Catch ex As Exception

        End Try

        Return graphyObj

    End Function

    ''' <summary>
    ''' Flattens each loop separately with this instance's frame and keeps, per loop, the first
    ''' closed area CadLib finds. A loop is skipped if it is Nothing, yields no closed area, yields
    ''' an area under 10, or throws. The result can therefore be shorter than the input and never
    ''' holds Nothing.
    ''' </summary>
    Public Function Transform3DTo2DGraphy(ByVal listCurveArr As List(Of Autodesk.Revit.DB.CurveArray)) As List(Of GraphicsBlock)
        If listCurveArr Is Nothing Then
            Return Nothing
        End If

        Dim listGraphyObj As New List(Of GraphicsBlock)
        For i = 0 To listCurveArr.Count - 1
            Dim curveArr = listCurveArr(i)
            If curveArr Is Nothing Then
                Continue For
            End If
            Dim crv As Autodesk.Revit.DB.Curve

            ' The arrays are reset for every loop so that lines and arcs of different loops never
            ' mix.
            Dim pll() As Cad.PolyLineBlock = Nothing
            Dim arcArr() As Cad.ArcBlock = Nothing
            For j = 0 To curveArr.Size - 1
                crv = curveArr(j)
                If crv Is Nothing Then
                    Continue For
                End If
                Dim startPt As XYZ
                Dim endPt As XYZ
                If TypeOf (crv) Is Arc Then
                    Dim arcCurve = CType(crv, Arc)
                    Dim arcPt As XYZ = arcCurve.Center
                    Dim arcRadius = arcCurve.Radius * 304.8
                    Dim arcCenter = ConstructPointByXYZ(arcPt)
                    Dim vec2 = New Vector3(arcCurve.Normal)
                    ' The cosine against the frame normal decides the endpoint order, as in the
                    ' face overload.
                    Dim cosAngle = AxisZ.Dot(vec2)
                    If cosAngle > 0 Then
                        startPt = crv.GetEndPoint(0)
                        endPt = crv.GetEndPoint(1)
                    Else
                        startPt = crv.GetEndPoint(1)
                        endPt = crv.GetEndPoint(0)
                    End If

                    Dim pts = ConstructPointByXYZ(startPt)
                    Dim pte = ConstructPointByXYZ(endPt)
                    Dim beginAngle = ComponentMath.GetLineAngle(pts, arcCenter)
                    Dim endAngle = ComponentMath.GetLineAngle(pte, arcCenter)
                    If arcArr Is Nothing Then
                        ReDim arcArr(0)
                    Else
                        ReDim Preserve arcArr(arcArr.Length)
                    End If
                    Dim cadObj = LayerObjectClass.ConstructGraphy(arcCenter, arcRadius, beginAngle, endAngle)
                    arcArr(arcArr.Length - 1) = cadObj


                Else
                    ' Any curve that is not an arc is flattened as the straight chord between its
                    ' two endpoints.
                    startPt = crv.GetEndPoint(0)
                    endPt = crv.GetEndPoint(1)
                    Dim pts = ConstructPointByXYZ(startPt)
                    Dim pte = ConstructPointByXYZ(endPt)
                    ' A flagged endpoint is replaced by (0.01, 0.01) mm, as in the face overload.
                    If ComponentMath.IsPtDblNothing(pts) Then
                        pts = New Cad.PointDouble(0.01, 0.01)
                    End If
                    If ComponentMath.IsPtDblNothing(pte) Then
                        pte = New Cad.PointDouble(0.01, 0.01)
                    End If

                    If pll Is Nothing Then
                        ReDim pll(0)
                    Else
                        ReDim Preserve pll(pll.Length)
                    End If
                    Dim cadObj = LayerObjectClass.ConstructGraphy(pts, pte)
                    pll(pll.Length - 1) = cadObj
                End If


            Next
            ' Lines are drawn before arcs into the data object. DelSameObj runs before SetData,
            ' which passes the key list and the block dictionary to CloseClassNew for the
            ' closed-area search.
            Try
                Dim dataClass As New GraphicsBlockDataClass
                dataClass.DrawObj(pll)
                dataClass.DrawObj(arcArr)
                Dim closeClass As New CloseClassNew
                Dim maxCloseColl() As Microsoft.VisualBasic.Collection = Nothing
                Dim outsideMaxClose() As Microsoft.VisualBasic.Collection = Nothing

                dataClass.DelSameObj()
                closeClass.SetData(dataClass.Tkeylist, dataClass.BlockInfoDic)
                ' GetMaxCloseArea fills maxCloseColl by reference; outsideMaxClose is filled as
                ' well but never read. Nothing in maxCloseColl means no closed area was found, and
                ' the loop is skipped.
                closeClass.GetMaxCloseArea(maxCloseColl, outsideMaxClose)
                '这个面里面有多个闭合区域的情况不予处理
                If maxCloseColl Is Nothing Then
                    Continue For
                End If
                Dim unionObj As UnionBlock = Nothing
                ' Only maxCloseColl(0) is merged into a UnionBlock, so any further closed areas
                ' from the same loop are dropped.
                closeClass.UnionPsToUnion(maxCloseColl(0), unionObj)
                ' Areas under 10 are discarded. With coordinates in millimetres this is 10 mm², so
                ' a 2 mm × 4 mm rectangle (area 8) is dropped.
                If unionObj Is Nothing OrElse unionObj.CalcArea() < 10 Then
                    Continue For
                End If
                listGraphyObj.Add(unionObj)
            Catch ex As Exception

            End Try
        Next

        Return listGraphyObj

    End Function

    ''' <summary>
    ''' Same per-loop closed-area processing as the List(Of CurveArray) overload, applied to nested
    ''' curve lists.
    ''' </summary>
    Public Function Transform3DTo2DGraphy(ByVal listCurveArr As List(Of List(Of Autodesk.Revit.DB.Curve))) As List(Of GraphicsBlock)
        If listCurveArr Is Nothing Then
            Return Nothing
        End If

        Dim listGraphyObj As New List(Of GraphicsBlock)
        For i = 0 To listCurveArr.Count - 1
            Dim curveArr = listCurveArr(i)
            If curveArr Is Nothing Then
                Continue For
            End If
            Dim crv As Autodesk.Revit.DB.Curve

            Dim pll() As Cad.PolyLineBlock = Nothing
            Dim arcArr() As Cad.ArcBlock = Nothing
            ' Each inner list is one loop and gets its own fresh line and arc arrays.
            For j = 0 To curveArr.Count - 1
                crv = curveArr(j)
                If crv Is Nothing Then
                    Continue For
                End If
                Dim startPt As XYZ
                Dim endPt As XYZ
                If TypeOf (crv) Is Arc Then
                    Dim arcCurve = CType(crv, Arc)
                    Dim arcPt As XYZ = arcCurve.Center
                    Dim arcRadius = arcCurve.Radius * 304.8
                    Dim arcCenter = ConstructPointByXYZ(arcPt)
                    Dim vec2 = New Vector3(arcCurve.Normal)
                    ' Endpoint order follows the sign of the cosine between the arc normal and
                    ' AxisZ.
                    Dim cosAngle = AxisZ.Dot(vec2)
                    If cosAngle > 0 Then
                        startPt = crv.GetEndPoint(0)
                        endPt = crv.GetEndPoint(1)
                    Else
                        startPt = crv.GetEndPoint(1)
                        endPt = crv.GetEndPoint(0)
                    End If

                    Dim pts = ConstructPointByXYZ(startPt)
                    Dim pte = ConstructPointByXYZ(endPt)
                    Dim beginAngle = ComponentMath.GetLineAngle(pts, arcCenter)
                    Dim endAngle = ComponentMath.GetLineAngle(pte, arcCenter)
                    If arcArr Is Nothing Then
                        ReDim arcArr(0)
                    Else
                        ReDim Preserve arcArr(arcArr.Length)
                    End If
                    Dim cadObj = LayerObjectClass.ConstructGraphy(arcCenter, arcRadius, beginAngle, endAngle)
                    arcArr(arcArr.Length - 1) = cadObj


                Else
                    ' A non-arc curve becomes the straight chord between its endpoints.
                    startPt = crv.GetEndPoint(0)
                    endPt = crv.GetEndPoint(1)
                    Dim pts = ConstructPointByXYZ(startPt)
                    Dim pte = ConstructPointByXYZ(endPt)
                    If ComponentMath.IsPtDblNothing(pts) Then
                        pts = New Cad.PointDouble(0.01, 0.01)
                    End If
                    If ComponentMath.IsPtDblNothing(pte) Then
                        pte = New Cad.PointDouble(0.01, 0.01)
                    End If

                    If pll Is Nothing Then
                        ReDim pll(0)
                    Else
                        ReDim Preserve pll(pll.Length)
                    End If
                    Dim cadObj = LayerObjectClass.ConstructGraphy(pts, pte)
                    pll(pll.Length - 1) = cadObj
                End If


            Next
            Try
                Dim dataClass As New GraphicsBlockDataClass
                dataClass.DrawObj(pll)
                dataClass.DrawObj(arcArr)
                Dim closeClass As New CloseClassNew
                Dim maxCloseColl() As Microsoft.VisualBasic.Collection = Nothing
                Dim outsideMaxClose() As Microsoft.VisualBasic.Collection = Nothing

                ' Here SetData follows the two DrawObj calls directly, with no DelSameObj call
                ' between them as the other closed-area overloads have.
                closeClass.SetData(dataClass.Tkeylist, dataClass.BlockInfoDic)
                closeClass.GetMaxCloseArea(maxCloseColl, outsideMaxClose)
                '这个面里面有多个闭合区域的情况不予处理
                If maxCloseColl Is Nothing Then
                    Continue For
                End If
                Dim unionObj As UnionBlock = Nothing
                closeClass.UnionPsToUnion(maxCloseColl(0), unionObj)
                ' A loop whose merged area is under 10 mm² is left out of the result.
                If unionObj Is Nothing OrElse unionObj.CalcArea() < 10 Then
                    Continue For
                End If
                listGraphyObj.Add(unionObj)
            Catch ex As Exception

            End Try
        Next

        Return listGraphyObj

    End Function

    ''' <summary>
    ''' Single-loop form of the closed-area conversion. It returns the merged first closed area, or
    ''' Nothing when the array is null, no closed area is found, the area is under 10, or any step
    ''' throws.
    ''' </summary>
    Public Function Transform3DTo2DGraphy(ByVal curveArr As Autodesk.Revit.DB.CurveArray) As GraphicsBlock
        If curveArr Is Nothing Then
            Return Nothing
        End If
        Dim crv As Autodesk.Revit.DB.Curve

        Dim pll() As Cad.PolyLineBlock = Nothing
        Dim arcArr() As Cad.ArcBlock = Nothing
        ' Every curve is read, including any that are Nothing, which are skipped.
        For i = 0 To curveArr.Size - 1
            crv = curveArr(i)
            If crv Is Nothing Then
                Continue For
            End If
            Dim startPt As XYZ
            Dim endPt As XYZ
            If TypeOf (crv) Is Arc Then
                Dim arcCurve = CType(crv, Arc)
                Dim arcPt As XYZ = arcCurve.Center
                Dim arcRadius = arcCurve.Radius * 304.8
                Dim arcCenter = ConstructPointByXYZ(arcPt)
                Dim vec2 = New Vector3(arcCurve.Normal)
                ' The dot product with AxisZ picks the endpoint order for the arc, as in the other
                ' overloads.
                Dim cosAngle = AxisZ.Dot(vec2)
                If cosAngle > 0 Then
                    startPt = crv.GetEndPoint(0)
                    endPt = crv.GetEndPoint(1)
                Else
                    startPt = crv.GetEndPoint(1)
                    endPt = crv.GetEndPoint(0)
                End If

                Dim pts = ConstructPointByXYZ(startPt)
                Dim pte = ConstructPointByXYZ(endPt)
                Dim beginAngle = ComponentMath.GetLineAngle(pts, arcCenter)
                Dim endAngle = ComponentMath.GetLineAngle(pte, arcCenter)
                If arcArr Is Nothing Then
                    ReDim arcArr(0)
                Else
                    ReDim Preserve arcArr(arcArr.Length)
                End If
                Dim cadObj = LayerObjectClass.ConstructGraphy(arcCenter, arcRadius, beginAngle, endAngle)
                arcArr(arcArr.Length - 1) = cadObj


            Else
                ' A non-arc curve is flattened as the chord between its endpoints.
                startPt = crv.GetEndPoint(0)
                endPt = crv.GetEndPoint(1)
                Dim pts = ConstructPointByXYZ(startPt)
                Dim pte = ConstructPointByXYZ(endPt)
                If ComponentMath.IsPtDblNothing(pts) Then
                    pts = New Cad.PointDouble(0.01, 0.01)
                End If
                If ComponentMath.IsPtDblNothing(pte) Then
                    pte = New Cad.PointDouble(0.01, 0.01)
                End If

                If pll Is Nothing Then
                    ReDim pll(0)
                Else
                    ReDim Preserve pll(pll.Length)
                End If
                Dim cadObj = LayerObjectClass.ConstructGraphy(pts, pte)
                pll(pll.Length - 1) = cadObj
            End If



        Next
        ' Lines, then arcs, then duplicate removal, then the closed-area search, in the same order
        ' as the multi-loop overloads.
        Try
            Dim dataClass As New GraphicsBlockDataClass
            dataClass.DrawObj(pll)
            dataClass.DrawObj(arcArr)
            Dim closeClass As New CloseClassNew
            Dim maxCloseColl() As Microsoft.VisualBasic.Collection = Nothing
            Dim outsideMaxClose() As Microsoft.VisualBasic.Collection = Nothing

            dataClass.DelSameObj()
            closeClass.SetData(dataClass.Tkeylist, dataClass.BlockInfoDic)
            closeClass.GetMaxCloseArea(maxCloseColl, outsideMaxClose)
            '这个面里面有多个闭合区域的情况不予处理
            If maxCloseColl Is Nothing Then
                ' Nothing here means CadLib found no closed region in the loop.
                Return Nothing
            End If
            Dim unionObj As UnionBlock = Nothing
            closeClass.UnionPsToUnion(maxCloseColl(0), unionObj)
            If unionObj Is Nothing OrElse unionObj.CalcArea() < 10 Then
                Return Nothing
            End If
            Return unionObj
        Catch ex As Exception

        End Try
        ' Reached only after an exception in the closed-area steps.
        Return Nothing

    End Function

    ''' <summary>
    ''' Single-loop form for a List(Of Curve). It returns the first closed area merged into a
    ''' UnionBlock, or Nothing in the same cases as the CurveArray overload.
    ''' </summary>
    Public Function Transform3DTo2DGraphy(ByVal curveArr As List(Of Autodesk.Revit.DB.Curve)) As GraphicsBlock
        If curveArr Is Nothing Then
            Return Nothing
        End If
        Dim crv As Autodesk.Revit.DB.Curve

        Dim pll() As Cad.PolyLineBlock = Nothing
        Dim arcArr() As Cad.ArcBlock = Nothing
        For j = 0 To curveArr.Count - 1
            crv = curveArr(j)
            If crv Is Nothing Then
                Continue For
            End If
            Dim startPt As XYZ
            Dim endPt As XYZ
            If TypeOf (crv) Is Arc Then
                Dim arcCurve = CType(crv, Arc)
                Dim arcPt As XYZ = arcCurve.Center
                Dim arcRadius = arcCurve.Radius * 304.8
                Dim arcCenter = ConstructPointByXYZ(arcPt)
                Dim vec2 = New Vector3(arcCurve.Normal)
                ' A cosine of 0 or less swaps the arc's ends so that begin-to-end follows the
                ' frame.
                Dim cosAngle = AxisZ.Dot(vec2)
                If cosAngle > 0 Then
                    startPt = crv.GetEndPoint(0)
                    endPt = crv.GetEndPoint(1)
                Else
                    startPt = crv.GetEndPoint(1)
                    endPt = crv.GetEndPoint(0)
                End If

                Dim pts = ConstructPointByXYZ(startPt)
                Dim pte = ConstructPointByXYZ(endPt)
                Dim beginAngle = ComponentMath.GetLineAngle(pts, arcCenter)
                Dim endAngle = ComponentMath.GetLineAngle(pte, arcCenter)
                If arcArr Is Nothing Then
                    ReDim arcArr(0)
                Else
                    ReDim Preserve arcArr(arcArr.Length)
                End If
                Dim cadObj = LayerObjectClass.ConstructGraphy(arcCenter, arcRadius, beginAngle, endAngle)
                arcArr(arcArr.Length - 1) = cadObj

            Else
                ' Non-arc curves become straight chords.
                startPt = crv.GetEndPoint(0)
                endPt = crv.GetEndPoint(1)
                Dim pts = ConstructPointByXYZ(startPt)
                Dim pte = ConstructPointByXYZ(endPt)
                If ComponentMath.IsPtDblNothing(pts) Then
                    pts = New Cad.PointDouble(0.01, 0.01)
                End If
                If ComponentMath.IsPtDblNothing(pte) Then
                    pte = New Cad.PointDouble(0.01, 0.01)
                End If

                If pll Is Nothing Then
                    ReDim pll(0)
                Else
                    ReDim Preserve pll(pll.Length)
                End If
                Dim cadObj = LayerObjectClass.ConstructGraphy(pts, pte)
                pll(pll.Length - 1) = cadObj
            End If


        Next
        Try
            Dim dataClass As New GraphicsBlockDataClass
            dataClass.DrawObj(pll)
            dataClass.DrawObj(arcArr)
            Dim closeClass As New CloseClassNew
            Dim maxCloseColl() As Microsoft.VisualBasic.Collection = Nothing
            Dim outsideMaxClose() As Microsoft.VisualBasic.Collection = Nothing

            ' DelSameObj runs before SetData, as in the CurveArray overload.
            dataClass.DelSameObj()
            closeClass.SetData(dataClass.Tkeylist, dataClass.BlockInfoDic)
            closeClass.GetMaxCloseArea(maxCloseColl, outsideMaxClose)
            '这个面里面有多个闭合区域的情况不予处理
            If maxCloseColl Is Nothing Then
                Return Nothing
            End If
            Dim unionObj As UnionBlock = Nothing
            closeClass.UnionPsToUnion(maxCloseColl(0), unionObj)
            ' A small or missing union gives Nothing instead of a block.
            If unionObj Is Nothing OrElse unionObj.CalcArea() < 10 Then
                Return Nothing
            End If
            Return unionObj
        Catch ex As Exception

        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Edge-based single-loop form. Each edge is turned into a curve with AsCurve and then
    ''' processed like a curve of a CurveArray.
    ''' </summary>
    Public Function Transform3DTo2DGraphy(ByVal edgeArr As Autodesk.Revit.DB.EdgeArray) As GraphicsBlock
        If edgeArr Is Nothing Then
            Return Nothing
        End If
        Dim crv As Autodesk.Revit.DB.Curve

        Dim pll() As Cad.PolyLineBlock = Nothing
        Dim arcArr() As Cad.ArcBlock = Nothing
        For i = 0 To edgeArr.Size - 1
            ' Edge curves keep the order of the EdgeArray, which the closed-area search receives
            ' unchanged.
            crv = edgeArr(i).AsCurve
            If crv Is Nothing Then
                Continue For
            End If
            Dim startPt As XYZ
            Dim endPt As XYZ
            If TypeOf (crv) Is Arc Then
                Dim arcCurve = CType(crv, Arc)
                Dim arcPt As XYZ = arcCurve.Center
                Dim arcRadius = arcCurve.Radius * 304.8
                Dim arcCenter = ConstructPointByXYZ(arcPt)
                Dim vec2 = New Vector3(arcCurve.Normal)
                ' The dot product with AxisZ decides whether the edge arc's ends are swapped.
                Dim cosAngle = AxisZ.Dot(vec2)
                If cosAngle > 0 Then
                    startPt = crv.GetEndPoint(0)
                    endPt = crv.GetEndPoint(1)
                Else
                    startPt = crv.GetEndPoint(1)
                    endPt = crv.GetEndPoint(0)
                End If

                Dim pts = ConstructPointByXYZ(startPt)
                Dim pte = ConstructPointByXYZ(endPt)
                Dim beginAngle = ComponentMath.GetLineAngle(pts, arcCenter)
                Dim endAngle = ComponentMath.GetLineAngle(pte, arcCenter)
                If arcArr Is Nothing Then
                    ReDim arcArr(0)
                Else
                    ReDim Preserve arcArr(arcArr.Length)
                End If
                Dim cadObj = LayerObjectClass.ConstructGraphy(arcCenter, arcRadius, beginAngle, endAngle)
                arcArr(arcArr.Length - 1) = cadObj


            Else
                ' A non-arc edge is flattened as the chord between its endpoints.
                startPt = crv.GetEndPoint(0)
                endPt = crv.GetEndPoint(1)
                Dim pts = ConstructPointByXYZ(startPt)
                Dim pte = ConstructPointByXYZ(endPt)
                If ComponentMath.IsPtDblNothing(pts) Then
                    pts = New Cad.PointDouble(0.01, 0.01)
                End If
                If ComponentMath.IsPtDblNothing(pte) Then
                    pte = New Cad.PointDouble(0.01, 0.01)
                End If

                If pll Is Nothing Then
                    ReDim pll(0)
                Else
                    ReDim Preserve pll(pll.Length)
                End If
                Dim cadObj = LayerObjectClass.ConstructGraphy(pts, pte)
                pll(pll.Length - 1) = cadObj
            End If

        Next
        Try
            Dim dataClass As New GraphicsBlockDataClass
            dataClass.DrawObj(pll)
            dataClass.DrawObj(arcArr)
            Dim closeClass As New CloseClassNew
            Dim maxCloseColl() As Microsoft.VisualBasic.Collection = Nothing
            Dim outsideMaxClose() As Microsoft.VisualBasic.Collection = Nothing

            ' Duplicate removal happens before the data is handed to CloseClassNew.
            dataClass.DelSameObj()
            closeClass.SetData(dataClass.Tkeylist, dataClass.BlockInfoDic)
            closeClass.GetMaxCloseArea(maxCloseColl, outsideMaxClose)
            '这个面里面有多个闭合区域的情况不予处理
            If maxCloseColl Is Nothing Then
                Return Nothing
            End If
            Dim unionObj As UnionBlock = Nothing
            closeClass.UnionPsToUnion(maxCloseColl(0), unionObj)
            ' The area threshold of 10 applies here too, in mm² because the points are in
            ' millimetres.
            If unionObj Is Nothing OrElse unionObj.CalcArea() < 10 Then
                Return Nothing
            End If
            Return unionObj
        Catch ex As Exception

        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Gathers every edge loop of every face into one list and flattens each loop with this one
    ''' frame, whatever face it came from. Each loop then becomes at most one closed area in the
    ''' result.
    ''' </summary>
    Public Function Transform3DTo2DGraphy(faces As List(Of Face)) As List(Of GraphicsBlock)
        If faces Is Nothing Then
            Return Nothing
        End If

        Dim listEarr As New List(Of EdgeArray)
        For Each faceItem In faces
            ' EdgeLoops includes inner loops, such as holes, as well as the outer one, and each
            ' becomes its own candidate area below.
            For Each eArr As EdgeArray In faceItem.EdgeLoops
                listEarr.Add(eArr)
            Next
        Next

        Dim listGraphyObj As New List(Of GraphicsBlock)
        For i = 0 To listEarr.Count - 1
            Dim edgeArr = listEarr(i)
            If edgeArr Is Nothing Then
                Continue For
            End If
            Dim crv As Autodesk.Revit.DB.Curve

            Dim pll() As Cad.PolyLineBlock = Nothing
            Dim arcArr() As Cad.ArcBlock = Nothing
            For j = 0 To edgeArr.Size - 1
                ' AsCurve turns each edge into a curve so it can follow the same line and arc path
                ' as the curve-based overloads.
                crv = edgeArr(j).AsCurve
                If crv Is Nothing Then
                    Continue For
                End If
                Dim startPt As XYZ
                Dim endPt As XYZ
                If TypeOf (crv) Is Arc Then
                    Dim arcCurve = CType(crv, Arc)
                    Dim arcPt As XYZ = arcCurve.Center
                    Dim arcRadius = arcCurve.Radius * 304.8
                    Dim arcCenter = ConstructPointByXYZ(arcPt)
                    Dim vec2 = New Vector3(arcCurve.Normal)
                    ' The arc's endpoint order depends on the sign of its normal against AxisZ.
                    Dim cosAngle = AxisZ.Dot(vec2)
                    If cosAngle > 0 Then
                        startPt = crv.GetEndPoint(0)
                        endPt = crv.GetEndPoint(1)
                    Else
                        startPt = crv.GetEndPoint(1)
                        endPt = crv.GetEndPoint(0)
                    End If

                    Dim pts = ConstructPointByXYZ(startPt)
                    Dim pte = ConstructPointByXYZ(endPt)
                    Dim beginAngle = ComponentMath.GetLineAngle(pts, arcCenter)
                    Dim endAngle = ComponentMath.GetLineAngle(pte, arcCenter)
                    If arcArr Is Nothing Then
                        ReDim arcArr(0)
                    Else
                        ReDim Preserve arcArr(arcArr.Length)
                    End If
                    Dim cadObj = LayerObjectClass.ConstructGraphy(arcCenter, arcRadius, beginAngle, endAngle)
                    arcArr(arcArr.Length - 1) = cadObj


                Else
                    ' A non-arc edge becomes a straight chord.
                    startPt = crv.GetEndPoint(0)
                    endPt = crv.GetEndPoint(1)
                    Dim pts = ConstructPointByXYZ(startPt)
                    Dim pte = ConstructPointByXYZ(endPt)
                    If ComponentMath.IsPtDblNothing(pts) Then
                        pts = New Cad.PointDouble(0.01, 0.01)
                    End If
                    If ComponentMath.IsPtDblNothing(pte) Then
                        pte = New Cad.PointDouble(0.01, 0.01)
                    End If

                    If pll Is Nothing Then
                        ReDim pll(0)
                    Else
                        ReDim Preserve pll(pll.Length)
                    End If
                    Dim cadObj = LayerObjectClass.ConstructGraphy(pts, pte)
                    pll(pll.Length - 1) = cadObj
                End If


            Next
            Try
                Dim dataClass As New GraphicsBlockDataClass
                dataClass.DrawObj(pll)
                dataClass.DrawObj(arcArr)
                Dim closeClass As New CloseClassNew
                Dim maxCloseColl() As Microsoft.VisualBasic.Collection = Nothing
                Dim outsideMaxClose() As Microsoft.VisualBasic.Collection = Nothing

                dataClass.DelSameObj()
                closeClass.SetData(dataClass.Tkeylist, dataClass.BlockInfoDic)
                ' Only the first closed area per loop is used; a loop without one is skipped.
                closeClass.GetMaxCloseArea(maxCloseColl, outsideMaxClose)
                '这个面里面有多个闭合区域的情况不予处理
                If maxCloseColl Is Nothing Then
                    Continue For
                End If
                Dim unionObj As UnionBlock = Nothing
                closeClass.UnionPsToUnion(maxCloseColl(0), unionObj)
                ' Tiny or missing unions are skipped instead of being added as Nothing.
                If unionObj Is Nothing OrElse unionObj.CalcArea() < 10 Then
                    Continue For
                End If
                listGraphyObj.Add(unionObj)
            Catch ex As Exception

            End Try
        Next

        Return listGraphyObj

    End Function

    ''' <summary>
    ''' Copies the CurveArrArray into a list, then runs the same per-loop closed-area processing.
    ''' Unlike the List(Of CurveArray) overload, an empty input returns Nothing rather than an empty
    ''' list.
    ''' </summary>
    Public Function Transform3DTo2DGraphy(ByVal curveArrArr As Autodesk.Revit.DB.CurveArrArray) As List(Of GraphicsBlock)
        If curveArrArr Is Nothing OrElse curveArrArr.Size = 0 Then
            Return Nothing
        End If
        Dim listCurveArr As New List(Of CurveArray)
        ' The copy keeps the loops in their original order, and each becomes one candidate area.
        For Each curveArr As CurveArray In curveArrArr
            listCurveArr.Add(curveArr)
        Next
        Dim listGraphyObj As New List(Of GraphicsBlock)
        For i = 0 To listCurveArr.Count - 1
            Dim curveArr = listCurveArr(i)
            If curveArr Is Nothing Then
                Continue For
            End If
            Dim crv As Autodesk.Revit.DB.Curve

            Dim pll() As Cad.PolyLineBlock = Nothing
            Dim arcArr() As Cad.ArcBlock = Nothing
            For j = 0 To curveArr.Size - 1
                crv = curveArr(j)
                If crv Is Nothing Then
                    Continue For
                End If
                Dim startPt As XYZ
                Dim endPt As XYZ
                If TypeOf (crv) Is Arc Then
                    Dim arcCurve = CType(crv, Arc)
                    Dim arcPt As XYZ = arcCurve.Center
                    Dim arcRadius = arcCurve.Radius * 304.8
                    Dim arcCenter = ConstructPointByXYZ(arcPt)
                    Dim vec2 = New Vector3(arcCurve.Normal)
                    ' The endpoint swap rule is the same one used in every other overload.
                    Dim cosAngle = AxisZ.Dot(vec2)
                    If cosAngle > 0 Then
                        startPt = crv.GetEndPoint(0)
                        endPt = crv.GetEndPoint(1)
                    Else
                        startPt = crv.GetEndPoint(1)
                        endPt = crv.GetEndPoint(0)
                    End If

                    Dim pts = ConstructPointByXYZ(startPt)
                    Dim pte = ConstructPointByXYZ(endPt)
                    Dim beginAngle = ComponentMath.GetLineAngle(pts, arcCenter)
                    Dim endAngle = ComponentMath.GetLineAngle(pte, arcCenter)
                    If arcArr Is Nothing Then
                        ReDim arcArr(0)
                    Else
                        ReDim Preserve arcArr(arcArr.Length)
                    End If
                    Dim cadObj = LayerObjectClass.ConstructGraphy(arcCenter, arcRadius, beginAngle, endAngle)
                    arcArr(arcArr.Length - 1) = cadObj


                Else
                    ' A non-arc curve becomes the chord between its endpoints.
                    startPt = crv.GetEndPoint(0)
                    endPt = crv.GetEndPoint(1)
                    Dim pts = ConstructPointByXYZ(startPt)
                    Dim pte = ConstructPointByXYZ(endPt)
                    If ComponentMath.IsPtDblNothing(pts) Then
                        pts = New Cad.PointDouble(0.01, 0.01)
                    End If
                    If ComponentMath.IsPtDblNothing(pte) Then
                        pte = New Cad.PointDouble(0.01, 0.01)
                    End If

                    If pll Is Nothing Then
                        ReDim pll(0)
                    Else
                        ReDim Preserve pll(pll.Length)
                    End If
                    Dim cadObj = LayerObjectClass.ConstructGraphy(pts, pte)
                    pll(pll.Length - 1) = cadObj
                End If


            Next
            Try
                Dim dataClass As New GraphicsBlockDataClass
                dataClass.DrawObj(pll)
                dataClass.DrawObj(arcArr)
                Dim closeClass As New CloseClassNew
                Dim maxCloseColl() As Microsoft.VisualBasic.Collection = Nothing
                Dim outsideMaxClose() As Microsoft.VisualBasic.Collection = Nothing

                ' DelSameObj precedes SetData, as in the List(Of CurveArray) overload.
                dataClass.DelSameObj()
                closeClass.SetData(dataClass.Tkeylist, dataClass.BlockInfoDic)
                closeClass.GetMaxCloseArea(maxCloseColl, outsideMaxClose)
                '这个面里面有多个闭合区域的情况不予处理
                If maxCloseColl Is Nothing Then
                    Continue For
                End If
                Dim unionObj As UnionBlock = Nothing
                closeClass.UnionPsToUnion(maxCloseColl(0), unionObj)
                ' The union must exist and reach 10 mm² to be kept.
                If unionObj Is Nothing OrElse unionObj.CalcArea() < 10 Then
                    Continue For
                End If
                listGraphyObj.Add(unionObj)
            Catch ex As Exception

            End Try
        Next

        Return listGraphyObj

    End Function

    ''' <summary>
    ''' Builds the frame from the first loop only, then flattens every loop. Later loops, such as
    ''' holes, therefore share the first loop's origin and axes.
    ''' </summary>
    Public Shared Function Transform3DTo2DGraphy1(ByVal curveArrArr As Autodesk.Revit.DB.CurveArrArray) As List(Of GraphicsBlock)
        If curveArrArr Is Nothing OrElse curveArrArr.Size = 0 Then
            Return Nothing
        End If
        Dim curvearr = curveArrArr(0)
        ' The x axis and origin come from the first qualifying curve of the first loop.
        Dim tran2d = Transform3DTo2D.CreateTransform3D(curvearr)
        Return tran2d.Transform3DTo2DGraphy(curveArrArr)
    End Function

    ''' <summary>
    ''' Nested-list form of the same two steps: the frame comes from the first inner list, and the
    ''' projection covers all lists.
    ''' </summary>
    Public Shared Function Transform3DTo2DGraphy1(ByVal curveArrArr As List(Of List(Of Curve))) As List(Of GraphicsBlock)
        If curveArrArr Is Nothing OrElse curveArrArr.Count = 0 Then
            Return Nothing
        End If
        Dim curvearr = curveArrArr(0)
        Dim tran2d = Transform3DTo2D.CreateTransform3D(curvearr)
        ' Each inner list becomes at most one closed-area block in the returned list.
        Return tran2d.Transform3DTo2DGraphy(curveArrArr)
    End Function

    ''' <summary>
    ''' Face form: builds the frame from the face, then runs the single-block face conversion on
    ''' that same face.
    ''' </summary>
    Public Shared Function Transform3DTo2DGraphy1(ByVal face As Face) As GraphicsBlock
        Dim tran2d = CreateTransform3D(face)
        Return tran2d.Transform3DTo2DGraphy(face)
    End Function

    '将cad对象转换为revit的对象，线条
    Public Function Transform2DTo3DGraphy(ByVal graphyObj As Cad.UnionBlock) As CurveLoop
        ' Rebuilds a Revit CurveLoop from a UnionBlock, in its data order. CurveLoop needs each
        ' curve to start where the previous one ended, so every piece after the first is reversed
        ' unless its start lies within 1 mm in both X and Y of the last end. Example: last end
        ' (100, 0), next line (200, 0)→(100.5, 0); |100 − 200| ≥ 1, so it is appended as (100.5,
        ' 0)→(200, 0) and lastPts becomes (200, 0).
        If graphyObj Is Nothing Then
            Return Nothing
        End If

        Dim resultLoop As New CurveLoop
        Dim lastPts As Cad.PointDouble
        lastPts = Nothing
        Dim isFirst As Boolean = True
        ' Only line and arc blocks are converted, and blocks of any other type in data are
        ' skipped.
        For Each currobj As Cad.GraphicsBlock In graphyObj.data
            If TypeOf (currobj) Is Cad.PolyLineBlock Then
                Dim currCurve = CType(currobj, Cad.PolyLineBlock)
                ' Only the first two points of a polyline block are read, so each one becomes a
                ' single straight segment.
                Dim s2 = currCurve.ps(0)           '第一个点
                Dim e2 = currCurve.ps(1)           '第二个点
                Dim s22 As XYZ = Nothing
                Dim e22 As XYZ = Nothing

                ' The first piece keeps its direction and sets the end point that the next piece
                ' must join.
                If isFirst = True Then
                    isFirst = False
                    lastPts = e2
                    s22 = ConstructXYZByPoint(s2)
                    e22 = ConstructXYZByPoint(e2)
                Else
                    ' Only the start point is tested. When it does not match, the piece is
                    ' reversed and its former start becomes the new join point.
                    If Math.Abs(lastPts.X - s2.X) < 1 AndAlso Math.Abs(lastPts.Y - s2.Y) < 1 Then
                        s22 = ConstructXYZByPoint(s2)
                        e22 = ConstructXYZByPoint(e2)
                        lastPts = e2
                    Else
                        s22 = ConstructXYZByPoint(e2)
                        e22 = ConstructXYZByPoint(s2)
                        lastPts = s2
                    End If
                End If
                Dim newLine As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(s22, e22)
                resultLoop.Append(newLine)

            ElseIf TypeOf (currobj) Is Cad.ArcBlock Then
                Dim currArc = CType(currobj, Cad.ArcBlock)
                Dim s2D As New Cad.PointDouble
                Dim e2D As New Cad.PointDouble
                ' GetBegEndPoint fills the arc's 2D start and end by reference. The midpoint gives
                ' the third point that Arc.Create needs to fix which side the arc bulges to.
                currArc.GetBegEndPoint(s2D, e2D)
                Dim midPoint = ComponentMath.GetLineArcMiddlePoint(currobj)  '得到圆弧中点   
                Dim s22 As XYZ = Nothing
                Dim m22 As XYZ = Nothing
                Dim e22 As XYZ = Nothing
                If isFirst Then
                    isFirst = False
                    lastPts = e2D
                    s22 = ConstructXYZByPoint(s2D)
                    m22 = ConstructXYZByPoint(midPoint)
                    e22 = ConstructXYZByPoint(e2D)
                Else
                    If Math.Abs(lastPts.X - s2D.X) < 1 AndAlso Math.Abs(lastPts.Y - s2D.Y) < 1 Then
                        s22 = ConstructXYZByPoint(s2D)
                        m22 = ConstructXYZByPoint(midPoint)
                        e22 = ConstructXYZByPoint(e2D)
                        lastPts = e2D
                    Else
                        ' Reversing an arc only swaps its ends. The midpoint stays the same, so
                        ' the rebuilt arc passes through the same points.
                        s22 = ConstructXYZByPoint(e2D)
                        m22 = ConstructXYZByPoint(midPoint)
                        e22 = ConstructXYZByPoint(s2D)
                        lastPts = s2D
                    End If
                End If

                ' Arc.Create takes the two ends and then a point on the arc.
                Dim arc1 As Autodesk.Revit.DB.Arc = Autodesk.Revit.DB.Arc.Create(s22, e22, m22)
                resultLoop.Append(arc1)
            End If
        Next
        Return resultLoop
    End Function

    ''' <summary>
    ''' Same rebuild as the CurveLoop overload, but returns a CurveArray. It also reports
    ''' lowCurveIndex, the position among the line segments of the horizontal line with the lowest
    ''' start Z. lowCurveIndex is ByRef and is left unchanged when no horizontal line exists.
    ''' </summary>
    Public Function Transform2DTo3DGraphy(ByVal graphyObj As Cad.UnionBlock, ByRef lowCurveIndex As Integer) As CurveArray
        If graphyObj Is Nothing Then
            Return Nothing
        End If

        Dim resultCurves As New CurveArray
        Dim lastPts As Cad.PointDouble
        lastPts = Nothing
        Dim isFirst As Boolean = True
        Dim index As Integer = 0
        ' Starts at Integer.MaxValue so the first horizontal line always replaces it.
        Dim lowZ As Double = Integer.MaxValue
        For Each currobj As Cad.GraphicsBlock In graphyObj.data
            If TypeOf (currobj) Is Cad.PolyLineBlock Then
                Dim currCurve = CType(currobj, Cad.PolyLineBlock)
                Dim s2 = currCurve.ps(0)           '第一个点
                Dim e2 = currCurve.ps(1)           '第二个点
                Dim s22 As XYZ = Nothing
                Dim e22 As XYZ = Nothing

                If isFirst = True Then
                    isFirst = False
                    lastPts = e2
                    s22 = ConstructXYZByPoint(s2)
                    e22 = ConstructXYZByPoint(e2)
                Else
                    ' Join test as in the CurveLoop overload: the start must lie within 1 mm in X
                    ' and Y of the last end, or the piece is reversed.
                    If Math.Abs(lastPts.X - s2.X) < 1 AndAlso Math.Abs(lastPts.Y - s2.Y) < 1 Then
                        s22 = ConstructXYZByPoint(s2)
                        e22 = ConstructXYZByPoint(e2)
                        lastPts = e2
                    Else
                        s22 = ConstructXYZByPoint(e2)
                        e22 = ConstructXYZByPoint(s2)
                        lastPts = s2
                    End If
                End If
                Dim newLine As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(s22, e22)
                ' Exact comparison, so a line with even a tiny Z slope is not counted as
                ' horizontal.
                If newLine.Direction.Z = 0 Then
                    ' A strict less-than keeps the earliest line when several share the lowest Z.
                    If s22.Z < lowZ Then
                        lowZ = s22.Z
                        lowCurveIndex = index
                    End If
                End If
                ' index advances only for lines, so arcs do not shift the reported position even
                ' though they are appended to the array.
                index += 1
                resultCurves.Append(newLine)

            ElseIf TypeOf (currobj) Is Cad.ArcBlock Then
                Dim currArc = CType(currobj, Cad.ArcBlock)
                Dim s2D As New Cad.PointDouble
                Dim e2D As New Cad.PointDouble
                currArc.GetBegEndPoint(s2D, e2D)
                Dim midPoint = ComponentMath.GetLineArcMiddlePoint(currobj)  '得到圆弧中点   
                Dim s22 As XYZ = Nothing
                Dim m22 As XYZ = Nothing
                Dim e22 As XYZ = Nothing
                If isFirst Then
                    isFirst = False
                    lastPts = e2D
                    s22 = ConstructXYZByPoint(s2D)
                    m22 = ConstructXYZByPoint(midPoint)
                    e22 = ConstructXYZByPoint(e2D)
                Else
                    ' Arcs follow the same 1 mm join rule. A reversed arc swaps its ends but keeps
                    ' its midpoint.
                    If Math.Abs(lastPts.X - s2D.X) < 1 AndAlso Math.Abs(lastPts.Y - s2D.Y) < 1 Then
                        s22 = ConstructXYZByPoint(s2D)
                        m22 = ConstructXYZByPoint(midPoint)
                        e22 = ConstructXYZByPoint(e2D)
                        lastPts = e2D
                    Else
                        s22 = ConstructXYZByPoint(e2D)
                        m22 = ConstructXYZByPoint(midPoint)
                        e22 = ConstructXYZByPoint(s2D)
                        lastPts = s2D
                    End If
                End If

                ' Arcs are appended but never considered for lowCurveIndex.
                Dim arc1 As Autodesk.Revit.DB.Arc = Autodesk.Revit.DB.Arc.Create(s22, e22, m22)
                resultCurves.Append(arc1)
            End If
        Next
        Return resultCurves
    End Function

    ''' <summary>
    ''' Applies the steps of ConstructPointByXYZ in opposite order. It divides millimetres by 304.8
    ''' to get feet, sets Z to 0 (the plane), rotates by -Rotation, then subtracts Translation,
    ''' which adds the origin back because Translation holds its negation. Example: (304.8, 152.4)
    ''' mm becomes (1, 0.5, 0) ft before rotation.
    ''' </summary>
    Public Function ConstructXYZByPoint(ByVal sourcePt As Cad.PointDouble) As XYZ
        Dim pt As BaseVector3 = New Vector3(sourcePt.X / 304.8, sourcePt.Y / 304.8, 0)
        pt *= -Rotation
        pt -= Translation
        Return New XYZ(pt.X, pt.Y, pt.Z)
    End Function

End Class
