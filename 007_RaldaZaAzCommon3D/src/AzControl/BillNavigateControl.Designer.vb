Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BillNavigateControl
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Me.gcBillItem = New DevExpress.XtraGrid.GridControl
        Me.gvwBillItem = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.gdcBillItemCode = New DevExpress.XtraGrid.Columns.GridColumn
        Me.gdcBillItemName = New DevExpress.XtraGrid.Columns.GridColumn
        Me.gdcBillItemUnit = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.tvwBillList = New RaldaZa.NetExtension.ControlEx.TreeViewEx
        Me.lblBillType = New System.Windows.Forms.Label
        Me.tpnlMain = New System.Windows.Forms.TableLayoutPanel
        Me.lblItemCallType = New System.Windows.Forms.Label
        Me.radAddBill = New System.Windows.Forms.RadioButton
        Me.radReplaceBill = New System.Windows.Forms.RadioButton
        Me.txtBillSearchText = New DevExpress.XtraEditors.TextEdit
        Me.btnCollapse = New DevExpress.XtraEditors.SimpleButton
        Me.btnExtend = New DevExpress.XtraEditors.SimpleButton
        Me.lblSearchBill = New System.Windows.Forms.Label
        CType(Me.gcBillItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwBillItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpnlMain.SuspendLayout()
        CType(Me.txtBillSearchText.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gcBillItem
        '
        Me.tpnlMain.SetColumnSpan(Me.gcBillItem, 3)
        Me.gcBillItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcBillItem.Location = New System.Drawing.Point(265, 0)
        Me.gcBillItem.MainView = Me.gvwBillItem
        Me.gcBillItem.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.gcBillItem.Name = "gcBillItem"
        Me.tpnlMain.SetRowSpan(Me.gcBillItem, 3)
        Me.gcBillItem.Size = New System.Drawing.Size(585, 317)
        Me.gcBillItem.TabIndex = 9
        Me.gcBillItem.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwBillItem, Me.GridView1})
        '
        'gvwBillItem
        '
        Me.gvwBillItem.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcBillItemCode, Me.gdcBillItemName, Me.gdcBillItemUnit})
        Me.gvwBillItem.GridControl = Me.gcBillItem
        Me.gvwBillItem.IndicatorWidth = 45
        Me.gvwBillItem.Name = "gvwBillItem"
        Me.gvwBillItem.OptionsCustomization.AllowColumnMoving = False
        Me.gvwBillItem.OptionsCustomization.AllowFilter = False
        Me.gvwBillItem.OptionsCustomization.AllowGroup = False
        Me.gvwBillItem.OptionsCustomization.AllowSort = False
        Me.gvwBillItem.OptionsView.ShowGroupPanel = False
        '
        'gdcBillItemCode
        '
        Me.gdcBillItemCode.Caption = "编号"
        Me.gdcBillItemCode.FieldName = "ItemCode"
        Me.gdcBillItemCode.Name = "gdcBillItemCode"
        Me.gdcBillItemCode.OptionsColumn.AllowEdit = False
        Me.gdcBillItemCode.Visible = True
        Me.gdcBillItemCode.VisibleIndex = 0
        Me.gdcBillItemCode.Width = 93
        '
        'gdcBillItemName
        '
        Me.gdcBillItemName.Caption = "名称"
        Me.gdcBillItemName.FieldName = "ItemName"
        Me.gdcBillItemName.Name = "gdcBillItemName"
        Me.gdcBillItemName.OptionsColumn.AllowEdit = False
        Me.gdcBillItemName.Visible = True
        Me.gdcBillItemName.VisibleIndex = 1
        Me.gdcBillItemName.Width = 397
        '
        'gdcBillItemUnit
        '
        Me.gdcBillItemUnit.Caption = "单位"
        Me.gdcBillItemUnit.FieldName = "Unit"
        Me.gdcBillItemUnit.Name = "gdcBillItemUnit"
        Me.gdcBillItemUnit.OptionsColumn.AllowEdit = False
        Me.gdcBillItemUnit.OptionsColumn.FixedWidth = True
        Me.gdcBillItemUnit.Visible = True
        Me.gdcBillItemUnit.VisibleIndex = 2
        Me.gdcBillItemUnit.Width = 74
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.gcBillItem
        Me.GridView1.Name = "GridView1"
        '
        'tvwBillList
        '
        Me.tvwBillList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tpnlMain.SetColumnSpan(Me.tvwBillList, 3)
        Me.tvwBillList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwBillList.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.tvwBillList.ForeColor = System.Drawing.Color.Black
        Me.tvwBillList.HideSelection = False
        Me.tvwBillList.Location = New System.Drawing.Point(0, 20)
        Me.tvwBillList.Margin = New System.Windows.Forms.Padding(0)
        Me.tvwBillList.Name = "tvwBillList"
        Me.tpnlMain.SetRowSpan(Me.tvwBillList, 2)
        Me.tvwBillList.Size = New System.Drawing.Size(262, 297)
        Me.tvwBillList.TabIndex = 6
        '
        'lblBillType
        '
        Me.lblBillType.AutoSize = True
        Me.lblBillType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tpnlMain.SetColumnSpan(Me.lblBillType, 3)
        Me.lblBillType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblBillType.Location = New System.Drawing.Point(0, 0)
        Me.lblBillType.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBillType.Name = "lblBillType"
        Me.lblBillType.Size = New System.Drawing.Size(262, 20)
        Me.lblBillType.TabIndex = 5
        Me.lblBillType.Text = "未指定"
        Me.lblBillType.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tpnlMain
        '
        Me.tpnlMain.ColumnCount = 6
        Me.tpnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 115.0!))
        Me.tpnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 74.0!))
        Me.tpnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 73.0!))
        Me.tpnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 69.0!))
        Me.tpnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tpnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tpnlMain.Controls.Add(Me.lblBillType, 0, 0)
        Me.tpnlMain.Controls.Add(Me.tvwBillList, 0, 1)
        Me.tpnlMain.Controls.Add(Me.lblItemCallType, 2, 3)
        Me.tpnlMain.Controls.Add(Me.radAddBill, 3, 3)
        Me.tpnlMain.Controls.Add(Me.radReplaceBill, 4, 3)
        Me.tpnlMain.Controls.Add(Me.gcBillItem, 3, 0)
        Me.tpnlMain.Controls.Add(Me.txtBillSearchText, 4, 5)
        Me.tpnlMain.Controls.Add(Me.btnCollapse, 2, 5)
        Me.tpnlMain.Controls.Add(Me.btnExtend, 1, 5)
        Me.tpnlMain.Controls.Add(Me.lblSearchBill, 3, 5)
        Me.tpnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpnlMain.Location = New System.Drawing.Point(0, 0)
        Me.tpnlMain.Name = "tpnlMain"
        Me.tpnlMain.RowCount = 7
        Me.tpnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tpnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tpnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tpnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
        Me.tpnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5.0!))
        Me.tpnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.tpnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 3.0!))
        Me.tpnlMain.Size = New System.Drawing.Size(853, 355)
        Me.tpnlMain.TabIndex = 0
        '
        'lblItemCallType
        '
        Me.lblItemCallType.Location = New System.Drawing.Point(192, 317)
        Me.lblItemCallType.Name = "lblItemCallType"
        Me.lblItemCallType.Size = New System.Drawing.Size(67, 1)
        Me.lblItemCallType.TabIndex = 49
        Me.lblItemCallType.Text = "调用方式："
        Me.lblItemCallType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblItemCallType.Visible = False
        '
        'radAddBill
        '
        Me.radAddBill.Checked = True
        Me.radAddBill.Location = New System.Drawing.Point(265, 320)
        Me.radAddBill.Name = "radAddBill"
        Me.radAddBill.Size = New System.Drawing.Size(55, 1)
        Me.radAddBill.TabIndex = 51
        Me.radAddBill.TabStop = True
        Me.radAddBill.Text = "增加"
        Me.radAddBill.UseVisualStyleBackColor = True
        Me.radAddBill.Visible = False
        '
        'radReplaceBill
        '
        Me.radReplaceBill.Location = New System.Drawing.Point(334, 320)
        Me.radReplaceBill.Name = "radReplaceBill"
        Me.radReplaceBill.Size = New System.Drawing.Size(349, 1)
        Me.radReplaceBill.TabIndex = 53
        Me.radReplaceBill.Text = "替换"
        Me.radReplaceBill.UseVisualStyleBackColor = True
        Me.radReplaceBill.Visible = False
        '
        'txtBillSearchText
        '
        Me.txtBillSearchText.Location = New System.Drawing.Point(331, 326)
        Me.txtBillSearchText.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.txtBillSearchText.Name = "txtBillSearchText"
        Me.txtBillSearchText.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBillSearchText.Properties.Appearance.Options.UseFont = True
        Me.txtBillSearchText.Properties.NullValuePrompt = "请输入要查找的关键字"
        Me.txtBillSearchText.Size = New System.Drawing.Size(220, 24)
        Me.txtBillSearchText.TabIndex = 8
        '
        'btnCollapse
        '
        Me.btnCollapse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCollapse.Location = New System.Drawing.Point(192, 326)
        Me.btnCollapse.Name = "btnCollapse"
        Me.btnCollapse.Size = New System.Drawing.Size(67, 23)
        Me.btnCollapse.TabIndex = 55
        Me.btnCollapse.Text = "收缩"
        Me.btnCollapse.ToolTip = "复制指定分项已定义的构件列表"
        '
        'btnExtend
        '
        Me.btnExtend.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExtend.Location = New System.Drawing.Point(118, 326)
        Me.btnExtend.Name = "btnExtend"
        Me.btnExtend.Size = New System.Drawing.Size(67, 23)
        Me.btnExtend.TabIndex = 54
        Me.btnExtend.Text = "展开"
        Me.btnExtend.ToolTip = "展开节点"
        '
        'lblSearchBill
        '
        Me.lblSearchBill.AutoSize = True
        Me.lblSearchBill.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSearchBill.Font = New System.Drawing.Font("宋体", 9.5!)
        Me.lblSearchBill.Location = New System.Drawing.Point(265, 323)
        Me.lblSearchBill.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblSearchBill.Name = "lblSearchBill"
        Me.lblSearchBill.Size = New System.Drawing.Size(61, 29)
        Me.lblSearchBill.TabIndex = 7
        Me.lblSearchBill.Text = "   查找:"
        Me.lblSearchBill.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BillNavigateControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tpnlMain)
        Me.Name = "BillNavigateControl"
        Me.Size = New System.Drawing.Size(853, 355)
        CType(Me.gcBillItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwBillItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpnlMain.ResumeLayout(False)
        Me.tpnlMain.PerformLayout()
        CType(Me.txtBillSearchText.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gcBillItem As DevExpress.XtraGrid.GridControl
    Friend WithEvents tpnlMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblBillType As System.Windows.Forms.Label
    Friend WithEvents tvwBillList As NetExtension.ControlEx.TreeViewEx
    Friend WithEvents gvwBillItem As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcBillItemCode As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcBillItemName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcBillItemUnit As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents lblSearchBill As System.Windows.Forms.Label
    Friend WithEvents txtBillSearchText As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblItemCallType As System.Windows.Forms.Label
    Friend WithEvents radAddBill As System.Windows.Forms.RadioButton
    Friend WithEvents radReplaceBill As System.Windows.Forms.RadioButton
    Friend WithEvents btnCollapse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnExtend As DevExpress.XtraEditors.SimpleButton

End Class
End Namespace
