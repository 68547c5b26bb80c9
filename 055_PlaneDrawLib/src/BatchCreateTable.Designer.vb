<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BatchCreateTable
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
        Me.DrawingBatch = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.SelectPoint = New DevExpress.XtraEditors.SimpleButton()
        Me.BcClose = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DrawingBatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DrawingBatch)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(231, 331)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "图纸视图选择"
        '
        'DrawingBatch
        '
        Me.DrawingBatch.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.DrawingBatch.Location = New System.Drawing.Point(6, 14)
        Me.DrawingBatch.Name = "DrawingBatch"
        Me.DrawingBatch.OptionsBehavior.Editable = False
        Me.DrawingBatch.OptionsBehavior.ReadOnly = True
        Me.DrawingBatch.OptionsView.ShowCheckBoxes = True
        Me.DrawingBatch.OptionsView.ShowColumns = False
        Me.DrawingBatch.OptionsView.ShowHorzLines = False
        Me.DrawingBatch.OptionsView.ShowIndicator = False
        Me.DrawingBatch.Size = New System.Drawing.Size(219, 312)
        Me.DrawingBatch.TabIndex = 0
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(12, 349)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(180, 14)
        Me.LabelControl1.TabIndex = 1
        Me.LabelControl1.Text = "说明：根据相应图纸内容生成表格"
        '
        'SelectPoint
        '
        Me.SelectPoint.Location = New System.Drawing.Point(67, 369)
        Me.SelectPoint.Name = "SelectPoint"
        Me.SelectPoint.Size = New System.Drawing.Size(75, 23)
        Me.SelectPoint.TabIndex = 2
        Me.SelectPoint.Text = "拾取点"
        '
        'BcClose
        '
        Me.BcClose.Location = New System.Drawing.Point(158, 369)
        Me.BcClose.Name = "BcClose"
        Me.BcClose.Size = New System.Drawing.Size(75, 23)
        Me.BcClose.TabIndex = 3
        Me.BcClose.Text = "关闭"
        '
        'BatchCreateTable
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(240, 400)
        Me.Controls.Add(Me.BcClose)
        Me.Controls.Add(Me.SelectPoint)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BatchCreateTable"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "批量布置"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.DrawingBatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents SelectPoint As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BcClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents DrawingBatch As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
