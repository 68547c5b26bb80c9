' Implements an interactive tool that moves selected columns relative to the two axis lines lying
' under them, using distances typed into ManyOffSetDlg. Left clicks build a selection that spans
' both column layers. A right click opens the dialog and, for each selected column, GetOffParam
' derives two signed moves. GetAxesParam supplies the axis directions and GetMaxDist the current
' corner extents. OffSet then applies each move to the stored centre and to the drawn shape, and
' the second move is measured after the first one has been applied. Any key press resets the tool.
Imports System.Math
Imports System.Windows.Forms
Imports CadLib
Imports Func.LayerObjectClass
Imports CPTCalc.CptCalClass
Imports Func
Imports CPT3D.Planting

Public Class ManyOffSetClass : Inherits PoleClass
    Public Shared bOffLength As Integer = 0
    Public Shared bAngle As Double = 0
    Public Shared hOffLength As Integer = 0
    Public Shared hAngle As Double = 0
    Public Sub New()
    End Sub
    Public Overrides Sub Init()
        SetInitState()
    End Sub

    ''' <summary>
    ''' 键盘事件处理函数
    ''' </summary>
    ''' <param name="key">键盘码：ESC:27,Enter:13,Space32</param>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' Any key code resets the tool state, including the 0 sent from RightClick; the key value
        ' itself is never inspected.
        ResetState()
        Exit Sub
    End Sub

    ''' <summary>
    ''' 文本输入完毕处理函数
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
    End Sub
    ''' <summary>
    ''' Relies on a selection built earlier by LeftClick; with none, it behaves as a key press.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Not CadObj.SelectFid Is Nothing AndAlso CadObj.SelectFid.Length > 0 Then
            Dim dlg As New ManyOffSetDlg()
            ' Cancelling the dialog leaves both the selection and the drawing untouched.
            If dlg.ShowDialog <> DialogResult.OK Then dlg.Dispose() : Exit Sub
            Dim fids() As Integer = Nothing
            FilterFid(CadObj.SelectFid, fids)
            ' One step is opened before the loop, so every column moved by this click falls in the
            ' same step.
            CadObj.NewStep()
            For i As Integer = 0 To fids.Length - 1
                ' Zero start values mean a direction with no matching axis produces no move, since
                ' OffSet exits on a zero distance.
                Dim dist1 As Double = 0, angle1 As Double = 0, dist2 As Double = 0, angle2 As Double = 0
                ' Columns whose corners, nearby axes or two axis directions cannot be resolved are
                ' skipped entirely.
                If Not GetOffParam(RealZCNO, fids(i), dlg, dist1, angle1, dist2, angle2) Then Continue For
                ' The second distance is measured again from the position left by the first move.
                ' If the moved column no longer meets both axes, the first measure stands.
                OffSet(fids(i), dist1, angle1)
                GetOffParam(RealZCNO, fids(i), dlg, dist1, angle1, dist2, angle2)
                OffSet(fids(i), dist2, angle2)
            Next
            dlg.Dispose()
            ' The selection is cleared after the moves, so the next right click finds nothing
            ' selected and resets the tool.
            CadObj.ClearSelected(True)
            CadObj.Repaint(1)
        Else
            KeyPress(0)
        End If
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' Each left click reads the current pick and mirrors it across both column layers.
        CadObj.GetSelectedObj()
        SetCptSelect(CadObj.SelectFno, CadObj.SelectFid)
    End Sub
    Public Overrides Sub Leave()
        ClearState()
    End Sub
    ''' <summary>
    ''' 获取轴线交点
    ''' </summary>
    ''' <param name="fid1">轴线fid1</param>
    ''' <param name="fid2">轴线fid2</param>
    Private Function GetInterPtByAxesfid(ByVal fid1 As Integer, ByVal fid2 As Integer) As PointDouble
        ' Both axes are read into the same PolyLineBlock, so the first axis's points are held in
        ' pts before the second read. Only the first two vertices of each polyline define its
        ' line.
        Dim pts(1) As PointDouble
        Dim Pl1 As New PolyLineBlock
        CadObj.GetObjValue(Pl1, AxesClass.FNO, fid1)
        pts = Pl1.ps
        CadObj.GetObjValue(Pl1, AxesClass.FNO, fid2)
        Return ComponentMath.GetTowLineIntersecPt(pts(0), pts(1), Pl1.ps(0), Pl1.ps(1))
    End Function

    Private Function GetOffParam(ByVal fno As Integer, ByVal fid As Integer, ByVal dlg As ManyOffSetDlg, ByRef dist1 As Double, ByRef Angle1 As Double, ByRef dist2 As Double, ByRef Angle2 As Double) As Boolean
        ' Derives one signed move along Angle1, perpendicular to the direction Eddy+Axesfid1, and
        ' one along Angle2, perpendicular to Eddy. Returns False when corners, nearby axes or two
        ' distinct directions are missing. Otherwise it returns True even if no axis line matched,
        ' and in that case the ByRef distances keep whatever the caller passed.
        Dim fourPts(3) As PointDouble
        '计算柱子四点坐标
        If Not CalPoleFourPs(fno, fid, fourPts) Then Return False
        Dim mbr As New MBRVar
        Func.LayerObjectClass.GetMbrValue(fourPts, mbr)
        Dim objFids() As Integer = Nothing
        Dim CNO As Integer, PaperId As Integer
        PaperId = PaperClass.GetAxesPaperId(CadObj.CurPaper)
        CNO = GetRealCNO(PaperId, AxesClass.FNO)
        ' Axes are searched inside the column's bounding box, so only axis lines overlapping the
        ' column are measured.
        GetObjfidsBymbr(CadObj, mbr, CNO, objFids)
        If objFids Is Nothing OrElse objFids.Length = 0 Then Return False
        Dim GraRec As New GraphyRec
        CadObj.GetRecByfid(CNO, objFids(0), GraRec)
        ' Axesfid1 receives the angle between the two axis directions, and Eddy the smaller of
        ' them folded into [0, 180).
        Dim Axesfid1 As Double, Eddy As Double
        Axesfid1 = 0 : Eddy = 0
        '取得轴线边位置的轴线fid1,边线角度
        If Not GetAxesParam(CNO, fno, fid, Axesfid1, Eddy) Then Return False
        ' Example: axes at 0 and 90 degrees give Eddy 0 and Axesfid1 90. Angle1 is then 0 with
        ' Radiob1 checked and 180 otherwise. Angle2 is 270 (from -90) with Radioh1 checked and 90
        ' otherwise.
        If dlg.Radiob1.Checked = True Then
            Angle1 = Eddy + Axesfid1 - 90
        Else
            Angle1 = Eddy + Axesfid1 + 90
        End If
        ' Only negative results need correcting: Eddy+Axesfid1 is below 180, so the largest
        ' possible value stays below 270.
        Do While (Angle1 < 0)
            Angle1 = Angle1 + 360
        Loop
        If dlg.Radioh1.Checked = True Then
            Angle2 = Eddy - 90
        Else
            Angle2 = Eddy + 90
        End If
        Do While (Angle2 < 0)
            Angle2 = Angle2 + 360
        Loop
        For i As Integer = 0 To objFids.Length - 1 ' 循环求解
            Dim graph As GraphicsBlock = Nothing
            graph = CadObj.GetObjValue(CNO, objFids(i))
            If graph Is Nothing Then Continue For
            If TypeOf (graph) Is PolyLineBlock Then
                Dim pt1 As PointDouble = DirectCast(graph, PolyLineBlock).ps(0)
                Dim pt2 As PointDouble = DirectCast(graph, PolyLineBlock).ps(1)
                Dim Angle As Double = Func.ComponentMath.GetLineAngle(pt1, pt2)
                ' Lines within 1 degree of the second direction, in either drawing sense, set
                ' dist1. Lines matching Eddy set dist2, and all others are ignored. When several
                ' parallel lines fall in the box, the last one visited decides.
                If Abs(Angle - (Eddy + Axesfid1)) < 1 Or Abs(Abs(Angle - (Eddy + Axesfid1)) - 180) < 1 Then
                    If dlg.Radiob1.Checked = True Then
                        If IsNumeric(dlg.txtb1.Text) Then
                            Dim D As Double = GetMaxDist(fourPts, pt1, pt2, Angle1)
                            ' Example: a farthest corner 300 from the axis on the Angle1 side with
                            ' 250 typed gives dist1 = 50. Non-numeric text gives 0, which cancels
                            ' that move.
                            dist1 = D - CDbl(dlg.txtb1.Text)
                        Else
                            dist1 = 0
                        End If
                    Else
                        If IsNumeric(dlg.txtb2.Text) Then
                            Dim D As Double = GetMaxDist(fourPts, pt1, pt2, Angle1)
                            dist1 = D - CDbl(dlg.txtb2.Text)
                        Else
                            dist1 = 0
                        End If
                    End If
                ElseIf Abs(Angle - Eddy) < 1 Or Abs(Abs(Angle - Eddy) - 180) < 1 Then
                    If dlg.Radioh1.Checked = True Then
                        If IsNumeric(dlg.txth1.Text) Then
                            Dim D As Double = GetMaxDist(fourPts, pt1, pt2, Angle2)
                            dist2 = D - CDbl(dlg.txth1.Text)
                        Else
                            dist2 = 0
                        End If
                    Else
                        If IsNumeric(dlg.txth2.Text) Then
                            Dim D As Double = GetMaxDist(fourPts, pt1, pt2, Angle2)
                            dist2 = D - CDbl(dlg.txth2.Text)
                        Else
                            dist2 = 0
                        End If
                    End If
                End If
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Returns the largest signed distance from the line to a corner, positive in the Angle direction
    ''' and negative opposite it, within 1 degree. Corners on the line count as 0. Dist starts at Double.MinValue, so any qualifying
    ''' corner replaces it.
    ''' </summary>
    Private Function GetMaxDist(ByVal fourPs() As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Angle As Double) As Double
        Dim pt As PointDouble, Dist As Double = Double.MinValue, Ca As Double = 0, Ld As Double = 0
        For i As Integer = 0 To fourPs.Length - 1
            ' Setting Ca to Angle lets a corner lying on the line pass the first test with
            ' distance 0, because its foot and the corner coincide and give no direction.
            If Func.ComponentMath.IsOnLine(fourPs(i), pt1, pt2) Then
                Ca = Angle : Ld = 0
            Else
                pt = Func.ComponentMath.NormalLineInterSect(fourPs(i), pt1, pt2)
                Ca = Func.ComponentMath.GetLineAngle(pt, fourPs(i))
                Ld = Func.ComponentMath.CalcDistance(pt, fourPs(i))
            End If
            ' Corners whose perpendicular is not within 1 degree of Angle or its opposite are
            ' ignored. A line not at right angles to Angle can therefore leave Dist at its start
            ' value.
            If Abs(Ca - Angle) < 1 Then
                If Dist < Ld Then Dist = Ld
            ElseIf Abs(Abs(Ca - Angle) - 180) < 1 Then
                If Dist < -Ld Then Dist = -Ld
            End If
        Next
        Return Dist
    End Function

    Private Function GetAxesParam(ByVal Axesfno As Integer, ByVal fno As Integer, ByVal fid As Integer, ByRef angle As Double, ByRef eddy As Double) As Boolean
        ' The column shape's bounding box limits which axis objects are examined.
        Dim graph As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If graph Is Nothing Then Return False
        Dim mbr As New MBRVar
        Func.LayerObjectClass.GetMbrValue(graph, mbr)
        Dim fids() As Integer = Nothing
        CadObj.GetLayerObj(Axesfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        If fids Is Nothing Then Return False
        Dim JDS() As Double = Nothing
        For i As Integer = 0 To fids.Length - 1
            graph = CadObj.GetObjValue(Axesfno, fids(i))
            If graph Is Nothing Then Continue For
            If TypeOf (graph) Is PolyLineBlock Then
                Dim pt1 As PointDouble, pt2 As PointDouble
                graph.GetBegEndPoint(pt1, pt2)
                Dim LineAngle As Double = Func.ComponentMath.GetLineAngle(pt1, pt2)
                ' The first object sets the reference direction. The first later object not
                ' matching it is kept as the second, and the scan stops there, so further axes are
                ' never read.
                If JDS Is Nothing Then
                    ReDim JDS(0)
                    JDS(0) = LineAngle
                Else
                    If Not Func.ComponentMath.IsSameAngle(JDS(0), LineAngle) Then
                        ReDim Preserve JDS(1)
                        JDS(1) = LineAngle
                        Exit For
                    End If
                End If
            ElseIf TypeOf (graph) Is ArcBlock Then
                ' For arcs, the chord from start point to end point stands in for the direction.
                Dim pt1 As PointDouble, pt2 As PointDouble
                graph.GetBegEndPoint(pt1, pt2)
                Dim LineAngle As Double = Func.ComponentMath.GetLineAngle(pt1, pt2)
                If JDS Is Nothing Then
                    ReDim JDS(0)
                    JDS(0) = LineAngle
                Else
                    If Not Func.ComponentMath.IsSameAngle(JDS(0), LineAngle) Then
                        ReDim Preserve JDS(1)
                        JDS(1) = LineAngle
                        Exit For
                    End If
                End If
            End If
        Next
        If JDS Is Nothing Then Return False
        ' Fewer than two distinct directions fail, for example a column touching only parallel
        ' axes.
        If JDS.Length <> 2 Then Return False
        Dim jd1 As Double, jd2 As Double
        jd1 = JDS(0) : jd2 = JDS(1)
        ' Folding by 180 makes opposite drawing senses of one axis compare equal. Example: 270 and
        ' 30 become 90 and 30, giving eddy 30 and angle 60.
        If jd1 >= 180 Then jd1 = jd1 - 180
        If jd2 >= 180 Then jd2 = jd2 - 180
        If jd1 > jd2 Then
            eddy = jd2 : angle = jd1 - jd2
        Else
            eddy = jd1 : angle = jd2 - jd1
        End If
        Return True
    End Function

    Private Sub OffSet(ByVal fid As Integer, ByVal Dist As Double, ByVal Angle As Double)
        ' A zero distance, from missing axes or non-numeric input, leaves the column where it is.
        If Dist = 0 Then Exit Sub
        Dim Curx As Double = 0, Cury As Double = 0, ObjWidth As Double = 0, ObjHigh As Double = 0
        Dim GraRec As New GraphyRec
        CadObj.GetRecByfid(RealZCNO, fid, GraRec)
        ' The stored centre and size are read first. The centre is then moved by Dist along Angle
        ' and written back with the same width and height.
        If Not Func.LayParamClass.GetPoleParam(CadObj, RealZCNO, GraRec.fid, Curx, Cury, ObjWidth, ObjHigh) Then Exit Sub
        Dim TempPt As New PointDouble(Curx, Cury)
        TempPt = Func.ComponentMath.GetExtendPt(TempPt, Angle, Dist)
        Dim fno As Integer = Func.LayParamClass.EditPoleParam(CadObj, RealZCNO, GraRec.fid, TempPt.X, TempPt.Y, ObjWidth, ObjHigh)

        Dim graph As GraphicsBlock = Nothing
        graph = CadObj.GetObjValue(RealZCNO, GraRec.fid)
        If graph Is Nothing Then Exit Sub
        ' The drawn shape is moved by the same vector. Every polyline vertex is shifted, an
        ' ellipse is rebuilt at the new centre with a radius taken from its bounding box, and a
        ' union is moved as a whole. Other shape types receive only the parameter update.
        If TypeOf (graph) Is PolyLineBlock Then
            Dim ps(CType(graph, PolyLineBlock).ps.Length - 1) As PointDouble
            For i As Integer = 0 To CType(graph, PolyLineBlock).ps.Length - 1
                ps(i) = Func.ComponentMath.GetExtendPt(CType(graph, PolyLineBlock).ps(i), Angle, Dist)
            Next
            EditPole(GraRec.fid, ps, fno)
        ElseIf TypeOf (graph) Is EllipseBlock Then
            EditElliPole(GraRec.fid, TempPt, CInt(Func.ComponentMath.GetRadiusByMbr(graph.DblMbr)), fno)
        ElseIf TypeOf (graph) Is UnionBlock Then
            Dim TempBlk As UnionBlock = CType(graph, UnionBlock)
            Dim UnionBl As GraphicsBlock = Func.ZDYAreaClass.MoveUnionObj(TempBlk, Angle, Dist)
            EditUnionPole(GraRec.fid, UnionBl, fno)
        End If
    End Sub
    Public Sub GetDiffPs(ByVal fid As Integer, ByRef Ps1() As PointDouble, ByRef Ps2() As PointDouble)
    End Sub
    ''' <summary>
    ''' Only the two column layers are selectable while this tool is active, and the follow tip asks
    ''' the user to pick columns.
    ''' </summary>
    Private Sub SetInitState()
        ReDim CNOArry(1)
        CNOArry(0) = RealZCNO
        CNOArry(1) = RealZFCNO
        CadObj.SetTool(ToolInfo.SelectTool, CNOArry, True)
        CadObj.SetCursor(CursorType.SelectCursor)
        CadObj.SetTipInfo(TipType.Follow, "请选择柱体", "")
        CadObj.SetStatusTip("请选择柱体")
    End Sub
    ''' <summary>
    ''' fnos and fids are read as parallel arrays. A pick on either column layer adds the same fid
    ''' on both real layers, so the object is selected on both together.
    ''' </summary>
    Private Sub SetCptSelect(ByVal fnos() As Integer, ByVal fids() As Integer)
        If fnos Is Nothing Then Exit Sub
        If fids Is Nothing Then Exit Sub
        Dim Ltag As Integer
        For i As Integer = 0 To fnos.Length - 1
            Ltag = Func.LayerObjectClass.GetFNO(fnos(i))
            If Ltag = PoleClass.ZCNO OrElse Ltag = PoleClass.ZFCNO Then
                CadObj.AppendSelected(GetRealCNO(PoleClass.ZCNO), fids(i), False)
                CadObj.AppendSelected(GetRealCNO(PoleClass.ZFCNO), fids(i), False)
            End If
        Next
    End Sub
End Class
