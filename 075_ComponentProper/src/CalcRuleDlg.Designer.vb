<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalcRuleDlg
    Inherits System.Windows.Forms.Form
#Region "Windows 窗体设计器生成的代码 "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub
    '窗体重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.cmbCalcCount = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtremark = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtcondition = New System.Windows.Forms.TextBox
        Me.txtcalRule = New System.Windows.Forms.TextBox
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer
        Me.TreeViewCountItem = New System.Windows.Forms.TreeView
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Btnpfg = New System.Windows.Forms.Button
        Me.Btnxydy = New System.Windows.Forms.Button
        Me.BtnPf = New System.Windows.Forms.Button
        Me.Btndydy = New System.Windows.Forms.Button
        Me.BtnRightZ = New System.Windows.Forms.Button
        Me.BtnLeftZ = New System.Windows.Forms.Button
        Me.BtnReduction = New System.Windows.Forms.Button
        Me.BtnAdd = New System.Windows.Forms.Button
        Me.BtnBracketsRight = New System.Windows.Forms.Button
        Me.BtnBracketsLeft = New System.Windows.Forms.Button
        Me.BtnDivide = New System.Windows.Forms.Button
        Me.BtnMultiply = New System.Windows.Forms.Button
        Me.Btnxyh = New System.Windows.Forms.Button
        Me.Btndyh = New System.Windows.Forms.Button
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer3
        '
        Me.SplitContainer3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.cmbCalcCount)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer3.Panel1.Controls.Add(Me.txtremark)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label5)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer3.Panel1.Controls.Add(Me.txtcondition)
        Me.SplitContainer3.Panel1.Controls.Add(Me.txtcalRule)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer3.Size = New System.Drawing.Size(368, 507)
        Me.SplitContainer3.SplitterDistance = 246
        Me.SplitContainer3.TabIndex = 51
        '
        'cmbCalcCount
        '
        Me.cmbCalcCount.BackColor = System.Drawing.SystemColors.HighlightText
        Me.cmbCalcCount.FormattingEnabled = True
        Me.cmbCalcCount.Location = New System.Drawing.Point(71, 11)
        Me.cmbCalcCount.Name = "cmbCalcCount"
        Me.cmbCalcCount.Size = New System.Drawing.Size(274, 20)
        Me.cmbCalcCount.TabIndex = 51
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(6, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 12)
        Me.Label2.TabIndex = 50
        Me.Label2.Text = "计算项目:"
        '
        'txtremark
        '
        Me.txtremark.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtremark.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtremark.Location = New System.Drawing.Point(71, 164)
        Me.txtremark.Multiline = True
        Me.txtremark.Name = "txtremark"
        Me.txtremark.Size = New System.Drawing.Size(274, 60)
        Me.txtremark.TabIndex = 2
        Me.txtremark.Text = "备注"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(19, 164)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 12)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "备注:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 107)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 12)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "计算条件:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "计算规则:"
        '
        'txtcondition
        '
        Me.txtcondition.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtcondition.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtcondition.HideSelection = False
        Me.txtcondition.Location = New System.Drawing.Point(71, 104)
        Me.txtcondition.Multiline = True
        Me.txtcondition.Name = "txtcondition"
        Me.txtcondition.Size = New System.Drawing.Size(274, 54)
        Me.txtcondition.TabIndex = 0
        '
        'txtcalRule
        '
        Me.txtcalRule.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtcalRule.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtcalRule.HideSelection = False
        Me.txtcalRule.Location = New System.Drawing.Point(71, 37)
        Me.txtcalRule.Multiline = True
        Me.txtcalRule.Name = "txtcalRule"
        Me.txtcalRule.Size = New System.Drawing.Size(274, 61)
        Me.txtcalRule.TabIndex = 0
        '
        'SplitContainer4
        '
        Me.SplitContainer4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.TreeViewCountItem)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.Panel4)
        Me.SplitContainer4.Size = New System.Drawing.Size(368, 257)
        Me.SplitContainer4.SplitterDistance = 206
        Me.SplitContainer4.TabIndex = 48
        '
        'TreeViewCountItem
        '
        Me.TreeViewCountItem.BackColor = System.Drawing.SystemColors.HighlightText
        Me.TreeViewCountItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewCountItem.ForeColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.TreeViewCountItem.HideSelection = False
        Me.TreeViewCountItem.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewCountItem.Name = "TreeViewCountItem"
        Me.TreeViewCountItem.Size = New System.Drawing.Size(202, 253)
        Me.TreeViewCountItem.TabIndex = 47
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Btnpfg)
        Me.Panel4.Controls.Add(Me.Btnxydy)
        Me.Panel4.Controls.Add(Me.BtnPf)
        Me.Panel4.Controls.Add(Me.Btndydy)
        Me.Panel4.Controls.Add(Me.BtnRightZ)
        Me.Panel4.Controls.Add(Me.BtnLeftZ)
        Me.Panel4.Controls.Add(Me.BtnReduction)
        Me.Panel4.Controls.Add(Me.BtnAdd)
        Me.Panel4.Controls.Add(Me.BtnBracketsRight)
        Me.Panel4.Controls.Add(Me.BtnBracketsLeft)
        Me.Panel4.Controls.Add(Me.BtnDivide)
        Me.Panel4.Controls.Add(Me.BtnMultiply)
        Me.Panel4.Controls.Add(Me.Btnxyh)
        Me.Panel4.Controls.Add(Me.Btndyh)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(154, 253)
        Me.Panel4.TabIndex = 28
        '
        'Btnpfg
        '
        Me.Btnpfg.Location = New System.Drawing.Point(59, 189)
        Me.Btnpfg.Name = "Btnpfg"
        Me.Btnpfg.Size = New System.Drawing.Size(50, 25)
        Me.Btnpfg.TabIndex = 14
        Me.Btnpfg.Text = "平方根"
        Me.Btnpfg.UseVisualStyleBackColor = True
        '
        'Btnxydy
        '
        Me.Btnxydy.Location = New System.Drawing.Point(59, 158)
        Me.Btnxydy.Name = "Btnxydy"
        Me.Btnxydy.Size = New System.Drawing.Size(50, 25)
        Me.Btnxydy.TabIndex = 14
        Me.Btnxydy.Text = "<="
        Me.Btnxydy.UseVisualStyleBackColor = True
        '
        'BtnPf
        '
        Me.BtnPf.Location = New System.Drawing.Point(3, 189)
        Me.BtnPf.Name = "BtnPf"
        Me.BtnPf.Size = New System.Drawing.Size(50, 25)
        Me.BtnPf.TabIndex = 13
        Me.BtnPf.Text = "平方"
        Me.BtnPf.UseVisualStyleBackColor = True
        '
        'Btndydy
        '
        Me.Btndydy.Location = New System.Drawing.Point(3, 158)
        Me.Btndydy.Name = "Btndydy"
        Me.Btndydy.Size = New System.Drawing.Size(50, 25)
        Me.Btndydy.TabIndex = 13
        Me.Btndydy.Text = ">="
        Me.Btndydy.UseVisualStyleBackColor = True
        '
        'BtnRightZ
        '
        Me.BtnRightZ.Location = New System.Drawing.Point(59, 96)
        Me.BtnRightZ.Name = "BtnRightZ"
        Me.BtnRightZ.Size = New System.Drawing.Size(50, 25)
        Me.BtnRightZ.TabIndex = 12
        Me.BtnRightZ.Text = "]"
        Me.BtnRightZ.UseVisualStyleBackColor = True
        '
        'BtnLeftZ
        '
        Me.BtnLeftZ.Location = New System.Drawing.Point(3, 96)
        Me.BtnLeftZ.Name = "BtnLeftZ"
        Me.BtnLeftZ.Size = New System.Drawing.Size(50, 25)
        Me.BtnLeftZ.TabIndex = 11
        Me.BtnLeftZ.Text = "["
        Me.BtnLeftZ.UseVisualStyleBackColor = True
        '
        'BtnReduction
        '
        Me.BtnReduction.Location = New System.Drawing.Point(56, 3)
        Me.BtnReduction.Name = "BtnReduction"
        Me.BtnReduction.Size = New System.Drawing.Size(50, 25)
        Me.BtnReduction.TabIndex = 10
        Me.BtnReduction.Text = "-"
        Me.BtnReduction.UseVisualStyleBackColor = True
        '
        'BtnAdd
        '
        Me.BtnAdd.Location = New System.Drawing.Point(3, 3)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(50, 25)
        Me.BtnAdd.TabIndex = 9
        Me.BtnAdd.Text = "+"
        Me.BtnAdd.UseVisualStyleBackColor = True
        '
        'BtnBracketsRight
        '
        Me.BtnBracketsRight.Location = New System.Drawing.Point(59, 65)
        Me.BtnBracketsRight.Name = "BtnBracketsRight"
        Me.BtnBracketsRight.Size = New System.Drawing.Size(50, 25)
        Me.BtnBracketsRight.TabIndex = 8
        Me.BtnBracketsRight.Text = ")"
        Me.BtnBracketsRight.UseVisualStyleBackColor = True
        '
        'BtnBracketsLeft
        '
        Me.BtnBracketsLeft.Location = New System.Drawing.Point(3, 65)
        Me.BtnBracketsLeft.Name = "BtnBracketsLeft"
        Me.BtnBracketsLeft.Size = New System.Drawing.Size(50, 25)
        Me.BtnBracketsLeft.TabIndex = 7
        Me.BtnBracketsLeft.Text = "("
        Me.BtnBracketsLeft.UseVisualStyleBackColor = True
        '
        'BtnDivide
        '
        Me.BtnDivide.Location = New System.Drawing.Point(59, 34)
        Me.BtnDivide.Name = "BtnDivide"
        Me.BtnDivide.Size = New System.Drawing.Size(50, 25)
        Me.BtnDivide.TabIndex = 6
        Me.BtnDivide.Text = "/"
        Me.BtnDivide.UseVisualStyleBackColor = True
        '
        'BtnMultiply
        '
        Me.BtnMultiply.Location = New System.Drawing.Point(3, 34)
        Me.BtnMultiply.Name = "BtnMultiply"
        Me.BtnMultiply.Size = New System.Drawing.Size(50, 25)
        Me.BtnMultiply.TabIndex = 5
        Me.BtnMultiply.Text = "×"
        Me.BtnMultiply.UseVisualStyleBackColor = True
        '
        'Btnxyh
        '
        Me.Btnxyh.Location = New System.Drawing.Point(59, 127)
        Me.Btnxyh.Name = "Btnxyh"
        Me.Btnxyh.Size = New System.Drawing.Size(50, 25)
        Me.Btnxyh.TabIndex = 4
        Me.Btnxyh.Text = "<"
        Me.Btnxyh.UseVisualStyleBackColor = True
        '
        'Btndyh
        '
        Me.Btndyh.Location = New System.Drawing.Point(3, 127)
        Me.Btndyh.Name = "Btndyh"
        Me.Btndyh.Size = New System.Drawing.Size(50, 25)
        Me.Btndyh.TabIndex = 4
        Me.Btndyh.Text = ">"
        Me.Btndyh.UseVisualStyleBackColor = True
        '
        'CalcRuleDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(368, 507)
        Me.Controls.Add(Me.SplitContainer3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CalcRuleDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "计算规则调整"
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.PerformLayout()
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents txtremark As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtcondition As System.Windows.Forms.TextBox
    Friend WithEvents txtcalRule As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents TreeViewCountItem As System.Windows.Forms.TreeView
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Btnpfg As System.Windows.Forms.Button
    Friend WithEvents Btnxydy As System.Windows.Forms.Button
    Friend WithEvents BtnPf As System.Windows.Forms.Button
    Friend WithEvents Btndydy As System.Windows.Forms.Button
    Friend WithEvents BtnRightZ As System.Windows.Forms.Button
    Friend WithEvents BtnLeftZ As System.Windows.Forms.Button
    Friend WithEvents BtnReduction As System.Windows.Forms.Button
    Friend WithEvents BtnAdd As System.Windows.Forms.Button
    Friend WithEvents BtnBracketsRight As System.Windows.Forms.Button
    Friend WithEvents BtnBracketsLeft As System.Windows.Forms.Button
    Friend WithEvents BtnDivide As System.Windows.Forms.Button
    Friend WithEvents BtnMultiply As System.Windows.Forms.Button
    Friend WithEvents Btnxyh As System.Windows.Forms.Button
    Friend WithEvents Btndyh As System.Windows.Forms.Button
    Friend WithEvents cmbCalcCount As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
#End Region

End Class
