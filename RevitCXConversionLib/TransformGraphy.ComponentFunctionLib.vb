Imports Autodesk.Revit.DB
Imports CadLib

' What 056 ComponentFunctionLib calls on TransformGraphy (024's DrawBitmapClass names the same frame), written
' from the callers: a flat outline in its own plane frame as a 2D drawing (millimetres) and back.
Partial Public Module TransformGraphy
    ''' <summary>The edges of an outline one by one (as TransAreaobjToLineObj), as an array; Nothing for Nothing.</summary>
    Public Function TransformAreaobjToLineObj(ByVal obj As GraphicsBlock) As GraphicsBlock()
        Dim lines As Collection = TransAreaobjToLineObj(obj)
        If lines Is Nothing Then Return Nothing
        Return lines.Cast(Of GraphicsBlock)().ToArray()
    End Function

    ''' <summary>
    ''' The plane frame of a flat outline: X along its longest straight side (cutLine, from that side's start, the
    ''' origin basePnt), Y (normalLine) the X axis turned a quarter about the plane's normal; RDirVec and UDirVec their
    ''' unit vectors. projectDir names the world axis the normal leans on most ("X", "Y" or "Z"). False when the
    ''' outline spans no plane.
    ''' </summary>
    Public Function GetRelativeCoordinate(ByVal closeCurveArr As CurveArray, ByRef cutLine As Line, ByRef normalLine As Line, ByRef basePnt As XYZ,
                                          ByRef RDirVec As XYZ, ByRef UDirVec As XYZ, ByRef projectDir As String) As Boolean
        If closeCurveArr Is Nothing OrElse closeCurveArr.Size = 0 Then Return False
        Dim pts As New List(Of XYZ)
        For Each c As Curve In closeCurveArr
            pts.AddRange(c.Tessellate())
        Next
        Dim normal As XYZ = XYZ.Zero
        For i As Integer = 0 To pts.Count - 1     ' Newell's normal of the outline
            Dim a As XYZ = pts(i), b As XYZ = pts((i + 1) Mod pts.Count)
            normal = normal + New XYZ((a.Y - b.Y) * (a.Z + b.Z), (a.Z - b.Z) * (a.X + b.X), (a.X - b.X) * (a.Y + b.Y))
        Next
        If normal.GetLength() < 0.000000001 Then Return False
        normal = normal.Normalize()
        Dim axis As Curve = Nothing
        For Each c As Curve In closeCurveArr
            If TypeOf c Is Line AndAlso (axis Is Nothing OrElse c.Length > axis.Length) Then axis = c
        Next
        If axis Is Nothing Then axis = Line.CreateBound(closeCurveArr(0).GetEndPoint(0), closeCurveArr(0).GetEndPoint(1))
        basePnt = axis.GetEndPoint(0)
        RDirVec = (axis.GetEndPoint(1) - basePnt).Normalize()
        UDirVec = normal.CrossProduct(RDirVec).Normalize()
        cutLine = Line.CreateBound(basePnt, basePnt + RDirVec)
        normalLine = Line.CreateBound(basePnt, basePnt + UDirVec)
        If Math.Abs(normal.Z) >= Math.Abs(normal.X) AndAlso Math.Abs(normal.Z) >= Math.Abs(normal.Y) Then
            projectDir = "Z"
        ElseIf Math.Abs(normal.Y) >= Math.Abs(normal.X) Then
            projectDir = "Y"
        Else
            projectDir = "X"
        End If
        Return True
    End Function

    ''' <summary>The point in the frame, in millimetres.</summary>
    Public Function ConstructPointByXYZ(ByVal pt As XYZ, ByVal cutLine As Line, ByVal normalLine As Line, ByVal basePnt As XYZ,
                                        ByVal RDirVec As XYZ, ByVal UDirVec As XYZ, ByVal projectDir As String) As PointDouble
        Dim d As XYZ = pt - basePnt
        Return New PointDouble(d.DotProduct(RDirVec) * MILLIMETERS, d.DotProduct(UDirVec) * MILLIMETERS)
    End Function

    ''' <summary>The frame point of a 2D point (millimetres).</summary>
    Private Function ToXYZ(ByVal pt As PointDouble, ByVal basePnt As XYZ, ByVal RDirVec As XYZ, ByVal UDirVec As XYZ) As XYZ
        Return basePnt + RDirVec * (pt.X / MILLIMETERS) + UDirVec * (pt.Y / MILLIMETERS)
    End Function

    ''' <summary>
    ''' The outline in the frame as a union of lines and arcs (arcs counter-clockwise in the frame, as ConstructGraphy
    ''' takes them); Nothing for an empty outline.
    ''' </summary>
    Public Function Transform3DTo2DGraphy(ByVal closeCurveArr As CurveArray, ByVal cutLine As Line, ByVal normalLine As Line, ByVal basePnt As XYZ,
                                          ByVal RDirVec As XYZ, ByVal UDirVec As XYZ, ByVal projectDir As String) As GraphicsBlock
        If closeCurveArr Is Nothing OrElse closeCurveArr.Size = 0 OrElse basePnt Is Nothing Then Return Nothing
        Dim objs As New Collection
        Dim normal As XYZ = RDirVec.CrossProduct(UDirVec)
        For Each c As Curve In closeCurveArr
            If TypeOf c Is Arc Then
                Dim a As Arc = CType(c, Arc)
                Dim p0 As XYZ = a.GetEndPoint(0), p1 As XYZ = a.GetEndPoint(1)
                If a.Normal.DotProduct(normal) < 0 Then
                    Dim t As XYZ = p0 : p0 = p1 : p1 = t
                End If
                Dim cen As PointDouble = ConstructPointByXYZ(a.Center, cutLine, normalLine, basePnt, RDirVec, UDirVec, projectDir)
                Dim q0 As PointDouble = ConstructPointByXYZ(p0, cutLine, normalLine, basePnt, RDirVec, UDirVec, projectDir)
                Dim q1 As PointDouble = ConstructPointByXYZ(p1, cutLine, normalLine, basePnt, RDirVec, UDirVec, projectDir)
                objs.Add(Func.LayerObjectClass.ConstructGraphy(cen, a.Radius * MILLIMETERS, Func.ComponentMath.GetLineAngle(q0, cen), Func.ComponentMath.GetLineAngle(q1, cen)))
            Else
                Dim q0 As PointDouble = ConstructPointByXYZ(c.GetEndPoint(0), cutLine, normalLine, basePnt, RDirVec, UDirVec, projectDir)
                Dim q1 As PointDouble = ConstructPointByXYZ(c.GetEndPoint(1), cutLine, normalLine, basePnt, RDirVec, UDirVec, projectDir)
                objs.Add(Func.LayerObjectClass.ConstructGraphy(q0, q1))
            End If
        Next
        Dim union As New UnionBlock
        union.data = objs
        Func.LayerObjectClass.SetUnionDblMbr(union)
        Return union
    End Function

    ''' <summary>
    ''' The members of the union back in the frame, joined end to start into a loop (each member turned round where
    ''' that makes it follow on); Nothing when they don't follow on.
    ''' </summary>
    Public Function Transform2DTo3DGraphy(ByVal gb As UnionBlock, ByVal cutLine As Line, ByVal normalLine As Line, ByVal basePnt As XYZ,
                                          ByVal RDirVec As XYZ, ByVal UDirVec As XYZ, ByVal projectDir As String) As CurveLoop
        If gb Is Nothing OrElse gb.data Is Nothing OrElse basePnt Is Nothing Then Return Nothing
        Dim curves As New List(Of Curve)
        For Each member As GraphicsBlock In TransAreaobjToLineObj(gb)
            Dim b As New PointDouble, e As New PointDouble
            member.GetBegEndPoint(b, e)
            Dim p0 As XYZ = ToXYZ(b, basePnt, RDirVec, UDirVec), p1 As XYZ = ToXYZ(e, basePnt, RDirVec, UDirVec)
            If p0.IsAlmostEqualTo(p1) Then Continue For
            If TypeOf member Is ArcBlock Then
                Dim arcBlk As ArcBlock = CType(member, ArcBlock)
                Dim cen As PointDouble = Func.ComponentMath.GetOriginPtByMbr(arcBlk.DblMbr)
                Dim r As Double = Func.ComponentMath.GetRadiusByMbr(arcBlk.DblMbr)
                ' ArcBlock keeps its angles mirrored (360 minus the counter-clockwise angles)
                Dim midAng As Double = (360 - (arcBlk.StartAng + arcBlk.EndAng) / 2) * Math.PI / 180
                Dim mid As New PointDouble(cen.X + r * Math.Cos(midAng), cen.Y + r * Math.Sin(midAng))
                curves.Add(Arc.Create(p0, p1, ToXYZ(mid, basePnt, RDirVec, UDirVec)))
            Else
                curves.Add(Line.CreateBound(p0, p1))
            End If
        Next
        If curves.Count = 0 Then Return Nothing
        Dim loopCurves As New CurveLoop
        Dim last As XYZ = Nothing
        For i As Integer = 0 To curves.Count - 1
            Dim c As Curve = curves(i)
            If last Is Nothing Then
                If curves.Count > 1 AndAlso Not (c.GetEndPoint(1).IsAlmostEqualTo(curves(1).GetEndPoint(0)) OrElse c.GetEndPoint(1).IsAlmostEqualTo(curves(1).GetEndPoint(1))) Then c = c.CreateReversed()
            ElseIf Not c.GetEndPoint(0).IsAlmostEqualTo(last) Then
                If Not c.GetEndPoint(1).IsAlmostEqualTo(last) Then Return Nothing
                c = c.CreateReversed()
            End If
            loopCurves.Append(c)
            last = c.GetEndPoint(1)
        Next
        Return loopCurves
    End Function
End Module
