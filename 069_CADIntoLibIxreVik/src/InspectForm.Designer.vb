''' <summary>
''' The designer half of the check list, which the tree lacks: a plain layout written from what the form's
''' code uses. GroupBox1 holds the kind icons and labels (PictureBox Tag = icon index, Label text = kind
''' name, both hidden until Load shows the current ones), the filter check boxes and the grid; GroupBox2
''' holds the hint, the colour option and the buttons.
''' </summary>
Partial Public Class InspectForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.gvInspect = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.chbName = New System.Windows.Forms.CheckBox()
        Me.chbNonLine = New System.Windows.Forms.CheckBox()
        Me.chbNonName = New System.Windows.Forms.CheckBox()
        Me.chbNonSize = New System.Windows.Forms.CheckBox()
        Me.chbNoChange = New System.Windows.Forms.CheckBox()
        Me.chbSucce = New System.Windows.Forms.CheckBox()
        Me.chbHUnName = New System.Windows.Forms.CheckBox()
        Me.chbResColor = New System.Windows.Forms.CheckBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCel = New System.Windows.Forms.Button()
        Me.btnBatch = New System.Windows.Forms.Button()
        Me.btnDeleColor = New System.Windows.Forms.Button()
        Me.btnMergeRoom = New System.Windows.Forms.Button()
        Me.btnDivisionRoom = New System.Windows.Forms.Button()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        CType(Me.gvInspect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1 / Label2
        '
        Me.PictureBox1.Location = New System.Drawing.Point(8, 20)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.Tag = "0"
        Me.PictureBox1.Visible = False
        Me.Label2.AutoSize = True
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label2.Location = New System.Drawing.Point(40, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "独立基础"
        Me.Label2.Visible = False
        '
        'PictureBox2 / Label3
        '
        Me.PictureBox2.Location = New System.Drawing.Point(8, 54)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.Tag = "1"
        Me.PictureBox2.Visible = False
        Me.Label3.AutoSize = True
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label3.Location = New System.Drawing.Point(40, 61)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "桩基"
        Me.Label3.Visible = False
        '
        'PictureBox3 / Label4
        '
        Me.PictureBox3.Location = New System.Drawing.Point(8, 88)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox3.Tag = "2"
        Me.PictureBox3.Visible = False
        Me.Label4.AutoSize = True
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label4.Location = New System.Drawing.Point(40, 95)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "基础梁"
        Me.Label4.Visible = False
        '
        'PictureBox4 / Label5
        '
        Me.PictureBox4.Location = New System.Drawing.Point(8, 122)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox4.Tag = "3"
        Me.PictureBox4.Visible = False
        Me.Label5.AutoSize = True
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label5.Location = New System.Drawing.Point(40, 129)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "柱"
        Me.Label5.Visible = False
        '
        'PictureBox5 / Label6
        '
        Me.PictureBox5.Location = New System.Drawing.Point(8, 156)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox5.Tag = "4"
        Me.PictureBox5.Visible = False
        Me.Label6.AutoSize = True
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label6.Location = New System.Drawing.Point(40, 163)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "梁"
        Me.Label6.Visible = False
        '
        'PictureBox6 / Label7
        '
        Me.PictureBox6.Location = New System.Drawing.Point(8, 190)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox6.Tag = "5"
        Me.PictureBox6.Visible = False
        Me.Label7.AutoSize = True
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label7.Location = New System.Drawing.Point(40, 197)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "建筑墙"
        Me.Label7.Visible = False
        '
        'PictureBox7 / Label8
        '
        Me.PictureBox7.Location = New System.Drawing.Point(8, 224)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox7.Tag = "6"
        Me.PictureBox7.Visible = False
        Me.Label8.AutoSize = True
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label8.Location = New System.Drawing.Point(40, 231)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = "结构墙"
        Me.Label8.Visible = False
        '
        'PictureBox8 / Label9
        '
        Me.PictureBox8.Location = New System.Drawing.Point(8, 258)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox8.Tag = "7"
        Me.PictureBox8.Visible = False
        Me.Label9.AutoSize = True
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label9.Location = New System.Drawing.Point(40, 265)
        Me.Label9.Name = "Label9"
        Me.Label9.Text = "门窗"
        Me.Label9.Visible = False
        '
        'PictureBox9 / Label10
        '
        Me.PictureBox9.Location = New System.Drawing.Point(8, 292)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox9.Tag = "8"
        Me.PictureBox9.Visible = False
        Me.Label10.AutoSize = True
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label10.Location = New System.Drawing.Point(40, 299)
        Me.Label10.Name = "Label10"
        Me.Label10.Text = "房间"
        Me.Label10.Visible = False
        '
        'chbName
        '
        Me.chbName.AutoSize = True
        Me.chbName.Location = New System.Drawing.Point(150, 14)
        Me.chbName.Name = "chbName"
        Me.chbName.Text = "未使用名称"
        Me.chbName.Visible = False
        '
        'chbNonLine
        '
        Me.chbNonLine.AutoSize = True
        Me.chbNonLine.Location = New System.Drawing.Point(252, 14)
        Me.chbNonLine.Name = "chbNonLine"
        Me.chbNonLine.Text = "未使用边线"
        Me.chbNonLine.Visible = False
        '
        'chbNonName
        '
        Me.chbNonName.AutoSize = True
        Me.chbNonName.Location = New System.Drawing.Point(354, 14)
        Me.chbNonName.Name = "chbNonName"
        Me.chbNonName.Text = "无名称构件"
        Me.chbNonName.Visible = False
        '
        'chbNonSize
        '
        Me.chbNonSize.AutoSize = True
        Me.chbNonSize.Location = New System.Drawing.Point(456, 14)
        Me.chbNonSize.Name = "chbNonSize"
        Me.chbNonSize.Text = "尺寸不符"
        Me.chbNonSize.Visible = False
        '
        'chbNoChange
        '
        Me.chbNoChange.AutoSize = True
        Me.chbNoChange.Location = New System.Drawing.Point(558, 14)
        Me.chbNoChange.Name = "chbNoChange"
        Me.chbNoChange.Text = "不符合生成条件"
        Me.chbNoChange.Visible = False
        '
        'chbSucce
        '
        Me.chbSucce.AutoSize = True
        Me.chbSucce.Location = New System.Drawing.Point(150, 40)
        Me.chbSucce.Name = "chbSucce"
        Me.chbSucce.Text = "无问题构件"
        Me.chbSucce.Visible = False
        '
        'chbHUnName
        '
        Me.chbHUnName.AutoSize = True
        Me.chbHUnName.Location = New System.Drawing.Point(252, 40)
        Me.chbHUnName.Name = "chbHUnName"
        Me.chbHUnName.Text = "无名称构件"
        Me.chbHUnName.Visible = False
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "序号"
        Me.GridColumn1.FieldName = "ID"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "名称"
        Me.GridColumn2.FieldName = "Name"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "尺寸"
        Me.GridColumn3.FieldName = "Size"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 2
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "厚度"
        Me.GridColumn4.FieldName = "Ply"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 3
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "类型"
        Me.GridColumn5.FieldName = "Type"
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 4
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = "问题"
        Me.GridColumn6.FieldName = "Issue"
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 5
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "其他"
        Me.GridColumn7.FieldName = "Other"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.Visible = False
        Me.GridColumn7.VisibleIndex = -1
        Me.GridColumn2.ColumnEdit = Me.RepositoryItemTextEdit1
        Me.GridColumn3.ColumnEdit = Me.RepositoryItemTextEdit2
        Me.GridColumn4.ColumnEdit = Me.RepositoryItemTextEdit2
        Me.GridColumn5.ColumnEdit = Me.RepositoryItemComboBox1
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn6, Me.GridColumn7})
        Me.GridView1.GridControl = Me.gvInspect
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'gvInspect
        '
        Me.gvInspect.Location = New System.Drawing.Point(138, 62)
        Me.gvInspect.MainView = Me.GridView1
        Me.gvInspect.Name = "gvInspect"
        Me.gvInspect.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemComboBox1, Me.RepositoryItemTextEdit1, Me.RepositoryItemTextEdit2})
        Me.gvInspect.Size = New System.Drawing.Size(720, 380)
        Me.gvInspect.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.PictureBox2)
        Me.GroupBox1.Controls.Add(Me.PictureBox3)
        Me.GroupBox1.Controls.Add(Me.PictureBox4)
        Me.GroupBox1.Controls.Add(Me.PictureBox5)
        Me.GroupBox1.Controls.Add(Me.PictureBox6)
        Me.GroupBox1.Controls.Add(Me.PictureBox7)
        Me.GroupBox1.Controls.Add(Me.PictureBox8)
        Me.GroupBox1.Controls.Add(Me.PictureBox9)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.chbName)
        Me.GroupBox1.Controls.Add(Me.chbNonLine)
        Me.GroupBox1.Controls.Add(Me.chbNonName)
        Me.GroupBox1.Controls.Add(Me.chbNonSize)
        Me.GroupBox1.Controls.Add(Me.chbNoChange)
        Me.GroupBox1.Controls.Add(Me.chbSucce)
        Me.GroupBox1.Controls.Add(Me.chbHUnName)
        Me.GroupBox1.Controls.Add(Me.gvInspect)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(870, 450)
        Me.GroupBox1.Tag = "main"
        Me.GroupBox1.TabStop = False
        '
        'Label1 / Label12 / ListBox1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(560, 76)
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 98)
        Me.Label12.Name = "Label12"
        Me.Label12.Visible = False
        Me.ListBox1.Location = New System.Drawing.Point(580, 18)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(10, 10)
        Me.ListBox1.Visible = False
        Me.chbResColor.AutoSize = True
        Me.chbResColor.Location = New System.Drawing.Point(600, 18)
        Me.chbResColor.Name = "chbResColor"
        Me.chbResColor.Text = "恢复颜色"
        Me.btnBatch.Location = New System.Drawing.Point(600, 46)
        Me.btnBatch.Name = "btnBatch"
        Me.btnBatch.Size = New System.Drawing.Size(84, 26)
        Me.btnBatch.Text = "批量修改"
        Me.btnDeleColor.Location = New System.Drawing.Point(690, 46)
        Me.btnDeleColor.Name = "btnDeleColor"
        Me.btnDeleColor.Size = New System.Drawing.Size(84, 26)
        Me.btnDeleColor.Text = "清除颜色"
        Me.btnMergeRoom.Location = New System.Drawing.Point(780, 46)
        Me.btnMergeRoom.Name = "btnMergeRoom"
        Me.btnMergeRoom.Size = New System.Drawing.Size(84, 26)
        Me.btnMergeRoom.Text = "合并房间名"
        Me.btnDivisionRoom.Location = New System.Drawing.Point(780, 18)
        Me.btnDivisionRoom.Name = "btnDivisionRoom"
        Me.btnDivisionRoom.Size = New System.Drawing.Size(84, 26)
        Me.btnDivisionRoom.Text = "绘制分隔线"
        Me.btnApply.Location = New System.Drawing.Point(600, 82)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(84, 26)
        Me.btnApply.Text = "应用"
        Me.btnOk.Location = New System.Drawing.Point(690, 82)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(84, 26)
        Me.btnOk.Text = "确定"
        Me.btnCel.Location = New System.Drawing.Point(780, 82)
        Me.btnCel.Name = "btnCel"
        Me.btnCel.Size = New System.Drawing.Size(84, 26)
        Me.btnCel.Text = "取消"
        Me.btnMergeRoom.Visible = False
        Me.btnDivisionRoom.Visible = False
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.ListBox1)
        Me.GroupBox2.Controls.Add(Me.chbResColor)
        Me.GroupBox2.Controls.Add(Me.btnBatch)
        Me.GroupBox2.Controls.Add(Me.btnDeleColor)
        Me.GroupBox2.Controls.Add(Me.btnMergeRoom)
        Me.GroupBox2.Controls.Add(Me.btnDivisionRoom)
        Me.GroupBox2.Controls.Add(Me.btnApply)
        Me.GroupBox2.Controls.Add(Me.btnOk)
        Me.GroupBox2.Controls.Add(Me.btnCel)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 462)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(870, 120)
        Me.GroupBox2.TabStop = False
        '
        'InspectForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(894, 592)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "InspectForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "构件核查"
        CType(Me.gvInspect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
    End Sub
End Class
