<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalcResultForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalcResultForm))
        Me.GridResult = New System.Windows.Forms.DataGridView
        Me.clnName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clnExpression = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clnResult = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ButtonCalc = New System.Windows.Forms.Button
        CType(Me.GridResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridResult
        '
        Me.GridResult.AllowUserToAddRows = False
        Me.GridResult.AllowUserToDeleteRows = False
        Me.GridResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridResult.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridResult.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clnName, Me.clnExpression, Me.clnResult})
        Me.GridResult.Location = New System.Drawing.Point(0, 43)
        Me.GridResult.Name = "GridResult"
        Me.GridResult.ReadOnly = True
        Me.GridResult.RowTemplate.Height = 23
        Me.GridResult.Size = New System.Drawing.Size(793, 381)
        Me.GridResult.TabIndex = 0
        '
        'clnName
        '
        Me.clnName.HeaderText = "名称"
        Me.clnName.Name = "clnName"
        Me.clnName.ReadOnly = True
        Me.clnName.Width = 150
        '
        'clnExpression
        '
        Me.clnExpression.HeaderText = "公式"
        Me.clnExpression.Name = "clnExpression"
        Me.clnExpression.ReadOnly = True
        Me.clnExpression.Width = 300
        '
        'clnResult
        '
        Me.clnResult.HeaderText = "计算值"
        Me.clnResult.Name = "clnResult"
        Me.clnResult.ReadOnly = True
        '
        'ButtonCalc
        '
        Me.ButtonCalc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCalc.Location = New System.Drawing.Point(706, 6)
        Me.ButtonCalc.Name = "ButtonCalc"
        Me.ButtonCalc.Size = New System.Drawing.Size(75, 31)
        Me.ButtonCalc.TabIndex = 1
        Me.ButtonCalc.Text = "计算"
        Me.ButtonCalc.UseVisualStyleBackColor = True
        '
        'CalcResultForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(793, 425)
        Me.Controls.Add(Me.ButtonCalc)
        Me.Controls.Add(Me.GridResult)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "CalcResultForm"
        Me.ShowIcon = False
        Me.Text = "计算"
        CType(Me.GridResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GridResult As System.Windows.Forms.DataGridView
    Friend WithEvents ButtonCalc As System.Windows.Forms.Button
    Friend WithEvents clnName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnExpression As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnResult As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
