Imports System.Text.RegularExpressions

Namespace AzControl
    ''' <summary>
    ''' 数值范围设置对话框：编辑“起始值～终止值”形式的范围文本。
    ''' (The first commit lacks this form; written from ElecParameterEdit, which sets IsAllowDecimal and RangeValue,
    ''' shows it and reads RangeValue back on OK.)
    ''' </summary>
    Public Class ValueRangeSetForm
        Private ReadOnly rgxRange As New Regex("^\s*(?<A>-?\d+(\.\d+)?)\s*\D+\s*(?<B>-?\d+(\.\d+)?)\s*$")

        ''' <summary>
        ''' 是否允许输入小数
        ''' </summary>
        Public Property IsAllowDecimal As Boolean = True

        ''' <summary>
        ''' 范围文本，格式如“0～100”
        ''' </summary>
        Public Property RangeValue As String
            Get
                Return txtStart.Text.Trim & "～" & txtEnd.Text.Trim
            End Get
            Set(value As String)
                Dim m = rgxRange.Match(If(value, ""))
                If m.Success Then
                    txtStart.Text = m.Groups("A").Value
                    txtEnd.Text = m.Groups("B").Value
                Else
                    txtStart.Text = ""
                    txtEnd.Text = ""
                End If
            End Set
        End Property

        Private Function IsValid(text As String, ByRef result As Double) As Boolean
            If Not Double.TryParse(text.Trim, result) Then Return False
            Return IsAllowDecimal OrElse result = Math.Truncate(result)
        End Function

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            Dim startValue, endValue As Double
            If Not IsValid(txtStart.Text, startValue) OrElse Not IsValid(txtEnd.Text, endValue) Then
                MessageBox.Show(Me, If(IsAllowDecimal, "请输入有效的数值！", "请输入整数！"), "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            If startValue > endValue Then
                MessageBox.Show(Me, "起始值不能大于终止值！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
