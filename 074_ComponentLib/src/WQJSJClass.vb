' Builds scaffold objects on a pair of CAD layers, a graphics layer (RealJSJCNO) and an annotation
' layer (RealJSJFCNO), and writes every new object to both with the same GraphyRec. Init shows
' WQJSJDialog and then branches on the shared style. Style 1 traces the largest closed area of the
' wall layer and appends one object per boundary piece through ApendJSJ; with bay windows
' included, CreateJSJ1 first rebuilds a combined outline on a temporary layer. Style 2 lets the
' user draw lines and three-point arcs into lineObjs and ArcObjs, which are committed on
' right-click. Style 3 copies a picked wall edge. The mouse and key overrides dispatch on style
' and on the private state, ps and flag fields, which SetDrawInitState resets.
Imports System.Windows.Forms
Imports CadLib
Imports System
Imports Func

''' <summary>
''' 脚手架
''' </summary>
Public Class WQJSJClass
    Inherits SporadicClass

    ''' <summary>
    ''' Mode chosen through the dialog before Init branches (1, 2 or 3). Because it is Shared, all
    ''' instances see one value, and RightClick, KeyPress, TextEnter and LeftClick read it again on
    ''' every event.
    ''' </summary>
    Public Shared style As Integer = 0
    ''' <summary>
    ''' Logical layer numbers for the scaffold graphics and its annotation. GetRealCNO maps them
    ''' into the fields below, and CopyObj maps them per paper through CadObj.GetRealFno.
    ''' </summary>
    Public Shared JSJCNO As Integer = 701
    Public Shared JSJFCNO As Integer = 702


    ''' <summary>
    ''' These are instance field initializers, so they are resolved once when the object is
    ''' constructed; a later change to the shared numbers does not reach an existing instance.
    ''' </summary>
    Public RealJSJCNO As Integer = GetRealCNO(JSJCNO)
    Public RealJSJFCNO As Integer = GetRealCNO(JSJFCNO)

    ''' <summary>
    ''' Segments and arcs finished in style 2, held in real coordinates. MouseMove redraws them as a
    ''' preview, but only DrawJSJ on right-click adds them to the drawing. Each array grows by one
    ''' slot per item.
    ''' </summary>
    Private lineObjs() As LineShape = Nothing
    Private ArcObjs() As ArcShape = Nothing
    ''' <summary>
    ''' 0 means the next click ends a line segment, and 1 means arc input after A was pressed.
    ''' LeftClick sets it back to 0 when the third arc point arrives, whether or not a circle can be
    ''' fitted.
    ''' </summary>
    Private state As Integer = 0
    ''' <summary>
    ''' Arc points in real coordinates. The first click in arc mode stores the previous trace point
    ''' and the click point; the next click adds the third point. The array is cleared after each
    ''' attempt.
    ''' </summary>
    Private ps() As PointDouble = Nothing
    ''' <summary>
    ''' MouseMoveFlag turns on the preview once the first point is confirmed. MouseMoveArc switches
    ''' the rubber band from a line to a trial arc while the third arc point is awaited.
    ''' </summary>
    Private MouseMoveFlag As Boolean = False
    Private MouseMoveArc As Boolean = False
    Private Msg As String = ""
    ''' <summary>
    ''' Confirms regeneration. On OK it deletes every object on the scaffold graphics layer,
    ''' together with the same fid on the next layer number through Delete, and returns True. Cancel
    ''' changes nothing and returns False, so Init ends the command.
    ''' </summary>
    Private Function IsContinu() As Boolean
        Dim re As MsgBoxResult = MsgBox("将删除原有脚手架是否继续", MsgBoxStyle.OkCancel, "是否删除脚手架")
        If re = MsgBoxResult.Ok Then
            Dim fidArr() As Integer = Nothing
            CadObj.GetAllObjs(RealJSJCNO, fidArr)
            If Not fidArr Is Nothing Then
                For i As Integer = 0 To fidArr.Length - 1
                    Delete(RealJSJCNO, fidArr(i))
                Next
            End If
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Command entry point. It requires a current row, sets up layers and visibility for the chosen
    ''' style and leaves the CAD tool ready for the event overrides below.
    ''' </summary>
    Public Overrides Sub Init()
        If Not IsCurRow() Then
            MsgBox("请先增构件")
            ' Nothing passed as an Integer is 0. KeyPress then calls ResetState unless style is 2,
            ' where key 0 matches no branch.
            KeyPress(Nothing)
            Return
        End If
        ' The scaffold layer becomes current before the dialog; style 2 switches to the temporary
        ' layer afterwards.
        InitLayer("脚手架")
        If WQJSJDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            If style = 1 Then
                Dim IsCreatePc As Boolean = False
                ' The bay window question comes before the deletion prompt, so cancelling the
                ' deletion discards this answer and ends the command.
                If MsgBox("飘窗的范围也生成外架", MsgBoxStyle.YesNo, "外墙脚手架") = MsgBoxResult.Yes Then
                    IsCreatePc = True
                Else
                    IsCreatePc = False
                End If
                If Not IsContinu() Then
                    KeyPress(Nothing)
                    Return
                End If
                ' Both scaffold layers and the walls are made visible and the view is repainted
                ' before the long generation, so the result appears on a current screen.
                ReDim CNOArry(1)
                CNOArry(0) = RealJSJCNO
                CNOArry(1) = RealJSJFCNO
                LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
                SetWallVisible()
                CadObj.Repaint(1)
                ' Temporary drawing is removed before generation and again in Finally, so an
                ' exception in CreateJSJ still stops the progress indicator and clears the
                ' leftovers.
                DeleteTempDrawing()
                Dim progress As New MarqueeProgressClass
                progress.StartProgress("正在生成脚手架...")
                Try
                    CreateJSJ(IsCreatePc)
                Finally
                    progress.EndProgress()
                    DeleteTempDrawing()
                End Try
            ElseIf style = 2 Then
                ' Drawing input goes to the temporary layer, while the committed objects are still
                ' written to the scaffold layers by DrawJSJ.
                InitLayer("临时图层")
                ReDim CNOArry(1)
                CNOArry(0) = RealJSJCNO
                CNOArry(1) = RealJSJFCNO
                LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
                SetDrawInitState()
                CadObj.Repaint(1)
            ElseIf style = 3 Then
                ReDim CNOArry(1)
                CNOArry(0) = RealJSJCNO
                CNOArry(1) = RealJSJFCNO
                LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)

                ' The same array is reused for the four wall layers so that the edges the user
                ' will pick are visible. SetLayInitState then narrows picking to QCNO1 and QCNO2.
                ReDim CNOArry(3)
                CNOArry(0) = GetRealCNO(WallClass.QCNO)
                CNOArry(1) = GetRealCNO(WallClass.QCNO1)
                CNOArry(2) = GetRealCNO(WallClass.QCNO2)
                CNOArry(3) = GetRealCNO(WallClass.QFCNO)
                Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
                SetLayInitState()
                CadObj.Repaint(1)
            End If
        Else
            KeyPress(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Arms the pick tool on the QCNO1 and QCNO2 wall layers. Style 3 calls this again after each
    ''' copy or failed lookup, so the user can keep picking until right-click or a key ends the
    ''' command.
    ''' </summary>
    Private Sub SetLayInitState()
        ReDim CNOArry(1)
        CNOArry(0) = GetRealCNO(WallClass.QCNO1)
        CNOArry(1) = GetRealCNO(WallClass.QCNO2)
        CadObj.SetTool(ToolInfo.PICK, CNOArry, True)
        CadObj.SetTipInfo(TipType.PICK, "请选择墙边线", "")
        CadObj.SetStatusTip("请选择墙边线")
        CadObj.SetCursor(CursorType.PICK)
    End Sub

    ''' <summary>
    ''' Clears the draw-mode buffers, flags, arc state, trace and preview, and restarts the polyline
    ''' tool. It runs when style 2 starts and after each right-click commit, so each committed
    ''' polyline starts from an empty buffer.
    ''' </summary>
    Private Sub SetDrawInitState()
        lineObjs = Nothing
        ArcObjs = Nothing
        ps = Nothing
        MouseMoveFlag = False
        MouseMoveArc = False
        state = 0
        Msg = ""
        CadObj.SetTool(ToolInfo.POLYLINE, Nothing, True)
        CadObj.SetTipInfo(TipType.STARTPOINT, "", "")
        CadObj.SetCursor(CursorType.POLYLINE)
        CadObj.ResetTracePS()
        DeleteTempDrawing()
        CadObj.SetStatusTip("")
    End Sub

    ''' <summary>
    ''' Removes fid from layer fno and also from layer fno + 1. Callers rely on this to remove a
    ''' graphics object and its annotation in one call.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim rec As New CadLib.GraphyRec
        Me.CadObj.GetRecByfid(fno, fid, rec)
        Me.CadObj.DeleteObject(fno, fid)
        Me.CadObj.DeleteObject(fno + 1, fid)
    End Function

    ''' <summary>
    ''' Styles 1 and 3 end the command. In style 2, a trace with fewer than two points cancels like
    ''' Escape. Otherwise the buffered lines and arcs are committed as one undo step with the type
    ''' from GetCurType, and draw mode restarts.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 1 Or style = 3 Then
            KeyPress(Nothing)
        Else
            If CadObj.TraceReal Is Nothing OrElse CadObj.TraceReal.Length < 2 Then
                ' 27 is the Escape key code, which takes the Keys.Escape branch of KeyPress in
                ' style 2.
                KeyPress(27)
                Exit Sub
            Else
                CadObj.NewStep()
                DrawJSJ(GetCurType())
                SetDrawInitState()
                CadObj.Repaint(1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' In style 2, typed coordinates end a segment the way a state-0 click does: the two newest
    ''' trace points become a new lineObjs entry. The method does not read state, so typed input
    ''' records a line even during arc input. With a one-point trace it only enables the preview.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If style = 2 Then
            MouseMoveFlag = True
            If CadObj.TraceReal.Length = 1 Then Return
            If lineObjs Is Nothing Then
                ReDim lineObjs(0)
            Else
                ' Redimensioning to the current Length as the upper bound adds one slot; for
                ' example, length 2 becomes 3 and index 2 is filled next.
                ReDim Preserve lineObjs(lineObjs.Length)
            End If
            lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
            lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            CadObj.SetTipInfo(TipType.POLYLINE, "", "")
            CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
        End If
    End Sub
    ''' <summary>
    ''' Each buffered line and arc gets its own record, a fresh fid from ProjFid and a status from
    ''' ApendLayParam. The same record is written to the graphics layer and to the annotation layer
    ''' with label offset 0, lines first and then arcs.
    ''' </summary>
    Private Sub DrawJSJ(ByVal type As Integer)
        If Not Me.lineObjs Is Nothing Then
            For j As Integer = 0 To Me.lineObjs.Length - 1
                Dim rec As New CadLib.GraphyRec
                Dim status As Integer = ApendLayParam()
                rec.fid = ProjFid.NextVal
                rec.type = type
                rec.status = status
                rec.caption = GetNameByType(rec.type)
                Dim PenCode As Integer = GetLayPenCode(rec.type)
                AddLine(Me.RealJSJCNO, rec, Me.lineObjs(j).Pt1, Me.lineObjs(j).pt2, PenCode)
                AddLineFont(Me.RealJSJFCNO, rec, Me.CadObj, Me.lineObjs(j).Pt1, Me.lineObjs(j).pt2, 0, PenCode)
            Next
        End If
        If Not Me.ArcObjs Is Nothing Then
            For j As Integer = 0 To Me.ArcObjs.Length - 1
                Dim rec As New CadLib.GraphyRec
                Dim status As Integer = ApendLayParam()
                rec.fid = ProjFid.NextVal
                rec.type = type
                rec.status = status
                rec.caption = GetNameByType(rec.type)
                Dim PenCode As Integer = GetLayPenCode(rec.type)
                AddArc(Me.RealJSJCNO, rec, Me.CadObj, Me.ArcObjs(j).OriginPt, Me.ArcObjs(j).Radius, Me.ArcObjs(j).StartAngle, Me.ArcObjs(j).EndAngle, PenCode)
                AddArcFont(Me.RealJSJFCNO, rec, Me.CadObj, Me.ArcObjs(j).OriginPt, Me.ArcObjs(j).Radius, Me.ArcObjs(j).StartAngle, Me.ArcObjs(j).EndAngle, 0, PenCode)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Only style 2 interprets keys: Escape resets, A enters arc input and U trims the trace. In
    ''' every other style, any key resets.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If style = 2 Then
            If key = Keys.Escape Then
                ResetState()
                Exit Sub
            ElseIf key = Keys.A + 32 Or key = Keys.A Then
                state = 1
                Exit Sub
            ElseIf key = Keys.U + 32 Or key = Keys.U Then
                If CadObj.TraceReal Is Nothing Then Exit Sub
                ' The trim removes the last two points; a trace of 5 points keeps indices 0 to 2.
                ' Traces of two or fewer points are left unchanged.
                If CadObj.TraceReal.Length > 2 Then
                    Dim newPs() As PointDouble = CadObj.TraceReal
                    ReDim CadObj.TraceReal(newPs.Length - 3)
                    For i As Integer = 0 To newPs.Length - 3
                        CadObj.TraceReal(i) = newPs(i)
                    Next
                End If
            End If
        Else
            ResetState()
        End If
    End Sub

    ''' <summary>
    ''' Style 3 copies a picked wall edge, and style 2 advances line or arc input. In style 1,
    ''' clicks fall through both branches and do nothing.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 3 Then
            CadObj.GetSelectedObj()
            If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length <= 0 Then
                Exit Sub
            End If
            Dim cloneblock As GraphicsBlock = Nothing
            ' When several objects are selected, only the first selected fno and fid are copied.
            cloneblock = CadObj.GetObjValue(CadObj.SelectFno(0), CadObj.SelectFid(0))
            If cloneblock Is Nothing Then
                SetLayInitState()
                CadObj.Repaint(1)
                Exit Sub
            End If
            ' The copy becomes its own undo step, with the current type, a fresh fid and a new
            ' layer status, the same as objects added through DrawJSJ.
            CadObj.NewStep()
            Dim status As Integer
            Dim rec As New CadLib.GraphyRec
            status = ApendLayParam()
            rec.fid = ProjFid.NextVal
            rec.type = GetCurType()
            rec.status = status
            rec.caption = GetNameByType(rec.type)
            Dim PenCode As Integer = GetLayPenCode(rec.type)
            ' A polyline becomes one straight segment from its begin point to its end point. Any
            ' other pick is cast to ArcBlock.
            If TypeOf cloneblock Is PolyLineBlock Then
                Dim pt1 As New PointDouble
                Dim pt2 As New PointDouble
                cloneblock.GetBegEndPoint(pt1, pt2)
                AddLine(Me.RealJSJCNO, rec, pt1, pt2, PenCode)
                AddLineFont(Me.RealJSJFCNO, rec, Me.CadObj, pt1, pt2, 0, PenCode)
            Else
                Dim origPs As PointDouble = GetOriginPtByMbr(cloneblock.DblMbr)
                Dim radius As Double = GetRadiusByMbr(cloneblock.DblMbr)
                ' The angles are mirrored as 360 minus the angle and then swapped, so a stored arc
                ' from 30 to 90 is added as 270 to 330.
                Dim startangle As Double = 360 - CType(cloneblock, ArcBlock).EndAng
                Dim endAngle As Double = 360 - CType(cloneblock, ArcBlock).StartAng
                AddArc(Me.RealJSJCNO, rec, Me.CadObj, origPs, radius, startangle, endAngle, PenCode)
                Dim p1 As New PointDouble
                Dim p2 As New PointDouble
                AddArcFont(Me.RealJSJFCNO, rec, Me.CadObj, origPs, radius, startangle, endAngle, 0, PenCode)
            End If
            SetLayInitState()
            CadObj.Repaint(1)
            Exit Sub
        End If
        If style = 2 Then
            MouseMoveFlag = True
            MouseMoveFlag = True
            ' In state 0, each click after the first records the segment between the two newest
            ' trace points. The first click leaves a one-point trace and only sets the tips.
            If state = 0 Then
                CadObj.SetTipInfo(TipType.POLYLINE, "", "")
                CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
                If CadObj.TraceReal.Length = 1 Then Return
                If lineObjs Is Nothing Then
                    ReDim lineObjs(0)
                Else
                    ReDim Preserve lineObjs(lineObjs.Length)
                End If
                lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            Else
                If CadObj.TraceReal.Length = 1 Then Return
                CadObj.SetTipInfo(TipType.POLYLINE, "", "")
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
                    Dim origPs As New PointDouble
                    Dim radius As Double = 0
                    Dim startangle As Double = 0
                    Dim endAngle As Double = 0
                    ' When no circle fits the three points, they are dropped with no arc stored;
                    ' state is already 0, so input continues as lines.
                    If Not ThreeEnsureCircle(ps(0), ps(1), ps(2), origPs, radius, startangle, endAngle) Then
                        ps = Nothing : Exit Sub
                    End If
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    ArcObjs(ArcObjs.Length - 1).OriginPt = origPs
                    ArcObjs(ArcObjs.Length - 1).Radius = radius
                    ArcObjs(ArcObjs.Length - 1).StartAngle = startangle
                    ArcObjs(ArcObjs.Length - 1).EndAngle = endAngle
                    ps = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redraws the preview in screen coordinates: all buffered lines and arcs, then either a trial
    ''' arc or a rubber band from the last trace point to the cursor.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If Not MouseMoveFlag Then Exit Sub
        If Not lineObjs Is Nothing Then
            For i As Integer = 0 To lineObjs.Length - 1
                Dim pt1 As PointDouble = Me.CadObj.RealToSrc(Me.lineObjs(i).Pt1)
                Dim pt2 As PointDouble = Me.CadObj.RealToSrc(Me.lineObjs(i).pt2)
                DrawLine(pt1, pt2, CadObj, False)
            Next
        End If
        If Not ArcObjs Is Nothing Then
            For i As Integer = 0 To ArcObjs.Length - 1
                Dim origPs As PointDouble = Me.CadObj.RealToSrc(Me.ArcObjs(i).OriginPt)
                ' The screen radius is measured from the converted centre to a converted point on
                ' the arc, so whatever scale RealToSrc applies is carried over by distance.
                Dim EndPs As PointDouble = GetExtendPt(Me.ArcObjs(i).OriginPt, Me.ArcObjs(i).StartAngle, Me.ArcObjs(i).Radius)
                EndPs = Me.CadObj.RealToSrc(EndPs)
                Dim radius As Double = CalcDistance(EndPs, origPs)
                Dim startangle As Double = 0
                Dim endAngle As Double = 0
                DrawArc(origPs, radius, Me.ArcObjs(i).StartAngle, Me.ArcObjs(i).EndAngle, CadObj, False)
            Next
        End If
        If state = 1 And MouseMoveArc Then
            ' The trial arc uses the third and second last trace points plus the cursor. With
            ' fewer than three trace points the method returns without drawing the rubber band.
            If CadObj.TraceReal.Length < 3 Then Return
            Dim origPs As New PointDouble
            Dim radius As Double = 0
            Dim startangle As Double = 0
            Dim endAngle As Double = 0
            If Not ThreeEnsureCircle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.SrcToReal(p), origPs, radius, startangle, endAngle) Then
                Return
            End If
            ' A point one radius to the left of the centre is converted and measured to get the
            ' radius on screen.
            Dim radiusPs As New PointDouble
            radiusPs.X = origPs.X - radius
            radiusPs.Y = origPs.Y
            origPs = Me.CadObj.RealToSrc(origPs)
            radiusPs = Me.CadObj.RealToSrc(radiusPs)
            radius = Func.ComponentMath.CalcDistance(radiusPs, origPs)
            DrawArc(origPs, radius, startangle, endAngle, CadObj, False)
        Else
            ' Without a trace point there is no start for the rubber band.
            If CadObj.TraceReal.Length < 1 Then Return
            Dim startPt As PointDouble = Me.CadObj.RealToSrc(Me.CadObj.TraceReal(CadObj.TraceReal.Length - 1))
            Dim EndPt As New PointDouble(p.X, p.Y)
            DrawLine(startPt, EndPt, CadObj, False)
        End If
    End Sub

    ''' <summary>
    ''' Runs when the command is left. It removes the preview, clears state through ClearState and
    ''' repaints.
    ''' </summary>
    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Runs CloseClass on layer fno to find the largest closed area; its boundary pieces come back
    ''' in reclosePs. When no closed area exists it clears the selection and returns False, and
    ''' callers then stop generating.
    ''' </summary>
    Private Function CreateOutWallLine(ByVal fno As Integer, ByRef reclosePs() As Collection) As Boolean
        Dim closcls As New CloseClass
        Dim wlCloses() As Collection = Nothing
        closcls.CalParam(Me.CadObj, fno)
        closcls.GetMaxCloseArea(Me.CadObj, wlCloses, reclosePs)
        If wlCloses Is Nothing OrElse wlCloses.Length = 0 Then
            CadObj.ClearSelected(True)
            Return False
        End If
        closcls = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Collects the fids on the layer mapped from DoorClass.MCNO whose pen code equals the bay
    ''' window ("飘窗") pen code or that code plus one. It returns False, with fids left as Nothing,
    ''' when the layer is empty or nothing matches.
    ''' </summary>
    Private Function GetPCfids(ByRef fids() As Integer) As Boolean
        Erase fids
        Dim arrs() As Integer = Nothing
        Dim mcfid As Integer = CadObj.GetRealFno(DoorClass.MCNO)
        CadObj.GetAllObjs(mcfid, arrs)
        If arrs Is Nothing Then
            Return False
        End If
        Dim pcpencode As Integer = GetLayPenCode("飘窗")
        For i As Integer = 0 To arrs.Length - 1
            Dim polyobj As GraphicsBlock = CadObj.GetObjValue(mcfid, arrs(i))
            If polyobj.PenCode = pcpencode Or polyobj.PenCode = pcpencode + 1 Then
                If fids Is Nothing Then
                    ReDim fids(0)
                Else
                    ReDim Preserve fids(fids.Length)
                End If
                fids(fids.Length - 1) = arrs(i)
            End If
        Next
        If fids Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same search as GetPCfids, but it matches the corner bay window ("转角飘窗") pen code and its
    ''' successor.
    ''' </summary>
    Private Function GetzjPCfids(ByRef fids() As Integer) As Boolean
        Erase fids
        Dim arrs() As Integer = Nothing
        Dim mcfid As Integer = CadObj.GetRealFno(DoorClass.MCNO)
        CadObj.GetAllObjs(mcfid, arrs)
        If arrs Is Nothing Then
            Return False
        End If
        Dim pcpencode As Integer = GetLayPenCode("转角飘窗")
        For i As Integer = 0 To arrs.Length - 1
            Dim polyobj As GraphicsBlock = CadObj.GetObjValue(mcfid, arrs(i))
            If polyobj.PenCode = pcpencode Or polyobj.PenCode = pcpencode + 1 Then
                If fids Is Nothing Then
                    ReDim fids(0)
                Else
                    ReDim Preserve fids(fids.Length)
                End If
                fids(fids.Length - 1) = arrs(i)
            End If
        Next
        If fids Is Nothing Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds the extra outline for one bay window. The object at (pcfno, fid) gives a base line.
    ''' Among the members of the UnionBlock with the same fid on pcfno + 1, the parallel one
    ''' farthest from the base line becomes Objs(0). Objs(1) and Objs(2) join its two ends back to
    ''' the base line. Returns False when either object is missing, the second is not a UnionBlock,
    ''' or no parallel member qualifies.
    ''' </summary>
    Private Function GetPcObj(ByVal pcfno As Integer, ByVal fid As Integer, ByRef Objs() As GraphicsBlock) As Boolean
        Dim daochuangObj As GraphicsBlock = Nothing
        Dim pt1 As PointDouble, pt2 As PointDouble
        Dim rec As New GraphyRec
        daochuangObj = Me.CadObj.GetObjValue(pcfno, fid, rec)
        If daochuangObj Is Nothing Then Return False
        daochuangObj.GetBegEndPoint(pt1, pt2)
        Dim windowObj As GraphicsBlock = Me.CadObj.GetObjValue(pcfno + 1, fid)
        If windowObj Is Nothing Then Return False
        Dim maxdistance As Double = 0
        Dim maxobj As GraphicsBlock = Nothing
        If TypeOf windowObj Is UnionBlock Then
            ' UnionBlock.data is read from index 1 to Count, as a VB Collection is.
            For i As Integer = 1 To CType(windowObj, UnionBlock).data.Count
                Dim obj As GraphicsBlock = CType(windowObj, UnionBlock).data(i)
                If IsParallelObj(daochuangObj, obj) Then
                    Dim _topt1 As New PointDouble, _topt2 As New PointDouble
                    obj.GetBegEndPoint(_topt1, _topt2)
                    Dim _tmpdistance As Double = GetPtToLine(pt1, pt2, _topt1)
                    ' Because the comparison is strict and starts at 0, a parallel member at zero
                    ' distance from the base line is never chosen.
                    If _tmpdistance > maxdistance Then
                        maxdistance = _tmpdistance
                        maxobj = obj
                    End If
                End If
            Next
        Else
            Return False
        End If
        If Not maxobj Is Nothing Then
            ReDim Objs(2)
            Objs(0) = maxobj
            Dim pt3 As New PointDouble
            Dim pt4 As New PointDouble
            Dim NormalIntersectPs As PointDouble
            maxobj.GetBegEndPoint(pt3, pt4)
            ' Each connector runs from the point NormalLineInterSect gives for that end against
            ' the base line (pt1, pt2) to the end itself.
            NormalIntersectPs = NormalLineInterSect(pt3, pt1, pt2)
            Objs(1) = ConstructGraphy(NormalIntersectPs, pt3)
            NormalIntersectPs = NormalLineInterSect(pt4, pt1, pt2)
            Objs(2) = ConstructGraphy(NormalIntersectPs, pt4)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Corner bay window version. The parent must be a PolyLineBlock; its first three vertices form
    ''' two legs that meet at Pt2. For each leg, the farthest parallel UnionBlock member is kept for
    ''' which GetDirection reports the other leg's midpoint the same as the leg itself does. The two
    ''' kept lines plus one connector from each line's free end give four objects.
    ''' </summary>
    Private Function GetzjPcObj(ByVal pcfno As Integer, ByVal fid As Integer, ByRef Objs() As GraphicsBlock) As Boolean
        Dim parentObj As GraphicsBlock = Nothing
        Dim rec As New GraphyRec
        parentObj = Me.CadObj.GetObjValue(pcfno, fid, rec)
        If parentObj Is Nothing Then Return False
        Dim pts() As PointDouble = Nothing
        If TypeOf parentObj Is PolyLineBlock Then
            pts = CType(parentObj, PolyLineBlock).ps
            Dim Pt1 As New PointDouble
            Dim Pt3 As New PointDouble
            Pt1 = pts(0)
            Pt3 = pts(2)
            Dim Pt2 As New PointDouble
            Dim p1 As New PointDouble
            Dim p2 As New PointDouble
            Pt2 = pts(1)
            p1.X = (Pt1.X + Pt2.X) / 2
            p1.Y = (Pt1.Y + Pt2.Y) / 2
            p2.X = (Pt3.X + Pt2.X) / 2
            p2.Y = (Pt3.Y + Pt2.Y) / 2

            '获取边线三根线
            Dim obj1 As GraphicsBlock = Func.LayerObjectClass.ConstructGraphy(Pt1, Pt2)
            Dim obj2 As GraphicsBlock = Func.LayerObjectClass.ConstructGraphy(Pt3, Pt2)

            Dim womenobj As GraphicsBlock = Me.CadObj.GetObjValue(pcfno + 1, fid)

            If womenobj Is Nothing Then Return False

            Dim maxdistance1 As Double = 0
            Dim maxdistance2 As Double = 0
            Dim maxobj1 As GraphicsBlock = Nothing
            Dim maxobj2 As GraphicsBlock = Nothing
            If TypeOf womenobj Is UnionBlock Then
                For i As Integer = 1 To CType(womenobj, UnionBlock).data.Count
                    Dim tmpobj As GraphicsBlock = CType(womenobj, UnionBlock).data(i)
                    ' A member parallel to the first leg is not tested against the second leg,
                    ' because of the ElseIf.
                    If IsParallelObj(obj1, tmpobj) Then
                        Dim Pt11 As New PointDouble
                        Dim Pt12 As New PointDouble
                        tmpobj.GetBegEndPoint(Pt11, Pt12)
                        Dim tmpdistance As Double = GetPtToLine(Pt1, Pt2, Pt11)
                        If tmpdistance > maxdistance1 AndAlso (GetDirection(Pt11, Pt12, p2) = GetDirection(Pt1, Pt2, p2)) Then
                            maxdistance1 = tmpdistance
                            maxobj1 = tmpobj
                        End If
                    ElseIf IsParallelObj(obj2, tmpobj) Then
                        Dim Pt11 As New PointDouble
                        Dim Pt12 As New PointDouble
                        tmpobj.GetBegEndPoint(Pt11, Pt12)
                        Dim tmpdistance As Double = GetPtToLine(Pt3, Pt2, Pt11)
                        If tmpdistance > maxdistance2 AndAlso (GetDirection(Pt11, Pt12, p1) = GetDirection(Pt3, Pt2, p1)) Then
                            maxdistance2 = tmpdistance
                            maxobj2 = tmpobj
                        End If
                    End If
                Next
            Else
                Return False
            End If
            If Not maxobj1 Is Nothing AndAlso Not maxobj2 Is Nothing Then

                ReDim Objs(3)
                Objs(0) = maxobj1
                Objs(1) = maxobj2
                Dim Pt11 As New PointDouble
                Dim Pt12 As New PointDouble
                Dim Pt21 As New PointDouble
                Dim Pt22 As New PointDouble
                maxobj1.GetBegEndPoint(Pt11, Pt12)
                maxobj2.GetBegEndPoint(Pt21, Pt22)
                Dim NormalIntersectps As PointDouble


                ' The four cases cover which endpoints of the two kept lines coincide. The shared
                ' point is skipped, and each free end is joined to its own leg. When no endpoints
                ' coincide, the method returns False and the window is left out.
                If IsSamePoint(Pt11, Pt21) Then
                    '绘制线
                    NormalIntersectps = NormalLineInterSect(Pt12, Pt1, Pt2)
                    Objs(2) = Func.LayerObjectClass.ConstructGraphy(NormalIntersectps, Pt12)
                    NormalIntersectps = NormalLineInterSect(Pt22, Pt3, Pt2)
                    Objs(3) = Func.LayerObjectClass.ConstructGraphy(NormalIntersectps, Pt22)
                ElseIf IsSamePoint(Pt11, Pt22) Then
                    '绘制线
                    NormalIntersectps = NormalLineInterSect(Pt12, Pt1, Pt2)
                    Objs(2) = Func.LayerObjectClass.ConstructGraphy(NormalIntersectps, Pt12)
                    NormalIntersectps = NormalLineInterSect(Pt21, Pt3, Pt2)
                    Objs(3) = Func.LayerObjectClass.ConstructGraphy(NormalIntersectps, Pt21)
                ElseIf IsSamePoint(Pt12, Pt21) Then
                    '绘制线
                    NormalIntersectps = NormalLineInterSect(Pt11, Pt1, Pt2)
                    Objs(2) = Func.LayerObjectClass.ConstructGraphy(NormalIntersectps, Pt11)
                    NormalIntersectps = NormalLineInterSect(Pt22, Pt3, Pt2)
                    Objs(3) = Func.LayerObjectClass.ConstructGraphy(NormalIntersectps, Pt22)
                ElseIf IsSamePoint(Pt12, Pt22) Then
                    '绘制线
                    NormalIntersectps = NormalLineInterSect(Pt11, Pt1, Pt2)
                    Objs(2) = Func.LayerObjectClass.ConstructGraphy(NormalIntersectps, Pt11)
                    NormalIntersectps = NormalLineInterSect(Pt21, Pt3, Pt2)
                    Objs(3) = Func.LayerObjectClass.ConstructGraphy(NormalIntersectps, Pt21)
                Else
                    Return False
                End If
                Return True
            End If
            Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Generation with bay windows. The largest closed wall area is redrawn piece by piece through
    ''' GirderBreakClass onto the layer mapped from BaseComponet.TCNO, and the bay window outlines
    ''' are added there. That layer is then traced again, and its closed areas are appended as
    ''' scaffold objects.
    ''' </summary>
    Private Sub CreateJSJ1(ByVal pcfids() As Integer, ByVal zjPcfids() As Integer)
        Dim wlfno As Integer = GetRealCNO(WallClass.QCNO)
        Dim reclosePs() As Collection = Nothing
        If Not CreateOutWallLine(wlfno, reclosePs) Then
            Return
        Else
            ' Everything drawn through tmpobj lands on the TCNO layer, which is the layer traced
            ' at the end of this method.
            Dim tmpobj As New GirderBreakClass
            tmpobj.CadObj = Me.CadObj
            tmpobj.fno = GetRealCNO(BaseComponet.TCNO)
            For i As Integer = 0 To reclosePs.Length - 1
                Dim rCollection As Collection = reclosePs(i)
                Dim fid As Integer = 0
                Dim reclepobj As New GraphyRec
                ' Each collection holds boundary points starting at index 1. Every point from
                ' index 2 on closes the piece from the previous point and carries the fid of the
                ' wall it lies on. The j = Count branch reads the same two points as the general
                ' branch.
                For j As Integer = 2 To rCollection.Count
                    If j = rCollection.Count Then
                        Dim UserPointObj As UserPoint = CType(rCollection(j), UserPoint)
                        fid = UserPointObj.fid
                        ' fid -1 is drawn as a plain line of type 0, without a wall lookup.
                        If fid = -1 Then
                            tmpobj.DrawLine(CType(rCollection(rCollection.Count - 1), UserPoint).Pt, CType(rCollection(rCollection.Count), UserPoint).Pt, 0)
                        Else
                            Dim obj As GraphicsBlock = Me.CadObj.GetObjValue(wlfno, fid, reclepobj)
                            ' A polyline wall is copied as a straight piece with the wall's type.
                            ' Any other wall is drawn as an arc on its bounding-rectangle circle,
                            ' limited by GetBegEndPtAngle to the span between the two boundary
                            ' points.
                            If TypeOf obj Is PolyLineBlock Then
                                tmpobj.DrawLine(CType(rCollection(rCollection.Count - 1), UserPoint).Pt, CType(rCollection(rCollection.Count), UserPoint).Pt, reclepobj.type)
                            Else
                                Dim pt1 As PointDouble = CType(rCollection(rCollection.Count - 1), UserPoint).Pt
                                Dim pt2 As PointDouble = CType(rCollection(rCollection.Count), UserPoint).Pt
                                Dim origPs As PointDouble = GetOriginPtByMbr(obj.DblMbr)
                                Dim radius As Double = GetRadiusByMbr(obj.DblMbr)
                                Dim startangle As Double = 0
                                Dim endangle As Double = 0
                                GetBegEndPtAngle(pt1, pt2, CType(obj, ArcBlock), startangle, endangle)

                                tmpobj.DrawArc(origPs, radius, startangle, endangle, reclepobj.type)
                            End If

                        End If
                    Else
                        Dim UserPointObj As UserPoint = CType(rCollection(j), UserPoint)
                        fid = UserPointObj.fid
                        If fid = -1 Then
                            tmpobj.DrawLine(CType(rCollection(j - 1), UserPoint).Pt, CType(rCollection(j), UserPoint).Pt, 0)
                        Else
                            Dim obj As GraphicsBlock = Me.CadObj.GetObjValue(wlfno, fid, reclepobj)
                            If TypeOf obj Is PolyLineBlock Then
                                tmpobj.DrawLine(CType(rCollection(j - 1), UserPoint).Pt, CType(rCollection(j), UserPoint).Pt, reclepobj.type)
                            Else
                                Dim pt1 As PointDouble = CType(rCollection(j - 1), UserPoint).Pt
                                Dim pt2 As PointDouble = CType(rCollection(j), UserPoint).Pt
                                Dim startangle As Double = 0
                                Dim endangle As Double = 0
                                Dim origPs As PointDouble = GetOriginPtByMbr(obj.DblMbr)
                                Dim radius As Double = GetRadiusByMbr(obj.DblMbr)
                                GetBegEndPtAngle(pt1, pt2, CType(obj, ArcBlock), startangle, endangle)

                                tmpobj.DrawArc(origPs, radius, startangle, endangle, reclepobj.type)
                            End If

                        End If
                    End If
                Next
            Next
            ' For each bay window that GetPcObj resolves, every PolyLineBlock result is drawn by
            ' its first two points with type 0; windows that fail are skipped.
            If Not pcfids Is Nothing Then
                Dim mcfid As Integer = Me.CadObj.GetRealFno(DoorClass.MCNO)
                For Each fid As Integer In pcfids
                    Dim objs() As GraphicsBlock = Nothing

                    If Not GetPcObj(mcfid, fid, objs) Then Continue For
                    For i As Integer = 0 To objs.Length - 1
                        Dim curobj As GraphicsBlock = objs(i)
                        If TypeOf curobj Is PolyLineBlock Then
                            tmpobj.DrawLine(CType(curobj, PolyLineBlock).ps(0), CType(curobj, PolyLineBlock).ps(1), 0)
                        End If
                    Next
                Next
            End If
            '飘窗转角
            If Not zjPcfids Is Nothing Then
                Dim mcfid As Integer = Me.CadObj.GetRealFno(DoorClass.MCNO)
                For Each fid As Integer In zjPcfids
                    Dim objs() As GraphicsBlock = Nothing

                    If Not GetzjPcObj(mcfid, fid, objs) Then Continue For
                    For i As Integer = 0 To objs.Length - 1
                        Dim curobj As GraphicsBlock = objs(i)
                        If TypeOf curobj Is PolyLineBlock Then
                            tmpobj.DrawLine(CType(curobj, PolyLineBlock).ps(0), CType(curobj, PolyLineBlock).ps(1), 0)
                        End If
                    Next
                Next
            End If
        End If
        ' This is reached only after CreateOutWallLine succeeded, because the failure branch
        ' returns. The rebuilt TCNO outline is now traced like the wall layer in CreateJSJ.
        Dim wqClose As New CloseClass
        Dim wqCloses() As Collection = Nothing
        Dim reWQcloses() As Collection = Nothing
        wqClose.CalParam(CadObj, GetRealCNO(BaseComponet.TCNO))
        wqClose.GetMaxCloseArea(CadObj, wqCloses, reWQcloses)
        If wqCloses Is Nothing OrElse wqCloses.Length = 0 Then
            CadObj.ClearSelected(True)
            Return
        End If
        ' A single NewStep before the loop puts all closed areas into one undo step.
        CadObj.NewStep()
        For i As Integer = 0 To wqCloses.Length - 1
            Dim ClCol As Collection = Nothing
            ' TransformIntOutClose turns each closed area and the entry of reWQcloses at the same
            ' index into a Collection of CloseInfo items, which ApendJSJ writes out.
            wqClose.TransformIntOutClose(CadObj, wqCloses(i), reWQcloses(i), ClCol, False)
            ApendJSJ(ClCol, GetCurType())
        Next
        wqClose = Nothing
    End Sub
    ''' <summary>
    ''' With bay windows requested and at least one bay window or corner bay window found,
    ''' CreateJSJ1 builds the combined outline. Otherwise the wall layer QCNO is traced directly.
    ''' The two direct paths return before the final repaint when no closed area exists.
    ''' </summary>
    Private Sub CreateJSJ(IsCreatePc As Boolean)
        If IsCreatePc Then
            Dim pcfids() As Integer = Nothing
            Dim zjPcfids() As Integer = Nothing
            Dim res1 As Boolean = GetPCfids(pcfids)
            Dim res2 As Boolean = GetzjPCfids(zjPcfids)
            '存在飘窗
            If res1 Or res2 Then
                CreateJSJ1(pcfids, zjPcfids)
            Else
                Dim wqClose As New CloseClass
                Dim wqCloses() As Collection = Nothing
                Dim reWQcloses() As Collection = Nothing
                wqClose.CalParam(CadObj, GetRealCNO(WallClass.QCNO))
                wqClose.GetMaxCloseArea(CadObj, wqCloses, reWQcloses)
                If wqCloses Is Nothing OrElse wqCloses.Length = 0 Then
                    CadObj.ClearSelected(True)
                    Return
                End If
                CadObj.NewStep()
                For i As Integer = 0 To wqCloses.Length - 1
                    Dim ClCol As Collection = Nothing
                    wqClose.TransformIntOutClose(CadObj, wqCloses(i), reWQcloses(i), ClCol, False)
                    ApendJSJ(ClCol, GetCurType())
                Next
                wqClose = Nothing
            End If
        Else
            Dim wqClose As New CloseClass
            Dim wqCloses() As Collection = Nothing
            Dim reWQcloses() As Collection = Nothing
            wqClose.CalParam(CadObj, GetRealCNO(WallClass.QCNO))
            wqClose.GetMaxCloseArea(CadObj, wqCloses, reWQcloses)
            If wqCloses Is Nothing OrElse wqCloses.Length = 0 Then
                CadObj.ClearSelected(True)
                Return
            End If
            CadObj.NewStep()
            For i As Integer = 0 To wqCloses.Length - 1
                Dim ClCol As Collection = Nothing
                wqClose.TransformIntOutClose(CadObj, wqCloses(i), reWQcloses(i), ClCol, False)
                ApendJSJ(ClCol, GetCurType())
            Next
            wqClose = Nothing
        End If
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Finds the label angle for a line built from Fid. It takes the midpoint and angle of the wall
    ''' with that fid on QCNO, then reads the same fid on layer fno into pt1 and pt2. The angle is
    ''' that of the line from the intersection point to the wall midpoint. If either lookup yields
    ''' no points, angle is left unchanged.
    ''' </summary>
    Private Sub GetLineLabAngle(ByVal fno As Integer, ByVal Fid As Integer, _
                ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByRef angle As Double)
        Dim oldpos As PointDouble
        Dim newpos As PointDouble
        Dim wallAngle As Double
        Dim plblk As New PolyLineBlock
        Me.CadObj.GetObjValue(plblk, Me.GetRealCNO(WallClass.QCNO), Fid)

        If Not plblk Is Nothing Then
            If plblk.ps Is Nothing Then Return
            ' Midpoints are rounded with CInt, which rounds halves to even: (0 + 1001) / 2 = 500.5
            ' becomes 500.
            oldpos.X = CInt((plblk.ps(0).X + plblk.ps(1).X) / 2)
            oldpos.Y = CInt((plblk.ps(0).Y + plblk.ps(1).Y) / 2)
            wallAngle = Func.ComponentMath.GetLineAngle(plblk.ps(0), plblk.ps(1))
            Me.CadObj.GetObjValue(plblk, fno, Fid)
            If Not plblk Is Nothing Then
                If plblk.ps Is Nothing Then Return
                newpos.X = CInt((plblk.ps(0).X + plblk.ps(1).X) / 2)
                newpos.Y = CInt((plblk.ps(0).Y + plblk.ps(1).Y) / 2)
                pt1 = plblk.ps(0)
                pt2 = plblk.ps(1)

                Dim npos = New PointDouble
                ' A point 1000 units out at the wall angle plus 90 defines a perpendicular through
                ' the wall midpoint. Intersecting it with the fno line gives the point from which
                ' the angle is measured.
                npos = Func.ComponentMath.GetExtendPt(oldpos, wallAngle + 90, 1000)
                npos = Func.ComponentMath.GetTowLineIntersecPt(npos, oldpos, pt1, pt2)
                angle = Func.ComponentMath.GetLineAngle(npos, oldpos)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Computes label points for an arc. tmppt1 lies on the arc at its middle angle. Two points 200
    ''' units apart are offset from it by about 173 units and rotated about tmppt1, so the label
    ''' sits on one side of the arc.
    ''' </summary>
    Private Sub GetArcLabPs(ByVal fno As Integer, ByVal fid As Integer, ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByRef angle As Double)
        Dim arcobj As New ArcBlock
        GetArcObj(arcobj, fno, fid)

        ' This is the middle angle in the 360-minus convention: StartAng 30 and EndAng 90 give
        ' (330 + 270) / 2 = 300.
        Dim startdu As Double = (360 - arcobj.StartAng + (360 - arcobj.EndAng)) / 2

        Dim tmppt1 As PointDouble = Func.ComponentMath.GetExtendPt(Func.ComponentMath.GetOriginPtByMbr(arcobj.DblMbr), startdu, Func.ComponentMath.GetRadiusByMbr(arcobj.DblMbr))
        Dim direct As Integer = 0
        Dim radius1 As Double = Func.ComponentMath.GetRadiusByMbr(arcobj.DblMbr)
        ' The same fid is read from the wall layer paired by Swalefno. When the fno arc's radius
        ' is larger, direct is -1, otherwise 1. From here on arcobj holds this second arc, so the
        ' angle below is measured to its centre.
        GetArcObj(arcobj, Func.LayerObjectClass.Swalefno(fno, WallClass.QCNO), fid)
        Dim radius2 As Double = Func.ComponentMath.GetRadiusByMbr(arcobj.DblMbr)
        If radius1 > radius2 Then
            direct = -1
        Else
            direct = 1
        End If
        pt1.X = tmppt1.X - 100
        ' 200 · cos(π/6) ≈ 173.2, which is added to or subtracted from Y according to direct and
        ' then rounded by CInt.
        pt1.Y = CInt(tmppt1.Y + 200 * Math.Cos(Math.PI / 6) * direct) '(30 / 180) * Math.PI
        pt2.X = tmppt1.X + 100
        pt2.Y = CInt(tmppt1.Y + 200 * Math.Cos(Math.PI / 6) * direct)
        ' The rotation is the angle from tmppt1 to the centre minus 270. For example, a point
        ' straight left of the centre at angle 0 gives -270.
        angle = Func.ComponentMath.GetLineAngle(tmppt1, Func.ComponentMath.GetOriginPtByMbr(arcobj.DblMbr)) - 270
        Func.ComponentMath.RotatePoint(pt1, angle, tmppt1)
        Func.ComponentMath.RotatePoint(pt2, angle, tmppt1)
    End Sub
    ''' <summary>
    ''' Appends one scaffold object per CloseInfo in cloObjs, items 1 to Count. A fid is taken from
    ''' ProjFid before the skip checks, so skipped items still consume one. Lines keep all their
    ''' points and are labelled with the angle from GetLineLabAngle; arcs are labelled at the points
    ''' from GetArcLabPs. Both labels go to the annotation layer with the same record.
    ''' </summary>
    Public Sub ApendJSJ(ByVal cloObjs As Collection, ByVal type As Integer)
        Dim tBlock As GraphicsBlock = Nothing
        For j As Integer = 1 To cloObjs.Count
            Dim closeobj As CloseInfo = CType(cloObjs(j), CloseInfo)
            Dim rec As New GraphyRec
            Dim angle As Double = 0
            Dim fno As Integer = closeobj.fno
            Dim fid As Integer = closeobj.fid
            Dim status As Integer = ApendLayParam()
            rec.fid = ProjFid.NextVal
            rec.type = type
            rec.status = status
            rec.caption = GetNameByType(rec.type)
            Dim PenCode As Integer = GetLayPenCode(rec.type)
            tBlock = closeobj.Obj
            If tBlock Is Nothing Then Continue For
            Dim tmpPt1 As New PointDouble
            Dim tmpPt2 As New PointDouble
            tBlock.GetBegEndPoint(tmpPt1, tmpPt2)
            ' Pieces whose begin and end coincide are skipped, like empty objects.
            If IsSamePoint(tmpPt1, tmpPt2) Then Continue For
            If TypeOf tBlock Is PolyLineBlock Then
                Dim polyobj As PolyLineBlock = Nothing
                polyobj = tBlock
                AddLines(Me.RealJSJCNO, rec, Me.CadObj, polyobj.ps, PenCode, 0)
                Dim p1 As New PointDouble
                Dim p2 As New PointDouble
                GetLineLabAngle(fno, fid, p1, p2, angle)
                ' The line label spans the first two points of the polyline, whatever its vertex
                ' count.
                AddPosFont(Me.RealJSJFCNO, rec, Me.CadObj, polyobj.ps(0), polyobj.ps(1), angle, PenCode)
            Else
                Dim obj As ArcBlock = tBlock
                ' Arc angles use the same 360-minus and swap conversion as in LeftClick.
                AddArc(Me.RealJSJCNO, rec, Me.CadObj, GetOriginPtByMbr(obj.DblMbr), GetRadiusByMbr(obj.DblMbr), 360 - obj.EndAng, 360 - obj.StartAng, PenCode)
                Dim p1 As New PointDouble
                Dim p2 As New PointDouble
                GetArcLabPs(fno, fid, p1, p2, angle)
                AddPosFont(Me.RealJSJFCNO, rec, Me.CadObj, p1, p2, angle, PenCode)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Retypes objects by re-appending each one under a new fid with the new type, caption and the
    ''' status from EditLayParam. Both the graphics object and the annotation object are copied, and
    ''' the old fid is removed through Delete. A fid with no graphics object ends the whole method,
    ''' so later fids stay unchanged and no repaint happens.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
        Dim CurfId As Integer = 0
        For i As Integer = 0 To fids.Length - 1
            Dim obj As GraphicsBlock
            CurfId = fids(i)
            obj = Me.CadObj.GetObjValue(Me.RealJSJCNO, CurfId)
            If obj Is Nothing Then Return
            Dim status As Integer = EditLayParam(Me.CadObj, Me.RealJSJCNO, CurfId)
            Dim rec As New GraphyRec
            rec.fid = ProjFid.NextVal
            rec.status = status
            rec.type = type
            rec.caption = GetNameByType(type)
            Me.CadObj.AppendObject(Me.RealJSJCNO, obj, rec)
            obj = Me.CadObj.GetObjValue(Me.RealJSJFCNO, CurfId)

            Me.CadObj.AppendObject(Me.RealJSJFCNO, obj, rec)
            Me.Delete(Me.RealJSJCNO, CurfId)
        Next
        Me.CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Copies scaffold objects of comptype from paper yPaperId to paper mPaperId. It first clears
    ''' that layer type from both target layers and sets up the scaffold layer there. CopyCom then
    ''' supplies parent fids and their types. The CadObj parameter hides the inherited member inside
    ''' this method.
    ''' </summary>
    Public Overloads Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim fnoarr(1) As Integer
        fnoarr(0) = CadObj.GetRealFno(mPaperId, JSJCNO)
        fnoarr(1) = CadObj.GetRealFno(mPaperId, JSJFCNO)
        Dim layid As Integer = GetLayPenCode(comptype)
        Call Func.LayerObjectClass.ClearLayer(fnoarr, layid, CadObj)
        Call InitLayer("脚手架", mPaperId)

        Dim fidarr() As Integer = Nothing
        Dim layarr() As Integer = Nothing
        CopyCom(yPaperId, mPaperId, comptype, fidarr, layarr)

        Dim i As Integer
        Dim yfno As Integer = 0
        Dim mfno As Integer = 0
        yfno = CadObj.GetRealFno(yPaperId, JSJCNO)
        mfno = CadObj.GetRealFno(mPaperId, JSJCNO)

        ' Without copied parents nothing else is copied, although the target layers have already
        ' been cleared.
        If fidarr Is Nothing Then Return
        For i = 0 To fidarr.Length - 1

            Dim tmparr() As Integer = Nothing
            ' Source scaffold objects are matched to a parent by GetFidsByField on field 2 holding
            ' the parent's fid; parents with no match are skipped.
            CadObj.GetFidsByField(yfno, tmparr, 2, fidarr(i))
            If tmparr Is Nothing OrElse tmparr.Length = 0 Then Continue For
            Dim curtype As Integer = layarr(i)
            ' The record is shared by all copies for one parent, with status and fid set before
            ' each append. The graphics object goes to mfno and its annotation from yfno + 1 goes
            ' to mfno + 1.
            Dim rec As New CadLib.GraphyRec
            rec.caption = GetNameByType(curtype)
            rec.type = curtype
            Dim j As Integer
            For j = 0 To tmparr.Length - 1
                Dim fid As Integer = tmparr(j)
                Dim newtfid As Integer = ProjFid.NextVal
                ' Layer status comes from the source object through EditLayParam, with the extra
                ' arguments 0 and 0.
                Dim tmpStatus As Integer = Func.LayParamClass.EditLayParam(CadObj, yfno, fid, 0, 0)
                rec.status = tmpStatus
                rec.fid = newtfid
                Dim obj As GraphicsBlock = CadObj.GetObjValue(yfno, fid)
                CadObj.AppendObject(mfno, obj, rec)
                obj = CadObj.GetObjValue(yfno + 1, fid)
                CadObj.AppendObject(mfno + 1, obj, rec)
            Next
        Next

    End Sub

End Class
