' Deletes individual axis lines. Left clicks build up a selection limited to the ten axis layers
' set in InitSetState. A right click deletes every selected object in one step, each by its own
' axis type. A right click with no selection resets the tool instead.
Option Strict Off
Option Explicit On
Public Class AxesLineDelClass
    Inherits AxesClass
    Dim AxesType As Integer = 0

    Public Sub New()

    End Sub

    Public Overrides Sub Init()
        Me.InitSetState()
    End Sub

    Public Overrides Sub TextEnter(Value1 As String, Value2 As String)

    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If CadObj.SelectFno Is Nothing Then
            KeyPress(0)
        Else
            ' A selection that exists but is empty does nothing, and the tool stays active.
            If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length <= 0 Then Exit Sub
            CadObj.NewStep()
            For i As Integer = 0 To CadObj.SelectFid.Length - 1
                Dim rec = New CadLib.GraphyRec
                CadObj.GetRecByfid(CadObj.SelectFno(i), CadObj.SelectFid(i), rec)
                ' The type is looked up per object, so a mixed selection is deleted with the
                ' correct type for each.
                AxesType = GetAxesTypeByfid(CadObj.SelectFno(i), CadObj.SelectFid(i))
                DeleteAxesLine(CadObj.SelectFid(i), AxesType)
            Next
            ' After deleting, the layer filter and hint are restored and the selection is cleared
            ' for the next round.
            Me.InitSetState()
            CadObj.Repaint(CadLib.RepaintType.MemBmp)
        End If
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
    End Sub

    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        SetCurFloorLayerVisible()
        CadObj.Repaint(CadLib.RepaintType.MemBmp)
    End Sub

    Private Sub InitSetState()
        CadObj.SetTipInfo(CadLib.TipType.Tip1, "请单选要删除的轴线", "")
        CNOArry = Nothing
        SetMoveAxesLay(True)
        ' Ten slots restrict picking to the real layer numbers held by the base class, so objects
        ' on other layers can't be selected.
        ReDim CNOArry(9)
        CNOArry(0) = Me.RealFNO
        CNOArry(1) = Me.RealFFNO1
        CNOArry(2) = Me.RealFFNO2
        CNOArry(3) = Me.RealFNO1
        CNOArry(4) = Me.RealFNO2
        CNOArry(5) = Me.RealFNO3
        CNOArry(6) = Me.RealFNO4
        CNOArry(7) = Me.RealFNO5
        CNOArry(8) = Me.RealOFFNO
        CNOArry(9) = Me.RealOFNO
        CadObj.SetTool(CadLib.ToolInfo.entrytool, CNOArry, True)
        CadObj.SetCursor(CadLib.CursorType.selectobj)
        CadObj.ClearSelected(True)

    End Sub
End Class
