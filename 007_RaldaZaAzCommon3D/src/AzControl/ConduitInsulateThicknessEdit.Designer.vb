Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ConduitInsulateThicknessEdit
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.splMain = New System.Windows.Forms.SplitContainer()
        Me.tvwConduitInsulateThickness = New RaldaZa.NetExtension.ControlEx.TreeViewEx()
        Me.gcConduitInsulateThickness = New DevExpress.XtraGrid.GridControl()
        Me.gvwConduitInsulateThickness = New DevExpress.XtraGrid.Views.Grid.GridView()
        CType(Me.splMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splMain.Panel1.SuspendLayout()
        Me.splMain.Panel2.SuspendLayout()
        Me.splMain.SuspendLayout()
        CType(Me.gcConduitInsulateThickness, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwConduitInsulateThickness, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'splMain
        '
        Me.splMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splMain.Location = New System.Drawing.Point(0, 0)
        Me.splMain.Margin = New System.Windows.Forms.Padding(0)
        Me.splMain.Name = "splMain"
        Me.splMain.Panel1.Controls.Add(Me.tvwConduitInsulateThickness)
        Me.splMain.Panel2.Controls.Add(Me.gcConduitInsulateThickness)
        Me.splMain.Size = New System.Drawing.Size(571, 377)
        Me.splMain.SplitterDistance = 140
        Me.splMain.TabIndex = 0
        '
        'tvwConduitInsulateThickness
        '
        Me.tvwConduitInsulateThickness.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwConduitInsulateThickness.HideSelection = False
        Me.tvwConduitInsulateThickness.Location = New System.Drawing.Point(0, 0)
        Me.tvwConduitInsulateThickness.Name = "tvwConduitInsulateThickness"
        Me.tvwConduitInsulateThickness.Size = New System.Drawing.Size(140, 377)
        Me.tvwConduitInsulateThickness.TabIndex = 0
        '
        'gcConduitInsulateThickness
        '
        Me.gcConduitInsulateThickness.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcConduitInsulateThickness.Location = New System.Drawing.Point(0, 0)
        Me.gcConduitInsulateThickness.MainView = Me.gvwConduitInsulateThickness
        Me.gcConduitInsulateThickness.Name = "gcConduitInsulateThickness"
        Me.gcConduitInsulateThickness.Size = New System.Drawing.Size(427, 377)
        Me.gcConduitInsulateThickness.TabIndex = 0
        Me.gcConduitInsulateThickness.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwConduitInsulateThickness})
        '
        'gvwConduitInsulateThickness
        '
        Me.gvwConduitInsulateThickness.GridControl = Me.gcConduitInsulateThickness
        Me.gvwConduitInsulateThickness.Name = "gvwConduitInsulateThickness"
        Me.gvwConduitInsulateThickness.OptionsCustomization.AllowGroup = False
        Me.gvwConduitInsulateThickness.OptionsCustomization.AllowSort = False
        Me.gvwConduitInsulateThickness.OptionsSelection.MultiSelect = True
        Me.gvwConduitInsulateThickness.OptionsView.ShowGroupPanel = False
        '
        'ConduitInsulateThicknessEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splMain)
        Me.Name = "ConduitInsulateThicknessEdit"
        Me.Size = New System.Drawing.Size(571, 377)
        Me.splMain.Panel1.ResumeLayout(False)
        Me.splMain.Panel2.ResumeLayout(False)
        CType(Me.splMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splMain.ResumeLayout(False)
        CType(Me.gcConduitInsulateThickness, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwConduitInsulateThickness, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents splMain As SplitContainer
    Friend WithEvents tvwConduitInsulateThickness As RaldaZa.NetExtension.ControlEx.TreeViewEx
    Friend WithEvents gcConduitInsulateThickness As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwConduitInsulateThickness As DevExpress.XtraGrid.Views.Grid.GridView
End Class
End Namespace
