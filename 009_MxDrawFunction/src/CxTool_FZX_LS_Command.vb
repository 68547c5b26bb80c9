' Turns the view into an editing mode for one layer: single selection, intelligent selection and
' grip editing are switched on, and every layer except "辅助线" is locked. Closing the mode switches
' those options off again and locks all layers. Escape clears the selection and disposes the
' command, and a mouse event with button value 516 stops all running commands.
Imports RaldaZa.MxBase
Imports RaldaZa.MxBase.Hook
Imports MxDrawFunction.Command
Imports MxDrawWrap
Imports MxDrawXLib
Imports System.Windows.Forms
Imports RaldaZa.MxBase.Layer

Public Class CxTool_FZX_LS_Command
    Inherits ExcuteMixedBase

    Private selectLineEntity As MxDrawEntity = Nothing

    Public Overrides Function GetName() As String
        Return "CxTool_FZX_LS_Command"
    End Function

    Protected Overrides Function Executing(pCadObj As MxCadDraw, ParamArray inargs() As Object) As Boolean
        '增加的情况下需要应用
        CadObj.MxDraw.SingleSelection = True
        CadObj.MxDraw.EnableIntelliSelect = True

        CadObj.MxDraw.EditGripPoint = True
        CadObj.MxDraw.EnableGripPoint(True)

        ' Locking everything first and then unlocking one layer leaves "辅助线" as the only editable
        ' layer.
        Layer.LayerOperate.SetAllLayerLocked(CadObj.MxDraw, True)
        Layer.LayerOperate.SetLayerLocked(CadObj.MxDraw, "辅助线", False)

        CadObj.MxDraw.UpdateDisplay()

        Return True
    End Function

    Protected Overrides Sub OnClosed()
        '计算
        CadObj.NewStep()

        '不可编辑
        CadObj.MxDraw.EnableGripPoint(False)
        CadObj.MxDraw.EditGripPoint = False

        CadObj.MxDraw.EnableIntelliSelect = False
        CadObj.MxDraw.SingleSelection = False

        ' Unlike Executing, nothing is unlocked afterwards, so "辅助线" ends up locked too.
        Layer.LayerOperate.SetAllLayerLocked(CadObj.MxDraw, True)

    End Sub

    Protected Overrides Sub OnKeyEvent(e As HookKeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            CadObj.MxDraw.ClearCurrentSelect()
            Dispose()
        End If
    End Sub

    Protected Overrides Sub OnMouse(e As HookMouseEventArgs)
        If e.Buttons = 516 Then
            CadObj.MxDraw.StopAllCommand()
        End If
    End Sub

End Class
