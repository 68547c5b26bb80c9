<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CptSizeUpdataWin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CptSizeUpdataWin))
        Me.LabelString1 = New System.Windows.Forms.Label()
        Me.LabelString2 = New System.Windows.Forms.Label()
        Me.gridcomponent = New System.Windows.Forms.DataGridView()
        Me.Column4 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.flag = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LabelString3 = New System.Windows.Forms.Label()
        Me.Button_Exit = New System.Windows.Forms.Button()
        Me.pnlShow = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.txtcurfloor = New System.Windows.Forms.TextBox()
        Me.BtnCacel = New System.Windows.Forms.Button()
        CType(Me.gridcomponent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelString1
        '
        Me.LabelString1.AutoSize = True
        Me.LabelString1.Location = New System.Drawing.Point(12, 16)
        Me.LabelString1.Name = "LabelString1"
        Me.LabelString1.Size = New System.Drawing.Size(53, 12)
        Me.LabelString1.TabIndex = 0
        Me.LabelString1.Text = "当前层："
        '
        'LabelString2
        '
        Me.LabelString2.AutoSize = True
        Me.LabelString2.Location = New System.Drawing.Point(11, 42)
        Me.LabelString2.Name = "LabelString2"
        Me.LabelString2.Size = New System.Drawing.Size(89, 12)
        Me.LabelString2.TabIndex = 2
        Me.LabelString2.Text = "本层构件列表："
        '
        'gridcomponent
        '
        Me.gridcomponent.AllowUserToAddRows = False
        Me.gridcomponent.AllowUserToDeleteRows = False
        Me.gridcomponent.AllowUserToResizeRows = False
        Me.gridcomponent.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.gridcomponent.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.gridcomponent.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.gridcomponent.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.gridcomponent.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column4, Me.Column1, Me.Column2, Me.Column3, Me.flag})
        Me.gridcomponent.Location = New System.Drawing.Point(0, 65)
        Me.gridcomponent.MultiSelect = False
        Me.gridcomponent.Name = "gridcomponent"
        Me.gridcomponent.RowHeadersVisible = False
        Me.gridcomponent.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.gridcomponent.RowTemplate.Height = 23
        Me.gridcomponent.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.gridcomponent.Size = New System.Drawing.Size(351, 172)
        Me.gridcomponent.TabIndex = 3
        '
        'Column4
        '
        Me.Column4.HeaderText = "ID"
        Me.Column4.Name = "Column4"
        Me.Column4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column4.Visible = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "序号"
        Me.Column1.Name = "Column1"
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 60
        '
        'Column2
        '
        Me.Column2.HeaderText = "名称"
        Me.Column2.Name = "Column2"
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 140
        '
        'Column3
        '
        Me.Column3.HeaderText = "描述"
        Me.Column3.Name = "Column3"
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column3.Width = 150
        '
        'flag
        '
        Me.flag.HeaderText = "是否修改"
        Me.flag.Name = "flag"
        Me.flag.Visible = False
        '
        'LabelString3
        '
        Me.LabelString3.AutoSize = True
        Me.LabelString3.Location = New System.Drawing.Point(12, 0)
        Me.LabelString3.Name = "LabelString3"
        Me.LabelString3.Size = New System.Drawing.Size(89, 12)
        Me.LabelString3.TabIndex = 5
        Me.LabelString3.Text = "构件图片尺寸："
        '
        'Button_Exit
        '
        Me.Button_Exit.Location = New System.Drawing.Point(185, 12)
        Me.Button_Exit.Name = "Button_Exit"
        Me.Button_Exit.Size = New System.Drawing.Size(77, 21)
        Me.Button_Exit.TabIndex = 6
        Me.Button_Exit.Text = "确定"
        Me.Button_Exit.UseVisualStyleBackColor = True
        '
        'pnlShow
        '
        Me.pnlShow.BackColor = System.Drawing.SystemColors.ControlText
        Me.pnlShow.Location = New System.Drawing.Point(-2, 15)
        Me.pnlShow.Name = "pnlShow"
        Me.pnlShow.Size = New System.Drawing.Size(353, 218)
        Me.pnlShow.TabIndex = 8
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtcurfloor)
        Me.SplitContainer1.Panel1.Controls.Add(Me.gridcomponent)
        Me.SplitContainer1.Panel1.Controls.Add(Me.LabelString1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnCacel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_Exit)
        Me.SplitContainer1.Panel1.Controls.Add(Me.LabelString2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlShow)
        Me.SplitContainer1.Panel2.Controls.Add(Me.LabelString3)
        Me.SplitContainer1.Size = New System.Drawing.Size(354, 484)
        Me.SplitContainer1.SplitterDistance = 241
        Me.SplitContainer1.TabIndex = 9
        '
        'txtcurfloor
        '
        Me.txtcurfloor.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtcurfloor.Location = New System.Drawing.Point(71, 12)
        Me.txtcurfloor.Name = "txtcurfloor"
        Me.txtcurfloor.Size = New System.Drawing.Size(100, 21)
        Me.txtcurfloor.TabIndex = 7
        '
        'BtnCacel
        '
        Me.BtnCacel.Location = New System.Drawing.Point(268, 12)
        Me.BtnCacel.Name = "BtnCacel"
        Me.BtnCacel.Size = New System.Drawing.Size(77, 21)
        Me.BtnCacel.TabIndex = 6
        Me.BtnCacel.Text = "取消"
        Me.BtnCacel.UseVisualStyleBackColor = True
        '
        'CptSizeUpdataWin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(353, 481)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CptSizeUpdataWin"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "修改本层构件尺寸"
        CType(Me.gridcomponent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelString1 As System.Windows.Forms.Label
    Friend WithEvents LabelString2 As System.Windows.Forms.Label
    Friend WithEvents gridcomponent As System.Windows.Forms.DataGridView
    Friend WithEvents LabelString3 As System.Windows.Forms.Label
    Friend WithEvents Button_Exit As System.Windows.Forms.Button
    Friend WithEvents pnlShow As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents flag As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BtnCacel As System.Windows.Forms.Button
    Friend WithEvents txtcurfloor As System.Windows.Forms.TextBox
End Class
