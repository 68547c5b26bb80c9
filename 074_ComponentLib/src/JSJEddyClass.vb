''' <summary>
''' Rotates JSJ objects that are already placed. Init shows the outline and label layers, and
''' SetInitState arms a select-one tool; each left click adds the picked object to the selection. A
''' right click with a selection opens a text prompt for the angle and sets EnterAng. The angle is
''' then either typed (TextEnter) or, after one more left click switches AngleType to 1, taken from
''' the line between two picked points. ConnerJSJ applies EddyAngle to every selected object, and
''' SetInitState then returns the tool to selection with both flags cleared.
''' </summary>
Public Class JSJEddyClass
    Inherits LayJSJClass
    Private EddyAngle As Double = 0
    Private AngleType As Integer = 0
    Private EnterAng As Boolean = False
    Public Sub New()

    End Sub

    Public Overrides Sub Init()
        Me.CNOArry = New Integer(1) {}
        Me.CNOArry(0) = RealJSJCNO
        Me.CNOArry(1) = RealJSJFCNO
        '显示图形
        Func.LayerVisibleClass.SetLayerVisible(Me.CadObj, Me.CNOArry, True)
        Me.CadObj.Repaint(1)
        Call SetInitState()
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' While AngleType is 1 the angle comes from points picked in LeftClick, so typed text is
        ' ignored until the state is reset.
        If AngleType = 1 Then Exit Sub
        ' Input that is not numeric, such as "abc", sets the angle to 0 instead of keeping the
        ' previous value.
        If Not IsNumeric(Value1) Then
            EddyAngle = 0
        Else
            EddyAngle = CDbl(Value1)
        End If
        ConnerJSJ()
        SetInitState()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' With nothing selected, a right click falls through to KeyPress, which ends the command
        ' through ResetState.
        If CadObj.SelectFid IsNot Nothing AndAlso CadObj.SelectFid.Length > 0 Then
            CadObj.SetCursor(CadLib.CursorType.NotSet)
            CadObj.SetTipInfo(CadLib.TipType.RightText, "请输入角度", CStr(EddyAngle))
            CadObj.SetTool(CadLib.ToolInfo.Text, Nothing, True)
            EnterAng = True
        Else
            KeyPress(0)
            CadObj.Repaint(1)
        End If
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If AngleType = 1 Then
            ' In point-picking mode the angle needs two trace points; a click that leaves fewer
            ' only returns and waits for the next one.
            If CadObj.TraceReal.Length < 2 Then Exit Sub
            EddyAngle = Func.ComponentMath.GetLineAngle(CadObj.TraceReal(1), CadObj.TraceReal(0))
            ConnerJSJ()
            SetInitState()
            CadObj.Repaint(1)
        Else
            ' After a right click has opened the angle prompt, the next left click selects
            ' nothing: it clears the top-right tip and switches to point-picking, so the following
            ' clicks trace the direction line.
            If EnterAng Then
                CadObj.SetTipInfo(CadLib.TipType.R_TopText, "", "")
                AngleType = 1
                Exit Sub
            End If
            CadObj.GetSelectedObj()
            AddSelectObj(CadObj.SelectFno, CadObj.SelectFid, False)
        End If

    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        Call ResetState()
    End Sub

    ''' <summary>
    ''' Rebuilds the outline and label of each selected object at EddyAngle, keeping its centre and
    ''' VS; FilterFid narrows the selection, and one NewStep covers the whole batch.
    ''' </summary>
    Private Sub ConnerJSJ()
        Dim colFid As Integer() = Nothing
        FilterFid(CadObj.SelectFid, colFid)
        If colFid Is Nothing Then Exit Sub
        If colFid.Length = 0 Then Exit Sub
        CadObj.NewStep()
        For i As Integer = 0 To colFid.Length - 1
            Dim CenterPt As New CadLib.PointDouble
            CenterPt.X = 0.0#
            CenterPt.Y = 0.0#
            Dim VS As Double = 0
            Dim rotate As Double = 0
            ' The rotation read here is discarded because EditPoleParam writes EddyAngle, so the
            ' angle is absolute: an object stored at 30 that is given 45 ends at 45, not 75.
            If Func.LayParamClass.GetPoleParam(CadObj, RealJSJCNO, colFid(i), CenterPt.X, CenterPt.Y, rotate, VS) = False Then
                Continue For
            End If
            Dim nStatus As Integer = Func.LayParamClass.EditPoleParam(CadObj, RealJSJCNO, colFid(i), CenterPt.X, CenterPt.Y, EddyAngle, VS)
            Dim nType As Integer = Func.LayParamClass.GetLayType(CadObj, RealJSJCNO, colFid(i))
            Dim GraphyId As Integer = Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(nType))
            Dim GraphyRec As New CadLib.GraphyRec
            GraphyRec.fid = colFid(i)
            GraphyRec.type = nType
            GraphyRec.status = nStatus
            GraphyRec.caption = Func.DBOperationClass.GetNameByType(nType)
            ' Types whose graphy id IsZDYArea reports true are rebuilt as a union block; all other
            ' types become the rectangle outline from GetJSJPs.
            If Func.ZDYAreaClass.IsZDYArea(GraphyId) Then
                Dim uniBlock As CadLib.UnionBlock = Nothing
                Dim rt As CadLib.PointDouble = New CadLib.PointDouble(CenterPt.X, CenterPt.Y)
                Call Func.ZDYAreaClass.GetZDYgraphy(rt, Func.DBOperationClass.GetPubId(nType), GraphyId, EddyAngle, uniBlock, VS)
                If uniBlock Is Nothing Then Continue For
                EditGraphy(uniBlock, RealJSJCNO, GraphyRec.fid, GraphyRec)
                Dim labpt As CadLib.PointDouble = GetLabPt(uniBlock)
                EditFont(RealJSJFCNO, GraphyRec, CadObj, labpt, labpt)
            Else
                Dim Pts As CadLib.PointDouble() = Nothing
                GetJSJPs(New CadLib.PointDouble(CenterPt.X, CenterPt.Y), EddyAngle, Pts, Func.DBOperationClass.GetPubId(nType), GraphyId, VS)
                If Pts Is Nothing Then Continue For
                EditLines(RealJSJCNO, GraphyRec, CadObj, Pts)
                EditFont(RealJSJFCNO, GraphyRec, CadObj, GetLabPt(Pts), GetLabPt(Pts))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Resetting EnterAng and AngleType here means every applied rotation returns the tool to plain
    ''' selection.
    ''' </summary>
    Private Sub SetInitState()
        CNOArry = New Integer(1) {}
        CNOArry(0) = RealJSJCNO
        CNOArry(1) = RealJSJFCNO
        CadObj.SetTool(CadLib.ToolInfo.SelectOneFromMap, CNOArry, True)
        CadObj.SetTipInfo(CadLib.TipType.L_TopText, "请选择集水井", "")
        CadObj.SetStatusTip("请选择集水井")

        CadObj.SetCursor(CadLib.CursorType.Pointer)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        EnterAng = False
        AngleType = 0
    End Sub
End Class
