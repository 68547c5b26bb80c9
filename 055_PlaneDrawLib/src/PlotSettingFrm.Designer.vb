<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlotSettingFrm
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
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.PlotSetting = New System.Windows.Forms.TabControl()
        Me.tabColumn = New System.Windows.Forms.TabPage()
        Me.PlotTable = New DevExpress.XtraGrid.GridControl()
        Me.GvwColAndWall = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemButtonEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemButtonEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.tabWall = New System.Windows.Forms.TabPage()
        Me.tabArchi = New System.Windows.Forms.TabPage()
        Me.tabFoundation = New System.Windows.Forms.TabPage()
        Me.tabConnectBeam = New System.Windows.Forms.TabPage()
        Me.isSimplifyBeam = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ApplyOk = New DevExpress.XtraEditors.SimpleButton()
        Me.AfterModify = New System.Windows.Forms.TextBox()
        Me.BeforeModify = New System.Windows.Forms.TextBox()
        Me.ModifyOk = New DevExpress.XtraEditors.SimpleButton()
        Me.ModifyNo = New DevExpress.XtraEditors.SimpleButton()
        Me.Restore = New DevExpress.XtraEditors.SimpleButton()
        Me.PlotSetting.SuspendLayout()
        Me.tabColumn.SuspendLayout()
        CType(Me.PlotTable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GvwColAndWall, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemButtonEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemButtonEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabConnectBeam.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PlotSetting
        '
        Me.PlotSetting.Controls.Add(Me.tabColumn)
        Me.PlotSetting.Controls.Add(Me.tabWall)
        Me.PlotSetting.Controls.Add(Me.tabArchi)
        Me.PlotSetting.Controls.Add(Me.tabFoundation)
        Me.PlotSetting.Controls.Add(Me.tabConnectBeam)
        Me.PlotSetting.HotTrack = True
        Me.PlotSetting.Location = New System.Drawing.Point(12, 3)
        Me.PlotSetting.Name = "PlotSetting"
        Me.PlotSetting.SelectedIndex = 0
        Me.PlotSetting.Size = New System.Drawing.Size(392, 270)
        Me.PlotSetting.TabIndex = 0
        '
        'tabColumn
        '
        Me.tabColumn.AllowDrop = True
        Me.tabColumn.Controls.Add(Me.PlotTable)
        Me.tabColumn.Location = New System.Drawing.Point(4, 22)
        Me.tabColumn.Name = "tabColumn"
        Me.tabColumn.Padding = New System.Windows.Forms.Padding(3)
        Me.tabColumn.Size = New System.Drawing.Size(384, 244)
        Me.tabColumn.TabIndex = 0
        Me.tabColumn.Text = "柱"
        Me.tabColumn.UseVisualStyleBackColor = True
        '
        'PlotTable
        '
        GridLevelNode1.RelationName = "Level1"
        Me.PlotTable.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.PlotTable.Location = New System.Drawing.Point(3, 6)
        Me.PlotTable.MainView = Me.GvwColAndWall
        Me.PlotTable.Name = "PlotTable"
        Me.PlotTable.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit1, Me.RepositoryItemButtonEdit1, Me.RepositoryItemButtonEdit3})
        Me.PlotTable.Size = New System.Drawing.Size(378, 235)
        Me.PlotTable.TabIndex = 0
        Me.PlotTable.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GvwColAndWall})
        '
        'GvwColAndWall
        '
        Me.GvwColAndWall.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.GvwColAndWall.Appearance.HeaderPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GvwColAndWall.Appearance.Row.Options.UseTextOptions = True
        Me.GvwColAndWall.Appearance.Row.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GvwColAndWall.AppearancePrint.HeaderPanel.Options.UseTextOptions = True
        Me.GvwColAndWall.AppearancePrint.HeaderPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GvwColAndWall.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4})
        Me.GvwColAndWall.GridControl = Me.PlotTable
        Me.GvwColAndWall.Name = "GvwColAndWall"
        Me.GvwColAndWall.OptionsHint.ShowColumnHeaderHints = False
        Me.GvwColAndWall.OptionsPrint.PrintHeader = False
        Me.GvwColAndWall.OptionsSelection.MultiSelect = True
        Me.GvwColAndWall.OptionsView.EnableAppearanceEvenRow = True
        Me.GvwColAndWall.OptionsView.EnableAppearanceOddRow = True
        Me.GvwColAndWall.OptionsView.ShowGroupPanel = False
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "类型名称"
        Me.GridColumn1.FieldName = "StyleName"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowEdit = False
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "注释名称"
        Me.GridColumn2.ColumnEdit = Me.RepositoryItemButtonEdit1
        Me.GridColumn2.FieldName = "NotesName"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        '
        'RepositoryItemButtonEdit1
        '
        Me.RepositoryItemButtonEdit1.AutoHeight = False
        SerializableAppearanceObject1.Options.UseTextOptions = True
        SerializableAppearanceObject1.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.RepositoryItemButtonEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Close, "", -1, True, True, False, EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.RepositoryItemButtonEdit1.ButtonsStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        Me.RepositoryItemButtonEdit1.Name = "RepositoryItemButtonEdit1"
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "Id"
        Me.GridColumn3.FieldName = "Id"
        Me.GridColumn3.Name = "GridColumn3"
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "族名称"
        Me.GridColumn4.FieldName = "familyName"
        Me.GridColumn4.FilterMode = DevExpress.XtraGrid.ColumnFilterMode.DisplayText
        Me.GridColumn4.Name = "GridColumn4"
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'RepositoryItemButtonEdit3
        '
        Me.RepositoryItemButtonEdit3.AutoHeight = False
        Me.RepositoryItemButtonEdit3.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.RepositoryItemButtonEdit3.Name = "RepositoryItemButtonEdit3"
        '
        'tabWall
        '
        Me.tabWall.Location = New System.Drawing.Point(4, 22)
        Me.tabWall.Name = "tabWall"
        Me.tabWall.Padding = New System.Windows.Forms.Padding(3)
        Me.tabWall.Size = New System.Drawing.Size(384, 244)
        Me.tabWall.TabIndex = 1
        Me.tabWall.Text = "墙"
        Me.tabWall.UseVisualStyleBackColor = True
        '
        'tabArchi
        '
        Me.tabArchi.Location = New System.Drawing.Point(4, 22)
        Me.tabArchi.Name = "tabArchi"
        Me.tabArchi.Size = New System.Drawing.Size(384, 244)
        Me.tabArchi.TabIndex = 4
        Me.tabArchi.Text = "门窗"
        Me.tabArchi.UseVisualStyleBackColor = True
        '
        'tabFoundation
        '
        Me.tabFoundation.Location = New System.Drawing.Point(4, 22)
        Me.tabFoundation.Name = "tabFoundation"
        Me.tabFoundation.Size = New System.Drawing.Size(384, 244)
        Me.tabFoundation.TabIndex = 5
        Me.tabFoundation.Text = "基础"
        Me.tabFoundation.UseVisualStyleBackColor = True
        '
        'tabConnectBeam
        '
        Me.tabConnectBeam.Controls.Add(Me.isSimplifyBeam)
        Me.tabConnectBeam.Location = New System.Drawing.Point(4, 22)
        Me.tabConnectBeam.Name = "tabConnectBeam"
        Me.tabConnectBeam.Padding = New System.Windows.Forms.Padding(3)
        Me.tabConnectBeam.Size = New System.Drawing.Size(384, 244)
        Me.tabConnectBeam.TabIndex = 3
        Me.tabConnectBeam.Text = "连梁"
        Me.tabConnectBeam.UseVisualStyleBackColor = True
        '
        'isSimplifyBeam
        '
        Me.isSimplifyBeam.AutoSize = True
        Me.isSimplifyBeam.Location = New System.Drawing.Point(16, 35)
        Me.isSimplifyBeam.Name = "isSimplifyBeam"
        Me.isSimplifyBeam.Size = New System.Drawing.Size(120, 16)
        Me.isSimplifyBeam.TabIndex = 0
        Me.isSimplifyBeam.Text = "简化连梁集中标注"
        Me.isSimplifyBeam.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ApplyOk)
        Me.GroupBox1.Controls.Add(Me.AfterModify)
        Me.GroupBox1.Controls.Add(Me.BeforeModify)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 279)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(384, 57)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "注释名称修改"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(120, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "替换为："
        '
        'ApplyOk
        '
        Me.ApplyOk.Location = New System.Drawing.Point(302, 20)
        Me.ApplyOk.Name = "ApplyOk"
        Me.ApplyOk.Size = New System.Drawing.Size(75, 23)
        Me.ApplyOk.TabIndex = 4
        Me.ApplyOk.Text = "应用"
        '
        'AfterModify
        '
        Me.AfterModify.Location = New System.Drawing.Point(187, 21)
        Me.AfterModify.Name = "AfterModify"
        Me.AfterModify.Size = New System.Drawing.Size(100, 21)
        Me.AfterModify.TabIndex = 1
        '
        'BeforeModify
        '
        Me.BeforeModify.Location = New System.Drawing.Point(7, 21)
        Me.BeforeModify.Name = "BeforeModify"
        Me.BeforeModify.Size = New System.Drawing.Size(100, 21)
        Me.BeforeModify.TabIndex = 0
        '
        'ModifyOk
        '
        Me.ModifyOk.Location = New System.Drawing.Point(217, 350)
        Me.ModifyOk.Name = "ModifyOk"
        Me.ModifyOk.Size = New System.Drawing.Size(75, 23)
        Me.ModifyOk.TabIndex = 2
        Me.ModifyOk.Text = "确定"
        '
        'ModifyNo
        '
        Me.ModifyNo.Location = New System.Drawing.Point(318, 350)
        Me.ModifyNo.Name = "ModifyNo"
        Me.ModifyNo.Size = New System.Drawing.Size(75, 23)
        Me.ModifyNo.TabIndex = 3
        Me.ModifyNo.Text = "关闭"
        '
        'Restore
        '
        Me.Restore.Location = New System.Drawing.Point(19, 350)
        Me.Restore.Name = "Restore"
        Me.Restore.Size = New System.Drawing.Size(75, 23)
        Me.Restore.TabIndex = 4
        Me.Restore.Text = "恢复默认"
        '
        'PlotSettingFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(413, 385)
        Me.Controls.Add(Me.Restore)
        Me.Controls.Add(Me.ModifyNo)
        Me.Controls.Add(Me.ModifyOk)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PlotSetting)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(429, 424)
        Me.Name = "PlotSettingFrm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "名称设置"
        Me.PlotSetting.ResumeLayout(False)
        Me.tabColumn.ResumeLayout(False)
        CType(Me.PlotTable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GvwColAndWall, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemButtonEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemButtonEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabConnectBeam.ResumeLayout(False)
        Me.tabConnectBeam.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PlotSetting As System.Windows.Forms.TabControl
    Friend WithEvents tabColumn As System.Windows.Forms.TabPage
    Friend WithEvents tabWall As System.Windows.Forms.TabPage
    Friend WithEvents tabConnectBeam As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ApplyOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AfterModify As System.Windows.Forms.TextBox
    Friend WithEvents BeforeModify As System.Windows.Forms.TextBox
    Friend WithEvents ModifyOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ModifyNo As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PlotTable As DevExpress.XtraGrid.GridControl
    Friend WithEvents GvwColAndWall As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemButtonEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents isSimplifyBeam As CheckBox
    Friend WithEvents RepositoryItemButtonEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents Restore As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tabArchi As TabPage
    Friend WithEvents tabFoundation As TabPage
End Class
