<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectType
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
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("柱")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("板")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("全部构件", New System.Windows.Forms.TreeNode() {TreeNode3, TreeNode4, TreeNode5, TreeNode6})
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("全部楼层")
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Replace = New DevExpress.XtraEditors.SimpleButton()
        Me.Confirm = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.AllGj = New System.Windows.Forms.TreeView()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.AllFloor = New System.Windows.Forms.TreeView()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Replace)
        Me.GroupBox1.Controls.Add(Me.Confirm)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 11)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(443, 421)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'Replace
        '
        Me.Replace.Location = New System.Drawing.Point(356, 384)
        Me.Replace.Name = "Replace"
        Me.Replace.Size = New System.Drawing.Size(75, 23)
        Me.Replace.TabIndex = 2
        Me.Replace.Text = "取消"
        '
        'Confirm
        '
        Me.Confirm.Location = New System.Drawing.Point(237, 384)
        Me.Confirm.Name = "Confirm"
        Me.Confirm.Size = New System.Drawing.Size(75, 23)
        Me.Confirm.TabIndex = 1
        Me.Confirm.Text = "确定"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.AllGj)
        Me.GroupBox3.Location = New System.Drawing.Point(237, 20)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(200, 345)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "选择构件类型"
        '
        'AllGj
        '
        Me.AllGj.CheckBoxes = True
        Me.AllGj.Location = New System.Drawing.Point(6, 20)
        Me.AllGj.Name = "AllGj"
        TreeNode3.Name = "节点1"
        TreeNode3.Text = "柱"
        TreeNode4.Name = "节点2"
        TreeNode4.Text = "梁"
        TreeNode5.Name = "节点1"
        TreeNode5.Text = "墙"
        TreeNode6.Name = "节点2"
        TreeNode6.Text = "板"
        TreeNode7.Name = "节点0"
        TreeNode7.Text = "全部构件"
        Me.AllGj.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode7})
        Me.AllGj.Size = New System.Drawing.Size(188, 319)
        Me.AllGj.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.AllFloor)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 20)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 345)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "选择楼层"
        '
        'AllFloor
        '
        Me.AllFloor.CheckBoxes = True
        Me.AllFloor.Location = New System.Drawing.Point(6, 20)
        Me.AllFloor.Name = "AllFloor"
        TreeNode8.Name = "节点0"
        TreeNode8.Text = "全部楼层"
        Me.AllFloor.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode8})
        Me.AllFloor.Size = New System.Drawing.Size(188, 319)
        Me.AllFloor.TabIndex = 0
        '
        'SelectType
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(461, 444)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "SelectType"
        Me.Text = "选择要生成下料表的构件类型"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents AllGj As TreeView
    Friend WithEvents AllFloor As TreeView
    Friend WithEvents Replace As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Confirm As DevExpress.XtraEditors.SimpleButton
End Class
