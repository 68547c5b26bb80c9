<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AxisDimen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AxisDimen))
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.thirdTag = New DevExpress.XtraEditors.CheckEdit()
        Me.secondTag = New DevExpress.XtraEditors.CheckEdit()
        Me.firstTag = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.left_direc = New DevExpress.XtraEditors.CheckEdit()
        Me.right_direc = New DevExpress.XtraEditors.CheckEdit()
        Me.down_direc = New DevExpress.XtraEditors.CheckEdit()
        Me.up_direc = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupControl3 = New DevExpress.XtraEditors.GroupControl()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ArciDis = New DevExpress.XtraEditors.TextEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NearTag = New DevExpress.XtraEditors.TextEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupControl4 = New DevExpress.XtraEditors.GroupControl()
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CurrentView = New DevExpress.XtraEditors.SimpleButton()
        Me.SelectView = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.thirdTag.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.secondTag.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.firstTag.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.left_direc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.right_direc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.down_direc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.up_direc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.ArciDis.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NearTag.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl4.SuspendLayout()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupControl1
        '
        Me.GroupControl1.Appearance.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupControl1.Appearance.Options.UseFont = True
        Me.GroupControl1.Controls.Add(Me.thirdTag)
        Me.GroupControl1.Controls.Add(Me.secondTag)
        Me.GroupControl1.Controls.Add(Me.firstTag)
        Me.GroupControl1.GroupStyle = DevExpress.Utils.GroupStyle.Card
        Me.GroupControl1.Location = New System.Drawing.Point(10, 10)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Padding = New System.Windows.Forms.Padding(3)
        Me.GroupControl1.Size = New System.Drawing.Size(127, 89)
        Me.GroupControl1.TabIndex = 1
        Me.GroupControl1.Text = "标注选择"
        '
        'thirdTag
        '
        Me.thirdTag.EditValue = True
        Me.thirdTag.Location = New System.Drawing.Point(9, 61)
        Me.thirdTag.Name = "thirdTag"
        Me.thirdTag.Properties.Appearance.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.thirdTag.Properties.Appearance.Options.UseFont = True
        Me.thirdTag.Properties.Caption = "第三道标注"
        Me.thirdTag.Size = New System.Drawing.Size(84, 19)
        Me.thirdTag.TabIndex = 2
        '
        'secondTag
        '
        Me.secondTag.EditValue = True
        Me.secondTag.Location = New System.Drawing.Point(9, 40)
        Me.secondTag.Name = "secondTag"
        Me.secondTag.Properties.Appearance.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.secondTag.Properties.Appearance.Options.UseFont = True
        Me.secondTag.Properties.Caption = "第二道标注"
        Me.secondTag.Size = New System.Drawing.Size(84, 19)
        Me.secondTag.TabIndex = 1
        '
        'firstTag
        '
        Me.firstTag.EditValue = True
        Me.firstTag.Location = New System.Drawing.Point(9, 19)
        Me.firstTag.Name = "firstTag"
        Me.firstTag.Properties.Appearance.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.firstTag.Properties.Appearance.Options.UseFont = True
        Me.firstTag.Properties.Caption = "第一道标注"
        Me.firstTag.Size = New System.Drawing.Size(84, 19)
        Me.firstTag.TabIndex = 0
        '
        'GroupControl2
        '
        Me.GroupControl2.Appearance.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupControl2.Appearance.Options.UseFont = True
        Me.GroupControl2.Controls.Add(Me.left_direc)
        Me.GroupControl2.Controls.Add(Me.right_direc)
        Me.GroupControl2.Controls.Add(Me.down_direc)
        Me.GroupControl2.Controls.Add(Me.up_direc)
        Me.GroupControl2.GroupStyle = DevExpress.Utils.GroupStyle.Card
        Me.GroupControl2.Location = New System.Drawing.Point(11, 111)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Padding = New System.Windows.Forms.Padding(3)
        Me.GroupControl2.Size = New System.Drawing.Size(127, 66)
        Me.GroupControl2.TabIndex = 2
        Me.GroupControl2.Text = "标注方向"
        '
        'left_direc
        '
        Me.left_direc.EditValue = True
        Me.left_direc.Location = New System.Drawing.Point(8, 42)
        Me.left_direc.Name = "left_direc"
        Me.left_direc.Properties.Appearance.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.left_direc.Properties.Appearance.Options.UseFont = True
        Me.left_direc.Properties.Caption = "左侧"
        Me.left_direc.Size = New System.Drawing.Size(48, 19)
        Me.left_direc.TabIndex = 3
        '
        'right_direc
        '
        Me.right_direc.EditValue = True
        Me.right_direc.Location = New System.Drawing.Point(74, 42)
        Me.right_direc.Name = "right_direc"
        Me.right_direc.Properties.Appearance.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.right_direc.Properties.Appearance.Options.UseFont = True
        Me.right_direc.Properties.Caption = "右侧"
        Me.right_direc.Size = New System.Drawing.Size(48, 19)
        Me.right_direc.TabIndex = 2
        '
        'down_direc
        '
        Me.down_direc.EditValue = True
        Me.down_direc.Location = New System.Drawing.Point(74, 20)
        Me.down_direc.Name = "down_direc"
        Me.down_direc.Properties.Appearance.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.down_direc.Properties.Appearance.Options.UseFont = True
        Me.down_direc.Properties.Caption = "下侧"
        Me.down_direc.Size = New System.Drawing.Size(48, 19)
        Me.down_direc.TabIndex = 1
        '
        'up_direc
        '
        Me.up_direc.EditValue = True
        Me.up_direc.Location = New System.Drawing.Point(8, 20)
        Me.up_direc.Name = "up_direc"
        Me.up_direc.Properties.Appearance.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.up_direc.Properties.Appearance.Options.UseFont = True
        Me.up_direc.Properties.Caption = "上侧"
        Me.up_direc.Size = New System.Drawing.Size(48, 19)
        Me.up_direc.TabIndex = 0
        '
        'GroupControl3
        '
        Me.GroupControl3.Appearance.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.GroupControl3.Appearance.Options.UseFont = True
        Me.GroupControl3.Controls.Add(Me.Label4)
        Me.GroupControl3.Controls.Add(Me.Label3)
        Me.GroupControl3.Controls.Add(Me.ArciDis)
        Me.GroupControl3.Controls.Add(Me.Label2)
        Me.GroupControl3.Controls.Add(Me.NearTag)
        Me.GroupControl3.Controls.Add(Me.Label1)
        Me.GroupControl3.GroupStyle = DevExpress.Utils.GroupStyle.Card
        Me.GroupControl3.Location = New System.Drawing.Point(11, 187)
        Me.GroupControl3.Name = "GroupControl3"
        Me.GroupControl3.Size = New System.Drawing.Size(127, 117)
        Me.GroupControl3.TabIndex = 3
        Me.GroupControl3.Text = "距离设置"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.Label4.Location = New System.Drawing.Point(105, 89)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(17, 12)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "mm"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.Label3.Location = New System.Drawing.Point(104, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "mm"
        '
        'ArciDis
        '
        Me.ArciDis.EditValue = "1000"
        Me.ArciDis.Location = New System.Drawing.Point(9, 86)
        Me.ArciDis.Name = "ArciDis"
        Me.ArciDis.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[False]
        Me.ArciDis.Properties.Appearance.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ArciDis.Properties.Appearance.Options.UseFont = True
        Me.ArciDis.Size = New System.Drawing.Size(90, 18)
        Me.ArciDis.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "距轴网末端间距："
        '
        'NearTag
        '
        Me.NearTag.EditValue = "1000"
        Me.NearTag.Location = New System.Drawing.Point(8, 38)
        Me.NearTag.Name = "NearTag"
        Me.NearTag.Properties.Appearance.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.NearTag.Properties.Appearance.Options.UseFont = True
        Me.NearTag.Size = New System.Drawing.Size(91, 18)
        Me.NearTag.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "相邻尺寸线间距："
        '
        'GroupControl4
        '
        Me.GroupControl4.AutoSize = True
        Me.GroupControl4.Controls.Add(Me.PictureEdit1)
        Me.GroupControl4.GroupStyle = DevExpress.Utils.GroupStyle.Card
        Me.GroupControl4.Location = New System.Drawing.Point(150, 11)
        Me.GroupControl4.Name = "GroupControl4"
        Me.GroupControl4.Padding = New System.Windows.Forms.Padding(3)
        Me.GroupControl4.Size = New System.Drawing.Size(379, 292)
        Me.GroupControl4.TabIndex = 4
        Me.GroupControl4.Text = "示意图"
        '
        'PictureEdit1
        '
        Me.PictureEdit1.EditValue = resources.GetObject("PictureEdit1.EditValue")
        Me.PictureEdit1.Location = New System.Drawing.Point(10, 19)
        Me.PictureEdit1.Name = "PictureEdit1"
        Me.PictureEdit1.Properties.InitialImageOptions.Image = CType(resources.GetObject("PictureEdit1.Properties.InitialImageOptions.Image"), System.Drawing.Image)
        Me.PictureEdit1.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit1.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictureEdit1.Size = New System.Drawing.Size(359, 264)
        Me.PictureEdit1.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.Label5.Location = New System.Drawing.Point(11, 317)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(281, 12)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "说明：立面/剖面不标注第三道标注,且只标注下侧。"
        '
        'CurrentView
        '
        Me.CurrentView.Appearance.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CurrentView.Appearance.Options.UseFont = True
        Me.CurrentView.Location = New System.Drawing.Point(454, 312)
        Me.CurrentView.Name = "CurrentView"
        Me.CurrentView.Size = New System.Drawing.Size(75, 23)
        Me.CurrentView.TabIndex = 7
        Me.CurrentView.Text = "标注"
        '
        'SelectView
        '
        Me.SelectView.Appearance.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.SelectView.Appearance.Options.UseFont = True
        Me.SelectView.Location = New System.Drawing.Point(374, 312)
        Me.SelectView.Name = "SelectView"
        Me.SelectView.Size = New System.Drawing.Size(75, 23)
        Me.SelectView.TabIndex = 6
        Me.SelectView.Text = "批量标注"
        '
        'AxisDimen
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(540, 344)
        Me.Controls.Add(Me.CurrentView)
        Me.Controls.Add(Me.SelectView)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.GroupControl4)
        Me.Controls.Add(Me.GroupControl3)
        Me.Controls.Add(Me.GroupControl2)
        Me.Controls.Add(Me.GroupControl1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AxisDimen"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "轴网标注"
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.thirdTag.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.secondTag.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.firstTag.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        CType(Me.left_direc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.right_direc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.down_direc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.up_direc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl3.ResumeLayout(False)
        Me.GroupControl3.PerformLayout()
        CType(Me.ArciDis.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NearTag.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl4.ResumeLayout(False)
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents thirdTag As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents secondTag As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents firstTag As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents left_direc As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents right_direc As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents down_direc As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents up_direc As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ArciDis As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NearTag As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupControl4 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CurrentView As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SelectView As DevExpress.XtraEditors.SimpleButton
End Class
