<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DrawDimensions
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RightCB = New DevExpress.XtraEditors.CheckEdit()
        Me.LeftCB = New DevExpress.XtraEditors.CheckEdit()
        Me.ButtonCB = New DevExpress.XtraEditors.CheckEdit()
        Me.TopCB = New DevExpress.XtraEditors.CheckEdit()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.DimensionCB = New DevExpress.XtraEditors.CheckEdit()
        Me.MaskantCB = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.RightCB.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LeftCB.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonCB.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopCB.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DimensionCB.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaskantCB.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RightCB)
        Me.GroupBox1.Controls.Add(Me.LeftCB)
        Me.GroupBox1.Controls.Add(Me.ButtonCB)
        Me.GroupBox1.Controls.Add(Me.TopCB)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 44)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(183, 71)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "标注方向"
        '
        'RightCB
        '
        Me.RightCB.Location = New System.Drawing.Point(108, 42)
        Me.RightCB.Name = "RightCB"
        Me.RightCB.Properties.Caption = "右侧"
        Me.RightCB.Size = New System.Drawing.Size(75, 19)
        Me.RightCB.TabIndex = 7
        '
        'LeftCB
        '
        Me.LeftCB.Location = New System.Drawing.Point(17, 42)
        Me.LeftCB.Name = "LeftCB"
        Me.LeftCB.Properties.Caption = "左侧"
        Me.LeftCB.Size = New System.Drawing.Size(75, 19)
        Me.LeftCB.TabIndex = 6
        '
        'ButtonCB
        '
        Me.ButtonCB.Location = New System.Drawing.Point(108, 17)
        Me.ButtonCB.Name = "ButtonCB"
        Me.ButtonCB.Properties.Caption = "下侧"
        Me.ButtonCB.Size = New System.Drawing.Size(75, 19)
        Me.ButtonCB.TabIndex = 5
        '
        'TopCB
        '
        Me.TopCB.Location = New System.Drawing.Point(17, 17)
        Me.TopCB.Name = "TopCB"
        Me.TopCB.Properties.Caption = "上侧"
        Me.TopCB.Size = New System.Drawing.Size(75, 19)
        Me.TopCB.TabIndex = 4
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Location = New System.Drawing.Point(133, 121)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButton1.TabIndex = 1
        Me.SimpleButton1.Text = "选择构件"
        '
        'DimensionCB
        '
        Me.DimensionCB.Location = New System.Drawing.Point(13, 13)
        Me.DimensionCB.Name = "DimensionCB"
        Me.DimensionCB.Properties.Caption = "尺寸标注"
        Me.DimensionCB.Size = New System.Drawing.Size(75, 19)
        Me.DimensionCB.TabIndex = 3
        '
        'MaskantCB
        '
        Me.MaskantCB.Location = New System.Drawing.Point(121, 13)
        Me.MaskantCB.Name = "MaskantCB"
        Me.MaskantCB.Properties.Caption = "保护层标注"
        Me.MaskantCB.Size = New System.Drawing.Size(87, 19)
        Me.MaskantCB.TabIndex = 4
        '
        'DrawDimensions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(220, 155)
        Me.Controls.Add(Me.MaskantCB)
        Me.Controls.Add(Me.DimensionCB)
        Me.Controls.Add(Me.SimpleButton1)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(280, 190)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DrawDimensions"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "构件尺寸标注"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.RightCB.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LeftCB.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonCB.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopCB.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DimensionCB.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaskantCB.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents RightCB As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LeftCB As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ButtonCB As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents TopCB As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents DimensionCB As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents MaskantCB As DevExpress.XtraEditors.CheckEdit
End Class
