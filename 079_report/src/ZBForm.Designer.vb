<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZBForm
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle14 = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle17 = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle4 = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ZBForm))
        Me.GroupBoxZbName = New System.Windows.Forms.GroupBox()
        Me.grdZbName = New System.Windows.Forms.DataGridView()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BtnMovDown = New System.Windows.Forms.Button()
        Me.BtnMovUp = New System.Windows.Forms.Button()
        Me.BtnDel = New System.Windows.Forms.Button()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.GroupBoxZBGroup = New System.Windows.Forms.GroupBox()
        Me.BtnDelCountitem = New System.Windows.Forms.Button()
        Me.GrdCountiem = New System.Windows.Forms.DataGridView()
        Me.id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Order_id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gj_type = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.countitem = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ListCountitem = New System.Windows.Forms.ListBox()
        Me.ComboBoxCptType = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboClass = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GrdZBType = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GrpZbType = New System.Windows.Forms.GroupBox()
        Me.BtnIn = New System.Windows.Forms.Button()
        Me.BtnOut = New System.Windows.Forms.Button()
        Me.BtnCopy = New System.Windows.Forms.Button()
        Me.BtnMoveDown_type = New System.Windows.Forms.Button()
        Me.BtnMoveUp_type = New System.Windows.Forms.Button()
        Me.BtnDel_type = New System.Windows.Forms.Button()
        Me.BTnAdd_Type = New System.Windows.Forms.Button()
        Me.SplitLeft = New System.Windows.Forms.SplitContainer()
        Me.SplitRight = New System.Windows.Forms.SplitContainer()
        Me.SplitAll = New System.Windows.Forms.SplitContainer()
        Me.GroupBoxZbName.SuspendLayout()
        CType(Me.grdZbName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxZBGroup.SuspendLayout()
        CType(Me.GrdCountiem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.GrdZBType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpZbType.SuspendLayout()
        Me.SplitLeft.Panel1.SuspendLayout()
        Me.SplitLeft.Panel2.SuspendLayout()
        Me.SplitLeft.SuspendLayout()
        Me.SplitRight.Panel1.SuspendLayout()
        Me.SplitRight.Panel2.SuspendLayout()
        Me.SplitRight.SuspendLayout()
        Me.SplitAll.Panel1.SuspendLayout()
        Me.SplitAll.Panel2.SuspendLayout()
        Me.SplitAll.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxZbName
        '
        Me.GroupBoxZbName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBoxZbName.Controls.Add(Me.grdZbName)
        Me.GroupBoxZbName.Controls.Add(Me.BtnMovDown)
        Me.GroupBoxZbName.Controls.Add(Me.BtnMovUp)
        Me.GroupBoxZbName.Controls.Add(Me.BtnDel)
        Me.GroupBoxZbName.Controls.Add(Me.BtnAdd)
        Me.GroupBoxZbName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.GroupBoxZbName.Location = New System.Drawing.Point(3, 12)
        Me.GroupBoxZbName.Name = "GroupBoxZbName"
        Me.GroupBoxZbName.Size = New System.Drawing.Size(346, 625)
        Me.GroupBoxZbName.TabIndex = 0
        Me.GroupBoxZbName.TabStop = False
        Me.GroupBoxZbName.Text = "参考值范围："
        '
        'grdZbName
        '
        Me.grdZbName.AllowUserToAddRows = False
        Me.grdZbName.AllowUserToResizeRows = False
        Me.grdZbName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grdZbName.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdZbName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdZbName.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.ControlDarkDark
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdZbName.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grdZbName.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdZbName.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.Column10, Me.Column1, Me.Column3, Me.DataGridViewTextBoxColumn7})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdZbName.DefaultCellStyle = DataGridViewCellStyle2
        Me.grdZbName.Location = New System.Drawing.Point(6, 20)
        Me.grdZbName.Name = "grdZbName"
        Me.grdZbName.RowHeadersVisible = False
        Me.grdZbName.RowTemplate.Height = 23
        Me.grdZbName.Size = New System.Drawing.Size(334, 568)
        Me.grdZbName.TabIndex = 26
        '
        'Column2
        '
        Me.Column2.HeaderText = "id"
        Me.Column2.Name = "Column2"
        Me.Column2.Visible = False
        '
        'Column10
        '
        Me.Column10.HeaderText = "排序"
        Me.Column10.Name = "Column10"
        Me.Column10.Visible = False
        '
        'Column1
        '
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle14
        Me.Column1.HeaderText = "汇总指标名称"
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column1.Width = 130
        '
        'Column3
        '
        Me.Column3.HeaderText = "最小值"
        Me.Column3.Name = "Column3"
        Me.Column3.Width = 80
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "最大值"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Width = 80
        '
        'BtnMovDown
        '
        Me.BtnMovDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnMovDown.Location = New System.Drawing.Point(253, 596)
        Me.BtnMovDown.Name = "BtnMovDown"
        Me.BtnMovDown.Size = New System.Drawing.Size(67, 23)
        Me.BtnMovDown.TabIndex = 23
        Me.BtnMovDown.Text = "下移"
        Me.BtnMovDown.UseVisualStyleBackColor = True
        '
        'BtnMovUp
        '
        Me.BtnMovUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnMovUp.Location = New System.Drawing.Point(168, 596)
        Me.BtnMovUp.Name = "BtnMovUp"
        Me.BtnMovUp.Size = New System.Drawing.Size(79, 23)
        Me.BtnMovUp.TabIndex = 22
        Me.BtnMovUp.Text = "上移"
        Me.BtnMovUp.UseVisualStyleBackColor = True
        '
        'BtnDel
        '
        Me.BtnDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDel.Location = New System.Drawing.Point(87, 596)
        Me.BtnDel.Name = "BtnDel"
        Me.BtnDel.Size = New System.Drawing.Size(75, 23)
        Me.BtnDel.TabIndex = 21
        Me.BtnDel.Text = "删除"
        Me.BtnDel.UseVisualStyleBackColor = True
        '
        'BtnAdd
        '
        Me.BtnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAdd.Location = New System.Drawing.Point(6, 596)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(75, 23)
        Me.BtnAdd.TabIndex = 20
        Me.BtnAdd.Text = "增加"
        Me.BtnAdd.UseVisualStyleBackColor = True
        '
        'GroupBoxZBGroup
        '
        Me.GroupBoxZBGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBoxZBGroup.Controls.Add(Me.BtnDelCountitem)
        Me.GroupBoxZBGroup.Controls.Add(Me.GrdCountiem)
        Me.GroupBoxZBGroup.Location = New System.Drawing.Point(0, 12)
        Me.GroupBoxZBGroup.Name = "GroupBoxZBGroup"
        Me.GroupBoxZBGroup.Size = New System.Drawing.Size(382, 625)
        Me.GroupBoxZBGroup.TabIndex = 21
        Me.GroupBoxZBGroup.TabStop = False
        Me.GroupBoxZBGroup.Text = "汇总指标包含的构件及计算项目："
        '
        'BtnDelCountitem
        '
        Me.BtnDelCountitem.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelCountitem.Location = New System.Drawing.Point(6, 596)
        Me.BtnDelCountitem.Name = "BtnDelCountitem"
        Me.BtnDelCountitem.Size = New System.Drawing.Size(75, 23)
        Me.BtnDelCountitem.TabIndex = 23
        Me.BtnDelCountitem.Text = "删除"
        Me.BtnDelCountitem.UseVisualStyleBackColor = True
        '
        'GrdCountiem
        '
        Me.GrdCountiem.AllowUserToAddRows = False
        Me.GrdCountiem.AllowUserToResizeRows = False
        Me.GrdCountiem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GrdCountiem.BackgroundColor = System.Drawing.SystemColors.Window
        Me.GrdCountiem.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.GrdCountiem.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.ControlDarkDark
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GrdCountiem.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.GrdCountiem.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdCountiem.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.id, Me.Order_id, Me.Column4, Me.gj_type, Me.countitem})
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle16.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GrdCountiem.DefaultCellStyle = DataGridViewCellStyle16
        Me.GrdCountiem.Location = New System.Drawing.Point(6, 20)
        Me.GrdCountiem.Name = "GrdCountiem"
        Me.GrdCountiem.RowHeadersVisible = False
        Me.GrdCountiem.RowTemplate.Height = 23
        Me.GrdCountiem.Size = New System.Drawing.Size(370, 568)
        Me.GrdCountiem.TabIndex = 20
        '
        'id
        '
        Me.id.HeaderText = "id"
        Me.id.Name = "id"
        Me.id.Visible = False
        '
        'Order_id
        '
        Me.Order_id.HeaderText = "排序"
        Me.Order_id.Name = "Order_id"
        Me.Order_id.Visible = False
        '
        'Column4
        '
        Me.Column4.HeaderText = "指标项目id"
        Me.Column4.Name = "Column4"
        Me.Column4.Visible = False
        '
        'gj_type
        '
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.gj_type.DefaultCellStyle = DataGridViewCellStyle17
        Me.gj_type.HeaderText = "构件类型"
        Me.gj_type.Name = "gj_type"
        Me.gj_type.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.gj_type.Width = 150
        '
        'countitem
        '
        Me.countitem.HeaderText = "计算项目"
        Me.countitem.Name = "countitem"
        Me.countitem.Width = 250
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.ListCountitem)
        Me.Panel1.Controls.Add(Me.ComboBoxCptType)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.ComboClass)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(211, 637)
        Me.Panel1.TabIndex = 22
        '
        'ListCountitem
        '
        Me.ListCountitem.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListCountitem.FormattingEnabled = True
        Me.ListCountitem.ItemHeight = 12
        Me.ListCountitem.Location = New System.Drawing.Point(5, 114)
        Me.ListCountitem.Name = "ListCountitem"
        Me.ListCountitem.Size = New System.Drawing.Size(201, 508)
        Me.ListCountitem.TabIndex = 20
        '
        'ComboBoxCptType
        '
        Me.ComboBoxCptType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxCptType.FormattingEnabled = True
        Me.ComboBoxCptType.Location = New System.Drawing.Point(18, 28)
        Me.ComboBoxCptType.MaxDropDownItems = 9
        Me.ComboBoxCptType.Name = "ComboBoxCptType"
        Me.ComboBoxCptType.Size = New System.Drawing.Size(139, 20)
        Me.ComboBoxCptType.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "构件大类："
        '
        'ComboClass
        '
        Me.ComboClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboClass.FormattingEnabled = True
        Me.ComboClass.Location = New System.Drawing.Point(18, 67)
        Me.ComboClass.MaxDropDownItems = 9
        Me.ComboClass.Name = "ComboClass"
        Me.ComboClass.Size = New System.Drawing.Size(139, 20)
        Me.ComboClass.TabIndex = 17
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 99)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "计算项目："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "构件小类："
        '
        'GrdZBType
        '
        Me.GrdZBType.AllowUserToAddRows = False
        Me.GrdZBType.AllowUserToResizeRows = False
        Me.GrdZBType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GrdZBType.BackgroundColor = System.Drawing.SystemColors.Window
        Me.GrdZBType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.GrdZBType.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle18.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.ControlDarkDark
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GrdZBType.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.GrdZBType.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdZBType.ColumnHeadersVisible = False
        Me.GrdZBType.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GrdZBType.DefaultCellStyle = DataGridViewCellStyle3
        Me.GrdZBType.Location = New System.Drawing.Point(6, 20)
        Me.GrdZBType.Name = "GrdZBType"
        Me.GrdZBType.RowHeadersVisible = False
        Me.GrdZBType.RowTemplate.Height = 23
        Me.GrdZBType.Size = New System.Drawing.Size(172, 474)
        Me.GrdZBType.TabIndex = 26
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "id"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Visible = False
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "排序"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Visible = False
        '
        'DataGridViewTextBoxColumn6
        '
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridViewTextBoxColumn6.HeaderText = "name"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn6.Width = 200
        '
        'GrpZbType
        '
        Me.GrpZbType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GrpZbType.Controls.Add(Me.BtnIn)
        Me.GrpZbType.Controls.Add(Me.BtnOut)
        Me.GrpZbType.Controls.Add(Me.BtnCopy)
        Me.GrpZbType.Controls.Add(Me.BtnMoveDown_type)
        Me.GrpZbType.Controls.Add(Me.BtnMoveUp_type)
        Me.GrpZbType.Controls.Add(Me.GrdZBType)
        Me.GrpZbType.Controls.Add(Me.BtnDel_type)
        Me.GrpZbType.Controls.Add(Me.BTnAdd_Type)
        Me.GrpZbType.Location = New System.Drawing.Point(5, 12)
        Me.GrpZbType.Name = "GrpZbType"
        Me.GrpZbType.Size = New System.Drawing.Size(184, 619)
        Me.GrpZbType.TabIndex = 27
        Me.GrpZbType.TabStop = False
        Me.GrpZbType.Text = "项目类型："
        '
        'BtnIn
        '
        Me.BtnIn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnIn.Location = New System.Drawing.Point(103, 588)
        Me.BtnIn.Name = "BtnIn"
        Me.BtnIn.Size = New System.Drawing.Size(75, 24)
        Me.BtnIn.TabIndex = 32
        Me.BtnIn.Text = "导入"
        Me.BtnIn.UseVisualStyleBackColor = True
        '
        'BtnOut
        '
        Me.BtnOut.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnOut.Location = New System.Drawing.Point(6, 588)
        Me.BtnOut.Name = "BtnOut"
        Me.BtnOut.Size = New System.Drawing.Size(75, 24)
        Me.BtnOut.TabIndex = 31
        Me.BtnOut.Text = "导出"
        Me.BtnOut.UseVisualStyleBackColor = True
        '
        'BtnCopy
        '
        Me.BtnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnCopy.Location = New System.Drawing.Point(6, 558)
        Me.BtnCopy.Name = "BtnCopy"
        Me.BtnCopy.Size = New System.Drawing.Size(75, 24)
        Me.BtnCopy.TabIndex = 30
        Me.BtnCopy.Text = "复制"
        Me.BtnCopy.UseVisualStyleBackColor = True
        '
        'BtnMoveDown_type
        '
        Me.BtnMoveDown_type.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnMoveDown_type.Location = New System.Drawing.Point(103, 529)
        Me.BtnMoveDown_type.Name = "BtnMoveDown_type"
        Me.BtnMoveDown_type.Size = New System.Drawing.Size(75, 23)
        Me.BtnMoveDown_type.TabIndex = 29
        Me.BtnMoveDown_type.Text = "下移"
        Me.BtnMoveDown_type.UseVisualStyleBackColor = True
        '
        'BtnMoveUp_type
        '
        Me.BtnMoveUp_type.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnMoveUp_type.Location = New System.Drawing.Point(6, 529)
        Me.BtnMoveUp_type.Name = "BtnMoveUp_type"
        Me.BtnMoveUp_type.Size = New System.Drawing.Size(75, 23)
        Me.BtnMoveUp_type.TabIndex = 28
        Me.BtnMoveUp_type.Text = "上移"
        Me.BtnMoveUp_type.UseVisualStyleBackColor = True
        '
        'BtnDel_type
        '
        Me.BtnDel_type.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDel_type.Location = New System.Drawing.Point(103, 500)
        Me.BtnDel_type.Name = "BtnDel_type"
        Me.BtnDel_type.Size = New System.Drawing.Size(75, 23)
        Me.BtnDel_type.TabIndex = 24
        Me.BtnDel_type.Text = "删除"
        Me.BtnDel_type.UseVisualStyleBackColor = True
        '
        'BTnAdd_Type
        '
        Me.BTnAdd_Type.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BTnAdd_Type.Location = New System.Drawing.Point(6, 500)
        Me.BTnAdd_Type.Name = "BTnAdd_Type"
        Me.BTnAdd_Type.Size = New System.Drawing.Size(75, 23)
        Me.BTnAdd_Type.TabIndex = 22
        Me.BTnAdd_Type.Text = "增加"
        Me.BTnAdd_Type.UseVisualStyleBackColor = True
        '
        'SplitLeft
        '
        Me.SplitLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitLeft.Location = New System.Drawing.Point(0, 0)
        Me.SplitLeft.Name = "SplitLeft"
        '
        'SplitLeft.Panel1
        '
        Me.SplitLeft.Panel1.Controls.Add(Me.GrpZbType)
        '
        'SplitLeft.Panel2
        '
        Me.SplitLeft.Panel2.Controls.Add(Me.GroupBoxZbName)
        Me.SplitLeft.Size = New System.Drawing.Size(550, 637)
        Me.SplitLeft.SplitterDistance = 192
        Me.SplitLeft.SplitterWidth = 6
        Me.SplitLeft.TabIndex = 23
        '
        'SplitRight
        '
        Me.SplitRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitRight.Location = New System.Drawing.Point(0, 0)
        Me.SplitRight.Name = "SplitRight"
        '
        'SplitRight.Panel1
        '
        Me.SplitRight.Panel1.Controls.Add(Me.GroupBoxZBGroup)
        '
        'SplitRight.Panel2
        '
        Me.SplitRight.Panel2.Controls.Add(Me.Panel1)
        Me.SplitRight.Size = New System.Drawing.Size(602, 637)
        Me.SplitRight.SplitterDistance = 385
        Me.SplitRight.SplitterWidth = 6
        Me.SplitRight.TabIndex = 24
        '
        'SplitAll
        '
        Me.SplitAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitAll.Location = New System.Drawing.Point(0, 0)
        Me.SplitAll.Name = "SplitAll"
        '
        'SplitAll.Panel1
        '
        Me.SplitAll.Panel1.Controls.Add(Me.SplitLeft)
        '
        'SplitAll.Panel2
        '
        Me.SplitAll.Panel2.Controls.Add(Me.SplitRight)
        Me.SplitAll.Size = New System.Drawing.Size(1158, 637)
        Me.SplitAll.SplitterDistance = 550
        Me.SplitAll.SplitterWidth = 6
        Me.SplitAll.TabIndex = 27
        '
        'ZBForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1158, 637)
        Me.Controls.Add(Me.SplitAll)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ZBForm"
        Me.ShowIcon = False
        Me.Text = "指标设置"
        Me.GroupBoxZbName.ResumeLayout(False)
        CType(Me.grdZbName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxZBGroup.ResumeLayout(False)
        CType(Me.GrdCountiem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.GrdZBType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpZbType.ResumeLayout(False)
        Me.SplitLeft.Panel1.ResumeLayout(False)
        Me.SplitLeft.Panel2.ResumeLayout(False)
        Me.SplitLeft.ResumeLayout(False)
        Me.SplitRight.Panel1.ResumeLayout(False)
        Me.SplitRight.Panel2.ResumeLayout(False)
        Me.SplitRight.ResumeLayout(False)
        Me.SplitAll.Panel1.ResumeLayout(False)
        Me.SplitAll.Panel2.ResumeLayout(False)
        Me.SplitAll.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBoxZbName As System.Windows.Forms.GroupBox
    Friend WithEvents BtnAdd As System.Windows.Forms.Button
    Friend WithEvents BtnMovDown As System.Windows.Forms.Button
    Friend WithEvents BtnMovUp As System.Windows.Forms.Button
    Friend WithEvents BtnDel As System.Windows.Forms.Button
    Friend WithEvents GroupBoxZBGroup As System.Windows.Forms.GroupBox
    Friend WithEvents GrdCountiem As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboClass As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxCptType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GrdZBType As System.Windows.Forms.DataGridView
    Friend WithEvents GrpZbType As System.Windows.Forms.GroupBox
    Friend WithEvents BtnDel_type As System.Windows.Forms.Button
    Friend WithEvents BTnAdd_Type As System.Windows.Forms.Button
    Friend WithEvents BtnMoveDown_type As System.Windows.Forms.Button
    Friend WithEvents BtnMoveUp_type As System.Windows.Forms.Button
    Friend WithEvents BtnDelCountitem As System.Windows.Forms.Button
    Friend WithEvents ListCountitem As System.Windows.Forms.ListBox
    Friend WithEvents id As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Order_id As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents gj_type As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents countitem As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grdZbName As System.Windows.Forms.DataGridView
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BtnCopy As System.Windows.Forms.Button
    Friend WithEvents BtnIn As System.Windows.Forms.Button
    Friend WithEvents BtnOut As System.Windows.Forms.Button
    Friend WithEvents SplitLeft As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitRight As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitAll As System.Windows.Forms.SplitContainer
End Class
