' Dialog that collects a new name: the caller fills setName with names already in use, shows the
' form, then reads newname once DialogResult is OK. Checks for forbidden characters and duplicates
' apply only under the export-settings caption.
Imports System.Text.RegularExpressions
Public Class RenamePro
	Public newname As String
	Public setName As New List(Of String)

	Public Sub New()

		' 此调用是设计器所必需的。
		InitializeComponent()

		' 在 InitializeComponent() 调用之后添加任何初始化。

	End Sub

	Private Sub Pro_cancel_Click(sender As Object, e As EventArgs) Handles Pro_cancel.Click
		Close()
	End Sub

	Private Sub Rebtn_Re_Click(sender As Object, e As EventArgs) Handles Rebtn_Re.Click

		' Other captions accept any text that the TextChanged rule already allows.
		If Me.Text = "重命名导出设置" Then
			Dim r As New Regex("(\\|\/|\:|\||\<|\>|\?|\*|\"")")
			If r.IsMatch(NewName_Re.Text) Then
				MsgBox("名称不能包含下列任一字符：" & vbLf & " \ :  | ; < > ? * "" ", MsgBoxStyle.Information, "提示")
			Else
				' The match is exact and case-sensitive, so "A" is allowed when only "a" is taken.
				If setName.Contains(NewName_Re.Text) Then
					MsgBox("所提供的名称已被使用。请输入唯一的名称 ", MsgBoxStyle.Critical, "名称重复")
				Else
					newname = NewName_Re.Text
					' Setting DialogResult on a modal form closes it.
					DialogResult = Windows.Forms.DialogResult.OK
				End If
			End If
		Else
			newname = NewName_Re.Text
			DialogResult = Windows.Forms.DialogResult.OK
		End If
	End Sub

	Private Sub NewName_Re_KeyDown(sender As Object, e As KeyEventArgs) Handles NewName_Re.KeyDown
		If e.KeyCode = Keys.Enter Then
			Me.Rebtn_Re.PerformClick()
		End If
	End Sub

	Private Sub NewName_Re_TextChanged(sender As Object, e As EventArgs) Handles NewName_Re.TextChanged
		' An empty or unchanged name disables the button, and Enter then does nothing because
		' PerformClick ignores a disabled button.
		If NewName_Re.Text = OldName_Re.Text Or NewName_Re.Text = "" Then
			Rebtn_Re.Enabled = False
		Else
			Rebtn_Re.Enabled = True
		End If

	End Sub
End Class
