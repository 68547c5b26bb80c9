Imports CadLib

' Written from their callers (ReckonFormClass.SetComponentMode, BaseComponet.GetCPTClassByFno, MoveCPTClass,
' AutoLayLoopGirderDlg), which the first commit does not hold: the tools of the program's menus that lack a class
' here. Each is built from the tools beside it that do the same for another kind of component.

''' <summary>
''' 布置楼梯: a stair is placed at the point picked, turned by the angle of the stair box (StairDlg), as an outline of
''' the component's length (first size) and width (second size) on the stair layer (404), with its name on 405.
''' </summary>
Public Class StairsClass
    Inherits BaseComponet
    Public Shared LTCNO As Integer = 404
    Public Shared LTFCNO As Integer = 405

    Public Overrides Sub Init()
        If Not IsCurRow() Then
            MsgBox("请先增加构件")
            KeyPress(0)
            Return
        End If
        InitLayer("楼梯")
        CNOArry = New Integer() {GetRealCNO(LTCNO), GetRealCNO(LTFCNO)}
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        StairDlg.Show()
        SetInitState()
    End Sub

    ''' <summary>The outline of the current stair around pt: length along the angle, width across it.</summary>
    Public Function GetStairPs(ByVal pt As PointDouble, ByVal angle As Double, ByRef ps() As PointDouble) As Boolean
        ps = Nothing
        Dim size() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(GetCurType()), size)
        If size Is Nothing OrElse size.Length < 2 Then Return False
        Dim a As PointDouble = GetExtendPt(pt, angle + 180, size(0) / 2)
        Dim b As PointDouble = GetExtendPt(pt, angle, size(0) / 2)
        a = GetExtendPt(a, angle - 90, size(1) / 2)
        b = GetExtendPt(b, angle - 90, size(1) / 2)
        Dim c As PointDouble = GetExtendPt(b, angle + 90, size(1))
        Dim d As PointDouble = GetExtendPt(a, angle + 90, size(1))
        ps = New PointDouble() {a, b, c, d, a}
        Return True
    End Function

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Dim ps() As PointDouble = Nothing
        If Not GetStairPs(CadObj.TraceReal(0), StairDlg.StairAngle, ps) Then
            SetInitState()
            Return
        End If
        CadObj.NewStep()
        Dim rec As New GraphyRec
        rec.type = GetCurType()
        rec.fid = ProjFid.NextVal()
        rec.status = LayParamClass.ApendLayParam()
        rec.caption = DBOperationClass.GetNameByType(rec.type)
        Dim pen As Integer = DBOperationClass.GetLayPenCode(rec.type)
        AddLines(GetRealCNO(LTCNO), rec, CadObj, ps, pen, 0)
        Dim labPt As PointDouble = GetLabPt(ps)
        AddFont(GetRealCNO(LTFCNO), rec, CadObj, labPt, labPt, pen)
        CadObj.Repaint(1)
        SetInitState()
    End Sub

    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        Dim ps() As PointDouble = Nothing
        If Not GetStairPs(CadObj.SrcToReal(p), StairDlg.StairAngle, ps) Then Return
        For i As Integer = 0 To ps.Length - 2
            DrawLine(ps(i), ps(i + 1), CadObj, True)
        Next
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Public Overrides Sub Leave()
        StairDlg.Close()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        Return True
    End Function

    Private Sub SetInitState()
        CadObj.SetTool(ToolInfo.Point, Nothing, True)
        CadObj.SetTipInfo(TipType.Info, "请拾取楼梯插入点", "")
        CadObj.SetCursor(CursorType.Cross)
        CadObj.ResetTracePS()
    End Sub
End Class

''' <summary>
''' 弧形梁 (三点): an arc beam through three points picked, as DrawArcWallClass1 draws an arc wall; the beam itself
''' is laid as DrawArcGirderClass1 (chord and radius) lays it.
''' </summary>
Public Class DrawArcGirderClass
    Inherits GirderClass
    Private MouseMoveFlag As Boolean = False

    Public Overrides Sub Init()
        If IsCurRow() = False Then
            MsgBox("请先增加构件")
            Return
        End If
        InitLayer("梁")
        CNOArry = New Integer() {RealLCNO, RealLCNO1, RealLFCNO}
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(1)
        GirderAttribute.Show()
        SetInitState()
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If CadObj.TraceReal.Length = 1 Then
            CadObj.SetTipInfo(TipType.Info, "请输入中间一点", "")
        ElseIf CadObj.TraceReal.Length = 2 Then
            CadObj.SetTipInfo(TipType.Info, "输入第三点", "")
            MouseMoveFlag = True
        ElseIf CadObj.TraceReal.Length = 3 Then
            Dim Origin As New PointDouble, Radius As Double = 0.0#
            Dim StartAngle As Double = 0.0#, EndAngle As Double = 0.0#
            If Not ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(0), CadObj.TraceReal(1), CadObj.TraceReal(2), Origin, Radius, StartAngle, EndAngle) Then Return
            Dim pubid As Integer = DBOperationClass.GetPubId(GetCurType())
            Dim BLWidth As Integer = GraphySizeClass.GetGirderWidth(pubid, DBOperationClass.GetGraphytype(pubid)) / 2
            If IsArcCoincide(Origin, Radius, StartAngle, EndAngle, RealLCNO) Then
                MouseMoveFlag = False
                SetInitState()
                Return
            End If
            CadObj.NewStep()
            GetRadiusByMLR(Radius, pubid)
            ApendArcGirder(Origin, Radius, StartAngle, EndAngle, BLWidth, GetCurType())
            MouseMoveFlag = False
            CadObj.Repaint(1)
            SetInitState()
        End If
    End Sub

    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If Not MouseMoveFlag OrElse CadObj.TraceReal.Length < 2 Then Return
        Dim Origin As New PointDouble, Radius As Double = 0.0#
        Dim StartAngle As Double = 0.0#, EndAngle As Double = 0.0#
        If Not ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(0), CadObj.TraceReal(1), CadObj.SrcToReal(p), Origin, Radius, StartAngle, EndAngle) Then Return
        DrawArc(Origin, Radius, StartAngle, EndAngle, CadObj, True)
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Public Overrides Sub Leave()
        GirderAttribute.Close()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    Private Sub SetInitState()
        CadObj.SetTool(ToolInfo.Manual, Nothing, True)
        CadObj.SetTipInfo(TipType.Info, "第一点", "")
        CadObj.SetCursor(CursorType.Pick)
        CadObj.ResetTracePS()
    End Sub
End Class

''' <summary>
''' 生成梁: beams of the current component along the axes picked (a right click lays them), as CreateWallClass
''' makes walls: a straight axis gives a straight beam, an arc axis an arc beam.
''' </summary>
Public Class CreateGirderClass
    Inherits GirderClass

    Public Overrides Sub Init()
        If Not IsCurRow() Then
            MsgBox("请先增加构件")
            KeyPress(0)
            Return
        End If
        InitLayer("梁")
        CNOArry = New Integer() {RealLCNO, RealLCNO1, RealLFCNO}
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(1)
        SetInitState()
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        SettipMsg("生成梁", 2, TipType.Info, ToolInfo.SelectObj, CursorType.RectangleSelect, Nothing)
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length = 0 Then
            KeyPress(0)
            Return
        End If
        CadObj.NewStep()
        Dim type As Integer = GetCurType()
        Dim pubid As Integer = DBOperationClass.GetPubId(type)
        For i As Integer = 0 To CadObj.SelectFid.Length - 1
            Dim axis As GraphicsBlock = CadObj.GetObjValue(CadObj.SelectFno(i), CadObj.SelectFid(i))
            If TypeOf axis Is PolyLineBlock Then
                Dim ps() As PointDouble = CType(axis, PolyLineBlock).ps
                For k As Integer = 0 To ps.Length - 2
                    DrawGirder(ps(k), ps(k + 1), type)
                Next
            ElseIf TypeOf axis Is ArcBlock Then
                Dim half As Integer = GraphySizeClass.GetGirderWidth(pubid, DBOperationClass.GetGraphytype(pubid)) / 2
                ApendArcGirder(GetOriginPtByMbr(axis.DblMbr), GetRadiusByMbr(axis.DblMbr), 360 - CType(axis, ArcBlock).EndAng,
                               360 - CType(axis, ArcBlock).StartAng, half, type)
            End If
        Next
        CadObj.Repaint(1)
        SetInitState()
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Private Sub SetInitState()
        CNOArry = New Integer() {GetRealCNO(PaperClass.GetAxesPaperId(CadObj.CurPaper), AxesClass.FNO)}
        SettipMsg("生成梁", 1, TipType.Info, ToolInfo.SELECT, CursorType.RectangleSelect, CNOArry)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
    End Sub
End Class

''' <summary>
''' 自动布置圈梁: the ring beam chosen in AutoLayLoopGirderDlg is laid along every wall of the paper whose thickness
''' lies in the dialog's range, as LayLoopGirderClass lays it along walls picked by hand (a wall that has it already
''' is skipped). LayStyle keeps the dialog's rule of where on the wall the beam goes (1 half height, 2 top and
''' every so many metres, 3 over the openings); the beam takes the heights of its component.
''' </summary>
Public Class AutoLoopGirderClass
    Inherits QFGGirderClass
    Public Shared LayStyle As Integer = 1

    Public Overrides Sub Init()
        InitLayer("圈,反,过梁")
        Dim dlg As New AutoLayLoopGirderDlg
        If dlg.ShowDialog() <> DialogResult.OK Then
            KeyPress(0)
            Return
        End If
        LayRingBeams(dlg.pubid, CInt(dlg.cmbPly1.Text), CInt(dlg.cmbPly2.Text))
        ReckonObj.SetComponentMode(ComponentType.None)
    End Sub

    ''' <summary>Lays ring beam pubid along the walls of the current paper thicker than minPly and at most maxPly.</summary>
    Public Sub LayRingBeams(ByVal pubid As Integer, ByVal minPly As Integer, ByVal maxPly As Integer)
        Dim wfno As Integer = GetRealCNO(WallClass.QCNO)
        Dim fids() As Integer = Nothing
        CadObj.GetAllObjs(wfno, fids)
        If fids Is Nothing Then Return
        Dim type As Integer = GetTypeBypubid(pubid)
        Dim graphytype As Integer = DBOperationClass.GetGraphytype(pubid)
        CadObj.NewStep()
        For Each fid As Integer In fids
            Dim ply As Integer = GetWallPlyByFid(wfno, fid)
            If ply <= minPly OrElse ply > maxPly Then Continue For
            If IsQFGRepeat(wfno, fid, type) Then Continue For
            Dim wall As GraphicsBlock = CadObj.GetObjValue(wfno, fid)
            Dim width As Integer = GetFLWidth(pubid, graphytype, wfno, fid)
            If TypeOf wall Is PolyLineBlock Then
                Dim LefPs() As PointDouble = Nothing, RigPs() As PointDouble = Nothing
                GetGirderPs(CType(wall, PolyLineBlock).ps(0), CType(wall, PolyLineBlock).ps(1), width / 2, LefPs, RigPs)
                ApendQFGGirder(LefPs, RigPs, type)
            ElseIf TypeOf wall Is ArcBlock Then
                ApendArcQFGGirder(GetOriginPtByMbr(wall.DblMbr), GetRadiusByMbr(wall.DblMbr), 360 - CType(wall, ArcBlock).EndAng,
                                  360 - CType(wall, ArcBlock).StartAng, width / 2, type)
            End If
        Next
        CadObj.Repaint(1)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
