<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LinesLengthSettingForm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.gdcLength = New DevExpress.XtraGrid.GridControl()
        Me.gvLength = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcLineName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcLineLength = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cbxLineLength = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.btnMultiEdit = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.gdcLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxLineLength, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.gdcLength)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(249, 300)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "长度"
        '
        'gdcLength
        '
        Me.gdcLength.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gdcLength.Location = New System.Drawing.Point(6, 20)
        Me.gdcLength.MainView = Me.gvLength
        Me.gdcLength.Name = "gdcLength"
        Me.gdcLength.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.cbxLineLength})
        Me.gdcLength.Size = New System.Drawing.Size(237, 274)
        Me.gdcLength.TabIndex = 0
        Me.gdcLength.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvLength})
        '
        'gvLength
        '
        Me.gvLength.Appearance.FocusedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.gvLength.Appearance.FocusedRow.Options.UseBackColor = True
        Me.gvLength.Appearance.SelectedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.gvLength.Appearance.SelectedRow.Options.UseBackColor = True
        Me.gvLength.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcLineName, Me.gcLineLength})
        Me.gvLength.GridControl = Me.gdcLength
        Me.gvLength.Name = "gvLength"
        Me.gvLength.OptionsSelection.MultiSelect = True
        Me.gvLength.OptionsView.ShowGroupPanel = False
        Me.gvLength.OptionsView.ShowIndicator = False
        '
        'gcLineName
        '
        Me.gcLineName.Caption = "配线序号"
        Me.gcLineName.FieldName = "Text"
        Me.gcLineName.Name = "gcLineName"
        Me.gcLineName.OptionsColumn.AllowEdit = False
        Me.gcLineName.OptionsColumn.ReadOnly = True
        Me.gcLineName.Visible = True
        Me.gcLineName.VisibleIndex = 0
        '
        'gcLineLength
        '
        Me.gcLineLength.Caption = "长度(m)"
        Me.gcLineLength.ColumnEdit = Me.cbxLineLength
        Me.gcLineLength.FieldName = "Tag"
        Me.gcLineLength.Name = "gcLineLength"
        Me.gcLineLength.Visible = True
        Me.gcLineLength.VisibleIndex = 1
        '
        'cbxLineLength
        '
        Me.cbxLineLength.AutoHeight = False
        Me.cbxLineLength.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxLineLength.Items.AddRange(New Object() {"自动匹配", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.cbxLineLength.Name = "cbxLineLength"
        '
        'btnMultiEdit
        '
        Me.btnMultiEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnMultiEdit.Location = New System.Drawing.Point(12, 318)
        Me.btnMultiEdit.Name = "btnMultiEdit"
        Me.btnMultiEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnMultiEdit.TabIndex = 1
        Me.btnMultiEdit.Text = "批量修改"
        Me.btnMultiEdit.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(99, 318)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(186, 318)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 350)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(257, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "提示:按住ctrl或shift支持多选可批量修改长度"
        '
        'LinesLengthSettingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(273, 380)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnMultiEdit)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "LinesLengthSettingForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "长度设置"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.gdcLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxLineLength, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnMultiEdit As Button
    Friend WithEvents btnOk As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents gdcLength As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvLength As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcLineName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcLineLength As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cbxLineLength As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
End Class
