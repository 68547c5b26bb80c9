<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisplayControlFrm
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkTopMost = New System.Windows.Forms.CheckBox()
        Me.rbtnAfterArrangement = New System.Windows.Forms.RadioButton()
        Me.rbtnFormerArrangemetn = New System.Windows.Forms.RadioButton()
        Me.chkUnionGirderFormula = New System.Windows.Forms.CheckBox()
        Me.chkShowZero = New System.Windows.Forms.CheckBox()
        Me.chkShowNegative = New System.Windows.Forms.CheckBox()
        Me.chkShowCharacter = New System.Windows.Forms.CheckBox()
        Me.chkUnitTransform = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkTopMost
        '
        Me.chkTopMost.AutoSize = True
        Me.chkTopMost.Location = New System.Drawing.Point(132, 50)
        Me.chkTopMost.Name = "chkTopMost"
        Me.chkTopMost.Size = New System.Drawing.Size(72, 16)
        Me.chkTopMost.TabIndex = 37
        Me.chkTopMost.Text = "是否置顶"
        Me.chkTopMost.UseVisualStyleBackColor = True
        '
        'rbtnAfterArrangement
        '
        Me.rbtnAfterArrangement.AutoSize = True
        Me.rbtnAfterArrangement.Checked = True
        Me.rbtnAfterArrangement.Location = New System.Drawing.Point(132, 72)
        Me.rbtnAfterArrangement.Name = "rbtnAfterArrangement"
        Me.rbtnAfterArrangement.Size = New System.Drawing.Size(83, 16)
        Me.rbtnAfterArrangement.TabIndex = 35
        Me.rbtnAfterArrangement.TabStop = True
        Me.rbtnAfterArrangement.Text = "编码重排后"
        Me.rbtnAfterArrangement.UseVisualStyleBackColor = True
        '
        'rbtnFormerArrangemetn
        '
        Me.rbtnFormerArrangemetn.AutoSize = True
        Me.rbtnFormerArrangemetn.Location = New System.Drawing.Point(10, 72)
        Me.rbtnFormerArrangemetn.Name = "rbtnFormerArrangemetn"
        Me.rbtnFormerArrangemetn.Size = New System.Drawing.Size(83, 16)
        Me.rbtnFormerArrangemetn.TabIndex = 36
        Me.rbtnFormerArrangemetn.Text = "编码重排前"
        Me.rbtnFormerArrangemetn.UseVisualStyleBackColor = True
        '
        'chkUnionGirderFormula
        '
        Me.chkUnionGirderFormula.AutoSize = True
        Me.chkUnionGirderFormula.Location = New System.Drawing.Point(132, 108)
        Me.chkUnionGirderFormula.Name = "chkUnionGirderFormula"
        Me.chkUnionGirderFormula.Size = New System.Drawing.Size(84, 16)
        Me.chkUnionGirderFormula.TabIndex = 34
        Me.chkUnionGirderFormula.Text = "合并梁式子"
        Me.chkUnionGirderFormula.UseVisualStyleBackColor = True
        Me.chkUnionGirderFormula.Visible = False
        '
        'chkShowZero
        '
        Me.chkShowZero.AutoSize = True
        Me.chkShowZero.Location = New System.Drawing.Point(132, 26)
        Me.chkShowZero.Name = "chkShowZero"
        Me.chkShowZero.Size = New System.Drawing.Size(78, 16)
        Me.chkShowZero.TabIndex = 32
        Me.chkShowZero.Text = "显示0的数"
        Me.chkShowZero.UseVisualStyleBackColor = True
        '
        'chkShowNegative
        '
        Me.chkShowNegative.AutoSize = True
        Me.chkShowNegative.Location = New System.Drawing.Point(10, 50)
        Me.chkShowNegative.Name = "chkShowNegative"
        Me.chkShowNegative.Size = New System.Drawing.Size(72, 16)
        Me.chkShowNegative.TabIndex = 31
        Me.chkShowNegative.Text = "显示负数"
        Me.chkShowNegative.UseVisualStyleBackColor = True
        '
        'chkShowCharacter
        '
        Me.chkShowCharacter.AutoSize = True
        Me.chkShowCharacter.Checked = True
        Me.chkShowCharacter.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowCharacter.Location = New System.Drawing.Point(10, 108)
        Me.chkShowCharacter.Name = "chkShowCharacter"
        Me.chkShowCharacter.Size = New System.Drawing.Size(96, 16)
        Me.chkShowCharacter.TabIndex = 30
        Me.chkShowCharacter.Text = "显示特征名称"
        Me.chkShowCharacter.UseVisualStyleBackColor = True
        Me.chkShowCharacter.Visible = False
        '
        'chkUnitTransform
        '
        Me.chkUnitTransform.AutoSize = True
        Me.chkUnitTransform.Checked = True
        Me.chkUnitTransform.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUnitTransform.Location = New System.Drawing.Point(10, 26)
        Me.chkUnitTransform.Name = "chkUnitTransform"
        Me.chkUnitTransform.Size = New System.Drawing.Size(72, 16)
        Me.chkUnitTransform.TabIndex = 38
        Me.chkUnitTransform.Text = "单位换算"
        Me.chkUnitTransform.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(78, 111)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 39
        Me.btnOK.Text = "确  定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(159, 111)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 40
        Me.btnCancel.Text = "取  消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkUnitTransform)
        Me.GroupBox1.Controls.Add(Me.chkShowCharacter)
        Me.GroupBox1.Controls.Add(Me.chkShowNegative)
        Me.GroupBox1.Controls.Add(Me.chkShowZero)
        Me.GroupBox1.Controls.Add(Me.chkTopMost)
        Me.GroupBox1.Controls.Add(Me.chkUnionGirderFormula)
        Me.GroupBox1.Controls.Add(Me.rbtnAfterArrangement)
        Me.GroupBox1.Controls.Add(Me.rbtnFormerArrangemetn)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(229, 101)
        Me.GroupBox1.TabIndex = 41
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "显示设置选择"
        '
        'DisplayControlFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(239, 146)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DisplayControlFrm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "显示设置"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkTopMost As System.Windows.Forms.CheckBox
    Friend WithEvents rbtnAfterArrangement As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnFormerArrangemetn As System.Windows.Forms.RadioButton
    Friend WithEvents chkUnionGirderFormula As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowZero As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowNegative As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowCharacter As System.Windows.Forms.CheckBox
    Friend WithEvents chkUnitTransform As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

End Class
