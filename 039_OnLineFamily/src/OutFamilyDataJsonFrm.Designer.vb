<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class OutFamilyDataJsonFrm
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
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnExprot = New System.Windows.Forms.Button()
        Me.panel1 = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(21, 12)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(90, 30)
        Me.btnImport.TabIndex = 0
        Me.btnImport.Text = "导入文件"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnExprot
        '
        Me.btnExprot.Location = New System.Drawing.Point(144, 12)
        Me.btnExprot.Name = "btnExprot"
        Me.btnExprot.Size = New System.Drawing.Size(90, 30)
        Me.btnExprot.TabIndex = 1
        Me.btnExprot.Text = "导出Josn数据"
        Me.btnExprot.UseVisualStyleBackColor = True
        '
        'panel1
        '
        Me.panel1.AllowDrop = True
        Me.panel1.BackColor = System.Drawing.Color.White
        Me.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panel1.Location = New System.Drawing.Point(12, 60)
        Me.panel1.Name = "panel1"
        Me.panel1.Size = New System.Drawing.Size(236, 182)
        Me.panel1.TabIndex = 2
        '
        'OutFamilyDataJsonFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(262, 252)
        Me.Controls.Add(Me.panel1)
        Me.Controls.Add(Me.btnExprot)
        Me.Controls.Add(Me.btnImport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OutFamilyDataJsonFrm"
        Me.ShowIcon = False
        Me.Text = "族文件属性信息导出"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnExprot As System.Windows.Forms.Button
    Private WithEvents panel1 As System.Windows.Forms.Panel
End Class
