<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ApplyOtherWallForm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button_Reduction = New System.Windows.Forms.Button()
        Me.Button_Search = New System.Windows.Forms.Button()
        Me.TextBox_Search = New System.Windows.Forms.TextBox()
        Me.ComboBoxEdit2 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ComboBoxEdit1 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckBox_QTGJ = New System.Windows.Forms.CheckBox()
        Me.CheckBox_HJJ = New System.Windows.Forms.CheckBox()
        Me.CheckBox_CZFBJ = New System.Windows.Forms.CheckBox()
        Me.CheckBox_LJ = New System.Windows.Forms.CheckBox()
        Me.CheckBox_SPFBJ = New System.Windows.Forms.CheckBox()
        Me.CheckBox_JBSZ = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TreeList1 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.Button_Apply = New System.Windows.Forms.Button()
        Me.Button_Close = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ComboBoxEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button_Reduction)
        Me.GroupBox1.Controls.Add(Me.Button_Search)
        Me.GroupBox1.Controls.Add(Me.TextBox_Search)
        Me.GroupBox1.Controls.Add(Me.ComboBoxEdit2)
        Me.GroupBox1.Controls.Add(Me.ComboBoxEdit1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(263, 151)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "操作范围"
        '
        'Button_Reduction
        '
        Me.Button_Reduction.Location = New System.Drawing.Point(204, 119)
        Me.Button_Reduction.Name = "Button_Reduction"
        Me.Button_Reduction.Size = New System.Drawing.Size(50, 23)
        Me.Button_Reduction.TabIndex = 6
        Me.Button_Reduction.Text = "还原"
        Me.Button_Reduction.UseVisualStyleBackColor = True
        '
        'Button_Search
        '
        Me.Button_Search.Location = New System.Drawing.Point(148, 119)
        Me.Button_Search.Name = "Button_Search"
        Me.Button_Search.Size = New System.Drawing.Size(50, 23)
        Me.Button_Search.TabIndex = 5
        Me.Button_Search.Text = "搜索"
        Me.Button_Search.UseVisualStyleBackColor = True
        '
        'TextBox_Search
        '
        Me.TextBox_Search.ForeColor = System.Drawing.Color.Gray
        Me.TextBox_Search.Location = New System.Drawing.Point(14, 121)
        Me.TextBox_Search.Name = "TextBox_Search"
        Me.TextBox_Search.Size = New System.Drawing.Size(128, 21)
        Me.TextBox_Search.TabIndex = 4
        Me.TextBox_Search.Text = "名称/ID搜索"
        '
        'ComboBoxEdit2
        '
        Me.ComboBoxEdit2.Location = New System.Drawing.Point(14, 92)
        Me.ComboBoxEdit2.Name = "ComboBoxEdit2"
        Me.ComboBoxEdit2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit2.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboBoxEdit2.Size = New System.Drawing.Size(243, 20)
        Me.ComboBoxEdit2.TabIndex = 3
        '
        'ComboBoxEdit1
        '
        Me.ComboBoxEdit1.Location = New System.Drawing.Point(12, 44)
        Me.ComboBoxEdit1.Name = "ComboBoxEdit1"
        Me.ComboBoxEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboBoxEdit1.Size = New System.Drawing.Size(245, 20)
        Me.ComboBoxEdit1.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 73)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "墙类型："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "当前层高：  "
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBox_QTGJ)
        Me.GroupBox2.Controls.Add(Me.CheckBox_HJJ)
        Me.GroupBox2.Controls.Add(Me.CheckBox_CZFBJ)
        Me.GroupBox2.Controls.Add(Me.CheckBox_LJ)
        Me.GroupBox2.Controls.Add(Me.CheckBox_SPFBJ)
        Me.GroupBox2.Controls.Add(Me.CheckBox_JBSZ)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 169)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(263, 105)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "应用到以下部件"
        '
        'CheckBox_QTGJ
        '
        Me.CheckBox_QTGJ.AutoSize = True
        Me.CheckBox_QTGJ.Enabled = False
        Me.CheckBox_QTGJ.Location = New System.Drawing.Point(148, 80)
        Me.CheckBox_QTGJ.Name = "CheckBox_QTGJ"
        Me.CheckBox_QTGJ.Size = New System.Drawing.Size(72, 16)
        Me.CheckBox_QTGJ.TabIndex = 4
        Me.CheckBox_QTGJ.Text = "其他构件"
        Me.CheckBox_QTGJ.UseVisualStyleBackColor = True
        '
        'CheckBox_HJJ
        '
        Me.CheckBox_HJJ.AutoSize = True
        Me.CheckBox_HJJ.Enabled = False
        Me.CheckBox_HJJ.Location = New System.Drawing.Point(26, 80)
        Me.CheckBox_HJJ.Name = "CheckBox_HJJ"
        Me.CheckBox_HJJ.Size = New System.Drawing.Size(60, 16)
        Me.CheckBox_HJJ.TabIndex = 3
        Me.CheckBox_HJJ.Text = "环梁筋"
        Me.CheckBox_HJJ.UseVisualStyleBackColor = True
        '
        'CheckBox_CZFBJ
        '
        Me.CheckBox_CZFBJ.AutoSize = True
        Me.CheckBox_CZFBJ.Location = New System.Drawing.Point(26, 55)
        Me.CheckBox_CZFBJ.Name = "CheckBox_CZFBJ"
        Me.CheckBox_CZFBJ.Size = New System.Drawing.Size(84, 16)
        Me.CheckBox_CZFBJ.TabIndex = 2
        Me.CheckBox_CZFBJ.Text = "垂直分布筋"
        Me.CheckBox_CZFBJ.UseVisualStyleBackColor = True
        '
        'CheckBox_LJ
        '
        Me.CheckBox_LJ.AutoSize = True
        Me.CheckBox_LJ.Location = New System.Drawing.Point(148, 55)
        Me.CheckBox_LJ.Name = "CheckBox_LJ"
        Me.CheckBox_LJ.Size = New System.Drawing.Size(48, 16)
        Me.CheckBox_LJ.TabIndex = 2
        Me.CheckBox_LJ.Text = "拉筋"
        Me.CheckBox_LJ.UseVisualStyleBackColor = True
        '
        'CheckBox_SPFBJ
        '
        Me.CheckBox_SPFBJ.AutoSize = True
        Me.CheckBox_SPFBJ.Location = New System.Drawing.Point(148, 28)
        Me.CheckBox_SPFBJ.Name = "CheckBox_SPFBJ"
        Me.CheckBox_SPFBJ.Size = New System.Drawing.Size(84, 16)
        Me.CheckBox_SPFBJ.TabIndex = 1
        Me.CheckBox_SPFBJ.Text = "水平分布筋"
        Me.CheckBox_SPFBJ.UseVisualStyleBackColor = True
        '
        'CheckBox_JBSZ
        '
        Me.CheckBox_JBSZ.AutoSize = True
        Me.CheckBox_JBSZ.Location = New System.Drawing.Point(26, 28)
        Me.CheckBox_JBSZ.Name = "CheckBox_JBSZ"
        Me.CheckBox_JBSZ.Size = New System.Drawing.Size(72, 16)
        Me.CheckBox_JBSZ.TabIndex = 0
        Me.CheckBox_JBSZ.Text = "竖向主筋"
        Me.CheckBox_JBSZ.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TreeList1)
        Me.GroupBox3.Location = New System.Drawing.Point(281, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(276, 262)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "地上地下墙"
        '
        'TreeList1
        '
        Me.TreeList1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.TreeList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList1.HorzScrollVisibility = DevExpress.XtraTreeList.ScrollVisibility.Always
        Me.TreeList1.Location = New System.Drawing.Point(3, 17)
        Me.TreeList1.Name = "TreeList1"
        Me.TreeList1.OptionsBehavior.Editable = False
        Me.TreeList1.OptionsView.ShowCheckBoxes = True
        Me.TreeList1.OptionsView.ShowColumns = False
        Me.TreeList1.OptionsView.ShowHorzLines = False
        Me.TreeList1.OptionsView.ShowIndicator = False
        Me.TreeList1.OptionsView.ShowVertLines = False
        Me.TreeList1.Size = New System.Drawing.Size(270, 242)
        Me.TreeList1.TabIndex = 4
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.MinWidth = 34
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        Me.TreeListColumn1.Width = 93
        '
        'Button_Apply
        '
        Me.Button_Apply.Location = New System.Drawing.Point(428, 280)
        Me.Button_Apply.Name = "Button_Apply"
        Me.Button_Apply.Size = New System.Drawing.Size(60, 23)
        Me.Button_Apply.TabIndex = 3
        Me.Button_Apply.Text = "应 用"
        Me.Button_Apply.UseVisualStyleBackColor = True
        '
        'Button_Close
        '
        Me.Button_Close.Location = New System.Drawing.Point(494, 280)
        Me.Button_Close.Name = "Button_Close"
        Me.Button_Close.Size = New System.Drawing.Size(60, 23)
        Me.Button_Close.TabIndex = 4
        Me.Button_Close.Text = "关 闭"
        Me.Button_Close.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Consolas", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(12, 283)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(231, 14)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "!注意：只可应用到相同层高墙体"
        '
        'ApplyOtherWallForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(560, 305)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button_Close)
        Me.Controls.Add(Me.Button_Apply)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Consolas", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ApplyOtherWallForm"
        Me.ShowIcon = False
        Me.Text = "应用到其他地下连续墙"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ComboBoxEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents ComboBoxEdit2 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ComboBoxEdit1 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents CheckBox_QTGJ As CheckBox
    Friend WithEvents CheckBox_HJJ As CheckBox
    Friend WithEvents CheckBox_CZFBJ As CheckBox
    Friend WithEvents CheckBox_LJ As CheckBox
    Friend WithEvents CheckBox_SPFBJ As CheckBox
    Friend WithEvents CheckBox_JBSZ As CheckBox
    Friend WithEvents Button_Apply As Button
    Friend WithEvents TreeList1 As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents Button_Close As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents Button_Search As Button
    Friend WithEvents TextBox_Search As TextBox
    Friend WithEvents Button_Reduction As Button
End Class
