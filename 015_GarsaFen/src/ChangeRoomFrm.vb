''' <summary>
''' The new name of a room type (RoomAutoEx.ReNameRoom): the caller hands the names in use (names) and the current one
''' (oldName), puts the current one in TextBox1 and reads TextBox1 after OK. Written from that caller; the tree lacks it.
''' Its title, texts, messages and layout are chosen here.
''' </summary>
Public Class ChangeRoomFrm
    Public names As List(Of String)
    Public oldName As String = ""

    ''' <summary>OK closes the window, except when the new name is another room type's name already in use.</summary>
    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        Dim newName As String = TextBox1.Text
        If newName <> oldName AndAlso names IsNot Nothing AndAlso names.Contains(newName) Then
            MsgBox("房间名称已存在", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
