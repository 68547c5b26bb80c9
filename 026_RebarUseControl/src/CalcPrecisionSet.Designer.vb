<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalcPrecisionSet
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
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.gbCalcPrec = New System.Windows.Forms.GroupBox()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.dudJSXSW = New System.Windows.Forms.DomainUpDown()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.DllRadioBtn = New System.Windows.Forms.RadioButton()
        Me.MasonryStructureRadioBtn = New System.Windows.Forms.RadioButton()
        Me.FoundationBeamRadioBtn = New System.Windows.Forms.RadioButton()
        Me.BasicRadioBtn = New System.Windows.Forms.RadioButton()
        Me.BoardRadioBtn = New System.Windows.Forms.RadioButton()
        Me.NotFrameBeamRadioBtn = New System.Windows.Forms.RadioButton()
        Me.FrameBeamRadioBtn = New System.Windows.Forms.RadioButton()
        Me.ShearWallPoleRadioBtn = New System.Windows.Forms.RadioButton()
        Me.PoleRadioBtn = New System.Windows.Forms.RadioButton()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnDescirbe = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ConfirmModifyBtn = New System.Windows.Forms.Button()
        Me.RestoreDefaultsBtn = New System.Windows.Forms.Button()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.LabelTyzs = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LabelDescription = New System.Windows.Forms.Label()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.gbCalcPrec.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer3
        '
        Me.SplitContainer3.BackColor = System.Drawing.Color.White
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.gbCalcPrec)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.GroupBox2)
        Me.SplitContainer3.Size = New System.Drawing.Size(829, 703)
        Me.SplitContainer3.SplitterDistance = 642
        Me.SplitContainer3.TabIndex = 11
        '
        'gbCalcPrec
        '
        Me.gbCalcPrec.BackColor = System.Drawing.Color.White
        Me.gbCalcPrec.Controls.Add(Me.SplitContainer2)
        Me.gbCalcPrec.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbCalcPrec.Location = New System.Drawing.Point(0, 0)
        Me.gbCalcPrec.Name = "gbCalcPrec"
        Me.gbCalcPrec.Padding = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me.gbCalcPrec.Size = New System.Drawing.Size(829, 642)
        Me.gbCalcPrec.TabIndex = 3
        Me.gbCalcPrec.TabStop = False
        Me.gbCalcPrec.Text = "根数"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.Location = New System.Drawing.Point(5, 17)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.dudJSXSW)
        Me.SplitContainer2.Panel1Collapsed = True
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer2.Size = New System.Drawing.Size(819, 622)
        Me.SplitContainer2.SplitterDistance = 82
        Me.SplitContainer2.TabIndex = 3
        '
        'dudJSXSW
        '
        Me.dudJSXSW.Location = New System.Drawing.Point(97, 10)
        Me.dudJSXSW.Name = "dudJSXSW"
        Me.dudJSXSW.Size = New System.Drawing.Size(77, 21)
        Me.dudJSXSW.TabIndex = 1
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.SplitContainer1)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.ConfirmModifyBtn)
        Me.SplitContainer4.Panel2.Controls.Add(Me.RestoreDefaultsBtn)
        Me.SplitContainer4.Panel2.Controls.Add(Me.ComboBox1)
        Me.SplitContainer4.Panel2.Controls.Add(Me.LabelTyzs)
        Me.SplitContainer4.Size = New System.Drawing.Size(819, 622)
        Me.SplitContainer4.SplitterDistance = 573
        Me.SplitContainer4.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DllRadioBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.MasonryStructureRadioBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.FoundationBeamRadioBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BasicRadioBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BoardRadioBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.NotFrameBeamRadioBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.FrameBeamRadioBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ShearWallPoleRadioBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PoleRadioBtn)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GridControl1)
        Me.SplitContainer1.Size = New System.Drawing.Size(819, 573)
        Me.SplitContainer1.SplitterDistance = 33
        Me.SplitContainer1.TabIndex = 1
        '
        'DllRadioBtn
        '
        Me.DllRadioBtn.AutoSize = True
        Me.DllRadioBtn.Location = New System.Drawing.Point(349, 8)
        Me.DllRadioBtn.Name = "DllRadioBtn"
        Me.DllRadioBtn.Size = New System.Drawing.Size(59, 16)
        Me.DllRadioBtn.TabIndex = 8
        Me.DllRadioBtn.TabStop = True
        Me.DllRadioBtn.Tag = "5"
        Me.DllRadioBtn.Text = "独立梁"
        Me.DllRadioBtn.UseVisualStyleBackColor = True
        '
        'MasonryStructureRadioBtn
        '
        Me.MasonryStructureRadioBtn.AutoSize = True
        Me.MasonryStructureRadioBtn.Location = New System.Drawing.Point(664, 8)
        Me.MasonryStructureRadioBtn.Name = "MasonryStructureRadioBtn"
        Me.MasonryStructureRadioBtn.Size = New System.Drawing.Size(71, 16)
        Me.MasonryStructureRadioBtn.TabIndex = 7
        Me.MasonryStructureRadioBtn.TabStop = True
        Me.MasonryStructureRadioBtn.Tag = "9"
        Me.MasonryStructureRadioBtn.Text = "砌体结构"
        Me.MasonryStructureRadioBtn.UseVisualStyleBackColor = True
        '
        'FoundationBeamRadioBtn
        '
        Me.FoundationBeamRadioBtn.AutoSize = True
        Me.FoundationBeamRadioBtn.Location = New System.Drawing.Point(579, 8)
        Me.FoundationBeamRadioBtn.Name = "FoundationBeamRadioBtn"
        Me.FoundationBeamRadioBtn.Size = New System.Drawing.Size(59, 16)
        Me.FoundationBeamRadioBtn.TabIndex = 6
        Me.FoundationBeamRadioBtn.TabStop = True
        Me.FoundationBeamRadioBtn.Tag = "8"
        Me.FoundationBeamRadioBtn.Text = "基础梁"
        Me.FoundationBeamRadioBtn.UseVisualStyleBackColor = True
        '
        'BasicRadioBtn
        '
        Me.BasicRadioBtn.AutoSize = True
        Me.BasicRadioBtn.Location = New System.Drawing.Point(500, 8)
        Me.BasicRadioBtn.Name = "BasicRadioBtn"
        Me.BasicRadioBtn.Size = New System.Drawing.Size(47, 16)
        Me.BasicRadioBtn.TabIndex = 5
        Me.BasicRadioBtn.TabStop = True
        Me.BasicRadioBtn.Tag = "7"
        Me.BasicRadioBtn.Text = "基础"
        Me.BasicRadioBtn.UseVisualStyleBackColor = True
        '
        'BoardRadioBtn
        '
        Me.BoardRadioBtn.AutoSize = True
        Me.BoardRadioBtn.Location = New System.Drawing.Point(432, 8)
        Me.BoardRadioBtn.Name = "BoardRadioBtn"
        Me.BoardRadioBtn.Size = New System.Drawing.Size(35, 16)
        Me.BoardRadioBtn.TabIndex = 4
        Me.BoardRadioBtn.TabStop = True
        Me.BoardRadioBtn.Tag = "6"
        Me.BoardRadioBtn.Text = "板"
        Me.BoardRadioBtn.UseVisualStyleBackColor = True
        '
        'NotFrameBeamRadioBtn
        '
        Me.NotFrameBeamRadioBtn.AutoSize = True
        Me.NotFrameBeamRadioBtn.Location = New System.Drawing.Point(252, 8)
        Me.NotFrameBeamRadioBtn.Name = "NotFrameBeamRadioBtn"
        Me.NotFrameBeamRadioBtn.Size = New System.Drawing.Size(71, 16)
        Me.NotFrameBeamRadioBtn.TabIndex = 3
        Me.NotFrameBeamRadioBtn.TabStop = True
        Me.NotFrameBeamRadioBtn.Tag = "4"
        Me.NotFrameBeamRadioBtn.Text = "非框架梁"
        Me.NotFrameBeamRadioBtn.UseVisualStyleBackColor = True
        '
        'FrameBeamRadioBtn
        '
        Me.FrameBeamRadioBtn.AutoSize = True
        Me.FrameBeamRadioBtn.Location = New System.Drawing.Point(163, 8)
        Me.FrameBeamRadioBtn.Name = "FrameBeamRadioBtn"
        Me.FrameBeamRadioBtn.Size = New System.Drawing.Size(59, 16)
        Me.FrameBeamRadioBtn.TabIndex = 2
        Me.FrameBeamRadioBtn.TabStop = True
        Me.FrameBeamRadioBtn.Tag = "3"
        Me.FrameBeamRadioBtn.Text = "框架梁"
        Me.FrameBeamRadioBtn.UseVisualStyleBackColor = True
        '
        'ShearWallPoleRadioBtn
        '
        Me.ShearWallPoleRadioBtn.AutoSize = True
        Me.ShearWallPoleRadioBtn.Location = New System.Drawing.Point(77, 8)
        Me.ShearWallPoleRadioBtn.Name = "ShearWallPoleRadioBtn"
        Me.ShearWallPoleRadioBtn.Size = New System.Drawing.Size(59, 16)
        Me.ShearWallPoleRadioBtn.TabIndex = 0
        Me.ShearWallPoleRadioBtn.TabStop = True
        Me.ShearWallPoleRadioBtn.Tag = "2"
        Me.ShearWallPoleRadioBtn.Text = "剪力墙"
        Me.ShearWallPoleRadioBtn.UseVisualStyleBackColor = True
        '
        'PoleRadioBtn
        '
        Me.PoleRadioBtn.AutoSize = True
        Me.PoleRadioBtn.Location = New System.Drawing.Point(13, 8)
        Me.PoleRadioBtn.Name = "PoleRadioBtn"
        Me.PoleRadioBtn.Size = New System.Drawing.Size(35, 16)
        Me.PoleRadioBtn.TabIndex = 1
        Me.PoleRadioBtn.TabStop = True
        Me.PoleRadioBtn.Tag = "1"
        Me.PoleRadioBtn.Text = "柱"
        Me.PoleRadioBtn.UseVisualStyleBackColor = True
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(0, 0)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemComboBox1})
        Me.GridControl1.Size = New System.Drawing.Size(819, 536)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn6, Me.GridColumnDescirbe})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        '
        'GridColumn1
        '
        Me.GridColumn1.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn1.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn1.Caption = "名称"
        Me.GridColumn1.FieldName = "name"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowEdit = False
        Me.GridColumn1.OptionsColumn.ReadOnly = True
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn2.Caption = "值"
        Me.GridColumn2.ColumnEdit = Me.RepositoryItemComboBox1
        Me.GridColumn2.FieldName = "value"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Items.AddRange(New Object() {"向上取整+1", "向上取整-1", "向下取整+1", "向下取整-1", "四舍五入+1", "向上取整", "向下取整", "四舍五入"})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        Me.RepositoryItemComboBox1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "Key"
        Me.GridColumn3.FieldName = "key"
        Me.GridColumn3.Name = "GridColumn3"
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "ColumnType"
        Me.GridColumn4.FieldName = "ColumnType"
        Me.GridColumn4.Name = "GridColumn4"
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "ColumnValue"
        Me.GridColumn5.FieldName = "ColumnValue"
        Me.GridColumn5.Name = "GridColumn5"
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = "defalueValue"
        Me.GridColumn6.FieldName = "defalueValue"
        Me.GridColumn6.Name = "GridColumn6"
        '
        'GridColumnDescirbe
        '
        Me.GridColumnDescirbe.Caption = "Describe"
        Me.GridColumnDescirbe.FieldName = "Describe"
        Me.GridColumnDescirbe.Name = "GridColumnDescirbe"
        '
        'ConfirmModifyBtn
        '
        Me.ConfirmModifyBtn.Location = New System.Drawing.Point(189, 11)
        Me.ConfirmModifyBtn.Name = "ConfirmModifyBtn"
        Me.ConfirmModifyBtn.Size = New System.Drawing.Size(51, 23)
        Me.ConfirmModifyBtn.TabIndex = 2
        Me.ConfirmModifyBtn.Text = "确定"
        Me.ConfirmModifyBtn.UseVisualStyleBackColor = True
        '
        'RestoreDefaultsBtn
        '
        Me.RestoreDefaultsBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RestoreDefaultsBtn.Location = New System.Drawing.Point(731, 11)
        Me.RestoreDefaultsBtn.Name = "RestoreDefaultsBtn"
        Me.RestoreDefaultsBtn.Size = New System.Drawing.Size(80, 23)
        Me.RestoreDefaultsBtn.TabIndex = 2
        Me.RestoreDefaultsBtn.Text = "恢复默认值"
        Me.RestoreDefaultsBtn.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"向上取整+1", "向上取整", "向上取整-1", "向下取整+1", "向下取整", "向下取整-1", "四舍五入+1", "四舍五入"})
        Me.ComboBox1.Location = New System.Drawing.Point(77, 11)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(106, 20)
        Me.ComboBox1.TabIndex = 1
        '
        'LabelTyzs
        '
        Me.LabelTyzs.AutoSize = True
        Me.LabelTyzs.Location = New System.Drawing.Point(11, 15)
        Me.LabelTyzs.Name = "LabelTyzs"
        Me.LabelTyzs.Size = New System.Drawing.Size(59, 12)
        Me.LabelTyzs.TabIndex = 0
        Me.LabelTyzs.Text = "统一设置:"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.LabelDescription)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(829, 57)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "说明"
        '
        'LabelDescription
        '
        Me.LabelDescription.AutoSize = True
        Me.LabelDescription.Location = New System.Drawing.Point(12, 23)
        Me.LabelDescription.Name = "LabelDescription"
        Me.LabelDescription.Size = New System.Drawing.Size(473, 12)
        Me.LabelDescription.TabIndex = 0
        Me.LabelDescription.Tag = "该部分内容修改影响钢筋根数计算，提供八种下拉选项，请按照实际工程情况进行设置。"
        Me.LabelDescription.Text = "该部分内容修改影响钢筋根数计算，提供八种下拉选项，请按照实际工程情况进行设置。"
        '
        'CalcPrecisionSet
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(829, 703)
        Me.Controls.Add(Me.SplitContainer3)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "CalcPrecisionSet"
        Me.Text = "计算精度设置"
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.gbCalcPrec.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.Panel2.PerformLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelDescription As System.Windows.Forms.Label
    Friend WithEvents gbCalcPrec As System.Windows.Forms.GroupBox
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents dudJSXSW As System.Windows.Forms.DomainUpDown
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents ConfirmModifyBtn As System.Windows.Forms.Button
    Friend WithEvents RestoreDefaultsBtn As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelTyzs As System.Windows.Forms.Label
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ShearWallPoleRadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents PoleRadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents FoundationBeamRadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents BasicRadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents BoardRadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents NotFrameBeamRadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents FrameBeamRadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents MasonryStructureRadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents DllRadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents GridColumnDescirbe As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
End Class
