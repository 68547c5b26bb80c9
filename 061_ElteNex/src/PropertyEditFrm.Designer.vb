<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropertyEditFrm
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
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.vGridControl1 = New DevExpress.XtraVerticalGrid.VGridControl()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.rbtnDQGJ = New System.Windows.Forms.RadioButton()
        Me.rbtnZLX = New System.Windows.Forms.RadioButton()
        Me.rbtnDQXT = New System.Windows.Forms.RadioButton()
        Me.rbtnKXFW = New System.Windows.Forms.RadioButton()
        Me.rbtnSYGJ = New System.Windows.Forms.RadioButton()
        Me.cmbOutput = New System.Windows.Forms.ComboBox()
        Me.chkYYZH = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ctlSysId = New CmbTreeList()
        CType(Me.vGridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(51, 524)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "应用"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(149, 524)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "取消"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'vGridControl1
        '
        Me.vGridControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.vGridControl1.LayoutStyle = DevExpress.XtraVerticalGrid.LayoutViewStyle.SingleRecordView
        Me.vGridControl1.Location = New System.Drawing.Point(10, 74)
        Me.vGridControl1.Name = "vGridControl1"
        Me.vGridControl1.Size = New System.Drawing.Size(233, 382)
        Me.vGridControl1.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "所属系统"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "输出构件"
        '
        'rbtnDQGJ
        '
        Me.rbtnDQGJ.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbtnDQGJ.AutoSize = True
        Me.rbtnDQGJ.Checked = True
        Me.rbtnDQGJ.Location = New System.Drawing.Point(12, 462)
        Me.rbtnDQGJ.Name = "rbtnDQGJ"
        Me.rbtnDQGJ.Size = New System.Drawing.Size(71, 16)
        Me.rbtnDQGJ.TabIndex = 11
        Me.rbtnDQGJ.TabStop = True
        Me.rbtnDQGJ.Text = "当前构件"
        Me.rbtnDQGJ.UseVisualStyleBackColor = True
        '
        'rbtnZLX
        '
        Me.rbtnZLX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbtnZLX.AutoSize = True
        Me.rbtnZLX.Location = New System.Drawing.Point(12, 484)
        Me.rbtnZLX.Name = "rbtnZLX"
        Me.rbtnZLX.Size = New System.Drawing.Size(59, 16)
        Me.rbtnZLX.TabIndex = 11
        Me.rbtnZLX.Text = "族类型"
        Me.rbtnZLX.UseVisualStyleBackColor = True
        '
        'rbtnDQXT
        '
        Me.rbtnDQXT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbtnDQXT.AutoSize = True
        Me.rbtnDQXT.Location = New System.Drawing.Point(94, 462)
        Me.rbtnDQXT.Name = "rbtnDQXT"
        Me.rbtnDQXT.Size = New System.Drawing.Size(71, 16)
        Me.rbtnDQXT.TabIndex = 12
        Me.rbtnDQXT.Text = "当前系统"
        Me.rbtnDQXT.UseVisualStyleBackColor = True
        '
        'rbtnKXFW
        '
        Me.rbtnKXFW.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbtnKXFW.AutoSize = True
        Me.rbtnKXFW.Location = New System.Drawing.Point(174, 462)
        Me.rbtnKXFW.Name = "rbtnKXFW"
        Me.rbtnKXFW.Size = New System.Drawing.Size(71, 16)
        Me.rbtnKXFW.TabIndex = 13
        Me.rbtnKXFW.Text = "框选范围"
        Me.rbtnKXFW.UseVisualStyleBackColor = True
        '
        'rbtnSYGJ
        '
        Me.rbtnSYGJ.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbtnSYGJ.AutoSize = True
        Me.rbtnSYGJ.Location = New System.Drawing.Point(94, 488)
        Me.rbtnSYGJ.Name = "rbtnSYGJ"
        Me.rbtnSYGJ.Size = New System.Drawing.Size(71, 16)
        Me.rbtnSYGJ.TabIndex = 14
        Me.rbtnSYGJ.Text = "所有构件"
        Me.rbtnSYGJ.UseVisualStyleBackColor = True
        '
        'cmbOutput
        '
        Me.cmbOutput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOutput.FormattingEnabled = True
        Me.cmbOutput.Items.AddRange(New Object() {"图纸构件", "系统图"})
        Me.cmbOutput.Location = New System.Drawing.Point(69, 48)
        Me.cmbOutput.Name = "cmbOutput"
        Me.cmbOutput.Size = New System.Drawing.Size(174, 20)
        Me.cmbOutput.TabIndex = 16
        '
        'chkYYZH
        '
        Me.chkYYZH.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkYYZH.AutoSize = True
        Me.chkYYZH.Location = New System.Drawing.Point(171, 488)
        Me.chkYYZH.Name = "chkYYZH"
        Me.chkYYZH.Size = New System.Drawing.Size(72, 16)
        Me.chkYYZH.TabIndex = 17
        Me.chkYYZH.Text = "已应用后"
        Me.chkYYZH.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chkYYZH)
        Me.GroupBox1.Controls.Add(Me.cmbOutput)
        Me.GroupBox1.Controls.Add(Me.rbtnSYGJ)
        Me.GroupBox1.Controls.Add(Me.rbtnKXFW)
        Me.GroupBox1.Controls.Add(Me.rbtnDQXT)
        Me.GroupBox1.Controls.Add(Me.rbtnZLX)
        Me.GroupBox1.Controls.Add(Me.rbtnDQGJ)
        Me.GroupBox1.Controls.Add(Me.ctlSysId)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.vGridControl1)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(251, 510)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'ctlSysId
        '
        Me.ctlSysId.EditValue = Nothing
        Me.ctlSysId.Location = New System.Drawing.Point(69, 20)
        Me.ctlSysId.Name = "ctlSysId"
        Me.ctlSysId.OldEditValue = Nothing
        Me.ctlSysId.Size = New System.Drawing.Size(174, 20)
        Me.ctlSysId.TabIndex = 10
        '
        'PropertyEditFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(273, 556)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "PropertyEditFrm"
        Me.ShowIcon = False
        Me.Text = "构件属性编辑"
        CType(Me.vGridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Private WithEvents vGridControl1 As DevExpress.XtraVerticalGrid.VGridControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbtnDQGJ As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnZLX As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnDQXT As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnKXFW As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnSYGJ As System.Windows.Forms.RadioButton
    Friend WithEvents cmbOutput As System.Windows.Forms.ComboBox
    Friend WithEvents chkYYZH As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ctlSysId As CmbTreeList
End Class
