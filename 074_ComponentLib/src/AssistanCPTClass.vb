' Draws auxiliary lines and circles on their own layer as an interactive tool. Init creates a
' DrawLineModleClass helper, and every click, key, text and mouse event is passed to it. When the
' helper hands back finished geometry, on a right click or a two-point diameter circle,
' ApendAssistan stores it under new fids on the RealACNO layer. After each commit the helper is
' reset and SetInitState restores the tool, cursor, prompt and layer visibility, so Init must run
' before any event handler.
Imports CadLib
Imports Func
Imports Func.ComponentMath
Imports Func.LayerObjectClass
Imports Func.LayerVisibleClass
Public Class AssistanCPTClass
    Inherits BaseComponet

    Private DrawLineObj As DrawLineModleClass
    Public Shared ACNO As Integer = 97
    Private RealACNO As Integer

    Public Sub New()
        ' Resolved once per instance from the shared ACNO; every stored object goes to this
        ' resolved layer number.
        RealACNO = GetRealCNO(ACNO)
    End Sub

    Public Overrides Sub Init()
        Me.InitLayer("辅助线")
        Me.DrawLineObj = New DrawLineModleClass()
        Me.DrawLineObj.subInit(Me.CadObj)
        SetInitState()
    End Sub


    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        Me.DrawLineObj.subTextEnter(Value1, Value2)
    End Sub


    ''' <summary>
    ''' 按鼠标右键完成
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="ret"></param>
    ''' <remarks></remarks>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' A False result from the helper means there is nothing to commit, so its input is
        ' discarded and the Escape key code 27 is replayed to leave the command.
        If Me.DrawLineObj.subRightClick(X, Y, ret) = False Then
            Me.DrawLineObj.InitParam()
            KeyPress(27)
            Exit Sub
        End If
        Dim lineObjs() As PolyLineBlock = Nothing
        Dim arcObjs() As ArcBlock = Nothing

        Me.DrawLineObj.subLineArcObjs(lineObjs, arcObjs)
        ' The command is cancelled only when the helper returned neither polylines nor arcs; one
        ' kind alone is still stored.
        If lineObjs Is Nothing And arcObjs Is Nothing Then
            KeyPress(27)
            Exit Sub
        End If
        ApendAssistan(lineObjs, arcObjs)
        Me.DrawLineObj.InitParam()
        SetInitState()
        Me.CadObj.Repaint(1)
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Me.DrawLineObj.subLeftClick(X, Y, ret)
        If Me.DrawLineObj.IsDrawCirl() Then
            ' Diameter mode needs two traced points; with fewer, the click is only recorded and
            ' the circle waits for the next one.
            If Me.CadObj.TraceReal.Length < 2 Then Exit Sub
            Dim pt1 As PointDouble = Me.CadObj.TraceReal(0)
            Dim pt2 As PointDouble = Me.CadObj.TraceReal(1)
            ' The two points are the ends of the diameter: (0,0) and (4,0) give centre (2,0) and
            ' radius 2, drawn as a full 0 to 360 degree arc.
            Dim centpt As New PointDouble((pt1.X + pt2.X) / 2, (pt1.Y + pt2.Y) / 2)
            Dim radiu As Double = CalcDistance(pt1, pt2) / 2
            Dim arc As ArcBlock = DirectCast(ConstructGraphy(centpt, radiu, 0, 360), ArcBlock)
            Dim arcary(0) As ArcBlock
            arcary(0) = arc
            ApendAssistan(Nothing, arcary)
            Me.DrawLineObj.InitParam()
            SetInitState()
            Me.CadObj.Repaint(1)
        End If
    End Sub


    Public Overrides Sub KeyPress(ByVal key As Integer)
        If Me.DrawLineObj Is Nothing Then
            ResetState()
            Exit Sub
        End If
        If Me.DrawLineObj.subKeyPress(key) = False Then
            ResetState()
        End If
    End Sub


    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        Me.DrawLineObj.subMouseMove(p)
    End Sub


    Public Overrides Sub Leave()
        Me.DeleteTempDrawing()
        Me.ClearState()

        Me.SetCurFloorLayerVisible()
        Me.CadObj.Repaint(1)
    End Sub


    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Me.CadObj.DeleteObject(fno, fid)
        ' The same fid is also removed from the layer numbered one below fno.
        Me.CadObj.DeleteObject(fno - 1, fid)
    End Function

#Region " "

    Private Sub SetInitState()
        CadObj.SetTool(ToolInfo.ToolDelete, Nothing, True)
        CadObj.SetTipInfo(CadLib.TipType.TipPoint, "", "")
        CadObj.SetCursor(CadLib.CursorType.DrawCursor)
        CadObj.ResetTracePS()
        CadObj.SetStatusTip("按'c'或'C'直径画圆")
        ' The visibility list holds only the auxiliary layer, so that layer is shown again after
        ' every reset.
        ReDim CNOArry(0)
        CNOArry(0) = Me.RealACNO
        SetLayerVisible(CadObj, CNOArry, True)
    End Sub

    Private Sub ApendAssistan(ByVal lineObjs() As CadLib.PolyLineBlock, ByVal ArcObjs() As CadLib.ArcBlock)
        If lineObjs Is Nothing And ArcObjs Is Nothing Then Exit Sub

        Dim rec As New CadLib.GraphyRec
        ' One record is reused for every object; only its fid changes, and each line and arc takes
        ' its own value from ProjFid.NextVal.
        rec.type = 0

        Dim j As Integer

        Dim startang As Double, endang As Double
        Dim i As Integer
        Dim origpt As PointDouble
        Dim radiu As Double
        If Not lineObjs Is Nothing Then
            For j = 0 To lineObjs.Length - 1
                rec.fid = ProjFid.NextVal()
                Call Me.AddLines(RealACNO, rec, CadObj, lineObjs(j).ps)
            Next
        End If

        If Not ArcObjs Is Nothing Then
            For i = 0 To ArcObjs.Length - 1
                rec.fid = ProjFid.NextVal()
                origpt = GetOriginPtByMbr(ArcObjs(i).DblMbr)
                radiu = GetRadiusByMbr(ArcObjs(i).DblMbr)
                ' Angles are mirrored as 360 minus the stored value and swapped: an arc from 30 to
                ' 90 degrees is passed to AddArc as 270 and then 330.
                endang = 360 - ArcObjs(i).EndAng
                startang = 360 - ArcObjs(i).StartAng
                Call Me.AddArc(RealACNO, rec, CadObj, origpt, radiu, endang, startang, 0)
            Next
        End If
    End Sub
#End Region


End Class
