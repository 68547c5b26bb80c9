' Defines the layout of the "出筋表" dialog and the state it carries alongside its controls. The
' layout nests three split containers. The top strip holds the Rvt and 筋型 file buttons, each next
' to a disabled path box. The middle holds two checkbox tree lists side by side. The bottom strip
' holds two merge checkboxes and three buttons. The fields hold the Revit document and application
' along with selected IDs and lookup dictionaries; the doc and app fields start as Nothing and are
' public so they can be set from outside the form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class RebarInfoCopy
    Inherits System.Windows.Forms.Form

    Public temp_db As New SqlDB.DbClass()
    Private Pub_cpt_itemDic As New Dictionary(Of String, String) '公共构件表
    Private ins_cpt_itemDic As New Dictionary(Of String, String) '公共构件表
    Private EditedBeamDic As New Dictionary(Of String, String) '编辑过属性的梁
    Public doc As Autodesk.Revit.DB.Document = Nothing
    Public app As Autodesk.Revit.ApplicationServices.Application = Nothing
    Public FloorListId As New List(Of String) '存放选择的楼板ID
    Public ClassNameList As New List(Of String) '存放选择的楼板及构件类型层
    ''' <summary>
    ''' Each string key maps to a list of ID strings, so one key can collect several selected
    ''' elements.
    ''' </summary>
    Public elemdic As New Dictionary(Of String, List(Of String)) '节点管理后所选择的选中楼板框架柱构造柱ID
    Public elemsldic As New Dictionary(Of String, String) '节点管理后所选择的选中墙ID
    Public ckey As Integer
    Public ckey1 As Integer
    Public ckey2 As Integer
    Public cxtfilelist As New List(Of String) '存放选中的锁定文件
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so it can be concatenated or tested for
    ''' length without a null check.
    ''' </summary>
    Public ErrorText As String = "" '出错误的构建
    Public commandData As Autodesk.Revit.UI.ExternalCommandData = Nothing
    ''' <summary>
    ''' Shared, so one flag covers every instance of this dialog rather than each window.
    ''' </summary>
    Public Shared IsShow As Boolean = False
    ''' <summary>
    ''' Shared, so the cached XML documents outlive this dialog and are seen by every instance of
    ''' it.
    ''' </summary>
    Private Shared mDicXmlDoc As New Dictionary(Of String, Xml.XmlDocument)

    Private DefalueGjzsTableIdDic As New Dictionary(Of String, String)  ' Key钢筋算层名称,Value表Id
    ''' <summary>
    ''' Private and never initialized here, so it stays Nothing until code inside this class assigns
    ''' it.
    ''' </summary>
    Private linkedDoc As Autodesk.Revit.DB.Document

    ''' <summary>
    ''' Controls exist only after InitializeComponent, so any setup that touches them must come
    ''' after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is still disposed if disposing the components
        ' throws.
        Try
            ' components can be Nothing, so the check avoids calling Dispose on a null reference.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form dispose also disposes the child controls, so the split containers and
            ' tree lists are released through the control tree.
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TextBox_PathCxt = New System.Windows.Forms.TextBox()
        Me.BtnTemp_cxt = New System.Windows.Forms.Button()
        Me.TextBox_PathRvt = New System.Windows.Forms.TextBox()
        Me.BtnTemp_rvt = New System.Windows.Forms.Button()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Shrink = New System.Windows.Forms.Button()
        Me.Expand = New System.Windows.Forms.Button()
        Me.TLClass = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TreeList_Level = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.CheckBox_GJHB = New System.Windows.Forms.CheckBox()
        Me.CheckBox_LKHB = New System.Windows.Forms.CheckBox()
        Me.SelectEleMerge = New System.Windows.Forms.Button()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.TLClass, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.TreeList_Level, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TextBox_PathCxt)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnTemp_cxt)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TextBox_PathRvt)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnTemp_rvt)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(499, 561)
        Me.SplitContainer1.SplitterDistance = 43
        Me.SplitContainer1.TabIndex = 0
        '
        'TextBox_PathCxt
        '
        Me.TextBox_PathCxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_PathCxt.Enabled = False
        Me.TextBox_PathCxt.Location = New System.Drawing.Point(332, 11)
        Me.TextBox_PathCxt.Name = "TextBox_PathCxt"
        Me.TextBox_PathCxt.Size = New System.Drawing.Size(154, 21)
        Me.TextBox_PathCxt.TabIndex = 3
        '
        'BtnTemp_cxt
        '
        Me.BtnTemp_cxt.Location = New System.Drawing.Point(251, 10)
        Me.BtnTemp_cxt.Name = "BtnTemp_cxt"
        Me.BtnTemp_cxt.Size = New System.Drawing.Size(75, 23)
        Me.BtnTemp_cxt.TabIndex = 2
        Me.BtnTemp_cxt.Text = "筋型文件"
        Me.BtnTemp_cxt.UseVisualStyleBackColor = True
        '
        'TextBox_PathRvt
        '
        Me.TextBox_PathRvt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_PathRvt.Enabled = False
        Me.TextBox_PathRvt.Location = New System.Drawing.Point(91, 11)
        Me.TextBox_PathRvt.Name = "TextBox_PathRvt"
        Me.TextBox_PathRvt.Size = New System.Drawing.Size(154, 21)
        Me.TextBox_PathRvt.TabIndex = 1
        '
        'BtnTemp_rvt
        '
        Me.BtnTemp_rvt.Location = New System.Drawing.Point(10, 10)
        Me.BtnTemp_rvt.Name = "BtnTemp_rvt"
        Me.BtnTemp_rvt.Size = New System.Drawing.Size(75, 23)
        Me.BtnTemp_rvt.TabIndex = 0
        Me.BtnTemp_rvt.Text = "Rvt文件"
        Me.BtnTemp_rvt.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer3)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.CheckBox_GJHB)
        Me.SplitContainer2.Panel2.Controls.Add(Me.CheckBox_LKHB)
        Me.SplitContainer2.Panel2.Controls.Add(Me.SelectEleMerge)
        Me.SplitContainer2.Panel2.Controls.Add(Me.BtnOK)
        Me.SplitContainer2.Panel2.Controls.Add(Me.BtnClose)
        Me.SplitContainer2.Size = New System.Drawing.Size(499, 514)
        Me.SplitContainer2.SplitterDistance = 463
        Me.SplitContainer2.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.GroupBox2)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitContainer3.Size = New System.Drawing.Size(499, 463)
        Me.SplitContainer3.SplitterDistance = 248
        Me.SplitContainer3.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Shrink)
        Me.GroupBox2.Controls.Add(Me.Expand)
        Me.GroupBox2.Controls.Add(Me.TLClass)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(248, 463)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "构件布置"
        '
        'Shrink
        '
        Me.Shrink.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Shrink.Location = New System.Drawing.Point(133, 432)
        Me.Shrink.Name = "Shrink"
        Me.Shrink.Size = New System.Drawing.Size(112, 23)
        Me.Shrink.TabIndex = 4
        Me.Shrink.Text = "折叠"
        Me.Shrink.UseVisualStyleBackColor = True
        '
        'Expand
        '
        Me.Expand.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Expand.Location = New System.Drawing.Point(6, 432)
        Me.Expand.Name = "Expand"
        Me.Expand.Size = New System.Drawing.Size(118, 23)
        Me.Expand.TabIndex = 3
        Me.Expand.Text = "展开"
        Me.Expand.UseVisualStyleBackColor = True
        '
        'TLClass
        '
        Me.TLClass.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn2})
        Me.TLClass.Dock = System.Windows.Forms.DockStyle.Top
        Me.TLClass.HorzScrollVisibility = DevExpress.XtraTreeList.ScrollVisibility.Always
        Me.TLClass.Location = New System.Drawing.Point(3, 17)
        Me.TLClass.Name = "TLClass"
        Me.TLClass.OptionsBehavior.Editable = False
        Me.TLClass.OptionsView.ShowCheckBoxes = True
        Me.TLClass.OptionsView.ShowColumns = False
        Me.TLClass.OptionsView.ShowHorzLines = False
        Me.TLClass.OptionsView.ShowIndicator = False
        Me.TLClass.OptionsView.ShowVertLines = False
        Me.TLClass.Size = New System.Drawing.Size(242, 409)
        Me.TLClass.TabIndex = 2
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.Caption = "名称"
        Me.TreeListColumn2.FieldName = "名称"
        Me.TreeListColumn2.MinWidth = 34
        Me.TreeListColumn2.Name = "TreeListColumn2"
        Me.TreeListColumn2.Visible = True
        Me.TreeListColumn2.VisibleIndex = 0
        Me.TreeListColumn2.Width = 93
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TreeList_Level)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(247, 463)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "层楼板边缘构件"
        '
        'TreeList_Level
        '
        Me.TreeList_Level.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.TreeList_Level.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList_Level.HorzScrollVisibility = DevExpress.XtraTreeList.ScrollVisibility.Always
        Me.TreeList_Level.Location = New System.Drawing.Point(3, 17)
        Me.TreeList_Level.Name = "TreeList_Level"
        Me.TreeList_Level.OptionsBehavior.Editable = False
        Me.TreeList_Level.OptionsView.ShowCheckBoxes = True
        Me.TreeList_Level.OptionsView.ShowColumns = False
        Me.TreeList_Level.OptionsView.ShowHorzLines = False
        Me.TreeList_Level.OptionsView.ShowIndicator = False
        Me.TreeList_Level.OptionsView.ShowVertLines = False
        Me.TreeList_Level.Size = New System.Drawing.Size(241, 443)
        Me.TreeList_Level.TabIndex = 1
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "名称"
        Me.TreeListColumn1.FieldName = "名称"
        Me.TreeListColumn1.MinWidth = 34
        Me.TreeListColumn1.Name = "名称"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        Me.TreeListColumn1.Width = 93
        '
        'CheckBox_GJHB
        '
        Me.CheckBox_GJHB.AutoSize = True
        Me.CheckBox_GJHB.Checked = True
        Me.CheckBox_GJHB.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_GJHB.Location = New System.Drawing.Point(133, 12)
        Me.CheckBox_GJHB.Name = "CheckBox_GJHB"
        Me.CheckBox_GJHB.Size = New System.Drawing.Size(96, 16)
        Me.CheckBox_GJHB.TabIndex = 5
        Me.CheckBox_GJHB.Text = "构件名称合并"
        Me.CheckBox_GJHB.UseVisualStyleBackColor = True
        '
        'CheckBox_LKHB
        '
        Me.CheckBox_LKHB.AutoSize = True
        Me.CheckBox_LKHB.Checked = True
        Me.CheckBox_LKHB.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_LKHB.Location = New System.Drawing.Point(28, 12)
        Me.CheckBox_LKHB.Name = "CheckBox_LKHB"
        Me.CheckBox_LKHB.Size = New System.Drawing.Size(96, 16)
        Me.CheckBox_LKHB.TabIndex = 4
        Me.CheckBox_LKHB.Text = "楼板边合并板"
        Me.CheckBox_LKHB.UseVisualStyleBackColor = True
        '
        'SelectEleMerge
        '
        Me.SelectEleMerge.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectEleMerge.Location = New System.Drawing.Point(278, 12)
        Me.SelectEleMerge.Name = "SelectEleMerge"
        Me.SelectEleMerge.Size = New System.Drawing.Size(77, 23)
        Me.SelectEleMerge.TabIndex = 3
        Me.SelectEleMerge.Text = "筛选合并"
        Me.SelectEleMerge.UseVisualStyleBackColor = True
        '
        'BtnOK
        '
        Me.BtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOK.Location = New System.Drawing.Point(361, 12)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(60, 23)
        Me.BtnOK.TabIndex = 2
        Me.BtnOK.Text = "确定"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.Location = New System.Drawing.Point(427, 12)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(60, 23)
        Me.BtnClose.TabIndex = 0
        Me.BtnClose.Text = "关闭"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'RebarInfoCopy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(499, 561)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Microsoft YaHei UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "RebarInfoCopy"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "出筋表"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.TLClass, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.TreeList_Level, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' WithEvents lets Handles clauses in the other partial files bind to these controls; assigning
    ''' a new object to a field moves its handlers to that object.
    ''' </summary>
    Friend WithEvents SplitContainer1 As SplitContainer
    ''' <summary>
    ''' The path boxes are disabled, so a path appears in them only when code sets it.
    ''' </summary>
    Friend WithEvents TextBox_PathRvt As TextBox
    Friend WithEvents BtnTemp_rvt As Button
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents SplitContainer3 As SplitContainer
    Friend WithEvents GroupBox2 As GroupBox
    ''' <summary>
    ''' Both tree lists are read-only and show check boxes, so the user picks nodes by checking
    ''' them.
    ''' </summary>
    Friend WithEvents TLClass As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TreeList_Level As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents BtnClose As Button
    Friend WithEvents TextBox_PathCxt As TextBox
    Friend WithEvents BtnTemp_cxt As Button
    Friend WithEvents Shrink As Button
    Friend WithEvents Expand As Button
    ''' <summary>
    ''' Both merge options start checked when the dialog opens.
    ''' </summary>
    Friend WithEvents CheckBox_GJHB As CheckBox
    Friend WithEvents CheckBox_LKHB As CheckBox
    Friend WithEvents SelectEleMerge As Button
    Friend WithEvents BtnOK As Button
End Class
