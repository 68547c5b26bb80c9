' Runs an interactive command that tilts selected ceiling components using three support points
' with given heights. The user left-clicks to select components, right-clicks to switch to point
' picking, then alternates between picking a support point in LeftClick and typing its height in
' TextEnter. RightFlag and LeftFlag decide which step each event performs. After the third height,
' GetTipBoardAngle pairs the heights with the points and derives a slope angle and a base line.
' EditTipCeiling then writes these as new parameter rows and links one selected component to them
' through its record status. SetInitState restarts the command after success or failure.
Imports CadLib
Imports Cad3DLib
Imports CADImport
Imports Func
Imports Func.ComponentMath
Imports Func.PaperClass
Imports Func.LayerVisibleClass
Imports Func.LayParamClass
Imports Func.DBOperationClass

Public Class TipCeilingClass
    Inherits DecorateClass

    ''' <summary>
    ''' Once true, left clicks pick support points instead of selecting components; only RightClick
    ''' sets it.
    ''' </summary>
    Dim RightFlag As Boolean = False
    ''' <summary>
    ''' Set after each height is entered and cleared after each point is picked, so points and
    ''' heights must alternate.
    ''' </summary>
    Dim LeftFlag As Boolean = False

    ''' <summary>
    ''' Support points in pick order; index i pairs with SupportPtHeight(i) until GetTipBoardAngle
    ''' reorders and rewrites them.
    ''' </summary>
    Private SupportPs()  As PointDouble = Nothing
    Private SupportPtHeight() As Integer = Nothing

    ''' <summary>
    ''' Any key abandons the current input through the inherited ResetState.
    ''' </summary>
    Public Overrides Sub KeyPress(key As Integer)
        Call ResetState()
    End Sub

    Public Overrides Sub Init()
        Call InitLayer("临时图层")
        Call SetInitState()
        ' The dialog's IsxdHeight choice decides how TextEnter converts typed heights.
        HeightTypeDlg.Show()

        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Returns to the component-selection step, discards all points and heights, clears the
    ''' selection, and restores layer visibility for the current paper.
    ''' </summary>
    Private Sub SetInitState()
        CadObj.SetTipInfo(TipType.TIP_INPUT, "请选择天棚构件", "")
        CadObj.SetStatusTip("请选择天棚构件")
        CadObj.SetTool(ToolInfo.NOTOOL, Nothing, True)
        CadObj.SetCursor(CursorType.CursorSelect)
        CadObj.ResetTracePS()

        RightFlag = False
        LeftFlag = False


        SupportPs = Nothing
        SupportPtHeight = Nothing

        CadObj.ClearSelected(True)

        Dim paperIds() As Integer = Nothing
        Call CalPaperIds(g_db, Getlayerfrom(CadObj.CurPaper), paperIds)
        Call SetfloorLayerUnVisible(g_db, CadObj, paperIds)

        ' Shows only pen codes 7 and 8, plus walls and temporary drawing.
        ReDim PenCodes(1)
        PenCodes(0) = 7
        PenCodes(1) = 8

        Call SetVisible(PenCodes)
        Call SetWallVisible()
        Call SetTempVisible()

    End Sub

    ''' <summary>
    ''' Records the height for the most recently picked point. The third height triggers the angle
    ''' calculation and the edit.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If Not IsNumeric(Value1) Then
            Return
        End If
        If SupportPs Is Nothing Then Return
        ' A height is accepted only when there are more points than heights, so typing again
        ' before picking the next point is ignored.
        If SupportPtHeight IsNot Nothing AndAlso SupportPtHeight.Length >= SupportPs.Length Then Return
        If SupportPtHeight Is Nothing Then
            ReDim SupportPtHeight(0)
            Dim Height As Integer = 0
            ' With absolute heights, the typed value is scaled by 1000 and the floor value is
            ' subtracted; for example, 3.2 with a floor value of 0.5 gives 3200 - 500 = 2700.
            ' Assigning the result to an Integer rounds it.
            If Not HeightTypeDlg.IsxdHeight Then
                Dim hd As Double = GetfloorLDMBG(g_db, Getlayerfrom(CadObj.CurPaper))
                Height = CDbl(Value1) * 1000 - hd * 1000
            Else
                Height = CInt(Value1)
            End If
            SupportPtHeight(0) = Height
            LeftFlag = True
            CadObj.SetTool(ToolInfo.TOOL_POINT, Nothing, True)

            CadObj.SetTipInfo(TipType.TIP_INPUT, "请选择要设置标高的第二个支撑点：", "")

        Else
            Dim Height As Integer = 0
            If Not HeightTypeDlg.IsxdHeight Then
                Dim hd As Double = GetfloorLDMBG(g_db, Getlayerfrom(CadObj.CurPaper))
                Height = CDbl(Value1) * 1000 - hd * 1000
            Else
                Height = CInt(Value1)
            End If


            ' Growing to Length elements appends one slot; for example, length 1 becomes 2 and the
            ' new height goes to index 1.
            ReDim Preserve SupportPtHeight(SupportPtHeight.Length)
            SupportPtHeight(SupportPtHeight.Length - 1) = Height

            CadObj.SetTipInfo(TipType.TIP_INPUT, "请选择要设置标高的第三个支撑点：", "")

            LeftFlag = True

            ' Three heights mean all three points are known.
            If SupportPtHeight.Length > 2 Then

                CadObj.NewStep()

                Call DeleteTempDrawing()

                Dim ang As Double = GetTipBoardAngle()
                ' -1 marks a flat or collinear configuration; the command simply restarts.
                If ang = -1 Then
                    CadObj.Repaint(1)
                    Call SetInitState()

                    Return
                End If
                Dim i As Integer
                Dim gb As GraphicsBlock
                ' Only the first selected block with a pen code of 14 or lower is edited, and Exit
                ' For skips the rest. Every lookup uses SelectFno(0).
                For i = 0 To CadObj.SelectFid.Length - 1
                    gb = CadObj.GetObjValue(CadObj.SelectFno(0), CadObj.SelectFid(i))
                    If gb.PenCode <= 14 Then
                        ' Angles within 0.1 degree of zero are treated as flat, and nothing is
                        ' written.
                        If Math.Abs(ang - 0) > 0.1 Then
                            Call EditTipCeiling(CadObj.SelectFid(i), SupportPs(0), SupportPs(1), ang)
                        End If
                        Exit For
                    End If
                Next
                CadObj.Repaint(1)
                Call SetInitState()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Stores the slope line, angle and lowest height as new parameter rows, then points the
    ''' component's record status at the new item ID. It recolours the matching RealZSFCNO graphic
    ''' with colour 8.
    ''' </summary>
    Private Sub EditTipCeiling(fid As Integer, pt1 As PointDouble, pt2 As PointDouble, angle As Double)
        Dim gb As GraphicsBlock
        ' After sorting, index 0 holds the lowest height.
        Dim height As Integer = SupportPtHeight(0)
        Dim status As Integer = ApendTipCeilingPapram(RealZSCNO, fid, pt1, pt2, angle, height)
        If status = -1 Then
            Return
        End If
        Dim NewRc As New GraphyRec
        CadObj.GetRecByfid(RealZSCNO, fid, NewRc)
        NewRc.status = status
        gb = CadObj.GetObjValue(RealZSCNO, fid)
        CadObj.EditObject(RealZSCNO, fid, gb, NewRc)
        CadObj.SetGraphyColor(RealZSFCNO, fid, 8)
    End Sub

    ''' <summary>
    ''' With nothing selected, behaves like a key press and resets. Otherwise it enters
    ''' point-picking mode. Once RightFlag is set, further right-clicks do nothing.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Not RightFlag Then
            If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length = 0 Then
                KeyPress(0)
                Return
            Else
                CadObj.SetTipInfo(TipType.TIP_INPUT, "请选择要设置标高的第一个支撑点：", "")
                CadObj.SetTool(ToolInfo.TOOL_POINT, Nothing, True)
                RightFlag = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Before RightFlag is set, clicks add to the selection; afterwards they record support points.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Not RightFlag Then
            Call CadObj.GetSelectedObj()

            ' The selection is made across both real ZS layers so that a component is found on
            ' either.
            ReDim CNOArry(1)
            CNOArry(0) = RealZSCNO
            CNOArry(1) = RealZSFCNO
            Call AddSelectObj(CNOArry, CadObj.SelectFid, True)
            Exit Sub
        End If
        ' The first point needs no preceding height; later points need LeftFlag, which is set by
        ' the previous height entry.
        If SupportPs Is Nothing Then
            ReDim SupportPs(0)
            SupportPs(0) = CadObj.TraceReal(0)
            Call TempDrawing(SupportPs(0))
            CadObj.Repaint(1)
            CadObj.ResetTracePS()
            CadObj.SetTipInfo(TipType.TIP_LIST, "请输入标高", "")
        Else
            If LeftFlag Then
                If (SupportPs.Length = 1) Then
                    ReDim Preserve SupportPs(1)
                    SupportPs(1) = CadObj.TraceReal(0)
                    LeftFlag = False
                    Call TempDrawing(SupportPs(1))
                    CadObj.Repaint(1)
                    CadObj.ResetTracePS()
                    CadObj.SetTipInfo(TipType.TIP_LIST, "请输入标高", "")

                ElseIf (SupportPs.Length = 2) Then
                    ReDim Preserve SupportPs(2)
                    SupportPs(2) = CadObj.TraceReal(0)

                    LeftFlag = False
                    Call TempDrawing(SupportPs(2))

                    CadObj.SetTipInfo(TipType.TIP_LIST, "请输入标高", "")
                    CadObj.Repaint(1)
                    CadObj.ResetTracePS()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes the height dialog and removes the temporary markers before leaving the command.
    ''' </summary>
    Public Overrides Sub Leave()
        Call HeightTypeDlg.Close()
        Call DeleteTempDrawing()
        Call ClearState()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Returns the slope angle in degrees, or -1 when all heights are equal or the points are
    ''' judged collinear. As a side effect, it sorts both arrays and replaces SupportPs(1) with a
    ''' point that, together with SupportPs(0), defines the line passed to EditTipCeiling.
    ''' </summary>
    Private Function GetTipBoardAngle() As Double

        Call sort(SupportPtHeight, SupportPs)

        ' Heights are sorted ascending, so equal lowest and highest heights means all three are
        ' equal.
        If SupportPtHeight(0) = SupportPtHeight(2) Then
            Return -1
        End If
        'SupportPtHeight(2) 大 SupportPtHeight(0)
        '第三个点到第二个点的线上的标高
        Dim show2 As Double

        Dim show1 As Integer = SupportPtHeight(1) - SupportPtHeight(0)
        Dim show3 As Integer = SupportPtHeight(2) - SupportPtHeight(1)

        ' When the two highest points share a height, their connecting line is level. The slope is
        ' the rise show1 over the offset k of the lowest point from that line.
        If show3 = 0 Then
            Dim pt As PointDouble = NormalLineInterSect(SupportPs(0), SupportPs(1), SupportPs(2))

            Dim k As Double = GetPtToLine(SupportPs(1), SupportPs(2), SupportPs(0))
            If k = 0 Then
                MsgBox("支撑点不能再一条直线上！")
                Return -1
            End If

            SupportPs(1) = pt
            Dim tj As Double
            tj = Math.Atan(CDbl(show1 / k)) * 180 / Math.PI

            Return tj
        Else
            ' Linear interpolation along the line from point 2 through point 1 finds where the
            ' height would fall to the lowest one. For example, with heights 0, 100 and 300 and a
            ' distance of 1000, show2 is 100/200 × 1000 = 500.
            show2 = CalcDistance(SupportPs(1), SupportPs(2))

            show2 = (show1 / show3) * show2

            SupportPs(1) = GetExtendPt(SupportPs(2), SupportPs(1), CInt(show2))

            Dim Angle As Double
            Angle = GetTowLinesAngle(SupportPs(2), SupportPs(0), SupportPs(1))
            ' An angle near 0 or 180 degrees means the three points are in line, so no plane can
            ' be derived.
            If Math.Abs(Angle - 180) < 0.1 Or Math.Abs(Angle - 0) < 0.1 Then
                MsgBox("支撑点不能再一条直线上！")
                Return -1
            End If

            ' The angle is folded into 0 to 180 degrees so its sine stays non-negative.
            If Angle > 180 Then
                Angle = 360 - Angle
            End If

            show2 = CalcDistance(SupportPs(2), SupportPs(1))
            show2 = Math.Sin((Angle / 180) * Math.PI) * show2

            ' A point 1000 units from the lowest point, turned 90 degrees from the direction
            ' EnsurEddyAngle returns, becomes the second end of the base line.
            Dim ClientAreaPoint As PointDouble = GetExtendPt(SupportPs(0), ComponentMath.EnsurEddyAngle(SupportPs(0), SupportPs(1), SupportPs(2)) + 90, 1000)

            SupportPs(1) = ClientAreaPoint
            ' The total rise from the lowest to the highest height over the horizontal run gives
            ' the slope. For example, a rise of 300 over 1732 gives about 9.8 degrees.
            Dim tjj As Double = Math.Atan(CDbl((show1 + show3) / show2)) * 180 / Math.PI
            Return tjj
        End If
    End Function

    ''' <summary>
    ''' Exchange sort that orders heights ascending and swaps the points in step, so each point
    ''' keeps its own height. pt must be at least as long as ps.
    ''' </summary>
    Private Sub sort(ByRef ps() As Integer, ByRef pt() As PointDouble)  '排序算法  
        Dim temp As Integer = ps(0)
        Dim temppt As PointDouble = pt(0)
        Dim i, j As Integer
        For i = 0 To ps.Length - 2
            For j = i + 1 To ps.Length - 1
                If (ps(i) > ps(j)) Then
                    temp = ps(j)
                    temppt = pt(j)
                    ps(j) = ps(i)
                    pt(j) = pt(i)
                    ps(i) = temp
                    pt(i) = temppt
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns the new lay_cpt_item ID, or -1 when the component's current status cannot be
    ''' resolved into item data.
    ''' </summary>
    Private Function ApendTipCeilingPapram(fno As Integer, fid As Integer, pt1 As PointDouble, pt2 As PointDouble, angle As Double, height As Integer) As Integer
        '创建端头板参数，并添加到lay_cpt_item表中
        '将pt1,pt2,angle,height写到lay_tipBoard_Param表中，返回lay_cpt_item的ID
        Dim ParamID As Integer
        Dim tipParamID As Integer
        Dim layParamID As Integer
        Dim cptType As Integer
        Dim GraphIndex As New GraphyRec
        CadObj.GetRecByfid(fno, fid, GraphIndex)
        cptType = 0
        Dim status As Integer = GraphIndex.status
        Dim cptWidth As Integer = 0
        Dim cpthei As Integer = 0
        Dim whichSide As Integer = 0
        ' Type, width, height and side are read from the component's existing status record.
        If Not Getlay_cpt_itemIds(status, cptType, cptWidth, cpthei, whichSide) Then
            Return -1
        End If
        ' All IDs are allocated before any insert, so the cpt_item row can reference the tipBoard
        ' row it is about to create.
        ParamID = GetLay_cpt_itemNextId()
        tipParamID = Getlay_tipBoard_paramNextId()
        layParamID = GetLay_ParamNextId()
        Insertlay_cpt_item(ParamID, cptType, Nothing, tipParamID, layParamID)
        Insertlay_tipBoard_Param(tipParamID, pt1, pt2, angle, height)
        Return ParamID
    End Function

    ''' <summary>
    ''' For each roof-class graphic on a ZS layer, selects the same fid on all three real ZS layers
    ''' and appends those three entries to the selection arrays.
    ''' </summary>
    Private Sub SetCptPrint(fnos() As Integer, fids() As Integer)
        If fnos Is Nothing Or fids Is Nothing Then
            Exit Sub
        End If
        CadObj.ClearSelected(True)
        Dim i As Integer
        Dim gbr As GraphyRec
        For i = 0 To fnos.Length - 1

            gbr = New GraphyRec
            CadObj.GetObjValue(fnos(i), fids(i), gbr)
            If gbr Is Nothing Then
                Continue For
            End If
            If GetClassName(gbr.type) = "屋面" Then
                ' Taking the value modulo 100000 strips the prefix that distinguishes real layer
                ' numbers, leaving the base number to compare.
                Dim tmpcno As Integer = fnos(i) Mod 100000
                If tmpcno = ZSCNO OrElse tmpcno = ZSFCNO OrElse tmpcno = ZSLABCNO Then

                    CadObj.AppendSelected(GetRealCNO(ZSCNO), fids(i), True)
                    CadObj.AppendSelected(GetRealCNO(ZSFCNO), fids(i), True)
                    CadObj.AppendSelected(GetRealCNO(ZSLABCNO), fids(i), True)

                    ' ReDim (2) creates three slots, and ReDim Preserve (Length + 2) adds three.
                    ' For example, length 3 becomes 6, and the new entries go to indices 3 to 5.
                    If CadObj.SelectFno Is Nothing Or CadObj.SelectFid Is Nothing Then
                        ReDim CadObj.SelectFno(2)
                        ReDim CadObj.SelectFid(2)
                    Else
                        ReDim Preserve CadObj.SelectFno(CadObj.SelectFno.Length + 2)
                        ReDim Preserve CadObj.SelectFid(CadObj.SelectFid.Length + 2)
                    End If
                    CadObj.SelectFno(CadObj.SelectFno.Length - 3) = GetRealCNO(ZSCNO)
                    CadObj.SelectFno(CadObj.SelectFno.Length - 2) = GetRealCNO(ZSFCNO)
                    CadObj.SelectFno(CadObj.SelectFno.Length - 1) = GetRealCNO(ZSLABCNO)

                    CadObj.SelectFid(CadObj.SelectFid.Length - 3) = fids(i)
                    CadObj.SelectFid(CadObj.SelectFid.Length - 2) = fids(i)
                    CadObj.SelectFid(CadObj.SelectFid.Length - 1) = fids(i)

                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' For a null array it returns Nothing, which as an Integer is 0.
    ''' </summary>
    Private Function GetMixHight(ByVal hight() As Integer) As Integer
        If hight Is Nothing Then
            Return Nothing
        End If
        Dim i, j As Integer
        Dim sp As Integer
        For i = 0 To hight.Length - 1
            sp = hight(i)
            For j = i + 1 To hight.Length - 1
                If (sp < hight(j)) Then

                    sp = hight(j)
                End If
            Next
        Next

    End Function
End Class
