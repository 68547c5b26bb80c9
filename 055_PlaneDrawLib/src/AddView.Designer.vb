<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddView
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.AddTreelist = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.CheckEdit1 = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckedCom_Add = New DevExpress.XtraEditors.CheckedComboBoxEdit()
        Me.ExpOrShr = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.Cancel_Bat = New System.Windows.Forms.Button()
        Me.Confirm_Bat = New System.Windows.Forms.Button()
        Me.ColAll_Bat = New System.Windows.Forms.Button()
        Me.SelectAll_Bat = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.AddTreelist, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckedCom_Add.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SuspendLayout()
        '
        'AddTreelist
        '
        Me.AddTreelist.Appearance.FocusedCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.AddTreelist.Appearance.FocusedCell.Options.UseBackColor = True
        Me.AddTreelist.Appearance.FocusedRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.AddTreelist.Appearance.FocusedRow.Options.UseBackColor = True
        Me.AddTreelist.Appearance.SelectedRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.AddTreelist.Appearance.SelectedRow.Options.UseBackColor = True
        Me.AddTreelist.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.AddTreelist.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddTreelist.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.AddTreelist.Location = New System.Drawing.Point(0, 0)
        Me.AddTreelist.MinWidth = 24
        Me.AddTreelist.Name = "AddTreelist"
        Me.AddTreelist.OptionsBehavior.Editable = False
        Me.AddTreelist.OptionsSelection.MultiSelect = True
        Me.AddTreelist.OptionsView.ShowCheckBoxes = True
        Me.AddTreelist.OptionsView.ShowColumns = False
        Me.AddTreelist.OptionsView.ShowHorzLines = False
        Me.AddTreelist.OptionsView.ShowIndicator = False
        Me.AddTreelist.OptionsView.ShowTreeLines = DevExpress.Utils.DefaultBoolean.[True]
        Me.AddTreelist.RowHeight = 22
        Me.AddTreelist.Size = New System.Drawing.Size(334, 455)
        Me.AddTreelist.TabIndex = 3
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.AppearanceCell.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeListColumn1.AppearanceCell.Options.UseFont = True
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.MinWidth = 23
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        Me.TreeListColumn1.Width = 87
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SplitContainer1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(340, 581)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "可添加视图"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 17)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.CheckEdit1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CheckedCom_Add)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ExpOrShr)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(334, 561)
        Me.SplitContainer1.SplitterDistance = 39
        Me.SplitContainer1.TabIndex = 0
        '
        'CheckEdit1
        '
        Me.CheckEdit1.Location = New System.Drawing.Point(230, 10)
        Me.CheckEdit1.Name = "CheckEdit1"
        Me.CheckEdit1.Properties.Caption = "显示放置视图"
        Me.CheckEdit1.Size = New System.Drawing.Size(95, 19)
        Me.CheckEdit1.TabIndex = 7
        '
        'CheckedCom_Add
        '
        Me.CheckedCom_Add.EditValue = "全部显示"
        Me.CheckedCom_Add.Location = New System.Drawing.Point(99, 9)
        Me.CheckedCom_Add.Name = "CheckedCom_Add"
        Me.CheckedCom_Add.Properties.AllowMultiSelect = True
        Me.CheckedCom_Add.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CheckedCom_Add.Properties.DropDownRows = 15
        Me.CheckedCom_Add.Properties.SelectAllItemCaption = "全部"
        Me.CheckedCom_Add.Size = New System.Drawing.Size(109, 20)
        Me.CheckedCom_Add.TabIndex = 6
        '
        'ExpOrShr
        '
        Me.ExpOrShr.Location = New System.Drawing.Point(6, 9)
        Me.ExpOrShr.Name = "ExpOrShr"
        Me.ExpOrShr.Size = New System.Drawing.Size(40, 23)
        Me.ExpOrShr.TabIndex = 5
        Me.ExpOrShr.Tag = "shrink"
        Me.ExpOrShr.Text = "收缩"
        Me.ExpOrShr.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(52, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "过滤器："
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.AddTreelist)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.Cancel_Bat)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Confirm_Bat)
        Me.SplitContainer2.Panel2.Controls.Add(Me.ColAll_Bat)
        Me.SplitContainer2.Panel2.Controls.Add(Me.SelectAll_Bat)
        Me.SplitContainer2.Size = New System.Drawing.Size(334, 518)
        Me.SplitContainer2.SplitterDistance = 455
        Me.SplitContainer2.TabIndex = 0
        '
        'Cancel_Bat
        '
        Me.Cancel_Bat.Location = New System.Drawing.Point(249, 18)
        Me.Cancel_Bat.Name = "Cancel_Bat"
        Me.Cancel_Bat.Size = New System.Drawing.Size(65, 23)
        Me.Cancel_Bat.TabIndex = 3
        Me.Cancel_Bat.Text = "取消"
        Me.Cancel_Bat.UseVisualStyleBackColor = True
        '
        'Confirm_Bat
        '
        Me.Confirm_Bat.Location = New System.Drawing.Point(171, 18)
        Me.Confirm_Bat.Name = "Confirm_Bat"
        Me.Confirm_Bat.Size = New System.Drawing.Size(65, 23)
        Me.Confirm_Bat.TabIndex = 2
        Me.Confirm_Bat.Text = "确定"
        Me.Confirm_Bat.UseVisualStyleBackColor = True
        '
        'ColAll_Bat
        '
        Me.ColAll_Bat.Location = New System.Drawing.Point(93, 18)
        Me.ColAll_Bat.Name = "ColAll_Bat"
        Me.ColAll_Bat.Size = New System.Drawing.Size(65, 23)
        Me.ColAll_Bat.TabIndex = 1
        Me.ColAll_Bat.Text = "全不选"
        Me.ColAll_Bat.UseVisualStyleBackColor = True
        '
        'SelectAll_Bat
        '
        Me.SelectAll_Bat.Location = New System.Drawing.Point(15, 18)
        Me.SelectAll_Bat.Name = "SelectAll_Bat"
        Me.SelectAll_Bat.Size = New System.Drawing.Size(65, 23)
        Me.SelectAll_Bat.TabIndex = 0
        Me.SelectAll_Bat.Text = "全选"
        Me.SelectAll_Bat.UseVisualStyleBackColor = True
        '
        'AddView
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(340, 581)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.MinimumSize = New System.Drawing.Size(356, 620)
        Me.Name = "AddView"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "添加视图"
        CType(Me.AddTreelist, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckedCom_Add.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AddTreelist As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents CheckEdit1 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CheckedCom_Add As DevExpress.XtraEditors.CheckedComboBoxEdit
    Friend WithEvents ExpOrShr As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Cancel_Bat As System.Windows.Forms.Button
    Friend WithEvents Confirm_Bat As System.Windows.Forms.Button
    Friend WithEvents ColAll_Bat As System.Windows.Forms.Button
    Friend WithEvents SelectAll_Bat As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
