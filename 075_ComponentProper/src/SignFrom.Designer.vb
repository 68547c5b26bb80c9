<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SignFrom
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SignFrom))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.PnlOften = New System.Windows.Forms.Panel()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.PnlZhou = New System.Windows.Forms.Panel()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.PnlNum = New System.Windows.Forms.Panel()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.PnlDw = New System.Windows.Forms.Panel()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.PnlTs = New System.Windows.Forms.Panel()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.PnlMath = New System.Windows.Forms.Panel()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.PnlBd = New System.Windows.Forms.Panel()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.PnlXL = New System.Windows.Forms.Panel()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox()
        Me.TBoxLook = New System.Windows.Forms.TextBox()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(511, 270)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.PnlOften)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(503, 245)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "常用"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'PnlOften
        '
        Me.PnlOften.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlOften.Location = New System.Drawing.Point(3, 3)
        Me.PnlOften.Name = "PnlOften"
        Me.PnlOften.Size = New System.Drawing.Size(504, 242)
        Me.PnlOften.TabIndex = 0
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.PnlZhou)
        Me.TabPage8.Location = New System.Drawing.Point(4, 21)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(503, 245)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "轴标注"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'PnlZhou
        '
        Me.PnlZhou.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlZhou.Location = New System.Drawing.Point(3, 3)
        Me.PnlZhou.Name = "PnlZhou"
        Me.PnlZhou.Size = New System.Drawing.Size(504, 242)
        Me.PnlZhou.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.PnlNum)
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(503, 245)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "数字序号"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'PnlNum
        '
        Me.PnlNum.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlNum.Location = New System.Drawing.Point(3, 3)
        Me.PnlNum.Name = "PnlNum"
        Me.PnlNum.Size = New System.Drawing.Size(504, 242)
        Me.PnlNum.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.PnlDw)
        Me.TabPage3.Location = New System.Drawing.Point(4, 21)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(503, 245)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "计量单位"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'PnlDw
        '
        Me.PnlDw.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlDw.Location = New System.Drawing.Point(3, 3)
        Me.PnlDw.Name = "PnlDw"
        Me.PnlDw.Size = New System.Drawing.Size(504, 242)
        Me.PnlDw.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.PnlTs)
        Me.TabPage4.Location = New System.Drawing.Point(4, 21)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(503, 245)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "特殊符号"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'PnlTs
        '
        Me.PnlTs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlTs.Location = New System.Drawing.Point(3, 3)
        Me.PnlTs.Name = "PnlTs"
        Me.PnlTs.Size = New System.Drawing.Size(504, 242)
        Me.PnlTs.TabIndex = 0
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.PnlMath)
        Me.TabPage5.Location = New System.Drawing.Point(4, 21)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(503, 245)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "数学符号"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'PnlMath
        '
        Me.PnlMath.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlMath.Location = New System.Drawing.Point(3, 3)
        Me.PnlMath.Name = "PnlMath"
        Me.PnlMath.Size = New System.Drawing.Size(504, 242)
        Me.PnlMath.TabIndex = 0
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.PnlBd)
        Me.TabPage6.Location = New System.Drawing.Point(4, 21)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(503, 245)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "标点符号"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'PnlBd
        '
        Me.PnlBd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlBd.Location = New System.Drawing.Point(3, 3)
        Me.PnlBd.Name = "PnlBd"
        Me.PnlBd.Size = New System.Drawing.Size(504, 242)
        Me.PnlBd.TabIndex = 0
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.PnlXL)
        Me.TabPage7.Location = New System.Drawing.Point(4, 21)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(503, 245)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "希腊语字符"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'PnlXL
        '
        Me.PnlXL.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlXL.Location = New System.Drawing.Point(3, 3)
        Me.PnlXL.Name = "PnlXL"
        Me.PnlXL.Size = New System.Drawing.Size(504, 246)
        Me.PnlXL.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripTextBox1})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(161, 27)
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(100, 21)
        '
        'TBoxLook
        '
        Me.TBoxLook.Font = New System.Drawing.Font("宋体", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TBoxLook.Location = New System.Drawing.Point(12, 282)
        Me.TBoxLook.Name = "TBoxLook"
        Me.TBoxLook.Size = New System.Drawing.Size(151, 38)
        Me.TBoxLook.TabIndex = 1
        Me.TBoxLook.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'BtnClose
        '
        Me.BtnClose.Location = New System.Drawing.Point(378, 293)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(75, 23)
        Me.BtnClose.TabIndex = 2
        Me.BtnClose.Text = "取消"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'SignFrom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(511, 330)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.TBoxLook)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SignFrom"
        Me.ShowIcon = False
        Me.Text = "特殊符号"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripTextBox1 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents PnlOften As System.Windows.Forms.Panel
    Friend WithEvents PnlNum As System.Windows.Forms.Panel
    Friend WithEvents PnlDw As System.Windows.Forms.Panel
    Friend WithEvents PnlTs As System.Windows.Forms.Panel
    Friend WithEvents PnlMath As System.Windows.Forms.Panel
    Friend WithEvents PnlBd As System.Windows.Forms.Panel
    Friend WithEvents PnlXL As System.Windows.Forms.Panel
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents PnlZhou As System.Windows.Forms.Panel
    Friend WithEvents TBoxLook As System.Windows.Forms.TextBox
    Friend WithEvents BtnClose As System.Windows.Forms.Button
End Class
