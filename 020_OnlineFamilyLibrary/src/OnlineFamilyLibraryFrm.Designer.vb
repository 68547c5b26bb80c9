<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OnlineFamilyLibraryFrm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OnlineFamilyLibraryFrm))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabEnterprise = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnResetFind = New System.Windows.Forms.Button()
        Me.btnFindName = New System.Windows.Forms.Button()
        Me.txtFindName = New System.Windows.Forms.TextBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tabcRootDirectory = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.tabPersonalCenter = New System.Windows.Forms.TabPage()
        Me.tabUser = New System.Windows.Forms.TabControl()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.uctlFamilyInfoList_My = New OnlineFamilyLibrary.UCtlFamilyInfoList()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnEditCategoryName = New DevExpress.XtraEditors.ButtonEdit()
        Me.cmbFiltrateState = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnSubmit = New System.Windows.Forms.Button()
        Me.btnUpdateClass = New System.Windows.Forms.Button()
        Me.btnUserDelete = New System.Windows.Forms.Button()
        Me.btnUplaod = New System.Windows.Forms.Button()
        Me.tabAudit = New System.Windows.Forms.TabPage()
        Me.uctlFamilyInfoList_Audit = New OnlineFamilyLibrary.UCtlFamilyInfoList()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnNoPass = New System.Windows.Forms.Button()
        Me.btnPass = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.UCtlTreeFamilyList1 = New OnlineFamilyLibrary.UCtlTreeFamilyList()
        Me.UCtlTreeFamilyList2 = New OnlineFamilyLibrary.UCtlTreeFamilyList()
        Me.UCtlTreeFamilyList3 = New OnlineFamilyLibrary.UCtlTreeFamilyList()
        Me.UCtlTreeFamilyList4 = New OnlineFamilyLibrary.UCtlTreeFamilyList()
        Me.UCtlTreeFamilyList5 = New OnlineFamilyLibrary.UCtlTreeFamilyList()
        Me.UCtlTreeFamilyList6 = New OnlineFamilyLibrary.UCtlTreeFamilyList()
        Me.TabControl1.SuspendLayout()
        Me.tabEnterprise.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabcRootDirectory.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.tabPersonalCenter.SuspendLayout()
        Me.tabUser.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.btnEditCategoryName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAudit.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.TabControl1.Controls.Add(Me.tabEnterprise)
        Me.TabControl1.Controls.Add(Me.tabPersonalCenter)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.ImageList = Me.ImageList1
        Me.TabControl1.ItemSize = New System.Drawing.Size(51, 61)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1264, 685)
        Me.TabControl1.TabIndex = 0
        '
        'tabEnterprise
        '
        Me.tabEnterprise.BackColor = System.Drawing.Color.White
        Me.tabEnterprise.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.tabEnterprise.Controls.Add(Me.Panel3)
        Me.tabEnterprise.Controls.Add(Me.Panel4)
        Me.tabEnterprise.Controls.Add(Me.tabcRootDirectory)
        Me.tabEnterprise.ImageKey = "企业1.png"
        Me.tabEnterprise.Location = New System.Drawing.Point(65, 4)
        Me.tabEnterprise.Name = "tabEnterprise"
        Me.tabEnterprise.Padding = New System.Windows.Forms.Padding(3)
        Me.tabEnterprise.Size = New System.Drawing.Size(1195, 677)
        Me.tabEnterprise.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnResetFind)
        Me.Panel3.Controls.Add(Me.btnFindName)
        Me.Panel3.Controls.Add(Me.txtFindName)
        Me.Panel3.Location = New System.Drawing.Point(954, 5)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(230, 22)
        Me.Panel3.TabIndex = 2
        '
        'btnResetFind
        '
        Me.btnResetFind.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnResetFind.Location = New System.Drawing.Point(177, 0)
        Me.btnResetFind.Name = "btnResetFind"
        Me.btnResetFind.Size = New System.Drawing.Size(50, 23)
        Me.btnResetFind.TabIndex = 3
        Me.btnResetFind.Text = "重置"
        Me.btnResetFind.UseVisualStyleBackColor = True
        '
        'btnFindName
        '
        Me.btnFindName.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnFindName.Location = New System.Drawing.Point(117, 0)
        Me.btnFindName.Name = "btnFindName"
        Me.btnFindName.Size = New System.Drawing.Size(54, 23)
        Me.btnFindName.TabIndex = 2
        Me.btnFindName.Text = "查找"
        Me.btnFindName.UseVisualStyleBackColor = True
        '
        'txtFindName
        '
        Me.txtFindName.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtFindName.Location = New System.Drawing.Point(3, 1)
        Me.txtFindName.Name = "txtFindName"
        Me.txtFindName.Size = New System.Drawing.Size(100, 21)
        Me.txtFindName.TabIndex = 1
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.Controls.Add(Me.PictureBox2)
        Me.Panel4.Controls.Add(Me.PropertyGrid1)
        Me.Panel4.Controls.Add(Me.PictureBox1)
        Me.Panel4.Controls.Add(Me.Label6)
        Me.Panel4.Controls.Add(Me.Label5)
        Me.Panel4.Controls.Add(Me.Label4)
        Me.Panel4.Location = New System.Drawing.Point(1194, -4)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(268, 685)
        Me.Panel4.TabIndex = 4
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = Global.OnlineFamilyLibrary.My.Resources.Resources.叉__3_
        Me.PictureBox2.Location = New System.Drawing.Point(244, 9)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(18, 18)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.CommandsVisibleIfAvailable = False
        Me.PropertyGrid1.HelpBackColor = System.Drawing.Color.White
        Me.PropertyGrid1.HelpVisible = False
        Me.PropertyGrid1.Location = New System.Drawing.Point(7, 212)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.Size = New System.Drawing.Size(256, 466)
        Me.PropertyGrid1.TabIndex = 0
        Me.PropertyGrid1.ToolbarVisible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(7, 63)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(256, 130)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 8
        Me.PictureBox1.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.Label6.Location = New System.Drawing.Point(46, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(49, 14)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Label6"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.Label5.Location = New System.Drawing.Point(3, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 14)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "分类："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.Label4.Location = New System.Drawing.Point(4, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 14)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Label4"
        '
        'tabcRootDirectory
        '
        Me.tabcRootDirectory.Controls.Add(Me.TabPage3)
        Me.tabcRootDirectory.Controls.Add(Me.TabPage4)
        Me.tabcRootDirectory.Controls.Add(Me.TabPage5)
        Me.tabcRootDirectory.Controls.Add(Me.TabPage6)
        Me.tabcRootDirectory.Controls.Add(Me.TabPage7)
        Me.tabcRootDirectory.Controls.Add(Me.TabPage8)
        Me.tabcRootDirectory.ItemSize = New System.Drawing.Size(60, 25)
        Me.tabcRootDirectory.Location = New System.Drawing.Point(3, 4)
        Me.tabcRootDirectory.Name = "tabcRootDirectory"
        Me.tabcRootDirectory.SelectedIndex = 0
        Me.tabcRootDirectory.Size = New System.Drawing.Size(1189, 671)
        Me.tabcRootDirectory.TabIndex = 5
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.UCtlTreeFamilyList1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 29)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1181, 638)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "建筑"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.UCtlTreeFamilyList2)
        Me.TabPage4.Location = New System.Drawing.Point(4, 29)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(1181, 638)
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "结构"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.UCtlTreeFamilyList3)
        Me.TabPage5.Location = New System.Drawing.Point(4, 29)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(1181, 638)
        Me.TabPage5.TabIndex = 2
        Me.TabPage5.Text = "给排水"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.UCtlTreeFamilyList4)
        Me.TabPage6.Location = New System.Drawing.Point(4, 29)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(1181, 638)
        Me.TabPage6.TabIndex = 3
        Me.TabPage6.Text = "暖通"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.UCtlTreeFamilyList5)
        Me.TabPage7.Location = New System.Drawing.Point(4, 29)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(1181, 638)
        Me.TabPage7.TabIndex = 4
        Me.TabPage7.Text = "电气"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.UCtlTreeFamilyList6)
        Me.TabPage8.Location = New System.Drawing.Point(4, 29)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(1181, 638)
        Me.TabPage8.TabIndex = 5
        Me.TabPage8.Text = "装配式"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'tabPersonalCenter
        '
        Me.tabPersonalCenter.Controls.Add(Me.tabUser)
        Me.tabPersonalCenter.ImageKey = "个人_2.png"
        Me.tabPersonalCenter.Location = New System.Drawing.Point(65, 4)
        Me.tabPersonalCenter.Name = "tabPersonalCenter"
        Me.tabPersonalCenter.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPersonalCenter.Size = New System.Drawing.Size(1465, 677)
        Me.tabPersonalCenter.TabIndex = 1
        Me.tabPersonalCenter.UseVisualStyleBackColor = True
        '
        'tabUser
        '
        Me.tabUser.Controls.Add(Me.TabPage9)
        Me.tabUser.Controls.Add(Me.tabAudit)
        Me.tabUser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabUser.ItemSize = New System.Drawing.Size(60, 25)
        Me.tabUser.Location = New System.Drawing.Point(3, 3)
        Me.tabUser.Name = "tabUser"
        Me.tabUser.SelectedIndex = 0
        Me.tabUser.Size = New System.Drawing.Size(1459, 671)
        Me.tabUser.TabIndex = 0
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.uctlFamilyInfoList_My)
        Me.TabPage9.Controls.Add(Me.Panel1)
        Me.TabPage9.Location = New System.Drawing.Point(4, 29)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage9.Size = New System.Drawing.Size(1451, 638)
        Me.TabPage9.TabIndex = 0
        Me.TabPage9.Text = "我的上传"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'uctlFamilyInfoList_My
        '
        Me.uctlFamilyInfoList_My.DataCount = 0
        Me.uctlFamilyInfoList_My.DataSource = Nothing
        Me.uctlFamilyInfoList_My.IsHidePageButton = False
        Me.uctlFamilyInfoList_My.Location = New System.Drawing.Point(6, 45)
        Me.uctlFamilyInfoList_My.Name = "uctlFamilyInfoList_My"
        Me.uctlFamilyInfoList_My.PageIndex = 1
        Me.uctlFamilyInfoList_My.PageSize = 6
        Me.uctlFamilyInfoList_My.Size = New System.Drawing.Size(1439, 587)
        Me.uctlFamilyInfoList_My.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.btnEditCategoryName)
        Me.Panel1.Controls.Add(Me.cmbFiltrateState)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.btnSubmit)
        Me.Panel1.Controls.Add(Me.btnUpdateClass)
        Me.Panel1.Controls.Add(Me.btnUserDelete)
        Me.Panel1.Controls.Add(Me.btnUplaod)
        Me.Panel1.Location = New System.Drawing.Point(1, 1)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1449, 38)
        Me.Panel1.TabIndex = 0
        '
        'btnEditCategoryName
        '
        Me.btnEditCategoryName.Location = New System.Drawing.Point(1043, 7)
        Me.btnEditCategoryName.Name = "btnEditCategoryName"
        Me.btnEditCategoryName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(2, DevExpress.XtraEditors.Controls.ButtonPredefines)), New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.btnEditCategoryName.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.btnEditCategoryName.Size = New System.Drawing.Size(115, 20)
        Me.btnEditCategoryName.TabIndex = 8
        '
        'cmbFiltrateState
        '
        Me.cmbFiltrateState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFiltrateState.FormattingEnabled = True
        Me.cmbFiltrateState.Items.AddRange(New Object() {"", "未提交", "待审核", "审核通过", "审核不通过"})
        Me.cmbFiltrateState.Location = New System.Drawing.Point(843, 9)
        Me.cmbFiltrateState.Name = "cmbFiltrateState"
        Me.cmbFiltrateState.Size = New System.Drawing.Size(121, 20)
        Me.cmbFiltrateState.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(982, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "专业类型："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(784, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "审批状态："
        '
        'btnSubmit
        '
        Me.btnSubmit.Location = New System.Drawing.Point(260, 7)
        Me.btnSubmit.Name = "btnSubmit"
        Me.btnSubmit.Size = New System.Drawing.Size(75, 23)
        Me.btnSubmit.TabIndex = 3
        Me.btnSubmit.Text = "提交审核"
        Me.btnSubmit.UseVisualStyleBackColor = True
        '
        'btnUpdateClass
        '
        Me.btnUpdateClass.Location = New System.Drawing.Point(179, 7)
        Me.btnUpdateClass.Name = "btnUpdateClass"
        Me.btnUpdateClass.Size = New System.Drawing.Size(75, 23)
        Me.btnUpdateClass.TabIndex = 2
        Me.btnUpdateClass.Text = "修改分类"
        Me.btnUpdateClass.UseVisualStyleBackColor = True
        '
        'btnUserDelete
        '
        Me.btnUserDelete.Location = New System.Drawing.Point(98, 7)
        Me.btnUserDelete.Name = "btnUserDelete"
        Me.btnUserDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnUserDelete.TabIndex = 1
        Me.btnUserDelete.Text = "删除"
        Me.btnUserDelete.UseVisualStyleBackColor = True
        '
        'btnUplaod
        '
        Me.btnUplaod.Location = New System.Drawing.Point(17, 7)
        Me.btnUplaod.Name = "btnUplaod"
        Me.btnUplaod.Size = New System.Drawing.Size(75, 23)
        Me.btnUplaod.TabIndex = 0
        Me.btnUplaod.Text = "上传"
        Me.btnUplaod.UseVisualStyleBackColor = True
        '
        'tabAudit
        '
        Me.tabAudit.Controls.Add(Me.uctlFamilyInfoList_Audit)
        Me.tabAudit.Controls.Add(Me.Panel2)
        Me.tabAudit.Location = New System.Drawing.Point(4, 29)
        Me.tabAudit.Name = "tabAudit"
        Me.tabAudit.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAudit.Size = New System.Drawing.Size(1451, 638)
        Me.tabAudit.TabIndex = 1
        Me.tabAudit.Text = "审核管理"
        Me.tabAudit.UseVisualStyleBackColor = True
        '
        'uctlFamilyInfoList_Audit
        '
        Me.uctlFamilyInfoList_Audit.DataCount = 0
        Me.uctlFamilyInfoList_Audit.DataSource = Nothing
        Me.uctlFamilyInfoList_Audit.IsHidePageButton = False
        Me.uctlFamilyInfoList_Audit.Location = New System.Drawing.Point(0, 37)
        Me.uctlFamilyInfoList_Audit.Name = "uctlFamilyInfoList_Audit"
        Me.uctlFamilyInfoList_Audit.PageIndex = 1
        Me.uctlFamilyInfoList_Audit.PageSize = 6
        Me.uctlFamilyInfoList_Audit.Size = New System.Drawing.Size(1450, 600)
        Me.uctlFamilyInfoList_Audit.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.btnDelete)
        Me.Panel2.Controls.Add(Me.btnNoPass)
        Me.Panel2.Controls.Add(Me.btnPass)
        Me.Panel2.Location = New System.Drawing.Point(1, 1)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1180, 38)
        Me.Panel2.TabIndex = 1
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(179, 7)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "删除"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnNoPass
        '
        Me.btnNoPass.Location = New System.Drawing.Point(98, 7)
        Me.btnNoPass.Name = "btnNoPass"
        Me.btnNoPass.Size = New System.Drawing.Size(75, 23)
        Me.btnNoPass.TabIndex = 1
        Me.btnNoPass.Text = "不通过"
        Me.btnNoPass.UseVisualStyleBackColor = True
        '
        'btnPass
        '
        Me.btnPass.Location = New System.Drawing.Point(17, 7)
        Me.btnPass.Name = "btnPass"
        Me.btnPass.Size = New System.Drawing.Size(75, 23)
        Me.btnPass.TabIndex = 0
        Me.btnPass.Text = "通过"
        Me.btnPass.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "个人.png")
        Me.ImageList1.Images.SetKeyName(1, "企业.png")
        Me.ImageList1.Images.SetKeyName(2, "企业1.png")
        Me.ImageList1.Images.SetKeyName(3, "个人_2.png")
        '
        'UCtlTreeFamilyList1
        '
        Me.UCtlTreeFamilyList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UCtlTreeFamilyList1.FindName = ""
        Me.UCtlTreeFamilyList1.Location = New System.Drawing.Point(3, 3)
        Me.UCtlTreeFamilyList1.Name = "UCtlTreeFamilyList1"
        Me.UCtlTreeFamilyList1.RootDirectoryData = Nothing
        Me.UCtlTreeFamilyList1.Size = New System.Drawing.Size(1175, 632)
        Me.UCtlTreeFamilyList1.TabIndex = 0
        Me.UCtlTreeFamilyList1.TreeDirectoryData = Nothing
        '
        'UCtlTreeFamilyList2
        '
        Me.UCtlTreeFamilyList2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UCtlTreeFamilyList2.FindName = ""
        Me.UCtlTreeFamilyList2.Location = New System.Drawing.Point(3, 3)
        Me.UCtlTreeFamilyList2.Name = "UCtlTreeFamilyList2"
        Me.UCtlTreeFamilyList2.RootDirectoryData = Nothing
        Me.UCtlTreeFamilyList2.Size = New System.Drawing.Size(1175, 632)
        Me.UCtlTreeFamilyList2.TabIndex = 0
        Me.UCtlTreeFamilyList2.TreeDirectoryData = Nothing
        '
        'UCtlTreeFamilyList3
        '
        Me.UCtlTreeFamilyList3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UCtlTreeFamilyList3.FindName = ""
        Me.UCtlTreeFamilyList3.Location = New System.Drawing.Point(0, 0)
        Me.UCtlTreeFamilyList3.Name = "UCtlTreeFamilyList3"
        Me.UCtlTreeFamilyList3.RootDirectoryData = Nothing
        Me.UCtlTreeFamilyList3.Size = New System.Drawing.Size(1181, 638)
        Me.UCtlTreeFamilyList3.TabIndex = 0
        Me.UCtlTreeFamilyList3.TreeDirectoryData = Nothing
        '
        'UCtlTreeFamilyList4
        '
        Me.UCtlTreeFamilyList4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UCtlTreeFamilyList4.FindName = ""
        Me.UCtlTreeFamilyList4.Location = New System.Drawing.Point(0, 0)
        Me.UCtlTreeFamilyList4.Name = "UCtlTreeFamilyList4"
        Me.UCtlTreeFamilyList4.RootDirectoryData = Nothing
        Me.UCtlTreeFamilyList4.Size = New System.Drawing.Size(1181, 638)
        Me.UCtlTreeFamilyList4.TabIndex = 0
        Me.UCtlTreeFamilyList4.TreeDirectoryData = Nothing
        '
        'UCtlTreeFamilyList5
        '
        Me.UCtlTreeFamilyList5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UCtlTreeFamilyList5.FindName = ""
        Me.UCtlTreeFamilyList5.Location = New System.Drawing.Point(0, 0)
        Me.UCtlTreeFamilyList5.Name = "UCtlTreeFamilyList5"
        Me.UCtlTreeFamilyList5.RootDirectoryData = Nothing
        Me.UCtlTreeFamilyList5.Size = New System.Drawing.Size(1181, 638)
        Me.UCtlTreeFamilyList5.TabIndex = 0
        Me.UCtlTreeFamilyList5.TreeDirectoryData = Nothing
        '
        'UCtlTreeFamilyList6
        '
        Me.UCtlTreeFamilyList6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UCtlTreeFamilyList6.FindName = ""
        Me.UCtlTreeFamilyList6.Location = New System.Drawing.Point(0, 0)
        Me.UCtlTreeFamilyList6.Name = "UCtlTreeFamilyList6"
        Me.UCtlTreeFamilyList6.RootDirectoryData = Nothing
        Me.UCtlTreeFamilyList6.Size = New System.Drawing.Size(1181, 638)
        Me.UCtlTreeFamilyList6.TabIndex = 0
        Me.UCtlTreeFamilyList6.TreeDirectoryData = Nothing
        '
        'OnlineFamilyLibraryFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1264, 685)
        Me.Controls.Add(Me.TabControl1)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1550, 724)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1280, 724)
        Me.Name = "OnlineFamilyLibraryFrm"
        Me.ShowIcon = False
        Me.Text = "在线族库"
        Me.TabControl1.ResumeLayout(False)
        Me.tabEnterprise.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabcRootDirectory.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.tabPersonalCenter.ResumeLayout(False)
        Me.tabUser.ResumeLayout(False)
        Me.TabPage9.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.btnEditCategoryName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAudit.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabEnterprise As System.Windows.Forms.TabPage
    Friend WithEvents tabPersonalCenter As System.Windows.Forms.TabPage
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tabUser As System.Windows.Forms.TabControl
    Friend WithEvents TabPage9 As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnSubmit As System.Windows.Forms.Button
    Friend WithEvents btnUpdateClass As System.Windows.Forms.Button
    Friend WithEvents btnUserDelete As System.Windows.Forms.Button
    Friend WithEvents btnUplaod As System.Windows.Forms.Button
    Friend WithEvents tabAudit As System.Windows.Forms.TabPage
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnNoPass As System.Windows.Forms.Button
    Friend WithEvents btnPass As System.Windows.Forms.Button
    Friend WithEvents cmbFiltrateState As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnEditCategoryName As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnFindName As System.Windows.Forms.Button
    Friend WithEvents txtFindName As System.Windows.Forms.TextBox
    Friend WithEvents btnResetFind As System.Windows.Forms.Button
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents tabcRootDirectory As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents uctlFamilyInfoList_My As UCtlFamilyInfoList
    Friend WithEvents uctlFamilyInfoList_Audit As UCtlFamilyInfoList
    Friend WithEvents UCtlTreeFamilyList1 As UCtlTreeFamilyList
    Friend WithEvents UCtlTreeFamilyList2 As UCtlTreeFamilyList
    Friend WithEvents UCtlTreeFamilyList3 As UCtlTreeFamilyList
    Friend WithEvents UCtlTreeFamilyList4 As UCtlTreeFamilyList
    Friend WithEvents UCtlTreeFamilyList5 As UCtlTreeFamilyList
    Friend WithEvents UCtlTreeFamilyList6 As UCtlTreeFamilyList
End Class
