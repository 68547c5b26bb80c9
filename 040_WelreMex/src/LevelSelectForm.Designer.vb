<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LevelSelectForm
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
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.treeLevels = New DevExpress.XtraTreeList.TreeList()
        Me.tlcText = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.GroupBox1.SuspendLayout()
        CType(Me.treeLevels, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(119, 306)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(25, 306)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.treeLevels)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(192, 288)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "标高列表"
        '
        'treeLevels
        '
        Me.treeLevels.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlcText})
        Me.treeLevels.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeLevels.Location = New System.Drawing.Point(3, 17)
        Me.treeLevels.Name = "treeLevels"
        Me.treeLevels.OptionsBehavior.AllowRecursiveNodeChecking = True
        Me.treeLevels.OptionsView.ShowCheckBoxes = True
        Me.treeLevels.OptionsView.ShowColumns = False
        Me.treeLevels.OptionsView.ShowFirstLines = False
        Me.treeLevels.OptionsView.ShowHorzLines = False
        Me.treeLevels.OptionsView.ShowIndicator = False
        Me.treeLevels.OptionsView.ShowTreeLines = DevExpress.Utils.DefaultBoolean.[True]
        Me.treeLevels.OptionsView.ShowVertLines = False
        Me.treeLevels.Size = New System.Drawing.Size(186, 268)
        Me.treeLevels.TabIndex = 0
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
        'LevelSelectForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(217, 341)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LevelSelectForm"
        Me.ShowIcon = False
        Me.Text = "标高选择"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.treeLevels, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOk As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents treeLevels As DevExpress.XtraTreeList.TreeList
    Friend WithEvents tlcText As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
