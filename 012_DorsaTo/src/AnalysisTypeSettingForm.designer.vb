<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnalysisTypeSettingForm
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
        Me.tvwCompontype = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.gcAnalysisType = New DevExpress.XtraGrid.GridControl()
        Me.gvwAnalysisType = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcRule = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ricboRule = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gdcKeyWord = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.btnSelectAll = New DevExpress.XtraEditors.SimpleButton()
        Me.btnUnselectAll = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.btnDelete = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupBox1.SuspendLayout()
        CType(Me.tvwCompontype, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.gcAnalysisType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwAnalysisType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricboRule, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tvwCompontype)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(180, 331)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "选择参与分析的类别"
        '
        'tvwCompontype
        '
        Me.tvwCompontype.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.tvwCompontype.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwCompontype.Location = New System.Drawing.Point(3, 17)
        Me.tvwCompontype.LookAndFeel.UseDefaultLookAndFeel = False
        Me.tvwCompontype.LookAndFeel.UseWindowsXPTheme = True
        Me.tvwCompontype.Name = "tvwCompontype"
        Me.tvwCompontype.OptionsBehavior.Editable = False
        Me.tvwCompontype.OptionsBehavior.ReadOnly = True
        Me.tvwCompontype.OptionsFilter.AllowFilterEditor = False
        Me.tvwCompontype.OptionsView.ShowCheckBoxes = True
        Me.tvwCompontype.OptionsView.ShowColumns = False
        Me.tvwCompontype.OptionsView.ShowIndicator = False
        Me.tvwCompontype.OptionsView.ShowRoot = False
        Me.tvwCompontype.Size = New System.Drawing.Size(174, 311)
        Me.tvwCompontype.TabIndex = 0
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "选择参与分析的类别"
        Me.TreeListColumn1.FieldName = "选择参与分析的类别"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.OptionsColumn.AllowMove = False
        Me.TreeListColumn1.OptionsColumn.ReadOnly = True
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.gcAnalysisType)
        Me.GroupBox2.Location = New System.Drawing.Point(185, 7)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(412, 328)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "关键字设置不参与分析的构件"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 297)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(353, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "说明：关键字设置不参与分析的构件不受选择参与分析的类别影响"
        '
        'gcAnalysisType
        '
        Me.gcAnalysisType.Location = New System.Drawing.Point(6, 20)
        Me.gcAnalysisType.MainView = Me.gvwAnalysisType
        Me.gcAnalysisType.Name = "gcAnalysisType"
        Me.gcAnalysisType.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ricboRule, Me.RepositoryItemTextEdit1})
        Me.gcAnalysisType.Size = New System.Drawing.Size(412, 270)
        Me.gcAnalysisType.TabIndex = 0
        Me.gcAnalysisType.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwAnalysisType})
        '
        'gvwAnalysisType
        '
        Me.gvwAnalysisType.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcRule, Me.gdcKeyWord})
        Me.gvwAnalysisType.GridControl = Me.gcAnalysisType
        Me.gvwAnalysisType.IndicatorWidth = 30
        Me.gvwAnalysisType.Name = "gvwAnalysisType"
        Me.gvwAnalysisType.OptionsCustomization.AllowColumnMoving = False
        Me.gvwAnalysisType.OptionsCustomization.AllowFilter = False
        Me.gvwAnalysisType.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.gvwAnalysisType.OptionsView.ShowGroupPanel = False
        '
        'gdcRule
        '
        Me.gdcRule.Caption = "规则"
        Me.gdcRule.ColumnEdit = Me.ricboRule
        Me.gdcRule.FieldName = "RuleSetting"
        Me.gdcRule.Name = "gdcRule"
        Me.gdcRule.Visible = True
        Me.gdcRule.VisibleIndex = 0
        Me.gdcRule.Width = 147
        '
        'ricboRule
        '
        Me.ricboRule.AutoHeight = False
        Me.ricboRule.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricboRule.Items.AddRange(New Object() {"族名称包含", "族名称等于", "族类型名称包含", "族类型名称等于"})
        Me.ricboRule.Name = "ricboRule"
        '
        'gdcKeyWord
        '
        Me.gdcKeyWord.Caption = "关键字"
        Me.gdcKeyWord.ColumnEdit = Me.RepositoryItemTextEdit1
        Me.gdcKeyWord.FieldName = "KeyWord"
        Me.gdcKeyWord.Name = "gdcKeyWord"
        Me.gdcKeyWord.Visible = True
        Me.gdcKeyWord.VisibleIndex = 1
        Me.gdcKeyWord.Width = 153
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        Me.RepositoryItemTextEdit1.NullValuePrompt = "请输入关键字名称"
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Location = New System.Drawing.Point(10, 344)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectAll.TabIndex = 3
        Me.btnSelectAll.Text = "全选"
        '
        'btnUnselectAll
        '
        Me.btnUnselectAll.Location = New System.Drawing.Point(100, 344)
        Me.btnUnselectAll.Name = "btnUnselectAll"
        Me.btnUnselectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnUnselectAll.TabIndex = 4
        Me.btnUnselectAll.Text = "全不选"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(190, 344)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.Text = "添加"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(271, 344)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 6
        Me.btnDelete.Text = "删除"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(522, 344)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = "确定"
        '
        'AnalysisTypeSettingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 372)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnUnselectAll)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AnalysisTypeSettingForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "类别设置"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.tvwCompontype, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.gcAnalysisType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwAnalysisType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricboRule, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents gcAnalysisType As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwAnalysisType As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnSelectAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnUnselectAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gdcRule As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcKeyWord As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ricboRule As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents tvwCompontype As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
