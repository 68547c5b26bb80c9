Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TemplateImportForm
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
        Me.components = New System.ComponentModel.Container()
        Me.tpnlImportItem = New System.Windows.Forms.TableLayoutPanel()
        Me.grpImportItem = New System.Windows.Forms.GroupBox()
        Me.tvwImportParam = New RaldaZa.NetExtension.ControlEx.TreeViewEx()
        Me.cmsSelectTool = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsrMnuSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuSelectOther = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuClearSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ofdTemplate = New System.Windows.Forms.OpenFileDialog()
        Me.tpnlImportItem.SuspendLayout()
        Me.grpImportItem.SuspendLayout()
        Me.cmsSelectTool.SuspendLayout()
        Me.SuspendLayout()
        '
        'tpnlImportItem
        '
        Me.tpnlImportItem.ColumnCount = 4
        Me.tpnlImportItem.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 19.11788!))
        Me.tpnlImportItem.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 31.21177!))
        Me.tpnlImportItem.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.54056!))
        Me.tpnlImportItem.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 19.12979!))
        Me.tpnlImportItem.Controls.Add(Me.grpImportItem, 0, 0)
        Me.tpnlImportItem.Controls.Add(Me.btnOK, 1, 1)
        Me.tpnlImportItem.Controls.Add(Me.btnCancel, 2, 1)
        Me.tpnlImportItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpnlImportItem.Location = New System.Drawing.Point(0, 0)
        Me.tpnlImportItem.Name = "tpnlImportItem"
        Me.tpnlImportItem.RowCount = 2
        Me.tpnlImportItem.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tpnlImportItem.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.tpnlImportItem.Size = New System.Drawing.Size(297, 437)
        Me.tpnlImportItem.TabIndex = 1
        '
        'grpImportItem
        '
        Me.tpnlImportItem.SetColumnSpan(Me.grpImportItem, 4)
        Me.grpImportItem.Controls.Add(Me.tvwImportParam)
        Me.grpImportItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpImportItem.Location = New System.Drawing.Point(3, 3)
        Me.grpImportItem.Name = "grpImportItem"
        Me.grpImportItem.Size = New System.Drawing.Size(291, 399)
        Me.grpImportItem.TabIndex = 3
        Me.grpImportItem.TabStop = False
        Me.grpImportItem.Text = "导入项目"
        '
        'tvwImportParam
        '
        Me.tvwImportParam.CheckBoxes = True
        Me.tvwImportParam.ContextMenuStrip = Me.cmsSelectTool
        Me.tvwImportParam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwImportParam.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.tvwImportParam.HideSelection = False
        Me.tvwImportParam.IsRaiseDoubleClick = True
        Me.tvwImportParam.IsSelectNodeOnRightClick = False
        Me.tvwImportParam.Location = New System.Drawing.Point(3, 17)
        Me.tvwImportParam.Name = "tvwImportParam"
        Me.tvwImportParam.ShowNodeToolTips = True
        Me.tvwImportParam.Size = New System.Drawing.Size(285, 379)
        Me.tvwImportParam.TabIndex = 0
        '
        'cmsSelectTool
        '
        Me.cmsSelectTool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsrMnuSelectAll, Me.tsrMnuSelectOther, Me.tsrMnuClearSelected})
        Me.cmsSelectTool.Name = "cmsSelectTool"
        Me.cmsSelectTool.Size = New System.Drawing.Size(125, 70)
        '
        'tsrMnuSelectAll
        '
        Me.tsrMnuSelectAll.Name = "tsrMnuSelectAll"
        Me.tsrMnuSelectAll.Size = New System.Drawing.Size(124, 22)
        Me.tsrMnuSelectAll.Text = "全选"
        '
        'tsrMnuSelectOther
        '
        Me.tsrMnuSelectOther.Name = "tsrMnuSelectOther"
        Me.tsrMnuSelectOther.Size = New System.Drawing.Size(124, 22)
        Me.tsrMnuSelectOther.Text = "反选"
        '
        'tsrMnuClearSelected
        '
        Me.tsrMnuClearSelected.Name = "tsrMnuClearSelected"
        Me.tsrMnuClearSelected.Size = New System.Drawing.Size(124, 22)
        Me.tsrMnuClearSelected.Text = "取消选择"
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnOK.Location = New System.Drawing.Point(59, 408)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(70, 26)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCancel.Location = New System.Drawing.Point(165, 408)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(70, 26)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'ofdTemplate
        '
        Me.ofdTemplate.Filter = "星河安装算量模板(*.cmb)|*.cmb"
        '
        'TemplateImportForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(297, 437)
        Me.Controls.Add(Me.tpnlImportItem)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TemplateImportForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "模板导入"
        Me.tpnlImportItem.ResumeLayout(False)
        Me.grpImportItem.ResumeLayout(False)
        Me.cmsSelectTool.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvwImportParam As RaldaZa.NetExtension.ControlEx.TreeViewEx
    Friend WithEvents tpnlImportItem As TableLayoutPanel
    Friend WithEvents btnCancel As Button
    Friend WithEvents grpImportItem As GroupBox
    Friend WithEvents btnOK As Button
    Friend WithEvents ofdTemplate As OpenFileDialog
    Friend WithEvents cmsSelectTool As ContextMenuStrip
    Friend WithEvents tsrMnuSelectAll As ToolStripMenuItem
    Friend WithEvents tsrMnuSelectOther As ToolStripMenuItem
    Friend WithEvents tsrMnuClearSelected As ToolStripMenuItem
End Class
End Namespace
