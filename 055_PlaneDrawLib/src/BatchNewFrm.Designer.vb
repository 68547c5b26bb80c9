<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BatchNewFrm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.ExpOrShr = New System.Windows.Forms.Button()
        Me.DirecCom = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TitleMetricCob = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.BatchTreelist = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Cancel_Bat = New System.Windows.Forms.Button()
        Me.Confirm_Bat = New System.Windows.Forms.Button()
        Me.ColAll_Bat = New System.Windows.Forms.Button()
        Me.SelectAll_Bat = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.BatchTreelist, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SplitContainer1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(319, 644)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "根据视图创建图纸"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 17)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.ExpOrShr)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DirecCom)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TitleMetricCob)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(313, 624)
        Me.SplitContainer1.SplitterDistance = 43
        Me.SplitContainer1.TabIndex = 0
        '
        'ExpOrShr
        '
        Me.ExpOrShr.Location = New System.Drawing.Point(6, 9)
        Me.ExpOrShr.Name = "ExpOrShr"
        Me.ExpOrShr.Size = New System.Drawing.Size(40, 23)
        Me.ExpOrShr.TabIndex = 5
        Me.ExpOrShr.Tag = "shrink"
        Me.ExpOrShr.Text = "收起"
        Me.ExpOrShr.UseVisualStyleBackColor = True
        '
        'DirecCom
        '
        Me.DirecCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DirecCom.FormattingEnabled = True
        Me.DirecCom.Items.AddRange(New Object() {"横向", "竖向"})
        Me.DirecCom.Location = New System.Drawing.Point(252, 9)
        Me.DirecCom.Name = "DirecCom"
        Me.DirecCom.Size = New System.Drawing.Size(47, 20)
        Me.DirecCom.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(214, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "方向："
        '
        'TitleMetricCob
        '
        Me.TitleMetricCob.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TitleMetricCob.FormattingEnabled = True
        Me.TitleMetricCob.Location = New System.Drawing.Point(100, 9)
        Me.TitleMetricCob.Name = "TitleMetricCob"
        Me.TitleMetricCob.Size = New System.Drawing.Size(105, 20)
        Me.TitleMetricCob.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(52, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "标题栏："
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.BatchTreelist)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.TextBox1)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label3)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Cancel_Bat)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Confirm_Bat)
        Me.SplitContainer2.Panel2.Controls.Add(Me.ColAll_Bat)
        Me.SplitContainer2.Panel2.Controls.Add(Me.SelectAll_Bat)
        Me.SplitContainer2.Size = New System.Drawing.Size(313, 577)
        Me.SplitContainer2.SplitterDistance = 499
        Me.SplitContainer2.TabIndex = 0
        '
        'BatchTreelist
        '
        Me.BatchTreelist.Appearance.FocusedCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.BatchTreelist.Appearance.FocusedCell.Options.UseBackColor = True
        Me.BatchTreelist.Appearance.FocusedRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.BatchTreelist.Appearance.FocusedRow.Options.UseBackColor = True
        Me.BatchTreelist.Appearance.SelectedRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.BatchTreelist.Appearance.SelectedRow.Options.UseBackColor = True
        Me.BatchTreelist.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1, Me.TreeListColumn2})
        Me.BatchTreelist.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BatchTreelist.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BatchTreelist.Location = New System.Drawing.Point(0, 0)
        Me.BatchTreelist.MinWidth = 24
        Me.BatchTreelist.Name = "BatchTreelist"
        Me.BatchTreelist.OptionsBehavior.Editable = False
        Me.BatchTreelist.OptionsSelection.MultiSelect = True
        Me.BatchTreelist.OptionsView.ShowCheckBoxes = True
        Me.BatchTreelist.OptionsView.ShowColumns = False
        Me.BatchTreelist.OptionsView.ShowHorzLines = False
        Me.BatchTreelist.OptionsView.ShowIndicator = False
        Me.BatchTreelist.OptionsView.ShowTreeLines = DevExpress.Utils.DefaultBoolean.[True]
        Me.BatchTreelist.RowHeight = 22
        Me.BatchTreelist.Size = New System.Drawing.Size(313, 499)
        Me.BatchTreelist.TabIndex = 3
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.AppearanceCell.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.TreeListColumn1.AppearanceCell.Options.UseFont = True
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.MinWidth = 23
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        Me.TreeListColumn1.Width = 87
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.Caption = "TreeListColumn2"
        Me.TreeListColumn2.FieldName = "TreeListColumn2"
        Me.TreeListColumn2.Name = "TreeListColumn2"
        Me.TreeListColumn2.SortMode = DevExpress.XtraGrid.ColumnSortMode.Value
        Me.TreeListColumn2.SortOrder = System.Windows.Forms.SortOrder.Ascending
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(56, 14)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(249, 21)
        Me.TextBox1.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "查找："
        '
        'Cancel_Bat
        '
        Me.Cancel_Bat.Location = New System.Drawing.Point(240, 43)
        Me.Cancel_Bat.Name = "Cancel_Bat"
        Me.Cancel_Bat.Size = New System.Drawing.Size(65, 23)
        Me.Cancel_Bat.TabIndex = 3
        Me.Cancel_Bat.Text = "取消"
        Me.Cancel_Bat.UseVisualStyleBackColor = True
        '
        'Confirm_Bat
        '
        Me.Confirm_Bat.Location = New System.Drawing.Point(162, 43)
        Me.Confirm_Bat.Name = "Confirm_Bat"
        Me.Confirm_Bat.Size = New System.Drawing.Size(65, 23)
        Me.Confirm_Bat.TabIndex = 2
        Me.Confirm_Bat.Text = "确定"
        Me.Confirm_Bat.UseVisualStyleBackColor = True
        '
        'ColAll_Bat
        '
        Me.ColAll_Bat.Location = New System.Drawing.Point(84, 43)
        Me.ColAll_Bat.Name = "ColAll_Bat"
        Me.ColAll_Bat.Size = New System.Drawing.Size(65, 23)
        Me.ColAll_Bat.TabIndex = 1
        Me.ColAll_Bat.Text = "全不选"
        Me.ColAll_Bat.UseVisualStyleBackColor = True
        '
        'SelectAll_Bat
        '
        Me.SelectAll_Bat.Location = New System.Drawing.Point(6, 43)
        Me.SelectAll_Bat.Name = "SelectAll_Bat"
        Me.SelectAll_Bat.Size = New System.Drawing.Size(65, 23)
        Me.SelectAll_Bat.TabIndex = 0
        Me.SelectAll_Bat.Text = "全选"
        Me.SelectAll_Bat.UseVisualStyleBackColor = True
        '
        'BatchNewFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(319, 644)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.MinimumSize = New System.Drawing.Size(335, 674)
        Me.Name = "BatchNewFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "批量新建"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.BatchTreelist, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents DirecCom As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TitleMetricCob As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Cancel_Bat As System.Windows.Forms.Button
    Friend WithEvents Confirm_Bat As System.Windows.Forms.Button
    Friend WithEvents ColAll_Bat As System.Windows.Forms.Button
    Friend WithEvents SelectAll_Bat As System.Windows.Forms.Button
    Friend WithEvents ExpOrShr As System.Windows.Forms.Button
    Friend WithEvents BatchTreelist As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
