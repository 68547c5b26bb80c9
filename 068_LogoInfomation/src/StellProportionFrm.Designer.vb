<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StellProportionFrm
    Inherits System.Windows.Forms.UserControl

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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.ListClassify = New System.Windows.Forms.ListBox()
        Me.GridProportion = New System.Windows.Forms.DataGridView()
        Me.ColZj = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColBz = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.GridProportion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Panel1.Controls.Add(Me.ListClassify)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GridProportion)
        Me.SplitContainer1.Size = New System.Drawing.Size(500, 360)
        Me.SplitContainer1.SplitterDistance = 120
        Me.SplitContainer1.TabIndex = 0
        '
        'ListClassify
        '
        Me.ListClassify.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListClassify.Name = "ListClassify"
        Me.ListClassify.TabIndex = 0
        '
        'GridProportion
        '
        Me.GridProportion.AllowUserToAddRows = False
        Me.GridProportion.AllowUserToDeleteRows = False
        Me.GridProportion.AutoGenerateColumns = False
        Me.GridProportion.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.GridProportion.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColZj, Me.ColBz})
        Me.GridProportion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridProportion.Name = "GridProportion"
        Me.GridProportion.RowHeadersVisible = False
        Me.GridProportion.TabIndex = 0
        '
        'ColZj
        '
        Me.ColZj.DataPropertyName = "zj"
        Me.ColZj.HeaderText = "直径(mm)"
        Me.ColZj.Name = "ColZj"
        Me.ColZj.ReadOnly = True
        '
        'ColBz
        '
        Me.ColBz.DataPropertyName = "bz"
        Me.ColBz.HeaderText = "比重(kg/m)"
        Me.ColBz.Name = "ColBz"
        '
        'StellProportionFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "StellProportionFrm"
        Me.Size = New System.Drawing.Size(500, 360)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.GridProportion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ListClassify As System.Windows.Forms.ListBox
    Friend WithEvents GridProportion As System.Windows.Forms.DataGridView
    Friend WithEvents ColZj As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColBz As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
