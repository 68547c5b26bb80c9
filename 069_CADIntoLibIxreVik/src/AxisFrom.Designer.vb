<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AxisFrom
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AxisFrom))
        Me.spt1 = New System.Windows.Forms.SplitContainer()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.BtnSelect = New System.Windows.Forms.Button()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ListZF = New System.Windows.Forms.ListBox()
        Me.BtnDelZfAll = New System.Windows.Forms.Button()
        Me.BtnGetZF = New System.Windows.Forms.Button()
        Me.BtnDelZF = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.BtnDelZlAll = New System.Windows.Forms.Button()
        Me.ListZL = New System.Windows.Forms.ListBox()
        Me.BtnDelLine = New System.Windows.Forms.Button()
        Me.BtnGetZL = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        CType(Me.spt1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spt1.Panel1.SuspendLayout()
        Me.spt1.Panel2.SuspendLayout()
        Me.spt1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'spt1
        '
        Me.spt1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.spt1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spt1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.spt1.IsSplitterFixed = True
        Me.spt1.Location = New System.Drawing.Point(0, 0)
        Me.spt1.Name = "spt1"
        Me.spt1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spt1.Panel1
        '
        Me.spt1.Panel1.Controls.Add(Me.BtnSelect)
        Me.spt1.Panel1.Controls.Add(Me.Label1)
        Me.spt1.Panel1.Controls.Add(Me.BtnChange)
        Me.spt1.Panel1.Controls.Add(Me.Button1)
        Me.spt1.Panel1.Controls.Add(Me.GroupBox2)
        Me.spt1.Panel1.Controls.Add(Me.GroupBox3)
        '
        'spt1.Panel2
        '
        Me.spt1.Panel2.Controls.Add(Me.GroupBox1)
        Me.spt1.Size = New System.Drawing.Size(414, 284)
        Me.spt1.SplitterDistance = 170
        Me.spt1.TabIndex = 0
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Checked = True
        Me.cbShow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShow.Location = New System.Drawing.Point(91, 0)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 38
        Me.cbShow.Text = "只显示已提取图层"
        Me.cbShow.UseVisualStyleBackColor = True
        Me.cbShow.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.Font = New System.Drawing.Font("宋体", 6.0!)
        Me.Label1.Location = New System.Drawing.Point(68, 136)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 8)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "▼"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Button1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Button1.Location = New System.Drawing.Point(10, 127)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 25)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "使用说明"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.UseVisualStyleBackColor = False
        '
        'BtnSelect
        '
        Me.BtnSelect.Location = New System.Drawing.Point(245, 127)
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.Size = New System.Drawing.Size(75, 25)
        Me.BtnSelect.TabIndex = 3
        Me.BtnSelect.Text = "框选转化"
        Me.BtnSelect.UseVisualStyleBackColor = True
        '
        'BtnChange
        '
        Me.BtnChange.Location = New System.Drawing.Point(326, 127)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(75, 25)
        Me.BtnChange.TabIndex = 1
        Me.BtnChange.Text = "一键转化"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbShow)
        Me.GroupBox2.Controls.Add(Me.ListZF)
        Me.GroupBox2.Controls.Add(Me.BtnDelZfAll)
        Me.GroupBox2.Controls.Add(Me.BtnGetZF)
        Me.GroupBox2.Controls.Add(Me.BtnDelZF)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 117)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "提取轴符图层"
        '
        'ListZF
        '
        Me.ListZF.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListZF.FormattingEnabled = True
        Me.ListZF.ItemHeight = 12
        Me.ListZF.Location = New System.Drawing.Point(6, 20)
        Me.ListZF.Name = "ListZF"
        Me.ListZF.Size = New System.Drawing.Size(120, 88)
        Me.ListZF.TabIndex = 1
        '
        'BtnDelZfAll
        '
        Me.BtnDelZfAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZfAll.Location = New System.Drawing.Point(132, 82)
        Me.BtnDelZfAll.Name = "BtnDelZfAll"
        Me.BtnDelZfAll.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZfAll.TabIndex = 4
        Me.BtnDelZfAll.Text = "清空"
        Me.BtnDelZfAll.UseVisualStyleBackColor = True
        '
        'BtnGetZF
        '
        Me.BtnGetZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZF.Location = New System.Drawing.Point(134, 20)
        Me.BtnGetZF.Name = "BtnGetZF"
        Me.BtnGetZF.Size = New System.Drawing.Size(60, 25)
        Me.BtnGetZF.TabIndex = 2
        Me.BtnGetZF.Text = "提取"
        Me.BtnGetZF.UseVisualStyleBackColor = True
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZF.Location = New System.Drawing.Point(134, 51)
        Me.BtnDelZF.Name = "BtnDelZF"
        Me.BtnDelZF.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZF.TabIndex = 3
        Me.BtnDelZF.Text = "删除"
        Me.BtnDelZF.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.BtnDelZlAll)
        Me.GroupBox3.Controls.Add(Me.ListZL)
        Me.GroupBox3.Controls.Add(Me.BtnDelLine)
        Me.GroupBox3.Controls.Add(Me.BtnGetZL)
        Me.GroupBox3.Location = New System.Drawing.Point(209, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(200, 117)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "提取轴线图层"
        '
        'BtnDelZlAll
        '
        Me.BtnDelZlAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZlAll.Location = New System.Drawing.Point(132, 82)
        Me.BtnDelZlAll.Name = "BtnDelZlAll"
        Me.BtnDelZlAll.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZlAll.TabIndex = 5
        Me.BtnDelZlAll.Text = "清空"
        Me.BtnDelZlAll.UseVisualStyleBackColor = True
        '
        'ListZL
        '
        Me.ListZL.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ListZL.FormattingEnabled = True
        Me.ListZL.ItemHeight = 12
        Me.ListZL.Location = New System.Drawing.Point(6, 20)
        Me.ListZL.Name = "ListZL"
        Me.ListZL.Size = New System.Drawing.Size(120, 88)
        Me.ListZL.TabIndex = 1
        '
        'BtnDelLine
        '
        Me.BtnDelLine.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelLine.Location = New System.Drawing.Point(132, 51)
        Me.BtnDelLine.Name = "BtnDelLine"
        Me.BtnDelLine.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelLine.TabIndex = 4
        Me.BtnDelLine.Text = "删除"
        Me.BtnDelLine.UseVisualStyleBackColor = True
        '
        'BtnGetZL
        '
        Me.BtnGetZL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZL.Location = New System.Drawing.Point(132, 20)
        Me.BtnGetZL.Name = "BtnGetZL"
        Me.BtnGetZL.Size = New System.Drawing.Size(60, 25)
        Me.BtnGetZL.TabIndex = 3
        Me.BtnGetZL.Text = "提取"
        Me.BtnGetZL.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(406, 92)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "说 明："
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Location = New System.Drawing.Point(3, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(400, 72)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "1.轴符提取：任意选择一个轴符，同图层的轴符将隐藏，提取直至轴符图层全部隐藏，单击右键，点击取消或按""ESC""键退出提" & _
    "取操作。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2.轴线提取：任意选择一个轴线，同图层的轴线" & _
    "将隐藏，提取直至轴线图层全部隐藏，单击右键，点击取消或按""ESC""键退出提取操作。"
        '
        'AxisFrom
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(414, 284)
        Me.Controls.Add(Me.spt1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "AxisFrom"
        Me.ShowIcon = False
        Me.Text = "轴网转化"
        Me.spt1.Panel1.ResumeLayout(False)
        Me.spt1.Panel2.ResumeLayout(False)
        CType(Me.spt1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spt1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents spt1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ListZF As System.Windows.Forms.ListBox
    Friend WithEvents ListZL As System.Windows.Forms.ListBox
    Friend WithEvents BtnDelZF As System.Windows.Forms.Button
    Friend WithEvents BtnGetZF As System.Windows.Forms.Button
    Friend WithEvents BtnDelLine As System.Windows.Forms.Button
    Friend WithEvents BtnGetZL As System.Windows.Forms.Button
    Friend WithEvents BtnChange As System.Windows.Forms.Button
    Friend WithEvents BtnDelZfAll As System.Windows.Forms.Button
    Friend WithEvents BtnDelZlAll As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnSelect As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbShow As System.Windows.Forms.CheckBox
End Class
