' Tilts selected slab boards by turning three support-point heights into a slope angle and writing
' that angle back as tip-board parameters. With style 1, a right-click collects each board's
' outline vertices, merges shared ones and numbers them on the temporary layer, then opens
' TipBoardDlg. The dialog calls OkEvent with heights and check flags, and each board with exactly
' three checked vertices is edited. With style 2, the user selects boards, right-clicks, then
' alternates picking a point in LeftClick and typing its height in TextEnter until there are three
' pairs; all selected boards are then edited at once. Both paths fill SupportPs and
' SupportPtHeight, go through GetTipBoardAngle and EditBoard, and return to SetInitState.
Imports CadLib.CadOper
Imports CadLib
Imports Func
Imports Microsoft.VisualBasic

Public Class SetTipBoardClass
    Inherits BoardClass


    ''' <summary>
    ''' Mode read by the handlers: 1 for the dialog-driven vertex path, 2 for the pick-and-type
    ''' path. With any other value, OkEvent, RightClick, LeftClick and TextEnter do nothing. It is
    ''' Shared, so one value holds across instances, and Init reads it after tipBoardTypeDlg closes.
    ''' </summary>
    Public Shared style As Integer = 0

#Region "模块中用到的成员变量"
    ''' <summary>
    ''' Style 2: True once boards are selected and a right-click has switched to point picking; a
    ''' second right-click then resets.
    ''' </summary>
    Private RightFlag As Boolean = False
    ''' <summary>
    ''' Style 2: True once the height for the latest picked point has been typed, which lets
    ''' LeftClick accept the next point; it is cleared again when that point is taken.
    ''' </summary>
    Private LeftFlag As Boolean = False
    ''' <summary>
    ''' Support points and their heights are parallel arrays, so index i of one matches index i of
    ''' the other; sort and GetTipBoardAngle reorder and rewrite them in place.
    ''' </summary>
    Private SupportPs() As PointDouble = Nothing
    Private SupportPtHeight() As Integer = Nothing
    ''' <summary>
    ''' Style 1: for each board, a Collection of indices into DPts for its vertices. It is keyed by
    ''' fid and filled in the same order as Selefids, so position i in both refers to the same
    ''' board.
    ''' </summary>
    Private SelefidsCol As New Collection
    Private Selefids As New Collection
    ''' <summary>
    ''' Style 1: True once the vertex dialog has been opened, so the next right-click resets instead
    ''' of opening another.
    ''' </summary>
    Private DlgOK As Boolean = False
    ''' <summary>
    ''' Style 1: distinct vertices of all processed boards; the heights and check flags from the
    ''' dialog are indexed the same way.
    ''' </summary>
    Private DPts() As PointDouble = Nothing
