<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class HeaderSet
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.upTop = New DevExpress.XtraEditors.SimpleButton()
        Me.downBottom = New DevExpress.XtraEditors.SimpleButton()
        Me.newBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.UpBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.delBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.DownBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MaxRow = New DevExpress.XtraEditors.TextEdit()
        Me.ColumnHeight = New DevExpress.XtraEditors.TextEdit()
        Me.TextSize = New DevExpress.XtraEditors.TextEdit()
        Me.FontStyleCom = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SimpleButton3 = New DevExpress.XtraEditors.SimpleButton()
        Me.Confirm = New DevExpress.XtraEditors.SimpleButton()
        Me.Apply = New DevExpress.XtraEditors.SimpleButton()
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
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxRow.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnHeight.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextSize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FontStyleCom.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.upTop)
        Me.SplitContainer1.Panel1.Controls.Add(Me.downBottom)
        Me.SplitContainer1.Panel1.Controls.Add(Me.newBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.UpBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.delBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DownBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupControl1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.SimpleButton3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Confirm)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Apply)
        Me.SplitContainer1.Size = New System.Drawing.Size(412, 491)
        Me.SplitContainer1.SplitterDistance = 438
        Me.SplitContainer1.TabIndex = 0
        '
        'upTop
        '
        Me.upTop.Location = New System.Drawing.Point(245, 12)
        Me.upTop.Name = "upTop"
        Me.upTop.Size = New System.Drawing.Size(50, 23)
        Me.upTop.TabIndex = 8
        Me.upTop.Text = "置顶"
        '
        'downBottom
        '
        Me.downBottom.Location = New System.Drawing.Point(303, 12)
        Me.downBottom.Name = "downBottom"
        Me.downBottom.Size = New System.Drawing.Size(50, 23)
        Me.downBottom.TabIndex = 7
        Me.downBottom.Text = "置底"
        '
        'newBtn
        '
        Me.newBtn.Location = New System.Drawing.Point(13, 12)
        Me.newBtn.Name = "newBtn"
        Me.newBtn.Size = New System.Drawing.Size(50, 23)
        Me.newBtn.TabIndex = 6
        Me.newBtn.Text = "新增"
        '
        'UpBtn
        '
        Me.UpBtn.Location = New System.Drawing.Point(129, 12)
        Me.UpBtn.Name = "UpBtn"
        Me.UpBtn.Size = New System.Drawing.Size(50, 23)
        Me.UpBtn.TabIndex = 4
        Me.UpBtn.Text = "上移"
        '
        'delBtn
        '
        Me.delBtn.Location = New System.Drawing.Point(71, 12)
        Me.delBtn.Name = "delBtn"
        Me.delBtn.Size = New System.Drawing.Size(50, 23)
        Me.delBtn.TabIndex = 5
        Me.delBtn.Text = "删除"
        '
        'DownBtn
        '
        Me.DownBtn.Location = New System.Drawing.Point(187, 12)
        Me.DownBtn.Name = "DownBtn"
        Me.DownBtn.Size = New System.Drawing.Size(50, 23)
        Me.DownBtn.TabIndex = 3
        Me.DownBtn.Text = "下移"
        '
        'GroupControl1
        '
        Me.GroupControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupControl1.Controls.Add(Me.SplitContainer2)
        Me.GroupControl1.GroupStyle = DevExpress.Utils.GroupStyle.Title
        Me.GroupControl1.Location = New System.Drawing.Point(12, 42)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(388, 393)
        Me.GroupControl1.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(2, 21)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GridControl1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.MaxRow)
        Me.SplitContainer2.Panel2.Controls.Add(Me.ColumnHeight)
        Me.SplitContainer2.Panel2.Controls.Add(Me.TextSize)
        Me.SplitContainer2.Panel2.Controls.Add(Me.FontStyleCom)
        Me.SplitContainer2.Panel2.Controls.Add(Me.LabelControl4)
        Me.SplitContainer2.Panel2.Controls.Add(Me.LabelControl3)
        Me.SplitContainer2.Panel2.Controls.Add(Me.LabelControl2)
        Me.SplitContainer2.Panel2.Controls.Add(Me.LabelControl1)
        Me.SplitContainer2.Size = New System.Drawing.Size(384, 370)
        Me.SplitContainer2.SplitterDistance = 281
        Me.SplitContainer2.TabIndex = 0
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GridControl1.Location = New System.Drawing.Point(3, 3)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ComboBox})
        Me.GridControl1.Size = New System.Drawing.Size(378, 275)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn5, Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ColumnHeaderAutoHeight = DevExpress.Utils.DefaultBoolean.[True]
        Me.GridView1.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn5, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "order"
        Me.GridColumn5.FieldName = "OrderId"
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[True]
        Me.GridColumn5.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "目录表头"
        Me.GridColumn1.FieldName = "CataHeader"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        Me.GridColumn1.Width = 83
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "对应的图框信息"
        Me.GridColumn2.ColumnEdit = Me.ComboBox
        Me.GridColumn2.FieldName = "TitleMessage"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        Me.GridColumn2.Width = 128
        '
        'ComboBox
        '
        Me.ComboBox.AutoHeight = False
        Me.ComboBox.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox.Items.AddRange(New Object() {"图别", "图号", "图纸编号", "图纸名称", "图纸发布日期", "图框大小"})
        Me.ComboBox.Name = "ComboBox"
        Me.ComboBox.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "列宽(mm)"
        Me.GridColumn3.FieldName = "ColumnWidth"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 2
        Me.GridColumn3.Width = 39
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "宽度比例"
        Me.GridColumn4.FieldName = "WidthScale"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 3
        Me.GridColumn4.Width = 68
        '
        'MaxRow
        '
        Me.MaxRow.EditValue = "20"
        Me.MaxRow.Location = New System.Drawing.Point(297, 45)
        Me.MaxRow.Name = "MaxRow"
        Me.MaxRow.Size = New System.Drawing.Size(43, 20)
        Me.MaxRow.TabIndex = 7
        '
        'ColumnHeight
        '
        Me.ColumnHeight.EditValue = "800"
        Me.ColumnHeight.Location = New System.Drawing.Point(267, 13)
        Me.ColumnHeight.Name = "ColumnHeight"
        Me.ColumnHeight.Size = New System.Drawing.Size(73, 20)
        Me.ColumnHeight.TabIndex = 6
        '
        'TextSize
        '
        Me.TextSize.EditValue = "3.5"
        Me.TextSize.Location = New System.Drawing.Point(94, 43)
        Me.TextSize.Name = "TextSize"
        Me.TextSize.Size = New System.Drawing.Size(73, 20)
        Me.TextSize.TabIndex = 5
        '
        'FontStyleCom
        '
        Me.FontStyleCom.Location = New System.Drawing.Point(94, 11)
        Me.FontStyleCom.Name = "FontStyleCom"
        Me.FontStyleCom.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.FontStyleCom.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.FontStyleCom.Size = New System.Drawing.Size(73, 20)
        Me.FontStyleCom.TabIndex = 4
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(15, 45)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(60, 14)
        Me.LabelControl4.TabIndex = 3
        Me.LabelControl4.Text = "文字大小："
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(188, 14)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(66, 14)
        Me.LabelControl3.TabIndex = 2
        Me.LabelControl3.Text = "列高(mm)："
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(188, 45)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(108, 14)
        Me.LabelControl2.TabIndex = 1
        Me.LabelControl2.Text = "每页目录最大行数："
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(15, 14)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(60, 14)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "文字样式："
        '
        'Label1
        '
        Me.Label1.AutoEllipsis = True
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(173, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "提示：表头变化需重新生成目录"
        '
        'SimpleButton3
        '
        Me.SimpleButton3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SimpleButton3.Location = New System.Drawing.Point(332, 10)
        Me.SimpleButton3.Name = "SimpleButton3"
        Me.SimpleButton3.Size = New System.Drawing.Size(50, 23)
        Me.SimpleButton3.TabIndex = 2
        Me.SimpleButton3.Text = "取消"
        '
        'Confirm
        '
        Me.Confirm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Confirm.Location = New System.Drawing.Point(275, 10)
        Me.Confirm.Name = "Confirm"
        Me.Confirm.Size = New System.Drawing.Size(50, 23)
        Me.Confirm.TabIndex = 1
        Me.Confirm.Text = "确定"
        '
        'Apply
        '
        Me.Apply.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Apply.Location = New System.Drawing.Point(218, 10)
        Me.Apply.Name = "Apply"
        Me.Apply.Size = New System.Drawing.Size(50, 23)
        Me.Apply.TabIndex = 0
        Me.Apply.Text = "应用"
        '
        'HeaderSet
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(412, 491)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.Name = "HeaderSet"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "表头设置"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxRow.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnHeight.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextSize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FontStyleCom.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents SimpleButton3 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Confirm As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Apply As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MaxRow As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ColumnHeight As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextSize As DevExpress.XtraEditors.TextEdit
    Friend WithEvents FontStyleCom As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ComboBox As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents UpBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents DownBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents delBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents upTop As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents downBottom As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents newBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label1 As Label
End Class
