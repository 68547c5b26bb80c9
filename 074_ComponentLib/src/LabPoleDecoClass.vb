' Adds decoration marks to pole edges. The shared Style selects one of two modes. In mode 1 the
' user picks existing pole edge objects, and a right click turns each one into decoration records.
' In mode 2 the user traces new lines and three-point arcs with left clicks; these collect in
' lineObjs and ArcObjs, MouseMove previews them, and a right click commits them through
' DrawIntWall. Each record gets a new fid and is written three times: the geometry to RealZSCNO, a
' leader-and-circle label to RealZSLabCNO and its text to RealZSFCNO.
Imports CadLib
Imports Func
Imports Func.ComponentMath
Imports System.Drawing
Imports System.Windows.Forms

Public Class LabPoleDecoClass
    Inherits DecorateClass
    ''' <summary>
    ''' Paper id that SetInitState resolves; RightClick reads pole objects from it, so mode 1 needs
    ''' SetInitState to have run first.
    ''' </summary>
    Private PolePaper As Integer = 0
    ''' <summary>
    ''' Shared by every instance and read after the dialog closes; only values 1 and 2 have any
    ''' effect, and any other value leaves the tool idle.
    ''' </summary>
    Public Shared Style As Integer = 0
    ''' <summary>
    ''' Straight segments traced in mode 2, one per click after the first.
    ''' </summary>
    Private lineObjs() As LineShape = Nothing
    ''' <summary>
    ''' Arcs built from three clicks each in mode 2; MouseMove uses their start and end angles for
    ''' the preview, but DrawIntWall draws full circles.
    ''' </summary>
    Private ArcObjs() As ArcShape = Nothing
    ''' <summary>
    ''' At 0 a click adds a straight segment; any other value sends clicks to the arc branch of
    ''' LeftClick, and 1 also enables the arc preview.
    ''' </summary>
    Private state As Integer = 0
    ''' <summary>
    ''' Arc points being collected: two after the first arc click, three after the second, then
    ''' reset to Nothing.
    ''' </summary>
    Private ps() As PointDouble = Nothing
    ''' <summary>
    ''' Stays False until the first mode 2 click, so MouseMove draws nothing before any point
    ''' exists.
    ''' </summary>
    Private MouseMoveFlag As Boolean = False
    ''' <summary>
    ''' Set once two arc points are held, which switches MouseMove from the rubber-band line to the
    ''' three-point arc preview.
    ''' </summary>
    Private MouseMoveArc As Boolean = False
    Private Msg As String = ""
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    ''' <summary>
    ''' Needs a current component row, and on a missing row or a cancelled dialog it resets through
    ''' KeyPress(0). The layer is initialised before the dialog so both modes start on it.
    ''' </summary>
    Public Overrides Sub Init()
        If Not IsCurRow() Then
            MsgBox("请先添加构件")
            KeyPress(0)
            Exit Sub
        End If
        InitLayer("装饰")
        Dim dlg As New PoleDecoDlg()
        If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
            KeyPress(0)
            Exit Sub
        End If
        If Style = 1 Then '标注柱边线
            SetInitState()
            CadObj.Repaint(1)
        ElseIf Style = 2 Then '画柱边线
            SetDrawInitState()
            CadObj.Repaint(1)
        End If
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As System.String, ByVal Value2 As String)
        Exit Sub
    End Sub

    ''' <summary>
    ''' In mode 1 this commits the current selection; in mode 2 it commits the traced geometry, or
    ''' resets when fewer than two points exist.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Style = 1 Then
            If CadObj.SelectFid IsNot Nothing AndAlso CadObj.SelectFid.Length >= 1 Then
                Dim FilteFidArr() As Integer = Nothing
                ' FilterFid narrows the selection to usable ids; a Nothing result means none are
                ' left, so the selection is cleared and nothing is created.
                FilterFid(CadObj.SelectFid, FilteFidArr)
                If FilteFidArr Is Nothing Then
                    CadObj.ClearSelected(True)
                    Exit Sub
                End If
                ' Objects are read from the pole layer of PolePaper, not from the fno of the
                ' selection.
                Dim RealCNO As Integer = GetRealCNO(PolePaper, PoleClass.ZCNO)
                ' Called once before the loop, so every record created below falls in the same
                ' step.
                CadObj.NewStep()
                For i As Integer = 0 To FilteFidArr.Length - 1
                    Dim tObj As GraphicsBlock = Nothing
                    tObj = CadObj.GetObjValue(RealCNO, FilteFidArr(i))
                    If tObj Is Nothing Then Continue For
                    ' A polyline is labelled per segment, and a union per polyline member. Any
                    ' other object is treated as a circle whose centre and radius come from its
                    ' bounding rectangle.
                    If TypeOf (tObj) Is CadLib.PolyLineBlock Then
                        Dim vline As New PolyLineBlock()
                        GetLineObj(vline, RealCNO, FilteFidArr(i))
                        CreateLinePoleDeco(vline.ps, RealCNO, FilteFidArr(i), GetCurType)
                    ElseIf TypeOf (tObj) Is CadLib.UnionBlock Then
                        CreateUnionPoleDeco(tObj, RealCNO, FilteFidArr(i), GetCurType)
                    Else
                        CreateArcPoleDeco(ComponentMath.GetOriginPtByMbr(tObj.DblMbr), ComponentMath.GetRadiusByMbr(tObj.DblMbr), CadObj.SelectFno(0), CadObj.SelectFid(0), GetCurType)
                    End If
                Next
                CadObj.ClearSelected(True)
                CadObj.ResetTracePS()
                CadObj.Repaint(1)
            Else
                KeyPress(0)
            End If
        ElseIf Style = 2 Then
            ' With at most one traced point there is no segment, so Escape ends the command
            ' instead.
            If CadObj.TraceReal.Length <= 1 Then
                KeyPress(Keys.Escape)
                Exit Sub
            Else
                CadObj.NewStep()
                DrawIntWall(GetCurType)
                ' Clears lineObjs and ArcObjs after the commit, so a later right click cannot
                ' write the same geometry again.
                SetDrawInitState()
                CadObj.Repaint(1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the traced geometry as records, one per segment and two per arc, each with its own
    ''' fid. Segment labels always sit on the +90° side, because there is no polygon to test as
    ''' there is in CreateLinePoleDeco.
    ''' </summary>
    Private Sub DrawIntWall(ByVal type As Integer)
        If lineObjs IsNot Nothing Then
            For i As Integer = 0 To lineObjs.Length - 1
                Dim lps(1) As PointDouble
                lps(0) = lineObjs(i).Pt1
                lps(1) = lineObjs(i).pt2
                Dim htype As Integer = LayParamClass.ApendLayParam()
                Dim recs As New GraphyRec()
                recs.type = type
                recs.fid = ProjFid.NextVal
                recs.status = htype
                recs.caption = DBOperationClass.GetNameByType(recs.type)
                Dim penCode As Integer = DBOperationClass.GetLayPenCode(recs.type)
                AddLines(RealZSCNO, recs, CadObj, lps, penCode, 0)

                Dim LabPs() As PointDouble = Nothing
                ' LabPs(0) is the segment midpoint, and LabPs(1) and LabPs(2) lie 50 and 100 along
                ' the normal. The radius-50 circle centred at 100 therefore touches the end of the
                ' leader.
                GetLinePoleLabPs1(lps(0), lps(1), LabPs)
                lps(0) = LabPs(0)
                lps(1) = LabPs(1)
                Dim polylines(0) As PolyLineBlock
                polylines(0) = LineObj(lps)
                Dim arcs(0) As ArcBlock
                arcs(0) = ArcObj(LabPs(2), 50, 0, 360)
                AddUnion(RealZSLabCNO, recs, CadObj, polylines, arcs, penCode, 0)

                lps(0) = LabPs(0)
                Dim linAngle As Double = GetLineAngle(lineObjs(i).Pt1, lineObjs(i).pt2)
                ' The text runs from the midpoint 400 units along the segment direction and is
                ' rotated to the angle from the circle centre to the leader end.
                lps(1) = GetExtendPt(lps(0), linAngle, 400)
                AddPosFont(RealZSFCNO, recs, CadObj, lps(0), lps(1), GetLineAngle(LabPs(2), LabPs(1)), penCode)
            Next
        End If
        If ArcObjs IsNot Nothing Then
            For i As Integer = 0 To ArcObjs.Length - 1
                Dim ori As PointDouble = ArcObjs(i).OriginPt
                Dim radi As Double = ArcObjs(i).Radius
                Dim htype As Integer = LayParamClass.ApendLayParam()
                Dim recs As New GraphyRec()
                recs.fid = ProjFid.NextVal
                recs.type = type
                recs.caption = DBOperationClass.GetNameByType(recs.type)
                recs.status = htype
                Dim penCode As Integer = DBOperationClass.GetLayPenCode(recs.type)
                ' The traced arc's own angles are ignored and a full circle is drawn as two
                ' halves, 0–180 and 180–360. Each half has a label at 90° or 270°: the leader runs
                ' from radius to radius+50, the circle is centred at radius+100 and the text at
                ' radius+400. For radius 300 these are 300–350, 400 and 700.
                Call AddArc(RealZSCNO, recs, CadObj, ori, radi, 0, 180, penCode)
                Dim LabPs(3) As PointDouble
                LabPs(0) = GetExtendPt(ori, 90, radi)
                LabPs(1) = GetExtendPt(ori, 90, radi + 50)
                LabPs(2) = GetExtendPt(ori, 90, radi + 100)
                LabPs(3) = GetExtendPt(ori, 90, radi + 400)
                Dim polylines(0) As PolyLineBlock
                polylines(0) = LineObj(LabPs(0), LabPs(1))
                Dim arcs(0) As ArcBlock
                arcs(0) = ArcObj(LabPs(2), 50, 0, 360)
                AddUnion(RealZSLabCNO, recs, CadObj, polylines, arcs, penCode, 0)
                AddFont(RealZSFCNO, recs, CadObj, LabPs(3), LabPs(3), penCode)
                ' The second half reuses recs, with the same type, status and caption, but gets a
                ' fresh fid so it forms a separate record.
                recs.fid = ProjFid.NextVal()
                Call AddArc(RealZSCNO, recs, CadObj, ori, radi, 180, 360, penCode)
                LabPs(0) = GetExtendPt(ori, 270, radi)
                LabPs(1) = GetExtendPt(ori, 270, radi + 50)
                LabPs(2) = GetExtendPt(ori, 270, radi + 100)
                LabPs(3) = GetExtendPt(ori, 270, radi + 400)
                polylines(0) = LineObj(LabPs(0), LabPs(1))
                arcs(0) = ArcObj(LabPs(2), 50, 0, 360)
                AddUnion(RealZSLabCNO, recs, CadObj, polylines, arcs, penCode, 0)
                AddFont(RealZSFCNO, recs, CadObj, LabPs(3), LabPs(3), penCode)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each move redraws the committed segments and arcs in screen coordinates, then a rubber band.
    ''' The rubber band is a line from the last traced point to the cursor, or an arc through the
    ''' last two traced points and the cursor.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If Not MouseMoveFlag Then Exit Sub
        If lineObjs IsNot Nothing Then
            For i As Integer = 0 To lineObjs.Length - 1
                Dim src1 As PointDouble = CadObj.RealToSrc(lineObjs(i).Pt1)
                Dim src2 As PointDouble = CadObj.RealToSrc(lineObjs(i).pt2)
                ComponentMath.DrawLine(src1, src2, CadObj, False)
            Next
        End If
        If ArcObjs IsNot Nothing Then
            For i As Integer = 0 To ArcObjs.Length - 1
                Dim srcOri As PointDouble = CadObj.RealToSrc(ArcObjs(i).OriginPt)
                Dim real As PointDouble = GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                ' A screen radius is found by mapping a point on the arc and measuring its
                ' distance to the mapped origin, because only points are converted between real
                ' and screen coordinates.
                real = CadObj.RealToSrc(real)
                Dim radi As Double = ComponentMath.CalcDistance(real, srcOri)
                Dim beg As Double = 0
                Dim endAngle As Double = 0
                ComponentMath.DrawArc(srcOri, radi, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, CadObj, False)
            Next
        End If
        If state = 1 And MouseMoveArc = True Then
            ' The arc preview indexes TraceReal from the third-last entry, so it needs at least
            ' three traced points.
            If CadObj.TraceReal.Length < 3 Then Exit Sub
            Dim ori As PointDouble
            Dim radi As Double = 0
            Dim beg As Double = 0
            Dim endAngle As Double = 0
            If Not ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.SrcToReal(p), ori, radi, beg, endAngle) Then
                Exit Sub
            End If
            Dim OriReal As New PointDouble
            ' A point one radius to the left of the centre, once mapped, gives the on-screen
            ' radius by its distance to the mapped centre.
            OriReal.X = ori.X - radi
            OriReal.Y = ori.Y
            ori = CadObj.RealToSrc(ori)
            OriReal = CadObj.RealToSrc(OriReal)
            radi = ComponentMath.CalcDistance(OriReal, ori)
            ComponentMath.DrawArc(ori, radi, beg, endAngle, CadObj, False)
        Else   '画直线
            If CadObj.TraceReal.Length < 1 Then Exit Sub
            Dim p1 As PointDouble = CadObj.RealToSrc(CadObj.TraceReal(CadObj.TraceReal.Length - 1))
            Dim P2 As New PointDouble(p.X, p.Y)
            ComponentMath.DrawLine(p1, P2, CadObj, False)
        End If

    End Sub

    ''' <summary>
    ''' Mode 1 only updates the selection. In mode 2 the first click only starts the preview, and
    ''' each later straight click appends the segment between the last two traced points.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Style = 1 Then
            CadObj.GetSelectedObj()
        ElseIf Style = 2 Then
            MouseMoveFlag = True
            If state = 0 Then
                CadObj.SetTipInfo(TipType.strKey, "", "")
                CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
                If CadObj.TraceReal.Length = 1 Then Exit Sub
                If lineObjs Is Nothing Then
                    ReDim lineObjs(0)
                Else
                    ' Grows the array by one while keeping the existing segments.
                    ReDim Preserve lineObjs(lineObjs.Length)
                End If
                lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            Else    '圆弧
                If CadObj.TraceReal.Length = 1 Then Exit Sub
                CadObj.SetTipInfo(TipType.strKey, "", "")
                ' The first arc click stores the previous end point and this click as the start
                ' and through points. The next click supplies the end point, fits the circle and
                ' appends it to ArcObjs, which returns to straight mode.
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
                    Dim ori As New PointDouble
                    Dim radi As Double = 0
                    Dim beg As Double = 0
                    Dim endAngle As Double = 0
                    ' When no circle fits the three points, they are dropped; state is already 0,
                    ' so tracing continues with straight segments.
                    If Not ComponentMath.ThreeEnsureCircle(ps(0), ps(1), ps(2), ori, radi, beg, endAngle) Then ps = Nothing : Exit Sub
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    ArcObjs(ArcObjs.Length - 1).OriginPt = ori
                    ArcObjs(ArcObjs.Length - 1).Radius = radi
                    ArcObjs(ArcObjs.Length - 1).StartAngle = beg
                    ArcObjs(ArcObjs.Length - 1).EndAngle = endAngle
                    ps = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears all traced geometry and arc state, then picks the polyline trace tool. It hides the
    ''' floor layers of the current paper and shows only poles plus two pen codes: the named layer's
    ''' code and the next consecutive one.
    ''' </summary>
    Private Sub SetDrawInitState()
        lineObjs = Nothing
        ArcObjs = Nothing
        ps = Nothing
        state = 0 : MouseMoveArc = False
        Msg = ""
        CadObj.SetTool(ToolInfo.PolyLineTrace, Nothing, True)
        CadObj.SetTipInfo(TipType.strPoint, "", "")
        CadObj.SetCursor(CursorType.LineTrace)
        CadObj.ResetTracePS()
        DeleteTempDrawing()
        CadObj.SetStatusTip("")
        Dim layerfrom As String = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim fids() As Integer = Nothing
        PaperClass.CalPaperIds(g_db, layerfrom, fids)
        LayerVisibleClass.SetfloorLayerUnVisible(g_db, CadObj, fids)
        ReDim PenCodes(1)
        PenCodes(0) = DBOperationClass.GetLayPenCode("独立柱面")
        PenCodes(1) = PenCodes(0) + 1
        SetVisible(PenCodes)
        SetPoleVisible()
    End Sub
    ''' <summary>
    ''' Removes the same fid from three consecutive layer numbers starting at fno.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
    End Function
  
    ''' <summary>
    ''' Removes the preview and the state before repainting, so no rubber band stays on screen after
    ''' the tool is left.
    ''' </summary>
    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Makes one record per pair of consecutive points, so n points give n-1 segments and fewer
    ''' than two give none. The label side is decided against the whole point list used as a
    ''' polygon.
    ''' </summary>
    Public Sub CreateLinePoleDeco(ByVal Ps() As PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        If Ps Is Nothing Then Exit Sub
        For i As Integer = 0 To Ps.Length - 2
            Dim lps(1) As PointDouble
            lps(0) = Ps(i)
            lps(1) = Ps(i + 1)
            Dim htype As Integer = LayParamClass.ApendLayParam()
            Dim recs As New GraphyRec()
            recs.type = type
            recs.fid = ProjFid.NextVal
            recs.status = htype
            recs.caption = DBOperationClass.GetNameByType(recs.type)
            Dim penCode As Integer = DBOperationClass.GetLayPenCode(recs.type)
            AddLines(RealZSCNO, recs, CadObj, lps, penCode, 0)

            Dim LabPs() As PointDouble = Nothing
            GetLinePoleLabPs(Ps, lps(0), lps(1), LabPs)
            lps(0) = LabPs(0)
            lps(1) = LabPs(1)
            Dim polylines(0) As PolyLineBlock
            polylines(0) = LineObj(lps)
            Dim arcs(0) As ArcBlock
            arcs(0) = ArcObj(LabPs(2), 50, 0, 360)
            AddUnion(RealZSLabCNO, recs, CadObj, polylines, arcs, penCode, 0)

            lps(0) = LabPs(0)
            Dim linAngle As Double = GetLineAngle(Ps(i), Ps(i + 1))
            lps(1) = GetExtendPt(lps(0), linAngle, 400)
            AddPosFont(RealZSFCNO, recs, CadObj, lps(0), lps(1), GetLineAngle(LabPs(2), LabPs(1)), penCode)
        Next
    End Sub
    Public Sub CreateUnionPoleDeco(ByVal unionObj As UnionBlock, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        If unionObj Is Nothing Then Exit Sub
        ' Unlike the field of the same name, this local holds the ordered outline points of the
        ' union, which GetLinePoleLabPs uses as the polygon for the side test.
        Dim lineObjs() As PointDouble = Nothing
        LayerObjectClass.UnionTransOrderPs(unionObj, lineObjs)
        ' The union's data collection is indexed from 1, and members that are not PolyLineBlock
        ' are skipped without a label.
        For k As Integer = 1 To unionObj.data.Count
            Dim subobj As GraphicsBlock = unionObj.data.Item(k)
            If TypeOf (subobj) Is PolyLineBlock Then
                Dim lps(1) As PointDouble
                subobj.GetBegEndPoint(lps(0), lps(1))
                Dim htype As Integer = LayParamClass.ApendLayParam()
                Dim recs As New GraphyRec()
                recs.type = type
                recs.fid = ProjFid.NextVal
                recs.status = htype
                recs.caption = DBOperationClass.GetNameByType(recs.type)
                Dim penCode As Integer = DBOperationClass.GetLayPenCode(recs.type)
                AddLines(RealZSCNO, recs, CadObj, lps, penCode, 0)

                Dim LabPs() As PointDouble = Nothing
                GetLinePoleLabPs(lineObjs, lps(0), lps(1), LabPs)
                lps(0) = LabPs(0)
                lps(1) = LabPs(1)
                Dim polylines(0) As PolyLineBlock
                polylines(0) = LineObj(lps)
                Dim arcs(0) As ArcBlock
                arcs(0) = ArcObj(LabPs(2), 50, 0, 360)
                AddUnion(RealZSLabCNO, recs, CadObj, polylines, arcs, penCode, 0)

                lps(0) = LabPs(0)
                Dim edgePs(1) As PointDouble
                subobj.GetBegEndPoint(edgePs(0), edgePs(1))
                Dim linAngle As Double = GetLineAngle(edgePs(0), edgePs(1))
                lps(1) = GetExtendPt(lps(0), linAngle, 400)
                AddPosFont(RealZSFCNO, recs, CadObj, lps(0), lps(1), GetLineAngle(LabPs(2), LabPs(1)), penCode)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes one circle as two half arcs with separate fids, each with a leader, a circle and text
    ''' placed on the 90° or 270° ray, at the same offsets as the arc part of DrawIntWall.
    ''' </summary>
    Public Sub CreateArcPoleDeco(ByVal Ori As PointDouble, ByVal Radiu As Double, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        Dim htype As Integer = LayParamClass.ApendLayParam()
        Dim recs As New GraphyRec()
        recs.fid = ProjFid.NextVal
        recs.type = type
        recs.caption = DBOperationClass.GetNameByType(recs.type)
        recs.status = htype
        Dim penCode As Integer = DBOperationClass.GetLayPenCode(recs.type)
        Call AddArc(RealZSCNO, recs, CadObj, Ori, Radiu, 0, 180, penCode)
        Dim LabPs(3) As PointDouble
        LabPs(0) = GetExtendPt(Ori, 90, Radiu)
        LabPs(1) = GetExtendPt(Ori, 90, Radiu + 50)
        LabPs(2) = GetExtendPt(Ori, 90, Radiu + 100)
        LabPs(3) = GetExtendPt(Ori, 90, Radiu + 400)
        Dim polylines(0) As PolyLineBlock
        polylines(0) = LineObj(LabPs(0), LabPs(1))
        Dim arcs(0) As ArcBlock
        arcs(0) = ArcObj(LabPs(2), 50, 0, 360)
        AddUnion(RealZSLabCNO, recs, CadObj, polylines, arcs, penCode, 0)
        AddFont(RealZSFCNO, recs, CadObj, LabPs(3), LabPs(3), penCode)
        recs.fid = ProjFid.NextVal()
        Call AddArc(RealZSCNO, recs, CadObj, Ori, Radiu, 180, 360, penCode)
        LabPs(0) = GetExtendPt(Ori, 270, Radiu)
        LabPs(1) = GetExtendPt(Ori, 270, Radiu + 50)
        LabPs(2) = GetExtendPt(Ori, 270, Radiu + 100)
        LabPs(3) = GetExtendPt(Ori, 270, Radiu + 400)
        polylines(0) = LineObj(LabPs(0), LabPs(1))
        arcs(0) = ArcObj(LabPs(2), 50, 0, 360)
        AddUnion(RealZSLabCNO, recs, CadObj, polylines, arcs, penCode, 0)
        AddFont(RealZSFCNO, recs, CadObj, LabPs(3), LabPs(3), penCode)
    End Sub

    ''' <summary>
    ''' Returns the midpoint, the leader end and the circle centre for a segment, placed on the side
    ''' that faces away from the polygon Ps. The polygon is built from integer Points, so the inside
    ''' test works on rounded coordinates.
    ''' </summary>
    Private Sub GetLinePoleLabPs(ByVal Ps() As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByRef LabPs() As PointDouble)
        Dim midPt As PointDouble
        Dim GraPath As New Drawing2D.GraphicsPath()
        Dim lineAngle As Double
        Dim tps() As System.Drawing.Point = Nothing
        PsDblToPs(Ps, tps)
        GraPath.AddPolygon(tps)
        ' CInt rounds to even on halves, so for example (0+5)/2 = 2.5 gives 2, and the midpoint is
        ' always a whole-unit point.
        midPt.X = CInt((pt1.X + pt2.X) / 2)
        midPt.Y = CInt((pt1.Y + pt2.Y) / 2)
        ReDim LabPs(2)
        LabPs(0) = midPt
        lineAngle = GetLineAngle(pt1, pt2)
        lineAngle = lineAngle + 90                     '探测法线是否在多边形内
        Dim detpt As PointDouble = GetExtendPt(midPt, lineAngle, 10)
        ' Probes 10 units along the +90° normal. If that point lies outside the polygon, the label
        ' goes that way; otherwise it flips by 180° so it still points outward.
        If Not GraPath.IsVisible(PointDblToPoint(detpt)) Then
            LabPs(1) = GetExtendPt(LabPs(0), lineAngle, 50)
            LabPs(2) = GetExtendPt(LabPs(0), lineAngle, 100)
        Else
            LabPs(1) = GetExtendPt(LabPs(0), lineAngle + 180, 50)
            LabPs(2) = GetExtendPt(LabPs(0), lineAngle + 180, 100)
        End If
    End Sub

    ''' <summary>
    ''' Same points as GetLinePoleLabPs, but always on the +90° side, for traced segments that have
    ''' no enclosing polygon.
    ''' </summary>
    Private Sub GetLinePoleLabPs1(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByRef LabPs() As PointDouble)
        Dim midPt As PointDouble
        Dim lineAngle As Double
        midPt.X = CInt((pt1.X + pt2.X) / 2)
        midPt.Y = CInt((pt1.Y + pt2.Y) / 2)
        ReDim LabPs(2)
        LabPs(0) = midPt
        lineAngle = GetLineAngle(pt1, pt2)
        lineAngle = lineAngle + 90
        Dim detpt As PointDouble = GetExtendPt(midPt, lineAngle, 10)
        LabPs(1) = GetExtendPt(LabPs(0), lineAngle, 50)
        LabPs(2) = GetExtendPt(LabPs(0), lineAngle, 100)
    End Sub

    '设置初始状态
    Private Sub SetInitState()
        ' Resolves the pole paper for the current paper's layer source, and limits the selection
        ' tool to its pole and pole-text layers, so only those objects can be picked.
        PolePaper = PaperClass.GetPaperId(1, PaperClass.Getlayerfrom(CadObj.CurPaper))
        ReDim CNOArry(1)
        CNOArry(0) = GetRealCNO(PolePaper, PoleClass.ZCNO)
        CNOArry(1) = GetRealCNO(PolePaper, PoleClass.ZFCNO)
        CadObj.SetTool(0, CNOArry, True)
        CadObj.SetTipInfo(TipType.strSelect, "请选择柱边线", "")
        CadObj.SetStatusTip("请选择柱边线")
        CadObj.SetCursor(2)
        CadObj.ClearSelected(True)
        '设置所有图层不可见
        Dim layerfrom As String = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim fids() As Integer = Nothing
        PaperClass.CalPaperIds(g_db, layerfrom, fids)
        LayerVisibleClass.SetfloorLayerUnVisible(g_db, CadObj, fids)
        ' Shows three consecutive pen codes starting at the named layer's, plus poles and walls;
        ' mode 2 shows only two codes and no walls.
        ReDim PenCodes(2)
        PenCodes(0) = DBOperationClass.GetLayPenCode("独立柱面")
        PenCodes(1) = PenCodes(0) + 1
        PenCodes(2) = PenCodes(1) + 1
        SetVisible(PenCodes)
        SetPoleVisible()
        SetWallVisible()
    End Sub
End Class
