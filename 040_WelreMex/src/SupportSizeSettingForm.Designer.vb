<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SupportSizeSettingForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gdcSize = New DevExpress.XtraGrid.GridControl()
        Me.gvSize = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gcTypeName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcSizeName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcHeight = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcWidth = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcThick = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcMiddle = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        CType(Me.gdcSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gdcSize
        '
        Me.gdcSize.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gdcSize.Location = New System.Drawing.Point(3, 17)
        Me.gdcSize.MainView = Me.gvSize
        Me.gdcSize.Name = "gdcSize"
        Me.gdcSize.Size = New System.Drawing.Size(738, 492)
        Me.gdcSize.TabIndex = 0
        Me.gdcSize.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvSize})
        '
        'gvSize
        '
        Me.gvSize.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcTypeName, Me.gcSizeName, Me.gcHeight, Me.gcWidth, Me.gcThick, Me.gcMiddle})
        Me.gvSize.GridControl = Me.gdcSize
        Me.gvSize.Name = "gvSize"
        Me.gvSize.OptionsBehavior.Editable = False
        Me.gvSize.OptionsBehavior.ReadOnly = True
        Me.gvSize.OptionsView.ShowGroupPanel = False
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(600, 517)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(681, 517)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'gcTypeName
        '
        Me.gcTypeName.Caption = "型号"
        Me.gcTypeName.FieldName = "typeName"
        Me.gcTypeName.Name = "gcTypeName"
        Me.gcTypeName.Visible = True
        Me.gcTypeName.VisibleIndex = 0
        Me.gcTypeName.Width = 101
        '
        'gcSizeName
        '
        Me.gcSizeName.Caption = "规格"
        Me.gcSizeName.FieldName = "sizeName"
        Me.gcSizeName.Name = "gcSizeName"
        Me.gcSizeName.Visible = True
        Me.gcSizeName.VisibleIndex = 1
        Me.gcSizeName.Width = 212
        '
        'gcHeight
        '
        Me.gcHeight.Caption = "高度(h)"
        Me.gcHeight.FieldName = "height"
        Me.gcHeight.Name = "gcHeight"
        Me.gcHeight.Visible = True
        Me.gcHeight.VisibleIndex = 2
        Me.gcHeight.Width = 104
        '
        'gcWidth
        '
        Me.gcWidth.Caption = "宽度(w)"
        Me.gcWidth.FieldName = "width"
        Me.gcWidth.Name = "gcWidth"
        Me.gcWidth.Visible = True
        Me.gcWidth.VisibleIndex = 3
        Me.gcWidth.Width = 116
        '
        'gcThick
        '
        Me.gcThick.Caption = "厚(t)"
        Me.gcThick.FieldName = "thick"
        Me.gcThick.Name = "gcThick"
        Me.gcThick.Visible = True
        Me.gcThick.VisibleIndex = 4
        Me.gcThick.Width = 107
        '
        'gcMiddle
        '
        Me.gcMiddle.Caption = "中(m)"
        Me.gcMiddle.FieldName = "middle"
        Me.gcMiddle.Name = "gcMiddle"
        Me.gcMiddle.Visible = True
        Me.gcMiddle.VisibleIndex = 5
        Me.gcMiddle.Width = 105
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.gdcSize)
        Me.GroupBox1.Location = New System.Drawing.Point(12, -1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(744, 512)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'SupportSizeSettingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(768, 552)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SupportSizeSettingForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "规格设置"
        CType(Me.gdcSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gdcSize As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvSize As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents gcTypeName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcSizeName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcHeight As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcWidth As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcThick As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcMiddle As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