End Class

''' <summary>
''' 查看梁跨度: the spans of the beam picked, between the columns of the floor that it passes through (their boxes),
''' each as its length along the beam, shown in a message.
''' </summary>
Public Class ChaKanKDGirderClass
    Inherits GirderClass

    Public Overrides Sub Init()
        SetInitState()
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length = 0 Then Return
        Dim spans As List(Of Double) = GetSpans(CadObj.SelectFno(0), CadObj.SelectFid(0))
        CadObj.ClearSelected(True)
        If spans Is Nothing Then Return
        MsgBox("梁跨度：" & String.Join(", ", spans.Select(Function(s) CStr(Math.Round(s)))), MsgBoxStyle.Information, "查看梁跨度")
        SetInitState()
    End Sub

    ''' <summary>
    ''' The spans of straight beam fno/fid: its line cut where it runs through the boxes of the columns of its floor;
    ''' a beam through no column is one span. Nothing for a beam that is not straight.
    ''' </summary>
    Public Function GetSpans(ByVal fno As Integer, ByVal fid As Integer) As List(Of Double)
        Dim beam As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If Not TypeOf beam Is PolyLineBlock Then Return Nothing
        Dim p1 As PointDouble = CType(beam, PolyLineBlock).ps(0)
        Dim p2 As PointDouble = CType(beam, PolyLineBlock).ps(1)
        Dim len As Double = CalcDistance(p1, p2)
        If len = 0 Then Return Nothing
        Dim cuts As New List(Of Double) From {0, len}
        Dim colFno As Integer = GetRealCNO(PaperClass.GetPaperId(1, PaperClass.Getlayerfrom(CadObj.CurPaper)), PoleClass.ZCNO)
        Dim cols() As Integer = Nothing
        CadObj.GetAllObjs(colFno, cols)
        If cols IsNot Nothing Then
            For Each c As Integer In cols
                Dim col As GraphicsBlock = CadObj.GetObjValue(colFno, c)
                If col Is Nothing Then Continue For
                Dim box As New MBRVar
                LayerObjectClass.GetMbrValue(col, box)
                Dim centre As New PointDouble((box.XMin + box.XMax) / 2, (box.YMin + box.YMax) / 2)
                Dim foot As PointDouble = NormalLineInterSect(centre, p1, p2)
                Dim along As Double = ((foot.X - p1.X) * (p2.X - p1.X) + (foot.Y - p1.Y) * (p2.Y - p1.Y)) / len
                If along <= 0 OrElse along >= len Then Continue For
                If foot.X < box.XMin OrElse foot.X > box.XMax OrElse foot.Y < box.YMin OrElse foot.Y > box.YMax Then Continue For
                cuts.Add(along)
            Next
        End If
        cuts.Sort()
        Dim spans As New List(Of Double)
        For i As Integer = 1 To cuts.Count - 1
            If cuts(i) - cuts(i - 1) > 0 Then spans.Add(cuts(i) - cuts(i - 1))
        Next
        Return spans
    End Function

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Private Sub SetInitState()
        CNOArry = New Integer() {RealLCNO}
        CadObj.SetTool(ToolInfo.SelectObj, CNOArry, True)
        CadObj.SetTipInfo(TipType.Info, "请选择梁", "")
        CadObj.SetCursor(CursorType.Pick)
        CadObj.ClearSelected(True)
    End Sub
