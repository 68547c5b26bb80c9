<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewDwgPlus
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
        Me.ShrinkDAll = New DevExpress.XtraEditors.SimpleButton()
        Me.ExpandDAll = New DevExpress.XtraEditors.SimpleButton()
        Me.ExportAllDwg = New DevExpress.XtraEditors.SimpleButton()
        Me.ExportDReplace = New DevExpress.XtraEditors.SimpleButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TreeList1 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ShrinkDAll
        '
        Me.ShrinkDAll.Location = New System.Drawing.Point(132, 12)
        Me.ShrinkDAll.Name = "ShrinkDAll"
        Me.ShrinkDAll.Size = New System.Drawing.Size(95, 23)
        Me.ShrinkDAll.TabIndex = 5
        Me.ShrinkDAll.Text = "全部收缩"
        '
        'ExpandDAll
        '
        Me.ExpandDAll.Location = New System.Drawing.Point(12, 12)
        Me.ExpandDAll.Name = "ExpandDAll"
        Me.ExpandDAll.Size = New System.Drawing.Size(95, 23)
        Me.ExpandDAll.TabIndex = 6
        Me.ExpandDAll.Text = "全部展开"
        '
        'ExportAllDwg
        '
        Me.ExportAllDwg.Location = New System.Drawing.Point(12, 41)
        Me.ExportAllDwg.Name = "ExportAllDwg"
        Me.ExportAllDwg.Size = New System.Drawing.Size(95, 23)
        Me.ExportAllDwg.TabIndex = 3
        Me.ExportAllDwg.Text = "导出"
        '
        'ExportDReplace
        '
        Me.ExportDReplace.Location = New System.Drawing.Point(132, 41)
        Me.ExportDReplace.Name = "ExportDReplace"
        Me.ExportDReplace.Size = New System.Drawing.Size(95, 23)
        Me.ExportDReplace.TabIndex = 4
        Me.ExportDReplace.Text = "取消"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeList1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ShrinkDAll)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ExpandDAll)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ExportAllDwg)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ExportDReplace)
        Me.SplitContainer1.Size = New System.Drawing.Size(248, 476)
        Me.SplitContainer1.SplitterDistance = 396
        Me.SplitContainer1.TabIndex = 8
        '
        'TreeList1
        '
        Me.TreeList1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.TreeList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList1.Location = New System.Drawing.Point(0, 0)
        Me.TreeList1.Name = "TreeList1"
        Me.TreeList1.Size = New System.Drawing.Size(248, 396)
        Me.TreeList1.TabIndex = 0
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'NewDwgPlus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(248, 476)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "NewDwgPlus"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导出汇总表"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ShrinkDAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ExpandDAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ExportAllDwg As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ExportDReplace As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents TreeList1 As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
