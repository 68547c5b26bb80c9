' Map3DCoreLib is the program's own 3D view engine that Cad3DLib.Core3D drives. The library is not in the tree
' (the original drew with Direct3D); it is written here from what Core3D calls. It keeps the scene (shapes grouped
' by layer fno, pen code and fid, with the ones asked for kept in a cache across redraws), a camera that orbits a
' centre, picking, and draws the scene with GDI+ into the window it is given: faces by depth, then their edges.
'
' Units are those Core3D hands over (drawing units / 1000). The plan's x and y become the scene's X and -Z (so the
' plan is seen unmirrored from above); heights go along Y, upward.
Imports System.Drawing.Drawing2D

Public Class MI3D
    Private Structure V3
        Public X, Y, Z As Double
        Public Sub New(ByVal px As Double, ByVal py As Double, ByVal pz As Double)
            X = px : Y = py : Z = pz
        End Sub
    End Structure

    Private Class Shape
        Public Fno, Pen, Fid As Integer
        ''' <summary>The object SetFid named, which the cache knows it by; Fid is what a pick reports (a building element's ID).</summary>
        Public Key As Integer
        Public Cached As Boolean
        ''' <summary>Flat lines, arcs and texts of the axis grid (ClearAxisGraphicsData drops them).</summary>
        Public Axis As Boolean
        ''' <summary>Added by AddBuildingElement (SetElementVisiable shows or hides them).</summary>
        Public Element As Boolean
        Public Color As Color
        Public ReadOnly Faces As New List(Of V3())
        Public ReadOnly Lines As New List(Of V3())
        Public Text As String
        Public TextAt As V3
        Public TextSize As Double
    End Class

    Private ReadOnly shapes As New List(Of Shape)
    Private ReadOnly layerShown As New Dictionary(Of Long, Integer)
    Private ReadOnly elementShown As New Dictionary(Of Long, Integer)
    Private ReadOnly selected As New List(Of Integer)
    Private filePath As String = ""
    Private hwnd As IntPtr
    Private viewW, viewH As Integer
    Private running As Integer
    Private curFno, curPen, curFid As Integer
    Private curCache As Boolean
    Private curColor As Color = Color.LightGray
    Private pickFno As Integer = -1
    Private elementCount As Integer

    ' camera: orbits (cx, cy, cz) at distance, turned by yaw around Y and tilted by pitch
    Private centre As New V3(0, 0, 0)
    Private distance As Double = 50
    Private yawAng As Double = 0.6, pitchAng As Double = 0.5, rollAng As Double = 0
    Private baseY As Double
    Private dragButton As Integer, dragX, dragY As Integer

    Public Property axesShow As Integer = 1
    ''' <summary>Kept for the caller; a GDI+ view has no vertex processing to choose.</summary>
    Public Property hardWareVertex As Integer
    ''' <summary>1 shades each face by its angle to the eye; otherwise faces take their colour flat.</summary>
    Public Property pointLight As Integer = 1
    ''' <summary>Kept for the caller; face normals are always normalized here.</summary>
    Public Property normalize As Integer = 1

    Public ReadOnly Property IsRunning As Integer
        Get
            Return running
        End Get
    End Property

    ''' <summary>The folder of the project's 3D cache; the cache is kept in memory for the life of this view.</summary>
    Public Sub SetFilePath(ByVal path As String)
        filePath = If(path, "")
    End Sub

    Public Sub InitD3D(ByVal handle As IntPtr, ByVal width As Integer, ByVal height As Integer)
        hwnd = handle
        viewW = width : viewH = height
        running = 1
    End Sub

    Public Sub Resize(ByVal width As Integer, ByVal height As Integer)
        viewW = width : viewH = height
    End Sub

#Region "scene"
    Private Shared Function Key(ByVal fno As Integer, ByVal pen As Integer) As Long
        Return CLng(fno) * 100000000L + pen
    End Function

    Private Function NewShape() As Shape
        Dim s As New Shape With {.Fno = curFno, .Pen = curPen, .Fid = curFid, .Key = curFid, .Cached = curCache, .Color = curColor}
        shapes.Add(s)
        Return s
    End Function

    ''' <summary>Shapes added from here on belong to this object; needCache 1 keeps them across ClearGraphicsData.</summary>
    Public Sub SetFid(ByVal fno As Integer, ByVal pen As Integer, ByVal fid As Integer, ByVal needCache As Integer)
        curFno = fno : curPen = pen : curFid = fid
        curCache = (needCache = 1)
        ' drawn again without the cache: the cached shapes of the object are out of date
        If Not curCache Then shapes.RemoveAll(Function(s) s.Cached AndAlso s.Fno = fno AndAlso s.Key = fid)
    End Sub

    Public Sub IsCache(ByVal fno As Integer, ByVal fid As Integer, ByRef ret As Integer)
        ret = If(shapes.Exists(Function(s) s.Cached AndAlso s.Fno = fno AndAlso s.Key = fid), 1, 0)
    End Sub

    ''' <summary>argb as 0xAARRGGBB.</summary>
    Public Sub SetColor(ByVal argb As Long)
        curColor = Color.FromArgb(CInt(If(argb > Integer.MaxValue, argb - 4294967296L, argb)))
    End Sub

    Public Sub ClearGraphicsData()
        shapes.RemoveAll(Function(s) Not s.Cached)
    End Sub

    Public Sub ClearAxisGraphicsData()
        shapes.RemoveAll(Function(s) s.Axis)
    End Sub

    Public Sub ClearCache()
        shapes.RemoveAll(Function(s) s.Cached)
    End Sub

    Public Sub SetLayerVisiable(ByVal fno As Integer, ByVal pen As Integer, ByVal visible As Integer)
        layerShown(Key(fno, pen)) = visible
    End Sub

    Public Sub GetLayerVisiable(ByVal fno As Integer, ByVal pen As Integer, ByRef ret As Integer)
        Dim v As Integer = 1
        If layerShown.TryGetValue(Key(fno, pen), v) Then ret = v Else ret = 1
    End Sub

    Public Sub SetElementVisiable(ByVal fno As Integer, ByVal pen As Integer, ByVal visible As Integer)
        elementShown(Key(fno, pen)) = visible
    End Sub

    Private Function Shown(ByVal s As Shape) As Boolean
        Dim v As Integer = 1
        If s.Element Then
            If elementShown.TryGetValue(Key(s.Fno, s.Pen), v) AndAlso v <> 1 Then Return False
        End If
        If layerShown.TryGetValue(Key(s.Fno, s.Pen), v) AndAlso v <> 1 Then Return False
        Return True
    End Function

    ''' <summary>Plan point (x, y) at height h.</summary>
    Private Shared Function P(ByVal x As Double, ByVal y As Double, ByVal h As Double) As V3
        Return New V3(x, h, -y)
    End Function

    ''' <summary>Points of the plan arc around (x, y): angle a at (x + r cos a, y - r sin a), from a1 up to a2 degrees.</summary>
    Private Shared Function ArcPts(ByVal x As Double, ByVal y As Double, ByVal r As Double, ByVal a1 As Double, ByVal a2 As Double) As List(Of Double())
        Dim sweep As Double = a2 - a1
        Do While sweep <= 0
            sweep += 360
        Loop
        If sweep > 360 Then sweep = 360
        Dim n As Integer = Math.Max(2, CInt(Math.Ceiling(sweep / 10)))
        Dim r2 As New List(Of Double())
        For i As Integer = 0 To n
            Dim a As Double = (a1 + sweep * i / n) * Math.PI / 180
            r2.Add(New Double() {x + r * Math.Cos(a), y - r * Math.Sin(a)})
        Next
        Return r2
    End Function

    ''' <summary>A prism: the plan outline from bottom to top, with its top and bottom faces.</summary>
    Private Shared Sub Extrude(ByVal s As Shape, ByVal outline As List(Of Double()), ByVal bottom As Double, ByVal top As Double)
        If outline.Count < 2 Then Return
        Dim lo As Double = Math.Min(bottom, top), hi As Double = Math.Max(bottom, top)
        If outline.Count >= 3 Then
            s.Faces.Add(outline.Select(Function(q) P(q(0), q(1), hi)).ToArray())
            s.Faces.Add(outline.Select(Function(q) P(q(0), q(1), lo)).Reverse().ToArray())
        End If
        Dim n As Integer = outline.Count
        For i As Integer = 0 To n - 1
            Dim a As Double() = outline(i), b As Double() = outline((i + 1) Mod n)
            If n = 2 AndAlso i = 1 Then Exit For
            s.Faces.Add(New V3() {P(a(0), a(1), lo), P(b(0), b(1), lo), P(b(0), b(1), hi), P(a(0), a(1), hi)})
        Next
    End Sub

    ''' <summary>Rectangle of the given width around the plan segment a-b.</summary>
    Private Shared Function Band(ByVal a As Double(), ByVal b As Double(), ByVal width As Double) As List(Of Double())
        Dim dx As Double = b(0) - a(0), dy As Double = b(1) - a(1)
        Dim len As Double = Math.Sqrt(dx * dx + dy * dy)
        If len = 0 Then Return New List(Of Double())
        Dim nx As Double = -dy / len * width / 2, ny As Double = dx / len * width / 2
        Return New List(Of Double()) From {New Double() {a(0) + nx, a(1) + ny}, New Double() {b(0) + nx, b(1) + ny},
                                           New Double() {b(0) - nx, b(1) - ny}, New Double() {a(0) - nx, a(1) - ny}}
    End Function

    Private Shared Function Floats(ByVal vx As Object) As Double()
        If vx Is Nothing Then Return New Double() {}
        Return CType(vx, Array).Cast(Of Object)().Select(Function(o) CDbl(o)).ToArray()
    End Function

    ''' <summary>Polyline x0, y0, x1, y1, ... lying flat at height y.</summary>
    Public Sub AddLineOnY(ByVal vx As Object, ByVal y As Double)
        Dim v() As Double = Floats(vx)
        Dim s As Shape = NewShape()
        s.Axis = True
        Dim l As New List(Of V3)
        For i As Integer = 0 To v.Length - 2 Step 2
            l.Add(P(v(i), v(i + 1), y))
        Next
        s.Lines.Add(l.ToArray())
    End Sub

    Public Sub AddArcOnY(ByVal x As Double, ByVal y As Double, ByVal r As Double, ByVal startAng As Double, ByVal endAng As Double, ByVal yVal As Double)
        Dim s As Shape = NewShape()
        s.Axis = True
        s.Lines.Add(ArcPts(x, y, r, startAng, endAng).Select(Function(q) P(q(0), q(1), yVal)).ToArray())
    End Sub

    Public Sub AddCircleOnY(ByVal x As Double, ByVal y As Double, ByVal r As Double, ByVal yVal As Double)
        Dim s As Shape = NewShape()
        s.Axis = True
        s.Lines.Add(ArcPts(x, y, r, 0, 360).Select(Function(q) P(q(0), q(1), yVal)).ToArray())
    End Sub

    Public Sub AddTextOnY(ByVal text As String, ByVal x As Double, ByVal y As Double, ByVal angle As Double, ByVal size As Double, ByVal yVal As Double)
        Dim s As Shape = NewShape()
        s.Axis = True
        s.Text = text : s.TextAt = P(x, y, yVal) : s.TextSize = size
    End Sub

    ''' <summary>A block of the given width along the plan segment (x1, y1)-(x2, y2), height high from y up.</summary>
    Public Sub AddCube(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal width As Double, ByVal height As Double, ByVal y As Double)
        Extrude(NewShape(), Band(New Double() {x1, y1}, New Double() {x2, y2}, width), y, y + height)
    End Sub

    Public Sub AddCylinder(ByVal x As Double, ByVal y As Double, ByVal radius As Double, ByVal height As Double, ByVal yVal As Double)
        Dim ring As List(Of Double()) = ArcPts(x, y, radius, 0, 360)
        ring.RemoveAt(ring.Count - 1)
        Extrude(NewShape(), ring, yVal, yVal + height)
    End Sub

    ''' <summary>A curved block: the ring of the given width around radius r, between the angles.</summary>
    Public Sub AddArcSolidOnY(ByVal x As Double, ByVal y As Double, ByVal r As Double, ByVal width As Double, ByVal height As Double,
                              ByVal startAng As Double, ByVal endAng As Double, ByVal yVal As Double)
        Dim outer As List(Of Double()) = ArcPts(x, y, r + width / 2, startAng, endAng)
        Dim inner As List(Of Double()) = ArcPts(x, y, Math.Max(0, r - width / 2), startAng, endAng)
        inner.Reverse()
        outer.AddRange(inner)
        Extrude(NewShape(), outer, yVal, yVal + height)
    End Sub

    ''' <summary>Faces given as plan x, height, plan y triples.</summary>
    Private Sub AddFace(ByVal vx As Object)
        Dim v() As Double = Floats(vx)
        If v.Length < 9 Then Return
        Dim f(v.Length \ 3 - 1) As V3
        For i As Integer = 0 To f.Length - 1
            f(i) = P(v(i * 3), v(i * 3 + 2), v(i * 3 + 1))
        Next
        NewShape().Faces.Add(f)
    End Sub

    Public Sub AddPolygon(ByVal vx As Object, ByVal discardSide As Integer, ByVal pointColor As Integer)
        AddFace(vx)
    End Sub

    Public Sub AddNormalPolygon(ByVal vx As Object, ByVal pointColor As Integer)
        AddFace(vx)
    End Sub

    Public Sub AddArcPolygon(ByVal vx As Object, ByVal pointColor As Integer)
        AddFace(vx)
    End Sub

    ''' <summary>A fan of triangles round the first x, height, y triple.</summary>
    Public Sub AddFanArea(ByVal vx As Object, ByVal pointColor As Integer)
        Dim v() As Double = Floats(vx)
        If v.Length < 9 Then Return
        Dim s As Shape = NewShape()
        Dim c As V3 = P(v(0), v(2), v(1))
        For i As Integer = 3 To v.Length - 6 Step 3
            s.Faces.Add(New V3() {c, P(v(i), v(i + 2), v(i + 1)), P(v(i + 3), v(i + 5), v(i + 4))})
        Next
    End Sub

    ''' <summary>A prism over the plan outline x0, y0, x1, y1, ... from bottom up to top.</summary>
    Public Sub AddCustomOnY(ByVal vx As Object, ByVal top As Double, ByVal bottom As Double)
        Dim v() As Double = Floats(vx)
        Dim outline As New List(Of Double())
        For i As Integer = 0 To v.Length - 2 Step 2
            outline.Add(New Double() {v(i), v(i + 1)})
        Next
        If outline.Count > 3 AndAlso outline(0)(0) = outline(outline.Count - 1)(0) AndAlso outline(0)(1) = outline(outline.Count - 1)(1) Then
            outline.RemoveAt(outline.Count - 1)
        End If
        Extrude(NewShape(), outline, bottom, top)
    End Sub

    ''' <summary>
    ''' A building element from its description, "KEY=value;" pairs: FNO, ID and PenCode name it; PTS (x,y pairs)
    ''' and ARC (centre x, centre y, radius, from, to; angle a at (x + r cos a, y + r sin a)) give its plan, which Th
    ''' widens when it is a single line or arc; Z with H, or Z1 and Z2, give its bottom and top. Returns its number.
    ''' </summary>
    Public Function AddBuildingElement(ByVal data As String) As Integer
        Dim kv As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each part As String In If(data, "").Split(";"c)
            Dim i As Integer = part.IndexOf("="c)
            If i > 0 Then kv(part.Substring(0, i).Trim()) = part.Substring(i + 1)
        Next
        Dim num = Function(k As String, d As Double) As Double
                      Dim s As String = Nothing
                      Dim r As Double
                      If kv.TryGetValue(k, s) AndAlso Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, r) Then Return r
                      Return d
                  End Function
        Dim list = Function(k As String) As Double()
                       Dim s As String = Nothing
                       If Not kv.TryGetValue(k, s) OrElse s.Trim() = "" Then Return New Double() {}
                       Return s.Split(","c).Select(Function(t) Double.Parse(t, Globalization.CultureInfo.InvariantCulture)).ToArray()
                   End Function
        Dim el As New Shape With {.Fno = CInt(num("FNO", curFno)), .Pen = CInt(num("PenCode", curPen)), .Fid = CInt(num("ID", curFid)),
                                  .Key = curFid, .Cached = curCache, .Color = curColor, .Element = True}
        shapes.Add(el)
        elementCount += 1

        Dim bottom, top As Double
        If kv.ContainsKey("H") Then
            bottom = num("Z", 0) : top = bottom + num("H", 0)
        Else
            bottom = Math.Min(num("Z1", 0), num("Z2", 0)) : top = Math.Max(num("Z1", 0), num("Z2", 0))
        End If
        Dim th As Double = num("Th", 0)
        Dim outline As New List(Of Double())
        Dim pts() As Double = list("PTS")
        For i As Integer = 0 To pts.Length - 2 Step 2
            outline.Add(New Double() {pts(i), pts(i + 1)})
        Next
        Dim arcs() As Double = list("ARC")
        For i As Integer = 0 To arcs.Length - 5 Step 5
            Dim a As List(Of Double()) = ArcPts(arcs(i), arcs(i + 1), arcs(i + 2), -arcs(i + 4), -arcs(i + 3))
            a.Reverse()
            If th > 0 AndAlso pts.Length = 0 AndAlso arcs.Length = 5 Then
                Dim outer As List(Of Double()) = ArcPts(arcs(i), arcs(i + 1), arcs(i + 2) + th / 2, -arcs(i + 4), -arcs(i + 3))
                Dim inner As List(Of Double()) = ArcPts(arcs(i), arcs(i + 1), Math.Max(0, arcs(i + 2) - th / 2), -arcs(i + 4), -arcs(i + 3))
                inner.Reverse()
                outer.AddRange(inner)
                a = outer
            End If
            outline.AddRange(a)
        Next
        If outline.Count = 2 AndAlso th > 0 Then outline = Band(outline(0), outline(1), th)
        If outline.Count >= 2 Then Extrude(el, outline, bottom, top)
        Return elementCount
    End Function

    Public Sub DeleteElement(ByVal fno As Integer, ByVal fid As Integer)
        shapes.RemoveAll(Function(s) s.Fno = fno AndAlso s.Fid = fid)
        selected.Remove(fid)
    End Sub
