<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LDMSettingFrm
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
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("已选类型")
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnPick = New System.Windows.Forms.Button()
        Me.tvRoomName = New System.Windows.Forms.TreeView()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbHtt = New System.Windows.Forms.ComboBox()
        Me.cbDc = New System.Windows.Forms.ComboBox()
        Me.lblHtt = New System.Windows.Forms.Label()
        Me.lblDc = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rbtnLDM = New System.Windows.Forms.RadioButton()
        Me.rbtnRoom = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.btnPick)
        Me.GroupBox1.Controls.Add(Me.tvRoomName)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(164, 325)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "房间/楼地面"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(6, 298)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "视图控制"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'btnPick
        '
        Me.btnPick.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPick.Location = New System.Drawing.Point(83, 298)
        Me.btnPick.Name = "btnPick"
        Me.btnPick.Size = New System.Drawing.Size(75, 23)
        Me.btnPick.TabIndex = 5
        Me.btnPick.Text = "提  取"
        Me.btnPick.UseVisualStyleBackColor = True
        '
        'tvRoomName
        '
        Me.tvRoomName.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvRoomName.Location = New System.Drawing.Point(6, 20)
        Me.tvRoomName.Name = "tvRoomName"
        TreeNode1.Name = "nodeRoom"
        TreeNode1.Text = "已选类型"
        TreeNode1.ToolTipText = "已选类型"
        Me.tvRoomName.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1})
        Me.tvRoomName.Size = New System.Drawing.Size(152, 276)
        Me.tvRoomName.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.cbHtt)
        Me.GroupBox2.Controls.Add(Me.cbDc)
        Me.GroupBox2.Controls.Add(Me.lblHtt)
        Me.GroupBox2.Controls.Add(Me.lblDc)
        Me.GroupBox2.Location = New System.Drawing.Point(182, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(259, 103)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "参数设置"
        '
        'cbHtt
        '
        Me.cbHtt.FormattingEnabled = True
        Me.cbHtt.Items.AddRange(New Object() {"100", "150", "180", "随附加尺寸"})
        Me.cbHtt.Location = New System.Drawing.Point(109, 63)
        Me.cbHtt.Name = "cbHtt"
        Me.cbHtt.Size = New System.Drawing.Size(140, 20)
        Me.cbHtt.TabIndex = 3
        '
        'cbDc
        '
        Me.cbDc.FormattingEnabled = True
        Me.cbDc.Items.AddRange(New Object() {"60", "80", "100", "随附加尺寸"})
        Me.cbDc.Location = New System.Drawing.Point(109, 30)
        Me.cbDc.Name = "cbDc"
        Me.cbDc.Size = New System.Drawing.Size(140, 20)
        Me.cbDc.TabIndex = 2
        '
        'lblHtt
        '
        Me.lblHtt.AutoSize = True
        Me.lblHtt.Location = New System.Drawing.Point(20, 66)
        Me.lblHtt.Name = "lblHtt"
        Me.lblHtt.Size = New System.Drawing.Size(71, 12)
        Me.lblHtt.TabIndex = 1
        Me.lblHtt.Text = "回填土(mm):"
        '
        'lblDc
        '
        Me.lblDc.AutoSize = True
        Me.lblDc.Location = New System.Drawing.Point(20, 33)
        Me.lblDc.Name = "lblDc"
        Me.lblDc.Size = New System.Drawing.Size(59, 12)
        Me.lblDc.TabIndex = 0
        Me.lblDc.Text = "垫层(mm):"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(181, 128)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(260, 100)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "说明"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(245, 48)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "1.提取：根据不同提取方式，可将房间或楼地" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "面装饰点选或框选到已选类型列表；" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2.参数设置：选中树状图" & Global.Microsoft.VisualBasic.ChrW(34) & "已选类型" & Global.Microsoft.VisualBasic.ChrW(34) & "字样修" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "改参数，可将子节点参数修改为同一值。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(183, 310)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(84, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "确  定"
        Me.btnOK.UseVisualStyleBackColor = True
        Me.btnOK.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(354, 310)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(84, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "关  闭"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Location = New System.Drawing.Point(269, 310)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(84, 23)
        Me.btnApply.TabIndex = 6
        Me.btnApply.Text = "应  用"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.rbtnLDM)
        Me.GroupBox4.Controls.Add(Me.rbtnRoom)
        Me.GroupBox4.Location = New System.Drawing.Point(182, 234)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(259, 70)
        Me.GroupBox4.TabIndex = 9
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "提取方式"
        '
        'rbtnLDM
        '
        Me.rbtnLDM.AutoSize = True
        Me.rbtnLDM.Location = New System.Drawing.Point(152, 28)
        Me.rbtnLDM.Name = "rbtnLDM"
        Me.rbtnLDM.Size = New System.Drawing.Size(83, 16)
        Me.rbtnLDM.TabIndex = 1
        Me.rbtnLDM.Text = "提取楼地面"
        Me.rbtnLDM.UseVisualStyleBackColor = True
        '
        'rbtnRoom
        '
        Me.rbtnRoom.AutoSize = True
        Me.rbtnRoom.Checked = True
        Me.rbtnRoom.Location = New System.Drawing.Point(22, 28)
        Me.rbtnRoom.Name = "rbtnRoom"
        Me.rbtnRoom.Size = New System.Drawing.Size(71, 16)
        Me.rbtnRoom.TabIndex = 0
        Me.rbtnRoom.TabStop = True
        Me.rbtnRoom.Text = "提取房间"
        Me.rbtnRoom.UseVisualStyleBackColor = True
        '
        'LDMSettingFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(443, 342)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LDMSettingFrm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "楼地面设置"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tvRoomName As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblHtt As System.Windows.Forms.Label
    Friend WithEvents lblDc As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cbHtt As System.Windows.Forms.ComboBox
    Friend WithEvents cbDc As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnPick As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnLDM As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnRoom As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
