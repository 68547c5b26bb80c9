<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableForm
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
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TableForm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBoxLX = New System.Windows.Forms.ComboBox()
        Me.GridName = New System.Windows.Forms.DataGridView()
        Me.构件名称 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SplitSetUp = New System.Windows.Forms.SplitContainer()
        Me.ComboBoxD = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ComboBoxC = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComBoxM = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBoxLL = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ComboBoxKL = New System.Windows.Forms.ComboBox()
        Me.ComboBoxL = New System.Windows.Forms.ComboBox()
        Me.ComboBoxJL = New System.Windows.Forms.ComboBox()
        Me.ComboBoxDL = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.BtnSelect = New System.Windows.Forms.Button()
        Me.BtnDel = New System.Windows.Forms.Button()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.BtnColose = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ComboBoxGS = New System.Windows.Forms.ComboBox()
        CType(Me.GridName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SplitSetUp.Panel1.SuspendLayout()
        Me.SplitSetUp.Panel2.SuspendLayout()
        Me.SplitSetUp.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 18)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "类型选择："
        '
        'ComboBoxLX
        '
        Me.ComboBoxLX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLX.FormattingEnabled = True
        Me.ComboBoxLX.Items.AddRange(New Object() {"门窗洞表", "梁表"})
        Me.ComboBoxLX.Location = New System.Drawing.Point(88, 14)
        Me.ComboBoxLX.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboBoxLX.Name = "ComboBoxLX"
        Me.ComboBoxLX.Size = New System.Drawing.Size(144, 23)
        Me.ComboBoxLX.TabIndex = 1
        '
        'GridName
        '
        Me.GridName.AllowUserToAddRows = False
        Me.GridName.AllowUserToDeleteRows = False
        Me.GridName.AllowUserToResizeRows = False
        Me.GridName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridName.BackgroundColor = System.Drawing.SystemColors.HighlightText
        Me.GridName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.GridName.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GridName.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.GridName.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridName.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.构件名称, Me.Column2, Me.Column3})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.Color.Gray
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GridName.DefaultCellStyle = DataGridViewCellStyle6
        Me.GridName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.GridName.Location = New System.Drawing.Point(1, 40)
        Me.GridName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GridName.MultiSelect = False
        Me.GridName.Name = "GridName"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.Color.Gray
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GridName.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.GridName.RowHeadersVisible = False
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.GridName.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.GridName.RowTemplate.Height = 23
        Me.GridName.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.GridName.Size = New System.Drawing.Size(508, 271)
        Me.GridName.TabIndex = 9
        '
        '构件名称
        '
        Me.构件名称.HeaderText = "构件名称"
        Me.构件名称.Name = "构件名称"
        Me.构件名称.Width = 150
        '
        'Column2
        '
        Me.Column2.HeaderText = "尺寸（宽*高）"
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 150
        '
        'Column3
        '
        Me.Column3.HeaderText = "类型"
        Me.Column3.Name = "Column3"
        Me.Column3.Width = 70
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.SplitSetUp)
        Me.GroupBox1.Location = New System.Drawing.Point(1, 319)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(508, 160)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "设置"
        '
        'SplitSetUp
        '
        Me.SplitSetUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitSetUp.Location = New System.Drawing.Point(4, 22)
        Me.SplitSetUp.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SplitSetUp.Name = "SplitSetUp"
        Me.SplitSetUp.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitSetUp.Panel1
        '
        Me.SplitSetUp.Panel1.Controls.Add(Me.ComboBoxD)
        Me.SplitSetUp.Panel1.Controls.Add(Me.Label10)
        Me.SplitSetUp.Panel1.Controls.Add(Me.ComboBoxC)
        Me.SplitSetUp.Panel1.Controls.Add(Me.Label3)
        Me.SplitSetUp.Panel1.Controls.Add(Me.ComBoxM)
        Me.SplitSetUp.Panel1.Controls.Add(Me.Label2)
        Me.SplitSetUp.Panel1Collapsed = True
        '
        'SplitSetUp.Panel2
        '
        Me.SplitSetUp.Panel2.Controls.Add(Me.ComboBoxLL)
        Me.SplitSetUp.Panel2.Controls.Add(Me.Label7)
        Me.SplitSetUp.Panel2.Controls.Add(Me.ComboBoxKL)
        Me.SplitSetUp.Panel2.Controls.Add(Me.ComboBoxL)
        Me.SplitSetUp.Panel2.Controls.Add(Me.ComboBoxJL)
        Me.SplitSetUp.Panel2.Controls.Add(Me.ComboBoxDL)
        Me.SplitSetUp.Panel2.Controls.Add(Me.Label9)
        Me.SplitSetUp.Panel2.Controls.Add(Me.Label6)
        Me.SplitSetUp.Panel2.Controls.Add(Me.Label5)
        Me.SplitSetUp.Panel2.Controls.Add(Me.Label4)
        Me.SplitSetUp.Size = New System.Drawing.Size(500, 134)
        Me.SplitSetUp.SplitterDistance = 25
        Me.SplitSetUp.SplitterWidth = 5
        Me.SplitSetUp.TabIndex = 0
        '
        'ComboBoxD
        '
        Me.ComboBoxD.FormattingEnabled = True
        Me.ComboBoxD.Items.AddRange(New Object() {"D", "洞"})
        Me.ComboBoxD.Location = New System.Drawing.Point(99, 82)
        Me.ComboBoxD.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboBoxD.Name = "ComboBoxD"
        Me.ComboBoxD.Size = New System.Drawing.Size(128, 23)
        Me.ComboBoxD.TabIndex = 5
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(4, 92)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(82, 15)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "洞识别符："
        '
        'ComboBoxC
        '
        Me.ComboBoxC.FormattingEnabled = True
        Me.ComboBoxC.Items.AddRange(New Object() {"C", "窗"})
        Me.ComboBoxC.Location = New System.Drawing.Point(347, 12)
        Me.ComboBoxC.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboBoxC.Name = "ComboBoxC"
        Me.ComboBoxC.Size = New System.Drawing.Size(128, 23)
        Me.ComboBoxC.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(236, 16)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 15)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "窗识别符："
        '
        'ComBoxM
        '
        Me.ComBoxM.FormattingEnabled = True
        Me.ComBoxM.Items.AddRange(New Object() {"M", "门"})
        Me.ComBoxM.Location = New System.Drawing.Point(99, 12)
        Me.ComBoxM.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComBoxM.Name = "ComBoxM"
        Me.ComBoxM.Size = New System.Drawing.Size(128, 23)
        Me.ComBoxM.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 16)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "门识别符："
        '
        'ComboBoxLL
        '
        Me.ComboBoxLL.FormattingEnabled = True
        Me.ComboBoxLL.Items.AddRange(New Object() {"LL", "@LL", "连梁"})
        Me.ComboBoxLL.Location = New System.Drawing.Point(121, 50)
        Me.ComboBoxLL.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboBoxLL.Name = "ComboBoxLL"
        Me.ComboBoxLL.Size = New System.Drawing.Size(112, 23)
        Me.ComboBoxLL.TabIndex = 16
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 56)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(97, 15)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "连梁识别符："
        '
        'ComboBoxKL
        '
        Me.ComboBoxKL.FormattingEnabled = True
        Me.ComboBoxKL.Items.AddRange(New Object() {"KL", "@KL", "框架梁"})
        Me.ComboBoxKL.Location = New System.Drawing.Point(121, 11)
        Me.ComboBoxKL.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboBoxKL.Name = "ComboBoxKL"
        Me.ComboBoxKL.Size = New System.Drawing.Size(112, 23)
        Me.ComboBoxKL.TabIndex = 14
        '
        'ComboBoxL
        '
        Me.ComboBoxL.FormattingEnabled = True
        Me.ComboBoxL.Items.AddRange(New Object() {"L", "@L", "次梁"})
        Me.ComboBoxL.Location = New System.Drawing.Point(121, 94)
        Me.ComboBoxL.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboBoxL.Name = "ComboBoxL"
        Me.ComboBoxL.Size = New System.Drawing.Size(112, 23)
        Me.ComboBoxL.TabIndex = 13
        '
        'ComboBoxJL
        '
        Me.ComboBoxJL.FormattingEnabled = True
        Me.ComboBoxJL.Items.AddRange(New Object() {"JL", "@JL", "基础梁"})
        Me.ComboBoxJL.Location = New System.Drawing.Point(363, 56)
        Me.ComboBoxJL.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboBoxJL.Name = "ComboBoxJL"
        Me.ComboBoxJL.Size = New System.Drawing.Size(112, 23)
        Me.ComboBoxJL.TabIndex = 12
        '
        'ComboBoxDL
        '
        Me.ComboBoxDL.FormattingEnabled = True
        Me.ComboBoxDL.Items.AddRange(New Object() {"DL", "@DL", "独立梁"})
        Me.ComboBoxDL.Location = New System.Drawing.Point(363, 11)
        Me.ComboBoxDL.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboBoxDL.Name = "ComboBoxDL"
        Me.ComboBoxDL.Size = New System.Drawing.Size(112, 23)
        Me.ComboBoxDL.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(243, 60)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(112, 15)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "基础梁识别符："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(243, 15)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 15)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "独立梁识别符："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(11, 98)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(97, 15)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "次梁识别符："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 15)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 15)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "框架梁识别符："
        '
        'BtnSelect
        '
        Me.BtnSelect.Location = New System.Drawing.Point(4, 14)
        Me.BtnSelect.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.Size = New System.Drawing.Size(100, 29)
        Me.BtnSelect.TabIndex = 11
        Me.BtnSelect.Text = "框选提取"
        Me.BtnSelect.UseVisualStyleBackColor = True
        '
        'BtnDel
        '
        Me.BtnDel.Location = New System.Drawing.Point(112, 14)
        Me.BtnDel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.BtnDel.Name = "BtnDel"
        Me.BtnDel.Size = New System.Drawing.Size(100, 29)
        Me.BtnDel.TabIndex = 12
        Me.BtnDel.Text = "删除选中"
        Me.BtnDel.UseVisualStyleBackColor = True
        '
        'BtnChange
        '
        Me.BtnChange.Location = New System.Drawing.Point(268, 14)
        Me.BtnChange.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(100, 29)
        Me.BtnChange.TabIndex = 13
        Me.BtnChange.Text = "转化"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'BtnColose
        '
        Me.BtnColose.Location = New System.Drawing.Point(389, 14)
        Me.BtnColose.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.BtnColose.Name = "BtnColose"
        Me.BtnColose.Size = New System.Drawing.Size(100, 29)
        Me.BtnColose.TabIndex = 14
        Me.BtnColose.Text = "取消"
        Me.BtnColose.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.BtnSelect)
        Me.Panel1.Controls.Add(Me.BtnColose)
        Me.Panel1.Controls.Add(Me.BtnDel)
        Me.Panel1.Controls.Add(Me.BtnChange)
        Me.Panel1.Location = New System.Drawing.Point(1, 486)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(501, 46)
        Me.Panel1.TabIndex = 15
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(241, 18)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(82, 15)
        Me.Label11.TabIndex = 16
        Me.Label11.Text = "格式选择："
        '
        'ComboBoxGS
        '
        Me.ComboBoxGS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxGS.FormattingEnabled = True
        Me.ComboBoxGS.Items.AddRange(New Object() {"宽*高", "宽，高"})
        Me.ComboBoxGS.Location = New System.Drawing.Point(336, 14)
        Me.ComboBoxGS.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboBoxGS.Name = "ComboBoxGS"
        Me.ComboBoxGS.Size = New System.Drawing.Size(144, 23)
        Me.ComboBoxGS.TabIndex = 17
        '
        'TableForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(508, 532)
        Me.Controls.Add(Me.ComboBoxGS)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GridName)
        Me.Controls.Add(Me.ComboBoxLX)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TableForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "转化表"
        CType(Me.GridName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.SplitSetUp.Panel1.ResumeLayout(False)
        Me.SplitSetUp.Panel1.PerformLayout()
        Me.SplitSetUp.Panel2.ResumeLayout(False)
        Me.SplitSetUp.Panel2.PerformLayout()
        Me.SplitSetUp.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLX As System.Windows.Forms.ComboBox
    Friend WithEvents GridName As System.Windows.Forms.DataGridView
    Friend WithEvents 构件名称 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SplitSetUp As System.Windows.Forms.SplitContainer
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComBoxM As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxC As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxDL As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxKL As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxL As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxJL As System.Windows.Forms.ComboBox
    Friend WithEvents BtnSelect As System.Windows.Forms.Button
    Friend WithEvents BtnDel As System.Windows.Forms.Button
    Friend WithEvents BtnChange As System.Windows.Forms.Button
    Friend WithEvents BtnColose As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ComboBoxD As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxGS As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxLL As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label

End Class
