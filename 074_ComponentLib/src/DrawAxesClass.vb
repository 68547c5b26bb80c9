' Implements the interactive command that places an axis grid, either straight (four sides) or
' arc-shaped (radii and radial lines), from the values entered in a dialog. Init shows the dialog
' and arms the pick tool; MouseMove draws a throw-away preview through DrawAxesSrc, and LeftClick
' calls DrawAxes, which appends permanent CAD objects and then stores a header record plus one
' record per span. Every grid in the dialog is read the same way: column 1 is a span size, column
' 2 a repeat count, and the last row is excluded by looping to RowCount - 2. Af, AxesOrder and
' AxesType are the state shared across these calls, so Init must succeed before any other member
' runs.
Imports CadLib
''' <summary>
''' 放置轴网
''' </summary>
''' <remarks></remarks>
Partial Public Class DrawAxesClass
    Inherits AxesClass


    ''' <summary>
    ''' Label sequences taken from the dialog in Init. Running counters index into them, and the
    ''' Fx-prefixed lists are used when the RadioZX / ArcRadioZx option is unchecked.
    ''' </summary>
    Private AxesOrder As AxesOrderClass
    ''' <summary>
    ''' Sine and cosine of the straight-grid angle in degrees. They are recomputed before every
    ''' preview and placement, so they always follow the current dialog text; for example, an angle
    ''' of 90 gives 1 and about 0.
    ''' </summary>
    Private OffsetRateY As Double
    Private OffsetRateX As Double
    ''' <summary>
    ''' Larger of the total spans of the Down and Up grids, and of the Left and Right grids (see
    ''' GetGridMax). Used to shift the origin for insertion points 1 to 3.
    ''' </summary>
    Private XMax As Integer = 0
    Private YMax As Integer = 0
    ''' <summary>
    ''' Holds the negated project axes id from DrawAxes. It is stamped on every record and drawing
    ''' call of the placed grid, so all its objects share one identity. It stays 0 until the first
    ''' placement, and the preview never uses it.
    ''' </summary>
    Private AxesType As Integer = 0
    ''' <summary>
    ''' Dialog created in Init. All drawing, labelling and saving methods read its controls
    ''' directly, and the arc routines also write back into its txtAngleArc box.
    ''' </summary>
    Private Af As CreateAxesForm = Nothing
    ''' <summary>
    ''' 放置轴网初始化
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Init()
        ' The dialog is modal. On any result other than OK, KeyPress(0) is sent and setup stops
        ' before the layer, the label order or the pick tool are set.
        Af = New CreateAxesForm
        If Af.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Me.KeyPress(0)
            Exit Sub
        End If
        Me.InitLayer("轴网")
        ' Captured only after the dialog closes, so it reflects the labelling the user confirmed.
        AxesOrder = Af.AxesOrder
        ' The pick tool plus the prompt ("please pick a point") make the next left click deliver
        ' the insertion point.
        Me.CadObj.SetTool(ToolInfo.TOOL_PICK, Nothing, True)
        Me.CadObj.SetTipInfo(TipType.TIP_INFO, "请拾取点", "")

    End Sub

    ''' <summary>
    ''' 左键单击
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="ret"></param>
    ''' <remarks></remarks>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' The first traced real-coordinate point is the insertion point. NewStep is called before
        ' DrawAxes so that everything the grid appends follows the new step.
        Dim BegPoint As PointDouble = Me.CadObj.TraceReal(0)
        Me.CadObj.NewStep()
        Me.DrawAxes(BegPoint)
        Me.CadObj.SetTipInfo(TipType.TIP_INFO, "", "")
        ' The prompt is cleared and the component mode is reset to None, so one click places
        ' exactly one grid.
        Me.ReckonObj.SetComponentMode(ComponentType.None)
    End Sub

    ''' <summary>
    ''' 鼠标移动
    ''' </summary>
    ''' <param name="p"></param>
    ''' <remarks></remarks>
    Public Overrides Sub MouseMove(ByVal p As Point)
        ' Converts the cursor from screen to real coordinates and uses it as the insertion point.
        ' The preview therefore runs the same insertion-point logic as placement and shows where a
        ' click would put the grid.
        Dim EndPoint As PointDouble = Me.CadObj.SrcToReal(p)
        Dim BegPoint As PointDouble
        BegPoint = EndPoint

        Me.DrawAxesSrc(BegPoint)

    End Sub


    ''' <summary>
    ''' 绘制爬样
    ''' </summary>
    ''' <param name="BegPoint"></param>
    ''' <remarks></remarks>
    Private Sub DrawAxesSrc(ByVal BegPoint As PointDouble)
        ' RadioAcr selects the arc preview; any other choice gives the straight preview. DrawAxes
        ' makes the same choice, so the preview and the placed grid match.
        If Af.RadioAcr.Checked Then
            '多段弧
            Me.DrawAcrAxesSrc(BegPoint)
        Else
            '直线
            Me.DrawLineAxesSrc(BegPoint)
        End If
    End Sub

    Private Sub DrawLineAxesSrc(ByVal BegPoint As PointDouble)
        Dim Angle As Double = 0
        Dim Eddy As Double = 0
        ' A non-numeric angle falls back to 90 and a non-numeric rotation falls back to 0. These
        ' are the same defaults that DrawLineAxes uses and that DrawAxes stores.
        If Not IsNumeric(Af.txtAngle.Text) Then
            Angle = 90
        Else
            Angle = Af.txtAngle.Text
        End If

        If Not IsNumeric(Af.txtEddy.Text) Then
            Eddy = 0
        Else
            Eddy = Af.txtEddy.Text
        End If

        Me.OffsetRateY = Math.Sin(Angle * Math.PI / 180)
        Me.OffsetRateX = Math.Cos(Angle * Math.PI / 180)

        ' Down/Up spans give the extent along the rotation direction, and Left/Right spans give
        ' the extent along the axis angle.
        Me.XMax = GetGridMax(Af.grdDown, Af.grdUp)
        Me.YMax = GetGridMax(Af.grdLeft, Af.grdRight)
        Dim p As PointDouble

        p = Func.ComponentMath.GetExtendPt(BegPoint, 0, XMax / 2)
        p = TransPtByAngle(p, Me.YMax / 2, Angle)
        ' Insertion point 0 uses the picked point as the origin. Point 1 moves back YMax along
        ' Angle+Eddy+180, point 2 moves back XMax along Eddy+180 and then YMax, and any other
        ' value moves back XMax only. For example, with Angle 90 and Eddy 0, point 1 moves along
        ' 270 degrees by YMax.
        If Af.InsertPoint = 0 Then
            BegPoint = BegPoint
        ElseIf Af.InsertPoint = 1 Then
            BegPoint = Func.ComponentMath.GetExtendPt(BegPoint, Angle + Eddy + 180, Me.YMax)
        ElseIf Af.InsertPoint = 2 Then
            BegPoint = Func.ComponentMath.GetExtendPt(BegPoint, Eddy + 180, Me.XMax)
            BegPoint = Func.ComponentMath.GetExtendPt(BegPoint, Angle + Eddy + 180, Me.YMax)
        Else
            BegPoint = Func.ComponentMath.GetExtendPt(BegPoint, Eddy + 180, Me.XMax)
        End If

        ' A grid holding only its trailing row has no data, so that side is skipped.
        If Af.grdDown.RowCount > 1 Then
            DrawDownSrc(BegPoint, Angle, Eddy)
        End If
        If Af.grdLeft.RowCount > 1 Then
            DrawLeftSrc(BegPoint, Angle, Eddy)
        End If

        If Af.grdUp.RowCount > 1 Then
            DrawUpSrc(BegPoint, Angle, Eddy)
        End If

        If Af.grdRight.RowCount > 1 Then
            DrawRightSrc(BegPoint, Angle, Eddy)
        End If
    End Sub

    Private Function GetBepPoint(ByVal BegPoint As PointDouble, ByVal eddy As Double, ByVal angle As Double) As PointDouble


    End Function

    Private Sub DrawAcrAxesSrc(ByVal BegPoint As PointDouble)


        ' Nothing is previewed until at least one angle row exists, because the radial lines and
        ' the arc sweep depend on it.
        If Af.grdAngle.RowCount <= 1 Then
            Exit Sub
        End If

        Dim AxesLinePoint(1) As PointDouble
        Dim SrcAxesLinePoint() As PointDouble
        Dim AngleLength As Integer = 0
        Dim LineAngle As Integer = 0
        Dim RLength As Integer = 0
        Dim RLngngle As Integer = 0
        Dim AngleArc As Integer = 0
        Dim AngleSum As Integer = 0
        Dim j As Integer
        Dim LengthSum As Integer = 0
        Dim i As Integer
        ' AngleSum is the total sweep and LengthSum the total radial depth. For example, angle
        ' rows (30,2) and (15,1) give 75. Cells go through CInt here, so fractional entries are
        ' rounded, while DrawAcrAxes uses CDbl.
        For i = 0 To Af.grdAngle.RowCount - 2
            AngleSum += CInt(Af.grdAngle.Rows(i).Cells(1).Value) * CInt(Af.grdAngle.Rows(i).Cells(2).Value)
        Next

        For i = 0 To Af.grdLength.RowCount - 2
            LengthSum += CInt(Af.grdLength.Rows(i).Cells(1).Value) * CInt(Af.grdLength.Rows(i).Cells(2).Value)
        Next

        ' Sets the start angle. RadioAngle keeps the typed value, RadioX uses 360 - AngleSum and
        ' the remaining option uses 90 - AngleSum, so the sweep ends on the x or y axis; with
        ' AngleSum 75 these give 285 and 15. The result is written back into the dialog text box,
        ' and later reads rely on it.
        If Af.RadioAngle.Checked Then
            Af.txtAngleArc.Text = Af.txtAngleArc.Text
        ElseIf Af.RadioX.Checked Then
            Af.txtAngleArc.Text = 360 - AngleSum
        Else
            Af.txtAngleArc.Text = 90 - AngleSum
        End If

        ' Insertion point 0 treats the pick as the arc centre. Point 1 moves the centre back by
        ' the radius along the start angle, so the pick lies on the inner arc. Point 2 moves it
        ' back by radius + LengthSum, so the pick lies on the outer arc. Other values leave the
        ' centre unchanged.
        If Af.InsertPointArc = 0 Then
            BegPoint.X = BegPoint.X + 0
            BegPoint.Y = BegPoint.Y + 0
        ElseIf Af.InsertPointArc = 1 Then
            BegPoint = Func.ComponentMath.GetExtendPt(BegPoint, Af.txtAngleArc.Text, 0 - CInt(Af.txtRadius.Text))
        ElseIf Af.InsertPointArc = 2 Then
            BegPoint = Func.ComponentMath.GetExtendPt(BegPoint, Af.txtAngleArc.Text, 0 - (CInt(Af.txtRadius.Text) + LengthSum))
        End If
        RLength = CInt(Af.txtRadius.Text)
        ' The inner arc is drawn at the typed radius, from the start angle to start + AngleSum.
        DrawArc(BegPoint, RLength, CInt(Af.txtAngleArc.Text), AngleSum + CInt(Af.txtAngleArc.Text))
        ' Each length row adds its span once per repeat and draws an arc at the new radius. After
        ' the loop, RLength is the outer radius, radius + LengthSum, which the radial lines below
        ' use.
        For i = 0 To Af.grdLength.RowCount - 2
            For j = 0 To CInt(Af.grdLength.Rows(i).Cells(2).Value) - 1
                RLngngle = RLength
                RLength = RLength + CInt(Af.grdLength.Rows(i).Cells(1).Value)
                DrawArc(BegPoint, RLength, CInt(Af.txtAngleArc.Text), AngleSum + CInt(Af.txtAngleArc.Text))
            Next
        Next
        ReDim SrcAxesLinePoint(1)
        AxesLinePoint(0) = New PointDouble
        AxesLinePoint(1) = New PointDouble
        ' The first radial line runs along the start angle from the inner radius to the outer
        ' radius.
        AxesLinePoint(0).X = CInt(Af.txtRadius.Text) * Math.Cos(CInt(Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.X
        AxesLinePoint(0).Y = CInt(Af.txtRadius.Text) * Math.Sin(CInt(Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.Y
        AxesLinePoint(1).X = (CInt(Af.txtRadius.Text) + LengthSum) * Math.Cos(CInt(Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.X
        AxesLinePoint(1).Y = (CInt(Af.txtRadius.Text) + LengthSum) * Math.Sin(CInt(Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.Y
        RealToSrc(AxesLinePoint, SrcAxesLinePoint)
        CadObj.g.DrawLine(Pens.White, SrcAxesLinePoint(0).X, SrcAxesLinePoint(0).Y, SrcAxesLinePoint(1).X, SrcAxesLinePoint(1).Y)
        ' LineAngle accumulates the angle steps, and each radial line is drawn at start +
        ' LineAngle. With rows (30,2),(15,1) and start 285, lines appear at 315, 345 and 360 after
        ' the first one at 285.
        For i = 0 To Af.grdAngle.RowCount - 2
            For j = 0 To CInt(Af.grdAngle.Rows(i).Cells(2).Value) - 1
                AngleArc = LineAngle
                LineAngle = LineAngle + CInt(Af.grdAngle.Rows(i).Cells(1).Value)
                AxesLinePoint(0).X = CInt(Af.txtRadius.Text) * Math.Cos((LineAngle + CInt(Af.txtAngleArc.Text)) / 180 * Math.PI) + BegPoint.X
                AxesLinePoint(0).Y = CInt(Af.txtRadius.Text) * Math.Sin((LineAngle + CInt(Af.txtAngleArc.Text)) / 180 * Math.PI) + BegPoint.Y
                AxesLinePoint(1).X = RLength * Math.Cos((LineAngle + CInt(Af.txtAngleArc.Text)) / 180 * Math.PI) + BegPoint.X
                AxesLinePoint(1).Y = RLength * Math.Sin((LineAngle + CInt(Af.txtAngleArc.Text)) / 180 * Math.PI) + BegPoint.Y
                RealToSrc(AxesLinePoint, SrcAxesLinePoint)
                CadObj.g.DrawLine(Pens.White, SrcAxesLinePoint(0).X, SrcAxesLinePoint(0).Y, SrcAxesLinePoint(1).X, SrcAxesLinePoint(1).Y)
            Next
        Next
    End Sub
    ''' <summary>
    ''' GetArcTowPs supplies an arc end point. The centre and that point are converted to screen
    ''' coordinates and their distance becomes the screen radius; a zero radius draws nothing.
    ''' </summary>
    Private Sub DrawArc(ByVal pt As PointDouble, ByVal r As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
        Dim pts(1) As PointDouble
        Dim srcPt As PointDouble = New PointDouble
        Dim SrcPts() As PointDouble
        Call Func.ComponentMath.GetArcTowPs(pt, r, StartAngle, EndAngle, pts)
        ReDim SrcPts(1)
        pt = CadObj.RealToSrc(pt)
        srcPt = CadObj.RealToSrc(pts(0))
        r = Func.ComponentMath.CalcDistance(pt, srcPt)
        If r = 0 Then
            Exit Sub
        End If
        ' The drawing call gets start 360 - EndAngle and sweep EndAngle - StartAngle, which turns
        ' the counter-clockwise real range into the screen convention. For example, 285 to 360
        ' becomes start 0 with sweep 75.
        CadObj.g.DrawArc(Pens.White, CSng(pt.X - r), CSng(pt.Y - r), CSng(2 * r), CSng(2 * r), CSng(360 - EndAngle), CSng(EndAngle - StartAngle))
    End Sub
    ''' <summary>
    ''' 绘制轴网的函数
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DrawAxes(ByVal BegPoint As PointDouble)
        ' The id comes from the database before any drawing, and its negation becomes AxesType.
        ' Every object appended by DrawAcrAxes or DrawLineAxes then carries it.
        Dim pid As Integer = Func.DBOperationClass.GetNextPrj_axesId()
        Me.AxesType = -pid
        ' Arc grids are stored as type 2 with the radius, the label flags, the order flags, the
        ' direction string and InsertPointArc. Straight grids are stored as type 1 with the angle
        ' and rotation (defaults 90 and 0), radius 0 and an empty direction string. The picked
        ' point is stored before any insertion shift, as integers.
        If Af.RadioAcr.Checked Then
            '多段弧
            Call Me.DrawAcrAxes(BegPoint)
            Dim arclabel As String = GetArcLabel()
            Dim ArcOrder As String = GetArcOrder()
            Dim Arcsnap As String = Me.GetArcsnap()
            Call Me.InsertAxesInfo(pid, Me.CadObj.CurPaper, 2, arclabel, ArcOrder, 0, 0, CInt(Af.txtRadius.Text), Arcsnap, Af.InsertPointArc, CInt(BegPoint.X), CInt(BegPoint.Y))
            Call SaveArcAxes(pid)
        Else
            '直线
            Call Me.DrawLineAxes(BegPoint)
            Dim LineLabel As String = GetLineLabel()
            Dim LineOrder As String = GetLineOrder()
            Call Me.InsertAxesInfo(pid, Me.CadObj.CurPaper, 1, LineLabel, LineOrder, If(IsNumeric(Af.txtAngle.Text), CSng(Af.txtAngle.Text), CSng(90)), If(IsNumeric(Af.txtEddy.Text), CSng(Af.txtEddy.Text), CSng(0)), 0, "", Af.InsertPoint, CInt(BegPoint.X), CInt(BegPoint.Y))
            Call SaveLineAxes(pid)
        End If


    End Sub

    ''' <summary>
    ''' 绘制直线轴网
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DrawLineAxes(ByVal BegPoint As PointDouble)
        ' Same defaults, extents and insertion-point cases as DrawLineAxesSrc, so the placed grid
        ' lands where the preview showed it.
        Dim Angle As Double = 0
        Dim Eddy As Double = 0
        If Not IsNumeric(Af.txtAngle.Text) Then
            Angle = 90
        Else
            Angle = Af.txtAngle.Text
        End If

        If Not IsNumeric(Af.txtEddy.Text) Then
            Eddy = 0
        Else
            Eddy = Af.txtEddy.Text
        End If

        Me.OffsetRateY = Math.Sin(Angle * Math.PI / 180)
        Me.OffsetRateX = Math.Cos(Angle * Math.PI / 180)

        Me.XMax = GetGridMax(Af.grdDown, Af.grdUp)
        Me.YMax = GetGridMax(Af.grdLeft, Af.grdRight)

        If Af.InsertPoint = 0 Then
            BegPoint = BegPoint
        ElseIf Af.InsertPoint = 1 Then
            BegPoint = Func.ComponentMath.GetExtendPt(BegPoint, Angle + Eddy + 180, Me.YMax)
        ElseIf Af.InsertPoint = 2 Then
            BegPoint = Func.ComponentMath.GetExtendPt(BegPoint, Eddy + 180, Me.XMax)
            BegPoint = Func.ComponentMath.GetExtendPt(BegPoint, Angle + Eddy + 180, Me.YMax)
        Else
            BegPoint = Func.ComponentMath.GetExtendPt(BegPoint, Eddy + 180, Me.XMax)
        End If

        If Af.grdDown.RowCount > 1 Then
            DrawDown(BegPoint, Angle, Eddy)
        End If
        If Af.grdLeft.RowCount > 1 Then
            DrawLeft(BegPoint, Angle, Eddy)
        End If

        If Af.grdUp.RowCount > 1 Then
            DrawUp(BegPoint, Angle, Eddy)
        End If

        If Af.grdRight.RowCount > 1 Then
            DrawRight(BegPoint, Angle, Eddy)
        End If
        ' Once all sides are appended, the display is refreshed, the traced points are reset and
        ' the view is repainted.
        Me.CadObj.RefreshShow()
        Me.CadObj.ResetTracePS()
        Me.CadObj.Repaint(1)
    End Sub

    Private Function ApendAxesParam() As Integer
    End Function
    ''' <summary>
    ''' 绘制弧线轴网
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DrawAcrAxes(ByVal BegPoint As PointDouble)



        ' Returns without appending anything when there are no angle rows. Nothing is undone, and
        ' DrawAxes still goes on to save the header.
        If Af.grdAngle.RowCount <= 1 Then
            Exit Sub
        End If

        Dim RealPoint2 As PointDouble
        Dim RealPoint1 As PointDouble
        Dim RealPoint3 As PointDouble
        Dim REALRADIUS As Double = 0
        Dim REALRLNgLE As Double = 0
        Dim REALRLNgTH As Double = 0
        Dim REALRLngngle As Double = 0
        Dim Layeri As Integer = 0
        Dim LayerLengthi As Integer = 0
        Dim LayerAnglei As Integer = 0
        Dim LayerLengthName As String = Nothing
        Dim LayerAngleName As String = Nothing
        Dim LayerLNgTHJ As Integer = 0
        Dim GraphyRec As GraphyRec
        Dim AngleSum As Double = 0
        Dim LengthSum As Double = 0
        ' Same totals as the preview, but using CDbl, so fractional spans and angles are kept.
        For i = 0 To Af.grdAngle.RowCount - 2
            AngleSum += CDbl(Af.grdAngle.Rows(i).Cells(1).Value) * CDbl(Af.grdAngle.Rows(i).Cells(2).Value)
        Next

        For i = 0 To Af.grdLength.RowCount - 2
            LengthSum += CDbl(Af.grdLength.Rows(i).Cells(1).Value) * CDbl(Af.grdLength.Rows(i).Cells(2).Value)
        Next

        If Af.RadioAngle.Checked Then
            Af.txtAngleArc.Text = Af.txtAngleArc.Text
        ElseIf Af.RadioX.Checked Then
            Af.txtAngleArc.Text = 360 - AngleSum
        Else
            Af.txtAngleArc.Text = 90 - AngleSum
        End If
        ' The start angle is taken after the write-back above. GetArcPtLoction uses it as the
        ' rotation applied to the length-label points.
        Dim BegAngle As Double = Af.txtAngleArc.Text

        If Af.InsertPointArc = 0 Then
            BegPoint.X = BegPoint.X + 0
            BegPoint.Y = BegPoint.Y + 0
        ElseIf Af.InsertPointArc = 1 Then
            BegPoint = Func.ComponentMath.GetExtendPt(BegPoint, Af.txtAngleArc.Text, 0 - CInt(Af.txtRadius.Text))
        ElseIf Af.InsertPointArc = 2 Then
            BegPoint = Func.ComponentMath.GetExtendPt(BegPoint, Af.txtAngleArc.Text, 0 - (CInt(Af.txtRadius.Text) + LengthSum))
        End If
        ''------------------------------------------------------------------------------
        GraphyRec = New GraphyRec
        REALRADIUS = CDbl(Af.txtRadius.Text)
        GraphyRec.type = Me.AxesType
        ' Every appended object takes a fresh value from ProjFid.NextVal. The single GraphyRec is
        ' reused, and its fid and caption are overwritten before each append.
        Dim fid As Integer = ProjFid.NextVal
        GraphyRec.fid = fid
        ' Layeri counts the arcs from the inside out (0 is the inner arc) and picks each arc's
        ' label from the forward or the Fx list.
        If Af.ArcRadioZx.Checked Then
            LayerLengthName = Me.AxesOrder.AxesLength(Layeri)
        Else
            LayerLengthName = Me.AxesOrder.FxAxesLength(Layeri)
        End If

        GraphyRec.caption = LayerLengthName
        Call Me.AxesArc(Me.RealFNO, GraphyRec, Me.CadObj, Func.ComponentMath.PointDblToPoint(BegPoint), REALRADIUS, Af.txtAngleArc.Text, AngleSum + Af.txtAngleArc.Text)
        ' Label points are first built on the +x side of the centre at the inner radius, offset in
        ' y by 500, 2000 and 2700 (negative when RadioStar is checked, positive otherwise), and
        ' then rotated about the centre. With RadioStar they sit just outside the start radial
        ' line; otherwise GetArcPtLoction adds AngleSum and they sit beyond the end radial line.
        If Af.CheckBoxLength.Checked Then
            If Af.RadioStar.Checked Then
                RealPoint2 = New PointDouble(BegPoint.X + REALRADIUS, BegPoint.Y - 500)
                RealPoint2 = Me.GetArcPtLoction(RealPoint2, BegPoint, BegAngle)
                RealPoint1 = New PointDouble(BegPoint.X + REALRADIUS, BegPoint.Y - 2000)
                RealPoint1 = Me.GetArcPtLoction(RealPoint1, BegPoint, BegAngle)
                RealPoint3 = New PointDouble(BegPoint.X + REALRADIUS, BegPoint.Y - 2700)
                RealPoint3 = Me.GetArcPtLoction(RealPoint3, BegPoint, BegAngle)
            Else
                RealPoint2 = New PointDouble(BegPoint.X + REALRADIUS, BegPoint.Y + 500)
                RealPoint2 = Me.GetArcPtLoction(RealPoint2, BegPoint, BegAngle)
                RealPoint1 = New PointDouble(BegPoint.X + REALRADIUS, BegPoint.Y + 2000)
                RealPoint1 = Me.GetArcPtLoction(RealPoint1, BegPoint, BegAngle)
                RealPoint3 = New PointDouble(BegPoint.X + REALRADIUS, BegPoint.Y + 2700)
                RealPoint3 = Me.GetArcPtLoction(RealPoint3, BegPoint, BegAngle)
            End If
            ' Leader from the 500 point to the 2000 point, with the label circle centred at 2700.
            ' The circle radius is 500, which leaves a 200 gap to the leader.
            Call Me.DrawAxesLabel1(fid, Me.CadObj, RealPoint2, RealPoint1, RealPoint3, LayerLengthName)
        End If

        Layeri = Layeri + 1
        For LayerLengthi = 0 To Af.grdLength.RowCount - 2
            ' REALRLngngle keeps the previous radius, so the span dimension below runs from the
            ' previous arc to the current one. REALRADIUS ends as the outer radius.
            For LayerLNgTHJ = 0 To CInt(Af.grdLength.Rows(LayerLengthi).Cells(2).Value) - 1
                REALRLngngle = REALRADIUS
                REALRADIUS = REALRADIUS + CDbl(Af.grdLength.Rows(LayerLengthi).Cells(1).Value)

                fid = ProjFid.NextVal
                GraphyRec.fid = fid

                If Af.ArcRadioZx.Checked Then
                    LayerLengthName = Me.AxesOrder.AxesLength(Layeri)
                Else
                    LayerLengthName = Me.AxesOrder.FxAxesLength(Layeri)
                End If
                GraphyRec.caption = LayerLengthName
                Call Me.AxesArc(Me.RealFNO, GraphyRec, Me.CadObj, Func.ComponentMath.PointDblToPoint(BegPoint), REALRADIUS, Af.txtAngleArc.Text, AngleSum + Af.txtAngleArc.Text)
                If Af.CheckBoxLength.Checked Then
                    If Af.RadioStar.Checked Then
                        RealPoint2 = New PointDouble(BegPoint.X + REALRLngngle, BegPoint.Y - 1000)
                        RealPoint2 = Me.GetArcPtLoction(RealPoint2, BegPoint, BegAngle)
                        RealPoint1 = New PointDouble(BegPoint.X + REALRADIUS, BegPoint.Y - 1000)
                        RealPoint1 = Me.GetArcPtLoction(RealPoint1, BegPoint, BegAngle)
                    Else
                        RealPoint2 = New PointDouble(BegPoint.X + REALRLngngle, BegPoint.Y + 1000)
                        RealPoint2 = Me.GetArcPtLoction(RealPoint2, BegPoint, BegAngle)
                        RealPoint1 = New PointDouble(BegPoint.X + REALRADIUS, BegPoint.Y + 1000)
                        RealPoint1 = Me.GetArcPtLoction(RealPoint1, BegPoint, BegAngle)
                    End If
                    ' The span dimension gets its own fid and shows the row's span value. The arc
                    ' label drawn afterwards uses fid, the id of the arc just appended, not the id
                    ' of the dimension line.
                    GraphyRec.fid = ProjFid.NextVal
                    GraphyRec.caption = Af.grdLength.Rows(LayerLengthi).Cells(1).Value
                    Me.AxesLine(Me.RealOFNO, GraphyRec, Me.CadObj, RealPoint2, RealPoint1)
                    Me.Font(Me.RealOFFNO, GraphyRec.fid, Me.AxesType, Me.CadObj, RealPoint2, RealPoint1, Af.grdLength.Rows(LayerLengthi).Cells(1).Value)
                    If Af.RadioStar.Checked Then
                        RealPoint2 = New PointDouble(BegPoint.X + REALRADIUS, BegPoint.Y - 500)
                        RealPoint2 = Me.GetArcPtLoction(RealPoint2, BegPoint, BegAngle)
                        RealPoint1 = New PointDouble(BegPoint.X + REALRADIUS, BegPoint.Y - 2000)
                        RealPoint1 = Me.GetArcPtLoction(RealPoint1, BegPoint, BegAngle)
                        RealPoint3 = New PointDouble(BegPoint.X + REALRADIUS, BegPoint.Y - 2700)
                        RealPoint3 = Me.GetArcPtLoction(RealPoint3, BegPoint, BegAngle)
                    Else
                        RealPoint2 = New PointDouble(BegPoint.X + REALRADIUS, BegPoint.Y + 500)
                        RealPoint2 = Me.GetArcPtLoction(RealPoint2, BegPoint, BegAngle)
                        RealPoint1 = New PointDouble(BegPoint.X + REALRADIUS, BegPoint.Y + 2000)
                        RealPoint1 = Me.GetArcPtLoction(RealPoint1, BegPoint, BegAngle)
                        RealPoint3 = New PointDouble(BegPoint.X + REALRADIUS, BegPoint.Y + 2700)
                        RealPoint3 = Me.GetArcPtLoction(RealPoint3, BegPoint, BegAngle)
                    End If

                    Call Me.DrawAxesLabel1(fid, Me.CadObj, RealPoint2, RealPoint1, RealPoint3, LayerLengthName)
                End If
                Layeri = Layeri + 1
            Next
        Next

        ' The first radial line runs along the start angle from the inner radius to radius +
        ' LengthSum, which equals REALRADIUS at this point. It is labelled with entry 0 of the
        ' angle list.
        RealPoint2.X = CInt(Af.txtRadius.Text) * Math.Cos(CInt(Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.X
        RealPoint2.Y = CInt(Af.txtRadius.Text) * Math.Sin(CInt(Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.Y
        RealPoint1.X = (CInt(Af.txtRadius.Text) + LengthSum) * Math.Cos(CInt(Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.X
        RealPoint1.Y = (CInt(Af.txtRadius.Text) + LengthSum) * Math.Sin(CInt(Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.Y

        fid = ProjFid.NextVal
        GraphyRec.fid = fid
        If Af.ArcRadioZx.Checked Then
            LayerAngleName = Me.AxesOrder.AxesAngle(LayerAnglei)
        Else
            LayerAngleName = Me.AxesOrder.FxAxesAngle(LayerAnglei)
        End If
        GraphyRec.caption = LayerAngleName
        Call Me.AxesLine(Me.RealFNO, GraphyRec, Me.CadObj, RealPoint2, RealPoint1)

        If Af.CheckBoxAngle.Checked Then
            ' Its label is placed along the same ray, 500, 2000 and 2700 beyond the outer radius.
            RealPoint2.X = (LengthSum + CDbl(Af.txtRadius.Text) + 500) * Math.Cos(CDbl(Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.X
            RealPoint2.Y = (LengthSum + CDbl(Af.txtRadius.Text) + 500) * Math.Sin(CDbl(Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.Y
            RealPoint1.X = (LengthSum + CDbl(Af.txtRadius.Text) + 2000) * Math.Cos(CDbl(Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.X
            RealPoint1.Y = (LengthSum + CDbl(Af.txtRadius.Text) + 2000) * Math.Sin(CDbl(Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.Y
            RealPoint3.X = (LengthSum + CDbl(Af.txtRadius.Text) + 2700) * Math.Cos(CDbl(Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.X
            RealPoint3.Y = (LengthSum + CDbl(Af.txtRadius.Text) + 2700) * Math.Sin(CDbl(Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.Y
            Me.DrawAxesLabel1(fid, Me.CadObj, RealPoint2, RealPoint1, RealPoint3, LayerAngleName)
        End If

        LayerAnglei = LayerAnglei + 1
        ' LayerLengthi is reused here as the row index into the angle grid. REALRLNgLE is the
        ' cumulative angle offset and REALRLNgTH holds the previous offset. Each ray runs from the
        ' inner to the outer radius at start + offset.
        For LayerLengthi = 0 To Af.grdAngle.RowCount - 2
            For LayerLNgTHJ = 0 To CInt(Af.grdAngle.Rows(LayerLengthi).Cells(2).Value) - 1
                REALRLNgTH = REALRLNgLE
                REALRLNgLE = REALRLNgLE + CDbl(Af.grdAngle.Rows(LayerLengthi).Cells(1).Value)
                RealPoint2.X = CDbl(Af.txtRadius.Text) * Math.Cos((REALRLNgLE + Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.X
                RealPoint2.Y = CDbl(Af.txtRadius.Text) * Math.Sin((REALRLNgLE + Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.Y
                RealPoint1.X = REALRADIUS * Math.Cos((REALRLNgLE + Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.X
                RealPoint1.Y = REALRADIUS * Math.Sin((REALRLNgLE + Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.Y

                fid = ProjFid.NextVal
                GraphyRec.fid = fid
                If Af.ArcRadioZx.Checked Then
                    LayerAngleName = Me.AxesOrder.AxesAngle(LayerAnglei)
                Else
                    LayerAngleName = Me.AxesOrder.FxAxesAngle(LayerAnglei)
                End If
                GraphyRec.caption = LayerAngleName
                Call Me.AxesLine(Me.RealFNO, GraphyRec, Me.CadObj, RealPoint2, RealPoint1)
                RealPoint2.X = (REALRADIUS + 500) * Math.Cos((REALRLNgLE + Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.X
                RealPoint2.Y = (REALRADIUS + 500) * Math.Sin((REALRLNgLE + Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.Y
                RealPoint1.X = (REALRADIUS + 2000) * Math.Cos((REALRLNgLE + Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.X
                RealPoint1.Y = (REALRADIUS + 2000) * Math.Sin((REALRLNgLE + Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.Y

                RealPoint3.X = (REALRADIUS + 2700) * Math.Cos((REALRLNgLE + Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.X
                RealPoint3.Y = (REALRADIUS + 2700) * Math.Sin((REALRLNgLE + Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.Y
                If Af.CheckBoxAngle.Checked Then
                    Me.DrawAxesLabel1(fid, Me.CadObj, RealPoint2, RealPoint1, RealPoint3, LayerAngleName)
                End If

                ' Each angle step gets a dimension arc 1000 outside the outer radius, between the
                ' previous and the current ray, with its text at the mid angle. For example, start
                ' 285 with a step of 30 draws 285 to 315 with text at 300.
                If Af.CheckBoxAngle.Checked Then
                    fid = ProjFid.NextVal
                    Me.Arc(Me.RealOFNO, fid, Me.AxesType, Me.CadObj, BegPoint, REALRADIUS + 1000, REALRLNgTH + Af.txtAngleArc.Text, REALRLNgLE + Af.txtAngleArc.Text)
                    RealPoint2.X = (CDbl(Af.txtRadius.Text) + LengthSum + 1000) * Math.Cos(((REALRLNgLE + REALRLNgTH) / 2 + Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.X
                    RealPoint2.Y = (CDbl(Af.txtRadius.Text) + LengthSum + 1000) * Math.Sin(((REALRLNgLE + REALRLNgTH) / 2 + Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.Y
                    Me.Font(Me.RealOFFNO, fid, Me.AxesType, Me.CadObj, RealPoint2, RealPoint2, Af.grdAngle.Rows(LayerLengthi).Cells(1).Value)
                End If

                LayerAnglei = LayerAnglei + 1

            Next
        Next
        ' The overall depth dimension runs from the inner to the outer radius, offset 1500 to the
        ' same side as the length labels, with LengthSum as its text.
        If Af.CheckBoxLength.Checked Then
            If Af.RadioStar.Checked Then
                RealPoint2 = New PointDouble(BegPoint.X + CDbl(Af.txtRadius.Text), BegPoint.Y - 1500)
                RealPoint2 = Me.GetArcPtLoction(RealPoint2, BegPoint, BegAngle)
                RealPoint1 = New PointDouble(BegPoint.X + REALRADIUS, BegPoint.Y - 1500)
                RealPoint1 = Me.GetArcPtLoction(RealPoint1, BegPoint, BegAngle)
            Else
                RealPoint2 = New PointDouble(BegPoint.X + CDbl(Af.txtRadius.Text), BegPoint.Y + 1500)
                RealPoint2 = Me.GetArcPtLoction(RealPoint2, BegPoint, BegAngle)
                RealPoint1 = New PointDouble(BegPoint.X + REALRADIUS, BegPoint.Y + 1500)
                RealPoint1 = Me.GetArcPtLoction(RealPoint1, BegPoint, BegAngle)
            End If
            fid = ProjFid.NextVal
            GraphyRec.fid = fid
            GraphyRec.caption = ""
            Me.AxesLine(Me.RealFNO5, GraphyRec, Me.CadObj, RealPoint2, RealPoint1)
            Me.Font(Me.RealOFFNO, fid, Me.AxesType, Me.CadObj, RealPoint2, RealPoint1, CStr(LengthSum))
        End If

        ' The overall sweep dimension is an arc 1500 outside the outer radius covering the whole
        ' AngleSum, with its text at the mid angle.
        If Af.CheckBoxAngle.Checked Then
            fid = ProjFid.NextVal
            Me.Arc(Me.RealFNO5, fid, Me.AxesType, Me.CadObj, BegPoint, REALRADIUS + 1500, Af.txtAngleArc.Text, AngleSum + Af.txtAngleArc.Text)
            RealPoint3.X = (REALRADIUS + 1500) * Math.Cos((AngleSum / 2 + Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.X
            RealPoint3.Y = (REALRADIUS + 1500) * Math.Sin((AngleSum / 2 + Af.txtAngleArc.Text) / 180 * Math.PI) + BegPoint.Y
            Me.Font(Me.RealOFFNO, fid, Me.AxesType, Me.CadObj, RealPoint3, RealPoint3, CStr(AngleSum))
        End If

        Me.CadObj.ResetTracePS()
        Me.CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Returns without touching SrcPs when the input is Nothing or empty. Otherwise SrcPs is
    ''' reallocated to the same length and filled point by point, which is why it is ByRef.
    ''' </summary>
    Private Sub RealToSrc(ByVal RealPs() As PointDouble, ByRef SrcPs() As PointDouble)

        If RealPs Is Nothing Then
            Exit Sub
        End If

        If RealPs.Length = 0 Then
            Exit Sub
        End If

        ReDim SrcPs(RealPs.Length - 1)
        Dim i As Integer
        Dim p As PointDouble

        For i = 0 To RealPs.Length - 1
            p = RealPs(i)
            SrcPs(i) = CadObj.RealToSrc(p)
        Next

    End Sub
    ''' <summary>
    ''' Sums span times count over each grid's data rows and returns the larger total. For example,
    ''' Down (6000,3) gives 18000 and Up (9000,1) gives 9000, so the result is 18000. Two empty
    ''' grids give 0.
    ''' </summary>
    Private Function GetGridMax(ByVal grd1 As DataGridView, ByVal grd2 As DataGridView) As Integer

        Dim SumL1 As Integer = 0
        Dim SumL2 As Integer = 0
        Dim SumL As Integer = 0

        For i As Integer = 0 To grd1.RowCount - 2

            SumL1 = SumL1 + CInt(grd1.Rows(i).Cells(1).Value) * CInt(grd1.Rows(i).Cells(2).Value)

        Next

        For i As Integer = 0 To grd2.RowCount - 2

            SumL2 = SumL2 + CInt(grd2.Rows(i).Cells(1).Value) * CInt(grd2.Rows(i).Cells(2).Value)

        Next

        If SumL1 < SumL2 Then
            SumL1 = SumL2
        End If

        Return SumL1

    End Function

    ''' <summary>
    ''' 弧线轴网上穿线,脚线上动态线的绘制
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="BegPoint"></param>
    ''' <param name="eddy"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPointLoction(ByVal pt As PointDouble, ByVal BegPoint As PointDouble, ByVal eddy As Double) As PointDouble
        ' Finds the polar angle of pt about BegPoint with Atan plus quadrant corrections (dx -1,
        ' dy -1 gives 45+180=225; dx -1, dy 1 gives -45+180=135). It then adds eddy and rebuilds
        ' the point at the same distance, which rotates pt about BegPoint. A point straight above
        ' gives Atan of +Infinity, which is 90.
        Dim myK As Double
        Dim Angle As Double
        Dim OffsetK As Double = (pt.Y - BegPoint.Y) / (pt.X - BegPoint.X)

        If (pt.Y - BegPoint.Y >= 0) And (pt.X - BegPoint.X >= 0) Then
            myK = Math.Atan(OffsetK)
            Angle = myK * 180 / (Math.PI)
        ElseIf (pt.Y - BegPoint.Y < 0) And (pt.X - BegPoint.X < 0) Then
            myK = Math.Atan(OffsetK)
            Angle = myK * 180 / (Math.PI) + 180
        ElseIf (pt.Y - BegPoint.Y > 0) And (pt.X - BegPoint.X < 0) Then
            myK = Math.Atan(OffsetK)
            Angle = myK * 180 / (Math.PI) + 180
        ElseIf (pt.Y - BegPoint.Y < 0) And (pt.X - BegPoint.X > 0) Then
            myK = Math.Atan(OffsetK)
            Angle = myK * 180 / (Math.PI) + 360
        ElseIf ((pt.Y - BegPoint.Y = 0) And (pt.X - BegPoint.X < 0)) Then
            Angle = 180
        ElseIf ((pt.Y - BegPoint.Y < 0) And (pt.X - BegPoint.X = 0)) Then
            Angle = 270
        End If
        Angle = Angle + eddy
        Dim r As Double
        Dim ReturnPoint As New PointDouble
        r = Math.Sqrt((pt.X - BegPoint.X) * (pt.X - BegPoint.X) + (pt.Y - BegPoint.Y) * (pt.Y - BegPoint.Y))
        ReturnPoint.X = r * Math.Cos(Angle * Math.PI / 180) + BegPoint.X
        ReturnPoint.Y = r * Math.Sin(Angle * Math.PI / 180) + BegPoint.Y
        Return ReturnPoint
    End Function

    ''' <summary>
    ''' Same rotation as GetPointLoction. When RadioStar is unchecked, the current AngleSum from the
    ''' angle grid is added, so arc labels move from the start ray to the end ray.
    ''' </summary>
    Private Function GetArcPtLoction(ByVal pt As PointDouble, ByVal BegPoint As PointDouble, ByVal eddy As Double) As PointDouble
        Dim myK As Double
        Dim Angle As Double
        Dim OffsetK As Double = (pt.Y - BegPoint.Y) / (pt.X - BegPoint.X)

        If (pt.Y - BegPoint.Y >= 0) And (pt.X - BegPoint.X >= 0) Then
            myK = Math.Atan(OffsetK)
            Angle = myK * 180 / (Math.PI)
        ElseIf (pt.Y - BegPoint.Y < 0) And (pt.X - BegPoint.X < 0) Then
            myK = Math.Atan(OffsetK)
            Angle = myK * 180 / (Math.PI) + 180
        ElseIf (pt.Y - BegPoint.Y > 0) And (pt.X - BegPoint.X < 0) Then
            myK = Math.Atan(OffsetK)
            Angle = myK * 180 / (Math.PI) + 180
        ElseIf (pt.Y - BegPoint.Y < 0) And (pt.X - BegPoint.X > 0) Then
            myK = Math.Atan(OffsetK)
            Angle = myK * 180 / (Math.PI) + 360
        ElseIf ((pt.Y - BegPoint.Y = 0) And (pt.X - BegPoint.X < 0)) Then
            Angle = 180
        ElseIf ((pt.Y - BegPoint.Y < 0) And (pt.X - BegPoint.X = 0)) Then
            Angle = 270
        End If
        If Af.RadioStar.Checked Then

            Angle = Angle
        Else
            Dim AngleSum As Double = 0
            For i = 0 To Af.grdAngle.Rows.Count - 2
                AngleSum += CDbl(Af.grdAngle.Rows(i).Cells(1).Value) * CDbl(Af.grdAngle.Rows(i).Cells(2).Value)
            Next
            Angle += AngleSum
        End If

        Angle = Angle + eddy
        Dim r As Double
        Dim ReturnPoint As New PointDouble
        r = Math.Sqrt((pt.X - BegPoint.X) * (pt.X - BegPoint.X) + (pt.Y - BegPoint.Y) * (pt.Y - BegPoint.Y))
        ReturnPoint.X = r * Math.Cos(Angle * Math.PI / 180) + BegPoint.X
        ReturnPoint.Y = r * Math.Sin(Angle * Math.PI / 180) + BegPoint.Y
        Return ReturnPoint
    End Function

    ''' <summary>
    ''' The leader, the circle (radius 500) and the text all share the given fid and the grid's
    ''' AxesType, so they stay tied to the object they label.
    ''' </summary>
    Private Sub DrawAxesLabel1(ByVal fid As Integer, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pt3 As PointDouble, ByVal caption As String)
        Dim GraphyRec As New GraphyRec
        GraphyRec.fid = fid
        GraphyRec.caption = caption
        GraphyRec.type = Me.AxesType
        Call Me.AxesLine(Me.RealFNO1, GraphyRec, CadObj, pt1, pt2)
        Me.AxesCircle(Me.RealFNO2, fid, GraphyRec.type, CadObj, pt3, 500)
        Me.AxesFont(Me.RealFFNO1, fid, GraphyRec.type, CadObj, pt3, pt3, caption)
    End Sub

    ''' <summary>
    ''' Identical to DrawAxesLabel1 except for the layer numbers used for the line, the circle and
    ''' the text.
    ''' </summary>
    Private Sub DrawAxesLabel2(ByVal fid As Integer, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pt3 As PointDouble, ByVal caption As String)

        Dim GraphyRec As New GraphyRec
        GraphyRec.fid = fid
        GraphyRec.caption = caption
        GraphyRec.type = Me.AxesType
        Call Me.AxesLine(Me.RealFNO3, GraphyRec, CadObj, pt1, pt2)
        Me.AxesCircle(Me.RealFNO4, fid, GraphyRec.type, CadObj, pt3, 500)
        Me.AxesFont(Me.RealFFNO2, fid, GraphyRec.type, CadObj, pt3, pt3, caption)
    End Sub

    ''' <summary>
    ''' Rotates Target about Origin by Eddy degrees, keeping its distance, using the same quadrant
    ''' logic as GetPointLoction.
    ''' </summary>
    Private Function TransPtByEddy(ByVal Origin As PointDouble, ByVal Target As PointDouble, ByVal Eddy As Double) As PointDouble
        Dim myK As Double
        Dim Angle As Double
        Dim OffsetK As Double = (Target.Y - Origin.Y) / (Target.X - Origin.X)

        If (Target.Y - Origin.Y >= 0) And (Target.X - Origin.X >= 0) Then
            myK = Math.Atan(OffsetK)
            Angle = myK * 180 / (Math.PI)
        ElseIf (Target.Y - Origin.Y < 0) And (Target.X - Origin.X < 0) Then
            myK = Math.Atan(OffsetK)
            Angle = myK * 180 / (Math.PI) + 180
        ElseIf (Target.Y - Origin.Y > 0) And (Target.X - Origin.X < 0) Then
            myK = Math.Atan(OffsetK)
            Angle = myK * 180 / (Math.PI) + 180
        ElseIf (Target.Y - Origin.Y < 0) And (Target.X - Origin.X > 0) Then
            myK = Math.Atan(OffsetK)
            Angle = myK * 180 / (Math.PI) + 360
        ElseIf ((Target.Y - Origin.Y = 0) And (Target.X - Origin.X < 0)) Then
            Angle = 180
        ElseIf ((Target.Y - Origin.Y < 0) And (Target.X - Origin.X = 0)) Then
            Angle = 270
        End If
        Angle = Angle + Eddy
        Dim r As Double
        Dim ReturnPoint As New PointDouble
        r = Math.Sqrt((Target.X - Origin.X) * (Target.X - Origin.X) + (Target.Y - Origin.Y) * (Target.Y - Origin.Y))
        ReturnPoint.X = r * Math.Cos(Angle * Math.PI / 180) + Origin.X
        ReturnPoint.Y = r * Math.Sin(Angle * Math.PI / 180) + Origin.Y
        Return ReturnPoint
    End Function

    ''' <summary>
    ''' 根据长度和角度返回所求点, 角度为x正半轴逆时针为正方向
    ''' </summary>
    ''' <param name="Origin"></param>
    ''' <param name="Length"></param>
    ''' <param name="Angle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TransPtByAngle(ByVal Origin As PointDouble, ByVal Length As Double, ByVal Angle As Double) As PointDouble
        ' Polar offset: Length 1000 at angle 90 from (0,0) gives about (0,1000).
        Return New PointDouble With {.X = Length * Math.Cos(Angle / 180 * Math.PI) + Origin.X, .Y = Length * Math.Sin(Angle / 180 * Math.PI) + Origin.Y}
    End Function

    '绘制圆弧
    Private Sub AxesArc(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal CadObj As CadCore, ByVal pt As Point, ByVal r As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
        ' Mirrors the counter-clockwise angle range as 360 - end to 360 - start, so 285 to 360 is
        ' stored as 0 to 75. The bounds are the square of side 2r around the centre.
        Dim block As New ArcBlock
        block.StartAng = 360 - EndAngle
        block.EndAng = 360 - StartAngle
        block.DblMbr.XMin = pt.X - r
        block.DblMbr.YMin = pt.Y - r
        block.DblMbr.XMax = pt.X + r
        block.DblMbr.YMax = pt.Y + r
        CadObj.AppendObject(fno, block, rec)
    End Sub

    ''' <summary>
    ''' 绘制弧线轴网标注,圈内标名字
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <param name="pt3"></param>
    ''' <param name="caption"></param>
    ''' <param name="pid"></param>
    ''' <remarks></remarks>
    Private Sub DrawAxesArcLab(ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pt3 As PointDouble, ByVal caption As String, ByVal pid As Integer)

        ' Unlike DrawAxesLabel1, each of the three parts receives its own ProjFid value, and all
        ' use type -1 instead of the grid's AxesType.
        Dim GraphyRec As New GraphyRec
        GraphyRec.fid = ProjFid.NextVal()
        GraphyRec.caption = caption
        GraphyRec.type = -1
        Call Me.AxesLine(Me.RealFNO1, GraphyRec, CadObj, pt1, pt2)
        Me.AxesCircle(Me.RealFNO2, ProjFid.NextVal(), -1, CadObj, pt3, 500)
        Me.AxesFont(Me.RealFFNO1, ProjFid.NextVal(), -1, CadObj, pt3, pt3, caption)
    End Sub

    ''' <summary>
    ''' 获取直线轴网的标注
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLineLabel() As String
        ' Four characters, one flag per side in the order Down, Up, Left, Right. For example, Down
        ' and Left checked give "1010".
        Dim s As String = ""
        If Af.CheckBoxDown.Checked Then
            s = "1"
        Else
            s = "0"
        End If

        If Af.CheckBoxUp.Checked Then
            s += "1"
        Else
            s += "0"
        End If
        If Af.CheckboxLeft.Checked Then
            s += "1"
        Else
            s += "0"
        End If

        If Af.CheckBoxRight.Checked Then
            s += "1"
        Else
            s += "0"
        End If
        Return s
    End Function

    ''' <summary>
    ''' 获取弧线轴网的标注
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetArcLabel() As String
        ' Four characters: the angle-label flag, the length-label flag, then "10" for RadioStar or
        ' "01" otherwise. Both of the last two are "0" when length labels are off, so angle on
        ' with length on and RadioStar gives "1110".
        Dim s As String = ""
        If Af.CheckBoxAngle.Checked Then
            s = "1"
        Else
            s = "0"
        End If
        If Af.CheckBoxLength.Checked Then
            s += "1"
            If Af.RadioStar.Checked Then
                s += "1"
                s += "0"
            Else
                s += "0"
                s += "1"
            End If
        Else
            s += "0"
            s += "0"
            s += "0"
        End If

        Return s
    End Function

    ''' <summary>
    ''' 获取直线轴网的标号顺序
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLineOrder() As String
        ' The direction flag is doubled and the auto-order flag is appended, giving three
        ' characters. For example, RadioZX checked without auto order gives "110".
        Dim s As String = ""
        If Af.RadioZX.Checked Then
            s = "1"
        Else
            s = "0"
        End If

        If Af.LineAutoOrder.Checked Then
            s = s + s + "1"
        Else
            s = s + s + "0"
        End If

        Return s
    End Function
    ''' <summary>
    ''' 获取弧线轴网的标号顺序
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetArcOrder() As String
        ' Built the same way as GetLineOrder from the arc options: for example, "111" when both
        ' are checked and "000" when neither is.
        Dim s As String = ""
        If Af.ArcRadioZx.Checked Then
            s = "1"
        Else
            s = "0"
        End If

        If Af.ArcAutoOrder.Checked Then
            s = s + s + "1"
        Else
            s = s + s + "0"
        End If

        Return s
    End Function
    ''' <summary>
    ''' 获取弧线轴网方向
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetArcsnap() As String
        ' Returns the typed start angle when RadioAngle is chosen, otherwise "X" or "Y". Run after
        ' DrawAcrAxes, the box already holds the computed angle.
        Dim s As String = ""
        If Af.RadioAngle.Checked Then
            s = Af.txtAngleArc.Text
        Else
            If Af.RadioX.Checked Then
                s = "X"
            Else
                s = "Y"
            End If
        End If
        Return s
    End Function

    ''' <summary>
    ''' 直线轴网的标论信息
    ''' </summary>
    ''' <param name="pid"></param>
    ''' <remarks></remarks>
    Private Sub SaveLineAxes(ByVal pid As Integer)

        ' Writes one record per span on each side that has data: each row is expanded by its
        ' repeat count. axescode restarts at 1 for every side, and the two bounding axis names are
        ' taken at indices axesIndex and axesIndex+1. For example, Down (6000,3) gives codes 1 to
        ' 3 with name pairs (0,1), (1,2) and (2,3), so each label list needs one more entry than
        ' the number of spans.
        Dim axesIndex As Integer = 0
        Dim axescode As Integer = 0
        Dim face1Name As String = ""
        Dim face2Name As String = ""
        Dim i, j, k, L, m, n, o, p As Integer
        '最下面
        If Af.grdDown.RowCount > 1 Then
            axesIndex = 0
            axescode = 0
            For i = 0 To Af.grdDown.RowCount - 2
                For j = 0 To CInt(Af.grdDown.Rows(i).Cells(2).Value) - 1
                    If Af.RadioZX.Checked = True Then
                        face1Name = AxesOrder.Down(axesIndex)
                        face2Name = AxesOrder.Down(axesIndex + 1)
                    Else
                        face1Name = AxesOrder.FxDown(axesIndex)
                        face2Name = AxesOrder.FxDown(axesIndex + 1)
                    End If

                    axesIndex = axesIndex + 1
                    axescode = axescode + 1

                    Call Me.InsertAxesLineInfo(pid, axescode, "Down", face1Name, face2Name, CSng(Af.grdDown.Rows(i).Cells(1).Value), 1)

                Next

            Next
        End If

        If Af.grdLeft.RowCount > 1 Then
            axesIndex = 0
            axescode = 0
            For k = 0 To Af.grdLeft.RowCount - 2
                For L = 0 To CInt(Af.grdLeft.Rows(k).Cells(2).Value) - 1
                    If Af.RadioZX.Checked = True Then
                        face1Name = AxesOrder.AxesLeft(axesIndex)
                        face2Name = AxesOrder.AxesLeft(axesIndex + 1)
                    Else
                        face1Name = AxesOrder.FxAxesLeft(axesIndex)
                        face2Name = AxesOrder.FxAxesLeft(axesIndex + 1)
                    End If

                    axescode = axescode + 1
                    axesIndex = axesIndex + 1

                    Call Me.InsertAxesLineInfo(pid, axescode, "Left", face1Name, face2Name, CSng(Af.grdLeft.Rows(k).Cells(1).Value), 1)

                Next

            Next
        End If

        If Af.grdUp.RowCount > 1 Then
            axesIndex = 0
            axescode = 0
            For m = 0 To Af.grdUp.RowCount - 2
                For n = 0 To CInt(Af.grdUp.Rows(m).Cells(2).Value) - 1
                    If Af.RadioZX.Checked = True Then
                        face1Name = AxesOrder.Up(axesIndex)
                        face2Name = AxesOrder.Up(axesIndex + 1)
                    Else
                        face1Name = AxesOrder.FxUp(axesIndex)
                        face2Name = AxesOrder.FxUp(axesIndex + 1)
                    End If

                    axesIndex = axesIndex + 1

                    axescode = axescode + 1

                    Call Me.InsertAxesLineInfo(pid, axescode, "Up", face1Name, face2Name, CSng(Af.grdUp.Rows(m).Cells(1).Value), 1)

                Next

            Next
        End If

        If Af.grdRight.RowCount > 1 Then
            axesIndex = 0
            axescode = 0
            For o = 0 To Af.grdRight.RowCount - 2
                For p = 0 To CInt(Af.grdRight.Rows(o).Cells(2).Value) - 1
                    If Af.RadioZX.Checked = True Then
                        face1Name = AxesOrder.AxesRight(axesIndex)
                        face2Name = AxesOrder.AxesRight(axesIndex + 1)
                    Else
                        face1Name = AxesOrder.FxAxesRight(axesIndex)
                        face2Name = AxesOrder.FxAxesRight(axesIndex + 1)
                    End If

                    axescode = axescode + 1

                    axesIndex = axesIndex + 1

                    Call Me.InsertAxesLineInfo(pid, axescode, "Right", face1Name, face2Name, CSng(Af.grdRight.Rows(o).Cells(1).Value), 1)

                Next

            Next
        End If

    End Sub

    ''' <summary>
    ''' 弧线轴网的标论信息
    ''' </summary>
    ''' <param name="pid"></param>
    ''' <remarks></remarks>
    Private Sub SaveArcAxes(ByVal pid As Integer)
        ' Same scheme as SaveLineAxes, applied to the angle steps ("Angle") and the radial spans
        ' ("Length"). Codes restart at 1 for each and the names come from the forward or the Fx
        ' angle and length lists.
        Dim axesIndex As Integer = 0
        Dim axescode As Integer = 0
        Dim face1Name As String = Nothing
        Dim face2Name As String = Nothing
        Dim i, j, k, L As Integer
        If Af.grdAngle.RowCount > 1 Then
            axesIndex = 0
            axescode = 0
            For i = 0 To Af.grdAngle.RowCount - 2
                For j = 0 To CInt(Af.grdAngle.Rows(i).Cells(2).Value) - 1

                    If Af.ArcRadioZx.Checked = True Then
                        face1Name = AxesOrder.AxesAngle(axesIndex)
                        face2Name = AxesOrder.AxesAngle(axesIndex + 1)
                    Else
                        face1Name = AxesOrder.FxAxesAngle(axesIndex)
                        face2Name = AxesOrder.FxAxesAngle(axesIndex + 1)
                    End If

                    axesIndex = axesIndex + 1
                    axescode = axescode + 1


                    Call Me.InsertAxesLineInfo(pid, axescode, "Angle", face1Name, face2Name, CSng(Af.grdAngle.Rows(i).Cells(1).Value), 1)


                Next
            Next
        End If

        If Af.grdLength.RowCount > 1 Then
            axesIndex = 0
            axescode = 0
            For k = 0 To Af.grdLength.RowCount - 2
                For L = 0 To CInt(Af.grdLength.Rows(k).Cells(2).Value) - 1
                    If Af.ArcRadioZx.Checked Then
                        face1Name = AxesOrder.AxesLength(axesIndex)
                        face2Name = AxesOrder.AxesLength(axesIndex + 1)
                    Else
                        face1Name = AxesOrder.FxAxesLength(axesIndex)
                        face2Name = AxesOrder.FxAxesLength(axesIndex + 1)
                    End If

                    axesIndex = axesIndex + 1
                    axescode = axescode + 1

                    Call Me.InsertAxesLineInfo(pid, axescode, "Length", face1Name, face2Name, CSng(Af.grdLength.Rows(k).Cells(1).Value), 1)

                Next

            Next
        End If

    End Sub

End Class
