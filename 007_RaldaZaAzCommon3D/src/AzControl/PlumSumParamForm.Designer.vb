Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlumSumParamForm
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
        Dim SumConditionManager1 As RaldaZa.AzBase3D.Document.SumConditionManager = New RaldaZa.AzBase3D.Document.SumConditionManager()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.tapSumCondition = New System.Windows.Forms.TabPage()
        Me.cheSumCondition = New RaldaZa.AzCommon3D.SumConditionEditor()
        Me.tapSumOption = New System.Windows.Forms.TabPage()
        Me.grpFormulaOption = New System.Windows.Forms.GroupBox()
        Me.chkSumCondition = New System.Windows.Forms.CheckBox()
        Me.chkPhysicalFormula = New System.Windows.Forms.CheckBox()
        Me.chkPlumPipeHanger = New System.Windows.Forms.CheckBox()
        Me.chkPlumPipeInsulate = New System.Windows.Forms.CheckBox()
        Me.chkPlumPipePaint = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblTip = New System.Windows.Forms.Label()
        Me.tapConduitInsulation = New System.Windows.Forms.TabPage()
        Me.cheConduitInsulation = New RaldaZa.AzCommon3D.ConduitInsulationEditor()
        Me.tapConduitPaint = New System.Windows.Forms.TabPage()
        Me.cheConduitPaint = New RaldaZa.AzCommon3D.ConduitPaintEditor()
        Me.tapConduitHanger = New System.Windows.Forms.TabPage()
        Me.cheConduitHanger = New RaldaZa.AzCommon3D.AzControl.ConduitHangerEditor()
        Me.tacConvertParam = New System.Windows.Forms.TabControl()
        Me.chkPlumPipeProtective = New System.Windows.Forms.CheckBox()
        Me.tapSumCondition.SuspendLayout()
        Me.tapSumOption.SuspendLayout()
        Me.grpFormulaOption.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tapConduitInsulation.SuspendLayout()
        Me.tapConduitPaint.SuspendLayout()
        Me.tapConduitHanger.SuspendLayout()
        Me.tacConvertParam.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(292, 336)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(62, 24)
        Me.btnAdd.TabIndex = 6
        Me.btnAdd.Text = "添加"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(368, 336)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(62, 24)
        Me.btnDelete.TabIndex = 7
        Me.btnDelete.Text = "删除"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(444, 336)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(62, 24)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(520, 336)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(62, 24)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'tapSumCondition
        '
        Me.tapSumCondition.Controls.Add(Me.cheSumCondition)
        Me.tapSumCondition.Location = New System.Drawing.Point(4, 22)
        Me.tapSumCondition.Name = "tapSumCondition"
        Me.tapSumCondition.Padding = New System.Windows.Forms.Padding(3)
        Me.tapSumCondition.Size = New System.Drawing.Size(584, 306)
        Me.tapSumCondition.TabIndex = 4
        Me.tapSumCondition.Text = "汇总条件"
        Me.tapSumCondition.UseVisualStyleBackColor = True
        '
        'cheSumCondition
        '
        Me.cheSumCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cheSumCondition.KindProject = Nothing
        Me.cheSumCondition.Location = New System.Drawing.Point(3, 3)
        Me.cheSumCondition.Name = "cheSumCondition"
        Me.cheSumCondition.Size = New System.Drawing.Size(578, 300)
        SumConditionManager1.IsSumByCondition = True
        Me.cheSumCondition.SumConditionManager = SumConditionManager1
        Me.cheSumCondition.TabIndex = 0
        '
        'tapSumOption
        '
        Me.tapSumOption.Controls.Add(Me.grpFormulaOption)
        Me.tapSumOption.Controls.Add(Me.GroupBox1)
        Me.tapSumOption.Location = New System.Drawing.Point(4, 22)
        Me.tapSumOption.Name = "tapSumOption"
        Me.tapSumOption.Size = New System.Drawing.Size(584, 306)
        Me.tapSumOption.TabIndex = 3
        Me.tapSumOption.Text = "汇总选项"
        Me.tapSumOption.UseVisualStyleBackColor = True
        '
        'grpFormulaOption
        '
        Me.grpFormulaOption.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFormulaOption.Controls.Add(Me.chkPlumPipeProtective)
        Me.grpFormulaOption.Controls.Add(Me.chkSumCondition)
        Me.grpFormulaOption.Controls.Add(Me.chkPhysicalFormula)
        Me.grpFormulaOption.Controls.Add(Me.chkPlumPipeHanger)
        Me.grpFormulaOption.Controls.Add(Me.chkPlumPipeInsulate)
        Me.grpFormulaOption.Controls.Add(Me.chkPlumPipePaint)
        Me.grpFormulaOption.Location = New System.Drawing.Point(9, 3)
        Me.grpFormulaOption.Name = "grpFormulaOption"
        Me.grpFormulaOption.Size = New System.Drawing.Size(387, 269)
        Me.grpFormulaOption.TabIndex = 17
        Me.grpFormulaOption.TabStop = False
        Me.grpFormulaOption.Text = "计算式选项"
        '
        'chkSumCondition
        '
        Me.chkSumCondition.AutoSize = True
        Me.chkSumCondition.Checked = True
        Me.chkSumCondition.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSumCondition.Location = New System.Drawing.Point(11, 176)
        Me.chkSumCondition.Name = "chkSumCondition"
        Me.chkSumCondition.Size = New System.Drawing.Size(84, 16)
        Me.chkSumCondition.TabIndex = 16
        Me.chkSumCondition.Text = "按条件汇总"
        Me.chkSumCondition.UseVisualStyleBackColor = True
        '
        'chkPhysicalFormula
        '
        Me.chkPhysicalFormula.AutoSize = True
        Me.chkPhysicalFormula.Checked = True
        Me.chkPhysicalFormula.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPhysicalFormula.Location = New System.Drawing.Point(11, 22)
        Me.chkPhysicalFormula.Name = "chkPhysicalFormula"
        Me.chkPhysicalFormula.Size = New System.Drawing.Size(84, 16)
        Me.chkPhysicalFormula.TabIndex = 14
        Me.chkPhysicalFormula.Text = "实物量汇总"
        Me.chkPhysicalFormula.UseVisualStyleBackColor = True
        '
        'chkPlumPipeHanger
        '
        Me.chkPlumPipeHanger.AutoSize = True
        Me.chkPlumPipeHanger.Checked = True
        Me.chkPlumPipeHanger.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPlumPipeHanger.Location = New System.Drawing.Point(11, 52)
        Me.chkPlumPipeHanger.Name = "chkPlumPipeHanger"
        Me.chkPlumPipeHanger.Size = New System.Drawing.Size(72, 16)
        Me.chkPlumPipeHanger.TabIndex = 5
        Me.chkPlumPipeHanger.Text = "管道支架"
        Me.chkPlumPipeHanger.UseVisualStyleBackColor = True
        '
        'chkPlumPipeInsulate
        '
        Me.chkPlumPipeInsulate.AutoSize = True
        Me.chkPlumPipeInsulate.Checked = True
        Me.chkPlumPipeInsulate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPlumPipeInsulate.Location = New System.Drawing.Point(11, 112)
        Me.chkPlumPipeInsulate.Name = "chkPlumPipeInsulate"
        Me.chkPlumPipeInsulate.Size = New System.Drawing.Size(72, 16)
        Me.chkPlumPipeInsulate.TabIndex = 6
        Me.chkPlumPipeInsulate.Text = "管道保温"
        Me.chkPlumPipeInsulate.UseVisualStyleBackColor = True
        '
        'chkPlumPipePaint
        '
        Me.chkPlumPipePaint.AutoSize = True
        Me.chkPlumPipePaint.Checked = True
        Me.chkPlumPipePaint.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPlumPipePaint.Location = New System.Drawing.Point(11, 82)
        Me.chkPlumPipePaint.Name = "chkPlumPipePaint"
        Me.chkPlumPipePaint.Size = New System.Drawing.Size(72, 16)
        Me.chkPlumPipePaint.TabIndex = 7
        Me.chkPlumPipePaint.Text = "管道刷漆"
        Me.chkPlumPipePaint.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lblTip)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(402, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(159, 269)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "说明"
        '
        'lblTip
        '
        Me.lblTip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTip.Location = New System.Drawing.Point(3, 17)
        Me.lblTip.Name = "lblTip"
        Me.lblTip.Size = New System.Drawing.Size(153, 249)
        Me.lblTip.TabIndex = 4
        Me.lblTip.Text = vbCrLf & "    复选框用于控制汇总量" & vbCrLf & vbCrLf & "报表是否显示相应的换算量" & vbCrLf & vbCrLf & "的详细计算式。"
        '
        'tapConduitInsulation
        '
        Me.tapConduitInsulation.Controls.Add(Me.cheConduitInsulation)
        Me.tapConduitInsulation.Location = New System.Drawing.Point(4, 22)
        Me.tapConduitInsulation.Name = "tapConduitInsulation"
        Me.tapConduitInsulation.Size = New System.Drawing.Size(584, 306)
        Me.tapConduitInsulation.TabIndex = 2
        Me.tapConduitInsulation.Text = "管道保温"
        Me.tapConduitInsulation.UseVisualStyleBackColor = True
        '
        'cheConduitInsulation
        '
        Me.cheConduitInsulation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cheConduitInsulation.KindProject = Nothing
        Me.cheConduitInsulation.Location = New System.Drawing.Point(0, 0)
        Me.cheConduitInsulation.Name = "cheConduitInsulation"
        Me.cheConduitInsulation.Size = New System.Drawing.Size(548, 282)
        Me.cheConduitInsulation.TabIndex = 0
        '
        'tapConduitPaint
        '
        Me.tapConduitPaint.AutoScroll = True
        Me.tapConduitPaint.Controls.Add(Me.cheConduitPaint)
        Me.tapConduitPaint.Location = New System.Drawing.Point(4, 22)
        Me.tapConduitPaint.Name = "tapConduitPaint"
        Me.tapConduitPaint.Size = New System.Drawing.Size(584, 306)
        Me.tapConduitPaint.TabIndex = 1
        Me.tapConduitPaint.Text = "管道刷漆"
        Me.tapConduitPaint.UseVisualStyleBackColor = True
        '
        'cheConduitPaint
        '
        Me.cheConduitPaint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cheConduitPaint.KindProject = Nothing
        Me.cheConduitPaint.Location = New System.Drawing.Point(0, 0)
        Me.cheConduitPaint.Name = "cheConduitPaint"
        Me.cheConduitPaint.Size = New System.Drawing.Size(548, 282)
        Me.cheConduitPaint.TabIndex = 0
        '
        'tapConduitHanger
        '
        Me.tapConduitHanger.Controls.Add(Me.cheConduitHanger)
        Me.tapConduitHanger.Location = New System.Drawing.Point(4, 22)
        Me.tapConduitHanger.Name = "tapConduitHanger"
        Me.tapConduitHanger.Size = New System.Drawing.Size(584, 306)
        Me.tapConduitHanger.TabIndex = 0
        Me.tapConduitHanger.Text = "管道支架"
        Me.tapConduitHanger.UseVisualStyleBackColor = True
        '
        'cheConduitHanger
        '
        Me.cheConduitHanger.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cheConduitHanger.KindProject = Nothing
        Me.cheConduitHanger.Location = New System.Drawing.Point(0, 0)
        Me.cheConduitHanger.Margin = New System.Windows.Forms.Padding(0)
        Me.cheConduitHanger.Name = "cheConduitHanger"
        Me.cheConduitHanger.Size = New System.Drawing.Size(584, 306)
        Me.cheConduitHanger.TabIndex = 0
        '
        'tacConvertParam
        '
        Me.tacConvertParam.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tacConvertParam.Controls.Add(Me.tapConduitHanger)
        Me.tacConvertParam.Controls.Add(Me.tapConduitPaint)
        Me.tacConvertParam.Controls.Add(Me.tapConduitInsulation)
        Me.tacConvertParam.Controls.Add(Me.tapSumOption)
        Me.tacConvertParam.Controls.Add(Me.tapSumCondition)
        Me.tacConvertParam.Location = New System.Drawing.Point(0, 0)
        Me.tacConvertParam.Name = "tacConvertParam"
        Me.tacConvertParam.SelectedIndex = 0
        Me.tacConvertParam.Size = New System.Drawing.Size(592, 332)
        Me.tacConvertParam.TabIndex = 0
        '
        'chkPlumPipeProtective
        '
        Me.chkPlumPipeProtective.AutoSize = True
        Me.chkPlumPipeProtective.Checked = True
        Me.chkPlumPipeProtective.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPlumPipeProtective.Location = New System.Drawing.Point(11, 144)
        Me.chkPlumPipeProtective.Name = "chkPlumPipeProtective"
        Me.chkPlumPipeProtective.Size = New System.Drawing.Size(84, 16)
        Me.chkPlumPipeProtective.TabIndex = 23
        Me.chkPlumPipeProtective.Text = "管道保护层"
        Me.chkPlumPipeProtective.UseVisualStyleBackColor = True
        '
        'PlumSumParamForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(584, 362)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.tacConvertParam)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PlumSumParamForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "汇总设置"
        Me.tapSumCondition.ResumeLayout(False)
        Me.tapSumOption.ResumeLayout(False)
        Me.grpFormulaOption.ResumeLayout(False)
        Me.grpFormulaOption.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.tapConduitInsulation.ResumeLayout(False)
        Me.tapConduitPaint.ResumeLayout(False)
        Me.tapConduitHanger.ResumeLayout(False)
        Me.tacConvertParam.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnAdd As Button
    Friend WithEvents btnDelete As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents tapSumCondition As TabPage
    Friend WithEvents cheSumCondition As SumConditionEditor
    Friend WithEvents tapSumOption As TabPage
    Friend WithEvents grpFormulaOption As GroupBox
    Friend WithEvents chkSumCondition As CheckBox
    Friend WithEvents chkPhysicalFormula As CheckBox
    Friend WithEvents chkPlumPipeHanger As CheckBox
    Friend WithEvents chkPlumPipeInsulate As CheckBox
    Friend WithEvents chkPlumPipePaint As CheckBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents lblTip As Label
    Friend WithEvents tapConduitInsulation As TabPage
    Friend WithEvents cheConduitInsulation As ConduitInsulationEditor
    Friend WithEvents tapConduitPaint As TabPage
    Friend WithEvents cheConduitPaint As ConduitPaintEditor
    Friend WithEvents tapConduitHanger As TabPage
    Friend WithEvents cheConduitHanger As ConduitHangerEditor
    Friend WithEvents tacConvertParam As TabControl
    Friend WithEvents chkPlumPipeProtective As CheckBox
End Class
End Namespace
