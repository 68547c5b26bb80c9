<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewTip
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ChE_Tip = New DevExpress.XtraEditors.CheckEdit()
        Me.BtnCancel_Tip = New System.Windows.Forms.Button()
        Me.BtnOK_Tip = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.ChE_Tip.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SplitContainer1.Panel2.Controls.Add(Me.ChE_Tip)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtnCancel_Tip)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtnOK_Tip)
        Me.SplitContainer1.Size = New System.Drawing.Size(425, 128)
        Me.SplitContainer1.SplitterDistance = 79
        Me.SplitContainer1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ChE_Tip
        '
        Me.ChE_Tip.Location = New System.Drawing.Point(22, 11)
        Me.ChE_Tip.Name = "ChE_Tip"
        Me.ChE_Tip.Properties.Caption = "CheckEdit1"
        Me.ChE_Tip.Size = New System.Drawing.Size(199, 19)
        Me.ChE_Tip.TabIndex = 2
        '
        'BtnCancel_Tip
        '
        Me.BtnCancel_Tip.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel_Tip.Location = New System.Drawing.Point(338, 10)
        Me.BtnCancel_Tip.Name = "BtnCancel_Tip"
        Me.BtnCancel_Tip.Size = New System.Drawing.Size(75, 23)
        Me.BtnCancel_Tip.TabIndex = 1
        Me.BtnCancel_Tip.Text = "否"
        Me.BtnCancel_Tip.UseVisualStyleBackColor = True
        '
        'BtnOK_Tip
        '
        Me.BtnOK_Tip.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOK_Tip.Location = New System.Drawing.Point(241, 10)
        Me.BtnOK_Tip.Name = "BtnOK_Tip"
        Me.BtnOK_Tip.Size = New System.Drawing.Size(75, 23)
        Me.BtnOK_Tip.TabIndex = 0
        Me.BtnOK_Tip.Text = "是"
        Me.BtnOK_Tip.UseVisualStyleBackColor = True
        '
        'ViewTip
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(425, 128)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ViewTip"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "放置视图"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.ChE_Tip.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents ChE_Tip As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents BtnCancel_Tip As Button
    Friend WithEvents BtnOK_Tip As Button
    Friend WithEvents Label1 As Label
End Class
