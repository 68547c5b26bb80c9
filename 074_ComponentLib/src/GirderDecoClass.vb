' Lets the user add girder-side decorations in one of two modes chosen by the shared Style once
' the settings dialog returns OK: picking an existing edge (Style 1) or tracing new lines and arcs
' (Style 2). In pick mode LeftClick resolves the first selected feature, refuses it when
' IsCoincide finds a decoration already on it, and ApendLabGirder adds the decoration, its
' triangular mark and its text. In draw mode LeftClick collects segments and three-point arcs in
' lineObjs and ArcObjs, MouseMove redraws them with a rubber-band preview, and RightClick commits
' them through DrawDeco. SetLayInitState or SetDrawInitState runs before each round to set the
' tool and visible pen codes and to clear pending geometry.
Imports CadLib
Imports Func
Public Class GirderDecoClass
    Inherits DecorateClass

    ''' <summary>
    ''' Shared by every instance; Init branches on it only after the dialog returns OK, and any
    ''' value other than 1 or 2 makes the key and click handlers do nothing.
    ''' </summary>
    Public Shared Style As Integer = 0 '=1选择装饰 =2 绘制装饰
#Region "绘制装饰"
    ''' <summary>
    ''' Segments committed in draw mode, in real coordinates; each left click after the first adds
    ''' one from the previous trace point to the new one.
    ''' </summary>
    Private lineObjs As LineShape() = Nothing
    ''' <summary>
    ''' Arcs committed in draw mode, kept as centre, radius and angles from the three-point circle
    ''' fit.
    ''' </summary>
    Private ArcObjs As ArcShape() = Nothing
    ''' <summary>
    ''' 0 means the next click ends a straight segment, 1 means clicks collect arc points; pressing
    ''' A sets 1 and the third arc click always sets it back to 0.
    ''' </summary>
    Private state As Integer = 0
    ''' <summary>
    ''' Arc points being collected: two elements after the first arc click, three after the second,
    ''' then set back to Nothing.
    ''' </summary>
    Private ps() As CadLib.PointDouble = Nothing
    ''' <summary>
    ''' Stays False until the first left click in draw mode, so MouseMove draws nothing before that.
    ''' </summary>
    Private MouseMoveFlag As Boolean = False
    ''' <summary>
    ''' True between the first and second arc clicks, switching the preview from a line to an arc.
    ''' </summary>
    Private MouseMoveArc As Boolean = False
    Private Msg As String = ""
