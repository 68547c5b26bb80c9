<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalculateSetting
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
        Me.btnAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.btnDelete = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCopy = New DevExpress.XtraEditors.SimpleButton()
        Me.btnReset = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSure = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.pnlCalculateSetting = New DevExpress.XtraEditors.PanelControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.SerialNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Specification = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RawMaterialLength = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ScrapMaterialLength = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.pnlCalculateSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCalculateSetting.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(13, 13)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.[False]
        Me.btnAdd.Size = New System.Drawing.Size(50, 20)
        Me.btnAdd.TabIndex = 0
        Me.btnAdd.Text = "增加"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(69, 13)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.[False]
        Me.btnDelete.Size = New System.Drawing.Size(50, 20)
        Me.btnDelete.TabIndex = 1
        Me.btnDelete.Text = "删除"
        '
        'btnCopy
        '
        Me.btnCopy.Location = New System.Drawing.Point(125, 13)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.[False]
        Me.btnCopy.Size = New System.Drawing.Size(50, 20)
        Me.btnCopy.TabIndex = 2
        Me.btnCopy.Text = "复制"
        '
        'btnReset
        '
        Me.btnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReset.Location = New System.Drawing.Point(229, 12)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.[False]
        Me.btnReset.Size = New System.Drawing.Size(50, 20)
        Me.btnReset.TabIndex = 3
        Me.btnReset.Text = "重置"
        '
        'btnSure
        '
        Me.btnSure.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSure.Location = New System.Drawing.Point(229, 436)
        Me.btnSure.Name = "btnSure"
        Me.btnSure.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.[False]
        Me.btnSure.Size = New System.Drawing.Size(50, 20)
        Me.btnSure.TabIndex = 4
        Me.btnSure.Text = "确定"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(163, 436)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.[False]
        Me.btnCancel.Size = New System.Drawing.Size(50, 20)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "取消"
        '
        'pnlCalculateSetting
        '
        Me.pnlCalculateSetting.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCalculateSetting.Controls.Add(Me.GridControl1)
        Me.pnlCalculateSetting.Location = New System.Drawing.Point(13, 48)
        Me.pnlCalculateSetting.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlCalculateSetting.Name = "pnlCalculateSetting"
        Me.pnlCalculateSetting.Size = New System.Drawing.Size(266, 370)
        Me.pnlCalculateSetting.TabIndex = 6
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(2, 2)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Margin = New System.Windows.Forms.Padding(0)
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(262, 366)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.FocusedRow.BackColor = System.Drawing.Color.SkyBlue
        Me.GridView1.Appearance.FocusedRow.Options.UseBackColor = True
        Me.GridView1.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.GridView1.Appearance.HeaderPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridView1.Appearance.HideSelectionRow.BackColor = System.Drawing.Color.SkyBlue
        Me.GridView1.Appearance.HideSelectionRow.Options.UseBackColor = True
        Me.GridView1.Appearance.Row.Options.UseTextOptions = True
        Me.GridView1.Appearance.Row.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridView1.Appearance.SelectedRow.BackColor = System.Drawing.Color.White
        Me.GridView1.Appearance.SelectedRow.Options.UseBackColor = True
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.SerialNumber, Me.Specification, Me.RawMaterialLength, Me.ScrapMaterialLength})
        Me.GridView1.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsCustomization.AllowColumnMoving = False
        Me.GridView1.OptionsCustomization.AllowColumnResizing = False
        Me.GridView1.OptionsCustomization.AllowFilter = False
        Me.GridView1.OptionsCustomization.AllowSort = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        '
        'SerialNumber
        '
        Me.SerialNumber.Caption = "序号"
        Me.SerialNumber.FieldName = "SerialNumber"
        Me.SerialNumber.Name = "SerialNumber"
        Me.SerialNumber.OptionsColumn.AllowEdit = False
        Me.SerialNumber.Visible = True
        Me.SerialNumber.VisibleIndex = 0
        Me.SerialNumber.Width = 50
        '
        'Specification
        '
        Me.Specification.Caption = "直径"
        Me.Specification.FieldName = "Specification"
        Me.Specification.Name = "Specification"
        Me.Specification.Visible = True
        Me.Specification.VisibleIndex = 1
        Me.Specification.Width = 50
        '
        'RawMaterialLength
        '
        Me.RawMaterialLength.Caption = "毛料长度"
        Me.RawMaterialLength.FieldName = "RawMaterialLength"
        Me.RawMaterialLength.Name = "RawMaterialLength"
        Me.RawMaterialLength.Visible = True
        Me.RawMaterialLength.VisibleIndex = 2
        Me.RawMaterialLength.Width = 80
        '
        'ScrapMaterialLength
        '
        Me.ScrapMaterialLength.Caption = "余量长度"
        Me.ScrapMaterialLength.FieldName = "ScrapMaterialLength"
        Me.ScrapMaterialLength.Name = "ScrapMaterialLength"
        Me.ScrapMaterialLength.Visible = True
        Me.ScrapMaterialLength.VisibleIndex = 3
        Me.ScrapMaterialLength.Width = 80
        '
        'CalculateSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(291, 468)
        Me.Controls.Add(Me.pnlCalculateSetting)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSure)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnAdd)
        Me.Name = "CalculateSetting"
        Me.Text = "计算设置"
        CType(Me.pnlCalculateSetting, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCalculateSetting.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCopy As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnReset As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSure As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents pnlCalculateSetting As DevExpress.XtraEditors.PanelControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents SerialNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Specification As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RawMaterialLength As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ScrapMaterialLength As DevExpress.XtraGrid.Columns.GridColumn
End Class
