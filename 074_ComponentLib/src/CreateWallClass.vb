' Wall-generation tool. Init requires a current wall component row, shows the four wall layers and
' enters a rectangle-selection state. Left clicks gather the selection. A right click creates one
' wall of the current type for each selected object inside a single CadObj.NewStep, then returns
' to the selection state. With nothing selected, a right click falls back to KeyPress, which calls
' ResetState.
Imports CadLib
Imports Func

''' <summary>
''' 生成墙体
''' </summary>
''' <remarks></remarks>
Public Class CreateWallClass
    Inherits WallClass
    Public Sub New()
    End Sub

    Public Overrides Sub Init()
        If Not IsCurRow() Then
            MsgBox("请先增墙构件")
            KeyPress(0)
            Return
        End If
        InitLayer("墙,栏板(杆)")
        CNOArry = New Integer(3) {RealQCNO, RealQCNO1, RealQCNO2, RealQFCNO}
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(1)
        SetInitState()
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If CadObj.SelectFid IsNot Nothing AndAlso CadObj.SelectFid.Length > 0 Then
            CadObj.NewStep()
            For i As Integer = 0 To CadObj.SelectFid.Length - 1
                CreateWall(CadObj.SelectFno(i), CadObj.SelectFid(i), GetCurType)
            Next
            CadObj.Repaint(1)
            SetInitState()
        Else
            KeyPress(0)
        End If
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        SettipMsg("生成墙体", 2, TipType.Info, ToolInfo.SelectObj, CursorType.RectangleSelect, Nothing)
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Private Sub SetInitState()
        ' CNOArry is shrunk to one entry, the layer number of the axes paper linked to the current
        ' paper, and passed to SettipMsg for the selection step.
        ReDim CNOArry(0)
        CNOArry(0) = GetRealCNO(PaperClass.GetAxesPaperId(CadObj.CurPaper), AxesClass.FNO)
        SettipMsg("生成墙体", 1, TipType.Info, ToolInfo.SELECT, CursorType.RectangleSelect, CNOArry)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
    End Sub
End Class
