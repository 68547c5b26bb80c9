' Sets a slope on a selected roof decoration from three support points and their heights. The user
' first clicks roof components into the selection, then right-clicks to switch to point picking.
' After that, each left click records a support point and draws a marker, and TextEnter takes that
' point's height; leftFlag makes points and heights alternate. On the third height,
' GetTipBoardAngle sorts the points by height and derives the slope angle and a point pair, which
' EditTipHome stores as new parameter records linked to the component. SetInitState clears all of
' this state, so each finish or failure restarts from selection.
Option Strict On
Option Explicit On

Imports System.Math
Imports CadLib
Imports Func

Public Class SetTipHomeClass
    Inherits DecorateClass
    ''' <summary>
    ''' False while components are being selected; true once a right click has switched to point
    ''' picking.
    ''' </summary>
    Dim RightFlag As Boolean = False
    ''' <summary>
    ''' Set after a height is entered and cleared when the next point is taken, so LeftClick accepts
    ''' a second or third point only after the previous point has its height.
    ''' </summary>
    Dim leftFlag As Boolean = False
    ''' <summary>
    ''' Support points and their heights, kept index-aligned and at most three long; sort reorders
    ''' both arrays together.
    ''' </summary>
    Dim SupportPs() As PointDouble = Nothing
    Dim SupportPtHeight() As Integer = Nothing

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Public Overrides Sub Init()
        InitLayer("临时图层")
        SetInitState()
        ' Shown modeless so it stays open while picking; TextEnter reads its IsxdHeight choice and
        ' Leave closes it.
        HeightTypeDlg.Show()
        CadObj.Repaint(1)
    End Sub

    Private Sub SetInitState()
        CadObj.SetTipInfo(TipType.eInputData, "请选择屋面构件", "")
        CadObj.SetStatusTip("请选择屋面构件")

        CadObj.SetTool(ToolInfo.eGraphySelect, Nothing, True)
        CadObj.SetCursor(CursorType.eSelect)
        CadObj.ResetTracePS()
        RightFlag = False
        leftFlag = False
        SupportPs = Nothing
        SupportPtHeight = Nothing

        CadObj.ClearSelected(True)

        Dim PaperIds() As Integer = Nothing
        PaperClass.CalPaperIds(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper), PaperIds)
        LayerVisibleClass.SetfloorLayerUnVisible(g_db, CadObj, PaperIds)

        '添加可见图层
        ReDim PenCodes(1)
        PenCodes(0) = 13
        PenCodes(1) = 14
        SetVisible(PenCodes)

        '设置墙体可见
        SetWallVisible()

        SetTempVisible()
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If Not IsNumeric(Value1) Then Exit Sub
        If SupportPs Is Nothing Then Exit Sub
        ' Ignores a height once every recorded point already has one, so a point cannot get two
        ' heights.
        If SupportPtHeight IsNot Nothing AndAlso SupportPtHeight.Length >= SupportPs.Length Then Exit Sub
        If SupportPtHeight Is Nothing Then

            ReDim SupportPtHeight(0)
            Dim Height As Integer = 0
            ' Without IsxdHeight the entry is an absolute level: the floor level is subtracted and
            ' the difference scaled by 1000, so 3.5 on a floor at 3.0 gives 500. With IsxdHeight,
            ' the entry is used as an integer unchanged.
            If HeightTypeDlg.IsxdHeight = False Then
                Dim decoHight = PaperClass.GetfloorLDMBG(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper))
                Height = CInt(CDbl(Value1) * 1000 - decoHight * 1000)
            Else
                Height = CInt(Value1)
            End If
            SupportPtHeight(0) = Height
            leftFlag = True
            CadObj.SetTool(ToolInfo.eGetGraphyData, Nothing, True)
            CadObj.SetTipInfo(TipType.eInputData, "请选择要设置标高的第二个支撑点：", "")

        Else
            Dim Height As Integer = 0
            If HeightTypeDlg.IsxdHeight = False Then
                Dim decoHight = PaperClass.GetfloorLDMBG(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper))
                Height = CInt(CDbl(Value1) * 1000 - decoHight * 1000)
            Else
                Height = CInt(Value1)
            End If

            ReDim Preserve SupportPtHeight(SupportPtHeight.Length)
            SupportPtHeight(SupportPtHeight.Length - 1) = Height
            CadObj.SetTipInfo(TipType.eInputData, "请选择要设置标高的第三个支撑点：", "")
            leftFlag = True
            If SupportPtHeight.Length > 2 Then
                CadObj.NewStep()
                DeleteTempDrawing()
                Dim angle = GetTipBoardAngle()
                ' A result of -1 means all heights are level or the points are collinear; nothing
                ' is edited and the command restarts.
                If angle = -1 Then
                    CadObj.Repaint(1)
                    SetInitState()
                    Exit Sub
                End If
                Dim i As Integer
                Dim Fcaoi As GraphicsBlock
                ' Only the first selected object with PenCode up to 14 is considered, and an angle
                ' within 0.1 degree of zero leaves it unchanged.
                For i = 0 To CadObj.SelectFid.Length - 1
                    Fcaoi = CadObj.GetObjValue(CadObj.SelectFno(0), CadObj.SelectFid(i))
                    If Fcaoi.PenCode <= 14 Then
                        If Abs(angle - 0) > 0.1 Then
                            EditTipHome(CadObj.SelectFid(i), SupportPs(0), SupportPs(1), angle)
                        End If
                        Exit For

                    End If
                Next
                CadObj.Repaint(1)
                SetInitState()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Passes the lowest height, which sort has put first. It then points the record's status at
    ''' the new item id and recolours the matching object in RealZSFCNO; a returned 0 means no
    ''' change is made.
    ''' </summary>
    Private Sub EditTipHome(ByVal fid As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal angle As Double)

        Dim sight As Integer = SupportPtHeight(0)
        Dim status As Integer = ApendTipHomePapram(RealZSCNO, fid, pt1, pt2, angle, sight)
        If status = 0 Then Exit Sub

        Dim Colorec As New GraphyRec
        CadObj.GetRecByfid(RealZSCNO, fid, Colorec)
        Colorec.status = status

        Dim fca As GraphicsBlock = CadObj.GetObjValue(RealZSCNO, fid)

        CadObj.EditObject(RealZSCNO, fid, fca, Colorec)

        CadObj.SetGraphyColor(RealZSFCNO, fid, 14)

    End Sub


    ''' <summary>
    ''' An empty selection ends the command; otherwise the command moves to point picking. Once
    ''' RightFlag is set, further right clicks do nothing.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If RightFlag = False Then
            If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length = 0 Then
                KeyPress(0)
            Else
                CadObj.SetTipInfo(TipType.eInputData, "请选择要设置标高的第一个支撑点：", "")
                CadObj.SetTool(ToolInfo.eGetGraphyData, Nothing, True)
                RightFlag = True
            End If
        End If
    End Sub


    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If RightFlag = False Then
            CadObj.GetSelectedObj()
            ReDim CNOArry(1)
            CNOArry(0) = RealZSCNO
            CNOArry(1) = RealZSFCNO
            AddSelectObj(CNOArry, CadObj.SelectFid, True)
        Else

            ' The first point needs no leftFlag because no height is pending yet; a click after
            ' the third point matches no branch and is ignored.
            If SupportPs Is Nothing Then
                ReDim SupportPs(0)
                SupportPs(0) = CadObj.TraceReal(0)
                TempDrawing(SupportPs(0))
                CadObj.Repaint(1)
                CadObj.ResetTracePS()
                CadObj.SetTipInfo(TipType.eTextInput, "请输入标高", "")
            ElseIf leftFlag = True Then
                If SupportPs.Length = 1 Then
                    ReDim Preserve SupportPs(1)
                    SupportPs(1) = CadObj.TraceReal(0)
                    leftFlag = False
                    TempDrawing(SupportPs(1))
                    CadObj.Repaint(1)
                    CadObj.ResetTracePS()
                    CadObj.SetTipInfo(TipType.eTextInput, "请输入标高", "")
                ElseIf SupportPs.Length = 2 Then
                    ReDim Preserve SupportPs(2)
                    SupportPs(2) = CadObj.TraceReal(0)
                    leftFlag = False
                    TempDrawing(SupportPs(2))
                    CadObj.SetTipInfo(TipType.eTextInput, "请输入标高", "")
                    CadObj.Repaint(1)
                    CadObj.ResetTracePS()
                End If
            End If
        End If
    End Sub


    Public Overrides Sub Leave()
        HeightTypeDlg.Close()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    Private Function GetTipBoardAngle() As Double

        ' After sorting, index 0 is the lowest point and index 2 the highest, so H1 and H2 below
        ' are never negative.
        sort(SupportPtHeight, SupportPs)
        If SupportPtHeight(0) = SupportPtHeight(2) Then Return -1

        Dim TDist, BianChang As Double
        Dim Mpt As PointDouble


        Dim H1 As Integer = SupportPtHeight(1) - SupportPtHeight(0)
        Dim H2 As Integer = SupportPtHeight(2) - SupportPtHeight(1)

        ' When points 1 and 2 are level, the angle is atan of H1 over the distance from point 0 to
        ' their line; H1 = 500 at distance 1000 gives about 26.57 degrees. Point 1 is replaced by
        ' the point NormalLineInterSect returns.
        If H2 = 0 Then
            Dim MirrorPt As PointDouble
            MirrorPt = ComponentMath.NormalLineInterSect(SupportPs(0), SupportPs(1), SupportPs(2))
            TDist = ComponentMath.GetPtToLine(SupportPs(1), SupportPs(2), SupportPs(0))
            If TDist = 0 Then
                MsgBox("支撑点不能再一条直线上！")
                Return -1
            End If

            SupportPs(1) = MirrorPt

            Return Atan(H1 / TDist) * 180 / PI
        End If
        TDist = CDbl(ComponentMath.CalcDistance(SupportPs(1), SupportPs(2)))

        ' Scales the run from point 2 to point 1 by H1/H2, the further drop needed to reach point
        ' 0's height. For example, H2 = 600 over 1200 with H1 = 300 gives 600.
        TDist = H1 / H2 * TDist
        SupportPs(1) = ComponentMath.GetExtendPt(SupportPs(2), SupportPs(1), CInt(TDist))

        BianChang = ComponentMath.GetTowLinesAngle(SupportPs(2), SupportPs(0), SupportPs(1))

        ' An angle near 0 or 180 degrees means the three points lie on one line, so no plane can
        ' be sloped through them.
        If Abs(BianChang - 180) < 0.1 Or Abs(BianChang - 0) < 0.1 Then
            MsgBox("支撑点不能再一条直线上！")
            Return -1
        End If
        If BianChang > 180 Then BianChang = 360 - BianChang

        TDist = CDbl(ComponentMath.CalcDistance(SupportPs(2), SupportPs(1)))

        ' The sine of the folded angle times the distance from point 2 to the new point 1 gives
        ' the run for the full rise H1 + H2. A rise of 1000 over a run of 2000 returns about 26.57
        ' degrees.
        TDist = Sin(BianChang / 180 * PI) * TDist

        ''计算直线的一端点
        Mpt = ComponentMath.GetExtendPt(SupportPs(0), ComponentMath.EnsurEddyAngle(SupportPs(0), SupportPs(1), SupportPs(2)) + 90, 1000)

        SupportPs(1) = Mpt

        Return Atan((H1 + H2) / TDist) * 180 / PI

    End Function


    ''' <summary>
    ''' Ascending exchange sort by height that swaps the matching points in the same step, changing
    ''' both arrays in place. Both arrays need equal length and at least one element.
    ''' </summary>
    Private Sub sort(ByRef ps() As Integer, ByRef pt() As PointDouble)
        Dim tmpint As Integer = ps(0)
        Dim Tmpt As PointDouble = pt(0)
        Dim i, j As Integer
        For i = 0 To ps.Length - 2
            For j = i + 1 To ps.Length - 1
                If ps(i) > ps(j) Then
                    tmpint = ps(j)
                    Tmpt = pt(j)
                    ps(j) = ps(i)
                    pt(j) = pt(i)
                    ps(i) = tmpint
                    pt(i) = Tmpt
                End If
            Next
        Next
    End Sub


    Private Function ApendTipHomePapram(ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal angle As Double, ByVal height As Integer) As Integer
        Dim pid As Integer
        Dim Tb_pid As Integer
        Dim param_pid As Integer
        Dim Functype As Integer
        Dim Colorec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, Colorec)

        Functype = 0
        Dim pid2 As Integer = Colorec.status
        Dim zn_pid As Integer
        Dim hz_pid As Integer
        Dim lp_pid As Integer
        ' The record's status is used as an existing item id; if its ids cannot be read, 0 is
        ' returned and the caller stops.
        If LayParamClass.Getlay_cpt_itemIds(pid2, Functype, zn_pid, hz_pid, lp_pid) = False Then Return 0

        '添加几何参数表记录
        pid = LayParamClass.GetLay_cpt_itemNextId
        Tb_pid = LayParamClass.Getlay_tipBoard_paramNextId
        param_pid = LayParamClass.GetLay_ParamNextId
        LayParamClass.Insertlay_cpt_item(pid, Functype, 0, Tb_pid, param_pid)
        LayParamClass.Insertlay_tipBoard_Param(Tb_pid, pt1, pt2, CSng(angle), height)
        Return pid
    End Function

    ''' <summary>
    ''' For each fnos/fids pair naming a roof object whose class number (fno Mod 100000) is one of
    ''' the three decoration classes, all three classes with that fid are appended to the selection
    ''' and to SelectFno/SelectFid.
    ''' </summary>
    Private Sub SetCptPrint(ByVal fnos() As Integer, ByVal fids() As Integer)
        If fnos Is Nothing Or fids Is Nothing Then Exit Sub
        Dim i As Integer
        CadObj.ClearSelected(True)

        Dim daefca As GraphyRec

        For i = 0 To fnos.Length - 1
            daefca = New GraphyRec
            CadObj.GetObjValue(fnos(i), fids(i), daefca)
            If daefca Is Nothing Then Continue For
            If DBOperationClass.GetClassName(daefca.type) = "屋面" Then

                Dim cno As Integer = fnos(i) Mod 100000
                If cno = DecorateClass.ZSCNO OrElse cno = DecorateClass.ZSFCNO OrElse cno = DecorateClass.ZSLABCNO Then
                    CadObj.AppendSelected(GetRealCNO(DecorateClass.ZSCNO), fids(i), True)
                    CadObj.AppendSelected(GetRealCNO(DecorateClass.ZSFCNO), fids(i), True)
                    CadObj.AppendSelected(GetRealCNO(DecorateClass.ZSLABCNO), fids(i), True)

                    If CadObj.SelectFno Is Nothing Or CadObj.SelectFid Is Nothing Then
                        ReDim CadObj.SelectFno(2)
                        ReDim CadObj.SelectFid(2)
                    Else
                        ReDim Preserve CadObj.SelectFno(CadObj.SelectFno.Length + 2)
                        ReDim Preserve CadObj.SelectFid(CadObj.SelectFid.Length + 2)
                    End If
                    CadObj.SelectFno(CadObj.SelectFno.Length - 3) = GetRealCNO(DecorateClass.ZSCNO)
                    CadObj.SelectFno(CadObj.SelectFno.Length - 2) = GetRealCNO(DecorateClass.ZSFCNO)
                    CadObj.SelectFno(CadObj.SelectFno.Length - 1) = GetRealCNO(DecorateClass.ZSLABCNO)
                    CadObj.SelectFid(CadObj.SelectFid.Length - 3) = fids(i)
                    CadObj.SelectFid(CadObj.SelectFid.Length - 2) = fids(i)
                    CadObj.SelectFid(CadObj.SelectFid.Length - 1) = fids(i)

                End If
            End If
        Next
    End Sub


    Private Function GetMixHight(ByVal hight() As Integer) As Integer
        If hight Is Nothing Then Return 0
        Dim i As Integer
        For i = 0 To hight.Length - 1
            Dim ti As Integer = hight(i)
            Dim j As Integer
            For j = i + 1 To hight.Length - 1
                If ti < hight(j) Then
                    ti = hight(j)
                End If
            Next
        Next
    End Function

End Class
