<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParkingChange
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtnParkNameClear = New System.Windows.Forms.Button()
        Me.BtnParkNameGet = New System.Windows.Forms.Button()
        Me.ListParkingName = New System.Windows.Forms.ListBox()
        Me.BtnParkNameDel = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BtnParkFamiClear = New System.Windows.Forms.Button()
        Me.BtnParkFamiGet = New System.Windows.Forms.Button()
        Me.ListParkFamily = New System.Windows.Forms.ListBox()
        Me.BtnParkFamiDel = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RBfamily = New System.Windows.Forms.RadioButton()
        Me.RBCad = New System.Windows.Forms.RadioButton()
        Me.BtnDrawParking = New System.Windows.Forms.Button()
        Me.btnPickChange = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnParkNameClear
        '
        Me.BtnParkNameClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnParkNameClear.Location = New System.Drawing.Point(159, 79)
        Me.BtnParkNameClear.Name = "BtnParkNameClear"
        Me.BtnParkNameClear.Size = New System.Drawing.Size(50, 25)
        Me.BtnParkNameClear.TabIndex = 8
        Me.BtnParkNameClear.Text = "清空"
        Me.BtnParkNameClear.UseVisualStyleBackColor = True
        '
        'BtnParkNameGet
        '
        Me.BtnParkNameGet.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnParkNameGet.Location = New System.Drawing.Point(159, 17)
        Me.BtnParkNameGet.Name = "BtnParkNameGet"
        Me.BtnParkNameGet.Size = New System.Drawing.Size(50, 25)
        Me.BtnParkNameGet.TabIndex = 7
        Me.BtnParkNameGet.Text = "提取"
        Me.BtnParkNameGet.UseVisualStyleBackColor = True
        '
        'ListParkingName
        '
        Me.ListParkingName.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ListParkingName.FormattingEnabled = True
        Me.ListParkingName.HorizontalScrollbar = True
        Me.ListParkingName.ItemHeight = 12
        Me.ListParkingName.Location = New System.Drawing.Point(6, 17)
        Me.ListParkingName.Name = "ListParkingName"
        Me.ListParkingName.Size = New System.Drawing.Size(147, 88)
        Me.ListParkingName.TabIndex = 6
        '
        'BtnParkNameDel
        '
        Me.BtnParkNameDel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnParkNameDel.Location = New System.Drawing.Point(159, 48)
        Me.BtnParkNameDel.Name = "BtnParkNameDel"
        Me.BtnParkNameDel.Size = New System.Drawing.Size(50, 25)
        Me.BtnParkNameDel.TabIndex = 3
        Me.BtnParkNameDel.Text = "删除"
        Me.BtnParkNameDel.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.BtnParkNameClear)
        Me.GroupBox5.Controls.Add(Me.BtnParkNameGet)
        Me.GroupBox5.Controls.Add(Me.ListParkingName)
        Me.GroupBox5.Controls.Add(Me.BtnParkNameDel)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 12)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(215, 116)
        Me.GroupBox5.TabIndex = 42
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "提取车位图层"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BtnParkFamiClear)
        Me.GroupBox1.Controls.Add(Me.BtnParkFamiGet)
        Me.GroupBox1.Controls.Add(Me.ListParkFamily)
        Me.GroupBox1.Controls.Add(Me.BtnParkFamiDel)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(215, 116)
        Me.GroupBox1.TabIndex = 43
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "提取车位族类型"
        Me.GroupBox1.Visible = False
        '
        'BtnParkFamiClear
        '
        Me.BtnParkFamiClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnParkFamiClear.Location = New System.Drawing.Point(159, 79)
        Me.BtnParkFamiClear.Name = "BtnParkFamiClear"
        Me.BtnParkFamiClear.Size = New System.Drawing.Size(50, 25)
        Me.BtnParkFamiClear.TabIndex = 8
        Me.BtnParkFamiClear.Text = "清空"
        Me.BtnParkFamiClear.UseVisualStyleBackColor = True
        '
        'BtnParkFamiGet
        '
        Me.BtnParkFamiGet.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnParkFamiGet.Location = New System.Drawing.Point(159, 17)
        Me.BtnParkFamiGet.Name = "BtnParkFamiGet"
        Me.BtnParkFamiGet.Size = New System.Drawing.Size(50, 25)
        Me.BtnParkFamiGet.TabIndex = 7
        Me.BtnParkFamiGet.Text = "提取"
        Me.BtnParkFamiGet.UseVisualStyleBackColor = True
        '
        'ListParkFamily
        '
        Me.ListParkFamily.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ListParkFamily.FormattingEnabled = True
        Me.ListParkFamily.HorizontalScrollbar = True
        Me.ListParkFamily.ItemHeight = 12
        Me.ListParkFamily.Location = New System.Drawing.Point(6, 17)
        Me.ListParkFamily.Name = "ListParkFamily"
        Me.ListParkFamily.Size = New System.Drawing.Size(147, 88)
        Me.ListParkFamily.TabIndex = 6
        '
        'BtnParkFamiDel
        '
        Me.BtnParkFamiDel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnParkFamiDel.Location = New System.Drawing.Point(159, 48)
        Me.BtnParkFamiDel.Name = "BtnParkFamiDel"
        Me.BtnParkFamiDel.Size = New System.Drawing.Size(50, 25)
        Me.BtnParkFamiDel.TabIndex = 3
        Me.BtnParkFamiDel.Text = "删除"
        Me.BtnParkFamiDel.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RBfamily)
        Me.GroupBox2.Controls.Add(Me.RBCad)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(209, 43)
        Me.GroupBox2.TabIndex = 43
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "选择绘制方式"
        Me.GroupBox2.Visible = False
        '
        'RBfamily
        '
        Me.RBfamily.AutoSize = True
        Me.RBfamily.Location = New System.Drawing.Point(126, 21)
        Me.RBfamily.Name = "RBfamily"
        Me.RBfamily.Size = New System.Drawing.Size(83, 16)
        Me.RBfamily.TabIndex = 1
        Me.RBfamily.TabStop = True
        Me.RBfamily.Text = "识别车位族"
        Me.RBfamily.UseVisualStyleBackColor = True
        '
        'RBCad
        '
        Me.RBCad.AutoSize = True
        Me.RBCad.Location = New System.Drawing.Point(6, 21)
        Me.RBCad.Name = "RBCad"
        Me.RBCad.Size = New System.Drawing.Size(89, 16)
        Me.RBCad.TabIndex = 0
        Me.RBCad.TabStop = True
        Me.RBCad.Text = "识别CAD图层"
        Me.RBCad.UseVisualStyleBackColor = True
        '
        'BtnDrawParking
        '
        Me.BtnDrawParking.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDrawParking.Location = New System.Drawing.Point(145, 176)
        Me.BtnDrawParking.Name = "BtnDrawParking"
        Me.BtnDrawParking.Size = New System.Drawing.Size(75, 25)
        Me.BtnDrawParking.TabIndex = 9
        Me.BtnDrawParking.Text = "全部转化"
        Me.BtnDrawParking.UseVisualStyleBackColor = True
        '
        'btnPickChange
        '
        Me.btnPickChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPickChange.Location = New System.Drawing.Point(64, 176)
        Me.btnPickChange.Name = "btnPickChange"
        Me.btnPickChange.Size = New System.Drawing.Size(75, 25)
        Me.btnPickChange.TabIndex = 44
        Me.btnPickChange.Text = "框选转化"
        Me.btnPickChange.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 157)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(149, 12)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "提示：识别时车位应为块。"
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Checked = True
        Me.cbShow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShow.Location = New System.Drawing.Point(11, 133)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 46
        Me.cbShow.Text = "只显示已提取图层"
        Me.cbShow.UseVisualStyleBackColor = True
        '
        'ParkingChange
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(227, 210)
        Me.Controls.Add(Me.cbShow)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnPickChange)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.BtnDrawParking)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ParkingChange"
        Me.ShowIcon = False
        Me.Text = "车位转化"
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnParkNameClear As System.Windows.Forms.Button
    Friend WithEvents BtnParkNameGet As System.Windows.Forms.Button
    Friend WithEvents ListParkingName As System.Windows.Forms.ListBox
    Friend WithEvents BtnParkNameDel As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnParkFamiClear As System.Windows.Forms.Button
    Friend WithEvents BtnParkFamiGet As System.Windows.Forms.Button
    Friend WithEvents ListParkFamily As System.Windows.Forms.ListBox
    Friend WithEvents BtnParkFamiDel As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RBfamily As System.Windows.Forms.RadioButton
    Friend WithEvents RBCad As System.Windows.Forms.RadioButton
    Friend WithEvents BtnDrawParking As System.Windows.Forms.Button
    Friend WithEvents btnPickChange As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbShow As System.Windows.Forms.CheckBox
End Class
