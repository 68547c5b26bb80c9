<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ElementReplaceByParamsForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdoDoor = New System.Windows.Forms.RadioButton()
        Me.rdoBeam = New System.Windows.Forms.RadioButton()
        Me.rdoWall = New System.Windows.Forms.RadioButton()
        Me.rdoPole = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnMoveBottom = New System.Windows.Forms.Button()
        Me.btnMoveTop = New System.Windows.Forms.Button()
        Me.btnSelectParam = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.treeParams = New DevExpress.XtraTreeList.TreeList()
        Me.tlcText = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnCheckReport = New System.Windows.Forms.Button()
        Me.btnPickObjects = New System.Windows.Forms.Button()
        Me.btnMulti = New System.Windows.Forms.Button()
        Me.txtLinkChar = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.treeParams, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.rdoDoor)
        Me.GroupBox1.Controls.Add(Me.rdoBeam)
        Me.GroupBox1.Controls.Add(Me.rdoWall)
        Me.GroupBox1.Controls.Add(Me.rdoPole)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(209, 50)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "构件类型"
        '
        'rdoDoor
        '
        Me.rdoDoor.AutoSize = True
        Me.rdoDoor.Location = New System.Drawing.Point(153, 20)
        Me.rdoDoor.Name = "rdoDoor"
        Me.rdoDoor.Size = New System.Drawing.Size(47, 16)
        Me.rdoDoor.TabIndex = 3
        Me.rdoDoor.Text = "门窗"
        Me.rdoDoor.UseVisualStyleBackColor = True
        '
        'rdoBeam
        '
        Me.rdoBeam.AutoSize = True
        Me.rdoBeam.Checked = True
        Me.rdoBeam.Location = New System.Drawing.Point(109, 20)
        Me.rdoBeam.Name = "rdoBeam"
        Me.rdoBeam.Size = New System.Drawing.Size(35, 16)
        Me.rdoBeam.TabIndex = 2
        Me.rdoBeam.TabStop = True
        Me.rdoBeam.Text = "梁"
        Me.rdoBeam.UseVisualStyleBackColor = True
        '
        'rdoWall
        '
        Me.rdoWall.AccessibleDescription = "all"
        Me.rdoWall.AutoSize = True
        Me.rdoWall.Location = New System.Drawing.Point(60, 20)
        Me.rdoWall.Name = "rdoWall"
        Me.rdoWall.Size = New System.Drawing.Size(35, 16)
        Me.rdoWall.TabIndex = 1
        Me.rdoWall.Text = "墙"
        Me.rdoWall.UseVisualStyleBackColor = True
        '
        'rdoPole
        '
        Me.rdoPole.AutoSize = True
        Me.rdoPole.Location = New System.Drawing.Point(18, 20)
        Me.rdoPole.Name = "rdoPole"
        Me.rdoPole.Size = New System.Drawing.Size(35, 16)
        Me.rdoPole.TabIndex = 0
        Me.rdoPole.Text = "柱"
        Me.rdoPole.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btnMoveBottom)
        Me.GroupBox2.Controls.Add(Me.btnMoveTop)
        Me.GroupBox2.Controls.Add(Me.btnSelectParam)
        Me.GroupBox2.Controls.Add(Me.btnDown)
        Me.GroupBox2.Controls.Add(Me.btnUp)
        Me.GroupBox2.Controls.Add(Me.treeParams)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 68)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(208, 260)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "已选参数"
        '
        'btnMoveBottom
        '
        Me.btnMoveBottom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnMoveBottom.BackgroundImage = My.Resources.Resources.置底
        Me.btnMoveBottom.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnMoveBottom.FlatAppearance.BorderSize = 0
        Me.btnMoveBottom.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMoveBottom.Location = New System.Drawing.Point(164, 231)
        Me.btnMoveBottom.Name = "btnMoveBottom"
        Me.btnMoveBottom.Size = New System.Drawing.Size(14, 16)
        Me.btnMoveBottom.TabIndex = 5
        Me.btnMoveBottom.UseVisualStyleBackColor = True
        '
        'btnMoveTop
        '
        Me.btnMoveTop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnMoveTop.BackgroundImage = My.Resources.Resources.置顶
        Me.btnMoveTop.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnMoveTop.FlatAppearance.BorderSize = 0
        Me.btnMoveTop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMoveTop.Location = New System.Drawing.Point(129, 231)
        Me.btnMoveTop.Name = "btnMoveTop"
        Me.btnMoveTop.Size = New System.Drawing.Size(14, 16)
        Me.btnMoveTop.TabIndex = 4
        Me.btnMoveTop.UseVisualStyleBackColor = True
        '
        'btnSelectParam
        '
        Me.btnSelectParam.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectParam.BackgroundImage = My.Resources.Resources.paramsSelect
        Me.btnSelectParam.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnSelectParam.FlatAppearance.BorderSize = 0
        Me.btnSelectParam.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelectParam.Location = New System.Drawing.Point(25, 228)
        Me.btnSelectParam.Name = "btnSelectParam"
        Me.btnSelectParam.Size = New System.Drawing.Size(20, 23)
        Me.btnSelectParam.TabIndex = 3
        Me.btnSelectParam.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        Me.btnDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDown.BackgroundImage = My.Resources.Resources.下移
        Me.btnDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnDown.FlatAppearance.BorderSize = 0
        Me.btnDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDown.Location = New System.Drawing.Point(96, 231)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(14, 16)
        Me.btnDown.TabIndex = 2
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'btnUp
        '
        Me.btnUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUp.BackgroundImage = My.Resources.Resources.上移
        Me.btnUp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnUp.FlatAppearance.BorderSize = 0
        Me.btnUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUp.Location = New System.Drawing.Point(60, 232)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(14, 16)
        Me.btnUp.TabIndex = 1
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'treeParams
        '
        Me.treeParams.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treeParams.Appearance.FocusedCell.BackColor = System.Drawing.Color.DodgerBlue
        Me.treeParams.Appearance.FocusedCell.Options.UseBackColor = True
        Me.treeParams.Appearance.FocusedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.treeParams.Appearance.FocusedRow.Options.UseBackColor = True
        Me.treeParams.Appearance.SelectedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.treeParams.Appearance.SelectedRow.Options.UseBackColor = True
        Me.treeParams.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlcText})
        Me.treeParams.Location = New System.Drawing.Point(6, 20)
        Me.treeParams.Name = "treeParams"
        Me.treeParams.OptionsView.ShowColumns = False
        Me.treeParams.OptionsView.ShowHorzLines = False
        Me.treeParams.OptionsView.ShowIndicator = False
        Me.treeParams.OptionsView.ShowVertLines = False
        Me.treeParams.Size = New System.Drawing.Size(194, 202)
        Me.treeParams.TabIndex = 0
        '
        'tlcText
        '
        Me.tlcText.Caption = "参数名"
        Me.tlcText.FieldName = "Text"
        Me.tlcText.Name = "tlcText"
        Me.tlcText.OptionsColumn.AllowEdit = False
        Me.tlcText.OptionsColumn.ReadOnly = True
        Me.tlcText.Visible = True
        Me.tlcText.VisibleIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.btnClose)
        Me.GroupBox3.Controls.Add(Me.btnCheckReport)
        Me.GroupBox3.Controls.Add(Me.btnPickObjects)
        Me.GroupBox3.Controls.Add(Me.btnMulti)
        Me.GroupBox3.Controls.Add(Me.txtLinkChar)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 334)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(208, 116)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "改名方式"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(114, 83)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "关闭"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnCheckReport
        '
        Me.btnCheckReport.Location = New System.Drawing.Point(18, 83)
        Me.btnCheckReport.Name = "btnCheckReport"
        Me.btnCheckReport.Size = New System.Drawing.Size(75, 23)
        Me.btnCheckReport.TabIndex = 6
        Me.btnCheckReport.Text = "核查列表"
        Me.btnCheckReport.UseVisualStyleBackColor = True
        '
        'btnPickObjects
        '
        Me.btnPickObjects.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPickObjects.Location = New System.Drawing.Point(114, 54)
        Me.btnPickObjects.Name = "btnPickObjects"
        Me.btnPickObjects.Size = New System.Drawing.Size(75, 23)
        Me.btnPickObjects.TabIndex = 5
        Me.btnPickObjects.Text = "框选改名"
        Me.btnPickObjects.UseVisualStyleBackColor = True
        '
        'btnMulti
        '
        Me.btnMulti.Location = New System.Drawing.Point(18, 54)
        Me.btnMulti.Name = "btnMulti"
        Me.btnMulti.Size = New System.Drawing.Size(75, 23)
        Me.btnMulti.TabIndex = 4
        Me.btnMulti.Text = "批量改名"
        Me.btnMulti.UseVisualStyleBackColor = True
        '
        'txtLinkChar
        '
        Me.txtLinkChar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLinkChar.Location = New System.Drawing.Point(114, 22)
        Me.txtLinkChar.MaxLength = 1
        Me.txtLinkChar.Name = "txtLinkChar"
        Me.txtLinkChar.Size = New System.Drawing.Size(75, 21)
        Me.txtLinkChar.TabIndex = 1
        Me.txtLinkChar.Text = "-"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "参数连接字符："
        '
        'ElementReplaceByParamsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(232, 462)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ElementReplaceByParamsForm"
        Me.ShowIcon = False
        Me.Text = "属性改名"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.treeParams, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoDoor As System.Windows.Forms.RadioButton
    Friend WithEvents rdoBeam As System.Windows.Forms.RadioButton
    Friend WithEvents rdoWall As System.Windows.Forms.RadioButton
    Friend WithEvents rdoPole As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents treeParams As DevExpress.XtraTreeList.TreeList
    Friend WithEvents btnSelectParam As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnCheckReport As System.Windows.Forms.Button
    Friend WithEvents btnPickObjects As System.Windows.Forms.Button
    Friend WithEvents btnMulti As System.Windows.Forms.Button
    Friend WithEvents txtLinkChar As System.Windows.Forms.TextBox
    Friend WithEvents tlcText As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents btnMoveBottom As System.Windows.Forms.Button
    Friend WithEvents btnMoveTop As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
