Partial Class ChaKanForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ColumnHeader2 As System.Windows.Forms.ColumnHeader
        Dim ColumnHeader1 As System.Windows.Forms.ColumnHeader
        Dim ColumnHeader73 As System.Windows.Forms.ColumnHeader
        Dim ColumnHeader78 As System.Windows.Forms.ColumnHeader
        Dim TreeListViewItemCollectionComparer1 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChaKanForm))
        Dim TreeListViewItemCollectionComparer2 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer
        Dim TreeListViewItemCollectionComparer3 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer
        Dim TreeListViewItemCollectionComparer4 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer
        Dim TreeListViewItemCollectionComparer5 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer
        Dim TreeListViewItemCollectionComparer6 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer
        Dim TreeListViewItemCollectionComparer7 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer
        Dim TreeListViewItemCollectionComparer8 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer
        Dim TreeListViewItemCollectionComparer9 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer
        Dim TreeListViewItemCollectionComparer10 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer
        Dim TreeListViewItemCollectionComparer11 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer
        Dim TreeListViewItemCollectionComparer12 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer
        Dim TreeListViewItemCollectionComparer13 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer
        Dim TreeListViewItemCollectionComparer14 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer
        Dim TreeListViewItemCollectionComparer15 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer
        Dim TreeListViewItemCollectionComparer16 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer
        Me.TabZong = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TreeGJFormula = New System.Windows.Forms.TreeListView
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader83 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader84 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader85 = New System.Windows.Forms.ColumnHeader
        Me.ContextMenuflag = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.标记ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.取消标记ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TreeGouJian = New System.Windows.Forms.TreeView
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.PanelFb = New System.Windows.Forms.Panel
        Me.BtnDeJJ = New System.Windows.Forms.Button
        Me.BtnFbQdDe = New System.Windows.Forms.Button
        Me.BtnFBQd = New System.Windows.Forms.Button
        Me.GRBFbqd = New System.Windows.Forms.GroupBox
        Me.TabFbFormula = New System.Windows.Forms.TabControl
        Me.FBqd = New System.Windows.Forms.TabPage
        Me.TreeFbQdFormula = New System.Windows.Forms.TreeListView
        Me.ColumnHeader48 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.FbQdDe = New System.Windows.Forms.TabPage
        Me.TreeFbDeFormual = New System.Windows.Forms.TreeListView
        Me.ColumnHeader49 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader
        Me.FBdejj = New System.Windows.Forms.TabPage
        Me.TreeDEJJ = New System.Windows.Forms.TreeListView
        Me.ColumnHeader50 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader14 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader15 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader16 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader17 = New System.Windows.Forms.ColumnHeader
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GRBCS = New System.Windows.Forms.GroupBox
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.BTnCsDeJJ = New System.Windows.Forms.Button
        Me.BtnCsQdDe = New System.Windows.Forms.Button
        Me.BtnCsQd = New System.Windows.Forms.Button
        Me.TabControCuos = New System.Windows.Forms.TabControl
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.TreeCsqd = New System.Windows.Forms.TreeListView
        Me.ColumnHeader51 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader18 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader19 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader20 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader21 = New System.Windows.Forms.ColumnHeader
        Me.TabPage9 = New System.Windows.Forms.TabPage
        Me.TreeCSqdde = New System.Windows.Forms.TreeListView
        Me.ColumnHeader52 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader22 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader23 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader24 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader25 = New System.Windows.Forms.ColumnHeader
        Me.TabPage10 = New System.Windows.Forms.TabPage
        Me.TreeCSJJ = New System.Windows.Forms.TreeListView
        Me.ColumnHeader53 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader26 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader27 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader28 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader29 = New System.Windows.Forms.ColumnHeader
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.GRBDorletor = New System.Windows.Forms.GroupBox
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.Btn_out_Results = New System.Windows.Forms.Button
        Me.Btncsde = New System.Windows.Forms.Button
        Me.Btnfbde = New System.Windows.Forms.Button
        Me.BtnCsQdDeDORLETOR = New System.Windows.Forms.Button
        Me.BtnCsQdDORLETOR = New System.Windows.Forms.Button
        Me.BtnFbQdDeDORLETOR = New System.Windows.Forms.Button
        Me.BtnFbQdDORLETOR = New System.Windows.Forms.Button
        Me.TabDORLETOR = New System.Windows.Forms.TabControl
        Me.FBQdResult = New System.Windows.Forms.TabPage
        Me.TreeqdResult = New System.Windows.Forms.TreeListView
        Me.ColumnHeader57 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader30 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader31 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader32 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader33 = New System.Windows.Forms.ColumnHeader
        Me.FBNoDe = New System.Windows.Forms.TabPage
        Me.TreeQdDeResult = New System.Windows.Forms.TreeListView
        Me.ColumnHeader56 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader34 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader35 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader36 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader37 = New System.Windows.Forms.ColumnHeader
        Me.CSNoDe = New System.Windows.Forms.TabPage
        Me.TreeCSQdResult = New System.Windows.Forms.TreeListView
        Me.ColumnHeader54 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader38 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader39 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader40 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader41 = New System.Windows.Forms.ColumnHeader
        Me.CSHaveDe = New System.Windows.Forms.TabPage
        Me.TreeCSQdDeResults = New System.Windows.Forms.TreeListView
        Me.ColumnHeader55 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader42 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader43 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader44 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader45 = New System.Windows.Forms.ColumnHeader
        Me.DEResult = New System.Windows.Forms.TabPage
        Me.TreeFBde = New System.Windows.Forms.TreeListView
        Me.ColumnHeader58 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader59 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader60 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader61 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader62 = New System.Windows.Forms.ColumnHeader
        Me.CSDeResult = New System.Windows.Forms.TabPage
        Me.TreeCSDe = New System.Windows.Forms.TreeListView
        Me.ColumnHeader68 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader69 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader70 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader71 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader72 = New System.Windows.Forms.ColumnHeader
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.TreeZsFormula = New System.Windows.Forms.TreeListView
        Me.ColumnHeader74 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader75 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader76 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader77 = New System.Windows.Forms.ColumnHeader
        Me.TreeViewZS = New System.Windows.Forms.TreeView
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.TreeListViewMCD = New System.Windows.Forms.TreeListView
        Me.ColumnHeader79 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader80 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader81 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader82 = New System.Windows.Forms.ColumnHeader
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.TreeMCD = New System.Windows.Forms.TreeView
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.TreeListZb = New System.Windows.Forms.TreeListView
        Me.ColumnHeader88 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader89 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader90 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader91 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader92 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader93 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader94 = New System.Windows.Forms.ColumnHeader
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.TextBoxJZMJ = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.BtnYesLook = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ComboBoxType = New System.Windows.Forms.ComboBox
        Me.BtnSetType = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.CheckGridCom = New System.Windows.Forms.CheckBox
        Me.CheckFloor = New System.Windows.Forms.CheckBox
        Me.BtnSetFloor = New System.Windows.Forms.Button
        Me.BtnFirst = New System.Windows.Forms.Button
        Me.CheckZero = New System.Windows.Forms.CheckBox
        Me.CheckFs = New System.Windows.Forms.CheckBox
        Me.CheckTz = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.BtnOpen = New System.Windows.Forms.Button
        Me.BtnClose = New System.Windows.Forms.Button
        Me.BtnItemClose = New System.Windows.Forms.Button
        Me.BtnItemExpand = New System.Windows.Forms.Button
        Me.BtnColse = New System.Windows.Forms.Button
        Me.BtnExpand = New System.Windows.Forms.Button
        Me.BtnReadreport = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ColumnHeader63 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader64 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader65 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader66 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader67 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader86 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader87 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader46 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader47 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader95 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader96 = New System.Windows.Forms.ColumnHeader
        ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        ColumnHeader73 = New System.Windows.Forms.ColumnHeader
        ColumnHeader78 = New System.Windows.Forms.ColumnHeader
        ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.TabZong.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ContextMenuflag.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.PanelFb.SuspendLayout()
        Me.TabFbFormula.SuspendLayout()
        Me.FBqd.SuspendLayout()
        Me.FbQdDe.SuspendLayout()
        Me.FBdejj.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.TabControCuos.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.TabDORLETOR.SuspendLayout()
        Me.FBQdResult.SuspendLayout()
        Me.FBNoDe.SuspendLayout()
        Me.CSNoDe.SuspendLayout()
        Me.CSHaveDe.SuspendLayout()
        Me.DEResult.SuspendLayout()
        Me.CSDeResult.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ColumnHeader2
        '
        ColumnHeader2.Text = "序号"
        '
        'ColumnHeader73
        '
        ColumnHeader73.Text = "序号"
        ColumnHeader73.Width = 100
        '
        'ColumnHeader78
        '
        ColumnHeader78.Text = "序号"
        '
        'ColumnHeader1
        '
        ColumnHeader1.Text = "序号"
        '
        'TabZong
        '
        Me.TabZong.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabZong.Controls.Add(Me.TabPage1)
        Me.TabZong.Controls.Add(Me.TabPage2)
        Me.TabZong.Controls.Add(Me.TabPage3)
        Me.TabZong.Controls.Add(Me.TabPage4)
        Me.TabZong.Controls.Add(Me.TabPage5)
        Me.TabZong.Controls.Add(Me.TabPage6)
        Me.TabZong.Controls.Add(Me.TabPage7)
        Me.TabZong.Location = New System.Drawing.Point(3, 33)
        Me.TabZong.Multiline = True
        Me.TabZong.Name = "TabZong"
        Me.TabZong.SelectedIndex = 0
        Me.TabZong.Size = New System.Drawing.Size(1257, 525)
        Me.TabZong.TabIndex = 4
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Controls.Add(Me.TreeGouJian)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1249, 499)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "按构件显示"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.TreeGJFormula)
        Me.Panel1.Location = New System.Drawing.Point(199, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1515, 499)
        Me.Panel1.TabIndex = 1
        '
        'TreeGJFormula
        '
        Me.TreeGJFormula.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.TreeGJFormula.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.TreeGJFormula.AutoArrange = False
        Me.TreeGJFormula.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader83, Me.ColumnHeader84, Me.ColumnHeader85})
        TreeListViewItemCollectionComparer1.Column = 0
        TreeListViewItemCollectionComparer1.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeGJFormula.Comparer = TreeListViewItemCollectionComparer1
        Me.TreeGJFormula.ContextMenuStrip = Me.ContextMenuflag
        Me.TreeGJFormula.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeGJFormula.GridLines = True
        Me.TreeGJFormula.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeGJFormula.Location = New System.Drawing.Point(0, 0)
        Me.TreeGJFormula.Name = "TreeGJFormula"
        Me.TreeGJFormula.Size = New System.Drawing.Size(1515, 499)
        Me.TreeGJFormula.SmallImageList = Me.ImageList1
        Me.TreeGJFormula.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeGJFormula.TabIndex = 1
        Me.TreeGJFormula.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "项目名称/构件位置"
        Me.ColumnHeader3.Width = 200
        '
        'ColumnHeader83
        '
        Me.ColumnHeader83.Text = "单位"
        Me.ColumnHeader83.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader83.Width = 50
        '
        'ColumnHeader84
        '
        Me.ColumnHeader84.Text = "工程量"
        Me.ColumnHeader84.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader84.Width = 100
        '
        'ColumnHeader85
        '
        Me.ColumnHeader85.Text = "计算式子"
        Me.ColumnHeader85.Width = 700
        '
        'ContextMenuflag
        '
        Me.ContextMenuflag.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.标记ToolStripMenuItem, Me.取消标记ToolStripMenuItem})
        Me.ContextMenuflag.Name = "ContextMenuflag"
        Me.ContextMenuflag.Size = New System.Drawing.Size(125, 48)
        '
        '标记ToolStripMenuItem
        '
        Me.标记ToolStripMenuItem.Name = "标记ToolStripMenuItem"
        Me.标记ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.标记ToolStripMenuItem.Text = "标记"
        '
        '取消标记ToolStripMenuItem
        '
        Me.取消标记ToolStripMenuItem.Name = "取消标记ToolStripMenuItem"
        Me.取消标记ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.取消标记ToolStripMenuItem.Text = "取消标记"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "OPENFOLD.ICO")
        Me.ImageList1.Images.SetKeyName(1, "525FLOP1.ICO")
        Me.ImageList1.Images.SetKeyName(2, "CLSDFOLD.ICO")
        '
        'TreeGouJian
        '
        Me.TreeGouJian.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.TreeGouJian.Location = New System.Drawing.Point(0, 0)
        Me.TreeGouJian.Name = "TreeGouJian"
        Me.TreeGouJian.Size = New System.Drawing.Size(193, 499)
        Me.TreeGouJian.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Panel3)
        Me.TabPage2.Controls.Add(Me.GRBFbqd)
        Me.TabPage2.Controls.Add(Me.TabFbFormula)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1249, 499)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "分部分项清单计算式"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.Panel3.Controls.Add(Me.PanelFb)
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(131, 494)
        Me.Panel3.TabIndex = 4
        '
        'PanelFb
        '
        Me.PanelFb.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.PanelFb.Controls.Add(Me.BtnDeJJ)
        Me.PanelFb.Controls.Add(Me.BtnFbQdDe)
        Me.PanelFb.Controls.Add(Me.BtnFBQd)
        Me.PanelFb.Location = New System.Drawing.Point(0, 3)
        Me.PanelFb.Name = "PanelFb"
        Me.PanelFb.Size = New System.Drawing.Size(128, 491)
        Me.PanelFb.TabIndex = 3
        '
        'BtnDeJJ
        '
        Me.BtnDeJJ.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnDeJJ.Location = New System.Drawing.Point(0, 46)
        Me.BtnDeJJ.Name = "BtnDeJJ"
        Me.BtnDeJJ.Size = New System.Drawing.Size(128, 23)
        Me.BtnDeJJ.TabIndex = 5
        Me.BtnDeJJ.Text = "定额计价模式"
        Me.BtnDeJJ.UseVisualStyleBackColor = True
        '
        'BtnFbQdDe
        '
        Me.BtnFbQdDe.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnFbQdDe.Location = New System.Drawing.Point(0, 23)
        Me.BtnFbQdDe.Name = "BtnFbQdDe"
        Me.BtnFbQdDe.Size = New System.Drawing.Size(128, 23)
        Me.BtnFbQdDe.TabIndex = 4
        Me.BtnFbQdDe.Text = "清单与定额"
        Me.BtnFbQdDe.UseVisualStyleBackColor = True
        '
        'BtnFBQd
        '
        Me.BtnFBQd.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnFBQd.Location = New System.Drawing.Point(0, 0)
        Me.BtnFBQd.Name = "BtnFBQd"
        Me.BtnFBQd.Size = New System.Drawing.Size(128, 23)
        Me.BtnFBQd.TabIndex = 3
        Me.BtnFBQd.Text = "清单"
        Me.BtnFBQd.UseVisualStyleBackColor = True
        '
        'GRBFbqd
        '
        Me.GRBFbqd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GRBFbqd.ForeColor = System.Drawing.SystemColors.InfoText
        Me.GRBFbqd.Location = New System.Drawing.Point(137, 6)
        Me.GRBFbqd.Name = "GRBFbqd"
        Me.GRBFbqd.Size = New System.Drawing.Size(1162, 23)
        Me.GRBFbqd.TabIndex = 3
        Me.GRBFbqd.TabStop = False
        Me.GRBFbqd.Text = "分部清单计算式子"
        '
        'TabFbFormula
        '
        Me.TabFbFormula.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabFbFormula.Controls.Add(Me.FBqd)
        Me.TabFbFormula.Controls.Add(Me.FbQdDe)
        Me.TabFbFormula.Controls.Add(Me.FBdejj)
        Me.TabFbFormula.Location = New System.Drawing.Point(137, 6)
        Me.TabFbFormula.Name = "TabFbFormula"
        Me.TabFbFormula.SelectedIndex = 0
        Me.TabFbFormula.Size = New System.Drawing.Size(1162, 494)
        Me.TabFbFormula.TabIndex = 0
        '
        'FBqd
        '
        Me.FBqd.Controls.Add(Me.TreeFbQdFormula)
        Me.FBqd.Location = New System.Drawing.Point(4, 22)
        Me.FBqd.Name = "FBqd"
        Me.FBqd.Padding = New System.Windows.Forms.Padding(3)
        Me.FBqd.Size = New System.Drawing.Size(1154, 468)
        Me.FBqd.TabIndex = 0
        Me.FBqd.Text = "清单"
        Me.FBqd.UseVisualStyleBackColor = True
        '
        'TreeFbQdFormula
        '
        Me.TreeFbQdFormula.AllowColumnReorder = True
        Me.TreeFbQdFormula.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader48, Me.ColumnHeader6, Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10})
        TreeListViewItemCollectionComparer2.Column = 0
        TreeListViewItemCollectionComparer2.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeFbQdFormula.Comparer = TreeListViewItemCollectionComparer2
        Me.TreeFbQdFormula.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeFbQdFormula.GridLines = True
        Me.TreeFbQdFormula.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeFbQdFormula.Location = New System.Drawing.Point(3, 3)
        Me.TreeFbQdFormula.Name = "TreeFbQdFormula"
        Me.TreeFbQdFormula.Size = New System.Drawing.Size(1148, 462)
        Me.TreeFbQdFormula.SmallImageList = Me.ImageList1
        Me.TreeFbQdFormula.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeFbQdFormula.TabIndex = 2
        Me.TreeFbQdFormula.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader48
        '
        Me.ColumnHeader48.Text = "序号"
        Me.ColumnHeader48.Width = 100
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "项目名称/构件位置"
        Me.ColumnHeader6.Width = 200
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "单位"
        Me.ColumnHeader8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader8.Width = 50
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "工程量"
        Me.ColumnHeader9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader9.Width = 100
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "计算式"
        Me.ColumnHeader10.Width = 700
        '
        'FbQdDe
        '
        Me.FbQdDe.Controls.Add(Me.TreeFbDeFormual)
        Me.FbQdDe.Location = New System.Drawing.Point(4, 22)
        Me.FbQdDe.Name = "FbQdDe"
        Me.FbQdDe.Padding = New System.Windows.Forms.Padding(3)
        Me.FbQdDe.Size = New System.Drawing.Size(1154, 468)
        Me.FbQdDe.TabIndex = 1
        Me.FbQdDe.Text = "清单与定额"
        Me.FbQdDe.UseVisualStyleBackColor = True
        '
        'TreeFbDeFormual
        '
        Me.TreeFbDeFormual.AllowColumnReorder = True
        Me.TreeFbDeFormual.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader49, Me.ColumnHeader7, Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader13})
        TreeListViewItemCollectionComparer3.Column = 0
        TreeListViewItemCollectionComparer3.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeFbDeFormual.Comparer = TreeListViewItemCollectionComparer3
        Me.TreeFbDeFormual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeFbDeFormual.GridLines = True
        Me.TreeFbDeFormual.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeFbDeFormual.Location = New System.Drawing.Point(3, 3)
        Me.TreeFbDeFormual.Name = "TreeFbDeFormual"
        Me.TreeFbDeFormual.Size = New System.Drawing.Size(1148, 462)
        Me.TreeFbDeFormual.SmallImageList = Me.ImageList1
        Me.TreeFbDeFormual.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeFbDeFormual.TabIndex = 3
        Me.TreeFbDeFormual.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader49
        '
        Me.ColumnHeader49.Text = "序号"
        Me.ColumnHeader49.Width = 100
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "项目名称/构件位置"
        Me.ColumnHeader7.Width = 200
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "单位"
        Me.ColumnHeader11.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader11.Width = 50
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "工程量"
        Me.ColumnHeader12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader12.Width = 100
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "计算式"
        Me.ColumnHeader13.Width = 700
        '
        'FBdejj
        '
        Me.FBdejj.Controls.Add(Me.TreeDEJJ)
        Me.FBdejj.Location = New System.Drawing.Point(4, 22)
        Me.FBdejj.Name = "FBdejj"
        Me.FBdejj.Size = New System.Drawing.Size(1154, 468)
        Me.FBdejj.TabIndex = 2
        Me.FBdejj.Text = "定额计价模式"
        Me.FBdejj.UseVisualStyleBackColor = True
        '
        'TreeDEJJ
        '
        Me.TreeDEJJ.AllowColumnReorder = True
        Me.TreeDEJJ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TreeDEJJ.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader50, Me.ColumnHeader14, Me.ColumnHeader15, Me.ColumnHeader16, Me.ColumnHeader17})
        TreeListViewItemCollectionComparer4.Column = 0
        TreeListViewItemCollectionComparer4.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeDEJJ.Comparer = TreeListViewItemCollectionComparer4
        Me.TreeDEJJ.GridLines = True
        Me.TreeDEJJ.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeDEJJ.Location = New System.Drawing.Point(4, 3)
        Me.TreeDEJJ.Name = "TreeDEJJ"
        Me.TreeDEJJ.Size = New System.Drawing.Size(1148, 462)
        Me.TreeDEJJ.SmallImageList = Me.ImageList1
        Me.TreeDEJJ.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeDEJJ.TabIndex = 1
        Me.TreeDEJJ.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader50
        '
        Me.ColumnHeader50.Text = "序号"
        Me.ColumnHeader50.Width = 100
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "项目名称/构件位置"
        Me.ColumnHeader14.Width = 200
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Text = "单位"
        Me.ColumnHeader15.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader15.Width = 50
        '
        'ColumnHeader16
        '
        Me.ColumnHeader16.Text = "工程量"
        Me.ColumnHeader16.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader16.Width = 100
        '
        'ColumnHeader17
        '
        Me.ColumnHeader17.Text = "计算式"
        Me.ColumnHeader17.Width = 700
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GRBCS)
        Me.TabPage3.Controls.Add(Me.Panel4)
        Me.TabPage3.Controls.Add(Me.TabControCuos)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(1249, 499)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "措施清单计算式"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GRBCS
        '
        Me.GRBCS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GRBCS.ForeColor = System.Drawing.SystemColors.InfoText
        Me.GRBCS.Location = New System.Drawing.Point(137, 6)
        Me.GRBCS.Name = "GRBCS"
        Me.GRBCS.Size = New System.Drawing.Size(1146, 23)
        Me.GRBCS.TabIndex = 6
        Me.GRBCS.TabStop = False
        Me.GRBCS.Text = "措施清单计算式子"
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.Panel4.Controls.Add(Me.Panel5)
        Me.Panel4.Location = New System.Drawing.Point(3, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(131, 494)
        Me.Panel4.TabIndex = 5
        '
        'Panel5
        '
        Me.Panel5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.Panel5.Controls.Add(Me.BTnCsDeJJ)
        Me.Panel5.Controls.Add(Me.BtnCsQdDe)
        Me.Panel5.Controls.Add(Me.BtnCsQd)
        Me.Panel5.Location = New System.Drawing.Point(0, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(128, 488)
        Me.Panel5.TabIndex = 3
        '
        'BTnCsDeJJ
        '
        Me.BTnCsDeJJ.Dock = System.Windows.Forms.DockStyle.Top
        Me.BTnCsDeJJ.Location = New System.Drawing.Point(0, 46)
        Me.BTnCsDeJJ.Name = "BTnCsDeJJ"
        Me.BTnCsDeJJ.Size = New System.Drawing.Size(128, 23)
        Me.BTnCsDeJJ.TabIndex = 5
        Me.BTnCsDeJJ.Text = "定额计价模式"
        Me.BTnCsDeJJ.UseVisualStyleBackColor = True
        '
        'BtnCsQdDe
        '
        Me.BtnCsQdDe.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnCsQdDe.Location = New System.Drawing.Point(0, 23)
        Me.BtnCsQdDe.Name = "BtnCsQdDe"
        Me.BtnCsQdDe.Size = New System.Drawing.Size(128, 23)
        Me.BtnCsQdDe.TabIndex = 4
        Me.BtnCsQdDe.Text = "清单与定额"
        Me.BtnCsQdDe.UseVisualStyleBackColor = True
        '
        'BtnCsQd
        '
        Me.BtnCsQd.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnCsQd.Location = New System.Drawing.Point(0, 0)
        Me.BtnCsQd.Name = "BtnCsQd"
        Me.BtnCsQd.Size = New System.Drawing.Size(128, 23)
        Me.BtnCsQd.TabIndex = 3
        Me.BtnCsQd.Text = "清单"
        Me.BtnCsQd.UseVisualStyleBackColor = True
        '
        'TabControCuos
        '
        Me.TabControCuos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControCuos.Controls.Add(Me.TabPage8)
        Me.TabControCuos.Controls.Add(Me.TabPage9)
        Me.TabControCuos.Controls.Add(Me.TabPage10)
        Me.TabControCuos.Location = New System.Drawing.Point(137, 6)
        Me.TabControCuos.Name = "TabControCuos"
        Me.TabControCuos.SelectedIndex = 0
        Me.TabControCuos.Size = New System.Drawing.Size(1146, 491)
        Me.TabControCuos.TabIndex = 4
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.TreeCsqd)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.Size = New System.Drawing.Size(1138, 465)
        Me.TabPage8.TabIndex = 0
        Me.TabPage8.Text = "清单"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'TreeCsqd
        '
        Me.TreeCsqd.AllowColumnReorder = True
        Me.TreeCsqd.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader51, Me.ColumnHeader18, Me.ColumnHeader19, Me.ColumnHeader20, Me.ColumnHeader21})
        TreeListViewItemCollectionComparer5.Column = 0
        TreeListViewItemCollectionComparer5.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeCsqd.Comparer = TreeListViewItemCollectionComparer5
        Me.TreeCsqd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCsqd.GridLines = True
        Me.TreeCsqd.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeCsqd.Location = New System.Drawing.Point(3, 3)
        Me.TreeCsqd.Name = "TreeCsqd"
        Me.TreeCsqd.Size = New System.Drawing.Size(1132, 459)
        Me.TreeCsqd.SmallImageList = Me.ImageList1
        Me.TreeCsqd.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeCsqd.TabIndex = 2
        Me.TreeCsqd.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader51
        '
        Me.ColumnHeader51.Text = "序号"
        Me.ColumnHeader51.Width = 100
        '
        'ColumnHeader18
        '
        Me.ColumnHeader18.Text = "项目名称/构件位置"
        Me.ColumnHeader18.Width = 200
        '
        'ColumnHeader19
        '
        Me.ColumnHeader19.Text = "单位"
        Me.ColumnHeader19.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader19.Width = 50
        '
        'ColumnHeader20
        '
        Me.ColumnHeader20.Text = "工程量"
        Me.ColumnHeader20.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader20.Width = 100
        '
        'ColumnHeader21
        '
        Me.ColumnHeader21.Text = "计算式子"
        Me.ColumnHeader21.Width = 700
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.TreeCSqdde)
        Me.TabPage9.Location = New System.Drawing.Point(4, 22)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage9.Size = New System.Drawing.Size(1138, 465)
        Me.TabPage9.TabIndex = 1
        Me.TabPage9.Text = "清单与定额"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'TreeCSqdde
        '
        Me.TreeCSqdde.AllowColumnReorder = True
        Me.TreeCSqdde.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader52, Me.ColumnHeader22, Me.ColumnHeader23, Me.ColumnHeader24, Me.ColumnHeader25})
        TreeListViewItemCollectionComparer6.Column = 0
        TreeListViewItemCollectionComparer6.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeCSqdde.Comparer = TreeListViewItemCollectionComparer6
        Me.TreeCSqdde.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCSqdde.GridLines = True
        Me.TreeCSqdde.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeCSqdde.Location = New System.Drawing.Point(3, 3)
        Me.TreeCSqdde.Name = "TreeCSqdde"
        Me.TreeCSqdde.Size = New System.Drawing.Size(1132, 459)
        Me.TreeCSqdde.SmallImageList = Me.ImageList1
        Me.TreeCSqdde.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeCSqdde.TabIndex = 3
        Me.TreeCSqdde.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader52
        '
        Me.ColumnHeader52.Text = "序号"
        Me.ColumnHeader52.Width = 100
        '
        'ColumnHeader22
        '
        Me.ColumnHeader22.Text = "项目名称/构件位置"
        Me.ColumnHeader22.Width = 200
        '
        'ColumnHeader23
        '
        Me.ColumnHeader23.Text = "单位"
        Me.ColumnHeader23.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader23.Width = 50
        '
        'ColumnHeader24
        '
        Me.ColumnHeader24.Text = "工程量"
        Me.ColumnHeader24.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader24.Width = 100
        '
        'ColumnHeader25
        '
        Me.ColumnHeader25.Text = "计算式"
        Me.ColumnHeader25.Width = 700
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.TreeCSJJ)
        Me.TabPage10.Location = New System.Drawing.Point(4, 22)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Size = New System.Drawing.Size(1138, 465)
        Me.TabPage10.TabIndex = 2
        Me.TabPage10.Text = "定额计价模式"
        Me.TabPage10.UseVisualStyleBackColor = True
        '
        'TreeCSJJ
        '
        Me.TreeCSJJ.AllowColumnReorder = True
        Me.TreeCSJJ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TreeCSJJ.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader53, Me.ColumnHeader26, Me.ColumnHeader27, Me.ColumnHeader28, Me.ColumnHeader29})
        TreeListViewItemCollectionComparer7.Column = 0
        TreeListViewItemCollectionComparer7.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeCSJJ.Comparer = TreeListViewItemCollectionComparer7
        Me.TreeCSJJ.GridLines = True
        Me.TreeCSJJ.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeCSJJ.Location = New System.Drawing.Point(3, 3)
        Me.TreeCSJJ.Name = "TreeCSJJ"
        Me.TreeCSJJ.Size = New System.Drawing.Size(1135, 464)
        Me.TreeCSJJ.SmallImageList = Me.ImageList1
        Me.TreeCSJJ.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeCSJJ.TabIndex = 4
        Me.TreeCSJJ.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader53
        '
        Me.ColumnHeader53.Text = "序号"
        Me.ColumnHeader53.Width = 100
        '
        'ColumnHeader26
        '
        Me.ColumnHeader26.Text = "项目名称/构件位置"
        Me.ColumnHeader26.Width = 200
        '
        'ColumnHeader27
        '
        Me.ColumnHeader27.Text = "单位"
        Me.ColumnHeader27.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader27.Width = 50
        '
        'ColumnHeader28
        '
        Me.ColumnHeader28.Text = "工程量"
        Me.ColumnHeader28.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader28.Width = 100
        '
        'ColumnHeader29
        '
        Me.ColumnHeader29.Text = "计算式"
        Me.ColumnHeader29.Width = 700
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GRBDorletor)
        Me.TabPage4.Controls.Add(Me.Panel6)
        Me.TabPage4.Controls.Add(Me.TabDORLETOR)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(1249, 499)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "工程量清单"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GRBDorletor
        '
        Me.GRBDorletor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GRBDorletor.ForeColor = System.Drawing.SystemColors.InfoText
        Me.GRBDorletor.Location = New System.Drawing.Point(137, 3)
        Me.GRBDorletor.Name = "GRBDorletor"
        Me.GRBDorletor.Size = New System.Drawing.Size(1109, 26)
        Me.GRBDorletor.TabIndex = 6
        Me.GRBDorletor.TabStop = False
        Me.GRBDorletor.Text = "分部清单工程量（不含定额）"
        '
        'Panel6
        '
        Me.Panel6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.Panel6.Controls.Add(Me.Panel7)
        Me.Panel6.Location = New System.Drawing.Point(0, 3)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(131, 494)
        Me.Panel6.TabIndex = 5
        '
        'Panel7
        '
        Me.Panel7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.Panel7.Controls.Add(Me.Btn_out_Results)
        Me.Panel7.Controls.Add(Me.Btncsde)
        Me.Panel7.Controls.Add(Me.Btnfbde)
        Me.Panel7.Controls.Add(Me.BtnCsQdDeDORLETOR)
        Me.Panel7.Controls.Add(Me.BtnCsQdDORLETOR)
        Me.Panel7.Controls.Add(Me.BtnFbQdDeDORLETOR)
        Me.Panel7.Controls.Add(Me.BtnFbQdDORLETOR)
        Me.Panel7.Location = New System.Drawing.Point(3, 3)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(128, 491)
        Me.Panel7.TabIndex = 3
        '
        'Btn_out_Results
        '
        Me.Btn_out_Results.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btn_out_Results.Location = New System.Drawing.Point(0, 138)
        Me.Btn_out_Results.Name = "Btn_out_Results"
        Me.Btn_out_Results.Size = New System.Drawing.Size(128, 23)
        Me.Btn_out_Results.TabIndex = 9
        Me.Btn_out_Results.Text = "导出工程量"
        Me.Btn_out_Results.UseVisualStyleBackColor = True
        '
        'Btncsde
        '
        Me.Btncsde.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btncsde.Location = New System.Drawing.Point(0, 115)
        Me.Btncsde.Name = "Btncsde"
        Me.Btncsde.Size = New System.Drawing.Size(128, 23)
        Me.Btncsde.TabIndex = 8
        Me.Btncsde.Text = "措施定额"
        Me.Btncsde.UseVisualStyleBackColor = True
        '
        'Btnfbde
        '
        Me.Btnfbde.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btnfbde.Location = New System.Drawing.Point(0, 92)
        Me.Btnfbde.Name = "Btnfbde"
        Me.Btnfbde.Size = New System.Drawing.Size(128, 23)
        Me.Btnfbde.TabIndex = 7
        Me.Btnfbde.Text = "分部定额"
        Me.Btnfbde.UseVisualStyleBackColor = True
        '
        'BtnCsQdDeDORLETOR
        '
        Me.BtnCsQdDeDORLETOR.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnCsQdDeDORLETOR.Location = New System.Drawing.Point(0, 69)
        Me.BtnCsQdDeDORLETOR.Name = "BtnCsQdDeDORLETOR"
        Me.BtnCsQdDeDORLETOR.Size = New System.Drawing.Size(128, 23)
        Me.BtnCsQdDeDORLETOR.TabIndex = 6
        Me.BtnCsQdDeDORLETOR.Text = "措施清单含定额"
        Me.BtnCsQdDeDORLETOR.UseVisualStyleBackColor = True
        '
        'BtnCsQdDORLETOR
        '
        Me.BtnCsQdDORLETOR.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnCsQdDORLETOR.Location = New System.Drawing.Point(0, 46)
        Me.BtnCsQdDORLETOR.Name = "BtnCsQdDORLETOR"
        Me.BtnCsQdDORLETOR.Size = New System.Drawing.Size(128, 23)
        Me.BtnCsQdDORLETOR.TabIndex = 5
        Me.BtnCsQdDORLETOR.Text = "措施清单"
        Me.BtnCsQdDORLETOR.UseVisualStyleBackColor = True
        '
        'BtnFbQdDeDORLETOR
        '
        Me.BtnFbQdDeDORLETOR.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnFbQdDeDORLETOR.Location = New System.Drawing.Point(0, 23)
        Me.BtnFbQdDeDORLETOR.Name = "BtnFbQdDeDORLETOR"
        Me.BtnFbQdDeDORLETOR.Size = New System.Drawing.Size(128, 23)
        Me.BtnFbQdDeDORLETOR.TabIndex = 4
        Me.BtnFbQdDeDORLETOR.Text = "分部清单含定额"
        Me.BtnFbQdDeDORLETOR.UseVisualStyleBackColor = True
        '
        'BtnFbQdDORLETOR
        '
        Me.BtnFbQdDORLETOR.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnFbQdDORLETOR.Location = New System.Drawing.Point(0, 0)
        Me.BtnFbQdDORLETOR.Name = "BtnFbQdDORLETOR"
        Me.BtnFbQdDORLETOR.Size = New System.Drawing.Size(128, 23)
        Me.BtnFbQdDORLETOR.TabIndex = 3
        Me.BtnFbQdDORLETOR.Text = "分部清单"
        Me.BtnFbQdDORLETOR.UseVisualStyleBackColor = True
        '
        'TabDORLETOR
        '
        Me.TabDORLETOR.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabDORLETOR.Controls.Add(Me.FBQdResult)
        Me.TabDORLETOR.Controls.Add(Me.FBNoDe)
        Me.TabDORLETOR.Controls.Add(Me.CSNoDe)
        Me.TabDORLETOR.Controls.Add(Me.CSHaveDe)
        Me.TabDORLETOR.Controls.Add(Me.DEResult)
        Me.TabDORLETOR.Controls.Add(Me.CSDeResult)
        Me.TabDORLETOR.Location = New System.Drawing.Point(137, 6)
        Me.TabDORLETOR.Name = "TabDORLETOR"
        Me.TabDORLETOR.SelectedIndex = 0
        Me.TabDORLETOR.Size = New System.Drawing.Size(1150, 491)
        Me.TabDORLETOR.TabIndex = 1
        '
        'FBQdResult
        '
        Me.FBQdResult.Controls.Add(Me.TreeqdResult)
        Me.FBQdResult.Location = New System.Drawing.Point(4, 22)
        Me.FBQdResult.Name = "FBQdResult"
        Me.FBQdResult.Padding = New System.Windows.Forms.Padding(3)
        Me.FBQdResult.Size = New System.Drawing.Size(1142, 465)
        Me.FBQdResult.TabIndex = 0
        Me.FBQdResult.Text = "分部分项工程量清单（不含定额）"
        Me.FBQdResult.UseVisualStyleBackColor = True
        '
        'TreeqdResult
        '
        Me.TreeqdResult.AllowColumnReorder = True
        Me.TreeqdResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TreeqdResult.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader57, Me.ColumnHeader30, Me.ColumnHeader31, Me.ColumnHeader32, Me.ColumnHeader33, Me.ColumnHeader46})
        TreeListViewItemCollectionComparer8.Column = 0
        TreeListViewItemCollectionComparer8.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeqdResult.Comparer = TreeListViewItemCollectionComparer8
        Me.TreeqdResult.ExpandMethod = System.Windows.Forms.TreeListViewExpandMethod.EntireItemDbleClick
        Me.TreeqdResult.GridLines = True
        Me.TreeqdResult.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeqdResult.Location = New System.Drawing.Point(4, 3)
        Me.TreeqdResult.Name = "TreeqdResult"
        Me.TreeqdResult.Size = New System.Drawing.Size(1101, 459)
        Me.TreeqdResult.SmallImageList = Me.ImageList1
        Me.TreeqdResult.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeqdResult.TabIndex = 1
        Me.TreeqdResult.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader57
        '
        Me.ColumnHeader57.Text = "序号"
        '
        'ColumnHeader30
        '
        Me.ColumnHeader30.Text = "项目编码"
        Me.ColumnHeader30.Width = 150
        '
        'ColumnHeader31
        '
        Me.ColumnHeader31.Text = "项目名称"
        Me.ColumnHeader31.Width = 200
        '
        'ColumnHeader32
        '
        Me.ColumnHeader32.Text = "项目特征"
        Me.ColumnHeader32.Width = 200
        '
        'ColumnHeader33
        '
        Me.ColumnHeader33.Text = "单位"
        Me.ColumnHeader33.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader33.Width = 50
        '
        'FBNoDe
        '
        Me.FBNoDe.Controls.Add(Me.TreeQdDeResult)
        Me.FBNoDe.Location = New System.Drawing.Point(4, 22)
        Me.FBNoDe.Name = "FBNoDe"
        Me.FBNoDe.Padding = New System.Windows.Forms.Padding(3)
        Me.FBNoDe.Size = New System.Drawing.Size(1142, 465)
        Me.FBNoDe.TabIndex = 1
        Me.FBNoDe.Text = "分部分项工程量清单（含定额））"
        Me.FBNoDe.UseVisualStyleBackColor = True
        '
        'TreeQdDeResult
        '
        Me.TreeQdDeResult.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.TreeQdDeResult.AllowColumnReorder = True
        Me.TreeQdDeResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TreeQdDeResult.AutoArrange = False
        Me.TreeQdDeResult.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader56, Me.ColumnHeader34, Me.ColumnHeader35, Me.ColumnHeader36, Me.ColumnHeader37, Me.ColumnHeader47})
        TreeListViewItemCollectionComparer9.Column = 0
        TreeListViewItemCollectionComparer9.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeQdDeResult.Comparer = TreeListViewItemCollectionComparer9
        Me.TreeQdDeResult.ExpandMethod = System.Windows.Forms.TreeListViewExpandMethod.EntireItemDbleClick
        Me.TreeQdDeResult.GridLines = True
        Me.TreeQdDeResult.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeQdDeResult.Location = New System.Drawing.Point(4, 3)
        Me.TreeQdDeResult.Name = "TreeQdDeResult"
        Me.TreeQdDeResult.Size = New System.Drawing.Size(1139, 465)
        Me.TreeQdDeResult.SmallImageList = Me.ImageList1
        Me.TreeQdDeResult.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeQdDeResult.TabIndex = 2
        Me.TreeQdDeResult.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader56
        '
        Me.ColumnHeader56.Text = "序号"
        '
        'ColumnHeader34
        '
        Me.ColumnHeader34.Text = "项目编码"
        Me.ColumnHeader34.Width = 150
        '
        'ColumnHeader35
        '
        Me.ColumnHeader35.Text = "项目名称"
        Me.ColumnHeader35.Width = 200
        '
        'ColumnHeader36
        '
        Me.ColumnHeader36.Text = "项目特征"
        Me.ColumnHeader36.Width = 200
        '
        'ColumnHeader37
        '
        Me.ColumnHeader37.Text = "单位"
        Me.ColumnHeader37.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader37.Width = 50
        '
        'CSNoDe
        '
        Me.CSNoDe.Controls.Add(Me.TreeCSQdResult)
        Me.CSNoDe.Location = New System.Drawing.Point(4, 22)
        Me.CSNoDe.Name = "CSNoDe"
        Me.CSNoDe.Size = New System.Drawing.Size(1142, 465)
        Me.CSNoDe.TabIndex = 2
        Me.CSNoDe.Text = "措施工程量清单（不含定额）"
        Me.CSNoDe.UseVisualStyleBackColor = True
        '
        'TreeCSQdResult
        '
        Me.TreeCSQdResult.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.TreeCSQdResult.AllowColumnReorder = True
        Me.TreeCSQdResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TreeCSQdResult.AutoArrange = False
        Me.TreeCSQdResult.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader54, Me.ColumnHeader38, Me.ColumnHeader39, Me.ColumnHeader40, Me.ColumnHeader41, Me.ColumnHeader95})
        TreeListViewItemCollectionComparer10.Column = 0
        TreeListViewItemCollectionComparer10.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeCSQdResult.Comparer = TreeListViewItemCollectionComparer10
        Me.TreeCSQdResult.ExpandMethod = System.Windows.Forms.TreeListViewExpandMethod.EntireItemDbleClick
        Me.TreeCSQdResult.GridLines = True
        Me.TreeCSQdResult.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeCSQdResult.Location = New System.Drawing.Point(4, 3)
        Me.TreeCSQdResult.Name = "TreeCSQdResult"
        Me.TreeCSQdResult.Size = New System.Drawing.Size(1104, 465)
        Me.TreeCSQdResult.SmallImageList = Me.ImageList1
        Me.TreeCSQdResult.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeCSQdResult.TabIndex = 3
        Me.TreeCSQdResult.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader54
        '
        Me.ColumnHeader54.Text = "序号"
        '
        'ColumnHeader38
        '
        Me.ColumnHeader38.Text = "项目编码"
        Me.ColumnHeader38.Width = 150
        '
        'ColumnHeader39
        '
        Me.ColumnHeader39.Text = "项目名称"
        Me.ColumnHeader39.Width = 200
        '
        'ColumnHeader40
        '
        Me.ColumnHeader40.Text = "项目特征"
        Me.ColumnHeader40.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader40.Width = 200
        '
        'ColumnHeader41
        '
        Me.ColumnHeader41.Text = "单位"
        Me.ColumnHeader41.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader41.Width = 50
        '
        'CSHaveDe
        '
        Me.CSHaveDe.Controls.Add(Me.TreeCSQdDeResults)
        Me.CSHaveDe.Location = New System.Drawing.Point(4, 22)
        Me.CSHaveDe.Name = "CSHaveDe"
        Me.CSHaveDe.Size = New System.Drawing.Size(1142, 465)
        Me.CSHaveDe.TabIndex = 3
        Me.CSHaveDe.Text = "措施工程量清单（含定额）"
        Me.CSHaveDe.UseVisualStyleBackColor = True
        '
        'TreeCSQdDeResults
        '
        Me.TreeCSQdDeResults.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.TreeCSQdDeResults.AllowColumnReorder = True
        Me.TreeCSQdDeResults.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TreeCSQdDeResults.AutoArrange = False
        Me.TreeCSQdDeResults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader55, Me.ColumnHeader42, Me.ColumnHeader43, Me.ColumnHeader44, Me.ColumnHeader45, Me.ColumnHeader96})
        TreeListViewItemCollectionComparer11.Column = 0
        TreeListViewItemCollectionComparer11.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeCSQdDeResults.Comparer = TreeListViewItemCollectionComparer11
        Me.TreeCSQdDeResults.ExpandMethod = System.Windows.Forms.TreeListViewExpandMethod.EntireItemDbleClick
        Me.TreeCSQdDeResults.GridLines = True
        Me.TreeCSQdDeResults.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeCSQdDeResults.Location = New System.Drawing.Point(4, 3)
        Me.TreeCSQdDeResults.Name = "TreeCSQdDeResults"
        Me.TreeCSQdDeResults.Size = New System.Drawing.Size(1139, 465)
        Me.TreeCSQdDeResults.SmallImageList = Me.ImageList1
        Me.TreeCSQdDeResults.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeCSQdDeResults.TabIndex = 3
        Me.TreeCSQdDeResults.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader55
        '
        Me.ColumnHeader55.Text = "序号"
        '
        'ColumnHeader42
        '
        Me.ColumnHeader42.Text = "项目编码"
        Me.ColumnHeader42.Width = 150
        '
        'ColumnHeader43
        '
        Me.ColumnHeader43.Text = "项目名称"
        Me.ColumnHeader43.Width = 200
        '
        'ColumnHeader44
        '
        Me.ColumnHeader44.Text = "项目特征"
        Me.ColumnHeader44.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader44.Width = 200
        '
        'ColumnHeader45
        '
        Me.ColumnHeader45.Text = "单位"
        Me.ColumnHeader45.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader45.Width = 50
        '
        'DEResult
        '
        Me.DEResult.Controls.Add(Me.TreeFBde)
        Me.DEResult.Location = New System.Drawing.Point(4, 22)
        Me.DEResult.Name = "DEResult"
        Me.DEResult.Size = New System.Drawing.Size(1142, 465)
        Me.DEResult.TabIndex = 4
        Me.DEResult.Text = "分部分项工程量定额"
        Me.DEResult.UseVisualStyleBackColor = True
        '
        'TreeFBde
        '
        Me.TreeFBde.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.TreeFBde.AllowColumnReorder = True
        Me.TreeFBde.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TreeFBde.AutoArrange = False
        Me.TreeFBde.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader58, Me.ColumnHeader59, Me.ColumnHeader60, Me.ColumnHeader61, Me.ColumnHeader62})
        TreeListViewItemCollectionComparer12.Column = 0
        TreeListViewItemCollectionComparer12.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeFBde.Comparer = TreeListViewItemCollectionComparer12
        Me.TreeFBde.ExpandMethod = System.Windows.Forms.TreeListViewExpandMethod.EntireItemDbleClick
        Me.TreeFBde.GridLines = True
        Me.TreeFBde.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeFBde.Location = New System.Drawing.Point(4, 3)
        Me.TreeFBde.Name = "TreeFBde"
        Me.TreeFBde.Size = New System.Drawing.Size(1139, 465)
        Me.TreeFBde.SmallImageList = Me.ImageList1
        Me.TreeFBde.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeFBde.TabIndex = 4
        Me.TreeFBde.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader58
        '
        Me.ColumnHeader58.Text = "序号"
        '
        'ColumnHeader59
        '
        Me.ColumnHeader59.Text = "项目编码"
        Me.ColumnHeader59.Width = 200
        '
        'ColumnHeader60
        '
        Me.ColumnHeader60.Text = "单位"
        Me.ColumnHeader60.Width = 50
        '
        'ColumnHeader61
        '
        Me.ColumnHeader61.Text = "工程量"
        Me.ColumnHeader61.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader61.Width = 100
        '
        'ColumnHeader62
        '
        Me.ColumnHeader62.Text = "计算式"
        Me.ColumnHeader62.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader62.Width = 700
        '
        'CSDeResult
        '
        Me.CSDeResult.Controls.Add(Me.TreeCSDe)
        Me.CSDeResult.Location = New System.Drawing.Point(4, 22)
        Me.CSDeResult.Name = "CSDeResult"
        Me.CSDeResult.Size = New System.Drawing.Size(1142, 465)
        Me.CSDeResult.TabIndex = 5
        Me.CSDeResult.Text = "措施工程量定额"
        Me.CSDeResult.UseVisualStyleBackColor = True
        '
        'TreeCSDe
        '
        Me.TreeCSDe.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.TreeCSDe.AllowColumnReorder = True
        Me.TreeCSDe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TreeCSDe.AutoArrange = False
        Me.TreeCSDe.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader68, Me.ColumnHeader69, Me.ColumnHeader70, Me.ColumnHeader71, Me.ColumnHeader72})
        TreeListViewItemCollectionComparer13.Column = 0
        TreeListViewItemCollectionComparer13.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeCSDe.Comparer = TreeListViewItemCollectionComparer13
        Me.TreeCSDe.ExpandMethod = System.Windows.Forms.TreeListViewExpandMethod.EntireItemDbleClick
        Me.TreeCSDe.GridLines = True
        Me.TreeCSDe.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeCSDe.Location = New System.Drawing.Point(4, 3)
        Me.TreeCSDe.Name = "TreeCSDe"
        Me.TreeCSDe.Size = New System.Drawing.Size(1139, 465)
        Me.TreeCSDe.SmallImageList = Me.ImageList1
        Me.TreeCSDe.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeCSDe.TabIndex = 4
        Me.TreeCSDe.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader68
        '
        Me.ColumnHeader68.Text = "序号"
        '
        'ColumnHeader69
        '
        Me.ColumnHeader69.Text = "项目编码"
        Me.ColumnHeader69.Width = 200
        '
        'ColumnHeader70
        '
        Me.ColumnHeader70.Text = "单位"
        Me.ColumnHeader70.Width = 50
        '
        'ColumnHeader71
        '
        Me.ColumnHeader71.Text = "工程量"
        Me.ColumnHeader71.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader71.Width = 100
        '
        'ColumnHeader72
        '
        Me.ColumnHeader72.Text = "计算式"
        Me.ColumnHeader72.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader72.Width = 700
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.TreeZsFormula)
        Me.TabPage5.Controls.Add(Me.TreeViewZS)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(1249, 499)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "装饰汇总表"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'TreeZsFormula
        '
        Me.TreeZsFormula.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.TreeZsFormula.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.TreeZsFormula.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TreeZsFormula.AutoArrange = False
        Me.TreeZsFormula.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {ColumnHeader73, Me.ColumnHeader74, Me.ColumnHeader75, Me.ColumnHeader76, Me.ColumnHeader77})
        TreeListViewItemCollectionComparer14.Column = 0
        TreeListViewItemCollectionComparer14.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeZsFormula.Comparer = TreeListViewItemCollectionComparer14
        Me.TreeZsFormula.GridLines = True
        Me.TreeZsFormula.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeZsFormula.Location = New System.Drawing.Point(189, 5)
        Me.TreeZsFormula.Name = "TreeZsFormula"
        Me.TreeZsFormula.ShowGroups = False
        Me.TreeZsFormula.Size = New System.Drawing.Size(1091, 491)
        Me.TreeZsFormula.SmallImageList = Me.ImageList1
        Me.TreeZsFormula.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeZsFormula.TabIndex = 2
        Me.TreeZsFormula.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader74
        '
        Me.ColumnHeader74.Text = "房间名称/项目编号"
        Me.ColumnHeader74.Width = 200
        '
        'ColumnHeader75
        '
        Me.ColumnHeader75.Text = "项目名称"
        Me.ColumnHeader75.Width = 200
        '
        'ColumnHeader76
        '
        Me.ColumnHeader76.Text = "单位"
        Me.ColumnHeader76.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader76.Width = 50
        '
        'ColumnHeader77
        '
        Me.ColumnHeader77.Text = "工程量"
        Me.ColumnHeader77.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader77.Width = 100
        '
        'TreeViewZS
        '
        Me.TreeViewZS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.TreeViewZS.Location = New System.Drawing.Point(5, 5)
        Me.TreeViewZS.Name = "TreeViewZS"
        Me.TreeViewZS.Size = New System.Drawing.Size(178, 491)
        Me.TreeViewZS.TabIndex = 0
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.TreeListViewMCD)
        Me.TabPage6.Controls.Add(Me.Panel8)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(1249, 499)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "门窗洞汇总"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'TreeListViewMCD
        '
        Me.TreeListViewMCD.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.TreeListViewMCD.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.TreeListViewMCD.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TreeListViewMCD.AutoArrange = False
        Me.TreeListViewMCD.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {ColumnHeader78, Me.ColumnHeader79, Me.ColumnHeader80, Me.ColumnHeader81, Me.ColumnHeader82})
        TreeListViewItemCollectionComparer15.Column = 0
        TreeListViewItemCollectionComparer15.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeListViewMCD.Comparer = TreeListViewItemCollectionComparer15
        Me.TreeListViewMCD.GridLines = True
        Me.TreeListViewMCD.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeListViewMCD.Location = New System.Drawing.Point(149, 9)
        Me.TreeListViewMCD.Name = "TreeListViewMCD"
        Me.TreeListViewMCD.ShowGroups = False
        Me.TreeListViewMCD.Size = New System.Drawing.Size(1131, 491)
        Me.TreeListViewMCD.SmallImageList = Me.ImageList1
        Me.TreeListViewMCD.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeListViewMCD.TabIndex = 6
        Me.TreeListViewMCD.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader79
        '
        Me.ColumnHeader79.Text = "构件名称/楼层"
        Me.ColumnHeader79.Width = 100
        '
        'ColumnHeader80
        '
        Me.ColumnHeader80.Text = "构件尺寸描述"
        Me.ColumnHeader80.Width = 100
        '
        'ColumnHeader81
        '
        Me.ColumnHeader81.Text = "数量"
        Me.ColumnHeader81.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader81.Width = 50
        '
        'ColumnHeader82
        '
        Me.ColumnHeader82.Text = "面积"
        Me.ColumnHeader82.Width = 300
        '
        'Panel8
        '
        Me.Panel8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.Panel8.Controls.Add(Me.TreeMCD)
        Me.Panel8.Location = New System.Drawing.Point(3, 3)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(143, 494)
        Me.Panel8.TabIndex = 5
        '
        'TreeMCD
        '
        Me.TreeMCD.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.TreeMCD.Location = New System.Drawing.Point(-3, 3)
        Me.TreeMCD.Name = "TreeMCD"
        Me.TreeMCD.Size = New System.Drawing.Size(143, 494)
        Me.TreeMCD.TabIndex = 0
        '
        'TabPage7
        '
        Me.TabPage7.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.TabPage7.Controls.Add(Me.TreeListZb)
        Me.TabPage7.Controls.Add(Me.Panel9)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(1249, 499)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "指标汇总"
        '
        'TreeListZb
        '
        Me.TreeListZb.AllowColumnReorder = True
        Me.TreeListZb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TreeListZb.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader88, Me.ColumnHeader89, Me.ColumnHeader90, Me.ColumnHeader91, Me.ColumnHeader92, Me.ColumnHeader93, Me.ColumnHeader94})
        TreeListViewItemCollectionComparer16.Column = 0
        TreeListViewItemCollectionComparer16.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeListZb.Comparer = TreeListViewItemCollectionComparer16
        Me.TreeListZb.GridLines = True
        Me.TreeListZb.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeListZb.Location = New System.Drawing.Point(198, 8)
        Me.TreeListZb.Name = "TreeListZb"
        Me.TreeListZb.Size = New System.Drawing.Size(1034, 500)
        Me.TreeListZb.SmallImageList = Me.ImageList1
        Me.TreeListZb.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeListZb.TabIndex = 3
        Me.TreeListZb.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader88
        '
        Me.ColumnHeader88.Text = "序号"
        '
        'ColumnHeader89
        '
        Me.ColumnHeader89.Text = "汇总指标"
        Me.ColumnHeader89.Width = 150
        '
        'ColumnHeader90
        '
        Me.ColumnHeader90.Text = "单位"
        Me.ColumnHeader90.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader90.Width = 50
        '
        'ColumnHeader91
        '
        Me.ColumnHeader91.Text = "工程量"
        Me.ColumnHeader91.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader91.Width = 100
        '
        'ColumnHeader92
        '
        Me.ColumnHeader92.Text = "平米指标"
        Me.ColumnHeader92.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader92.Width = 100
        '
        'ColumnHeader93
        '
        Me.ColumnHeader93.Text = "参考指标"
        Me.ColumnHeader93.Width = 100
        '
        'ColumnHeader94
        '
        Me.ColumnHeader94.Text = "是否异常"
        '
        'Panel9
        '
        Me.Panel9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.Panel9.BackColor = System.Drawing.SystemColors.Control
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel9.Controls.Add(Me.TextBoxJZMJ)
        Me.Panel9.Controls.Add(Me.Label2)
        Me.Panel9.Controls.Add(Me.BtnYesLook)
        Me.Panel9.Controls.Add(Me.GroupBox1)
        Me.Panel9.Controls.Add(Me.BtnSetType)
        Me.Panel9.Location = New System.Drawing.Point(3, 3)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(190, 494)
        Me.Panel9.TabIndex = 0
        '
        'TextBoxJZMJ
        '
        Me.TextBoxJZMJ.Location = New System.Drawing.Point(89, 11)
        Me.TextBoxJZMJ.Name = "TextBoxJZMJ"
        Me.TextBoxJZMJ.Size = New System.Drawing.Size(97, 21)
        Me.TextBoxJZMJ.TabIndex = 30
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 12)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "建筑面积(m2):"
        '
        'BtnYesLook
        '
        Me.BtnYesLook.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnYesLook.Location = New System.Drawing.Point(2, 104)
        Me.BtnYesLook.Name = "BtnYesLook"
        Me.BtnYesLook.Size = New System.Drawing.Size(184, 23)
        Me.BtnYesLook.TabIndex = 1
        Me.BtnYesLook.Text = "计算汇总指标"
        Me.BtnYesLook.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ComboBoxType)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 38)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(184, 60)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "设置指标类型："
        '
        'ComboBoxType
        '
        Me.ComboBoxType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxType.FormattingEnabled = True
        Me.ComboBoxType.Location = New System.Drawing.Point(6, 20)
        Me.ComboBoxType.MaxDropDownItems = 9
        Me.ComboBoxType.Name = "ComboBoxType"
        Me.ComboBoxType.Size = New System.Drawing.Size(176, 20)
        Me.ComboBoxType.TabIndex = 20
        '
        'BtnSetType
        '
        Me.BtnSetType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSetType.Location = New System.Drawing.Point(3, 142)
        Me.BtnSetType.Name = "BtnSetType"
        Me.BtnSetType.Size = New System.Drawing.Size(184, 23)
        Me.BtnSetType.TabIndex = 1
        Me.BtnSetType.Text = "汇总指标编辑"
        Me.BtnSetType.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.CheckGridCom)
        Me.Panel2.Controls.Add(Me.CheckFloor)
        Me.Panel2.Controls.Add(Me.BtnSetFloor)
        Me.Panel2.Controls.Add(Me.BtnFirst)
        Me.Panel2.Controls.Add(Me.CheckZero)
        Me.Panel2.Controls.Add(Me.CheckFs)
        Me.Panel2.Controls.Add(Me.CheckTz)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.BtnOpen)
        Me.Panel2.Controls.Add(Me.BtnClose)
        Me.Panel2.Controls.Add(Me.BtnItemClose)
        Me.Panel2.Controls.Add(Me.BtnItemExpand)
        Me.Panel2.Controls.Add(Me.BtnColse)
        Me.Panel2.Controls.Add(Me.BtnExpand)
        Me.Panel2.Controls.Add(Me.BtnReadreport)
        Me.Panel2.Location = New System.Drawing.Point(0, 1)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1257, 31)
        Me.Panel2.TabIndex = 5
        '
        'CheckGridCom
        '
        Me.CheckGridCom.AutoSize = True
        Me.CheckGridCom.Location = New System.Drawing.Point(977, 8)
        Me.CheckGridCom.Name = "CheckGridCom"
        Me.CheckGridCom.Size = New System.Drawing.Size(84, 16)
        Me.CheckGridCom.TabIndex = 25
        Me.CheckGridCom.Text = "合并梁式子"
        Me.CheckGridCom.UseVisualStyleBackColor = True
        '
        'CheckFloor
        '
        Me.CheckFloor.AutoSize = True
        Me.CheckFloor.Location = New System.Drawing.Point(623, 8)
        Me.CheckFloor.Name = "CheckFloor"
        Me.CheckFloor.Size = New System.Drawing.Size(84, 16)
        Me.CheckFloor.TabIndex = 24
        Me.CheckFloor.Text = "按控制显示"
        Me.CheckFloor.UseVisualStyleBackColor = True
        '
        'BtnSetFloor
        '
        Me.BtnSetFloor.Location = New System.Drawing.Point(553, 4)
        Me.BtnSetFloor.Name = "BtnSetFloor"
        Me.BtnSetFloor.Size = New System.Drawing.Size(64, 23)
        Me.BtnSetFloor.TabIndex = 23
        Me.BtnSetFloor.Text = "显示控制"
        Me.BtnSetFloor.UseVisualStyleBackColor = True
        '
        'BtnFirst
        '
        Me.BtnFirst.Location = New System.Drawing.Point(482, 3)
        Me.BtnFirst.Name = "BtnFirst"
        Me.BtnFirst.Size = New System.Drawing.Size(65, 25)
        Me.BtnFirst.TabIndex = 22
        Me.BtnFirst.Text = "打印封面"
        Me.BtnFirst.UseVisualStyleBackColor = True
        '
        'CheckZero
        '
        Me.CheckZero.AutoSize = True
        Me.CheckZero.Location = New System.Drawing.Point(893, 8)
        Me.CheckZero.Name = "CheckZero"
        Me.CheckZero.Size = New System.Drawing.Size(78, 16)
        Me.CheckZero.TabIndex = 21
        Me.CheckZero.Text = "显示0的数"
        Me.CheckZero.UseVisualStyleBackColor = True
        '
        'CheckFs
        '
        Me.CheckFs.AutoSize = True
        Me.CheckFs.Location = New System.Drawing.Point(815, 8)
        Me.CheckFs.Name = "CheckFs"
        Me.CheckFs.Size = New System.Drawing.Size(72, 16)
        Me.CheckFs.TabIndex = 20
        Me.CheckFs.Text = "显示负数"
        Me.CheckFs.UseVisualStyleBackColor = True
        '
        'CheckTz
        '
        Me.CheckTz.AutoSize = True
        Me.CheckTz.Checked = True
        Me.CheckTz.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckTz.Location = New System.Drawing.Point(713, 8)
        Me.CheckTz.Name = "CheckTz"
        Me.CheckTz.Size = New System.Drawing.Size(96, 16)
        Me.CheckTz.TabIndex = 19
        Me.CheckTz.Text = "显示特征名称"
        Me.CheckTz.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label1.Location = New System.Drawing.Point(1067, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "双击查询构件位置"
        '
        'BtnOpen
        '
        Me.BtnOpen.Location = New System.Drawing.Point(71, 3)
        Me.BtnOpen.Name = "BtnOpen"
        Me.BtnOpen.Size = New System.Drawing.Size(129, 25)
        Me.BtnOpen.TabIndex = 6
        Me.BtnOpen.Text = "按展开内容生成报表"
        Me.BtnOpen.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.Location = New System.Drawing.Point(1190, 4)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(64, 23)
        Me.BtnClose.TabIndex = 5
        Me.BtnClose.Text = "关闭"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'BtnItemClose
        '
        Me.BtnItemClose.Location = New System.Drawing.Point(411, 3)
        Me.BtnItemClose.Name = "BtnItemClose"
        Me.BtnItemClose.Size = New System.Drawing.Size(65, 25)
        Me.BtnItemClose.TabIndex = 4
        Me.BtnItemClose.Text = "节点收缩"
        Me.BtnItemClose.UseVisualStyleBackColor = True
        '
        'BtnItemExpand
        '
        Me.BtnItemExpand.Location = New System.Drawing.Point(343, 3)
        Me.BtnItemExpand.Name = "BtnItemExpand"
        Me.BtnItemExpand.Size = New System.Drawing.Size(62, 25)
        Me.BtnItemExpand.TabIndex = 3
        Me.BtnItemExpand.Text = "节点展开"
        Me.BtnItemExpand.UseVisualStyleBackColor = True
        '
        'BtnColse
        '
        Me.BtnColse.Location = New System.Drawing.Point(274, 3)
        Me.BtnColse.Name = "BtnColse"
        Me.BtnColse.Size = New System.Drawing.Size(63, 25)
        Me.BtnColse.TabIndex = 2
        Me.BtnColse.Text = "全部收缩"
        Me.BtnColse.UseVisualStyleBackColor = True
        '
        'BtnExpand
        '
        Me.BtnExpand.Location = New System.Drawing.Point(206, 3)
        Me.BtnExpand.Name = "BtnExpand"
        Me.BtnExpand.Size = New System.Drawing.Size(62, 25)
        Me.BtnExpand.TabIndex = 1
        Me.BtnExpand.Text = "全部展开"
        Me.BtnExpand.UseVisualStyleBackColor = True
        '
        'BtnReadreport
        '
        Me.BtnReadreport.Location = New System.Drawing.Point(3, 3)
        Me.BtnReadreport.Name = "BtnReadreport"
        Me.BtnReadreport.Size = New System.Drawing.Size(67, 25)
        Me.BtnReadreport.TabIndex = 0
        Me.BtnReadreport.Text = "生成报表"
        Me.BtnReadreport.UseVisualStyleBackColor = True
        '
        'ColumnHeader63
        '
        Me.ColumnHeader63.Text = "序号"
        Me.ColumnHeader63.Width = 100
        '
        'ColumnHeader64
        '
        Me.ColumnHeader64.Text = "项目编码"
        Me.ColumnHeader64.Width = 150
        '
        'ColumnHeader65
        '
        Me.ColumnHeader65.Text = "项目名称"
        Me.ColumnHeader65.Width = 150
        '
        'ColumnHeader66
        '
        Me.ColumnHeader66.Text = "单位"
        Me.ColumnHeader66.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader66.Width = 50
        '
        'ColumnHeader67
        '
        Me.ColumnHeader67.Text = "工程量"
        Me.ColumnHeader67.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader67.Width = 100
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "构件名称/楼层"
        Me.ColumnHeader4.Width = 100
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "构件尺寸描述"
        Me.ColumnHeader5.Width = 100
        '
        'ColumnHeader86
        '
        Me.ColumnHeader86.Text = "数量"
        Me.ColumnHeader86.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader86.Width = 50
        '
        'ColumnHeader87
        '
        Me.ColumnHeader87.Text = "面积"
        Me.ColumnHeader87.Width = 300
        '
        'ColumnHeader46
        '
        Me.ColumnHeader46.Text = "工程量"
        Me.ColumnHeader46.Width = 100
        '
        'ColumnHeader47
        '
        Me.ColumnHeader47.Text = "工程量"
        Me.ColumnHeader47.Width = 100
        '
        'ColumnHeader95
        '
        Me.ColumnHeader95.Text = "工程量"
        Me.ColumnHeader95.Width = 100
        '
        'ColumnHeader96
        '
        Me.ColumnHeader96.Text = "工程量"
        Me.ColumnHeader96.Width = 100
        '
        'ChaKanForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1258, 557)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.TabZong)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ChaKanForm"
        Me.ShowIcon = False
        Me.Text = "报表预览"
        Me.TabZong.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ContextMenuflag.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.PanelFb.ResumeLayout(False)
        Me.TabFbFormula.ResumeLayout(False)
        Me.FBqd.ResumeLayout(False)
        Me.FbQdDe.ResumeLayout(False)
        Me.FBdejj.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.TabControCuos.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage9.ResumeLayout(False)
        Me.TabPage10.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.TabDORLETOR.ResumeLayout(False)
        Me.FBQdResult.ResumeLayout(False)
        Me.FBNoDe.ResumeLayout(False)
        Me.CSNoDe.ResumeLayout(False)
        Me.CSHaveDe.ResumeLayout(False)
        Me.DEResult.ResumeLayout(False)
        Me.CSDeResult.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
