<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BarSettingOptionForm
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButton_BeamSupportSet = New System.Windows.Forms.RadioButton()
        Me.RadioButton_CalcPrecision = New System.Windows.Forms.RadioButton()
        Me.RadioButton_BarType = New System.Windows.Forms.RadioButton()
        Me.RadioButton_SteelProportion = New System.Windows.Forms.RadioButton()
        Me.RadioButton_CutLengths = New System.Windows.Forms.RadioButton()
        Me.RadioButton_BHCSet = New System.Windows.Forms.RadioButton()
        Me.RadioButton_BendSet = New System.Windows.Forms.RadioButton()
        Me.RadioButton_HookSet = New System.Windows.Forms.RadioButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.BtnImport = New System.Windows.Forms.Button()
        Me.BtnExport = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(5, 5)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TabControl1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtnImport)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtnExport)
        Me.SplitContainer1.Size = New System.Drawing.Size(1399, 803)
        Me.SplitContainer1.SplitterDistance = 756
        Me.SplitContainer1.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1399, 756)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SplitContainer2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1391, 730)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "钢筋基本设置"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox2)
        Me.SplitContainer2.Size = New System.Drawing.Size(1385, 724)
        Me.SplitContainer2.SplitterDistance = 152
        Me.SplitContainer2.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.RadioButton_BeamSupportSet)
        Me.GroupBox2.Controls.Add(Me.RadioButton_CalcPrecision)
        Me.GroupBox2.Controls.Add(Me.RadioButton_BarType)
        Me.GroupBox2.Controls.Add(Me.RadioButton_SteelProportion)
        Me.GroupBox2.Controls.Add(Me.RadioButton_CutLengths)
        Me.GroupBox2.Controls.Add(Me.RadioButton_BHCSet)
        Me.GroupBox2.Controls.Add(Me.RadioButton_BendSet)
        Me.GroupBox2.Controls.Add(Me.RadioButton_HookSet)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(152, 724)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'RadioButton_BeamSupportSet
        '
        Me.RadioButton_BeamSupportSet.AutoSize = True
        Me.RadioButton_BeamSupportSet.Location = New System.Drawing.Point(21, 314)
        Me.RadioButton_BeamSupportSet.Name = "RadioButton_BeamSupportSet"
        Me.RadioButton_BeamSupportSet.Size = New System.Drawing.Size(83, 16)
        Me.RadioButton_BeamSupportSet.TabIndex = 0
        Me.RadioButton_BeamSupportSet.Text = "梁支座设置"
        Me.RadioButton_BeamSupportSet.UseVisualStyleBackColor = True
        '
        'RadioButton_CalcPrecision
        '
        Me.RadioButton_CalcPrecision.AutoSize = True
        Me.RadioButton_CalcPrecision.Location = New System.Drawing.Point(21, 272)
        Me.RadioButton_CalcPrecision.Name = "RadioButton_CalcPrecision"
        Me.RadioButton_CalcPrecision.Size = New System.Drawing.Size(95, 16)
        Me.RadioButton_CalcPrecision.TabIndex = 0
        Me.RadioButton_CalcPrecision.Text = "计算精度设置"
        Me.RadioButton_CalcPrecision.UseVisualStyleBackColor = True
        '
        'RadioButton_BarType
        '
        Me.RadioButton_BarType.AutoSize = True
        Me.RadioButton_BarType.Location = New System.Drawing.Point(21, 62)
        Me.RadioButton_BarType.Name = "RadioButton_BarType"
        Me.RadioButton_BarType.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton_BarType.TabIndex = 0
        Me.RadioButton_BarType.Text = "钢筋种类"
        Me.RadioButton_BarType.UseVisualStyleBackColor = True
        '
        'RadioButton_SteelProportion
        '
        Me.RadioButton_SteelProportion.AutoSize = True
        Me.RadioButton_SteelProportion.Checked = True
        Me.RadioButton_SteelProportion.Location = New System.Drawing.Point(21, 20)
        Me.RadioButton_SteelProportion.Name = "RadioButton_SteelProportion"
        Me.RadioButton_SteelProportion.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton_SteelProportion.TabIndex = 0
        Me.RadioButton_SteelProportion.TabStop = True
        Me.RadioButton_SteelProportion.Text = "钢筋比重"
        Me.RadioButton_SteelProportion.UseVisualStyleBackColor = True
        '
        'RadioButton_CutLengths
        '
        Me.RadioButton_CutLengths.AutoSize = True
        Me.RadioButton_CutLengths.Location = New System.Drawing.Point(21, 146)
        Me.RadioButton_CutLengths.Name = "RadioButton_CutLengths"
        Me.RadioButton_CutLengths.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton_CutLengths.TabIndex = 0
        Me.RadioButton_CutLengths.Text = "定尺长度"
        Me.RadioButton_CutLengths.UseVisualStyleBackColor = True
        '
        'RadioButton_BHCSet
        '
        Me.RadioButton_BHCSet.AutoSize = True
        Me.RadioButton_BHCSet.Location = New System.Drawing.Point(21, 104)
        Me.RadioButton_BHCSet.Name = "RadioButton_BHCSet"
        Me.RadioButton_BHCSet.Size = New System.Drawing.Size(83, 16)
        Me.RadioButton_BHCSet.TabIndex = 0
        Me.RadioButton_BHCSet.Text = "保护层厚度"
        Me.RadioButton_BHCSet.UseVisualStyleBackColor = True
        '
        'RadioButton_BendSet
        '
        Me.RadioButton_BendSet.AutoSize = True
        Me.RadioButton_BendSet.Location = New System.Drawing.Point(21, 230)
        Me.RadioButton_BendSet.Name = "RadioButton_BendSet"
        Me.RadioButton_BendSet.Size = New System.Drawing.Size(83, 16)
        Me.RadioButton_BendSet.TabIndex = 0
        Me.RadioButton_BendSet.Text = "弯曲调整值"
        Me.RadioButton_BendSet.UseVisualStyleBackColor = True
        '
        'RadioButton_HookSet
        '
        Me.RadioButton_HookSet.AutoSize = True
        Me.RadioButton_HookSet.Location = New System.Drawing.Point(21, 188)
        Me.RadioButton_HookSet.Name = "RadioButton_HookSet"
        Me.RadioButton_HookSet.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton_HookSet.TabIndex = 0
        Me.RadioButton_HookSet.Text = "弯钩长度"
        Me.RadioButton_HookSet.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1391, 730)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "钢筋锚固设置"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1391, 730)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "钢筋搭接设置"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(1391, 730)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "钢筋计算设置"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(1391, 730)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "钢筋节点设置"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'BtnImport
        '
        Me.BtnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnImport.Location = New System.Drawing.Point(1315, 10)
        Me.BtnImport.Name = "BtnImport"
        Me.BtnImport.Size = New System.Drawing.Size(71, 23)
        Me.BtnImport.TabIndex = 0
        Me.BtnImport.Text = "导入设置"
        Me.BtnImport.UseVisualStyleBackColor = True
        '
        'BtnExport
        '
        Me.BtnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnExport.Location = New System.Drawing.Point(1238, 10)
        Me.BtnExport.Name = "BtnExport"
        Me.BtnExport.Size = New System.Drawing.Size(71, 23)
        Me.BtnExport.TabIndex = 0
        Me.BtnExport.Text = "导出设置"
        Me.BtnExport.UseVisualStyleBackColor = True
        '
        'BarSettingOptionForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1409, 813)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.Name = "BarSettingOptionForm"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "钢筋设置"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As Windows.Forms.SplitContainer
    Friend WithEvents TabControl1 As Windows.Forms.TabControl
    Friend WithEvents TabPage1 As Windows.Forms.TabPage
    Friend WithEvents SplitContainer2 As Windows.Forms.SplitContainer
    Friend WithEvents RadioButton_CalcPrecision As Windows.Forms.RadioButton
    Friend WithEvents RadioButton_HookSet As Windows.Forms.RadioButton
    Friend WithEvents RadioButton_CutLengths As Windows.Forms.RadioButton
    Friend WithEvents RadioButton_BHCSet As Windows.Forms.RadioButton
    Friend WithEvents RadioButton_BarType As Windows.Forms.RadioButton
    Friend WithEvents RadioButton_SteelProportion As Windows.Forms.RadioButton
    Friend WithEvents TabPage2 As Windows.Forms.TabPage
    Friend WithEvents TabPage3 As Windows.Forms.TabPage
    Friend WithEvents TabPage4 As Windows.Forms.TabPage
    Friend WithEvents TabPage5 As Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As Windows.Forms.GroupBox
    Friend WithEvents RadioButton_BendSet As Windows.Forms.RadioButton
    Friend WithEvents BtnExport As Windows.Forms.Button
    Friend WithEvents BtnImport As Windows.Forms.Button
    Friend WithEvents RadioButton_BeamSupportSet As Windows.Forms.RadioButton
End Class
