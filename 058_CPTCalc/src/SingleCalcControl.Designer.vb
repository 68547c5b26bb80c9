<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SingleCalcControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.pnlCalcResult = New System.Windows.Forms.Panel()
        Me.pnlCalcRule = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btn_Panel2Collapsed = New System.Windows.Forms.Button()
        Me.gBoxShouSuan = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RichTxtbds = New System.Windows.Forms.RichTextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Btnupdate = New System.Windows.Forms.Button()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RichTxtjg = New System.Windows.Forms.RichTextBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.BtnReduction = New System.Windows.Forms.Button()
        Me.BtnMultiply = New System.Windows.Forms.Button()
        Me.BtnDivide = New System.Windows.Forms.Button()
        Me.BtnBracketsLeft = New System.Windows.Forms.Button()
        Me.BtnBracketsRight = New System.Windows.Forms.Button()
        Me.BtnRightZ = New System.Windows.Forms.Button()
        Me.BtnLeftZ = New System.Windows.Forms.Button()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnSin = New System.Windows.Forms.Button()
        Me.BtnCos = New System.Windows.Forms.Button()
        Me.BtnCot = New System.Windows.Forms.Button()
        Me.BtnTan = New System.Windows.Forms.Button()
        Me.BtnSqrt = New System.Windows.Forms.Button()
        Me.Btnhf = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.粘贴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.gBoxShouSuan.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel2Collapsed = True
        Me.SplitContainer1.Size = New System.Drawing.Size(1074, 327)
        Me.SplitContainer1.SplitterDistance = 239
        Me.SplitContainer1.TabIndex = 4
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.MinimumSize = New System.Drawing.Size(550, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.gBoxShouSuan)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Btnhf)
        Me.SplitContainer2.Panel2MinSize = 400
        Me.SplitContainer2.Size = New System.Drawing.Size(1074, 327)
        Me.SplitContainer2.SplitterDistance = 604
        Me.SplitContainer2.TabIndex = 1
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.pnlCalcResult)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.pnlCalcRule)
        Me.SplitContainer3.Panel2Collapsed = True
        Me.SplitContainer3.Size = New System.Drawing.Size(594, 327)
        Me.SplitContainer3.SplitterDistance = 148
        Me.SplitContainer3.TabIndex = 8
        '
        'pnlCalcResult
        '
        Me.pnlCalcResult.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCalcResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCalcResult.Location = New System.Drawing.Point(0, 0)
        Me.pnlCalcResult.Name = "pnlCalcResult"
        Me.pnlCalcResult.Size = New System.Drawing.Size(594, 327)
        Me.pnlCalcResult.TabIndex = 0
        '
        'pnlCalcRule
        '
        Me.pnlCalcRule.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCalcRule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCalcRule.Location = New System.Drawing.Point(0, 0)
        Me.pnlCalcRule.Name = "pnlCalcRule"
        Me.pnlCalcRule.Size = New System.Drawing.Size(150, 46)
        Me.pnlCalcRule.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btn_Panel2Collapsed)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Panel1.Location = New System.Drawing.Point(594, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(10, 327)
        Me.Panel1.TabIndex = 7
        '
        'btn_Panel2Collapsed
        '
        Me.btn_Panel2Collapsed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Panel2Collapsed.BackColor = System.Drawing.Color.DimGray
        Me.btn_Panel2Collapsed.Location = New System.Drawing.Point(0, 0)
        Me.btn_Panel2Collapsed.Name = "btn_Panel2Collapsed"
        Me.btn_Panel2Collapsed.Size = New System.Drawing.Size(10, 325)
        Me.btn_Panel2Collapsed.TabIndex = 0
        Me.btn_Panel2Collapsed.UseVisualStyleBackColor = False
        '
        'gBoxShouSuan
        '
        Me.gBoxShouSuan.AutoSize = True
        Me.gBoxShouSuan.Controls.Add(Me.TableLayoutPanel1)
        Me.gBoxShouSuan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gBoxShouSuan.Location = New System.Drawing.Point(0, 0)
        Me.gBoxShouSuan.MinimumSize = New System.Drawing.Size(214, 320)
        Me.gBoxShouSuan.Name = "gBoxShouSuan"
        Me.gBoxShouSuan.Size = New System.Drawing.Size(466, 327)
        Me.gBoxShouSuan.TabIndex = 14
        Me.gBoxShouSuan.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox4, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox3, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 17)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(460, 307)
        Me.TableLayoutPanel1.TabIndex = 32
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.RichTxtbds)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(454, 74)
        Me.GroupBox4.TabIndex = 31
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "表达式"
        '
        'RichTxtbds
        '
        Me.RichTxtbds.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTxtbds.Location = New System.Drawing.Point(3, 17)
        Me.RichTxtbds.Name = "RichTxtbds"
        Me.RichTxtbds.Size = New System.Drawing.Size(448, 54)
        Me.RichTxtbds.TabIndex = 1
        Me.RichTxtbds.Text = ""
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Btnupdate)
        Me.Panel2.Controls.Add(Me.btnReset)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 233)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(454, 71)
        Me.Panel2.TabIndex = 32
        '
        'Btnupdate
        '
        Me.Btnupdate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Btnupdate.Location = New System.Drawing.Point(3, 3)
        Me.Btnupdate.Name = "Btnupdate"
        Me.Btnupdate.Size = New System.Drawing.Size(37, 23)
        Me.Btnupdate.TabIndex = 16
        Me.Btnupdate.Text = "更新"
        Me.Btnupdate.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnReset.Location = New System.Drawing.Point(46, 3)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(37, 23)
        Me.btnReset.TabIndex = 17
        Me.btnReset.Text = "重置"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RichTxtjg)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(3, 153)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(454, 74)
        Me.GroupBox3.TabIndex = 30
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "结果"
        '
        'RichTxtjg
        '
        Me.RichTxtjg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTxtjg.Location = New System.Drawing.Point(3, 17)
        Me.RichTxtjg.Name = "RichTxtjg"
        Me.RichTxtjg.Size = New System.Drawing.Size(448, 54)
        Me.RichTxtjg.TabIndex = 15
        Me.RichTxtjg.Text = ""
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 8
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TableLayoutPanel2.Controls.Add(Me.BtnAdd, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.BtnReduction, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.BtnMultiply, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.BtnDivide, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.BtnBracketsLeft, 4, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.BtnBracketsRight, 5, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.BtnRightZ, 7, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.BtnLeftZ, 6, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 83)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(454, 29)
        Me.TableLayoutPanel2.TabIndex = 33
        '
        'BtnAdd
        '
        Me.BtnAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnAdd.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnAdd.Location = New System.Drawing.Point(3, 3)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(50, 23)
        Me.BtnAdd.TabIndex = 2
        Me.BtnAdd.Text = "+"
        Me.BtnAdd.UseVisualStyleBackColor = True
        '
        'BtnReduction
        '
        Me.BtnReduction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnReduction.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnReduction.Location = New System.Drawing.Point(59, 3)
        Me.BtnReduction.Name = "BtnReduction"
        Me.BtnReduction.Size = New System.Drawing.Size(50, 23)
        Me.BtnReduction.TabIndex = 3
        Me.BtnReduction.Text = "-"
        Me.BtnReduction.UseVisualStyleBackColor = True
        '
        'BtnMultiply
        '
        Me.BtnMultiply.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnMultiply.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnMultiply.Location = New System.Drawing.Point(115, 3)
        Me.BtnMultiply.Name = "BtnMultiply"
        Me.BtnMultiply.Size = New System.Drawing.Size(50, 23)
        Me.BtnMultiply.TabIndex = 4
        Me.BtnMultiply.Text = "*"
        Me.BtnMultiply.UseVisualStyleBackColor = True
        '
        'BtnDivide
        '
        Me.BtnDivide.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnDivide.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnDivide.Location = New System.Drawing.Point(171, 3)
        Me.BtnDivide.Name = "BtnDivide"
        Me.BtnDivide.Size = New System.Drawing.Size(50, 23)
        Me.BtnDivide.TabIndex = 5
        Me.BtnDivide.Text = "/"
        Me.BtnDivide.UseVisualStyleBackColor = True
        '
        'BtnBracketsLeft
        '
        Me.BtnBracketsLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnBracketsLeft.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnBracketsLeft.Location = New System.Drawing.Point(227, 3)
        Me.BtnBracketsLeft.Name = "BtnBracketsLeft"
        Me.BtnBracketsLeft.Size = New System.Drawing.Size(50, 23)
        Me.BtnBracketsLeft.TabIndex = 6
        Me.BtnBracketsLeft.Text = "("
        Me.BtnBracketsLeft.UseVisualStyleBackColor = True
        '
        'BtnBracketsRight
        '
        Me.BtnBracketsRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnBracketsRight.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnBracketsRight.Location = New System.Drawing.Point(283, 3)
        Me.BtnBracketsRight.Name = "BtnBracketsRight"
        Me.BtnBracketsRight.Size = New System.Drawing.Size(50, 23)
        Me.BtnBracketsRight.TabIndex = 7
        Me.BtnBracketsRight.Text = ")"
        Me.BtnBracketsRight.UseVisualStyleBackColor = True
        '
        'BtnRightZ
        '
        Me.BtnRightZ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnRightZ.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnRightZ.Location = New System.Drawing.Point(395, 3)
        Me.BtnRightZ.Name = "BtnRightZ"
        Me.BtnRightZ.Size = New System.Drawing.Size(56, 23)
        Me.BtnRightZ.TabIndex = 9
        Me.BtnRightZ.Text = "right"
        Me.BtnRightZ.UseVisualStyleBackColor = True
        '
        'BtnLeftZ
        '
        Me.BtnLeftZ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnLeftZ.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnLeftZ.Location = New System.Drawing.Point(339, 3)
        Me.BtnLeftZ.Name = "BtnLeftZ"
        Me.BtnLeftZ.Size = New System.Drawing.Size(50, 23)
        Me.BtnLeftZ.TabIndex = 8
        Me.BtnLeftZ.Text = "left"
        Me.BtnLeftZ.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 5
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.BtnSin, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.BtnCos, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.BtnCot, 3, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.BtnTan, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.BtnSqrt, 4, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 118)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(454, 29)
        Me.TableLayoutPanel3.TabIndex = 34
        '
        'BtnSin
        '
        Me.BtnSin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnSin.FlatAppearance.BorderSize = 0
        Me.BtnSin.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnSin.Location = New System.Drawing.Point(3, 3)
        Me.BtnSin.Name = "BtnSin"
        Me.BtnSin.Size = New System.Drawing.Size(84, 23)
        Me.BtnSin.TabIndex = 10
        Me.BtnSin.Text = "sin"
        Me.BtnSin.UseVisualStyleBackColor = True
        '
        'BtnCos
        '
        Me.BtnCos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnCos.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnCos.Location = New System.Drawing.Point(93, 3)
        Me.BtnCos.Name = "BtnCos"
        Me.BtnCos.Size = New System.Drawing.Size(84, 23)
        Me.BtnCos.TabIndex = 11
        Me.BtnCos.Text = "cos"
        Me.BtnCos.UseVisualStyleBackColor = True
        '
        'BtnCot
        '
        Me.BtnCot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnCot.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnCot.Location = New System.Drawing.Point(273, 3)
        Me.BtnCot.Name = "BtnCot"
        Me.BtnCot.Size = New System.Drawing.Size(84, 23)
        Me.BtnCot.TabIndex = 13
        Me.BtnCot.Text = "cot"
        Me.BtnCot.UseVisualStyleBackColor = True
        '
        'BtnTan
        '
        Me.BtnTan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnTan.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnTan.Location = New System.Drawing.Point(183, 3)
        Me.BtnTan.Name = "BtnTan"
        Me.BtnTan.Size = New System.Drawing.Size(84, 23)
        Me.BtnTan.TabIndex = 12
        Me.BtnTan.Text = "tan"
        Me.BtnTan.UseVisualStyleBackColor = True
        '
        'BtnSqrt
        '
        Me.BtnSqrt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnSqrt.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnSqrt.Location = New System.Drawing.Point(363, 3)
        Me.BtnSqrt.Name = "BtnSqrt"
        Me.BtnSqrt.Size = New System.Drawing.Size(88, 23)
        Me.BtnSqrt.TabIndex = 14
        Me.BtnSqrt.Text = "sqrt"
        Me.BtnSqrt.UseVisualStyleBackColor = True
        '
        'Btnhf
        '
        Me.Btnhf.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btnhf.Location = New System.Drawing.Point(919, 1732)
        Me.Btnhf.Name = "Btnhf"
        Me.Btnhf.Size = New System.Drawing.Size(361, 23)
        Me.Btnhf.TabIndex = 2
        Me.Btnhf.Text = "由结果反求"
        Me.Btnhf.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.复制ToolStripMenuItem, Me.粘贴ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(101, 48)
        '
        '复制ToolStripMenuItem
        '
        Me.复制ToolStripMenuItem.Name = "复制ToolStripMenuItem"
        Me.复制ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.复制ToolStripMenuItem.Text = "复制"
        '
        '粘贴ToolStripMenuItem
        '
        Me.粘贴ToolStripMenuItem.Name = "粘贴ToolStripMenuItem"
        Me.粘贴ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.粘贴ToolStripMenuItem.Text = "粘贴"
        '
        'SingleCalcControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "SingleCalcControl"
        Me.Size = New System.Drawing.Size(1074, 327)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.gBoxShouSuan.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents BtnRightZ As System.Windows.Forms.Button
    Friend WithEvents BtnLeftZ As System.Windows.Forms.Button
    Friend WithEvents BtnReduction As System.Windows.Forms.Button
    Friend WithEvents Btnupdate As System.Windows.Forms.Button
    Friend WithEvents BtnAdd As System.Windows.Forms.Button
    Friend WithEvents BtnBracketsRight As System.Windows.Forms.Button
    Friend WithEvents BtnBracketsLeft As System.Windows.Forms.Button
    Friend WithEvents BtnDivide As System.Windows.Forms.Button
    Friend WithEvents BtnMultiply As System.Windows.Forms.Button
    Friend WithEvents BtnSqrt As System.Windows.Forms.Button
    Friend WithEvents BtnCot As System.Windows.Forms.Button
    Friend WithEvents BtnTan As System.Windows.Forms.Button
    Friend WithEvents BtnCos As System.Windows.Forms.Button
    Friend WithEvents BtnSin As System.Windows.Forms.Button
    Friend WithEvents btn_Panel2Collapsed As System.Windows.Forms.Button
    Friend WithEvents Btnhf As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RichTxtjg As System.Windows.Forms.RichTextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents RichTxtbds As System.Windows.Forms.RichTextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents gBoxShouSuan As System.Windows.Forms.GroupBox
    Public WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 复制ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 粘贴ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlCalcResult As System.Windows.Forms.Panel
    Friend WithEvents pnlCalcRule As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel

End Class
