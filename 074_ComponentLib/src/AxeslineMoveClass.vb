' Moves an axis by adding an offset copy and then deleting the original. A left click captures the
' reference geometry and axis type from the first selected object. A numeric text entry then
' supplies the offset. For each selected fid, a line, direction line or arc copy is added with the
' original axis number. The selected objects are then deleted in the same step, and the picks are
' cleared.
Option Strict Off
Option Explicit On
Public Class AxesLineMoveClass
    Inherits AxesClass
    Dim Length As Integer = 0
    Dim SelectLine() As CadLib.PointDouble = Nothing
    Dim SelectArc As ArcShape = Nothing
    Dim SelectOriLine() As CadLib.PointDouble = Nothing
    Dim SelectFids() As Integer
    Dim SelectLayId As Integer = 0
    Dim axesinfo As AXES = Nothing
    Dim AxesNum As String = Nothing
    Dim Axestype As Integer = Nothing

    Public Sub New()

    End Sub

    Public Overrides Sub Init()
        CadObj.SetTipInfo(CadLib.TipType.Tip1, "请单选要偏移的轴线", "")
        CNOArry = Nothing
        ReDim CNOArry(0)
        ' Picking is limited to the one real layer derived from the current paper and FNO.
        CNOArry(0) = GetRealCNO(CadObj.CurPaper, FNO)
        CadObj.SetTool(CadLib.ToolInfo.entrytool, CNOArry, True)
        CadObj.SetCursor(CadLib.CursorType.selectobj)

    End Sub

    Public Overrides Sub TextEnter(Value1 As String, Value2 As String)
        ' Text typed before a pick, or a non-numeric value, is ignored.
        If SelectFids Is Nothing OrElse Not IsNumeric(Value1) Then Exit Sub
        Length = CInt(Value1)
        ' The number read from the first selected fid is reused for every copy, so the moved axis
        ' keeps its label.
        AxesNum = GetAxesNum(RealFNO, SelectFids(0))
        CadObj.NewStep()
        ' The geometry captured from the first pick is reused for every selected fid; only the fid
        ' passed changes per iteration.
        If SelectLine IsNot Nothing Then
            For i As Integer = 0 To SelectFids.Length - 1
                AddAxesLine(SelectLine(0), SelectLine(1), SelectFids(i), Length, Axestype, AxesNum)
            Next

        ElseIf SelectOriLine IsNot Nothing Then
            For i As Integer = 0 To SelectFids.Length - 1
                AddOriLine(SelectOriLine(0), SelectOriLine(1), Length, SelectFids(i), Axestype, AxesNum)
            Next
        Else
            For i As Integer = 0 To SelectFids.Length - 1
                AddAxesArc(SelectArc.OriginPt, SelectArc.Radius, SelectArc.StartAngle, SelectArc.EndAngle, Length, SelectFids(i), Axestype, AxesNum)
            Next
        End If
        ' Deletion comes after every addition, inside the step opened above, so one undo restores
        ' the original.
        For i As Integer = 0 To SelectFids.Length - 1
            DeleteAxesLine(CadObj.SelectFid(i), Axestype)
        Next

        CadObj.SetTipInfo(CadLib.TipType.Tip1, "请选择参考轴线", "")
        ' Clearing the picks means the next offset needs a fresh left click.
        SelectLine = Nothing
        SelectArc = Nothing
        SelectOriLine = Nothing
        SelectFids = Nothing
        CadObj.ClearSelected(True)
        CadObj.ResetTracePS()
        CadObj.Repaint(CadLib.RepaintType.MemBmp)
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        KeyPress(0)

    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If CNOArry Is Nothing Then Exit Sub
        CadObj.GetSelectedObj()
        If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length <= 0 Then Exit Sub
        SelectFids = CadObj.SelectFid
        SelectLayId = CadObj.CurPaper

        Axestype = GetAxesTypeByfid(RealFNO, SelectFids(0))
        GetAxesInfoById(Axestype, axesinfo)
        Dim a As CadLib.GraphicsBlock = CadObj.GetObjValue(RealFNO, SelectFids(0))
        ' Stops when the first selected object can't be read.
        If a Is Nothing Then Exit Sub

        If TypeOf a Is CadLib.PolyLineBlock Then
            Dim pl As New CadLib.PolyLineBlock
            CadObj.GetObjValue(pl, RealFNO, SelectFids(0))
            ' Any type other than 1 is handled as a direction line, and its offset is asked for as
            ' an angle.
            If axesinfo.axestype = 1 Then '常规轴线
                ReDim SelectLine(1)
                SelectLine = pl.ps
                CadObj.SetTipInfo(CadLib.TipType.Tip2, "请输入要偏移的距离", "")
            Else
                ReDim SelectOriLine(1)
                SelectOriLine = pl.ps
                CadObj.SetTipInfo(CadLib.TipType.Tip2, "请输入要偏移的角度", "")
            End If
        Else
            Dim arc As New CadLib.ArcBlock
            CadObj.GetObjValue(arc, RealFNO, SelectFids(0))
            SelectArc.OriginPt = Func.ComponentMath.GetOriginPtByMbr(arc.DblMbr)
            SelectArc.Radius = Func.ComponentMath.GetRadiusByMbr(arc.DblMbr)
            ' Same conversion as in the add tool: block angles 30 to 90 become 270 to 330.
            SelectArc.StartAngle = 360 - arc.EndAng
            SelectArc.EndAngle = 360 - arc.StartAng
            CadObj.SetTipInfo(CadLib.TipType.Tip2, "请输入要偏移的距离", "")
        End If
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(CadLib.RepaintType.MemBmp)
    End Sub

    ''' <summary>
    ''' No preview is drawn while moving.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)

    End Sub
End Class
