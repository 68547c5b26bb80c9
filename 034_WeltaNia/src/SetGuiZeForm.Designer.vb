<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetGuiZeForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetGuiZeForm))
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkCboxCategory = New DevExpress.XtraEditors.CheckedComboBoxEdit()
        Me.tvClassname = New System.Windows.Forms.TreeView()
        Me.btnCollapse = New System.Windows.Forms.Button()
        Me.btnExpand = New System.Windows.Forms.Button()
        Me.btnCountItemNotAll = New System.Windows.Forms.Button()
        Me.btnCountItemAll = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.btnAllType = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkCboxCountItem = New DevExpress.XtraEditors.CheckedComboBoxEdit()
        Me.tvCountItem = New System.Windows.Forms.TreeView()
        Me.btnFloorSetting = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.GroupBox2.SuspendLayout()
        CType(Me.chkCboxCategory.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.chkCboxCountItem.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(268, 410)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(82, 24)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(359, 410)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(82, 24)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "关闭"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GroupBox2.Controls.Add(Me.chkCboxCategory)
        Me.GroupBox2.Controls.Add(Me.tvClassname)
        Me.GroupBox2.Controls.Add(Me.btnCollapse)
        Me.GroupBox2.Controls.Add(Me.btnExpand)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(194, 396)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "选择构件类型"
        '
        'chkCboxCategory
        '
        Me.chkCboxCategory.Location = New System.Drawing.Point(7, 17)
        Me.chkCboxCategory.Name = "chkCboxCategory"
        Me.chkCboxCategory.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.chkCboxCategory.Size = New System.Drawing.Size(182, 20)
        Me.chkCboxCategory.TabIndex = 4
        Me.chkCboxCategory.Visible = False
        '
        'tvClassname
        '
        Me.tvClassname.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvClassname.Location = New System.Drawing.Point(6, 20)
        Me.tvClassname.Name = "tvClassname"
        Me.tvClassname.Size = New System.Drawing.Size(183, 343)
        Me.tvClassname.TabIndex = 0
        '
        'btnCollapse
        '
        Me.btnCollapse.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCollapse.Location = New System.Drawing.Point(73, 369)
        Me.btnCollapse.Name = "btnCollapse"
        Me.btnCollapse.Size = New System.Drawing.Size(60, 21)
        Me.btnCollapse.TabIndex = 6
        Me.btnCollapse.Text = "收 缩"
        Me.btnCollapse.UseVisualStyleBackColor = True
        '
        'btnExpand
        '
        Me.btnExpand.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnExpand.Location = New System.Drawing.Point(7, 369)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(60, 21)
        Me.btnExpand.TabIndex = 5
        Me.btnExpand.Text = "展 开"
        Me.btnExpand.UseVisualStyleBackColor = True
        '
        'btnCountItemNotAll
        '
        Me.btnCountItemNotAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCountItemNotAll.Location = New System.Drawing.Point(71, 369)
        Me.btnCountItemNotAll.Name = "btnCountItemNotAll"
        Me.btnCountItemNotAll.Size = New System.Drawing.Size(60, 21)
        Me.btnCountItemNotAll.TabIndex = 2
        Me.btnCountItemNotAll.Text = "全不选"
        Me.btnCountItemNotAll.UseVisualStyleBackColor = True
        '
        'btnCountItemAll
        '
        Me.btnCountItemAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCountItemAll.Location = New System.Drawing.Point(8, 369)
        Me.btnCountItemAll.Name = "btnCountItemAll"
        Me.btnCountItemAll.Size = New System.Drawing.Size(60, 21)
        Me.btnCountItemAll.TabIndex = 3
        Me.btnCountItemAll.Text = "全 选"
        Me.btnCountItemAll.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnAllType)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnFloorSetting)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Cancel_Button)
        Me.SplitContainer1.Panel1.Controls.Add(Me.OK_Button)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ProgressBar2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ProgressBar1)
        Me.SplitContainer1.Panel2Collapsed = True
        Me.SplitContainer1.Size = New System.Drawing.Size(451, 444)
        Me.SplitContainer1.SplitterDistance = 346
        Me.SplitContainer1.TabIndex = 3
        '
        'btnAllType
        '
        Me.btnAllType.Location = New System.Drawing.Point(98, 410)
        Me.btnAllType.Name = "btnAllType"
        Me.btnAllType.Size = New System.Drawing.Size(141, 24)
        Me.btnAllType.TabIndex = 8
        Me.btnAllType.Text = "选择所有类型计算项目"
        Me.btnAllType.UseVisualStyleBackColor = True
        Me.btnAllType.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GroupBox1.Controls.Add(Me.chkCboxCountItem)
        Me.GroupBox1.Controls.Add(Me.tvCountItem)
        Me.GroupBox1.Controls.Add(Me.btnCountItemNotAll)
        Me.GroupBox1.Controls.Add(Me.btnCountItemAll)
        Me.GroupBox1.Location = New System.Drawing.Point(206, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(235, 396)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "选择计算项目"
        '
        'chkCboxCountItem
        '
        Me.chkCboxCountItem.Location = New System.Drawing.Point(7, 17)
        Me.chkCboxCountItem.Name = "chkCboxCountItem"
        Me.chkCboxCountItem.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.chkCboxCountItem.Properties.DropDownRows = 13
        Me.chkCboxCountItem.Size = New System.Drawing.Size(222, 20)
        Me.chkCboxCountItem.TabIndex = 4
        Me.chkCboxCountItem.Visible = False
        '
        'tvCountItem
        '
        Me.tvCountItem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvCountItem.CheckBoxes = True
        Me.tvCountItem.Location = New System.Drawing.Point(6, 20)
        Me.tvCountItem.Name = "tvCountItem"
        Me.tvCountItem.Size = New System.Drawing.Size(223, 343)
        Me.tvCountItem.TabIndex = 0
        '
        'btnFloorSetting
        '
        Me.btnFloorSetting.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnFloorSetting.Location = New System.Drawing.Point(12, 409)
        Me.btnFloorSetting.Name = "btnFloorSetting"
        Me.btnFloorSetting.Size = New System.Drawing.Size(82, 24)
        Me.btnFloorSetting.TabIndex = 7
        Me.btnFloorSetting.Text = "楼层选择"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "正在计算:"
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(6, 79)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(325, 23)
        Me.ProgressBar2.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar2.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "总进度:"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(6, 27)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(325, 23)
        Me.ProgressBar1.TabIndex = 0
        '
        'SetGuiZeForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(451, 444)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetGuiZeForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "选择要全层运算的类型"
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.chkCboxCategory.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.chkCboxCountItem.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents tvClassname As System.Windows.Forms.TreeView
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCountItemNotAll As System.Windows.Forms.Button
    Friend WithEvents btnCountItemAll As System.Windows.Forms.Button
    Friend WithEvents chkCboxCategory As DevExpress.XtraEditors.CheckedComboBoxEdit
    Friend WithEvents btnCollapse As System.Windows.Forms.Button
    Friend WithEvents btnExpand As System.Windows.Forms.Button
    Friend WithEvents btnFloorSetting As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkCboxCountItem As DevExpress.XtraEditors.CheckedComboBoxEdit
    Friend WithEvents tvCountItem As System.Windows.Forms.TreeView
    Friend WithEvents btnAllType As System.Windows.Forms.Button
End Class
