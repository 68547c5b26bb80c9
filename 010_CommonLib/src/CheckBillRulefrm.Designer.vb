<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckBillRulefrm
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
        Me.gcCheckRule = New DevExpress.XtraGrid.GridControl()
        Me.gvwRuleData = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcNum = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcBillNum = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcBillName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcMessage = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemMemoEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnReCheck = New System.Windows.Forms.Button()
        CType(Me.gcCheckRule, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwRuleData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gcCheckRule
        '
        Me.gcCheckRule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcCheckRule.Location = New System.Drawing.Point(0, 0)
        Me.gcCheckRule.MainView = Me.gvwRuleData
        Me.gcCheckRule.Name = "gcCheckRule"
        Me.gcCheckRule.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemMemoEdit1})
        Me.gcCheckRule.Size = New System.Drawing.Size(628, 325)
        Me.gcCheckRule.TabIndex = 0
        Me.gcCheckRule.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwRuleData})
        '
        'gvwRuleData
        '
        Me.gvwRuleData.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcNum, Me.gdcBillNum, Me.gdcBillName, Me.gdcMessage})
        Me.gvwRuleData.GridControl = Me.gcCheckRule
        Me.gvwRuleData.Name = "gvwRuleData"
        Me.gvwRuleData.OptionsCustomization.AllowSort = False
        Me.gvwRuleData.OptionsView.RowAutoHeight = True
        Me.gvwRuleData.OptionsView.ShowGroupPanel = False
        '
        'gdcNum
        '
        Me.gdcNum.Caption = "序号"
        Me.gdcNum.FieldName = "id"
        Me.gdcNum.Name = "gdcNum"
        Me.gdcNum.OptionsColumn.AllowEdit = False
        Me.gdcNum.Visible = True
        Me.gdcNum.VisibleIndex = 0
        '
        'gdcBillNum
        '
        Me.gdcBillNum.Caption = "清单编码"
        Me.gdcBillNum.FieldName = "qd_no"
        Me.gdcBillNum.Name = "gdcBillNum"
        Me.gdcBillNum.OptionsColumn.AllowEdit = False
        Me.gdcBillNum.Visible = True
        Me.gdcBillNum.VisibleIndex = 1
        '
        'gdcBillName
        '
        Me.gdcBillName.Caption = "清单名称"
        Me.gdcBillName.FieldName = "qd_name"
        Me.gdcBillName.Name = "gdcBillName"
        Me.gdcBillName.OptionsColumn.AllowEdit = False
        Me.gdcBillName.Visible = True
        Me.gdcBillName.VisibleIndex = 2
        '
        'gdcMessage
        '
        Me.gdcMessage.Caption = "核查问题"
        Me.gdcMessage.ColumnEdit = Me.RepositoryItemMemoEdit1
        Me.gdcMessage.FieldName = "message"
        Me.gdcMessage.Name = "gdcMessage"
        Me.gdcMessage.OptionsColumn.AllowEdit = False
        Me.gdcMessage.Visible = True
        Me.gdcMessage.VisibleIndex = 3
        '
        'RepositoryItemMemoEdit1
        '
        Me.RepositoryItemMemoEdit1.Name = "RepositoryItemMemoEdit1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Controls.Add(Me.btnReCheck)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 325)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(628, 50)
        Me.Panel1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(34, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(251, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "提示:双击异常结果项，可快速定位到其位置。"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(518, 15)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnReCheck
        '
        Me.btnReCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReCheck.Location = New System.Drawing.Point(403, 15)
        Me.btnReCheck.Name = "btnReCheck"
        Me.btnReCheck.Size = New System.Drawing.Size(75, 23)
        Me.btnReCheck.TabIndex = 0
        Me.btnReCheck.Text = "重新检查"
        Me.btnReCheck.UseVisualStyleBackColor = True
        '
        'CheckBillRulefrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(628, 375)
        Me.Controls.Add(Me.gcCheckRule)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "CheckBillRulefrm"
        Me.ShowIcon = False
        Me.Text = "规则检查列表"
        CType(Me.gcCheckRule, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwRuleData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gcCheckRule As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwRuleData As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents gdcNum As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcBillNum As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcBillName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcMessage As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnReCheck As System.Windows.Forms.Button
    Friend WithEvents RepositoryItemMemoEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
End Class
