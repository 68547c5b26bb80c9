<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SheetCatalogue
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
        Me.ReplaceValue = New DevExpress.XtraEditors.SimpleButton()
        Me.RecognizeBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.RevitBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.LinkCadBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.SheetGrid = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.SimpleButton2 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.Replace = New DevExpress.XtraEditors.SimpleButton()
        Me.RefreshCata = New DevExpress.XtraEditors.SimpleButton()
        Me.GenerateDrawing = New DevExpress.XtraEditors.SimpleButton()
        Me.HeaderSet = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SheetGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.ReplaceValue)
        Me.SplitContainer1.Panel1.Controls.Add(Me.RecognizeBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.RevitBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.LinkCadBtn)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(564, 371)
        Me.SplitContainer1.SplitterDistance = 39
        Me.SplitContainer1.TabIndex = 0
        '
        'ReplaceValue
        '
        Me.ReplaceValue.Location = New System.Drawing.Point(430, 9)
        Me.ReplaceValue.Name = "ReplaceValue"
        Me.ReplaceValue.Size = New System.Drawing.Size(130, 23)
        Me.ReplaceValue.TabIndex = 3
        Me.ReplaceValue.Text = "查找替换"
        '
        'RecognizeBtn
        '
        Me.RecognizeBtn.Location = New System.Drawing.Point(290, 9)
        Me.RecognizeBtn.Name = "RecognizeBtn"
        Me.RecognizeBtn.Size = New System.Drawing.Size(130, 23)
        Me.RecognizeBtn.TabIndex = 2
        Me.RecognizeBtn.Text = "识别目录图框"
        '
        'RevitBtn
        '
        Me.RevitBtn.Location = New System.Drawing.Point(150, 9)
        Me.RevitBtn.Name = "RevitBtn"
        Me.RevitBtn.Size = New System.Drawing.Size(130, 23)
        Me.RevitBtn.TabIndex = 1
        Me.RevitBtn.Text = "插入REVIT族目录图框"
        '
        'LinkCadBtn
        '
        Me.LinkCadBtn.Location = New System.Drawing.Point(10, 9)
        Me.LinkCadBtn.Name = "LinkCadBtn"
        Me.LinkCadBtn.Size = New System.Drawing.Size(130, 23)
        Me.LinkCadBtn.TabIndex = 0
        Me.LinkCadBtn.Text = "插入链接CAD目录图框"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SimpleButton2)
        Me.SplitContainer2.Panel2.Controls.Add(Me.SimpleButton1)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Replace)
        Me.SplitContainer2.Panel2.Controls.Add(Me.RefreshCata)
        Me.SplitContainer2.Panel2.Controls.Add(Me.GenerateDrawing)
        Me.SplitContainer2.Panel2.Controls.Add(Me.HeaderSet)
        Me.SplitContainer2.Size = New System.Drawing.Size(564, 328)
        Me.SplitContainer2.SplitterDistance = 279
        Me.SplitContainer2.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.GridControl1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(550, 269)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "图纸选择：（通过勾选添加编入目录的图纸）"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(3, 17)
        Me.GridControl1.MainView = Me.SheetGrid
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.CheckEdit})
        Me.GridControl1.Size = New System.Drawing.Size(544, 249)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.SheetGrid})
        '
        'SheetGrid
        '
        Me.SheetGrid.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.SheetGrid.Appearance.HeaderPanel.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.SheetGrid.ColumnPanelRowHeight = 34
        Me.SheetGrid.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2})
        Me.SheetGrid.GridControl = Me.GridControl1
        Me.SheetGrid.Name = "SheetGrid"
        Me.SheetGrid.OptionsSelection.MultiSelect = True
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "图纸ID"
        Me.GridColumn1.FieldName = "SheetId"
        Me.GridColumn1.Name = "GridColumn1"
        '
        'GridColumn2
        '
        Me.GridColumn2.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn2.Caption = "选择"
        Me.GridColumn2.ColumnEdit = Me.CheckEdit
        Me.GridColumn2.FieldName = "SelectBox"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.UnboundType = DevExpress.Data.UnboundColumnType.[Boolean]
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 0
        '
        'CheckEdit
        '
        Me.CheckEdit.Name = "CheckEdit"
        Me.CheckEdit.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        Me.CheckEdit.ValueChecked = "True"
        Me.CheckEdit.ValueUnchecked = "False"
        '
        'SimpleButton2
        '
        Me.SimpleButton2.Location = New System.Drawing.Point(105, 10)
        Me.SimpleButton2.Name = "SimpleButton2"
        Me.SimpleButton2.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButton2.TabIndex = 8
        Me.SimpleButton2.Text = "全不选"
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Location = New System.Drawing.Point(12, 10)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButton1.TabIndex = 7
        Me.SimpleButton1.Text = "全选"
        '
        'Replace
        '
        Me.Replace.Location = New System.Drawing.Point(477, 10)
        Me.Replace.Name = "Replace"
        Me.Replace.Size = New System.Drawing.Size(75, 23)
        Me.Replace.TabIndex = 6
        Me.Replace.Text = "取消"
        '
        'RefreshCata
        '
        Me.RefreshCata.Location = New System.Drawing.Point(384, 10)
        Me.RefreshCata.Name = "RefreshCata"
        Me.RefreshCata.Size = New System.Drawing.Size(75, 23)
        Me.RefreshCata.TabIndex = 5
        Me.RefreshCata.Text = "更新目录"
        '
        'GenerateDrawing
        '
        Me.GenerateDrawing.Location = New System.Drawing.Point(291, 10)
        Me.GenerateDrawing.Name = "GenerateDrawing"
        Me.GenerateDrawing.Size = New System.Drawing.Size(75, 23)
        Me.GenerateDrawing.TabIndex = 4
        Me.GenerateDrawing.Text = "生成目录"
        '
        'HeaderSet
        '
        Me.HeaderSet.Location = New System.Drawing.Point(198, 10)
        Me.HeaderSet.Name = "HeaderSet"
        Me.HeaderSet.Size = New System.Drawing.Size(75, 23)
        Me.HeaderSet.TabIndex = 3
        Me.HeaderSet.Text = "表头设置"
        '
        'SheetCatalogue
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(564, 371)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.MinimumSize = New System.Drawing.Size(580, 410)
        Me.Name = "SheetCatalogue"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "生成目录"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SheetGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents RecognizeBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents RevitBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LinkCadBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents SheetGrid As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents Replace As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents RefreshCata As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GenerateDrawing As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents HeaderSet As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents ReplaceValue As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton2 As DevExpress.XtraEditors.SimpleButton
End Class
