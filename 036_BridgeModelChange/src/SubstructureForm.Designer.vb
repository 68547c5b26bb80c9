<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SubstructureForm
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
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.pipeName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.xcoord = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ycoord = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.zcoord = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.azimuth = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.SimpleButton4 = New DevExpress.XtraEditors.SimpleButton()
        Me.GridControl2 = New DevExpress.XtraGrid.GridControl()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cbox3 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cbox2 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cbox1 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.exportBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.importBTn = New DevExpress.XtraEditors.SimpleButton()
        Me.applyBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.importExcel = New DevExpress.XtraEditors.SimpleButton()
        Me.delbtn = New DevExpress.XtraEditors.SimpleButton()
        Me.addbtn = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.GridControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbox3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbox2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbox1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridControl1.Location = New System.Drawing.Point(6, 10)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(672, 421)
        Me.GridControl1.TabIndex = 1
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn3, Me.pipeName, Me.xcoord, Me.ycoord, Me.zcoord, Me.azimuth, Me.GridColumn4})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.AllowValidationErrors = False
        Me.GridView1.OptionsCustomization.AllowFilter = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "族类型"
        Me.GridColumn3.FieldName = "Familytype"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.AllowEdit = False
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 0
        Me.GridColumn3.Width = 80
        '
        'pipeName
        '
        Me.pipeName.Caption = "桩号"
        Me.pipeName.FieldName = "PipeName"
        Me.pipeName.Name = "pipeName"
        Me.pipeName.Visible = True
        Me.pipeName.VisibleIndex = 1
        Me.pipeName.Width = 91
        '
        'xcoord
        '
        Me.xcoord.Caption = "X坐标"
        Me.xcoord.FieldName = "Xcoord"
        Me.xcoord.Name = "xcoord"
        Me.xcoord.Visible = True
        Me.xcoord.VisibleIndex = 2
        Me.xcoord.Width = 59
        '
        'ycoord
        '
        Me.ycoord.Caption = "Y坐标"
        Me.ycoord.FieldName = "Ycoord"
        Me.ycoord.Name = "ycoord"
        Me.ycoord.Visible = True
        Me.ycoord.VisibleIndex = 3
        Me.ycoord.Width = 57
        '
        'zcoord
        '
        Me.zcoord.Caption = "Z高程(m)"
        Me.zcoord.FieldName = "Zcoord"
        Me.zcoord.Name = "zcoord"
        Me.zcoord.Visible = True
        Me.zcoord.VisibleIndex = 4
        Me.zcoord.Width = 71
        '
        'azimuth
        '
        Me.azimuth.Caption = "方位角"
        Me.azimuth.FieldName = "Azimuth"
        Me.azimuth.Name = "azimuth"
        Me.azimuth.Visible = True
        Me.azimuth.VisibleIndex = 5
        Me.azimuth.Width = 54
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "参数信息"
        Me.GridColumn4.FieldName = "ParaInfo"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.OptionsColumn.AllowEdit = False
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 6
        Me.GridColumn4.Width = 258
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SimpleButton1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupControl1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(952, 494)
        Me.SplitContainer1.SplitterDistance = 262
        Me.SplitContainer1.TabIndex = 2
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SimpleButton1.Location = New System.Drawing.Point(169, 457)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButton1.TabIndex = 1
        Me.SimpleButton1.Text = "在线族库"
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.SimpleButton4)
        Me.GroupControl1.Controls.Add(Me.GridControl2)
        Me.GroupControl1.Controls.Add(Me.cbox3)
        Me.GroupControl1.Controls.Add(Me.cbox2)
        Me.GroupControl1.Controls.Add(Me.cbox1)
        Me.GroupControl1.Controls.Add(Me.Label3)
        Me.GroupControl1.Controls.Add(Me.Label2)
        Me.GroupControl1.Controls.Add(Me.Label1)
        Me.GroupControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl1.GroupStyle = DevExpress.Utils.GroupStyle.Card
        Me.GroupControl1.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(262, 494)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "参数配置"
        '
        'SimpleButton4
        '
        Me.SimpleButton4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SimpleButton4.Location = New System.Drawing.Point(23, 457)
        Me.SimpleButton4.Name = "SimpleButton4"
        Me.SimpleButton4.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButton4.TabIndex = 7
        Me.SimpleButton4.Text = "载入族"
        '
        'GridControl2
        '
        Me.GridControl2.Location = New System.Drawing.Point(12, 148)
        Me.GridControl2.MainView = Me.GridView2
        Me.GridControl2.Name = "GridControl2"
        Me.GridControl2.Size = New System.Drawing.Size(236, 283)
        Me.GridControl2.TabIndex = 6
        Me.GridControl2.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView2})
        '
        'GridView2
        '
        Me.GridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2})
        Me.GridView2.GridControl = Me.GridControl2
        Me.GridView2.Name = "GridView2"
        Me.GridView2.OptionsView.ShowGroupPanel = False
        Me.GridView2.OptionsView.ShowIndicator = False
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "参数"
        Me.GridColumn1.FieldName = "Para"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowEdit = False
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "值"
        Me.GridColumn2.FieldName = "Dataval"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        '
        'cbox3
        '
        Me.cbox3.EditValue = ""
        Me.cbox3.Location = New System.Drawing.Point(70, 113)
        Me.cbox3.Name = "cbox3"
        Me.cbox3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbox3.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbox3.Size = New System.Drawing.Size(171, 20)
        Me.cbox3.TabIndex = 5
        '
        'cbox2
        '
        Me.cbox2.EditValue = ""
        Me.cbox2.Location = New System.Drawing.Point(70, 74)
        Me.cbox2.Name = "cbox2"
        Me.cbox2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbox2.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbox2.Size = New System.Drawing.Size(171, 20)
        Me.cbox2.TabIndex = 4
        '
        'cbox1
        '
        Me.cbox1.EditValue = "常规模型"
        Me.cbox1.Location = New System.Drawing.Point(70, 35)
        Me.cbox1.Name = "cbox1"
        Me.cbox1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbox1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbox1.Size = New System.Drawing.Size(171, 20)
        Me.cbox1.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 116)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 14)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "族类型："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 77)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 14)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "族名称："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 14)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "族类别："
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GridControl1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.exportBtn)
        Me.SplitContainer2.Panel2.Controls.Add(Me.importBTn)
        Me.SplitContainer2.Panel2.Controls.Add(Me.applyBtn)
        Me.SplitContainer2.Panel2.Controls.Add(Me.importExcel)
        Me.SplitContainer2.Panel2.Controls.Add(Me.delbtn)
        Me.SplitContainer2.Panel2.Controls.Add(Me.addbtn)
        Me.SplitContainer2.Size = New System.Drawing.Size(686, 494)
        Me.SplitContainer2.SplitterDistance = 435
        Me.SplitContainer2.TabIndex = 6
        '
        'exportBtn
        '
        Me.exportBtn.Location = New System.Drawing.Point(276, 20)
        Me.exportBtn.Name = "exportBtn"
        Me.exportBtn.Size = New System.Drawing.Size(75, 23)
        Me.exportBtn.TabIndex = 9
        Me.exportBtn.Text = "导出数据"
        '
        'importBTn
        '
        Me.importBTn.Location = New System.Drawing.Point(186, 20)
        Me.importBTn.Name = "importBTn"
        Me.importBTn.Size = New System.Drawing.Size(75, 23)
        Me.importBTn.TabIndex = 8
        Me.importBTn.Text = "导入数据"
        '
        'applyBtn
        '
        Me.applyBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.applyBtn.Location = New System.Drawing.Point(599, 20)
        Me.applyBtn.Name = "applyBtn"
        Me.applyBtn.Size = New System.Drawing.Size(75, 23)
        Me.applyBtn.TabIndex = 7
        Me.applyBtn.Text = "生成模型"
        '
        'importExcel
        '
        Me.importExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.importExcel.Location = New System.Drawing.Point(507, 20)
        Me.importExcel.Name = "importExcel"
        Me.importExcel.Size = New System.Drawing.Size(75, 23)
        Me.importExcel.TabIndex = 6
        Me.importExcel.Text = "CAD数据"
        '
        'delbtn
        '
        Me.delbtn.Location = New System.Drawing.Point(96, 20)
        Me.delbtn.Name = "delbtn"
        Me.delbtn.Size = New System.Drawing.Size(75, 23)
        Me.delbtn.TabIndex = 5
        Me.delbtn.Text = "删除数据"
        '
        'addbtn
        '
        Me.addbtn.Location = New System.Drawing.Point(6, 20)
        Me.addbtn.Name = "addbtn"
        Me.addbtn.Size = New System.Drawing.Size(75, 23)
        Me.addbtn.TabIndex = 4
        Me.addbtn.Text = "添加数据"
        '
        'SubstructureForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(952, 494)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "SubstructureForm"
        Me.ShowIcon = False
        Me.Text = "桥梁"
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.GridControl2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbox3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbox2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbox1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Public WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Public WithEvents pipeName As DevExpress.XtraGrid.Columns.GridColumn
    Public WithEvents xcoord As DevExpress.XtraGrid.Columns.GridColumn
    Public WithEvents ycoord As DevExpress.XtraGrid.Columns.GridColumn
    Public WithEvents zcoord As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents cbox3 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cbox2 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cbox1 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents applyBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents importExcel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents delbtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents addbtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridControl2 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SimpleButton4 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents exportBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents importBTn As DevExpress.XtraEditors.SimpleButton
    Public WithEvents azimuth As DevExpress.XtraGrid.Columns.GridColumn
End Class
