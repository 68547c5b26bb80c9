' Renders a rebar shape, given as an ordered array of line blocks (PolyLineBlock) and arc blocks
' (ArcBlock), either into a small GDI+ bitmap or as Revit detail curves and text notes in a view.
' Both paths first take the blocks' bounding rectangle and turn it into a scale factor with
' CalcScaling, then walk the blocks in order, transforming each one's points, drawing it and
' labelling line segments. In the bitmap path, the first and last blocks also fix the anchor
' points of the optional start and end hooks through SetHookClass. CalcHookAngle then works out
' the hook directions from the first and last blocks, and DrawHook draws each hook. Hook anchors
' must be set inside the block loop before any hook is drawn, because DrawHook reads begPt/endPt
' from the HookClass objects.
Imports CadLib
Imports GraphicsMathLib
Imports SqlDbOperating

Public Class DrawRebarBmp
    ''' <summary>
    ''' Returns Nothing for an empty array or when no bounding rectangle can be found. Otherwise it
    ''' draws onto a new mLength×mWidth bitmap centred on the middle of the shape's bounding
    ''' rectangle.
    ''' </summary>
    Public Shared Function DrawCurvesShape(ByVal rebarStyle As String, ByVal objs As GraphicsBlock(), Optional ByVal shook As HookClass = Nothing, Optional ByVal ehook As HookClass = Nothing, Optional ByVal listLen As List(Of Double) = Nothing, Optional ByVal mLength As Integer = 250, Optional ByVal mWidth As Integer = 50) As Bitmap
        If objs Is Nothing OrElse objs.Count() = 0 Then Return Nothing
        Dim mbr As MBRVar = Nothing
        DrawBitmapClass.GetRectArea(objs, mbr)
        If mbr Is Nothing Then Return Nothing
        ' rate is model units per pixel, the reciprocal of the fitting scale, so TransPoint can
        ' divide model distances by it.
        Dim rate = CalcScaling(mbr, mLength, mWidth)
        Dim origPt As New PointDouble((mbr.XMax + mbr.XMin) / 2, (mbr.YMax + mbr.YMin) / 2)
        Dim bmp As New Bitmap(mLength, mWidth)
        Using g As Graphics = Graphics.FromImage(bmp)
            DrawLineAndArc(g, objs, rate, origPt, mLength, mWidth, rebarStyle, shook, ehook, listLen)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Instead of filling a bitmap, this adds curves and text notes to the given Revit view,
    ''' anchored at the supplied coordinate rather than at the shape's centre.
    ''' </summary>
    Public Shared Function DrawCurvesShape1(ByVal rebarStyle As String, ByVal coordinate As Autodesk.Revit.DB.XYZ, ByVal objs As GraphicsBlock(), ByVal view As Autodesk.Revit.DB.View, ByVal textType As Autodesk.Revit.DB.TextNoteType, Optional ByVal shook As HookClass = Nothing, Optional ByVal ehook As HookClass = Nothing, Optional ByVal listLen As List(Of Double) = Nothing, Optional ByVal mLength As Integer = 250, Optional ByVal mWidth As Integer = 50) As Bitmap
        If objs Is Nothing OrElse objs.Count() = 0 Then Return Nothing
        Dim mbr As MBRVar = Nothing
        DrawBitmapClass.GetRectArea(objs, mbr)
        If mbr Is Nothing Then Return Nothing
        Dim rate = CalcScaling(mbr, mLength, mWidth) '计算最小的比例
        ' Revit XYZ values are in feet, so multiplying by 304.8 puts the anchor in the same
        ' millimetre space as the block coordinates.
        Dim origPt As New PointDouble(coordinate.X * 304.8, coordinate.Y * 304.8)
        DrawLineAndArc1(objs, rate, origPt, view, textType, 3962, 914, rebarStyle, shook, ehook, listLen) '通过rate将图形按照它的大小进行缩放，然后进行绘制!
    End Function

    ''' <summary>
    ''' 绘制图形
    ''' </summary>
    Private Shared Sub DrawLineAndArc(ByVal g As Graphics, ByVal objs As GraphicsBlock(), ByVal rate As Double, ByVal origPt As PointDouble, ByVal mLength As Integer, ByVal mWidth As Integer, ByVal rebarStyle As String, Optional ByVal shook As HookClass = Nothing, Optional ByVal ehook As HookClass = Nothing, Optional ByVal listLen As List(Of Double) = Nothing)
        ' listLen is enumerated unconditionally, so callers must pass it even though it is
        ' declared Optional.
        Dim listAreaLen As New List(Of Double)
        Dim listOtherLen As New List(Of Double)
        For i As Integer = 0 To listLen.Count - 1
            If listLen.Item(i) < 20 Then
                listOtherLen.Add(listLen.Item(i))
            Else
                listAreaLen.Add(listLen.Item(i))
            End If
        Next
        ' Line labels are successive single ASCII characters, starting from code 65 and advancing
        ' once per line segment.
        Dim num As Integer = 65
        Dim index As Integer = 0
        For i As Integer = 0 To objs.Count() - 1
            Dim curobj As GraphicsBlock = objs(i)
            If curobj Is Nothing Then Continue For
            If TypeOf curobj Is PolyLineBlock Then
                Dim LineObj As PolyLineBlock = curobj
                ' Only the first two vertices of each polyline are used, so each line block is
                ' drawn as a single segment.
                Dim spt = LineObj.ps(0)
                Dim ept = LineObj.ps(1)
                spt = DrawBitmapClass.TransPoint(spt, origPt, rate, mLength, mWidth)
                ept = DrawBitmapClass.TransPoint(ept, origPt, rate, mLength, mWidth)
                ' The start hook is anchored on block 0 and the end hook on the last block.
                ' SetHookClass may set the local hook variable to Nothing, which later skips
                ' drawing that hook.
                If Not shook Is Nothing AndAlso i = 0 Then
                    SetHookClass(shook, spt, ept, False)
                End If
                If Not ehook Is Nothing AndAlso i = objs.Count - 1 Then
                    SetHookClass(ehook, spt, ept, False)
                End If
                ' The label starts at the segment midpoint, 10 px above it. Both branches below
                ' then move it 5 px down, so a horizontal segment from (100,30) to (200,30) gets
                ' its label at (150,25).
                Dim basPt As New PointDouble((spt.X + ept.X) / 2, (spt.Y + ept.Y) / 2 - 10)
                If Math.Abs(spt.X - ept.X) < Math.Abs(spt.Y - ept.Y) Then
                    ' Near-vertical segments close to the left edge (x below 70 px) have their
                    ' label pushed further left by 8 px per character, so the text sits outside
                    ' the line.
                    If basPt.X < 70 Then
                        basPt.X = basPt.X - System.Text.Encoding.ASCII.GetString(New Byte() {num}).ToString().Length * 8
                    End If
                    basPt.Y = basPt.Y + 5
                Else
                    If basPt.Y > 10 Then
                        basPt.Y = basPt.Y + 5
                    Else
                        basPt.Y = basPt.Y + 5
                    End If
                End If
                Dim str As PointF = ComponentMath.PointDblToPointF(basPt)
                Using lblFont As New Font("宋体", 10)
                    g.DrawString(System.Text.Encoding.ASCII.GetString(New Byte() {num}), lblFont, Brushes.Black, str)
                End Using
                num = num + 1
                index = index + 1
                g.DrawLine(Pens.Black, ComponentMath.PointDblToPointF(spt), ComponentMath.PointDblToPointF(ept))
            Else
                Dim ArcObj As ArcBlock = curobj
                Dim s_ang = ArcObj.StartAng
                Dim e_ang = ArcObj.EndAng
                Dim Center As PointDouble = Nothing
                Center = ComponentMath.GetOriginPtByMbr(ArcObj.DblMbr)
                Dim radius = ComponentMath.GetRadiusByMbr(ArcObj.DblMbr)
                Dim spt As PointDouble = ComponentMath.GetExtendPt(Center, s_ang, radius)
                Dim ept As PointDouble = ComponentMath.GetExtendPt(Center, e_ang, radius)
                Center = DrawBitmapClass.TransPoint(Center, origPt, rate, mLength, mWidth)
                spt = DrawBitmapClass.TransPoint(spt, origPt, rate, mLength, mWidth)
                ept = DrawBitmapClass.TransPoint(ept, origPt, rate, mLength, mWidth)
                Dim r As Double = ComponentMath.CalcDistance(Center, spt)
                ' A degenerate arc ends the whole routine, not just this block: later blocks and
                ' both hooks are never drawn.
                If (r < 0.001) Then Return
                ''-------------检查一下是为了判定 第一个弯钩起始角度(这里弯钩的定位点设置为圆弧的角度）？ 最后一个弯钩终止角度 -----------------
                If i = 0 AndAlso (Not shook Is Nothing) Then
                    ' The anchor is mirrored about the centre's Y (new y = 2·Center.Y − y) because
                    ' the arc's angles are measured in model orientation while bitmap Y grows
                    ' downward.
                    Dim nspty = Center.Y - spt.Y + Center.Y
                    spt = New PointDouble(spt.X, nspty)
                    Dim eang = s_ang + 90
                    ' The hook's second point sits 20 px from the anchor, perpendicular to the
                    ' arc's start radius. This gives SetHookClass a direction as well as a
                    ' position.
                    Dim ept1 As PointDouble = ComponentMath.GetExtendPt(spt, eang, 20)
                    SetHookClass(shook, spt, ept1, True)
                End If
                If i = objs.Count() - 1 AndAlso (Not ehook Is Nothing) Then
                    Dim nspty = Center.Y - ept.Y + Center.Y
                    ept = New PointDouble(ept.X, nspty)
                    Dim eang = e_ang - 90
                    Dim spt1 As PointDouble = ComponentMath.GetExtendPt(ept, eang, 20)
                    SetHookClass(ehook, spt1, ept, True)
                End If
                ' GDI+ DrawArc takes the square that bounds the full circle, so the box is centred
                ' on Center with side 2r.
                Dim bndbox As New RectangleF
                bndbox.X = Center.X - r
                bndbox.Y = Center.Y - r
                bndbox.Width = r * 2
                bndbox.Height = r * 2
                index = index + 1
                ' The sweep is EndAng − StartAng in degrees. A negative difference draws the arc
                ' in the opposite rotational direction.
                g.DrawArc(Pens.Black, bndbox, s_ang, e_ang - s_ang)
            End If
        Next
        Dim sHookAng As Double = 0, eHookAng As Double = 0
        ' Hook directions are worked out from the original model blocks, not from the pixel points
        ' collected above.
        CalcHookAngle(objs, sHookAng, eHookAng)
        If Not shook Is Nothing AndAlso Not ehook Is Nothing Then
            ' When the start hook begins where the end hook ends (a closed outline), both anchors
            ' are moved 5.5 px back along their own hook line. This keeps the two hook symbols
            ' from being drawn on top of each other.
            If ComponentMath.IsSamePoint(shook.begPt, ehook.endPt) Then
                Dim hklen As Double = 5
                Dim pt1 As PointDouble = Nothing
                Dim pt2 As PointDouble = Nothing
                pt1 = shook.begPt : pt2 = shook.endPt
                Dim lineangle1 = ComponentMath.GetLineAngle(pt2, pt1)
                pt1 = ComponentMath.GetExtendPt(pt1, lineangle1, hklen + 0.5)
                DrawHook(g, pt1, pt2, shook.HookAngle, shook.HookOri, sHookAng, shook.isArc, True)
                pt1 = ehook.endPt : pt2 = ehook.begPt
                lineangle1 = ComponentMath.GetLineAngle(pt2, pt1)
                pt1 = ComponentMath.GetExtendPt(pt1, lineangle1, hklen + 0.5)
                DrawHook(g, pt1, pt2, ehook.HookAngle, ehook.HookOri, eHookAng, ehook.isArc, False)
                Return
            End If
        End If
        ' Open shapes draw each remaining hook at its own anchor. The end hook is passed with its
        ' points reversed so DrawHook always receives the tip first.
        If Not shook Is Nothing Then
            DrawHook(g, shook.begPt, shook.endPt, shook.HookAngle, shook.HookOri, sHookAng, shook.isArc, True)
        End If
        If Not ehook Is Nothing Then
            DrawHook(g, ehook.endPt, ehook.begPt, ehook.HookAngle, ehook.HookOri, eHookAng, ehook.isArc, False)
        End If
    End Sub

    ''' <summary>
    ''' This mirrors DrawLineAndArc but writes into the Revit document. Coordinates stay in
    ''' millimetres until each point is divided by 304.8 into Revit feet. The mLength and mWidth
    ''' parameters are not read here.
    ''' </summary>
    Private Shared Sub DrawLineAndArc1(ByVal objs As GraphicsBlock(), ByVal rate As Double, ByVal origPt As PointDouble, ByVal view As Autodesk.Revit.DB.View, ByVal textType As Autodesk.Revit.DB.TextNoteType, ByVal mLength As Integer, ByVal mWidth As Integer, ByVal rebarStyle As String, Optional ByVal shook As HookClass = Nothing, Optional ByVal ehook As HookClass = Nothing, Optional ByVal listLen As List(Of Double) = Nothing)
        Dim listAreaLen As New List(Of Double)
        Dim listOtherLen As New List(Of Double)
        For i As Integer = 0 To listLen.Count - 1
            If listLen.Item(i) < 20 Then
                listOtherLen.Add(listLen.Item(i))
            Else
                listAreaLen.Add(listLen.Item(i))
            End If
        Next

        Dim index As Integer = 0
        For i As Integer = 0 To objs.Count() - 1
            Dim curobj As GraphicsBlock = objs(i)
            If curobj Is Nothing Then Continue For
            If TypeOf curobj Is PolyLineBlock Then
                Dim LineObj As PolyLineBlock = curobj
                ' Every block is placed relative to a fixed offset from the anchor point, not
                ' relative to the shape's centre.
                Dim basPt As New PointDouble(origPt.X - 670.5600000000001, origPt.Y - 304.8)
                ' Model coordinates are divided by rate and then shifted by basPt, so the shape
                ' keeps its bounding-rectangle scaling.
                Dim spt As PointDouble = New PointDouble(LineObj.ps(0).X / rate + basPt.X, LineObj.ps(0).Y / rate + basPt.Y)
                Dim ept As PointDouble = New PointDouble(LineObj.ps(1).X / rate + basPt.X, LineObj.ps(1).Y / rate + basPt.Y)
                Dim basPt1 As PointDouble = New PointDouble((spt.X + ept.X) / 2, (spt.Y + ept.Y) / 2 - 10)
                ' Label placement is judged against the anchor point. Near-vertical labels left of
                ' it shift left by 8 per digit. Horizontal labels go 10 up when above the anchor
                ' and 2 down otherwise, and always 15 left.
                If Math.Abs(spt.X - ept.X) < Math.Abs(spt.Y - ept.Y) Then
                    If basPt1.X < origPt.X Then
                        basPt1.X = basPt1.X - listLen.Item(index).ToString().Length * 8
                    End If
                    basPt1.Y = basPt1.Y + 5
                Else
                    If basPt1.Y > origPt.Y Then
                        basPt1.Y = basPt1.Y + 10
                    Else
                        basPt1.Y = basPt1.Y - 2
                    End If
                    basPt1.X = basPt1.X - 15
                End If
                ' For stirrup or tie styles made of exactly 11 blocks, only blocks 4 and 6 get a
                ' length label. Every other shape labels every line.
                If Not ((rebarStyle.Contains("箍筋") Or rebarStyle.Contains("拉筋")) And objs.Count() = 11 And Not (i = 6 Or i = 4)) Then
                    Dim ptsr As New Autodesk.Revit.DB.XYZ(basPt1.X / 304.8, basPt1.Y / 304.8, 0)
                    ' The note is rotated by π radians, and its width grows 0.007 per character of
                    ' the length text, which comes from listLen at the running index.
                    RevitLib.CreateDetailElement.NewTextNote(FuncIxreVik.PubModule.doc, view, textType, ptsr, 180 / 180 * Math.PI, listLen.Item(index).ToString().Length * 0.007, Autodesk.Revit.DB.TextAlignFlags.TEF_ALIGN_CENTER, listLen.Item(index).ToString())
                End If
                ' index advances for lines and arcs alike, so listLen is read by block position
                ' and needs an entry for every non-Nothing block up to the last line.
                index = index + 1

                Dim pts1 As New Autodesk.Revit.DB.XYZ(spt.X / 304.8, spt.Y / 304.8, 0)
                Dim pte1 As New Autodesk.Revit.DB.XYZ(ept.X / 304.8, ept.Y / 304.8, 0)
                FuncIxreVik.PubModule.doc.Create.NewDetailCurve(view, Autodesk.Revit.DB.Line.CreateBound(pts1, pte1))
            Else
                Dim ArcObj As ArcBlock = curobj
                Dim basPt As New PointDouble(origPt.X - 670.5600000000001, origPt.Y - 304.8)
                ' Angles are mirrored (360 − a) and then swapped if needed so that s_ang ≤ e_ang,
                ' because Arc.Create sweeps counter-clockwise from start to end.
                Dim s_ang = 360 - ArcObj.StartAng
                Dim e_ang = 360 - ArcObj.EndAng
                If s_ang > e_ang Then
                    Dim tempAng = 0.0
                    tempAng = s_ang : s_ang = e_ang : e_ang = tempAng
                End If
                Dim Center As PointDouble = Nothing
                Center = ComponentMath.GetOriginPtByMbr(ArcObj.DblMbr)
                ' The MBR radius is converted to feet and scaled by 1/rate, because Arc.Create
                ' takes its radius in Revit units.
                Dim radius = ComponentMath.GetRadiusByMbr(ArcObj.DblMbr) / 304.8 / rate
                Dim spt As PointDouble = ComponentMath.GetExtendPt(Center, s_ang, radius)
                Dim ept As PointDouble = ComponentMath.GetExtendPt(Center, e_ang, radius)

                Center = New PointDouble(Center.X / rate + basPt.X, Center.Y / rate + basPt.Y)
                spt = New PointDouble(spt.X / rate + basPt.X, spt.Y / rate + basPt.Y)
                ept = New PointDouble(ept.X / rate + basPt.X, ept.Y / rate + basPt.Y)
                Dim r As Double = ComponentMath.CalcDistance(Center, spt)
                ' As in the bitmap path, a near-zero radius stops the whole routine, so later
                ' blocks are not created.
                If (r < 0.001) Then Return

                Dim centerPoint As New Autodesk.Revit.DB.XYZ(Center.X / 304.8, Center.Y / 304.8, 0)
                index = index + 1
                ' Sweeps narrower than 10° are widened by moving the start angle back to 10°
                ' before the end. For example, 80°–85° becomes 75°–85°.
                If Math.Abs(s_ang - e_ang) < 10 Then
                    s_ang = e_ang - 10
                End If
                ' The arc lies in the view's XY plane with X and Y as reference axes, and its
                ' angles are converted from degrees to radians.
                FuncIxreVik.PubModule.doc.Create.NewDetailCurve(view, Autodesk.Revit.DB.Arc.Create(centerPoint, radius, s_ang / 180 * Math.PI, e_ang / 180 * Math.PI, New Autodesk.Revit.DB.XYZ(1, 0, 0), New Autodesk.Revit.DB.XYZ(0, 1, 0)))
            End If
        Next
        Dim sHookAng As Double = 0, eHookAng As Double = 0
        CalcHookAngle(objs, sHookAng, eHookAng)
    End Sub

    ''' <summary>
    ''' hook is ByRef so that a zero HookAngle can clear the caller's variable, which tells the
    ''' drawing code there is no hook. Otherwise the anchor points and the arc flag are stored on
    ''' the hook.
    ''' </summary>
    Private Shared Sub SetHookClass(ByRef hook As HookClass, ByVal spt As PointDouble, ByVal ept As PointDouble, ByVal isArc As Boolean)
        If hook.HookAngle = 0 Then
            hook = Nothing
        Else
            hook.SetHookPoint(spt, ept, isArc)
        End If
    End Sub

    ''' <summary>
    ''' 计算钢筋两边的弯钩的角度 
    ''' </summary>
    Public Shared Sub CalcHookAngle(ByVal Objs As GraphicsBlock(), ByRef sHookAng As Double, ByRef eHookAng As Double)
        ' Objs must hold at least one block. A one-block shape is handled by ClacSingleHookAngle.
        If Objs.Length = 1 Then
            ClacSingleHookAngle(Objs(0), sHookAng, eHookAng)
            Return
        End If
        Dim diffAng As Double = 0
        Dim fObj As GraphicsBlock = Objs(0)
        Dim lObj As GraphicsBlock = Objs(Objs.Length - 1)
        ' A start arc gives a hook direction opposite its start angle, wrapped into 0–360 and
        ' rounded. diffAng then stays 0.
        If TypeOf fObj Is ArcBlock Then
            Dim fArc As ArcBlock = fObj
            Dim el As Double = fArc.StartAng + 180
            If el > 360 Then el -= 360
            sHookAng = Math.Round(el) ''弯钩为同点
        Else
            Dim spt As PointDouble = Nothing, ept As PointDouble = Nothing
            fObj.GetBegEndPoint(spt, ept)
            ' For a start line, sline_ang is its direction, and the hook is turned toward the rest
            ' of the shape.
            Dim sline_ang As Double = ComponentMath.GetLineAngle(ept, spt, 0.01) ''方向 
            Dim othpt As PointDouble = Nothing
            Dim gspt As PointDouble = Nothing
            ' The reference point defaults to the end of the last block. The loop below replaces
            ' it with the midpoint of the first later line that is not parallel to the first line.
            lObj.GetBegEndPoint(gspt, othpt)
            If Objs.Length > 1 Then
                For i As Integer = 1 To Objs.Count() - 1
                    Dim otherObj As GraphicsBlock = Objs(i)
                    If TypeOf otherObj Is PolyLineBlock Then
                        Dim ospt As PointDouble = Nothing, oept As PointDouble = Nothing
                        otherObj.GetBegEndPoint(ospt, oept)
                        Dim diAng As Double = ComponentMath.GetLineAngle(oept, ospt)
                        If Not ComponentMath.IsSameAngle(sline_ang, diAng) Then
                            othpt = New PointDouble((ospt.X + oept.X) / 2, (ospt.Y + oept.Y) / 2)
                            Exit For
                        Else
                            Continue For
                        End If
                    End If
                Next
            End If
            ' intBasePotPt is the foot of the perpendicular from the reference point onto the
            ' first line's supporting line.
            Dim intBasePotPt As PointDouble = ComponentMath.NormalLineInterSect(othpt, spt, ept) '求扭点法向的垂点
            ' A reference point lying on the first line gives no side to turn toward, so the hook
            ' is set perpendicular to it. A block that passes IsBreakLine for both ends of the
            ' first line supplies that perpendicular instead.
            If ComponentMath.IsSamePoint(intBasePotPt, othpt) Then
                sHookAng = sline_ang + 90
                For Each gobj As GraphicsBlock In Objs '查找途中是否有break点
                    Dim segSpt As PointDouble = Nothing, segEpt As PointDouble = Nothing
                    gobj.GetBegEndPoint(segSpt, segEpt)
                    If ComponentMath.IsBreakLine(segSpt, segEpt, spt) AndAlso ComponentMath.IsBreakLine(segSpt, segEpt, ept) Then
                        Dim nang As Double = ComponentMath.GetLineAngle(segEpt, segSpt)
                        sHookAng = nang + 90
                        Exit For
                    End If
                Next
            Else
                ' Otherwise the hook points along the perpendicular between the first line and the
                ' reference point, i.e. toward the shape's interior.
                sHookAng = ComponentMath.GetLineAngle(othpt, intBasePotPt)
            End If
            ' diffAng records how far the start hook is turned from its line, so the end hook can
            ' reuse the same turn.
            diffAng = sline_ang - sHookAng

        End If
        If TypeOf lObj Is ArcBlock Then
            Dim eArc As ArcBlock = lObj
            Dim e_ang As Double = eArc.EndAng + 180
            If e_ang > 360 Then e_ang -= 360
            eHookAng = Math.Round(e_ang) ''弯钩为同点
        Else
            Dim spt As PointDouble = Nothing, ept As PointDouble = Nothing
            lObj.GetBegEndPoint(spt, ept)
            Dim line_ang As Double = ComponentMath.GetLineAngle(ept, spt)
            ' Example: a first line at 0° with its hook at 90° gives diffAng = −90. A last line at
            ' 180° then gives eHookAng = 270.
            eHookAng = line_ang - diffAng
        End If
        ' Both results are rounded and brought back into the 0–360 range before returning.
        ReChange(sHookAng)
        ReChange(eHookAng)
    End Sub

    ''' <summary>
    ''' Draws one hook at curpt, the bar end, with otherPt giving the bar's direction. Hooks other
    ''' than 90° are drawn as an arc of radius hklen around basePt plus a straight tail. A 90° hook
    ''' is a single straight stub.
    ''' </summary>
    Public Shared Sub DrawHook(ByVal g As Graphics, ByVal curpt As PointDouble, ByVal otherPt As PointDouble, ByVal Angle As Double, ByVal direction As Integer, ByVal HookDirectAng As Double, ByVal isArc As Boolean, Optional ByVal isBeg As Boolean = True)
        ' Hook size is in bitmap pixels: 8 for line ends and 4 for arc ends.
        Dim hklen As Double = 8
        If isArc Then hklen = 4
        Dim ang As Double = HookDirectAng
        ' Line-end angles are negated to match the bitmap's downward Y axis. HookOri = −1 flips
        ' the hook to the other side.
        If Not isArc Then ang = -ang
        If direction = -1 Then ang = ang + 180
        Dim s_ang As Double = 0, e_ang As Double = 0, l_ang As Double = 0
        ' basePt, the centre of the bend arc, lies one radius away from the bar end in the hook
        ' direction.
        Dim basePt As PointDouble = ComponentMath.GetExtendPt(curpt, ang, hklen)  '圆弧弯钩起始点位置计算
        If Not isArc Then
            If Angle = 90 Then
            Else
                ''计算与bpt , ept 的垂直的方向线
                Dim BAng As Double = ComponentMath.GetLineAngle(curpt, otherPt)    '钢筋的方向角
                Dim BPAng As Double = ComponentMath.GetLineAngle(curpt, basePt)   '垂直弯钩方向角
                ' When the bar and the bend-centre direction are perpendicular (within 1°),
                ' comparing their angles picks which way the sweep runs. Otherwise the comparison
                ' is reversed. e_ang marks where the tail leaves the arc, and l_ang is the tail
                ' direction, 90° off the radius, i.e. tangent.
                If Math.Abs(Math.Abs(BAng - BPAng) - 90) < 1 Then  '根据基本直线方向来判断. 
                    If BAng > BPAng Then
                        s_ang = BPAng : e_ang = s_ang + Angle : l_ang = e_ang + 90
                    Else
                        s_ang = BPAng - Angle : e_ang = s_ang : l_ang = s_ang - 90
                    End If
                Else
                    If BAng < BPAng Then
                        s_ang = BPAng : e_ang = s_ang + Angle : l_ang = e_ang + 90
                    Else
                        s_ang = BPAng - Angle : e_ang = s_ang : l_ang = s_ang - 90
                    End If
                End If

            End If
        Else
            ' For arc ends, the start hook sweeps back from the opposite direction and its tail
            ' leaves from the far end of the sweep. The end hook sweeps forward from the opposite
            ' direction.
            If isBeg Then
                s_ang = ang + 180 - Angle  ''返回钩的放置角度
                e_ang = s_ang : l_ang = e_ang - 90  ''返回钩的放置角度
            Else
                s_ang = ang + 180 : e_ang = s_ang + Angle : l_ang = e_ang + 90
            End If
        End If
        If Angle <> 90 Then
            Dim bndbox As New RectangleF
            bndbox.X = basePt.X - hklen
            bndbox.Y = basePt.Y - hklen
            bndbox.Width = hklen * 2
            bndbox.Height = hklen * 2
            ' The tail is 1.2 × hklen long, e.g. 9.6 px for a line-end hook, and starts on the
            ' bend circle at e_ang.
            g.DrawArc(Pens.Black, bndbox, s_ang, Angle)
            Dim sbpl As PointDouble = ComponentMath.GetExtendPt(basePt, e_ang, hklen)
            Dim ebpl As PointDouble = ComponentMath.GetExtendPt(sbpl, l_ang, hklen * 1.2)
            g.DrawLine(Pens.Black, ComponentMath.PointDblToPointF(sbpl), ComponentMath.PointDblToPointF(ebpl))
        Else
            ' A 90° hook is a straight stub twice the bend radius long, drawn from the bar end in
            ' the hook direction.
            Dim bplt As PointDouble = ComponentMath.GetExtendPt(curpt, ang, hklen * 2)
            g.DrawLine(Pens.Black, ComponentMath.PointDblToPointF(curpt), ComponentMath.PointDblToPointF(bplt))
        End If
    End Sub
     
    ''' <summary>
    ''' Example with the defaults: a 1000×200 rectangle gives xLen 1300, xrate 210/1300 ≈ 0.1615 and
    ''' yrate 40/200 = 0.2. The minimum, 0.1615, is returned inverted as about 6.19 model units per
    ''' pixel.
    ''' </summary>
    Private Shared Function CalcScaling(ByVal mbr As MBRVar, Optional ByVal mLength As Integer = 250, Optional ByVal mWidth As Integer = 50) As Double
        Dim xLen As Integer = mbr.XMax - mbr.XMin + 300 ''宽度*4+弯钩长度
        Dim yLen As Integer = mbr.YMax - mbr.YMin
        Dim xrate = (mLength - 40) / xLen ''长度
        ' "/" on Integers yields a Double, so a perfectly flat shape (yLen 0) gives an infinite
        ' yrate and Math.Min falls back to xrate. xLen is never 0 because of the +300.
        Dim yrate = (mWidth - 10) / yLen ''宽度 
        Dim rate = Math.Min(xrate, yrate)
        Return 1 / rate
    End Function

    ''' <summary>
    ''' One arc gets hooks opposite its start and end angles, wrapped into 0–360 and rounded. One
    ''' straight line gets 90° at both ends.
    ''' </summary>
    Private Shared Sub ClacSingleHookAngle(ByVal lineObj As GraphicsBlock, ByRef sHookAng As Double, ByRef eHookAng As Double)
        If TypeOf lineObj Is ArcBlock Then
            Dim fArc As ArcBlock = lineObj
            Dim s_ang As Double = fArc.StartAng + 180
            If s_ang > 360 Then s_ang -= 360
            Dim e_ang As Double = fArc.EndAng + 180
            If e_ang > 360 Then e_ang -= 360
            sHookAng = Math.Round(s_ang) ''弯钩为同点
            eHookAng = Math.Round(e_ang)
        Else
            sHookAng = 90
            eHookAng = 90
        End If
    End Sub
     
    ''' <summary>
    ''' Rounds the angle, then adds 360 once if it is negative and reduces values above 360 with
    ''' Mod. For example, −30 becomes 330 and 725 becomes 5. Exactly 360 is left unchanged.
    ''' </summary>
    Private Shared Sub ReChange(ByRef oriAngle As Double)
        oriAngle = Math.Round(oriAngle) ''弯钩为同点
        If oriAngle < 0 Then oriAngle = oriAngle + 360
        If oriAngle > 360 Then oriAngle = oriAngle Mod 360
    End Sub

    Private Shared Function IsClockwise(ByVal objs As GraphicsBlock()) As Boolean
        Dim listobjs(0) As GraphicsBlock
        listobjs(0) = GraphicsMathLib.LayerObjectClass.ConstructGraphy(objs)
        Return IsClockwise(listobjs)

    End Function

    ''' <summary>
    ''' The tests run in the order 90, 135, 180, and the first text match wins. Any other value
    ''' returns 0, the same angle for which SetHookClass discards a hook.
    ''' </summary>
    Public Shared Function GetHookAngle(ByVal hookValue As String) As Integer
        Dim au As Integer = 0
        If hookValue.Contains("90") Then
            au = 90
        ElseIf hookValue.Contains("135") Then
            au = 135
        ElseIf hookValue.Contains("180") Then
            au = 180
        End If
        Return au
    End Function

End Class
