<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExpansionJointChangeFrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.btn_pickUp = New System.Windows.Forms.Button()
        Me.btn_delete = New System.Windows.Forms.Button()
        Me.btn_clear = New System.Windows.Forms.Button()
        Me.btn_change = New System.Windows.Forms.Button()
        Me.btn_pickbox = New System.Windows.Forms.Button()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        Me.check_show = New System.Windows.Forms.CheckBox()
        Me.ListZF = New System.Windows.Forms.ListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btn_supplement = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextEdit1 = New DevExpress.XtraEditors.TextEdit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn_pickUp
        '
        Me.btn_pickUp.Location = New System.Drawing.Point(164, 27)
        Me.btn_pickUp.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_pickUp.Name = "btn_pickUp"
        Me.btn_pickUp.Size = New System.Drawing.Size(74, 23)
        Me.btn_pickUp.TabIndex = 2
        Me.btn_pickUp.Text = "提取"
        Me.btn_pickUp.UseVisualStyleBackColor = True
        '
        'btn_delete
        '
        Me.btn_delete.Location = New System.Drawing.Point(164, 72)
        Me.btn_delete.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_delete.Name = "btn_delete"
        Me.btn_delete.Size = New System.Drawing.Size(74, 23)
        Me.btn_delete.TabIndex = 2
        Me.btn_delete.Text = "删除"
        Me.btn_delete.UseVisualStyleBackColor = True
        '
        'btn_clear
        '
        Me.btn_clear.Location = New System.Drawing.Point(164, 117)
        Me.btn_clear.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_clear.Name = "btn_clear"
        Me.btn_clear.Size = New System.Drawing.Size(74, 23)
        Me.btn_clear.TabIndex = 2
        Me.btn_clear.Text = "清空"
        Me.btn_clear.UseVisualStyleBackColor = True
        '
        'btn_change
        '
        Me.btn_change.Location = New System.Drawing.Point(14, 237)
        Me.btn_change.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_change.Name = "btn_change"
        Me.btn_change.Size = New System.Drawing.Size(74, 23)
        Me.btn_change.TabIndex = 2
        Me.btn_change.Text = "全图转化"
        Me.btn_change.UseVisualStyleBackColor = True
        '
        'btn_pickbox
        '
        Me.btn_pickbox.Location = New System.Drawing.Point(96, 237)
        Me.btn_pickbox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_pickbox.Name = "btn_pickbox"
        Me.btn_pickbox.Size = New System.Drawing.Size(74, 23)
        Me.btn_pickbox.TabIndex = 2
        Me.btn_pickbox.Text = "窗选转化"
        Me.btn_pickbox.UseVisualStyleBackColor = True
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Location = New System.Drawing.Point(23, 181)
        Me.cbShow.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 3
        Me.cbShow.Text = "只显示已提取图层"
        Me.cbShow.UseVisualStyleBackColor = True
        '
        'check_show
        '
        Me.check_show.AutoSize = True
        Me.check_show.Location = New System.Drawing.Point(149, 181)
        Me.check_show.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.check_show.Name = "check_show"
        Me.check_show.Size = New System.Drawing.Size(96, 16)
        Me.check_show.TabIndex = 3
        Me.check_show.Text = "是否进入核查"
        Me.check_show.UseVisualStyleBackColor = True
        '
        'ListZF
        '
        Me.ListZF.FormattingEnabled = True
        Me.ListZF.ItemHeight = 12
        Me.ListZF.Location = New System.Drawing.Point(6, 20)
        Me.ListZF.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ListZF.Name = "ListZF"
        Me.ListZF.Size = New System.Drawing.Size(152, 124)
        Me.ListZF.TabIndex = 4
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ListZF)
        Me.GroupBox1.Controls.Add(Me.btn_clear)
        Me.GroupBox1.Controls.Add(Me.btn_pickUp)
        Me.GroupBox1.Controls.Add(Me.btn_delete)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 13)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(250, 157)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "提取分隔缝线图层"
        '
        'btn_supplement
        '
        Me.btn_supplement.Location = New System.Drawing.Point(178, 237)
        Me.btn_supplement.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_supplement.Name = "btn_supplement"
        Me.btn_supplement.Size = New System.Drawing.Size(74, 23)
        Me.btn_supplement.TabIndex = 6
        Me.btn_supplement.Text = "补充修改"
        Me.btn_supplement.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 212)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(125, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "分隔缝族名称关键字："
        '
        'TextEdit1
        '
        Me.TextEdit1.EditValue = "缝"
        Me.TextEdit1.Location = New System.Drawing.Point(152, 208)
        Me.TextEdit1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TextEdit1.Name = "TextEdit1"
        Me.TextEdit1.Size = New System.Drawing.Size(100, 20)
        Me.TextEdit1.TabIndex = 9
        '
        'ExpansionJointChangeFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(278, 273)
        Me.Controls.Add(Me.TextEdit1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btn_supplement)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.check_show)
        Me.Controls.Add(Me.cbShow)
        Me.Controls.Add(Me.btn_pickbox)
        Me.Controls.Add(Me.btn_change)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExpansionJointChangeFrm"
        Me.Text = "分隔缝转化"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btn_pickUp As Button
    Friend WithEvents btn_delete As Button
    Friend WithEvents btn_clear As Button
    Friend WithEvents btn_change As Button
    Friend WithEvents btn_pickbox As Button
    Friend WithEvents cbShow As CheckBox
    Friend WithEvents check_show As CheckBox
    Friend WithEvents ListZF As ListBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btn_supplement As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents TextEdit1 As DevExpress.XtraEditors.TextEdit
End Class
