<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StageFilterFrm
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
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnNotAll = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.tvStage = New System.Windows.Forms.TreeView()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tvFloor = New System.Windows.Forms.TreeView()
        Me.SplitContainer_Stage = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer_Floor = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer_ElemName = New System.Windows.Forms.SplitContainer()
        Me.tvElemName = New System.Windows.Forms.TreeView()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer_Stage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer_Stage.Panel1.SuspendLayout()
        Me.SplitContainer_Stage.Panel2.SuspendLayout()
        Me.SplitContainer_Stage.SuspendLayout()
        CType(Me.SplitContainer_Floor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer_Floor.Panel1.SuspendLayout()
        Me.SplitContainer_Floor.Panel2.SuspendLayout()
        Me.SplitContainer_Floor.SuspendLayout()
        CType(Me.SplitContainer_ElemName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer_ElemName.Panel1.SuspendLayout()
        Me.SplitContainer_ElemName.Panel2.SuspendLayout()
        Me.SplitContainer_ElemName.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Panel2.Controls.Add(Me.btnNotAll)
        Me.Panel2.Controls.Add(Me.btnSelectAll)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(167, 39)
        Me.Panel2.TabIndex = 6
        '
        'btnNotAll
        '
        Me.btnNotAll.Location = New System.Drawing.Point(86, 8)
        Me.btnNotAll.Name = "btnNotAll"
        Me.btnNotAll.Size = New System.Drawing.Size(75, 23)
        Me.btnNotAll.TabIndex = 1
        Me.btnNotAll.Text = "全不选"
        Me.btnNotAll.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Location = New System.Drawing.Point(6, 8)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectAll.TabIndex = 0
        Me.btnSelectAll.Text = "全选"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(197, 7)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(291, 7)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'tvStage
        '
        Me.tvStage.CheckBoxes = True
        Me.tvStage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvStage.Location = New System.Drawing.Point(0, 0)
        Me.tvStage.Name = "tvStage"
        Me.tvStage.Size = New System.Drawing.Size(167, 285)
        Me.tvStage.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SplitContainer1)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 21)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(173, 345)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "楼层筛选"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 17)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvStage)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Size = New System.Drawing.Size(167, 325)
        Me.SplitContainer1.SplitterDistance = 285
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 0
        '
        'tvFloor
        '
        Me.tvFloor.CheckBoxes = True
        Me.tvFloor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvFloor.Location = New System.Drawing.Point(0, 0)
        Me.tvFloor.Name = "tvFloor"
        Me.tvFloor.Size = New System.Drawing.Size(165, 349)
        Me.tvFloor.TabIndex = 1
        '
        'SplitContainer_Stage
        '
        Me.SplitContainer_Stage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer_Stage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer_Stage.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer_Stage.Name = "SplitContainer_Stage"
        '
        'SplitContainer_Stage.Panel1
        '
        Me.SplitContainer_Stage.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer_Stage.Panel1Collapsed = True
        '
        'SplitContainer_Stage.Panel2
        '
        Me.SplitContainer_Stage.Panel2.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.SplitContainer_Stage.Panel2.Controls.Add(Me.SplitContainer_Floor)
        Me.SplitContainer_Stage.Size = New System.Drawing.Size(371, 393)
        Me.SplitContainer_Stage.SplitterDistance = 181
        Me.SplitContainer_Stage.TabIndex = 9
        '
        'SplitContainer_Floor
        '
        Me.SplitContainer_Floor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer_Floor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer_Floor.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer_Floor.Name = "SplitContainer_Floor"
        Me.SplitContainer_Floor.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer_Floor.Panel1
        '
        Me.SplitContainer_Floor.Panel1.Controls.Add(Me.SplitContainer_ElemName)
        '
        'SplitContainer_Floor.Panel2
        '
        Me.SplitContainer_Floor.Panel2.Controls.Add(Me.btnCancel)
        Me.SplitContainer_Floor.Panel2.Controls.Add(Me.btnOK)
        Me.SplitContainer_Floor.Size = New System.Drawing.Size(371, 393)
        Me.SplitContainer_Floor.SplitterDistance = 351
        Me.SplitContainer_Floor.SplitterWidth = 1
        Me.SplitContainer_Floor.TabIndex = 0
        '
        'SplitContainer_ElemName
        '
        Me.SplitContainer_ElemName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer_ElemName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer_ElemName.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer_ElemName.Name = "SplitContainer_ElemName"
        '
        'SplitContainer_ElemName.Panel1
        '
        Me.SplitContainer_ElemName.Panel1.Controls.Add(Me.tvFloor)
        '
        'SplitContainer_ElemName.Panel2
        '
        Me.SplitContainer_ElemName.Panel2.Controls.Add(Me.tvElemName)
        Me.SplitContainer_ElemName.Size = New System.Drawing.Size(371, 351)
        Me.SplitContainer_ElemName.SplitterDistance = 167
        Me.SplitContainer_ElemName.SplitterWidth = 1
        Me.SplitContainer_ElemName.TabIndex = 0
        '
        'tvElemName
        '
        Me.tvElemName.CheckBoxes = True
        Me.tvElemName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvElemName.Location = New System.Drawing.Point(0, 0)
        Me.tvElemName.Name = "tvElemName"
        Me.tvElemName.Size = New System.Drawing.Size(201, 349)
        Me.tvElemName.TabIndex = 0
        '
        'StageFilterFrm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(371, 393)
        Me.Controls.Add(Me.SplitContainer_Stage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StageFilterFrm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CPT净距分析计算(V2.0.0)---示例作者@2014-06-05"
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer_Stage.Panel1.ResumeLayout(False)
        Me.SplitContainer_Stage.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer_Stage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer_Stage.ResumeLayout(False)
        Me.SplitContainer_Floor.Panel1.ResumeLayout(False)
        Me.SplitContainer_Floor.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer_Floor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer_Floor.ResumeLayout(False)
        Me.SplitContainer_ElemName.Panel1.ResumeLayout(False)
        Me.SplitContainer_ElemName.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer_ElemName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer_ElemName.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnNotAll As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents tvStage As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvFloor As System.Windows.Forms.TreeView
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer_Stage As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer_Floor As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer_ElemName As System.Windows.Forms.SplitContainer
    Friend WithEvents tvElemName As System.Windows.Forms.TreeView

End Class
