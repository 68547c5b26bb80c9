<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SumConditionDisplayNameForm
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
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.tvwCondition = New RaldaZa.NetExtension.ControlEx.TreeViewEx()
        Me.btnCannel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.gcProperty = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ribeProperty = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.gvwProperty = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcPropertyButton = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rtbDisplayValue = New System.Windows.Forms.RichTextBox()
        Me.gcSumCondition = New DevExpress.XtraGrid.GridControl()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ribtSumConditionValue = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.gvwSumConditionValue = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcSumConditionValue = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        CType(Me.gcProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ribeProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.gcSumCondition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ribtSumConditionValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwSumConditionValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 26.05042!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 73.94958!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 85.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 82.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.tvwCondition, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnCannel, 3, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnOk, 2, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(644, 361)
        Me.TableLayoutPanel2.TabIndex = 27
        '
        'tvwCondition
        '
        Me.tvwCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwCondition.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.tvwCondition.HideSelection = False
        Me.tvwCondition.IsRaiseDoubleClick = True
        Me.tvwCondition.IsSelectNodeOnRightClick = False
        Me.tvwCondition.Location = New System.Drawing.Point(3, 3)
        Me.tvwCondition.Name = "tvwCondition"
        Me.tvwCondition.Size = New System.Drawing.Size(118, 326)
        Me.tvwCondition.TabIndex = 16
        '
        'btnCannel
        '
        Me.btnCannel.Location = New System.Drawing.Point(564, 335)
        Me.btnCannel.Name = "btnCannel"
        Me.btnCannel.Size = New System.Drawing.Size(75, 23)
        Me.btnCannel.TabIndex = 29
        Me.btnCannel.Text = "取消"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(479, 335)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 28
        Me.btnOk.Text = "确认"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel3)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(508, 229)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "请点击下列选项按钮添加到汇总条件之中"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.gcSumCondition, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.gcProperty, 0, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 17)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(502, 209)
        Me.TableLayoutPanel3.TabIndex = 1
        '
        'gcProperty
        '
        Me.gcProperty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcProperty.Location = New System.Drawing.Point(3, 3)
        Me.gcProperty.MainView = Me.gvwProperty
        Me.gcProperty.Name = "gcProperty"
        Me.gcProperty.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ribeProperty})
        Me.gcProperty.Size = New System.Drawing.Size(245, 203)
        Me.gcProperty.TabIndex = 0
        Me.gcProperty.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwProperty, Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.gcProperty
        Me.GridView1.Name = "GridView1"
        '
        'ribeProperty
        '
        Me.ribeProperty.AutoHeight = False
        Me.ribeProperty.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ribeProperty.Name = "ribeProperty"
        '
        'gvwProperty
        '
        Me.gvwProperty.ActiveFilterEnabled = False
        Me.gvwProperty.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcPropertyButton})
        Me.gvwProperty.GridControl = Me.gcProperty
        Me.gvwProperty.Name = "gvwProperty"
        Me.gvwProperty.OptionsView.ShowGroupPanel = False
        Me.gvwProperty.OptionsView.ShowIndicator = False
        '
        'gcPropertyButton
        '
        Me.gcPropertyButton.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.gcPropertyButton.AppearanceHeader.Options.UseFont = True
        Me.gcPropertyButton.Caption = "汇总属性"
        Me.gcPropertyButton.ColumnEdit = Me.ribeProperty
        Me.gcPropertyButton.FieldName = "SumComditionProPerty"
        Me.gcPropertyButton.Name = "gcPropertyButton"
        Me.gcPropertyButton.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gcPropertyButton.OptionsFilter.AllowAutoFilter = False
        Me.gcPropertyButton.OptionsFilter.AllowFilter = False
        Me.gcPropertyButton.Visible = True
        Me.gcPropertyButton.VisibleIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rtbDisplayValue)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(3, 238)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(508, 85)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "汇总显示"
        '
        'rtbDisplayValue
        '
        Me.rtbDisplayValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbDisplayValue.Location = New System.Drawing.Point(3, 17)
        Me.rtbDisplayValue.Name = "rtbDisplayValue"
        Me.rtbDisplayValue.Size = New System.Drawing.Size(502, 65)
        Me.rtbDisplayValue.TabIndex = 0
        Me.rtbDisplayValue.Text = ""
        '
        'gcSumCondition
        '
        Me.gcSumCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcSumCondition.Location = New System.Drawing.Point(254, 3)
        Me.gcSumCondition.MainView = Me.gvwSumConditionValue
        Me.gcSumCondition.Name = "gcSumCondition"
        Me.gcSumCondition.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ribtSumConditionValue})
        Me.gcSumCondition.Size = New System.Drawing.Size(245, 203)
        Me.gcSumCondition.TabIndex = 0
        Me.gcSumCondition.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwSumConditionValue, Me.GridView2})
        '
        'GridView2
        '
        Me.GridView2.GridControl = Me.gcSumCondition
        Me.GridView2.Name = "GridView2"
        '
        'ribtSumConditionValue
        '
        Me.ribtSumConditionValue.AutoHeight = False
        Me.ribtSumConditionValue.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ribtSumConditionValue.Name = "ribtSumConditionValue"
        '
        'gvwSumConditionValue
        '
        Me.gvwSumConditionValue.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcSumConditionValue})
        Me.gvwSumConditionValue.GridControl = Me.gcSumCondition
        Me.gvwSumConditionValue.Name = "gvwSumConditionValue"
        Me.gvwSumConditionValue.OptionsView.ShowGroupPanel = False
        Me.gvwSumConditionValue.OptionsView.ShowIndicator = False
        '
        'gcSumConditionValue
        '
        Me.gcSumConditionValue.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.gcSumConditionValue.AppearanceHeader.Options.UseFont = True
        Me.gcSumConditionValue.Caption = "汇总条件"
        Me.gcSumConditionValue.ColumnEdit = Me.ribtSumConditionValue
        Me.gcSumConditionValue.FieldName = "SumComditionProPerty"
        Me.gcSumConditionValue.Name = "gcSumConditionValue"
        Me.gcSumConditionValue.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gcSumConditionValue.OptionsFilter.AllowAutoFilter = False
        Me.gcSumConditionValue.OptionsFilter.AllowFilter = False
        Me.gcSumConditionValue.Visible = True
        Me.gcSumConditionValue.VisibleIndex = 0
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel2.SetColumnSpan(Me.TableLayoutPanel1, 3)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox2, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(127, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 72.08589!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 27.91411!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(514, 326)
        Me.TableLayoutPanel1.TabIndex = 26
        '
        'SumConditionDisplayNameForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(644, 361)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SumConditionDisplayNameForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "名称设置"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        CType(Me.gcProperty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ribeProperty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwProperty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.gcSumCondition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ribtSumConditionValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwSumConditionValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tvwCondition As RaldaZa.NetExtension.ControlEx.TreeViewEx
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCannel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents gcSumCondition As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwSumConditionValue As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcSumConditionValue As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ribtSumConditionValue As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcProperty As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwProperty As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcPropertyButton As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ribeProperty As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rtbDisplayValue As System.Windows.Forms.RichTextBox
End Class
