<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FloorTableCreateForm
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
        Me.rdoBeamFloor = New System.Windows.Forms.RadioButton()
        Me.rdoPoleWall = New System.Windows.Forms.RadioButton()
        Me.rdoByDrawing = New System.Windows.Forms.RadioButton()
        Me.btnPickSingle = New System.Windows.Forms.Button()
        Me.btnMultiple = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdoBeamFloor)
        Me.GroupBox1.Controls.Add(Me.rdoPoleWall)
        Me.GroupBox1.Controls.Add(Me.rdoByDrawing)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(284, 94)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "砼强度等级"
        '
        'rdoBeamFloor
        '
        Me.rdoBeamFloor.AutoSize = True
        Me.rdoBeamFloor.Location = New System.Drawing.Point(12, 63)
        Me.rdoBeamFloor.Name = "rdoBeamFloor"
        Me.rdoBeamFloor.Size = New System.Drawing.Size(119, 16)
        Me.rdoBeamFloor.TabIndex = 2
        Me.rdoBeamFloor.TabStop = True
        Me.rdoBeamFloor.Text = "梁、板砼强度等级"
        Me.rdoBeamFloor.UseVisualStyleBackColor = True
        '
        'rdoPoleWall
        '
        Me.rdoPoleWall.AutoSize = True
        Me.rdoPoleWall.Location = New System.Drawing.Point(12, 41)
        Me.rdoPoleWall.Name = "rdoPoleWall"
        Me.rdoPoleWall.Size = New System.Drawing.Size(119, 16)
        Me.rdoPoleWall.TabIndex = 1
        Me.rdoPoleWall.TabStop = True
        Me.rdoPoleWall.Text = "墙、柱砼强度等级"
        Me.rdoPoleWall.UseVisualStyleBackColor = True
        '
        'rdoByDrawing
        '
        Me.rdoByDrawing.AutoSize = True
        Me.rdoByDrawing.Checked = True
        Me.rdoByDrawing.Location = New System.Drawing.Point(12, 19)
        Me.rdoByDrawing.Name = "rdoByDrawing"
        Me.rdoByDrawing.Size = New System.Drawing.Size(143, 16)
        Me.rdoByDrawing.TabIndex = 0
        Me.rdoByDrawing.TabStop = True
        Me.rdoByDrawing.Text = "依据图纸视图自动判断"
        Me.rdoByDrawing.UseVisualStyleBackColor = True
        '
        'btnPickSingle
        '
        Me.btnPickSingle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPickSingle.Location = New System.Drawing.Point(116, 100)
        Me.btnPickSingle.Name = "btnPickSingle"
        Me.btnPickSingle.Size = New System.Drawing.Size(75, 23)
        Me.btnPickSingle.TabIndex = 1
        Me.btnPickSingle.Text = "点选布置"
        Me.btnPickSingle.UseVisualStyleBackColor = True
        '
        'btnMultiple
        '
        Me.btnMultiple.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMultiple.Location = New System.Drawing.Point(197, 100)
        Me.btnMultiple.Name = "btnMultiple"
        Me.btnMultiple.Size = New System.Drawing.Size(75, 23)
        Me.btnMultiple.TabIndex = 2
        Me.btnMultiple.Text = "批量布置"
        Me.btnMultiple.UseVisualStyleBackColor = True
        '
        'FloorTableCreateForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(284, 132)
        Me.Controls.Add(Me.btnMultiple)
        Me.Controls.Add(Me.btnPickSingle)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FloorTableCreateForm"
        Me.ShowIcon = False
        Me.Text = "层高表"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents rdoBeamFloor As RadioButton
    Friend WithEvents rdoPoleWall As RadioButton
    Friend WithEvents rdoByDrawing As RadioButton
    Friend WithEvents btnPickSingle As Button
    Friend WithEvents btnMultiple As Button
End Class
