<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BranchPipeCuttingMaterialForm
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
        Me.DiameterBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.singlebtn = New System.Windows.Forms.Button()
        Me.mutibtn = New System.Windows.Forms.Button()
        Me.ComboBoxEdit1 = New DevExpress.XtraEditors.ComboBoxEdit()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DiameterBox
        '
        Me.DiameterBox.Location = New System.Drawing.Point(126, 27)
        Me.DiameterBox.Name = "DiameterBox"
        Me.DiameterBox.Size = New System.Drawing.Size(165, 21)
        Me.DiameterBox.TabIndex = 11
        Me.DiameterBox.Text = "65"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(30, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "取整模数："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(30, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "支管管径：≤"
        '
        'singlebtn
        '
        Me.singlebtn.Location = New System.Drawing.Point(126, 119)
        Me.singlebtn.Name = "singlebtn"
        Me.singlebtn.Size = New System.Drawing.Size(75, 23)
        Me.singlebtn.TabIndex = 13
        Me.singlebtn.Text = "单管调整"
        Me.singlebtn.UseVisualStyleBackColor = True
        '
        'mutibtn
        '
        Me.mutibtn.Location = New System.Drawing.Point(216, 119)
        Me.mutibtn.Name = "mutibtn"
        Me.mutibtn.Size = New System.Drawing.Size(75, 23)
        Me.mutibtn.TabIndex = 14
        Me.mutibtn.Text = "批量调整"
        Me.mutibtn.UseVisualStyleBackColor = True
        '
        'ComboBoxEdit1
        '
        Me.ComboBoxEdit1.EditValue = "200"
        Me.ComboBoxEdit1.Location = New System.Drawing.Point(126, 75)
        Me.ComboBoxEdit1.Name = "ComboBoxEdit1"
        Me.ComboBoxEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit1.Properties.Items.AddRange(New Object() {"200", "500", "1000"})
        Me.ComboBoxEdit1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.ComboBoxEdit1.Size = New System.Drawing.Size(165, 20)
        Me.ComboBoxEdit1.TabIndex = 15
        '
        'BranchPipeCuttingMaterialForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(321, 154)
        Me.Controls.Add(Me.ComboBoxEdit1)
        Me.Controls.Add(Me.mutibtn)
        Me.Controls.Add(Me.singlebtn)
        Me.Controls.Add(Me.DiameterBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BranchPipeCuttingMaterialForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "支管断料"
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DiameterBox As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents singlebtn As Button
    Friend WithEvents mutibtn As Button
    Friend WithEvents ComboBoxEdit1 As DevExpress.XtraEditors.ComboBoxEdit
End Class
