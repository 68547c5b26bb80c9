' Builds components for the 明沟散水 layer group, each stored as one fid on three linked layers: a
' centerline layer, an outline layer and a font layer. Init picks the path from style: when style
' is 1 they are generated automatically along the largest closed wall area, and otherwise the tool
' waits for the user to trace lines and three-point arcs. In interactive mode LeftClick, TextEnter
' and KeyPress collect segments into lineObjs and ArcObjs, MouseMove redraws them with a preview,
' and RightClick turns them into components through DrawMGSS. Delete, ChangeNameCPT and CopyObj
' address a component as its fid on the main layer number and the two numbers after it.
Imports CadLib
Imports Func
Imports System.Windows.Forms

Public Class MGSSClass
    Inherits SporadicClass

    ''' <summary>
    ''' Per-instance real layer numbers, resolved once at construction from the shared raw numbers
    ''' below; the three must be consecutive, because Delete and CopyObj reach the second and third
    ''' layers as fno + 1 and fno + 2.
    ''' </summary>
    Public RealMGSSCNO As Integer = GetRealCNO(Me.MGSSCNO)
    Public RealMGSSCNO1 As Integer = GetRealCNO(Me.MGSSCNO1)
    Public RealMGSSFCNO As Integer = GetRealCNO(Me.MGSSFCNO)

    ''' <summary>
    ''' Mode read after the dialog closes: 1 makes Init and RightClick generate automatically, and 2
    ''' enables the drawing handlers. Any other value still sets up drawing in Init, but the
    ''' handlers then ignore clicks and text.
    ''' </summary>
    Public Shared style As Integer = 0

    Public Shared MGSSCNO As Integer = 829
    Public Shared MGSSCNO1 As Integer = 830
    Public Shared MGSSFCNO As Integer = 831

    Private lineObjs() As LineShape = Nothing
    Private ArcObjs() As ArcShape = Nothing
    ''' <summary>
    ''' Drawing sub-mode: 0 adds straight segments, 1 (entered with the A key) collects points for
    ''' an arc.
    ''' </summary>
    Private state As Integer = 0
    ''' <summary>
    ''' Points gathered for the arc being drawn: two after the first arc click, three after the
    ''' second, then cleared.
    ''' </summary>
    Private ps() As PointDouble = Nothing
    ''' <summary>
    ''' Enables MouseMove redrawing; it stays False until the first click or typed point, so moving
    ''' the mouse before that draws nothing.
    ''' </summary>
    Private MouseMoveFlag As Boolean = False
    ''' <summary>
    ''' True only between the first and second arc clicks, while MouseMove previews an arc instead
    ''' of a line.
    ''' </summary>
    Private MouseMoveArc As Boolean = False
    Private Msg As String = ""

    Public Overrides Sub Init()
        ' Without a current component row there is no type to build. KeyPress(0) then resets
        ' through ResetState unless style is already 2, where key 0 does nothing.
        If IsCurRow() = False Then
            MsgBox("请先增构件")
            KeyPress(0)
            Exit Sub
        End If

        InitLayer("明沟散水")
        ' Cancelling the dialog leaves the tool the same way as the missing-row case.
        If MGSSDlg.ShowDialog <> DialogResult.OK Then
            KeyPress(0)
            Exit Sub
        End If

        If style = 1 Then
            ReDim CNOArry(2)
            CNOArry(0) = RealMGSSCNO
            CNOArry(1) = RealMGSSCNO1
            CNOArry(2) = RealMGSSFCNO
            ' All three component layers are made visible before generation so the new objects
            ' show after the repaint.
            Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
            SetWallVisible()
            CadObj.Repaint(1)
            DeleteTempDrawing()
            Dim progress As New Func.MarqueeProgressClass
            progress.StartProgress("正在生成明沟散水...")
            ' Try/Finally makes sure the marquee progress is closed and temporary drawing removed
            ' even if CreateMGSS throws.
            Try
                CreateMGSS()
            Finally
                progress.EndProgress()
                DeleteTempDrawing()
            End Try
        Else
            ' Interactive mode opens the temporary layer so that previews and traced points are
            ' kept apart from the component layers.
            InitLayer("临时图层")
            ReDim CNOArry(2)
            CNOArry(0) = RealMGSSCNO
            CNOArry(1) = RealMGSSCNO1
            CNOArry(2) = RealMGSSFCNO
            Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)

            SetDrawInitState()
            CadObj.Repaint(1)
        End If
    End Sub

    ''' <summary>
    ''' Returns the tool to a fresh drawing state. It drops collected segments, arcs and arc points,
    ''' sets line mode, and resets the CAD tool, tip, cursor and the traced point list held in
    ''' CadObj.TraceReal.
    ''' </summary>
    Private Sub SetDrawInitState()
        lineObjs = Nothing
        ArcObjs = Nothing
        ps = Nothing
        MouseMoveFlag = False
        MouseMoveArc = False
        state = 0
        Msg = ""

        CadObj.SetTool(CType(3, ToolInfo), Nothing, True)
        CadObj.SetTipInfo(CType(4, TipType), "", "")
        CadObj.SetCursor(CType(1, CursorType))
        CadObj.ResetTracePS()
        DeleteTempDrawing()
        CadObj.SetStatusTip("")
    End Sub

    ''' <summary>
    ''' Removes one component by deleting fid from fno and the next two layer numbers, which covers
    ''' the centerline, outline and font objects when fno is RealMGSSCNO.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
    End Function

    ''' <summary>
    ''' Right-click finishes a drawing session. In automatic mode it only resets; with fewer than
    ''' two traced points it acts like Esc.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 1 Then
            KeyPress(0)
            Exit Sub
        End If

        If CadObj.TraceReal Is Nothing OrElse CadObj.TraceReal.Length < 2 Then
            KeyPress(27)
            Exit Sub
        End If

        ' One NewStep groups every component created from this trace before the collected segments
        ' and arcs are cleared.
        CadObj.NewStep()
        DrawMGSS(GetCurType)
        SetDrawInitState()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Typed point entry behaves like a line-mode left click. It pairs the last two traced points
    ''' into a segment, so the first point on its own adds nothing. Value1 and Value2 are not read.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If style = 2 Then
            MouseMoveFlag = True
            If CadObj.TraceReal.Length = 1 Then
                Exit Sub
            End If

            If lineObjs Is Nothing Then
                ReDim lineObjs(0)
            Else
                ' ReDim Preserve to the current length grows the array by one; e.g. 3 segments
                ' become 4, and the new last slot is filled below.
                ReDim Preserve lineObjs(lineObjs.Length)
            End If
            lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
            lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)

            CadObj.SetTipInfo(CType(3, TipType), "", "")
            CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
        End If
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)

        If style = 2 Then
            If key = 27 Then
                ResetState()
            ElseIf key = Asc("a") Or key = Asc("A") Then
                state = 1
            ElseIf key = Asc("u") Or key = Asc("U") Then
                If CadObj.TraceReal Is Nothing Then Exit Sub
                If CadObj.TraceReal.Length > 2 Then
                    Dim pts() As PointDouble = CadObj.TraceReal
                    ReDim CadObj.TraceReal(pts.Length - 3)
                    For i As Integer = 0 To pts.Length - 3
                        CadObj.TraceReal(i) = pts(i)
                    Next
                End If
            End If
        Else
            ResetState()
        End If
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 2 Then
            MouseMoveFlag = True
            MouseMoveFlag = True
            ' Line mode: every click after the first closes a segment between the previous and the
            ' newest traced point.
            If state = 0 Then
                CadObj.SetTipInfo(CType(3, TipType), "", "")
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
                If CadObj.TraceReal.Length = 1 Then Exit Sub
                CadObj.SetTipInfo(CType(3, TipType), "", "")
                ' The first arc click records the last two traced points as the arc's start and
                ' second point and turns on the arc preview.
                If ps Is Nothing Then
                    ReDim ps(1)
                    ps(0) = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                    ps(1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    MouseMoveArc = True
                Else
                    ReDim Preserve ps(2)
                    ps(2) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)

                    ' Line mode is restored before the circle fit, so a failed fit also leaves arc
                    ' mode and discards the collected points.
                    state = 0

                    MouseMoveArc = False

                    Dim pt As New PointDouble
                    Dim radius As Double = 0
                    Dim Angle1 As Double = 0
                    Dim Angle2 As Double = 0
                    ' Fits a circle through the three points and returns its center, radius and
                    ' start and end angles. When the fit returns False, no arc is stored.
                    If ComponentMath.ThreeEnsureCircle(ps(0), ps(1), ps(2), pt, radius, Angle1, Angle2) = False Then
                        ps = Nothing : Exit Sub
                    End If

                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    ArcObjs(ArcObjs.Length - 1).OriginPt = pt
                    ArcObjs(ArcObjs.Length - 1).Radius = radius
                    ArcObjs(ArcObjs.Length - 1).StartAngle = Angle1
                    ArcObjs(ArcObjs.Length - 1).EndAngle = Angle2

                    ps = Nothing
                End If
            End If
        End If
    End Sub

    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        ' Does nothing until the first point is placed. After that every move redraws all stored
        ' segments and arcs plus a preview from the last point to the cursor.
        If MouseMoveFlag = False Then Exit Sub

        If lineObjs IsNot Nothing Then
            Dim p1 As PointDouble
            Dim p2 As PointDouble
            For i As Integer = 0 To lineObjs.Length - 1
                ' Stored geometry is in real coordinates, so each endpoint is converted to screen
                ' coordinates before drawing.
                p1 = CadObj.RealToSrc(lineObjs(i).Pt1)
                p2 = CadObj.RealToSrc(lineObjs(i).pt2)
                ComponentMath.DrawLine(p1, p2, CadObj, False)
            Next
        End If
        Dim pp As PointDouble
        Dim Radius As Double
        Dim gradarc1 As Double
        Dim gradarc2 As Double
        If ArcObjs IsNot Nothing Then
            Dim pp1 As PointDouble
            Dim pp2 As PointDouble
            For i As Integer = 0 To ArcObjs.Length - 1
                pp1 = CadObj.RealToSrc(ArcObjs(i).OriginPt)
                pp2 = ComponentMath.GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                pp2 = CadObj.RealToSrc(pp2)
                ' The screen radius is measured from the converted center to a converted point on
                ' the arc at its start angle, so the arc is drawn at the current view scale.
                Radius = ComponentMath.CalcDistance(pp2, pp1)
                gradarc2 = 0
                gradarc1 = 0

                ComponentMath.DrawArc(pp1, Radius, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, CadObj, False)

            Next
        End If

        If state = 1 And MouseMoveArc Then
            ' The arc preview fits a circle through two traced points and the cursor (converted to
            ' real coordinates). If no circle fits, nothing more is drawn for this move.
            If ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.SrcToReal(p), pp, Radius, gradarc1, gradarc2) = False Then
                Exit Sub
            End If
            Dim toppt As New PointDouble
            ' The point one radius left of the center, converted like the center, gives the radius
            ' in screen units; e.g. a real radius of 1000 at a view scale of 0.05 draws with
            ' radius 50.
            toppt.X = pp.X - Radius
            toppt.Y = pp.Y

            pp = CadObj.RealToSrc(pp)
            toppt = CadObj.RealToSrc(toppt)
            Radius = ComponentMath.CalcDistance(toppt, pp)
            ComponentMath.DrawArc(pp, Radius, gradarc1, gradarc2, CadObj, False)
        Else
            ' Outside the arc preview, a rubber-band line runs from the last traced point to the
            ' cursor.
            Dim p1 As PointDouble = CadObj.RealToSrc(CadObj.TraceReal(CadObj.TraceReal.Length - 1))
            Dim p2 As New PointDouble(p.X, p.Y)
            ComponentMath.DrawLine(p1, p2, CadObj, False)
        End If
    End Sub

    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Automatic path. CloseClass works out closed areas from the wall layer, and each area's
    ''' boundary collection is turned into components under one NewStep. When no area is found, only
    ''' the selection is cleared.
    ''' </summary>
    Private Sub CreateMGSS()
        Dim close As New Func.CloseClass
        Dim cloObjs() As Collection = Nothing
        Dim cloinfo() As Collection = Nothing

        close.CalParam(CadObj, GetRealCNO(WallClass.QCNO))
        close.GetMaxCloseArea(CadObj, cloObjs, cloinfo)

        If cloObjs Is Nothing OrElse cloObjs.Length = 0 Then
            CadObj.ClearSelected(True)
            Exit Sub
        End If

        CadObj.NewStep()
        For i As Integer = 0 To cloinfo.Length - 1
            ApendMGSS(cloinfo(i), GetCurType)
        Next
        close = Nothing
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Builds one component per boundary edge in the collection. Items are read from index 2, so
    ''' the Collection's first item is skipped, and each later item must be a Func.UserPoint naming
    ''' a layer and fid.
    ''' </summary>
    Public Sub ApendMGSS(ByVal ps As Collection, ByVal type As Integer)
        Dim tmpObj As CadLib.GraphicsBlock = Nothing
        For j As Integer = 2 To ps.Count
            Dim usp As Func.UserPoint = ps(j)
            Dim RealFno As Integer = usp.fno
            Dim Fid As Integer = usp.fid

            tmpObj = CadObj.GetObjValue(RealFno, Fid)
            If tmpObj Is Nothing Then Continue For
            Dim rec As New GraphyRec
            Dim Height As Double = 0 '槽底面标高
            Dim LayID As Integer
            ' The layer parameter and GraphyRec filled in here are not passed on; the components
            ' get their own records inside ApendMGSS and ApendArcMGSS.
            LayID = Func.LayParamClass.ApendLayParam
            rec.fid = ProjFid.NextVal
            rec.type = type
            rec.status = LayID
            rec.caption = Func.DBOperationClass.GetNameByType(rec.type)
            Dim LayPen As Integer = Func.DBOperationClass.GetLayPenCode(rec.type)
            Dim pt1 As PointDouble = New PointDouble
            Dim pt2 As PointDouble = New PointDouble
            tmpObj.GetBegEndPoint(pt1, pt2)
            ' Edges whose start and end coincide are skipped, so no zero-length component is made.
            If ComponentMath.IsSamePoint(pt1, pt2) Then Continue For
            If TypeOf tmpObj Is PolyLineBlock Then
                Dim line1 As PolyLineBlock = Nothing
                line1 = CType(tmpObj, PolyLineBlock)
                Dim porp1 As PointDouble
                Dim prop2 As PointDouble
                ' Only the first two vertices of a polyline edge are used as the centerline.
                porp1 = line1.ps(0)
                prop2 = line1.ps(1)

                Dim MidGirderPs() As CadLib.PointDouble = Nothing
                Dim FillGirderPs() As CadLib.PointDouble = Nothing
                Dim Width As Integer = GetMGSSWidth(Func.DBOperationClass.GetPubId(type))
                ' Width / 2 is passed to an Integer parameter and rounds to even; e.g. width 300
                ' gives 150 and width 301 gives 150.5, which becomes 150.
                MGSSClass.GetMGSSPs(porp1, prop2, Width / 2, MidGirderPs, FillGirderPs)
                ApendMGSS(MidGirderPs, FillGirderPs, type)
            Else '是圆弧
                Dim tempArc As ArcBlock = CType(tmpObj, ArcBlock)
                Dim Center As PointDouble
                Dim Radius As Double
                Dim StartAngle As Double
                Dim EndAngle As Double
                ' Center and radius come from the arc's bounding rectangle, as ComponentMath
                ' derives them.
                Center = ComponentMath.GetOriginPtByMbr(tempArc.DblMbr)
                Radius = ComponentMath.GetRadiusByMbr(tempArc.DblMbr)
                ' The block's angles are mirrored and swapped; e.g. StartAng 30 and EndAng 90 give
                ' 270 to 330.
                StartAngle = 360 - tempArc.EndAng
                EndAngle = 360 - tempArc.StartAng

                Dim width As Integer = GetMGSSWidth(Func.DBOperationClass.GetPubId(type))
                ' Integer half-width, rounded to even as above; e.g. 303 gives 152.
                width = width / 2
                ApendArcMGSS(Center, Radius, StartAngle, EndAngle, width, type)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Does the same per-edge work as ApendMGSS(Collection), but every item from index 1 is a
    ''' CloseInfo value and the block is read from its Obj field.
    ''' </summary>
    Public Sub ApendMGSS1(ByVal cloObjs As Collection, ByVal type As Integer)
        Dim tmpObj As CadLib.GraphicsBlock = Nothing
        Dim cloinfo As CloseInfo
        For kk As Integer = 1 To cloObjs.Count
            cloinfo = cloObjs(kk)
            Dim rec As New GraphyRec
            Dim Height As Double = 0 '槽底面标高
            Dim fno As Integer = cloinfo.fno
            Dim fid As Integer = cloinfo.fid
            Dim LayID As Integer
            LayID = Func.LayParamClass.ApendLayParam
            rec.fid = ProjFid.NextVal
            rec.type = type
            rec.status = LayID
            rec.caption = Func.DBOperationClass.GetNameByType(rec.type)
            Dim LayPen As Integer = Func.DBOperationClass.GetLayPenCode(rec.type)

            tmpObj = cloinfo.Obj
            If tmpObj Is Nothing Then
                Continue For
            End If
            Dim pp1 As New PointDouble
            Dim pp2 As New PointDouble
            tmpObj.GetBegEndPoint(pp1, pp2)

            If ComponentMath.IsSamePoint(pp1, pp2) Then
                Continue For
            End If
            If TypeOf tmpObj Is CadLib.PolyLineBlock Then
                Dim line1 As PolyLineBlock = Nothing
                line1 = CType(tmpObj, PolyLineBlock)
                Dim porp1 As PointDouble
                Dim prop2 As PointDouble
                porp1 = line1.ps(0)
                prop2 = line1.ps(1)
                Dim MidGirderPs() As CadLib.PointDouble = Nothing
                Dim FillGirderPs() As CadLib.PointDouble = Nothing
                Dim Width As Integer = GetMGSSWidth(Func.DBOperationClass.GetPubId(type))
                MGSSClass.GetMGSSPs(porp1, prop2, Width / 2, MidGirderPs, FillGirderPs)
                ApendMGSS(MidGirderPs, FillGirderPs, type)
            Else '是圆弧
                Dim tempArc As ArcBlock = CType(tmpObj, ArcBlock)
                Dim Center As PointDouble
                Dim Radius As Double
                Dim StartAngle As Double
                Dim EndAngle As Double
                Center = ComponentMath.GetOriginPtByMbr(tempArc.DblMbr)
                Radius = ComponentMath.GetRadiusByMbr(tempArc.DblMbr)
                StartAngle = 360 - tempArc.EndAng
                EndAngle = 360 - tempArc.StartAng
                Dim width As Integer = GetMGSSWidth(Func.DBOperationClass.GetPubId(type))
                width = width / 2
                ApendArcMGSS(Center, Radius, StartAngle, EndAngle, width, type)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Width is the first value of the mapped parameters for pubid, or 0 when none are found, which
    ''' gives a zero-width outline.
    ''' </summary>
    Private Function GetMGSSWidth(ByVal pubid As Integer) As Integer
        Dim params() As Integer = Nothing
        Func.DBOperationClass.GetMapInfoById(pubid, params)
        If params Is Nothing Then Return 0
        Return params(0)
    End Function

    ''' <summary>
    ''' Returns the centerline as two points and a closed five-point outline whose two long sides
    ''' are offset by +width and -width perpendicular to pt1-pt2, so the band is 2 × width wide. The
    ''' order v0, v1, u1, u0, v0 walks around the band and repeats the first point to close it.
    ''' </summary>
    Public Shared Sub GetMGSSPs(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal width As Integer, ByRef MidGirderPs() As PointDouble, ByRef FillGirderPs() As PointDouble)
        ReDim MidGirderPs(1)
        ReDim FillGirderPs(4)
        MidGirderPs(0) = pt1
        MidGirderPs(1) = pt2
        Dim v(1) As PointDouble
        Dim u(1) As PointDouble
        v(0) = pt1
        v(1) = pt2
        u(0) = pt1
        u(1) = pt2
        MathClass.MoveByCross(v(0), v(1), width)
        MathClass.MoveByCross(u(0), u(1), -width)

        FillGirderPs(0) = v(0)
        FillGirderPs(1) = v(1)
        FillGirderPs(2) = u(1)
        FillGirderPs(3) = u(0)
        FillGirderPs(4) = v(0)
    End Sub

    ''' <summary>
    ''' Turns every collected segment and arc into a component, with the width looked up again for
    ''' each piece and halved the same way as in the automatic path.
    ''' </summary>
    Private Sub DrawMGSS(ByVal type As Integer)
        If lineObjs IsNot Nothing Then
            Dim MidGirderPs() As CadLib.PointDouble = Nothing
            Dim FillGirderPs() As CadLib.PointDouble = Nothing
            Dim pt1 As PointDouble
            Dim pt2 As PointDouble
            For i As Integer = 0 To lineObjs.Length - 1
                pt1 = lineObjs(i).Pt1
                pt2 = lineObjs(i).pt2
                MidGirderPs = Nothing
                FillGirderPs = Nothing
                Dim Width As Integer = GetMGSSWidth(Func.DBOperationClass.GetPubId(type))
                MGSSClass.GetMGSSPs(pt1, pt2, Width / 2, MidGirderPs, FillGirderPs)
                ApendMGSS(MidGirderPs, FillGirderPs, type)
            Next
        End If

        If ArcObjs IsNot Nothing Then
            Dim OriginPt As PointDouble
            Dim Radius As Double
            Dim StartAngle As Double
            Dim EndAngle As Double
            For i As Integer = 0 To ArcObjs.Length - 1
                OriginPt = ArcObjs(i).OriginPt
                Radius = ArcObjs(i).Radius
                StartAngle = ArcObjs(i).StartAngle
                EndAngle = ArcObjs(i).EndAngle

                Dim width As Integer = GetMGSSWidth(Func.DBOperationClass.GetPubId(type))
                width = width / 2
                ApendArcMGSS(OriginPt, Radius, StartAngle, EndAngle, width, type)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Gives each listed component a new type. Its three layer objects are appended again under a
    ''' new fid and record, then the old fid is removed from all three layers.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
        Dim fid As Integer = 0
        For i As Integer = 0 To fids.Length - 1
            fid = fids(i)
            Dim pline As CadLib.GraphicsBlock = CadObj.GetObjValue(RealMGSSCNO, fid)
            ' A fid missing from the main layer stops the whole loop, so later fids keep their
            ' type and no repaint happens.
            If pline Is Nothing Then Exit Sub
            Dim param As Integer = Func.LayParamClass.EditLayParam(CadObj, RealMGSSCNO, fid)
            Dim rec As New GraphyRec
            rec.fid = ProjFid.NextVal
            rec.status = param
            rec.type = type
            rec.caption = Func.DBOperationClass.GetNameByType(type)
            CadObj.AppendObject(RealMGSSCNO, pline, rec)

            pline = CadObj.GetObjValue(RealMGSSCNO1, fid)
            CadObj.AppendObject(RealMGSSCNO1, pline, rec)

            pline = CadObj.GetObjValue(RealMGSSFCNO, fid)
            CadObj.AppendObject(RealMGSSFCNO, pline, rec)

            ' Delete also clears fid from the two following layer numbers, so this single call
            ' removes all three old objects.
            Delete(RealMGSSCNO, fid)
        Next
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Stores one straight component under one new record and fid. The centerline goes to
    ''' RealMGSSCNO, the closed outline to RealMGSSCNO1, and a font entry built from the
    ''' centerline's two points and the girder width to RealMGSSFCNO. Sharing the fid is what links
    ''' the three objects for Delete, ChangeNameCPT and CopyObj.
    ''' </summary>
    Private Sub ApendMGSS(ByVal ps1() As CadLib.PointDouble, ByVal ps2() As CadLib.PointDouble, ByVal type As Integer)
        Dim param As Integer = Func.LayParamClass.ApendLayParam
        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal
        rec.type = type
        rec.status = param
        rec.caption = Func.DBOperationClass.GetNameByType(type)
        Dim pen As Integer = Func.DBOperationClass.GetLayPenCode(type)
        Dim Fno = 0
        Fno = pen
        Me.AddLines(Me.RealMGSSCNO, rec, CadObj, ps1, pen, 0)
        AddLines(Me.RealMGSSCNO1, rec, CadObj, ps2, pen, pen)
        AddLineFont(Me.RealMGSSFCNO, rec, CadObj, ps1(0), ps1(1), Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(type)), Fno)

    End Sub

    ''' <summary>
    ''' Stores one arc component like the straight case: the centerline arc on the main layer, an
    ''' outline on the second layer and an arc font entry on the third. Ply is the half-width; e.g.
    ''' Radius 5000 and Ply 150 give edges at 4850 and 5150.
    ''' </summary>
    Public Sub ApendArcMGSS(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, ByVal type As Integer)
        Dim qqArc() As CadLib.ArcBlock
        Dim param As Integer
        Dim Mgsstype As Integer = 0
        Dim Mgssh As String = ""
        If Not IsNumeric(GirderAttribute.ComboDBG.Text) Then
            Mgsstype = 1
        Else
            Mgsstype = 0
            Mgssh = GirderAttribute.ComboDBG.Text
        End If

        Dim CurveHeight As String = Func.DBOperationClass.GetInsProperPapram(type, "支撑点底标高(mm)")
        param = Func.LayParamClass.ApendLayParam
        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal
        rec.type = type
        rec.status = param
        rec.caption = Func.DBOperationClass.GetNameByType(type)
        Dim pen As Integer = Func.DBOperationClass.GetLayPenCode(rec.type)
        AddArc(Me.RealMGSSCNO, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, pen)
        Dim objs(1) As CadLib.PolyLineBlock
        Dim pts1() As PointDouble = Nothing
        Dim pts2() As PointDouble = Nothing
        ' End points of the inner and outer edge arcs; joining them pairwise makes the two
        ' straight end caps of the outline.
        Func.ComponentMath.GetArcTowPs(OriginPt, Radius - Ply, StartAngle, EndAngle, pts1)
        Func.ComponentMath.GetArcTowPs(OriginPt, Radius + Ply, StartAngle, EndAngle, pts2)
        objs(0) = LineObj(pts1(0), pts2(0))
        objs(1) = LineObj(pts1(1), pts2(1))

        ReDim qqArc(1)
        qqArc(0) = ArcObj(OriginPt, Radius - Ply, StartAngle, EndAngle)
        qqArc(1) = ArcObj(OriginPt, Radius + Ply, StartAngle, EndAngle)

        ' The two caps and the two edge arcs are combined into one outline object on the second
        ' layer.
        AddUnion(RealMGSSCNO1, rec, CadObj, objs, qqArc, pen, pen)
        AddArcFont(Me.RealMGSSFCNO, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply, pen)
    End Sub

    ''' <summary>
    ''' Copies every component from paper yPaperId to paper mPaperId. The target's three layers are
    ''' cleared and reinitialised first. The CadObj parameter hides the member of the same name
    ''' inside this method.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim FnoArry(2) As Integer
        FnoArry(0) = CadObj.GetRealFno(mPaperId, Me.MGSSCNO)
        FnoArry(1) = CadObj.GetRealFno(mPaperId, Me.MGSSCNO1)
        FnoArry(2) = CadObj.GetRealFno(mPaperId, Me.MGSSFCNO)
        Dim pen As Integer = Func.DBOperationClass.GetLayPenCode(comptype)
        Func.LayerObjectClass.ClearLayer(FnoArry, pen, CadObj)

        InitLayer("明沟散水", mPaperId)
        Dim type() As Integer = Nothing
        Dim fids() As Integer = Nothing
        ' CopyCom fills type and fids as parallel arrays, and fids(i) is used as the target type
        ' for source type type(i).
        CopyCom(yPaperId, mPaperId, comptype, type, fids)
        Dim Ybun As Integer = 0
        Dim Rbun As Integer = 0
        Ybun = CadObj.GetRealFno(yPaperId, MGSSCNO)
        Rbun = CadObj.GetRealFno(mPaperId, MGSSCNO)
        If type Is Nothing Then Exit Sub
        For i As Integer = 0 To type.Length - 1
            Dim FIDS1() As Integer = Nothing
            ' Source fids are chosen on the main layer by field 2 matching the source type. A type
            ' with no objects is skipped.
            CadObj.GetFidsByField(Ybun, FIDS1, 2, type(i))
            If FIDS1 Is Nothing OrElse FIDS1.Length = 0 Then
                Continue For
            End If
            Dim Type1 As Integer = fids(i)
            Dim rec As New GraphyRec
            rec.caption = Func.DBOperationClass.GetNameByType(Type1)
            rec.type = Type1
            For j As Integer = 0 To FIDS1.Length - 1
                Dim Fid As Integer = FIDS1(j)
                ' Every copied component gets a new fid, shared by its three target layer objects,
                ' the same way ApendMGSS links them.
                Dim workafid As Integer = ProjFid.NextVal
                Dim status As Integer = Func.LayParamClass.EditLayParam(CadObj, Ybun, Fid, 0, 0)
                rec.status = status
                rec.fid = workafid
                Dim obj As CadLib.GraphicsBlock = CadObj.GetObjValue(Ybun, Fid)
                CadObj.AppendObject(Rbun, obj, rec)

                ' The outline and font objects sit at the next two real layer numbers on both
                ' papers, so the same offsets serve source and target.
                obj = CadObj.GetObjValue(Ybun + 1, Fid)
                CadObj.AppendObject(Rbun + 1, obj, rec)

                obj = CadObj.GetObjValue(Ybun + 2, Fid)
                CadObj.AppendObject(Rbun + 2, obj, rec)

            Next
        Next
    End Sub

End Class