#End Region


    ''' <summary>
    ''' Callback for the style 1 dialog: Heights and Checks are indexed like DPts, and each board
    ''' takes the heights of its own checked vertices.
    ''' </summary>
    Public Sub OkEvent(ByVal Heights() As Integer, ByVal Checks() As Integer)


        If style = 1 Then
            ' No usable board was collected, so only the tool is reset.
            If SelefidsCol Is Nothing OrElse SelefidsCol.Count = 0 Then
                '设置初始状态
                SetInitState()
                Return
            End If
            CadObj.NewStep()
            ' SelefidsCol and Selefids were filled together, so Selefids(i) is the board whose
            ' vertex indices are in col.
            For i As Integer = 1 To SelefidsCol.Count
                Dim col As Collection = SelefidsCol(i)
                '判断是否高度数等于3
                If col Is Nothing OrElse col.Count < 3 Then Continue For
                Dim ThreeHeights() As Integer = Nothing
                Dim ThreePts() As PointDouble = Nothing
                ' A board without exactly three checked vertices is skipped and left unchanged.
                If Not GetThreePtHeight(col, Heights, Checks, DPts, ThreeHeights, ThreePts) Then Continue For
                ' The shared fields are loaded because GetTipBoardAngle and EditBoard read them
                ' instead of taking arguments.
                SupportPtHeight = ThreeHeights
                SupportPs = ThreePts
                Dim angle As Double = GetTipBoardAngle()
                ' -1 marks equal heights or collinear points; such a board is left untouched.
                If angle = -1 Then Continue For


                ' Angles within 0.1 degree of zero count as flat, and no parameters are written.
                If Math.Abs(angle - 0) > 0.1 Then
                    EditBoard(Selefids(i), SupportPs(0), SupportPs(1), SupportPs(2), angle)
                End If
                DeleteTempDrawing()
                CadObj.Repaint(1)
            Next
            SetInitState()
            DeleteTempDrawing()
            CadObj.Repaint(1)
        End If
    End Sub

    ''' <summary>
    ''' Walks a board's vertex indices in stored order and keeps those whose check flag is nonzero,
    ''' growing both outputs by one each time. A fourth checked vertex returns False, and so does
    ''' ending with fewer than three. The outputs must arrive as Nothing, because the first hit
    ''' tests for that. Example: indices 0,1,2,3 with checks 1,0,1,1 yield the points and heights of
    ''' vertices 0, 2 and 3.
    ''' </summary>
    Private Function GetThreePtHeight(ByVal col As Collection, ByVal Heights() As Integer, ByVal Checks() As Integer, ByVal DPts() As PointDouble, _
                                     ByRef ThreeHeights() As Integer, ByRef ThreePts() As PointDouble) As Boolean
        '获取某一个板的三个标高值
        If col Is Nothing OrElse col.Count < 3 Then Return False

        For i As Integer = 1 To col.Count
            Dim Index As Integer = col(i)
            If Checks(Index) = 0 Then Continue For
            If ThreeHeights Is Nothing Then
                ReDim ThreeHeights(0)
                ReDim ThreePts(0)
            Else
                If ThreeHeights.Length >= 3 Then Return False
                ReDim Preserve ThreeHeights(ThreeHeights.Length)
                ReDim Preserve ThreePts(ThreePts.Length)
            End If


            ThreePts(ThreePts.Length - 1) = DPts(Index)
            ThreeHeights(ThreeHeights.Length - 1) = Heights(Index)


        Next
        If ThreeHeights Is Nothing OrElse ThreeHeights.Length <> 3 Then Return False
        Return True

    End Function

    ''' <summary>
    ''' If the type dialog is cancelled, the command ends through KeyPress. Otherwise the temporary
    ''' layer is prepared, and style decides whether to show the height-type dialog, which TextEnter
    ''' later reads.
    ''' </summary>
    Public Overrides Sub Init()
        Dim dlg As New tipBoardTypeDlg
        If dlg.ShowDialog <> DialogResult.OK Then KeyPress(23) : Return
        InitLayer("临时图层")
        SetInitState()
        If style = 2 Then
            HeightTypeDlg.Show()
        End If
    End Sub

    ''' <summary>
    ''' Returns to board selection, with single-pick limited to the two board classes. Every per-run
    ''' field is cleared, so the next run starts with no points, no heights and no vertex lists.
    ''' </summary>
    Private Sub SetInitState()
        ReDim CNOArry(1)
        CNOArry(0) = RealPBCNO
        CNOArry(1) = RealPBFCNO
        CadObj.SetTool(ToolInfo.SelSingle, CNOArry, True)
        CadObj.SetTipInfo(TipType.Mid, "请选择板", "")
        CadObj.SetStatusTip("请选择板")
        CadObj.SetCursor(CursorType.Pick)
        CadObj.ResetTracePS()
        RightFlag = False
        LeftFlag = False
        SupportPs = Nothing
        SupportPtHeight = Nothing
        CadObj.ClearSelected(True)
        SelefidsCol = New Collection
        Selefids = New Collection
        DPts = Nothing
        DlgOK = False

    End Sub

    ''' <summary>
    ''' Absolute input has the floor elevation subtracted and the difference multiplied by 1000, so
    ''' 3.6 on a floor at 3.0 gives 600. Relative input is taken as typed. Non-numeric text is
    ''' ignored.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If Not IsNumeric(Value1) Then Exit Sub
        '支撑点只设置旋转方向上的边的与结构面的标高
        If style = 2 Then
            ' A height is taken only after a point has been picked and only while there are fewer
            ' heights than points, so typing twice for one point is ignored.
            If SupportPs Is Nothing Then Return
            If SupportPtHeight IsNot Nothing AndAlso SupportPtHeight.Length >= SupportPs.Length Then Return
            If SupportPtHeight Is Nothing Then
                ReDim SupportPtHeight(0)
                Dim Height As Integer = 0
                If Not HeightTypeDlg.IsxdHeight Then
                    Dim ldmbg As Double = PaperClass.GetfloorLDMBG(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper))
                    Height = CDbl(Value1) * 1000 - ldmbg * 1000
                Else
                    Height = CInt(Value1)
                End If

                SupportPtHeight(0) = Height
                ' Setting LeftFlag is what lets LeftClick accept the second point.
                LeftFlag = True
                CadObj.SetTool(ToolInfo.LineTracking, Nothing, True)
                CadObj.SetTipInfo(TipType.Mid, "请选择要设置标高的第二个支撑点：", "")
            Else
                Dim Height As Integer = 0
                If Not HeightTypeDlg.IsxdHeight Then
                    Dim ldmbg As Double = PaperClass.GetfloorLDMBG(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper))
                    Height = CDbl(Value1) * 1000 - ldmbg * 1000
                Else
                    Height = CInt(Value1)
                End If
                ReDim Preserve SupportPtHeight(SupportPtHeight.Length)
                SupportPtHeight(SupportPtHeight.Length - 1) = Height
                CadObj.SetTipInfo(TipType.Mid, "请选择要设置标高的第三个支撑点：", "")
                LeftFlag = True
                ' With three heights, the angle is computed and applied to every board still
                ' selected, and the tool returns to board selection. A -1 angle also resets,
                ' without editing.
                If SupportPtHeight.Length > 2 Then
                    DeleteTempDrawing()
                    CadObj.NewStep()
                    Dim angle As Double = GetTipBoardAngle()
                    If angle = -1 Then CadObj.Repaint(1) : SetInitState() : Return
                    If Math.Abs(angle - 0) > 0.1 Then
                        For i As Integer = 0 To CadObj.SelectFid.Length - 1
                            EditBoard(CadObj.SelectFid(i), SupportPs(0), SupportPs(1), SupportPs(2), angle)
                        Next
                    End If
                    CadObj.Repaint(1)
                    SetInitState()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gathers the outline vertices of each board that has tip-board parameters into AllPts,
    ''' merging points that IsSamePoint treats as equal, and records the indices of each board's
    ''' vertices. A new vertex gets its height from GetCPTHeightByTipboard on the board where it is
    ''' first met, so a shared vertex keeps that board's value. Each distinct vertex then gets a
    ''' fresh fid and a marker numbered from 1; those fids are returned in Dptfids.
    ''' </summary>
    Private Sub DrawBoardPt(ByVal fno As Integer, ByVal fids() As Integer, ByRef AllPts() As PointDouble, ByRef Heights() As Integer, ByRef Dptfids() As Integer)
        If fids Is Nothing Then Return

        AllPts = Nothing
        For i As Integer = 0 To fids.Length - 1
            Dim gb As GraphicsBlock = CadObj.GetObjValue(fno, fids(i))
            If gb Is Nothing Then Continue For
            Dim thePTS() As PointDouble = Nothing
            LayerObjectClass.GraphyTransPs(gb, thePTS)
            '获取板的标高线，
            Dim BasePT1 As New PointDouble, BasePT2 As New PointDouble, Height1 As Double = 0, Height2 As Double = 0
            ' A board without tip-board parameters gets no vertex list and appears in neither
            ' SelefidsCol nor Selefids.
            If Not LayParamClass.GetTipBaordParam(CadObj, fno, fids(i), BasePT1, BasePT2, Height1, Height2) Then Continue For

            Dim col As New Collection
            ' Keys are the fid, so a fid may appear only once in fids; Collection.Add throws on a
            ' repeated key.
            SelefidsCol.Add(col, fids(i))
            Selefids.Add(fids(i), fids(i))
            ' Every outline point except the last one is taken.
            For j As Integer = 0 To thePTS.Length - 2
                '必须要判断
                If AllPts Is Nothing Then
                    col.Add(0)
                    ReDim AllPts(0)
                    AllPts(0) = thePTS(j)
                    ReDim Heights(0)
                    Heights(0) = ComponentMath.GetCPTHeightByTipboard(AllPts(0), BasePT1, BasePT2, Height1, Height2)
                Else
                    ' Linear search for an equal point; if k reaches AllPts.Length, none was found
                    ' and the vertex is new.
                    Dim k As Integer = 0
                    For k = 0 To AllPts.Length - 1
                        If ComponentMath.IsSamePoint(AllPts(k), thePTS(j)) Then Exit For
                    Next

                    If k >= AllPts.Length Then
                        ReDim Preserve AllPts(AllPts.Length)
                        AllPts(AllPts.Length - 1) = thePTS(j)
                        col.Add(AllPts.Length - 1)
                        ReDim Preserve Heights(Heights.Length)
                        Heights(Heights.Length - 1) = ComponentMath.GetCPTHeightByTipboard(AllPts(AllPts.Length - 1), BasePT1, BasePT2, Height1, Height2)
                    Else
                        ' For a shared vertex, only its existing index is recorded and its height
                        ' is not recomputed.
                        col.Add(k)
                    End If
                End If

            Next


        Next


        If AllPts IsNot Nothing Then
            ReDim Dptfids(AllPts.Length - 1)

            For i As Integer = 0 To AllPts.Length - 1
                ' Marker i is labelled i+1, so the numbers shown start at 1 while the indices
                ' start at 0.
                Dim fid As Integer = ProjFid.NextVal
                Dptfids(i) = fid
                TempDrawing(AllPts(i), i + 1, fid)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Style 1: the first right-click builds the vertex data and opens the dialog without blocking;
    ''' the results come back through OkEvent.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 1 Then
            If Not DlgOK Then
                DlgOK = True
                Dim Selectfids() As Integer = Nothing
                FilterFid(CadObj.SelectFid, Selectfids)
                If Selectfids Is Nothing Then Return
                Dim Allheights() As Integer = Nothing
                Dim Checks() As Integer = Nothing
                ' The last output of DrawBoardPt, the marker fids, lands in Checks and is passed
                ' to the dialog in that slot.
                DrawBoardPt(Me.RealPBCNO, Selectfids, DPts, Allheights, Checks)

                Dim dlg As New TipBoardDlg
                dlg.floorfrom = PaperClass.Getlayerfrom(CadObj.CurPaper)
                dlg.InitData(CadObj, Allheights, Checks, GetRealCNO(TCNO), Me)
                dlg.Show()
                CadObj.Repaint(1)
            Else
                KeyPress(27)
            End If
        ElseIf style = 2 Then
            If Not RightFlag Then
                ' A right-click without a selection ends the command.
                If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length = 0 Then KeyPress(Nothing) : Return
                CadObj.SetTipInfo(TipType.Mid, "请选择要设置标高的第一个支撑点：", "")
                ' Switches from selection to point tracking for the three support points.
                CadObj.SetTool(ToolInfo.LineTracking, Nothing, True)
                RightFlag = True
            Else
                KeyPress(27)
            End If
        End If
    End Sub


    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 1 Then
            CadObj.GetSelectedObj()
        ElseIf style = 2 Then
            If Not RightFlag Then
                CadObj.GetSelectedObj()

            Else
                ' The first point is accepted at once; later points only once LeftFlag shows the
                ' previous height was typed, so points and heights alternate.
                If SupportPs Is Nothing Then
                    '第一个点
                    ReDim SupportPs(0)
                    SupportPs(0) = CadObj.TraceReal(0)
                    MyBase.TempDrawing(SupportPs(0))
                    CadObj.Repaint(1)
                    CadObj.ResetTracePS()
                    CadObj.SetTipInfo(TipType.Right, "请输入标高", "")
                ElseIf LeftFlag Then
                    If SupportPs.Length = 1 Then
                        '第二个点
                        ReDim Preserve SupportPs(1)
                        SupportPs(1) = CadObj.TraceReal(0)
                        LeftFlag = False
                        MyBase.TempDrawing(SupportPs(1))
                        CadObj.Repaint(1)
                        CadObj.ResetTracePS()
                        CadObj.SetTipInfo(TipType.Right, "请输入标高", "")
                    ElseIf SupportPs.Length = 2 Then
                        '第三个点
                        ReDim Preserve SupportPs(2)
                        SupportPs(2) = CadObj.TraceReal(0)
                        LeftFlag = False
                        MyBase.TempDrawing(SupportPs(2))
                        CadObj.SetTipInfo(TipType.Right, "请输入标高", "")
                        CadObj.Repaint(1)
                        CadObj.ResetTracePS()
                    End If
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Every key, including the codes used internally (23, 27, Nothing), goes to ResetState.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()

    End Sub
    ''' <summary>
    ''' The height-type dialog is closed and the numbered markers are removed before state is
    ''' cleared, so nothing from this tool remains on screen.
    ''' </summary>
    Public Overrides Sub Leave()
        HeightTypeDlg.Close()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    '计算三角形的旋转角度
    Private Function GetTipBoardAngle() As Double
        ' After sorting, the lowest height is at index 0 and the highest at index 2, each carrying
        ' its point along. If the lowest equals the highest, all three are equal: the board is
        ' flat and -1 is returned.
        sort(SupportPtHeight, SupportPs)
        If SupportPtHeight(0) = SupportPtHeight(2) Then Return -1
        '计算第一个点和第二个点之间的高度差

        Dim Distance1 As Integer = SupportPtHeight(1) - SupportPtHeight(0)
        Dim Distance2 As Integer = SupportPtHeight(2) - SupportPtHeight(1)
        ' The two upper points share a height, so the run is the distance from the lowest point to
        ' the line through them, and the rise is Distance1. Example: heights 0, 600, 600 with a
        ' distance of 3000 give atan(0.2), about 11.31 degrees. A zero distance means the points
        ' are collinear, and -1 is returned.
        If Distance2 = 0 Then

            Dim PtOne As PointDouble = ComponentMath.NormalLineInterSect(SupportPs(0), SupportPs(1), SupportPs(2))
            Dim one As Double = ComponentMath.GetPtToLine(SupportPs(1), SupportPs(2), SupportPs(0))
            If one = 0 Then
                MsgBox("支撑点不能再一条直线上！")
                Return -1
            End If
            ' Both branches rewrite SupportPs(1), so callers get the moved point, not the picked
            ' one, afterwards.
            SupportPs(1) = PtOne

            Return Math.Atan(Distance1 / one) * 180 / Math.PI
        Else
            ' Otherwise, the length from the middle point to the highest is scaled by
            ' Distance1/Distance2, the extra run at the same slope needed to drop a further
            ' Distance1, and the middle point is moved along that line by the amount rounded by
            ' CInt. Example: heights 0, 300, 600 and a length of 2000 give 300/600*2000 = 1000.
            Dim one As Double = CDbl(ComponentMath.CalcDistance(SupportPs(1), SupportPs(2)))
            one = Distance1 / Distance2 * one
            SupportPs(1) = ComponentMath.GetExtendPt(SupportPs(2), SupportPs(1), CInt(one))

            Dim twoPTAngle As Double = ComponentMath.GetTowLinesAngle(SupportPs(2), SupportPs(0), SupportPs(1))
            If Math.Abs(twoPTAngle - 180) < 0.1 Or Math.Abs(twoPTAngle - 0) < 0.1 Then
                ' 提示不能一条在直线上
                MsgBox("支撑点不能再一条直线上！")
                Return -1
            End If
            ' Folding angles above 180 keeps the sine below positive.
            If twoPTAngle > 180 Then twoPTAngle = 360 - twoPTAngle

            ' tt, the sine times the length from the highest point to the moved middle point, is
            ' the run over which the whole rise Distance1 + Distance2 is taken.
            Dim tt As Double = CDbl(ComponentMath.CalcDistance(SupportPs(2), SupportPs(1)))
            tt = Math.Sin(twoPTAngle / 180 * Math.PI) * tt
            ' SupportPs(1) is replaced again, by a point 1000 from the lowest point at 90 degrees
            ' to the direction EnsurEddyAngle returns; EditBoard uses it as its second point.
            Dim xx As PointDouble = ComponentMath.GetExtendPt(SupportPs(0), ComponentMath.EnsurEddyAngle(SupportPs(0), SupportPs(1), SupportPs(2)) + 90, 1000)
            SupportPs(1) = xx
            Return Math.Atan((Distance1 + Distance2) / tt) * 180 / Math.PI
        End If
    End Function

    ''' <summary>
    ''' Exchange sort, ascending by height, that swaps the matching point each time so that height
    ''' and point stay paired. Both arrays must be the same length. Example: heights 600, 0, 300
    ''' become 0, 300, 600, with their points moved the same way.
    ''' </summary>
    Private Sub sort(ByRef ps() As Integer, ByRef pt() As PointDouble)
        Dim temp As Integer = ps(0)
        Dim tempPt As PointDouble = pt(0)
        Dim i, j As Integer
        For i = 0 To ps.Length - 2
            For j = i + 1 To ps.Length - 1
                If ps(i) > ps(j) Then
                    temp = ps(j)
                    tempPt = pt(j)
                    ps(j) = ps(i)
                    pt(j) = pt(i)
                    ps(i) = temp
                    pt(i) = tempPt
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes the tip parameters from the first two support points, the angle and the lowest
    ''' height, which is SupportPtHeight(0) after sorting. The returned status is stored on the
    ''' board's record, and the record is committed.
    ''' </summary>
    Private Sub EditBoard(ByVal fid As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pt3 As PointDouble, ByVal angle As Double)
        Dim height As Integer = SupportPtHeight(0)
        Dim status As Integer = LayParamClass.ApendTipBoardPapram(CadObj, RealPBCNO, fid, pt1, pt2, angle, height)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(RealPBCNO, fid, rec)
        rec.status = status
        Dim gb As GraphicsBlock = CadObj.GetObjValue(RealPBCNO, fid)
        CadObj.EditObject(RealPBCNO, fid, gb, rec)
        '修改板的颜色与图案
        CadObj.SetGraphyColor(RealPBCNO, fid, 2)
        CadObj.SetGraphyPattern(RealPBCNO, fid, 2)


    End Sub

    ''' <summary>
    ''' Draws a vertex marker: caption text of size 550 on the text class, and a circle of radius
    ''' 250 around Origin on the TFCNO class. Both use the same record, so they share fid and
    ''' caption.
    ''' </summary>
    Public Sub TempDrawing(ByVal Origin As PointDouble, ByVal caption As String, ByVal fid As Integer)
        Dim rec As New GraphyRec
        Dim text As New TextObjectBlock
        text.TextSize = 550
        text.TextStr = caption
        CalcLabPos(text, Origin, Origin, 0)
        rec.fid = fid
        rec.caption = caption
        CadObj.AppendObject(GetRealCNO(TCNO), text, rec)


        Dim Col As New EllipseBlock
        Col.DblMbr.XMin = Origin.X - 250
        Col.DblMbr.YMin = Origin.Y - 250
        Col.DblMbr.XMax = Origin.X + 250
        Col.DblMbr.YMax = Origin.Y + 250
        CadObj.AppendObject(GetRealCNO(TFCNO), Col, rec)
    End Sub
End Class
