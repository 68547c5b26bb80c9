<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PipeDiameterKeyEditForm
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
        Me.lblPipeTypeKey = New System.Windows.Forms.Label()
        Me.linLblPipeTypeKey = New System.Windows.Forms.LinkLabel()
        Me.lblChangedKey = New System.Windows.Forms.Label()
        Me.txtKeyEdit = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblMaterial = New System.Windows.Forms.Label()
        Me.linLblMaterial = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'lblPipeTypeKey
        '
        Me.lblPipeTypeKey.AutoSize = True
        Me.lblPipeTypeKey.Location = New System.Drawing.Point(42, 63)
        Me.lblPipeTypeKey.Name = "lblPipeTypeKey"
        Me.lblPipeTypeKey.Size = New System.Drawing.Size(83, 12)
        Me.lblPipeTypeKey.TabIndex = 0
        Me.lblPipeTypeKey.Text = "原始的关键字:"
        '
        'linLblPipeTypeKey
        '
        Me.linLblPipeTypeKey.AutoSize = True
        Me.linLblPipeTypeKey.Location = New System.Drawing.Point(137, 63)
        Me.linLblPipeTypeKey.Name = "linLblPipeTypeKey"
        Me.linLblPipeTypeKey.Size = New System.Drawing.Size(65, 12)
        Me.linLblPipeTypeKey.TabIndex = 1
        Me.linLblPipeTypeKey.TabStop = True
        Me.linLblPipeTypeKey.Text = "LinkLabel1"
        '
        'lblChangedKey
        '
        Me.lblChangedKey.AutoSize = True
        Me.lblChangedKey.Location = New System.Drawing.Point(42, 99)
        Me.lblChangedKey.Name = "lblChangedKey"
        Me.lblChangedKey.Size = New System.Drawing.Size(83, 12)
        Me.lblChangedKey.TabIndex = 2
        Me.lblChangedKey.Text = "输入修改内容:"
        '
        'txtKeyEdit
        '
        Me.txtKeyEdit.Location = New System.Drawing.Point(139, 96)
        Me.txtKeyEdit.Name = "txtKeyEdit"
        Me.txtKeyEdit.Size = New System.Drawing.Size(134, 21)
        Me.txtKeyEdit.TabIndex = 3
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(50, 144)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(198, 144)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblMaterial
        '
        Me.lblMaterial.AutoSize = True
        Me.lblMaterial.Location = New System.Drawing.Point(54, 31)
        Me.lblMaterial.Name = "lblMaterial"
        Me.lblMaterial.Size = New System.Drawing.Size(71, 12)
        Me.lblMaterial.TabIndex = 6
        Me.lblMaterial.Text = "选择的材质:"
        '
        'linLblMaterial
        '
        Me.linLblMaterial.AutoSize = True
        Me.linLblMaterial.Location = New System.Drawing.Point(137, 31)
        Me.linLblMaterial.Name = "linLblMaterial"
        Me.linLblMaterial.Size = New System.Drawing.Size(65, 12)
        Me.linLblMaterial.TabIndex = 7
        Me.linLblMaterial.TabStop = True
        Me.linLblMaterial.Text = "LinkLabel1"
        '
        'PipeDiameterKeyEditForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(336, 196)
        Me.Controls.Add(Me.linLblMaterial)
        Me.Controls.Add(Me.lblMaterial)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtKeyEdit)
        Me.Controls.Add(Me.lblChangedKey)
        Me.Controls.Add(Me.linLblPipeTypeKey)
        Me.Controls.Add(Me.lblPipeTypeKey)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PipeDiameterKeyEditForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "关键字编辑"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblPipeTypeKey As Label
    Friend WithEvents linLblPipeTypeKey As LinkLabel
    Friend WithEvents lblChangedKey As Label
    Friend WithEvents txtKeyEdit As TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents lblMaterial As Label
    Friend WithEvents linLblMaterial As LinkLabel
End Class
