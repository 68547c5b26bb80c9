<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckClassNameFrm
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
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Family = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FamilyType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ElemType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CheckName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.KeyWord = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ClassName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Result = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.btnClassName = New System.Windows.Forms.Button()
        Me.txt_search = New DevExpress.XtraEditors.SearchControl()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnBatchName = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnBatchFamily = New System.Windows.Forms.Button()
        Me.ResultImg = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.txt_search.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridControl1
        '
        GridLevelNode1.RelationName = "Level1"
        Me.GridControl1.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.GridControl1.Location = New System.Drawing.Point(6, 52)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(764, 414)
        Me.GridControl1.TabIndex = 1
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ID, Me.Family, Me.FamilyType, Me.ElemType, Me.CheckName, Me.KeyWord, Me.ClassName, Me.ResultImg, Me.Result})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.GroupCount = 2
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.AutoExpandAllGroups = True
        Me.GridView1.OptionsCustomization.AllowColumnMoving = False
        Me.GridView1.OptionsCustomization.AllowFilter = False
        Me.GridView1.OptionsMenu.EnableColumnMenu = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.Family, DevExpress.Data.ColumnSortOrder.Ascending), New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.FamilyType, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'ID
        '
        Me.ID.Caption = "ID"
        Me.ID.FieldName = "ID"
        Me.ID.Name = "ID"
        Me.ID.OptionsColumn.ReadOnly = True
        '
        'Family
        '
        Me.Family.Caption = "族"
        Me.Family.FieldName = "Family"
        Me.Family.Name = "Family"
        Me.Family.OptionsColumn.AllowMove = False
        Me.Family.OptionsColumn.ReadOnly = True
        Me.Family.Visible = True
        Me.Family.VisibleIndex = 0
        '
        'FamilyType
        '
        Me.FamilyType.Caption = "族类型"
        Me.FamilyType.FieldName = "FamilyType"
        Me.FamilyType.Name = "FamilyType"
        Me.FamilyType.OptionsColumn.AllowMove = False
        Me.FamilyType.OptionsColumn.ReadOnly = True
        Me.FamilyType.Visible = True
        Me.FamilyType.VisibleIndex = 1
        '
        'ElemType
        '
        Me.ElemType.Caption = "构件名称"
        Me.ElemType.FieldName = "ElemType"
        Me.ElemType.Name = "ElemType"
        Me.ElemType.OptionsColumn.AllowMove = False
        Me.ElemType.Visible = True
        Me.ElemType.VisibleIndex = 0
        Me.ElemType.Width = 229
        '
        'CheckName
        '
        Me.CheckName.Caption = "检查名称"
        Me.CheckName.FieldName = "CheckName"
        Me.CheckName.Name = "CheckName"
        Me.CheckName.OptionsColumn.AllowEdit = False
        Me.CheckName.OptionsColumn.AllowMove = False
        Me.CheckName.OptionsColumn.ReadOnly = True
        Me.CheckName.Width = 120
        '
        'KeyWord
        '
        Me.KeyWord.Caption = "分类关键字"
        Me.KeyWord.FieldName = "KeyWord"
        Me.KeyWord.Name = "KeyWord"
        Me.KeyWord.OptionsColumn.AllowEdit = False
        Me.KeyWord.OptionsColumn.AllowMove = False
        Me.KeyWord.OptionsColumn.ReadOnly = True
        Me.KeyWord.Visible = True
        Me.KeyWord.VisibleIndex = 2
        Me.KeyWord.Width = 137
        '
        'ClassName
        '
        Me.ClassName.Caption = "算量类型"
        Me.ClassName.FieldName = "ClassName"
        Me.ClassName.Name = "ClassName"
        Me.ClassName.OptionsColumn.AllowEdit = False
        Me.ClassName.OptionsColumn.AllowMove = False
        Me.ClassName.OptionsColumn.ReadOnly = True
        Me.ClassName.Visible = True
        Me.ClassName.VisibleIndex = 1
        Me.ClassName.Width = 110
        '
        'Result
        '
        Me.Result.Caption = "检测结果说明"
        Me.Result.FieldName = "Result"
        Me.Result.Name = "Result"
        Me.Result.OptionsColumn.AllowEdit = False
        Me.Result.OptionsColumn.AllowMove = False
        Me.Result.OptionsColumn.ReadOnly = True
        Me.Result.Visible = True
        Me.Result.VisibleIndex = 4
        Me.Result.Width = 184
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.btnClassName)
        Me.GroupBox1.Controls.Add(Me.txt_search)
        Me.GroupBox1.Controls.Add(Me.GridControl1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 21)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(776, 472)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "检查结果"
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(220, 18)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "还原"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(139, 18)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "搜索"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Location = New System.Drawing.Point(15, 19)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(116, 21)
        Me.TextBox1.TabIndex = 5
        '
        'btnClassName
        '
        Me.btnClassName.Location = New System.Drawing.Point(675, 20)
        Me.btnClassName.Name = "btnClassName"
        Me.btnClassName.Size = New System.Drawing.Size(95, 23)
        Me.btnClassName.TabIndex = 3
        Me.btnClassName.Text = "分类关键字"
        Me.btnClassName.UseVisualStyleBackColor = True
        '
        'txt_search
        '
        Me.txt_search.Location = New System.Drawing.Point(372, 20)
        Me.txt_search.Name = "txt_search"
        Me.txt_search.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Repository.ClearButton(), New DevExpress.XtraEditors.Repository.SearchButton()})
        Me.txt_search.Size = New System.Drawing.Size(212, 20)
        Me.txt_search.TabIndex = 2
        Me.txt_search.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 509)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(527, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "提示：可在构件名称单元格中直接修改名称，或按ctrl或shift多选构件，点击批量改名进行修改。"
        '
        'btnBatchName
        '
        Me.btnBatchName.Location = New System.Drawing.Point(632, 504)
        Me.btnBatchName.Name = "btnBatchName"
        Me.btnBatchName.Size = New System.Drawing.Size(75, 23)
        Me.btnBatchName.TabIndex = 4
        Me.btnBatchName.Text = "批量改名"
        Me.btnBatchName.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(713, 504)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnBatchFamily
        '
        Me.btnBatchFamily.Location = New System.Drawing.Point(549, 504)
        Me.btnBatchFamily.Name = "btnBatchFamily"
        Me.btnBatchFamily.Size = New System.Drawing.Size(75, 23)
        Me.btnBatchFamily.TabIndex = 4
        Me.btnBatchFamily.Text = "批量改族名"
        Me.btnBatchFamily.UseVisualStyleBackColor = True
        '
        'ResultImg
        '
        Me.ResultImg.Caption = "检测结果"
        Me.ResultImg.FieldName = "ResultImg"
        Me.ResultImg.Name = "ResultImg"
        Me.ResultImg.OptionsColumn.AllowEdit = False
        Me.ResultImg.OptionsColumn.AllowMove = False
        Me.ResultImg.OptionsColumn.ReadOnly = True
        Me.ResultImg.Visible = True
        Me.ResultImg.VisibleIndex = 3
        Me.ResultImg.Width = 86
        '
        'CheckClassNameFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(797, 541)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnBatchFamily)
        Me.Controls.Add(Me.btnBatchName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CheckClassNameFrm"
        Me.Text = "名称检查"
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.txt_search.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Family As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FamilyType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ElemType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CheckName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents KeyWord As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ClassName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Result As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnClassName As System.Windows.Forms.Button
    Friend WithEvents txt_search As DevExpress.XtraEditors.SearchControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnBatchName As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnBatchFamily As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ResultImg As DevExpress.XtraGrid.Columns.GridColumn
End Class
