<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropertyNameSettingFrom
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
        Me.ribtSumConditionValue = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.ribeProperty = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnShrink = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.tvwComponentType = New RaldaZa.NetExtension.ControlEx.TreeViewEx()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.gcPropertyName = New DevExpress.XtraGrid.GridControl()
        Me.gvwPropertyName = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcProperty = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rtbDisplayValue = New System.Windows.Forms.RichTextBox()
        Me.btnReSetCur = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCannel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.btnExpand = New DevExpress.XtraEditors.SimpleButton()
        Me.btnReSetAll = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.ribtSumConditionValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ribeProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.gcPropertyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwPropertyName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ribtSumConditionValue
        '
        Me.ribtSumConditionValue.AutoHeight = False
        Me.ribtSumConditionValue.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ribtSumConditionValue.Name = "ribtSumConditionValue"
        '
        'ribeProperty
        '
        Me.ribeProperty.AutoHeight = False
        Me.ribeProperty.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ribeProperty.Name = "ribeProperty"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 7
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 84.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 81.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.btnShrink, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox3, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnReSetCur, 3, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnCannel, 6, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnOk, 5, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnExpand, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnReSetAll, 4, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(606, 437)
        Me.TableLayoutPanel2.TabIndex = 28
        '
        'btnShrink
        '
        Me.btnShrink.Location = New System.Drawing.Point(87, 410)
        Me.btnShrink.Name = "btnShrink"
        Me.btnShrink.Size = New System.Drawing.Size(75, 23)
        Me.btnShrink.TabIndex = 34
        Me.btnShrink.Text = "收缩"
        '
        'GroupBox3
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.GroupBox3, 2)
        Me.GroupBox3.Controls.Add(Me.tvwComponentType)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(159, 401)
        Me.GroupBox3.TabIndex = 30
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "构件类型"
        '
        'tvwComponentType
        '
        Me.tvwComponentType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwComponentType.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.tvwComponentType.HideSelection = False
        Me.tvwComponentType.Location = New System.Drawing.Point(3, 17)
        Me.tvwComponentType.Name = "tvwComponentType"
        Me.tvwComponentType.Size = New System.Drawing.Size(153, 381)
        Me.tvwComponentType.TabIndex = 16
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel2.SetColumnSpan(Me.TableLayoutPanel1, 5)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox2, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(168, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 72.08589!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 27.91411!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(435, 401)
        Me.TableLayoutPanel1.TabIndex = 26
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.gcPropertyName)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(429, 283)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "类型参数"
        '
        'gcPropertyName
        '
        Me.gcPropertyName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcPropertyName.Location = New System.Drawing.Point(3, 17)
        Me.gcPropertyName.MainView = Me.gvwPropertyName
        Me.gcPropertyName.Name = "gcPropertyName"
        Me.gcPropertyName.Size = New System.Drawing.Size(423, 263)
        Me.gcPropertyName.TabIndex = 0
        Me.gcPropertyName.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwPropertyName})
        '
        'gvwPropertyName
        '
        Me.gvwPropertyName.Appearance.FocusedCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.gvwPropertyName.Appearance.FocusedCell.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.gvwPropertyName.Appearance.FocusedCell.Options.UseBackColor = True
        Me.gvwPropertyName.Appearance.SelectedRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.gvwPropertyName.Appearance.SelectedRow.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.gvwPropertyName.Appearance.SelectedRow.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gvwPropertyName.Appearance.SelectedRow.Options.UseBackColor = True
        Me.gvwPropertyName.Appearance.SelectedRow.Options.UseBorderColor = True
        Me.gvwPropertyName.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcProperty})
        Me.gvwPropertyName.GridControl = Me.gcPropertyName
        Me.gvwPropertyName.Name = "gvwPropertyName"
        Me.gvwPropertyName.OptionsView.ShowColumnHeaders = False
        Me.gvwPropertyName.OptionsView.ShowGroupPanel = False
        Me.gvwPropertyName.OptionsView.ShowIndicator = False
        '
        'gdcProperty
        '
        Me.gdcProperty.Caption = "名称"
        Me.gdcProperty.FieldName = "PropertyName"
        Me.gdcProperty.Name = "gdcProperty"
        Me.gdcProperty.OptionsColumn.AllowEdit = False
        Me.gdcProperty.OptionsColumn.ReadOnly = True
        Me.gdcProperty.OptionsColumn.ShowInExpressionEditor = False
        Me.gdcProperty.Visible = True
        Me.gdcProperty.VisibleIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rtbDisplayValue)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(3, 292)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(429, 106)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "显示值"
        '
        'rtbDisplayValue
        '
        Me.rtbDisplayValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbDisplayValue.HideSelection = False
        Me.rtbDisplayValue.Location = New System.Drawing.Point(3, 17)
        Me.rtbDisplayValue.Name = "rtbDisplayValue"
        Me.rtbDisplayValue.Size = New System.Drawing.Size(423, 86)
        Me.rtbDisplayValue.TabIndex = 0
        Me.rtbDisplayValue.Text = ""
        '
        'btnReSetCur
        '
        Me.btnReSetCur.Location = New System.Drawing.Point(288, 410)
        Me.btnReSetCur.Name = "btnReSetCur"
        Me.btnReSetCur.Size = New System.Drawing.Size(74, 23)
        Me.btnReSetCur.TabIndex = 28
        Me.btnReSetCur.Text = "重置当前"
        '
        'btnCannel
        '
        Me.btnCannel.Location = New System.Drawing.Point(528, 410)
        Me.btnCannel.Name = "btnCannel"
        Me.btnCannel.Size = New System.Drawing.Size(75, 23)
        Me.btnCannel.TabIndex = 29
        Me.btnCannel.Text = "取消"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(448, 410)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(74, 23)
        Me.btnOk.TabIndex = 32
        Me.btnOk.Text = "确定"
        '
        'btnExpand
        '
        Me.btnExpand.Location = New System.Drawing.Point(3, 410)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(75, 23)
        Me.btnExpand.TabIndex = 35
        Me.btnExpand.Text = "展开"
        '
        'btnReSetAll
        '
        Me.btnReSetAll.Location = New System.Drawing.Point(368, 410)
        Me.btnReSetAll.Name = "btnReSetAll"
        Me.btnReSetAll.Size = New System.Drawing.Size(74, 23)
        Me.btnReSetAll.TabIndex = 33
        Me.btnReSetAll.Text = "重置所有"
        '
        'PropertyNameSettingFrom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(606, 437)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PropertyNameSettingFrom"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "属性设置"
        CType(Me.ribtSumConditionValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ribeProperty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.gcPropertyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwPropertyName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CptPropertyVGrid1 As ElteNex.CptPropertyVGrid
    Friend WithEvents ribtSumConditionValue As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents ribeProperty As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCannel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnReSetCur As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents tvwComponentType As RaldaZa.NetExtension.ControlEx.TreeViewEx
    Friend WithEvents btnShrink As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnExpand As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnReSetAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rtbDisplayValue As System.Windows.Forms.RichTextBox
    Friend WithEvents gcPropertyName As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwPropertyName As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcProperty As DevExpress.XtraGrid.Columns.GridColumn
End Class
