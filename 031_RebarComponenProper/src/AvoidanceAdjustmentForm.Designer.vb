<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AvoidanceAdjustmentForm
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.GroupBoxMode = New System.Windows.Forms.GroupBox()
        Me.RadioButtonPoint = New System.Windows.Forms.RadioButton()
        Me.RadioButtonLine = New System.Windows.Forms.RadioButton()
        Me.GroupBoxDirection = New System.Windows.Forms.GroupBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.GroupBoxAngle = New System.Windows.Forms.GroupBox()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.ComboBoxEdit1 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.ComboBoxEdit2 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.ButtonAdjust = New System.Windows.Forms.Button()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.GroupBoxMode.SuspendLayout()
        Me.GroupBoxDirection.SuspendLayout()
        Me.GroupBoxAngle.SuspendLayout()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBoxMode
        '
        Me.GroupBoxMode.Controls.Add(Me.RadioButtonPoint)
        Me.GroupBoxMode.Controls.Add(Me.RadioButtonLine)
        Me.GroupBoxMode.Location = New System.Drawing.Point(12, 12)
        Me.GroupBoxMode.Name = "GroupBoxMode"
        Me.GroupBoxMode.Size = New System.Drawing.Size(260, 72)
        Me.GroupBoxMode.TabStop = False
        Me.GroupBoxMode.Text = "选取方式"
        '
        'RadioButtonPoint
        '
        Me.RadioButtonPoint.Checked = True
        Me.RadioButtonPoint.Location = New System.Drawing.Point(12, 20)
        Me.RadioButtonPoint.Name = "RadioButtonPoint"
        Me.RadioButtonPoint.Size = New System.Drawing.Size(240, 22)
        Me.RadioButtonPoint.Text = "在钢筋上选两点"
        '
        'RadioButtonLine
        '
        Me.RadioButtonLine.Location = New System.Drawing.Point(12, 44)
        Me.RadioButtonLine.Name = "RadioButtonLine"
        Me.RadioButtonLine.Size = New System.Drawing.Size(240, 22)
        Me.RadioButtonLine.Text = "选钢筋及一条线"
        '
        'GroupBoxDirection
        '
        Me.GroupBoxDirection.Controls.Add(Me.RadioButton1)
        Me.GroupBoxDirection.Controls.Add(Me.RadioButton2)
        Me.GroupBoxDirection.Controls.Add(Me.RadioButton3)
        Me.GroupBoxDirection.Controls.Add(Me.RadioButton4)
        Me.GroupBoxDirection.Location = New System.Drawing.Point(12, 90)
        Me.GroupBoxDirection.Name = "GroupBoxDirection"
        Me.GroupBoxDirection.Size = New System.Drawing.Size(260, 72)
        Me.GroupBoxDirection.TabStop = False
        Me.GroupBoxDirection.Text = "弯折方向"
        '
        'RadioButton1
        '
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(12, 20)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(115, 22)
        Me.RadioButton1.Text = "竖向正向"
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(135, 20)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(115, 22)
        Me.RadioButton2.Text = "竖向反向"
        '
        'RadioButton3
        '
        Me.RadioButton3.Location = New System.Drawing.Point(12, 44)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(115, 22)
        Me.RadioButton3.Text = "水平正向"
        '
        'RadioButton4
        '
        Me.RadioButton4.Location = New System.Drawing.Point(135, 44)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(115, 22)
        Me.RadioButton4.Text = "水平反向"
        '
        'GroupBoxAngle
        '
        Me.GroupBoxAngle.Controls.Add(Me.RadioButton5)
        Me.GroupBoxAngle.Controls.Add(Me.ComboBoxEdit1)
        Me.GroupBoxAngle.Controls.Add(Me.RadioButton6)
        Me.GroupBoxAngle.Controls.Add(Me.ComboBoxEdit2)
        Me.GroupBoxAngle.Location = New System.Drawing.Point(12, 168)
        Me.GroupBoxAngle.Name = "GroupBoxAngle"
        Me.GroupBoxAngle.Size = New System.Drawing.Size(260, 76)
        Me.GroupBoxAngle.TabStop = False
        Me.GroupBoxAngle.Text = "弯折角度"
        '
        'RadioButton5
        '
        Me.RadioButton5.Checked = True
        Me.RadioButton5.Location = New System.Drawing.Point(12, 20)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(90, 22)
        Me.RadioButton5.Text = "角度(°)"
        '
        'ComboBoxEdit1
        '
        Me.ComboBoxEdit1.EditValue = "45"
        Me.ComboBoxEdit1.Location = New System.Drawing.Point(110, 20)
        Me.ComboBoxEdit1.Name = "ComboBoxEdit1"
        Me.ComboBoxEdit1.Properties.Items.AddRange(New Object() {"15", "30", "45", "60", "90"})
        Me.ComboBoxEdit1.Size = New System.Drawing.Size(140, 20)
        '
        'RadioButton6
        '
        Me.RadioButton6.Location = New System.Drawing.Point(12, 46)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(90, 22)
        Me.RadioButton6.Text = "坡度(a:b)"
        '
        'ComboBoxEdit2
        '
        Me.ComboBoxEdit2.EditValue = "1:6"
        Me.ComboBoxEdit2.Enabled = False
        Me.ComboBoxEdit2.Location = New System.Drawing.Point(110, 46)
        Me.ComboBoxEdit2.Name = "ComboBoxEdit2"
        Me.ComboBoxEdit2.Properties.Items.AddRange(New Object() {"1:1", "1:2", "1:3", "1:6"})
        Me.ComboBoxEdit2.Size = New System.Drawing.Size(140, 20)
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(24, 250)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(248, 22)
        Me.CheckBox1.Text = "同时调整其他相同的钢筋"
        '
        'ButtonAdjust
        '
        Me.ButtonAdjust.Location = New System.Drawing.Point(100, 280)
        Me.ButtonAdjust.Name = "ButtonAdjust"
        Me.ButtonAdjust.Size = New System.Drawing.Size(80, 26)
        Me.ButtonAdjust.Text = "调整"
        '
        'ButtonClose
        '
        Me.ButtonClose.Location = New System.Drawing.Point(192, 280)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(80, 26)
        Me.ButtonClose.Text = "关闭"
        '
        'AvoidanceAdjustmentForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 318)
        Me.Controls.Add(Me.GroupBoxMode)
        Me.Controls.Add(Me.GroupBoxDirection)
        Me.Controls.Add(Me.GroupBoxAngle)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.ButtonAdjust)
        Me.Controls.Add(Me.ButtonClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AvoidanceAdjustmentForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "避让调整"
        Me.GroupBoxMode.ResumeLayout(False)
        Me.GroupBoxDirection.ResumeLayout(False)
        Me.GroupBoxAngle.ResumeLayout(False)
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents GroupBoxMode As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonPoint As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonLine As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxDirection As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxAngle As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBoxEdit1 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBoxEdit2 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonAdjust As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
End Class
