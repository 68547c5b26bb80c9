Namespace NewUserControlProjectGongJinag
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FloorUserControl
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
        Me.TreeListFloor = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        CType(Me.TreeListFloor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TreeListFloor
        '
        Me.TreeListFloor.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.TreeListFloor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeListFloor.HorzScrollVisibility = DevExpress.XtraTreeList.ScrollVisibility.Always
        Me.TreeListFloor.Location = New System.Drawing.Point(0, 0)
        Me.TreeListFloor.Name = "TreeListFloor"
        Me.TreeListFloor.OptionsBehavior.Editable = False
        Me.TreeListFloor.OptionsView.ShowCheckBoxes = True
        Me.TreeListFloor.OptionsView.ShowColumns = False
        Me.TreeListFloor.OptionsView.ShowHorzLines = False
        Me.TreeListFloor.OptionsView.ShowIndicator = False
        Me.TreeListFloor.OptionsView.ShowVertLines = False
        Me.TreeListFloor.Size = New System.Drawing.Size(228, 563)
        Me.TreeListFloor.TabIndex = 2
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.MinWidth = 34
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        Me.TreeListColumn1.Width = 93
        '
        'FloorUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TreeListFloor)
        Me.Name = "FloorUserControl"
        Me.Size = New System.Drawing.Size(228, 563)
        CType(Me.TreeListFloor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents TreeListFloor As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn

End Class
End Namespace
