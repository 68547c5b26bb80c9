' Modeless dialog for picking roll-up walls or floors and then setting their height. Both buttons
' set fields on one LDMQJSetEx handler and raise an ExternalEvent created on load, so the work
' runs inside Revit's API context.
Imports Autodesk.Revit.UI
Imports ComponentFunctionLib
Public Class ChangeQJHighForm
    Public m_Handler As LDMQJSetEx
    Public m_ExEvent As ExternalEvent
    Private Sub ChangeQJHighForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        m_Handler = New LDMQJSetEx
        m_Handler.ZsForm = Me
        m_ExEvent = ExternalEvent.Create(m_Handler)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        m_Handler.FunName = "选择"
        If RadioButton1.Checked Then
            m_Handler.CheckType = "wall"
        Else
            m_Handler.CheckType = "floor"
        End If
        m_ExEvent.Raise()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim Str = TextBox1.Text
        If Not IsNumeric(Str) Then
            MsgBox("请输入正整数高度！", , "提示")
            Exit Sub
        Else
            ' Only whole numbers above zero pass. "2.5" passes IsNumeric but differs from its CInt
            ' value, so it is rejected. "300" becomes 300/304.8 ≈ 0.984 ft.
            If Str <= 0 Then
                MsgBox("请输入正整数高度！", , "提示")
                Exit Sub
            End If
            If Math.Abs(CInt(Str) - Str) > 0 Then
                MsgBox("请输入正整数高度！", , "提示")
                Exit Sub
            End If
            m_Handler.FunName = "布置"
            m_Handler.High = Str / 304.8
            m_ExEvent.Raise()
        End If
    End Sub
End Class
