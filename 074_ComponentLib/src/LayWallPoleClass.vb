' Places wall poles interactively: a preview outline follows the cursor, and a left click stores
' the pole. The shape depends on the direction code in column 4 of the current component row. It
' is a custom-area union block, a polygon from GetPolePs, or, for code 93, a circle whose diameter
' is the first map-info value. Enter presses are counted per component type in colEnterCount, and
' GetPoleEnterPt turns that count into either the traced point or a point on the outline.
' MouseMove and LeftClick both take their point from GetPoleEnterPt, and they rely on Init having
' shown the angle form that the shape methods read.
Option Strict Off
Option Explicit On

Imports CadLib
Imports Func

Public Class LayWallPoleClass
    Inherits QFGGirderClass '层圈-柱，结构圈-过梁

    ''' <summary>
    ''' Pen for the preview outline; Init replaces it with the colour chosen in the property combo
    ''' box.
    ''' </summary>
    Private srcPen As System.Drawing.Pen = Pens.White
    ''' <summary>
    ''' Enter-press counts keyed by component type string; after any increment it holds only that
    ''' type's entry.
    ''' </summary>
    Private colEnterCount As Collection = New  Collection()

    Public Overrides Sub Init() '用户选择的功能
        ' With no current component row, KeyPress(0) passes a non-Enter key, so the mode falls
        ' through to ResetState.
        If Not IsCurRow() Then
            MsgBox("请先增构件")
            KeyPress(0)
            Exit Sub
        End If

        InitLayer("圈,反,过梁")

        ReDim CNOArry(2)
        CNOArry(0) = RealQFGLCNO
        CNOArry(1) = RealQFGLCNO1
        CNOArry(2) = RealQFGLFCNO
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        srcPen = GetSrcPenColor(g_ProperParam.ComboClass.Text)
        CadObj.Repaint(1)
        SetAngle.Show()

        SetInitState()
    End Sub

    ''' <summary>
    ''' A right click is treated like a non-Enter key and resets the mode.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        If key = Keys.Enter Then
            Dim pt As PointDouble
            pt = CadObj.TraceReal(0)

            Dim curType As String = GetCurType()
            ' The first Enter for a type stores 0, the second 1, the third 2. The whole collection
            ' is cleared before the new value is re-added, because Collection.Add throws on a key
            ' that already exists.
            If colEnterCount.Contains(curType) Then
                Dim enterCount As Integer = colEnterCount(curType)
                enterCount += 1
                colEnterCount.Clear()
                colEnterCount.Add(enterCount, curType)
            Else
                colEnterCount.Add(0, curType)
            End If


            CadObj.Repaint(1)
            ' Re-runs the preview so the outline jumps to the newly selected point without waiting
            ' for the mouse to move.
            MouseMove(Nothing)
        Else
            ResetState()
        End If
    End Sub

    ''' <summary>
    ''' Returns the traced point, or the point the Enter count selects on the current outline. The
    ''' count grows without bound and is reduced by Mod on each call, so repeated Enter presses
    ''' cycle through the outline's points and back to the traced point.
    ''' </summary>
    Private Function GetPoleEnterPt() As PointDouble

        Dim pt As PointDouble = CadObj.TraceReal(0)
        Dim curType As String = GetCurType()
        If colEnterCount.Contains(curType) Then
            Dim enterCount As Integer = colEnterCount(curType)
            If enterCount = 0 Then
                Return pt
            End If

            Dim angle As Double = 0
            If IsNumeric(SetAngle.txtSetAngle.Text) Then
                angle = SetAngle.txtSetAngle.Text
            End If

            Dim dir As Integer = g_ProperParam.gridComponent.CurrentRow.Cells(4).Value
            If ZDYAreaClass.IsZDYArea(dir) Then
                Dim obj As CadLib.UnionBlock = Nothing

                ZDYAreaClass.GetZDYgraphy(pt, DBOperationClass.GetPubId(GetCurType()), dir, angle, obj, -1)

                ' The cycle has one slot per sub-block plus the traced point: with 3 sub-blocks,
                ' counts 1 to 3 pick sub-blocks 1 to 3 and count 4 wraps to 0.
                enterCount = enterCount Mod (obj.data.Count + 1)
                If enterCount = 0 Then
                    Return pt
                End If
                Dim ptb1 As New PointDouble()
                Dim ptb2 As New PointDouble()
                ' The start point of the selected sub-block becomes the target; indexes here run
                ' from 1 to Count.
                CType(obj.data.Item(enterCount), CadLib.GraphicsBlock).GetBegEndPoint(ptb1, ptb2)
                Dim ptn As PointDouble = ptb1
                Dim lineAngle As Double = ComponentMath.GetLineAngle(pt, ptn)
                Dim dist As Double = ComponentMath.CalcDistance(pt, ptn)
                ptn = ComponentMath.GetExtendPt(pt, lineAngle, dist)
                Return ptn
            Else
                Dim pts As PointDouble() = Nothing
                If dir <> 93 Then
                    GraphySizeClass.GetPolePs(pt, angle, pts, DBOperationClass.GetPubId(GetCurType()), dir, -1)
                    ' The outline is closed: its last point repeats pts(0). The cycle length is
                    ' pts.Length and 0 maps to the picked point, so a rectangle's 5 points give
                    ' counts 1 to 4, pts(1) to pts(4), the last being pts(0).
                    enterCount = enterCount Mod pts.Length
                    If enterCount = 0 Then
                        Return pt
                    End If
                    Dim ptn As PointDouble = pts(enterCount)
                    Dim lineAngle As Double = ComponentMath.GetLineAngle(pt, ptn)
                    Dim dist As Double = ComponentMath.CalcDistance(pt, ptn)
                    ptn = ComponentMath.GetExtendPt(pt, lineAngle, dist)
                    Return ptn
                Else
                    ' Code 93 is the circular pole, which has no vertices to cycle through, so
                    ' Enter presses leave the point unchanged.
                    Return pt
                End If
            End If

        Else
            ' The first call for a new type registers it at 0, so the traced point is used.
            colEnterCount.Add(0, curType)
            Return pt
        End If
    End Function

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean) '层圈反，左键单击
        Dim pt As PointDouble

        pt = GetPoleEnterPt()

        DrawWallPole(pt)
        ' The Enter count is not reset, so the next pick snaps to the same outline point again.
        SetInitState()
        CadObj.Repaint(1)
    End Sub


    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point) '层圈，鼠标移动
        Dim pt As PointDouble
        Dim ps As GraphicsBlock = Nothing

        pt = GetPoleEnterPt()

        ' SetPs fails only when a circular pole has no map info, and then nothing is previewed.
        If Not SetPs(pt, ps) Then
            Exit Sub
        End If
        DrawSrc(ps)
    End Sub

    ''' <summary>
    ''' Builds the preview outline at Pt for the current type and angle. A non-numeric angle text
    ''' gives 0. The result is False only if the map info lookup returns Nothing.
    ''' </summary>
    Private Function SetPs(ByVal Pt As PointDouble, ByRef reObj As GraphicsBlock) As Boolean
        Dim angle As Double
        angle = 0
        If IsNumeric(SetAngle.txtSetAngle.Text) Then
            angle = SetAngle.txtSetAngle.Text
        End If

        Dim Pts As PointDouble() = Nothing
        Dim mapInfo As Integer() = Nothing
        Dim ThisMbr As New MBRVar
        Dim dir As Integer = g_ProperParam.gridComponent.CurrentRow.Cells(4).Value
        If ZDYAreaClass.IsZDYArea(dir) Then
            Dim obj As CadLib.UnionBlock = Nothing

            ZDYAreaClass.GetZDYgraphy(Pt, DBOperationClass.GetPubId(GetCurType()), dir, angle, obj, -1)

            reObj = obj
        Else
            If dir <> 93 Then
                GraphySizeClass.GetPolePs(Pt, angle, Pts, DBOperationClass.GetPubId(GetCurType()), dir, -1)
                reObj = LayerObjectClass.ConstructGraphy(Pts)
            Else
                DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(GetCurType()), mapInfo)
                If mapInfo Is Nothing Then
                    Return False
                End If
                ' Radius is half of mapInfo(0), swept over the full 0 to 360 degrees.
                reObj = LayerObjectClass.ConstructGraphy(Pt, mapInfo(0) / 2, 0, 360)
            End If

        End If
        Return True
    End Function

    Private Sub DrawWallPole(ByVal pt As PointDouble)
        Dim angle As Double
        angle = 0
        If IsNumeric(SetAngle.txtSetAngle.Text) Then
            angle = SetAngle.txtSetAngle.Text
        End If

        Dim Pts As PointDouble() = Nothing
        Dim mapInfo As Integer() = Nothing
        Dim ThisMbr As New MBRVar
        Dim dir As Integer = g_ProperParam.gridComponent.CurrentRow.Cells(4).Value
        If ZDYAreaClass.IsZDYArea(dir) Then
            Dim obj As CadLib.UnionBlock = Nothing

            ZDYAreaClass.GetZDYgraphy(pt, DBOperationClass.GetPubId(GetCurType()), dir, angle, obj, -1)

            CadObj.NewStep()
            ' The custom-area branch appends its union block without the IsPoleOver test used by
            ' the other two branches.
            ApendWallPole(pt, angle, CType(obj, CadLib.GraphicsBlock), GetCurType(), -1)
        Else
            If dir <> 93 Then
                GraphySizeClass.GetPolePs(pt, angle, Pts, DBOperationClass.GetPubId(GetCurType()), dir, -1)
                Call LayerObjectClass.GetMbrValue(Pts, ThisMbr)
                ' The outline's bounding rectangle is tested against existing poles; on overlap
                ' the user is warned and NewStep is never called.
                If IsPoleOver(ThisMbr) Then
                    MsgBox("柱重合！")
                    Exit Sub
                End If
                CadObj.NewStep()
                ApendWallPole(pt, angle, Pts, GetCurType(), -1)
            Else
                DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(GetCurType()), mapInfo)
                If mapInfo Is Nothing Then
                    Exit Sub
                End If
                LayerObjectClass.GetMbrValue(pt, mapInfo(0) / 2, 0, 360, ThisMbr)
                If IsPoleOver(ThisMbr) Then
                    MsgBox("柱重合！")
                    Exit Sub
                End If
                CadObj.NewStep()
                ' The circular pole is stored with its radius rather than a point list.
                ApendArcWallPole(pt, mapInfo(0) / 2, GetCurType(), -1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes the angle form first, because every shape method reads its text box while the mode is
    ''' active.
    ''' </summary>
    Public Overrides Sub Leave() '离开本功能模式
        SetAngle.Close()
        DeleteTempDrawing() '删除所有的临时数据及图形
        ClearState()
        CadObj.Repaint(1)
    End Sub

    Private Sub SetInitState()
        CadObj.ResetTracePS()
        CadObj.SetTool(4, Nothing, True)
        CadObj.SetTipInfo(1, "请拾取点", "")
        CadObj.SetStatusTip("请拾取点")
        CadObj.SetCursor(CursorType.CURSOR_DRAFT_SMART)
    End Sub


    ''' <summary>
    ''' True when any graphic on layer RealQFGLCNO inside the rectangle uses the pen code of the
    ''' "墙构造柱" layer or that code plus one.
    ''' </summary>
    Private Function IsPoleOver(ByVal mbr As MBRVar) As Boolean
        Dim Bol As Integer
        Dim enty() As GraphicsBlock = Nothing

        LayerObjectClass.GetGraphyByMBR(CadObj, mbr, RealQFGLCNO, enty)
        Bol = DBOperationClass.GetLayPenCode("墙构造柱")
        If Not enty Is Nothing Then
            For i As Integer = 0 To enty.Length - 1
                ' Graphics with any other pen code on the same layer do not count as an overlap.
                If (enty(i).PenCode = Bol) Or (enty(i).PenCode = Bol + 1) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function
End Class
