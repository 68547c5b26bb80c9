<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SameCPTZH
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TreeCPTName = New System.Windows.Forms.TreeView()
        Me.BtnSelectAll = New System.Windows.Forms.Button()
        Me.BtnSelectNot = New System.Windows.Forms.Button()
        Me.CheckZHLayer = New System.Windows.Forms.CheckBox()
        Me.cmbZHType = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboCptSmalltype = New System.Windows.Forms.ComboBox()
        Me.ComboCptBigType = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(177, 361)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 27)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Location = New System.Drawing.Point(9, 69)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.CheckZHLayer)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmbZHType)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Size = New System.Drawing.Size(315, 282)
        Me.SplitContainer1.SplitterDistance = 177
        Me.SplitContainer1.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TreeCPTName)
        Me.GroupBox1.Controls.Add(Me.BtnSelectAll)
        Me.GroupBox1.Controls.Add(Me.BtnSelectNot)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(173, 278)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "构件名称"
        '
        'TreeCPTName
        '
        Me.TreeCPTName.CheckBoxes = True
        Me.TreeCPTName.Dock = System.Windows.Forms.DockStyle.Top
        Me.TreeCPTName.Location = New System.Drawing.Point(3, 17)
        Me.TreeCPTName.Name = "TreeCPTName"
        Me.TreeCPTName.ShowLines = False
        Me.TreeCPTName.Size = New System.Drawing.Size(167, 225)
        Me.TreeCPTName.TabIndex = 3
        '
        'BtnSelectAll
        '
        Me.BtnSelectAll.Location = New System.Drawing.Point(12, 248)
        Me.BtnSelectAll.Name = "BtnSelectAll"
        Me.BtnSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.BtnSelectAll.TabIndex = 1
        Me.BtnSelectAll.Text = "全选"
        Me.BtnSelectAll.UseVisualStyleBackColor = True
        '
        'BtnSelectNot
        '
        Me.BtnSelectNot.Location = New System.Drawing.Point(93, 249)
        Me.BtnSelectNot.Name = "BtnSelectNot"
        Me.BtnSelectNot.Size = New System.Drawing.Size(75, 23)
        Me.BtnSelectNot.TabIndex = 1
        Me.BtnSelectNot.Text = "全不选"
        Me.BtnSelectNot.UseVisualStyleBackColor = True
        '
        'CheckZHLayer
        '
        Me.CheckZHLayer.AutoSize = True
        Me.CheckZHLayer.Checked = True
        Me.CheckZHLayer.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckZHLayer.Location = New System.Drawing.Point(9, 93)
        Me.CheckZHLayer.Name = "CheckZHLayer"
        Me.CheckZHLayer.Size = New System.Drawing.Size(120, 16)
        Me.CheckZHLayer.TabIndex = 10
        Me.CheckZHLayer.Text = "已绘制构件也转化"
        Me.CheckZHLayer.UseVisualStyleBackColor = True
        '
        'cmbZHType
        '
        Me.cmbZHType.FormattingEnabled = True
        Me.cmbZHType.Location = New System.Drawing.Point(9, 37)
        Me.cmbZHType.Name = "cmbZHType"
        Me.cmbZHType.Size = New System.Drawing.Size(105, 20)
        Me.cmbZHType.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "可以转化类型："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "构件小类型："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 12)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "构件大类型："
        '
        'ComboCptSmalltype
        '
        Me.ComboCptSmalltype.FormattingEnabled = True
        Me.ComboCptSmalltype.Location = New System.Drawing.Point(84, 43)
        Me.ComboCptSmalltype.Name = "ComboCptSmalltype"
        Me.ComboCptSmalltype.Size = New System.Drawing.Size(99, 20)
        Me.ComboCptSmalltype.TabIndex = 5
        '
        'ComboCptBigType
        '
        Me.ComboCptBigType.FormattingEnabled = True
        Me.ComboCptBigType.Location = New System.Drawing.Point(84, 12)
        Me.ComboCptBigType.Name = "ComboCptBigType"
        Me.ComboCptBigType.Size = New System.Drawing.Size(99, 20)
        Me.ComboCptBigType.TabIndex = 6
        '
        'SameCPTZH
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(335, 392)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboCptBigType)
        Me.Controls.Add(Me.ComboCptSmalltype)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SameCPTZH"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "同类构件转化"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeCPTName As System.Windows.Forms.TreeView
    Friend WithEvents BtnSelectAll As System.Windows.Forms.Button
    Friend WithEvents BtnSelectNot As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboCptSmalltype As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCptBigType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbZHType As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckZHLayer As System.Windows.Forms.CheckBox

End Class
