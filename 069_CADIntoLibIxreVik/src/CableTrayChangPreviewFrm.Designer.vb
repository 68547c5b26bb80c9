<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CableTrayChangPreviewFrm
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgvChange = New System.Windows.Forms.DataGridView()
        Me.AllIn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.layername = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.layercolor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.linetype = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.offset = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.traynumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cwidth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cheight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.trayid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.BtnBack = New System.Windows.Forms.Button()
        Me.btnBatch = New System.Windows.Forms.Button()
        CType(Me.dgvChange, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvChange
        '
        Me.dgvChange.AllowUserToAddRows = False
        Me.dgvChange.AllowUserToDeleteRows = False
        Me.dgvChange.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.AllIn, Me.layername, Me.layercolor, Me.linetype, Me.offset, Me.traynumber, Me.cwidth, Me.cheight, Me.trayid})
        Me.dgvChange.Location = New System.Drawing.Point(12, 32)
        Me.dgvChange.Name = "dgvChange"
        Me.dgvChange.RowHeadersVisible = False
        Me.dgvChange.Size = New System.Drawing.Size(660, 260)
        Me.dgvChange.TabIndex = 0
        '
        'AllIn
        '
        Me.AllIn.HeaderText = "选择"
        Me.AllIn.Name = "AllIn"
        Me.AllIn.Width = 40
        '
        'layername
        '
        Me.layername.HeaderText = "图层名称"
        Me.layername.Name = "layername"
        '
        'layercolor
        '
        Me.layercolor.HeaderText = "图层颜色"
        Me.layercolor.Name = "layercolor"
        Me.layercolor.Width = 60
        '
        'linetype
        '
        Me.linetype.HeaderText = "桥架类型"
        Me.linetype.Name = "linetype"
        Me.linetype.Width = 120
        '
        'offset
        '
        Me.offset.HeaderText = "偏移量(mm)"
        Me.offset.Name = "offset"
        Me.offset.Width = 80
        '
        'traynumber
        '
        Me.traynumber.HeaderText = "数量"
        Me.traynumber.Name = "traynumber"
        Me.traynumber.Width = 50
        '
        'cwidth
        '
        Me.cwidth.HeaderText = "宽度"
        Me.cwidth.Name = "cwidth"
        Me.cwidth.ReadOnly = True
        Me.cwidth.Width = 60
        '
        'cheight
        '
        Me.cheight.HeaderText = "高度"
        Me.cheight.Name = "cheight"
        Me.cheight.ReadOnly = True
        Me.cheight.Width = 60
        '
        'trayid
        '
        Me.trayid.HeaderText = "trayid"
        Me.trayid.Name = "trayid"
        Me.trayid.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "成功识别桥架构件0个"
        '
        'BtnChange
        '
        Me.BtnChange.Location = New System.Drawing.Point(516, 302)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(75, 25)
        Me.BtnChange.TabIndex = 1
        Me.BtnChange.Text = "转化"
        '
        'BtnBack
        '
        Me.BtnBack.Location = New System.Drawing.Point(597, 302)
        Me.BtnBack.Name = "BtnBack"
        Me.BtnBack.Size = New System.Drawing.Size(75, 25)
        Me.BtnBack.TabIndex = 2
        Me.BtnBack.Text = "返回"
        '
        'btnBatch
        '
        Me.btnBatch.Location = New System.Drawing.Point(12, 302)
        Me.btnBatch.Name = "btnBatch"
        Me.btnBatch.Size = New System.Drawing.Size(75, 25)
        Me.btnBatch.TabIndex = 3
        Me.btnBatch.Text = "批量修改"
        '
        'CableTrayChangPreviewFrm
        '
        Me.ClientSize = New System.Drawing.Size(684, 339)
        Me.Controls.Add(Me.dgvChange)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnChange)
        Me.Controls.Add(Me.BtnBack)
        Me.Controls.Add(Me.btnBatch)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "CableTrayChangPreviewFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "桥架转化预览"
        CType(Me.dgvChange, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents dgvChange As System.Windows.Forms.DataGridView
    Friend WithEvents AllIn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents layername As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents layercolor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents linetype As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents offset As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents traynumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cwidth As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cheight As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents trayid As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnChange As System.Windows.Forms.Button
    Friend WithEvents BtnBack As System.Windows.Forms.Button
    Friend WithEvents btnBatch As System.Windows.Forms.Button
End Class
