<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SumConditionCustomForm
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
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCannel = New DevExpress.XtraEditors.SimpleButton()
        Me.rtbCustomleftOperand = New System.Windows.Forms.RichTextBox()
        Me.gcProperty = New DevExpress.XtraGrid.GridControl()
        Me.gvwProperty = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcPropertyButton = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ribeProperty = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnMin = New DevExpress.XtraEditors.SimpleButton()
        Me.btnMax = New DevExpress.XtraEditors.SimpleButton()
        Me.btnExcept = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRide = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSub = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRightBracket = New DevExpress.XtraEditors.SimpleButton()
        Me.btnLeftBracket = New DevExpress.XtraEditors.SimpleButton()
        Me.Label8 = New System.Windows.Forms.Label()
        CType(Me.gcProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ribeProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(118, 345)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "确认"
        '
        'btnCannel
        '
        Me.btnCannel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCannel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCannel.Location = New System.Drawing.Point(199, 345)
        Me.btnCannel.Name = "btnCannel"
        Me.btnCannel.Size = New System.Drawing.Size(75, 23)
        Me.btnCannel.TabIndex = 4
        Me.btnCannel.Text = "取消"
        '
        'rtbCustomleftOperand
        '
        Me.rtbCustomleftOperand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbCustomleftOperand.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.rtbCustomleftOperand.Location = New System.Drawing.Point(4, 192)
        Me.rtbCustomleftOperand.Name = "rtbCustomleftOperand"
        Me.rtbCustomleftOperand.Size = New System.Drawing.Size(270, 44)
        Me.rtbCustomleftOperand.TabIndex = 8
        Me.rtbCustomleftOperand.Text = ""
        '
        'gcProperty
        '
        Me.gcProperty.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gcProperty.Location = New System.Drawing.Point(4, 29)
        Me.gcProperty.MainView = Me.gvwProperty
        Me.gcProperty.Name = "gcProperty"
        Me.gcProperty.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ribeProperty})
        Me.gcProperty.Size = New System.Drawing.Size(270, 120)
        Me.gcProperty.TabIndex = 9
        Me.gcProperty.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwProperty})
        '
        'gvwProperty
        '
        Me.gvwProperty.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcPropertyButton})
        Me.gvwProperty.GridControl = Me.gcProperty
        Me.gvwProperty.Name = "gvwProperty"
        Me.gvwProperty.OptionsView.ShowColumnHeaders = False
        Me.gvwProperty.OptionsView.ShowGroupPanel = False
        Me.gvwProperty.OptionsView.ShowIndicator = False
        '
        'gcPropertyButton
        '
        Me.gcPropertyButton.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.gcPropertyButton.AppearanceHeader.Options.UseFont = True
        Me.gcPropertyButton.ColumnEdit = Me.ribeProperty
        Me.gcPropertyButton.FieldName = "SumComditionProPerty"
        Me.gcPropertyButton.Name = "gcPropertyButton"
        Me.gcPropertyButton.Visible = True
        Me.gcPropertyButton.VisibleIndex = 0
        '
        'ribeProperty
        '
        Me.ribeProperty.AutoHeight = False
        Me.ribeProperty.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph)})
        Me.ribeProperty.Name = "ribeProperty"
        Me.ribeProperty.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(233, 12)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "请点击下方基础属性对自定义条件进行添加"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(2, 154)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "自定义条件"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 242)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "注意事项："
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 280)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(233, 12)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "2.自定义条件需是可进行数学运算的公式。"
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(11, 296)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(197, 12)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "3.自定义条件中的基础条件需完整。"
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 264)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(221, 12)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "1.各基础条件请使用上方按钮进行添加。"
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 312)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(179, 12)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "4.示例: (长度(mm)+宽度(mm))x2"
        '
        'btnMin
        '
        Me.btnMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMin.Location = New System.Drawing.Point(176, 169)
        Me.btnMin.Name = "btnMin"
        Me.btnMin.Size = New System.Drawing.Size(28, 20)
        Me.btnMin.TabIndex = 17
        Me.btnMin.Text = "min"
        '
        'btnMax
        '
        Me.btnMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMax.Location = New System.Drawing.Point(142, 169)
        Me.btnMax.Name = "btnMax"
        Me.btnMax.Size = New System.Drawing.Size(28, 20)
        Me.btnMax.TabIndex = 18
        Me.btnMax.Text = "max"
        '
        'btnExcept
        '
        Me.btnExcept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExcept.Location = New System.Drawing.Point(108, 169)
        Me.btnExcept.Name = "btnExcept"
        Me.btnExcept.Size = New System.Drawing.Size(28, 20)
        Me.btnExcept.TabIndex = 19
        Me.btnExcept.Text = "/"
        '
        'btnRide
        '
        Me.btnRide.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRide.Location = New System.Drawing.Point(74, 169)
        Me.btnRide.Name = "btnRide"
        Me.btnRide.Size = New System.Drawing.Size(28, 20)
        Me.btnRide.TabIndex = 20
        Me.btnRide.Text = "x"
        '
        'btnSub
        '
        Me.btnSub.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSub.Location = New System.Drawing.Point(40, 169)
        Me.btnSub.Name = "btnSub"
        Me.btnSub.Size = New System.Drawing.Size(28, 20)
        Me.btnSub.TabIndex = 21
        Me.btnSub.Text = "-"
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(6, 169)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(28, 20)
        Me.btnAdd.TabIndex = 22
        Me.btnAdd.Text = "+"
        '
        'btnRightBracket
        '
        Me.btnRightBracket.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRightBracket.Location = New System.Drawing.Point(244, 169)
        Me.btnRightBracket.Name = "btnRightBracket"
        Me.btnRightBracket.Size = New System.Drawing.Size(28, 20)
        Me.btnRightBracket.TabIndex = 23
        Me.btnRightBracket.Text = ")"
        '
        'btnLeftBracket
        '
        Me.btnLeftBracket.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLeftBracket.Location = New System.Drawing.Point(210, 169)
        Me.btnLeftBracket.Name = "btnLeftBracket"
        Me.btnLeftBracket.Size = New System.Drawing.Size(28, 20)
        Me.btnLeftBracket.TabIndex = 24
        Me.btnLeftBracket.Text = "("
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 328)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(221, 12)
        Me.Label8.TabIndex = 25
        Me.Label8.Text = "5.max与min中需要符号'，'，如max(a,b)"
        '
        'SumConditionCustomForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(277, 371)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.btnLeftBracket)
        Me.Controls.Add(Me.btnRightBracket)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnSub)
        Me.Controls.Add(Me.btnRide)
        Me.Controls.Add(Me.btnExcept)
        Me.Controls.Add(Me.btnMax)
        Me.Controls.Add(Me.btnMin)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.gcProperty)
        Me.Controls.Add(Me.rtbCustomleftOperand)
        Me.Controls.Add(Me.btnCannel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SumConditionCustomForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "自定义条件"
        CType(Me.gcProperty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwProperty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ribeProperty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCannel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents rtbCustomleftOperand As RichTextBox
    Friend WithEvents gcProperty As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwProperty As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcPropertyButton As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ribeProperty As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents btnMin As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnMax As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnExcept As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRide As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSub As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRightBracket As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnLeftBracket As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label8 As Label
End Class
