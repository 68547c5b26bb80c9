<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpecialtySystemDrawFrm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SpecialtySystemDrawFrm))
        Me.tcSystemLoop = New System.Windows.Forms.TabControl()
        Me.tpElectr = New System.Windows.Forms.TabPage()
        Me.tvElectr = New RaldaZa.AzCommon3D.SystemListControl()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbElectr = New System.Windows.Forms.ComboBox()
        Me.tpPlumbing = New System.Windows.Forms.TabPage()
        Me.tvPlumbing = New RaldaZa.AzCommon3D.SystemListControl()
        Me.tpHvac = New System.Windows.Forms.TabPage()
        Me.tvHvac = New RaldaZa.AzCommon3D.SystemListControl()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbHvac = New System.Windows.Forms.ComboBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList()
        Me.btnDraw = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.tcSystemLoop.SuspendLayout()
        Me.tpElectr.SuspendLayout()
        Me.tpPlumbing.SuspendLayout()
        Me.tpHvac.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcSystemLoop
        '
        Me.tcSystemLoop.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.tcSystemLoop.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcSystemLoop.Controls.Add(Me.tpElectr)
        Me.tcSystemLoop.Controls.Add(Me.tpPlumbing)
        Me.tcSystemLoop.Controls.Add(Me.tpHvac)
        Me.tcSystemLoop.ImageList = Me.ImageList1
        Me.tcSystemLoop.Location = New System.Drawing.Point(8, 8)
        Me.tcSystemLoop.Multiline = True
        Me.tcSystemLoop.Name = "tcSystemLoop"
        Me.tcSystemLoop.SelectedIndex = 0
        Me.tcSystemLoop.Size = New System.Drawing.Size(254, 493)
        Me.tcSystemLoop.TabIndex = 0
        '
        'tpElectr
        '
        Me.tpElectr.Controls.Add(Me.tvElectr)
        Me.tpElectr.Controls.Add(Me.Label2)
        Me.tpElectr.Controls.Add(Me.cmbElectr)
        Me.tpElectr.ImageKey = "CommonDevice.png"
        Me.tpElectr.Location = New System.Drawing.Point(62, 4)
        Me.tpElectr.Name = "tpElectr"
        Me.tpElectr.Padding = New System.Windows.Forms.Padding(3)
        Me.tpElectr.Size = New System.Drawing.Size(188, 485)
        Me.tpElectr.TabIndex = 0
        Me.tpElectr.UseVisualStyleBackColor = True
        '
        'tvElectr
        '
        Me.tvElectr.ActiveSystem = Nothing
        Me.tvElectr.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvElectr.AutoCreateSystem = False
        Me.tvElectr.Location = New System.Drawing.Point(7, 6)
        Me.tvElectr.Name = "tvElectr"
        Me.tvElectr.ShowAddSystemMenu = False
        Me.tvElectr.Size = New System.Drawing.Size(175, 442)
        Me.tvElectr.SystemManager = Nothing
        Me.tvElectr.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 457)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "系统回路："
        '
        'cmbElectr
        '
        Me.cmbElectr.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbElectr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbElectr.FormattingEnabled = True
        Me.cmbElectr.Items.AddRange(New Object() {"无", "5线制", "三相四线制", "单相"})
        Me.cmbElectr.Location = New System.Drawing.Point(96, 454)
        Me.cmbElectr.Name = "cmbElectr"
        Me.cmbElectr.Size = New System.Drawing.Size(75, 20)
        Me.cmbElectr.TabIndex = 11
        '
        'tpPlumbing
        '
        Me.tpPlumbing.Controls.Add(Me.tvPlumbing)
        Me.tpPlumbing.ImageKey = "Plumbing.png"
        Me.tpPlumbing.Location = New System.Drawing.Point(62, 4)
        Me.tpPlumbing.Name = "tpPlumbing"
        Me.tpPlumbing.Padding = New System.Windows.Forms.Padding(3)
        Me.tpPlumbing.Size = New System.Drawing.Size(188, 485)
        Me.tpPlumbing.TabIndex = 1
        Me.tpPlumbing.UseVisualStyleBackColor = True
        '
        'tvPlumbing
        '
        Me.tvPlumbing.ActiveSystem = Nothing
        Me.tvPlumbing.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvPlumbing.AutoCreateSystem = False
        Me.tvPlumbing.Location = New System.Drawing.Point(6, 6)
        Me.tvPlumbing.Name = "tvPlumbing"
        Me.tvPlumbing.ShowAddSystemMenu = False
        Me.tvPlumbing.Size = New System.Drawing.Size(176, 473)
        Me.tvPlumbing.SystemManager = Nothing
        Me.tvPlumbing.TabIndex = 0
        '
        'tpHvac
        '
        Me.tpHvac.Controls.Add(Me.tvHvac)
        Me.tpHvac.Controls.Add(Me.Label1)
        Me.tpHvac.Controls.Add(Me.cmbHvac)
        Me.tpHvac.ImageKey = "hvac.png"
        Me.tpHvac.Location = New System.Drawing.Point(62, 4)
        Me.tpHvac.Name = "tpHvac"
        Me.tpHvac.Size = New System.Drawing.Size(188, 485)
        Me.tpHvac.TabIndex = 2
        Me.tpHvac.UseVisualStyleBackColor = True
        '
        'tvHvac
        '
        Me.tvHvac.ActiveSystem = Nothing
        Me.tvHvac.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvHvac.AutoCreateSystem = False
        Me.tvHvac.Location = New System.Drawing.Point(6, 6)
        Me.tvHvac.Name = "tvHvac"
        Me.tvHvac.ShowAddSystemMenu = False
        Me.tvHvac.Size = New System.Drawing.Size(176, 473)
        Me.tvHvac.SystemManager = Nothing
        Me.tvHvac.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 457)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "系统回路："
        '
        'cmbHvac
        '
        Me.cmbHvac.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbHvac.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHvac.FormattingEnabled = True
        Me.cmbHvac.Items.AddRange(New Object() {"通风", "暖通"})
        Me.cmbHvac.Location = New System.Drawing.Point(96, 454)
        Me.cmbHvac.Name = "cmbHvac"
        Me.cmbHvac.Size = New System.Drawing.Size(75, 20)
        Me.cmbHvac.TabIndex = 14
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "CommonDevice.png")
        Me.ImageList1.Images.SetKeyName(1, "Electric.png")
        Me.ImageList1.Images.SetKeyName(2, "Plumbing.png")
        Me.ImageList1.Images.SetKeyName(3, "sanitary.png")
        Me.ImageList1.Images.SetKeyName(4, "hvac.png")
        Me.ImageList1.Images.SetKeyName(5, "DSystemLoop.ico")
        '
        'btnDraw
        '
        Me.btnDraw.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDraw.Location = New System.Drawing.Point(77, 507)
        Me.btnDraw.Name = "btnDraw"
        Me.btnDraw.Size = New System.Drawing.Size(75, 23)
        Me.btnDraw.TabIndex = 1
        Me.btnDraw.Text = "连接"
        Me.btnDraw.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(168, 507)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'SpecialtySystemDrawFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(269, 542)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDraw)
        Me.Controls.Add(Me.tcSystemLoop)
        Me.MinimumSize = New System.Drawing.Size(285, 450)
        Me.Name = "SpecialtySystemDrawFrm"
        Me.ShowIcon = False
        Me.Text = "设置"
        Me.tcSystemLoop.ResumeLayout(False)
        Me.tpElectr.ResumeLayout(False)
        Me.tpElectr.PerformLayout()
        Me.tpPlumbing.ResumeLayout(False)
        Me.tpHvac.ResumeLayout(False)
        Me.tpHvac.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tcSystemLoop As TabControl
    Friend WithEvents tpElectr As TabPage
    Friend WithEvents tpPlumbing As TabPage
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents tpHvac As TabPage
    Friend WithEvents Label2 As Label
    Friend WithEvents cmbElectr As ComboBox
    Friend WithEvents tvElectr As RaldaZa.AzCommon3D.SystemListControl
    Friend WithEvents btnDraw As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents tvPlumbing As RaldaZa.AzCommon3D.SystemListControl
    Friend WithEvents tvHvac As RaldaZa.AzCommon3D.SystemListControl
    Friend WithEvents Label1 As Label
    Friend WithEvents cmbHvac As ComboBox
End Class
