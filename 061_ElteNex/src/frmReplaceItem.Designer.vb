<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReplaceItem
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
        Me.gbReplaceItems = New System.Windows.Forms.GroupBox()
        Me.btnCollapse = New System.Windows.Forms.Button()
        Me.btnExpand = New System.Windows.Forms.Button()
        Me.tvSameItem = New System.Windows.Forms.TreeView()
        Me.gbItemContent = New System.Windows.Forms.GroupBox()
        Me.gcProjectOutput = New DevExpress.XtraGrid.GridControl()
        Me.gvwProjectOutput = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcItemCode = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcItemName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcUnit = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ricmbDW = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.ricmbCalcuItem = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.riChkSelect = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gbReplaceItems.SuspendLayout()
        Me.gbItemContent.SuspendLayout()
        CType(Me.gcProjectOutput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwProjectOutput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricmbDW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricmbCalcuItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riChkSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbReplaceItems
        '
        Me.gbReplaceItems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gbReplaceItems.Controls.Add(Me.btnCollapse)
        Me.gbReplaceItems.Controls.Add(Me.btnExpand)
        Me.gbReplaceItems.Controls.Add(Me.tvSameItem)
        Me.gbReplaceItems.Location = New System.Drawing.Point(12, 12)
        Me.gbReplaceItems.Name = "gbReplaceItems"
        Me.gbReplaceItems.Size = New System.Drawing.Size(170, 410)
        Me.gbReplaceItems.TabIndex = 0
        Me.gbReplaceItems.TabStop = False
        Me.gbReplaceItems.Text = "任务"
        '
        'btnCollapse
        '
        Me.btnCollapse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCollapse.Location = New System.Drawing.Point(95, 381)
        Me.btnCollapse.Name = "btnCollapse"
        Me.btnCollapse.Size = New System.Drawing.Size(58, 23)
        Me.btnCollapse.TabIndex = 4
        Me.btnCollapse.Text = "合并"
        Me.btnCollapse.UseVisualStyleBackColor = True
        '
        'btnExpand
        '
        Me.btnExpand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExpand.Location = New System.Drawing.Point(18, 381)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(60, 23)
        Me.btnExpand.TabIndex = 3
        Me.btnExpand.Text = "展开"
        Me.btnExpand.UseVisualStyleBackColor = True
        '
        'tvSameItem
        '
        Me.tvSameItem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvSameItem.Location = New System.Drawing.Point(6, 20)
        Me.tvSameItem.Name = "tvSameItem"
        Me.tvSameItem.Size = New System.Drawing.Size(158, 355)
        Me.tvSameItem.TabIndex = 2
        '
        'gbItemContent
        '
        Me.gbItemContent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbItemContent.Controls.Add(Me.gcProjectOutput)
        Me.gbItemContent.Location = New System.Drawing.Point(188, 12)
        Me.gbItemContent.Name = "gbItemContent"
        Me.gbItemContent.Size = New System.Drawing.Size(557, 410)
        Me.gbItemContent.TabIndex = 1
        Me.gbItemContent.TabStop = False
        Me.gbItemContent.Text = "工程量"
        '
        'gcProjectOutput
        '
        Me.gcProjectOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcProjectOutput.Location = New System.Drawing.Point(3, 17)
        Me.gcProjectOutput.MainView = Me.gvwProjectOutput
        Me.gcProjectOutput.Name = "gcProjectOutput"
        Me.gcProjectOutput.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit2, Me.ricmbDW, Me.ricmbCalcuItem, Me.riChkSelect})
        Me.gcProjectOutput.Size = New System.Drawing.Size(551, 390)
        Me.gcProjectOutput.TabIndex = 2
        Me.gcProjectOutput.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwProjectOutput})
        '
        'gvwProjectOutput
        '
        Me.gvwProjectOutput.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcItemCode, Me.gdcItemName, Me.gdcUnit})
        Me.gvwProjectOutput.GridControl = Me.gcProjectOutput
        Me.gvwProjectOutput.Name = "gvwProjectOutput"
        Me.gvwProjectOutput.OptionsCustomization.AllowColumnMoving = False
        Me.gvwProjectOutput.OptionsCustomization.AllowFilter = False
        Me.gvwProjectOutput.OptionsFilter.AllowFilterEditor = False
        Me.gvwProjectOutput.OptionsFilter.AllowFilterIncrementalSearch = False
        Me.gvwProjectOutput.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvwProjectOutput.OptionsSelection.MultiSelect = True
        Me.gvwProjectOutput.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.gvwProjectOutput.OptionsView.ShowGroupPanel = False
        '
        'gdcItemCode
        '
        Me.gdcItemCode.Caption = "定额编号"
        Me.gdcItemCode.FieldName = "DingEID"
        Me.gdcItemCode.Name = "gdcItemCode"
        Me.gdcItemCode.OptionsColumn.AllowEdit = False
        Me.gdcItemCode.OptionsColumn.ReadOnly = True
        Me.gdcItemCode.Visible = True
        Me.gdcItemCode.VisibleIndex = 1
        '
        'gdcItemName
        '
        Me.gdcItemName.Caption = "项目名称"
        Me.gdcItemName.FieldName = "DingEName"
        Me.gdcItemName.Name = "gdcItemName"
        Me.gdcItemName.OptionsColumn.ReadOnly = True
        Me.gdcItemName.Visible = True
        Me.gdcItemName.VisibleIndex = 2
        '
        'gdcUnit
        '
        Me.gdcUnit.Caption = "单位"
        Me.gdcUnit.FieldName = "Units"
        Me.gdcUnit.Name = "gdcUnit"
        Me.gdcUnit.OptionsColumn.ReadOnly = True
        Me.gdcUnit.Visible = True
        Me.gdcUnit.VisibleIndex = 3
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
        'riChkSelect
        '
        Me.riChkSelect.AutoHeight = False
        Me.riChkSelect.Name = "riChkSelect"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(552, 443)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(654, 443)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmReplaceItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(757, 478)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.gbItemContent)
        Me.Controls.Add(Me.gbReplaceItems)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReplaceItem"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "替换现有构件工程量"
        Me.gbReplaceItems.ResumeLayout(False)
        Me.gbItemContent.ResumeLayout(False)
        CType(Me.gcProjectOutput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwProjectOutput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricmbDW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricmbCalcuItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riChkSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gbReplaceItems As GroupBox
    Friend WithEvents gbItemContent As GroupBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents tvSameItem As TreeView
    Friend WithEvents btnCollapse As Button
    Friend WithEvents btnExpand As Button
    Friend WithEvents gcProjectOutput As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwProjectOutput As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents RepositoryItemTextEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents ricmbDW As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents ricmbCalcuItem As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents gdcItemCode As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcItemName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcUnit As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents riChkSelect As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
End Class
