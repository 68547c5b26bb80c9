' Adds exterior-wall decoration in a CAD drawing in one of three modes chosen by the shared Style.
' Mode 1 builds decoration automatically along the outer boundaries of closed wall areas. Mode 2
' decorates the wall edge the user clicks. Mode 3 lets the user draw a path of straight segments
' and three-point arcs, then writes it on right-click. Init shows the dialogs and prepares the
' mode, and the event overrides then branch on Style. Mode 3 collects shapes in lineObjs and
' ArcObjs, tracks arc input with state and ps, and SetDrawInitState clears them. Each decoration
' gets a new fid from ProjFid and a status from LayParamClass.ApendLayParam, and its geometry,
' label lines and text go to the RealZS layers.
Imports CadLib
Imports Func

Public Class OutWallDecoClass
    Inherits DecorateClass
    ''' <summary>
    ''' Straight segments collected in mode 3, in world coordinates taken from TraceReal; Nothing
    ''' means none yet, and each new segment grows the array by one.
    ''' </summary>
    Private lineObjs As LineShape() = Nothing
    Private ArcObjs As ArcShape() = Nothing
    ''' <summary>
    ''' Mode selector: 1 automatic, 2 pick an edge, 3 draw. With any other value, RightClick escapes
    ''' and KeyPress only resets.
    ''' </summary>
    Public Shared Style As Integer = 0
    ''' <summary>
    ''' Input state in mode 3: 0 adds straight segments, 1 (set by the A key) collects arc points;
    ''' LeftClick sets it back to 0 once the third arc point arrives.
    ''' </summary>
    Private state As Integer = 0
    ''' <summary>
    ''' Arc points in progress: the first arc click stores two trace points, and the next click adds
    ''' the third before the arc is fitted.
    ''' </summary>
    Private ps() As PointDouble = Nothing
    ''' <summary>
    ''' Enables the preview in MouseMove; it is set by the first click or typed point in mode 3 and
    ''' cleared by SetDrawInitState.
    ''' </summary>
    Private MouseMoveFlag As Boolean = False
    ''' <summary>
    ''' True between the first and second arc clicks, so MouseMove previews an arc through the
    ''' cursor instead of a line.
    ''' </summary>
    Private MouseMoveArc As Boolean = False
    Private Msg As String = ""
    ''' <summary>
    ''' Matching rules of outWallInfo items, read by GetOutWallType in collection order (1-based);
    ''' the first matching rule wins.
    ''' </summary>
    Public Shared OutWinfo As New Collection
    ''' <summary>
    ''' Needs a current component row and an OK from the mode dialog; both failure paths end through
    ''' KeyPress(0), which resets state and restores floor-layer visibility in modes 1 and 2.
    ''' </summary>
    Public Overrides Sub Init()
        If Not IsCurRow() Then
            MsgBox("请先添加构件")
            KeyPress(0)
            Exit Sub
        End If
        InitLayer("装饰")
        If CreateOutWallDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then
            KeyPress(0)
            Exit Sub
        End If

        ' Every mode first narrows layer visibility and repaints before the work or the
        ' interactive tool starts.
        Select Case Style
            Case 1
                SetVisible(New Integer() {11, 12})
                CadObj.Repaint(1)
                Dim frm As OutWalldlg = New OutWalldlg
                If Not frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' Cancelling the second dialog restores visibility of the layers listed in
                    ' CNOArry before ending the command.
                    LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
                    KeyPress(0)
                    Exit Sub
                End If
                Dim progress As New MarqueeProgressClass
                progress.StartProgress("正在生成外墙装饰...")
                ' Finally closes the progress indicator even if generation throws; the exception
                ' still leaves Init.
                Try
                    CreateOutWallDeco()
                Finally
                    progress.EndProgress()
                End Try
                progress.EndProgress()
                SetCurFloorLayerVisible()
                CadObj.Repaint(1)
                ' Mode 1 finishes in one pass, so the command ends here.
                KeyPress(0)
            Case 2
                SetVisible(New Integer() {11, 12})
                CadObj.Repaint(1)
                ' Mode 2 stays active and handles each wall-edge click in LeftClick.
                SetLayInitState()
            Case 3
                SetVisible(New Integer() {11, 12})
                CadObj.Repaint(1)
                ' Mode 3 starts with empty shape buffers and an empty trace.
                SetDrawInitState()

        End Select
    End Sub

    ''' <summary>
    ''' In mode 2 each click decorates the first selected object, if it qualifies, and then re-arms
    ''' picking. In mode 3 each click adds a straight segment or advances the three-point arc.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Style = 2 Then
            CadObj.GetSelectedObj()
            If CadObj.SelectFid IsNot Nothing Then
                ' Only the first selected object is used; IsOutWall rejects records with no
                ' component type and railings.
                If CadObj.SelectFid.Length > 0 AndAlso IsOutWall(CadObj.SelectFno(0), CadObj.SelectFid(0)) Then
                    Dim CadRec As GraphicsBlock = CadObj.GetObjValue(CadObj.SelectFno(0), CadObj.SelectFid(0))
                    ' An edge that coincides with existing decoration is refused, and picking
                    ' restarts.
                    If IsLineCoincide(CadRec) Then
                        MsgBox("布墙装饰重合！")
                        SetLayInitState()
                        Exit Sub
                    End If
                    ' A new edit step is opened before anything is added; the record is then read
                    ' again, and the click is dropped if that read returns Nothing.
                    CadObj.NewStep()
                    Dim CadRec1 As GraphicsBlock = CadObj.GetObjValue(CadObj.SelectFno(0), CadObj.SelectFid(0))
                    If CadRec1 Is Nothing Then
                        Exit Sub
                    Else
                        LayOutWall(CadObj.SelectFno(0), CadObj.SelectFid(0), CadRec1, GetCurType())
                    End If
                End If
            End If
            SetLayInitState()
            CadObj.Repaint(1)
        ElseIf Style = 3 Then ' 布墙
            MouseMoveFlag = True
            If state = 0 Then
                CadObj.SetTipInfo(TipType.TEXT_DRAWING_LABEL, "", "")
                CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
                ' A segment needs two trace points, so the first click only starts the trace.
                If CadObj.TraceReal.Length = 1 Then Exit Sub
                ' 画线
                If lineObjs Is Nothing Then
                    ' 创建线
                    ReDim lineObjs(0)
                Else
                    ' Using the old Length as the new upper bound grows the array by one: for
                    ' example, length 2 becomes indices 0..2.
                    ReDim Preserve lineObjs(lineObjs.Length)
                End If
                ' The segment joins the previous trace point to the one just clicked.
                lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)

            Else
                If CadObj.TraceReal.Length = 1 Then Exit Sub
                CadObj.SetTipInfo(TipType.TEXT_DRAWING_LABEL, "", "")

                ' On the first arc click, the previous trace point and the clicked point become
                ' the first two of the three arc points.
                If ps Is Nothing Then
                    ReDim ps(1)
                    ps(0) = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                    ps(1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    MouseMoveArc = True
                Else
                    ' The second arc click supplies the third point, and input returns to line
                    ' mode whether or not the fit succeeds.
                    ReDim Preserve ps(2)
                    ps(2) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    ' 画圆弧、
                    state = 0
                    MouseMoveArc = False
                    Dim Radius As Double, Center As New PointDouble, SAngle As Double = 0, EAng As Double = 0
                    ' If no circle can be fitted, the points are discarded and no arc is stored;
                    ' state is already 0.
                    If Not ThreeEnsureCircle(ps(0), ps(1), ps(2), Center, Radius, SAngle, EAng) Then
                        ps = Nothing : Exit Sub
                    End If
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    ' The arc is kept in world units, with the angles as ThreeEnsureCircle
                    ' returned them.
                    ArcObjs(ArcObjs.Length - 1).OriginPt = Center
                    ArcObjs(ArcObjs.Length - 1).Radius = Radius
                    ArcObjs(ArcObjs.Length - 1).StartAngle = SAngle
                    ArcObjs(ArcObjs.Length - 1).EndAngle = EAng
                    ps = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redraws the preview on every move: all collected lines and arcs in screen coordinates, then
    ''' a rubber band from the last trace point, or an arc through the cursor while an arc is
    ''' pending.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If Not MouseMoveFlag Then Exit Sub
        If lineObjs IsNot Nothing Then
            For i As Integer = 0 To lineObjs.Length - 1
                Dim Pt1 As PointDouble = CadObj.RealToSrc(lineObjs(i).Pt1)
                Dim pt2 As PointDouble = CadObj.RealToSrc(lineObjs(i).pt2)
                DrawLine(Pt1, pt2, CadObj, False)
            Next
        End If
        If ArcObjs IsNot Nothing Then
            Dim OrPt As PointDouble
            Dim Pt As PointDouble
            Dim Radius As Double
            Dim SAng As Double = 0
            Dim EAng As Double = 0
            Dim SrcR As Double
            For i = 0 To ArcObjs.Length - 1
                OrPt = CadObj.RealToSrc(ArcObjs(i).OriginPt)
                ' RealToSrc converts points only, so the screen radius is found by mapping a point
                ' on the arc at its start angle and measuring its distance from the mapped center.
                Pt = GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                Pt = CadObj.RealToSrc(Pt)
                SrcR = CalcDistance(Pt, OrPt)
                DrawArc(OrPt, SrcR, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, CadObj, False)
            Next
        End If
        ' 动态画圆弧、
        If state = 1 And MouseMoveArc Then
            If CadObj.TraceReal.Length < 3 Then Exit Sub
            Dim f As Boolean
            Dim Radius As Double, Center As New PointDouble, SAngle As Double = 0, EAng As Double = 0
            If CadObj.TraceReal.Length = 2 Then Exit Sub
            ' The preview circle passes through two trace points and the cursor converted to world
            ' coordinates; a failed fit draws nothing.
            f = ThreeEnsureCircle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.SrcToReal(p), Center, Radius, SAngle, EAng)
            If Not f Then Exit Sub
            Dim DrawPt As New PointDouble
            ' The point one radius left of the center is converted along with the center, and the
            ' distance between them gives the screen radius. For example, if the view maps 1000
            ' world units to 100 pixels, a radius of 1000 is drawn as 100.
            DrawPt.X = Center.X - Radius
            DrawPt.Y = Center.Y
            Center = CadObj.RealToSrc(Center)
            DrawPt = CadObj.RealToSrc(DrawPt)
            Radius = CalcDistance(DrawPt, Center)
            DrawArc(Center, Radius, SAngle, EAng, CadObj, False)
            '  画弧
        Else ''''''''动态线'''''''''
            ' Line preview from the last trace point to the cursor.
            If CadObj.TraceReal.Length < 1 Then Exit Sub
            Dim ptstart As PointDouble = CadObj.RealToSrc(CadObj.TraceReal(CadObj.TraceReal.Length - 1))
            Dim ptend As New PointDouble(p.X, p.Y)
            DrawLine(ptstart, ptend, CadObj, False)
        End If

    End Sub

    ''' <summary>
    ''' Mode 3 commits here. With at most one trace point nothing has been drawn, so it escapes;
    ''' otherwise every collected shape is written with the current type and drawing restarts.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Style = 2 Then
            KeyPress(0)
        ElseIf Style = 3 Then
            If CadObj.TraceReal.Length <= 1 Then
                KeyPress(27)
                Exit Sub
            End If
            CadObj.NewStep()
            Dim type As Integer
            type = GetCurType()
            DrawOutWall(type)
            SetDrawInitState()
            state = 0
            MouseMoveArc = False
            CadObj.Repaint(1)
        Else
            ' Any other style treats a right-click as Escape.
            KeyPress(27)
        End If
    End Sub

    ''' <summary>
    ''' A typed point in mode 3 always adds a straight segment in the same way as a click, even when
    ''' state is 1.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If Style = 3 Then
            MouseMoveFlag = True
            If CadObj.TraceReal.Length = 1 Then Exit Sub
            If lineObjs Is Nothing Then
                ' 创建线
                ReDim lineObjs(0)
            Else
                ReDim Preserve lineObjs(lineObjs.Length)
            End If
            lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
            lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            CadObj.SetTipInfo(TipType.TEXT_DRAWING_LABEL, "", "")
            CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
        End If

    End Sub

    ''' <summary>
    ''' Modes 1 and 2 ignore the key value: any key resets state, hides and then re-shows the layers
    ''' of the current paper's floor ids, and repaints. Mode 3 reacts only to Escape and A.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If Style = 1 Then
            ResetState()
            Dim fids() As Integer = Nothing
            CalPaperIds(g_db, Getlayerfrom(CadObj.CurPaper), fids)
            SetfloorLayerUnVisible(g_db, CadObj, fids)
            SetfloorLayerVisible(g_db, CadObj, fids)
            CadObj.Repaint(1)
        ElseIf Style = 2 Then
            ResetState()
            Dim fids() As Integer = Nothing
            CalPaperIds(g_db, Getlayerfrom(CadObj.CurPaper), fids)
            SetfloorLayerUnVisible(g_db, CadObj, fids)
            SetfloorLayerVisible(g_db, CadObj, fids)
            CadObj.Repaint(1)
        ElseIf Style = 3 Then
            If key = Keys.Escape Then
                ' 恢复状态、
                ResetState()
                Exit Sub
            ElseIf key = Keys.A Or key = Keys.A + 32 Then
                state = 1
                Exit Sub
            End If
        Else
            ResetState()
        End If
    End Sub
    ''' <summary>
    ''' Lines are written before arcs, each as its own record with the same type.
    ''' </summary>
    Private Sub DrawOutWall(ByVal type As Integer)
        If lineObjs IsNot Nothing Then
            For i As Integer = 0 To lineObjs.Length - 1
                DrawLineOutWallDeco(lineObjs(i).Pt1, lineObjs(i).pt2, type)
            Next
        End If

        If ArcObjs IsNot Nothing Then
            For i = 0 To ArcObjs.Length - 1
                DrawArcOutWallDeco(ArcObjs(i).OriginPt, ArcObjs(i).Radius, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, type)
            Next
        End If
    End Sub
    ''' <summary>
    ''' GetLineWallLabPs fills the shared IntWallLabPs that AddLines reads, so it must run first.
    ''' The geometry, label and text are then all colored 11 by the record's fid.
    ''' </summary>
    Private Sub DrawLineOutWallDeco(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        Dim status As Integer = LayParamClass.ApendLayParam()
        Dim CadRec As New GraphyRec
        CadRec.fid = ProjFid.NextVal()
        CadRec.type = type
        CadRec.status = status
        CadRec.caption = GetNameByType(type)
        GetLineWallLabPs(pt1, pt2)
        AddLines(RealZSLabCNO, CadRec, CadObj, IntWallLabPs)
        AddLine(RealZSCNO, CadRec, pt1, pt2, 0)
        AddFont(RealZSFCNO, CadRec, CadObj, pt1, pt2, 0)

        CadObj.SetGraphyColor(RealZSFCNO, CadRec.fid, 11)
        CadObj.SetGraphyColor(RealZSCNO, CadRec.fid, 11)
        CadObj.SetGraphyColor(RealZSLabCNO, CadRec.fid, 11)
    End Sub

    ''' <summary>
    ''' The arc version sets a pen code from the type instead of recoloring afterwards;
    ''' GetArcWallLabPs likewise fills IntWallLabPs before AddLines.
    ''' </summary>
    Private Sub DrawArcOutWallDeco(ByVal ori As PointDouble, ByVal r As Double, ByVal sAng As Double, ByVal eAng As Double, ByVal type As Integer)
        Dim status As Integer = LayParamClass.ApendLayParam()
        Dim CadRec As New GraphyRec
        CadRec.fid = ProjFid.NextVal()
        CadRec.type = type
        CadRec.status = status
        CadRec.caption = GetNameByType(type)
        Dim PenCode As Integer = GetLayPenCode(type)
        GetArcWallLabPs(ori, r, sAng, eAng)
        AddArc(RealZSCNO, CadRec, CadObj, ori, r, sAng, eAng, PenCode)
        AddLines(RealZSLabCNO, CadRec, CadObj, IntWallLabPs, PenCode, 0)
        AddArcFont(RealZSFCNO, CadRec, CadObj, ori, r, sAng, eAng, 0, PenCode)
    End Sub
    ''' <summary>
    ''' Finds the largest closed areas on the wall layer and turns each into boundary pieces to
    ''' decorate; if no area is found, the selection is cleared and nothing is added.
    ''' </summary>
    Private Sub CreateOutWallDeco()
        Dim c As New CloseClass
        Dim Closepts() As Collection = Nothing
        Dim objs() As Collection = Nothing
        c.CalParam(CadObj, GetRealCNO(WallClass.QCNO))
        c.GetMaxCloseArea(CadObj, Closepts, objs)
        If Closepts Is Nothing OrElse Closepts.Length = 0 Then
            CadObj.ClearSelected(True)
            Exit Sub
        End If
        For i = 0 To Closepts.Length - 1
            Dim Closept As Collection = Nothing
            ' TransformIntOutClose fills Closept, which is passed as CreateOutWall's second
            ' argument and iterated there as CloseInfo items; objs(i) goes in as the first
            ' argument.
            c.TransformIntOutClose(CadObj, Closepts(i), objs(i), Closept, False)
            CreateOutWall(objs(i), Closept)
        Next
        c = Nothing
    End Sub

    ''' <summary>
    ''' Returns the id of the first rule in OutWinfo matching wall kind yfqt, material yfcz and
    ''' insulation yfjc. A blank yfqt1 matches anything, and a blank field in the other rules acts
    ''' as a wildcard. For example, the rule ("砌筑墙", "", "有保温") matches the call ("砌筑墙", any
    ''' material, "有保温").
    ''' </summary>
    Private Function GetOutWallType(ByVal yfqt As String, ByVal yfcz As String, ByVal yfjc As String) As Integer
        If OutWinfo.Count = 0 Then
            Return 0
        End If

        For i As Integer = 1 To OutWinfo.Count
            Dim info As outWallInfo = OutWinfo(i)
            Dim id As Integer = info.id
            Dim yfqt1 As String = info.yfqt
            Dim yfcz1 As String = info.yfcz
            Dim yfjc1 As String = info.yfjc
            If yfqt1 = "" Then
                Return id
            ElseIf yfqt1 = "栏板" Then
                If yfqt = "栏板" Then
                    Return id
                End If
            ElseIf yfqt1 = "砼墙" Then
                If yfqt1 = yfqt Then
                    If yfjc1 = "" Then
                        Return id
                    ElseIf yfjc1 = yfjc Then
                        Return id
                    End If
                End If
            ElseIf yfqt1 = "砌筑墙" Then
                ' An empty branch: when the kind differs, this rule is skipped.
                If yfqt1 <> yfqt Then
                ElseIf yfcz1 = "" AndAlso yfjc1 = "" Then
                    Return id
                ElseIf yfcz1 = "" Then '无材质
                    If yfjc1 = yfjc Then
                        Return id
                    End If
                ElseIf yfjc1 = "" Then
                    If yfcz1 = yfcz Then
                        Return id
                    End If
                ElseIf yfcz1 = yfcz Then
                    If yfjc1 = yfjc Then
                        Return id
                    End If
                End If
            End If
        Next

        ' Nothing converts to 0 for Integer, the same result as an empty collection, so callers'
        ' ZId <> 0 test means no rule matched.
        Return Nothing
    End Function

    ''' <summary>
    ''' For each boundary piece: skip pieces shorter than 1 unit and pieces that coincide with
    ''' existing decoration, classify the wall, look up the rule id, and lay decoration with the
    ''' type mapped from it. Wall classes other than the three handled get nothing.
    ''' </summary>
    Private Sub CreateOutWall(ByVal Closept As Collection, ByVal objs As Collection)
        Dim CloseAreaPts As CloseInfo
        Dim ZId As Integer = 0
        Dim type As Integer = 0
        For j As Integer = 1 To objs.Count
            CloseAreaPts = objs(j)
            If CloseAreaPts.Obj.CalcLen < 1 Then
                Continue For
            End If

            If IsLineCoincide(CloseAreaPts.Obj) Then
                Continue For
            End If
            Dim WallClassName As String = ""
            ' A fid of -1 has no wall record behind it and is treated as 砼墙.
            If CloseAreaPts.fid = -1 Then
                WallClassName = "砼墙" '无选择
            Else
                WallClassName = GetWallType(CadObj, CloseAreaPts.fno, CloseAreaPts.fid)
            End If

            If WallClassName = "砼墙" Then
                If IsHaveBaoWen(CadObj.CurPaper, CloseAreaPts.Obj) Then
                    ' The insulation result is passed as yfjc, so a matching rule's yfjc must
                    ' equal it or be blank.
                    ZId = GetOutWallType("砼墙", "", "有保温")

                    If ZId <> 0 Then
                        type = GetTypeBypubid(ZId)
                        LayOutWall(CloseAreaPts.fno, CloseAreaPts.fid, CloseAreaPts.Obj, type)
                    End If
                Else '无保温
                    ZId = GetOutWallType("砼墙", "", "无保温")

                    If ZId <> 0 Then
                        type = GetTypeBypubid(ZId)
                        LayOutWall(CloseAreaPts.fno, CloseAreaPts.fid, CloseAreaPts.Obj, type)
                    End If
                End If
            ElseIf WallClassName = "砖墙" Then

                ' 砖墙 walls are matched against 砌筑墙 rules, with their material as yfcz.
                Dim zwallcz As String = GetZWallCZ(CadObj, CloseAreaPts.fno, CloseAreaPts.fid)
                If IsHaveBaoWen(CadObj.CurPaper, CloseAreaPts.Obj) Then
                    ZId = GetOutWallType("砌筑墙", zwallcz, "有保温")

                    If ZId <> 0 Then
                        type = GetTypeBypubid(ZId)
                        LayOutWall(CloseAreaPts.fno, CloseAreaPts.fid, CloseAreaPts.Obj, type)
                    End If
                Else '无保温
                    ZId = GetOutWallType("砌筑墙", zwallcz, "无保温")

                    If ZId <> 0 Then
                        type = GetTypeBypubid(ZId)
                        LayOutWall(CloseAreaPts.fno, CloseAreaPts.fid, CloseAreaPts.Obj, type)
                    End If
                End If
            ElseIf WallClassName = "栏板" Then '栏板
                ZId = GetOutWallType("栏板", "", "")

                If ZId <> 0 Then
                    type = GetTypeBypubid(ZId)
                    LayOutWall(CloseAreaPts.fno, CloseAreaPts.fid, CloseAreaPts.Obj, type)
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Classifies boundary pieces like CreateOutWall, but takes the type ids from OutWallDecoDlg
    ''' fields; a zero id skips that wall kind.
    ''' </summary>
    Private Sub CreateOutWall1(ByVal Closept As Collection, ByVal objs As Collection)
        If Closept Is Nothing Then Exit Sub
        Dim CloseAreaPts As CloseInfo
        Dim b As GraphicsBlock = Nothing
        Dim Edistance As Double
        For j As Integer = 1 To objs.Count
            CloseAreaPts = objs(j)
            Edistance = CloseAreaPts.Obj.CalcLen
            If Edistance < 1 Then
                Continue For
            End If
            Dim WallClassName As String = ""
            If CloseAreaPts.fid = -1 Then
                WallClassName = "砼墙" '无选择
            Else
                WallClassName = GetWallType(CadObj, CloseAreaPts.fno, CloseAreaPts.fid)
            End If

            If IsLineCoincide(CloseAreaPts.Obj) Then
                Continue For
            End If

            If WallClassName = "砼墙" Then
                If OutWallDecoDlg.TQId <> 0 Then
                    Dim type As Integer = GetWallId(OutWallDecoDlg.TQId)
                    LayOutWall(CloseAreaPts.fno, CloseAreaPts.fid, CloseAreaPts.Obj, type)
                Else
                    Continue For
                End If
            ElseIf WallClassName = "砖墙" Then
                If OutWallDecoDlg.ZQId <> 0 Then
                    Dim type As Integer = GetWallId(OutWallDecoDlg.ZQId)
                    LayOutWall(CloseAreaPts.fno, CloseAreaPts.fid, CloseAreaPts.Obj, type)
                Else
                    Continue For
                End If
            ElseIf WallClassName = "栏板" Then '栏板
                If OutWallDecoDlg.LBId <> 0 Then
                    Dim type As Integer = GetWallId(OutWallDecoDlg.LBId)
                    LayOutWall(CloseAreaPts.fno, CloseAreaPts.fid, CloseAreaPts.Obj, type)
                Else
                    Continue For
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Adds one decoration record for an existing wall graphic. IntWallLabPs is filled by the
    ''' polyline or arc helper, the label lines and the graphic (with its pen code set) are added,
    ''' and then a text label is placed from the label points. At least three label points are
    ''' needed.
    ''' </summary>
    Public Sub LayOutWall(ByVal Fno As Integer, ByVal Fid As Integer, ByVal graphy As GraphicsBlock, ByVal type As Integer)
        Dim status As Integer = LayParamClass.ApendLayParam()

        Dim CadRec As New GraphyRec
        CadRec.fid = ProjFid.NextVal()
        CadRec.type = type
        CadRec.status = status
        CadRec.caption = GetNameByType(CadRec.type)
        Dim PenCode As Integer = GetLayPenCode(CadRec.type)
        If TypeOf graphy Is PolyLineBlock Then
            GetLineWallLabPs(Fid, graphy)
            AddLines(RealZSLabCNO, CadRec, CadObj, IntWallLabPs, PenCode, 0)
            graphy.PenCode = PenCode
            AddGraphy(graphy, RealZSCNO, CadRec)
        Else
            GetArcWallLabPs(Fid, graphy)
            AddLines(RealZSLabCNO, CadRec, CadObj, IntWallLabPs, PenCode, 0)
            graphy.PenCode = PenCode
            AddGraphy(graphy, RealZSCNO, CadRec)
        End If

        Dim posfontpts(1) As PointDouble
        posfontpts(0) = IntWallLabPs(1)
        ' The text runs from label point 1 for 400 units toward label point 2.
        posfontpts(1) = GetExtendPt(IntWallLabPs(1), IntWallLabPs(2), 400)
        Dim ang As Integer

        ' The text angle comes from the midpoint of label points 1 and 2 toward label point 0.
        ang = GetLineAngle(New PointDouble() With {.X = (IntWallLabPs(1).X + IntWallLabPs(2).X) / 2.0, .Y = (IntWallLabPs(1).Y + IntWallLabPs(2).Y) / 2.0}, IntWallLabPs(0))
        AddPosFont(RealZSFCNO, CadRec, CadObj, posfontpts(0), posfontpts(1), ang, PenCode)
    End Sub

    ''' <summary>
    ''' A record type of 0 or -1 means no component, and railings and types with no class name are
    ''' not treated as outer walls.
    ''' </summary>
    Private Function IsOutWall(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim GraphyRecs As New GraphyRec
        CadObj.GetRecByfid(fno, fid, GraphyRecs)
        If GraphyRecs.type = 0 Then Return False

        If GraphyRecs.type = -1 Then Return False
        Dim Classname1 As String = GetClassName(GraphyRecs.type)
        If Classname1 = "栏杆" Or Classname1 = "" Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Maps a public id to the instance id for the current paper.
    ''' </summary>
    Private Function GetWallId(ByVal pubid As Integer) As Integer
        Return GetInsIdBypubidPaperid(pubid, CadObj.CurPaper)
    End Function

    ''' <summary>
    ''' Limits picking to the two wall-edge layers and fills the shared CNOArry, which Init's cancel
    ''' path also uses to restore visibility.
    ''' </summary>
    Private Sub SetLayInitState()
        ReDim CNOArry(1)
        CNOArry(0) = GetRealCNO(WallClass.QCNO1)
        CNOArry(1) = GetRealCNO(WallClass.QCNO2)
        CadObj.SetTool(ToolInfo.NULL_TOOL, CNOArry, True)
        CadObj.SetTipInfo(TipType.TEXT_NULL, "请选择墙边线", "")
        CadObj.SetStatusTip("请选择墙边线")
        CadObj.SetCursor(CursorType.CURSOR_PICK)
        CadObj.ClearSelected(True)
    End Sub

    ''' <summary>
    ''' Clears every mode-3 buffer, the trace and the temporary preview drawing, so the next click
    ''' starts a new path.
    ''' </summary>
    Private Sub SetDrawInitState()
        MouseMoveFlag = False
        lineObjs = Nothing
        ArcObjs = Nothing
        ps = Nothing
        Msg = ""
        CadObj.SetTool(ToolInfo.BLOCK_TOOL, Nothing, True)
        CadObj.SetTipInfo(TipType.TEXT_DRAWING, "", "")
        CadObj.SetCursor(CursorType.CURSOR_NULL)
        CadObj.ResetTracePS()
        DeleteTempDrawing()
        CadObj.SetStatusTip("")
    End Sub

    ''' <summary>
    ''' One straight segment of the drawn path, in world coordinates.
    ''' </summary>
    Private Structure LineShape
        Public Pt1 As PointDouble
        Public pt2 As PointDouble
    End Structure
    ''' <summary>
    ''' One arc of the drawn path: center and radius in world units, with angles in the units
    ''' ThreeEnsureCircle returns.
    ''' </summary>
    Private Structure ArcShape
        Public OriginPt As PointDouble
        Public Radius As Double
        Public StartAngle As Double
        Public EndAngle As Double
    End Structure

End Class
