<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GJXYFrm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.treeCPT = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.treeCPT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.treeCPT)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 424)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "关键字"
        '
        'treeCPT
        '
        Me.treeCPT.Appearance.Empty.BackColor = System.Drawing.Color.White
        Me.treeCPT.Appearance.Empty.Options.UseBackColor = True
        Me.treeCPT.Appearance.EvenRow.BackColor = System.Drawing.Color.White
        Me.treeCPT.Appearance.EvenRow.Options.UseBackColor = True
        Me.treeCPT.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn2})
        Me.treeCPT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeCPT.Location = New System.Drawing.Point(3, 17)
        Me.treeCPT.LookAndFeel.UseDefaultLookAndFeel = False
        Me.treeCPT.Name = "treeCPT"
        Me.treeCPT.OptionsBehavior.AllowBoundCheckBoxesInVirtualMode = True
        Me.treeCPT.OptionsBehavior.AllowRecursiveNodeChecking = True
        Me.treeCPT.OptionsBehavior.Editable = False
        Me.treeCPT.OptionsView.ShowCheckBoxes = True
        Me.treeCPT.OptionsView.ShowColumns = False
        Me.treeCPT.OptionsView.ShowFirstLines = False
        Me.treeCPT.OptionsView.ShowIndicator = False
        Me.treeCPT.Size = New System.Drawing.Size(194, 404)
        Me.treeCPT.TabIndex = 11
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.Caption = "名称"
        Me.TreeListColumn2.FieldName = "NAME"
        Me.TreeListColumn2.Name = "名称"
        Me.TreeListColumn2.Visible = True
        Me.TreeListColumn2.VisibleIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 446)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(167, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "注:字体演示成交叉放置在图上"
        '
        'GJXYFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(224, 467)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GJXYFrm"
        Me.ShowIcon = False
        Me.Text = "CPT类型显示隐藏"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.treeCPT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents treeCPT As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
