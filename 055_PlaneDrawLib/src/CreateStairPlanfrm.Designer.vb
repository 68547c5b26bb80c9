Partial Class CreateStairPlanfrm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer
        Me.RoomTagCom = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.ScaleV = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.RoomName = New System.Windows.Forms.CheckBox
        Me.PicStyle = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl
        Me.QXBtn = New System.Windows.Forms.Button
        Me.DrawingS = New DevExpress.XtraTreeList.TreeList
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.QbxBtn = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Btn_ok = New System.Windows.Forms.Button
        Me.iSCoverB = New System.Windows.Forms.CheckBox
        Me.PreviewBtn = New System.Windows.Forms.Button
        Me.iSCreateB = New System.Windows.Forms.CheckBox
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.DrawingS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        'SplitContainer1
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        'SplitContainer1.Panel1
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel2Collapsed = True
        Me.SplitContainer1.Size = New System.Drawing.Size(1145, 657)
        Me.SplitContainer1.SplitterDistance = 632
        Me.SplitContainer1.TabIndex = 3
        'SplitContainer2
        Me.SplitContainer2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        'SplitContainer2.Panel1
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer2.Panel1MinSize = 0
        'SplitContainer2.Panel2
        Me.SplitContainer2.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Size = New System.Drawing.Size(1145, 657)
        Me.SplitContainer2.SplitterDistance = 874
        Me.SplitContainer2.TabIndex = 1
        'SplitContainer4
        Me.SplitContainer4.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.IsSplitterFixed = True
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        'SplitContainer4.Panel1
        Me.SplitContainer4.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SplitContainer4.Panel1.Controls.Add(Me.RoomTagCom)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer4.Panel1.Controls.Add(Me.ScaleV)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer4.Panel1.Controls.Add(Me.RoomName)
        Me.SplitContainer4.Panel1.Controls.Add(Me.PicStyle)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label1)
        'SplitContainer4.Panel2
        Me.SplitContainer4.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer4.Size = New System.Drawing.Size(874, 657)
        Me.SplitContainer4.SplitterDistance = 36
        Me.SplitContainer4.TabIndex = 1
        'RoomTagCom
        Me.RoomTagCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RoomTagCom.FormattingEnabled = True
        Me.RoomTagCom.Items.AddRange(New Object() {"不显示房间名称", "显示房间名称-带面积", "显示房间名称-不带面积"})
        Me.RoomTagCom.Location = New System.Drawing.Point(588, 11)
        Me.RoomTagCom.Name = "RoomTagCom"
        Me.RoomTagCom.Size = New System.Drawing.Size(141, 20)
        Me.RoomTagCom.TabIndex = 20
        'Label4
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(531, 14)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "房间名称："
        'ScaleV
        Me.ScaleV.FormattingEnabled = True
        Me.ScaleV.Items.AddRange(New Object() {"1", "2", "5", "10", "20", "25", "50", "100", "200", "500", "1000"})
        Me.ScaleV.Location = New System.Drawing.Point(417, 12)
        Me.ScaleV.Name = "ScaleV"
        Me.ScaleV.Size = New System.Drawing.Size(80, 20)
        Me.ScaleV.TabIndex = 17
        Me.ScaleV.Text = "50"
        'Label3
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(351, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 12)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "视图比例1："
        'RoomName
        Me.RoomName.AutoSize = True
        Me.RoomName.Checked = True
        Me.RoomName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RoomName.Location = New System.Drawing.Point(231, 14)
        Me.RoomName.Name = "RoomName"
        Me.RoomName.Size = New System.Drawing.Size(96, 16)
        Me.RoomName.TabIndex = 14
        Me.RoomName.Text = "显示楼梯名称"
        Me.RoomName.UseVisualStyleBackColor = True
        'PicStyle
        Me.PicStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PicStyle.FormattingEnabled = True
        Me.PicStyle.Items.AddRange(New Object() {"线框", "隐藏线", "着色", "一致的颜色", "真实"})
        Me.PicStyle.Location = New System.Drawing.Point(86, 11)
        Me.PicStyle.Name = "PicStyle"
        Me.PicStyle.Size = New System.Drawing.Size(121, 20)
        Me.PicStyle.TabIndex = 11
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "图形显示样式："
        'Panel2
        Me.Panel2.Controls.Add(Me.GroupBox2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(874, 617)
        Me.Panel2.TabIndex = 0
        'GroupBox2
        Me.GroupBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.GroupBox2.Controls.Add(Me.ElementHost1)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(874, 617)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "生成视图预览"
        'ElementHost1
        Me.ElementHost1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ElementHost1.Location = New System.Drawing.Point(3, 17)
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Size = New System.Drawing.Size(868, 597)
        Me.ElementHost1.TabIndex = 0
        Me.ElementHost1.Text = "ElementHost1"
        Me.ElementHost1.Child = Nothing
        'SplitContainer3
        Me.SplitContainer3.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.IsSplitterFixed = True
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        'SplitContainer3.Panel1
        Me.SplitContainer3.Panel1.Controls.Add(Me.GroupControl2)
        'SplitContainer3.Panel2
        Me.SplitContainer3.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer3.Size = New System.Drawing.Size(267, 657)
        Me.SplitContainer3.SplitterDistance = 533
        Me.SplitContainer3.TabIndex = 0
        'GroupControl2
        Me.GroupControl2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupControl2.Appearance.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupControl2.Appearance.Options.UseFont = True
        Me.GroupControl2.AppearanceCaption.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupControl2.AppearanceCaption.Options.UseFont = True
        Me.GroupControl2.Controls.Add(Me.QXBtn)
        Me.GroupControl2.Controls.Add(Me.DrawingS)
        Me.GroupControl2.Controls.Add(Me.QbxBtn)
        Me.GroupControl2.GroupStyle = DevExpress.Utils.GroupStyle.Light
        Me.GroupControl2.Location = New System.Drawing.Point(3, 2)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(260, 529)
        Me.GroupControl2.TabIndex = 2
        Me.GroupControl2.Text = "生成视图选择"
        'QXBtn
        Me.QXBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.QXBtn.Location = New System.Drawing.Point(32, 502)
        Me.QXBtn.Name = "QXBtn"
        Me.QXBtn.Size = New System.Drawing.Size(75, 23)
        Me.QXBtn.TabIndex = 6
        Me.QXBtn.Text = "全选"
        Me.QXBtn.UseVisualStyleBackColor = True
        'DrawingS
        Me.DrawingS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DrawingS.Appearance.FocusedCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.DrawingS.Appearance.FocusedCell.Options.UseBackColor = True
        Me.DrawingS.Appearance.FocusedRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.DrawingS.Appearance.FocusedRow.Options.UseBackColor = True
        Me.DrawingS.Appearance.SelectedRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.DrawingS.Appearance.SelectedRow.Options.UseBackColor = True
        Me.DrawingS.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.DrawingS.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.DrawingS.Location = New System.Drawing.Point(6, 20)
        Me.DrawingS.MinWidth = 24
        Me.DrawingS.Name = "DrawingS"
        Me.DrawingS.OptionsBehavior.Editable = False
        Me.DrawingS.OptionsView.ShowCheckBoxes = True
        Me.DrawingS.OptionsView.ShowColumns = False
        Me.DrawingS.OptionsView.ShowHorzLines = False
        Me.DrawingS.OptionsView.ShowIndicator = False
        Me.DrawingS.OptionsView.ShowTreeLines = DevExpress.Utils.DefaultBoolean.[True]
        Me.DrawingS.RowHeight = 22
        Me.DrawingS.Size = New System.Drawing.Size(249, 473)
        Me.DrawingS.TabIndex = 2
        'TreeListColumn1
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        'QbxBtn
        Me.QbxBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.QbxBtn.Location = New System.Drawing.Point(144, 502)
        Me.QbxBtn.Name = "QbxBtn"
        Me.QbxBtn.Size = New System.Drawing.Size(75, 23)
        Me.QbxBtn.TabIndex = 5
        Me.QbxBtn.Text = "全不选"
        Me.QbxBtn.UseVisualStyleBackColor = True
        'Panel1
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Panel1.Controls.Add(Me.Btn_ok)
        Me.Panel1.Controls.Add(Me.iSCoverB)
        Me.Panel1.Controls.Add(Me.PreviewBtn)
        Me.Panel1.Controls.Add(Me.iSCreateB)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(267, 120)
        Me.Panel1.TabIndex = 1
        'Btn_ok
        Me.Btn_ok.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_ok.Location = New System.Drawing.Point(151, 78)
        Me.Btn_ok.Name = "Btn_ok"
        Me.Btn_ok.Size = New System.Drawing.Size(75, 23)
        Me.Btn_ok.TabIndex = 0
        Me.Btn_ok.Text = "确定"
        Me.Btn_ok.UseVisualStyleBackColor = True
        'iSCoverB
        Me.iSCoverB.AutoSize = True
        Me.iSCoverB.Checked = True
        Me.iSCoverB.CheckState = System.Windows.Forms.CheckState.Checked
        Me.iSCoverB.Location = New System.Drawing.Point(12, 47)
        Me.iSCoverB.Name = "iSCoverB"
        Me.iSCoverB.Size = New System.Drawing.Size(132, 16)
        Me.iSCoverB.TabIndex = 4
        Me.iSCoverB.Text = "是否覆盖已生成视图"
        Me.iSCoverB.UseVisualStyleBackColor = True
        'PreviewBtn
        Me.PreviewBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PreviewBtn.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.PreviewBtn.ForeColor = System.Drawing.Color.White
        Me.PreviewBtn.Location = New System.Drawing.Point(32, 78)
        Me.PreviewBtn.Name = "PreviewBtn"
        Me.PreviewBtn.Size = New System.Drawing.Size(75, 23)
        Me.PreviewBtn.TabIndex = 0
        Me.PreviewBtn.Tag = "in"
        Me.PreviewBtn.Text = "<<预览"
        Me.PreviewBtn.UseVisualStyleBackColor = False
        'iSCreateB
        Me.iSCreateB.AutoSize = True
        Me.iSCreateB.Checked = True
        Me.iSCreateB.CheckState = System.Windows.Forms.CheckState.Checked
        Me.iSCreateB.Location = New System.Drawing.Point(12, 15)
        Me.iSCreateB.Name = "iSCreateB"
        Me.iSCreateB.Size = New System.Drawing.Size(120, 16)
        Me.iSCreateB.TabIndex = 3
        Me.iSCreateB.Text = "是否同时生成图纸"
        Me.iSCreateB.UseVisualStyleBackColor = True
        'CreateStairPlanfrm
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1145, 657)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "CreateStairPlanfrm"
        Me.ShowIcon = False
        Me.Text = "楼梯平面"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel1.PerformLayout()
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        CType(Me.DrawingS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents ScaleV As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents RoomName As System.Windows.Forms.CheckBox
    Friend WithEvents PicStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ElementHost1 As System.Windows.Forms.Integration.ElementHost
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents RoomTagCom As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Btn_ok As System.Windows.Forms.Button
    Friend WithEvents iSCoverB As System.Windows.Forms.CheckBox
    Friend WithEvents PreviewBtn As System.Windows.Forms.Button
    Friend WithEvents iSCreateB As System.Windows.Forms.CheckBox
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents QXBtn As System.Windows.Forms.Button
End Class
