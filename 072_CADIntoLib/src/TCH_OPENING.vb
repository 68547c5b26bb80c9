' Turns one wall opening record, or a group of them, into drawing objects on a CadCore layer: an
' optional text label centred on a second anchor, plus lines and arcs merged through
' GraphyClass.AddUnion. Each draw overload uses isZuheMcd to pick the single or the grouped path.
' The grouped paths loop over mcds and put every child's geometry into one shared pair of arrays.
' The builders share one pattern: make the ends around an anchor, rotate them by the opening's
' angle, map them through a block insert if there is one, offset them by wall thickness, and
' append to ByRef arrays. Every record created takes a fresh id from the shared
' LoadCADClass.cadfid counter.
Imports CadLib.CadStructure
Imports CadLib.CadCore
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports CadLib.CadOperFunc
Imports Func
Imports CADImport
Imports CadLib.GraphyAdd
Imports CadLib
Imports System.Drawing

''' <summary>
''' The draw methods only read these public fields. All output goes into local arrays, through calls
''' on the CadCore, and into the shared id counter.
''' </summary>
Public Class TCH_OPENING
    Inherits DXFEntity


    ''' <summary>
    ''' First anchor. Every builder centres the opening's ends on it and rotates about it. In the
    ''' non-insert paths it is multiplied by Scaling and shifted by dx, dy before use.
    ''' </summary>
    Public x10 As Double
    Public y20 As Double
    ''' <summary>
    ''' Second anchor, used only for the label, which is centred on it and turned about it by angle.
    ''' </summary>
    Public x11 As Double
    Public y21 As Double


    ''' <summary>
    ''' Full span of the opening. Builders step half of it each way from the first anchor, so 900
    ''' puts the ends 450 on either side.
    ''' </summary>
    Public mWidth As Integer
    Public mHigth As Integer
    ''' <summary>
    ''' Rotation applied about the first anchor to every built point, and about the second anchor to
    ''' the label position. The text object itself is given 360 minus this value.
    ''' </summary>
    Public angle As Double
    ''' <summary>
    ''' The draw methods also route 4 and 6 to builders. 3, 5, 7 and any value not listed in their
    ''' Select Case add no geometry.
    ''' </summary>
    Public mType As Integer = 0  '0 门  1 窗户 2 洞口
    ''' <summary>
    ''' Read only when mType is 4. 1 and 3 reach the same builder, and 0 or any other value adds
    ''' nothing.
    ''' </summary>
    Public tcType As Integer = 0    '0 门  1 透橱  2 三角  3 上下透橱 4 下透橱
    ''' <summary>
    ''' Besides being the standing line's length in the mType 6 builder, it is the extra depth past
    ''' half the wall to which the tcType builders push their outer points.
    ''' </summary>
    Public mlcMWidth As Integer     '门垭的宽度
    ''' <summary>
    ''' Read only by the tcType 1 and 3 builders, as the width of the outer edge they draw.
    ''' </summary>
    Public txtcMWidth As Integer    '上下透橱的上透橱宽度
    ''' <summary>
    ''' Label height before bili and Scaling. Zero makes drawMcd and drawZuHeMcd exit before any
    ''' text or geometry is produced.
    ''' </summary>
    Public higth As Double = 3.5
    ''' <summary>
    ''' Integer multiplier on higth for the label size only; geometry ignores it.
    ''' </summary>
    Public bili As Integer = 1
    ''' <summary>
    ''' When this is Nothing or empty, the label is skipped but the geometry is still built.
    ''' </summary>
    Public mstr As String     '标识内容
    Public textType As String
    ''' <summary>
    ''' Key into DxfInto.tchWallCol. When the key is not found, every builder falls back to a
    ''' thickness of 200.
    ''' </summary>
    Public ontheWall As String
    ''' <summary>
    ''' Children drawn by the grouped paths. Each child's own anchor, width, angle, wall key and
    ''' tcType feed the builders, while the parent's mType chooses which builder runs.
    ''' </summary>
    Public mcds As TCH_OPENING()
    ''' <summary>
    ''' Switches to the grouped paths that walk mcds. In those paths this object supplies the label,
    ''' layer, pen and mType, and its own first anchor is not drawn.
    ''' </summary>
    Public isZuheMcd As Boolean = False



    ''' <summary>
    ''' Entry point without a block insert. Coordinates are drawing-space values mapped by Scaling
    ''' and then shifted by dx, dy.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If isZuheMcd Then
            drawZuHeMcd(cad, dx, dy, Scaling)
        Else
            drawMcd(cad, dx, dy, Scaling)
        End If
    End Sub

    ''' <summary>
    ''' Renders one opening. It resolves the layer and pen, emits the label as its own record, then
    ''' builds geometry for mType and hands it to AddUnion under a second record. Both early exits
    ''' (unregistered layer, pen refused) return before any id is taken from the counter.
    ''' </summary>
    Public Sub drawMcd(ByVal cad As CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If higth = 0 Then Exit Sub

        Dim p1 As PointDouble
        Dim p2 As PointDouble
        p1.X = x10 * Scaling + dx
        p1.Y = y20 * Scaling + dy
        p2.X = x11 * Scaling + dx
        p2.Y = y21 * Scaling + dy
        Dim fileno As Integer
        ' Layers are looked up by name in LoadCADClass.fnos. An entity whose layer is not there is
        ' skipped without error.
        If LoadCADClass.fnos.Contains(layerName) Then
            fileno = LoadCADClass.fnos.Item(layerName)
        Else
            Exit Sub
        End If
        Dim penCode As Integer = 1
        ' The penCode variable passed here is the one stamped on both the text and the geometry
        ' below.
        If Not SetSrcGraphPen(cad, fileno, R, G, B, objWidth, penCode) Then
            Exit Sub
        End If

        If Not (mstr Is Nothing OrElse mstr.Length = 0) Then
            Dim txtsize As Double
            ' With the defaults higth 3.5 and bili 1, a Scaling of 2 gives a text size of 7.
            txtsize = higth * bili * Scaling
            Dim txtobj As New TextObjectBlock
            ' The GraphicsPath only measures how large mstr renders at txtsize. It and the
            ' FontFamily are disposed right after GetBounds, and only the bounds rectangle is
            ' kept.
            Dim ts As New Drawing2D.GraphicsPath
            Dim ff As New FontFamily("arial")
            ts.AddString(mstr, ff, 2, CSng(txtsize), New Point(0, 0), StringFormat.GenericDefault)
            Dim tsbound As RectangleF = ts.GetBounds
            ts.Dispose()
            ff.Dispose()

            '添加文字
            Dim txPt As PointDouble
            ' Moving left by half the measured width and up by half the height, then rotating
            ' about p2, centres the text on p2 along the opening's direction. For example, bounds
            ' of 20 by 7 at p2 (100, 50) give (90, 53.5) before rotation.
            txPt.X = p2.X - tsbound.Width * 0.5
            txPt.Y = p2.Y + tsbound.Height * 0.5
            ComponentMath.RotatePoint(txPt, angle, p2)
            Dim trec As New GraphyRec
            ' The counter is shared and incremented before use, so each record gets an id one
            ' above the last issued. The label record and the geometry record each take one.
            LoadCADClass.cadfid += 1
            trec.fid = LoadCADClass.cadfid
            trec.status = 0
            trec.caption = mstr

            CType(txtobj, GraphicsBlock).PenCode = penCode
            txtobj.TextSize = txtsize
            txtobj.TextStr = trec.caption
            txtobj.X = txPt.X
            txtobj.Y = txPt.Y
            ' The text gets the complement of the opening angle, so an opening angle of 90 gives a
            ' text angle of 270.
            txtobj.Angle = 360 - angle
            cad.AppendObject(fileno, txtobj, trec)

        End If

        '添加填充

        Dim tgrec As New GraphyRec
        ' The geometry id is taken before the builders run, so it is used up even when the chosen
        ' case adds nothing.
        LoadCADClass.cadfid += 1
        tgrec.fid = LoadCADClass.cadfid
        tgrec.status = 0

        ' Both arrays start as Nothing. Each builder grows them with ReDim Preserve and writes
        ' only into the new tail, which is what lets the grouped paths call builders repeatedly on
        ' the same arrays.
        Dim lineobjs() As PolyLineBlock = Nothing
        Dim arcobjs() As ArcBlock = Nothing

        ' Me is passed as the opening, so the builder reads this object's width, angle, wall key
        ' and tcType. Only p1 arrives already scaled and shifted.
        Select Case mType
            Case 0
                GetMobjs(p1, Me, lineobjs, arcobjs)
            Case 1
                GetCobjs(p1, Me, lineobjs, arcobjs)
            Case 2
                GetDobjs(p1, Me, lineobjs, arcobjs)
            Case 3
            Case 4
                GetTCobjs(p1, Me, lineobjs, arcobjs)
            Case 5
            Case 6
                GetMLCobjs(p1, Me, lineobjs, arcobjs)
            Case 7

        End Select
        ' Everything built for this opening reaches AddUnion in one call under tgrec. Every draw
        ' path passes the final argument as 0.
        GraphyClass.AddUnion(fileno, tgrec, cad, lineobjs, arcobjs, penCode, 0)
    End Sub


    ''' <summary>
    ''' Builds three points: pt2 and pt3 at the ends, and pt4 a distance mWidth from pt2 in
    ''' direction 90. It then adds a line from pt2 to pt3, a line from pt2 to pt4, and an arc
    ''' centred on pt2 joining the two. pt4 is stepped from pt2 before rotation, so rotating all
    ''' three about pt1 keeps them in the same layout.
    ''' </summary>
    Private Sub GetMobjs(ByVal pt1 As PointDouble, ByVal mcd As TCH_OPENING, ByRef lineobjs() As PolyLineBlock, ByRef arcobjs() As ArcBlock)
        Dim pt3 As PointDouble
        Dim pt4 As PointDouble

        Dim pt2 As PointDouble = ComponentMath.GetExtendPt(pt1, 0, mcd.mWidth * 0.5)
        pt3 = ComponentMath.GetExtendPt(pt1, 180, mcd.mWidth * 0.5)
        pt4 = ComponentMath.GetExtendPt(pt2, 90, mcd.mWidth)

        ComponentMath.RotatePoint(pt2, mcd.angle, pt1)
        ComponentMath.RotatePoint(pt3, mcd.angle, pt1)
        ComponentMath.RotatePoint(pt4, mcd.angle, pt1)

        ' ReDim takes an upper bound, not a count. ReDim lineobjs(1) makes two slots, and ReDim
        ' Preserve to Length + 1 adds two, so an array of 6 becomes 8 and the new lines land in
        ' indexes 6 and 7.
        If lineobjs Is Nothing Then
            ReDim lineobjs(1)
        Else
            ReDim Preserve lineobjs(lineobjs.Length + 1)
        End If


        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pt2, pt3)
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pt2, pt4)

        ' Arc angles are taken from the rotated points, so the arc turns with the opening. It runs
        ' from pt4's direction to pt3's direction as GetLineAngle measures them about pt2.
        Dim startAngle As Double = ComponentMath.GetLineAngle(pt4, pt2)
        Dim endAngle As Double = ComponentMath.GetLineAngle(pt3, pt2)

        ' ReDim Preserve arcobjs(arcobjs.Length) adds exactly one slot, because the new upper
        ' bound equals the old count.
        If arcobjs Is Nothing Then
            ReDim arcobjs(0)
        Else
            ReDim Preserve arcobjs(arcobjs.Length)
        End If
        arcobjs(arcobjs.Length - 1) = GraphyClass.ArcObj(pt2, mcd.mWidth, startAngle, endAngle)

    End Sub

    ''' <summary>
    ''' Builds a strip of four copies of the end-to-end segment, offset by plus and minus half and
    ''' plus and minus a quarter of the wall thickness. A line at each end joins the two outermost
    ''' copies.
    ''' </summary>
    Private Sub GetCobjs(ByVal pt1 As PointDouble, ByVal mcd As TCH_OPENING, ByRef lineobjs() As PolyLineBlock, ByRef arcobjs() As ArcBlock)
        Dim pts(7) As PointDouble

        ' Thickness is leftWidth plus rightWidth of the wall stored under ontheWall. The same
        ' lookup and the same fallback of 200 appear in every builder except GetMobjs.
        Dim walllength As Integer = 200
        If DxfInto.tchWallCol.Contains(mcd.ontheWall) Then
            Dim twall As TCH_WALL = DxfInto.tchWallCol.Item(mcd.ontheWall)
            walllength = twall.leftWidth + twall.rightWidth
        End If
        Dim p2 As PointDouble = ComponentMath.GetExtendPt(pt1, 0, mcd.mWidth * 0.5)
        Dim p3 As PointDouble = ComponentMath.GetExtendPt(pt1, 180, mcd.mWidth * 0.5)
        ComponentMath.RotatePoint(p2, mcd.angle, pt1)
        ComponentMath.RotatePoint(p3, mcd.angle, pt1)
        ' All four pairs start as copies of the same two ends. They differ only by the signed
        ' amount each is given to MoveByCross below.
        pts(0) = p2
        pts(1) = p3
        pts(2) = p2
        pts(3) = p3
        pts(4) = p2
        pts(5) = p3
        pts(6) = p2
        pts(7) = p3

        ' A wall of 240 gives offsets of +120, -120, +60 and -60. CInt rounds halves to even, so a
        ' quarter of 250, which is 62.5, becomes 62, while half of it is 125.
        ComponentMath.MoveByCross(pts(0), pts(1), CInt(walllength * 0.5))
        ComponentMath.MoveByCross(pts(2), pts(3), -CInt(walllength * 0.5))
        ComponentMath.MoveByCross(pts(4), pts(5), CInt(walllength * 0.25))
        ComponentMath.MoveByCross(pts(6), pts(7), -CInt(walllength * 0.25))

        ' Six slots are added. The writes from Length - 1 down to Length - 6 fill exactly the new
        ' tail, so lines already in the array stay untouched.
        If lineobjs Is Nothing Then
            ReDim lineobjs(5)
        Else
            ReDim Preserve lineobjs(lineobjs.Length + 5)
        End If
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pts(0), pts(1))
        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pts(2), pts(3))
        lineobjs(lineobjs.Length - 3) = GraphyClass.LineObj(pts(4), pts(5))
        lineobjs(lineobjs.Length - 4) = GraphyClass.LineObj(pts(6), pts(7))
        lineobjs(lineobjs.Length - 5) = GraphyClass.LineObj(pts(0), pts(2))
        lineobjs(lineobjs.Length - 6) = GraphyClass.LineObj(pts(1), pts(3))

    End Sub


    ''' <summary>
    ''' Builds the segment between the two ends, plus one line across each end joining its plus and
    ''' minus half-thickness copies. There are no long lines along the wall sides.
    ''' </summary>
    Private Sub GetDobjs(ByVal pt1 As PointDouble, ByVal mcd As TCH_OPENING, ByRef lineobjs() As PolyLineBlock, ByRef arcobjs() As ArcBlock)
        Dim pts(3) As PointDouble

        Dim walllength As Integer = 200
        If DxfInto.tchWallCol.Contains(mcd.ontheWall) Then
            Dim twall As TCH_WALL = DxfInto.tchWallCol.Item(mcd.ontheWall)
            walllength = twall.leftWidth + twall.rightWidth
        End If
        Dim p2 As PointDouble = ComponentMath.GetExtendPt(pt1, 0, mcd.mWidth * 0.5)
        Dim p3 As PointDouble = ComponentMath.GetExtendPt(pt1, 180, mcd.mWidth * 0.5)
        ComponentMath.RotatePoint(p2, mcd.angle, pt1)
        ComponentMath.RotatePoint(p3, mcd.angle, pt1)
        pts(0) = p2
        pts(1) = p3
        pts(2) = p2
        pts(3) = p3

        ComponentMath.MoveByCross(pts(0), pts(1), CInt(walllength * 0.5))
        ComponentMath.MoveByCross(pts(2), pts(3), -CInt(walllength * 0.5))

        ' ReDim lineobjs(2) makes three slots, which matches the three lines written below.
        If lineobjs Is Nothing Then
            ReDim lineobjs(2)
        Else
            ReDim Preserve lineobjs(lineobjs.Length + 2)
        End If
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pts(0), pts(2))
        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pts(1), pts(3))
        lineobjs(lineobjs.Length - 3) = GraphyClass.LineObj(p2, p3)

    End Sub

    ''' <summary>
    ''' p3 is the end on the direction-0 side, p2 lies mlcMWidth back from p3, and mcdpt is the
    ''' other end. A four-line strip runs from mcdpt to p2, and a line and an arc pivot on p3. For
    ''' mWidth 1000 and mlcMWidth 800, the strip covers 200 and the pivoting part covers 800.
    ''' </summary>
    Private Sub GetMLCobjs(ByVal pt1 As PointDouble, ByVal mcd As TCH_OPENING, ByRef lineobjs() As PolyLineBlock, ByRef arcobjs() As ArcBlock)
        Dim pts(7) As PointDouble

        Dim walllength As Integer = 200
        If DxfInto.tchWallCol.Contains(mcd.ontheWall) Then
            Dim twall As TCH_WALL = DxfInto.tchWallCol.Item(mcd.ontheWall)
            walllength = twall.leftWidth + twall.rightWidth
        End If

        ' p2 and p4 are stepped from p3 before any rotation. Rotating all four points about pt1
        ' afterwards keeps their relative layout.
        Dim p3 As PointDouble = ComponentMath.GetExtendPt(pt1, 0, mcd.mWidth * 0.5)
        Dim p2 As PointDouble = ComponentMath.GetExtendPt(p3, 180, mcd.mlcMWidth)
        Dim p4 As PointDouble = ComponentMath.GetExtendPt(p3, 90, mcd.mlcMWidth)
        Dim mcdpt As PointDouble = ComponentMath.GetExtendPt(pt1, 180, mcd.mWidth * 0.5)

        ComponentMath.RotatePoint(p3, mcd.angle, pt1)
        ComponentMath.RotatePoint(p2, mcd.angle, pt1)
        ComponentMath.RotatePoint(p4, mcd.angle, pt1)
        ComponentMath.RotatePoint(mcdpt, mcd.angle, pt1)

        pts(0) = p2
        pts(1) = mcdpt
        pts(2) = p2
        pts(3) = mcdpt
        pts(4) = p2
        pts(5) = mcdpt
        pts(6) = p2
        pts(7) = mcdpt
        ComponentMath.MoveByCross(pts(0), pts(1), CInt(walllength * 0.5))
        ComponentMath.MoveByCross(pts(2), pts(3), -CInt(walllength * 0.5))
        ComponentMath.MoveByCross(pts(4), pts(5), CInt(walllength * 0.25))
        ComponentMath.MoveByCross(pts(6), pts(7), -CInt(walllength * 0.25))

        ' Eight slots: four strip lines, two end caps, then the line from p3 to p2 and the line
        ' from p3 to p4.
        If lineobjs Is Nothing Then
            ReDim lineobjs(7)
        Else
            ReDim Preserve lineobjs(lineobjs.Length + 7)
        End If
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pts(0), pts(1))
        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pts(2), pts(3))
        lineobjs(lineobjs.Length - 3) = GraphyClass.LineObj(pts(4), pts(5))
        lineobjs(lineobjs.Length - 4) = GraphyClass.LineObj(pts(6), pts(7))
        lineobjs(lineobjs.Length - 5) = GraphyClass.LineObj(pts(0), pts(2))
        lineobjs(lineobjs.Length - 6) = GraphyClass.LineObj(pts(1), pts(3))
        lineobjs(lineobjs.Length - 7) = GraphyClass.LineObj(p3, p2)
        lineobjs(lineobjs.Length - 8) = GraphyClass.LineObj(p3, p4)


        ' The angles are measured about p3 on the rotated points, so the arc follows the opening
        ' angle.
        Dim startAngle As Double = ComponentMath.GetLineAngle(p4, p3)
        Dim endAngle As Double = ComponentMath.GetLineAngle(p2, p3)

        If arcobjs Is Nothing Then
            ReDim arcobjs(0)
        Else
            ReDim Preserve arcobjs(arcobjs.Length)
        End If
        ' The arc is centred on p3 with radius mlcMWidth and runs from p4's direction to p2's
        ' direction.
        arcobjs(arcobjs.Length - 1) = GraphyClass.ArcObj(p3, mcd.mlcMWidth, startAngle, endAngle)


    End Sub

    ''' <summary>
    ''' Routes on the tcType of the opening it is given. In the grouped paths, each child's own
    ''' tcType therefore decides its outline.
    ''' </summary>
    Private Sub GetTCobjs(ByVal pt1 As PointDouble, ByVal mcd As TCH_OPENING, ByRef lineobjs() As PolyLineBlock, ByRef arcobjs() As ArcBlock)
        Select Case mcd.tcType
            Case 1          '透橱
                GetTXTCobjs(pt1, mcd, lineobjs, arcobjs)
            Case 2          '三角
                GetSJxTCobjs(pt1, mcd, lineobjs, arcobjs)
            Case 3
                GetTXTCobjs(pt1, mcd, lineobjs, arcobjs)
            Case 4
                GetJxTCobjs(pt1, mcd, lineobjs, arcobjs)
        End Select

    End Sub
    ''' <summary>
    ''' Draws two full-width lines at plus and minus half the wall, then an outer edge of width
    ''' txtcMWidth set mlcMWidth past the negative-side line, joined to that line's ends. With wall
    ''' 200, mWidth 1000, txtcMWidth 600 and mlcMWidth 300, the outer edge is 600 long at offset
    ''' -400, and the joining lines run from width 1000 to width 600.
    ''' </summary>
    Private Sub GetTXTCobjs(ByVal pt1 As PointDouble, ByVal mcd As TCH_OPENING, ByRef lineobjs() As PolyLineBlock, ByRef arcobjs() As ArcBlock)
        Dim pts(7) As PointDouble

        Dim walllength As Integer = 200
        If DxfInto.tchWallCol.Contains(mcd.ontheWall) Then
            Dim twall As TCH_WALL = DxfInto.tchWallCol.Item(mcd.ontheWall)
            walllength = twall.leftWidth + twall.rightWidth
        End If
        Dim p2 As PointDouble = ComponentMath.GetExtendPt(pt1, 0, mcd.mWidth * 0.5)
        Dim p3 As PointDouble = ComponentMath.GetExtendPt(pt1, 180, mcd.mWidth * 0.5)
        ComponentMath.RotatePoint(p2, mcd.angle, pt1)
        ComponentMath.RotatePoint(p3, mcd.angle, pt1)
        pts(0) = p2
        pts(1) = p3
        pts(2) = p2
        pts(3) = p3

        ComponentMath.MoveByCross(pts(0), pts(1), CInt(walllength * 0.5))
        ComponentMath.MoveByCross(pts(2), pts(3), -CInt(walllength * 0.5))

        If lineobjs Is Nothing Then
            ReDim lineobjs(1)
        Else
            ReDim Preserve lineobjs(lineobjs.Length + 1)
        End If
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pts(0), pts(1))
        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pts(2), pts(3))

        ' p2 and p3 are rebuilt here for the outer edge. pts(2) and pts(3) still hold the
        ' negative-side line's ends, which the joining lines need.
        p2 = ComponentMath.GetExtendPt(pt1, 0, mcd.txtcMWidth * 0.5)
        p3 = ComponentMath.GetExtendPt(pt1, 180, mcd.txtcMWidth * 0.5)
        ComponentMath.RotatePoint(p2, mcd.angle, pt1)
        ComponentMath.RotatePoint(p3, mcd.angle, pt1)

        ' The sign of this offset matches the -half offset given to pts(2) and pts(3), so the
        ' outer edge lies beyond that line on the same side.
        Dim pst(1) As PointDouble
        pst(0) = p2
        pst(1) = p3
        ComponentMath.MoveByCross(pst(0), pst(1), -(CInt(walllength * 0.5) + mcd.mlcMWidth))

        ' The second growth adds three slots. It relies on lineobjs being non-Nothing, which the
        ' first ReDim above guarantees.
        ReDim Preserve lineobjs(lineobjs.Length + 2)
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pst(0), pst(1))
        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pst(0), pts(2))
        lineobjs(lineobjs.Length - 3) = GraphyClass.LineObj(pst(1), pts(3))

    End Sub

    ''' <summary>
    ''' Same outline as the tcType 1 builder, except that the outer edge keeps the full mWidth. It
    ''' is therefore as wide as the wall lines.
    ''' </summary>
    Private Sub GetJxTCobjs(ByVal pt1 As PointDouble, ByVal mcd As TCH_OPENING, ByRef lineobjs() As PolyLineBlock, ByRef arcobjs() As ArcBlock)
        Dim pts(7) As PointDouble

        Dim walllength As Integer = 200
        If DxfInto.tchWallCol.Contains(mcd.ontheWall) Then
            Dim twall As TCH_WALL = DxfInto.tchWallCol.Item(mcd.ontheWall)
            walllength = twall.leftWidth + twall.rightWidth
        End If

        Dim p2 As PointDouble = ComponentMath.GetExtendPt(pt1, 0, mcd.mWidth * 0.5)
        Dim p3 As PointDouble = ComponentMath.GetExtendPt(pt1, 180, mcd.mWidth * 0.5)

        ComponentMath.RotatePoint(p2, mcd.angle, pt1)
        ComponentMath.RotatePoint(p3, mcd.angle, pt1)

        pts(0) = p2
        pts(1) = p3
        pts(2) = p2
        pts(3) = p3

        ComponentMath.MoveByCross(pts(0), pts(1), CInt(walllength * 0.5))
        ComponentMath.MoveByCross(pts(2), pts(3), -CInt(walllength * 0.5))

        If lineobjs Is Nothing Then
            ReDim lineobjs(1)
        Else
            ReDim Preserve lineobjs(lineobjs.Length + 1)
        End If
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pts(0), pts(1))
        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pts(2), pts(3))

        ' pst starts from p2 and p3, which are already rotated, so no second rotation is needed
        ' here.
        Dim pst(1) As PointDouble
        pst(0) = p2
        pst(1) = p3
        ComponentMath.MoveByCross(pst(0), pst(1), -(CInt(walllength * 0.5) + mcd.mlcMWidth))


        ReDim Preserve lineobjs(lineobjs.Length + 2)
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pst(0), pst(1))
        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pst(0), pts(2))
        lineobjs(lineobjs.Length - 3) = GraphyClass.LineObj(pst(1), pts(3))
    End Sub
    ''' <summary>
    ''' Adds both wall lines, then closes the negative-side line into a triangle with one apex, p1.
    ''' Before rotation, p1 is placed in direction 90 from pt1 at half the wall plus mlcMWidth.
    ''' </summary>
    Private Sub GetSJxTCobjs(ByVal pt1 As PointDouble, ByVal mcd As TCH_OPENING, ByRef lineobjs() As PolyLineBlock, ByRef arcobjs() As ArcBlock)
        Dim pts(7) As PointDouble

        Dim walllength As Integer = 200
        If DxfInto.tchWallCol.Contains(mcd.ontheWall) Then
            Dim twall As TCH_WALL = DxfInto.tchWallCol.Item(mcd.ontheWall)
            walllength = twall.leftWidth + twall.rightWidth
        End If
        Dim p2 As PointDouble = ComponentMath.GetExtendPt(pt1, 0, mcd.mWidth * 0.5)
        Dim p3 As PointDouble = ComponentMath.GetExtendPt(pt1, 180, mcd.mWidth * 0.5)
        ' The apex distance rounds half the wall with CInt, so a wall of 250 with mlcMWidth 300
        ' gives 125 + 300 = 425.
        Dim p1 As PointDouble = ComponentMath.GetExtendPt(pt1, 90, CInt(walllength * 0.5) + mcd.mlcMWidth)
        ComponentMath.RotatePoint(p2, mcd.angle, pt1)
        ComponentMath.RotatePoint(p3, mcd.angle, pt1)
        ComponentMath.RotatePoint(p1, mcd.angle, pt1)
        pts(0) = p2
        pts(1) = p3
        pts(2) = p2
        pts(3) = p3

        ComponentMath.MoveByCross(pts(0), pts(1), CInt(walllength * 0.5))
        ComponentMath.MoveByCross(pts(2), pts(3), -CInt(walllength * 0.5))

        ' Four slots: the two wall lines and the two sides meeting at p1.
        If lineobjs Is Nothing Then
            ReDim lineobjs(3)
        Else
            ReDim Preserve lineobjs(lineobjs.Length + 3)
        End If
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pts(0), pts(1))
        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pts(2), pts(3))
        lineobjs(lineobjs.Length - 3) = GraphyClass.LineObj(pts(2), p1)
        lineobjs(lineobjs.Length - 4) = GraphyClass.LineObj(pts(3), p1)

    End Sub

    ''' <summary>
    ''' Grouped form of drawMcd. The checks and the label are the same. Then every child in mcds is
    ''' built at its own first anchor into shared arrays, and the whole set goes to AddUnion as one
    ''' record.
    ''' </summary>
    Public Sub drawZuHeMcd(ByVal cad As CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If higth = 0 Then Exit Sub

        Dim p1 As PointDouble
        Dim p2 As PointDouble
        p1.X = x10 * Scaling + dx
        p1.Y = y20 * Scaling + dy
        p2.X = x11 * Scaling + dx
        p2.Y = y21 * Scaling + dy
        Dim fileno As Integer
        If LoadCADClass.fnos.Contains(layerName) Then
            fileno = LoadCADClass.fnos.Item(layerName)
        Else
            Exit Sub
        End If
        Dim penCode As Integer = 1
        If Not SetSrcGraphPen(cad, fileno, R, G, B, objWidth, penCode) Then
            Exit Sub
        End If

        If Not (mstr Is Nothing OrElse mstr.Length = 0) Then
            Dim txtsize As Double
            txtsize = higth * bili * Scaling
            Dim txtobj As New TextObjectBlock
            Dim ts As New Drawing2D.GraphicsPath
            Dim ff As New FontFamily("arial")
            ts.AddString(mstr, ff, 2, CSng(txtsize), New Point(0, 0), StringFormat.GenericDefault)
            Dim tsbound As RectangleF = ts.GetBounds
            ts.Dispose()
            ff.Dispose()

            '添加文字
            Dim txPt As PointDouble
            txPt.X = p2.X - tsbound.Width * 0.5
            txPt.Y = p2.Y + tsbound.Height * 0.5
            ComponentMath.RotatePoint(txPt, angle, p2)
            Dim trec As New GraphyRec
            LoadCADClass.cadfid += 1
            trec.fid = LoadCADClass.cadfid
            trec.status = 0
            trec.caption = mstr

            CType(txtobj, GraphicsBlock).PenCode = penCode
            txtobj.TextSize = txtsize
            txtobj.TextStr = trec.caption
            txtobj.X = txPt.X
            txtobj.Y = txPt.Y
            txtobj.Angle = 360 - angle
            cad.AppendObject(fileno, txtobj, trec)

        End If

        '添加填充

        Dim tgrec As New GraphyRec
        LoadCADClass.cadfid += 1
        tgrec.fid = LoadCADClass.cadfid
        tgrec.status = 0

        Dim lineobjs() As PolyLineBlock = Nothing
        Dim arcobjs() As ArcBlock = Nothing

        Dim tmc As TCH_OPENING
        ' This exit comes after the label and the geometry id have been issued. An empty group
        ' therefore still leaves its label in the drawing, but no geometry and no AddUnion call.
        If mcds Is Nothing OrElse mcds.Length = 0 Then Exit Sub
        For ii = 0 To mcds.Length - 1
            tmc = mcds(ii)
            ' Only p1 is replaced for each child, using the same Scaling and dx, dy as the parent.
            ' p2, and with it the label, stays on the parent's second anchor.
            p1.X = tmc.x10 * Scaling + dx
            p1.Y = tmc.y20 * Scaling + dy
            ' The switch reads this object's mType, not the child's. Every child gets the builder
            ' the parent selects, while the builder reads the child's width, angle, wall and
            ' tcType.
            Select Case mType
                Case 7

                Case 0

                    GetMobjs(p1, tmc, lineobjs, arcobjs)
                Case 1
                    GetCobjs(p1, tmc, lineobjs, arcobjs)
                Case 2
                    GetDobjs(p1, tmc, lineobjs, arcobjs)
                Case 3
                Case 4
                    ' mcds(ii) is the same object as tmc, so this case reads the same child as the
                    ' others.
                    GetTCobjs(p1, mcds(ii), lineobjs, arcobjs)
                Case 5
                Case 6
                    GetMLCobjs(p1, tmc, lineobjs, arcobjs)
                Case 7

            End Select
        Next

        ' A single AddUnion call covers all children, so the whole group shares the one tgrec id.
        GraphyClass.AddUnion(fileno, tgrec, cad, lineobjs, arcobjs, penCode, 0)
    End Sub

    ''' <summary>
    ''' Entry point for an opening inside a block. The insert supplies the block name, layer, angle,
    ''' scales and position used to map block-local points.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If isZuheMcd Then
            DrawZuMcdbYInsert(cad, insert, dx, dy, Scaling)
        Else
            DrawMcdbYInsert(cad, insert, dx, dy, Scaling)
        End If
    End Sub

    ''' <summary>
    ''' Grouped render through a block insert. It exits when the insert's block is not in
    ''' DxfInto.BlocksCol, because every point mapping reads that block's base point. The layer
    ''' comes from the insert, not from the entity.
    ''' </summary>
    Public Sub DrawZuMcdbYInsert(ByVal cad As CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If Not DxfInto.BlocksCol.Contains(insert.BlockName) Then Exit Sub
        '添加图层

        Dim fileno As Integer
        If LoadCADClass.fnos.Contains(insert.layerName) Then
            fileno = LoadCADClass.fnos.Item(insert.layerName)
        Else
            Exit Sub
        End If
        Dim penCode As Integer = 1
        If Not SetSrcGraphPen(cad, fileno, R, G, B, objWidth, penCode) Then
            Exit Sub
        End If
        ' The anchors stay block-local here. Each built point is mapped on its own after its local
        ' rotation.
        Dim p1 As New PointDouble(x10, y20)
        Dim p2 As New PointDouble(x11, y21)

        '添加标注
        If Not (mstr Is Nothing OrElse mstr.Length = 0) Then
            Dim txtsize As Double
            txtsize = higth * bili * Scaling
            Dim txtobj As New TextObjectBlock
            Dim ts As New Drawing2D.GraphicsPath
            Dim ff As New FontFamily("arial")
            ts.AddString(mstr, ff, 2, CSng(txtsize), New Point(0, 0), StringFormat.GenericDefault)
            Dim tsbound As RectangleF = ts.GetBounds
            ts.Dispose()
            ff.Dispose()

            '添加文字
            Dim txPt As PointDouble
            txPt.X = p2.X - tsbound.Width * 0.5
            txPt.Y = p2.Y + tsbound.Height * 0.5
            ComponentMath.RotatePoint(txPt, angle, p2)
            ' The label point is passed to RoatScalPt with the insert's angle and scales and the
            ' block's base point. It is then moved so the base point lands on the insert position,
            ' and finally mapped by Scaling and dx, dy. For base (10, 0), insert at (100, 50),
            ' Scaling 2 and dx, dy of 0, a point left at (15, 5) becomes (210, 110).
            RoatScalPt(txPt, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
            txPt.X = (txPt.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * Scaling + dx
            txPt.Y = (txPt.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy

            Dim trec As New GraphyRec
            LoadCADClass.cadfid += 1
            trec.fid = LoadCADClass.cadfid
            ' In insert mode, both records carry the block's id in status, where the non-insert
            ' paths use 0.
            trec.status = CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).id
            trec.caption = mstr

            CType(txtobj, GraphicsBlock).PenCode = penCode
            txtobj.TextSize = txtsize
            txtobj.TextStr = trec.caption
            txtobj.X = txPt.X
            txtobj.Y = txPt.Y
            ' The label turns with the opening and with the insert.
            txtobj.Angle = 360 - (angle + insert.Angle)
            cad.AppendObject(fileno, txtobj, trec)
        End If


        Dim tgrec As New GraphyRec
        LoadCADClass.cadfid += 1
        tgrec.fid = LoadCADClass.cadfid
        tgrec.status = CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).id

        Dim lineobjs() As PolyLineBlock = Nothing
        Dim arcobjs() As ArcBlock = Nothing

        Dim tmc As TCH_OPENING
        ' As in drawZuHeMcd, an empty group still leaves its label, and the issued geometry id
        ' goes unused.
        If mcds Is Nothing OrElse mcds.Length = 0 Then Exit Sub
        For ii = 0 To mcds.Length - 1
            tmc = mcds(ii)
            ' Child anchors are taken raw because the insert builders apply the whole mapping to
            ' each built point.
            p1.X = tmc.x10
            p1.Y = tmc.y20
            Select Case mType
                Case 7

                Case 0

                    GetMobjsbyinsert(p1, tmc, lineobjs, arcobjs, insert, Scaling)
                Case 1
                    GetCobjsbyinsert(p1, tmc, lineobjs, arcobjs, insert, Scaling)
                Case 2
                    GetDobjsbyinsert(p1, tmc, lineobjs, arcobjs, insert, Scaling)
                Case 3
                Case 4
                    GetTCobjsbyinsert(p1, mcds(ii), lineobjs, arcobjs, insert, Scaling)
                Case 5
                Case 6
                    GetMLCobjsbyinsert(p1, tmc, lineobjs, arcobjs, insert, Scaling)
                Case 7

            End Select

        Next

        GraphyClass.AddUnion(fileno, tgrec, cad, lineobjs, arcobjs, penCode, 0)
    End Sub


    ''' <summary>
    ''' Single-opening render through a block insert. It follows the same order as drawMcd: block
    ''' and layer checks, pen, label, then one geometry record. The layer comes from the insert, and
    ''' every point goes through the insert mapping.
    ''' </summary>
    Public Sub DrawMcdbYInsert(ByVal cad As CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If Not DxfInto.BlocksCol.Contains(insert.BlockName) Then Exit Sub


        Dim p1 As New PointDouble(x10, y20)
        Dim p2 As New PointDouble(x11, y21)

        '添加图层
        Dim fileno As Integer
        If LoadCADClass.fnos.Contains(insert.layerName) Then
            fileno = LoadCADClass.fnos.Item(insert.layerName)
        Else
            Exit Sub
        End If
        Dim penCode As Integer = 1
        If Not SetSrcGraphPen(cad, fileno, R, G, B, objWidth, penCode) Then
            Exit Sub
        End If

        '添加标注
        If Not (mstr Is Nothing OrElse mstr.Length = 0) Then
            Dim txtsize As Double
            txtsize = higth * bili * Scaling
            Dim txtobj As New TextObjectBlock
            Dim ts As New Drawing2D.GraphicsPath
            Dim ff As New FontFamily("arial")
            ts.AddString(mstr, ff, 2, CSng(txtsize), New Point(0, 0), StringFormat.GenericDefault)
            Dim tsbound As RectangleF = ts.GetBounds
            ts.Dispose()
            ff.Dispose()

            '添加文字
            Dim txPt As PointDouble
            txPt.X = p2.X - tsbound.Width * 0.5
            txPt.Y = p2.Y + tsbound.Height * 0.5
            ComponentMath.RotatePoint(txPt, angle, p2)
            RoatScalPt(txPt, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
            txPt.X = (txPt.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * Scaling + dx
            txPt.Y = (txPt.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy

            Dim trec As New GraphyRec
            LoadCADClass.cadfid += 1
            trec.fid = LoadCADClass.cadfid
            trec.status = CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).id
            trec.caption = mstr

            CType(txtobj, GraphicsBlock).PenCode = penCode
            txtobj.TextSize = txtsize
            txtobj.TextStr = trec.caption
            txtobj.X = txPt.X
            txtobj.Y = txPt.Y
            txtobj.Angle = 360 - (angle + insert.Angle)
            cad.AppendObject(fileno, txtobj, trec)
        End If

        '添加填充
        Dim tgrec As New GraphyRec
        LoadCADClass.cadfid += 1
        tgrec.fid = LoadCADClass.cadfid
        tgrec.status = CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).id

        Dim lineobjs() As PolyLineBlock = Nothing
        Dim arcobjs() As ArcBlock = Nothing
        ' p1 is still block-local. Each builder does the mapping itself, so scaling p1 here would
        ' apply Scaling twice.
        Select Case mType
            Case 0
                GetMobjsbyinsert(p1, Me, lineobjs, arcobjs, insert, Scaling)
            Case 1
                GetCobjsbyinsert(p1, Me, lineobjs, arcobjs, insert, Scaling)
            Case 2
                GetDobjsbyinsert(p1, Me, lineobjs, arcobjs, insert, Scaling)
            Case 3
            Case 4
                GetTCobjsbyinsert(p1, Me, lineobjs, arcobjs, insert, Scaling)
            Case 5
            Case 6
                GetMLCobjsbyinsert(p1, Me, lineobjs, arcobjs, insert, Scaling)
            Case 7

        End Select

        GraphyClass.AddUnion(fileno, tgrec, cad, lineobjs, arcobjs, penCode, 0)
    End Sub

    ''' <summary>
    ''' Builds the same three points as GetMobjs in block space and rotates them about pt1. It then
    ''' maps each through the insert and the view transform before making the lines and the arc.
    ''' </summary>
    Private Sub GetMobjsbyinsert(ByVal pt1 As PointDouble, ByVal mcd As TCH_OPENING, ByRef lineobjs() As PolyLineBlock, ByRef arcobjs() As ArcBlock, ByVal insert As DXFInsert, ByVal scaling As Double)
        Dim pt3 As PointDouble
        Dim pt4 As PointDouble

        Dim pt2 As PointDouble = ComponentMath.GetExtendPt(pt1, 0, mcd.mWidth * 0.5) '门宽
        pt3 = ComponentMath.GetExtendPt(pt1, 180, mcd.mWidth * 0.5)
        pt4 = ComponentMath.GetExtendPt(pt2, 90, mcd.mWidth)

        ComponentMath.RotatePoint(pt2, mcd.angle, pt1)
        ComponentMath.RotatePoint(pt3, mcd.angle, pt1)
        ComponentMath.RotatePoint(pt4, mcd.angle, pt1)

        ' The mapping follows the local rotation, so the opening angle acts inside the block and
        ' the insert's angle is applied on top of it.
        RoatScalPt(pt2, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        pt2.X = (pt2.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        pt2.Y = (pt2.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        RoatScalPt(pt3, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        pt3.X = (pt3.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        pt3.Y = (pt3.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        RoatScalPt(pt4, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        pt4.X = (pt4.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        pt4.Y = (pt4.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy


        If lineobjs Is Nothing Then
            ReDim lineobjs(1)
        Else
            ReDim Preserve lineobjs(lineobjs.Length + 1)
        End If


        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pt2, pt3)
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pt2, pt4)


        ' Angles are measured on the mapped points, so they already include whatever RoatScalPt
        ' did to them.
        Dim startAngle As Double = ComponentMath.GetLineAngle(pt4, pt2)
        Dim endAngle As Double = ComponentMath.GetLineAngle(pt3, pt2)

        If arcobjs Is Nothing Then
            ReDim arcobjs(0)
        Else
            ReDim Preserve arcobjs(arcobjs.Length)
        End If
        ' The radius is taken from the transformed hinge and leaf end points.
        arcobjs(arcobjs.Length - 1) = GraphyClass.ArcObj(pt2, ComponentMath.CalcDistance(pt2, pt4), startAngle, endAngle)

    End Sub

    ''' <summary>
    ''' Only the two ends are mapped. The thickness offsets are applied afterwards to the mapped
    ''' points, so walllength is used in output units without Scaling or the insert scales.
    ''' </summary>
    Private Sub GetCobjsbyinsert(ByVal pt1 As PointDouble, ByVal mcd As TCH_OPENING, ByRef lineobjs() As PolyLineBlock, ByRef arcobjs() As ArcBlock, ByVal insert As DXFInsert, ByVal scaling As Double)
        Dim pts(7) As PointDouble

        Dim walllength As Integer = 200
        Dim twall As TCH_WALL
        If DxfInto.tchWallCol.Contains(mcd.ontheWall) Then
            twall = DxfInto.tchWallCol.Item(mcd.ontheWall)
            walllength = twall.leftWidth + twall.rightWidth
        End If


        Dim p2 As PointDouble = ComponentMath.GetExtendPt(pt1, 0, mcd.mWidth * 0.5)
        Dim p3 As PointDouble = ComponentMath.GetExtendPt(pt1, 180, mcd.mWidth * 0.5)


        ComponentMath.RotatePoint(p2, mcd.angle, pt1)
        ComponentMath.RotatePoint(p3, mcd.angle, pt1)


        RoatScalPt(p2, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        p2.X = (p2.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        p2.Y = (p2.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        RoatScalPt(p3, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        p3.X = (p3.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        p3.Y = (p3.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        pts(0) = p2
        pts(1) = p3
        pts(2) = p2
        pts(3) = p3
        pts(4) = p2
        pts(5) = p3
        pts(6) = p2
        pts(7) = p3

        ComponentMath.MoveByCross(pts(0), pts(1), CInt(walllength * 0.5))
        ComponentMath.MoveByCross(pts(2), pts(3), -CInt(walllength * 0.5))
        ComponentMath.MoveByCross(pts(4), pts(5), CInt(walllength * 0.25))
        ComponentMath.MoveByCross(pts(6), pts(7), -CInt(walllength * 0.25))

        If lineobjs Is Nothing Then
            ReDim lineobjs(5)
        Else
            ReDim Preserve lineobjs(lineobjs.Length + 5)
        End If
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pts(0), pts(1))
        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pts(2), pts(3))
        lineobjs(lineobjs.Length - 3) = GraphyClass.LineObj(pts(4), pts(5))
        lineobjs(lineobjs.Length - 4) = GraphyClass.LineObj(pts(6), pts(7))
        lineobjs(lineobjs.Length - 5) = GraphyClass.LineObj(pts(0), pts(2))
        lineobjs(lineobjs.Length - 6) = GraphyClass.LineObj(pts(1), pts(3))

    End Sub

    ''' <summary>
    ''' The centre line uses the mapped ends p2 and p3, and the end lines join their
    ''' thickness-offset copies.
    ''' </summary>
    Private Sub GetDobjsbyinsert(ByVal pt1 As PointDouble, ByVal mcd As TCH_OPENING, ByRef lineobjs() As PolyLineBlock, ByRef arcobjs() As ArcBlock, ByVal insert As DXFInsert, ByVal scaling As Double)
        Dim pts(3) As PointDouble

        Dim walllength As Integer = 200
        Dim twall As TCH_WALL
        If DxfInto.tchWallCol.Contains(mcd.ontheWall) Then
            twall = DxfInto.tchWallCol.Item(mcd.ontheWall)
            walllength = twall.leftWidth + twall.rightWidth
        End If


        Dim p2 As PointDouble = ComponentMath.GetExtendPt(pt1, 0, mcd.mWidth * 0.5)
        Dim p3 As PointDouble = ComponentMath.GetExtendPt(pt1, 180, mcd.mWidth * 0.5)


        ComponentMath.RotatePoint(p2, mcd.angle, pt1)
        ComponentMath.RotatePoint(p3, mcd.angle, pt1)


        RoatScalPt(p2, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        p2.X = (p2.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        p2.Y = (p2.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        RoatScalPt(p3, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        p3.X = (p3.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        p3.Y = (p3.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        pts(0) = p2
        pts(1) = p3
        pts(2) = p2
        pts(3) = p3

        ComponentMath.MoveByCross(pts(0), pts(1), CInt(walllength * 0.5))
        ComponentMath.MoveByCross(pts(2), pts(3), -CInt(walllength * 0.5))

        If lineobjs Is Nothing Then
            ReDim lineobjs(2)
        Else
            ReDim Preserve lineobjs(lineobjs.Length + 2)
        End If
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pts(0), pts(2))
        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pts(1), pts(3))
        lineobjs(lineobjs.Length - 3) = GraphyClass.LineObj(p2, p3)

    End Sub

    ''' <summary>
    ''' All four points are rotated about pt1 in block space, then each is mapped. Only after that
    ''' are the strip offsets added to the mapped p2 and mcdpt.
    ''' </summary>
    Private Sub GetMLCobjsbyinsert(ByVal pt1 As PointDouble, ByVal mcd As TCH_OPENING, ByRef lineobjs() As PolyLineBlock, ByRef arcobjs() As ArcBlock, ByVal insert As DXFInsert, ByVal scaling As Double)
        Dim pts(7) As PointDouble

        Dim walllength As Integer = 200
        Dim twall As TCH_WALL
        If DxfInto.tchWallCol.Contains(mcd.ontheWall) Then
            twall = DxfInto.tchWallCol.Item(mcd.ontheWall)
            walllength = twall.leftWidth + twall.rightWidth
        End If

        Dim p3 As PointDouble = ComponentMath.GetExtendPt(pt1, 0, mcd.mWidth * 0.5)
        Dim p2 As PointDouble = ComponentMath.GetExtendPt(p3, 180, mcd.mlcMWidth)
        Dim p4 As PointDouble = ComponentMath.GetExtendPt(p3, 90, mcd.mlcMWidth)
        Dim mcdpt As PointDouble = ComponentMath.GetExtendPt(pt1, 180, mcd.mWidth * 0.5)

        ComponentMath.RotatePoint(p3, mcd.angle, pt1)
        ComponentMath.RotatePoint(p2, mcd.angle, pt1)
        ComponentMath.RotatePoint(p4, mcd.angle, pt1)
        ComponentMath.RotatePoint(mcdpt, mcd.angle, pt1)

        RoatScalPt(p3, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        p3.X = (p3.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        p3.Y = (p3.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        RoatScalPt(p2, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        p2.X = (p2.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        p2.Y = (p2.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        RoatScalPt(p4, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        p4.X = (p4.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        p4.Y = (p4.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        RoatScalPt(mcdpt, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        mcdpt.X = (mcdpt.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        mcdpt.Y = (mcdpt.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        pts(0) = p2
        pts(1) = mcdpt
        pts(2) = p2
        pts(3) = mcdpt
        pts(4) = p2
        pts(5) = mcdpt
        pts(6) = p2
        pts(7) = mcdpt
        ComponentMath.MoveByCross(pts(0), pts(1), CInt(walllength * 0.5))
        ComponentMath.MoveByCross(pts(2), pts(3), -CInt(walllength * 0.5))
        ComponentMath.MoveByCross(pts(4), pts(5), CInt(walllength * 0.25))
        ComponentMath.MoveByCross(pts(6), pts(7), -CInt(walllength * 0.25))

        If lineobjs Is Nothing Then
            ReDim lineobjs(7)
        Else
            ReDim Preserve lineobjs(lineobjs.Length + 7)
        End If
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pts(0), pts(1))
        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pts(2), pts(3))
        lineobjs(lineobjs.Length - 3) = GraphyClass.LineObj(pts(4), pts(5))
        lineobjs(lineobjs.Length - 4) = GraphyClass.LineObj(pts(6), pts(7))
        lineobjs(lineobjs.Length - 5) = GraphyClass.LineObj(pts(0), pts(2))
        lineobjs(lineobjs.Length - 6) = GraphyClass.LineObj(pts(1), pts(3))
        lineobjs(lineobjs.Length - 7) = GraphyClass.LineObj(p3, p2)
        lineobjs(lineobjs.Length - 8) = GraphyClass.LineObj(p3, p4)


        Dim startAngle As Double = ComponentMath.GetLineAngle(p4, p3)
        Dim endAngle As Double = ComponentMath.GetLineAngle(p2, p3)

        If arcobjs Is Nothing Then
            ReDim arcobjs(0)
        Else
            ReDim Preserve arcobjs(arcobjs.Length)
        End If
        ' The radius is the mapped distance from p3 to p4, not mlcMWidth, so the arc stays
        ' attached to the mapped p4.
        arcobjs(arcobjs.Length - 1) = GraphyClass.ArcObj(p3, ComponentMath.CalcDistance(p3, p4), startAngle, endAngle)

    End Sub


    ''' <summary>
    ''' Same tcType routing as GetTCobjs, leading to the builders that map through the insert.
    ''' </summary>
    Private Sub GetTCobjsbyinsert(ByVal pt1 As PointDouble, ByVal mcd As TCH_OPENING, ByRef lineobjs() As PolyLineBlock, ByRef arcobjs() As ArcBlock, ByVal insert As DXFInsert, ByVal scaling As Double)
        Select Case mcd.tcType
            Case 1
                GetTXTCobjsByInsert(pt1, mcd, lineobjs, arcobjs, insert, scaling)
            Case 2
                GetSJxTCobjsbyinsert(pt1, mcd, lineobjs, arcobjs, insert, scaling)
            Case 3
                GetTXTCobjsByInsert(pt1, mcd, lineobjs, arcobjs, insert, scaling)
            Case 4
                GetJxTCobjsByInsert(pt1, mcd, lineobjs, arcobjs, insert, scaling)
        End Select

    End Sub

    ''' <summary>
    ''' Maps the full-width ends and offsets them to the two wall lines. It then maps a second pair
    ''' of ends, txtcMWidth wide, and offsets it past the negative-side line by half the wall plus
    ''' mlcMWidth, again after mapping.
    ''' </summary>
    Private Sub GetTXTCobjsByInsert(ByVal pt1 As PointDouble, ByVal mcd As TCH_OPENING, ByRef lineobjs() As PolyLineBlock, ByRef arcobjs() As ArcBlock, ByVal insert As DXFInsert, ByVal scaling As Double)
        Dim pts(7) As PointDouble

        Dim walllength As Integer = 200
        Dim twall As TCH_WALL
        If DxfInto.tchWallCol.Contains(mcd.ontheWall) Then
            twall = DxfInto.tchWallCol.Item(mcd.ontheWall)
            walllength = twall.leftWidth + twall.rightWidth
        End If


        Dim p2 As PointDouble = ComponentMath.GetExtendPt(pt1, 0, mcd.mWidth * 0.5)
        Dim p3 As PointDouble = ComponentMath.GetExtendPt(pt1, 180, mcd.mWidth * 0.5)


        ComponentMath.RotatePoint(p2, mcd.angle, pt1)
        ComponentMath.RotatePoint(p3, mcd.angle, pt1)


        RoatScalPt(p2, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        p2.X = (p2.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        p2.Y = (p2.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        RoatScalPt(p3, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        p3.X = (p3.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        p3.Y = (p3.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        pts(0) = p2
        pts(1) = p3
        pts(2) = p2
        pts(3) = p3

        ComponentMath.MoveByCross(pts(0), pts(1), CInt(walllength * 0.5))
        ComponentMath.MoveByCross(pts(2), pts(3), -CInt(walllength * 0.5))

        If lineobjs Is Nothing Then
            ReDim lineobjs(1)
        Else
            ReDim Preserve lineobjs(lineobjs.Length + 1)
        End If
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pts(0), pts(1))
        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pts(2), pts(3))

        ' p2 and p3 are rebuilt from the block-local pt1, so they must be rotated and mapped again
        ' like the first pair.
        p2 = ComponentMath.GetExtendPt(pt1, 0, mcd.txtcMWidth * 0.5)
        p3 = ComponentMath.GetExtendPt(pt1, 180, mcd.txtcMWidth * 0.5)
        ComponentMath.RotatePoint(p2, mcd.angle, pt1)
        ComponentMath.RotatePoint(p3, mcd.angle, pt1)


        RoatScalPt(p2, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        p2.X = (p2.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        p2.Y = (p2.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        RoatScalPt(p3, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        p3.X = (p3.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        p3.Y = (p3.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        Dim pst(1) As PointDouble
        pst(0) = p2
        pst(1) = p3
        ComponentMath.MoveByCross(pst(0), pst(1), -(CInt(walllength * 0.5) + mcd.mlcMWidth))


        ' Three more slots. The joining lines link the outer edge to pts(2) and pts(3), the mapped
        ' negative-side wall ends.
        ReDim Preserve lineobjs(lineobjs.Length + 2)
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pst(0), pst(1))
        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pst(0), pts(2))
        lineobjs(lineobjs.Length - 3) = GraphyClass.LineObj(pst(1), pts(3))
    End Sub

    ''' <summary>
    ''' The outer edge starts from the mapped full-width ends. Only the MoveByCross offset of half
    ''' the wall plus mlcMWidth separates it from them.
    ''' </summary>
    Private Sub GetJxTCobjsByInsert(ByVal pt1 As PointDouble, ByVal mcd As TCH_OPENING, ByRef lineobjs() As PolyLineBlock, ByRef arcobjs() As ArcBlock, ByVal insert As DXFInsert, ByVal scaling As Double)
        Dim pts(7) As PointDouble

        Dim walllength As Integer = 200
        Dim twall As TCH_WALL
        If DxfInto.tchWallCol.Contains(mcd.ontheWall) Then
            twall = DxfInto.tchWallCol.Item(mcd.ontheWall)
            walllength = twall.leftWidth + twall.rightWidth
        End If

        Dim p2 As PointDouble = ComponentMath.GetExtendPt(pt1, 0, mcd.mWidth * 0.5)
        Dim p3 As PointDouble = ComponentMath.GetExtendPt(pt1, 180, mcd.mWidth * 0.5)

        ComponentMath.RotatePoint(p2, mcd.angle, pt1)
        ComponentMath.RotatePoint(p3, mcd.angle, pt1)

        RoatScalPt(p2, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        p2.X = (p2.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        p2.Y = (p2.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        RoatScalPt(p3, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        p3.X = (p3.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        p3.Y = (p3.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        pts(0) = p2
        pts(1) = p3
        pts(2) = p2
        pts(3) = p3

        ComponentMath.MoveByCross(pts(0), pts(1), CInt(walllength * 0.5))
        ComponentMath.MoveByCross(pts(2), pts(3), -CInt(walllength * 0.5))

        If lineobjs Is Nothing Then
            ReDim lineobjs(1)
        Else
            ReDim Preserve lineobjs(lineobjs.Length + 1)
        End If
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pts(0), pts(1))
        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pts(2), pts(3))

        Dim pst(1) As PointDouble
        pst(0) = p2
        pst(1) = p3
        ComponentMath.MoveByCross(pst(0), pst(1), -(CInt(walllength * 0.5) + mcd.mlcMWidth))


        ReDim Preserve lineobjs(lineobjs.Length + 2)
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pst(0), pst(1))
        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pst(0), pts(2))
        lineobjs(lineobjs.Length - 3) = GraphyClass.LineObj(pst(1), pts(3))
    End Sub

    ''' <summary>
    ''' The apex is built and rotated in block space with the ends and mapped like them. The
    ''' wall-line offsets are added only after mapping.
    ''' </summary>
    Private Sub GetSJxTCobjsbyinsert(ByVal pt1 As PointDouble, ByVal mcd As TCH_OPENING, ByRef lineobjs() As PolyLineBlock, ByRef arcobjs() As ArcBlock, ByVal insert As DXFInsert, ByVal scaling As Double)
        Dim pts(7) As PointDouble

        Dim walllength As Integer = 200
        Dim twall As TCH_WALL
        If DxfInto.tchWallCol.Contains(mcd.ontheWall) Then
            twall = DxfInto.tchWallCol.Item(mcd.ontheWall)
            walllength = twall.leftWidth + twall.rightWidth
        End If
        Dim p2 As PointDouble = ComponentMath.GetExtendPt(pt1, 0, mcd.mWidth * 0.5)
        Dim p3 As PointDouble = ComponentMath.GetExtendPt(pt1, 180, mcd.mWidth * 0.5)
        Dim p1 As PointDouble = ComponentMath.GetExtendPt(pt1, 90, CInt(walllength * 0.5) + mcd.mlcMWidth)
        ComponentMath.RotatePoint(p2, mcd.angle, pt1)
        ComponentMath.RotatePoint(p3, mcd.angle, pt1)
        ComponentMath.RotatePoint(p1, mcd.angle, pt1)

        RoatScalPt(p2, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        p2.X = (p2.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        p2.Y = (p2.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        RoatScalPt(p3, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        p3.X = (p3.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        p3.Y = (p3.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        RoatScalPt(p1, insert.Angle, insert.xScaline, insert.yScaline, New PointDouble(CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y))
        p1.X = (p1.X - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).x + insert.x) * scaling + dx
        p1.Y = (p1.Y - CType(DxfInto.BlocksCol.Item(insert.BlockName), BlockClass).y + insert.y) * scaling + dy
        pts(0) = p2
        pts(1) = p3
        pts(2) = p2
        pts(3) = p3

        ComponentMath.MoveByCross(pts(0), pts(1), CInt(walllength * 0.5))
        ComponentMath.MoveByCross(pts(2), pts(3), -CInt(walllength * 0.5))

        If lineobjs Is Nothing Then
            ReDim lineobjs(3)
        Else
            ReDim Preserve lineobjs(lineobjs.Length + 3)
        End If
        ' Four slots: the two wall lines and the two sides meeting at the mapped apex p1.
        lineobjs(lineobjs.Length - 1) = GraphyClass.LineObj(pts(0), pts(1))
        lineobjs(lineobjs.Length - 2) = GraphyClass.LineObj(pts(2), pts(3))
        lineobjs(lineobjs.Length - 3) = GraphyClass.LineObj(pts(2), p1)
        lineobjs(lineobjs.Length - 4) = GraphyClass.LineObj(pts(3), p1)

    End Sub

End Class
