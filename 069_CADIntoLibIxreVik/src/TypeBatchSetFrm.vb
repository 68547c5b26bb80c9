''' <summary>
''' 批量设置类型: the small dialog in which the foundation table window (DLJCTableChangeFrm, 批量设置类型) picks one
''' foundation type for all the chosen rows. The tree lacked it; written from that caller, which fills ComboBox1 with
''' the types, selects the first, shows the dialog and, on OK, writes ComboBox1.Text into the rows. Its texts and
''' layout are chosen here.
''' </summary>
Public Class TypeBatchSetFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Text = "基础类型："
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(80, 14)
        Me.ComboBox1.Size = New System.Drawing.Size(140, 20)
        Me.btnOk.Location = New System.Drawing.Point(64, 50)
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.Text = "确定"
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnCancel.Location = New System.Drawing.Point(145, 50)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "取消"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(234, 85)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "批量设置类型"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
