<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleSetFrm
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
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.gcPropertyNode = New DevExpress.XtraGrid.GridControl()
        Me.gvwPropertyNode = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.属性名称 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.gcRuleTable = New DevExpress.XtraGrid.GridControl()
        Me.gvwTableData = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcRuleName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ricboRule = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gcRuleStyle = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ricboStyle = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gcRuleValue = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ricboValue = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnAddRule = New System.Windows.Forms.Button()
        Me.TextEdit1 = New DevExpress.XtraEditors.TextEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.lb = New System.Windows.Forms.Label()
        Me.btnNameDelete = New System.Windows.Forms.Button()
        Me.btnNameAdd = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.gcPropertyNode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwPropertyNode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.gcRuleTable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwTableData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricboRule, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricboStyle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricboValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SuspendLayout()
        '
        'BackgroundWorker1
        '
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.gcPropertyNode)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(155, 365)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "属性名称"
        '
        'gcPropertyNode
        '
        Me.gcPropertyNode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcPropertyNode.Location = New System.Drawing.Point(3, 17)
        Me.gcPropertyNode.MainView = Me.gvwPropertyNode
        Me.gcPropertyNode.Name = "gcPropertyNode"
        Me.gcPropertyNode.Size = New System.Drawing.Size(149, 345)
        Me.gcPropertyNode.TabIndex = 0
        Me.gcPropertyNode.Tag = "7"
        Me.gcPropertyNode.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwPropertyNode})
        '
        'gvwPropertyNode
        '
        Me.gvwPropertyNode.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.属性名称})
        Me.gvwPropertyNode.GridControl = Me.gcPropertyNode
        Me.gvwPropertyNode.Name = "gvwPropertyNode"
        Me.gvwPropertyNode.OptionsView.RowAutoHeight = True
        Me.gvwPropertyNode.OptionsView.ShowColumnHeaders = False
        Me.gvwPropertyNode.OptionsView.ShowGroupPanel = False
        Me.gvwPropertyNode.OptionsView.ShowHorizontalLines = DevExpress.Utils.DefaultBoolean.[False]
        '
        '属性名称
        '
        Me.属性名称.Caption = "GridColumn1"
        Me.属性名称.FieldName = "DisplayName"
        Me.属性名称.Name = "属性名称"
        Me.属性名称.OptionsColumn.AllowEdit = False
        Me.属性名称.Visible = True
        Me.属性名称.VisibleIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(666, 441)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "条件设置"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 86.86007!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 13.13993!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 74.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 76.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnDelete, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnAdd, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.gcRuleTable, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnClear, 1, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 17)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 92.76485!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.235142!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(660, 421)
        Me.TableLayoutPanel1.TabIndex = 40
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(598, 397)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(59, 21)
        Me.btnDelete.TabIndex = 39
        Me.btnDelete.Text = "删除"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(517, 397)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(63, 21)
        Me.btnAdd.TabIndex = 39
        Me.btnAdd.Text = "增加"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'gcRuleTable
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.gcRuleTable, 4)
        Me.gcRuleTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcRuleTable.Location = New System.Drawing.Point(3, 3)
        Me.gcRuleTable.MainView = Me.gvwTableData
        Me.gcRuleTable.Name = "gcRuleTable"
        Me.gcRuleTable.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ricboRule, Me.ricboStyle, Me.ricboValue})
        Me.gcRuleTable.Size = New System.Drawing.Size(654, 384)
        Me.gcRuleTable.TabIndex = 39
        Me.gcRuleTable.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwTableData})
        '
        'gvwTableData
        '
        Me.gvwTableData.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcRuleName, Me.gcRuleStyle, Me.gcRuleValue})
        Me.gvwTableData.GridControl = Me.gcRuleTable
        Me.gvwTableData.Name = "gvwTableData"
        Me.gvwTableData.OptionsView.ShowGroupPanel = False
        '
        'gcRuleName
        '
        Me.gcRuleName.Caption = "属性名称"
        Me.gcRuleName.ColumnEdit = Me.ricboRule
        Me.gcRuleName.FieldName = "RuleName"
        Me.gcRuleName.Name = "gcRuleName"
        Me.gcRuleName.Visible = True
        Me.gcRuleName.VisibleIndex = 0
        '
        'ricboRule
        '
        Me.ricboRule.AutoHeight = False
        Me.ricboRule.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricboRule.Name = "ricboRule"
        Me.ricboRule.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'gcRuleStyle
        '
        Me.gcRuleStyle.Caption = "判断规则"
        Me.gcRuleStyle.ColumnEdit = Me.ricboStyle
        Me.gcRuleStyle.FieldName = "RuleStyle"
        Me.gcRuleStyle.Name = "gcRuleStyle"
        Me.gcRuleStyle.Visible = True
        Me.gcRuleStyle.VisibleIndex = 1
        '
        'ricboStyle
        '
        Me.ricboStyle.AutoHeight = False
        Me.ricboStyle.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricboStyle.Name = "ricboStyle"
        Me.ricboStyle.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'gcRuleValue
        '
        Me.gcRuleValue.Caption = "值"
        Me.gcRuleValue.ColumnEdit = Me.ricboValue
        Me.gcRuleValue.FieldName = "RuleValue"
        Me.gcRuleValue.Name = "gcRuleValue"
        Me.gcRuleValue.Visible = True
        Me.gcRuleValue.VisibleIndex = 2
        '
        'ricboValue
        '
        Me.ricboValue.AutoHeight = False
        Me.ricboValue.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricboValue.Name = "ricboValue"
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(445, 397)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(61, 21)
        Me.btnClear.TabIndex = 2
        Me.btnClear.Text = "清空"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnAddRule
        '
        Me.btnAddRule.Location = New System.Drawing.Point(163, 153)
        Me.btnAddRule.Name = "btnAddRule"
        Me.btnAddRule.Size = New System.Drawing.Size(56, 25)
        Me.btnAddRule.TabIndex = 3
        Me.btnAddRule.Text = "添加→"
        Me.btnAddRule.UseVisualStyleBackColor = True
        '
        'TextEdit1
        '
        Me.TextEdit1.Location = New System.Drawing.Point(71, 16)
        Me.TextEdit1.Name = "TextEdit1"
        Me.TextEdit1.Properties.NullValuePrompt = "请输入关键字"
        Me.TextEdit1.Size = New System.Drawing.Size(100, 20)
        Me.TextEdit1.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(19, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "搜索:"
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.Location = New System.Drawing.Point(820, 14)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(61, 25)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "取消"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(751, 14)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(63, 25)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "确定"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TextEdit1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Size = New System.Drawing.Size(893, 494)
        Me.SplitContainer1.SplitterDistance = 441
        Me.SplitContainer1.TabIndex = 3
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.lb)
        Me.SplitContainer2.Panel1.Controls.Add(Me.btnNameDelete)
        Me.SplitContainer2.Panel1.Controls.Add(Me.btnNameAdd)
        Me.SplitContainer2.Panel1.Controls.Add(Me.btnAddRule)
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.GroupBox2)
        Me.SplitContainer2.Size = New System.Drawing.Size(893, 441)
        Me.SplitContainer2.SplitterDistance = 223
        Me.SplitContainer2.TabIndex = 0
        '
        'lb
        '
        Me.lb.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lb.AutoSize = True
        Me.lb.ForeColor = System.Drawing.Color.Red
        Me.lb.Location = New System.Drawing.Point(18, 414)
        Me.lb.Name = "lb"
        Me.lb.Size = New System.Drawing.Size(143, 12)
        Me.lb.TabIndex = 9
        Me.lb.Text = "注：带""*""属性为可删除项"
        Me.lb.Visible = False
        '
        'btnNameDelete
        '
        Me.btnNameDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNameDelete.Location = New System.Drawing.Point(83, 378)
        Me.btnNameDelete.Name = "btnNameDelete"
        Me.btnNameDelete.Size = New System.Drawing.Size(75, 25)
        Me.btnNameDelete.TabIndex = 5
        Me.btnNameDelete.Text = "删除"
        Me.btnNameDelete.UseVisualStyleBackColor = True
        Me.btnNameDelete.Visible = False
        '
        'btnNameAdd
        '
        Me.btnNameAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNameAdd.Location = New System.Drawing.Point(9, 378)
        Me.btnNameAdd.Name = "btnNameAdd"
        Me.btnNameAdd.Size = New System.Drawing.Size(68, 25)
        Me.btnNameAdd.TabIndex = 4
        Me.btnNameAdd.Text = "添加"
        Me.btnNameAdd.UseVisualStyleBackColor = True
        Me.btnNameAdd.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(232, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(179, 12)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "请在文本框内输入数字单位（m）"
        '
        'RuleSetFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(893, 494)
        Me.Controls.Add(Me.SplitContainer1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(854, 442)
        Me.Name = "RuleSetFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "规则套用"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.gcPropertyNode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwPropertyNode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.gcRuleTable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwTableData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricboRule, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricboStyle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricboValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnAddRule As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Private WithEvents gcPropertyNode As DevExpress.XtraGrid.GridControl
    Private WithEvents gvwPropertyNode As DevExpress.XtraGrid.Views.Grid.GridView
    Private WithEvents 属性名称 As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents TextEdit1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents gcRuleTable As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwTableData As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcRuleName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcRuleStyle As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcRuleValue As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ricboRule As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents ricboStyle As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents ricboValue As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnNameDelete As System.Windows.Forms.Button
    Friend WithEvents btnNameAdd As System.Windows.Forms.Button
    Friend WithEvents Label2 As Label
    Friend WithEvents lb As Label
End Class
