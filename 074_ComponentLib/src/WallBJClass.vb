' Works like DTJBClass. Init shows four wall layers and enters a select tool confined to two of
' them, and each left click flips the first selected object's pen code between an odd value and
' the next even one. A right click or a key press calls ResetState. Unlike DTJBClass, LeftClick
' does not call CadObj.NewStep before recolouring.
Imports CadLib.CadOperation
Imports CadLib
Imports CADImport
Imports Func.LayerVisibleClass
Imports Func.DBOperationClass
Imports Func.PaperClass


Public Class WallBJClass
    Inherits WallClass

    Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub Init()
        ReDim CNOArry(3)
        CNOArry(0) = RealQCNO
        CNOArry(1) = RealQCNO1
        CNOArry(2) = RealQCNO2
        CNOArry(3) = RealQFCNO
        SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(1)
        SetInitState()
    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        CadObj.GetSelectedObj()
        If CadObj.SelectFno IsNot Nothing Then
            Dim objBlk As GraphicsBlock
            objBlk = CadObj.GetObjValue(CadObj.SelectFno(0), CadObj.SelectFid(0))
            If objBlk.PenCode Mod 2 = 1 Then
                CadObj.SetGraphyColor(CadObj.SelectFno(0), CadObj.SelectFid(0), objBlk.PenCode + 1)
            Else
                CadObj.SetGraphyColor(CadObj.SelectFno(0), CadObj.SelectFid(0), objBlk.PenCode - 1)

            End If

        End If

        CadObj.Repaint(1)
        SetInitState()
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()

    End Sub
    Private Sub SetInitState()
        ' Overwrites the four-layer array from Init with the two edge-line layers, so only those
        ' can be selected while all four stay visible. This runs after every click and clears the
        ' selection for the next pick.
        ReDim CNOArry(1)
        CNOArry(0) = RealQCNO1
        CNOArry(1) = RealQCNO2
        CadObj.SetTool(ToolInfo.SelectGraphic, CNOArry, True)
        CadObj.SetTipInfo(TipType.MouseTip, "请选择墙边线", "")
        CadObj.SetCursor(CursorType.Select)
        CadObj.ClearSelected(True)
    End Sub
End Class
