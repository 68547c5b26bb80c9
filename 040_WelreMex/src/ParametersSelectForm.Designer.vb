<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParametersSelectForm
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
        Me.treeParams = New DevExpress.XtraTreeList.TreeList()
        Me.tlcText = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.treeParams, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.treeParams)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(260, 303)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "参数列表"
        '
        'treeParams
        '
        Me.treeParams.Appearance.FocusedCell.BackColor = System.Drawing.Color.DodgerBlue
        Me.treeParams.Appearance.FocusedCell.Options.UseBackColor = True
        Me.treeParams.Appearance.FocusedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.treeParams.Appearance.FocusedRow.Options.UseBackColor = True
        Me.treeParams.Appearance.SelectedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.treeParams.Appearance.SelectedRow.Options.UseBackColor = True
        Me.treeParams.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlcText})
        Me.treeParams.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeParams.Location = New System.Drawing.Point(3, 17)
        Me.treeParams.Name = "treeParams"
        Me.treeParams.OptionsBehavior.AllowRecursiveNodeChecking = True
        Me.treeParams.OptionsView.ShowCheckBoxes = True
        Me.treeParams.OptionsView.ShowColumns = False
        Me.treeParams.OptionsView.ShowIndicator = False
        Me.treeParams.Size = New System.Drawing.Size(254, 283)
        Me.treeParams.TabIndex = 0
        '
        'tlcText
        '
        Me.tlcText.Caption = "TreeListColumn1"
        Me.tlcText.FieldName = "Text"
        Me.tlcText.Name = "tlcText"
        Me.tlcText.OptionsColumn.AllowEdit = False
        Me.tlcText.OptionsColumn.AllowMove = False
        Me.tlcText.OptionsColumn.ReadOnly = True
        Me.tlcText.Visible = True
        Me.tlcText.VisibleIndex = 0
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(103, 322)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(184, 322)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'ParametersSelectForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 351)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ParametersSelectForm"
        Me.ShowIcon = False
        Me.Text = "参数选择"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.treeParams, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents treeParams As DevExpress.XtraTreeList.TreeList
    Friend WithEvents tlcText As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
