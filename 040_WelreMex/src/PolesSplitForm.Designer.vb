<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolesSplitForm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.treeLevel = New System.Windows.Forms.TreeView()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.btnUnSelect = New System.Windows.Forms.Button()
        Me.btnReSelect = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chbWall = New System.Windows.Forms.CheckBox()
        Me.chbPole = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.treeLevel)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 72)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(206, 270)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "标高选择"
        '
        'treeLevel
        '
        Me.treeLevel.CheckBoxes = True
        Me.treeLevel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeLevel.Location = New System.Drawing.Point(3, 17)
        Me.treeLevel.Name = "treeLevel"
        Me.treeLevel.ShowLines = False
        Me.treeLevel.Size = New System.Drawing.Size(200, 250)
        Me.treeLevel.TabIndex = 0
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.Location = New System.Drawing.Point(30, 348)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectAll.TabIndex = 2
        Me.btnSelectAll.Text = "全选"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'btnUnSelect
        '
        Me.btnUnSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUnSelect.Location = New System.Drawing.Point(124, 348)
        Me.btnUnSelect.Name = "btnUnSelect"
        Me.btnUnSelect.Size = New System.Drawing.Size(75, 23)
        Me.btnUnSelect.TabIndex = 3
        Me.btnUnSelect.Text = "全不选"
        Me.btnUnSelect.UseVisualStyleBackColor = True
        '
        'btnReSelect
        '
        Me.btnReSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReSelect.Location = New System.Drawing.Point(30, 377)
        Me.btnReSelect.Name = "btnReSelect"
        Me.btnReSelect.Size = New System.Drawing.Size(75, 23)
        Me.btnReSelect.TabIndex = 4
        Me.btnReSelect.Text = "框选拆分"
        Me.btnReSelect.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(124, 377)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "关闭"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.chbWall)
        Me.GroupBox2.Controls.Add(Me.chbPole)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(206, 54)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "构件类型"
        '
        'chbWall
        '
        Me.chbWall.AutoSize = True
        Me.chbWall.Checked = True
        Me.chbWall.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbWall.Location = New System.Drawing.Point(127, 20)
        Me.chbWall.Name = "chbWall"
        Me.chbWall.Size = New System.Drawing.Size(36, 16)
        Me.chbWall.TabIndex = 1
        Me.chbWall.Text = "墙"
        Me.chbWall.UseVisualStyleBackColor = True
        '
        'chbPole
        '
        Me.chbPole.AutoSize = True
        Me.chbPole.Checked = True
        Me.chbPole.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbPole.Location = New System.Drawing.Point(34, 20)
        Me.chbPole.Name = "chbPole"
        Me.chbPole.Size = New System.Drawing.Size(36, 16)
        Me.chbPole.TabIndex = 0
        Me.chbPole.Text = "柱"
        Me.chbPole.UseVisualStyleBackColor = True
        '
        'PolesSplitForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(230, 411)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnReSelect)
        Me.Controls.Add(Me.btnUnSelect)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PolesSplitForm"
        Me.ShowIcon = False
        Me.Text = "构件拆分"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnUnSelect As System.Windows.Forms.Button
    Friend WithEvents btnReSelect As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents treeLevel As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chbWall As System.Windows.Forms.CheckBox
    Friend WithEvents chbPole As System.Windows.Forms.CheckBox
End Class
