<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LaneChange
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
        Me.BtnLaneClear = New System.Windows.Forms.Button()
        Me.BtnLaneGet = New System.Windows.Forms.Button()
        Me.ListLane = New System.Windows.Forms.ListBox()
        Me.BtnLaneDel = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtLaneWidth = New DevExpress.XtraEditors.TextEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.txtLaneWidth.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BtnLaneClear)
        Me.GroupBox1.Controls.Add(Me.BtnLaneGet)
        Me.GroupBox1.Controls.Add(Me.ListLane)
        Me.GroupBox1.Controls.Add(Me.BtnLaneDel)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(215, 116)
        Me.GroupBox1.TabIndex = 44
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "提取车道中心线图层"
        '
        'BtnLaneClear
        '
        Me.BtnLaneClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnLaneClear.Location = New System.Drawing.Point(159, 79)
        Me.BtnLaneClear.Name = "BtnLaneClear"
        Me.BtnLaneClear.Size = New System.Drawing.Size(50, 25)
        Me.BtnLaneClear.TabIndex = 8
        Me.BtnLaneClear.Text = "清空"
        Me.BtnLaneClear.UseVisualStyleBackColor = True
        '
        'BtnLaneGet
        '
        Me.BtnLaneGet.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLaneGet.Location = New System.Drawing.Point(159, 17)
        Me.BtnLaneGet.Name = "BtnLaneGet"
        Me.BtnLaneGet.Size = New System.Drawing.Size(50, 25)
        Me.BtnLaneGet.TabIndex = 7
        Me.BtnLaneGet.Text = "提取"
        Me.BtnLaneGet.UseVisualStyleBackColor = True
        '
        'ListLane
        '
        Me.ListLane.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ListLane.FormattingEnabled = True
        Me.ListLane.HorizontalScrollbar = True
        Me.ListLane.ItemHeight = 12
        Me.ListLane.Location = New System.Drawing.Point(6, 17)
        Me.ListLane.Name = "ListLane"
        Me.ListLane.Size = New System.Drawing.Size(147, 88)
        Me.ListLane.TabIndex = 6
        '
        'BtnLaneDel
        '
        Me.BtnLaneDel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLaneDel.Location = New System.Drawing.Point(159, 48)
        Me.BtnLaneDel.Name = "BtnLaneDel"
        Me.BtnLaneDel.Size = New System.Drawing.Size(50, 25)
        Me.BtnLaneDel.TabIndex = 3
        Me.BtnLaneDel.Text = "删除"
        Me.BtnLaneDel.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(141, 164)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "mm"
        '
        'txtLaneWidth
        '
        Me.txtLaneWidth.EditValue = "5500"
        Me.txtLaneWidth.Location = New System.Drawing.Point(67, 159)
        Me.txtLaneWidth.Name = "txtLaneWidth"
        Me.txtLaneWidth.Size = New System.Drawing.Size(71, 20)
        Me.txtLaneWidth.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 164)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "车道宽度："
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button1.Location = New System.Drawing.Point(124, 218)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 25)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "车道转化"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button2.Location = New System.Drawing.Point(9, 218)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(100, 25)
        Me.Button2.TabIndex = 46
        Me.Button2.Text = "绘制中心线"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button3.Location = New System.Drawing.Point(159, 158)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(65, 25)
        Me.Button3.TabIndex = 47
        Me.Button3.Text = "测量车道"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 193)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(203, 12)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "提示：转化前建议删除CAD车道箭头。"
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Checked = True
        Me.cbShow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShow.Location = New System.Drawing.Point(9, 134)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 49
        Me.cbShow.Text = "只显示已提取图层"
        Me.cbShow.UseVisualStyleBackColor = True
        '
        'LaneChange
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(234, 255)
        Me.Controls.Add(Me.cbShow)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.txtLaneWidth)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LaneChange"
        Me.ShowIcon = False
        Me.Text = "车道转化"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.txtLaneWidth.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnLaneClear As System.Windows.Forms.Button
    Friend WithEvents BtnLaneGet As System.Windows.Forms.Button
    Friend WithEvents ListLane As System.Windows.Forms.ListBox
    Friend WithEvents BtnLaneDel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtLaneWidth As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents cbShow As CheckBox
End Class
