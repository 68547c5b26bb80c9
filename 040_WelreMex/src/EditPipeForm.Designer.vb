<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditPipeForm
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
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.vgcParamSetting = New DevExpress.XtraVerticalGrid.VGridControl()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ElementHostRvtView = New System.Windows.Forms.Integration.ElementHost()
        Me.GroupBox3.SuspendLayout()
        CType(Me.vgcParamSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.vgcParamSetting)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 5)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(237, 576)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "参数设置"
        '
        'vgcParamSetting
        '
        Me.vgcParamSetting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.vgcParamSetting.Location = New System.Drawing.Point(3, 17)
        Me.vgcParamSetting.Name = "vgcParamSetting"
        Me.vgcParamSetting.OptionsFilter.AllowFilter = False
        Me.vgcParamSetting.RowHeaderWidth = 125
        Me.vgcParamSetting.Size = New System.Drawing.Size(231, 556)
        Me.vgcParamSetting.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.ElementHostRvtView)
        Me.GroupBox4.Location = New System.Drawing.Point(251, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(632, 566)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "示意图"
        '
        'ElementHostRvtView
        '
        Me.ElementHostRvtView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ElementHostRvtView.Location = New System.Drawing.Point(3, 17)
        Me.ElementHostRvtView.Name = "ElementHostRvtView"
        Me.ElementHostRvtView.Size = New System.Drawing.Size(626, 546)
        Me.ElementHostRvtView.TabIndex = 0
        Me.ElementHostRvtView.Text = "ElementHost1"
        Me.ElementHostRvtView.Child = Nothing
        '
        'EditPipeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(889, 593)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditPipeForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "支吊架参数"
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.vgcParamSetting, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents vgcParamSetting As DevExpress.XtraVerticalGrid.VGridControl
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents ElementHostRvtView As Integration.ElementHost
End Class
