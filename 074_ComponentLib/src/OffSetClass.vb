' Interactive tool that draws distance labels between each pole's corners and the nearby axis
' lines, and lets the user move a pole by editing one of those distances. Init labels every pole
' through DrawLab. A left click on a label reads its current distance into the shared OffLength
' and shows the SetOff dialog, and OffSet then moves the pole by the difference along the label's
' direction. OffSet finds the pole's label lines and texts by the pole fid stored in their record
' type, deletes them and calls DrawLab again.
Option Strict Off
Option Explicit On

Imports CadLib
Imports Func
Public Class OffSetClass
    Inherits PoleClass
    ''' <summary>
    ''' Distance shown through the SetOff dialog; LeftClick seeds it with the selected label's
    ''' length and takes the value after OK as the wanted length.
    ''' </summary>
    Public Shared OffLength As Double

    '初始化
    Public Overrides Sub Init()
        InitLayer("临时图层")
        '删除临时图层
        DeleteTempDrawing()
        CadObj.NewStep()
        '获取标注信息
        Dim ObjFids() As Integer
        ' Each object in the pole layer gets its labels drawn; a missing or empty result draws
        ' nothing.
        CadObj.GetAllObjs(RealZCNO, ObjFids)
        If ObjFids IsNot Nothing AndAlso ObjFids.Length > 0 Then
            For i = 0 To ObjFids.Length - 1
                DrawLab(RealZCNO, ObjFids(i))
            Next
        End If
        InitLayer("柱")
        ReDim CNOArry(1)
        CNOArry(0) = RealZCNO
        CNOArry(1) = RealZFCNO
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(1)
        SetInitState()
    End Sub

    '回车
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub


    '右键
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' A right click behaves like a key press and resets the tool state.
        KeyPress(0)

    End Sub

    '左键
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        If CadObj.SelectFid IsNot Nothing AndAlso CadObj.SelectFid.Length > 0 Then
            Dim pline As New PolyLineBlock
            Dim Angle As Double
            ' The selection is a label polyline in the TCNO layer; points 2 and 3 are a pole
            ' corner and its foot on the axis, both shifted by the same amount, so their distance
            ' is the shown value.
            CadObj.GetObjValue(pline, GetRealCNO(TCNO), CadObj.SelectFid(0))
            OffLength = CalcDistance(pline.ps(2), pline.ps(3))

            Dim DeltaDist As Double
            ' Cancelling drops the selection and leaves the pole untouched.
            If SetOff.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                CadObj.ClearSelected(True)
                Exit Sub
            End If

            ' Example: a label of 300 edited to 350 gives DeltaDist 50; a smaller value gives a
            ' negative distance along the same Angle.
            DeltaDist = OffLength - CalcDistance(pline.ps(2), pline.ps(3))
            '先判断轴线
            Angle = 0
            ' A corner lying on the axis gives no direction, so another label in the same box
            ' supplies it, turned by 180 degrees; with several candidates the last one wins, and
            ' with none the sub exits keeping the selection.
            If IsSamePoint(pline.ps(2), pline.ps(3)) Then '轴线长度为0，不能使用轴线旋转柱子
                Dim mbr As New MBRVar
                GetMbrValue(pline.ps(2), pline.ps(3), mbr)
                Dim ObjFids() As Integer
                LayerObjectClass.GetObjfidsBymbr(CadObj, mbr, GetRealCNO(TCNO), ObjFids)
                If ObjFids Is Nothing Then
                    Exit Sub
                End If
                For i = 0 To ObjFids.Length - 1
                    If ObjFids(i) <> CadObj.SelectFid(0) Then
                        Dim tmpPline As New PolyLineBlock
                        CadObj.GetObjValue(tmpPline, GetRealCNO(TCNO), ObjFids(i))
                        Angle = GetLineAngle(tmpPline.ps(2), tmpPline.ps(3))
                        Angle += 180
                    End If
                Next
            Else
                Angle = GetLineAngle(pline.ps(2), pline.ps(3))
            End If
            CadObj.NewStep()
            OffSet(CadObj.SelectFid(0), DeltaDist, Angle)
            SetInitState()
            CadObj.Repaint(1)
        End If

    End Sub

    '键盘
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' Any key returns the tool to its reset state.
        ResetState()
    End Sub

    '离开
    Public Overrides Sub Leave()
        ' Temporary drawing and tool state are cleared before the repaint.
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub

  
    ''' <summary>
    ''' Moves the pole whose fid is stored in the label's record type by Dist along Angle: shifts
    ''' the stored base point, rebuilds the shape by its type, then replaces the pole's labels.
    ''' </summary>
    Private Sub OffSet(ByVal fid As Integer, ByVal Dist As Double, ByVal Angle As Double)
        Dim GridRec As New GraphyRec
        CadObj.GetRecByfid(GetRealCNO(TCNO), fid, GridRec)
        Dim x As Double, y As Double, ex As Double, ey As Double
        x = 0 : y = 0 : ex = 0 : ey = 0
        If Not GetPoleParam(CadObj, RealZCNO, GridRec.type, x, y, ex, ey) Then
            Exit Sub
        End If
        Dim basePt As New PointDouble(x, y)
        basePt = GetExtendPt(basePt, Angle, Dist)
        ' Only the base point moves; ex and ey are written back unchanged, and the returned id
        ' goes to each shape editor.
        Dim fileID As Integer = EditPoleParam(CadObj, RealZCNO, GridRec.type, basePt.X, basePt.Y, ex, ey)

        Dim GraphicSel As GraphicsBlock = Nothing
        GraphicSel = CadObj.GetObjValue(RealZCNO, GridRec.type)
        If GraphicSel Is Nothing Then Exit Sub
        ' Polylines shift every vertex; ellipses get the new base point and a radius from their
        ' bounding box; unions are moved as one object. Other shape types skip the shape edit.
        If TypeOf GraphicSel Is PolyLineBlock Then
            Dim ps(0 To DirectCast(GraphicSel, PolyLineBlock).ps.Length - 1) As PointDouble
            For i As Integer = 0 To DirectCast(GraphicSel, PolyLineBlock).ps.Length - 1
                ps(i) = GetExtendPt(DirectCast(GraphicSel, PolyLineBlock).ps(i), Angle, Dist)
            Next
            EditPole(GridRec.type, ps, fileID)
        ElseIf TypeOf GraphicSel Is EllipseBlock Then
            EditElliPole(GridRec.type, basePt, GetRadiusByMbr(GraphicSel.DblMbr), fileID)
        ElseIf TypeOf GraphicSel Is UnionBlock Then
            Dim MoveUnion As GraphicsBlock = ZDYAreaClass.MoveUnionObj(DirectCast(GraphicSel, UnionBlock), Angle, Dist)
            EditUnionPole(GridRec.type, MoveUnion, fileID)
        End If

        '删除标注
        Dim TagFids() As Integer
        ' Labels are found by field 2 equal to the pole fid; each text shares its line's fid, so
        ' one id deletes from both layers.
        CadObj.GetFidsByField(GetRealCNO(TCNO), TagFids, 2, GridRec.type)
        ' With no labels found, the sub returns before DrawLab, so no labels are redrawn.
        If TagFids Is Nothing OrElse TagFids.Length = 0 Then
            Exit Sub
        Else
            For i = 0 To TagFids.Length - 1
                CadObj.DeleteObject(GetRealCNO(TCNO), TagFids(i))
                CadObj.DeleteObject(GetRealCNO(TFCNO), TagFids(i))
            Next
        End If
        '重画标注
        DrawLab(RealZCNO, GridRec.type)
    End Sub
    
    '绘制偏心标注
    Public Sub DrawLab(ByVal fno As Integer, ByVal fid As Integer)
        ' Labels are drawn for at most two axis directions found inside the pole's bounding box;
        ' angles fold into 0 to under 180 so both directions of one axis count once.
        Dim offvalue As Double()
        Dim axesFid() As Integer, axesCno As Integer

        ' The axis layer comes from the axis paper of the current paper.
        Dim ZBCNo As Integer = PaperClass.GetAxesPaperId(CadObj.CurPaper)
        axesCno = GetRealCNO(ZBCNo, AxesClass.FNO)

        '通过fno fid 获取柱、墙四点坐标
        Dim fourPs() As PointDouble = Nothing
        If CalPoleFourPs(fno, fid, fourPs) = False Then Exit Sub
        Dim Mbr As New MBRVar
        GetMbrValue(fourPs, Mbr)
        axesFid = Nothing
        GetObjfidsBymbr(CadObj, Mbr, axesCno, axesFid)
        If axesFid Is Nothing Then Exit Sub
        offvalue = Nothing
        For i As Integer = 0 To axesFid.Length - 1
            Dim pline As GraphicsBlock = Nothing
            pline = CadObj.GetObjValue(axesCno, axesFid(i))

            If pline Is Nothing Then Continue For
            If TypeOf pline Is PolyLineBlock Then
                Dim pathps(1) As PointDouble
                pathps = DirectCast(pline, PolyLineBlock).ps
                Dim LineAngle As Double
                LineAngle = GetLineAngle(pathps(0), pathps(1))
                If LineAngle >= 180 Then
                    LineAngle -= 180
                End If
                If offvalue Is Nothing Then
                    ReDim offvalue(0)
                    offvalue(0) = LineAngle
                ElseIf offvalue.Length = 2 Then
                    ' A third axis met after two directions are stored ends labelling for this
                    ' pole.
                    Exit Sub
                Else
                    ' Example: a first axis at 90 and one at 90.05 count as the same direction and
                    ' the second is skipped; one at 0 is kept as the second direction.
                    If Math.Abs(offvalue(0) - LineAngle) > 0.1 Then
                        ReDim Preserve offvalue(0 To 1)
                        offvalue(1) = LineAngle
                    Else
                        Continue For
                    End If
                End If
                DrawFourPtOff(fourPs, LineAngle, pathps, fid)
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Projects each corner onto the axis, sorts the projections and returns the midpoint of the
    ''' middle two. Example: x 0, 30, 10, 20 on a horizontal axis sort to 30, 20, 10, 0, giving x
    ''' 15. Null corners give a default point.
    ''' </summary>
    Private Function OffPt(ByVal fourPs() As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As PointDouble
        Dim ret As New PointDouble

        If fourPs Is Nothing Then
            Return ret
        End If
        Dim tmpPs(fourPs.Length - 1) As PointDouble
        For i As Integer = 0 To fourPs.Length - 1
            tmpPs(i) = NormalLineInterSect(fourPs(i), pt1, pt2)
        Next
        OrderFourPs(tmpPs)
        ret.X = (tmpPs(1).X + tmpPs(2).X) / 2
        ret.Y = (tmpPs(1).Y + tmpPs(2).Y) / 2
        Return ret
    End Function

    '排序
    Private Sub OrderFourPs(ByRef FourPs() As PointDouble)
        ' In-place sort, descending by X when the first two points share Y within 0.5, else
        ' descending by Y.
        If Math.Abs(FourPs(0).Y - FourPs(1).Y) < 0.5 Then
            For i As Integer = 0 To FourPs.Length - 2
                For j As Integer = i + 1 To FourPs.Length - 1
                    If FourPs(i).X < FourPs(j).X Then
                        Dim tmpPs As PointDouble = FourPs(j)
                        FourPs(j) = FourPs(i)
                        FourPs(i) = tmpPs
                    End If
                Next
            Next
        Else
            For i As Integer = 0 To FourPs.Length - 2
                For j As Integer = i + 1 To FourPs.Length - 1
                    If FourPs(i).Y < FourPs(j).Y Then
                        Dim tmpPs As PointDouble = FourPs(j)
                        FourPs(j) = FourPs(i)
                        FourPs(i) = tmpPs
                    End If
                Next
            Next

        End If
      
    End Sub

    ''' <summary>
    ''' For each corner, builds six points: the corner (2), its foot on the axis (3), and 25-unit
    ''' ticks along the axis around each. All six then move 100 units along the axis toward
    ''' OffPoint.
    ''' </summary>
    Private Sub DrawFourPtOff(ByVal fourPs() As PointDouble, ByVal AxesAngle As Double, ByVal linePs() As PointDouble, ByVal fid As Integer)
        Dim OffPoint As PointDouble = OffPt(fourPs, linePs(0), linePs(1))
        Dim t As New GraphyRec
        t.type = fid

        For j As Integer = 0 To fourPs.Length - 1
            Dim Pslist(5) As PointDouble
            '将轴网的垂直线都画出来
            Pslist(2) = fourPs(j)
            Pslist(3) = NormalLineInterSect(Pslist(2), linePs(0), linePs(1))
            Pslist(0) = GetExtendPt(Pslist(2), AxesAngle + 180, 25)
            Pslist(1) = GetExtendPt(Pslist(2), AxesAngle, 25)
            Pslist(4) = GetExtendPt(Pslist(3), AxesAngle + 180, 25)
            Pslist(5) = GetExtendPt(Pslist(3), AxesAngle, 25)
            Dim ptangle As Double = GetLineAngle(Pslist(3), OffPoint)
            ' The foot-to-middle direction is snapped to the axis direction or its reverse, with a
            ' 0.5 degree tolerance.
            If Math.Abs(ptangle - GetLineAngle(linePs(0), linePs(1))) < 0.5 Then
                ptangle = GetLineAngle(linePs(0), linePs(1))
            Else
                ptangle = GetLineAngle(linePs(1), linePs(0))
            End If
            For m As Integer = 0 To Pslist.Length - 1
                Pslist(m) = GetExtendPt(Pslist(m), ptangle, 100)
            Next
            ' Each line gets a new fid and keeps the pole fid in type, which OffSet searches on.
            t.fid = ProjFid.NextVal()
            AddLines(GetRealCNO(TCNO), t, CadObj, Pslist)

            ' Assigning the Double to an Integer rounds it under Option Strict Off, e.g. 299.6
            ' shows as 300.
            Dim CaptionValue As Integer = CalcDistance(Pslist(2), Pslist(3))
            OffFont(GetRealCNO(TFCNO), t.fid, fid, CadObj, Pslist(2), Pslist(3), CaptionValue)
        Next
    End Sub
    ''' <summary>
    ''' Text goes in the given layer with the same fid and type as its line, so both are deleted
    ''' together; size 40, and 50 is passed to CalcLabPos with the line ends.
    ''' </summary>
    Private Sub OffFont(ByVal fno As Integer, ByVal fid As Integer, ByVal Type As Integer, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal caption As String)

        Dim t As New GraphyRec
        Dim txtObj As New TextObjectBlock
        txtObj.TextSize = 40
        t.type = Type
        t.fid = fid
        t.caption = caption
        txtObj.TextStr = caption

        CalcLabPos(txtObj, pt1, pt2, 50)
        CadObj.AppendObject(fno, txtObj, t)
    End Sub
    ''' <summary>
    ''' Limits the tool to the two label layers, shows the prompt and clears trace points and
    ''' selection, so the next left click picks a label.
    ''' </summary>
    Private Sub SetInitState()
        ReDim CNOArry(1)
        CNOArry(0) = GetRealCNO(TCNO)
        CNOArry(1) = GetRealCNO(TFCNO)
        CadObj.SetTool(ToolInfo.NoAction, CNOArry, True)
        CadObj.SetTipInfo(TipType.App, "请选择偏心柱", "")
        CadObj.SetStatusTip("请选择偏心柱")
        CadObj.SetCursor(CursorType.Draw)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
    End Sub

End Class
