<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PasteConditionForm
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
        Me.chkPasteWithGraph = New System.Windows.Forms.CheckBox()
        Me.chkPasteWithSystem = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblTip = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'chkPasteWithGraph
        '
        Me.chkPasteWithGraph.AutoSize = True
        Me.chkPasteWithGraph.Checked = True
        Me.chkPasteWithGraph.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPasteWithGraph.Location = New System.Drawing.Point(36, 18)
        Me.chkPasteWithGraph.Name = "chkPasteWithGraph"
        Me.chkPasteWithGraph.Size = New System.Drawing.Size(84, 16)
        Me.chkPasteWithGraph.TabIndex = 0
        Me.chkPasteWithGraph.Text = "带图形粘贴"
        Me.chkPasteWithGraph.UseVisualStyleBackColor = True
        '
        'chkPasteWithSystem
        '
        Me.chkPasteWithSystem.AutoSize = True
        Me.chkPasteWithSystem.Location = New System.Drawing.Point(154, 18)
        Me.chkPasteWithSystem.Name = "chkPasteWithSystem"
        Me.chkPasteWithSystem.Size = New System.Drawing.Size(84, 16)
        Me.chkPasteWithSystem.TabIndex = 1
        Me.chkPasteWithSystem.Text = "带系统粘贴"
        Me.chkPasteWithSystem.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(36, 108)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(163, 108)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblTip
        '
        Me.lblTip.AutoSize = True
        Me.lblTip.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTip.ForeColor = System.Drawing.Color.Blue
        Me.lblTip.Location = New System.Drawing.Point(34, 57)
        Me.lblTip.Name = "lblTip"
        Me.lblTip.Size = New System.Drawing.Size(215, 36)
        Me.lblTip.TabIndex = 4
        Me.lblTip.Text = "提示: 带图形粘贴会复制对应的CAD图形" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "      带系统粘" & _
    "贴会生成新的回路系统"
        '
        'PasteConditionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(283, 148)
        Me.Controls.Add(Me.lblTip)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkPasteWithSystem)
        Me.Controls.Add(Me.chkPasteWithGraph)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PasteConditionForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "粘贴条件"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkPasteWithGraph As System.Windows.Forms.CheckBox
    Friend WithEvents chkPasteWithSystem As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblTip As System.Windows.Forms.Label
End Class
