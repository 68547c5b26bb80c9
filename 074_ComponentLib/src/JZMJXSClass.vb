' Applies a user-entered coefficient to selected building areas. Init shows the area and label
' layers and enters the select state. Left clicks toggle objects in the selection, and a right
' click with a selection switches to a value prompt and sets EnterFlag. TextEnter then writes the
' number as each selected area's caption and label text, and always returns to the select state.
Imports CadLib
Imports Func
Public Class JZMJXSClass
    Inherits FGJZMJClass
    ''' <summary>
    ''' True only between a right click that had a selection and the next TextEnter. SetInitState
    ''' clears it, so text entered at other times changes nothing.
    ''' </summary>
    Private EnterFlag As Boolean = False
    Public Overrides Sub Init()  '初始化构件

        ReDim CNOArry(1)
        CNOArry(0) = RealJZMJCNO
        CNOArry(1) = RealJZMJFCNO
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(1)
        SetInitState()

    End Sub
    ''' <summary>
    ''' Unlike the two-layer delete in JZMJClass, this one removes the fid from three consecutive
    ''' layers.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim deleteLayer As Integer
        Dim curUid As Integer
        deleteLayer = fno
        curUid = fid
        CadObj.DeleteObject(deleteLayer, curUid)
        CadObj.DeleteObject(deleteLayer + 1, curUid)
        CadObj.DeleteObject(deleteLayer + 2, curUid)
    End Function
    ''' <summary>
    ''' Limits the select tool to the area and label layers, clears the selection and temporary
    ''' drawing, and drops any pending coefficient entry.
    ''' </summary>
    Private Sub SetInitState()  '初始化状态
        Dim CnoArry(1) As Integer
        CnoArry(0) = RealJZMJCNO
        CnoArry(1) = RealJZMJFCNO
        CadObj.SetTool(CadLib.ToolInfo.Tool_Select, CnoArry, True)
        CadObj.SetTipInfo(CadLib.TipType.Func, "请选择建筑面积", "")
        CadObj.SetCursor(CursorType.Local)
        CadObj.ResetTracePS()  '赋值追踪点数据
        CadObj.ClearSelected(True)
        DeleteTempDrawing()

        CadObj.SetStatusTip("")
        EnterFlag = False
    End Sub
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If EnterFlag Then
            Dim beishu As Single = 1
            ' A non-numeric entry keeps the factor at 1, so "abc" gives 1 while "1.2" gives 1.2.
            If IsNumeric(Value1) Then
                beishu = CSng(Value1)
            End If

            Dim selectfids() As Integer = Nothing
            FilterFid(CadObj.SelectFid, selectfids)

            For i = 0 To selectfids.Length - 1
                Dim jzmjrec As New GraphyRec
                Dim jzmjGra As GraphicsBlock = Nothing
                jzmjGra = CadObj.GetObjValue(RealJZMJCNO, selectfids(i), jzmjrec)
                ' The Single is stored as the caption, and the label text is set to the same
                ' caption so both show one value.
                jzmjrec.caption = beishu
                jzmjrec.status = LayParamClass.EditLayParam(CadObj, RealJZMJCNO, selectfids(i))
                EditGraphy(jzmjGra, RealJZMJCNO, selectfids(i), jzmjrec)

                Dim t As New TextObjectBlock
                CadObj.GetObjValue(t, RealJZMJFCNO, selectfids(i))
                t.TextStr = jzmjrec.caption
                CadObj.EditObject(RealJZMJFCNO, jzmjrec.fid, t, jzmjrec)
            Next
        End If
        SetInitState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' With a selection, the select tool is switched off and a value is requested; with none, the
    ''' command resets.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If CadObj.SelectFid IsNot Nothing Then
            CadObj.SetTool(ToolInfo.Tool_Null, Nothing, True)
            CadObj.SetTipInfo(TipType.Y_N, "", "")
            CadObj.SetTipInfo(TipType.Value, "请输入系数", "")
            EnterFlag = True
        Else
            KeyPress(0)
        End If
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        CadObj.GetSelectedObj()

        Dim selectCNos(1) As Integer
        selectCNos(0) = RealJZMJCNO
        selectCNos(1) = RealJZMJFCNO
        AddSelectObj(selectCNos, CadObj.SelectFid, False)  '如果存在就删除，不存在就增加
    End Sub

    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Any key simply resets state.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
      
    End Sub
End Class
