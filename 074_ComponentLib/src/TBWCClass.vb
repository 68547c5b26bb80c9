' Lets the user add wall insulation in one of two ways: by picking an existing wall edge line
' (Style 1) or by tracing a new path of lines and three-point arcs (Style 2). Init opens the
' dialog and arms one of the two modes. The mouse and key overrides then either lay insulation on
' the picked object at once or buffer traced segments in lineObjs and ArcObjs. MouseMove redraws
' the buffered pieces plus a rubber-band preview on each move. A right click turns the buffer into
' records and restarts the trace, and each record carries the insulation shape, its label lines
' and its text.
Imports CadLib
Imports Func

Public Class TBWCClass
    Inherits BaoWenClass
    ''' <summary>
    ''' Mode chosen before Init: 1 picks existing wall lines and 2 traces new insulation; any other
    ''' value leaves Init with nothing armed. Being Shared, it is one setting for all instances.
    ''' </summary>
    Public Shared Style As Integer = 0
    ''' <summary>
    ''' Traced straight segments in real coordinates, grown by one slot per confirmed point; Nothing
    ''' means none yet.
    ''' </summary>
    Private lineObjs() As LineShape = Nothing
    ''' <summary>
    ''' Arcs fixed by three clicks, each stored as center, radius and start and end angles in real
    ''' coordinates.
    ''' </summary>
    Private ArcObjs() As ArcShape = Nothing
    ''' <summary>
    ''' 0 while clicks add straight segments, 1 from the press of A or a until the arc's third point
    ''' is taken.
    ''' </summary>
    Private state As Integer = 0
    ''' <summary>
    ''' Points of the arc being entered: two after the first arc click and three just before the arc
    ''' is computed, then Nothing again.
    ''' </summary>
    Private ps() As PointDouble = Nothing
    Private MouseMoveFlag As Boolean = False    '可以移动标识
    Private MouseMoveArc As Boolean = False     '移动当前是画圆弧
    Private Msg As String = ""

    Public Overrides Sub Init()
        If IsCurRow() = False Then
            MsgBox("请先增加构件")
            ' KeyPress(0) only resets when Style is 1; in draw mode, key 0 matches no branch.
            KeyPress(0)
            Exit Sub
        End If
        InitLayer("墙体保温")
        If bwcdlg.ShowDialog() <> DialogResult.OK Then KeyPress(0) : Exit Sub
        If Style = 1 Then
            SetLayInitState()
            CadObj.Repaint()
            Return
        End If
        If Style = 2 Then
            SetDrawInitState()
            CadObj.Repaint()
            Return
        End If
    End Sub

    ''' <summary>
    ''' Typed coordinates add a trace point without a left click, so this appends the segment from
    ''' the last two trace points the way LeftClick does in line mode. A one-point trace holds only
    ''' the start, so no segment is added.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If Style <> 2 Then Return
        MouseMoveFlag = True
        If CadObj.TraceReal.Length = 1 Then Exit Sub
        If lineObjs Is Nothing Then ReDim lineObjs(0) Else ReDim Preserve lineObjs(lineObjs.Length)
        lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
        lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
        CadObj.SetTipInfo(CadLib.TipType.Line_Arc)        '//在输入LineLen时,没有鼠标左键事件
        CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Style = 1 Then
            KeyPress(0) : Exit Sub
        End If

        If Style = 2 Then
            ' One point or fewer means nothing was traced, so this behaves like Esc. Otherwise,
            ' after a new step is opened, the buffer is committed and the trace restarts.
            If CadObj.TraceReal.Length <= 1 Then KeyPress(27) : Exit Sub
            CadObj.NewStep()
            DrawBWCDeco(GetCurType())
            SetDrawInitState()
            CadObj.Repaint()
        End If

    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        If Style = 1 Then
            ResetState()
            Dim layerId() As Integer = Nothing

            ' Collects the layer ids of the current paper's floor, then hides and shows those
            ' floor layers again before repainting.
            PaperClass.CalPaperIds(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper), layerId)
            LayerVisibleClass.SetfloorLayerUnVisible(g_db, CadObj, layerId)
            LayerVisibleClass.SetfloorLayerVisible(g_db, CadObj, layerId)
            CadObj.Repaint()
            Return
        End If

        If Style = 2 Then
            If key = 27 Then
                ResetState() : Exit Sub
            ElseIf key = Asc("a"c) Or key = Asc("A"c) Then
                state = 1
            End If
        End If
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Style = 1 Then
            CadObj.GetSelectedObj()

            ' Only the first selected object is used.
            If (CadObj.SelectFid IsNot Nothing) AndAlso (CadObj.SelectFid.Length > 0) Then
                If IsIntWall(CadObj.SelectFno(0), CadObj.SelectFid(0)) Then
                    Dim Value As GraphicsBlock = Nothing
                    Value = CadObj.GetObjValue(CadObj.SelectFno(0), CadObj.SelectFid(0))
                    ' If existing insulation coincides with the picked line, the lay stops with a
                    ' message and the picker is rearmed.
                    If IsBWCLineCoincide(Value) Then
                        MsgBox("保温重合！")
                        SetLayInitState()
                        Return
                    End If
                    CadObj.NewStep()
                    LayBWCDeco(CadObj.SelectFno(0), CadObj.SelectFid(0), GetCurType())
                End If
            End If
            ' The picker is rearmed after every click, hit or miss, so walls can be done one after
            ' another.
            SetLayInitState()
            CadObj.Repaint()
            Return
        End If

        If Style = 2 Then
            MouseMoveFlag = True
            If state = 0 Then
                CadObj.SetTipInfo(CadLib.TipType.Line_Arc)        '//在输入LineLen时,没有鼠标左键事件
                CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
                If CadObj.TraceReal.Length = 1 Then Exit Sub
                If lineObjs Is Nothing Then ReDim lineObjs(0) Else ReDim Preserve lineObjs(lineObjs.Length)
                lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            Else
                If CadObj.TraceReal.Length = 1 Then Exit Sub
                CadObj.SetTipInfo(CadLib.TipType.Line_Arc)
                ' On the first arc click, the previous trace end and this click become the arc's
                ' first two points, and MouseMove starts previewing.
                If ps Is Nothing Then
                    ReDim ps(1)
                    ps(0) = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                    ps(1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    MouseMoveArc = True
                Else
                    ' The second arc click ends the arc and returns to line mode. Example: for
                    ' points (0,0), (5,5) and (10,0), the circle through them has center (5,0) and
                    ' radius 5.
                    ReDim Preserve ps(2)
                    ps(2) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    state = 0
                    MouseMoveArc = False

                    Dim ori As New PointDouble()
                    Dim sAngle As Double = 0, eAngle As Double = 0, r As Double = 0
                    ' A False result discards the arc; state is already 0, so entry continues with
                    ' lines.
                    If ComponentMath.ThreeEnsureCircle(ps(0), ps(1), ps(2), ori, r, sAngle, eAngle) = False Then ps = Nothing : Exit Sub
                    If ArcObjs Is Nothing Then ReDim ArcObjs(0) Else ReDim Preserve ArcObjs(ArcObjs.Length)
                    ArcObjs(ArcObjs.Length - 1).OriginPt = ori
                    ArcObjs(ArcObjs.Length - 1).Radius = r
                    ArcObjs(ArcObjs.Length - 1).StartAngle = sAngle
                    ArcObjs(ArcObjs.Length - 1).EndAngle = eAngle
                    ps = Nothing
                End If
            End If
        End If

    End Sub

    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If MouseMoveFlag = False Then Return

        ' Each move redraws every buffered piece in screen coordinates, then a preview of the
        ' piece being entered.
        If lineObjs IsNot Nothing Then
            Dim pt1 As PointDouble, pt2 As PointDouble
            For i As Integer = 0 To lineObjs.Length - 1
                pt1 = CadObj.RealToSrc(lineObjs(i).Pt1)
                pt2 = CadObj.RealToSrc(lineObjs(i).pt2)
                ComponentMath.DrawLine(pt1, pt2, CadObj)
            Next
        End If

        If ArcObjs IsNot Nothing Then
            For i As Integer = 0 To ArcObjs.Length - 1
                Dim ori As PointDouble, r As Double
                Dim sa As Double, ea As Double
                Dim cp As PointDouble
                ori = CadObj.RealToSrc(ArcObjs(i).OriginPt)
                ' The screen radius is the screen distance from the center to the arc's start
                ' point, which applies the view scale to the real radius.
                cp = ComponentMath.GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                cp = CadObj.RealToSrc(cp)
                r = ComponentMath.CalcDistance(cp, ori) : sa = 0 : ea = 0
                ComponentMath.DrawArc(ori, r, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, CadObj)
            Next
        End If

        ' The arc preview passes through the third- and second-to-last trace points and the
        ' cursor. It needs three trace points and returns before the line preview.
        If state = 1 And MouseMoveArc = True Then
            If CadObj.TraceReal.Length < 3 Then Exit Sub
            Dim ori As New PointDouble()
            Dim r As Double = 0, sa As Double = 0, ea As Double = 0
            If ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.SrcToReal(p), ori, r, sa, ea) = False Then Exit Sub
            Dim p1 As New PointDouble()
            ' A point one radius left of the center, converted to screen, gives the screen radius.
            p1.X = ori.X - r : p1.Y = ori.Y
            ori = CadObj.RealToSrc(ori) : p1 = CadObj.RealToSrc(p1)
            r = ComponentMath.CalcDistance(p1, ori)
            ComponentMath.DrawArc(ori, r, sa, ea, CadObj)
            Exit Sub
        End If

        ' The line preview runs from the last trace point to the cursor, which is already in
        ' screen pixels.
        If CadObj.TraceReal.Length < 1 Then Exit Sub
        Dim pt As PointDouble, newP As PointDouble
        pt = CadObj.RealToSrc(CadObj.TraceReal(CadObj.TraceReal.Length - 1))
        newP = New PointDouble(p.X, p.Y)
        ComponentMath.DrawLine(pt, newP, CadObj)
    End Sub

    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint()
    End Sub
    ''' <summary>
    ''' Turns one picked object into insulation: a new fid and lay-parameter entry, then the
    ''' insulation, label lines and text all added under that same rec. A PolyLineBlock copies the
    ''' wall line's points; any other block is treated as an arc.
    ''' </summary>
    Public Sub LayBWCDeco(ByVal Fno As Integer, ByVal Fid As Integer, ByVal type As Integer)
        Dim Value As GraphicsBlock = Nothing
        Value = CadObj.GetObjValue(Fno, Fid)
        If Value Is Nothing Then Exit Sub
        Dim LayParamId As Integer = LayParamClass.ApendLayParam()
        Dim rec As New GraphyRec()
        rec.fid = ProjFid.NextVal()
        rec.type = type
        rec.status = LayParamId
        rec.caption = DBOperationClass.GetNameByType(rec.type)
        Dim penColor As Integer = DBOperationClass.GetLayPenCode(type)
        If TypeOf Value Is PolyLineBlock Then
            Dim bw As New PolyLineBlock()
            GetLineObj(bw, Fno, Fid)
            GetLineWallLabPs(Fid, Value)
            AddLines(RealBWLabCNO, rec, CadObj, IntWallLabPs, penColor)
            AddLines(RealBWCNO, rec, CadObj, bw.ps, penColor)
        Else
            Dim bw As New ArcBlock()
            GetArcObj(bw, Fno, Fid)
            ' Angles become 360 minus the original, with start and end swapped; for example, a
            ' block arc from 30 to 90 is added from 270 to 330.
            AddArc(RealBWCNO, rec, CadObj, ComponentMath.GetOriginPtByMbr(bw.DblMbr), ComponentMath.GetRadiusByMbr(bw.DblMbr), 360 - bw.EndAng, 360 - bw.StartAng, penColor)
            GetArcWallLabPs(Fid, Value)
            AddLines(RealBWLabCNO, rec, CadObj, IntWallLabPs, penColor)
        End If
        Dim sAngle As Double
        ' The text runs 400 units from label point 1 toward point 2, angled from the midpoint of
        ' points 1 and 2 toward point 0, so IntWallLabPs needs at least three points here.
        Dim sPtArry(1) As PointDouble
        sPtArry(0) = IntWallLabPs(1)
        sPtArry(1) = ComponentMath.GetExtendPt(IntWallLabPs(1), IntWallLabPs(2), 400)
        sAngle = ComponentMath.GetLineAngle(New PointDouble() With {.X = (IntWallLabPs(1).X + IntWallLabPs(2).X) / 2, .Y = (IntWallLabPs(1).Y + IntWallLabPs(2).Y) / 2}, IntWallLabPs(0))
        AddPosFont(RealBWFCNO, rec, CadObj, sPtArry(0), sPtArry(1), sAngle, penColor)
    End Sub

    ''' <summary>
    ''' Each buffered segment and arc becomes its own record with its own fid; lines are committed
    ''' before arcs, not in trace order.
    ''' </summary>
    Private Sub DrawBWCDeco(ByVal type As Integer)
        If lineObjs IsNot Nothing Then
            For i As Integer = 0 To lineObjs.Length - 1
                DrawLineBWCWallDeco(lineObjs(i).Pt1, lineObjs(i).pt2, type)
            Next
        End If

        If ArcObjs IsNot Nothing Then
            For i As Integer = 0 To ArcObjs.Length - 1
                DrawArcBWCDeco(ArcObjs(i).OriginPt, ArcObjs(i).Radius, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, type)
            Next
        End If
    End Sub

    Private Sub DrawLineBWCWallDeco(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        Dim LayParamId As Integer = LayParamClass.ApendLayParam()
        Dim rec As New GraphyRec()
        rec.fid = ProjFid.NextVal()
        rec.type = type
        rec.status = LayParamId
        rec.caption = DBOperationClass.GetNameByType(type)

        Dim penColor As Integer
        penColor = DBOperationClass.GetLayPenCode(type)
        GetLineWallLabPs(pt1, pt2)
        AddLines(RealBWLabCNO, rec, CadObj, IntWallLabPs, penColor)
        AddLine(RealBWCNO, rec, pt1, pt2, penColor)

        AddFont(RealBWFCNO, rec, CadObj, pt1, pt2, penColor)
    End Sub

    ''' <summary>
    ''' Angles are used as traced, unlike LayBWCDeco, which converts the angles it reads from an
    ''' ArcBlock.
    ''' </summary>
    Private Sub DrawArcBWCDeco(ByVal ori As PointDouble, ByVal r As Double, ByVal sAng As Double, ByVal eAng As Double, ByVal type As Integer)
        Dim LayParamId As Integer = LayParamClass.ApendLayParam()
        Dim rec As New GraphyRec()
        rec.fid = ProjFid.NextVal()
        rec.type = type
        rec.status = LayParamId
        rec.caption = DBOperationClass.GetNameByType(type)

        Dim penColor As Integer
        penColor = DBOperationClass.GetLayPenCode(type)
        GetArcWallLabPs(ori, r, sAng, eAng)
        AddArc(RealBWCNO, rec, CadObj, ori, r, sAng, eAng, penColor)
        AddLines(RealBWLabCNO, rec, CadObj, IntWallLabPs, penColor)

        AddArcFont(RealBWFCNO, rec, CadObj, ori, r, sAng, eAng, 0, penColor)
    End Sub

    ''' <summary>
    ''' Rejects records of type 0 or -1, the railing class (栏杆) and types whose class name is blank;
    ''' anything else counts as a wall edge.
    ''' </summary>
    Private Function IsIntWall(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim rec As New GraphyRec(), className As String
        CadObj.GetRecByfid(fno, fid, rec)
        If (rec.type = 0) Then Return False
        If (rec.type = -1) Then Return False
        className = DBOperationClass.GetClassName(rec.type)

        If (className = "栏杆" Or className = "") Then Return False
        Return True
    End Function

    Private Sub SetDrawInitState()
        ' Clears the buffered pieces so the next trace starts empty and in line mode.
        lineObjs = Nothing : ArcObjs = Nothing : ps = Nothing
        state = 0 : MouseMoveArc = False
        Msg = ""
        ' Arms the polyline tool with a fresh trace and clears prompts and the temporary drawing.
        CadObj.SetTool(CadLib.ToolInfo.PLineTool)
        CadObj.SetTipInfo(CadLib.TipType.Clear)
        CadObj.SetCursor(CursorType.Default)
        CadObj.ResetTracePS()
        DeleteTempDrawing()
        CadObj.SetStatusTip("")
    End Sub

    Private Sub SetLayInitState()
        ' The tool gets the real layer codes of WallClass.QCNO1 and QCNO2, and CNOArry is rebuilt
        ' on every rearm.
        ReDim CNOArry(1) : CNOArry(0) = GetRealCNO(WallClass.QCNO1) : CNOArry(1) = GetRealCNO(WallClass.QCNO2)
        CadObj.SetTool(CadLib.ToolInfo.InsertWallDeco, CNOArry)
        CadObj.SetTipInfo(CadLib.TipType.Custom, "请选择墙边线")
        CadObj.SetStatusTip("请选择墙边线")
        CadObj.SetCursor(CursorType.Pen)
        CadObj.ClearSelected()
    End Sub

End Class
