''' <summary>
''' The class picked for unclassified walls and slabs in 快速分类 (ClassificationForm): the caller sets ComboBox1 (index 0
''' walls, 1 slabs) and reads ComboBox2's text after OK, which goes into the grid's 分类类型 column, so the types are that
''' column's. 045's ChangeTypeForm is another version of this window (its components come from a tree handed to Init, its
''' type box is cboType, it answers Yes), which this caller can't use. Written from that caller.
''' Its title, texts, messages and layout are chosen here.
''' </summary>
Public Class ChangeTypeForm
    Private ReadOnly m_types As String()() = {
        New String() {"砌体内墙", "砌体外墙", "砼外墙", "砼内墙", "砖基础", "栏板", "栏杆", "幕墙", "间壁墙"},
        New String() {"现浇板"}}

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ComboBox2.Items.Clear()
        If ComboBox1.SelectedIndex < 0 Then Return
        ComboBox2.Items.AddRange(m_types(ComboBox1.SelectedIndex))
        ComboBox2.SelectedIndex = 0
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
