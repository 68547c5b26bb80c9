''' <summary>
''' The levels of a room copy (RoomAutoEx.CopyLevel): the caller lists the levels in ComboBox1 (the source, preselected
''' from the plan view) and CheckedListBox1 (the targets) and reads both after OK. Written from that caller; the tree
''' lacks it.
''' Its title, texts, messages and layout are chosen here.
''' </summary>
Public Class CopyLevelRoomFrm
    ''' <summary>OK needs a source level and at least one target level.</summary>
    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        If ComboBox1.SelectedIndex < 0 OrElse CheckedListBox1.CheckedItems.Count = 0 Then
            MsgBox("请选择源楼层和目标楼层", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
