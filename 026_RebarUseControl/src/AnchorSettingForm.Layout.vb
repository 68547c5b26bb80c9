' AnchorSettingForm's InitializeComponent, which the tree lacks (its two Designer files hold the fields only): the
' page's controls as its code uses them, written from that code. The six option buttons pick one of the six tables
' (lab, labE, la, laE, Ll, LlE); each table is a banded grid filling the page under them, with the note (labRemak)
' and the restore button (Button1) beside. A grid takes its columns from the table it is bound to; the band layout of
' the two lap tables (Ll, LlE), which their edit checks read, is not known from the code and is not laid out here.

Partial Public Class AnchorSettingForm

    Private Sub InitializeComponent()
        Me.rabLab = New System.Windows.Forms.RadioButton()
        Me.rabLabE = New System.Windows.Forms.RadioButton()
        Me.rabLa = New System.Windows.Forms.RadioButton()
        Me.rabLaE = New System.Windows.Forms.RadioButton()
        Me.rabll = New System.Windows.Forms.RadioButton()
        Me.rabllE = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.labRemak = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GridControlLab = New DevExpress.XtraGrid.GridControl()
        Me.BandedGridLab = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridView()
        Me.GridControlLabe = New DevExpress.XtraGrid.GridControl()
        Me.BandedGridViewLabe = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridView()
        Me.GridControlLa = New DevExpress.XtraGrid.GridControl()
        Me.BandedGridViewLa = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridView()
        Me.GridControlLae = New DevExpress.XtraGrid.GridControl()
        Me.BandedGridViewLae = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridView()
        Me.GridControlLl = New DevExpress.XtraGrid.GridControl()
        Me.BandedGridViewLl = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridView()
        Me.GridControlLLE = New DevExpress.XtraGrid.GridControl()
        Me.BandedGridViewLLE = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridView()
        Me.SuspendLayout()

        Dim options As RadioButton() = {Me.rabLab, Me.rabLabE, Me.rabLa, Me.rabLaE, Me.rabll, Me.rabllE}
        Dim texts As String() = {"基本锚固长度lab", "抗震基本锚固长度labE", "锚固长度la", "抗震锚固长度laE", "搭接长度Ll", "抗震搭接长度LlE"}
        Dim names As String() = {"rabLab", "rabLabE", "rabLa", "rabLaE", "rabll", "rabllE"}
        For i As Integer = 0 To options.Length - 1
            options(i).AutoSize = True
            options(i).Location = New System.Drawing.Point(12 + 150 * i, 8)
            options(i).Name = names(i)
            options(i).Text = texts(i)
        Next

        Me.labRemak.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labRemak.Name = "labRemak"
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button1.Name = "Button1"
        Me.Button1.Text = "恢复默认"
        Me.GroupBox1.Controls.Add(Me.labRemak)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.Height = 90
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Text = "说明"

        Dim grids As DevExpress.XtraGrid.GridControl() = {Me.GridControlLab, Me.GridControlLabe, Me.GridControlLa, Me.GridControlLae, Me.GridControlLl, Me.GridControlLLE}
        Dim views As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView() = {Me.BandedGridLab, Me.BandedGridViewLabe, Me.BandedGridViewLa, Me.BandedGridViewLae, Me.BandedGridViewLl, Me.BandedGridViewLLE}
        Dim gridNames As String() = {"GridControlLab", "GridControlLabe", "GridControlLa", "GridControlLae", "GridControlLl", "GridControlLLE"}
        For i As Integer = 0 To grids.Length - 1
            grids(i).Dock = System.Windows.Forms.DockStyle.Fill
            grids(i).MainView = views(i)
            grids(i).Name = gridNames(i)
            grids(i).Visible = False
            grids(i).ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {views(i)})
            views(i).GridControl = grids(i)
            views(i).OptionsView.ShowGroupPanel = False
            Me.Controls.Add(grids(i))
        Next

        Dim optionPanel As New Panel With {.Dock = System.Windows.Forms.DockStyle.Top, .Height = 36}
        optionPanel.Controls.AddRange(options)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(optionPanel)
        Me.Name = "AnchorSettingForm"
        Me.Size = New System.Drawing.Size(960, 560)
        Me.ResumeLayout(False)
    End Sub

End Class
