<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCalc
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCalc))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboFloor = New System.Windows.Forms.ComboBox()
        Me.GridResult = New System.Windows.Forms.DataGridView()
        Me.clnPaper = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnPos = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnItemProper = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnQdNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnQdName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnExpression = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnResult = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnUnit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnRoom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.GridResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "楼层"
        '
        'ComboFloor
        '
        Me.ComboFloor.FormattingEnabled = True
        Me.ComboFloor.Location = New System.Drawing.Point(47, 6)
        Me.ComboFloor.Name = "ComboFloor"
        Me.ComboFloor.Size = New System.Drawing.Size(147, 20)
        Me.ComboFloor.TabIndex = 1
        '
        'GridResult
        '
        Me.GridResult.AllowUserToAddRows = False
        Me.GridResult.AllowUserToDeleteRows = False
        Me.GridResult.AllowUserToResizeRows = False
        Me.GridResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridResult.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.GridResult.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.GridResult.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridResult.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clnPaper, Me.clnType, Me.clnName, Me.clnPos, Me.clnCode, Me.clnItemProper, Me.clnQdNo, Me.clnQdName, Me.clnExpression, Me.clnResult, Me.clnUnit, Me.clnRoom})
        Me.GridResult.Location = New System.Drawing.Point(1, 32)
        Me.GridResult.Name = "GridResult"
        Me.GridResult.ReadOnly = True
        Me.GridResult.RowHeadersVisible = False
        Me.GridResult.RowTemplate.Height = 23
        Me.GridResult.Size = New System.Drawing.Size(1123, 522)
        Me.GridResult.TabIndex = 3
        '
        'clnPaper
        '
        Me.clnPaper.HeaderText = "图纸类型"
        Me.clnPaper.Name = "clnPaper"
        Me.clnPaper.ReadOnly = True
        Me.clnPaper.Width = 78
        '
        'clnType
        '
        Me.clnType.HeaderText = "类型"
        Me.clnType.Name = "clnType"
        Me.clnType.ReadOnly = True
        Me.clnType.Width = 54
        '
        'clnName
        '
        Me.clnName.HeaderText = "名称"
        Me.clnName.Name = "clnName"
        Me.clnName.ReadOnly = True
        Me.clnName.Width = 54
        '
        'clnPos
        '
        Me.clnPos.HeaderText = "位置"
        Me.clnPos.Name = "clnPos"
        Me.clnPos.ReadOnly = True
        Me.clnPos.Width = 54
        '
        'clnCode
        '
        Me.clnCode.HeaderText = "计算项目"
        Me.clnCode.Name = "clnCode"
        Me.clnCode.ReadOnly = True
        Me.clnCode.Width = 78
        '
        'clnItemProper
        '
        Me.clnItemProper.HeaderText = "项目属性"
        Me.clnItemProper.Name = "clnItemProper"
        Me.clnItemProper.ReadOnly = True
        Me.clnItemProper.Width = 78
        '
        'clnQdNo
        '
        Me.clnQdNo.HeaderText = "清单/定额编码"
        Me.clnQdNo.Name = "clnQdNo"
        Me.clnQdNo.ReadOnly = True
        Me.clnQdNo.Width = 110
        '
        'clnQdName
        '
        Me.clnQdName.HeaderText = "清单/定额名称"
        Me.clnQdName.Name = "clnQdName"
        Me.clnQdName.ReadOnly = True
        Me.clnQdName.Width = 110
        '
        'clnExpression
        '
        Me.clnExpression.HeaderText = "计算式"
        Me.clnExpression.Name = "clnExpression"
        Me.clnExpression.ReadOnly = True
        Me.clnExpression.Width = 300
        '
        'clnResult
        '
        Me.clnResult.HeaderText = "工程量"
        Me.clnResult.Name = "clnResult"
        Me.clnResult.ReadOnly = True
        Me.clnResult.Width = 70
        '
        'clnUnit
        '
        Me.clnUnit.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.clnUnit.HeaderText = "单位"
        Me.clnUnit.Name = "clnUnit"
        Me.clnUnit.ReadOnly = True
        Me.clnUnit.Width = 54
        '
        'clnRoom
        '
        Me.clnRoom.HeaderText = "所属房间"
        Me.clnRoom.Name = "clnRoom"
        Me.clnRoom.ReadOnly = True
        Me.clnRoom.Width = 78
        '
        'FormCalc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1127, 557)
        Me.Controls.Add(Me.GridResult)
        Me.Controls.Add(Me.ComboFloor)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "FormCalc"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "计算"
        CType(Me.GridResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboFloor As System.Windows.Forms.ComboBox
    Friend WithEvents GridResult As System.Windows.Forms.DataGridView
    Friend WithEvents clnPaper As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnPos As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnItemProper As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnQdNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnQdName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnExpression As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnResult As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnUnit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnRoom As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
