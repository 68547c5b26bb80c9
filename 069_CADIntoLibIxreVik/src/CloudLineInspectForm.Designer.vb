<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CloudLineInspectForm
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
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.dvgInspect = New System.Windows.Forms.DataGridView()
        Me.number = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.issue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.funtion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnAll = New System.Windows.Forms.Button()
        Me.btnNoAll = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnDele = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        CType(Me.dvgInspect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.dvgInspect)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(253, 286)
        Me.Panel1.TabIndex = 0
        '
        'dvgInspect
        '
        Me.dvgInspect.AllowUserToAddRows = False
        Me.dvgInspect.AllowUserToResizeColumns = False
        Me.dvgInspect.AllowUserToResizeRows = False
        Me.dvgInspect.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dvgInspect.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dvgInspect.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgInspect.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.number, Me.issue, Me.funtion, Me.id})
        Me.dvgInspect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dvgInspect.Location = New System.Drawing.Point(0, 0)
        Me.dvgInspect.Name = "dvgInspect"
        Me.dvgInspect.RowHeadersVisible = False
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.dvgInspect.RowsDefaultCellStyle = DataGridViewCellStyle13
        Me.dvgInspect.RowTemplate.Height = 23
        Me.dvgInspect.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dvgInspect.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dvgInspect.Size = New System.Drawing.Size(253, 286)
        Me.dvgInspect.TabIndex = 0
        '
        'number
        '
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.number.DefaultCellStyle = DataGridViewCellStyle14
        Me.number.FillWeight = 100.64!
        Me.number.HeaderText = "序号"
        Me.number.Name = "number"
        '
        'issue
        '
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.issue.DefaultCellStyle = DataGridViewCellStyle15
        Me.issue.FillWeight = 168.693!
        Me.issue.HeaderText = "问题"
        Me.issue.Name = "issue"
        '
        'funtion
        '
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.funtion.DefaultCellStyle = DataGridViewCellStyle16
        Me.funtion.FillWeight = 100.667!
        Me.funtion.HeaderText = "操作"
        Me.funtion.Name = "funtion"
        '
        'id
        '
        Me.id.HeaderText = "ID"
        Me.id.Name = "id"
        Me.id.Visible = False
        '
        'btnAll
        '
        Me.btnAll.Location = New System.Drawing.Point(12, 295)
        Me.btnAll.Name = "btnAll"
        Me.btnAll.Size = New System.Drawing.Size(75, 28)
        Me.btnAll.TabIndex = 1
        Me.btnAll.Text = "全选"
        Me.btnAll.UseVisualStyleBackColor = True
        '
        'btnNoAll
        '
        Me.btnNoAll.Location = New System.Drawing.Point(93, 295)
        Me.btnNoAll.Name = "btnNoAll"
        Me.btnNoAll.Size = New System.Drawing.Size(75, 28)
        Me.btnNoAll.TabIndex = 1
        Me.btnNoAll.Text = "全不选"
        Me.btnNoAll.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(10, 331)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(215, 60)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "提示:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "1、双击问题可定位到具体平面位置。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2、删除操作可删除该" & _
    "问题及云线批注。"
        '
        'btnDele
        '
        Me.btnDele.Location = New System.Drawing.Point(174, 295)
        Me.btnDele.Name = "btnDele"
        Me.btnDele.Size = New System.Drawing.Size(75, 28)
        Me.btnDele.TabIndex = 1
        Me.btnDele.Text = "批量删除"
        Me.btnDele.UseVisualStyleBackColor = True
        '
        'CloudLineInspectForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(258, 408)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnDele)
        Me.Controls.Add(Me.btnNoAll)
        Me.Controls.Add(Me.btnAll)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CloudLineInspectForm"
        Me.ShowIcon = False
        Me.Text = "核查"
        Me.Panel1.ResumeLayout(False)
        CType(Me.dvgInspect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnAll As System.Windows.Forms.Button
    Friend WithEvents btnNoAll As System.Windows.Forms.Button
    Friend WithEvents Label1 As Label
    Friend WithEvents btnDele As Button
    Friend WithEvents dvgInspect As DataGridView
    Friend WithEvents number As DataGridViewTextBoxColumn
    Friend WithEvents issue As DataGridViewTextBoxColumn
    Friend WithEvents funtion As DataGridViewTextBoxColumn
    Friend WithEvents id As DataGridViewTextBoxColumn
End Class
