<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TabControlRulesParameters
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Me.components = New System.ComponentModel.Container()
        Me.tabRulseParameter = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.dmsListBox = New ElteNex.DoubleMoveSelectionListbox()
        Me.grdContRules = New DevExpress.XtraGrid.GridControl()
        Me.grvRules = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.grdContParametes = New DevExpress.XtraGrid.GridControl()
        Me.grvParameters = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.RepositoryItemComboBox2 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnReplace = New DevExpress.XtraEditors.SimpleButton()
        Me.lbTxt = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.sbtnImput = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnRestoreAll = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnRestoreCurrent = New DevExpress.XtraEditors.SimpleButton()
        Me.btnProjectOutputClear = New DevExpress.XtraEditors.SimpleButton()
        Me.btnProjectOutputDelete = New DevExpress.XtraEditors.SimpleButton()
        Me.btnProjectOutputAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.grdProjectOutput = New DevExpress.XtraGrid.GridControl()
        Me.grvProjectOutput = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ricmbDW = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.ricmbCalcuItem = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tabRulseParameter.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.grdContRules, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grvRules, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        CType(Me.grdContParametes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grvParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        CType(Me.grdProjectOutput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grvProjectOutput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricmbDW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricmbCalcuItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabRulseParameter
        '
        Me.tabRulseParameter.Controls.Add(Me.TabPage3)
        Me.tabRulseParameter.Controls.Add(Me.TabPage4)
        Me.tabRulseParameter.Controls.Add(Me.TabPage1)
        Me.tabRulseParameter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabRulseParameter.Location = New System.Drawing.Point(0, 0)
        Me.tabRulseParameter.Name = "tabRulseParameter"
        Me.tabRulseParameter.SelectedIndex = 0
        Me.tabRulseParameter.Size = New System.Drawing.Size(740, 500)
        Me.tabRulseParameter.TabIndex = 2
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.dmsListBox)
        Me.TabPage3.Controls.Add(Me.grdContRules)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(732, 474)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "计算规则"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'dmsListBox
        '
        Me.dmsListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dmsListBox.ListBoxSelectableColor = System.Drawing.Color.Black
        Me.dmsListBox.ListBoxSelectedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(31, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.dmsListBox.ListSelectable = Nothing
        Me.dmsListBox.ListSelected = Nothing
        Me.dmsListBox.Location = New System.Drawing.Point(-4, 241)
        Me.dmsListBox.Name = "dmsListBox"
        Me.dmsListBox.Size = New System.Drawing.Size(740, 237)
        Me.dmsListBox.SpitJoinString = ","
        Me.dmsListBox.TabIndex = 1
        '
        'grdContRules
        '
        Me.grdContRules.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdContRules.Location = New System.Drawing.Point(3, 3)
        Me.grdContRules.MainView = Me.grvRules
        Me.grdContRules.Name = "grdContRules"
        Me.grdContRules.Size = New System.Drawing.Size(727, 232)
        Me.grdContRules.TabIndex = 0
        Me.grdContRules.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grvRules})
        '
        'grvRules
        '
        Me.grvRules.GridControl = Me.grdContRules
        Me.grvRules.Name = "grvRules"
        Me.grvRules.OptionsBehavior.Editable = False
        Me.grvRules.OptionsCustomization.AllowColumnMoving = False
        Me.grvRules.OptionsCustomization.AllowFilter = False
        Me.grvRules.OptionsFilter.AllowFilterEditor = False
        Me.grvRules.OptionsFilter.AllowFilterIncrementalSearch = False
        Me.grvRules.OptionsView.ShowGroupPanel = False
        Me.grvRules.OptionsView.ShowGroupPanelColumnsAsSingleRow = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.grdContParametes)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(732, 474)
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "计算参数"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'grdContParametes
        '
        Me.grdContParametes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdContParametes.Location = New System.Drawing.Point(3, 3)
        Me.grdContParametes.MainView = Me.grvParameters
        Me.grdContParametes.Name = "grdContParametes"
        Me.grdContParametes.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit1, Me.RepositoryItemComboBox1, Me.RepositoryItemComboBox2})
        Me.grdContParametes.Size = New System.Drawing.Size(726, 468)
        Me.grdContParametes.TabIndex = 0
        Me.grdContParametes.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grvParameters})
        '
        'grvParameters
        '
        Me.grvParameters.GridControl = Me.grdContParametes
        Me.grvParameters.Name = "grvParameters"
        Me.grvParameters.OptionsCustomization.AllowColumnMoving = False
        Me.grvParameters.OptionsCustomization.AllowFilter = False
        Me.grvParameters.OptionsFilter.AllowFilterEditor = False
        Me.grvParameters.OptionsFilter.AllowFilterIncrementalSearch = False
        Me.grvParameters.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.grvParameters.OptionsView.ShowGroupPanel = False
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        '
        'RepositoryItemComboBox2
        '
        Me.RepositoryItemComboBox2.AutoHeight = False
        Me.RepositoryItemComboBox2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox2.Name = "RepositoryItemComboBox2"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnReplace)
        Me.TabPage1.Controls.Add(Me.lbTxt)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.sbtnImput)
        Me.TabPage1.Controls.Add(Me.sbtnRestoreAll)
        Me.TabPage1.Controls.Add(Me.sbtnRestoreCurrent)
        Me.TabPage1.Controls.Add(Me.btnProjectOutputClear)
        Me.TabPage1.Controls.Add(Me.btnProjectOutputDelete)
        Me.TabPage1.Controls.Add(Me.btnProjectOutputAdd)
        Me.TabPage1.Controls.Add(Me.grdProjectOutput)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(732, 474)
        Me.TabPage1.TabIndex = 2
        Me.TabPage1.Text = "项目输出"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'btnReplace
        '
        Me.btnReplace.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReplace.Location = New System.Drawing.Point(443, 445)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(40, 23)
        Me.btnReplace.TabIndex = 10
        Me.btnReplace.Text = "调用"
        '
        'lbTxt
        '
        Me.lbTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbTxt.Location = New System.Drawing.Point(64, 451)
        Me.lbTxt.Name = "lbTxt"
        Me.lbTxt.Size = New System.Drawing.Size(215, 17)
        Me.lbTxt.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 451)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "描述："
        '
        'sbtnImput
        '
        Me.sbtnImput.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnImput.Location = New System.Drawing.Point(651, 445)
        Me.sbtnImput.Name = "sbtnImput"
        Me.sbtnImput.Size = New System.Drawing.Size(75, 23)
        Me.sbtnImput.TabIndex = 7
        Me.sbtnImput.Text = "导入项目"
        '
        'sbtnRestoreAll
        '
        Me.sbtnRestoreAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnRestoreAll.Location = New System.Drawing.Point(570, 445)
        Me.sbtnRestoreAll.Name = "sbtnRestoreAll"
        Me.sbtnRestoreAll.Size = New System.Drawing.Size(75, 23)
        Me.sbtnRestoreAll.TabIndex = 6
        Me.sbtnRestoreAll.Text = "恢复全部"
        '
        'sbtnRestoreCurrent
        '
        Me.sbtnRestoreCurrent.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnRestoreCurrent.Location = New System.Drawing.Point(489, 445)
        Me.sbtnRestoreCurrent.Name = "sbtnRestoreCurrent"
        Me.sbtnRestoreCurrent.Size = New System.Drawing.Size(75, 23)
        Me.sbtnRestoreCurrent.TabIndex = 5
        Me.sbtnRestoreCurrent.Text = "恢复当前"
        '
        'btnProjectOutputClear
        '
        Me.btnProjectOutputClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnProjectOutputClear.Location = New System.Drawing.Point(397, 445)
        Me.btnProjectOutputClear.Name = "btnProjectOutputClear"
        Me.btnProjectOutputClear.Size = New System.Drawing.Size(40, 23)
        Me.btnProjectOutputClear.TabIndex = 4
        Me.btnProjectOutputClear.Text = "清空"
        '
        'btnProjectOutputDelete
        '
        Me.btnProjectOutputDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnProjectOutputDelete.Location = New System.Drawing.Point(351, 445)
        Me.btnProjectOutputDelete.Name = "btnProjectOutputDelete"
        Me.btnProjectOutputDelete.Size = New System.Drawing.Size(40, 23)
        Me.btnProjectOutputDelete.TabIndex = 3
        Me.btnProjectOutputDelete.Text = "删除"
        '
        'btnProjectOutputAdd
        '
        Me.btnProjectOutputAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnProjectOutputAdd.Location = New System.Drawing.Point(305, 445)
        Me.btnProjectOutputAdd.Name = "btnProjectOutputAdd"
        Me.btnProjectOutputAdd.Size = New System.Drawing.Size(40, 23)
        Me.btnProjectOutputAdd.TabIndex = 2
        Me.btnProjectOutputAdd.Text = "增加"
        Me.btnProjectOutputAdd.Visible = False
        '
        'grdProjectOutput
        '
        Me.grdProjectOutput.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdProjectOutput.Location = New System.Drawing.Point(0, 3)
        Me.grdProjectOutput.MainView = Me.grvProjectOutput
        Me.grdProjectOutput.Name = "grdProjectOutput"
        Me.grdProjectOutput.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit2, Me.ricmbDW, Me.ricmbCalcuItem})
        Me.grdProjectOutput.Size = New System.Drawing.Size(729, 436)
        Me.grdProjectOutput.TabIndex = 1
        Me.grdProjectOutput.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grvProjectOutput})
        '
        'grvProjectOutput
        '
        Me.grvProjectOutput.GridControl = Me.grdProjectOutput
        Me.grvProjectOutput.Name = "grvProjectOutput"
        Me.grvProjectOutput.OptionsCustomization.AllowColumnMoving = False
        Me.grvProjectOutput.OptionsCustomization.AllowFilter = False
        Me.grvProjectOutput.OptionsFilter.AllowFilterEditor = False
        Me.grvProjectOutput.OptionsFilter.AllowFilterIncrementalSearch = False
        Me.grvProjectOutput.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.grvProjectOutput.OptionsView.ShowGroupPanel = False
        '
        'RepositoryItemTextEdit2
        '
        Me.RepositoryItemTextEdit2.AutoHeight = False
        Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
        '
        'ricmbDW
        '
        Me.ricmbDW.AutoHeight = False
        Me.ricmbDW.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricmbDW.Name = "ricmbDW"
        '
        'ricmbCalcuItem
        '
        Me.ricmbCalcuItem.AutoHeight = False
        Me.ricmbCalcuItem.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricmbCalcuItem.Name = "ricmbCalcuItem"
        '
        'TabControlRulesParameters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tabRulseParameter)
        Me.Name = "TabControlRulesParameters"
        Me.Size = New System.Drawing.Size(740, 500)
        Me.tabRulseParameter.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        CType(Me.grdContRules, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grvRules, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        CType(Me.grdContParametes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grvParameters, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.grdProjectOutput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grvProjectOutput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricmbDW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricmbCalcuItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabRulseParameter As TabControl
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents DoubleMoveSelectionListbox_Qd As DoubleMoveSelectionListbox
    Friend WithEvents grdContRules As DevExpress.XtraGrid.GridControl
    Friend WithEvents grvRules As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents grdContParametes As DevExpress.XtraGrid.GridControl
    Friend WithEvents grvParameters As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents dmsListBox As DoubleMoveSelectionListbox
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemComboBox2 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents grdProjectOutput As DevExpress.XtraGrid.GridControl
    Friend WithEvents grvProjectOutput As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents RepositoryItemTextEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents ricmbDW As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents ricmbCalcuItem As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents btnProjectOutputAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnProjectOutputClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnProjectOutputDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label1 As Label
    Friend WithEvents sbtnImput As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnRestoreAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnRestoreCurrent As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbTxt As Label
    Friend WithEvents btnReplace As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ToolTip1 As ToolTip
End Class
