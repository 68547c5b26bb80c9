<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RoomChange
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
        Me.BtnSupTransformation = New System.Windows.Forms.Button()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btn_Setting = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.BtnWallNameClear = New System.Windows.Forms.Button()
        Me.BtnWallNameGet = New System.Windows.Forms.Button()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        Me.ListRoomName = New System.Windows.Forms.ListBox()
        Me.BtnWallNameDel = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cb_ChangeNoNameRoom = New System.Windows.Forms.CheckBox()
        Me.btn_GetText = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtRoomName = New System.Windows.Forms.TextBox()
        Me.TextNameBefore = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnSupTransformation)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnChange)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btn_Setting)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox5)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer1.Size = New System.Drawing.Size(338, 336)
        Me.SplitContainer1.SplitterDistance = 175
        Me.SplitContainer1.TabIndex = 0
        '
        'BtnSupTransformation
        '
        Me.BtnSupTransformation.Location = New System.Drawing.Point(168, 138)
        Me.BtnSupTransformation.Name = "BtnSupTransformation"
        Me.BtnSupTransformation.Size = New System.Drawing.Size(75, 25)
        Me.BtnSupTransformation.TabIndex = 5
        Me.BtnSupTransformation.Text = "框选转化"
        Me.BtnSupTransformation.UseVisualStyleBackColor = True
        '
        'BtnChange
        '
        Me.BtnChange.Location = New System.Drawing.Point(249, 138)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(75, 25)
        Me.BtnChange.TabIndex = 1
        Me.BtnChange.Text = "一键转化"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.Font = New System.Drawing.Font("宋体", 6.0!)
        Me.Label1.Location = New System.Drawing.Point(71, 148)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 8)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "▼"
        '
        'btn_Setting
        '
        Me.btn_Setting.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btn_Setting.ForeColor = System.Drawing.SystemColors.Highlight
        Me.btn_Setting.Location = New System.Drawing.Point(16, 138)
        Me.btn_Setting.Name = "btn_Setting"
        Me.btn_Setting.Size = New System.Drawing.Size(75, 25)
        Me.btn_Setting.TabIndex = 43
        Me.btn_Setting.Text = "规则设置"
        Me.btn_Setting.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Setting.UseVisualStyleBackColor = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.BtnWallNameClear)
        Me.GroupBox5.Controls.Add(Me.BtnWallNameGet)
        Me.GroupBox5.Controls.Add(Me.cbShow)
        Me.GroupBox5.Controls.Add(Me.ListRoomName)
        Me.GroupBox5.Controls.Add(Me.BtnWallNameDel)
        Me.GroupBox5.Location = New System.Drawing.Point(7, 12)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(323, 116)
        Me.GroupBox5.TabIndex = 41
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "提取房间名称图层"
        '
        'BtnWallNameClear
        '
        Me.BtnWallNameClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnWallNameClear.Location = New System.Drawing.Point(245, 80)
        Me.BtnWallNameClear.Name = "BtnWallNameClear"
        Me.BtnWallNameClear.Size = New System.Drawing.Size(69, 25)
        Me.BtnWallNameClear.TabIndex = 8
        Me.BtnWallNameClear.Text = "清空"
        Me.BtnWallNameClear.UseVisualStyleBackColor = True
        '
        'BtnWallNameGet
        '
        Me.BtnWallNameGet.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnWallNameGet.Location = New System.Drawing.Point(245, 18)
        Me.BtnWallNameGet.Name = "BtnWallNameGet"
        Me.BtnWallNameGet.Size = New System.Drawing.Size(69, 25)
        Me.BtnWallNameGet.TabIndex = 7
        Me.BtnWallNameGet.Text = "提取"
        Me.BtnWallNameGet.UseVisualStyleBackColor = True
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Checked = True
        Me.cbShow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShow.Location = New System.Drawing.Point(116, 0)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 45
        Me.cbShow.Text = "只显示已提取图层"
        Me.cbShow.UseVisualStyleBackColor = True
        Me.cbShow.Visible = False
        '
        'ListRoomName
        '
        Me.ListRoomName.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ListRoomName.FormattingEnabled = True
        Me.ListRoomName.HorizontalScrollbar = True
        Me.ListRoomName.ItemHeight = 12
        Me.ListRoomName.Location = New System.Drawing.Point(8, 18)
        Me.ListRoomName.Name = "ListRoomName"
        Me.ListRoomName.Size = New System.Drawing.Size(231, 88)
        Me.ListRoomName.TabIndex = 6
        '
        'BtnWallNameDel
        '
        Me.BtnWallNameDel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnWallNameDel.Location = New System.Drawing.Point(245, 49)
        Me.BtnWallNameDel.Name = "BtnWallNameDel"
        Me.BtnWallNameDel.Size = New System.Drawing.Size(69, 25)
        Me.BtnWallNameDel.TabIndex = 3
        Me.BtnWallNameDel.Text = "删除"
        Me.BtnWallNameDel.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(334, 153)
        Me.TabControl1.TabIndex = 29
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(326, 127)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "规则"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cb_ChangeNoNameRoom)
        Me.GroupBox1.Controls.Add(Me.btn_GetText)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtRoomName)
        Me.GroupBox1.Controls.Add(Me.TextNameBefore)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(320, 121)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        '
        'cb_ChangeNoNameRoom
        '
        Me.cb_ChangeNoNameRoom.AutoSize = True
        Me.cb_ChangeNoNameRoom.Location = New System.Drawing.Point(9, 88)
        Me.cb_ChangeNoNameRoom.Name = "cb_ChangeNoNameRoom"
        Me.cb_ChangeNoNameRoom.Size = New System.Drawing.Size(108, 16)
        Me.cb_ChangeNoNameRoom.TabIndex = 46
        Me.cb_ChangeNoNameRoom.Text = "转化无名称房间"
        Me.cb_ChangeNoNameRoom.UseVisualStyleBackColor = True
        '
        'btn_GetText
        '
        Me.btn_GetText.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btn_GetText.Location = New System.Drawing.Point(245, 87)
        Me.btn_GetText.Name = "btn_GetText"
        Me.btn_GetText.Size = New System.Drawing.Size(70, 25)
        Me.btn_GetText.TabIndex = 6
        Me.btn_GetText.Text = "拾取"
        Me.btn_GetText.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(101, 12)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "房间标注关键字："
        '
        'txtRoomName
        '
        Me.txtRoomName.Location = New System.Drawing.Point(9, 37)
        Me.txtRoomName.Multiline = True
        Me.txtRoomName.Name = "txtRoomName"
        Me.txtRoomName.Size = New System.Drawing.Size(305, 42)
        Me.txtRoomName.TabIndex = 22
        Me.txtRoomName.Text = "室,厅,房,间,库,卧,心电,井,卫,阳台,站,区,办,更衣,CT,DR"
        '
        'TextNameBefore
        '
        Me.TextNameBefore.Location = New System.Drawing.Point(326, 67)
        Me.TextNameBefore.Name = "TextNameBefore"
        Me.TextNameBefore.Size = New System.Drawing.Size(89, 21)
        Me.TextNameBefore.TabIndex = 14
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(326, 127)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "说明"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(320, 121)
        Me.GroupBox2.TabIndex = 27
        Me.GroupBox2.TabStop = False
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Location = New System.Drawing.Point(3, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(314, 101)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "1.在转化房间前请先确认墙体生成是否正确，否则可能会影响转化结果。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2.若要进行部分房间区域的点选/窗选操作，请使用【补充转化】功能。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3.可在设置中调整识别房间名称的关键字，点击【拾取】可提取图纸中的房间名称。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'RoomChange
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(338, 336)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "RoomChange"
        Me.ShowIcon = False
        Me.Text = "房间转化"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnWallNameClear As System.Windows.Forms.Button
    Friend WithEvents BtnWallNameGet As System.Windows.Forms.Button
    Friend WithEvents ListRoomName As System.Windows.Forms.ListBox
    Friend WithEvents BtnWallNameDel As System.Windows.Forms.Button
    Friend WithEvents BtnChange As System.Windows.Forms.Button
    Friend WithEvents BtnSupTransformation As System.Windows.Forms.Button
    Friend WithEvents btn_GetText As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtRoomName As System.Windows.Forms.TextBox
    Friend WithEvents TextNameBefore As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btn_Setting As System.Windows.Forms.Button
    Friend WithEvents cbShow As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ChangeNoNameRoom As System.Windows.Forms.CheckBox
End Class
