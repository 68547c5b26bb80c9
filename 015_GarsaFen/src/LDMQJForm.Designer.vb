<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LDMQJForm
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TypeGrid = New System.Windows.Forms.DataGridView()
        Me.id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.QJHeight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.BtnCopy = New System.Windows.Forms.Button()
        Me.BtnDelete = New System.Windows.Forms.Button()
        Me.BtnFloor = New System.Windows.Forms.Button()
        Me.BtnRoom = New System.Windows.Forms.Button()
        Me.BtnManual = New System.Windows.Forms.Button()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        CType(Me.TypeGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TypeGrid
        '
        Me.TypeGrid.AllowUserToAddRows = False
        Me.TypeGrid.AllowUserToDeleteRows = False
        Me.TypeGrid.AllowUserToResizeRows = False
        Me.TypeGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.TypeGrid.BackgroundColor = System.Drawing.Color.White
        Me.TypeGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.id, Me.ColName, Me.QJHeight})
        Me.TypeGrid.Location = New System.Drawing.Point(12, 12)
        Me.TypeGrid.MultiSelect = False
        Me.TypeGrid.Name = "TypeGrid"
        Me.TypeGrid.RowHeadersVisible = False
        Me.TypeGrid.RowTemplate.Height = 23
        Me.TypeGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.TypeGrid.Size = New System.Drawing.Size(300, 200)
        Me.TypeGrid.TabIndex = 0
        '
        'id
        '
        Me.id.HeaderText = "id"
        Me.id.Name = "id"
        Me.id.ReadOnly = True
        Me.id.Visible = False
        '
        'ColName
        '
        Me.ColName.HeaderText = "名称"
        Me.ColName.Name = "ColName"
        '
        'QJHeight
        '
        Me.QJHeight.HeaderText = "起卷高度"
        Me.QJHeight.Name = "QJHeight"
        '
        'BtnAdd
        '
        Me.BtnAdd.Location = New System.Drawing.Point(12, 218)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(60, 25)
        Me.BtnAdd.TabIndex = 1
        Me.BtnAdd.Text = "新建"
        Me.BtnAdd.UseVisualStyleBackColor = True
        '
        'BtnCopy
        '
        Me.BtnCopy.Location = New System.Drawing.Point(78, 218)
        Me.BtnCopy.Name = "BtnCopy"
        Me.BtnCopy.Size = New System.Drawing.Size(60, 25)
        Me.BtnCopy.TabIndex = 2
        Me.BtnCopy.Text = "复制"
        Me.BtnCopy.UseVisualStyleBackColor = True
        '
        'BtnDelete
        '
        Me.BtnDelete.Location = New System.Drawing.Point(144, 218)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelete.TabIndex = 3
        Me.BtnDelete.Text = "删除"
        Me.BtnDelete.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(250, 224)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabIndex = 4
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "规则设置"
        '
        'BtnFloor
        '
        Me.BtnFloor.Location = New System.Drawing.Point(12, 252)
        Me.BtnFloor.Name = "BtnFloor"
        Me.BtnFloor.Size = New System.Drawing.Size(95, 28)
        Me.BtnFloor.TabIndex = 5
        Me.BtnFloor.Text = "选板布置"
        Me.BtnFloor.UseVisualStyleBackColor = True
        '
        'BtnRoom
        '
        Me.BtnRoom.Location = New System.Drawing.Point(114, 252)
        Me.BtnRoom.Name = "BtnRoom"
        Me.BtnRoom.Size = New System.Drawing.Size(95, 28)
        Me.BtnRoom.TabIndex = 6
        Me.BtnRoom.Text = "选房间布置"
        Me.BtnRoom.UseVisualStyleBackColor = True
        '
        'BtnManual
        '
        Me.BtnManual.Location = New System.Drawing.Point(216, 252)
        Me.BtnManual.Name = "BtnManual"
        Me.BtnManual.Size = New System.Drawing.Size(95, 28)
        Me.BtnManual.TabIndex = 7
        Me.BtnManual.Text = "手动布置"
        Me.BtnManual.UseVisualStyleBackColor = True
        '
        'LDMQJForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(324, 292)
        Me.Controls.Add(Me.TypeGrid)
        Me.Controls.Add(Me.BtnAdd)
        Me.Controls.Add(Me.BtnCopy)
        Me.Controls.Add(Me.BtnDelete)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.BtnFloor)
        Me.Controls.Add(Me.BtnRoom)
        Me.Controls.Add(Me.BtnManual)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LDMQJForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "布置楼地面起卷"
        CType(Me.TypeGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TypeGrid As System.Windows.Forms.DataGridView
    Friend WithEvents id As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents QJHeight As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BtnAdd As System.Windows.Forms.Button
    Friend WithEvents BtnCopy As System.Windows.Forms.Button
    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents BtnFloor As System.Windows.Forms.Button
    Friend WithEvents BtnRoom As System.Windows.Forms.Button
    Friend WithEvents BtnManual As System.Windows.Forms.Button
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
End Class
