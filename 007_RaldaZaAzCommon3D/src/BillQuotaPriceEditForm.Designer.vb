<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BillQuotaPriceEditForm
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
        Me.lblPriceDate = New System.Windows.Forms.Label()
        Me.lblMachineryPrice = New System.Windows.Forms.Label()
        Me.cboMachineryPrice = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.gpbMaterialPrice = New System.Windows.Forms.GroupBox()
        Me.rdoBtnDiceChangedPrice = New System.Windows.Forms.RadioButton()
        Me.rdoBtnSaveChangedPrice = New System.Windows.Forms.RadioButton()
        Me.lblSaveChangedPrice = New System.Windows.Forms.Label()
        Me.gpbExplanation = New System.Windows.Forms.GroupBox()
        Me.txtExplection = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.pceMaterialPrice = New DevExpress.XtraEditors.PopupContainerEdit()
        Me.pccMaterialPrice = New DevExpress.XtraEditors.PopupContainerControl()
        Me.lbcMaterialPrice = New DevExpress.XtraEditors.ListBoxControl()
        Me.cboArea = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboCity = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboMonth = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.dudYear = New System.Windows.Forms.DomainUpDown()
        CType(Me.cboMachineryPrice.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpbMaterialPrice.SuspendLayout()
        Me.gpbExplanation.SuspendLayout()
        CType(Me.pceMaterialPrice.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pccMaterialPrice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pccMaterialPrice.SuspendLayout()
        CType(Me.lbcMaterialPrice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboArea.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboCity.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboMonth.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblPriceDate
        '
        Me.lblPriceDate.AutoSize = True
        Me.lblPriceDate.Location = New System.Drawing.Point(48, 34)
        Me.lblPriceDate.Name = "lblPriceDate"
        Me.lblPriceDate.Size = New System.Drawing.Size(59, 12)
        Me.lblPriceDate.TabIndex = 0
        Me.lblPriceDate.Text = "信息价期:"
        '
        'lblMachineryPrice
        '
        Me.lblMachineryPrice.AutoSize = True
        Me.lblMachineryPrice.Location = New System.Drawing.Point(48, 67)
        Me.lblMachineryPrice.Name = "lblMachineryPrice"
        Me.lblMachineryPrice.Size = New System.Drawing.Size(59, 12)
        Me.lblMachineryPrice.TabIndex = 2
        Me.lblMachineryPrice.Text = "机械台班:"
        '
        'cboMachineryPrice
        '
        Me.cboMachineryPrice.Location = New System.Drawing.Point(104, 64)
        Me.cboMachineryPrice.Name = "cboMachineryPrice"
        Me.cboMachineryPrice.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboMachineryPrice.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboMachineryPrice.Size = New System.Drawing.Size(439, 20)
        Me.cboMachineryPrice.TabIndex = 3
        '
        'gpbMaterialPrice
        '
        Me.gpbMaterialPrice.Controls.Add(Me.rdoBtnDiceChangedPrice)
        Me.gpbMaterialPrice.Controls.Add(Me.rdoBtnSaveChangedPrice)
        Me.gpbMaterialPrice.Controls.Add(Me.lblSaveChangedPrice)
        Me.gpbMaterialPrice.Location = New System.Drawing.Point(50, 101)
        Me.gpbMaterialPrice.Name = "gpbMaterialPrice"
        Me.gpbMaterialPrice.Size = New System.Drawing.Size(493, 58)
        Me.gpbMaterialPrice.TabIndex = 4
        Me.gpbMaterialPrice.TabStop = False
        Me.gpbMaterialPrice.Text = "选项"
        '
        'rdoBtnDiceChangedPrice
        '
        Me.rdoBtnDiceChangedPrice.AutoSize = True
        Me.rdoBtnDiceChangedPrice.Location = New System.Drawing.Point(323, 24)
        Me.rdoBtnDiceChangedPrice.Name = "rdoBtnDiceChangedPrice"
        Me.rdoBtnDiceChangedPrice.Size = New System.Drawing.Size(35, 16)
        Me.rdoBtnDiceChangedPrice.TabIndex = 3
        Me.rdoBtnDiceChangedPrice.Text = "否"
        Me.rdoBtnDiceChangedPrice.UseVisualStyleBackColor = True
        '
        'rdoBtnSaveChangedPrice
        '
        Me.rdoBtnSaveChangedPrice.AutoSize = True
        Me.rdoBtnSaveChangedPrice.Checked = True
        Me.rdoBtnSaveChangedPrice.Location = New System.Drawing.Point(229, 24)
        Me.rdoBtnSaveChangedPrice.Name = "rdoBtnSaveChangedPrice"
        Me.rdoBtnSaveChangedPrice.Size = New System.Drawing.Size(35, 16)
        Me.rdoBtnSaveChangedPrice.TabIndex = 2
        Me.rdoBtnSaveChangedPrice.TabStop = True
        Me.rdoBtnSaveChangedPrice.Text = "是"
        Me.rdoBtnSaveChangedPrice.UseVisualStyleBackColor = True
        '
        'lblSaveChangedPrice
        '
        Me.lblSaveChangedPrice.AutoSize = True
        Me.lblSaveChangedPrice.Location = New System.Drawing.Point(32, 26)
        Me.lblSaveChangedPrice.Name = "lblSaveChangedPrice"
        Me.lblSaveChangedPrice.Size = New System.Drawing.Size(155, 12)
        Me.lblSaveChangedPrice.TabIndex = 1
        Me.lblSaveChangedPrice.Text = "是否保留改变过的材料单价:"
        '
        'gpbExplanation
        '
        Me.gpbExplanation.Controls.Add(Me.txtExplection)
        Me.gpbExplanation.Location = New System.Drawing.Point(50, 175)
        Me.gpbExplanation.Name = "gpbExplanation"
        Me.gpbExplanation.Size = New System.Drawing.Size(493, 129)
        Me.gpbExplanation.TabIndex = 5
        Me.gpbExplanation.TabStop = False
        Me.gpbExplanation.Text = "说明"
        '
        'txtExplection
        '
        Me.txtExplection.BackColor = System.Drawing.SystemColors.Control
        Me.txtExplection.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtExplection.Location = New System.Drawing.Point(18, 20)
        Me.txtExplection.Multiline = True
        Me.txtExplection.Name = "txtExplection"
        Me.txtExplection.ReadOnly = True
        Me.txtExplection.Size = New System.Drawing.Size(457, 98)
        Me.txtExplection.TabIndex = 0
        Me.txtExplection.Text = "操作方式:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "1、选择其他的信息价文件时，选择下拉框下""" & "其他文件""" & "项。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "查找替换规则:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "1、优先按名称、规格、单位匹配，如未匹配按材料编码" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(393, 311)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(492, 311)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'pceMaterialPrice
        '
        Me.pceMaterialPrice.Location = New System.Drawing.Point(104, 31)
        Me.pceMaterialPrice.Name = "pceMaterialPrice"
        Me.pceMaterialPrice.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.pceMaterialPrice.Properties.PopupControl = Me.pccMaterialPrice
        Me.pceMaterialPrice.Size = New System.Drawing.Size(439, 20)
        Me.pceMaterialPrice.TabIndex = 8
        '
        'pccMaterialPrice
        '
        Me.pccMaterialPrice.Controls.Add(Me.lbcMaterialPrice)
        Me.pccMaterialPrice.Controls.Add(Me.cboArea)
        Me.pccMaterialPrice.Controls.Add(Me.cboCity)
        Me.pccMaterialPrice.Controls.Add(Me.cboMonth)
        Me.pccMaterialPrice.Controls.Add(Me.dudYear)
        Me.pccMaterialPrice.Location = New System.Drawing.Point(2, 175)
        Me.pccMaterialPrice.Name = "pccMaterialPrice"
        Me.pccMaterialPrice.Size = New System.Drawing.Size(439, 169)
        Me.pccMaterialPrice.TabIndex = 21
        '
        'lbcMaterialPrice
        '
        Me.lbcMaterialPrice.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbcMaterialPrice.Location = New System.Drawing.Point(17, 20)
        Me.lbcMaterialPrice.Name = "lbcMaterialPrice"
        Me.lbcMaterialPrice.Size = New System.Drawing.Size(244, 139)
        Me.lbcMaterialPrice.TabIndex = 5
        '
        'cboArea
        '
        Me.cboArea.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboArea.Location = New System.Drawing.Point(289, 133)
        Me.cboArea.Name = "cboArea"
        Me.cboArea.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboArea.Properties.Items.AddRange(New Object() {"全部"})
        Me.cboArea.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboArea.Size = New System.Drawing.Size(120, 20)
        Me.cboArea.TabIndex = 4
        '
        'cboCity
        '
        Me.cboCity.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboCity.Location = New System.Drawing.Point(289, 105)
        Me.cboCity.Name = "cboCity"
        Me.cboCity.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboCity.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboCity.Size = New System.Drawing.Size(120, 20)
        Me.cboCity.TabIndex = 3
        '
        'cboMonth
        '
        Me.cboMonth.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboMonth.Location = New System.Drawing.Point(289, 58)
        Me.cboMonth.Name = "cboMonth"
        Me.cboMonth.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboMonth.Properties.Items.AddRange(New Object() {"全部", "1月", "2月", "3月", "4月", "5月", "6月", "7月", "8月", "9月", "10月", "11月", "12月"})
        Me.cboMonth.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboMonth.Size = New System.Drawing.Size(120, 20)
        Me.cboMonth.TabIndex = 2
        '
        'dudYear
        '
        Me.dudYear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dudYear.BackColor = System.Drawing.Color.White
        Me.dudYear.Location = New System.Drawing.Point(289, 27)
        Me.dudYear.Name = "dudYear"
        Me.dudYear.ReadOnly = True
        Me.dudYear.Size = New System.Drawing.Size(120, 22)
        Me.dudYear.TabIndex = 1
        Me.dudYear.Text = "2021年"
        '
        'BillQuotaPriceEditForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(602, 346)
        Me.Controls.Add(Me.pccMaterialPrice)
        Me.Controls.Add(Me.pceMaterialPrice)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.gpbExplanation)
        Me.Controls.Add(Me.gpbMaterialPrice)
        Me.Controls.Add(Me.cboMachineryPrice)
        Me.Controls.Add(Me.lblMachineryPrice)
        Me.Controls.Add(Me.lblPriceDate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BillQuotaPriceEditForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "清单定额设置"
        CType(Me.cboMachineryPrice.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpbMaterialPrice.ResumeLayout(False)
        Me.gpbMaterialPrice.PerformLayout()
        Me.gpbExplanation.ResumeLayout(False)
        Me.gpbExplanation.PerformLayout()
        CType(Me.pceMaterialPrice.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pccMaterialPrice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pccMaterialPrice.ResumeLayout(False)
        CType(Me.lbcMaterialPrice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboArea.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboCity.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboMonth.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPriceDate As System.Windows.Forms.Label
    Friend WithEvents lblMachineryPrice As System.Windows.Forms.Label
    Friend WithEvents cboMachineryPrice As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents gpbMaterialPrice As System.Windows.Forms.GroupBox
    Friend WithEvents rdoBtnDiceChangedPrice As System.Windows.Forms.RadioButton
    Friend WithEvents rdoBtnSaveChangedPrice As System.Windows.Forms.RadioButton
    Friend WithEvents lblSaveChangedPrice As System.Windows.Forms.Label
    Friend WithEvents gpbExplanation As System.Windows.Forms.GroupBox
    Friend WithEvents txtExplection As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pceMaterialPrice As DevExpress.XtraEditors.PopupContainerEdit
    Friend WithEvents pccMaterialPrice As DevExpress.XtraEditors.PopupContainerControl
    Friend WithEvents cboArea As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboCity As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboMonth As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents dudYear As System.Windows.Forms.DomainUpDown
    Friend WithEvents lbcMaterialPrice As DevExpress.XtraEditors.ListBoxControl
End Class