#End Region

#Region "camera"
    Public Sub SetCentre(ByVal x As Double, ByVal y As Double)
        centre = P(x, y, baseY)
    End Sub

    Public Sub SetBaseAxesY(ByVal y As Double)
        baseY = y
        centre = New V3(centre.X, y, centre.Z)
    End Sub

    Private Sub Basis(ByRef eye As V3, ByRef fwd As V3, ByRef right As V3, ByRef up As V3)
        Dim cp As Double = Math.Cos(pitchAng)
        fwd = New V3(-cp * Math.Sin(yawAng), -Math.Sin(pitchAng), -cp * Math.Cos(yawAng))
        eye = New V3(centre.X - fwd.X * distance, centre.Y - fwd.Y * distance, centre.Z - fwd.Z * distance)
        Dim r0 As New V3(Math.Cos(yawAng), 0, -Math.Sin(yawAng))
        Dim u0 As New V3(fwd.Y * r0.Z - fwd.Z * r0.Y, fwd.Z * r0.X - fwd.X * r0.Z, fwd.X * r0.Y - fwd.Y * r0.X)
        If u0.Y < 0 Then u0 = New V3(-u0.X, -u0.Y, -u0.Z)
        Dim cr As Double = Math.Cos(rollAng), sr As Double = Math.Sin(rollAng)
        right = New V3(r0.X * cr + u0.X * sr, r0.Y * cr + u0.Y * sr, r0.Z * cr + u0.Z * sr)
        up = New V3(u0.X * cr - r0.X * sr, u0.Y * cr - r0.Y * sr, u0.Z * cr - r0.Z * sr)
    End Sub

    Private Sub Move(ByVal dRight As Double, ByVal dUp As Double, ByVal dFwd As Double)
        Dim eye, fwd, right, up As V3
        Basis(eye, fwd, right, up)
        centre = New V3(centre.X + right.X * dRight + up.X * dUp + fwd.X * dFwd,
                        centre.Y + right.Y * dRight + up.Y * dUp + fwd.Y * dFwd,
                        centre.Z + right.Z * dRight + up.Z * dUp + fwd.Z * dFwd)
    End Sub

    Public Sub Strafe(ByVal units As Single)
        Move(units, 0, 0)
    End Sub

    Public Sub Fly(ByVal units As Single)
        Move(0, units, 0)
    End Sub

    ''' <summary>Moves toward the centre (closer for positive units), never through it.</summary>
    Public Sub Walk(ByVal units As Single)
        distance = Math.Max(0.1, distance - units)
    End Sub

    Public Sub Pitch(ByVal units As Single)
        pitchAng = Math.Max(-1.5, Math.Min(1.5, pitchAng + units))
    End Sub

    Public Sub Yaw(ByVal units As Single)
        yawAng += units
    End Sub

    Public Sub Roll(ByVal units As Single)
        rollAng += units
    End Sub

    ''' <summary>Tilts the view by angle degrees.</summary>
    Public Sub UpDown(ByVal angle As Single)
        Pitch(CSng(angle * Math.PI / 180))
    End Sub

    ''' <summary>Turns the view round the centre by angle degrees.</summary>
    Public Sub LeftRight(ByVal angle As Single)
        Yaw(CSng(angle * Math.PI / 180))
    End Sub

    ''' <summary>The left button turns the view, the middle one moves it, the right one walks in and out.</summary>
    Public Sub MouseDown(ByVal button As Integer, ByVal x As Integer, ByVal y As Integer)
        dragButton = button : dragX = x : dragY = y
    End Sub

    Public Sub MouseMove(ByVal button As Integer, ByVal x As Integer, ByVal y As Integer)
        If button = 0 OrElse dragButton = 0 Then Return
        Dim dx As Integer = x - dragX, dy As Integer = y - dragY
        dragX = x : dragY = y
        If button = CInt(MouseButtons.Left) Then
            LeftRight(dx * 0.5F) : UpDown(dy * 0.5F)
        ElseIf button = CInt(MouseButtons.Middle) Then
            Dim k As Double = distance / Math.Max(1, viewH)
            Move(-dx * k, dy * k, 0)
        ElseIf button = CInt(MouseButtons.Right) Then
            Walk(CSng(-dy * distance / Math.Max(1, viewH)))
        Else
            Return
        End If
        Render()
    End Sub

    Public Sub MouseUp(ByVal button As Integer, ByVal x As Integer, ByVal y As Integer)
        dragButton = 0
    End Sub

    ''' <summary>A turn of the wheel forward walks in by a tenth, backward out.</summary>
    Public Sub MouseWheel(ByVal x As Integer, ByVal y As Integer, ByVal delta As Integer)
        If delta = 0 Then Return
        Walk(CSng(Math.Sign(delta) * distance * 0.1))
        Render()
    End Sub

    ''' <summary>Arrow keys turn and tilt the view by 5 degrees.</summary>
    Public Sub KeyPress(ByVal code As Integer)
        Select Case code
            Case 37 : LeftRight(-5)
            Case 39 : LeftRight(5)
            Case 38 : UpDown(5)
            Case 40 : UpDown(-5)
            Case Else : Return
        End Select
        Render()
    End Sub
