' Draws an arc wall from two chord end points and a radius. The first two left clicks store Ps(0)
' and Ps(1) from CadObj.TraceReal and set MouseMoveFlag, after which MouseMove previews the arc
' through the cursor. A third click takes the radius from that point, or TextEnter takes it as a
' typed number. Both routes find the centre with ComponentMath.CalOriginPt and get the angles from
' CalArcInfo. They then draw the wall inside CadObj.NewStep and call SetInitState to begin again.
Imports CadLib
Imports Func

''' <summary>
''' 弧形墙
''' </summary>
''' <remarks></remarks>
Public Class DrawArcWallClass
    Inherits WallClass

    ''' <summary>
    ''' False while chord points are being collected. True once both are known, which switches
    ''' LeftClick to finishing the arc and enables the preview.
    ''' </summary>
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

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If Not IsNumeric(Value1) Then Return
        If CadObj.TraceReal.Length < 2 Then Return
        ' With exactly two traced points, the second point is taken here, so a typed value arms
        ' the preview without drawing yet.
        If CadObj.TraceReal.Length < 3 Then
            MouseMoveFlag = True
            Ps(1) = CadObj.TraceReal(1)
            Return
        End If

        Dim dblRadius As Double = CDbl(Value1)
        Dim OriginPt As PointDouble = ComponentMath.CalOriginPt(Ps(0), Ps(1), dblRadius, CadObj.TraceReal(2))
        ' When no centre is found, nothing is drawn and the traced points are kept.
        If ComponentMath.IsPtDblNothing(OriginPt) Then Return
        Dim StartAngle As Double = 0.0#, EndAngle As Double = 0.0#
        CalArcInfo(OriginPt, dblRadius, CadObj.TraceReal(0), StartAngle, EndAngle)
        CadObj.NewStep()
        DrawNewArcWall(OriginPt, dblRadius, StartAngle, EndAngle, GetCurType)

        MouseMoveFlag = False
        CadObj.Repaint(1)
        SetInitState()
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Not MouseMoveFlag Then
            If CadObj.TraceReal.Length = 1 Then
                Ps(0) = CadObj.TraceReal(0)
                CadObj.SetTipInfo(TipType.Info, "请输入第二点", "")
                CadObj.SetTipInfo(TipType.Assist, "", "")
            ElseIf CadObj.TraceReal.Length = 2 Then
                Ps(1) = CadObj.TraceReal(1)
                CadObj.SetTipInfo(TipType.Triger, "输入半径", "")
                MouseMoveFlag = True
            End If
        ElseIf CadObj.TraceReal.Length = 3 Then
            Dim dblRadius As Double = ComponentMath.CalRadius(Ps(0), Ps(1), CadObj.TraceReal(2))
            Dim OriginPt As PointDouble = ComponentMath.CalOriginPt(Ps(0), Ps(1), dblRadius, CadObj.TraceReal(2))
            Dim StartAngle As Double = 0.0#, EndAngle As Double = 0.0#
            CalArcInfo(OriginPt, dblRadius, CadObj.TraceReal(0), StartAngle, EndAngle)
            CadObj.NewStep()
            GetRadiusByMLR(dblRadius, GetCurType)
            DrawNewArcWall(OriginPt, dblRadius, StartAngle, EndAngle, GetCurType)

            MouseMoveFlag = False
            CadObj.Repaint(1)
            SetInitState()
        End If
    End Sub

    Public Overrides Sub Leave()
        ' Closes the helper form opened in Init before clearing state.
        AssistanForm.Close()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If Not MouseMoveFlag Then Return

        Dim OriginPt As PointDouble, Radius As Double
        Dim StartAngle As Double = 0.0#, EndAngle As Double = 0.0#

        ' Each move recomputes the radius and centre from the cursor position in real coordinates
        ' and draws the candidate arc with a white pen.
        Dim pt As PointDouble = CadObj.SrcToReal(p)
        Radius = ComponentMath.CalRadius(Ps(0), Ps(1), pt)
        OriginPt = ComponentMath.CalOriginPt(Ps(0), Ps(1), Radius, pt)
        CalArcInfo(OriginPt, Radius, pt, StartAngle, EndAngle)
        DrawSrc(OriginPt, Radius, StartAngle, EndAngle, Pens.White)

    End Sub

    Private Sub CalArcInfo(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal pt As PointDouble, _
            ByRef StartAngle As Double, ByRef EndAngle As Double)
        Dim dbAngle As Double = ComponentMath.GetTowLinesAngle(Ps(0), Ps(1), OriginPt)
        ' Above 180 the end points swap roles, so the arc is measured from Ps(1) to Ps(0).
        If dbAngle > 180 Then
            StartAngle = ComponentMath.GetLineAngle(Ps(1), OriginPt)
            EndAngle = ComponentMath.GetLineAngle(Ps(0), OriginPt)
        Else
            StartAngle = ComponentMath.GetLineAngle(Ps(0), OriginPt)
            EndAngle = ComponentMath.GetLineAngle(Ps(1), OriginPt)
        End If

        ' Keeps the sweep positive: a start of 350 and an end of 10 become 350 to 370, a 20-degree
        ' arc.
        If EndAngle < StartAngle Then
            EndAngle += 360
        End If
    End Sub

    Private Sub SetInitState()
        CadObj.SetTool(ToolInfo.Nothing, Nothing, True)
        CadObj.SetTipInfo(TipType.Info, "第一点", "")
        CadObj.SetCursor(CursorType.Cross)
        CadObj.ResetTracePS()
        ' ReDim discards both stored points, so the next first click starts a fresh chord.
        ReDim Ps(1)
    End Sub

End Class
