' Starts the 3D view's rotate mode with a 3D cursor when Cad3D exists; Escape or key 0 leaves
' rotate mode and then calls ResetState.
Imports CadLib

Public Class CAD3DRotateClass
    Inherits BaseComponet

    Public Overrides Sub Init()
        SetInitState()
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If key = 27 Or key = 0 Then
            '按下ESC键的响应
            If Cad3D IsNot Nothing Then Cad3D.ExitCAD3DRotate()
            ResetState()
        End If
    End Sub

    Private Sub SetInitState()
        '执行当前构件的设置
        If Cad3D IsNot Nothing Then
            Cad3D.CAD3DRotate()
            CadObj.SetCursor(CadLib.CursorType.CT_CAD3D)
        End If

    End Sub

End Class
