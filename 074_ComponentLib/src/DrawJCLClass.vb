' Draws, trims, retypes, redraws and copies beams. Each beam is one fid spread over four
' consecutive layers: a centre line or arc, an outline, a name label and a description label. The
' shared style picks the input mode. Style 1 collects clicked points, with one type per point, and
' commits a polyline on right click. Style 2 builds an arc through three clicks, and style 3
' builds an arc from a two-point chord plus a typed or pointed radius. Before a straight segment
' is added, LengthShortLine1, LengthShortLine2 and YCLParallel trim or remove overlapping existing
' beams, and DrawGirder then appends the new one. The fields TracePs, Curtypes, Ps and
' MouseMoveFlag carry the pick state between LeftClick, TextEnter, MouseMove and RightClick, and
' SetInitState clears them after each commit.
Imports CadLib
Imports Func

Public Class DrawJCLClass
    Inherits BaseClass

    ''' <summary>
    ''' Shared logical numbers of the centre-line, outline, name-label and description-label layers.
    ''' Each instance field beside them holds the number GetRealCNO maps it to, evaluated once when
    ''' the object is built. Delete, EditL, EditArcL and EditGirder reach the companion layers as
    ''' fno+1, fno+2 and fno+3 from the centre-line number, so the mapped numbers are expected to
    ''' keep this consecutive order.
    ''' </summary>
    Public Shared JCLCNO As Integer = 809
    Public RealJCLCNO As Integer = GetRealCNO(JCLCNO)

    ''' <summary>
    ''' Outline layer: AddLines, AddUnion and EditLines write the widened shape here.
    ''' LengthShortLine1 searches this layer for existing beams, then reads their centre lines by
    ''' the same fid.
    ''' </summary>
    Public Shared JCLCNO1 As Integer = 810
    Public RealJCLCNO1 As Integer = GetRealCNO(JCLCNO1)
    ''' <summary>
    ''' Name-label layer. When a beam is retyped, its existing label's pen code is compared with the
    ''' type's pen code plus one, so that alternate pen survives the rebuild.
    ''' </summary>
    Public Shared JCLFCNO As Integer = 811
    Public RealJCLFCNO As Integer = GetRealCNO(JCLFCNO)
    ''' <summary>
    ''' Description-label layer, filled with GetdescriptByType text offset one FontSize less than
    ''' the name label. CopyObj treats this layer as optional.
    ''' </summary>
    Public Shared JCLMSCNO As Integer = 812
    Public RealJCLMSCNO As Integer = GetRealCNO(JCLMSCNO)


    '说明
    '1、基础梁

    '基础梁的方式
    Public Shared style As Integer = 0
    '过滤条件
    Dim Curtypes As Integer() = Nothing
    '是否可以绘制鼠标移动
    Private MouseMoveFlag As Boolean = False
    '绘制图形使用
    Dim Ps(1) As PointDouble
    '轨迹点
    Dim TracePs As PointDouble() = Nothing
    ''' <summary>
    ''' Closed preview outline built by SetPs for style 1. For n centre points it holds 2n+1 points:
    ''' one side forward, the other side backward, then a copy of the first point to close the ring.
    ''' </summary>
    Dim SrcPs As PointDouble() = Nothing

    ''' <summary>
    ''' Pen for the rubber-band preview; Init replaces this default with the colour chosen in
    ''' g_ProperParam.ComboClass.
    ''' </summary>
    Dim srcPen As System.Drawing.Pen = System.Drawing.Pens.White

    ''' <summary>
    ''' Any key abandons the current pick through the base ResetState. Init and RightClick call this
    ''' with 0 to cancel in the same way.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    ''' <summary>
    ''' Activates the tool. It refuses to start unless IsCurRow holds and lets the JclDlg dialog
    ''' cancel activation. It then prepares, in order, the layer, the attribute dialog, layer
    ''' visibility, the preview pen and a clean pick state.
    ''' </summary>
    Public Overrides Sub Init()
        If IsCurRow() = False Then
            MsgBox("请先增墙构件")
            KeyPress(0)
            Exit Sub
        End If
        ' Any result other than OK returns before InitLayer and SetInitState, so none of the
        ' tool's layers or cursor state are set up.
        Dim dlg As New JclDlg
        If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        InitLayer("基础梁")
        ' The attribute dialog must be open, because GetLinePtByMLR reads its ComboLeftWidth text
        ' on every preview and every commit.
        JCLAttributeDlg.Show()

        ' All four companion layers are made visible together, since every beam is drawn across
        ' all of them.
        ReDim CNOArry(3)
        CNOArry(0) = RealJCLCNO
        CNOArry(1) = RealJCLCNO1
        CNOArry(2) = RealJCLFCNO
        CNOArry(3) = RealJCLMSCNO
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)


        srcPen = GetSrcPenColor(g_ProperParam.ComboClass.Text)
        SetInitState()
    End Sub

    ''' <summary>
    ''' Deactivation closes the attribute dialog, clears the base state and repaints so no preview
    ''' is left on screen.
    ''' </summary>
    Public Overrides Sub Leave()
        JCLAttributeDlg.Close()

        ClearState()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Keyboard-input handler. In style 1 it records the current trace point exactly as a left
    ''' click does. In style 3 the first numeric entry after two points asks for a radius, and the
    ''' next entry builds the arc with that radius.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If style = 1 Then
            If CadObj.TraceReal.Length > 1 Then
                ' TracePs and Curtypes grow together, one entry per picked point, so Curtypes(k)
                ' is the type of the segment starting at TracePs(k). The first entry creates
                ' one-element arrays; later entries extend both arrays by one.
                If Curtypes Is Nothing Then
                    ReDim Curtypes(0)
                    ReDim TracePs(0)
                Else
                    ReDim Preserve TracePs(TracePs.Length)
                    ReDim Preserve Curtypes(Curtypes.Length)
                End If
                Curtypes(Curtypes.Length - 1) = GetCurType()
                TracePs(TracePs.Length - 1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            End If
        ElseIf style = 2 Then
        ElseIf style = 3 Then
            ' Non-numeric text is ignored, so a stray entry leaves the pick unchanged.
            If IsNumeric(Value1) = False Then
                Exit Sub
            End If
            ' With exactly two traced points, the entry only fixes the chord's second end; radius
            ' input and the preview are then enabled.
            If CadObj.TraceReal.Length = 2 Then
                Ps(1) = CadObj.TraceReal(1)
                CadObj.SetTipInfo(TipType.ttInput, "输入半径", "")
                MouseMoveFlag = True

            ElseIf CadObj.TraceReal.Length >= 3 Then
                ' With three or more points, the typed value becomes the radius, and the third
                ' traced point decides on which side of the chord CalOriginPt places the centre.
                Dim radius As Double = CDbl(Value1)
                Dim OriginPt As PointDouble = ComponentMath.CalOriginPt(Ps(0), Ps(1), radius, CadObj.TraceReal(2))
                ' When no centre is found, the method returns without resetting, so another radius
                ' can be typed.
                If ComponentMath.IsPtDblNothing(OriginPt) Then
                    Exit Sub
                End If
                Dim startangle As Double = 0
                Dim EndAngle As Double = 0
                ' Angles are measured from the centre to the chord ends held in Ps, not to the
                ' third point.
                CalArcInfo(OriginPt, radius, CadObj.TraceReal(0), startangle, EndAngle)

                ' The width is halved into an Integer, so Visual Basic's round-half-to-even
                ' applies. A width of 245 gives 122.5, which becomes 122; a width of 250 gives
                ' 125.
                Dim ply As Integer = GetGirderWidth(DBOperationClass.GetPubId(GetCurType))
                ply = ply / 2
                ' A new step is opened on CadObj before the four arc objects are appended, as in
                ' the other commit paths.
                CadObj.NewStep()
                ApendArcGirder(OriginPt, radius, startangle, EndAngle, ply, GetCurType)
                MouseMoveFlag = False
                Me.SetInitState()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns start and end angles about OriginPt for the chord Ps(0)–Ps(1). When GetTowLinesAngle
    ''' exceeds 180, the chord ends are swapped, so the arc starts from Ps(1) instead of Ps(0).
    ''' </summary>
    Private Sub CalArcInfo(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal pt As PointDouble, ByRef StartAngle As Double, ByRef EndAngle As Double)
        Dim k As Double = ComponentMath.GetTowLinesAngle(Ps(0), Ps(1), OriginPt)
        If k > 180 Then
            StartAngle = ComponentMath.GetLineAngle(Ps(1), OriginPt)
            EndAngle = ComponentMath.GetLineAngle(Ps(0), OriginPt)
        Else
            StartAngle = ComponentMath.GetLineAngle(Ps(0), OriginPt)
            EndAngle = ComponentMath.GetLineAngle(Ps(1), OriginPt)
        End If
        ' The end angle is kept above the start so the sweep is positive: start 300 and end 30
        ' become 300 and 390, a 90-degree sweep.
        If EndAngle < StartAngle Then
            EndAngle = EndAngle + 360
        End If
    End Sub
    ''' <summary>
    ''' Turns the paired list from GetLinePtByMLR into a point chain: the first pair's start,
    ''' followed by the end of every pair. Pairs (A,B),(B',C) give A,B,C, dropping the second
    ''' segment's own start B'. B and B' are the same point whenever the corner intersection was
    ''' found. Missing or empty input leaves ps as Nothing.
    ''' </summary>
    Private Sub TranListToPs(ByVal rePs As ArrayList, ByRef ps As PointDouble())
        ps = Nothing
        Dim ind As Integer
        If rePs Is Nothing Then Exit Sub
        If rePs.Count = 0 Then Exit Sub
        '----------------------------

        ReDim ps(0)
        ps(0) = CType(rePs.Item(0), PointDouble)
        ' Stepping by two visits each pair once. GetLinePtByMLR adds 2(n-1) items for n points, so
        ' ind+1 stays in range.
        For ind = 0 To rePs.Count - 1 Step 2
            ReDim Preserve ps(ps.Length)
            ps(ps.Length - 1) = CType(rePs.Item(ind + 1), PointDouble)
        Next
    End Sub
    ''' <summary>
    ''' Computes the two outline corners at vertex Cpt, where segment pt1–Cpt meets Cpt–pt2, at
    ''' distance width on either side. They are returned in the ByRef array Ps, which shadows the
    ''' class field of the same name.
    ''' </summary>
    Private Sub SrcLineAdjust(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Cpt As PointDouble, ByVal width As Integer, ByRef Ps As PointDouble())
        '移动pt1,pt2 使在cpt的最右边
        Dim pt3 As PointDouble()
        Dim pt4(1) As PointDouble
        ReDim pt3(1)
        pt3(0) = pt1
        pt3(1) = Cpt


        ' pt3 and pt4 are the first segment shifted by +width and -width. Their Cpt ends become
        ' the corners when the two segments run straight on.
        MathClass.MoveByCross(pt3(0), pt3(1), width)
        pt4(0) = pt1
        pt4(1) = Cpt



        MathClass.MoveByCross(pt4(0), pt4(1), -width)
        ReDim Ps(1)
        ' Directions within 0.01 degrees mean a straight joint. The offset lines would then not
        ' intersect, so the shifted end points are used instead.
        If Math.Abs(ComponentMath.GetLineAngle(pt1, Cpt) - ComponentMath.GetLineAngle(Cpt, pt2)) < 0.01 Then
            Ps(0) = pt3(1)
            Ps(1) = pt4(1)
        Else
            ' Otherwise each corner is the intersection of the two offset lines. The arguments are
            ' swapped in the second call to get the opposite side.
            ComponentMath.GetLineLineIntOutPt(pt1, width, pt2, width, Cpt, Ps(0))
            ComponentMath.GetLineLineIntOutPt(pt2, width, pt1, width, Cpt, Ps(1))
        End If
    End Sub

    ''' <summary>
    ''' Builds the closed preview SrcPs around centre chain Ps at half the current type's width; it
    ''' returns False for fewer than two points. The side points of vertex k go to SrcPs(k) and to
    ''' its mirror SrcPs(2n-1-k). For n=3 the ring is first-side p0,p1,p2, then other-side p2,p1,p0,
    ''' then p0 again.
    ''' </summary>
    Private Function SetPs(ByVal Ps As PointDouble()) As Boolean
        If Ps Is Nothing OrElse Ps.Length < 2 Then Return False
        Dim ply As Integer
        ' Length 2n+1: n points for each side plus the closing copy of SrcPs(0).
        ReDim SrcPs(Ps.Length * 2)
        Dim GirdPt(1) As PointDouble
        ' Two points give a rectangle. The +ply offset fills slots 0 and 1, the -ply offset fills
        ' slots 3 and 2 in reverse, and slot 4 closes the ring.
        If Ps.Length = 2 Then
            ply = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(GetCurType))
            ply = CInt(ply / 2)
            GirdPt(0) = Ps(0)
            GirdPt(1) = Ps(1)
            ComponentMath.MoveByCross(GirdPt(0), GirdPt(1), ply)
            SrcPs(0) = GirdPt(0)
            SrcPs(1) = GirdPt(1)
            '-----------------------------------
            GirdPt(0) = Ps(0)
            GirdPt(1) = Ps(1)
            ComponentMath.MoveByCross(GirdPt(0), GirdPt(1), -ply)
            SrcPs(SrcPs.Length - 2) = GirdPt(0)
            SrcPs(SrcPs.Length - 3) = GirdPt(1)
            SrcPs(SrcPs.Length - 1) = SrcPs(0)
            Return True
        End If
        '------------------
        ply = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(GetCurType))
        ' For longer chains only the first vertex is placed here; the inner vertices and the last
        ' vertex are filled below.
        ply = CInt(ply / 2)
        GirdPt(0) = Ps(0)
        GirdPt(1) = Ps(1)
        ComponentMath.MoveByCross(GirdPt(0), GirdPt(1), ply)
        SrcPs(0) = GirdPt(0)
        '-----------------------------------
        GirdPt(0) = Ps(0)
        GirdPt(1) = Ps(1)
        ComponentMath.MoveByCross(GirdPt(0), GirdPt(1), -ply)
        SrcPs(SrcPs.Length - 2) = GirdPt(0)
        SrcPs(SrcPs.Length - 1) = SrcPs(0) '闭合的

        '中间的顶点处理
        Dim Index As Integer
        ' Each inner vertex Index+1 is offset from the reversed previous segment when it repeats
        ' the next point or when the chain turns straight back on itself. Every other inner vertex
        ' takes SrcLineAdjust's corner intersections.
        For Index = 0 To Ps.Length - 3
            ' MoveByCross on the reversed segment Ps(Index+1)→Ps(Index) gives the candidate corner
            ' for the +ply pass.
            If ComponentMath.IsSamePoint(Ps(Index + 1), Ps(Index + 2)) Then
                GirdPt(0) = Ps(Index + 1)
                GirdPt(1) = Ps(Index)
                ComponentMath.MoveByCross(GirdPt(0), GirdPt(1), ply)
                ' Side test: if the line from the previous first-side point SrcPs(Index) to the
                ' candidate runs within 0.1 degree of the centre segment's direction, the
                ' candidate lies on the first side and goes forward. Otherwise it takes the mirror
                ' slot, and the -ply offset takes the forward slot.
                If Math.Abs(ComponentMath.GetLineAngle(SrcPs(Index), GirdPt(0)) - ComponentMath.GetLineAngle(Ps(Index), Ps(Index + 1))) < 0.1 Then
                    SrcPs(Index + 1) = GirdPt(0)

                    GirdPt(0) = Ps(Index + 1)
                    GirdPt(1) = Ps(Index)
                    ComponentMath.MoveByCross(GirdPt(0), GirdPt(1), -ply)
                    SrcPs(SrcPs.Length - Index - 3) = GirdPt(0)
                Else
                    SrcPs(SrcPs.Length - Index - 3) = GirdPt(0)

                    GirdPt(0) = Ps(Index + 1)
                    GirdPt(1) = Ps(Index)
                    ComponentMath.MoveByCross(GirdPt(0), GirdPt(1), -ply)
                    SrcPs(Index + 1) = GirdPt(0)

                End If

            ElseIf Math.Abs(ComponentMath.GetLineAngle(Ps(Index), Ps(Index + 1)) - ComponentMath.GetLineAngle(Ps(Index + 2), Ps(Index + 1))) < 0.1 Then
                ' Reached when previous→vertex and next→vertex point the same way within 0.1
                ' degree, meaning the chain folds back along itself at this vertex.
                GirdPt(0) = Ps(Index + 1)
                GirdPt(1) = Ps(Index)
                ComponentMath.MoveByCross(GirdPt(0), GirdPt(1), ply)
                If Math.Abs(ComponentMath.GetLineAngle(SrcPs(Index), GirdPt(0)) - ComponentMath.GetLineAngle(Ps(Index), Ps(Index + 1))) < 0.1 Then
                    SrcPs(Index + 1) = GirdPt(0)

                    GirdPt(0) = Ps(Index + 1)
                    GirdPt(1) = Ps(Index)
                    ComponentMath.MoveByCross(GirdPt(0), GirdPt(1), -ply)
                    SrcPs(SrcPs.Length - Index - 3) = GirdPt(0)
                Else
                    SrcPs(SrcPs.Length - Index - 3) = GirdPt(0)

                    GirdPt(0) = Ps(Index + 1)
                    GirdPt(1) = Ps(Index)
                    ComponentMath.MoveByCross(GirdPt(0), GirdPt(1), -ply)
                    SrcPs(Index + 1) = GirdPt(0)
                End If
            Else

                ' For a true corner, SrcLineAdjust supplies both miter points, and the same side
                ' test decides which one goes forward.
                SrcLineAdjust(Ps(Index), Ps(Index + 2), Ps(Index + 1), ply, GirdPt)
                If Math.Abs(ComponentMath.GetLineAngle(SrcPs(Index), GirdPt(0)) - ComponentMath.GetLineAngle(Ps(Index), Ps(Index + 1))) < 0.1 Then
                    SrcPs(Index + 1) = GirdPt(0)
                    SrcPs(SrcPs.Length - Index - 3) = GirdPt(1)
                Else
                    SrcPs(Index + 1) = GirdPt(1)
                    SrcPs(SrcPs.Length - Index - 3) = GirdPt(0)


                End If
            End If

        Next
        '计算最后一个点

        GirdPt(0) = Ps(Ps.Length - 1)
        GirdPt(1) = Ps(Ps.Length - 2)
        ' If the last two points coincide, the end pair copies its neighbours. (SrcPs.Length-1)/2
        ' is exactly n because Length-1 is even, so the last vertex fills slots n-1 and n.
        If ComponentMath.IsSamePoint(GirdPt(0), GirdPt(1)) Then
            SrcPs(((SrcPs.Length - 1) / 2) - 1) = SrcPs(((SrcPs.Length - 1) / 2) - 2)

            SrcPs(((SrcPs.Length - 1) / 2)) = SrcPs(((SrcPs.Length - 1) / 2) + 1)
        Else
            ' Otherwise the last segment is reversed and offset both ways. The same 0.1-degree
            ' test against SrcPs(n-2) decides which offset lands in slot n-1.
            ComponentMath.MoveByCross(GirdPt(0), GirdPt(1), ply)

            SrcPs(((SrcPs.Length - 1) / 2) - 1) = GirdPt(0)

            If Math.Abs(ComponentMath.GetLineAngle(SrcPs(((SrcPs.Length - 1) / 2) - 2), GirdPt(0)) - ComponentMath.GetLineAngle(Ps(Ps.Length - 2), Ps(Ps.Length - 1))) < 0.1 Then
                SrcPs(((SrcPs.Length - 1) / 2) - 1) = GirdPt(0)

                GirdPt(0) = Ps(Ps.Length - 1)
                GirdPt(1) = Ps(Ps.Length - 2)
                ComponentMath.MoveByCross(GirdPt(0), GirdPt(1), -ply)

                SrcPs(((SrcPs.Length - 1) / 2)) = GirdPt(0)
            Else
                GirdPt(0) = Ps(Ps.Length - 1)
                GirdPt(1) = Ps(Ps.Length - 2)
                ComponentMath.MoveByCross(GirdPt(0), GirdPt(1), -ply)
                SrcPs(((SrcPs.Length - 1) / 2) - 1) = GirdPt(0)

                GirdPt(0) = Ps(Ps.Length - 1)
                GirdPt(1) = Ps(Ps.Length - 2)
                ComponentMath.MoveByCross(GirdPt(0), GirdPt(1), ply)

                SrcPs(((SrcPs.Length - 1) / 2)) = GirdPt(0)
            End If

        End If

        Return True
    End Function

    ''' <summary>
    ''' Draws the rubber-band preview for the current style; nothing is drawn until enough points
    ''' exist.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If style = 1 Then
            ' Style 1: the picked points plus the live end (the last TraceReal entry) form the
            ' preview chain. Curtypes has one entry per picked point, which covers every segment
            ' of that chain, including the moving one.
            If TracePs Is Nothing Then
                Exit Sub
            End If
            Dim Trace(TracePs.Length) As PointDouble
            Dim i As Integer
            For i = 0 To TracePs.Length - 1
                Trace(i) = TracePs(i)
            Next
            Trace(Trace.Length - 1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            Dim rePs As ArrayList = Nothing
            ' The preview goes through the same alignment offsets as a committed beam. SetPs then
            ' turns the chain into an outline, drawn with srcPen.
            GetLinePtByMLR(Curtypes, Trace, rePs)
            Dim ps As PointDouble() = Nothing
            TranListToPs(rePs, ps)
            If SetPs(ps) = False Then
                Exit Sub

            End If
            If SrcPs Is Nothing Then Exit Sub
            DrawSrc(SrcPs, srcPen)
        ElseIf style = 2 Then
            ' Style 2 previews only once the second click has set MouseMoveFlag and a third trace
            ' point exists.
            If MouseMoveFlag = False Then
                Exit Sub
            End If
            If MouseMoveFlag = False Then
                Exit Sub
            End If
            Dim OriginPt As PointDouble = Nothing
            Dim startangle As Double = 0
            Dim EndAngle As Double = 0
            Dim Radius As Double = 0
            If CadObj.TraceReal.Length < 3 Then
                Exit Sub
            End If
            ' ThreeEnsureCircle gives the centre, radius and angles through the three traced
            ' points; on failure nothing is drawn.
            If ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(0), CadObj.TraceReal(1), CadObj.TraceReal(2), _
            OriginPt, Radius, startangle, EndAngle) = False Then
                Exit Sub
            End If
            ' The radius is converted to screen units: the centre and a point one radius to its
            ' left are both mapped through RealToSrc, and the distance between them is measured.
            ' DrawArc then works in screen coordinates.
            Dim zeroPt As New PointDouble
            zeroPt.X = OriginPt.X - Radius
            zeroPt.Y = OriginPt.Y

            OriginPt = CadObj.RealToSrc(OriginPt)
            zeroPt = CadObj.RealToSrc(zeroPt)
            Radius = ComponentMath.CalcDistance(zeroPt, OriginPt)
            ComponentMath.DrawArc(OriginPt, Radius, startangle, EndAngle, CadObj, False)
        ElseIf style = 3 Then
            ' Style 3: the cursor, converted to drawing units, sets the radius through the fixed
            ' chord Ps(0)–Ps(1). The preview arc is rebuilt on every move.
            If MouseMoveFlag = False Then Exit Sub
            '-----------------------
            Dim pt1 As PointDouble = CadObj.SrcToReal(p)
            Dim Radius As Double = ComponentMath.CalRadius(Ps(0), Ps(1), pt1)
            Dim OriginPt As PointDouble = ComponentMath.CalOriginPt(Ps(0), Ps(1), Radius, pt1)
            Dim startangle As Double = 0
            Dim EndAngle As Double = 0
            CalArcInfo(OriginPt, Radius, pt1, startangle, EndAngle)
            Dim zeroPt As New PointDouble
            zeroPt.X = OriginPt.X - Radius
            zeroPt.Y = OriginPt.Y

            OriginPt = CadObj.RealToSrc(OriginPt)
            zeroPt = CadObj.RealToSrc(zeroPt)
            Radius = ComponentMath.CalcDistance(zeroPt, OriginPt)
            ComponentMath.DrawArc(OriginPt, Radius, startangle, EndAngle, CadObj, False)

        End If

    End Sub

    ''' <summary>
    ''' A right click commits a style-1 polyline. In any other style, or with fewer than two traced
    ''' points, it cancels through KeyPress(0).
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Int32, ByVal Y As Int32, ByRef ret As Boolean)
        If style = 1 Then
            If CadObj.TraceReal.Length < 2 Then
                KeyPress(0)
                Exit Sub
            End If
            ' One step is opened for the whole polyline, then every segment is offset by the
            ' alignment rules in GetLinePtByMLR.
            CadObj.NewStep()
            Dim rePs As ArrayList = Nothing
            GetLinePtByMLR(Curtypes, CadObj.TraceReal, rePs)
            Dim ptst As PointDouble = Nothing
            Dim ptstt As PointDouble = Nothing
            Dim i As Integer
            ' rePs holds a start and an end per segment, so i/2 is exact and picks that segment's
            ' type from Curtypes.
            For i = 0 To rePs.Count - 1 Step 2
                ptst = CType(rePs(i), PointDouble)
                ptstt = CType(rePs(i + 1), PointDouble)
                ' Segments with an unset end point are skipped.
                If ComponentMath.IsPtDblNothing(ptst) Or ComponentMath.IsPtDblNothing(ptstt) Then Continue For
                ' Order matters here. LengthShortLine1 may move ptst or ptstt (both ByRef) onto an
                ' existing beam's centre line, and LengthShortLine2, YCLParallel and DrawGirder
                ' then use the trimmed ends.
                LengthShortLine1(ptst, ptstt)
                LengthShortLine2(ptst, ptstt, Curtypes(i / 2))
                YCLParallel(ptst, ptstt, Curtypes(i / 2))
                DrawGirder(ptst, ptstt, Curtypes(i / 2))
            Next
            CadObj.Repaint(1)
            SetInitState()
            Exit Sub
        End If
        KeyPress(0)
    End Sub
    ''' <summary>
    ''' Decides whether existing beam fid and a new beam of type curtype overlap in height. The new
    ''' top comes from the type's "基础顶绝对标高(mm)" property. When that property reads "取满基顶标高", the top
    ''' comes instead from the first object on layer Swalefno(RealJCLCNO, 807) whose shape overlaps
    ''' pt1–pt2. The bottom is top minus GetJCLHeightBytype, e.g. top 1500 with height 500 gives
    ''' 1000 to 1500, and IsCross compares that range with the existing beam's.
    ''' </summary>
    Private Function IsSameHeight(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal fid As Integer, ByVal curtype As Integer) As Boolean
        Dim downHeight As Integer
        Dim uoHeight As Integer
        Dim HeightText As String
        Dim jclheight As Integer
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(RealJCLCNO, fid, rec)
        Dim upHeight As Integer = 0
        Dim downheight1 As Integer = 0
        ' Reads the existing beam's up and down heights for the comparison.
        UpDownHeightClass.GetJCLUDHeight(CadObj, RealJCLCNO, fid, upHeight, downheight1)
        HeightText = ""
        uoHeight = 0
        HeightText = DBOperationClass.GetInsProperPapram(curtype, "基础顶绝对标高(mm)")
        If HeightText = "" Then
        End If
        ' The search box for the overlapping object is the bounding rectangle of pt1–pt2.
        If HeightText = "取满基顶标高" Then


            Dim graphy As GraphicsBlock = LayerObjectClass.ConstructGraphy(pt1, pt2)
            Dim mbr As New MBRVar
            LayerObjectClass.GetMbrValue(graphy, mbr)
            Dim layerno As Integer = LayerObjectClass.Swalefno(RealJCLCNO, 807)
            Dim ids() As Integer = Nothing
            CadObj.GetLayerObj(layerno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ids, True)
            ' No candidate object means no height can be taken, so the beams count as not
            ' overlapping.
            If ids Is Nothing Then
                Return False
            End If
            Dim i As Integer
            For i = 0 To ids.Length - 1
                Dim graphtmp As GraphicsBlock = CadObj.GetObjValue(layerno, ids(i))
                If OverlayClass.IsOverGraphy(graphy, graphtmp) Then
                    Dim Pt As New PointDouble((mbr.XMax + mbr.XMin) / 2, (mbr.YMax + mbr.YMin) / 2)
                    Dim mtupheight As Integer = 0
                    Dim layerfrom As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
                    Dim mtdownheight As Integer = 0
                    UpDownHeightClass.GetMTJUDHeight(CadObj, Pt, layerno, ids(i), layerfrom, mtupheight, mtdownheight)
                    ' Assigning the integer converts it to text. If no candidate overlaps, the
                    ' marker text stays in HeightText and the numeric check below returns False.
                    HeightText = mtupheight
                    Exit For
                End If
            Next

        End If
        jclheight = Func.GraphySizeClass.GetJCLHeightBytype(curtype)

        ' Non-numeric top text, including an empty property, returns False. The subtraction after
        ' it relies on implicit string-to-number conversion.
        If IsNumeric(HeightText) = False Then Return False
        uoHeight = HeightText - jclheight
        Return Func.DBOperationClass.IsCross(HeightText, uoHeight, upHeight, downheight1, 0)
    End Function
    ''' <summary>
    ''' 平行构件
    ''' </summary>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <param name="type"></param>
    ''' <remarks></remarks>
    Public Sub YCLParallel(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        ' Finds existing straight beams in the new segment's bounding box that run parallel to it
        ' and overlap in height. Each one is passed to Paralllel, which deletes or shortens it.
        ' Only PolyLineBlock objects are examined, so arc beams are skipped.
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(pt1, pt2, mbr)
        Dim ids As Integer() = Nothing
        CadObj.GetLayerObj(RealJCLCNO, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ids, True)
        If ids Is Nothing Then Exit Sub
        If ids.Length = 0 Then Exit Sub
        Dim ind As Integer

        Dim graphy As GraphicsBlock = Nothing
        For ind = 0 To ids.Length - 1
            graphy = Nothing
            graphy = CadObj.GetObjValue(RealJCLCNO, ids(ind))
            If graphy Is Nothing Then Continue For
            If TypeOf graphy Is PolyLineBlock Then
                Dim line1pt1 As PointDouble = CType(graphy, PolyLineBlock).ps(0)
                Dim line1pt2 As PointDouble = CType(graphy, PolyLineBlock).ps(1)
                If ComponentMath.IsParallel(pt1, pt2, line1pt1, line1pt2) Then
                    ' Beams at different heights are left alone, even when they are parallel and
                    ' overlap in plan.
                    If IsSameHeight(line1pt1, line1pt2, ids(ind), type) = False Then
                        Continue For
                    End If
                    Paralllel(pt1, pt2, line1pt1, line1pt2, ids(ind))
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Creates attribute rows for a piece pt1–pt2 of existing beam fid and returns the new item id,
    ''' to be stored in the record's status. Uniform values (field4 = 1 or equal end values) reuse
    ''' the old property. Otherwise each piece end is interpolated along the old end points.
    ''' Example: ends 6000 apart valued 1000 and 1600, with pt1 2000 from propPt1, give 1000 +
    ''' 2000*600/6000 = 1200.
    ''' </summary>
    Private Function EditGirderParam(ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As Integer
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim PropertyId As Integer = 0
        Dim paramindex As Integer = 0
        LayParamClass.Getlay_cpt_itemIds(rec.status, PropertyId, 0, 0, paramindex)
        Dim propPt1 As New PointDouble
        Dim propPt2 As New PointDouble
        Dim field2 As String = ""
        Dim field3 As String = ""
        Dim field6 As String = ""
        Dim field4 As Integer = 0
        '------------------------------------------
        LayParamClass.Getlay_cpt_property(PropertyId, propPt1, field2, propPt2, field3, Nothing, field6, field4)
        ' Constant values need no interpolation, so only a new item row pointing at the existing
        ' property is written.
        If field4 = 1 Or field2 = field3 Then
            Dim id1 As Integer = LayParamClass.GetLay_cpt_itemNextId
            Dim id2 As Integer = LayParamClass.GetLay_cpt_itemNextId
            LayParamClass.Insertlay_cpt_item(id1, PropertyId, 0, 0, id2)
            Return id1
        End If

        ' A piece end matching an old end copies that end's value exactly. Otherwise interpolation
        ' measures from whichever old end has the lower value. The values must then parse as
        ' numbers for the conversions.
        Dim desHeight1 As Double = 0
        Dim vdenHeight2 As Double = 0
        '-----------------------------
        If ComponentMath.IsSamePoint(pt1, propPt1) Then
            desHeight1 = CType(field2, Double)
        ElseIf ComponentMath.IsSamePoint(pt1, propPt2) Then
            desHeight1 = CType(field3, Double)
        Else

            Dim length As Double = ComponentMath.CalcDistance(propPt1, propPt2)
            Dim Templength As Double
            If CType(field2, Integer) > CType(field3, Integer) Then
                Templength = ComponentMath.CalcDistance(propPt2, pt1)
                desHeight1 = Templength * (CType(field2, Integer) - CType(field3, Integer)) / length + CType(field3, Integer)
            Else
                Templength = ComponentMath.CalcDistance(propPt1, pt1)
                desHeight1 = Templength * (CType(field3, Integer) - CType(field2, Integer)) / length + CType(field2, Integer)
            End If

        End If
        '-----------------------------
        If ComponentMath.IsSamePoint(pt2, propPt1) Then
            vdenHeight2 = CType(field2, Double)
        ElseIf ComponentMath.IsSamePoint(pt2, propPt2) Then
            vdenHeight2 = CType(field3, Double)
        Else

            Dim length As Double = ComponentMath.CalcDistance(propPt1, propPt2)
            Dim Templength As Double
            If CType(field2, Integer) > CType(field3, Integer) Then
                Templength = ComponentMath.CalcDistance(propPt2, pt2)
                vdenHeight2 = Templength * (CType(field2, Integer) - CType(field3, Integer)) / length + CType(field3, Integer)
            Else
                Templength = ComponentMath.CalcDistance(propPt1, pt2)
                vdenHeight2 = Templength * (CType(field3, Integer) - CType(field2, Integer)) / length + CType(field2, Integer)
            End If
        End If
        '-----------------------------
        Dim id3 As Integer = LayParamClass.GetLay_cpt_itemNextId
        ' CInt rounds the interpolated values into a new property that also holds the piece's end
        ' coordinates; the new item keeps the old param index.
        PropertyId = LayParamClass.GetLay_cpt_propertyNextId
        LayParamClass.Insertlay_cpt_property(PropertyId, 0, CInt(desHeight1), CInt(vdenHeight2), "", field6, pt1.X, pt1.Y, pt2.X, pt2.Y)
        LayParamClass.Insertlay_cpt_item(id3, PropertyId, 0, 0, paramindex)
        Return id3
    End Function
    ''' <summary>
    ''' Rewrites existing beam fid in place on fno and the next three layers: a fresh attribute item
    ''' from EditGirderParam, centre line ps1, outline ps2 and both labels. The distance between
    ''' outline points ps2(1) and ps2(2) sets the name-label offset; the description label sits one
    ''' FontSize less.
    ''' </summary>
    Private Sub EditGirder(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        Dim uppropertyId As Integer = EditGirderParam(fno, fid, ps1(0), ps1(1))
        Dim rec As New GraphyRec
        rec.fid = fid
        rec.type = type
        rec.status = uppropertyId
        rec.caption = Func.DBOperationClass.GetNameByType(type)
        EditLine(fno, rec, CadObj, ps1(0), ps1(1))
        EditLines(fno + 1, rec, CadObj, ps2)
        EditLineFont(fno + 2, rec, CadObj, ps1(0), ps1(1), CInt(ComponentMath.CalcDistance(ps2(1), ps2(2))))
        rec.caption = DBOperationClass.GetdescriptByType(type)
        EditLineFont(fno + 3, rec, CadObj, ps1(0), ps1(1), -FontSize + CInt(ComponentMath.CalcDistance(ps2(1), ps2(2))))
        Return

    End Sub
    ''' <summary>
    ''' Resolves overlap between new segment line1 and parallel existing beam fid (line2). If they
    ''' share an end and leave it in the same direction, the existing beam is deleted when the new
    ''' one is at least as long. Otherwise it is rebuilt over the uncovered rest: new A→B of 3000
    ''' and existing A→C of 5000 leave B→C of 2000. Shared ends leaving in opposite directions
    ''' change nothing.
    ''' </summary>
    Private Sub Paralllel(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble, ByVal fid As Integer)
        ' Each of the four branches handles one pairing of coincident ends, with both angles taken
        ' away from the shared point.
        If ComponentMath.IsSamePoint(line1pt1, line2pt1) Then
            Dim line1angle As Double = ComponentMath.GetLineAngle(line1pt2, line1pt1)
            Dim line2angle As Double = ComponentMath.GetLineAngle(line2pt2, line2pt1)
            If Math.Abs(line1angle - line2angle) < 0.1 Then
                If ComponentMath.CalcDistance(line1pt1, line1pt2) >= ComponentMath.CalcDistance(line2pt1, line2pt2) Then
                    ' Deleting from all four layers removes the beam entirely, because every layer
                    ' stores it under the same fid.
                    CadObj.DeleteObject(RealJCLCNO, fid)
                    CadObj.DeleteObject(RealJCLCNO1, fid)
                    CadObj.DeleteObject(RealJCLFCNO, fid)
                    CadObj.DeleteObject(RealJCLMSCNO, fid)
                Else
                    Dim rec1 As New GraphyRec
                    CadObj.GetRecByfid(RealJCLCNO, fid, rec1)
                    Dim Ps As PointDouble() = Nothing

                    Dim Ps1 As PointDouble() = Nothing
                    Dim ply As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec1.type))
                    ' The beam is rebuilt from the new segment's far end to the existing beam's
                    ' far end, keeping the existing beam's own type and width.
                    Func.GraphySizeClass.GetGirderPs(line1pt2, line2pt2, ply / 2, Ps1, Ps)

                    EditGirder(Ps1, Ps, RealJCLCNO, fid, rec1.type)
                End If
                Exit Sub
            End If
        ElseIf ComponentMath.IsSamePoint(line1pt1, line2pt2) Then
            Dim line1angle As Double = ComponentMath.GetLineAngle(line1pt2, line1pt1)
            Dim line2angle As Double = ComponentMath.GetLineAngle(line2pt1, line2pt2)
            If Math.Abs(line1angle - line2angle) < 0.1 Then
                If ComponentMath.CalcDistance(line1pt1, line1pt2) >= ComponentMath.CalcDistance(line2pt1, line2pt2) Then
                    CadObj.DeleteObject(RealJCLCNO, fid)
                    CadObj.DeleteObject(RealJCLCNO1, fid)
                    CadObj.DeleteObject(RealJCLFCNO, fid)
                    CadObj.DeleteObject(RealJCLMSCNO, fid)
                Else
                    Dim rec1 As New GraphyRec
                    CadObj.GetRecByfid(RealJCLCNO, fid, rec1)
                    Dim Ps As PointDouble() = Nothing

                    Dim Ps1 As PointDouble() = Nothing
                    Dim ply As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec1.type))
                    Func.GraphySizeClass.GetGirderPs(line2pt1, line1pt2, ply / 2, Ps1, Ps)

                    EditGirder(Ps1, Ps, RealJCLCNO, fid, rec1.type)
                End If
                Exit Sub
            End If
        ElseIf ComponentMath.IsSamePoint(line1pt2, line2pt1) Then
            Dim line1angle As Double = ComponentMath.GetLineAngle(line1pt1, line1pt2)
            Dim line2angle As Double = ComponentMath.GetLineAngle(line2pt2, line2pt1)
            If Math.Abs(line1angle - line2angle) < 0.1 Then
                If ComponentMath.CalcDistance(line1pt1, line1pt2) >= ComponentMath.CalcDistance(line2pt1, line2pt2) Then
                    CadObj.DeleteObject(RealJCLCNO, fid)
                    CadObj.DeleteObject(RealJCLCNO1, fid)
                    CadObj.DeleteObject(RealJCLFCNO, fid)
                    CadObj.DeleteObject(RealJCLMSCNO, fid)
                Else
                    Dim rec1 As New GraphyRec
                    CadObj.GetRecByfid(RealJCLCNO, fid, rec1)
                    Dim Ps As PointDouble() = Nothing

                    Dim Ps1 As PointDouble() = Nothing
                    Dim ply As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec1.type))
                    Func.GraphySizeClass.GetGirderPs(line2pt2, line1pt1, ply / 2, Ps1, Ps)

                    EditGirder(Ps1, Ps, RealJCLCNO, fid, rec1.type)
                End If
                Exit Sub
            End If
        ElseIf ComponentMath.IsSamePoint(line1pt2, line2pt2) Then
            Dim line1angle As Double = ComponentMath.GetLineAngle(line1pt1, line1pt2)
            Dim line2angle As Double = ComponentMath.GetLineAngle(line2pt1, line2pt2)
            If Math.Abs(line1angle - line2angle) < 0.1 Then
                If ComponentMath.CalcDistance(line1pt1, line1pt2) >= ComponentMath.CalcDistance(line2pt1, line2pt2) Then
                    CadObj.DeleteObject(RealJCLCNO, fid)
                    CadObj.DeleteObject(RealJCLCNO1, fid)
                    CadObj.DeleteObject(RealJCLFCNO, fid)
                    CadObj.DeleteObject(RealJCLMSCNO, fid)
                Else
                    Dim rec1 As New GraphyRec
                    CadObj.GetRecByfid(RealJCLCNO, fid, rec1)
                    Dim Ps As PointDouble() = Nothing

                    Dim Ps1 As PointDouble() = Nothing
                    Dim ply As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec1.type))
                    Func.GraphySizeClass.GetGirderPs(line2pt1, line1pt1, ply / 2, Ps1, Ps)

                    EditGirder(Ps1, Ps, RealJCLCNO, fid, rec1.type)

                End If
                Exit Sub
            End If
        Else
            ' No shared end. status receives the old property's flag, which sets the label pen for
            ' any pieces added below: the pen code itself, or the pen code plus one when the flag
            ' is 0.
            Dim rec As New GraphyRec
            CadObj.GetRecByfid(RealJCLCNO, fid, rec)
            Dim paramindex As Integer = 0
            Dim PropertyId As Integer = 0
            Dim status As Integer = 0
            Dim Str As Integer = rec.status
            LayParamClass.Getlay_cpt_itemIds(Str, PropertyId, 0, 0, paramindex)
            Dim Pt1 As New PointDouble
            Dim Pt2 As New PointDouble
            Dim field2 As String = Nothing
            Dim field3 As String = Nothing
            Dim field6 As String = Nothing
            LayParamClass.Getlay_cpt_property(PropertyId, Pt1, field2, Pt2, field3, Nothing, field6, status)
            ' Both new ends are projected onto the existing line. Where IsBreakLine accepts both
            ' projections, the existing beam is split into two pieces, each running from one
            ' existing end to the nearer projection.
            If ComponentMath.IsLineCantionLine(line1pt1, line1pt2, line2pt1, line2pt2, False) Then
                Dim cutPt As New PointDouble
                Dim interpt1 As PointDouble = ComponentMath.NormalLineInterSect(line1pt1, line2pt1, line2pt2)
                Dim interpt2 As PointDouble = ComponentMath.NormalLineInterSect(line1pt2, line2pt1, line2pt2)
                If ComponentMath.IsBreakLine(line2pt1, line2pt2, interpt1) AndAlso ComponentMath.IsBreakLine(line2pt1, line2pt2, interpt2) Then
                    ' Each existing end is paired with its closer projection, so the gap between
                    ' the two pieces is exactly the span of the new segment.
                    If ComponentMath.CalcDistance(interpt1, line2pt1) < ComponentMath.CalcDistance(interpt1, line2pt2) Then
                        Dim ps2() As PointDouble = Nothing
                        Dim Ps1() As PointDouble = Nothing
                        Dim plymax As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec.type))
                        Func.GraphySizeClass.GetGirderPs(line2pt1, interpt1, plymax / 2, ps2, Ps1)
                        ' Each piece gets its own interpolated attribute item and a new fid. The
                        ' original fid is deleted only after both pieces have been added.
                        Dim index As Integer = EditGirderParam(RealJCLCNO, fid, ps2(0), ps2(1))
                        rec.status = index
                        rec.fid = ProjFid.NextVal
                        Dim layertype As Integer = Func.DBOperationClass.GetLayPenCode(rec.type)
                        Dim layerInt As Integer = 0
                        If status <> 0 Then
                            layerInt = layertype
                        Else
                            layerInt = layertype + 1
                        End If
                        AddLine(RealJCLCNO, rec, ps2(0), ps2(1), layertype)
                        AddLines(RealJCLCNO1, rec, CadObj, Ps1, layertype, layertype)
                        AddLineFont(RealJCLFCNO, rec, CadObj, ps2(0), ps2(1), plymax, layerInt)
                        rec.caption = DBOperationClass.GetdescriptByType(rec.type)
                        AddLineFont(RealJCLMSCNO, rec, CadObj, ps2(0), ps2(1), -FontSize + CInt(ComponentMath.CalcDistance(Ps1(1), Ps1(2))), layerInt)
                        '----
                        Func.GraphySizeClass.GetGirderPs(line2pt2, interpt2, plymax / 2, ps2, Ps1)
                        index = EditGirderParam(RealJCLCNO, fid, ps2(0), ps2(1))
                        rec.status = index
                        rec.fid = ProjFid.NextVal
                        rec.caption = DBOperationClass.GetNameByType(rec.type)
                        AddLine(RealJCLCNO, rec, ps2(0), ps2(1), layertype)
                        AddLines(RealJCLCNO1, rec, CadObj, Ps1, layertype, layertype)
                        AddLineFont(RealJCLFCNO, rec, CadObj, ps2(0), ps2(1), plymax, layerInt)
                        rec.caption = DBOperationClass.GetdescriptByType(rec.type)
                        AddLineFont(RealJCLMSCNO, rec, CadObj, ps2(0), ps2(1), -FontSize + CInt(ComponentMath.CalcDistance(Ps1(1), Ps1(2))), layerInt)
                        CadObj.DeleteObject(RealJCLCNO, fid)
                        CadObj.DeleteObject(RealJCLCNO1, fid)
                        CadObj.DeleteObject(RealJCLFCNO, fid)
                        CadObj.DeleteObject(RealJCLMSCNO, fid)
                        Exit Sub
                    Else
                        Dim ps2() As PointDouble = Nothing
                        Dim Ps1() As PointDouble = Nothing
                        Dim plymax As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec.type))
                        Func.GraphySizeClass.GetGirderPs(line2pt1, interpt2, plymax / 2, ps2, Ps1)
                        Dim index As Integer = EditGirderParam(RealJCLCNO, fid, ps2(0), ps2(1))
                        rec.status = index

                        rec.fid = ProjFid.NextVal
                        Dim layertype As Integer = Func.DBOperationClass.GetLayPenCode(rec.type)
                        Dim layerInt As Integer = 0
                        If status <> 0 Then
                            layerInt = layertype
                        Else
                            layerInt = layertype + 1
                        End If
                        AddLine(RealJCLCNO, rec, ps2(0), ps2(1), layertype)
                        AddLines(RealJCLCNO1, rec, CadObj, Ps1, layertype, layertype)
                        AddLineFont(RealJCLFCNO, rec, CadObj, ps2(0), ps2(1), plymax, layerInt)
                        rec.caption = DBOperationClass.GetdescriptByType(rec.type)
                        AddLineFont(RealJCLMSCNO, rec, CadObj, ps2(0), ps2(1), -FontSize + CInt(ComponentMath.CalcDistance(Ps1(1), Ps1(2))), layerInt)
                        '----
                        Func.GraphySizeClass.GetGirderPs(line2pt2, interpt1, plymax / 2, ps2, Ps1)
                        index = EditGirderParam(RealJCLCNO, fid, ps2(0), ps2(1))
                        rec.status = index
                        rec.fid = ProjFid.NextVal
                        rec.caption = DBOperationClass.GetNameByType(rec.type)
                        AddLine(RealJCLCNO, rec, ps2(0), ps2(1), layertype)
                        AddLines(RealJCLCNO1, rec, CadObj, Ps1, layertype, layertype)
                        AddLineFont(RealJCLFCNO, rec, CadObj, ps2(0), ps2(1), plymax, layerInt)
                        rec.caption = DBOperationClass.GetdescriptByType(rec.type)
                        AddLineFont(RealJCLMSCNO, rec, CadObj, ps2(0), ps2(1), -FontSize + CInt(ComponentMath.CalcDistance(Ps1(1), Ps1(2))), layerInt)
                        CadObj.DeleteObject(RealJCLCNO, fid)
                        CadObj.DeleteObject(RealJCLCNO1, fid)
                        CadObj.DeleteObject(RealJCLFCNO, fid)
                        CadObj.DeleteObject(RealJCLMSCNO, fid)
                        Exit Sub
                    End If


                    '-----
                ElseIf ComponentMath.IsBreakLine(line2pt1, line2pt2, interpt1) Then
                    ' Only one projection is accepted. That point becomes the cut point, and the
                    ' existing beam keeps one side of it.
                    cutPt = interpt1
                ElseIf ComponentMath.IsBreakLine(line2pt1, line2pt2, interpt2) Then
                    cutPt = interpt2
                Else
                    ' Neither projection is accepted. If the existing beam's start projects onto
                    ' the new segment, the existing beam is deleted; otherwise nothing changes.
                    interpt1 = ComponentMath.NormalLineInterSect(line2pt1, line1pt1, line1pt2)
                    If ComponentMath.IsBreakLine(line1pt1, line1pt2, interpt1) Then
                        CadObj.DeleteObject(RealJCLCNO, fid)
                        CadObj.DeleteObject(RealJCLCNO1, fid)
                        CadObj.DeleteObject(RealJCLFCNO, fid)
                        CadObj.DeleteObject(RealJCLMSCNO, fid)
                        Exit Sub
                    End If
                    Exit Sub
                End If
                Dim Pt1Real As New PointDouble
                Dim Pt2Real As New PointDouble
                ' The existing end whose projection lands on the new segment is the covered one.
                ' The beam is rebuilt from the other end, Pt2Real, to the cut point.
                interpt1 = ComponentMath.NormalLineInterSect(line2pt1, line1pt1, line1pt2)
                If ComponentMath.IsBreakLine(line1pt1, line1pt2, interpt1) Then
                    Pt1Real = line2pt1
                    Pt2Real = line2pt2

                Else
                    Pt1Real = line2pt2
                    Pt2Real = line2pt1
                End If
                Dim rec1 As New GraphyRec
                CadObj.GetRecByfid(RealJCLCNO, fid, rec1)
                Dim girderPs2 As PointDouble() = Nothing

                Dim girderPs1 As PointDouble() = Nothing
                Dim ply As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec1.type))
                Func.GraphySizeClass.GetGirderPs(Pt2Real, cutPt, ply / 2, girderPs1, girderPs2)

                EditGirder(girderPs1, girderPs2, RealJCLCNO, fid, rec1.type)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns picked points ps into start/end pairs, one pair per segment, offset according to the
    ''' attribute dialog's ComboLeftWidth; types(k) is the type of the segment starting at ps(k).
    ''' Fewer than two points leave rePs untouched. At inner vertices the intersection of the two
    ''' offset lines is added twice: as the end of one segment and as the start of the next.
    ''' </summary>
    Public Sub GetLinePtByMLR(ByVal types As Integer(), ByVal ps As PointDouble(), ByRef rePs As ArrayList)
        If ps Is Nothing Then Exit Sub
        If ps.Length = 0 Or ps.Length = 1 Then
            Exit Sub
        End If

        rePs = New ArrayList()

        Dim i As Integer
        Dim cp1 As New PointDouble
        Dim radius As Double
        Dim Radius2 As Integer
        Dim radius1 As Integer
        Dim cp2 As New PointDouble
        Select Case JCLAttributeDlg.ComboLeftWidth.Text
            ' Centred: the picked points are used unchanged.
            Case "居中"
                For i = 0 To ps.Length - 2
                    rePs.Add(ps(i))
                    rePs.Add(ps(i + 1))
                Next
            ' Offset to the +90-degree side by half of each segment's width, with each half width
            ' rounded to an Integer.
            Case "靠右"
                radius1 = GetGirderWidth(DBOperationClass.GetPubId(types(0))) / 2
                Radius2 = 0
                radius = ComponentMath.GetLineAngle(ps(0), ps(1)) + 90
                rePs.Add(ComponentMath.GetExtendPt(ps(0), radius, radius1))
                For i = 1 To ps.Length - 2
                    radius1 = GetGirderWidth(DBOperationClass.GetPubId(types(i - 1))) / 2
                    Radius2 = GetGirderWidth(DBOperationClass.GetPubId(types(i))) / 2
                    cp1 = New PointDouble
                    ' When the offset lines have no intersection (IsPtDblNothing), each segment's
                    ' end is offset separately along the previous segment's normal.
                    ComponentMath.GetLineLineIntOutPt(ps(i - 1), radius1, ps(i + 1), Radius2, ps(i), cp1)

                    If ComponentMath.IsPtDblNothing(cp1) Then
                        radius = ComponentMath.GetLineAngle(ps(i - 1), ps(i)) + 90
                        rePs.Add(ComponentMath.GetExtendPt(ps(i), radius, radius1))
                        rePs.Add(ComponentMath.GetExtendPt(ps(i), radius, Radius2))

                    Else
                        rePs.Add(cp1)
                        rePs.Add(cp1)
                    End If
                Next
                Radius2 = GetGirderWidth(DBOperationClass.GetPubId(types(ps.Length - 2))) / 2
                radius = ComponentMath.GetLineAngle(ps(ps.Length - 2), ps(ps.Length - 1)) + 90
                rePs.Add(ComponentMath.GetExtendPt(ps(ps.Length - 1), radius, Radius2))
            ' Mirror of the previous case: -90-degree offsets, with the intersection arguments
            ' swapped to match.
            Case "靠左"
                radius1 = GetGirderWidth(DBOperationClass.GetPubId(types(0))) / 2
                Radius2 = 0
                radius = ComponentMath.GetLineAngle(ps(0), ps(1)) - 90
                rePs.Add(ComponentMath.GetExtendPt(ps(0), radius, radius1))
                For i = 1 To ps.Length - 2
                    radius1 = GetGirderWidth(DBOperationClass.GetPubId(types(i - 1))) / 2
                    Radius2 = GetGirderWidth(DBOperationClass.GetPubId(types(i))) / 2
                    cp1 = New PointDouble
                    ComponentMath.GetLineLineIntOutPt(ps(i + 1), Radius2, ps(i - 1), radius1, ps(i), cp1)
                    If ComponentMath.IsPtDblNothing(cp1) Then
                        radius = ComponentMath.GetLineAngle(ps(i - 1), ps(i)) - 90
                        rePs.Add(ComponentMath.GetExtendPt(ps(i), radius, radius1))
                        rePs.Add(ComponentMath.GetExtendPt(ps(i), radius, Radius2))

                    Else
                        rePs.Add(cp1)
                        rePs.Add(cp1)
                    End If
                Next
                Radius2 = GetGirderWidth(DBOperationClass.GetPubId(types(ps.Length - 2))) / 2
                radius = ComponentMath.GetLineAngle(ps(ps.Length - 2), ps(ps.Length - 1)) - 90
                rePs.Add(ComponentMath.GetExtendPt(ps(ps.Length - 1), radius, Radius2))
            ' Any other text is a numeric distance, and the offset becomes half the width minus
            ' that number, on the +90 side. Width 400 with "50" gives 150. Non-numeric text is
            ' reset to "0" in the dialog first, because CInt would otherwise throw.
            Case Else
                If IsNumeric(JCLAttributeDlg.ComboLeftWidth.Text) = False Then
                    JCLAttributeDlg.ComboLeftWidth.Text = "0"
                End If
                radius1 = (CInt(GetGirderWidth(DBOperationClass.GetPubId(types(0))) / 2) - CInt(JCLAttributeDlg.ComboLeftWidth.Text))
                Radius2 = 0

                radius = ComponentMath.GetLineAngle(ps(0), ps(1)) + 90
                rePs.Add(ComponentMath.GetExtendPt(ps(0), radius, radius1))
                Dim p1 As New PointDouble
                Dim p2 As New PointDouble
                Dim p3 As New PointDouble
                Dim p4 As New PointDouble
                ' Both offset segments are built explicitly and intersected with
                ' GetTowLineIntersecPt. When they do not meet, the code falls back to separate end
                ' offsets.
                For i = 1 To ps.Length - 2
                    p1 = ps(i - 1)
                    p2 = ps(i)
                    p3 = ps(i)
                    p4 = ps(i + 1)
                    radius1 = CInt(GetGirderWidth(DBOperationClass.GetPubId(types(i - 1))) / 2) - CInt(JCLAttributeDlg.ComboLeftWidth.Text)
                    Radius2 = CInt(GetGirderWidth(DBOperationClass.GetPubId(types(i))) / 2) - CInt(JCLAttributeDlg.ComboLeftWidth.Text)
                    radius = ComponentMath.GetLineAngle(p1, p2) + 90
                    p1 = ComponentMath.GetExtendPt(p1, radius, radius1)
                    p2 = ComponentMath.GetExtendPt(p2, radius, radius1)
                    radius = ComponentMath.GetLineAngle(p3, p4) + 90
                    p3 = ComponentMath.GetExtendPt(p3, radius, Radius2)
                    p4 = ComponentMath.GetExtendPt(p4, radius, Radius2)
                    cp2 = New PointDouble
                    cp2 = ComponentMath.GetTowLineIntersecPt(p1, p2, p3, p4)
                    If ComponentMath.IsPtDblNothing(cp2) Then
                        radius = ComponentMath.GetLineAngle(ps(i - 1), ps(i)) + 90
                        rePs.Add(ComponentMath.GetExtendPt(ps(i), radius, radius1))
                        rePs.Add(ComponentMath.GetExtendPt(ps(i), radius, Radius2))
                    Else
                        rePs.Add(cp2)
                        rePs.Add(cp2)
                    End If
                Next
                Radius2 = CInt(GetGirderWidth(DBOperationClass.GetPubId(types(ps.Length - 2))) / 2) - CInt(JCLAttributeDlg.ComboLeftWidth.Text)
                radius = ComponentMath.GetLineAngle(ps(ps.Length - 2), ps(ps.Length - 1)) + 90
                rePs.Add(ComponentMath.GetExtendPt(ps(ps.Length - 1), radius, Radius2))
        End Select
    End Sub


    ''' <summary>
    ''' 更改基础梁长度
    ''' </summary>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <remarks></remarks>
    Public Sub LengthShortLine1(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble)
        ' Shortens new segment pt1–pt2 (ByRef) against one existing beam. Candidates come from an
        ' outline-layer bounding-box search, and each candidate's centre line and width are read
        ' by the same fid from the centre-line layer. Both ends inside a non-parallel candidate's
        ' rectangle stops with no change. One end inside moves that end to the crossing with the
        ' centre line and stops. Example: with an existing 300-wide beam on the x-axis, an end at
        ' (0,100) moves to (0,0).
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(pt1, pt2, mbr)
        Dim ids As Integer() = Nothing
        LayerObjectClass.GetObjfidsBymbr(CadObj, mbr, RealJCLCNO1, ids)
        If ids Is Nothing Then Exit Sub
        Dim graphy As GraphicsBlock = Nothing
        Dim ply As Integer = 0
        Dim index As Integer
        Dim rec As New GraphyRec
        For index = 0 To ids.Length - 1
            graphy = CadObj.GetObjValue(RealJCLCNO, ids(index), rec)
            ply = GetGirderWidth(DBOperationClass.GetPubId(rec.type))

            If graphy Is Nothing Then Continue For
            If TypeOf graphy Is PolyLineBlock Then
                Dim line1pt1 As PointDouble = CType(graphy, PolyLineBlock).ps(0)
                Dim line1pt2 As PointDouble = CType(graphy, PolyLineBlock).ps(1)
                Dim line3pt1 As PointDouble = line1pt1
                Dim line3pt2 As PointDouble = line1pt2
                Dim line2pt1 As PointDouble = line1pt1
                Dim line2pt2 As PointDouble = line1pt2
                ' One extra unit on each side keeps an end lying exactly on the outline inside the
                ' test region. The rectangle is converted to System.Drawing.Point, which holds
                ' integer coordinates, before IsVisible tests it.
                ComponentMath.MoveByCross(line3pt1, line3pt2, CInt(ply / 2) + 1)
                ComponentMath.MoveByCross(line2pt1, line2pt2, -CInt(ply / 2) - 1)
                Using Regpath As New System.Drawing.Drawing2D.GraphicsPath
                Dim Ps(4) As PointDouble
                Ps(0) = line3pt1
                Ps(1) = line2pt1
                Ps(2) = line2pt2
                Ps(3) = line3pt2
                Ps(4) = line3pt1
                Dim ps11 As Drawing.Point() = Nothing
                ComponentMath.PsDblToPs(Ps, ps11)
                Regpath.AddLines(ps11)
                ' Parallel beams are left to YCLParallel.
                If ComponentMath.IsParallel(pt1, pt2, line1pt1, line1pt2) Then
                    Continue For
                Else
                    If Regpath.IsVisible(ComponentMath.PointDblToPoint(pt1)) AndAlso _
                       Regpath.IsVisible(ComponentMath.PointDblToPoint(pt2)) Then
                        Exit Sub
                    ElseIf Regpath.IsVisible(ComponentMath.PointDblToPoint(pt1)) Then
                        Dim Pt As PointDouble = ComponentMath.GetTowLineIntersecPt(pt1, pt2, line1pt1, line1pt2)
                        If ComponentMath.IsPtDblNothing(Pt) Then
                            Continue For
                        End If

                        pt1 = Pt
                        Exit Sub
                    ElseIf Regpath.IsVisible(ComponentMath.PointDblToPoint(pt2)) Then
                        Dim Pt As PointDouble = ComponentMath.GetTowLineIntersecPt(pt1, pt2, line1pt1, line1pt2)
                        If ComponentMath.IsPtDblNothing(Pt) Then
                            Continue For
                        End If
                        pt2 = Pt
                        Exit Sub
                    End If
                End If
                End Using
            Else
                ' An object that is not a straight polyline, such as an arc beam, ends the search.
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Shortens existing beams that reach into the new segment's footprint: a rectangle extending
    ''' half the new type's width plus one unit each side of pt1–pt2. The search stops when a
    ''' candidate has both ends inside. With one end inside, the beam is cut at its crossing with
    ''' pt1–pt2. If that crossing is its outside end, the beam is deleted; otherwise it is rebuilt
    ''' from the outside end to the crossing.
    ''' </summary>
    Public Sub LengthShortLine2(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByVal type As Integer)
        Dim graphy As GraphicsBlock = Nothing
        Dim ply As Integer = GetGirderWidth(DBOperationClass.GetPubId(type))
        Dim line1pt1 As PointDouble = pt1
        Dim line1pt2 As PointDouble = pt2
        Dim line2pt1 As PointDouble = pt1
        Dim line2pt2 As PointDouble = pt2
        ComponentMath.MoveByCross(line1pt1, line1pt2, CInt(ply / 2) + 1)
        ComponentMath.MoveByCross(line2pt1, line2pt2, -CInt(ply / 2) - 1)
        Dim Ps(4) As PointDouble
        Ps(0) = line1pt1
        Ps(1) = line2pt1
        Ps(2) = line2pt2
        Ps(3) = line1pt2
        Ps(4) = line1pt1
        Using Regpath As New System.Drawing.Drawing2D.GraphicsPath
        Dim ps11 As Drawing.Point() = Nothing
        ComponentMath.PsDblToPs(Ps, ps11)
        Regpath.AddLines(ps11)
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(Ps, mbr)
        Dim ids As Integer() = Nothing
        ' Candidates are centre lines on RealJCLCNO inside the rectangle's bounding box.
        LayerObjectClass.GetObjfidsBymbr(CadObj, mbr, RealJCLCNO, ids)
        If ids Is Nothing Then Exit Sub
        Dim rec As New GraphyRec
        Dim index As Integer
        For index = 0 To ids.Length - 1
            graphy = CadObj.GetObjValue(RealJCLCNO, ids(index), rec)
            If graphy Is Nothing Then Continue For
            If TypeOf graphy Is PolyLineBlock Then
                Dim line1pt1Real As PointDouble = CType(graphy, PolyLineBlock).ps(0)
                Dim line1pt2Real As PointDouble = CType(graphy, PolyLineBlock).ps(1)
                If Regpath.IsVisible(ComponentMath.PointDblToPoint(line1pt1Real)) AndAlso _
                Regpath.IsVisible(ComponentMath.PointDblToPoint(line1pt2Real)) Then
                    Exit Sub
                ElseIf Regpath.IsVisible(ComponentMath.PointDblToPoint(line1pt1Real)) Then
                    Dim Pt As PointDouble = ComponentMath.GetTowLineIntersecPt(pt1, pt2, line1pt1Real, line1pt2Real)
                    If ComponentMath.IsPtDblNothing(Pt) Then Continue For
                    ' A crossing at the outside end leaves nothing to keep, so Delete removes all
                    ' four layers of that beam.
                    If ComponentMath.IsSamePoint(line1pt2Real, Pt) Then
                        Delete(RealJCLCNO, ids(index))

                    Else
                        Dim Ps2() As PointDouble = Nothing
                        Dim Ps1() As PointDouble = Nothing
                        Dim plymax As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec.type))
                        ' The remaining part keeps the existing beam's own type and width.
                        Func.GraphySizeClass.GetGirderPs(line1pt2Real, Pt, plymax / 2, Ps1, Ps2)
                        EditGirder(Ps1, Ps2, RealJCLCNO, ids(index), rec.type)
                    End If
                ElseIf Regpath.IsVisible(ComponentMath.PointDblToPoint(line1pt2Real)) Then
                    Dim Pt As PointDouble = ComponentMath.GetTowLineIntersecPt(pt1, pt2, line1pt1Real, line1pt2Real)
                    If ComponentMath.IsPtDblNothing(Pt) Then Continue For
                    If ComponentMath.IsSamePoint(line1pt1Real, Pt) Then
                        Delete(RealJCLCNO, ids(index))
                    Else
                        Dim Ps2() As PointDouble = Nothing
                        Dim Ps1() As PointDouble = Nothing
                        Dim plymax As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec.type))
                        Func.GraphySizeClass.GetGirderPs(line1pt1Real, Pt, plymax / 2, Ps1, Ps2)
                        EditGirder(Ps1, Ps2, RealJCLCNO, ids(index), rec.type)
                    End If
                End If
            Else
                Exit For
            End If
        Next
        End Using
    End Sub

    ''' <summary>
    ''' Appends a new arc beam with a fresh attribute item and fid, the centre arc on the
    ''' centre-line layer, and two labels. The outline on the next layer is two concentric arcs at
    ''' Radius ± Ply, closed by two radial lines. Ply is half the width, so Radius 3000 and Ply 150
    ''' give arcs of 2850 and 3150.
    ''' </summary>
    Public Sub ApendArcGirder(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, ByVal type As Integer)
        Dim layer As Integer = 1
        Dim propertyid As Integer = ApendJCLParam(layer, "", "", "")
        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal
        rec.type = type
        rec.status = propertyid
        rec.caption = DBOperationClass.GetNameByType(type)
        Dim layertype As Integer = Func.DBOperationClass.GetLayPenCode(type)
        AddArc(RealJCLCNO, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, layertype)
        Dim LinObj(1) As PolyLineBlock
        Dim Ps1() As PointDouble = Nothing
        Dim Ps2() As PointDouble = Nothing
        Func.ComponentMath.GetArcTowPs(OriginPt, Radius - Ply, StartAngle, EndAngle, Ps1)
        Func.ComponentMath.GetArcTowPs(OriginPt, Radius + Ply, StartAngle, EndAngle, Ps2)
        LinObj(0) = LineObj(Ps1(0), Ps2(0))
        LinObj(1) = LineObj(Ps1(1), Ps2(1))
        Dim ArcObjs(1) As ArcBlock
        ArcObjs(0) = ArcObj(OriginPt, Radius - Ply, StartAngle, EndAngle)
        ArcObjs(1) = ArcObj(OriginPt, Radius + Ply, StartAngle, EndAngle)
        AddUnion(RealJCLCNO1, rec, CadObj, LinObj, ArcObjs, layertype, layertype)
        ' The name label sits Ply from the arc, and the description label FontSize less.
        AddArcFont(RealJCLFCNO, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply, layertype)
        rec.caption = DBOperationClass.GetdescriptByType(type)
        AddArcFont(RealJCLMSCNO, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply - FontSize, layertype)
    End Sub
    ''' <summary>
    ''' Rebuilds arc beam fid with a new type on fno and the next three layers, under a new fid; the
    ''' caller removes the old fid afterwards. The attribute item comes from EditLayParam. The name
    ''' label keeps the pen-plus-one variant when the old label on fno+2 used it.
    ''' </summary>
    Public Sub ChangeNameArcGirder(ByVal fno As Integer, ByVal fid As Integer, ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, ByVal type As Integer)
        Dim propertyid As Integer = LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal
        rec.type = type
        rec.status = propertyid
        rec.caption = DBOperationClass.GetNameByType(type)
        Dim layertype As Integer = Func.DBOperationClass.GetLayPenCode(type)
        AddArc(fno, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, layertype)
        Dim LinObj(1) As PolyLineBlock
        Dim Ps1() As PointDouble = Nothing
        Dim Ps2() As PointDouble = Nothing
        Func.ComponentMath.GetArcTowPs(OriginPt, Radius - Ply, StartAngle, EndAngle, Ps1)
        Func.ComponentMath.GetArcTowPs(OriginPt, Radius + Ply, StartAngle, EndAngle, Ps2)
        LinObj(0) = LineObj(Ps1(0), Ps2(0))
        LinObj(1) = LineObj(Ps1(1), Ps2(1))
        Dim ArcObjs(1) As ArcBlock
        ArcObjs(0) = ArcObj(OriginPt, Radius - Ply, StartAngle, EndAngle)
        ArcObjs(1) = ArcObj(OriginPt, Radius + Ply, StartAngle, EndAngle)
        AddUnion(fno + 1, rec, CadObj, LinObj, ArcObjs, layertype, layertype)
        Dim unionobj As GraphicsBlock = CadObj.GetObjValue(fno + 2, fid)
        If unionobj.PenCode = layertype + 1 Then
            AddArcFont(fno + 2, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply, layertype + 1)
        Else
            AddArcFont(fno + 2, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply, layertype)
        End If
        rec.caption = DBOperationClass.GetdescriptByType(type)

        AddArcFont(fno + 3, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply - FontSize, layertype)
    End Sub
    ''' <summary>
    ''' Left-click handler. Each branch reads the length of CadObj.TraceReal, which already includes
    ''' this click in drawing units, to tell which click this is.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Int32, ByVal Y As Int32, ByRef ret As Boolean)
        'CadObj.TraceReal（0）按实际尺寸值，CadObj.TracePt(0)按像素值
        If style = 1 Then
            CadObj.SetTipInfo(TipType.ttTipNone, "", "")
            ' Style 1 records the clicked point and the type current at that moment, keeping
            ' TracePs and Curtypes the same length as TextEnter does. Committing waits for a right
            ' click.
            If Curtypes Is Nothing Then
                ReDim Curtypes(0)
                ReDim TracePs(0)
            Else
                ReDim Preserve TracePs(TracePs.Length)
                ReDim Preserve Curtypes(Curtypes.Length)
            End If
            Curtypes(Curtypes.Length - 1) = GetCurType()
            TracePs(TracePs.Length - 1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
        ElseIf style = 2 Then
            ' Style 2: the first two clicks only update the prompt, and the second also enables
            ' the preview. The third click defines the arc through all three points.
            If CadObj.TraceReal.Length = 1 Then
                CadObj.SetTipInfo(TipType.ttTip, "请输入中间一点", "")
            ElseIf CadObj.TraceReal.Length = 2 Then
                CadObj.SetTipInfo(TipType.ttTip, "输入第三点", "")
                MouseMoveFlag = True
            ElseIf CadObj.TraceReal.Length = 3 Then
                Dim OriginPt As New PointDouble
                Dim startangle As Double = 0
                Dim EndAngle As Double = 0
                Dim Radius As Double = 0
                ' If no circle passes through the three points, the pick is reset without adding
                ' anything.
                If ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(0), CadObj.TraceReal(1), CadObj.TraceReal(2), _
                      OriginPt, Radius, startangle, EndAngle) = False Then
                    Me.SetInitState()
                    Exit Sub
                End If
                Dim ply As Integer = GetGirderWidth(DBOperationClass.GetPubId(GetCurType))
                ply = ply / 2
                CadObj.NewStep()
                ApendArcGirder(OriginPt, Radius, startangle, EndAngle, ply, GetCurType)
                MouseMoveFlag = False
                Me.SetInitState()
            End If
        ElseIf style = 3 Then
            ' Style 3: the first two clicks store the chord ends in Ps. Once MouseMoveFlag is set,
            ' a third click uses its own position for both the radius and the centre side,
            ' matching the preview.
            If MouseMoveFlag = False Then
                If CadObj.TraceReal.Length = 1 Then
                    Ps(0) = CadObj.TraceReal(0)
                    CadObj.SetTipInfo(TipType.ttTipNone, "请输入第二点", "")
                ElseIf CadObj.TraceReal.Length = 2 Then
                    Ps(1) = CadObj.TraceReal(1)
                    CadObj.SetTipInfo(TipType.ttInput, "输入半径", "")
                    MouseMoveFlag = True
                End If
            ElseIf CadObj.TraceReal.Length = 3 Then

                Dim Radius As Double = ComponentMath.CalRadius(Ps(0), Ps(1), CadObj.TraceReal(2))
                Dim OriginPt As PointDouble = ComponentMath.CalOriginPt(Ps(0), Ps(1), Radius, CadObj.TraceReal(2))
                Dim startangle As Double = 0
                Dim EndAngle As Double = 0
                CalArcInfo(OriginPt, Radius, CadObj.TraceReal(2), startangle, EndAngle)
                Dim ply As Integer = GetGirderWidth(DBOperationClass.GetPubId(GetCurType))
                ply = ply / 2
                CadObj.NewStep()
                ApendArcGirder(OriginPt, Radius, startangle, EndAngle, ply, GetCurType)
                MouseMoveFlag = False
                Me.SetInitState()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Removes fid from fno and the three following layers, which hold the same beam's outline and
    ''' labels; it returns True in every case.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
        CadObj.DeleteObject(fno + 3, fid)

        Return True
    End Function
    ''' <summary>
    ''' Retypes the beams listed in fids, rebuilding each one under a new fid at the new type's
    ''' width. Straight beams go through GetGirderPs and ChangeNameGirder, arcs through
    ''' ChangeNameArcGirder, and the old fid is then deleted from all four layers. A missing object
    ''' stops the loop, leaving the remaining fids unchanged and skipping the repaint.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)

        Dim i As Integer = 0
        Dim Fid As Integer
        For Fid = 0 To fids.Length - 1
            i = fids(Fid)
            Dim Graphy As GraphicsBlock = CadObj.GetObjValue(RealJCLCNO, i)
            If Graphy Is Nothing Then Exit Sub
            If TypeOf Graphy Is PolyLineBlock Then
                Dim Ps2(1) As PointDouble
                Ps2(0) = CType(Graphy, PolyLineBlock).ps(0)
                Ps2(1) = CType(Graphy, PolyLineBlock).ps(1)
                Dim Ps1() As PointDouble = Nothing
                Dim Ps() As PointDouble = Nothing
                Dim plymax As Integer = GetGirderWidth(DBOperationClass.GetPubId(type))
                Func.GraphySizeClass.GetGirderPs(Ps2(0), Ps2(1), plymax / 2, Ps1, Ps)
                ChangeNameGirder(RealJCLCNO, i, Ps1, Ps, type)
            Else
                Dim arc As New ArcBlock
                arc = CType(Graphy, ArcBlock)

                ' Centre and radius are recovered from the stored arc's bounding rectangle. The
                ' angles are converted as 360 minus each and swapped, so a stored 30 to 120
                ' becomes 240 to 330.
                Dim OriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
                Dim Radius As Double = ComponentMath.GetRadiusByMbr(arc.DblMbr)
                Dim EndAngle As Double = 360 - arc.EndAng
                Dim startangle As Double = 360 - arc.StartAng

                Dim ply As Integer = GetGirderWidth(DBOperationClass.GetPubId(type))
                ChangeNameArcGirder(RealJCLCNO, i, OriginPt, Radius, EndAngle, startangle, ply / 2, type)


            End If
            ' Deletion must follow the rebuild, because ChangeNameGirder and ChangeNameArcGirder
            ' read the old attributes and the old label's pen through the old fid.
            Delete(RealJCLCNO, i)
        Next
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Puts the tool back in its waiting state; it runs on activation, after each commit and after
    ''' a failed three-point arc. It sets the motion tool, clears the tip, shows the status prompt
    ''' and drawing cursor, clears the trace, turns the preview off, empties both pick arrays and
    ''' resets the chord points.
    ''' </summary>
    Private Sub SetInitState()
        Curtypes = Nothing
        CadObj.SetTool(ToolInfo.tiMotionCmd, Nothing, True) '设置当前工具
        CadObj.SetTipInfo(TipType.ttNone, "", "") '清除提示框
        CadObj.SetStatusTip("请拾取点") '设置状态栏文本
        CadObj.SetCursor(CursorType.crLineDraw) '设置光标类型
        CadObj.ResetTracePS()
        MouseMoveFlag = False
        Curtypes = Nothing
        TracePs = Nothing
        ReDim Ps(1)
        CadObj.Repaint(1)
    End Sub


    ''' <summary>
    ''' Appends a straight beam between centre points pt1 and pt2. Given half the type's width,
    ''' GetGirderPs returns the centre-line points and the outline points that ApendGirder writes.
    ''' </summary>
    Public Sub DrawGirder(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        Dim Ps1() As PointDouble = Nothing
        Dim Ps() As PointDouble = Nothing
        Dim plymax As Integer = GetGirderWidth(DBOperationClass.GetPubId(type))
        Func.GraphySizeClass.GetGirderPs(pt1, pt2, plymax / 2, Ps1, Ps)
        ApendGirder(Ps1, Ps, type)
    End Sub
    ''' <summary>
    ''' Returns the first value GetMapInfoById gives for pubid, or 0 when there is none. A zero
    ''' width makes every offset zero, so outlines collapse onto the centre line.
    ''' </summary>
    Public Function GetGirderWidth(ByVal pubid As Integer) As Integer
        Dim re As Integer() = Nothing
        DBOperationClass.GetMapInfoById(pubid, re)
        If re Is Nothing Then
            Return 0
        End If
        Return re(0)
    End Function
    ''' <summary>
    ''' Recomputes the centre line and outline for pt1–pt2 at the type's width and passes them to
    ''' EditL.
    ''' </summary>
    Private Sub EditGirder(ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer, ByVal IsProper As Integer, ByVal upHeigth1 As String, ByVal upheigth2 As String)
        Dim Ps1() As PointDouble = Nothing
        Dim Ps() As PointDouble = Nothing
        Dim plymax As Integer = GetGirderWidth(DBOperationClass.GetPubId(type))
        Func.GraphySizeClass.GetGirderPs(pt1, pt2, plymax / 2, Ps1, Ps)
        EditL(Ps1, Ps, fno, fid, type)
    End Sub

    ''' <summary>
    ''' Allocates ids for a new item, property and param row. It writes the item pointing at the
    ''' other two, and the property with the given flag, the height texts and zero coordinates. It
    ''' returns the item id, which callers store in the record's status.
    ''' </summary>
    Public Function ApendJCLParam(ByVal IsProper As Integer, ByVal upheight1 As String, ByVal upheight2 As String, ByVal downheight As String) As Integer
        Dim NextID As Integer = LayParamClass.GetLay_cpt_itemNextId
        Dim PortyId As Integer = LayParamClass.GetLay_cpt_propertyNextId
        Dim layparamid As Integer = LayParamClass.GetLay_ParamNextId
        LayParamClass.Insertlay_cpt_item(NextID, PortyId, 0, 0, layparamid)
        LayParamClass.Insertlay_cpt_property(PortyId, IsProper, upheight1, upheight2, downheight, Nothing, 0, 0, 0, 0)
        Return NextID
    End Function


    ''' <summary>
    ''' Writes a new straight beam under a fresh fid, each part on its own layer. The parts are the
    ''' centre line, the outline, a name label offset by the full width and a description label
    ''' offset by width minus FontSize.
    ''' </summary>
    Private Sub ApendGirder(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal type As Integer)
        Dim statusindex As String = ""
        Dim index As Integer = ApendJCLParam(1, statusindex, statusindex, "")
        '-----------------------------
        Dim rec As New GraphyRec
        rec.status = index
        rec.fid = ProjFid.NextVal
        rec.type = type
        rec.caption = DBOperationClass.GetNameByType(type)
        Dim layertype As Integer = Func.DBOperationClass.GetLayPenCode(type)
        AddLines(RealJCLCNO, rec, CadObj, ps1, layertype, 0)
        AddLines(RealJCLCNO1, rec, CadObj, ps2, layertype, layertype)
        AddLineFont(RealJCLFCNO, rec, CadObj, ps1(0), ps1(1), GetGirderWidth(DBOperationClass.GetPubId(rec.type)), layertype)
        rec.caption = DBOperationClass.GetdescriptByType(type)
        AddLineFont(RealJCLMSCNO, rec, CadObj, ps1(0), ps1(1), GetGirderWidth(DBOperationClass.GetPubId(rec.type)) - FontSize, layertype)
    End Sub
    ''' <summary>
    ''' Straight counterpart of ChangeNameArcGirder: it writes a new fid and type on fno to fno+3,
    ''' with the attribute item from EditLayParam. The old name label's pen-plus-one variant is
    ''' preserved.
    ''' </summary>
    Private Sub ChangeNameGirder(ByVal fno As Integer, ByVal fid As Integer, ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal type As Integer)
        Dim index As Integer = Func.LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim rec As New GraphyRec
        rec.status = index
        rec.fid = ProjFid.NextVal
        rec.type = type
        rec.caption = DBOperationClass.GetNameByType(type)
        Dim layertype As Integer = DBOperationClass.GetLayPenCode(type)
        AddLines(fno, rec, CadObj, ps1, layertype, 0)
        AddLines(fno + 1, rec, CadObj, ps2, layertype, layertype)
        Dim unionobj As GraphicsBlock = CadObj.GetObjValue(fno + 2, fid)
        If unionobj.PenCode = layertype + 1 Then
            AddLineFont(fno + 2, rec, CadObj, ps1(0), ps1(1), GetGirderWidth(DBOperationClass.GetPubId(rec.type)), layertype + 1)
        Else
            AddLineFont(fno + 2, rec, CadObj, ps1(0), ps1(1), GetGirderWidth(DBOperationClass.GetPubId(rec.type)), layertype)
        End If
        rec.caption = DBOperationClass.GetdescriptByType(type)

        AddLineFont(fno + 3, rec, CadObj, ps1(0), ps1(1), GetGirderWidth(DBOperationClass.GetPubId(rec.type)) - FontSize, layertype)
    End Sub
    ''' <summary>
    ''' Redraws every beam tied to pubid, for example after its width changes. GetTypebyPubId
    ''' returns parallel arrays of graphic types and component types; each pair selects a real
    ''' centre-line layer and the fids of that type. Every beam found there is rebuilt at
    ''' GetGirderWidth(pubid). Straight beams go through EditL, and arcs through EditArcL, using the
    ''' same 360-minus angle conversion as ChangeNameCPT.
    ''' </summary>
    Public Overrides Sub ReDraw(ByVal theCadobj As CadLib.CadCore, ByVal pubid As Integer, ByVal graphytype As Integer)
        CadObj = theCadobj
        Dim JCLGraphyTypes As Integer() = Nothing
        Dim types As Integer() = Nothing

        DBOperationClass.GetTypebyPubId(pubid, JCLGraphyTypes, types)
        If types Is Nothing Then Exit Sub
        Dim ids() As Integer = Nothing
        Dim i As Integer
        For i = 0 To types.Length - 1
            ' JCLGraphyTypes(i) and types(i) are read as a pair, so the two arrays must have equal
            ' length.
            Dim fnoReal As Integer = GetRealCNO(JCLGraphyTypes(i), JCLCNO)
            GetFidsByType(fnoReal, CadObj, types(i), ids)
            If ids Is Nothing OrElse ids.Length = 0 Then Continue For
            Dim ind As Integer
            '---------
            Dim gra As GraphicsBlock
            Dim Ps() As PointDouble
            Dim Ps1() As PointDouble
            Dim plymax As Integer
            For ind = 0 To ids.Length - 1
                gra = CadObj.GetObjValue(fnoReal, ids(ind))
                If gra Is Nothing Then Continue For
                plymax = GetGirderWidth(pubid)
                If TypeOf gra Is PolyLineBlock Then
                    Ps = Nothing
                    Ps1 = Nothing
                    Func.GraphySizeClass.GetGirderPs(CType(gra, PolyLineBlock).ps(0), CType(gra, PolyLineBlock).ps(1), plymax / 2, Ps, Ps1)
                    EditL(Ps, Ps1, fnoReal, ids(ind), types(i))
                Else
                    Dim OriginPt As PointDouble = New PointDouble
                    Dim Radius As Double = 0
                    Dim startAngle As Double = 0
                    Dim EndAngle As Double = 0
                    OriginPt = ComponentMath.GetOriginPtByMbr(CType(gra, ArcBlock).DblMbr)
                    Radius = ComponentMath.GetRadiusByMbr(CType(gra, ArcBlock).DblMbr)
                    startAngle = 360 - CType(gra, ArcBlock).EndAng
                    EndAngle = 360 - CType(gra, ArcBlock).StartAng

                    EditArcL(OriginPt, Radius, startAngle, EndAngle, plymax / 2, fnoReal, ids(ind), types(i))

                End If
            Next
        Next
        CadObj.ResetTracePS()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Copies beams from paper yPaperId to mPaperId. The target's four layers are cleared for
    ''' comptype's pen code, and the layer is initialised on the target. CopyCom then returns
    ''' parallel arrays: deltypes, the source types, and deltypeInts, the types to store. Each
    ''' matching source beam is appended to the four target layers under one new fid, with its
    ''' attribute item copied through EditLayParam.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim ptr(3) As Integer
        ptr(0) = CadObj.GetRealFno(mPaperId, JCLCNO)
        ptr(1) = CadObj.GetRealFno(mPaperId, JCLCNO1)
        ptr(2) = CadObj.GetRealFno(mPaperId, JCLFCNO)
        ptr(3) = CadObj.GetRealFno(mPaperId, JCLMSCNO)

        LayerObjectClass.ClearLayer(ptr, Func.DBOperationClass.GetLayPenCode(comptype), CadObj)
        InitLayer("基础梁", mPaperId)
        Dim deltypes() As Integer = Nothing
        Dim deltypeInts() As Integer = Nothing
        CopyCom(yPaperId, mPaperId, comptype, deltypes, deltypeInts)
        Dim JCLCNOyReal As Integer = 0
        Dim JCLCNommReal As Integer = 0
        JCLCNOyReal = CadObj.GetRealFno(yPaperId, JCLCNO)
        JCLCNommReal = CadObj.GetRealFno(mPaperId, JCLCNO)
        If deltypes Is Nothing Then Exit Sub
        Dim index As Integer
        For index = 0 To deltypes.Length - 1

            Dim ids As Integer() = Nothing
            ' Source fids are found by matching field 2 against each entry of deltypes, and every
            ' copy is stored with the paired deltypeInts type.
            CadObj.GetFidsByField(JCLCNOyReal, ids, 2, deltypes(index))
            If ids Is Nothing Then Continue For
            If ids.Length = 0 Then Continue For
            Dim kk As Integer
            kk = deltypeInts(index)
            Dim i As Integer
            Dim rec As New GraphyRec
            Dim Str As String = Func.DBOperationClass.GetNameByType(kk)
            Dim descStr As String
            rec.type = kk
            descStr = Func.DBOperationClass.GetdescriptByType(kk)
            '---------修正system.outofmemory错误--------------
            Dim graphy As GraphicsBlock
            Dim vstatus As Integer
            Dim ids1 As Integer

            For i = 0 To ids.Length - 1
                vstatus = 0
                ids1 = ids(i)
                Dim graphicsID As Integer = ProjFid.NextVal
                vstatus = Func.LayParamClass.EditLayParam(CadObj, JCLCNOyReal, ids1, 0, 0)
                rec.status = vstatus
                rec.fid = graphicsID
                ' The caption is reset to the name on every pass, because the description branch
                ' below overwrites it on the shared rec.
                rec.caption = Str
                graphy = CadObj.GetObjValue(JCLCNOyReal, ids1)
                CadObj.AppendObject(JCLCNommReal, graphy, rec)
                graphy = CadObj.GetObjValue(JCLCNOyReal + 1, ids1)
                CadObj.AppendObject(JCLCNommReal + 1, graphy, rec)
                graphy = CadObj.GetObjValue(JCLCNOyReal + 2, ids1)
                CadObj.AppendObject(JCLCNommReal + 2, graphy, rec)
                graphy = CadObj.GetObjValue(JCLCNOyReal + 3, ids1)
                ' The description layer is copied only when the source has an object there.
                If graphy Is Nothing Then
                Else
                    rec.caption = descStr
                    CadObj.AppendObject(JCLCNommReal + 3, graphy, rec)
                End If
            Next

        Next

    End Sub

    ''' <summary>
    ''' Rebuilds arc beam fid with new geometry, and does nothing if fno+1 holds no outline. If the
    ''' outline's PatternCode is 3, a full copy is added under a new fid and the old fid is deleted
    ''' from all four layers. Otherwise the four objects are edited in place under the same fid.
    ''' CalcArcLabPos places the name label at 200 + Ply from the arc and the description label
    ''' FontSize less.
    ''' </summary>
    Public Sub EditArcL(ByVal Originpt As PointDouble, ByVal Radius As Double, ByVal startAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        Dim upPropertryId As Integer
        Dim FG As GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        If FG Is Nothing Then
            Exit Sub
        End If
        upPropertryId = Func.LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim rec As New GraphyRec
        rec.fid = fid
        rec.type = type
        rec.status = upPropertryId
        rec.caption = Func.DBOperationClass.GetNameByType(type)
        If FG.PatternCode = 3 Then
            Dim layertype As Integer = Func.DBOperationClass.GetLayPenCode(type)
            rec.fid = ProjFid.NextVal
            AddArc(fno, rec, CadObj, Originpt, Radius, startAngle, EndAngle, layertype)
            Dim LinObj(1) As PolyLineBlock
            Dim Ps1() As PointDouble = Nothing
            Dim Ps2() As PointDouble = Nothing
            Func.ComponentMath.GetArcTowPs(Originpt, Radius - Ply, startAngle, EndAngle, Ps1)
            Func.ComponentMath.GetArcTowPs(Originpt, Radius + Ply, startAngle, EndAngle, Ps2)
            LinObj(0) = LineObj(Ps1(0), Ps2(0))
            LinObj(1) = LineObj(Ps1(1), Ps2(1))
            Dim ArcObjs(1) As ArcBlock
            ArcObjs(0) = ArcObj(Originpt, Radius - Ply, startAngle, EndAngle)
            ArcObjs(1) = ArcObj(Originpt, Radius + Ply, startAngle, EndAngle)
            AddUnion(fno + 1, rec, CadObj, LinObj, ArcObjs, layertype, layertype)

            '----------------
            Dim textLabel As New TextObjectBlock
            ' One TextObjectBlock serves both labels; its text is switched to the description
            ' before the second write.
            textLabel.TextStr = rec.caption
            textLabel.TextSize = FontSize
            CalcArcLabPos(textLabel, Originpt, Radius, startAngle, EndAngle, FontSize, 200 + Ply)
            CadObj.AppendObject(fno + 2, textLabel, rec)
            '----------------
            textLabel.TextSize = FontSize
            CalcArcLabPos(textLabel, Originpt, Radius, startAngle, EndAngle, FontSize, -FontSize + 200 + Ply)
            rec.caption = Func.DBOperationClass.GetdescriptByType(type)
            textLabel.TextStr = rec.caption
            CadObj.AppendObject(fno + 3, textLabel, rec)
            '-----------------------------------
            CadObj.DeleteObject(fno, fid)
            CadObj.DeleteObject(fno + 1, fid)
            CadObj.DeleteObject(fno + 2, fid)
            CadObj.DeleteObject(fno + 3, fid)
        Else
            ' In-place branch: rec keeps the existing fid, so EditArc, EditUnion and EditObject
            ' replace the current objects.
            rec.fid = fid
            EditArc(fno, rec, CadObj, Originpt, Radius, startAngle, EndAngle)
            Dim LinObj(1) As PolyLineBlock
            Dim Ps1() As PointDouble = Nothing
            Dim Ps2() As PointDouble = Nothing
            ComponentMath.GetArcTowPs(Originpt, Radius - Ply, startAngle, EndAngle, Ps1)
            ComponentMath.GetArcTowPs(Originpt, Radius + Ply, startAngle, EndAngle, Ps2)
            LinObj(0) = LineObj(Ps1(0), Ps2(0))
            LinObj(1) = LineObj(Ps1(1), Ps2(1))
            Dim ArcObjs(1) As ArcBlock
            ArcObjs(0) = ArcObj(Originpt, Radius - Ply, startAngle, EndAngle)
            ArcObjs(1) = ArcObj(Originpt, Radius + Ply, startAngle, EndAngle)
            EditUnion(fno + 1, rec, CadObj, LinObj, ArcObjs)

            '----------------
            Dim textLabel As New TextObjectBlock
            textLabel.TextStr = rec.caption
            textLabel.TextSize = FontSize
            CalcArcLabPos(textLabel, Originpt, Radius, startAngle, EndAngle, FontSize, 200 + Ply)
            CadObj.EditObject(fno + 2, rec.fid, textLabel, rec)

            '----------------
            textLabel.TextSize = FontSize
            CalcArcLabPos(textLabel, Originpt, Radius, startAngle, EndAngle, FontSize, -FontSize + 200 + Ply)
            rec.caption = DBOperationClass.GetdescriptByType(type)
            textLabel.TextStr = rec.caption
            CadObj.EditObject(fno + 3, rec.fid, textLabel, rec)
        End If
    End Sub
    ''' <summary>
    ''' Straight counterpart of EditArcL. With a PatternCode 3 outline, the beam is re-added under a
    ''' new fid with the type's pen and the old fid is deleted. Otherwise the four objects are
    ''' edited in place. The label offsets come from the distance between outline points ps2(1) and
    ''' ps2(2).
    ''' </summary>
    Public Sub EditL(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        '------------
        Dim upPropertryId As Integer
        Dim FG As GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        If FG Is Nothing Then
            Exit Sub
        End If

        If FG.PatternCode = 3 Then
            upPropertryId = Func.LayParamClass.EditLayParam(CadObj, fno, fid)
            Dim CopyRec As New GraphyRec
            CopyRec.fid = fid
            CopyRec.type = type
            CopyRec.status = upPropertryId
            CopyRec.caption = Func.DBOperationClass.GetNameByType(type)
            CopyRec.fid = ProjFid.NextVal
            Dim linetype As Integer = Func.DBOperationClass.GetLayPenCode(type)
            AddLine(fno, CopyRec, ps1(0), ps1(1), linetype)
            AddLines(fno + 1, CopyRec, CadObj, ps2, linetype, linetype)
            AddLineFont(fno + 2, CopyRec, CadObj, ps1(0), ps1(1), CInt(ComponentMath.CalcDistance(ps2(1), ps2(2))), linetype)
            CopyRec.caption = DBOperationClass.GetdescriptByType(type)
            AddLineFont(fno + 3, CopyRec, CadObj, ps1(0), ps1(1), -FontSize + CInt(ComponentMath.CalcDistance(ps2(1), ps2(2))), linetype)
            '-----------------------------------
            CadObj.DeleteObject(fno, fid)
            CadObj.DeleteObject(fno + 1, fid)
            CadObj.DeleteObject(fno + 2, fid)
            CadObj.DeleteObject(fno + 3, fid)
            Exit Sub
        End If
        '--------------------
        upPropertryId = Func.LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim rec As New GraphyRec
        rec.fid = fid
        rec.type = type
        rec.status = upPropertryId
        rec.caption = DBOperationClass.GetNameByType(type)

        rec.fid = fid
        EditLine(fno, rec, CadObj, ps1(0), ps1(1))
        EditLines(fno + 1, rec, CadObj, ps2)
        EditLineFont(fno + 2, rec, CadObj, ps1(0), ps1(1), CInt(ComponentMath.CalcDistance(ps2(1), ps2(2))))
        rec.caption = DBOperationClass.GetdescriptByType(type)
        EditLineFont(fno + 3, rec, CadObj, ps1(0), ps1(1), -FontSize + CInt(ComponentMath.CalcDistance(ps2(1), ps2(2))))
    End Sub
End Class
