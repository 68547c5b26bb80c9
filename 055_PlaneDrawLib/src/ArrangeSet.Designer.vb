<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ArrangeSet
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TxtBox_Bfb = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TxtBox_Malposed = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TxtBox_Vertical = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtBox_Standard = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtBox_Width = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtBox_Offset = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Btn_Arrok = New DevExpress.XtraEditors.SimpleButton()
        Me.Btn_ArrReplace = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.TxtBox_Bfb)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.TxtBox_Malposed)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.TxtBox_Vertical)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TxtBox_Standard)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TxtBox_Width)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TxtBox_Offset)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(256, 188)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " "
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(206, 159)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(47, 12)
        Me.Label18.TabIndex = 27
        Me.Label18.Text = "%×砖长"
        '
        'TxtBox_Bfb
        '
        Me.TxtBox_Bfb.Location = New System.Drawing.Point(164, 156)
        Me.TxtBox_Bfb.Name = "TxtBox_Bfb"
        Me.TxtBox_Bfb.Size = New System.Drawing.Size(39, 21)
        Me.TxtBox_Bfb.TabIndex = 26
        Me.TxtBox_Bfb.Text = "25"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(135, 158)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(23, 12)
        Me.Label17.TabIndex = 25
        Me.Label17.Text = "mm="
        '
        'TxtBox_Malposed
        '
        Me.TxtBox_Malposed.Location = New System.Drawing.Point(89, 155)
        Me.TxtBox_Malposed.Name = "TxtBox_Malposed"
        Me.TxtBox_Malposed.Size = New System.Drawing.Size(40, 21)
        Me.TxtBox_Malposed.TabIndex = 24
        Me.TxtBox_Malposed.Text = "250"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 158)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(89, 12)
        Me.Label10.TabIndex = 23
        Me.Label10.Text = "错位搭接长度："
        '
        'TxtBox_Vertical
        '
        Me.TxtBox_Vertical.Location = New System.Drawing.Point(125, 117)
        Me.TxtBox_Vertical.Name = "TxtBox_Vertical"
        Me.TxtBox_Vertical.Size = New System.Drawing.Size(123, 21)
        Me.TxtBox_Vertical.TabIndex = 16
        Me.TxtBox_Vertical.Text = "5"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 121)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 12)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "地砖竖直间距(mm)："
        '
        'TxtBox_Standard
        '
        Me.TxtBox_Standard.Location = New System.Drawing.Point(125, 86)
        Me.TxtBox_Standard.Name = "TxtBox_Standard"
        Me.TxtBox_Standard.Size = New System.Drawing.Size(123, 21)
        Me.TxtBox_Standard.TabIndex = 14
        Me.TxtBox_Standard.Text = "5"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 90)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(113, 12)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "地砖水平间距(mm)："
        '
        'TxtBox_Width
        '
        Me.TxtBox_Width.Location = New System.Drawing.Point(125, 55)
        Me.TxtBox_Width.Name = "TxtBox_Width"
        Me.TxtBox_Width.Size = New System.Drawing.Size(123, 21)
        Me.TxtBox_Width.TabIndex = 12
        Me.TxtBox_Width.Text = "0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 59)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 12)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "距边灰缝宽度(mm)："
        '
        'TxtBox_Offset
        '
        Me.TxtBox_Offset.Location = New System.Drawing.Point(125, 24)
        Me.TxtBox_Offset.Name = "TxtBox_Offset"
        Me.TxtBox_Offset.Size = New System.Drawing.Size(123, 21)
        Me.TxtBox_Offset.TabIndex = 10
        Me.TxtBox_Offset.Text = "0"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 28)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(113, 12)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "铺排面偏移值(mm)："
        '
        'Btn_Arrok
        '
        Me.Btn_Arrok.Location = New System.Drawing.Point(29, 206)
        Me.Btn_Arrok.Name = "Btn_Arrok"
        Me.Btn_Arrok.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Arrok.TabIndex = 1
        Me.Btn_Arrok.Text = "确定"
        '
        'Btn_ArrReplace
        '
        Me.Btn_ArrReplace.Location = New System.Drawing.Point(166, 206)
        Me.Btn_ArrReplace.Name = "Btn_ArrReplace"
        Me.Btn_ArrReplace.Size = New System.Drawing.Size(75, 23)
        Me.Btn_ArrReplace.TabIndex = 2
        Me.Btn_ArrReplace.Text = "取消"
        '
        'ArrangeSet
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(266, 234)
        Me.Controls.Add(Me.Btn_ArrReplace)
        Me.Controls.Add(Me.Btn_Arrok)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ArrangeSet"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "铺排设置"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_Arrok As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Btn_ArrReplace As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TxtBox_Vertical As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtBox_Standard As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtBox_Width As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtBox_Offset As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TxtBox_Bfb As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TxtBox_Malposed As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class
