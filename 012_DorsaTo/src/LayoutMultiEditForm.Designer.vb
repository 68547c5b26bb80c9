<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LayoutMultiEditForm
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
        Me.txtSectionArea = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbxLineCount = New System.Windows.Forms.ComboBox()
        Me.cbxSpecification = New System.Windows.Forms.ComboBox()
        Me.cbxScale = New System.Windows.Forms.ComboBox()
        Me.cbxWeakStrongElect = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cbxClassType = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.cbxClassType)
        Me.GroupBox1.Controls.Add(Me.txtSectionArea)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.cbxLineCount)
        Me.GroupBox1.Controls.Add(Me.cbxSpecification)
        Me.GroupBox1.Controls.Add(Me.cbxScale)
        Me.GroupBox1.Controls.Add(Me.cbxWeakStrongElect)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(212, 177)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'txtSectionArea
        '
        Me.txtSectionArea.Location = New System.Drawing.Point(93, 147)
        Me.txtSectionArea.Name = "txtSectionArea"
        Me.txtSectionArea.Size = New System.Drawing.Size(100, 21)
        Me.txtSectionArea.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(19, 151)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "电缆截面："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(19, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 12)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "类别："
        '
        'cbxLineCount
        '
        Me.cbxLineCount.FormattingEnabled = True
        Me.cbxLineCount.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.cbxLineCount.Location = New System.Drawing.Point(93, 23)
        Me.cbxLineCount.MaxLength = 20
        Me.cbxLineCount.Name = "cbxLineCount"
        Me.cbxLineCount.Size = New System.Drawing.Size(100, 20)
        Me.cbxLineCount.TabIndex = 8
        '
        'cbxSpecification
        '
        Me.cbxSpecification.FormattingEnabled = True
        Me.cbxSpecification.Items.AddRange(New Object() {"YJV-3*50+1*16", "VV-3*10+1*6"})
        Me.cbxSpecification.Location = New System.Drawing.Point(93, 179)
        Me.cbxSpecification.MaxLength = 100
        Me.cbxSpecification.Name = "cbxSpecification"
        Me.cbxSpecification.Size = New System.Drawing.Size(100, 20)
        Me.cbxSpecification.TabIndex = 10
        Me.cbxSpecification.Visible = False
        '
        'cbxScale
        '
        Me.cbxScale.FormattingEnabled = True
        Me.cbxScale.Items.AddRange(New Object() {"1.025"})
        Me.cbxScale.Location = New System.Drawing.Point(93, 55)
        Me.cbxScale.MaxLength = 20
        Me.cbxScale.Name = "cbxScale"
        Me.cbxScale.Size = New System.Drawing.Size(100, 20)
        Me.cbxScale.TabIndex = 9
        '
        'cbxWeakStrongElect
        '
        Me.cbxWeakStrongElect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxWeakStrongElect.FormattingEnabled = True
        Me.cbxWeakStrongElect.Items.AddRange(New Object() {"自动匹配", "强电", "弱电"})
        Me.cbxWeakStrongElect.Location = New System.Drawing.Point(93, 86)
        Me.cbxWeakStrongElect.Name = "cbxWeakStrongElect"
        Me.cbxWeakStrongElect.Size = New System.Drawing.Size(100, 20)
        Me.cbxWeakStrongElect.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 182)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "规格："
        Me.Label4.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 89)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "专业："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "松弛系数："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "根数："
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(33, 199)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(130, 199)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cbxClassType
        '
        Me.cbxClassType.FormattingEnabled = True
        Me.cbxClassType.Items.AddRange(New Object() {"电力电缆", "控制电缆", "配线", "光缆", "双绞线缆"})
        Me.cbxClassType.Location = New System.Drawing.Point(93, 117)
        Me.cbxClassType.MaxLength = 20
        Me.cbxClassType.Name = "cbxClassType"
        Me.cbxClassType.Size = New System.Drawing.Size(100, 20)
        Me.cbxClassType.TabIndex = 15
        '
        'LayoutMultiEditForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(236, 234)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LayoutMultiEditForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "批量修改"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnOk As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents cbxWeakStrongElect As ComboBox
    Friend WithEvents cbxSpecification As ComboBox
    Friend WithEvents cbxScale As ComboBox
    Friend WithEvents cbxLineCount As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents txtSectionArea As TextBox
    Friend WithEvents cbxClassType As ComboBox
End Class
