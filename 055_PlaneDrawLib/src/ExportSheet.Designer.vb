<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportSheet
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
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.SheetName = New DevExpress.XtraEditors.LabelControl()
        Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.EXportCombo = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.GroupControl3 = New DevExpress.XtraEditors.GroupControl()
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Me.ComboBoxEdit2 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.TreeList1 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.ExportS = New DevExpress.XtraEditors.SimpleButton()
        Me.OverView = New DevExpress.XtraEditors.SimpleButton()
        Me.ClearAll = New DevExpress.XtraEditors.SimpleButton()
        Me.selectAll = New DevExpress.XtraEditors.SimpleButton()
        Me.shrink = New DevExpress.XtraEditors.SimpleButton()
        Me.expand = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.EXportCombo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        CType(Me.ComboBoxEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupControl1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer1.Size = New System.Drawing.Size(1134, 761)
        Me.SplitContainer1.SplitterDistance = 833
        Me.SplitContainer1.TabIndex = 0
        '
        'GroupControl1
        '
        Me.GroupControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl1.Controls.Add(Me.SplitContainer2)
        Me.GroupControl1.GroupStyle = DevExpress.Utils.GroupStyle.Card
        Me.GroupControl1.Location = New System.Drawing.Point(6, 0)
        Me.GroupControl1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(825, 761)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "视图/图纸预览"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(2, 21)
        Me.SplitContainer2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SheetName)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.ElementHost1)
        Me.SplitContainer2.Size = New System.Drawing.Size(821, 738)
        Me.SplitContainer2.SplitterDistance = 34
        Me.SplitContainer2.TabIndex = 0
        '
        'SheetName
        '
        Me.SheetName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SheetName.Location = New System.Drawing.Point(10, 11)
        Me.SheetName.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SheetName.Name = "SheetName"
        Me.SheetName.Size = New System.Drawing.Size(74, 14)
        Me.SheetName.TabIndex = 0
        Me.SheetName.Text = "LabelControl1"
        '
        'ElementHost1
        '
        Me.ElementHost1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ElementHost1.Location = New System.Drawing.Point(0, 0)
        Me.ElementHost1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Size = New System.Drawing.Size(821, 700)
        Me.ElementHost1.TabIndex = 0
        Me.ElementHost1.Text = "ElementHost1"
        Me.ElementHost1.Child = Nothing
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.IsSplitterFixed = True
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.SplitContainer4)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.ExportS)
        Me.SplitContainer3.Panel2.Controls.Add(Me.OverView)
        Me.SplitContainer3.Panel2.Controls.Add(Me.ClearAll)
        Me.SplitContainer3.Panel2.Controls.Add(Me.selectAll)
        Me.SplitContainer3.Panel2.Controls.Add(Me.shrink)
        Me.SplitContainer3.Panel2.Controls.Add(Me.expand)
        Me.SplitContainer3.Size = New System.Drawing.Size(297, 761)
        Me.SplitContainer3.SplitterDistance = 683
        Me.SplitContainer3.TabIndex = 0
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.IsSplitterFixed = True
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.GroupControl2)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.GroupControl3)
        Me.SplitContainer4.Size = New System.Drawing.Size(297, 683)
        Me.SplitContainer4.SplitterDistance = 63
        Me.SplitContainer4.TabIndex = 0
        '
        'GroupControl2
        '
        Me.GroupControl2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl2.Controls.Add(Me.SimpleButton1)
        Me.GroupControl2.Controls.Add(Me.EXportCombo)
        Me.GroupControl2.GroupStyle = DevExpress.Utils.GroupStyle.Card
        Me.GroupControl2.Location = New System.Drawing.Point(4, 0)
        Me.GroupControl2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(289, 63)
        Me.GroupControl2.TabIndex = 0
        Me.GroupControl2.Text = "选择导出设置"
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SimpleButton1.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.SimpleButton1.Location = New System.Drawing.Point(246, 29)
        Me.SimpleButton1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(35, 20)
        Me.SimpleButton1.TabIndex = 1
        Me.SimpleButton1.Text = "· · ·"
        '
        'EXportCombo
        '
        Me.EXportCombo.Location = New System.Drawing.Point(14, 29)
        Me.EXportCombo.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.EXportCombo.Name = "EXportCombo"
        Me.EXportCombo.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.EXportCombo.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.EXportCombo.Size = New System.Drawing.Size(217, 20)
        Me.EXportCombo.TabIndex = 0
        '
        'GroupControl3
        '
        Me.GroupControl3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl3.Controls.Add(Me.SplitContainer5)
        Me.GroupControl3.GroupStyle = DevExpress.Utils.GroupStyle.Card
        Me.GroupControl3.Location = New System.Drawing.Point(4, 0)
        Me.GroupControl3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupControl3.Name = "GroupControl3"
        Me.GroupControl3.Size = New System.Drawing.Size(289, 616)
        Me.GroupControl3.TabIndex = 0
        Me.GroupControl3.Text = "选择视图/图纸"
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.IsSplitterFixed = True
        Me.SplitContainer5.Location = New System.Drawing.Point(2, 21)
        Me.SplitContainer5.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer5.Name = "SplitContainer5"
        Me.SplitContainer5.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.ComboBoxEdit2)
        Me.SplitContainer5.Panel1.Controls.Add(Me.LabelControl2)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.TreeList1)
        Me.SplitContainer5.Size = New System.Drawing.Size(285, 593)
        Me.SplitContainer5.SplitterDistance = 36
        Me.SplitContainer5.TabIndex = 0
        '
        'ComboBoxEdit2
        '
        Me.ComboBoxEdit2.EditValue = "仅当前视图/图纸"
        Me.ComboBoxEdit2.Location = New System.Drawing.Point(85, 8)
        Me.ComboBoxEdit2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ComboBoxEdit2.Name = "ComboBoxEdit2"
        Me.ComboBoxEdit2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit2.Properties.DropDownRows = 4
        Me.ComboBoxEdit2.Properties.Items.AddRange(New Object() {"仅当前视图/图纸", "模型中的图纸", "模型中的视图", "模型中的图纸和视图"})
        Me.ComboBoxEdit2.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboBoxEdit2.Size = New System.Drawing.Size(193, 20)
        Me.ComboBoxEdit2.TabIndex = 1
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(13, 12)
        Me.LabelControl2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(72, 14)
        Me.LabelControl2.TabIndex = 0
        Me.LabelControl2.Text = "按列表显示："
        '
        'TreeList1
        '
        Me.TreeList1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeList1.Appearance.FocusedCell.BackColor = System.Drawing.Color.DodgerBlue
        Me.TreeList1.Appearance.FocusedCell.Options.UseBackColor = True
        Me.TreeList1.Appearance.FocusedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.TreeList1.Appearance.FocusedRow.Options.UseBackColor = True
        Me.TreeList1.Appearance.SelectedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.TreeList1.Appearance.SelectedRow.Options.UseBackColor = True
        Me.TreeList1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.TreeList1.Location = New System.Drawing.Point(2, 3)
        Me.TreeList1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TreeList1.Name = "TreeList1"
        Me.TreeList1.OptionsSelection.MultiSelect = True
        Me.TreeList1.OptionsView.ShowIndicator = False
        Me.TreeList1.Size = New System.Drawing.Size(279, 546)
        Me.TreeList1.TabIndex = 1
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        Me.TreeListColumn1.Width = 74
        '
        'ExportS
        '
        Me.ExportS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExportS.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.ExportS.Location = New System.Drawing.Point(225, 41)
        Me.ExportS.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ExportS.Name = "ExportS"
        Me.ExportS.Size = New System.Drawing.Size(65, 23)
        Me.ExportS.TabIndex = 7
        Me.ExportS.Text = "导出图纸"
        '
        'OverView
        '
        Me.OverView.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.OverView.Location = New System.Drawing.Point(6, 41)
        Me.OverView.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.OverView.Name = "OverView"
        Me.OverView.Size = New System.Drawing.Size(65, 23)
        Me.OverView.TabIndex = 6
        Me.OverView.Text = "预览》"
        '
        'ClearAll
        '
        Me.ClearAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearAll.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.ClearAll.Location = New System.Drawing.Point(225, 12)
        Me.ClearAll.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ClearAll.Name = "ClearAll"
        Me.ClearAll.Size = New System.Drawing.Size(65, 23)
        Me.ClearAll.TabIndex = 5
        Me.ClearAll.Text = "全不选"
        '
        'selectAll
        '
        Me.selectAll.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.selectAll.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.selectAll.Location = New System.Drawing.Point(152, 12)
        Me.selectAll.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.selectAll.Name = "selectAll"
        Me.selectAll.Size = New System.Drawing.Size(65, 23)
        Me.selectAll.TabIndex = 4
        Me.selectAll.Text = "全选"
        '
        'shrink
        '
        Me.shrink.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.shrink.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.shrink.Location = New System.Drawing.Point(79, 12)
        Me.shrink.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.shrink.Name = "shrink"
        Me.shrink.Size = New System.Drawing.Size(65, 23)
        Me.shrink.TabIndex = 3
        Me.shrink.Text = "收缩"
        '
        'expand
        '
        Me.expand.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.expand.Location = New System.Drawing.Point(6, 12)
        Me.expand.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.expand.Name = "expand"
        Me.expand.Size = New System.Drawing.Size(65, 23)
        Me.expand.TabIndex = 2
        Me.expand.Text = "展开"
        '
        'ExportSheet
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1134, 761)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "ExportSheet"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导出图纸"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        CType(Me.EXportCombo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl3.ResumeLayout(False)
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel1.PerformLayout()
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer5.ResumeLayout(False)
        CType(Me.ComboBoxEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents SheetName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ElementHost1 As System.Windows.Forms.Integration.ElementHost
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents EXportCombo As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents SplitContainer5 As System.Windows.Forms.SplitContainer
    Friend WithEvents ComboBoxEdit2 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ExportS As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents OverView As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ClearAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents selectAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents shrink As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents expand As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TreeList1 As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
