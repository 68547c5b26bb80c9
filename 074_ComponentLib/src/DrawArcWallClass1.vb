' Draws an arc wall through three clicked points. The points are kept in CadObj.TraceReal. The
' first two clicks only change the prompt, and the second also sets MouseMoveFlag for the preview.
' The third click passes all three points to ComponentMath.ThreeEnsureCircle for the centre,
' radius and angles before drawing inside CadObj.NewStep. The private geometry helpers work on a
' chord and a side point rather than on the trace.
Imports CadLib
Imports Func

''' <summary>
''' 弧形墙（指定三点)
''' </summary>
''' <remarks></remarks>
Public Class DrawArcWallClass1
    Inherits WallClass

    Private MouseMoveFlag As Boolean = False
    Private Ps(1) As PointDouble
    Public Sub New()
    End Sub

    Public Overrides Sub Init()
        If Not IsCurRow() Then
            MsgBox("请先增墙构件")
            KeyPress(0)
            Return
        End If
        InitLayer("墙,栏板(杆)")

        AssistanForm.Show()
        AssistanForm.Refresh()

        CNOArry = New Integer(3) {RealQCNO, RealQCNO1, RealQCNO2, RealQFCNO}
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(1)
        SetInitState()
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If CadObj.TraceReal.Length = 1 Then
            CadObj.SetTipInfo(TipType.Info, "请输入中间一点", "")
        ElseIf CadObj.TraceReal.Length = 2 Then
            CadObj.SetTipInfo(TipType.Info, "输入第三点", "")
            ' From here MouseMove tries to preview, but it draws only when the trace holds three
            ' points.
            MouseMoveFlag = True
        ElseIf CadObj.TraceReal.Length = 3 Then
            Dim Origin As New PointDouble, Radius As Double = 0.0#
            Dim StartAngle As Double = 0.0#, EndAngle As Double = 0.0#
            ' If no circle is found, this resets state and returns without drawing.
            If Not ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(0), CadObj.TraceReal(1), CadObj.TraceReal(2), Origin, Radius, StartAngle, EndAngle) Then
                MouseMoveFlag = False
                CadObj.Repaint(1)
                SetInitState()
                Return
            End If
            CadObj.NewStep()
            GetRadiusByMLR(Radius, GetCurType)
            DrawNewArcWall(Origin, Radius, StartAngle, EndAngle, GetCurType)
            MouseMoveFlag = False
            CadObj.Repaint(1)
            SetInitState()
        End If
    End Sub

    Public Overrides Sub Leave()
        AssistanForm.Close()
        ClearState()
        CadObj.Repaint(1)
    End Sub


    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If Not MouseMoveFlag Then Return
        Dim Origin As New PointDouble, Radius As Double = 0.0#
        Dim StartAngle As Double = 0.0#, EndAngle As Double = 0.0#
        ' Previews only when three traced points exist and they define a circle; otherwise the
        ' move is ignored.
        If CadObj.TraceReal.Length < 3 Then Return
        If Not ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(0), CadObj.TraceReal(1), CadObj.TraceReal(2), Origin, Radius, StartAngle, EndAngle) Then Return
        DrawSrc(Origin, Radius, StartAngle, EndAngle, Pens.White)
    End Sub

    Private Sub CalArcInfo(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal pt As PointDouble, _
            ByRef StartAngle As Double, ByRef EndAngle As Double)
        Dim dbAngle As Double = ComponentMath.GetTowLinesAngle(Ps(0), Ps(1), OriginPt)
        ' If the angle from GetTowLinesAngle exceeds 180, the two ends swap roles.
        If dbAngle > 180 Then
            StartAngle = ComponentMath.GetLineAngle(Ps(1), OriginPt)
            EndAngle = ComponentMath.GetLineAngle(Ps(0), OriginPt)
        Else
            StartAngle = ComponentMath.GetLineAngle(Ps(0), OriginPt)
            EndAngle = ComponentMath.GetLineAngle(Ps(1), OriginPt)
        End If

        ' A start of 350 and an end of 10 become 350 to 370, so the sweep is always counted
        ' upward.
        If EndAngle < StartAngle Then
            EndAngle += 360
        End If
    End Sub

    Private Sub SetInitState()
        ' Clears the tool, trace and cursor back to waiting for the first point.
        CadObj.SetTool(ToolInfo.Nothing, Nothing, True)
        CadObj.SetTipInfo(TipType.Info, "第一点", "")
        CadObj.SetCursor(CursorType.Cross)
        CadObj.ResetTracePS()
        ReDim Ps(1)
    End Sub

    ''' <summary>
    ''' Finds the centre of a circle of the given radius through pt1 and pt2, on the side chosen
    ''' from pt by EnsurEddyAngle. Returns Nothing for coincident points or for a chord longer than
    ''' the diameter.
    ''' </summary>
    Private Function CalOriginPt(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, _
           ByVal radius As Double, ByVal pt As PointDouble) As PointDouble
        Dim OriginPt As PointDouble

        If ComponentMath.IsSamePoint(pt1, pt2) Then Return Nothing

        Dim angle As Double = EnsurEddyAngle(pt1, pt2, pt)
        angle += 90.0#
        Dim pt21 As PointDouble
        ' Midpoint coordinates go through CInt, which rounds halves to even: (0,0) and (3,1) give
        ' (2,0).
        pt21 = New PointDouble(CInt((pt1.X + pt2.X) / 2), CInt((pt1.Y + pt2.Y) / 2))
        Dim db1 As Double = ComponentMath.CalcDistance(pt1, pt2)
        If db1 > radius * 2.0# Then Return Nothing
        ' The half-chord and the radius form a right triangle. A chord of 6 and a radius of 5 put
        ' the centre 4 from the midpoint, along the chord direction turned by 90 degrees.
        Dim db2 As Double = Math.Sqrt((radius * radius) - (db1 / 2 * (db1 / 2)))
        OriginPt = ComponentMath.GetExtendPt(pt21, angle, db2)

        Return OriginPt
    End Function

    ''' <summary>
    ''' Builds the perpendicular bisector of pt1–pt2 as the line through their midpoint and pt1
    ''' rotated 90 degrees about it. It takes the point NormalLineInterSect returns for pt on that
    ''' line and returns that point's distance to pt1.
    ''' </summary>
    Private Function CalRadius(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pt As PointDouble) As Double
        Dim dbRadius As Double = 0.0#
        Dim ptTemp As PointDouble = New PointDouble(CInt((pt1.X + pt2.X) / 2), CInt((pt1.Y + pt2.Y) / 2))
        Dim ptIns As PointDouble = pt1
        ComponentMath.RotatePoint(ptIns, 90.0#, ptTemp)
        Dim ptNorm As PointDouble = ComponentMath.NormalLineInterSect(pt, ptTemp, ptIns)
        dbRadius = ComponentMath.CalcDistance(ptNorm, pt1)
        Return dbRadius
    End Function

    ''' <summary>
    ''' Returns one of the two chord directions, chosen by comparing both with the direction from
    ''' lineOut to the chord midpoint. For example, with chord directions 0 and 180, a midpoint
    ''' direction of 270 exceeds both and gives 180, while 90 gives 0.
    ''' </summary>
    Private Function EnsurEddyAngle(ByVal linePt1 As PointDouble, ByVal linePt2 As PointDouble, _
        ByVal lineOut As PointDouble) As Double
        Dim dbAngle1 As Double = ComponentMath.GetLineAngle(linePt1, linePt2)
        Dim dbAngle2 As Double = ComponentMath.GetLineAngle(linePt2, linePt1)

        Dim PtMid As PointDouble = New PointDouble(CInt((linePt1.X + linePt2.X) / 2), CInt((linePt1.Y + linePt2.Y) / 2))

        Dim dbAngle As Double = ComponentMath.GetLineAngle(lineOut, PtMid)
        If ((dbAngle > dbAngle1) And (dbAngle > dbAngle2)) Then
            If (dbAngle1 > dbAngle2) Then
                Return dbAngle1
            Else
                Return dbAngle2
            End If
        Else
            If (dbAngle1 < dbAngle) Then
                Return dbAngle1
            Else
                Return dbAngle2
            End If
        End If

    End Function

End Class
