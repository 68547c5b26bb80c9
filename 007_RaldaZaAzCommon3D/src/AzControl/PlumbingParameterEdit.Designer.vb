Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlumbingParameterEdit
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
        Me.tacPlumbingParam = New System.Windows.Forms.TabControl()
        Me.tapConduitDiameter = New System.Windows.Forms.TabPage()
        Me.DiameterCondition = New RaldaZa.AzCommon3D.DiameterCondition()
        Me.tapConduitConnectType = New System.Windows.Forms.TabPage()
        Me.plumConduitConnect = New RaldaZa.AzCommon3D.ConduitConnectTypeEdit()
        Me.tapConduitInsulation = New System.Windows.Forms.TabPage()
        Me.PipeConduitInsulateThickness = New RaldaZa.AzCommon3D.AzControl.ConduitInsulateThicknessEdit()
        Me.pnlPlumbing = New DevExpress.XtraEditors.PanelControl()
        Me.btnAddParam = New DevExpress.XtraEditors.SimpleButton()
        Me.btnDeleteParam = New DevExpress.XtraEditors.SimpleButton()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.tacPlumbingParam.SuspendLayout()
        Me.tapConduitDiameter.SuspendLayout()
        Me.tapConduitConnectType.SuspendLayout()
        Me.tapConduitInsulation.SuspendLayout()
        CType(Me.pnlPlumbing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPlumbing.SuspendLayout()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tacPlumbingParam
        '
        Me.tacPlumbingParam.Controls.Add(Me.tapConduitDiameter)
        Me.tacPlumbingParam.Controls.Add(Me.tapConduitConnectType)
        Me.tacPlumbingParam.Controls.Add(Me.tapConduitInsulation)
        Me.tacPlumbingParam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tacPlumbingParam.Location = New System.Drawing.Point(0, 0)
        Me.tacPlumbingParam.Name = "tacPlumbingParam"
        Me.tacPlumbingParam.SelectedIndex = 0
        Me.tacPlumbingParam.Size = New System.Drawing.Size(622, 378)
        Me.tacPlumbingParam.TabIndex = 5
        '
        'tapConduitDiameter
        '
        Me.tapConduitDiameter.Controls.Add(Me.DiameterCondition)
        Me.tapConduitDiameter.Location = New System.Drawing.Point(4, 22)
        Me.tapConduitDiameter.Name = "tapConduitDiameter"
        Me.tapConduitDiameter.Size = New System.Drawing.Size(614, 352)
        Me.tapConduitDiameter.TabIndex = 0
        Me.tapConduitDiameter.Text = "管道管径"
        Me.tapConduitDiameter.UseVisualStyleBackColor = True
        '
        'DiameterCondition
        '
        Me.DiameterCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiameterCondition.Location = New System.Drawing.Point(0, 0)
        Me.DiameterCondition.Name = "DiameterCondition"
        Me.DiameterCondition.PipeCaliber = Nothing
        Me.DiameterCondition.Size = New System.Drawing.Size(614, 352)
        Me.DiameterCondition.TabIndex = 1
        '
        'tapConduitConnectType
        '
        Me.tapConduitConnectType.Controls.Add(Me.plumConduitConnect)
        Me.tapConduitConnectType.Location = New System.Drawing.Point(4, 22)
        Me.tapConduitConnectType.Name = "tapConduitConnectType"
        Me.tapConduitConnectType.Padding = New System.Windows.Forms.Padding(3)
        Me.tapConduitConnectType.Size = New System.Drawing.Size(614, 352)
        Me.tapConduitConnectType.TabIndex = 3
        Me.tapConduitConnectType.Text = "管道连接"
        Me.tapConduitConnectType.UseVisualStyleBackColor = True
        '
        'plumConduitConnect
        '
        Me.plumConduitConnect.ConduitConnect = Nothing
        Me.plumConduitConnect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.plumConduitConnect.Location = New System.Drawing.Point(3, 3)
        Me.plumConduitConnect.Name = "plumConduitConnect"
        Me.plumConduitConnect.Size = New System.Drawing.Size(608, 346)
        Me.plumConduitConnect.SpecialType = Nothing
        Me.plumConduitConnect.TabIndex = 0
        '
        'tapConduitInsulation
        '
        Me.tapConduitInsulation.Controls.Add(Me.PipeConduitInsulateThickness)
        Me.tapConduitInsulation.Location = New System.Drawing.Point(4, 22)
        Me.tapConduitInsulation.Name = "tapConduitInsulation"
        Me.tapConduitInsulation.Size = New System.Drawing.Size(614, 352)
        Me.tapConduitInsulation.TabIndex = 2
        Me.tapConduitInsulation.Text = "管道保温厚度"
        Me.tapConduitInsulation.UseVisualStyleBackColor = True
        '
        'PipeConduitInsulateThickness
        '
        Me.PipeConduitInsulateThickness.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PipeConduitInsulateThickness.Location = New System.Drawing.Point(0, 0)
        Me.PipeConduitInsulateThickness.Name = "PipeConduitInsulateThickness"
        Me.PipeConduitInsulateThickness.PipeInsulateThickness = Nothing
        Me.PipeConduitInsulateThickness.Size = New System.Drawing.Size(614, 352)
        Me.PipeConduitInsulateThickness.SpecialType = Nothing
        Me.PipeConduitInsulateThickness.TabIndex = 0
        '
        'pnlPlumbing
        '
        Me.pnlPlumbing.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.pnlPlumbing.Controls.Add(Me.btnAddParam)
        Me.pnlPlumbing.Controls.Add(Me.btnDeleteParam)
        Me.pnlPlumbing.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlPlumbing.Location = New System.Drawing.Point(0, 378)
        Me.pnlPlumbing.Name = "pnlPlumbing"
        Me.pnlPlumbing.Size = New System.Drawing.Size(622, 30)
        Me.pnlPlumbing.TabIndex = 4
        '
        'btnAddParam
        '
        Me.btnAddParam.Location = New System.Drawing.Point(3, 3)
        Me.btnAddParam.Name = "btnAddParam"
        Me.btnAddParam.Size = New System.Drawing.Size(70, 23)
        Me.btnAddParam.TabIndex = 1
        Me.btnAddParam.Text = "增加"
        '
        'btnDeleteParam
        '
        Me.btnDeleteParam.Location = New System.Drawing.Point(78, 3)
        Me.btnDeleteParam.Name = "btnDeleteParam"
        Me.btnDeleteParam.Size = New System.Drawing.Size(70, 23)
        Me.btnDeleteParam.TabIndex = 2
        Me.btnDeleteParam.Text = "删除"
        '
        'GridView1
        '
        Me.GridView1.Name = "GridView1"
        '
        'PlumbingParameterEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tacPlumbingParam)
        Me.Controls.Add(Me.pnlPlumbing)
        Me.Name = "PlumbingParameterEdit"
        Me.Size = New System.Drawing.Size(622, 408)
        Me.tacPlumbingParam.ResumeLayout(False)
        Me.tapConduitDiameter.ResumeLayout(False)
        Me.tapConduitConnectType.ResumeLayout(False)
        Me.tapConduitInsulation.ResumeLayout(False)
        CType(Me.pnlPlumbing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPlumbing.ResumeLayout(False)
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tapConduitDiameter As TabPage
    Friend WithEvents tapConduitInsulation As TabPage
    Friend WithEvents pnlPlumbing As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnAddParam As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnDeleteParam As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tapConduitConnectType As TabPage
    Friend WithEvents tacPlumbingParam As TabControl
    Friend WithEvents DiameterCondition As DiameterCondition
    Friend WithEvents PipeConduitInsulateThickness As ConduitInsulateThicknessEdit
    Friend WithEvents plumConduitConnect As ConduitConnectTypeEdit
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
End Class
End Namespace
