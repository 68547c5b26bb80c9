<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RoadChangeFrm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Me.rbJDF = New System.Windows.Forms.RadioButton()
        Me.rbXYF = New System.Windows.Forms.RadioButton()
        Me.btnImportTable = New System.Windows.Forms.Button()
        Me.TreeList1 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.btnCreateCurve = New System.Windows.Forms.Button()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.Width1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.High1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Width2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.High2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.rb_familySweep = New System.Windows.Forms.RadioButton()
        Me.rb_customSweep = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbBridge = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnPickThreeD = New System.Windows.Forms.Button()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'rbJDF
        '
        Me.rbJDF.AutoSize = True
        Me.rbJDF.Location = New System.Drawing.Point(71, 43)
        Me.rbJDF.Name = "rbJDF"
        Me.rbJDF.Size = New System.Drawing.Size(59, 16)
        Me.rbJDF.TabIndex = 45
        Me.rbJDF.TabStop = True
        Me.rbJDF.Text = "交点法"
        Me.rbJDF.UseVisualStyleBackColor = True
        '
        'rbXYF
        '
        Me.rbXYF.AutoSize = True
        Me.rbXYF.Location = New System.Drawing.Point(6, 43)
        Me.rbXYF.Name = "rbXYF"
        Me.rbXYF.Size = New System.Drawing.Size(59, 16)
        Me.rbXYF.TabIndex = 44
        Me.rbXYF.TabStop = True
        Me.rbXYF.Text = "线元法"
        Me.rbXYF.UseVisualStyleBackColor = True
        '
        'btnImportTable
        '
        Me.btnImportTable.Location = New System.Drawing.Point(214, 341)
        Me.btnImportTable.Name = "btnImportTable"
        Me.btnImportTable.Size = New System.Drawing.Size(115, 37)
        Me.btnImportTable.TabIndex = 43
        Me.btnImportTable.Text = "导入表格并生成线"
        Me.btnImportTable.UseVisualStyleBackColor = True
        '
        'TreeList1
        '
        Me.TreeList1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.TreeList1.Location = New System.Drawing.Point(3, 3)
        Me.TreeList1.Name = "TreeList1"
        Me.TreeList1.OptionsBehavior.Editable = False
        Me.TreeList1.OptionsView.ShowCheckBoxes = True
        Me.TreeList1.OptionsView.ShowColumns = False
        Me.TreeList1.OptionsView.ShowFirstLines = False
        Me.TreeList1.OptionsView.ShowHorzLines = False
        Me.TreeList1.OptionsView.ShowIndicator = False
        Me.TreeList1.Size = New System.Drawing.Size(188, 321)
        Me.TreeList1.TabIndex = 46
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'btnCreateCurve
        '
        Me.btnCreateCurve.Location = New System.Drawing.Point(452, 340)
        Me.btnCreateCurve.Name = "btnCreateCurve"
        Me.btnCreateCurve.Size = New System.Drawing.Size(115, 37)
        Me.btnCreateCurve.TabIndex = 43
        Me.btnCreateCurve.Text = "轮廓放样"
        Me.btnCreateCurve.UseVisualStyleBackColor = True
        '
        'GridControl1
        '
        GridLevelNode1.RelationName = "Level1"
        Me.GridControl1.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.GridControl1.Location = New System.Drawing.Point(3, 17)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(433, 154)
        Me.GridControl1.TabIndex = 47
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.Width1, Me.High1, Me.Width2, Me.High2})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        '
        'Width1
        '
        Me.Width1.Caption = "宽1"
        Me.Width1.FieldName = "Width1"
        Me.Width1.Name = "Width1"
        Me.Width1.Visible = True
        Me.Width1.VisibleIndex = 0
        '
        'High1
        '
        Me.High1.Caption = "高1"
        Me.High1.FieldName = "High1"
        Me.High1.Name = "High1"
        Me.High1.Visible = True
        Me.High1.VisibleIndex = 1
        '
        'Width2
        '
        Me.Width2.Caption = "宽2"
        Me.Width2.FieldName = "Width2"
        Me.Width2.Name = "Width2"
        Me.Width2.Visible = True
        Me.Width2.VisibleIndex = 2
        '
        'High2
        '
        Me.High2.Caption = "高2"
        Me.High2.FieldName = "High2"
        Me.High2.Name = "High2"
        Me.High2.Visible = True
        Me.High2.VisibleIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnDelete)
        Me.GroupBox1.Controls.Add(Me.GridControl1)
        Me.GroupBox1.Controls.Add(Me.btnAdd)
        Me.GroupBox1.Location = New System.Drawing.Point(197, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(420, 210)
        Me.GroupBox1.TabIndex = 48
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "截面轮廓1"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(110, 177)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 51
        Me.btnDelete.Text = "删除行"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(17, 177)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 51
        Me.btnAdd.Text = "添加行"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'rb_familySweep
        '
        Me.rb_familySweep.AutoSize = True
        Me.rb_familySweep.Location = New System.Drawing.Point(6, 43)
        Me.rb_familySweep.Name = "rb_familySweep"
        Me.rb_familySweep.Size = New System.Drawing.Size(95, 16)
        Me.rb_familySweep.TabIndex = 50
        Me.rb_familySweep.TabStop = True
        Me.rb_familySweep.Text = "按族轮廓放样"
        Me.rb_familySweep.UseVisualStyleBackColor = True
        '
        'rb_customSweep
        '
        Me.rb_customSweep.AutoSize = True
        Me.rb_customSweep.Location = New System.Drawing.Point(103, 43)
        Me.rb_customSweep.Name = "rb_customSweep"
        Me.rb_customSweep.Size = New System.Drawing.Size(119, 16)
        Me.rb_customSweep.TabIndex = 50
        Me.rb_customSweep.TabStop = True
        Me.rb_customSweep.Text = "按自定义截面放样"
        Me.rb_customSweep.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbBridge)
        Me.GroupBox2.Controls.Add(Me.rbXYF)
        Me.GroupBox2.Controls.Add(Me.rbJDF)
        Me.GroupBox2.Location = New System.Drawing.Point(200, 228)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(196, 100)
        Me.GroupBox2.TabIndex = 51
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "三维曲线算法"
        '
        'rbBridge
        '
        Me.rbBridge.AutoSize = True
        Me.rbBridge.Location = New System.Drawing.Point(136, 43)
        Me.rbBridge.Name = "rbBridge"
        Me.rbBridge.Size = New System.Drawing.Size(47, 16)
        Me.rbBridge.TabIndex = 46
        Me.rbBridge.TabStop = True
        Me.rbBridge.Text = "桥梁"
        Me.rbBridge.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rb_familySweep)
        Me.GroupBox3.Controls.Add(Me.rb_customSweep)
        Me.GroupBox3.Location = New System.Drawing.Point(402, 228)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(231, 100)
        Me.GroupBox3.TabIndex = 52
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "放样方式"
        '
        'btnPickThreeD
        '
        Me.btnPickThreeD.Location = New System.Drawing.Point(57, 353)
        Me.btnPickThreeD.Name = "btnPickThreeD"
        Me.btnPickThreeD.Size = New System.Drawing.Size(75, 23)
        Me.btnPickThreeD.TabIndex = 53
        Me.btnPickThreeD.Text = "提取三维线"
        Me.btnPickThreeD.UseVisualStyleBackColor = True
        '
        'RoadChangeFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(645, 399)
        Me.Controls.Add(Me.btnPickThreeD)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TreeList1)
        Me.Controls.Add(Me.btnCreateCurve)
        Me.Controls.Add(Me.btnImportTable)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RoadChangeFrm"
        Me.Text = "道路识别"
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents rbJDF As RadioButton
    Friend WithEvents rbXYF As RadioButton
    Friend WithEvents btnImportTable As Button
    Friend WithEvents TreeList1 As DevExpress.XtraTreeList.TreeList
    Friend WithEvents btnCreateCurve As Button
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents rb_familySweep As RadioButton
    Friend WithEvents rb_customSweep As RadioButton
    Friend WithEvents Width1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents High1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents btnDelete As Button
    Friend WithEvents btnAdd As Button
    Friend WithEvents Width2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents High2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents rbBridge As RadioButton
    Friend WithEvents btnPickThreeD As Button
End Class
