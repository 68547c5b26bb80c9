<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AZAllElemCalcFrm_GALROLIN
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.trvCPTType = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.trvFloor = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn3 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.btnCalc = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.chkAccessories = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.treeRevitModelName = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn4 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.GroupBox2.SuspendLayout()
        CType(Me.trvCPTType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.trvFloor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAccessories.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.treeRevitModelName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.trvCPTType)
        Me.GroupBox2.Location = New System.Drawing.Point(205, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(197, 370)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "专业族类型"
        '
        'trvCPTType
        '
        Me.trvCPTType.Appearance.Empty.BackColor = System.Drawing.Color.White
        Me.trvCPTType.Appearance.Empty.Options.UseBackColor = True
        Me.trvCPTType.Appearance.EvenRow.BackColor = System.Drawing.Color.White
        Me.trvCPTType.Appearance.EvenRow.Options.UseBackColor = True
        Me.trvCPTType.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn2})
        Me.trvCPTType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvCPTType.Location = New System.Drawing.Point(3, 17)
        Me.trvCPTType.LookAndFeel.UseDefaultLookAndFeel = False
        Me.trvCPTType.Name = "trvCPTType"
        Me.trvCPTType.OptionsBehavior.AllowBoundCheckBoxesInVirtualMode = True
        Me.trvCPTType.OptionsBehavior.AllowRecursiveNodeChecking = True
        Me.trvCPTType.OptionsBehavior.Editable = False
        Me.trvCPTType.OptionsView.ShowCheckBoxes = True
        Me.trvCPTType.OptionsView.ShowColumns = False
        Me.trvCPTType.OptionsView.ShowFirstLines = False
        Me.trvCPTType.OptionsView.ShowIndicator = False
        Me.trvCPTType.Size = New System.Drawing.Size(191, 350)
        Me.trvCPTType.TabIndex = 10
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.Caption = "名称"
        Me.TreeListColumn2.FieldName = "TreeListColumn2"
        Me.TreeListColumn2.Name = "名称"
        Me.TreeListColumn2.Visible = True
        Me.TreeListColumn2.VisibleIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.trvFloor)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 18)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(186, 370)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "楼层"
        Me.GroupBox1.Visible = False
        '
        'trvFloor
        '
        Me.trvFloor.Appearance.Empty.BackColor = System.Drawing.Color.White
        Me.trvFloor.Appearance.Empty.Options.UseBackColor = True
        Me.trvFloor.Appearance.EvenRow.BackColor = System.Drawing.Color.White
        Me.trvFloor.Appearance.EvenRow.Options.UseBackColor = True
        Me.trvFloor.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn3})
        Me.trvFloor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvFloor.Location = New System.Drawing.Point(3, 17)
        Me.trvFloor.LookAndFeel.UseDefaultLookAndFeel = False
        Me.trvFloor.Name = "trvFloor"
        Me.trvFloor.OptionsBehavior.AllowBoundCheckBoxesInVirtualMode = True
        Me.trvFloor.OptionsBehavior.AllowRecursiveNodeChecking = True
        Me.trvFloor.OptionsView.ShowCheckBoxes = True
        Me.trvFloor.OptionsView.ShowColumns = False
        Me.trvFloor.OptionsView.ShowFirstLines = False
        Me.trvFloor.OptionsView.ShowIndicator = False
        Me.trvFloor.Size = New System.Drawing.Size(180, 350)
        Me.trvFloor.TabIndex = 11
        Me.trvFloor.Visible = False
        '
        'TreeListColumn3
        '
        Me.TreeListColumn3.Caption = "名称"
        Me.TreeListColumn3.FieldName = "TreeListColumn2"
        Me.TreeListColumn3.Name = "TreeListColumn3"
        Me.TreeListColumn3.Visible = True
        Me.TreeListColumn3.VisibleIndex = 0
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "标高"
        Me.TreeListColumn1.FieldName = "标高"
        Me.TreeListColumn1.Name = "标高"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'btnCalc
        '
        Me.btnCalc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCalc.Location = New System.Drawing.Point(217, 392)
        Me.btnCalc.Name = "btnCalc"
        Me.btnCalc.Size = New System.Drawing.Size(75, 23)
        Me.btnCalc.TabIndex = 8
        Me.btnCalc.Text = "计算"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(310, 392)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 9
        Me.btnClose.Text = "关闭"
        '
        'chkAccessories
        '
        Me.chkAccessories.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAccessories.EditValue = True
        Me.chkAccessories.Location = New System.Drawing.Point(33, 394)
        Me.chkAccessories.Name = "chkAccessories"
        Me.chkAccessories.Properties.Caption = "是否包含构件"
        Me.chkAccessories.Size = New System.Drawing.Size(122, 19)
        Me.chkAccessories.TabIndex = 10
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.treeRevitModelName)
        Me.GroupBox3.Location = New System.Drawing.Point(13, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(186, 370)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "链接模型"
        '
        'treeRevitModelName
        '
        Me.treeRevitModelName.Appearance.Empty.BackColor = System.Drawing.Color.White
        Me.treeRevitModelName.Appearance.Empty.Options.UseBackColor = True
        Me.treeRevitModelName.Appearance.EvenRow.BackColor = System.Drawing.Color.White
        Me.treeRevitModelName.Appearance.EvenRow.Options.UseBackColor = True
        Me.treeRevitModelName.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn4})
        Me.treeRevitModelName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeRevitModelName.Location = New System.Drawing.Point(3, 17)
        Me.treeRevitModelName.LookAndFeel.UseDefaultLookAndFeel = False
        Me.treeRevitModelName.Name = "treeRevitModelName"
        Me.treeRevitModelName.OptionsBehavior.AllowBoundCheckBoxesInVirtualMode = True
        Me.treeRevitModelName.OptionsBehavior.AllowRecursiveNodeChecking = True
        Me.treeRevitModelName.OptionsBehavior.Editable = False
        Me.treeRevitModelName.OptionsView.ShowCheckBoxes = True
        Me.treeRevitModelName.OptionsView.ShowColumns = False
        Me.treeRevitModelName.OptionsView.ShowFirstLines = False
        Me.treeRevitModelName.OptionsView.ShowIndicator = False
        Me.treeRevitModelName.Size = New System.Drawing.Size(180, 350)
        Me.treeRevitModelName.TabIndex = 11
        '
        'TreeListColumn4
        '
        Me.TreeListColumn4.Caption = "名称"
        Me.TreeListColumn4.FieldName = "TreeListColumn2"
        Me.TreeListColumn4.Name = "TreeListColumn4"
        Me.TreeListColumn4.Visible = True
        Me.TreeListColumn4.VisibleIndex = 0
        '
        'AZAllElemCalcFrm_GALROLIN
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(414, 432)
        Me.Controls.Add(Me.chkAccessories)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnCalc)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(550, 550)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(430, 470)
        Me.Name = "AZAllElemCalcFrm_GALROLIN"
        Me.ShowIcon = False
        Me.Text = "全体批量说明文本"
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.trvCPTType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.trvFloor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAccessories.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.treeRevitModelName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents btnCalc As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents trvCPTType As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents chkAccessories As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents trvFloor As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn3 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents treeRevitModelName As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn4 As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
