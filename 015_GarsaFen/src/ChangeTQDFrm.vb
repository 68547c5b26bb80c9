''' <summary>
''' Lets the user pick or type a concrete strength grade for the components counted by init, and
''' returns it through selectTQD when OK is pressed. Typed text is checked when the combo box loses
''' focus, and a malformed entry is replaced by C25 after a warning.
''' </summary>
Public Class ChangeTQDFrm
    Public selectTQD As String = "C25"
    Public Sub init(ByVal int As Integer)
        lblCount.Text = "当前选中" & int.ToString & "个构件"
    End Sub

    Private Sub ChangeTQDFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Preselects the third designer item each time the dialog opens; selectTQD itself changes
        ' only in Button1_Click.
        Me.ComboBox1.SelectedIndex = 2
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Moving focus from the combo box to this button raises Leave first, so the text read here
        ' has normally already been checked.
        Me.selectTQD = Me.ComboBox1.Text
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub ComboBox1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.Leave
        ' The follow-project-setting choice is kept as it is and skips the format check.
        If Me.ComboBox1.Text = "随工程设置" Then
            Return
        ElseIf Me.ComboBox1.Text = "" Then
            MsgBox("输入的砼强度等级格式有误，请重新输入正确砼强度，格式为C+数值，比如C25。", MsgBoxStyle.OkOnly, "提示")
            Me.ComboBox1.Text = "C25"
        ElseIf Me.ComboBox1.Text.Length < 2 Then
            MsgBox("输入的砼强度等级格式有误，请重新输入正确砼强度，格式为C+数值，比如C25。", MsgBoxStyle.OkOnly, "提示")
            Me.ComboBox1.Text = "C25"
        Else
            If Me.ComboBox1.Text.Substring(0, 1) = "C" Or Me.ComboBox1.Text.Substring(0, 1) = "c" Then
                ' Only a whole number after the prefix passes. For C25.5 the tail passes
                ' IsNumeric, but CInt gives 26, and 26 - 25.5 is not 0, so the entry is rejected.
                If IsNumeric(Me.ComboBox1.Text.Substring(1, Me.ComboBox1.Text.Length - 1)) = True AndAlso CInt(Me.ComboBox1.Text.Substring(1, Me.ComboBox1.Text.Length - 1)) - CDbl(Me.ComboBox1.Text.Substring(1, Me.ComboBox1.Text.Length - 1)) = 0 Then
                    ' Rewrites a lowercase prefix, so c30 becomes C30.
                    Me.ComboBox1.Text = "C" & Me.ComboBox1.Text.Substring(1, Me.ComboBox1.Text.Length - 1)
                Else
                    MsgBox("输入的砼强度等级格式有误，请重新输入正确砼强度，格式为C+数值，比如C25。", MsgBoxStyle.OkOnly, "提示")
                    Me.ComboBox1.Text = "C25"
                End If
            Else
                MsgBox("输入的砼强度等级格式有误，请重新输入正确砼强度，格式为C+数值，比如C25。", MsgBoxStyle.OkOnly, "提示")
                Me.ComboBox1.Text = "C25"
            End If

        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim int As Integer = 0
        Me.Close()
    End Sub
End Class
