Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ElectricSumParamForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim SumConditionManager1 As RaldaZa.AzBase3D.Document.SumConditionManager = New RaldaZa.AzBase3D.Document.SumConditionManager()
        Me.gcPipeHanger = New DevExpress.XtraGrid.GridControl()
        Me.gvwPipeHanger = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.tacParam = New System.Windows.Forms.TabControl()
        Me.tapCableTrayHanger = New System.Windows.Forms.TabPage()
        Me.gcCableTrayHanger = New DevExpress.XtraGrid.GridControl()
        Me.gvwCableTrayHanger = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.tapPipeHanger = New System.Windows.Forms.TabPage()
        Me.tapSumOption = New System.Windows.Forms.TabPage()
        Me.grpFormulaOption = New System.Windows.Forms.GroupBox()
        Me.chkSumCondition = New System.Windows.Forms.CheckBox()
        Me.chkPhysicalFormula = New System.Windows.Forms.CheckBox()
        Me.chkCableTrayHanger = New System.Windows.Forms.CheckBox()
        Me.chkPipeHanger = New System.Windows.Forms.CheckBox()
        Me.chkPipePaint = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblTip = New System.Windows.Forms.Label()
        Me.tapSumCondition = New System.Windows.Forms.TabPage()
        Me.cheSumCondition = New RaldaZa.AzCommon3D.SumConditionEditor()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        CType(Me.gcPipeHanger, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwPipeHanger, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tacParam.SuspendLayout()
        Me.tapCableTrayHanger.SuspendLayout()
        CType(Me.gcCableTrayHanger, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwCableTrayHanger, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tapPipeHanger.SuspendLayout()
        Me.tapSumOption.SuspendLayout()
        Me.grpFormulaOption.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tapSumCondition.SuspendLayout()
        Me.SuspendLayout()
        '
        'gcPipeHanger
        '
        Me.gcPipeHanger.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcPipeHanger.Location = New System.Drawing.Point(3, 3)
        Me.gcPipeHanger.MainView = Me.gvwPipeHanger
        Me.gcPipeHanger.Name = "gcPipeHanger"
        Me.gcPipeHanger.Size = New System.Drawing.Size(573, 300)
        Me.gcPipeHanger.TabIndex = 3
        Me.gcPipeHanger.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwPipeHanger})
        '
        'gvwPipeHanger
        '
        Me.gvwPipeHanger.Appearance.Row.Options.UseTextOptions = True
        Me.gvwPipeHanger.Appearance.Row.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.gvwPipeHanger.GridControl = Me.gcPipeHanger
        Me.gvwPipeHanger.Name = "gvwPipeHanger"
        Me.gvwPipeHanger.OptionsCustomization.AllowColumnMoving = False
        Me.gvwPipeHanger.OptionsCustomization.AllowFilter = False
        Me.gvwPipeHanger.OptionsCustomization.AllowGroup = False
        Me.gvwPipeHanger.OptionsCustomization.AllowQuickHideColumns = False
        Me.gvwPipeHanger.OptionsView.ShowGroupPanel = False
        '
        'tacParam
        '
        Me.tacParam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tacParam.Controls.Add(Me.tapCableTrayHanger)
        Me.tacParam.Controls.Add(Me.tapPipeHanger)
        Me.tacParam.Controls.Add(Me.tapSumOption)
        Me.tacParam.Controls.Add(Me.tapSumCondition)
        Me.tacParam.Location = New System.Drawing.Point(0, 0)
        Me.tacParam.Name = "tacParam"
        Me.tacParam.SelectedIndex = 0
        Me.tacParam.Size = New System.Drawing.Size(587, 332)
        Me.tacParam.TabIndex = 0
        '
        'tapCableTrayHanger
        '
        Me.tapCableTrayHanger.Controls.Add(Me.gcCableTrayHanger)
        Me.tapCableTrayHanger.Location = New System.Drawing.Point(4, 22)
        Me.tapCableTrayHanger.Name = "tapCableTrayHanger"
        Me.tapCableTrayHanger.Padding = New System.Windows.Forms.Padding(3)
        Me.tapCableTrayHanger.Size = New System.Drawing.Size(579, 306)
        Me.tapCableTrayHanger.TabIndex = 0
        Me.tapCableTrayHanger.Text = "桥架支架"
        Me.tapCableTrayHanger.UseVisualStyleBackColor = True
        '
        'gcCableTrayHanger
        '
        Me.gcCableTrayHanger.Cursor = System.Windows.Forms.Cursors.Default
        Me.gcCableTrayHanger.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcCableTrayHanger.Location = New System.Drawing.Point(3, 3)
        Me.gcCableTrayHanger.MainView = Me.gvwCableTrayHanger
        Me.gcCableTrayHanger.Name = "gcCableTrayHanger"
        Me.gcCableTrayHanger.Size = New System.Drawing.Size(573, 300)
        Me.gcCableTrayHanger.TabIndex = 2
        Me.gcCableTrayHanger.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwCableTrayHanger})
        '
        'gvwCableTrayHanger
        '
        Me.gvwCableTrayHanger.Appearance.Row.Options.UseTextOptions = True
        Me.gvwCableTrayHanger.Appearance.Row.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.gvwCableTrayHanger.GridControl = Me.gcCableTrayHanger
        Me.gvwCableTrayHanger.Name = "gvwCableTrayHanger"
        Me.gvwCableTrayHanger.OptionsCustomization.AllowColumnMoving = False
        Me.gvwCableTrayHanger.OptionsCustomization.AllowFilter = False
        Me.gvwCableTrayHanger.OptionsCustomization.AllowGroup = False
        Me.gvwCableTrayHanger.OptionsView.ShowGroupPanel = False
        '
        'tapPipeHanger
        '
        Me.tapPipeHanger.Controls.Add(Me.gcPipeHanger)
        Me.tapPipeHanger.Location = New System.Drawing.Point(4, 22)
        Me.tapPipeHanger.Name = "tapPipeHanger"
        Me.tapPipeHanger.Padding = New System.Windows.Forms.Padding(3)
        Me.tapPipeHanger.Size = New System.Drawing.Size(579, 306)
        Me.tapPipeHanger.TabIndex = 1
        Me.tapPipeHanger.Text = "配管支架"
        Me.tapPipeHanger.UseVisualStyleBackColor = True
        '
        'tapSumOption
        '
        Me.tapSumOption.Controls.Add(Me.grpFormulaOption)
        Me.tapSumOption.Controls.Add(Me.GroupBox1)
        Me.tapSumOption.Location = New System.Drawing.Point(4, 22)
        Me.tapSumOption.Name = "tapSumOption"
        Me.tapSumOption.Size = New System.Drawing.Size(579, 306)
        Me.tapSumOption.TabIndex = 2
        Me.tapSumOption.Text = "汇总选项"
        Me.tapSumOption.UseVisualStyleBackColor = True
        '
        'grpFormulaOption
        '
        Me.grpFormulaOption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grpFormulaOption.Controls.Add(Me.chkSumCondition)
        Me.grpFormulaOption.Controls.Add(Me.chkPhysicalFormula)
        Me.grpFormulaOption.Controls.Add(Me.chkCableTrayHanger)
        Me.grpFormulaOption.Controls.Add(Me.chkPipeHanger)
        Me.grpFormulaOption.Controls.Add(Me.chkPipePaint)
        Me.grpFormulaOption.Location = New System.Drawing.Point(8, 5)
        Me.grpFormulaOption.Name = "grpFormulaOption"
        Me.grpFormulaOption.Size = New System.Drawing.Size(335, 258)
        Me.grpFormulaOption.TabIndex = 15
        Me.grpFormulaOption.TabStop = False
        Me.grpFormulaOption.Text = "计算式选项"
        '
        'chkSumCondition
        '
        Me.chkSumCondition.AutoSize = True
        Me.chkSumCondition.Checked = True
        Me.chkSumCondition.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSumCondition.Location = New System.Drawing.Point(10, 143)
        Me.chkSumCondition.Name = "chkSumCondition"
        Me.chkSumCondition.Size = New System.Drawing.Size(84, 16)
        Me.chkSumCondition.TabIndex = 15
        Me.chkSumCondition.Text = "按条件汇总"
        Me.chkSumCondition.UseVisualStyleBackColor = True
        '
        'chkPhysicalFormula
        '
        Me.chkPhysicalFormula.AutoSize = True
        Me.chkPhysicalFormula.Checked = True
        Me.chkPhysicalFormula.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPhysicalFormula.Location = New System.Drawing.Point(10, 23)
        Me.chkPhysicalFormula.Name = "chkPhysicalFormula"
        Me.chkPhysicalFormula.Size = New System.Drawing.Size(84, 16)
        Me.chkPhysicalFormula.TabIndex = 14
        Me.chkPhysicalFormula.Text = "实物量汇总"
        Me.chkPhysicalFormula.UseVisualStyleBackColor = True
        '
        'chkCableTrayHanger
        '
        Me.chkCableTrayHanger.AutoSize = True
        Me.chkCableTrayHanger.Checked = True
        Me.chkCableTrayHanger.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCableTrayHanger.Location = New System.Drawing.Point(10, 53)
        Me.chkCableTrayHanger.Name = "chkCableTrayHanger"
        Me.chkCableTrayHanger.Size = New System.Drawing.Size(72, 16)
        Me.chkCableTrayHanger.TabIndex = 5
        Me.chkCableTrayHanger.Text = "桥架支架"
        Me.chkCableTrayHanger.UseVisualStyleBackColor = True
        '
        'chkPipeHanger
        '
        Me.chkPipeHanger.AutoSize = True
        Me.chkPipeHanger.Checked = True
        Me.chkPipeHanger.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPipeHanger.Location = New System.Drawing.Point(10, 113)
        Me.chkPipeHanger.Name = "chkPipeHanger"
        Me.chkPipeHanger.Size = New System.Drawing.Size(72, 16)
        Me.chkPipeHanger.TabIndex = 6
        Me.chkPipeHanger.Text = "配管支架"
        Me.chkPipeHanger.UseVisualStyleBackColor = True
        '
        'chkPipePaint
        '
        Me.chkPipePaint.AutoSize = True
        Me.chkPipePaint.Checked = True
        Me.chkPipePaint.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPipePaint.Location = New System.Drawing.Point(10, 83)
        Me.chkPipePaint.Name = "chkPipePaint"
        Me.chkPipePaint.Size = New System.Drawing.Size(72, 16)
        Me.chkPipePaint.TabIndex = 7
        Me.chkPipePaint.Text = "配管刷漆"
        Me.chkPipePaint.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lblTip)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(349, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(159, 258)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "说明"
        '
        'lblTip
        '
        Me.lblTip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTip.Location = New System.Drawing.Point(3, 17)
        Me.lblTip.Name = "lblTip"
        Me.lblTip.Size = New System.Drawing.Size(153, 238)
        Me.lblTip.TabIndex = 4
        Me.lblTip.Text = vbCrLf & "    复选框用于控制汇总量" & vbCrLf & vbCrLf & "报表是否显示相应的换算量" & vbCrLf & vbCrLf & "的详细计算式。"
        '
        'tapSumCondition
        '
        Me.tapSumCondition.Controls.Add(Me.cheSumCondition)
        Me.tapSumCondition.Location = New System.Drawing.Point(4, 22)
        Me.tapSumCondition.Name = "tapSumCondition"
        Me.tapSumCondition.Padding = New System.Windows.Forms.Padding(3)
        Me.tapSumCondition.Size = New System.Drawing.Size(579, 306)
        Me.tapSumCondition.TabIndex = 3
        Me.tapSumCondition.Text = "汇总条件"
        Me.tapSumCondition.UseVisualStyleBackColor = True
        '
        'cheSumCondition
        '
        Me.cheSumCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cheSumCondition.KindProject = Nothing
        Me.cheSumCondition.Location = New System.Drawing.Point(3, 3)
        Me.cheSumCondition.Name = "cheSumCondition"
        Me.cheSumCondition.Size = New System.Drawing.Size(573, 300)
        SumConditionManager1.IsSumByCondition = True
        Me.cheSumCondition.SumConditionManager = SumConditionManager1
        Me.cheSumCondition.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(414, 334)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(503, 334)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(7, 334)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "添加"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(96, 334)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "删除"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'ElectricSumParamForm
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
        Me.Controls.Add(Me.tacParam)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ElectricSumParamForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "汇总设置"
        CType(Me.gcPipeHanger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwPipeHanger, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tacParam.ResumeLayout(False)
        Me.tapCableTrayHanger.ResumeLayout(False)
        CType(Me.gcCableTrayHanger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwCableTrayHanger, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tapPipeHanger.ResumeLayout(False)
        Me.tapSumOption.ResumeLayout(False)
        Me.grpFormulaOption.ResumeLayout(False)
        Me.grpFormulaOption.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.tapSumCondition.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tacParam As TabControl
    Friend WithEvents tapCableTrayHanger As TabPage
    Friend WithEvents tapPipeHanger As TabPage
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents gcCableTrayHanger As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwCableTrayHanger As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcPipeHanger As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwPipeHanger As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnAdd As Button
    Friend WithEvents btnDelete As Button
    Friend WithEvents tapSumOption As TabPage
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents lblTip As Label
    Friend WithEvents chkPipePaint As CheckBox
    Friend WithEvents chkPipeHanger As CheckBox
    Friend WithEvents chkCableTrayHanger As CheckBox
    Friend WithEvents chkPhysicalFormula As CheckBox
    Friend WithEvents grpFormulaOption As GroupBox
    Friend WithEvents tapSumCondition As TabPage
    Friend WithEvents cheSumCondition As SumConditionEditor
    Friend WithEvents chkSumCondition As CheckBox
End Class
End Namespace
