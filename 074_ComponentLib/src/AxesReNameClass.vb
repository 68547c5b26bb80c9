''' <summary>
''' Renames the grid lines the user picks, in two stages. SetInitState puts the canvas into select
''' mode limited to RealFNO. LeftClick takes the selection once and asks for a grid number.
''' TextEnter writes that text as the caption of each selected object and of its companions at Fno+3
''' and Fno+6, then returns to select mode. RightClick, KeyPress and Leave clear the state instead.
''' </summary>
Public Class AxesReNameClass
    Inherits AxesClass
    '初始化,用于点击菜单 
    Public Overrides Sub Init()
        SetInitState()
    End Sub
    '''     处理录入轴网参数，并处理轴网
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        Dim i As Integer
        Dim AxesName As String
        Dim tmpGrahp As CadLib.GraphicsBlock
        Dim rec As CadLib.GraphyRec

        AxesName = Value1
        ' Entered text is ignored until a selection exists, and the state is left unchanged.
        If CadObj.SelectFno Is Nothing Then
            Exit Sub
        End If
        ' Called once before the loop, so it comes before every edit in the batch.
        CadObj.NewStep()
        For i = 0 To CadObj.SelectFid.Length - 1
            rec = New CadLib.GraphyRec()
            tmpGrahp = CadObj.GetObjValue(CadObj.SelectFno(i), CadObj.SelectFid(i), rec)
            rec.caption = AxesName
            EditGraphy(tmpGrahp, CadObj.SelectFno(i), CadObj.SelectFid(i), rec)
            ' Companion objects share the same Fid at offsets 3 and 6, so Fno 10 also touches 13
            ' and 16. The +6 object is tried even when the +3 object is missing.
            tmpGrahp = CadObj.GetObjValue(CadObj.SelectFno(i) + 3, CadObj.SelectFid(i), rec)
            If tmpGrahp Is Nothing = False Then
                rec.caption = AxesName
                EditGraphy(tmpGrahp, CadObj.SelectFno(i) + 3, CadObj.SelectFid(i), rec)
                tmpGrahp = CadObj.GetObjValue(CadObj.SelectFno(i) + 6, CadObj.SelectFid(i), rec)
                If tmpGrahp Is Nothing = False Then
                    rec.caption = AxesName
                    EditGraphy(tmpGrahp, CadObj.SelectFno(i) + 6, CadObj.SelectFid(i), rec)
                End If
            Else
                tmpGrahp = CadObj.GetObjValue(CadObj.SelectFno(i) + 6, CadObj.SelectFid(i), rec)
                If tmpGrahp Is Nothing = False Then
                    rec.caption = AxesName
                    EditGraphy(tmpGrahp, CadObj.SelectFno(i) + 6, CadObj.SelectFid(i), rec)
                End If
            End If
        Next
        ' Clears the selection so the next grid line can be picked.
        SetInitState()
    End Sub
    '''     右击事件: 处理结束选择
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub
    '''     单击事件: 处理选择
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' A selection is taken only once, so later clicks before text entry keep it.
        If CadObj.SelectFno Is Nothing Then
            CadObj.GetSelectedObj()

            If CadObj.SelectFno Is Nothing = False Then
                CadObj.SetTipInfo(CadLib.TipType.Input, "请输入轴网号", "")
            End If
        End If
    End Sub
    '''     重新开始时反显图形
    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    '''     键盘输入控制
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
    Private Sub SetInitState()
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        CadObj.SetTipInfo(CadLib.TipType.Select, "选择轴网线", "")
        ' One-entry array holding only RealFNO, which limits what the select tool offers.
        ReDim CNOArry(0)
        CNOArry(0) = RealFNO
        CadObj.SetTool(CadLib.ToolInfo.Select, CNOArry, True)
        CadObj.SetCursor(CadLib.CursorType.Select)
    End Sub
End Class
