<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleSetPropertySetFrom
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbCurComponentType = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.gcCanAddProperty = New DevExpress.XtraGrid.GridControl()
        Me.gvwCanAddProperty = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcCanAddProperty = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.gcAddEdProperty = New DevExpress.XtraGrid.GridControl()
        Me.gvwAddEdProperty = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcAddedProperty = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.btnCopyCall = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCannel = New DevExpress.XtraEditors.SimpleButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnDelete = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.TextEdit1 = New DevExpress.XtraEditors.TextEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.gcCanAddProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwCanAddProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.gcAddEdProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwAddEdProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "当前构件类型："
        '
        'lbCurComponentType
        '
        Me.lbCurComponentType.AutoSize = True
        Me.lbCurComponentType.Location = New System.Drawing.Point(104, 7)
        Me.lbCurComponentType.Name = "lbCurComponentType"
        Me.lbCurComponentType.Size = New System.Drawing.Size(77, 12)
        Me.lbCurComponentType.TabIndex = 1
        Me.lbCurComponentType.Text = "当前构件类型"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.gcCanAddProperty)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.TableLayoutPanel1.SetRowSpan(Me.GroupBox1, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(215, 392)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "可添加字段"
        '
        'gcCanAddProperty
        '
        Me.gcCanAddProperty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcCanAddProperty.Location = New System.Drawing.Point(3, 17)
        Me.gcCanAddProperty.MainView = Me.gvwCanAddProperty
        Me.gcCanAddProperty.Name = "gcCanAddProperty"
        Me.gcCanAddProperty.Size = New System.Drawing.Size(209, 372)
        Me.gcCanAddProperty.TabIndex = 0
        Me.gcCanAddProperty.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwCanAddProperty})
        '
        'gvwCanAddProperty
        '
        Me.gvwCanAddProperty.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcCanAddProperty})
        Me.gvwCanAddProperty.GridControl = Me.gcCanAddProperty
        Me.gvwCanAddProperty.IndicatorWidth = 35
        Me.gvwCanAddProperty.Name = "gvwCanAddProperty"
        Me.gvwCanAddProperty.OptionsPrint.PrintHeader = False
        Me.gvwCanAddProperty.OptionsSelection.MultiSelect = True
        Me.gvwCanAddProperty.OptionsView.ShowColumnHeaders = False
        Me.gvwCanAddProperty.OptionsView.ShowGroupPanel = False
        '
        'gdcCanAddProperty
        '
        Me.gdcCanAddProperty.Caption = "GridColumn1"
        Me.gdcCanAddProperty.FieldName = "PropertyName"
        Me.gdcCanAddProperty.Name = "gdcCanAddProperty"
        Me.gdcCanAddProperty.OptionsColumn.AllowEdit = False
        Me.gdcCanAddProperty.Visible = True
        Me.gdcCanAddProperty.VisibleIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.gcAddEdProperty)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(285, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.TableLayoutPanel1.SetRowSpan(Me.GroupBox2, 3)
        Me.GroupBox2.Size = New System.Drawing.Size(216, 392)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "已添加字段"
        '
        'gcAddEdProperty
        '
        Me.gcAddEdProperty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcAddEdProperty.Location = New System.Drawing.Point(3, 17)
        Me.gcAddEdProperty.MainView = Me.gvwAddEdProperty
        Me.gcAddEdProperty.Name = "gcAddEdProperty"
        Me.gcAddEdProperty.Size = New System.Drawing.Size(210, 372)
        Me.gcAddEdProperty.TabIndex = 1
        Me.gcAddEdProperty.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwAddEdProperty})
        '
        'gvwAddEdProperty
        '
        Me.gvwAddEdProperty.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcAddedProperty})
        Me.gvwAddEdProperty.GridControl = Me.gcAddEdProperty
        Me.gvwAddEdProperty.IndicatorWidth = 35
        Me.gvwAddEdProperty.Name = "gvwAddEdProperty"
        Me.gvwAddEdProperty.OptionsHint.ShowColumnHeaderHints = False
        Me.gvwAddEdProperty.OptionsSelection.InvertSelection = True
        Me.gvwAddEdProperty.OptionsView.ShowColumnHeaders = False
        Me.gvwAddEdProperty.OptionsView.ShowGroupPanel = False
        '
        'gdcAddedProperty
        '
        Me.gdcAddedProperty.Caption = "GridColumn1"
        Me.gdcAddedProperty.FieldName = "PropertyName"
        Me.gdcAddedProperty.Name = "gdcAddedProperty"
        Me.gdcAddedProperty.OptionsColumn.AllowEdit = False
        Me.gdcAddedProperty.Visible = True
        Me.gdcAddedProperty.VisibleIndex = 0
        '
        'btnCopyCall
        '
        Me.btnCopyCall.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopyCall.Location = New System.Drawing.Point(307, 430)
        Me.btnCopyCall.Name = "btnCopyCall"
        Me.btnCopyCall.Size = New System.Drawing.Size(61, 23)
        Me.btnCopyCall.TabIndex = 4
        Me.btnCopyCall.Text = "复制调用"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(374, 430)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(62, 23)
        Me.btnOk.TabIndex = 5
        Me.btnOk.Text = "确定"
        '
        'btnCannel
        '
        Me.btnCannel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCannel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCannel.Location = New System.Drawing.Point(442, 430)
        Me.btnCannel.Name = "btnCannel"
        Me.btnCannel.Size = New System.Drawing.Size(62, 23)
        Me.btnCannel.TabIndex = 6
        Me.btnCannel.Text = "取消"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 61.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnDelete, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnAdd, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox2, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 24)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 203.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(504, 398)
        Me.TableLayoutPanel1.TabIndex = 7
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(224, 198)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(55, 23)
        Me.btnDelete.TabIndex = 1
        Me.btnDelete.Text = "删除"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(224, 165)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(55, 23)
        Me.btnAdd.TabIndex = 0
        Me.btnAdd.Text = "添加"
        '
        'TextEdit1
        '
        Me.TextEdit1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextEdit1.Location = New System.Drawing.Point(61, 428)
        Me.TextEdit1.Name = "TextEdit1"
        Me.TextEdit1.Properties.NullValuePrompt = "请输入关键字"
        Me.TextEdit1.Size = New System.Drawing.Size(135, 20)
        Me.TextEdit1.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 431)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "搜索:"
        '
        'RuleSetPropertySetFrom
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCannel
        Me.ClientSize = New System.Drawing.Size(510, 458)
        Me.Controls.Add(Me.TextEdit1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.lbCurComponentType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCopyCall)
        Me.Controls.Add(Me.btnCannel)
        Me.Controls.Add(Me.btnOk)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RuleSetPropertySetFrom"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = " 添加属性"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.gcCanAddProperty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwCanAddProperty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.gcAddEdProperty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwAddEdProperty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents lbCurComponentType As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents btnCopyCall As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCannel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gcCanAddProperty As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwCanAddProperty As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcAddEdProperty As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwAddEdProperty As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcCanAddProperty As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcAddedProperty As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents btnDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAdd As DevExpress.XtraEditors.SimpleButton
    Private WithEvents TextEdit1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label2 As Label
End Class
