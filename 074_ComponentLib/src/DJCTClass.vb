' Places pile-cap outlines on the drawing in one of several layout modes chosen by the shared
' DJCTStyle. It also rebuilds, retypes and copies caps that were placed earlier. Init arms the CAD
' tool for the chosen mode, then the mouse and key overrides build a live preview and commit caps
' through the ApendDJCT overloads. Each cap is a shape on the RealCTCNO layer plus a label on
' RealCTFCNO, both under the same fid, together with a pole parameter record. The colEnterCount
' collection and the angle typed into the SetAngle form are shared by the preview (MouseMove) and
' the commit (LeftClick), so both compute the same insertion point.
Imports Func
Imports CadLib
Public Class DJCTClass
    Inherits BaseClass
    '自定义类型定义
    Public Shared CTCNO As Int32 = 805    '承台 图层号 0层 柱定位
    Public Shared CTFCNO As Int32 = 806    '承台 图层号 1层 柱定位
    ''' <summary>
    ''' Layout mode shared by every instance; Init, LeftClick and RightClick branch on it. Values 1,
    ''' 3, 4 and 5 arm a tool, while 2 leaves Init without one.
    ''' </summary>
    Public Shared DJCTStyle As Int32 = 0    '独立承台布置方式
    '属性
    Public RealCTCNO As Int32 = GetRealCNO(CTCNO)
    Public RealCTFCNO As Int32 = GetRealCNO(CTFCNO)

    ''' <summary>
    ''' Marker pen code: ReDraw repaints shapes carrying this pen with the type's layer pen code,
    ''' and the ApendDJCT overloads with bn = False assign it.
    ''' </summary>
    Public CAD_Pencode As Int32 = 3
    ''' <summary>
    ''' Real layer of the column shapes; Init mode 1 sets it and RightClick mode 1 reads column
    ''' parameters from it.
    ''' </summary>
    Private PoleFno As Integer = 0
    Private srcPen As Pen = Pens.White
    ''' <summary>
    ''' Keyed by component type; the value counts the Enter presses that shift the insertion point.
    ''' KeyPress clears it, so only the current type's count survives and switching type starts
    ''' again from zero.
    ''' </summary>
    Dim colEnterCount As New Collection

    ''' <summary>
    ''' Prepares a placement session: it checks that a component row exists, asks for the layout
    ''' mode, initialises the cap layers, then sets the selection or pick tool and the prompts for
    ''' that mode.
    ''' </summary>
    Public Overrides Sub Init()
        ' Parsed as (IsCurRow() = False) = True, which is true only when there is no current row.
        ' KeyPress(0) then takes its non-Enter branch and calls ResetState.
        If IsCurRow() = False = True Then
            MsgBox("请先增加构件")
            KeyPress(0)
            Exit Sub
        End If
        Dim dlg As New LayStyleDlg
        ' Cancelling the dialog switches the component mode off, so no tool is armed.
        If dlg.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
            ReckonObj.SetComponentMode(ComponentType.None)
            Exit Sub
        End If

        InitLayer("独立承台")

        Select Case DJCTStyle
            Case 1
                Dim paperid As Integer = 0
                ' Column layers are looked up on the paper returned for level 1 of the current
                ' paper's layer, not on the current paper itself.
                paperid = PaperClass.GetPaperId(1, PaperClass.Getlayerfrom(CadObj.CurPaper))
                PoleFno = CadObj.GetRealFno(paperid, PoleClass.ZCNO)
                ReDim CNOArry(1)
                CNOArry(0) = CadObj.GetRealFno(paperid, PoleClass.ZCNO)
                CNOArry(1) = CadObj.GetRealFno(paperid, PoleClass.ZFCNO)
                ' Selection is limited to the two column layers. CNOArry is then reused for the
                ' cap layers, which is possible only because SetTool has already received the
                ' column list.
                CadObj.SetTool(ToolInfo.SelectFromAcad, CNOArry, True)
                CadObj.SetTipInfo(TipType.Message, "请选择柱", "")
                CadObj.SetCursor(CursorType.Cross)
                ReDim CNOArry(1)
                CNOArry(0) = RealCTCNO
                CNOArry(1) = RealCTFCNO
                LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
            Case 2
                Exit Sub
            Case 3
                ' Mode 3 places caps at picked points, rotated by the angle typed into the
                ' SetAngle form that is shown here.
                srcPen = GetSrcPenColor(g_ProperParam.ComboClass.Text)
                SetAngle.Show()
                CadObj.SetTipInfo(TipType.Message, "请拾取点", "")
                CadObj.SetStatusTip("请拾取点")
                CadObj.SetTool(ToolInfo.GetZero, Nothing, True)
                ReDim CNOArry(1)
                CNOArry(0) = RealCTCNO
                CNOArry(1) = RealCTFCNO
                LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
            Case 4
                ' Mode 4 limits selection to the axis layer of the axes paper; LeftClick places
                ' caps where the selected axes cross.
                Dim paperid As Integer = PaperClass.GetAxesPaperId(CadObj.CurPaper)
                ReDim CNOArry(0)
                CNOArry(0) = GetRealCNO(paperid, AxesClass.FNO)
                CadObj.SetTool(ToolInfo.SelectFromAcad, CNOArry, True)
                CadObj.SetTipInfo(TipType.Message, "请拾取第一点", "")
                CadObj.SetStatusTip("请拾取第一点")
                ReDim CNOArry(1)
                CNOArry(0) = RealCTCNO
                CNOArry(1) = RealCTFCNO
                LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
            Case 5
                ' Mode 5 limits selection to the TJCNO layer; LeftClick places caps where the
                ' endpoints of selected objects coincide.
                ReDim CNOArry(0)
                CNOArry(0) = GetRealCNO(TJCNO)
                CadObj.SetTool(ToolInfo.SelectFromAcad, CNOArry, True)
                CadObj.SetTipInfo(TipType.Message, "请拾取第一点", "")
                CadObj.SetStatusTip("请拾取第一点")
                ReDim CNOArry(1)
                CNOArry(0) = RealCTCNO
                CNOArry(1) = RealCTFCNO
                LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        End Select
    End Sub
    ''' <summary>
    ''' Returns the point the cap is centred on. That is trace point 0, unless Enter has been
    ''' pressed for the current type; then it is the position of one outline vertex, counted from
    ''' the trace point, chosen by the press count. The first call for a type registers a count of 0
    ''' and returns the trace point.
    ''' </summary>
    Private Function GetDLJCEnterPt() As PointDouble
        Dim origPt As PointDouble = CadObj.TraceReal(0)
        Dim curtype As String = GetCurType()
        If colEnterCount.Contains(curtype) Then
            Dim Ycount As Integer = colEnterCount.Item(curtype)
            If Ycount = 0 Then Return origPt
            Dim angle As Double = 0
            ' A non-numeric angle counts as 0 degrees, the same rule SetPs uses, so the preview
            ' and this offset agree.
            If IsNumeric(SetAngle.txtSetAngle.Text) Then
                angle = Val(SetAngle.txtSetAngle.Text)
            End If
            Dim ceFno As Integer = g_ProperParam.gridComponent.CurrentRow.Cells(4).Value
            If ZDYAreaClass.IsZDYArea(ceFno) = True Then
                Dim tempGraph As UnionBlock = Nothing
                ZDYAreaClass.GetZDYgraphy(origPt, DBOperationClass.GetPubId(GetCurType), ceFno, angle, tempGraph, -1)
                ' For custom shapes the count cycles through data.Count + 1 values, where 0 means
                ' the trace point. With 3 items, counts 1–3 pick items 1–3, 4 gives the trace
                ' point and 5 picks item 1 again.
                Ycount = Ycount Mod (tempGraph.data.Count + 1)
                If Ycount = 0 Then Return origPt
                Dim begPt As New PointDouble
                Dim endPt As New PointDouble
                CType(tempGraph.data.Item(Ycount), GraphicsBlock).GetBegEndPoint(begPt, endPt)
                Dim tempPt As PointDouble = begPt
                ' Rebuilds the point from the origin using its angle and distance rather than
                ' returning the vertex directly.
                Dim pointAngle As Double = ComponentMath.GetLineAngle(origPt, tempPt)
                Dim distance As Double = ComponentMath.CalcDistance(origPt, tempPt)
                tempPt = ComponentMath.GetExtendPt(origPt, pointAngle, distance)
                Return tempPt
            Else
                Dim Ctps() As PointDouble = Nothing
                ' If the outline cannot be computed, the trace is reset and the plain trace point
                ' is used.
                If GetDJCTPs(GetCurType(), CadObj.TraceReal(0), angle, Ctps, -1) = False Then
                    CadObj.ResetTracePS()
                    Return origPt
                End If
                ' The count wraps over the vertex count. With 4 vertices, counts 1–3 pick vertices
                ' 1–3, 4 returns the trace point and 5 picks vertex 1 again, so vertex 0 is never
                ' chosen by offset.
                Ycount = Ycount Mod Ctps.Length
                If Ycount = 0 Then Return origPt
                Dim tempPt As PointDouble = Ctps(Ycount)
                Dim pointAngle As Double = ComponentMath.GetLineAngle(origPt, tempPt)
                Dim distance As Double = ComponentMath.CalcDistance(origPt, tempPt)
                tempPt = ComponentMath.GetExtendPt(origPt, pointAngle, distance)
                Return tempPt
            End If
        Else
            colEnterCount.Add(0, curtype)
            Return origPt
        End If
    End Function
    ''' <summary>
    ''' Builds the preview shape centred at Pt, either a custom-area union block or a polygon built
    ''' from GetDJCTPs vertices. It returns False only when the polygon vertices cannot be computed,
    ''' after resetting the trace.
    ''' </summary>
    Private Function SetPs(ByVal Pt As PointDouble, ByRef reObj As GraphicsBlock) As Boolean
        Dim angle As Double = 0
        If IsNumeric(SetAngle.txtSetAngle.Text) Then
            angle = Val(SetAngle.txtSetAngle.Text)
        End If
        Dim Ctps() As PointDouble = Nothing
        Dim CNOS() As Integer = Nothing
        Dim mbrRec As New MBRVar
        ' Column 4 of the current component grid row holds the shape type, which decides between a
        ' custom area and a polygon.
        Dim ceFno As Integer = g_ProperParam.gridComponent.CurrentRow.Cells(4).Value
        If ZDYAreaClass.IsZDYArea(ceFno) = True Then
            Dim tempObj As UnionBlock = Nothing
            ZDYAreaClass.GetZDYgraphy(Pt, DBOperationClass.GetPubId(GetCurType), ceFno, angle, tempObj, -1)
            reObj = tempObj
        Else
            If GetDJCTPs(GetCurType(), Pt, angle, Ctps, -1) = False Then
                CadObj.ResetTracePS()
                Return False
            End If
            Dim TempGraphy As GraphicsBlock = Nothing
            TempGraphy = LayerObjectClass.ConstructGraphy(Ctps)
            reObj = TempGraphy
        End If
        Return True
    End Function
    ''' <summary>
    ''' The screen point p is ignored; the preview follows the trace point, shifted through
    ''' GetDLJCEnterPt, and DrawSrc draws it.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        Dim Pt As PointDouble = GetDLJCEnterPt()
        Dim TempGraphy As GraphicsBlock = Nothing
        If SetPs(Pt, TempGraphy) = False Then Exit Sub
        DrawSrc(TempGraphy)
    End Sub
    ''' <summary>
    ''' Enter advances the insertion-point offset for the current type and redraws the preview at
    ''' once; any other key resets the tool state. Init and RightClick call this with 0 to force
    ''' that reset.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If key = VK_RETURN Then
            Dim origPt As PointDouble = CadObj.TraceReal(0)
            Dim curtype As String = GetCurType()
            If colEnterCount.Contains(curtype) Then
                Dim Ycount As Integer = colEnterCount.Item(curtype)
                Ycount = Ycount + 1
                ' A Collection item cannot be reassigned by key, so the collection is cleared and
                ' the new count is re-added. This also drops the counts kept for other types.
                ' Example: count 2 becomes 3.
                colEnterCount.Clear()
                colEnterCount.Add(Ycount, curtype)
            Else
                ' Normally unreachable after a MouseMove, because GetDLJCEnterPt has already
                ' registered the type; here the first Enter only registers 0.
                colEnterCount.Add(0, curtype)
            End If
            CadObj.Repaint(1)
            Dim rectPoint As Point
            ' An empty Point is enough, since MouseMove reads the trace point instead of its
            ' argument.
            MouseMove(rectPoint)
        Else
            ResetState()
        End If
    End Sub
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub
    ''' <summary>
    ''' In mode 1 a right click finishes the column selection and places a cap on each filtered
    ''' column at that column's position and angles. In every other mode it resets the tool.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Select Case DJCTStyle
            Case 1
                If CadObj.SelectFid Is Nothing Then KeyPress(0) : Exit Sub
                Dim SelFids() As Integer = Nothing
                FilterFid(CadObj.SelectFid, SelFids)
                If SelFids Is Nothing Then CadObj.ClearSelected(True) : Exit Sub
                Dim GrphRec As New GraphyRec
                ' One NewStep call precedes the loop and covers every cap added in this batch.
                CadObj.NewStep()
                For i As Int32 = 0 To SelFids.Length - 1
                    CadObj.GetRecByfid(PoleFno, SelFids(i), GrphRec)
                    Dim tempPt As New PointDouble
                    Dim tempAng As Double = 0
                    Dim tempJXAng As Double = 0
                    ' Columns whose parameters cannot be read are skipped silently.
                    If GetPoleParam(CadObj, PoleFno, SelFids(i), tempPt.X, tempPt.Y, tempAng, tempJXAng) = False Then Continue For
                    Dim Ctps() As PointDouble = Nothing
                    ' A failed outline stops the whole batch. Caps already added stay, and the
                    ' selection is cleared without a repaint.
                    If GetDJCTPs(GetCurType(), tempPt, tempAng, Ctps, -1) = False Then CadObj.ClearSelected(True) : Exit Sub
                    ApendDJCT(tempPt, tempAng, Ctps, GetCurType, tempJXAng)
                Next
                CadObj.ClearSelected(True)
                CadObj.Repaint(1)
            Case Else
                KeyPress(0)
                Exit Sub
        End Select
    End Sub
    ''' <summary>
    ''' Reports whether a candidate shape overlaps any existing cap. Only shapes on RealCTCNO inside
    ''' the candidate's bounding rectangle are tested. A Nothing shape counts as overlapping, so
    ''' callers never add it.
    ''' </summary>
    Private Function IsDJCTOver(ByVal obj As GraphicsBlock) As Boolean
        If obj Is Nothing Then Return True
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(obj, mbr)
        Dim tempArr() As GraphicsBlock = Nothing
        LayerObjectClass.GetGraphyByMBR(CadObj, mbr, RealCTCNO, tempArr)
        If tempArr IsNot Nothing Then
            For i As Integer = 0 To tempArr.Length - 1
                If OverlayClass.IsOverGraphy(obj, tempArr(i)) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Commits caps for the current mode. Mode 1 only collects the selection, which RightClick
    ''' consumes; modes 3, 4 and 5 add caps immediately and then reset the trace and repaint.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Select Case DJCTStyle
            Case 1
                CadObj.GetSelectedObj()
                Exit Select
            Case 3
                ' The angle is an Integer here, so Val's Double result is rounded on assignment
                ' (30.6 becomes 31), whereas SetPs keeps the Double.
                Dim angle As Integer = 0
                If IsNumeric(SetAngle.txtSetAngle.Text) = False Then
                    angle = 0
                Else
                    angle = Val(SetAngle.txtSetAngle.Text)
                End If
                Dim Pt As PointDouble = GetDLJCEnterPt()
                Dim ceFno As Integer = g_ProperParam.gridComponent.CurrentRow.Cells(4).Value
                ' Custom-area caps are added without an overlap test; polygon caps are rejected
                ' with an overlap message and nothing is added.
                If ZDYAreaClass.IsZDYArea(ceFno) = True Then
                    Dim tempObj As UnionBlock = Nothing
                    ZDYAreaClass.GetZDYgraphy(Pt, DBOperationClass.GetPubId(GetCurType), ceFno, angle, tempObj, -1)
                    CadObj.NewStep()
                    ApendDJCT(Pt, angle, tempObj, GetCurType, -1)
                Else
                    Dim Ctps() As PointDouble = Nothing
                    If GetDJCTPs(GetCurType, Pt, angle, Ctps, -1) = False Then CadObj.ResetTracePS() : Exit Sub
                    Dim temp As GraphicsBlock = LayerObjectClass.ConstructGraphy(Ctps)
                    If IsDJCTOver(temp) = True Then
                        MsgBox("重合！")
                        Exit Sub
                    End If
                    CadObj.NewStep()
                    ApendDJCT(Pt, angle, Ctps, GetCurType, -1)
                End If

                CadObj.ResetTracePS()
                CadObj.Repaint(1)

            Case 4
                CadObj.GetSelectedObj()
                Dim paperid As Integer = PaperClass.GetAxesPaperId(CadObj.CurPaper)
                Dim axesrealFno As Integer = GetRealCNO(paperid, AxesClass.FNO)
                If CadObj.SelectFid Is Nothing Then Exit Sub
                If CadObj.SelectFid.Length < 2 Then Exit Sub
                ' Every unordered pair of selected axes is intersected, so n axes give n(n-1)/2
                ' candidates; 3 axes give 3. Caps are placed at angle 0, each under its own
                ' NewStep.
                For i As Integer = 0 To CadObj.SelectFid.Length - 2
                    For j As Integer = i + 1 To CadObj.SelectFid.Length - 1
                        Dim interPt As PointDouble = GetInterPtByAxesfid(axesrealFno, CadObj.SelectFid.GetValue(i), axesrealFno, CadObj.SelectFid.GetValue(j))
                        ' Pairs that do not cross give an empty point and are skipped.
                        If ComponentMath.IsPtDblNothing(interPt) = True Then Continue For

                        Dim ceFno As Integer = g_ProperParam.gridComponent.CurrentRow.Cells(4).Value
                        If ZDYAreaClass.IsZDYArea(ceFno) = True Then
                            Dim tempObj As UnionBlock = Nothing
                            ZDYAreaClass.GetZDYgraphy(interPt, DBOperationClass.GetPubId(GetCurType), ceFno, 0, tempObj, -1)
                            CadObj.NewStep()
                            ApendDJCT(interPt, 0, tempObj, GetCurType, -1)
                        Else
                            Dim Ctps() As PointDouble = Nothing
                            If GetDJCTPs(GetCurType, interPt, 0, Ctps, -1) = False Then CadObj.ResetTracePS() : Exit Sub
                            Dim temp As GraphicsBlock = LayerObjectClass.ConstructGraphy(Ctps)
                            If IsDJCTOver(temp) = True Then
                                MsgBox("重合！")
                                ' An overlap stops the remaining pairs. Earlier caps from this
                                ' click stay, and the selection is not cleared.
                                Exit Sub
                            End If
                            CadObj.NewStep()
                            ApendDJCT(interPt, 0, Ctps, GetCurType, -1)
                        End If
                    Next
                Next
                CadObj.ClearSelected(True)
                CadObj.ResetTracePS()
                CadObj.Repaint(1)
            Case 5
                CadObj.GetSelectedObj()
                Dim ptarrary As New ArrayList

                ' Collects each endpoint shared by selected TJCNO objects; a cap goes on each at
                ' angle 0 with no overlap test.
                GetTTJPointDouble(GetRealCNO(TJCNO), CadObj.SelectFid, ptarrary)
                For i As Integer = 0 To ptarrary.Count - 1
                    Dim Ctps() As PointDouble = Nothing
                    If GetDJCTPs(GetCurType, ptarrary(i), 0, Ctps, -1) = False Then CadObj.ResetTracePS() : Exit Sub
                    ApendDJCT(ptarrary(i), 0, Ctps, GetCurType, -1)
                Next
                CadObj.ClearSelected(True)
                CadObj.ResetTracePS()
                CadObj.Repaint(1)

        End Select
    End Sub
    ''' <summary>
    ''' Closes the angle form and removes the preview before clearing state, so nothing temporary
    ''' remains on screen.
    ''' </summary>
    Public Overrides Sub Leave()
        SetAngle.Close()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    '－－－－－－－－－－－－－－－－
    ' 删除下层图元 俩层 构件对象
    '－－－－－－－－－－－－－－－－－
    Public Overrides Function Delete(ByVal fno As Int32, ByVal fid As Int32) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
    End Function
    ''' <summary>
    ''' Retypes existing caps. Each one is rebuilt at its stored centre, rotation and second angle
    ''' using the new type's shape, under a new fid, and then the old shape and label are deleted.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Int32, ByVal type As Int32)
        Dim iFbks As Int32 = 0
        For i As Int32 = 0 To fids.Length - 1
            iFbks = fids(i)
            Dim rotate As Double = 0
            Dim JxRot As Double = 0
            Dim tempPt As PointDouble
            Dim pointX As Double
            Dim pointY As Double
            If LayParamClass.GetPoleParam(CadObj, RealCTCNO, fids(i), pointX, pointY, rotate, JxRot) = False Then Continue For
            tempPt = New PointDouble(pointX, pointY)
            ' The shape kind comes from the new type's record, not from the component grid.
            Dim ceFno As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(type))
            If ZDYAreaClass.IsZDYArea(ceFno) = True Then
                Dim tempObj As UnionBlock = Nothing
                ZDYAreaClass.GetZDYgraphy(tempPt, DBOperationClass.GetPubId(type), ceFno, rotate, tempObj, JxRot)
                ChangeNameDJCT(RealCTCNO, fids(i), tempPt, rotate, tempObj, type, JxRot)
            Else
                Dim Ctps() As PointDouble = Nothing
                ' Caps whose parameters or outline cannot be obtained are skipped and left
                ' unchanged.
                If GetDJCTPs(type, tempPt, rotate, Ctps, JxRot) = False Then Continue For
                ChangeNameDJCT(RealCTCNO, fids(i), tempPt, rotate, Ctps, type, JxRot)
            End If

            ' Deletion must come after ChangeNameDJCT, because that method reads the old label's
            ' pen code at fno + 1 under the old fid.
            Delete(RealCTCNO, iFbks)
        Next
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Redraws every cap of each type linked to pubid on every paper that holds one. Each cap keeps
    ''' its fid, centre and angles, and its pen codes are chosen as described below. graphytype
    ''' decides whether all of them are rebuilt as custom areas or as polygons.
    ''' </summary>
    Public Overrides Sub ReDraw(ByVal theCadobj As CadCore, ByVal pubid As Integer, ByVal graphytype As Integer)
        CadObj = theCadobj
        Dim LabPenCode As Integer
        Dim paperIds() As Integer = Nothing
        Dim PenCode As Integer
        Dim fids() As Integer
        Dim types() As Integer = Nothing
        DBOperationClass.GetTypebyPubId(pubid, paperIds, types)
        If types Is Nothing Then Exit Sub
        fids = Nothing
        For i As Integer = 0 To types.Length - 1
            Dim realFno As Integer = GetRealCNO(paperIds(i), CTCNO)
            ' fids is filled per type and paper; each paper has its own real cap layer, derived
            ' from CTCNO.
            GetFidsByType(realFno, CadObj, types(i), fids)
            If fids IsNot Nothing AndAlso fids.Length <> 0 Then
                Dim caption As String = DBOperationClass.GetNameByType(types(i))
                PenCode = DBOperationClass.GetLayPenCode(types(i))
                For j As Integer = 0 To fids.Length - 1
                    Dim srcObj As GraphicsBlock = CadObj.GetObjValue(realFno, fids(j))
                    If srcObj Is Nothing Then Continue For
                    Dim centerPt As New PointDouble
                    Dim rotate As Double = 0
                    Dim jxAng As Double = 0
                    If LayParamClass.GetPoleParam(CadObj, realFno, fids(j), centerPt.X, centerPt.Y, rotate, jxAng) = False Then Continue For
                    ' The status code is taken from editing the pole record with the same values
                    ' that were just read.
                    Dim StatusCode As Integer = LayParamClass.EditPoleParam(CadObj, realFno, fids(j), centerPt.X, centerPt.Y, rotate, jxAng)
                    Dim GrphRec As New GraphyRec
                    GrphRec.fid = fids(j)
                    GrphRec.type = types(i)
                    GrphRec.caption = caption
                    GrphRec.status = StatusCode
                    Dim lineObj As GraphicsBlock = CadObj.GetObjValue(realFno, GrphRec.fid)
                    Dim fontObj As GraphicsBlock = CadObj.GetObjValue(realFno + 1, GrphRec.fid)
                    ' Shape pen: a cap carrying the marker pen CAD_Pencode takes the type's layer
                    ' pen; any other pen is kept. For example, pen 3 becomes the type pen, while a
                    ' pen of 7 stays 7.
                    If lineObj.PenCode <> CAD_Pencode Then
                        PenCode = srcObj.PenCode
                    Else
                        PenCode = DBOperationClass.GetLayPenCode(types(i))
                    End If
                    ' Label pen: marker-pen caps get the same pen as the shape, and other caps
                    ' keep their existing label pen.
                    If lineObj.PenCode = CAD_Pencode Then
                        LabPenCode = PenCode
                    Else
                        LabPenCode = fontObj.PenCode
                    End If
                    If ZDYAreaClass.IsZDYArea(graphytype) Then
                        Dim tempObj As UnionBlock = Nothing
                        ZDYAreaClass.GetZDYgraphy(centerPt, DBOperationClass.GetPubId(types(i)), graphytype, rotate, tempObj, jxAng)
                        ' The old shape and label are deleted just before re-adding them with the
                        ' same fid, so the fid does not change.
                        CadObj.DeleteObject(realFno, GrphRec.fid)
                        CadObj.DeleteObject(realFno + 1, GrphRec.fid)
                        tempObj.PenCode = PenCode
                        AddGraphy(tempObj, realFno, GrphRec)
                        AddFont(realFno + 1, GrphRec, CadObj, GetLabPt(tempObj), GetLabPt(tempObj), LabPenCode)
                    Else
                        Dim Ctps() As PointDouble = Nothing
                        GetDJCTPs(types(i), centerPt, rotate, Ctps, jxAng)
                        ' A failed outline skips the cap and leaves the old one in place.
                        If Ctps Is Nothing Then Continue For
                        CadObj.DeleteObject(realFno, GrphRec.fid)
                        CadObj.DeleteObject(realFno + 1, GrphRec.fid)
                        AddLines(realFno, GrphRec, CadObj, Ctps, PenCode, 0)
                        AddFont(realFno + 1, GrphRec, CadObj, GetLabPt(Ctps), GetLabPt(Ctps), LabPenCode)
                    End If
                Next
            End If
        Next
        CadObj.ResetTracePS()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Replaces the target paper's caps with copies of the source paper's caps. The target cap
    ''' layers are cleared, CopyCom maps source types to target types, and each shape and label is
    ''' appended under a fresh fid with the mapped type and caption. The CadObj parameter shadows
    ''' the inherited field.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim CNOs(1) As Integer
        CNOs(0) = CadObj.GetRealFno(mPaperId, CTCNO)
        CNOs(1) = CadObj.GetRealFno(mPaperId, CTFCNO)
        Dim mFno As Integer
        Dim destTypes() As Integer
        Dim srcTypes() As Integer
        Dim PenCode As Integer = DBOperationClass.GetLayPenCode(comptype)
        ' Clearing comes before InitLayer and the copy, so caps already on the target paper are
        ' not kept alongside the copies.
        LayerObjectClass.ClearLayer(CNOs, PenCode, CadObj)
        InitLayer("独立承台", mPaperId)
        srcTypes = Nothing
        destTypes = Nothing
        CopyCom(yPaperId, mPaperId, comptype, srcTypes, destTypes)
        Dim yFno As Integer = 0
        mFno = 0
        yFno = CadObj.GetRealFno(yPaperId, CTCNO)
        mFno = CadObj.GetRealFno(mPaperId, CTCNO)
        If srcTypes Is Nothing Then Exit Sub
        For i As Integer = 0 To srcTypes.Length - 1
            Dim fids() As Integer = Nothing
            LayerObjectClass.GetFidsByType(yFno, CadObj, srcTypes(i), fids)
            If fids IsNot Nothing AndAlso fids.Length <> 0 Then
                ' srcTypes and destTypes are parallel arrays, so index i pairs a source type with
                ' its target type.
                Dim newType As Integer = destTypes(i)
                Dim GrphRec As New GraphyRec
                GrphRec.caption = DBOperationClass.GetNameByType(newType)
                GrphRec.type = newType
                For j As Integer = 0 To fids.Length - 1
                    Dim oldFid As Integer = fids(j)
                    Dim newFid As Integer = ProjFid.NextVal
                    Dim StatusCode As Integer = LayParamClass.EditLayParam(CadObj, yFno, oldFid, 0, 0)
                    GrphRec.fid = newFid
                    GrphRec.status = StatusCode
                    Dim obj As GraphicsBlock = CadObj.GetObjValue(yFno, oldFid)
                    ' The shape and its label use the same new fid, which keeps the pairing that
                    ' Delete relies on.
                    CadObj.AppendObject(mFno, obj, GrphRec)
                    obj = CadObj.GetObjValue(yFno + 1, oldFid)
                    CadObj.AppendObject(mFno + 1, obj, GrphRec)
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Finds where two axis objects cross. Line-with-line uses the first two vertices of each
    ''' polyline. Line-with-arc or line-with-ellipse treats the curve as a circle from its bounding
    ''' rectangle and returns the first hit lying on both the curve's angle range and the segment.
    ''' Any other pairing, or no hit, returns an empty point.
    ''' </summary>
    Private Function GetInterPtByAxesfid(ByVal fno1 As Integer, ByVal fid1 As Integer, ByVal fno2 As Integer, ByVal fid2 As Integer) As PointDouble
        Dim retPt As PointDouble
        Dim obj1 As GraphicsBlock = CadObj.GetObjValue(fno1, fid1)
        Dim obj2 As GraphicsBlock = CadObj.GetObjValue(fno2, fid2)
        Dim emptyPt As PointDouble
        If obj1 Is Nothing OrElse obj2 Is Nothing Then Return emptyPt
        If TypeOf obj1 Is PolyLineBlock Then
            Dim linePs(1) As PointDouble
            linePs = CType(obj1, PolyLineBlock).ps
            If TypeOf obj2 Is PolyLineBlock Then
                Return ComponentMath.GetTowLineIntersecPt(linePs(0), linePs(1), CType(obj2, PolyLineBlock).ps(0), CType(obj2, PolyLineBlock).ps(1))
            End If
            Dim interPs() As PointDouble = Nothing
            Dim centerPt As PointDouble = ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
            Dim radius As Double = ComponentMath.GetRadiusByMbr(obj2.DblMbr)
            Dim startAng As Double = 0
            Dim endAng As Double = 0
            If TypeOf obj2 Is ArcBlock Then
                ' Arc angles are mirrored and their ends swapped, so an arc from 30 to 90 is
                ' tested over 270 to 330.
                startAng = 360 - CType(obj2, ArcBlock).EndAng
                endAng = 360 - CType(obj2, ArcBlock).StartAng
            ElseIf TypeOf obj2 Is EllipseBlock Then
                ' An ellipse is tested as a full circle, 0 to 360.
                startAng = 0
                endAng = 360
            End If
            ComponentMath.GetArcLineIntersectPt(linePs(0), linePs(1), centerPt, radius, startAng, endAng, interPs)
            If interPs Is Nothing Then Return emptyPt
            For i As Integer = 0 To interPs.Length - 1
                If ComponentMath.IsBreakArc(centerPt, radius, startAng, endAng, interPs(i)) And ComponentMath.IsBreakLine(linePs(0), linePs(1), interPs(i)) Then
                    Return interPs(i)
                End If
            Next
        ElseIf TypeOf obj1 Is ArcBlock Then
            Dim centerPt As PointDouble = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
            Dim radius As Double = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
            Dim startAng As Double = 360 - CType(obj1, ArcBlock).EndAng
            Dim endAng As Double = 360 - CType(obj1, ArcBlock).StartAng
            If TypeOf obj2 Is PolyLineBlock Then
                Dim linePs(1) As PointDouble
                linePs = CType(obj2, PolyLineBlock).ps
                Dim interPs() As PointDouble = Nothing
                ComponentMath.GetArcLineIntersectPt(linePs(0), linePs(1), centerPt, radius, startAng, endAng, interPs)
                If interPs Is Nothing Then Return emptyPt
                For i As Integer = 0 To interPs.Length - 1
                    If ComponentMath.IsBreakArc(centerPt, radius, startAng, endAng, interPs(i)) And ComponentMath.IsBreakLine(linePs(0), linePs(1), interPs(i)) Then
                        Return interPs(i)
                    End If
                Next
            Else
                Return emptyPt
            End If
        End If
        Return retPt
    End Function
    '》》》》》》》》》》》》》》》
    '辅助函数 
    '    取得独立柱位置 arraylist
    '》》》》》》》》》》》》》》》》》》》》》》》》》》
    Private Sub GetTTJPointDouble(ByVal fno As Int32, ByVal FIDS() As Int32, ByRef Ps As ArrayList)
        If FIDS Is Nothing Then Exit Sub
        If FIDS.Length = 0 Then Exit Sub
        Dim ptr1 As New PointDouble
        Dim ptr2 As New PointDouble
        Dim selobj As GraphicsBlock = Nothing
        Dim rec As New GraphyRec
        Dim ps2() As PointDouble = Nothing
        For i As Int32 = 0 To FIDS.Length - 1
            CadObj.GetRecByfid(fno, FIDS(i), rec)
            If rec.type = -1 Then Continue For
            selobj = CadObj.GetObjValue(fno, FIDS(i))
            If selobj Is Nothing Then Continue For
            If selobj.PenCode = 1 Or selobj.PenCode = 2 Then
                ComponentMath.GetBegEndPt(selobj, ptr1, ptr2)
                If ps2 Is Nothing Then
                    ReDim ps2(1)
                Else
                    ' ps2 grows by two slots per object, holding that object's begin and end
                    ' points in the last two slots.
                    ReDim Preserve ps2(ps2.Length + 1)
                End If
                ps2(ps2.Length - 2) = ptr1
                ps2(ps2.Length - 1) = ptr2
            End If
        Next
        If ps2 Is Nothing Then Exit Sub
        If ps2.Length = 0 Then Exit Sub
        For i As Int32 = 0 To ps2.Length - 2
            For j As Int32 = i + 1 To ps2.Length - 1
                If ComponentMath.IsSamePoint(ps2(i), ps2(j)) Then
                    ' Exit For leaves only the inner loop; the outer loop continues with the next
                    ' point.
                    If Ps.Contains(ps2(i)) Then Exit For
                    Ps.Add(ps2(i))
                    Exit For
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Computes the four footprint corners of the cap at fno/fid from its stored centre and
    ''' dimension list, then rotates them by the stored second angle about the centre. It returns
    ''' False when parameters or dimensions are missing or any exception occurs.
    ''' </summary>
    Public Function CalDJCTFourPs(ByVal fno As Integer, ByVal fid As Integer, ByRef fourPs() As PointDouble) As Boolean
        Dim pointX As Double = 0
        Dim pointY As Double = 0
        Dim angle As Double = 0
        Dim jxAngle As Double = 0
        If LayParamClass.GetPoleParam(CadObj, fno, fid, pointX, pointY, angle, jxAngle) = False Then Return False
        Dim rec As New GraphyRec
        CadObj.GetObjValue(fno, fid, rec)
        Dim graphyId As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(rec.type))
        Try
            Dim mapInfo() As Integer = Nothing
            DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(rec.type), mapInfo)
            If mapInfo Is Nothing Then
                Return False
            End If
            Select Case graphyId
                Case 40
                    '40 正方形     
                    ReDim fourPs(3)
                    ' Centred rectangle: width 1000 and height 800 at (0,0) give (-500,-400),
                    ' (500,-400), (500,400), (-500,400).
                    fourPs(0).X = pointX - (mapInfo.GetValue(0) / 2)
                    fourPs(0).Y = pointY - (mapInfo.GetValue(1) / 2)
                    fourPs(1).X = pointX + (mapInfo.GetValue(0) / 2)
                    fourPs(1).Y = pointY - (mapInfo.GetValue(1) / 2)
                    fourPs(2).X = pointX + (mapInfo.GetValue(0) / 2)
                    fourPs(2).Y = pointY + (mapInfo.GetValue(1) / 2)
                    fourPs(3).X = pointX - (mapInfo.GetValue(0) / 2)
                    fourPs(3).Y = pointY + (mapInfo.GetValue(1) / 2)
                Case 43
                    ReDim fourPs(3)
                    ' Here the width is the sum of entries 0 to 2, starting entry 0 plus half of
                    ' entry 1 left of centre. The height is entries 3 + 4, starting half of entry
                    ' 3 below. Example: 200, 400, 200, 600, 300 at (0,0) give x from -400 to 400
                    ' and y from -300 to 600.
                    fourPs(0).X = pointX - mapInfo.GetValue(0) - mapInfo.GetValue(1) / 2
                    fourPs(0).Y = pointY - mapInfo.GetValue(3) / 2
                    fourPs(1).X = fourPs(0).X + mapInfo.GetValue(0) + mapInfo.GetValue(1) + mapInfo.GetValue(2)
                    fourPs(1).Y = fourPs(0).Y
                    fourPs(2).X = fourPs(1).X
                    fourPs(2).Y = fourPs(1).Y + mapInfo.GetValue(3) + mapInfo.GetValue(4)
                    fourPs(3).X = fourPs(2).X - mapInfo.GetValue(0) - mapInfo.GetValue(1) - mapInfo.GetValue(2)
                    fourPs(3).Y = fourPs(2).Y
                Case 44
                    ReDim fourPs(3)
                    ' Here the width is entry 0, centred; the height is entries 2 + 3, starting
                    ' entry 1 below the centre.
                    fourPs(0).X = pointX - mapInfo.GetValue(0) / 2
                    fourPs(0).Y = pointY - mapInfo.GetValue(1)
                    fourPs(1).X = fourPs(0).X + mapInfo.GetValue(0)
                    fourPs(1).Y = fourPs(0).Y
                    fourPs(2).X = fourPs(1).X
                    fourPs(2).Y = fourPs(1).Y + mapInfo.GetValue(2) + mapInfo.GetValue(3)
                    fourPs(3).X = fourPs(2).X - mapInfo.GetValue(0)
                    fourPs(3).Y = fourPs(2).Y
                Case 45
                    ReDim fourPs(3)
                    ' Entry 0 is not used here: width is entry 1 and height is entry 2, both
                    ' centred.
                    fourPs(0).X = pointX - mapInfo.GetValue(1) / 2
                    fourPs(0).Y = pointY - mapInfo.GetValue(2) / 2
                    fourPs(1).X = fourPs(0).X + mapInfo.GetValue(1)
                    fourPs(1).Y = fourPs(0).Y
                    fourPs(2).X = fourPs(1).X
                    fourPs(2).Y = fourPs(1).Y + mapInfo.GetValue(2)
                    fourPs(3).X = fourPs(2).X - mapInfo.GetValue(1)
                    fourPs(3).Y = fourPs(2).Y
                Case Else
                    Dim pubid As Integer = DBOperationClass.GetPubId(rec.type)
                    Dim centerPt As New PointDouble(pointX, pointY)
                    ' Other shapes ask the custom-area helper for corners at rotation 0, since the
                    ' loop below applies the rotation.
                    ZDYAreaClass.GetZDYAreaFourPs(centerPt, pubid, graphyId, 0, -1, fourPs)
            End Select

            For i As Integer = 0 To fourPs.Length - 1
                ' Only the second stored angle rotates the corners; the placement rotation is not
                ' applied here.
                ComponentMath.RotatePoint(fourPs(i), jxAngle, New PointDouble(pointX, pointY))
            Next
            Return True
        Catch ex As Exception
            MsgBox("得柱偏心坐标出错！")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Adds a polygon cap. It records the pole parameters to get a status code, assigns a fresh
    ''' fid, then writes the outline on RealCTCNO and a label at GetLabPt on RealCTFCNO under the
    ''' same fid, using the type's layer pen.
    ''' </summary>
    Public Sub ApendDJCT(ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal ctps() As PointDouble, ByVal type As Integer, ByVal jxAng As Double)

        Dim StatusCode As Integer = LayParamClass.ApendPoleParam(CenterPt.X, CenterPt.Y, rotate, jxAng)
        Dim PenCode As Integer
        Dim GrphRec As New GraphyRec

        GrphRec.fid = ProjFid.NextVal
        GrphRec.type = type
        GrphRec.status = StatusCode
        GrphRec.caption = DBOperationClass.GetNameByType(GrphRec.type)
        PenCode = DBOperationClass.GetLayPenCode(GrphRec.type)
        AddLines(RealCTCNO, GrphRec, CadObj, ctps, PenCode, 0)

        Dim LabPt As PointDouble = GetLabPt(ctps)
        AddFont(RealCTFCNO, GrphRec, CadObj, LabPt, LabPt, PenCode)
    End Sub
    ''' <summary>
    ''' Writes a retyped polygon cap under a new fid on RealCTCNO. The status code comes from
    ''' editing the old record. The old label at fno + 1 must still exist, since its pen code is
    ''' read here.
    ''' </summary>
    Public Sub ChangeNameDJCT(ByVal fno As Int32, ByVal fid As Int32, ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal ctps() As PointDouble, ByVal type As Integer, ByVal jxAng As Double)

        Dim StatusCode As Integer = LayParamClass.EditPoleParam(CadObj, fno, fid, CenterPt.X, CenterPt.Y, rotate, jxAng)
        Dim PenCode As Integer
        Dim GrphRec As New GraphyRec

        GrphRec.fid = ProjFid.NextVal
        GrphRec.type = type
        GrphRec.status = StatusCode
        GrphRec.caption = DBOperationClass.GetNameByType(GrphRec.type)
        PenCode = DBOperationClass.GetLayPenCode(GrphRec.type)
        AddLines(RealCTCNO, GrphRec, CadObj, ctps, PenCode, 0)

        Dim LabPt As PointDouble = GetLabPt(ctps)
        Dim tempObj As GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        ' Label pen parity: an odd old label pen gives the type pen, an even one gives the type
        ' pen + 1. For example, an old pen of 5 gives PenCode, and 4 gives PenCode + 1.
        If tempObj.PenCode Mod 2 = 1 Then
            AddFont(RealCTFCNO, GrphRec, CadObj, LabPt, LabPt, PenCode)
        Else
            AddFont(RealCTFCNO, GrphRec, CadObj, LabPt, LabPt, PenCode + 1)
        End If

    End Sub

    ''' <summary>
    ''' Adds a prebuilt shape (a custom-area union or an ellipse) as a cap, painting it with the
    ''' type's pen. Nothing is added when the shape is Nothing.
    ''' </summary>
    Public Sub ApendDJCT(ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal graphy As GraphicsBlock, ByVal type As Integer, ByVal jxAng As Double)
        If graphy Is Nothing Then Exit Sub
        Dim StatusCode As Integer = LayParamClass.ApendPoleParam(CenterPt.X, CenterPt.Y, rotate, jxAng)
        Dim PenCode As Integer
        Dim GrphRec As New GraphyRec
        GrphRec.type = type
        GrphRec.fid = ProjFid.NextVal
        GrphRec.status = StatusCode
        GrphRec.caption = DBOperationClass.GetNameByType(GrphRec.type)
        PenCode = DBOperationClass.GetLayPenCode(GrphRec.type)
        graphy.PenCode = PenCode
        AddGraphy(graphy, RealCTCNO, GrphRec)
        Dim LabPt As PointDouble
        LabPt = New PointDouble
        If TypeOf graphy Is UnionBlock Then
            LabPt = GetLabPt(CType(graphy, UnionBlock))
        ElseIf TypeOf graphy Is EllipseBlock Then
            ' The ellipse label sits at the top-right of its bounding circle, 100 units higher:
            ' centre (0,0) with radius 500 gives (500,600). Other block kinds keep the freshly
            ' constructed point.
            Dim tempPt As PointDouble = ComponentMath.GetOriginPtByMbr(graphy.DblMbr)
            Dim tempRadious As Double = ComponentMath.GetRadiusByMbr(graphy.DblMbr)
            LabPt.X = tempPt.X + tempRadious
            LabPt.Y = tempPt.Y + tempRadious + 100
        End If
        AddFont(RealCTFCNO, GrphRec, CadObj, LabPt, LabPt, PenCode)
    End Sub
    ''' <summary>
    ''' Retypes a prebuilt shape under a new fid. It uses the same label rules as the polygon
    ''' version, including the odd/even pen rule, so the old label at fno + 1 must still exist.
    ''' </summary>
    Public Sub ChangeNameDJCT(ByVal fno As Int32, ByVal fid As Int32, ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal graphy As GraphicsBlock, ByVal type As Integer, ByVal jxAng As Double)
        If graphy Is Nothing Then Exit Sub
        Dim StatusCode As Integer = LayParamClass.EditPoleParam(CadObj, fno, fid, CenterPt.X, CenterPt.Y, rotate, jxAng)
        Dim PenCode As Integer
        Dim GrphRec As New GraphyRec
        GrphRec.type = type
        GrphRec.fid = ProjFid.NextVal
        GrphRec.status = StatusCode
        GrphRec.caption = DBOperationClass.GetNameByType(GrphRec.type)
        PenCode = DBOperationClass.GetLayPenCode(GrphRec.type)
        graphy.PenCode = PenCode
        AddGraphy(graphy, RealCTCNO, GrphRec)
        Dim LabPt As New PointDouble
        If TypeOf graphy Is UnionBlock Then
            LabPt = GetLabPt(CType(graphy, UnionBlock))
        ElseIf TypeOf graphy Is EllipseBlock Then
            Dim tempPt As PointDouble = ComponentMath.GetOriginPtByMbr(graphy.DblMbr)
            Dim tempRadious As Double = ComponentMath.GetRadiusByMbr(graphy.DblMbr)
            LabPt.X = tempPt.X + tempRadious
            LabPt.Y = tempPt.Y + tempRadious + 100
        End If
        Dim tempObj As GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        If tempObj.PenCode Mod 2 = 1 Then
            AddFont(RealCTFCNO, GrphRec, CadObj, LabPt, LabPt, PenCode)
        Else
            AddFont(RealCTFCNO, GrphRec, CadObj, LabPt, LabPt, PenCode + 1)
        End If

    End Sub
    ''' <summary>
    ''' Like the shape overload, but when bn is False it paints with CAD_Pencode, which a later
    ''' ReDraw replaces with the type's layer pen.
    ''' </summary>
    Public Sub ApendDJCT(ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal graphy As GraphicsBlock, ByVal type As Integer, ByVal jxAng As Double, ByVal bn As Boolean)
        If graphy Is Nothing Then Exit Sub
        Dim StatusCode As Integer = LayParamClass.ApendPoleParam(CenterPt.X, CenterPt.Y, rotate, jxAng)
        Dim PenCode As Integer
        Dim GrphRec As New GraphyRec
        GrphRec.type = type
        GrphRec.fid = ProjFid.NextVal
        GrphRec.status = StatusCode
        GrphRec.caption = DBOperationClass.GetNameByType(GrphRec.type)
        If bn = True Then
            PenCode = DBOperationClass.GetLayPenCode(GrphRec.type)
        Else
            PenCode = CAD_Pencode
        End If
        graphy.PenCode = PenCode
        AddGraphy(graphy, RealCTCNO, GrphRec)
        Dim LabPt As PointDouble
        LabPt = New PointDouble
        If TypeOf graphy Is UnionBlock Then
            LabPt = GetLabPt(CType(graphy, UnionBlock))
        ElseIf TypeOf graphy Is EllipseBlock Then
            Dim tempPt As PointDouble = ComponentMath.GetOriginPtByMbr(graphy.DblMbr)
            Dim tempRadious As Double = ComponentMath.GetRadiusByMbr(graphy.DblMbr)
            LabPt.X = tempPt.X + tempRadious
            LabPt.Y = tempPt.Y + tempRadious + 100
        End If
        AddFont(RealCTFCNO, GrphRec, CadObj, LabPt, LabPt, PenCode)
    End Sub
    ''' <summary>
    ''' Polygon version of the bn overload: bn True uses the type pen, and False uses the marker pen
    ''' CAD_Pencode for both outline and label.
    ''' </summary>
    Public Sub ApendDJCT(ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal ctps() As PointDouble, ByVal type As Integer, ByVal jxAng As Double, ByVal bn As Boolean)

        Dim StatusCode As Integer = LayParamClass.ApendPoleParam(CenterPt.X, CenterPt.Y, rotate, jxAng)
        Dim PenCode As Integer
        Dim GrphRec As New GraphyRec

        GrphRec.fid = ProjFid.NextVal
        GrphRec.type = type
        GrphRec.status = StatusCode
        GrphRec.caption = DBOperationClass.GetNameByType(GrphRec.type)
        If bn = True Then
            PenCode = DBOperationClass.GetLayPenCode(GrphRec.type)
        Else
            PenCode = CAD_Pencode
        End If
        AddLines(RealCTCNO, GrphRec, CadObj, ctps, PenCode, 0)

        Dim LabPt As PointDouble = GetLabPt(ctps)
        AddFont(RealCTFCNO, GrphRec, CadObj, LabPt, LabPt, PenCode)
    End Sub
End Class
