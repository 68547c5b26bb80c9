<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreviewForm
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
        Me.cmbDisplay = New System.Windows.Forms.ComboBox()
        Me.cmbZoom = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextPage = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnExit = New System.Windows.Forms.Button()
        Me.btbClose = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnPre = New System.Windows.Forms.Button()
        Me.btnExpExcel = New System.Windows.Forms.Button()
        Me.btnSetting = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.ctlPrint = New System.Windows.Forms.PrintPreviewControl()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbDisplay
        '
        Me.cmbDisplay.FormattingEnabled = True
        Me.cmbDisplay.Items.AddRange(New Object() {"1+1", "2+2", "2+4"})
        Me.cmbDisplay.Location = New System.Drawing.Point(726, 10)
        Me.cmbDisplay.Name = "cmbDisplay"
        Me.cmbDisplay.Size = New System.Drawing.Size(86, 20)
        Me.cmbDisplay.TabIndex = 2
        '
        'cmbZoom
        '
        Me.cmbZoom.FormattingEnabled = True
        Me.cmbZoom.Items.AddRange(New Object() {"10%", "25%", "50%", "75%", "100%", "150%"})
        Me.cmbZoom.Location = New System.Drawing.Point(587, 10)
        Me.cmbZoom.Name = "cmbZoom"
        Me.cmbZoom.Size = New System.Drawing.Size(92, 20)
        Me.cmbZoom.TabIndex = 2
        Me.cmbZoom.Text = "50%"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.TextPage)
        Me.Panel1.Controls.Add(Me.cmbDisplay)
        Me.Panel1.Controls.Add(Me.cmbZoom)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.BtnExit)
        Me.Panel1.Controls.Add(Me.btbClose)
        Me.Panel1.Controls.Add(Me.btnNext)
        Me.Panel1.Controls.Add(Me.btnPre)
        Me.Panel1.Controls.Add(Me.btnExpExcel)
        Me.Panel1.Controls.Add(Me.btnSetting)
        Me.Panel1.Controls.Add(Me.btnPrint)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(969, 39)
        Me.Panel1.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(388, 13)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(17, 12)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "："
        '
        'TextPage
        '
        Me.TextPage.Location = New System.Drawing.Point(411, 10)
        Me.TextPage.Name = "TextPage"
        Me.TextPage.Size = New System.Drawing.Size(44, 21)
        Me.TextPage.TabIndex = 3
        Me.TextPage.Text = "1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(690, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "显 示"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(458, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "／"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(551, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "缩 放"
        '
        'BtnExit
        '
        Me.BtnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnExit.Location = New System.Drawing.Point(822, 4)
        Me.BtnExit.Name = "BtnExit"
        Me.BtnExit.Size = New System.Drawing.Size(64, 30)
        Me.BtnExit.TabIndex = 0
        Me.BtnExit.Text = "退  出"
        Me.BtnExit.UseVisualStyleBackColor = True
        Me.BtnExit.Visible = False
        '
        'btbClose
        '
        Me.btbClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btbClose.Location = New System.Drawing.Point(893, 4)
        Me.btbClose.Name = "btbClose"
        Me.btbClose.Size = New System.Drawing.Size(64, 30)
        Me.btbClose.TabIndex = 0
        Me.btbClose.Text = "关  闭"
        Me.btbClose.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(478, 4)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(70, 30)
        Me.btnNext.TabIndex = 0
        Me.btnNext.Text = "下一页"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnPre
        '
        Me.btnPre.Location = New System.Drawing.Point(313, 4)
        Me.btnPre.Name = "btnPre"
        Me.btnPre.Size = New System.Drawing.Size(70, 30)
        Me.btnPre.TabIndex = 0
        Me.btnPre.Text = "上一页"
        Me.btnPre.UseVisualStyleBackColor = True
        '
        'btnExpExcel
        '
        Me.btnExpExcel.Location = New System.Drawing.Point(155, 4)
        Me.btnExpExcel.Name = "btnExpExcel"
        Me.btnExpExcel.Size = New System.Drawing.Size(70, 30)
        Me.btnExpExcel.TabIndex = 0
        Me.btnExpExcel.Text = "导出EXCEL"
        Me.btnExpExcel.UseVisualStyleBackColor = True
        '
        'btnSetting
        '
        Me.btnSetting.Location = New System.Drawing.Point(80, 4)
        Me.btnSetting.Name = "btnSetting"
        Me.btnSetting.Size = New System.Drawing.Size(70, 30)
        Me.btnSetting.TabIndex = 0
        Me.btnSetting.Text = "页面设置"
        Me.btnSetting.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(7, 4)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(70, 30)
        Me.btnPrint.TabIndex = 0
        Me.btnPrint.Text = "打印"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'ctlPrint
        '
        Me.ctlPrint.AutoZoom = False
        Me.ctlPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlPrint.Location = New System.Drawing.Point(0, 0)
        Me.ctlPrint.Name = "ctlPrint"
        Me.ctlPrint.Size = New System.Drawing.Size(969, 440)
        Me.ctlPrint.TabIndex = 3
        Me.ctlPrint.Zoom = 1.0R
        '
        'PreviewForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(969, 440)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ctlPrint)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.Name = "PreviewForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "打印预览"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmbDisplay As ComboBox
    Friend WithEvents cmbZoom As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents TextPage As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents btbClose As Button
    Friend WithEvents btnNext As Button
    Friend WithEvents btnPre As Button
    Friend WithEvents btnExpExcel As Button
    Friend WithEvents btnSetting As Button
    Friend WithEvents btnPrint As Button
    Public WithEvents ctlPrint As PrintPreviewControl
    Friend WithEvents docPrint As System.Drawing.Printing.PrintDocument
    Friend WithEvents Label4 As Label
    Friend WithEvents BtnExit As System.Windows.Forms.Button
End Class