#End Region

#Region "pick"
    Public Sub SetPickRestrict(ByVal fno As Integer)
        pickFno = fno
    End Sub

    Public Function GetPickRestrict() As Integer
        Return pickFno
    End Function

    ''' <summary>
    ''' The fid of the nearest shown object (of the restricted layer, -1 any) whose drawing covers the screen point,
    ''' 0 when none; it becomes the selection. plural tells whether more than one object lay under the point.
    ''' </summary>
    Public Function Pick(ByVal x As Integer, ByVal y As Integer, ByRef plural As Boolean) As Integer
        Dim bestFid As Integer = 0, bestDepth As Double = Double.MaxValue, hits As New HashSet(Of Integer)
        For Each s As Shape In shapes
            If Not Shown(s) OrElse (pickFno <> -1 AndAlso s.Fno <> pickFno) Then Continue For
            For Each f As V3() In s.Faces
                Dim depth As Double
                Dim pts() As PointF = Project(f, depth)
                If pts Is Nothing Then Continue For
                Using path As New GraphicsPath
                    path.AddPolygon(pts)
                    If path.IsVisible(x, y) Then
                        hits.Add(s.Fid)
                        If depth < bestDepth Then bestDepth = depth : bestFid = s.Fid
                    End If
                End Using
            Next
        Next
        plural = hits.Count > 1
        selected.Clear()
        If bestFid <> 0 Then selected.Add(bestFid)
        Return bestFid
    End Function

    Public Function GetSelectedObjectId() As Array
        Return selected.ToArray()
    End Function

    Public Sub ClearSelected()
        selected.Clear()
    End Sub
