<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SumConditionEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl1 重写 Dispose，以清理组件列表。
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
        Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.btnCustom = New DevExpress.XtraEditors.SimpleButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.cbeConditionValue = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cbeLogicExpression = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cbeComponentProperty = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnAddCondition = New DevExpress.XtraEditors.SimpleButton()
        Me.gcSumCondition = New DevExpress.XtraGrid.GridControl()
        Me.gvwSumCondition = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcComponentType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ricboShowProperty = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gdcLogicExpressionType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ricboLogicExpressionType = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gdcConditionValue = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcDeleteButton = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ribtnDelete = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.tvwCondition = New RaldaZa.NetExtension.ControlEx.TreeViewEx()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.rtbDisplayValue = New System.Windows.Forms.RichTextBox()
        Me.btnConditionNameSet = New DevExpress.XtraEditors.SimpleButton()
        Me.btnDefault = New DevExpress.XtraEditors.SimpleButton()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.cbeConditionValue.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbeLogicExpression.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbeComponentProperty.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcSumCondition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwSumCondition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricboShowProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricboLogicExpressionType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ribtnDelete, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCustom
        '
        Me.btnCustom.Location = New System.Drawing.Point(3, 31)
        Me.btnCustom.Name = "btnCustom"
        Me.btnCustom.Size = New System.Drawing.Size(85, 22)
        Me.btnCustom.TabIndex = 6
        Me.btnCustom.Text = "自定义条件"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 104.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 7.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.tvwCondition, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnDefault, 1, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 71.13636!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 28.86364!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(758, 468)
        Me.TableLayoutPanel1.TabIndex = 19
        '
        'Panel2
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.Panel2, 2)
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(107, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(648, 307)
        Me.Panel2.TabIndex = 10
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(648, 307)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "汇总条件"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 133.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cbeConditionValue, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cbeLogicExpression, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cbeComponentProperty, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnCustom, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnAddCondition, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.gcSumCondition, 0, 2)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 17)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 114.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(642, 287)
        Me.TableLayoutPanel2.TabIndex = 5
        '
        'cbeConditionValue
        '
        Me.cbeConditionValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbeConditionValue.Location = New System.Drawing.Point(341, 3)
        Me.cbeConditionValue.Name = "cbeConditionValue"
        Me.cbeConditionValue.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbeConditionValue.Size = New System.Drawing.Size(163, 20)
        Me.cbeConditionValue.TabIndex = 4
        '
        'cbeLogicExpression
        '
        Me.cbeLogicExpression.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbeLogicExpression.Location = New System.Drawing.Point(172, 3)
        Me.cbeLogicExpression.Name = "cbeLogicExpression"
        Me.cbeLogicExpression.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbeLogicExpression.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.TableLayoutPanel2.SetRowSpan(Me.cbeLogicExpression, 2)
        Me.cbeLogicExpression.Size = New System.Drawing.Size(163, 20)
        Me.cbeLogicExpression.TabIndex = 3
        '
        'cbeComponentProperty
        '
        Me.cbeComponentProperty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbeComponentProperty.Location = New System.Drawing.Point(3, 3)
        Me.cbeComponentProperty.Name = "cbeComponentProperty"
        Me.cbeComponentProperty.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbeComponentProperty.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cbeComponentProperty.Size = New System.Drawing.Size(163, 20)
        Me.cbeComponentProperty.TabIndex = 2
        '
        'btnAddCondition
        '
        Me.btnAddCondition.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddCondition.Location = New System.Drawing.Point(564, 3)
        Me.btnAddCondition.Name = "btnAddCondition"
        Me.btnAddCondition.Size = New System.Drawing.Size(75, 22)
        Me.btnAddCondition.TabIndex = 5
        Me.btnAddCondition.Text = "添加"
        '
        'gcSumCondition
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.gcSumCondition, 4)
        Me.gcSumCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcSumCondition.Location = New System.Drawing.Point(3, 59)
        Me.gcSumCondition.MainView = Me.gvwSumCondition
        Me.gcSumCondition.Name = "gcSumCondition"
        Me.gcSumCondition.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ribtnDelete, Me.ricboShowProperty, Me.ricboLogicExpressionType})
        Me.gcSumCondition.Size = New System.Drawing.Size(636, 225)
        Me.gcSumCondition.TabIndex = 7
        Me.gcSumCondition.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwSumCondition})
        '
        'gvwSumCondition
        '
        Me.gvwSumCondition.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcComponentType, Me.gdcLogicExpressionType, Me.gdcConditionValue, Me.gdcDeleteButton})
        Me.gvwSumCondition.GridControl = Me.gcSumCondition
        Me.gvwSumCondition.Name = "gvwSumCondition"
        Me.gvwSumCondition.OptionsView.ShowGroupPanel = False
        Me.gvwSumCondition.OptionsView.ShowIndicator = False
        '
        'gdcComponentType
        '
        Me.gdcComponentType.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte), True)
        Me.gdcComponentType.AppearanceHeader.Options.UseFont = True
        Me.gdcComponentType.Caption = "汇总条件名称"
        Me.gdcComponentType.ColumnEdit = Me.ricboShowProperty
        Me.gdcComponentType.FieldName = "ComponentProperty"
        Me.gdcComponentType.Name = "gdcComponentType"
        Me.gdcComponentType.OptionsColumn.AllowEdit = False
        Me.gdcComponentType.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gdcComponentType.OptionsFilter.AllowAutoFilter = False
        Me.gdcComponentType.OptionsFilter.AllowFilter = False
        Me.gdcComponentType.Visible = True
        Me.gdcComponentType.VisibleIndex = 0
        Me.gdcComponentType.Width = 109
        '
        'ricboShowProperty
        '
        Me.ricboShowProperty.AutoHeight = False
        Me.ricboShowProperty.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricboShowProperty.Name = "ricboShowProperty"
        Me.ricboShowProperty.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'gdcLogicExpressionType
        '
        Me.gdcLogicExpressionType.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.gdcLogicExpressionType.AppearanceHeader.Options.UseFont = True
        Me.gdcLogicExpressionType.Caption = "条件"
        Me.gdcLogicExpressionType.ColumnEdit = Me.ricboLogicExpressionType
        Me.gdcLogicExpressionType.FieldName = "LogicExpressionType"
        Me.gdcLogicExpressionType.Name = "gdcLogicExpressionType"
        Me.gdcLogicExpressionType.OptionsColumn.AllowEdit = False
        Me.gdcLogicExpressionType.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gdcLogicExpressionType.OptionsFilter.AllowAutoFilter = False
        Me.gdcLogicExpressionType.OptionsFilter.AllowFilter = False
        Me.gdcLogicExpressionType.Visible = True
        Me.gdcLogicExpressionType.VisibleIndex = 1
        Me.gdcLogicExpressionType.Width = 76
        '
        'ricboLogicExpressionType
        '
        Me.ricboLogicExpressionType.AutoHeight = False
        Me.ricboLogicExpressionType.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricboLogicExpressionType.Name = "ricboLogicExpressionType"
        Me.ricboLogicExpressionType.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'gdcConditionValue
        '
        Me.gdcConditionValue.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.gdcConditionValue.AppearanceHeader.Options.UseFont = True
        Me.gdcConditionValue.Caption = "条件值"
        Me.gdcConditionValue.FieldName = "ConditionValue"
        Me.gdcConditionValue.Name = "gdcConditionValue"
        Me.gdcConditionValue.OptionsColumn.AllowEdit = False
        Me.gdcConditionValue.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gdcConditionValue.OptionsFilter.AllowAutoFilter = False
        Me.gdcConditionValue.OptionsFilter.AllowFilter = False
        Me.gdcConditionValue.Visible = True
        Me.gdcConditionValue.VisibleIndex = 2
        Me.gdcConditionValue.Width = 130
        '
        'gdcDeleteButton
        '
        Me.gdcDeleteButton.ColumnEdit = Me.ribtnDelete
        Me.gdcDeleteButton.Name = "gdcDeleteButton"
        Me.gdcDeleteButton.Visible = True
        Me.gdcDeleteButton.VisibleIndex = 3
        Me.gdcDeleteButton.Width = 58
        '
        'ribtnDelete
        '
        Me.ribtnDelete.AutoHeight = False
        Me.ribtnDelete.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "删除", -1, True, True, False, EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default])})
        Me.ribtnDelete.Name = "ribtnDelete"
        Me.ribtnDelete.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'tvwCondition
        '
        Me.tvwCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwCondition.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.tvwCondition.HideSelection = False
        Me.tvwCondition.Location = New System.Drawing.Point(3, 3)
        Me.tvwCondition.Name = "tvwCondition"
        Me.TableLayoutPanel1.SetRowSpan(Me.tvwCondition, 3)
        Me.tvwCondition.Size = New System.Drawing.Size(98, 462)
        Me.tvwCondition.TabIndex = 1
        '
        'Panel1
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.Panel1, 2)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(107, 316)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(648, 121)
        Me.Panel1.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel3)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(648, 121)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "汇总名称"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 82.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.rtbDisplayValue, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnConditionNameSet, 1, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 17)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(642, 101)
        Me.TableLayoutPanel3.TabIndex = 10
        '
        'rtbDisplayValue
        '
        Me.rtbDisplayValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtbDisplayValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbDisplayValue.Location = New System.Drawing.Point(3, 3)
        Me.rtbDisplayValue.Name = "rtbDisplayValue"
        Me.rtbDisplayValue.Size = New System.Drawing.Size(554, 95)
        Me.rtbDisplayValue.TabIndex = 9
        Me.rtbDisplayValue.Text = ""
        '
        'btnConditionNameSet
        '
        Me.btnConditionNameSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConditionNameSet.Location = New System.Drawing.Point(564, 3)
        Me.btnConditionNameSet.Name = "btnConditionNameSet"
        Me.btnConditionNameSet.Size = New System.Drawing.Size(75, 22)
        Me.btnConditionNameSet.TabIndex = 8
        Me.btnConditionNameSet.Text = "名称设置"
        '
        'btnDefault
        '
        Me.btnDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDefault.Location = New System.Drawing.Point(673, 443)
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.Size = New System.Drawing.Size(75, 22)
        Me.btnDefault.TabIndex = 10
        Me.btnDefault.Text = "重置汇总"
        '
        'SumConditionEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "SumConditionEditor"
        Me.Size = New System.Drawing.Size(758, 468)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.cbeConditionValue.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbeLogicExpression.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbeComponentProperty.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcSumCondition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwSumCondition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricboShowProperty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricboLogicExpressionType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ribtnDelete, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnCustom As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents btnDefault As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents rtbDisplayValue As RichTextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnConditionNameSet As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents cbeConditionValue As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cbeLogicExpression As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cbeComponentProperty As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnAddCondition As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gcSumCondition As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwSumCondition As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcComponentType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ricboShowProperty As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents gdcLogicExpressionType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ricboLogicExpressionType As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents gdcConditionValue As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcDeleteButton As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ribtnDelete As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents tvwCondition As NetExtension.ControlEx.TreeViewEx
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
End Class
