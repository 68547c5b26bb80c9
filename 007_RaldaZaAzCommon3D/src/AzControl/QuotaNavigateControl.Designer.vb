Imports RaldaZa.NetExtension.ControlEx
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid

Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class QuotaNavigateControl
    Inherits System.Windows.Forms.UserControl

    'Component 重写 Dispose 以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.tpnlMain = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSearchQuota = New System.Windows.Forms.Label()
        Me.lblQuotaType = New System.Windows.Forms.Label()
        Me.tvwQuotaList = New RaldaZa.NetExtension.ControlEx.TreeViewEx()
        Me.txtQuotaSearchText = New DevExpress.XtraEditors.TextEdit()
        Me.gcQuotaItem = New DevExpress.XtraGrid.GridControl()
        Me.gvwQuotaItem = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcQuotaItemCode = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcQuotaItemName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcQuotaUnit = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.lblQuotaItemCallType = New System.Windows.Forms.Label()
        Me.radAddQuota = New System.Windows.Forms.RadioButton()
        Me.radInsertQuota = New System.Windows.Forms.RadioButton()
        Me.radReplaceQuota = New System.Windows.Forms.RadioButton()
        Me.tpnlMain.SuspendLayout()
        CType(Me.txtQuotaSearchText.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcQuotaItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwQuotaItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tpnlMain
        '
        Me.tpnlMain.ColumnCount = 6
        Me.tpnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tpnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 180.0!))
        Me.tpnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.tpnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 71.0!))
        Me.tpnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 71.0!))
        Me.tpnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tpnlMain.Controls.Add(Me.lblSearchQuota, 0, 2)
        Me.tpnlMain.Controls.Add(Me.lblQuotaType, 0, 0)
        Me.tpnlMain.Controls.Add(Me.tvwQuotaList, 0, 1)
        Me.tpnlMain.Controls.Add(Me.txtQuotaSearchText, 1, 2)
        Me.tpnlMain.Controls.Add(Me.gcQuotaItem, 2, 0)
        Me.tpnlMain.Controls.Add(Me.lblQuotaItemCallType, 2, 2)
        Me.tpnlMain.Controls.Add(Me.radAddQuota, 3, 2)
        Me.tpnlMain.Controls.Add(Me.radInsertQuota, 4, 2)
        Me.tpnlMain.Controls.Add(Me.radReplaceQuota, 5, 2)
        Me.tpnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpnlMain.Location = New System.Drawing.Point(0, 0)
        Me.tpnlMain.Name = "tpnlMain"
        Me.tpnlMain.RowCount = 3
        Me.tpnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tpnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tpnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.tpnlMain.Size = New System.Drawing.Size(950, 350)
        Me.tpnlMain.TabIndex = 0
        '
        'lblSearchQuota
        '
        Me.lblSearchQuota.AutoSize = True
        Me.lblSearchQuota.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSearchQuota.Location = New System.Drawing.Point(0, 323)
        Me.lblSearchQuota.Margin = New System.Windows.Forms.Padding(0)
        Me.lblSearchQuota.Name = "lblSearchQuota"
        Me.lblSearchQuota.Size = New System.Drawing.Size(40, 27)
        Me.lblSearchQuota.TabIndex = 10
        Me.lblSearchQuota.Text = "查找:"
        Me.lblSearchQuota.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblQuotaType
        '
        Me.lblQuotaType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tpnlMain.SetColumnSpan(Me.lblQuotaType, 2)
        Me.lblQuotaType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblQuotaType.Location = New System.Drawing.Point(0, 0)
        Me.lblQuotaType.Margin = New System.Windows.Forms.Padding(0)
        Me.lblQuotaType.Name = "lblQuotaType"
        Me.lblQuotaType.Size = New System.Drawing.Size(220, 20)
        Me.lblQuotaType.TabIndex = 8
        Me.lblQuotaType.Text = "未指定"
        Me.lblQuotaType.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tvwQuotaList
        '
        Me.tvwQuotaList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tpnlMain.SetColumnSpan(Me.tvwQuotaList, 2)
        Me.tvwQuotaList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwQuotaList.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.tvwQuotaList.ForeColor = System.Drawing.Color.Black
        Me.tvwQuotaList.HideSelection = False
        Me.tvwQuotaList.IsRaiseDoubleClick = True
        Me.tvwQuotaList.IsSelectNodeOnRightClick = False
        Me.tvwQuotaList.Location = New System.Drawing.Point(0, 20)
        Me.tvwQuotaList.Margin = New System.Windows.Forms.Padding(0)
        Me.tvwQuotaList.Name = "tvwQuotaList"
        Me.tvwQuotaList.Size = New System.Drawing.Size(220, 303)
        Me.tvwQuotaList.TabIndex = 9
        Me.tvwQuotaList.Tag = "110"
        '
        'txtQuotaSearchText
        '
        Me.txtQuotaSearchText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtQuotaSearchText.Location = New System.Drawing.Point(40, 326)
        Me.txtQuotaSearchText.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.txtQuotaSearchText.Name = "txtQuotaSearchText"
        Me.txtQuotaSearchText.Properties.NullValuePrompt = "请输入要查找的关键字"
        Me.txtQuotaSearchText.Size = New System.Drawing.Size(180, 20)
        Me.txtQuotaSearchText.TabIndex = 11
        Me.txtQuotaSearchText.Tag = "69"
        '
        'gcQuotaItem
        '
        Me.tpnlMain.SetColumnSpan(Me.gcQuotaItem, 4)
        Me.gcQuotaItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcQuotaItem.Location = New System.Drawing.Point(223, 0)
        Me.gcQuotaItem.MainView = Me.gvwQuotaItem
        Me.gcQuotaItem.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.gcQuotaItem.Name = "gcQuotaItem"
        Me.tpnlMain.SetRowSpan(Me.gcQuotaItem, 2)
        Me.gcQuotaItem.Size = New System.Drawing.Size(724, 323)
        Me.gcQuotaItem.TabIndex = 12
        Me.gcQuotaItem.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwQuotaItem})
        '
        'gvwQuotaItem
        '
        Me.gvwQuotaItem.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcQuotaItemCode, Me.gdcQuotaItemName, Me.gdcQuotaUnit})
        Me.gvwQuotaItem.GridControl = Me.gcQuotaItem
        Me.gvwQuotaItem.IndicatorWidth = 45
        Me.gvwQuotaItem.Name = "gvwQuotaItem"
        Me.gvwQuotaItem.OptionsCustomization.AllowColumnMoving = False
        Me.gvwQuotaItem.OptionsCustomization.AllowFilter = False
        Me.gvwQuotaItem.OptionsCustomization.AllowGroup = False
        Me.gvwQuotaItem.OptionsCustomization.AllowSort = False
        Me.gvwQuotaItem.OptionsView.ShowGroupPanel = False
        '
        'gdcQuotaItemCode
        '
        Me.gdcQuotaItemCode.Caption = "编号"
        Me.gdcQuotaItemCode.FieldName = "ItemCode"
        Me.gdcQuotaItemCode.Name = "gdcQuotaItemCode"
        Me.gdcQuotaItemCode.OptionsColumn.AllowEdit = False
        Me.gdcQuotaItemCode.Visible = True
        Me.gdcQuotaItemCode.VisibleIndex = 0
        Me.gdcQuotaItemCode.Width = 122
        '
        'gdcQuotaItemName
        '
        Me.gdcQuotaItemName.Caption = "名称"
        Me.gdcQuotaItemName.FieldName = "ItemName"
        Me.gdcQuotaItemName.Name = "gdcQuotaItemName"
        Me.gdcQuotaItemName.OptionsColumn.AllowEdit = False
        Me.gdcQuotaItemName.Visible = True
        Me.gdcQuotaItemName.VisibleIndex = 1
        Me.gdcQuotaItemName.Width = 772
        '
        'gdcQuotaUnit
        '
        Me.gdcQuotaUnit.Caption = "单位"
        Me.gdcQuotaUnit.FieldName = "Unit"
        Me.gdcQuotaUnit.Name = "gdcQuotaUnit"
        Me.gdcQuotaUnit.OptionsColumn.AllowEdit = False
        Me.gdcQuotaUnit.Visible = True
        Me.gdcQuotaUnit.VisibleIndex = 2
        '
        'lblQuotaItemCallType
        '
        Me.lblQuotaItemCallType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblQuotaItemCallType.Location = New System.Drawing.Point(223, 323)
        Me.lblQuotaItemCallType.Name = "lblQuotaItemCallType"
        Me.lblQuotaItemCallType.Size = New System.Drawing.Size(69, 27)
        Me.lblQuotaItemCallType.TabIndex = 48
        Me.lblQuotaItemCallType.Text = "调用方式："
        Me.lblQuotaItemCallType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'radAddQuota
        '
        Me.radAddQuota.Checked = True
        Me.radAddQuota.Dock = System.Windows.Forms.DockStyle.Fill
        Me.radAddQuota.Location = New System.Drawing.Point(298, 326)
        Me.radAddQuota.Name = "radAddQuota"
        Me.radAddQuota.Size = New System.Drawing.Size(65, 21)
        Me.radAddQuota.TabIndex = 50
        Me.radAddQuota.TabStop = True
        Me.radAddQuota.Text = "增加"
        Me.radAddQuota.UseVisualStyleBackColor = True
        '
        'radInsertQuota
        '
        Me.radInsertQuota.Dock = System.Windows.Forms.DockStyle.Fill
        Me.radInsertQuota.Location = New System.Drawing.Point(369, 326)
        Me.radInsertQuota.Name = "radInsertQuota"
        Me.radInsertQuota.Size = New System.Drawing.Size(65, 21)
        Me.radInsertQuota.TabIndex = 51
        Me.radInsertQuota.Text = "插入"
        Me.radInsertQuota.UseVisualStyleBackColor = True
        '
        'radReplaceQuota
        '
        Me.radReplaceQuota.Dock = System.Windows.Forms.DockStyle.Fill
        Me.radReplaceQuota.Location = New System.Drawing.Point(440, 326)
        Me.radReplaceQuota.Name = "radReplaceQuota"
        Me.radReplaceQuota.Size = New System.Drawing.Size(507, 21)
        Me.radReplaceQuota.TabIndex = 52
        Me.radReplaceQuota.Text = "替换"
        Me.radReplaceQuota.UseVisualStyleBackColor = True
        '
        'QuotaNavigateControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tpnlMain)
        Me.Name = "QuotaNavigateControl"
        Me.Size = New System.Drawing.Size(950, 350)
        Me.tpnlMain.ResumeLayout(False)
        Me.tpnlMain.PerformLayout()
        CType(Me.txtQuotaSearchText.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcQuotaItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwQuotaItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tpnlMain As TableLayoutPanel
    Friend WithEvents lblQuotaType As Label
    Friend WithEvents tvwQuotaList As TreeViewEx
    Friend WithEvents lblSearchQuota As Label
    Friend WithEvents txtQuotaSearchText As TextEdit
    Friend WithEvents gcQuotaItem As GridControl
    Friend WithEvents gvwQuotaItem As GridView
    Friend WithEvents gdcQuotaItemCode As GridColumn
    Friend WithEvents gdcQuotaItemName As GridColumn
    Friend WithEvents gdcQuotaUnit As GridColumn
    Friend WithEvents lblQuotaItemCallType As Label
    Friend WithEvents radAddQuota As RadioButton
    Friend WithEvents radInsertQuota As RadioButton
    Friend WithEvents radReplaceQuota As RadioButton

End Class
End Namespace
