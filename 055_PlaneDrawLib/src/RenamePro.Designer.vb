<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RenamePro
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.NewName_Re = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.OldName_Re = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Pro_cancel = New System.Windows.Forms.Button()
        Me.Rebtn_Re = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.NewName_Re)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.OldName_Re)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Pro_cancel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Rebtn_Re)
        Me.SplitContainer1.Size = New System.Drawing.Size(274, 131)
        Me.SplitContainer1.SplitterDistance = 89
        Me.SplitContainer1.TabIndex = 1
        '
        'NewName_Re
        '
        Me.NewName_Re.Location = New System.Drawing.Point(60, 49)
        Me.NewName_Re.Name = "NewName_Re"
        Me.NewName_Re.Size = New System.Drawing.Size(191, 21)
        Me.NewName_Re.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "新名称："
        '
        'OldName_Re
        '
        Me.OldName_Re.Location = New System.Drawing.Point(60, 18)
        Me.OldName_Re.Name = "OldName_Re"
        Me.OldName_Re.ReadOnly = True
        Me.OldName_Re.Size = New System.Drawing.Size(191, 21)
        Me.OldName_Re.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "旧名称："
        '
        'Pro_cancel
        '
        Me.Pro_cancel.Location = New System.Drawing.Point(183, 5)
        Me.Pro_cancel.Name = "Pro_cancel"
        Me.Pro_cancel.Size = New System.Drawing.Size(75, 23)
        Me.Pro_cancel.TabIndex = 1
        Me.Pro_cancel.Text = "取消"
        Me.Pro_cancel.UseVisualStyleBackColor = True
        '
        'Rebtn_Re
        '
        Me.Rebtn_Re.Location = New System.Drawing.Point(90, 5)
        Me.Rebtn_Re.Name = "Rebtn_Re"
        Me.Rebtn_Re.Size = New System.Drawing.Size(75, 23)
        Me.Rebtn_Re.TabIndex = 0
        Me.Rebtn_Re.Text = "确定"
        Me.Rebtn_Re.UseVisualStyleBackColor = True
        '
        'RenamePro
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(274, 131)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RenamePro"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "RenamePro"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents OldName_Re As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Pro_cancel As Button
    Friend WithEvents Rebtn_Re As Button
    Friend WithEvents NewName_Re As TextBox
    Friend WithEvents Label2 As Label
End Class
