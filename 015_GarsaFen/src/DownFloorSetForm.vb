' DownFloorSetForm, the 下挂板 (down-hanging slab) settings of the lintel job, which AutoGLForm opens and the tree lacks:
' written from its caller. It shows the settings AutoGLForm keeps (by distance, JL, in mm, or by a multiple of the beam
' height, BL; measured from the lintel's top or bottom) and hands them back with OK.
Public Class DownFloorSetForm
    Inherits System.Windows.Forms.Form

    Public RadioButton1 As New RadioButton With {.Text = "距离(mm)", .Location = New Point(12, 12), .AutoSize = True}
    Public RadioButton2 As New RadioButton With {.Text = "倍数", .Location = New Point(12, 44), .AutoSize = True}
    Public TextBox1 As New TextBox With {.Location = New Point(110, 10), .Width = 70}
    Public TextBox2 As New TextBox With {.Location = New Point(110, 42), .Width = 70}
    Public ComboBox1 As New ComboBox With {.Location = New Point(190, 10), .Width = 80, .DropDownStyle = ComboBoxStyle.DropDownList}
    Public ComboBox2 As New ComboBox With {.Location = New Point(190, 42), .Width = 80, .DropDownStyle = ComboBoxStyle.DropDownList}
    Public ComboBox3 As New ComboBox With {.Location = New Point(280, 10), .Width = 50, .DropDownStyle = ComboBoxStyle.DropDownList}
    Public ComboBox4 As New ComboBox With {.Location = New Point(280, 42), .Width = 50, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly OkButton As New Button With {.Text = "确定", .DialogResult = DialogResult.OK, .Location = New Point(174, 80)}
    Private ReadOnly CancelButton1 As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel, .Location = New Point(256, 80)}

    Public Sub New()
        Me.Text = "下挂板设置"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(344, 114)
        Me.AcceptButton = OkButton
        Me.CancelButton = CancelButton1
        For Each c As ComboBox In {ComboBox1, ComboBox2}
            c.Items.AddRange(New Object() {"过梁顶", "过梁底"})
        Next
        For Each c As ComboBox In {ComboBox3, ComboBox4}
            c.Items.Add("<")
        Next
        Me.Controls.AddRange(New Control() {RadioButton1, RadioButton2, TextBox1, TextBox2, ComboBox1, ComboBox2, ComboBox3, ComboBox4, OkButton, CancelButton1})
        RadioButton1.Checked = AutoGLForm.m_BLorJL = "JL"
        RadioButton2.Checked = Not RadioButton1.Checked
        TextBox1.Text = AutoGLForm.m_JL.ToString()
        TextBox2.Text = AutoGLForm.m_BL.ToString()
        ComboBox1.Text = AutoGLForm.m_BeamLocation
        ComboBox2.Text = AutoGLForm.m_BeamLocation1
        ComboBox3.Text = AutoGLForm.m_XY
        ComboBox4.Text = AutoGLForm.m_XY1
    End Sub
End Class
