<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InForm))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TreeCADLayer = New System.Windows.Forms.TreeView()
        Me.BtnNot = New System.Windows.Forms.Button()
        Me.BtnAll = New System.Windows.Forms.Button()
        Me.pnlshow = New System.Windows.Forms.Panel()
        Me.BtnInto = New System.Windows.Forms.Button()
        Me.TextFileName = New System.Windows.Forms.TextBox()
        Me.BtnOpen = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnQYinto = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxScaling = New System.Windows.Forms.TextBox()
        Me.BtnLookIn = New System.Windows.Forms.Button()
        Me.BtnNameTQ = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.TreeCADLayer)
        Me.Panel1.Controls.Add(Me.BtnNot)
        Me.Panel1.Controls.Add(Me.BtnAll)
        Me.Panel1.Location = New System.Drawing.Point(3, 31)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(173, 517)
        Me.Panel1.TabIndex = 0
        '
        'TreeCADLayer
        '
        Me.TreeCADLayer.CheckBoxes = True
        Me.TreeCADLayer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCADLayer.Location = New System.Drawing.Point(0, 0)
        Me.TreeCADLayer.Name = "TreeCADLayer"
        Me.TreeCADLayer.Size = New System.Drawing.Size(169, 513)
        Me.TreeCADLayer.TabIndex = 6
        '
        'BtnNot
        '
        Me.BtnNot.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnNot.Location = New System.Drawing.Point(115, 487)
        Me.BtnNot.Name = "BtnNot"
        Me.BtnNot.Size = New System.Drawing.Size(51, 23)
        Me.BtnNot.TabIndex = 0
        Me.BtnNot.Text = "全不选"
        Me.BtnNot.UseVisualStyleBackColor = True
        '
        'BtnAll
        '
        Me.BtnAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAll.Location = New System.Drawing.Point(3, 487)
        Me.BtnAll.Name = "BtnAll"
        Me.BtnAll.Size = New System.Drawing.Size(58, 23)
        Me.BtnAll.TabIndex = 0
        Me.BtnAll.Text = "全选"
        Me.BtnAll.UseVisualStyleBackColor = True
        '
        'pnlshow
        '
        Me.pnlshow.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlshow.BackColor = System.Drawing.SystemColors.ControlText
        Me.pnlshow.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlshow.Location = New System.Drawing.Point(182, 31)
        Me.pnlshow.Name = "pnlshow"
        Me.pnlshow.Size = New System.Drawing.Size(785, 488)
        Me.pnlshow.TabIndex = 1
        '
        'BtnInto
        '
        Me.BtnInto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnInto.Location = New System.Drawing.Point(730, 525)
        Me.BtnInto.Name = "BtnInto"
        Me.BtnInto.Size = New System.Drawing.Size(75, 23)
        Me.BtnInto.TabIndex = 2
        Me.BtnInto.Text = "全部导入"
        Me.BtnInto.UseVisualStyleBackColor = True
        '
        'TextFileName
        '
        Me.TextFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextFileName.Location = New System.Drawing.Point(170, 4)
        Me.TextFileName.Name = "TextFileName"
        Me.TextFileName.Size = New System.Drawing.Size(519, 21)
        Me.TextFileName.TabIndex = 3
        '
        'BtnOpen
        '
        Me.BtnOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOpen.Location = New System.Drawing.Point(695, 2)
        Me.BtnOpen.Name = "BtnOpen"
        Me.BtnOpen.Size = New System.Drawing.Size(87, 23)
        Me.BtnOpen.TabIndex = 4
        Me.BtnOpen.Text = "打开CAD文件"
        Me.BtnOpen.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(161, 12)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "文件名(2004 dxf (*.dxf))："
        '
        'BtnQYinto
        '
        Me.BtnQYinto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnQYinto.Location = New System.Drawing.Point(649, 525)
        Me.BtnQYinto.Name = "BtnQYinto"
        Me.BtnQYinto.Size = New System.Drawing.Size(75, 23)
        Me.BtnQYinto.TabIndex = 7
        Me.BtnQYinto.Text = "区域导入"
        Me.BtnQYinto.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.Location = New System.Drawing.Point(873, 525)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(75, 23)
        Me.BtnClose.TabIndex = 8
        Me.BtnClose.Text = "关闭"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(207, 531)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "导入名称："
        '
        'TextName
        '
        Me.TextName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextName.Location = New System.Drawing.Point(278, 528)
        Me.TextName.Name = "TextName"
        Me.TextName.Size = New System.Drawing.Size(149, 21)
        Me.TextName.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(789, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(101, 12)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "打开缩放的倍数："
        '
        'TextBoxScaling
        '
        Me.TextBoxScaling.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxScaling.Location = New System.Drawing.Point(889, 4)
        Me.TextBoxScaling.Name = "TextBoxScaling"
        Me.TextBoxScaling.Size = New System.Drawing.Size(66, 21)
        Me.TextBoxScaling.TabIndex = 12
        Me.TextBoxScaling.Text = "1"
        '
        'BtnLookIn
        '
        Me.BtnLookIn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnLookIn.Location = New System.Drawing.Point(568, 526)
        Me.BtnLookIn.Name = "BtnLookIn"
        Me.BtnLookIn.Size = New System.Drawing.Size(75, 23)
        Me.BtnLookIn.TabIndex = 7
        Me.BtnLookIn.Text = "显示导入"
        Me.BtnLookIn.UseVisualStyleBackColor = True
        '
        'BtnNameTQ
        '
        Me.BtnNameTQ.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnNameTQ.Location = New System.Drawing.Point(456, 526)
        Me.BtnNameTQ.Name = "BtnNameTQ"
        Me.BtnNameTQ.Size = New System.Drawing.Size(106, 23)
        Me.BtnNameTQ.TabIndex = 13
        Me.BtnNameTQ.Text = "导入名称提取"
        Me.BtnNameTQ.UseVisualStyleBackColor = True
        '
        'InForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(967, 550)
        Me.Controls.Add(Me.BtnNameTQ)
        Me.Controls.Add(Me.TextBoxScaling)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.BtnLookIn)
        Me.Controls.Add(Me.BtnQYinto)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.BtnOpen)
        Me.Controls.Add(Me.TextFileName)
        Me.Controls.Add(Me.BtnInto)
        Me.Controls.Add(Me.pnlshow)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "InForm"
        Me.Text = "CAD导入"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlshow As System.Windows.Forms.Panel
    Friend WithEvents BtnInto As System.Windows.Forms.Button
    Friend WithEvents TextFileName As System.Windows.Forms.TextBox
    Friend WithEvents BtnOpen As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BtnQYinto As System.Windows.Forms.Button
    Friend WithEvents BtnNot As System.Windows.Forms.Button
    Friend WithEvents BtnAll As System.Windows.Forms.Button
    Friend WithEvents TreeCADLayer As System.Windows.Forms.TreeView
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxScaling As System.Windows.Forms.TextBox
    Friend WithEvents BtnLookIn As System.Windows.Forms.Button
    Friend WithEvents BtnNameTQ As System.Windows.Forms.Button
End Class
