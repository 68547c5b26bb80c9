<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormulaCalcForm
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
        Me.lblCalc = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblTip = New System.Windows.Forms.Label()
        Me.riBtnGraphicFormula = New System.Windows.Forms.RadioButton()
        Me.riBtnFormula = New System.Windows.Forms.RadioButton()
        Me.lblQuestion = New System.Windows.Forms.Label()
        Me.txtFormula = New DevExpress.XtraEditors.TextEdit()
        CType(Me.txtFormula.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblCalc
        '
        Me.lblCalc.AutoSize = True
        Me.lblCalc.Location = New System.Drawing.Point(30, 20)
        Me.lblCalc.Name = "lblCalc"
        Me.lblCalc.Size = New System.Drawing.Size(47, 12)
        Me.lblCalc.TabIndex = 0
        Me.lblCalc.Text = "计算式:"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnOK.Location = New System.Drawing.Point(32, 111)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(68, 23)
        Me.btnOK.TabIndex = 11
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(166, 111)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(68, 23)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblTip
        '
        Me.lblTip.AutoSize = True
        Me.lblTip.Font = New System.Drawing.Font("宋体", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTip.ForeColor = System.Drawing.Color.Blue
        Me.lblTip.Location = New System.Drawing.Point(29, 85)
        Me.lblTip.Name = "lblTip"
        Me.lblTip.Size = New System.Drawing.Size(215, 11)
        Me.lblTip.TabIndex = 13
        Me.lblTip.Text = "提示:须输入?表示图形和手动添加的计算式"
        '
        'riBtnGraphicFormula
        '
        Me.riBtnGraphicFormula.AutoSize = True
        Me.riBtnGraphicFormula.Location = New System.Drawing.Point(187, 54)
        Me.riBtnGraphicFormula.Name = "riBtnGraphicFormula"
        Me.riBtnGraphicFormula.Size = New System.Drawing.Size(47, 16)
        Me.riBtnGraphicFormula.TabIndex = 14
        Me.riBtnGraphicFormula.Text = "图形"
        Me.riBtnGraphicFormula.UseVisualStyleBackColor = True
        '
        'riBtnFormula
        '
        Me.riBtnFormula.AutoSize = True
        Me.riBtnFormula.Checked = True
        Me.riBtnFormula.Location = New System.Drawing.Point(130, 54)
        Me.riBtnFormula.Name = "riBtnFormula"
        Me.riBtnFormula.Size = New System.Drawing.Size(47, 16)
        Me.riBtnFormula.TabIndex = 15
        Me.riBtnFormula.TabStop = True
        Me.riBtnFormula.Text = "整体"
        Me.riBtnFormula.UseVisualStyleBackColor = True
        '
        'lblQuestion
        '
        Me.lblQuestion.AutoSize = True
        Me.lblQuestion.Location = New System.Drawing.Point(29, 56)
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.Size = New System.Drawing.Size(95, 12)
        Me.lblQuestion.TabIndex = 16
        Me.lblQuestion.Text = "原始计算式选择:"
        '
        'txtFormula
        '
        Me.txtFormula.Location = New System.Drawing.Point(83, 17)
        Me.txtFormula.Name = "txtFormula"
        Me.txtFormula.Size = New System.Drawing.Size(151, 20)
        Me.txtFormula.TabIndex = 17
        '
        'FormulaCalcForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(271, 146)
        Me.Controls.Add(Me.txtFormula)
        Me.Controls.Add(Me.lblQuestion)
        Me.Controls.Add(Me.riBtnFormula)
        Me.Controls.Add(Me.riBtnGraphicFormula)
        Me.Controls.Add(Me.lblTip)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblCalc)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormulaCalcForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "计算式"
        CType(Me.txtFormula.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCalc As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblTip As System.Windows.Forms.Label
    Friend WithEvents riBtnGraphicFormula As System.Windows.Forms.RadioButton
    Friend WithEvents riBtnFormula As System.Windows.Forms.RadioButton
    Friend WithEvents lblQuestion As System.Windows.Forms.Label
    Friend WithEvents txtFormula As DevExpress.XtraEditors.TextEdit
End Class
