' Lays floor slabs in a CAD drawing through four modes chosen by the shared Styple value, which
' every event handler checks: automatic generation from broken beam lines (and wall lines when
' CreateStyle is 1), a click inside a beam-enclosed region, a free area traced by a
' DrawAreaModleClass helper, and a two-click rectangle. Init shows the style dialog, makes the
' slab and slab-label layers visible, and starts the chosen mode. LeftClick, RightClick, KeyPress,
' MouseMove and TextEnter then route input to that mode. Automatic and click modes share one
' pipeline: lines are broken onto the temporary layer, CloseClass finds closed regions, GetOutfid
' keeps the indexes that belong to only one region, and CreateOutMidBoard builds each slab. Click
' mode needs GetCloseData, run by Init, to fill the clo and OutIndexs fields before LayBoard reads
' them.
Imports CadLib
Imports Func

Public Class BoardStyleClass
    Inherits BoardClass

    ''' <summary>
    ''' Only the value 1 makes CreateBoard also break wall lines from the architectural plan paper;
    ''' any other value breaks girder lines alone.
    ''' </summary>
    Public Shared CreateStyle As Integer = 0 '0--------局部生成  1------整体生成

    ''' <summary>
    ''' Mode read by every handler: 1 automatic generation, 2 click inside a region, 3 traced area,
    ''' 4 rectangle. With any other value LeftClick does nothing, and KeyPress and RightClick reset.
    ''' </summary>
    Public Shared Styple As Integer
    ''' <summary>
    ''' CloseClass instance kept between GetCloseData and LayBoard, so click mode searches with the
    ''' instance prepared at Init.
    ''' </summary>
    Private clo As New CloseClass
    ''' <summary>
    ''' Indexes found in only one closed region. GetCloseData computes them and each clicked slab
    ''' passes them to CreateOutMidBoard.
    ''' </summary>
    Private OutIndexs() As Integer = Nothing
    ''' <summary>
    ''' In rectangle mode this is False until the first corner is clicked. The second click draws
    ''' the slab, and SetRecInitState clears the flag again.
    ''' </summary>
    Private Upflag As Boolean = False
    ''' <summary>
    ''' Area helper created only in mode 3; handlers in the other modes do not touch it.
    ''' </summary>
    Private DrawAreaObj As DrawAreaModleClass
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' In mode 3 the helper gets the key first, and state is reset only when it returns False.
        ' In every other mode, or when the helper is missing, state resets at once.
        If Styple = 3 Then
            If DrawAreaObj Is Nothing Then
                Call ResetState()
            Else
                If Not (DrawAreaObj.subKeyPress(key)) Then
                    ResetState()
                End If
            End If
        Else
            Call ResetState()
        End If
    End Sub

    Private Sub SetCreateInitState()
        Call DeleteTempDrawing()
    End Sub

    ''' <summary>
    ''' Prepares click mode. The room-line tool asks for a point inside an area enclosed by beams,
    ''' and the trace points are cleared so the next click is read as TraceReal(0).
    ''' </summary>
    Private Sub SetLayInitState()

        Call CadObj.SetTipInfo(TipType.ttAskPoint, "单击梁围成的区域内一点", "")
        Call CadObj.SetStatusTip("单击梁围成的区域内一点")
        Call CadObj.SetTool(ToolInfo.tiROOMLINE, Nothing, True)
        Call CadObj.SetCursor(CursorType.crArrow)
        Call CadObj.ResetTracePS()

    End Sub

    ''' <summary>
    ''' Prepares rectangle mode with the room-rectangle tool and a two-point prompt. Upflag is reset
    ''' so the next click counts as the first corner.
    ''' </summary>
    Private Sub SetRecInitState()
        Call CadObj.SetTool(ToolInfo.tiROOMRECT, Nothing, True)
        Call CadObj.SetTipInfo(TipType.ttAskForDblPoint, "", "")
        Call CadObj.SetCursor(CursorType.crArrow)
        Call CadObj.ResetTracePS()
        Upflag = False
        Call CadObj.SetStatusTip("")

    End Sub

    Public Overrides Sub Init()

        '无构件时
        If Not IsCurRow() Then
            ' The message asks the user to add a component first; KeyPress(0) then resets the
            ' command.
            MsgBox("请先增加构件")
            Call KeyPress(0)
            Exit Sub
        End If


        ' The style dialog must return OK. Cancelling leaves through KeyPress(0) before any layer
        ' is set up.
        If My.Forms.StyleBoardDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Call KeyPress(0) : Exit Sub
        End If
        Call InitLayer("板,楼梯")

        ' The slab layer and slab-label layer are made visible in every mode.
        ReDim CNOArry(1)
        CNOArry(0) = RealPBCNO
        CNOArry(1) = RealPBFCNO
        Call LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        Call CadObj.Repaint(1)
        Select Case Styple
            Case 1
                ' Automatic mode. The generation dialog must return OK, and then the user chooses
                ' whether existing slabs are overwritten; that choice becomes IsOver.
                Call DeleteTempDrawing()
                If My.Forms.AutoGenBoardForm.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                    Call KeyPress(0)
                Else
                    Dim isover As Boolean = False
                    If MsgBox("是否覆盖原有板", MsgBoxStyle.YesNo, "算量") = MsgBoxResult.Yes Then
                        isover = True
                    End If
                    Dim _progress As MarqueeProgressClass = New MarqueeProgressClass()
                    _progress.StartProgress("正在生成板...")
                    ' Finally closes the marquee progress even if CreateBoard throws. In that case
                    ' the two calls after it are skipped and the exception continues upward.
                    Try
                        Call CreateBoard(isover)
                    Finally
                        _progress.EndProgress()
                    End Try
                    ' After generation the command ends through KeyPress(0), which resets because
                    ' Styple is 1.
                    Call SetCreateInitState()
                    Call KeyPress(0)

                End If

            Case 2  '设置标高 板的框边
                ' Click mode computes all closed regions and OutIndexs now, so each later
                ' LeftClick only has to locate the region under the cursor.
                Call DeleteTempDrawing()
                Call SetLayInitState()
                Dim Cno As Integer = GetRealCNO(GirderClass.LCNO)
                Call CadObj.NewStep()
                Call GetCloseData()


            Case 3
                ' A fresh helper is created on every Init in traced-area mode, so any earlier
                ' tracing state is dropped.
                DrawAreaObj = New DrawAreaModleClass()
                DrawAreaObj.subInit(CadObj, False)
                CadObj.Repaint(1)
            Case 4
                '画坡度板
                Call SetRecInitState()
        End Select

    End Sub

    ''' <summary>
    ''' Breaks the girder lines onto the temporary layer held by breakObj.fno. When CreateStyle is 1
    ''' it also breaks the IsTWall-accepted walls of the architectural plan paper. It then builds
    ''' slabs from the closed regions. IsOver is only forwarded to OutMidLineCreate.
    ''' </summary>
    Private Sub CreateBoard(ByVal IsOver As Boolean)
        Dim wcno As Integer
        Dim LineVar, WallFids() As Integer
        Dim breakObj As New GirderBreakClass
        Call InitLayer("临时图层")


        breakObj.CadObj = CadObj
        breakObj.fno = GetRealCNO(BaseComponet.TCNO)
        '打断梁
        Dim LineFids() As Integer = Nothing
        Dim WFids() As Integer = Nothing
        Select Case CreateStyle
            Case 1
                '得到线
                LineVar = GetRealCNO(GirderClass.LCNO)
                CadObj.GetAllObjs(LineVar, LineFids)
                breakObj.GirderLines(LineVar, LineFids)
                '得到墙的线
                Dim wallCno As Integer
                ' The wall layer comes from the architectural plan paper found for the value
                ' Getlayerfrom returns for the current paper, not from the current paper itself.
                wcno = PaperClass.Getlayerfrom(CadObj.CurPaper)
                Dim WallPaper As Integer = PaperClass.GetPaperId("建筑平面图", wcno)
                WallFids = Nothing
                wallCno = GetRealCNO(WallPaper, WallClass.QCNO)
                CadObj.GetAllObjs(wallCno, WallFids)
                ' Only walls that pass IsTWall are broken; WFids stays Nothing when none do.
                Call FilterWallFids(wallCno, WallFids, WFids)
                breakObj.GirderLines(wallCno, WFids)
            Case Else

                '得到线
                LineVar = GetRealCNO(GirderClass.LCNO)
                CadObj.GetAllObjs(LineVar, LineFids)
                breakObj.GirderLines(LineVar, LineFids)

        End Select


        Call CadObj.NewStep()
        Call OutMidLineCreate(IsOver)


    End Sub

    ''' <summary>
    ''' Appends to refids each wall fid whose record type passes IsTWall, growing the array by one
    ''' per match. refids is not cleared first, so callers pass Nothing to get only this call's
    ''' matches. Example: fids {10, 11, 12}, with only 11 accepted, gives {11}.
    ''' </summary>
    Private Sub FilterWallFids(ByVal wfno As Integer, ByVal wfids() As Integer, ByRef refids() As Integer)
        If wfids Is Nothing Then Exit Sub
        Dim i As Integer
        Dim rec As GraphyRec
        For i = 0 To wfids.Length - 1
            rec = New GraphyRec

            CadObj.GetRecByfid(wfno, wfids(i), rec)
            If IsTWall(rec.type) Then
                If refids Is Nothing Then
                    ReDim refids(0)
                Else
                    ReDim Preserve refids(refids.Length)
                End If
                refids(refids.Length - 1) = wfids(i)
            End If

        Next
    End Sub

    ''' <summary>
    ''' fnos and fids are parallel arrays. gfids receives fids(i) wherever fnos(i) equals gfno,
    ''' appended to whatever it already holds. Example: fnos {5, 7, 5}, fids {1, 2, 3} and gfno 5
    ''' give {1, 3}.
    ''' </summary>
    Private Sub FilterGirderFids(ByVal fnos() As Integer, ByVal fids() As Integer, ByVal gfno As Integer, ByRef gfids() As Integer)

        If fnos Is Nothing Or fids Is Nothing Then Exit Sub
        Dim col As Collection = Nothing
        Dim i As Integer
        For i = 0 To fnos.Length - 1
            If fnos(i) = gfno Then
                If gfids Is Nothing Then
                    ReDim gfids(0)
                Else
                    ReDim Preserve gfids(gfids.Length)
                End If
                gfids(gfids.Length - 1) = fids(i)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Builds slabs over every closed region formed by the broken lines on the temporary layer.
    ''' CalBoardParamByfids also receives the girder and wall layers. GetOutfid runs over all
    ''' regions together, so each boundary index is judged against every region before any slab is
    ''' created.
    ''' </summary>
    Private Sub OutMidLineCreate(ByVal IsOver As Boolean)
        Dim closePs() As Collection
        Dim ss() As Integer
        Dim i As Integer
        Dim CDrawing As CloseClass
        Dim boardCnos() As Integer
        Dim Cno, TCNO, WallCNO, WallPid, upLayPid As Integer

        boardCnos = Nothing
        ' The temporary layer holds the broken lines written by GirderLines; if it is empty there
        ' is nothing to close.
        CadObj.GetAllObjs(GetRealCNO(BaseComponet.TCNO), boardCnos)
        If boardCnos Is Nothing Then Exit Sub
        TCNO = GetRealCNO(BaseComponet.TCNO)
        Cno = GetRealCNO(GirderClass.LCNO)
        upLayPid = PaperClass.Getlayerfrom(CadObj.CurPaper)
        WallPid = PaperClass.GetPaperId("建筑平面图", upLayPid)
        WallCNO = GetRealCNO(WallPid, WallClass.QCNO)
        CDrawing = New CloseClass
        closePs = Nothing

        CDrawing.CalBoardParamByfids(CadObj, TCNO, boardCnos, Cno, WallCNO)
        '找点所在的封闭区域
        CDrawing.GetAllClose(CadObj, TCNO, closePs)

        ' With no closed region, the selection is cleared and no slab is created.
        If closePs Is Nothing OrElse closePs.Length = 0 Then
            CadObj.ClearSelected(True)
            Exit Sub
        End If

        ss = Nothing
        Call GetOutfid(closePs, ss)
        For i = 0 To closePs.Length - 1
            Call CreateOutMidBoard(closePs(i), ss, IsOver)
        Next

        CDrawing = Nothing

    End Sub

    ''' <summary>
    ''' 过滤上下层的构件
    ''' </summary>
    Private Sub FilterULfids(ByVal fnos() As Integer, ByVal fids() As Integer, ByVal ULfnos() As Integer, ByRef ULfids As Collection)
        ' Always returns a new collection, which stays empty when any input is Nothing. Each
        ' ULfnos value becomes a string key holding the fids whose parallel fnos entry matches it.
        ' ULfnos must not repeat, since Collection.Add rejects a duplicate key. Example: ULfnos
        ' {3}, fnos {3, 4, 3} and fids {8, 9, 10} give key "3" holding 8 and 10.
        ULfids = New Collection
        If fids Is Nothing Then Exit Sub
        If fnos Is Nothing Then Exit Sub
        If ULfnos Is Nothing Then Exit Sub
        Dim i, j As Integer
        Dim tempCol As Collection
        For i = 0 To ULfnos.Length - 1
            tempCol = New Collection
            ULfids.Add(tempCol, CStr(ULfnos(i)))

            For j = 0 To fnos.Length - 1
                If ULfnos(i) = fnos(j) Then
                    CType(ULfids(CStr(ULfnos(i))), Collection).Add(fids(j))
                End If
            Next j
        Next i

    End Sub

    ''' <summary>
    ''' Gathers the Index of every point after the first in each region and filters that list
    ''' through FilterFid into ss. It returns in Indexs each ss value that occurs exactly once in
    ''' the gathered list, meaning it belongs to a single region; Indexs is Nothing when none
    ''' qualify. Example: regions giving {5, 7, 9} and {7, 11} form {5, 7, 9, 7, 11}, so 7 is
    ''' excluded.
    ''' </summary>
    Private Sub GetOutfid(ByVal closePs() As Collection, ByRef Indexs() As Integer)

        If closePs Is Nothing Then Exit Sub
        If closePs.Length = 0 Then Exit Sub
        Dim i, j, CloseCount As Integer
        Dim clpindexs(), ss() As Integer, Jjbs As Integer
        Dim c As UserPoint
        '开始的点，和其它的点
        ReDim clpindexs(closePs(0).Count - 2)
        For i = 2 To closePs(0).Count
            c = closePs(0).Item(i)
            clpindexs(i - 2) = c.Index
        Next i
        For i = 1 To closePs.Length - 1
            ' CloseCount is the last used slot. Each further region extends the array by its Count
            ' - 1 points, written from CloseCount + 1 on. Example: after {5, 7, 9} CloseCount is
            ' 2, and a region with Count 3 writes slots 3 and 4.
            CloseCount = clpindexs.Length - 1
            ReDim Preserve clpindexs((CloseCount + closePs(i).Count - 1))
            For j = 2 To closePs(i).Count
                c = closePs(i).Item(j)
                clpindexs((CloseCount + j - 1)) = c.Index
            Next j
        Next i
        ss = Nothing
        Call FilterFid(clpindexs, ss)
        Indexs = Nothing
        Dim k As Integer
        k = 0
        For i = 0 To ss.Length - 1
            k = 0
            ' Counts how often ss(i) appears in the gathered list; k restarts at 0 for each value.
            For Jjbs = 0 To clpindexs.Length - 1
                If ss(i) = clpindexs(Jjbs) Then
                    k = k + 1
                End If
            Next Jjbs
            If k = 1 Then
                If Indexs Is Nothing Then
                    ReDim Indexs(0)
                Else
                    ReDim Preserve Indexs(Indexs.Length)
                End If
                Indexs(Indexs.Length - 1) = ss(i)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Draws one slab through DrawBoard for each closed region among all temporary-layer objects.
    ''' It uses CalParamByfids, which takes no girder or wall layer. When no region closes, the
    ''' selection is cleared and nothing is drawn.
    ''' </summary>
    Private Sub BoardCreate()
        Dim CDrawing As CloseClass
        Dim closePs() As Collection
        Dim TCNO As Integer

        TCNO = GetRealCNO(BaseComponet.TCNO)
        CDrawing = New CloseClass
        closePs = Nothing
        Dim boardCno() As Integer
        boardCno = Nothing
        CadObj.GetAllObjs(TCNO, boardCno)
        CDrawing.CalParamByfids(CadObj, TCNO, boardCno)
        '找点所在的封闭区域
        CDrawing.GetAllClose(CadObj, TCNO, closePs)
        If closePs Is Nothing OrElse closePs.Length = 0 Then
            CadObj.ClearSelected(True)
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To closePs.Length - 1
            Call DrawBoard(closePs(i))
        Next i

        CDrawing = Nothing
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' Typed values reach the area helper only in mode 3.
        If Styple = 3 Then DrawAreaObj.subTextEnter(Value1, Value2)
    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        '板布置

        Dim closePs() As Collection

        ' In mode 3 a False from the helper ends the command with KeyPress(27). Otherwise the
        ' traced area becomes regions, all drawn after one NewStep, and the helper is cleared and
        ' reinitialised for the next area. Other modes end through KeyPress(0).
        If Styple = 3 Then
            If Not (DrawAreaObj.subRightClick(X, Y, ret)) Then
                DrawAreaObj.ClearParam()
                Call KeyPress(27)
                Exit Sub
            End If
            closePs = Nothing
            Call DrawAreaObj.CreateArea(closePs)
            If Not (closePs Is Nothing) Then
                Call CadObj.NewStep()
                For i As Integer = 0 To closePs.Length - 1
                    Call DrawBoard(closePs(i))
                Next i
            End If
            DrawAreaObj.ClearParam()
            DrawAreaObj.InitParam()
            CadObj.Repaint(1)
        Else
            Call KeyPress(0)
        End If
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        ' Mode 2 lays a slab at the traced point and re-arms the prompt for the next click.
        If Styple = 2 Then
            Call LayBoard(CadObj.TraceReal(0))
            Call SetLayInitState()
            CadObj.Repaint(1)
        ElseIf Styple = 3 Then
            Call DrawAreaObj.subLeftClick(X, Y, ret)
        ElseIf Styple = 4 Then
            ' The first corner only sets Upflag; TraceReal(0) holds that point.
            If Not (Upflag) Then
                Upflag = True
            Else
                ' A second click on the same point is ignored and Upflag stays True, so the
                ' following click is taken as the second corner.
                If ComponentMath.IsSamePoint(CadObj.TraceReal(0), CadObj.TraceReal(1)) Then Exit Sub
                Call CadObj.NewStep()
                Dim layParam As Integer = LayParamClass.ApendLayParam()

                Dim g As UnionBlock = New UnionBlock

                Dim r As GraphyRec
                Dim ptTmp As PointDouble, ptTmp2 As PointDouble
                ptTmp = New PointDouble

                ptTmp2 = New PointDouble
                ' Four edges join corners p0 = TraceReal(0) and p1 = TraceReal(1) through (p0.X,
                ' p1.Y) and (p1.X, p0.Y). Example: p0 (0, 0) and p1 (4000, 3000) give edges from
                ' each corner to (0, 3000) and to (4000, 0).
                ptTmp = CadObj.TraceReal(0)
                ptTmp2.X = CadObj.TraceReal(0).X
                ptTmp2.Y = CadObj.TraceReal(1).Y
                g.data.Add(LayerObjectClass.ConstructGraphy(ptTmp, ptTmp2))


                ptTmp = CadObj.TraceReal(0)
                ptTmp2.X = CadObj.TraceReal(1).X
                ptTmp2.Y = CadObj.TraceReal(0).Y
                g.data.Add(LayerObjectClass.ConstructGraphy(ptTmp, ptTmp2))

                ptTmp = CadObj.TraceReal(1)
                ptTmp2.X = CadObj.TraceReal(1).X
                ptTmp2.Y = CadObj.TraceReal(0).Y
                g.data.Add(LayerObjectClass.ConstructGraphy(ptTmp, ptTmp2))
                ptTmp = CadObj.TraceReal(1)
                ptTmp2.X = CadObj.TraceReal(0).X
                ptTmp2.Y = CadObj.TraceReal(1).Y
                g.data.Add(LayerObjectClass.ConstructGraphy(ptTmp, ptTmp2))

                ' The record takes a new project fid, the current type, the parameter row from
                ' ApendLayParam, and the type's name as caption. The outline goes to the slab
                ' layer, and its label goes to the slab-label layer at GetLabLoction of the block.
                r = New GraphyRec
                r.fid = ProjFid.NextVal()
                r.type = GetCurType()
                r.status = layParam
                r.caption = DBOperationClass.GetNameByType(r.type)
                g.PatternCode = 1
                g.PenCode = 1
                AddGraphy(g, RealPBCNO, r)
                Dim pfont As PointDouble = GetLabLoction(g)
                AddFont(RealPBFCNO, r, CadObj, pfont, pfont, 0)
                CadObj.SetGraphyColor(RealPBFCNO, r.fid, 1)
                ' Resets Upflag so the next click starts a new rectangle.
                Call SetRecInitState()
                CadObj.Repaint(1)
            End If
        End If


    End Sub

    Public Overrides Sub MouseMove(ByVal p As Point)
        If Styple = 3 Then
            Call DrawAreaObj.subMouseMove(p)
        End If
    End Sub
    Public Overrides Sub Leave()
        Call DeleteTempDrawing()
        Call ClearState()
        Call CadObj.Repaint(1)
    End Sub


    ''' <summary>
    ''' Runs the same break-and-close steps as CreateBoard with walls always included, then stores
    ''' the once-only indexes in OutIndexs for LayBoard. The shared clo field does the closing and
    ''' is the instance later passed to GetMidBoard.
    ''' </summary>
    Private Sub GetCloseData()

        Dim closePs() As Collection
        Dim breakObj As GirderBreakClass
        Dim LineVar As Integer
        Dim BoardFids(), WallFids() As Integer
        Dim LineFids() As Integer = Nothing
        Dim WFids() As Integer
        Dim wcno, WallPaper As Integer
        Dim wallCno As Integer
        Call InitLayer("临时图层")

        breakObj = New GirderBreakClass
        breakObj.CadObj = CadObj
        breakObj.fno = GetRealCNO(BaseComponet.TCNO)

        '打断梁
        '得到线
        LineVar = GetRealCNO(GirderClass.LCNO)
        CadObj.GetAllObjs(LineVar, LineFids)
        breakObj.GirderLines(LineVar, LineFids)
        '得到墙的线
        wcno = PaperClass.Getlayerfrom(CadObj.CurPaper)
        WallPaper = PaperClass.GetPaperId("建筑平面图", wcno)
        WallFids = Nothing
        wallCno = GetRealCNO(WallPaper, WallClass.QCNO)
        CadObj.GetAllObjs(wallCno, WallFids)

        Call FilterWallFids(wallCno, WallFids, WFids)
        breakObj.GirderLines(wallCno, WFids)

        BoardFids = Nothing
        CadObj.GetAllObjs(breakObj.fno, BoardFids)

        closePs = Nothing
        clo.CalBoardParamByfids(CadObj, breakObj.fno, BoardFids, LineVar, wallCno)
        '找点所在的封闭区域
        clo.GetAllClose(CadObj, breakObj.fno, closePs)
        ' With no closed region, OutIndexs keeps its previous value because the Erase below is
        ' skipped.
        If closePs Is Nothing OrElse closePs.Length = 0 Then
            CadObj.ClearSelected(True)
            Exit Sub
        End If
        '得到面在墙外的点的索引号
        Erase OutIndexs
        Call GetOutfid(closePs, OutIndexs)

        clo.ReSetData()

    End Sub

    ''' <summary>
    ''' Finds the region around Pt on the temporary layer through GetMidBoard and builds one slab
    ''' from it, using the OutIndexs computed at Init and IsOver False. It returns without drawing
    ''' when no region is found.
    ''' </summary>
    Private Sub LayBoard(ByVal Pt As PointDouble)
        Dim Cno As Integer

        Dim ClosePs As Collection

        Cno = GetRealCNO(BaseComponet.TCNO)

        ClosePs = New Collection
        If Not (GetMidBoard(clo, Cno, Pt, ClosePs)) Then Exit Sub
        '处理单个封闭区域
        Call CreateOutMidBoard(ClosePs, OutIndexs, False)

    End Sub
    ''' <summary>
    ''' 添加那个点的面
    ''' </summary>
    Public Function GetMidBoard(ByVal clo As CloseClass, ByVal fno As Integer, ByVal Pt As PointDouble, ByRef cPs As Collection) As Boolean
        ' Widens a zero-height search band around Pt in ten steps of 3000, giving half-widths of
        ' 3000 to 30000. In each band it takes the line GetOrderLine picks and asks clo for the
        ' closed area from that line through Pt. The first non-empty area is returned in cPs with
        ' True; after ten failed passes the result is False.
        Dim closePs As Collection = Nothing
        Dim minlength As Double = 0
        Dim fid As Integer
        Dim i As Integer
        Dim fids() As Integer
        '找到离光标左边最近的一根线

        For i = 1 To 10

            Dim tempMbr As New MBRVar
            GetMbr(Pt, 3000 * i, tempMbr)
            fids = Nothing
            If Not (CadObj.GetLayerObj(fno, tempMbr.XMin, tempMbr.YMin, tempMbr.XMax, tempMbr.YMax, fids, True)) Then
                Continue For
            End If
            If fids Is Nothing OrElse fids.Length = 0 Then
                Continue For
            End If
            fid = Nothing
            ' minlength carries over between passes, so a later pass accepts only distances at
            ' least as large as the one found before.
            Call GetOrderLine(Pt, fno, fids, minlength, fid)
            ' fid was reset to 0 above, so 0 here means GetOrderLine accepted no line.
            If fid = 0 Then
                Continue For
            End If

            Call clo.GetCloseAreaByPt(CadObj, fno, fid, Pt, closePs)
            If Not closePs Is Nothing Then
                If closePs.Count <> 0 Then
                    cPs = closePs
                    clo = Nothing
                    Return True
                End If
            End If
        Next i


        Return (False)

    End Function


    ''' <summary>
    ''' 得到点的左边最短的一根线的id
    ''' </summary>
    ''' <param name="minLength">离点最小的距离 返回值</param>
    ''' <param name="refid">返回的id号</param>
    Public Sub GetOrderLine(ByVal pt As PointDouble, ByVal fno As Integer, ByVal fids() As Integer, _
                             ByRef minLength As Double, ByRef refid As Integer)
        ' Tests a segment from pt to 5000 units to its right against each line and arc. For every
        ' intersection that IsBreakLine or IsBreakArc accepts, it measures pt.X minus the
        ' intersection's X. The smallest value not below the incoming minLength wins: refid gets
        ' its fid and minLength gets the value. When nothing qualifies, minLength becomes 0 and
        ' refid is left untouched.
        Dim i, fid, c As Integer
        Dim blk As GraphicsBlock = Nothing
        Dim dist As Double
        Dim resultAr() As PointDouble
        Dim pt2 As PointDouble
        Dim retpt As PointDouble
        Dim fStartAngle, fEndAngle As Double
        fid = 0
        Dim minpt As PointDouble = pt
        Dim maxPt As PointDouble = pt
        maxPt.X = maxPt.X + 5000
        Dim minResult As Double = Double.MaxValue
        For i = 0 To fids.Length - 1
            fid = fids(i)
            blk = CadObj.GetObjValue(fno, fid)
            If Not (blk Is Nothing) Then
                retpt = Nothing
                If TypeOf blk Is PolyLineBlock Then
                    retpt = ComponentMath.GetTowLineIntersecPt(CType(blk, PolyLineBlock).ps(0), CType(blk, PolyLineBlock).ps(1), minpt, maxPt)
                    If Not ComponentMath.IsBreakLine(CType(blk, PolyLineBlock).ps(0), CType(blk, PolyLineBlock).ps(1), retpt) Then
                        Continue For
                    Else
                        If (pt.X - retpt.X) >= minLength Then
                            If (pt.X - retpt.X) < minResult Then
                                minResult = pt.X - retpt.X
                                refid = fid
                            End If
                        End If
                    End If
                ElseIf TypeOf blk Is ArcBlock Then
                    resultAr = Nothing
                    pt2 = ComponentMath.GetOriginPtByMbr(blk.DblMbr)
                    dist = ComponentMath.GetRadiusByMbr(blk.DblMbr)
                    ' Arc angles are passed as 360 minus the stored angles, end angle first.
                    ' Example: StartAng 30 and EndAng 120 give fStartAngle 330 and fEndAngle 240.
                    fEndAngle = 360 - CType(blk, ArcBlock).EndAng
                    fStartAngle = 360 - CType(blk, ArcBlock).StartAng
                    ComponentMath.GetArcLineIntersectPt(minpt, maxPt, pt2, dist, fEndAngle, fStartAngle, resultAr)
                    ' Each intersection point is tested on its own, so one arc can supply two
                    ' candidates.
                    For c = 0 To resultAr.Length - 1
                        If ComponentMath.IsBreakArc(pt2, dist, fEndAngle, fStartAngle, resultAr(c)) Then
                            retpt = resultAr(c)
                            If (pt.X - retpt.X) >= minLength Then
                                If (pt.X - retpt.X) < minResult Then
                                    minResult = pt.X - retpt.X
                                    refid = fid
                                End If
                            End If
                        End If

                    Next
                End If

            End If
        Next i
        If minResult = Double.MaxValue Then
            minLength = 0
        Else
            minLength = minResult
        End If
    End Sub
    Private Sub GetMbr(ByVal pt As PointDouble, ByVal Width As Integer, ByRef mbr As MBRVar)
        ' The band runs from pt.X - Width to pt.X + Width at the single height pt.Y. Example:
        ' Width 6000 around (100, 50) gives X from -5900 to 6100 and Y 50.
        mbr.XMin = pt.X - Width
        mbr.XMax = pt.X + Width
        mbr.YMin = pt.Y
        mbr.YMax = pt.Y

    End Sub
    Private Sub FilterSelectfids(ByVal fnos() As Integer, ByVal fids() As Integer, ByRef Selectfids As Collection)
        Dim j, i As Integer
        Dim col As Collection

        ' Each fnos value becomes a string key holding every fid, with no matching between the
        ' arrays. The result is empty when either array is Nothing, and fnos must not repeat
        ' because Collection.Add rejects duplicate keys.
        Selectfids = New Collection

        If fids Is Nothing Then Exit Sub
        If fnos Is Nothing Then Exit Sub
        For j = 0 To fnos.Length - 1
            col = New Collection
            Selectfids.Add(col, CStr(fnos(j)))
            For i = 0 To fids.Length - 1
                CType(Selectfids(CStr(fnos(j))), Collection).Add(fids(i))
            Next i
        Next j

    End Sub

End Class
