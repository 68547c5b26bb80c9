<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoopLayoutForm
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
        Me.treeLoop = New DevExpress.XtraTreeList.TreeList()
        Me.tlcLoopName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.treeLoop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.treeLoop)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(204, 284)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "系统回路"
        '
        'treeLoop
        '
        Me.treeLoop.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlcLoopName})
        Me.treeLoop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeLoop.Location = New System.Drawing.Point(3, 17)
        Me.treeLoop.Name = "treeLoop"
        Me.treeLoop.OptionsView.ShowCheckBoxes = True
        Me.treeLoop.OptionsView.ShowColumns = False
        Me.treeLoop.OptionsView.ShowHorzLines = False
        Me.treeLoop.OptionsView.ShowIndicator = False
        Me.treeLoop.OptionsView.ShowTreeLines = DevExpress.Utils.DefaultBoolean.[True]
        Me.treeLoop.OptionsView.ShowVertLines = False
        Me.treeLoop.Size = New System.Drawing.Size(198, 264)
        Me.treeLoop.TabIndex = 0
        '
        'tlcLoopName
        '
        Me.tlcLoopName.Caption = "TreeListColumn1"
        Me.tlcLoopName.FieldName = "Text"
        Me.tlcLoopName.Name = "tlcLoopName"
        Me.tlcLoopName.OptionsColumn.AllowEdit = False
        Me.tlcLoopName.OptionsColumn.ReadOnly = True
        Me.tlcLoopName.Visible = True
        Me.tlcLoopName.VisibleIndex = 0
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(27, 306)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(123, 306)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'LoopLayoutForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(228, 339)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LoopLayoutForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "回路配线"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.treeLoop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnOk As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents treeLoop As DevExpress.XtraTreeList.TreeList
    Friend WithEvents tlcLoopName As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
