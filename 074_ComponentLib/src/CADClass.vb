' Returns the CAD object to its idle state: both Init and every key press select the 空命令 tool and
' the 单选 cursor and close the tip, and the key code is ignored.
Imports System.Windows.Forms
Imports CadLib

Imports CPT3D
Imports Cad3DLib


''' <summary> 空命令构件，重置工具、光标和提示 </summary>
Public Class CADClass
    Inherits BaseComponet

#Region "命令初始化"
    Public Overrides Sub Init()
        CadObj.SetTool(ToolInfo.空命令, Nothing, True)
        CadObj.SetCursor(CursorType.单选)
        CadObj.SetTipInfo(TipType.关闭, "", "")
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        CadObj.SetTool(ToolInfo.空命令, Nothing, True)
        CadObj.SetCursor(CursorType.单选)
        CadObj.SetTipInfo(TipType.关闭, "", "")

    End Sub
#End Region
End Class
