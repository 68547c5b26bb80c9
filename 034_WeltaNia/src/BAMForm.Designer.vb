<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BAMForm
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
        Me.Btnsdb = New System.Windows.Forms.Button()
        Me.txtmd = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.txtsdb = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Btnsdb
        '
        Me.Btnsdb.Location = New System.Drawing.Point(104, 107)
        Me.Btnsdb.Name = "Btnsdb"
        Me.Btnsdb.Size = New System.Drawing.Size(75, 23)
        Me.Btnsdb.TabIndex = 0
        Me.Btnsdb.Text = "导出sdb"
        Me.Btnsdb.UseVisualStyleBackColor = True
        '
        'txtmd
        '
        Me.txtmd.Location = New System.Drawing.Point(129, 26)
        Me.txtmd.Name = "txtmd"
        Me.txtmd.Size = New System.Drawing.Size(236, 21)
        Me.txtmd.TabIndex = 15
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 29)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 12)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "导入数据位置："
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(371, 24)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 16
        Me.Button2.Text = "浏览>>"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'txtsdb
        '
        Me.txtsdb.Location = New System.Drawing.Point(129, 62)
        Me.txtsdb.Name = "txtsdb"
        Me.txtsdb.Size = New System.Drawing.Size(236, 21)
        Me.txtsdb.TabIndex = 18
        Me.txtsdb.Text = "defualtsdb.db"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "导出数据位置："
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(271, 107)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 0
        Me.Button3.Text = "导出Excel"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'BAMForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(452, 165)
        Me.Controls.Add(Me.txtsdb)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtmd)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Btnsdb)
        Me.Name = "BAMForm"
        Me.Text = "BAMForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Btnsdb As System.Windows.Forms.Button
    Friend WithEvents txtmd As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents txtsdb As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
End Class
