<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RailingChangeForm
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
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnTQLayer = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txboffset = New System.Windows.Forms.TextBox()
        Me.txbFLayer = New System.Windows.Forms.TextBox()
        Me.txbLayer = New System.Windows.Forms.TextBox()
        Me.cbeHeight = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cbeName = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnTQName = New System.Windows.Forms.Button()
        Me.btnTQFLayer = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnPickBox = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.cbeHeight.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbeName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(10, 170)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(263, 12)
        Me.Label7.TabIndex = 49
        Me.Label7.Text = "备注:辅助图层不参与识别，只作为图层提取后的" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'btnTQLayer
        '
        Me.btnTQLayer.Location = New System.Drawing.Point(222, 13)
        Me.btnTQLayer.Name = "btnTQLayer"
        Me.btnTQLayer.Size = New System.Drawing.Size(43, 23)
        Me.btnTQLayer.TabIndex = 52
        Me.btnTQLayer.Text = "提取"
        Me.btnTQLayer.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 134)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 50
        Me.Label6.Text = "底部偏移："
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txboffset)
        Me.GroupBox1.Controls.Add(Me.txbFLayer)
        Me.GroupBox1.Controls.Add(Me.txbLayer)
        Me.GroupBox1.Controls.Add(Me.cbeHeight)
        Me.GroupBox1.Controls.Add(Me.cbeName)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.btnTQName)
        Me.GroupBox1.Controls.Add(Me.btnTQFLayer)
        Me.GroupBox1.Controls.Add(Me.btnTQLayer)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(271, 148)
        Me.GroupBox1.TabIndex = 48
        Me.GroupBox1.TabStop = False
        '
        'txboffset
        '
        Me.txboffset.Location = New System.Drawing.Point(91, 117)
        Me.txboffset.Name = "txboffset"
        Me.txboffset.Size = New System.Drawing.Size(125, 21)
        Me.txboffset.TabIndex = 5
        '
        'txbFLayer
        '
        Me.txbFLayer.Location = New System.Drawing.Point(91, 40)
        Me.txbFLayer.Name = "txbFLayer"
        Me.txbFLayer.Size = New System.Drawing.Size(125, 21)
        Me.txbFLayer.TabIndex = 2
        Me.txbFLayer.Text = "可不提"
        '
        'txbLayer
        '
        Me.txbLayer.Location = New System.Drawing.Point(91, 13)
        Me.txbLayer.Name = "txbLayer"
        Me.txbLayer.Size = New System.Drawing.Size(125, 21)
        Me.txbLayer.TabIndex = 1
        '
        'cbeHeight
        '
        Me.cbeHeight.Location = New System.Drawing.Point(91, 92)
        Me.cbeHeight.Name = "cbeHeight"
        Me.cbeHeight.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbeHeight.Size = New System.Drawing.Size(125, 20)
        Me.cbeHeight.TabIndex = 4
        '
        'cbeName
        '
        Me.cbeName.Location = New System.Drawing.Point(91, 67)
        Me.cbeName.Name = "cbeName"
        Me.cbeName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbeName.Size = New System.Drawing.Size(125, 20)
        Me.cbeName.TabIndex = 3
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(234, 121)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(17, 12)
        Me.Label8.TabIndex = 53
        Me.Label8.Text = "mm"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(234, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(17, 12)
        Me.Label5.TabIndex = 53
        Me.Label5.Text = "mm"
        '
        'btnTQName
        '
        Me.btnTQName.Location = New System.Drawing.Point(222, 66)
        Me.btnTQName.Name = "btnTQName"
        Me.btnTQName.Size = New System.Drawing.Size(43, 23)
        Me.btnTQName.TabIndex = 52
        Me.btnTQName.Text = "提取"
        Me.btnTQName.UseVisualStyleBackColor = True
        '
        'btnTQFLayer
        '
        Me.btnTQFLayer.Location = New System.Drawing.Point(222, 40)
        Me.btnTQFLayer.Name = "btnTQFLayer"
        Me.btnTQFLayer.Size = New System.Drawing.Size(43, 23)
        Me.btnTQFLayer.TabIndex = 52
        Me.btnTQFLayer.Text = "提取"
        Me.btnTQFLayer.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "辅助图层："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "栏杆图层："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = "栏杆名称："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 97)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "栏杆高度："
        '
        'btnPickBox
        '
        Me.btnPickBox.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnPickBox.Location = New System.Drawing.Point(218, 206)
        Me.btnPickBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnPickBox.Name = "btnPickBox"
        Me.btnPickBox.Size = New System.Drawing.Size(62, 25)
        Me.btnPickBox.TabIndex = 47
        Me.btnPickBox.Text = "框选转化"
        Me.btnPickBox.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPickBox.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Red
        Me.Label9.Location = New System.Drawing.Point(11, 188)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(197, 12)
        Me.Label9.TabIndex = 53
        Me.Label9.Text = "显隐参考，可以提取也可以不提取。"
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Checked = True
        Me.cbShow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShow.Location = New System.Drawing.Point(13, 210)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 54
        Me.cbShow.Text = "只显示已提取图层"
        Me.cbShow.UseVisualStyleBackColor = True
        Me.cbShow.Visible = False
        '
        'RailingChangeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(290, 240)
        Me.Controls.Add(Me.cbShow)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnPickBox)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RailingChangeForm"
        Me.ShowIcon = False
        Me.Text = "栏杆转化"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.cbeHeight.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbeName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label7 As Label
    Friend WithEvents btnTQLayer As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents btnPickBox As Button
    Friend WithEvents Label8 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents btnTQName As Button
    Friend WithEvents btnTQFLayer As Button
    Friend WithEvents cbeHeight As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cbeName As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents txboffset As TextBox
    Friend WithEvents txbFLayer As TextBox
    Friend WithEvents txbLayer As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents cbShow As CheckBox
End Class
