<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropertyFrm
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
        Me.vGridControl1 = New DevExpress.XtraVerticalGrid.VGridControl()
        Me.cmbElemList = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rtxtAmount = New System.Windows.Forms.RichTextBox()
        Me.btnUpdate = New System.Windows.Forms.Button()
        CType(Me.vGridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'vGridControl1
        '
        Me.vGridControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.vGridControl1.LayoutStyle = DevExpress.XtraVerticalGrid.LayoutViewStyle.SingleRecordView
        Me.vGridControl1.Location = New System.Drawing.Point(5, 5)
        Me.vGridControl1.Name = "vGridControl1"
        Me.vGridControl1.Size = New System.Drawing.Size(183, 264)
        Me.vGridControl1.TabIndex = 4
        '
        'cmbElemList
        '
        Me.cmbElemList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbElemList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbElemList.FormattingEnabled = True
        Me.cmbElemList.Location = New System.Drawing.Point(10, 4)
        Me.cmbElemList.Name = "cmbElemList"
        Me.cmbElemList.Size = New System.Drawing.Size(184, 20)
        Me.cmbElemList.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.vGridControl1)
        Me.Panel1.Location = New System.Drawing.Point(8, 30)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel1.Size = New System.Drawing.Size(195, 279)
        Me.Panel1.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.rtxtAmount)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 328)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(183, 84)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "工程量"
        Me.GroupBox1.Visible = False
        '
        'rtxtAmount
        '
        Me.rtxtAmount.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.rtxtAmount.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtxtAmount.Location = New System.Drawing.Point(3, 17)
        Me.rtxtAmount.Name = "rtxtAmount"
        Me.rtxtAmount.ReadOnly = True
        Me.rtxtAmount.Size = New System.Drawing.Size(177, 64)
        Me.rtxtAmount.TabIndex = 0
        Me.rtxtAmount.Text = ""
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.Location = New System.Drawing.Point(158, 3)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(45, 20)
        Me.btnUpdate.TabIndex = 2
        Me.btnUpdate.Text = "更新"
        Me.btnUpdate.UseVisualStyleBackColor = True
        Me.btnUpdate.Visible = False
        '
        'PropertyFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(243, 444)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmbElemList)
        Me.Name = "PropertyFrm"
        Me.Text = "PropertyFrm"
        CType(Me.vGridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbElemList As System.Windows.Forms.ComboBox
    Private WithEvents vGridControl1 As DevExpress.XtraVerticalGrid.VGridControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rtxtAmount As System.Windows.Forms.RichTextBox
End Class
