' The window's layout, its texts and the default required height (2200) are chosen here: the tree has no designer of it.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegionHeightAnalysisFrm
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.label1 = New System.Windows.Forms.Label()
        Me.txtClearHeight = New System.Windows.Forms.TextBox()
        Me.btnTypeSetting = New System.Windows.Forms.Button()
        Me.btnColorSetting = New System.Windows.Forms.Button()
        Me.btnAnalysis = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(15, 18)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(77, 12)
        Me.label1.TabIndex = 0
        Me.label1.Text = "净高要求(mm)"
        '
        'txtClearHeight
        '
        Me.txtClearHeight.Location = New System.Drawing.Point(105, 14)
        Me.txtClearHeight.Name = "txtClearHeight"
        Me.txtClearHeight.Size = New System.Drawing.Size(100, 21)
        Me.txtClearHeight.TabIndex = 1
        Me.txtClearHeight.Text = "2200"
        '
        'btnTypeSetting
        '
        Me.btnTypeSetting.Location = New System.Drawing.Point(15, 48)
        Me.btnTypeSetting.Name = "btnTypeSetting"
        Me.btnTypeSetting.Size = New System.Drawing.Size(90, 25)
        Me.btnTypeSetting.TabIndex = 2
        Me.btnTypeSetting.Text = "类别设置"
        Me.btnTypeSetting.UseVisualStyleBackColor = True
        '
        'btnColorSetting
        '
        Me.btnColorSetting.Location = New System.Drawing.Point(115, 48)
        Me.btnColorSetting.Name = "btnColorSetting"
        Me.btnColorSetting.Size = New System.Drawing.Size(90, 25)
        Me.btnColorSetting.TabIndex = 3
        Me.btnColorSetting.Text = "颜色配置"
        Me.btnColorSetting.UseVisualStyleBackColor = True
        '
        'btnAnalysis
        '
        Me.btnAnalysis.Location = New System.Drawing.Point(15, 83)
        Me.btnAnalysis.Name = "btnAnalysis"
        Me.btnAnalysis.Size = New System.Drawing.Size(90, 25)
        Me.btnAnalysis.TabIndex = 4
        Me.btnAnalysis.Text = "分析"
        Me.btnAnalysis.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(115, 83)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 25)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "关闭"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'RegionHeightAnalysisFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(222, 122)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.txtClearHeight)
        Me.Controls.Add(Me.btnTypeSetting)
        Me.Controls.Add(Me.btnColorSetting)
        Me.Controls.Add(Me.btnAnalysis)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RegionHeightAnalysisFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "净高分析"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents txtClearHeight As System.Windows.Forms.TextBox
    Friend WithEvents btnTypeSetting As System.Windows.Forms.Button
    Friend WithEvents btnColorSetting As System.Windows.Forms.Button
    Friend WithEvents btnAnalysis As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
