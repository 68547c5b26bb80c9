<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AxisDimension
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
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.CheckEditRight = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEditLeft = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEditDown = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEditUp = New DevExpress.XtraEditors.CheckEdit()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.CheckEditRight.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEditLeft.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEditDown.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEditUp.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.CheckEditRight)
        Me.GroupControl1.Controls.Add(Me.CheckEditLeft)
        Me.GroupControl1.Controls.Add(Me.CheckEditDown)
        Me.GroupControl1.Controls.Add(Me.CheckEditUp)
        Me.GroupControl1.GroupStyle = CType(2, DevExpress.Utils.GroupStyle)
        Me.GroupControl1.Location = New System.Drawing.Point(10, 12)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(211, 113)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "标注方向"
        '
        'CheckEditRight
        '
        Me.CheckEditRight.EditValue = True
        Me.CheckEditRight.Location = New System.Drawing.Point(118, 78)
        Me.CheckEditRight.Name = "CheckEditRight"
        Me.CheckEditRight.Properties.Caption = "标注右开间"
        Me.CheckEditRight.Size = New System.Drawing.Size(85, 19)
        Me.CheckEditRight.TabIndex = 3
        '
        'CheckEditLeft
        '
        Me.CheckEditLeft.EditValue = True
        Me.CheckEditLeft.Location = New System.Drawing.Point(15, 78)
        Me.CheckEditLeft.Name = "CheckEditLeft"
        Me.CheckEditLeft.Properties.Caption = "标注左开间"
        Me.CheckEditLeft.Size = New System.Drawing.Size(85, 19)
        Me.CheckEditLeft.TabIndex = 2
        '
        'CheckEditDown
        '
        Me.CheckEditDown.EditValue = True
        Me.CheckEditDown.Location = New System.Drawing.Point(118, 40)
        Me.CheckEditDown.Name = "CheckEditDown"
        Me.CheckEditDown.Properties.Caption = "标注下开间"
        Me.CheckEditDown.Size = New System.Drawing.Size(85, 19)
        Me.CheckEditDown.TabIndex = 1
        '
        'CheckEditUp
        '
        Me.CheckEditUp.EditValue = True
        Me.CheckEditUp.Location = New System.Drawing.Point(15, 40)
        Me.CheckEditUp.Name = "CheckEditUp"
        Me.CheckEditUp.Properties.Caption = "标注上开间"
        Me.CheckEditUp.Size = New System.Drawing.Size(85, 19)
        Me.CheckEditUp.TabIndex = 0
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Location = New System.Drawing.Point(146, 131)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButton1.TabIndex = 1
        Me.SimpleButton1.Text = "确定"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 137)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "标注完成！"
        Me.Label1.Visible = False
        '
        'AxisDimension
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(232, 161)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SimpleButton1)
        Me.Controls.Add(Me.GroupControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AxisDimension"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "轴网标注"
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.CheckEditRight.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEditLeft.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEditDown.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEditUp.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents CheckEditRight As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CheckEditLeft As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CheckEditDown As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CheckEditUp As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
