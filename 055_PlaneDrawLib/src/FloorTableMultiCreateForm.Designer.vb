<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FloorTableMultiCreateForm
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
        Me.treeDrawingView = New DevExpress.XtraTreeList.TreeList()
        Me.tlcText = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.btnPickPoint = New System.Windows.Forms.Button()
        Me.btnCancle = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.treeDrawingView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.treeDrawingView)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(269, 323)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "图纸视图选择"
        '
        'treeDrawingView
        '
        Me.treeDrawingView.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlcText})
        Me.treeDrawingView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeDrawingView.Location = New System.Drawing.Point(3, 17)
        Me.treeDrawingView.Name = "treeDrawingView"
        Me.treeDrawingView.OptionsView.ShowCheckBoxes = True
        Me.treeDrawingView.OptionsView.ShowColumns = False
        Me.treeDrawingView.OptionsView.ShowIndicator = False
        Me.treeDrawingView.Size = New System.Drawing.Size(263, 303)
        Me.treeDrawingView.TabIndex = 0
        '
        'tlcText
        '
        Me.tlcText.Caption = "图纸名称"
        Me.tlcText.FieldName = "Text"
        Me.tlcText.Name = "tlcText"
        Me.tlcText.OptionsColumn.AllowEdit = False
        Me.tlcText.OptionsColumn.AllowMove = False
        Me.tlcText.OptionsColumn.ReadOnly = True
        Me.tlcText.Visible = True
        Me.tlcText.VisibleIndex = 0
        '
        'btnPickPoint
        '
        Me.btnPickPoint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPickPoint.Location = New System.Drawing.Point(116, 334)
        Me.btnPickPoint.Name = "btnPickPoint"
        Me.btnPickPoint.Size = New System.Drawing.Size(75, 23)
        Me.btnPickPoint.TabIndex = 1
        Me.btnPickPoint.Text = "拾取点"
        Me.btnPickPoint.UseVisualStyleBackColor = True
        '
        'btnCancle
        '
        Me.btnCancle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancle.Location = New System.Drawing.Point(197, 334)
        Me.btnCancle.Name = "btnCancle"
        Me.btnCancle.Size = New System.Drawing.Size(75, 23)
        Me.btnCancle.TabIndex = 2
        Me.btnCancle.Text = "取消"
        Me.btnCancle.UseVisualStyleBackColor = True
        '
        'FloorTableMultiCreateForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(280, 364)
        Me.Controls.Add(Me.btnCancle)
        Me.Controls.Add(Me.btnPickPoint)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.Name = "FloorTableMultiCreateForm"
        Me.ShowIcon = False
        Me.Text = "批量布置图名"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.treeDrawingView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnPickPoint As Button
    Friend WithEvents btnCancle As Button
    Friend WithEvents treeDrawingView As DevExpress.XtraTreeList.TreeList
    Friend WithEvents tlcText As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
