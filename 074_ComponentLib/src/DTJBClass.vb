' Lets the user flip wall edge lines between two pen codes. Init shows four wall layers, then
' SetInitState puts the view into a select tool limited to two of them. Each left click toggles
' the first selected object's pen code and re-arms that tool, while a right click or any key hands
' control back through ResetState. Init and SetInitState both rebuild the shared CNOArry.
Imports System.Data.SqlServerCe
Imports CadLib
Imports CadLib.CadOperation
Imports SqlDB

Imports Func.PaperClass
Imports Func.DBOperationClass
Public Class DTJBClass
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
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(1)
        SetInitState()
    End Sub
  
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        KeyPress(0)


    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        If CadObj.SelectFno IsNot Nothing Then
            CadObj.NewStep()
            Dim objBlk As GraphicsBlock
            objBlk = CadObj.GetObjValue(CadObj.SelectFno(0), CadObj.SelectFid(0))
            ' Odd codes go up one and even codes come down one, so 5 becomes 6 and 6 goes back to
            ' 5; only the first selected object changes.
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
        ReDim CNOArry(1)
        CNOArry(0) = RealQCNO1
        CNOArry(1) = RealQCNO2
        CadObj.SetTool(ToolInfo.SelectGraphic, CNOArry, True)
        CadObj.SetTipInfo(TipType.MouseTip, "请选择墙边线", "")
        CadObj.SetCursor(CursorType.Select)
        CadObj.ClearSelected(True)
    End Sub

End Class
