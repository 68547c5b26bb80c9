<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CalcSetUserCtrl
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写释放以清理组件列表。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalcSetUserCtrl))
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Cmb大基坑开挖形式 = New System.Windows.Forms.ComboBox()
        Me.Cmb土壤类别 = New System.Windows.Forms.ComboBox()
        Me.Cmb坑槽开挖形式 = New System.Windows.Forms.ComboBox()
        Me.Cmb挖土机械 = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Cmb梁的计算方式 = New System.Windows.Forms.ComboBox()
        Me.Cmb外墙面是否满铺钢丝网 = New System.Windows.Forms.ComboBox()
        Me.Cmb是否计算钢丝网 = New System.Windows.Forms.ComboBox()
        Me.Txt属于砖墙面的砌体材料 = New System.Windows.Forms.TextBox()
        Me.Txt属于砼砌块墙面的砌体材料 = New System.Windows.Forms.TextBox()
        Me.txt钢丝网贴缝宽 = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txthntqd = New DevExpress.XtraEditors.TextEdit()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.txtbjcs = New DevExpress.XtraEditors.TextEdit()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.txtpj = New DevExpress.XtraEditors.TextEdit()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.txtxs = New DevExpress.XtraEditors.TextEdit()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GridControl2 = New DevExpress.XtraGrid.GridControl()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit5 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.txthntqd.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtbjcs.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtpj.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtxs.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.GridControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Size = New System.Drawing.Size(1026, 513)
        Me.SplitContainer2.SplitterDistance = 523
        Me.SplitContainer2.TabIndex = 1
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox3)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Size = New System.Drawing.Size(523, 513)
        Me.SplitContainer1.SplitterDistance = 296
        Me.SplitContainer1.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Cmb大基坑开挖形式)
        Me.GroupBox5.Controls.Add(Me.Cmb土壤类别)
        Me.GroupBox5.Controls.Add(Me.Cmb坑槽开挖形式)
        Me.GroupBox5.Controls.Add(Me.Cmb挖土机械)
        Me.GroupBox5.Controls.Add(Me.Label31)
        Me.GroupBox5.Controls.Add(Me.Label30)
        Me.GroupBox5.Controls.Add(Me.Label29)
        Me.GroupBox5.Controls.Add(Me.Label28)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox5.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(523, 296)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "土方施工"
        '
        'Cmb大基坑开挖形式
        '
        Me.Cmb大基坑开挖形式.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb大基坑开挖形式.FormattingEnabled = True
        Me.Cmb大基坑开挖形式.Items.AddRange(New Object() {"机械开挖", "机械头挖土", "人工挖土"})
        Me.Cmb大基坑开挖形式.Location = New System.Drawing.Point(203, 41)
        Me.Cmb大基坑开挖形式.Name = "Cmb大基坑开挖形式"
        Me.Cmb大基坑开挖形式.Size = New System.Drawing.Size(161, 20)
        Me.Cmb大基坑开挖形式.TabIndex = 12
        '
        'Cmb土壤类别
        '
        Me.Cmb土壤类别.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb土壤类别.FormattingEnabled = True
        Me.Cmb土壤类别.Items.AddRange(New Object() {"中型土", "三类土", "88定额三类土", "四类估", "一、二类土", "三类土（接触能）", "普通硬", "坚硬土", "中密卵石砾石"})
        Me.Cmb土壤类别.Location = New System.Drawing.Point(203, 74)
        Me.Cmb土壤类别.Name = "Cmb土壤类别"
        Me.Cmb土壤类别.Size = New System.Drawing.Size(161, 20)
        Me.Cmb土壤类别.TabIndex = 11
        '
        'Cmb坑槽开挖形式
        '
        Me.Cmb坑槽开挖形式.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb坑槽开挖形式.FormattingEnabled = True
        Me.Cmb坑槽开挖形式.Items.AddRange(New Object() {"机械开挖", "机械头挖土", "人工挖土"})
        Me.Cmb坑槽开挖形式.Location = New System.Drawing.Point(203, 107)
        Me.Cmb坑槽开挖形式.Name = "Cmb坑槽开挖形式"
        Me.Cmb坑槽开挖形式.Size = New System.Drawing.Size(161, 20)
        Me.Cmb坑槽开挖形式.TabIndex = 10
        '
        'Cmb挖土机械
        '
        Me.Cmb挖土机械.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb挖土机械.FormattingEnabled = True
        Me.Cmb挖土机械.Items.AddRange(New Object() {"松软土0.5m3", "一、二类土0.5m3", "三类土0.5m3", "四类土0.5m3"})
        Me.Cmb挖土机械.Location = New System.Drawing.Point(203, 140)
        Me.Cmb挖土机械.Name = "Cmb挖土机械"
        Me.Cmb挖土机械.Size = New System.Drawing.Size(161, 20)
        Me.Cmb挖土机械.TabIndex = 9
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(53, 44)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(101, 12)
        Me.Label31.TabIndex = 0
        Me.Label31.Text = "大基坑开挖形式："
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(50, 77)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(101, 12)
        Me.Label30.TabIndex = 0
        Me.Label30.Text = "土壤的类别为："
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(53, 110)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(89, 12)
        Me.Label29.TabIndex = 0
        Me.Label29.Text = "坑槽开挖形式："
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(65, 143)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(65, 12)
        Me.Label28.TabIndex = 0
        Me.Label28.Text = "挖土机械："
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Cmb梁的计算方式)
        Me.GroupBox3.Controls.Add(Me.Cmb外墙面是否满铺钢丝网)
        Me.GroupBox3.Controls.Add(Me.Cmb是否计算钢丝网)
        Me.GroupBox3.Controls.Add(Me.Txt属于砖墙面的砌体材料)
        Me.GroupBox3.Controls.Add(Me.Txt属于砼砌块墙面的砌体材料)
        Me.GroupBox3.Controls.Add(Me.txt钢丝网贴缝宽)
        Me.GroupBox3.Controls.Add(Me.Label24)
        Me.GroupBox3.Controls.Add(Me.Label23)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.Label21)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Location = New System.Drawing.Point(66, 70)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(400, 148)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "砌体工程"
        Me.GroupBox3.Visible = False
        '
        'Cmb梁的计算方式
        '
        Me.Cmb梁的计算方式.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb梁的计算方式.FormattingEnabled = True
        Me.Cmb梁的计算方式.Items.AddRange(New Object() {"按相应定额结构面", "按设计图纸体积算"})
        Me.Cmb梁的计算方式.Location = New System.Drawing.Point(212, 133)
        Me.Cmb梁的计算方式.Name = "Cmb梁的计算方式"
        Me.Cmb梁的计算方式.Size = New System.Drawing.Size(198, 20)
        Me.Cmb梁的计算方式.TabIndex = 3
        '
        'Cmb外墙面是否满铺钢丝网
        '
        Me.Cmb外墙面是否满铺钢丝网.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb外墙面是否满铺钢丝网.FormattingEnabled = True
        Me.Cmb外墙面是否满铺钢丝网.Items.AddRange(New Object() {"是", "否"})
        Me.Cmb外墙面是否满铺钢丝网.Location = New System.Drawing.Point(212, 98)
        Me.Cmb外墙面是否满铺钢丝网.Name = "Cmb外墙面是否满铺钢丝网"
        Me.Cmb外墙面是否满铺钢丝网.Size = New System.Drawing.Size(198, 20)
        Me.Cmb外墙面是否满铺钢丝网.TabIndex = 2
        '
        'Cmb是否计算钢丝网
        '
        Me.Cmb是否计算钢丝网.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb是否计算钢丝网.FormattingEnabled = True
        Me.Cmb是否计算钢丝网.Items.AddRange(New Object() {"是", "否"})
        Me.Cmb是否计算钢丝网.Location = New System.Drawing.Point(212, 28)
        Me.Cmb是否计算钢丝网.Name = "Cmb是否计算钢丝网"
        Me.Cmb是否计算钢丝网.Size = New System.Drawing.Size(198, 20)
        Me.Cmb是否计算钢丝网.TabIndex = 0
        '
        'Txt属于砖墙面的砌体材料
        '
        Me.Txt属于砖墙面的砌体材料.Location = New System.Drawing.Point(212, 203)
        Me.Txt属于砖墙面的砌体材料.Name = "Txt属于砖墙面的砌体材料"
        Me.Txt属于砖墙面的砌体材料.Size = New System.Drawing.Size(198, 21)
        Me.Txt属于砖墙面的砌体材料.TabIndex = 5
        Me.Txt属于砖墙面的砌体材料.Text = "多孔砖"
        '
        'Txt属于砼砌块墙面的砌体材料
        '
        Me.Txt属于砼砌块墙面的砌体材料.Location = New System.Drawing.Point(212, 168)
        Me.Txt属于砼砌块墙面的砌体材料.Name = "Txt属于砼砌块墙面的砌体材料"
        Me.Txt属于砼砌块墙面的砌体材料.Size = New System.Drawing.Size(198, 21)
        Me.Txt属于砼砌块墙面的砌体材料.TabIndex = 4
        Me.Txt属于砼砌块墙面的砌体材料.Text = "加气混凝土砌块"
        '
        'txt钢丝网贴缝宽
        '
        Me.txt钢丝网贴缝宽.BackColor = System.Drawing.Color.White
        Me.txt钢丝网贴缝宽.Location = New System.Drawing.Point(212, 63)
        Me.txt钢丝网贴缝宽.Name = "txt钢丝网贴缝宽"
        Me.txt钢丝网贴缝宽.Size = New System.Drawing.Size(198, 21)
        Me.txt钢丝网贴缝宽.TabIndex = 1
        Me.txt钢丝网贴缝宽.Text = "100^200"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(24, 206)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(137, 12)
        Me.Label24.TabIndex = 0
        Me.Label24.Text = "属于砖墙面的砌体材料："
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(24, 171)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(161, 12)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "属于砼砌块墙面的砌体材料："
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(24, 136)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(89, 12)
        Me.Label22.TabIndex = 0
        Me.Label22.Text = "梁的计算方式："
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(24, 101)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(137, 12)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "外墙面是否满铺钢丝网："
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(24, 66)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(125, 12)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = "钢丝网的贴缝宽计算："
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(24, 31)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(125, 12)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "是否计算钢丝网："
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GridControl1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(523, 213)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "2、脚手架及费用"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(3, 17)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit1, Me.RepositoryItemTextEdit2, Me.RepositoryItemTextEdit3, Me.RepositoryItemTextEdit4})
        Me.GridControl1.Size = New System.Drawing.Size(517, 193)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "土壤类别"
        Me.GridColumn1.FieldName = "土壤类别"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.ReadOnly = True
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "定额系数"
        Me.GridColumn2.ColumnEdit = Me.RepositoryItemTextEdit1
        Me.GridColumn2.FieldName = "定额系数"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Mask.EditMask = "f1"
        Me.RepositoryItemTextEdit1.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "机械开挖"
        Me.GridColumn3.ColumnEdit = Me.RepositoryItemTextEdit2
        Me.GridColumn3.FieldName = "机械开挖"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 2
        '
        'RepositoryItemTextEdit2
        '
        Me.RepositoryItemTextEdit2.AutoHeight = False
        Me.RepositoryItemTextEdit2.Mask.EditMask = "f1"
        Me.RepositoryItemTextEdit2.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "铺设密度"
        Me.GridColumn4.ColumnEdit = Me.RepositoryItemTextEdit3
        Me.GridColumn4.FieldName = "铺设密度"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 3
        '
        'RepositoryItemTextEdit3
        '
        Me.RepositoryItemTextEdit3.AutoHeight = False
        Me.RepositoryItemTextEdit3.Mask.EditMask = "f1"
        Me.RepositoryItemTextEdit3.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.RepositoryItemTextEdit3.Name = "RepositoryItemTextEdit3"
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "离结构距离"
        Me.GridColumn5.ColumnEdit = Me.RepositoryItemTextEdit4
        Me.GridColumn5.FieldName = "离结构距离"
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 4
        '
        'RepositoryItemTextEdit4
        '
        Me.RepositoryItemTextEdit4.AutoHeight = False
        Me.RepositoryItemTextEdit4.Mask.EditMask = "f1"
        Me.RepositoryItemTextEdit4.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.RepositoryItemTextEdit4.Name = "RepositoryItemTextEdit4"
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.IsSplitterFixed = True
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.GroupBox4)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.GroupBox2)
        Me.SplitContainer3.Panel2.Controls.Add(Me.GroupBox6)
        Me.SplitContainer3.Size = New System.Drawing.Size(499, 513)
        Me.SplitContainer3.SplitterDistance = 296
        Me.SplitContainer3.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txthntqd)
        Me.GroupBox4.Controls.Add(Me.Label38)
        Me.GroupBox4.Controls.Add(Me.Label39)
        Me.GroupBox4.Controls.Add(Me.txtbjcs)
        Me.GroupBox4.Controls.Add(Me.Label40)
        Me.GroupBox4.Controls.Add(Me.txtpj)
        Me.GroupBox4.Controls.Add(Me.Label41)
        Me.GroupBox4.Controls.Add(Me.PictureBox1)
        Me.GroupBox4.Controls.Add(Me.txtxs)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(499, 296)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "大开挖附属"
        '
        'txthntqd
        '
        Me.txthntqd.EditValue = ""
        Me.txthntqd.Location = New System.Drawing.Point(232, 208)
        Me.txthntqd.Name = "txthntqd"
        Me.txthntqd.Properties.Mask.EditMask = "f1"
        Me.txthntqd.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.txthntqd.Size = New System.Drawing.Size(42, 20)
        Me.txthntqd.TabIndex = 33
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.ForeColor = System.Drawing.Color.Black
        Me.Label38.Location = New System.Drawing.Point(279, 244)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(71, 12)
        Me.Label38.TabIndex = 31
        Me.Label38.Text = "计入增量为"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.ForeColor = System.Drawing.Color.Black
        Me.Label39.Location = New System.Drawing.Point(50, 211)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(173, 12)
        Me.Label39.TabIndex = 27
        Me.Label39.Text = "边坡基坑内部工程量计入增量"
        '
        'txtbjcs
        '
        Me.txtbjcs.EditValue = "0.3"
        Me.txtbjcs.Location = New System.Drawing.Point(355, 208)
        Me.txtbjcs.Name = "txtbjcs"
        Me.txtbjcs.Properties.Mask.EditMask = "f1"
        Me.txtbjcs.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.txtbjcs.Size = New System.Drawing.Size(45, 20)
        Me.txtbjcs.TabIndex = 14
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.ForeColor = System.Drawing.Color.Black
        Me.Label40.Location = New System.Drawing.Point(32, 243)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(191, 12)
        Me.Label40.TabIndex = 29
        Me.Label40.Text = "基础设施采用放坡时，每坡面为"
        '
        'txtpj
        '
        Me.txtpj.EditValue = ".10"
        Me.txtpj.Location = New System.Drawing.Point(355, 239)
        Me.txtpj.Name = "txtpj"
        Me.txtpj.Properties.Mask.EditMask = "f1"
        Me.txtpj.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.txtpj.Size = New System.Drawing.Size(45, 20)
        Me.txtpj.TabIndex = 16
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.ForeColor = System.Drawing.Color.Black
        Me.Label41.Location = New System.Drawing.Point(280, 213)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(59, 12)
        Me.Label41.TabIndex = 32
        Me.Label41.Text = "，系数按"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(18, 33)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(379, 150)
        Me.PictureBox1.TabIndex = 26
        Me.PictureBox1.TabStop = False
        '
        'txtxs
        '
        Me.txtxs.EditValue = "1"
        Me.txtxs.Location = New System.Drawing.Point(232, 240)
        Me.txtxs.Name = "txtxs"
        Me.txtxs.Properties.Mask.EditMask = "f1"
        Me.txtxs.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.txtxs.Size = New System.Drawing.Size(42, 20)
        Me.txtxs.TabIndex = 15
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.GridControl2)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(499, 213)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "脚手架等费用"
        '
        'GridControl2
        '
        Me.GridControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl2.Location = New System.Drawing.Point(3, 17)
        Me.GridControl2.MainView = Me.GridView2
        Me.GridControl2.Name = "GridControl2"
        Me.GridControl2.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit5})
        Me.GridControl2.Size = New System.Drawing.Size(493, 193)
        Me.GridControl2.TabIndex = 1
        Me.GridControl2.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView2})
        '
        'GridView2
        '
        Me.GridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn6, Me.GridColumn7})
        Me.GridView2.GridControl = Me.GridControl2
        Me.GridView2.Name = "GridView2"
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = "Gridcolumn1"
        Me.GridColumn6.FieldName = "Gridcolumn1"
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.OptionsColumn.ReadOnly = True
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 0
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "Gridcolumn2"
        Me.GridColumn7.ColumnEdit = Me.RepositoryItemTextEdit5
        Me.GridColumn7.FieldName = "Gridcolumn2"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 1
        '
        'RepositoryItemTextEdit5
        '
        Me.RepositoryItemTextEdit5.AutoHeight = False
        Me.RepositoryItemTextEdit5.Mask.EditMask = "f1"
        Me.RepositoryItemTextEdit5.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.RepositoryItemTextEdit5.Name = "RepositoryItemTextEdit5"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.RadioButton3)
        Me.GroupBox6.Controls.Add(Me.RadioButton2)
        Me.GroupBox6.Controls.Add(Me.RadioButton1)
        Me.GroupBox6.Controls.Add(Me.DataGridView1)
        Me.GroupBox6.Location = New System.Drawing.Point(119, 23)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(437, 138)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(270, 12)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(131, 16)
        Me.RadioButton3.TabIndex = 1
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "脚手架等费用"
        Me.RadioButton3.UseVisualStyleBackColor = True
        Me.RadioButton3.Visible = False
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(141, 12)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(119, 16)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "2、脚手架及费用"
        Me.RadioButton2.UseVisualStyleBackColor = True
        Me.RadioButton2.Visible = False
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(0, 12)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(131, 16)
        Me.RadioButton1.TabIndex = 1
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "1、商品砼运输费用"
        Me.RadioButton1.UseVisualStyleBackColor = True
        Me.RadioButton1.Visible = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8})
        Me.DataGridView1.Location = New System.Drawing.Point(0, 34)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 23
        Me.DataGridView1.Size = New System.Drawing.Size(400, 95)
        Me.DataGridView1.TabIndex = 0
        Me.DataGridView1.Visible = False
        '
        'Column4
        '
        Me.Column4.HeaderText = "字段"
        Me.Column4.Name = "Column4"
        Me.Column4.Width = 80
        '
        'Column5
        '
        Me.Column5.HeaderText = "显示"
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 60
        '
        'Column6
        '
        Me.Column6.HeaderText = "砼运距(km)"
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 110
        '
        'Column7
        '
        Me.Column7.HeaderText = "定额系数"
        Me.Column7.Name = "Column7"
        Me.Column7.Width = 110
        '
        'Column8
        '
        Me.Column8.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column8.HeaderText = "初步确定"
        Me.Column8.Name = "Column8"
        '
        'CalcSetUserCtrl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.SplitContainer2)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.Name = "CalcSetUserCtrl"
        Me.Size = New System.Drawing.Size(1026, 513)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.txthntqd.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtbjcs.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtpj.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtxs.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.GridControl2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents txtbjcs As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtpj As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label38 As Label
    Friend WithEvents txtxs As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label39 As Label
    Friend WithEvents Label40 As Label
    Friend WithEvents Label41 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Cmb梁的计算方式 As ComboBox
    Friend WithEvents Cmb外墙面是否满铺钢丝网 As ComboBox
    Friend WithEvents Cmb是否计算钢丝网 As ComboBox
    Friend WithEvents Txt属于砖墙面的砌体材料 As TextBox
    Friend WithEvents Txt属于砼砌块墙面的砌体材料 As TextBox
    Friend WithEvents txt钢丝网贴缝宽 As TextBox
    Friend WithEvents Label24 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewCheckBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewCheckBoxColumn
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Cmb大基坑开挖形式 As ComboBox
    Friend WithEvents Cmb土壤类别 As ComboBox
    Friend WithEvents Cmb坑槽开挖形式 As ComboBox
    Friend WithEvents Cmb挖土机械 As ComboBox
    Friend WithEvents Label31 As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents Label28 As Label
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents SplitContainer3 As SplitContainer
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents txthntqd As DevExpress.XtraEditors.TextEdit
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridControl2 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit4 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit5 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
End Class
