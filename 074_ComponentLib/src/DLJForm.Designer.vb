<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DLJForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DLJForm))
        Me.BtnSelect = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.BtnDelZfAll = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnDelZF = New System.Windows.Forms.Button()
        Me.ListZF = New System.Windows.Forms.ListBox()
        Me.BtnGetZF = New System.Windows.Forms.Button()
        Me.BtnDelZlAll = New System.Windows.Forms.Button()
        Me.BtnDelLine = New System.Windows.Forms.Button()
        Me.ListZL = New System.Windows.Forms.ListBox()
        Me.BtnGetZL = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnIsNeedChangle = New System.Windows.Forms.CheckBox()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.CheckComText = New System.Windows.Forms.CheckBox()
        Me.TextBzKey = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.labBis = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextNameBefore = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextHeight = New System.Windows.Forms.TextBox()
        Me.GrpSelect = New System.Windows.Forms.GroupBox()
        Me.BtnSheZhi = New System.Windows.Forms.Button()
        Me.BtnCheXiao = New System.Windows.Forms.Button()
        Me.BtnPoint = New System.Windows.Forms.Button()
        Me.SplitZong = New System.Windows.Forms.SplitContainer()
        Me.BtnDel = New System.Windows.Forms.Button()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GrpSelect.SuspendLayout()
        Me.SplitZong.Panel1.SuspendLayout()
        Me.SplitZong.Panel2.SuspendLayout()
        Me.SplitZong.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnSelect
        '
        Me.BtnSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSelect.Location = New System.Drawing.Point(6, 82)
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.Size = New System.Drawing.Size(79, 25)
        Me.BtnSelect.TabIndex = 6
        Me.BtnSelect.Text = "窗选转化"
        Me.BtnSelect.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnDelZfAll)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnDelZF)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ListZF)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnGetZF)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtnDelZlAll)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtnDelLine)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ListZL)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtnGetZL)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Size = New System.Drawing.Size(426, 249)
        Me.SplitContainer1.SplitterDistance = 205
        Me.SplitContainer1.TabIndex = 8
        '
        'BtnDelZfAll
        '
        Me.BtnDelZfAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZfAll.Location = New System.Drawing.Point(124, 219)
        Me.BtnDelZfAll.Name = "BtnDelZfAll"
        Me.BtnDelZfAll.Size = New System.Drawing.Size(54, 25)
        Me.BtnDelZfAll.TabIndex = 5
        Me.BtnDelZfAll.Text = "清空"
        Me.BtnDelZfAll.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label1.Location = New System.Drawing.Point(3, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(137, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "提取独立基础的标注图层"
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZF.Location = New System.Drawing.Point(66, 219)
        Me.BtnDelZF.Name = "BtnDelZF"
        Me.BtnDelZF.Size = New System.Drawing.Size(54, 25)
        Me.BtnDelZF.TabIndex = 3
        Me.BtnDelZF.Text = "删除"
        Me.BtnDelZF.UseVisualStyleBackColor = True
        '
        'ListZF
        '
        Me.ListZF.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListZF.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListZF.FormattingEnabled = True
        Me.ListZF.ItemHeight = 12
        Me.ListZF.Location = New System.Drawing.Point(3, 25)
        Me.ListZF.Name = "ListZF"
        Me.ListZF.Size = New System.Drawing.Size(199, 180)
        Me.ListZF.TabIndex = 1
        '
        'BtnGetZF
        '
        Me.BtnGetZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZF.Location = New System.Drawing.Point(6, 219)
        Me.BtnGetZF.Name = "BtnGetZF"
        Me.BtnGetZF.Size = New System.Drawing.Size(54, 25)
        Me.BtnGetZF.TabIndex = 2
        Me.BtnGetZF.Text = "提取"
        Me.BtnGetZF.UseVisualStyleBackColor = True
        '
        'BtnDelZlAll
        '
        Me.BtnDelZlAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZlAll.Location = New System.Drawing.Point(125, 219)
        Me.BtnDelZlAll.Name = "BtnDelZlAll"
        Me.BtnDelZlAll.Size = New System.Drawing.Size(54, 25)
        Me.BtnDelZlAll.TabIndex = 6
        Me.BtnDelZlAll.Text = "清空"
        Me.BtnDelZlAll.UseVisualStyleBackColor = True
        '
        'BtnDelLine
        '
        Me.BtnDelLine.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDelLine.Location = New System.Drawing.Point(70, 219)
        Me.BtnDelLine.Name = "BtnDelLine"
        Me.BtnDelLine.Size = New System.Drawing.Size(54, 25)
        Me.BtnDelLine.TabIndex = 4
        Me.BtnDelLine.Text = "删除"
        Me.BtnDelLine.UseVisualStyleBackColor = True
        '
        'ListZL
        '
        Me.ListZL.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListZL.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListZL.FormattingEnabled = True
        Me.ListZL.ItemHeight = 12
        Me.ListZL.Location = New System.Drawing.Point(3, 25)
        Me.ListZL.Name = "ListZL"
        Me.ListZL.Size = New System.Drawing.Size(206, 180)
        Me.ListZL.TabIndex = 1
        '
        'BtnGetZL
        '
        Me.BtnGetZL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZL.Location = New System.Drawing.Point(6, 219)
        Me.BtnGetZL.Name = "BtnGetZL"
        Me.BtnGetZL.Size = New System.Drawing.Size(54, 25)
        Me.BtnGetZL.TabIndex = 3
        Me.BtnGetZL.Text = "提取"
        Me.BtnGetZL.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label2.Location = New System.Drawing.Point(1, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(137, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "提取独立基础的边线图层"
        '
        'BtnIsNeedChangle
        '
        Me.BtnIsNeedChangle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnIsNeedChangle.AutoSize = True
        Me.BtnIsNeedChangle.Checked = True
        Me.BtnIsNeedChangle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BtnIsNeedChangle.Location = New System.Drawing.Point(12, 100)
        Me.BtnIsNeedChangle.Name = "BtnIsNeedChangle"
        Me.BtnIsNeedChangle.Size = New System.Drawing.Size(120, 16)
        Me.BtnIsNeedChangle.TabIndex = 11
        Me.BtnIsNeedChangle.Text = "没名称标注的也转"
        Me.BtnIsNeedChangle.UseVisualStyleBackColor = True
        '
        'BtnChange
        '
        Me.BtnChange.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnChange.Location = New System.Drawing.Point(6, 20)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(79, 25)
        Me.BtnChange.TabIndex = 9
        Me.BtnChange.Text = "自动转化"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.Location = New System.Drawing.Point(6, 172)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(79, 25)
        Me.BtnClose.TabIndex = 10
        Me.BtnClose.Text = "关闭窗口"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'CheckComText
        '
        Me.CheckComText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckComText.AutoSize = True
        Me.CheckComText.Location = New System.Drawing.Point(166, 101)
        Me.CheckComText.Name = "CheckComText"
        Me.CheckComText.Size = New System.Drawing.Size(96, 16)
        Me.CheckComText.TabIndex = 19
        Me.CheckComText.Text = "字体进行组合"
        Me.CheckComText.UseVisualStyleBackColor = True
        '
        'TextBzKey
        '
        Me.TextBzKey.Location = New System.Drawing.Point(79, 45)
        Me.TextBzKey.Name = "TextBzKey"
        Me.TextBzKey.Size = New System.Drawing.Size(126, 21)
        Me.TextBzKey.TabIndex = 6
        Me.TextBzKey.Text = "Z、CT、C、J"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.labBis)
        Me.GroupBox3.Controls.Add(Me.TextBzKey)
        Me.GroupBox3.Controls.Add(Me.CheckComText)
        Me.GroupBox3.Controls.Add(Me.BtnIsNeedChangle)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.TextNameBefore)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.TextHeight)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(422, 122)
        Me.GroupBox3.TabIndex = 21
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "设置："
        '
        'labBis
        '
        Me.labBis.AutoSize = True
        Me.labBis.Location = New System.Drawing.Point(10, 48)
        Me.labBis.Name = "labBis"
        Me.labBis.Size = New System.Drawing.Size(53, 12)
        Me.labBis.TabIndex = 23
        Me.labBis.Text = "标识符："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "独基厚度："
        '
        'TextNameBefore
        '
        Me.TextNameBefore.Location = New System.Drawing.Point(311, 20)
        Me.TextNameBefore.Name = "TextNameBefore"
        Me.TextNameBefore.Size = New System.Drawing.Size(103, 21)
        Me.TextNameBefore.TabIndex = 21
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(207, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "mm"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(236, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 12)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "名称前缀："
        '
        'TextHeight
        '
        Me.TextHeight.Location = New System.Drawing.Point(79, 20)
        Me.TextHeight.Name = "TextHeight"
        Me.TextHeight.Size = New System.Drawing.Size(126, 21)
        Me.TextHeight.TabIndex = 0
        Me.TextHeight.Text = "1000"
        '
        'GrpSelect
        '
        Me.GrpSelect.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpSelect.Controls.Add(Me.BtnSheZhi)
        Me.GrpSelect.Controls.Add(Me.BtnCheXiao)
        Me.GrpSelect.Controls.Add(Me.BtnPoint)
        Me.GrpSelect.Controls.Add(Me.BtnDel)
        Me.GrpSelect.Controls.Add(Me.BtnClose)
        Me.GrpSelect.Controls.Add(Me.BtnSelect)
        Me.GrpSelect.Controls.Add(Me.BtnChange)
        Me.GrpSelect.Location = New System.Drawing.Point(428, 5)
        Me.GrpSelect.Name = "GrpSelect"
        Me.GrpSelect.Size = New System.Drawing.Size(86, 385)
        Me.GrpSelect.TabIndex = 22
        Me.GrpSelect.TabStop = False
        Me.GrpSelect.Text = "转化选择"
        '
        'BtnSheZhi
        '
        Me.BtnSheZhi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSheZhi.Location = New System.Drawing.Point(6, 141)
        Me.BtnSheZhi.Name = "BtnSheZhi"
        Me.BtnSheZhi.Size = New System.Drawing.Size(79, 25)
        Me.BtnSheZhi.TabIndex = 12
        Me.BtnSheZhi.Text = "设置"
        Me.BtnSheZhi.UseVisualStyleBackColor = True
        '
        'BtnCheXiao
        '
        Me.BtnCheXiao.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCheXiao.Location = New System.Drawing.Point(6, 110)
        Me.BtnCheXiao.Name = "BtnCheXiao"
        Me.BtnCheXiao.Size = New System.Drawing.Size(79, 25)
        Me.BtnCheXiao.TabIndex = 11
        Me.BtnCheXiao.Text = "撤销"
        Me.BtnCheXiao.UseVisualStyleBackColor = True
        '
        'BtnPoint
        '
        Me.BtnPoint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnPoint.Location = New System.Drawing.Point(6, 51)
        Me.BtnPoint.Name = "BtnPoint"
        Me.BtnPoint.Size = New System.Drawing.Size(79, 25)
        Me.BtnPoint.TabIndex = 10
        Me.BtnPoint.Text = "点选转化"
        Me.BtnPoint.UseVisualStyleBackColor = True
        '
        'SplitZong
        '
        Me.SplitZong.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SplitZong.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitZong.Location = New System.Drawing.Point(3, 5)
        Me.SplitZong.Name = "SplitZong"
        Me.SplitZong.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitZong.Panel1
        '
        Me.SplitZong.Panel1.Controls.Add(Me.SplitContainer1)
        '
        'SplitZong.Panel2
        '
        Me.SplitZong.Panel2.Controls.Add(Me.GroupBox3)
        Me.SplitZong.Size = New System.Drawing.Size(426, 379)
        Me.SplitZong.SplitterDistance = 249
        Me.SplitZong.TabIndex = 23
        '
        'BtnDel
        '
        Me.BtnDel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDel.Location = New System.Drawing.Point(7, 203)
        Me.BtnDel.Name = "BtnDel"
        Me.BtnDel.Size = New System.Drawing.Size(79, 25)
        Me.BtnDel.TabIndex = 10
        Me.BtnDel.Text = "删除"
        Me.BtnDel.UseVisualStyleBackColor = True
        '
        'DLJForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(514, 389)
        Me.Controls.Add(Me.SplitZong)
        Me.Controls.Add(Me.GrpSelect)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "DLJForm"
        Me.ShowIcon = False
        Me.Text = "独立基础转化"
        Me.TopMost = True
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GrpSelect.ResumeLayout(False)
        Me.SplitZong.Panel1.ResumeLayout(False)
        Me.SplitZong.Panel2.ResumeLayout(False)
        Me.SplitZong.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnSelect As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnDelZF As System.Windows.Forms.Button
    Friend WithEvents ListZF As System.Windows.Forms.ListBox
    Friend WithEvents BtnGetZF As System.Windows.Forms.Button
    Friend WithEvents BtnDelLine As System.Windows.Forms.Button
    Friend WithEvents ListZL As System.Windows.Forms.ListBox
    Friend WithEvents BtnGetZL As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BtnChange As System.Windows.Forms.Button
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents BtnIsNeedChangle As System.Windows.Forms.CheckBox
    Friend WithEvents CheckComText As System.Windows.Forms.CheckBox
    Friend WithEvents TextBzKey As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextNameBefore As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents BtnDelZfAll As System.Windows.Forms.Button
    Friend WithEvents BtnDelZlAll As System.Windows.Forms.Button
    Friend WithEvents labBis As System.Windows.Forms.Label
    Friend WithEvents GrpSelect As System.Windows.Forms.GroupBox
    Friend WithEvents BtnPoint As System.Windows.Forms.Button
    Friend WithEvents BtnCheXiao As System.Windows.Forms.Button
    Friend WithEvents BtnSheZhi As System.Windows.Forms.Button
    Friend WithEvents SplitZong As System.Windows.Forms.SplitContainer
    Friend WithEvents BtnDel As System.Windows.Forms.Button
End Class