End Class

''' <summary>
''' 柱随下层柱墙顶: the columns picked take as their bottom the top of the column or wall of the floor below that
''' they stand on (found by their boxes), as ZQsjdClass sets them on the foundation top: the lower element's top,
''' measured from the lower floor, less the lower floor's height gives the bottom on this floor.
''' </summary>
Public Class ZQszqdClass
    Inherits BaseComponet

    Public Overrides Sub Init()
        SetInitState()
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        AddSelectObj(CNOArry, CadObj.SelectFid)
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length = 0 Then
            KeyPress(0)
            Return
        End If
        CadObj.NewStep()
        For i As Integer = 0 To CadObj.SelectFid.Length - 1
            If LayerObjectClass.GetFNO(CadObj.SelectFno(i)) = PoleClass.ZCNO Then FollowLower(CadObj.SelectFno(i), CadObj.SelectFid(i))
        Next
        CadObj.Repaint(1)
        SetInitState()
    End Sub

    ''' <summary>Sets the bottom of column fno/fid from the element below it; False when there is none.</summary>
    Public Function FollowLower(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim rec As New GraphyRec
        Dim col As GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)
        If col Is Nothing Then Return False
        Dim floor As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim lowerFloor As Integer = floor - 1
        Dim top As String = Nothing
        If Not GetLowerTop(col, GetRealCNO(PaperClass.GetPaperId(1, lowerFloor), PoleClass.ZCNO), top) AndAlso
           Not GetLowerTop(col, GetRealCNO(PaperClass.GetPaperId(3, lowerFloor), WallClass.QCNO), top) Then Return False
        Dim lowerHeight As Integer = PaperClass.GetFloorHeight(lowerFloor)
        Dim bottom As String = If(IsNumeric(top), CStr(CInt(top) - lowerHeight), "0")
        Dim up As String = "", down As String = "", zcd As String = ""
        LayParamClass.GetLayParam(CadObj, fno, fid, up, down, zcd)
        Dim ids(3) As Integer
        LayParamClass.Getlay_cpt_itemIds(rec.status, ids(0), ids(1), ids(2), ids(3))
        Dim itemId As Integer = LayParamClass.GetLay_cpt_itemNextId()
        Dim propId As Integer = LayParamClass.GetLay_cpt_propertyNextId()
        LayParamClass.Insertlay_cpt_item(itemId, propId, ids(1), ids(2), ids(3))
        LayParamClass.Insertlay_cpt_property(propId, 0, up, up, bottom, zcd, 0.0, 0.0, 0.0, 0.0)
        rec.status = itemId
        CadObj.EditObject(fno, fid, col, rec)
        Return True
    End Function

    ''' <summary>The top height of the first element of layer lowerFno whose box meets the box of obj.</summary>
    Private Function GetLowerTop(ByVal obj As GraphicsBlock, ByVal lowerFno As Integer, ByRef top As String) As Boolean
        Dim box As New MBRVar
        LayerObjectClass.GetMbrValue(obj, box)
        Dim fids() As Integer = Nothing
        CadObj.GetLayerObj(lowerFno, box.XMin, box.YMin, box.XMax, box.YMax, fids, True)
        If fids Is Nothing OrElse fids.Length = 0 Then Return False
        Dim down As String = "", zcd As String = ""
        top = ""
        If Not LayParamClass.GetLayParam(CadObj, lowerFno, fids(0), top, down, zcd) Then Return False
        Return True
    End Function

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Private Sub SetInitState()
        CadObj.SetTipInfo(TipType.Info, "请选择柱", "")
        Dim paperId As Integer = PaperClass.GetPaperId(1, PaperClass.Getlayerfrom(CadObj.CurPaper))
        CNOArry = New Integer() {GetRealCNO(paperId, PoleClass.ZCNO), GetRealCNO(paperId, PoleClass.ZFCNO)}
        CadObj.SetTool(ToolInfo.Normal, CNOArry, True)
        CadObj.SetCursor(CursorType.Digit)
        CadObj.ClearSelected(True)
    End Sub
End Class
