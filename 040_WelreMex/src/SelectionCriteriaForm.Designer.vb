<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectionCriteriaForm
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.SelectionCriteriaGrd = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.diatypeBtnEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.supportTypeiCom = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.supportCriBtnEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ApplyBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.DelBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.CopyBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.DownBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.ReSetBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.UpBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.newBtn = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SelectionCriteriaGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.diatypeBtnEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.supportTypeiCom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.supportCriBtnEdit, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.GridControl1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ApplyBtn)
        Me.SplitContainer1.Panel2.Controls.Add(Me.DelBtn)
        Me.SplitContainer1.Panel2.Controls.Add(Me.CopyBtn)
        Me.SplitContainer1.Panel2.Controls.Add(Me.DownBtn)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ReSetBtn)
        Me.SplitContainer1.Panel2.Controls.Add(Me.UpBtn)
        Me.SplitContainer1.Panel2.Controls.Add(Me.newBtn)
        Me.SplitContainer1.Size = New System.Drawing.Size(800, 450)
        Me.SplitContainer1.SplitterDistance = 384
        Me.SplitContainer1.TabIndex = 0
        '
        'GridControl1
        '
        Me.GridControl1.Location = New System.Drawing.Point(12, 7)
        Me.GridControl1.MainView = Me.SelectionCriteriaGrd
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.diatypeBtnEdit, Me.supportCriBtnEdit, Me.supportTypeiCom})
        Me.GridControl1.Size = New System.Drawing.Size(776, 372)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.SelectionCriteriaGrd})
        '
        'SelectionCriteriaGrd
        '
        Me.SelectionCriteriaGrd.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5})
        Me.SelectionCriteriaGrd.GridControl = Me.GridControl1
        Me.SelectionCriteriaGrd.Name = "SelectionCriteriaGrd"
        Me.SelectionCriteriaGrd.OptionsCustomization.AllowFilter = False
        Me.SelectionCriteriaGrd.OptionsMenu.EnableColumnMenu = False
        Me.SelectionCriteriaGrd.OptionsMenu.EnableFooterMenu = False
        Me.SelectionCriteriaGrd.OptionsMenu.EnableGroupPanelMenu = False
        Me.SelectionCriteriaGrd.OptionsMenu.ShowGroupSortSummaryItems = False
        Me.SelectionCriteriaGrd.OptionsView.ShowGroupPanel = False
        Me.SelectionCriteriaGrd.OptionsView.ShowIndicator = False
        Me.SelectionCriteriaGrd.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn1, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "序号"
        Me.GridColumn1.FieldName = "SequenceNumber"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.Width = 136
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "管径型号"
        Me.GridColumn2.ColumnEdit = Me.diatypeBtnEdit
        Me.GridColumn2.FieldName = "PipeDiameterModel"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 0
        Me.GridColumn2.Width = 332
        '
        'diatypeBtnEdit
        '
        Me.diatypeBtnEdit.AutoHeight = False
        Me.diatypeBtnEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.diatypeBtnEdit.Name = "diatypeBtnEdit"
        Me.diatypeBtnEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "支吊架类型"
        Me.GridColumn3.ColumnEdit = Me.supportTypeiCom
        Me.GridColumn3.FieldName = "SupportType"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 1
        Me.GridColumn3.Width = 146
        '
        'supportTypeiCom
        '
        Me.supportTypeiCom.AutoHeight = False
        Me.supportTypeiCom.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.supportTypeiCom.Name = "supportTypeiCom"
        Me.supportTypeiCom.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "支吊架规格"
        Me.GridColumn4.ColumnEdit = Me.supportCriBtnEdit
        Me.GridColumn4.FieldName = "SupportSpecification"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 2
        Me.GridColumn4.Width = 147
        '
        'supportCriBtnEdit
        '
        Me.supportCriBtnEdit.AutoHeight = False
        Me.supportCriBtnEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.supportCriBtnEdit.Name = "supportCriBtnEdit"
        Me.supportCriBtnEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "支架管边间距(mm)"
        Me.GridColumn5.FieldName = "SupportPipeEdgeDistance"
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 3
        Me.GridColumn5.Width = 149
        '
        'ApplyBtn
        '
        Me.ApplyBtn.Location = New System.Drawing.Point(728, 15)
        Me.ApplyBtn.Name = "ApplyBtn"
        Me.ApplyBtn.Size = New System.Drawing.Size(60, 23)
        Me.ApplyBtn.TabIndex = 7
        Me.ApplyBtn.Text = "应用"
        '
        'DelBtn
        '
        Me.DelBtn.Location = New System.Drawing.Point(83, 15)
        Me.DelBtn.Name = "DelBtn"
        Me.DelBtn.Size = New System.Drawing.Size(60, 23)
        Me.DelBtn.TabIndex = 6
        Me.DelBtn.Text = "删除"
        '
        'CopyBtn
        '
        Me.CopyBtn.Location = New System.Drawing.Point(154, 15)
        Me.CopyBtn.Name = "CopyBtn"
        Me.CopyBtn.Size = New System.Drawing.Size(60, 23)
        Me.CopyBtn.TabIndex = 5
        Me.CopyBtn.Text = "复制"
        '
        'DownBtn
        '
        Me.DownBtn.Location = New System.Drawing.Point(367, 15)
        Me.DownBtn.Name = "DownBtn"
        Me.DownBtn.Size = New System.Drawing.Size(60, 23)
        Me.DownBtn.TabIndex = 3
        Me.DownBtn.Text = "下移"
        '
        'ReSetBtn
        '
        Me.ReSetBtn.Location = New System.Drawing.Point(225, 15)
        Me.ReSetBtn.Name = "ReSetBtn"
        Me.ReSetBtn.Size = New System.Drawing.Size(60, 23)
        Me.ReSetBtn.TabIndex = 2
        Me.ReSetBtn.Text = "重置"
        '
        'UpBtn
        '
        Me.UpBtn.Location = New System.Drawing.Point(296, 15)
        Me.UpBtn.Name = "UpBtn"
        Me.UpBtn.Size = New System.Drawing.Size(60, 23)
        Me.UpBtn.TabIndex = 1
        Me.UpBtn.Text = "上移"
        '
        'newBtn
        '
        Me.newBtn.Location = New System.Drawing.Point(12, 15)
        Me.newBtn.Name = "newBtn"
        Me.newBtn.Size = New System.Drawing.Size(60, 23)
        Me.newBtn.TabIndex = 0
        Me.newBtn.Text = "新增"
        '
        'SelectionCriteriaForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectionCriteriaForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "选型规范"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SelectionCriteriaGrd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.diatypeBtnEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.supportTypeiCom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.supportCriBtnEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents SelectionCriteriaGrd As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ApplyBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents DelBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents CopyBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents DownBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ReSetBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents UpBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents newBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents diatypeBtnEdit As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents supportTypeiCom As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents supportCriBtnEdit As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
End Class
