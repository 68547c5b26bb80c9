<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StairsTag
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ceGCD = New DevExpress.XtraEditors.CheckEdit()
        Me.ceZW = New DevExpress.XtraEditors.CheckEdit()
        Me.ceJCPT = New DevExpress.XtraEditors.CheckEdit()
        Me.ceTBH = New DevExpress.XtraEditors.CheckEdit()
        Me.ceTDCZ = New DevExpress.XtraEditors.CheckEdit()
        Me.ceTDSP = New DevExpress.XtraEditors.CheckEdit()
        Me.ceTLDW = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.TextEdit3 = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.TextEdit2 = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.TextEdit1 = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton2 = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ceGCD.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceZW.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceJCPT.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceTBH.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceTDCZ.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceTDSP.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceTLDW.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.TextEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ceGCD)
        Me.GroupBox1.Controls.Add(Me.ceZW)
        Me.GroupBox1.Controls.Add(Me.ceJCPT)
        Me.GroupBox1.Controls.Add(Me.ceTBH)
        Me.GroupBox1.Controls.Add(Me.ceTDCZ)
        Me.GroupBox1.Controls.Add(Me.ceTDSP)
        Me.GroupBox1.Controls.Add(Me.ceTLDW)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 13)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(159, 175)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "标注选择"
        '
        'ceGCD
        '
        Me.ceGCD.Location = New System.Drawing.Point(6, 81)
        Me.ceGCD.Name = "ceGCD"
        Me.ceGCD.Properties.Caption = "高程点标注"
        Me.ceGCD.Size = New System.Drawing.Size(110, 19)
        Me.ceGCD.TabIndex = 6
        '
        'ceZW
        '
        Me.ceZW.Location = New System.Drawing.Point(6, 147)
        Me.ceZW.Name = "ceZW"
        Me.ceZW.Properties.Caption = "轴网标注"
        Me.ceZW.Size = New System.Drawing.Size(110, 19)
        Me.ceZW.TabIndex = 5
        '
        'ceJCPT
        '
        Me.ceJCPT.Location = New System.Drawing.Point(6, 125)
        Me.ceJCPT.Name = "ceJCPT"
        Me.ceJCPT.Properties.Caption = "层间平台厚标注"
        Me.ceJCPT.Size = New System.Drawing.Size(110, 19)
        Me.ceJCPT.TabIndex = 4
        '
        'ceTBH
        '
        Me.ceTBH.Location = New System.Drawing.Point(6, 103)
        Me.ceTBH.Name = "ceTBH"
        Me.ceTBH.Properties.Caption = "梯板厚标注"
        Me.ceTBH.Size = New System.Drawing.Size(110, 19)
        Me.ceTBH.TabIndex = 3
        '
        'ceTDCZ
        '
        Me.ceTDCZ.Location = New System.Drawing.Point(6, 59)
        Me.ceTDCZ.Name = "ceTDCZ"
        Me.ceTDCZ.Properties.Caption = "梯段垂直标注"
        Me.ceTDCZ.Size = New System.Drawing.Size(110, 19)
        Me.ceTDCZ.TabIndex = 2
        '
        'ceTDSP
        '
        Me.ceTDSP.Location = New System.Drawing.Point(6, 37)
        Me.ceTDSP.Name = "ceTDSP"
        Me.ceTDSP.Properties.Caption = "梯段水平标注"
        Me.ceTDSP.Size = New System.Drawing.Size(110, 19)
        Me.ceTDSP.TabIndex = 1
        '
        'ceTLDW
        '
        Me.ceTLDW.Location = New System.Drawing.Point(6, 15)
        Me.ceTLDW.Name = "ceTLDW"
        Me.ceTLDW.Properties.Caption = "梯梁定位标注"
        Me.ceTLDW.Size = New System.Drawing.Size(110, 19)
        Me.ceTLDW.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LabelControl5)
        Me.GroupBox2.Controls.Add(Me.TextEdit3)
        Me.GroupBox2.Controls.Add(Me.LabelControl6)
        Me.GroupBox2.Controls.Add(Me.LabelControl3)
        Me.GroupBox2.Controls.Add(Me.TextEdit2)
        Me.GroupBox2.Controls.Add(Me.LabelControl4)
        Me.GroupBox2.Controls.Add(Me.LabelControl2)
        Me.GroupBox2.Controls.Add(Me.TextEdit1)
        Me.GroupBox2.Controls.Add(Me.LabelControl1)
        Me.GroupBox2.Location = New System.Drawing.Point(13, 194)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(160, 163)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "距离设置"
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(95, 139)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(20, 14)
        Me.LabelControl5.TabIndex = 8
        Me.LabelControl5.Text = "mm"
        '
        'TextEdit3
        '
        Me.TextEdit3.EditValue = "700"
        Me.TextEdit3.Location = New System.Drawing.Point(5, 136)
        Me.TextEdit3.Name = "TextEdit3"
        Me.TextEdit3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextEdit3.Size = New System.Drawing.Size(84, 20)
        Me.TextEdit3.TabIndex = 7
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(6, 115)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(144, 14)
        Me.LabelControl6.TabIndex = 6
        Me.LabelControl6.Text = "垂直标注与裁剪框边间距："
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(95, 92)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(20, 14)
        Me.LabelControl3.TabIndex = 5
        Me.LabelControl3.Text = "mm"
        '
        'TextEdit2
        '
        Me.TextEdit2.EditValue = "500"
        Me.TextEdit2.Location = New System.Drawing.Point(5, 89)
        Me.TextEdit2.Name = "TextEdit2"
        Me.TextEdit2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextEdit2.Size = New System.Drawing.Size(84, 20)
        Me.TextEdit2.TabIndex = 4
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(6, 68)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(120, 14)
        Me.LabelControl4.TabIndex = 3
        Me.LabelControl4.Text = "水平标注与梯板间距："
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(96, 45)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(20, 14)
        Me.LabelControl2.TabIndex = 2
        Me.LabelControl2.Text = "mm"
        '
        'TextEdit1
        '
        Me.TextEdit1.EditValue = "450"
        Me.TextEdit1.Location = New System.Drawing.Point(6, 42)
        Me.TextEdit1.Name = "TextEdit1"
        Me.TextEdit1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextEdit1.Size = New System.Drawing.Size(84, 20)
        Me.TextEdit1.TabIndex = 1
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(7, 21)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(132, 14)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "定位标注与梯梁底间距："
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.PictureEdit1)
        Me.GroupBox3.Location = New System.Drawing.Point(179, 13)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(438, 344)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "示意图"
        '
        'PictureEdit1
        '
        Me.PictureEdit1.EditValue = My.Resources.Resources.楼梯剖面410
        Me.PictureEdit1.Location = New System.Drawing.Point(14, 20)
        Me.PictureEdit1.Name = "PictureEdit1"
        Me.PictureEdit1.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit1.Size = New System.Drawing.Size(410, 316)
        Me.PictureEdit1.TabIndex = 0
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Location = New System.Drawing.Point(542, 363)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButton1.TabIndex = 3
        Me.SimpleButton1.Text = "取消"
        '
        'SimpleButton2
        '
        Me.SimpleButton2.Location = New System.Drawing.Point(461, 363)
        Me.SimpleButton2.Name = "SimpleButton2"
        Me.SimpleButton2.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButton2.TabIndex = 4
        Me.SimpleButton2.Text = "确定"
        '
        'StairsTag
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(629, 398)
        Me.Controls.Add(Me.SimpleButton2)
        Me.Controls.Add(Me.SimpleButton1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StairsTag"
        Me.ShowIcon = False
        Me.Text = "楼梯剖面标注"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.ceGCD.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceZW.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceJCPT.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceTBH.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceTDCZ.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceTDSP.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceTLDW.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.TextEdit3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton2 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ceGCD As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ceZW As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ceJCPT As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ceTBH As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ceTDCZ As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ceTDSP As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ceTLDW As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TextEdit3 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TextEdit2 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TextEdit1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
End Class
