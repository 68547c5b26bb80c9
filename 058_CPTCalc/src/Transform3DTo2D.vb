' Maps planar Revit geometry into a 2D millimetre frame as CAD-library drawing blocks, and maps
' such blocks back into Revit curves in feet. A CreateTransform3D overload first picks a plane
' normal and the first usable edge. It then stores a translation that moves that edge's start
' point to the origin, a rotation built from the edge direction, the normal and their cross
' product, and the unit normal. The Transform3DTo2DGraphy overloads send curve endpoints through
' ConstructPointByXYZ and gather them into line and arc blocks. The return path uses
' ConstructXYZByPoint, so one instance must serve both directions.
Imports System.Collections.Generic
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Microsoft.VisualBasic
Imports CadLib
Imports CadLib.Class1
Imports ComponentLib
Imports GraphicsMathLib
Imports RevitLib
Imports Autodesk.Revit
Imports Autodesk.Revit.DB.Architecture
''' <summary>
''' Holds one plane frame. The Shared factories fill all three fields together, and every instance
''' method reads them, so an instance made with New and never filled has no usable frame.
''' </summary>
Public Class Transform3DTo2D
    ''' <summary>
    ''' Built from the edge direction, the cross axis and the normal, in that argument order. It is
    ''' applied after Translation when going to 2D, and its negation is applied before undoing
    ''' Translation when coming back.
    ''' </summary>
    Public Rotation As Quaternion
    ''' <summary>
    ''' Holds the negated start point of the chosen edge. For example, an edge starting at (10, 5,
    ''' 3) feet gives (-10, -5, -3), so that start point lands on the 2D origin.
    ''' </summary>
    Public Translation As Vector3
    ''' <summary>
    ''' The unit plane normal. The 2D methods compare each arc's normal with it to decide whether
    ''' the arc's endpoints must be swapped.
    ''' </summary>
    Public AxisZ As Vector3
    ''' <summary>
    ''' 创建三维变换
    ''' </summary>
    ''' <param name="face"></param>
    ''' <returns></returns>
    Public Shared Function CreateTransform3D(ByVal face As Face) As Transform3DTo2D
        ' Returns Nothing for a null face, for a face with no edges, or when every edge is too
        ' short or closed. Callers such as Transform3DTo2DGraphy1 check for that result.
        If face Is Nothing Then Return Nothing
        Dim faceCurveArr As CurveArray = GetFaceEdgesToCurveArray(face)
        If faceCurveArr Is Nothing OrElse faceCurveArr.Size = 0 Then Return Nothing
        ' BasisZ remains the normal for face types other than planar or cylindrical. It also
        ' remains for a cylindrical mesh with fewer than three vertices.
        Dim Normal3 As XYZ = XYZ.BasisZ

        If TypeOf face Is PlanarFace Then
            ' A planar face has one normal everywhere, so sampling at the middle of the UV range
            ' is enough.
            Normal3 = CType(face, PlanarFace).ComputeNormal(New UV(0.5, 0.5))
        ElseIf TypeOf face Is CylindricalFace Then
            ' The normal is the cross product of two vectors taken from the first three mesh
            ' vertices. For example, v0=(0,0,0), v1=(1,0,0) and v2=(1,1,0) give pt1=(1,0,0) and
            ' pt2=(0,-1,0), whose cross product is (0,0,-1).
            Dim faceMesh As Mesh = CType(face, CylindricalFace).Triangulate()
            Dim faceVertList As List(Of XYZ) = CType(faceMesh.Vertices, List(Of XYZ))
            If faceVertList.Count >= 3 Then
                Dim pt1 As XYZ = faceVertList(1) - faceVertList(0)
                Dim pt2 As XYZ = faceVertList(1) - faceVertList(2)
                Normal3 = pt1.CrossProduct(pt2)
            End If
        End If
        Dim selEdge3 As Curve = Nothing
        '设置基本单位，选择房间第一条边为旋转
        For Each edgeCurve As Curve In faceCurveArr
            If edgeCurve.Length < ComponentLib.GeometryMath.Precision2 Then Continue For
            If Math.Abs(edgeCurve.GetEndPoint(0).X - edgeCurve.GetEndPoint(1).X) < Precision _
                AndAlso Math.Abs(edgeCurve.GetEndPoint(0).Y - edgeCurve.GetEndPoint(1).Y) < Precision _
                AndAlso Math.Abs(edgeCurve.GetEndPoint(0).Z - edgeCurve.GetEndPoint(1).Z) < Precision Then
                Continue For
            Else
                selEdge3 = edgeCurve
                Exit For
            End If
        Next
        ' Without a usable edge there is no in-plane direction, so no frame is built.
        If selEdge3 Is Nothing Then Return Nothing
        Dim selEdge3Start As XYZ = selEdge3.GetEndPoint(0)
        Dim selEdge3End As XYZ = selEdge3.GetEndPoint(1)
        ' The frame axes are Z = the unit normal, Y = the unit direction of the chosen edge from
        ' start to end, and X = Z × Y. With normal (0,0,1) and an edge along (1,0,0), X comes out
        ' as (0,1,0).
        Dim selAxisZ3 As New Vector3(Normal3)
        selAxisZ3 = selAxisZ3.Normalize()
        Dim selAxisY3 As New Vector3(selEdge3End - selEdge3Start)
        selAxisY3 = selAxisY3.Normalize()
        Dim selAxisX3 As Vector3 = selAxisZ3.Cross(selAxisY3)
        selAxisX3 = selAxisX3.Normalize()
        Dim transf3D As New Transform3DTo2D
        With transf3D
            ' Argument order is edge direction, cross axis, normal. Changing it changes how every
            ' 3D point lands in 2D, and ConstructXYZByPoint would then no longer return the
            ' original points.
            .Rotation = New Quaternion(selAxisY3, selAxisX3, selAxisZ3)
            ' Negating the start point means that adding Translation in ConstructPointByXYZ puts
            ' the edge start at (0,0). Subtracting it in ConstructXYZByPoint adds the start back.
            .Translation = New Vector3(-selEdge3Start)
            .AxisZ = selAxisZ3
        End With
        Return transf3D
    End Function
    ''' <summary>
    ''' 创建三维变换
    ''' </summary>
    ''' <param name="curveArr"></param>
    ''' <returns></returns>
    Public Shared Function CreateTransform3D(ByVal curveArr As CurveArray) As Transform3DTo2D
        ' Empty or null input gives Nothing. Unlike the face overload, the plane normal here is
        ' inferred from the curves themselves.
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then Return Nothing
        Dim workCurve As Curve = curveArr(0)
        Dim startPt As XYZ = workCurve.GetEndPoint(0)
        Dim endPt As XYZ = workCurve.GetEndPoint(1)
        Dim planNormal As XYZ = Nothing
        ' An arc in first place supplies its own normal directly.
        If TypeOf workCurve Is Arc Then
            planNormal = CType(workCurve, Arc).Normal
        Else
            ' Works with the chord between the endpoints, so any non-arc curve is treated as the
            ' straight segment it spans.
            Dim workLine As Line = Line.CreateBound(startPt, endPt)
            ' This is the fallback normal, a horizontal vector perpendicular to the first chord,
            ' as for a vertical wall plane. For a chord along (1,0,0) it is (0,-1,0). It stays
            ' when every later curve is collinear with the first.
            planNormal = workLine.Direction.CrossProduct(XYZ.BasisZ)
            If curveArr.Size >= 2 Then
                ' Scans later curves in order. The first arc supplies its normal. Failing that,
                ' the first chord that is neither parallel (angle within Precision of 0) nor
                ' antiparallel (within Precision of π) gives the cross product with the first
                ' chord. Chords (1,0,0) then (0,1,0) give (0,0,1).
                For i As Integer = 1 To curveArr.Size - 1
                    Dim crv As Curve = curveArr(i)
                    If TypeOf crv Is Arc Then
                        planNormal = CType(crv, Arc).Normal : Exit For
                    End If
                    Dim crvStartPt As XYZ = crv.GetEndPoint(0)
                    Dim crvEndPt As XYZ = crv.GetEndPoint(1)
                    Dim crvLine As Line = Line.CreateBound(crvStartPt, crvEndPt)
                    If Not Math.Abs(workLine.Direction.AngleTo(crvLine.Direction) - Math.PI) < Precision _
                        AndAlso Not Math.Abs(workLine.Direction.AngleTo(crvLine.Direction)) < Precision Then
                        planNormal = workLine.Direction.CrossProduct(crvLine.Direction) : Exit For
                    End If
                Next
            End If
        End If
        ' Picks the edge and builds the frame exactly as the face overload does, but uses the
        ' inferred normal.
        Dim selEdge3 As Curve = Nothing
        '设置基本单位，选择房间第一条边为旋转
        For Each edgeCurve As Curve In curveArr
            If edgeCurve.Length < ComponentLib.GeometryMath.Precision2 Then Continue For
            If Math.Abs(edgeCurve.GetEndPoint(0).X - edgeCurve.GetEndPoint(1).X) < Precision _
                AndAlso Math.Abs(edgeCurve.GetEndPoint(0).Y - edgeCurve.GetEndPoint(1).Y) < Precision _
                AndAlso Math.Abs(edgeCurve.GetEndPoint(0).Z - edgeCurve.GetEndPoint(1).Z) < Precision Then
                Continue For
            Else
                selEdge3 = edgeCurve
                Exit For
            End If
        Next
        If selEdge3 Is Nothing Then Return Nothing
        Dim selEdge3Start As XYZ = selEdge3.GetEndPoint(0)
        Dim selEdge3End As XYZ = selEdge3.GetEndPoint(1)
        Dim selAxisZ3 As New Vector3(planNormal)
        selAxisZ3 = selAxisZ3.Normalize()
        Dim selAxisY3 As New Vector3(selEdge3End - selEdge3Start)
        selAxisY3 = selAxisY3.Normalize()
        Dim selAxisX3 As Vector3 = selAxisZ3.Cross(selAxisY3)
        selAxisX3 = selAxisX3.Normalize()
        Dim transf3D As New Transform3DTo2D
        With transf3D
            .Rotation = New Quaternion(selAxisY3, selAxisX3, selAxisZ3)
            .Translation = New Vector3(-selEdge3Start)
            .AxisZ = selAxisZ3
        End With
        Return transf3D
    End Function

    ''' <summary>
    ''' 创建三维变换
    ''' </summary>
    ''' <param name="curveArr"></param>
    ''' <returns></returns>
    Public Shared Function CreateTransform3D(ByVal curveArr As List(Of Curve)) As Transform3DTo2D
        ' Same normal inference, edge choice and frame as the CurveArray overload, reading a List
        ' instead.
        If curveArr Is Nothing OrElse curveArr.Count = 0 Then Return Nothing
        Dim workCurve As Curve = curveArr(0)
        Dim startPt As XYZ = workCurve.GetEndPoint(0)
        Dim endPt As XYZ = workCurve.GetEndPoint(1)
        Dim planNormal As XYZ = Nothing
        If TypeOf workCurve Is Arc Then
            planNormal = CType(workCurve, Arc).Normal
        Else
            Dim workLine As Line = Line.CreateBound(startPt, endPt)
            planNormal = workLine.Direction.CrossProduct(XYZ.BasisZ)
            ' Scans later curves exactly as the CurveArray overload does: the first arc's normal
            ' wins, otherwise the first non-parallel chord gives a cross product.
            If curveArr.Count >= 2 Then
                For i As Integer = 1 To curveArr.Count - 1
                    Dim crv As Curve = curveArr(i)
                    If TypeOf crv Is Arc Then
                        planNormal = CType(crv, Arc).Normal : Exit For
                    End If
                    Dim crvStartPt As XYZ = crv.GetEndPoint(0)
                    Dim crvEndPt As XYZ = crv.GetEndPoint(1)
                    Dim crvLine As Line = Line.CreateBound(crvStartPt, crvEndPt)
                    If Not Math.Abs(workLine.Direction.AngleTo(crvLine.Direction) - Math.PI) < Precision _
                        AndAlso Not Math.Abs(workLine.Direction.AngleTo(crvLine.Direction)) < Precision Then
                        planNormal = workLine.Direction.CrossProduct(crvLine.Direction) : Exit For
                    End If
                Next
            End If
        End If
        ' Skips curves that are too short or whose two endpoints coincide; the first remaining
        ' curve sets the in-plane direction.
        Dim selEdge3 As Curve = Nothing
        '设置基本单位，选择房间第一条边为旋转
        For Each edgeCurve As Curve In curveArr
            If edgeCurve.Length < ComponentLib.GeometryMath.Precision2 Then Continue For
            If Math.Abs(edgeCurve.GetEndPoint(0).X - edgeCurve.GetEndPoint(1).X) < Precision _
                AndAlso Math.Abs(edgeCurve.GetEndPoint(0).Y - edgeCurve.GetEndPoint(1).Y) < Precision _
                AndAlso Math.Abs(edgeCurve.GetEndPoint(0).Z - edgeCurve.GetEndPoint(1).Z) < Precision Then
                Continue For
            Else
                selEdge3 = edgeCurve
                Exit For
            End If
        Next
        If selEdge3 Is Nothing Then Return Nothing
        Dim selEdge3Start As XYZ = selEdge3.GetEndPoint(0)
        Dim selEdge3End As XYZ = selEdge3.GetEndPoint(1)
        ' Z is the inferred normal, Y is the chosen edge direction, and X is their cross product,
        ' all normalised before building the rotation.
        Dim selAxisZ3 As New Vector3(planNormal)
        selAxisZ3 = selAxisZ3.Normalize()
        Dim selAxisY3 As New Vector3(selEdge3End - selEdge3Start)
        selAxisY3 = selAxisY3.Normalize()
        Dim selAxisX3 As Vector3 = selAxisZ3.Cross(selAxisY3)
        selAxisX3 = selAxisX3.Normalize()
        Dim transf3D As New Transform3DTo2D
        With transf3D
            .Rotation = New Quaternion(selAxisY3, selAxisX3, selAxisZ3)
            .Translation = New Vector3(-selEdge3Start)
            .AxisZ = selAxisZ3
        End With
        Return transf3D
    End Function

    ''' <summary>
    ''' 构造点将revit的模型转换到chvac的模型
    ''' </summary>
    ''' <param name="sourcePt"></param>
    ''' <returns></returns>
    Function ConstructPointByXYZ(ByVal sourcePt As XYZ) As PointDouble
        ' Order matters: translate first, then rotate, so rotation happens about the chosen edge's
        ' start point. Z is dropped, so off-plane points are projected onto the plane.
        Dim PtVect As New Vector3(sourcePt)
        PtVect += Me.Translation
        PtVect *= Me.Rotation
        '转换成毫米单位
        Return New PointDouble(PtVect.X * 304.8, PtVect.Y * 304.8)
    End Function

    ''' <summary>
    ''' 将revit的面转化为三维变换，返回图形是毫米
    ''' </summary>
    ''' <param name="face"></param>
    ''' <returns></returns>
    Function Transform3DTo2DGraphy(ByVal face As Face) As GraphicsBlock
        ' Takes the face's edges as one CurveArray and turns them into one block, or Nothing.
        ' Unlike the loop overloads, it does not run the closed-area search for a lone line or a
        ' lone arc.
        If face Is Nothing Then Return Nothing
        ' The list only ever holds this one entry, and only index 0 is read.
        Dim listCurveArr As New List(Of CurveArray)
        listCurveArr.Add(GetFaceEdgesToCurveArray(face))
        Dim graphyObj As GraphicsBlock = Nothing
        Dim curveArr As CurveArray = listCurveArr(0)
        If curveArr Is Nothing Then Return graphyObj
        Dim workCurve As Curve
        Dim plineArr() As PolyLineBlock = Nothing
        Dim arcArr() As ArcBlock = Nothing
        '遍历曲线，如果是圆弧，则进行直接输出
        '如果是直线，则保存起来，用于构建多段线
        For n = 0 To curveArr.Size - 1
            workCurve = curveArr(n)
            If workCurve Is Nothing Then Continue For
            ' Arcs keep their true geometry. The radius is scaled from feet to millimetres, and
            ' the centre and endpoints are mapped into the frame.
            If TypeOf workCurve Is Arc Then
                Dim workArc As Arc = CType(workCurve, Arc)
                Dim arcCent As XYZ = workArc.Center
                Dim arcRadius As Double = workArc.Radius * 304.8
                Dim centPt As PointDouble = ConstructPointByXYZ(arcCent)
                Dim vectNormal As New Vector3(workArc.Normal)
                Dim arcStartPt As XYZ
                Dim arcEndpt As XYZ
                ' Revit arcs run counterclockwise about their own normal. When that normal does
                ' not point along AxisZ (dot product of zero or less), the endpoints are swapped
                ' so start-to-end keeps a consistent turning direction in 2D.
                If Me.AxisZ.Dot(vectNormal) > 0 Then
                    arcStartPt = workCurve.GetEndPoint(0)
                    arcEndpt = workCurve.GetEndPoint(1)
                Else
                    arcStartPt = workCurve.GetEndPoint(1)
                    arcEndpt = workCurve.GetEndPoint(0)
                End If
                Dim startPt As PointDouble = ConstructPointByXYZ(arcStartPt)
                Dim endPt As PointDouble = ConstructPointByXYZ(arcEndpt)
                ' The start and end angles come from GetLineAngle of each mapped endpoint about
                ' the mapped centre. The arc block is built from these angles rather than from the
                ' endpoints.
                Dim arcStartAngle As Double = GetLineAngle(startPt, centPt)
                Dim arcEndAngle As Double = GetLineAngle(endPt, centPt)
                ' Grows the array by one slot per arc. At length 2, ReDim Preserve to 2 gives
                ' length 3, and the new block is written at index 2.
                If arcArr Is Nothing Then
                    ReDim arcArr(0)
                Else
                    ReDim Preserve arcArr(arcArr.Length)
                End If
                arcArr(arcArr.Length - 1) = ConstructGraphy1(centPt, arcRadius, arcStartAngle, arcEndAngle)
            ElseIf TypeOf workCurve Is Line Then
                Dim startPt As PointDouble = ConstructPointByXYZ(workCurve.GetEndPoint(0))
                Dim endPt As PointDouble = ConstructPointByXYZ(workCurve.GetEndPoint(1))
                ' When IsPtDblNothing reports a mapped endpoint, (0.01, 0.01) is used instead, so
                ' that a segment is still created.
                If IsPtDblNothing(startPt) Then startPt = New PointDouble(0.01, 0.01)
                If IsPtDblNothing(endPt) Then endPt = New PointDouble(0.01, 0.01)
                If plineArr Is Nothing Then
                    ReDim plineArr(0)
                Else
                    ReDim Preserve plineArr(plineArr.Length)
                End If
                plineArr(plineArr.Length - 1) = ConstructGraphy(startPt, endPt)
            End If
        Next

        Try
            ' Decision table: with no lines and exactly one arc, that arc is returned. With
            ' exactly one line and no arcs, that polyline is returned. Every other mix, including
            ' no lines with zero or several arcs, goes to ConstructAreaGraphy.
            If plineArr Is Nothing Then
                If Not (arcArr IsNot Nothing AndAlso arcArr.Length = 1) Then
                    GoTo NextStep
                End If
                Return arcArr(0)
            End If

            If plineArr.Length = 1 AndAlso arcArr Is Nothing Then
                Return plineArr(0)
            End If

