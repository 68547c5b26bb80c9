' Runs an interactive CAD tool that places doors, windows, openings, door-with-window units and
' bay windows on a single wall, which may be straight or an arc. A first left click (SetpCount 0)
' locks one wall: it stores LockFno and LockFid, and GetLockLineOrLockArc fills LockLine or
' LockArc. The component is then placed either by a second click or by typing a distance, which
' TextEnter handles. MouseMove draws a live preview. SetDoorPS and SetDoorArc turn a cursor point
' into the component's point array and also update the dimension anchor EndAxes. The category
' comes from the text of g_ProperParam.ComboClass, and whether LockLine is set decides between the
' straight-wall and arc-wall paths throughout.
Imports System.Drawing.Drawing2D
Imports CadLib
Imports CADLib.DrawingLib
Imports Func

Partial Public Class SetMCDClass
    Inherits DoorClass

    Public Shared Style As Integer = 1
    ''' <summary>
    ''' Step counter for the two-click workflow: 0 means waiting for a wall to be picked, 1 means a
    ''' wall is locked and the next click or typed distance places the component.
    ''' </summary>
    Private SetpCount As Integer = 0
    ''' <summary>
    ''' Written by EnsurLabEndAxes inside SetDoorPS/SetDoorArc on every preview; TextEnter measures
    ''' the typed distance or angle from this point, so a mouse move must have happened after
    ''' locking the wall.
    ''' </summary>
    Private EndAxes As PointDouble '标注点
    '-----用于捕捉距离的 单面墙 或墙洞
    Protected LockLine() As PointDouble = Nothing
    Protected LockArc As ArcShape = Nothing
    ''' <summary>
    ''' Set from GetRealCNO(WallClass.QCNO) when a wall is locked and passed on to the window,
    ''' opening and bay-window point builders; TextEnter refuses to run while this or LockFid is 0.
    ''' </summary>
    Protected LockFno As Integer '防止该墙已被删除 用于检测洞
    ''' <summary>
    ''' Id of the single selected wall object, taken from the filtered selection in LeftClick.
    ''' </summary>
    Protected LockFid As Integer
    ''' <summary>
    ''' Side indicator recomputed by EnsurDirection on each MouseMove from where the cursor lies
    ''' relative to the wall; LeftClick and TextEnter reuse the last value, so placement follows the
    ''' side last hovered.
    ''' </summary>
    Protected flag As Integer = 0
    ''' <summary>
    ''' Preview pen; replaced in Init by GetSrcPenColor for the category selected at that moment and
    ''' not reassigned anywhere else in this class.
    ''' </summary>
    Private srcPen As Pen = Pens.White

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Entry point when the tool is activated; it aborts through KeyPress(0) if there is no current
    ''' component row, otherwise it opens the dialog, makes the three door/window layers visible and
    ''' resets the tool state.
    ''' </summary>
    Public Overrides Sub Init()
        If IsCurRow() = False Then
            MsgBox("请先添加构件！")
            KeyPress(0)
            Exit Sub
        End If
        Doordlg.Show()
        Doordlg.SetInit(Me) '初始化构件
        Doordlg.Refresh()
        InitLayer("门窗洞")
        ' Three layer codes (indices 0 to 2) are collected so that SetLayerVisible can switch them
        ' all on in one call.
        ReDim CNOArry(2)
        CNOArry(0) = RealMCNO
        CNOArry(1) = RealMCNO1
        CNOArry(2) = RealMFCNO
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        srcPen = GetSrcPenColor(g_ProperParam.ComboClass.Text)
        SetInitState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Every key, whatever its code, simply resets the tool through ResetState.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
    ''' <summary>
    ''' A right click behaves like a key press, cancelling the current step; ret is not touched.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub
    ''' <summary>
    ''' Closes the property dialog and clears state when another tool takes over.
    ''' </summary>
    Public Overrides Sub Leave()
        Doordlg.Close()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' In step 0 the click locks a wall; in step 1 it computes the component at the clicked point,
    ''' rejects it if it overlaps an existing one on the RealMCNO layer, and appends it.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If SetpCount = 0 Then
            CadObj.GetSelectedObj()
            Dim Flist() As Integer = Nothing

            ' FilterFid reduces the raw selection to walls that can host openings; only exactly
            ' one survivor lets the tool advance.
            FilterFid(CadObj.SelectFid, Flist) '取可选可布置墙洞的集合
            If (Flist IsNot Nothing) AndAlso Flist.Length = 1 Then
                LockFno = GetRealCNO(WallClass.QCNO)
                LockFid = Flist(0) '记录墙洞信息
                CadObj.ClearSelected(True)
                CadObj.Repaint(1)
                ' LockLine or LockArc is derived from the traced click point, so with a
                ' multi-segment wall the clicked location decides which segment is used.
                GetLockLineOrLockArc(CadObj.TraceReal(0))
                SetpCount = 1
                ' Switching to the vertical-line tool and showing a distance prompt lets the user
                ' type a value that TextEnter then receives.
                CadObj.SetTool(ToolInfo.VertLine, Nothing, True)
                CadObj.SetTipInfo(TipType.Input, "请输入距离", "")
            Else
                ' Any count other than one, including none, shows this message and leaves
                ' SetpCount at 0.
                MsgBox("选择的墙太多，请选择一面墙")
            End If
        ElseIf SetpCount = 1 Then
            ' The counter is reset before any early exit, so every path below returns the tool to
            ' the wall-picking step.
            SetpCount = 0
            CadObj.NewStep()
            Dim Pt As PointDouble = CadObj.TraceReal(0)
            If LockLine IsNot Nothing Then
                Dim ps() As PointDouble = Nothing
                ' flag here is the side last computed by MouseMove, not a fresh value for this
                ' click.
                SetDoorPS(Pt, flag, ps, g_ProperParam.ComboClass.Text, GetCurType())

                ' Minimum array sizes differ by category: a door needs at least 3 points, and
                ' exactly 3 selects the ApendM form while longer arrays use ApendM1. Windows,
                ' openings and door-with-window units need 10 points and bay windows 14. Shorter
                ' arrays or Nothing abort silently.
                Select Case g_ProperParam.ComboClass.Text
                    Case "门"
                        If ps Is Nothing Then
                            Exit Sub
                        ElseIf ps.Length < 3 Then
                            Exit Sub
                        ElseIf ps.Length = 3 Then
                            ' For a 3-point door the overlap test uses the segment ps(0)-ps(1),
                            ' checked against the RealMCNO layer using the pen code of the current
                            ' category.
                            Dim tempgb As GraphicsBlock = LayerObjectClass.ConstructGraphy(ps(0), ps(1))
                            Dim layid As Integer = DBOperationClass.GetLayPenCode(g_ProperParam.ComboClass.Text)
                            If IsCoincide(tempgb, RealMCNO, layid) Then
                                MsgBox("不能重复布置")
                                Exit Sub
                            End If
                            ApendM(GetCurType, ps)
                        Else
                            ' Longer door arrays take their footprint from ps(1)-ps(3) rather than
                            ' ps(0)-ps(1).
                            Dim tempgb As GraphicsBlock = LayerObjectClass.ConstructGraphy(ps(1), ps(3))
                            Dim layid As Integer = DBOperationClass.GetLayPenCode(g_ProperParam.ComboClass.Text)
                            If IsCoincide(tempgb, RealMCNO, layid) Then
                                MsgBox("不能重复布置")
                                Exit Sub
                            End If

                            ApendM1(GetCurType, ps)
                        End If

                    Case "窗", "洞", "门联窗"
                        If ps Is Nothing Then
                            Exit Sub
                        ElseIf ps.Length < 10 Then
                            Exit Sub
                        Else
                            Dim tempgb As GraphicsBlock = LayerObjectClass.ConstructGraphy(ps(0), ps(1))
                            Dim layid As Integer = DBOperationClass.GetLayPenCode(g_ProperParam.ComboClass.Text)
                            If IsCoincide(tempgb, RealMCNO, layid) Then
                                MsgBox("不能重复布置")
                                Exit Sub
                            End If
                            ApendCD(GetCurType, ps)
                        End If
                    Case "飘窗"
                        If ps Is Nothing Then
                            Exit Sub
                        ElseIf ps.Length < 14 Then
                            Exit Sub
                        Else
                            ' Bay windows are tested on the segment ps(2)-ps(3) of their 14-point
                            ' outline.
                            Dim tempgb As GraphicsBlock = LayerObjectClass.ConstructGraphy(ps(2), ps(3))
                            Dim layid As Integer = DBOperationClass.GetLayPenCode(g_ProperParam.ComboClass.Text)
                            If IsCoincide(tempgb, RealMCNO, layid) Then
                                MsgBox("不能重复布置")
                                Exit Sub
                            End If

                            ' Only the bay-window append also receives the wall number, wall id
                            ' and side flag.
                            ApendPc(GetCurType, LockFno, LockFid, flag, ps)
                        End If
                End Select
            Else
                Dim ps() As PointDouble = Nothing
                SetDoorArc(Pt, flag, ps, g_ProperParam.ComboClass.Text, GetCurType())

                Select Case g_ProperParam.ComboClass.Text
                    Case "门"
                        If ps Is Nothing Then
                            Exit Sub
                        ElseIf ps.Length < 3 Then
                            Exit Sub
                        ElseIf ps.Length = 3 Then
                            ' The overlap arc must be the minor arc between the two door points.
                            ' When the angle is 180 or more, the start moves to ps(1) and the
                            ' sweep becomes 360 minus the angle. For example, 300 gives a start at
                            ' ps(1) and a 60-degree sweep, 120 keeps ps(0) with 120, and exactly
                            ' 180 starts at ps(1) with a 180-degree sweep.
                            Dim angle As Double = GetTowLinesAngle(ps(0), ps(1), LockArc.OriginPt)
                            Dim startangle As Double = 0
                            If angle < 180 Then
                                startangle = GetLineAngle(ps(0), LockArc.OriginPt)
                            Else
                                startangle = GetLineAngle(ps(1), LockArc.OriginPt)
                            End If
                            If angle > 180 Then
                                angle = 360 - angle
                            End If
                            ' The test shape is an arc on the wall's own circle (same origin and
                            ' radius), so it is compared to existing arc-shaped components.
                            Dim tempgb As GraphicsBlock = LayerObjectClass.ConstructGraphy(LockArc.OriginPt, LockArc.Radius, startangle, startangle + angle)
                            Dim layid As Integer = DBOperationClass.GetLayPenCode(g_ProperParam.ComboClass.Text)
                            If IsCoincide(tempgb, RealMCNO, layid) Then
                                MsgBox("不能重复布置")
                                ' On a duplicate, the arc path reinitialises the tool before
                                ' leaving.
                                SetInitState()
                                Exit Sub
                            End If
                            ApendArcM(LockArc.OriginPt, LockArc.Radius, GetCurType, ps)
                        Else
                            ' Same minor-arc normalisation as above, but using ps(1) and ps(3) for
                            ' the longer door array.
                            Dim angle As Double = GetTowLinesAngle(ps(1), ps(3), LockArc.OriginPt)
                            Dim startangle As Double = 0
                            If angle < 180 Then
                                startangle = GetLineAngle(ps(1), LockArc.OriginPt)
                            Else
                                startangle = GetLineAngle(ps(3), LockArc.OriginPt)
                            End If
                            If angle > 180 Then
                                angle = 360 - angle
                            End If
                            Dim tempgb As GraphicsBlock = LayerObjectClass.ConstructGraphy(LockArc.OriginPt, LockArc.Radius, startangle, startangle + angle)
                            Dim layid As Integer = DBOperationClass.GetLayPenCode(g_ProperParam.ComboClass.Text)
                            If IsCoincide(tempgb, RealMCNO, layid) Then
                                MsgBox("不能重复布置")
                                SetInitState()
                                Exit Sub
                            End If
                            ApendArcM1(LockArc.OriginPt, LockArc.Radius, GetCurType, ps)
                        End If

                    ' On arc walls the window-type array needs only 8 points, against 10 on
                    ' straight walls.
                    Case "窗", "洞", "门联窗"
                        If ps Is Nothing Then
                            Exit Sub
                        ElseIf ps.Length < 8 Then
                            Exit Sub
                        Else
                            ' Here the sweep starts at ps(0) and uses the angle as returned,
                            ' without the 180-degree folding applied to doors.
                            Dim angle As Double = GetTowLinesAngle(ps(0), ps(1), LockArc.OriginPt)
                            Dim startangle As Double = GetLineAngle(ps(0), LockArc.OriginPt)
                            Dim tempgb As GraphicsBlock = LayerObjectClass.ConstructGraphy(LockArc.OriginPt, LockArc.Radius, startangle, startangle + angle)
                            Dim layid As Integer = DBOperationClass.GetLayPenCode(g_ProperParam.ComboClass.Text)
                            If IsCoincide(tempgb, RealMCNO, layid) Then
                                MsgBox("不能重复布置")
                                SetInitState()
                                Exit Sub
                            End If
                            ApendArcCD(LockArc.OriginPt, LockArc.Radius, GetCurType, ps)
                        End If

                    Case "飘窗"
                        If ps Is Nothing Then
                            Exit Sub
                        ElseIf ps.Length < 14 Then
                            Exit Sub
                        Else
                            Dim angle As Double = GetTowLinesAngle(ps(0), ps(1), LockArc.OriginPt)
                            Dim startangle As Double = GetLineAngle(ps(0), LockArc.OriginPt)
                            Dim tempgb As GraphicsBlock = LayerObjectClass.ConstructGraphy(LockArc.OriginPt, LockArc.Radius, startangle, startangle + angle)
                            Dim layid As Integer = DBOperationClass.GetLayPenCode(g_ProperParam.ComboClass.Text)
                            If IsCoincide(tempgb, RealMCNO, layid) Then
                                MsgBox("不能重复布置")
                                SetInitState()
                                Exit Sub
                            End If
                            ' Unlike ApendPc on straight walls, the arc bay-window append is not
                            ' given LockFno, LockFid or flag.
                            ApendArcPC(LockArc.OriginPt, LockArc.Radius, GetCurType(), ps)
                        End If

                End Select
            End If
            ' After a successful append the tool is reinitialised and the view redrawn.
            SetInitState()
            CadObj.Repaint(1)
        End If
    End Sub
    ''' <summary>
    ''' Places the component from a typed value measured from EndAxes. On a straight wall the value
    ''' is a distance along the wall; on an arc wall it is an angular offset in degrees around the
    ''' arc centre.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' Nonzero LockFno and LockFid show that a wall has been locked; `Or` evaluates both sides,
        ' which is harmless here.
        If LockFno = 0 Or LockFid = 0 Then Exit Sub
        If IsNumeric(Value1) = False Then
            Value1 = "0"
        End If
        CadObj.NewStep()
        Dim ps() As PointDouble = Nothing

        If LockLine IsNot Nothing Then
            '获取当前墙洞的角度
            Dim angle As Double
            ' The wall angle is read with its endpoints in one order or the other depending on
            ' whether EndAxes sits on LockLine(0), so the typed distance runs along the wall
            ' measured from the anchor end.
            If IsSamePoint(LockLine(0), EndAxes) = True Then
                angle = GetLineAngle(LockLine(1), LockLine(0))
            Else
                angle = GetLineAngle(LockLine(0), LockLine(1))
            End If

            Dim tempPt As PointDouble
            ' Value1 is a String and is converted implicitly to a number. Typing 900 first gives
            ' (EndAxes.X+900, EndAxes.Y); the rotation about EndAxes then keeps that 900-unit
            ' distance but aligns it with the wall.
            tempPt.X = EndAxes.X + Value1
            tempPt.Y = EndAxes.Y
            RotatePoint(tempPt, angle, EndAxes)
            SetDoorPS(tempPt, flag, ps, g_ProperParam.ComboClass.Text, GetCurType())
            Select Case g_ProperParam.ComboClass.Text
                Case "门"
                    ' A Nothing array falls through without exiting, so SetInitState still runs;
                    ' this typed path performs no IsCoincide duplicate check before appending.
                    If ps Is Nothing Then
                    ElseIf ps.Length < 3 Then
                        Exit Sub
                    ElseIf ps.Length = 3 Then
                        ApendM(GetCurType, ps)
                    Else
                        ApendM1(GetCurType, ps)
                    End If
                Case "窗", "洞", "门联窗"
                    If ps Is Nothing Then
                    ElseIf ps.Length < 10 Then
                        Exit Sub
                    Else
                        ApendCD(GetCurType, ps)

                    End If
                Case "飘窗"
                    If ps Is Nothing Then
                    ElseIf ps.Length < 14 Then
                        Exit Sub
                    Else
                        ApendPc(GetCurType, LockFno, LockFid, flag, ps)

                    End If
            End Select
        Else
            '求出弧墙两个端点
            Dim points(1) As PointDouble
            ' Fills points with the two end points of the arc wall, which are needed to find which
            ' end EndAxes coincides with.
            GetArcTowPs(LockArc.OriginPt, LockArc.Radius, LockArc.StartAngle, LockArc.EndAngle, points)
            '计算旋转角度
            Dim angle As Integer = 0
            ' Assigning to an Integer rounds the typed value to whole degrees, for example "12.7"
            ' becomes 13. The sign depends on which arc end the anchor is at, so positive input
            ' always moves away from that end.
            If IsSamePoint(points(0), EndAxes) = True Then
                angle = Value1
            Else
                angle = -Value1
            End If
            '重新计算旋转点
            Dim tempPt As PointDouble
            tempPt = New PointDouble
            ' The new point lies on the wall's circle: it starts from the anchor's direction from
            ' the centre, is offset by the typed angle, and sits at the arc radius. Typing 15 with
            ' the anchor at points(0) moves it 15 degrees from the anchor.
            tempPt = GetExtendPt(LockArc.OriginPt, GetLineAngle(EndAxes, LockArc.OriginPt) + angle, LockArc.Radius)
            SetDoorArc(tempPt, flag, ps, g_ProperParam.ComboClass.Text, GetCurType())
            Select Case g_ProperParam.ComboClass.Text
                Case "门"
                    If ps Is Nothing Then
                    ElseIf ps.Length < 3 Then
                        Exit Sub
                    ElseIf ps.Length = 3 Then
                        ApendArcM(LockArc.OriginPt, LockArc.Radius, GetCurType, ps)
                    Else
                        ApendArcM1(LockArc.OriginPt, LockArc.Radius, GetCurType, ps)
                    End If

                Case "窗", "洞", "门联窗"
                    If ps Is Nothing Then
                    ElseIf ps.Length < 8 Then
                        Exit Sub
                    Else
                        ApendArcCD(LockArc.OriginPt, LockArc.Radius, GetCurType, ps)

                    End If

                Case "飘窗"
                    If ps Is Nothing Then
                    ElseIf ps.Length < 14 Then
                        Exit Sub
                    Else
                        ApendArcPC(LockArc.OriginPt, LockArc.Radius, GetCurType(), ps)

                    End If

            End Select
        End If
        SetInitState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Draws the preview: before a wall is locked it uses SetPs at the cursor; afterwards it
    ''' recomputes flag and the component for the locked wall, then draws the dimension label.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If SetpCount > 0 Then
            Dim Pt As PointDouble = CadObj.SrcToReal(p)
            Dim ps() As PointDouble = Nothing
            If LockLine IsNot Nothing Then
                flag = EnsurDirection(LockLine(0), LockLine(1), Pt)
                SetDoorPS(Pt, flag, ps, g_ProperParam.ComboClass.Text, GetCurType())
                Select Case g_ProperParam.ComboClass.Text
                    Case "门"
                        If ps Is Nothing Then
                            Exit Sub
                        ElseIf ps.Length < 3 Then
                            Exit Sub
                        Else '有值时才转化成屏幕坐标
                            ' Points are computed in real coordinates and converted to screen
                            ' coordinates only after the size check, because drawing happens in
                            ' screen space.
                            For i As Integer = 0 To ps.Length - 1
                                ps(i) = CadObj.RealToSrc(ps(i))
                            Next

                        End If

                        DrawM(ps, srcPen)

                    Case "窗", "洞", "门联窗"
                        If ps Is Nothing Then
                            Exit Sub
                        ElseIf ps.Length < 10 Then
                            Exit Sub
                        Else
                            For i As Integer = 0 To ps.Length - 1
                                ps(i) = CadObj.RealToSrc(ps(i))
                            Next
                        End If

                        DrawCD(ps, srcPen)
                    Case "飘窗"
                        If ps Is Nothing Then
                            Exit Sub
                        ElseIf ps.Length < 14 Then
                            Exit Sub
                        Else
                            For i As Integer = 0 To ps.Length - 1
                                ps(i) = CadObj.RealToSrc(ps(i))
                            Next
                        End If

                        DrawPc(ps, srcPen)

                End Select
                ' The dimension label is drawn after the shape and only when no early exit
                ' happened above.
                DrawLab()

            Else
                ' The arc overload of EnsurDirection decides the side from the cursor relative to
                ' LockArc.
                flag = EnsurDirection(LockArc, Pt)
                SetDoorArc(Pt, flag, ps, g_ProperParam.ComboClass.Text, GetCurType())
                Select Case g_ProperParam.ComboClass.Text
                    Case "门"
                        If ps Is Nothing Then
                            Exit Sub
                        ElseIf ps.Length < 3 Then
                            Exit Sub
                        Else
                            For i As Integer = 0 To ps.Length - 1
                                ps(i) = CadObj.RealToSrc(ps(i))
                            Next


                        End If

                        DrawArcM(ps, srcPen)

                    Case "窗", "洞", "门联窗"
                        If ps Is Nothing Then
                            Exit Sub
                        ElseIf ps.Length < 8 Then
                            Exit Sub
                        End If

                        DrawArcCD(ps, srcPen)

                    Case "飘窗"
                        If ps Is Nothing Then
                            Exit Sub
                        ElseIf ps.Length < 14 Then
                            Exit Sub
                        Else
                            For i As Integer = 0 To ps.Length - 1
                                ps(i) = CadObj.RealToSrc(ps(i))
                            Next

                        End If

                        DrawArcPc(ps, srcPen)
                End Select
                DrawArcLab()
            End If
        Else '未选中轴线时
            Dim r As GraphicsBlock = Nothing
            ' SetPs draws its own preview with srcPen before returning.
            If SetPs(CadObj.TraceReal(0), r, GetCurType()) = False Then Exit Sub

            DrawSrc(r)

        End If
    End Sub

    ''' <param name="Pt">起始绘制点</param>
    Private Function SetPs(ByVal Pt As PointDouble, ByRef reObj As GraphicsBlock, ByVal type As Integer) As Boolean
        Dim ps() As PointDouble = Nothing
        Dim oldPoint As PointDouble = Pt
        Dim p1, p2 As PointDouble
        p1 = Pt
        p2 = GetExtendPt(Pt, 0, 1000)
        Dim ret As Boolean
        Dim maxLen As Integer = 200 '最大绘制门的长度
        Select Case g_ProperParam.ComboClass.Text
            Case "门"
                GetMps(Pt, p1, p2, 1, ps, type)
            Case "窗"
                GetCps(Pt, p1, p2, maxLen, ps)
            Case "洞"
                GetCps(Pt, p1, p2, maxLen, ps)
            Case "飘窗"
                ' The bay-window subtype is looked up from the database through the component's
                ' public id; a subtype not listed below ends the preview by returning False.
                Dim curType As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(type))
                If curType = GraphType.飘阳台 Then
                    GetPCpsByAngle(Pt, p1, p2, maxLen, 1, ps)

                ElseIf curType = GraphType.封闭飘窗 Then
                    GetPCpsT(Pt, p1, p2, maxLen, 1, ps)
                ElseIf curType = GraphType.L状飘窗 Then
                    GetRectLPCps(Pt, p1, p2, maxLen, 1, ps)
                ElseIf curType = GraphType.L状飘窗逆 Then
                    GetRectRPCps(Pt, p1, p2, maxLen, 1, ps)
                ElseIf curType = GraphType.弧形飘窗 Then
                    GetTXPCps(Pt, p1, p2, maxLen, 1, ps)
                ElseIf curType = GraphType.弧形飘窗凸 Then
                    GetTXLPCps(Pt, p1, p2, maxLen, 1, ps)
                ElseIf curType = GraphType.弧形飘窗逆 Then
                    GetTXRPCps(Pt, p1, p2, maxLen, 1, ps)
                ElseIf curType = GraphType.弧形飘窗凸逆 Then
                    GetTXDPCps(Pt, p1, p2, maxLen, 1, ps)
                Else
                    Return False
                End If
            Case "门联窗"
                GetCps(Pt, p1, p2, maxLen, ps)
        End Select
        Select Case g_ProperParam.ComboClass.Text
            Case "门"
                ' Same minimum array sizes as in LeftClick: 3 for doors, 10 for window types and
                ' 14 for bay windows.
                If ps Is Nothing OrElse ps.Length < 3 Then
                    Return False
                End If
                For i As Integer = 0 To ps.Length - 1
                    ps(i) = CadObj.RealToSrc(ps(i))
                Next

                DrawM(ps, srcPen)

            Case "窗", "洞", "门联窗"
                If ps Is Nothing OrElse ps.Length < 10 Then
                    Return False
                End If


                For i As Integer = 0 To ps.Length - 1
                    ps(i) = CadObj.RealToSrc(ps(i))
                Next
                DrawCD(ps, srcPen)
            Case "飘窗"
                If ps Is Nothing OrElse ps.Length < 14 Then
                    Return False
                End If
                For i As Integer = 0 To ps.Length - 1
                    ps(i) = CadObj.RealToSrc(ps(i))
                Next
                DrawPc(ps, srcPen)
        End Select

        Return ret

    End Function


    ''' <summary>
    ''' Straight-wall geometry: p is first passed through EnsurCritical against LockLine's
    ''' endpoints, then the category-specific builder fills ps. Finally EndAxes and the dimension
    ''' label are updated from the adjusted point. LockLine must be set before this is called.
    ''' </summary>
    Protected Sub SetDoorPS(ByVal p As PointDouble, ByVal flag As Integer, ByRef ps() As PointDouble, ByVal str As String, ByVal type As Integer)

        Dim endPt As PointDouble = New PointDouble
        Dim curType As Integer
        Select Case str
            Case "门"
                endPt = EnsurCritical(p, LockLine(0), LockLine(1))
                GetMps(endPt, LockLine(0), LockLine(1), flag, ps, type)

            Case "窗"
                endPt = EnsurCritical(p, LockLine(0), LockLine(1))
                GetCps(endPt, LockLine(0), LockLine(1), LockFno, LockFid, ps, type)

            Case "洞"
                endPt = EnsurCritical(p, LockLine(0), LockLine(1))
                GetDps(endPt, LockLine(0), LockLine(1), LockFno, LockFid, ps, type)

            Case "飘窗"
                endPt = EnsurCritical(p, LockLine(0), LockLine(1))
                ' The bay-window builder is chosen by the subtype stored in the database for this
                ' component type.
                curType = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(type))
                If curType = GraphType.飘阳台 Then
                    GetPCpsByAngle(endPt, LockLine(0), LockLine(1), LockFno, LockFid, flag, ps, type)
                ElseIf curType = GraphType.封闭飘窗 Then
                    GetPCpsT(endPt, LockLine(0), LockLine(1), LockFno, LockFid, flag, ps, type)
                ElseIf curType = GraphType.L状飘窗 Then
                    GetRectLPCps(endPt, LockLine(0), LockLine(1), LockFno, LockFid, flag, ps, type)
                ElseIf curType = GraphType.L状飘窗逆 Then
                    GetRectRPCps(endPt, LockLine(0), LockLine(1), LockFno, LockFid, flag, ps, type)
                ElseIf curType = GraphType.弧形飘窗 Then
                    GetTXPCps(endPt, LockLine(0), LockLine(1), LockFno, LockFid, flag, ps, type)
                ElseIf curType = GraphType.弧形飘窗凸 Then
                    GetTXLPCps(endPt, LockLine(0), LockLine(1), LockFno, LockFid, flag, ps, type)
                ElseIf curType = GraphType.弧形飘窗逆 Then
                    GetTXRPCps(endPt, LockLine(0), LockLine(1), LockFno, LockFid, flag, ps, type)
                ElseIf curType = GraphType.弧形飘窗凸逆 Then
                    GetTXDPCps(endPt, LockLine(0), LockLine(1), LockFno, LockFid, flag, ps, type)
                Else
                    ' An unrecognised bay-window subtype leaves ps untouched and exits before
                    ' EndAxes and the label are updated.
                    Exit Sub
                End If
            ' Door-with-window units share the window point builder.
            Case "门联窗"
                endPt = EnsurCritical(p, LockLine(0), LockLine(1))
                GetCps(endPt, LockLine(0), LockLine(1), LockFno, LockFid, ps, type)


        End Select
        ' EndAxes is updated on every call, so the anchor TextEnter later uses follows the last
        ' previewed position.
        EnsurLabEndAxes(endPt, LockLine(0), LockLine(1), EndAxes)
        GetRealLabByAngle(p, endPt, EndAxes)
    End Sub
    ''' <summary>
    ''' Arc-wall version of SetDoorPS. Because p is ByVal, its adjustment by EnsurCritical stays
    ''' local, and that adjusted point then drives both the builder and the label. LockArc must be
    ''' set before this is called.
    ''' </summary>
    Protected Sub SetDoorArc(ByVal p As PointDouble, ByVal flag As Integer, ByRef ps() As PointDouble, ByVal str As String, ByVal type As Integer)

        Select Case str
            Case "门"
                p = EnsurCritical(p, LockArc)
                GetArcMPs(p, LockArc, flag, ps, type)
            Case "窗"
                p = EnsurCritical(p, LockArc)
                GetArcCPs(p, LockArc, LockFno, LockFid, ps, type)
            Case "洞"
                p = EnsurCritical(p, LockArc)
                GetArcDps(p, LockArc, LockFno, LockFid, ps, type)
            Case "飘窗"
                p = EnsurCritical(p, LockArc)
                ' Same database subtype dispatch as on straight walls. Here an unknown subtype
                ' does not exit, so the label is still updated while ps keeps its incoming value.
                Dim curType As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(type))
                If curType = GraphType.飘阳台 Then
                    GetArcPCps(p, LockArc, LockFno, LockFid, ps, type)
                ElseIf curType = GraphType.封闭飘窗 Then
                    GetArcPCpsT(p, LockArc, LockFno, LockFid, ps, type)
                ElseIf curType = GraphType.L状飘窗 Then
                    GetArcLPCps(p, LockArc, LockFno, LockFid, ps, type)
                ElseIf curType = GraphType.L状飘窗逆 Then
                    GetArcRPCps(p, LockArc, LockFno, LockFid, ps, type)
                ElseIf curType = GraphType.弧形飘窗 Then
                    GetArcTXPCps(p, LockArc, LockFno, LockFid, ps, type)
                ElseIf curType = GraphType.弧形飘窗凸 Then
                    GetArcTXLPCps(p, LockArc, LockFno, LockFid, ps, type)
                ElseIf curType = GraphType.弧形飘窗逆 Then
                    GetArcTXRPCps(p, LockArc, LockFno, LockFid, ps, type)
                ElseIf curType = GraphType.弧形飘窗凸逆 Then
                    GetArcTXDPCps(p, LockArc, LockFno, LockFid, ps, type)
                End If


            Case "门联窗"
                p = EnsurCritical(p, LockArc)
                GetArcCPs(p, LockArc, LockFno, LockFid, ps, type)
        End Select
        ' The anchor and label are recomputed from the adjusted point; flag is passed on for the
        ' arc label.
        EnsurLabEndAxes(p, LockArc, EndAxes)
        GetRealArcLab(p, EndAxes, LockArc, flag)

    End Sub

End Class
