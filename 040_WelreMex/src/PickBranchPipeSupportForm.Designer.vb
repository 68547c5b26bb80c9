<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PickBranchPipeSupportForm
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.symboltxt = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.change = New System.Windows.Forms.Button()
        Me.cancel = New System.Windows.Forms.Button()
        Me.TextEdit1 = New DevExpress.XtraEditors.TextEdit()
        Me.pickbtn = New System.Windows.Forms.Button()
        CType(Me.symboltxt.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(34, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "支架类型："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(34, 73)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "管道占比："
        '
        'symboltxt
        '
        Me.symboltxt.EditValue = "侧抱支架"
        Me.symboltxt.Location = New System.Drawing.Point(123, 20)
        Me.symboltxt.Name = "symboltxt"
        Me.symboltxt.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.symboltxt.Properties.Items.AddRange(New Object() {"侧抱支架", "防晃支架"})
        Me.symboltxt.Size = New System.Drawing.Size(168, 20)
        Me.symboltxt.TabIndex = 2
        '
        'change
        '
        Me.change.Location = New System.Drawing.Point(135, 118)
        Me.change.Name = "change"
        Me.change.Size = New System.Drawing.Size(75, 23)
        Me.change.TabIndex = 4
        Me.change.Text = "方向调换"
        Me.change.UseVisualStyleBackColor = True
        '
        'cancel
        '
        Me.cancel.Location = New System.Drawing.Point(228, 118)
        Me.cancel.Name = "cancel"
        Me.cancel.Size = New System.Drawing.Size(75, 23)
        Me.cancel.TabIndex = 6
        Me.cancel.Text = "撤销"
        Me.cancel.UseVisualStyleBackColor = True
        '
        'TextEdit1
        '
        Me.TextEdit1.EditValue = "50%"
        Me.TextEdit1.Location = New System.Drawing.Point(123, 68)
        Me.TextEdit1.Name = "TextEdit1"
        Me.TextEdit1.Size = New System.Drawing.Size(168, 20)
        Me.TextEdit1.TabIndex = 7
        '
        'pickbtn
        '
        Me.pickbtn.Location = New System.Drawing.Point(36, 118)
        Me.pickbtn.Name = "pickbtn"
        Me.pickbtn.Size = New System.Drawing.Size(75, 23)
        Me.pickbtn.TabIndex = 8
        Me.pickbtn.Text = "点选布置"
        Me.pickbtn.UseVisualStyleBackColor = True
        '
        'PickBranchPipeSupportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(328, 158)
        Me.Controls.Add(Me.pickbtn)
        Me.Controls.Add(Me.TextEdit1)
        Me.Controls.Add(Me.cancel)
        Me.Controls.Add(Me.change)
        Me.Controls.Add(Me.symboltxt)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PickBranchPipeSupportForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "点选布置"
        CType(Me.symboltxt.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents symboltxt As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents change As Button
    Friend WithEvents cancel As Button
    Friend WithEvents TextEdit1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents pickbtn As Button
End Class