NextStep:
            ' Any exception from building the area leaves graphyObj as Nothing, and Nothing is
            ' returned.
            graphyObj = ConstructAreaGraphy(plineArr, arcArr)
        Catch ex As Exception

        End Try

        Return graphyObj
    End Function

    ''' <summary>
    ''' 将多组revit曲线转化为二维图形，返回图形是毫米
    ''' </summary>
    ''' <param name="listCurveArr"></param>
    ''' <returns></returns>
    Function Transform3DTo2DGraphy(ByVal listCurveArr As List(Of CurveArray)) As List(Of GraphicsBlock)
        ' Each CurveArray is handled on its own and gives at most one block. Loops that are null,
        ' that do not close, that throw, or that are too small are skipped. The result is an empty
        ' list rather than Nothing when none qualify.
        If listCurveArr Is Nothing Then Return Nothing
        Dim blockList As New List(Of GraphicsBlock)
        For m = 0 To listCurveArr.Count - 1
            Dim curveArr As CurveArray = listCurveArr(m)
            If curveArr Is Nothing Then Continue For
            Dim workCurve As Curve
            Dim plineArr() As PolyLineBlock = Nothing
            Dim arcArr() As ArcBlock = Nothing
            '遍历曲线，如果是圆弧，则进行直接输出
            '如果是直线，则保存起来，用于构建多段线
            For n = 0 To curveArr.Size - 1
                workCurve = curveArr(n)
                If workCurve Is Nothing Then Continue For
                If TypeOf workCurve Is Arc Then
                    Dim workArc As Arc = CType(workCurve, Arc)
                    Dim arcCent As XYZ = workArc.Center
                    Dim arcRadius As Double = workArc.Radius * 304.8
                    Dim centPt As PointDouble = ConstructPointByXYZ(arcCent)
                    Dim vectNormal As New Vector3(workArc.Normal)
                    Dim arcStartPt As XYZ
                    Dim arcEndPt As XYZ
                    ' Swaps the endpoints when the arc's normal does not face along AxisZ, so that
                    ' arcs keep the same 2D turning direction.
                    If Me.AxisZ.Dot(vectNormal) > 0 Then
                        arcStartPt = workCurve.GetEndPoint(0)
                        arcEndPt = workCurve.GetEndPoint(1)
                    Else
                        arcStartPt = workCurve.GetEndPoint(1)
                        arcEndPt = workCurve.GetEndPoint(0)
                    End If
                    Dim startPt As PointDouble = ConstructPointByXYZ(arcStartPt)
                    Dim endPt As PointDouble = ConstructPointByXYZ(arcEndPt)
                    Dim arcStartAngle As Double = GetLineAngle(startPt, centPt)
                    Dim arcEndAngle As Double = GetLineAngle(endPt, centPt)
                    ' Appends one arc block, growing the array by one slot with ReDim Preserve.
                    If arcArr Is Nothing Then
                        ReDim arcArr(0)
                    Else
                        ReDim Preserve arcArr(arcArr.Length)
                    End If
                    arcArr(arcArr.Length - 1) = ConstructGraphy1(centPt, arcRadius, arcStartAngle, arcEndAngle)
                Else
                    Dim startPt As PointDouble = ConstructPointByXYZ(workCurve.GetEndPoint(0))
                    Dim endPt As PointDouble = ConstructPointByXYZ(workCurve.GetEndPoint(1))
                    ' When IsPtDblNothing flags a mapped endpoint, (0.01, 0.01) stands in so that
                    ' the segment can still be built.
                    If IsPtDblNothing(startPt) Then startPt = New PointDouble(0.01, 0.01)
                    If IsPtDblNothing(endPt) Then endPt = New PointDouble(0.01, 0.01)
                    If plineArr Is Nothing Then
                        ReDim plineArr(0)
                    Else
                        ReDim Preserve plineArr(plineArr.Length)
                    End If
                    plineArr(plineArr.Length - 1) = ConstructGraphy(startPt, endPt)
                End If
            Next

            Try
                ' Both arrays go into one GraphicsBlockDataClass; a null array passed to DrawObj
                ' is one of the cases the surrounding Try covers. DelSameObj runs before SetData
                ' reads Tkeylist and BlockInfoDic, so CloseClassNew works on the data as left by
                ' that call.
                Dim graphyData As New GraphicsBlockDataClass
                graphyData.DrawObj(plineArr)
                graphyData.DrawObj(arcArr)
                Dim closeClass As New CloseClassNew
                Dim listCollection() As Collection = Nothing
                Dim bdLine() As Collection = Nothing
                graphyData.DelSameObj()
                closeClass.SetData(graphyData.Tkeylist, graphyData.BlockInfoDic)
                ' GetMaxCloseArea fills listCollection. Only its first collection is merged by
                ' UnionPsToUnion, and bdLine is not read afterwards.
                closeClass.GetMaxCloseArea(listCollection, bdLine)
                If listCollection Is Nothing Then Continue For
                Dim unionGraphyObj As UnionBlock = Nothing
                closeClass.UnionPsToUnion(listCollection(0), unionGraphyObj)
                ' The result is kept only when CalcArea is at least 10. For example, 9.9 is
                ' dropped and 10 is kept.
                If unionGraphyObj IsNot Nothing AndAlso unionGraphyObj.CalcArea >= 10 Then
                    blockList.Add(unionGraphyObj)
                End If
            Catch ex As Exception

            End Try
        Next

        Return blockList
    End Function

    ''' <summary>
    ''' 将revit的面转化为三维变换，返回图形是毫米
    ''' </summary>
    ''' <param name="faces"></param>
    ''' <returns></returns>
    Function Transform3DTo2DGraphy(ByVal faces As List(Of Face)) As List(Of GraphicsBlock)
        ' Flattens every edge loop of every face into one list, so face boundaries are lost. A
        ' face with an outer loop and a hole yields separate blocks. All faces use this instance's
        ' single frame, so faces on other planes are projected with Z dropped.
        If faces Is Nothing Then Return Nothing
        Dim listEdgeArr As New List(Of EdgeArray)
        For Each faceItem As Face In faces
            For Each edgeArr As EdgeArray In faceItem.EdgeLoops
                listEdgeArr.Add(edgeArr)
            Next
        Next
        Dim allBlocks As New List(Of GraphicsBlock)
        For m = 0 To listEdgeArr.Count - 1
            Dim edgeArr As EdgeArray = listEdgeArr(m)
            If edgeArr Is Nothing Then Continue For
            Dim workCurve As Curve
            Dim plineArr() As PolyLineBlock = Nothing
            Dim arcArr() As ArcBlock = Nothing
            '遍历曲线，如果是圆弧，则进行直接输出
            '如果是直线，则保存起来，用于构建多段线
            For n = 0 To edgeArr.Size - 1
                ' AsCurve gives each edge's curve. Arcs keep their geometry, and every other curve
                ' becomes the segment between its endpoints.
                workCurve = edgeArr(n).AsCurve
                If workCurve Is Nothing Then Continue For
                If TypeOf workCurve Is Arc Then
                    Dim workArc As Arc = CType(workCurve, Arc)
                    Dim arcCent As XYZ = workArc.Center
                    Dim arcRadius As Double = workArc.Radius * 304.8
                    Dim centPt As PointDouble = ConstructPointByXYZ(arcCent)
                    Dim vectNormal As New Vector3(workArc.Normal)
                    Dim arcStartPt As XYZ
                    Dim arcEndPt As XYZ
                    ' Uses the same endpoint swap as the other overloads, based on the sign of the
                    ' dot product between AxisZ and the arc's normal.
                    If Me.AxisZ.Dot(vectNormal) > 0 Then
                        arcStartPt = workCurve.GetEndPoint(0)
                        arcEndPt = workCurve.GetEndPoint(1)
                    Else
                        arcStartPt = workCurve.GetEndPoint(1)
                        arcEndPt = workCurve.GetEndPoint(0)
                    End If
                    Dim startPt As PointDouble = ConstructPointByXYZ(arcStartPt)
                    Dim endPt As PointDouble = ConstructPointByXYZ(arcEndPt)
                    Dim arcStartAngle As Double = GetLineAngle(startPt, centPt)
                    Dim arcEndAngle As Double = GetLineAngle(endPt, centPt)
                    If arcArr Is Nothing Then
                        ReDim arcArr(0)
                    Else
                        ReDim Preserve arcArr(arcArr.Length)
                    End If
                    arcArr(arcArr.Length - 1) = ConstructGraphy1(centPt, arcRadius, arcStartAngle, arcEndAngle)
                Else
                    ' Non-arc edges become straight segments between their mapped endpoints. A
                    ' flagged endpoint is replaced by (0.01, 0.01).
                    Dim startPt As PointDouble = ConstructPointByXYZ(workCurve.GetEndPoint(0))
                    Dim endPt As PointDouble = ConstructPointByXYZ(workCurve.GetEndPoint(1))
                    If IsPtDblNothing(startPt) Then startPt = New PointDouble(0.01, 0.01)
                    If IsPtDblNothing(endPt) Then endPt = New PointDouble(0.01, 0.01)
                    If plineArr Is Nothing Then
                        ReDim plineArr(0)
                    Else
                        ReDim Preserve plineArr(plineArr.Length)
                    End If
                    plineArr(plineArr.Length - 1) = ConstructGraphy(startPt, endPt)
                End If
            Next

            Try
                ' Uses the same closed-area pipeline as the list overload. A loop is skipped
                ' silently when it throws, when no closed area is found, or when the merged area
                ' is under 10.
                Dim graphyData As New GraphicsBlockDataClass
                graphyData.DrawObj(plineArr)
                graphyData.DrawObj(arcArr)
                Dim closeClass As New CloseClassNew
                Dim listCollection() As Collection = Nothing
                Dim bdLine() As Collection = Nothing
                graphyData.DelSameObj()
                closeClass.SetData(graphyData.Tkeylist, graphyData.BlockInfoDic)
                closeClass.GetMaxCloseArea(listCollection, bdLine)
                If listCollection Is Nothing Then Continue For
                Dim unionGraphyObj As UnionBlock = Nothing
                closeClass.UnionPsToUnion(listCollection(0), unionGraphyObj)
                If unionGraphyObj IsNot Nothing AndAlso unionGraphyObj.CalcArea >= 10 Then
                    allBlocks.Add(unionGraphyObj)
                End If
            Catch ex As Exception

            End Try
        Next

        Return allBlocks
    End Function


    ''' <summary>
    ''' A single loop gives one UnionBlock or Nothing. Nothing is returned for null input, an open
    ''' or failed closure, an area under 10, or any exception.
    ''' </summary>
    Function Transform3DTo2DGraphy(ByVal curveArr As CurveArray) As GraphicsBlock
        If curveArr Is Nothing Then Return Nothing
        Dim workCurve As Curve
        Dim plineArr() As PolyLineBlock = Nothing
        Dim arcArr() As ArcBlock = Nothing
        '遍历曲线，如果是圆弧，则进行直接输出
        '如果是直线，则保存起来，用于构建多段线
        For n = 0 To curveArr.Size - 1
            workCurve = curveArr(n)
            If workCurve Is Nothing Then Continue For
            If TypeOf workCurve Is Arc Then
                Dim workArc As Arc = CType(workCurve, Arc)
                Dim arcCent As XYZ = workArc.Center
                Dim arcRadius As Double = workArc.Radius * 304.8
                Dim centPt As PointDouble = ConstructPointByXYZ(arcCent)
                Dim arcNormalVect As New Vector3(workArc.Normal)
                Dim arcStartPt As XYZ
                Dim arcEndPt As XYZ
                ' The endpoints are swapped when the arc's normal does not point along AxisZ,
                ' which keeps arc orientation consistent in 2D.
                If Me.AxisZ.Dot(arcNormalVect) > 0 Then
                    arcStartPt = workCurve.GetEndPoint(0)
                    arcEndPt = workCurve.GetEndPoint(1)
                Else
                    arcStartPt = workCurve.GetEndPoint(1)
                    arcEndPt = workCurve.GetEndPoint(0)
                End If
                Dim startPt As PointDouble = ConstructPointByXYZ(arcStartPt)
                Dim endPt As PointDouble = ConstructPointByXYZ(arcEndPt)
                Dim arcStartAngle As Double = GetLineAngle(startPt, centPt)
                Dim arcEndAngle As Double = GetLineAngle(endPt, centPt)
                If arcArr Is Nothing Then
                    ReDim arcArr(0)
                Else
                    ReDim Preserve arcArr(arcArr.Length)
                End If
                arcArr(arcArr.Length - 1) = ConstructGraphy1(centPt, arcRadius, arcStartAngle, arcEndAngle)
            Else
                Dim startPt As PointDouble = ConstructPointByXYZ(workCurve.GetEndPoint(0))
                Dim endPt As PointDouble = ConstructPointByXYZ(workCurve.GetEndPoint(1))
                If IsPtDblNothing(startPt) Then startPt = New PointDouble(0.01, 0.01)
                If IsPtDblNothing(endPt) Then endPt = New PointDouble(0.01, 0.01)
                If plineArr Is Nothing Then
                    ReDim plineArr(0)
                Else
                    ReDim Preserve plineArr(plineArr.Length)
                End If
                plineArr(plineArr.Length - 1) = ConstructGraphy(startPt, endPt)
            End If
        Next

        ' Closes the collected pieces through GraphicsBlockDataClass and CloseClassNew, then keeps
        ' the first closed collection as a UnionBlock.
        Try
            Dim graphyData As New GraphicsBlockDataClass
            graphyData.DrawObj(plineArr)
            graphyData.DrawObj(arcArr)
            Dim closeClass As New CloseClassNew
            Dim listCollection() As Collection = Nothing
            Dim bdLine() As Collection = Nothing
            graphyData.DelSameObj()
            closeClass.SetData(graphyData.Tkeylist, graphyData.BlockInfoDic)
            closeClass.GetMaxCloseArea(listCollection, bdLine)
            If listCollection Is Nothing Then Return Nothing
            Dim unionGraphyObj As UnionBlock = Nothing
            closeClass.UnionPsToUnion(listCollection(0), unionGraphyObj)
            If unionGraphyObj Is Nothing OrElse unionGraphyObj.CalcArea < 10 Then Return Nothing
            Return unionGraphyObj
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Behaves like the CurveArray overload for a List(Of Curve). Null entries in the list are
    ''' skipped.
    ''' </summary>
    Function Transform3DTo2DGraphy(ByVal curveArr As List(Of Curve)) As GraphicsBlock
        If curveArr Is Nothing Then Return Nothing
        Dim workCurve As Curve
        Dim plineArr() As PolyLineBlock = Nothing
        Dim arcArr() As ArcBlock = Nothing
        '遍历曲线，如果是圆弧，则进行直接输出
        '如果是直线，则保存起来，用于构建多段线
        For n = 0 To curveArr.Count - 1
            workCurve = curveArr(n)
            If workCurve Is Nothing Then Continue For
            If TypeOf workCurve Is Arc Then
                Dim workArc As Arc = CType(workCurve, Arc)
                Dim arcCent As XYZ = workArc.Center
                Dim arcRadius As Double = workArc.Radius * 304.8
                Dim centPt As PointDouble = ConstructPointByXYZ(arcCent)
                Dim arcNormalVect As New Vector3(workArc.Normal)
                Dim arcStartPt As XYZ
                Dim arcEndPt As XYZ
                ' Keeps or swaps the endpoints according to the sign of AxisZ · arc normal, as in
                ' the other overloads.
                If Me.AxisZ.Dot(arcNormalVect) > 0 Then
                    arcStartPt = workCurve.GetEndPoint(0)
                    arcEndPt = workCurve.GetEndPoint(1)
                Else
                    arcStartPt = workCurve.GetEndPoint(1)
                    arcEndPt = workCurve.GetEndPoint(0)
                End If
                Dim startPt As PointDouble = ConstructPointByXYZ(arcStartPt)
                Dim endPt As PointDouble = ConstructPointByXYZ(arcEndPt)
                Dim arcStartAngle As Double = GetLineAngle(startPt, centPt)
                Dim arcEndAngle As Double = GetLineAngle(endPt, centPt)
                If arcArr Is Nothing Then
                    ReDim arcArr(0)
                Else
                    ReDim Preserve arcArr(arcArr.Length)
                End If
                arcArr(arcArr.Length - 1) = ConstructGraphy1(centPt, arcRadius, arcStartAngle, arcEndAngle)
            Else
                Dim startPt As PointDouble = ConstructPointByXYZ(workCurve.GetEndPoint(0))
                Dim endPt As PointDouble = ConstructPointByXYZ(workCurve.GetEndPoint(1))
                If IsPtDblNothing(startPt) Then startPt = New PointDouble(0.01, 0.01)
                If IsPtDblNothing(endPt) Then endPt = New PointDouble(0.01, 0.01)
                If plineArr Is Nothing Then
                    ReDim plineArr(0)
                Else
                    ReDim Preserve plineArr(plineArr.Length)
                End If
                plineArr(plineArr.Length - 1) = ConstructGraphy(startPt, endPt)
            End If
        Next
        ' Any failure in the closing pipeline is turned into a Nothing result rather than passed
        ' to the caller.
        Try
            Dim graphyData As New GraphicsBlockDataClass
            graphyData.DrawObj(plineArr)
            graphyData.DrawObj(arcArr)
            Dim closeClass As New CloseClassNew
            Dim listCollection() As Collection = Nothing
            Dim bdLine() As Collection = Nothing
            graphyData.DelSameObj()
            closeClass.SetData(graphyData.Tkeylist, graphyData.BlockInfoDic)
            closeClass.GetMaxCloseArea(listCollection, bdLine)

            If listCollection Is Nothing Then Return Nothing
            Dim unionGraphyObj As UnionBlock = Nothing
            closeClass.UnionPsToUnion(listCollection(0), unionGraphyObj)
            If unionGraphyObj Is Nothing OrElse unionGraphyObj.CalcArea < 10 Then Return Nothing
            Return unionGraphyObj
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    '将边缘线转换成曲面
    Function Transform3DTo2DGraphy(ByVal edgeArr As EdgeArray) As GraphicsBlock
        ' Behaves like the CurveArray overload, reading each Edge through AsCurve.
        If edgeArr Is Nothing Then Return Nothing
        Dim workCurve As Curve
        Dim plineArr() As PolyLineBlock = Nothing
        Dim arcArr() As ArcBlock = Nothing
        '遍历曲线，如果是圆弧，则进行直接输出
        '如果是直线，则保存起来，用于构建多段线
        For n = 0 To edgeArr.Size - 1

            workCurve = edgeArr(n).AsCurve
            If workCurve Is Nothing Then Continue For
            If TypeOf workCurve Is Arc Then
                Dim workArc As Arc = CType(workCurve, Arc)
                Dim arcCent As XYZ = workArc.Center
                Dim arcRadius As Double = workArc.Radius * 304.8
                Dim centPt As PointDouble = ConstructPointByXYZ(arcCent)
                Dim arcNormalVect As New Vector3(workArc.Normal)
                Dim arcStartPt As XYZ
                Dim arcEndPt As XYZ
                ' Arcs whose normal opposes AxisZ, or is perpendicular to it, have their start and
                ' end exchanged before the angles are measured.
                If Me.AxisZ.Dot(arcNormalVect) > 0 Then
                    arcStartPt = workCurve.GetEndPoint(0)
                    arcEndPt = workCurve.GetEndPoint(1)
                Else
                    arcStartPt = workCurve.GetEndPoint(1)
                    arcEndPt = workCurve.GetEndPoint(0)
                End If
                Dim startPt As PointDouble = ConstructPointByXYZ(arcStartPt)
                Dim endPt As PointDouble = ConstructPointByXYZ(arcEndPt)
                Dim arcStartAngle As Double = GetLineAngle(startPt, centPt)
                Dim arcEndAngle As Double = GetLineAngle(endPt, centPt)
                If arcArr Is Nothing Then
                    ReDim arcArr(0)
                Else
                    ReDim Preserve arcArr(arcArr.Length)
                End If
                arcArr(arcArr.Length - 1) = ConstructGraphy1(centPt, arcRadius, arcStartAngle, arcEndAngle)
            Else
                Dim startPt As PointDouble = ConstructPointByXYZ(workCurve.GetEndPoint(0))
                Dim endPt As PointDouble = ConstructPointByXYZ(workCurve.GetEndPoint(1))
                If IsPtDblNothing(startPt) Then startPt = New PointDouble(0.01, 0.01)
                If IsPtDblNothing(endPt) Then endPt = New PointDouble(0.01, 0.01)
                If plineArr Is Nothing Then
                    ReDim plineArr(0)
                Else
                    ReDim Preserve plineArr(plineArr.Length)
                End If
                plineArr(plineArr.Length - 1) = ConstructGraphy(startPt, endPt)
            End If
        Next
        ' The closed area must reach a CalcArea of at least 10, or Nothing is returned.
        Try
            Dim graphyData As New GraphicsBlockDataClass
            graphyData.DrawObj(plineArr)
            graphyData.DrawObj(arcArr)
            Dim closeClass As New CloseClassNew
            Dim listCollection() As Collection = Nothing
            Dim bdLine() As Collection = Nothing
            graphyData.DelSameObj()
            closeClass.SetData(graphyData.Tkeylist, graphyData.BlockInfoDic)
            closeClass.GetMaxCloseArea(listCollection, bdLine)
            If listCollection Is Nothing Then Return Nothing
            Dim unionGraphyObj As UnionBlock = Nothing
            closeClass.UnionPsToUnion(listCollection(0), unionGraphyObj)
            If unionGraphyObj Is Nothing OrElse unionGraphyObj.CalcArea < 10 Then Return Nothing
            Return unionGraphyObj
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Null or empty input gives Nothing here, whereas the List(Of CurveArray) overload returns an
    ''' empty list for empty input. The loops are copied into a list and then processed one by one.
    ''' </summary>
    Function Transform3DTo2DGraphy(ByVal curveArrArr As CurveArrArray) As List(Of GraphicsBlock)
        If curveArrArr Is Nothing OrElse curveArrArr.Size = 0 Then Return Nothing
        Dim listCurveArr As New List(Of CurveArray)
        For Each curveArr As CurveArray In curveArrArr
            listCurveArr.Add(curveArr)
        Next

        Dim blockList As New List(Of GraphicsBlock)
        For m = 0 To listCurveArr.Count - 1
            Dim curveArr As CurveArray = listCurveArr(m)
            If curveArr Is Nothing Then Continue For
            Dim workCurve As Curve
            Dim plineArr() As PolyLineBlock = Nothing
            Dim arcArr() As ArcBlock = Nothing
            '遍历曲线，如果是圆弧，则进行直接输出
            '如果是直线，则保存起来，用于构建多段线
            For n = 0 To curveArr.Size - 1
                workCurve = curveArr(n)
                If workCurve Is Nothing Then Continue For
                If TypeOf workCurve Is Arc Then
                    Dim workArc As Arc = CType(workCurve, Arc)
                    Dim arcCent As XYZ = workArc.Center
                    Dim arcRadius As Double = workArc.Radius * 304.8
                    Dim centPt As PointDouble = ConstructPointByXYZ(arcCent)
                    Dim vectNormal As New Vector3(workArc.Normal)
                    Dim arcStartPt As XYZ
                    Dim arcEndPt As XYZ
                    ' Swaps the endpoints when the arc's normal does not face along AxisZ.
                    If Me.AxisZ.Dot(vectNormal) > 0 Then
                        arcStartPt = workCurve.GetEndPoint(0)
                        arcEndPt = workCurve.GetEndPoint(1)
                    Else
                        arcStartPt = workCurve.GetEndPoint(1)
                        arcEndPt = workCurve.GetEndPoint(0)
                    End If
                    Dim startPt As PointDouble = ConstructPointByXYZ(arcStartPt)
                    Dim endPt As PointDouble = ConstructPointByXYZ(arcEndPt)
                    Dim arcStartAngle As Double = GetLineAngle(startPt, centPt)
                    Dim arcEndAngle As Double = GetLineAngle(endPt, centPt)
                    If arcArr Is Nothing Then
                        ReDim arcArr(0)
                    Else
                        ReDim Preserve arcArr(arcArr.Length)
                    End If
                    arcArr(arcArr.Length - 1) = ConstructGraphy1(centPt, arcRadius, arcStartAngle, arcEndAngle)
                Else
                    Dim startPt As PointDouble = ConstructPointByXYZ(workCurve.GetEndPoint(0))
                    Dim endPt As PointDouble = ConstructPointByXYZ(workCurve.GetEndPoint(1))
                    If IsPtDblNothing(startPt) Then startPt = New PointDouble(0.01, 0.01)
                    If IsPtDblNothing(endPt) Then endPt = New PointDouble(0.01, 0.01)
                    If plineArr Is Nothing Then
                        ReDim plineArr(0)
                    Else
                        ReDim Preserve plineArr(plineArr.Length)
                    End If
                    plineArr(plineArr.Length - 1) = ConstructGraphy(startPt, endPt)
                End If
            Next

            ' Each loop gets its own GraphicsBlockDataClass and CloseClassNew, so loops never
            ' merge with each other.
            Try
                Dim graphyData As New GraphicsBlockDataClass
                graphyData.DrawObj(plineArr)
                graphyData.DrawObj(arcArr)
                Dim closeClass As New CloseClassNew
                Dim listCollection() As Collection = Nothing
                Dim bdLine() As Collection = Nothing
                graphyData.DelSameObj()
                closeClass.SetData(graphyData.Tkeylist, graphyData.BlockInfoDic)
                closeClass.GetMaxCloseArea(listCollection, bdLine)
                If listCollection Is Nothing Then Continue For
                Dim unionGraphyObj As UnionBlock = Nothing
                closeClass.UnionPsToUnion(listCollection(0), unionGraphyObj)
                If unionGraphyObj IsNot Nothing AndAlso unionGraphyObj.CalcArea >= 10 Then
                    blockList.Add(unionGraphyObj)
                End If
            Catch ex As Exception

            End Try
        Next

        Return blockList
    End Function

    ''' <summary>
    ''' Builds the frame from the first loop only, then maps every loop into that same frame. Later
    ''' loops on other planes are therefore projected onto the first loop's plane.
    ''' </summary>
    Shared Function Transform3DTo2DGraphy1(ByVal curveArrArr As CurveArrArray) As List(Of GraphicsBlock)
        If curveArrArr Is Nothing OrElse curveArrArr.Size = 0 Then Return Nothing
        Dim transf3D As Transform3DTo2D = CreateTransform3D(curveArrArr(0))
        If transf3D Is Nothing Then Return Nothing
        Return transf3D.Transform3DTo2DGraphy(curveArrArr)
    End Function

    ''' <summary>
    ''' Builds a frame from the face and converts that same face with it. The result is Nothing when
    ''' no frame can be built.
    ''' </summary>
    Shared Function Transform3DTo2DGraphy1(ByVal face As Face) As GraphicsBlock
        Dim transf3D As Transform3DTo2D = CreateTransform3D(face)
        If transf3D Is Nothing Then Return Nothing
        Return transf3D.Transform3DTo2DGraphy(face)
    End Function

    ''' <summary>
    ''' 将二维图形反变换为三维图形，返回结果是英尺
    ''' </summary>
    ''' <param name="graphyObj"></param>
    ''' <returns></returns>
    Function Transform2DTo3DGraphy(ByVal graphyObj As UnionBlock) As CurveLoop
        ' Rebuilds a CurveLoop in feet from the pieces in UnionBlock.data, turning each piece so
        ' that it starts where the previous one ended. A Revit CurveLoop expects its curves to be
        ' contiguous.
        If graphyObj Is Nothing Then Return Nothing
        Dim resultLoop As New CurveLoop

        ' lastPoint holds the 2D end of the previous piece. frontLine marks the first piece, which
        ' is taken in its stored direction.
        Dim lastPoint As New PointDouble
        Dim frontLine As Boolean = True


        Dim blockData = graphyObj.data
        For Each block In blockData
            If TypeOf block Is PolyLineBlock Then
                Dim plineBlock = CType(block, PolyLineBlock)
                ' Only the first two points of each polyline block are used, as one straight
                ' segment.
                Dim point1 As PointDouble = plineBlock.ps(0)
                Dim point2 As PointDouble = plineBlock.ps(1)
                Dim startPt As XYZ = Nothing
                Dim endPt As XYZ = Nothing
                ' A later piece is kept as stored when its start lies within 1.0 of lastPoint on
                ' both X and Y. That is 1 mm for blocks made by this class. Otherwise it is
                ' reversed. For example, with lastPoint (1000,0), a segment from (1000.4,0) is
                ' kept, while one from (0,500) to (1000,0.2) becomes (1000,0.2)→(0,500).
                If frontLine Then
                    frontLine = False
                    lastPoint = point2
                    startPt = ConstructXYZByPoint(point1)
                    endPt = ConstructXYZByPoint(point2)
                ElseIf Math.Abs(lastPoint.X - point1.X) < 1.0 AndAlso
                        Math.Abs(lastPoint.Y - point1.Y) < 1.0 Then
                    startPt = ConstructXYZByPoint(point1)
                    endPt = ConstructXYZByPoint(point2)
                    lastPoint = point2
                Else
                    startPt = ConstructXYZByPoint(point2)
                    endPt = ConstructXYZByPoint(point1)
                    lastPoint = point1
                End If
                Dim lineObj As Line = Line.CreateBound(startPt, endPt)
                resultLoop.Append(lineObj)
            ElseIf TypeOf block Is ArcBlock Then
                Dim arcBlk = CType(block, ArcBlock)
                Dim startPoint As New PointDouble
                Dim endPoint As New PointDouble
                ' GetBegEndPoint fills the arc's start and end, and GetLineArcMiddlePoint gives a
                ' point on the arc between them.
                arcBlk.GetBegEndPoint(startPoint, endPoint)
                Dim midPoint = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(arcBlk)
                Dim startPt As XYZ = Nothing
                Dim endPt As XYZ = Nothing
                Dim midPt As XYZ = Nothing
                If frontLine Then
                    frontLine = False
                    lastPoint = endPoint
                    startPt = ConstructXYZByPoint(startPoint)
                    midPt = ConstructXYZByPoint(midPoint)
                    endPt = ConstructXYZByPoint(endPoint)
                ElseIf Math.Abs(lastPoint.X - startPoint.X) < 1.0 AndAlso
                        Math.Abs(lastPoint.Y - startPoint.Y) < 1.0 Then
                    startPt = ConstructXYZByPoint(startPoint)
                    midPt = ConstructXYZByPoint(midPoint)
                    endPt = ConstructXYZByPoint(endPoint)
                    lastPoint = endPoint
                Else
                    startPt = ConstructXYZByPoint(endPoint)
                    midPt = ConstructXYZByPoint(midPoint)
                    endPt = ConstructXYZByPoint(startPoint)
                    lastPoint = startPoint
                End If
                ' Arc.Create takes start, end and then a point on the arc, so the middle point is
                ' the third argument.
                Dim arcCurve As Arc = Arc.Create(startPt, endPt, midPt)
                resultLoop.Append(arcCurve)
            End If
        Next

        Return resultLoop
    End Function
    ''' <summary>
    ''' Builds the same chained curves as the CurveLoop overload but returns a CurveArray. It also
    ''' reports through lowCurveIndex which horizontal line has the lowest start Z.
    ''' </summary>
    Function Transform2DTo3DGraphy(ByVal graphyObj As UnionBlock, ByRef lowCurveIndex As Integer) As CurveArray
        If graphyObj Is Nothing Then Return Nothing
        Dim curveArr As New CurveArray

        Dim lastPoint As New PointDouble
        Dim frontLine As Boolean = True
        ' curveIndex counts every appended curve, starting at 0.
        Dim curveIndex As Integer = 0
        ' Starts high so that the first horizontal line always sets it. Because the comparison is
        ' strict, the earlier of two lines at equal height wins. For example, lines at Z 3.0
        ' (index 0) and Z 0.0 (index 2) give lowCurveIndex 2.
        Dim lowZValue As Double = Integer.MaxValue

        Dim blockData = graphyObj.data
        For Each block In blockData
            If TypeOf block Is PolyLineBlock Then
                Dim plineBlock = CType(block, PolyLineBlock)
                Dim point1 As PointDouble = plineBlock.ps(0)
                Dim point2 As PointDouble = plineBlock.ps(1)
                Dim startPt As XYZ = Nothing
                Dim endPt As XYZ = Nothing
                ' The first piece keeps its stored direction. Each later piece is kept or reversed
                ' depending on whether its start is within 1.0 of the previous end on X and Y.
                If frontLine Then
                    frontLine = False
                    lastPoint = point2
                    startPt = ConstructXYZByPoint(point1)
                    endPt = ConstructXYZByPoint(point2)
                ElseIf Math.Abs(lastPoint.X - point1.X) < 1.0 AndAlso
                        Math.Abs(lastPoint.Y - point1.Y) < 1.0 Then
                    startPt = ConstructXYZByPoint(point1)
                    endPt = ConstructXYZByPoint(point2)
                    lastPoint = point2
                Else
                    startPt = ConstructXYZByPoint(point2)
                    endPt = ConstructXYZByPoint(point1)
                    lastPoint = point1
                End If
                Dim lineObj As Line = Line.CreateBound(startPt, endPt)
                ' lowCurveIndex is written only here. When no line is exactly horizontal, the
                ' caller's value comes back unchanged. Arcs never qualify, but they count in
                ' curveIndex, so the index matches the position in curveArr.
                If lineObj.Direction.Z = 0 AndAlso startPt.Z < lowZValue Then
                    lowZValue = startPt.Z : lowCurveIndex = curveIndex
                End If
                curveIndex += 1
                curveArr.Append(lineObj)
            ElseIf TypeOf block Is ArcBlock Then
                Dim arcBlk = CType(block, ArcBlock)
                Dim startPoint As New PointDouble
                Dim endPoint As New PointDouble
                arcBlk.GetBegEndPoint(startPoint, endPoint)
                Dim midPoint = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(arcBlk)
                Dim startPt As XYZ = Nothing
                Dim endPt As XYZ = Nothing
                Dim midPt As XYZ = Nothing
                ' Arcs are chained the same way: start, middle and end are mapped, and start and
                ' end are swapped when the arc must be reversed to join.
                If frontLine Then
                    frontLine = False
                    lastPoint = endPoint
                    startPt = ConstructXYZByPoint(startPoint)
                    midPt = ConstructXYZByPoint(midPoint)
                    endPt = ConstructXYZByPoint(endPoint)
                ElseIf Math.Abs(lastPoint.X - startPoint.X) < 1.0 AndAlso
                        Math.Abs(lastPoint.Y - startPoint.Y) < 1.0 Then
                    startPt = ConstructXYZByPoint(startPoint)
                    midPt = ConstructXYZByPoint(midPoint)
                    endPt = ConstructXYZByPoint(endPoint)
                    lastPoint = endPoint
                Else
                    startPt = ConstructXYZByPoint(endPoint)
                    midPt = ConstructXYZByPoint(midPoint)
                    endPt = ConstructXYZByPoint(startPoint)
                    lastPoint = startPoint
                End If
                Dim arcCurve As Arc = Arc.Create(startPt, endPt, midPt)
                curveIndex += 1
                curveArr.Append(arcCurve)
            End If
        Next
        Return curveArr
    End Function

#Region "转化到CHVac模型"
    ''' <summary>
    ''' Reverses ConstructPointByXYZ step by step: millimetres are divided by 304.8 to get feet, the
    ''' plane coordinate Z is set to 0, the negated Rotation is applied, and Translation is
    ''' subtracted. Because Translation holds the negated edge start, 2D (0,0) comes back as that
    ''' edge's start point.
    ''' </summary>
    Function ConstructXYZByPoint(ByVal sourcePt As PointDouble) As XYZ
        Dim ptVect As New Vector3(sourcePt.X / 304.8, sourcePt.Y / 304.8, 0.0)
        ptVect *= -Me.Rotation
        ptVect -= Me.Translation
        Return New XYZ(ptVect.X, ptVect.Y, ptVect.Z)
    End Function

#End Region

End Class
