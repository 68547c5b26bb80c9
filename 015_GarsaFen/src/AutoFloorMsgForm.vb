''' <summary>
''' The note that FloorDataForm's link "可识别类型" opens, written from that caller: which CAD objects the
''' recognition (HideFloorCADs) reads from the drawing.
''' </summary>
Public Class AutoFloorMsgForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Me.Name = "AutoFloorMsgForm"
        Me.Text = "可识别类型"
        Me.Size = New Size(300, 200)
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Dim lbl As New Label
        lbl.SetBounds(12, 12, 260, 100)
        lbl.Text = "可识别的CAD图元：" & vbCrLf & "填充、多段线、直线、圆弧、椭圆、文字"
        Dim btn As New Button
        btn.SetBounds(100, 120, 80, 28)
        btn.Text = "确定"
        btn.DialogResult = DialogResult.OK
        Me.Controls.AddRange(New Control() {lbl, btn})
        Me.AcceptButton = btn
    End Sub
End Class
