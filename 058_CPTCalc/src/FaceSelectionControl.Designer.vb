<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FaceSelectionControl
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FaceSelectionControl))
        Me.AxEWdraw1 = New AxEWDRAWLib.AxEWdraw()
        CType(Me.AxEWdraw1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AxEWdraw1
        '
        Me.AxEWdraw1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AxEWdraw1.Enabled = True
        Me.AxEWdraw1.Location = New System.Drawing.Point(0, 0)
        Me.AxEWdraw1.Name = "AxEWdraw1"
        Me.AxEWdraw1.OcxState = CType(resources.GetObject("AxEWdraw1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxEWdraw1.Size = New System.Drawing.Size(337, 557)
        Me.AxEWdraw1.TabIndex = 0
        '
        'FaceSelectionControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.AxEWdraw1)
        Me.Name = "FaceSelectionControl"
        Me.Size = New System.Drawing.Size(337, 557)
        CType(Me.AxEWdraw1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AxEWdraw1 As AxEWDRAWLib.AxEWdraw

End Class
