' Adds insulation markings to beam edges in a CAD view, in one of two modes chosen by the shared
' Style value. In mode 1 the user picks an existing edge polyline or arc from three selectable
' layers. The pick is checked for overlap with existing insulation, then copied onto the
' insulation layer with a triangle marker and text. In mode 2 the user clicks out a chain of
' straight segments, switching to three-point arcs with the A key, and MouseMove previews them; a
' right click writes each one as its own record. Marker geometry passes through the shared
' IntWallLabPs array, which each label routine fills just before AddLines and the text placement
' read it.
Imports Func
Imports CadLib
Public Class GirderBWClass
    Inherits BaoWenClass
    ''' <summary>
    ''' Straight segments clicked in drawing mode, in real coordinates; grown one slot per click and
    ''' written to layers only on right click.
    ''' </summary>
    Private lineObjs() As LineShape = Nothing
    ''' <summary>
    ''' Arcs completed in drawing mode as centre, radius and start/end angles, kept until right
    ''' click like lineObjs.
    ''' </summary>
    Private ArcObjs() As ArcShape = Nothing
    ''' <summary>
    ''' 0 while clicks add straight segments, 1 from the A key until the arc's third point is taken.
    ''' </summary>
    Private state As Integer = 0
    ''' <summary>
    ''' Pending arc points: Nothing before the first arc click, two entries after it, three just
    ''' before the circle is solved.
    ''' </summary>
    Private ps() As PointDouble = Nothing
    ''' <summary>
    ''' Set by the first left click in drawing mode so MouseMove draws nothing before a point
    ''' exists.
    ''' </summary>
    Private MouseMoveFlag As Boolean = False
    ''' <summary>
    ''' True between the first and third arc points; it selects the rubber-band arc preview in
    ''' MouseMove.
    ''' </summary>
    Private MouseMoveArc As Boolean = False
    Private Msg As String = ""
    ''' <summary>
    ''' Shared across instances and read after the dialog in Init: 1 picks existing edges, 2 draws
    ''' new ones; with other values the click and key handlers do nothing.
    ''' </summary>
    Public Shared Style As Integer = 0
    Public Sub New()

    End Sub
    Public Overrides Sub Init()
        ' Init stops when there is no current component row or the dialog is not confirmed;
        ' KeyPress(0) resets state only when Style is 1.
        If Not IsCurRow() Then
            MsgBox("请先添加构件")
            KeyPress(0)
            Exit Sub
        End If
        InitLayer("墙体保温")
        If LBWdlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
            KeyPress(0)
            Exit Sub
        End If
        If Style = 1 Then
            SetLayInitState()
            CadObj.Repaint(1)
        ElseIf Style = 2 Then
            SetDrawInitState()
            CadObj.Repaint(1)
        End If
    End Sub

    ''' <summary>
    ''' In mode 1 any key restarts selection; in mode 2 only Esc (27) resets, and 97 or 65 (a or A)
    ''' makes the next clicks arc input.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If Style = 1 Then
            ResetState()
            CadObj.Repaint(1)
        ElseIf Style = 2 Then
            If key = 27 Then
                ResetState()
                CadObj.Repaint(1)
                Exit Sub
            End If
            If key = 97 Or key = 65 Then
                state = 1
            End If
        End If
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Style = 1 Then
            KeyPress(0)
        ElseIf Style = 2 Then
            ' With at most one trace point a right click acts as Esc; otherwise every collected
            ' segment and arc is written with the current type and a fresh drawing starts.
            If CadObj.TraceReal.Length <= 1 Then
                KeyPress(27)
                Exit Sub
            End If
            CadObj.NewStep()
            DrawDeco(Me.GetCurType)
            SetDrawInitState()
            CadObj.Repaint(1)
        End If
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Style = 1 Then
            Dim Graphy As GraphicsBlock = Nothing
            ' Only the first selected object is used, passed to GetPartObj with the first trace
            ' point.
            CadObj.GetSelectedObj()
            If Not CadObj.SelectFid Is Nothing AndAlso CadObj.SelectFid.Length > 0 Then
                If Not GetPartObj(CadObj.SelectFno(0), CadObj.SelectFid(0), CadObj.TraceReal(0), Graphy) Then Exit Sub
                ' An overlapping pick shows a message and restarts selection without adding
                ' anything.
                If IsCoincide(Graphy) Then
                    MsgBox("布装饰重合！")
                    SetLayInitState()
                    Exit Sub
                End If
                CadObj.NewStep()
                ApendLabGirderBW(Graphy, CadObj.SelectFno(0), CadObj.SelectFid(0), Me.GetCurType)
            End If
            SetLayInitState()
            CadObj.Repaint(1)
        ElseIf Style = 2 Then
            MouseMoveFlag = True
            If state = 0 Then '画直线
                CadObj.SetTipInfo(TipType.condition_input, "", "")
                CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")

                ' The first click only starts the chain; each later click adds a segment from the
                ' previous trace point to the new one, so trace A,B,C yields A-B then B-C.
                If CadObj.TraceReal.Length = 1 Then Exit Sub

                If lineObjs Is Nothing Then
                    ReDim lineObjs(0)
                Else
                    ReDim Preserve lineObjs(lineObjs.Length)
                End If
                lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            Else '画圆弧
                If CadObj.TraceReal.Length = 1 Then Exit Sub
                CadObj.SetTipInfo(TipType.condition_input, "", "")
                ' First arc click: the previous trace point and the new one become the first two
                ' arc points, and the preview starts.
                If ps Is Nothing Then
                    ReDim ps(1)
                    ps(0) = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                    ps(1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    MouseMoveArc = True
                    Exit Sub
                End If
                ReDim Preserve ps(2)
                ps(2) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                ' Line input is restored before the circle is solved, so a failed solve also drops
                ' the pending points and continues with straight segments.
                state = 0
                MouseMoveArc = False
                Dim cp As PointDouble = New PointDouble() : cp = Nothing
                Dim r As Double = 0
                Dim ba As Double = 0
                Dim ea As Double = 0
                ' ThreeEnsureCircle returns centre, radius and begin/end angles through ByRef
                ' arguments; when it returns False no arc is stored.
                If Not ComponentMath.ThreeEnsureCircle(ps(0), ps(1), ps(2), cp, r, ba, ea) Then ps = Nothing : Exit Sub
                If ArcObjs Is Nothing Then
                    ReDim ArcObjs(0)
                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)
                End If
                ArcObjs(ArcObjs.Length - 1).OriginPt = cp
                ArcObjs(ArcObjs.Length - 1).Radius = r
                ArcObjs(ArcObjs.Length - 1).StartAngle = ba
                ArcObjs(ArcObjs.Length - 1).EndAngle = ea
                ps = Nothing
            End If
        End If
    End Sub

    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If Not MouseMoveFlag Then Exit Sub
        ' Every collected segment and arc is redrawn in screen coordinates on each move, followed
        ' by the rubber band.
        If Not lineObjs Is Nothing Then
            For i = 0 To lineObjs.Length - 1
                Dim ps As PointDouble = CadObj.RealToSrc(lineObjs(i).Pt1)
                Dim pt2 As PointDouble = CadObj.RealToSrc(lineObjs(i).pt2)
                ComponentMath.DrawLine(ps, pt2, CadObj, False)
            Next
        End If
        If Not ArcObjs Is Nothing Then
            For i = 0 To ArcObjs.Length - 1
                Dim ori As PointDouble = CadObj.RealToSrc(ArcObjs(i).OriginPt)
                ' The screen radius is the distance from the converted centre to a converted point
                ' at the start angle, so it follows the view scale; the angles are passed
                ' unchanged.
                Dim p2 As PointDouble = ComponentMath.GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                p2 = CadObj.RealToSrc(p2)
                Dim r As Double = ComponentMath.CalcDistance(p2, ori)
                Dim ba As Double = 0
                Dim ea As Double = 0
                ComponentMath.DrawArc(ori, r, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, CadObj, False)
            Next
        End If
        If state = 1 And MouseMoveArc Then '画弧
            ' The arc preview fits a circle through the third-last and second-last trace points
            ' and the cursor.
            If CadObj.TraceReal.Length < 3 Then Exit Sub
            Dim cp As PointDouble = New PointDouble() : cp = Nothing
            Dim r As Double = 0
            Dim ba As Double = 0
            Dim ea As Double = 0
            If Not ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.SrcToReal(p), cp, r, ba, ea) Then Exit Sub
            Dim pp As PointDouble = New PointDouble() : pp = Nothing
            ' A point r to the left of the centre is converted along with the centre to get the
            ' screen radius.
            pp.X = cp.X - r
            pp.Y = cp.Y
            cp = CadObj.RealToSrc(cp)
            pp = CadObj.RealToSrc(pp)
            r = ComponentMath.CalcDistance(pp, cp)
            ComponentMath.DrawArc(cp, r, ba, ea, CadObj, False)
        Else '画直线
            If CadObj.TraceReal.Length < 1 Then Exit Sub
            Dim pt1 As PointDouble = CadObj.RealToSrc(CadObj.TraceReal(CadObj.TraceReal.Length - 1))
            Dim pt As PointDouble = New PointDouble(p.X, p.Y)
            ComponentMath.DrawLine(pt1, pt, CadObj, False)
        End If

    End Sub

    ''' <summary>
    ''' Removes temporary drawing, clears state and restores the current floor's layer visibility
    ''' when the tool is left.
    ''' </summary>
    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        SetCurFloorLayerVisible()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Each collected line and arc becomes a separate record with its own fid; nothing is written
    ''' when both lists are empty.
    ''' </summary>
    Private Sub DrawDeco(ByVal type As Integer)
        If Not lineObjs Is Nothing Then
            For i = 0 To lineObjs.Length - 1
                DrawLineDeco(lineObjs(i).Pt1, lineObjs(i).pt2, type)
            Next
        End If
        If Not ArcObjs Is Nothing Then
            For i = 0 To ArcObjs.Length - 1
                DrawArcDeco(ArcObjs(i).OriginPt, ArcObjs(i).Radius, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, type)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Writes arc, marker lines and arc text to three layers under one new record; GetArcWallLabPs
    ''' must run first because AddLines reads the IntWallLabPs it fills.
    ''' </summary>
    Private Sub DrawArcDeco(ByVal ori As PointDouble, ByVal r As Double, ByVal sAng As Double, ByVal eAng As Double, ByVal type As Integer)
        Dim pencode As Integer, status As Integer = LayParamClass.ApendLayParam
        Dim Graphy As New GraphyRec
        Graphy.fid = ProjFid.NextVal : Graphy.type = type : Graphy.status = status : Graphy.caption = DBOperationClass.GetNameByType(type)
        pencode = DBOperationClass.GetLayPenCode(type)
        GetArcWallLabPs(ori, r, sAng, eAng)
        AddArc(RealBWCNO, Graphy, CadObj, ori, r, sAng, eAng, pencode)
        AddLines(RealBWLabCNO, Graphy, CadObj, IntWallLabPs, pencode, 0)
        AddArcFont(RealBWFCNO, Graphy, CadObj, ori, r, sAng, eAng, 0, pencode)
    End Sub
    ''' <summary>
    ''' Same three layers as DrawArcDeco for a straight segment, with GetLineWallLabPs filling
    ''' IntWallLabPs before AddLines.
    ''' </summary>
    Private Sub DrawLineDeco(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        Dim pencode As Integer, status As Integer = LayParamClass.ApendLayParam
        Dim Graphy As New GraphyRec
        Graphy.fid = ProjFid.NextVal : Graphy.type = type : Graphy.status = status : Graphy.caption = DBOperationClass.GetNameByType(type)
        pencode = DBOperationClass.GetLayPenCode(type)
        GetLineWallLabPs(pt1, pt2)
        AddLines(RealBWLabCNO, Graphy, CadObj, IntWallLabPs, pencode, 0)
        AddLine(RealBWCNO, Graphy, pt1, pt2, pencode)
        AddFont(RealBWFCNO, Graphy, CadObj, pt1, pt2, pencode)
    End Sub

    ''' <summary>
    ''' Copies a picked edge onto the insulation layer under a new record and adds its marker and
    ''' text; Nothing input is ignored, and any block that is not a polyline is cast to ArcBlock.
    ''' </summary>
    Public Sub ApendLabGirderBW(ByVal Graphy As GraphicsBlock, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        If Graphy Is Nothing Then Exit Sub
        Dim status As Integer = LayParamClass.ApendLayParam
        Dim newRow As New GraphyRec
        newRow.fid = ProjFid.NextVal : newRow.type = type : newRow.status = status : newRow.caption = DBOperationClass.GetNameByType(newRow.type)
        Dim pencode As Integer = DBOperationClass.GetLayPenCode(newRow.type)
        If TypeOf (Graphy) Is PolyLineBlock Then
            GetLineGirderLabPs(fno, fid, Graphy)
            AddLines(RealBWLabCNO, newRow, CadObj, IntWallLabPs, pencode, 0)
            ' The picked polyline object itself gets the new pen code and is added.
            Graphy.PenCode = pencode
            AddGraphy(Graphy, RealBWCNO, newRow)
        Else
            With CType(Graphy, ArcBlock)
                ' ArcBlock angles are mirrored and swapped: StartAng 30 and EndAng 120 give an arc
                ' from 240 to 330.
                AddArc(RealBWCNO, newRow, CadObj, ComponentMath.GetOriginPtByMbr(Graphy.DblMbr), ComponentMath.GetRadiusByMbr(Graphy.DblMbr), 360 - .EndAng, 360 - .StartAng, pencode)
            End With
            GetArcGirderLabPs(fid, Graphy)
            AddLines(RealBWLabCNO, newRow, CadObj, IntWallLabPs, pencode, 0)
        End If
        Dim FontPos() As PointDouble
        ReDim FontPos(1)
        FontPos(0) = IntWallLabPs(1)
        ' The text starts at the marker's first base point, with a second point from GetExtendPt
        ' using both base points and 400, and is turned by the angle from the base midpoint to the
        ' apex.
        FontPos(1) = ComponentMath.GetExtendPt(IntWallLabPs(1), IntWallLabPs(2), 400)
        Dim cordAng As Double = ComponentMath.GetLineAngle(New PointDouble With {.X = (IntWallLabPs(1).X + IntWallLabPs(2).X) / 2, .Y = (IntWallLabPs(1).Y + IntWallLabPs(2).Y) / 2}, IntWallLabPs(0))
        AddPosFont(RealBWFCNO, newRow, CadObj, FontPos(0), FontPos(1), cordAng, pencode)
    End Sub

    ''' <summary>
    ''' Builds a closed triangle marker in IntWallLabPs with its apex at the midpoint of the picked
    ''' edge, turned by the direction across a reference polyline.
    ''' </summary>
    Private Sub GetLineGirderLabPs(ByVal fno As Integer, ByVal Fid As Integer, ByVal graphy As GraphicsBlock)
        Dim ccp As PointDouble
        Dim ps As PointDouble = Nothing, pe As PointDouble = Nothing
        Dim cpos As PointDouble
        Dim Cordpos As PointDouble
        Dim Cordangle As Double
        Dim pline As New PolyLineBlock
        Dim i As Integer
        ' FNO 401 or 402 use the picked block as the reference; other layers read the polyline
        ' with the same fid from layer fno-1.
        If LayerObjectClass.GetFNO(fno) = 401 Or LayerObjectClass.GetFNO(fno) = 402 Then
            pline = graphy
        Else
            CadObj.GetObjValue(pline, fno - 1, Fid)
        End If

        If pline Is Nothing Then Exit Sub
        If pline.ps Is Nothing Then Exit Sub
        ' The reference point is the midpoint of the reference polyline's first segment, rounded
        ' to whole units.
        ccp.X = CInt((pline.ps(0).X + pline.ps(1).X) / 2)
        ccp.Y = CInt((pline.ps(0).Y + pline.ps(1).Y) / 2)

        Cordangle = ComponentMath.GetLineAngle(pline.ps(0), pline.ps(1))
        graphy.GetBegEndPoint(ps, pe)
        cpos.X = (ps.X + pe.X) / 2
        cpos.Y = (ps.Y + pe.Y) / 2
        Cordpos = New PointDouble : Cordpos = Nothing
        ' A point 1000 away on the perpendicular through ccp defines a line whose intersection
        ' with the picked edge gives the foot; the marker angle is the direction from ccp to that
        ' foot plus 90.
        Cordpos = ComponentMath.GetExtendPt(ccp, Cordangle + 90, 1000)
        Cordpos = ComponentMath.GetTowLineIntersecPt(Cordpos, ccp, ps, pe)
        Cordangle = ComponentMath.GetLineAngle(ccp, Cordpos) + 90
        IntWallLabPs(0) = cpos
        ' Unrotated base corners lie 100 to either side and 200*cos(30°)≈173 above the apex: apex
        ' (0,0) gives (-100,173) and (100,173).
        IntWallLabPs(1).X = cpos.X - 100
        IntWallLabPs(1).Y = CInt(cpos.Y + 200 * System.Math.Cos(Math.PI / 6))
        IntWallLabPs(2).X = cpos.X + 100
        IntWallLabPs(2).Y = CInt(cpos.Y + 200 * System.Math.Cos(Math.PI / 6))
        IntWallLabPs(3) = IntWallLabPs(0)
        ' Only the inner points turn about the apex; the first and closing points stay on it.
        For i = 1 To IntWallLabPs.Length - 2
            ComponentMath.RotatePoint(IntWallLabPs(i), Cordangle, IntWallLabPs(0))
        Next
    End Sub
    ''' <summary>
    ''' Builds the arc marker, flipping it by comparing the picked arc's radius with that of the
    ''' same-fid arc on the girder layer of the current floor's type-2 paper.
    ''' </summary>
    Private Sub GetArcGirderLabPs(ByVal fid As Integer, ByVal Graphy As GraphicsBlock)
        Dim AngleFlag As Double
        Dim ArcObj As New ArcBlock
        GetArcObj(ArcObj, fno, fid)
        Dim ps As PointDouble, pe As PointDouble : ps = Nothing : pe = Nothing
        Graphy.GetBegEndPoint(ps, pe)
        Dim cpos As PointDouble
        cpos = New PointDouble
        ' The apex is the midpoint of the chord between the arc's begin and end points, not a
        ' point on the arc.
        cpos.X = (ps.X + pe.X) / 2
        cpos.Y = (ps.Y + pe.Y) / 2
        Dim flag As Integer = 0
        Dim curR As Double = ComponentMath.GetRadiusByMbr(ArcObj.DblMbr)
        Dim layno As Integer
        layno = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim paperid As Integer
        paperid = PaperClass.GetPaperId(2, layno)
        Dim cno As Integer = GetRealCNO(paperid, GirderClass.LCNO) '获取图纸上，相同形状的CNO
        GetArcObj(ArcObj, cno, fid)
        Dim ro As Double = ComponentMath.GetRadiusByMbr(ArcObj.DblMbr)
        ' A larger radius than the reference gives flag -1, placing the base below the apex before
        ' rotation; otherwise it is above.
        If curR > ro Then
            flag = -1
        Else
            flag = 1
        End If
        IntWallLabPs(0) = cpos
        IntWallLabPs(1).X = cpos.X - 100
        IntWallLabPs(1).Y = cpos.Y + 200 * System.Math.Cos(Math.PI / 6) * flag
        IntWallLabPs(2).X = cpos.X + 100
        IntWallLabPs(2).Y = cpos.Y + 200 * System.Math.Cos(Math.PI / 6) * flag
        IntWallLabPs(3) = IntWallLabPs(0)
        AngleFlag = 0
        ' The turn is the angle from the apex to the reference arc's centre minus 270, so a centre
        ' at 270 degrees leaves the triangle unrotated.
        AngleFlag = ComponentMath.GetLineAngle(cpos, ComponentMath.GetOriginPtByMbr(ArcObj.DblMbr)) - 270
        For i = 1 To IntWallLabPs.Length - 2
            ComponentMath.RotatePoint(IntWallLabPs(i), AngleFlag, IntWallLabPs(0))
        Next
    End Sub

    ''' <summary>
    ''' Limits selection to three layers, two from the current floor's type-2 paper and one from its
    ''' type-3 paper, then clears the selection and prompts for an edge.
    ''' </summary>
    Private Sub SetLayInitState()
        ReDim CNOArry(2)
        Dim layno As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim paperid As Integer
        paperid = PaperClass.GetPaperId(2, layno) '2保温,传入任意一个图纸类型
        CNOArry(0) = GetRealCNO(paperid, GirderClass.LCNO1)
        CNOArry(1) = GetRealCNO(paperid, BoardClass.PBCNO)
        paperid = PaperClass.GetPaperId(3, layno)
        CNOArry(2) = GetRealCNO(paperid, QFGGirderClass.QFGLCNO1)
        CadObj.SetTool(ToolInfo.selection, CNOArry, True)
        CadObj.SetTipInfo(TipType.selection, "请选择边线", "")
        CadObj.SetStatusTip("请选择边线")
        CadObj.SetCursor(CursorType.Select)
        CadObj.ClearSelected(True)
    End Sub

    ''' <summary>
    ''' Discards collected segments, arcs, pending arc points and the trace, returning to line input
    ''' with a draw cursor.
    ''' </summary>
    Private Sub SetDrawInitState()
        lineObjs = Nothing
        ArcObjs = Nothing
        ps = Nothing
        state = 0 : MouseMoveArc = False
        Msg = ""
        CadObj.SetTool(ToolInfo.draw, Nothing, True)
        CadObj.SetTipInfo(TipType.point_input, "", "")
        CadObj.SetCursor(CursorType.draw)
        CadObj.ResetTracePS()
        DeleteTempDrawing()
        CadObj.SetStatusTip("")
    End Sub

    ''' <summary>
    ''' True only when the record for fno and fid has a type other than 0 or -1 whose class type
    ''' name equals the beam string.
    ''' </summary>
    Private Function IsGirder(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim Graphy As New GraphyRec
        Dim ClassType As String
        CadObj.GetRecByfid(fno, fid, Graphy)
        If Graphy.type = 0 Then Return False
        If Graphy.type = -1 Then Return False
        ClassType = DBOperationClass.GetClassTypeName(Graphy.type)
        If ClassType = "梁" Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reports overlap when an object of the same shape already lies on the insulation layer within
    ''' the picked edge's bounding rectangle; arcs must also lie on each other by IsArcOnArc.
    ''' </summary>
    Private Function IsCoincide(ByVal TempGraphy As GraphicsBlock) As Boolean
        If TempGraphy Is Nothing Then Return False
        Dim pline As New PolyLineBlock
        Dim mbr As New MBRVar
        Dim TempGraphics() As GraphicsBlock = Nothing
        Dim Wallpencode As Integer
        Dim pencode As Integer
        ' Each match also needs the current type to share the pen code of the beam-insulation
        ' type, so other types never report overlap.
        Wallpencode = DBOperationClass.GetLayPenCode("梁保温")
        pencode = DBOperationClass.GetLayPenCode(GetCurType)
        If TypeOf (TempGraphy) Is PolyLineBlock Then
            pline = CType(TempGraphy, PolyLineBlock)
            LayerObjectClass.GetMbrValue(pline.ps, mbr)
            LayerObjectClass.GetGraphyByMBR(CadObj, mbr, RealBWCNO, TempGraphics)
            If TempGraphics IsNot Nothing Then
                For Each G1 As GraphicsBlock In TempGraphics
                    If TypeOf (G1) Is PolyLineBlock AndAlso LayerObjectClass.IsSameGraphy(TempGraphy, G1) AndAlso Wallpencode = pencode Then
                        Return True
                    End If
                Next
            End If
        Else
            Dim arc1 As New ArcBlock
            arc1 = CType(TempGraphy, ArcBlock)
            ' The bounding rectangle uses the same mirrored, swapped angles as ApendLabGirderBW,
            ' matching how the arc is stored.
            LayerObjectClass.GetMbrValue(ComponentMath.GetOriginPtByMbr(arc1.DblMbr), ComponentMath.GetRadiusByMbr(arc1.DblMbr), 360 - arc1.EndAng, 360 - arc1.StartAng, mbr)
            LayerObjectClass.GetGraphyByMBR(CadObj, mbr, RealBWCNO, TempGraphics)
            If TempGraphics IsNot Nothing Then
                For Each G1 As GraphicsBlock In TempGraphics
                    If TypeOf (G1) Is ArcBlock Then
                        Dim arc2 As New ArcBlock
                        arc2 = G1
                        If ComponentMath.IsArcOnArc(ComponentMath.GetOriginPtByMbr(arc1.DblMbr), ComponentMath.GetRadiusByMbr(arc1.DblMbr), 360 - arc1.EndAng, 360 - arc1.StartAng, ComponentMath.GetOriginPtByMbr(arc2.DblMbr), ComponentMath.GetRadiusByMbr(arc2.DblMbr), 360 - arc2.EndAng, 360 - arc2.StartAng) AndAlso LayerObjectClass.IsSameGraphy(TempGraphy, G1) AndAlso Wallpencode = pencode Then
                            Return True
                        End If
                    End If
                Next
            End If
        End If

        Return False
    End Function
End Class
