Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ConduitHangerEditor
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
        Me.tvwSystemList = New RaldaZa.NetExtension.ControlEx.TreeViewEx()
        Me.gcConduitHanger = New DevExpress.XtraGrid.GridControl()
        Me.gvwConduitHanger = New DevExpress.XtraGrid.Views.Grid.GridView()
        CType(Me.splMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splMain.Panel1.SuspendLayout()
        Me.splMain.Panel2.SuspendLayout()
        Me.splMain.SuspendLayout()
        CType(Me.gcConduitHanger, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwConduitHanger, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'splMain
        '
        Me.splMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splMain.Location = New System.Drawing.Point(0, 0)
        Me.splMain.Margin = New System.Windows.Forms.Padding(0)
        Me.splMain.Name = "splMain"
        Me.splMain.Panel1.Controls.Add(Me.tvwSystemList)
        Me.splMain.Panel2.Controls.Add(Me.gcConduitHanger)
        Me.splMain.Size = New System.Drawing.Size(571, 377)
        Me.splMain.SplitterDistance = 140
        Me.splMain.TabIndex = 0
        '
        'tvwSystemList
        '
        Me.tvwSystemList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwSystemList.HideSelection = False
        Me.tvwSystemList.Location = New System.Drawing.Point(0, 0)
        Me.tvwSystemList.Name = "tvwSystemList"
        Me.tvwSystemList.Size = New System.Drawing.Size(140, 377)
        Me.tvwSystemList.TabIndex = 0
        '
        'gcConduitHanger
        '
        Me.gcConduitHanger.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcConduitHanger.Location = New System.Drawing.Point(0, 0)
        Me.gcConduitHanger.MainView = Me.gvwConduitHanger
        Me.gcConduitHanger.Name = "gcConduitHanger"
        Me.gcConduitHanger.Size = New System.Drawing.Size(427, 377)
        Me.gcConduitHanger.TabIndex = 0
        Me.gcConduitHanger.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwConduitHanger})
        '
        'gvwConduitHanger
        '
        Me.gvwConduitHanger.GridControl = Me.gcConduitHanger
        Me.gvwConduitHanger.Name = "gvwConduitHanger"
        Me.gvwConduitHanger.OptionsCustomization.AllowGroup = False
        Me.gvwConduitHanger.OptionsCustomization.AllowSort = False
        Me.gvwConduitHanger.OptionsSelection.MultiSelect = True
        Me.gvwConduitHanger.OptionsView.ShowGroupPanel = False
        '
        'ConduitHangerEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splMain)
        Me.Name = "ConduitHangerEditor"
        Me.Size = New System.Drawing.Size(571, 377)
        Me.splMain.Panel1.ResumeLayout(False)
        Me.splMain.Panel2.ResumeLayout(False)
        CType(Me.splMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splMain.ResumeLayout(False)
        CType(Me.gcConduitHanger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwConduitHanger, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents splMain As SplitContainer
    Friend WithEvents tvwSystemList As RaldaZa.NetExtension.ControlEx.TreeViewEx
    Friend WithEvents gcConduitHanger As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwConduitHanger As DevExpress.XtraGrid.Views.Grid.GridView
End Class
End Namespace
