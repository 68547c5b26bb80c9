Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PhysicalCustomSumForm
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
        Me.components = New System.ComponentModel.Container()
        Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions2 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject5 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject6 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject7 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject8 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.tpnlMain = New System.Windows.Forms.TableLayoutPanel()
        Me.sbtnMoveInto = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnMoveOut = New DevExpress.XtraEditors.SimpleButton()
        Me.grpSumLevel = New System.Windows.Forms.GroupBox()
        Me.sbtnMoveDown = New DevExpress.XtraEditors.SimpleButton()
        Me.tlSumLevel = New DevExpress.XtraTreeList.TreeList()
        Me.tlcName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.sbtnMoveUp = New DevExpress.XtraEditors.SimpleButton()
        Me.grpPropertyList = New System.Windows.Forms.GroupBox()
        Me.gcPropertyList = New DevExpress.XtraGrid.GridControl()
        Me.gvwPropertyList = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcCategory = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.beSearch = New DevExpress.XtraEditors.ButtonEdit()
        Me.sbtnOK = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.chkSumByCustom = New System.Windows.Forms.CheckBox()
        Me.tipAll = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblRemarkType = New System.Windows.Forms.Label()
        Me.cboRemarkType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.tpnlMain.SuspendLayout()
        Me.grpSumLevel.SuspendLayout()
        CType(Me.tlSumLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPropertyList.SuspendLayout()
        CType(Me.gcPropertyList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwPropertyList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.beSearch.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboRemarkType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tpnlMain
        '
        Me.tpnlMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tpnlMain.ColumnCount = 3
        Me.tpnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tpnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 81.0!))
        Me.tpnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tpnlMain.Controls.Add(Me.sbtnMoveInto, 1, 1)
        Me.tpnlMain.Controls.Add(Me.sbtnMoveOut, 1, 3)
        Me.tpnlMain.Controls.Add(Me.grpSumLevel, 2, 0)
        Me.tpnlMain.Controls.Add(Me.grpPropertyList, 0, 0)
        Me.tpnlMain.Location = New System.Drawing.Point(5, 31)
        Me.tpnlMain.Name = "tpnlMain"
        Me.tpnlMain.RowCount = 5
        Me.tpnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tpnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tpnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tpnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tpnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tpnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tpnlMain.Size = New System.Drawing.Size(421, 365)
        Me.tpnlMain.TabIndex = 0
        '
        'sbtnMoveInto
        '
        Me.sbtnMoveInto.Location = New System.Drawing.Point(173, 76)
        Me.sbtnMoveInto.Name = "sbtnMoveInto"
        Me.sbtnMoveInto.Size = New System.Drawing.Size(75, 23)
        Me.sbtnMoveInto.TabIndex = 1
        Me.sbtnMoveInto.Text = "移入>>"
        '
        'sbtnMoveOut
        '
        Me.sbtnMoveOut.Location = New System.Drawing.Point(173, 222)
        Me.sbtnMoveOut.Name = "sbtnMoveOut"
        Me.sbtnMoveOut.Size = New System.Drawing.Size(75, 23)
        Me.sbtnMoveOut.TabIndex = 2
        Me.sbtnMoveOut.Text = "<<移出"
        '
        'grpSumLevel
        '
        Me.grpSumLevel.Controls.Add(Me.sbtnMoveDown)
        Me.grpSumLevel.Controls.Add(Me.tlSumLevel)
        Me.grpSumLevel.Controls.Add(Me.sbtnMoveUp)
        Me.grpSumLevel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpSumLevel.Location = New System.Drawing.Point(254, 3)
        Me.grpSumLevel.Name = "grpSumLevel"
        Me.tpnlMain.SetRowSpan(Me.grpSumLevel, 5)
        Me.grpSumLevel.Size = New System.Drawing.Size(164, 359)
        Me.grpSumLevel.TabIndex = 1
        Me.grpSumLevel.TabStop = False
        Me.grpSumLevel.Text = "级别"
        '
        'sbtnMoveDown
        '
        Me.sbtnMoveDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnMoveDown.Location = New System.Drawing.Point(91, 331)
        Me.sbtnMoveDown.Name = "sbtnMoveDown"
        Me.sbtnMoveDown.Size = New System.Drawing.Size(70, 23)
        Me.sbtnMoveDown.TabIndex = 4
        Me.sbtnMoveDown.Text = "下移"
        '
        'tlSumLevel
        '
        Me.tlSumLevel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlSumLevel.Appearance.FocusedCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.tlSumLevel.Appearance.FocusedCell.Options.UseBackColor = True
        Me.tlSumLevel.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlcName})
        Me.tlSumLevel.Location = New System.Drawing.Point(3, 17)
        Me.tlSumLevel.LookAndFeel.UseDefaultLookAndFeel = False
        Me.tlSumLevel.LookAndFeel.UseWindowsXPTheme = True
        Me.tlSumLevel.Name = "tlSumLevel"
        Me.tlSumLevel.OptionsView.ShowColumns = False
        Me.tlSumLevel.OptionsView.ShowIndicator = False
        Me.tlSumLevel.Size = New System.Drawing.Size(158, 308)
        Me.tlSumLevel.TabIndex = 0
        '
        'tlcName
        '
        Me.tlcName.Caption = "属性"
        Me.tlcName.FieldName = "Name"
        Me.tlcName.Name = "tlcName"
        Me.tlcName.OptionsColumn.AllowEdit = False
        Me.tlcName.Visible = True
        Me.tlcName.VisibleIndex = 0
        '
        'sbtnMoveUp
        '
        Me.sbtnMoveUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnMoveUp.Location = New System.Drawing.Point(3, 331)
        Me.sbtnMoveUp.Name = "sbtnMoveUp"
        Me.sbtnMoveUp.Size = New System.Drawing.Size(70, 23)
        Me.sbtnMoveUp.TabIndex = 3
        Me.sbtnMoveUp.Text = "上移"
        '
        'grpPropertyList
        '
        Me.grpPropertyList.Controls.Add(Me.gcPropertyList)
        Me.grpPropertyList.Controls.Add(Me.beSearch)
        Me.grpPropertyList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpPropertyList.Location = New System.Drawing.Point(3, 3)
        Me.grpPropertyList.Name = "grpPropertyList"
        Me.tpnlMain.SetRowSpan(Me.grpPropertyList, 5)
        Me.grpPropertyList.Size = New System.Drawing.Size(164, 359)
        Me.grpPropertyList.TabIndex = 1
        Me.grpPropertyList.TabStop = False
        Me.grpPropertyList.Text = "构件属性"
        '
        'gcPropertyList
        '
        Me.gcPropertyList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcPropertyList.Location = New System.Drawing.Point(3, 37)
        Me.gcPropertyList.MainView = Me.gvwPropertyList
        Me.gcPropertyList.Name = "gcPropertyList"
        Me.gcPropertyList.Size = New System.Drawing.Size(158, 319)
        Me.gcPropertyList.TabIndex = 0
        Me.gcPropertyList.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwPropertyList})
        '
        'gvwPropertyList
        '
        Me.gvwPropertyList.Appearance.FocusedCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.gvwPropertyList.Appearance.FocusedCell.Options.UseBackColor = True
        Me.gvwPropertyList.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcCategory, Me.gdcName})
        Me.gvwPropertyList.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.gvwPropertyList.GridControl = Me.gcPropertyList
        Me.gvwPropertyList.GroupCount = 1
        Me.gvwPropertyList.IndicatorWidth = 30
        Me.gvwPropertyList.Name = "gvwPropertyList"
        Me.gvwPropertyList.OptionsView.ShowColumnHeaders = False
        Me.gvwPropertyList.OptionsView.ShowGroupPanel = False
        Me.gvwPropertyList.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.gdcCategory, DevExpress.Data.ColumnSortOrder.Ascending), New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.gdcName, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'gdcCategory
        '
        Me.gdcCategory.Caption = "组别"
        Me.gdcCategory.FieldName = "Category"
        Me.gdcCategory.Name = "gdcCategory"
        Me.gdcCategory.Visible = True
        Me.gdcCategory.VisibleIndex = 0
        '
        'gdcName
        '
        Me.gdcName.Caption = "属性"
        Me.gdcName.FieldName = "Name"
        Me.gdcName.Name = "gdcName"
        Me.gdcName.OptionsColumn.AllowEdit = False
        Me.gdcName.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.gdcName.Visible = True
        Me.gdcName.VisibleIndex = 0
        '
        'beSearch
        '
        Me.beSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.beSearch.Location = New System.Drawing.Point(3, 17)
        Me.beSearch.Name = "beSearch"
        Me.beSearch.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Search, "查找", -1, True, True, False, EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default), New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Clear, "清除", -1, True, True, False, EditorButtonImageOptions2, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject5, SerializableAppearanceObject6, SerializableAppearanceObject7, SerializableAppearanceObject8, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.beSearch.Properties.NullValuePrompt = "输入要查找的文本"
        Me.beSearch.Size = New System.Drawing.Size(158, 20)
        Me.beSearch.TabIndex = 3
        '
        'sbtnOK
        '
        Me.sbtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnOK.Location = New System.Drawing.Point(118, 402)
        Me.sbtnOK.Name = "sbtnOK"
        Me.sbtnOK.Size = New System.Drawing.Size(75, 23)
        Me.sbtnOK.TabIndex = 1
        Me.sbtnOK.Text = "确定"
        '
        'sbtnCancel
        '
        Me.sbtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.sbtnCancel.Location = New System.Drawing.Point(209, 402)
        Me.sbtnCancel.Name = "sbtnCancel"
        Me.sbtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.sbtnCancel.TabIndex = 2
        Me.sbtnCancel.Text = "取消"
        '
        'chkSumByCustom
        '
        Me.chkSumByCustom.AutoSize = True
        Me.chkSumByCustom.Location = New System.Drawing.Point(1, 3)
        Me.chkSumByCustom.Name = "chkSumByCustom"
        Me.chkSumByCustom.Padding = New System.Windows.Forms.Padding(7, 3, 0, 0)
        Me.chkSumByCustom.Size = New System.Drawing.Size(151, 19)
        Me.chkSumByCustom.TabIndex = 3
        Me.chkSumByCustom.Text = "使用自定义分级汇总。"
        Me.tipAll.SetToolTip(Me.chkSumByCustom, "采用自定义分级汇总模式，实物量报表将不支持编辑。")
        Me.chkSumByCustom.UseVisualStyleBackColor = True
        '
        'lblRemarkType
        '
        Me.lblRemarkType.AutoSize = True
        Me.lblRemarkType.Location = New System.Drawing.Point(184, 8)
        Me.lblRemarkType.Name = "lblRemarkType"
        Me.lblRemarkType.Size = New System.Drawing.Size(113, 12)
        Me.lblRemarkType.TabIndex = 5
        Me.lblRemarkType.Text = "竖向管线计算式备注"
        '
        'cboRemarkType
        '
        Me.cboRemarkType.Location = New System.Drawing.Point(300, 3)
        Me.cboRemarkType.Name = "cboRemarkType"
        Me.cboRemarkType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboRemarkType.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cboRemarkType.Size = New System.Drawing.Size(118, 20)
        Me.cboRemarkType.TabIndex = 6
        '
        'PhysicalCustomSumForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.sbtnCancel
        Me.ClientSize = New System.Drawing.Size(430, 431)
        Me.Controls.Add(Me.cboRemarkType)
        Me.Controls.Add(Me.lblRemarkType)
        Me.Controls.Add(Me.chkSumByCustom)
        Me.Controls.Add(Me.sbtnCancel)
        Me.Controls.Add(Me.sbtnOK)
        Me.Controls.Add(Me.tpnlMain)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(350, 350)
        Me.Name = "PhysicalCustomSumForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "计算设置"
        Me.tpnlMain.ResumeLayout(False)
        Me.grpSumLevel.ResumeLayout(False)
        CType(Me.tlSumLevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPropertyList.ResumeLayout(False)
        CType(Me.gcPropertyList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwPropertyList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.beSearch.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboRemarkType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents tpnlMain As TableLayoutPanel
    Friend WithEvents sbtnMoveInto As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnMoveOut As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpSumLevel As GroupBox
    Friend WithEvents tlSumLevel As DevExpress.XtraTreeList.TreeList
    Friend WithEvents grpPropertyList As GroupBox
    Friend WithEvents gcPropertyList As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwPropertyList As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents sbtnOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkSumByCustom As CheckBox
    Friend WithEvents tlcName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents gdcCategory As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents sbtnMoveDown As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnMoveUp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents beSearch As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents tipAll As ToolTip
    Friend WithEvents lblRemarkType As Label
    Friend WithEvents cboRemarkType As DevExpress.XtraEditors.ComboBoxEdit
End Class
End Namespace
