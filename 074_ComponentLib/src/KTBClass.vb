' Places, previews, re-types, redraws and copies boards on the "空调板" layer group, attached to a
' straight wall line or a wall arc. Each board is stored on three consecutive layers: an outline,
' a body union and a label, all under one fid. Interaction is a two-step state held in SetpCount.
' A left click locks one wall into LockLine or LockArc. MouseMove then previews the board and its
' dimension label, and a second click or a typed distance in TextEnter writes it. Geometry passes
' from EnsurCritical (snap onto the wall) through GetKTBps or SetKTBArc (outline points) to
' ApendKTB or ApendArcKTB (stored objects), while ChangeNameCPT, ReDraw and CopyObj rebuild or
' duplicate existing boards from their stored outline and body.
Imports CadLib
Imports Func

Public Class KTBClass
    Inherits BaseComponet

    ''' <summary>
    ''' Base layer numbers for the board's outline, body and label. Delete and the edit methods
    ''' reach the body and label as fno + 1 and fno + 2, so the three must stay consecutive.
    ''' </summary>
    Public Shared KTBCNO As Integer = 824
    Public Shared KTBCNO1 As Integer = 825
    Public Shared KTBFCNO As Integer = 826

    ''' <summary>
    ''' Per-instance layer numbers derived through GetRealCNO. ApendKTB and ApendArcKTB write to
    ''' these, and Init makes the outline and label layers visible.
    ''' </summary>
    Public RealKTBCNO As Integer = GetRealCNO(KTBCNO)
    Public RealKTBCNO1 As Integer = GetRealCNO(KTBCNO1)
    Public RealKTBFCNO As Integer = GetRealCNO(KTBFCNO)

    ''' <summary>
    ''' 0 while waiting for a wall pick, 1 once a wall is locked and the insertion point is awaited;
    ''' MouseMove previews only at 1.
    ''' </summary>
    Private SetpCount As Integer = 0
    ''' <summary>
    ''' Straight-wall label points: 0 to 2 start at the insertion point and 3 to 5 at EndAxes.
    ''' DrawLab draws 0–1 and 3–4 as leaders and 2–5 as the measured line, converting the array to
    ''' screen coordinates in place.
    ''' </summary>
    Private LabPs(5) As PointDouble
    ''' <summary>
    ''' Arc label points: 0 is the centre, 1 and 3 lie on the ray through EndAxes, and 2 and 4 lie
    ''' on the ray through the insertion point.
    ''' </summary>
    Private ArcLabPs(4) As PointDouble
    ''' <summary>
    ''' Wall end chosen by EnsurLabEndAxes during the latest SetKTBPS or SetKTBArc call; TextEnter
    ''' measures the typed distance from it.
    ''' </summary>
    Private EndAxes As PointDouble

    '选择线
    Private LockLine() As PointDouble = Nothing
    ''' <summary>
    ''' Only one of LockLine and LockArc is in use: LockLine being Nothing is how the click, text
    ''' and preview handlers choose the arc path. Angles here are mirrored relative to the ArcBlock
    ''' angles (360 minus).
    ''' </summary>
    Private LockArc As ArcShape = Nothing
    '选择墙线信息
    Private LockFno As Integer
    ''' <summary>
    ''' Layer and fid of the locked wall. TextEnter ignores input while either is 0, and SetKTBPS
    ''' and SetKTBArc read the wall thickness from them.
    ''' </summary>
    Private LockFid As Integer
    '关键点信息
    Public length As Integer
    ''' <summary>
    ''' Without a current component row it shows a message and resets. Otherwise it prepares the
    ''' layer, shows the outline and label layers and the SetAngle form, and enters step 0 through
    ''' SetInitState.
    ''' </summary>
    Public Overrides Sub Init()
        If Not IsCurRow() Then
            MsgBox("请先增构件")
            KeyPress(0)
            Return
        End If
        InitLayer("空调板")
        ReDim CNOArry(1)
        CNOArry(0) = RealKTBCNO
        CNOArry(1) = RealKTBFCNO
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)

        CadObj.Repaint(1)

        SetAngle.Show()
        SetInitState()
    End Sub
    ''' <summary>
    ''' A right click cancels placement by going through KeyPress, which calls ResetState.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, _
                                    ByRef ret As Boolean)
        KeyPress(0)
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
    '加入空调板
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, _
                              ByRef ret As Boolean)
        '第一步选择墙线选择墙线
        If SetpCount = 0 Then
            ' Step 0: FilterFid narrows the canvas selection to candidate wall fids. Exactly one
            ' must remain; any other count, including none, shows the same message.
            CadObj.GetSelectedObj()
            Dim lockfids() As Integer = Nothing
            FilterFid(CadObj.SelectFid, lockfids)
            If Not lockfids Is Nothing AndAlso lockfids.Length = 1 Then
                ' The locked layer is always the main wall layer, whichever of the four selectable
                ' wall layers the pick came from.
                LockFno = GetRealCNO(WallClass.QCNO)
                LockFid = lockfids(0)
                CadObj.ClearSelected(True)
                CadObj.Repaint(1)
                Dim wallobj As GraphicsBlock = CadObj.GetObjValue(LockFno, LockFid)

                If wallobj Is Nothing Then Return

                ' A polyline wall is kept as its point array. Any other block is cast to ArcBlock,
                ' with its start and end angles swapped and mirrored: StartAng 30 and EndAng 120
                ' become StartAngle 240 and EndAngle 330.
                If TypeOf (wallobj) Is PolyLineBlock Then
                    ReDim LockLine(1)
                    LockLine = CType(wallobj, PolyLineBlock).ps
                Else
                    LockArc.OriginPt = ComponentMath.GetOriginPtByMbr(CType(wallobj, ArcBlock).DblMbr)
                    LockArc.Radius = ComponentMath.GetRadiusByMbr(CType(wallobj, ArcBlock).DblMbr)
                    LockArc.StartAngle = 360 - CType(wallobj, ArcBlock).EndAng
                    LockArc.EndAngle = 360 - CType(wallobj, ArcBlock).StartAng
                End If
                SetpCount = 1
                ' The line tool makes the next click a traced point, and the input box prompts for
                ' a distance that arrives in TextEnter.
                CadObj.SetTool(ToolInfo.LINE, Nothing, True)
                CadObj.SetTipInfo(TipType.Ts_Input, "请输入距离", "")
            Else
                MsgBox("选择的墙太多，请选择一面墙")
            End If
            Return
        End If
        '第二步，在墙线上点击，确定空调板的插入点，添加空调板
        If SetpCount = 1 Then
            ' Step 1: SetpCount returns to 0 first, so an early Return below still leaves step 1.
            ' TraceReal(0) is the clicked point in real coordinates.
            SetpCount = 0
            CadObj.NewStep()
            Dim p As PointDouble = CadObj.TraceReal(0)
            If Not LockLine Is Nothing Then
                Dim tempps As PointDouble() = Nothing
                SetKTBPS(p, GetCurType, tempps)
                If tempps Is Nothing Then Return
                Dim move As Integer
                ' The candidate outline is built as a graphic so IsSameArea can reject a board
                ' that overlaps an existing one on the outline layer with the same pen code.
                Dim zhu As GraphicsBlock = LayerObjectClass.ConstructGraphy(tempps)
                move = DBOperationClass.GetLayPenCode("空调板")
                If IsSameArea(zhu, RealKTBCNO, move) Then
                    MsgBox("空调板重复")
                Else
                    ApendKTB(GetCurType, tempps)
                End If
            Else

                Dim pses As PointDouble() = Nothing
                SetKTBArc(p, GetCurType, pses)
                If pses Is Nothing Then Return
                ' The arc path needs at least eight points, because ApendArcKTB reads ps(0) to
                ' ps(7).
                If pses.Length < 8 Then Return

                ApendArcKTB(LockArc.OriginPt, LockArc.Radius, GetCurType, pses)

            End If
            ' After a write or a duplicate rejection the tool returns to wall selection, so each
            ' board needs its own wall pick.
            SetInitState()
            CadObj.Repaint(1)
        End If
    End Sub
    ''' <summary>
    ''' Removes one board by deleting its fid from the outline layer and from the two layers after
    ''' it (body and label).
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
    End Function
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' Valid only after step 0 has locked a wall. A non-numeric entry counts as a distance of
        ' 0.
        If LockFno = 0 Or LockFid = 0 Then Return
        If Not IsNumeric(Value1) Then Value1 = "0"
        CadObj.NewStep()
        Dim ps() As PointDouble = Nothing
        If Not LockLine Is Nothing Then
            Dim angle As Double
            ' The wall direction is taken pointing away from EndAxes toward the other end, so a
            ' positive distance moves along the wall.
            If ComponentMath.IsSamePoint(LockLine(0), EndAxes) Then
                angle = ComponentMath.GetLineAngle(LockLine(1), LockLine(0))
            Else
                angle = ComponentMath.GetLineAngle(LockLine(0), LockLine(1))
            End If
            Dim p As PointDouble
            ' A point Value1 units to the right of EndAxes is rotated about EndAxes onto the wall
            ' direction. For EndAxes (0,0), a wall along the X axis at angle 0 and Value1 "600", p
            ' is (600,0). CInt rounds the entry to an integer.
            p.X = EndAxes.X + CInt(Value1)
            p.Y = EndAxes.Y
            ComponentMath.RotatePoint(p, angle, EndAxes)
            SetKTBPS(p, GetCurType, ps)
            If ps Is Nothing Then Return
            If IsSameArea(LayerObjectClass.ConstructGraphy(ps), RealKTBCNO, DBOperationClass.GetLayPenCode("空调板")) Then
                MsgBox("空调板重复")
            Else
                ApendKTB(GetCurType, ps)
            End If
        Else
            Dim p As PointDouble
            Dim addAngle As Integer
            Dim arcps(1) As PointDouble
            ' On an arc the entry is read as degrees. It is added when EndAxes is the first arc
            ' endpoint and subtracted otherwise, and the point is placed at the wall radius at
            ' EndAxes' angle plus that offset.
            ComponentMath.GetArcTowPs(LockArc.OriginPt, LockArc.Radius, LockArc.StartAngle, LockArc.EndAngle, arcps)
            addAngle = 0
            If ComponentMath.IsSamePoint(arcps(0), EndAxes) Then
                addAngle = CInt(Value1)
            Else
                addAngle = 0 - CInt(Value1)
            End If
            p = New PointDouble
            p = ComponentMath.GetExtendPt(LockArc.OriginPt, ComponentMath.GetLineAngle(EndAxes, LockArc.OriginPt) + addAngle, LockArc.Radius)
            SetKTBArc(p, GetCurType, ps)
            If ps Is Nothing Then Return
            If ps.Length < 8 Then Return
            ApendArcKTB(LockArc.OriginPt, LockArc.Radius, GetCurType, ps)
        End If
        SetInitState()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub MouseMove(ByVal p As Point)
        ' The outline is computed in real coordinates, converted to screen in place, and drawn
        ' straight onto the canvas graphics without creating objects.
        If SetpCount > 0 Then
            Dim realPt As PointDouble = CadObj.SrcToReal(p)
            Dim ps() As PointDouble = Nothing
            If Not LockLine Is Nothing Then
                ' SetKTBPS also refreshes EndAxes and LabPs, which DrawLab then reads.
                SetKTBPS(realPt, GetCurType, ps)
                Dim i As Integer
                For i = 0 To ps.Length - 1
                    ps(i) = CadObj.RealToSrc(ps(i))
                Next
                DrawKTB(ps)
                DrawLab()
            Else
                SetKTBArc(realPt, GetCurType, ps)
                If Not ps Is Nothing Then
                    If ps.Length < 8 Then Return
                    DrawArcCD(ps)
                    DrawArcLab()
                End If
            End If
        End If
    End Sub
    'ps四个点此处要设置很详细
    Private Sub SetKTBPS(ByVal p As PointDouble, ByVal type As Integer, _
                           ByRef ps() As PointDouble)
        ' p is snapped onto the wall segment, and the raw p is kept as the outside reference, so
        ' the board width goes to the side of the wall where the cursor is.
        Dim InsertPt As New PointDouble
        InsertPt = EnsurCritical(p, LockLine(0), LockLine(1))

        Dim MoveDist As Integer = GetWallPlyByFid(LockFno, LockFid)
        ' Half the wall thickness: 240 becomes 120. CInt rounds half to even, so 245 gives 122.
        MoveDist = CInt(MoveDist / 2)

        GetKTBps(InsertPt, LockLine(0), LockLine(1), MoveDist, p, type, ps)

        '找到一个离插入点最近的端点

        EnsurLabEndAxes(InsertPt, LockLine(0), LockLine(1), EndAxes)

        ' Label points run from the snapped insertion point to the chosen wall end, with the raw p
        ' as the reference for their offsets.
        GetRealLabByAngle(p, InsertPt, EndAxes)
    End Sub
    ''' <summary>
    ''' Length is the sum of the first three values from GetMapInfoSize and width the sum of the
    ''' last two. {100, 200, 900, 300, 300} gives length 1200 and width 600. The array must hold at
    ''' least five entries.
    ''' </summary>
    Private Sub GetKTBLenghWidth(ByVal type As Integer, ByRef lenght As Integer, ByRef Width As Integer)
        Dim output() As Integer = Nothing
        DBOperationClass.GetMapInfoSize(type, output)
        '顺序是，左悬空，左半徑，長度 右半徑，右懸空
        '寬度即 板的厚度即宽度
        lenght = output(1) + output(2) + output(0)
        Width = output(3) + output(4)

    End Sub
    ''' <summary>
    ''' Builds a closed five-point rectangle centred on linept1–linept2. ps(0) and ps(1) lie half
    ''' the board length each way from the midpoint, and ps(2) is ps(1) moved the board width toward
    ''' OutAngle. ps(3) is ps(2) moved the full length along the line, and ps(4) repeats ps(0). With
    ''' length 1200 and width 600, ps(0) and ps(1) sit 600 from the midpoint and ps(2) and ps(3) sit
    ''' 600 off the line. The segment's own length does not change the size.
    ''' </summary>
    Private Sub GetKTBps(ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal type As Integer, _
                            ByVal OutPt As PointDouble, ByRef ps() As PointDouble)
        Dim Allangle As Double
        Dim citi As PointDouble
        Dim OutAngle As Double
        Dim m As PointDouble
        Dim KTBwidth As Integer
        Dim KTBhigh As Integer = 0
        GetKTBLenghWidth(type, KTBhigh, KTBwidth)
        m.X = (linept1.X + linept2.X) / 2
        m.Y = (linept1.Y + linept2.Y) / 2
        citi = ComponentMath.NormalLineInterSect(OutPt, linept1, linept2)
        OutAngle = 0
        ' An OutPt on the line gives no side, so the width is laid at 90 degrees to the line;
        ' otherwise it follows the direction between OutPt and its foot on the line.
        If ComponentMath.IsSamePoint(citi, OutPt) Then
            OutAngle = ComponentMath.GetLineAngle(linept1, linept2) + 90
        Else
            OutAngle = ComponentMath.GetLineAngle(OutPt, citi)
        End If

        Allangle = ComponentMath.GetLineAngle(linept1, linept2)
        ReDim ps(4)
        ps(0) = ComponentMath.GetExtendPt(m, Allangle, KTBhigh / 2)
        ps(1) = ComponentMath.GetExtendPt(m, Allangle + 180, KTBhigh / 2)
        ps(2) = ComponentMath.GetExtendPt(ps(1), OutAngle, KTBwidth)
        ps(3) = ComponentMath.GetExtendPt(ps(2), Allangle, KTBhigh)
        ps(4) = ps(0)

    End Sub
    ''' <summary>
    ''' 已知中点
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="linept1"></param>
    ''' <param name="linept2"></param>
    ''' <param name="Movedist"></param>
    ''' <param name="outPt"></param>
    ''' <param name="type"></param>
    ''' <param name="ps"></param>
    ''' <remarks></remarks>
    Private Sub GetKTBps(ByVal pt As PointDouble, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal Movedist As Double, _
                            ByVal outPt As PointDouble, ByVal type As Integer, ByRef ps() As PointDouble)
        ' The wall line is moved by Movedist along the direction from outPt to its foot, giving
        ' the wall face. pt is projected onto that face, and a segment one board length long is
        ' laid from it along the face. The segment then goes to the other overload, so the board
        ' starts at the insertion point instead of being centred on the wall.
        Dim Allangle As Double
        Dim citi1 As PointDouble
        citi1 = ComponentMath.NormalLineInterSect(outPt, linept1, linept2)


        Allangle = ComponentMath.GetLineAngle(outPt, citi1)
        Dim extendpt1 As PointDouble '使得两个端点都向上偏移
        Dim extendpt2 As PointDouble
        extendpt1 = ComponentMath.GetExtendPt(linept1, Allangle, Movedist)
        extendpt2 = ComponentMath.GetExtendPt(linept2, Allangle, Movedist)

        Dim KTBwidth As Integer
        Dim KTBhigh As Integer = 0
        GetKTBLenghWidth(type, KTBhigh, KTBwidth)
        pt = ComponentMath.NormalLineInterSect(pt, extendpt1, extendpt2)
        '根据插入点决定端点
        If ComponentMath.IsSamePoint(MixPointToPoint(pt, extendpt1, extendpt2), extendpt1) Then
            '端點從1開始
            Allangle = ComponentMath.GetLineAngle(extendpt2, extendpt1)
            extendpt1 = pt
            extendpt2 = ComponentMath.GetExtendPt(pt, Allangle, KTBhigh)

        Else
            '端點從2開始
            Allangle = ComponentMath.GetLineAngle(extendpt1, extendpt2)
            extendpt1 = pt
            extendpt2 = ComponentMath.GetExtendPt(pt, Allangle, KTBhigh)
        End If
        ' outPt is still the raw reference, so the width falls on the same side as the offset
        ' applied above.
        GetKTBps(extendpt1, extendpt2, type, outPt, ps)
    End Sub
    Private Sub GetArcKTBPs(ByVal pt As PointDouble, ByVal Arc As ArcShape, _
                            ByVal Movedist As Integer, _
                            ByVal type As Integer, ByRef ps() As PointDouble)

    End Sub
    'p為輸入參考點
    Private Sub SetKTBArc(ByVal p As PointDouble, ByVal type As Integer, ByRef ps() As PointDouble)
        '确定拷贝点
        p = EnsurCritical(p, LockArc)

        ' p has been snapped onto LockArc. The wall thickness comes from LockFno and LockFid, so
        ' callers outside the click flow set these first, as ChangeNameCPT does through
        ' GetWallfnofid.
        Dim MoveDist As Integer = GetWallPlyByFid(LockFno, LockFid)
        MoveDist = CInt(MoveDist / 2)

        GetArcKTBPs(p, LockArc, MoveDist, type, ps)

        '找到一个离插入点最近的端点

        EnsurLabEndAxes(p, LockArc, EndAxes)

        ' Stores the arc label points that DrawArcLab later draws.
        GetRealArcLab(p, EndAxes, LockArc)
    End Sub
    '编辑空调板
    Public Sub EditKTB(ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer, ByVal ps() As PointDouble)
        ' Rewrites an existing board in place under its own fid. The outline layer gets edge
        ' ps(0)–ps(1), the next layer the four rectangle edges, and the label layer a label where
        ' GetLabLoction puts it for those edges. ps must be the closed five-point outline from
        ' GetKTBps.
        Dim status As Integer

        Dim KTBps(3) As PolyLineBlock
        KTBps(0) = LineObj(ps(0), ps(1))
        KTBps(1) = LineObj(ps(1), ps(2))
        KTBps(2) = LineObj(ps(2), ps(3))
        KTBps(3) = LineObj(ps(3), ps(4))

        '构造数据库属性
        status = LayParamClass.EditLayParam(CadObj, fno, fid)

        Dim LabPt As PointDouble

        Dim Gr As New GraphyRec
        Gr.fid = fid
        Gr.type = type
        Gr.status = status
        Gr.caption = DBOperationClass.GetNameByType(type)

        '对编辑该构件
        EditLine(fno, Gr, CadObj, ps(0), ps(1))
        EditUnion(fno + 1, Gr, CadObj, KTBps, Nothing)

        LabPt = GetLabLoction(KTBps, Nothing)
        EditFont(fno + 2, Gr, CadObj, LabPt, LabPt)
    End Sub
    '编辑空调板
    Public Sub ChangeNameKTB(ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer, ByVal ps() As PointDouble)
        ' Writes a replacement board under a fresh fid with the new type's pen code. The label
        ' keeps the pen code read from the old label at fno + 2, so the caller deletes the old fid
        ' only after this call.
        Dim status As Integer

        Dim KTBps(3) As PolyLineBlock
        KTBps(0) = LineObj(ps(0), ps(1))
        KTBps(1) = LineObj(ps(1), ps(2))
        KTBps(2) = LineObj(ps(2), ps(3))
        KTBps(3) = LineObj(ps(3), ps(4))

        '构造数据库属性
        status = LayParamClass.EditLayParam(CadObj, fno, fid)

        Dim LabPt As PointDouble
        Dim KTBgp As GraphicsBlock

        Dim Gr As New GraphyRec
        Dim fidzong As Integer
        fidzong = ProjFid.NextVal()
        Gr.fid = fidzong
        Gr.type = type
        Gr.caption = DBOperationClass.GetNameByType(type)
        Gr.status = status
        Dim move As Integer
        move = DBOperationClass.GetLayPenCode(type)
        '对编辑该构件
        AddLine(fno, Gr, ps(0), ps(1), move)
        AddUnion(fno + 1, Gr, CadObj, KTBps, Nothing, move, move)

        LabPt = GetLabLoction(KTBps, Nothing)

        KTBgp = CadObj.GetObjValue(fno + 2, fid)
        AddFont(fno + 2, Gr, CadObj, LabPt, LabPt, KTBgp.PenCode)

    End Sub
    ''' <summary>
    ''' Adds a new board with a fresh fid and status from ApendLayParam. The same GraphyRec goes to
    ''' all three real layers, so the outline (edge ps(0)–ps(1)), the body and the label stay linked
    ''' by fid.
    ''' </summary>
    Public Sub ApendKTB(ByVal type As Integer, ByVal ps() As PointDouble)
        Dim status As Integer

        Dim KTBps(3) As PolyLineBlock
        KTBps(0) = LineObj(ps(0), ps(1))
        KTBps(1) = LineObj(ps(1), ps(2))
        KTBps(2) = LineObj(ps(2), ps(3))
        KTBps(3) = LineObj(ps(3), ps(4))

        '构造数据库属性
        status = LayParamClass.ApendLayParam()

        Dim LabPt As PointDouble

        Dim Gr As New GraphyRec
        Dim fidzong As Integer
        fidzong = ProjFid.NextVal()
        Gr.fid = fidzong
        Gr.type = type
        Gr.caption = DBOperationClass.GetNameByType(type)
        Gr.status = status
        Dim move As Integer
        move = DBOperationClass.GetLayPenCode(type)
        '对编辑该构件
        AddLine(RealKTBCNO, Gr, ps(0), ps(1), move)
        AddUnion(RealKTBCNO1, Gr, CadObj, KTBps, Nothing, move, move)

        LabPt = GetLabLoction(KTBps, Nothing)

        AddFont(RealKTBFCNO, Gr, CadObj, LabPt, LabPt, move)

    End Sub
    ''' <summary>
    ''' Arc counterpart of ChangeNameKTB: same geometry as ApendArcKTB, with status taken from the
    ''' old object and the label pen code copied from the old label.
    ''' </summary>
    Public Sub ChangeArcKTB(ByVal fno As Integer, ByVal fid As Integer, ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal type As Integer, ByVal ps() As PointDouble)

        Dim originps As PointDouble
        originps = OriginPt
        Dim startangle As Double
        Dim AllAngle As Double = ComponentMath.GetTowLinesAngle(ps(0), ps(1), originps)
        '保证该圆弧为顺时针圆弧
        startangle = ComponentMath.GetLineAngle(ps(0), originps)
        '得到大圆弧
        Dim allArcArr(3) As CadLib.ArcBlock
        Dim lineps() As PolyLineBlock
        Dim radiuss1 As Double = 0
        radiuss1 = ComponentMath.CalcDistance(originps, ps(0))
        allArcArr(0) = ArcObj(originps, radiuss1, startangle, startangle + AllAngle)
        radiuss1 = ComponentMath.CalcDistance(originps, ps(2))
        allArcArr(1) = ArcObj(originps, radiuss1, startangle, startangle + AllAngle)
        radiuss1 = ComponentMath.CalcDistance(originps, ps(4))
        allArcArr(2) = ArcObj(originps, radiuss1, startangle, startangle + AllAngle)
        radiuss1 = ComponentMath.CalcDistance(originps, ps(6))
        allArcArr(3) = ArcObj(originps, radiuss1, startangle, startangle + AllAngle)
        ReDim lineps(1)
        lineps(0) = LineObj(ps(2), ps(6))
        lineps(1) = LineObj(ps(3), ps(7))

        Dim status As Integer
        Dim zhu1 As GraphicsBlock

        Dim move As Integer
        Dim fidzong As Integer
        fidzong = ProjFid.NextVal()
        '构造数据库属性
        status = LayParamClass.EditLayParam(CadObj, fno, fid)

        Dim Gr As New GraphyRec
        Gr.fid = fidzong
        Gr.type = type
        Gr.caption = DBOperationClass.GetNameByType(type)
        Gr.status = status

        move = DBOperationClass.GetLayPenCode(type)

        '对编辑该构件
        AddArc(fno, Gr, CadObj, originps, Radius, startangle, startangle + AllAngle, move)
        AddUnion(fno + 1, Gr, CadObj, lineps, allArcArr, move, 0)

        zhu1 = CadObj.GetObjValue(fno + 2, fid)
        AddArcFont(fno + 2, Gr, CadObj, originps, Radius, startangle, startangle + AllAngle, 0, zhu1.PenCode)

    End Sub
    ''' <summary>
    ''' Builds an arc board from at least eight points. The sweep is the angle between ps(0) and
    ''' ps(1) about the centre, starting at ps(0)'s angle. Four concentric arcs pass at the radii of
    ''' ps(0), ps(2), ps(4) and ps(6), and two lines join ps(2)–ps(6) and ps(3)–ps(7). The outline
    ''' layer gets an arc at Radius, the body layer the lines plus arcs, and the label layer an arc
    ''' label.
    ''' </summary>
    Public Sub ApendArcKTB(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal type As Integer, ByVal ps() As PointDouble)

        Dim originps As PointDouble
        originps = OriginPt
        Dim startangle As Double
        Dim AllAngle As Double = ComponentMath.GetTowLinesAngle(ps(0), ps(1), originps)
        '保证该圆弧为顺时针圆弧
        startangle = ComponentMath.GetLineAngle(ps(0), originps)
        '得到大圆弧
        Dim allArcArr(3) As CadLib.ArcBlock
        Dim lineps() As PolyLineBlock
        Dim radiuss1 As Double = 0
        radiuss1 = ComponentMath.CalcDistance(originps, ps(0))
        allArcArr(0) = ArcObj(originps, radiuss1, startangle, startangle + AllAngle)
        radiuss1 = ComponentMath.CalcDistance(originps, ps(2))
        allArcArr(1) = ArcObj(originps, radiuss1, startangle, startangle + AllAngle)
        radiuss1 = ComponentMath.CalcDistance(originps, ps(4))
        allArcArr(2) = ArcObj(originps, radiuss1, startangle, startangle + AllAngle)
        radiuss1 = ComponentMath.CalcDistance(originps, ps(6))
        allArcArr(3) = ArcObj(originps, radiuss1, startangle, startangle + AllAngle)
        ReDim lineps(1)
        lineps(0) = LineObj(ps(2), ps(6))
        lineps(1) = LineObj(ps(3), ps(7))

        Dim status As Integer

        Dim move As Integer
        Dim fidzong As Integer
        fidzong = ProjFid.NextVal()
        '构造数据库属性
        status = LayParamClass.ApendLayParam()

        Dim Gr As New GraphyRec
        Gr.fid = fidzong
        Gr.type = type
        Gr.caption = DBOperationClass.GetNameByType(type)
        Gr.status = status

        move = DBOperationClass.GetLayPenCode(type)

        '对编辑该构件
        AddArc(RealKTBCNO, Gr, CadObj, originps, Radius, startangle, startangle + AllAngle, move)
        AddUnion(RealKTBCNO1, Gr, CadObj, lineps, allArcArr, move, 0)
        AddArcFont(RealKTBFCNO, Gr, CadObj, originps, Radius, startangle, startangle + AllAngle, 0, move)

    End Sub
    'ps四个点确定该空调板临时的位置,不适用遮挡
    Private Sub DrawKTB(ByVal tempps As PointDouble())
        '所有点数变到电脑坐标
        Dim cps As Point() = Nothing
        ' Points arrive already in screen coordinates. The four lines trace ps(0) to ps(4), so at
        ' least five points are needed.
        ComponentMath.PsDblToPs(tempps, cps)

        CadObj.g.DrawLine(Pens.PaleGreen, cps(0), cps(1))
        CadObj.g.DrawLine(Pens.PaleGreen, cps(1), cps(2))
        CadObj.g.DrawLine(Pens.PaleGreen, cps(2), cps(3))
        CadObj.g.DrawLine(Pens.PaleGreen, cps(3), cps(4))
    End Sub
    Private Sub DrawArcCD(ByVal ps As PointDouble())
        Dim radiuss As Double
        Dim originps As PointDouble
        Dim start As Double
        Dim angle As Double
        Dim AllAngle As Double
        ' Angles are taken in real coordinates before the points are converted. The drawing start
        ' is the far end of the sweep, mirrored with 360 minus like the ArcBlock angles elsewhere.
        AllAngle = ComponentMath.GetTowLinesAngle(ps(0), ps(1), LockArc.OriginPt)
        angle = ComponentMath.GetLineAngle(ps(0), LockArc.OriginPt)

        start = angle + AllAngle
        angle = 360 - start


        Dim i As Integer
        For i = 0 To ps.Length - 1
            ps(i) = CadObj.RealToSrc(ps(i))
        Next
        originps = New PointDouble
        radiuss = 0
        originps = CadObj.RealToSrc(LockArc.OriginPt)
        ' Radii are measured after conversion, so they are in screen units. DrawArc receives the
        ' circle's bounding square: the centre minus the radius, with sides of twice the radius.
        radiuss = ComponentMath.CalcDistance(originps, ps(0))
        CadObj.g.DrawArc(Pens.PaleGreen, CSng(originps.X - radiuss), CSng(originps.Y - radiuss), CSng(2 * radiuss), CSng(2 * radiuss), CSng(angle), CSng(AllAngle))

        radiuss = ComponentMath.CalcDistance(originps, ps(2))
        CadObj.g.DrawArc(Pens.PaleGreen, CSng(originps.X - radiuss), CSng(originps.Y - radiuss), CSng(2 * radiuss), CSng(2 * radiuss), CSng(angle), CSng(AllAngle))

        radiuss = ComponentMath.CalcDistance(originps, ps(4))
        CadObj.g.DrawArc(Pens.PaleGreen, CSng(originps.X - radiuss), CSng(originps.Y - radiuss), CSng(2 * radiuss), CSng(2 * radiuss), CSng(angle), CSng(AllAngle))

        radiuss = ComponentMath.CalcDistance(originps, ps(6))
        CadObj.g.DrawArc(Pens.PaleGreen, CSng(originps.X - radiuss), CSng(originps.Y - radiuss), CSng(2 * radiuss), CSng(2 * radiuss), CSng(angle), CSng(AllAngle))

        CadObj.g.DrawLine(Pens.PaleGreen, ComponentMath.PointDblToPoint(ps(2)), ComponentMath.PointDblToPoint(ps(6)))
        CadObj.g.DrawLine(Pens.PaleGreen, ComponentMath.PointDblToPoint(ps(3)), ComponentMath.PointDblToPoint(ps(7)))
    End Sub
    ''' <summary>
    ''' Picks one of the line's two directions by comparing them with the angle from lineOut to the
    ''' line's midpoint, which is rounded to whole units. With directions 0 and 180, a cgAngle of
    ''' 270 exceeds both, so the larger, 180, is returned; a cgAngle of 90 returns 0 because 0 &lt;
    ''' 90.
    ''' </summary>
    Public Function EnsurEddyAngle(ByVal linePt1 As PointDouble, ByVal linePt2 As PointDouble, ByVal lineOut As PointDouble) As Double
        Dim LineAngle As Double
        Dim LineAngle1 As Double
        LineAngle = ComponentMath.GetLineAngle(linePt1, linePt2)
        LineAngle1 = ComponentMath.GetLineAngle(linePt2, linePt1)
        '现在确定插值角
        Dim interval As New PointDouble(CInt((linePt1.X + linePt2.X) / 2), CInt((linePt1.Y + linePt2.Y) / 2))

        Dim cgAngle As Double


        cgAngle = ComponentMath.GetLineAngle(lineOut, interval)

        If cgAngle > LineAngle And cgAngle > LineAngle1 Then
            '如果角度大于两个，则说明两个都不是要求的角度
            If LineAngle > LineAngle1 Then
                Return LineAngle
            Else
                Return LineAngle1
            End If
        End If
        If LineAngle < cgAngle Then
            Return LineAngle
        Else
            Return LineAngle1
        End If

    End Function
    ''' <summary>
    ''' 确认标签的端点
    ''' </summary>
    ''' <param name="InputPt"></param>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <param name="EndAxes"></param>
    ''' <remarks></remarks>
    Public Sub EnsurLabEndAxes(ByVal InputPt As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByRef EndAxes As PointDouble)
        ' Picks the segment end on the same side of the midpoint as InputPt, comparing Y for a
        ' vertical segment and X otherwise. With ends (0,0) and (1000,0) and InputPt.X 300, 300 ≤
        ' 500, so (0,0) is chosen. A point exactly at the midpoint goes with the lower end.
        If pt1.X = pt2.X Then
            If InputPt.Y <= (pt1.Y + pt2.Y) / 2 Then
                If pt1.Y < pt2.Y Then
                    EndAxes = pt1
                Else
                    EndAxes = pt2
                End If
            Else
                If pt1.Y > pt2.Y Then
                    EndAxes = pt1
                Else
                    EndAxes = pt2

                End If
            End If
        Else
            '与x轴平行的直线
            If InputPt.X <= (pt1.X + pt2.X) / 2 Then
                If pt1.X < pt2.X Then
                    EndAxes = pt1
                Else
                    EndAxes = pt2
                End If
            Else
                If pt1.X > pt2.X Then
                    EndAxes = pt1
                Else
                    EndAxes = pt2

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Measures InputPt's angle from the first arc endpoint. Past half the sweep the second
    ''' endpoint is chosen, otherwise the first: with a sweep of 90, an input at 50 picks the
    ''' second.
    ''' </summary>
    Public Sub EnsurLabEndAxes(ByVal InputPt As PointDouble, ByVal arc As ArcShape, ByRef EndAxes As PointDouble)
        Dim allangle As Double
        Dim inputAngle As Double
        Dim intarr(1) As PointDouble
        ComponentMath.GetArcTowPs(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, intarr)
        inputAngle = ComponentMath.GetTowLinesAngle(intarr(0), InputPt, arc.OriginPt)
        allangle = ComponentMath.GetTowLinesAngle(intarr(0), intarr(1), arc.OriginPt)
        If inputAngle > allangle / 2 Then
            EndAxes = intarr(1)
        Else
            EndAxes = intarr(0)
        End If

    End Sub
    ''' <summary>
    ''' 返回一个离input点最近的点
    ''' </summary>
    ''' <param name="Input"></param>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MixPointToPoint(ByVal Input As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As PointDouble
        ' With equal distances, pt2 is returned.
        If ComponentMath.CalcDistance(Input, pt1) < ComponentMath.CalcDistance(Input, pt2) Then
            Return pt1
        Else
            Return pt2
        End If

    End Function
    ''' <summary>
    ''' 确定临界点
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="linept1"></param>
    ''' <param name="linept2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function EnsurCritical(ByVal pt As PointDouble, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble) As PointDouble
        ' Projects pt onto the infinite line. If the foot's distances to the two ends add up to
        ' more than 0.1 beyond the segment length, the foot is outside the segment and the nearer
        ' end is returned. For segment (0,0)–(1000,0) and pt (1200,300), the foot is (1200,0) with
        ' distances 1200 and 200; their sum, 1400, exceeds 1000, so (1000,0) is returned.
        pt = MathClass.NormalLineInterSect(pt.X, pt.Y, linept1.X, linept1.Y, linept2.X, linept2.Y)
        Dim dist1 As Double = ComponentMath.CalcDistance(pt, linept1)
        Dim dist2 As Double = ComponentMath.CalcDistance(pt, linept2)
        '如果正交的的店不在两个端点里

        If Math.Abs(dist1 + dist2 - ComponentMath.CalcDistance(linept1, linept2)) > 0.1 Then
            If dist1 > dist2 Then
                Return linept2
            Else
                Return linept1
            End If

        Else
            ' Inside the segment the point is projected again with ComponentMath's routine and
            ' returned.
            Dim gg As PointDouble = ComponentMath.NormalLineInterSect(pt, linept1, linept2)
            Return gg

        End If

    End Function

    ''' <summary>
    ''' Snaps pt onto the arc. The line through pt and the centre gives two circle points,
    ''' interef(0) and interef(1), and each counts only if its angle from the first endpoint is
    ''' inside EndAngle − StartAngle. With both inside, the one nearer pt by rounded distance wins,
    ''' ties to interef(0). With neither inside, an endpoint is returned depending on whether pt's
    ''' angle from the centre exceeds EndAngle.
    ''' </summary>
    Private Function EnsurCritical(ByVal pt As PointDouble, ByVal Arc As ArcShape) As PointDouble

        Dim allarc As Double
        Dim interef() As PointDouble '與圓弧交點組
        Dim interform As New PointDouble '與圓弧交點
        '從插入點做垂線至圓弧
        interef = Nothing
        ComponentMath.GetArcLineIntersectPt(pt, Arc.OriginPt, Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, interef)
        '從端點做垂線至與圓弧交點比較
        Dim arcendpoint(1) As PointDouble '端點組
        ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, arcendpoint)
        Dim arc1Pt As Double '計算端點與圓弧交點夾角
        Dim arc2Pt As Double
        arc1Pt = ComponentMath.GetTowLinesAngle(arcendpoint(0), interef(0), Arc.OriginPt)
        arc2Pt = ComponentMath.GetTowLinesAngle(arcendpoint(0), interef(1), Arc.OriginPt)
        allarc = Arc.EndAngle - Arc.StartAngle
        If arc1Pt < allarc And arc2Pt < allarc Then
            '如果这个夹角在圆弧内，则选择这个角度
            Dim son As Integer
            Dim mo As Integer
            son = CInt(ComponentMath.CalcDistance(interef(0), pt))
            mo = CInt(ComponentMath.CalcDistance(interef(1), pt))
            If son > mo Then
                Return interef(1)
            Else
                Return interef(0)
            End If
        ElseIf arc1Pt < allarc Then
            Return interef(0)
        ElseIf arc2Pt < allarc Then
            Return interef(1)
        Else
            Dim ang As Double
            ang = MathClass.GetLineAngle(pt, Arc.OriginPt)
            If ang > Arc.EndAngle Then
                Return arcendpoint(1)
            Else
                Return arcendpoint(0)
            End If
        End If

    End Function
    ''' <summary>
    ''' 根据角度计算标签
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="EndAxes"></param>
    ''' <remarks></remarks>
    Public Sub GetRealLabByAngle(ByVal LineOutPt As PointDouble, ByVal pt As PointDouble, ByVal EndAxes As PointDouble)

        ' Three copies of each end are made. The two GetLinePoint calls then place the 2–5 pair at
        ' 300 and the 1–4 pair at 450 with LineOutPt as reference, while 0 and 3 stay on the wall.
        LabPs(0) = pt
        LabPs(1) = pt
        LabPs(2) = pt
        LabPs(3) = EndAxes
        LabPs(4) = EndAxes
        LabPs(5) = EndAxes

        '300 代表实际距离为300mm
        ComponentMath.GetLinePoint(LabPs(2), LabPs(5), 300, LineOutPt)
        '450 代表实际距离为450mm
        ComponentMath.GetLinePoint(LabPs(1), LabPs(4), 450, LineOutPt)
    End Sub
    ''' <summary>
    ''' Places points on rays from the centre through EndAxes and pt: 1 and 2 at a distance argument
    ''' of 500, 3 and 4 at 300. DrawArcLab draws leaders to 1 and 2 and the angle arc through 3 and
    ''' 4.
    ''' </summary>
    Public Sub GetRealArcLab(ByVal pt As PointDouble, ByVal EndAxes As PointDouble, ByVal arc As ArcShape)
        ArcLabPs(0) = arc.OriginPt
        '以角度计算
        Dim angle As Double
        angle = ComponentMath.GetLineAngle(EndAxes, arc.OriginPt)
        Dim location As Integer
        location = 1
        If location = 1 Then
            ArcLabPs(1) = ComponentMath.GetExtendPt(EndAxes, angle, 500)
            ArcLabPs(3) = ComponentMath.GetExtendPt(EndAxes, angle, 300)
            angle = ComponentMath.GetLineAngle(pt, arc.OriginPt)
            ArcLabPs(2) = ComponentMath.GetExtendPt(pt, angle, 500)
            ArcLabPs(4) = ComponentMath.GetExtendPt(pt, angle, 300)
        Else
            ArcLabPs(1) = ComponentMath.GetExtendPt(EndAxes, angle, -300)
            ArcLabPs(3) = ComponentMath.GetExtendPt(EndAxes, angle, -500)
            angle = ComponentMath.GetLineAngle(pt, arc.OriginPt)
            ArcLabPs(2) = ComponentMath.GetExtendPt(pt, angle, -300)
            ArcLabPs(4) = ComponentMath.GetExtendPt(pt, angle, -500)
        End If


    End Sub
    Public Sub DrawLab()
        ' length is taken before LabPs is converted, so it is in real units. The conversion
        ' overwrites LabPs, so each call needs fresh points from GetRealLabByAngle.
        length = CInt(ComponentMath.CalcDistance(LabPs(2), LabPs(5)))

        Dim i As Integer
        For i = 0 To LabPs.Length - 1
            LabPs(i) = CadObj.RealToSrc(LabPs(i))
        Next
        CadObj.g.DrawLine(Pens.White, ComponentMath.PointDblToPoint(LabPs(0)), ComponentMath.PointDblToPoint(LabPs(1)))
        CadObj.g.DrawLine(Pens.White, ComponentMath.PointDblToPoint(LabPs(3)), ComponentMath.PointDblToPoint(LabPs(4)))

        CadObj.g.DrawLine(Pens.White, ComponentMath.PointDblToPoint(LabPs(2)), ComponentMath.PointDblToPoint(LabPs(5)))

        Dim lfont As New Font("arial", 15)
        Dim p As PointDouble
        ' The text goes at the midpoint of the measured line.
        p.X = CInt((LabPs(2).X + LabPs(5).X) / 2)
        p.Y = CInt((LabPs(2).Y + LabPs(5).Y) / 2)

        CadObj.g.DrawString(CStr(length), lfont, Brushes.White, ComponentMath.PointDblToPoint(p))
        lfont.Dispose()
    End Sub
    Public Sub DrawArcLab()
        Dim i As Integer
        ' ArcLabPs is converted in place, so DrawArcLab needs fresh points from GetRealArcLab each
        ' time.
        For i = 0 To ArcLabPs.Length - 1
            ArcLabPs(i) = CadObj.RealToSrc(ArcLabPs(i))
        Next
        CadObj.g.DrawLine(Pens.Red, ComponentMath.PointDblToPoint(ArcLabPs(0)), ComponentMath.PointDblToPoint(ArcLabPs(1)))

        CadObj.g.DrawLine(Pens.Red, ComponentMath.PointDblToPoint(ArcLabPs(0)), ComponentMath.PointDblToPoint(ArcLabPs(2)))

        Dim arc As ArcShape
        ' The angle arc is rebuilt from the centre and points 3 and 4, and its degree span is
        ' written at its middle.
        GetArcInfoByPt(ArcLabPs(0), ArcLabPs(3), ArcLabPs(4), arc)
        If arc.EndAngle - arc.StartAngle < 180 Then
        End If

        CadObj.g.DrawArc(Pens.Red, CSng(arc.OriginPt.X - arc.Radius), CSng(arc.OriginPt.Y - arc.Radius), CSng(2 * arc.Radius), CSng(2 * arc.Radius), CSng(arc.StartAngle), CSng(arc.EndAngle - arc.StartAngle))

        Dim lfont As New Font("arial", 10)
        Dim p As PointDouble
        ' The mid angle in degrees is converted to radians to find the text position on the arc.
        p.X = CInt(arc.OriginPt.X + Math.Cos((arc.StartAngle + arc.EndAngle) / 2 / 180 * Math.PI) * arc.Radius)
        p.Y = CInt(arc.OriginPt.Y + Math.Sin((arc.StartAngle + arc.EndAngle) / 2 / 180 * Math.PI) * arc.Radius)

        CadObj.g.DrawString(CStr(arc.EndAngle - arc.StartAngle), lfont, Brushes.Blue, ComponentMath.PointDblToPoint(p))
        lfont.Dispose()
    End Sub
    ''' <summary>
    ''' Radius is the distance to StartPt. When the sweep from StartPt to EndPt exceeds 180, the arc
    ''' starts at EndPt and spans the remainder, so sweeps up to 360 give a span of at most 180; a
    ''' sweep of 270 starts at EndPt's angle with span 90.
    ''' </summary>
    Public Sub GetArcInfoByPt(ByVal Orig As PointDouble, ByVal StartPt As PointDouble, ByVal EndPt As PointDouble, ByRef Arc As ArcShape)
        Arc.OriginPt = Orig
        Arc.Radius = ComponentMath.CalcDistance(Orig, StartPt)
        Dim allangle As Double = ComponentMath.GetTowLinesAngle(StartPt, EndPt, Orig)
        If allangle > 180 Then
            Arc.StartAngle = ComponentMath.GetLineAngle(EndPt, Orig)
            Arc.EndAngle = Arc.StartAngle + 360 - allangle
        Else
            Arc.StartAngle = ComponentMath.GetLineAngle(StartPt, Orig)
            Arc.EndAngle = Arc.StartAngle + allangle
        End If
    End Sub
    ''' <summary>
    ''' Closes the SetAngle form opened by Init, clears the preview and state, and repaints.
    ''' </summary>
    Public Overrides Sub Leave()
        SetAngle.Close()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    '设置初始状态
    Private Sub SetInitState()
        ' Returns to step 0 with no locked wall. The selection tool is limited to the four wall
        ' layers, so the next pick can only hit wall objects.
        LockLine = Nothing
        LockArc = Nothing
        SetpCount = 0
        ReDim CNOArry(3)
        CNOArry(0) = GetRealCNO(WallClass.QCNO)
        CNOArry(1) = GetRealCNO(WallClass.QCNO1)
        CNOArry(2) = GetRealCNO(WallClass.QCNO2)
        CNOArry(3) = GetRealCNO(WallClass.QFCNO)
        CadObj.SetTool(ToolInfo.SELECT, CNOArry, True)
        CadObj.SetTipInfo(TipType.Ts_Select, "请选择墙线", "")
        CadObj.SetStatusTip("请选择墙线")
        CadObj.SetCursor(CursorType.Pick)
        CadObj.ResetTracePS()
    End Sub

    ''' <summary>
    ''' Searches the two layers after linefno (from Swalefno), +1 first, inside the board's bounding
    ''' box, for an object overlapping the board object. The first match sets refno to linefno and
    ''' refid to its fid. With no match both are left as they were, which is why ChangeNameCPT sets
    ''' LockFid to 0 before calling.
    ''' </summary>
    Private Sub GetWallfnofid(ByVal fno As Integer, ByVal fid As Integer, ByRef refno As Integer, ByRef refid As Integer)
        Dim wallobj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        Dim wallMBR As New MBRVar
        LayerObjectClass.GetMbrValue(wallobj, wallMBR)
        Dim zhu As GraphicsBlock

        Dim linefno As Integer = LayerObjectClass.Swalefno(fno, WallClass.QCNO)

        Dim fidarr() As Integer = Nothing
        CadObj.GetLayerObj(linefno + 1, wallMBR.XMin, wallMBR.YMin, wallMBR.XMax, wallMBR.YMax, fidarr, True)
        Dim i As Integer
        If Not fidarr Is Nothing Then
            For i = 0 To fidarr.Length - 1
                zhu = CadObj.GetObjValue(linefno + 1, fidarr(i))
                If OverlayClass.IsOverLineGraphy(zhu, wallobj) Then
                    refno = linefno
                    refid = fidarr(i)
                    Return

                End If
            Next
        End If
        Dim fidarr2() As Integer = Nothing
        CadObj.GetLayerObj(linefno + 2, wallMBR.XMin, wallMBR.YMin, wallMBR.XMax, wallMBR.YMax, fidarr2, True)
        Dim j As Integer
        If Not fidarr2 Is Nothing Then
            For j = 0 To fidarr2.Length - 1
                zhu = CadObj.GetObjValue(linefno + 2, fidarr2(j))

                If OverlayClass.IsOverLineGraphy(zhu, wallobj) Then
                    refno = linefno
                    refid = fidarr2(j)
                    Return

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Re-types each listed board. The body's bounding-box centre is the outside reference, the
    ''' host wall is looked up, a replacement is written under a new fid, and the old fid is deleted
    ''' from all three layers. Boards lacking a body, an outline or a matching wall are skipped.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
        Dim i As Integer
        Dim fid As Integer
        For i = 0 To fids.Length - 1
            fid = fids(i)

            Dim zhu As GraphicsBlock = CadObj.GetObjValue(RealKTBCNO1, fid)
            If zhu Is Nothing Then Continue For
            Dim KTBfidP As PointDouble
            KTBfidP = ComponentMath.GetOriginPtByMbr(zhu.DblMbr)
            Dim KTBgp As GraphicsBlock
            '第一步查找该空调壁架属于那根墙
            KTBgp = CadObj.GetObjValue(RealKTBCNO, fid)

            If KTBgp Is Nothing Then Continue For
            LockFid = 0

            ' GetWallfnofid overwrites LockFno and LockFid, the shared state SetKTBArc reads for
            ' the wall thickness.
            GetWallfnofid(RealKTBCNO, fid, LockFno, LockFid)

            If LockFid <> 0 Then
                Dim p1 As PointDouble
                Dim p2 As PointDouble

                If TypeOf (KTBgp) Is PolyLineBlock Then
                    KTBgp.GetBegEndPoint(p1, p2)
                    Dim ps() As PointDouble = Nothing

                    ' The outline's end points are the board's wall edge, so the first GetKTBps
                    ' overload rebuilds a centred rectangle on them at the new type's size.
                    GetKTBps(p1, p2, type, KTBfidP, ps)

                    If ps Is Nothing Then Return

                    ChangeNameKTB(RealKTBCNO, fid, type, ps)

                Else

                    ' For an arc, LockArc is rebuilt from the board's own outline arc with the
                    ' same mirroring as LeftClick.
                    LockArc.OriginPt = ComponentMath.GetOriginPtByMbr(KTBgp.DblMbr)
                    LockArc.Radius = ComponentMath.GetRadiusByMbr(KTBgp.DblMbr)
                    LockArc.StartAngle = 360 - CType(KTBgp, ArcBlock).EndAng
                    LockArc.EndAngle = 360 - CType(KTBgp, ArcBlock).StartAng
                    Dim pses() As PointDouble = Nothing
                    SetKTBArc(KTBfidP, type, pses)
                    If pses Is Nothing Then Continue For
                    If pses.Length < 8 Then Continue For
                    ChangeArcKTB(RealKTBCNO, fid, LockArc.OriginPt, LockArc.Radius, type, pses)

                End If
                ' Runs after the replacement is written, because ChangeNameKTB and ChangeArcKTB
                ' read the old label's pen code.
                Delete(RealKTBCNO, fids(i))
            End If


        Next
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Rebuilds the boards of every type GetTypebyPubId returns for pubid, taking the layer from
    ''' GetRealCNO with the matching index. Straight boards are recomputed and rewritten in place
    ''' under their fid. Arc boards are recomputed through SetKTBArc and written by ApendArcKTB.
    ''' </summary>
    Public Overrides Sub ReDraw(theCadobj As CadLib.CadCore, pubid As Integer, graphytype As Integer)
        CadObj = theCadobj
        Dim index() As Integer = Nothing
        Dim i As Integer

        Dim types() As Integer = Nothing

        DBOperationClass.GetTypebyPubId(pubid, index, types)
        If types Is Nothing Then Return


        Dim fids() As Integer = Nothing
        Dim RefFids() As Integer = Nothing
        Dim kno As Integer
        Dim zhu As GraphicsBlock
        Dim KTBobj As GraphicsBlock
        Dim Ktbfidp As PointDouble

        For i = 0 To types.Length - 1
            kno = GetRealCNO(index(i), KTBCNO)
            GetFidsByType(kno, CadObj, types(i), fids)

            If fids Is Nothing OrElse fids.Length = 0 Then Continue For

            Dim j As Integer
            For j = 0 To fids.Length - 1

                ' RefFids grows by one entry per board, collecting every fid visited.
                If RefFids Is Nothing Then
                    ReDim RefFids(0)
                Else

                    ReDim Preserve RefFids(RefFids.Length)
                End If
                RefFids(RefFids.Length - 1) = fids(j)

                zhu = CadObj.GetObjValue(kno, fids(j))
                KTBobj = CadObj.GetObjValue(kno + 1, fids(j))
                ' The body's bounding-box centre is the outside reference, as in ChangeNameCPT.
                Ktbfidp = ComponentMath.GetOriginPtByMbr(KTBobj.DblMbr)
                If TypeOf (zhu) Is PolyLineBlock Then
                    Dim p1 As PointDouble
                    Dim p2 As PointDouble
                    zhu.GetBegEndPoint(p1, p2)
                    Dim ps() As PointDouble = Nothing
                    GetKTBps(p1, p2, types(i), Ktbfidp, ps)

                    If ps Is Nothing Then Return
                    EditKTB(kno, fids(j), types(i), ps)

                Else

                    LockArc.OriginPt = ComponentMath.GetOriginPtByMbr(zhu.DblMbr)
                    LockArc.Radius = ComponentMath.GetRadiusByMbr(zhu.DblMbr)
                    LockArc.StartAngle = 360 - CType(zhu, ArcBlock).EndAng
                    LockArc.EndAngle = 360 - CType(zhu, ArcBlock).StartAng
                    Dim pses() As PointDouble = Nothing
                    SetKTBArc(Ktbfidp, types(i), pses)
                    If pses Is Nothing Then Continue For
                    If pses.Length < 8 Then Continue For
                    ApendArcKTB(LockArc.OriginPt, LockArc.Radius, types(i), pses)

                End If


            Next
        Next

        CadObj.ResetTracePS()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Copies boards from paper yPaperId to paper mPaperId. The target's three layers are cleared
    ''' for the component's pen code and re-initialised, and CopyCom supplies fids with matching
    ''' types.
    ''' </summary>
    Public Overrides Sub CopyObj(CadObj As CadLib.CadCore, yPaperId As Integer, mPaperId As Integer, comptype As String)
        Dim mnos(2) As Integer
        mnos(0) = CadObj.GetRealFno(mPaperId, KTBCNO)
        mnos(1) = CadObj.GetRealFno(mPaperId, KTBCNO1)
        mnos(2) = CadObj.GetRealFno(mPaperId, KTBFCNO)
        Dim pencode As Integer = DBOperationClass.GetLayPenCode(comptype)
        LayerObjectClass.ClearLayer(mnos, pencode, CadObj)

        InitLayer("空调板", mPaperId)

        Dim fids() As Integer = Nothing
        Dim types() As Integer = Nothing

        CopyCom(yPaperId, mPaperId, comptype, fids, types)

        Dim yCnos As Integer = 0
        Dim mCnos As Integer = 0
        yCnos = CadObj.GetRealFno(yPaperId, KTBCNO)
        mCnos = CadObj.GetRealFno(mPaperId, KTBCNO)
        If fids Is Nothing Then Return

        Dim i As Integer
        For i = 0 To fids.Length - 1
            Dim rfids() As Integer = Nothing

            ' Source outline objects whose field 2 equals the CopyCom fid belong to that entry;
            ' each is copied with its body and label under one fresh fid.
            CadObj.GetFidsByField(yCnos, rfids, 2, fids(i))

            If rfids Is Nothing OrElse rfids.Length = 0 Then Continue For

            Dim type As Integer = types(i)
            Dim gr As New GraphyRec
            gr.type = type

            Dim j As Integer
            For j = 0 To rfids.Length - 1
                Dim kelfid As Integer = rfids(j)
                Dim fid As Integer
                fid = ProjFid.NextVal()

                Dim mygr As New GraphyRec

                ' The caption comes from the source body record on yCnos + 1, and the status from
                ' EditLayParam on the source outline.
                CadObj.GetRecByfid(yCnos + 1, kelfid, mygr)

                Dim st As Integer

                st = LayParamClass.EditLayParam(CadObj, yCnos, kelfid, 0, 0)

                gr.status = st
                ' gr is shared by the inner loop; every field is reassigned on each pass except
                ' type, which is the same for the whole fid group.
                gr.fid = fid
                gr.caption = mygr.caption

                Dim obj As GraphicsBlock
                obj = CadObj.GetObjValue(yCnos, kelfid)

                CadObj.AppendObject(mCnos, obj, gr)

                obj = CadObj.GetObjValue(yCnos + 1, kelfid)

                CadObj.AppendObject(mCnos + 1, obj, gr)

                obj = CadObj.GetObjValue(yCnos + 2, kelfid)

                CadObj.AppendObject(mCnos + 2, obj, gr)

            Next
        Next
    End Sub
End Class