#End Region
    Public Overrides Sub Init()
        '判断是否设置当前行
        If IsCurRow() = False Then
            MsgBox("请先添加构件")
            ' With no current component there is nothing to decorate, so the command cancels
            ' itself through KeyPress(0).
            KeyPress(0)
            Return
        End If

        Call InitLayer("装饰")
        '打开装饰设置窗口
        If girderDecodlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            ' Cancelling the dialog ends the command before any tool state is set.
            KeyPress(0)
            Return
        End If
        If Style = 1 Then
            '选装饰状态
            Call SetLayInitState()
            CadObj.Repaint(1)
        ElseIf Style = 2 Then
            Call SetDrawInitState()
            CadObj.Repaint(1)
        End If
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' In pick mode any key cancels the pick and clears state.
        If Style = 1 Then
            Call ResetState()
            CadObj.Repaint(1)
        ElseIf Style = 2 Then
            If key = System.Windows.Forms.Keys.Escape Then
                ResetState()
                CadObj.Repaint(1)
                Return
            End If

            '画圆弧
            If key = 97 Or key = 65 Then
                state = 1
                Return
            End If
        End If

    End Sub
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Style = 1 Then
            KeyPress(0)
        ElseIf Style = 2 Then
            '画装饰
            If CadObj.TraceReal.Length <= 1 Then
                KeyPress(System.Windows.Forms.Keys.Escape)
                Return
            End If
            ' NewStep is called once before every entity of this round is added; SetDrawInitState
            ' then empties lineObjs and ArcObjs for the next round.
            CadObj.NewStep()
            Call DrawDeco(GetCurType)
            Call SetDrawInitState()
            CadObj.Repaint(1)
        End If

    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Style = 1 Then
            '选装饰
            Dim a() As Integer, b() As Integer, Graphy As GraphicsBlock
            ' Only the first selected feature is used, together with the first trace point, to
            ' fetch the picked geometry.
            Call CadObj.GetSelectedObj()
            If CadObj.SelectFid IsNot Nothing AndAlso CadObj.SelectFid.Length > 0 Then
                a = CadObj.SelectFno
                b = CadObj.SelectFid
                Graphy = Nothing
                If Not GetPartObj(a(0), b(0), CadObj.TraceReal(0), Graphy) Then
                    Return
                End If
                '判断装饰布是否重合
                If IsCoincide(Graphy) Then
                    MsgBox("布装饰重合！")
                    SetLayInitState()
                    Return
                End If
                CadObj.NewStep()
                Call ApendLabGirder(Graphy, a(0), b(0), GetCurType)
            End If
            ' The pick tool is restored after every click, whether or not something was added.
            SetLayInitState()
            CadObj.Repaint(1)
        ElseIf Style = 2 Then
            MouseMoveFlag = True
            If state = 0 Then
                '画直线
                CadObj.SetTipInfo(CadLib.TipType.tt_PartName, "", "")
                CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
                ' The first click only starts the trace; a segment needs two trace points.
                If CadObj.TraceReal.Length = 1 Then
                    Return
                End If
                '第一次的话，线对象的数组是空的
                If lineObjs Is Nothing Then
                    ReDim lineObjs(0)
                Else
                    ReDim Preserve lineObjs(lineObjs.Length)
                End If
                ' The segment joins the two newest trace points: clicks at (0,0) then (500,0) give
                ' one segment, and a third click at (500,300) adds (500,0)-(500,300).
                lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                lineObjs(lineObjs.Length - 1).Pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            Else
                '画圆弧
                If CadObj.TraceReal.Length = 1 Then
                    Return
                End If
                CadObj.SetTipInfo(CadLib.TipType.tt_PartName, "", "")
                ' ReDim ps(1) gives two elements and ReDim Preserve ps(2) grows them to three, so
                ' the Length checks below tell the first arc click from the second.
                If ps Is Nothing Then
                    ReDim ps(1)
                Else
                    '如果已经存在，前两个点坐标已经存在，则需要添加第三个点
                    ReDim Preserve ps(2)
                End If
                If ps IsNot Nothing AndAlso ps.Length = 2 Then
                    ' The first arc click stores the previous trace point and the new one as the
                    ' first two arc points.
                    ps(0) = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                    ps(1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    MouseMoveArc = True
                ElseIf ps IsNot Nothing AndAlso ps.Length = 3 Then
                    ps(2) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    state = 0
                    MouseMoveArc = False
                    Dim ori As New CadLib.PointDouble
                    Dim Radius As Double = 0
                    Dim startAng As Double = 0
                    Dim endAng As Double = 0
                    ' When the three points give no circle the arc is dropped and ps cleared;
                    ' since state is already 0, A must be pressed again to retry.
                    If ComponentMath.ThreeEnsureCircle(ps(0), ps(1), ps(2), ori, Radius, startAng, endAng) = False Then
                        ps = Nothing
                        Return
                    End If
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    ArcObjs(ArcObjs.Length - 1).OriginPt = ori
                    ArcObjs(ArcObjs.Length - 1).Radius = Radius
                    ArcObjs(ArcObjs.Length - 1).StartAngle = startAng
                    ArcObjs(ArcObjs.Length - 1).EndAngle = endAng
                    ps = Nothing
                End If
            End If
        End If

    End Sub

    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        ' Before the first draw-mode click there is no trace to preview from.
        If MouseMoveFlag = False Then Return
        Dim i As Integer
        Dim Pt1 As CadLib.PointDouble
        Dim pt2 As CadLib.PointDouble
        ' Committed geometry is redrawn on each move, converted from real to screen coordinates.
        If lineObjs IsNot Nothing Then
            For i = 0 To lineObjs.Length - 1
                Pt1 = CadObj.RealToSrc(lineObjs(i).Pt1)
                pt2 = CadObj.RealToSrc(lineObjs(i).Pt2)
                ComponentMath.DrawLine(Pt1, pt2, CadObj, False)
            Next
        End If
        Dim ori As CadLib.PointDouble
        Dim Pt As CadLib.PointDouble
        Dim Radius As Double
        Dim k As Integer
        If ArcObjs IsNot Nothing Then
            For k = 0 To ArcObjs.Length - 1
                ori = CadObj.RealToSrc(ArcObjs(k).OriginPt)
                ' The screen radius is the distance from the converted centre to a converted point
                ' on the arc at its start angle, so the radius is scaled exactly like the points.
                Pt = ComponentMath.GetExtendPt(ArcObjs(k).OriginPt, ArcObjs(k).StartAngle, ArcObjs(k).Radius)
                Pt = CadObj.RealToSrc(Pt)
                Radius = ComponentMath.CalcDistance(Pt, ori)
                Dim startW As Double = 0
                Dim SweepW As Double = 0
                ComponentMath.DrawArc(ori, Radius, ArcObjs(k).StartAngle, ArcObjs(k).EndAngle, CadObj, False)
            Next
        End If
        Dim PtNear As CadLib.PointDouble
        ' Arc preview: a circle fitted through two trace points and the cursor, with the cursor
        ' converted to real coordinates for the fit.
        If state = 1 And MouseMoveArc = True Then
            If CadObj.TraceReal.Length < 3 Then
                Return
            End If
            PtNear = New CadLib.PointDouble
            Dim arcRadius As Double = 0
            Dim startAngle As Double = 0
            Dim EndAngle As Double = 0
            If Not ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.SrcToReal(p), PtNear, arcRadius, startAngle, EndAngle) Then
                Return
            End If

            Dim ps1 As PointDouble
            ps1 = New CadLib.PointDouble
            ' A point one radius left of the centre, converted to screen, gives the screen radius
            ' by distance, as for committed arcs.
            ps1.X = PtNear.X - arcRadius
            ps1.Y = PtNear.Y
            PtNear = CadObj.RealToSrc(PtNear)
            ps1 = CadObj.RealToSrc(ps1)
            arcRadius = ComponentMath.CalcDistance(ps1, PtNear)
            ComponentMath.DrawArc(PtNear, arcRadius, startAngle, EndAngle, CadObj, False)
        Else
            ' Otherwise the preview is a straight line from the newest trace point to the cursor,
            ' in screen coordinates.
            If CadObj.TraceReal.Length < 1 Then
                Return
            End If
            Dim ps1 As PointDouble
            Dim ps2 As PointDouble
            ps1 = CadObj.RealToSrc(CadObj.TraceReal(CadObj.TraceReal.Length - 1))
            ps2 = New CadLib.PointDouble(p.X, p.Y)
            ComponentMath.DrawLine(ps1, ps2, CadObj, False)

        End If


    End Sub
    Public Overrides Sub Leave()
        Call DeleteTempDrawing()
        Call ClearState()
        Call SetCurFloorLayerVisible()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Each call to DrawLineDeco or DrawArcDeco below takes a fresh fid from ProjFid.NextVal, so
    ''' every pending segment and arc becomes a separate decoration of the given type.
    ''' </summary>
    Private Sub DrawDeco(ByVal type As Integer)
        Dim i As Integer
        If lineObjs IsNot Nothing Then
            For i = 0 To lineObjs.Length - 1
                DrawLineDeco(lineObjs(i).Pt1, lineObjs(i).Pt2, type)
            Next
        End If
        Dim j As Integer
        If ArcObjs IsNot Nothing Then
            For j = 0 To ArcObjs.Length - 1
                DrawArcDeco(ArcObjs(j).OriginPt, ArcObjs(j).Radius, ArcObjs(j).StartAngle, ArcObjs(j).EndAngle, type)
            Next
        End If
    End Sub
    Private Sub DrawArcDeco(ByVal ori As CadLib.PointDouble, ByVal r As Double, ByVal sAng As Double, ByVal eAng As Double, ByVal type As Integer)
        ' The arc, its label lines and its text share one GraphyRec, so they carry the same fid,
        ' type, caption and layout code across three layers.
        Dim iLayParamCode As Integer = LayParamClass.ApendLayParam()
        Dim iPenCode As Integer
        Dim GraphyRec As New CadLib.GraphyRec

        GraphyRec.fid = ProjFid.NextVal()
        GraphyRec.type = type
        GraphyRec.status = iLayParamCode
        GraphyRec.caption = DBOperationClass.GetNameByType(type)
        iPenCode = DBOperationClass.GetLayPenCode(type)

        ' The label points in IntWallLabPs are used by AddLines after GetArcWallLabPs has been
        ' called with this arc.
        GetArcWallLabPs(ori, r, sAng, eAng)
        AddArc(RealZSCNO, GraphyRec, CadObj, ori, r, sAng, eAng, iPenCode)

        AddLines(RealZSLabCNO, GraphyRec, CadObj, IntWallLabPs, iPenCode, 0)
        AddArcFont(RealZSFCNO, GraphyRec, CadObj, ori, r, sAng, eAng, 0, iPenCode)
    End Sub
    Private Sub DrawLineDeco(ByVal Pt1 As CadLib.PointDouble, ByVal Pt2 As CadLib.PointDouble, ByVal type As Integer)
        ' Same pattern as DrawArcDeco for a straight segment: label lines, the line and its text
        ' go to three layers under one GraphyRec.
        Dim iLayParamCode As Integer = LayParamClass.ApendLayParam()
        Dim iPenCode As Integer
        Dim GraphyRec As New CadLib.GraphyRec
        GraphyRec.fid = ProjFid.NextVal()
        GraphyRec.type = type
        GraphyRec.status = iLayParamCode
        GraphyRec.caption = DBOperationClass.GetNameByType(type)
        iPenCode = DBOperationClass.GetLayPenCode(type)

        GetLineWallLabPs(Pt1, Pt2)
        AddLines(RealZSLabCNO, GraphyRec, CadObj, IntWallLabPs, iPenCode, 0)
        AddLine(RealZSCNO, GraphyRec, Pt1, Pt2, iPenCode)
        AddFont(RealZSFCNO, GraphyRec, CadObj, Pt1, Pt2, iPenCode)
    End Sub

    '标注前用到的选择了已经存在的布装饰
    Public Sub ApendLabGirder(ByVal Graphy As GraphicsBlock, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        If Graphy Is Nothing Then Return
        Dim angle As Double
        Dim iLayParamCode As Integer
        Dim pn As Integer
        Dim GraphyRec As CadLib.GraphyRec
        Dim po As GraphicsBlock = Graphy
        If po Is Nothing Then Return
        ' A new layout parameter record and fid are created for the decoration of the picked edge.
        iLayParamCode = LayParamClass.ApendLayParam() '应用参数
        GraphyRec = New CadLib.GraphyRec
        GraphyRec.fid = ProjFid.NextVal()
        GraphyRec.type = type
        GraphyRec.status = iLayParamCode
        GraphyRec.caption = DBOperationClass.GetNameByType(GraphyRec.type)
        pn = DBOperationClass.GetLayPenCode(GraphyRec.type)
        Dim ps() As PointDouble
        ' For a polyline the picked graphic object itself is given the decoration pen code and
        ' added; any other block is cast to ArcBlock.
        If TypeOf po Is PolyLineBlock Then
            Call GetLineGirderLabPs(fno, fid, po)
            AddLines(RealZSLabCNO, GraphyRec, CadObj, IntWallLabPs, pn, 0)
            Graphy.PenCode = pn
            AddGraphy(Graphy, RealZSCNO, GraphyRec)
        Else
            Dim arc As ArcBlock = CType(Graphy, ArcBlock)
            ' The arc is rebuilt from the centre and radius of its bounding rectangle, with angles
            ' mirrored as 360 - end and 360 - start; stored angles 30 to 90 become 270 to 330.
            AddArc(RealZSCNO, GraphyRec, CadObj, ComponentMath.GetOriginPtByMbr(arc.DblMbr), ComponentMath.GetRadiusByMbr(arc.DblMbr), 360 - arc.EndAng, 360 - arc.StartAng, pn)
            Call GetArcGirderLabPs(fid, po)
            AddLines(RealZSLabCNO, GraphyRec, CadObj, IntWallLabPs, pn, 0)
        End If
        ' The text runs from the second label point to the point GetExtendPt gives toward the
        ' third at length 400, at the angle from the base midpoint to the apex IntWallLabPs(0).
        ReDim ps(1)
        ps(0) = IntWallLabPs(1)
        ps(1) = ComponentMath.GetExtendPt(IntWallLabPs(1), IntWallLabPs(2), 400)
        angle = ComponentMath.GetLineAngle(New PointDouble With {.X = (IntWallLabPs(1).X + IntWallLabPs(2).X) / 2, .Y = (IntWallLabPs(1).Y + IntWallLabPs(2).Y) / 2}, IntWallLabPs(0))
        AddPosFont(RealZSFCNO, GraphyRec, CadObj, ps(0), ps(1), angle, pn)
    End Sub
    Private Sub GetLineGirderLabPs(ByVal fno As Integer, ByVal Fid As Integer, ByVal graphy As CadLib.GraphicsBlock)
        Dim polyline As New CadLib.PolyLineBlock
        ' On layers whose FNO is 401 or 402 the picked block is taken as the polyline itself;
        ' otherwise the polyline with the same fid is read from layer fno - 1.
        If LayerObjectClass.GetFNO(fno) = 401 Or LayerObjectClass.GetFNO(fno) = 402 Then
            polyline = CType(graphy, CadLib.PolyLineBlock)
        Else
            CadObj.GetObjValue(polyline, fno - 1, Fid)
            If polyline Is Nothing Then Exit Sub
            If polyline.ps Is Nothing Then Return
        End If

        ' ptsPLine is the midpoint of that polyline's first two points; ptsPCenter below is the
        ' midpoint of the picked edge.
        Dim ptsPLine As CadLib.PointDouble = New CadLib.PointDouble()
        ptsPLine.X = (polyline.ps(0).X + polyline.ps(1).X) / 2
        ptsPLine.Y = (polyline.ps(0).Y + polyline.ps(1).Y) / 2
        Dim nAngle As Double = ComponentMath.GetLineAngle(polyline.ps(0), polyline.ps(1))
        Dim ptsDec1 As CadLib.PointDouble, ptsDec2 As CadLib.PointDouble
        graphy.GetBegEndPoint(ptsDec1, ptsDec2)
        Dim ptsPCenter As New CadLib.PointDouble()
        ptsPCenter.X = (ptsDec1.X + ptsDec2.X) / 2
        ptsPCenter.Y = (ptsDec1.Y + ptsDec2.Y) / 2

        Dim pt3 As New CadLib.PointDouble
        ' A point 1000 away at right angles to the polyline, intersected with the picked edge
        ' line, gives the foot on the edge; the direction from ptsPLine to that foot plus 90
        ' degrees orients the mark.
        pt3 = ComponentMath.GetExtendPt(ptsPLine, nAngle + 90, 1000)
        pt3 = ComponentMath.GetTowLineIntersecPt(pt3, ptsPLine, ptsDec1, ptsDec2)
        nAngle = ComponentMath.GetLineAngle(ptsPLine, pt3) + 90
        ' Before rotation the mark is a closed triangle with its apex at the edge midpoint: 200 *
        ' cos(60°) = 100, so for a midpoint (0,0) the base corners are (-100,100) and (100,100),
        ' and the fourth point repeats the apex.
        IntWallLabPs(0) = ptsPCenter
        IntWallLabPs(1).X = ptsPCenter.X - 100
        IntWallLabPs(1).Y = ptsPCenter.Y + 200 * System.Math.Cos(Math.PI / 3)
        IntWallLabPs(2).X = ptsPCenter.X + 100
        IntWallLabPs(2).Y = ptsPCenter.Y + 200 * System.Math.Cos(Math.PI / 3)
        IntWallLabPs(3) = IntWallLabPs(0)
        ' Only the base corners are rotated about the apex; the first and last points are the
        ' pivot itself.
        For i As Integer = 1 To IntWallLabPs.Length - 2
            ComponentMath.RotatePoint(IntWallLabPs(i), nAngle, IntWallLabPs(0))
        Next
    End Sub
    Private Sub GetArcGirderLabPs(ByVal fid As Integer, ByVal Graphy As CadLib.GraphicsBlock)
        Dim arc As New CadLib.ArcBlock
        ' Radius1 comes from the arc GetArcObj returns for fno and this fid, Radius2 from the arc
        ' with the same fid on the GirderClass.LCNO layer of the current paper.
        Call GetArcObj(arc, fno, fid)
        Dim i As Integer
        Dim ptArcCenter As New CadLib.PointDouble
        Dim ptbeg As CadLib.PointDouble
        Dim ptEnd As CadLib.PointDouble
        Dim angle As Double
        Graphy.GetBegEndPoint(ptbeg, ptEnd)
        ' ptArcCenter is the midpoint of the chord between the picked arc's end points, not a
        ' point on the arc.
        ptArcCenter.X = (ptbeg.X + ptEnd.X) / 2
        ptArcCenter.Y = (ptbeg.Y + ptEnd.Y) / 2
        Dim factor As Integer = 0
        Dim Radius1 As Double = ComponentMath.GetRadiusByMbr(arc.DblMbr)
        Dim CNO, PaperID As Integer
        CNO = PaperClass.Getlayerfrom(CadObj.CurPaper)
        PaperID = PaperClass.GetPaperId(2, CNO)
        Call GetArcObj(arc, GetRealCNO(PaperID, GirderClass.LCNO), fid)
        Dim Radius2 As Double = ComponentMath.GetRadiusByMbr(arc.DblMbr)
        ' factor flips the triangle: when Radius1 is larger the base corners go to Y - 100 instead
        ' of Y + 100 before rotation.
        If Radius1 > Radius2 Then
            factor = -1
        Else
            factor = 1
        End If
        IntWallLabPs(0) = ptArcCenter
        IntWallLabPs(1).X = ptArcCenter.X - 100
        IntWallLabPs(1).Y = ptArcCenter.Y + 200 * System.Math.Cos(Math.PI / 3) * factor
        IntWallLabPs(2).X = ptArcCenter.X + 100
        IntWallLabPs(2).Y = ptArcCenter.Y + 200 * System.Math.Cos(Math.PI / 3) * factor
        IntWallLabPs(3) = IntWallLabPs(0)

        angle = 0
        ' The mark is turned by the angle from the chord midpoint to the circle centre minus 270,
        ' so a direction of 270 leaves the triangle as built.
        angle = ComponentMath.GetLineAngle(ptArcCenter, ComponentMath.GetOriginPtByMbr(arc.DblMbr)) - (270)
        For i = 1 To 2
            ComponentMath.RotatePoint(IntWallLabPs(i), angle, IntWallLabPs(0))
        Next
    End Sub

    Private Sub SetLayInitState()
        ' The selection tool is limited to three layers: GirderClass.LCNO1 and BoardClass.PBCNO on
        ' the paper of type 2, and QFGGirderClass.QFGLCNO1 on the paper of type 3, all for the
        ' current paper's layer.
        ReDim CNOArry(2)
        Dim CNO, PaperID As Integer
        CNO = PaperClass.Getlayerfrom(CadObj.CurPaper)
        PaperID = PaperClass.GetPaperId(2, CNO)
        CNOArry(0) = GetRealCNO(PaperID, GirderClass.LCNO1)
        CNOArry(1) = GetRealCNO(PaperID, BoardClass.PBCNO)
        PaperID = PaperClass.GetPaperId(3, CNO)
        CNOArry(2) = GetRealCNO(PaperID, QFGGirderClass.QFGLCNO1)
        CadObj.SetTool(ToolInfo.ti_SelectFeature, CNOArry, True)
        CadObj.SetTipInfo(CadLib.TipType.tt_PartName, "请选择边线", "")
        CadObj.SetStatusTip("请选择边线")
        CadObj.SetCursor(CursorType.ct_Normal)
        CadObj.ClearSelected(True)
        ' The three decoration pen codes are consecutive, starting from the code of 梁侧装饰;
        ' SetDrawInitState makes the same set visible.
        ReDim PenCodes(2)
        PenCodes(0) = DBOperationClass.GetLayPenCode("梁侧装饰")
        PenCodes(1) = PenCodes(0) + 1
        PenCodes(2) = PenCodes(1) + 1
        SetVisible(PenCodes)
    End Sub

    ''' <summary>
    ''' Clears every pending segment, arc and arc point and returns to straight-line mode, so it
    ''' runs before a drawing round and after each commit.
    ''' </summary>
    Private Sub SetDrawInitState()
        lineObjs = Nothing
        ArcObjs = Nothing
        ps = Nothing
        state = 0 : MouseMoveArc = False
        Msg = ""
        CadObj.SetTool(ToolInfo.ti_canle, Nothing, True)
        CadObj.SetTipInfo(CadLib.TipType.tt_Length, "", "")
        CadObj.SetCursor(CursorType.ct_Pen)
        CadObj.ResetTracePS()
        Call DeleteTempDrawing() '清绘
        CadObj.SetStatusTip("")
        ReDim PenCodes(2)
        PenCodes(0) = DBOperationClass.GetLayPenCode("梁侧装饰")
        PenCodes(1) = PenCodes(0) + 1
        PenCodes(2) = PenCodes(1) + 1
        SetVisible(PenCodes)
    End Sub

    ''' <summary>
    ''' True only when the record's type maps to the class name 梁; types 0 and -1 count as no type.
    ''' </summary>
    Private Function IsGirder(ByVal fno As Integer, ByVal Fid As Integer) As Boolean
        Dim graphyRec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, Fid, graphyRec)
        If graphyRec.type = 0 Then
            Return False
        End If
        If graphyRec.type = -1 Then
            Return False
        End If
        Dim className As String
        className = DBOperationClass.GetClassTypeName(graphyRec.type) '达到类型
        If className = "梁" Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Searches the decoration layer, through the picked block's bounding rectangle, for a block of
    ''' the same kind lying on it with the 梁侧装饰 pen code.
    ''' </summary>
    Private Function IsCoincide(ByVal Graphy As GraphicsBlock) As Boolean
        If Graphy Is Nothing Then
            Return False
        End If
        Dim mBR As New MBRVar
        Dim garr() As GraphicsBlock = Nothing
        Dim iPenCode As Integer
        iPenCode = DBOperationClass.GetLayPenCode("梁侧装饰")
        LayerObjectClass.GetMbrValue(Graphy, mBR)
        LayerObjectClass.GetGraphyByMBR(CadObj, mBR, RealZSCNO, garr)
        If garr Is Nothing Then Return False
        Select Case True
            Case TypeOf (Graphy) Is CadLib.PolyLineBlock
                If garr IsNot Nothing Then
                    For Each g As GraphicsBlock In garr

                        If TypeOf (g) Is CadLib.PolyLineBlock Then
                            Dim ps1(1) As PointDouble
                            Dim ps2(1) As PointDouble
                            ps1 = CType(g, CadLib.PolyLineBlock).ps
                            ps2 = CType(Graphy, CadLib.PolyLineBlock).ps
                            ' Polylines match when their first two points are equal in either
                            ' order; later points are not compared.
                            If (ComponentMath.IsSamePoint(ps1(0), ps2(0)) And ComponentMath.IsSamePoint(ps1(1), ps2(1))) _
                                Or (ComponentMath.IsSamePoint(ps1(0), ps2(1)) And ComponentMath.IsSamePoint(ps1(1), ps2(0))) Then
                                If g.PenCode = iPenCode Then Return True
                            End If
                        End If
                    Next
                End If
            Case TypeOf (Graphy) Is CadLib.ArcBlock
                Dim po As CadLib.ArcBlock
                po = Graphy
                If garr IsNot Nothing Then
                    For Each g As GraphicsBlock In garr
                        If TypeOf (g) Is CadLib.ArcBlock Then
                            Dim w As New CadLib.ArcBlock
                            w = CType(g, CadLib.ArcBlock)
                            ' Both arcs are compared with the same 360-minus angle mirroring used
                            ' when an arc decoration is added.
                            If ComponentMath.IsArcOnArc(ComponentMath.GetOriginPtByMbr(po.DblMbr), ComponentMath.GetRadiusByMbr(po.DblMbr), 360 - po.EndAng, 360 - po.StartAng, _
                               ComponentMath.GetOriginPtByMbr(w.DblMbr), ComponentMath.GetRadiusByMbr(w.DblMbr), 360 - w.EndAng, 360 - w.StartAng) Then
                                If g.PenCode = iPenCode Then
                                    Return True
                                End If
                            End If
                        End If
                    Next
                End If
        End Select
        ' Any other block type, or no match, counts as not coincident.
        Return False
    End Function

End Class
