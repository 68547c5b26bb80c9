<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FamilyForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FamilyForm))
        Me.TabControlType = New System.Windows.Forms.TabControl
        Me.Tabjz = New System.Windows.Forms.TabPage
        Me.Tabjps = New System.Windows.Forms.TabPage
        Me.Tabnt = New System.Windows.Forms.TabPage
        Me.Tabdq = New System.Windows.Forms.TabPage
        Me.Tablxb = New System.Windows.Forms.TabPage
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.TreeViewFamilyType = New System.Windows.Forms.TreeView
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.TableLayoutPnl = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtseach = New System.Windows.Forms.TextBox
        Me.Btn_Search = New System.Windows.Forms.Button
        Me.splCenter = New System.Windows.Forms.SplitContainer
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.picbClose = New System.Windows.Forms.PictureBox
        Me.picbImg = New System.Windows.Forms.PictureBox
        Me.lbTypePath = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lbFamilyName = New System.Windows.Forms.Label
        Me.TabControlType.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.splCenter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splCenter.Panel1.SuspendLayout()
        Me.splCenter.Panel2.SuspendLayout()
        Me.splCenter.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picbClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picbImg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControlType
        '
        Me.TabControlType.Controls.Add(Me.Tabjz)
        Me.TabControlType.Controls.Add(Me.Tabjps)
        Me.TabControlType.Controls.Add(Me.Tabnt)
        Me.TabControlType.Controls.Add(Me.Tabdq)
        Me.TabControlType.Controls.Add(Me.Tablxb)
        Me.TabControlType.Controls.Add(Me.TabPage1)
        Me.TabControlType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlType.Location = New System.Drawing.Point(0, 0)
        Me.TabControlType.Name = "TabControlType"
        Me.TabControlType.SelectedIndex = 0
        Me.TabControlType.Size = New System.Drawing.Size(793, 498)
        Me.TabControlType.TabIndex = 0
        '
        'Tabjz
        '
        Me.Tabjz.Location = New System.Drawing.Point(4, 22)
        Me.Tabjz.Name = "Tabjz"
        Me.Tabjz.Padding = New System.Windows.Forms.Padding(3)
        Me.Tabjz.Size = New System.Drawing.Size(785, 472)
        Me.Tabjz.TabIndex = 0
        Me.Tabjz.Text = "基座"
        Me.Tabjz.UseVisualStyleBackColor = True
        '
        'Tabjps
        '
        Me.Tabjps.Location = New System.Drawing.Point(4, 22)
        Me.Tabjps.Name = "Tabjps"
        Me.Tabjps.Padding = New System.Windows.Forms.Padding(3)
        Me.Tabjps.Size = New System.Drawing.Size(785, 472)
        Me.Tabjps.TabIndex = 2
        Me.Tabjps.Text = "家具配商"
        Me.Tabjps.UseVisualStyleBackColor = True
        '
        'Tabnt
        '
        Me.Tabnt.Location = New System.Drawing.Point(4, 22)
        Me.Tabnt.Name = "Tabnt"
        Me.Tabnt.Padding = New System.Windows.Forms.Padding(3)
        Me.Tabnt.Size = New System.Drawing.Size(785, 472)
        Me.Tabnt.TabIndex = 3
        Me.Tabnt.Text = "内饰"
        Me.Tabnt.UseVisualStyleBackColor = True
        '
        'Tabdq
        '
        Me.Tabdq.Location = New System.Drawing.Point(4, 22)
        Me.Tabdq.Name = "Tabdq"
        Me.Tabdq.Padding = New System.Windows.Forms.Padding(3)
        Me.Tabdq.Size = New System.Drawing.Size(785, 472)
        Me.Tabdq.TabIndex = 4
        Me.Tabdq.Text = "导墙"
        Me.Tabdq.UseVisualStyleBackColor = True
        '
        'Tablxb
        '
        Me.Tablxb.Location = New System.Drawing.Point(4, 22)
        Me.Tablxb.Name = "Tablxb"
        Me.Tablxb.Size = New System.Drawing.Size(785, 472)
        Me.Tablxb.TabIndex = 5
        Me.Tablxb.Text = "立面板"
        Me.Tablxb.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SplitContainer1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(785, 472)
        Me.TabPage1.TabIndex = 6
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeViewFamilyType)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(779, 466)
        Me.SplitContainer1.SplitterDistance = 149
        Me.SplitContainer1.TabIndex = 7
        Me.SplitContainer1.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Button4)
        Me.Panel2.Controls.Add(Me.Button3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 438)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(149, 28)
        Me.Panel2.TabIndex = 4
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(71, 2)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(60, 23)
        Me.Button4.TabIndex = 0
        Me.Button4.Text = "收回"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(5, 2)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(60, 23)
        Me.Button3.TabIndex = 0
        Me.Button3.Text = "展开"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TreeViewFamilyType
        '
        Me.TreeViewFamilyType.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewFamilyType.Name = "TreeViewFamilyType"
        Me.TreeViewFamilyType.Size = New System.Drawing.Size(149, 434)
        Me.TreeViewFamilyType.TabIndex = 3
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.TableLayoutPnl)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer2.Size = New System.Drawing.Size(626, 466)
        Me.SplitContainer2.SplitterDistance = 433
        Me.SplitContainer2.TabIndex = 8
        '
        'TableLayoutPnl
        '
        Me.TableLayoutPnl.BackColor = System.Drawing.Color.White
        Me.TableLayoutPnl.ColumnCount = 5
        Me.TableLayoutPnl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPnl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPnl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPnl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPnl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 146.0!))
        Me.TableLayoutPnl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPnl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPnl.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPnl.Name = "TableLayoutPnl"
        Me.TableLayoutPnl.RowCount = 2
        Me.TableLayoutPnl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPnl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPnl.Size = New System.Drawing.Size(626, 433)
        Me.TableLayoutPnl.TabIndex = 4
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.TextBox1)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(626, 29)
        Me.Panel1.TabIndex = 7
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(101, 2)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "下一页"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(20, 1)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "上一页"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Location = New System.Drawing.Point(221, 2)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(69, 21)
        Me.TextBox1.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(305, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(179, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "1/2 总页数2,每页6,总数8"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(182, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "跳转"
        '
        'txtseach
        '
        Me.txtseach.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtseach.Location = New System.Drawing.Point(10, 2)
        Me.txtseach.Name = "txtseach"
        Me.txtseach.Size = New System.Drawing.Size(100, 21)
        Me.txtseach.TabIndex = 8
        '
        'Btn_Search
        '
        Me.Btn_Search.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Search.Location = New System.Drawing.Point(116, 0)
        Me.Btn_Search.Name = "Btn_Search"
        Me.Btn_Search.Size = New System.Drawing.Size(68, 23)
        Me.Btn_Search.TabIndex = 9
        Me.Btn_Search.Text = "查询"
        Me.Btn_Search.UseVisualStyleBackColor = True
        '
        'splCenter
        '
        Me.splCenter.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splCenter.Location = New System.Drawing.Point(0, 0)
        Me.splCenter.Name = "splCenter"
        '
        'splCenter.Panel1
        '
        Me.splCenter.Panel1.Controls.Add(Me.Panel3)
        Me.splCenter.Panel1.Controls.Add(Me.TabControlType)
        '
        'splCenter.Panel2
        '
        Me.splCenter.Panel2.Controls.Add(Me.GridControl1)
        Me.splCenter.Panel2.Controls.Add(Me.picbClose)
        Me.splCenter.Panel2.Controls.Add(Me.picbImg)
        Me.splCenter.Panel2.Controls.Add(Me.lbTypePath)
        Me.splCenter.Panel2.Controls.Add(Me.Label1)
        Me.splCenter.Panel2.Controls.Add(Me.lbFamilyName)
        Me.splCenter.Size = New System.Drawing.Size(1025, 498)
        Me.splCenter.SplitterDistance = 793
        Me.splCenter.TabIndex = 6
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.Controls.Add(Me.Btn_Search)
        Me.Panel3.Controls.Add(Me.txtseach)
        Me.Panel3.Location = New System.Drawing.Point(599, -1)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(187, 24)
        Me.Panel3.TabIndex = 10
        '
        'GridControl1
        '
        Me.GridControl1.Location = New System.Drawing.Point(9, 153)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(211, 333)
        Me.GridControl1.TabIndex = 14
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.GroupCount = 1
        Me.GridView1.GroupFormat = "[#image]{1}"
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsBehavior.ReadOnly = True
        Me.GridView1.OptionsCustomization.AllowColumnMoving = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        Me.GridView1.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn1, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "项目"
        Me.GridColumn1.FieldName = "AttributeGroup"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "WRE"
        Me.GridColumn2.FieldName = "AttributeName"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 0
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "值"
        Me.GridColumn3.FieldName = "AttributeValue"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 1
        '
        'picbClose
        '
        Me.picbClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picbClose.Image = My.Resources.Resources.叉__3_
        Me.picbClose.Location = New System.Drawing.Point(198, 9)
        Me.picbClose.Name = "picbClose"
        Me.picbClose.Size = New System.Drawing.Size(18, 18)
        Me.picbClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picbClose.TabIndex = 9
        Me.picbClose.TabStop = False
        '
        'picbImg
        '
        Me.picbImg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picbImg.BackColor = System.Drawing.Color.White
        Me.picbImg.Location = New System.Drawing.Point(9, 58)
        Me.picbImg.Name = "picbImg"
        Me.picbImg.Size = New System.Drawing.Size(210, 89)
        Me.picbImg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picbImg.TabIndex = 13
        Me.picbImg.TabStop = False
        '
        'lbTypePath
        '
        Me.lbTypePath.AutoSize = True
        Me.lbTypePath.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lbTypePath.Location = New System.Drawing.Point(54, 35)
        Me.lbTypePath.Name = "lbTypePath"
        Me.lbTypePath.Size = New System.Drawing.Size(29, 12)
        Me.lbTypePath.TabIndex = 12
        Me.lbTypePath.Text = "族名"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(7, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "类型："
        '
        'lbFamilyName
        '
        Me.lbFamilyName.AutoSize = True
        Me.lbFamilyName.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lbFamilyName.Location = New System.Drawing.Point(7, 12)
        Me.lbFamilyName.Name = "lbFamilyName"
        Me.lbFamilyName.Size = New System.Drawing.Size(41, 12)
        Me.lbFamilyName.TabIndex = 10
        Me.lbFamilyName.Text = "族编号"
        '
        'FamilyForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1025, 498)
        Me.Controls.Add(Me.splCenter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FamilyForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "族加载"
        Me.TabControlType.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.splCenter.Panel1.ResumeLayout(False)
        Me.splCenter.Panel2.ResumeLayout(False)
        Me.splCenter.Panel2.PerformLayout()
        CType(Me.splCenter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splCenter.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picbClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picbImg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControlType As System.Windows.Forms.TabControl
    Friend WithEvents Tabjz As System.Windows.Forms.TabPage
    Friend WithEvents Tabnt As System.Windows.Forms.TabPage
    Friend WithEvents Tabdq As System.Windows.Forms.TabPage
    Friend WithEvents Tablxb As System.Windows.Forms.TabPage
    Friend WithEvents txtseach As System.Windows.Forms.TextBox
    Friend WithEvents Tabjps As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents TreeViewFamilyType As System.Windows.Forms.TreeView
    Protected WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPnl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Btn_Search As System.Windows.Forms.Button
    Friend WithEvents splCenter As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents picbClose As System.Windows.Forms.PictureBox
    Friend WithEvents picbImg As System.Windows.Forms.PictureBox
    Friend WithEvents lbTypePath As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbFamilyName As System.Windows.Forms.Label
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn


End Class
