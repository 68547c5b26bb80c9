''' <summary>
''' The component batch dialog of the check list (InspectForm, 批量修改), which the tree lacks. Written from its
''' caller: name, thickness (Label2: its caption), size and, for walls, type (Label3 captions the size or type
''' row); the list offers "不修改" (leave as it is) in each and on OK writes the other values to the selected rows.
''' </summary>
Public Class InspectBatchForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents combeName As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents txtPly As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents txtSize As System.Windows.Forms.TextBox
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCel As System.Windows.Forms.Button

    Public Sub New()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.combeName = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.txtPly = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.txtSize = New System.Windows.Forms.TextBox()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Text = "名称"
        Me.combeName.Location = New System.Drawing.Point(110, 14)
        Me.combeName.Size = New System.Drawing.Size(160, 20)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 48)
        Me.Label2.Text = "厚度(mm)"
        Me.txtPly.Location = New System.Drawing.Point(110, 44)
        Me.txtPly.Size = New System.Drawing.Size(160, 20)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 78)
        Me.Label3.Text = "尺寸"
        Me.txtSize.Location = New System.Drawing.Point(110, 74)
        Me.txtSize.Size = New System.Drawing.Size(160, 20)
        Me.txtSize.Text = "不修改"
        Me.cmbType.Location = New System.Drawing.Point(110, 74)
        Me.cmbType.Size = New System.Drawing.Size(160, 20)
        Me.cmbType.Visible = False
        Me.btnOk.Location = New System.Drawing.Point(114, 110)
        Me.btnOk.Size = New System.Drawing.Size(75, 25)
        Me.btnOk.Text = "确定"
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnCel.Location = New System.Drawing.Point(195, 110)
        Me.btnCel.Size = New System.Drawing.Size(75, 25)
        Me.btnCel.Text = "取消"
        Me.btnCel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCel
        Me.ClientSize = New System.Drawing.Size(284, 148)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.combeName, Me.Label2, Me.txtPly, Me.Label3, Me.txtSize, Me.cmbType, Me.btnOk, Me.btnCel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "批量修改"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
