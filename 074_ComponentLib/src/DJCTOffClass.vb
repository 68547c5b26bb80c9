' Moves an independent footing by editing one of the distance dimensions drawn from its corners to
' nearby axis lines. On entry the dimensions of each footing on the footing layer are redrawn on
' the dimension layers, and picking is then limited to those layers. Clicking a dimension loads
' its current length into the shared OffLength, shows the dialog, and shifts the footing by the
' change along the dimension's direction. OffSet moves the stored centre and geometry, deletes the
' dimensions tied to that footing and redraws them with DrawLab. A dimension record's type holds
' its footing's fid, which is how a click finds its footing.
Imports CadLib
Imports Func

Public Class DJCTOffClass : Inherits DJCTClass
    ''' <summary>
    ''' Set to the picked dimension's length before the dialog opens and read again after OK; only
    ''' the difference is applied.
    ''' </summary>
    Public Shared OffLength As Double
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub Init()

        ' The temporary drawing is cleared and then rebuilt for every footing, so the dimension
        ' lengths match the current positions.
        InitLayer("临时图层")
        DeleteTempDrawing()
        '将之前删掉的轴线的标注再生成
        Dim fids() As Integer = Nothing
        CadObj.GetAllObjs(RealCTCNO, fids)
        If fids IsNot Nothing AndAlso fids.Length > 0 Then
            For j As Integer = 0 To fids.Length - 1
                DrawLab(RealCTCNO, fids(j))
            Next
        End If

        InitLayer("独立承台")
        ReDim CNOArry(1)
        CNOArry(0) = RealCTCNO : CNOArry(1) = RealCTFCNO
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(1)
        SetInitState()

    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub
    ''' <summary>
    ''' This tool draws no preview.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)

    End Sub
    '取消偏差的点
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        CadObj.GetSelectedObj()
        If CadObj.SelectFid IsNot Nothing AndAlso CadObj.SelectFid.Length > 0 Then

            Dim poleLine As New PolyLineBlock
            CadObj.GetObjValue(poleLine, GetRealCNO(TCNO), CadObj.SelectFid(0))
            ' ps(2) is a footing corner and ps(3) its foot on the axis, as laid out by
            ' DrawFourPtOff.
            OffLength = ComponentMath.CalcDistance(poleLine.ps(2), poleLine.ps(3))
            If My.Forms.SetDJCTOffDlg.ShowDialog <> Windows.Forms.DialogResult.OK Then Return
            ' Example: old length 400 and OffLength 450 after the dialog give a Dist of 50,
            ' applied along the dimension's direction; a cancelled dialog changes nothing.
            Dim Dist As Double = OffLength - ComponentMath.CalcDistance(poleLine.ps(2), poleLine.ps(3))

            Dim angle As Double = 0.0

            ' A corner on the axis gives zero length and no direction, so the direction is taken
            ' from another dimension in the same box and turned by 180; the last match in the loop
            ' wins, and angle stays 0 if there is none.
            If ComponentMath.IsSamePoint(poleLine.ps(2), poleLine.ps(3)) Then '若为与基坐标系平行，则查找另一根杆体，偏移角度保持一致
                Dim mbr As New MBRVar
                LayerObjectClass.GetMbrValue(poleLine.ps(2), poleLine.ps(3), mbr)
                Dim fids() As Integer = Nothing
                LayerObjectClass.GetObjfidsBymbr(CadObj, mbr, GetRealCNO(TCNO), fids)
                If fids Is Nothing Then Return
                For i As Integer = 0 To fids.Length - 1
                    If fids(i) <> CadObj.SelectFid(0) Then
                        Dim poleLine1 As New PolyLineBlock
                        CadObj.GetObjValue(poleLine1, GetRealCNO(TCNO), fids(i))
                        angle = ComponentMath.GetLineAngle(poleLine1.ps(2), poleLine1.ps(3))
                        angle += 180
                    End If
                Next
            Else
                angle = ComponentMath.GetLineAngle(poleLine.ps(2), poleLine.ps(3))
            End If
            CadObj.NewStep()
            OffSet(CadObj.SelectFid(0), Dist, angle)
            SetInitState()
            CadObj.Repaint(1)
        End If

    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)

        ResetState()

    End Sub

    Public Overrides Sub Leave()

        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)

    End Sub

    ''' <summary>
    ''' The dimension's Rec.type is the footing fid: the footing's centre and outline move Dist
    ''' along Angle, point by point or as a union, and then its dimensions are rebuilt.
    ''' </summary>
    Private Sub OffSet(ByVal fid As Integer, ByVal Dist As Double, ByVal Angle As Double)
        Dim Rec As New GraphyRec
        CadObj.GetRecByfid(GetRealCNO(TCNO), fid, Rec)

        Dim cpty As Double = 0.0, cptx As Double = 0.0, ratoto As Double = 0.0, pro As Double = 0.0
        ' Returns before any change when the footing's pole parameters cannot be read.
        If Not LayParamClass.GetPoleParam(CadObj, RealCTCNO, Rec.type, cpty, cptx, ratoto, pro) Then Return

        Dim pt As New PointDouble(cpty, cptx)
        pt = ComponentMath.GetExtendPt(pt, Angle, Dist)
        Dim status As Integer = LayParamClass.EditPoleParam(CadObj, RealCTCNO, Rec.type, pt.X, pt.Y, ratoto, pro)
        Dim graphy As GraphicsBlock = Nothing
        graphy = CadObj.GetObjValue(RealCTCNO, Rec.type)
        If graphy Is Nothing Then Return
        If TypeOf graphy Is PolyLineBlock Then '点线图形
            Dim PtArray(CType(graphy, PolyLineBlock).ps.Length - 1) As PointDouble
            For i As Integer = 0 To CType(graphy, PolyLineBlock).ps.Length - 1
                PtArray(i) = ComponentMath.GetExtendPt(CType(graphy, PolyLineBlock).ps(i), Angle, Dist)
            Next
            EditDJCT(Rec.type, PtArray, status)
        ElseIf TypeOf graphy Is UnionBlock Then '面状地物
            Dim tunion As UnionBlock = CType(graphy, UnionBlock)
            Dim movedUnion As GraphicsBlock = ZDYAreaClass.MoveUnionObj(tunion, Angle, Dist)
            EditUnionDJCT(Rec.type, movedUnion, status)
        End If

        Dim fids() As Integer = Nothing
        ' Each dimension whose field 2 equals the footing fid is removed from both the line and
        ' text layers; each label shares its line's fid, so one id deletes both.
        CadObj.GetFidsByField(GetRealCNO(TCNO), fids, 2, Rec.type)
        If fids IsNot Nothing Then
            For i As Integer = 0 To fids.Length - 1
                CadObj.DeleteObject(GetRealCNO(TCNO), fids(i))
                CadObj.DeleteObject(GetRealCNO(TFCNO), fids(i))
            Next
        End If

        '将轴线的标注再生成
        DrawLab(RealCTCNO, Rec.type)

    End Sub
    ''' <summary>
    ''' Dimensions a footing against at most two axis directions: the first polyline axis in the
    ''' footing's bounding box, then the first later one whose folded direction differs by more than
    ''' 0.1 degree.
    ''' </summary>
    Public Sub DrawLab(ByVal fno As Integer, ByVal fid As Integer)
        Dim axesFno As Integer = PaperClass.GetAxesPaperId(CadObj.CurPaper)
        Dim axesFno1 As Integer = GetRealCNO(axesFno, AxesClass.FNO)
        Dim fourPs() As PointDouble = Nothing
        If Not CalDJCTFourPs(fno, fid, fourPs) Then Return
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(fourPs, mbr)
        Dim fids() As Integer = Nothing
        LayerObjectClass.GetObjfidsBymbr(CadObj, mbr, axesFno1, fids)
        If fids Is Nothing Then Return
        For j As Integer = 0 To fids.Length - 1
            Dim graphy As GraphicsBlock = Nothing
            graphy = CadObj.GetObjValue(axesFno1, fids(j)) '纵向轴线
            If graphy Is Nothing Then Continue For
            If TypeOf graphy Is PolyLineBlock Then
                Dim ps(1) As PointDouble
                ps = CType(graphy, PolyLineBlock).ps
                Dim angle As Double = ComponentMath.GetLineAngle(ps(0), ps(1))
                ' Folding into [0,180) makes opposite directions compare equal: an axis at 270
                ' counts as 90.
                If angle >= 180 Then angle -= 180
                DrawFourPtOff(fourPs, angle, ps, fid)
                For k As Integer = j + 1 To fids.Length - 1
                    graphy = CadObj.GetObjValue(axesFno1, fids(k))
                    If graphy Is Nothing Then Continue For
                    If TypeOf graphy Is PolyLineBlock Then
                        ps = CType(graphy, PolyLineBlock).ps
                        Dim angle1 As Double = ComponentMath.GetLineAngle(ps(0), ps(1))
                        If angle1 >= 180 Then angle1 -= 180
                        If Math.Abs(angle1 - angle) > 0.1 Then
                            DrawFourPtOff(fourPs, angle1, ps, fid)
                            Exit For
                        End If
                    End If
                Next
                Exit For
            End If
        Next


    End Sub
    ''' <summary>
    ''' Projects each corner onto the axis line, sorts the projections and returns the midpoint of
    ''' the two middle ones, which gives the footing's centre as seen along that axis.
    ''' </summary>
    Private Function OffPt(ByVal fourPs() As PointDouble, ByVal pt1 As PointDouble, _
                           ByVal pt2 As PointDouble) As PointDouble
        If fourPs Is Nothing Then Return Nothing
        Dim Ps(fourPs.Length - 1) As PointDouble
        For i As Integer = 0 To fourPs.Length - 1
            Ps(i) = ComponentMath.NormalLineInterSect(fourPs(i), pt1, pt2)
        Next
        OrderFourPs(Ps)
        Dim pt As New PointDouble
        pt.X = (Ps(1).X + Ps(2).X) / 2
        pt.Y = (Ps(1).Y + Ps(2).Y) / 2
        Return pt
    End Function
    '将图形的四个点顺序由大到小排列 
    Private Sub OrderFourPs(ByRef FourPs() As PointDouble)
        ' When the first two points' Y values are within 0.5, the points are treated as a
        ' horizontal run and sorted by X descending; otherwise they are sorted by Y descending.
        If Math.Abs(FourPs(0).Y - FourPs(1).Y) < 0.5 Then
            For i As Integer = 0 To FourPs.Length - 2
                For j As Integer = i + 1 To FourPs.Length - 1
                    If FourPs(i).X < FourPs(j).X Then
                        Dim pt As New PointDouble
                        pt = FourPs(j)
                        FourPs(j) = FourPs(i)
                        FourPs(i) = pt
                    End If
                Next
            Next
        Else
            For i As Integer = 0 To FourPs.Length - 2
                For j As Integer = i + 1 To FourPs.Length - 1
                    If FourPs(i).Y < FourPs(j).Y Then
                        Dim pt As New PointDouble
                        pt = FourPs(j)
                        FourPs(j) = FourPs(i)
                        FourPs(i) = pt
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' For each corner, builds a six-point polyline: a 25-unit tick along the axis at the corner
    ''' (ps(0), ps(1)), the corner ps(2), its foot on the axis ps(3), and a tick at the foot (ps(4),
    ''' ps(5)).
    ''' </summary>
    Private Sub DrawFourPtOff(ByVal fourPs() As PointDouble, ByVal AxesAngle As Double, ByVal linePs() As PointDouble, ByVal fid As Integer)
        Dim pt1 As PointDouble = OffPt(fourPs, linePs(0), linePs(1))
        Dim GraphyRec As New GraphyRec
        GraphyRec.type = fid
        For i As Integer = 0 To fourPs.Length - 1
            Dim ps(5) As PointDouble
            ps(2) = fourPs(i)
            ps(3) = ComponentMath.NormalLineInterSect(ps(2), linePs(0), linePs(1))
            ps(0) = ComponentMath.GetExtendPt(ps(2), AxesAngle + 180, 25.0) : ps(1) = ComponentMath.GetExtendPt(ps(2), AxesAngle, 25.0)
            ps(4) = ComponentMath.GetExtendPt(ps(3), AxesAngle + 180, 25.0) : ps(5) = ComponentMath.GetExtendPt(ps(3), AxesAngle, 25.0)
            Dim Angle As Double = ComponentMath.GetLineAngle(ps(3), pt1)

            ' The shift uses the axis direction that points from the foot toward the projected
            ' midpoint, within 0.5 degrees; otherwise it uses the reverse.
            If Math.Abs(Angle - ComponentMath.GetLineAngle(linePs(0), linePs(1))) < 0.5 Then
                Angle = ComponentMath.GetLineAngle(linePs(0), linePs(1))
            Else
                Angle = ComponentMath.GetLineAngle(linePs(1), linePs(0))
            End If

            For j As Integer = 0 To ps.Length - 1
                ' All six points move 100 units the same way, so the corner-to-foot length is
                ' unchanged.
                ps(j) = ComponentMath.GetExtendPt(ps(j), Angle, 100.0)
            Next
            ' Each dimension gets a new fid, while its type records the footing fid, the link that
            ' OffSet and LeftClick depend on.
            GraphyRec.fid = ProjFid.NextVal
            AddLines(GetRealCNO(TCNO), GraphyRec, CadObj, ps)
            ' CInt rounds half to even, so 412.5 is labelled 412.
            Dim Dist As Integer = CInt(ComponentMath.CalcDistance(ps(2), ps(3)))
            OffFont(GetRealCNO(TFCNO), GraphyRec.fid, fid, CadObj, ps(2), ps(3), CStr(Dist))
        Next


    End Sub
    Private Sub OffFont(ByVal fno As Integer, ByVal fid As Integer, ByVal Type As Integer, ByVal CadObj As CadCore, _
                        ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal caption As String)
        Dim rec As New GraphyRec
        Dim font As New TextObjectBlock
        ' Text size is fixed at 80, and CalcLabPos places it 50 units off the line.
        font.TextSize = 80
        rec.type = Type : rec.fid = fid : rec.caption = caption : font.TextStr = caption
        CalcLabPos(font, pt1, pt2, 50)
        CadObj.AppendObject(fno, font, rec)
    End Sub
    ''' <summary>
    ''' Refreshes a moved point-line footing: reloads its record, sets the new status, rewrites the
    ''' lines and puts the type-name label at the new label point.
    ''' </summary>
    Private Sub EditDJCT(ByVal fid As Integer, ByVal Ps() As PointDouble, ByVal status As Integer)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(RealCTCNO, fid, rec)
        rec.status = status
        EditLines(RealCTCNO, rec, CadObj, Ps)
        Dim pt As PointDouble = GetLabPt(Ps)
        EditFont(RealCTFCNO, fid, rec.type, CadObj, pt, pt, DBOperationClass.GetNameByType(rec.type))
    End Sub

    ''' <summary>
    ''' Does the same for area footings held as a union block, taking the label point from the
    ''' union.
    ''' </summary>
    Public Sub EditUnionDJCT(ByVal fid As Integer, ByVal graphy As GraphicsBlock, ByVal status As Integer)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(RealCTCNO, fid, rec)
        rec.status = status
        EditGraphy(graphy, RealCTCNO, fid, rec)
        Dim pt As PointDouble = GetLabPt(CType(graphy, UnionBlock))
        EditFont(RealCTFCNO, fid, rec.type, CadObj, pt, pt, DBOperationClass.GetNameByType(rec.type))
    End Sub
    Private Sub SetInitState()

        ReDim CNOArry(1)
        ' Picking is limited to the dimension layers, so a click returns a dimension rather than a
        ' footing.
        CNOArry(0) = GetRealCNO(TCNO) : CNOArry(1) = GetRealCNO(TFCNO)
        CadObj.SetTool(CAD_TOOL_POINT, CNOArry, True)
        CadObj.SetTipInfo(TIP_TYPE_OPER, "请选择偏心独基承台", "")
        CadObj.SetStatusTip("请选择偏心独基承台")
        CadObj.SetCursor(CUR_TYPENORMAL)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)

    End Sub


End Class
