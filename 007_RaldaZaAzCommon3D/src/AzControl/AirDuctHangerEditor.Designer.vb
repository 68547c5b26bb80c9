Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AirDuctHangerEditor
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
        Me.tvwMaterialList = New RaldaZa.NetExtension.ControlEx.TreeViewEx()
        Me.gcAirDuctHanger = New DevExpress.XtraGrid.GridControl()
        Me.gvwAirDuctHanger = New DevExpress.XtraGrid.Views.Grid.GridView()
        CType(Me.splMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splMain.Panel1.SuspendLayout()
        Me.splMain.Panel2.SuspendLayout()
        Me.splMain.SuspendLayout()
        CType(Me.gcAirDuctHanger, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwAirDuctHanger, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'splMain
        '
        Me.splMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splMain.Location = New System.Drawing.Point(0, 0)
        Me.splMain.Margin = New System.Windows.Forms.Padding(0)
        Me.splMain.Name = "splMain"
        Me.splMain.Panel1.Controls.Add(Me.tvwMaterialList)
        Me.splMain.Panel2.Controls.Add(Me.gcAirDuctHanger)
        Me.splMain.Size = New System.Drawing.Size(571, 377)
        Me.splMain.SplitterDistance = 140
        Me.splMain.TabIndex = 0
        '
        'tvwMaterialList
        '
        Me.tvwMaterialList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwMaterialList.HideSelection = False
        Me.tvwMaterialList.Location = New System.Drawing.Point(0, 0)
        Me.tvwMaterialList.Name = "tvwMaterialList"
        Me.tvwMaterialList.Size = New System.Drawing.Size(140, 377)
        Me.tvwMaterialList.TabIndex = 0
        '
        'gcAirDuctHanger
        '
        Me.gcAirDuctHanger.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcAirDuctHanger.Location = New System.Drawing.Point(0, 0)
        Me.gcAirDuctHanger.MainView = Me.gvwAirDuctHanger
        Me.gcAirDuctHanger.Name = "gcAirDuctHanger"
        Me.gcAirDuctHanger.Size = New System.Drawing.Size(427, 377)
        Me.gcAirDuctHanger.TabIndex = 0
        Me.gcAirDuctHanger.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwAirDuctHanger})
        '
        'gvwAirDuctHanger
        '
        Me.gvwAirDuctHanger.GridControl = Me.gcAirDuctHanger
        Me.gvwAirDuctHanger.Name = "gvwAirDuctHanger"
        Me.gvwAirDuctHanger.OptionsCustomization.AllowGroup = False
        Me.gvwAirDuctHanger.OptionsCustomization.AllowSort = False
        Me.gvwAirDuctHanger.OptionsSelection.MultiSelect = True
        Me.gvwAirDuctHanger.OptionsView.ShowGroupPanel = False
        '
        'AirDuctHangerEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splMain)
        Me.Name = "AirDuctHangerEditor"
        Me.Size = New System.Drawing.Size(571, 377)
        Me.splMain.Panel1.ResumeLayout(False)
        Me.splMain.Panel2.ResumeLayout(False)
        CType(Me.splMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splMain.ResumeLayout(False)
        CType(Me.gcAirDuctHanger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwAirDuctHanger, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents splMain As SplitContainer
    Friend WithEvents tvwMaterialList As RaldaZa.NetExtension.ControlEx.TreeViewEx
    Friend WithEvents gcAirDuctHanger As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwAirDuctHanger As DevExpress.XtraGrid.Views.Grid.GridView
End Class
End Namespace
