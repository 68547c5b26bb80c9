' Implements an interactive tool that changes the length of a straight or arc-shaped component and
' then rebuilds the component's drawing on its related layers. SetInitState limits picking to a
' fixed list of component layers. A left click (LeftClick with SetCptSelect) records the picked
' component and which end stays fixed, then switches to a distance stage. In that stage MouseMove
' draws a rubber-band preview, Enter swaps the fixed end, and a second click or a typed value runs
' EditCptFun. EditCptFun rebuilds the component for its class and returns to picking. The fields
' shared by these handlers hold the state between mouse and keyboard events.
Imports CadLib
Imports Cad3DLib
Imports Func
Public Class ComSizeChangeClass
    Inherits BaseComponet
    ''' <summary>
    ''' cptStPoint is the end that stays put while resizing; cptEdPoint is the other end, which is
    ''' replaced by the new end in the straight-line edit.
    ''' </summary>
    Private cptStPoint As PointDouble, cptEdPoint As PointDouble
    ''' <summary>
    ''' Set only in the arc case of LeftClick, to the start and end angles of the arc in the order
    ''' that matches the fixed end chosen there.
    ''' </summary>
    Private cptStAng, cptEdAng As Double
    ''' <summary>
    ''' Layer number (normalised to the first layer of the component's family by SetCptSelect) and
    ''' object id of the component being resized; every later lookup reads these two values.
    ''' </summary>
    Dim curFno As Integer, curFid As Integer
    ''' <summary>
    ''' True when the picked component is a PolyLineBlock (straight edit), False when it is an
    ''' ArcBlock (arc edit); it picks the branch in MouseMove and EditCptFun.
    ''' </summary>
    Dim flage As Boolean = True
    ''' <summary>
    ''' True while the tool waits for a length, after a component has been picked; TextEnter,
    ''' MouseMove and the second click act only in this state.
    ''' </summary>
    Private OneChink As Boolean = False
    ''' <summary>
    ''' Set together with OneChink when a component is picked; a later left click performs the edit
    ''' only while it is True.
    ''' </summary>
    Private TwoChink As Boolean = False
    ''' <summary>
    ''' Text height for labels, also used as the gap that places the second label row one text
    ''' height away from the first.
    ''' </summary>
    Public FontSize As Integer = 120
    ''' <summary>
    ''' Sets up the temporary layer first, because SetInitState and the preview drawing rely on it.
    ''' </summary>
    Public Overrides Sub Init()
        InitLayer("临时图层")
        SetInitState()
    End Sub
    '=============
    Private Sub SetInitState()
        ' Every paper id below is looked up for the same layer taken from the current paper, so
        ' only components on that layer can be picked.
        Dim SJlayer As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim paperid As Integer, buff() As Integer
        paperid = PaperClass.GetPaperId(2, SJlayer)
        ' 32 slots: 0–3 girder layers from paper kind 2, 4–27 the other component families from
        ' paper kind 3, 28–31 the auxiliary layer from paper kinds 0 to 3.
        buff = Nothing : ReDim buff(31)
        buff(0) = GetRealCNO(paperid, GirderClass.LCNO)
        buff(1) = GetRealCNO(paperid, GirderClass.LCNO1)
        buff(2) = GetRealCNO(paperid, GirderClass.LFCNO)
        buff(3) = GetRealCNO(paperid, GirderClass.MSCNO)
        paperid = PaperClass.GetPaperId(3, SJlayer)
        buff(4) = GetRealCNO(paperid, WallClass.QCNO)
        buff(5) = GetRealCNO(paperid, WallClass.QCNO1)
        buff(6) = GetRealCNO(paperid, WallClass.QCNO2)
        buff(7) = GetRealCNO(paperid, WallClass.QFCNO)
        buff(8) = GetRealCNO(paperid, DrawJCLClass.JCLCNO) '点构件
        buff(9) = GetRealCNO(paperid, DrawJCLClass.JCLCNO1) '点构件
        buff(10) = GetRealCNO(paperid, DrawJCLClass.JCLFCNO)
        buff(11) = GetRealCNO(paperid, DrawJCLClass.JCLMSCNO)
        buff(12) = GetRealCNO(paperid, BaseClass.TJCNO)
        buff(13) = GetRealCNO(paperid, BaseClass.TJCNO1)
        buff(14) = GetRealCNO(paperid, BaseClass.TJCNO2)
        buff(15) = GetRealCNO(paperid, BaseClass.TJFCNO)
        buff(16) = GetRealCNO(paperid, LBQHJDClass.HJDCNO)
        buff(17) = GetRealCNO(paperid, LBQHJDClass.HJDCNO1)
        buff(18) = GetRealCNO(paperid, LBQHJDClass.HJDFCNO)
        buff(19) = GetRealCNO(paperid, QFGGirderClass.QFGLCNO)
        buff(20) = GetRealCNO(paperid, QFGGirderClass.QFGLCNO1)
        buff(21) = GetRealCNO(paperid, QFGGirderClass.QFGLFCNO)
        buff(22) = GetRealCNO(paperid, dbhjdClass.HJDCNO)
        buff(23) = GetRealCNO(paperid, dbhjdClass.HJDCNO1)
        buff(24) = GetRealCNO(paperid, dbhjdClass.HJDFCNO)
        buff(25) = GetRealCNO(paperid, YXClass.YXCNO)
        buff(26) = GetRealCNO(paperid, YXClass.YXCNO1)
        buff(27) = GetRealCNO(paperid, YXClass.YXFCNO)
        ' The auxiliary component layer is added once for each of the four paper kinds, so
        ' auxiliary lines can be picked on any of them.
        paperid = PaperClass.GetPaperId(0, SJlayer)
        buff(28) = GetRealCNO(paperid, AssistanCPTClass.ACNO)
        paperid = PaperClass.GetPaperId(1, SJlayer)
        buff(29) = GetRealCNO(paperid, AssistanCPTClass.ACNO)
        paperid = PaperClass.GetPaperId(2, SJlayer)
        buff(30) = GetRealCNO(paperid, AssistanCPTClass.ACNO)
        paperid = PaperClass.GetPaperId(3, SJlayer)
        buff(31) = GetRealCNO(paperid, AssistanCPTClass.ACNO)
        ' Restricts the selection tool to exactly the layers collected in buff.
        CadObj.SetTool(ToolInfo.定制工具, buff, True)
        CadObj.SetTipInfo(TipType.提示, "请选择构件", "")
        CadObj.SetStatusTip("请选择构件")
        CadObj.SetCursor(CursorType.选择)
        ' Clears trace points left from the last edit; the next click adds a fresh trace point
        ' that LeftClick reads at index 0.
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        DeleteTempDrawing()
        CadObj.Repaint(1)
    End Sub
    '=============
    Public Overrides Sub Leave()
        ' Removes the preview and clears state so that no half-finished resize survives when the
        ' tool is left.
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    '=============
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' A typed value is used only after a component has been picked; in the picking stage it is
        ' ignored.
        If OneChink Then
            Try
                ' Starts from the component's current length, so the typed number is an increment:
                ' a 3000 long line with input "500" becomes 3500, and "-500" gives 2500.
                Dim Dist As Double = CadObj.GetObjValue(curFno, curFid).CalcLen '调整长度
                ' Non-numeric text leaves Dist at the current length, which redraws the component
                ' at its old length; the string is converted implicitly when added to the Double.
                If IsNumeric(Value1) Then Dist += Value1
                ' If EditCptFun throws, the error is shown and the tool goes back to picking.
                EditCptFun(Dist, False)
                OneChink = False
            Catch ex As Exception
                MsgBox(ex.Message)
                OneChink = False
                SetInitState()
            End Try
        End If
    End Sub
    '=============
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' Any key other than Enter cancels, so a right click goes through the same cancel path as
        ' KeyPress(0).
        KeyPress(0)
    End Sub
    '=============
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' First stage: a click selects a component; second stage: a click fixes the new end at the
        ' cursor.
        If Not OneChink Then
            Dim graphy As GraphicsBlock
            CadObj.GetSelectedObj()
            ' A click on empty space leaves SelectFno empty and the tool stays in the picking
            ' stage.
            If CadObj.SelectFno IsNot Nothing Then
                If CadObj.SelectFid Is Nothing Then Exit Sub
                ' Sets curFno/curFid and highlights every sibling layer of the same object before
                ' its geometry is read.
                SetCptSelect(CadObj.SelectFno, CadObj.SelectFid)
                graphy = CadObj.GetObjValue(curFno, curFid)
                If graphy Is Nothing Then Exit Sub
                ' The two ends are read in the stored order; the code below decides which one
                ' becomes the fixed end.
                graphy.GetBegEndPoint(cptStPoint, cptEdPoint)
                If TypeOf graphy Is PolyLineBlock Then
                    flage = True
                    Dim tempStpont As PointDouble = cptStPoint, TempPt As PointDouble
                    ' Projects the click point onto the component line, so the comparison below
                    ' uses the position along the line rather than the offset to the side.
                    TempPt = ComponentMath.NormalLineInterSect(CadObj.TraceReal(0), cptStPoint, cptEdPoint)
                    ' Keeps the end farther from the click as fixed; example: line (0,0)-(1000,0),
                    ' click projected to (900,0): 900-100 > 0 keeps (0,0) fixed and (1000,0)
                    ' moves; click at (100,0) gives a negative difference, so (1000,0) is fixed.
                    cptStPoint = IIf(MathClass.CalcDistance(cptStPoint, TempPt) - MathClass.CalcDistance(cptEdPoint, TempPt) > 0, cptStPoint, cptEdPoint) '起点不变
                    ' When the fixed end moved over to the stored end point, the moving end must
                    ' become the original start, otherwise both fields would hold the same point.
                    If cptEdPoint.Equals(cptStPoint) Then
                        cptEdPoint = tempStpont
                    End If
                ElseIf TypeOf graphy Is ArcBlock Then
                    flage = False
                    Dim tempPt1 As PointDouble, tempPt2 As PointDouble
                    ' Rebuilds both arc end points from the bounding rectangle's centre and
                    ' radius; angles are measured as 360 minus the stored arc angles.
                    tempPt1 = ComponentMath.GetExtendPt(ComponentMath.GetOriginPtByMbr(graphy.DblMbr), 360 - CType(graphy, ArcBlock).EndAng, ComponentMath.GetRadiusByMbr(graphy.DblMbr))
                    tempPt2 = ComponentMath.GetExtendPt(ComponentMath.GetOriginPtByMbr(graphy.DblMbr), 360 - CType(graphy, ArcBlock).StartAng, ComponentMath.GetRadiusByMbr(graphy.DblMbr))
                    ' As for lines, the arc end farther from the click point becomes the fixed
                    ' end, and the angle pair is ordered to match it.
                    If MathClass.CalcDistance(tempPt1, CadObj.TraceReal(0)) - MathClass.CalcDistance(tempPt2, CadObj.TraceReal(0)) > 0 Then
                        cptStPoint = tempPt1
                        cptStAng = CType(graphy, ArcBlock).StartAng
                        cptEdAng = CType(graphy, ArcBlock).EndAng
                    Else
                        cptStPoint = tempPt2
                        cptStAng = CType(graphy, ArcBlock).EndAng
                        cptEdAng = CType(graphy, ArcBlock).StartAng
                    End If
                Else
                    Exit Sub
                End If
                ' Marks the fixed end on the temporary layer before moving to the distance stage.
                TempDrawing(cptStPoint)
                CadObj.ClearSelected(True)
                CadObj.SetTool(ToolInfo.非工具, Nothing, True)
                CadObj.SetCursor(CursorType.追踪)
                CadObj.SetTipInfo(TipType.距离, "请输入距离", "")
                ' Only after this can MouseMove preview and TextEnter or a second click finish the
                ' edit.
                OneChink = True : TwoChink = True
            End If
        Else
            ' bool keeps its default True, so EditCptFun takes the new end from the last trace
            ' point and the 0 length is not used.
            If TwoChink Then
                EditCptFun(0)
                OneChink = False
            End If
        End If
    End Sub
    '=============
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        Dim tempPt As PointDouble
        If OneChink Then
            ' The preview needs at least one trace point from the cursor.
            If CadObj.TraceReal.Length = 0 Then Exit Sub
            If flage Then
                Dim tempPt2 As PointDouble
                ' The preview works in screen coordinates, so both ends are converted from real
                ' coordinates.
                tempPt = CadObj.RealToSrc(cptStPoint)
                ' The cursor is projected onto the component's own line, so the preview grows or
                ' shrinks along the line and never turns.
                tempPt2 = ComponentMath.NormalLineInterSect(CadObj.TraceReal(CadObj.TraceReal.Length - 1), cptStPoint, cptEdPoint)
                tempPt2 = CadObj.RealToSrc(tempPt2)
                ComponentMath.DrawLine(tempPt, tempPt2, CadObj, False)
            Else
                Dim StAng As Double, EdAng As Double
                Dim cptArc As GraphicsBlock
                cptArc = CadObj.GetObjValue(curFno, curFid)
                ' The arc centre is the centre of its bounding rectangle.
                tempPt = ComponentMath.GetOriginPtByMbr(CType(cptArc, ArcBlock).DblMbr)
                ' The radius is measured after converting to screen coordinates so it matches the
                ' screen-space centre passed to DrawArc.
                Dim Radius As Double = MathClass.CalcDistance(CadObj.RealToSrc(tempPt), CadObj.RealToSrc(cptStPoint))
                Dim RealEndAng As Double = 360 - CType(cptArc, ArcBlock).EndAng, RealStartAng As Double = 360 - CType(cptArc, ArcBlock).StartAng
                Dim startPt As PointDouble, endPt As PointDouble
                StAng = ComponentMath.GetLineAngle(cptStPoint, tempPt)
                ' The cursor's angle around the centre becomes the moving end of the preview arc.
                EdAng = ComponentMath.GetLineAngle(CadObj.TraceReal(CadObj.TraceReal.Length - 1), tempPt)
                startPt = ComponentMath.GetExtendPt(ComponentMath.GetOriginPtByMbr(cptArc.DblMbr), 360 - CType(cptArc, ArcBlock).EndAng, ComponentMath.GetRadiusByMbr(cptArc.DblMbr))
                endPt = ComponentMath.GetExtendPt(ComponentMath.GetOriginPtByMbr(cptArc.DblMbr), 360 - CType(cptArc, ArcBlock).StartAng, ComponentMath.GetRadiusByMbr(cptArc.DblMbr))
                ' If the point built from the end angle does not lie at that angle around the
                ' centre, the two end points are swapped so startPt always sits at the end angle.
                If Not ComponentMath.IsSameAngle1(ComponentMath.GetLineAngle(startPt, tempPt), RealEndAng) Then
                    Dim tempPt3 As PointDouble = startPt
                    startPt = endPt : endPt = tempPt3
                End If
                ' The arc is drawn from the lower to the higher angle: when the fixed end is
                ' startPt the fixed angle comes first, otherwise the two angles are swapped first.
                If ComponentMath.IsSamePoint(startPt, cptStPoint) Then
                    If StAng > EdAng Then EdAng += 360
                Else
                    ' Example: fixed angle 350 and cursor at 20 with the fixed end not at startPt:
                    ' after the swap StAng=20, EdAng=350, and no wrap is needed.
                    Dim tempDb As Double = StAng
                    StAng = EdAng : EdAng = tempDb
                    If StAng > EdAng Then EdAng += 360
                End If
                tempPt = CadObj.RealToSrc(tempPt)
                ' Adding 360 when StAng > EdAng keeps the sweep positive; fixed 350 and cursor 20
                ' (no swap) draws from 350 to 380, a 30-degree arc.
                ComponentMath.DrawArc(tempPt, Radius, StAng, EdAng, CadObj, False)
            End If
        End If
    End Sub
    '=============
    Public Overrides Sub KeyPress(ByVal key As Integer)
        Dim tempPt1 As PointDouble, tempPt2 As PointDouble
        ' Enter swaps the fixed end; any other key cancels the pending resize.
        If key = VK_RETURN Then
            Dim graphy As GraphicsBlock
            CadObj.GetSelectedObj()
            graphy = CadObj.GetObjValue(curFno, curFid)
            If graphy Is Nothing Then Exit Sub
            graphy.GetBegEndPoint(tempPt1, tempPt2)
            ' The stored ends are re-read and the current fixed end becomes the moving end, so
            ' each Enter toggles the fixed end.
            If ComponentMath.IsSamePoint(cptStPoint, tempPt1) Then
                cptStPoint = tempPt2
                cptEdPoint = tempPt1
            Else
                cptStPoint = tempPt1
                cptEdPoint = tempPt2
            End If
            ' Redraws the fixed-end mark and restarts the distance stage with the swapped ends.
            TempDrawing(cptStPoint)
            CadObj.ClearSelected(True)
            CadObj.SetTool(ToolInfo.非工具, Nothing, True)
            CadObj.SetCursor(CursorType.追踪)
            CadObj.SetTipInfo(TipType.距离, "请输入距离", "")
            CadObj.Repaint(1)
            OneChink = True : TwoChink = True
        Else
            ' Cancelling clears the preview; ResetState comes from the base class.
            DeleteTempDrawing()
            ResetState()
            CadObj.Repaint(1)
        End If
    End Sub
    '=============
    Public Sub GetCTps(ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal angle As Double, ByVal len As Double, ByVal ps() As PointDouble, ByRef reps() As PointDouble)
        ' A null input leaves reps as it was.
        If ps Is Nothing Then Exit Sub
        ReDim reps(ps.Length - 1)
        For i As Integer = 0 To ps.Length - 1
            ' Each point is moved by the same distance len in the same direction angle, so the
            ' outline keeps its shape and is only translated.
            reps(i) = ComponentMath.GetExtendPt(ps(i), angle, len)
        Next
    End Sub
    '=============
    Private Sub EditCptFun(ByVal offlen As Double, Optional ByVal bool As Boolean = True)
        ' Rebuilds the picked component at its new length: it works out the component class, adds
        ' new objects and removes the old ones on the component's layers (curFno to curFno+3),
        ' then returns to picking.
        Dim Type As String, PenCode As Integer, calPenCode As Integer, calPenCode1 As Integer, graphy1 As GraphicsBlock, Graphy2 As GraphicsBlock
        Dim rec As New GraphyRec, Graphy As GraphicsBlock
        Dim tempPt1 As PointDouble, tempPt2 As PointDouble
        '获取编辑构件的精细图层的层信息
        Graphy = CadObj.GetObjValue(curFno, curFid, rec) '获取图元信息
        ' The main object's pen code is reused for the new objects so the line style is kept.
        PenCode = Graphy.PenCode '线型Code
        CadObj.GetRecByfid(curFno, curFid, rec) '构件rec record信息
        ' The layer right after the main one holds the outline; its pattern code is carried over
        ' to the new outline, or 0 if it is absent.
        graphy1 = CadObj.GetObjValue(curFno + 1, curFid)
        calPenCode = 0
        If Not graphy1 Is Nothing Then calPenCode = graphy1.PatternCode
        '获取精细层的构件的图元信息
        Graphy2 = Nothing : Type = ""
        ' A record type of 0 on layer 201 is treated as a wall; those and strip foundations keep
        ' their detail object on layer +3, other classes on layer +2.
        If rec.type = 0 And LayerObjectClass.GetFNO(curFno) = 201 Then
            Graphy2 = CadObj.GetObjValue(curFno + 3, curFid)
            Type = "墙,栏板(杆)"
        Else
            Type = DBOperationClass.GetClassTypeName(rec.type)
            If Type = "墙,栏板(杆)" Then
                Graphy2 = CadObj.GetObjValue(curFno + 3, curFid)
            ElseIf DBOperationClass.GetClassName(rec.type) = "条形基础(桩承台)" Then
                Graphy2 = CadObj.GetObjValue(curFno + 3, curFid)
            Else
                Graphy2 = CadObj.GetObjValue(curFno + 2, curFid)
            End If
        End If
        ' calPenCode1 stays 0 when no detail object exists.
        If Not Graphy2 Is Nothing Then calPenCode1 = Graphy2.PenCode
        ' Starts a new edit step before anything is added or deleted, so the whole rebuild goes
        ' into one step.
        CadObj.NewStep()
        If flage Then '直线
            ' bool True (mouse click) projects the last cursor point onto the line; False (typed
            ' value) measures offlen from the fixed end.
            If bool Then
                cptEdPoint = ComponentMath.NormalLineInterSect(CadObj.TraceReal(CadObj.TraceReal.Length - 1), cptStPoint, cptEdPoint)
            Else
                ' The new end lies offlen from cptStPoint along the direction GetLineAngle gives
                ' for the current end and start.
                cptEdPoint = ComponentMath.GetExtendPt(cptStPoint, ComponentMath.GetLineAngle(cptEdPoint, cptStPoint), offlen)
            End If
            Select Case Type
                Case "墙,栏板(杆)"
                    Dim Wall As New WallClass, wPenCode As Integer, wwPenCode As Integer, wwwPenCode As Integer, wwwwPenCode As Integer, tempGraphy As GraphicsBlock, tempGraphy1 As GraphicsBlock, tempGraphy2 As GraphicsBlock
                    Wall.CadObj = CadObj
                    ' Each wall layer keeps its own pen code; a missing layer falls back to the
                    ' main pen code.
                    wPenCode = PenCode : wwPenCode = 0 : wwwPenCode = 0 : wwwwPenCode = 0
                    tempGraphy = CadObj.GetObjValue(curFno + 1, curFid)
                    If Not tempGraphy Is Nothing Then wwPenCode = tempGraphy.PenCode Else wwPenCode = PenCode
                    tempGraphy1 = CadObj.GetObjValue(curFno + 2, curFid)
                    If Not tempGraphy1 Is Nothing Then wwwPenCode = tempGraphy1.PenCode Else wwwPenCode = PenCode
                    tempGraphy2 = CadObj.GetObjValue(curFno + 3, curFid)
                    If Not tempGraphy2 Is Nothing Then wwwwPenCode = tempGraphy2.PenCode Else wwwwPenCode = PenCode
                    ' The wall class deletes and redraws its own layers under the same id, so no
                    ' new id is taken here.
                    Wall.DeleteWall(curFno, curFid)
                    Wall.DrawEidtWall(curFno, curFid, cptStPoint, cptEdPoint, rec.type, rec.status, wPenCode, wwPenCode, wwwPenCode, wwwwPenCode)
                Case "梁"
                    Dim Ps1(), Ps2() As PointDouble
                    ' Full girder width from the section data for this type.
                    Dim Ply As Integer = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(rec.type))
                    ' Half the width is passed because GetGirderPs offsets each side by that
                    ' amount; the division gives a Double that is rounded to Integer (125 for 250,
                    ' 62 for 125 by banker's rounding).
                    GetGirderPs(cptStPoint, cptEdPoint, Ply / 2, Ps1, Ps2)
                    ' Creates the layout parameter row for the new geometry; its id becomes the
                    ' new record's status.
                    Dim retsuntion As Integer = LayParamClass.EditLayParam(CadObj, curFno, curFid, cptStPoint, cptEdPoint)
                    ' The new objects get a fresh id, so they sit next to the old ones until the
                    ' deletes below remove the old id.
                    rec.fid = ProjFid.NextVal
                    rec.status = retsuntion
                    AddLine(curFno, rec, cptStPoint, cptEdPoint, PenCode)
                    AddLines(curFno + 1, rec, CadObj, Ps2, PenCode, calPenCode)
                    AddLineFont(curFno + 2, rec, CadObj, Ps1(0), Ps1(1), Ply, calPenCode1)
                    rec.caption = DBOperationClass.GetdescriptByType(rec.type)
                    ' The second label uses the descriptive caption and sits FontSize closer than
                    ' the width label (offset Ply - FontSize).
                    AddLineFont(curFno + 3, rec, CadObj, Ps1(0), Ps1(1), Ply - FontSize, PenCode)
                    '=============
                    CadObj.DeleteObject(curFno, curFid)
                    CadObj.DeleteObject(curFno + 1, curFid)
                    CadObj.DeleteObject(curFno + 2, curFid)
                    CadObj.DeleteObject(curFno + 3, curFid)
                Case "圈,反,过梁"
                    ' Width comes from the component's map data or from the wall it sits in; see
                    ' GetQFGLWidth.
                    Dim Ps(), Ps1() As PointDouble, Ply As Integer = GetQFGLWidth(curFno, curFid)
                    ' A zero width stops the edit here, before anything is added or deleted.
                    If Ply = 0 Then Exit Sub
                    GetGirderPs(cptStPoint, cptEdPoint, Ply / 2, Ps, Ps1)
                    Dim templines() As PointDouble = Nothing
                    Select Case DBOperationClass.GetClassName(rec.type)
                        Case "窗台"
                            Dim shiftLen As Double = 0, Angle As Double = 0
                            ' For a window sill the outline may sit off-centre; the offset is read
                            ' from the existing outline so the new outline keeps it.
                            If TypeOf graphy1 Is PolyLineBlock Then '获取角度和偏移长度
                                Dim Ps3() As PointDouble = CType(graphy1, PolyLineBlock).ps, calfirstlen As Double, calendlen As Double, firstpt As PointDouble
                                calfirstlen = ComponentMath.GetPtToLine(cptStPoint, cptEdPoint, Ps3(0))
                                calendlen = ComponentMath.GetPtToLine(cptStPoint, cptEdPoint, Ps3(2))
                                ' Half the difference of the two corner distances to the
                                ' centreline is the off-centre shift; corners at 300 and 100 give
                                ' a shift of 100.
                                shiftLen = (calfirstlen - calendlen) / 2
                                firstpt = ComponentMath.NormalLineInterSect(Ps3(0), cptStPoint, cptEdPoint)
                                ' The shift direction is the angle from the outline corner to its
                                ' foot on the centreline.
                                Angle = ComponentMath.GetLineAngle(Ps3(0), firstpt)
                            ElseIf TypeOf graphy1 Is UnionBlock Then
                                ' For a union outline, elements 1 and 3 give the two side points
                                ' used in the same calculation.
                                Dim tempgraphy As GraphicsBlock = CType(graphy1, UnionBlock).data(1)
                                Dim calfirstlen As Double, calendlen As Double, firstpt As PointDouble
                                tempgraphy.GetBegEndPoint(tempPt1, Nothing) '左侧
                                tempgraphy = CType(graphy1, UnionBlock).data(3)
                                tempgraphy.GetBegEndPoint(tempPt2, Nothing)
                                calfirstlen = ComponentMath.GetPtToLine(cptStPoint, cptEdPoint, tempPt1)
                                calendlen = ComponentMath.GetPtToLine(cptStPoint, cptEdPoint, tempPt2)
                                shiftLen = (calfirstlen - calendlen) / 2
                                firstpt = ComponentMath.NormalLineInterSect(tempPt1, cptStPoint, cptEdPoint)
                                Angle = ComponentMath.GetLineAngle(tempPt1, firstpt)
                            End If
                            ' Moves the symmetric outline by shiftLen along Angle; if the outline
                            ' is neither a polyline nor a union, both stay 0 and nothing moves.
                            GetCTps(cptStPoint, cptEdPoint, Angle, shiftLen, Ps1, templines)
                        Case Else
                            ' Other classes use the symmetric outline unchanged.
                            templines = Ps1
                    End Select
                    Dim retvalue As Integer = LayParamClass.EditLayParam(CadObj, curFno, curFid, cptStPoint, cptEdPoint)
                    rec.fid = ProjFid.NextVal
                    rec.status = retvalue
                    AddLine(curFno, rec, cptStPoint, cptEdPoint, PenCode)
                    AddLines(curFno + 1, rec, CadObj, templines, PenCode, calPenCode)
                    AddLineFont(curFno + 2, rec, CadObj, Ps(0), Ps(1), Ply, calPenCode1)
                    CadObj.DeleteObject(curFno, curFid)
                    CadObj.DeleteObject(curFno + 1, curFid)
                    CadObj.DeleteObject(curFno + 2, curFid)
                Case "杂项"
                    ' Waist lines take their width from the size table; every other miscellaneous
                    ' class uses the width lookup of LBQHJDClass.
                    Dim Ps(), Ps1() As PointDouble, Ply As Integer = 0
                    Select Case DBOperationClass.GetClassName(rec.type)
                        Case "腰线"
                            Ply = GraphySizeClass.GetYXWidth(rec.type)
                        Case Else
                            Ply = LBQHJDClass.GetHJDWidth(DBOperationClass.GetPubId(rec.type))
                    End Select
                    GetGirderPs(cptStPoint, cptEdPoint, Ply / 2, Ps, Ps1)
                    Dim retsuntion As Integer = LayParamClass.EditLayParam(CadObj, curFno, curFid, cptStPoint, cptEdPoint)
                    rec.fid = ProjFid.NextVal
                    rec.status = retsuntion
                    AddLine(curFno, rec, cptStPoint, cptEdPoint, PenCode)
                    AddLines(curFno + 1, rec, CadObj, Ps1, PenCode, calPenCode)
                    AddLineFont(curFno + 2, rec, CadObj, Ps(0), Ps(1), Ply, calPenCode1)
                    '=============
                    CadObj.DeleteObject(curFno, curFid)
                    CadObj.DeleteObject(curFno + 1, curFid)
                    CadObj.DeleteObject(curFno + 2, curFid)
                Case "基础"
                    ' Foundations are handled per class: foundation beams are edited in place,
                    ' post-cast strips are rebuilt with a new id, strip foundations are redrawn by
                    ' their own class.
                    Select Case DBOperationClass.GetClassName(rec.type) '基础梁
                        Case "基础梁"
                            Dim Ps2(), Ps3() As PointDouble, Ply As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec.type))
                            GetGirderPs(cptStPoint, cptEdPoint, Ply / 2, Ps2, Ps3)
                            ' EditBaseL keeps the same id and edits the objects in place instead
                            ' of adding and deleting.
                            EditBaseL(Ps2, Ps3, curFno, curFid, rec.type)
                        Case "底板后浇带"
                            Dim Ps3(), Ps2() As PointDouble, Ply As Integer = LBQHJDClass.GetHJDWidth(DBOperationClass.GetPubId(rec.type))
                            GetGirderPs(cptStPoint, cptEdPoint, Ply / 2, Ps3, Ps2)
                            Dim retsuntion As Integer = LayParamClass.EditLayParam(CadObj, curFno, curFid, cptStPoint, cptEdPoint)
                            rec.fid = ProjFid.NextVal
                            rec.status = retsuntion
                            AddLine(curFno, rec, cptStPoint, cptEdPoint, PenCode)
                            AddLines(curFno + 1, rec, CadObj, Ps2, PenCode, calPenCode)
                            AddLineFont(curFno + 2, rec, CadObj, Ps3(0), Ps3(1), Ply, calPenCode1)
                            '=============
                            CadObj.DeleteObject(curFno, curFid)
                            CadObj.DeleteObject(curFno + 1, curFid)
                            CadObj.DeleteObject(curFno + 2, curFid)
                        Case "条形基础(桩承台)"
                            Dim drawtt As New DrawTTJClass
                            drawtt.CadObj = CadObj
                            ' The Delete of BaseClass removes the old strip foundation before the
                            ' copy is drawn at the new ends.
                            CType(drawtt, BaseClass).Delete(curFno, curFid)
                            drawtt.CopyDrawTTJ(curFno, cptStPoint, cptEdPoint, rec.type, rec.status)
                    End Select
                ' Unclassified components become a plain line on the main layer only, with type 0.
                Case Else
                    rec.fid = ProjFid.NextVal
                    rec.type = 0
                    AddLine(curFno, rec, cptStPoint, cptEdPoint, PenCode)
                    CadObj.DeleteObject(curFno, curFid)
            End Select
        Else '弧形的编辑
            ' For arcs the centre and radius stay the same; only the angle sweep changes.
            tempPt1 = ComponentMath.GetOriginPtByMbr(CType(Graphy, ArcBlock).DblMbr)
            Dim Radius As Double = ComponentMath.GetRadiusByMbr(Graphy.DblMbr)
            Dim RealEndAng As Double = 360 - CType(Graphy, ArcBlock).EndAng, RealStartAng As Double = 360 - CType(Graphy, ArcBlock).StartAng
            Dim StAng As Double = ComponentMath.GetLineAngle(cptStPoint, tempPt1), EdAng As Double = ComponentMath.GetLineAngle(CadObj.TraceReal(CadObj.TraceReal.Length - 1), tempPt1)
            Dim startPt As PointDouble = ComponentMath.GetExtendPt(ComponentMath.GetOriginPtByMbr(Graphy.DblMbr), 360 - CType(Graphy, ArcBlock).EndAng, ComponentMath.GetRadiusByMbr(Graphy.DblMbr))
            Dim endPt As PointDouble = ComponentMath.GetExtendPt(ComponentMath.GetOriginPtByMbr(Graphy.DblMbr), 360 - CType(Graphy, ArcBlock).StartAng, ComponentMath.GetRadiusByMbr(Graphy.DblMbr))
            ' Same end-point and angle ordering as in MouseMove, done in real coordinates, so the
            ' saved arc matches the preview.
            If Not ComponentMath.IsSameAngle1(ComponentMath.GetLineAngle(startPt, tempPt1), RealEndAng) Then
                Dim tempPt4 As PointDouble = startPt
                startPt = endPt : endPt = tempPt4
            End If
            ' The resulting StAng is always at most EdAng, which the arc builders below rely on.
            If ComponentMath.IsSamePoint(startPt, cptStPoint) Then
                If StAng > EdAng Then EdAng += 360
            Else
                Dim tempDb As Double = StAng
                StAng = EdAng : EdAng = tempDb
                If StAng > EdAng Then EdAng += 360
            End If
            Select Case Type
                Case "墙,栏板(杆)"
                    ' Wall pen codes are collected as in the straight case, with the main pen code
                    ' as fallback for missing layers.
                    Dim wPenCode As Integer = PenCode, wwPenCode As Integer = 0, wwwPenCode As Integer = 0, wwwwPenCode As Integer = 0, lGraphy3 As GraphicsBlock, lGraphy4 As GraphicsBlock, lGraphy5 As GraphicsBlock
                    lGraphy3 = CadObj.GetObjValue(curFno + 1, curFid)
                    If Not lGraphy3 Is Nothing Then wwPenCode = lGraphy3.PenCode Else wwPenCode = PenCode
                    lGraphy4 = CadObj.GetObjValue(curFno + 2, curFid)
                    If Not lGraphy4 Is Nothing Then wwwPenCode = lGraphy4.PenCode Else wwwPenCode = PenCode
                    lGraphy5 = CadObj.GetObjValue(curFno + 3, curFid)
                    If Not lGraphy5 Is Nothing Then wwwwPenCode = lGraphy5.PenCode Else wwwwPenCode = PenCode
                    Dim wall As New WallClass
                    wall.CadObj = CadObj
                    wall.DeleteWall(curFno, curFid)
                    wall.DrawEidtArcWall(curFno, curFid, tempPt1, Radius, StAng, EdAng, rec.type, rec.status, wPenCode, wwPenCode, wwwPenCode, wwwwPenCode)
                Case "梁"
                    Dim Ltext As String = "", Rtext As String = "", qbltext As String = "", cptWidth As Integer = 0
                    Dim item As Integer = 0, qblItem As Integer = 0
                    ' The edit stops when the layout item ids or properties of the current status
                    ' cannot be read.
                    If Not LayParamClass.Getlay_cpt_itemIds(rec.status, item, Nothing, Nothing, qblItem) Then Exit Sub
                    If Not LayParamClass.Getlay_cpt_property(item, Nothing, Ltext, Nothing, Rtext, Nothing, qbltext, cptWidth) Then Exit Sub
                    Dim Ply As Integer = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(rec.type))
                    ' Ply is reused as half the width from here on, rounded to Integer: 250 gives
                    ' 125, 125 gives 62.
                    Ply = Ply / 2
                    Dim retsuntion As Integer = LayParamClass.EditLayParam(CadObj, curFno, curFid, cptStPoint, cptEdPoint)
                    rec.fid = ProjFid.NextVal
                    rec.status = retsuntion
                    AddArc(curFno, rec, CadObj, tempPt1, Radius, StAng, EdAng, PenCode)
                    Dim UnionObjs(1) As PolyLineBlock, ps3() As PointDouble = Nothing, ps4() As PointDouble = Nothing
                    ' Points at both ends of the inner (Radius - Ply) and outer (Radius + Ply)
                    ' arcs.
                    ComponentMath.GetArcTowPs(tempPt1, Radius - Ply, StAng, EdAng, ps3)
                    ComponentMath.GetArcTowPs(tempPt1, Radius + Ply, StAng, EdAng, ps4)
                    ' The two radial lines close the outline at each end, from the inner to the
                    ' outer arc.
                    UnionObjs(0) = LineObj(ps3(0), ps4(0))
                    UnionObjs(1) = LineObj(ps3(1), ps4(1))
                    Dim UnionArcObjs(1) As ArcBlock, ArcOb1 As ArcBlock, ArcOb2 As ArcBlock
                    ' The inner and outer arcs with the same sweep complete the union outline with
                    ' the two end lines.
                    ArcOb1 = LayerObjectClass.ConstructGraphy(tempPt1, Radius - Ply, StAng, EdAng)
                    ArcOb2 = LayerObjectClass.ConstructGraphy(tempPt1, Radius + Ply, StAng, EdAng)
                    UnionArcObjs(0) = ArcOb1 : UnionArcObjs(1) = ArcOb2
                    AddUnion(curFno + 1, rec, CadObj, UnionObjs, UnionArcObjs, PenCode, calPenCode)
                    ' Ply * 2 gives back the full width (124 when the original width was 125,
                    ' because of the rounding above).
                    AddArcFont(curFno + 2, rec, CadObj, tempPt1, Radius, StAng, EdAng, Ply * 2, PenCode)
                    rec.caption = DBOperationClass.GetdescriptByType(rec.type)
                    ' Offset by one text height from the first label, as in the straight girder
                    ' case.
                    AddArcFont(curFno + 3, rec, CadObj, tempPt1, Radius, StAng, EdAng, -FontSize + Ply * 2, PenCode)
                    '=============
                    CadObj.DeleteObject(curFno, curFid)
                    CadObj.DeleteObject(curFno + 1, curFid)
                    CadObj.DeleteObject(curFno + 2, curFid)
                    CadObj.DeleteObject(curFno + 3, curFid)
                Case "圈,反,过梁"
                    Dim Ltext As String = "", Rtext As String = "", qbltext As String = "", cptWidth As Integer = 0
                    Dim item As Integer = 0, qblItem As Integer = 0
                    If Not LayParamClass.Getlay_cpt_itemIds(rec.status, item, Nothing, Nothing, qblItem) Then Exit Sub
                    If Not LayParamClass.Getlay_cpt_property(item, Nothing, Ltext, Nothing, Rtext, Nothing, qbltext, cptWidth) Then Exit Sub
                    ' Same width lookup as the straight case; a zero width stops before any
                    ' change.
                    Dim Ply As Integer = GetQFGLWidth(curFno, curFid)
                    ' A zero width stops the edit here, before anything is added or deleted.
                    If Ply = 0 Then Exit Sub
                    Ply = Ply / 2
                    Dim retsuntion As Integer = LayParamClass.EditLayParam(CadObj, curFno, curFid, cptStPoint, cptEdPoint)
                    rec.fid = ProjFid.NextVal
                    rec.status = retsuntion
                    AddArc(curFno, rec, CadObj, tempPt1, Radius, StAng, EdAng, PenCode)
                    Dim UnionObjs(1) As PolyLineBlock, ps3() As PointDouble = Nothing, ps4() As PointDouble = Nothing
                    ComponentMath.GetArcTowPs(tempPt1, Radius - Ply, StAng, EdAng, ps3)
                    ComponentMath.GetArcTowPs(tempPt1, Radius + Ply, StAng, EdAng, ps4)
                    UnionObjs(0) = LineObj(ps3(0), ps4(0))
                    UnionObjs(1) = LineObj(ps3(1), ps4(1))
                    Dim UnionArcObjs(1) As ArcBlock, ArcOb1 As ArcBlock, ArcOb2 As ArcBlock
                    ArcOb1 = LayerObjectClass.ConstructGraphy(tempPt1, Radius - Ply, StAng, EdAng)
                    ArcOb2 = LayerObjectClass.ConstructGraphy(tempPt1, Radius + Ply, StAng, EdAng)
                    UnionArcObjs(0) = ArcOb1 : UnionArcObjs(1) = ArcOb2
                    AddUnion(curFno + 1, rec, CadObj, UnionObjs, UnionArcObjs, PenCode, calPenCode)
                    AddArcFont(curFno + 2, rec, CadObj, tempPt1, Radius, StAng, EdAng, Ply * 2, PenCode)
                    '=============
                    CadObj.DeleteObject(curFno, curFid)
                    CadObj.DeleteObject(curFno + 1, curFid)
                    CadObj.DeleteObject(curFno + 2, curFid)
                Case "基础"
                    Select Case DBOperationClass.GetClassName(rec.type)
                        Case "基础梁"
                            Dim Ply As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec.type))
                            ' Half the width is passed; EditBaseArcL edits the existing objects
                            ' and keeps the same id.
                            EditBaseArcL(tempPt1, Radius, StAng, EdAng, Ply / 2, curFno, curFid, rec.type)
                        Case "底板后浇带"
                            Dim Ply As Integer = LBQHJDClass.GetHJDWidth(DBOperationClass.GetPubId(rec.type))
                            Ply = Ply / 2
                            Dim retsuntion As Integer = LayParamClass.EditLayParam(CadObj, curFno, curFid, cptStPoint, cptEdPoint)
                            rec.fid = ProjFid.NextVal
                            rec.status = retsuntion
                            AddArc(curFno, rec, CadObj, tempPt1, Radius, StAng, EdAng, PenCode)
                            Dim UnionObjs(1) As PolyLineBlock, ps3() As PointDouble = Nothing, ps4() As PointDouble = Nothing
                            ComponentMath.GetArcTowPs(tempPt1, Radius - Ply, StAng, EdAng, ps3)
                            ComponentMath.GetArcTowPs(tempPt1, Radius + Ply, StAng, EdAng, ps4)
                            UnionObjs(0) = LineObj(ps3(0), ps4(0))
                            UnionObjs(1) = LineObj(ps3(1), ps4(1))
                            Dim UnionArcObjs(1) As ArcBlock, ArcOb1 As ArcBlock, ArcOb2 As ArcBlock
                            ArcOb1 = LayerObjectClass.ConstructGraphy(tempPt1, Radius - Ply, StAng, EdAng)
                            ArcOb2 = LayerObjectClass.ConstructGraphy(tempPt1, Radius + Ply, StAng, EdAng)
                            UnionArcObjs(0) = ArcOb1 : UnionArcObjs(1) = ArcOb2
                            AddUnion(curFno + 1, rec, CadObj, UnionObjs, UnionArcObjs, PenCode, calPenCode)
                            AddArcFont(curFno + 2, rec, CadObj, tempPt1, Radius, StAng, EdAng, Ply * 2, PenCode)
                            '=============
                            CadObj.DeleteObject(curFno, curFid)
                            CadObj.DeleteObject(curFno + 1, curFid)
                            CadObj.DeleteObject(curFno + 2, curFid)
                        ' The strip foundation's own class removes and redraws the arc version.
                        Case "条形基础(桩承台)"
                            Dim drawtt As New DrawTTJClass
                            drawtt.CadObj = CadObj
                            CType(drawtt, BaseClass).Delete(curFno, curFid)
                            drawtt.CopyDrawArcTTJ(curFno, tempPt1, Radius, StAng, EdAng, rec.type, rec.status)
                    End Select
                Case Else
                    rec.fid = ProjFid.NextVal
                    rec.type = 0
                    AddArc(curFno, rec, CadObj, tempPt1, Radius, StAng, EdAng, PenCode)
                    CadObj.DeleteObject(curFno, curFid)
            End Select
        End If
        ' Whatever branch ran, the preview is cleared and the tool goes back to picking with a
        ' fresh layer filter.
        DeleteTempDrawing()
        CadObj.Repaint(1)
        SetInitState()
    End Sub
    '=============
    Private Function GetQFGLWidth(ByVal fno As Integer, ByVal fid As Integer) As Integer
        ' Width of a ring, upturned or lintel beam: taken from its map data for one graph type, or
        ' from the wall that contains it.
        Dim rec As New GraphyRec
        CadObj.GetObjValue(fno, fid, rec)
        Dim Type As String = DBOperationClass.GetClassName(rec.type)
        Dim Tpye As Integer, Wfno As Integer, BWfid As Integer, WWidth As Integer
        ' Window sills use graph type 49 and other classes graph type 53 to decide whether the
        ' width comes from the map data.
        If Type = "窗台" Then '有MAP
            Tpye = DBOperationClass.GetGraphytypeByType(rec.type)
            If Tpye = 49 Then
                Dim WWidth1 As Integer = 0
                Dim PloyWidth() As Integer = Nothing
                DBOperationClass.GetMapInfoSize(rec.type, PloyWidth)
                ' The first entry of the map size data is taken as the width.
                Return PloyWidth(0)
            Else
                ' Otherwise the width is that of the wall containing the component; when no wall
                ' is found WWidth stays 0, which makes the callers stop.
                GetWallfid(fno, fid, Wfno, BWfid)
                GetWwidth(Wfno, BWfid, WWidth)
                Return WWidth
            End If
        Else '有MAP
            Dim Tpye1 As Integer
            Tpye1 = DBOperationClass.GetGraphytypeByType(rec.type)
            ' Same rule as for window sills, checked against graph type 53.
            If Tpye1 = 53 Then
                Dim WWidth1 As Integer = 0
                Dim PloyWidth() As Integer = Nothing
                DBOperationClass.GetMapInfoSize(rec.type, PloyWidth)
                Return PloyWidth(0)
            Else
                GetWallfid(fno, fid, Wfno, BWfid)
                GetWwidth(Wfno, BWfid, WWidth)
                Return WWidth
            End If
        End If
    End Function
    '=============
    Private Function GetWallfid(ByVal fno As Integer, ByVal fid As Integer, ByRef wfno As Integer, ByRef wfid As Integer) As Boolean
        Dim blocks() As Integer, Graphy As GraphicsBlock, graphy1 As GraphicsBlock, mbr As New MBRVar, qfno As Integer
        ' Looks for a wall that contains the given component, searching the wall layer inside the
        ' component's bounding rectangle.
        graphy = CadObj.GetObjValue(fno, fid)
        If graphy Is Nothing Then Return False
        LayerObjectClass.GetMbrValue(graphy, mbr)
        ' Maps the component's layer to the wall layer of the same paper.
        qfno = LayerObjectClass.Swalefno(fno, WallClass.QCNO)
        blocks = Nothing
        ' Only walls that touch the component's bounding rectangle are returned, which keeps the
        ' containment test below short.
        CadObj.GetLayerObj(qfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, blocks, True)
        If blocks Is Nothing Then Return False
        graphy1 = Nothing
        ' The first wall that contains the component wins; false when none does.
        For j As Integer = 0 To blocks.Length - 1
            graphy1 = CadObj.GetObjValue(qfno, blocks(j))
            If graphy1 Is Nothing Then Continue For
            If Not LayerObjectClass.WallContainGL(graphy1, graphy) Then Continue For
            wfno = qfno : wfid = blocks(j)
            Return True
        Next
        Return False
    End Function
    '=============
    Private Function GetWwidth(ByVal wfno As Integer, ByVal wfid As Integer, ByRef wwidth As Integer) As Boolean
        ' Reads the wall's record and takes the first map size entry as its width; false if the
        ' map data is empty.
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(wfno, wfid, rec)
        Dim wptArr() As Integer = Nothing
        Func.DBOperationClass.GetMapInfoSize(rec.type, wptArr)
        ' An empty or missing size list leaves wwidth unchanged.
        If wptArr Is Nothing OrElse wptArr.Length = 0 Then Return False
        wwidth = wptArr(0) : Return True '获取宽度
    End Function
    '=============
    Private Sub SetCptSelect(ByVal fnos() As Integer, ByVal fids() As Integer)
        ' Turns a pick on any layer of a component family into a selection of all that family's
        ' layers for the same id.
        If fnos Is Nothing Then Exit Sub
        If fids Is Nothing Then Exit Sub
        Dim paperid As Integer, tempFno As Integer
        ' Every selected entry is processed; when several match, curFno and curFid end up with the
        ' last matching entry.
        For i As Integer = 0 To fnos.Length - 1
            paperid = LayerObjectClass.GetPaperIdByFno(fnos(i))
            tempFno = LayerObjectClass.GetFNO(fnos(i))
            Select Case tempFno
                Case DrawJCLClass.JCLCNO, DrawJCLClass.JCLCNO1, DrawJCLClass.JCLFCNO '点构件
                    CadObj.AppendSelected(GetRealCNO(paperid, DrawJCLClass.JCLCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, DrawJCLClass.JCLCNO1), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, DrawJCLClass.JCLFCNO), CadObj.SelectFid(i), False)
                    ' curFno is always set to the family's first layer, so the +1..+3 offsets in
                    ' EditCptFun point at the outline, detail and label layers.
                    curFno = LayerObjectClass.Swalefno(fnos(i), DrawJCLClass.JCLCNO) : curFid = CadObj.SelectFid(i)
                Case WallClass.QCNO, WallClass.QCNO1, WallClass.QCNO2, WallClass.QFCNO  '墙柱
                    CadObj.AppendSelected(GetRealCNO(paperid, WallClass.QCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, WallClass.QCNO1), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, WallClass.QCNO2), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, WallClass.QFCNO), CadObj.SelectFid(i), False)
                    curFno = LayerObjectClass.Swalefno(fnos(i), WallClass.QCNO) : curFid = CadObj.SelectFid(i)
                Case GirderClass.LCNO, GirderClass.LCNO1, GirderClass.LFCNO '梁
                    CadObj.AppendSelected(GetRealCNO(paperid, GirderClass.LCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, GirderClass.LCNO1), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, GirderClass.LFCNO), CadObj.SelectFid(i), False)
                    curFno = LayerObjectClass.Swalefno(fnos(i), GirderClass.LCNO) : curFid = CadObj.SelectFid(i)
                Case QFGGirderClass.QFGLCNO, QFGGirderClass.QFGLCNO1, QFGGirderClass.QFGLFCNO '圈反过
                    CadObj.AppendSelected(GetRealCNO(paperid, QFGGirderClass.QFGLCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, QFGGirderClass.QFGLCNO1), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, QFGGirderClass.QFGLFCNO), CadObj.SelectFid(i), False)
                    curFno = LayerObjectClass.Swalefno(fnos(i), QFGGirderClass.QFGLCNO) : curFid = CadObj.SelectFid(i)
                Case LBQHJDClass.HJDCNO, LBQHJDClass.HJDCNO1, LBQHJDClass.HJDFCNO '梁板节点
                    CadObj.AppendSelected(GetRealCNO(paperid, LBQHJDClass.HJDCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, LBQHJDClass.HJDCNO1), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, LBQHJDClass.HJDFCNO), CadObj.SelectFid(i), False)
                    curFno = LayerObjectClass.Swalefno(fnos(i), LBQHJDClass.HJDCNO) : curFid = CadObj.SelectFid(i)
                Case dbhjdClass.HJDCNO, dbhjdClass.HJDCNO1, dbhjdClass.HJDFCNO  '底板后浇带
                    CadObj.AppendSelected(GetRealCNO(paperid, dbhjdClass.HJDCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, dbhjdClass.HJDCNO1), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, dbhjdClass.HJDFCNO), CadObj.SelectFid(i), False)
                    curFno = LayerObjectClass.Swalefno(fnos(i), dbhjdClass.HJDCNO) : curFid = CadObj.SelectFid(i)
                Case BaseClass.TJCNO, BaseClass.TJCNO1, BaseClass.TJCNO2, BaseClass.TJFCNO  '条形基础(桩承台)
                    CadObj.AppendSelected(GetRealCNO(paperid, BaseClass.TJCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, BaseClass.TJCNO1), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, BaseClass.TJCNO2), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, BaseClass.TJFCNO), CadObj.SelectFid(i), False)
                    curFno = LayerObjectClass.Swalefno(fnos(i), BaseClass.TJCNO) : curFid = CadObj.SelectFid(i)
                Case YXClass.YXCNO, YXClass.YXCNO1, YXClass.YXFCNO '腰线
                    CadObj.AppendSelected(GetRealCNO(paperid, YXClass.YXCNO), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, YXClass.YXCNO1), CadObj.SelectFid(i), False)
                    CadObj.AppendSelected(GetRealCNO(paperid, YXClass.YXFCNO), CadObj.SelectFid(i), False)
                    curFno = LayerObjectClass.Swalefno(fnos(i), YXClass.YXCNO) : curFid = CadObj.SelectFid(i)
                ' Auxiliary components have a single layer, so only that layer is added.
                Case AssistanCPTClass.ACNO
                    CadObj.AppendSelected(GetRealCNO(paperid, AssistanCPTClass.ACNO), CadObj.SelectFid(i), False)
                    curFno = LayerObjectClass.Swalefno(fnos(i), AssistanCPTClass.ACNO) : curFid = CadObj.SelectFid(i)
            End Select
        Next
    End Sub
    '========================
    Private Function GetGirderWidth(ByVal pubid As Integer) As Integer
        ' Full girder width from the first entry of the map data for the pub id, or 0 when there
        ' is none.
        Dim reboundArr() As Integer = Nothing
        DBOperationClass.GetMapInfoById(pubid, reboundArr)
        If reboundArr Is Nothing Then Return 0
        Return reboundArr(0)
    End Function
    '========================
    '梁获取偏离中心线的PS
    Public Sub GetGirderPs(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal width As Integer, ByRef MidGirderPs() As PointDouble, ByRef FillGirderPs() As PointDouble)
        ' Mid holds the two centreline ends; Fill is a closed five-point outline whose last point
        ' repeats the first.
        ReDim MidGirderPs(1) : ReDim FillGirderPs(4)
        MidGirderPs(0) = pt1 : MidGirderPs(1) = pt2
        Dim h1(1), h2(1) As PointDouble
        h1(0) = pt1 : h1(1) = pt2
        h2(0) = pt1 : h2(1) = pt2
        ' Both copies of the centreline are moved across it, one by +width and one by -width, so
        ' the outline is 2*width wide.
        MathClass.MoveByCross(h1(0), h1(1), width)
        MathClass.MoveByCross(h2(0), h2(1), -width)
        ' Order: first side start, first side end, second side end, second side start, back to the
        ' start; for (0,0)-(1000,0) with width 100 the corners lie 100 on each side of the axis.
        FillGirderPs(0) = h1(0) : FillGirderPs(1) = h1(1) : FillGirderPs(2) = h2(1) : FillGirderPs(3) = h2(0) : FillGirderPs(4) = h1(0)
    End Sub
    '========================
    Public Sub EditBaseArcL(ByVal Originpt As PointDouble, ByVal Radius As Double, ByVal startAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        '编辑构件
        Dim TextOb As TextObjectBlock, Retsution As Integer = EditJCLParam(fno, fid)
        ' The existing id is kept, so the objects are edited in place; the status is the new
        ' layout parameter row.
        Dim Line() As PolyLineBlock, Graphy As New GraphyRec
        Graphy.fid = fid : Graphy.type = type
        Graphy.status = Retsution : Graphy.caption = DBOperationClass.GetNameByType(type)
        '上面的编辑画弧
        EditArc(fno, Graphy, CadObj, Originpt, Radius, startAngle, EndAngle)
        '下面的线编辑
        ReDim Line(1) : Dim temp1(), temp2() As PointDouble : temp1 = Nothing : temp2 = Nothing
        ' Ply here is the half width, so the inner and outer arcs are Radius - Ply and Radius +
        ' Ply.
        ComponentMath.GetArcTowPs(Originpt, Radius - Ply, startAngle, EndAngle, temp1) '得到Ply1矩形中间的宽度
        '=============
        ComponentMath.GetArcTowPs(Originpt, Radius + Ply, startAngle, EndAngle, temp2)
        Line(0) = LineObj(temp1(0), temp2(0))
        Line(1) = LineObj(temp1(1), temp2(1))
        '生成弧
        Dim UnionArcObjs(1) As ArcBlock
        UnionArcObjs(0) = ArcObj(Originpt, Radius - Ply, startAngle, EndAngle) '生成弧
        UnionArcObjs(1) = ArcObj(Originpt, Radius + Ply, startAngle, EndAngle) '生成弧
        EditUnion(fno + 1, Graphy, CadObj, Line, UnionArcObjs)
        '编辑文字
        TextOb = New TextObjectBlock
        TextOb.TextStr = Graphy.caption : TextOb.TextSize = FontSize
        ' The name label is placed 200 + Ply from the arc.
        CalcArcLabPos(TextOb, Originpt, Radius, startAngle, EndAngle, FontSize, 200 + Ply) '得到文字的中心位置
        CadObj.EditObject(fno + 2, Graphy.fid, TextOb, Graphy)
        Graphy.caption = DBOperationClass.GetdescriptByType(Graphy.type)
        TextOb.TextStr = Graphy.caption
        ' The description label sits one text height closer than the name label.
        CalcArcLabPos(TextOb, Originpt, Radius, startAngle, EndAngle, FontSize, -FontSize + 200 + Ply) '得到钢筋排列的位置
        CadObj.EditObject(fno + 3, Graphy.fid, TextOb, Graphy)
    End Sub
    '========================
    '基础梁
    Public Sub EditBaseL(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        ' Edits a foundation beam in place under the same id, after creating a new layout
        ' parameter row.
        Dim retsution As Integer = EditJCLParam(fno, fid)
        '获取属性信息
        Dim rec As New GraphyRec
        rec.fid = fid : rec.type = type : rec.status = retsution
        rec.caption = DBOperationClass.GetNameByType(type)
        EditLine(fno, rec, CadObj, ps1(0), ps1(1))
        EditLines(fno + 1, rec, CadObj, ps2)
        ' The label width is the distance from outline point 1 to point 2, which is the full width
        ' (2*half width) from GetGirderPs.
        EditLineFont(fno + 2, rec, CadObj, ps1(0), ps1(1), ComponentMath.CalcDistance(ps2(1), ps2(2)))
        rec.caption = DBOperationClass.GetdescriptByType(type)
        ' The second label sits one text height closer, rounded to Integer.
        EditLineFont(fno + 3, rec, CadObj, ps1(0), ps1(1), -FontSize + CInt(ComponentMath.CalcDistance(ps2(1), ps2(2))))
    End Sub
    '========================
    Private Function GetArcAngleByLength(ByVal Radius As Double, ByVal Length As Integer) As Double
        ' Arc length to degrees: Length*360/(2πR); R=1000 and Length=1000 give about 57.3 degrees.
        Return Length * 360 / (2 * Radius * Math.PI)
    End Function
    Private Function EditGirderParam(ByVal fno As Integer, ByVal fid As Integer) As Integer
        '获取钢筋属性信息信息
        Dim rec As New GraphyRec, retsution As Integer, item As Integer, qbltext As Integer
        CadObj.GetRecByfid(fno, fid, rec)
        item = 0 : qbltext = 0
        LayParamClass.Getlay_cpt_itemIds(rec.status, item, Nothing, Nothing, qbltext)
        ' The new row takes the next free id, so the old row stays for the old object.
        retsution = LayParamClass.GetLay_cpt_itemNextId
        ' The item and the last id are copied; the two middle values are set to 0.
        LayParamClass.Insertlay_cpt_item(retsution, item, 0, 0, qbltext)
        Return retsution
    End Function
    Private Function EditJCLParam(ByVal fno As Integer, ByVal fid As Integer) As Integer
        '获取钢筋属性信息信息
        Dim rec As New GraphyRec, retsution As Integer, item As Integer, qbltext As Integer
        CadObj.GetRecByfid(fno, fid, rec)
        item = 0 : qbltext = 0
        LayParamClass.Getlay_cpt_itemIds(rec.status, item, Nothing, Nothing, qbltext)
        retsution = LayParamClass.GetLay_cpt_itemNextId
        LayParamClass.Insertlay_cpt_item(retsution, item, 0, 0, qbltext)
        Return retsution
    End Function
End Class
