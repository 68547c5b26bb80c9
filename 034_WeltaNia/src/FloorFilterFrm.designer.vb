<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FloorFilterFrm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtnFloorNotAll = New System.Windows.Forms.Button()
        Me.BtnFloorAll = New System.Windows.Forms.Button()
        Me.TreeviewFloor = New System.Windows.Forms.CheckedListBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'BtnFloorNotAll
        '
        Me.BtnFloorNotAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnFloorNotAll.Location = New System.Drawing.Point(80, 311)
        Me.BtnFloorNotAll.Name = "BtnFloorNotAll"
        Me.BtnFloorNotAll.Size = New System.Drawing.Size(60, 21)
        Me.BtnFloorNotAll.TabIndex = 1
        Me.BtnFloorNotAll.Text = "全不选"
        Me.BtnFloorNotAll.UseVisualStyleBackColor = True
        '
        'BtnFloorAll
        '
        Me.BtnFloorAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnFloorAll.Location = New System.Drawing.Point(3, 311)
        Me.BtnFloorAll.Name = "BtnFloorAll"
        Me.BtnFloorAll.Size = New System.Drawing.Size(60, 21)
        Me.BtnFloorAll.TabIndex = 1
        Me.BtnFloorAll.Text = "全 选"
        Me.BtnFloorAll.UseVisualStyleBackColor = True
        '
        'TreeviewFloor
        '
        Me.TreeviewFloor.CheckOnClick = True
        Me.TreeviewFloor.Dock = System.Windows.Forms.DockStyle.Top
        Me.TreeviewFloor.FormattingEnabled = True
        Me.TreeviewFloor.Location = New System.Drawing.Point(0, 0)
        Me.TreeviewFloor.Name = "TreeviewFloor"
        Me.TreeviewFloor.Size = New System.Drawing.Size(140, 308)
        Me.TreeviewFloor.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOK.Location = New System.Drawing.Point(80, 338)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(60, 21)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "确 定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(3, 338)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(60, 21)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "取 消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'FloorFilterFrm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(140, 362)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.TreeviewFloor)
        Me.Controls.Add(Me.BtnFloorNotAll)
        Me.Controls.Add(Me.BtnFloorAll)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FloorFilterFrm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "楼层选择"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnFloorNotAll As Button
    Friend WithEvents BtnFloorAll As Button
    Friend WithEvents TreeviewFloor As CheckedListBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
End Class
