<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConduitLinesForm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnCableChannel = New System.Windows.Forms.Button()
        Me.btnRevertSelect = New System.Windows.Forms.Button()
        Me.chkIsCover = New System.Windows.Forms.CheckBox()
        Me.btnLoopExecute = New System.Windows.Forms.Button()
        Me.btnConduitExecute = New System.Windows.Forms.Button()
        Me.btnResetSearch = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnExecuteLayout = New System.Windows.Forms.Button()
        Me.btnMultiEdit = New System.Windows.Forms.Button()
        Me.btnOutPut = New System.Windows.Forms.Button()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.txtSearchKeyWord = New System.Windows.Forms.TextBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.btnInput = New System.Windows.Forms.Button()
        Me.gdcLinesLayout = New DevExpress.XtraGrid.GridControl()
        Me.gvLinesLayout = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcIsCheck = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.gcName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcLineCount = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cbxLineCount = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gcLinesLength = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.btnLinesLength = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.gcScale = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cbxScale = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gcWeakStrongElec = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cbxWeakStrongElec = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gcSpecification = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cbxSpecification = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gcClassType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cbxClassType = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gcSectionArea = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        CType(Me.gdcLinesLayout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvLinesLayout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxLineCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnLinesLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxScale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxWeakStrongElec, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxSpecification, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxClassType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btnCableChannel)
        Me.GroupBox1.Controls.Add(Me.btnRevertSelect)
        Me.GroupBox1.Controls.Add(Me.chkIsCover)
        Me.GroupBox1.Controls.Add(Me.btnLoopExecute)
        Me.GroupBox1.Controls.Add(Me.btnConduitExecute)
        Me.GroupBox1.Controls.Add(Me.btnResetSearch)
        Me.GroupBox1.Controls.Add(Me.lblStatus)
        Me.GroupBox1.Controls.Add(Me.btnExecuteLayout)
        Me.GroupBox1.Controls.Add(Me.btnMultiEdit)
        Me.GroupBox1.Controls.Add(Me.btnOutPut)
        Me.GroupBox1.Controls.Add(Me.btnSearch)
        Me.GroupBox1.Controls.Add(Me.txtSearchKeyWord)
        Me.GroupBox1.Controls.Add(Me.btnDelete)
        Me.GroupBox1.Controls.Add(Me.btnCopy)
        Me.GroupBox1.Controls.Add(Me.btnInput)
        Me.GroupBox1.Controls.Add(Me.gdcLinesLayout)
        Me.GroupBox1.Controls.Add(Me.btnAdd)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(747, 424)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "配线设置"
        '
        'btnCableChannel
        '
        Me.btnCableChannel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCableChannel.Location = New System.Drawing.Point(666, 393)
        Me.btnCableChannel.Name = "btnCableChannel"
        Me.btnCableChannel.Size = New System.Drawing.Size(75, 25)
        Me.btnCableChannel.TabIndex = 17
        Me.btnCableChannel.Text = "电缆沟配线"
        Me.btnCableChannel.UseVisualStyleBackColor = True
        '
        'btnRevertSelect
        '
        Me.btnRevertSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRevertSelect.Location = New System.Drawing.Point(266, 393)
        Me.btnRevertSelect.Name = "btnRevertSelect"
        Me.btnRevertSelect.Size = New System.Drawing.Size(75, 25)
        Me.btnRevertSelect.TabIndex = 16
        Me.btnRevertSelect.Text = "反查构件"
        Me.btnRevertSelect.UseVisualStyleBackColor = True
        '
        'chkIsCover
        '
        Me.chkIsCover.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkIsCover.AutoSize = True
        Me.chkIsCover.Location = New System.Drawing.Point(6, 396)
        Me.chkIsCover.Name = "chkIsCover"
        Me.chkIsCover.Size = New System.Drawing.Size(120, 16)
        Me.chkIsCover.TabIndex = 15
        Me.chkIsCover.Text = "覆盖已有配线信息"
        Me.chkIsCover.UseVisualStyleBackColor = True
        '
        'btnLoopExecute
        '
        Me.btnLoopExecute.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoopExecute.Location = New System.Drawing.Point(428, 393)
        Me.btnLoopExecute.Name = "btnLoopExecute"
        Me.btnLoopExecute.Size = New System.Drawing.Size(75, 25)
        Me.btnLoopExecute.TabIndex = 14
        Me.btnLoopExecute.Text = "回路配线"
        Me.ToolTip1.SetToolTip(Me.btnLoopExecute, "回路配线只会对回路内的桥架、配管、电缆沟等构件配线")
        Me.btnLoopExecute.UseVisualStyleBackColor = True
        '
        'btnConduitExecute
        '
        Me.btnConduitExecute.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConduitExecute.Location = New System.Drawing.Point(587, 393)
        Me.btnConduitExecute.Name = "btnConduitExecute"
        Me.btnConduitExecute.Size = New System.Drawing.Size(75, 25)
        Me.btnConduitExecute.TabIndex = 13
        Me.btnConduitExecute.Text = "配管配线"
        Me.btnConduitExecute.UseVisualStyleBackColor = True
        '
        'btnResetSearch
        '
        Me.btnResetSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnResetSearch.Location = New System.Drawing.Point(691, 18)
        Me.btnResetSearch.Name = "btnResetSearch"
        Me.btnResetSearch.Size = New System.Drawing.Size(50, 25)
        Me.btnResetSearch.TabIndex = 12
        Me.btnResetSearch.Text = "还原"
        Me.btnResetSearch.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Red
        Me.lblStatus.Location = New System.Drawing.Point(143, 396)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(72, 16)
        Me.lblStatus.TabIndex = 11
        Me.lblStatus.Text = "配线成功"
        Me.lblStatus.Visible = False
        '
        'btnExecuteLayout
        '
        Me.btnExecuteLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExecuteLayout.Location = New System.Drawing.Point(509, 393)
        Me.btnExecuteLayout.Name = "btnExecuteLayout"
        Me.btnExecuteLayout.Size = New System.Drawing.Size(75, 25)
        Me.btnExecuteLayout.TabIndex = 10
        Me.btnExecuteLayout.Text = "桥架配线"
        Me.btnExecuteLayout.UseVisualStyleBackColor = True
        '
        'btnMultiEdit
        '
        Me.btnMultiEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMultiEdit.Location = New System.Drawing.Point(347, 393)
        Me.btnMultiEdit.Name = "btnMultiEdit"
        Me.btnMultiEdit.Size = New System.Drawing.Size(75, 25)
        Me.btnMultiEdit.TabIndex = 8
        Me.btnMultiEdit.Text = "批量修改"
        Me.btnMultiEdit.UseVisualStyleBackColor = True
        '
        'btnOutPut
        '
        Me.btnOutPut.Location = New System.Drawing.Point(230, 21)
        Me.btnOutPut.Name = "btnOutPut"
        Me.btnOutPut.Size = New System.Drawing.Size(50, 25)
        Me.btnOutPut.TabIndex = 7
        Me.btnOutPut.Text = "导出"
        Me.btnOutPut.UseVisualStyleBackColor = True
        '
        'btnSearch
        '
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearch.Location = New System.Drawing.Point(634, 18)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(50, 25)
        Me.btnSearch.TabIndex = 6
        Me.btnSearch.Text = "搜索"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'txtSearchKeyWord
        '
        Me.txtSearchKeyWord.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchKeyWord.Location = New System.Drawing.Point(527, 20)
        Me.txtSearchKeyWord.Name = "txtSearchKeyWord"
        Me.txtSearchKeyWord.Size = New System.Drawing.Size(100, 21)
        Me.txtSearchKeyWord.TabIndex = 5
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(118, 20)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(50, 25)
        Me.btnDelete.TabIndex = 4
        Me.btnDelete.Text = "删除"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnCopy
        '
        Me.btnCopy.Location = New System.Drawing.Point(62, 20)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(50, 25)
        Me.btnCopy.TabIndex = 3
        Me.btnCopy.Text = "复制"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'btnInput
        '
        Me.btnInput.Location = New System.Drawing.Point(174, 21)
        Me.btnInput.Name = "btnInput"
        Me.btnInput.Size = New System.Drawing.Size(50, 25)
        Me.btnInput.TabIndex = 2
        Me.btnInput.Text = "导入"
        Me.btnInput.UseVisualStyleBackColor = True
        '
        'gdcLinesLayout
        '
        Me.gdcLinesLayout.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gdcLinesLayout.Location = New System.Drawing.Point(6, 52)
        Me.gdcLinesLayout.MainView = Me.gvLinesLayout
        Me.gdcLinesLayout.Name = "gdcLinesLayout"
        Me.gdcLinesLayout.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1, Me.cbxWeakStrongElec, Me.cbxSpecification, Me.cbxLineCount, Me.cbxScale, Me.btnLinesLength, Me.cbxClassType})
        Me.gdcLinesLayout.Size = New System.Drawing.Size(735, 335)
        Me.gdcLinesLayout.TabIndex = 1
        Me.gdcLinesLayout.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvLinesLayout})
        '
        'gvLinesLayout
        '
        Me.gvLinesLayout.Appearance.FocusedCell.BackColor = System.Drawing.Color.DodgerBlue
        Me.gvLinesLayout.Appearance.FocusedCell.Options.UseBackColor = True
        Me.gvLinesLayout.Appearance.FocusedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.gvLinesLayout.Appearance.FocusedRow.Options.UseBackColor = True
        Me.gvLinesLayout.Appearance.SelectedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.gvLinesLayout.Appearance.SelectedRow.Options.UseBackColor = True
        Me.gvLinesLayout.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcIsCheck, Me.gcName, Me.gcLineCount, Me.gcLinesLength, Me.gcScale, Me.gcWeakStrongElec, Me.gcSpecification, Me.gcClassType, Me.gcSectionArea})
        Me.gvLinesLayout.GridControl = Me.gdcLinesLayout
        Me.gvLinesLayout.Name = "gvLinesLayout"
        Me.gvLinesLayout.OptionsSelection.MultiSelect = True
        Me.gvLinesLayout.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.gvLinesLayout.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DevExpress.Utils.DefaultBoolean.[True]
        Me.gvLinesLayout.OptionsView.ShowGroupPanel = False
        Me.gvLinesLayout.OptionsView.ShowIndicator = False
        '
        'gcIsCheck
        '
        Me.gcIsCheck.Caption = "选择"
        Me.gcIsCheck.ColumnEdit = Me.RepositoryItemCheckEdit1
        Me.gcIsCheck.FieldName = "IsCheck"
        Me.gcIsCheck.Name = "gcIsCheck"
        Me.gcIsCheck.Width = 32
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        Me.RepositoryItemCheckEdit1.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Grayed
        '
        'gcName
        '
        Me.gcName.Caption = "配线规格"
        Me.gcName.FieldName = "Name"
        Me.gcName.Name = "gcName"
        Me.gcName.Visible = True
        Me.gcName.VisibleIndex = 1
        Me.gcName.Width = 189
        '
        'gcLineCount
        '
        Me.gcLineCount.Caption = "根数"
        Me.gcLineCount.ColumnEdit = Me.cbxLineCount
        Me.gcLineCount.FieldName = "LineCount"
        Me.gcLineCount.Name = "gcLineCount"
        Me.gcLineCount.Visible = True
        Me.gcLineCount.VisibleIndex = 2
        Me.gcLineCount.Width = 78
        '
        'cbxLineCount
        '
        Me.cbxLineCount.AutoHeight = False
        Me.cbxLineCount.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxLineCount.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.cbxLineCount.Name = "cbxLineCount"
        '
        'gcLinesLength
        '
        Me.gcLinesLength.Caption = "长度"
        Me.gcLinesLength.ColumnEdit = Me.btnLinesLength
        Me.gcLinesLength.FieldName = "LinesLength"
        Me.gcLinesLength.Name = "gcLinesLength"
        Me.gcLinesLength.Visible = True
        Me.gcLinesLength.VisibleIndex = 3
        Me.gcLinesLength.Width = 100
        '
        'btnLinesLength
        '
        Me.btnLinesLength.AutoHeight = False
        Me.btnLinesLength.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.btnLinesLength.Name = "btnLinesLength"
        Me.btnLinesLength.ReadOnly = True
        '
        'gcScale
        '
        Me.gcScale.Caption = "松弛系数"
        Me.gcScale.ColumnEdit = Me.cbxScale
        Me.gcScale.FieldName = "Scale"
        Me.gcScale.Name = "gcScale"
        Me.gcScale.Visible = True
        Me.gcScale.VisibleIndex = 4
        Me.gcScale.Width = 87
        '
        'cbxScale
        '
        Me.cbxScale.AutoComplete = False
        Me.cbxScale.AutoHeight = False
        Me.cbxScale.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxScale.Items.AddRange(New Object() {"1.025"})
        Me.cbxScale.Name = "cbxScale"
        '
        'gcWeakStrongElec
        '
        Me.gcWeakStrongElec.Caption = "专业"
        Me.gcWeakStrongElec.ColumnEdit = Me.cbxWeakStrongElec
        Me.gcWeakStrongElec.FieldName = "WeakStrongElec"
        Me.gcWeakStrongElec.Name = "gcWeakStrongElec"
        Me.gcWeakStrongElec.Visible = True
        Me.gcWeakStrongElec.VisibleIndex = 5
        Me.gcWeakStrongElec.Width = 92
        '
        'cbxWeakStrongElec
        '
        Me.cbxWeakStrongElec.AutoHeight = False
        Me.cbxWeakStrongElec.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxWeakStrongElec.Items.AddRange(New Object() {"自动匹配", "强电", "弱电"})
        Me.cbxWeakStrongElec.Name = "cbxWeakStrongElec"
        Me.cbxWeakStrongElec.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'gcSpecification
        '
        Me.gcSpecification.Caption = "规格"
        Me.gcSpecification.ColumnEdit = Me.cbxSpecification
        Me.gcSpecification.FieldName = "Specification"
        Me.gcSpecification.Name = "gcSpecification"
        Me.gcSpecification.Width = 194
        '
        'cbxSpecification
        '
        Me.cbxSpecification.AutoHeight = False
        Me.cbxSpecification.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxSpecification.Items.AddRange(New Object() {"YJV-3*50+1*16", "VV-3*10+1*6"})
        Me.cbxSpecification.Name = "cbxSpecification"
        '
        'gcClassType
        '
        Me.gcClassType.Caption = "类别"
        Me.gcClassType.ColumnEdit = Me.cbxClassType
        Me.gcClassType.FieldName = "ClassType"
        Me.gcClassType.Name = "gcClassType"
        Me.gcClassType.Visible = True
        Me.gcClassType.VisibleIndex = 6
        '
        'cbxClassType
        '
        Me.cbxClassType.AutoHeight = False
        Me.cbxClassType.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxClassType.Items.AddRange(New Object() {"电力电缆", "控制电缆", "配线", "光缆", "双绞线缆"})
        Me.cbxClassType.Name = "cbxClassType"
        '
        'gcSectionArea
        '
        Me.gcSectionArea.Caption = "电缆截面"
        Me.gcSectionArea.FieldName = "SectionArea"
        Me.gcSectionArea.Name = "gcSectionArea"
        Me.gcSectionArea.Visible = True
        Me.gcSectionArea.VisibleIndex = 7
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(6, 20)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(50, 25)
        Me.btnAdd.TabIndex = 0
        Me.btnAdd.Text = "新增"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'Timer
        '
        Me.Timer.Interval = 3000
        '
        'ConduitLinesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(771, 440)
        Me.Controls.Add(Me.GroupBox1)
        Me.MinimumSize = New System.Drawing.Size(595, 430)
        Me.Name = "ConduitLinesForm"
        Me.ShowIcon = False
        Me.Text = "电气配线"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.gdcLinesLayout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvLinesLayout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxLineCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnLinesLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxScale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxWeakStrongElec, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxSpecification, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxClassType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents gdcLinesLayout As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvLinesLayout As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnAdd As Button
    Friend WithEvents btnInput As Button
    Friend WithEvents btnCopy As Button
    Friend WithEvents btnDelete As Button
    Friend WithEvents txtSearchKeyWord As TextBox
    Friend WithEvents btnSearch As Button
    Friend WithEvents btnOutPut As Button
    Friend WithEvents btnExecuteLayout As Button
    Friend WithEvents btnMultiEdit As Button
    Friend WithEvents gcIsCheck As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents gcName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcLineCount As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcScale As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcWeakStrongElec As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcSpecification As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cbxWeakStrongElec As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents cbxSpecification As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents lblStatus As Label
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents cbxLineCount As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents cbxScale As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents btnResetSearch As Button
    Friend WithEvents btnConduitExecute As Button
    Friend WithEvents btnLoopExecute As Button
    Friend WithEvents chkIsCover As CheckBox
    Friend WithEvents gcLinesLength As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents btnLinesLength As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents btnRevertSelect As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents btnCableChannel As Button
    Friend WithEvents gcClassType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcSectionArea As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cbxClassType As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
End Class
