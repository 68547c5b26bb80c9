<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleSetFrm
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
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.属性名称 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CmbValue6 = New System.Windows.Forms.ComboBox()
        Me.CbmCalc6 = New System.Windows.Forms.ComboBox()
        Me.CmbProperName6 = New System.Windows.Forms.ComboBox()
        Me.CmbValue5 = New System.Windows.Forms.ComboBox()
        Me.CmbValue3 = New System.Windows.Forms.ComboBox()
        Me.CmbValue2 = New System.Windows.Forms.ComboBox()
        Me.CmbProperName3 = New System.Windows.Forms.ComboBox()
        Me.CmbProperName2 = New System.Windows.Forms.ComboBox()
        Me.CbmCalc3 = New System.Windows.Forms.ComboBox()
        Me.CbmCalc1 = New System.Windows.Forms.ComboBox()
        Me.CbmCalc5 = New System.Windows.Forms.ComboBox()
        Me.CmbProperName1 = New System.Windows.Forms.ComboBox()
        Me.CmbProperName5 = New System.Windows.Forms.ComboBox()
        Me.CmbValue1 = New System.Windows.Forms.ComboBox()
        Me.CmbValue4 = New System.Windows.Forms.ComboBox()
        Me.CbmCalc2 = New System.Windows.Forms.ComboBox()
        Me.CbmCalc4 = New System.Windows.Forms.ComboBox()
        Me.CmbProperName4 = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TextEdit1 = New DevExpress.XtraEditors.TextEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GridControl1)
        Me.GroupBox1.Location = New System.Drawing.Point(17, 15)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(179, 337)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "属性名称"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(3, 17)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(173, 317)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.Tag = "带参数"
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.属性名称})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.RowAutoHeight = True
        Me.GridView1.OptionsView.ShowColumnHeaders = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        '属性名称
        '
        Me.属性名称.Caption = "属性名称"
        Me.属性名称.FieldName = "DisplayName"
        Me.属性名称.Name = "属性名称"
        Me.属性名称.Visible = True
        Me.属性名称.VisibleIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top _
            Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.CmbValue6)
        Me.GroupBox2.Controls.Add(Me.CbmCalc6)
        Me.GroupBox2.Controls.Add(Me.CmbProperName6)
        Me.GroupBox2.Controls.Add(Me.CmbValue5)
        Me.GroupBox2.Controls.Add(Me.CmbValue3)
        Me.GroupBox2.Controls.Add(Me.CmbValue2)
        Me.GroupBox2.Controls.Add(Me.CmbProperName3)
        Me.GroupBox2.Controls.Add(Me.CmbProperName2)
        Me.GroupBox2.Controls.Add(Me.CbmCalc3)
        Me.GroupBox2.Controls.Add(Me.CbmCalc1)
        Me.GroupBox2.Controls.Add(Me.CbmCalc5)
        Me.GroupBox2.Controls.Add(Me.CmbProperName1)
        Me.GroupBox2.Controls.Add(Me.CmbProperName5)
        Me.GroupBox2.Controls.Add(Me.CmbValue1)
        Me.GroupBox2.Controls.Add(Me.CmbValue4)
        Me.GroupBox2.Controls.Add(Me.CbmCalc2)
        Me.GroupBox2.Controls.Add(Me.CbmCalc4)
        Me.GroupBox2.Controls.Add(Me.CmbProperName4)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(265, 15)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(570, 334)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "属性设置"
        '
        'CmbValue6
        '
        Me.CmbValue6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmbValue6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbValue6.FormattingEnabled = True
        Me.CmbValue6.Location = New System.Drawing.Point(412, 38)
        Me.CmbValue6.Name = "CmbValue6"
        Me.CmbValue6.Size = New System.Drawing.Size(138, 20)
        Me.CmbValue6.TabIndex = 38
        Me.CmbValue6.Tag = "特殊设置"
        '
        'CbmCalc6
        '
        Me.CbmCalc6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CbmCalc6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbmCalc6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CbmCalc6.FormattingEnabled = True
        Me.CbmCalc6.Location = New System.Drawing.Point(253, 38)
        Me.CbmCalc6.Name = "CbmCalc6"
        Me.CbmCalc6.Size = New System.Drawing.Size(138, 20)
        Me.CbmCalc6.TabIndex = 37
        Me.CbmCalc6.Tag = "特殊设置"
        '
        'CmbProperName6
        '
        Me.CmbProperName6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmbProperName6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbProperName6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbProperName6.FormattingEnabled = True
        Me.CmbProperName6.Location = New System.Drawing.Point(94, 38)
        Me.CmbProperName6.Name = "CmbProperName6"
        Me.CmbProperName6.Size = New System.Drawing.Size(138, 20)
        Me.CmbProperName6.TabIndex = 36
        Me.CmbProperName6.Tag = "特殊设置"
        '
        'CmbValue5
        '
        Me.CmbValue5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmbValue5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbValue5.FormattingEnabled = True
        Me.CmbValue5.Location = New System.Drawing.Point(412, 91)
        Me.CmbValue5.Name = "CmbValue5"
        Me.CmbValue5.Size = New System.Drawing.Size(138, 20)
        Me.CmbValue5.TabIndex = 35
        Me.CmbValue5.Tag = "运算符"
        '
        'CmbValue3
        '
        Me.CmbValue3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmbValue3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbValue3.FormattingEnabled = True
        Me.CmbValue3.Location = New System.Drawing.Point(412, 139)
        Me.CmbValue3.Name = "CmbValue3"
        Me.CmbValue3.Size = New System.Drawing.Size(138, 20)
        Me.CmbValue3.TabIndex = 29
        Me.CmbValue3.Tag = "属性值"
        '
        'CmbValue2
        '
        Me.CmbValue2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmbValue2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbValue2.FormattingEnabled = True
        Me.CmbValue2.Location = New System.Drawing.Point(412, 188)
        Me.CmbValue2.Name = "CmbValue2"
        Me.CmbValue2.Size = New System.Drawing.Size(138, 20)
        Me.CmbValue2.TabIndex = 26
        Me.CmbValue2.Tag = "属性与属性值"
        '
        'CmbProperName3
        '
        Me.CmbProperName3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmbProperName3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbProperName3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbProperName3.FormattingEnabled = True
        Me.CmbProperName3.Location = New System.Drawing.Point(94, 139)
        Me.CmbProperName3.Name = "CmbProperName3"
        Me.CmbProperName3.Size = New System.Drawing.Size(138, 20)
        Me.CmbProperName3.TabIndex = 27
        Me.CmbProperName3.Tag = "属性值"
        '
        'CmbProperName2
        '
        Me.CmbProperName2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmbProperName2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbProperName2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbProperName2.FormattingEnabled = True
        Me.CmbProperName2.Location = New System.Drawing.Point(94, 188)
        Me.CmbProperName2.Name = "CmbProperName2"
        Me.CmbProperName2.Size = New System.Drawing.Size(138, 20)
        Me.CmbProperName2.TabIndex = 24
        Me.CmbProperName2.Tag = "属性与属性值"
        '
        'CbmCalc3
        '
        Me.CbmCalc3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CbmCalc3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbmCalc3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CbmCalc3.FormattingEnabled = True
        Me.CbmCalc3.Location = New System.Drawing.Point(253, 139)
        Me.CbmCalc3.Name = "CbmCalc3"
        Me.CbmCalc3.Size = New System.Drawing.Size(138, 20)
        Me.CbmCalc3.TabIndex = 28
        Me.CbmCalc3.Tag = "属性值"
        '
        'CbmCalc1
        '
        Me.CbmCalc1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CbmCalc1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbmCalc1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CbmCalc1.FormattingEnabled = True
        Me.CbmCalc1.Location = New System.Drawing.Point(253, 238)
        Me.CbmCalc1.Name = "CbmCalc1"
        Me.CbmCalc1.Size = New System.Drawing.Size(138, 20)
        Me.CbmCalc1.TabIndex = 1
        Me.CbmCalc1.Tag = "过滤项"
        '
        'CbmCalc5
        '
        Me.CbmCalc5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CbmCalc5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbmCalc5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CbmCalc5.FormattingEnabled = True
        Me.CbmCalc5.Location = New System.Drawing.Point(253, 91)
        Me.CbmCalc5.Name = "CbmCalc5"
        Me.CbmCalc5.Size = New System.Drawing.Size(138, 20)
        Me.CbmCalc5.TabIndex = 34
        Me.CbmCalc5.Tag = "运算符"
        '
        'CmbProperName1
        '
        Me.CmbProperName1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmbProperName1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbProperName1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbProperName1.FormattingEnabled = True
        Me.CmbProperName1.Location = New System.Drawing.Point(94, 238)
        Me.CmbProperName1.Name = "CmbProperName1"
        Me.CmbProperName1.Size = New System.Drawing.Size(138, 20)
        Me.CmbProperName1.TabIndex = 0
        Me.CmbProperName1.Tag = "过滤项"
        '
        'CmbProperName5
        '
        Me.CmbProperName5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmbProperName5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbProperName5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbProperName5.FormattingEnabled = True
        Me.CmbProperName5.Location = New System.Drawing.Point(94, 91)
        Me.CmbProperName5.Name = "CmbProperName5"
        Me.CmbProperName5.Size = New System.Drawing.Size(138, 20)
        Me.CmbProperName5.TabIndex = 33
        Me.CmbProperName5.Tag = "运算符"
        '
        'CmbValue1
        '
        Me.CmbValue1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmbValue1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbValue1.FormattingEnabled = True
        Me.CmbValue1.Location = New System.Drawing.Point(412, 238)
        Me.CmbValue1.Name = "CmbValue1"
        Me.CmbValue1.Size = New System.Drawing.Size(138, 20)
        Me.CmbValue1.TabIndex = 2
        Me.CmbValue1.Tag = "过滤项"
        '
        'CmbValue4
        '
        Me.CmbValue4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmbValue4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbValue4.FormattingEnabled = True
        Me.CmbValue4.Location = New System.Drawing.Point(412, 288)
        Me.CmbValue4.Name = "CmbValue4"
        Me.CmbValue4.Size = New System.Drawing.Size(138, 20)
        Me.CmbValue4.TabIndex = 32
        Me.CmbValue4.Tag = "过滤连接符"
        '
        'CbmCalc2
        '
        Me.CbmCalc2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CbmCalc2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbmCalc2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CbmCalc2.FormattingEnabled = True
        Me.CbmCalc2.Location = New System.Drawing.Point(253, 188)
        Me.CbmCalc2.Name = "CbmCalc2"
        Me.CbmCalc2.Size = New System.Drawing.Size(138, 20)
        Me.CbmCalc2.TabIndex = 25
        Me.CbmCalc2.Tag = "属性与属性值"
        '
        'CbmCalc4
        '
        Me.CbmCalc4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CbmCalc4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbmCalc4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CbmCalc4.FormattingEnabled = True
        Me.CbmCalc4.Location = New System.Drawing.Point(253, 288)
        Me.CbmCalc4.Name = "CbmCalc4"
        Me.CbmCalc4.Size = New System.Drawing.Size(138, 20)
        Me.CbmCalc4.TabIndex = 31
        Me.CbmCalc4.Tag = "过滤连接符"
        '
        'CmbProperName4
        '
        Me.CmbProperName4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmbProperName4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbProperName4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbProperName4.FormattingEnabled = True
        Me.CmbProperName4.Location = New System.Drawing.Point(94, 288)
        Me.CmbProperName4.Name = "CmbProperName4"
        Me.CmbProperName4.Size = New System.Drawing.Size(138, 20)
        Me.CmbProperName4.TabIndex = 30
        Me.CmbProperName4.Tag = "过滤连接符"
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label7.Location = New System.Drawing.Point(56, 290)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(32, 20)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "："
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label6.Location = New System.Drawing.Point(56, 240)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 20)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "："
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.Location = New System.Drawing.Point(56, 190)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 20)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "："
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.Location = New System.Drawing.Point(56, 141)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 20)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "："
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(56, 91)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 20)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "："
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 20)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "基本运算符"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.TextEdit1)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.Button3)
        Me.GroupBox3.Controls.Add(Me.Button2)
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Location = New System.Drawing.Point(18, 358)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(822, 43)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        '
        'TextEdit1
        '
        Me.TextEdit1.Location = New System.Drawing.Point(52, 14)
        Me.TextEdit1.Name = "TextEdit1"
        Me.TextEdit1.Properties.NullValuePrompt = "输入关键字筛选"
        Me.TextEdit1.Size = New System.Drawing.Size(100, 20)
        Me.TextEdit1.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 20)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "过滤："
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.Location = New System.Drawing.Point(746, 13)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(61, 25)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "取消"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(677, 13)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(63, 25)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "清空"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(610, 13)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(63, 25)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "无过滤"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(212, 169)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(51, 25)
        Me.Button4.TabIndex = 3
        Me.Button4.Text = "---->"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'RuleSetFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(847, 411)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(863, 449)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(863, 449)
        Me.Name = "RuleSetFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "过滤规则设置"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents CmbValue6 As System.Windows.Forms.ComboBox
    Friend WithEvents CbmCalc6 As System.Windows.Forms.ComboBox
    Friend WithEvents CmbProperName6 As System.Windows.Forms.ComboBox
    Friend WithEvents CmbValue5 As System.Windows.Forms.ComboBox
    Friend WithEvents CbmCalc5 As System.Windows.Forms.ComboBox
    Friend WithEvents CmbProperName5 As System.Windows.Forms.ComboBox
    Friend WithEvents CmbValue4 As System.Windows.Forms.ComboBox
    Friend WithEvents CbmCalc4 As System.Windows.Forms.ComboBox
    Friend WithEvents CmbProperName4 As System.Windows.Forms.ComboBox
    Friend WithEvents CmbValue3 As System.Windows.Forms.ComboBox
    Friend WithEvents CbmCalc3 As System.Windows.Forms.ComboBox
    Friend WithEvents CmbProperName3 As System.Windows.Forms.ComboBox
    Friend WithEvents CmbValue2 As System.Windows.Forms.ComboBox
    Friend WithEvents CbmCalc2 As System.Windows.Forms.ComboBox
    Friend WithEvents CmbProperName2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CmbValue1 As System.Windows.Forms.ComboBox
    Friend WithEvents CbmCalc1 As System.Windows.Forms.ComboBox
    Friend WithEvents CmbProperName1 As System.Windows.Forms.ComboBox
    Friend WithEvents 属性名称 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextEdit1 As DevExpress.XtraEditors.TextEdit
End Class
