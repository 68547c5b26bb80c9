' Wraps a 3D view object (MI3D) so CAD code can draw into a WinForms panel. Init creates the view
' on the panel's handle and subscribes to the panel's mouse, key, paint and resize events; Close
' undoes this and must come last. The Add* methods divide every length and coordinate by div
' before passing it on, while angles pass through unchanged. Cache use depends on call order:
' IsCache sets needCache, which the next SetFid sends along. Picks and selections made in the 3D
' view are reported back to the CadCore object.
Imports System.Drawing
Imports System.Windows.Forms
Imports CadLib
Imports Map3DCoreLib

Public Class Core3D
    Public CadObj As CadCore
    Private obj3D As MI3D
    Private pnlMain As Panel

    ''' <summary>
    ''' Every CAD length is divided by this on its way to the 3D view, so a coordinate of 25000
    ''' arrives as 25.
    ''' </summary>
    Const div As Integer = 1000 'Cad三维显示缩小的比例

    ''' <summary>
    ''' The file path is set before InitD3D, and the view takes the panel's current size. pnlMain is
    ''' stored so that Close can unhook the same handlers and the resize handler can read the size.
    ''' Calling Init twice without Close attaches each handler twice.
    ''' </summary>
    Public Sub Init(ByRef thenCadobj As CadCore, ByRef pnlView As Panel, Optional ByVal filePath As String = "")
        Me.CadObj = thenCadobj
        obj3D = New MI3D
        Me.obj3D.SetFilePath(filePath)
        Me.obj3D.InitD3D(pnlView.Handle, pnlView.Width, pnlView.Height)

        AddHandler pnlView.MouseDown, AddressOf MouseDown
        AddHandler pnlView.MouseMove, AddressOf MouseMove
        AddHandler pnlView.MouseClick, AddressOf MouseClick
        AddHandler pnlView.MouseDoubleClick, AddressOf MouseDoubleClick
        AddHandler pnlView.MouseUp, AddressOf MouseUp
        AddHandler pnlView.MouseWheel, AddressOf MouseWheel
        AddHandler pnlView.KeyPress, AddressOf KeyPress
        AddHandler pnlView.PreviewKeyDown, AddressOf PreviewKeyDown
        AddHandler pnlView.KeyUp, AddressOf Map_KeyUp
        AddHandler pnlView.Validating, AddressOf Validating
        AddHandler pnlView.Paint, AddressOf Paint
        AddHandler pnlView.Resize, AddressOf Resize

        Me.pnlMain = pnlView
    End Sub

    ''' <summary>
    ''' Must be called with the panel from Init still in place. After Close, obj3D is Nothing, so
    ''' any other member that uses it throws.
    ''' </summary>
    Public Sub Close()
        RemoveHandler pnlMain.MouseDown, AddressOf MouseDown
        RemoveHandler pnlMain.MouseMove, AddressOf MouseMove
        RemoveHandler pnlMain.MouseClick, AddressOf MouseClick
        RemoveHandler pnlMain.MouseDoubleClick, AddressOf MouseDoubleClick
        RemoveHandler pnlMain.MouseUp, AddressOf MouseUp
        RemoveHandler pnlMain.MouseWheel, AddressOf MouseWheel
        RemoveHandler pnlMain.KeyPress, AddressOf KeyPress
        RemoveHandler pnlMain.PreviewKeyDown, AddressOf PreviewKeyDown
        RemoveHandler pnlMain.KeyUp, AddressOf Map_KeyUp
        RemoveHandler pnlMain.Validating, AddressOf Validating
        RemoveHandler pnlMain.Paint, AddressOf Paint
        RemoveHandler pnlMain.Resize, AddressOf Resize
        pnlMain = Nothing
        ' The cache is cleared while obj3D still exists, before the reference is dropped.
        obj3D.ClearCache()
        obj3D = Nothing
    End Sub

    Public ReadOnly Property isRunning As Boolean
        Get
            ' The view reports 1 for running; any other value reads as False.
            If obj3D.IsRunning = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' The view encodes true as 1 and false as 2, and the getter treats every value except 1 as
    ''' false.
    ''' </summary>
    Public Property axesShow As Boolean
        Get
            If obj3D.axesShow = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If value = True Then
                obj3D.axesShow = 1
            Else
                obj3D.axesShow = 2
            End If
            ' Only this setter redraws at once. Changes to hardWareVertex, pointLight and
            ' normalize appear only after the next Render.
            obj3D.Render()
        End Set
    End Property

    Public Property hardWareVertex As Boolean
        Get
            If obj3D.hardWareVertex = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If value = True Then
                obj3D.hardWareVertex = 1
            Else
                obj3D.hardWareVertex = 2
            End If
        End Set
    End Property

    Public Property pointLight As Boolean
        Get
            If obj3D.pointLight = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If value = True Then
                obj3D.pointLight = 1
            Else
                obj3D.pointLight = 2
            End If
        End Set
    End Property

    Public Property normalize As Boolean
        Get
            If obj3D.normalize = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If value = True Then
                obj3D.normalize = 1
            Else
                obj3D.normalize = 2
            End If
        End Set
    End Property

    Public Sub Render()
        obj3D.Render()
    End Sub

    Public Sub ClearGraphicsData()
        obj3D.ClearGraphicsData()
    End Sub

    Public Sub ClearAxisGraphicsData()
        obj3D.ClearAxisGraphicsData()
    End Sub

    Public Sub ClearCache()
        obj3D.ClearCache()
    End Sub

    ''' <summary>
    ''' Both coordinates are scaled by div, so (5000, 3000) becomes (5, 3).
    ''' </summary>
    Public Sub SetCentre(ByVal x As Double, ByVal y As Double)
        obj3D.SetCentre(x / div, y / div)
    End Sub

    Public Sub SetBaseAxesY(ByVal y As Double)
        obj3D.SetBaseAxesY(y / div)
    End Sub

    Private Sub SetSize(ByVal width As Integer, ByVal height As Integer)
        obj3D.Resize(width, height)
    End Sub

    ''' <summary>
    ''' Here false is sent as 0, unlike the Boolean properties above, which send 2.
    ''' </summary>
    Public Sub SetLayerVisiable(ByVal fno As Integer, ByVal pencode As Integer, ByVal isShow As Boolean)
        Dim v As Integer = 0
        If isShow = True Then
            v = 1
        End If
        obj3D.SetLayerVisiable(fno, pencode, v)
    End Sub

    ''' <summary>
    ''' The visibility comes back through the ByRef ret argument, and only 1 counts as visible.
    ''' </summary>
    Public Function LayerVisiabled(ByVal fno As Integer, ByVal pencode As Integer) As Boolean
        Dim ret As Integer
        obj3D.GetLayerVisiable(fno, pencode, ret)
        If (ret = 1) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' editFids must be assigned before IsCache is called. Its keys are fid values divided by 1000
    ''' and rounded, stored as strings.
    ''' </summary>
    Public editFids As Collection
    ''' <summary>
    ''' Holds the answer of the last IsCache call until the next SetFid sends it. A value of 0 means
    ''' draw without caching.
    ''' </summary>
    Private needCache As Integer = 0
    ''' <summary>
    ''' If the key for fid is in editFids, needCache becomes 0 and False is returned without asking
    ''' the view. Otherwise needCache becomes 1 and the view's cache answer is returned. CInt rounds
    ''' half to even, so fid 12345 gives key "12" and 12500 also gives "12".
    ''' </summary>
    Public Function IsCache(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        If editFids.Contains(CStr(CInt(fid / 1000))) = True Then
            needCache = 0
            Return False
        End If
        needCache = 1
        Dim ret As Integer
        obj3D.IsCache(fno, fid, ret)
        If ret = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Makes the next SetFid draw without caching, with no need to call IsCache first.
    ''' </summary>
    Public Sub PauseCache()
        needCache = 0
    End Sub

    Public Sub SetFid(ByVal fno As Integer, ByVal pencode As Integer, ByVal fid As Integer)
        obj3D.SetFid(fno, pencode, fid, needCache) 'needCache为 0 只绘图 不缓存
    End Sub

    Public Sub SetColor(ByVal graphicsColor As Color)
        ' R is shifted into bits 16–23, G into bits 8–15 and B into the low byte, and the fixed
        ' constant is added on top. For example, R=1, G=2, B=3 gives 65536 + 512 + 3 = 66051 plus
        ' the constant.
        Dim v1 As Long = 4278190080L + Convert.ToInt64(graphicsColor.R) * 65536 + Convert.ToInt64(graphicsColor.G) * 256 + Convert.ToInt64(graphicsColor.B)
        obj3D.SetColor(v1)
    End Sub

    ''' <summary>
    ''' Every value in pts is scaled by div and narrowed to Single. The array is then passed as
    ''' Object, as the view's AddLineOnY expects.
    ''' </summary>
    Public Sub AddLineOnY(ByRef pts() As Double, ByVal yVal As Double)
        Dim pot(pts.Length - 1) As Single
        For i As Integer = 0 To pts.Length - 1
            pot(i) = pts(i) / div
        Next
        Dim vx As Object = pot
        obj3D.AddLineOnY(vx, yVal / div)
    End Sub

    Public Sub AddArcOnY(ByVal x As Double, ByVal y As Double, ByVal r As Double, ByVal startAng As Double, ByVal endAng As Double, ByVal yVal As Double)
        obj3D.AddArcOnY(x / div, y / div, r / div, startAng, endAng, yVal / div)
    End Sub

    Public Sub AddCircleOnY(ByVal x As Double, ByVal y As Double, ByVal r As Double, ByVal yVal As Double)
        obj3D.AddCircleOnY(x / div, y / div, r / div, yVal / div)
    End Sub

    Public Sub AddTextOnY(ByVal textVal As String, ByVal x As Double, ByVal y As Double, ByVal angle As Double, ByVal size As Integer, ByVal yVal As Double)
        ' Angle is passed unscaled and size is divided by 10, not by div, so a size of 25 becomes
        ' 2.5.
        obj3D.AddTextOnY(textVal, x / div, y / div, angle, size / 10, yVal / div)
    End Sub

    ''' <summary>
    ''' height is an Integer, so a fractional height is rounded before it is scaled.
    ''' </summary>
    Public Sub AddCube(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal width As Double, ByVal height As Integer, ByVal yVal As Double)
        obj3D.AddCube(x1 / div, y1 / div, x2 / div, y2 / div, width / div, height / div, yVal / div)
    End Sub

    Public Sub AddCylinder(ByVal x As Double, ByVal y As Double, ByVal radius As Double, ByVal height As Double, ByVal yVal As Double)
        obj3D.AddCylinder(x / div, y / div, radius / div, height / div, yVal / div)
    End Sub

    Public Sub AddArcSolidOnY(ByVal x As Double, ByVal y As Double, ByVal r As Double, ByVal width As Double, ByVal height As Double, ByVal startAng As Double, ByVal endAng As Double, ByVal yVal As Double)
        ' Radii under 1 CAD unit (0.001 after scaling) are dropped without drawing anything.
        If r < 1 Then
            Return
        End If
        obj3D.AddArcSolidOnY(x / div, y / div, r / div, width / div, height / div, startAng, endAng, yVal / div)
    End Sub

    Public Sub AddPolygon(ByRef pts() As Double, ByVal discardSide As Integer, Optional ByVal pointColor As Boolean = False)
        ' pts must hold whole x,y,z triples; any other length is ignored. Each triple is scaled in
        ' one loop step.
        If (pts.Length Mod 3) <> 0 Then
            Return
        End If
        Dim pot(pts.Length - 1) As Single
        For i As Integer = 0 To pts.Length - 1 Step 3
            pot(i) = pts(i) / div
            pot(i + 1) = pts(i + 1) / div
            pot(i + 2) = pts(i + 2) / div
        Next
        Dim vx As Object = pot
        If pointColor = True Then
            obj3D.AddPolygon(vx, discardSide, 1)
        Else
            obj3D.AddPolygon(vx, discardSide, 0)
        End If
    End Sub

    Public Sub AddNormalPolygon(ByRef pts() As Double, Optional ByVal pointColor As Boolean = False)
        ' Fewer than 9 values are ignored. Otherwise every value is scaled by div, and pointColor
        ' is sent as 1 or 0.
        If pts.Length < 9 Then
            Return
        End If
        Dim pot(pts.Length - 1) As Single
        For i As Integer = 0 To pts.Length - 1
            pot(i) = pts(i) / div
        Next
        Dim vx As Object = pot
        If pointColor = True Then
            obj3D.AddNormalPolygon(vx, 1)
        Else
            obj3D.AddNormalPolygon(vx, 0)
        End If
    End Sub

    Public Sub AddArcPolygon(ByRef pts() As Double, Optional ByVal pointColor As Boolean = False)
        ' Same length check and scaling as AddNormalPolygon, but the data goes to the view's
        ' AddArcPolygon.
        If pts.Length < 9 Then
            Return
        End If
        Dim pot(pts.Length - 1) As Single
        For i As Integer = 0 To pts.Length - 1
            pot(i) = pts(i) / div
        Next
        Dim vx As Object = pot
        If pointColor = True Then
            obj3D.AddArcPolygon(vx, 1)
        Else
            obj3D.AddArcPolygon(vx, 0)
        End If
    End Sub

    ''' <summary>
    ''' No length check here: any array, even an empty one, is scaled and passed on.
    ''' </summary>
    Public Sub AddFanArea(ByRef pts() As Double, Optional ByVal pointColor As Boolean = False)
        Dim pot(pts.Length - 1) As Single
        For i As Integer = 0 To pts.Length - 1
            pot(i) = pts(i) / div
        Next
        Dim vx As Object = pot
        If pointColor = True Then
            obj3D.AddFanArea(vx, 1)
        Else
            obj3D.AddFanArea(vx, 0)
        End If
    End Sub

    Private Sub Strafe(ByVal units As Single)
        obj3D.Strafe(units)
    End Sub

    Private Sub Fly(ByVal units As Single)
        obj3D.Fly(units)
    End Sub

    Private Sub Walk(ByVal units As Single)
        obj3D.Walk(units)
    End Sub

    Private Sub Pitch(ByVal units As Single)
        obj3D.Pitch(units)
    End Sub

    Private Sub Yaw(ByVal units As Single)
        obj3D.Yaw(units)
    End Sub

    Private Sub Roll(ByVal units As Single)
        obj3D.Roll(units)
    End Sub

    Private Sub UpDown(ByVal angle As Single)
        obj3D.UpDown(angle)
    End Sub

    Private Sub LeftRight(ByVal angle As Single)
        obj3D.LeftRight(angle)
    End Sub

    Public Event ComponentKeyPress(ByVal key As Integer)
    Public Event ComponentRightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
    Public Event ComponentLeftDoubleClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
    ''' <summary>
    ''' Set by CAD3DRotate. It is the only way a plain left button takes part in view navigation.
    ''' </summary>
    Dim IsIn3DRotate As Boolean = False
    ''' <summary>
    ''' Holds the button mapped in MouseDown. MouseMove and MouseUp send it to the view, and MouseUp
    ''' resets it to None.
    ''' </summary>
    Dim button As MouseButtons = MouseButtons.None
    ''' <summary>
    ''' Focuses the panel so key events reach this class. Ctrl+middle acts as right and Alt+middle
    ''' acts as left. Left counts only in rotate mode, and a plain middle stays middle. The modifier
    ''' test needs an exact match, so Ctrl+Alt+middle falls through to plain middle. A right press
    ''' is never sent down; it is handled by MouseClick instead.
    ''' </summary>
    Private Sub MouseDown(sender As Object, e As MouseEventArgs)
        If Not pnlMain.Focused Then
            pnlMain.Focus()
        End If
        button = MouseButtons.None
        If (Control.ModifierKeys = Keys.Control) And (e.Button = MouseButtons.Middle) Then
            button = MouseButtons.Right
        ElseIf (Control.ModifierKeys = Keys.Alt) And (e.Button = MouseButtons.Middle) Then
            button = MouseButtons.Left
        Else
            If IsIn3DRotate And e.Button = MouseButtons.Left Then
                button = MouseButtons.Left
            ElseIf e.Button = MouseButtons.Middle Then
                button = MouseButtons.Middle
            End If
        End If
        If e.Button <> MouseButtons.Right Then
            obj3D.MouseDown(button, e.X, e.Y)
        End If
    End Sub

    Private Sub MouseMove(sender As Object, e As MouseEventArgs)
        ' Runs on every move. With no mapped button pressed it sends None, which lets the view
        ' tell hover from drag.
        obj3D.MouseMove(button, e.X, e.Y)
    End Sub

    Private Sub MouseClick(sender As Object, e As MouseEventArgs)
        ' A right click goes to listeners instead of the view. ret is never read after the event
        ' is raised.
        If e.Button = MouseButtons.Right Then
            Dim ret As Boolean
            RaiseEvent ComponentRightClick(e.X, e.Y, ret)
        End If
    End Sub

    Private Sub MouseDoubleClick(sender As Object, e As MouseEventArgs)
        '左键双击
        If (e.Button = MouseButtons.Left) Then
            Dim ret As Boolean
            RaiseEvent ComponentLeftDoubleClick(e.X, e.Y, ret)
        End If
    End Sub

    Private Sub MouseUp(sender As Object, e As MouseEventArgs)
        ' Right buttons are skipped to match MouseDown. The stored button is reset even then, so a
        ' new drag always starts from None.
        If e.Button <> MouseButtons.Right Then
            obj3D.MouseUp(button, e.X, e.Y)
        End If
        button = MouseButtons.None
    End Sub

    Private Sub MouseWheel(sender As Object, e As MouseEventArgs)
        ' The wheel is forwarded whatever button is held, with the raw Delta value.
        obj3D.MouseWheel(e.X, e.Y, e.Delta)
    End Sub

    Private Sub KeyPress(sender As Object, e As KeyPressEventArgs)
        ' The UTF-16 code of the typed character goes to the view first and then to listeners.
        obj3D.KeyPress(AscW(e.KeyChar))
        RaiseEvent ComponentKeyPress(AscW(e.KeyChar))
    End Sub

    ''' <summary>
    ''' Set when an arrow key has just been forwarded. The next Validating event reads it and clears
    ''' it.
    ''' </summary>
    Dim arrowKeyPress As Boolean = False
    Private Sub PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs)
        ' Key values 37–40 are the arrow keys in System.Windows.Forms.Keys. Arrow keys raise no
        ' KeyPress, so they are sent to the view here, and the view receives them through its
        ' KeyPress method too.
        If e.KeyValue >= 37 AndAlso e.KeyValue <= 40 Then
            obj3D.KeyPress(e.KeyValue)
            arrowKeyPress = True
        End If
    End Sub

    Private Sub Map_KeyUp(sender As Object, e As KeyEventArgs)
    End Sub

    Private Sub Validating(sender As Object, e As System.ComponentModel.CancelEventArgs)
        ' Cancelling validation after an arrow key keeps focus on the panel, so repeated arrow
        ' presses keep reaching the view.
        If arrowKeyPress Then
            e.Cancel = True
            arrowKeyPress = False
        End If
    End Sub

    Private Sub Paint(sender As Object, e As PaintEventArgs)
        obj3D.Render()
    End Sub

    Private Sub Resize(sender As Object, e As EventArgs)
        ' The view is resized to the panel's new client size before redrawing, so the next frame
        ' matches the panel.
        obj3D.Resize(pnlMain.Width, pnlMain.Height)
        obj3D.Render()
    End Sub
    Public Sub CAD3DRotate()
        Me.IsIn3DRotate = True
    End Sub
    Public Sub ExitCAD3DRotate()
        Me.IsIn3DRotate = False
    End Sub
    Public SelectFno() As Integer = Nothing
    Public SelectFid() As Integer = Nothing
    ''' <summary>
    ''' Adds a polyline's points to sets as a flat X,Y,X,Y run. The points are added in stored order
    ''' when direct is True and in reverse otherwise. No scaling is applied here.
    ''' </summary>
    Private Sub AddPs(ByRef sets As Collection, ByRef ps() As PointDouble, ByVal direct As Boolean)
        Dim i As Integer
        If direct = True Then
            For i = 0 To ps.Length - 1
                sets.Add(ps(i).X)
                sets.Add(ps(i).Y)
            Next
        Else
            For i = ps.Length - 1 To 0 Step -1
                sets.Add(ps(i).X)
                sets.Add(ps(i).Y)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Samples the arc on its bounding ellipse every 10 degrees, stepping from StartAng to EndAng
    ''' when direct is True and the other way otherwise. The sign of the step follows which angle is
    ''' larger. The final angle is always added exactly, so start 0 and end 25 give 0, 10, 20 and
    ''' then 25. When the two angles are equal, only that one point is added.
    ''' </summary>
    Private Sub AddPs(ByRef sets As Collection, ByRef obj As ArcBlock, ByVal direct As Boolean)
        Dim s As Double = 10
        If direct = True Then
            Dim startAng As Double = obj.StartAng
            If obj.StartAng > obj.EndAng Then
                s = -s
                Do While startAng > obj.EndAng
                    Dim p1 As PointDouble = MathClass.GetEllipseAnglePTDbl(obj.DblMbr, startAng)
                    sets.Add(p1.X)
                    sets.Add(p1.Y)
                    startAng = startAng + s
                Loop
            Else
                Do While startAng < obj.EndAng
                    Dim p1 As PointDouble = MathClass.GetEllipseAnglePTDbl(obj.DblMbr, startAng)
                    sets.Add(p1.X)
                    sets.Add(p1.Y)
                    startAng = startAng + s
                Loop
            End If
            Dim p2 As PointDouble = MathClass.GetEllipseAnglePTDbl(obj.DblMbr, obj.EndAng)
            sets.Add(p2.X)
            sets.Add(p2.Y)
        Else
            Dim startAng As Double = obj.EndAng
            If obj.StartAng < obj.EndAng Then
                s = -s
                Do While startAng > obj.StartAng
                    Dim p1 As PointDouble = MathClass.GetEllipseAnglePTDbl(obj.DblMbr, startAng)
                    sets.Add(p1.X)
                    sets.Add(p1.Y)
                    startAng = startAng + s
                Loop
            Else
                Do While startAng < obj.StartAng
                    Dim p1 As PointDouble = MathClass.GetEllipseAnglePTDbl(obj.DblMbr, startAng)
                    sets.Add(p1.X)
                    sets.Add(p1.Y)
                    startAng = startAng + s
                Loop
            End If
            Dim p2 As PointDouble = MathClass.GetEllipseAnglePTDbl(obj.DblMbr, obj.StartAng)
            sets.Add(p2.X)
            sets.Add(p2.Y)
        End If
    End Sub


    ''' <summary>
    ''' A body over a closed area from bottom up to top. The area's parts are put in chain order and walked so
    ''' that each one follows on from the one before (arcs every 10 degrees); the outline goes to the 3D view as
    ''' x,y pairs, scaled like every other shape.
    ''' </summary>
    Public Sub AddCustomOnY(ByVal AreaObj As UnionBlock, ByVal top As Double, ByVal bottom As Double)
        ' SortSegment is called first, so the loop can assume each part touches the part before
        ' it.
        If AreaObj Is Nothing OrElse AreaObj.data.Count = 0 Then Exit Sub
        AreaObj.SortSegment()
        Dim sets As New Collection
        Dim P As PointDouble
        For i As Integer = 1 To AreaObj.data.Count
            Dim ch As GraphicsBlock = CType(AreaObj.data(i), GraphicsBlock)
            Dim c1, c2 As PointDouble
            ch.GetBegEndPoint(c1, c2)
            Dim direct As Boolean
            If i = 1 Then
                ' the first part runs toward the part after it
                Dim n1, n2 As PointDouble
                CType(AreaObj.data(Math.Min(2, AreaObj.data.Count)), GraphicsBlock).GetBegEndPoint(n1, n2)
                ' With one part, it is walked forward. Otherwise, if its begin point touches
                ' either end of the second part, it is walked in reverse so that the walk ends
                ' next to that part.
                direct = AreaObj.data.Count = 1 OrElse Not (IsSamePoint(c1, n1) Or IsSamePoint(c1, n2))
            Else
                ' A later part is walked forward only if its begin point matches where the
                ' previous part ended; otherwise it is reversed.
                direct = IsSamePoint(c1, P)
            End If
            ' Only arcs and polylines add points. Any other part adds nothing but still moves P.
            If TypeOf ch Is ArcBlock Then
                AddPs(sets, CType(ch, ArcBlock), direct)
            ElseIf TypeOf ch Is PolyLineBlock Then
                AddPs(sets, CType(ch, PolyLineBlock).ps, direct)
            End If
            ' P becomes the end point of this walk, which the next part is matched against.
            P = If(direct, c2, c1)
        Next
        ' The Collection is 1-based while the array is 0-based, hence the offset. Each value is
        ' scaled by div here, once, rather than in AddPs.
        Dim pot(sets.Count - 1) As Single
        For i As Integer = 1 To sets.Count
            pot(i - 1) = CDbl(sets(i)) / div
        Next
        Dim vx As Object = pot
        obj3D.AddCustomOnY(vx, top / div, bottom / div)
    End Sub

    Public Sub AddIFCPole(ByVal T As String, CT As String, ps() As PointDouble, Height As Single, Z As Single)
        Dim v As String = ""
        If ps Is Nothing Then Exit Sub
        For i As Integer = 0 To ps.Length - 2
            v = v & CSng(ps(i).X) / div & "," & CSng(ps(i).Y / div) & ","
        Next
        If v.Length > 0 Then
            v = v.Substring(0, v.Length - 1)
        Else
            Exit Sub
        End If
        Dim w As String = "T=" & T & ";CT=" & CT & ";PTS=" & v & ";H=" & Height / div & ";Z=" & Z / div & ";"
    End Sub
    Public Sub AddIFCWall(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Height As Double, ByVal upHeight1 As Double, ByVal upheight2 As Double, ByVal ply As Integer, ByVal downHeight As Double)
        Dim v As String = ""
        v = v & CSng(pt1.X) / div & "," & CSng(pt1.Y / div) & ","
        v = v & CSng(pt2.X) / div & "," & CSng(pt2.Y / div)
        Dim hs As String = CSng(Height / div)
        Dim Cz1 As String = CSng(upHeight1 / div)
        Dim Cz2 As String = CSng(upheight2 / div)
        Dim Th As String = CSng(ply / div)
        Dim z As String = CSng(downHeight / div)
        Dim w As String = "PTS=" & v & ";H=" & hs & ";CZ1=" & Cz1 & ";CZ2=" & Cz2 & ";Th=" & Th & ";Z=" & z & ";"
    End Sub
    Public Sub AddIFCWallArc(ByVal Orig As PointDouble, ByVal R As Double, ByVal sAng As Double, ByVal eAng As Double, ByVal H As String, TH As String, Z As String)
        Dim v As String = ""
        v = v & CSng(Orig.X) / div & "," & CSng(Orig.Y / div) & ","
        v = v & CSng(R) & ","
        v = v & CSng(sAng) & ","
        v = v & CSng(eAng)
        Dim ww As String = "ARC=" & v & ";H=" & H & ";Th=" & TH & ";Z=" & Z & ";"
    End Sub

    ''' <summary>
    ''' Builds a key=value record for a beam and sends it to the view as a building element. AreaObj
    ''' must be a polyline or a union of at least two parts; any other type exits without adding
    ''' anything. Line points go into PTS, and arcs go into ARC as centre, radius and two angles,
    ''' all scaled by div except the angles.
    ''' </summary>
    Public Sub AddIFCYX(ByVal fno As Integer, ByVal fid As Integer, ByVal PenCode As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, AreaObj As GraphicsBlock, ByVal Height As Single, ByVal z As Single)
        Dim v As String = ""
        Dim ws As String = ""
        Dim v11 As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & PenCode & ";"
        If TypeOf (AreaObj) Is CadLib.PolyLineBlock Then
            Dim ps() As PointDouble = CType(AreaObj, CadLib.PolyLineBlock).ps
            ' Every polyline point is written as scaled x,y followed by a comma. The last comma is
            ' cut off later.
            For i As Integer = 0 To ps.Length - 1
                v = v & CSng(ps(i).X / div) & "," & CSng(ps(i).Y / div) & ","
            Next
        ElseIf TypeOf (AreaObj) Is CadLib.UnionBlock Then
            Dim P As PointDouble = New PointDouble
            Dim p1 As PointDouble = New PointDouble
            Dim p2 As PointDouble = New PointDouble
            Dim p3 As PointDouble = New PointDouble
            Dim p4 As PointDouble = New PointDouble
            ' The first two parts are compared to find the end of part 1 that touches part 2. That
            ' point becomes P.
            CType(CType(AreaObj, CadLib.UnionBlock).data(1), CadLib.GraphicsBlock).GetBegEndPoint(p1, p2)
            CType(CType(AreaObj, CadLib.UnionBlock).data(2), CadLib.GraphicsBlock).GetBegEndPoint(p3, p4)
            If IsSamePoint(p1, p3) Or IsSamePoint(p1, p4) Then
                P = p1
            Else
                P = p2
            End If
            Dim ch As GraphicsBlock = Nothing
            For i As Integer = 1 To CType(AreaObj, CadLib.UnionBlock).data.Count
                ch = CType(CType(AreaObj, CadLib.UnionBlock).data(i), CadLib.GraphicsBlock)
                Dim c1 As PointDouble
                Dim c2 As PointDouble
                ch.GetBegEndPoint(c1, c2)
                If i = 1 Then
                    If TypeOf (ch) Is PolyLineBlock Then
                        ' The first segment is written so that it ends at the shared point P, with
                        ' its far end first. P is not moved here, so part 2 is matched against the
                        ' shared point.
                        If IsSamePoint(c1, P) Then
                            v = v & CSng(c2.X / div) & "," & CSng(c2.Y / div) & "," & CSng(c1.X / div) & "," & CSng(c1.Y / div) & ","
                        Else
                            v = v & CSng(c1.X / div) & "," & CSng(c1.Y / div) & "," & CSng(c2.X / div) & "," & CSng(c2.Y / div) & ","
                        End If
                    ElseIf TypeOf (ch) Is ArcBlock Then
                        ' The centre is the middle of the bounding box, and the radius is half its
                        ' width. Both angles are mirrored as 360 minus the angle and swapped in
                        ' order, so start 30 and end 90 are written as 270 then 330.
                        Dim arcc As New PointDouble((ch.DblMbr.XMax + ch.DblMbr.XMin) / 2, (ch.DblMbr.YMax + ch.DblMbr.YMin) / 2)
                        Dim r As Double = (ch.DblMbr.XMax - ch.DblMbr.XMin) / 2
                        Dim eAng As Double = 360 - CType(ch, ArcBlock).EndAng
                        Dim sAng As Double = 360 - CType(ch, ArcBlock).StartAng
                        ws = ws & CSng(arcc.X / div) & "," & CSng(arcc.Y / div) & "," & CSng(r / div) & "," & CSng(eAng) & "," & CSng(sAng) & ","
                    End If
                Else
                    If TypeOf (ch) Is PolyLineBlock Then
                        ' A segment is written from the end that matches P to its other end, and P
                        ' then moves to that other end, so consecutive segments form one chain.
                        If IsSamePoint(c1, P) Then
                            v = v & CSng(c1.X / div) & "," & CSng(c1.Y / div) & "," & CSng(c2.X / div) & "," & CSng(c2.Y / div) & ","
                            P = c2
                        Else
                            v = v & CSng(c2.X / div) & "," & CSng(c2.Y / div) & "," & CSng(c1.X / div) & "," & CSng(c1.Y / div) & ","
                            P = c1
                        End If
                    ElseIf TypeOf (ch) Is ArcBlock Then
                        Dim arcc As New PointDouble((ch.DblMbr.XMax + ch.DblMbr.XMin) / 2, (ch.DblMbr.YMax + ch.DblMbr.YMin) / 2)
                        Dim r As Double = (ch.DblMbr.XMax - ch.DblMbr.XMin) / 2
                        Dim eAng As Double = 360 - CType(ch, ArcBlock).EndAng
                        Dim sAng As Double = 360 - CType(ch, ArcBlock).StartAng
                        ws = ws & CSng(arcc.X / div) & "," & CSng(arcc.Y / div) & "," & CSng(r / div) & "," & CSng(eAng) & "," & CSng(sAng) & ","
                        ' An arc adds no PTS points, but P still moves across it so the next
                        ' segment can be matched.
                        If IsSamePoint(c1, P) Then
                            P = c2
                        Else
                            P = c1
                        End If
                    End If
                End If
            Next
        Else
            Exit Sub
        End If
        If v.Length > 0 Then
            v = v.Substring(0, v.Length - 1)
        End If
        If ws.Length > 0 Then
            ws = ws.Substring(0, ws.Length - 1)
        End If
        ' PTS_L holds the two scaled line points pt1 and pt2. The ARC field is added only when at
        ' least one arc was found.
        Dim v1 As String = CSng(pt1.X / div) & "," & CSng(pt1.Y / div) & "," & CSng(pt2.X / div) & "," & CSng(pt2.Y / div)
        Dim v2 As String = ""
        If ws.Length > 0 Then
            v2 = v11 & "T=" & "IfcBeam" & ";ID=" & 2 & ";PTS_L=" & v1 & ";PTS=" & v & ";ARC=" & ws & ";Z1=" & Height / div & ";Z2=" & z / div & ";"
        Else
            v2 = v11 & "T=" & "IfcBeam" & ";ID=" & 2 & ";PTS_L=" & v1 & ";PTS=" & v & ";Z1=" & Height / div & ";Z2=" & z / div & ";"
        End If
        obj3D.AddBuildingElement(v2)
    End Sub
    ''' <summary>
    ''' The tolerance is 1 unscaled CAD unit on each axis, tested separately, so (0,0) and (1,0.5)
    ''' match but (0,0) and (1.5,0) do not.
    ''' </summary>
    Public Shared Function IsSamePoint(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As Boolean
        If Math.Abs(pt1.X - pt2.X) <= 1 And Math.Abs(pt1.Y - pt2.Y) <= 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function AddBuildingElement(ByVal data As String) As Integer
        AddBuildingElement = obj3D.AddBuildingElement(data)
    End Function

    Public Sub DeleteElement(ByVal fno As Integer, ByVal fid As Integer)
        obj3D.DeleteElement(fno, fid)
    End Sub

    Public Sub SetElementVisiable(ByVal fno As Integer, ByVal pencode As Integer, ByVal isShow As Boolean)
        Dim v As Integer = 0
        If isShow = True Then
            v = 1
        End If
        obj3D.SetElementVisiable(fno, pencode, v)
    End Sub

#Region "Pick"
    Public Sub SetPickRestrict(ByVal fno As Integer)
        obj3D.SetPickRestrict(fno)
    End Sub

    Public Function GetPickRestrict() As Integer
        GetPickRestrict = obj3D.GetPickRestrict
    End Function

    ''' <summary>
    ''' The pick result, together with the current pick restriction, is passed straight to
    ''' CadObj.SelectedObjIn3D, so the 2D side learns of each pick.
    ''' </summary>
    Public Function Pick(ByVal X As Integer, ByVal Y As Integer, Optional ByRef bPlural As Boolean = False) As Integer
        Pick = obj3D.Pick(X, Y, bPlural)
        CadObj.SelectedObjIn3D(GetPickRestrict, Pick)
    End Function

    ''' <summary>
    ''' Appends the view's selected ids to SelectFid, growing the array by one per id. Earlier
    ''' entries are kept, so set SelectFid to Nothing first to get only the current selection. An
    ''' empty result leaves SelectFid unchanged.
    ''' </summary>
    Public Sub GetSelectedObj()
        Dim arrs As Array
        arrs = obj3D.GetSelectedObjectId
        If arrs.GetLength(0) = 0 Then Exit Sub
        For i As Integer = 0 To arrs.GetLength(0) - 1
            If SelectFid Is Nothing Then
                ReDim SelectFid(0 To 0)
            Else
                ReDim Preserve SelectFid(0 To SelectFid.Length)
            End If
            ' After the ReDim, the last slot is the new one, and it receives this id converted to
            ' Integer.
            SelectFid(SelectFid.Length - 1) = CInt(arrs.GetValue(i))
        Next
    End Sub

    Public Sub ClearSelected()
        obj3D.ClearSelected()
    End Sub

#End Region

End Class
