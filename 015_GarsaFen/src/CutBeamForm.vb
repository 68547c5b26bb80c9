''' <summary>
''' Asks the name of the beam type that the manual beam cut (CutOnlyBeamManualClass) makes, written from that caller:
''' Init puts the proposed name in TextBox1, OK hands it back.
''' </summary>
Public Class CutBeamForm
    Inherits System.Windows.Forms.Form

    Public TextBox1 As New TextBox
    Private WithEvents BtnOk As New Button
    Private WithEvents BtnCancel As New Button

    Public Sub New()
        Me.Name = "CutBeamForm"
        Me.Text = "单梁类型名称"
        Me.Size = New Size(320, 140)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Dim lbl As New Label
        lbl.SetBounds(12, 16, 70, 22) : lbl.Text = "类型名称"
        TextBox1.SetBounds(86, 14, 205, 22)
        BtnOk.SetBounds(130, 56, 75, 28) : BtnOk.Text = "确定" : BtnOk.DialogResult = DialogResult.OK
        BtnCancel.SetBounds(215, 56, 75, 28) : BtnCancel.Text = "取消" : BtnCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {lbl, TextBox1, BtnOk, BtnCancel})
        Me.AcceptButton = BtnOk
        Me.CancelButton = BtnCancel
    End Sub

    Public Sub Init(ByVal typeName As String)
        TextBox1.Text = typeName
    End Sub
End Class