#End Region

#Region "render"
    ''' <summary>Screen points of a 3D polygon and its mean depth; Nothing when part of it lies behind the eye.</summary>
    Private Function Project(ByVal f As V3(), ByRef depth As Double) As PointF()
        Dim eye, fwd, right, up As V3
        Basis(eye, fwd, right, up)
        Dim focal As Double = Math.Max(1, viewH) / (2 * Math.Tan(Math.PI / 8))
        Dim r(f.Length - 1) As PointF
        depth = 0
        For i As Integer = 0 To f.Length - 1
            Dim dx As Double = f(i).X - eye.X, dy As Double = f(i).Y - eye.Y, dz As Double = f(i).Z - eye.Z
            Dim zc As Double = dx * fwd.X + dy * fwd.Y + dz * fwd.Z
            If zc <= 0.01 Then Return Nothing
            r(i) = New PointF(CSng(viewW / 2 + focal * (dx * right.X + dy * right.Y + dz * right.Z) / zc),
                              CSng(viewH / 2 - focal * (dx * up.X + dy * up.Y + dz * up.Z) / zc))
            depth += zc
        Next
        depth /= f.Length
        Return r
    End Function

    Private Function Shade(ByVal c As Color, ByVal f As V3()) As Color
        If pointLight <> 1 OrElse f.Length < 3 Then Return c
        Dim ax As Double = f(1).X - f(0).X, ay As Double = f(1).Y - f(0).Y, az As Double = f(1).Z - f(0).Z
        Dim bx As Double = f(2).X - f(0).X, by As Double = f(2).Y - f(0).Y, bz As Double = f(2).Z - f(0).Z
        Dim nx As Double = ay * bz - az * by, ny As Double = az * bx - ax * bz, nz As Double = ax * by - ay * bx
        Dim len As Double = Math.Sqrt(nx * nx + ny * ny + nz * nz)
        If len = 0 Then Return c
        Dim eye, fwd, right, up As V3
        Basis(eye, fwd, right, up)
        Dim k As Double = 0.45 + 0.55 * Math.Abs((nx * fwd.X + ny * fwd.Y + nz * fwd.Z) / len)
        Return Color.FromArgb(c.A, CInt(c.R * k), CInt(c.G * k), CInt(c.B * k))
    End Function

    Public Sub Render()
        If running <> 1 OrElse hwnd = IntPtr.Zero OrElse viewW <= 0 OrElse viewH <= 0 Then Return
        Using frame As New Bitmap(viewW, viewH)
            Using g As Graphics = Graphics.FromImage(frame)
                g.Clear(Color.Black)
                g.SmoothingMode = SmoothingMode.AntiAlias
                Dim faces As New List(Of Tuple(Of Double, PointF(), Color, Boolean))
                For Each s As Shape In shapes
                    If Not Shown(s) Then Continue For
                    Dim sel As Boolean = selected.Contains(s.Fid)
                    For Each f As V3() In s.Faces
                        Dim depth As Double
                        Dim pts() As PointF = Project(f, depth)
                        If pts IsNot Nothing Then faces.Add(Tuple.Create(depth, pts, Shade(s.Color, f), sel))
                    Next
                Next
                For Each f In faces.OrderByDescending(Function(t) t.Item1)
                    Using b As New SolidBrush(If(f.Item4, Color.Yellow, f.Item3)), edge As New Pen(Color.FromArgb(255, f.Item3.R \ 2, f.Item3.G \ 2, f.Item3.B \ 2))
                        g.FillPolygon(b, f.Item2)
                        g.DrawPolygon(edge, f.Item2)
                    End Using
                Next
                For Each s As Shape In shapes
                    If Not Shown(s) OrElse (s.Axis AndAlso axesShow <> 1) Then Continue For
                    Using pen As New Pen(s.Color)
                        For Each l As V3() In s.Lines
                            Dim depth As Double
                            Dim pts() As PointF = Project(l, depth)
                            If pts IsNot Nothing AndAlso pts.Length >= 2 Then g.DrawLines(pen, pts)
                        Next
                    End Using
                    If s.Text IsNot Nothing Then
                        Dim depth As Double
                        Dim at() As PointF = Project(New V3() {s.TextAt}, depth)
                        Dim px As Double = s.TextSize * Math.Max(1, viewH) / (2 * Math.Tan(Math.PI / 8)) / Math.Max(0.01, depth)
                        If at IsNot Nothing AndAlso px >= 2 Then
                            Using f As New Font(FontFamily.GenericSansSerif, CSng(Math.Min(px, 200)), GraphicsUnit.Pixel), b As New SolidBrush(s.Color)
                                g.DrawString(s.Text, f, b, at(0))
                            End Using
                        End If
                    End If
                Next
            End Using
            Using target As Graphics = Graphics.FromHwnd(hwnd)
                target.DrawImageUnscaled(frame, 0, 0)
            End Using
        End Using
    End Sub
#End Region
End Class
