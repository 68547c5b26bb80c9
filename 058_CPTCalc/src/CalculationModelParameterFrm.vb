''' <summary>
''' Stores a non-empty txtName entry in the shared CalculationModelSettingFrm.typeName and closes;
''' an empty entry shows a prompt and keeps the form open.
''' </summary>
Public Class CalculationModelParameterFrm

	Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
		If txtName.Text IsNot Nothing AndAlso txtName.Text.Length > 0 Then
			CalculationModelSettingFrm.typeName = txtName.Text
			Me.Close()
		Else
			MsgBox("名称不能为空！", MsgBoxStyle.Information, "提示")
			Return
		End If

	End Sub
End Class
