<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisqualificationFrm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dgvDisqualification = New System.Windows.Forms.DataGridView()
        Me.CPTID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CPTName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CPTTypeName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rtxtCptTypeName = New System.Windows.Forms.RichTextBox()
        Me.btnCloes = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvDisqualification, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dgvDisqualification)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(336, 290)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "构件列表"
        '
        'dgvDisqualification
        '
        Me.dgvDisqualification.AllowUserToAddRows = False
        Me.dgvDisqualification.AllowUserToDeleteRows = False
        Me.dgvDisqualification.AllowUserToResizeColumns = False
        Me.dgvDisqualification.AllowUserToResizeRows = False
        Me.dgvDisqualification.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.dgvDisqualification.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvDisqualification.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CPTID, Me.CPTName, Me.CPTTypeName})
        Me.dgvDisqualification.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvDisqualification.Location = New System.Drawing.Point(3, 17)
        Me.dgvDisqualification.Name = "dgvDisqualification"
        Me.dgvDisqualification.ReadOnly = True
        Me.dgvDisqualification.RowHeadersVisible = False
        Me.dgvDisqualification.RowTemplate.Height = 23
        Me.dgvDisqualification.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvDisqualification.Size = New System.Drawing.Size(330, 270)
        Me.dgvDisqualification.TabIndex = 0
        '
        'CPTID
        '
        Me.CPTID.HeaderText = "构件ID"
        Me.CPTID.Name = "CPTID"
        Me.CPTID.ReadOnly = True
        '
        'CPTName
        '
        Me.CPTName.HeaderText = "构件名称"
        Me.CPTName.Name = "CPTName"
        Me.CPTName.ReadOnly = True
        '
        'CPTTypeName
        '
        Me.CPTTypeName.HeaderText = "构件类型"
        Me.CPTTypeName.Name = "CPTTypeName"
        Me.CPTTypeName.ReadOnly = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rtxtCptTypeName)
        Me.GroupBox2.Location = New System.Drawing.Point(354, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(112, 290)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "构件类型汇总"
        '
        'rtxtCptTypeName
        '
        Me.rtxtCptTypeName.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtxtCptTypeName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtxtCptTypeName.Location = New System.Drawing.Point(3, 17)
        Me.rtxtCptTypeName.Name = "rtxtCptTypeName"
        Me.rtxtCptTypeName.ReadOnly = True
        Me.rtxtCptTypeName.Size = New System.Drawing.Size(106, 270)
        Me.rtxtCptTypeName.TabIndex = 0
        Me.rtxtCptTypeName.Text = ""
        '
        'btnCloes
        '
        Me.btnCloes.Location = New System.Drawing.Point(379, 308)
        Me.btnCloes.Name = "btnCloes"
        Me.btnCloes.Size = New System.Drawing.Size(75, 23)
        Me.btnCloes.TabIndex = 2
        Me.btnCloes.Text = "关闭"
        Me.btnCloes.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.DarkRed
        Me.Label1.Location = New System.Drawing.Point(13, 313)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(305, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "说明:蓝色单元格说明此单元格能读取到体积或面积"
        '
        'DisqualificationFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(478, 343)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCloes)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "DisqualificationFrm"
        Me.ShowIcon = False
        Me.Text = "维控构件列表"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dgvDisqualification, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rtxtCptTypeName As System.Windows.Forms.RichTextBox
    Friend WithEvents dgvDisqualification As System.Windows.Forms.DataGridView
    Friend WithEvents btnCloes As System.Windows.Forms.Button
    Friend WithEvents CPTID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CPTName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CPTTypeName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
