''' <summary>
''' Lets the user select objects on the two layers RealJSJCNO and RealJSJFCNO and then type a
''' coefficient that becomes their caption and label text. Init makes both layers visible and calls
''' SetInitState. LeftClick adds objects to the selection. RightClick with a selection switches to
''' text entry and raises EnterFlag. TextEnter applies the value and returns to the idle state.
''' </summary>
Public Class WQJSJXSClass
    Inherits WQJSJClass

    ''' <summary>
    ''' TextEnter acts only while this is True. RightClick sets it when objects are selected, and
    ''' SetInitState clears it.
    ''' </summary>
    Dim EnterFlag As Boolean = False

    Public Overrides Sub Init()
        ReDim CNOArry(1)
        CNOArry(0) = RealJSJCNO
        CNOArry(1) = RealJSJFCNO

        '显示出脚手架图层
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(1)
        '设置初始化
        Me.SetInitState()

    End Sub
    ''' <summary>
    ''' Restores idle selection on both layers and clears trace points, the selection, temporary
    ''' drawing and the status tip.
    ''' </summary>
    Private Sub SetInitState()

        Dim cnoarray() As Integer
        ReDim cnoarray(1)
        cnoarray(0) = RealJSJCNO
        cnoarray(1) = RealJSJFCNO

        Me.CadObj.SetTool(CadLib.ToolInfo.idle, cnoarray, True)
        CadObj.SetTipInfo(CadLib.TipType.Prompt_TipInfo, "请选择外墙脚手架", "")
        CadObj.SetCursor(CadLib.CursorType.NormalSel)

        Me.CadObj.ResetTracePS()

        Me.CadObj.ClearSelected(True)
        Me.DeleteTempDrawing()
        CadObj.SetStatusTip("")
        EnterFlag = False
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If EnterFlag = False Then Return
        Dim Ret As Boolean = False
        ' Non-numeric input falls back to 1, so "abc" stores caption "1" while "2.5" stores "2.5".
        Dim value As Single = 1
        If IsNumeric(Value1) Then
            value = CSng(Value1)
        End If
        Dim FilterArr() As Integer = Nothing
        FilterFid(CadObj.SelectFid, FilterArr)
        For i = 0 To FilterArr.Length - 1
            Dim rec As New CadLib.GraphyRec
            Dim Obj As CadLib.GraphicsBlock = Nothing
            Obj = CadObj.GetObjValue(RealJSJCNO, FilterArr(i), rec)
            rec.caption = CStr(value)
            ' The status is recomputed from EditLayParam before the record is written back.
            rec.status = Func.LayParamClass.EditLayParam(CadObj, RealJSJCNO, FilterArr(i))
            EditGraphy(Obj, RealJSJCNO, FilterArr(i), rec)
            Dim textobj As New CadLib.TextObjectBlock
            ' The text object with the same id on RealJSJFCNO gets the same caption, which keeps
            ' the label matching the object.
            CadObj.GetObjValue(textobj, RealJSJFCNO, FilterArr(i))
            textobj.TextStr = rec.caption
            CadObj.EditObject(RealJSJFCNO, rec.fid, textobj, rec)
        Next
        SetInitState()
        CadObj.Repaint(1)
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' Without a selection, right-click calls KeyPress(0) and resets instead of prompting.
        If CadObj.SelectFid IsNot Nothing Then
            CadObj.SetTool(CadLib.ToolInfo.Enter, Nothing, True)
            CadObj.SetTipInfo(CadLib.TipType.EnterIntList_TipInfo, "", "")
            CadObj.SetTipInfo(CadLib.TipType.InputName_TipInfo, "请输入系数", "")
            EnterFlag = True
            Return
        End If
        KeyPress(0)
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        CadObj.GetSelectedObj()

        Dim SelectGraphy(1) As Integer
        SelectGraphy(0) = RealJSJCNO
        SelectGraphy(1) = RealJSJFCNO

        AddSelectObj(SelectGraphy, CadObj.SelectFid, False)

    End Sub
    Public Overrides Sub Leave()
        ' Temporary drawing and state are cleared before repainting, so nothing from this tool
        ' stays on screen.
        Me.DeleteTempDrawing()
        Me.ClearState()
        CadObj.Repaint(1)
    End Sub

    Public Sub New()
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
End Class
