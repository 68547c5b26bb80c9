' Lays decoration along walls in one of three modes, chosen by the shared Style field that the
' dialog sets before Init reads it. Mode 1 picks a wall edge and lays decoration on it after an
' overlap check. Mode 2 collects traced segments in lineObjs and three-point arcs in ArcObjs,
' previews them in MouseMove and commits them all on right-click. Mode 3 takes a click inside a
' room and lays decoration on each boundary segment. LeftClick, RightClick and KeyPress each
' branch on Style, and LeftClick and MouseMove share the trace fields, so Init must run first to
' set up the tool for the chosen mode.
Imports CadLib
Imports Func

Public Class TJXDecoClass
    Inherits DecorateClass
    ''' <summary>
    ''' Shared so the dialog's radio buttons can write it before Init runs; 1, 2 and 3 select the
    ''' modes, and any other value makes every Style branch below do nothing.
    ''' </summary>
    Public Shared Style As Integer = 0

    Private lineObjs() As LineShape = Nothing
    Private ArcObjs() As ArcShape = Nothing
    ''' <summary>
    ''' 0 while tracing straight segments, 1 after the user presses A to trace an arc; LeftClick
    ''' puts it back to 0 once the arc's third point arrives.
    ''' </summary>
    Private state As Integer = 0
    ''' <summary>
    ''' Points defining the pending arc: the first arc-mode click stores the previous and current
    ''' trace points, and the next click adds the third.
    ''' </summary>
    Private ps() As PointDouble = Nothing
    ''' <summary>
    ''' Set by the first draw-mode click; until then MouseMove draws no preview.
    ''' </summary>
    Private MouseMoveFlag As Boolean = False
    ''' <summary>
    ''' True between an arc's second and third points, so MouseMove previews an arc through the last
    ''' two trace points and the cursor.
    ''' </summary>
    Private MouseMoveArc As Boolean = False

    Private Msg As String = ""

    ''' <summary>
    ''' Needs a current component row, then shows the mode dialog. On a failed check or cancel,
    ''' KeyPress(0) resets state, and in modes 1 and 3 it also restores floor layer visibility. Mode
    ''' 3 loads the wall closure data into clo, which CreateTJJDeco reads on each click.
    ''' </summary>
    Public Overrides Sub Init()
        If Not IsCurRow() Then
            MsgBox("请先增加构件")
            KeyPress(0)
            Exit Sub
        End If
        InitLayer("装饰")
        If TJXDlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
            KeyPress(0)
            Exit Sub
        End If
        If Style = 1 Then
            SetLayInitState()
            CadObj.Repaint(1)
        ElseIf Style = 2 Then
            SetDrawInitState()
            CadObj.Repaint(1)
        ElseIf Style = 3 Then
            DeleteTempDrawing()
            SetTJXInitState()
            GetWallCloseData(clo)
        End If


    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
    End Sub

    ''' <summary>
    ''' In draw mode a right-click commits everything traced so far. With at most one trace point
    ''' there is nothing to commit, so it acts like Escape.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Style = 1 Then
            KeyPress(0)
        ElseIf Style = 2 Then
            If CadObj.TraceReal.Length <= 1 Then
                KeyPress(27)
                Exit Sub
            End If
            CadObj.NewStep()
            DrawTJXDeco(GetCurType)
            ' Clears the committed lists and the trace so a later right-click cannot add the same
            ' objects again.
            SetDrawInitState()
            CadObj.Repaint(1)
        ElseIf Style = 3 Then
            KeyPress(0)
        End If
    End Sub

    ''' <summary>
    ''' In modes 1 and 3 any key ends the operation: state is reset, the current paper's floor ids
    ''' are recalculated, their layers are hidden and shown again, and the view repaints. In mode 2
    ''' only Escape (27) resets; 'a' or 'A' (97, 65) switches the next clicks to arc input, and
    ''' other keys are ignored.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        Dim floorids() As Integer = Nothing
        If Style = 1 Then
            ResetState()
            CalPaperIds(g_db, Getlayerfrom(CadObj.CurPaper), floorids)
            SetfloorLayerUnVisible(g_db, CadObj, floorids)
            SetfloorLayerVisible(g_db, CadObj, floorids)
            CadObj.Repaint(1)
        ElseIf Style = 2 Then
            If key = 27 Then
                ResetState()
            ElseIf key = 97 Or key = 65 Then
                state = 1
            End If
        ElseIf Style = 3 Then
            ResetState()
            CalPaperIds(g_db, Getlayerfrom(CadObj.CurPaper), floorids)
            SetfloorLayerUnVisible(g_db, CadObj, floorids)
            SetfloorLayerVisible(g_db, CadObj, floorids)
            CadObj.Repaint(1)
        End If
    End Sub

    ''' <summary>
    ''' Mode 3 setup: prompts for a point inside a room and empties the trace so LeftClick reads the
    ''' new click from TraceReal(0).
    ''' </summary>
    Private Sub SetTJXInitState()
        CadObj.SetTipInfo(CadLib.TipType.MsgTip, "单击房间区域内一点")
        CadObj.SetStatusTip("单击房间区域内一点")
        CadObj.SetTool(CadLib.ToolInfo.GridTool, Nothing)
        CadObj.SetCursor(CadLib.CursorType.FreeCursor)
        CadObj.ResetTracePS()
    End Sub
    ''' <summary>
    ''' 判断踢脚线是否重合
    ''' </summary>
    Public Function IsTJXCoincide(ByVal Graphy As CadLib.GraphicsBlock) As Boolean
        ' Gathers graphics in Graphy's bounding rectangle on RealZSCNO and returns True as soon as
        ' one drawn with the 踢脚线 layer pen code overlaps Graphy as a line; a null block or no
        ' candidates gives False.
        If Graphy Is Nothing Then Return False
        Dim MBRVal As New MBRVar, Graphys() As GraphicsBlock = Nothing, TJXPeniCode As Integer
        GetMbrValue(Graphy, MBRVal)
        GetGraphyByMBR(CadObj, MBRVal, RealZSCNO, Graphys)
        TJXPeniCode = GetLayPenCode("踢脚线")
        If Not Graphys Is Nothing Then
            For Each gra As GraphicsBlock In Graphys
                ' Both that layer's pen code and the next code up count as existing decoration.
                If gra.PenCode = TJXPeniCode Or gra.PenCode = (TJXPeniCode + 1) Then
                    If OverlayClass.IsOverLineGraphy(gra, Graphy) = True Then
                        Return True
                    End If
                End If
            Next
        Else
            Return False
        End If
        Return False
    End Function
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Style = 1 Then
            CadObj.GetSelectedObj()
            ' Only the first selected object is used, and only if IsIntWall accepts its record.
            If Not CadObj.SelectFid Is Nothing AndAlso CadObj.SelectFid.Length > 0 AndAlso IsIntWall(CadObj.SelectFno(0), CadObj.SelectFid(0)) Then
                Dim gra As GraphicsBlock = Nothing
                gra = CadObj.GetObjValue(CadObj.SelectFno(0), CadObj.SelectFid(0))
                ' An overlap aborts before NewStep, so nothing is added and the picker is simply
                ' re-armed.
                If IsTJXCoincide(gra) Then MsgBox("踢脚线重合！") : SetLayInitState() : Exit Sub
                CadObj.NewStep()
                LayTJXDeco(CadObj.SelectFno(0), CadObj.SelectFid(0), GetCurType)
            End If
            SetLayInitState()
            CadObj.Repaint(1)
        ElseIf Style = 2 Then
            MouseMoveFlag = True
            If state = 0 Then
                CadObj.SetTipInfo(CadLib.TipType.RelaCoord)
                CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
                ' The first click only starts the trace; a segment needs two points.
                If CadObj.TraceReal.Length = 1 Then
                    Exit Sub
                End If
                ' Grows the array by one: ReDim Preserve with the old Length as the upper bound
                ' turns 2 elements (0..1) into 3 (0..2).
                If lineObjs Is Nothing Then
                    ReDim lineObjs(0)
                Else
                    ReDim Preserve lineObjs(lineObjs.Length)
                End If
                ' The new segment runs from the previous trace point to the one just clicked.
                lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            Else
                If CadObj.TraceReal.Length = 1 Then
                    Exit Sub
                End If
                CadObj.SetTipInfo(CadLib.TipType.RelaCoord)
                ' First click after A: the previous and current trace points become the first two
                ' of the arc's three points, and the arc preview starts.
                If ps Is Nothing Then
                    ReDim ps(1)
                    ps(0) = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                    ps(1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    MouseMoveArc = True
                Else
                    ReDim Preserve ps(2)
                    ps(2) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    ' The third point completes the arc, and drawing returns to line mode whether
                    ' or not a circle fits.
                    state = 0
                    MouseMoveArc = False
                    Dim OriginPt As New CadLib.PointDouble, Radius As Double = 0, StartAngle As Double = 0, EndAngle As Double = 0
                    ' If no circle passes through the three points, the arc is discarded and
                    ' tracing continues with lines.
                    If Not ThreeEnsureCircle(ps(0), ps(1), ps(2), OriginPt, Radius, StartAngle, EndAngle) Then
                        ps = Nothing : Exit Sub
                    End If
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    ArcObjs(ArcObjs.Length - 1).OriginPt = OriginPt
                    ArcObjs(ArcObjs.Length - 1).Radius = Radius
                    ArcObjs(ArcObjs.Length - 1).StartAngle = StartAngle
                    ArcObjs(ArcObjs.Length - 1).EndAngle = EndAngle
                    ps = Nothing
                End If
            End If
        ElseIf Style = 3 Then
            CreateTJJDeco(CadObj.TraceReal(0))
            CadObj.Repaint(1)
        End If
    End Sub

    Private Sub CreateTJJDeco(ByVal Pt As PointDouble)
        Dim Srccno As Integer
        Dim midps As Collection = Nothing,
        ReMidps As Collection = Nothing
        Srccno = GetRealCNO(BaseComponet.TCNO)
        ' Gets the room boundary around Pt from clo on the component's layer; if none is found
        ' nothing happens, and decoration is laid only when IsIntRoom accepts the boundary.
        If Not GetMidDeco(clo, Srccno, Pt, midps, ReMidps) Then
            Exit Sub
        End If
        If IsIntRoom(midps) Then
            CreateTJJDeco(midps, ReMidps, GetCurType)
        End If
    End Sub

    ''' <summary>
    ''' midps is turned into a GraphicsPath outline of the room, and each segment listed in reMidPs
    ''' gets its own decoration through CreateRoomLabTJX against that outline. Segments shorter than
    ''' 1 unit, records of type 0, the 栏杆 and 幕墙 classes, and segments IsLineCoincideTJX flags are
    ''' skipped. The label go only jumps to Next.
    ''' </summary>
    Private Sub CreateTJJDeco(ByVal midps As Microsoft.VisualBasic.Collection, ByVal reMidPs As Microsoft.VisualBasic.Collection, ByVal type As Integer)
        Dim ur As CadLib.UnionBlock = Nothing
        PsTransToUnion(CadObj, midps, ur)
        Dim GrphPath As New System.Drawing.Drawing2D.GraphicsPath
        PsTransPath(CadObj, midps, GrphPath)
        Dim p As UserPoint, gr As CadLib.GraphicsBlock
        Dim gtype As String
        Dim i As Integer
        Dim gralen As Double
        Dim Grec As GraphyRec
        ' VB Collection indices run from 1 to Count.
        For i = 1 To reMidPs.Count
            p = reMidPs.Item(i)
            gr = CadObj.GetObjValue(p.fno, p.fid)
            gralen = gr.CalcLen
            If gralen < 1 Then
                GoTo go
            End If
            ' Only positive fids have a record to check; other segments go straight to the overlap
            ' test.
            If p.fid > 0 Then
                Grec = New GraphyRec
                CadObj.GetRecByfid(p.fno, p.fid, Grec)
                If Grec.type = 0 Then Continue For
                gtype = GetClassName(Grec.type)
                If gtype = "栏杆" Or gtype = "幕墙" Then
                    Continue For
                End If
            End If
            If IsLineCoincideTJX(gr) Then
                GoTo go
            End If
            CreateRoomLabTJX(GrphPath, gr, type, CadObj.CurPaper)
go:
        Next
    End Sub

    ''' <summary>
    ''' Redraws the whole preview on every move: each pending segment and arc, then a rubber-band
    ''' line or arc to the cursor. Stored points are in real coordinates, and RealToSrc converts
    ''' them for drawing.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If MouseMoveFlag = False Then Exit Sub
        If Not lineObjs Is Nothing Then
            For i As Integer = 0 To lineObjs.Length - 1
                Dim Pt1 As CadLib.PointDouble = CadObj.RealToSrc(lineObjs(i).Pt1)     '求插入点对应绘图坐标系中的坐标
                Dim Pt2 As CadLib.PointDouble = CadObj.RealToSrc(lineObjs(i).pt2)
                DrawLine(Pt1, Pt2, CadObj, False)
            Next
        End If
        If Not ArcObjs Is Nothing Then
            For i As Integer = 0 To ArcObjs.Length - 1
                Dim Pt1 As PointDouble = CadObj.RealToSrc(ArcObjs(i).OriginPt)
                ' For display, the arc radius is rescaled by converting a point on the arc at
                ' StartAngle to screen space and measuring its distance from the converted centre.
                Dim Pt2 As PointDouble = GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                Pt2 = CadObj.RealToSrc(Pt2)
                Dim Radius As Double = CalcDistance(Pt2, Pt1), OriginPt As New CadLib.PointDouble, StartAngle As Double = 0, EndAngle As Double = 0
                DrawArc(Pt1, Radius, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, CadObj, False)
            Next
        End If
        ' The arc preview needs the two stored points plus the cursor, which is converted back to
        ' real coordinates to fit the circle; an impossible circle draws nothing.
        If state = 1 And MouseMoveArc = True Then
            If CadObj.TraceReal.Length < 3 Then Exit Sub
            Dim OriginPt As New CadLib.PointDouble, Radius As Double = 0, StartAngle As Double = 0, EndAngle As Double = 0
            If ThreeEnsureCircle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.SrcToReal(p), OriginPt, Radius, StartAngle, EndAngle) = False Then
                Exit Sub
            End If
            Dim pt As New PointDouble
            ' The radius is scaled to screen by converting a point one radius away.
            pt.X = OriginPt.X - Radius '获取起点
            pt.Y = OriginPt.Y
            OriginPt = CadObj.RealToSrc(OriginPt) '将原点转到绘图坐标值坐标下
            pt = CadObj.RealToSrc(pt)
            Radius = CalcDistance(pt, OriginPt) '求半径
            DrawArc(OriginPt, Radius, StartAngle, EndAngle, CadObj, False)
        Else
            ' Line mode: the rubber band runs from the last traced point to the cursor, already in
            ' screen coordinates.
            If CadObj.TraceReal.Length < 1 Then
                Exit Sub
            End If
            Dim Pt1_ As PointDouble = CadObj.RealToSrc((CadObj.TraceReal(CadObj.TraceReal.Length - 1))) '求插入点对应绘图坐标系中的坐标
            Dim Pt2_ As New PointDouble(p.X, p.Y)
            DrawLine(Pt1_, Pt2_, CadObj, False)
        End If
    End Sub

    Public Overrides Sub Leave()
        ' Leaving removes preview graphics, clears state and restores the current floor's layer
        ' visibility.
        DeleteTempDrawing()
        ClearState()
        SetCurFloorLayerVisible()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Builds one record with a fresh project fid and adds three pieces under it: the wall's line
    ''' or arc on RealZSCNO, label lines from IntWallLabPs on RealZSLabCNO, and text on RealZSFCNO,
    ''' all drawn with the type's pen code.
    ''' </summary>
    Public Sub LayTJXDeco(ByVal Fno As Integer, ByVal Fid As Integer, ByVal type As Integer)
        Dim gra As CadLib.GraphicsBlock = Nothing
        gra = CadObj.GetObjValue(Fno, Fid)
        If gra Is Nothing Then
            Exit Sub
        End If
        Dim LayStatus As Integer, m_Rec As New CadLib.GraphyRec '构件的识别结构
        LayStatus = ApendLayParam()
        m_Rec = New CadLib.GraphyRec
        m_Rec.fid = ProjFid.NextVal
        m_Rec.type = type
        m_Rec.status = LayStatus
        m_Rec.caption = GetNameByType(m_Rec.type)
        Dim Deco_pencode As Integer = GetLayPenCode(m_Rec.type)
        ' Polyline walls copy their points; anything else is handled as an arc.
        If TypeOf (gra) Is CadLib.PolyLineBlock Then
            Dim p As New CadLib.PolyLineBlock
            GetLineObj(p, Fno, Fid)
            GetLineWallLabPs(Fid, gra)
            Call AddLines(RealZSLabCNO, m_Rec, CadObj, IntWallLabPs, Deco_pencode)
            Call AddLines(RealZSCNO, m_Rec, CadObj, p.ps, Deco_pencode)
        Else
            Dim p As New CadLib.ArcBlock
            GetArcObj(p, Fno, Fid)
            ' Angles are mirrored as 360 minus each and swapped, so StartAng 0 and EndAng 90
            ' become start 270 and end 360, keeping the 90-degree sweep.
            Call AddArc(RealZSCNO, m_Rec, CadObj, GetOriginPtByMbr(p.DblMbr), GetRadiusByMbr(p.DblMbr), 360 - p.EndAng, 360 - p.StartAng, Deco_pencode)
            GetArcWallLabPs(Fid, gra)
            Call AddLines(RealZSLabCNO, m_Rec, CadObj, IntWallLabPs, Deco_pencode)
        End If
        ' The text runs from IntWallLabPs(1) to a point GetExtendPt derives from IntWallLabPs(1)
        ' and (2) at 400 units. Its angle points from the midpoint of those two points toward
        ' IntWallLabPs(0), so both branches above must leave at least three label points.
        Dim mpts(1) As CadLib.PointDouble, Angle As Double
        mpts(0) = IntWallLabPs(1)
        mpts(1) = GetExtendPt(IntWallLabPs(1), IntWallLabPs(2), 400)
        Angle = GetLineAngle(New PointDouble With {.X = (IntWallLabPs(1).X + IntWallLabPs(2).X) / 2, .Y = (IntWallLabPs(1).Y + IntWallLabPs(2).Y) / 2}, IntWallLabPs(0))
        Call AddPosFont(RealZSFCNO, m_Rec, CadObj, mpts(0), mpts(1), Angle, Deco_pencode)
    End Sub

    Private Sub DrawTJXDeco(ByVal type As Integer)
        ' Commits each pending segment, then each pending arc, as separate records.
        If Not lineObjs Is Nothing Then
            For i As Integer = 0 To lineObjs.Length - 1
                DrawLineIntWallDeco(lineObjs(i).Pt1, lineObjs(i).pt2, type)
            Next
        End If
        If Not ArcObjs Is Nothing Then
            For i As Integer = 0 To ArcObjs.Length - 1
                DrawArcIntWallDeco(ArcObjs(i).OriginPt, ArcObjs(i).Radius, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, type)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Gives one segment its own fid, shared by its line, label lines and text, so the three
    ''' SetGraphyColor calls below recolour all of them to colour 19 by that fid.
    ''' </summary>
    Private Sub DrawLineIntWallDeco(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        Dim m_LayStatus As Integer, m_Rec As New GraphyRec '构件的识别结构
        m_LayStatus = ApendLayParam()
        m_Rec = New GraphyRec
        m_Rec.fid = ProjFid.NextVal
        m_Rec.type = type
        m_Rec.status = m_LayStatus
        m_Rec.caption = GetNameByType(type)
        Call AddLine(RealZSCNO, m_Rec, pt1, pt2)
        GetLineWallLabPs(pt1, pt2)
        Call AddLines(RealZSLabCNO, m_Rec, CadObj, IntWallLabPs)
        Call AddFont(RealZSFCNO, m_Rec, CadObj, pt1, pt2)
        CadObj.SetGraphyColor(RealZSFCNO, m_Rec.fid, 19)
        CadObj.SetGraphyColor(RealZSCNO, m_Rec.fid, 19)
        CadObj.SetGraphyColor(RealZSLabCNO, m_Rec.fid, 19)
    End Sub

    ''' <summary>
    ''' Follows the same record pattern as the line version, but the pieces take the type's pen code
    ''' and no colour is set. Traced angles are used as they are, without the mirroring LayTJXDeco
    ''' applies.
    ''' </summary>
    Private Sub DrawArcIntWallDeco(ByVal ori As PointDouble, ByVal r As Double, ByVal sAng As Double, ByVal eAng As Double, ByVal type As Integer)
        Dim m_LayStatus As Integer, m_Rec As New GraphyRec '构件的识别结构
        Dim Pencode As Integer
        m_LayStatus = ApendLayParam()
        m_Rec = New GraphyRec
        m_Rec.fid = ProjFid.NextVal
        m_Rec.type = type
        m_Rec.status = m_LayStatus
        m_Rec.caption = GetNameByType(type)
        Pencode = GetLayPenCode(type)
        Call AddArc(RealZSCNO, m_Rec, CadObj, ori, r, sAng, eAng, Pencode)
        GetArcWallLabPs(ori, r, sAng, eAng)
        Call AddLines(RealZSLabCNO, m_Rec, CadObj, IntWallLabPs, Pencode)
        Call AddArcFont(RealZSFCNO, m_Rec, CadObj, ori, r, sAng, eAng, 0, Pencode)
    End Sub

    ''' <summary>
    ''' Accepts a picked object only if its record type is neither 0 nor -1 and its class name is
    ''' neither 栏杆 nor 幕墙.
    ''' </summary>
    Private Function IsIntWall(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim GrecRow As New CadLib.GraphyRec, LaysetType As String
        CadObj.GetRecByfid(fno, fid, GrecRow)
        If GrecRow.type = 0 Then
            Return False
        End If
        If GrecRow.type = -1 Then Return False
        LaysetType = GetClassName(GrecRow.type)
        If LaysetType = "栏杆" Or LaysetType = "幕墙" Then
            Return False
        End If
        Return True
    End Function

    Private Sub SetDrawInitState()
        ' Pending lines and arcs are cleared after each commit, and the next trace starts in
        ' line mode.
        lineObjs = Nothing : ArcObjs = Nothing : ps = Nothing
        state = 0 : MouseMoveArc = False
        Msg = ""
        ' Draw tool and an empty trace, so the next left-click starts a fresh polyline.
        CadObj.SetTool(CadLib.ToolInfo.DrawTool)
        CadObj.SetTipInfo(CadLib.TipType.CustomerRelaCoord)
        CadObj.SetCursor(CadLib.CursorType.FreeCursor)
        CadObj.ResetTracePS()
        DeleteTempDrawing()
        CadObj.SetStatusTip("")
    End Sub

    Private Sub SetLayInitState()
        ' Passes the real layer numbers of the two wall layers to the catch-line tool, which
        ' LeftClick then reads the selection from in mode 1.
        CNOArry = New Integer(1) {}
        CNOArry(0) = GetRealCNO(WallClass.QCNO1)
        CNOArry(1) = GetRealCNO(WallClass.QCNO2)
        CadObj.SetTool(CadLib.ToolInfo.CatchLineTool, CNOArry)
        CadObj.SetTipInfo(CadLib.TipType.MsgTip, "请选择墙边线")
        CadObj.SetStatusTip("请选择墙边线")
        CadObj.SetCursor(CadLib.CursorType.CatchLineCursor)
    End Sub
End Class
