<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpecialtySystemOperationFrm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SpecialtySystemOperationFrm))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.tabPagElectricalAppliances = New System.Windows.Forms.TabPage()
        Me.tagContSet = New System.Windows.Forms.TabControl()
        Me.tabPagPlumbing = New System.Windows.Forms.TabPage()
        Me.tabPagVentilation = New System.Windows.Forms.TabPage()
        Me.sbtnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.btnPickRevitSystem = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRefresh = New DevExpress.XtraEditors.SimpleButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.sbtnClear = New DevExpress.XtraEditors.SimpleButton()
        Me.tagContSet.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Electric.ico")
        Me.ImageList1.Images.SetKeyName(1, "plumbing.ico")
        Me.ImageList1.Images.SetKeyName(2, "stack.ico")
        Me.ImageList1.Images.SetKeyName(3, "rack.ico")
        Me.ImageList1.Images.SetKeyName(4, "fan.ico")
        Me.ImageList1.Images.SetKeyName(5, "port.ico")
        '
        'tabPagElectricalAppliances
        '
        Me.tabPagElectricalAppliances.ImageKey = "Electric.ico"
        Me.tabPagElectricalAppliances.Location = New System.Drawing.Point(64, 4)
        Me.tabPagElectricalAppliances.Name = "tabPagElectricalAppliances"
        Me.tabPagElectricalAppliances.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPagElectricalAppliances.Size = New System.Drawing.Size(949, 466)
        Me.tabPagElectricalAppliances.TabIndex = 2
        Me.tabPagElectricalAppliances.UseVisualStyleBackColor = True
        '
        'tagContSet
        '
        Me.tagContSet.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.tagContSet.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tagContSet.Controls.Add(Me.tabPagElectricalAppliances)
        Me.tagContSet.Controls.Add(Me.tabPagPlumbing)
        Me.tagContSet.Controls.Add(Me.tabPagVentilation)
        Me.tagContSet.ImageList = Me.ImageList1
        Me.tagContSet.ItemSize = New System.Drawing.Size(80, 60)
        Me.tagContSet.Location = New System.Drawing.Point(0, 0)
        Me.tagContSet.Multiline = True
        Me.tagContSet.Name = "tagContSet"
        Me.tagContSet.SelectedIndex = 0
        Me.tagContSet.Size = New System.Drawing.Size(1017, 474)
        Me.tagContSet.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tagContSet.TabIndex = 5
        '
        'tabPagPlumbing
        '
        Me.tabPagPlumbing.ImageKey = "stack.ico"
        Me.tabPagPlumbing.Location = New System.Drawing.Point(64, 4)
        Me.tabPagPlumbing.Name = "tabPagPlumbing"
        Me.tabPagPlumbing.Size = New System.Drawing.Size(949, 466)
        Me.tabPagPlumbing.TabIndex = 3
        Me.tabPagPlumbing.UseVisualStyleBackColor = True
        '
        'tabPagVentilation
        '
        Me.tabPagVentilation.ImageKey = "fan.ico"
        Me.tabPagVentilation.Location = New System.Drawing.Point(64, 4)
        Me.tabPagVentilation.Name = "tabPagVentilation"
        Me.tabPagVentilation.Size = New System.Drawing.Size(949, 466)
        Me.tabPagVentilation.TabIndex = 4
        Me.tabPagVentilation.UseVisualStyleBackColor = True
        '
        'sbtnClose
        '
        Me.sbtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnClose.Location = New System.Drawing.Point(930, 480)
        Me.sbtnClose.Name = "sbtnClose"
        Me.sbtnClose.Size = New System.Drawing.Size(75, 23)
        Me.sbtnClose.TabIndex = 6
        Me.sbtnClose.Text = "关闭"
        '
        'sbtnOk
        '
        Me.sbtnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnOk.Location = New System.Drawing.Point(849, 480)
        Me.sbtnOk.Name = "sbtnOk"
        Me.sbtnOk.Size = New System.Drawing.Size(75, 23)
        Me.sbtnOk.TabIndex = 7
        Me.sbtnOk.Text = "确定"
        Me.sbtnOk.Visible = False
        '
        'btnPickRevitSystem
        '
        Me.btnPickRevitSystem.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPickRevitSystem.Location = New System.Drawing.Point(64, 480)
        Me.btnPickRevitSystem.Name = "btnPickRevitSystem"
        Me.btnPickRevitSystem.Size = New System.Drawing.Size(75, 23)
        Me.btnPickRevitSystem.TabIndex = 7
        Me.btnPickRevitSystem.Text = "拾取管系"
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Location = New System.Drawing.Point(155, 480)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(75, 23)
        Me.btnRefresh.TabIndex = 8
        Me.btnRefresh.Text = "刷新管系"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 12.0!)
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(383, 482)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "刷新成功!"
        Me.Label1.Visible = False
        '
        'sbtnClear
        '
        Me.sbtnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnClear.Location = New System.Drawing.Point(250, 480)
        Me.sbtnClear.Name = "sbtnClear"
        Me.sbtnClear.Size = New System.Drawing.Size(110, 23)
        Me.sbtnClear.TabIndex = 8
        Me.sbtnClear.Text = "清除多余管系段"
        '
        'SpecialtySystemOperationFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1017, 515)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.sbtnClear)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnPickRevitSystem)
        Me.Controls.Add(Me.sbtnOk)
        Me.Controls.Add(Me.sbtnClose)
        Me.Controls.Add(Me.tagContSet)
        Me.Name = "SpecialtySystemOperationFrm"
        Me.ShowIcon = False
        Me.Text = " 机电管系操作"
        Me.tagContSet.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tabPagElectricalAppliances As System.Windows.Forms.TabPage
    Friend WithEvents tagContSet As System.Windows.Forms.TabControl
    Friend WithEvents tabPagPlumbing As System.Windows.Forms.TabPage
    Friend WithEvents tabPagVentilation As System.Windows.Forms.TabPage
    Friend WithEvents sbtnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnPickRevitSystem As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRefresh As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label1 As Label
    Friend WithEvents sbtnClear As DevExpress.XtraEditors.SimpleButton
End Class
