<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PavementChangeFrm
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
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.text_area = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btn_Point = New System.Windows.Forms.Button()
        Me.BtnSelect = New System.Windows.Forms.Button()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.chb_Inspect = New System.Windows.Forms.CheckBox()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.FloorName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Poly = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.btnNewRow = New System.Windows.Forms.Button()
        Me.cboTag = New System.Windows.Forms.CheckBox()
        Me.btnPickboxModified = New System.Windows.Forms.Button()
        Me.BtnPointChangle = New System.Windows.Forms.Button()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.BtnDelZlAll = New System.Windows.Forms.Button()
        Me.ListZL = New System.Windows.Forms.ListBox()
        Me.BtnDelLine = New System.Windows.Forms.Button()
        Me.BtnGetZL = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.BtnDelZfAll = New System.Windows.Forms.Button()
        Me.ListZF = New System.Windows.Forms.ListBox()
        Me.BtnGetZF = New System.Windows.Forms.Button()
        Me.BtnDelZF = New System.Windows.Forms.Button()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.text_area)
        Me.GroupBox5.Controls.Add(Me.Label1)
        Me.GroupBox5.Controls.Add(Me.btn_Point)
        Me.GroupBox5.Controls.Add(Me.BtnSelect)
        Me.GroupBox5.Controls.Add(Me.BtnChange)
        Me.GroupBox5.Controls.Add(Me.chb_Inspect)
        Me.GroupBox5.Controls.Add(Me.BtnClose)
        Me.GroupBox5.Controls.Add(Me.GroupBox1)
        Me.GroupBox5.Controls.Add(Me.btnPickboxModified)
        Me.GroupBox5.Controls.Add(Me.BtnPointChangle)
        Me.GroupBox5.Controls.Add(Me.cbShow)
        Me.GroupBox5.Controls.Add(Me.GroupBox4)
        Me.GroupBox5.Controls.Add(Me.GroupBox3)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox5.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox5.Size = New System.Drawing.Size(464, 401)
        Me.GroupBox5.TabIndex = 31
        Me.GroupBox5.TabStop = False
        '
        'text_area
        '
        Me.text_area.Location = New System.Drawing.Point(408, 159)
        Me.text_area.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.text_area.Name = "text_area"
        Me.text_area.Size = New System.Drawing.Size(48, 21)
        Me.text_area.TabIndex = 48
        Me.text_area.Text = "300"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(236, 163)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(167, 12)
        Me.Label1.TabIndex = 47
        Me.Label1.Text = "大于此面积的板不转化（m2）:"
        '
        'btn_Point
        '
        Me.btn_Point.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btn_Point.Location = New System.Drawing.Point(383, 271)
        Me.btn_Point.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_Point.Name = "btn_Point"
        Me.btn_Point.Size = New System.Drawing.Size(76, 25)
        Me.btn_Point.TabIndex = 44
        Me.btn_Point.Text = "点选转化"
        Me.btn_Point.UseVisualStyleBackColor = True
        '
        'BtnSelect
        '
        Me.BtnSelect.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnSelect.Location = New System.Drawing.Point(383, 240)
        Me.BtnSelect.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.Size = New System.Drawing.Size(76, 25)
        Me.BtnSelect.TabIndex = 45
        Me.BtnSelect.Text = "窗选转化"
        Me.BtnSelect.UseVisualStyleBackColor = True
        '
        'BtnChange
        '
        Me.BtnChange.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnChange.Location = New System.Drawing.Point(383, 209)
        Me.BtnChange.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(76, 25)
        Me.BtnChange.TabIndex = 46
        Me.BtnChange.Text = "全图转化"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'chb_Inspect
        '
        Me.chb_Inspect.AutoSize = True
        Me.chb_Inspect.Location = New System.Drawing.Point(134, 161)
        Me.chb_Inspect.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.chb_Inspect.Name = "chb_Inspect"
        Me.chb_Inspect.Size = New System.Drawing.Size(96, 16)
        Me.chb_Inspect.TabIndex = 43
        Me.chb_Inspect.Text = "是否进入核查"
        Me.chb_Inspect.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnClose.Location = New System.Drawing.Point(383, 364)
        Me.BtnClose.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(76, 25)
        Me.BtnClose.TabIndex = 5
        Me.BtnClose.Text = "关闭"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GridControl1)
        Me.GroupBox1.Controls.Add(Me.btnDelete)
        Me.GroupBox1.Controls.Add(Me.btnCopy)
        Me.GroupBox1.Controls.Add(Me.btnNewRow)
        Me.GroupBox1.Controls.Add(Me.cboTag)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 188)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(366, 207)
        Me.GroupBox1.TabIndex = 42
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "楼板列表"
        '
        'GridControl1
        '
        Me.GridControl1.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GridControl1.Location = New System.Drawing.Point(6, 51)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(354, 144)
        Me.GridControl1.TabIndex = 19
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.FloorName, Me.Poly})
        Me.GridView1.DetailHeight = 349
        Me.GridView1.FixedLineWidth = 1
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        '
        'FloorName
        '
        Me.FloorName.Caption = "楼板名称"
        Me.FloorName.FieldName = "FloorName"
        Me.FloorName.Name = "FloorName"
        Me.FloorName.Visible = True
        Me.FloorName.VisibleIndex = 0
        Me.FloorName.Width = 74
        '
        'Poly
        '
        Me.Poly.Caption = "板厚（mm）"
        Me.Poly.FieldName = "Ply"
        Me.Poly.Name = "Poly"
        Me.Poly.Visible = True
        Me.Poly.VisibleIndex = 1
        Me.Poly.Width = 74
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(168, 21)
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(74, 23)
        Me.btnDelete.TabIndex = 18
        Me.btnDelete.Text = "删除"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnCopy
        '
        Me.btnCopy.Location = New System.Drawing.Point(86, 21)
        Me.btnCopy.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(74, 23)
        Me.btnCopy.TabIndex = 18
        Me.btnCopy.Text = "复制"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'btnNewRow
        '
        Me.btnNewRow.Location = New System.Drawing.Point(6, 21)
        Me.btnNewRow.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnNewRow.Name = "btnNewRow"
        Me.btnNewRow.Size = New System.Drawing.Size(74, 23)
        Me.btnNewRow.TabIndex = 18
        Me.btnNewRow.Text = "新建"
        Me.btnNewRow.UseVisualStyleBackColor = True
        '
        'cboTag
        '
        Me.cboTag.AutoSize = True
        Me.cboTag.Location = New System.Drawing.Point(112, -5)
        Me.cboTag.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboTag.Name = "cboTag"
        Me.cboTag.Size = New System.Drawing.Size(96, 16)
        Me.cboTag.TabIndex = 41
        Me.cboTag.Text = "标记构件名称"
        Me.cboTag.UseVisualStyleBackColor = True
        Me.cboTag.Visible = False
        '
        'btnPickboxModified
        '
        Me.btnPickboxModified.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnPickboxModified.Location = New System.Drawing.Point(383, 301)
        Me.btnPickboxModified.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnPickboxModified.Name = "btnPickboxModified"
        Me.btnPickboxModified.Size = New System.Drawing.Size(76, 25)
        Me.btnPickboxModified.TabIndex = 5
        Me.btnPickboxModified.Text = "窗选修改"
        Me.btnPickboxModified.UseVisualStyleBackColor = True
        '
        'BtnPointChangle
        '
        Me.BtnPointChangle.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnPointChangle.Location = New System.Drawing.Point(383, 333)
        Me.BtnPointChangle.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnPointChangle.Name = "BtnPointChangle"
        Me.BtnPointChangle.Size = New System.Drawing.Size(76, 25)
        Me.BtnPointChangle.TabIndex = 5
        Me.BtnPointChangle.Text = "点选修改"
        Me.BtnPointChangle.UseVisualStyleBackColor = True
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Checked = True
        Me.cbShow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShow.Location = New System.Drawing.Point(6, 161)
        Me.cbShow.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 40
        Me.cbShow.Text = "只显示已提取图层"
        Me.cbShow.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.BtnDelZlAll)
        Me.GroupBox4.Controls.Add(Me.ListZL)
        Me.GroupBox4.Controls.Add(Me.BtnDelLine)
        Me.GroupBox4.Controls.Add(Me.BtnGetZL)
        Me.GroupBox4.Location = New System.Drawing.Point(236, 3)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox4.Size = New System.Drawing.Size(223, 153)
        Me.GroupBox4.TabIndex = 29
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "提取道面分块线图层"
        '
        'BtnDelZlAll
        '
        Me.BtnDelZlAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnDelZlAll.Location = New System.Drawing.Point(140, 117)
        Me.BtnDelZlAll.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnDelZlAll.Name = "BtnDelZlAll"
        Me.BtnDelZlAll.Size = New System.Drawing.Size(76, 25)
        Me.BtnDelZlAll.TabIndex = 6
        Me.BtnDelZlAll.Text = "清空"
        Me.BtnDelZlAll.UseVisualStyleBackColor = True
        '
        'ListZL
        '
        Me.ListZL.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ListZL.FormattingEnabled = True
        Me.ListZL.HorizontalScrollbar = True
        Me.ListZL.ItemHeight = 12
        Me.ListZL.Location = New System.Drawing.Point(17, 21)
        Me.ListZL.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ListZL.Name = "ListZL"
        Me.ListZL.Size = New System.Drawing.Size(120, 124)
        Me.ListZL.TabIndex = 1
        '
        'BtnDelLine
        '
        Me.BtnDelLine.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnDelLine.Location = New System.Drawing.Point(140, 69)
        Me.BtnDelLine.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnDelLine.Name = "BtnDelLine"
        Me.BtnDelLine.Size = New System.Drawing.Size(76, 25)
        Me.BtnDelLine.TabIndex = 4
        Me.BtnDelLine.Text = "删除"
        Me.BtnDelLine.UseVisualStyleBackColor = True
        '
        'BtnGetZL
        '
        Me.BtnGetZL.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnGetZL.Location = New System.Drawing.Point(140, 21)
        Me.BtnGetZL.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnGetZL.Name = "BtnGetZL"
        Me.BtnGetZL.Size = New System.Drawing.Size(76, 25)
        Me.BtnGetZL.TabIndex = 3
        Me.BtnGetZL.Text = "提取"
        Me.BtnGetZL.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.BtnDelZfAll)
        Me.GroupBox3.Controls.Add(Me.ListZF)
        Me.GroupBox3.Controls.Add(Me.BtnGetZF)
        Me.GroupBox3.Controls.Add(Me.BtnDelZF)
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(6, 3)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox3.Size = New System.Drawing.Size(224, 153)
        Me.GroupBox3.TabIndex = 28
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "提取道面分块标高图层"
        '
        'BtnDelZfAll
        '
        Me.BtnDelZfAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnDelZfAll.Location = New System.Drawing.Point(143, 117)
        Me.BtnDelZfAll.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnDelZfAll.Name = "BtnDelZfAll"
        Me.BtnDelZfAll.Size = New System.Drawing.Size(76, 25)
        Me.BtnDelZfAll.TabIndex = 5
        Me.BtnDelZfAll.Text = "清空"
        Me.BtnDelZfAll.UseVisualStyleBackColor = True
        '
        'ListZF
        '
        Me.ListZF.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ListZF.FormattingEnabled = True
        Me.ListZF.HorizontalScrollbar = True
        Me.ListZF.ItemHeight = 12
        Me.ListZF.Location = New System.Drawing.Point(12, 21)
        Me.ListZF.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ListZF.Name = "ListZF"
        Me.ListZF.Size = New System.Drawing.Size(126, 124)
        Me.ListZF.TabIndex = 1
        '
        'BtnGetZF
        '
        Me.BtnGetZF.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnGetZF.Location = New System.Drawing.Point(142, 21)
        Me.BtnGetZF.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnGetZF.Name = "BtnGetZF"
        Me.BtnGetZF.Size = New System.Drawing.Size(77, 25)
        Me.BtnGetZF.TabIndex = 2
        Me.BtnGetZF.Text = "提取"
        Me.BtnGetZF.UseVisualStyleBackColor = True
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnDelZF.Location = New System.Drawing.Point(142, 69)
        Me.BtnDelZF.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BtnDelZF.Name = "BtnDelZF"
        Me.BtnDelZF.Size = New System.Drawing.Size(76, 25)
        Me.BtnDelZF.TabIndex = 3
        Me.BtnDelZF.Text = "删除"
        Me.BtnDelZF.UseVisualStyleBackColor = True
        '
        'PavementChangeFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 401)
        Me.Controls.Add(Me.GroupBox5)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.Name = "PavementChangeFrm"
        Me.ShowIcon = False
        Me.Text = "道面转化"
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents btnNewRow As System.Windows.Forms.Button
    Friend WithEvents btnPickboxModified As System.Windows.Forms.Button
    Friend WithEvents BtnPointChangle As System.Windows.Forms.Button
    Friend WithEvents cboTag As System.Windows.Forms.CheckBox
    Friend WithEvents cbShow As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnDelZlAll As System.Windows.Forms.Button
    Friend WithEvents ListZL As System.Windows.Forms.ListBox
    Friend WithEvents BtnDelLine As System.Windows.Forms.Button
    Friend WithEvents BtnGetZL As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnDelZfAll As System.Windows.Forms.Button
    Friend WithEvents ListZF As System.Windows.Forms.ListBox
    Friend WithEvents BtnGetZF As System.Windows.Forms.Button
    Friend WithEvents BtnDelZF As System.Windows.Forms.Button
    Friend WithEvents FloorName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Poly As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents chb_Inspect As System.Windows.Forms.CheckBox
    Friend WithEvents btn_Point As System.Windows.Forms.Button
    Friend WithEvents BtnSelect As System.Windows.Forms.Button
    Friend WithEvents BtnChange As System.Windows.Forms.Button
    Friend WithEvents text_area As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
