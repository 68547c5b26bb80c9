''' <summary>
''' The room-name batch dialog of the check list (InspectForm, 批量修改 with rooms), which the tree lacks. Written
''' from its caller: the list fills ComboBoxEdit1 with the names in use, and on OK renames the selected rooms to
''' the chosen or typed name.
''' </summary>
Public Class RoomModifyBatch
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBoxEdit1 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCel As System.Windows.Forms.Button

    Public Sub New()
        Me.ComboBoxEdit1 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Text = "房间名称"
        Me.ComboBoxEdit1.Location = New System.Drawing.Point(80, 14)
        Me.ComboBoxEdit1.Size = New System.Drawing.Size(180, 20)
        Me.btnOk.Location = New System.Drawing.Point(104, 50)
        Me.btnOk.Size = New System.Drawing.Size(75, 25)
        Me.btnOk.Text = "确定"
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnCel.Location = New System.Drawing.Point(185, 50)
        Me.btnCel.Size = New System.Drawing.Size(75, 25)
        Me.btnCel.Text = "取消"
        Me.btnCel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCel
        Me.ClientSize = New System.Drawing.Size(274, 88)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.ComboBoxEdit1, Me.btnOk, Me.btnCel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "批量修改"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
