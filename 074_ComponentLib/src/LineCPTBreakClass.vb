' Implements an interactive tool that splits a selected beam-like component at picked points and
' rebuilds each piece as a separate component. The first left click picks the component.
' SetCptSelect then highlights all its sibling layers and stores the primary layer and fid in
' selectfno and Selectfid. Later left clicks add points to breakPs and draw temporary markers
' through DrawBreakBJ, and a right click hands everything to EditCptFun. EditCptFun chooses a
' width by component class and calls BreakGirder (four layers) or BreakGirder1 (three layers);
' both cut the line or arc with BreakObjs, add one component per piece and then delete the
' original. StepCount carries the state between clicks, and SetInitState returns the tool to its
' first phase after each commit.
Imports CadLib

''' <summary>
''' 打断构件类
''' </summary>
Public Class LineCPTBreakClass
    Inherits BaseComponet
    ''' <summary>
    ''' Click phase: 0 while waiting for a component to be picked, 1 once one is selected and
    ''' further left clicks add break points; SetInitState puts it back to 0.
    ''' </summary>
    Private StepCount As Integer = 0
    ''' <summary>
    ''' Raw click positions in real coordinates, one per accepted left click in phase 1, kept in
    ''' click order; they are not projected here, because BreakObjs projects them onto the component
    ''' when the break is committed. Nothing means no point has been picked yet.
    ''' </summary>
    Private breakPs() As PointDouble = Nothing
    ''' <summary>
    ''' Layer number of the primary layer of the selected component, as derived by SetCptSelect; the
    ''' break routines reach the sibling layers as offsets from it (fno + 1 up to fno + 3).
    ''' </summary>
    Private selectfno As Integer = 0
    ''' <summary>
    ''' Fid of the selected component, shared by all of its sibling layers.
    ''' </summary>
    Private Selectfid As Integer = 0
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Creates the temporary layer that holds the break markers, then enters the first phase.
    ''' </summary>
    Public Overrides Sub Init()
        InitLayer("临时图层")
        SetInitState()
    End Sub
    ''' <summary>
    ''' Resets the tool to its first phase: builds the list of layers the pick tool may select from,
    ''' clears the click state and any temporary markers, and prompts for a component.
    ''' </summary>
    Private Sub SetInitState()
        ' GetPaperId is called with 2 for the beam layer group and with 3 for every other group,
        ' both keyed by this value taken from the current paper.
        Dim jzdbjbh As Integer = Func.PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim paperid As Integer
        Dim cnolist() As Integer
        paperid = Func.PaperClass.GetPaperId(2, jzdbjbh)
        ' Fixed size of 28 slots; only the slots assigned below carry layer numbers, and the rest
        ' keep the Integer default.
        ReDim cnolist(27)
        cnolist(0) = GetRealCNO(paperid, GirderClass.LCNO)
        cnolist(1) = GetRealCNO(paperid, GirderClass.LCNO1)
        cnolist(2) = GetRealCNO(paperid, GirderClass.LFCNO)
        cnolist(3) = GetRealCNO(paperid, GirderClass.MSCNO)
        paperid = Func.PaperClass.GetPaperId(3, jzdbjbh)
        cnolist(8) = GetRealCNO(paperid, DrawJCLClass.JCLCNO)
        cnolist(9) = GetRealCNO(paperid, DrawJCLClass.JCLCNO1)
        cnolist(10) = GetRealCNO(paperid, DrawJCLClass.JCLFCNO)
        cnolist(11) = GetRealCNO(paperid, DrawJCLClass.JCLMSCNO)
        cnolist(16) = GetRealCNO(paperid, LBQHJDClass.HJDCNO)
        cnolist(17) = GetRealCNO(paperid, LBQHJDClass.HJDCNO1)
        cnolist(18) = GetRealCNO(paperid, LBQHJDClass.HJDFCNO)
        cnolist(19) = GetRealCNO(paperid, QFGGirderClass.QFGLCNO)
        cnolist(20) = GetRealCNO(paperid, QFGGirderClass.QFGLCNO1)
        cnolist(21) = GetRealCNO(paperid, QFGGirderClass.QFGLFCNO)
        cnolist(22) = GetRealCNO(paperid, dbhjdClass.HJDCNO)
        cnolist(23) = GetRealCNO(paperid, dbhjdClass.HJDCNO1)
        cnolist(24) = GetRealCNO(paperid, dbhjdClass.HJDFCNO)
        cnolist(25) = GetRealCNO(paperid, YXClass.YXCNO)
        cnolist(26) = GetRealCNO(paperid, YXClass.YXCNO1)
        cnolist(27) = GetRealCNO(paperid, YXClass.YXFCNO)
        ' Clearing the phase and the points here means a committed or abandoned break never
        ' carries points into the next one.
        StepCount = 0
        breakPs = Nothing
        ' Limits picking to the layers in cnolist, so the first left click can only hit one of
        ' these component groups.
        CadObj.SetTool(ToolInfo.Toollimite, cnolist, True)
        CadObj.SetTipInfo(TipType.PltOnly, "请选择构件", "")
        CadObj.SetStatusTip("请选择构件")
        CadObj.SetCursor(CursorType.Select)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        ' Removes the markers that DrawBreakBJ drew during the previous round.
        DeleteTempDrawing()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Leaving the tool discards any half-finished selection through the base class.
    ''' </summary>
    Public Overrides Sub Leave()
        ClearState()
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub

    ''' <summary>
    ''' In phase 1 a right click commits the break with every point collected so far and then
    ''' restarts; in phase 0 it behaves like a key press, which resets the state.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If StepCount = 1 Then
            ' Opens an undo step before EditCptFun, which opens another one itself before editing.
            CadObj.NewStep()
            '进行构件的打断.
            EditCptFun(selectfno, Selectfid, breakPs)
            ' EditCptFun has already repainted and returned to phase 0; these calls leave the tool
            ' in that same state.
            CadObj.Repaint(1)
            SetInitState()
        Else
            KeyPress(0)
        End If
    End Sub

    ''' <summary>
    ''' Phase 0 turns the current selection into the component to break; phase 1 records one break
    ''' point per click and shows a marker for it.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Dim tempps As PointDouble = Nothing
        If StepCount = 0 Then
            ' Only the first selected item is used; if nothing is selected the tool stays in phase
            ' 0 and the next click tries again.
            CadObj.GetSelectedObj()
            If Not CadObj.SelectFid Is Nothing Then
                Dim selection() As Integer = {CadObj.SelectFno(0)}
                Dim selection2() As Integer = {CadObj.SelectFid(0)}
                ' SetCptSelect highlights every sibling layer of the pick and stores the primary
                ' layer number and fid that the later steps read.
                SetCptSelect(selection, selection2)
                CadObj.SetTipInfo(TipType.PltOnly, "指定断点的位置", "")
                ' From here on no layer list is passed and the cursor changes, so the following
                ' clicks serve as break positions instead of picks.
                CadObj.SetTool(ToolInfo.PltOnly, Nothing, True)
                CadObj.SetCursor(CursorType.PickRect)
                StepCount = 1
            End If
        ElseIf StepCount = 1 Then
            '拾取得到一条线或圆弧,
            Dim curObj As GraphicsBlock
            ' The component is read again on every click from the stored layer and fid; if it no
            ' longer exists, the click is ignored.
            curObj = CadObj.GetObjValue(selectfno, Selectfid)
            If curObj Is Nothing Then Exit Sub
            '首先绘制一下跟随的临时线段
            If TypeOf curObj Is PolyLineBlock Then
                Dim bps As PointDouble = Nothing
                Dim eps As PointDouble = Nothing
                Call curObj.GetBegEndPoint(bps, eps)
                ' The marker sits at the foot of the perpendicular from the click onto the line
                ' through the polyline's two end points.
                Dim btpt As PointDouble = Func.ComponentMath.NormalLineInterSect(CadObj.TraceReal(0), bps, eps)
                Call DrawBreakBJ(curObj, btpt)
                CadObj.Repaint(1)
            ElseIf TypeOf curObj Is ArcBlock Then
                ' For an arc, the center and radius are derived from its DblMbr, and the marker
                ' point lies at distance R from the center along the angle GetLineAngle returns
                ' for the click and the center.
                Dim curPt As PointDouble = Func.ComponentMath.GetOriginPtByMbr(curObj.DblMbr)
                Dim linep As PointDouble
                Dim lineangle As Double
                Dim R As Double = Func.ComponentMath.GetRadiusByMbr(curObj.DblMbr)
                lineangle = Func.ComponentMath.GetLineAngle(CadObj.TraceReal(0), curPt)
                linep = Func.ComponentMath.GetExtendPt(curPt, lineangle, R)
                Call DrawBreakBJ(curObj, linep)
                CadObj.Repaint(1)
            Else
                ' Objects of any other type are neither marked nor recorded.
                Exit Sub
            End If
            ' The raw click is stored, not the marker point; BreakObjs projects it again at commit
            ' time, so the marker and the real cut follow the same geometry.
            tempps = CadObj.TraceReal(0)
            If breakPs Is Nothing Then
                ReDim breakPs(0)
            Else
                ' ReDim Preserve with the current length as the new upper bound grows the array by
                ' exactly one and keeps earlier points; for example, 2 points become 3 slots and
                ' the new point goes to index 2.
                ReDim Preserve breakPs(breakPs.Length)
            End If
            breakPs(breakPs.Length - 1) = tempps
        End If
    End Sub
    ''' <summary>
    ''' Draws one temporary marker line through BreakPt on the temporary layer; the lines are
    ''' removed later by DeleteTempDrawing, never by this method.
    ''' </summary>
    Private Sub DrawBreakBJ(ByVal Obj As GraphicsBlock, ByVal BreakPt As PointDouble)
        If Obj Is Nothing Then Return
        ' Half length of the marker: it runs from -500 to +500 around the break point, 1000
        ' drawing units in total.
        Dim WW As Integer = 500
        If TypeOf Obj Is PolyLineBlock Then
            Dim ps As PointDouble
            Dim pe As PointDouble
            Call Obj.GetBegEndPoint(ps, pe)
            Dim lineangle As Double = Func.ComponentMath.GetLineAngle(ps, pe)
            ' Adding 90 to the line angle makes the marker cross the polyline at a right angle;
            ' the calls with +WW and -WW give its two ends.
            Dim p1 As PointDouble = Func.ComponentMath.GetExtendPt(BreakPt, lineangle + 90, WW)
            Dim p2 As PointDouble = Func.ComponentMath.GetExtendPt(BreakPt, lineangle + 90, -WW)
            Dim line As New GraphyRec
            ' Each marker gets a fresh fid, so several markers can coexist on the temporary layer.
            line.fid = ProjFid.NextVal
            Dim bjcno = GetRealCNO(BaseComponet.TCNO)
            AddLine(bjcno, line, p1, p2, 0)
        Else
            Dim curPt As PointDouble = Func.ComponentMath.GetOriginPtByMbr(Obj.DblMbr)
            Dim lineangle As Double
            ' For arcs the marker follows the direction between the break point and the center, so
            ' it crosses the arc radially.
            lineangle = Func.ComponentMath.GetLineAngle(BreakPt, curPt)
            Dim p1 As PointDouble = Func.ComponentMath.GetExtendPt(BreakPt, lineangle, WW)
            Dim p2 As PointDouble = Func.ComponentMath.GetExtendPt(BreakPt, lineangle, -WW)
            Dim line As New GraphyRec
            line.fid = ProjFid.NextVal
            Dim bjcno = GetRealCNO(BaseComponet.TCNO)
            AddLine(bjcno, line, p1, p2, 0)

        End If
    End Sub

    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
    End Sub

    ''' <summary>
    ''' Any key resets the tool through the base class state reset.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
    ''' <summary>
    ''' Cuts the object at layer fno and fid into pieces at the given points. A polyline yields
    ''' LineShape segments and an arc yields ArcShape pieces, appended to Lines or Arcs, which
    ''' callers pass in as Nothing. Other object types and a missing object leave both arrays
    ''' untouched.
    ''' </summary>
    Private Sub BreakObjs(ByVal fno As Integer, ByVal fid As Integer, ByVal ps() As PointDouble, ByRef Lines() As LineShape, ByRef Arcs() As ArcShape)
        Dim Obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If Obj Is Nothing Then Exit Sub
        If TypeOf Obj Is PolyLineBlock Then
            Dim pstart As PointDouble
            Dim pend As PointDouble
            Call Obj.GetBegEndPoint(pstart, pend)
            ' The two end points always start the cut list, so with no usable points the result is
            ' a single segment covering the whole line.
            Dim secPs() As PointDouble = New PointDouble() {pstart, pend}
            '点位置     
            If Not ps Is Nothing Then
                For i As Integer = 0 To ps.Length - 1
                    ' Each click is projected onto the line; IsBreakLine decides whether the foot
                    ' can split it, and rejected points are dropped without notice.
                    Dim breakPt As PointDouble = Func.ComponentMath.NormalLineInterSect(ps(i), pstart, pend)
                    If Not Func.ComponentMath.IsBreakLine(pstart, pend, breakPt) Then Continue For
                    ReDim Preserve secPs(secPs.Length)
                    secPs(secPs.Length - 1) = breakPt
                Next
            End If
            ' OrderLineArc reorders the points in place, and the loop below pairs neighbours, so
            ' it depends on that order. For example, a line from 0 to 1000 on the x axis with one
            ' click projecting to 400 gives {0,1000,400}; once ordered as {0,400,1000}, it yields
            ' the segments 0–400 and 400–1000.
            Func.ComponentMath.OrderLineArc(secPs, New PolyLineBlock)
            ' N points give N-1 segments; Lines grows by one per segment and keeps whatever the
            ' caller had already put in it.
            For i As Integer = 0 To secPs.Length - 2
                If Lines Is Nothing Then
                    ReDim Lines(0)
                Else
                    ReDim Preserve Lines(Lines.Length)
                End If
                Lines(Lines.Length - 1).Pt1 = secPs(i)
                Lines(Lines.Length - 1).Pt2 = secPs(i + 1)
            Next
        ElseIf TypeOf Obj Is ArcBlock Then
            Dim orignPt As PointDouble = Func.ComponentMath.GetOriginPtByMbr(Obj.DblMbr)
            Dim R As Double = Func.ComponentMath.GetRadiusByMbr(Obj.DblMbr)
            ' The stored angles are mirrored by subtracting them from 360 and swapped, so an arc
            ' stored from 30 to 90 is handled here as running from 270 to 330; every angle written
            ' into Arcs uses this mirrored form.
            Dim StartAng As Double = 360 - CType(Obj, ArcBlock).EndAng
            Dim EndAngle As Double = 360 - CType(Obj, ArcBlock).StartAng
            Dim StartPt As PointDouble = Func.ComponentMath.GetExtendPt(orignPt, StartAng, R)
            Dim endpt As PointDouble = Func.ComponentMath.GetExtendPt(orignPt, EndAngle, R)
            '求得夹角
            Dim LenAng As Double = Func.ComponentMath.GetTowLinesAngle(StartPt, endpt, orignPt)
            Dim LenAngs() As Double = {LenAng}
            '求得线上点的角度
            If Not ps Is Nothing Then
                For i As Integer = 0 To ps.Length - 1
                    ' Each click is measured as an angle from the start point around the center,
                    ' and clicks at or beyond the full sweep are dropped. Only the angle counts,
                    ' so a click off the arc still cuts it at its angular position.
                    Dim swAng As Double = Func.ComponentMath.GetTowLinesAngle(StartPt, ps(i), orignPt)
                    If LenAng <= swAng Then Continue For
                    ReDim Preserve LenAngs(LenAngs.Length)
                    LenAngs(LenAngs.Length - 1) = swAng
                Next
            End If
            ' After sorting, LenAng comes last because every kept angle is smaller than it. For
            ' example, a sweep of 60 with clicks at 20 and 45 gives {60,20,45}, sorted {20,45,60};
            ' with the mirrored start 270 the pieces are 270–290, 290–315 and 315–330.
            OrderAngles(LenAngs)
            If Not LenAngs Is Nothing Then
                '过滤,赋值                    
                For i As Integer = 0 To LenAngs.Length - 1
                    If Arcs Is Nothing Then
                        ReDim Arcs(0)
                    Else

                        ReDim Preserve Arcs(Arcs.Length)

                    End If
                    Dim sang As Double = 0
                    Dim eang As Double = 0
                    ' Each piece runs from the previous cut angle (or from the start, for the
                    ' first piece) to its own cut angle, both offset by StartAng.
                    If i = 0 Then
                        sang = StartAng
                    Else
                        sang = LenAngs(i - 1) + StartAng
                    End If
                    eang = StartAng + LenAngs(i)
                    Arcs(Arcs.Length - 1).OriginPt = orignPt
                    Arcs(Arcs.Length - 1).Radius = R
                    Arcs(Arcs.Length - 1).StartAngle = sang
                    Arcs(Arcs.Length - 1).EndAngle = eang
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Sorts the array ascending in place by comparing each slot with every later one and swapping
    ''' when the later value is smaller. For example, {60,20,45} becomes {20,60,45} after the first
    ''' pass and {20,45,60} after the second. Nothing and one-element arrays are left as they are.
    ''' </summary>
    Private Sub OrderAngles(ByRef Angles() As Double)
        If Angles Is Nothing Then Exit Sub
        Dim Temp As Double = 0
        For i As Integer = 0 To Angles.Length - 2
            For j As Integer = i To Angles.Length - 1
                If Angles(i) <= Angles(j) Then Continue For
                Temp = Angles(i)
                Angles(i) = Angles(j)
                Angles(j) = Temp
            Next
        Next
    End Sub
    '调整后的打断，未考虑腰线
    Private Sub BreakGirder(ByVal fno As Integer, ByVal fid As Integer, ByVal width As Integer, ByVal FontSize As Integer, ByVal ps() As PointDouble)
        ' Replaces a four-layer component (outline at fno, patterned body at fno + 1, text at fno
        ' + 2 and fno + 3) with one new component per piece from BreakObjs, then deletes the
        ' original. ProperType, read from the original, decides how each piece's parameter record
        ' is made: 0 creates a fresh one, 1 reuses three values read once from the original, and 2
        ' looks values up per piece from its end points.
        Dim lines() As LineShape = Nothing
        Dim arcs() As ArcShape
        arcs = Nothing
        Call BreakObjs(fno, fid, ps, lines, arcs)
        ' Nothing is rebuilt when BreakObjs produced no piece, for example for an object that is
        ' neither a polyline nor an arc; the original then stays in place.
        If lines Is Nothing AndAlso arcs Is Nothing Then Exit Sub
        Dim ProperType As Integer = Func.LayParamClass.GetProperType(CadObj, fno, fid)
        Dim newRec As GraphyRec
        ' The pens and patterns of the original on each layer are reused for the pieces, so the
        ' split parts are drawn like the whole.
        Dim outobj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        Dim soildobj As GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        Dim fontObj As GraphicsBlock = CadObj.GetObjValue(fno + 2, fid)
        newRec = New GraphyRec
        ' newRec is filled from the original's record and reused for every piece; only fid, status
        ' and caption are set per piece, so type and the other fields carry over.
        CadObj.GetRecByfid(fno, fid, newRec)
        If ProperType = 0 Then
            If Not lines Is Nothing Then
                For i As Integer = 0 To lines.Length - 1
                    ' Pieces whose two ends coincide are skipped, so a cut at an end point adds no
                    ' empty component.
                    If Func.ComponentMath.IsSamePoint(lines(i).Pt1, lines(i).Pt2) Then Continue For
                    Dim outps() As PointDouble = Nothing
                    Dim insps() As PointDouble = Nothing
                    ' GetGirderPs builds the outline and inner point lists from the centre line
                    ' and half the width; outps(0) and outps(1) then anchor both text layers.
                    Func.GraphySizeClass.GetGirderPs(lines(i).Pt1, lines(i).Pt2, width / 2, outps, insps)
                    ' Each piece gets its own parameter record, whose number becomes the status of
                    ' the new record.
                    Dim sCPTno As Integer = Func.LayParamClass.ApendLayParam()

                    ' A fresh fid per piece keeps the pieces apart while all layers of one piece
                    ' share it, which is how SetCptSelect later treats them as one component.
                    newRec.fid = ProjFid.NextVal
                    newRec.status = sCPTno
                    newRec.caption = Func.DBOperationClass.GetNameByType(newRec.type)
                    AddLines(fno, newRec, CadObj, outps, outobj.PenCode, 0)
                    AddLines(fno + 1, newRec, CadObj, insps, soildobj.PenCode, soildobj.PatternCode)
                    AddLineFont(fno + 2, newRec, CadObj, outps(0), outps(1), width, fontObj.PenCode)
                    ' The caption is switched to the description for the fourth layer and set back
                    ' to the name at the start of the next piece.
                    newRec.caption = Func.DBOperationClass.GetdescriptByType(newRec.type)
                    ' The second text is placed with width minus FontSize, apart from the first
                    ' text, which uses the full width.
                    AddLineFont(fno + 3, newRec, CadObj, outps(0), outps(1), width - FontSize, outobj.PenCode)
                Next
            Else
                For i As Integer = 0 To arcs.Length - 1
                    ' The division yields a Double that is rounded into the Integer: a width of
                    ' 250 gives 125, while 245 gives 122.5, which VB rounds to the even value 122.
                    Dim W As Integer = width / 2
                    Dim sCPTno As Integer = Func.LayParamClass.ApendLayParam()

                    newRec.fid = ProjFid.NextVal
                    newRec.status = sCPTno
                    newRec.caption = Func.DBOperationClass.GetNameByType(newRec.type)
                    AddArc(fno, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, outobj.PenCode)
                    Dim plines(1) As PolyLineBlock
                    Dim outps() As PointDouble = Nothing
                    Dim inps() As PointDouble = Nothing
                    ' Two concentric arcs at radius minus and plus W bound the body; GetArcTowPs
                    ' returns their end points, the two lines in plines join those ends, and
                    ' AddUnion closes the band on fno + 1.
                    Func.ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius - W, arcs(i).StartAngle, arcs(i).EndAngle, outps)
                    Func.ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius + W, arcs(i).StartAngle, arcs(i).EndAngle, inps)
                    plines(0) = LineObj(outps(0), inps(0))
                    plines(1) = LineObj(outps(1), inps(1))
                    Dim outSHAPEarc() As ArcBlock = {ArcObj(arcs(i).OriginPt, arcs(i).Radius - W, arcs(i).StartAngle, arcs(i).EndAngle), ArcObj(arcs(i).OriginPt, arcs(i).Radius + W, arcs(i).StartAngle, arcs(i).EndAngle)}
                    AddUnion(fno + 1, newRec, CadObj, plines, outSHAPEarc, soildobj.PenCode, soildobj.PatternCode)
                    AddArcFont(fno + 2, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, W, fontObj.PenCode)
                    newRec.caption = Func.DBOperationClass.GetdescriptByType(newRec.type)
                    AddArcFont(fno + 3, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, W - FontSize, outobj.PenCode)

                Next
            End If
        ElseIf ProperType = 1 Then
            '改造后梁
            Dim gyjno As String = ""
            Dim gyjname As String = ""
            Dim gyjfno As String = ""
            ' The three values are read once from the original and shared by every piece; if they
            ' cannot be read, nothing is changed and the original remains.
            If Not Func.LayParamClass.GetLayParam(CadObj, fno, fid, gyjno, gyjname, gyjfno) Then Exit Sub
            If Not lines Is Nothing Then
                For i As Integer = 0 To lines.Length - 1
                    Dim outps() As PointDouble = Nothing
                    Dim insps() As PointDouble = Nothing
                    Func.GraphySizeClass.GetGirderPs(lines(i).Pt1, lines(i).Pt2, width / 2, outps, insps)
                    Dim sCPTno As Integer = Func.LayParamClass.ApendLayParam(gyjno, gyjname, gyjfno)
                    newRec.fid = ProjFid.NextVal
                    newRec.status = sCPTno
                    newRec.caption = Func.DBOperationClass.GetNameByType(newRec.type)
                    AddLines(fno, newRec, CadObj, outps, outobj.PenCode, 0)
                    AddLines(fno + 1, newRec, CadObj, insps, soildobj.PenCode, soildobj.PatternCode)
                    AddLineFont(fno + 2, newRec, CadObj, outps(0), outps(1), width, fontObj.PenCode)
                    newRec.caption = Func.DBOperationClass.GetdescriptByType(newRec.type)
                    AddLineFont(fno + 3, newRec, CadObj, outps(0), outps(1), width - FontSize, outobj.PenCode)
                Next
            Else
                For i As Integer = 0 To arcs.Length - 1
                    Dim W As Integer = width / 2
                    Dim sCPTno As Integer = Func.LayParamClass.ApendLayParam(gyjno, gyjname, gyjfno)
                    newRec.fid = ProjFid.NextVal
                    newRec.status = sCPTno
                    newRec.caption = Func.DBOperationClass.GetNameByType(newRec.type)
                    AddArc(fno, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, outobj.PenCode)
                    Dim plines(1) As PolyLineBlock
                    Dim outps() As PointDouble = Nothing
                    Dim inps() As PointDouble = Nothing
                    Func.ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius - W, arcs(i).StartAngle, arcs(i).EndAngle, outps)
                    Func.ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius + W, arcs(i).StartAngle, arcs(i).EndAngle, inps)
                    plines(0) = LineObj(outps(0), inps(0))
                    plines(1) = LineObj(outps(1), inps(1))
                    Dim outSHAPEarc() As ArcBlock = {ArcObj(arcs(i).OriginPt, arcs(i).Radius - W, arcs(i).StartAngle, arcs(i).EndAngle), ArcObj(arcs(i).OriginPt, arcs(i).Radius + W, arcs(i).StartAngle, arcs(i).EndAngle)}
                    AddUnion(fno + 1, newRec, CadObj, plines, outSHAPEarc, soildobj.PenCode, soildobj.PatternCode)
                    AddArcFont(fno + 2, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, W, fontObj.PenCode)
                    newRec.caption = Func.DBOperationClass.GetdescriptByType(newRec.type)
                    AddArcFont(fno + 3, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, W - FontSize, outobj.PenCode)
                Next
            End If

        ElseIf ProperType = 2 Then
            ' Here values are looked up for each piece from its own end points; a piece whose
            ' lookup fails is skipped, and the original is still deleted at the end as in the
            ' other cases.
            Dim psname As String = ""
            Dim peName As String = ""
            Dim psno As String = ""
            Dim peno As String = ""
            If Not lines Is Nothing Then
                For i As Integer = 0 To lines.Length - 1

                    Dim outps() As PointDouble = Nothing
                    Dim insps() As PointDouble = Nothing
                    Func.GraphySizeClass.GetGirderPs(lines(i).Pt1, lines(i).Pt2, width / 2, outps, insps)
                    Dim segStart As PointDouble = lines(i).Pt1
                    Dim segEnd As PointDouble = lines(i).Pt2
                    If Not Func.LayParamClass.GetLayParam(CadObj, fno, fid, segStart, psname, segEnd, peName, psno, peno) Then Continue For
                    Dim sCPTno As Integer = Func.LayParamClass.ApendLayParam(psname, segStart, peName, segEnd, psno, peno, 0)
                    newRec.fid = ProjFid.NextVal
                    newRec.status = sCPTno
                    newRec.caption = Func.DBOperationClass.GetNameByType(newRec.type)
                    AddLines(fno, newRec, CadObj, outps, outobj.PenCode, 0)
                    AddLines(fno + 1, newRec, CadObj, insps, soildobj.PenCode, soildobj.PatternCode)
                    AddLineFont(fno + 2, newRec, CadObj, outps(0), outps(1), width, fontObj.PenCode)
                    newRec.caption = Func.DBOperationClass.GetdescriptByType(newRec.type)
                    AddLineFont(fno + 3, newRec, CadObj, outps(0), outps(1), width - FontSize, outobj.PenCode)
                Next
            Else
                ' width is reassigned from the saved value on each pass, so it holds half the
                ' original width throughout the arc loop (300 becomes 150), and both text offsets
                ' use that half width.
                Dim tempint As Integer = width
                For i As Integer = 0 To arcs.Length - 1
                    width = tempint / 2
                    ' The piece's end points on the centre arc are the positions passed to
                    ' GetLayParam for this piece.
                    Dim segStart As PointDouble = Func.ComponentMath.GetExtendPt(arcs(i).OriginPt, arcs(i).StartAngle, arcs(i).Radius)
                    Dim segEnd As PointDouble = Func.ComponentMath.GetExtendPt(arcs(i).OriginPt, arcs(i).EndAngle, arcs(i).Radius)
                    If Not Func.LayParamClass.GetLayParam(CadObj, fno, fid, segStart, psname, segEnd, peName, psno, peno) Then Continue For
                    Dim sCPTno As Integer = Func.LayParamClass.ApendLayParam(psname, segStart, peName, segEnd, psno, peno, 0)

                    newRec.fid = ProjFid.NextVal
                    newRec.status = sCPTno
                    newRec.caption = Func.DBOperationClass.GetNameByType(newRec.type)
                    AddArc(fno, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, outobj.PenCode)
                    Dim plines(1) As PolyLineBlock
                    Dim outps() As PointDouble = Nothing
                    Dim inps() As PointDouble = Nothing
                    Func.ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius - width, arcs(i).StartAngle, arcs(i).EndAngle, outps)
                    Func.ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius + width, arcs(i).StartAngle, arcs(i).EndAngle, inps)
                    plines(0) = LineObj(outps(0), inps(0))
                    plines(1) = LineObj(outps(1), inps(1))
                    Dim outSHAPEarc() As ArcBlock = {ArcObj(arcs(i).OriginPt, arcs(i).Radius - width, arcs(i).StartAngle, arcs(i).EndAngle), ArcObj(arcs(i).OriginPt, arcs(i).Radius + width, arcs(i).StartAngle, arcs(i).EndAngle)}
                    AddUnion(fno + 1, newRec, CadObj, plines, outSHAPEarc, soildobj.PenCode, soildobj.PatternCode)
                    AddArcFont(fno + 2, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, width, fontObj.PenCode)
                    newRec.caption = Func.DBOperationClass.GetdescriptByType(newRec.type)
                    AddArcFont(fno + 3, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, width - FontSize, outobj.PenCode)
                Next
            End If
        Else
            ' Any other ProperType leaves the drawing unchanged.
            Exit Sub
        End If
        ' The original is deleted only after all pieces were added, on all four layers, so no part
        ' of it stays behind.
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
        CadObj.DeleteObject(fno + 3, fid)
    End Sub
    ''' <summary>
    ''' Follows the same flow as BreakGirder for three-layer components: outline at fno, patterned
    ''' body at fno + 1 and one text layer at fno + 2, with no second, width-based text. The three
    ''' ProperType cases build parameter records in the same way as there.
    ''' </summary>
    Private Sub BreakGirder1(ByVal fno As Integer, ByVal fid As Integer, ByVal Width As Integer, ByVal ps() As PointDouble)
        Dim lines() As LineShape = Nothing
        Dim arcs() As ArcShape
        arcs = Nothing
        Call BreakObjs(fno, fid, ps, lines, arcs)
        If lines Is Nothing AndAlso arcs Is Nothing Then Exit Sub
        Dim ProperType As Integer = Func.LayParamClass.GetProperType(CadObj, fno, fid)
        Dim newRec As GraphyRec
        Dim outobj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        Dim soildobj As GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        Dim fontobj As GraphicsBlock = CadObj.GetObjValue(fno + 2, fid)
        newRec = New GraphyRec
        CadObj.GetRecByfid(fno, fid, newRec)
        If ProperType = 0 Then
            If Not lines Is Nothing Then
                For i As Integer = 0 To lines.Length - 1
                    If Func.ComponentMath.IsSamePoint(lines(i).Pt1, lines(i).Pt2) Then Continue For
                    Dim outps() As PointDouble = Nothing
                    Dim insps() As PointDouble = Nothing
                    Func.GraphySizeClass.GetGirderPs(lines(i).Pt1, lines(i).Pt2, Width / 2, outps, insps)
                    Dim sCPTno As Integer = Func.LayParamClass.ApendLayParam()

                    newRec.fid = ProjFid.NextVal
                    newRec.status = sCPTno
                    newRec.caption = Func.DBOperationClass.GetNameByType(newRec.type)
                    AddLines(fno, newRec, CadObj, outps, outobj.PenCode, 0)
                    AddLines(fno + 1, newRec, CadObj, insps, soildobj.PenCode, soildobj.PatternCode)
                    AddLineFont(fno + 2, newRec, CadObj, outps(0), outps(1), Width, fontobj.PenCode)
                Next
            Else
                ' Width is halved from the saved value on every pass, so all arc pieces use the
                ' same half width; for example, 240 gives 120.
                Dim tempint As Integer = Width
                For i As Integer = 0 To arcs.Length - 1

                    Width = tempint / 2
                    Dim sCPTno As Integer = Func.LayParamClass.ApendLayParam()

                    newRec.fid = ProjFid.NextVal
                    newRec.status = sCPTno
                    newRec.caption = Func.DBOperationClass.GetNameByType(newRec.type)
                    AddArc(fno, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, outobj.PenCode)
                    Dim plines(1) As PolyLineBlock
                    Dim outps() As PointDouble = Nothing
                    Dim inps() As PointDouble = Nothing
                    Func.ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius - Width, arcs(i).StartAngle, arcs(i).EndAngle, outps)
                    Func.ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius + Width, arcs(i).StartAngle, arcs(i).EndAngle, inps)
                    plines(0) = LineObj(outps(0), inps(0))
                    plines(1) = LineObj(outps(1), inps(1))
                    Dim outSHAPEarc() As ArcBlock = {ArcObj(arcs(i).OriginPt, arcs(i).Radius - Width, arcs(i).StartAngle, arcs(i).EndAngle), ArcObj(arcs(i).OriginPt, arcs(i).Radius + Width, arcs(i).StartAngle, arcs(i).EndAngle)}
                    AddUnion(fno + 1, newRec, CadObj, plines, outSHAPEarc, soildobj.PenCode, soildobj.PatternCode)
                    AddArcFont(fno + 2, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, Width, fontobj.PenCode)
                Next
            End If
        ElseIf ProperType = 1 Then
            '改造后梁
            Dim gyjno As String = ""
            Dim gyjname As String = ""
            Dim gyjfno As String = ""

            ' If the three values of the original cannot be read, nothing is rebuilt and the
            ' original stays.
            If Not Func.LayParamClass.GetLayParam(CadObj, fno, fid, gyjno, gyjname, gyjfno) Then Exit Sub
            If Not lines Is Nothing Then

                For i As Integer = 0 To lines.Length - 1
                    Dim outps() As PointDouble = Nothing
                    Dim insps() As PointDouble = Nothing
                    Func.GraphySizeClass.GetGirderPs(lines(i).Pt1, lines(i).Pt2, Width / 2, outps, insps)
                    Dim sCPTno As Integer = Func.LayParamClass.ApendLayParam(gyjno, gyjname, gyjfno)
                    newRec.fid = ProjFid.NextVal
                    newRec.status = sCPTno
                    newRec.caption = Func.DBOperationClass.GetNameByType(newRec.type)
                    AddLines(fno, newRec, CadObj, outps, outobj.PenCode, 0)
                    AddLines(fno + 1, newRec, CadObj, insps, soildobj.PenCode, soildobj.PatternCode)
                    AddLineFont(fno + 2, newRec, CadObj, outps(0), outps(1), Width, fontobj.PenCode)
                Next
            Else
                Dim tempint As Integer = Width

                For i As Integer = 0 To arcs.Length - 1
                    Width = tempint / 2
                    Dim sCPTno As Integer = Func.LayParamClass.ApendLayParam(gyjno, gyjname, gyjfno)
                    newRec.fid = ProjFid.NextVal
                    newRec.status = sCPTno
                    newRec.caption = Func.DBOperationClass.GetNameByType(newRec.type)
                    AddArc(fno, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, outobj.PenCode)
                    Dim plines(1) As PolyLineBlock
                    Dim outps() As PointDouble = Nothing
                    Dim inps() As PointDouble = Nothing
                    Func.ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius - Width, arcs(i).StartAngle, arcs(i).EndAngle, outps)
                    Func.ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius + Width, arcs(i).StartAngle, arcs(i).EndAngle, inps)
                    plines(0) = LineObj(outps(0), inps(0))
                    plines(1) = LineObj(outps(1), inps(1))
                    Dim outSHAPEarc() As ArcBlock = {ArcObj(arcs(i).OriginPt, arcs(i).Radius - Width, arcs(i).StartAngle, arcs(i).EndAngle), ArcObj(arcs(i).OriginPt, arcs(i).Radius + Width, arcs(i).StartAngle, arcs(i).EndAngle)}
                    AddUnion(fno + 1, newRec, CadObj, plines, outSHAPEarc, soildobj.PenCode, soildobj.PatternCode)
                    AddArcFont(fno + 2, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, Width, fontobj.PenCode)
                Next
            End If

        ElseIf ProperType = 2 Then
            Dim psname As String = ""
            Dim peName As String = ""
            Dim psno As String = ""
            Dim peno As String = ""
            If Not lines Is Nothing Then
                For i As Integer = 0 To lines.Length - 1
                    Dim outps() As PointDouble = Nothing
                    Dim insps() As PointDouble = Nothing
                    Func.GraphySizeClass.GetGirderPs(lines(i).Pt1, lines(i).Pt2, Width / 2, outps, insps)
                    Dim segStart As PointDouble = lines(i).Pt1
                    Dim segEnd As PointDouble = lines(i).Pt2
                    ' A piece whose lookup fails is skipped; the deletion below still removes the
                    ' original.
                    If Not Func.LayParamClass.GetLayParam(CadObj, fno, fid, segStart, psname, segEnd, peName, psno, peno) Then Continue For
                    Dim sCPTno As Integer = Func.LayParamClass.ApendLayParam(psname, segStart, peName, segEnd, psno, peno, 0)
                    newRec.fid = ProjFid.NextVal
                    newRec.status = sCPTno
                    newRec.caption = Func.DBOperationClass.GetNameByType(newRec.type)
                    AddLines(fno, newRec, CadObj, outps, outobj.PenCode, 0)
                    AddLines(fno + 1, newRec, CadObj, insps, soildobj.PenCode, soildobj.PatternCode)
                    AddLineFont(fno + 2, newRec, CadObj, outps(0), outps(1), Width, fontobj.PenCode)
                Next
            Else
                Dim tempint As Integer = Width
                For i As Integer = 0 To arcs.Length - 1
                    Width = tempint / 2
                    Dim segStart As PointDouble = Func.ComponentMath.GetExtendPt(arcs(i).OriginPt, arcs(i).StartAngle, arcs(i).Radius)
                    Dim segEnd As PointDouble = Func.ComponentMath.GetExtendPt(arcs(i).OriginPt, arcs(i).EndAngle, arcs(i).Radius)

                    If Not Func.LayParamClass.GetLayParam(CadObj, fno, fid, segStart, psname, segEnd, peName, psno, peno) Then Continue For
                    Dim sCPTno As Integer = Func.LayParamClass.ApendLayParam(psname, segStart, peName, segEnd, psno, peno, 0)
                    newRec.fid = ProjFid.NextVal
                    newRec.status = sCPTno
                    newRec.caption = Func.DBOperationClass.GetNameByType(newRec.type)
                    AddArc(fno, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, outobj.PenCode)
                    Dim plines(1) As PolyLineBlock
                    Dim outps() As PointDouble = Nothing
                    Dim inps() As PointDouble = Nothing
                    Func.ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius - Width, arcs(i).StartAngle, arcs(i).EndAngle, outps)
                    Func.ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius + Width, arcs(i).StartAngle, arcs(i).EndAngle, inps)
                    plines(0) = LineObj(outps(0), inps(0))
                    plines(1) = LineObj(outps(1), inps(1))
                    Dim outSHAPEarc() As ArcBlock = {ArcObj(arcs(i).OriginPt, arcs(i).Radius - Width, arcs(i).StartAngle, arcs(i).EndAngle), ArcObj(arcs(i).OriginPt, arcs(i).Radius + Width, arcs(i).StartAngle, arcs(i).EndAngle)}
                    AddUnion(fno + 1, newRec, CadObj, plines, outSHAPEarc, soildobj.PenCode, soildobj.PatternCode)
                    AddArcFont(fno + 2, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, Width, fontobj.PenCode)
                Next
            End If
        Else
            ' For an unknown ProperType nothing is rebuilt or deleted.
            Exit Sub
        End If
        ' Only the three layers this kind of component uses are cleared.
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
    End Sub

    ''' <summary>
    ''' Commits the break: reads the component's record, chooses the break routine and width by
    ''' class name and sub class name, then clears the markers and returns to phase 0. Records of
    ''' type 0 and classes with no branch are not broken but still get the cleanup.
    ''' </summary>
    Private Sub EditCptFun(ByVal fno As Integer, ByVal fid As Integer, ByVal ps() As PointDouble)
        Dim obj As New GraphyRec
        CadObj.GetRecByfid(fno, fid, obj)
        Dim ClassName As String = ""
        ' Type 0 maps to the string of an empty Case, so such records are never split.
        If obj.type = 0 Then
            ClassName = "墙,栏板(杆)"
        Else
            ClassName = Func.DBOperationClass.GetClassTypeName(obj.type)
        End If
        CadObj.NewStep()
        Select Case ClassName
            Case "墙,栏板(杆)"
            Case "梁"
                ' The beam width comes from the type's public id through GraphySizeClass.
                Dim dbid = Func.DBOperationClass.GetPubId(obj.type)
                Dim width As Integer = Func.GraphySizeClass.GetGirderWidth(dbid)
                BreakGirder(fno, fid, width, GirderClass.FontSize, ps)
            Case "圈,反,过梁"
                ' The width is looked up from the stored selection; a result of 0, for example
                ' when no enclosing wall is found, skips the break.
                Dim width As Integer = GetQFGLWidth(selectfno, Selectfid)
                If width > 0 Then BreakGirder1(fno, fid, width, ps)
            Case "杂项"
                Dim subClassName As String = Func.DBOperationClass.GetClassName(obj.type)
                Dim width As Integer = 0
                ' A sub class equal to the literal checked here takes its width from GetYXWidth;
                ' every other sub class in this class uses GetHJDWidth.
                If subClassName = "腰线" Then
                    width = Func.GraphySizeClass.GetYXWidth(obj.type)
                Else
                    width = LBQHJDClass.GetHJDWidth(Func.DBOperationClass.GetPubId(obj.type))
                End If
                BreakGirder1(fno, fid, width, ps)
            Case "基础"
                Dim subClassName As String = Func.DBOperationClass.GetClassName(obj.type)
                ' Only two sub classes are split; the third listed branch and any other sub class
                ' leave the component unchanged.
                If subClassName = "基础梁" Then
                    Dim width As Integer = GetGirderWidth(Func.DBOperationClass.GetPubId(obj.type))
                    BreakGirder(fno, fid, width, GirderClass.FontSize, ps)
                ElseIf subClassName = "底板后浇带" Then
                    Dim width As Integer = LBQHJDClass.GetHJDWidth(Func.DBOperationClass.GetPubId(obj.type))
                    BreakGirder1(fno, fid, width, ps)
                ElseIf subClassName = "条形基础(桩承台)" Then
                End If
        End Select
        ' Runs whether or not a break happened, so the markers never outlive a right click.
        DeleteTempDrawing()
        CadObj.Repaint(1)
        SetInitState()
    End Sub
    ''' <summary>
    ''' Finds the width for the class that is sent to BreakGirder1. Two cases read the first size
    ''' entry of the type's map info; all others take the width of the wall that contains the
    ''' object, or 0 when there is none.
    ''' </summary>
    Private Function GetQFGLWidth(ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim Obj As New GraphyRec
        CadObj.GetObjValue(fno, fid, Obj)
        Dim Cname As String
        Cname = Func.DBOperationClass.GetClassName(Obj.type)
        If Cname = "窗台" Then
            '窗台
            Dim IntSize() As Integer = Nothing
            Func.DBOperationClass.GetMapInfoSize(Obj.type, IntSize)
            ' Only the first entry of the size list is used as the width.
            Return IntSize(0)
        Else
            Dim typeNo As Integer = Func.DBOperationClass.GetGraphytypeByType(Obj.type)
            Dim wallWidth As Integer
            Dim wFno, wFid As Integer
            ' Graphic type 53 is measured like the case above, from the first size entry.
            If typeNo = 53 Then
                '栏板(杆)
                Dim k As Integer = 0

                Dim IntSize() As Integer = Nothing
                Func.DBOperationClass.GetMapInfoSize(Obj.type, IntSize)
                Return IntSize(0)
            End If
            '墙内
            If Not GetWallfid(fno, fid, wFno, wFid) Then Return 0
            ' If GetWwidth fails, wallWidth keeps its initial 0, which EditCptFun treats as no
            ' width.
            Call GetWwidth(wFno, wFid, wallWidth)
            Return wallWidth

        End If

    End Function
    ''' <summary>
    ''' Searches the wall layer for a wall that contains the object. Candidates come from
    ''' GetLayerObj over the object's bounding rectangle, WallContainGL decides containment, and the
    ''' first match is returned through wfno and wfid. False is returned when the object, the
    ''' candidate list or a match is missing, leaving the ByRef values as passed.
    ''' </summary>
    Private Function GetWallfid(ByVal fno As Integer, ByVal fid As Integer, ByRef wfno As Integer, ByRef wfid As Integer) As Boolean

        Dim PobjOBJ As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If PobjOBJ Is Nothing Then Return False
        Dim MBR As New MBRVar
        Dim LOBJ As GraphicsBlock
        Call Func.LayerObjectClass.GetMbrValue(PobjOBJ, MBR)
        ' The wall layer number is derived from the object's layer number and the wall base number
        ' through Swalefno.
        Dim WallFno As Integer = Func.LayerObjectClass.Swalefno(fno, WallClass.QCNO)
        Dim WallFIDlist() As Integer = Nothing
        Call CadObj.GetLayerObj(WallFno, MBR.XMin, MBR.YMin, MBR.XMax, MBR.YMax, WallFIDlist, True)
        If WallFIDlist Is Nothing Then Return False
        LOBJ = Nothing
        For i As Integer = 0 To WallFIDlist.Length - 1
            LOBJ = CadObj.GetObjValue(WallFno, WallFIDlist(i))
            If LOBJ Is Nothing Then Continue For
            If Func.LayerObjectClass.WallContainGL(LOBJ, PobjOBJ) Then
                wfno = WallFno
                wfid = WallFIDlist(i)
                Return True
            End If
        Next
        Return False
    End Function
    '取得墙的宽度
    Private Function GetWwidth(ByVal wfno As Integer, ByVal wfid As Integer, ByRef wwidth As Integer) As Boolean
        ' Reads the wall's record and returns the first entry of its type's size list as the
        ' width; a missing or empty list returns False and leaves wwidth unchanged.
        Dim Trec As New GraphyRec
        CadObj.GetRecByfid(wfno, wfid, Trec)
        Dim INTSize() As Integer = Nothing
        Call Func.DBOperationClass.GetMapInfoSize(Trec.type, INTSize)
        If INTSize Is Nothing OrElse INTSize.Length = 0 Then Return False
        wwidth = INTSize(0)
        Return True
    End Function
    ''' <summary>
    ''' Highlights every sibling layer of each picked item and stores the item's primary layer and
    ''' fid in selectfno and Selectfid. The base layer number from GetFNO chooses the group, every
    ''' layer of the group is selected with the same fid, and Swalefno turns the picked layer into
    ''' the group's first layer. The fid is read from CadObj.SelectFid at the same index, so the
    ''' fids argument is only checked for Nothing; with several items the last match wins.
    ''' </summary>
    Private Sub SetCptSelect(ByVal fnos() As Integer, ByVal fids() As Integer)
        If fnos Is Nothing Then Exit Sub
        If fids Is Nothing Then Exit Sub
        Dim Paperid As Integer
        Dim FNO As Integer
        For i As Integer = 0 To fnos.Length - 1
            Paperid = Func.LayerObjectClass.GetPaperIdByFno(fnos(i))
            FNO = Func.LayerObjectClass.GetFNO(fnos(i))
            Select Case FNO
                Case DrawJCLClass.JCLCNO, DrawJCLClass.JCLCNO1, DrawJCLClass.JCLFCNO, DrawJCLClass.JCLMSCNO   '间断梁
                    CadObj.AppendSelected(GetRealCNO(Paperid, DrawJCLClass.JCLCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, DrawJCLClass.JCLCNO1), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, DrawJCLClass.JCLFCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, DrawJCLClass.JCLMSCNO), CadObj.SelectFid(i), False)
                    selectfno = Func.LayerObjectClass.Swalefno(fnos(i), DrawJCLClass.JCLCNO)
                    Selectfid = CadObj.SelectFid(i)
                Case WallClass.QCNO, WallClass.QCNO1, WallClass.QCNO2, WallClass.QFCNO
                    CadObj.AppendSelected(GetRealCNO(Paperid, WallClass.QCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, WallClass.QCNO1), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, WallClass.QCNO2), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, WallClass.QFCNO), CadObj.SelectFid(i), False)
                    selectfno = Func.LayerObjectClass.Swalefno(fnos(i), WallClass.QCNO)
                    Selectfid = CadObj.SelectFid(i)
                Case GirderClass.LCNO, GirderClass.LCNO1, GirderClass.LFCNO, GirderClass.MSCNO
                    '梁
                    CadObj.AppendSelected(GetRealCNO(Paperid, GirderClass.LCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, GirderClass.LCNO1), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, GirderClass.LFCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, GirderClass.MSCNO), CadObj.SelectFid(i), False)
                    selectfno = Func.LayerObjectClass.Swalefno(fnos(i), GirderClass.LCNO)
                    Selectfid = CadObj.SelectFid(i)
                Case QFGGirderClass.QFGLCNO, QFGGirderClass.QFGLCNO1, QFGGirderClass.QFGLFCNO
                    '圈,反,过梁
                    CadObj.AppendSelected(GetRealCNO(Paperid, QFGGirderClass.QFGLCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, QFGGirderClass.QFGLCNO1), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, QFGGirderClass.QFGLFCNO), CadObj.SelectFid(i), False)
                    selectfno = Func.LayerObjectClass.Swalefno(fnos(i), QFGGirderClass.QFGLCNO)
                    Selectfid = CadObj.SelectFid(i)
                Case LBQHJDClass.HJDCNO, LBQHJDClass.HJDCNO1, LBQHJDClass.HJDFCNO
                    CadObj.AppendSelected(GetRealCNO(Paperid, LBQHJDClass.HJDCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, LBQHJDClass.HJDCNO1), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, LBQHJDClass.HJDFCNO), CadObj.SelectFid(i), False)
                    selectfno = Func.LayerObjectClass.Swalefno(fnos(i), LBQHJDClass.HJDCNO)
                    Selectfid = CadObj.SelectFid(i)
                Case dbhjdClass.HJDCNO, dbhjdClass.HJDCNO1, dbhjdClass.HJDFCNO
                    CadObj.AppendSelected(GetRealCNO(Paperid, dbhjdClass.HJDCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, dbhjdClass.HJDCNO1), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, dbhjdClass.HJDFCNO), CadObj.SelectFid(i), False)
                    selectfno = Func.LayerObjectClass.Swalefno(fnos(i), dbhjdClass.HJDCNO)
                    Selectfid = CadObj.SelectFid(i)
                Case BaseClass.TJCNO, BaseClass.TJCNO1, BaseClass.TJCNO2, BaseClass.TJFCNO
                    '条基
                    CadObj.AppendSelected(GetRealCNO(Paperid, BaseClass.TJCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, BaseClass.TJCNO1), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, BaseClass.TJCNO2), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, BaseClass.TJFCNO), CadObj.SelectFid(i), False)
                    selectfno = Func.LayerObjectClass.Swalefno(fnos(i), BaseClass.TJCNO)
                    Selectfid = CadObj.SelectFid(i)
                Case YXClass.YXCNO, YXClass.YXCNO1, YXClass.YXFCNO
                    '腰线
                    CadObj.AppendSelected(GetRealCNO(Paperid, YXClass.YXCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, YXClass.YXCNO1), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(Paperid, YXClass.YXFCNO), CadObj.SelectFid(i), False)
                    selectfno = Func.LayerObjectClass.Swalefno(fnos(i), YXClass.YXCNO)
                    Selectfid = CadObj.SelectFid(i)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Used for the '基础梁' sub class: returns the first entry of the map info for the public id, or
    ''' 0 when there is none.
    ''' </summary>
    Private Function GetGirderWidth(ByVal pubid As Integer) As Integer
        Dim ints() As Integer = Nothing
        Func.DBOperationClass.GetMapInfoById(pubid, ints)
        If ints Is Nothing Then Return 0
        Return ints(0)
    End Function
End Class
