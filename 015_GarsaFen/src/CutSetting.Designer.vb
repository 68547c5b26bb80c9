<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CutSetting
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.TreeList1 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.NoAll = New DevExpress.XtraEditors.SimpleButton()
        Me.selAll = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.NoSelectAll = New DevExpress.XtraEditors.SimpleButton()
        Me.SelectAll = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl7 = New DevExpress.XtraEditors.GroupControl()
        Me.PictureEdit12 = New DevExpress.XtraEditors.PictureEdit()
        Me.C_qtwall_qtwall = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupControl6 = New DevExpress.XtraEditors.GroupControl()
        Me.PictureEdit5 = New DevExpress.XtraEditors.PictureEdit()
        Me.C_grider_qtwall = New DevExpress.XtraEditors.CheckEdit()
        Me.PictureEdit9 = New DevExpress.XtraEditors.PictureEdit()
        Me.C_grider_ban = New DevExpress.XtraEditors.CheckEdit()
        Me.PictureEdit11 = New DevExpress.XtraEditors.PictureEdit()
        Me.C_grider_grider = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupControl5 = New DevExpress.XtraEditors.GroupControl()
        Me.PictureEdit10 = New DevExpress.XtraEditors.PictureEdit()
        Me.C_ban_qtwall = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupControl4 = New DevExpress.XtraEditors.GroupControl()
        Me.PictureEdit6 = New DevExpress.XtraEditors.PictureEdit()
        Me.C_wall_qtwall = New DevExpress.XtraEditors.CheckEdit()
        Me.PictureEdit7 = New DevExpress.XtraEditors.PictureEdit()
        Me.C_wall_ban = New DevExpress.XtraEditors.CheckEdit()
        Me.PictureEdit8 = New DevExpress.XtraEditors.PictureEdit()
        Me.C_wall_grider = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupControl3 = New DevExpress.XtraEditors.GroupControl()
        Me.PictureEdit4 = New DevExpress.XtraEditors.PictureEdit()
        Me.C_col_qtwall = New DevExpress.XtraEditors.CheckEdit()
        Me.PictureEdit3 = New DevExpress.XtraEditors.PictureEdit()
        Me.C_col_ban = New DevExpress.XtraEditors.CheckEdit()
        Me.PictureEdit2 = New DevExpress.XtraEditors.PictureEdit()
        Me.C_col_grider = New DevExpress.XtraEditors.CheckEdit()
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        Me.C_col_wall = New DevExpress.XtraEditors.CheckEdit()
        Me.SimpleButton3 = New DevExpress.XtraEditors.SimpleButton()
        Me.Ok_btn = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.GroupControl7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl7.SuspendLayout()
        CType(Me.PictureEdit12.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C_qtwall_qtwall.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl6.SuspendLayout()
        CType(Me.PictureEdit5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C_grider_qtwall.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit9.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C_grider_ban.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit11.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C_grider_grider.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl5.SuspendLayout()
        CType(Me.PictureEdit10.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C_ban_qtwall.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl4.SuspendLayout()
        CType(Me.PictureEdit6.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C_wall_qtwall.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit7.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C_wall_ban.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit8.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C_wall_grider.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.PictureEdit4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C_col_qtwall.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C_col_ban.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C_col_grider.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C_col_wall.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 11)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SimpleButton3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Ok_btn)
        Me.SplitContainer1.Size = New System.Drawing.Size(664, 653)
        Me.SplitContainer1.SplitterDistance = 596
        Me.SplitContainer1.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupControl1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.GroupControl2)
        Me.SplitContainer2.Size = New System.Drawing.Size(664, 596)
        Me.SplitContainer2.SplitterDistance = 221
        Me.SplitContainer2.TabIndex = 0
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.SplitContainer3)
        Me.GroupControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl1.GroupStyle = DevExpress.Utils.GroupStyle.Title
        Me.GroupControl1.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(221, 596)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "标高选择"
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.IsSplitterFixed = True
        Me.SplitContainer3.Location = New System.Drawing.Point(2, 21)
        Me.SplitContainer3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.TreeList1)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.NoAll)
        Me.SplitContainer3.Panel2.Controls.Add(Me.selAll)
        Me.SplitContainer3.Size = New System.Drawing.Size(217, 573)
        Me.SplitContainer3.SplitterDistance = 508
        Me.SplitContainer3.TabIndex = 0
        '
        'TreeList1
        '
        Me.TreeList1.Appearance.FocusedCell.BackColor = System.Drawing.Color.DodgerBlue
        Me.TreeList1.Appearance.FocusedCell.Options.UseBackColor = True
        Me.TreeList1.Appearance.SelectedRow.BackColor = System.Drawing.Color.Blue
        Me.TreeList1.Appearance.SelectedRow.Options.UseBackColor = True
        Me.TreeList1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.TreeList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList1.Location = New System.Drawing.Point(0, 0)
        Me.TreeList1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TreeList1.Name = "TreeList1"
        Me.TreeList1.OptionsView.ShowCheckBoxes = True
        Me.TreeList1.OptionsView.ShowColumns = False
        Me.TreeList1.OptionsView.ShowHorzLines = False
        Me.TreeList1.OptionsView.ShowIndicator = False
        Me.TreeList1.OptionsView.ShowTreeLines = DevExpress.Utils.DefaultBoolean.[False]
        Me.TreeList1.Size = New System.Drawing.Size(217, 508)
        Me.TreeList1.TabIndex = 0
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.OptionsColumn.AllowEdit = False
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        Me.TreeListColumn1.Width = 74
        '
        'NoAll
        '
        Me.NoAll.Location = New System.Drawing.Point(127, 19)
        Me.NoAll.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.NoAll.Name = "NoAll"
        Me.NoAll.Size = New System.Drawing.Size(74, 23)
        Me.NoAll.TabIndex = 1
        Me.NoAll.Text = "全不选"
        '
        'selAll
        '
        Me.selAll.Location = New System.Drawing.Point(14, 19)
        Me.selAll.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.selAll.Name = "selAll"
        Me.selAll.Size = New System.Drawing.Size(74, 23)
        Me.selAll.TabIndex = 0
        Me.selAll.Text = "全选"
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.NoSelectAll)
        Me.GroupControl2.Controls.Add(Me.SelectAll)
        Me.GroupControl2.Controls.Add(Me.GroupControl7)
        Me.GroupControl2.Controls.Add(Me.GroupControl6)
        Me.GroupControl2.Controls.Add(Me.GroupControl5)
        Me.GroupControl2.Controls.Add(Me.GroupControl4)
        Me.GroupControl2.Controls.Add(Me.GroupControl3)
        Me.GroupControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl2.GroupStyle = DevExpress.Utils.GroupStyle.Title
        Me.GroupControl2.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(439, 596)
        Me.GroupControl2.TabIndex = 0
        Me.GroupControl2.Text = "连接方式"
        '
        'NoSelectAll
        '
        Me.NoSelectAll.Location = New System.Drawing.Point(353, 552)
        Me.NoSelectAll.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.NoSelectAll.Name = "NoSelectAll"
        Me.NoSelectAll.Size = New System.Drawing.Size(74, 23)
        Me.NoSelectAll.TabIndex = 7
        Me.NoSelectAll.Text = "全不选"
        '
        'SelectAll
        '
        Me.SelectAll.Location = New System.Drawing.Point(265, 552)
        Me.SelectAll.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SelectAll.Name = "SelectAll"
        Me.SelectAll.Size = New System.Drawing.Size(74, 23)
        Me.SelectAll.TabIndex = 6
        Me.SelectAll.Text = "全选"
        '
        'GroupControl7
        '
        Me.GroupControl7.Controls.Add(Me.PictureEdit12)
        Me.GroupControl7.Controls.Add(Me.C_qtwall_qtwall)
        Me.GroupControl7.GroupStyle = DevExpress.Utils.GroupStyle.Title
        Me.GroupControl7.Location = New System.Drawing.Point(335, 311)
        Me.GroupControl7.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupControl7.Name = "GroupControl7"
        Me.GroupControl7.Size = New System.Drawing.Size(92, 139)
        Me.GroupControl7.TabIndex = 4
        Me.GroupControl7.Tag = "建筑墙"
        Me.GroupControl7.Text = "建筑墙连接"
        '
        'PictureEdit12
        '
        Me.PictureEdit12.EditValue = Global.GarsaFen.My.Resources.Resources.墙切墙
        Me.PictureEdit12.Location = New System.Drawing.Point(5, 49)
        Me.PictureEdit12.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PictureEdit12.Name = "PictureEdit12"
        Me.PictureEdit12.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit12.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictureEdit12.Size = New System.Drawing.Size(80, 80)
        Me.PictureEdit12.TabIndex = 1
        '
        'C_qtwall_qtwall
        '
        Me.C_qtwall_qtwall.EditValue = True
        Me.C_qtwall_qtwall.Location = New System.Drawing.Point(5, 24)
        Me.C_qtwall_qtwall.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.C_qtwall_qtwall.Name = "C_qtwall_qtwall"
        Me.C_qtwall_qtwall.Properties.Caption = "建筑墙"
        Me.C_qtwall_qtwall.Size = New System.Drawing.Size(74, 19)
        Me.C_qtwall_qtwall.TabIndex = 0
        '
        'GroupControl6
        '
        Me.GroupControl6.Controls.Add(Me.PictureEdit5)
        Me.GroupControl6.Controls.Add(Me.C_grider_qtwall)
        Me.GroupControl6.Controls.Add(Me.PictureEdit9)
        Me.GroupControl6.Controls.Add(Me.C_grider_ban)
        Me.GroupControl6.Controls.Add(Me.PictureEdit11)
        Me.GroupControl6.Controls.Add(Me.C_grider_grider)
        Me.GroupControl6.GroupStyle = DevExpress.Utils.GroupStyle.Title
        Me.GroupControl6.Location = New System.Drawing.Point(5, 311)
        Me.GroupControl6.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupControl6.Name = "GroupControl6"
        Me.GroupControl6.Size = New System.Drawing.Size(317, 139)
        Me.GroupControl6.TabIndex = 3
        Me.GroupControl6.Tag = "梁"
        Me.GroupControl6.Text = "梁连接"
        '
        'PictureEdit5
        '
        Me.PictureEdit5.EditValue = Global.GarsaFen.My.Resources.Resources.梁切墙
        Me.PictureEdit5.Location = New System.Drawing.Point(230, 49)
        Me.PictureEdit5.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PictureEdit5.Name = "PictureEdit5"
        Me.PictureEdit5.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit5.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictureEdit5.Size = New System.Drawing.Size(80, 80)
        Me.PictureEdit5.TabIndex = 5
        '
        'C_grider_qtwall
        '
        Me.C_grider_qtwall.EditValue = True
        Me.C_grider_qtwall.Location = New System.Drawing.Point(230, 24)
        Me.C_grider_qtwall.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.C_grider_qtwall.Name = "C_grider_qtwall"
        Me.C_grider_qtwall.Properties.Caption = "建筑墙"
        Me.C_grider_qtwall.Size = New System.Drawing.Size(74, 19)
        Me.C_grider_qtwall.TabIndex = 4
        '
        'PictureEdit9
        '
        Me.PictureEdit9.EditValue = Global.GarsaFen.My.Resources.Resources.梁切板
        Me.PictureEdit9.Location = New System.Drawing.Point(116, 49)
        Me.PictureEdit9.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PictureEdit9.Name = "PictureEdit9"
        Me.PictureEdit9.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit9.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictureEdit9.Size = New System.Drawing.Size(80, 80)
        Me.PictureEdit9.TabIndex = 3
        '
        'C_grider_ban
        '
        Me.C_grider_ban.EditValue = True
        Me.C_grider_ban.Location = New System.Drawing.Point(116, 24)
        Me.C_grider_ban.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.C_grider_ban.Name = "C_grider_ban"
        Me.C_grider_ban.Properties.Caption = "板"
        Me.C_grider_ban.Size = New System.Drawing.Size(74, 19)
        Me.C_grider_ban.TabIndex = 2
        '
        'PictureEdit11
        '
        Me.PictureEdit11.EditValue = Global.GarsaFen.My.Resources.Resources.梁切梁
        Me.PictureEdit11.Location = New System.Drawing.Point(5, 49)
        Me.PictureEdit11.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PictureEdit11.Name = "PictureEdit11"
        Me.PictureEdit11.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit11.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictureEdit11.Size = New System.Drawing.Size(80, 80)
        Me.PictureEdit11.TabIndex = 1
        '
        'C_grider_grider
        '
        Me.C_grider_grider.EditValue = True
        Me.C_grider_grider.Location = New System.Drawing.Point(5, 24)
        Me.C_grider_grider.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.C_grider_grider.Name = "C_grider_grider"
        Me.C_grider_grider.Properties.Caption = "梁"
        Me.C_grider_grider.Size = New System.Drawing.Size(74, 19)
        Me.C_grider_grider.TabIndex = 0
        '
        'GroupControl5
        '
        Me.GroupControl5.Controls.Add(Me.PictureEdit10)
        Me.GroupControl5.Controls.Add(Me.C_ban_qtwall)
        Me.GroupControl5.GroupStyle = DevExpress.Utils.GroupStyle.Title
        Me.GroupControl5.Location = New System.Drawing.Point(335, 167)
        Me.GroupControl5.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupControl5.Name = "GroupControl5"
        Me.GroupControl5.Size = New System.Drawing.Size(92, 139)
        Me.GroupControl5.TabIndex = 2
        Me.GroupControl5.Tag = "板"
        Me.GroupControl5.Text = "板连接"
        '
        'PictureEdit10
        '
        Me.PictureEdit10.EditValue = Global.GarsaFen.My.Resources.Resources.板切墙
        Me.PictureEdit10.Location = New System.Drawing.Point(5, 49)
        Me.PictureEdit10.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PictureEdit10.Name = "PictureEdit10"
        Me.PictureEdit10.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit10.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictureEdit10.Size = New System.Drawing.Size(80, 80)
        Me.PictureEdit10.TabIndex = 1
        '
        'C_ban_qtwall
        '
        Me.C_ban_qtwall.EditValue = True
        Me.C_ban_qtwall.Location = New System.Drawing.Point(5, 24)
        Me.C_ban_qtwall.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.C_ban_qtwall.Name = "C_ban_qtwall"
        Me.C_ban_qtwall.Properties.Caption = "建筑墙"
        Me.C_ban_qtwall.Size = New System.Drawing.Size(74, 19)
        Me.C_ban_qtwall.TabIndex = 0
        '
        'GroupControl4
        '
        Me.GroupControl4.Controls.Add(Me.PictureEdit6)
        Me.GroupControl4.Controls.Add(Me.C_wall_qtwall)
        Me.GroupControl4.Controls.Add(Me.PictureEdit7)
        Me.GroupControl4.Controls.Add(Me.C_wall_ban)
        Me.GroupControl4.Controls.Add(Me.PictureEdit8)
        Me.GroupControl4.Controls.Add(Me.C_wall_grider)
        Me.GroupControl4.GroupStyle = DevExpress.Utils.GroupStyle.Title
        Me.GroupControl4.Location = New System.Drawing.Point(5, 167)
        Me.GroupControl4.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupControl4.Name = "GroupControl4"
        Me.GroupControl4.Size = New System.Drawing.Size(317, 139)
        Me.GroupControl4.TabIndex = 1
        Me.GroupControl4.Tag = "结构墙"
        Me.GroupControl4.Text = "结构墙连接"
        '
        'PictureEdit6
        '
        Me.PictureEdit6.EditValue = Global.GarsaFen.My.Resources.Resources.砼切墙
        Me.PictureEdit6.Location = New System.Drawing.Point(230, 49)
        Me.PictureEdit6.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PictureEdit6.Name = "PictureEdit6"
        Me.PictureEdit6.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit6.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictureEdit6.Size = New System.Drawing.Size(80, 80)
        Me.PictureEdit6.TabIndex = 5
        '
        'C_wall_qtwall
        '
        Me.C_wall_qtwall.EditValue = True
        Me.C_wall_qtwall.Location = New System.Drawing.Point(230, 24)
        Me.C_wall_qtwall.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.C_wall_qtwall.Name = "C_wall_qtwall"
        Me.C_wall_qtwall.Properties.Caption = "建筑墙"
        Me.C_wall_qtwall.Size = New System.Drawing.Size(74, 19)
        Me.C_wall_qtwall.TabIndex = 4
        '
        'PictureEdit7
        '
        Me.PictureEdit7.EditValue = Global.GarsaFen.My.Resources.Resources.砼切板
        Me.PictureEdit7.Location = New System.Drawing.Point(116, 49)
        Me.PictureEdit7.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PictureEdit7.Name = "PictureEdit7"
        Me.PictureEdit7.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit7.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictureEdit7.Size = New System.Drawing.Size(80, 80)
        Me.PictureEdit7.TabIndex = 3
        '
        'C_wall_ban
        '
        Me.C_wall_ban.EditValue = True
        Me.C_wall_ban.Location = New System.Drawing.Point(116, 24)
        Me.C_wall_ban.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.C_wall_ban.Name = "C_wall_ban"
        Me.C_wall_ban.Properties.Caption = "板"
        Me.C_wall_ban.Size = New System.Drawing.Size(74, 19)
        Me.C_wall_ban.TabIndex = 2
        '
        'PictureEdit8
        '
        Me.PictureEdit8.EditValue = Global.GarsaFen.My.Resources.Resources.砼切梁
        Me.PictureEdit8.Location = New System.Drawing.Point(5, 49)
        Me.PictureEdit8.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PictureEdit8.Name = "PictureEdit8"
        Me.PictureEdit8.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit8.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictureEdit8.Size = New System.Drawing.Size(80, 80)
        Me.PictureEdit8.TabIndex = 1
        '
        'C_wall_grider
        '
        Me.C_wall_grider.EditValue = True
        Me.C_wall_grider.Location = New System.Drawing.Point(5, 24)
        Me.C_wall_grider.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.C_wall_grider.Name = "C_wall_grider"
        Me.C_wall_grider.Properties.Caption = "梁"
        Me.C_wall_grider.Size = New System.Drawing.Size(74, 19)
        Me.C_wall_grider.TabIndex = 0
        '
        'GroupControl3
        '
        Me.GroupControl3.Controls.Add(Me.PictureEdit4)
        Me.GroupControl3.Controls.Add(Me.C_col_qtwall)
        Me.GroupControl3.Controls.Add(Me.PictureEdit3)
        Me.GroupControl3.Controls.Add(Me.C_col_ban)
        Me.GroupControl3.Controls.Add(Me.PictureEdit2)
        Me.GroupControl3.Controls.Add(Me.C_col_grider)
        Me.GroupControl3.Controls.Add(Me.PictureEdit1)
        Me.GroupControl3.Controls.Add(Me.C_col_wall)
        Me.GroupControl3.GroupStyle = DevExpress.Utils.GroupStyle.Title
        Me.GroupControl3.Location = New System.Drawing.Point(5, 24)
        Me.GroupControl3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupControl3.Name = "GroupControl3"
        Me.GroupControl3.Size = New System.Drawing.Size(422, 137)
        Me.GroupControl3.TabIndex = 0
        Me.GroupControl3.Tag = "柱"
        Me.GroupControl3.Text = "柱连接"
        '
        'PictureEdit4
        '
        Me.PictureEdit4.EditValue = Global.GarsaFen.My.Resources.Resources.柱切墙
        Me.PictureEdit4.Location = New System.Drawing.Point(337, 49)
        Me.PictureEdit4.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PictureEdit4.Name = "PictureEdit4"
        Me.PictureEdit4.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit4.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictureEdit4.Size = New System.Drawing.Size(80, 80)
        Me.PictureEdit4.TabIndex = 7
        '
        'C_col_qtwall
        '
        Me.C_col_qtwall.EditValue = True
        Me.C_col_qtwall.Location = New System.Drawing.Point(337, 24)
        Me.C_col_qtwall.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.C_col_qtwall.Name = "C_col_qtwall"
        Me.C_col_qtwall.Properties.Caption = "建筑墙"
        Me.C_col_qtwall.Size = New System.Drawing.Size(74, 19)
        Me.C_col_qtwall.TabIndex = 6
        '
        'PictureEdit3
        '
        Me.PictureEdit3.EditValue = Global.GarsaFen.My.Resources.Resources.柱切板
        Me.PictureEdit3.Location = New System.Drawing.Point(230, 49)
        Me.PictureEdit3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PictureEdit3.Name = "PictureEdit3"
        Me.PictureEdit3.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit3.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictureEdit3.Size = New System.Drawing.Size(80, 80)
        Me.PictureEdit3.TabIndex = 5
        '
        'C_col_ban
        '
        Me.C_col_ban.EditValue = True
        Me.C_col_ban.Location = New System.Drawing.Point(230, 24)
        Me.C_col_ban.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.C_col_ban.Name = "C_col_ban"
        Me.C_col_ban.Properties.Caption = "板"
        Me.C_col_ban.Size = New System.Drawing.Size(74, 19)
        Me.C_col_ban.TabIndex = 4
        '
        'PictureEdit2
        '
        Me.PictureEdit2.EditValue = Global.GarsaFen.My.Resources.Resources.柱切梁
        Me.PictureEdit2.Location = New System.Drawing.Point(116, 49)
        Me.PictureEdit2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PictureEdit2.Name = "PictureEdit2"
        Me.PictureEdit2.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit2.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictureEdit2.Size = New System.Drawing.Size(80, 80)
        Me.PictureEdit2.TabIndex = 3
        '
        'C_col_grider
        '
        Me.C_col_grider.EditValue = True
        Me.C_col_grider.Location = New System.Drawing.Point(116, 24)
        Me.C_col_grider.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.C_col_grider.Name = "C_col_grider"
        Me.C_col_grider.Properties.Caption = "梁"
        Me.C_col_grider.Size = New System.Drawing.Size(74, 19)
        Me.C_col_grider.TabIndex = 2
        '
        'PictureEdit1
        '
        Me.PictureEdit1.EditValue = Global.GarsaFen.My.Resources.Resources.柱切砼墙
        Me.PictureEdit1.Location = New System.Drawing.Point(5, 49)
        Me.PictureEdit1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PictureEdit1.Name = "PictureEdit1"
        Me.PictureEdit1.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit1.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictureEdit1.Size = New System.Drawing.Size(80, 80)
        Me.PictureEdit1.TabIndex = 1
        '
        'C_col_wall
        '
        Me.C_col_wall.EditValue = True
        Me.C_col_wall.Location = New System.Drawing.Point(5, 24)
        Me.C_col_wall.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.C_col_wall.Name = "C_col_wall"
        Me.C_col_wall.Properties.Caption = "结构墙"
        Me.C_col_wall.Size = New System.Drawing.Size(74, 19)
        Me.C_col_wall.TabIndex = 0
        '
        'SimpleButton3
        '
        Me.SimpleButton3.Location = New System.Drawing.Point(577, 13)
        Me.SimpleButton3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SimpleButton3.Name = "SimpleButton3"
        Me.SimpleButton3.Size = New System.Drawing.Size(74, 23)
        Me.SimpleButton3.TabIndex = 3
        Me.SimpleButton3.Text = "取消"
        '
        'Ok_btn
        '
        Me.Ok_btn.Location = New System.Drawing.Point(490, 13)
        Me.Ok_btn.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Ok_btn.Name = "Ok_btn"
        Me.Ok_btn.Size = New System.Drawing.Size(74, 23)
        Me.Ok_btn.TabIndex = 2
        Me.Ok_btn.Text = "确定"
        '
        'CutSetting
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(664, 664)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CutSetting"
        Me.Padding = New System.Windows.Forms.Padding(0, 11, 0, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "一键连接"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        CType(Me.GroupControl7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl7.ResumeLayout(False)
        CType(Me.PictureEdit12.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C_qtwall_qtwall.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl6.ResumeLayout(False)
        CType(Me.PictureEdit5.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C_grider_qtwall.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit9.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C_grider_ban.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit11.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C_grider_grider.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl5.ResumeLayout(False)
        CType(Me.PictureEdit10.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C_ban_qtwall.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl4.ResumeLayout(False)
        CType(Me.PictureEdit6.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C_wall_qtwall.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit7.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C_wall_ban.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit8.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C_wall_grider.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl3.ResumeLayout(False)
        CType(Me.PictureEdit4.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C_col_qtwall.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C_col_ban.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C_col_grider.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C_col_wall.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents TreeList1 As DevExpress.XtraTreeList.TreeList
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents NoAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents selAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents SimpleButton3 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Ok_btn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents C_col_wall As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents PictureEdit4 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents C_col_qtwall As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents PictureEdit3 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents C_col_ban As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents PictureEdit2 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents C_col_grider As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GroupControl7 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents PictureEdit12 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents C_qtwall_qtwall As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GroupControl6 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents PictureEdit5 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents C_grider_qtwall As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents PictureEdit9 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents C_grider_ban As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents PictureEdit11 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents C_grider_grider As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GroupControl5 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents PictureEdit10 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents C_ban_qtwall As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GroupControl4 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents PictureEdit6 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents C_wall_qtwall As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents PictureEdit7 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents C_wall_ban As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents PictureEdit8 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents C_wall_grider As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents NoSelectAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SelectAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
