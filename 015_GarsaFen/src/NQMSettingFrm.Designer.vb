<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NQMSettingFrm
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
        Dim Node3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("已选类型")
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnCtrl = New System.Windows.Forms.Button()
        Me.btnPick = New System.Windows.Forms.Button()
        Me.tvRoomName = New System.Windows.Forms.TreeView()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbDc = New System.Windows.Forms.ComboBox()
        Me.lblDc = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rbtnTP = New System.Windows.Forms.RadioButton()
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
        Me.GroupBox1.Controls.Add(Me.btnCtrl)
        Me.GroupBox1.Controls.Add(Me.btnPick)
        Me.GroupBox1.Controls.Add(Me.tvRoomName)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(164, 322)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "房间/天棚"
        '
        'btnCtrl
        '
        Me.btnCtrl.Location = New System.Drawing.Point(7, 294)
        Me.btnCtrl.Name = "btnCtrl"
        Me.btnCtrl.Size = New System.Drawing.Size(75, 23)
        Me.btnCtrl.TabIndex = 6
        Me.btnCtrl.Text = "视图控制"
        Me.btnCtrl.UseVisualStyleBackColor = True
        Me.btnCtrl.Visible = False
        '
        'btnPick
        '
        Me.btnPick.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPick.Location = New System.Drawing.Point(83, 294)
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
        Node3.Name = "nodeRoom"
        Node3.Text = "已选类型"
        Node3.ToolTipText = "已选类型"
        Me.tvRoomName.Nodes.AddRange(New System.Windows.Forms.TreeNode() {Node3})
        Me.tvRoomName.Size = New System.Drawing.Size(152, 273)
        Me.tvRoomName.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbDc)
        Me.GroupBox2.Controls.Add(Me.lblDc)
        Me.GroupBox2.Location = New System.Drawing.Point(181, 14)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(260, 97)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "参数设置"
        '
        'cbDc
        '
        Me.cbDc.FormattingEnabled = True
        Me.cbDc.Items.AddRange(New Object() {"3000", "3200", "3500", "同板底"})
        Me.cbDc.Location = New System.Drawing.Point(107, 44)
        Me.cbDc.Name = "cbDc"
        Me.cbDc.Size = New System.Drawing.Size(147, 20)
        Me.cbDc.TabIndex = 2
        '
        'lblDc
        '
        Me.lblDc.AutoSize = True
        Me.lblDc.Location = New System.Drawing.Point(18, 47)
        Me.lblDc.Name = "lblDc"
        Me.lblDc.Size = New System.Drawing.Size(83, 12)
        Me.lblDc.TabIndex = 0
        Me.lblDc.Text = "吊顶高度(mm):"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(181, 118)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(260, 108)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "说明"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 33)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(245, 48)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "1.提取：根据不同提取方式，可将房间或吊顶" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "装饰点选或框选到已选类型列表；" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2.参数" &
    "设置：选中树状图""已选类型""字样修" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "改参数，可将子节点参数修改为同一值。"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(374, 308)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(65, 23)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "关  闭"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(236, 308)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(62, 23)
        Me.btnOK.TabIndex = 14
        Me.btnOK.Text = "技  巧"
        Me.btnOK.UseVisualStyleBackColor = True
        Me.btnOK.Visible = False
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(304, 308)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(64, 23)
        Me.btnApply.TabIndex = 13
        Me.btnApply.Text = "应  用"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rbtnTP)
        Me.GroupBox4.Controls.Add(Me.rbtnRoom)
        Me.GroupBox4.Location = New System.Drawing.Point(181, 232)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(260, 61)
        Me.GroupBox4.TabIndex = 16
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "提取方式"
        '
        'rbtnTP
        '
        Me.rbtnTP.AutoSize = True
        Me.rbtnTP.Location = New System.Drawing.Point(174, 24)
        Me.rbtnTP.Name = "rbtnTP"
        Me.rbtnTP.Size = New System.Drawing.Size(71, 16)
        Me.rbtnTP.TabIndex = 1
        Me.rbtnTP.Text = "提取天棚"
        Me.rbtnTP.UseVisualStyleBackColor = True
        '
        'rbtnRoom
        '
        Me.rbtnRoom.AutoSize = True
        Me.rbtnRoom.Checked = True
        Me.rbtnRoom.Location = New System.Drawing.Point(22, 24)
        Me.rbtnRoom.Name = "rbtnRoom"
        Me.rbtnRoom.Size = New System.Drawing.Size(71, 16)
        Me.rbtnRoom.TabIndex = 0
        Me.rbtnRoom.TabStop = True
        Me.rbtnRoom.Text = "提取房间"
        Me.rbtnRoom.UseVisualStyleBackColor = True
        '
        'NQMSettingFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(443, 342)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NQMSettingFrm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "吊顶高度设置"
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
    Friend WithEvents btnPick As System.Windows.Forms.Button
    Friend WithEvents tvRoomName As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbDc As System.Windows.Forms.ComboBox
    Friend WithEvents lblDc As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnTP As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnRoom As System.Windows.Forms.RadioButton
    Friend WithEvents btnCtrl As System.Windows.Forms.Button
End Class
