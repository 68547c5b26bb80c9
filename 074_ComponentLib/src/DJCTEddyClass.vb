' Rotates the selected independent footings and rebuilds their outline and label, in one of two
' modes chosen by the shared eddyType. Left clicks first add footings to the selection, and a
' right click with a selection sets EnterAng and switches the tool. With eddyType 1 the new
' absolute angle comes from typed text in TextEnter, or from two traced points once a further
' click sets AngleType to 1. Otherwise the next click stores bPt and starts a white mouse-move
' preview, and the click after that stores ePt and turns each footing by the angle swept around
' its own centre. Each apply calls NewStep, then an EddyDLCT overload, then SetInitState.
Imports CadLib
Imports Func

''' <summary>
''' 独基偏心
''' </summary>
Public Class DJCTEddyClass : Inherits DJCTClass
    ''' <summary>
    ''' Shared, so the mode holds across instances: 1 selects absolute-angle entry, and any other
    ''' value selects the two-point relative rotation.
    ''' </summary>
    Public Shared eddyType As Integer = 0
    ''' <summary>
    ''' Last applied absolute angle in degrees, also offered as the default in the angle prompt
    ''' after CInt rounding.
    ''' </summary>
    Dim EddyAngle As Double = 0.0
    ''' <summary>
    ''' 0 while footings are being picked or the start is awaited; 1 once the next click or input is
    ''' meant to finish the rotation.
    ''' </summary>
    Dim AngleType As Integer = 0
    Dim EnterAng As Boolean = False
    Dim IsMousMove As Boolean = False
    ''' <summary>
    ''' Start and end picks for the relative rotation; SetInitState sets both to Nothing so a new
    ''' round never reuses them.
    ''' </summary>
    Dim bPt As New PointDouble
    Dim ePt As New PointDouble
    Public Overrides Sub Init()
        InitLayer("独立承台")
        Dim dlg As New djjcDlg
        ' If the dialog is cancelled, no layers are shown and no pick tool is set.
        If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then Return
        ' Two layer numbers, the footing layer and its label layer, used both for visibility and
        ' as the pick filter.
        ReDim CNOArry(1)
        CNOArry(0) = RealCTCNO : CNOArry(1) = RealCTFCNO
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(1)
        SetInitState()
    End Sub
    Private Sub SetInitState()
        ReDim CNOArry(1)
        CNOArry(0) = RealCTCNO : CNOArry(1) = RealCTFCNO
        CadObj.SetTool(CAD_TOOL_POINT, CNOArry, True)
        CadObj.SetTipInfo(TIP_TYPE_OPER, "请拾取独基", "")
        CadObj.SetStatusTip("请拾取独基")
        CadObj.SetCursor(CUR_TYPENORMAL)
        ' Trace and selection are cleared so that points and footings from the finished round are
        ' not carried into the next one.
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        EnterAng = False
        bPt = Nothing
        ePt = Nothing
        AngleType = 0
        IsMousMove = False
    End Sub


    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If eddyType <> 1 Then Return

        ' In point-pick mode the angle comes from clicks, so typed text is ignored.
        If AngleType = 1 Then
            Return
        End If
        ' CInt rounds to whole degrees using banker's rounding, so "30.6" gives 31 and "12.5"
        ' gives 12. Non-numeric text is ignored.
        If Not IsNumeric(Value1) Then Return
        EddyAngle = CInt(Value1)
        Dim fids() As Integer = Nothing
        FilterFid(CadObj.SelectFid, fids)
        ' An empty filtered selection returns before NewStep, so nothing is recorded or changed.
        If fids IsNot Nothing Then
            If fids.Length = 0 Then Return
            CadObj.NewStep()
            EddyDLCT(EddyAngle, fids)
            SetInitState()
            CadObj.Repaint(1)
        End If

    End Sub

    '根据角度进行偏移
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        ' The preview runs only between the start pick and the end pick.
        If IsMousMove = False Then Return

        Dim fids() As Integer = Nothing
        FilterFid(CadObj.SelectFid, fids)
        If fids Is Nothing Then Return

        Dim realFno As Integer = GetRealCNO(CTCNO)
        Dim curpt As PointDouble = CadObj.SrcToReal(p)

        ' Each footing is drawn at its stored rotation plus the angle swept from bPt to the
        ' cursor, so the preview matches what the final click applies.
        For i As Integer = 0 To fids.Length - 1
            Dim PtArry() As PointDouble = Nothing
            SetPs(realFno, fids(i), curpt, PtArry)
            DrawSrc(PtArry, System.Drawing.Pens.White)
        Next
    End Sub

    Public Overrides Sub Leave()

        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)

    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)

        ResetState()

    End Sub
    ''' <summary>
    ''' Returns -1 when no record is found for the fid.
    ''' </summary>
    Private Function GettypeByfid(ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim rec As New GraphyRec
        If Not CadObj.GetRecByfid(fno, fid, rec) Then Return -1
        Return rec.type
    End Function

    '独基偏心—角度相同
    Private Sub EddyDLCT(ByVal fids() As Integer)
        ' Relative mode: each footing's turn is the angle of its centre seen from ePt minus the
        ' angle seen from bPt, and this is added to its stored rotation while its centre and Pro
        ' value stay the same.
        If fids Is Nothing Then Return
        If fids.Length = 0 Then Return

        For i As Integer = 0 To fids.Length - 1
            Dim CPty As Double = 0.0, CPtx As Double = 0.0
            Dim oAngle As Double = 0.0, Pro As Double = 0.0

            If Not LayParamClass.GetPoleParam(CadObj, RealCTCNO, fids(i), CPty, CPtx, oAngle, Pro) Then
                Continue For
            End If

            Dim Angle As Double = 0.0, Angle1 As Double = 0.0, Angle2 As Double = 0.0
            Angle1 = ComponentMath.GetLineAngle(bPt, New PointDouble(CPty, CPtx))
            Angle2 = ComponentMath.GetLineAngle(ePt, New PointDouble(CPty, CPtx))
            ' Example: if the line from bPt is at 30 and the line from ePt is at 75, the footing
            ' turns a further 45.
            Angle = Angle2 - Angle1
            oAngle = oAngle + Angle
            ' Only negatives are wrapped, and only once: 10 plus -30 gives -20, which is stored as
            ' 340.
            If oAngle < 0 Then oAngle = oAngle + 360.0

            ' The stored pole parameters are rewritten first, and the returned status is carried
            ' into the record used to redraw the geometry.
            Dim Status As Integer = LayParamClass.EditPoleParam(CadObj, RealCTCNO, fids(i), CPty, CPtx, oAngle, Pro)
            Dim Type As Integer = GettypeByfid(RealCTCNO, fids(i))

            Dim graphytype As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(Type))
            Dim rec As New GraphyRec
            rec.fid = fids(i) : rec.type = Type : rec.status = Status : rec.caption = DBOperationClass.GetNameByType(Type)
            ' Area footings are rebuilt as a union block and others as a point list; a Nothing
            ' result skips redrawing that footing.
            If ZDYAreaClass.IsZDYArea(graphytype) Then '面状地物
                Dim Union As UnionBlock = Nothing
                ZDYAreaClass.GetZDYgraphy(New PointDouble(CPty, CPtx), DBOperationClass.GetPubId(Type), graphytype, oAngle, Union, Pro)
                If Union Is Nothing Then
                    Continue For
                End If
                EditGraphy(Union, RealCTCNO, rec.fid, rec)
                '对标志图形及注记的位置进行修正
                Dim pt As PointDouble = GetLabPt(Union)
                ' The label is set at the label point of the new shape, so it moves with the
                ' rotation.
                EditFont(RealCTFCNO, rec, CadObj, pt, pt)
            Else '非面状地物（点线）
                Dim PtArray() As PointDouble = Nothing
                GetDJCTPs(Type, New PointDouble(CPty, CPtx), oAngle, PtArray, Pro)
                If PtArray Is Nothing Then
                    Continue For
                End If
                EditLines(RealCTCNO, rec, CadObj, PtArray)
                EditFont(RealCTFCNO, rec, CadObj, GetLabPt(PtArray), GetLabPt(PtArray))
            End If
        Next
    End Sub



    '独基偏心—角度不同
    Private Sub EddyDLCT(ByVal EddyAngle As Double, ByVal fids() As Integer)
        ' Absolute mode: each footing gets EddyAngle as its rotation in place of the stored value,
        ' while its centre and Pro value are kept.
        If fids Is Nothing Then Return
        If fids.Length = 0 Then Return

        For i As Integer = 0 To fids.Length - 1
            Dim CPty As Double = 0.0, CPtx As Double = 0.0
            Dim oAngle As Double = 0.0, Pro As Double = 0.0
            If Not LayParamClass.GetPoleParam(CadObj, RealCTCNO, fids(i), CPty, CPtx, oAngle, Pro) Then
                Continue For
            End If

            Dim status As Integer = LayParamClass.EditPoleParam(CadObj, RealCTCNO, fids(i), CPty, CPtx, EddyAngle, Pro)
            Dim Type As Integer = GettypeByfid(RealCTCNO, fids(i))

            Dim graphytype As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(Type))
            Dim rec As New GraphyRec
            rec.fid = fids(i) : rec.type = Type : rec.status = status : rec.caption = DBOperationClass.GetNameByType(Type)
            If ZDYAreaClass.IsZDYArea(graphytype) Then '面状地物
                Dim Union As UnionBlock = Nothing
                ZDYAreaClass.GetZDYgraphy(New PointDouble(CPty, CPtx), DBOperationClass.GetPubId(Type), graphytype, EddyAngle, Union, Pro)
                If Union Is Nothing Then
                    Continue For
                End If
                EditGraphy(Union, RealCTCNO, rec.fid, rec)
                '对标志图形及注记的位置进行修正
                Dim pt As PointDouble = GetLabPt(Union)
                EditFont(RealCTFCNO, rec, CadObj, pt, pt)
            Else '非面状地物（点线）
                Dim PtArray() As PointDouble = Nothing
                GetDJCTPs(Type, New PointDouble(CPty, CPtx), EddyAngle, PtArray, Pro)
                If PtArray Is Nothing Then
                    Continue For
                End If
                EditLines(RealCTCNO, rec, CadObj, PtArray)
                EditFont(RealCTFCNO, rec, CadObj, GetLabPt(PtArray), GetLabPt(PtArray))
            End If

        Next
    End Sub
    ''' <summary>
    ''' Computes preview geometry without editing the footing: the stored rotation plus the angle
    ''' swept from bPt to curPt about the footing's base point, returned in ps together with
    ''' GetDJCTPs's result.
    ''' </summary>
    Private Function SetPs(ByVal fno As Integer, ByVal fid As Integer, ByVal curPt As PointDouble, ByRef ps() As PointDouble) As Boolean
        Dim angle As Double
        Dim angle1 As Double
        Dim angle2 As Double

        Dim basePt As New PointDouble
        Dim ratote As Double = 0.0, Pro As Double = 0.0
        LayParamClass.GetPoleParam(CadObj, fno, fid, basePt.X, basePt.Y, ratote, Pro)

        angle1 = ComponentMath.GetLineAngle(bPt, basePt)
        angle2 = ComponentMath.GetLineAngle(curPt, basePt)
        angle = angle2 - angle1

        Dim Rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)

        ps = Nothing
        ratote = ratote + angle
        Return GetDJCTPs(Rec.type, basePt, ratote, ps, Pro)

    End Function

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        ' Relative mode: with a selection, the tool switches to a mouse-follow point tool so the
        ' next clicks supply bPt and ePt; without one, it resets through KeyPress.
        If eddyType <> 1 Then
            If CadObj.SelectFid IsNot Nothing AndAlso CadObj.SelectFid.Length > 0 Then
                CadObj.SetCursor(CUR_TYPEWAIT) : CadObj.SetTipInfo(TIP_TYPE_OPER, "请选择跟随鼠标的点", "") : CadObj.SetTool(CAD_TOOL_POINT_MOUSE, Nothing, True)
                EnterAng = True
            Else
                Me.KeyPress(0)
            End If
            Return
        End If

        If CadObj.SelectFid IsNot Nothing AndAlso CadObj.SelectFid.Length > 0 Then
            ' Absolute mode opens a text prompt filled with the last angle after CInt rounding;
            ' the entered value arrives in TextEnter.
            CadObj.SetCursor(CUR_TYPEWAIT) : CadObj.SetTipInfo(TIP_TYPE_INPUT, "请输入角度", CStr(CInt(EddyAngle))) : CadObj.SetTool(CAD_TOOL_EDIT_COGO, Nothing, True)
            EnterAng = True
        Else
            Me.KeyPress(0)
        End If


    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        If eddyType = 1 Then
            If AngleType = 1 Then
                ' At least two traced points are needed; GetLineAngle is given TraceReal(1) first
                ' and TraceReal(0) second.
                If CadObj.TraceReal.Length < 2 Then Return

                EddyAngle = ComponentMath.GetLineAngle(CadObj.TraceReal(1), (CadObj.TraceReal(0)))

                Dim fids() As Integer = Nothing
                FilterFid(CadObj.SelectFid, fids)
                If fids Is Nothing Then Return
                If fids.Length = 0 Then Return
                CadObj.NewStep()
                EddyDLCT(EddyAngle, fids)
                SetInitState()
                CadObj.Repaint(1)
            Else
                ' The first click after the right click only switches to point-pick mode; the
                ' clicks after it build the trace.
                If EnterAng = True Then
                    CadObj.SetTipInfo(TIP_TYPE_NONE, "", "")
                    AngleType = 1
                Else
                    ' Before the right click, each click adds the picked footings to the
                    ' selection.
                    CadObj.GetSelectedObj()
                    AddSelectObj(CadObj.SelectFno, CadObj.SelectFid, False)
                End If
            End If

            Return
        End If


        If AngleType = 1 Then
            ' The second click of relative mode: the latest trace point becomes ePt and the
            ' rotation is applied.
            ePt = CadObj.TraceReal(0)

            Dim fids() As Integer = Nothing
            FilterFid(CadObj.SelectFid, fids)
            If fids Is Nothing Then Return
            If fids.Length = 0 Then Return
            CadObj.NewStep()
            EddyDLCT(fids)
            SetInitState()
            CadObj.Repaint(1)
        Else
            If EnterAng = True Then
                ' The first click after the right click fixes bPt and turns on the mouse-move
                ' preview.
                bPt = CadObj.TraceReal(0)
                IsMousMove = True
                CadObj.SetTipInfo(TIP_TYPE_SELECT, "选择偏心完成后的位置点", "")
                AngleType = 1
            Else
                CadObj.GetSelectedObj()
                AddSelectObj(CadObj.SelectFno, CadObj.SelectFid, False)
            End If
        End If

    End Sub

End Class
