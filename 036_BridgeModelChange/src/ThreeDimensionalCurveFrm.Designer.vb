<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ThreeDimensionalCurveFrm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tbMaxValue = New System.Windows.Forms.TextBox()
        Me.tbMinValue = New System.Windows.Forms.TextBox()
        Me.tbSplitCurve = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbRoadName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.xtbFlatCurve = New DevExpress.XtraTab.XtraTabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.gcFlatCurve = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.参数 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.曲线类型 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.桩号 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.方位角 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.X坐标 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Y坐标 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.距离 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.R1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.R2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.接线类型 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.xtbVerticalCurve = New DevExpress.XtraTab.XtraTabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.gcVerticalCurves = New DevExpress.XtraGrid.GridControl()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.竖曲线参数 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.竖曲线桩号 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.高程 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.半径 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnGenerateCurve = New System.Windows.Forms.Button()
        Me.btnCadData = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.xtbFlatCurve.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.gcFlatCurve, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.xtbVerticalCurve.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.gcVerticalCurves, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tbMaxValue)
        Me.GroupBox1.Controls.Add(Me.tbMinValue)
        Me.GroupBox1.Controls.Add(Me.tbSplitCurve)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.tbRoadName)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(931, 111)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "工程设置"
        '
        'tbMaxValue
        '
        Me.tbMaxValue.Location = New System.Drawing.Point(624, 61)
        Me.tbMaxValue.Name = "tbMaxValue"
        Me.tbMaxValue.Size = New System.Drawing.Size(100, 21)
        Me.tbMaxValue.TabIndex = 5
        '
        'tbMinValue
        '
        Me.tbMinValue.Location = New System.Drawing.Point(477, 61)
        Me.tbMinValue.Name = "tbMinValue"
        Me.tbMinValue.Size = New System.Drawing.Size(100, 21)
        Me.tbMinValue.TabIndex = 5
        '
        'tbSplitCurve
        '
        Me.tbSplitCurve.Location = New System.Drawing.Point(153, 62)
        Me.tbSplitCurve.Name = "tbSplitCurve"
        Me.tbSplitCurve.Size = New System.Drawing.Size(195, 21)
        Me.tbSplitCurve.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(592, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(11, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "~"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(381, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 12)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "路线显示范围："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(119, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "按间距保存工程(m)："
        '
        'tbRoadName
        '
        Me.tbRoadName.Location = New System.Drawing.Point(97, 20)
        Me.tbRoadName.Name = "tbRoadName"
        Me.tbRoadName.Size = New System.Drawing.Size(627, 21)
        Me.tbRoadName.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "路线名称："
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.Location = New System.Drawing.Point(12, 129)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.xtbFlatCurve
        Me.XtraTabControl1.Size = New System.Drawing.Size(931, 524)
        Me.XtraTabControl1.TabIndex = 2
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.xtbFlatCurve, Me.xtbVerticalCurve})
        '
        'xtbFlatCurve
        '
        Me.xtbFlatCurve.Controls.Add(Me.GroupBox2)
        Me.xtbFlatCurve.Name = "xtbFlatCurve"
        Me.xtbFlatCurve.Size = New System.Drawing.Size(925, 495)
        Me.xtbFlatCurve.Text = "平曲线"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.gcFlatCurve)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(918, 488)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "平曲线"
        '
        'gcFlatCurve
        '
        Me.gcFlatCurve.Location = New System.Drawing.Point(7, 22)
        Me.gcFlatCurve.MainView = Me.GridView1
        Me.gcFlatCurve.Name = "gcFlatCurve"
        Me.gcFlatCurve.Size = New System.Drawing.Size(911, 460)
        Me.gcFlatCurve.TabIndex = 0
        Me.gcFlatCurve.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.参数, Me.曲线类型, Me.桩号, Me.方位角, Me.X坐标, Me.Y坐标, Me.距离, Me.R1, Me.R2, Me.接线类型})
        Me.GridView1.GridControl = Me.gcFlatCurve
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsCustomization.AllowSort = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        '
        '参数
        '
        Me.参数.Caption = "参数"
        Me.参数.FieldName = "Id"
        Me.参数.Name = "参数"
        Me.参数.OptionsColumn.AllowEdit = False
        Me.参数.OptionsFilter.AllowFilter = False
        Me.参数.Visible = True
        Me.参数.VisibleIndex = 0
        '
        '曲线类型
        '
        Me.曲线类型.Caption = "曲线类型"
        Me.曲线类型.FieldName = "Type"
        Me.曲线类型.Name = "曲线类型"
        Me.曲线类型.OptionsFilter.AllowFilter = False
        Me.曲线类型.Visible = True
        Me.曲线类型.VisibleIndex = 1
        '
        '桩号
        '
        Me.桩号.Caption = "桩号"
        Me.桩号.FieldName = "Station"
        Me.桩号.Name = "桩号"
        Me.桩号.OptionsFilter.AllowFilter = False
        Me.桩号.Visible = True
        Me.桩号.VisibleIndex = 2
        '
        '方位角
        '
        Me.方位角.Caption = "方位角"
        Me.方位角.FieldName = "Azimuth"
        Me.方位角.Name = "方位角"
        Me.方位角.OptionsFilter.AllowFilter = False
        Me.方位角.Visible = True
        Me.方位角.VisibleIndex = 3
        '
        'X坐标
        '
        Me.X坐标.Caption = "X坐标"
        Me.X坐标.FieldName = "XCoordinate"
        Me.X坐标.Name = "X坐标"
        Me.X坐标.OptionsFilter.AllowFilter = False
        Me.X坐标.Visible = True
        Me.X坐标.VisibleIndex = 4
        '
        'Y坐标
        '
        Me.Y坐标.Caption = "Y坐标"
        Me.Y坐标.FieldName = "YCoordinate"
        Me.Y坐标.Name = "Y坐标"
        Me.Y坐标.OptionsFilter.AllowFilter = False
        Me.Y坐标.Visible = True
        Me.Y坐标.VisibleIndex = 5
        '
        '距离
        '
        Me.距离.Caption = "距离"
        Me.距离.FieldName = "Distance"
        Me.距离.Name = "距离"
        Me.距离.OptionsFilter.AllowFilter = False
        Me.距离.Visible = True
        Me.距离.VisibleIndex = 6
        '
        'R1
        '
        Me.R1.Caption = "R1"
        Me.R1.FieldName = "R1"
        Me.R1.Name = "R1"
        Me.R1.OptionsFilter.AllowFilter = False
        Me.R1.Visible = True
        Me.R1.VisibleIndex = 7
        '
        'R2
        '
        Me.R2.Caption = "R2"
        Me.R2.FieldName = "R2"
        Me.R2.Name = "R2"
        Me.R2.OptionsFilter.AllowFilter = False
        Me.R2.Visible = True
        Me.R2.VisibleIndex = 8
        '
        '接线类型
        '
        Me.接线类型.Caption = "接线类型"
        Me.接线类型.FieldName = "CurveType"
        Me.接线类型.Name = "接线类型"
        Me.接线类型.OptionsFilter.AllowFilter = False
        Me.接线类型.Visible = True
        Me.接线类型.VisibleIndex = 9
        '
        'xtbVerticalCurve
        '
        Me.xtbVerticalCurve.Controls.Add(Me.GroupBox4)
        Me.xtbVerticalCurve.Controls.Add(Me.GroupBox3)
        Me.xtbVerticalCurve.Name = "xtbVerticalCurve"
        Me.xtbVerticalCurve.Size = New System.Drawing.Size(925, 495)
        Me.xtbVerticalCurve.Text = "竖曲线"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Location = New System.Drawing.Point(538, 2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(384, 491)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.Label5.Location = New System.Drawing.Point(6, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(335, 187)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = vbCrLf & "填写说明：" & vbCrLf & "竖曲线除起终点半径可以为0，其余均不得为0，" & vbCrLf & vbCrLf & "否则将导致桥型布置图-要素表终的竖曲线要素出错，" & vbCrLf & vbCrLf & "要素表将不能" & _
    "完整。" & vbCrLf & vbCrLf & "另:竖曲线要素中间要素点本身就不可能为0，" & vbCrLf & vbCrLf & "如果出现此情况，请检查竖曲线文件核对数据" & vbCrLf
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.gcVerticalCurves)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(528, 491)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "竖曲线"
        '
        'gcVerticalCurves
        '
        Me.gcVerticalCurves.Location = New System.Drawing.Point(7, 22)
        Me.gcVerticalCurves.MainView = Me.GridView2
        Me.gcVerticalCurves.Name = "gcVerticalCurves"
        Me.gcVerticalCurves.Size = New System.Drawing.Size(515, 463)
        Me.gcVerticalCurves.TabIndex = 0
        Me.gcVerticalCurves.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView2})
        '
        'GridView2
        '
        Me.GridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.竖曲线参数, Me.竖曲线桩号, Me.高程, Me.半径})
        Me.GridView2.GridControl = Me.gcVerticalCurves
        Me.GridView2.Name = "GridView2"
        Me.GridView2.OptionsCustomization.AllowSort = False
        Me.GridView2.OptionsSelection.MultiSelect = True
        Me.GridView2.OptionsView.ShowGroupPanel = False
        Me.GridView2.OptionsView.ShowIndicator = False
        '
        '竖曲线参数
        '
        Me.竖曲线参数.Caption = "参数"
        Me.竖曲线参数.FieldName = "Id"
        Me.竖曲线参数.Name = "竖曲线参数"
        Me.竖曲线参数.OptionsColumn.AllowEdit = False
        Me.竖曲线参数.OptionsFilter.AllowFilter = False
        Me.竖曲线参数.Visible = True
        Me.竖曲线参数.VisibleIndex = 0
        '
        '竖曲线桩号
        '
        Me.竖曲线桩号.Caption = "桩号"
        Me.竖曲线桩号.FieldName = "Station"
        Me.竖曲线桩号.Name = "竖曲线桩号"
        Me.竖曲线桩号.OptionsFilter.AllowFilter = False
        Me.竖曲线桩号.Visible = True
        Me.竖曲线桩号.VisibleIndex = 1
        '
        '高程
        '
        Me.高程.Caption = "高程"
        Me.高程.FieldName = "Height"
        Me.高程.Name = "高程"
        Me.高程.OptionsFilter.AllowFilter = False
        Me.高程.Visible = True
        Me.高程.VisibleIndex = 2
        '
        '半径
        '
        Me.半径.Caption = "半径"
        Me.半径.FieldName = "Radius"
        Me.半径.Name = "半径"
        Me.半径.OptionsFilter.AllowFilter = False
        Me.半径.Visible = True
        Me.半径.VisibleIndex = 3
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(13, 660)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.Text = "添加数据"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(94, 662)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "删除数据"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(175, 662)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 3
        Me.btnImport.Text = "导入Excel"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(256, 662)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(75, 23)
        Me.btnExport.TabIndex = 3
        Me.btnExport.Text = "导出Excel"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnGenerateCurve
        '
        Me.btnGenerateCurve.Location = New System.Drawing.Point(868, 662)
        Me.btnGenerateCurve.Name = "btnGenerateCurve"
        Me.btnGenerateCurve.Size = New System.Drawing.Size(75, 23)
        Me.btnGenerateCurve.TabIndex = 3
        Me.btnGenerateCurve.Text = "生成路线"
        Me.btnGenerateCurve.UseVisualStyleBackColor = True
        '
        'btnCadData
        '
        Me.btnCadData.Location = New System.Drawing.Point(787, 662)
        Me.btnCadData.Name = "btnCadData"
        Me.btnCadData.Size = New System.Drawing.Size(75, 23)
        Me.btnCadData.TabIndex = 3
        Me.btnCadData.Text = "CAD数据"
        Me.btnCadData.UseVisualStyleBackColor = True
        '
        'ThreeDimensionalCurveFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(955, 697)
        Me.Controls.Add(Me.btnCadData)
        Me.Controls.Add(Me.btnGenerateCurve)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.XtraTabControl1)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ThreeDimensionalCurveFrm"
        Me.ShowIcon = False
        Me.Text = "三维曲线"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.xtbFlatCurve.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.gcFlatCurve, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.xtbVerticalCurve.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.gcVerticalCurves, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents xtbFlatCurve As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents gcFlatCurve As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents xtbVerticalCurve As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnGenerateCurve As System.Windows.Forms.Button
    Friend WithEvents btnCadData As System.Windows.Forms.Button
    Friend WithEvents tbMaxValue As System.Windows.Forms.TextBox
    Friend WithEvents tbMinValue As System.Windows.Forms.TextBox
    Friend WithEvents tbSplitCurve As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbRoadName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents gcVerticalCurves As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents 参数 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 曲线类型 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 桩号 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 方位角 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents X坐标 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Y坐标 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 距离 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents R1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents R2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 接线类型 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 竖曲线参数 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 竖曲线桩号 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 高程 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 半径 As DevExpress.XtraGrid.Columns.GridColumn
End Class
