<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AZSingleElemCalcFrm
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SingleCalculateGridControl_Qd = New ElteNex.SingleCalculateGridControl()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.SingleCalculateGridControl_De = New ElteNex.SingleCalculateGridControl()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbElemName = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(2, -1)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(666, 252)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SingleCalculateGridControl_Qd)
        Me.TabPage1.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(658, 226)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "清单计算工程量"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SingleCalculateGridControl_Qd
        '
        Me.SingleCalculateGridControl_Qd.DataSource = Nothing
        Me.SingleCalculateGridControl_Qd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SingleCalculateGridControl_Qd.Location = New System.Drawing.Point(3, 3)
        Me.SingleCalculateGridControl_Qd.Name = "SingleCalculateGridControl_Qd"
        Me.SingleCalculateGridControl_Qd.Size = New System.Drawing.Size(652, 220)
        Me.SingleCalculateGridControl_Qd.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.SingleCalculateGridControl_De)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(658, 205)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "定额工程量"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'SingleCalculateGridControl_De
        '
        Me.SingleCalculateGridControl_De.DataSource = Nothing
        Me.SingleCalculateGridControl_De.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SingleCalculateGridControl_De.Location = New System.Drawing.Point(3, 3)
        Me.SingleCalculateGridControl_De.Name = "SingleCalculateGridControl_De"
        Me.SingleCalculateGridControl_De.Size = New System.Drawing.Size(652, 199)
        Me.SingleCalculateGridControl_De.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(266, 1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "当前图元："
        '
        'lbElemName
        '
        Me.lbElemName.AutoSize = True
        Me.lbElemName.Location = New System.Drawing.Point(325, 1)
        Me.lbElemName.Name = "lbElemName"
        Me.lbElemName.Size = New System.Drawing.Size(0, 12)
        Me.lbElemName.TabIndex = 2
        '
        'AZSingleElemCalcFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 362)
        Me.Controls.Add(Me.lbElemName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "AZSingleElemCalcFrm"
        Me.ShowIcon = False
        Me.Text = "图元单个计算"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents SingleCalculateGridControl_Qd As SingleCalculateGridControl
    Friend WithEvents SingleCalculateGridControl_De As SingleCalculateGridControl
    Friend WithEvents Label1 As Label
    Friend WithEvents lbElemName As Label
End Class
