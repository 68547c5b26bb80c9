' Places interior wall decoration in one of three modes, chosen by the shared Style value read
' after IntWallDecoDialog closes: picking an existing wall edge (1), drawing a path of lines and
' arcs (2), or clicking inside a room (3). Init prepares the tool for the chosen mode, and every
' mouse and key handler branches on Style. In mode 2 the clicks fill lineObjs and ArcObjs,
' MouseMove redraws them as a live preview, and RightClick commits them through DrawIntWall. In
' mode 3 the room boundary is found and each wall on it is classified. GetOutWallType then matches
' the wall against the shared OutWinfo rules to choose a decoration type before CreateRoomLabWall
' builds it.
Imports System.Drawing.Drawing2D
Imports CadLib
Imports Func

Public Class IntWallDecoClass
    Inherits DecorateClass

    ''' <summary>
    ''' Holds outWallInfo rules that GetOutWallType scans in order, where the first matching rule
    ''' wins. When the collection is empty, no decoration type is found and nothing is created.
    ''' </summary>
    Public Shared OutWinfo As New Collection
    ''' <summary>
    ''' Every handler in this class branches on this value. With any value other than 1, 2 or 3,
    ''' Init stops after the dialog and the handlers do nothing.
    ''' </summary>
    Public Shared Style As Integer = 0 '1为布墙标注 2为布墙画图 3为点选房间
    ''' <summary>
    ''' Holds the straight segments committed in Style 2. It stays Nothing until the first segment,
    ''' then grows by one element per segment with ReDim Preserve.
    ''' </summary>
    Private lineObjs() As LineShape = Nothing
    Private ArcObjs() As ArcShape = Nothing
    ''' <summary>
    ''' 0 means line input and 1 means arc input, entered with the A key. It returns to 0 as soon as
    ''' the third arc point is taken, even if the circle fit then fails.
    ''' </summary>
    Private state As Integer = 0
    ''' <summary>
    ''' Collects the points of an arc being entered. The first arc click stores the previous trace
    ''' point and the clicked point; the second click adds the third point.
    ''' </summary>
    Private ps() As CadLib.PointDouble = Nothing
    ''' <summary>
    ''' Only the Style 2 code in this class sets this True. Until it is set, MouseMove draws no
    ''' preview.
    ''' </summary>
    Private MouseMoveFlag As Boolean = False
    ''' <summary>
    ''' True between the first and second arc clicks. While it is set, MouseMove previews an arc
    ''' through the last two trace points and the cursor instead of a line.
    ''' </summary>
    Private MouseMoveArc As Boolean = False
    Private Msg As String = ""
    ''' <summary>
    ''' Needs a current component row; without one it shows a message and ends through KeyPress(0),
    ''' which takes the reset path of whatever Style is current.
    ''' </summary>
    Public Overrides Sub Init()

        If Not IsCurRow() Then
            MsgBox("请先增加构件")
            KeyPress(0)
            Exit Sub
        End If

        Call InitLayer("装饰")


        ' Cancelling the mode dialog ends the command before any tool state is set.
        If IntWallDecoDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then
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
            ' Style 3 needs a second confirmation. Cancelling it restores the visibility of the
            ' layers in CNOArry and ends the command.
            Dim dlg As IntWalldlg = New IntWalldlg
            If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
                LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
                KeyPress(0)
                Exit Sub
            Else
                ' The order matters. The temporary drawing is removed and the point tool is armed
                ' first, then GetWallCloseData fills clo, which CreateIntWallDeco(Pt) reads on the
                ' next click.
                DeleteTempDrawing()
                SetIntWallInitState() '设置状态
                GetWallCloseData(clo) '装入数据
            End If
        End If
    End Sub
    ''' <summary>
    ''' Finds the room that encloses the clicked point. GetMidDeco fills midps with the outline and
    ''' reMidPs with the boundary walls. The method stops if GetMidDeco fails or IsIntRoom rejects
    ''' the outline.
    ''' </summary>
    Private Sub CreateIntWallDeco(ByVal Pt As CadLib.PointDouble)
        '获取外墙中心线
        Dim successRealZSCNO As Integer
        Dim midps As Collection = Nothing
        Dim reMidPs As Collection = Nothing
        successRealZSCNO = GetRealCNO(BaseComponet.TCNO)
        If Not GetMidDeco(clo, successRealZSCNO, Pt, midps, reMidPs) Then
            Exit Sub
        End If
        '获取内墙中心线
        If IsIntRoom(midps) Then
            CreateIntWallDeco(midps, reMidPs)
        End If

    End Sub
    ''' <summary>
    ''' Builds a GraphicsPath from the room outline and uses it as the region for every decoration
    ''' created. Walls listed in reMidPs are handled first, then CreateIntWall adds the walls that
    ''' lie entirely inside the outline.
    ''' </summary>
    Public Sub CreateIntWallDeco(ByVal midps As Collection, ByVal reMidPs As Collection)
        Dim Tfid As UserPoint
        Dim yfqt, yfcz As String
        Dim step_type As Integer
        Dim pid As Integer
        Dim Gpath As GraphicsPath
        Dim unionblock As UnionBlock = Nothing
        Dim GB As GraphicsBlock
        Dim clen As Double
        LayerObjectClass.PsTransToUnion(CadObj, midps, unionblock)
        Gpath = New System.Drawing.Drawing2D.GraphicsPath
        LayerObjectClass.PsTransPath(CadObj, midps, Gpath)
        step_type = 0
        yfqt = "" '外墙面户型
        '获取内墙中心线
        Dim runionblock As UnionBlock = Nothing
        LayerObjectClass.PsTransToUnion(CadObj, reMidPs, runionblock)
        pid = 0

        ' The collection is 1-based and the loop starts at item 2, so the first item of reMidPs is
        ' never handled as a wall.
        For i = 2 To reMidPs.Count

            Tfid = reMidPs.Item(i)
            GB = CadObj.GetObjValue(Tfid.fno, Tfid.fid)
            clen = GB.CalcLen()
            ' Segments shorter than 1 unit, such as a 0.5-long sliver, are skipped, as is any
            ' segment that IsLineCoincide reports.
            If clen < 1 Then
                Continue For
            End If
            If IsLineCoincide(GB) Then
                Continue For
            End If

            yfqt = ""
            ' A fid of -1 has no record to look up and is treated as "砼墙" directly.
            If Tfid.fid = -1 Then
                yfqt = "砼墙"
            Else
                yfqt = GetWallType(CadObj, Tfid.fno, Tfid.fid)
            End If
            ' Each wall kind is turned into a rule query. "砼墙" passes its insulation flag, "砖墙" is
            ' queried as "砌筑墙" with its material and insulation flag, and "栏板" passes neither. A
            ' result of 0 means no rule matched, so no decoration is created, and any other wall
            ' kind is skipped.
            If yfqt = "砼墙" Then
                If IsHaveBaoWen(CadObj.CurPaper, GB) Then '获取是否有保温层
                    step_type = GetOutWallType("砼墙", "", "有保温")
                    If step_type <> 0 Then
                        pid = GetTypeBypubid(step_type)
                        CreateRoomLabWall(Gpath, GB, pid, CadObj.CurPaper)
                    End If
                Else
                    step_type = GetOutWallType("砼墙", "", "无保温")
                    If step_type <> 0 Then
                        pid = GetTypeBypubid(step_type)
                        CreateRoomLabWall(Gpath, GB, pid, CadObj.CurPaper)
                    End If
                End If

            ElseIf yfqt = "砖墙" Then '砖墙
                yfcz = GetZWallCZ(CadObj, Tfid.fno, Tfid.fid)

                If IsHaveBaoWen(CadObj.CurPaper, GB) Then '获取是否有保温层
                    step_type = GetOutWallType("砌筑墙", yfcz, "有保温")
                    If step_type <> 0 Then
                        pid = GetTypeBypubid(step_type)
                        CreateRoomLabWall(Gpath, GB, pid, CadObj.CurPaper)
                    End If
                Else
                    step_type = GetOutWallType("砌筑墙", yfcz, "无保温")
                    If step_type <> 0 Then
                        pid = GetTypeBypubid(step_type)
                        CreateRoomLabWall(Gpath, GB, pid, CadObj.CurPaper)
                    End If
                End If

            ElseIf yfqt = "栏板" Then '栏板
                step_type = GetOutWallType("栏板", "", "")
                If step_type <> 0 Then
                    pid = GetTypeBypubid(step_type)
                    CreateRoomLabWall(Gpath, GB, pid, CadObj.CurPaper)
                End If
            End If
        Next
        CreateIntWall(midps, CadObj.CurPaper)
    End Sub
    ''' <summary>
    ''' Returns the id of the first OutWinfo rule that fits the query, where an empty field in a
    ''' rule acts as a wildcard. Rules whose yfqt is not empty, "栏板", "砼墙" or "砌筑墙" fall through the
    ''' checks and never match. If no rule matches, Id keeps its default of 0.
    ''' </summary>
    Private Function GetOutWallType(ByVal yfqt As String, ByVal yfcz As String, ByVal yfjc As String) As Integer
        If OutWinfo.Count = 0 Then
            Return 0
        End If

        Dim i, Id As Integer
        Dim yfqt1, yfcz1, yfjc1 As String
        Dim info As outWallInfo

        ' Worked example: with rules [砼墙/""/有保温 id 5, 砌筑墙/""/"" id 7], the query (砌筑墙, X, 无保温)
        ' skips the first rule because its kind differs. It then matches the second rule, whose
        ' material and insulation are both empty, and returns 7.
        For i = 1 To OutWinfo.Count
            info = OutWinfo.Item(i)
            yfqt1 = info.yfqt
            yfcz1 = info.yfcz
            yfjc1 = info.yfjc

            ' A rule with an empty kind matches any query at once, so no rule after it is ever
            ' reached.
            If yfqt1 = "" Then '不限定
                Id = info.id
                Return Id
            End If

            If yfqt1 = "栏板" Then
                If yfqt = "栏板" Then
                    Id = info.id
                    Return Id
                End If
                Continue For
            End If

            ' A "砼墙" rule ignores the material and checks only the insulation flag, unless that
            ' flag is empty.
            If yfqt1 = "砼墙" Then
                If yfqt1 = yfqt Then

                    If yfjc1 = "" Then
                        Id = info.id
                        Return Id
                    ElseIf yfjc1 = yfjc Then
                        Id = info.id
                        Return Id
                    End If
                End If
                Continue For
            End If

            ' In a "砌筑墙" rule, each non-empty field of material and insulation must equal the
            ' query, and each empty field matches anything.
            If yfqt1 = "砌筑墙" Then
                If yfqt1 = yfqt Then
                    If yfcz1 = "" AndAlso yfjc1 = "" Then
                        Id = info.id
                        Return Id
                    ElseIf yfcz1 = "" Then
                        If yfjc1 = yfjc Then
                            Id = info.id
                            Return Id
                        End If
                    ElseIf yfjc1 = "" Then
                        If yfcz1 = yfcz Then
                            Id = info.id
                            Return Id
                        End If
                    Else
                        If yfcz1 = yfcz AndAlso yfjc1 = yfjc Then
                            Id = info.id
                            Return Id
                        End If
                    End If

                End If

                Continue For
            End If

        Next
        Return Id
    End Function


    ''' <summary>
    ''' In Style 2, a value typed at the prompt is added just like a click in line mode. The segment
    ''' between the last two trace points is appended, and a trace of length 1 holds only the start
    ''' point, so nothing is added.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If Style = 2 Then
            MouseMoveFlag = True
            If CadObj.TraceReal.Length = 1 Then
                Exit Sub
            End If
            If lineObjs Is Nothing Then
                ReDim lineObjs(0)
            Else
                ReDim Preserve lineObjs(lineObjs.Length)
            End If

            lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
            lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            CadObj.SetTipInfo(CadLib.TipType.Length, "", "")
            CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
        End If
    End Sub
    ''' <summary>
    ''' In Style 2, a right click with at most one trace point cancels through the Escape path.
    ''' Otherwise it opens a new step, commits the buffered lines and arcs as decorations, and
    ''' clears everything for the next path.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Style = 1 Then
            KeyPress(0)
        ElseIf Style = 2 Then
            If CadObj.TraceReal.Length <= 1 Then
                KeyPress(27)
                Exit Sub
            Else
                CadObj.NewStep()
                DrawIntWall(GetCurType())
                SetDrawInitState()
                CadObj.Repaint(1)
            End If
        ElseIf Style = 3 Then
            KeyPress(0)
        End If

    End Sub

    ''' <summary>
    ''' The Style 1 branch hides and then shows the floor layers of the current paper's layer range,
    ''' so the component layers end up visible after the reset.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If Style = 1 Then
            ResetState()
            '保证构件是可见的
            Dim layerfroms() As Integer = Nothing
            PaperClass.CalPaperIds(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper), layerfroms)
            LayerVisibleClass.SetfloorLayerUnVisible(g_db, CadObj, layerfroms)
            LayerVisibleClass.SetfloorLayerVisible(g_db, CadObj, layerfroms)
            CadObj.Repaint(1)
        ElseIf Style = 2 Then
            ' Key 27 (Escape) discards the path. Keys 97 and 65 ('a' and 'A') switch the next
            ' click to arc input, and other keys are ignored.
            If key = 27 Then
                ResetState()
            ElseIf key = 97 Or key = 65 Then
                state = 1
            End If

        ElseIf Style = 3 Then
            ResetState()
            Exit Sub
        End If
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' Only the first selected object is used, and it must pass IsIntWall. SetLayInitState runs
        ' on every exit from this branch, so the pick tool stays armed for the next wall.
        If Style = 1 Then
            CadObj.GetSelectedObj()
            If CadObj.SelectFid IsNot Nothing AndAlso CadObj.SelectFid.Length > 0 Then
                If IsIntWall(CadObj.SelectFno(0), CadObj.SelectFid(0)) Then
                    Dim GB As GraphicsBlock = Nothing
                    GB = CadObj.GetObjValue(CadObj.SelectFno(0), CadObj.SelectFid(0))
                    If IsLineCoincide(GB) Then
                        MsgBox("布墙装饰重合！")
                        SetLayInitState()
                        Exit Sub
                    End If
                    CadObj.NewStep()
                    LayIntWall(CadObj.SelectFno(0), CadObj.SelectFid(0), GetCurType())
                End If
            End If
            SetLayInitState()
            CadObj.Repaint(1)


        ElseIf Style = 2 Then
            MouseMoveFlag = True
            ' In line mode the first click only sets the start point. Each later click appends the
            ' segment between the last two trace points.
            If state = 0 Then
                CadObj.SetTipInfo(CadLib.TipType.Length, "", "")
                CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
                If CadObj.TraceReal.Length = 1 Then
                    Exit Sub
                End If
                If lineObjs Is Nothing Then
                    ReDim lineObjs(0)
                Else
                    ReDim Preserve lineObjs(lineObjs.Length)
                End If
                lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            Else
                If CadObj.TraceReal.Length = 1 Then
                    Exit Sub
                End If
                CadObj.SetTipInfo(CadLib.TipType.Length, "", "")
                ' The first arc click stores two points and starts the arc preview. The second
                ' click supplies the third point and fits a circle through all three. For example,
                ' (0,0), (1,1) and (2,0) lie on the circle with centre (1,0) and radius 1.
                If ps Is Nothing Then
                    ReDim ps(1)
                    ps(0) = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                    ps(1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    MouseMoveArc = True
                Else
                    ReDim Preserve ps(2)
                    ps(2) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    state = 0
                    MouseMoveArc = False
                    Dim originPt As PointDouble = Nothing
                    Dim r As Double = 0
                    Dim sAng As Double = 0
                    Dim eAng As Double = 0
                    ' If no circle can be fitted, the points are dropped. Because state was
                    ' already set to 0, input continues in line mode.
                    If Not ComponentMath.ThreeEnsureCircle(ps(0), ps(1), ps(2), originPt, r, sAng, eAng) Then
                        ps = Nothing
                        Exit Sub
                    End If
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    ArcObjs(ArcObjs.Length - 1).OriginPt = originPt
                    ArcObjs(ArcObjs.Length - 1).Radius = r
                    ArcObjs(ArcObjs.Length - 1).StartAngle = sAng
                    ArcObjs(ArcObjs.Length - 1).EndAngle = eAng
                    ps = Nothing
                End If
            End If
        ElseIf Style = 3 Then
            ' The first trace point is taken as the room pick, which relies on SetIntWallInitState
            ' having reset the trace.
            CreateIntWallDeco(CadObj.TraceReal(0))
            CadObj.Repaint(1)
        End If

    End Sub
    ''' <summary>
    ''' Each move redraws every committed line and arc in screen coordinates, then draws the stretch
    ''' from the last point to the cursor. Nothing is drawn until MouseMoveFlag is set.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If Not MouseMoveFlag Then
            Exit Sub
        End If
        If lineObjs IsNot Nothing Then
            Dim startPt, endPt As CadLib.PointDouble
            For i = 0 To lineObjs.Length - 1
                startPt = CadObj.RealToSrc(lineObjs(i).Pt1)
                endPt = CadObj.RealToSrc(lineObjs(i).pt2)
                ComponentMath.DrawLine(startPt, endPt, CadObj, False)
            Next
        End If
        If ArcObjs IsNot Nothing Then
            Dim originPt, extPt As CadLib.PointDouble
            Dim red As Double = 0
            Dim r As Double = 0
            Dim dist As Double
            For i = 0 To ArcObjs.Length - 1
                originPt = CadObj.RealToSrc(ArcObjs(i).OriginPt)
                ' The screen radius of a stored arc is measured between its centre and the point
                ' at its start angle, after both have been mapped to the screen.
                extPt = ComponentMath.GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                extPt = CadObj.RealToSrc(extPt)
                dist = ComponentMath.CalcDistance(extPt, originPt)
                red = 0
                r = 0
                ComponentMath.DrawArc(originPt, dist, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, CadObj, False)
            Next
        End If

        If state = 1 And MouseMoveArc Then

            ' The arc preview reads the third-to-last trace point, so it needs at least three
            ' trace points.
            If CadObj.TraceReal.Length < 3 Then
                Exit Sub
            End If
            Dim originPt As CadLib.PointDouble = Nothing
            Dim r As Double = 0
            Dim sAng As Double = 0
            Dim eAng As Double = 0
            If Not ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.SrcToReal(p), originPt, r, sAng, eAng) Then
                Exit Sub
            End If
            Dim extpt As New CadLib.PointDouble
            ' The real radius is turned into screen pixels by mapping a point r to the left of the
            ' centre and measuring the distance.
            extpt.X = originPt.X - r
            extpt.Y = originPt.Y
            originPt = CadObj.RealToSrc(originPt)
            extpt = CadObj.RealToSrc(extpt)
            r = ComponentMath.CalcDistance(extpt, originPt)
            ComponentMath.DrawArc(originPt, r, sAng, eAng, CadObj, False)
        Else

            ' With no trace point there is nothing for the line preview to start from.
            If CadObj.TraceReal.Length < 1 Then
                Exit Sub
            End If
            Dim benginPt As CadLib.PointDouble
            benginPt = CadObj.RealToSrc(CadObj.TraceReal(CadObj.TraceReal.Length - 1))
            Dim EndPt As New CadLib.PointDouble(p.X, p.Y)
            ComponentMath.DrawLine(benginPt, EndPt, CadObj, False)
        End If

    End Sub
    ''' <summary>
    ''' Removes the preview drawing and clears state when the tool is left, then repaints.
    ''' </summary>
    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Builds one decoration record on the selected wall, with a new fid, the given type, a new lay
    ''' parameter as status, and a caption from the type. Both branches fill IntWallLabPs, and the
    ''' text placement afterwards reads its items 0 to 2.
    ''' </summary>
    Public Sub LayIntWall(ByVal Fno As Integer, ByVal Fid As Integer, ByVal type As Integer)
        Dim res As GraphicsBlock = Nothing
        res = CadObj.GetObjValue(Fno, Fid)
        If res Is Nothing Then
            Exit Sub
        End If
        Dim lay As Integer = LayParamClass.ApendLayParam()
        Dim gra As New GraphyRec
        gra.fid = ProjFid.NextVal()
        gra.type = type
        gra.status = lay
        gra.caption = DBOperationClass.GetNameByType(gra.type)
        Dim pencode As Integer = DBOperationClass.GetLayPenCode(gra.type)
        Dim ang As Double

        If TypeOf res Is PolyLineBlock Then
            Dim Poly As New PolyLineBlock
            GetLineObj(Poly, Fno, Fid)
            GetLineWallLabPs(Fid, res)
            AddLines(RealZSLabCNO, gra, CadObj, IntWallLabPs, pencode, 0)
            ' For a polyline wall, the wall's own points are copied to the decoration layer next
            ' to the label lines.
            AddLines(RealZSCNO, gra, CadObj, Poly.ps, pencode, 0)
        Else
            Dim arc As New ArcBlock
            GetArcObj(arc, Fno, Fid)
            ' The arc's angles are swapped and mirrored. For example, a start of 30 and an end of
            ' 90 become 270 and 330.
            AddArc(RealZSCNO, gra, CadObj, ComponentMath.GetOriginPtByMbr(arc.DblMbr), ComponentMath.GetRadiusByMbr(arc.DblMbr), 360 - arc.EndAng, 360 - arc.StartAng, pencode)
            GetArcWallLabPs(Fid, res)
            AddLines(RealZSLabCNO, gra, CadObj, IntWallLabPs, pencode, 0)
        End If

        Dim pss(1) As PointDouble
        pss(0) = IntWallLabPs(1)
        pss(1) = ComponentMath.GetExtendPt(IntWallLabPs(1), IntWallLabPs(2), 400)
        ' The text runs from item 1 of the label points to a point derived from items 1 and 2 with
        ' 400. Its angle is taken from the midpoint of items 1 and 2 toward item 0.
        ang = ComponentMath.GetLineAngle(New PointDouble With {.X = (IntWallLabPs(1).X + IntWallLabPs(2).X) / 2, .Y = (IntWallLabPs(1).Y + IntWallLabPs(2).Y) / 2}, IntWallLabPs(0))
        AddPosFont(RealZSFCNO, gra, CadObj, pss(0), pss(1), ang, pencode)
    End Sub

    ''' <summary>
    ''' Decorates the walls that lie entirely inside the room. Walls on the wall layer and the next
    ''' layer within the outline's bounding box are gathered and merged. A wall is kept only if both
    ''' its begin and end points lie inside the outline path, and each kept wall's side lines on the
    ''' +1 and +2 layers are decorated.
    ''' </summary>
    Private Sub CreateIntWall(ByVal midps As Collection, ByVal paperid As Integer)
        Dim yfcz As String
        Dim step_type As Integer
        Dim pid As Integer
        Dim unionblock As UnionBlock = Nothing
        Dim Gpath As GraphicsPath
        LayerObjectClass.PsTransToUnion(CadObj, midps, unionblock)
        Gpath = New System.Drawing.Drawing2D.GraphicsPath
        LayerObjectClass.PsTransPath(CadObj, midps, Gpath)
        step_type = 0

        Dim MBR As New MBRVar
        LayerObjectClass.GetMbrValue(unionblock, MBR)
        Dim Fids() As Integer
        Dim FIds0() As Integer
        Dim FIds1() As Integer

        Dim realWallCNO As Integer
        Dim Pt0 As New PointDouble
        Dim PT As New PointDouble
        realWallCNO = GetRealCNO(paperid, WallClass.QCNO)
        '0以上为墙
        FIds0 = Nothing
        CadObj.GetLayerObj(realWallCNO, MBR.XMin, MBR.YMin, MBR.XMax, MBR.YMax, FIds0, True)
        '偏移图层
        FIds1 = Nothing
        CadObj.GetLayerObj(realWallCNO + 1, MBR.XMin, MBR.YMin, MBR.XMax, MBR.YMax, FIds1, True)
        Fids = Nothing
        Call ComponentMath.Getfids(FIds0, FIds1, Fids)
        ' When neither layer has any wall in the box, nothing is added.
        If Fids Is Nothing Then
            Exit Sub
        End If

        pid = 0
        Dim Gres As GraphicsBlock
        Dim aa As String
        For Each int As Integer In Fids
            Dim gr As New GraphyRec
            ' A wall id is looked up on the wall layer first and then on the offset layer. Ids
            ' found on neither layer are skipped.
            Gres = CadObj.GetObjValue(realWallCNO, int, gr)
            If Gres Is Nothing Then
                Gres = CadObj.GetObjValue(realWallCNO + 1, int, gr)
                If Gres Is Nothing Then
                    Continue For
                End If
            End If
            Gres.GetBegEndPoint(Pt0, PT)
            If Gpath.IsVisible(CSng(Pt0.X), CSng(Pt0.Y)) Then
                If Gpath.IsVisible(CSng(PT.X), CSng(PT.Y)) Then
                    aa = GetWallType(Gres, gr.type)
                    If aa = "砼墙" Then
                        ' The two side lines of the same id are decorated separately, and a
                        ' missing side is skipped.
                        Dim GB1() As GraphicsBlock = New GraphicsBlock(1) {}
                        GB1(0) = CadObj.GetObjValue(realWallCNO + 1, int)
                        GB1(1) = CadObj.GetObjValue(realWallCNO + 2, int)
                        For Each gr1 As GraphicsBlock In GB1
                            If gr1 Is Nothing Then
                                Continue For
                            Else
                                If IsHaveBaoWen(CadObj.CurPaper, gr1) Then '获取是否有保温层
                                    step_type = GetOutWallType("砼墙", "", "有保温")
                                    If step_type <> 0 Then
                                        pid = GetTypeBypubid(step_type)
                                        CreateRoomLabWall(Gpath, gr1, pid, CadObj.CurPaper)
                                    End If
                                Else
                                    step_type = GetOutWallType("砼墙", "", "无保温")
                                    If step_type <> 0 Then
                                        pid = GetTypeBypubid(step_type)
                                        CreateRoomLabWall(Gpath, gr1, pid, CadObj.CurPaper)
                                    End If
                                End If
                            End If
                        Next

                    ElseIf aa = "砖墙" Then
                        yfcz = GetZWallCZ(CadObj, realWallCNO, int)
                        Dim GB1() As GraphicsBlock = New GraphicsBlock(1) {}
                        GB1(0) = CadObj.GetObjValue(realWallCNO + 1, int)
                        GB1(1) = CadObj.GetObjValue(realWallCNO + 2, int)
                        For Each gr1 As GraphicsBlock In GB1
                            If gr1 Is Nothing Then
                                Continue For
                            End If
                            If IsHaveBaoWen(CadObj.CurPaper, gr1) Then '获取是否有保温层
                                step_type = GetOutWallType("砌筑墙", yfcz, "有保温")
                                If step_type <> 0 Then
                                    pid = GetTypeBypubid(step_type)
                                    CreateRoomLabWall(Gpath, gr1, pid, CadObj.CurPaper)
                                End If
                            Else
                                step_type = GetOutWallType("砌筑墙", yfcz, "无保温")
                                If step_type <> 0 Then
                                    pid = GetTypeBypubid(step_type)
                                    CreateRoomLabWall(Gpath, gr1, pid, CadObj.CurPaper)
                                End If
                            End If
                        Next

                    ElseIf aa = "栏板" Then
                        Dim GB1() As GraphicsBlock = New GraphicsBlock(1) {}
                        GB1(0) = CadObj.GetObjValue(realWallCNO + 1, int)
                        GB1(1) = CadObj.GetObjValue(realWallCNO + 2, int)
                        For Each gr1 As GraphicsBlock In GB1
                            ' The "栏板" rule is looked up once for each side, before checking
                            ' whether that side exists.
                            step_type = GetOutWallType("栏板", "", "")
                            If step_type <> 0 Then
                                If gr1 Is Nothing Then
                                    Continue For
                                End If
                                pid = GetTypeBypubid(step_type)
                                CreateRoomLabWall(Gpath, gr1, pid, CadObj.CurPaper)
                            End If
                        Next


                    End If

                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Commits every buffered line, then every arc, with the same type. Each one becomes a separate
    ''' record with its own fid.
    ''' </summary>
    Private Sub DrawIntWall(ByVal type As Integer)
        If lineObjs IsNot Nothing Then
            For i = 0 To lineObjs.Length - 1
                DrawLineIntWallDeco(lineObjs(i).Pt1, lineObjs(i).pt2, type)
            Next
        End If
        If ArcObjs IsNot Nothing Then
            For i = 0 To ArcObjs.Length - 1
                DrawArcIntWallDeco(ArcObjs(i).OriginPt, ArcObjs(i).Radius, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, type)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Writes the label lines, the centre line and the text for one segment under a shared fid,
    ''' then gives all three layers colour 5 for that fid.
    ''' </summary>
    Private Sub DrawLineIntWallDeco(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal type As Integer)
        Dim lay As Integer = LayParamClass.ApendLayParam()
        Dim gra As New GraphyRec
        gra.fid = ProjFid.NextVal()
        gra.type = type
        gra.status = lay
        gra.caption = DBOperationClass.GetNameByType(type)
        GetLineWallLabPs(pt1, pt2)
        AddLines(RealZSLabCNO, gra, CadObj, IntWallLabPs)
        AddLine(RealZSCNO, gra, pt1, pt2, 0)
        AddFont(RealZSFCNO, gra, CadObj, pt1, pt2, 0)
        CadObj.SetGraphyColor(RealZSFCNO, gra.fid, 5)
        CadObj.SetGraphyColor(RealZSCNO, gra.fid, 5)
        CadObj.SetGraphyColor(RealZSLabCNO, gra.fid, 5)
    End Sub
    ''' <summary>
    ''' Unlike the line version, it takes the pen code from the type rather than setting a fixed
    ''' colour afterwards.
    ''' </summary>
    Private Sub DrawArcIntWallDeco(ByVal ori As CadLib.PointDouble, ByVal r As Double, ByVal sAng As Double, ByVal eAng As Double, ByVal type As Integer)
        Dim lay As Integer = LayParamClass.ApendLayParam()
        Dim pencode As Integer
        Dim gra As New GraphyRec
        gra.fid = ProjFid.NextVal()
        gra.type = type
        gra.status = lay
        gra.caption = DBOperationClass.GetNameByType(type)
        pencode = DBOperationClass.GetLayPenCode(type)
        GetArcWallLabPs(ori, r, sAng, eAng)
        AddArc(RealZSCNO, gra, CadObj, ori, r, sAng, eAng, pencode)
        AddLines(RealZSLabCNO, gra, CadObj, IntWallLabPs, pencode, 0)
        AddArcFont(RealZSFCNO, gra, CadObj, ori, r, sAng, eAng, 0, pencode)
    End Sub
    ''' <summary>
    ''' Rejects records of type 0 or -1, and types whose class name is "栏杆" or empty. Every other
    ''' record counts as a wall.
    ''' </summary>
    Private Function IsIntWall(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim gra As New GraphyRec
        Dim classname As String
        CadObj.GetRecByfid(fno, fid, gra)
        If gra.type = 0 Then
            Return False
        End If
        If gra.type = -1 Then
            Return False
        End If
        classname = DBOperationClass.GetClassName(gra.type)
        If classname = "栏杆" Or classname = "" Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Clears the buffers, the arc state and the trace, so the next path starts empty and the
    ''' TraceReal counts begin again.
    ''' </summary>
    Private Sub SetDrawInitState()
        lineObjs = Nothing
        ArcObjs = Nothing
        ps = Nothing
        state = 0 : MouseMoveArc = False
        Msg = ""
        CadObj.SetTool(CadLib.ToolInfo.Draw, Nothing, True)
        CadObj.SetTipInfo(CadLib.TipType.Len, "", "")
        CadObj.SetCursor(CadLib.CursorType.Select)
        CadObj.ResetTracePS()
        DeleteTempDrawing()
        CadObj.SetStatusTip("")
    End Sub
    ''' <summary>
    ''' ReDim replaces CNOArry, so picking is limited to the two wall edge layers. Init later uses
    ''' the same array to restore layer visibility.
    ''' </summary>
    Private Sub SetLayInitState()
        ReDim CNOArry(1)
        CNOArry(0) = GetRealCNO(WallClass.QCNO1)
        CNOArry(1) = GetRealCNO(WallClass.QCNO2)
        CadObj.SetTool(CadLib.ToolInfo.Lay, CNOArry, True)
        CadObj.SetTipInfo(CadLib.TipType.Sel, "请选择墙边线", "")
        CadObj.SetStatusTip("请选择墙边线")
        CadObj.SetCursor(CadLib.CursorType.Lay)
        CadObj.ClearSelected(True)
    End Sub
    ''' <summary>
    ''' Resetting the trace makes TraceReal(0) the point of the next click, which LeftClick uses as
    ''' the room pick.
    ''' </summary>
    Private Sub SetIntWallInitState()
        CadObj.SetTipInfo(CadLib.TipType.Sel, "单击房间区域内一点", "")
        CadObj.SetStatusTip("单击房间区域内一点")
        CadObj.SetTool(CadLib.ToolInfo.select_point, Nothing, True)
        CadObj.SetCursor(CadLib.CursorType.Select)
        CadObj.ResetTracePS()
    End Sub
End Class
