Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HvacSumParamForm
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
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCannel = New System.Windows.Forms.Button()
        Me.tapAirDuctValve = New System.Windows.Forms.TabPage()
        Me.AirDuctValveDeductEditor = New RaldaZa.AzCommon3D.AirDuctValveDeductEditor()
        Me.tapAirDuctHanger = New System.Windows.Forms.TabPage()
        Me.AirDuctHangerEditor = New RaldaZa.AzCommon3D.AzControl.AirDuctHangerEditor()
        Me.tacConvertparam = New System.Windows.Forms.TabControl()
        Me.tapConduitHanger = New System.Windows.Forms.TabPage()
        Me.ConduitHangerEditor = New RaldaZa.AzCommon3D.AzControl.ConduitHangerEditor()
        Me.tapConduitInsulate = New System.Windows.Forms.TabPage()
        Me.ConduitInsulationEditor = New RaldaZa.AzCommon3D.ConduitInsulationEditor()
        Me.tapConduitPaint = New System.Windows.Forms.TabPage()
        Me.ConduitPaintEditor = New RaldaZa.AzCommon3D.ConduitPaintEditor()
        Me.tapAirDuctHangerPaint = New System.Windows.Forms.TabPage()
        Me.AirDuctHangerPaintEditor = New RaldaZa.AzCommon3D.AirDuctHangerPaintEditor()
        Me.tacSumOption = New System.Windows.Forms.TabPage()
        Me.grpFormulaOption = New System.Windows.Forms.GroupBox()
        Me.chkSumCondition = New System.Windows.Forms.CheckBox()
        Me.chkAirDuctInsulate = New System.Windows.Forms.CheckBox()
        Me.chkAirDuctProectiveLayer = New System.Windows.Forms.CheckBox()
        Me.chkAirDuctPaint = New System.Windows.Forms.CheckBox()
        Me.chkAirDuctArea = New System.Windows.Forms.CheckBox()
        Me.chkAirDuctHangerPaint = New System.Windows.Forms.CheckBox()
        Me.chkAirDuctHanger = New System.Windows.Forms.CheckBox()
        Me.chkPhysicalFormula = New System.Windows.Forms.CheckBox()
        Me.chkHvacPipeHanger = New System.Windows.Forms.CheckBox()
        Me.chkHvacPipeInsulate = New System.Windows.Forms.CheckBox()
        Me.chkHvacPipePaint = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblTip = New System.Windows.Forms.Label()
        Me.tacSumCondition = New System.Windows.Forms.TabPage()
        Me.cheSumCondition = New RaldaZa.AzCommon3D.SumConditionEditor()
        Me.chkHvacPipeProtective = New System.Windows.Forms.CheckBox()
        Me.tapAirDuctValve.SuspendLayout()
        Me.tapAirDuctHanger.SuspendLayout()
        Me.tacConvertparam.SuspendLayout()
        Me.tapConduitHanger.SuspendLayout()
        Me.tapConduitInsulate.SuspendLayout()
        Me.tapConduitPaint.SuspendLayout()
        Me.tapAirDuctHangerPaint.SuspendLayout()
        Me.tacSumOption.SuspendLayout()
        Me.grpFormulaOption.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tacSumCondition.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(289, 333)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(62, 24)
        Me.btnAdd.TabIndex = 1
        Me.btnAdd.Text = "添加"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(366, 333)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(62, 24)
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "删除"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(443, 333)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(62, 24)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "确认"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCannel
        '
        Me.btnCannel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCannel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCannel.Location = New System.Drawing.Point(520, 333)
        Me.btnCannel.Name = "btnCannel"
        Me.btnCannel.Size = New System.Drawing.Size(62, 24)
        Me.btnCannel.TabIndex = 4
        Me.btnCannel.Text = "取消"
        Me.btnCannel.UseVisualStyleBackColor = True
        '
        'tapAirDuctValve
        '
        Me.tapAirDuctValve.Controls.Add(Me.AirDuctValveDeductEditor)
        Me.tapAirDuctValve.Location = New System.Drawing.Point(4, 22)
        Me.tapAirDuctValve.Name = "tapAirDuctValve"
        Me.tapAirDuctValve.Padding = New System.Windows.Forms.Padding(3)
        Me.tapAirDuctValve.Size = New System.Drawing.Size(579, 299)
        Me.tapAirDuctValve.TabIndex = 3
        Me.tapAirDuctValve.Text = "风管阀门"
        Me.tapAirDuctValve.UseVisualStyleBackColor = True
        '
        'AirDuctValveDeductEditor
        '
        Me.AirDuctValveDeductEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AirDuctValveDeductEditor.KindProject = Nothing
        Me.AirDuctValveDeductEditor.Location = New System.Drawing.Point(3, 3)
        Me.AirDuctValveDeductEditor.Name = "AirDuctValveDeductEditor"
        Me.AirDuctValveDeductEditor.Size = New System.Drawing.Size(573, 293)
        Me.AirDuctValveDeductEditor.TabIndex = 0
        '
        'tapAirDuctHanger
        '
        Me.tapAirDuctHanger.Controls.Add(Me.AirDuctHangerEditor)
        Me.tapAirDuctHanger.Location = New System.Drawing.Point(4, 22)
        Me.tapAirDuctHanger.Name = "tapAirDuctHanger"
        Me.tapAirDuctHanger.Padding = New System.Windows.Forms.Padding(3)
        Me.tapAirDuctHanger.Size = New System.Drawing.Size(579, 299)
        Me.tapAirDuctHanger.TabIndex = 0
        Me.tapAirDuctHanger.Text = "风管支吊架"
        Me.tapAirDuctHanger.UseVisualStyleBackColor = True
        '
        'AirDuctHangerEditor
        '
        Me.AirDuctHangerEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AirDuctHangerEditor.KindProject = Nothing
        Me.AirDuctHangerEditor.Location = New System.Drawing.Point(3, 3)
        Me.AirDuctHangerEditor.Name = "AirDuctHangerEditor"
        Me.AirDuctHangerEditor.Size = New System.Drawing.Size(573, 293)
        Me.AirDuctHangerEditor.TabIndex = 0
        '
        'tacConvertparam
        '
        Me.tacConvertparam.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tacConvertparam.Controls.Add(Me.tapConduitHanger)
        Me.tacConvertparam.Controls.Add(Me.tapConduitInsulate)
        Me.tacConvertparam.Controls.Add(Me.tapConduitPaint)
        Me.tacConvertparam.Controls.Add(Me.tapAirDuctHanger)
        Me.tacConvertparam.Controls.Add(Me.tapAirDuctHangerPaint)
        Me.tacConvertparam.Controls.Add(Me.tapAirDuctValve)
        Me.tacConvertparam.Controls.Add(Me.tacSumOption)
        Me.tacConvertparam.Controls.Add(Me.tacSumCondition)
        Me.tacConvertparam.Location = New System.Drawing.Point(2, 2)
        Me.tacConvertparam.Name = "tacConvertparam"
        Me.tacConvertparam.SelectedIndex = 0
        Me.tacConvertparam.Size = New System.Drawing.Size(587, 325)
        Me.tacConvertparam.TabIndex = 0
        '
        'tapConduitHanger
        '
        Me.tapConduitHanger.Controls.Add(Me.ConduitHangerEditor)
        Me.tapConduitHanger.Location = New System.Drawing.Point(4, 22)
        Me.tapConduitHanger.Name = "tapConduitHanger"
        Me.tapConduitHanger.Padding = New System.Windows.Forms.Padding(3)
        Me.tapConduitHanger.Size = New System.Drawing.Size(579, 299)
        Me.tapConduitHanger.TabIndex = 4
        Me.tapConduitHanger.Text = "管道支架"
        Me.tapConduitHanger.UseVisualStyleBackColor = True
        '
        'ConduitHangerEditor
        '
        Me.ConduitHangerEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConduitHangerEditor.KindProject = Nothing
        Me.ConduitHangerEditor.Location = New System.Drawing.Point(3, 3)
        Me.ConduitHangerEditor.Name = "ConduitHangerEditor"
        Me.ConduitHangerEditor.Size = New System.Drawing.Size(573, 293)
        Me.ConduitHangerEditor.TabIndex = 0
        '
        'tapConduitInsulate
        '
        Me.tapConduitInsulate.Controls.Add(Me.ConduitInsulationEditor)
        Me.tapConduitInsulate.Location = New System.Drawing.Point(4, 22)
        Me.tapConduitInsulate.Name = "tapConduitInsulate"
        Me.tapConduitInsulate.Padding = New System.Windows.Forms.Padding(3)
        Me.tapConduitInsulate.Size = New System.Drawing.Size(579, 299)
        Me.tapConduitInsulate.TabIndex = 5
        Me.tapConduitInsulate.Text = "管道保温"
        Me.tapConduitInsulate.UseVisualStyleBackColor = True
        '
        'ConduitInsulationEditor
        '
        Me.ConduitInsulationEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConduitInsulationEditor.KindProject = Nothing
        Me.ConduitInsulationEditor.Location = New System.Drawing.Point(3, 3)
        Me.ConduitInsulationEditor.Name = "ConduitInsulationEditor"
        Me.ConduitInsulationEditor.Size = New System.Drawing.Size(495, 235)
        Me.ConduitInsulationEditor.TabIndex = 0
        '
        'tapConduitPaint
        '
        Me.tapConduitPaint.Controls.Add(Me.ConduitPaintEditor)
        Me.tapConduitPaint.Location = New System.Drawing.Point(4, 22)
        Me.tapConduitPaint.Name = "tapConduitPaint"
        Me.tapConduitPaint.Padding = New System.Windows.Forms.Padding(3)
        Me.tapConduitPaint.Size = New System.Drawing.Size(579, 299)
        Me.tapConduitPaint.TabIndex = 6
        Me.tapConduitPaint.Text = "管道刷漆"
        Me.tapConduitPaint.UseVisualStyleBackColor = True
        '
        'ConduitPaintEditor
        '
        Me.ConduitPaintEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConduitPaintEditor.KindProject = Nothing
        Me.ConduitPaintEditor.Location = New System.Drawing.Point(3, 3)
        Me.ConduitPaintEditor.Name = "ConduitPaintEditor"
        Me.ConduitPaintEditor.Size = New System.Drawing.Size(495, 235)
        Me.ConduitPaintEditor.TabIndex = 0
        '
        'tapAirDuctHangerPaint
        '
        Me.tapAirDuctHangerPaint.Controls.Add(Me.AirDuctHangerPaintEditor)
        Me.tapAirDuctHangerPaint.Location = New System.Drawing.Point(4, 22)
        Me.tapAirDuctHangerPaint.Name = "tapAirDuctHangerPaint"
        Me.tapAirDuctHangerPaint.Size = New System.Drawing.Size(579, 299)
        Me.tapAirDuctHangerPaint.TabIndex = 7
        Me.tapAirDuctHangerPaint.Text = "风管支架刷漆"
        Me.tapAirDuctHangerPaint.UseVisualStyleBackColor = True
        '
        'AirDuctHangerPaintEditor
        '
        Me.AirDuctHangerPaintEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AirDuctHangerPaintEditor.KindProject = Nothing
        Me.AirDuctHangerPaintEditor.Location = New System.Drawing.Point(0, 0)
        Me.AirDuctHangerPaintEditor.Name = "AirDuctHangerPaintEditor"
        Me.AirDuctHangerPaintEditor.Size = New System.Drawing.Size(579, 299)
        Me.AirDuctHangerPaintEditor.TabIndex = 0
        '
        'tacSumOption
        '
        Me.tacSumOption.Controls.Add(Me.grpFormulaOption)
        Me.tacSumOption.Controls.Add(Me.GroupBox1)
        Me.tacSumOption.Location = New System.Drawing.Point(4, 22)
        Me.tacSumOption.Name = "tacSumOption"
        Me.tacSumOption.Size = New System.Drawing.Size(579, 299)
        Me.tacSumOption.TabIndex = 8
        Me.tacSumOption.Text = "汇总选项"
        Me.tacSumOption.UseVisualStyleBackColor = True
        '
        'grpFormulaOption
        '
        Me.grpFormulaOption.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFormulaOption.Controls.Add(Me.chkHvacPipeProtective)
        Me.grpFormulaOption.Controls.Add(Me.chkSumCondition)
        Me.grpFormulaOption.Controls.Add(Me.chkAirDuctInsulate)
        Me.grpFormulaOption.Controls.Add(Me.chkAirDuctProectiveLayer)
        Me.grpFormulaOption.Controls.Add(Me.chkAirDuctPaint)
        Me.grpFormulaOption.Controls.Add(Me.chkAirDuctArea)
        Me.grpFormulaOption.Controls.Add(Me.chkAirDuctHangerPaint)
        Me.grpFormulaOption.Controls.Add(Me.chkAirDuctHanger)
        Me.grpFormulaOption.Controls.Add(Me.chkPhysicalFormula)
        Me.grpFormulaOption.Controls.Add(Me.chkHvacPipeHanger)
        Me.grpFormulaOption.Controls.Add(Me.chkHvacPipeInsulate)
        Me.grpFormulaOption.Controls.Add(Me.chkHvacPipePaint)
        Me.grpFormulaOption.Location = New System.Drawing.Point(7, 5)
        Me.grpFormulaOption.Name = "grpFormulaOption"
        Me.grpFormulaOption.Size = New System.Drawing.Size(323, 267)
        Me.grpFormulaOption.TabIndex = 19
        Me.grpFormulaOption.TabStop = False
        Me.grpFormulaOption.Text = "计算式选项"
        '
        'chkSumCondition
        '
        Me.chkSumCondition.AutoSize = True
        Me.chkSumCondition.Checked = True
        Me.chkSumCondition.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSumCondition.Location = New System.Drawing.Point(144, 134)
        Me.chkSumCondition.Name = "chkSumCondition"
        Me.chkSumCondition.Size = New System.Drawing.Size(84, 16)
        Me.chkSumCondition.TabIndex = 21
        Me.chkSumCondition.Text = "按条件汇总"
        Me.chkSumCondition.UseVisualStyleBackColor = True
        '
        'chkAirDuctInsulate
        '
        Me.chkAirDuctInsulate.AutoSize = True
        Me.chkAirDuctInsulate.Checked = True
        Me.chkAirDuctInsulate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAirDuctInsulate.Location = New System.Drawing.Point(11, 134)
        Me.chkAirDuctInsulate.Name = "chkAirDuctInsulate"
        Me.chkAirDuctInsulate.Size = New System.Drawing.Size(72, 16)
        Me.chkAirDuctInsulate.TabIndex = 20
        Me.chkAirDuctInsulate.Text = "风管保温"
        Me.chkAirDuctInsulate.UseVisualStyleBackColor = True
        '
        'chkAirDuctProectiveLayer
        '
        Me.chkAirDuctProectiveLayer.AutoSize = True
        Me.chkAirDuctProectiveLayer.Checked = True
        Me.chkAirDuctProectiveLayer.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAirDuctProectiveLayer.Location = New System.Drawing.Point(11, 190)
        Me.chkAirDuctProectiveLayer.Name = "chkAirDuctProectiveLayer"
        Me.chkAirDuctProectiveLayer.Size = New System.Drawing.Size(84, 16)
        Me.chkAirDuctProectiveLayer.TabIndex = 18
        Me.chkAirDuctProectiveLayer.Text = "风管保护层"
        Me.chkAirDuctProectiveLayer.UseVisualStyleBackColor = True
        '
        'chkAirDuctPaint
        '
        Me.chkAirDuctPaint.AutoSize = True
        Me.chkAirDuctPaint.Checked = True
        Me.chkAirDuctPaint.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAirDuctPaint.Location = New System.Drawing.Point(11, 162)
        Me.chkAirDuctPaint.Name = "chkAirDuctPaint"
        Me.chkAirDuctPaint.Size = New System.Drawing.Size(72, 16)
        Me.chkAirDuctPaint.TabIndex = 19
        Me.chkAirDuctPaint.Text = "风管刷漆"
        Me.chkAirDuctPaint.UseVisualStyleBackColor = True
        '
        'chkAirDuctArea
        '
        Me.chkAirDuctArea.AutoSize = True
        Me.chkAirDuctArea.Checked = True
        Me.chkAirDuctArea.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAirDuctArea.Location = New System.Drawing.Point(11, 50)
        Me.chkAirDuctArea.Name = "chkAirDuctArea"
        Me.chkAirDuctArea.Size = New System.Drawing.Size(72, 16)
        Me.chkAirDuctArea.TabIndex = 15
        Me.chkAirDuctArea.Text = "风管面积"
        Me.chkAirDuctArea.UseVisualStyleBackColor = True
        '
        'chkAirDuctHangerPaint
        '
        Me.chkAirDuctHangerPaint.AutoSize = True
        Me.chkAirDuctHangerPaint.Checked = True
        Me.chkAirDuctHangerPaint.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAirDuctHangerPaint.Location = New System.Drawing.Point(11, 106)
        Me.chkAirDuctHangerPaint.Name = "chkAirDuctHangerPaint"
        Me.chkAirDuctHangerPaint.Size = New System.Drawing.Size(96, 16)
        Me.chkAirDuctHangerPaint.TabIndex = 16
        Me.chkAirDuctHangerPaint.Text = "风管支架刷漆"
        Me.chkAirDuctHangerPaint.UseVisualStyleBackColor = True
        '
        'chkAirDuctHanger
        '
        Me.chkAirDuctHanger.AutoSize = True
        Me.chkAirDuctHanger.Checked = True
        Me.chkAirDuctHanger.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAirDuctHanger.Location = New System.Drawing.Point(11, 78)
        Me.chkAirDuctHanger.Name = "chkAirDuctHanger"
        Me.chkAirDuctHanger.Size = New System.Drawing.Size(72, 16)
        Me.chkAirDuctHanger.TabIndex = 17
        Me.chkAirDuctHanger.Text = "风管支架"
        Me.chkAirDuctHanger.UseVisualStyleBackColor = True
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
        'chkHvacPipeHanger
        '
        Me.chkHvacPipeHanger.AutoSize = True
        Me.chkHvacPipeHanger.Checked = True
        Me.chkHvacPipeHanger.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHvacPipeHanger.Location = New System.Drawing.Point(144, 22)
        Me.chkHvacPipeHanger.Name = "chkHvacPipeHanger"
        Me.chkHvacPipeHanger.Size = New System.Drawing.Size(72, 16)
        Me.chkHvacPipeHanger.TabIndex = 5
        Me.chkHvacPipeHanger.Text = "管道支架"
        Me.chkHvacPipeHanger.UseVisualStyleBackColor = True
        '
        'chkHvacPipeInsulate
        '
        Me.chkHvacPipeInsulate.AutoSize = True
        Me.chkHvacPipeInsulate.Checked = True
        Me.chkHvacPipeInsulate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHvacPipeInsulate.Location = New System.Drawing.Point(144, 78)
        Me.chkHvacPipeInsulate.Name = "chkHvacPipeInsulate"
        Me.chkHvacPipeInsulate.Size = New System.Drawing.Size(72, 16)
        Me.chkHvacPipeInsulate.TabIndex = 6
        Me.chkHvacPipeInsulate.Text = "管道保温"
        Me.chkHvacPipeInsulate.UseVisualStyleBackColor = True
        '
        'chkHvacPipePaint
        '
        Me.chkHvacPipePaint.AutoSize = True
        Me.chkHvacPipePaint.Checked = True
        Me.chkHvacPipePaint.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHvacPipePaint.Location = New System.Drawing.Point(144, 50)
        Me.chkHvacPipePaint.Name = "chkHvacPipePaint"
        Me.chkHvacPipePaint.Size = New System.Drawing.Size(72, 16)
        Me.chkHvacPipePaint.TabIndex = 7
        Me.chkHvacPipePaint.Text = "管道刷漆"
        Me.chkHvacPipePaint.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lblTip)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(336, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(159, 267)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "说明"
        '
        'lblTip
        '
        Me.lblTip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTip.Location = New System.Drawing.Point(3, 17)
        Me.lblTip.Name = "lblTip"
        Me.lblTip.Size = New System.Drawing.Size(153, 247)
        Me.lblTip.TabIndex = 4
        Me.lblTip.Text = vbCrLf &
    "    复选框用于控制汇总量" & vbCrLf &
    vbCrLf &
    "报表是否显示相应的换算量" & vbCrLf &
    vbCrLf &
    "的详细计算式。"
        '
        'tacSumCondition
        '
        Me.tacSumCondition.Controls.Add(Me.cheSumCondition)
        Me.tacSumCondition.Location = New System.Drawing.Point(4, 22)
        Me.tacSumCondition.Name = "tacSumCondition"
        Me.tacSumCondition.Padding = New System.Windows.Forms.Padding(3)
        Me.tacSumCondition.Size = New System.Drawing.Size(579, 299)
        Me.tacSumCondition.TabIndex = 9
        Me.tacSumCondition.Text = "汇总条件"
        Me.tacSumCondition.UseVisualStyleBackColor = True
        '
        'cheSumCondition
        '
        Me.cheSumCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cheSumCondition.KindProject = Nothing
        Me.cheSumCondition.Location = New System.Drawing.Point(3, 3)
        Me.cheSumCondition.Name = "cheSumCondition"
        Me.cheSumCondition.Size = New System.Drawing.Size(573, 293)
        SumConditionManager1.IsSumByCondition = True
        Me.cheSumCondition.SumConditionManager = SumConditionManager1
        Me.cheSumCondition.TabIndex = 0
        '
        'chkHvacPipeProtective
        '
        Me.chkHvacPipeProtective.AutoSize = True
        Me.chkHvacPipeProtective.Checked = True
        Me.chkHvacPipeProtective.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHvacPipeProtective.Location = New System.Drawing.Point(144, 106)
        Me.chkHvacPipeProtective.Name = "chkHvacPipeProtective"
        Me.chkHvacPipeProtective.Size = New System.Drawing.Size(84, 16)
        Me.chkHvacPipeProtective.TabIndex = 22
        Me.chkHvacPipeProtective.Text = "管道保护层"
        Me.chkHvacPipeProtective.UseVisualStyleBackColor = True
        '
        'HvacSumParamForm
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCannel
        Me.ClientSize = New System.Drawing.Size(584, 362)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCannel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.tacConvertparam)
        Me.MaximizeBox = False
        Me.Name = "HvacSumParamForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "汇总设置"
        Me.tapAirDuctValve.ResumeLayout(False)
        Me.tapAirDuctHanger.ResumeLayout(False)
        Me.tacConvertparam.ResumeLayout(False)
        Me.tapConduitHanger.ResumeLayout(False)
        Me.tapConduitInsulate.ResumeLayout(False)
        Me.tapConduitPaint.ResumeLayout(False)
        Me.tapAirDuctHangerPaint.ResumeLayout(False)
        Me.tacSumOption.ResumeLayout(False)
        Me.grpFormulaOption.ResumeLayout(False)
        Me.grpFormulaOption.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.tacSumCondition.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCannel As System.Windows.Forms.Button
    Friend WithEvents tapAirDuctValve As System.Windows.Forms.TabPage
    Friend WithEvents AirDuctValveDeductEditor As AirDuctValveDeductEditor
    Friend WithEvents tapAirDuctHanger As System.Windows.Forms.TabPage
    Friend WithEvents AirDuctHangerEditor As AirDuctHangerEditor
    Friend WithEvents tacConvertparam As System.Windows.Forms.TabControl
    Friend WithEvents tapConduitHanger As System.Windows.Forms.TabPage
    Friend WithEvents ConduitHangerEditor As ConduitHangerEditor
    Friend WithEvents tapConduitInsulate As System.Windows.Forms.TabPage
    Friend WithEvents ConduitInsulationEditor As ConduitInsulationEditor
    Friend WithEvents tapConduitPaint As System.Windows.Forms.TabPage
    Friend WithEvents ConduitPaintEditor As ConduitPaintEditor
    Friend WithEvents tapAirDuctHangerPaint As System.Windows.Forms.TabPage
    Friend WithEvents AirDuctHangerPaintEditor As AirDuctHangerPaintEditor
    Friend WithEvents tacSumOption As System.Windows.Forms.TabPage
    Friend WithEvents grpFormulaOption As System.Windows.Forms.GroupBox
    Friend WithEvents chkAirDuctArea As System.Windows.Forms.CheckBox
    Friend WithEvents chkAirDuctHangerPaint As System.Windows.Forms.CheckBox
    Friend WithEvents chkAirDuctHanger As System.Windows.Forms.CheckBox
    Friend WithEvents chkPhysicalFormula As System.Windows.Forms.CheckBox
    Friend WithEvents chkHvacPipeHanger As System.Windows.Forms.CheckBox
    Friend WithEvents chkHvacPipeInsulate As System.Windows.Forms.CheckBox
    Friend WithEvents chkHvacPipePaint As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblTip As System.Windows.Forms.Label
    Friend WithEvents chkAirDuctProectiveLayer As System.Windows.Forms.CheckBox
    Friend WithEvents chkAirDuctPaint As System.Windows.Forms.CheckBox
    Friend WithEvents chkAirDuctInsulate As System.Windows.Forms.CheckBox
    Friend WithEvents tacSumCondition As System.Windows.Forms.TabPage
    Friend WithEvents cheSumCondition As SumConditionEditor
    Friend WithEvents chkSumCondition As CheckBox
    Friend WithEvents chkHvacPipeProtective As CheckBox
End Class
End Namespace
