<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SlabEdgeForm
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
        Me.txtBottomEqual = New System.Windows.Forms.TextBox()
        Me.txtTopEqualAng = New System.Windows.Forms.TextBox()
        Me.txtTopEqualDown = New System.Windows.Forms.TextBox()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtUnEqualAng = New System.Windows.Forms.TextBox()
        Me.txtUnEqualDown = New System.Windows.Forms.TextBox()
        Me.txtUnEqualUp = New System.Windows.Forms.TextBox()
        Me.pboxImage = New System.Windows.Forms.PictureBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Button1 = New System.Windows.Forms.Button()
        CType(Me.pboxImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtBottomEqual
        '
        Me.txtBottomEqual.Location = New System.Drawing.Point(128, 20)
        Me.txtBottomEqual.Name = "txtBottomEqual"
        Me.txtBottomEqual.Size = New System.Drawing.Size(35, 21)
        Me.txtBottomEqual.TabIndex = 1
        Me.txtBottomEqual.Text = "300"
        Me.txtBottomEqual.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTopEqualAng
        '
        Me.txtTopEqualAng.Location = New System.Drawing.Point(131, 197)
        Me.txtTopEqualAng.Name = "txtTopEqualAng"
        Me.txtTopEqualAng.Size = New System.Drawing.Size(35, 21)
        Me.txtTopEqualAng.TabIndex = 2
        Me.txtTopEqualAng.Text = "45"
        Me.txtTopEqualAng.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTopEqualDown
        '
        Me.txtTopEqualDown.Location = New System.Drawing.Point(211, 256)
        Me.txtTopEqualDown.Name = "txtTopEqualDown"
        Me.txtTopEqualDown.Size = New System.Drawing.Size(35, 21)
        Me.txtTopEqualDown.TabIndex = 3
        Me.txtTopEqualDown.Text = "300"
        Me.txtTopEqualDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblNote
        '
        Me.lblNote.AutoSize = True
        Me.lblNote.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblNote.Location = New System.Drawing.Point(7, 10)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(173, 12)
        Me.lblNote.TabIndex = 4
        Me.lblNote.Text = "提示：虚线为所绘制板的相交线"
        Me.lblNote.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(286, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(60, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "确  定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(350, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(60, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "取  消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'txtUnEqualAng
        '
        Me.txtUnEqualAng.Location = New System.Drawing.Point(245, 190)
        Me.txtUnEqualAng.Name = "txtUnEqualAng"
        Me.txtUnEqualAng.Size = New System.Drawing.Size(35, 21)
        Me.txtUnEqualAng.TabIndex = 8
        Me.txtUnEqualAng.Text = "45"
        Me.txtUnEqualAng.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtUnEqualDown
        '
        Me.txtUnEqualDown.Location = New System.Drawing.Point(169, 255)
        Me.txtUnEqualDown.Name = "txtUnEqualDown"
        Me.txtUnEqualDown.Size = New System.Drawing.Size(35, 21)
        Me.txtUnEqualDown.TabIndex = 9
        Me.txtUnEqualDown.Text = "300"
        Me.txtUnEqualDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtUnEqualUp
        '
        Me.txtUnEqualUp.BackColor = System.Drawing.SystemColors.Window
        Me.txtUnEqualUp.Location = New System.Drawing.Point(130, 12)
        Me.txtUnEqualUp.Name = "txtUnEqualUp"
        Me.txtUnEqualUp.Size = New System.Drawing.Size(35, 21)
        Me.txtUnEqualUp.TabIndex = 10
        Me.txtUnEqualUp.Text = "300"
        Me.txtUnEqualUp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pboxImage
        '
        Me.pboxImage.BackColor = System.Drawing.SystemColors.Window
        Me.pboxImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pboxImage.Location = New System.Drawing.Point(0, 0)
        Me.pboxImage.Name = "pboxImage"
        Me.pboxImage.Size = New System.Drawing.Size(413, 290)
        Me.pboxImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pboxImage.TabIndex = 0
        Me.pboxImage.TabStop = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtUnEqualAng)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtTopEqualDown)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtUnEqualDown)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtUnEqualUp)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtTopEqualAng)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtBottomEqual)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pboxImage)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblNote)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOK)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnCancel)
        Me.SplitContainer1.Size = New System.Drawing.Size(413, 326)
        Me.SplitContainer1.SplitterDistance = 290
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 11
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(205, 6)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "继续选择"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'SlabEdgeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(413, 326)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SlabEdgeForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "筏板连接"
        CType(Me.pboxImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pboxImage As System.Windows.Forms.PictureBox
    Friend WithEvents txtBottomEqual As System.Windows.Forms.TextBox
    Friend WithEvents txtTopEqualAng As System.Windows.Forms.TextBox
    Friend WithEvents txtTopEqualDown As System.Windows.Forms.TextBox
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtUnEqualAng As System.Windows.Forms.TextBox
    Friend WithEvents txtUnEqualDown As System.Windows.Forms.TextBox
    Friend WithEvents txtUnEqualUp As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
