Imports DevExpress

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XmtzCallFrom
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
        Me.treeCxTypes = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn4 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCannel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.treeCxTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.treeCxTypes)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(211, 404)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "可选择特征字段(按顺序排列)"
        '
        'treeCxTypes
        '
        Me.treeCxTypes.Appearance.FocusedCell.BackColor = System.Drawing.SystemColors.Highlight
        Me.treeCxTypes.Appearance.FocusedCell.Options.UseBackColor = True
        Me.treeCxTypes.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1, Me.TreeListColumn2, Me.TreeListColumn4})
        Me.treeCxTypes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeCxTypes.Location = New System.Drawing.Point(3, 17)
        Me.treeCxTypes.LookAndFeel.UseDefaultLookAndFeel = False
        Me.treeCxTypes.LookAndFeel.UseWindowsXPTheme = True
        Me.treeCxTypes.Name = "treeCxTypes"
        Me.treeCxTypes.OptionsBehavior.Editable = False
        Me.treeCxTypes.OptionsBehavior.ReadOnly = True
        Me.treeCxTypes.OptionsSelection.MultiSelect = True
        Me.treeCxTypes.OptionsView.ShowCheckBoxes = True
        Me.treeCxTypes.OptionsView.ShowColumns = False
        Me.treeCxTypes.OptionsView.ShowFirstLines = False
        Me.treeCxTypes.OptionsView.ShowHorzLines = False
        Me.treeCxTypes.OptionsView.ShowIndicator = False
        Me.treeCxTypes.OptionsView.ShowTreeLines = DevExpress.Utils.DefaultBoolean.[True]
        Me.treeCxTypes.Size = New System.Drawing.Size(205, 384)
        Me.treeCxTypes.TabIndex = 5
        Me.treeCxTypes.ViewStyle = DevExpress.XtraTreeList.TreeListViewStyle.TreeView
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.Caption = "TreeListColumn2"
        Me.TreeListColumn2.FieldName = "TreeListColumn2"
        Me.TreeListColumn2.Name = "TreeListColumn2"
        '
        'TreeListColumn4
        '
        Me.TreeListColumn4.Caption = "TreeListColumn4"
        Me.TreeListColumn4.FieldName = "TreeListColumn4"
        Me.TreeListColumn4.Name = "TreeListColumn4"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(1, 407)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(143, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "按住Shift或ctrl支持多选"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(110, 429)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(46, 23)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCannel
        '
        Me.btnCannel.Location = New System.Drawing.Point(162, 429)
        Me.btnCannel.Name = "btnCannel"
        Me.btnCannel.Size = New System.Drawing.Size(46, 23)
        Me.btnCannel.TabIndex = 3
        Me.btnCannel.Text = "取消"
        Me.btnCannel.UseVisualStyleBackColor = True
        '
        'XmtzCallFrom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(212, 456)
        Me.Controls.Add(Me.btnCannel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "XmtzCallFrom"
        Me.Text = "调用"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.treeCxTypes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents treeCxTypes As XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn2 As XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn4 As XtraTreeList.Columns.TreeListColumn
    Friend WithEvents Label1 As Label
    Friend WithEvents btnOk As Button
    Friend WithEvents btnCannel As Button
End Class
