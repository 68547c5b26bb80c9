<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SomeCPTResultForm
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
        Dim Treeview1_Sorting1 As System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer = New System.Windows.Forms.TreeListViewItemCollection.TreeListViewItemCollectionComparer()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SomeCPTResultForm))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AllOpen = New System.Windows.Forms.Button()
        Me.BtnEnterExcel = New System.Windows.Forms.Button()
        Me.OneClose = New System.Windows.Forms.Button()
        Me.AllClose = New System.Windows.Forms.Button()
        Me.OneOpen = New System.Windows.Forms.Button()
        Me.TreeCPTcalc = New System.Windows.Forms.TreeListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(-1, -1)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.AllOpen)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnEnterExcel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.OneClose)
        Me.SplitContainer1.Panel1.Controls.Add(Me.AllClose)
        Me.SplitContainer1.Panel1.Controls.Add(Me.OneOpen)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TreeCPTcalc)
        Me.SplitContainer1.Size = New System.Drawing.Size(936, 507)
        Me.SplitContainer1.SplitterDistance = 38
        Me.SplitContainer1.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(753, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(149, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "提示：双击可定位对应图形"
        '
        'AllOpen
        '
        Me.AllOpen.Location = New System.Drawing.Point(10, 3)
        Me.AllOpen.Name = "AllOpen"
        Me.AllOpen.Size = New System.Drawing.Size(118, 28)
        Me.AllOpen.TabIndex = 0
        Me.AllOpen.Text = "全部展开"
        Me.AllOpen.UseVisualStyleBackColor = True
        '
        'BtnEnterExcel
        '
        Me.BtnEnterExcel.Location = New System.Drawing.Point(558, 3)
        Me.BtnEnterExcel.Name = "BtnEnterExcel"
        Me.BtnEnterExcel.Size = New System.Drawing.Size(118, 28)
        Me.BtnEnterExcel.TabIndex = 3
        Me.BtnEnterExcel.Text = "导出Excel"
        Me.BtnEnterExcel.UseVisualStyleBackColor = True
        '
        'OneClose
        '
        Me.OneClose.Location = New System.Drawing.Point(425, 3)
        Me.OneClose.Name = "OneClose"
        Me.OneClose.Size = New System.Drawing.Size(118, 28)
        Me.OneClose.TabIndex = 3
        Me.OneClose.Text = "逐个关闭"
        Me.OneClose.UseVisualStyleBackColor = True
        '
        'AllClose
        '
        Me.AllClose.Location = New System.Drawing.Point(146, 3)
        Me.AllClose.Name = "AllClose"
        Me.AllClose.Size = New System.Drawing.Size(118, 28)
        Me.AllClose.TabIndex = 1
        Me.AllClose.Text = "全部关闭"
        Me.AllClose.UseVisualStyleBackColor = True
        '
        'OneOpen
        '
        Me.OneOpen.Location = New System.Drawing.Point(285, 3)
        Me.OneOpen.Name = "OneOpen"
        Me.OneOpen.Size = New System.Drawing.Size(118, 28)
        Me.OneOpen.TabIndex = 2
        Me.OneOpen.Text = "逐个展开"
        Me.OneOpen.UseVisualStyleBackColor = True
        '
        'TreeCPTcalc
        '
        Me.TreeCPTcalc.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.TreeCPTcalc.Alignment = System.Windows.Forms.ListViewAlignment.Default
        Me.TreeCPTcalc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TreeCPTcalc.AutoArrange = False
        Me.TreeCPTcalc.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader3, Me.ColumnHeader6, Me.ColumnHeader8})
        Treeview1_Sorting1.Column = 0
        Treeview1_Sorting1.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeCPTcalc.Comparer = Treeview1_Sorting1
        Me.TreeCPTcalc.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TreeCPTcalc.GridLines = True
        Me.TreeCPTcalc.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.TreeCPTcalc.Location = New System.Drawing.Point(-1, 0)
        Me.TreeCPTcalc.MultiSelect = False
        Me.TreeCPTcalc.Name = "TreeCPTcalc"
        Me.TreeCPTcalc.ShowGroups = False
        Me.TreeCPTcalc.Size = New System.Drawing.Size(934, 460)
        Me.TreeCPTcalc.SmallImageList = Me.ImageList1
        Me.TreeCPTcalc.Sorting = System.Windows.Forms.SortOrder.None
        Me.TreeCPTcalc.TabIndex = 3
        Me.TreeCPTcalc.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "项目名称/构件位置"
        Me.ColumnHeader1.Width = 300
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "单位"
        Me.ColumnHeader3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader3.Width = 50
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "工程量"
        Me.ColumnHeader6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader6.Width = 80
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "计算式"
        Me.ColumnHeader8.Width = 500
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "OPENFOLD.ICO")
        Me.ImageList1.Images.SetKeyName(1, "525FLOP1.ICO")
        Me.ImageList1.Images.SetKeyName(2, "CLSDFOLD.ICO")
        '
        'SomeCPTResultForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(934, 504)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "SomeCPTResultForm"
        Me.Text = "多构件查量"
        Me.TopMost = True
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents AllOpen As System.Windows.Forms.Button
    Friend WithEvents OneClose As System.Windows.Forms.Button
    Friend WithEvents AllClose As System.Windows.Forms.Button
    Friend WithEvents OneOpen As System.Windows.Forms.Button
    Friend WithEvents TreeCPTcalc As System.Windows.Forms.TreeListView
    Protected Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnEnterExcel As System.Windows.Forms.Button
End Class
