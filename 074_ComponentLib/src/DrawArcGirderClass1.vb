' Draws an arc girder from two picked chord points and either a third picked point or a typed
' radius. LeftClick stores the first two traced points in Ps and sets MouseMoveFlag, after which
' MouseMove previews the arc through the cursor. A third click, or a typed radius in TextEnter,
' computes the centre and angles and appends the girder. SetInitState then clears the trace for
' the next girder, and Leave closes the attribute window and removes temporary drawing.
Imports CadLib

Public Class DrawArcGirderClass1
    Inherits GirderClass
    ''' <summary>
    ''' True only between taking the second chord point and finishing or cancelling; it gates the
    ''' preview and decides whether a left click records a chord point or completes the arc.
    ''' </summary>
    Dim MouseMoveFlag As Boolean = False
    ''' <summary>
    ''' Chord endpoints: Ps(0) is the first pick and Ps(1) the second; CalArcInfo reads both, so
    ''' they must be filled before MouseMoveFlag is set.
    ''' </summary>
    Dim Ps(1) As PointDouble
    Public Overrides Sub Init()
        ' Without a current component row the tool is not set up at all.
        If IsCurRow() = False Then
            MsgBox("请先增加构件")
            Return
        End If
        InitLayer("梁")
        ReDim CNOArry(2)
        CNOArry(0) = RealLCNO
        CNOArry(1) = RealLCNO1
        CNOArry(2) = RealLFCNO
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(1)
        GirderAttribute.Show()
        GirderAttribute.Refresh()
        SetInitState()
    End Sub
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If Not IsNumeric(Value1) Then Return
        ' With exactly two traced points, a numeric entry only advances to the radius stage, like
        ' a second click; the typed value is ignored here.
        If CadObj.TraceReal.Length = 2 Then
            Ps(1) = CadObj.TraceReal(1)
            CadObj.SetTipInfo(TipType.LineInput, "输入半径", "")
            MouseMoveFlag = True
        ElseIf CadObj.TraceReal.Length >= 3 Then
            Dim Radius As Double = CDbl(Value1)
            ' The third traced point is used only to choose which side of the chord the centre
            ' lies on for the typed radius.
            Dim OriginPt As PointDouble = Func.ComponentMath.CalOriginPt(Ps(0), Ps(1), Radius, CadObj.TraceReal(2))
            '=========只增加对输入半径的容错性，点击并没有修改===========
            If Func.ComponentMath.IsPtDblNothing(OriginPt) Then
                Return
            End If
            Dim StartAngle As Double = 0
            Dim EndAngle As Double = 0
            CalArcInfo(OriginPt, Radius, CadObj.TraceReal(2), StartAngle, EndAngle)
            '基层埋入宽度
            Dim BLWidth As Integer = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(GetCurType()), Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(GetCurType())))
            ' Integer /= 2 divides as Double and rounds back with banker's rounding: 25 gives 12,
            ' 35 gives 18.
            BLWidth /= 2
            CadObj.NewStep()

            '生成CAD构件
            ApendArcGirder(OriginPt, Radius, StartAngle, EndAngle, BLWidth, GetCurType())
            ' This path, unlike LeftClick, runs neither the IsArcCoincide check nor
            ' GetRadiusByMLR.
            MouseMoveFlag = False
            CadObj.Repaint(1)
            SetInitState()
        End If

    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' A right click cancels the current arc the same way a key press does.
        KeyPress(0)
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If MouseMoveFlag = False Then
            If CadObj.TraceReal.Length = 1 Then
                Ps(0) = CadObj.TraceReal(0)
                CadObj.SetTipInfo(TipType.Information, "请输入第二点", "")
            ElseIf CadObj.TraceReal.Length = 2 Then
                Ps(1) = CadObj.TraceReal(1)
                CadObj.SetTipInfo(TipType.LineInput, "输入半径", "")
                MouseMoveFlag = True
            End If
        Else
            If CadObj.TraceReal.Length = 3 Then
                ' Radius of the circle through both chord points and the third click.
                Dim Radius As Double = Func.ComponentMath.CalRadius(Ps(0), Ps(1), CadObj.TraceReal(2))
                Dim OriginPt As PointDouble = Func.ComponentMath.CalOriginPt(Ps(0), Ps(1), Radius, CadObj.TraceReal(2))
                Dim StartAngle As Double = 0
                Dim EndAngle As Double = 0
                CalArcInfo(OriginPt, Radius, CadObj.TraceReal(2), StartAngle, EndAngle)
                '基层埋入宽度
                Dim BLWidth As Integer = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(GetCurType()), Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(GetCurType())))
                BLWidth /= 2
                ' An arc coinciding with one already on RealLCNO is skipped, and the tool returns
                ' to its initial state.
                If IsArcCoincide(OriginPt, Radius, StartAngle, EndAngle, RealLCNO) = True Then
                    MouseMoveFlag = False
                    SetInitState()
                    Return
                End If
                CadObj.NewStep()
                GetRadiusByMLR(Radius, Func.DBOperationClass.GetPubId(GetCurType()))
                '生成CAD构件
                ApendArcGirder(OriginPt, Radius, StartAngle, EndAngle, BLWidth, GetCurType())
                MouseMoveFlag = False
                SetInitState()
            End If
        End If
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
    Public Overrides Sub Leave()
        GirderAttribute.Close()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If MouseMoveFlag = False Then Return

        ' The preview is recomputed from the cursor on every move, and nothing is stored.
        Dim Pt As PointDouble = CadObj.SrcToReal(p)
        Dim Radius As Double = Func.ComponentMath.CalRadius(Ps(0), Ps(1), Pt)
        Dim OriginPt As PointDouble = Func.ComponentMath.CalOriginPt(Ps(0), Ps(1), Radius, Pt)
        Dim StartAngle As Double = 0
        Dim EndAngle As Double = 0
        CalArcInfo(OriginPt, Radius, Pt, StartAngle, EndAngle)

        ' A point one radius left of the centre, converted to screen space, gives the radius in
        ' pixels. For example, a real radius of 5000 at a uniform scale of 0.01 becomes 50.
        Dim StartPt As New PointDouble
        StartPt.X = OriginPt.X - Radius
        StartPt.Y = OriginPt.Y
        OriginPt = CadObj.RealToSrc(OriginPt)
        StartPt = CadObj.RealToSrc(StartPt)
        Radius = Func.ComponentMath.CalcDistance(StartPt, OriginPt)
        Func.ComponentMath.DrawArc(OriginPt, Radius, StartAngle, EndAngle, CadObj, False)

    End Sub
    Private Sub CalArcInfo(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal pt As PointDouble, ByRef StartAngle As Double, ByRef EndAngle As Double)
        ' The angle between the chord and the centre tells which side the centre is on. Within 0.1
        ' of 180 the centre lies on the chord (a semicircle), so the cursor point decides the
        ' direction instead.
        Dim angle As Double = Func.ComponentMath.GetTowLinesAngle(Ps(0), Ps(1), OriginPt)
        If Math.Abs(angle - 180) < 0.1 Then
            Dim angle1 As Double = Func.ComponentMath.GetTowLinesAngle(Ps(0), Ps(1), pt)
            If angle1 > 180 Then
                StartAngle = Func.ComponentMath.GetLineAngle(Ps(1), OriginPt)
                EndAngle = Func.ComponentMath.GetLineAngle(Ps(0), OriginPt)
            Else
                StartAngle = Func.ComponentMath.GetLineAngle(Ps(0), OriginPt)
                EndAngle = Func.ComponentMath.GetLineAngle(Ps(1), OriginPt)
            End If
        ElseIf angle > 180 Then
            StartAngle = Func.ComponentMath.GetLineAngle(Ps(1), OriginPt)
            EndAngle = Func.ComponentMath.GetLineAngle(Ps(0), OriginPt)
        Else
            StartAngle = Func.ComponentMath.GetLineAngle(Ps(0), OriginPt)
            EndAngle = Func.ComponentMath.GetLineAngle(Ps(1), OriginPt)
        End If
        ' Keeps EndAngle above StartAngle so the sweep is positive: start 300 and end 30 become
        ' 300 and 390, a 90-degree arc.
        If EndAngle < StartAngle Then
            EndAngle += 360
        End If
    End Sub

    Private Sub SetInitState()
        CadObj.SetTool(ToolInfo.Manual, Nothing, True)
        CadObj.SetTipInfo(TipType.None, "", "")
        CadObj.SetStatusTip("请拾取点")
        CadObj.SetCursor(CursorType.Pick)
        ' Clearing the traced points makes the next click count as the first point again.
        CadObj.ResetTracePS()
        CadObj.Repaint(1)
    End Sub
End Class
