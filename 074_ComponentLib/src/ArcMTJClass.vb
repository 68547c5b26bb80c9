' A drawing tool that places an arc-shaped component from three clicked points. Init checks for a
' current row, sets the layer, shows both layers and arms the control's arc tool. LeftClick
' prompts according to the traced point count, and after two points it sets MouseMoveFlag so
' MouseMove can preview the circle fitted through the trace. On the third point the fitted arc is
' stored by ApendArcMTJ as a shape on RealMTJCNO and a label on RealMTJFCNO, then the trace is
' reset. Right-click and key presses fall back to ResetState.
Imports CadLib
Imports Func
Public Class ArcMTJClass
    Inherits BaseClass
    Private MouseMoveFlag As Boolean = False
    Private RealMTJCNO As Integer = GetRealCNO(LayMTJClass.MTCNO)
    Private RealMTJFCNO As Integer = GetRealCNO(LayMTJClass.MTFCNO)
    Public Sub New()
    End Sub
    Public Overrides Sub Init()
        ' With no current row, KeyPress(0) resets state and setup stops before any layer is
        ' touched.
        If Not IsCurRow() Then
            MsgBox("请先增加构件")
            KeyPress(0)
            Exit Sub
        End If
        InitLayer("满堂基")
        ' Both layer numbers go into CNOArry so that one call makes them visible together.
        ReDim CNOArry(1)
        CNOArry(0) = RealMTJCNO
        CNOArry(1) = RealMTJFCNO
        LayerVisibleClass.SetLayerVisible(  CadObj, CNOArry, True)
      
        SetInitState()
    End Sub
    '摄入条件值
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        MyBase.TextEnter(Value1, Value2)

    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
    Public Overrides Sub Leave()
        ClearState()
        CadObj.Repaint(CadLib.RefreshType.CurScreen)
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' The prompt depends on how many points the control's trace currently holds.
        If CadObj.TraceReal.Length = 1 Then
            CadObj.SetTipInfo(CadLib.TipType.PromptStr, "请输入中间一点", "")
        ElseIf CadObj.TraceReal.Length = 2 Then
            CadObj.SetTipInfo(CadLib.TipType.PromptStr, "输入第三点", "")
            MouseMoveFlag = True
        ElseIf CadObj.TraceReal.Length = 3 Then
            Dim Origin As New CadLib.PointDouble
            Dim Radius As Double = 0
            Dim endAng As Double = 0
            Dim startAng As Double = 0
            ' If the fit fails, nothing is added and the trace is left as it is. The fit returns
            ' endAng before startAng, and ApendArcMTJ takes them the other way round.
            If ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(0), CadObj.TraceReal(1), CadObj.TraceReal(2), Origin, Radius, endAng, startAng) Then
                CadObj.NewStep()
                ApendArcMTJ(Origin, Radius, startAng, endAng, GetCurType())
                MouseMoveFlag = False
                CadObj.Repaint(CadLib.RefreshType.CurScreen)
                SetInitState()
            End If
        End If
    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If Not MouseMoveFlag Then Exit Sub
        Dim Origin As New CadLib.PointDouble
        Dim Radius As Double = 0
        Dim endAng As Double = 0
        Dim startAng As Double = 0

        If CadObj.TraceReal.Length < 3 Then Exit Sub
        If ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(0), CadObj.TraceReal(1), CadObj.TraceReal(2), Origin, Radius, endAng, startAng) Then

            ' The radius is converted to screen units by mapping a point on the circle. For
            ' example, origin (10,0) and radius 5 give lastp (5,0), and the screen distance
            ' between the two mapped points is the preview radius.
            Dim lastp As New CadLib.PointDouble
            lastp.X = Origin.X - Radius
            lastp.Y = Origin.Y
            Origin = CadObj.RealToSrc(Origin)
            lastp = CadObj.RealToSrc(lastp)
            Radius = ComponentMath.CalcDistance(lastp, Origin)
            ComponentMath.DrawArc(Origin, Radius, endAng, startAng, CadObj, False)

        End If
    End Sub
    Private Sub SetInitState()
        CadObj.SetTool(CadLib.ToolInfo.Arc, Nothing, True)
        CadObj.SetTipInfo(CadLib.TipType.Null, "", "")
        CadObj.SetCursor(CadLib.CursorType.NormalCursor)
        ' Clearing the trace restarts the click count for the next arc.
        CadObj.ResetTracePS()
        CadObj.Repaint(CadLib.RefreshType.CurScreen)
    End Sub
    Private Sub ApendArcMTJ(ByVal Origin As CadLib.PointDouble, ByVal Radius As Double, ByVal startAng As Double, ByVal endAng As Double, ByVal type As Integer)
        Dim ps(1) As CadLib.PointDouble
        ComponentMath.GetArcTowPs(Origin, Radius, startAng, endAng, ps)
        Dim Plb() As CadLib.PolyLineBlock
        Dim Alb() As CadLib.ArcBlock
        ReDim Plb(0)
        ReDim Alb(0)
        Plb(0) = CType(LayerObjectClass.ConstructGraphy(ps(0), ps(1)), CadLib.PolyLineBlock)
        Alb(0) = CType(LayerObjectClass.ConstructGraphy(Origin, Radius, startAng, endAng), CadLib.ArcBlock)

        ' The new layer-parameter index is kept in the record's status field.
        Dim LP As Integer = LayParamClass.ApendLayParam()

        Dim UnionRec As New CadLib.GraphyRec
        UnionRec.fid = ProjFid.NextVal
        UnionRec.type = type
        UnionRec.status = LP
        UnionRec.caption = DBOperationClass.GetNameByType(UnionRec.type)
        Dim PenCode As Integer = DBOperationClass.GetLayPenCode(UnionRec.type)     ' 找到改类型的画笔
        AddUnion(RealMTJCNO, UnionRec, CadObj, Plb, Alb, PenCode, 0)

        ' The label position is derived from the arc's two end points.
        Dim Fp As CadLib.PointDouble = GetLabLoction(ps)

        ' The label reuses the same record and pen, with Fp as both of its points.
        AddFont(RealMTJFCNO, UnionRec, CadObj, Fp, Fp, PenCode)

    End Sub
End Class
