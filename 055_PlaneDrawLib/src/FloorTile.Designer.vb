<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FloorTile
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
        Me.SelectFace = New DevExpress.XtraEditors.SimpleButton()
        Me.Radiorz = New System.Windows.Forms.RadioButton()
        Me.Radiocw = New System.Windows.Forms.RadioButton()
        Me.Radiolx = New System.Windows.Forms.RadioButton()
        Me.SelecetPoint = New DevExpress.XtraEditors.SimpleButton()
        Me.Btn_Pp = New DevExpress.XtraEditors.SimpleButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TxtBox_Angle = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.MaterialRevit = New DevExpress.XtraEditors.SimpleButton()
        Me.CbEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Btn_Gg = New DevExpress.XtraEditors.SimpleButton()
        Me.ComBox_Size = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.BoxRoom = New System.Windows.Forms.CheckBox()
        Me.BoxBeam = New System.Windows.Forms.CheckBox()
        Me.BoxWall = New System.Windows.Forms.CheckBox()
        Me.BoxCol = New System.Windows.Forms.CheckBox()
        Me.GroupControl3 = New DevExpress.XtraEditors.GroupControl()
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.PictureEdit3 = New DevExpress.XtraEditors.PictureEdit()
        Me.PictureEdit2 = New DevExpress.XtraEditors.PictureEdit()
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        CType(Me.CbEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComBox_Size.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.PictureEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SelectFace
        '
        Me.SelectFace.Location = New System.Drawing.Point(102, 9)
        Me.SelectFace.Name = "SelectFace"
        Me.SelectFace.Size = New System.Drawing.Size(75, 23)
        Me.SelectFace.TabIndex = 2
        Me.SelectFace.Text = "选面铺排"
        '
        'Radiorz
        '
        Me.Radiorz.AutoSize = True
        Me.Radiorz.Location = New System.Drawing.Point(200, 76)
        Me.Radiorz.Name = "Radiorz"
        Me.Radiorz.Size = New System.Drawing.Size(61, 18)
        Me.Radiorz.TabIndex = 14
        Me.Radiorz.Text = "人字铺"
        Me.Radiorz.UseVisualStyleBackColor = True
        '
        'Radiocw
        '
        Me.Radiocw.AutoSize = True
        Me.Radiocw.Location = New System.Drawing.Point(105, 76)
        Me.Radiocw.Name = "Radiocw"
        Me.Radiocw.Size = New System.Drawing.Size(61, 18)
        Me.Radiocw.TabIndex = 13
        Me.Radiocw.Text = "错位铺"
        Me.Radiocw.UseVisualStyleBackColor = True
        '
        'Radiolx
        '
        Me.Radiolx.AutoSize = True
        Me.Radiolx.Checked = True
        Me.Radiolx.Location = New System.Drawing.Point(13, 76)
        Me.Radiolx.Name = "Radiolx"
        Me.Radiolx.Size = New System.Drawing.Size(61, 18)
        Me.Radiolx.TabIndex = 12
        Me.Radiolx.TabStop = True
        Me.Radiolx.Text = "连续铺"
        Me.Radiolx.UseVisualStyleBackColor = True
        '
        'SelecetPoint
        '
        Me.SelecetPoint.Location = New System.Drawing.Point(201, 9)
        Me.SelecetPoint.Name = "SelecetPoint"
        Me.SelecetPoint.Size = New System.Drawing.Size(75, 23)
        Me.SelecetPoint.TabIndex = 3
        Me.SelecetPoint.Text = "点选铺排"
        '
        'Btn_Pp
        '
        Me.Btn_Pp.Location = New System.Drawing.Point(193, 140)
        Me.Btn_Pp.Name = "Btn_Pp"
        Me.Btn_Pp.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Pp.TabIndex = 29
        Me.Btn_Pp.Text = "铺排设置"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(229, 108)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(13, 14)
        Me.Label12.TabIndex = 28
        Me.Label12.Text = "°"
        '
        'TxtBox_Angle
        '
        Me.TxtBox_Angle.Location = New System.Drawing.Point(84, 108)
        Me.TxtBox_Angle.Name = "TxtBox_Angle"
        Me.TxtBox_Angle.Size = New System.Drawing.Size(139, 22)
        Me.TxtBox_Angle.TabIndex = 27
        Me.TxtBox_Angle.Text = "0"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(11, 111)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(67, 14)
        Me.Label13.TabIndex = 26
        Me.Label13.Text = "旋转角度："
        '
        'MaterialRevit
        '
        Me.MaterialRevit.Location = New System.Drawing.Point(231, 72)
        Me.MaterialRevit.Name = "MaterialRevit"
        Me.MaterialRevit.Size = New System.Drawing.Size(26, 20)
        Me.MaterialRevit.TabIndex = 25
        Me.MaterialRevit.Text = "···"
        '
        'CbEdit
        '
        Me.CbEdit.Location = New System.Drawing.Point(84, 71)
        Me.CbEdit.Name = "CbEdit"
        Me.CbEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CbEdit.Size = New System.Drawing.Size(139, 20)
        Me.CbEdit.TabIndex = 24
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 74)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(67, 14)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "材质类型："
        '
        'Btn_Gg
        '
        Me.Btn_Gg.Location = New System.Drawing.Point(231, 37)
        Me.Btn_Gg.Name = "Btn_Gg"
        Me.Btn_Gg.Size = New System.Drawing.Size(26, 20)
        Me.Btn_Gg.TabIndex = 9
        Me.Btn_Gg.Text = "···"
        '
        'ComBox_Size
        '
        Me.ComBox_Size.EditValue = "1000*1000*10"
        Me.ComBox_Size.Location = New System.Drawing.Point(84, 37)
        Me.ComBox_Size.Name = "ComBox_Size"
        Me.ComBox_Size.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComBox_Size.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComBox_Size.Size = New System.Drawing.Size(139, 20)
        Me.ComBox_Size.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(11, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(67, 14)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "尺寸规格："
        '
        'BoxRoom
        '
        Me.BoxRoom.AutoSize = True
        Me.BoxRoom.Checked = True
        Me.BoxRoom.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BoxRoom.Location = New System.Drawing.Point(217, 37)
        Me.BoxRoom.Name = "BoxRoom"
        Me.BoxRoom.Size = New System.Drawing.Size(50, 18)
        Me.BoxRoom.TabIndex = 3
        Me.BoxRoom.Tag = "房间"
        Me.BoxRoom.Text = "房间"
        Me.BoxRoom.UseVisualStyleBackColor = True
        '
        'BoxBeam
        '
        Me.BoxBeam.AutoSize = True
        Me.BoxBeam.Checked = True
        Me.BoxBeam.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BoxBeam.Location = New System.Drawing.Point(150, 37)
        Me.BoxBeam.Name = "BoxBeam"
        Me.BoxBeam.Size = New System.Drawing.Size(38, 18)
        Me.BoxBeam.TabIndex = 2
        Me.BoxBeam.Tag = "梁"
        Me.BoxBeam.Text = "梁"
        Me.BoxBeam.UseVisualStyleBackColor = True
        '
        'BoxWall
        '
        Me.BoxWall.AutoSize = True
        Me.BoxWall.Checked = True
        Me.BoxWall.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BoxWall.Location = New System.Drawing.Point(83, 37)
        Me.BoxWall.Name = "BoxWall"
        Me.BoxWall.Size = New System.Drawing.Size(38, 18)
        Me.BoxWall.TabIndex = 1
        Me.BoxWall.Tag = "墙"
        Me.BoxWall.Text = "墙"
        Me.BoxWall.UseVisualStyleBackColor = True
        '
        'BoxCol
        '
        Me.BoxCol.AutoSize = True
        Me.BoxCol.Checked = True
        Me.BoxCol.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BoxCol.Location = New System.Drawing.Point(16, 37)
        Me.BoxCol.Name = "BoxCol"
        Me.BoxCol.Size = New System.Drawing.Size(38, 18)
        Me.BoxCol.TabIndex = 0
        Me.BoxCol.Tag = "柱"
        Me.BoxCol.Text = "柱"
        Me.BoxCol.UseVisualStyleBackColor = True
        '
        'GroupControl3
        '
        Me.GroupControl3.Controls.Add(Me.BoxRoom)
        Me.GroupControl3.Controls.Add(Me.BoxBeam)
        Me.GroupControl3.Controls.Add(Me.BoxWall)
        Me.GroupControl3.Controls.Add(Me.BoxCol)
        Me.GroupControl3.GroupStyle = DevExpress.Utils.GroupStyle.Light
        Me.GroupControl3.Location = New System.Drawing.Point(9, 286)
        Me.GroupControl3.Name = "GroupControl3"
        Me.GroupControl3.Size = New System.Drawing.Size(273, 72)
        Me.GroupControl3.TabIndex = 2
        Me.GroupControl3.Text = "相交构件"
        '
        'SplitContainer5
        '
        Me.SplitContainer5.IsSplitterFixed = True
        Me.SplitContainer5.Location = New System.Drawing.Point(9, 7)
        Me.SplitContainer5.Name = "SplitContainer5"
        Me.SplitContainer5.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.GroupControl3)
        Me.SplitContainer5.Panel1.Controls.Add(Me.GroupControl2)
        Me.SplitContainer5.Panel1.Controls.Add(Me.GroupControl1)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.SelecetPoint)
        Me.SplitContainer5.Panel2.Controls.Add(Me.SelectFace)
        Me.SplitContainer5.Size = New System.Drawing.Size(288, 408)
        Me.SplitContainer5.SplitterDistance = 366
        Me.SplitContainer5.TabIndex = 2
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.Btn_Pp)
        Me.GroupControl2.Controls.Add(Me.Label12)
        Me.GroupControl2.Controls.Add(Me.TxtBox_Angle)
        Me.GroupControl2.Controls.Add(Me.Label13)
        Me.GroupControl2.Controls.Add(Me.MaterialRevit)
        Me.GroupControl2.Controls.Add(Me.CbEdit)
        Me.GroupControl2.Controls.Add(Me.Label7)
        Me.GroupControl2.Controls.Add(Me.Btn_Gg)
        Me.GroupControl2.Controls.Add(Me.ComBox_Size)
        Me.GroupControl2.Controls.Add(Me.Label5)
        Me.GroupControl2.GroupStyle = DevExpress.Utils.GroupStyle.Light
        Me.GroupControl2.Location = New System.Drawing.Point(8, 112)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(273, 168)
        Me.GroupControl2.TabIndex = 1
        Me.GroupControl2.Text = "参数设置"
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.Radiorz)
        Me.GroupControl1.Controls.Add(Me.Radiocw)
        Me.GroupControl1.Controls.Add(Me.Radiolx)
        Me.GroupControl1.Controls.Add(Me.PictureEdit3)
        Me.GroupControl1.Controls.Add(Me.PictureEdit2)
        Me.GroupControl1.Controls.Add(Me.PictureEdit1)
        Me.GroupControl1.GroupStyle = DevExpress.Utils.GroupStyle.Light
        Me.GroupControl1.Location = New System.Drawing.Point(9, 3)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(273, 103)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "铺排方式"
        '
        'PictureEdit3
        '
        Me.PictureEdit3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureEdit3.EditValue = My.Resources.Resources.人字
        Me.PictureEdit3.Location = New System.Drawing.Point(209, 31)
        Me.PictureEdit3.Name = "PictureEdit3"
        Me.PictureEdit3.Properties.AppearanceFocused.BorderColor = System.Drawing.Color.DeepSkyBlue
        Me.PictureEdit3.Properties.AppearanceFocused.Options.UseBorderColor = True
        Me.PictureEdit3.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit3.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictureEdit3.Size = New System.Drawing.Size(45, 41)
        Me.PictureEdit3.TabIndex = 11
        '
        'PictureEdit2
        '
        Me.PictureEdit2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureEdit2.EditValue = My.Resources.Resources.错位
        Me.PictureEdit2.Location = New System.Drawing.Point(113, 31)
        Me.PictureEdit2.Name = "PictureEdit2"
        Me.PictureEdit2.Properties.AppearanceFocused.BorderColor = System.Drawing.Color.DeepSkyBlue
        Me.PictureEdit2.Properties.AppearanceFocused.Options.UseBorderColor = True
        Me.PictureEdit2.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit2.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictureEdit2.Size = New System.Drawing.Size(45, 41)
        Me.PictureEdit2.TabIndex = 10
        '
        'PictureEdit1
        '
        Me.PictureEdit1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureEdit1.EditValue = My.Resources.Resources.连续
        Me.PictureEdit1.Location = New System.Drawing.Point(21, 31)
        Me.PictureEdit1.Name = "PictureEdit1"
        Me.PictureEdit1.Properties.AppearanceFocused.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.PictureEdit1.Properties.AppearanceFocused.BackColor2 = System.Drawing.Color.DeepSkyBlue
        Me.PictureEdit1.Properties.AppearanceFocused.BorderColor = System.Drawing.Color.DeepSkyBlue
        Me.PictureEdit1.Properties.AppearanceFocused.Options.UseBackColor = True
        Me.PictureEdit1.Properties.AppearanceFocused.Options.UseBorderColor = True
        Me.PictureEdit1.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit1.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictureEdit1.Size = New System.Drawing.Size(45, 41)
        Me.PictureEdit1.TabIndex = 9
        '
        'FloorTile
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(307, 423)
        Me.Controls.Add(Me.SplitContainer5)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FloorTile"
        Me.ShowIcon = False
        Me.Text = "地砖铺排"
        CType(Me.CbEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComBox_Size.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl3.ResumeLayout(False)
        Me.GroupControl3.PerformLayout()
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer5.ResumeLayout(False)
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        Me.GroupControl2.PerformLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.PictureEdit3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SelectFace As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Radiorz As RadioButton
    Friend WithEvents Radiocw As RadioButton
    Friend WithEvents Radiolx As RadioButton
    Friend WithEvents PictureEdit3 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents PictureEdit2 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents SelecetPoint As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Btn_Pp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label12 As Label
    Friend WithEvents TxtBox_Angle As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents MaterialRevit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents CbEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label7 As Label
    Friend WithEvents Btn_Gg As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ComBox_Size As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label5 As Label
    Friend WithEvents BoxRoom As CheckBox
    Friend WithEvents BoxBeam As CheckBox
    Friend WithEvents BoxWall As CheckBox
    Friend WithEvents BoxCol As CheckBox
    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents SplitContainer5 As SplitContainer
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
End Class
