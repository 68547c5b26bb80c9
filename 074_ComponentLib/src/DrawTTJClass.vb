' Interactive tool that draws on the 条形基础 layer along a picked path. Each left click or typed
' point appends the latest trace point to TracePs and the current type from GetCurType to
' Curtypes, so the two arrays stay the same length. On each mouse move, GetLinePtByMLR turns the
' picked points plus the cursor into offset segment pairs, following the alignment text in
' TTJParamDlg.ComboParam. TranListToPs then folds those pairs into a polyline, and SetPs builds
' the closed outline SrcPs, which is drawn with srcPen. A right click runs GetLinePtByMLR on
' CadObj.TraceReal, trims each segment against existing objects with YCLLine, draws what remains
' with DrawTJ and returns to the initial state.
Imports CadLib
Imports Func
Public Class DrawTTJClass : Inherits BaseClass
    ''' <summary>
    ''' One entry per recorded point, kept parallel to TracePs. Entry k is the type of the segment
    ''' that starts at point k, so GetLinePtByMLR reads types(0) to types(count-2).
    ''' </summary>
    Dim Curtypes() As Integer = Nothing
    ''' <summary>
    ''' Points picked so far, each copied from the last element of CadObj.TraceReal at the click.
    ''' MouseMove adds the cursor point after them to build the preview.
    ''' </summary>
    Dim TracePs() As PointDouble = Nothing
    ''' <summary>
    ''' Closed preview outline built by SetPs: one side runs forward from index 0, the other side is
    ''' filled from the end backwards, and the last element repeats element 0.
    ''' </summary>
    Dim SrcPs() As PointDouble = Nothing
    ''' <summary>
    ''' Preview pen; Init replaces it with the colour for the class chosen in
    ''' g_ProperParam.ComboClass.
    ''' </summary>
    Dim srcPen As Pen = Pens.White
    Public Sub New()

    End Sub
    ''' <summary>
    ''' 初始化
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Init()
        ' Without a current row the tool cancels through KeyPress(0) and returns before the layer
        ' is set or the dialog is shown.
        If IsCurRow() = False Then
            MsgBox("请先增墙构件")
            KeyPress(0)
            Return
        End If
        InitLayer("条形基础")
        TTJParamDlg.Show()
        TTJParamDlg.Refresh()
        srcPen = GetSrcPenColor(g_ProperParam.ComboClass.Text)
        ' Clears the point and type arrays and puts CadObj into line-picking mode, so the first
        ' click starts a new path.
        SetInitState()
    End Sub

    ''' <summary>
    ''' Records a point only once the trace holds more than one point; LeftClick records without
    ''' this guard.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        '输入一个点
        If CadObj.TraceReal.Length > 1 Then
            If Curtypes Is Nothing Then
                ReDim Curtypes(0)
                ReDim TracePs(0)
            Else
                ' ReDim Preserve to the old Length adds exactly one slot: Length 2 becomes upper
                ' bound 2 (Length 3), and the new slot is index 2. Both arrays grow together so
                ' their indices stay aligned.
                ReDim Preserve TracePs(TracePs.Length)
                ReDim Preserve Curtypes(Curtypes.Length)
            End If
            Curtypes(Curtypes.Length - 1) = GetCurType()
            TracePs(TracePs.Length - 1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
        End If
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        '最后画
        Dim rePs As ArrayList
        ' Fewer than two traced points give no segment, so the click only cancels through
        ' KeyPress(0).
        If CadObj.TraceReal.Length >= 2 Then
            rePs = Nothing
            ' Positions come from CadObj.TraceReal and types from Curtypes. rePs comes back as
            ' start/end pairs, one pair per segment.
            Call GetLinePtByMLR(Curtypes, CadObj.TraceReal, rePs)
            CadObj.NewStep()
            Dim Pt1 As New PointDouble, Pt2 As New PointDouble
            Dim i As Integer
            ' Stepping by 2 walks the pairs, and i / 2 selects that segment's type; for example i
            ' = 4 is the third segment and uses Curtypes(2).
            For i = 0 To rePs.Count - 1 Step 2
                Pt1 = CType(rePs(i), PointDouble)
                Pt2 = CType(rePs(i + 1), PointDouble)
                '一次处理多个
                Call YCLLine(Pt1, Pt2)
                ' YCLLine may have moved either end to a crossing with an existing object, or
                ' reset both ends to new points; segments left with an empty end are skipped here.
                If IsPtDblNothing(Pt1) = True Or IsPtDblNothing(Pt2) = True Then Continue For
                Call DrawTJ(Pt1, Pt2, Curtypes(i / 2))
            Next
            CadObj.Repaint(1)
            ' Reset after drawing so the next click begins a new path.
            SetInitState()
        Else
            KeyPress(0)
        End If
    End Sub

    ''' <summary>
    ''' Returns in rePs two points per segment (start, end), 2*(n-1) in total for n input points, so
    ''' callers can pair them by index. With fewer than two points rePs is left as passed in. types
    ''' needs at least n-1 entries, and segment k uses types(k).
    ''' </summary>
    Public Sub GetLinePtByMLR(ByVal types() As Integer, ByVal ps() As CadLib.PointDouble, ByRef rePs As ArrayList)
        If ps Is Nothing Then Exit Sub
        If ps.Length = 0 Or ps.Length = 1 Then Return
        rePs = New ArrayList
        Select Case TTJParamDlg.ComboParam.Text
            ' Centered: the segments are the picked points unchanged, and each shared vertex
            ' appears as the end of one pair and the start of the next.
            Case "居中"
                Dim i As Integer
                For i = 0 To ps.Length - 2
                    rePs.Add(ps(i))
                    rePs.Add(ps(i + 1))
                Next
            Case "靠右"
                ' Half the GetTTJPly value, stored as Integer so VB rounds half to even: 240 gives
                ' 120, 5 gives 2, 7 gives 4. The first point is moved this far along the first
                ' segment's angle plus 90.
                Dim w As Integer = GetTTJPly(types(0)) / 2, a1 As Integer = 0
                Dim ang As Double = GetLineAngle(ps(0), ps(1)) + 90
                rePs.Add(GetExtendPt(ps(0), ang, w))
                Dim Newps As PointDouble
                ' Each interior vertex ends segment i-1 and starts segment i, so two points are
                ' added for it. GetLineLineIntOutPt finds the joint of the two offset lines, each
                ' offset by its own half width. When it yields no point, the vertex is offset
                ' separately by w and by a1 along the previous segment's normal.
                For i = 1 To ps.Length - 2
                    w = GetTTJPly(types(i - 1)) / 2
                    a1 = GetTTJPly(types(i)) / 2
                    Newps = New CadLib.PointDouble
                    GetLineLineIntOutPt(ps(i - 1), w, ps(i + 1), a1, ps(i), Newps)
                    If IsPtDblNothing(Newps) Then
                        ang = GetLineAngle(ps(i - 1), ps(i)) + 90
                        rePs.Add(GetExtendPt(ps(i), ang, w))
                        rePs.Add(GetExtendPt(ps(i), ang, a1))
                    Else
                        rePs.Add(Newps)
                        rePs.Add(Newps)
                    End If
                Next
                ' The last point is offset by the half width of the last segment's type,
                ' types(n-2).
                a1 = GetTTJPly(types(ps.Length - 2)) / 2
                ang = GetLineAngle(ps(ps.Length - 2), ps(ps.Length - 1)) + 90
                rePs.Add(GetExtendPt(ps(ps.Length - 1), ang, a1))
            ' Left alignment mirrors the right case: angles use -90, and the neighbour points are
            ' passed to GetLineLineIntOutPt in reverse order.
            Case "靠左"
                Dim w As Integer = GetTTJPly(types(0)) / 2, a1 As Integer = 0
                Dim ang As Double = GetLineAngle(ps(0), ps(1)) - 90
                rePs.Add(GetExtendPt(ps(0), ang, w))
                Dim Newps As PointDouble
                For i = 1 To ps.Length - 2
                    w = GetTTJPly(types(i - 1)) / 2
                    a1 = GetTTJPly(types(i)) / 2
                    Newps = New CadLib.PointDouble
                    GetLineLineIntOutPt(ps(i + 1), w, ps(i - 1), a1, ps(i), Newps)
                    If IsPtDblNothing(Newps) Then
                        ang = GetLineAngle(ps(i - 1), ps(i)) - 90
                        rePs.Add(GetExtendPt(ps(i), ang, w))
                        rePs.Add(GetExtendPt(ps(i), ang, a1))
                    Else
                        rePs.Add(Newps)
                        rePs.Add(Newps)
                    End If
                Next
                a1 = GetTTJPly(types(ps.Length - 2)) / 2
                ang = GetLineAngle(ps(ps.Length - 2), ps(ps.Length - 1)) - 90
                rePs.Add(GetExtendPt(ps(ps.Length - 1), ang, a1))
            Case Else
                ' Any other text is treated as a numeric offset. Non-numeric text is written back
                ' as "0" so the CInt calls below succeed.
                If IsNumeric(TTJParamDlg.ComboParam.Text) = False Then TTJParamDlg.ComboParam.Text = "0"
                ' The offset is subtracted from the half width. For example, value 240 and text 50
                ' give w = 120 - 50 = 70 toward the +90 side, and text 120 gives w = 0, placing
                ' the segment on the picked line.
                Dim w As Integer = CInt(GetTTJPly(types(0)) / 2) - CInt(TTJParamDlg.ComboParam.Text), a1 As Integer = 0
                Dim ang As Double = GetLineAngle(ps(0), ps(1)) + 90
                rePs.Add(GetExtendPt(ps(0), ang, w))
                Dim Pt1 As New PointDouble, Pt2 As New PointDouble, Pt3 As New PointDouble, Pt4 As New PointDouble
                Dim Newps As PointDouble
                ' Here both neighbouring segments are offset explicitly by their own distance, and
                ' the corner is where those two offset lines meet according to
                ' GetTowLineIntersecPt. If they do not meet, the vertex falls back to separate
                ' offsets as in the other modes.
                For i = 1 To ps.Length - 2
                    Pt1 = ps(i - 1) : Pt2 = ps(i)
                    Pt3 = ps(i) : Pt4 = ps(i + 1)
                    w = CInt(GetTTJPly(types(i - 1)) / 2) - CInt(TTJParamDlg.ComboParam.Text)
                    a1 = CInt(GetTTJPly(types(i)) / 2) - CInt(TTJParamDlg.ComboParam.Text)
                    ang = GetLineAngle(Pt1, Pt2) + 90
                    Pt1 = GetExtendPt(Pt1, ang, w)
                    Pt2 = GetExtendPt(Pt2, ang, w)
                    ang = GetLineAngle(Pt3, Pt4) + 90
                    Pt3 = GetExtendPt(Pt3, ang, a1)
                    Pt4 = GetExtendPt(Pt4, ang, a1)
                    Newps = New CadLib.PointDouble
                    Newps = GetTowLineIntersecPt(Pt1, Pt2, Pt3, Pt4)
                    If IsPtDblNothing(Newps) Then
                        ang = GetLineAngle(ps(i - 1), ps(i)) + 90
                        rePs.Add(GetExtendPt(ps(i), ang, w))
                        rePs.Add(GetExtendPt(ps(i), ang, a1))
                    Else
                        rePs.Add(Newps)
                        rePs.Add(Newps)
                    End If
                Next
                a1 = CInt(GetTTJPly(types(ps.Length - 2)) / 2) - CInt(TTJParamDlg.ComboParam.Text)
                ang = GetLineAngle(ps(ps.Length - 2), ps(ps.Length - 1)) + 90
                rePs.Add(GetExtendPt(ps(ps.Length - 1), ang, a1))
        End Select
    End Sub


    ''' <summary>
    ''' Trims the segment pt1-pt2 against objects found inside its bounding rectangle on RealTJCNO1
    ''' and RealTJCNO2, returning the result through the ByRef arguments. Either end may move to a
    ''' crossing point. When the segment is judged covered, both ends become new PointDouble values
    ''' and the method returns at once.
    ''' </summary>
    Private Sub YCLLine(ByRef pt1 As CadLib.PointDouble, ByRef pt2 As CadLib.PointDouble)
        '现在延长pt1连线,将长出来的线全部裁掉
        Dim Pts(1) As PointDouble
        Pts(0) = pt1 : Pts(1) = pt2
        Dim mbr As CadLib.MBRVar = Nothing
        LayerObjectClass.GetMbrValue(Pts, mbr)
        Dim Fids1 As Integer() = Nothing, Fids2 As Integer() = Nothing, Fids As Integer() = Nothing
        ' Ids found on either layer are merged and de-duplicated, so each object is tested once.
        LayerObjectClass.GetObjfidsBymbr(CadObj, mbr, RealTJCNO1, Fids1)
        LayerObjectClass.GetObjfidsBymbr(CadObj, mbr, RealTJCNO2, Fids2)
        Getfids(Fids1, Fids2, Fids)
        ' With no nearby object, both ends stay unchanged.
        If Fids Is Nothing Then Exit Sub
        If Fids.Length = 0 Then Exit Sub
        Dim Pt As New PointDouble
        Dim CurObj As GraphicsBlock = Nothing
        ' Smallest remaining length seen so far for a cut at the pt1 end (CurDis1) and at the pt2
        ' end (CurDis2). Starting at MaxValue lets the first qualifying crossing always win.
        Dim CurDis1 As Double = Double.MaxValue
        Dim CurDis2 As Double = Double.MaxValue
        ' New ends are collected separately so that every test below still uses the original pt1
        ' and pt2.
        Dim NewPt1 As PointDouble = pt1
        Dim NewPt2 As PointDouble = pt2
        For i = 0 To Fids.Length - 1
            CurObj = CadObj.GetObjValue(RealTJCNO, Fids(i))
            If CurObj Is Nothing Then Continue For
            If TypeOf CurObj Is CadLib.PolyLineBlock Then
                Dim Line1 As CadLib.PolyLineBlock = CType(CurObj, CadLib.PolyLineBlock)
                ' Crossing of the segment with the first two vertices of the object read from
                ' RealTJCNO.
                Pt = GetTowLineIntersecPt(pt1, pt2, Line1.ps(0), Line1.ps(1))

                If IsPtDblNothing(Pt) = True Then Continue For
                If IsLineLineBreak(pt1, pt2, Line1.ps(0), Line1.ps(1), Pt) = True Then
                    '直线相交
                    Dim ln1 As New PolyLineBlock, ln2 As New PolyLineBlock
                    Dim Pt_1 As New CadLib.PointDouble, Pt_2 As New CadLib.PointDouble

                    ' The same id is read from both side layers, and the segment is then tested
                    ' against each side line.
                    CadObj.GetObjValue(CType(ln1, GraphicsBlock), RealTJCNO1, Fids(i))
                    CadObj.GetObjValue(CType(ln2, GraphicsBlock), RealTJCNO2, Fids(i))
                    If ln1 Is Nothing = False AndAlso ln2 Is Nothing = False Then
                        Pt_1 = GetTowLineIntersecPt(pt1, pt2, ln1.ps(0), ln1.ps(1))
                        Pt_2 = GetTowLineIntersecPt(pt1, pt2, ln2.ps(0), ln2.ps(1))
                        ' Neither side line is crossed within the segment, so the segment is
                        ' dropped.
                        If IsBreakLine(pt1, pt2, Pt_1) = False AndAlso IsBreakLine(pt1, pt2, Pt_2) = False Then
                            '两个墙都没有相交
                            pt1 = New CadLib.PointDouble
                            pt2 = New CadLib.PointDouble
                            Exit Sub
                        ElseIf IsBreakLine(pt1, pt2, Pt_1) = False Then
                            '只有一边墙和线是相交
                            If IsSamePoint(Pt_2, pt1) = True Or IsSamePoint(Pt_2, pt2) = True Then
                                ' The only crossed side line passes through an end of the segment,
                                ' so the segment is dropped.
                                pt1 = New CadLib.PointDouble
                                pt2 = New CadLib.PointDouble : Exit Sub
                            End If
                            ' Otherwise, the end nearer the uncrossed side's intersection is cut
                            ' to Pt, and keeping the shortest remainder trims the most. Example:
                            ' for pt1=(0,0), pt2=(1000,0) and crossings at x=100 and x=300, the
                            ' remainders are 900 and 700, so NewPt1 becomes (300,0).
                            If CalcDistance(pt1, Pt_1) < CalcDistance(pt2, Pt_1) Then
                                If CurDis1 > CalcDistance(pt2, Pt) Then
                                    NewPt1 = Pt
                                    CurDis1 = CalcDistance(pt2, Pt)
                                End If
                            Else
                                If CurDis2 > CalcDistance(pt1, Pt) Then
                                    NewPt2 = Pt
                                    CurDis2 = CalcDistance(pt1, Pt)
                                End If
                            End If
                        ElseIf IsBreakLine(pt1, pt2, Pt_2) = False Then
                            '只有一边墙和线是相交
                            If IsSamePoint(Pt_1, pt1) = True Or IsSamePoint(Pt_1, pt2) = True Then
                                pt1 = New CadLib.PointDouble
                                pt2 = New CadLib.PointDouble : Exit Sub
                            End If
                            If CalcDistance(pt1, Pt_2) < CalcDistance(pt2, Pt_2) Then
                                If CurDis1 > CalcDistance(pt2, Pt) Then
                                    NewPt1 = Pt
                                    CurDis1 = CalcDistance(pt2, Pt)
                                End If
                            Else
                                If CurDis2 > CalcDistance(pt1, Pt) Then
                                    NewPt2 = Pt
                                    CurDis2 = CalcDistance(pt1, Pt)
                                End If
                            End If
                        Else
                            '两边墙全部相交
                            If (IsSamePoint(pt1, Pt_1) = True Or IsSamePoint(pt1, Pt_2) = True) AndAlso (IsSamePoint(pt2, Pt_1) = True Or IsSamePoint(pt2, Pt_2) = True) Then
                                pt1 = New CadLib.PointDouble
                                pt2 = New CadLib.PointDouble : Exit Sub
                            ElseIf (IsSamePoint(pt1, Pt_1) = True Or IsSamePoint(pt1, Pt_2) = True) Then
                                NewPt1 = Pt '直接截断
                            ElseIf (IsSamePoint(pt2, Pt_1) = True Or IsSamePoint(pt2, Pt_2) = True) Then
                                NewPt2 = Pt
                            End If
                        End If
                    End If

                ElseIf IsLineLineBreak(pt1, pt2, Line1.ps(0), Line1.ps(1), Pt) = False Then
                    '不是直接相交,或有一条是子段相交
                    Dim Ln As New PolyLineBlock
                    ' No direct crossing with the RealTJCNO line: the RealTJCNO1 line is tried
                    ' first, then RealTJCNO2. A crossing on either applies the same nearest-end
                    ' cut to Pt.
                    Dim Pt3 As CadLib.PointDouble
                    CadObj.GetObjValue(CType(Ln, GraphicsBlock), RealTJCNO1, Fids(i))
                    If Ln Is Nothing = False Then
                        Pt3 = GetTowLineIntersecPt(pt1, pt2, Ln.ps(0), Ln.ps(1))
                        If IsLineLineBreak(pt1, pt2, Ln.ps(0), Ln.ps(1), Pt3) = True Then
                            If CalcDistance(pt1, Pt) < CalcDistance(pt2, Pt) Then

                                If CurDis1 > CalcDistance(pt2, Pt) Then
                                    NewPt1 = Pt
                                    CurDis1 = CalcDistance(pt2, Pt)
                                End If
                            Else

                                If CurDis2 > CalcDistance(pt1, Pt) Then
                                    NewPt2 = Pt
                                    CurDis2 = CalcDistance(pt1, Pt)
                                End If
                            End If
                        Else
                            CadObj.GetObjValue(CType(Ln, GraphicsBlock), RealTJCNO2, Fids(i))
                            Pt3 = GetTowLineIntersecPt(pt1, pt2, Ln.ps(0), Ln.ps(1))
                            If IsLineLineBreak(pt1, pt2, Ln.ps(0), Ln.ps(1), Pt3) = True Then
                                If CalcDistance(pt1, Pt) < CalcDistance(pt2, Pt) Then

                                    If CurDis1 > CalcDistance(pt2, Pt) Then
                                        NewPt1 = Pt
                                        CurDis1 = CalcDistance(pt2, Pt)
                                    End If
                                Else

                                    If CurDis2 > CalcDistance(pt1, Pt) Then
                                        NewPt2 = Pt
                                        CurDis2 = CalcDistance(pt1, Pt)
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            End If
        Next
        ' Write-back happens only here, after all objects are checked; the early returns above
        ' have already reset both ends.
        pt1 = NewPt1 : pt2 = NewPt2
    End Sub

    ''' <summary>
    ''' Appends fids2 after fids1 and passes the result to ComponentMath.PickdIstinct, so {3,5} and
    ''' {5,8} go in as {3,5,5,8}. ReDim Preserve makes a new array, so the caller's fids1 is not
    ''' changed. When fids1 is Nothing or empty, fids2 is passed straight through.
    ''' </summary>
    Private Sub Getfids(ByVal fids1() As Integer, ByVal fids2() As Integer, ByRef fids() As Integer)
        '获取fids,过滤重复
        Dim curfids() As Integer = Nothing
        If fids1 Is Nothing = False Then
            If fids1.Length > 0 Then
                curfids = fids1
                If fids2 Is Nothing = False Then
                    If fids2.Length > 0 Then
                        For i = 0 To fids2.Length - 1
                            ReDim Preserve curfids(curfids.Length)
                            curfids(curfids.Length - 1) = fids2(i)
                        Next
                    End If
                End If
                ComponentMath.PickdIstinct(curfids, fids)
                Exit Sub
            End If
        End If
        ComponentMath.PickdIstinct(fids2, fids)
    End Sub

    ''' <summary>
    ''' Records the newly picked point (the last element of CadObj.TraceReal) and the current type,
    ''' growing both arrays by one slot as TextEnter does.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.SetTipInfo(CadLib.TipType.TextTip, "", "")
        If Curtypes Is Nothing Then
            ReDim Curtypes(0)
            ReDim TracePs(0)
        Else
            ReDim Preserve TracePs(TracePs.Length)
            ReDim Preserve Curtypes(Curtypes.Length)
        End If
        Curtypes(Curtypes.Length - 1) = GetCurType()
        TracePs(TracePs.Length - 1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
    End Sub

    ''' <summary>
    ''' The dialog is closed and the preview deleted before the repaint, so no leftover outline is
    ''' shown.
    ''' </summary>
    Public Overrides Sub Leave()
        TTJParamDlg.Close()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' 鼠标移动
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If TracePs Is Nothing Then Exit Sub
        ' Dim ps(n) makes n+1 slots: all picked points, plus the cursor position last. Curtypes,
        ' with n entries, then covers the n segments.
        Dim ps(TracePs.Length) As PointDouble
        For i = 0 To TracePs.Length - 1
            ps(i) = TracePs(i)
        Next
        ps(ps.Length - 1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
        Dim rePs As ArrayList = Nothing, Ps1() As PointDouble = Nothing
        Call GetLinePtByMLR(Curtypes, ps, rePs)
        ' Pairs are folded into a polyline before the outline is built. SetPs returns False for
        ' fewer than two points, and nothing is drawn.
        Call TranListToPs(rePs, Ps1)
        If SetPs(Ps1) = False Then Exit Sub
        If SrcPs Is Nothing Then Exit Sub

        Call DrawSrc(SrcPs, srcPen)
    End Sub

    ''' <summary>
    ''' Sets the DrawLine tool, point-input tip and pointer cursor, and clears CadObj's trace along
    ''' with both arrays, so TraceReal and TracePs start empty together.
    ''' </summary>
    Private Sub SetInitState()
        Curtypes = Nothing
        CadObj.SetTool(CadLib.ToolInfo.DrawLine, Nothing, True)
        CadObj.SetTipInfo(CadLib.TipType.InputPointType, "", "")
        CadObj.SetStatusTip("请拾取点")
        CadObj.SetCursor(CadLib.CursorType.PointerCursor)
        CadObj.ResetTracePS()
        Curtypes = Nothing
        TracePs = Nothing
    End Sub

    ''' <summary>
    ''' 键盘按键事件
    ''' </summary>
    ''' <param name="key"></param>
    ''' <remarks></remarks>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
    ''' <summary>
    ''' Builds SrcPs as a closed polygon around Ps. For n points it has 2n+1 slots: vertex k sits at
    ''' index k on one side and at 2n-1-k on the other, and the last slot repeats slot 0. One half
    ''' width, from the current type, is used for every segment.
    ''' </summary>
    Private Function SetPs(ByVal Ps() As PointDouble) As Boolean

        If Ps Is Nothing Then Return False
        If Ps.Length < 2 Then Return False
        ReDim SrcPs(Ps.Length * 2)
        Dim AdjustPs(1) As PointDouble
        ' With two points, SrcPs has 5 slots: P0 and P1 offset by +width, then P1 and P0 offset by
        ' -width, then P0 offset by +width again, which closes the rectangle.
        If Ps.Length = 2 Then
            Dim width As Integer = 0
            width = GetTTJPly(GetCurType())
            width = width / 2
            AdjustPs(0) = Ps(0) : AdjustPs(1) = Ps(1)
            MoveByCross(AdjustPs(0), AdjustPs(1), width)
            SrcPs(0) = AdjustPs(0) : SrcPs(1) = AdjustPs(1)
            AdjustPs(0) = Ps(0) : AdjustPs(1) = Ps(1)
            MoveByCross(AdjustPs(0), AdjustPs(1), -width)
            SrcPs(SrcPs.Length - 2) = AdjustPs(0) : SrcPs(SrcPs.Length - 3) = AdjustPs(1)
            SrcPs(SrcPs.Length - 1) = SrcPs(0)
        Else
            Dim width As Integer = 0
            width = GetTTJPly(GetCurType())
            width = width / 2
            AdjustPs(0) = Ps(0) : AdjustPs(1) = Ps(1)
            MoveByCross(AdjustPs(0), AdjustPs(1), width)
            SrcPs(0) = AdjustPs(0)
            AdjustPs(0) = Ps(0) : AdjustPs(1) = Ps(1)
            MoveByCross(AdjustPs(0), AdjustPs(1), -width)
            SrcPs(SrcPs.Length - 2) = AdjustPs(0)
            SrcPs(SrcPs.Length - 1) = SrcPs(0)
            ' Interior vertex i+1 fills slot i+1 and its mirror slot SrcPs.Length-i-3, which is
            ' 2n-2-i. The direction test compares SrcPs(i)→candidate with Ps(i)→Ps(i+1) within 0.1
            ' to decide which offset point belongs on the forward side.
            For i = 0 To Ps.Length - 3
                ' Zero-length next segment: there is no corner to intersect, so the vertex is
                ' offset perpendicular to the reversed incoming direction Ps(i+1)→Ps(i).
                If IsSamePoint(Ps(i + 1), Ps(i + 2)) = True Then
                    AdjustPs(0) = Ps(i + 1) : AdjustPs(1) = Ps(i)
                    MoveByCross(AdjustPs(0), AdjustPs(1), width)
                    If Math.Abs(GetLineAngle(SrcPs(i), AdjustPs(0)) - GetLineAngle(Ps(i), Ps(i + 1))) < 0.1 Then
                        '同方向
                        SrcPs(i + 1) = AdjustPs(0)
                        AdjustPs(0) = Ps(i + 1) : AdjustPs(1) = Ps(i)
                        MoveByCross(AdjustPs(0), AdjustPs(1), -width)
                        SrcPs(SrcPs.Length - i - 3) = AdjustPs(0)
                    Else
                        SrcPs(SrcPs.Length - i - 3) = AdjustPs(0)
                        AdjustPs(0) = Ps(i + 1) : AdjustPs(1) = Ps(i)
                        MoveByCross(AdjustPs(0), AdjustPs(1), -width)
                        SrcPs(i + 1) = AdjustPs(0)

                    End If
                ElseIf Math.Abs(GetLineAngle(Ps(i), Ps(i + 1)) - GetLineAngle(Ps(i + 2), Ps(i + 1))) < 0.1 Then
                    '如果是同方向的话
                    AdjustPs(0) = Ps(i + 1) : AdjustPs(1) = Ps(i)
                    ' Reached when Ps(i+2)→Ps(i+1) has the same angle as Ps(i)→Ps(i+1), meaning
                    ' the next segment runs back along this one; again a plain perpendicular
                    ' offset is used.
                    MoveByCross(AdjustPs(0), AdjustPs(1), width)
                    If Math.Abs(GetLineAngle(SrcPs(i), AdjustPs(0)) - GetLineAngle(Ps(i), Ps(i + 1))) < 0.1 Then
                        '同方向
                        SrcPs(i + 1) = AdjustPs(0)
                        AdjustPs(0) = Ps(i + 1) : AdjustPs(1) = Ps(i)
                        MoveByCross(AdjustPs(0), AdjustPs(1), -width)
                        SrcPs(SrcPs.Length - i - 3) = AdjustPs(0)
                    Else
                        SrcPs(SrcPs.Length - i - 3) = AdjustPs(0)
                        AdjustPs(0) = Ps(i + 1) : AdjustPs(1) = Ps(i)
                        MoveByCross(AdjustPs(0), AdjustPs(1), -width)
                        SrcPs(i + 1) = AdjustPs(0)
                    End If
                Else
                    ' A real corner: SrcLineAdjust returns the intersection point for each side,
                    ' and the direction test picks which one goes to the forward side.
                    SrcLineAdjust(Ps(i), Ps(i + 2), Ps(i + 1), width, AdjustPs)

                    If Math.Abs(GetLineAngle(SrcPs(i), AdjustPs(0)) - GetLineAngle(Ps(i), Ps(i + 1))) < 0.1 Then
                        SrcPs(i + 1) = AdjustPs(0)
                        SrcPs(SrcPs.Length - i - 3) = AdjustPs(1)
                    Else
                        SrcPs(i + 1) = AdjustPs(1)
                        SrcPs(SrcPs.Length - i - 3) = AdjustPs(0)
                    End If
                End If

                '这个是底图线
            Next
            ' Last vertex n-1 goes to slot (Length-1)/2 - 1 and its mirror (Length-1)/2; for n=4,
            ' Length is 9, so slots 3 and 4. A duplicated last point copies the neighbouring slots
            ' instead.
            AdjustPs(0) = Ps(Ps.Length - 1) : AdjustPs(1) = Ps(Ps.Length - 2)
            If IsSamePoint(AdjustPs(0), AdjustPs(1)) = True Then
                SrcPs((SrcPs.Length - 1) / 2 - 1) = SrcPs((SrcPs.Length - 1) / 2 - 2)
                SrcPs((SrcPs.Length - 1) / 2) = SrcPs((SrcPs.Length - 1) / 2 + 1)
            Else
                MoveByCross(AdjustPs(0), AdjustPs(1), width) : SrcPs((SrcPs.Length - 1) / 2 - 1) = AdjustPs(0)
                If Math.Abs(GetLineAngle(SrcPs((SrcPs.Length - 1) / 2 - 2), AdjustPs(0)) - GetLineAngle(Ps(Ps.Length - 2), Ps(Ps.Length - 1))) < 0.1 Then
                    '同方向
                    SrcPs((SrcPs.Length - 1) / 2 - 1) = AdjustPs(0)
                    AdjustPs(0) = Ps(Ps.Length - 1) : AdjustPs(1) = Ps(Ps.Length - 2)
                    MoveByCross(AdjustPs(0), AdjustPs(1), -width) : SrcPs((SrcPs.Length - 1) / 2) = AdjustPs(0)
                Else
                    AdjustPs(0) = Ps(Ps.Length - 1) : AdjustPs(1) = Ps(Ps.Length - 2)
                    MoveByCross(AdjustPs(0), AdjustPs(1), -width) : SrcPs((SrcPs.Length - 1) / 2 - 1) = AdjustPs(0)
                    AdjustPs(0) = Ps(Ps.Length - 1) : AdjustPs(1) = Ps(Ps.Length - 2)
                    MoveByCross(AdjustPs(0), AdjustPs(1), width) : SrcPs((SrcPs.Length - 1) / 2) = AdjustPs(0)
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Folds start/end pairs into one polyline: the first start, then every end, so (A,B,B,C)
    ''' becomes (A,B,C). Where a vertex had two different points, only the end of the earlier pair
    ''' is kept. An empty or Nothing list yields Nothing.
    ''' </summary>
    Private Sub TranListToPs(ByVal rePs As ArrayList, ByRef ps() As CadLib.PointDouble)
        ps = Nothing
        If rePs Is Nothing = False Then
            If rePs.Count = 0 Then Exit Sub
            ReDim ps(0)
            Dim i As Integer
            ps(0) = rePs(0)
            For i = 0 To rePs.Count - 1 Step 2
                ReDim Preserve ps(ps.Length)
                ps(ps.Length - 1) = rePs(i + 1)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns in Ps the two corner points at Cpt between pt1→Cpt and Cpt→pt2, one for each side
    ''' offset by width. When the two directions differ by less than 0.01, the path is straight and
    ''' the offset ends at Cpt are used. Otherwise GetLineLineIntOutPt is called twice, with the
    ''' neighbour order swapped, to get one point per side.
    ''' </summary>
    Private Sub SrcLineAdjust(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal Cpt As CadLib.PointDouble, ByVal width As Integer, ByRef Ps() As CadLib.PointDouble)
        '求转角处两侧边线的交点
        Dim LeftPs(1) As PointDouble
        Dim RightPs(1) As PointDouble
        LeftPs(0) = pt1 : LeftPs(1) = Cpt
        CadLib.MathClass.MoveByCross(LeftPs(0), LeftPs(1), width)
        RightPs(0) = pt1 : RightPs(1) = Cpt
        CadLib.MathClass.MoveByCross(RightPs(0), RightPs(1), -width)
        ReDim Ps(1)
        If Math.Abs(GetLineAngle(pt1, Cpt) - GetLineAngle(Cpt, pt2)) < 0.01 Then
            '同方向
            Ps(0) = LeftPs(1)
            Ps(1) = RightPs(1)
            Exit Sub
        End If
        GetLineLineIntOutPt(pt1, width, pt2, width, Cpt, Ps(0))
        GetLineLineIntOutPt(pt2, width, pt1, width, Cpt, Ps(1))
    End Sub
End Class
