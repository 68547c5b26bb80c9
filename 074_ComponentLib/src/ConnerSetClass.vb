' Rotates the selected columns to a new angle and redraws each one's outline and label. Init and
' SetInitState limit selection to the column layer and its label layer. Left clicks add picked
' objects. A right click with a selection asks for the angle. The angle then comes either from the
' text box through TextEnter or, after one more left click switches mode, from two clicked points.
' ConnerPole applies EddyAngle to the filtered selection, and SetInitState returns to selection
' mode after each rotation.
Imports Func
Imports CadLib
Public Class ConnerSetClass
    Inherits PoleClass
    Private PolePs() As PointDouble = Nothing
    ''' <summary>
    ''' Angle that ConnerPole writes to each column. SetInitState does not reset it, so the angle
    ''' prompt shows the last value used as its default.
    ''' </summary>
    Private EddyAngle As Double = 0

    ''''角度输入标记，0为未输入状态，1为已输入状态，直接点击取点
    ''''第一次点击时，需要用户输入柱的角度
    Private AngleType As Integer = 0
    ''''是否输入角度标记
    Private EnterAng As Boolean = False
    Public Overrides Sub Init()
        ' Makes visible the same two layers that SetInitState lets the selection tool pick from.
        MyBase.InitLayer("柱")
        ReDim CNOArry(1)
        CNOArry(0) = Me.RealZCNO
        CNOArry(1) = Me.RealZFCNO
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(1)
        SetInitState()
    End Sub
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' Once a click has switched to point mode, typed text is ignored. Non-numeric text such as
        ' abc gives 0, turning the columns back to zero degrees.
        If AngleType = 1 Then
            Exit Sub
        End If
        If IsNumeric(Value1) = False Then
            EddyAngle = 0
        Else
            EddyAngle = CDbl(Value1)
        End If
        ConnerPole()
        SetInitState()
        CadObj.Repaint(1)
    End Sub
    ''''右键处理
    ''''进入时对应处理
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' With a selection, show the angle text box and set EnterAng so the next left click turns
        ' on point mode. Without one, the right click cancels through KeyPress.
        If CadObj.SelectFid IsNot Nothing AndAlso CadObj.SelectFid.Length > 0 Then
            ''''已经选中对象
            CadObj.SetCursor(CursorType.CUR_NORMAL)
            CadObj.SetTipInfo(TipType.top3, "请输入角度", EddyAngle)
            CadObj.SetTool(ToolInfo.TextBox1, Nothing, True)
            Me.EnterAng = True
            Exit Sub
        Else
            KeyPress(0)
            CadObj.Repaint(1)
            Exit Sub
        End If
    End Sub
    ''''左键处理
    ''''进入时对应处理
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' In point mode the angle comes from trace points 1 and 0, in that order; until two points
        ' exist, clicks do nothing.
        If Me.AngleType = 1 Then
            If CadObj.TraceReal.Length < 2 Then
                Exit Sub
            End If
            Me.EddyAngle = ComponentMath.GetLineAngle(CadObj.TraceReal(1), CadObj.TraceReal(0))
            ConnerPole()
            SetInitState()
            CadObj.Repaint(1)
        Else
            If (Me.EnterAng = True) Then
                CadObj.SetTipInfo(TipType.top4, "", "")
                AngleType = 1
            Else
                CadObj.GetSelectedObj()
                MyBase.AddSelectObj(CadObj.SelectFno, CadObj.SelectFid, False)
            End If
        End If
    End Sub
    ''''键盘处理
    'key  13 回车，27 Esc
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
    ''' <summary>
    ''' For each filtered column whose parameters can be read, stores EddyAngle through
    ''' EditPoleParam and rebuilds the shape by graphic type: a custom area block, a circle for key
    ''' 2, or outline points from GetPolePs. The label is then moved to match. NewStep runs once
    ''' before the loop, so every column rotated by one call shares a step.
    ''' </summary>
    Private Sub ConnerPole()
        Dim rightfid() As Integer = Nothing
        MyBase.FilterFid(CadObj.SelectFid, rightfid)
        If rightfid Is Nothing Then Exit Sub
        If rightfid.Length = 0 Then Exit Sub
        CadObj.NewStep()
        For i As Integer = 0 To rightfid.Length - 1
            Dim x As Double = 0
            Dim y As Double = 0
            Dim w As Double = 0
            Dim h As Double = 0
            If LayParamClass.GetPoleParam(CadObj, Me.RealZCNO, rightfid(i), _
                                                             x, y, w, h) = False Then
                Continue For
            End If
            Dim curStatus As Integer = LayParamClass.EditPoleParam(CadObj, Me.RealZCNO, rightfid(i), x, y, _
                EddyAngle, h)

            Dim layertype As Integer = LayParamClass.GetLayType(CadObj, Me.RealZCNO, rightfid(i))
            Dim key As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(layertype))
            Dim gb As New GraphyRec
            gb.fid = rightfid(i)
            gb.type = layertype
            gb.status = curStatus
            gb.caption = DBOperationClass.GetNameByType(layertype)
            If ZDYAreaClass.IsZDYArea(key) Then
                Dim refObj As UnionBlock = Nothing
                ZDYAreaClass.GetZDYgraphy(New PointDouble(x, y), DBOperationClass.GetPubId(layertype), key, EddyAngle, refObj, h)
                If refObj Is Nothing Then Continue For
                EditGraphy(refObj, Me.RealZCNO, gb.fid, gb)
                Dim pt As PointDouble = GetLabPt(refObj)
                EditFont(Me.RealZFCNO, gb, CadObj, pt, pt)
            Else
                If key = 2 Then ''圆的处理，堵对角
                    Dim refObj() As Integer = Nothing
                    DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(layertype), refObj)
                    ' A missing size skips only this column; later columns in the selection are
                    ' still rotated.
                    If refObj Is Nothing Then Continue For
                    MyBase.EditEllips(Me.RealZCNO, gb, CadObj, New PointDouble(x, y), refObj(0) / 2)
                    ' The circle label sits one radius right of and above the centre: a size of
                    ' 600 at (0,0) gives a radius of 300 and a label at (300,300).
                    Dim pt As New PointDouble(x + refObj(0) / 2, _
                        y + refObj(0) / 2)
                    EditFont(Me.RealZFCNO, gb, CadObj, pt, pt)
                Else
                    Dim refObj() As PointDouble = Nothing
                    GraphySizeClass.GetPolePs(New PointDouble(x, y), _
                        EddyAngle, refObj, DBOperationClass.GetPubId(layertype), key, h)
                    If refObj Is Nothing Then Continue For
                    MyBase.EditLines(Me.RealZCNO, gb, CadObj, refObj)
                    EditFont(Me.RealZFCNO, gb, CadObj, GetLabPt(refObj), GetLabPt(refObj))
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Clears trace points, selection and both angle-entry flags but keeps EddyAngle.
    ''' </summary>
    Private Sub SetInitState()
        ReDim CNOArry(1)
        CNOArry(0) = Me.RealZCNO
        CNOArry(1) = Me.RealZFCNO
        CadObj.SetTool(ToolInfo.Select, CNOArry, True)
        CadObj.SetTipInfo(TipType.top2, "请选择柱", "")
        CadObj.SetStatusTip("请选择柱")
        CadObj.SetCursor(CursorType.SELECT)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        Me.EnterAng = False
        AngleType = 0
    End Sub
End Class
