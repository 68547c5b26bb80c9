' Places a new column of the type chosen in the component grid at a picked point, with a live
' preview. MouseMove and LeftClick both get the insertion point from GetPoleEnterPt, which returns
' either the cursor or, after Enter presses, a point of the shape itself. SetPs builds the preview
' shape. DrawPole builds the same shape, rejects it if it overlaps an existing column, and adds it
' otherwise. The angle is read from the SetAngle window on every call; Init opens that window and
' Leave closes it.
Imports System.Drawing
Imports Func
Imports CadLib

Public Class DrawZClass
    Inherits PoleClass
    '默认画笔
    Dim srcPen As Pen = Pens.White
    ''' <summary>
    ''' Enter-press counters keyed by the current type name; the count picks which shape point
    ''' becomes the insertion point.
    ''' </summary>
    Dim colEnterCount As New Collection

    Public Overrides Sub Init()
        ' Without a current component row there is no type to draw, so the tool resets at once.
        If IsCurRow() = False Then
            MsgBox("请先增构件")
            KeyPress(0)
            Exit Sub
        End If
        MyBase.InitLayer("柱")
        ReDim CNOArry(1)
        CNOArry(0) = RealZCNO
        CNOArry(1) = RealZFCNO
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)

        srcPen = GetSrcPenColor(g_ProperParam.ComboClass.Text)
        CadObj.Repaint(1)
        SetAngle.Show()
        SetInitState()
    End Sub
    '右键取消对象
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)

        ' Enter increments the counter for the current type. Collection items are read-only, so
        ' the collection is cleared and the new count re-added, which also drops the counters of
        ' other types. A blank Point is passed to MouseMove only to redraw the preview at the new
        ' insertion point.
        If key = VK_RETURN Then
            '回车，切换插入点
            Dim pt As PointDouble = CadObj.TraceReal(0)
            Dim name As String = GetCurType()

            If colEnterCount.Contains(name) Then
                Dim c As Integer = colEnterCount.Item(name)
                c += 1
                colEnterCount.Clear()
                colEnterCount.Add(c, name)
            Else
                colEnterCount.Add(0, name)
            End If
            CadObj.Repaint(1)
            '生成预览点并画预览图形
            Dim p As New Point
            MouseMove(p)

        Else
            '其他按键，取消该操作
            Call ResetState()
        End If
    End Sub


    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' Inserts at the same point the preview used, then returns to point input.
        Dim curPt As PointDouble = GetPoleEnterPt()
        DrawPole(curPt)
        SetInitState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Count 0 means the cursor point. For custom areas the count is taken mod (block count + 1),
    ''' and a nonzero c picks the start point of block c. Circle types 2, 72 and 80 always use the
    ''' cursor. Other types take c mod the outline point count: with 4 points, counts 1 to 5 pick
    ''' points 1, 2, 3, then the cursor, then point 1, so point 0 is never chosen. The chosen point
    ''' is rebuilt from its angle and distance to the cursor.
    ''' </summary>
    Private Function GetPoleEnterPt() As PointDouble
        Dim curPt As PointDouble = CadObj.TraceReal(0)
        Dim name As String = GetCurType()
        If colEnterCount.Contains(name) Then
            Dim c As Integer = colEnterCount.Item(name)
            If c = 0 Then Return curPt
            Dim angle As Double = 0
            If IsNumeric(SetAngle.txtSetAngle.Text) Then angle = CDbl(SetAngle.txtSetAngle.Text)
            Dim gtype As Integer = CInt(g_ProperParam.gridComponent.CurrentRow.Cells(4).Value)
            If ZDYAreaClass.IsZDYArea(gtype) Then
                Dim refObj As UnionBlock = Nothing
                ZDYAreaClass.GetZDYgraphy(curPt, DBOperationClass.GetPubId(GetCurType), gtype, angle, refObj, -1)
                c = c Mod (refObj.data.Count + 1)
                If c = 0 Then Return curPt
                Dim sp As New PointDouble
                Dim ep As New PointDouble
                CType(refObj.data(c), GraphicsBlock).GetBegEndPoint(sp, ep)
                Dim pt As PointDouble = sp
                Dim a As Double = ComponentMath.GetLineAngle(curPt, pt)
                Dim d As Double = ComponentMath.CalcDistance(curPt, pt)
                pt = ComponentMath.GetExtendPt(curPt, a, d)
                Return pt
            Else
                Dim refPt() As PointDouble = Nothing
                Select Case gtype
                    Case 2
                        Return curPt
                    Case 72
                        Return curPt
                    Case 80
                        Return curPt
                    Case Else
                        GraphySizeClass.GetPolePs(curPt, angle, refPt, DBOperationClass.GetPubId(GetCurType), gtype, -1)
                        c = c Mod refPt.Length
                        If c = 0 Then Return curPt
                        Dim pt As PointDouble = refPt(c)
                        Dim a As Double = ComponentMath.GetLineAngle(curPt, pt)
                        Dim d As Double = ComponentMath.CalcDistance(curPt, pt)
                        pt = ComponentMath.GetExtendPt(curPt, a, d)
                        Return pt
                End Select


            End If
        End If
        ' Reached only when this type has no counter yet; it starts at 0, so the next Enter makes
        ' it 1.
        colEnterCount.Add(0, name)
        Return curPt
    End Function
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        Dim curPt As PointDouble = GetPoleEnterPt()
        Dim refObj As GraphicsBlock = Nothing
        If SetPs(curPt, refObj) = False Then Exit Sub
        DrawSrc(refObj)
    End Sub
    ''''设置图元
    ''''入口 图元中点Pt,图元角度Angle
    ''''出口  图元点集ps
    ''''返回值 是否成功创建点
    Private Function SetPs(ByVal Pt As PointDouble, ByRef reObj As GraphicsBlock) As Boolean
        ' Custom area blocks and outlines are built from the current type at the typed angle.
        ' Circles use half the stored size over a full 0 to 360 arc. Returns False when no grid
        ' row is current or a circle size is missing.
        If g_ProperParam.gridComponent.CurrentRow Is Nothing Then
            Return False
        End If

        Dim angle As Double = 0
        If IsNumeric(SetAngle.txtSetAngle.Text) Then angle = CDbl(SetAngle.txtSetAngle.Text)
        Dim refObj() As PointDouble = Nothing
        Dim map() As Integer = Nothing
        Dim mbr As New MBRVar

        Dim gtype As Integer = CInt(g_ProperParam.gridComponent.CurrentRow.Cells(4).Value)
        If ZDYAreaClass.IsZDYArea(gtype) Then
            Dim refObj1 As UnionBlock = Nothing
            ZDYAreaClass.GetZDYgraphy(Pt, DBOperationClass.GetPubId(GetCurType), gtype, angle, refObj1, -1)
            reObj = refObj1
            Return True
        Else
            Select Case gtype
                Case 2
                    GoTo Cir
                Case 72
                    GoTo Cir
                Case 80
                    GoTo Cir
                Case Else
                    GraphySizeClass.GetPolePs(Pt, angle, refObj, DBOperationClass.GetPubId(GetCurType), gtype, -1)
                    reObj = LayerObjectClass.ConstructGraphy(refObj)
                    Return True
            End Select
        End If


Cir:
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(GetCurType), map)
        If map Is Nothing Then Return False
        reObj = LayerObjectClass.ConstructGraphy(Pt, map(0) / 2, 0, 360)
        Return True
    End Function

    '插入柱
    Private Sub DrawPole(ByVal pt As PointDouble)
        ' Builds the same shape as SetPs and checks it with IsPoleOver before changing anything.
        ' An overlap shows a message and adds nothing; NewStep runs only after the column is
        ' accepted.
        Dim angle As Double = 0
        If IsNumeric(SetAngle.txtSetAngle.Text) Then angle = CDbl(SetAngle.txtSetAngle.Text)

        Dim refObj() As PointDouble = Nothing
        Dim map() As Integer = Nothing
        Dim mbr As New MBRVar

        Dim gtype As Integer = CInt(g_ProperParam.gridComponent.CurrentRow.Cells(4).Value)
        If ZDYAreaClass.IsZDYArea(gtype) Then
            Dim refObj1 As UnionBlock = Nothing
            ZDYAreaClass.GetZDYgraphy(pt, DBOperationClass.GetPubId(GetCurType), gtype, angle, refObj1, -1)
            If IsPoleOver(refObj1) Then
                MsgBox("柱重合！")
                Exit Sub
            End If
            CadObj.NewStep()
            ApendPole(pt, angle, refObj1, GetCurType, -1)
            Exit Sub
        Else
            Select Case gtype
                Case 2
                    GoTo Cir
                Case 72
                    GoTo Cir
                Case 80
                    GoTo Cir
                Case Else
                    GraphySizeClass.GetPolePs(pt, angle, refObj, DBOperationClass.GetPubId(GetCurType), gtype, -1)
                    Dim refObj1 As GraphicsBlock = LayerObjectClass.ConstructGraphy(refObj)
                    If IsPoleOver(refObj1) Then
                        MsgBox("柱重合！")
                        Exit Sub
                    End If
                    CadObj.NewStep()
                    ApendPole(pt, angle, refObj, GetCurType, -1)
                    Exit Sub
            End Select
        End If



Cir:
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(GetCurType), map)
        If map Is Nothing Then Exit Sub
        ' The radius is half the stored size; for example 500 gives 250. The overlap check and
        ' ApendArcPole use the same radius.
        Dim blk As GraphicsBlock = LayerObjectClass.ConstructGraphy(pt, map(0) / 2, 0, 360)
        If IsPoleOver(blk) Then
            MsgBox("柱重合！")
            Exit Sub
        End If
        CadObj.NewStep()
        ApendArcPole(pt, CDbl(map(0)) / 2, GetCurType, -1)
    End Sub

    Public Overrides Sub Leave()
        ' Closes the angle window opened by Init and removes the preview.
        SetAngle.Close()
        Call DeleteTempDrawing()
        Call ClearState()
        CadObj.Repaint(1)
    End Sub
    Private Sub SetInitState()
        CadObj.ResetTracePS()
        CadObj.SetTool(ToolInfo.InputBox, Nothing, True)
        CadObj.SetTipInfo(TipType.top2, "请拾取点", "")
        CadObj.SetStatusTip("请拾取点,按Enter键切换插入点")
        CadObj.SetCursor(CursorType.CUR_INPUT)

    End Sub
    ''''判断是否重合
    Private Function IsPoleOver(ByVal obj As GraphicsBlock) As Boolean
        ' Searches the column layer for graphics inside the candidate's MBR and returns True at
        ' the first one that OverlayClass.IsOverGraphy1 reports as overlapping. A null shape
        ' counts as no overlap.
        If obj Is Nothing Then Return False
        Dim mbr As New MBRVar
        Dim refObj() As GraphicsBlock = Nothing
        LayerObjectClass.GetMbrValue(obj, mbr)
        LayerObjectClass.GetGraphyByMBR(CadObj, mbr, RealZCNO, refObj)
        If refObj IsNot Nothing Then
            For i As Integer = 0 To refObj.Length - 1
                If OverlayClass.IsOverGraphy1(obj, refObj(i)) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function
End Class
