<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PortExcelFrm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TreeList_ReportItem = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.Button_SelectAll = New System.Windows.Forms.Button()
        Me.Button_Ok = New System.Windows.Forms.Button()
        Me.Button_ClearAll = New System.Windows.Forms.Button()
        Me.Button_Cancel = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.TreeList_ReportItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeList_ReportItem)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button_SelectAll)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button_Ok)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button_ClearAll)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button_Cancel)
        Me.SplitContainer1.Size = New System.Drawing.Size(244, 632)
        Me.SplitContainer1.SplitterDistance = 582
        Me.SplitContainer1.TabIndex = 0
        '
        'TreeList_ReportItem
        '
        Me.TreeList_ReportItem.Appearance.FocusedCell.BackColor = System.Drawing.SystemColors.Highlight
        Me.TreeList_ReportItem.Appearance.FocusedCell.Options.UseBackColor = True
        Me.TreeList_ReportItem.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.TreeList_ReportItem.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeList_ReportItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList_ReportItem.Location = New System.Drawing.Point(0, 0)
        Me.TreeList_ReportItem.Name = "TreeList_ReportItem"
        Me.TreeList_ReportItem.BeginUnboundLoad()
        Me.TreeList_ReportItem.AppendNode(New Object() {"输出项目选择"}, -1)
        Me.TreeList_ReportItem.AppendNode(New Object() {"项目概况"}, 0, System.Windows.Forms.CheckState.Checked)
        Me.TreeList_ReportItem.AppendNode(New Object() {"钢筋树汇总表"}, 0)
        Me.TreeList_ReportItem.AppendNode(New Object() {"1#塔钢筋树表"}, 0)
        Me.TreeList_ReportItem.AppendNode(New Object() {"分部工程量表"}, -1)
        Me.TreeList_ReportItem.AppendNode(New Object() {"1#塔基础"}, 4, "")
        Me.TreeList_ReportItem.AppendNode(New Object() {"1#地下室墙柱梁"}, 4, System.Windows.Forms.CheckState.Checked)
        Me.TreeList_ReportItem.AppendNode(New Object() {"1#地下室板"}, 4)
        Me.TreeList_ReportItem.AppendNode(New Object() {"1#塔1层"}, 4, System.Windows.Forms.CheckState.Checked, "")
        Me.TreeList_ReportItem.AppendNode(New Object() {"1#塔塔屋"}, 4, System.Windows.Forms.CheckState.Checked, "")
        Me.TreeList_ReportItem.AppendNode(New Object() {"2#塔1层"}, 4, "")
        Me.TreeList_ReportItem.AppendNode(New Object() {"2#塔2层"}, 4)
        Me.TreeList_ReportItem.AppendNode(New Object() {"2#塔3层"}, 4)
        Me.TreeList_ReportItem.AppendNode(New Object() {"2#塔4层"}, 4)
        Me.TreeList_ReportItem.AppendNode(New Object() {"2#塔水池"}, 4, "")
        Me.TreeList_ReportItem.AppendNode(New Object() {"2#塔塔屋"}, 4, "")
        Me.TreeList_ReportItem.AppendNode(New Object() {"膜下灌注桩表"}, 4, "")
        Me.TreeList_ReportItem.AppendNode(New Object() {"止水帷幕"}, 4, "")
        Me.TreeList_ReportItem.AppendNode(New Object() {"消防钢筋部分工程量"}, -1)
        Me.TreeList_ReportItem.AppendNode(New Object() {"1#消防箱泵房"}, 18, System.Windows.Forms.CheckState.Checked)
        Me.TreeList_ReportItem.AppendNode(New Object() {"2#消防箱泵房"}, 18, System.Windows.Forms.CheckState.Checked)
        Me.TreeList_ReportItem.AppendNode(New Object() {"锚杆表"}, 18)
        Me.TreeList_ReportItem.AppendNode(New Object() {"护坡"}, 18)
        Me.TreeList_ReportItem.AppendNode(New Object() {"加强层"}, 18, "")
        Me.TreeList_ReportItem.AppendNode(New Object() {"交通图钢筋树"}, 18, "")
        Me.TreeList_ReportItem.EndUnboundLoad()
        Me.TreeList_ReportItem.OptionsBehavior.Editable = False
        Me.TreeList_ReportItem.OptionsView.ShowCheckBoxes = True
        Me.TreeList_ReportItem.OptionsView.ShowColumns = False
        Me.TreeList_ReportItem.OptionsView.ShowHorzLines = False
        Me.TreeList_ReportItem.OptionsView.ShowIndicator = False
        Me.TreeList_ReportItem.OptionsView.ShowVertLines = False
        Me.TreeList_ReportItem.Size = New System.Drawing.Size(244, 582)
        Me.TreeList_ReportItem.TabIndex = 2
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'Button_SelectAll
        '
        Me.Button_SelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_SelectAll.Location = New System.Drawing.Point(17, 8)
        Me.Button_SelectAll.Name = "Button_SelectAll"
        Me.Button_SelectAll.Size = New System.Drawing.Size(44, 31)
        Me.Button_SelectAll.TabIndex = 0
        Me.Button_SelectAll.Text = "全选"
        Me.Button_SelectAll.UseVisualStyleBackColor = True
        '
        'Button_Ok
        '
        Me.Button_Ok.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Ok.Location = New System.Drawing.Point(148, 8)
        Me.Button_Ok.Name = "Button_Ok"
        Me.Button_Ok.Size = New System.Drawing.Size(44, 31)
        Me.Button_Ok.TabIndex = 0
        Me.Button_Ok.Text = "确认"
        Me.Button_Ok.UseVisualStyleBackColor = True
        '
        'Button_ClearAll
        '
        Me.Button_ClearAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_ClearAll.Location = New System.Drawing.Point(61, 8)
        Me.Button_ClearAll.Name = "Button_ClearAll"
        Me.Button_ClearAll.Size = New System.Drawing.Size(44, 31)
        Me.Button_ClearAll.TabIndex = 0
        Me.Button_ClearAll.Text = "全清"
        Me.Button_ClearAll.UseVisualStyleBackColor = True
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Cancel.Location = New System.Drawing.Point(193, 8)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(44, 31)
        Me.Button_Cancel.TabIndex = 0
        Me.Button_Cancel.Text = "取消"
        Me.Button_Cancel.UseVisualStyleBackColor = True
        '
        'PortExcelFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(244, 632)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PortExcelFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Excel"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.TreeList_ReportItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents Button_Ok As Button
    Friend WithEvents Button_Cancel As Button
    Friend WithEvents Button_SelectAll As System.Windows.Forms.Button
    Friend WithEvents Button_ClearAll As System.Windows.Forms.Button
    Friend WithEvents TreeList_ReportItem As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
