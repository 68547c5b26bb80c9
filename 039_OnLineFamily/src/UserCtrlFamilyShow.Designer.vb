<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserCtrlFamilyShow
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Me.BtnLoad = New System.Windows.Forms.Button()
        Me.LabFamilyName = New System.Windows.Forms.Label()
        Me.Btn_Create = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lklbDetails = New System.Windows.Forms.LinkLabel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnLoad
        '
        Me.BtnLoad.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnLoad.BackColor = System.Drawing.Color.White
        Me.BtnLoad.Location = New System.Drawing.Point(11, 175)
        Me.BtnLoad.Name = "BtnLoad"
        Me.BtnLoad.Size = New System.Drawing.Size(155, 23)
        Me.BtnLoad.TabIndex = 1
        Me.BtnLoad.Text = "加载到项目"
        Me.BtnLoad.UseVisualStyleBackColor = False
        '
        'LabFamilyName
        '
        Me.LabFamilyName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabFamilyName.BackColor = System.Drawing.Color.White
        Me.LabFamilyName.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabFamilyName.Location = New System.Drawing.Point(9, 137)
        Me.LabFamilyName.Name = "LabFamilyName"
        Me.LabFamilyName.Size = New System.Drawing.Size(157, 27)
        Me.LabFamilyName.TabIndex = 3
        Me.LabFamilyName.Text = "族名称"
        Me.LabFamilyName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Btn_Create
        '
        Me.Btn_Create.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Create.BackColor = System.Drawing.Color.White
        Me.Btn_Create.Location = New System.Drawing.Point(11, 175)
        Me.Btn_Create.Name = "Btn_Create"
        Me.Btn_Create.Size = New System.Drawing.Size(155, 23)
        Me.Btn_Create.TabIndex = 4
        Me.Btn_Create.Text = "创建"
        Me.Btn_Create.UseVisualStyleBackColor = False
        Me.Btn_Create.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(9, 26)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(157, 102)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'lklbDetails
        '
        Me.lklbDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lklbDetails.AutoSize = True
        Me.lklbDetails.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lklbDetails.LinkColor = System.Drawing.SystemColors.Highlight
        Me.lklbDetails.Location = New System.Drawing.Point(130, 7)
        Me.lklbDetails.Name = "lklbDetails"
        Me.lklbDetails.Size = New System.Drawing.Size(29, 12)
        Me.lklbDetails.TabIndex = 8
        Me.lklbDetails.TabStop = True
        Me.lklbDetails.Text = "展开"
        '
        'UserCtrlFamilyShow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lklbDetails)
        Me.Controls.Add(Me.Btn_Create)
        Me.Controls.Add(Me.LabFamilyName)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.BtnLoad)
        Me.Name = "UserCtrlFamilyShow"
        Me.Size = New System.Drawing.Size(174, 198)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnLoad As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LabFamilyName As System.Windows.Forms.Label
    Friend WithEvents Btn_Create As System.Windows.Forms.Button
    Friend WithEvents lklbDetails As System.Windows.Forms.LinkLabel
End Class
