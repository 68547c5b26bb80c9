<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SelectFun
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("柱")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("踢脚")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("窗")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("整体模型")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("图元")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("结构", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode4, TreeNode5, TreeNode6})
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("门")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("窗")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼梯栏杆、台阶坡道")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("屋顶")
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("天窗")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("幕墙")
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("家具")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("卫生器具")
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("栏杆")
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("风管", New System.Windows.Forms.TreeNode() {TreeNode8, TreeNode9, TreeNode10, TreeNode11, TreeNode12, TreeNode13, TreeNode14, TreeNode15, TreeNode16, TreeNode17})
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ConcrateLevel2 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ConcrateLevel1 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.HoleDistance = New System.Windows.Forms.TextBox()
        Me.HoleDistanceCheck = New System.Windows.Forms.CheckBox()
        Me.HoleWidthCheck = New System.Windows.Forms.CheckBox()
        Me.HoleWidth = New System.Windows.Forms.TextBox()
        Me.QTQHDCheck = New System.Windows.Forms.CheckBox()
        Me.QTQHD = New System.Windows.Forms.TextBox()
        Me.BHD2 = New System.Windows.Forms.Label()
        Me.QMcheck = New System.Windows.Forms.CheckBox()
        Me.TPcheck = New System.Windows.Forms.CheckBox()
        Me.LDMcheck = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.BehaviorManager1 = New DevExpress.Utils.Behaviors.BehaviorManager()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.ConcrateLevel2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ConcrateLevel1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BehaviorManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TreeView1
        '
        Me.TreeView1.BackColor = System.Drawing.SystemColors.Control
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        TreeNode1.Name = "节点1"
        TreeNode1.Text = "墙"
        TreeNode2.Name = "节点2"
        TreeNode2.Text = "柱"
        TreeNode3.Name = "节点4"
        TreeNode3.Text = "踢脚"
        TreeNode4.Name = "节点5"
        TreeNode4.Text = "窗"
        TreeNode5.Name = "节点3"
        TreeNode5.Text = "整体模型"
        TreeNode6.Name = "节点7"
        TreeNode6.Text = "图元"
        TreeNode7.Name = "节点6"
        TreeNode7.Text = "结构"
        TreeNode8.Name = "节点12"
        TreeNode8.Text = "门"
        TreeNode9.Name = "节点11"
        TreeNode9.Text = "窗"
        TreeNode10.Name = "节点26"
        TreeNode10.Text = "墙"
        TreeNode11.Name = "节点13"
        TreeNode11.Text = "楼梯栏杆、台阶坡道"
        TreeNode12.Name = "节点14"
        TreeNode12.Text = "屋顶"
        TreeNode13.Name = "节点3"
        TreeNode13.Text = "天窗"
        TreeNode14.Name = "节点7"
        TreeNode14.Text = "幕墙"
        TreeNode15.Name = "节点1"
        TreeNode15.Text = "家具"
        TreeNode16.Name = "节点5"
        TreeNode16.Text = "卫生器具"
        TreeNode17.Name = "节点9"
        TreeNode17.Text = "栏杆"
        TreeNode18.Name = "节点1"
        TreeNode18.Text = "风管"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode7, TreeNode18})
        Me.TreeView1.Size = New System.Drawing.Size(294, 378)
        Me.TreeView1.TabIndex = 12
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(400, 402)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "确定"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(503, 402)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 15
        Me.Button2.Text = "取消"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.TreeView1)
        Me.Panel1.Location = New System.Drawing.Point(4, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(294, 378)
        Me.Panel1.TabIndex = 16
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.ConcrateLevel2)
        Me.Panel2.Controls.Add(Me.ConcrateLevel1)
        Me.Panel2.Controls.Add(Me.HoleDistance)
        Me.Panel2.Controls.Add(Me.HoleDistanceCheck)
        Me.Panel2.Controls.Add(Me.HoleWidthCheck)
        Me.Panel2.Controls.Add(Me.HoleWidth)
        Me.Panel2.Controls.Add(Me.QTQHDCheck)
        Me.Panel2.Controls.Add(Me.QTQHD)
        Me.Panel2.Controls.Add(Me.BHD2)
        Me.Panel2.Controls.Add(Me.QMcheck)
        Me.Panel2.Controls.Add(Me.TPcheck)
        Me.Panel2.Controls.Add(Me.LDMcheck)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Location = New System.Drawing.Point(304, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(274, 378)
        Me.Panel2.TabIndex = 17
        '
        'ConcrateLevel2
        '
        Me.ConcrateLevel2.EditValue = "0.3"
        Me.ConcrateLevel2.Location = New System.Drawing.Point(79, 105)
        Me.ConcrateLevel2.Name = "ConcrateLevel2"
        Me.ConcrateLevel2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ConcrateLevel2.Properties.Items.AddRange(New Object() {"0", "0.1", "0.3", "1000", "2000", "3000", "4000", "5000", "6000", "7000", "8000", "9000", "10000", "10000", "11000"})
        Me.ConcrateLevel2.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.ConcrateLevel2.Size = New System.Drawing.Size(53, 20)
        Me.ConcrateLevel2.TabIndex = 29
        Me.ConcrateLevel2.Visible = False
        '
        'ConcrateLevel1
        '
        Me.ConcrateLevel1.EditValue = "0.1"
        Me.ConcrateLevel1.Location = New System.Drawing.Point(167, 68)
        Me.ConcrateLevel1.Name = "ConcrateLevel1"
        Me.ConcrateLevel1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ConcrateLevel1.Properties.Items.AddRange(New Object() {"0", "0.1", "0.3", "1000", "2000", "3000", "4000", "5000", "6000", "7000", "8000", "9000", "10000", "10000", "11000"})
        Me.ConcrateLevel1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.ConcrateLevel1.Size = New System.Drawing.Size(49, 20)
        Me.ConcrateLevel1.TabIndex = 28
        Me.ConcrateLevel1.Visible = False
        '
        'HoleDistance
        '
        Me.HoleDistance.Location = New System.Drawing.Point(181, 163)
        Me.HoleDistance.Name = "HoleDistance"
        Me.HoleDistance.Size = New System.Drawing.Size(49, 21)
        Me.HoleDistance.TabIndex = 19
        Me.HoleDistance.Visible = False
        '
        'HoleDistanceCheck
        '
        Me.HoleDistanceCheck.AutoSize = True
        Me.HoleDistanceCheck.Checked = True
        Me.HoleDistanceCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.HoleDistanceCheck.Location = New System.Drawing.Point(85, 166)
        Me.HoleDistanceCheck.Name = "HoleDistanceCheck"
        Me.HoleDistanceCheck.Size = New System.Drawing.Size(102, 16)
        Me.HoleDistanceCheck.TabIndex = 18
        Me.HoleDistanceCheck.Text = "洞口定位距离"
        Me.HoleDistanceCheck.UseVisualStyleBackColor = True
        Me.HoleDistanceCheck.Visible = False
        '
        'HoleWidthCheck
        '
        Me.HoleWidthCheck.AutoSize = True
        Me.HoleWidthCheck.Checked = True
        Me.HoleWidthCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.HoleWidthCheck.Location = New System.Drawing.Point(85, 136)
        Me.HoleWidthCheck.Name = "HoleWidthCheck"
        Me.HoleWidthCheck.Size = New System.Drawing.Size(78, 16)
        Me.HoleWidthCheck.TabIndex = 17
        Me.HoleWidthCheck.Text = "洞口宽度"
        Me.HoleWidthCheck.UseVisualStyleBackColor = True
        Me.HoleWidthCheck.Visible = False
        '
        'HoleWidth
        '
        Me.HoleWidth.Location = New System.Drawing.Point(181, 133)
        Me.HoleWidth.Name = "HoleWidth"
        Me.HoleWidth.Size = New System.Drawing.Size(49, 21)
        Me.HoleWidth.TabIndex = 16
        Me.HoleWidth.Visible = False
        '
        'QTQHDCheck
        '
        Me.QTQHDCheck.AutoSize = True
        Me.QTQHDCheck.Checked = True
        Me.QTQHDCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.QTQHDCheck.Location = New System.Drawing.Point(85, 106)
        Me.QTQHDCheck.Name = "QTQHDCheck"
        Me.QTQHDCheck.Size = New System.Drawing.Size(90, 16)
        Me.QTQHDCheck.TabIndex = 15
        Me.QTQHDCheck.Text = "剪力墙厚度"
        Me.QTQHDCheck.UseVisualStyleBackColor = True
        Me.QTQHDCheck.Visible = False
        '
        'QTQHD
        '
        Me.QTQHD.Location = New System.Drawing.Point(181, 104)
        Me.QTQHD.Name = "QTQHD"
        Me.QTQHD.Size = New System.Drawing.Size(49, 21)
        Me.QTQHD.TabIndex = 14
        Me.QTQHD.Visible = False
        '
        'BHD2
        '
        Me.BHD2.AutoSize = True
        Me.BHD2.Font = New System.Drawing.Font("楷体", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.BHD2.Location = New System.Drawing.Point(155, 72)
        Me.BHD2.Name = "BHD2"
        Me.BHD2.Size = New System.Drawing.Size(77, 14)
        Me.BHD2.TabIndex = 13
        Me.BHD2.Text = "板厚度(m)"
        Me.BHD2.Visible = False
        '
        'QMcheck
        '
        Me.QMcheck.AutoSize = True
        Me.QMcheck.Checked = True
        Me.QMcheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.QMcheck.Font = New System.Drawing.Font("楷体", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.QMcheck.Location = New System.Drawing.Point(19, 140)
        Me.QMcheck.Name = "QMcheck"
        Me.QMcheck.Size = New System.Drawing.Size(54, 18)
        Me.QMcheck.TabIndex = 6
        Me.QMcheck.Text = "墙面"
        Me.QMcheck.UseVisualStyleBackColor = True
        Me.QMcheck.Visible = False
        '
        'TPcheck
        '
        Me.TPcheck.AutoSize = True
        Me.TPcheck.Checked = True
        Me.TPcheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TPcheck.Font = New System.Drawing.Font("楷体", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.TPcheck.Location = New System.Drawing.Point(19, 118)
        Me.TPcheck.Name = "TPcheck"
        Me.TPcheck.Size = New System.Drawing.Size(54, 18)
        Me.TPcheck.TabIndex = 5
        Me.TPcheck.Text = "踢脚"
        Me.TPcheck.UseVisualStyleBackColor = True
        Me.TPcheck.Visible = False
        '
        'LDMcheck
        '
        Me.LDMcheck.AutoSize = True
        Me.LDMcheck.Checked = True
        Me.LDMcheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LDMcheck.Font = New System.Drawing.Font("楷体", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.LDMcheck.Location = New System.Drawing.Point(19, 96)
        Me.LDMcheck.Name = "LDMcheck"
        Me.LDMcheck.Size = New System.Drawing.Size(68, 18)
        Me.LDMcheck.TabIndex = 4
        Me.LDMcheck.Text = "楼地面"
        Me.LDMcheck.UseVisualStyleBackColor = True
        Me.LDMcheck.Visible = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("楷体", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(241, 343)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        Me.Label1.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(12, 402)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 18
        Me.Button3.Text = "全选"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(103, 402)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 19
        Me.Button4.Text = "全不选"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'SelectFun
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(590, 437)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("楷体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectFun"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "需检查专业及内容"
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.ConcrateLevel2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ConcrateLevel1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BehaviorManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TreeView1 As TreeView
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents BehaviorManager1 As DevExpress.Utils.Behaviors.BehaviorManager
    Friend WithEvents QMcheck As CheckBox
    Friend WithEvents TPcheck As CheckBox
    Friend WithEvents LDMcheck As CheckBox
    Friend WithEvents BHD2 As Label
    Friend WithEvents QTQHDCheck As CheckBox
    Friend WithEvents QTQHD As TextBox
    Friend WithEvents HoleDistance As TextBox
    Friend WithEvents HoleDistanceCheck As CheckBox
    Friend WithEvents HoleWidthCheck As CheckBox
    Friend WithEvents HoleWidth As TextBox
    Friend WithEvents ConcrateLevel2 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ConcrateLevel1 As DevExpress.XtraEditors.ComboBoxEdit
End Class
