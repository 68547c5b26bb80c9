<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BillNavigateFrm
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabQD = New System.Windows.Forms.TabPage()
        Me.tvwStandardList_QD = New System.Windows.Forms.TreeView()
        Me.tabDE = New System.Windows.Forms.TabPage()
        Me.tvwStandardList_DE = New System.Windows.Forms.TreeView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.tabQD.SuspendLayout()
        Me.tabDE.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabQD)
        Me.TabControl1.Controls.Add(Me.tabDE)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(384, 480)
        Me.TabControl1.TabIndex = 0
        '
        'tabQD
        '
        Me.tabQD.Controls.Add(Me.tvwStandardList_QD)
        Me.tabQD.Location = New System.Drawing.Point(4, 22)
        Me.tabQD.Name = "tabQD"
        Me.tabQD.Size = New System.Drawing.Size(376, 454)
        Me.tabQD.TabIndex = 0
        Me.tabQD.Text = "清单"
        Me.tabQD.UseVisualStyleBackColor = True
        '
        'tvwStandardList_QD
        '
        Me.tvwStandardList_QD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwStandardList_QD.HideSelection = False
        Me.tvwStandardList_QD.Location = New System.Drawing.Point(0, 0)
        Me.tvwStandardList_QD.Name = "tvwStandardList_QD"
        Me.tvwStandardList_QD.Size = New System.Drawing.Size(376, 454)
        Me.tvwStandardList_QD.TabIndex = 0
        '
        'tabDE
        '
        Me.tabDE.Controls.Add(Me.tvwStandardList_DE)
        Me.tabDE.Location = New System.Drawing.Point(4, 22)
        Me.tabDE.Name = "tabDE"
        Me.tabDE.Size = New System.Drawing.Size(376, 454)
        Me.tabDE.TabIndex = 1
        Me.tabDE.Text = "定额"
        Me.tabDE.UseVisualStyleBackColor = True
        '
        'tvwStandardList_DE
        '
        Me.tvwStandardList_DE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwStandardList_DE.HideSelection = False
        Me.tvwStandardList_DE.Location = New System.Drawing.Point(0, 0)
        Me.tvwStandardList_DE.Name = "tvwStandardList_DE"
        Me.tvwStandardList_DE.Size = New System.Drawing.Size(376, 454)
        Me.tvwStandardList_DE.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnAdd)
        Me.Panel1.Controls.Add(Me.btnClose)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 480)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(384, 41)
        Me.Panel1.TabIndex = 1
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(216, 9)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 0
        Me.btnAdd.Text = "添加"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(297, 9)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "关闭"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'BillNavigateFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 521)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel1)
        Me.MinimizeBox = False
        Me.Name = "BillNavigateFrm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "清单定额库"
        Me.TabControl1.ResumeLayout(False)
        Me.tabQD.ResumeLayout(False)
        Me.tabDE.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabQD As System.Windows.Forms.TabPage
    Friend WithEvents tvwStandardList_QD As System.Windows.Forms.TreeView
    Friend WithEvents tabDE As System.Windows.Forms.TabPage
    Friend WithEvents tvwStandardList_DE As System.Windows.Forms.TreeView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
