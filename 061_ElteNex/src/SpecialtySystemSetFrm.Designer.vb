<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpecialtySystemSetFrm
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SpecialtySystemSetFrm))
        Me.tcSystemLoop = New System.Windows.Forms.TabControl
        Me.tpElectr = New System.Windows.Forms.TabPage
        Me.tvElectr = New RaldaZa.AzCommon3D.SystemListControl
        Me.tpPlumbing = New System.Windows.Forms.TabPage
        Me.tvPlumbing = New RaldaZa.AzCommon3D.SystemListControl
        Me.tpHvac = New System.Windows.Forms.TabPage
        Me.tvHvac = New RaldaZa.AzCommon3D.SystemListControl
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkCurrentLoop = New System.Windows.Forms.CheckBox
        Me.chkQuarantineShowProje = New System.Windows.Forms.CheckBox
        Me.chkExcludeSysLoop = New System.Windows.Forms.CheckBox
        Me.chkAuto = New System.Windows.Forms.CheckBox
        Me.btnAnalyze = New System.Windows.Forms.Button
        Me.btnQuery = New System.Windows.Forms.Button
        Me.tcSystemLoop.SuspendLayout()
        Me.tpElectr.SuspendLayout()
        Me.tpPlumbing.SuspendLayout()
        Me.tpHvac.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcSystemLoop
        '
        Me.tcSystemLoop.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.tcSystemLoop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcSystemLoop.Controls.Add(Me.tpElectr)
        Me.tcSystemLoop.Controls.Add(Me.tpPlumbing)
        Me.tcSystemLoop.Controls.Add(Me.tpHvac)
        Me.tcSystemLoop.ImageList = Me.ImageList1
        Me.tcSystemLoop.Location = New System.Drawing.Point(8, 8)
        Me.tcSystemLoop.Multiline = True
        Me.tcSystemLoop.Name = "tcSystemLoop"
        Me.tcSystemLoop.SelectedIndex = 0
        Me.tcSystemLoop.Size = New System.Drawing.Size(254, 423)
        Me.tcSystemLoop.TabIndex = 0
        '
        'tpElectr
        '
        Me.tpElectr.Controls.Add(Me.tvElectr)
        Me.tpElectr.ImageKey = "电"
        Me.tpElectr.Location = New System.Drawing.Point(62, 4)
        Me.tpElectr.Name = "tpElectr"
        Me.tpElectr.Padding = New System.Windows.Forms.Padding(3)
        Me.tpElectr.Size = New System.Drawing.Size(188, 415)
        Me.tpElectr.TabIndex = 0
        Me.tpElectr.UseVisualStyleBackColor = True
        '
        'tvElectr
        '
        Me.tvElectr.ActiveSystem = Nothing
        Me.tvElectr.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvElectr.AutoCreateSystem = False
        Me.tvElectr.Location = New System.Drawing.Point(6, 7)
        Me.tvElectr.Name = "tvElectr"
        Me.tvElectr.ReadOnly = False
        Me.tvElectr.ShowAddSystemMenu = False
        Me.tvElectr.ShowDeleteSystem = False
        Me.tvElectr.ShowProjectSystem = False
        Me.tvElectr.Size = New System.Drawing.Size(176, 400)
        Me.tvElectr.SystemManager = Nothing
        Me.tvElectr.TabIndex = 0
        '
        'tpPlumbing
        '
        Me.tpPlumbing.Controls.Add(Me.tvPlumbing)
        Me.tpPlumbing.ImageKey = "水"
        Me.tpPlumbing.Location = New System.Drawing.Point(62, 4)
        Me.tpPlumbing.Name = "tpPlumbing"
        Me.tpPlumbing.Padding = New System.Windows.Forms.Padding(3)
        Me.tpPlumbing.Size = New System.Drawing.Size(188, 415)
        Me.tpPlumbing.TabIndex = 1
        Me.tpPlumbing.UseVisualStyleBackColor = True
        '
        'tvPlumbing
        '
        Me.tvPlumbing.ActiveSystem = Nothing
        Me.tvPlumbing.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvPlumbing.AutoCreateSystem = False
        Me.tvPlumbing.Location = New System.Drawing.Point(6, 7)
        Me.tvPlumbing.Name = "tvPlumbing"
        Me.tvPlumbing.ReadOnly = False
        Me.tvPlumbing.ShowAddSystemMenu = False
        Me.tvPlumbing.ShowDeleteSystem = False
        Me.tvPlumbing.ShowProjectSystem = False
        Me.tvPlumbing.Size = New System.Drawing.Size(176, 400)
        Me.tvPlumbing.SystemManager = Nothing
        Me.tvPlumbing.TabIndex = 0
        '
        'tpHvac
        '
        Me.tpHvac.Controls.Add(Me.tvHvac)
        Me.tpHvac.ImageKey = "暖"
        Me.tpHvac.Location = New System.Drawing.Point(62, 4)
        Me.tpHvac.Name = "tpHvac"
        Me.tpHvac.Size = New System.Drawing.Size(188, 415)
        Me.tpHvac.TabIndex = 2
        Me.tpHvac.UseVisualStyleBackColor = True
        '
        'tvHvac
        '
        Me.tvHvac.ActiveSystem = Nothing
        Me.tvHvac.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvHvac.AutoCreateSystem = False
        Me.tvHvac.Location = New System.Drawing.Point(6, 7)
        Me.tvHvac.Name = "tvHvac"
        Me.tvHvac.ReadOnly = False
        Me.tvHvac.ShowAddSystemMenu = False
        Me.tvHvac.ShowDeleteSystem = False
        Me.tvHvac.ShowProjectSystem = False
        Me.tvHvac.Size = New System.Drawing.Size(176, 400)
        Me.tvHvac.SystemManager = Nothing
        Me.tvHvac.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "电")
        Me.ImageList1.Images.SetKeyName(1, "Img106")
        Me.ImageList1.Images.SetKeyName(2, "水")
        Me.ImageList1.Images.SetKeyName(3, "Img107")
        Me.ImageList1.Images.SetKeyName(4, "暖")
        Me.ImageList1.Images.SetKeyName(5, "Img105")
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(77, 581)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "赋关联体系"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(168, 581)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "关闭"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chkCurrentLoop)
        Me.GroupBox1.Controls.Add(Me.chkQuarantineShowProje)
        Me.GroupBox1.Controls.Add(Me.chkExcludeSysLoop)
        Me.GroupBox1.Controls.Add(Me.chkAuto)
        Me.GroupBox1.Location = New System.Drawing.Point(70, 441)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(192, 105)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "图元选择模式"
        '
        'chkCurrentLoop
        '
        Me.chkCurrentLoop.AutoSize = True
        Me.chkCurrentLoop.Location = New System.Drawing.Point(7, 37)
        Me.chkCurrentLoop.Name = "chkCurrentLoop"
        Me.chkCurrentLoop.Size = New System.Drawing.Size(96, 16)
        Me.chkCurrentLoop.TabIndex = 20
        Me.chkCurrentLoop.Text = "当前系统隐藏"
        Me.chkCurrentLoop.UseVisualStyleBackColor = True
        '
        'chkQuarantineShowProje
        '
        Me.chkQuarantineShowProje.AutoSize = True
        Me.chkQuarantineShowProje.Location = New System.Drawing.Point(7, 81)
        Me.chkQuarantineShowProje.Name = "chkQuarantineShowProje"
        Me.chkQuarantineShowProje.Size = New System.Drawing.Size(120, 16)
        Me.chkQuarantineShowProje.TabIndex = 19
        Me.chkQuarantineShowProje.Text = "隔离方式当前专业"
        Me.chkQuarantineShowProje.UseVisualStyleBackColor = True
        '
        'chkExcludeSysLoop
        '
        Me.chkExcludeSysLoop.AutoSize = True
        Me.chkExcludeSysLoop.Location = New System.Drawing.Point(7, 59)
        Me.chkExcludeSysLoop.Name = "chkExcludeSysLoop"
        Me.chkExcludeSysLoop.Size = New System.Drawing.Size(132, 16)
        Me.chkExcludeSysLoop.TabIndex = 17
        Me.chkExcludeSysLoop.Text = "排除已赋关联图元"
        Me.chkExcludeSysLoop.UseVisualStyleBackColor = True
        '
        'chkAuto
        '
        Me.chkAuto.AutoSize = True
        Me.chkAuto.Location = New System.Drawing.Point(7, 18)
        Me.chkAuto.Name = "chkAuto"
        Me.chkAuto.Size = New System.Drawing.Size(72, 16)
        Me.chkAuto.TabIndex = 16
        Me.chkAuto.Text = "自动分析"
        Me.chkAuto.UseVisualStyleBackColor = True
        '
        'btnAnalyze
        '
        Me.btnAnalyze.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAnalyze.Location = New System.Drawing.Point(77, 552)
        Me.btnAnalyze.Name = "btnAnalyze"
        Me.btnAnalyze.Size = New System.Drawing.Size(75, 23)
        Me.btnAnalyze.TabIndex = 17
        Me.btnAnalyze.Text = "系统分析"
        Me.btnAnalyze.UseVisualStyleBackColor = True
        '
        'btnQuery
        '
        Me.btnQuery.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQuery.Location = New System.Drawing.Point(168, 552)
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.Size = New System.Drawing.Size(75, 23)
        Me.btnQuery.TabIndex = 18
        Me.btnQuery.Text = "智能查询"
        Me.btnQuery.UseVisualStyleBackColor = True
        '
        'SpecialtySystemSetFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(269, 616)
        Me.Controls.Add(Me.btnQuery)
        Me.Controls.Add(Me.btnAnalyze)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.tcSystemLoop)
        Me.MinimumSize = New System.Drawing.Size(285, 450)
        Me.Name = "SpecialtySystemSetFrm"
        Me.ShowIcon = False
        Me.Text = "系统加载"
        Me.tcSystemLoop.ResumeLayout(False)
        Me.tpElectr.ResumeLayout(False)
        Me.tpPlumbing.ResumeLayout(False)
        Me.tpHvac.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tcSystemLoop As System.Windows.Forms.TabControl
    Friend WithEvents tpElectr As System.Windows.Forms.TabPage
    Friend WithEvents tpPlumbing As System.Windows.Forms.TabPage
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tpHvac As System.Windows.Forms.TabPage
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents tvPlumbing As RaldaZa.AzCommon3D.SystemListControl
    Friend WithEvents tvHvac As RaldaZa.AzCommon3D.SystemListControl
    Friend WithEvents tvElectr As RaldaZa.AzCommon3D.SystemListControl
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkExcludeSysLoop As System.Windows.Forms.CheckBox
    Friend WithEvents chkAuto As System.Windows.Forms.CheckBox
    Friend WithEvents btnAnalyze As System.Windows.Forms.Button
    Friend WithEvents btnQuery As System.Windows.Forms.Button
    Friend WithEvents chkQuarantineShowProje As System.Windows.Forms.CheckBox
    Friend WithEvents chkCurrentLoop As System.Windows.Forms.CheckBox
End Class
