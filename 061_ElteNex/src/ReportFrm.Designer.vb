<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportFrm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportFrm))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnCollapsible = New System.Windows.Forms.Button()
        Me.btnExpansion = New System.Windows.Forms.Button()
        Me.trvSpecialty = New PeltaTia.TreeViewExtension()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.PhysicalQuantityReport1 = New RaldaZa.AzCommon3D.AzControl.PhysicalQuantityReport()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.SumQuantityReport1 = New RaldaZa.AzCommon3D.AzControl.SumQuantityReport()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.BillQuotaQuantityReport1 = New RaldaZa.AzCommon3D.AzControl.BillQuotaQuantityReport()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.StandaloneBarDockControl1 = New DevExpress.XtraBars.StandaloneBarDockControl()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.barBtnRefresh = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnOutExcel = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnOutJJ = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnSummarySet = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnCustomumSmary = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnFiltrate = New DevExpress.XtraBars.BarButtonItem()
        Me.barChkLevelShow = New DevExpress.XtraBars.BarCheckItem()
        Me.barChkShowCPTType = New DevExpress.XtraBars.BarCheckItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.barToggSwitcLevelShow = New DevExpress.XtraBars.BarToggleSwitchItem()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarStaticItem1 = New DevExpress.XtraBars.BarStaticItem()
        Me.BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarCheckItem1 = New DevExpress.XtraBars.BarCheckItem()
        Me.BarToggleSwitchItem1 = New DevExpress.XtraBars.BarToggleSwitchItem()
        Me.BarEditItem1 = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.btnCollapsible)
        Me.Panel1.Controls.Add(Me.btnExpansion)
        Me.Panel1.Controls.Add(Me.trvSpecialty)
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(140, 617)
        Me.Panel1.TabIndex = 3
        '
        'btnCollapsible
        '
        Me.btnCollapsible.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCollapsible.Location = New System.Drawing.Point(81, 586)
        Me.btnCollapsible.Name = "btnCollapsible"
        Me.btnCollapsible.Size = New System.Drawing.Size(56, 23)
        Me.btnCollapsible.TabIndex = 2
        Me.btnCollapsible.Text = "收缩"
        Me.btnCollapsible.UseVisualStyleBackColor = True
        '
        'btnExpansion
        '
        Me.btnExpansion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExpansion.Location = New System.Drawing.Point(3, 586)
        Me.btnExpansion.Name = "btnExpansion"
        Me.btnExpansion.Size = New System.Drawing.Size(61, 23)
        Me.btnExpansion.TabIndex = 1
        Me.btnExpansion.Text = "展开"
        Me.btnExpansion.UseVisualStyleBackColor = True
        '
        'trvSpecialty
        '
        Me.trvSpecialty.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trvSpecialty.Location = New System.Drawing.Point(0, 3)
        Me.trvSpecialty.Name = "trvSpecialty"
        Me.trvSpecialty.Size = New System.Drawing.Size(140, 577)
        Me.trvSpecialty.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(0, 39)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1197, 578)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.PhysicalQuantityReport1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1189, 552)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "工程量汇总报表"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'PhysicalQuantityReport1
        '
        Me.PhysicalQuantityReport1.AllowEdit = False
        Me.PhysicalQuantityReport1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PhysicalQuantityReport1.GridLineColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.PhysicalQuantityReport1.Location = New System.Drawing.Point(3, 3)
        Me.PhysicalQuantityReport1.Name = "PhysicalQuantityReport1"
        Me.PhysicalQuantityReport1.PhysicalQuantityItem = Nothing
        Me.PhysicalQuantityReport1.RecursiveSelect = True
        Me.PhysicalQuantityReport1.Size = New System.Drawing.Size(1183, 546)
        Me.PhysicalQuantityReport1.SystemRowBackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.PhysicalQuantityReport1.TabIndex = 0
        Me.PhysicalQuantityReport1.UserFormulaColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PhysicalQuantityReport1.UserRowBackColor = System.Drawing.Color.Orange
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.SumQuantityReport1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1189, 552)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "汇总工程量表"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'SumQuantityReport1
        '
        Me.SumQuantityReport1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SumQuantityReport1.GridLineColor = System.Drawing.Color.Empty
        Me.SumQuantityReport1.Location = New System.Drawing.Point(3, 3)
        Me.SumQuantityReport1.Name = "SumQuantityReport1"
        Me.SumQuantityReport1.Size = New System.Drawing.Size(1183, 546)
        Me.SumQuantityReport1.SumQuantityItem = Nothing
        Me.SumQuantityReport1.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.BillQuotaQuantityReport1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1189, 552)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "清单定额工程量表"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'BillQuotaQuantityReport1
        '
        Me.BillQuotaQuantityReport1.BillItemColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.BillQuotaQuantityReport1.BillQuotaQuantityItem = Nothing
        Me.BillQuotaQuantityReport1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BillQuotaQuantityReport1.FocusedNode = Nothing
        Me.BillQuotaQuantityReport1.GridLineColor = System.Drawing.Color.Empty
        Me.BillQuotaQuantityReport1.Location = New System.Drawing.Point(3, 3)
        Me.BillQuotaQuantityReport1.Name = "BillQuotaQuantityReport1"
        Me.BillQuotaQuantityReport1.QuotaItemColor = System.Drawing.Color.White
        Me.BillQuotaQuantityReport1.Size = New System.Drawing.Size(1183, 546)
        Me.BillQuotaQuantityReport1.TabIndex = 0
        Me.BillQuotaQuantityReport1.UnMatchBillItemColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.StandaloneBarDockControl1)
        Me.Panel2.Controls.Add(Me.TabControl1)
        Me.Panel2.Location = New System.Drawing.Point(158, 12)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1197, 617)
        Me.Panel2.TabIndex = 4
        '
        'StandaloneBarDockControl1
        '
        Me.StandaloneBarDockControl1.CausesValidation = False
        Me.StandaloneBarDockControl1.Location = New System.Drawing.Point(1, 3)
        Me.StandaloneBarDockControl1.Manager = Me.BarManager1
        Me.StandaloneBarDockControl1.Name = "StandaloneBarDockControl1"
        Me.StandaloneBarDockControl1.Size = New System.Drawing.Size(1195, 35)
        Me.StandaloneBarDockControl1.Text = "StandaloneBarDockControl1"
        '
        'BarManager1
        '
        Me.BarManager1.AllowCustomization = False
        Me.BarManager1.AllowQuickCustomization = False
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar1})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.DockControls.Add(Me.StandaloneBarDockControl1)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.barBtnRefresh, Me.barBtnOutExcel, Me.barBtnOutJJ, Me.barBtnSummarySet, Me.barToggSwitcLevelShow, Me.BarButtonItem1, Me.BarStaticItem1, Me.BarButtonItem2, Me.barBtnCustomumSmary, Me.barBtnFiltrate, Me.BarCheckItem1, Me.BarToggleSwitchItem1, Me.BarEditItem1, Me.barChkLevelShow, Me.barChkShowCPTType})
        Me.BarManager1.MaxItemId = 23
        Me.BarManager1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1})
        '
        'Bar1
        '
        Me.Bar1.BarName = "Tools"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Standalone
        Me.Bar1.FloatLocation = New System.Drawing.Point(259, 197)
        Me.Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.barBtnRefresh, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.barBtnOutExcel, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.barBtnOutJJ, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.barBtnSummarySet, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(CType((DevExpress.XtraBars.BarLinkUserDefines.PaintStyle Or DevExpress.XtraBars.BarLinkUserDefines.KeyTip), DevExpress.XtraBars.BarLinkUserDefines), Me.barBtnCustomumSmary, "", False, True, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph, "", ""), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.barBtnFiltrate, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(Me.barChkLevelShow), New DevExpress.XtraBars.LinkPersistInfo(Me.barChkShowCPTType)})
        Me.Bar1.Offset = 1
        Me.Bar1.OptionsBar.AllowDelete = True
        Me.Bar1.StandaloneBarDockControl = Me.StandaloneBarDockControl1
        Me.Bar1.Text = "Tools"
        '
        'barBtnRefresh
        '
        Me.barBtnRefresh.Caption = "刷新数据"
        Me.barBtnRefresh.Id = 7
        Me.barBtnRefresh.ImageOptions.Image = CType(resources.GetObject("barBtnRefresh.ImageOptions.Image"), System.Drawing.Image)
        Me.barBtnRefresh.ImageOptions.LargeImage = CType(resources.GetObject("barBtnRefresh.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.barBtnRefresh.Name = "barBtnRefresh"
        '
        'barBtnOutExcel
        '
        Me.barBtnOutExcel.Caption = "输出Excel"
        Me.barBtnOutExcel.Id = 8
        Me.barBtnOutExcel.ImageOptions.Image = CType(resources.GetObject("barBtnOutExcel.ImageOptions.Image"), System.Drawing.Image)
        Me.barBtnOutExcel.Name = "barBtnOutExcel"
        '
        'barBtnOutJJ
        '
        Me.barBtnOutJJ.Caption = "导出计价文件"
        Me.barBtnOutJJ.Id = 9
        Me.barBtnOutJJ.ImageOptions.Image = CType(resources.GetObject("barBtnOutJJ.ImageOptions.Image"), System.Drawing.Image)
        Me.barBtnOutJJ.Name = "barBtnOutJJ"
        '
        'barBtnSummarySet
        '
        Me.barBtnSummarySet.Caption = "设置工程量"
        Me.barBtnSummarySet.Id = 10
        Me.barBtnSummarySet.ImageOptions.Image = CType(resources.GetObject("barBtnSummarySet.ImageOptions.Image"), System.Drawing.Image)
        Me.barBtnSummarySet.Name = "barBtnSummarySet"
        '
        'barBtnCustomumSmary
        '
        Me.barBtnCustomumSmary.Caption = "自定义汇总"
        Me.barBtnCustomumSmary.Description = "自定义汇总"
        Me.barBtnCustomumSmary.Id = 15
        Me.barBtnCustomumSmary.Name = "barBtnCustomumSmary"
        ToolTipTitleItem1.Text = "自定义汇总"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        Me.barBtnCustomumSmary.SuperTip = SuperToolTip1
        Me.barBtnCustomumSmary.Tag = ""
        '
        'barBtnFiltrate
        '
        Me.barBtnFiltrate.Caption = "筛选"
        Me.barBtnFiltrate.Id = 16
        Me.barBtnFiltrate.ImageOptions.Image = CType(resources.GetObject("barBtnFiltrate.ImageOptions.Image"), System.Drawing.Image)
        Me.barBtnFiltrate.Name = "barBtnFiltrate"
        '
        'barChkLevelShow
        '
        Me.barChkLevelShow.Caption = "按楼层显示"
        Me.barChkLevelShow.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
        Me.barChkLevelShow.Id = 21
        Me.barChkLevelShow.Name = "barChkLevelShow"
        '
        'barChkShowCPTType
        '
        Me.barChkShowCPTType.Caption = "显示属性"
        Me.barChkShowCPTType.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
        Me.barChkShowCPTType.Id = 22
        Me.barChkShowCPTType.Name = "barChkShowCPTType"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Size = New System.Drawing.Size(1367, 0)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 641)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Size = New System.Drawing.Size(1367, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 641)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(1367, 0)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 641)
        '
        'barToggSwitcLevelShow
        '
        Me.barToggSwitcLevelShow.Caption = "按楼层显示"
        Me.barToggSwitcLevelShow.Id = 11
        Me.barToggSwitcLevelShow.Name = "barToggSwitcLevelShow"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "设置工程量"
        Me.BarButtonItem1.Id = 12
        Me.BarButtonItem1.ImageOptions.Image = CType(resources.GetObject("BarButtonItem1.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'BarStaticItem1
        '
        Me.BarStaticItem1.Caption = "BarStaticItem1"
        Me.BarStaticItem1.Id = 13
        Me.BarStaticItem1.Name = "BarStaticItem1"
        '
        'BarButtonItem2
        '
        Me.BarButtonItem2.Caption = "BarButtonItem2"
        Me.BarButtonItem2.Id = 14
        Me.BarButtonItem2.ImageOptions.Image = CType(resources.GetObject("BarButtonItem2.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem2.Name = "BarButtonItem2"
        '
        'BarCheckItem1
        '
        Me.BarCheckItem1.Caption = "显示属性"
        Me.BarCheckItem1.Id = 17
        Me.BarCheckItem1.Name = "BarCheckItem1"
        '
        'BarToggleSwitchItem1
        '
        Me.BarToggleSwitchItem1.Caption = "BarToggleSwitchItem1"
        Me.BarToggleSwitchItem1.Id = 18
        Me.BarToggleSwitchItem1.Name = "BarToggleSwitchItem1"
        '
        'BarEditItem1
        '
        Me.BarEditItem1.Caption = "BarEditItem1"
        Me.BarEditItem1.Edit = Me.RepositoryItemCheckEdit1
        Me.BarEditItem1.Id = 20
        Me.BarEditItem1.Name = "BarEditItem1"
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'BarButtonItem3
        '
        Me.BarButtonItem3.Caption = "导出计价文件"
        Me.BarButtonItem3.Id = 9
        Me.BarButtonItem3.ImageOptions.Image = CType(resources.GetObject("BarButtonItem3.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem3.Name = "BarButtonItem3"
        '
        'ReportFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1367, 641)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "ReportFrm"
        Me.ShowIcon = False
        Me.Text = "ReportFrm"
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents trvSpecialty As PeltaTia.TreeViewExtension
    Friend WithEvents btnCollapsible As System.Windows.Forms.Button
    Friend WithEvents btnExpansion As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents PhysicalQuantityReport1 As RaldaZa.AzCommon3D.AzControl.PhysicalQuantityReport
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents SumQuantityReport1 As RaldaZa.AzCommon3D.AzControl.SumQuantityReport
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents BillQuotaQuantityReport1 As RaldaZa.AzCommon3D.AzControl.BillQuotaQuantityReport
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents StandaloneBarDockControl1 As DevExpress.XtraBars.StandaloneBarDockControl
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barBtnRefresh As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnOutExcel As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnOutJJ As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnSummarySet As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barToggSwitcLevelShow As DevExpress.XtraBars.BarToggleSwitchItem
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarStaticItem1 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem3 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnCustomumSmary As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnFiltrate As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarCheckItem1 As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents BarToggleSwitchItem1 As DevExpress.XtraBars.BarToggleSwitchItem
    Friend WithEvents barChkLevelShow As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents barChkShowCPTType As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents BarEditItem1 As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
End Class
